using System;
using System.Collections;
using System.Threading;
using System.Timers;
using System.Net;
using System.Text;

using Torlelio.Seldatix.AutoPolling.Schedules;
using Torlelio.Seldatix.AutoPolling.Communication;
using Torlelio.Seldatix.Email.Accounts;

using System.Windows.Forms;
using System.IO;
using System.Data;

namespace Torlelio.Seldatix.AutoPolling
{	
	using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
	/// <summary>
	/// Runs the scheduled polling of controllers and e-mails the results.
	/// </summary>
	/// 
	public class AutoPoll
	{
		/// <summary>
		/// One shared timer for every instance; Start and Stop attach and detach the handler.
		/// </summary>
		private static System.Timers.Timer timer = new System.Timers.Timer();
		/// <summary>
		/// One database wrapper for each thread; each method opens and closes its own connection.
		/// The timer's pass (its results, run times and a new day's reload) and the window's Refresh
		/// can run at once, and one connection used by two threads at once corrupts memory.
		/// </summary>
		[ThreadStatic]
		private static dbWrapper.DataAccessOleDbStyle threadDatabase;
		private static dbWrapper.DataAccessOleDbStyle database
		{
			get { return threadDatabase ?? (threadDatabase = new dbWrapper.DataAccessOleDbStyle()); }
		}

		private bool stopRunning;
		private ArrayList minutelySchedules = new ArrayList();
		private ArrayList hourlySchedules = new ArrayList();
		private ArrayList dailySchedules = new ArrayList();
		private ArrayList weeklySchedules = new ArrayList();
		private ArrayList monthlySchedules = new ArrayList();
		/// <summary>
		/// Holds only the schedules whose next run falls on today's date; InitializeQueue rebuilds
		/// it and RemoveFromQueue drops entries once their next run moves to a later day.
		/// </summary>
		private ArrayList queue = new ArrayList();
		/// <summary>
		/// Grows by one entry per executed schedule and is never cleared here; ExecuteQueue also
		/// searches it to reuse an earlier Result for the same controller and task flags.
		/// </summary>
		private ArrayList results = new ArrayList();

		private IModem modem;
		private ITelnet telnet;
		/// <summary>
		/// Compared by date only in NewDayRefresh, so the schedule lists reload once on the first
		/// tick after midnight.
		/// </summary>
		private DateTime schedulesRefreshed = DateTime.Now;

		public ArrayList Results
		{
			get{return this.results;}
		}

		public ArrayList Queue
		{
			get{return this.queue;}
		}
		
		public ArrayList MinutelySchedules
		{
			get{return this.minutelySchedules;}
		}
		
		public ArrayList HourlySchedules
		{
			get{return this.hourlySchedules;}
		}
		
		public ArrayList DailySchedules
		{
			get{return this.dailySchedules;}
		}
		
		public ArrayList WeeklySchedules
		{
			get{return this.weeklySchedules;}
		}
		
		public ArrayList MonthlySchedules
		{
			get{return this.monthlySchedules;}
		}

		/// <summary>
		/// The timer stays disabled until Start; polls run every 5000 ms, which is 5 seconds, and
		/// the schedules are loaded now so the queue is filled before the first tick.
		/// </summary>
		public AutoPoll()
		{
			timer.Enabled = false;
			timer.Interval = 5000;

			InitializeAll();
		}

		/// <summary>
		/// The order matters: every schedule list must be loaded before InitializeQueue, because
		/// the queue is built from those lists.
		/// </summary>
		private void InitializeAll()
		{
			GetHourlySchedules();
			GetMinutelySchedules();
			GetDailySchedules();
			GetWeeklySchedules();
			GetMonthlySchedules();
			InitializeQueue();

			this.schedulesRefreshed = DateTime.Now;
		}

		/// <summary>
		/// The timer is stopped for the whole pass so a slow modem or network poll cannot start a
		/// second overlapping ExecuteQueue; it restarts only after the pass ends.
		/// </summary>
		private void timer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			timer.Stop();

			NewDayRefresh();
			ExecuteQueue();

			timer.Start();
		}

