// Stand-in for System.Data.OleDb.OleDbDataAdapter: fills a DataSet from the select command, with
// the column types OleDb gives on Jet (Jet has no 64-bit integers: SQLite's Int64 becomes Int32).
using System;
using System.Data;
using Mono.Data.Sqlite;

namespace JetOleDb
{
	public class OleDbDataAdapter : IDisposable
	{
		public OleDbDataAdapter()
		{
		}

		public OleDbDataAdapter(OleDbCommand selectCommand)
		{
			this.SelectCommand = selectCommand;
		}

		public OleDbCommand SelectCommand { get; set; }

		/// <summary>
		/// Adds the result as a table named srcTable to the DataSet and returns its row count. A
		/// closed connection is opened for the fill and closed again; an open one stays open.
		/// </summary>
		public int Fill(DataSet dataSet, string srcTable)
		{
			OleDbConnection connection = this.SelectCommand.Connection;
			bool wasClosed = connection != null && connection.State == ConnectionState.Closed;
			if (wasClosed)
				connection.Open();
			try
			{
				DataTable raw = new DataTable();
				using (SqliteCommand command = this.SelectCommand.CreateSqliteCommand())
				using (SqliteDataAdapter adapter = new SqliteDataAdapter(command))
					adapter.Fill(raw);

				DataTable table = raw.Clone();
				table.TableName = srcTable;
				foreach (DataColumn column in table.Columns)
				{
					if (column.DataType == typeof(long))
						column.DataType = typeof(int);
				}
				foreach (DataRow row in raw.Rows)
					table.Rows.Add(row.ItemArray);
				table.AcceptChanges();
				// A statement that returns no columns (an INSERT, say) adds no table, as with OleDb.
				if (table.Columns.Count > 0)
					dataSet.Tables.Add(table);
				return table.Rows.Count;
			}
			finally
			{
				if (wasClosed)
					connection.Close();
			}
		}

		public void Dispose()
		{
		}
	}
}
