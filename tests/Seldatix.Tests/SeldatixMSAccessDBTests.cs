using System.Collections.Generic;
using dbWrapper;
using Seldatix.TestSupport;
using Torlelio.Seldatix.Database;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>The main window's database client: the Live View file remembered per controller.</summary>
	public class SeldatixMSAccessDBTests
	{
		/// <summary>
		/// Change LiveView stores the path on a fresh client (its parameterised UPDATE), and the next
		/// connect reads it back; characters that Jet SQL treats specially pass as they are.
		/// </summary>
		[Fact]
		public void StoresAndReadsTheLastLiveViewPath()
		{
			string path = TestDatabase.Create();
			DataAccessOleDbStyle db = new DataAccessOleDbStyle();
			db.NewConnection();
			Assert.True(db.ExecuteNonQuery("INSERT INTO tblController (lControllerID, sControllerName) VALUES (3, 'Tower')"));
			db.CloseConnection();

			string stored = null;
			List<string> seen = Modal.Run(delegate
			{
				new SeldatixMSAccessDB(path).UpdateLastConnectedLiveViewPath(3, "/views/it's #1.txv");
				stored = new SeldatixMSAccessDB(path).ReadLastConnectedLiveViewPath(3);
			});

			Assert.Empty(seen);
			Assert.Equal("/views/it's #1.txv", stored);
		}
	}
}
