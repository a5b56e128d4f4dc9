// Stand-in for System.Data.OleDb.OleDbDataReader: reads the rows of a translated query from SQLite.
using System;
using Mono.Data.Sqlite;

namespace JetOleDb
{
	public class OleDbDataReader : IDisposable
	{
		#region Fields
		private SqliteCommand command;
		private SqliteDataReader reader;
		#endregion

		internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader)
		{
			this.command = command;
			this.reader = reader;
		}

		#region Reading
		public bool HasRows
		{
			get { return this.reader.HasRows; }
		}

		public bool Read()
		{
			return this.reader.Read();
		}

		public int GetOrdinal(string name)
		{
			return this.reader.GetOrdinal(name);
		}

		public bool IsDBNull(int ordinal)
		{
			return this.reader.IsDBNull(ordinal);
		}

		public string GetString(int ordinal)
		{
			return this.reader.GetString(ordinal);
		}

		/// <summary>Jet has no 64-bit integers: AutoNumber and Long values read as Int32.</summary>
		public int GetInt32(int ordinal)
		{
			return Convert.ToInt32(this.reader.GetValue(ordinal));
		}
		#endregion

		#region Closing
		/// <summary>Closes the reader; the connection stays open, as with OleDb.</summary>
		public void Close()
		{
			this.reader.Close();
			this.command.Dispose();
		}

		public void Dispose()
		{
			this.Close();
		}
		#endregion
	}
}
