using System;
using System.IO;
using System.Threading;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Timers;
using CommStudio.Connections;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Controller.Communication
{
	/// <summary>
	/// Summary description for MultiflexSeriesCommunication.
	/// </summary>
	public class MultiflexSeriesModemCommunication : Communication, ICommunication
	{
		protected int comPort;
		protected SerialConnection modem;
		protected SerialOptions serialOptions;
		public delegate void OnDisconnectedHandler(object sender, EventArgs e);
		public event OnDisconnectedHandler OnDisconnected;

		/// <summary>
		/// These events are static, so every modem connection in the process shares them. Send
		/// starts signalled so the first command proceeds at once.
		/// </summary>
		static AutoResetEvent threadSendData = new AutoResetEvent(true);
		static AutoResetEvent threadWaitForData = new AutoResetEvent(false);
		static AutoResetEvent threadWaitForLogonResponse = new AutoResetEvent(false);

		private Regex regexLogonSuccessful			= new Regex("!Current\\sUser");
		private Regex regexLogonFailed				= new Regex("!Invalid\\sPassword");
		private Regex regexEndOfResponse			= new Regex(">>");
		private Regex regexConnected				= new Regex("!Modems\\sconnected");
		private Regex regexLockedOut				= new Regex("!Lockedout");
		private Forms.DialingController dialingStatus = new Torlelio.Seldatix.Forms.DialingController();
		
		private DateTime timeOfLastResponse = new DateTime();
		/// <summary>
		/// The watcher ticks every 30 seconds and only runs while a command or the logon waits for
		/// its reply.
		/// </summary>
		private System.Timers.Timer responseWatcher = new System.Timers.Timer(30000);

		public MultiflexSeriesModemCommunication(string phone, int comPort)
		{
			this.phone = phone;
			this.comPort = comPort;

			// instantiate serial connection
			modem = new SerialConnection();

			// set options
			serialOptions = new SerialOptions("COM" + this.comPort.ToString(), 9600, CommStudio.Connections.Parity.None, 8, CommStudio.Connections.CommStopBits.One, false, false, false, false, true, true);
			modem.SetOptions(serialOptions);

			this.modem.CarrierChanged += new SerialConnection.CarrierEventHandler(modem_CarrierChanged);

			// test if controller is responding still....
			responseWatcher.Elapsed += new ElapsedEventHandler(responseWatcher_Elapsed);
		}

		private void responseWatcher_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			DateTime currentTime = System.DateTime.Now;
			DateTime lastResponse = this.timeOfLastResponse;

			// More than 10 seconds without data releases the waiting command, which then returns
			// whatever text the buffer holds, possibly none.
			if(currentTime.Subtract(lastResponse).TotalSeconds > 10)
			{
				Console.WriteLine("*********Dude! the controller is not responding************");

				threadWaitForData.Set();
			}
		}

		private void modem_CarrierChanged(object sender, EventArgs e)
		{
			// Losing carrier wakes any waiting command before closing the port, so the caller is
			// not left blocked, then tells the listeners that the connection is lost.
			if (modem.Carrier == false)
			{
				threadWaitForData.Set();

				modem.Close();

				Disconnect();
			}
		}

		public override string Phone
		{
			get
			{
				return phone;
			}
		}

		private void CancelConnect(object sender, EventArgs e)
		{
			Disconnect();
		}

		public override bool Connect()
		{
			if (dialingStatus.IsDisposed)
			{
				dialingStatus = new Torlelio.Seldatix.Forms.DialingController();
			}

			// A handler is added on every call; when the form is reused it gains one more handler
			// each time.
			dialingStatus.buttonCancel.Click	+=new		EventHandler(CancelConnect);

			bool openedProperly = false;
			bool dialProperly = false;
			string[] parseType = {"BUSY", "!Modems", "NO DIALTONE", "CONNECT"};
			int retType = -1;
			string commandString;
			string responseString = "";

			try 
			{
				dialingStatus.labelPhoneNumber.Text = phone;
				dialingStatus.labelComPort.Text = "Com Port: " + comPort.ToString();
				dialingStatus.labelStatus.Text = "Dialing...";
				dialingStatus.Show();
				Application.DoEvents();

				// open the com port to the modem
				if(!this.modem.IsOpen)
				{
					this.modem.Open();
				}
				
				// if the com port was opened properly then proceed
				if(this.modem.IsOpen)
				{
					// test the current configuration
					commandString = "ATE0V1%C0\r";
					this.modem.Write(commandString);

					// This waits with no time limit for at least two bytes of reply; the form
					// stays responsive because events are pumped.
					while(this.modem.Available < 2)
					{
						System.Threading.Thread.Sleep(100);
						Application.DoEvents();
					}

					// The reply must contain "OK" before dialling; otherwise nothing else is done
					// and the method returns false.
					responseString = this.modem.ReadUntil(255,"OK",ref openedProperly);
					if(openedProperly)
					{
						commandString = "ATDT" + phone + "\r";
						this.modem.Write(commandString);					
						dialingStatus.buttonCancel.Enabled = false;

						// wait until we read some data from the modem
						while(this.modem.Available < 6)
						{
							Application.DoEvents();
						}

						// Wait a bit for the modem to finish receiving data
						System.Threading.Thread.Sleep(100);

						// retType is the index in parseType of the first word found, or -1 if none
						// arrives within the read limit.
						responseString = this.modem.ReadUntil(255,parseType,ref retType);
		
						if(retType != -1)
						{
							switch(retType)
							{
								case 0: //BUSY
									MessageBox.Show("Modem is busy.","Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
									dialProperly = false;
									break;

								case 1: //!MODEMS
								case 3: //CONNECT
									// wait for >> to know its ready
									this.modem.ReadUntil(255,">>",ref openedProperly);

									// if we got the bracket then things worked
									if(openedProperly)
									{
										this.modem.DataAvailable += new Connection.DataAvailableEventHandler(modem_DataAvailable);
										dialProperly = true;
									}
									else
									{
										dialProperly = false;
									}
									break;

								case 2: //NO DIALTONE
									MessageBox.Show("No dialtone detected.","Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
									dialProperly = false;
									break;

								default:
									MessageBox.Show("Unexpected error during the modem connection", "Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
									dialProperly = false;
									break;
							}
						}
						else
						{
							MessageBox.Show("Timed out trying to connect to the controller.","Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
							dialProperly = false;
						}
					}
				}
				else
				{
					MessageBox.Show("Modem not responding.\n" + responseString,"Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					dialProperly = false;
				}
			}
			catch(IOException)
			{
				MessageBox.Show("Unable to open and initialize the local modem.\r\n\r\nProbable causes:\r\n1.The modem is currently in use\r\n2.The modem is on a different COM Port","Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				dialProperly = false;
			}
			catch(Exception ex)
			{
				MessageBox.Show("Unknown modem error.\r\n\r\nException Error:" + ex,"Modem Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				dialProperly = false;
			}

			// Every failed path hangs up and closes the port before the dialing form is closed.
			if (dialProperly == false)
			{
				Disconnect();
			}

			dialingStatus.Close();

			connected = dialProperly;

			return dialProperly;
		}

		public override void Disconnect()
		{
			if(this.modem.IsOpen)
			{
				// The hang-up command is written before the port closes; OnDisconnected fires even
				// when the port was already closed.
				this.modem.Write("ATH\r");
				this.modem.Close();
			}

			loggedOn = false;
			connected = false;

			if (OnDisconnected != null)
			{
				OnDisconnected(this, EventArgs.Empty);
			}
		}
					  
		public override string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
			string returnValue;

			// Do not fire this method if we are not connected. 
			if (this.modem.IsOpen && modem.Carrier)
			{
				try
				{
					this.timeOfLastResponse = System.DateTime.Now;
					this.responseWatcher.Start();

					// Only one command runs at a time: the send gate is set again only after the
					// reply has been read and the buffer cleared.
					threadSendData.WaitOne();
					threadWaitForData.Reset();
					buffer.Remove(0,buffer.Length);

					string telnetResponse = "";
            
					this.modem.Write(commandString + "\r\n");

					threadWaitForData.WaitOne();
					responseWatcher.Stop();
					// The ">>" prompt is stripped from the reply, and the buffer is emptied for
					// the next command.
					telnetResponse = regexEndOfResponse.Replace(buffer.ToString(), "");
					buffer.Remove(0,buffer.Length);
					threadSendData.Set();
					
					returnValue = telnetResponse;


				}
				catch(Exception ex)
				{
					threadSendData.Set();
					MessageBox.Show("An error occurred.\r\n\r\nCommand: " + commandString + "Wait For Response: " + waitForResponse + "\r\n\r\nBuffer: " + buffer.ToString() + "\r\n\r\n" + ex, "Send Telnet Command Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            
					returnValue = "Exception occurred";
				}
			}
			else
			{
				// cleanup if the thing is open
				if(this.modem.IsOpen)
				{
					this.modem.Close();
				}

				throw new Exception("The modem connection with the controller has been lost!\r\nPlease close LiveView and reconnect");
			}

			return returnValue;
		}
		
		public override bool Logon(string password)
		{
			this.loggedOn = false;

			try
			{
				if (this.connected)
				{
        
					string logonResponse = "";
            
					// The wait returns when the data handler sees a logon reply, any other complete
					// reply, or when the response watcher detects silence.
					threadWaitForData.Reset();
					threadWaitForLogonResponse.Reset();
					buffer.Remove(0,buffer.Length);
					this.timeOfLastResponse = System.DateTime.Now;
					this.responseWatcher.Start();
					this.modem.Write(password + "\r\n");

					WaitHandle.WaitAny(new WaitHandle[] { threadWaitForLogonResponse, threadWaitForData });
					responseWatcher.Stop();

					logonResponse = buffer.ToString();
					buffer.Remove(0,buffer.Length);

					if (regexLogonSuccessful.IsMatch(logonResponse))
					{
						this.loggedOn = true;
					}
					else if (regexLockedOut.IsMatch(logonResponse))
					{
						this.loggedOn = false;

						if (connected)
						{
							this.Disconnect();
						}
					}
					else
					{
						this.loggedOn = false;

						if (connected)
						{
							this.Disconnect();
						}
					}
				}
				else
				{
					// When not connected this only connects and returns false; the caller has to
					// call Logon again to send the password.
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

		/// <summary>
		///	Handles the case that we have data on the connection
		///	We'll see if we need to build more characters, or if we have
		///	a string that we want to see
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void modem_DataAvailable(object sender, EventArgs e)
		{
			// Set the time of response
			this.timeOfLastResponse = System.DateTime.Now;

			// Read the data in
			this.buffer.Append(this.modem.Read(this.modem.Available));

			// Check the response
			if(this.regexEndOfResponse.IsMatch(buffer.ToString()))
			{
				// The connect banner is dropped so it never becomes part of a command reply.
				if (regexConnected.IsMatch(buffer.ToString()))
				{
					buffer.Remove(0,buffer.Length);
				}
				else
				{
					// Logon replies wake the logon wait; anything else wakes the command wait.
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
	}
}
