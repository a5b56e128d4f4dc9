using System;
using System.Collections;

namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// Base of the controller model: the link to the device (telnet or modem), the inputs, outputs and
	/// alarms read from it, the system properties, the automatic-update timer and the traffic log.
	/// A controller class fills these from the device's replies.
	/// </summary>
	public abstract class Controller
	{
		public delegate void DisconnectedEventHandler(object sender, EventArgs e);
		public delegate void UpdatedEventHandler(object sender, EventArgs e);

		/// <summary>Raised when the link to the controller closes, here or at the other end.</summary>
		public event DisconnectedEventHandler OnDisconnected;

		/// <summary>Raised after each automatic update, on the timer's thread.</summary>
		public event UpdatedEventHandler OnUpdated;

		/// <summary>Seconds between automatic updates unless AutomaticUpdateInterval is set.</summary>
		protected const float DefaultAutomaticUpdateInterval = 5;

		#region Protected member variables

		protected Torlelio.Seldatix.Controller.Communication.Communication comm;
		protected bool connected;
		protected ConnectionType connectionType;
		protected string commandPrompt;

		protected ArrayList inputs;
		protected ArrayList outputs;
		protected ArrayList alarms;

		protected SeldatixLogger logger;
		protected bool logging;

		protected int controllerID;
		protected string lastConnectedLiveViewPath;

		protected string telnetHost;
		protected int telnetPort;
		protected string subnetMask;
		protected string gateway;
		protected string modemInitString;
		protected string macAddress;
		protected string siteName;
		protected string name;
		protected string serialNumber;
		protected string firmwareVersion;
		protected string userID;
		protected string password;

		protected int modemRingCount;
		protected int httpPort;
		protected int watchdogResetCount;

		protected bool useMetricUnits;
		protected bool allowLCDLogin;
		protected bool openAlarmRelayContactsOnAlarm;
		protected bool relay15Fuse;
		protected bool relay610Fuse;
		protected bool alarmRelayContactsAreOpen;
		protected bool relayOutputsAndDigitalInputsEnabled;
		protected bool ethernetEnabled;
		protected bool feedVerify;

		protected float acCurrent;
		protected float internal2Point5Volt;
		protected float externalSupply15Volt;
		protected float relaySupply12V;

		protected DateTime resetToFactory;
		protected DateTime currentDateTime;
		protected TimeSpan systemOffset;

		protected bool automaticUpdate;
		protected System.Timers.Timer automaticUpdateTimer;
		protected float automaticUpdateInterval;

		protected MultiflexAdminAlarmProperty adminAlarm12VRelaySupply;
		protected MultiflexAdminAlarmProperty adminAlarm15VExternalSupply;
		protected MultiflexAdminAlarmProperty adminAlarm25VInternal;
		protected MultiflexAdminAlarmProperty adminAlarmPowerOnFault;
		protected MultiflexAdminAlarmProperty adminAlarmRelay1Thru5Fuse;
		protected MultiflexAdminAlarmProperty adminAlarmRelay6Thru10Fuse;

		#endregion

		#region Constructors

		/// <summary>
		/// A controller with no link (a list entry); it holds empty lists and system properties.
		/// </summary>
		public Controller()
		{
			this.name = "";
			this.password = "";
			this.userID = "";
			this.siteName = "";
			this.telnetHost = "";
			this.lastConnectedLiveViewPath = "";
			this.inputs = new ArrayList();
			this.outputs = new ArrayList();
			this.alarms = new ArrayList();

			this.adminAlarm12VRelaySupply = new MultiflexAdminAlarmProperty();
			this.adminAlarm15VExternalSupply = new MultiflexAdminAlarmProperty();
			this.adminAlarm25VInternal = new MultiflexAdminAlarmProperty();
			this.adminAlarmPowerOnFault = new MultiflexAdminAlarmProperty();
			this.adminAlarmRelay1Thru5Fuse = new MultiflexAdminAlarmProperty();
			this.adminAlarmRelay6Thru10Fuse = new MultiflexAdminAlarmProperty();

			this.automaticUpdateInterval = DefaultAutomaticUpdateInterval;
			this.automaticUpdateTimer = new System.Timers.Timer(this.automaticUpdateInterval * 1000);
			// one poll at a time: the handler starts the timer again when a poll is done
			this.automaticUpdateTimer.AutoReset = false;
			this.automaticUpdateTimer.Elapsed += new System.Timers.ElapsedEventHandler(this.automaticUpdateTimer_Elapsed);
		}

		/// <summary>
		/// A controller reached by telnet at host:port.
		/// </summary>
		public Controller(string host, int port)
			: this()
		{
			this.telnetHost = host;
			this.telnetPort = port;
			this.connectionType = ConnectionType.TCPIP;

			Torlelio.Seldatix.Controller.Communication.MultiflexSeriesTelnetCommunication telnet =
				new Torlelio.Seldatix.Controller.Communication.MultiflexSeriesTelnetCommunication(host, port);
			telnet.OnDisconnected += new Torlelio.Seldatix.Controller.Communication.MultiflexSeriesTelnetCommunication.DisconnectedEventHandler(this.comm_OnDisconnected);
			this.comm = telnet;
		}

		/// <summary>
		/// A controller reached by a modem on a serial port ("COM3" or "3") that dials phone.
		/// </summary>
		public Controller(string phone, string comPort)
			: this()
		{
			this.connectionType = ConnectionType.Modem;

			int portNumber = Convert.ToInt32(comPort.ToUpper().Replace("COM", "").Trim());
			Torlelio.Seldatix.Controller.Communication.MultiflexSeriesModemCommunication modem =
				new Torlelio.Seldatix.Controller.Communication.MultiflexSeriesModemCommunication(phone, portNumber);
			modem.OnDisconnected += new Torlelio.Seldatix.Controller.Communication.MultiflexSeriesModemCommunication.OnDisconnectedHandler(this.comm_OnDisconnected);
			this.comm = modem;
		}

		#endregion

		#region Properties

		public bool Connected
		{
			get { return this.connected; }
		}

		public ConnectionType ConnectionType
		{
			get { return this.connectionType; }
		}

		public string Name
		{
			get { return this.name; }
			set { this.name = value; }
		}

		public string Password
		{
			get { return this.password; }
			set { this.password = value; }
		}

		public string UserID
		{
			get { return this.userID; }
			set { this.userID = value; }
		}

		public int ControllerID
		{
			get { return this.controllerID; }
			set { this.controllerID = value; }
		}

		public string LastConnectedLiveViewPath
		{
			get { return this.lastConnectedLiveViewPath; }
			set { this.lastConnectedLiveViewPath = value == null ? "" : value; }
		}

		/// <summary>
		/// Turns the traffic log on (starting the logger) or off.
		/// </summary>
		public bool Logging
		{
			get { return this.logging; }
			set
			{
				this.logging = value;
				if (this.logger != null)
				{
					if (value) this.logger.Start();
					else this.logger.Stop();
				}
			}
		}

		/// <summary>
		/// The folder the traffic log goes under.
		/// </summary>
		public string LogFilePath
		{
			set
			{
				if (this.logger != null) this.logger.LogFilePath = value;
			}
		}

		public ArrayList Inputs
		{
			get { return this.inputs; }
		}

		public ArrayList Outputs
		{
			get { return this.outputs; }
		}

		public ArrayList Alarms
		{
			get { return this.alarms; }
		}

		public string SiteName
		{
			get { return this.siteName; }
			set { this.siteName = value; }
		}

		public bool OpenAlarmRelayContactsOnAlarm
		{
			get { return this.openAlarmRelayContactsOnAlarm; }
			set { this.openAlarmRelayContactsOnAlarm = value; }
		}

		public bool AllowLCDLogin
		{
			get { return this.allowLCDLogin; }
			set { this.allowLCDLogin = value; }
		}

		public bool UseMetricUnits
		{
			get { return this.useMetricUnits; }
			set { this.useMetricUnits = value; }
		}

		public int ModemRingCount
		{
			get { return this.modemRingCount; }
			set { this.modemRingCount = value; }
		}

		public string ModemInitString
		{
			get { return this.modemInitString; }
			set { this.modemInitString = value; }
		}

		public string TelnetHost
		{
			get { return this.telnetHost; }
			set { this.telnetHost = value; }
		}

		public int TelnetPort
		{
			get { return this.telnetPort; }
			set { this.telnetPort = value; }
		}

		public string SerialNumber
		{
			get { return this.serialNumber; }
		}

		public string FirmwareVersion
		{
			get { return this.firmwareVersion; }
		}

		public string SubnetMask
		{
			get { return this.subnetMask; }
		}

		public string Gateway
		{
			get { return this.gateway; }
		}

		public int HttpPort
		{
			get { return this.httpPort; }
		}

		public string MacAddress
		{
			get { return this.macAddress; }
		}

		public bool EthernetEnabled
		{
			get { return this.ethernetEnabled; }
		}

		public bool FeedVerifyEnabled
		{
			get { return this.feedVerify; }
		}

		public float ACCurrent
		{
			get { return this.acCurrent; }
		}

		public bool AlarmRelayContactsAreOpen
		{
			get { return this.alarmRelayContactsAreOpen; }
		}

		public float Internal2Point5Volt
		{
			get { return this.internal2Point5Volt; }
		}

		public float ExternalSupply15Volt
		{
			get { return this.externalSupply15Volt; }
		}

		public float RelaySupply12V
		{
			get { return this.relaySupply12V; }
		}

		public DateTime ResetToFactory
		{
			get { return this.resetToFactory; }
		}

		public int WatchdogResetCount
		{
			get { return this.watchdogResetCount; }
		}

		public bool RelayOutputsAndDigitalInputsEnabled
		{
			get { return this.relayOutputsAndDigitalInputsEnabled; }
		}

		public MultiflexAdminAlarmProperty AdminAlarm12VRelaySupply
		{
			get { return this.adminAlarm12VRelaySupply; }
		}

		public MultiflexAdminAlarmProperty AdminAlarm15VExternalSupply
		{
			get { return this.adminAlarm15VExternalSupply; }
		}

		public MultiflexAdminAlarmProperty AdminAlarm25VInternal
		{
			get { return this.adminAlarm25VInternal; }
		}

		public MultiflexAdminAlarmProperty AdminAlarmPowerOnFault
		{
			get { return this.adminAlarmPowerOnFault; }
		}

		public MultiflexAdminAlarmProperty AdminAlarmRelay1Thru5Fuse
		{
			get { return this.adminAlarmRelay1Thru5Fuse; }
		}

		public MultiflexAdminAlarmProperty AdminAlarmRelay6Thru10Fuse
		{
			get { return this.adminAlarmRelay6Thru10Fuse; }
		}

		/// <summary>The controller's clock.</summary>
		public abstract DateTime Date { get; set; }

		/// <summary>Seconds between automatic updates.</summary>
		public abstract float AutomaticUpdateInterval { get; set; }

		#endregion

		#region Jobs each controller does

		public abstract bool Connect();
		public abstract bool Logon(string password);
		public abstract void DownloadFullConfiguration();
		public abstract void DownloadSystemProperties();
		public abstract void Restart();
		public abstract void StartAutomaticUpdate();
		public abstract void StopAutomaticUpdate();
		protected abstract void DoAutomaticUpdate();
		public abstract string DownloadHistoricalData(DateTime start, DateTime end);
		public abstract bool EnableAllIO();
		public abstract bool EnableIO(IO io);
		public abstract bool DisableIO(IO io);
		public abstract bool UpdateOutput(Output output);
		public abstract void ToggleDigitalInputType(Input input);

		/// <summary>
		/// Sends an input's settings to the controller. The base has nothing to send.
		/// </summary>
		public virtual bool UpdateInput(Input input)
		{
			return true;
		}

		/// <summary>
		/// Closes the link and stops the automatic update.
		/// </summary>
		public void Disconnect()
		{
			this.StopAutomaticUpdate();
			if (this.comm != null) this.comm.Disconnect();
			this.connected = false;
		}

		#endregion

		#region Event handlers

		/// <summary>
		/// An input's edit is done (EndUpdate): send it to the controller.
		/// </summary>
		protected void input_OnChanged(object sender, EventArgs e)
		{
			this.UpdateInput((Input)sender);
		}

		/// <summary>
		/// An output's edit is done (EndUpdate): send it to the controller.
		/// </summary>
		protected void output_OnChanged(object sender, EventArgs e)
		{
			this.UpdateOutput((Output)sender);
		}

		private void comm_OnDisconnected(object sender, EventArgs e)
		{
			this.connected = false;
			this.StopAutomaticUpdate();
			if (this.OnDisconnected != null) this.OnDisconnected(this, e);
		}

		private void automaticUpdateTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			if (!this.automaticUpdate || !this.connected) return;
			try
			{
				this.DoAutomaticUpdate();
				if (this.OnUpdated != null) this.OnUpdated(this, EventArgs.Empty);
			}
			catch (Exception)
			{
				// as with a timer's Elapsed event, a poll that fails is dropped; the next one follows
			}
			finally
			{
				if (this.automaticUpdate) this.automaticUpdateTimer.Start();
			}
		}

		#endregion
	}
}
