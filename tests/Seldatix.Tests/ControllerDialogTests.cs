/*
 * Drives the controller dialogs against an in-process simulator and checks each change on the
 * device side. xUnit builds a new instance per test, so every test gets a fresh simulator. Connect
 * logs on, downloads the configuration and keeps the controller so Dispose can disconnect it; a
 * test calls it before building a dialog, because the dialogs take the controller and its Inputs
 * and Outputs. Tests reach private designer fields through reflection, press buttons through Press
 * or Click, and wrap any step that may open a window in Modal.Run. They then read the simulator's
 * state, or its reply to a raw command, to confirm the edit arrived.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using MultiflexSimulator;
using Seldatix.TestSupport;
using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// The controller dialogs (007 Forms: system properties, sensor, meter, contact, relay, 4-20 mA
	/// output, calibration, clock) against the Multiflex simulator: each dialog's Apply path must
	/// change the device. The I/O dialogs are joined as the Live View joins them: OnChanged ends
	/// the update of the edited I/O, which sends it to the controller.
	/// </summary>
	public class ControllerDialogTests : IDisposable
	{
		/// <summary>
		/// Used both to start the simulator and to log on, so the two always agree.
		/// </summary>
		private const string Password = "secret";
		private readonly Simulator simulator;
		/// <summary>
		/// Stays null until Connect runs, which is why Dispose checks it.
		/// </summary>
		private MultiflexM10Controller controller;

		public ControllerDialogTests()
		{
			this.simulator = new Simulator(Password);
			this.simulator.Start(0, -1);
		}

		public void Dispose()
		{
			// Tests that never call Connect leave the field null, so only a connected controller
			// is disconnected, and this happens before the simulator stops.
			if (this.controller != null) this.controller.Disconnect();
			this.simulator.Stop();
		}

		/// <summary>Connects, logs on as the administrator and downloads the configuration.</summary>
		private MultiflexM10Controller Connect()
		{
			this.controller = Simulators.LoggedOnController(this.simulator, Password);
			// An empty list means the download opened no window, neither an error nor a prompt.
			Assert.Empty(Modal.Run(delegate { this.controller.DownloadFullConfiguration(); }));
			return this.controller;
		}

		private static T Get<T>(Form form, string name)
		{
			// GetField returns null for a wrong name, so a mistyped field name fails here with a
			// NullReferenceException, and a wrong T fails with an InvalidCastException.
			return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
		}

		/// <summary>Clicks a button as the user does, wherever its tab page is.</summary>
		private static void Press(Form form, string button)
		{
			// Invoking the protected OnClick raises Click directly, so the press does not depend
			// on the button's tab page being the one shown.
			typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Get<Button>(form, button), new object[] { EventArgs.Empty });
		}

		/// <summary>Presses a button and answers the windows it opens; returns their texts.</summary>
		private static List<string> Click(Form form, string button, Action<Form> answer = null)
		{
			// When given, answer receives each window the press opens; the log period helper test
			// uses it to fill in the helper and confirm it.
			return Modal.Run(delegate { Press(form, button); }, answer);
		}

		private static T Open<T>(T form) where T : Form
		{
			// Showing the form runs its loading code, which may talk to the controller; an empty
			// list asserts that loading opened no window.
			Assert.Empty(Modal.Run(delegate { form.Show(); }));
			return form;
		}

		/// <summary>Closing validates the form's controls, which may warn in a message box.</summary>
		private static void Close(Form form)
		{
			// The captured texts are discarded because a warning on close is allowed here.
			Modal.Run(delegate { form.Close(); });
		}

		private string Device(string command)
		{
			// Sends a raw command to the simulator as admin, bypassing the dialogs, so the test
			// sees what the device itself holds; the tests use CC and AR.
			return this.simulator.State.Execute(command, "admin");
		}

		[Fact]
		public void SystemProperties_Apply_SendsNamesAndModemSettings()
		{
			MultiflexSystemPropertiesForm form = Open(new MultiflexSystemPropertiesForm(this.Connect()));
			Get<TextBox>(form, "textBoxSiteName").Text = "River Site";
			Get<NumericUpDown>(form, "numericUpDownModemRingcount").Value = 6;
			Get<TextBox>(form, "textBoxModemInitString").Text = "ATS0=6";

			Assert.Empty(Click(form, "buttonApply"));

			Assert.Equal("River Site", this.simulator.State.SiteName);
			// The ring count and init string sit next to each other in the comma-separated CC
			// reply. The commas on both sides anchor the match: a ring count of 16 would give
			// ",16,ATS0=6," and fail.
			Assert.Contains(",6,ATS0=6,", this.Device("CC"));
			// This edit is made after Apply, so the assert below proves that OK also sends pending
			// edits before it closes and disposes the form.
			Get<TextBox>(form, "textBoxSiteName").Text = "Lake Site";
			Click(form, "buttonOK");
			Assert.Equal(new object[] { "Lake Site", true }, new object[] { this.simulator.State.SiteName, form.IsDisposed });
		}

		[Fact]
		public void SystemProperties_ClearAlarms_OneSystemAlarmThenAll()
		{
			this.simulator.State.Change(delegate(ControllerState s)
			{
				// 9.9 is above sensor A's high alarm, which the restore test shows is 8.5, so the
				// sensor alarm for pH Tower is active too.
				s.Input('A').Level = 9.9;
				((int[])typeof(ControllerState).GetField("adminAlarmState", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(s))[3] |= 0x2;
			});
			MultiflexSystemPropertiesForm form = Open(new MultiflexSystemPropertiesForm(this.Connect()));
			// The private alarm bit set above must enable this clear button; otherwise the test
			// stops here.
			Assert.True(Get<Button>(form, "buttonClearAlarmExternalSupply15V").Enabled);

			Click(form, "buttonClearAlarmExternalSupply15V");
			// Clearing the one system alarm leaves the sensor alarm in place, which the pH Tower
			// check two lines below confirms.
			Assert.DoesNotContain("15V External Supply", this.Device("AR"));
			Assert.False(Get<Button>(form, "buttonClearAlarmExternalSupply15V").Enabled);
			Assert.Contains("pH Tower", this.Device("AR"));

			Click(form, "buttonClearAlarms");
			// The clear-all button must empty both the device's AR reply and the dialog's alarm
			// grid.
			Assert.Contains("No Active Alarms", this.Device("AR"));
			Assert.Equal(0, ((DataTable)Get<DataGrid>(form, "dataGridActiveAlarms").DataSource).Rows.Count);
			Close(form);
		}

		[Fact]
		public void SystemProperties_SaveAndRestore_BringsBackTheSavedConfiguration()
		{
			// Relay 2 is given a special control with a parameter, so the saved file carries the
			// percent elements that are later blanked.
			this.simulator.State.Change(delegate(ControllerState s) { s.Relay(2).Special = "TC"; s.Relay(2).SpecialParameters[0] = "30"; });
			MultiflexSystemPropertiesForm form = Open(new MultiflexSystemPropertiesForm(this.Connect()));
			// A unique name keeps repeated runs from matching an older file in the list view.
			string name = "roundtrip-" + Guid.NewGuid().ToString("N");
			Get<TabControl>(form, "tabControlSystemPropertyPages").SelectedTab = Get<TabPage>(form, "tabPageSaveRestore");
			Get<TextBox>(form, "textBoxConfigurationName").Text = name;
			Get<TextBox>(form, "textBoxConfigurationDescription").Text = "before the change";
			List<string> saved = Click(form, "buttonSaveConfiguration");
			// Exactly one window must appear, and it must be the success message.
			Assert.StartsWith("Save And Restore: The configuration file was successfully saved.", Assert.Single(saved));
			ListViewItem item = Get<ListView>(form, "listViewSavedConfigFiles").FindItemWithText(name + ".txc");
			// Column 4 holds the saved file's path, which is used to edit the file and to delete
			// it in the finally block; column 1 holds the description.
			string path = item.SubItems[4].Text;
			try
			{
				Assert.Equal("before the change", item.SubItems[1].Text);
				// These edits, plus disabling relay 2 through the controller, happen after the
				// save, so each assert after the restore proves that the saved value came back.
				this.simulator.State.Change(delegate(ControllerState s)
				{
					s.Input('A').Name = "Changed";
					s.Input('A').HighAlarm = 9;
					s.Relay(1).SetpointA = "2500";
				});
				Assert.Empty(Modal.Run(delegate { this.controller.DisableIO((IO)this.controller.Outputs[1]); }));
				Assert.False(this.simulator.State.Relay(2).Enabled);

				// The restore acts on the selected list item.
				item.Selected = true;
				List<string> restored = Click(form, "buttonRestoreConfiguration");

				// The start notice is the second window the restore opens, and the completion
				// message is the last.
				Assert.StartsWith("Controller Restore: The Controller Restore process will begin.", restored[1]);
				Assert.StartsWith("Controller Restore Completed:", restored[restored.Count - 1]);
				SimulatedInput sensor = this.simulator.State.Input('A');
				Assert.Equal("pH Tower", sensor.Name);
				Assert.Equal(8.5, sensor.HighAlarm);
				Assert.Equal("2000", this.simulator.State.Relay(1).SetpointA);
				Assert.True(this.simulator.State.Relay(2).Enabled);
				Assert.Equal("Biocide", this.simulator.State.Relay(2).Name);

				// a special control whose percent fields are left empty restores too
				string text = File.ReadAllText(path);
				Assert.Contains("<PercentOfOnTime>", text);
				// Clearing the attributes first lets Delete succeed even if the file was saved
				// read-only.
				File.SetAttributes(path, FileAttributes.Normal);
				File.Delete(path);
				// The regex turns each filled percent element into an empty one; for example,
				// <PercentOfOnTime>25</PercentOfOnTime> becomes <PercentOfOnTime />. The \1 makes
				// the closing tag match the opening name.
				File.WriteAllText(path, System.Text.RegularExpressions.Regex.Replace(text, "<(PercentOfFiveMinutes|PercentOfOnTime)>[^<]*</\\1>", "<$1 />"));
				restored = Click(form, "buttonRestoreConfiguration");
				Assert.StartsWith("Controller Restore Completed:", restored[restored.Count - 1]);

				// a file that no longer reads stops the restore before anything is sent
				Assert.Empty(Modal.Run(delegate { this.controller.DisableIO((IO)this.controller.Outputs[1]); }));
				File.SetAttributes(path, FileAttributes.Normal);
				File.Delete(path);
				File.WriteAllText(path, "not a configuration");
				restored = Click(form, "buttonRestoreConfiguration");
				Assert.Contains(restored, m => m.Contains("An error occurred loading the .txc file"));
				Assert.DoesNotContain(restored, m => m.StartsWith("Controller Restore Completed"));
				Assert.False(this.simulator.State.Relay(2).Enabled);
			}
			finally
			{
				// Runs even when an assert fails, so no saved file is left behind and the dialog
				// is closed.
				File.SetAttributes(path, FileAttributes.Normal);
				File.Delete(path);
				Close(form);
			}
		}

		[Fact]
		public void DateAndTime_Apply_SetsTheControllerClock()
		{
			DateAndTimeProperties form = Open(new DateAndTimeProperties(this.Connect()));
			// The target time is fixed, but the simulator clock keeps running, so the check below
			// allows up to a minute past it.
			DateTime target = new DateTime(2030, 6, 15, 10, 20, 0);
			Get<MonthCalendar>(form, "monthCalendarControllerDate").SelectionStart = target.Date;
			DateTimePicker time = Get<DateTimePicker>(form, "dateTimePickerControllerTime");
			time.Value = target;
			// typed with the keyboard
			typeof(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(time, new object[] { new KeyEventArgs(Keys.Up) });

			Assert.Empty(Click(form, "buttonApply"));

			Assert.InRange(this.simulator.State.Now, target, target.AddMinutes(1));
			Close(form);
		}

		[Fact]
		public void SensorProperties_Apply_SendsNameAndCalculatedLogPeriod()
		{
			this.Connect();
			MultiflexSensorInput sensor = (MultiflexSensorInput)this.controller.Inputs[0];
			SensorPropertiesDialog form = new SensorPropertiesDialog(sensor, this.controller);
			form.Inputs = this.controller.Inputs;
			// Without this handler the edited sensor's update is never ended, and Apply would not
			// reach the controller.
			form.OnChanged += delegate { form.Sensor.EndUpdate(); };
			Open(form);
			Get<TextBox>(form, "textBoxName").Text = "pH Basin";
			// 48 readings a day: one every 30 minutes
			Click(form, "btnLogPeriodHelper", delegate(Form helper)
			{
				Get<NumericUpDown>(helper, "numericUpDownReadingsPerDay").Value = 48;
				Press(helper, "buttonOK");
			});
			Assert.Equal(30, Get<NumericUpDown>(form, "numericUpDownLogPeriod").Value);

			Assert.Empty(Click(form, "buttonApply"));

			Assert.Equal("pH Basin", this.simulator.State.Input('A').Name);
			Assert.Equal(30, this.simulator.State.Input('A').LogPeriodMinutes);
			Close(form);
		}

		[Fact]
		public void SensorProperties_ClearAlarm_ClearsItOnTheController()
		{
			this.simulator.State.Change(delegate(ControllerState s) { s.Input('A').Level = 9.9; });
			this.Connect();
			// No OnChanged handler is attached, because clearing an alarm acts on the controller
			// directly.
			SensorPropertiesDialog form = new SensorPropertiesDialog((MultiflexSensorInput)this.controller.Inputs[0], this.controller);
			form.Inputs = this.controller.Inputs;
			Open(form);
			Assert.True(Get<Button>(form, "buttonClearAlarm").Enabled);

			// The clear must produce exactly this one message and nothing else.
			Assert.Equal(new string[] { "Clear Alarm: Alarm cleared successfully" }, Click(form, "buttonClearAlarm").ToArray());

			Assert.DoesNotContain("pH Tower", this.Device("AR"));
			Assert.False(Get<Button>(form, "buttonClearAlarm").Enabled);
			Close(form);
		}

		[Fact]
		public void MeterProperties_Apply_SendsNameAndGain()
		{
			this.Connect();
			// Inputs is zero-based while the simulator names inputs by letter: 'O' - 'A' = 14
			// selects input O.
			MeterPropertiesDialog form = new MeterPropertiesDialog((MultiflexMeterInput)this.controller.Inputs['O' - 'A'], this.controller);
			form.OnChanged += delegate { form.Meter.EndUpdate(); };
			Open(form);
			Get<TextBox>(form, "textBoxName").Text = "Tower Makeup";
			Get<NumericUpDown>(form, "numericUpDownGainMultiplier").Value = 25;

			Assert.Empty(Click(form, "buttonApply"));

			Assert.Equal("Tower Makeup", this.simulator.State.Input('O').Name);
			Assert.Equal(25, this.simulator.State.Input('O').Gain);

			// a blank alarm value is refused before anything is written, and OK keeps the dialog open
			Get<TextBox>(form, "textBoxName").Text = "Renamed";
			// An empty low alarm fails numeric validation. The model's name staying "Tower Makeup"
			// shows the rename was not even written locally, and the dialog stays undisposed.
			Get<TextBox>(form, "textBoxLowAlarmValue").Text = "";
			Assert.Equal(new List<string> { "Meter Properties: Please enter numeric low and high alarm values." }, Click(form, "buttonOK"));
			Assert.Equal("Tower Makeup", form.Meter.Name);
			Assert.False(form.IsDisposed);
			Close(form);
		}

		[Fact]
		public void ContactProperties_Apply_SendsNameLogPeriodAndAlarms()
		{
			this.Connect();
			// 'P' - 'A' = 15 selects contact input P.
			ContactPropertiesDialog form = new ContactPropertiesDialog((MultiflexContactInput)this.controller.Inputs['P' - 'A'], this.controller);
			form.OnChanged += delegate { form.Contact.EndUpdate(); };
			Open(form);
			Assert.Equal("Flow Switch", Get<TextBox>(form, "textBoxName").Text);
			Get<TextBox>(form, "textBoxName").Text = "Tower Flow";
			Get<NumericUpDown>(form, "numericUpDownLogPeriod").Value = 30;
			Get<NumericUpDown>(form, "numericUpDownOnTimeAlarm").Value = 90;
			Get<CheckBox>(form, "checkBoxAlarmRelay").Checked = true;

			Assert.Empty(Click(form, "buttonApply"));

			SimulatedInput contact = this.simulator.State.Input('P');
			Assert.Equal("Tower Flow", contact.Name);
			Assert.Equal(30, contact.LogPeriodMinutes);
			Assert.Equal(90, contact.OnTimeAlarmMinutes);
			Assert.True(contact.AlarmRelay);
			Close(form);
		}

		[Fact]
		public void RelayProperties_Apply_SendsSetpointsAndAlarms()
		{
			this.Connect();
			// Outputs is zero-based and the simulator's relays are one-based, so Outputs[0] is
			// Relay(1). Inputs, Outputs and Controller are all set before Open.
			MultiflexRelayOutputPropertiesForm form = new MultiflexRelayOutputPropertiesForm((Output)this.controller.Outputs[0]);
			form.Inputs = this.controller.Inputs;
			form.Outputs = this.controller.Outputs;
			form.Controller = this.controller;
			form.OnChanged += delegate { form.Relay.EndUpdate(); };
			Open(form);
			Assert.Equal("B", Get<TextBox>(form, "textBoxControlEquation").Text);
			Get<TextBox>(form, "textBoxTurnOnSetpoint").Text = "2200";
			Get<NumericUpDown>(form, "numericUpDownOnTimeAlarmPerDay").Value = 480;

			Assert.Empty(Click(form, "buttonApply"));

			SimulatedRelay relay = this.simulator.State.Relay(1);
			// The setpoint is held as a string, so it is parsed with the invariant culture and
			// compared as a number.
			Assert.Equal(2200, double.Parse(relay.SetpointA, System.Globalization.CultureInfo.InvariantCulture));
			Assert.Equal(480, relay.AlarmPerDayMinutes);
			Close(form);
		}

		[Fact]
		public void RelayProperties_TimedEventsAndPrime_ActOnTheControllerAtOnce()
		{
			this.Connect();
			// Outputs[1] is Relay(2), which has one timed event to start with.
			MultiflexRelayOutputPropertiesForm form = new MultiflexRelayOutputPropertiesForm((Output)this.controller.Outputs[1]);
			form.Inputs = this.controller.Inputs;
			form.Outputs = this.controller.Outputs;
			form.Controller = this.controller;
			Open(form);
			Get<TabControl>(form, "tabControlProperties").SelectedTab = Get<TabPage>(form, "tabPageTimedEvents");
			Assert.Equal(1, Get<ListView>(form, "listViewTimedEvents").Items.Count);
			Get<NumericUpDown>(form, "numericUpDownStartDay").Value = 4;
			Get<DateTimePicker>(form, "dateTimePickerStartTime").Value = DateTime.Today.AddHours(14);
			Get<NumericUpDown>(form, "numericUpDownEventMinutes").Value = 20;

			// No OnChanged handler is attached: adding a timed event writes to the controller at
			// once, so the device shows two events, with the new one at index 1.
			Assert.Empty(Click(form, "buttonAddEvent"));

			List<SimulatedTimedEvent> events = this.simulator.State.Relay(2).TimedEvents;
			Assert.Equal(2, events.Count);
			Assert.Equal(14, events[1].Hour);
			Assert.Equal(20, events[1].OnMinutes);
			Assert.Equal(2, Get<ListView>(form, "listViewTimedEvents").Items.Count);

			Get<ListView>(form, "listViewTimedEvents").Items[0].Selected = true;
			// Deleting the selected first event leaves one event on the device and one in the
			// list.
			Click(form, "buttonDeleteEvent");
			Assert.Single(this.simulator.State.Relay(2).TimedEvents);
			Assert.Equal(1, Get<ListView>(form, "listViewTimedEvents").Items.Count);

			// Prime must switch relay 2 on at the device and show ON in the dialog's state box.
			Click(form, "buttonPrime");
			Assert.True(this.simulator.State.Relay(2).On);
			Assert.Equal("ON", Get<TextBox>(form, "textBoxState").Text);
			Close(form);
		}

		[Fact]
		public void CurrentLoopProperties_TypedManualLevel_IsSent()
		{
			this.simulator.State.Change(delegate(ControllerState s)
			{
				// Outputs[10] below is Loop(11); it starts in manual mode at 10 percent, and the
				// dialog must show that value.
				s.Loop(11).Auto = false;
				s.Loop(11).ManualPercent = 10;
			});
			this.Connect();
			MultiflexCurrentLoopOutputPropertiesForm form = new MultiflexCurrentLoopOutputPropertiesForm((MultiflexCurrentLoopOutput)this.controller.Outputs[10]);
			form.Inputs = this.controller.Inputs;
			form.Outputs = this.controller.Outputs;
			form.OnChanged += delegate { form.CurrentLoop.EndUpdate(); };
			Open(form);
			Assert.Equal("10", Get<TextBox>(form, "textBoxManualLevelPercent").Text);

			Get<TextBox>(form, "textBoxManualLevelPercent").Text = "40";
			Assert.Empty(Click(form, "buttonApply"));

			Assert.False(this.simulator.State.Loop(11).Auto);
			Assert.Equal(40, this.simulator.State.Loop(11).ManualPercent);

			// a level above 100 is sent as 100, as the track bar shows it
			Get<TextBox>(form, "textBoxManualLevelPercent").Text = "150";
			Assert.Empty(Click(form, "buttonApply"));
			// 150 is sent as 100, the track bar's maximum.
			Assert.Equal(100, this.simulator.State.Loop(11).ManualPercent);
			Close(form);
		}

		[Fact]
		public void CalibrateAnalogSensor_Apply_CalibratesAndShowsTheNewGainAndOffset()
		{
			this.Connect();
			MultiflexSensorInput sensor = (MultiflexSensorInput)this.controller.Inputs[0];
			CalibrateAnalogSensor form = Open(new CalibrateAnalogSensor(sensor, this.controller));
			// The calibration sets sensor A's reading to 7.5, which the device value must match to
			// two decimals.
			Get<NumericUpDown>(form, "numericUpDownRealValue").Value = 7.5m;

			List<string> seen = Click(form, "buttonApply");

			Assert.Equal(new string[] { "Calibration Response: Calibration was successfull." }, seen.ToArray());
			SimulatedInput device = this.simulator.State.Input('A');
			Assert.Equal(7.5, Math.Round(device.Value, 2));
			// Both sides format the value as a float in the current culture, so the comparison
			// matches the single-precision text the dialog shows.
			Assert.Equal(((float)device.Offset).ToString(), Get<TextBox>(form, "textBoxNewOffset").Text);
			Assert.Equal(((float)device.Gain).ToString(), Get<TextBox>(form, "textBoxNewGain").Text);
			Close(form);
		}
	}
}
