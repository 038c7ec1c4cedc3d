// Stand-in for DotRas (Windows Remote Access Service); no tunnel is made.
// Only the enum values the clients use, plus the dial steps the stand-in dialer reports.

namespace DotRas
{
    public enum RasConnectionState
    {
        OpenPort,
        PortOpened,
        ConnectDevice,
        DeviceConnected,
        Authenticate,
        Authenticated,
        Connected,
        Disconnected
    }

    public enum RasVpnStrategy
    {
        L2tpFirst,
        IkeV2Only
    }

    public enum RasDeviceType
    {
        Vpn
    }

    public enum RasPhoneBookType
    {
        AllUsers
    }

    public enum RasPreSharedKey
    {
        Client
    }

    public enum RasEncryptionType
    {
        Require
    }
}
