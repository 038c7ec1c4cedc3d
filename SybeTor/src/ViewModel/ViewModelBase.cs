/*
 * Backs the VPN client window: it holds the account, the country and server list, dialog state and
 * the connect button logic, and drives the connection held by ConnectionManager. Construction
 * starts a timer that refreshes account info (looked up by this machine's MAC address), servers
 * and the current IP every minute through b1Manager callbacks, and starts an app update check.
 * ConnectionHandler and SelectedItemChange resolve the chosen IP to a server in Countries, set
 * Account.PrivateServer, refuse paid servers on an expired account and then call
 * ConnectIKEv2Async. Connected and Disconnected events refresh the shown IP, and messages reach
 * the view through the dialog properties, each raising PropertyChanged.
 */
using Newtonsoft.Json;
using OpenVocManager;
using OpenVocManager.State;
using OpenVocUtils;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Management;
using System.Net.NetworkInformation;
using System.Runtime.CompilerServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SybeTor.Data;
using SybeTor.Utils;
using SybeTor.View.Dialogs;
using SybeTor.ViewModel.Commands;
using SybeTor.ViewModel.Service;

namespace SybeTor.ViewModel
{
    public class ViewModelBase : INotifyPropertyChanged
    {
        /// <summary>
        /// Held in a field so the timer stays referenced for as long as the view model lives; it is
        /// created by RefreshTimed.
        /// </summary>
        private Timer RefreshTimer;
        /// <summary>
        /// Created by OnWindowInit, which must be called separately; the constructor does not start
        /// it.
        /// </summary>
        private Timer P2PCheckTimer;
        public RelayCommand RelayCommand { get; set; }
        public LoadCommand LoadCommand { get; set; }

        /// <summary>
        /// Read through ConnectionManager.lazy on every access instead of being stored here, so
        /// state set on it (port, server, handlers) lives on that value.
        /// </summary>
        public ConnectionManager ConnectionManager => ConnectionManager.lazy.Value;

        /// <summary>
        /// Last IP and geolocation fetched while disconnected; RefreshAccountinfoUI copies them
        /// into a newly fetched Account, which does not carry them.
        /// </summary>
        private string geoIP = string.Empty;
        private string currentIp = string.Empty;

        
        private OpenVocManager.Account _account;
        private object _dialogContent;
        private bool _isDialogOpen;
        private string _updateMessage;
        private string _dialogMessage;
       

        public NotifyTaskCompletion<string> UpdateTask { get; set; }

        /// <summary>
        /// Single client for every server call here: servers, account, current IP and update check.
        /// </summary>
        private B1Manager b1Manager = new B1Manager();

        public LoadingIndicator Loading { get; set; }
        public SideMenu Menu { get; set; }

        private ObservableCollection<Country> _countries;

        /// <summary>
        /// Builds menu, commands and loading indicator first, so the bindings have objects even in
        /// the designer.
        /// </summary>
        public ViewModelBase()
        {
            Menu = new SideMenu()
            {
                IsOpen = false
            };

            RelayCommand = new RelayCommand(this);
            LoadCommand = new LoadCommand(this);
            Loading = new LoadingIndicator()
            {
                Visibility = Visibility.Visible
            };

            Account = new OpenVocManager.Account();

            Countries = new ObservableCollection<Country>();
            GetMACAddress();
            // In design mode it returns early: no timers, no update check, no event handlers, and
            // UpdateAccountCommand and CancelDialogCommand stay null.
            if (DesignerProperties.GetIsInDesignMode(new DependencyObject()))
            {
              ConnectionManager.StateDescription = "Connect";
              return;
            }
            else
            {
                // The timer's due time is zero, so the first refresh of account, servers and IP
                // starts at once on a pool thread.
                RefreshTimed();
                CheckAppUpdate();
                ConnectionManager.StateDescription = "Connect";
                ConnectionManager.Port = "443";
                ConnectionManager.HasScramble = true;
                ConnectionManager.Connected += ConnectionManager_Connected;
                ConnectionManager.Disconnected += ConnectionManager_Disconnected;
            }

            // Built after the connection setup; only reached outside design mode.
            UpdateAccountCommand = new CommonRelayCommands((o) => UpdateApp(o));
            CancelDialogCommand = new CommonRelayCommands((o) => CancelDialog(o));
        }

