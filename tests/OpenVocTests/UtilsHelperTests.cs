/*
 * Tests the static UtilsHelper helpers against real files in the test domain's config folder. The
 * CA file is written, then checked after a line is changed, cut off or added. Certificate and key
 * checks are shown to compare content without its line ends. The exact lines of the written ovpn
 * file are compared, OpenVPN configs are looked up in a temporary folder tree, and removing an old
 * install runs against a private registry folder, with a shell script on the PATH in place of the
 * installer.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Win32;
using OpenVocUtils;
using Xunit;

namespace OpenVocTests
{
    public class UtilsHelperTests
    {
        // The folder UtilsHelper writes into, named as it names it (the test domain's
        // BaseDirectory has no trailing separator).
        static readonly string Config = AppDomain.CurrentDomain.BaseDirectory + "config";

        /// <summary>
        /// xUnit builds a new instance for each test, so the folder exists before every test.
        /// </summary>
        public UtilsHelperTests()
        {
            Directory.CreateDirectory(Config);
        }

        [Theory]
        [InlineData(1)]
        [InlineData(26)]
        public void CAFileIsWrittenCheckedAndAChangedLineFound(int changed)
        {
            string file = Path.Combine(Config, "ca.crt");
            // Deleting the file first shows that a missing CA file counts as corrupted.
            File.Delete(file);
            Assert.True(UtilsHelper.IsCACorrupted());
            UtilsHelper.CreateCAFile();
            Assert.False(UtilsHelper.IsCACorrupted());
            string[] lines = File.ReadAllLines(file);
            // The written file has 27 lines, so the inline data 1 and 26 change the second line
            // and the last one.
            Assert.Equal(27, lines.Length);
            lines[changed] += "x";
            File.WriteAllLines(file, lines);
            Assert.True(UtilsHelper.IsCACorrupted());
        }

        [Fact]
        public void CAFileCutShortOrWithExtraLinesIsFound()
        {
            string file = Path.Combine(Config, "ca.crt");
            UtilsHelper.CreateCAFile();
            string[] lines = File.ReadAllLines(file);
            // The first 20 of the 27 lines are kept; the next write adds one extra line after all
            // 27.
            File.WriteAllLines(file, lines.Take(20));
            Assert.True(UtilsHelper.IsCACorrupted());
            File.WriteAllLines(file, lines.Concat(new[] { "extra" }));
            Assert.True(UtilsHelper.IsCACorrupted());
        }

        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void CertAndKeyFilesAreCheckedWithoutNewlines(bool cert)
        {
            // The casts give both branches of the conditional one delegate type, so a single test
            // covers the certificate and the key.
            Action<string> create = cert ? (Action<string>)UtilsHelper.CreateCertFile : UtilsHelper.CreatePrivateKeyFile;
            Func<string, bool> corrupted = cert ? (Func<string, bool>)UtilsHelper.IsCertCorrupted : UtilsHelper.IsPrivateKeyCorrupted;
            File.Delete(Path.Combine(Config, cert ? "server.crt" : "server.key"));
            // Built with Environment.NewLine, so the check sees the same line ends the file was
            // written with.
            string nl = Environment.NewLine, text = "-----BEGIN-----" + nl + "QUJD" + nl + "-----END-----";
            Assert.True(corrupted(text));
            create(text);
            Assert.False(corrupted(text));
            // The body with every newline removed and one added at the end still matches, so line
            // ends do not count; one changed body character does.
            Assert.False(corrupted(text.Replace(nl, "") + nl));
            Assert.True(corrupted(text.Replace("QUJD", "QUJE")));
        }

        [Theory]
        [InlineData(true, "udp", "443", "192.0.2.7", "192.0.2.8,192.0.2.9",
            "proto udp|port 443|remote 192.0.2.7|route-nopull|route 192.0.2.8 255.255.255.255|route 192.0.2.9 255.255.255.255")]
        [InlineData(false, null, "", null, null, "")]
        public void OvpnFileHoldsScrambleAndRoutesOnlyWhenGiven(bool scramble, string proto, string port, string remote, string routes, string tail)
        {
            // With scramble false, proto and remote are null, port is empty and routes is null,
            // and the file holds only the fixed lines.
            UtilsHelper.CreateOvpnFile(proto, port, remote, routes?.Split(',').ToList(), scramble);
            var expected = "client|dev tun|nobind|persist-key|persist-tun|ca ca.crt|cert server.crt|key server.key|ns-cert-type server|cipher AES-256-CBC|comp-lzo|verb 3".Split('|').ToList();
            // The scramble line comes third, after "client" and "dev tun".
            if (scramble) expected.Insert(2, "scramble obfuscate SCRAMBLE_PASSWORD_PLACEHOLDER");
            if (tail.Length > 0) expected.AddRange(tail.Split('|'));
            Assert.Equal(expected, File.ReadAllLines(Path.Combine(Config, "server.ovpn")));
        }

        [Fact]
        public void ConfigDirAndConfigsAreFoundInFolders()
        {
            string root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()), config = Path.Combine(root, "config");
            string exe = Path.Combine(root, "bin", "openvpn.exe");
            Directory.CreateDirectory(Path.Combine(root, "bin"));
            // While the tree has no config folder, the lookup from the executable's path gives
            // null.
            Assert.Null(UtilsHelper.LocateOpenVPNConfigDir(exe));
            Directory.CreateDirectory(Path.Combine(config, "sub"));
            foreach (string name in new[] { "a.ovpn", "sub/b.ovpn", "c.txt" })
                File.WriteAllText(Path.Combine(config, name), "");
            // The config folder is found as a sibling of the executable's bin folder.
            Assert.Equal(config, UtilsHelper.LocateOpenVPNConfigDir(exe));
            // The .ovpn file in the subfolder is found and c.txt is not; the names are sorted so
            // file order does not matter.
            Assert.Equal(new[] { "a.ovpn", "b.ovpn" }, UtilsHelper.LocateOpenVPNConfigs(config).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Empty(UtilsHelper.LocateOpenVPNConfigs(Path.Combine(root, "missing")));
            Assert.Empty(UtilsHelper.LocateOpenVPNConfigs(null));
            Directory.Delete(root, true);
        }

        [Fact]
        public void UninstallOldAppRemovesOnlyTheMatchingEntry()
        {
            // Mono keeps LocalMachine in files: point it at a folder of the test's own.
            string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry"), log = Path.Combine(folder, "msiexec.log");
            Directory.CreateDirectory(folder);
            // This makes LocalMachine keys read and write under the test's own folder.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", folder);
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{1}"))
            {
                key.SetValue("DisplayName", "SybeTor");
                key.SetValue("HelpLink", "https://example.invalid/other");
                key.SetValue("UninstallString", "MsiExec.exe /I{1}");
            }
            TextWriter console = Console.Out;
            var output = new StringWriter();
            Console.SetOut(output);
            try { UtilsHelper.UninstallOldApp(); }
            finally { Console.SetOut(console); }
            // With a HelpLink that does not match, UninstallOldApp must write nothing to the
            // console.
            Assert.Equal("", output.ToString());

            // The installer, as a script on the PATH that logs its arguments.
            File.Delete(log);
            // The script writes its arguments into the log; putting its folder first on the PATH
            // makes a start by name find it.
            File.WriteAllText(Path.Combine(folder, "MsiExec.exe"), "#!/bin/sh\necho \"$@\" > " + log + "\n");
            System.Diagnostics.Process.Start("chmod", "+x " + Path.Combine(folder, "MsiExec.exe")).WaitForExit();
            Environment.SetEnvironmentVariable("PATH", folder + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{1}"))
                key.SetValue("HelpLink", "https://support.garrofen.net/sybetor");
            UtilsHelper.UninstallOldApp();
            // Polls for up to 5 seconds, since the log may be written only after UninstallOldApp
            // has returned.
            for (int i = 0; i < 50 && !File.Exists(log); i++) System.Threading.Thread.Sleep(100);
            // The registered "/I{1}" must be turned into "/X{1}" with the quiet switch.
            Assert.Equal("/X{1} /qn", File.ReadAllText(log).Trim());
        }
    }
}
