/*
 * Drives the main window and its AutoPoll Manager on the test thread. Every step that may open a
 * modal window is wrapped in Modal.Run, which answers each box and collects its text for
 * assertions. Each test starts from a freshly built database and may add rows through
 * DataAccessOleDbStyle before it opens a window. Field and Call reach private members by
 * reflection. The Manager's private static instance field shows whether a live Manager exists.
 * Dispose removes config.ini, stops and disposes any live Manager, and restores Modal.YesNoAnswer,
 * so nothing one test changes carries into the next.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using dbWrapper;
using MultiflexSimulator;
using Seldatix.TestSupport;
using Torlelio.Seldatix;
using Torlelio.Seldatix.AutoPolling.Forms;
using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;
using Torlelio.Seldatix.GoDiagram;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// The main window (007 Forms/SeldatixForm) and the AutoPoll Manager (AutoPolling/Forms), as the
	/// program starts them.
	/// </summary>
	public class MainWindowTests : IDisposable
	{
		// Where the program looks for it (under the test runner BaseDirectory has no final separator).
		private readonly string configIni = AppDomain.CurrentDomain.BaseDirectory + "config.ini";

		/// <summary>
		/// xUnit builds a new instance for every test, so every test starts with the database
		/// recreated from the shipped schema.
		/// </summary>
		public MainWindowTests()
		{
			TestDatabase.Create();
		}

		/// <summary>
		/// xUnit calls this after every test. File.Delete does nothing when the file is absent, so
		/// tests that write no config.ini still clean up without an error.
		/// </summary>
		public void Dispose()
		{
			File.Delete(this.configIni);
			// Reads the singleton's private static field directly, so the check sees whether one
			// exists without going through Manager.Instance.
			Manager manager = (Manager)typeof(Manager).GetField("instance", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
			if (manager != null && !manager.IsDisposed)
			{
				// Stop is non-public, so it is invoked by name before the window is disposed.
				Call(manager, "Stop");
				manager.Dispose();
			}
			// Tests that decline a box set this static to No; restoring Yes gives later tests the
			// default answers again.
			Modal.YesNoAnswer = DialogResult.Yes;
		}

		/// <summary>
		/// Looks only at fields that the owner's runtime type declares, since private fields of
		/// base classes are not returned. A wrong name makes GetField return null, and the read
		/// then throws NullReferenceException.
		/// </summary>
		private static T Field<T>(object owner, string name)
		{
			return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
		}

		/// <summary>
		/// Args must match the method's parameters in count and type; event handlers get (null,
		/// EventArgs.Empty). An exception thrown inside the method arrives wrapped in
		/// TargetInvocationException.
		/// </summary>
		private static void Call(object owner, string name, params object[] args)
		{
			owner.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, args);
		}

		/// <summary>
		/// Yields every descendant depth-first, each control before its own children, so List.Find
		/// returns the first match in that order.
		/// </summary>
		private static IEnumerable<Control> AllControls(Control parent)
		{
			foreach (Control child in parent.Controls)
			{
				yield return child;
				foreach (Control grandChild in AllControls(child))
					yield return grandChild;
			}
		}

		[Fact]
		public void MainWindowStartsWithItsExplorer()
		{
			SeldatixForm form = null;
			// An empty list of box texts means the window started without asking the user
			// anything.
			List<string> boxes = Modal.Run(delegate
			{
				form = new SeldatixForm();
				form.Show();
				// Handles the messages queued while the form was being shown before any assertion
				// runs.
				Application.DoEvents();
			});
			Assert.Empty(boxes);
			Assert.True(form.IsMdiContainer);
			// The explorer is found among the MDI children by its type. The Live View child exists
			// from the start but stays hidden.
			Form explorer = Array.Find(form.MdiChildren, child => child is frmComponentSetup);
			Assert.NotNull(explorer);
			Assert.True(explorer.Visible);
			Assert.Contains(form.MdiChildren, child => child is LiveViewForm && !child.Visible);

			// File > Exit with nothing connected and no AutoPoll Manager opened: the window closes
			// without asking, and builds no Manager on its way out.
			boxes = Modal.Run(delegate { form.Close(); Application.DoEvents(); });
			Assert.Empty(boxes);
			Assert.True(form.IsDisposed);
			// As in Dispose, the field is read directly; null or disposed both mean no live
			// Manager was left behind.
			Manager manager = (Manager)typeof(Manager).GetField("instance", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
			Assert.True(manager == null || manager.IsDisposed);

			// Given a saved binary report, the window opens it beside its explorer.
			string report = Path.Combine(Path.GetTempPath(), "seldatix-main-window.txb");
			// The report file is an otherwise empty chart object with only a title, saved to disk;
			// the window is then expected to show a BinaryViewer child for it.
			Gigasoft.ProEssentials.Pesgo chart = new Gigasoft.ProEssentials.Pesgo();
			chart.PeString.MainTitle = "Tower pH";
			chart.PeFunction.SaveObjectToFile(report);
			boxes = Modal.Run(delegate { form = new SeldatixForm(report); form.Show(); Application.DoEvents(); });
			// The file is deleted as soon as the window has opened it, before the assertions run.
			File.Delete(report);
			Assert.Empty(boxes);
			Assert.Contains(form.MdiChildren, child => child is frmComponentSetup);
			Assert.Contains(form.MdiChildren, child => child is Torlelio.BinaryViewer && child.Visible);
			Modal.Run(delegate { form.Close(); Application.DoEvents(); });
		}

		[Fact]
		public void ConfigIniOpensAndStartsTheManagerAndExitAsksWhileItRuns()
		{
			// Each key reads its own value, not one of a key after it.
			SeldatixForm form = null;
			// With open false, start true has no effect: afterwards no live Manager exists.
			File.WriteAllText(this.configIni, "autopoll-open=false\r\nautopoll-start=true\r\n");
			Modal.Run(delegate { form = new SeldatixForm(); form.Show(); Application.DoEvents(); });
			Manager manager = (Manager)typeof(Manager).GetField("instance", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
			Assert.True(manager == null || manager.IsDisposed);
			form.Dispose();
			// The same two keys in the other order. Open true must not take start's false, so the
			// Manager shows but is not started.
			File.WriteAllText(this.configIni, "autopoll-start=false\r\nautopoll-open=true\r\n");
			Modal.Run(delegate { form = new SeldatixForm(); form.Show(); Application.DoEvents(); });
			Assert.True(Manager.Instance.Visible);
			Assert.False(Manager.Instance.IsStarted);
			form.Dispose();

			// Key names and values in other letter case still open and start the Manager, so the
			// matching ignores case.
			File.WriteAllText(this.configIni, "AutoPoll-Open=True\r\nautopoll-start=true\r\n");
			Modal.Run(delegate
			{
				form = new SeldatixForm();
				form.Show();
				Application.DoEvents();
			});
			Assert.True(Manager.Instance.Visible);
			Assert.True(Manager.Instance.IsStarted);
			Assert.True(form.AutoPollIsRunning);

			// Exit while AutoPoll runs: No keeps Seldatix open and brings the manager forward.
			Modal.YesNoAnswer = DialogResult.No;
			// With No as the answer, exactly one confirmation box appears and the form is not
			// disposed.
			List<string> boxes = Modal.Run(delegate { form.Close(); Application.DoEvents(); });
			Assert.Single(boxes);
			Assert.StartsWith("Closing Seldatix Confirmation", boxes[0]);
			Assert.False(form.IsDisposed);
			// The Manager keeps running after the declined exit; the test class's Dispose stops
			// it.
			Assert.True(Manager.Instance.IsStarted);
			form.Dispose();
		}

		[Fact]
		public void AutoPollChangedInTheExplorerStartsAutoPollAndExitWarns()
		{
			// A daily schedule, due, of a controller at a loopback port where nothing listens.
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			db.NewConnection();
			// No ids are given for tblSystem or tblAutoPoll, but later rows refer to id 1, so this
			// relies on the fresh database numbering from 1.
			db.ExecuteNonQuery("INSERT INTO tblSystem (sSystemName, bActive, bDeleted) VALUES ('Plant', yes, no)");
			db.ExecuteNonQuery("INSERT INTO tblController (lObjectID, lSystemID, lControllerTypeID, sControllerName, bActive, bDeleted, lDefaultConnectMethodID, sIPAddress, sIPPort, lModemComPort, sPhoneNumber) VALUES (1, 1, 4, 'Tower 1', yes, no, 2, '127.0.0.1', '1', 1, '')");
			// The start date is yesterday at midnight, which makes the daily schedule due as soon
			// as AutoPoll starts.
			db.ExecuteNonQuery("INSERT INTO tblAutoPoll (lControllerID, sPassword, dtStartDate, lRecurTypeID, bActive, bGetDataHistory, lDataHistoryRangeID) VALUES (1, 'secret', #" + DateTime.Now.Date.AddDays(-1).ToString("MM/dd/yyyy HH:mm:ss") + "#, 2, yes, yes, 3)");
			db.ExecuteNonQuery("INSERT INTO tblAutoPoll_Daily (lAutoPollID, lEveryXDays) VALUES (1, 1)");
			db.CloseConnection();
			SeldatixForm form = null;
			Modal.Run(delegate { form = new SeldatixForm(); form.Show(); Application.DoEvents(); });
			// Raises the form's handler for an AutoPoll change in the explorer directly, as if a
			// schedule had been edited there.
			Call(form, "componentSetupForm_AutoPollChanged");
			Assert.True(Manager.Instance.IsStarted);
			// Its run ends before the Manager's window is opened (below, by No).
			Torlelio.Seldatix.AutoPolling.AutoPoll autoPoll = Field<Torlelio.Seldatix.AutoPolling.AutoPoll>(Manager.Instance, "autoPoll");
			// Waits, for at most 30 seconds, until the Manager's private AutoPoll has a first
			// result whose schedule is no longer busy, meaning the attempt to reach the closed
			// port has ended. Wait.Until pumps messages meanwhile.
			Assert.True(Wait.Until(() => autoPoll.Results.Count > 0 && !((Torlelio.Seldatix.AutoPolling.Result)autoPoll.Results[0]).Schedule.IsBusy, 30000));

			Modal.YesNoAnswer = DialogResult.No;
			List<string> boxes = Modal.Run(delegate { form.Close(); Application.DoEvents(); });
			Assert.Single(boxes);
			Assert.StartsWith("Closing Seldatix Confirmation", boxes[0]);
			// Declining the exit brings the Manager forward; its results list shows the controller
			// name in the second column.
			Assert.Equal("Tower 1", Field<ListView>(Manager.Instance, "listViewResults").Items[0].SubItems[1].Text);
			form.Dispose();
		}

		[Fact]
		public void ManagerListsTheSchedulesAndRunNowExecutesOne()
		{
			Simulator simulator = new Simulator("secret");
			// The simulator reports the telnet port it listens on and is stopped in finally,
			// whatever the outcome.
			simulator.Start(0, -1);
			try
			{
				// AutoPoll queues only what is due today: a start a few minutes ahead must fall on today.
				while (DateTime.Now.AddMinutes(5).Date != DateTime.Now.Date)
					System.Threading.Thread.Sleep(10000);
				// A minutely alarm poll of a Multiflex over TCP/IP, first due a few minutes from now.
				DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
				db.NewConnection();
				db.ExecuteNonQuery("INSERT INTO tblSystem (sSystemName, bActive, bDeleted) VALUES ('Plant', yes, no)");
				db.ExecuteNonQuery("INSERT INTO tblController (lSystemID, lControllerTypeID, sControllerName, bActive, bDeleted, lDefaultConnectMethodID, sIPAddress, sIPPort, lModemComPort, sPhoneNumber) VALUES (1, 4, 'Tower 1', yes, no, 2, '127.0.0.1', '" + simulator.TelnetPort + "', 1, '')");
				// A start three minutes ahead puts the schedule in today's queue without a result
				// yet when the Manager opens, so Run Now is what produces one.
				db.ExecuteNonQuery("INSERT INTO tblAutoPoll (lControllerID, sPassword, dtStartDate, lRecurTypeID, bActive) VALUES (1, 'secret', #" + DateTime.Now.AddMinutes(3).ToString("MM/dd/yyyy HH:mm:ss") + "#, 6, yes)");
				db.ExecuteNonQuery("INSERT INTO tblAutoPoll_Minutely (lAutoPollID, lEveryXMinutes) VALUES (1, 15)");
				db.CloseConnection();

				Manager manager = null;
				Modal.Run(delegate { manager = Manager.Instance; manager.Show(); Application.DoEvents(); });
				ListView minutely = Field<ListView>(manager, "listViewMinutely");
				Assert.Single(minutely.Items);
				Assert.Equal("Plant", minutely.Items[0].Text);
				Assert.Equal("Tower 1", minutely.Items[0].SubItems[1].Text);
				ListView queue = Field<ListView>(manager, "listViewQueue");
				Assert.Single(queue.Items);
				ListView results = Field<ListView>(manager, "listViewResults");
				Assert.Empty(results.Items);

				List<string> boxes = Modal.Run(delegate
				{
					// Running the schedules, selecting the queued item, clicking Run Now and
					// waiting up to 20 seconds all happen inside Modal.Run, so any box the run
					// raises is answered and counted.
					manager.ExecuteAutoPollSchedules();
					queue.Items[0].Selected = true;
					Call(manager, "menuItemRunNow_Click", null, EventArgs.Empty);
					Assert.True(Wait.Until(() => results.Items.Count > 0, 20000));
				});
				Assert.Empty(boxes);
				Assert.Equal("Tower 1", results.Items[0].SubItems[1].Text);
				// Connect, Logon and Get Alarms succeeded.
				Assert.Equal("Success", results.Items[0].SubItems[2].Text);
				Assert.Equal("Success", results.Items[0].SubItems[3].Text);
				Assert.Equal("Success", results.Items[0].SubItems[4].Text);
				db.NewConnection();
				// The run also records its time: the schedule's dtLastRuntime must no longer be
				// NULL.
				DataSet ds = db.QueryWithDataset("SELECT dtLastRuntime FROM tblAutoPoll WHERE lAutoPollID = 1", "run");
				db.CloseConnection();
				Assert.NotEqual(DBNull.Value, ds.Tables[0].Rows[0]["dtLastRuntime"]);

				// Closing the manager (answered OK) stops AutoPoll.
				boxes = Modal.Run(delegate { manager.Close(); Application.DoEvents(); });
				// That one box is answered OK by default.
				Assert.Single(boxes);
				Assert.False(manager.IsStarted);
			}
			finally
			{
				simulator.Stop();
			}
		}

		[Fact]
		public void TesterOnAMultiflexWithTheSerialDefaultReportsNoSerialLink()
		{
			Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Tester tester = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Tester();
			tester.Show();
			((RadioButton)tester.Controls.Find("rbtMultiflex", true)[0]).Checked = true;
			List<string> boxes = Modal.Run(delegate { ((Button)tester.Controls.Find("btnConnect", true)[0]).PerformClick(); });
			// The tester is closed before the assertion, so it does not stay open if the assertion
			// fails.
			tester.Close();
			// The message joins every box text, so a failure shows what appeared instead.
			Assert.True(boxes.Count == 1 && boxes[0].EndsWith("Error connecting to controller via Serial!"), string.Join(" | ", boxes.ToArray()));
		}

		[Fact]
		public void ConnectOpensTheControllersLastLiveViewAndKeepsTheConnectedController()
		{
			Simulator simulator = new Simulator("secret");
			simulator.Start(0, -1);
			string view = Path.Combine(Path.GetTempPath(), "seldatix-mainwindow-test.txv");
			SeldatixForm form = null;
			try
			{
				// A document with one label bound to "A" is saved as the Live View file. Saving
				// runs in Modal.Run in case it asks anything.
				AquaDoc design = new AquaDoc(false);
				IODataLabel label = new IODataLabel();
				design.Add(label);
				label.IOBinding = "A";
				Modal.Run(delegate { new SeldatixGoDiagramManager().SaveDocument(design, view); });
				// A Multiflex over TCP/IP whose last Live View is that file.
				DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
				db.NewConnection();
				db.ExecuteNonQuery("INSERT INTO tblSystem (sSystemName, bActive, bDeleted) VALUES ('Plant', yes, no)");
				// The tblObject row is inserted first, so the controller's lObjectID 1 refers to
				// it.
				db.ExecuteNonQuery("INSERT INTO tblObject (lObjectTypeID) VALUES (2)");
				db.ExecuteNonQuery("INSERT INTO tblController (lObjectID, lSystemID, lControllerTypeID, sControllerName, bActive, bDeleted, lDefaultConnectMethodID, lDefaultPwdID, sIPAddress, sIPPort, lModemComPort, sPhoneNumber, sLastLiveViewPath) VALUES (1, 1, 4, 'Tower 1', yes, no, 2, 4, '127.0.0.1', '" + simulator.TelnetPort + "', 1, '', '" + view + "')");
				db.CloseConnection();

				Modal.Run(delegate { form = new SeldatixForm(); form.Show(); Application.DoEvents(); });
				// The user clicks the controller in the Explorer.
				frmComponentSetup explorer = Field<frmComponentSetup>(form, "componentSetupForm");
				// The explorer's TreeView is found by its type. Its first root node holds the
				// systems, and each system holds its controllers.
				TreeView tree = (TreeView)new List<Control>(AllControls(explorer)).Find(c => c is TreeView);
				tree.ExpandAll();
				TreeNode node = null;
				foreach (TreeNode system in tree.Nodes[0].Nodes)
					foreach (TreeNode controller in system.Nodes)
						if (controller.Text == "Tower 1") node = controller;
				tree.SelectedNode = node;
				// Selecting the node is followed by this private call so the explorer takes up the
				// controller; ControllerID then reads 1.
				Call(explorer, "ShowSelectedNodePanel");
				Assert.Equal(1, explorer.ControllerID);

				// Connect > Live View: the password, then the controller's last view, live.
				List<string> boxes = Modal.Run(delegate { Call(form, "menuItemConnectLiveView_Click", null, EventArgs.Empty); Application.DoEvents(); }, dialog =>
				{
					((UserPassword)dialog).txtPassword.Text = "secret";
					dialog.DialogResult = DialogResult.OK;
					dialog.Close();
				});
				// The password dialog is the only modal window, so the last view opened from the
				// database without a file dialog.
				Assert.Equal(new[] { "Controller Password" }, boxes);
				Controller connected = Field<Controller>(form, "controller");
				Assert.True(connected.Connected);
				LiveViewForm liveView = (LiveViewForm)Array.Find(form.MdiChildren, child => child is LiveViewForm);
				Assert.True(liveView.Visible);
				// The Live View uses the very controller object the form holds.
				Assert.Same(connected, liveView.Controller);

				// Connect again while connected: the view is chosen again, the controller stays.
				boxes = Modal.Run(delegate { Call(form, "menuItemConnectLiveView_Click", null, EventArgs.Empty); Application.DoEvents(); }, dialog =>
				{
					// On the second connect a view chooser follows the password dialog. The answer
					// puts the view path in every combo box and presses each button whose text
					// contains Open.
					if (dialog is UserPassword)
					{
						((UserPassword)dialog).txtPassword.Text = "secret";
						dialog.DialogResult = DialogResult.OK;
						dialog.Close();
						return;
					}
					foreach (Control c in AllControls(dialog))
						if (c is ComboBox) c.Text = view;
					foreach (Control c in AllControls(dialog))
						if (c is Button && c.Text.Contains("Open")) ((Button)c).PerformClick();
				});
				// The two windows are the password dialog and the view chooser.
				Assert.Equal(2, boxes.Count);
				Assert.Same(connected, Field<Controller>(form, "controller"));
				Assert.True(connected.Connected);
				// The controller is disconnected before finally stops the simulator.
				connected.Disconnect();
			}
			finally
			{
				// The form is null if it was never created, so it is disposed only when it exists.
				if (form != null) form.Dispose();
				simulator.Stop();
				File.Delete(view);
			}
		}
	}
}
