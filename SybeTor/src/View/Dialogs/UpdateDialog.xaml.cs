using System.Windows.Controls;

namespace SybeTor.View.Dialogs
{
    /// <summary>
    /// Interaction logic for UpdateDialog.xaml
    /// </summary>
    public partial class UpdateDialog : UserControl
    {
        /// <summary>
        /// ViewModelBase creates this when the reported version differs from the running assembly's
        /// version.
        /// </summary>
        public UpdateDialog()
        {
            InitializeComponent();
        }
    }
}
