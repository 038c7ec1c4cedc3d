/*
 * Tests the management-interface client against a TcpListener on a free loopback port. Each test
 * connects the manager, accepts its socket, writes raw text from the peer side and checks the
 * lines the manager raises through NewLineReceived, which are queued in a blocking collection. The
 * tests cover splitting lines across writes, a connect that finds no listener, and sending a
 * command, then disconnecting and connecting again.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using OpenVocManager;
using Xunit;

namespace OpenVocTests
{
    public class ManagementManagerTests : IDisposable
    {
        /// <summary>
        /// Port 0 lets the system choose a free port; the constructor reads it back from
        /// LocalEndpoint.
        /// </summary>
        readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        /// <summary>
        /// The manager raises lines on its own thread, so they are queued here and Expect can wait
        /// for them with a timeout.
        /// </summary>
        readonly BlockingCollection<string> lines = new BlockingCollection<string>();
        readonly ManagementManager manager;

        public ManagementManagerTests()
        {
            listener.Start();
            manager = new ManagementManager("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
            manager.NewLineReceived += (s, e) => lines.Add(e.line);
        }

        public void Dispose() => listener.Stop();

        TcpClient Accept()
        {
            // Connect is called first, and the accept then waits up to 5 seconds; the receive
            // timeout stops a later read on the peer from blocking a test for ever.
            manager.Connect();
            var accept = listener.AcceptTcpClientAsync();
            Assert.True(accept.Wait(5000));
            accept.Result.ReceiveTimeout = 5000;
            return accept.Result;
        }

        /// <summary>
        /// Passing text.Length as the byte count holds because ASCII gives one byte per character.
        /// </summary>
        static void Write(TcpClient peer, string text) => peer.GetStream().Write(Encoding.ASCII.GetBytes(text), 0, text.Length);

        void Expect(params string[] expected)
        {
            foreach (string line in expected)
            {
                Assert.True(lines.TryTake(out string got, 5000), "no line for " + line);
                Assert.Equal(line, got);
            }
            // After the expected lines, 300 ms with no further line shows that none was raised
            // twice or ahead of its line end.
            Assert.False(lines.TryTake(out string extra, 300), "raised again: " + extra);
        }

        [Fact]
        public void EachLineOfAWriteIsRaisedOnce()
        {
            using (TcpClient peer = Accept())
            {
                // The trailing ">STATE:1,CONN" has no line end, so only the first two lines may be
                // raised; the next write completes it.
                Write(peer, ">INFO:OpenVPN Management Interface\r\n>HOLD:Waiting for hold release:0\r\n>STATE:1,CONN");
                Expect(">INFO:OpenVPN Management Interface", ">HOLD:Waiting for hold release:0");
                Write(peer, "ECTED,SUCCESS\r\n>FATAL:gone");
                Expect(">STATE:1,CONNECTED,SUCCESS");
            }
            // ">FATAL:gone" never gets a line end, so it is expected only after the peer's socket
            // is closed by the using block.
            Expect(">FATAL:gone");
        }

        [Fact]
        public void AFailedConnectLeavesTheInterfaceDisconnected()
        {
            // With the listener stopped the connect is refused; the sleep gives it time to fail
            // before the state is read.
            listener.Stop();
            manager.Connect();
            System.Threading.Thread.Sleep(500);
            Assert.False(manager.isConnected());
        }

        [Fact]
        public void CommandsEndInNewlineAndDisconnectAllowsANewConnect()
        {
            using (TcpClient peer = Accept())
            {
                manager.sendMessage("hold release");
                // ReadLine returns the command only if sendMessage ended it with a newline.
                Assert.Equal("hold release", new StreamReader(peer.GetStream()).ReadLine());
            }
            manager.Disconnect();
            Assert.False(manager.isConnected());
            using (TcpClient peer = Accept())
            {
                Write(peer, ">HOLD:Waiting for hold release:0\r\n");
                Expect(">HOLD:Waiting for hold release:0");
            }
        }
    }
}
