using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
namespace dbWrapper
{

	public class DataAccessOleDbStyle
	{

		/// <summary>
		/// Grants the current Windows user an Allow FullControl rule on the file. On a platform
		/// without file ACLs the step is skipped quietly. Any other failure, including a missing
		/// file or lacking rights to change the ACL, only shows a message box and is not rethrown.
		/// </summary>
		private void SetDatabasePermissions(string pathToFile)
		{
			try
			{
				// Get a FileSecurity object that represents the
				// current security settings.
				System.Security.AccessControl.FileSecurity fSecurity = System.IO.File.GetAccessControl(pathToFile);

				// Get the ACE's
				System.Security.AccessControl.AuthorizationRuleCollection aceCollect;
				// The collection includes explicit and inherited rules, resolved to account names,
				// and is read here but never used afterward.
				aceCollect = fSecurity.GetAccessRules(true, true, typeof(System.Security.Principal.NTAccount));

				// Set the appropriate ACE's to the file.
				System.Security.Principal.WindowsIdentity wi = System.Security.Principal.WindowsIdentity.GetCurrent();
				System.Security.AccessControl.FileSystemAccessRule ace = new System.Security.AccessControl.FileSystemAccessRule(wi.Name, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow);
				// AddAccessRule merges with an existing Allow rule for the same account rather
				// than duplicating it. Nothing reaches disk until SetAccessControl runs.
				fSecurity.AddAccessRule(ace);

				// Set the access control on the file
				System.IO.File.SetAccessControl(pathToFile, fSecurity);
			}
			catch (PlatformNotSupportedException)
			{
				// No file ACLs on this platform (Mono): there are no permissions to set.
			}
			catch (Exception ex)
			{
				MessageBox.Show("Seldatix detected that the current user does not have Write access to the Seldatix database.\r\nTo give the current user Write access, you must login to Windows as an Administrator, then go to " + pathToFile + " and set the Security Permissions " + "to 'Full Control' for the user.\r\nFor a video demo, search (Google) the Internet with the search terms 'Seldatix Database Permissions'.");
			}
		}
		/// <summary>
		/// Formats one rule as four lines (account, type, rights, inherited) for display.
		/// </summary>
		private string GetAceInformation(System.Security.AccessControl.FileSystemAccessRule ace)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			string raw = string.Format("Account: {0}", ace.IdentityReference.Value);
			sb.AppendLine(raw);
			raw = string.Format("Type: {0}", ace.AccessControlType);
			sb.AppendLine(raw);
			raw = string.Format("Rights: {0}", ace.FileSystemRights);
			sb.AppendLine(raw);
			raw = string.Format("Inherited ACE: {0}", ace.IsInherited);
			sb.AppendLine(raw);
			return sb.ToString();
		}

		/// <summary>
		/// One connection is shared by every call and stays open between calls until
		/// CloseConnection is called.
		/// </summary>
		JetOleDb.OleDbConnection con;
		private string dbPath;
		/// <summary>
		/// Counts successful opens minus closes, so it shows whether the shared connection is
		/// believed open.
		/// </summary>
		public int connectionCount;
		public bool Verbose;
		public bool Silent;

