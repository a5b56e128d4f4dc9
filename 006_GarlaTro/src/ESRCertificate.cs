/*
 * Reads a file named after a serial number from an "ESR" folder under the working directory,
 * Base64-decodes it to UTF-8 text, and parses that text as XML into a DataSet to fill read-only
 * properties. The serial-number constructor runs the whole chain: GetDecodedCertificate builds the
 * path, reads the file and decodes it, then SetMembersWithEsrInfo copies matching columns into
 * fields. The parameterless constructor leaves every field at its default. CertificateExists and
 * DaysUntilCertificateExpires work without any prior load.
 */
using System;
using System.Text;
using System.IO;
using System.Data;
using System.Xml;

namespace GarlaTro {
	public class EsrCertificate {
		private string serialNumber = string.Empty;
		private string applicationName = string.Empty;
		private string esrEmailAddress = string.Empty;
		private string emailSubject = string.Empty;
		private string attachmentName = string.Empty;
        /// <summary>
        /// Defaults to construction time, so with no parsable expire value
        /// DaysUntilCertificateExpires returns 0, since the gap is under a day.
        /// </summary>
        private DateTime certificateExpires = DateTime.Now;
		/// <summary>
		/// Resolved from the current directory when the instance is created, so a later change of
		/// working directory does not move it.
		/// </summary>
		private string pathToCertificates = Path.Combine( Environment.CurrentDirectory, "ESR" );
        private string certificateExtension = ".esr";

		public string ApplicationName { get { return applicationName; } }
		public string EsrEmailAddress { get { return esrEmailAddress; } }
		public string EmailSubject { get { return emailSubject; } }
		public string AttachmentName { get { return attachmentName; } }
		public DateTime CertificateExpires { get { return certificateExpires; } }
		public string SerialNumber { get { return serialNumber; } }

            public EsrCertificate(string serialNumber) {
                SetMembersWithEsrInfo(serialNumber);
            }

            public EsrCertificate() {
            }

            private void SetMembersWithEsrInfo(string serialNumber) {
			//read file and expand xml
			string decodedCertificate = GetDecodedCertificate(serialNumber);

			// A missing or unreadable file gives an empty string, and Base64 of an empty string
			// decodes to empty, so all fields keep their defaults.
			if (decodedCertificate != String.Empty)	{
                    StringReader theReader = new StringReader(decodedCertificate);

                    DataSet theDataSet = new DataSet();
                    XmlReaderSettings settings = new XmlReaderSettings();
                    // With DTDs prohibited and no resolver, a document that contains a DTD throws
                    // from ReadXml instead of fetching outside content.
                    settings.DtdProcessing = DtdProcessing.Prohibit;
                    settings.XmlResolver = null;
                    using (XmlReader xmlReader = XmlReader.Create(theReader, settings))
                    {
                        theDataSet.ReadXml(xmlReader);
                    }
                    theReader.Close();

                    DateTime certDateTime;

                    // ReadXml infers tables from element names and only the "esr_certificate"
                    // table is used; if it has several rows, each row overwrites the fields, so
                    // the last row wins.
                    foreach (DataTable dt in theDataSet.Tables)
                    {
                        switch (dt.TableName)
                        {
                            case "esr_certificate":
                                foreach (DataRow dr in dt.Rows)
                                {
                                    // Switching on the columns that exist means an absent element
                                    // leaves its default rather than failing on a missing column
                                    // lookup.
                                    foreach (DataColumn dc in dt.Columns)
                                    {
                                            switch (dc.ColumnName)
                                            {
                                                case "serial":
                                                    this.serialNumber = dr["serial"].ToString();
                                                    break;
                                                case "app":
                                                    applicationName = dr["app"].ToString();
                                                    break;
                                                case "email":
                                                    esrEmailAddress = dr["email"].ToString();
                                                    break;
                                                case "subject":
                                                    emailSubject = dr["subject"].ToString();
                                                    break;
                                                case "attachment":
                                                    attachmentName = dr["attachment"].ToString();
                                                    break;
                                                case "expire":
                                                    // TryParse uses the current culture; an unparsable
                                                    // date keeps the previous value.
                                                    if (DateTime.TryParse(dr["expire"].ToString(), out certDateTime))
                                                    {
                                                        certificateExpires = certDateTime;
                                                    }
                                                break;
                                            }
                                    }
                                }
                                break;
                        }
                    }
                }
		}

		private string CreateCertificateFileName(string serialNumber, string extension) {
			string createdFileName = string.Empty;

			try {
				// A null serial concatenates as empty, giving just the extension.
				createdFileName = serialNumber+extension;
			} catch {}

			return createdFileName;
		}
		
		private string CreateCertificateFullPath(string serialNumber) {
			string certPath = string.Empty;

			try {
                    // Any exception from Path.Combine is swallowed and the empty path returned.
                    certPath = Path.Combine(pathToCertificates, CreateCertificateFileName(serialNumber, certificateExtension));
			} catch {}

			return certPath;
		}

		private string DecodeCertificate(string encodedCertificate) {
			string decodedCertificate = string.Empty;

			try {
				UTF8Encoding encoder = new UTF8Encoding();
				Decoder utf8Decode = encoder.GetDecoder();

				// Malformed Base64 is rethrown as a plain Exception whose message is the prefix
				// joined directly to the original text, so bad file content makes the constructor
				// throw, unlike a missing file.
				byte[] todecode_byte = Convert.FromBase64String(encodedCertificate);
				int charCount = utf8Decode.GetCharCount(todecode_byte,0,todecode_byte.Length);
				char[] decodedChar = new char[charCount];
				utf8Decode.GetChars(todecode_byte,0,todecode_byte.Length, decodedChar,0);
				decodedCertificate = new String(decodedChar);
			} catch(Exception exc) {
				throw new Exception("Error in base64Decode" + exc.Message);
			} 
	
			return decodedCertificate;
		}

		private string OpenCertificate(string pathToCertificate) {
			string certificateString = string.Empty;

			try {
				// Any open or read failure is swallowed and reported as an empty string.
				using (TextReader tr = new StreamReader(pathToCertificate)) {
					certificateString = tr.ReadToEnd();
				}
			} catch {}

			return certificateString;
		}

		public int DaysUntilCertificateExpires() {
			int daysUntilCertificateExpires = 0;

			try {
				TimeSpan difference = certificateExpires.Subtract( DateTime.Now );
				// Days truncates toward zero: an expiry 36 hours ahead gives 1, and one 12 hours
				// past gives 0.
				daysUntilCertificateExpires = difference.Days;
			} catch {}

			return daysUntilCertificateExpires;
		}

		/// <summary>
		/// Checks only that the file is present, not that it decodes, and does not change this
		/// instance.
		/// </summary>
		public bool CertificateExists(string serialNumber) {
			bool certificateExists = false;

			try {
                    certificateExists = File.Exists(CreateCertificateFullPath(serialNumber));
			} catch {}

			return certificateExists;
		}

		/// <summary>
		/// Returns the decoded XML text; each step takes the previous step's string output, so an
		/// empty path or file flows through as an empty result.
		/// </summary>
		public string GetDecodedCertificate(string serialNumber) {
			string decodedCertificate = CreateCertificateFullPath(serialNumber);
			decodedCertificate = OpenCertificate(decodedCertificate);
			decodedCertificate = DecodeCertificate(decodedCertificate);
			return decodedCertificate;
		}
	}
}
