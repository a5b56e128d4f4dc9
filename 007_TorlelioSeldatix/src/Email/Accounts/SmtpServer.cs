/*
 * Loads, saves, tests and sends mail through SMTP account settings held in the tblEMailConfig
 * table. The constructor reads the table into this instance's fields, and SendEmail then uses
 * those fields, while Add, Update and TestServerSettings work on the values of another instance
 * passed in. Each database method opens a connection and closes it in finally. Both SendEmail
 * overloads and the test share one Smtp component: they set its properties, connect and send, then
 * disconnect in finally. The attachment overload writes the poll result's historical data as XML,
 * zips it, builds a two-part MIME message and deletes its temp files afterwards.
 */
using System;
using System.IO;
using System.Collections;
using System.Data;
using dbWrapper;
using nsoftware.IPWorks;
using ICSharpCode.SharpZipLib.Zip;
namespace Torlelio.Seldatix.Email.Accounts
{
	public class SmtpServer
	{
		/// <summary>
		/// Primary key of the loaded row; a value of zero or less marks settings not yet stored,
		/// which AddServerConfiguration turns into an INSERT.
		/// </summary>
		private int emailConfigID;
		private string smtpServerAddress;
		private string emailAddress;
		private string userName;
		private string password;
		private bool enabled;
		private int smtpServerPort;
		private string name;
        private string attachment;
		private DataAccessOleDbStyle database = new DataAccessOleDbStyle();
		/// <summary>
		/// Shared by TestServerSettings and both SendEmail overloads, so properties set by one call
		/// stay on the component until a later call overwrites or resets them.
		/// </summary>
		private nsoftware.IPWorks.Smtp smtp1 = new nsoftware.IPWorks.Smtp();
		private nsoftware.IPWorks.Mime mime1 = new nsoftware.IPWorks.Mime();
		
		public SmtpServer()
		{
			// Fills the fields from the database; on failure the error goes to the console and the
			// fields keep whatever was read before the exception.
			GetServerConfiguration();
			
		}
		public string Attachment
        {
            set
            {
                attachment = value;
            }
            get
            {
                return attachment;
            }
        }
	
		public int EmailConfigID
		{
			get{
				return emailConfigID;
			}
		
		}
		public string SmtpServerAddress
		{
			set{
				smtpServerAddress = value;
			}
			get{
				return smtpServerAddress;
			}
		}

		public string EmailAddress
		{
			set{
				emailAddress = value;
			}
			get{
				return emailAddress;
			}
		}


		public string Name
		{
			set{
				name = value;
			}
			get{
				return name;
			}
		}
		
		public string UserName
		{
			set{
				userName= value;
			}
			get{
				return userName;
			}
			}
		
		public string Password
		{
			set{
				password= value;
			}
			get{
				return password;
			}
			}	
		
		public bool Enabled
		{
			set{
				enabled = value;
			}
			get{
				return enabled;
			}
		}
		
