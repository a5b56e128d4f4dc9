#region Using Directives
using System;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.Multiflex
{
	/// <summary>
	/// AutoPoll's telnet link to a Multiflex controller: the banner "!Telnet", the password
	/// answered by "!Current User", then commands, each reply ending in "&gt;&gt;". It shows no
	/// windows, since it runs on AutoPoll's timer thread.
	/// </summary>
	public class Telnet : Session, ITelnet
	{
		private TcpSession session = new TcpSession();
		private bool loggedOn;

		public event EventHandler OnConnect;
		public event EventHandler OnDisconnect;

		public bool IsConnected
		{
			get{return this.session.IsOpen;}
		}

		public int Connect(string ipAddress, int port)
		{
			// the controller greets with its banner; none within 4 seconds means it is busy
			int result = this.session.Connect(ipAddress, port, ">>", "!Telnet", 4);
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
				this.session.Write(password + "\r\n");
				string response = this.session.ReadUntil(new string[] {">>"}, 30);
				if (response == null)
					return (int) Enums.ErrorCode.AttemptToLogOnTimedOut;
				if (response.IndexOf("!Current User") >= 0)
				{
					this.loggedOn = true;
					return (int) Enums.ErrorCode.NoError;
				}
				if (response.IndexOf("!Invalid Password") >= 0)
					return (int) Enums.ErrorCode.InvalidPassword;
				return (int) Enums.ErrorCode.UnknownLogOnFailure;
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				return (int) Enums.ErrorCode.UnknownLogOnFailure;
			}
		}

		public override string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
			if (!this.loggedOn)
				return null;
			this.session.Write(commandString + "\r\n");
			string response = this.session.ReadUntil(new string[] {">>"}, 60);
			return response == null ? null : response.Replace(">>", "");
		}

		public int Disconnect()
		{
			this.session.Close();
			this.loggedOn = false;
			if (this.OnDisconnect != null)
				this.OnDisconnect(this, EventArgs.Empty);
			return (int) Enums.ErrorCode.NoError;
		}
	}
}