		/// <summary>
		/// Fills a new DataSet under strTableName. On any error it returns null, never throws, and
		/// leaves the connection open. Values are bound in order to the query's ? placeholders.
		/// </summary>
		public System.Data.DataSet QueryWithDataset(string strSqlQuery, string strTableName, params object[] values)
		{

			JetOleDb.OleDbDataAdapter adapter = new JetOleDb.OleDbDataAdapter();
			System.Data.DataSet ds = new System.Data.DataSet();

			JetOleDb.OleDbCommand comSQL = new JetOleDb.OleDbCommand();
			comSQL.CommandType = System.Data.CommandType.Text;
			comSQL.Connection = con;
			comSQL.CommandText = strSqlQuery;
			foreach (object value in values) comSQL.Parameters.AddWithValue("?", value ?? DBNull.Value);

			try
			{
				OpenConnection();
				adapter.SelectCommand = comSQL;
				// Fill leaves the connection's state as it found it, and OpenConnection has
				// already opened it, so it stays open afterwards.
				adapter.Fill(ds, strTableName);
				return ds;
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						string strMsg = "query = " + strSqlQuery + "\r\n" + "Table = " + strTableName + "\r\n";
						strMsg += ex.ToString();
						Interaction.MsgBox(strMsg, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - QueryWithDataset");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return null;
			}
			finally
			{
				// Nulling these locals does not dispose anything. The DataSet already returned is
				// unaffected.
				adapter = null;
				comSQL = null;
				ds = null;
			}
		}
		/// <summary>
		/// Returns true only when the command ran without an exception. The count of affected rows
		/// is discarded. Values are bound in order to the command's ? placeholders (null as Null).
		/// </summary>
		public bool ExecuteNonQuery(string strSql, params object[] values)
		{

			JetOleDb.OleDbCommand comSQL = new JetOleDb.OleDbCommand();
			comSQL.CommandType = System.Data.CommandType.Text;
			comSQL.Connection = con;
			comSQL.CommandText = strSql;
			foreach (object value in values) comSQL.Parameters.AddWithValue("?", value ?? DBNull.Value);

			try
			{
				// The result of OpenConnection is ignored here. If it fails, ExecuteNonQuery
				// throws and the catch below reports a second time.
				OpenConnection();
				comSQL.ExecuteNonQuery();
				return true;
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						string strMsg = "query = " + strSql + "\r\n";
						strMsg += ex.ToString();
						Interaction.MsgBox(strMsg, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - ExecuteNonQuery");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return false;
			}
			finally
			{
				comSQL = null;
			}

		}
		/// <summary>
		/// Opening is skipped unless the state is other than Open. A connection in another state
		/// such as Connecting or Broken still gets Open called.
		/// </summary>
		private bool OpenConnection()
		{

			try
			{
				if (con.State != System.Data.ConnectionState.Open)
				{
					con.Open();
					connectionCount++;
				}
				return true;
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - OpenConnection");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return false;
			}
		}
		/// <summary>
		/// The count is decremented even when the connection was already closed, since Close does
		/// not throw then, so it can go below zero.
		/// </summary>
		public bool CloseConnection()
		{
			try
			{
				con.Close();
				connectionCount--;
				return true;
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - CloseConnection");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return false;
			}
		}
		public bool NewConnection(string strConnectionString)
		{
			try
			{
				// Setting ConnectionString while the connection is open throws, which lands in the
				// catch and returns false.
				con.ConnectionString = strConnectionString;
				return OpenConnection();
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						string strMsg = "ConnectionString = " + strConnectionString + "\r\n";
						strMsg += ex.ToString();
						Interaction.MsgBox(strMsg, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - NewConnection(string)");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return false;
			}
		}
		public static void Main()
		{
		}
		/// <summary>
		/// Builds a Jet 4.0 connection string from dbPath. If the connection is not Closed, the
		/// existing string is kept and only OpenConnection runs.
		/// </summary>
		public bool NewConnection()
		{

			string strConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=";

			try
			{
				strConnectionString += dbPath;
				if (con.State == System.Data.ConnectionState.Closed)
				{
					con.ConnectionString = strConnectionString;
				}
			}
			catch (Exception ex)
			{
				if (!Silent)
				{
					if (Verbose)
					{
						Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "DBWrapper - NewConnection()");
					}
					else
					{
						Interaction.MsgBox(ex.ToString());
					}
				}
				return false;
			}
			return OpenConnection();
		}
		public string Version()
		{
			return "DBWrapper 5/19/2005";
		}

		/// <summary>
		/// Doubles single quotes so text can sit inside a quoted SQL literal, so O'Brien becomes
		/// O''Brien. Passing null throws.
		/// </summary>
		public string CleanSqlString(string strUnClean)
		{
			return strUnClean.Replace("'", "''");
		}

		/// <summary>
		/// Uses the common application data folder and changes the database file's permissions as
		/// part of construction.
		/// </summary>
		public DataAccessOleDbStyle()
		{
			con = new JetOleDb.OleDbConnection();
			connectionCount = 0;
			Verbose = true;
			Silent = false;

			// path to Seldatix database
			string tsCommonAppDataDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
			string tsDbPath = System.IO.Path.Combine(tsCommonAppDataDir, "Torlelio\\Seldatix\\Data\\seldatix.mdb");
			dbPath = tsDbPath;

			// Set the Seldatix database permissions
			SetDatabasePermissions(dbPath);
		}

		/// <summary>
		/// This overload skips the permission change, and the caller's path is used as given.
		/// </summary>
		public DataAccessOleDbStyle(string dbPath)
		{
			con = new JetOleDb.OleDbConnection();
			connectionCount = 0;
			Verbose = true;
			Silent = false;
			this.dbPath = dbPath;
		}
	}
}
