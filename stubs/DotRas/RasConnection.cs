// Stand-in for DotRas (Windows Remote Access Service); no tunnel is made.
// A connection is what a stand-in dial that reached Connected leaves behind; HangUp ends it.

using System;
using System.Collections.Generic;

namespace DotRas
{
    /// <summary>
    /// Identifies one dial; compared by reference.
    /// </summary>
    public class RasHandle
    {
        internal RasHandle()
        {
        }
    }

    public class RasConnection
    {
        // Connections made in this process and not hung up yet.
        private static readonly List<RasConnection> active = new List<RasConnection>();

        private readonly RasHandle handle;
        private bool connected = true;

        private RasConnection(RasHandle handle)
        {
            this.handle = handle;
        }

        internal static void Connect(RasHandle handle)
        {
            lock (active)
            {
                active.Add(new RasConnection(handle));
            }
        }

        public static RasConnection[] GetActiveConnections()
        {
            lock (active)
            {
                return active.ToArray();
            }
        }

        /// <summary>
        /// Nothing when the handle is not that of an active connection.
        /// </summary>
        public static RasConnection GetActiveConnectionByHandle(RasHandle handle)
        {
            lock (active)
            {
                return active.Find(c => c.handle == handle);
            }
        }

        public RasConnectionStatus GetConnectionStatus()
        {
            lock (active)
            {
                return new RasConnectionStatus(connected ? RasConnectionState.Connected : RasConnectionState.Disconnected);
            }
        }

        public void HangUp()
        {
            lock (active)
            {
                connected = false;
                active.Remove(this);
            }
        }
    }

    public class RasConnectionStatus
    {
        internal RasConnectionStatus(RasConnectionState connectionState)
        {
            ConnectionState = connectionState;
        }

        public RasConnectionState ConnectionState { get; private set; }
    }
}
