// Stand-in for DotRas (Windows Remote Access Service); no tunnel is made.
// DialAsync plays a few dial steps on a background thread (about 150 ms each, so a dial takes about a second and the client's 500 ms status timer sees its steps) and then reports the
// result: an error when the entry is not in the phone book at PhoneBookPath or no Credentials
// were given, a connection otherwise. Events go through SynchronizingObject when one is set.

using System;
using System.ComponentModel;
using System.Net;
using System.Threading;

namespace DotRas
{
    public class RasDialer : Component
    {
        private const int StepMilliseconds = 150;

        private static readonly RasConnectionState[] steps =
        {
            RasConnectionState.OpenPort,
            RasConnectionState.PortOpened,
            RasConnectionState.ConnectDevice,
            RasConnectionState.DeviceConnected,
            RasConnectionState.Authenticate,
            RasConnectionState.Authenticated,
            RasConnectionState.Connected
        };

        // Guards busy, cancel, disposed and worker.
        private readonly object sync = new object();
        private bool busy;
        private bool cancel;
        private bool disposed;
        private Thread worker;

        public RasDialer()
        {
        }

        public RasDialer(IContainer container)
        {
            container.Add(this);
        }

        public event EventHandler<StateChangedEventArgs> StateChanged;
        public event EventHandler<DialCompletedEventArgs> DialCompleted;

        public string EntryName { get; set; }
        public string PhoneBookPath { get; set; }
        public NetworkCredential Credentials { get; set; }
        public ISynchronizeInvoke SynchronizingObject { get; set; }
        public RasEapOptions EapOptions { get; set; }
        public RasDialOptions Options { get; set; }
        public int HangUpPollingInterval { get; set; }

        /// <summary>
        /// True from DialAsync until the dial has ended (just before DialCompleted is raised).
        /// </summary>
        public bool IsBusy
        {
            get { lock (sync) return busy; }
        }

        /// <summary>
        /// Returns at once; the outcome comes through StateChanged and DialCompleted.
        /// </summary>
        public RasHandle DialAsync()
        {
            RasHandle handle = new RasHandle();
            string entryName = EntryName;
            bool found = RasPhoneBook.Contains(PhoneBookPath, entryName);
            bool hasCredentials = Credentials != null;
            string phoneBookPath = PhoneBookPath;

            lock (sync)
            {
                if (busy)
                {
                    throw new InvalidOperationException("A dial is already in progress.");
                }
                busy = true;
                cancel = false;
                worker = new Thread(() => Dial(handle, entryName, phoneBookPath, found, hasCredentials));
                worker.IsBackground = true;
                worker.Start();
            }
            return handle;
        }

        /// <summary>
        /// Ends a running dial, which then reports Cancelled; returns once it has ended.
        /// </summary>
        public void DialAsyncCancel()
        {
            Thread running;
            lock (sync)
            {
                if (!busy)
                {
                    return;
                }
                cancel = true;
                running = worker;
            }
            if (running != Thread.CurrentThread)
            {
                running.Join();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // A dial still running is ended without raising anything more.
                lock (sync)
                {
                    disposed = true;
                }
                DialAsyncCancel();
            }
            base.Dispose(disposing);
        }

        private void Dial(RasHandle handle, string entryName, string phoneBookPath, bool found, bool hasCredentials)
        {
            Exception error = null;
            if (!found)
            {
                error = new InvalidOperationException("The phone book entry '" + entryName + "' was not found in " + phoneBookPath + ".");
            }
            else
            {
                foreach (RasConnectionState state in steps)
                {
                    Thread.Sleep(StepMilliseconds);
                    lock (sync)
                    {
                        if (cancel)
                        {
                            break;
                        }
                    }
                    Raise(() => OnStateChanged(new StateChangedEventArgs(state)));
                    if (state == RasConnectionState.Authenticate && !hasCredentials)
                    {
                        Thread.Sleep(StepMilliseconds);
                        error = new InvalidOperationException("Authentication failed for '" + entryName + "': no credentials were given.");
                        break;
                    }
                }
            }

            DialCompletedEventArgs result;
            lock (sync)
            {
                result = new DialCompletedEventArgs(cancel, error, !cancel && error == null);
                if (result.Connected)
                {
                    RasConnection.Connect(handle);
                }
                busy = false;
            }
            Raise(() => OnDialCompleted(result));
        }

        private void OnStateChanged(StateChangedEventArgs e)
        {
            EventHandler<StateChangedEventArgs> handler = StateChanged;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        private void OnDialCompleted(DialCompletedEventArgs e)
        {
            EventHandler<DialCompletedEventArgs> handler = DialCompleted;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        // Posts to SynchronizingObject when one is set (without waiting, so a caller that is
        // cancelling on that thread is not blocked), calls directly otherwise; nothing once disposed.
        private void Raise(Action action)
        {
            lock (sync)
            {
                if (disposed)
                {
                    return;
                }
                ISynchronizeInvoke target = SynchronizingObject;
                if (target != null && target.InvokeRequired)
                {
                    target.BeginInvoke(action, null);
                    return;
                }
            }
            action();
        }
    }

    public class StateChangedEventArgs : EventArgs
    {
        internal StateChangedEventArgs(RasConnectionState state)
        {
            State = state;
        }

        public RasConnectionState State { get; private set; }
    }

    public class DialCompletedEventArgs : EventArgs
    {
        internal DialCompletedEventArgs(bool cancelled, Exception error, bool connected)
        {
            Cancelled = cancelled;
            Error = error;
            Connected = connected;
        }

        public bool Cancelled { get; private set; }

        /// <summary>
        /// Always false: the stand-in's dials do not time out.
        /// </summary>
        public bool TimedOut { get; private set; }

        public Exception Error { get; private set; }
        public bool Connected { get; private set; }
    }
}
