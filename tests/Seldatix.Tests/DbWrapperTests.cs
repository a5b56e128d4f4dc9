/*
 * Drives DataAccessOleDbStyle against a freshly created test database, and each test calls
 * TestDatabase.Create first. Work runs inside Modal.Run so that boxes the wrapper shows are
 * collected. The first test expects no box and checks that Jet forms such as #date# literals,
 * yes/no, TOP, BETWEEN and @@IDENTITY give back typed .NET values. The second test checks that
 * failing SQL gives null or false, with one box per failure that names the query.
 */
using System;
using System.Collections.Generic;
using System.Data;
using dbWrapper;
using Seldatix.TestSupport;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>dbWrapper against the program's database, with the Jet SQL forms the program sends.</summary>
	public class DbWrapperTests
	{
		[Fact]
		public void RunsTheProgramsJetSqlAndReturnsJetTypes()
		{
			TestDatabase.Create();
			DataAccessOleDbStyle db = null;
			// The permission step has no ACLs to set under Mono: no message box.
			List<string> seen = Modal.Run(delegate { db = new DataAccessOleDbStyle(); });
			Assert.Empty(seen);

			// The date is sent as MM/dd/yyyy HH:mm:ss between # signs and must read back equal,
			// down to the second.
			DateTime start = new DateTime(2024, 1, 2, 15, 4, 5);
			DataSet identity = null;
			DataSet first = null;
			seen = Modal.Run(delegate
			{
				db.NewConnection();
				// As AutoPollAlarmsSetup writes it: a #date# literal, yes/no, then @@IDENTITY on the same wrapper.
				Assert.True(db.ExecuteNonQuery("INSERT INTO tblAutoPoll (lControllerID, dtStartDate, bActive, bGetDataHistory) VALUES (7, #" + start.ToString("MM/dd/yyyy HH:mm:ss") + "#, yes, no)"));
				// @@IDENTITY is asked on the same open connection straight after the insert, so it
				// gives that row's id.
				identity = db.QueryWithDataset("SELECT @@IDENTITY AS NewAutoPollID FROM tblAutoPoll;", "tID");
				// This second row's date lies outside the BETWEEN range, so TOP 1 with ORDER BY
				// DESC must still pick the first row and not this newer one.
				db.ExecuteNonQuery("INSERT INTO tblAutoPoll (lControllerID, dtStartDate) VALUES (8, #2023-05-06 07:08:09#)");
				first = db.QueryWithDataset("SELECT TOP 1 lAutoPollID, lControllerID, dtStartDate, bActive, bGetDataHistory, bEmailOut FROM tblAutoPoll WHERE dtStartDate BETWEEN #1/1/2024# AND #1/3/2024# ORDER BY lAutoPollID DESC", "tAutoPoll");
				db.CloseConnection();
			});
			Assert.Empty(seen);

			object newID = identity.Tables["tID"].Rows[0]["NewAutoPollID"];
			// The id comes back as an int.
			Assert.IsType<int>(newID);
			DataTable table = first.Tables["tAutoPoll"];
			Assert.Single(table.Rows);
			DataRow row = table.Rows[0];
			Assert.Equal(newID, row["lAutoPollID"]);
			Assert.Equal(7, row["lControllerID"]);
			Assert.Equal(start, row["dtStartDate"]);
			Assert.Equal(true, row["bActive"]);
			Assert.Equal(false, row["bGetDataHistory"]);
			// bEmailOut was never given in the insert, and it reads as false.
			Assert.Equal(false, row["bEmailOut"]);
		}

		[Fact]
		public void FailingSqlReturnsNullOrFalseAndShowsTheQuery()
		{
			TestDatabase.Create();
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			// result starts non-null and executed starts true, so the null and false checks show
			// that the calls set them.
			DataSet result = new DataSet();
			bool executed = true;
			List<string> seen = Modal.Run(delegate
			{
				db.NewConnection();
				result = db.QueryWithDataset("SELECT nothing FROM tblMissing", "t");
				executed = db.ExecuteNonQuery("UPDATE tblMissing SET a = 1");
				db.CloseConnection();
			});
			Assert.Null(result);
			Assert.False(executed);
			// There is one box per failing call, in call order, and each begins with the method
			// name and the query.
			Assert.Equal(2, seen.Count);
			Assert.StartsWith("DBWrapper - QueryWithDataset: query = SELECT nothing FROM tblMissing", seen[0]);
			Assert.StartsWith("DBWrapper - ExecuteNonQuery: query = UPDATE tblMissing SET a = 1", seen[1]);
		}
	}
}