        public ICommand UpdateAccountCommand { get;  }
        public ICommand CancelDialogCommand { get;  }

        /// <summary>
        /// Opens the download page in the default browser, closes the VPN connection, waits 200 ms
        /// and shuts the app down on the UI thread.
        /// </summary>
        public async void UpdateApp(object obj)
        {
            Process.Start("http://download.cnet.com/SybeTor/3000-2092_4-75685455.html?part=dl-&subj=dl&tag=buttone");
            
            
            // Awaited before shutdown so the IKEv2 connection is torn down before the process
            // exits.
            await ConnectionManager.DisconnectIKEv2Async();
            await Task.Delay(200);
            Application.Current.Dispatcher.Invoke(() => 
            {
                Application.Current.Shutdown();
            });
        }

        private void CancelDialog(object obj)
        {
            IsDialogOpen = false;
        }

        /// <summary>
        /// Refreshes the shown IP, then marks the shared state Disconnected so ConnectionHandler's
        /// next click takes the connect branch.
        /// </summary>
        private void ConnectionManager_Disconnected(object sender, EventArgs e)
        {
            RefreshIpAddressUI();
            ConnectionManager.State = VPNConnectionState.Disconnected;
        }

        /// <summary>
        /// Once connected, RefreshIpAddressUI shows the server's name and selected IP instead of
        /// fetching them.
        /// </summary>
        private void ConnectionManager_Connected(object sender, EventArgs e)
        {
            RefreshIpAddressUI();
        }

        /// <summary>
        /// Handles a list selection: a Server only becomes the target; a string IP also connects at
        /// once. Parameter type is matched exactly with GetType, so subclasses fall through every
        /// branch.
        /// </summary>
        public async void SelectedItemChange(object parameter)
        {
            if (parameter.GetType() == typeof(Country))
            {
                var selectedCountry = (Country)parameter;
            }
            else if (parameter.GetType() == typeof(Server))
            {
                // Selecting a server only stores it; the connection starts later from
                // ConnectionHandler.
                var server = (Server)parameter;
                ConnectionManager.VpnServer = server;
            }
            else if (parameter.GetType() == typeof(string))
            {
                // The IP is expected to appear in some server's IpList in Countries;
                // GetServerFromIp finds the owning server.
                string ip = (string)parameter;
                var serverSelected = GetServerFromIp(ip);
                ConnectionManager.VpnServer = serverSelected;
                // Account carries the private server into ConnectIKEv2Async; it is cleared for
                // ordinary servers so a previous private choice does not stick.
                if (serverSelected.IsPrivate)
                {
                    Account.PrivateServer = serverSelected.privateServer;
                }
                else
                {
                    Account.PrivateServer = null;
                }

                // Only servers that are neither free nor private need a live subscription.
                if (!serverSelected.IsFree && !serverSelected.IsPrivate)
                {
                    DateTime targetDate = Convert.ToDateTime(Account.Dtexpiry);

                    // Compare returns a positive value when now is later than the expiry, e.g. an
                    // expiry an hour ago gives 1 and the connect is refused.
                    if (DateTime.Compare(DateTime.Now, targetDate) > 0)
                    {
                        showMessage("Your Account subscription is expired. Upgrade to VIP to use the VPN.");
                        return;
                    }
                }
                // Pins the exact IP the user clicked, so ConnectionHandler will not pick a random
                // one later.
                ConnectionManager.VpnServer.SelectedIP = ip;
                await ConnectionManager.ConnectIKEv2Async(Account, Application.Current.Dispatcher);
            }
            
        }

