// Stand-in for nsoftware IPWorks: the error the IPWorks components throw (Seldatix catches it
// around Smtp). Written from the callers in 007 Email/Accounts/SmtpServer.cs.
using System;

namespace nsoftware.IPWorks
{
	/// <summary>
	/// An error reported by one of the IPWorks stand-in components.
	/// </summary>
	public class IPWorksException : Exception
	{
		private int code;

		public IPWorksException(int code, string message) : base(message)
		{
			this.code = code;
		}

		public IPWorksException(int code, string message, Exception inner) : base(message, inner)
		{
			this.code = code;
		}

		public int Code
		{
			get{return this.code;}
		}
	}
}
