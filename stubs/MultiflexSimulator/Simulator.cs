// Multiflex controller simulator (a stand-in for the device, see README). It listens on 127.0.0.1 only:
// on its telnet port it sends the "!Telnet" banner, takes a password and then answers commands; on its
// modem port it first plays a modem's AT dialogue (OK, CONNECT) and then speaks the same protocol.
// Every reply ends with the ">>" prompt. The state lives in ControllerState.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace MultiflexSimulator
{
	public class Simulator : IDisposable
	{
		private readonly ControllerState state;
		private TcpListener telnetListener;
		private TcpListener modemListener;
		private readonly List<TcpClient> clients = new List<TcpClient>();
		private volatile bool running;

		public Simulator(string password)
		{
			this.state = new ControllerState(password);
		}

		public ControllerState State
		{
			get { return this.state; }
		}

		/// <summary>The port the telnet front listens on (after Start).</summary>
		public int TelnetPort { get; private set; }

		/// <summary>The port the modem front listens on (after Start; 0 when it has none).</summary>
		public int ModemPort { get; private set; }

		/// <summary>Writes each session's traffic here when set.</summary>
		public TextWriter Trace { get; set; }

		/// <summary>Starts listening on 127.0.0.1. Port 0 takes a free port; a negative modem port starts no modem front.</summary>
		public void Start(int telnetPort, int modemPort)
		{
			this.running = true;
			this.telnetListener = new TcpListener(IPAddress.Loopback, telnetPort);
			this.telnetListener.Start();
			this.TelnetPort = ((IPEndPoint)this.telnetListener.LocalEndpoint).Port;
			this.state.TelnetPort = this.TelnetPort;
			this.StartAccepting(this.telnetListener, false);
			if (modemPort >= 0)
			{
				this.modemListener = new TcpListener(IPAddress.Loopback, modemPort);
				this.modemListener.Start();
				this.ModemPort = ((IPEndPoint)this.modemListener.LocalEndpoint).Port;
				this.StartAccepting(this.modemListener, true);
			}
		}

		public void Stop()
		{
			this.running = false;
			if (this.telnetListener != null) this.telnetListener.Stop();
			if (this.modemListener != null) this.modemListener.Stop();
			lock (this.clients)
			{
				foreach (TcpClient client in this.clients) client.Close();
				this.clients.Clear();
			}
		}

		public void Dispose()
		{
			this.Stop();
		}

		/// <summary>Closes every open session, as a controller does when its link drops.</summary>
		public void DropConnections()
		{
			lock (this.clients)
			{
				foreach (TcpClient client in this.clients) client.Close();
				this.clients.Clear();
			}
		}

		private void StartAccepting(TcpListener listener, bool modem)
		{
			Thread thread = new Thread(delegate()
			{
				while (this.running)
				{
					TcpClient client;
					try
					{
						client = listener.AcceptTcpClient();
					}
					catch (Exception)
					{
						return;
					}
					lock (this.clients) this.clients.Add(client);
					Thread session = new Thread(delegate() { this.Serve(client, modem); });
					session.IsBackground = true;
					session.Start();
				}
			});
			thread.IsBackground = true;
			thread.Start();
		}

		private void Serve(TcpClient client, bool modem)
		{
			try
			{
				client.NoDelay = true;
				NetworkStream stream = client.GetStream();
				LineReader reader = new LineReader(stream);
				if (modem)
				{
					if (!this.ModemDialogue(reader, stream)) return;
				}
				else
				{
					this.Send(stream, "!Telnet connection established\r\nEnter password\r\n>>");
				}

				string user = null;
				string line;
				while ((line = reader.ReadLine()) != null)
				{
					if (line.Length == 0) continue;
					this.Log("<- " + line);
					if (modem && line.Trim().ToUpperInvariant() == "ATH") break;
					if (user == null)
					{
						user = this.state.Logon(line);
						this.Send(stream, user != null ? "!Current User " + user + "\r\n>>" : "!Invalid Password\r\n>>");
						continue;
					}
					this.Send(stream, this.state.Execute(line, user) + ">>");
					if (this.state.TakeRestartRequest()) break;
				}
			}
			catch (IOException)
			{
				// the client went away
			}
			catch (ObjectDisposedException)
			{
			}
			finally
			{
				lock (this.clients) this.clients.Remove(client);
				client.Close();
			}
		}

		/// <summary>The modem's command mode: answers AT commands until a dial connects (true) or the line closes.</summary>
		private bool ModemDialogue(LineReader reader, NetworkStream stream)
		{
			string line;
			while ((line = reader.ReadLine()) != null)
			{
				string command = line.Trim().ToUpperInvariant();
				if (command.Length == 0) continue;
				this.Log("<- " + line);
				if (!command.StartsWith("AT"))
				{
					this.Send(stream, "\r\nERROR\r\n");
				}
				else if (command.StartsWith("ATD"))
				{
					string number = command.Substring(command.StartsWith("ATDT") || command.StartsWith("ATDP") ? 4 : 3).Trim();
					if (number.Length == 0)
					{
						this.Send(stream, "\r\nNO CARRIER\r\n");
						continue;
					}
					this.Send(stream, "\r\nCONNECT 9600\r\n");
					Thread.Sleep(100);
					this.Send(stream, "!Modems connected\r\nEnter password\r\n>>");
					return true;
				}
				else
				{
					this.Send(stream, "\r\nOK\r\n");
				}
			}
			return false;
		}

		private void Send(NetworkStream stream, string text)
		{
			this.Log("-> " + text);
			byte[] bytes = Encoding.ASCII.GetBytes(text);
			stream.Write(bytes, 0, bytes.Length);
		}

		private void Log(string text)
		{
			TextWriter trace = this.Trace;
			if (trace != null)
			{
				lock (trace) trace.WriteLine(text.TrimEnd());
			}
		}

		/// <summary>Reads lines ended by CR, LF or CR LF.</summary>
		private class LineReader
		{
			private readonly Stream stream;
			private readonly byte[] one = new byte[1];
			private bool lastWasCR;

			public LineReader(Stream stream)
			{
				this.stream = stream;
			}

			public string ReadLine()
			{
				StringBuilder line = new StringBuilder();
				while (true)
				{
					int count = this.stream.Read(this.one, 0, 1);
					if (count <= 0) return line.Length > 0 ? line.ToString() : null;
					char c = (char)this.one[0];
					if (c == '\n' && this.lastWasCR)
					{
						this.lastWasCR = false;
						continue;
					}
					this.lastWasCR = c == '\r';
					if (c == '\r' || c == '\n') return line.ToString();
					line.Append(c);
				}
			}
		}
	}
}