		public int SmtpServerPort
		{
			set{
				smtpServerPort = value;
			}
			get{
				return smtpServerPort;
			}

		}
		/// <summary>
		/// Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
		/// becomes O''Neil; null yields an empty literal.
		/// </summary>
		private static string EscapeSql(string value)
		{
			if (value == null)
				return String.Empty;
			return value.Replace("'", "''");
		}
		/// <summary>
		/// Used in finally blocks: null is skipped, and IO or access errors are ignored so cleanup
		/// does not replace the send result.
		/// </summary>
		private static void DeleteTempFile(string file)
		{
			try
			{
				if (file != null)
					File.Delete(file);
			}
			catch (IOException) { }
			catch (UnauthorizedAccessException) { }
		}
		private SmtpServer GetServerConfiguration()
		{
			bool error;
			error = false;
			
			try
			{
				database.NewConnection();
				string query = "SELECT * FROM tblEMailConfig";
				DataSet ds = database.QueryWithDataset(query,"EmailConfig");
				// Every row overwrites the same fields, so with several rows the last one read
				// wins; with no rows the fields stay unset.
				foreach(DataRow row in ds.Tables[0].Rows)
				{
					emailAddress = Convert.ToString(row["sEMailAddress"]);
					// A null ID and a null enabled flag fall back to 0 and false; the port has no
					// such guard, so a null port throws and the whole load fails.
					emailConfigID= (row["lEMailConfigID"] == DBNull.Value) ? 0 : Convert.ToInt32(row["lEMailConfigID"]);
					enabled = (row["bEnabled"] == DBNull.Value) ? false : Convert.ToBoolean(row["bEnabled"]);
					password = Convert.ToString(row["sPassword"]);
					smtpServerAddress = Convert.ToString(row["sSMTPServerAddress"]);
					smtpServerPort = Convert.ToInt32(row["lSmtpServerPort"]);
					userName = Convert.ToString(row["sUserName"]);
					name = Convert.ToString(row["sName"]);
				}
			}
			catch(Exception err)
			{
				Console.WriteLine("An error occurred trying to retrieve the SMTP Server settings.\r\n\r\n" + err.ToString());
				error = true;
			}
			finally
			{
				database.CloseConnection();
			}
			// The constructor and GetServerSettings ignore this return value, so a failed load is
			// only visible on the console.
			if(error)
				return null;
			else
				return this;
			
		}
		private bool AddServerConfiguration(SmtpServer server)
		{
            bool success = true;

			//if the ID is less than or equal to zero we are adding a new record, if not we are 
			//updating the record associated with this ID
			if(server.emailConfigID <=0)
			{
				try
				{
					database.NewConnection();
					// The boolean is concatenated in its string form, True or False, and the port
					// as a bare number.
					string query = "INSERT INTO tblEMailConfig (sSMTPServerAddress,sEMailAddress,sUserName,sPassword,bEnabled,sName,lSmtpServerPort)";
					query += " VALUES (";
					query = query + "'" + EscapeSql(server.smtpServerAddress) + "',";
					query = query + "'" + EscapeSql(server.emailAddress) + "',";
					query = query + "'" + EscapeSql(server.userName) + "',";
					query = query + "'" + EscapeSql(server.password) + "',";
					query = query + server.enabled + ",";
					query = query + "'" + EscapeSql(server.name) + "',";
					query = query + server.smtpServerPort;
					query +=")";

					database.ExecuteNonQuery(query);
				}
				catch
                {
                    success = false;
				}
				finally
				{
					database.CloseConnection();
				}
			}
            else
            {
                // An existing ID is handed to the update, whose result becomes this method's
                // result.
                if (UpdateServerConfiguration(server))
                {
                    success = true;
                }
                else
                {
                    success = false;
                }
            }
            return success;
		}
		private bool UpdateServerConfiguration(SmtpServer server)
		{
			bool success = true;

			try
			{
				string query = "UPDATE tblEMailConfig";
				query = query + " SET sSMTPServerAddress = '" + EscapeSql(server.smtpServerAddress) + "',";
				query = query + " sEMailAddress = '" + EscapeSql(server.emailAddress) + "',";
				query = query + " sUserName = '" + EscapeSql(server.userName) + "',";
				query = query + " sName = '" + EscapeSql(server.name) + "',";
				query = query + " sPassword = '" + EscapeSql(server.password) + "'," + " bEnabled = " + server.enabled + ",";
				query = query + " lSmtpServerPort = " + server.smtpServerPort;
				// Failure is reported only through exceptions; the number of rows changed is not
				// checked.
				query = query + " WHERE lEMailConfigID = " + server.emailConfigID;
				
				// The connection opens only after the query text is built, but CloseConnection
				// still runs in finally either way.
				database.NewConnection();
				database.ExecuteNonQuery(query);
			
			}
			catch
			{
				success = false;

			}
			finally
			{
				database.CloseConnection();
			}
			return success;
		}

		/// <summary>
		/// Inserts or updates depending on the passed object's ID; the saved values are not
		/// reloaded into this instance.
		/// </summary>
		public bool Add(SmtpServer server)
		{
			if(AddServerConfiguration(server))
				return true;
			else
				return false;

		}
		public bool Update(SmtpServer server)
		{
			if(UpdateServerConfiguration(server))
				return true;
			else
				return false;

		}
	/// <summary>
	/// this function tests the server settings entered by the user rather than those saved in the database by passing the server object to it.
	/// Note, this will not affect the saved database settings
	/// </summary>
		public bool TestServerSettings(SmtpServer server)

