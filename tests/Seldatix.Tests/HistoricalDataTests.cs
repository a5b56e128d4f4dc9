using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Seldatix.TestSupport;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>Historical data: import, export to Track3, database copy and replace.</summary>
	public class HistoricalDataTests
	{
		[Fact]
		public void ExportDataWritesTheControllersReadingsOnly()
		{
			TestDatabase.Create();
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
			File.Delete(file);

			Form form = new Torlelio.Seldatix.Forms.Export.ExportData(1);
			form.Show();
			Assert.Equal("Controller: North, Plant\\Tower 1", Find(form, "labelController").Text);
			Find(form, "textBoxFilePath").Text = file;
			List<string> seen = Modal.Run(delegate { ((Button)Find(form, "buttonExport")).PerformClick(); });
			form.Close();

			Assert.Equal(new string[] { "Export Data: 2 readings have been exported to " + file }, seen.ToArray());
			Assert.Equal(new string[] {
				"System,Controller,Test,Channel,Unit,Date,Value",
				"\"North, Plant\",Tower 1,pH Average,B,pH,2024-03-05 14:00:00,7.5",
				"\"North, Plant\",Tower 1,pH Average,B,pH,2024-03-05 14:15:00,7.25" }, File.ReadAllLines(file));
		}

		private static Control Find(Control parent, string name)
		{
			return parent.Controls.Find(name, true)[0];
		}

		private static void Execute(params string[] statements)
		{
			dbWrapper.DataAccessOleDbStyle db = new dbWrapper.DataAccessOleDbStyle();
			db.NewConnection();
			foreach (string sql in statements)
				Assert.True(db.ExecuteNonQuery(sql), sql);
			db.CloseConnection();
		}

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
