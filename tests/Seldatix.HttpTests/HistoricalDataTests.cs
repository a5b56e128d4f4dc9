/*
 * Exercises the main program's historical-data paths against a fresh test database. It covers
 * importing a .txd directly and as a zipped .txz handed to Main, exporting one controller's
 * readings to CSV, saving and replacing the database file, and a direct download from the Aegis
 * simulator. Each test seeds rows with Execute and then drives a form, or a private static method
 * reached by reflection, inside Modal.Run. It compares the strings seen and the stored rows, which
 * Describe flattens to minute precision. ImportedReadings and ImportedMessage are shared by both
 * import tests, so the two paths must store identical rows and report identical text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Seldatix.TestSupport;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>Historical data: import, export to Track3, database copy and replace.</summary>
	public class HistoricalDataTests
	{
		/// <summary>
		/// Rows in ReadingsQuery's order, each as channel=test=time=value. The order is by channel,
		/// then test name, then time, which puts Maximum before Minimum; two sensor rows per test
		/// mean two records of channel A.
		/// </summary>
		private const string ImportedReadings = "1=Bleed=2024-03-05 14:00=3"
			+ " A=Conductivity Average=2024-03-05 14:00=1500 A=Conductivity Average=2024-03-05 14:15=1510"
			+ " A=Conductivity Maximum=2024-03-05 14:00=1600 A=Conductivity Maximum=2024-03-05 14:15=1620"
			+ " A=Conductivity Minimum=2024-03-05 14:00=1400 A=Conductivity Minimum=2024-03-05 14:15=1405"
			+ " O=Makeup=2024-03-05 14:00=12";
		/// <summary>
		/// The full ORDER BY makes the flattened string deterministic whatever order the rows were
		/// inserted in.
		/// </summary>
		private const string ReadingsQuery = "SELECT t.sChannel, t.sTestName, d.dtAdded, d.lTestData FROM tblTestData d INNER JOIN tblTest t ON d.lTestID = t.lTestID ORDER BY t.sChannel, t.sTestName, d.dtAdded";
		/// <summary>
		/// Carries the "\r\n" and the system\controller path exactly as the import reports them;
		/// both import tests require this one string and nothing else.
		/// </summary>
		private const string ImportedMessage = "Historical Data Import: Historical Data has been inserted into your local database successfully.\r\nThe data has been inserted into Multiflex M10\\Tower 1";

		[Fact]
		public void ImportingATxdStoresItOnceOnly()
		{
			TestDatabase.Create();
			// Another object first, so that the new controller's object ID differs from its controller ID.
			Execute("INSERT INTO tblObject (lObjectTypeID) VALUES (1)");
			// The .txd is taken from the repository, so both import tests read the same file.
			string file = TestDatabase.RepositoryFile("tests/Seldatix.HttpTests/Data/history.txd");
			// The same file is imported twice, and each time exactly one success message must
			// appear. Because ImportedReadings lists each reading once, the check after the loop
			// fails if the second pass added rows.
			for (int i = 0; i < 2; i++)
			{
				// What Data > Import Historical Data File does with the file chosen.
				List<string> seen = Modal.Run(delegate { typeof(Torlelio.Seldatix.Forms.SeldatixForm).GetMethod("ImportHistoricalDataFile", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { file }); });
				Assert.Equal(new string[] { ImportedMessage }, seen.ToArray());
			}
			// "=4=1=2": controller type 4, controller ID 1, and object ID 2, because the object
			// inserted first took ID 1.
			Assert.Equal("Multiflex M10\\Tower 1=4=1=2", Describe(Query("SELECT s.sSystemName + '\\' + c.sControllerName, c.lControllerTypeID, c.lControllerID, c.lObjectID FROM tblController c INNER JOIN tblSystem s ON c.lSystemID = s.lSystemID WHERE c.sSerialNumber = 'M00012345'")));
			// The relay channel 0 is stored as 1; a sensor's readings as average, maximum and minimum.
			Assert.Equal(ImportedReadings, Describe(Query(ReadingsQuery)));
			// Each reading names the controller's object as the one that added it.
			Assert.Equal("2", Describe(Query("SELECT DISTINCT lAddedByObjectID FROM tblTestData")));
		}

		[Fact]
		public void SeldatixWithATxzOnTheCommandLineImportsIt()
		{
			TestDatabase.Create();
			// A .txz as the AutoPoll mail attaches it: the .txd zipped.
			string txz = Path.Combine(Path.GetTempPath(), "seldatix-history-test.txz");
			// Disposing the ZipOutputStream at the end of the using block finishes the archive and
			// closes the file before Main opens it.
			using (ICSharpCode.SharpZipLib.Zip.ZipOutputStream zip = new ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(txz)))
			{
				// The entry is named like the original .txd, holding its bytes unchanged.
				zip.PutNextEntry(new ICSharpCode.SharpZipLib.Zip.ZipEntry("history.txd"));
				byte[] data = File.ReadAllBytes(TestDatabase.RepositoryFile("tests/Seldatix.HttpTests/Data/history.txd"));
				zip.Write(data, 0, data.Length);
			}
			// The thread's culture is saved here. Both cultures are put back in the finally block,
			// so whatever Main sets on this thread does not reach the asserts or later tests.
			System.Globalization.CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
			List<string> seen;
			try
			{
				// The .txz path is Main's only argument, as when the program is started with a
				// file.
				seen = Modal.Run(delegate { typeof(Torlelio.Seldatix.Forms.SeldatixForm).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { new string[] { txz } }); });
			}
			finally
			{
				System.Threading.Thread.CurrentThread.CurrentCulture = culture;
				System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
			}
			Assert.Equal(new string[] { ImportedMessage }, seen.ToArray());
			Assert.Equal(ImportedReadings, Describe(Query(ReadingsQuery)));
		}

		[Fact]
		public void ExportDataWritesTheControllersReadingsOnly()
		{
			TestDatabase.Create();
			// The seed covers the cases the export must handle. The system name holds a comma (CSV
			// quoting). Test 2 is inactive and deleted, and its reading of 99 must be left out.
			// Test 3 belongs to Tower 2, and its reading of 8 must be left out. Test 1's two rows
			// are inserted newest first.
			Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('North, Plant', 1)",
				"INSERT INTO tblController (lSystemID, sControllerName, bActive) VALUES (1, 'Tower 1', 1)",
				"INSERT INTO tblController (lSystemID, sControllerName, bActive) VALUES (1, 'Tower 2', 1)",
				"INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, bActive, bDeleted) VALUES (1, 'pH Average', 'B', 'pH', 1, 0)",
				"INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, bActive, bDeleted) VALUES (1, 'Old', 'C', 'gal', 0, 1)",
				"INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, bActive, bDeleted) VALUES (2, 'pH Average', 'B', 'pH', 1, 0)",
				"INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (1, 7.25, '2024-03-05 14:15:00')",
				"INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (1, 7.5, '2024-03-05 14:00:00')",
				"INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (2, 99, '2024-03-05 14:00:00')",
				"INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (3, 8, '2024-03-05 14:00:00')");
			string file = Path.Combine(Path.GetTempPath(), "seldatix-export-test.csv");
			// Deleting first means the file read at the end can only have come from this export;
			// File.Delete does not throw when the file is absent.
			File.Delete(file);

			// The form is opened for controller ID 1, Tower 1 of the seeded system.
			Form form = new Torlelio.Seldatix.Forms.Export.ExportData(1);
			form.Show();
			Assert.Equal("Controller: North, Plant\\Tower 1", Find(form, "labelController").Text);
			Find(form, "textBoxFilePath").Text = file;
			List<string> seen = Modal.Run(delegate { ((Button)Find(form, "buttonExport")).PerformClick(); });
			form.Close();

			// "2 readings": only test 1's rows are counted.
			Assert.Equal(new string[] { "Export Data: 2 readings have been exported to " + file }, seen.ToArray());
			// The comma-holding system name is quoted, and the rows come out in time order, 7.5
			// before 7.25, though they were inserted the other way round.
			Assert.Equal(new string[] {
				"System,Controller,Test,Channel,Unit,Date,Value",
				"\"North, Plant\",Tower 1,pH Average,B,pH,2024-03-05 14:00:00,7.5",
				"\"North, Plant\",Tower 1,pH Average,B,pH,2024-03-05 14:15:00,7.25" }, File.ReadAllLines(file));
		}

		[Fact]
		public void ExportingTheDatabaseSavesACopy()
		{
			TestDatabase.Create();
			Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('Exported', 1)");
			string copy = Path.Combine(Path.GetTempPath(), "seldatix-export-copy.mdb");
			File.Delete(copy);

			Form form = new Torlelio.Seldatix.Forms.Export.SaveCopyOfDatabase();
			form.Show();
			Find(form, "textBoxFilePath").Text = copy;
			List<string> seen = Modal.Run(delegate { ((Button)Find(form, "buttonCreate")).PerformClick(); });
			form.Close();

			Assert.Equal(new string[] { "Database Copy: You have successfully saved a copy of the Seldatix database at " + copy }, seen.ToArray());
			// The copy must match the working database file byte for byte.
			Assert.Equal(File.ReadAllBytes(TestDatabase.DefaultPath), File.ReadAllBytes(copy));
		}

		[Fact]
		public void ReplacingTheDatabaseFromAVersion1CopyEndsAtVersion36()
		{
			// The version-1 file is copied aside before TestDatabase.Create builds the working
			// database. That database is then marked with a 'Working' system so the two can be
			// told apart.
			string copy = Path.Combine(Path.GetTempPath(), "seldatix-v1-copy.mdb");
			File.Copy(TestDatabase.CreateFrom("tests/Seldatix.VbTests/Data/schema_base_v1.sql"), copy, true);
			TestDatabase.Create();
			Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('Working', 1)");
			// The backup lands in a folder on the desktop. It is deleted first so that File.Exists
			// later proves this run created it.
			string backup = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Seldatix Database Backup"), "seldatix.mdb");
			File.Delete(backup);

			// DBUpdater.exe is started from beside the program, whatever the current folder (a browse moves it).
			string directory = Environment.CurrentDirectory;
			// The current folder is moved away from the program's folder and restored in the
			// finally block, whatever happens.
			Environment.CurrentDirectory = Path.GetTempPath();
			Form form = new Torlelio.Seldatix.Forms.Export.SaveCopyOfDatabase();
			List<string> seen;
			try
			{
				form.Show();
				// No source file: the copy fails and the working database is put back.
				seen = Modal.Run(delegate { ((Button)Find(form, "btnReplaceDatabase")).PerformClick(); });
				// The assert message lists every box seen, so an unexpected sequence shows in the
				// failure.
				Assert.True(seen.Count == 1 && seen[0].StartsWith("Error moving database: "), string.Join(" | ", seen.ToArray()));
				Assert.Single(Query("SELECT lSystemID FROM tblSystem WHERE sSystemName = 'Working'").Rows);
				// After the failed copy there is no backup left on the desktop.
				Assert.False(File.Exists(backup));

				// With a source set, the same button now replaces the working database with the
				// version-1 copy.
				Find(form, "txtSourceDatabasePath").Text = copy;
				seen = Modal.Run(delegate { ((Button)Find(form, "btnReplaceDatabase")).PerformClick(); });
			}
			finally
			{
				Environment.CurrentDirectory = directory;
				form.Close();
			}
			// Three boxes come from the replace; the third is not matched, but it must still
			// appear.
			Assert.Equal(3, seen.Count);
			Assert.StartsWith("Replace Seldatix Database: You have successfully replaced", seen[0]);
			Assert.StartsWith("Run DBUpdater.exe: Seldatix needs to update", seen[1]);
			// The working database was moved to the backup folder.
			Assert.True(File.Exists(backup));

			// DBUpdater runs in its own process, and has finished when its success is reported.
			Assert.Equal(36, Convert.ToInt32(Query("SELECT MAX(lDBVersionNumber) AS v FROM tblDatabaseVersion").Rows[0]["v"]));
			// The 'Working' row has gone, which shows the working database was replaced rather
			// than updated in place.
			Assert.Empty(Query("SELECT lSystemID FROM tblSystem WHERE sSystemName = 'Working'").Rows);
		}

		[Fact]
		public void DirectDownloadImportsAnAegisReachedByTcpIp()
		{
			TestDatabase.Create();
			// The simulator starts before the controller is inserted, because its port goes into
			// sIPPort.
			using (AegisSimulator.Simulator simulator = AegisTests.StartSimulator())
			{
				Execute("INSERT INTO tblSystem (sSystemName, bActive) VALUES ('Plant', 1)",
					"INSERT INTO tblObject (lObjectTypeID) VALUES (2)",
					"INSERT INTO tblController (lObjectID, lSystemID, lControllerTypeID, sControllerName, lDefaultConnectMethodID, sIPAddress, sIPPort, bActive) VALUES (1, 1, 5, 'Tower 1', 2, '127.0.0.1', '" + simulator.Port + "', 1)");

				// With a single controller in the database, the form selects it at once, as the
				// assert on the combo box shows.
				Form form = new Torlelio.Seldatix.Data.QuickDownload();
				form.Show();
				Assert.Equal("Plant\\Tower 1", ((ComboBox)Find(form, "comboBoxController")).Text);
				Find(form, "textBoxPassword").Text = "aegis";
				List<string> seen = Modal.Run(delegate { ((Button)Find(form, "buttonDownload")).PerformClick(); });
				string status = Find(form, "labelStatus").Text;
				form.Close();

				// The assert message joins the boxes seen, so any extra box shows in a failure.
				Assert.True(seen.Count == 1, string.Join(" | ", seen.ToArray()));
				Assert.StartsWith("Historical Data Import: Historical Data has been inserted", seen[0]);
				Assert.Equal("The historical data of Plant\\Tower 1 has been downloaded.", status);
				// The same per-channel counts as a browser download, limited to controller 1.
				Assert.Equal("2=96 3=96 A=288 B=288 O=96", Describe(Query("SELECT t.sChannel, COUNT(*) FROM tblTestData d INNER JOIN tblTest t ON d.lTestID = t.lTestID WHERE t.lControllerID = 1 GROUP BY t.sChannel ORDER BY t.sChannel")));
				// the bleed and feed on-times are logged in seconds
				Assert.Equal("2=300 3=120", Describe(Query("SELECT t.sChannel, MAX(d.lTestData) FROM tblTestData d INNER JOIN tblTest t ON d.lTestID = t.lTestID WHERE t.sChannel IN ('2', '3') GROUP BY t.sChannel ORDER BY t.sChannel")));

				// a controller with no connection method gets the form's message, and the form stays
				Execute("UPDATE tblController SET lDefaultConnectMethodID = NULL");
				// A new form reads the controller again, now without a connect method. The form
				// must still be visible after its single error box.
				form = new Torlelio.Seldatix.Data.QuickDownload();
				form.Show();
				seen = Modal.Run(delegate { ((Button)Find(form, "buttonDownload")).PerformClick(); });
				Assert.True(form.Visible && seen.Count == 1 && seen[0].StartsWith("Direct Download Error: "), string.Join(" | ", seen.ToArray()));
				form.Close();
			}
		}

		/// <summary>
		/// Like the Describe in AegisTests, except that DateTime values are written as "yyyy-MM-dd
		/// HH:mm", so seconds are dropped to match the expected strings.
		/// </summary>
		private static string Describe(DataTable table)
		{
			List<string> rows = new List<string>();
			foreach (DataRow row in table.Rows)
				rows.Add(string.Join("=", Array.ConvertAll(row.ItemArray, delegate(object value) { return value is DateTime ? ((DateTime)value).ToString("yyyy-MM-dd HH:mm") : Convert.ToString(value); })));
			return string.Join(" ", rows.ToArray());
		}

		/// <summary>
		/// Searches nested children; [0] throws when no control has the name.
		/// </summary>
		private static Control Find(Control parent, string name)
		{
			return parent.Controls.Find(name, true)[0];
		}

		/// <summary>
		/// Each statement is asserted with its SQL as the message, all on one connection.
		/// </summary>
		private static void Execute(params string[] statements)
		{
			dbWrapper.DataAccessOleDbStyle db = new dbWrapper.DataAccessOleDbStyle();
			db.NewConnection();
			foreach (string sql in statements)
				Assert.True(db.ExecuteNonQuery(sql), sql);
			db.CloseConnection();
		}

		/// <summary>
		/// Fills the data set under the name "t" and closes the connection before the table is
		/// returned.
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
