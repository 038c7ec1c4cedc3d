/*
 * Wraps a Communicator for one host and port, passes Connect, Disconnect and connection checks
 * straight to it, and re-raises each received line as NewLineReceived.
 */
using System;
using System.Net.Sockets;

namespace OpenVocManager
{
	internal class ManagementManager
	{
		public event EventHandler<OnLineReceivedEventArgs> NewLineReceived;

		private Communicator client;

		private string Host;
		private int Port;

		public ManagementManager(string host, int port)
		{
			Host = host;
			Port = port;
			client = new Communicator(host, port);
			client.LineReceived += Client_LineReceived;

		}

		public void Connect()
		{
			client.Connect();
		}

		public bool isConnected()
        {
			return client.isConnected;
		}
		public void Disconnect()
		{
			client.Disconnect();
		}

		/// <summary>
		/// Passes on only the line text in new event args, so subscribers see this object as the
		/// sender.
		/// </summary>
		private void Client_LineReceived(object sender, OnLineReceivedEventArgs e)
		{
			OnNewLineReceived(e.line);
		}

		public void sendMessage(string msg)
        {
			// The management interface runs a command at each line end.
			client.Send(client.client, msg + "\n");
		}

		protected virtual void OnNewLineReceived(string line)
		{
			NewLineReceived?.Invoke(this, new OnLineReceivedEventArgs(line));
		}
	}
}
