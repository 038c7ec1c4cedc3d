/*
 * Lists the seven values a VPN connection state can take.
 */
namespace OpenVocManager.State
{
    public enum VPNConnectionState
    {
        Connecting,
        Connected,
        Disconnecting,
        Disconnected,
        Error,
        Wait,
        Processing
    }
}
