/*
 * Holds one account's details and notifies WPF bindings through PropertyChanged, with each
 * notifying setter passing its own property name. Only Username, Dtexpiry, AccountType,
 * IpGeoLocation and IP notify; Password, Certificate, PrivateKey, PrivateServer and Answer change
 * silently, so a view bound to them keeps showing the old value after a change.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Threading;

namespace OpenVocManager
{
    public class Account : INotifyPropertyChanged
    {
        /// <summary>
        /// A new Account's Answer is OK, the first member with value 0, until something sets it;
        /// GetAccountAsync in B1Manager sets Null when the account request throws.
        /// </summary>
        public enum AccountLastAnswer
        {
            OK,
            KO,
            Null
        }

        private string username;

        public string Username
        {
            get => username; 
            set
            {
                // Notifies only on a real change (an ordinal string compare), so assigning the
                // same name again raises nothing.
                if (value != username)
                {
                    username = value;
                    OnPropertyChanged(nameof(Username));
                }
            }
        }

        public PrivateServer PrivateServer { get; set; }

        public string Dtexpiry
        {
            get => dtexpiry;
            set
            {
                if (value != dtexpiry)
                {
                    dtexpiry = value;
                    OnPropertyChanged(nameof(Dtexpiry));
                }
            }
        }

        private string dtexpiry;


        public string AccountType
        {
            get => accountType;
            set
            {
                if (value != accountType)
                {
                    accountType = value;
                    OnPropertyChanged(nameof(AccountType));
                }
            }
        }

        private string accountType;

        public string Password { get; set; }

        public string Certificate { get; set; }

        public string PrivateKey { get; set; }

        public string IpGeoLocation
        {
            get => ipGeoLocation;
            set
            {
                if (value != ipGeoLocation)
                {
                    ipGeoLocation = value;
                }
                // Raised outside the check, so assigning the same location again still notifies,
                // unlike Username.
                OnPropertyChanged(nameof(IpGeoLocation));
            }
        }

        private string ipGeoLocation;

        public string IP
        {
            get => ip;
            set
            {
                if (value != ip)
                {
                    ip = value;
                }
                OnPropertyChanged(nameof(IP));
            }
        }

        private string ip;

        public AccountLastAnswer Answer
        {
            get => answer;
            set
            {
                if (value != answer)
                {
                    answer = value;
                }
            }
        }

        private AccountLastAnswer answer;

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string propertyName)
        {
            // The null-conditional call skips raising when no handler is attached, so setters may
            // run before any view binds.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