		{
            bool success = true;
			try
			{
                
				// Credentials are copied even when empty, and the test message goes from the
				// account's address to the same address.
				smtp1.Password = server.Password;
				smtp1.User = server.UserName;
				smtp1.MailPort = server.SmtpServerPort;
				smtp1.Timeout = 10;
				smtp1.MailServer = server.SmtpServerAddress;
				smtp1.From = server.EmailAddress;
                smtp1.SendTo = server.EmailAddress;
				smtp1.Subject = "Seldatix Test Message";
				smtp1.MessageText = "This is an e-mail message sent automatically by Seldatix's SMTP Manager while testing the settings for your SMTP account";
				smtp1.Connect();
				smtp1.Send();
			}
			catch(nsoftware.IPWorks.IPWorksException err)
			{
				Console.WriteLine(err.ToString());
				success = false;
			}
			catch(Exception err)
			{
				Console.WriteLine(err.ToString());
				success = false;
			}
			finally
			{
				// Runs even when Connect failed.
				smtp1.Disconnect();
			}
			return success;
			
		}
		public bool SendEmail(ArrayList sendTo, string subject, string message, Torlelio.Seldatix.AutoPolling.Result autoPollResult,string fileName)
		{
			bool success = true;
			string fileToAttach = null;
			string path = null;
			string zippedFilename = null;
			try
			{
				// ToArray(typeof(string)) throws if any element is not a string, which ends as a
				// false result; addresses are joined with commas, e.g. a and b give "a,b".
				string[] address = (string[])sendTo.ToArray(typeof(string));
				string email = String.Join(",", address);
				smtp1.ResetHeaders();

				//if there is a password and username for the SMTP Server, use it
				if(this.password.Trim().Length >0)
					smtp1.Password = this.password;

				// A blank user name leaves whatever User was set earlier on the shared component;
				// a null password or user name throws in Trim and the method returns false.
				if(this.userName.Trim().Length >0)
					smtp1.User = this.userName;

				smtp1.MailPort = this.smtpServerPort;
				smtp1.Timeout = 10;
				smtp1.MailServer = this.smtpServerAddress;
				smtp1.From = emailAddress;
				smtp1.SendTo = email;
				smtp1.Subject = subject;
				// GetTempFileName creates an empty file whose base name is reused for the XML and
				// zip names; this placeholder is deleted in finally.
				fileToAttach = Path.GetTempFileName();
				string directory = Path.GetTempPath();
                string attachedFile = String.Empty;
                // fileName must not be null; an empty name falls back to the system and controller
                // names from the poll result's schedule.
                if (fileName.Length > 0)
                {
                    attachedFile = fileName;
                }
              
				else
					attachedFile = autoPollResult.Schedule.SystemName + "." + autoPollResult.Schedule.ControllerName + " Data ";

                string zipextension = ".txz";
				string txdExtension = ".txd";
				// With temp file tmp1A.tmp and an empty fileName for system S and controller C,
				// path becomes <temp>\S.C Data tmp1A.txd and zippedFilename becomes <temp>\S.C
				// Data tmp1A.txz.
				string xmlFileToAttach = Path.GetFileNameWithoutExtension(fileToAttach) + txdExtension;
				string zippedFileToAttach = Path.GetFileNameWithoutExtension(fileToAttach) + zipextension;
				path = Path.Combine(directory,attachedFile + xmlFileToAttach);
				zippedFilename = Path.Combine(directory,attachedFile + zippedFileToAttach);
				autoPollResult.HistoricalData.WriteXml(path);
                // The zip must be complete on disk before the MIME part below reads it by path.
                ZipOutputStream zip = CompressHistoricalDataFile(path, zippedFilename);
                zip.Close();
				
				
				
              
				mime1.ResetData();
				// Part 0 is the message body as quoted-printable plain text, and part 1 is the zip
				// file, taken from its path.
				mime1.PartCount = 2;
				mime1.PartDecodedString[0] = message;
				mime1.PartEncoding[0] = nsoftware.IPWorks.MimePartEncodings.peQuotedPrintable;
				mime1.PartContentType[0] = "text/plain";
				mime1.PartDecodedFile[1] = zippedFilename;
				// The encoded message goes to a fixed file name in the temp folder that every call
				// reuses; it is not among the files deleted in finally.
				mime1.Message = Path.Combine(Path.GetTempPath(),"emailattachment.txa");
				mime1.EncodeToFile();


				// The MIME headers become the SMTP extra headers, and the encoded file is handed
				// to the component as the attached file.
				smtp1.OtherHeaders = mime1.MessageHeaders;
				smtp1.AttachedFile = mime1.Message;
				//username and password required by some servers

				smtp1.Connect();
				smtp1.Send();
			
				

				
			}
			catch(nsoftware.IPWorks.IPWorksException)
			{
				// Both catches only set the flag, so the exception details are discarded.
				success = false;
			}
			catch(Exception)
			{
				success = false;
			}
			finally
			{
				smtp1.Disconnect();
				// Removes the placeholder, the XML and the zip; any of these may still be null if
				// an earlier step failed, and DeleteTempFile skips null.
				DeleteTempFile(fileToAttach);
				DeleteTempFile(path);
				DeleteTempFile(zippedFilename);
			}
			return success;
		}
		/// <summary>
		/// Unlike the attachment overload, this sets credentials even when blank. It also resets
		/// headers and clears any attached file first.
		/// </summary>
		public bool SendEmail(System.Collections.ArrayList sendTo, string subject, string message)
		{
			bool success = true;
			
			try
			{
				string[] address = (string[])sendTo.ToArray(typeof(string));
				string email = String.Join(",", address);
			
			
				smtp1.ResetHeaders();
				smtp1.AttachedFile = "";
				smtp1.Password = this.password;
				smtp1.User = this.userName;
				smtp1.MailPort = this.smtpServerPort;
				smtp1.Timeout = 10;
				smtp1.MailServer = this.smtpServerAddress;
				smtp1.From = emailAddress;
				smtp1.SendTo = email;
				smtp1.Subject = subject;
				smtp1.MessageText = message;

				//username and password required by some servers
				
				smtp1.Connect();
				smtp1.Send();
			}
			catch(System.AccessViolationException)
			{
				success = false;
			}
			catch(Exception)
			{
				success = false;
			}
			finally
			{
				smtp1.Disconnect();
			}
			return success;
		}
       /// <summary>
       /// Reads the whole file into memory and writes it as one entry at compression level 9, named
       /// with the full path passed in. The stream is returned after it has been finished and
       /// closed, so nothing more can be written to it.
       /// </summary>
       private ZipOutputStream CompressHistoricalDataFile(string fileToCompress,string compressedFileLocation)
        {
            
            ZipOutputStream zipOut = new ZipOutputStream(File.Create(compressedFileLocation));
            zipOut.SetLevel(9);
 
            //Grab the file we want to compress. 
            FileStream fs = File.OpenRead(fileToCompress);
 
            //Create the data buffer. 
            byte[] buffer = new byte[fs.Length];
 
            //Read the file 
            fs.Read(buffer, 0, buffer.Length);
            fs.Close();
 
            // Create a new zip entry for the file. 
            ZipEntry entry = new ZipEntry(fileToCompress);
 
            // Associate this buffer / file with the entry. 
            zipOut.PutNextEntry(entry);
           
             
            // Write out the zip file. 
            zipOut.Write(buffer, 0, buffer.Length);
 
            // After we are done adding stuff, it is important to call finish, and then close the stream. 
            zipOut.Finish();
            zipOut.Close();
            
            return zipOut;
            
        }
		/// <summary>
		/// reloads the saved server settings
		/// </summary>
		public SmtpServer GetServerSettings()
		{
			// The load result is ignored, so this returns the instance even when loading failed.
			GetServerConfiguration();
			return this;
		}
	}
}
