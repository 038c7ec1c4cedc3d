using System;

namespace OpenVocUtils
{
    /// <summary>
    /// The openvpn configuration structure
    /// </summary>
    public class Configuration
    {
        /// <summary>
        /// The standard openvpn configuration file path
        /// </summary>
        private const string OVPN_FILE_PATH = @"\server.ovpn";
        /// <summary>
        /// Each name begins with a backslash because it is appended directly to BaseDirectory,
        /// which has no trailing separator.
        /// </summary>
        private const string OVPN_CA_PATH = @"\ca.crt";
        private const string OVPN_CERT_PATH = @"\server.crt";
        private const string OVPN_KEY_PATH = @"\server.key";

        /// <summary>
        /// The openvpn configuration file path
        /// </summary>
        public string OvpnConfig;

        /// <summary>
        /// Certification authority file path
        /// </summary>
        public string CaPath;

        /// <summary>
        /// Certificate file path
        /// </summary>
        public string CertPath;

        /// <summary>
        /// Key file path
        /// </summary>
        public string KeyPath;

        /// <summary>
        /// Base directory
        /// </summary>
        public string BaseDirectory = AppDomain.CurrentDomain.BaseDirectory + "config";

        /// <summary>
        /// All four paths are fixed when the object is built, so later changes to BaseDirectory do
        /// not update them.
        /// </summary>
        public Configuration()
        {
            OvpnConfig = BaseDirectory + OVPN_FILE_PATH;

            CaPath = BaseDirectory + OVPN_CA_PATH;

            CertPath = BaseDirectory + OVPN_CERT_PATH;

            KeyPath = BaseDirectory + OVPN_KEY_PATH;
        }

    }
}
