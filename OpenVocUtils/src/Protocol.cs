namespace OpenVocUtils
{
    /// <summary>
    /// VPN communication protocol
    /// </summary>
    public class Protocol
    {
        /// <summary>
        /// Represents VPN protocol
        /// </summary>
        public enum VpnProtocol
        {
            /// <summary>
            /// NULL is the value returned when a line names neither protocol.
            /// </summary>
            UDP,
            TCP,
            NULL
        }
    }
}
