// Stand-in for nsoftware IPWorks Mime: builds a multipart MIME body from parts (a text or a
// file each) into a file, and gives the headers that go with it. Smtp (the stand-in beside this
// file) reads such a body back into a System.Net.Mail message. Only the members Seldatix calls
// (007 Email/Accounts/SmtpServer.cs) are here.
using System;
using System.Collections;
using System.IO;
using System.Net.Mime;
using System.Text;

namespace nsoftware.IPWorks
{
	/// <summary>
	/// Encodes parts into one multipart/mixed body (EncodeToFile writes it to Message).
	/// </summary>
	public class Mime
	{
		#region Members
		private string[] partDecodedString = new string[0];
		private string[] partDecodedFile = new string[0];
		private string[] partContentType = new string[0];
		private MimePartEncodings[] partEncoding = new MimePartEncodings[0];
		private string message = string.Empty;
		private string messageHeaders = string.Empty;
		#endregion

		#region Properties
		/// <summary>
		/// Setting the count makes room for that many parts; parts already set are kept.
		/// </summary>
		public int PartCount
		{
			get{return this.partDecodedString.Length;}
			set
			{
				Array.Resize(ref this.partDecodedString, value);
				Array.Resize(ref this.partDecodedFile, value);
				Array.Resize(ref this.partContentType, value);
				Array.Resize(ref this.partEncoding, value);
			}
		}

		public string[] PartDecodedString
		{
			get{return this.partDecodedString;}
		}

		public string[] PartDecodedFile
		{
			get{return this.partDecodedFile;}
		}

		public string[] PartContentType
		{
			get{return this.partContentType;}
		}

		public MimePartEncodings[] PartEncoding
		{
			get{return this.partEncoding;}
		}

		/// <summary>
		/// The file that EncodeToFile writes the encoded body to.
		/// </summary>
		public string Message
		{
			get{return this.message;}
			set{this.message = value;}
		}

		/// <summary>
		/// The MIME-Version and Content-Type headers of the last encoded body.
		/// </summary>
		public string MessageHeaders
		{
			get{return this.messageHeaders;}
		}
		#endregion

		#region Methods
		public void ResetData()
		{
			this.PartCount = 0;
			this.message = string.Empty;
			this.messageHeaders = string.Empty;
		}

		public void EncodeToFile()
		{
			if (this.message == null || this.message.Length == 0)
				throw new IPWorksException(101, "No file name given in Message.");

			string boundary = "----=_Part_" + Guid.NewGuid().ToString("N");
			StringBuilder body = new StringBuilder();
			body.Append("This is a multi-part message in MIME format.\r\n");

			for (int x = 0; x < this.PartCount; x++)
			{
				body.Append("\r\n--" + boundary + "\r\n");
				string file = this.partDecodedFile[x];
				bool isFile = file != null && file.Length > 0;
				byte[] data = isFile ? File.ReadAllBytes(file) : Encoding.UTF8.GetBytes(this.partDecodedString[x] ?? string.Empty);
				MimePartEncodings encoding = this.partEncoding[x];
				if (isFile && encoding == MimePartEncodings.pe7Bit)
					encoding = MimePartEncodings.peBase64;

				string contentType = this.partContentType[x];
				if (contentType == null || contentType.Length == 0)
					contentType = isFile ? MediaTypeNames.Application.Octet : "text/plain";
				if (isFile)
				{
					string name = Path.GetFileName(file);
					body.Append("Content-Type: " + contentType + "; name=\"" + name + "\"\r\n");
					body.Append("Content-Disposition: attachment; filename=\"" + name + "\"\r\n");
				}
				else
					body.Append("Content-Type: " + contentType + "; charset=\"utf-8\"\r\n");

				switch (encoding)
				{
					case MimePartEncodings.peQuotedPrintable:
						body.Append("Content-Transfer-Encoding: quoted-printable\r\n\r\n");
						body.Append(EncodeQuotedPrintable(data));
						break;
					case MimePartEncodings.peBase64:
						body.Append("Content-Transfer-Encoding: base64\r\n\r\n");
						body.Append(Convert.ToBase64String(data, Base64FormattingOptions.InsertLineBreaks));
						break;
					default:
						body.Append("Content-Transfer-Encoding: " + (encoding == MimePartEncodings.pe8Bit ? "8bit" : "7bit") + "\r\n\r\n");
						body.Append(Encoding.UTF8.GetString(data));
						break;
				}
			}
			body.Append("\r\n--" + boundary + "--\r\n");

			File.WriteAllText(this.message, body.ToString(), new UTF8Encoding(false));
			this.messageHeaders = "MIME-Version: 1.0\r\nContent-Type: multipart/mixed; boundary=\"" + boundary + "\"";
		}
		#endregion

