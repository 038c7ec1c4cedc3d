// Stand-in for DotRas (Windows Remote Access Service); no tunnel is made.
// Entries, devices and option sets hold what the callers set; nothing is sent to Windows.

using System.Net;

namespace DotRas
{
    public class RasEntry
    {
        private RasEntry()
        {
        }

        public string Name { get; set; }
        public string PhoneNumber { get; set; }
        public RasEntryOptions Options { get; set; }
        public RasVpnStrategy VpnStrategy { get; set; }
        public int CustomAuthKey { get; set; }
        public RasEncryptionType EncryptionType { get; set; }

        public static RasEntry CreateVpnEntry(string name, string serverAddress, RasVpnStrategy strategy, RasDevice device)
        {
            return CreateVpnEntry(name, serverAddress, strategy, device, false);
        }

        /// <summary>
        /// The device and allUsers are not kept: the stand-in has one kind of device and keeps the
        /// entry in whichever phone book it is added to.
        /// </summary>
        public static RasEntry CreateVpnEntry(string name, string serverAddress, RasVpnStrategy strategy, RasDevice device, bool allUsers)
        {
            return new RasEntry { Name = name, PhoneNumber = serverAddress, VpnStrategy = strategy, Options = new RasEntryOptions() };
        }

        /// <summary>
        /// Accepted and not kept: the stand-in dialer uses only the dialer's own Credentials.
        /// </summary>
        public void UpdateCredentials(NetworkCredential credentials)
        {
        }

        /// <summary>
        /// Accepted and not kept.
        /// </summary>
        public void UpdateCredentials(RasPreSharedKey key, string value)
        {
        }
    }

    public class RasEntryOptions
    {
        public bool PreviewDomain { get; set; }
        public bool UsePreSharedKey { get; set; }
        public bool ShowDialingProgress { get; set; }
        public bool RemoteDefaultGateway { get; set; }
        public bool DoNotNegotiateMultilink { get; set; }
        public bool ReconnectIfDropped { get; set; }
        public bool RequireEap { get; set; }
        public bool RequireMSChap2 { get; set; }
    }

    public class RasDevice
    {
        private RasDevice()
        {
        }

        /// <summary>
        /// Every name is found: the stand-in answers as if the VPN device were installed.
        /// </summary>
        public static RasDevice GetDeviceByName(string name, RasDeviceType deviceType)
        {
            return new RasDevice();
        }

        public static RasDevice Create(string name, RasDeviceType deviceType)
        {
            return new RasDevice();
        }
    }

    /// <summary>
    /// The designer passes the three EAP flags (named after the Win32 RASEAPF flags); the stand-in
    /// does not use them.
    /// </summary>
    public class RasEapOptions
    {
        public RasEapOptions(bool nonInteractive, bool logOn, bool preview)
        {
        }
    }

    /// <summary>
    /// The designer passes eleven dial flags (named after the first Win32 RDEOPT flags); the
    /// stand-in does not use them.
    /// </summary>
    public class RasDialOptions
    {
        public RasDialOptions(bool usePrefixSuffix, bool pausedStates, bool ignoreModemSpeaker, bool setModemSpeaker, bool ignoreSoftwareCompression, bool setSoftwareCompression, bool disableConnectedUI, bool disableReconnectUI, bool disableReconnect, bool noUser, bool pauseOnScript)
        {
        }
    }

    /// <summary>
    /// Created by the VB form and otherwise unused; it watches nothing.
    /// </summary>
    public class RasConnectionWatcher
    {
    }
}
