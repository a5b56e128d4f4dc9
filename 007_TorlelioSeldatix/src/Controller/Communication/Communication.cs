/*
 * Abstract base for the controller links, holding the settings and state both subclasses share:
 * host, port, password, command timeout, logon and connection flags, and a text buffer. Its
 * constructor sets defaults: 15-second timeout, port 23, empty host and password, not connected.
 * The base Connect and Logon return false, and SendCommandAndWaitForResponse returns an
 * invalid-command reply, so a working link must override them.
 */
using System.Text;

namespace Torlelio.Seldatix.Controller.Communication
{
	/// <summary>
	/// Summary description for Communication.
	/// </summary>
	public abstract class Communication
	{
		/// <summary>
		/// Subclasses append incoming text here and clear it before each command or logon.
		/// </summary>
		protected StringBuilder		buffer;
		protected string			host;
		protected int				port;
		/// <summary>
		/// Measured in seconds; the telnet subclass multiplies it by 1000 for its waits.
		/// </summary>
		protected int				commandTimeout;
		protected string			password;
		protected bool				loggedOn;
		protected string			responseFinishedString;
		protected bool				connected;
		protected string			phone;
		protected Torlelio.Seldatix.Forms.frmProgress	progress;

		protected Communication() 
		{
			// set defaults
			commandTimeout = 15;
			password = "";
			host = "";
			port = 23;
			connected = false;
			loggedOn = false;
			buffer = new StringBuilder();
			progress = new Torlelio.Seldatix.Forms.frmProgress();
		}

		/// <summary>
		/// Runs the defaults through this() first, then replaces host and port.
		/// </summary>
		public Communication(string host, int port):
			this()
		{
			this.host = host;
			this.port = port;
		}

		public virtual string TelnetHost
		{
			get
			{
				return host;
			}
			set
			{
				host = value;
			}
		}

		public virtual string Phone
		{
			get
			{
				// Always empty here; the modem subclass overrides it to return its dialled number.
				return "";
			}
		}

		public virtual int TelnetPort
		{
			get
			{
				return port;
			}
			set
			{
				port = value;
			}
		}

		public string ResponseFinishedString
		{
			set
			{
				responseFinishedString = value;
			}
		}

		public string Password
		{
			set
			{
				password = value;
			}
		}

		public virtual bool Connect()
		{
			return false;
		}

		public virtual bool Logon(string password)
		{
			return false;
		}

		public virtual void Disconnect()
		{
		}

		public virtual string SendCommandAndWaitForResponse(string commandString, string waitForString)
		{
			return "!Invalid Command\n\r";
		}
	}
}