		private void NewDayRefresh()
		{
			// if we've reached a new day, refresh our schedule lists
			if(DateTime.Now.Date > this.schedulesRefreshed.Date)
			{				
				InitializeAll();
				
				if (RefreshOccurred != null)
					RefreshOccurred(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Runs every queued schedule that is active, not busy and due. The loop tests queue.Count
		/// each time because RemoveFromQueue can shrink the list during the pass.
		/// </summary>
		private void ExecuteQueue()
		{
			// iterate through the queue array and execute each schedule
			for(int x=0; x<queue.Count; x++)
			{
				// only break if we want to stop running.
				if(stopRunning)
					break;

				// Another thread may run the same schedule at the same time, so the IsBusy flag is
				// checked below and set before any connection is made.
				Schedule schedule = (Schedule) queue[x];

				// now that we're using threading, AutoPoll_Forced and AutoPoll can access the schedule queue.
				// sometimes, while executing the schedule via AutoPoll_Forced, we need to skip it in AutoPoll.
				if (schedule.Active && !schedule.IsBusy && DateTime.Now >= schedule.NextRunTime)
				{
					Result result = null;

					try
					{
						// if results contains a schedule with the ControllerID (duplicate ControllerID
						// indicates that this is a scheduled "Alarms + Data" task on Multiflex)
						// then we need to download the data and attach it to the schedule that already exists in results.
						// a Schedule is considered unique only if ControllerID is unique.
						foreach (Result r in results)
						{
							// A Result is reused only when controller and both task flags match;
							// its old alarms, data and success flags are cleared so this run's
							// mail and outcome hold only new items.
							if (r.Schedule.ControllerID == schedule.ControllerID 
								&& r.Schedule.GetAlarms == schedule.GetAlarms 
								&& r.Schedule.GetDataHistory == schedule.GetDataHistory)
							{
								// clear out the previous results (because this is the AutoPoll schedule that we're processing now
								if (r.Alarms.Count > 0)
									r.Alarms.Clear();
								if (r.HistoricalData != null)
									r.HistoricalData = null;
								r.ConnectSuccess = false;
								r.LogonSuccess = false;
								r.DownloadAlarmsSuccess = false;
								r.DownloadDataSuccess = false;
								r.EmailNotificationSuccess = false;
								r.AllTasksSuccessful = false;

								result = r;
								break;
							}
						}
						
						// if that controller was not found in the "Results" arraylist, create a new one
						if (result == null)
							result = new Result();

						// assign the schedule object to result
						result.Schedule = schedule;
						
						// Set before connecting and cleared in the finally block, so the schedule
						// is never left busy, even when an exception is thrown.
						result.Schedule.IsBusy = true;

						if(ScheduleExecuting != null)
							ScheduleExecuting(result.Schedule, EventArgs.Empty);

						// determine the connection method and decide which executing function to call
						switch(result.Schedule.ConnectionMethod)
						{
							case Schedule.ConnectMethod.Telnet:
								ExecuteViaTelnet(result);
								break;

							case Schedule.ConnectMethod.Modem:
							case Schedule.ConnectMethod.Serial:
								ExecuteViaModem(result);
								break;					
			
							case Schedule.ConnectMethod.PPP:
								ExecuteViaPPP(result);
								break;
				
							default:
								// Any unknown connection method ends up in the catch below and is
								// handled as a failed run.
								throw new Exception("Error! Unknown connection method for the controller named " + result.Schedule.ControllerName);
						}

						// if result has any alarm data, email it to the appropriate people
						if(result != null)
						{
							// Alarm mail takes precedence: when the alarm download worked,
							// historical data is not mailed on the same pass.
							if(result.DownloadAlarmsSuccess)
								EmailAlarmResult(result);
							else if(result.HistoricalData != null)
								EmailHistoricalData(result);	
								
							// Only a fully successful run resets the failure count and stores the
							// last run time; the next run time depends on that stored time.
							if(result.AllTasksSuccessful)
							{
								// mark schedule as complete
								result.Schedule.LastRunTime = DateTime.Now;
								result.Schedule.FailedAttempts = 0;
								UpdateLastRuntime(result.Schedule.AutoPollID, result.Schedule.LastRunTime);

								// calculate next runtime. this requires us to cast our schedule type object
								// to its own type so that we can access its member properties.
								// parsing the schedule type is probably the only time
								// that we'll need the schedule's discrete object type. the rest of
								// the AutoPoll code makes use of the Schedule base class.
								if(result.Schedule.GetType() == typeof(Hourly))
								{
									Hourly hour = (Hourly)result.Schedule;								
									result.Schedule = CalculateNextHourlyRuntime(hour);
								}
								else if(result.Schedule.GetType() == typeof(Daily))
								{
									Daily day = (Daily)result.Schedule;
									result.Schedule = CalculateNextDailyRuntime(day);
								}
								else if(result.Schedule.GetType() == typeof(Weekly))
								{
									Weekly week = (Weekly)result.Schedule;									
									result.Schedule = CalculateNextWeeklyRuntime(week);
								}
								else if(result.Schedule.GetType() == typeof(Monthly))
								{
									Monthly month = (Monthly)result.Schedule;
									result.Schedule = CalculateNextMonthlyRuntime(month);
								}
								else if(result.Schedule.GetType() == typeof(Minutely))
								{
									Minutely minute = (Minutely)result.Schedule;
									result.Schedule = CalculateNextMinutelyRuntime(minute);
								}

								// The Calculate methods return null when they throw (a bad StartDate or
								// interval); such a run is handled as a failed one, so it is retried.
								if(result.Schedule == null)
								{
									result.Schedule = schedule;
									ManageFailedSchedule(schedule);
								}
								else
								{
									// remove the completed schedule from the queue if it's
									// not set to run while autopolling is still active
									DateTime nextDateTime = result.Schedule.NextRunTime;
									// A next run on a later day drops the schedule from today's queue;
									// the day's refresh adds it back when that day comes.
									if(nextDateTime.Date != DateTime.Now.Date)
										RemoveFromQueue(result.Schedule);
								}
							}
							else
							{
								// A failed run is retried about one minute later instead of
								// waiting for the regular interval.
								ManageFailedSchedule(result.Schedule);
							}							
								
							result.DateOfResult = DateTime.Now;						
							if(!results.Contains(result))
								results.Add(result);
							AddResultToDatabase(result);
						}
						else
							ManageFailedSchedule(result.Schedule);
					}
					catch
					{
						// result may still be null here, so the queued schedule itself is used.
						ManageFailedSchedule(schedule);
					}
					finally
					{

						// IsBusy must be cleared even after a failure, or this schedule would
						// never run again in this process.
						schedule.IsBusy = false;
						if (result != null)
						{
							// notify the host app that the schedule has finished executing
							if (ScheduleExecuted != null)
								ScheduleExecuted(result, EventArgs.Empty);

							// free the memory used by the HistoricalData object
							result.HistoricalData = null;
						}
					}
				}
			}
		}

		// Called whenever a schedule fails. The schedule is retried shortly
		// and the failure counter is increased; after enough failures
		// the responsible party is notified.
		private void ManageFailedSchedule(Schedule schedule)
		{
			// One failure every minute means the counter also stands for minutes spent failing.
			int retryTimes = 1; // retry every minute
			// Counts failed attempts, not days: with one-minute retries, 60 failures come after
			// about an hour.
			int days = 60; // number of failed attempts before a notification is sent

			DateTime lastRunTime;
			DateTime d = schedule.FailedRunTime;
			// fall back to now if the failed runtime can't be read
			if(DateTime.TryParse(d.ToString(), out lastRunTime)){}
			else
				lastRunTime = DateTime.Now;

			schedule.NextRunTime = DateTime.Now.AddMinutes(retryTimes);
			schedule.FailedRunTime = DateTime.Now;
			schedule.FailedAttempts ++;

			// if the schedule has failed often enough, notify the user
			if((schedule.FailedAttempts / retryTimes) == days)
			{
				EmailScheduleDisabled(schedule);
				return;
			}

			// if it's been a day since the last failed try, notify user that it seems as if the app isn't running
			if((DateTime.Now - lastRunTime) >= TimeSpan.FromDays(1) && schedule.FailedAttempts > 1)
				EmailScheduleDisabled(schedule);
		}

		/// <summary>
		/// Sends the downloaded history to the notify list, then, when a service certificate exists
		/// for the controller's serial number, a report copy to the certificate's address.
		/// </summary>
		private void EmailHistoricalData(Result result)
		{
			try
			{		
				// If there is "email notify" information then email the alarms to
				// the proper people
				if(result.Schedule.EmailNotifyList.Count > 0 && result.HistoricalData!=null)				
				{							
					SmtpServer email = new SmtpServer();
					string subject = result.Schedule.SystemName + "." + result.Schedule.ControllerName + " Historical Data";
					string message = "Historical Data for the " + result.Schedule.SystemName + "." + result.Schedule.ControllerName + " controller is attached to this email.\r\n\r\nTo import the attached data into Seldatix, follow these instructions:\r\n1. Save the attachment to your desktop. Make sure the file is saved with a .txz extension.\r\n2. After the attachment has been downloaded to your desktop, go to your desktop and double click the file\r\n3. The data import process will begin.\r\n4. Done\r\n\r\n This email was sent via Seldatix's AutoPoll Historical Data utility.";

					if (email.SendEmail(result.Schedule.EmailNotifyList, subject, message, result, ""))
						result.EmailNotificationSuccess = true;
					else
						result.EmailNotificationSuccess = false;
				}

                //
                // Send a copy off to the service team named in the certificate.
                //
                GarlaTro.EsrCertificate esrCertificate = new GarlaTro.EsrCertificate(GetSerialNumber(result));

                if(esrCertificate.SerialNumber.Length > 0)
                {   string certSerialNumber = esrCertificate.SerialNumber;
                    string certAppName = esrCertificate.ApplicationName;
                    string certEmailAddr = esrCertificate.EsrEmailAddress;
                    string certSubject = esrCertificate.EmailSubject;
                    string certAttachmentName = esrCertificate.AttachmentName;
                    DateTime certExpires = esrCertificate.CertificateExpires;
                                       
                    // A certificate is honoured until its last day: zero days left still sends the
                    // copy.
                    if (esrCertificate.DaysUntilCertificateExpires() >= 0)
                    {   
                        if(result.HistoricalData != null)
                        {
                            ArrayList certEmailAddrList = new ArrayList();

                            certEmailAddrList.Add(certEmailAddr);

                            SmtpServer esrEmail = new SmtpServer();
                     
                            // The last argument selects report mode for the attachment; the plain
                            // user mail above passes an empty string.
                            if (esrEmail.SendEmail(certEmailAddrList, certSubject, "", result, "report"))
                                result.EmailNotificationSuccess = true;
                            else
                                result.EmailNotificationSuccess = false;
                        }              
                    }
                    else
                    {
                        // An expired certificate counts as a failed notification even when the
                        // user mail above went out.
                        result.EmailNotificationSuccess = false;		
                    }
                }

                //
                //End Email Service Request
                //
			}
			catch
			{result.EmailNotificationSuccess = false;}
		}



        /// <summary>
        /// Reads ESR\&lt;serial&gt;.esr, relative to the working directory, and returns its Base64
        /// content decoded as UTF-8; it returns an empty string when there is no serial number or
        /// no such file.
        /// </summary>
        private string GetEsrCertificate(Result result)
        {
            
            string serialNumber = string.Empty;
            string decoded = string.Empty;
            string encoded = string.Empty;
            string filePath = string.Empty;

            serialNumber = GetSerialNumber(result);

            if (serialNumber.Length > 0)
            {
                filePath = @"ESR\" + serialNumber + ".esr";

                if (File.Exists(filePath))
                {
                    TextReader reader = new StreamReader(filePath);
                    encoded = reader.ReadToEnd();

                    //set decoded equal to the decoded version of the esr certificate stored on the hard drive
                    try
                    {
                        UTF8Encoding encoder = new UTF8Encoding();
                        Decoder utf8Decoder = encoder.GetDecoder();

                        // Input that is not valid Base64 throws here and is rethrown with a
                        // prefix, so callers see one exception type.
                        Byte[] todecode_byte = Convert.FromBase64String(encoded);
                        int charCount = utf8Decoder.GetCharCount(todecode_byte, 0, todecode_byte.Length);
                        char[] decoded_char = new char[charCount];

                        utf8Decoder.GetChars(todecode_byte, 0, todecode_byte.Length, decoded_char, 0);

                        decoded = new String(decoded_char);
                    }
                    catch(Exception ex)
                    {
                        throw new Exception("Error in base64Decode" + ex.Message);
                    }
                }
            }
            return decoded;
        }

        /// <summary>
        /// Throws when the history has no controller_history_cnd table or no rows, rather than
        /// returning an empty serial number.
        /// </summary>
        private string GetSerialNumber(Result result)
        {
            string serialNumber = string.Empty;
            // The using block disposes result.HistoricalData when it ends, so the DataSet is
            // disposed once this method returns.
            using (DataSet ds = result.HistoricalData)
            {
                try
                {
                    serialNumber = ds.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString();
                }
                catch (Exception ex)
                {
                    throw new Exception("Error parsing Serial Number.\r" + ex.Message);
                }
            }
                        

            return serialNumber;
        }

		/// <summary>
		/// Mails only the alarms that are new in this run; nothing is sent when no alarms are new,
		/// even if the download worked.
		/// </summary>
		private void EmailAlarmResult(Result result)
		{
			try
			{
                // If there is "email notify" information then email the alarms to
                // the proper people
                if (result.Schedule.EmailNotifyList.Count > 0)
                {
					string message = string.Empty;
					if(result.Alarms.Count > 0)
					{
						Alarm alarm;
						for(int x=0; x<result.Alarms.Count; x++)
						{
							alarm = (Alarm)result.Alarms[x];
							// One CSV line per alarm: system, controller, IO name, activity and a
							// 12-hour time such as Mar-05-2024 02:30PM.
							message += result.Schedule.SystemName + "," + result.Schedule.ControllerName + "," + alarm.IOName + "," + alarm.Activity + "," + alarm.Timestamp.ToString("MMM-dd-yyyy hh:mmtt") + "\r\n";
						}

						SmtpServer email = new SmtpServer();
						string subject = result.Schedule.SystemName + "." + result.Schedule.ControllerName + " Alarms";
						string body = message;

						// if there is diagnostic information append it to the bottom of the email
						if(result.Schedule.DiagnosticInfo != "")
							body += "\r\n\r\nDIAGNOSTIC INFORMATION\r\n" + result.Schedule.DiagnosticInfo;

						if (email.SendEmail(result.Schedule.EmailNotifyList, subject, body))
							result.EmailNotificationSuccess = true;
						else
							result.EmailNotificationSuccess = false;
					}
				}
			}
			catch
			{
				result.EmailNotificationSuccess = false;		
			}

		}

		/// <summary>
		/// Sends the failure notice; the task wording comes from the schedule type, and an Hourly
		/// schedule gets an empty wording. Send errors are swallowed so failure handling always
		/// finishes.
		/// </summary>
		private void EmailScheduleDisabled(Schedule schedule)
		{
			try
			{		
				// If there is "email notify" information then email the alarms to
				// the proper people
				if(schedule.EmailNotifyList.Count > 0)				
				{							
					string function = "";
					if (schedule is Daily)
						function = "Daily Data";
					else if(schedule is Minutely)
						function = "Minutely Alarms";
					else if (schedule is Monthly)
						function = "Monthly Data";
					else if(schedule is Weekly)
						function = "Weekly Data";
					else
						function = "";

					SmtpServer email = new SmtpServer();
					string subject = schedule.SystemName + "." + schedule.ControllerName + " AutoPoll Failure";
					string body = "Seldatix AutoPoll has been unable to perform the " + function + " schedule for "
						+ schedule.SystemName + "." + schedule.ControllerName + ". Please check that communications between Seldatix and the controller are working.";

					email.SendEmail(schedule.EmailNotifyList, subject, body);
				}
			}
			catch
			{}
		}

		/// <summary>
		/// Dials a PPP link, runs the same task as a network schedule over it, then removes the
		/// link. The schedule's IP address is replaced with the address used on the link.
		/// </summary>
		public void ExecuteViaPPP(Result result)
		{
			Torlelio.Seldatix.AutoPolling.Communication.Aegis.PPP pppInstance = null;

			// the controller is reached at a fixed address over the PPP link (setting AegisAddress)
			string aegisAddress = System.Configuration.ConfigurationManager.AppSettings["AegisAddress"] ?? "127.0.0.1";
			result.Schedule.IPAddress = aegisAddress;

			pppInstance = new Torlelio.Seldatix.AutoPolling.Communication.Aegis.PPP(result.Schedule.PhoneNumber, 80,
				aegisAddress, "Aegis AutoPoll");

			// make a PPP connection to the controller; the password is used
			// in the task (ExecuteViaTelnet()) that is called after the connection is established
			pppInstance.DialPppConnection();

			// Run Seldatix's task Using Telnet
			ExecuteViaTelnet(result);

			// delete the ppp connection
			pppInstance.DeletePppConnection();
		}

		/// <summary>
		/// Connects, logs on and downloads alarms for Minutely schedules or history for the other
		/// types. Any exception marks the run as failed, and the connection is always closed.
		/// </summary>
		private void ExecuteViaTelnet(Result result)
		{
			// initialize the desired controller type
			if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.Multiflex)
				telnet = new Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Telnet();
			else if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.SmartSeries)
				telnet = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Telnet();
			else if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.Aegis)
			{
				// the Aegis controller is reached over http
				telnet = new Torlelio.Seldatix.Controller.AegisSeries.Communications.Http();
			}
			else
				return;

			try
			{
				// START TELNET CONNECTION
				// Make sure we can connect to the IP address
				if(telnet.Connect(result.Schedule.IPAddress, result.Schedule.TelnetPort) < 1)
				{
					result.ConnectSuccess = true;

					// Try and log on
					if(telnet.LogOn(result.Schedule.Password) < 1)
					{
						result.LogonSuccess = true;
						// Success is assumed once logon works; each later download clears the flag
						// if it fails.
						result.AllTasksSuccessful = true;

						// Try and download the Alarms if needed
						if(result.Schedule.Recurrence == Schedule.RecurrenceType.Minutely)
						{							
							ArrayList alarms = telnet.GetAlarms();
							if(alarms != null)
							{
								result.DownloadAlarmsSuccess = true;
								
								// check to see if Alarms have been previously downloaded
								// unless it's been more than 1 day since the previous download
								foreach(Alarm a in alarms)
								{
									bool alreadyExists = false;
									foreach(Alarm ha in result.Schedule.AlarmHistory)
									{
										if(a.Activity == ha.Activity
										&& a.IOName == ha.IOName
										&& a.Timestamp - ha.Timestamp <= TimeSpan.FromDays(1))
											alreadyExists = true;
									}

									if(!alreadyExists)
									{
										result.AddAlarm(a);
										// AlarmHistory lives on the schedule object, so it is kept
										// between runs until the schedule is reloaded from the
										// database.
										result.Schedule.AlarmHistory.Add(a);
									}
								}

								// Try and download additional diagnostic info
								try
								{
									// Failing to read diagnostics does not fail the run; the
									// fallback text goes into the alarm mail instead.
									result.Schedule.DiagnosticInfo = telnet.GetDiagnosticInfo();
								}
								catch
								{
									result.Schedule.DiagnosticInfo = "Unknown error occurred while getting Diagnostic Information";
								}
							}
							else
							{
								result.DownloadAlarmsSuccess = false;
								result.AllTasksSuccessful = false;
							}
						}

						// Try and download the Historical Data if needed
						if(result.Schedule.Recurrence != Schedule.RecurrenceType.Minutely)
						{
							DataSet hd = telnet.GetHistoricalData(result.Schedule);

							try
							{

								if (hd != null)
								{
									// Since the controller type is replaced into the db during the processing method.
									if (result.Schedule.ControllerType == Schedule.ControllerTypeEnum.Aegis)
									{
										// For this controller type the data is written to the
										// database here, before the DataSet is stored on the
										// result.
										Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor mdp = new Database.MultiflexHistoricalDataProcessor();
										mdp.ProcessMultiflexHistoryFile(result.Schedule.ControllerID, hd,false);

									}

									// Download was successful
									result.DownloadDataSuccess = true;
									// re-assign the dataset to the
									result.HistoricalData = hd;
								}
								else
								{
									// HistoricalData download failed.
									result.DownloadDataSuccess = false;
									result.AllTasksSuccessful = false;
								}
							}
							finally
							{
								// dispose of the historical data dataset
								if(hd != null)
									hd.Dispose();
							}
						}
					}
				}
			}
			catch(Exception)
			{
				// Connection and logon flags keep what was reached before the error, so a stored
				// result shows how far the run got.
				result.DownloadDataSuccess = false;
				result.AllTasksSuccessful = false;
			}
			finally
			{
				// ALWAYS DISCONNECT
				telnet.Disconnect();
			}
		}

