#region Using Directives (MUST BE AT THE TOP OF CS FILE)
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Timers;
using Torlelio.Seldatix.AutoPolling.Schedules;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.SmartSeries
{
	using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
	/// <summary>
	/// Summary description for Communications.
	/// </summary>
	public class Modem : IModem
	{
		/// <summary>
		/// Defaults to 0 until ComPort is set, so the constructor builds options for "COM0".
		/// ComPort must be assigned before Connect.
		/// </summary>
		protected int comPort;
		protected CommStudio.Connections.SerialConnection modem;
		protected CommStudio.Connections.SerialOptions	serialOptions;

		// A reusable variable for telling us whether the connect was successful or not
		// Also tells us whether we've logged on successfully or not
		protected bool connected;

		/// <summary>
		/// Set by the timer thread and read by the sending thread after the wait handle is
		/// released.
		/// </summary>
		private bool responseTimedOut;

		// Regex objects compiled to help us quickly determine whether login fails or succeeds, okay response or not, etc.
		private Regex regexLogonSuccessful	 = new Regex("Password correct");
		/// <summary>
		/// regexLogonSuccessful and regexLogonFailed are not used by Logon, which builds its own
		/// patterns.
		/// </summary>
		private Regex regexLogonFailed		 = new Regex("Password incorrect");
		/// <summary>
		/// Replacing this pattern strips every "&gt;" from the response, not only the trailing one.
		/// </summary>
		private Regex regexEndOfResponse	 = new Regex(">");		// Torlelios always end responses with a ">"
		private Regex regexOkResponse		 = new Regex("OK");
		
		protected string phone			= string.Empty;			// Phone number we're going to dial to reach the Torlelio. 
		
		// Use this to buffer data from modem
		private StringBuilder buffer = new StringBuilder();

		// Use this to keep track of how long it's been since we've received any data, if the "End of Response" character hasn't been sent for some reason
		private DateTime onDataInTime = new DateTime();
		
		// Variable for a timer to fire responseTimer_Elapsed when response isn't complete after 60 seconds
		private System.Timers.Timer responseTimer = new System.Timers.Timer();
		
		// Signaling objects
		static AutoResetEvent threadSendData = new AutoResetEvent(true);
		/// <summary>
		/// Static, so every Modem instance shares these handles. threadSendData starts signalled so
		/// the first sender gets in, and Set in the finally passes the turn to the next sender.
		/// threadWaitForData starts unsignalled until the end marker arrives or the timer gives up.
		/// </summary>
		static AutoResetEvent threadWaitForData = new AutoResetEvent(false);
		static AutoResetEvent threadWaitForLogonResponse = new AutoResetEvent(false);

		// Contructor
		public Modem()
		{
			// Create response timer, but don't start it until the time is right
			responseTimer.Elapsed += new ElapsedEventHandler(this.responseTimer_Elapsed);

			// Set the response timer to go off after waiting 60 seconds.
			responseTimer.Interval = 60 * 1000;

			// Create out new serial connection object
			modem = new CommStudio.Connections.SerialConnection();

            // Create options with defaults for connection
            serialOptions = new CommStudio.Connections.SerialOptions("COM" + comPort.ToString(), 9600, CommStudio.Connections.Parity.None, 8, CommStudio.Connections.CommStopBits.One, false, false, false, false, true, true);

			// Apply options to the connection
			modem.SetOptions(serialOptions);
		}

		/// <summary>
		/// Phone number to call for the connection
		/// </summary>
		public string Phone
		{
			get { return phone; }
			set { phone = value; }
		}

		/// <summary>
		/// Com port we want to make the connection on
		/// </summary>
		public int ComPort
		{
			get { return comPort; }
			set 
			{
				// Set our internal comPort variable
				comPort = value;

                // Create options with defaults so we can change things later if need be
                serialOptions = new CommStudio.Connections.SerialOptions("COM" + comPort.ToString(), 9600, CommStudio.Connections.Parity.None, 8, CommStudio.Connections.CommStopBits.One, false, false, false, false, true, true);

				// Apply options to the connection
				modem.SetOptions(serialOptions);
			}
		}

		/// <summary>
		/// Cancel the Connect method which includes login username / password auth.
		/// </summary>
		/// <param name="sender">Who fired the event</param>
		/// <param name="e">Event args</param>
		private void CancelConnect(object sender, EventArgs e)
		{
			// Call the disconnect method
			Disconnect();
		}

		/// <summary>
		/// Allows calling forms to determine whether they are currently connected to a logger or not
		/// </summary>
		public bool IsConnected 
		{
			get 
			{ 
				// Reports only whether the serial port is open. It does not say whether the dial
				// or logon succeeded; that is tracked in connected.
				return modem.IsOpen;
			}
		}

		/// <summary>
		/// Connect to an Torlelio flow meter via modem and dial-up connection to a physical serial port
		/// </summary>
		/// <returns>Whether the connection was made</returns>
		public virtual bool Connect()
		{
			// Create the result var to send back to calling method
			bool rc = false;

			// Regex objects compiled to help us quickly determine whether modem is busy, is on, etc.
			Regex regexPortNotFound = new Regex(@"Port\snot\sfound");
			// regexPortNotFound and regexAccessDenied are built here but nothing in Connect
			// matches against them.
			Regex regexAccessDenied = new Regex(@"Access\sdenied");

			// Wrap the whole thing in a try block so we can pickup any connection errors and report them back in user friendly way
			try
			{
				// How to check to see if serial connection is open
				if (!modem.IsOpen)
				{
					// Attempt to open serial connection to Torlelio
					modem.Open();

					// If the serial port opened okay, the modem might not be connected yet, so initalize and dial it to make sure
					if (InitializeModem())
					{
						// Initialize was okay, so dail the number
						rc = DialController();
					}
				}

				// If things didn't go well up above, but we still need to clean up our connection resources
				if (!rc) CleanUpResources();
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
				// Any exception from Open, init or dial reports failure. The port is not closed on
				// this path.
				rc = false;
			}
         
			// Let calling form know whether we request connection successful or not
			return rc;
		}

		/// <summary>
		/// Disconnects from flowmeter, waits for the efforts to complete, and cleans up after communication resources
		/// </summary>
		public void Disconnect()
		{
			// Sends "by" with the shared send routine, so this only goes out when connected is
			// true. Otherwise it returns the not-logged-on error code and just closes the port.
			SendCommandAndWaitForResponse("by", ">");
			CleanUpResources();
		}

		/// <summary>
		/// Closing the port comes first; the finally still stops the timer, clears the logged-on
		/// flag and detaches the data handler even if Close throws.
		/// </summary>
		protected void CleanUpResources()
		{
			// Wrap everything in a try/finally block to make sure resources occupied are cleaned up
			try
			{ 
				// Close the serial connection
				try { if (modem.IsOpen) modem.Close(); }
				catch (ThreadAbortException ex){ System.Console.WriteLine(ex.ToString());  }
				catch (Exception ex) { System.Console.WriteLine(ex.ToString()); }
			}
			finally
			{    
				// Stop the response timer
				responseTimer.Stop();
                
				// Clearing this blocks SendCommandAndWaitForResponse until DialController reaches
				// the password prompt again.
				connected = false;

				// Make sure data available handler is disconnected and cleaned up so we don't hang onto infinite loops
				modem.DataAvailable -= new CommStudio.Connections.Connection.DataAvailableEventHandler(modem_DataAvailable);
			}
		}

		/// <summary>
		/// Sends the init string and waits up to 5 seconds for "OK" or the numeric code "0".
		/// Returns false on timeout or any exception.
		/// </summary>
		private bool InitializeModem()
		{
			// Return variable
			bool rc = true;
            
			// Wrap everything safely until the crazy maelstrom in a try/catch block.
			try
			{
				// Write the init command to the modem
				// Turned off telephone command responses with E0
				modem.Write("ATE0V1%C0\r");

				// Read response from modem
				StringBuilder buffer = new StringBuilder();

				// Get out the next Regex object we're going to use to find response after waiting for call to go through
				bool initialized = false;
                // startTime and elapsedTime are measured from after the init string is written.
                DateTime startTime = DateTime.Now;
                TimeSpan elapsedTime = DateTime.Now - startTime;
				// Read buffer until we find use the okay expression to inidicate we're initialized or we time out after 5 seconds
				while (!initialized)
				{
                    // Have we not yet surpassed the 5 second window for initializing the modem?
                    elapsedTime = DateTime.Now - startTime;
                    // The time limit is only checked between reads, so one blocking ReadLine can
                    // stretch past 5 seconds.
                    if (elapsedTime.TotalSeconds < 5)
                    {
                        // ReadLine results are concatenated with no separators, so "OK" can be
                        // matched across line pieces. The numeric check only succeeds when the
                        // whole buffer is exactly "0".
                        buffer.Append(modem.ReadLine());

                        // Was the attempt to initialize successful?
                        if (regexOkResponse.IsMatch(buffer.ToString()))
                        {
                            // Initialize is okay, so break this loop and move on to dial the controller
                            initialized = true;
                        }

                        // Was there a numeric okay response
                        // The 0 part is for US Robotics USR5632 - it outputs numeric responses only
                        else if (buffer.ToString() == "0")
                        {
                            // Initialize is okay, so break this loop
                            initialized = true;
                        }
                    }

                    // Otherwise we've exceeded 5 seconds and we should just bail out
                    else
                    {
                        rc = false;
                        break;
                    }
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
				rc = false;
			}
         
			return rc;
		}

		/// <summary>
		/// Dials the phone number and waits for the controller's "Password:" prompt. Sets connected
		/// on success. A no-dialtone reply is retried up to 4 more times; no carrier, busy or 90
		/// seconds of silence fails at once.
		/// </summary>
		private bool DialController()
		{
			// Return variable
			bool rc = true;

			// The outer finally flushes the port whatever happened, so the logon starts with an
			// empty input buffer.
			try
			{
			// Wrap everything safely until the crazy maelstrom in a try/catch block.
			try
			{
				// Read response from modem
				StringBuilder buffer = new StringBuilder();

				// Tells us whether dialing has finished, one way or another
				bool dialingDone = false;

				// Get out the next Regex object we're going to use to find response after waiting for call to go through
				Regex loginRegex = new Regex("Password:");
				// Busy has no numeric form here, unlike no-dialtone ("6") and no-carrier ("3").
				Regex busyRegex = new Regex("BUSY");
				Regex noDialToneRegex = new Regex("NO DIALTONE");
				Regex noCarrierRegex = new Regex("NO CARRIER");
                // The clock starts before the flush and dial, so the time they take counts against
                // the 90 seconds.
                DateTime startTime = DateTime.Now;

                // Track how many times we've tried to reach controller
                int attempts = 0;

                // Clear the modem inbound buffer
                FlushModemBuffer();

                // Send the dial command
                modem.Write("ATDT" + phone + "\r");

                TimeSpan callElapsedTime = DateTime.Now - startTime;

				// Read buffer until we find the login prompt, a failure response, or we time out after 90 seconds
				while (!dialingDone)
				{
                    // Track elpased calling time
                    callElapsedTime = DateTime.Now - startTime;

                    // Have we not yet surpassed the 90 second window for getting a dial tone or timing out?
                    if (callElapsedTime.TotalSeconds < 90)
                    {
                        buffer.Append(modem.ReadLine());

                        // Was there a dial tone or not?
                        if (noDialToneRegex.IsMatch(buffer.ToString()) || buffer.ToString() == "6")
                        {
                            // With attempts starting at 0, this gives one dial plus four redials,
                            // five in all. Each redial restarts the 90 second window, so the worst
                            // case is about 450 seconds.
                            if (attempts < 4)
                            {
                                // Increment tries
                                attempts++;

                                // Reset the clock to manually time out
                                startTime = DateTime.Now;

                                // Clear the modem buffer
                                FlushModemBuffer();

                                // Clear out StringBuilder
                                buffer.Remove(0, buffer.Length);

                                // Attempt to redial
                                modem.Write("ATDT" + phone + "\r");
                            }

                            // Return false
                            else
                            {
                                rc = false;
                                dialingDone = true;
                            }
                        }

                        // Was there no carrier
                        // The 3 part is for US Robotics USR5632 - it doesn't output 'NO CARRIER' but just the number 3 instead
                        else if (noCarrierRegex.IsMatch(buffer.ToString()) || buffer.ToString() == "3")
                        {
                            // Return false and break out of 
                            rc = false;
                            dialingDone = true;
                        }

                        // Was the line busy?
                        else if (busyRegex.IsMatch(buffer.ToString()))
                        {
                            // Return false and break out of 
                            rc = false;
                            dialingDone = true;
                        }

                        // Did we get the login prompt?
						else if (loginRegex.IsMatch(buffer.ToString()))
						{
							// Break out of the while loop so we can move on to login process
							dialingDone = true;
							// Marks the line usable for SendCommandAndWaitForResponse even though
							// the password has not been sent yet.
							connected = true;
						}
					}

                    // Otherwise we've exceeded the time limit and we should bail out
                    else
                    {
                        rc = false;
                        dialingDone = true;
                    }
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
				rc = false;
			}
			}
			finally
			{
				FlushModemBuffer();
			}

			return rc;
		}


		/// <summary>
		/// Sends one command terminated by "\r" and blocks until the response ends or times out.
		/// The waitForResponse argument is never used; the end marker is always "&gt;". Returns an
		/// ErrorCode name as text on timeout, error or no connection, so callers get a string in
		/// both cases.
		/// </summary>
		public virtual string SendCommandAndWaitForResponse(string commandString, string waitForResponse)
		{
            // Clear inbound data buffer on modem
            if (modem.IsOpen) FlushModemBuffer();
			
            // Declare return variable
			string responseString = string.Empty;

            // Only try to send command if there is a connection
            if (connected)
            {
                // Wrap the send everything in a try/catch block to prevent thread errors from happening
                try
                {
                    // Add our event handler to the response data available delegate/etc
                    modem.DataAvailable += new CommStudio.Connections.Connection.DataAvailableEventHandler(modem_DataAvailable);
                    // Reset before each command, because a previous timeout leaves it true.
                    responseTimedOut = false;

                    // Wait for only thread to create the command and get a response
                    threadSendData.WaitOne();
                    threadWaitForData.Reset();
                    buffer.Remove(0, buffer.Length);

                    // Start the response timer to keep track of whether we've waited too long for communication to complete
                    responseTimer.Start();

                    // Sned out command and any line termination character
                    modem.Write(commandString + "\r");

                    // Wait for signal from modem_DataAvailable thread to let us know when all data is available on port
                    threadWaitForData.WaitOne();

                    // Handle response timeout
                    if (responseTimedOut)
                    {
                        // On timeout any partial data stays in the shared buffer until it is
                        // cleared before the next command is sent.
                        responseTimer.Stop();
                        responseString = Enums.ErrorCode.WaitingForCommandResponseTimedOut.ToString();
                    }

                    // We got response before timeout
                    else
                    {
                        // Stop the timer so that it doesn't fire while we're waiting for the data processing method to complete
                        responseTimer.Stop();

                        // Process the data from the buffer for this command response
                        responseString = regexEndOfResponse.Replace(buffer.ToString(), "");

                        // Reset buffer
                        buffer.Remove(0, buffer.Length);
                    }
                }

                // Catch errors on the send command and release the single thread waiting to get in and then get back out of method and communication resources
                catch
                {
                    // The bare catch turns any failure into an error-code string. The finally
                    // still detaches the handler and releases the send lock, so the next command
                    // is not blocked.
                    responseString = Enums.ErrorCode.UnknownErrorWhileSendingCommand.ToString();
                }
                finally
                {
                    // Remove the data event handler so we don't flood event delegate with threads that haven't been cleaned up
                    modem.DataAvailable -= new CommStudio.Connections.Connection.DataAvailableEventHandler(modem_DataAvailable);

                    // Release the single thread waiting to get in and get back out of method and communication resources
                    threadSendData.Set();
                }
            }

            // Otherwise return something to indicate an attempt to send the command was made when there was no logon
            else
            {
                responseString = Enums.ErrorCode.AttemptToSendCommandWhenNotLoggedOn.ToString();
            }

			// Return the results
			return responseString;
		}

		/// <summary>
		/// Must follow a successful Connect, since it writes the password straight after the
		/// prompt. True only when "Password correct" is seen within 60 seconds.
		/// </summary>
		public bool Logon(string password)
		{
			// Create the result value
			bool rc = true;

			// Wrap everything inside a try/catch/finally block so we can throw exceptions here to be caught by calling routine
			try
			{
				// Send the modem the password so we can log on
				modem.Write(password + "\r");

				// Read response
				StringBuilder response = new StringBuilder();

				// Regex objects compiled to help us quickly determine whether modem is busy, is on, etc.
				bool responseComplete = false;
				DateTime startTime = DateTime.Now;
				Regex responseCorrectRegex = new Regex("Password correct");
				Regex responseIncorrectRegex = new Regex("Password incorrect");
				// This reply counts as a failed logon, the same as a wrong password.
				Regex modemLockedOutByMoreThanOneWayAccess = new Regex("Modem access option not installed");

				// Read buffer until we find out if login was successful or we time out after 60 seconds
				TimeSpan elapsedTime = DateTime.Now - startTime;

				// This polls Read(Available) in a loop with no pause, so the thread spins while it
				// waits.
				while (!responseComplete)
				{
					elapsedTime = DateTime.Now - startTime;

					// Have we waited less than 60 seconds to determine wheter login was okay or not?
					if (elapsedTime.TotalSeconds < 60)
					{
						// Read available characters from stream
						response.Append(modem.Read(modem.Available));

						// Did we logon correctly?
						if (responseCorrectRegex.IsMatch(response.ToString()))
						{
							responseComplete = true;
						}

						// Was the password incorrect?
						else if (responseIncorrectRegex.IsMatch(response.ToString()))
						{
							rc = false;
							responseComplete = true;
						}

						// Is modem already locked to more than one way access? 
						else if (modemLockedOutByMoreThanOneWayAccess.IsMatch(response.ToString()))
						{
							rc = false;
							responseComplete = true;
						}
					}

					// We exceeded the amount of time we were willing to wait to determine wheter login was okay or not
					else
					{
						rc = false;
						break;
					}
				}
			}

			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
				rc = false;
			}

			finally
			{
				// Flush the input buffered data from modem just to keep the modem as empty as possible
				FlushModemBuffer();
			}

			// Return the result
			return rc;
		}

		public ArrayList GetAlarms()
		{
			// Create return object
			ArrayList alarms = new ArrayList();

            // Get the response back from the controller
			string alarmActivityResponse = SendCommandAndWaitForResponse("AL", ">");

			// Extract the "alarm int" (commands needed use alarm names (e.g. al2) to get each active alarm)
			ArrayList alarmActivityResponses = Communication.SmartSeries.Parser.ParseALResponseForActiveIOAlarms(alarmActivityResponse);

			// For each of the active alarms available....
			foreach (string s in alarmActivityResponses)	
			{
				// Send a command to get some info from controller
                // For instance AL2
                string individualIOAlarm = SendCommandAndWaitForResponse("AL" + s.ToString(), ">");

                // Parse the response into our helper class so we can extract IO name, timestamp, and alarm activty
                Parser.IOAlarm ioAlarm = Communication.SmartSeries.Parser.ParseALAlarmInfoString(individualIOAlarm);

				// Create a new Alarm object to transmit properties of its namesake
				Alarm newAlarm		= new Alarm();
				newAlarm.IOName		= ioAlarm.IOName;
				newAlarm.Timestamp	= ioAlarm.Timestamp;
				// Activity is inferred by the parser from the per-IO reply. Timestamp comes
				// straight from it.
				newAlarm.Activity	= Parser.InferAlarmActivity(ioAlarm);

                // Add the alarm to the collection to return to caller
				alarms.Add(newAlarm);
			}

            // Get the "reasons" why something has happened from the controller (threshold exceeded, power off, RTC changed...)
			List<Parser.SystemAlarm> systemEvents = Communication.SmartSeries.Parser.ParseALResponseForSystemAlarms(alarmActivityResponse);

			// System events carry no timestamp, so Timestamp stays at the Alarm default. Title
			// goes into IOName.
			foreach (Parser.SystemAlarm e in systemEvents)
			{
				Alarm newAlarm	= new Alarm();
				newAlarm.Activity = e.Description;
				newAlarm.IOName = e.Title;
				alarms.Add(newAlarm);
			}

			// Return the results
			return alarms;
		}

		/// <summary>
		/// Downloads diagnostic info from the controller
		/// </summary>
		/// <returns>Diagnostic info from the controller</returns>
		public string GetDiagnosticInfo()
		{
			// Create a single string and append the data each time it's retrieved
			StringBuilder strBuffer = new StringBuilder();

			// Each entry is sent as "CU"+entry, giving 34 queries after DI, one round trip each.
			string[] largeCUCommandSet = new string[] {
                                                          "A",
                                                          "B",
                                                          "C",
                                                          "D",
                                                          "E",
                                                          "F",
                                                          "G",
                                                          "H",
                                                          "I",
                                                          "J",
                                                          "K",
                                                          "L",
                                                          "M",
                                                          "N",
                                                          "O",
                                                          "P",
                                                          "Q",
                                                          "R",
                                                          "S",
                                                          "T",
                                                          "U",
                                                          "V",
                                                          "W",
                                                          "X",
                                                          "Y",
                                                          "Z",
                                                          "1",
                                                          "2",
                                                          "3",
                                                          "4",
                                                          "5",
                                                          "6",
                                                          "7",
                                                          "8" };
		
			// Make the initial call to get the DI (Diagnostic Info)
			string diagnosticInfoResponse = SendCommandAndWaitForResponse("DI", ">");

			// This takes care of the first response from DI command and adds it into string
			strBuffer.Append("\r\n**********\r\n" + diagnosticInfoResponse);

			// Declare a string we'll use to hold the response from each CU<CommandSetItem> command...
			string cUCommandResponse;

			// For each item in the list, send a CU command
			foreach (string c in largeCUCommandSet)
			{
				// Send the CU command to the controller and wait for the response
				cUCommandResponse = SendCommandAndWaitForResponse("CU" + c, ">");

				// Remove any unknown commands that return 'blanks'
				if (cUCommandResponse != "" && !cUCommandResponse.Contains("Unknown parameter"))
				{
					// If the result was okay, append to the buffer
					strBuffer.Append("\r\n**********\r\n" + cUCommandResponse);
				}
			}

			// Snip out the strange String return values that show up in command response
			strBuffer.Replace("[7m", "");
			// The plain "[7m" and "[0m" replaces run first, so "*[7m" and "*[0m" can no longer
			// match and a bare "*" stays in the text.
			strBuffer.Replace("*[7m", "");
			strBuffer.Replace("*[0m", "");
			strBuffer.Replace("[0m", "");

			// Return the free form data to the caller - that way presentation layer can decide WHERE to insert it (in what table and where) - this data access layer doesn't need to know
			return strBuffer.ToString();
		}

		/// <summary>
		/// Downloads the history data on the controller
		/// </summary>
		/// <returns>Cleaned XML of the historical data</returns>
		public string DownloadHistoricalData()
		{
			// Create a new return object
			StringBuilder buffer = new StringBuilder();

            // Only DataRange is read by GetHistoricalData. ControllerID stays at the Daily
            // default, and a value of 0 or less skips the database processing step.
            Schedule allData = new Daily();

            // Use all data - we think...
            allData.DataRange = Schedules.Schedule.DataHistoryRange.All;

			// Wait for this command to compelte - clean this up so we can cancel it in case of odd
			DataSet ds = GetHistoricalData(allData);

			// Convert it to XML text
			string rawxml = ds.GetXml();
            
			// Declare a new string buffer and remove the scrubble in our historic data xml
			string cleanxml = Parser.CleanXmlHistoricalData(rawxml);

			// Return our return value
            return cleanxml;
		}
		
		
		/// <summary>
		/// Gets history data from the controller
		/// NOTE: The data retrieved here is REAL - meaning that it hasn't undergone any transformation quite yet.  For instance, the units are as hex format
		///       as the controller has sent them
		/// </summary>
		/// <returns>Data schema object with filled in data tables and rows ready to be inserted into SmartSeriesStaging tables</returns>
		public DataSet GetHistoricalData(Schedule schedule)
		{
			// Create a return object
			DataSet ds = new DataSet();

			// Map out any date range to a DA command
			string commandString = string.Empty;

			// Any range other than these two, including All, falls through to "DAA".
			if (schedule.DataRange == Schedule.DataHistoryRange.LastMidnightToNow)
			{
				commandString = "DAT";
			}
			else if (schedule.DataRange == Schedule.DataHistoryRange.LastFullWeekStartingSunday)
			{
				commandString = "DAW";
			}
			else
			{
				commandString = "DAA";
			}

			string daCmdResponse = string.Empty;
			
			// Send the command and wait for response
			daCmdResponse = SendCommandAndWaitForResponse(commandString, ">");

			// Handle the DA response so we can spit out a structured data object (dataset) of return for calling method
			ds = Parser.ParseDACommand(daCmdResponse);

			// Turn it into a data from the expected structured data type from dataset result
			HistoricalDataSchema hds = ds as HistoricalDataSchema;

			// Send Unique Group ID so we can get the serial number - required by other import tables and which will be 
			// handled in a later import step in SmartSeriesStaging, and we need it now so we can begin to work on the dataset
			string uGCmdResponse = SendCommandAndWaitForResponse("UG", ">");
			// If ParseDACommand did not return a HistoricalDataSchema, hds is null and the next
			// line throws outside any try block. Row 0 must also exist.
			string serialNumber = Parser.ParseOutSerialNumber(uGCmdResponse);

			// Set the serial number so when we do the dataset insertion part later we're guaranteed to be inserting record with the same serial number
			hds.controller_history_cnd[0].c_i = serialNumber;

			// Using the data, we can extract which analog alarms are set on analog inputs and populate the dataset with the high and low alarm values on each row
			try
			{
				// Each of the four alarm sections has its own try block, so a failure in one skips
				// only that section. Rows updated before the exception keep their values.
				string analogAlarmsResponse = SendCommandAndWaitForResponse("AL@A", ">");
				List<Parser.IOAlarm> ais = Parser.ParseAnalogAlarms(analogAlarmsResponse);

				// For each in the list, put it into the right table
				foreach (Parser.IOAlarm ai in ais)
				{
					// Every label and nth iteration of each io point after the original label (e.g. chl, chl2...)
					// e.g. ch[1+], ch2[1+]...
					DataRow[] dr = ds.Tables["ch"].Select("chi = '" + ai.IOLocation + "'");

					// Set the values
					foreach (DataRow dr2 in dr)
					{
						// Initialize the row
						HistoricalDataSchema.chRow row = (HistoricalDataSchema.chRow)dr2;

						// Insert the high and low alarm values
						row.chua = ai.AnalogHighAlarm;
						row.chla = ai.AnalogLowAlarm;

						// Do a smaller page request to extract the units for the analog item
						string paCommandResponse = SendCommandAndWaitForResponse("PA" + ai.IOLocation, ">");

						// Parse the PA command response to get the units for the analog input
						Parser.Parameter p = Parser.ParsePACommand(paCommandResponse);

						row.chu = p.AnalogUnits;
					}
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
			}


			// Using the data, we can extract which analog alarms are set on flow meters and populate the dataset with the high and low alarm values on each row
			try
			{
				string flowmeterAlarmsResponse = SendCommandAndWaitForResponse("AL@F", ">");
				List<Parser.IOAlarm> fls = Parser.ParseFlowMeterAlarms(flowmeterAlarmsResponse);

				// For each in the list, put it into the right table
				foreach (Parser.IOAlarm fl in fls)
				{
					// Every label and nth iteration of each io point after the original label (e.g. chl, chl2...)
					// e.g. ch[1+], ch2[1+]...
					DataRow[] dr = ds.Tables["ch"].Select("chi = '" + fl.IOLocation + "'");

					// Set the values
					foreach (DataRow dr2 in dr)
					{
						// Intialize the row
						HistoricalDataSchema.chRow row = (HistoricalDataSchema.chRow)dr2;

						// Insert the high and low alarm values
						row.chua = fl.MeterHighAlarm;
						row.chla = fl.MeterLowAlarm;

						// Retrieve the units for this flow meter
						string flCommandResponse = SendCommandAndWaitForResponse("PA" + fl.IOLocation, ">");
					
						// Pickup the units from the response
						Parser.Parameter p = Parser.ParsePACommand(flCommandResponse);

						row.chu = p.MeterUnits;
					}
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
			}


			// Get the status input alarms and look up the matching rows
			try
			{ 
				string stateInputResponse = SendCommandAndWaitForResponse("AL@S", ">");
				List<Parser.IOAlarm> sis = Parser.ParseStatusInputAlarms(stateInputResponse);

				// For each in the list, put it into the right table
				foreach (Parser.IOAlarm si in sis)
				{
					// Every label and nth iteration of each io point after the original label (e.g. chl, chl2...)
					// e.g. ch[1+], ch2[1+]...
					DataRow[] dr = ds.Tables["ch"].Select("chi = '" + si.IOLocation + "'");

					// Set the values
					foreach (DataRow dr2 in dr)
					{
						// Intialize the row
						HistoricalDataSchema.chRow row = (HistoricalDataSchema.chRow)dr2;
					}
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
			}


			// Using the data, we can extract which analog alarms are set on relays and populate the dataset with the high and low alarm values on each row
			// On a Relay, the high is "MaxPerDay" and the low is "MaxOntime"
			try
			{
				string relayAlarmsResponse = SendCommandAndWaitForResponse("AL@R", ">");
				List<Parser.IOAlarm> rls = Parser.ParseRelayAlarms(relayAlarmsResponse);

				// For each item extracted from the "AL?" command, do something with it....
				foreach (Parser.IOAlarm rl in rls)
				{
					// We need to get the relay contol equation, MaxOntime, and Turn on / Turn Off values
					string rlCommandResponse = SendCommandAndWaitForResponse("SW" + rl.IOLocation, ">");
					
					// Break the relay command response into object properties
					SmartSeries.Parser.SWCommandData swCommandData = SmartSeries.Parser.ParseSWCommand(rlCommandResponse);
                    
					// Every label and nth iteration of each io point after the original label (e.g. chl, chl2...)
					// e.g. ch[1+], ch2[1+]...
					DataRow[] dr = ds.Tables["ch"].Select("chi = '" + rl.IOLocation + "'");

					// Set the properties against the returned rows
					foreach (DataRow dr2 in dr)
					{
						// Intialize the row
						HistoricalDataSchema.chRow row = (HistoricalDataSchema.chRow)dr2;

						// On relays, the upper and lower alarm columns hold MaxPerDay and
						// MaxOntime instead of thresholds.
						row.chua = rl.RelayMaxPerDay;						// This is the SW setting of MaxPerDay, etc
						row.chla = rl.RelayMaxOntime;						// This is the SW setting of MaxOntime, etc
						row.chc  = swCommandData.ControlEquation;			// This is the SW setting of ControlEquation, etc

						// If "PI" and "PT" aren't valid values, then we must use US/UE as the fields were full to it...
						if (swCommandData.PumpVolume != string.Empty && swCommandData.PumpTime != string.Empty)
						{
							row.chus = swCommandData.PumpVolume;
							row.chls = string.Empty;
						}
						// Otherwise use the turn on / turn off values
						else
						{
							row.chus = swCommandData.TurnOn;
							row.chls = swCommandData.TurnOff;
						}
					}
				}
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.ToString());
			}

			// Manipulate the ictID column to "uninflate" the index after all records have been added so they become zero based instead of one based
			DataRowCollection rows = ds.Tables["ch"].Rows;

			// For each row, convert it to a chRow and decrement the channel id if it's numeric
			foreach (DataRow row in rows)
			{
				// Rows that are not chRow make r null and throw here; this loop has no catch.
				HistoricalDataSchema.chRow r = row as HistoricalDataSchema.chRow;
				int chiVal;
				
				// Can it actually be converted to a proper int?
				if (int.TryParse(r.chi, out chiVal))
				{
					// Sure, do it...
					chiVal--;
					r.chi = chiVal.ToString();
				}
			}

			// Process the history data for this controller
			if (schedule.ControllerID > 0)
			{
				// Called only for a positive ControllerID, after the serial number and alarm
				// columns are filled in.
				Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor p = new Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor();
                // Pass in false since this is auto-retrieval module
				p.ProcessMultiflexHistoryFile(schedule.ControllerID, ds, false);
			}

			// Return to calling method
			return ds;
		}

		/// <summary>
		/// Clears the input modem data buffer
		/// </summary>
		protected void FlushModemBuffer()
		{
			// Loops until ReadLine returns an empty string. This relies on ReadLine returning
			// empty when nothing is pending rather than blocking; with a steady inbound stream
			// this loop does not end.
			while (modem.ReadLine().Length > 0)
			{
				// Flush the modem inbound data buffer
				modem.Flush(true);
			}
		}

		/// <summary>
		/// Fires when the data is available inbound from the modem connection
		/// </summary>
		/// <param name="sender">So what did fire this off?</param>
		/// <param name="e">Any arguments?</param>
		private void modem_DataAvailable(object sender, EventArgs e)
		{
			// This runs on the serial event thread and appends to the same buffer the sender reads
			// and clears, with no lock between them.
			try
			{
				// Set date and time for the last incoming data (via modem) event
				onDataInTime = DateTime.Now;

				// Read what bytes are avaialble and append it to the buffer so we can test for 
				// a match against the regex object expecting '>' at the end of an Torlelio 
				// command response
				buffer.Append(modem.Read(modem.Available));

				// Any ">" anywhere in what has been read so far ends the response. The match runs
				// on the whole accumulated buffer, so a ">" inside the data itself would also end
				// the wait early.
				if (regexEndOfResponse.IsMatch(buffer.ToString())) 
				{
					try 
					{
                        // Release waiting thread object #2 that it can now send data becuase the response has been completely received
						threadWaitForData.Set();	
					}
					catch (ThreadAbortException ex)
					{
                        System.Console.WriteLine(ex.StackTrace);
					} 
					catch (Exception ex) 
					{
                        System.Console.WriteLine(ex.StackTrace);
					} 
				}
			}
			catch (Exception ex)
			{
                System.Console.WriteLine(ex.ToString());
			}
		}

		/// <summary>
		/// Fires when the timeout for a response has elapsed
		/// </summary>
		/// <param name="sender">What fired off the timer elapsed event?</param>
		/// <param name="e">Any applicable arguments</param>
		private void responseTimer_Elapsed(object sender, ElapsedEventArgs e)
		{
			try 
			{
				// Get the datetime right now
				DateTime currentTime = DateTime.Now;

				// Has it been more than 5 seconds since we've received any onDataInTime events?
				if (onDataInTime < currentTime.AddSeconds(-5))
				{
                    // Set response timed out to true so that it get's processed accordingly when the threads are unlocked further down the code
                    responseTimedOut = true;

					// Release waiting thread object #2 that it can now send data becuase the response has been completely received
					threadWaitForData.Set();
				}
			}

			// We're required to use a try/catch block if it's called by a timer
			catch (Exception ex)
			{
                System.Console.WriteLine(ex.ToString());
			}
		}
	}
}
