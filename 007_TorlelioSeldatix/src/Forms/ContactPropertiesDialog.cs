/*
 * Shows and edits one contact input of a controller. On load it asks the controller to refresh the
 * contact, copies the contact's values into the controls and clears the changed flag. Any later
 * edit to the name, the spinners or the check boxes sets the flag and enables Apply. Apply copies
 * the controls back into the contact, turning minutes into TimeSpans, raises OnChanged and clears
 * the flag; OK runs that same step only when edits are pending.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Properties of a contact (digital) input, opened from the Live View. It edits what the
	/// controller's contact configuration and alarm commands carry (name, log period, on-time and
	/// off-time alarms, alarm relay, dial-out); Apply writes them to the contact and raises
	/// OnChanged, whose handler ends the update so that the controller sends them. Clear Alarm
	/// goes to the controller at once.
	/// </summary>
	public class ContactPropertiesDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TabControl tabControlProperties;
		private System.Windows.Forms.TabPage tabPageGeneral;
		private System.Windows.Forms.TabPage tabPageAlarms;
		private System.Windows.Forms.Label labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.Label labelLocation;
		private System.Windows.Forms.TextBox textBoxLocation;
		private System.Windows.Forms.Label labelCurrentState;
		private System.Windows.Forms.TextBox textBoxCurrentState;
		private System.Windows.Forms.Label labelTimeOnToday;
		private System.Windows.Forms.TextBox textBoxTimeOnToday;
		private System.Windows.Forms.Label labelInputCardType;
		private System.Windows.Forms.TextBox textBoxInputCardType;
		private System.Windows.Forms.Label labelLogPeriod;
		private System.Windows.Forms.NumericUpDown numericUpDownLogPeriod;
		private System.Windows.Forms.Label labelOnTimeAlarm;
		private System.Windows.Forms.NumericUpDown numericUpDownOnTimeAlarm;
		private System.Windows.Forms.Label labelOffTimeAlarm;
		private System.Windows.Forms.NumericUpDown numericUpDownOffTimeAlarm;
		private System.Windows.Forms.CheckBox checkBoxAlarmRelay;
		private System.Windows.Forms.CheckBox checkBoxDialOutOnAlarm;
		private System.Windows.Forms.TextBox textBoxAlarmStatus;
		private System.Windows.Forms.Button buttonClearAlarm;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;

		private MultiflexContactInput contact;
		private MultiflexSeriesController controller;
		/// <summary>
		/// True once an editable control has changed since the dialog was filled or last applied;
		/// Apply and OK do nothing to the contact while it is false.
		/// </summary>
		private bool changed;

		public delegate void ChangedEventHandler(object sender, System.EventArgs e);
		/// <summary>
		/// Raised by Apply, and by OK when edits are pending, after the contact has been updated.
		/// </summary>
		public event ChangedEventHandler OnChanged;

		/// <summary>
		/// Only stores its arguments; the controller is not contacted until the Load event.
		/// </summary>
		public ContactPropertiesDialog(MultiflexContactInput contact, MultiflexSeriesController controller)
		{
			InitializeComponent();

			this.contact = contact;
			this.controller = controller;
		}

		public MultiflexContactInput Contact
		{
			get { return contact; }
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Limits log period to 5 to 1440 minutes and both alarm times to 0 to 1440, the alarms
		/// keeping NumericUpDown's default minimum. Only the editable controls are wired to
		/// EnableApplyButton, and Cancel closes through its DialogResult without a handler.
		/// </summary>
		private void InitializeComponent()
		{
			this.tabControlProperties = new System.Windows.Forms.TabControl();
			this.tabPageGeneral = new System.Windows.Forms.TabPage();
			this.tabPageAlarms = new System.Windows.Forms.TabPage();
			this.labelName = new System.Windows.Forms.Label();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.labelLocation = new System.Windows.Forms.Label();
			this.textBoxLocation = new System.Windows.Forms.TextBox();
			this.labelCurrentState = new System.Windows.Forms.Label();
			this.textBoxCurrentState = new System.Windows.Forms.TextBox();
			this.labelTimeOnToday = new System.Windows.Forms.Label();
			this.textBoxTimeOnToday = new System.Windows.Forms.TextBox();
			this.labelInputCardType = new System.Windows.Forms.Label();
			this.textBoxInputCardType = new System.Windows.Forms.TextBox();
			this.labelLogPeriod = new System.Windows.Forms.Label();
			this.numericUpDownLogPeriod = new System.Windows.Forms.NumericUpDown();
			this.labelOnTimeAlarm = new System.Windows.Forms.Label();
			this.numericUpDownOnTimeAlarm = new System.Windows.Forms.NumericUpDown();
			this.labelOffTimeAlarm = new System.Windows.Forms.Label();
			this.numericUpDownOffTimeAlarm = new System.Windows.Forms.NumericUpDown();
			this.checkBoxAlarmRelay = new System.Windows.Forms.CheckBox();
			this.checkBoxDialOutOnAlarm = new System.Windows.Forms.CheckBox();
			this.textBoxAlarmStatus = new System.Windows.Forms.TextBox();
			this.buttonClearAlarm = new System.Windows.Forms.Button();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonApply = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownOnTimeAlarm)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownOffTimeAlarm)).BeginInit();
			this.tabControlProperties.SuspendLayout();
			this.tabPageGeneral.SuspendLayout();
			this.tabPageAlarms.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControlProperties
			// 
			this.tabControlProperties.Controls.Add(this.tabPageGeneral);
			this.tabControlProperties.Controls.Add(this.tabPageAlarms);
			this.tabControlProperties.Location = new System.Drawing.Point(8, 8);
			this.tabControlProperties.Name = "tabControlProperties";
			this.tabControlProperties.SelectedIndex = 0;
			this.tabControlProperties.Size = new System.Drawing.Size(336, 248);
			this.tabControlProperties.TabIndex = 0;
			// 
			// tabPageGeneral
			// 
			this.tabPageGeneral.Controls.Add(this.labelName);
			this.tabPageGeneral.Controls.Add(this.textBoxName);
			this.tabPageGeneral.Controls.Add(this.labelLocation);
			this.tabPageGeneral.Controls.Add(this.textBoxLocation);
			this.tabPageGeneral.Controls.Add(this.labelCurrentState);
			this.tabPageGeneral.Controls.Add(this.textBoxCurrentState);
			this.tabPageGeneral.Controls.Add(this.labelTimeOnToday);
			this.tabPageGeneral.Controls.Add(this.textBoxTimeOnToday);
			this.tabPageGeneral.Controls.Add(this.labelInputCardType);
			this.tabPageGeneral.Controls.Add(this.textBoxInputCardType);
			this.tabPageGeneral.Controls.Add(this.labelLogPeriod);
			this.tabPageGeneral.Controls.Add(this.numericUpDownLogPeriod);
			this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
			this.tabPageGeneral.Name = "tabPageGeneral";
			this.tabPageGeneral.Size = new System.Drawing.Size(328, 222);
			this.tabPageGeneral.TabIndex = 0;
			this.tabPageGeneral.Text = "General";
			// 
			// labelName
			// 
			this.labelName.Location = new System.Drawing.Point(12, 16);
			this.labelName.Name = "labelName";
			this.labelName.Size = new System.Drawing.Size(120, 20);
			this.labelName.Text = "Name:";
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(140, 14);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(172, 20);
			this.textBoxName.TabIndex = 0;
			this.textBoxName.TextChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// labelLocation
			// 
			this.labelLocation.Location = new System.Drawing.Point(12, 46);
			this.labelLocation.Name = "labelLocation";
			this.labelLocation.Size = new System.Drawing.Size(120, 20);
			this.labelLocation.Text = "Location:";
			// 
			// textBoxLocation
			// 
			this.textBoxLocation.Location = new System.Drawing.Point(140, 44);
			this.textBoxLocation.Name = "textBoxLocation";
			this.textBoxLocation.ReadOnly = true;
			this.textBoxLocation.Size = new System.Drawing.Size(40, 20);
			this.textBoxLocation.TabStop = false;
			// 
			// labelCurrentState
			// 
			this.labelCurrentState.Location = new System.Drawing.Point(12, 76);
			this.labelCurrentState.Name = "labelCurrentState";
			this.labelCurrentState.Size = new System.Drawing.Size(120, 20);
			this.labelCurrentState.Text = "Current state:";
			// 
			// textBoxCurrentState
			// 
			this.textBoxCurrentState.Location = new System.Drawing.Point(140, 74);
			this.textBoxCurrentState.Name = "textBoxCurrentState";
			this.textBoxCurrentState.ReadOnly = true;
			this.textBoxCurrentState.Size = new System.Drawing.Size(172, 20);
			this.textBoxCurrentState.TabStop = false;
			// 
			// labelTimeOnToday
			// 
			this.labelTimeOnToday.Location = new System.Drawing.Point(12, 106);
			this.labelTimeOnToday.Name = "labelTimeOnToday";
			this.labelTimeOnToday.Size = new System.Drawing.Size(120, 20);
			this.labelTimeOnToday.Text = "Time on today:";
			// 
			// textBoxTimeOnToday
			// 
			this.textBoxTimeOnToday.Location = new System.Drawing.Point(140, 104);
			this.textBoxTimeOnToday.Name = "textBoxTimeOnToday";
			this.textBoxTimeOnToday.ReadOnly = true;
			this.textBoxTimeOnToday.Size = new System.Drawing.Size(172, 20);
			this.textBoxTimeOnToday.TabStop = false;
			// 
			// labelInputCardType
			// 
			this.labelInputCardType.Location = new System.Drawing.Point(12, 136);
			this.labelInputCardType.Name = "labelInputCardType";
			this.labelInputCardType.Size = new System.Drawing.Size(120, 20);
			this.labelInputCardType.Text = "Input card type:";
			// 
			// textBoxInputCardType
			// 
			this.textBoxInputCardType.Location = new System.Drawing.Point(140, 134);
			this.textBoxInputCardType.Name = "textBoxInputCardType";
			this.textBoxInputCardType.ReadOnly = true;
			this.textBoxInputCardType.Size = new System.Drawing.Size(172, 20);
			this.textBoxInputCardType.TabStop = false;
			// 
			// labelLogPeriod
			// 
			this.labelLogPeriod.Location = new System.Drawing.Point(12, 166);
			this.labelLogPeriod.Name = "labelLogPeriod";
			this.labelLogPeriod.Size = new System.Drawing.Size(120, 20);
			this.labelLogPeriod.Text = "Log period (minutes):";
			// 
			// numericUpDownLogPeriod
			// 
			this.numericUpDownLogPeriod.Location = new System.Drawing.Point(140, 164);
			this.numericUpDownLogPeriod.Maximum = new decimal(1440);
			this.numericUpDownLogPeriod.Minimum = new decimal(5);
			this.numericUpDownLogPeriod.Name = "numericUpDownLogPeriod";
			this.numericUpDownLogPeriod.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownLogPeriod.TabIndex = 1;
			this.numericUpDownLogPeriod.Value = new decimal(5);
			this.numericUpDownLogPeriod.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// tabPageAlarms
			// 
			this.tabPageAlarms.Controls.Add(this.labelOnTimeAlarm);
			this.tabPageAlarms.Controls.Add(this.numericUpDownOnTimeAlarm);
			this.tabPageAlarms.Controls.Add(this.labelOffTimeAlarm);
			this.tabPageAlarms.Controls.Add(this.numericUpDownOffTimeAlarm);
			this.tabPageAlarms.Controls.Add(this.checkBoxAlarmRelay);
			this.tabPageAlarms.Controls.Add(this.checkBoxDialOutOnAlarm);
			this.tabPageAlarms.Controls.Add(this.textBoxAlarmStatus);
			this.tabPageAlarms.Controls.Add(this.buttonClearAlarm);
			this.tabPageAlarms.Location = new System.Drawing.Point(4, 22);
			this.tabPageAlarms.Name = "tabPageAlarms";
			this.tabPageAlarms.Size = new System.Drawing.Size(328, 222);
			this.tabPageAlarms.TabIndex = 1;
			this.tabPageAlarms.Text = "Alarms";
			// 
			// labelOnTimeAlarm
			// 
			this.labelOnTimeAlarm.Location = new System.Drawing.Point(12, 16);
			this.labelOnTimeAlarm.Name = "labelOnTimeAlarm";
			this.labelOnTimeAlarm.Size = new System.Drawing.Size(180, 20);
			this.labelOnTimeAlarm.Text = "On-time alarm (minutes):";
			// 
			// numericUpDownOnTimeAlarm
			// 
			this.numericUpDownOnTimeAlarm.Location = new System.Drawing.Point(200, 14);
			this.numericUpDownOnTimeAlarm.Maximum = new decimal(1440);
			this.numericUpDownOnTimeAlarm.Name = "numericUpDownOnTimeAlarm";
			this.numericUpDownOnTimeAlarm.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownOnTimeAlarm.TabIndex = 0;
			this.numericUpDownOnTimeAlarm.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// labelOffTimeAlarm
			// 
			this.labelOffTimeAlarm.Location = new System.Drawing.Point(12, 46);
			this.labelOffTimeAlarm.Name = "labelOffTimeAlarm";
			this.labelOffTimeAlarm.Size = new System.Drawing.Size(180, 20);
			this.labelOffTimeAlarm.Text = "Off-time alarm (minutes):";
			// 
			// numericUpDownOffTimeAlarm
			// 
			this.numericUpDownOffTimeAlarm.Location = new System.Drawing.Point(200, 44);
			this.numericUpDownOffTimeAlarm.Maximum = new decimal(1440);
			this.numericUpDownOffTimeAlarm.Name = "numericUpDownOffTimeAlarm";
			this.numericUpDownOffTimeAlarm.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownOffTimeAlarm.TabIndex = 1;
			this.numericUpDownOffTimeAlarm.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// checkBoxAlarmRelay
			// 
			this.checkBoxAlarmRelay.Location = new System.Drawing.Point(12, 76);
			this.checkBoxAlarmRelay.Name = "checkBoxAlarmRelay";
			this.checkBoxAlarmRelay.Size = new System.Drawing.Size(250, 20);
			this.checkBoxAlarmRelay.TabIndex = 2;
			this.checkBoxAlarmRelay.Text = "Set alarm relay on alarm";
			this.checkBoxAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// checkBoxDialOutOnAlarm
			// 
			this.checkBoxDialOutOnAlarm.Location = new System.Drawing.Point(12, 100);
			this.checkBoxDialOutOnAlarm.Name = "checkBoxDialOutOnAlarm";
			this.checkBoxDialOutOnAlarm.Size = new System.Drawing.Size(250, 20);
			this.checkBoxDialOutOnAlarm.TabIndex = 3;
			this.checkBoxDialOutOnAlarm.Text = "Dial out on alarm";
			this.checkBoxDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			// 
			// textBoxAlarmStatus
			// 
			this.textBoxAlarmStatus.Location = new System.Drawing.Point(12, 136);
			this.textBoxAlarmStatus.Name = "textBoxAlarmStatus";
			this.textBoxAlarmStatus.ReadOnly = true;
			this.textBoxAlarmStatus.Size = new System.Drawing.Size(200, 20);
			this.textBoxAlarmStatus.TabStop = false;
			// 
			// buttonClearAlarm
			// 
			this.buttonClearAlarm.Location = new System.Drawing.Point(220, 134);
			this.buttonClearAlarm.Name = "buttonClearAlarm";
			this.buttonClearAlarm.Size = new System.Drawing.Size(92, 23);
			this.buttonClearAlarm.TabIndex = 4;
			this.buttonClearAlarm.Text = "Clear Alarm";
			this.buttonClearAlarm.Click += new System.EventHandler(this.buttonClearAlarm_Click);
			// 
			// buttonOK
			// 
			this.buttonOK.Location = new System.Drawing.Point(110, 264);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 1;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(190, 264);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 2;
			this.buttonCancel.Text = "Cancel";
			// 
			// buttonApply
			// 
			this.buttonApply.Enabled = false;
			this.buttonApply.Location = new System.Drawing.Point(270, 264);
			this.buttonApply.Name = "buttonApply";
			this.buttonApply.Size = new System.Drawing.Size(75, 23);
			this.buttonApply.TabIndex = 3;
			this.buttonApply.Text = "Apply";
			this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
			// 
			// ContactPropertiesDialog
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(352, 296);
			this.Controls.Add(this.tabControlProperties);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonApply);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ContactPropertiesDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Contact Properties";
			this.Load += new System.EventHandler(this.ContactPropertiesDialog_Load);
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownOnTimeAlarm)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownOffTimeAlarm)).EndInit();
			this.tabPageGeneral.ResumeLayout(false);
			this.tabPageGeneral.PerformLayout();
			this.tabPageAlarms.ResumeLayout(false);
			this.tabPageAlarms.PerformLayout();
			this.tabControlProperties.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		private void ContactPropertiesDialog_Load(object sender, System.EventArgs e)
		{
			InitializeDialog();
		}

		/// <summary>
		/// Refreshes the contact's state and time on today from the controller, then fills the
		/// controls. Values outside a spinner's range are shown at its nearest limit.
		/// </summary>
		private void InitializeDialog()
		{
			// The refresh comes first so that the state, time on today and other values read below
			// are current.
			controller.DownloadAndProcessIDCommand(contact);

			this.Text = contact.ToString();
			textBoxName.Text = contact.Name;
			textBoxLocation.Text = contact.Location.ToString();
			textBoxCurrentState.Text = contact.CurrentState;
			// TotalMinutes can have a fraction, so 90 seconds shows as "1.5 min".
			textBoxTimeOnToday.Text = contact.TimeOnToday.TotalMinutes.ToString() + " min";
			textBoxInputCardType.Text = contact.InputCardTypeString;
			// A stored period of 2 minutes is shown as 5; because the flag is reset below, that 5
			// is written back only if the user edits something and applies.
			numericUpDownLogPeriod.Value = Clamp(numericUpDownLogPeriod, contact.LogPeriod.TotalMinutes);
			numericUpDownOnTimeAlarm.Value = Clamp(numericUpDownOnTimeAlarm, contact.OnTimeAlarm.TotalMinutes);
			numericUpDownOffTimeAlarm.Value = Clamp(numericUpDownOffTimeAlarm, contact.OffTimeAlarm.TotalMinutes);
			checkBoxAlarmRelay.Checked = contact.SetAlarmRelay;
			checkBoxDialOutOnAlarm.Checked = contact.DialOutOnAlarm;
			ShowAlarmStatus();

			// Filling the controls raised their change handlers: the dialog opens unchanged.
			buttonApply.Enabled = false;
			changed = false;
		}

		/// <summary>
		/// Converts the minutes to decimal and pins them between the spinner's Minimum and Maximum,
		/// so 2000 becomes 1440 for a maximum of 1440.
		/// </summary>
		private static decimal Clamp(NumericUpDown control, double value)
		{
			return Math.Max(control.Minimum, Math.Min(control.Maximum, Convert.ToDecimal(value)));
		}

		private void ShowAlarmStatus()
		{
			textBoxAlarmStatus.Text = contact.Alarmed ? "This contact is in alarm state." : "This contact is not in alarm state.";
			buttonClearAlarm.Enabled = contact.Alarmed;
		}

		private void EnableApplyButton(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// Without pending edits, the dialog closes without setting DialogResult to OK.
			if (changed)
			{
				buttonApply_Click(sender, e);
				this.DialogResult = DialogResult.OK;
			}
			this.Close();
		}

		private void buttonApply_Click(object sender, System.EventArgs e)
		{
			if (changed)
			{
				contact.Name = textBoxName.Text;
				contact.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownLogPeriod.Value));
				contact.OnTimeAlarm = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownOnTimeAlarm.Value));
				contact.OffTimeAlarm = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownOffTimeAlarm.Value));
				contact.SetAlarmRelay = checkBoxAlarmRelay.Checked;
				contact.DialOutOnAlarm = checkBoxDialOutOnAlarm.Checked;

				// The contact already holds the new values when handlers run, and the flag is
				// cleared only after they return.
				if (OnChanged != null)
					OnChanged(this, EventArgs.Empty);
				changed = false;
				buttonApply.Enabled = false;
			}
		}

		/// <summary>
		/// Goes straight to the controller; the dialog's pending edits are not touched.
		/// </summary>
		private void buttonClearAlarm_Click(object sender, System.EventArgs e)
		{
			// On success, only the local Alarmed flag is reset and the status redrawn, which also
			// disables Clear Alarm; on failure nothing changes.
			if (controller.ClearIOAlarm((MultiflexInput)contact))
			{
				contact.Alarmed = false;
				ShowAlarmStatus();
				MessageBox.Show("Alarm cleared successfully", "Clear Alarm", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			else
				MessageBox.Show("Clearing of alarm has failed.", "Clear Alarm", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}
	}
}
