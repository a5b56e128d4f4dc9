/*
 * Fills a drop-down with every non-deleted controller joined to its system, and on Download builds
 * a one-off Daily schedule from the chosen row, the typed password and the chosen data range. The
 * schedule's connection method picks telnet, modem or PPP. PPP dials first, points the schedule at
 * a configured address, then reuses the telnet path. A null result means connecting or logging on
 * failed. Any exception, including an unsupported connection method or an Aegis controller on
 * modem, ends in the click handler and is shown in a message box.
 */
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using Torlelio.Seldatix.AutoPolling.Communication;
using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.Data
{
	using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;

	/// <summary>
	/// Data > Direct Download: downloads one controller's historical data now, over the
	/// controller's own connection (TCP/IP, modem or PPP, as AutoPoll does), and imports it into
	/// the database.
	/// </summary>
	public class QuickDownload : System.Windows.Forms.Form
	{
		#region Class Members
		/// <summary>
		/// Holds the query result plus an added sName column and is the controller combo's data
		/// source; it stays null when the query returns no DataSet.
		/// </summary>
		private DataTable controllers;
		private System.Windows.Forms.Label labelController;
		private System.Windows.Forms.ComboBox comboBoxController;
		private System.Windows.Forms.Label labelPassword;
		private System.Windows.Forms.TextBox textBoxPassword;
		private System.Windows.Forms.Label labelRange;
		private System.Windows.Forms.ComboBox comboBoxRange;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonDownload;
		private System.Windows.Forms.Button buttonClose;
		#endregion

		#region Constructor
		public QuickDownload()
		{
			this.InitializeComponent();
			// The range combo lists every DataHistoryRange value, so CreateSchedule can cast
			// SelectedItem straight back to that enum.
			this.comboBoxRange.DataSource = Enum.GetValues(typeof(Schedule.DataHistoryRange));
			this.LoadControllers();
		}
		#endregion

		#region Methods
		/// <summary>Fills the list with every controller that is not deleted.</summary>
		private void LoadControllers()
		{
			dbWrapper.DataAccessOleDbStyle database = new dbWrapper.DataAccessOleDbStyle();
			database.NewConnection();
			// Only controllers that are not deleted and whose system is not deleted are listed,
			// sorted by system name and then controller name, so each system's controllers sit
			// together.
			string sql = "SELECT tblController.lControllerID, tblSystem.sSystemName, tblController.sControllerName, tblController.lControllerTypeID, tblController.lDefaultConnectMethodID, tblController.sIPAddress, tblController.sIPPort, tblController.sPhoneNumber, tblController.lModemComPort, tblSystem.lSystemID";
			sql += " FROM tblSystem INNER JOIN tblController ON tblSystem.lSystemID = tblController.lSystemID";
			sql += " WHERE tblController.bDeleted = False AND tblSystem.bDeleted = False ORDER BY tblSystem.sSystemName, tblController.sControllerName";
			DataSet ds = database.QueryWithDataset(sql, "Controllers");
			database.CloseConnection();
			// When the query gives null, the combo has no source, and a click then stops at the
			// "select a controller" warning.
			if (ds != null) {
				this.controllers = ds.Tables["Controllers"];
				this.controllers.Columns.Add("sName", typeof(string));
				foreach (DataRow row in this.controllers.Rows) {
					// Display text is system and controller joined by a backslash, e.g. system
					// Plant and controller Ctl1 give "Plant\Ctl1".
					row["sName"] = row["sSystemName"] + "\\" + row["sControllerName"];
				}
				this.comboBoxController.DisplayMember = "sName";
				// Each combo item is a DataRowView of this table, which CreateSchedule and the
				// click handler read by column name.
				this.comboBoxController.ValueMember = "lControllerID";
				this.comboBoxController.DataSource = this.controllers;
			}
		}

		/// <summary>A one-off schedule for the selected controller, built as AutoPoll builds its schedules.</summary>
		private Schedule CreateSchedule(DataRowView row)
		{
			Daily schedule = new Daily();
			schedule.Active = true;
			schedule.GetDataHistory = true;
			schedule.ControllerID = Convert.ToInt32(row["lControllerID"]);
			schedule.ControllerName = Convert.ToString(row["sControllerName"]);
			schedule.SystemID = Convert.ToInt32(row["lSystemID"]);
			schedule.SystemName = Convert.ToString(row["sSystemName"]);
			// The type ID is compared as text: "3" or "4" gives Multiflex, "5" to "7" gives Aegis,
			// and anything else, including a DBNull that prints as an empty string, gives
			// SmartSeries.
			string type = row["lControllerTypeID"].ToString();
			if (type == "3" || type == "4")
				schedule.ControllerType = Schedule.ControllerTypeEnum.Multiflex;
			else if (type == "5" || type == "6" || type == "7")
				schedule.ControllerType = Schedule.ControllerTypeEnum.Aegis;
			else
				schedule.ControllerType = Schedule.ControllerTypeEnum.SmartSeries;
			// The stored integer is cast to ConnectMethod with no range check; a value matching no
			// case in Download reaches its default and throws.
			schedule.ConnectionMethod = (Schedule.ConnectMethod)Convert.ToInt32(row["lDefaultConnectMethodID"]);
			schedule.IPAddress = Convert.ToString(row["sIPAddress"]);
			int port;
			// A port that is null, empty or not a number becomes 0, e.g. "23" gives 23 and "abc"
			// gives 0; the PPP path later treats any port below 1 as unset.
			schedule.TelnetPort = int.TryParse(Convert.ToString(row["sIPPort"]), out port) ? port : 0;
			schedule.PhoneNumber = Convert.ToString(row["sPhoneNumber"]);
			// A null modem COM port is stored as 0 instead of throwing in Convert.ToInt32.
			schedule.ComPort = row["lModemComPort"] == DBNull.Value ? 0 : Convert.ToInt32(row["lModemComPort"]);
			schedule.Password = this.textBoxPassword.Text.Trim();
			schedule.DataRange = (Schedule.DataHistoryRange)this.comboBoxRange.SelectedItem;
			return schedule;
		}

		/// <summary>Downloads the schedule's controller's history; returns null when it could not connect or log on.</summary>
		private DataSet Download(Schedule schedule)
		{
			switch (schedule.ConnectionMethod) {
				case Schedule.ConnectMethod.Telnet:
					return this.DownloadViaTelnet(schedule);
				case Schedule.ConnectMethod.Modem:
					return this.DownloadViaModem(schedule);
				case Schedule.ConnectMethod.PPP:
					// The controller is reached at its fixed address over the PPP link.
					string address = System.Configuration.ConfigurationManager.AppSettings["AegisAddress"];
					// The PPP object gets the schedule's phone number, port 80 and the address
					// read from AegisAddress in the app settings.
					Torlelio.Seldatix.AutoPolling.Communication.Aegis.PPP ppp = new Torlelio.Seldatix.AutoPolling.Communication.Aegis.PPP(schedule.PhoneNumber, 80, address, "Aegis Direct Download");
					try {
						ppp.DialPppConnection();
						// After dialling, the telnet path is pointed at the configured address;
						// the stored port is kept unless it is below 1, when 80 is used.
						schedule.IPAddress = address;
						if (schedule.TelnetPort < 1) {
							schedule.TelnetPort = 80;
						}
						return this.DownloadViaTelnet(schedule);
					} finally {
						// The PPP connection is deleted even when the telnet download throws or
						// returns null.
						ppp.DeletePppConnection();
					}
				default:
					throw new Exception("Direct Download does not support this controller's connection method.");
			}
		}

		private DataSet DownloadViaTelnet(Schedule schedule)
		{
			ITelnet telnet;
			// Aegis controllers go through an Http class behind the same ITelnet interface as the
			// two telnet classes.
			if (schedule.ControllerType == Schedule.ControllerTypeEnum.Multiflex)
				telnet = new Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Telnet();
			else if (schedule.ControllerType == Schedule.ControllerTypeEnum.SmartSeries)
				telnet = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Telnet();
			else
				telnet = new Torlelio.Seldatix.Controller.AegisSeries.Communications.Http();
			try {
				// Connect and LogOn results below 1 count as success; && stops before LogOn when
				// Connect fails, and either failure returns null.
				if (telnet.Connect(schedule.IPAddress, schedule.TelnetPort) < 1 && telnet.LogOn(schedule.Password) < 1) {
					DataSet historicalData = telnet.GetHistoricalData(schedule);
					// The Aegis data is imported here, as AutoPoll does; the other controllers'
					// classes import what they download themselves.
					if (historicalData != null && schedule.ControllerType == Schedule.ControllerTypeEnum.Aegis) {
						// Only Aegis history is imported here, by controller ID; a null result
						// skips the import.
						new Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor().ProcessMultiflexHistoryFile(schedule.ControllerID, historicalData, true);
					}
					return historicalData;
				}
				return null;
			} finally {
				// Disconnect runs in every outcome: data, null or exception.
				telnet.Disconnect();
			}
		}

		private DataSet DownloadViaModem(Schedule schedule)
		{
			IModem modem;
			if (schedule.ControllerType == Schedule.ControllerTypeEnum.Multiflex)
				modem = new Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Modem();
			else if (schedule.ControllerType == Schedule.ControllerTypeEnum.SmartSeries)
				modem = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Modem();
			else
				throw new Exception("Aegis controllers are reached by PPP, not by modem.");
			modem.Phone = schedule.PhoneNumber;
			modem.ComPort = schedule.ComPort;
			try {
				// The modem classes report success as true, unlike the telnet classes' numeric
				// results.
				if (modem.Connect() && modem.Logon(schedule.Password)) {
					return modem.GetHistoricalData(schedule);
				}
				return null;
			} finally {
				modem.Disconnect();
			}
		}
		#endregion

		#region Event Handlers
		private void buttonDownload_Click(object sender, EventArgs e)
		{
			// SelectedItem is null when the list is empty or nothing is chosen.
			DataRowView row = this.comboBoxController.SelectedItem as DataRowView;
			if (row == null) {
				MessageBox.Show(this, "Please select a controller.", "Direct Download", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			this.labelStatus.Text = "Downloading the historical data of " + row["sName"] + "...";
			// Refresh paints the status at once, because the download that follows blocks the UI
			// thread.
			this.labelStatus.Refresh();
			this.Cursor = Cursors.WaitCursor;
			try {
				Schedule schedule = this.CreateSchedule(row);
				DataSet historicalData = this.Download(schedule);
				if (historicalData == null) {
					this.labelStatus.Text = "";
					MessageBox.Show(this, "Unable to connect to or log on to " + row["sName"] + ".", "Direct Download", MessageBoxButtons.OK, MessageBoxIcon.Error);
				} else {
					this.labelStatus.Text = "The historical data of " + row["sName"] + " has been downloaded.";
				}
			} catch (Exception ex) {
				this.labelStatus.Text = "";
				MessageBox.Show(this, ex.Message, "Direct Download Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			} finally {
				// The wait cursor is restored on success, failure and exception alike.
				this.Cursor = Cursors.Default;
			}
		}

		private void buttonClose_Click(object sender, EventArgs e)
		{
			this.Close();
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// AcceptButton makes Enter press Download, and both buttons' Click handlers are wired
		/// here.
		/// </summary>
		private void InitializeComponent()
		{
			this.labelController = new System.Windows.Forms.Label();
			this.comboBoxController = new System.Windows.Forms.ComboBox();
			this.labelPassword = new System.Windows.Forms.Label();
			this.textBoxPassword = new System.Windows.Forms.TextBox();
			this.labelRange = new System.Windows.Forms.Label();
			this.comboBoxRange = new System.Windows.Forms.ComboBox();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonDownload = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelController
			// 
			this.labelController.Location = new System.Drawing.Point(12, 15);
			this.labelController.Name = "labelController";
			this.labelController.Size = new System.Drawing.Size(90, 20);
			this.labelController.TabIndex = 0;
			this.labelController.Text = "Controller:";
			// 
			// comboBoxController
			// 
			this.comboBoxController.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxController.Location = new System.Drawing.Point(108, 12);
			this.comboBoxController.Name = "comboBoxController";
			this.comboBoxController.Size = new System.Drawing.Size(260, 21);
			this.comboBoxController.TabIndex = 1;
			// 
			// labelPassword
			// 
			this.labelPassword.Location = new System.Drawing.Point(12, 45);
			this.labelPassword.Name = "labelPassword";
			this.labelPassword.Size = new System.Drawing.Size(90, 20);
			this.labelPassword.TabIndex = 2;
			this.labelPassword.Text = "Password:";
			// 
			// textBoxPassword
			// 
			this.textBoxPassword.Location = new System.Drawing.Point(108, 42);
			this.textBoxPassword.Name = "textBoxPassword";
			this.textBoxPassword.PasswordChar = '*';
			this.textBoxPassword.Size = new System.Drawing.Size(260, 20);
			this.textBoxPassword.TabIndex = 3;
			// 
			// labelRange
			// 
			this.labelRange.Location = new System.Drawing.Point(12, 75);
			this.labelRange.Name = "labelRange";
			this.labelRange.Size = new System.Drawing.Size(90, 20);
			this.labelRange.TabIndex = 4;
			this.labelRange.Text = "Data:";
			// 
			// comboBoxRange
			// 
			this.comboBoxRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxRange.Location = new System.Drawing.Point(108, 72);
			this.comboBoxRange.Name = "comboBoxRange";
			this.comboBoxRange.Size = new System.Drawing.Size(260, 21);
			this.comboBoxRange.TabIndex = 5;
			// 
			// labelStatus
			// 
			this.labelStatus.Location = new System.Drawing.Point(12, 105);
			this.labelStatus.Name = "labelStatus";
			this.labelStatus.Size = new System.Drawing.Size(356, 20);
			this.labelStatus.TabIndex = 6;
			// 
			// buttonDownload
			// 
			this.buttonDownload.Location = new System.Drawing.Point(212, 135);
			this.buttonDownload.Name = "buttonDownload";
			this.buttonDownload.Size = new System.Drawing.Size(75, 23);
			this.buttonDownload.TabIndex = 7;
			this.buttonDownload.Text = "Download";
			this.buttonDownload.Click += new System.EventHandler(this.buttonDownload_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(293, 135);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(75, 23);
			this.buttonClose.TabIndex = 8;
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// QuickDownload
			// 
			this.AcceptButton = this.buttonDownload;
			this.ClientSize = new System.Drawing.Size(380, 170);
			this.Controls.Add(this.labelController);
			this.Controls.Add(this.comboBoxController);
			this.Controls.Add(this.labelPassword);
			this.Controls.Add(this.textBoxPassword);
			this.Controls.Add(this.labelRange);
			this.Controls.Add(this.comboBoxRange);
			this.Controls.Add(this.labelStatus);
			this.Controls.Add(this.buttonDownload);
			this.Controls.Add(this.buttonClose);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.Name = "QuickDownload";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Direct Download";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
