#region Using Directives
using System;
using System.Text;
using System.Threading;
using CommStudio.Connections;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.Multiflex
{
	/// <summary>
	/// AutoPoll's modem link to a Multiflex controller (the dialogue of
	/// Controller/Communication/MultiflexSeriesModemCommunication, without its windows, since it
	/// runs on AutoPoll's timer thread): ATE0V1%C0, ATDT, the "!Modems connected" banner, the
	/// password, then commands ending in "&gt;&gt;"; ATH hangs up.
	/// </summary>
	public class Modem : Session, IModem
	{
		private SerialConnection modem = new SerialConnection();
		private string phone = string.Empty;
		private int comPort;
		private bool loggedOn;

		public string Phone
		{
			get{return this.phone;}
			set{this.phone = value;}
		}

		public int ComPort
		{
			get{return this.comPort;}
			set{this.comPort = value;}
		}

		public bool IsConnected
		{
			get{return this.modem.IsOpen;}
		}

		/// <summary>
		/// Reads until the text holds one of the markers; null when the time runs out first.
		/// </summary>
		private string ReadUntil(string[] markers, int seconds, StringBuilder text)
		{
			DateTime end = DateTime.Now.AddSeconds(seconds);
			while (DateTime.Now < end)
			{
				int available = this.modem.Available;
				if (available > 0)
					text.Append(this.modem.Read(available));
				foreach (string marker in markers)
				{
					if (text.ToString().IndexOf(marker) >= 0)
						return text.ToString();
				}
				if (available == 0)
					Thread.Sleep(20);
			}
			return null;
		}

		public bool Connect()
		{
			bool connected = false;
			try
			{
				this.modem.SetOptions(new SerialOptions("COM" + this.comPort.ToString(), 9600, Parity.None, 8, CommStopBits.One, false, false, false, false, true, true));
				if (!this.modem.IsOpen)
					this.modem.Open();

				this.modem.Write("ATE0V1%C0\r");
				if (this.ReadUntil(new string[] {"OK"}, 5, new StringBuilder()) != null)
				{
					this.modem.Write("ATDT" + this.phone + "\r");
					StringBuilder text = new StringBuilder();
					string response = this.ReadUntil(new string[] {"BUSY", "!Modems", "NO DIALTONE", "NO CARRIER", "CONNECT"}, 60, text);
					// on an answer, the controller's banner ends with its prompt
					if (response != null && (response.IndexOf("CONNECT") >= 0 || response.IndexOf("!Modems") >= 0))
						connected = this.ReadUntil(new string[] {">>"}, 30, text) != null;
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				connected = false;
			}

			if (!connected)
				this.Disconnect();
			return connected;
		}

		public bool Logon(string password)
		{
			this.loggedOn = false;
			try
			{
				if (this.modem.IsOpen)
				{
					this.modem.Write(password + "\r\n");
					string response = this.ReadUntil(new string[] {">>"}, 30, new StringBuilder());
					this.loggedOn = response != null && response.IndexOf("!Current User") >= 0;
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
			return this.loggedOn;
		}

		public override string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
			if (!this.loggedOn || !this.modem.IsOpen)
				return null;
			this.modem.Write(commandString + "\r\n");
			string response = this.ReadUntil(new string[] {">>"}, 60, new StringBuilder());
			return response == null ? null : response.Replace(">>", "");
		}

		public void Disconnect()
		{
			try
			{
				if (this.modem.IsOpen)
				{
					this.modem.Write("ATH\r");
					this.modem.Close();
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
			this.loggedOn = false;
		}
	}
}
