/*
 * Wraps an Action as an ICommand that is always executable; CanExecuteChanged drops its handlers
 * since the answer never changes, and Execute passes the parameter straight through.
 */
using System;
using System.Windows.Input;

namespace SybeTor.ViewModel.Commands
{
    public class CommonRelayCommands : ICommand
    {
        private readonly Action<object> execute;

        public CommonRelayCommands(Action<object> execute)
        {
            this.execute = execute;
        }

        public event EventHandler CanExecuteChanged { add { } remove { } }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        public void Execute(object parameter)
        {
            execute(parameter);
        }
    }
}
