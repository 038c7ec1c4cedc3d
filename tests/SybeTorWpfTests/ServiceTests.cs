/*
 * Tests the B1Manager service calls against an HttpListener on a local port; each test sets
 * replies per path in a dictionary, and the constructor points the static service URLs in Settings
 * at the listener. Result turns each callback-style call into a tuple of data, success flag and
 * error. The tests cover grouping servers into regions, filling the account and escaping its
 * query, parsing the IP reply, failed calls, the update check through NotifyTaskCompletion,
 * closing P2P processes, and matching the world map's country shapes with the grouped nation
 * names.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading.Tasks;
using System.Text.RegularExpressions;
using OpenVocManager;
using SybeTor.Properties;
using SybeTor.Utils;
using SybeTor.ViewModel.Service;
using Xunit;

namespace SybeTorWpfTests
{
    // The service addresses are static settings: every test that points them at the local server is in this one class.
    public class ServiceTests : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly Dictionary<string, string> replies = new Dictionary<string, string>();
        private readonly string url;
        private string lastQuery;

        public ServiceTests()
        {
            // Binding a TcpListener to port 0 finds a free port, which is released again so that
            // HttpListener can take it.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            url = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/";
            probe.Stop();
            listener.Prefixes.Add(url);
            listener.Start();
            // Serves requests in the background until Close makes GetContextAsync throw, which
            // ends the loop.
            Task.Run(async () =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext context;
                    try { context = await listener.GetContextAsync(); } catch { return; }
                    // Keeps the query of the latest request, so the account test can check how the
                    // machine key was escaped.
                    lastQuery = context.Request.Url.Query;
                    string body;
                    // A path with no reply gives 404 and an empty body.
                    context.Response.StatusCode = replies.TryGetValue(context.Request.Url.AbsolutePath, out body) ? 200 : 404;
                    byte[] bytes = Encoding.UTF8.GetBytes(body ?? "");
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    context.Response.Close();
                }
            });
            // The account's key is written into the "config" folder the installed program ships with,
            // named as UtilsHelper names it (BaseDirectory + @"config\server.key"; this domain's
            // BaseDirectory has no trailing separator, and MONO_IOMAP=all makes the backslash a separator).
            Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "config");
            Settings.ServersUrl = url + "servers";
            Settings.AccountUrl = url + "account?macaddress=";
            Settings.IpUrl = url + "ip";
            Settings.UpdateUrl = url + "version";
        }

        public void Dispose() => listener.Close();

        /// <summary>
        /// Passes a callback that stores its three arguments, awaits the call and returns them; the
        /// result is null if the call completes without invoking the callback.
        /// </summary>
        private static async Task<Tuple<T, bool, Exception>> Result<T>(Func<Action<T, bool, Exception>, Task> call)
        {
            Tuple<T, bool, Exception> got = null;
            await call((data, ok, error) => got = Tuple.Create(data, ok, error));
            return got;
        }

        [Fact]
        public async Task ServersAreGroupedIntoCountriesWithTheirAddresses()
        {
            // The reply mixes a comment, a padded name, an unknown country (Atlantis) and a server
            // with no address (Italy); only the United Kingdom and Germany under Europe and Japan
            // under Asia are expected back.
            replies["/servers"] = "<?xml version=\"1.0\"?><SERVERS><!-- list -->" +
                "<SERVER><COUNTRY> United Kingdom </COUNTRY><IPADDRESS>198.51.100.1</IPADDRESS><IPADDRESS>198.51.100.2</IPADDRESS></SERVER>" +
                "<SERVER><COUNTRY>Japan</COUNTRY><IPADDRESS>198.51.100.3</IPADDRESS></SERVER>" +
                "<SERVER><COUNTRY>Atlantis</COUNTRY><IPADDRESS>198.51.100.4</IPADDRESS></SERVER>" +
                "<SERVER><COUNTRY>Italy</COUNTRY></SERVER>" +
                "<SERVER><COUNTRY>Germany</COUNTRY><IPADDRESS>198.51.100.5</IPADDRESS></SERVER></SERVERS>";
            var got = await Result<System.Collections.ObjectModel.ObservableCollection<SybeTor.Data.Country>>(new B1Manager().GetServersAsync);

            Assert.True(got.Item2);
            Assert.Equal(new[] { "Europe", "Asia" }, got.Item1.Select(c => c.Name));
            Assert.Equal(new[] { "United Kingdom", "Germany" }, got.Item1[0].Servers.Select(s => s.Name));
            Assert.Equal(new[] { "198.51.100.1", "198.51.100.2" }, got.Item1[0].Servers[0].IpList);
            // The icon name is the country name in lower case, with an underscore for each space.
            Assert.Equal("pack://application:,,,/Resources/images/flags/united_kingdom_flag.png", got.Item1[0].Servers[0].Icon);
        }

        [Fact]
        public async Task AccountIsFilledFromItsDocumentForThisMachine()
        {
            // An empty password must come back null, the unknown element is ignored, and the
            // newlines around the private key are removed.
            replies["/account"] = "<account><username>u123</username><password></password><expiry>2030-01-31</expiry>" +
                "<subscription>ELIT</subscription><other>x</other><privatekey>\nKEY\n</privatekey></account>";
            var got = await Result<Account>(callback => new B1Manager().GetAccountAsync("AUTOGEN-A B&C", callback));

            Assert.True(got.Item2);
            // The space and the ampersand in the machine key are percent-escaped in the query.
            Assert.Equal("?macaddress=AUTOGEN-A%20B%26C", lastQuery);
            Assert.Equal(new[] { "u123", null, "2030-01-31", "ELIT", "KEY" },
                new[] { got.Item1.Username, got.Item1.Password, got.Item1.Dtexpiry, got.Item1.AccountType, got.Item1.PrivateKey });
        }

        [Fact]
        public async Task IpReplyIsSplitAndAFaultyOneFails()
        {
            // The reply is split at the dash and both parts are trimmed; a reply with no dash
            // fails with a FormatException.
            replies["/ip"] = " 198.51.100.9 - Germany\n";
            var got = await Result<Dictionary<string, string>>(new B1Manager().GetCurrentIpInfoAsync);
            Assert.True(got.Item2);
            Assert.Equal("198.51.100.9", got.Item1["ip"]);
            Assert.Equal("Germany", got.Item1["geoIP"]);

            replies["/ip"] = "198.51.100.9";
            got = await Result<Dictionary<string, string>>(new B1Manager().GetCurrentIpInfoAsync);
            Assert.False(got.Item2);
            Assert.IsType<FormatException>(got.Item3);
        }

        [Fact]
        public async Task FailedCallsReportTheirErrorAndAFailedAccountAnswersNull()
        {
            // No reply is set for /servers in this test, so the 404 gives an error, a false flag
            // and no data.
            var servers = await Result<System.Collections.ObjectModel.ObservableCollection<SybeTor.Data.Country>>(new B1Manager().GetServersAsync);
            Assert.NotNull(servers.Item3);
            Assert.False(servers.Item2);
            Assert.Null(servers.Item1);

            // An account address that does not answer, or answers no document, gives the caller an
            // Account whose Answer is Null, for which it shows its network message.
            replies["/account"] = "not xml";
            var badAccount = await Result<Account>(callback => new B1Manager().GetAccountAsync("m", callback));
            // Port 1 on the loopback address is expected to have no listener, so the request
            // fails.
            Settings.AccountUrl = "http://127.0.0.1:1/account?macaddress=";
            var account = await Result<Account>(callback => new B1Manager().GetAccountAsync("m", callback));

            // Both account calls still report success; only Answer shows that no account was read.
            Assert.True(account.Item2 && badAccount.Item2);
            Assert.Equal(Account.AccountLastAnswer.Null, account.Item1.Answer);
            Assert.Equal(Account.AccountLastAnswer.Null, badAccount.Item1.Answer);
        }

        [Fact]
        public async Task UpdateCheckRaisesTheLatestVersion()
        {
            replies["/version"] = "2.0.0.0";
            // The check starts once the handler is attached, so that a fast reply is not missed.
            var check = new TaskCompletionSource<Task<string>>();
            // Unwrap yields the inner task of the outer TaskCompletionSource, so
            // NotifyTaskCompletion can be built before the check starts.
            var update = new NotifyTaskCompletion<string>(check.Task.Unwrap());
            var raised = new TaskCompletionSource<string>();
            update.PropertyChanged += (s, e) => raised.TrySetResult(e.PropertyName);
            check.SetResult(new B1Manager().CheckAppUpdateAsync());

            // The first property raised on success must be IsSuccessfullyCompleted.
            Assert.Equal("IsSuccessfullyCompleted", await raised.Task);
            Assert.Equal("2.0.0.0", update.Result);

            // Nothing answers /none, so the check fails and the wrapper reports no success and a
            // null result.
            Settings.UpdateUrl = url + "none";
            var failed = new NotifyTaskCompletion<string>(new B1Manager().CheckAppUpdateAsync());
            await Assert.ThrowsAnyAsync<Exception>(() => failed.Task);
            Assert.False(failed.IsSuccessfullyCompleted);
            Assert.Null(failed.Result);
        }

        [Fact]
        public async Task P2PProgramsAreClosed()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            // A copy of sleep named utorrent gives a running process by that name, which runs for
            // 60 seconds unless it is closed.
            File.Copy("/bin/sleep", Path.Combine(dir, "utorrent"));
            Process.Start("chmod", "+x " + Path.Combine(dir, "utorrent")).WaitForExit();
            Process p2p = Process.Start(Path.Combine(dir, "utorrent"), "60");

            await B1Manager.CloseP2PAsync();

            // The process must end within 5 seconds of CloseP2PAsync returning.
            Assert.True(p2p.WaitForExit(5000));
            Directory.Delete(dir, true);
        }

        [Fact]
        public void EveryNationOfTheMapIsGroupedAndTheReverse()
        {
            // Here gives this source file's own path, so the map is read from the source tree
            // instead of the build output.
            string map = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Here()), "../../SybeTor/src/UserControls/WorldMap.xaml"));
            var paths = Regex.Matches(map, "<Path x:Name=\"(\\w+)\"").Cast<Match>().Select(m => m.Groups[1].Value).OrderBy(n => n);
            // Spaces and commas are removed to match the x:Name values; both sides are sorted, so
            // every map shape has a grouped nation and each nation has a shape.
            var nations = new CountryCollectionUtils<string, List<string>>().SelectMany(e => e.Value).Select(n => n.Replace(" ", "").Replace(",", "")).OrderBy(n => n);
            Assert.Equal(paths, nations);
        }

        private static string Here([CallerFilePath] string self = "") => self;
    }
}
