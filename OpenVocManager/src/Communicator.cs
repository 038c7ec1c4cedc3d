using System;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace OpenVocManager
{
    class Communicator
    {
        public Socket client;
        private IPAddress ipAddress; 
        private IPEndPoint remoteEP;
        static String response = String.Empty;

        public int Port;
        public bool isConnected;

        public event EventHandler<OnLineReceivedEventArgs> LineReceived;

        public Communicator(String host, int port)
        {
            this.Port = port;
            // Parse accepts only a literal IP address, not a host name, and throws on anything
            // else.
            this.ipAddress = IPAddress.Parse(host);
            this.remoteEP = new IPEndPoint(ipAddress,this.Port);
            this.client = new Socket(AddressFamily.InterNetwork,
                SocketType.Stream, ProtocolType.Tcp);
        }

        public void Connect()
        {
            try
            {
                if (client != null) {
                    client.BeginConnect(remoteEP,
                        new AsyncCallback(ConnectCallback), client);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        private void ConnectCallback(IAsyncResult ar)
        {
            try
            {
                // The flag is set only once EndConnect succeeds, so a failed attempt leaves it
                // false and the next send connects again.
                client.EndConnect(ar);
                this.isConnected = true;
                Receive(client); 
            }
            catch (Exception)
            {
            }
        }

        public void Receive(Socket client)
        {
            try
            {
                // Create the state object.  
                StateObject state = new StateObject();
                client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0,
                    new AsyncCallback(ReceiveCallback), state);
            }
            catch (Exception)
            {
            }
        }

        private void ReceiveCallback(IAsyncResult ar)
        {
            try
            {
                StateObject state = (StateObject)ar.AsyncState;
                int bytesRead = client.EndReceive(ar);

                if (bytesRead > 0)
                {
                    // Bytes are decoded as ASCII and appended; each complete line is taken out, so
                    // the builder keeps only an unfinished line for the next read.
                    state.sb.Append(Encoding.ASCII.GetString(state.buffer, 0, bytesRead));
                    string[] lines = state.sb.ToString().Split('\n');
                    state.sb.Clear().Append(lines[lines.Length - 1]);

                    // Each complete line is raised once, without its line end; a single character
                    // is never reported.
                    for (int i = 0; i < lines.Length - 1; i++)
                    {
                        response = lines[i].TrimEnd('\r');
                        if (response.Length > 1)
                            this.OnLineReceived(response);
                    }
                    // The next read is queued after raising the lines, so they reach handlers in
                    // the order they came.
                    client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0,
                        new AsyncCallback(ReceiveCallback), state);
                }
                else
                {
                    if (state.sb.Length > 1)
                    {
                        response = state.sb.ToString();
                        this.OnLineReceived(response);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        public void Send(Socket client, String data)
        {
            // Non-ASCII characters are sent as replacement bytes, since ASCII covers only 0 to
            // 127.
            byte[] byteData = Encoding.ASCII.GetBytes(data);

            client.BeginSend(byteData, 0, byteData.Length, 0,
                new AsyncCallback(SendCallback), client);
        }

        public void Disconnect()
        {
            // A closed socket cannot connect again, so a fresh one is made for the next Connect.
            this.isConnected = false;
            client.Close();
            this.client = new Socket(AddressFamily.InterNetwork,
                SocketType.Stream, ProtocolType.Tcp);
        }

        private void SendCallback(IAsyncResult ar)
        {
            try
            {
                client.EndSend(ar);
            }
            catch (Exception)
            {
            }
        }


        protected virtual void OnLineReceived(String line)
        {
            // Copying the delegate first keeps an unsubscribe between the check and the call from
            // causing a null call.
            var handler = LineReceived;
            if (handler != null)
            {
                handler(this, new OnLineReceivedEventArgs(line));
            }
        }
    }
}
