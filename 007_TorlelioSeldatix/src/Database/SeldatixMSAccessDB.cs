/*
 * Works with the Access database through the inherited client: it reads and updates a controller's
 * last live-view path, lists the controllers, and passes historical data to a separate processor.
 * The reader and connection fields come from the base class and are shared by these calls. Each
 * call closes the connection in its finally block, so the next call opens it again. Errors are
 * shown in a message box and not thrown, so on failure callers get an empty string or a partial
 * list.
 */
using System;
using System.Collections;
using System.Data;
using JetOleDb;
using System.Windows.Forms;

using daldaTor.Data;
using Torlelio.Seldatix.Database;
using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Database
{
	/// <summary>
	/// database for the SeldatixForm 
	/// </summary>
	public class SeldatixMSAccessDB :MSAccessDatabaseClient
	{
		public SeldatixMSAccessDB(string databaseFilePath) :base(databaseFilePath)
		{

		}

		public void InsertControllerHistoricalData(int controllerID, DataSet histData)
		{
			// The processor is built from the same file path and uses its own access, not this
			// client's reader.
			MultiflexHistoricalDataProcessor mhistProcessor=new MultiflexHistoricalDataProcessor(databaseFilePath);	
			mhistProcessor.ProcessMultiflexHistoryFile(controllerID,histData,false);
		}

		public string ReadLastConnectedLiveViewPath(int controllerID)
		{	string sql="SELECT sLastLiveViewPath FROM tblController WHERE lControllerID="+controllerID.ToString();
			string result="";
			try
			{
				this.reader=this.ExecuteReader(sql);


				if(reader.HasRows)
				{
					reader.Read();
					if(!reader.IsDBNull(reader.GetOrdinal("sLastLiveViewPath")))
						result=reader.GetString(reader.GetOrdinal("sLastLiveViewPath"));
				}
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message+"\n\n"+ex.StackTrace, "Database Access Error");
			}
			finally
			{
				if (reader!=null)
				{
					reader.Close();
					this.oleDbConnection.Close();
				}
			}
			return result;
		}

		public void UpdateLastConnectedLiveViewPath(int controllerID, string path)
		{
			// OLE DB matches parameters to the ? placeholders by position, so the order of the Add
			// calls below must follow the SQL.
			string sql="UPDATE tblController SET sLastLiveViewPath=? WHERE lControllerID=?";
			try
			{
				OleDbCommand command=new OleDbCommand(sql,this.oleDbConnection);
				// A null path is stored as a database NULL, which ReadLastConnectedLiveViewPath
				// reads back as an empty string.
				command.Parameters.AddWithValue("@path",path==null?(object)DBNull.Value:path);
				command.Parameters.AddWithValue("@controllerID",controllerID);
				this.oleDbConnection.ConnectionString=this.ConnectionString;
				if(this.oleDbConnection.State!=ConnectionState.Open)
					this.oleDbConnection.Open();
				command.ExecuteNonQuery();
			
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message+"\n\n"+ex.StackTrace, "Database Access Error");
			}
			finally
			{
				if (this.oleDbConnection!=null)
					this.oleDbConnection.Close();
			}
		

		}

		public ArrayList GetControllers()
		{
            ArrayList result = new ArrayList();
			try
			{
				this.reader=this.ExecuteReader("SELECT * FROM tblController");
				if(reader.HasRows)
				{
					while(reader.Read())
					{

                        // Each row becomes a MultiflexM10Controller with only Name filled in, and
                        // a NULL name keeps the default.
                        Controller.Controller meteredController = new MultiflexM10Controller();
						
						if(!reader.IsDBNull(reader.GetOrdinal("sControllerName")))
							meteredController.Name=reader.GetString(reader.GetOrdinal("sControllerName"));
						result.Add(meteredController);
						
						
					}
				}
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.StackTrace,ex.Message);
			}
			finally
			{
				if (reader!=null)
				{
					reader.Close();
					this.oleDbConnection.Close();
				}
			}
			return result;
		}


        
    }
}
