// Stand-in for CommStudio's SerialOptions: the port name and line settings given to a SerialConnection.
namespace CommStudio.Connections
{
	public enum Parity
	{
		None,
		Odd,
		Even,
		Mark,
		Space
	}

	public enum CommStopBits
	{
		One,
		OnePointFive,
		Two
	}

	public class SerialOptions
	{
		private string port;
		private int baudRate;
		private Parity parity;
		private int dataBits;
		private CommStopBits stopBits;

		/// <summary>The six flags (handshaking and line options) change nothing over the loopback link.</summary>
		public SerialOptions(string port, int baudRate, Parity parity, int dataBits, CommStopBits stopBits,
			bool flag1, bool flag2, bool flag3, bool flag4, bool flag5, bool flag6)
		{
			this.port = port;
			this.baudRate = baudRate;
			this.parity = parity;
			this.dataBits = dataBits;
			this.stopBits = stopBits;
		}

		public string Port
		{
			get { return this.port; }
		}
	}
}
