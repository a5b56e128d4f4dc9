// Stand-in for System.Data.OleDb.OleDbConnection with the Jet 4.0 provider: Mono has no OleDb, so
// the "Data Source" file of the Jet connection string is opened as a SQLite database through
// Mono.Data.Sqlite. Only the members the program calls are here.
using System;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;

namespace JetOleDb
{
	public class OleDbConnection : IDisposable
	{
		#region Fields
		private string connectionString = "";
		private SqliteConnection sqlite;
		#endregion

		#region Constructors
		public OleDbConnection()
		{
		}

		public OleDbConnection(string connectionString)
		{
			this.ConnectionString = connectionString;
		}
		#endregion

		#region Properties
		/// <summary>Like OleDb, the string cannot change while the connection is open.</summary>
		public string ConnectionString
		{
			get { return this.connectionString; }
			set
			{
				if (this.State != ConnectionState.Closed)
					throw new InvalidOperationException("Not allowed to change the 'ConnectionString' property while the connection (state=Open) is open.");
				this.connectionString = value ?? "";
			}
		}

		public ConnectionState State
		{
			get { return this.sqlite == null ? ConnectionState.Closed : this.sqlite.State; }
		}

		/// <summary>The open SQLite connection, for the commands of this stand-in.</summary>
		internal SqliteConnection Sqlite
		{
			get
			{
				if (this.State != ConnectionState.Open)
					throw new InvalidOperationException("The command requires an open and available Connection. The connection's current state is closed.");
				return this.sqlite;
			}
		}
		#endregion

		#region Open and close
		/// <summary>
		/// Opens the Data Source file. As on Jet, a missing file is an error (no empty database is
		/// made), and opening an open connection throws. Several connections may use the file at
		/// once: a busy timeout lets a writer wait for another instead of failing.
		/// </summary>
		public void Open()
		{
			if (this.State != ConnectionState.Closed)
				throw new InvalidOperationException("The connection is already open.");
			string path = DataSource(this.connectionString);
			if (path == null)
				throw new InvalidOperationException("The ConnectionString property has not been initialized.");
			if (!File.Exists(path))
				throw new FileNotFoundException("Could not find file '" + path + "'.", path);
			SqliteConnection connection = new SqliteConnection("Data Source=" + path + ";Version=3;FailIfMissing=True;Pooling=False");
			connection.Open();
			using (SqliteCommand pragma = new SqliteCommand("PRAGMA busy_timeout = 30000", connection))
				pragma.ExecuteNonQuery();
			this.sqlite = connection;
		}

		public void Close()
		{
			if (this.sqlite != null)
			{
				this.sqlite.Dispose();
				this.sqlite = null;
			}
		}

		public void Dispose()
		{
			this.Close();
		}

		/// <summary>
		/// The file named by "Data Source" in a Jet connection string ("Provider=...; Data
		/// Source=...;" with optional uid/pwd). Windows separators become this system's.
		/// </summary>
		private static string DataSource(string connectionString)
		{
			foreach (string part in connectionString.Split(';'))
			{
				int equals = part.IndexOf('=');
				if (equals < 0 || part.Substring(0, equals).Trim().ToLowerInvariant() != "data source")
					continue;
				string path = part.Substring(equals + 1).Trim().Trim('"');
				if (Path.DirectorySeparatorChar == '/')
					path = path.Replace('\\', '/');
				return path;
			}
			return null;
		}
		#endregion
	}
}
