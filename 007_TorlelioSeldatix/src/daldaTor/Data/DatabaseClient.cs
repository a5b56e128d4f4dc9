/*
 * Provides a minimal client for an OLE DB Access database file: a base class holding credentials,
 * and an abstract subclass that builds a connection string from the file path and optional login
 * and runs SQL text on one shared connection and command. Each Execute method sets the connection
 * string again before opening, so a DatabasePath change takes effect on the next call. Errors are
 * shown in a message box instead of being thrown, so callers get a null or earlier reader, or -1
 * for GetLastInsert, on failure.
 */
using System;
using System.Data;
using JetOleDb;
using System.Windows.Forms;

namespace daldaTor.Data
{
    /// <summary>
    /// The base client only stores credentials; its connection string is null until a subclass
    /// overrides it.
    /// </summary>
    public class DatabaseClient
    {
        protected string login;
        protected string password;
        protected string connectionString;

        public DatabaseClient()
        {
        }
        public string Login
        {
            get { return login; }
        }
        public string Password
        {
            get { return password; }
        }
        public virtual string ConnectionString
        {
            get { return null; }
        }
    }// end void class

    /// <summary>
    /// Subclasses share one OleDbConnection, one command and one reader field, so the methods are
    /// meant to be called one at a time.
    /// </summary>
    public abstract class MSAccessDatabaseClient : DatabaseClient
    {

        protected OleDbConnection oleDbConnection;
        protected OleDbCommand oleDbCommand;
        protected OleDbDataReader reader;
        protected string commandText;
        protected string databaseFilePath;

        /// <summary>
        /// The connection object exists from construction; its connection string is filled in on
        /// each Execute call.
        /// </summary>
        public MSAccessDatabaseClient()
        {
            oleDbConnection = new OleDbConnection();         
        }
        public MSAccessDatabaseClient(string databaseFilePath)
            : this()
        {
            this.databaseFilePath = databaseFilePath;
        }
        public MSAccessDatabaseClient(string databaseFilePath, string login, string password)
            : this(databaseFilePath)
        {
            this.login = login;
            this.password = password;
        }
        /// <summary>
        /// Write-only; it updates the current command only if one has already been created.
        /// </summary>
        public string CommandText
        {
            set
            {
                commandText = value;
                if (this.oleDbCommand != null)
                {
                    this.oleDbCommand.CommandText = value;
                }
            }
        }//end void

        public string DatabasePath
        {
            set { databaseFilePath = value; }
        }
        public override string ConnectionString
        {
            get
            {
                // Rebuilt on every read from the current path, e.g. a path of "db.mdb" gives the
                // provider string followed by "Data Source=db.mdb;".
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" +
                    "Data Source=" + databaseFilePath + ";";
                // Credentials are appended if either login or password is set, even when the other
                // is null, which then adds an empty value.
                if (login != null || password != null)
                {
                    connectionString += ";uid=" + login + ";pwd=" + password + ";";
                }
                return connectionString;
            }
        }// end void method ConnectionString
        /// <summary>
        /// Leaves the connection open, since the returned reader reads through it; the caller has
        /// to close the reader and connection before the next Open on this connection.
        /// </summary>
        public OleDbDataReader ExecuteReader(string sqlText)
        {
            // set the connection string
            oleDbConnection.ConnectionString = this.ConnectionString;
            // create the OleDb command object
            this.oleDbCommand = new OleDbCommand(sqlText, oleDbConnection);
            // try fire this puppy
            try
            {
                
                oleDbConnection.Open();
                this.reader = oleDbCommand.ExecuteReader();
            }
            catch (Exception ex)
            {
                // After a failure, the method returns whatever reader the field still holds from
                // an earlier call, or null if there was none.
                MessageBox.Show(ex.Message + "\n\n" + ex.StackTrace, "Error");
            }
            // return the reader
            return this.reader;
        }// end of method ExecuteReader
        public void ExecuteNonQuery(string sqlText)
        {
            // set the connection string
            oleDbConnection.ConnectionString = this.ConnectionString;
            // create the OleDb command object
            this.oleDbCommand = new OleDbCommand(sqlText, oleDbConnection);
            // try fire this puppy
            try
            {
                oleDbConnection.Open();
                oleDbCommand.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                // Unlike ExecuteReader, the caption here is the error message and the body is the
                // stack trace.
                MessageBox.Show(ex.StackTrace, ex.Message);
            }
            finally
            {
                // Closing in finally frees the shared connection for the next call, even after an
                // error.
                oleDbConnection.Close();
            }
        }// end of method ExecuteNonQuery
        /// <summary>
        /// Returns the highest ID in the table by sorting descending and taking one row, or -1 when
        /// the table is empty or the query fails.
        /// </summary>
        public int GetLastInsert(string tableName)
        {
            int lastInsert = -1;
            // Wraps the name in brackets and doubles any closing bracket, e.g. Order]s becomes
            // [Order]]s]; a name that already starts with "[" is used as given.
            string safeTableName = (tableName == null || tableName.StartsWith("["))
                ? tableName
                : "[" + tableName.Replace("]", "]]") + "]";
            string sqlText = "SELECT TOP 1 " + "ID" + " FROM " + safeTableName +
                " ORDER BY " + "ID" + " Desc";

            // set the connection string
            oleDbConnection.ConnectionString = this.ConnectionString;
            if (oleDbCommand != null)
            {
                oleDbCommand.CommandText = sqlText;
            }
            // create the OleDb command object
            this.oleDbCommand = new OleDbCommand(sqlText, oleDbConnection);
            // try fire this puppy
            try
            {
                oleDbConnection.Open();
                this.reader = oleDbCommand.ExecuteReader();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\n\n" + ex.StackTrace, "Error");
            }
            // get the last insert id
            try
            {
                // The reader is null when Open or the query failed, which leaves lastInsert at -1.
                if (reader != null && reader.HasRows)
                {
                    this.reader.Read();
                    // GetInt32 requires the ID column to be a 32-bit integer; another type throws
                    // InvalidCastException.
                    lastInsert = reader.GetInt32(reader.GetOrdinal("ID"));
                }
            }
            finally
            {
                // The reader and connection are closed in every case, so the next Open succeeds.
                if (reader != null)
                {
                    this.reader.Close();
                }
                oleDbConnection.Close();
            }
            // return the id
            return lastInsert;
        }// end method GetLastInsert()
    }// end void class 
} //end ladder data namespace
