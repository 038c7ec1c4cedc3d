using System.Windows.Controls;

namespace SybeTor.View.Dialogs
{
    /// <summary>
    /// Interaction logic for MessageDialog.xaml
    /// </summary>
    public partial class MessageDialog : UserControl
    {
        /// <summary>
        /// ViewModelBase.showMessage creates a new instance for every message it shows.
        /// </summary>
        public MessageDialog()
        {
            InitializeComponent();
        }
    }
}
