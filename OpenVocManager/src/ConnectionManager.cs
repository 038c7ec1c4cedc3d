/*
 * Runs a VPN connection in one of two ways and reports progress through the inherited State,
 * StateDescription and the Connected and Disconnected events. The IKEv2 path installs a root
 * certificate, rewrites one all-users RAS phonebook entry and dials it, and dialer callbacks set
 * the state. The other path writes certificate, key and config files, then starts an openvpn
 * process and watches its output for the hold message before connecting to its local management
 * port. Lines from that port drive the hold release and the State changes.
 */
using System;
using System.Diagnostics;
using System.Net;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Runtime.InteropServices;
using System.Linq;
using System.IO;
using System.ComponentModel;
using System.Windows.Media.Animation;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Threading;
using DotRas;
using OpenVocUtils;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using OpenVocManager.ikev2;

namespace OpenVocManager
{
	public sealed class ConnectionManager : Connection
	{

		/// <summary>
		/// Lazy&lt;T&gt; in its default mode builds the instance once even under concurrent first
		/// reads; the private constructor makes Instance the only way in.
		/// </summary>
		public static readonly Lazy<ConnectionManager> lazy = new Lazy<ConnectionManager>(() =>
		{
			return new ConnectionManager();
		});

		public static ConnectionManager Instance { get { return lazy.Value; } }

		public event EventHandler Connected;
		public event EventHandler Disconnected;

		#region IKEv2 / RAS
		/// <summary>
		/// Used as the phonebook entry name, the VPN device name and the dialer's entry name.
		/// </summary>
		private const string ConnectionName = "SybeTor";

		private RasDialer Dialer;

		private RasPhoneBook PhoneBook;

		/// <summary>
		/// Builds the management client with the fixed local endpoint but does not connect it;
		/// connecting waits until the launched process asks for a hold release.
		/// </summary>
		private ConnectionManager()
        {
			ManagementInterface = new ManagementManager(host: m_host, port: m_port);
			ManagementInterface.NewLineReceived += ManagementInterface_ParseNewLine;

			State = OpenVocManager.State.VPNConnectionState.Disconnected;
			StateDescription = "Connect";

			Dialer = new RasDialer();
			Dialer.DialCompleted += Dialer_DialCompleted;
			Dialer.StateChanged += Dialer_StateChanged;
		}

		/// <summary>
		/// Every intermediate dial step reports Connecting; only DialCompleted moves to Connected
		/// or back to Disconnected.
		/// </summary>
		private void Dialer_StateChanged(object sender, StateChangedEventArgs e)
		{
			StateDescription = "Connecting";
			State = OpenVocManager.State.VPNConnectionState.Connecting;
		}

		private void Dialer_DialCompleted(object sender, DialCompletedEventArgs e)
		{
			// the call was canceled by the user
			if (e.Cancelled)
			{
				// The checks run as cancelled, then connected, timed out, error; a completion
				// matching none of them leaves State unchanged.
				StateDescription = "Connect";
				State = OpenVocManager.State.VPNConnectionState.Disconnected;
				Disconnected.Invoke(this, new EventArgs());
				return;
			}
			// also if it's connected...
			if (e.Connected)
			{
				StateDescription = "Disconnect";
				State = OpenVocManager.State.VPNConnectionState.Connected;
				Connected.Invoke(this, new EventArgs());
				return;
			}
			// if the call timed out...
			if (e.TimedOut)
			{
				StateDescription = "Connect";
				State = OpenVocManager.State.VPNConnectionState.Disconnected;
				Disconnected.Invoke(this, new EventArgs());
				return;
			}
			// or if there's an error.
			if (e.Error != null)
			{
				StateDescription = "Connect";
				State = OpenVocManager.State.VPNConnectionState.Disconnected;
				Disconnected.Invoke(this, new EventArgs());
				return;
			}
		}
		#endregion

