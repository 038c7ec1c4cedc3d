/*
 * Holds the connection model the UI binds to. Each setter stores a new value only when it differs
 * from the current one, then raises PropertyChanged with that property's name. State is the
 * central property: setting it also picks the spinner visibility and text brush for that state,
 * and raises a change for the computed ShieldImage. The remaining properties carry the server,
 * port and scramble flag read by ConnectionManager, plus plain notifying values. StateObject is a
 * separate holder for one socket's receive data.
 */
using OpenVocUtils;
using System.ComponentModel;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Threading;

namespace OpenVocManager
{
    /// <summary>
    /// Plain holder for one socket read: the socket, a receive buffer of BufferSize bytes and a
    /// StringBuilder for received text, all public and set by whoever uses it.
    /// </summary>
    public class StateObject
    {
        // Client  socket.  
        public Socket workSocket = null;

        // Size of receive buffer.  
        public const int BufferSize = 1024;

        // Receive buffer.  
        public byte[] buffer = new byte[BufferSize];

        // Received data string.  
        public StringBuilder sb = new StringBuilder();
    }

    public class Connection : INotifyPropertyChanged
    {
        private OpenVocManager.State.VPNConnectionState state;

        public OpenVocManager.State.VPNConnectionState State
        {
            get => state;
            set
            {
                if (value != state)
                {
                    state = value;
                    switch (state)
                    {
                        case OpenVocManager.State.VPNConnectionState.Connecting:
                            // Example: moving from Disconnected to Connecting shows the spinner
                            // and switches to SeaGreen, raising ConnectingAnimation, Foreground,
                            // ShieldImage and State in that order; assigning the same state again
                            // raises nothing.
                            ConnectingAnimation = Visibility.Visible;
                            Foreground = Brushes.SeaGreen;
                            break;
                        case OpenVocManager.State.VPNConnectionState.Connected:
                            ConnectingAnimation = Visibility.Collapsed;
                            Foreground = Brushes.LimeGreen;
                            break;
                        case OpenVocManager.State.VPNConnectionState.Disconnecting:
                            ConnectingAnimation = Visibility.Visible;
                            Foreground = Brushes.Orange;
                            break;
                        case OpenVocManager.State.VPNConnectionState.Disconnected:
                            ConnectingAnimation = Visibility.Collapsed;
                            Foreground = Brushes.DarkRed;
                            break;
                        case OpenVocManager.State.VPNConnectionState.Error:
                            ConnectingAnimation = Visibility.Collapsed;
                            Foreground = Brushes.Red;
                            break;
                        case OpenVocManager.State.VPNConnectionState.Wait:
                            ConnectingAnimation = Visibility.Visible;
                            Foreground = Brushes.DarkGray;
                            break;
                        // Covers any enum value not listed above.
                        default:
                            ConnectingAnimation = Visibility.Collapsed;
                            Foreground = Brushes.DarkGray;
                            break;
                    }
                    // ShieldImage has no stored value, so its change must be raised here whenever
                    // State changes, or bindings would keep showing the old icon.
                    OnPropertyChanged(nameof(ShieldImage));
                    OnPropertyChanged(nameof(State));
                }
            }
        }

        /// <summary>
        /// Derived only from State: Connected gives the connected icon, and every other state,
        /// including unlisted values, gives the disconnected one, both as pack URIs into the
        /// application's resources.
        /// </summary>
        public string ShieldImage
        {
            get
            {
                switch (State)
                {
                    case OpenVocManager.State.VPNConnectionState.Connecting:
                    case OpenVocManager.State.VPNConnectionState.Wait:
                    case OpenVocManager.State.VPNConnectionState.Disconnecting:
                    case OpenVocManager.State.VPNConnectionState.Disconnected:
                    case OpenVocManager.State.VPNConnectionState.Error:
                        return "pack://application:,,,/Resources/images/ic_shield_disconnected.png";
                    case OpenVocManager.State.VPNConnectionState.Connected:
                        return "pack://application:,,,/Resources/images/ic_shield_connected.png";
                    default:
                        return "pack://application:,,,/Resources/images/ic_shield_disconnected.png";
                }
            }
            private set
            {
            }
        }

        private string stateDescription;

        public string StateDescription
        {
            get => stateDescription;
            set
            {
                if (value != stateDescription)
                {
                    stateDescription = value;
                    OnPropertyChanged(nameof(StateDescription));
                }
            }
        }

        private string originalIp;

        public string OriginalIP
        {
            get => originalIp;
            set
            {
                if (value != originalIp)
                {
                    originalIp = value;
                    OnPropertyChanged(nameof(OriginalIP));
                }
            }
        }

        private string originalCountry;

        public string OriginalCountry
        {
            get => originalCountry;
            set
            {
                if (value != originalCountry)
                {
                    originalCountry = value;
                    OnPropertyChanged(nameof(OriginalCountry));
                }
            }
        }

        /// <summary>
        /// Auto-property without change notification; the connect path passes it unchanged into the
        /// generated config file.
        /// </summary>
        public string Port { get; set; }

        private Server vpnServer;

        /// <summary>
        /// The comparison is by reference, so a different Server object with equal content still
        /// raises a change.
        /// </summary>
        public Server VpnServer
        {
            get => vpnServer;
            set
            {
                if (value != vpnServer)
                {
                    vpnServer = value;
                    OnPropertyChanged(nameof(VpnServer));
                }
            }
        }

        private Brush foreground;

        public Brush Foreground
        {
            get => foreground;
            set
            {
                // Brushes are compared by reference, not by colour.
                if (value != foreground)
                {
                    foreground = value;
                    OnPropertyChanged(nameof(Foreground));
                }
            }
        }

        private Visibility connectingAnimation;

        public Visibility ConnectingAnimation
        {
            get => connectingAnimation;
            set
            {
                if (value != connectingAnimation)
                {
                    connectingAnimation = value;
                    OnPropertyChanged(nameof(ConnectingAnimation));
                }
            }
        }

        /// <summary>
        /// Read when the config file is written during connect.
        /// </summary>
        private bool hasScramble;

        public bool HasScramble
        {
            get => hasScramble;
            set
            {
                if (value != hasScramble)
                {
                    hasScramble = value;
                    OnPropertyChanged(nameof(HasScramble));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Every setter funnels through here; with no subscribers the null-conditional call does
        /// nothing, and handlers run on whichever thread called the setter.
        /// </summary>
        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
