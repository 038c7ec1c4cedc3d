/*
 * Adapts a WPF Dispatcher to ISynchronizeInvoke, so RasDialer can marshal its events onto the
 * dispatcher's thread whenever InvokeRequired is true.
 */
using System;
using System.ComponentModel;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace OpenVocManager.ikev2
{
    /// <summary>
    /// Runs the dialer's events on the dispatcher's thread.
    /// </summary>
    public class DispatcherSynchronizingObject : ISynchronizeInvoke
    {
        private Dispatcher dispatcher;

        public DispatcherSynchronizingObject(Dispatcher dispatcher)
        {
            this.dispatcher = dispatcher;
        }

        public bool InvokeRequired => !dispatcher.CheckAccess();

        public IAsyncResult BeginInvoke(Delegate method, object[] args)
        {
            DispatcherOperation operation = dispatcher.BeginInvoke(method, args);
            // The continuation is a Task<object> carrying the operation's result; EndInvoke casts
            // to it and blocks, so it accepts only results from this BeginInvoke.
            return operation.Task.ContinueWith(_ => operation.Result);
        }

        public object EndInvoke(IAsyncResult result)
        {
            return ((Task<object>)result).Result;
        }

        public object Invoke(Delegate method, object[] args)
        {
            return dispatcher.Invoke(method, args);
        }
    }
}
