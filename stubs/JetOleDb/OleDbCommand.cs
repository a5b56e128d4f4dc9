// Stand-in for System.Data.OleDb.OleDbCommand: runs the Jet SQL the program sends, translated to
// SQLite (see JetSql), on the stand-in connection. "?" parameters bind by position, as on OleDb.
using System;
using System.Data;
using Mono.Data.Sqlite;

namespace JetOleDb
{
	public class OleDbCommand : IDisposable
	{
		#region Fields
		private OleDbParameterCollection parameters = new OleDbParameterCollection();
		#endregion

		#region Constructors
		public OleDbCommand()
		{
			this.CommandType = CommandType.Text;
		}

		public OleDbCommand(string cmdText, OleDbConnection connection) : this()
		{
			this.CommandText = cmdText;
			this.Connection = connection;
		}
		#endregion

		#region Properties
		public string CommandText { get; set; }

		public CommandType CommandType { get; set; }

		public OleDbConnection Connection { get; set; }

		public OleDbParameterCollection Parameters
		{
			get { return this.parameters; }
		}
		#endregion

		#region Execution
		public int ExecuteNonQuery()
		{
			using (SqliteCommand command = this.CreateSqliteCommand())
				return command.ExecuteNonQuery();
		}

		public OleDbDataReader ExecuteReader()
		{
			SqliteCommand command = this.CreateSqliteCommand();
			return new OleDbDataReader(command, command.ExecuteReader());
		}

		/// <summary>The translated command on the open connection, with the parameters in order.</summary>
		internal SqliteCommand CreateSqliteCommand()
		{
			if (this.Connection == null)
				throw new InvalidOperationException("Connection property has not been initialized.");
			SqliteCommand command = new SqliteCommand(JetSql.Translate(this.CommandText), this.Connection.Sqlite);
			foreach (OleDbParameter parameter in this.parameters)
				command.Parameters.Add(new SqliteParameter { Value = parameter.Value ?? DBNull.Value });
			return command;
		}

		public void Dispose()
		{
		}
		#endregion
	}
}
