// Stand-in for CommStudio's SerialConnection. There is no serial port here: a port named "COMn"
// reaches a modem through a TCP port on 127.0.0.1, named by the environment variable SELDATIX_COMn
// (e.g. SELDATIX_COM1=5024; the Multiflex simulator's modem port listens there). Carrier is on while
// that link is open; CarrierChanged is raised when the other side hangs up.
using System;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace CommStudio.Connections
{
	public class SerialConnection : Connection
	{
		public delegate void CarrierEventHandler(object sender, EventArgs e);

		public event CarrierEventHandler CarrierChanged;

		private SerialOptions options;
		private TcpClient client;
		private NetworkStream stream;
		private volatile bool carrier;

		public void SetOptions(SerialOptions options)
		{
			this.options = options;
		}

		public override bool IsOpen
		{
			get { return this.client != null; }
		}

		public bool Carrier
		{
			get { return this.client != null && this.carrier; }
		}

		/// <summary>Opens the port: connects to the loopback TCP port set for it. Throws IOException when none is set or nothing listens.</summary>
		public void Open()
		{
			string portName = this.options == null ? "" : this.options.Port;
			string setting = Environment.GetEnvironmentVariable("SELDATIX_" + portName.ToUpperInvariant());
			int tcpPort;
			if (setting == null || !int.TryParse(setting.Trim(), out tcpPort))
				throw new IOException("The port " + portName + " does not exist (set SELDATIX_" + portName + " to a loopback TCP port).");
			try
			{
				TcpClient newClient = new TcpClient();
				newClient.Connect("127.0.0.1", tcpPort);
				newClient.NoDelay = true;
				this.client = newClient;
				this.stream = newClient.GetStream();
				this.carrier = true;
			}
			catch (SocketException ex)
			{
				throw new IOException("The port " + portName + " cannot be opened: " + ex.Message, ex);
			}
			Thread reader = new Thread(new ParameterizedThreadStart(this.ReadLoop));
			reader.IsBackground = true;
			reader.Start(this.client);
		}

		public void Close()
		{
			TcpClient old = this.client;
			this.client = null;
			this.stream = null;
			if (old != null) old.Close();
			this.WakeReaders();
		}

		public void Write(string text)
		{
			if (this.stream == null) throw new InvalidOperationException("The port is not open.");
			if (!this.carrier) return;
			byte[] bytes = Encoding.ASCII.GetBytes(text);
			this.stream.Write(bytes, 0, bytes.Length);
		}

		private void ReadLoop(object state)
		{
			TcpClient own = (TcpClient)state;
			byte[] data = new byte[4096];
			try
			{
				NetworkStream ownStream = own.GetStream();
				int count;
				while ((count = ownStream.Read(data, 0, data.Length)) > 0)
					this.Received(Encoding.ASCII.GetString(data, 0, count));
			}
			catch (Exception)
			{
				// closed here or by the other side
			}
			if (this.client == own)
			{
				// the other side hung up: carrier lost, the port itself stays open until Close
				this.carrier = false;
				own.Close();
				this.WakeReaders();
				if (this.CarrierChanged != null) this.CarrierChanged(this, EventArgs.Empty);
			}
		}
	}
}
