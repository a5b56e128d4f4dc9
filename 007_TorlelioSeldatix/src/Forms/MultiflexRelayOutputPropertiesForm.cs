/*
 * Edits one relay output and drives the controller's relay commands. Load downloads the relay's
 * diagnostics and timed events, fills every tab from the relay and subscribes to its state and
 * timing events; FormClosed removes those subscriptions. Each editable control on the General,
 * Control and Alarms tabs calls EnableApplyButton, which sets the changed flag that Apply and OK
 * test, and Apply copies every field into the relay before raising OnChanged. The timed-event,
 * prime, alarm and refresh buttons call the controller directly and redraw from the relay, so
 * Controller must be set before the form loads.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Properties of a relay output, opened from the Live View. The General, Control and Alarms
	/// tabs edit what the controller's output setup, configuration and alarm commands carry; Apply
	/// writes them to the relay and raises OnChanged, whose handler ends the update so that the
	/// controller sends them. The Timed Events tab (event cycle, add, change, delete), Prime, Clear
	/// Alarm and the Diagnostics refresh act on the controller at once.
	/// Inputs, Outputs and Controller are set by the opener before ShowDialog.
	/// </summary>
	public class MultiflexRelayOutputPropertiesForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TabControl tabControlProperties;
		private System.Windows.Forms.TabPage tabPageGeneral;
		private System.Windows.Forms.TabPage tabPageControl;
		private System.Windows.Forms.TabPage tabPageAlarms;
		private System.Windows.Forms.TabPage tabPageTimedEvents;
		private System.Windows.Forms.TabPage tabPageDiagnostics;
		// General
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.TextBox textBoxLocation;
		private System.Windows.Forms.NumericUpDown numericUpDownLogPeriod;
		private System.Windows.Forms.NumericUpDown numericUpDownPrimeMinutes;
		private System.Windows.Forms.Button buttonPrime;
		// Control
		private System.Windows.Forms.TextBox textBoxControlEquation;
		private System.Windows.Forms.TextBox textBoxTurnOnSetpoint;
		private System.Windows.Forms.TextBox textBoxTurnOffSetpoint;
		private System.Windows.Forms.ComboBox comboBoxSetpointControl;
		private System.Windows.Forms.CheckBox checkBoxSetpointDuringEvents;
		private System.Windows.Forms.TextBox textBoxVolumeSetpoint;
		private System.Windows.Forms.NumericUpDown numericUpDownOnTimeSetpoint;
		private System.Windows.Forms.TextBox textBoxInterlockEquation;
		private System.Windows.Forms.TextBox textBoxBlockingRelaysEquation;
		private System.Windows.Forms.TextBox textBoxSpecialControl;
		// Alarms
		private System.Windows.Forms.NumericUpDown numericUpDownOnTimeAlarmPerActuation;
		private System.Windows.Forms.NumericUpDown numericUpDownOnTimeAlarmPerDay;
		private System.Windows.Forms.CheckBox checkBoxTurnOffWhenAlarmed;
		private System.Windows.Forms.CheckBox checkBoxAlarmRelay;
		private System.Windows.Forms.CheckBox checkBoxDialOutOnAlarm;
		private System.Windows.Forms.TextBox textBoxAlarmStatus;
		private System.Windows.Forms.Button buttonClearAlarm;
		// Timed events
		private System.Windows.Forms.ComboBox comboBoxEventCycle;
		private System.Windows.Forms.Button buttonSetEventCycle;
		private System.Windows.Forms.TextBox textBoxCurrentDay;
		private System.Windows.Forms.ListView listViewTimedEvents;
		private System.Windows.Forms.NumericUpDown numericUpDownStartDay;
		private System.Windows.Forms.DateTimePicker dateTimePickerStartTime;
		private System.Windows.Forms.NumericUpDown numericUpDownEventMinutes;
		private System.Windows.Forms.ComboBox comboBoxEventFrequency;
		private System.Windows.Forms.Button buttonAddEvent;
		private System.Windows.Forms.Button buttonChangeEvent;
		private System.Windows.Forms.Button buttonDeleteEvent;
		private System.Windows.Forms.Button buttonDeleteAllEvents;
		// Diagnostics
		private System.Windows.Forms.TextBox textBoxState;
		private System.Windows.Forms.TextBox textBoxControlType;
		private System.Windows.Forms.TextBox textBoxControlValue;
		private System.Windows.Forms.TextBox textBoxTimeOnToday;
		private System.Windows.Forms.TextBox textBoxTimeOnThisActuation;
		private System.Windows.Forms.TextBox textBoxTimeOwed;
		private System.Windows.Forms.Button buttonRefreshDiagnostics;

		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;

		/// <summary>
		/// The relay is edited in place: Apply writes straight into it, so Cancel after Apply does
		/// not undo those writes.
		/// </summary>
		private MultiflexRelayOutput relay;
		private ArrayList inputs;
		private ArrayList outputs;
		private MultiflexSeriesController controller;
		/// <summary>
		/// Set by any edit, and cleared once the dialog is filled on Load and after each Apply.
		/// </summary>
		private bool changed;

		public delegate void ChangedEventHandler(object sender, System.EventArgs e);
		/// <summary>
		/// Raised by Apply, and by OK when edits are pending, after the relay has been updated.
		/// </summary>
		public event ChangedEventHandler OnChanged;

		public MultiflexRelayOutputPropertiesForm(Output relay)
		{
			InitializeComponent();

			// The cast throws InvalidCastException when the output is not a MultiflexRelayOutput.
			this.relay = (MultiflexRelayOutput)relay;
		}

		public MultiflexRelayOutput Relay
		{
			get { return relay; }
		}

		/// <summary>
		/// The controller's inputs, in location order: the control equation's first letter names
		/// the input whose type decides which setpoints are sent.
		/// </summary>
		public ArrayList Inputs
		{
			// May stay null; ControllingInputType then keeps the relay's current input type.
			get { return inputs; }
			set { inputs = value; }
		}

		public ArrayList Outputs
		{
			get { return outputs; }
			set { outputs = value; }
		}

		public MultiflexSeriesController Controller
		{
			get { return controller; }
			set { controller = value; }
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Builds the tabs with the row helpers below. Edits on General, Control and Alarms call
		/// EnableApplyButton, while the prime minutes and the Timed Events controls do not, since
		/// only their own buttons read them. The event list covers rows 2 to 5 (y 60 to 160), and
		/// OK, Cancel and Apply are moved below the tab control, which ends at y = 328.
		/// </summary>
		private void InitializeComponent()
		{
			this.tabControlProperties = new System.Windows.Forms.TabControl();
			this.tabPageGeneral = NewPage("General");
			this.tabPageControl = NewPage("Control");
			this.tabPageAlarms = NewPage("Alarms");
			this.tabPageTimedEvents = NewPage("Timed Events");
			this.tabPageDiagnostics = NewPage("Diagnostics");
			this.SuspendLayout();
			// 
			// tabControlProperties
			// 
			this.tabControlProperties.Controls.AddRange(new Control[] { this.tabPageGeneral, this.tabPageControl, this.tabPageAlarms, this.tabPageTimedEvents, this.tabPageDiagnostics });
			this.tabControlProperties.Location = new System.Drawing.Point(8, 8);
			this.tabControlProperties.Name = "tabControlProperties";
			this.tabControlProperties.SelectedIndex = 0;
			this.tabControlProperties.Size = new System.Drawing.Size(416, 320);
			// 
			// tabPageGeneral
			// 
			this.textBoxName = AddRow(this.tabPageGeneral, 0, "Name:", new TextBox());
			this.textBoxName.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxLocation = AddRow(this.tabPageGeneral, 1, "Location:", ReadOnlyBox());
			this.numericUpDownLogPeriod = AddRow(this.tabPageGeneral, 2, "Log period (minutes):", NewNumber(5, 1440, 0));
			this.numericUpDownLogPeriod.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			this.numericUpDownPrimeMinutes = AddRow(this.tabPageGeneral, 4, "Prime for (minutes):", NewNumber(1, 60, 0));
			this.numericUpDownPrimeMinutes.Value = 1;
			this.buttonPrime = NewButton(this.tabPageGeneral, "Prime", 330, 4);
			this.buttonPrime.Click += new System.EventHandler(this.buttonPrime_Click);
			// 
			// tabPageControl
			// 
			this.textBoxControlEquation = AddRow(this.tabPageControl, 0, "Control equation:", new TextBox());
			this.textBoxControlEquation.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxTurnOnSetpoint = AddRow(this.tabPageControl, 1, "Turn-on setpoint:", new TextBox());
			this.textBoxTurnOnSetpoint.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxTurnOffSetpoint = AddRow(this.tabPageControl, 2, "Turn-off setpoint:", new TextBox());
			this.textBoxTurnOffSetpoint.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.comboBoxSetpointControl = AddRow(this.tabPageControl, 3, "Setpoint control:", NewList("Falling setpoint", "Rising setpoint", "Between setpoints"));
			this.comboBoxSetpointControl.SelectedIndexChanged += new System.EventHandler(this.EnableApplyButton);
			this.checkBoxSetpointDuringEvents = AddRow(this.tabPageControl, 4, "", NewCheck("Setpoint control during timed events"));
			this.checkBoxSetpointDuringEvents.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxVolumeSetpoint = AddRow(this.tabPageControl, 5, "Volume setpoint (meter):", new TextBox());
			this.textBoxVolumeSetpoint.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.numericUpDownOnTimeSetpoint = AddRow(this.tabPageControl, 6, "On-time setpoint (seconds):", NewNumber(0, 86400, 0));
			this.numericUpDownOnTimeSetpoint.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxInterlockEquation = AddRow(this.tabPageControl, 7, "Interlocking contacts:", new TextBox());
			this.textBoxInterlockEquation.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxBlockingRelaysEquation = AddRow(this.tabPageControl, 8, "Blocking relays:", new TextBox());
			this.textBoxBlockingRelaysEquation.TextChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxSpecialControl = AddRow(this.tabPageControl, 9, "Special control:", ReadOnlyBox());
			// 
			// tabPageAlarms
			// 
			this.numericUpDownOnTimeAlarmPerActuation = AddRow(this.tabPageAlarms, 0, "On-time alarm per actuation (min):", NewNumber(0, 1440, 0));
			this.numericUpDownOnTimeAlarmPerActuation.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			this.numericUpDownOnTimeAlarmPerDay = AddRow(this.tabPageAlarms, 1, "On-time alarm per day (min):", NewNumber(0, 1440, 0));
			this.numericUpDownOnTimeAlarmPerDay.ValueChanged += new System.EventHandler(this.EnableApplyButton);
			this.checkBoxTurnOffWhenAlarmed = AddRow(this.tabPageAlarms, 2, "", NewCheck("Turn relay off when alarmed"));
			this.checkBoxTurnOffWhenAlarmed.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			this.checkBoxAlarmRelay = AddRow(this.tabPageAlarms, 3, "", NewCheck("Set alarm relay on alarm"));
			this.checkBoxAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			this.checkBoxDialOutOnAlarm = AddRow(this.tabPageAlarms, 4, "", NewCheck("Dial out on alarm"));
			this.checkBoxDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
			this.textBoxAlarmStatus = AddRow(this.tabPageAlarms, 5, "Alarm status:", ReadOnlyBox());
			this.buttonClearAlarm = NewButton(this.tabPageAlarms, "Clear Alarm", 330, 6);
			this.buttonClearAlarm.Click += new System.EventHandler(this.buttonClearAlarm_Click);
			// 
			// tabPageTimedEvents
			// 
			this.comboBoxEventCycle = AddRow(this.tabPageTimedEvents, 0, "Event cycle:", NewList("Daily (1 day)", "Weekly (7 days)", "Monthly (28 days)"));
			this.buttonSetEventCycle = NewButton(this.tabPageTimedEvents, "Set Cycle", 330, 0);
			this.buttonSetEventCycle.Click += new System.EventHandler(this.buttonSetEventCycle_Click);
			this.textBoxCurrentDay = AddRow(this.tabPageTimedEvents, 1, "Current day of cycle:", ReadOnlyBox());
			this.listViewTimedEvents = new System.Windows.Forms.ListView();
			this.listViewTimedEvents.Columns.Add("ID", 40);
			this.listViewTimedEvents.Columns.Add("Start day", 70);
			this.listViewTimedEvents.Columns.Add("Start time", 80);
			this.listViewTimedEvents.Columns.Add("On (minutes)", 90);
			this.listViewTimedEvents.FullRowSelect = true;
			this.listViewTimedEvents.HideSelection = false;
			this.listViewTimedEvents.Location = new System.Drawing.Point(8, 60);
			this.listViewTimedEvents.MultiSelect = false;
			this.listViewTimedEvents.Name = "listViewTimedEvents";
			this.listViewTimedEvents.Size = new System.Drawing.Size(392, 100);
			this.listViewTimedEvents.View = System.Windows.Forms.View.Details;
			this.listViewTimedEvents.SelectedIndexChanged += new System.EventHandler(this.listViewTimedEvents_SelectedIndexChanged);
			this.tabPageTimedEvents.Controls.Add(this.listViewTimedEvents);
			this.numericUpDownStartDay = AddRow(this.tabPageTimedEvents, 6, "Start day:", NewNumber(1, 28, 0));
			this.dateTimePickerStartTime = AddRow(this.tabPageTimedEvents, 7, "Start time:", new DateTimePicker());
			this.dateTimePickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dateTimePickerStartTime.CustomFormat = "HH:mm";
			this.dateTimePickerStartTime.ShowUpDown = true;
			this.numericUpDownEventMinutes = AddRow(this.tabPageTimedEvents, 8, "On for (minutes):", NewNumber(1, 1440, 0));
			this.comboBoxEventFrequency = AddRow(this.tabPageTimedEvents, 9, "Repeat (new events):", NewList("Once", "Alternate", "Every"));
			this.comboBoxEventFrequency.SelectedIndex = 0;
			this.buttonAddEvent = NewButton(this.tabPageTimedEvents, "Add", 330, 6);
			this.buttonAddEvent.Click += new System.EventHandler(this.buttonAddEvent_Click);
			this.buttonChangeEvent = NewButton(this.tabPageTimedEvents, "Change", 330, 7);
			this.buttonChangeEvent.Click += new System.EventHandler(this.buttonChangeEvent_Click);
			this.buttonDeleteEvent = NewButton(this.tabPageTimedEvents, "Delete", 330, 8);
			this.buttonDeleteEvent.Click += new System.EventHandler(this.buttonDeleteEvent_Click);
			this.buttonDeleteAllEvents = NewButton(this.tabPageTimedEvents, "Delete All", 330, 9);
			this.buttonDeleteAllEvents.Click += new System.EventHandler(this.buttonDeleteAllEvents_Click);
			// 
			// tabPageDiagnostics
			// 
			this.textBoxState = AddRow(this.tabPageDiagnostics, 0, "State:", ReadOnlyBox());
			this.textBoxControlType = AddRow(this.tabPageDiagnostics, 1, "Control type:", ReadOnlyBox());
			this.textBoxControlValue = AddRow(this.tabPageDiagnostics, 2, "Control value:", ReadOnlyBox());
			this.textBoxTimeOnToday = AddRow(this.tabPageDiagnostics, 3, "Time on today:", ReadOnlyBox());
			this.textBoxTimeOnThisActuation = AddRow(this.tabPageDiagnostics, 4, "Time on this actuation:", ReadOnlyBox());
			this.textBoxTimeOwed = AddRow(this.tabPageDiagnostics, 5, "Time owed:", ReadOnlyBox());
			this.buttonRefreshDiagnostics = NewButton(this.tabPageDiagnostics, "Refresh", 330, 6);
			this.buttonRefreshDiagnostics.Click += new System.EventHandler(this.buttonRefreshDiagnostics_Click);
			// 
			// buttonOK, buttonCancel, buttonApply
			// 
			this.buttonOK = NewButton(this, "OK", 188, 0);
			this.buttonOK.Location = new System.Drawing.Point(188, 336);
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			this.buttonCancel = NewButton(this, "Cancel", 268, 0);
			this.buttonCancel.Location = new System.Drawing.Point(268, 336);
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonApply = NewButton(this, "Apply", 348, 0);
			this.buttonApply.Location = new System.Drawing.Point(348, 336);
			this.buttonApply.Enabled = false;
			this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
			// 
			// MultiflexRelayOutputPropertiesForm
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(432, 368);
			this.Controls.Add(this.tabControlProperties);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MultiflexRelayOutputPropertiesForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Relay Output Properties";
			this.Load += new System.EventHandler(this.MultiflexRelayOutputPropertiesForm_Load);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MultiflexRelayOutputPropertiesForm_FormClosed);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Names the page after its caption without spaces: Timed Events gives tabPageTimedEvents.
		/// </summary>
		private static TabPage NewPage(string text)
		{
			TabPage page = new TabPage(text);
			page.Name = "tabPage" + text.Replace(" ", "");
			return page;
		}

		/// <summary>
		/// One row of a tab: a label at the left and the control beside it, 26 pixels a row.
		/// </summary>
		private static T AddRow<T>(TabPage page, int row, string label, T control) where T : Control
		{
			// Rows are 26 pixels apart from y = 12, so row 4 is at y = 116. The caption sits 2
			// pixels lower to line up with the control's text.
			int y = 12 + row * 26;
			if (label.Length > 0)
			{
				Label caption = new Label();
				caption.Location = new System.Drawing.Point(8, y + 2);
				caption.Size = new System.Drawing.Size(180, 20);
				caption.Text = label;
				page.Controls.Add(caption);
				control.Location = new System.Drawing.Point(190, y);
				// Width follows the control: 210 for a check box, 130 for a list, 92 for anything
				// else.
				control.Size = new System.Drawing.Size(control is CheckBox ? 210 : (control is ComboBox ? 130 : 92), 20);
			}
			else
			{
				// With no caption, the control takes the full row width from the left edge.
				control.Location = new System.Drawing.Point(8, y);
				control.Size = new System.Drawing.Size(392, 20);
			}
			page.Controls.Add(control);
			return control;
		}

		private static TextBox ReadOnlyBox()
		{
			TextBox box = new TextBox();
			box.ReadOnly = true;
			box.TabStop = false;
			return box;
		}

		private static NumericUpDown NewNumber(int minimum, int maximum, int decimals)
		{
			NumericUpDown number = new NumericUpDown();
			number.Minimum = minimum;
			number.Maximum = maximum;
			number.DecimalPlaces = decimals;
			return number;
		}

		private static ComboBox NewList(params string[] items)
		{
			ComboBox list = new ComboBox();
			list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			list.Items.AddRange(items);
			return list;
		}

		private static CheckBox NewCheck(string text)
		{
			CheckBox check = new CheckBox();
			check.Text = text;
			return check;
		}

		private static Button NewButton(Control parent, string text, int x, int row)
		{
			Button button = new Button();
			// Buttons sit 2 pixels above the matching AddRow row (10 against 12 + row * 26), so a
			// 23-pixel button lines up with a 20-pixel control.
			button.Location = new System.Drawing.Point(x, 10 + row * 26);
			button.Size = new System.Drawing.Size(75, 23);
			button.Text = text;
			parent.Controls.Add(button);
			return button;
		}
		#endregion

		private void MultiflexRelayOutputPropertiesForm_Load(object sender, System.EventArgs e)
		{
			// Filled before subscribing, so no diagnostic event can redraw controls that are still
			// empty.
			InitializeDialog();

			// The poll timer changes these on its own thread; the Diagnostics tab follows them.
			relay.OnStateChange += new MultiflexRelayOutput.RelayOnOffStateEventHandler(this.relay_DiagnosticChanged);
			relay.OnTimeOwedChanged += new MultiflexRelayOutput.TimeOwedChangedHandler(this.relay_DiagnosticChanged);
			relay.OnTimeOnThisActuationChanged += new MultiflexRelayOutput.TimeOnThisActuationChangedHandler(this.relay_DiagnosticChanged);
		}

		private void MultiflexRelayOutputPropertiesForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			// A new delegate with the same target and method equals the one added on Load, so this
			// removes it and the relay stops calling into the closed form.
			relay.OnStateChange -= new MultiflexRelayOutput.RelayOnOffStateEventHandler(this.relay_DiagnosticChanged);
			relay.OnTimeOwedChanged -= new MultiflexRelayOutput.TimeOwedChangedHandler(this.relay_DiagnosticChanged);
			relay.OnTimeOnThisActuationChanged -= new MultiflexRelayOutput.TimeOnThisActuationChangedHandler(this.relay_DiagnosticChanged);
		}

		/// <summary>
		/// Reads the relay's diagnostics and timed events from the controller, then fills every tab.
		/// </summary>
		private void InitializeDialog()
		{
			// Read before filling so that the Diagnostics and Timed Events tabs show what the
			// controller holds now.
			controller.DownloadRelayDiagnostics(relay);
			controller.GetTimedEvents(relay);

			this.Text = relay.ToString();
			textBoxName.Text = relay.Name;
			// Location counts from zero, so location 0 shows as Relay 1.
			textBoxLocation.Text = "Relay " + ((int)relay.Location + 1).ToString();
			// NumericUpDown.Value throws outside Minimum to Maximum, so Clamp pulls relay values
			// into range: a 0-minute log period shows as 5.
			numericUpDownLogPeriod.Value = Clamp(numericUpDownLogPeriod, relay.LogPeriod.TotalMinutes);

			textBoxControlEquation.Text = relay.ControlEquation;
			textBoxTurnOnSetpoint.Text = relay.TurnOnSetpoint.ToString();
			textBoxTurnOffSetpoint.Text = relay.TurnOffSetpoint.ToString();
			// The list items must stay in the order of the enum's values; an index outside 0 to 2
			// throws.
			comboBoxSetpointControl.SelectedIndex = (int)relay.SetpointControl;
			checkBoxSetpointDuringEvents.Checked = relay.SetpointDuringEvents;
			textBoxVolumeSetpoint.Text = relay.VolumeSetpoint.ToString();
			numericUpDownOnTimeSetpoint.Value = Clamp(numericUpDownOnTimeSetpoint, relay.OnTimeSetpoint.TotalSeconds);
			textBoxInterlockEquation.Text = relay.InterlockEquation;
			textBoxBlockingRelaysEquation.Text = relay.BlockingRelaysEquation;
			textBoxSpecialControl.Text = relay.SpecialControl == null ? "" : relay.SpecialControl.SpecialControlType.ToString();

			numericUpDownOnTimeAlarmPerActuation.Value = Clamp(numericUpDownOnTimeAlarmPerActuation, relay.OnTimeAlarmPerActuation.TotalMinutes);
			numericUpDownOnTimeAlarmPerDay.Value = Clamp(numericUpDownOnTimeAlarmPerDay, relay.OnTimeAlarmPerDay.TotalMinutes);
			checkBoxTurnOffWhenAlarmed.Checked = relay.TurnOffWhenAlarmed;
			checkBoxAlarmRelay.Checked = relay.SetAlarmRelayOnAlarm;
			checkBoxDialOutOnAlarm.Checked = relay.DialOutOnAlarm;
			ShowAlarmStatus();

			comboBoxEventCycle.SelectedIndex = (int)relay.EventCycle;
			ShowTimedEvents();
			ShowDiagnostics();

			// Filling the controls raised their change handlers: the dialog opens unchanged.
			buttonApply.Enabled = false;
			changed = false;
		}

		private static decimal Clamp(NumericUpDown control, double value)
		{
			// For example, 90000 seconds on the 0 to 86400 on-time control gives 86400.
			return Math.Max(control.Minimum, Math.Min(control.Maximum, Convert.ToDecimal(value)));
		}

		private void EnableApplyButton(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		#region OK, Apply
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// Without pending edits DialogResult stays None, and a modal form closed that way
			// reports Cancel to its caller.
			if (changed)
			{
				// If Apply throws, Close is not reached and the edits stay pending.
				buttonApply_Click(sender, e);
				this.DialogResult = DialogResult.OK;
			}
			this.Close();
		}

		private void buttonApply_Click(object sender, System.EventArgs e)
		{
			if (changed)
			{
				// Fields are written one by one in this order. The first one that fails leaves the
				// earlier ones written, skips OnChanged and keeps changed set.
				relay.Name = textBoxName.Text;
				relay.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownLogPeriod.Value));

				relay.ControlEquation = textBoxControlEquation.Text.Trim();
				// Derived from the trimmed equation just stored, so it must follow that
				// assignment.
				relay.ControlledByInputType = ControllingInputType(relay.ControlEquation);
				// Convert.ToSingle parses with the current culture and throws FormatException on
				// text that is not a number, empty text included.
				relay.TurnOnSetpoint = Convert.ToSingle(textBoxTurnOnSetpoint.Text);
				relay.TurnOffSetpoint = Convert.ToSingle(textBoxTurnOffSetpoint.Text);
				relay.SetpointControl = (MultiflexRelayOutput.SetpointControlTypes)comboBoxSetpointControl.SelectedIndex;
				relay.SetpointDuringEvents = checkBoxSetpointDuringEvents.Checked;
				relay.VolumeSetpoint = Convert.ToSingle(textBoxVolumeSetpoint.Text);
				relay.OnTimeSetpoint = TimeSpan.FromSeconds(Convert.ToDouble(numericUpDownOnTimeSetpoint.Value));
				relay.InterlockEquation = textBoxInterlockEquation.Text.Trim();
				relay.BlockingRelaysEquation = textBoxBlockingRelaysEquation.Text.Trim();

				relay.OnTimeAlarmPerActuation = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownOnTimeAlarmPerActuation.Value));
				relay.OnTimeAlarmPerDay = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownOnTimeAlarmPerDay.Value));
				relay.TurnOffWhenAlarmed = checkBoxTurnOffWhenAlarmed.Checked;
				relay.SetAlarmRelayOnAlarm = checkBoxAlarmRelay.Checked;
				relay.DialOutOnAlarm = checkBoxDialOutOnAlarm.Checked;

				// Raised after every field is written, so the handler sees the whole set.
				if (OnChanged != null)
					OnChanged(this, EventArgs.Empty);
				changed = false;
				buttonApply.Enabled = false;
			}
		}

		/// <summary>
		/// The type of the input that the equation's first letter names (A-Z), as the controller
		/// reads it; an empty equation is controlled by nothing. Anything else keeps the type the
		/// relay has.
		/// </summary>
		private Input.InputType ControllingInputType(string equation)
		{
			if (equation.Length == 0)
				return Input.InputType.None;
			// For example, b+C gives 'B' - 'A' = 1, the second input. An equation starting with a
			// digit gives a negative index and keeps the relay's type.
			int index = Char.ToUpper(equation[0]) - 'A';
			if (inputs != null && index >= 0 && index < inputs.Count)
				return ((Input)inputs[index]).Type;
			return relay.ControlledByInputType;
		}
		#endregion

		#region Alarms
		private void ShowAlarmStatus()
		{
			// Shows the Alarmed flag as last set on the relay object; Clear Alarm is usable only
			// while it is true.
			textBoxAlarmStatus.Text = relay.Alarmed ? "In alarm" : "Not in alarm";
			buttonClearAlarm.Enabled = relay.Alarmed;
		}

		private void buttonClearAlarm_Click(object sender, System.EventArgs e)
		{
			if (controller.ClearIOAlarm((MultiflexOutput)relay))
			{
				// On success the flag is cleared locally rather than read back from the
				// controller.
				relay.Alarmed = false;
				ShowAlarmStatus();
				MessageBox.Show("Alarm cleared successfully", "Clear Alarm", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			else
				MessageBox.Show("Clearing of alarm has failed.", "Clear Alarm", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}
		#endregion

		#region Timed events
		private void ShowTimedEvents()
		{
			// The list is rebuilt from relay.TimedEvents. Each item's Tag holds the event object
			// itself, so Change and Delete act on it.
			listViewTimedEvents.Items.Clear();
			foreach (TimedEvent timedEvent in relay.TimedEvents)
			{
				ListViewItem item = new ListViewItem(timedEvent.EventID.ToString());
				item.SubItems.Add(timedEvent.StartDay.ToString());
				item.SubItems.Add(timedEvent.StartTime.ToString("HH:mm"));
				item.SubItems.Add(timedEvent.OnTime.TotalMinutes.ToString());
				item.Tag = timedEvent;
				listViewTimedEvents.Items.Add(item);
			}
			textBoxCurrentDay.Text = relay.CurrentDayInEventCycle.ToString();
		}

		private TimedEvent SelectedTimedEvent()
		{
			if (listViewTimedEvents.SelectedItems.Count == 0)
				return null;
			// The list allows one selection only, so the first selected item is the one.
			return (TimedEvent)listViewTimedEvents.SelectedItems[0].Tag;
		}

		private void listViewTimedEvents_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			TimedEvent timedEvent = SelectedTimedEvent();
			if (timedEvent != null)
			{
				numericUpDownStartDay.Value = Clamp(numericUpDownStartDay, timedEvent.StartDay);
				// The picker gets the full DateTime but shows only HH:mm; a date outside its
				// MinDate to MaxDate range throws.
				dateTimePickerStartTime.Value = timedEvent.StartTime;
				numericUpDownEventMinutes.Value = Clamp(numericUpDownEventMinutes, timedEvent.OnTime.TotalMinutes);
			}
		}

		/// <summary>
		/// The event cycle goes to the controller at once; the current day and the events are read
		/// back, since the cycle decides which start days exist.
		/// </summary>
		private void buttonSetEventCycle_Click(object sender, System.EventArgs e)
		{
			controller.SetRelayEventCycle(relay, (MultiflexRelayOutput.EventCycleTypes)comboBoxEventCycle.SelectedIndex);
			controller.GetCurrentDayOfEventCycle(relay);
			controller.GetTimedEvents(relay);
			// Reset from the relay so the list shows the cycle the relay now holds, not just the
			// one picked.
			comboBoxEventCycle.SelectedIndex = (int)relay.EventCycle;
			ShowTimedEvents();
		}

		/// <summary>
		/// Fills an event from the editing controls. ParentRelay is set first: the start day is
		/// checked against the relay's event cycle.
		/// </summary>
		private void FillTimedEvent(TimedEvent timedEvent)
		{
			timedEvent.ParentRelay = relay;
			timedEvent.StartDay = Convert.ToInt32(numericUpDownStartDay.Value);
			timedEvent.StartTime = dateTimePickerStartTime.Value;
			timedEvent.OnTime = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownEventMinutes.Value));
		}

		/// <summary>
		/// A new event has no ID yet, so the controller adds it; its reply is the relay's new list.
		/// </summary>
		private void buttonAddEvent_Click(object sender, System.EventArgs e)
		{
			TimedEvent timedEvent = new TimedEvent();
			FillTimedEvent(timedEvent);
			// Repeat applies only to new events; Change keeps the selected event's own frequency.
			timedEvent.EventFrequency = (TimedEvent.TimedEventFrequency)comboBoxEventFrequency.SelectedIndex;
			controller.SetTimedEvent(timedEvent);
			ShowTimedEvents();
		}

		private void buttonChangeEvent_Click(object sender, System.EventArgs e)
		{
			TimedEvent timedEvent = SelectedTimedEvent();
			if (timedEvent == null)
				return;
			// Fills the selected event object in place before sending it.
			FillTimedEvent(timedEvent);
			controller.SetTimedEvent(timedEvent);
			ShowTimedEvents();
		}

		private void buttonDeleteEvent_Click(object sender, System.EventArgs e)
		{
			TimedEvent timedEvent = SelectedTimedEvent();
			if (timedEvent == null)
				return;
			controller.DeleteTimedEvent(timedEvent);
			// The list is reloaded from the controller before redrawing, so the deleted event
			// drops out.
			controller.GetTimedEvents(relay);
			ShowTimedEvents();
		}

		private void buttonDeleteAllEvents_Click(object sender, System.EventArgs e)
		{
			// Asks first; anything but Yes leaves the events alone.
			if (MessageBox.Show(this, "Delete all timed events of " + relay.ToString() + "?", "Timed Events",
				MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
				return;
			controller.DeleteAllTimedEvents(relay);
			controller.GetTimedEvents(relay);
			ShowTimedEvents();
		}
		#endregion

		#region Diagnostics and prime
		private void ShowDiagnostics()
		{
			// For example, an on relay that is interlocked shows ON, interlocked.
			textBoxState.Text = (relay.On ? "ON" : "OFF") + (relay.IsLockedOutOnTime ? ", locked out" : "") + (relay.IsInterlocked ? ", interlocked" : "") + (relay.IsBlocked ? ", blocked" : "");
			textBoxControlType.Text = relay.ControlType;
			textBoxControlValue.Text = relay.ControlValue.ToString();
			textBoxTimeOnToday.Text = relay.TimeOnToday.ToString();
			textBoxTimeOnThisActuation.Text = relay.TimeOnThisActuation.ToString();
			textBoxTimeOwed.Text = relay.TimeOwed.ToString();
		}

		private void relay_DiagnosticChanged(object sender, EventArgs e)
		{
			// Relay events can arrive after the form is disposed or before its handle exists.
			// BeginInvoke needs a handle, so those events are skipped.
			if (this.IsDisposed || !this.IsHandleCreated)
				return;
			// BeginInvoke posts the redraw to the UI thread without making the relay's thread
			// wait.
			if (this.InvokeRequired)
				this.BeginInvoke(new MethodInvoker(this.ShowDiagnostics));
			else
				this.ShowDiagnostics();
		}

		private void buttonRefreshDiagnostics_Click(object sender, System.EventArgs e)
		{
			// Reads fresh values from the controller before redrawing.
			controller.DownloadRelayDiagnostics(relay);
			ShowDiagnostics();
		}

		/// <summary>
		/// Runs the relay for the given minutes; the controller's status is read back.
		/// </summary>
		private void buttonPrime_Click(object sender, System.EventArgs e)
		{
			// The prime minutes come from the 1 to 60 control on the General tab.
			controller.PrimeRelayOutput(relay, Convert.ToInt32(numericUpDownPrimeMinutes.Value));
			ShowDiagnostics();
		}
		#endregion
	}
}