        /// <summary>
        /// Connect button: toggles on the current state. Clicks during Processing or Disconnecting
        /// do nothing, so a second click cannot start a parallel connect or disconnect.
        /// </summary>
        public async void ConnectionHandler(object parameter)
        {
            switch (ConnectionManager.State)
            {
                
                case VPNConnectionState.Connected:
                    await ConnectionManager.DisconnectIKEv2Async();
                    break;
                case VPNConnectionState.Disconnected:

                    // A server with an empty name counts as no selection.
                    if (ConnectionManager.VpnServer == null || ConnectionManager.VpnServer.Name == null ||
                        ConnectionManager.VpnServer.Name.Length == 0)
                    {
                        showMessage("Please select a country and try again.");
                        return;
                    }

                    // With no IP pinned, one of the selected server's IPs is drawn at random.
                    if (ConnectionManager.VpnServer.SelectedIP == null || ConnectionManager.VpnServer.SelectedIP.Length == 0)
                    {
                        ConnectionManager.VpnServer.SelectedIP = GetRandomIpOfNation(ConnectionManager.VpnServer);
                    }

                    // Resolved again from the IP so the free and private flags come from the entry
                    // in Countries.
                    var server = GetServerFromIp(ConnectionManager.VpnServer.SelectedIP);

                    if (server.IsPrivate)
                    {
                        Account.PrivateServer = server.privateServer;
                    }
                    else
                    {
                        Account.PrivateServer = null;
                    }

                    // Paid servers need account info; a missing Username means the account fetch
                    // has not yet succeeded.
                    if (!server.IsFree && !server.IsPrivate)
                    {
                       

                        if (Account.Username == null)
                        {
                            showMessage("Unable to get your account info. Please check your network connection, refresh the account and try again.");
                            return;
                        }

                        DateTime targetDate = Convert.ToDateTime(Account.Dtexpiry);

                        if (DateTime.Compare(DateTime.Now, targetDate) > 0)
                        {
                            showMessage("Your Account subscription is expired. Upgrade to VIP to keep using the VPN.");
                            return;
                        }
                    }

                    await ConnectionManager.ConnectIKEv2Async(Account, Application.Current.Dispatcher);
                    break;
                case VPNConnectionState.Processing:
                    break;
                case VPNConnectionState.Disconnecting:
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Returns an ID for the machine, tried in order: the MacAddress of the first IP-enabled
        /// adapter from WMI, then the first non-empty physical address from NetworkInterface, then
        /// a generated value. Called on every refresh, so the same machine gives the same value as
        /// long as its adapters do not change.
        /// </summary>
        public string GetMACAddress()
        {
            // WMI query; the searcher, its collection and each object read are disposed by hand
            // below.
            ManagementObjectSearcher Moquery = new ManagementObjectSearcher("Select MacAddress FROM Win32_NetworkAdapterConfiguration where IPEnabled=true");
            ManagementObjectCollection MoqueryCollection = Moquery.Get();
            string macaddress = string.Empty;

            if (MoqueryCollection.Count > 0)
            {
                foreach (ManagementObject mo in MoqueryCollection)
                {
                    if (macaddress == string.Empty)
                    {
                        // Takes the first result and leaves the loop.
                        macaddress = mo["MacAddress"].ToString();
                        mo.Dispose();
                        break;
                    }
                    else
                    {
                        mo.Dispose();
                    }
                }
            }
            MoqueryCollection.Dispose();
            Moquery.Dispose();

            // Fallback when WMI returned no IP-enabled adapter.
            if (macaddress == string.Empty)
            {
                NetworkInterface[] adapters = NetworkInterface.GetAllNetworkInterfaces();
                string sMacAddress = String.Empty;
                // Keeps trying adapters until one reports a non-empty address;
                // PhysicalAddress.ToString gives hex digits without separators, unlike the WMI
                // form.
                foreach (NetworkInterface adapter in adapters)
                {
                    if (sMacAddress == String.Empty)
                    {
                        IPInterfaceProperties properties = adapter.GetIPProperties();
                        sMacAddress = adapter.GetPhysicalAddress().ToString();
                    }
                }
                macaddress = sMacAddress;
            }


            // Last resort: a random ID, different on each call.
            if (macaddress == string.Empty)
            {
                macaddress = GenerateMacAddress();
            }

            return macaddress;
        }

        /// <summary>
        /// Builds "AUTOGEN-" plus 20 random characters, 28 characters in all.
        /// </summary>
        public string GenerateMacAddress()
        {
            Random random = new Random();
            char[] chars = "ABCDEFGHIJKLMNOPQRSTUVZXW0123456789ABCDFE".ToCharArray();
            string mac = "AUTOGEN-";
            int charIndex = 0;
            for (int i = 1; i <= 20; i++)
            {
                // Next(0, 33) yields indexes 0 to 32, so only the first 33 characters of the table
                // can appear.
                charIndex = random.Next(0, 33);
                mac += chars[charIndex].ToString();
            }
            return mac;
        }
       

        /// <summary>
        /// Linear search for the first server whose IpList holds the exact IP; returns null if
        /// Countries is null or nothing matches. The flag stops the outer loops once an inner loop
        /// breaks.
        /// </summary>
        private Server FindServerByIp(string ip)
        {
            if (Countries == null)
                return null;

            Server selectedServer = null;
            bool foundServer = false;


            foreach (var country in Countries)
            {
                if (foundServer) break;

                foreach (var server in country.Servers)
                {
                    if (foundServer) break;
                    foreach (var serverIP in server.IpList)
                    {
                        if (serverIP == ip)
                        {
                            selectedServer = server;
                            foundServer = true;
                            break;
                        }
                    }
                }

            }

            return selectedServer;
        }

        /// <summary>
        /// Same search in country then server order, using Contains; returns the first server that
        /// lists the IP, or null.
        /// </summary>
        private Server GetServerFromIp(string ip)
        {
            foreach (var country in Countries)
            {
                foreach (var server in country.Servers)
                {
                    if (server.IpList.Contains(ip))
                    {
                        return server;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Looks for a private server that lists the IP, only among countries from index 5 on, and
        /// stores that server's private data on Account as a side effect.
        /// </summary>
        private bool isPrivateServer(string ip)
        {
            // With fewer than five countries there is nothing to search; with exactly five,
            // indexes 0 to 4 are all skipped and it also returns false.
            if (Countries.Count < 5)
                return false;

            foreach (var country in Countries)
            {
                // IndexOf gives the first position of an equal item, so the index is found by
                // search on each pass.
                if (Countries.IndexOf(country) >= 5)
                {
                    foreach (var server in country.Servers)
                    {
                        if (server.IsPrivate && server.IpList.Contains(ip))
                        {
                            Account.PrivateServer = server.privateServer;
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Picks one IP of the server at random; returns null for a null server.
        /// </summary>
        private string GetRandomIpOfNation(Server server)
        {
            if (server == null) return null;

            int countIpList = server.IpList.Count;
            Random random = new Random();
            // Next(0, count) is exclusive at the top: with three IPs it returns 0, 1 or 2.
            int ipIndex = random.Next(0, countIpList);
            return server.IpList.ElementAt(ipIndex);

        }

        /// <summary>
        /// Starts a timer that calls B1Manager.CloseP2PAsync at once and then every 20 seconds, on
        /// pool threads.
        /// </summary>
        public void OnWindowInit()
        {
            var startTimeSpan = TimeSpan.Zero;
            var periodTimeSpan = TimeSpan.FromSeconds(20d);
            P2PCheckTimer = new Timer(async (e) =>
            {
                await B1Manager.CloseP2PAsync();
            }, null, startTimeSpan, periodTimeSpan);
        }

        /// <summary>
        /// Replaces Countries with the fetched collection and hides the loading indicator; on
        /// failure both stay as they were.
        /// </summary>
        private async void RefreshCountryListUI()
        {
            await b1Manager.GetServersAsync((countries, result, error) =>
            {
                if (result && countries != null)
                {
                    Loading.Visibility = Visibility.Hidden;
                    Countries = countries;
                }
            });
        }

        /// <summary>
        /// Fetches the account for the given MAC address. The first successful fetch replaces
        /// Account; later ones only update type and expiry, so IP fields and the object the view
        /// binds to are kept.
        /// </summary>
        private async void RefreshAccountinfoUI(string macAddress)
        {
            await b1Manager.GetAccountAsync(macAddress, (account, result, error) =>
            {
                if (result && account != null)
                {
                    // An Answer of Null is treated as a failed contact with the server, and
                    // Account is left unchanged.
                    if (account.Answer == OpenVocManager.Account.AccountLastAnswer.Null)
                    {
                        showMessage("There was a problem when we tried to contact our server. A network problem may be the cause, please check your internet connection and try again.");
                        return;
                    }

                    // Replacing Account raises PropertyChanged; the new object gets the cached IP
                    // and location, which it does not carry.
                    if (Account.Username == null)
                    {
                        Account = account;
                        Account.IP = currentIp;
                        Account.IpGeoLocation = geoIP;
                    }
                    else
                    {
                        Account.AccountType = account.AccountType;
                        Account.Dtexpiry = account.Dtexpiry;
                    }
                }
            });
        }

        /// <summary>
        /// Shows the current public IP: while connected, the server's name and selected IP;
        /// otherwise values fetched from the server.
        /// </summary>
        private async void RefreshIpAddressUI()
        {
            if (ConnectionManager.State == VPNConnectionState.Connected)
            {
                Account.IpGeoLocation = ConnectionManager.VpnServer.Name;
                Account.IP = ConnectionManager.VpnServer.SelectedIP;
            }
            else
            {
                // On failure the callback's error message is shown in a dialog.
                await b1Manager.GetCurrentIpInfoAsync((dictionary, result, error) =>
                {
                    if (result)
                    {
                        Account.IpGeoLocation = dictionary["geoIP"];
                        Account.IP = dictionary["ip"];
                        // Cached so a later account replacement in RefreshAccountinfoUI can
                        // restore them.
                        geoIP = dictionary["geoIP"];
                        currentIp = dictionary["ip"];
                    }
                    else
                    {
                        showMessage(error.Message);
                    }
                });
            }
        }

        /// <summary>
        /// Manual refresh: closes the menu and shows the loading indicator, which only
        /// RefreshCountryListUI hides again. The three refreshes are async void and not awaited, so
        /// they run side by side and finish in any order.
        /// </summary>
        public void RefreshBtnHandler(object parameter)
        {
            Menu.IsOpen = false;
            Loading.Visibility = Visibility.Visible;
            RefreshAccountinfoUI(GetMACAddress());
            RefreshCountryListUI();
            RefreshIpAddressUI();
        }

        /// <summary>
        /// Repeats the manual refresh every minute, first at once, but without touching the menu or
        /// the loading indicator.
        /// </summary>
        private void RefreshTimed()
        {
            var startTimeSpan = TimeSpan.Zero;
            var periodTimeSpan = TimeSpan.FromMinutes(1);

            // Runs on a pool thread; the refresh methods change bound properties from there.
            RefreshTimer = new Timer((e) =>
            {
                RefreshAccountinfoUI(GetMACAddress());
                RefreshCountryListUI();
                RefreshIpAddressUI();
            }, null, startTimeSpan, periodTimeSpan);

        }

        public void WebsiteBtnHandler()
        {
            Process.Start("https://www.product-site.example/");
        }

        public void FacebookBtnHandler()
        {
            Process.Start("https://www.facebook.com/SybeTor/");
        }

        public void TwitterBtnHandler()
        {
            Process.Start("https://twitter.com/sybetor");
        }

        public void SupportBtnHandler()
        {
            Process.Start("https://support.maker-site.example/en/product/doku.php");
        }

        public void MailOneClickBtnHandler()
        {
            Process.Start("https://www.mail-product.example");
        }

        public void VoipOneClickBtnHandler()
        {
            Process.Start("http://www.voice-product.example/");
        }

        public void OneMonthBtnHandler()
        {
            // The username is URL-escaped ("a b" becomes "a%20b"); a missing username sends an
            // empty value.
            Process.Start("https://billing.payments-host.example/paypal/paypal-redirect.php?code=VPN-WINDOWS-1MONTH-TRIAL&username=" + Uri.EscapeDataString(Account.Username ?? string.Empty));
        }

        public void OneYearBtnHandler()
        {
            Process.Start("https://billing.payments-host.example/paypal/paypal-redirect.php?code=VPN-WINDOWS-1YEAR-TRIAL&username=" + Uri.EscapeDataString(Account.Username ?? string.Empty));
        }

        public void PrivateVpnBtnHandler()
        {
            Process.Start("https://www.partner-vpn.example");
        }
      
        /// <summary>
        /// Setter raises PropertyChanged only when a different object is assigned, so changes to
        /// fields of the same Account do not raise it here.
        /// </summary>
        public OpenVocManager.Account Account
        {
            get
            {
                return _account;
            }

            set
            {
                if (_account == value)
                    return;

                _account = value;
                OnPropertyChanged(nameof(Account));
            }
        }

        
        /// <summary>
        /// Wraps the update check task so its completion is reported through PropertyChanged.
        /// </summary>
        private void CheckAppUpdate()
        {
            UpdateTask = new NotifyTaskCompletion<string>(b1Manager.CheckAppUpdateAsync());

            UpdateTask.PropertyChanged += UpdateTask_PropertyChanged;

        }

        /// <summary>
        /// Reacts only when the task completed successfully; faults or other property changes show
        /// nothing.
        /// </summary>
        private void UpdateTask_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "IsSuccessfullyCompleted")
            {
                string lastVersion = (sender as NotifyTaskCompletion<string>).Result;
                string currVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
                if (lastVersion != String.Empty &&  currVersion != lastVersion)
                {
                    DialogContent = new UpdateDialog();
                    IsDialogOpen = true;
                    UpdateMessage = "SybeTor " + lastVersion + " is now available. Update it to enjoy the latest improvements and features!";
                }
            }
        }

        /// <summary>
        /// Each call puts a new MessageDialog into DialogContent, so an open update dialog is
        /// replaced by the message.
        /// </summary>
        private void showMessage(string message)
        {
            // The timed refresh calls back on a pool thread: the dialog is made on the UI thread.
            Application.Current.Dispatcher.Invoke(() =>
            {
                DialogContent = new View.Dialogs.MessageDialog();
                IsDialogOpen = true;
                DialogMessage = message;
            });
        }
        /// <summary>
        /// Setters here raise PropertyChanged only when the value really changes, so setting the
        /// same value does not refresh bound views.
        /// </summary>
        public object DialogContent
        {
            get
            {
                return _dialogContent;
            }

            set
            {
                if (_dialogContent == value)
                    return;

                _dialogContent = value;
                OnPropertyChanged(nameof(DialogContent));
            }
        }

        /// <summary>
        /// Set to false by CancelDialog; DialogContent is left as it was.
        /// </summary>
        public bool IsDialogOpen
        {
            get
            {
                return _isDialogOpen;
            }

            set
            {
                if (_isDialogOpen == value)
                    return;

                _isDialogOpen = value;
                OnPropertyChanged(nameof(IsDialogOpen));
            }
        }

        public string UpdateMessage
        {
            get
            {
                return _updateMessage;
            }

            set
            {
                if (_updateMessage == value)
                    return;

                _updateMessage = value;
                OnPropertyChanged(nameof(UpdateMessage));
            }
        }

        public string DialogMessage
        {
            get
            {
                return _dialogMessage;
            }

            set
            {
                if (_dialogMessage == value)
                    return;

                _dialogMessage = value;
                OnPropertyChanged(nameof(DialogMessage));
            }
        }
        /// <summary>
        /// RefreshCountryListUI replaces the whole collection, so views follow through this
        /// property's change event, not through collection change events.
        /// </summary>
        public ObservableCollection<Country> Countries
        {
            get
            {
                return _countries;
            }

            set
            {
                if (_countries == value)
                    return;

                _countries = value;
                OnPropertyChanged(nameof(Countries));
            }
        }
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// CallerMemberName fills the name when it is left out; the setters pass nameof explicitly.
        /// With no subscribers the null check skips the call.
        /// </summary>
        protected virtual void OnPropertyChanged([CallerMemberName]string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        
    }
}