		#region IKEv2
		private void Phonebook_Changed(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Runs on a thread-pool thread and rebuilds this app's phonebook entry for the selected
		/// server before starting an asynchronous dial. The task ends once dialing starts; the
		/// outcome arrives through Dialer_DialCompleted. VpnServer must already be set.
		/// </summary>
		public async Task ConnectIKEv2Async(Account account, Dispatcher dispatcher)
		{
			await Task.Run(async () =>
			{
				await Task.Delay(TimeSpan.FromMilliseconds(100)).ConfigureAwait(false);
				try
				{
					// install root CA
					InstallIKEv2RootCA();

					// Hangs up every active RAS connection, not only this entry, and raises
					// Disconnected before the new dial begins.
					await DisconnectIKEv2Async();


					if (PhoneBook != null)
						PhoneBook.Dispose();

					// The previous phonebook is disposed before the field is replaced, so only one
					// open phonebook with a file watcher is held.
					PhoneBook = new RasPhoneBook { EnableFileWatcher = true };

					// open all users phonebook
					var phonebookPath = RasPhoneBook.GetPhoneBookPath(RasPhoneBookType.AllUsers);
					PhoneBook.Open(phonebookPath);

					// remove this app's entry only; the other entries of the phonebook stay
					PhoneBook.Entries.Remove(ConnectionName);

					RasEntry entry = null;

					// create the IKEv2 entries
					entry = RasEntry.CreateVpnEntry(ConnectionName, VpnServer.SelectedIP, RasVpnStrategy.IkeV2Only, RasDevice.Create(ConnectionName, RasDeviceType.Vpn), allUsers: true);
					Dialer.EntryName = entry.Name;
					entry.Options.ReconnectIfDropped = true;

					if (entry.VpnStrategy == RasVpnStrategy.IkeV2Only)
					{
						// if using EAP we have to set the authentication option and the eap key
						entry.Options.RequireEap = true;
						entry.CustomAuthKey = 26;
					}
					else
					{
						entry.Options.RequireMSChap2 = true;
					}

					// choose an encryption type :p
					entry.EncryptionType = RasEncryptionType.Require;
					// the phonebook keeps the entry as it is when added
					PhoneBook.Entries.Add(entry);

					// set the user credentials
					// update the credentials of the entry
					if (account.PrivateServer != null)
					{
						// Private server credentials take precedence over the account's own, and
						// the same pair goes to both the stored entry and the dialer.
						entry.UpdateCredentials(new NetworkCredential(account.PrivateServer.username, account.PrivateServer.password));
						Dialer.Credentials = new NetworkCredential(account.PrivateServer.username, account.PrivateServer.password);
					}
					else
					{
						entry.UpdateCredentials(new NetworkCredential(account.Username, account.Password));
						// update the credentials of the dialer (it will use the phonebook entry credentials if they are not
						// given here)
						Dialer.Credentials = new NetworkCredential(account.Username, account.Password);
					}

					// set phonebook path
					Dialer.PhoneBookPath = RasPhoneBook.GetPhoneBookPath(RasPhoneBookType.AllUsers);

					// set the connection info on the dialer
					Dialer.SynchronizingObject = new DispatcherSynchronizingObject(dispatcher);
					// start the connection process
					Dialer.DialAsync();
				}
				catch (Exception ex)
				{
					// the connect did not start: report it as a failed dial does
					StateDescription = "Connect";
					// Any failure from the certificate install through DialAsync ends here, so
					// callers get a Disconnected event instead of an exception.
					State = OpenVocManager.State.VPNConnectionState.Disconnected;
					Disconnected?.Invoke(this, new EventArgs());
				}
			});
		}

		/// <summary>
		/// Reports Disconnected whether any connection was found or not.
		/// </summary>
		public async Task DisconnectIKEv2Async()
		{
			await Task.Run(async () =>
			{
				await Task.Delay(TimeSpan.FromMilliseconds(100)).ConfigureAwait(false);
				// get the RasConnection for the current connection and hang it up,
				// disconnecting the VPN connection.
				var connections = RasConnection.GetActiveConnections();
				foreach (RasConnection connection in connections)
				{
					connection.HangUp();
				}					
				StateDescription = "Connect";
				State = OpenVocManager.State.VPNConnectionState.Disconnected;
				Disconnected.Invoke(this, new EventArgs());
			});
		}
		/// <summary>
		/// Writes to the local machine root store, which needs elevated rights, and adds the
		/// embedded certificate only when no valid certificate with that subject name is found.
		/// </summary>
		private void InstallIKEv2RootCA()
		{
			string certificateEmbeddedResource = "OpenVocManager.ca.VPN_Server_Root_CA.cer";
			X509Store store = new X509Store(StoreName.Root, StoreLocation.LocalMachine);
			store.Open(OpenFlags.ReadWrite);
			// check if certificate already exists
			X509Certificate2Collection certificates = store.Certificates.Find(X509FindType.FindBySubjectName, "VPN Server Root CA", validOnly: true);

			// Because validOnly is true, an expired or otherwise invalid copy counts as absent,
			// and the embedded one is added again.
			if (certificates.Count == 0)
			{
				using(Stream stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(certificateEmbeddedResource))
				{
					byte[] cert = new byte[stream.Length];
					for (int i = 0; i < stream.Length; i++)
					{
						cert[i] = (byte)stream.ReadByte();
					}

					X509Certificate2 importCert = new X509Certificate2();
					importCert.Import(cert);
					store.Open(OpenFlags.ReadWrite);
					store.Add(new X509Certificate2(importCert));
				}
			} // end if exists
			store.Close();
		} // end InstallIKEv2RootCA
		#endregion IKEv2

		/// <summary>
		/// Set true when the hold-release line appears on the process output, and false when the
		/// process exits.
		/// </summary>
		public bool IsRunning { get; set; } = false;

		#region VPN
		public OpenVocUtils.Configuration ovpnConfig = new OpenVocUtils.Configuration();

		private ProcessStartInfo m_psi = new ProcessStartInfo();

		private ManagementManager ManagementInterface;

		/// <summary>
		/// The same host and port go to ManagementInterface and into the --management argument, so
		/// both must change together.
		/// </summary>
		private const string m_host = "127.0.0.1";
		private const int m_port = 6969;

		private Process m_process;

		public string ovpnBin;
		public string logFile;

		/// <summary>
		/// If no binary is found, this hooks the install-complete event and starts a silent
		/// install, and that event starts the process later. Otherwise it stops any running
		/// openvpn, waits 500 ms and starts the process at the end. When an account is given, the
		/// files flagged by the corruption checks are rewritten and the config is generated first.
		/// </summary>
		public async Task ConnectAsync(Account account)
		{
			await Task.Run(async () =>
			{

				await Task.Delay(TimeSpan.FromMilliseconds(100)).ConfigureAwait(false);

				bool isVpnInstalled = true;
				ovpnBin = UtilsHelper.LocateOpenVPN();

				if (ovpnBin == null || ovpnBin.Length == 0)
				{
					isVpnInstalled = false;
					// Removing before adding keeps repeated connect attempts from attaching the
					// handler twice and starting the process twice.
					UtilsHelper.silentInstallComplete -= UtilsHelper_silentInstallComplete;
					UtilsHelper.silentInstallComplete += UtilsHelper_silentInstallComplete;
					UtilsHelper.silentInstallOpenVpn();
				}
				else
				{
					await DisconnectAsync();
					await Task.Delay(TimeSpan.FromMilliseconds(500));
				}

				if (account != null)
				{
					if (UtilsHelper.IsCACorrupted())
					{
						UtilsHelper.CreateCAFile();
					}

					if (UtilsHelper.IsCertCorrupted(account.Certificate))
					{
						UtilsHelper.CreateCertFile(account.Certificate);
					}

					if (UtilsHelper.IsPrivateKeyCorrupted(account.PrivateKey))
					{
						UtilsHelper.CreatePrivateKeyFile(account.PrivateKey);
					}

					// The transport is fixed to udp; VpnServer must be non-null here.
					UtilsHelper.CreateOvpnFile("udp", Port, VpnServer.SelectedIP, null, HasScramble);
				}

				if (isVpnInstalled)
				{
					ConnectVpn();
				}
			});
		}

		private void UtilsHelper_silentInstallComplete(object sender, EventArgs e)
		{
			ovpnBin = AppDomain.CurrentDomain.BaseDirectory + "ovpn\\bin\\openvpn.exe";
			ConnectVpn();
		}

		/// <summary>
		/// Launches the binary hidden, with stdout redirected so BeginOutputReadLine feeds
		/// M_process_OutputDataReceived. Each call disposes the previous Process and subscribes
		/// fresh handlers.
		/// </summary>
		private void ConnectVpn()
		{
			m_psi.FileName = ovpnBin;
			m_psi.WorkingDirectory = ovpnConfig.BaseDirectory;

			m_psi.WindowStyle = ProcessWindowStyle.Hidden;
			m_psi.UseShellExecute = false;
			if (Environment.OSVersion.Version.Major >= 6)
			{
				m_psi.Verb = "runas";
			}

			m_psi.CreateNoWindow = true;
			m_psi.RedirectStandardOutput = true;

			string args = "--config \"" + ovpnConfig.OvpnConfig + "\" --ca \"" + ovpnConfig.CaPath + "\" --cert \"" + ovpnConfig.CertPath + "\" --key \"" + ovpnConfig.KeyPath + "\"" +
				" --management 127.0.0.1 " + m_port.ToString(System.Globalization.CultureInfo.InvariantCulture) + " --management-query-passwords --management-hold --management-signal --auth-retry interact";

			m_psi.Arguments = args;
			m_process?.Dispose();
			m_process = new Process()
			{
				StartInfo = m_psi,
				EnableRaisingEvents = true
			};

			m_process.Exited += new EventHandler(Exited_event);
			m_process.OutputDataReceived += M_process_OutputDataReceived;

			try
			{
				m_process.Start();
				m_process.BeginOutputReadLine();
			}
			catch (System.ComponentModel.Win32Exception ex)
			{
				// The system cannot find the file specified
				// The process will not open: report it as an exit
				Exited_event(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// The hold-release line means the management port is listening, so only then is the client
		/// connected. Null Data marks the end of the stream and is ignored.
		/// </summary>
		private void M_process_OutputDataReceived(object sender, DataReceivedEventArgs e)
		{
			if (e.Data != null)
			{
				string line = e.Data;
				if (!line.Contains("Options error: Unrecognized option or missing or extra parameter(s)"))
				{
					if (line.Contains("Need hold release from management interface"))
					{
						ConnectToInterface();
						IsRunning = true;
					}
				}
			}
		}

		/// <summary>
		/// Kills every process named openvpn, including any not started here, then drops the
		/// management link. If a kill throws InvalidOperationException, it returns false and leaves
		/// the link as it was.
		/// </summary>
		public async Task<bool> DisconnectAsync()
		{
			try
			{
				await Task.Delay(TimeSpan.FromMilliseconds(100)).ConfigureAwait(false);
				Process[] procsByName = Process.GetProcessesByName("openvpn");
				if (procsByName != null && procsByName.Length > 0)
				{
					foreach (Process process in procsByName)
					{
						process.Kill();
					}
				}
				ManagementInterface.Disconnect();
				return true;
			}
			catch (System.InvalidOperationException)
			{
				// Do noting probably died right after starting
				return false;
			}
		}

		private void SendMessageToInterface(string message)
		{
			if (!ManagementInterface.isConnected())
            {
				ManagementInterface.Connect();
			}
			ManagementInterface.sendMessage(message);
		}
		private void ConnectToInterface()
		{
			if (!ManagementInterface.isConnected())
			{
				ManagementInterface.Connect();
			}
		}
		/// <summary>
		/// Also called when the start fails. Any exception, including one from a Disconnected
		/// handler, is swallowed.
		/// </summary>
		private void Exited_event(object sender, EventArgs args)
		{
			try
			{
				IsRunning = false;
				State = OpenVocManager.State.VPNConnectionState.Disconnected;
				Disconnected.Invoke(this, new EventArgs());
				StateDescription = "Connect";
			}
			catch (Exception ex)
			{
			}
		}

#pragma warning disable RCS1046 // Asynchronous method name should end with 'Async'.
		/// <summary>
		/// Example: '&gt;STATE:1234,CONNECTED,SUCCESS' gives IndexOf(':') = 6, notification =
		/// Substring(1, 5) = 'STATE' and data = Substring(7) = '1234,CONNECTED,SUCCESS'. Only HOLD
		/// and STATE are acted on; lines without '&gt;' are dropped. Being async void, it returns
		/// to the raiser at the first await.
		/// </summary>
		private async void ManagementInterface_ParseNewLine(object sender, OnLineReceivedEventArgs e)
#pragma warning restore RCS1046 // Asynchronous method name should end with 'Async'.
		{
			string line = e.line;
			if (line != null && line.Length > 0)
			{
				if (line.StartsWith(">", StringComparison.OrdinalIgnoreCase))
				{
					string notification = line.Substring(1, line.IndexOf(":", StringComparison.OrdinalIgnoreCase) - 1);
					string data = line.Substring((notification.Length + 2));
					if (notification != null)
					{
						switch (notification)
						{ 
							case "ECHO":
								break;
							case "HOLD":
								await ProcessHoldAsync(data);
								break;
							case "LOG":
								break;
							case "STATE":
								await ProcessStateAsync(data);
								break;
							case "FATAL":
								break;
							case "BYTECOUNT":
								break;
						} 
					}
				}
			}
		}

		private async Task ProcessEchoAsync(string msg)
		{
			await Task.Run(async () =>
			{
				await Task.Delay(TimeSpan.FromMilliseconds(1000)).ConfigureAwait(false);
			});
		}

		/// <summary>
		/// Turns on log and state notifications before releasing the hold, with 250 ms between
		/// commands, so STATE notices after the release reach ProcessStateAsync.
		/// </summary>
		private async Task ProcessHoldAsync(string msg)
		{
			await Task.Run(async () =>
			{
				if (msg.Contains("Waiting for hold release"))
				{

					SendMessageToInterface("log on");
					await Task.Delay(TimeSpan.FromMilliseconds(250)).ConfigureAwait(false);
					SendMessageToInterface("state on");
					await Task.Delay(TimeSpan.FromMilliseconds(250)).ConfigureAwait(false);
					SendMessageToInterface("hold release");
				}
			});
		}

		private async Task ProcessLogAsync(string msg)
		{
			await Task.Run(async () =>
			{
				await Task.Delay(TimeSpan.FromMilliseconds(1000)).ConfigureAwait(false);
			});
		}


		/// <summary>
		/// The second comma-separated field is the state name: '1234,CONNECTED,SUCCESS' gives
		/// parts[1] = 'CONNECTED', which sets Connected and raises Connected. Unlisted names leave
		/// State unchanged.
		/// </summary>
		private async Task ProcessStateAsync(string msg)
		{
			await Task.Run(() =>
			{
				string[] parts = msg.Split(',');
				if (parts != null && parts.Length > 0)
				{
					string state = parts[1];
					if (state != null && state.Length > 0)
					{
						switch (state)
						{
							case "CONNECTING":
							case "RECONNECTING":
							case "AUTH":
							case "GET_CONFIG":
							case "ASSIGN_IP":
							case "ADD_ROUTES":
								StateDescription = "Connecting";
								State = OpenVocManager.State.VPNConnectionState.Connecting;
								break;
							case "EXITING":
								StateDescription = "Disconnecting";
								State = OpenVocManager.State.VPNConnectionState.Disconnecting;
								break;
							// WAIT sets no description. After 20 seconds, the timer disconnects
							// only if State is still Wait, so a move to another state in the
							// meantime prevents it.
							case "WAIT":
								State = OpenVocManager.State.VPNConnectionState.Wait;
								Task.Delay(TimeSpan.FromMilliseconds(20000)).ContinueWith(async _ =>
								{
									if (State == OpenVocManager.State.VPNConnectionState.Wait)
									{
										await DisconnectAsync();
									}
								});
								break;
							case "CONNECTED":
								StateDescription = "Disconnect";
								State = OpenVocManager.State.VPNConnectionState.Connected;
								Connected.Invoke(this, new EventArgs());
								break;
						}
					}
				}
			});
		}
		#endregion
	}
}
