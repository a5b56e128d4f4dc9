/*
 * With a report viewer open as an MDI child of the main window, checks that the merged menu bar
 * offers each needed File, Reports and Data item exactly once, enabled and visible. The
 * constructor builds a fresh database holding one controller, one test and one data point from an
 * hour ago, so the viewer has data for its timeline.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using dbWrapper;
using Seldatix.TestSupport;
using Torlelio.Seldatix;
using Torlelio.Seldatix.Forms;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// The main window's menu merged with a report viewer's (005 ReportViewer as an MDI child of
	/// 007 SeldatixForm), as the menu bar shows it while a report is open.
	/// </summary>
	public class MenuMergeTests
	{
		public MenuMergeTests()
		{
			TestDatabase.Create();
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			db.NewConnection();
			// Each insert is asserted, so a rejected row fails the test during setup.
			Assert.True(db.ExecuteNonQuery("INSERT INTO tblController (lObjectID, lControllerTypeID, sControllerName, bActive, bDeleted, bMetricUnits) VALUES (1, 3, 'Tower', yes, no, no)"));
			Assert.True(db.ExecuteNonQuery("INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, lTypeID, lTimePeriod, bActive, bDeleted) VALUES (1, 'pH', '1', 'pH', 4, 7200, yes, no)"));
			Assert.True(db.ExecuteNonQuery("INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (1, 7, #" + DateTime.Now.AddHours(-1).ToString("yyyy-MM-dd HH:mm:ss") + "#)"));
			db.CloseConnection();
		}

		/// <summary>
		/// Compares texts with the &amp; access-key markers removed, so "&amp;File" matches "File".
		/// Returns null when no top item matches.
		/// </summary>
		private static MenuItem TopMenu(Menu menu, string text)
		{
			foreach (MenuItem item in menu.MenuItems)
				if (item.Text.Replace("&", "") == text)
					return item;
			return null;
		}

		[Fact]
		public void OpenReportKeepsEveryReportsFileAndDataItemOnceAndEnabled()
		{
			SeldatixForm form = null;
			ReportViewer viewer = null;
			Modal.Run(delegate
			{
				form = new SeldatixForm();
				form.Show();
				viewer = new ReportViewer();
				viewer.MdiParent = form;
				// The id list {1} matches the test row inserted above, and the last day's range
				// holds its one data point.
				viewer.CreateTimeline(new ArrayList(), new ArrayList(new int[] { 1 }), DateTime.Now.AddDays(-1), DateTime.Now, "Tower", "pH");
				viewer.Show();
				Application.DoEvents();
			});
			try
			{
				Menu merged = viewer.MergedMenu;
				Dictionary<string, string[]> needed = new Dictionary<string, string[]>();
				needed["File"] = new string[] { "Close Report", "Save Report", "Save Report As...", "Save Page As Binary...", "Print Report...", "Exit Seldatix" };
				needed["Reports"] = new string[] { "New", "Open Template...", "Open Binary...", "Insert Page", "Edit Page", "Delete Page" };
				needed["Data"] = new string[] { "Import Historical Data File...", "Direct Download...", "Export Report Data...", "Export/Replace database..." };
				foreach (KeyValuePair<string, string[]> menu in needed)
				{
					MenuItem top = TopMenu(merged, menu.Key);
					Assert.NotNull(top);
					foreach (string text in menu.Value)
					{
						// Counts matching items that are enabled and visible: 0 means missing or
						// disabled, and 2 means the merge duplicated it. The message reports the
						// count.
						int enabled = 0;
						foreach (MenuItem item in top.MenuItems)
							if (item.Text.Replace("&", "") == text && item.Enabled && item.Visible)
								enabled++;
						Assert.True(enabled == 1, menu.Key + " > " + text + ": " + enabled + " enabled");
					}
				}
			}
			finally
			{
				// Closing the main window in finally also closes its MDI child viewer.
				Modal.Run(delegate { form.Close(); Application.DoEvents(); });
			}
		}
	}
}