		#region Encoding
		/// <summary>
		/// Quoted-printable (RFC 2045): line breaks are kept, lines are cut at 76 characters with
		/// a soft break, and bytes outside printable ASCII become =XX.
		/// </summary>
		private static string EncodeQuotedPrintable(byte[] data)
		{
			StringBuilder result = new StringBuilder();
			int lineLength = 0;
			for (int x = 0; x < data.Length; x++)
			{
				byte b = data[x];
				if (b == '\r' && x + 1 < data.Length && data[x + 1] == '\n')
				{
					result.Append("\r\n");
					lineLength = 0;
					x++;
					continue;
				}
				bool lineEnds = x + 1 == data.Length || data[x + 1] == '\r';
				string text = (b >= 33 && b <= 126 && b != '=') || (b == ' ' && !lineEnds) ? ((char) b).ToString() : "=" + b.ToString("X2");
				if (lineLength + text.Length > 75)
				{
					result.Append("=\r\n");
					lineLength = 0;
				}
				result.Append(text);
				lineLength += text.Length;
			}
			return result.ToString();
		}

		/// <summary>
		/// Reads back a quoted-printable text: soft breaks are dropped and =XX become bytes.
		/// </summary>
		internal static byte[] DecodeQuotedPrintable(string text)
		{
			MemoryStream result = new MemoryStream();
			for (int x = 0; x < text.Length; x++)
			{
				char c = text[x];
				if (c == '=' && x + 2 < text.Length && text[x + 1] == '\r' && text[x + 2] == '\n')
					x += 2;
				else if (c == '=' && x + 2 < text.Length && Uri.IsHexDigit(text[x + 1]) && Uri.IsHexDigit(text[x + 2]))
				{
					result.WriteByte(Convert.ToByte(text.Substring(x + 1, 2), 16));
					x += 2;
				}
				else
					result.WriteByte((byte) c);
			}
			return result.ToArray();
		}

		/// <summary>
		/// Splits a multipart body into its parts, each as its headers (names lower-cased) and its
		/// decoded content.
		/// </summary>
		internal static ArrayList DecodeParts(string body, string boundary)
		{
			ArrayList parts = new ArrayList();
			string[] pieces = body.Split(new string[] {"\r\n--" + boundary}, StringSplitOptions.None);
			// pieces[0] is the preamble; the piece after the closing boundary starts with "--".
			for (int x = 1; x < pieces.Length; x++)
			{
				string piece = pieces[x];
				if (piece.StartsWith("--"))
					break;
				if (piece.StartsWith("\r\n"))
					piece = piece.Substring(2);
				int end = piece.IndexOf("\r\n\r\n");
				string head = end >= 0 ? piece.Substring(0, end) : string.Empty;
				string content = end >= 0 ? piece.Substring(end + 4) : piece;

				Hashtable headers = new Hashtable();
				foreach (string line in head.Replace("\r\n\t", " ").Replace("\r\n ", " ").Split(new string[] {"\r\n"}, StringSplitOptions.RemoveEmptyEntries))
				{
					int colon = line.IndexOf(':');
					if (colon > 0)
						headers[line.Substring(0, colon).Trim().ToLowerInvariant()] = line.Substring(colon + 1).Trim();
				}

				string transfer = ((string) headers["content-transfer-encoding"] ?? "7bit").ToLowerInvariant();
				byte[] data;
				if (transfer == "base64")
					data = Convert.FromBase64String(content);
				else if (transfer == "quoted-printable")
					data = DecodeQuotedPrintable(content);
				else
					data = Encoding.UTF8.GetBytes(content);

				parts.Add(new object[] {headers, data});
			}
			return parts;
		}
		#endregion
	}
}
