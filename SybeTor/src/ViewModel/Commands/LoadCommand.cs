/*
 * An ICommand that is always executable and forwards Execute to the view model's OnWindowInit,
 * ignoring the parameter, so a command parameter has no effect.
 */
using System;
using System.Windows.Input;

namespace SybeTor.ViewModel.Commands
{
    /// <summary>
    /// Run once when the window has loaded.
    /// </summary>
    public class LoadCommand : ICommand
    {
        private readonly ViewModelBase viewModel;

        public LoadCommand(ViewModelBase viewModel)
        {
            this.viewModel = viewModel;
        }

        /// <summary>
        /// Subscriptions are discarded, since CanExecute never changes.
        /// </summary>
        public event EventHandler CanExecuteChanged { add { } remove { } }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        public void Execute(object parameter)
        {
            viewModel.OnWindowInit();
        }
    }
}
