/*
 * Finds, installs and prepares OpenVPN on Windows and writes the files a client connection reads.
 * LocateOpenVPN tries the machine PATH, then Program Files, then the registry, and returns the
 * first openvpn.exe found or null. silentInstallOpenVpn starts a bundled installer and returns at
 * once; its Exited handler later launches the installed openvpn.exe and raises
 * silentInstallComplete. The certificate, key and CA writers each have a matching check that
 * reports true when the file is missing or differs from the expected text. CreateOvpnFile writes
 * server.ovpn, which names those three files, into the same config folder under the base
 * directory, and that folder must already exist for any writer to succeed.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace OpenVocUtils
{
    public static class UtilsHelper
    {
        #region PUBLIC

        /// <summary>
        /// Gets OpenVPN installation status
        /// </summary>
        public static string LocateOpenVPN()
        {
            /*
             * 0. Check if exe_path is in PATH
             */
            string pathvar = Environment.GetEnvironmentVariable("PATH", EnvironmentVariableTarget.Machine);
            // Only the machine-level PATH is read, so entries in the user PATH are not searched.
            // Directories are tried in order, and the first one holding openvpn.exe wins.
            string[] pathelements = pathvar.Split(Path.PathSeparator);
            foreach (string pathelement in pathelements)
            {
                string exe_path = Path.Combine(pathelement, "openvpn.exe");
                try
                {
                    // An entry whose directory can't be reached is skipped by the catch, and the
                    // search moves on to the next entry.
                    if (new FileInfo(exe_path).Exists)
                        return exe_path;
                }
                catch (DirectoryNotFoundException) { }
            }

            /*
             * 1. Try to find OpenVPN installation in the default location
             */
            {
                // With a typical Program Files folder this gives "C:\Program
                // Files\openvpn\bin\openvpn.exe"; in a 32-bit process ProgramFiles resolves to the
                // x86 folder instead.
                string default_path = "openvpn" + Path.DirectorySeparatorChar + "bin" + Path.DirectorySeparatorChar + "openvpn.exe";
                string exe_path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), default_path);
                try { 
                    if (File.Exists(exe_path)) return exe_path;
                }
                catch (DirectoryNotFoundException) { }
            }

            /*
             * 2. Query registry for the path.
             *
             * HKLM\SOFTWARE\OpenVPN is used with OpenVPN >= 2.5
             * HKLM\SOFTWARE\Wow6432Node\OpenVPN is used with OpenVPN <= 2.4
             */
            {
                // The second key is tried only when the first is absent. If the first key exists
                // but has no usable exe_path, the search ends with null.
                RegistryKey pathkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\OpenVPN");
                if (pathkey == null) pathkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\OpenVPN");
                if (pathkey != null) {
                    using (pathkey)
                    {
                        string exe_path = null;
                        try
                        {
                            // GetValueKind throws IOException when exe_path is missing, and the
                            // catch turns that into a fall-through to null. A value of another
                            // kind leaves exe_path null, and File.Exists(null) returns false.
                            if (pathkey.GetValueKind("exe_path") == RegistryValueKind.String)
                                exe_path = (string)pathkey.GetValue("exe_path");
                            if (File.Exists(exe_path)) return exe_path;
                        }
                        catch (System.IO.IOException) { }
                    }
                }
            }
            // null means none of the three searches found the executable, and callers must check
            // for it before use.
            return null;
        }

        /// <summary>
        /// Returns as soon as the installer has started. Completion is reported only through
        /// silentInstallComplete, which M_process_Exited raises on exit code 0.
        /// </summary>
        public static void silentInstallOpenVpn()
        {
            // The installer is read from, and installs into, the same ovpn folder under the base
            // directory. M_process_Exited looks for bin\openvpn.exe below that folder, so the two
            // paths must stay in step.
            string path = AppDomain.CurrentDomain.BaseDirectory + "ovpn";
            string installerPath = path + "\\ovpn-x86_64.exe";
            string arguments = @"/S /D=" + path;

            ProcessStartInfo processInfo = new ProcessStartInfo()
            {
                FileName = installerPath,
                Arguments = arguments,
                WindowStyle = ProcessWindowStyle.Hidden,
                UseShellExecute = true,
                CreateNoWindow = true,

            };

            // Disposed in M_process_Exited, once its exit code is read.
            Process m_process = new Process()
            {
                StartInfo = processInfo,
                EnableRaisingEvents = true
            };

            // The handler is attached before Start, and EnableRaisingEvents must be true, or
            // Exited never fires and the completion event is never raised.
            m_process.Exited += new EventHandler(M_process_Exited);
            m_process.Start();
        }

        /// <summary>
        /// Looks through the 32-bit uninstall list for an entry whose display name and help link
        /// both match fixed values, then runs MsiExec to remove that product silently. Uninstall
        /// strings not containing "MsiExec.exe" are left alone.
        /// </summary>
        public static void UninstallOldApp()
        {
            try
            {
                string UninstallName = string.Empty;
                // Only the WOW6432Node view is read, so an entry registered in the 64-bit
                // uninstall list is not found.
                string UninstallRegistryKey = @"SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall";
                using (RegistryKey registry = Registry.LocalMachine.OpenSubKey(UninstallRegistryKey))
                {
                    // If more than one subkey matches, the last one enumerated supplies the
                    // uninstall string.
                    foreach (string keyname in registry.GetSubKeyNames())
                    {
                        using (RegistryKey subkey = registry.OpenSubKey(keyname))
                        {
                            // Both values must match exactly. A subkey missing either value gives
                            // null and doesn't match, while a value stored as a non-string throws
                            // InvalidCastException into the outer catch.
                            if ((string)subkey.GetValue("DisplayName") == "SybeTor" &&
                                (string)subkey.GetValue("HelpLink") == "https://support.garrofen.net/sybetor")
                            {
                                UninstallName = (string)subkey.GetValue("UninstallString");
                            }
                        }
                    }
                }

                // When nothing matched, UninstallName stays empty and Contains is false, so no
                // process runs. The check is case-sensitive, so "msiexec.exe" in lower case is not
                // recognised.
                if (UninstallName.Contains("MsiExec.exe"))
                {
                    // Example: "MsiExec.exe /I{...}" splits into "MsiExec.exe" and "/I{...}"; the
                    // product code of the second token is passed on with /X to remove it and /qn
                    // for a silent run, whatever switch the entry gives. Extra tokens are dropped.
                    string[] split = UninstallName.Split(' ');
                    if (split != null && split.Length > 1)
                    {
                        // A second token shorter than two characters makes Substring throw, and
                        // the catch below ends the method.
                        ProcessStartInfo processInfo = new ProcessStartInfo()
                        {
                            FileName = "MsiExec.exe",
                            Arguments = "/X" + split[1].Substring(2) + " " + "/qn",
                            WindowStyle = ProcessWindowStyle.Hidden,
                            UseShellExecute = true,
                            CreateNoWindow = true,

                        };

                        // Disposing releases only this object's handle. MsiExec keeps running, and
                        // this method does not wait for it to finish or check its result.
                        using (Process m_process = new Process()
                        {
                            StartInfo = processInfo
                        })
                        {
                            m_process.Start();
                        }

                    }
                }
            }
            catch (Exception e)
            {
                // Any failure ends here, for example when the uninstall key is absent and
                // OpenSubKey returns null, which throws on GetSubKeyNames. The message goes to the
                // console and callers receive no signal.
                Console.WriteLine(e.Message);
            }
            
        }

        /// <summary>
        /// The empty delegate lets Invoke run with no subscribers attached. The event is raised
        /// from the Exited callback with a null sender, and without a SynchronizingObject that
        /// callback runs on a thread-pool thread, so UI subscribers must marshal back themselves.
        /// </summary>
        public static event EventHandler silentInstallComplete = delegate { };
        #endregion

        #region PRIVATE

        /// <summary>
        /// Runs once per installer process. On exit code 0 it starts the newly installed
        /// openvpn.exe with no arguments and then raises silentInstallComplete. On any other code
        /// nothing is started and no event is raised. ExitCode must be read before the sender is
        /// disposed, because it can't be read afterwards.
        /// </summary>
        private static void M_process_Exited(object sender, EventArgs e)
        {
            if (((Process)sender).ExitCode == 0)
            {
                Debug.WriteLine("Process exited with exit code " + ((Process)sender).ExitCode);
                Debug.WriteLine("OpenVPN installation complete");

                string path = AppDomain.CurrentDomain.BaseDirectory + "ovpn";

                // This must be the folder passed to the installer as /D= in silentInstallOpenVpn,
                // plus bin\openvpn.exe.
                string executablePath = path + "\\bin\\openvpn.exe";

                ProcessStartInfo processInfo = new ProcessStartInfo()
                {
                    FileName = executablePath,
                    WindowStyle = ProcessWindowStyle.Hidden,
                    UseShellExecute = true,
                    CreateNoWindow = true,

                };

                using (Process m_process = new Process()
                {
                    StartInfo = processInfo
                })
                {
                    // As in UninstallOldApp, disposing does not stop openvpn.exe; it keeps running
                    // after this block.
                    m_process.Start();
                }

                // This fires right after openvpn.exe is started, without waiting for that process
                // to do anything.
                silentInstallComplete.Invoke(null, new EventArgs());
            }
            ((Process)sender).Dispose();
        }
        #endregion

        #region LOAD CONFIG

        /// <summary>
        /// Appends the full paths of matching files to dest, depth-first: a directory's own files
        /// come before those of its subdirectories. extension is given without a dot, so "ovpn"
        /// becomes the pattern "*.ovpn". Access errors are not caught here and reach the caller.
        /// </summary>
        public static void GetConfigFiles(DirectoryInfo di, List<string> dest, String extension, bool recursive)
        {
            FileInfo[] fis = di.GetFiles("*." + extension);
            foreach (FileInfo fi in fis)
            {
                dest.Add(fi.FullName);
            }

            if (recursive)
            {
                DirectoryInfo[] dis = di.GetDirectories();
                foreach (DirectoryInfo subdir in dis)
                {
                    GetConfigFiles(subdir, dest, extension, recursive);
                }
            }
        }

        /// <summary>
        /// Locate a directory containing OpenVPN .ovpn configs, given the path to openvpn.exe
        /// </summary>
        public static String LocateOpenVPNConfigDir(String vpnbin)
        {
            // Goes two levels up from the executable and then into config: "C:\Program
            // Files\OpenVPN\bin\openvpn.exe" resolves through "..\..\config" to "C:\Program
            // Files\OpenVPN\config".
            string dir = Path.GetFullPath(Path.Combine(vpnbin, string.Join(Path.DirectorySeparatorChar.ToString(), "..", "..", "config")));
            try
            {
                if (new DirectoryInfo(dir).Exists) return dir;
            }
            catch (DirectoryNotFoundException) { }
            // null means no config folder was found, and LocateOpenVPNConfigs accepts it directly.
            return null;
        }

        /// <summary>
        /// Recursively locate .ovpn files in dir and return them as a list
        /// </summary>
        public static List<string> LocateOpenVPNConfigs(String configdir)
        {
            List<string> configs = new List<string>();
            // Null or empty input yields an empty list instead of an exception, which matches the
            // null that LocateOpenVPNConfigDir returns.
            if (configdir == null || configdir.Length == 0) return configs;
            try
            {
                // A directory that vanishes is swallowed, giving an empty or partial list. Paths
                // added before the failure stay in the list.
                GetConfigFiles(new DirectoryInfo(configdir), configs, "ovpn", true);
            }
            catch (DirectoryNotFoundException) { }
            return configs;
        }
        #endregion


        #region CERT_METHODS

        /// <summary>
        /// Creates new certification file
        /// </summary>
        public static void CreateCertFile(string cert)
        {
            // Overwrites any existing server.crt. WriteLine adds a newline after cert, which
            // IsCertCorrupted ignores because it strips Environment.NewLine from both sides before
            // comparing.
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\server.crt";

            using (StreamWriter outputFile = new StreamWriter(file))
            {
                outputFile.WriteLine(cert);
            }
        }
        /// <summary>
        /// Checks if certification file has been changed
        /// <para>Returns true if it's corrupted</para>
        /// </summary>
        public static bool IsCertCorrupted(string cert)
        {
            // Compares the whole file with cert after removing every Environment.NewLine from
            // both, so "\r\n" breaks on Windows don't matter. A file with bare "\n" endings keeps
            // them, however, and compares unequal.
            bool corrupted = false;
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\server.crt";

            if (File.Exists(file))
            {
                using (StreamReader reader = new StreamReader(file))
                { 
                    string localCert = reader.ReadToEnd();
                        
                    localCert = localCert.Replace(Environment.NewLine, "");
                    cert = cert.Replace(Environment.NewLine, "");

                    if (localCert != cert)
                    {
                        corrupted = true;
                    }
                }
            }
            else
            {
                // A missing file counts as corrupted, so a caller that rewrites the file on true
                // also covers the first run.
                corrupted = true;
            }

            return corrupted;
        }

        /// <summary>
        /// Creates new private key file
        /// </summary>
        public static void CreatePrivateKeyFile(string key)
        {
            // Overwrites server.key, with the same trailing newline that IsPrivateKeyCorrupted
            // strips before comparing.
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\server.key";

            using (StreamWriter outputFile = new StreamWriter(file))
            {
                outputFile.WriteLine(key);
            }
        }
        /// <summary>
        /// Checks if private key file has been changed
        /// <para>Returns true if it's corrupted</para>
        /// </summary>
        public static bool IsPrivateKeyCorrupted(string key)
        {
            // Uses the same rules as IsCertCorrupted, applied to server.key and the given key
            // text.
            bool corrupted = false;
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\server.key";

            if (File.Exists(file))
            {
                using (StreamReader reader = new StreamReader(file))
                {
                    string localKey = reader.ReadToEnd();

                    localKey = localKey.Replace(Environment.NewLine, "");
                    key = key.Replace(Environment.NewLine, "");

                    if (localKey != key)
                    {
                        corrupted = true;
                    }
                }
            }
            else
            {
                corrupted = true;
            }

            return corrupted;
        }
        #endregion

        #region CA
        /// <summary>
        /// Create new ca.crt file
        /// </summary>
        public static void CreateCAFile()
        {
            // Writes a fixed 27-line PEM certificate, one switch case per line. IsCACorrupted
            // checks each line by index against the same text, so any edit here must be mirrored
            // there.
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\ca.crt";

            using (StreamWriter outputFile = new StreamWriter(file))
            {
                string CaLine = string.Empty;

                // The inclusive bound runs line from 0 through 26, giving 27 lines.
                for (int line = 0; line <= 26; line++)
                {
                    switch (line)
                    {
                        case 0:
                            CaLine = "-----BEGIN CERTIFICATE-----";
                            break;
                        case 1:
                            CaLine = "MIIEiTCCA3GgAwIBAgIJAM1eY01H37mUMA0GCSqGSIb3DQEBBQUAMIGJMQswCQYD";
                            break;
                        case 2:
                            CaLine = "VQQGEwJBRTEOMAwGA1UECBMFRHViYWkxDjAMBgNVBAcTBUR1YmFpMRkwFwYDVQQK";
                            break;
                        case 3:
                            CaLine = "ExBLcnlwdG90ZWwgZnogbGxjMRwwGgYDVQQDExNLcnlwdG90ZWwgZnogbGxjIENB";
                            break;
                        case 4:
                            CaLine = "MSEwHwYJKoZIhvcNAQkBFhJpbmZvQGtyeXB0b3RlbC5uZXQwHhcNMTAxMjA5MTA1";
                            break;
                        case 5:
                            CaLine = "ODE1WhcNMjAxMjA2MTA1ODE1WjCBiTELMAkGA1UEBhMCQUUxDjAMBgNVBAgTBUR1";
                            break;
                        case 6:
                            CaLine = "YmFpMQ4wDAYDVQQHEwVEdWJhaTEZMBcGA1UEChMQS3J5cHRvdGVsIGZ6IGxsYzEc";
                            break;
                        case 7:
                            CaLine = "MBoGA1UEAxMTS3J5cHRvdGVsIGZ6IGxsYyBDQTEhMB8GCSqGSIb3DQEJARYSaW5m";
                            break;
                        case 8:
                            CaLine = "b0BrcnlwdG90ZWwubmV0MIIBIjANBgkqhkiG9w0BAQEFAAOCAQ8AMIIBCgKCAQEA";
                            break;
                        case 9:
                            CaLine = "vvkn0fj2irLVgxqgFVlNSM/z2yjak87G2kZXcWy19881tBTs/4Wd2sttvstL8EYR";
                            break;
                        case 10:
                            CaLine = "uYxzUqzOzFJuMyN0t4dnw2eUlcYTLeICtWsOWE8zxUcRR2qtNuTGk/kzJLidiEeY";
                            break;
                        case 11:
                            CaLine = "g0VM+uAgBoM9MrIRW2D1gPu/eYysA5gfSjwV5QMgG5IOM/gVJFIxlIEXAMEDTqT2";
                            break;
                        case 12:
                            CaLine = "12kZQ+MF6Xk89f0HWqSY0IFxlFwBtFl+spWmdwj8GZ7Zb9f8DT4gFv1opruRQme/";
                            break;
                        case 13:
                            CaLine = "/1Szqx6P5gW4K2XkVeSQZxGebVyjLntj8XJaC83tEeiTuvMBaGS+DrkPSz62MsH7";
                            break;
                        case 14:
                            CaLine = "JlBJk9lPH0q7ZMX29nnP3wIDAQABo4HxMIHuMB0GA1UdDgQWBBTie7fORB9iRunu";
                            break;
                        case 15:
                            CaLine = "gtZJ0x2CzmSk1DCBvgYDVR0jBIG2MIGzgBTie7fORB9iRunugtZJ0x2CzmSk1KGB";
                            break;
                        case 16:
                            CaLine = "j6SBjDCBiTELMAkGA1UEBhMCQUUxDjAMBgNVBAgTBUR1YmFpMQ4wDAYDVQQHEwVE";
                            break;
                        case 17:
                            CaLine = "dWJhaTEZMBcGA1UEChMQS3J5cHRvdGVsIGZ6IGxsYzEcMBoGA1UEAxMTS3J5cHRv";
                            break;
                        case 18:
                            CaLine = "dGVsIGZ6IGxsYyBDQTEhMB8GCSqGSIb3DQEJARYSaW5mb0BrcnlwdG90ZWwubmV0";
                            break;
                        case 19:
                            CaLine = "ggkAzV5jTUffuZQwDAYDVR0TBAUwAwEB/zANBgkqhkiG9w0BAQUFAAOCAQEAJ2uv";
                            break;
                        case 20:
                            CaLine = "dw1+JvV/TEIsEIQuNgI+YJqb2Bgoz1e9K/QTwz96VwPjnnIS/qC114+VgLSjf97k";
                            break;
                        case 21:
                            CaLine = "JEYreeRzFipX81cd+qW7jnuO98eDuBgq+nWkPyJpsYsN7uGtDZdN/yhpaiF2Uh8Y";
                            break;
                        case 22:
                            CaLine = "ShXM79DUJMVwganRMvwzxmZJv1wPar5xFzWv4Q/L7SYXDZFsRHSceozNl4gRm6r0";
                            break;
                        case 23:
                            CaLine = "PgzDjgSOLbx2y2ONVJZ5IibAu9PZPXfAVs3xHvLu+4IRQlmX/bW6QiLuVGe5XSFz";
                            break;
                        case 24:
                            CaLine = "tLi5o1858helyOJvTNqqQ/ekyzihF/t0xugzumReLVe/4y9k7zGVKImK/Ut93TYw";
                            break;
                        case 25:
                            CaLine = "+3U7JdCKdL59TqzjLQ==";
                            break;
                        case 26:
                            CaLine = "-----END CERTIFICATE-----";
                            break;

                    }

                    // CaLine is not reset between iterations, so an index with no case would
                    // repeat the previous line instead of writing nothing.
                    outputFile.WriteLine(CaLine);
                }
            }
        }
        /// <summary>
        /// Checks if CA file has been changed<para/>
        /// Returns true if it's corrupted
        /// </summary>
        public static bool IsCACorrupted()
        {
            // Reports true when ca.crt is missing, when any of its first 27 trimmed lines differs
            // from the text CreateCAFile writes, or when the line count is not 27. The whole file
            // is always scanned; there is no early exit once a mismatch is found.
            bool corrupted = false;
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\ca.crt";

            if (File.Exists(file))
            {
                // ReadLines is lazy, so each Count() and ElementAt call rereads the file from the
                // start. A file changed during the loop can therefore be judged on mixed content.
                IEnumerable<string> list = File.ReadLines(file);

                for (int index = 0; index < list.Count(); index++)
                {
                    // Trim lets surrounding spaces or a stray carriage return pass. The comparison
                    // after it is exact and case-sensitive.
                    string line = list.ElementAt(index).Trim();

                    // Lines past index 26 match no case; the line count below catches a file
                    // that is cut short or has content after the end marker.
                    switch (index)
                    {
                        case 0:
                            if (line != "-----BEGIN CERTIFICATE-----")
                            {
                                corrupted = true;
                            }
                            break;
                        case 1:
                            if (line != "MIIEiTCCA3GgAwIBAgIJAM1eY01H37mUMA0GCSqGSIb3DQEBBQUAMIGJMQswCQYD")
                            {
                                corrupted = true;
                            }
                            break;
                        case 2:
                            if (line != "VQQGEwJBRTEOMAwGA1UECBMFRHViYWkxDjAMBgNVBAcTBUR1YmFpMRkwFwYDVQQK")
                            {
                                corrupted = true;
                            }
                            break;
                        case 3:
                            if (line != "ExBLcnlwdG90ZWwgZnogbGxjMRwwGgYDVQQDExNLcnlwdG90ZWwgZnogbGxjIENB")
                            {
                                corrupted = true;
                            }
                            break;
                        case 4:
                            if (line != "MSEwHwYJKoZIhvcNAQkBFhJpbmZvQGtyeXB0b3RlbC5uZXQwHhcNMTAxMjA5MTA1")
                            {
                                corrupted = true;
                            }
                            break;
                        case 5:
                            if (line != "ODE1WhcNMjAxMjA2MTA1ODE1WjCBiTELMAkGA1UEBhMCQUUxDjAMBgNVBAgTBUR1")
                            {
                                corrupted = true;
                            }
                            break;
                        case 6:
                            if (line != "YmFpMQ4wDAYDVQQHEwVEdWJhaTEZMBcGA1UEChMQS3J5cHRvdGVsIGZ6IGxsYzEc")
                            {
                                corrupted = true;
                            }
                            break;
                        case 7:
                            if (line != "MBoGA1UEAxMTS3J5cHRvdGVsIGZ6IGxsYyBDQTEhMB8GCSqGSIb3DQEJARYSaW5m")
                            {
                                corrupted = true;
                            }
                            break;
                        case 8:
                            if (line != "b0BrcnlwdG90ZWwubmV0MIIBIjANBgkqhkiG9w0BAQEFAAOCAQ8AMIIBCgKCAQEA")
                            {
                                corrupted = true;
                            }
                            break;
                        case 9:
                            if (line != "vvkn0fj2irLVgxqgFVlNSM/z2yjak87G2kZXcWy19881tBTs/4Wd2sttvstL8EYR")
                            {
                                corrupted = true;
                            }
                            break;
                        case 10:
                            if (line != "uYxzUqzOzFJuMyN0t4dnw2eUlcYTLeICtWsOWE8zxUcRR2qtNuTGk/kzJLidiEeY")
                            {
                                corrupted = true;
                            }
                            break;
                        case 11:
                            if (line != "g0VM+uAgBoM9MrIRW2D1gPu/eYysA5gfSjwV5QMgG5IOM/gVJFIxlIEXAMEDTqT2")
                            {
                                corrupted = true;
                            }
                            break;
                        case 12:
                            if (line != "12kZQ+MF6Xk89f0HWqSY0IFxlFwBtFl+spWmdwj8GZ7Zb9f8DT4gFv1opruRQme/")
                            {
                                corrupted = true;
                            }
                            break;
                        case 13:
                            if (line != "/1Szqx6P5gW4K2XkVeSQZxGebVyjLntj8XJaC83tEeiTuvMBaGS+DrkPSz62MsH7")
                            {
                                corrupted = true;
                            }
                            break;
                        case 14:
                            if (line != "JlBJk9lPH0q7ZMX29nnP3wIDAQABo4HxMIHuMB0GA1UdDgQWBBTie7fORB9iRunu")
                            {
                                corrupted = true;
                            }
                            break;
                        case 15:
                            if (line != "gtZJ0x2CzmSk1DCBvgYDVR0jBIG2MIGzgBTie7fORB9iRunugtZJ0x2CzmSk1KGB")
                            {
                                corrupted = true;
                            }
                            break;
                        case 16:
                            if (line != "j6SBjDCBiTELMAkGA1UEBhMCQUUxDjAMBgNVBAgTBUR1YmFpMQ4wDAYDVQQHEwVE")
                            {
                                corrupted = true;
                            }
                            break;
                        case 17:
                            if (line != "dWJhaTEZMBcGA1UEChMQS3J5cHRvdGVsIGZ6IGxsYzEcMBoGA1UEAxMTS3J5cHRv")
                            {
                                corrupted = true;
                            }
                            break;
                        case 18:
                            if (line != "dGVsIGZ6IGxsYyBDQTEhMB8GCSqGSIb3DQEJARYSaW5mb0BrcnlwdG90ZWwubmV0")
                            {
                                corrupted = true;
                            }
                            break;
                        case 19:
                            if (line != "ggkAzV5jTUffuZQwDAYDVR0TBAUwAwEB/zANBgkqhkiG9w0BAQUFAAOCAQEAJ2uv")
                            {
                                corrupted = true;
                            }
                            break;
                        case 20:
                            if (line != "dw1+JvV/TEIsEIQuNgI+YJqb2Bgoz1e9K/QTwz96VwPjnnIS/qC114+VgLSjf97k")
                            {
                                corrupted = true;
                            }
                            break;
                        case 21:
                            if (line != "JEYreeRzFipX81cd+qW7jnuO98eDuBgq+nWkPyJpsYsN7uGtDZdN/yhpaiF2Uh8Y")
                            {
                                corrupted = true;
                            }
                            break;
                        case 22:
                            if (line != "ShXM79DUJMVwganRMvwzxmZJv1wPar5xFzWv4Q/L7SYXDZFsRHSceozNl4gRm6r0")
                            {
                                corrupted = true;
                            }
                            break;
                        case 23:
                            if (line != "PgzDjgSOLbx2y2ONVJZ5IibAu9PZPXfAVs3xHvLu+4IRQlmX/bW6QiLuVGe5XSFz")
                            {
                                corrupted = true;
                            }
                            break;
                        case 24:
                            if (line != "tLi5o1858helyOJvTNqqQ/ekyzihF/t0xugzumReLVe/4y9k7zGVKImK/Ut93TYw")
                            {
                                corrupted = true;
                            }
                            break;
                        case 25:
                            if (line != "+3U7JdCKdL59TqzjLQ==")
                            {
                                corrupted = true;
                            }
                            break;
                        case 26:
                            if (line != "-----END CERTIFICATE-----")
                            {
                                corrupted = true;
                            }
                            break;

                    }
                }

                // A file written by CreateCAFile reads back as exactly 27 lines, because its final
                // newline adds no empty line. A blank line after the end marker counts as a 28th
                // line.
                if (list.Count() != 27)
                {
                    corrupted = true;
                }
            }
            else
            {
                // A missing file counts as corrupted, in the same way as the certificate and key
                // checks.
                corrupted = true;
            }
            return corrupted;
        }

        #endregion

        #region OVPN_METHODS
        /// <summary>
        /// Writes server.ovpn in two parts: the fixed directives from the switch, then optional
        /// proto, port, remote and route lines built from the arguments. Arguments are written as
        /// given, so proto "udp" gives "proto udp", the exact form GetConfigurationProtocol
        /// matches, and port "1194" gives "port 1194". Any existing file is overwritten.
        /// </summary>
        public static void CreateOvpnFile(string proto, string port, string remote, List<string> route, bool hasScramble)
        {
            string file = AppDomain.CurrentDomain.BaseDirectory + @"config\server.ovpn";

            using (StreamWriter outputFile = new StreamWriter(file))
            {
                for(int line = 0; line <= 12; line++)
                {
                    string currentLine = string.Empty;

                    switch (line)
                    {
                        case 0:
                            currentLine = "client";
                            break;
                        case 1:
                            currentLine = "dev tun";
                            break;
                        case 2:
                            // continue skips both the assignment and the empty check and moves to
                            // the next index. Without hasScramble the file therefore gets 12 fixed
                            // lines instead of 13.
                            if (!hasScramble) continue;
                            currentLine = "scramble obfuscate SCRAMBLE_PASSWORD_PLACEHOLDER";
                            break;
                        case 3:
                            currentLine = "nobind";
                            break;
                        case 4:
                            currentLine = "persist-key";
                            break;
                        case 5:
                            currentLine = "persist-tun";
                            break;
                        case 6:
                            // These lines give bare file names, matching the names the CA,
                            // certificate and key writers create in the same config folder.
                            currentLine = "ca ca.crt";
                            break;
                        case 7:
                            currentLine = "cert server.crt";
                            break;
                        case 8:
                            currentLine = "key server.key";
                            break;
                        case 9:
                            currentLine = "ns-cert-type server";
                            break;
                        case 10:
                            currentLine = "cipher AES-256-CBC";
                            break;
                        case 11:
                            currentLine = "comp-lzo";
                            break;
                        case 12:
                            currentLine = "verb 3";
                            break;
                    }

                    // Every index from 0 to 12 has a case, so this check only matters if a case is
                    // removed or left without a value.
                    if (currentLine != string.Empty)
                    {
                        outputFile.WriteLine(currentLine);
                    }

                }

                // Null and empty are both skipped, so the file may lack proto, port or remote
                // entirely.
                if(proto != null && proto != string.Empty)
                {
                    outputFile.WriteLine("proto " + proto);
                }

                if (port != null && port != string.Empty)
                {
                    outputFile.WriteLine("port " + port);
                }

                if (remote != null && remote != string.Empty)
                {
                    outputFile.WriteLine("remote " + remote);
                }
                
                if(route != null && route.Count > 0)
                {
                    outputFile.WriteLine("route-nopull");

                    foreach (string s in route)
                    {
                        outputFile.WriteLine("route " + s + " 255.255.255.255");
                    }
                }
            }
        }
        #endregion
    }
}
