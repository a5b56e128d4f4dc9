// Stand-in for nsoftware IPWorks Smtp: sends one message through System.Net.Mail's SmtpClient.
// A MIME body made by the Mime stand-in (OtherHeaders + AttachedFile) is read back into the
// message's text and attachments. Only the members Seldatix calls (007
// Email/Accounts/SmtpServer.cs) are here.
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Text;

namespace nsoftware.IPWorks
{
	/// <summary>
	/// An SMTP client: set the server and the message, Connect, Send, Disconnect.
	/// </summary>
	public class Smtp
	{
		#region Members
		private string mailServer = string.Empty;
		private int mailPort = 25;
		private int timeout = 60;
		private string user = string.Empty;
		private string password = string.Empty;
		private string from = string.Empty;
		private string sendTo = string.Empty;
		private string subject = string.Empty;
		private string messageText = string.Empty;
		private string otherHeaders = string.Empty;
		private string attachedFile = string.Empty;
		private SmtpClient client;
		#endregion

		#region Properties
		public string MailServer
		{
			get{return this.mailServer;}
			set{this.mailServer = value;}
		}

		public int MailPort
		{
			get{return this.mailPort;}
			set{this.mailPort = value;}
		}

		/// <summary>
		/// Seconds to wait for the server.
		/// </summary>
		public int Timeout
		{
			get{return this.timeout;}
			set{this.timeout = value;}
		}

		public string User
		{
			get{return this.user;}
			set{this.user = value;}
		}

		public string Password
		{
			get{return this.password;}
			set{this.password = value;}
		}

		public string From
		{
			get{return this.from;}
			set{this.from = value;}
		}

		/// <summary>
		/// Recipients, separated by commas.
		/// </summary>
		public string SendTo
		{
			get{return this.sendTo;}
			set{this.sendTo = value;}
		}

		public string Subject
		{
			get{return this.subject;}
			set{this.subject = value;}
		}

		public string MessageText
		{
			get{return this.messageText;}
			set{this.messageText = value;}
		}

		/// <summary>
		/// Extra header lines; a multipart Content-Type here makes AttachedFile the MIME body.
		/// </summary>
		public string OtherHeaders
		{
			get{return this.otherHeaders;}
			set{this.otherHeaders = value;}
		}

		/// <summary>
		/// A file sent with the message: the MIME body when OtherHeaders names a multipart
		/// type, otherwise an attachment.
		/// </summary>
		public string AttachedFile
		{
			get{return this.attachedFile;}
			set{this.attachedFile = value;}
		}
		#endregion

		#region Methods
		public void Connect()
		{
			if (this.mailServer == null || this.mailServer.Trim().Length == 0)
				throw new IPWorksException(118, "No MailServer given.");

			this.Disconnect();
			this.client = new SmtpClient(this.mailServer, this.mailPort);
			this.client.Timeout = this.timeout * 1000;
			this.client.DeliveryMethod = SmtpDeliveryMethod.Network;
			if (this.user != null && this.user.Length > 0)
				this.client.Credentials = new NetworkCredential(this.user, this.password);
		}

		public void Send()
		{
			if (this.client == null)
				this.Connect();

			try
			{
				using (MailMessage mail = this.BuildMessage())
				{
					this.client.Send(mail);
				}
			}
			catch (IPWorksException)
			{
				throw;
			}
			catch (Exception ex)
			{
				throw new IPWorksException(301, "Send failed: " + ex.Message, ex);
			}
		}

		public void Disconnect()
		{
			if (this.client != null)
			{
				this.client.Dispose();
				this.client = null;
			}
		}

		/// <summary>
		/// Clears the message: sender, recipients, subject, text, headers and attached file.
		/// </summary>
		public void ResetHeaders()
		{
			this.from = string.Empty;
			this.sendTo = string.Empty;
			this.subject = string.Empty;
			this.messageText = string.Empty;
			this.otherHeaders = string.Empty;
			this.attachedFile = string.Empty;
		}

		private MailMessage BuildMessage()
		{
			if (this.sendTo == null || this.sendTo.Trim().Length == 0)
				throw new IPWorksException(302, "No recipient given in SendTo.");

			MailMessage mail = new MailMessage();
			mail.From = new MailAddress(this.from);
			mail.To.Add(this.sendTo);
			mail.Subject = this.subject ?? string.Empty;
			StringBuilder body = new StringBuilder(this.messageText ?? string.Empty);

			string boundary = null;
			foreach (string line in (this.otherHeaders ?? string.Empty).Split(new string[] {"\r\n", "\n"}, StringSplitOptions.RemoveEmptyEntries))
			{
				int colon = line.IndexOf(':');
				if (colon <= 0)
					continue;
				string name = line.Substring(0, colon).Trim();
				string value = line.Substring(colon + 1).Trim();
				if (name.Equals("Content-Type", StringComparison.OrdinalIgnoreCase))
				{
					System.Net.Mime.ContentType type = new System.Net.Mime.ContentType(value);
					if (type.MediaType.StartsWith("multipart/"))
						boundary = type.Boundary;
				}
				else if (!name.Equals("MIME-Version", StringComparison.OrdinalIgnoreCase))
					mail.Headers.Add(name, value);
			}

			if (this.attachedFile != null && this.attachedFile.Length > 0)
			{
				if (boundary != null)
				{
					foreach (object[] part in Mime.DecodeParts(File.ReadAllText(this.attachedFile), boundary))
					{
						Hashtable headers = (Hashtable) part[0];
						byte[] data = (byte[]) part[1];
						System.Net.Mime.ContentType type = new System.Net.Mime.ContentType((string) headers["content-type"] ?? "text/plain");
						string disposition = (string) headers["content-disposition"] ?? string.Empty;
						if (type.Name == null && !disposition.StartsWith("attachment") && type.MediaType.StartsWith("text/"))
							body.Append(Encoding.UTF8.GetString(data));
						else
						{
							Attachment attachment = new Attachment(new MemoryStream(data), type);
							if (type.Name != null)
								attachment.Name = type.Name;
							mail.Attachments.Add(attachment);
						}
					}
				}
				else
					mail.Attachments.Add(new Attachment(this.attachedFile));
			}

			mail.Body = body.ToString();
			// Plain ASCII text goes out as it is; other text as UTF-8.
			bool ascii = true;
			foreach (char c in mail.Body)
				ascii &= c < 128;
			mail.BodyEncoding = ascii ? Encoding.ASCII : new UTF8Encoding(false);
			return mail;
		}
		#endregion
	}
}
