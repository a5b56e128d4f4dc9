/*
 * Drives the AutoPoll engine end to end against a fresh test database. Helpers seed a system, a
 * controller and one schedule in tblAutoPoll with its recurrence row; PollOnce then builds
 * AutoPoll, starts it and waits for the first ScheduleExecuted event. The controller side is a
 * SmartSeries or Multiflex simulator, reached over loopback telnet or over COM1, which the
 * SELDATIX_COM1 environment variable points at the simulator's line. Mail goes to an in-process
 * SmtpSink. The asserts then read the stored rows, the commands the simulator received, and the
 * raw mail text, whose .txz attachment is decoded and unzipped.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using dbWrapper;
using Seldatix.TestSupport;
using Torlelio.Seldatix.AutoPolling;
using Torlelio.Seldatix.AutoPolling.Schedules;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// AutoPoll: schedules from the tblAutoPoll* tables, polls of the controller simulators over
	/// loopback, the history import, the stored results and the e-mail through Debian's SMTP sink.
	/// </summary>
	public class AutoPollTests
	{
		#region Helpers
		/// <summary>
		/// Wraps the time in #...# for an Access date literal; AddSchedule uses it for both the
		/// start date and a given last run time.
		/// </summary>
		private static string Jet(DateTime time)
		{
			return "#" + time.ToString("yyyy-MM-dd HH:mm:ss") + "#";
		}

		/// <summary>
		/// The null check makes a failed query stop with an assertion here rather than a null
		/// reference later.
		/// </summary>
		private static DataTable Query(string sql)
		{
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			db.NewConnection();
			DataSet ds = db.QueryWithDataset(sql, "t");
			db.CloseConnection();
			Assert.NotNull(ds);
			return ds.Tables[0];
		}

		private static void Execute(string sql)
		{
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			db.NewConnection();
			Assert.True(db.ExecuteNonQuery(sql), sql);
			db.CloseConnection();
		}

		/// <summary>
		/// Reads the highest ID, which in a freshly created database is that of the row just
		/// inserted. An empty table yields DBNull, which Convert.ToInt32 refuses.
		/// </summary>
		private static int LastID(string table, string column)
		{
			return Convert.ToInt32(Query("SELECT MAX(" + column + ") AS id FROM " + table).Rows[0]["id"]);
		}

		/// <summary>
		/// A fresh database with one system and one controller (type 4 Multiflex M10, 2 Flex of the
		/// SmartSeries), reached at 127.0.0.1:port or on COM port 1; returns the controller's ID.
		/// </summary>
		private static int AddController(int controllerTypeID, int connectMethodID, int port)
		{
			// The system and object are inserted before the controller so that LastID returns
			// their IDs. The row holds an IP address and port, COM port 1 and a phone number
			// together, so it serves any connect method the test chooses.
			TestDatabase.Create();
			Execute("INSERT INTO tblSystem (sSystemName, bActive, bDeleted) VALUES ('Plant', True, False)");
			Execute("INSERT INTO tblObject (lObjectTypeID) VALUES (2)");
			Execute("INSERT INTO tblController (lObjectID, lSystemID, lControllerTypeID, sControllerName, bActive, bDeleted, lDefaultConnectMethodID, sIPAddress, sIPPort, lModemComPort, sPhoneNumber)"
				+ " VALUES (" + LastID("tblObject", "lObjectID") + ", " + LastID("tblSystem", "lSystemID") + ", " + controllerTypeID + ", 'Tower', True, False, " + connectMethodID + ", '127.0.0.1', '" + port + "', 1, '5551234')");
			return LastID("tblController", "lControllerID");
		}

		/// <summary>
		/// An active schedule of the controller (recurrence 1 hourly .. 6 minutely) and its row in
		/// the recurrence table; history range 3 (midnight to now) unless another is given.
		/// Returns the AutoPollID.
		/// </summary>
		private static int AddSchedule(int controllerID, int recurTypeID, DateTime start, string lastRun, string recurrenceInsert, int historyRange = 3)
		{
			// The history and alarm flags are set by recurrence type: only minutely (6) schedules
			// fetch active alarms, and all others fetch data history. The C# bools concatenate as
			// True and False. lastRun is raw SQL, either "NULL" or a Jet literal.
			Execute("INSERT INTO tblAutoPoll (lControllerID, dtStartDate, dtLastRuntime, bActive, lRecurTypeID, bGetDataHistory, bGetActiveAlarms, lDataHistoryRangeID, bPollForNewAlarms, sPassword)"
				+ " VALUES (" + controllerID + ", " + Jet(start) + ", " + lastRun + ", True, " + recurTypeID + ", " + (recurTypeID != 6) + ", " + (recurTypeID == 6) + ", " + historyRange + ", False, '1234')");
			int autoPollID = LastID("tblAutoPoll", "lAutoPollID");
			// {0} in recurrenceInsert becomes the new ID; in a fresh database "VALUES ({0}, 2)"
			// becomes "VALUES (1, 2)".
			Execute(string.Format(recurrenceInsert, autoPollID));
			return autoPollID;
		}

		/// <summary>
		/// Builds AutoPoll, lets the test prepare it, starts it as the Manager does and waits
		/// (pumping the message loop) until it has run one schedule; returns that run's Result.
		/// No window may open meanwhile.
		/// </summary>
		private static Result PollOnce(Action<AutoPoll> prepare = null)
		{
			// Only the first result is kept, so later runs cannot overwrite it. The 60-second
			// wait's return value is not checked; if it times out, done stays null and the NotNull
			// assert below fails.
			Result done = null;
			List<string> seen = Modal.Run(delegate
			{
				AutoPoll autoPoll = new AutoPoll();
				if (prepare != null)
					prepare(autoPoll);
				autoPoll.ScheduleExecuted += delegate(Result result, EventArgs e) { if (done == null) done = result; };
				autoPoll.Start();
				try
				{
					Wait.Until(() => done != null, 60000);
				}
				finally
				{
					// Stop runs in finally, so the engine's timer is halted even when the wait
					// throws.
					autoPoll.Stop();
				}
			});
			Assert.Empty(seen);
			Assert.NotNull(done);
			return done;
		}

		private static int TestDataCount(int controllerID)
		{
			// Counts readings through tblTest, because tblTestData rows do not name their
			// controller.
			return Convert.ToInt32(Query("SELECT COUNT(*) AS n FROM tblTestData INNER JOIN tblTest ON tblTestData.lTestID = tblTest.lTestID WHERE tblTest.lControllerID = " + controllerID).Rows[0]["n"]);
		}

		/// <summary>Sets the program's outgoing mail account to the sink.</summary>
		private static void ConfigureMail(SmtpSink sink)
		{
			// Empty user name and password; the server is the sink on loopback at its own port.
			Execute("INSERT INTO tblEMailConfig (sSMTPServerAddress, sEMailAddress, sUserName, sPassword, bEnabled, sName, lSmtpServerPort) VALUES ('127.0.0.1', 'autopoll@example.test', '', '', True, 'AutoPoll', " + sink.Port + ")");
		}
		#endregion

		/// <summary>
		/// The first start + k * interval that lies after the given time.
		/// </summary>
		private static DateTime NextStep(DateTime start, TimeSpan interval, DateTime after)
		{
			// Steps forward from start until past after, so a step equal to after is skipped. With
			// start 00:07, a 15-minute interval and after 00:30, it goes 00:07, 00:22, 00:37 and
			// returns 00:37. If start already lies after the given time, start is returned; the
			// interval must be positive for the loop to end.
			DateTime next = start;
			while (next <= after)
				next += interval;
			return next;
		}

		[Fact]
		public void NextRunTimeFollowsEachRecurrence()
		{
			// The port is never used, because this test only constructs AutoPoll and never starts
			// it.
			int controllerID = AddController(4, 2, 23);
			DateTime now = DateTime.Now;
			// Every schedule except the monthly one is marked as run a minute ago, so none of them
			// counts as overdue.
			string justRun = Jet(now.AddMinutes(-1));
			DateTime minutelyStart = now.Date.AddDays(-1).AddMinutes(7);
			int minutely = AddSchedule(controllerID, 6, minutelyStart, justRun, "INSERT INTO tblAutoPoll_Minutely (lAutoPollID, lEveryXMinutes) VALUES ({0}, 15)");
			DateTime hourlyStart = now.Date.AddDays(-1).AddHours(1);
			int hourly = AddSchedule(controllerID, 1, hourlyStart, justRun, "INSERT INTO tblAutoPoll_Hourly (lAutoPollID, lEveryXHours) VALUES ({0}, 2)");
			DateTime dailyStart = now.Date.AddDays(-5).AddHours(7);
			int daily = AddSchedule(controllerID, 2, dailyStart, justRun, "INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES ({0}, 2)");
			// every week, on tomorrow's weekday only
			string[] days = {"bRunOnSun", "bRunOnMon", "bRunOnTue", "bRunOnWed", "bRunOnThu", "bRunOnFri", "bRunOnSat"};
			// DayOfWeek numbers Sunday as 0, which matches the order of the days array.
			int weekly = AddSchedule(controllerID, 3, now.Date.AddDays(-14).AddHours(6).AddMinutes(30), justRun, "INSERT INTO tblAutoPoll_Weekly (lAutoPollID, lEveryXWeeks, " + days[(int) now.AddDays(1).DayOfWeek] + ") VALUES ({0}, 1, True)");
			// run today already: the next is the 10th of next month
			int monthly = AddSchedule(controllerID, 4, new DateTime(now.Year, now.Month, 10, 5, 0, 0).AddMonths(-2), Jet(now.Date), "INSERT INTO tblAutoPoll_Monthly (lAutoPollID, lEveryXMonths, lDayOfMonthToRun, bLastDayOfMonth) VALUES ({0}, 1, 10, False)");

			AutoPoll autoPoll = null;
			// Only the constructor runs; it loads the schedules and works out their next runs
			// without polling.
			List<string> seen = Modal.Run(delegate { autoPoll = new AutoPoll(); });
			Assert.Empty(seen);
			// after is read once the constructor has returned. A 15-minute step can fall between
			// now and after, so the minutely check accepts either result.
			DateTime after = DateTime.Now;

			Schedule m = (Schedule) Assert.Single(autoPoll.MinutelySchedules);
			Assert.Equal(minutely, m.AutoPollID);
			Assert.Contains(m.NextRunTime, new DateTime[] {NextStep(minutelyStart, TimeSpan.FromMinutes(15), now), NextStep(minutelyStart, TimeSpan.FromMinutes(15), after)});
			Schedule h = (Schedule) Assert.Single(autoPoll.HourlySchedules);
			Assert.Equal(hourly, h.AutoPollID);
			Assert.Equal(NextStep(hourlyStart, TimeSpan.FromHours(2), after), h.NextRunTime);
			Schedule d = (Schedule) Assert.Single(autoPoll.DailySchedules);
			Assert.Equal(daily, d.AutoPollID);
			Assert.Equal(NextStep(dailyStart, TimeSpan.FromDays(2), after), d.NextRunTime);
			Schedule w = (Schedule) Assert.Single(autoPoll.WeeklySchedules);
			Assert.Equal(weekly, w.AutoPollID);
			// Weekly on tomorrow's weekday only, so the next run is tomorrow at the start's 06:30.
			Assert.Equal(now.Date.AddDays(1).AddHours(6).AddMinutes(30), w.NextRunTime);
			Schedule mo = (Schedule) Assert.Single(autoPoll.MonthlySchedules);
			Assert.Equal(monthly, mo.AutoPollID);
			// The monthly schedule already ran today, so the next run is the 10th of next month at
			// 05:00.
			DateTime nextMonth = now.Date.AddMonths(1);
			Assert.Equal(new DateTime(nextMonth.Year, nextMonth.Month, 10, 5, 0, 0), mo.NextRunTime);
		}

		/// <summary>
		/// The decoded attachment of a mail whose file name ends as given.
		/// </summary>
		private static byte[] Attachment(string mail, string fileNameEnd)
		{
			// Line endings are made uniform before splitting. The first line naming a filename
			// that ends as given marks the part. The blank line that ends its headers is skipped,
			// and the Base64 lines are joined until the next line starting with "--". When nothing
			// matches, the string stays empty and an empty array comes back.
			string[] lines = mail.Replace("\r\n", "\n").Split('\n');
			int x = 0;
			while (x < lines.Length && !(lines[x].IndexOf("filename", StringComparison.OrdinalIgnoreCase) >= 0 && lines[x].TrimEnd('"').EndsWith(fileNameEnd)))
				x++;
			while (x < lines.Length && lines[x].Length > 0)
				x++;
			string base64 = "";
			for (x++; x < lines.Length && !lines[x].StartsWith("--"); x++)
				base64 += lines[x].Trim();
			return Convert.FromBase64String(base64);
		}

		/// <summary>
		/// The .txd text inside a .txz (zip) attachment.
		/// </summary>
		private static string Unzip(byte[] txz)
		{
			// Only the first entry is read; the null check fails when the archive has none.
			using (ICSharpCode.SharpZipLib.Zip.ZipInputStream zip = new ICSharpCode.SharpZipLib.Zip.ZipInputStream(new MemoryStream(txz)))
			{
				Assert.NotNull(zip.GetNextEntry());
				return new StreamReader(zip).ReadToEnd();
			}
		}

		[Fact]
		public void SchedulesReloadOnTwoThreadsAtOnceWithoutErrors()
		{
			// The timer's pass reloads the schedules on a new day (as it writes its results) while the Manager's Refresh reloads them.
			AddSchedule(AddController(4, 2, 23), 2, DateTime.Now.Date, "NULL", "INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES ({0}, 1)");
			AutoPoll autoPoll = new AutoPoll();
			bool stop = false;
			// This thread and the message-loop thread below call Refresh at the same time for
			// three seconds. The shared stop flag then ends the loop.
			System.Threading.Thread pass = new System.Threading.Thread(delegate() { while (!stop) autoPoll.Refresh(); });
			bool ended = false;
			List<string> seen = Modal.Run(delegate
			{
				pass.Start();
				DateTime end = DateTime.Now.AddSeconds(3);
				while (DateTime.Now < end)
				{
					autoPoll.Refresh();
					Application.DoEvents();
				}
				stop = true;
				// ended is true only if the background thread exits within ten seconds; the empty
				// list shows no error box appeared during the overlap.
				ended = Wait.Until(() => !pass.IsAlive, 10000);
			});
			Assert.Empty(seen);
			Assert.True(ended);
		}

		[Fact]
		public void DailySchedulePollsTheSmartSeriesSimulatorOverTelnetImportsAndMailsItsHistory()
		{
			SmartSeriesSimulator.Simulator simulator = new SmartSeriesSimulator.Simulator();
			int port = simulator.StartTelnet(0);
			string esrFolder = Path.Combine(Environment.CurrentDirectory, "ESR");
			// The ESR folder sits under the current folder and is deleted in finally. The
			// certificate file is named after the controller's serial, and its expiry is set a
			// year ahead.
			Directory.CreateDirectory(esrFolder);
			// a service certificate for the controller's serial: a copy of the history goes to its address
			File.WriteAllText(Path.Combine(esrFolder, "S00012345.esr"), Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(
				"<esr><esr_certificate><serial>S00012345</serial><app>Seldatix</app><email>service@example.test</email><subject>ESR report S00012345</subject><attachment>report</attachment><expire>" + DateTime.Now.AddYears(1).ToString("yyyy-MM-dd") + "</expire></esr_certificate></esr>")));
			SmtpSink sink = new SmtpSink();
			try
			{
				// Controller type 2 reached by connect method 2, at the simulator's telnet port.
				int controllerID = AddController(2, 2, port);
				// never run before: due at once
				int autoPollID = AddSchedule(controllerID, 2, DateTime.Now.Date.AddDays(-3), "NULL", "INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES ({0}, 1)");
				Execute("INSERT INTO tblAutoPollNotify (sEmailAddress, lControllerID, lAutoPollID) VALUES ('operator@example.test', " + controllerID + ", " + autoPollID + ")");
				ConfigureMail(sink);
				// Counted before the poll, so that an equal count afterwards shows the run left no
				// files of its own.
				int attachmentFiles = Directory.GetFiles(Path.GetTempPath(), "Plant.Tower Data *").Length;

				Result result = PollOnce();

				Assert.True(result.ConnectSuccess && result.LogonSuccess && result.DownloadDataSuccess && result.AllTasksSuccessful);
				// The simulator logged the DAT command, which shows the history was requested over
				// the link.
				Assert.Contains("DAT", simulator.Commands);
				Assert.True(TestDataCount(controllerID) > 0);
				DataTable tests = Query("SELECT sTestName, sChannel, sUOM FROM tblTest WHERE lControllerID = " + controllerID + " AND sChannel = 'O'");
				Assert.Equal("gal", tests.Rows[0]["sUOM"]);
				// The serial number was stored from the poll.
				Assert.Equal("S00012345", Query("SELECT sSerialNumber FROM tblController WHERE lControllerID = " + controllerID).Rows[0]["sSerialNumber"]);

				DataTable stored = Query("SELECT * FROM tblAutoPollResult WHERE lAutoPollID = " + autoPollID);
				Assert.Single(stored.Rows);
				Assert.Equal(true, stored.Rows[0]["bConnectSuccess"]);
				Assert.Equal(true, stored.Rows[0]["bDownloadDataSuccess"]);
				Assert.NotEqual(DBNull.Value, Query("SELECT dtLastRuntime FROM tblAutoPoll WHERE lAutoPollID = " + autoPollID).Rows[0]["dtLastRuntime"]);

				// the history mail and the service copy, each with the history as a .txz
				Assert.True(result.EmailNotificationSuccess);
				// the attachment's .txd and .txz are removed from the temp folder once sent
				Assert.Equal(attachmentFiles, Directory.GetFiles(Path.GetTempPath(), "Plant.Tower Data *").Length);
				// Two mails: the operator's history mail and the service copy sent to the
				// certificate's address.
				List<string> messages = sink.Messages();
				Assert.Equal(2, messages.Count);
				string history = messages.Single(m => m.Contains("Subject: Plant.Tower Historical Data"));
				Assert.Contains("To: operator@example.test", history);
				Assert.Contains("To import the attached data into Seldatix", history);
				string txd = Unzip(Attachment(history, ".txz"));
				// The unzipped .txd is parsed back with the program's own parser. Its controller
				// table names the serial, and its ch table holds three rows.
				DataSet imported = Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Parser.ConvertHistoricalDataToDataSet(txd);
				Assert.Equal("S00012345", imported.Tables["controller_history_cnd"].Rows[0]["c_i"]);
				Assert.Equal(3, imported.Tables["ch"].Rows.Count);
				string copy = messages.Single(m => m.Contains("Subject: ESR report S00012345"));
				Assert.Contains("To: service@example.test", copy);
				Assert.Contains("<c_i>S00012345</c_i>", Unzip(Attachment(copy, ".txz")));
			}
			finally
			{
				sink.Dispose();
				Directory.Delete(esrFolder, true);
				simulator.Stop();
			}
		}

		[Fact]
		public void DailySchedulePollsTheMultiflexSimulatorOverTelnetAndImportsItsHistory()
		{
			// the simulator has logged its inputs since a day ago: the last seven days hold them
			MultiflexSimulator.Simulator simulator = new MultiflexSimulator.Simulator("1234");
			simulator.Start(0, -1);
			try
			{
				int controllerID = AddController(4, 2, simulator.TelnetPort);
				// History range 4 instead of the default 3.
				int autoPollID = AddSchedule(controllerID, 2, DateTime.Now.Date.AddDays(-3), "NULL", "INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES ({0}, 1)", 4);

				Result result = PollOnce();

				Assert.True(result.ConnectSuccess && result.LogonSuccess && result.DownloadDataSuccess && result.AllTasksSuccessful);
				Assert.True(TestDataCount(controllerID) > 0);
				// the relays, the meter and the contact are stored with readings that hold values
				Assert.Equal("1 2 O P", string.Join(" ", Query("SELECT DISTINCT tblTest.sChannel FROM tblTestData INNER JOIN tblTest ON tblTestData.lTestID = tblTest.lTestID WHERE tblTest.lControllerID = " + controllerID + " AND tblTest.sChannel IN ('1', '2', 'O', 'P') AND tblTestData.lTestData IS NOT NULL ORDER BY tblTest.sChannel").Rows.Cast<DataRow>().Select(row => row[0])));
				// the contact, closed all day, logs its 15-minute periods in seconds
				Assert.Equal(900, Convert.ToInt32(Query("SELECT MAX(tblTestData.lTestData) FROM tblTestData INNER JOIN tblTest ON tblTestData.lTestID = tblTest.lTestID WHERE tblTest.lControllerID = " + controllerID + " AND tblTest.sChannel = 'P'").Rows[0][0]));
				// The serial number comes from the Multiflex simulator.
				Assert.Equal("MF10-100245", Query("SELECT sSerialNumber FROM tblController WHERE lControllerID = " + controllerID).Rows[0]["sSerialNumber"]);
				Assert.Equal(true, Query("SELECT bDownloadDataSuccess FROM tblAutoPollResult WHERE lAutoPollID = " + autoPollID).Rows[0]["bDownloadDataSuccess"]);
			}
			finally
			{
				simulator.Stop();
			}
		}

		[Fact]
		public void WeeklySchedulePollsTheMultiflexSimulatorByModem()
		{
			MultiflexSimulator.Simulator simulator = new MultiflexSimulator.Simulator("1234");
			simulator.Start(0, 0);
			// COM1 is pointed at the simulator's modem port and cleared in finally so later tests
			// do not pick it up.
			Environment.SetEnvironmentVariable("SELDATIX_COM1", simulator.ModemPort.ToString());
			try
			{
				// Connect method 1 is the modem; the port of 23 is not used on this path.
				int controllerID = AddController(4, 1, 23);
				// every day of the week, never run: due at once
				AddSchedule(controllerID, 3, DateTime.Now.Date.AddDays(-7), "NULL", "INSERT INTO tblAutoPoll_Weekly (lAutoPollID, lEveryXWeeks, bRunOnSun, bRunOnMon, bRunOnTue, bRunOnWed, bRunOnThu, bRunOnFri, bRunOnSat) VALUES ({0}, 1, True, True, True, True, True, True, True)", 4);

				Result result = PollOnce();

				Assert.True(result.DownloadDataSuccess && result.AllTasksSuccessful);
				Assert.True(TestDataCount(controllerID) > 0);
			}
			finally
			{
				Environment.SetEnvironmentVariable("SELDATIX_COM1", null);
				simulator.Stop();
			}
		}

		[Fact]
		public void HourlySchedulePollsTheSmartSeriesSimulatorByModem()
		{
			SmartSeriesSimulator.Simulator simulator = new SmartSeriesSimulator.Simulator();
			// the modem on COM1 is the simulator's line (CommStudio stand-in setting)
			Environment.SetEnvironmentVariable("SELDATIX_COM1", simulator.StartLine(0).ToString());
			try
			{
				// Controller type 1 by modem; the port of 3001 is not used.
				int controllerID = AddController(1, 1, 3001);
				AddSchedule(controllerID, 1, DateTime.Now.Date.AddDays(-1), "NULL", "INSERT INTO tblAutoPoll_Hourly (lAutoPollID, lEveryXHours) VALUES ({0}, 1)");

				Result result = PollOnce();

				Assert.True(result.DownloadDataSuccess && result.AllTasksSuccessful);
				// The modem is set up first, and the dial command then carries the phone number
				// seeded by AddController.
				Assert.Equal("ATE0V1%C0", simulator.Commands[0]);
				Assert.Equal("ATDT5551234", simulator.Commands[1]);
				Assert.True(TestDataCount(controllerID) > 0);
			}
			finally
			{
				Environment.SetEnvironmentVariable("SELDATIX_COM1", null);
				simulator.Stop();
			}
		}

		[Fact]
		public void MonthlySchedulePollsTheSmartSeriesSimulatorBySerialCable()
		{
			SmartSeriesSimulator.Simulator simulator = new SmartSeriesSimulator.Simulator();
			// COM1 is cabled to the simulator's line: no dialling
			Environment.SetEnvironmentVariable("SELDATIX_COM1", simulator.StartLine(0).ToString());
			try
			{
				// Connect method 3, a direct line; the port is not used.
				int controllerID = AddController(2, 3, 3001);
				// due today at midnight
				AddSchedule(controllerID, 4, DateTime.Now.Date.AddMonths(-2), "NULL", "INSERT INTO tblAutoPoll_Monthly (lAutoPollID, lEveryXMonths, lDayOfMonthToRun, bLastDayOfMonth) VALUES ({0}, 1, " + DateTime.Now.Day + ", False)");

				Result result = PollOnce();

				Assert.True(result.DownloadDataSuccess && result.AllTasksSuccessful);
				// The first thing sent is an empty line and no AT command follows, so nothing was
				// dialled.
				Assert.Equal("", simulator.Commands[0]);
				Assert.DoesNotContain(simulator.Commands, c => c.StartsWith("AT"));
				Assert.True(TestDataCount(controllerID) > 0);
			}
			finally
			{
				Environment.SetEnvironmentVariable("SELDATIX_COM1", null);
				simulator.Stop();
			}
		}

		[Fact]
		public void RunAfterASuccessfulOneThatCannotConnectIsAFailure()
		{
			MultiflexSimulator.Simulator simulator = new MultiflexSimulator.Simulator("1234");
			simulator.Start(0, -1);
			int controllerID = AddController(4, 2, simulator.TelnetPort);
			// Minutely, every five minutes from midnight, so it is due at once; as a minutely
			// schedule it asks for alarms rather than history.
			int autoPollID = AddSchedule(controllerID, 6, DateTime.Now.Date, "NULL", "INSERT INTO tblAutoPoll_Minutely (lAutoPollID, lEveryXMinutes) VALUES ({0}, 5)");

			List<Result> runs = new List<Result>();
			List<bool> connected = new List<bool>();
			List<string> seen = Modal.Run(delegate
			{
				AutoPoll autoPoll = new AutoPoll();
				// Every run records its result, stops the simulator and makes the schedule due
				// again, so the second run finds nothing listening.
				autoPoll.ScheduleExecuted += delegate(Result r, EventArgs e)
				{
					runs.Add(r);
					connected.Add(r.ConnectSuccess);
					// the controller goes away, and the schedule is due again at once
					simulator.Stop();
					r.Schedule.NextRunTime = DateTime.Now;
				};
				autoPoll.Start();
				// Runs can continue until Stop, so only the first two results are compared.
				Wait.Until(() => runs.Count >= 2, 60000);
				autoPoll.Stop();
			});
			Assert.Empty(seen);

			Assert.Equal(new bool[] {true, false}, connected.Take(2));
			Assert.False(runs[1].AllTasksSuccessful);
			// Ordered by result ID, so the rows appear in run order: the success, then the failed
			// connect.
			DataTable stored = Query("SELECT bConnectSuccess FROM tblAutoPollResult WHERE lAutoPollID = " + autoPollID + " ORDER BY lAutoPollResultID");
			Assert.Equal(new object[] {true, false}, stored.Rows.Cast<DataRow>().Select(row => row["bConnectSuccess"]).Take(2));
		}

		[Fact]
		public void NextRunThatCannotBeWorkedOutIsRetriedInAMinute()
		{
			SmartSeriesSimulator.Simulator simulator = new SmartSeriesSimulator.Simulator();
			int port = simulator.StartTelnet(0);
			try
			{
				int controllerID = AddController(2, 2, port);
				AddSchedule(controllerID, 4, DateTime.Now.Date.AddMonths(-2), "NULL", "INSERT INTO tblAutoPoll_Monthly (lAutoPollID, lEveryXMonths, lDayOfMonthToRun, bLastDayOfMonth) VALUES ({0}, 1, " + DateTime.Now.Day + ", False)");

				// Filled by the handler added below, which runs after the run's result is written.
				int failedAttempts = 0;
				DateTime retry = DateTime.MinValue;
				Result result = PollOnce(delegate(AutoPoll autoPoll)
				{
					// queued for today; after the run there is no such day in the next month
					((Monthly) autoPoll.MonthlySchedules[0]).DayOfMonthToRun = 0;
					autoPoll.ScheduleExecuted += delegate(Result r, EventArgs e)
					{
						failedAttempts = r.Schedule.FailedAttempts;
						retry = r.Schedule.NextRunTime;
					};
				});

				// The poll itself succeeded; only the next run could not be worked out, and it
				// counts as one failed attempt retried within a minute.
				Assert.True(result.AllTasksSuccessful);
				Assert.Equal(1, failedAttempts);
				Assert.InRange(retry, DateTime.Now.AddSeconds(30), DateTime.Now.AddMinutes(1));
			}
			finally
			{
				simulator.Stop();
			}
		}

		[Fact]
		public void FailedConnectIsStoredAsAFailureRetriedInAMinuteAndMailedAtTheSixtieth()
		{
			// a loopback port where nothing listens
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			// A port of 0 gets a free loopback port. The listener is stopped at once, so
			// connecting to that port fails.
			probe.Start();
			int port = ((IPEndPoint) probe.LocalEndpoint).Port;
			probe.Stop();

			using (SmtpSink sink = new SmtpSink())
			{
				int controllerID = AddController(4, 2, port);
				int autoPollID = AddSchedule(controllerID, 2, DateTime.Now.Date.AddDays(-1), "NULL", "INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES ({0}, 1)");
				Execute("INSERT INTO tblAutoPollNotify (sEmailAddress, lControllerID, lAutoPollID) VALUES ('operator@example.test', " + controllerID + ", " + autoPollID + ")");
				ConfigureMail(sink);

				int failedAttempts = 0;
				DateTime retry = DateTime.MinValue;
				Result result = PollOnce(delegate(AutoPoll autoPoll)
				{
					// this run is the sixtieth failure in a row
					((Schedule) autoPoll.DailySchedules[0]).FailedAttempts = 59;
					autoPoll.ScheduleExecuted += delegate(Result r, EventArgs e)
					{
						failedAttempts = r.Schedule.FailedAttempts;
						retry = r.Schedule.NextRunTime;
					};
				});

				Assert.False(result.ConnectSuccess);
				Assert.False(result.AllTasksSuccessful);
				// 59 + 1.
				Assert.Equal(60, failedAttempts);
				Assert.InRange(retry, DateTime.Now.AddSeconds(30), DateTime.Now.AddMinutes(1));

				DataTable stored = Query("SELECT * FROM tblAutoPollResult WHERE lAutoPollID = " + autoPollID);
				Assert.Single(stored.Rows);
				Assert.Equal(false, stored.Rows[0]["bConnectSuccess"]);
				Assert.Equal(false, stored.Rows[0]["bLogonSuccess"]);
				// dtLastRuntime stays null after a failed run, while a successful run sets it.
				Assert.Equal(DBNull.Value, Query("SELECT dtLastRuntime FROM tblAutoPoll WHERE lAutoPollID = " + autoPollID).Rows[0]["dtLastRuntime"]);

				// Exactly one mail, the failure notice, sent as this failure is the sixtieth.
				string mail = Assert.Single(sink.Messages());
				Assert.Contains("Subject: Plant.Tower AutoPoll Failure", mail);
				Assert.Contains("unable to perform the Daily Data schedule for Plant.Tower", mail);
			}
		}

		[Fact]
		public void AlarmMailReachesTheSmtpServerWithTheNewAlarms()
		{
			SmartSeriesSimulator.Simulator simulator = new SmartSeriesSimulator.Simulator();
			// the latest conductivity reading is above this high alarm
			simulator.GetChannel("A").High = "1000";
			int port = simulator.StartTelnet(0);
			using (SmtpSink sink = new SmtpSink())
			{
				try
				{
					int controllerID = AddController(2, 2, port);
					// Minutely schedules fetch active alarms, which is what produces the alarm
					// mail.
					int autoPollID = AddSchedule(controllerID, 6, DateTime.Now.Date, "NULL", "INSERT INTO tblAutoPoll_Minutely (lAutoPollID, lEveryXMinutes) VALUES ({0}, 5)");
					Execute("INSERT INTO tblAutoPollNotify (sEmailAddress, lControllerID, lAutoPollID) VALUES ('operator@example.test', " + controllerID + ", " + autoPollID + ")");
					ConfigureMail(sink);

					Result result = PollOnce();

					Assert.True(result.DownloadAlarmsSuccess);
					Assert.True(result.EmailNotificationSuccess);
					List<string> messages = sink.Messages();
					Assert.Single(messages);
					string mail = messages[0];
					Assert.Contains("Subject: Plant.Tower Alarms", mail);
					Assert.Contains("operator@example.test", mail);
					// The alarm is written as system, controller, channel name and alarm with its
					// limit, separated by commas.
					Assert.Contains("Plant,Tower,Conductivity,High Alarm (1000),", mail);
					Assert.Contains("DIAGNOSTIC INFORMATION", mail);
				}
				finally
				{
					simulator.Stop();
				}
			}
		}
	}
}