		/// <summary>
		/// Modem (and SmartSeries serial cable) version of ExecuteViaTelnet with the same task
		/// rules; only Multiflex and SmartSeries controllers can be reached this way, other types
		/// return with nothing set.
		/// </summary>
		private void ExecuteViaModem(Result result)
		{			
			// Cleared first so a controller type that returns early never keeps the modem from an
			// earlier run.
			modem = null;

			// initialize the desired controller type; a SmartSeries controller may also be cabled
			// to the serial port directly
			if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.Multiflex && result.Schedule.ConnectionMethod == Schedule.ConnectMethod.Modem)
				modem = new Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Modem();
			else if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.SmartSeries && result.Schedule.ConnectionMethod == Schedule.ConnectMethod.Serial)
				modem = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Serial();
			else if(result.Schedule.ControllerType == Schedule.ControllerTypeEnum.SmartSeries)
				modem = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Modem();
			else
				return;

			try
			{
				// START MODEM CONNECTION
				modem.Phone = result.Schedule.PhoneNumber;
				modem.ComPort = result.Schedule.ComPort;

				// Make sure we can connect to the IP address
				if(modem.Connect())
				{
					result.ConnectSuccess = true;

					// Try and log on
					if(modem.Logon(result.Schedule.Password))
					{
						result.LogonSuccess = true;
						result.AllTasksSuccessful = true;

						// Try and download the Alarms if needed
						if(result.Schedule.Recurrence == Schedule.RecurrenceType.Minutely)
						{
							ArrayList alarms = modem.GetAlarms();
							if(alarms != null)
							{
								result.DownloadAlarmsSuccess = true;

								// check to see if Alarms have been previously downloaded
								// unless it's been more than 1 day since the previous download
								foreach(Alarm a in alarms)
								{
									bool alreadyExists = false;
									foreach(Alarm ha in result.Schedule.AlarmHistory)
									{
										if(a.Activity == ha.Activity
											&& a.IOName == ha.IOName
											&& a.Timestamp - ha.Timestamp <= TimeSpan.FromDays(1))
											alreadyExists = true;
									}

									if(!alreadyExists)
									{
										result.AddAlarm(a);
										result.Schedule.AlarmHistory.Add(a);
									}
								}

								// Try and download additional diagnostic info
								try
								{
									result.Schedule.DiagnosticInfo = modem.GetDiagnosticInfo();
								}
								catch
								{
									result.Schedule.DiagnosticInfo = "Unknown error occurred while getting Diagnostic Information";
								}
							}
							else
							{
								result.DownloadAlarmsSuccess = false;
								result.AllTasksSuccessful = false;
							}
						}

						// Try and download the Historical Data if needed
						if(result.Schedule.Recurrence != Schedule.RecurrenceType.Minutely)
						{
							DataSet ds = modem.GetHistoricalData(result.Schedule);

							try
							{
								if (ds != null)
								{
									// Download was successful
									result.DownloadDataSuccess = true;
									// re-assign the dataset to the
									result.HistoricalData = ds;
								}
								else
								{
									// HistoricalData download failed.
									result.DownloadDataSuccess = false;
									result.AllTasksSuccessful = false;
								}
							}
							finally
							{
								// dispose of the historical data dataset
								if(ds != null)
									ds.Dispose();
							}
						}
					}
				}
			}
			catch
			{
				result.DownloadDataSuccess = false;
				result.AllTasksSuccessful = false;
			}
			finally
			{
				// ALWAYS DISCONNECT
				modem.Disconnect();
			}
		}
		/// <summary>
		/// Finds the first step of EveryXMinutes counted from StartDate that is after now. Example:
		/// start 08:00, every 15, now 09:10: 70 minutes, 70/15 = 4, plus 1 = 5 steps, 75 minutes,
		/// so 09:15.
		/// </summary>
		private Minutely CalculateNextMinutelyRuntime(Minutely minutely)
		{			
			try
			{
				DateTime startDate = minutely.StartDate;
				DateTime lastRunTime = minutely.LastRunTime;
				DateTime now = DateTime.Now;
				DateTime start;
				int addOne;
				// An EveryXMinutes of zero gives a division by zero below; the catch then returns
				// null.
				int everyXMinutes = minutely.EveryXMinutes;

				// if our starting date is in the future, use that date as a starting point
				// otherwise we are reliant on today's date because this schedule is currently
				// running and not starting in the future

				if(startDate > now)
				{
					start = startDate;
					// With a future start the first run is the start itself: the difference is 0,
					// so 0 steps are added.
					addOne = 0;
				}
				else
				{
					// get the difference between the last runtime and minutely.EveryXMinutes
					// if the difference is greater than my Now() value, then bump to Now
					// this could happen if for some reason PC is put to sleep, etc
					if(lastRunTime.AddMinutes(everyXMinutes) < now)
					{
						minutely.NextRunTime = now;
						return minutely;
					}

					start = now;
					addOne = 1;
				}				

				TimeSpan difference = start.Subtract(startDate);

				int value = (int) difference.TotalMinutes;
				// value / everyXMinutes is integer division, so the fraction is already gone
				// before Ceiling; addOne supplies the step into the future.
				decimal modifier = Math.Ceiling(Convert.ToDecimal(value / everyXMinutes)) + addOne;
				double addHowMany = Convert.ToDouble(modifier * everyXMinutes);

				DateTime nextRunTimeAfterToday = minutely.StartDate.AddMinutes(addHowMany);

				minutely.NextRunTime = nextRunTimeAfterToday;

				return minutely;
			}	
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Same rule as the minutely calculation with the interval in hours. Example: start 06:00,
		/// every 2 hours, now 09:30: 210 minutes, 210/120 = 1, plus 1 = 2 steps, so 10:00.
		/// </summary>
		private Hourly CalculateNextHourlyRuntime(Hourly hourly)
		{
			try
			{
				DateTime startDate = hourly.StartDate;
				DateTime lastRunTime = hourly.LastRunTime;
				DateTime now = DateTime.Now;
				DateTime start;
				int addOne;
				int everyXMinutes = hourly.EveryXHours * 60;

				// if our starting date is in the future, use that date as a starting point
				// otherwise we are reliant on today's date because this schedule is currently
				// running and not starting in the future
				
				if(startDate > now)
				{
					start = startDate;
					addOne = 0;
				}
				else
				{
					// get the difference between the last runtime and hourly.EveryXHours
					// if the difference is greater than my Now() value, then bump to Now
					// this could happen if for some reason PC is put to sleep, etc
					if(lastRunTime.AddMinutes(everyXMinutes) < now)
					{
						hourly.NextRunTime = now;
						return hourly;
					}

					start = now;
					addOne = 1;
				}
				
				TimeSpan difference = start.Subtract(startDate);

				int value = (int) difference.TotalMinutes;
				decimal modifier = Math.Ceiling(Convert.ToDecimal(value / everyXMinutes)) + addOne;
				double addHowMany = Convert.ToDouble(modifier * everyXMinutes);

				DateTime nextRunTimeAfterToday = hourly.StartDate.AddMinutes(addHowMany);

				hourly.NextRunTime = nextRunTimeAfterToday;

				return hourly;
			}	
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Same rule with the interval in days, 1440 minutes each. Example: start Monday 07:00,
		/// every 2 days, now Wednesday 10:00: 3060 minutes, 3060/2880 = 1, plus 1 = 2 steps, so
		/// Friday 07:00.
		/// </summary>
		private Daily CalculateNextDailyRuntime(Daily daily)
		{			
			try
			{
				DateTime startDate = daily.StartDate;
				DateTime lastRunTime = daily.LastRunTime;
				DateTime now = DateTime.Now;
				DateTime start;
				int addOne;
				int everyXMinutes = daily.EveryXDays * 1440;

				// if our starting date is in the future, use that date as a starting point
				// otherwise we are reliant on today's date because this schedule is currently
				// running and not starting in the future

				if(startDate > now)
				{
					start = startDate;
					addOne = 0;
				}
				else
				{
					// get the difference between the last runtime and daily.EveryXDays
					// if the difference is greater than my Now() value, then bump to Now
					// this could happen if for some reason PC is put to sleep, etc
					if(lastRunTime.AddMinutes(everyXMinutes) < now)
					{
						daily.NextRunTime = now;
						return daily;
					}

					start = now;
					addOne = 1;
				}

				TimeSpan difference = start.Subtract(startDate);

				int value = (int) difference.TotalMinutes;
				decimal modifier = Math.Ceiling(Convert.ToDecimal(value / everyXMinutes)) + addOne;
				double addHowMany = Convert.ToDouble(modifier * everyXMinutes);

				DateTime nextRunTimeAfterToday = daily.StartDate.AddMinutes(addHowMany);

				daily.NextRunTime = nextRunTimeAfterToday;

				return daily;
			}	
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Picks the next enabled weekday in the current week of an every-X-weeks cycle counted
		/// from StartDate's week, with weeks beginning on Sunday; the time of day comes from
		/// StartDate.
		/// </summary>
		private Weekly CalculateNextWeeklyRuntime(Weekly weekly)
		{
			#region CalculateNextWeeklyRuntime

			try
			{
				DateTime startDate = weekly.StartDate;
				DateTime now = DateTime.Now;
				DateTime baseDate = now;

				DateTime lastRunTime = weekly.LastRunTime;

				DayOfWeek dayOfWeek = DayOfWeek.Sunday;

				int everyXWeeks = weekly.EveryXWeeks;
				DateTime firstDayOfWeek = now;
				DateTime weekBasedStartDate = startDate;
				DateTime lastDayOfWeek = startDate;

				// Steps back to Sunday so two dates in the same week give the same week start.
				while(firstDayOfWeek.DayOfWeek != dayOfWeek)
					firstDayOfWeek = firstDayOfWeek.AddDays(-1);

				firstDayOfWeek.AddDays((int) DayOfWeek.Saturday - (int) DayOfWeek.Sunday);

				while(weekBasedStartDate.DayOfWeek != dayOfWeek)
					weekBasedStartDate = weekBasedStartDate.AddDays(-1);

				weekBasedStartDate.AddDays((int) DayOfWeek.Saturday - (int) DayOfWeek.Sunday);

				TimeSpan tspan = firstDayOfWeek - weekBasedStartDate; 

				// get week difference between the first day of this week and the weekly.StartDate
				// we need to know the current week number
				double startingDateFirstDateDiff = Math.Round((double) tspan.TotalDays / 7);
				double modalVal = (startingDateFirstDateDiff % everyXWeeks);

				DateTime currentWeek;

				if(modalVal == 0)
					currentWeek = firstDayOfWeek;
				else if(startingDateFirstDateDiff > 0)
					currentWeek = weekBasedStartDate.AddDays((startingDateFirstDateDiff + weekly.EveryXWeeks - modalVal) * 7);
				else if(startingDateFirstDateDiff < 0)
					currentWeek = weekBasedStartDate;
				else
					currentWeek = firstDayOfWeek;
			
				DateTime futureDate = currentWeek.AddDays(6);

				ArrayList weeklyRuntimes = new ArrayList();
				weekBasedStartDate = currentWeek;

				// for every day in the current week, add it to the ArrayList
				// if it's the startDate
				for(; weekBasedStartDate <= futureDate; weekBasedStartDate = weekBasedStartDate.AddDays(1))
				{
					if((int) weekBasedStartDate.DayOfWeek == (int) DayOfWeek.Sunday
						&& weekly.RunOnSunday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Monday
						&& weekly.RunOnMonday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Tuesday
						&& weekly.RunOnTuesday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Wednesday
						&& weekly.RunOnWednesday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Thursday
						&& weekly.RunOnThursday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Friday
						&& weekly.RunOnFriday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
					if(weekBasedStartDate.DayOfWeek == DayOfWeek.Saturday
						&& weekly.RunOnSaturday)
						weeklyRuntimes.Add(weekBasedStartDate.Date);
				}

				// Dates are added in weekday order already; the sort keeps the order fixed if the
				// loop changes.
				weeklyRuntimes.Sort();

				int count = 0;
				DateTime nextRunTimeThisWeek = currentWeek;

				foreach(DateTime day in weeklyRuntimes)
				{
					// if the Date entry and the lastRunTime of the Schedule is TODAY or later, and the Date entry is after the startDate of Schedule
					if(day.Date >= now.Date && day.Date >= startDate.Date && day.Date > lastRunTime.Date)
					{
						nextRunTimeThisWeek = day;
						break;
					}
					else
					{
						// if it's the first instance in weeklyRuntimes, get the next date after the relevant week in the future
						// that we want to be polling.
						if(count == 0)
							nextRunTimeThisWeek = day.AddDays(everyXWeeks * 7);
					}
					count ++;
				}

				// Seconds are set to zero so the time matches StartDate's hour and minute exactly.
				nextRunTimeThisWeek = new DateTime(nextRunTimeThisWeek.Year, nextRunTimeThisWeek.Month, nextRunTimeThisWeek.Day, startDate.Hour, startDate.Minute, 0, 0);

				weekly.NextRunTime = nextRunTimeThisWeek;

				return weekly;	
			}
			catch
			{
				return null;
			}
			#endregion
		}

		/// <summary>
		/// Picks the next run on DayOfMonthToRun, or on the last day when RunOnLastDay is set, at
		/// StartDate's hour and minute; only days are compared. EveryXMonths is not used.
		/// </summary>
		private Monthly CalculateNextMonthlyRuntime(Monthly monthly)
		{			
			try
			{
				DateTime startDate = monthly.StartDate;
				DateTime now = DateTime.Now;
				DateTime nextTime = startDate;
				DateTime lastRunTime = monthly.LastRunTime;
				int dayOfMonthToRun = monthly.DayOfMonthToRun;
				bool runOnLastDay = monthly.RunOnLastDay;
				
				// Get the number of days in the current month as well as the number of days in the starting month
				int thisMonthDaysInMonth = DateTime.DaysInMonth(now.Year, now.Month);
				// This uses the current year with the start month, so a future start in February
				// of a leap year can get a different day count.
				int startingMonthDaysInMonth = DateTime.DaysInMonth(now.Year, startDate.Month);

				// Already run today or later: the next run is one month on from the last run.
				if(lastRunTime.Date >= now.Date)
				{
					nextTime = lastRunTime.AddMonths(1);
					
					// if we want to run on the last day of the month
					if(runOnLastDay)
						nextTime = new DateTime(nextTime.Year, nextTime.Month, DateTime.DaysInMonth(nextTime.Year, nextTime.Month));
					else
						nextTime = new DateTime(nextTime.Year, nextTime.Month, dayOfMonthToRun);
				}
				else
				{
					// if our starting date is in the future, assume that our first polling date
					// will be in the same month as our startDate

					if(startDate.Date >= now.Date)
					{
						// if we want to run on the last day of the month
						if(runOnLastDay)
							nextTime = new DateTime(startDate.Year, startDate.Month, startingMonthDaysInMonth);
						else
							nextTime = new DateTime(startDate.Year, startDate.Month, dayOfMonthToRun);
					}
					else
					{
						// if we want to run on the last day of the month
						if(runOnLastDay)
							nextTime = new DateTime(now.Year, now.Month, thisMonthDaysInMonth);
						else
							nextTime = new DateTime(now.Year, now.Month, dayOfMonthToRun);
					}
				}

				// verify that our next target date is in the future
				// if not, add months until we get something in the future
				while(nextTime.Date < now.Date)
				{
					if(runOnLastDay)
					{
						nextTime = nextTime.AddMonths(1);
						nextTime = new DateTime(nextTime.Year, nextTime.Month, DateTime.DaysInMonth(nextTime.Year, nextTime.Month));
					}
					else
						nextTime = nextTime.AddMonths(1);
				}

				nextTime = new DateTime(nextTime.Year, nextTime.Month, nextTime.Day, startDate.Hour, startDate.Minute, 0, 0);

				monthly.NextRunTime = nextTime;

				return monthly;			
			}
			catch
			{
				return null;
			}
		}
		
		/// <summary>
		/// The date is put into the SQL between # marks as the local DateTime.ToString text, so the
		/// database must read dates in this machine's format.
		/// </summary>
		private void UpdateLastRuntime(int autoPollID, DateTime lastRunTime)
		{
			database.NewConnection();

			string sql = "UPDATE tblAutoPoll SET dtLastRuntime = #" 
				+ lastRunTime.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
				+ "# WHERE lAutoPollID = " + autoPollID;

			database.ExecuteNonQuery(sql);

			database.CloseConnection();
		}
		/// <summary>
		/// Removes only the first entry with the schedule's AutoPollID; AddScheduleToQueue keeps
		/// IDs unique, so that is the only one.
		/// </summary>
		private void RemoveFromQueue(Schedule schedule)
		{
			try
			{
				Schedule s;
	
				for(int x=0; x<queue.Count; x++)
				{
					s = (Schedule) queue[x];

					// if the schedule matches in AutoPollID, remove it from the queue
					if(s.AutoPollID == schedule.AutoPollID)
					{
						queue.RemoveAt(x);
						return;
					}
				}	
			}
			catch
			{

			}


		}

		/// <summary>
		/// Adds a schedule, or replaces the queued entry with the same AutoPollID, so a schedule is
		/// never queued twice. Only the five known types are accepted; anything else shows a
		/// message box.
		/// </summary>
		public void AddScheduleToQueue(object schedule)
		{
			try
			{
				if (schedule.GetType() == typeof(Hourly))
				{
					Hourly hourly = (Hourly) schedule;

					for (int x=0; x<queue.Count; x++)
					{
						Schedule s = (Schedule) queue[x];
						if (s.AutoPollID == hourly.AutoPollID)
						{
							queue[x] = hourly;
							
							return;
						}
					}
					queue.Add(hourly);				
				}
				else if (schedule.GetType() == typeof(Daily))
				{
					Daily daily = (Daily) schedule;
					for (int x=0; x<queue.Count; x++)
					{
						Schedule s = (Schedule) queue[x];
						if (s.AutoPollID == daily.AutoPollID)
						{
							queue[x] = daily;
							
							return;
						}
					}
					queue.Add(daily);
				}
				else if (schedule.GetType() == typeof(Weekly))
				{
					Weekly weekly = (Weekly) schedule;
					for (int x=0; x<queue.Count; x++)
					{
						Schedule s = (Schedule) queue[x];
						if (s.AutoPollID == weekly.AutoPollID)
						{
							queue[x] = weekly;
							
							return;
						}
					}
					queue.Add(weekly);
				}
				else if (schedule.GetType() == typeof(Monthly))
				{
					Monthly monthly = (Monthly) schedule;
					for (int x=0; x<queue.Count; x++)
					{
						Schedule s = (Schedule) queue[x];
						if (s.AutoPollID == monthly.AutoPollID)
						{
							queue[x] = monthly;
							
							return;
						}
					}
					queue.Add(monthly);
				}
				else if (schedule.GetType() == typeof(Minutely))
				{
					Minutely minutely = (Minutely) schedule;
					for (int x=0; x<queue.Count; x++)
					{
						Schedule s = (Schedule) queue[x];
						if (s.AutoPollID == minutely.AutoPollID)
						{
							queue[x] = minutely;
							
							return;
						}
					}
					queue.Add(minutely);
				}
				else
				{
					// This runs on a timer thread as well, so the dialog can block that pass until
					// it is closed.
					MessageBox.Show("You should not see this!\r\n\r\nCould not determine the Schedule Type:\r\n" + schedule.GetType(), "AddToSchedule() Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Loads active Minutely schedules of active, not deleted controllers and systems. Any
		/// error leaves the list partly filled or empty, and no error is reported.
		/// </summary>
		private void GetMinutelySchedules()
		{	
			try
			{
				this.minutelySchedules.Clear();

				database.NewConnection();

				string sql = " SELECT tblSystem.sSystemName, tblController.lControllerTypeID, tblController.lModemComPort, tblController.sPhoneNumber, tblController.lControllerID, tblController.sControllerName, tblAutoPoll.sPassword, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime, tblAutoPoll.dtLastRuntime, tblAutoPoll.bActive, tblAutoPoll_Minutely.lEveryXMinutes, tblAutoPoll.lAutoPollID, tblAutoPoll.lRecurTypeID, tblController.lDefaultConnectMethodID, tblController.lDefaultPwdID, tblController.sPhoneNumber, tblController.sIPAddress, tblController.sIPPort, tblSystem.lSystemID";		
				sql += " FROM (((tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID) INNER JOIN tblAutoPoll ON tblController.lControllerID = tblAutoPoll.lControllerID) INNER JOIN tblAutoPoll_Minutely ON tblAutoPoll.lAutoPollID = tblAutoPoll_Minutely.lAutoPollID)";
				sql += " WHERE (((tblAutoPoll.bActive)=True) AND ((tblAutoPoll.lRecurTypeID)=" + Convert.ToInt32(Schedule.RecurrenceType.Minutely) + ")";
				sql += " AND ((tblController.bDeleted)=False) AND ((tblSystem.bDeleted)=False) AND ((tblController.bActive)=True) AND ((tblSystem.bActive)=True) AND ((tblSystem.bDeleted)=False))";
				sql += " ORDER BY tblSystem.sSystemName, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime;";
				
				using(DataSet ds = database.QueryWithDataset(sql, "MinutelySchedules"))
				{
					// The rows are already in the DataSet, so the connection closes before the
					// rows are turned into schedules; GetEmailsToNotify opens its own.
					database.CloseConnection();

					foreach(DataRow dr in ds.Tables[0].Rows)
					{
						Minutely minute = new Minutely();
						minute.Active = true;
						minute.AutoPollID = Convert.ToInt32(dr["lAutoPollID"]);
						minute.ControllerID = Convert.ToInt32(dr["lControllerID"]);
						minute.ControllerName = Convert.ToString(dr["sControllerName"]);
						minute.EveryXMinutes = Convert.ToInt32(dr["lEveryXMinutes"]);
						// Controller type IDs 3 and 4 map to Multiflex and 5 and 6 to Aegis; all
						// others count as SmartSeries.
						if(dr["lControllerTypeID"].ToString() == "3" || dr["lControllerTypeID"].ToString() == "4")
							minute.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
                        else if (dr["lControllerTypeID"].ToString() == "5" || dr["lControllerTypeID"].ToString() == "6")
                            minute.ControllerType = Schedule.ControllerTypeEnum.Aegis;
						else
							minute.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;
						// A null last run time turns into an empty string, and MinValue then makes
						// the next-run calculation treat the schedule as overdue.
						if(dr["dtLastRuntime"].ToString().Length > 0)
							minute.LastRunTime = Convert.ToDateTime(dr["dtLastRuntime"]);
						else
							minute.LastRunTime = DateTime.MinValue;
						minute.StartDate = Convert.ToDateTime(dr["dtStartDate"]);
						minute.SystemID = Convert.ToInt32(dr["lSystemID"]);						
						minute.SystemName = Convert.ToString(dr["sSystemName"]);
						minute.ConnectionMethod = (Schedule.ConnectMethod) Convert.ToInt32(dr["lDefaultConnectMethodID"]);
						minute.IPAddress = Convert.ToString(dr["sIPAddress"]);
						// The port column holds text; a value that is not a number throws, and the
						// row ends the whole load through the catch.
						minute.TelnetPort = Convert.ToInt32(dr["sIPPort"]);
						minute.Password = Convert.ToString(dr["sPassword"]);
						minute.PhoneNumber = Convert.ToString(dr["sPhoneNumber"]);						
						minute.ComPort = Convert.ToInt32(dr["lModemComPort"]);
						minute.Recurrence = Schedule.RecurrenceType.Minutely;
						
						// CHECK FOR EMAIL NOTIFICATIONS 
						// if there are email notifications set up for this schedule
						// attach them to the schedule object
						Schedule sched = GetEmailsToNotify(minute);
						// A failed address lookup returns null; the schedule is still added,
						// without a notify list.
						if(sched != null) minute = (Minutely) sched;

						// Replaces an entry with the same AutoPollID but keeps its busy flag and
						// failure count, so a reload does not reset a run in progress.
						AddMinutelySchedule(minute);
					}
				}
			}
			catch{}
		}

		/// <summary>
		/// Loads active Hourly schedules; the recurrence type ID 1 is written into the SQL, where
		/// the minutely load uses the enum.
		/// </summary>
		private void GetHourlySchedules()
		{
			try
			{
				this.hourlySchedules.Clear();

				database.NewConnection();

                string sql = " SELECT tblSystem.sSystemName, tblController.lControllerTypeID, tblController.lModemComPort, tblController.sPhoneNumber, tblController.lControllerID, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime, tblAutoPoll.dtLastRuntime, tblAutoPoll.bActive, tblAutoPoll.bGetDataHistory, tblAutoPoll.bGetActiveAlarms, tlkpAutoPollHistoryRange.sDataHistoryRange, tblAutoPoll_Hourly.lEveryXHours, tblAutoPoll.lAutoPollID, tblAutoPoll.lRecurTypeID, tblController.lModemComPort, tblController.lDefaultConnectMethodID, tblController.lDefaultPwdID, tblController.sPhoneNumber, tblController.sIPAddress, tblController.sIPPort, tblAutoPoll.sPassword, tblAutoPoll.lDataHistoryRangeID, tblAutoPoll.bPollForNewAlarms, tblSystem.lSystemID";
				sql += " FROM (((tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID) INNER JOIN tblAutoPoll ON tblController.lControllerID = tblAutoPoll.lControllerID) INNER JOIN tblAutoPoll_Hourly ON tblAutoPoll.lAutoPollID = tblAutoPoll_Hourly.lAutoPollID) INNER JOIN tlkpAutoPollHistoryRange ON tblAutoPoll.lDataHistoryRangeID = tlkpAutoPollHistoryRange.lDataHistoryRangeID";
				// Unlike the minutely query, this one joins the history-range table, so a schedule
				// without a matching range row is not loaded.
				sql += " WHERE (((tblAutoPoll.bActive)=True) AND ((tblAutoPoll.lRecurTypeID)=1)";
				sql += " AND ((tblController.bDeleted)=False) AND ((tblSystem.bDeleted)=False) AND ((tblController.bActive)=True) AND ((tblSystem.bActive)=True) AND ((tblSystem.bDeleted)=False))";
                sql += " ORDER BY tblSystem.sSystemName, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime;";
				
				using(DataSet ds = database.QueryWithDataset(sql, "HourlySchedules"))
				{
					database.CloseConnection();

					foreach(DataRow dr in ds.Tables[0].Rows)
					{
						Hourly hour = new Hourly();
						hour.Active = true;						
						hour.AutoPollID = Convert.ToInt32(dr["lAutoPollID"]);
						hour.ControllerID = Convert.ToInt32(dr["lControllerID"]);
						hour.ControllerName = Convert.ToString(dr["sControllerName"]);
                        hour.EveryXHours = Convert.ToInt32(dr["lEveryXHours"]);
						hour.GetAlarms = Convert.ToBoolean(dr["bGetActiveAlarms"]);
						hour.GetDataHistory = Convert.ToBoolean(dr["bGetDataHistory"]);

						if(dr["dtLastRuntime"].ToString().Length > 0)
							hour.LastRunTime = Convert.ToDateTime(dr["dtLastRuntime"]);
						else
							hour.LastRunTime = DateTime.MinValue;

						hour.StartDate = Convert.ToDateTime(dr["dtStartDate"]);
						hour.SystemID = Convert.ToInt32(dr["lSystemID"]);						
						hour.SystemName = Convert.ToString(dr["sSystemName"]);
						hour.ConnectionMethod = (Schedule.ConnectMethod) Convert.ToInt32(dr["lDefaultConnectMethodID"]);						
					
                        hour.IPAddress = Convert.ToString(dr["sIPAddress"]);
						hour.TelnetPort = Convert.ToInt32(dr["sIPPort"]);
						hour.Password = Convert.ToString(dr["sPassword"]);

						hour.PhoneNumber = Convert.ToString(dr["sPhoneNumber"]);						
						hour.ComPort = Convert.ToInt32(dr["lModemComPort"]);
						hour.DataRange = (Schedule.DataHistoryRange) Convert.ToInt32(dr["lDataHistoryRangeID"]);
						hour.PollForNewAlarms = Convert.ToBoolean(dr["bPollForNewAlarms"]);
						hour.Recurrence = Schedule.RecurrenceType.Hourly;

						if(dr["lControllerTypeID"].ToString() == "3" || dr["lControllerTypeID"].ToString() == "4")
							hour.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
                        else if (dr["lControllerTypeID"].ToString() == "5" || dr["lControllerTypeID"].ToString() == "6")
                            hour.ControllerType = Schedule.ControllerTypeEnum.Aegis;
						else
							hour.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;

						// CHECK FOR EMAIL NOTIFICATIONS 
						// if there are email notifications set up for this schedule
						// attach them to the schedule object
						Schedule sched = GetEmailsToNotify(hour);
						if(sched != null) hour = (Hourly) sched;

						AddHourlySchedule(hour);
					}
				}
			}
			catch{}
		}

		/// <summary>
		/// Loads active Daily schedules, recurrence type ID 2, with the same mapping as the hourly
		/// load.
		/// </summary>
		private void GetDailySchedules()
		{
			try
			{
				this.dailySchedules.Clear();

				database.NewConnection();

				string sql = " SELECT tblSystem.sSystemName, tblController.lControllerTypeID, tblController.lModemComPort, tblController.sPhoneNumber, tblController.lControllerID, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime, tblAutoPoll.dtLastRuntime, tblAutoPoll.bActive, tblAutoPoll.bGetDataHistory, tblAutoPoll.bGetActiveAlarms, tlkpAutoPollHistoryRange.sDataHistoryRange, tblAutoPoll_Daily.lEveryXDays, tblAutoPoll.lAutoPollID, tblAutoPoll.lRecurTypeID, tblController.lModemComPort, tblController.lDefaultConnectMethodID, tblController.lDefaultPwdID, tblController.sPhoneNumber, tblController.sIPAddress, tblController.sIPPort, tblAutoPoll.sPassword, tblAutoPoll.lDataHistoryRangeID, tblAutoPoll.bPollForNewAlarms, tblSystem.lSystemID";
				
				sql += " FROM (((tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID) INNER JOIN tblAutoPoll ON tblController.lControllerID = tblAutoPoll.lControllerID) INNER JOIN tblAutoPoll_Daily ON tblAutoPoll.lAutoPollID = tblAutoPoll_Daily.lAutoPollID) INNER JOIN tlkpAutoPollHistoryRange ON tblAutoPoll.lDataHistoryRangeID = tlkpAutoPollHistoryRange.lDataHistoryRangeID";
				sql += " WHERE (((tblAutoPoll.bActive)=True) AND ((tblAutoPoll.lRecurTypeID)=2)";
				sql += " AND ((tblController.bDeleted)=False) AND ((tblSystem.bDeleted)=False) AND ((tblController.bActive)=True) AND ((tblSystem.bActive)=True) AND ((tblSystem.bDeleted)=False))";
				sql += " ORDER BY tblSystem.sSystemName, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime;";
				
				using(DataSet ds = database.QueryWithDataset(sql, "DailySchedules"))
				{
					database.CloseConnection();

					foreach(DataRow dr in ds.Tables[0].Rows)
					{
						Daily day = new Daily();
						day.Active = true;						
						day.AutoPollID = Convert.ToInt32(dr["lAutoPollID"]);
						day.ControllerID = Convert.ToInt32(dr["lControllerID"]);
						day.ControllerName = Convert.ToString(dr["sControllerName"]);
						day.EveryXDays = Convert.ToInt32(dr["lEveryXDays"]);
						day.GetAlarms = Convert.ToBoolean(dr["bGetActiveAlarms"]);
						day.GetDataHistory = Convert.ToBoolean(dr["bGetDataHistory"]);
						
						if(dr["dtLastRuntime"].ToString().Length > 0)
							day.LastRunTime = Convert.ToDateTime(dr["dtLastRuntime"]);
						else
							day.LastRunTime = DateTime.MinValue;

						day.StartDate = Convert.ToDateTime(dr["dtStartDate"]);
						day.SystemID = Convert.ToInt32(dr["lSystemID"]);
						day.SystemName = Convert.ToString(dr["sSystemName"]);
						day.ConnectionMethod = (Schedule.ConnectMethod) Convert.ToInt32(dr["lDefaultConnectMethodID"]);
						day.IPAddress = Convert.ToString(dr["sIPAddress"]);
						day.TelnetPort = Convert.ToInt32(dr["sIPPort"]);
						day.Password = Convert.ToString(dr["sPassword"]);
						day.PhoneNumber = Convert.ToString(dr["sPhoneNumber"]);						
						day.ComPort = Convert.ToInt32(dr["lModemComPort"]);
						day.DataRange = (Schedule.DataHistoryRange) Convert.ToInt32(dr["lDataHistoryRangeID"]);
						day.PollForNewAlarms = Convert.ToBoolean(dr["bPollForNewAlarms"]);
						day.Recurrence = Schedule.RecurrenceType.Daily;						
		
						if(dr["lControllerTypeID"].ToString() == "3" || dr["lControllerTypeID"].ToString() == "4")
							day.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
                        else if (dr["lControllerTypeID"].ToString() == "5" || dr["lControllerTypeID"].ToString() == "6")
                            day.ControllerType = Schedule.ControllerTypeEnum.Aegis;
                        else
							day.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;

						// CHECK FOR EMAIL NOTIFICATIONS 
						// if there are email notifications set up for this schedule
						// attach them to the schedule object
						Schedule sched = GetEmailsToNotify(day);
						if(sched != null) day = (Daily) sched;

						AddDailySchedule(day);
					}  
				}
			}
			catch{}
		}

		/// <summary>
		/// Loads active Weekly schedules, recurrence type ID 3, with the weekday flags; this query
		/// has no ORDER BY, so rows come in database order.
		/// </summary>
		private void GetWeeklySchedules()
		{
			try
			{
				this.weeklySchedules.Clear();

				database.NewConnection();

				string sql = "SELECT tblSystem.sSystemName,tblSystem.lSystemID, tblController.lControllerTypeID, tblController.lModemComPort,tblController.sPhoneNumber, tblController.lControllerID,tblController.lDefaultConnectMethodID,tblController.sIPAddress,tblController.sIPPort,tblAutoPoll.sPassword, tblController.sControllerName, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime,tblAutoPoll.dtLastRuntime, tblAutoPoll.bActive, tblAutoPoll.bGetDataHistory, tblAutoPoll.bGetActiveAlarms, tlkpAutoPollHistoryRange.sDataHistoryRange, tblAutoPoll.lAutoPollID, tblAutoPoll_Weekly.lEveryXWeeks, tblAutoPoll_Weekly.bRunOnSun, tblAutoPoll_Weekly.bRunOnMon, tblAutoPoll_Weekly.bRunOnTue, tblAutoPoll_Weekly.bRunOnWed, tblAutoPoll_Weekly.bRunOnThu, tblAutoPoll_Weekly.bRunOnFri, tblAutoPoll_Weekly.bRunOnSat, tblAutoPoll.bPollForNewAlarms, tblAutoPoll.lDataHistoryRangeID";
				sql += " FROM (((tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID) INNER JOIN tblAutoPoll ON tblController.lControllerID = tblAutoPoll.lControllerID) INNER JOIN tlkpAutoPollHistoryRange ON tblAutoPoll.lDataHistoryRangeID = tlkpAutoPollHistoryRange.lDataHistoryRangeID) INNER JOIN tblAutoPoll_Weekly ON tblAutoPoll.lAutoPollID = tblAutoPoll_Weekly.lAutoPollID";
				sql += " WHERE (((tblAutoPoll.bActive)=True) AND ((tblController.bDeleted)=False) AND ((tblSystem.bDeleted)=False) AND ((tblController.bActive)=True) AND ((tblSystem.bActive)=True) AND ((tblSystem.bDeleted)=False)) AND tblAutoPoll.lRecurTypeID=3;";

				using(DataSet ds = database.QueryWithDataset(sql, "WeeklySchedules"))
				{
					database.CloseConnection();

					foreach(DataRow dr in ds.Tables[0].Rows)
					{
						Weekly week = new Weekly();
						week.Active = true;						
						week.AutoPollID = Convert.ToInt32(dr["lAutoPollID"]);
						week.ControllerID = Convert.ToInt32(dr["lControllerID"]);
						week.ControllerName = Convert.ToString(dr["sControllerName"]);
						week.EveryXWeeks = Convert.ToInt32(dr["lEveryXWeeks"]);
						week.RunOnMonday = Convert.ToBoolean(dr["bRunOnMon"]);
						week.RunOnTuesday = Convert.ToBoolean(dr["bRunOnTue"]);
						week.RunOnWednesday = Convert.ToBoolean(dr["bRunOnWed"]);
						week.RunOnThursday = Convert.ToBoolean(dr["bRunOnThu"]);
						week.RunOnFriday = Convert.ToBoolean(dr["bRunOnFri"]);
						week.RunOnSaturday = Convert.ToBoolean(dr["bRunOnSat"]);
						week.RunOnSunday = Convert.ToBoolean(dr["bRunOnSun"]);
						week.GetAlarms = Convert.ToBoolean(dr["bGetActiveAlarms"]);
						week.GetDataHistory = Convert.ToBoolean(dr["bGetDataHistory"]);
						week.PollForNewAlarms = Convert.ToBoolean(dr["bPollForNewAlarms"]);
						week.Recurrence = Schedule.RecurrenceType.Weekly;

						if(dr["dtLastRuntime"].ToString().Length > 0)
							week.LastRunTime = Convert.ToDateTime(dr["dtLastRuntime"]);
						else
							week.LastRunTime = DateTime.MinValue;

						week.StartDate = Convert.ToDateTime(dr["dtStartDate"]);
						week.SystemID = Convert.ToInt32(dr["lSystemID"]);
						week.SystemName = Convert.ToString(dr["sSystemName"]);
						week.ConnectionMethod = (Schedule.ConnectMethod) Convert.ToInt32(dr["lDefaultConnectMethodID"]);
						week.IPAddress = Convert.ToString(dr["sIPAddress"]);
						week.TelnetPort = Convert.ToInt32(dr["sIPPort"]);
						week.Password = Convert.ToString(dr["sPassword"]);
						week.PhoneNumber = Convert.ToString(dr["sPhoneNumber"]);						
						week.ComPort = Convert.ToInt32(dr["lModemComPort"]);
						week.DataRange = (Schedule.DataHistoryRange) Convert.ToInt32(dr["lDataHistoryRangeID"]);
						 
						if(dr["lControllerTypeID"].ToString() == "3" || dr["lControllerTypeID"].ToString() == "4")
							week.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
                        else if (dr["lControllerTypeID"].ToString() == "5" || dr["lControllerTypeID"].ToString() == "6")
                            week.ControllerType = Schedule.ControllerTypeEnum.Aegis;
						else
							week.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;

						// CHECK FOR EMAIL NOTIFICATIONS 
						// if there are email notifications set up for this schedule
						// attach them to the schedule object
						Schedule sched = GetEmailsToNotify(week);
						if(sched != null) week = (Weekly) sched;

						AddWeeklySchedule(week);
					}
				}
			}
			catch{}
		}

		/// <summary>
		/// Loads active Monthly schedules, recurrence type ID 4, with the run day and last-day
		/// flag.
		/// </summary>
		private void GetMonthlySchedules()
		{
			try
			{
				this.monthlySchedules.Clear();

				database.NewConnection();

				string sql = "SELECT tblSystem.sSystemName,tblSystem.lSystemID, tblController.lControllerTypeID, tblController.sIPPort,tblController.lModemComPort,tblController.sPhoneNumber,tblController.sIPAddress,tblAutoPoll.sPassword, tblController.lControllerID, tblController.sControllerName,tblController.lDefaultConnectMethodID, tblAutoPoll.dtStartDate, tblAutoPoll.dtNextRuntime,tblAutoPoll.dtLastRuntime, tblAutoPoll.bActive, tblAutoPoll.bGetDataHistory, tblAutoPoll.bGetActiveAlarms, tblAutoPoll.sPassword, tlkpAutoPollHistoryRange.sDataHistoryRange, tblAutoPoll.lAutoPollID, tblAutoPoll_Monthly.lEveryXMonths, tblAutoPoll_Monthly.lDayOfMonthToRun, tblAutoPoll_Monthly.bLastDayOfMonth, tblAutoPoll.bPollForNewAlarms, tblAutoPoll.lDataHistoryRangeID";
				sql += " FROM (((tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID) INNER JOIN tblAutoPoll ON tblController.lControllerID = tblAutoPoll.lControllerID) INNER JOIN tlkpAutoPollHistoryRange ON tblAutoPoll.lDataHistoryRangeID = tlkpAutoPollHistoryRange.lDataHistoryRangeID) INNER JOIN tblAutoPoll_Monthly ON tblAutoPoll.lAutoPollID = tblAutoPoll_Monthly.lAutoPollID";
				sql += " WHERE (((tblAutoPoll.bActive)=True) AND ((tblController.bDeleted)=False) AND ((tblSystem.bDeleted)=False) AND ((tblController.bActive)=True) AND ((tblSystem.bActive)=True) AND ((tblSystem.bDeleted)=False)) AND tblAutoPoll.lRecurTypeID=4;";

				using(DataSet ds = database.QueryWithDataset(sql, "MonthlySchedules"))
				{
					database.CloseConnection();

					foreach(DataRow dr in ds.Tables[0].Rows)
					{
						Monthly month = new Monthly();
						month.Active = true;						
						month.AutoPollID = Convert.ToInt32(dr["lAutoPollID"]);
						month.ControllerID = Convert.ToInt32(dr["lControllerID"]);
						month.ControllerName = Convert.ToString(dr["sControllerName"]);
						month.EveryXMonths = Convert.ToInt32(dr["lEveryXMonths"]);
						// Values from 1 to 28 fit every month; higher values make the monthly
						// calculation throw for shorter months.
						month.DayOfMonthToRun = Convert.ToInt32(dr["lDayOfMonthToRun"]);
						month.RunOnLastDay = Convert.ToBoolean(dr["bLastDayOfMonth"]);
						month.GetAlarms = Convert.ToBoolean(dr["bGetActiveAlarms"]);
						month.GetDataHistory = Convert.ToBoolean(dr["bGetDataHistory"]);
						month.Recurrence = Schedule.RecurrenceType.Monthly;
						
						if(dr["dtLastRuntime"].ToString().Length > 0)
							month.LastRunTime = Convert.ToDateTime(dr["dtLastRuntime"]);
						else
							month.LastRunTime = DateTime.MinValue;

						month.StartDate = Convert.ToDateTime(dr["dtStartDate"]);
						month.SystemID = Convert.ToInt32(dr["lSystemID"]);
						month.SystemName = Convert.ToString(dr["sSystemName"]);
						month.ConnectionMethod = (Schedule.ConnectMethod) Convert.ToInt32(dr["lDefaultConnectMethodID"]);
						month.IPAddress = Convert.ToString(dr["sIPAddress"]);
						month.TelnetPort = Convert.ToInt32(dr["sIPPort"]);
						month.Password = Convert.ToString(dr["sPassword"]);
						month.PhoneNumber = Convert.ToString(dr["sPhoneNumber"]);						
						month.ComPort = Convert.ToInt32(dr["lModemComPort"]);
						month.DataRange = (Schedule.DataHistoryRange) Convert.ToInt32(dr["lDataHistoryRangeID"]);
						month.PollForNewAlarms = Convert.ToBoolean(dr["bPollForNewAlarms"]);
						
						if(dr["lControllerTypeID"].ToString() == "3" || dr["lControllerTypeID"].ToString() == "4")
							month.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
                        else if (dr["lControllerTypeID"].ToString() == "5" || dr["lControllerTypeID"].ToString() == "6")
                            month.ControllerType = Schedule.ControllerTypeEnum.Aegis;
						else
							month.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;

						// CHECK FOR EMAIL NOTIFICATIONS 
						// if there are email notifications set up for this schedule
						// attach them to the schedule object
						Schedule sched = GetEmailsToNotify(month);
						if(sched != null) month = (Monthly) sched;

						AddMonthlySchedule(month);
					}
				}
			}
			catch{}
		}

		/// <summary>
		/// Gives the schedule every address in tblAutoPollNotify for its AutoPollID, or an empty
		/// list; it returns null only when the query fails.
		/// </summary>
		private Schedule GetEmailsToNotify(Schedule schedule)
		{
			try
			{
				ArrayList notifyList = new ArrayList();
				database.NewConnection();
				string sql = "SELECT * FROM tblAutoPollNotify WHERE lAutoPollID = " + schedule.AutoPollID;
				using(DataSet ds = database.QueryWithDataset(sql,"EmailList"))
				{
					foreach(DataRow dr in ds.Tables[0].Rows)
						notifyList.Add(dr["sEmailAddress"]);
				}
				schedule.EmailNotifyList = notifyList;
				return schedule;
			}
			catch{return null;}
			finally{database.CloseConnection();}
		}

		/// <summary>
		/// The Add methods keep one entry per AutoPollID in each list and carry over runtime state
		/// that the database does not store.
		/// </summary>
		private void AddMinutelySchedule(Minutely minutely)
		{
			try
			{
				Minutely m;

				for(int x=0; x<minutelySchedules.Count; x++)
				{
					m = (Minutely) minutelySchedules[x];
					if(minutely.AutoPollID == m.AutoPollID)
					{
						// carry over the previous schedules properties
						minutely.IsBusy = m.IsBusy;
						minutely.FailedAttempts = m.FailedAttempts;
						minutelySchedules[x] = minutely;
						return;
					}
				}
				
				minutelySchedules.Add(minutely);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}

		private void AddHourlySchedule(Hourly hourly)
		{
			try
			{
				Hourly h;

				for(int x=0; x<hourlySchedules.Count; x++)
				{
					h = (Hourly) hourlySchedules[x];
					if(hourly.AutoPollID == h.AutoPollID)
					{
						// carry over the previous schedules properties
						hourly.IsBusy = h.IsBusy;
						hourly.FailedAttempts = h.FailedAttempts;
						hourlySchedules[x] = hourly;
						return;
					}
				}

				hourlySchedules.Add(hourly);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}

		private void AddDailySchedule(Daily daily)
		{
			try
			{
				Daily d;

				for(int x=0; x<dailySchedules.Count; x++)
				{
					d = (Daily) dailySchedules[x];
					if(daily.AutoPollID == d.AutoPollID)
					{
						// carry over the previous schedules properties
						daily.IsBusy = d.IsBusy;
						daily.FailedAttempts = d.FailedAttempts;
						dailySchedules[x] = daily;
						return;
					}
				}
				dailySchedules.Add(daily);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}

		private void AddWeeklySchedule(Weekly weekly)
		{
			try
			{
				Weekly w;

				for(int x=0; x<weeklySchedules.Count; x++)
				{
					w = (Weekly) weeklySchedules[x];
					if(weekly.AutoPollID == w.AutoPollID)
					{
						// carry over the previous schedules properties
						weekly.IsBusy = w.IsBusy;
						weekly.FailedAttempts = w.FailedAttempts;
						weeklySchedules[x] = weekly;
						return;
					}
				}
				weeklySchedules.Add(weekly);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}

		private void AddMonthlySchedule(Monthly monthly)
		{
			try
			{
				Monthly m;

				for(int x=0; x<monthlySchedules.Count; x++)
				{
					m = (Monthly) monthlySchedules[x];
					if(monthly.AutoPollID == m.AutoPollID)
					{
						// carry over the previous schedules properties
						monthly.IsBusy = m.IsBusy;
						monthly.FailedAttempts = m.FailedAttempts;
						monthlySchedules[x] = monthly;
						return;
					}
				}
				monthlySchedules.Add(monthly);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}
		
		/// <summary>
		/// Writes one result row; quotes in the notes are doubled so the text stays inside its SQL
		/// literal, and the success flags go in as True or False text.
		/// </summary>
		private void AddResultToDatabase(Result result)
		{
			try
			{
				Schedule schedule = result.Schedule;

				database.NewConnection();
				string sql = "INSERT INTO tblAutoPollResult";
				sql += " (lAutoPollID, dtAdded, lControllerID, sNotes, bConnectSuccess, bLogonSuccess, bDownloadDataSuccess, bDownloadAlarmsSuccess)";
				sql += " VALUES(";
				sql +=  schedule.AutoPollID + ",#" + result.DateOfResult.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#," + schedule.ControllerID + 
					",'" + (result.Notes ?? "").Replace("'", "''") + "'," + result.ConnectSuccess + "," + result.LogonSuccess + "," + result.DownloadDataSuccess + "," + result.DownloadAlarmsSuccess + ");";
				
				database.ExecuteNonQuery(sql);
			}
			catch{}
			finally
			{
				database.CloseConnection();
			}
		}

		/// <summary>
		/// Rebuilds the queue from the loaded lists, computing each next run and queuing only
		/// schedules due today; the return values are not needed because each Calculate method sets
		/// NextRunTime on the object it is given.
		/// </summary>
		private void InitializeQueue()
		{
			try
			{
                queue.Clear();

				foreach(Minutely minute in minutelySchedules)
				{	
					CalculateNextMinutelyRuntime(minute);
					DateTime nextDateTime = minute.NextRunTime;

					// add to the queue if it's an AutoPoll scheduled event for today
					if(nextDateTime.Date == DateTime.Now.Date)
						AddScheduleToQueue(minute);
				}

				foreach(Hourly hour in hourlySchedules)
				{
					CalculateNextHourlyRuntime(hour);
					DateTime nextDateTime = hour.NextRunTime;
                    
					// add to the queue if it's an AutoPoll scheduled event for today
					if(nextDateTime.Date == DateTime.Now.Date)
						AddScheduleToQueue(hour);
				}

				foreach(Daily day in dailySchedules)
				{
					CalculateNextDailyRuntime(day);
					DateTime nextDateTime = day.NextRunTime;
					
					// add to the queue if it's an AutoPoll scheduled event for today
					if(nextDateTime.Date == DateTime.Now.Date)
						AddScheduleToQueue(day);
				}

				foreach(Weekly week in weeklySchedules)
				{	
					CalculateNextWeeklyRuntime(week);
					DateTime nextDateTime = week.NextRunTime;
				
					// add to the queue if it's an AutoPoll scheduled event for today
					if(nextDateTime.Date == DateTime.Now.Date)
						AddScheduleToQueue(week);
				}

				foreach(Monthly month in monthlySchedules)
				{	
					CalculateNextMonthlyRuntime(month);
					DateTime nextDateTime = month.NextRunTime;					

					// add to the queue if it's an AutoPoll scheduled event for today
					if(nextDateTime.Date == DateTime.Now.Date)
						AddScheduleToQueue(month);
				}
			}
			catch{}
		}

		/// <summary>
		/// Detaches the handler before stopping so a tick that is already waiting cannot run again;
		/// the queue is rebuilt so a later Start begins from fresh run times.
		/// </summary>
		public void Stop()
		{
			timer.Elapsed -= new System.Timers.ElapsedEventHandler(timer_Elapsed);
			timer.Stop();
			// A pass already running checks this flag before each schedule and stops after the
			// current one.
			stopRunning = true;

			InitializeQueue();

			if (Stopped != null)
				Stopped(this, EventArgs.Empty);
		}
		
		/// <summary>
		/// Detaches the handler before attaching it, so calling Start again while started still
		/// runs the queue once per tick.
		/// </summary>
		public void Start()
		{
			timer.Elapsed -= new System.Timers.ElapsedEventHandler(timer_Elapsed);
			timer.Elapsed += new System.Timers.ElapsedEventHandler(timer_Elapsed);
			timer.Start();			
			stopRunning = false;

			if (Started != null)
				Started(this, EventArgs.Empty);
		}

		public void Refresh()
		{
			this.InitializeAll();
		}

		public event StoppedEventHandler Stopped;
		public delegate void StoppedEventHandler(object sender, EventArgs e);

		public event StartedEventHandler Started;
		public delegate void StartedEventHandler(object sender, EventArgs e);

		public event ScheduleExecutingEventHandler ScheduleExecuting;		
		public delegate void ScheduleExecutingEventHandler(Schedule schedule, EventArgs e);
		
		public event ScheduleExecutedEventHandler ScheduleExecuted;
		public delegate void ScheduleExecutedEventHandler(Result result, EventArgs e);

		public event RefreshOccurredHandler RefreshOccurred;
		public delegate void RefreshOccurredHandler(object sender, EventArgs e);

	}
}
