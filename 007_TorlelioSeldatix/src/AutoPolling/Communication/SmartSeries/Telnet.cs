#region Using Directives
using System;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.SmartSeries
{
	/// <summary>
	/// The TCP link to a SmartSeries controller (port 3001 by default): the controller asks
	/// "Password:" on connect and answers "Password correct"; commands and their replies are
	/// those of the modem link, whose tasks (alarms, diagnostics, history) this class reuses.
	/// </summary>
	public class Telnet : Modem, ITelnet
	{
		private TcpSession session = new TcpSession();
		private bool loggedOn;

		public event EventHandler OnConnect;
		public event EventHandler OnDisconnect;

		bool ITelnet.IsConnected
		{
			get{return this.session.IsOpen;}
		}

		public int Connect(string ipAddress, int port)
		{
			int result = this.session.Connect(ipAddress, port, "Password:", "Password:", 10);
			if (result == (int) Enums.ErrorCode.NoError && this.OnConnect != null)
				this.OnConnect(this, EventArgs.Empty);
			return result;
		}

		public int LogOn(string password)
		{
			if (!this.session.IsOpen)
				return (int) Enums.ErrorCode.AttemptToLogOnWhenDisconnected;
			try
			{
				this.session.Write(password + "\r");
				string response = this.session.ReadUntil(new string[] {"Password correct", "Password incorrect", "Modem access option not installed"}, 60);
				if (response == null)
					return (int) Enums.ErrorCode.AttemptToLogOnTimedOut;
				if (response.IndexOf("Password correct") < 0)
					return (int) Enums.ErrorCode.InvalidPassword;
				this.loggedOn = true;
				return (int) Enums.ErrorCode.NoError;
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				return (int) Enums.ErrorCode.UnknownLogOnFailure;
			}
		}

		/// <summary>
		/// Same framing as the modem link: the reply ends at "&gt;", which is removed.
		/// </summary>
		public override string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
			if (!this.loggedOn)
				return Enums.ErrorCode.AttemptToSendCommandWhenNotLoggedOn.ToString();
			try
			{
				this.session.Write(commandString + "\r");
				string response = this.session.ReadUntil(new string[] {">"}, 60);
				if (response == null)
					return Enums.ErrorCode.WaitingForCommandResponseTimedOut.ToString();
				return response.Replace(">", "");
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				return Enums.ErrorCode.UnknownErrorWhileSendingCommand.ToString();
			}
		}

		int ITelnet.Disconnect()
		{
			if (this.loggedOn)
				this.SendCommandAndWaitForResponse("by", ">");
			this.loggedOn = false;
			this.session.Close();
			if (this.OnDisconnect != null)
				this.OnDisconnect(this, EventArgs.Empty);
			return (int) Enums.ErrorCode.NoError;
		}
	}
}
