using System.Windows;
using SybeTor.ViewModel;

namespace SybeTor
{
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
            Loaded += (s, e) => ViewModel.LoadCommand.Execute(null);
        }

        private ViewModelBase ViewModel => (ViewModelBase)DataContext;

        /// <summary>
        /// A Country, a Server or an IP of the list goes to SelectedItemChange; the null of a
        /// replaced list does not.
        /// </summary>
        private void Countries_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e)
        {
            if (e.NewValue != null)
            {
                ViewModel.RelayCommand.Execute(e.NewValue);
            }
        }
    }
}
