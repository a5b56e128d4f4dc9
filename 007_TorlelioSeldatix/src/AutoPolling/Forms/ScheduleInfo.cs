/*
 * Shows one schedule's settings in a dialog that cannot edit them. The constructor first builds
 * the controls, then copies the schedule's connection fields into read-only text boxes and
 * disabled check and radio controls. It writes a task summary that depends on whether the
 * schedule's runtime type is exactly Minutely, and fills the notification list box. Nothing is
 * written back to the schedule, and the Close button only closes the form.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.AutoPolling.Forms
{
	using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
	/// <summary>
	/// Summary description for ScheduleInfo.
	/// </summary>
	public class ScheduleInfo : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textBoxSystem;
		private System.Windows.Forms.TextBox textBoxController;
		private System.Windows.Forms.Label labelController;
		private System.Windows.Forms.TextBox textBoxModemNumber;
		private System.Windows.Forms.Label labelModemNumber;
		private System.Windows.Forms.TextBox textBoxIPAddress;
		private System.Windows.Forms.Label labelIPAddress;
		private System.Windows.Forms.GroupBox groupBoxCommunication;
		private System.Windows.Forms.Label labelTelnetPort;
		private System.Windows.Forms.TextBox textBoxIPPort;
		private System.Windows.Forms.Label labelModemPort;
		private System.Windows.Forms.TextBox textBoxModemPort;
		private System.Windows.Forms.CheckBox checkBoxActive;
		private System.Windows.Forms.RadioButton radioButtonMethodIP;
		private System.Windows.Forms.RadioButton radioButtonMethodModem;
		private System.Windows.Forms.GroupBox groupBoxTasks;
		private System.Windows.Forms.Label labelHR;
		private ListBox lsbEmailList;
		private Label lblTaskSummary;
		private GroupBox grpEmailList;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// InitializeComponent must run before any field assignment below, because the controls are
		/// null until it creates them.
		/// </summary>
		public ScheduleInfo(Schedule schedule)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			textBoxController.Text = schedule.ControllerName;
			textBoxIPAddress.Text = schedule.IPAddress;
			textBoxIPPort.Text = schedule.TelnetPort.ToString();
			textBoxModemNumber.Text = schedule.PhoneNumber;
			textBoxModemPort.Text = schedule.ComPort.ToString();
			textBoxSystem.Text = schedule.SystemName;
			checkBoxActive.Checked = schedule.Active;
            // The form has only two method buttons, so PPP checks the modem button just like Modem
            // does. Any other enum value leaves both unchecked, since the designer never sets
            // Checked.
            switch (schedule.ConnectionMethod)
            {
                case Schedule.ConnectMethod.Telnet:
                    radioButtonMethodIP.Checked = true;
                    radioButtonMethodModem.Checked = false;
                    break;
                case Schedule.ConnectMethod.Modem:
                    radioButtonMethodIP.Checked = false;
                    radioButtonMethodModem.Checked = true;
                    break;
                case Schedule.ConnectMethod.PPP:
                    radioButtonMethodIP.Checked = false;
                    radioButtonMethodModem.Checked = true;
                    break;
            }
			// task info
            if (schedule.GetType() == typeof(Minutely))
            {
                // This branch is reached only when the runtime type equals Minutely exactly. A
                // subclass of Minutely fails the GetType comparison and gets the historical-data
                // text instead.
                lblTaskSummary.Text = "Download Active Alarms\r\n";
                lblTaskSummary.Text += "New alarms will be added to the Results tab.\r\n";
                // The email sentence is appended only when at least one recipient exists. The
                // docked label has a fixed height, so longer text wraps and may be cut off.
                if (schedule.EmailNotifyList.Count > 0)
                {
                    lblTaskSummary.Text += "New alarms will be emailed to users in the Notification List.";
                }
            }
            else
            {
                // Every schedule type other than Minutely is described as a historical-data
                // download.
                lblTaskSummary.Text = "Download Historical Data\r\n";
                lblTaskSummary.Text += "Data will be imported into the Seldatix database.\r\n";
                if (schedule.EmailNotifyList.Count > 0)
                {
                    lblTaskSummary.Text += "Historical data will be emailed to users as an attachment.";
                }
            }

            // list of users that are notified at the end of a run
            if (schedule.EmailNotifyList.Count > 0)
            {
                // Addresses appear in the list box in the order the schedule's list holds them.
                foreach(string emailAddress in schedule.EmailNotifyList)
                {
                    if (emailAddress.GetType() == typeof(System.String))
                    {
                        lsbEmailList.Items.Add(emailAddress);
                    }
                }
            }
            else
            {
                // A placeholder row stands in for an empty list. The list box is disabled, so this
                // row cannot be mistaken for a selectable address.
                lsbEmailList.Items.Add("Noone has been added to the notification list");
            }
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Owned components are released only on an explicit Dispose. A finalizer call, with
			// disposing false, skips them and goes straight to the base form.
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScheduleInfo));
            this.buttonClose = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.textBoxSystem = new System.Windows.Forms.TextBox();
            this.textBoxController = new System.Windows.Forms.TextBox();
            this.labelController = new System.Windows.Forms.Label();
            this.textBoxModemNumber = new System.Windows.Forms.TextBox();
            this.labelModemNumber = new System.Windows.Forms.Label();
            this.textBoxIPAddress = new System.Windows.Forms.TextBox();
            this.labelIPAddress = new System.Windows.Forms.Label();
            this.groupBoxCommunication = new System.Windows.Forms.GroupBox();
            this.radioButtonMethodModem = new System.Windows.Forms.RadioButton();
            this.radioButtonMethodIP = new System.Windows.Forms.RadioButton();
            this.labelModemPort = new System.Windows.Forms.Label();
            this.textBoxModemPort = new System.Windows.Forms.TextBox();
            this.labelTelnetPort = new System.Windows.Forms.Label();
            this.textBoxIPPort = new System.Windows.Forms.TextBox();
            this.checkBoxActive = new System.Windows.Forms.CheckBox();
            this.groupBoxTasks = new System.Windows.Forms.GroupBox();
            this.lblTaskSummary = new System.Windows.Forms.Label();
            this.labelHR = new System.Windows.Forms.Label();
            this.lsbEmailList = new System.Windows.Forms.ListBox();
            this.grpEmailList = new System.Windows.Forms.GroupBox();
            this.groupBoxCommunication.SuspendLayout();
            this.groupBoxTasks.SuspendLayout();
            this.grpEmailList.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonClose
            // 
            this.buttonClose.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.buttonClose.Location = new System.Drawing.Point(245, 398);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 0;
            this.buttonClose.Text = "Close";
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // label1
            // 
            this.label1.ForeColor = System.Drawing.Color.Blue;
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(152, 23);
            this.label1.TabIndex = 1;
            this.label1.Text = "System";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxSystem
            // 
            this.textBoxSystem.Location = new System.Drawing.Point(8, 32);
            this.textBoxSystem.Name = "textBoxSystem";
            this.textBoxSystem.ReadOnly = true;
            this.textBoxSystem.Size = new System.Drawing.Size(152, 20);
            this.textBoxSystem.TabIndex = 2;
            // 
            // textBoxController
            // 
            this.textBoxController.Location = new System.Drawing.Point(168, 32);
            this.textBoxController.Name = "textBoxController";
            this.textBoxController.ReadOnly = true;
            this.textBoxController.Size = new System.Drawing.Size(152, 20);
            this.textBoxController.TabIndex = 4;
            // 
            // labelController
            // 
            this.labelController.ForeColor = System.Drawing.Color.Blue;
            this.labelController.Location = new System.Drawing.Point(168, 8);
            this.labelController.Name = "labelController";
            this.labelController.Size = new System.Drawing.Size(152, 23);
            this.labelController.TabIndex = 3;
            this.labelController.Text = "Controller";
            this.labelController.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxModemNumber
            // 
            this.textBoxModemNumber.Location = new System.Drawing.Point(16, 83);
            this.textBoxModemNumber.Name = "textBoxModemNumber";
            this.textBoxModemNumber.ReadOnly = true;
            this.textBoxModemNumber.Size = new System.Drawing.Size(136, 20);
            this.textBoxModemNumber.TabIndex = 8;
            // 
            // labelModemNumber
            // 
            this.labelModemNumber.ForeColor = System.Drawing.Color.Blue;
            this.labelModemNumber.Location = new System.Drawing.Point(16, 59);
            this.labelModemNumber.Name = "labelModemNumber";
            this.labelModemNumber.Size = new System.Drawing.Size(136, 23);
            this.labelModemNumber.TabIndex = 7;
            this.labelModemNumber.Text = "Controller Phone Number";
            this.labelModemNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxIPAddress
            // 
            this.textBoxIPAddress.Location = new System.Drawing.Point(16, 36);
            this.textBoxIPAddress.Name = "textBoxIPAddress";
            this.textBoxIPAddress.ReadOnly = true;
            this.textBoxIPAddress.Size = new System.Drawing.Size(136, 20);
            this.textBoxIPAddress.TabIndex = 6;
            // 
            // labelIPAddress
            // 
            this.labelIPAddress.ForeColor = System.Drawing.Color.Blue;
            this.labelIPAddress.Location = new System.Drawing.Point(16, 12);
            this.labelIPAddress.Name = "labelIPAddress";
            this.labelIPAddress.Size = new System.Drawing.Size(136, 23);
            this.labelIPAddress.TabIndex = 5;
            this.labelIPAddress.Text = "IP Address";
            this.labelIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxCommunication
            // 
            this.groupBoxCommunication.Controls.Add(this.radioButtonMethodModem);
            this.groupBoxCommunication.Controls.Add(this.radioButtonMethodIP);
            this.groupBoxCommunication.Controls.Add(this.labelModemPort);
            this.groupBoxCommunication.Controls.Add(this.textBoxModemPort);
            this.groupBoxCommunication.Controls.Add(this.labelTelnetPort);
            this.groupBoxCommunication.Controls.Add(this.textBoxIPPort);
            this.groupBoxCommunication.Controls.Add(this.labelModemNumber);
            this.groupBoxCommunication.Controls.Add(this.textBoxModemNumber);
            this.groupBoxCommunication.Controls.Add(this.labelIPAddress);
            this.groupBoxCommunication.Controls.Add(this.textBoxIPAddress);
            this.groupBoxCommunication.Location = new System.Drawing.Point(8, 58);
            this.groupBoxCommunication.Name = "groupBoxCommunication";
            this.groupBoxCommunication.Size = new System.Drawing.Size(312, 136);
            this.groupBoxCommunication.TabIndex = 9;
            this.groupBoxCommunication.TabStop = false;
            this.groupBoxCommunication.Text = "Communication";
            // 
            // radioButtonMethodModem
            // 
            this.radioButtonMethodModem.Enabled = false;
            this.radioButtonMethodModem.ForeColor = System.Drawing.Color.Blue;
            this.radioButtonMethodModem.Location = new System.Drawing.Point(126, 107);
            this.radioButtonMethodModem.Name = "radioButtonMethodModem";
            this.radioButtonMethodModem.Size = new System.Drawing.Size(136, 24);
            this.radioButtonMethodModem.TabIndex = 14;
            this.radioButtonMethodModem.Text = "Connect via Modem";
            // 
            // radioButtonMethodIP
            // 
            this.radioButtonMethodIP.Enabled = false;
            this.radioButtonMethodIP.ForeColor = System.Drawing.Color.Blue;
            this.radioButtonMethodIP.Location = new System.Drawing.Point(16, 107);
            this.radioButtonMethodIP.Name = "radioButtonMethodIP";
            this.radioButtonMethodIP.Size = new System.Drawing.Size(104, 24);
            this.radioButtonMethodIP.TabIndex = 13;
            this.radioButtonMethodIP.Text = "Connect via IP";
            // 
            // labelModemPort
            // 
            this.labelModemPort.ForeColor = System.Drawing.Color.Blue;
            this.labelModemPort.Location = new System.Drawing.Point(160, 59);
            this.labelModemPort.Name = "labelModemPort";
            this.labelModemPort.Size = new System.Drawing.Size(136, 23);
            this.labelModemPort.TabIndex = 11;
            this.labelModemPort.Text = "Local Serial Port";
            this.labelModemPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxModemPort
            // 
            this.textBoxModemPort.Location = new System.Drawing.Point(160, 83);
            this.textBoxModemPort.Name = "textBoxModemPort";
            this.textBoxModemPort.ReadOnly = true;
            this.textBoxModemPort.Size = new System.Drawing.Size(136, 20);
            this.textBoxModemPort.TabIndex = 12;
            // 
            // labelTelnetPort
            // 
            this.labelTelnetPort.ForeColor = System.Drawing.Color.Blue;
            this.labelTelnetPort.Location = new System.Drawing.Point(160, 12);
            this.labelTelnetPort.Name = "labelTelnetPort";
            this.labelTelnetPort.Size = new System.Drawing.Size(136, 23);
            this.labelTelnetPort.TabIndex = 9;
            this.labelTelnetPort.Text = "IP Port";
            this.labelTelnetPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxIPPort
            // 
            this.textBoxIPPort.Location = new System.Drawing.Point(160, 36);
            this.textBoxIPPort.Name = "textBoxIPPort";
            this.textBoxIPPort.ReadOnly = true;
            this.textBoxIPPort.Size = new System.Drawing.Size(136, 20);
            this.textBoxIPPort.TabIndex = 10;
            // 
            // checkBoxActive
            // 
            this.checkBoxActive.Enabled = false;
            this.checkBoxActive.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxActive.Location = new System.Drawing.Point(8, 360);
            this.checkBoxActive.Name = "checkBoxActive";
            this.checkBoxActive.Size = new System.Drawing.Size(64, 24);
            this.checkBoxActive.TabIndex = 10;
            this.checkBoxActive.Text = "Active";
            // 
            // groupBoxTasks
            // 
            this.groupBoxTasks.Controls.Add(this.lblTaskSummary);
            this.groupBoxTasks.Location = new System.Drawing.Point(8, 199);
            this.groupBoxTasks.Name = "groupBoxTasks";
            this.groupBoxTasks.Size = new System.Drawing.Size(312, 67);
            this.groupBoxTasks.TabIndex = 11;
            this.groupBoxTasks.TabStop = false;
            this.groupBoxTasks.Text = "Task Summary";
            // 
            // lblTaskSummary
            // 
            this.lblTaskSummary.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblTaskSummary.ForeColor = System.Drawing.Color.Blue;
            this.lblTaskSummary.Location = new System.Drawing.Point(3, 16);
            this.lblTaskSummary.Name = "lblTaskSummary";
            this.lblTaskSummary.Size = new System.Drawing.Size(306, 48);
            this.lblTaskSummary.TabIndex = 15;
            this.lblTaskSummary.Text = "Task Summary";
            // 
            // labelHR
            // 
            this.labelHR.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.labelHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelHR.Location = new System.Drawing.Point(5, 386);
            this.labelHR.Name = "labelHR";
            this.labelHR.Size = new System.Drawing.Size(317, 2);
            this.labelHR.TabIndex = 12;
            // 
            // lsbEmailList
            // 
            this.lsbEmailList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lsbEmailList.Enabled = false;
            this.lsbEmailList.FormattingEnabled = true;
            this.lsbEmailList.Location = new System.Drawing.Point(3, 16);
            this.lsbEmailList.Name = "lsbEmailList";
            this.lsbEmailList.Size = new System.Drawing.Size(306, 56);
            this.lsbEmailList.TabIndex = 14;
            // 
            // grpEmailList
            // 
            this.grpEmailList.Controls.Add(this.lsbEmailList);
            this.grpEmailList.Location = new System.Drawing.Point(8, 272);
            this.grpEmailList.Name = "grpEmailList";
            this.grpEmailList.Size = new System.Drawing.Size(312, 87);
            this.grpEmailList.TabIndex = 15;
            this.grpEmailList.TabStop = false;
            this.grpEmailList.Text = "Email Notify List";
            // 
            // ScheduleInfo
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(327, 430);
            this.Controls.Add(this.grpEmailList);
            this.Controls.Add(this.labelHR);
            this.Controls.Add(this.groupBoxTasks);
            this.Controls.Add(this.checkBoxActive);
            this.Controls.Add(this.groupBoxCommunication);
            this.Controls.Add(this.textBoxController);
            this.Controls.Add(this.textBoxSystem);
            this.Controls.Add(this.labelController);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "ScheduleInfo";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "ScheduleInfo";
            this.TopMost = true;
            this.groupBoxCommunication.ResumeLayout(false);
            this.groupBoxCommunication.PerformLayout();
            this.groupBoxTasks.ResumeLayout(false);
            this.grpEmailList.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// Wired to buttonClose.Click in InitializeComponent; it is the form's only button handler.
		/// </summary>
		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			Close();
		}
	}
}
