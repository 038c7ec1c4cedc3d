/*
 * Holds whether the side menu is open for view binding, raising PropertyChanged only when IsOpen
 * actually changes.
 */
using System.ComponentModel;

namespace SybeTor.Data
{
    public class SideMenu : INotifyPropertyChanged
    {
        /// <summary>
        /// Starts false, so the menu is closed until set.
        /// </summary>
        private bool _isOpen;

        public bool IsOpen
        {
            get
            {
                return _isOpen;
            }

            set
            {
                if (_isOpen == value)
                    return;

                _isOpen = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(IsOpen)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
