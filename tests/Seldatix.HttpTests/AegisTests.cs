/*
 * Drives the Aegis browser form, the main form and AutoPoll against an in-process simulator of one
 * Aegis controller, then checks what reached the test database. Each test starts the simulator
 * through StartSimulator and reaches private members by reflection. The UI steps run inside
 * Modal.Run, which returns a list of strings that the asserts count and match by their opening
 * words. Describe flattens a query result into a single string, so an expected table is written as
 * space-separated "channel=count" pairs. Execute and Query each open and close their own
 * connection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using AegisSimulator;
using Seldatix.TestSupport;
using Torlelio.Seldatix.AutoPolling;
using Torlelio.Seldatix.AutoPolling.Schedules;
using Torlelio.Seldatix.Controller.AegisSeries;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>Aegis controllers over HTTP, against the Aegis simulator on 127.0.0.1.</summary>
	public class AegisTests
	{
		/// <summary>The readings stored per channel: 96 records of each I/O; a sensor's as average, minimum and maximum; the relays 1 and 2 as channels 2 and 3.</summary>
		private const string Readings = "2=96 3=96 A=288 B=288 O=96";
		/// <summary>
		/// Grouped and ordered by channel so that Describe yields a stable string to compare with
		/// Readings; 288 is three times 96 because each sensor record is stored as three tests.
		/// </summary>
		private const string ReadingsPerChannel = "SELECT t.sChannel, COUNT(*) FROM tblTestData d INNER JOIN tblTest t ON d.lTestID = t.lTestID GROUP BY t.sChannel ORDER BY t.sChannel";

		/// <summary>The sample controller (serial A00012345, password aegis) with a day of history up to 5 March 2024 14:00.</summary>
		internal static Simulator StartSimulator()
		{
			// Start(0) is given no fixed port; every test reads the actual one back from
			// simulator.Port when it builds a URL or a schedule.
			Simulator simulator = new Simulator(AegisController.CreateSample(new DateTime(2024, 3, 5, 14, 0, 0)));
			simulator.Start(0);
			return simulator;
		}

		[Fact]
		public void DownloadDataImportsTheControllersHistory()
		{
			// A fresh database, so the counts below hold only this download's rows and the
			// controller row does not exist yet.
			TestDatabase.Create();
			using (Simulator simulator = StartSimulator())
			{
				// "Tower 1" is the controller name that the assert below finds under the new
				// system, and "aegis" is the simulator's password.
				AegisBrowser browser = new AegisBrowser(new Uri("http://127.0.0.1:" + simulator.Port), "aegis", "Tower 1");
				browser.Show();
				// Controls.Find searches nested children, and [0] throws if the toolbar is
				// missing, which fails the test at this point.
				ToolBar toolBar = (ToolBar)browser.Controls.Find("toolBar1", true)[0];
				// The private worker is read so the loop below can wait on IsBusy instead of
				// sleeping for a fixed time.
				BackgroundWorker worker = (BackgroundWorker)typeof(AegisBrowser).GetField("downloadDataThread", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(browser);
				List<string> seen = Modal.Run(delegate
				{
					// The toolbar's "Download Data" button, answered Yes; the download runs in the background.
					typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(toolBar, new object[] { new ToolBarButtonClickEventArgs(toolBar.Buttons[1]) });
					// clicked and confirmed again while it runs: the running download goes on alone
					typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(toolBar, new object[] { new ToolBarButtonClickEventArgs(toolBar.Buttons[1]) });
					// Sixty seconds caps the wait. DoEvents keeps the message loop pumping, so the
					// worker's completion and the boxes the download raises are handled while the
					// test polls.
					DateTime end = DateTime.Now.AddSeconds(60);
					while (worker.IsBusy && DateTime.Now < end)
					{
						Application.DoEvents();
						Thread.Sleep(20);
					}
				});
				browser.Close();

				// Three boxes in all: one confirmation for each of the two clicks, and only one
				// import success. So the second confirmed click started no second import.
				Assert.Equal(3, seen.Count);
				Assert.Equal(2, seen.FindAll(box => box.StartsWith("Confirm Data Download:")).Count);
				Assert.Contains(seen, box => box.StartsWith("Historical Data Import: Historical Data has been inserted"));
				// A controller not yet in the database is created from the serial number, under a system named after the model.
				Assert.Equal("Aegis\\Tower 1=5", Describe(Query("SELECT s.sSystemName + '\\' + c.sControllerName, c.lControllerTypeID FROM tblController c INNER JOIN tblSystem s ON c.lSystemID = s.lSystemID WHERE c.sSerialNumber = 'A00012345'")));
				// A second import running alongside the first would have doubled these counts.
				Assert.Equal(Readings, Describe(Query(ReadingsPerChannel)));
			}
		}

		[Fact]
		public void GetSerialNumberReadsTheControllersSerialNumber()
		{
			using (Simulator simulator = StartSimulator())
			{
				AegisBrowser browser = new AegisBrowser(new Uri("http://127.0.0.1:" + simulator.Port), "aegis", "Tower 1");
				string serialNumber = null;
				// GetSerialNumber is invoked directly inside Modal.Run. The empty list below shows
				// that it reads the serial without raising any box.
				List<string> seen = Modal.Run(delegate { serialNumber = (string)typeof(AegisBrowser).GetMethod("GetSerialNumber", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(browser, null); });
				browser.Close();
				Assert.Empty(seen);
				Assert.Equal("A00012345", serialNumber);
			}
		}

		[Fact]
		public void TheMainWindowStoresTheSerialNumberTheBrowserReads()
		{
			// The controller row is seeded without a serial number. In a fresh database it gets ID
			// 1, which is the ID passed to SetAegisSerialNumber and queried at the end.
			TestDatabase.Create();
			Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('Plant', 1)",
				"INSERT INTO tblController (lSystemID, lControllerTypeID, sControllerName, lDefaultConnectMethodID, sIPAddress, bActive) VALUES (1, 5, 'Tower 1', 2, '127.0.0.1', 1)");
			using (Simulator simulator = StartSimulator())
			{
				AegisBrowser browser = new AegisBrowser(new Uri("http://127.0.0.1:" + simulator.Port), "aegis", "Tower 1");
				Torlelio.Seldatix.Forms.SeldatixForm form = null;
				List<string> seen = Modal.Run(delegate
				{
					// The browser's serial-number step, which only the page's DocumentCompleted starts (no engine under Mono).
					typeof(AegisBrowser).GetField("serialNumber", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(browser,
						typeof(AegisBrowser).GetMethod("GetSerialNumber", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(browser, null));
					// The form is created inside Modal.Run, so any box its constructor raises is
					// caught too. It is disposed later without ever being shown.
					form = new Torlelio.Seldatix.Forms.SeldatixForm();
					typeof(Torlelio.Seldatix.Forms.SeldatixForm).GetMethod("SetAegisSerialNumber", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { browser, 1 });
				});
				browser.Close();
				form.Dispose();
				Assert.Empty(seen);
				Assert.Equal("A00012345", Describe(Query("SELECT sSerialNumber FROM tblController WHERE lControllerID = 1")));
			}
		}

		[Fact]
		public void AutoPollDownloadsAnAegisOverPppAndImportsIt()
		{
			TestDatabase.Create();
			Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('Plant', 1)",
				"INSERT INTO tblObject (lObjectTypeID) VALUES (2)",
				"INSERT INTO tblController (lObjectID, lSystemID, lControllerTypeID, sControllerName, sSerialNumber, lDefaultConnectMethodID, sPhoneNumber, bActive) VALUES (1, 1, 5, 'Tower 1', 'A00012345', 12, '5551234', 1)");
			using (Simulator simulator = StartSimulator())
			{
				// The schedule is built in code rather than loaded from tblAutoPoll. TelnetPort
				// carries the simulator's port even though the connect method is PPP, and
				// DataRange All brings in the whole history, so the counts equal those of the
				// browser download.
				Daily schedule = new Daily();
				schedule.ControllerID = 1;
				schedule.ControllerName = "Tower 1";
				schedule.SystemName = "Plant";
				schedule.ControllerType = Schedule.ControllerTypeEnum.Aegis;
				schedule.ConnectionMethod = Schedule.ConnectMethod.PPP;
				schedule.PhoneNumber = "5551234";
				schedule.TelnetPort = simulator.Port;
				schedule.Password = "aegis";
				schedule.Recurrence = Schedule.RecurrenceType.Daily;
				schedule.DataRange = Schedule.DataHistoryRange.All;
				Result result = new Result();
				result.Schedule = schedule;

				List<string> seen = Modal.Run(delegate { new AutoPoll().ExecuteViaPPP(result); });

				Assert.Empty(seen);
				Assert.True(result.DownloadDataSuccess);
				Assert.Equal(Readings, Describe(Query(ReadingsPerChannel)));
			}
		}

		/// <summary>
		/// Joins each row's values with "=" and the rows with spaces; a row ("A", 288) gives
		/// "A=288", and an empty table gives "".
		/// </summary>
		private static string Describe(DataTable table)
		{
			List<string> rows = new List<string>();
			foreach (DataRow row in table.Rows)
				rows.Add(string.Join("=", Array.ConvertAll(row.ItemArray, Convert.ToString)));
			return string.Join(" ", rows.ToArray());
		}

		private static void Execute(params string[] statements)
		{
			// Each statement is asserted with its own SQL as the message, so a failing insert
			// names itself.
			dbWrapper.DataAccessOleDbStyle db = new dbWrapper.DataAccessOleDbStyle();
			db.NewConnection();
			foreach (string sql in statements)
				Assert.True(db.ExecuteNonQuery(sql), sql);
			db.CloseConnection();
		}

		/// <summary>
		/// The data set is filled before the connection closes, and the table is returned by the
		/// name "t" it was loaded under.
		/// </summary>
		private static DataTable Query(string sql)
		{
			dbWrapper.DataAccessOleDbStyle db = new dbWrapper.DataAccessOleDbStyle();
			db.NewConnection();
			DataSet ds = db.QueryWithDataset(sql, "t");
			db.CloseConnection();
			return ds.Tables["t"];
		}
	}
}
