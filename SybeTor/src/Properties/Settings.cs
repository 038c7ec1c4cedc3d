/*
 * Keeps the service addresses as mutable static fields, not constants; AccountUrl ends in an open
 * query key, to which GetAccountAsync appends the escaped MAC address.
 */
namespace SybeTor.Properties
{
    /// <summary>
    /// The service addresses B1Manager and UpdateUtils call.
    /// </summary>
    public static class Settings
    {
        public static string ServersUrl = "https://www.vpnprovider.example:8443/sybetor_getservers_windows.php";
        public static string AccountUrl = "https://www.vpnprovider.example:8443/sybetor_getaccount_windows.php?macaddress=";
        public static string IpUrl = "https://www.vpnprovider.example:8443/sybetor_myipaddress.php";
        public static string UpdateUrl = "https://updates.example/sybetor_windows_get_last_version.php?os=windows_ovpn";
    }
}
