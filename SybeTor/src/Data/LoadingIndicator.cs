/*
 * Holds a Visibility for the view to bind to, raising PropertyChanged only on a real change.
 */
using System.ComponentModel;
using System.Windows;

namespace SybeTor.Data
{
    public class LoadingIndicator : INotifyPropertyChanged
    {
        /// <summary>
        /// Defaults to Visible, the enum's zero value, so the indicator shows until something hides
        /// it.
        /// </summary>
        private Visibility _visibility;

        public Visibility Visibility
        {
            get
            {
                return _visibility;
            }

            set
            {
                if (_visibility == value)
                    return;

                _visibility = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Visibility)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
