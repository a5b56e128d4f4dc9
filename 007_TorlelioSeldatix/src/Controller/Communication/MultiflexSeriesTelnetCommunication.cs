/*
 * Drives a controller over telnet through an IPWorks Telnet component, turning its event-driven
 * input into blocking calls. Incoming text collects in the shared buffer, and once ">>" appears
 * the data handler signals an AutoResetEvent by content. The "!Telnet" banner completes Connect,
 * logon replies wake Logon, and anything else wakes SendCommandAndWaitForResponse. Callers connect
 * first, then log on, then send commands, which threadSendData admits one at a time. A threading
 * timer ends a connect attempt if no banner arrives.
 */
using System;
using System.Threading;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using nsoftware.IPWorks;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Controller.Communication
{
	/// <summary>
	/// Summary description for MultiflexSeriesCommunication.
	/// </summary>
	public class MultiflexSeriesTelnetCommunication : Communication, ICommunication
	{
		protected nsoftware.IPWorks.Telnet ipWorksTelnet;
		
		public delegate void DisconnectedEventHandler(object sender, EventArgs e);

		public event DisconnectedEventHandler OnDisconnected;

		private TimerCallback connectAttemptCallback;
		private System.Threading.Timer connectAttemptTimer;
		private object connectLock = new object();

		private AutoResetEvent threadSendData = new AutoResetEvent(true);
		private AutoResetEvent threadWaitForData = new AutoResetEvent(false);
		private AutoResetEvent threadWaitForLogonResponse = new AutoResetEvent(false);
		private AutoResetEvent threadWaitForConnectResponse = new AutoResetEvent(false);
		private AutoResetEvent threadWaitForConnectionEstablished = new AutoResetEvent(false);

		private Regex regexLogonSuccessful = new Regex("!Current\\sUser");
		private Regex regexLogonFailed    = new Regex("!Invalid\\sPassword");
		private Regex regexEndOfResponse  = new Regex(">>");
		private Regex regexConnected		= new Regex("!Telnet");
		private Regex regexLockedOut		= new Regex("!Lockedout");

		public MultiflexSeriesTelnetCommunication(string host, int port)
		{
			ipWorksTelnet = new nsoftware.IPWorks.Telnet();
			ipWorksTelnet.OnDataIn += new nsoftware.IPWorks.Telnet.OnDataInHandler(ipWorksTelnet_OnDataIn);
			ipWorksTelnet.OnDisconnected += new nsoftware.IPWorks.Telnet.OnDisconnectedHandler(ipWorksTelnet_OnDisconnected);

			this.ipWorksTelnet.RemoteHost = this.host = host;
			this.ipWorksTelnet.RemotePort = this.port = port;
			this.ipWorksTelnet.Timeout = 60;
		}

		/// <summary>
		/// When not yet connected, this only connects and still returns false, so a second call is
		/// needed to send the password.
		/// </summary>
		public override bool Logon(string password)
		{
			this.loggedOn = false;

			try
			{
				if (this.connected)
				{
					// Connect sets this event only after a successful banner, and being auto-reset
					// it admits one Logon per successful Connect.
					threadWaitForConnectionEstablished.WaitOne();
        
					string logonResponse = "";
            
					threadWaitForLogonResponse.Reset();
					ipWorksTelnet.DataToSend = password + "\r\n";

					// Waits up to Timeout seconds (60 gives 60000 ms); on timeout the buffer holds
					// whatever arrived, which fails the success match below.
					threadWaitForLogonResponse.WaitOne(ipWorksTelnet.Timeout * 1000, false);

					logonResponse = buffer.ToString();
					buffer.Remove(0,buffer.Length);

					// Only "!Current User" counts as success; a lockout or any other reply drops
					// the link.
					if (regexLogonSuccessful.IsMatch(logonResponse))
					{
						this.loggedOn = true;
					}
					else if (regexLockedOut.IsMatch(logonResponse))
					{
						this.loggedOn = false;
						this.Disconnect();
					}
					else
					{
						this.loggedOn = false;
						this.Disconnect();
					}
				}
				else
				{
					this.connected = this.Connect();
				}
			}
			catch(Exception ex)
			{
				this.loggedOn = false;

				MessageBox.Show("An error occurred trying to Logon.\r\n\r\n" + ex, "Logon Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return this.loggedOn;
		}

		private void ipWorksTelnet_OnDataIn(object sender, nsoftware.IPWorks.TelnetDataInEventArgs e)
		{
			buffer.Append(e.Text); 
			 
			// Nothing is signalled until ">>" appears, so a reply split over several events keeps
			// accumulating.
			if(regexEndOfResponse.IsMatch(buffer.ToString()))
			{
				if (regexConnected.IsMatch(buffer.ToString()))
				{
					buffer.Remove(0,buffer.Length);
					// Taken under the same lock as ConnectionTimer, so the timer cannot end the
					// attempt after the banner has been seen.
					lock (connectLock)
					{
						connected = true;
					}
					
					if (connectAttemptTimer != null)
					{
						connectAttemptTimer.Dispose();
					}

					threadWaitForConnectResponse.Set();
				}
				else
				{
					// The buffer is left intact here because the woken Logon or command reads it
					// and then clears it.
					if ((regexLogonSuccessful.IsMatch(buffer.ToString())) ||
						(regexLogonFailed.IsMatch(buffer.ToString())))
					{
						threadWaitForLogonResponse.Set();
					}
					else if(regexLockedOut.IsMatch(buffer.ToString()))
					{
						threadWaitForLogonResponse.Set();
					}
					else
					{
						threadWaitForData.Set();
					}
				}
			}

		}
  
		private void ipWorksTelnet_OnDisconnected(object sender, nsoftware.IPWorks.TelnetDisconnectedEventArgs e)
		{
			loggedOn = false;
			connected = false;

			// wake a command that waits for its reply, and tell the controller
			threadWaitForData.Set();
			if (OnDisconnected != null)
			{
				OnDisconnected(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// If already connected it does nothing and returns true.
		/// </summary>
		public override bool Connect()
		{
			try
			{
				if(!connected)
				{
					threadWaitForConnectResponse.Reset();
					ipWorksTelnet.Connected = true;
					connectAttemptCallback = new TimerCallback(ConnectionTimer);
					// First tick at 4000 ms, then every 1000 ms; ConnectionTimer disposes it after
					// its first tick without a banner.
					connectAttemptTimer = new System.Threading.Timer(connectAttemptCallback, null, 4000, 1000);

					// Has no timeout of its own; released either by the banner in the data handler
					// or by ConnectionTimer.
					threadWaitForConnectResponse.WaitOne();

					lock (connectLock)
					{
						connectAttemptTimer.Dispose();
					}

					// Still false here means the timer ended the attempt, so the half-open session
					// is closed.
					if (!connected)
					{
						ipWorksTelnet.Connected = false;
						MessageBox.Show("Connection failed.\r\nController is already in use by another user or the controller's communication port is locked up.\r\n\tIf you have the ability to communicate with the controller using an IP Address,\r\n\tyou can possibly resolve this problem by using the Multiflex browser view and go to System > Configure > System Restart.", "Connection Failure", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
					else
					{
						threadWaitForConnectionEstablished.Set();
					}
				}
			}
			catch(Exception ex)
			{
				// Exceptions, such as from setting Connected, are shown here; connected stays
				// false and is returned.
				MessageBox.Show("Unable to connect to " + TelnetHost + " on Port " + TelnetPort + ".\r\n\r\nCheck that you have entered the correct IP Address and Port number.\r\n\r\nNote: Do not use leading zeros in the IP Address.\r\nLeading Zero example:\r\nCorrect: 203.0.113.5\r\nIncorrect: 203.000.113.005\r\n\r\nException Message: \r\n\t" + ex.Message,"Connection Failure", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return connected;
			
		}


		public override void Disconnect()
		{
			ipWorksTelnet.Disconnect();
			connected = false;
			loggedOn = false;

			if (OnDisconnected != null)
			{
				OnDisconnected(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// This runs on a thread-pool thread. Once the banner has been seen it does nothing;
		/// otherwise it ends the attempt and disposes the timer, so only its first tick takes effect.
		/// </summary>
		private  void ConnectionTimer(Object state)
		{
			// Shares connectLock with the data handler and Connect, so checking connected and
			// disposing the timer cannot interleave.
			lock (connectLock)
			{
				if (connected)
				{
					return;
				}
				connectAttemptTimer.Dispose();
				threadWaitForConnectResponse.Set();
			}
		}
					  
		public override string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
			try
			{
				// Starts signalled, so the first command passes; each later one waits until the
				// previous command sets it again.
				threadSendData.WaitOne();
				// Drops a signal left over from an earlier reply or disconnect so it cannot
				// release this command early.
				threadWaitForData.Reset();
				buffer.Remove(0,buffer.Length);

				string telnetResponse = "";
            
				ipWorksTelnet.DataToSend = commandString + "\r\n";

				// A link silent for the command timeout without a ">>" releases the command, which then
				// returns whatever text the buffer holds, possibly none; a lost link releases it at once.
				int received = 0;
				// Keeps waiting while text keeps arriving: with a 15 s timeout and 40 characters
				// received by the first expiry, received becomes 40 and it waits again; if the
				// length is still 40 after the next 15 s, it stops.
				while (!threadWaitForData.WaitOne(commandTimeout * 1000, false) && buffer.Length != received)
				{
					received = buffer.Length;
				}

				// Strips the ">>" prompt so callers get only the reply text.
				telnetResponse = regexEndOfResponse.Replace(buffer.ToString(), "");
				buffer.Remove(0,buffer.Length);
				threadSendData.Set();

				return telnetResponse;
			}
			catch(Exception ex)
			{
				// Released here too so a failed command does not block every later one.
				threadSendData.Set();
				MessageBox.Show("An error occurred.\r\n\r\nCommand: " + commandString + "Wait For Response: " + waitForResponse + "\r\n\r\nBuffer: " + buffer.ToString() + "\r\n\r\n" + ex, "Send Telnet Command Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            
				return "Exception occurred";
			}
		}

		public override string TelnetHost
		{
			get
			{
				return host;
			}
			set
			{
				// Updates both the base field and the component, so the next connect uses the new
				// host.
				base.TelnetHost = value;
				ipWorksTelnet.RemoteHost = value;
			}
		}

		public override int TelnetPort
		{
			get
			{
				return port;
			}
			set
			{
				base.TelnetPort = value;
				ipWorksTelnet.RemotePort = value;
			}
		}
	}
}
