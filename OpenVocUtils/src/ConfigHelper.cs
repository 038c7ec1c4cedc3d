/*
 * Parses single lines of an OpenVPN client configuration, one directive per private method:
 * protocol, port, server host and route address. Each method takes one line and returns the parsed
 * value, with an out flag that is true only when the line matched and produced a value. On no
 * match the result is VpnProtocol.NULL, 0 or null, and the flag is false.
 */
using System;
using static OpenVocUtils.Protocol;

namespace OpenVocUtils
{
    public static class ConfigHelper
    {
        #region PRIVATE_FUNCTIONS

        #region CONFIGURATION_PARSE
        /// <summary>
        /// Gets configuration VPN protocol from .ovpn file
        /// </summary>
        private static VpnProtocol GetConfigurationProtocol(string line, out bool flag)
        {
            // Matching is exact and case-sensitive, so "proto udp " with a trailing space or
            // "proto udp6" gives NULL with the flag false.
            if (line == "proto udp")
            {
                flag = true;
                return VpnProtocol.UDP;
            }
            if (line == "proto tcp")
            {
                flag = true;
                return VpnProtocol.TCP;
            }

            flag = false;
            return VpnProtocol.NULL;
        }

        /// <summary>
        /// Gets configuration VPN port from .ovpn file
        /// </summary>
        private static int GetConfigurationPort(string line, out bool flag)
        {
            // Any line containing "port" qualifies, but only text that parses as an integer once
            // "port " is removed succeeds: "port 1194" gives 1194, while "lport 1194" leaves
            // "l1194" and fails.
            if (line.Contains("port"))
            {
                string port = line.Replace("port ", "");
                int number = 0;

                if(Int32.TryParse(port, out number))
                {
                    flag = true;

                    return number;
                }
                else
                {
                    flag = false;

                    return 0;
                }
            }
            else
            {
                flag = false;
                return 0;
            }
        }

        /// <summary>
        /// Gets configuration VPN server IP from .ovpn file
        /// </summary>
        private static string GetConfigurationServer(string line, out bool flag)
        {
            // Only a "remote HOST [PORT] [PROTO]" line counts, and only its host is returned;
            // "remote-cert-tls server" is another directive.
            if (line.StartsWith("remote "))
            {
                string ip = line.Split(' ')[1];
                flag = true;

                return ip;
            }
            else
            {
                flag = false;
                return null;
            }
        }

        /// <summary>
        /// Gets configuration VPN route IP from .ovpn file
        /// </summary>
        private static string GetConfigurationRouteIP(string line, out bool flag)
        {
            if (line.Contains("route"))
            {
                string[] tokens = line.Split(' ');

                if (tokens.Length < 3)
                {
                    flag = false;
                    return null;
                }

                string ip = "";
                foreach (string s in tokens)
                {
                    if (s.StartsWith("route") || s.StartsWith("255"))
                    {
                        continue;
                    }
                    else
                    {
                        ip = s;
                    }
                }

                if (ip.Length > 0)
                {
                    flag = true;
                    return ip;
                }
                else
                {
                    flag = false;
                    return null;
                }

            }
            else
            {
                flag = false;
                return null;
            }
        }
        #endregion
        #endregion
    }
}
