/*
 * Lets the user view and edit one meter input's settings across four tabs, then writes the edits
 * back to the meter object. On Load, InitializeDialog asks the controller to refresh the meter and
 * copies its values into the controls. Filling the controls fires their change handlers, so it
 * then clears the changed flag and disables Apply. Each edit handler sets changed and enables
 * Apply. Apply parses the alarm values first, writes every field to the meter, raises OnChanged
 * and clears the flag. OK runs Apply and closes only if the flag ends up clear.
 */
using System;
using System.Net.Sockets; 
using System.Threading; 
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Torlelio.Seldatix.Controller;
using Microsoft.Win32;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for MeterPropertiesDialog.
	/// </summary>
	public class MeterPropertiesDialog : System.Windows.Forms.Form
	{

		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;
		private Torlelio.Seldatix.Controller.MultiflexMeterInput meter;
		/// <summary>
		/// Set by the edit handlers and cleared by InitializeDialog and by a successful Apply. OK
		/// reads it both to decide whether to apply and to tell whether Apply succeeded.
		/// </summary>
		private bool changed;
		private System.Windows.Forms.TabPage tabPageGeneral;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.NumericUpDown numericUpDownLogPeriod;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.NumericUpDown numericUpDownResolution;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textBoxUnitsOfMeasure;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.TabPage tabPageAlarms;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.TextBox textBoxAlarmStatus;
		private System.Windows.Forms.PictureBox pictureBoxStatus;
		private System.Windows.Forms.CheckBox checkBoxDialOutOnAlarm;
		private System.Windows.Forms.CheckBox checkBoxAlarmRelay;
		private System.Windows.Forms.TextBox textBoxHighAlarmValue;
		private System.Windows.Forms.TextBox textBoxLowAlarmValue;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.TabControl tabControlProperties;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TextBox textBoxAlarmsVolumeToday;
		private System.Windows.Forms.ImageList imageList32x32;
		public delegate void ChangedEventHandler(object sender, System.EventArgs e);

		/// <summary>
		/// Backing store for OnChanged. It is null while nobody is subscribed, which is why Apply
		/// checks it before invoking.
		/// </summary>
		private ChangedEventHandler dv;
		private Torlelio.Seldatix.Controller.MultiflexSeriesController controller;

		/// <summary>
		/// Raised when IO is changed and Apply is pressed
		/// </summary>
		public event ChangedEventHandler OnChanged
		{
			// Builds a new combined delegate and stores it only if dv still holds the value that
			// was read. If another thread replaced dv in between, CompareExchange returns that
			// newer value and the loop retries with it, so no subscription is lost.
			add
			{
				ChangedEventHandler dvPrevious;
				ChangedEventHandler dvAtomic;

				dvPrevious = dv;

				do
				{
					dvAtomic = dvPrevious;
					ChangedEventHandler dvSummed = (ChangedEventHandler)Delegate.Combine(dvAtomic, value);
					dvPrevious = System.Threading.Interlocked.CompareExchange(ref dv, dvSummed, dvAtomic);
				} while (dvPrevious != dvAtomic);
			}

			// Mirrors add with Delegate.Remove. Removing a handler that was never added leaves the
			// list as it was, and removing the last one sets dv back to null.
			remove
			{
				ChangedEventHandler dvPrevious;
				ChangedEventHandler dvAtomic;

				dvPrevious = dv;

				do
				{
					dvAtomic = dvPrevious;
					ChangedEventHandler dvSummed = (ChangedEventHandler)Delegate.Remove(dvAtomic, value);
					dvPrevious = System.Threading.Interlocked.CompareExchange(ref dv, dvSummed, dvAtomic);
				} while (dvPrevious != dvAtomic);
			}
		}
		private System.Windows.Forms.TabPage tabPageCalibrate;
		private System.Windows.Forms.CheckBox checkBoxFactoryDefault;
		private System.Windows.Forms.Label labelUnitsOfMeasure;
		private System.Windows.Forms.PictureBox pictureBoxCalibrate;
		private System.Windows.Forms.Label labelCalibrateTitle;
		private System.Windows.Forms.ComboBox comboBoxMeterType;
		private System.Windows.Forms.Label labelMeterType;
		private System.Windows.Forms.TabPage tabPageDiagnostic;
		private System.Windows.Forms.TextBox textBoxVolumeLastYear;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.TextBox textBoxVolumeThisYear;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox textBoxCurrentState;
		private System.Windows.Forms.TextBox textBoxInputCardType;
		private System.Windows.Forms.Label label17;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.TextBox textBoxGeneralVolumeToday;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.TextBox textBoxLocation;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.NumericUpDown numericUpDownGainMultiplier;
		private System.Windows.Forms.Button buttonClearAlarm;
		private System.Windows.Forms.Button btnLogPeriodHelper;


		// Custom Constructors

		public MeterPropertiesDialog(Torlelio.Seldatix.Controller.MultiflexMeterInput meter, Torlelio.Seldatix.Controller.MultiflexSeriesController controller)
		{
			// The controls must exist before anything else runs. meter and controller are only
			// used from Load onward, so both must be non-null by the time the dialog is shown.
			InitializeComponent();

			this.meter = meter;
			this.controller = controller;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The component container, which holds the image list, is released only on an explicit
			// Dispose, not during finalization.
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Torlelio.Seldatix.Forms.MeterPropertiesDialog));
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonApply = new System.Windows.Forms.Button();
			this.tabPageGeneral = new System.Windows.Forms.TabPage();
			this.textBoxLocation = new System.Windows.Forms.TextBox();
			this.label14 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.numericUpDownLogPeriod = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.numericUpDownResolution = new System.Windows.Forms.NumericUpDown();
			this.label2 = new System.Windows.Forms.Label();
			this.textBoxUnitsOfMeasure = new System.Windows.Forms.TextBox();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.tabPageAlarms = new System.Windows.Forms.TabPage();
			this.buttonClearAlarm = new System.Windows.Forms.Button();
			this.textBoxAlarmsVolumeToday = new System.Windows.Forms.TextBox();
			this.label10 = new System.Windows.Forms.Label();
			this.textBoxAlarmStatus = new System.Windows.Forms.TextBox();
			this.pictureBoxStatus = new System.Windows.Forms.PictureBox();
			this.checkBoxDialOutOnAlarm = new System.Windows.Forms.CheckBox();
			this.checkBoxAlarmRelay = new System.Windows.Forms.CheckBox();
			this.textBoxHighAlarmValue = new System.Windows.Forms.TextBox();
			this.textBoxLowAlarmValue = new System.Windows.Forms.TextBox();
			this.label13 = new System.Windows.Forms.Label();
			this.label15 = new System.Windows.Forms.Label();
			this.tabControlProperties = new System.Windows.Forms.TabControl();
			this.tabPageCalibrate = new System.Windows.Forms.TabPage();
			this.numericUpDownGainMultiplier = new System.Windows.Forms.NumericUpDown();
			this.labelMeterType = new System.Windows.Forms.Label();
			this.comboBoxMeterType = new System.Windows.Forms.ComboBox();
			this.checkBoxFactoryDefault = new System.Windows.Forms.CheckBox();
			this.labelUnitsOfMeasure = new System.Windows.Forms.Label();
			this.pictureBoxCalibrate = new System.Windows.Forms.PictureBox();
			this.labelCalibrateTitle = new System.Windows.Forms.Label();
			this.tabPageDiagnostic = new System.Windows.Forms.TabPage();
			this.textBoxVolumeLastYear = new System.Windows.Forms.TextBox();
			this.label11 = new System.Windows.Forms.Label();
			this.textBoxVolumeThisYear = new System.Windows.Forms.TextBox();
			this.label5 = new System.Windows.Forms.Label();
			this.textBoxCurrentState = new System.Windows.Forms.TextBox();
			this.textBoxInputCardType = new System.Windows.Forms.TextBox();
			this.label17 = new System.Windows.Forms.Label();
			this.label18 = new System.Windows.Forms.Label();
			this.textBoxGeneralVolumeToday = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
			this.btnLogPeriodHelper = new System.Windows.Forms.Button();
			this.tabPageGeneral.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownResolution)).BeginInit();
			this.tabPageAlarms.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatus)).BeginInit();
			this.tabControlProperties.SuspendLayout();
			this.tabPageCalibrate.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownGainMultiplier)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).BeginInit();
			this.tabPageDiagnostic.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonOK
			// 
			this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonOK.Location = new System.Drawing.Point(128, 216);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(88, 24);
			this.buttonOK.TabIndex = 78;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(224, 216);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(88, 24);
			this.buttonCancel.TabIndex = 77;
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// buttonApply
			// 
			this.buttonApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonApply.Location = new System.Drawing.Point(320, 216);
			this.buttonApply.Name = "buttonApply";
			this.buttonApply.Size = new System.Drawing.Size(88, 24);
			this.buttonApply.TabIndex = 76;
			this.buttonApply.Text = "Apply";
			this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
			// 
			// tabPageGeneral
			// 
			this.tabPageGeneral.Controls.Add(this.btnLogPeriodHelper);
			this.tabPageGeneral.Controls.Add(this.textBoxLocation);
			this.tabPageGeneral.Controls.Add(this.label14);
			this.tabPageGeneral.Controls.Add(this.label7);
			this.tabPageGeneral.Controls.Add(this.label8);
			this.tabPageGeneral.Controls.Add(this.label4);
			this.tabPageGeneral.Controls.Add(this.numericUpDownLogPeriod);
			this.tabPageGeneral.Controls.Add(this.label3);
			this.tabPageGeneral.Controls.Add(this.numericUpDownResolution);
			this.tabPageGeneral.Controls.Add(this.label2);
			this.tabPageGeneral.Controls.Add(this.textBoxUnitsOfMeasure);
			this.tabPageGeneral.Controls.Add(this.textBoxName);
			this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
			this.tabPageGeneral.Name = "tabPageGeneral";
			this.tabPageGeneral.Size = new System.Drawing.Size(394, 174);
			this.tabPageGeneral.TabIndex = 0;
			this.tabPageGeneral.Text = "General";
			// 
			// textBoxLocation
			// 
			this.textBoxLocation.Location = new System.Drawing.Point(8, 136);
			this.textBoxLocation.MaxLength = 19;
			this.textBoxLocation.Name = "textBoxLocation";
			this.textBoxLocation.ReadOnly = true;
			this.textBoxLocation.Size = new System.Drawing.Size(120, 20);
			this.textBoxLocation.TabIndex = 88;
			// 
			// label14
			// 
			this.label14.ForeColor = System.Drawing.Color.Blue;
			this.label14.Location = new System.Drawing.Point(8, 120);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(112, 16);
			this.label14.TabIndex = 87;
			this.label14.Text = "I/O Location";
			// 
			// label7
			// 
			this.label7.ForeColor = System.Drawing.Color.Blue;
			this.label7.Location = new System.Drawing.Point(8, 8);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(112, 16);
			this.label7.TabIndex = 73;
			this.label7.Text = "Name";
			// 
			// label8
			// 
			this.label8.ForeColor = System.Drawing.Color.Blue;
			this.label8.Location = new System.Drawing.Point(288, 80);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(24, 16);
			this.label8.TabIndex = 72;
			this.label8.Text = "min";
			this.label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// label4
			// 
			this.label4.ForeColor = System.Drawing.Color.Blue;
			this.label4.Location = new System.Drawing.Point(232, 64);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 70;
			this.label4.Text = "Log Period";
			// 
			// numericUpDownLogPeriod
			// 
			this.numericUpDownLogPeriod.Location = new System.Drawing.Point(232, 80);
			this.numericUpDownLogPeriod.Maximum = new System.Decimal(new int[] {
																																						 1440,
																																						 0,
																																						 0,
																																						 0});
			this.numericUpDownLogPeriod.Minimum = new System.Decimal(new int[] {
																																					 5,
																																					 0,
																																					 0,
																																					 0});
			this.numericUpDownLogPeriod.Name = "numericUpDownLogPeriod";
			this.numericUpDownLogPeriod.Size = new System.Drawing.Size(56, 20);
			this.numericUpDownLogPeriod.TabIndex = 71;
			this.numericUpDownLogPeriod.Value = new System.Decimal(new int[] {
																																				 5,
																																				 0,
																																				 0,
																																				 0});
			this.numericUpDownLogPeriod.ValueChanged += new System.EventHandler(this.numericUpDownLogPeriod_ValueChanged);
			this.numericUpDownLogPeriod.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
			// 
			// label3
			// 
			this.label3.ForeColor = System.Drawing.Color.Blue;
			this.label3.Location = new System.Drawing.Point(232, 8);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(64, 16);
			this.label3.TabIndex = 66;
			this.label3.Text = "Resolution";
			// 
			// numericUpDownResolution
			// 
			this.numericUpDownResolution.Location = new System.Drawing.Point(232, 24);
			this.numericUpDownResolution.Maximum = new System.Decimal(new int[] {
																																						20,
																																						0,
																																						0,
																																						0});
			this.numericUpDownResolution.Name = "numericUpDownResolution";
			this.numericUpDownResolution.Size = new System.Drawing.Size(56, 20);
			this.numericUpDownResolution.TabIndex = 67;
			this.numericUpDownResolution.ValueChanged += new System.EventHandler(this.numericUpDownResolution_ValueChanged);
			this.numericUpDownResolution.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
			// 
			// label2
			// 
			this.label2.ForeColor = System.Drawing.Color.Blue;
			this.label2.Location = new System.Drawing.Point(8, 64);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(96, 16);
			this.label2.TabIndex = 64;
			this.label2.Text = "Units of Measure";
			// 
			// textBoxUnitsOfMeasure
			// 
			this.textBoxUnitsOfMeasure.Location = new System.Drawing.Point(8, 80);
			this.textBoxUnitsOfMeasure.Name = "textBoxUnitsOfMeasure";
			this.textBoxUnitsOfMeasure.Size = new System.Drawing.Size(120, 20);
			this.textBoxUnitsOfMeasure.TabIndex = 65;
			this.textBoxUnitsOfMeasure.TextChanged += new System.EventHandler(this.textBoxUnitsOfMeasure_TextChanged);
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(8, 24);
			this.textBoxName.MaxLength = 17;
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(120, 20);
			this.textBoxName.TabIndex = 59;
			this.textBoxName.TextChanged += new System.EventHandler(this.textBoxName_TextChanged);
			// 
			// tabPageAlarms
			// 
			this.tabPageAlarms.Controls.Add(this.buttonClearAlarm);
			this.tabPageAlarms.Controls.Add(this.textBoxAlarmsVolumeToday);
			this.tabPageAlarms.Controls.Add(this.label10);
			this.tabPageAlarms.Controls.Add(this.textBoxAlarmStatus);
			this.tabPageAlarms.Controls.Add(this.pictureBoxStatus);
			this.tabPageAlarms.Controls.Add(this.checkBoxDialOutOnAlarm);
			this.tabPageAlarms.Controls.Add(this.checkBoxAlarmRelay);
			this.tabPageAlarms.Controls.Add(this.textBoxHighAlarmValue);
			this.tabPageAlarms.Controls.Add(this.textBoxLowAlarmValue);
			this.tabPageAlarms.Controls.Add(this.label13);
			this.tabPageAlarms.Controls.Add(this.label15);
			this.tabPageAlarms.Location = new System.Drawing.Point(4, 22);
			this.tabPageAlarms.Name = "tabPageAlarms";
			this.tabPageAlarms.Size = new System.Drawing.Size(394, 174);
			this.tabPageAlarms.TabIndex = 1;
			this.tabPageAlarms.Text = "Alarms";
			// 
			// buttonClearAlarm
			// 
			this.buttonClearAlarm.Location = new System.Drawing.Point(296, 144);
			this.buttonClearAlarm.Name = "buttonClearAlarm";
			this.buttonClearAlarm.Size = new System.Drawing.Size(88, 23);
			this.buttonClearAlarm.TabIndex = 94;
			this.buttonClearAlarm.Text = "Clear Alarm...";
			this.buttonClearAlarm.Click += new System.EventHandler(this.buttonClearAlarm_Click);
			// 
			// textBoxAlarmsVolumeToday
			// 
			this.textBoxAlarmsVolumeToday.Location = new System.Drawing.Point(144, 59);
			this.textBoxAlarmsVolumeToday.Name = "textBoxAlarmsVolumeToday";
			this.textBoxAlarmsVolumeToday.ReadOnly = true;
			this.textBoxAlarmsVolumeToday.Size = new System.Drawing.Size(120, 20);
			this.textBoxAlarmsVolumeToday.TabIndex = 93;
			// 
			// label10
			// 
			this.label10.ForeColor = System.Drawing.Color.Blue;
			this.label10.Location = new System.Drawing.Point(144, 43);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(112, 16);
			this.label10.TabIndex = 92;
			this.label10.Text = "Volume Today";
			// 
			// textBoxAlarmStatus
			// 
			this.textBoxAlarmStatus.Location = new System.Drawing.Point(52, 11);
			this.textBoxAlarmStatus.Name = "textBoxAlarmStatus";
			this.textBoxAlarmStatus.ReadOnly = true;
			this.textBoxAlarmStatus.Size = new System.Drawing.Size(208, 20);
			this.textBoxAlarmStatus.TabIndex = 91;
			// 
			// pictureBoxStatus
			// 
			this.pictureBoxStatus.Location = new System.Drawing.Point(12, 3);
			this.pictureBoxStatus.Name = "pictureBoxStatus";
			this.pictureBoxStatus.Size = new System.Drawing.Size(32, 32);
			this.pictureBoxStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pictureBoxStatus.TabIndex = 88;
			this.pictureBoxStatus.TabStop = false;
			// 
			// checkBoxDialOutOnAlarm
			// 
			this.checkBoxDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
			this.checkBoxDialOutOnAlarm.Location = new System.Drawing.Point(12, 112);
			this.checkBoxDialOutOnAlarm.Name = "checkBoxDialOutOnAlarm";
			this.checkBoxDialOutOnAlarm.Size = new System.Drawing.Size(128, 24);
			this.checkBoxDialOutOnAlarm.TabIndex = 87;
			this.checkBoxDialOutOnAlarm.Text = "Dial Out On Alarm";
			this.checkBoxDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.checkBoxDialOutOnAlarm_CheckedChanged);
			// 
			// checkBoxAlarmRelay
			// 
			this.checkBoxAlarmRelay.ForeColor = System.Drawing.Color.Blue;
			this.checkBoxAlarmRelay.Location = new System.Drawing.Point(12, 88);
			this.checkBoxAlarmRelay.Name = "checkBoxAlarmRelay";
			this.checkBoxAlarmRelay.Size = new System.Drawing.Size(104, 24);
			this.checkBoxAlarmRelay.TabIndex = 86;
			this.checkBoxAlarmRelay.Text = "Alarm Relay";
			this.checkBoxAlarmRelay.CheckedChanged += new System.EventHandler(this.checkBoxAlarmRelay_CheckedChanged);
			// 
			// textBoxHighAlarmValue
			// 
			this.textBoxHighAlarmValue.Location = new System.Drawing.Point(272, 59);
			this.textBoxHighAlarmValue.Name = "textBoxHighAlarmValue";
			this.textBoxHighAlarmValue.Size = new System.Drawing.Size(120, 20);
			this.textBoxHighAlarmValue.TabIndex = 84;
			this.textBoxHighAlarmValue.TextChanged += new System.EventHandler(this.textBoxHighAlarmValue_TextChanged);
			// 
			// textBoxLowAlarmValue
			// 
			this.textBoxLowAlarmValue.Location = new System.Drawing.Point(12, 59);
			this.textBoxLowAlarmValue.Name = "textBoxLowAlarmValue";
			this.textBoxLowAlarmValue.Size = new System.Drawing.Size(120, 20);
			this.textBoxLowAlarmValue.TabIndex = 82;
			this.textBoxLowAlarmValue.TextChanged += new System.EventHandler(this.textBoxLowAlarmValue_TextChanged);
			// 
			// label13
			// 
			this.label13.ForeColor = System.Drawing.Color.Blue;
			this.label13.Location = new System.Drawing.Point(272, 43);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(112, 16);
			this.label13.TabIndex = 83;
			this.label13.Text = "High Alarm Volume";
			// 
			// label15
			// 
			this.label15.ForeColor = System.Drawing.Color.Blue;
			this.label15.Location = new System.Drawing.Point(12, 43);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(112, 16);
			this.label15.TabIndex = 81;
			this.label15.Text = "Low Alarm Volume";
			// 
			// tabControlProperties
			// 
			this.tabControlProperties.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.tabControlProperties.Controls.Add(this.tabPageGeneral);
			this.tabControlProperties.Controls.Add(this.tabPageAlarms);
			this.tabControlProperties.Controls.Add(this.tabPageCalibrate);
			this.tabControlProperties.Controls.Add(this.tabPageDiagnostic);
			this.tabControlProperties.ItemSize = new System.Drawing.Size(49, 18);
			this.tabControlProperties.Location = new System.Drawing.Point(8, 8);
			this.tabControlProperties.Name = "tabControlProperties";
			this.tabControlProperties.SelectedIndex = 0;
			this.tabControlProperties.Size = new System.Drawing.Size(402, 200);
			this.tabControlProperties.TabIndex = 0;
			this.tabControlProperties.SelectedIndexChanged += new System.EventHandler(this.tabControlProperties_SelectedIndexChanged);
			// 
			// tabPageCalibrate
			// 
			this.tabPageCalibrate.Controls.Add(this.numericUpDownGainMultiplier);
			this.tabPageCalibrate.Controls.Add(this.labelMeterType);
			this.tabPageCalibrate.Controls.Add(this.comboBoxMeterType);
			this.tabPageCalibrate.Controls.Add(this.checkBoxFactoryDefault);
			this.tabPageCalibrate.Controls.Add(this.labelUnitsOfMeasure);
			this.tabPageCalibrate.Controls.Add(this.pictureBoxCalibrate);
			this.tabPageCalibrate.Controls.Add(this.labelCalibrateTitle);
			this.tabPageCalibrate.Location = new System.Drawing.Point(4, 22);
			this.tabPageCalibrate.Name = "tabPageCalibrate";
			this.tabPageCalibrate.Size = new System.Drawing.Size(394, 174);
			this.tabPageCalibrate.TabIndex = 3;
			this.tabPageCalibrate.Text = "Calibrate";
			// 
			// numericUpDownGainMultiplier
			// 
			this.numericUpDownGainMultiplier.Location = new System.Drawing.Point(128, 96);
			this.numericUpDownGainMultiplier.Maximum = new System.Decimal(new int[] {
																																								99999,
																																								0,
																																								0,
																																								0});
			this.numericUpDownGainMultiplier.Minimum = new System.Decimal(new int[] {
																																								99999,
																																								0,
																																								0,
																																								-2147483648});
			this.numericUpDownGainMultiplier.Name = "numericUpDownGainMultiplier";
			this.numericUpDownGainMultiplier.Size = new System.Drawing.Size(104, 20);
			this.numericUpDownGainMultiplier.TabIndex = 76;
			this.numericUpDownGainMultiplier.ValueChanged += new System.EventHandler(this.numericUpDownGainMultiplier_ValueChanged);
			this.numericUpDownGainMultiplier.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
			// 
			// labelMeterType
			// 
			this.labelMeterType.ForeColor = System.Drawing.Color.Blue;
			this.labelMeterType.Location = new System.Drawing.Point(128, 8);
			this.labelMeterType.Name = "labelMeterType";
			this.labelMeterType.Size = new System.Drawing.Size(100, 23);
			this.labelMeterType.TabIndex = 73;
			this.labelMeterType.Text = "Meter Type";
			this.labelMeterType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboBoxMeterType
			// 
			this.comboBoxMeterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxMeterType.Location = new System.Drawing.Point(128, 32);
			this.comboBoxMeterType.Name = "comboBoxMeterType";
			this.comboBoxMeterType.Size = new System.Drawing.Size(144, 21);
			this.comboBoxMeterType.TabIndex = 72;
			this.comboBoxMeterType.SelectedIndexChanged += new System.EventHandler(this.comboBoxMeterType_SelectedIndexChanged);
			// 
			// checkBoxFactoryDefault
			// 
			this.checkBoxFactoryDefault.ForeColor = System.Drawing.Color.Blue;
			this.checkBoxFactoryDefault.Location = new System.Drawing.Point(128, 128);
			this.checkBoxFactoryDefault.Name = "checkBoxFactoryDefault";
			this.checkBoxFactoryDefault.Size = new System.Drawing.Size(128, 24);
			this.checkBoxFactoryDefault.TabIndex = 7;
			this.checkBoxFactoryDefault.Text = "Set to factory default";
			this.checkBoxFactoryDefault.CheckedChanged += new System.EventHandler(this.checkBoxFactoryDefault_CheckedChanged);
			// 
			// labelUnitsOfMeasure
			// 
			this.labelUnitsOfMeasure.ForeColor = System.Drawing.Color.Blue;
			this.labelUnitsOfMeasure.Location = new System.Drawing.Point(232, 96);
			this.labelUnitsOfMeasure.Name = "labelUnitsOfMeasure";
			this.labelUnitsOfMeasure.Size = new System.Drawing.Size(100, 23);
			this.labelUnitsOfMeasure.TabIndex = 10;
			this.labelUnitsOfMeasure.Text = "Units of Measure";
			this.labelUnitsOfMeasure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// pictureBoxCalibrate
			// 
			this.pictureBoxCalibrate.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxCalibrate.Image")));
			this.pictureBoxCalibrate.Location = new System.Drawing.Point(8, 8);
			this.pictureBoxCalibrate.Name = "pictureBoxCalibrate";
			this.pictureBoxCalibrate.Size = new System.Drawing.Size(48, 48);
			this.pictureBoxCalibrate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.pictureBoxCalibrate.TabIndex = 9;
			this.pictureBoxCalibrate.TabStop = false;
			// 
			// labelCalibrateTitle
			// 
			this.labelCalibrateTitle.ForeColor = System.Drawing.Color.Blue;
			this.labelCalibrateTitle.Location = new System.Drawing.Point(128, 72);
			this.labelCalibrateTitle.Name = "labelCalibrateTitle";
			this.labelCalibrateTitle.Size = new System.Drawing.Size(106, 23);
			this.labelCalibrateTitle.TabIndex = 8;
			this.labelCalibrateTitle.Text = "Volume Per Contact";
			this.labelCalibrateTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tabPageDiagnostic
			// 
			this.tabPageDiagnostic.Controls.Add(this.textBoxVolumeLastYear);
			this.tabPageDiagnostic.Controls.Add(this.label11);
			this.tabPageDiagnostic.Controls.Add(this.textBoxVolumeThisYear);
			this.tabPageDiagnostic.Controls.Add(this.label5);
			this.tabPageDiagnostic.Controls.Add(this.textBoxCurrentState);
			this.tabPageDiagnostic.Controls.Add(this.textBoxInputCardType);
			this.tabPageDiagnostic.Controls.Add(this.label17);
			this.tabPageDiagnostic.Controls.Add(this.label18);
			this.tabPageDiagnostic.Controls.Add(this.textBoxGeneralVolumeToday);
			this.tabPageDiagnostic.Controls.Add(this.label9);
			this.tabPageDiagnostic.Location = new System.Drawing.Point(4, 22);
			this.tabPageDiagnostic.Name = "tabPageDiagnostic";
			this.tabPageDiagnostic.Size = new System.Drawing.Size(394, 174);
			this.tabPageDiagnostic.TabIndex = 4;
			this.tabPageDiagnostic.Text = "Diagnostic";
			// 
			// textBoxVolumeLastYear
			// 
			this.textBoxVolumeLastYear.Location = new System.Drawing.Point(263, 24);
			this.textBoxVolumeLastYear.MaxLength = 19;
			this.textBoxVolumeLastYear.Name = "textBoxVolumeLastYear";
			this.textBoxVolumeLastYear.ReadOnly = true;
			this.textBoxVolumeLastYear.Size = new System.Drawing.Size(120, 20);
			this.textBoxVolumeLastYear.TabIndex = 96;
			// 
			// label11
			// 
			this.label11.ForeColor = System.Drawing.Color.Blue;
			this.label11.Location = new System.Drawing.Point(264, 8);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(96, 16);
			this.label11.TabIndex = 95;
			this.label11.Text = "Volume Last Year";
			// 
			// textBoxVolumeThisYear
			// 
			this.textBoxVolumeThisYear.Location = new System.Drawing.Point(136, 24);
			this.textBoxVolumeThisYear.MaxLength = 19;
			this.textBoxVolumeThisYear.Name = "textBoxVolumeThisYear";
			this.textBoxVolumeThisYear.ReadOnly = true;
			this.textBoxVolumeThisYear.Size = new System.Drawing.Size(120, 20);
			this.textBoxVolumeThisYear.TabIndex = 94;
			// 
			// label5
			// 
			this.label5.ForeColor = System.Drawing.Color.Blue;
			this.label5.Location = new System.Drawing.Point(136, 8);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(96, 16);
			this.label5.TabIndex = 93;
			this.label5.Text = "Volume This Year";
			// 
			// textBoxCurrentState
			// 
			this.textBoxCurrentState.Location = new System.Drawing.Point(8, 80);
			this.textBoxCurrentState.Name = "textBoxCurrentState";
			this.textBoxCurrentState.ReadOnly = true;
			this.textBoxCurrentState.Size = new System.Drawing.Size(120, 20);
			this.textBoxCurrentState.TabIndex = 92;
			// 
			// textBoxInputCardType
			// 
			this.textBoxInputCardType.Location = new System.Drawing.Point(136, 80);
			this.textBoxInputCardType.Name = "textBoxInputCardType";
			this.textBoxInputCardType.ReadOnly = true;
			this.textBoxInputCardType.Size = new System.Drawing.Size(120, 20);
			this.textBoxInputCardType.TabIndex = 90;
			// 
			// label17
			// 
			this.label17.ForeColor = System.Drawing.Color.Blue;
			this.label17.Location = new System.Drawing.Point(8, 64);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(112, 16);
			this.label17.TabIndex = 91;
			this.label17.Text = "Current State";
			// 
			// label18
			// 
			this.label18.ForeColor = System.Drawing.Color.Blue;
			this.label18.Location = new System.Drawing.Point(136, 64);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(112, 16);
			this.label18.TabIndex = 89;
			this.label18.Text = "Input Type";
			// 
			// textBoxGeneralVolumeToday
			// 
			this.textBoxGeneralVolumeToday.Location = new System.Drawing.Point(9, 24);
			this.textBoxGeneralVolumeToday.MaxLength = 19;
			this.textBoxGeneralVolumeToday.Name = "textBoxGeneralVolumeToday";
			this.textBoxGeneralVolumeToday.ReadOnly = true;
			this.textBoxGeneralVolumeToday.Size = new System.Drawing.Size(120, 20);
			this.textBoxGeneralVolumeToday.TabIndex = 88;
			// 
			// label9
			// 
			this.label9.ForeColor = System.Drawing.Color.Blue;
			this.label9.Location = new System.Drawing.Point(9, 8);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(96, 16);
			this.label9.TabIndex = 87;
			this.label9.Text = "Volume Today";
			// 
			// imageList32x32
			// 
			this.imageList32x32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList32x32.ImageStream")));
			// Placeholder art: the .resx holds no ImageStream, so the list gets 2 blank images.
			for (int i = 0; i < 2; i++) this.imageList32x32.Images.Add(new System.Drawing.Bitmap(16, 16));
			this.imageList32x32.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList32x32.Images.SetKeyName(0, "");
			this.imageList32x32.Images.SetKeyName(1, "");
			// 
			// btnLogPeriodHelper
			// 
			this.btnLogPeriodHelper.Location = new System.Drawing.Point(232, 106);
			this.btnLogPeriodHelper.Name = "btnLogPeriodHelper";
			this.btnLogPeriodHelper.Size = new System.Drawing.Size(130, 23);
			this.btnLogPeriodHelper.TabIndex = 89;
			this.btnLogPeriodHelper.Text = "Calculate Log Period...";
			this.btnLogPeriodHelper.UseVisualStyleBackColor = true;
			this.btnLogPeriodHelper.Click += new System.EventHandler(this.btnLogPeriodHelper_Click);
			// 
			// MeterPropertiesDialog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(418, 248);
			this.ControlBox = false;
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonApply);
			this.Controls.Add(this.tabControlProperties);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.Name = "MeterPropertiesDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Meter Properties";
			this.Load += new System.EventHandler(this.MeterPropertiesDialog_Load);
			this.tabPageGeneral.ResumeLayout(false);
			this.tabPageGeneral.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownResolution)).EndInit();
			this.tabPageAlarms.ResumeLayout(false);
			this.tabPageAlarms.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatus)).EndInit();
			this.tabControlProperties.ResumeLayout(false);
			this.tabPageCalibrate.ResumeLayout(false);
			this.tabPageCalibrate.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownGainMultiplier)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).EndInit();
			this.tabPageDiagnostic.ResumeLayout(false);
			this.tabPageDiagnostic.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		private void tabControlProperties_SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}

		private void MeterPropertiesDialog_Load(object sender, System.EventArgs e)
		{
			// InitializeDialog ends by resetting changed. Selecting the first tab afterwards makes
			// the dialog always open on General.
			InitializeDialog();
			tabControlProperties.SelectedIndex = 0;
		}


		// Custom Methods

		/// <summary>
		/// Refreshes the meter from the controller and fills the dialog with its values.
		/// </summary>
		private void InitializeDialog()
		{
			// Runs before any meter property is read, so every control shows the values this call
			// leaves on the meter.
			controller.DownloadAndProcessIDCommand(meter);				
			this.Text = meter.ToString();
			textBoxCurrentState.Text = meter.CurrentState;
			textBoxLocation.Text = meter.Location+"";
			
			textBoxGeneralVolumeToday.Text = meter.VolumeToday.ToString()+" "+meter.UnitsOfMeasure;
			textBoxVolumeThisYear.Text = meter.VolumeThisYear.ToString()+" "+meter.UnitsOfMeasure;
			textBoxVolumeLastYear.Text = meter.VolumeLastYear.ToString()+" "+meter.UnitsOfMeasure;
			
			textBoxName.Text = meter.Name;
			textBoxUnitsOfMeasure.Text = meter.UnitsOfMeasure;
			textBoxInputCardType.Text = meter.InputCardTypeString;

			// NumericUpDown throws ArgumentOutOfRangeException for values outside its range. Those
			// ranges are: resolution 0 to 20, log period 5 to 1440 minutes, gain -99999 to 99999.
			numericUpDownResolution.Value = new Decimal(meter.Resolution);
			// Uses the whole span in minutes; for example, a 15-minute period gives 15.
			numericUpDownLogPeriod.Value = System.Convert.ToDecimal(meter.LogPeriod.TotalMinutes);
			numericUpDownGainMultiplier.Value = System.Convert.ToDecimal(meter.Gain);
			textBoxLowAlarmValue.Text = meter.LowAlarmValue.ToString();
			textBoxHighAlarmValue.Text = meter.HighAlarmValue.ToString();
			checkBoxAlarmRelay.Checked = meter.SetAlarmRelay;
			checkBoxDialOutOnAlarm.Checked = meter.DialOutOnAlarm;
			// Image 1 of the list marks the alarm state and image 0 the normal state.
			// buttonClearAlarm_Click relies on the same indexes.
			if (meter.Alarmed)
			{
				pictureBoxStatus.Image = imageList32x32.Images[1];
				textBoxAlarmStatus.Text = "This meter is in alarm state.";
				buttonClearAlarm.Enabled = true;
			}
			else
			{
				pictureBoxStatus.Image = imageList32x32.Images[0];
				textBoxAlarmStatus.Text = "This meter is not in alarm state.";
				buttonClearAlarm.Enabled = false;
			}
			
			textBoxAlarmsVolumeToday.Text = meter.VolumeToday.ToString()+" "+meter.UnitsOfMeasure;

			// Apply casts the selected index back to MeterCompensationTypes, so the order of these
			// items must match that enum's numbering.
			comboBoxMeterType.Items.Add("Contact Head");
			comboBoxMeterType.Items.Add("Turbine / Paddlewheel");
			if (meter.CompensationType == MultiflexMeterInput.MeterCompensationTypes.TurbineMeter)
			{
				// Setting SelectedIndex fires comboBoxMeterType_SelectedIndexChanged, which also
				// sets labelCalibrateTitle. The changed flag it raises is cleared at the end of
				// this method.
				comboBoxMeterType.SelectedIndex = 1;
				labelUnitsOfMeasure.Text = "";
				labelCalibrateTitle.Text = "'K' Factor";
			} 
			else
			{
				comboBoxMeterType.SelectedIndex = 0;
				labelUnitsOfMeasure.Text = meter.UnitsOfMeasure;
			}

			// The gain shows as many decimal places as the resolution; for example, resolution 2
			// shows a gain of 100 as 100.00.
			numericUpDownGainMultiplier.DecimalPlaces = meter.Resolution;

			buttonApply.Enabled = false;
			changed = false;
		}

		//button events

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// DialogResult is set to OK only when changes were applied. Otherwise the dialog just
			// closes, or stays open when Apply refused the alarm values.
			if (changed)
			{
				// Apply returns early with changed still true when an alarm value fails to parse.
				// The second check therefore keeps the dialog open so the user can correct the
				// value.
				buttonApply_Click(sender, e);	// apply changes
				if (changed)
					return;
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
			else
				this.Close();
		}

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			// Closes without writing the current edits. Anything already written by an earlier
			// Apply stays on the meter.
			this.Close();
		}

		private void buttonApply_Click(object sender, System.EventArgs e)
		{
			// With no pending edits, Apply does nothing and raises no event.
			if (changed)
			{
				float lowAlarm, highAlarm;
				// Both values are parsed before any field is written, so a bad entry leaves the
				// meter untouched. Parsing uses the current culture; an empty or non-numeric text
				// fails.
				if (!float.TryParse(textBoxLowAlarmValue.Text, out lowAlarm) || !float.TryParse(textBoxHighAlarmValue.Text, out highAlarm))
				{
					MessageBox.Show("Please enter numeric low and high alarm values.", "Meter Properties",
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				meter.Name = textBoxName.Text;
				meter.UnitsOfMeasure = textBoxUnitsOfMeasure.Text;
				meter.Resolution = Convert.ToInt32(numericUpDownResolution.Value);
				// The log period is stored as whole minutes; for example, 15 becomes a 15-minute
				// TimeSpan.
				meter.LogPeriod = TimeSpan.FromMinutes(Convert.ToInt32(numericUpDownLogPeriod.Value));
				// The alarm values were parsed before anything was written to meter.
				meter.LowAlarmValue = lowAlarm;
				meter.HighAlarmValue = highAlarm;
				meter.SetAlarmRelay = checkBoxAlarmRelay.Checked;
				meter.DialOutOnAlarm = checkBoxDialOutOnAlarm.Checked;
				// Index 0 or 1 is cast directly, relying on the item order set in
				// InitializeDialog.
				meter.CompensationType = (MultiflexMeterInput.MeterCompensationTypes)comboBoxMeterType.SelectedIndex;
				meter.Gain = Convert.ToSingle(numericUpDownGainMultiplier.Value);

				// Raised only after every field is written, so subscribers see the new values.
				if (dv != null)
				{
					dv(this, System.EventArgs.Empty);	// invoke event handler
				}
				// Clearing the flag is what lets buttonOK_Click tell that this Apply succeeded.
				changed = false;
				buttonApply.Enabled = false;
			}
		}

		private void textBoxName_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxUnitsOfMeasure_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownResolution_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
			// Keeps the gain's decimal places in step with the resolution as the user edits it,
			// not only at load.
			numericUpDownGainMultiplier.DecimalPlaces = Convert.ToInt32(numericUpDownResolution.Value);
		}

		private void numericUpDownLogPeriod_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxOffset_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxGainMultiplier_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxLowAlarmValue_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxHighAlarmValue_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownAlarmDelay_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void checkBoxDialOutOnAlarm_CheckedChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void checkBoxAlarmRelay_CheckedChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensation_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}


		/// <summary>
		/// Replacing the meter does not refresh the controls. Apply writes to whichever meter is
		/// set at that moment.
		/// </summary>
		public Torlelio.Seldatix.Controller.MultiflexMeterInput Meter
		{
			get {return meter;}
			set {meter = value;} 
		}

		/// <summary>
		/// Shared by the three numeric boxes. Text typed into a NumericUpDown is not in Value until
		/// it is committed, so a key release alone marks the dialog changed through the gain
		/// handler.
		/// </summary>
		private void numericUpDownKeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			this.numericUpDownGainMultiplier_ValueChanged(sender, System.EventArgs.Empty);
		}


		private void comboBoxMeterType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
			int i = comboBoxMeterType.SelectedIndex;
			// Index 1 is the turbine item; any other index, including -1 for no selection, shows
			// the contact-head title.
			if (i == 1) // Turbine Meter
			{
				labelCalibrateTitle.Text = "'K' Factor";
			}
			else // Contact Head Meter
			{
				labelCalibrateTitle.Text = "Volume Per Contact";
			}
		}

		private void numericUpDownGainMultiplier_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void checkBoxFactoryDefault_CheckedChanged(object sender, System.EventArgs e)
		{
			// Runs whether the box is being checked or unchecked. Setting the value fires the
			// gain's ValueChanged handler, so the reset is saved only through Apply.
			numericUpDownGainMultiplier.Value = 100;
		}

		private void buttonClearAlarm_Click(object sender, System.EventArgs e)
		{
			// Clears the alarm through the controller, not through Apply, and leaves the changed
			// flag alone. The UI and meter.Alarmed are updated only if the controller reports
			// success.
			if (controller.ClearIOAlarm(meter))
			{
				MessageBox.Show("Alarm cleared successfully", "Clear Alarm", 
					MessageBoxButtons.OK, MessageBoxIcon.Information);
				pictureBoxStatus.Image = imageList32x32.Images[0];
				textBoxAlarmStatus.Text = "This meter is not in alarm state.";
				this.buttonClearAlarm.Enabled = false;
				meter.Alarmed = false;
			}
			else
				MessageBox.Show("Clearing of alarm has failed.", "Clear Alarm", 
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

    private void btnLogPeriodHelper_Click(object sender, EventArgs e)
    {
      // The current log period, 5 to 1440, fits in a short. The helper is modal, so this method
      // waits for it to close.
      LogPeriodHelper lph = new LogPeriodHelper(Convert.ToInt16(this.numericUpDownLogPeriod.Value));
      // A fresh helper is created and subscribed on each click, so handlers do not accumulate
      // across clicks.
      lph.OnAccept += new LogPeriodHelper.OnAcceptHandler(lph_OnAccept);
      lph.ShowDialog();
    }

    /// <summary>
    /// Assigning Value fires numericUpDownLogPeriod_ValueChanged, which marks the dialog changed. A
    /// value outside 5 to 1440 throws ArgumentOutOfRangeException.
    /// </summary>
    private void lph_OnAccept(decimal logPeriod, EventArgs e)
    {
      //set log period here
      this.numericUpDownLogPeriod.Value = logPeriod;
    }
	}



}
