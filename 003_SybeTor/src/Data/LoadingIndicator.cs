using System.ComponentModel;
using System.Windows;

namespace SybeTor.Data
{
    public class LoadingIndicator : INotifyPropertyChanged
    {
        private Visibility _visibility;

        public Visibility Visibility
        {
            get => _visibility;
            set
            {
                _visibility = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Visibility)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
