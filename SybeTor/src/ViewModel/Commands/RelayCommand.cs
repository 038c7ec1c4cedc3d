using System;
using System.Windows.Input;

namespace SybeTor.ViewModel.Commands
{
    /// <summary>
    /// The window's buttons pass the name of a handler; anything else is a choice of the server
    /// list (a Country, a Server or an IP) and goes to SelectedItemChange.
    /// </summary>
    public class RelayCommand : ICommand
    {
        private readonly ViewModelBase viewModel;

        public RelayCommand(ViewModelBase viewModel)
        {
            this.viewModel = viewModel;
        }

        public event EventHandler CanExecuteChanged { add { } remove { } }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        public void Execute(object parameter)
        {
            switch (parameter as string)
            {
                case "Connect": viewModel.ConnectionHandler(parameter); break;
                case "Refresh": viewModel.RefreshBtnHandler(parameter); break;
                case "Website": viewModel.WebsiteBtnHandler(); break;
                case "Facebook": viewModel.FacebookBtnHandler(); break;
                case "Twitter": viewModel.TwitterBtnHandler(); break;
                case "Support": viewModel.SupportBtnHandler(); break;
                case "MailOneClick": viewModel.MailOneClickBtnHandler(); break;
                case "VoipOneClick": viewModel.VoipOneClickBtnHandler(); break;
                case "OneMonth": viewModel.OneMonthBtnHandler(); break;
                case "OneYear": viewModel.OneYearBtnHandler(); break;
                case "PrivateVpn": viewModel.PrivateVpnBtnHandler(); break;
                default: viewModel.SelectedItemChange(parameter); break;
            }
        }
    }
}
