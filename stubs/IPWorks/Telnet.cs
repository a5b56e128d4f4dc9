// Stand-in for the IPWorks Telnet component (nsoftware.IPWorks.Telnet): only the members Seldatix
// calls, over a plain TcpClient. Text is sent and received as ASCII; no telnet options are negotiated.
// Received text is handed to OnDataIn on a background reader thread; a link closed by the other side
// raises OnDisconnected.
using System;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace nsoftware.IPWorks
{
	public class Telnet
	{
		public delegate void OnDataInHandler(object sender, TelnetDataInEventArgs e);
		public delegate void OnDisconnectedHandler(object sender, TelnetDisconnectedEventArgs e);

		public event OnDataInHandler OnDataIn;
		public event OnDisconnectedHandler OnDisconnected;

		private TcpClient client;
		private NetworkStream stream;
		private Thread reader;
		private string remoteHost = "";
		private int remotePort = 23;
		private int timeout = 60;

		public string RemoteHost
		{
			get { return this.remoteHost; }
			set { this.remoteHost = value; }
		}

		public int RemotePort
		{
			get { return this.remotePort; }
			set { this.remotePort = value; }
		}

		/// <summary>Seconds allowed to connect and to send.</summary>
		public int Timeout
		{
			get { return this.timeout; }
			set { this.timeout = value; }
		}

		/// <summary>Setting true connects synchronously; setting false closes the link.</summary>
		public bool Connected
		{
			get { return this.client != null && this.client.Connected; }
			set
			{
				if (value && this.client == null)
				{
					TcpClient newClient = new TcpClient();
					IAsyncResult pending = newClient.BeginConnect(this.remoteHost, this.remotePort, null, null);
					if (!pending.AsyncWaitHandle.WaitOne(this.timeout * 1000))
					{
						newClient.Close();
						throw new TimeoutException("Timeout connecting to " + this.remoteHost + ":" + this.remotePort);
					}
					newClient.EndConnect(pending);
					newClient.NoDelay = true;
					this.client = newClient;
					this.stream = newClient.GetStream();
					this.stream.WriteTimeout = this.timeout * 1000;
					this.reader = new Thread(new ThreadStart(this.ReadLoop));
					this.reader.IsBackground = true;
					this.reader.Start();
				}
				else if (!value)
				{
					this.Disconnect();
				}
			}
		}

		/// <summary>Assigning text sends it at once.</summary>
		public string DataToSend
		{
			set
			{
				if (this.stream == null) throw new InvalidOperationException("Not connected.");
				byte[] bytes = Encoding.ASCII.GetBytes(value);
				this.stream.Write(bytes, 0, bytes.Length);
			}
		}

		public void Disconnect()
		{
			TcpClient old = this.client;
			this.client = null;
			this.stream = null;
			if (old != null) old.Close();
		}

		private void ReadLoop()
		{
			TcpClient own = this.client;
			NetworkStream ownStream = this.stream;
			byte[] data = new byte[4096];
			try
			{
				int count;
				while ((count = ownStream.Read(data, 0, data.Length)) > 0)
				{
					if (this.OnDataIn != null) this.OnDataIn(this, new TelnetDataInEventArgs(Encoding.ASCII.GetString(data, 0, count)));
				}
			}
			catch (Exception)
			{
				// the link was closed, here or by the other side
			}
			if (this.client == own)
			{
				// closed by the other side (a local Disconnect raises no event)
				this.client = null;
				this.stream = null;
				own.Close();
				if (this.OnDisconnected != null) this.OnDisconnected(this, new TelnetDisconnectedEventArgs());
			}
		}
	}

	public class TelnetDataInEventArgs : EventArgs
	{
		private string text;

		public TelnetDataInEventArgs(string text)
		{
			this.text = text;
		}

		/// <summary>The chunk of text received.</summary>
		public string Text
		{
			get { return this.text; }
		}
	}

	public class TelnetDisconnectedEventArgs : EventArgs
	{
		public TelnetDisconnectedEventArgs()
		{
		}
	}
}
