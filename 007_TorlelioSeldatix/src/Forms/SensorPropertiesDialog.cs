/*
 * Shows and edits one sensor input's settings in a tabbed form: general scaling values, alarm
 * limits, a compensation choice, calibration and read-only diagnostics. The caller passes the
 * sensor and controller to the constructor and must set Inputs before the form loads. Load calls
 * InitializeDialog, which refreshes the sensor through the controller, fills every control and
 * builds the sensor pickers from Inputs. Any edit sets the shared changed flag and enables Apply.
 * buttonApply_Click copies the controls back into the sensor, replaces its compensation object
 * according to currentCompensation, raises OnChanged and clears the flag; OK runs Apply first and
 * closes only once the flag is clear.
 */
using System;
using System.Timers;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Both the sensor being edited and the controller come from the constructor, and every handler
	/// below works on them. The edit flag and the chosen compensation kind are kept in fields, so
	/// all handlers read and write the same state.
	/// </summary>
	public class SensorPropertiesDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;
		/// <summary>
		/// The sensor whose properties are shown; buttonApply_Click writes into this same object,
		/// so changes reach the caller without a copy.
		/// </summary>
		private Torlelio.Seldatix.Controller.MultiflexSensorInput sensor;
		/// <summary>
		/// Dirty flag set by the edit handlers and cleared by InitializeDialog and a successful
		/// Apply; buttonOK_Click reads it after calling Apply to tell success from a refused entry.
		/// </summary>
		private bool changed;
		private ImageList imageListSensorProperties;
		private TabPage tabPageGeneral;
		private TextBox textBoxLocation;
		private Label label7;
		private Label label8;
		private Label label4;
		private NumericUpDown numericUpDownLogPeriod;
		private Label label3;
		private NumericUpDown numericUpDownResolution;
		private Label label2;
		private TextBox textBoxUnitsOfMeasure;
		private TextBox textBoxName;
		private Label label14;
		private TabPage tabPageAlarms;
		private TextBox textBoxAlarmsCurrentValue;
		private Label label10;
		private TextBox textBoxAlarmStatus;
		private Label label11;
		private NumericUpDown numericUpDownAlarmDelay;
		private PictureBox pictureBoxStatus;
		private CheckBox checkBoxDialOutOnAlarm;
		private CheckBox checkBoxAlarmRelay;
		private Label label12;
		private TextBox textBoxHighAlarmValue;
		private TextBox textBoxLowAlarmValue;
		private Label label13;
		private Label label15;
		private TabControl tabControlProperties;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Label label29;
		/// <summary>
		/// All inputs of the controller. InitializeDialog enumerates it to fill the thermal, meter
		/// and conductivity pickers and to find the stored compensation partners, so it must be set
		/// before the form loads.
		/// </summary>
		private System.Collections.ArrayList inputs;
		private Label labelCompensationUnusedManualEntryValue;
		private Label labelCompensationUnusedThermalSensor;
		private Label labelCompensationUnusedCompensationMultiplierPercentDegree;
		private Label labelCompensationUnusedCompensationMultiplier;
		private Label labelTargetMeter;
		private NumericUpDown numericUpDownCompensationCompensationMultiplier;
		private ComboBox comboBoxCompensationThermalSensor;
		private NumericUpDown numericUpDownCompensationManualEntryValue;
		private ComboBox comboBoxCompensationCompensationType;
		private ComboBox comboBoxCompensationTargetMeter;
		private Label labelConductivitySensor;
		private ComboBox comboBoxCompensationConductivitySensor;
		private TextBox textBoxCompensationAlloyNumber;
		private Label labelAlloyNumber;
		private Label labelRateMeasuredIn;
		private ComboBox comboBoxCompensationRateMeasuredIn;
		private TabPage tabPageCompensation;
		private GroupBox groupBoxCompensationCorrosionRate;
		private GroupBox groupBoxCompensationRateToVolume;
		private GroupBox groupBoxCompensationManualEntry;
		private GroupBox groupBoxCompensationThermal;
		private ImageList imageList32x32;
		private TabPage tabPageCalibrate;
		private GroupBox groupBoxCalibrate;
		private PictureBox pictureBoxCalibrate;
		private Button buttonCalibrate;
		private Label labelCalibrateSummary;
		/// <summary>
		/// The compensation kind picked in the type combo. It decides which group box is enabled
		/// and which compensation object Apply builds.
		/// </summary>
		private Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
		private Button buttonClearAlarm;
		private TabPage tabPageDiagnostic;
		private TextBox textBoxSampleSize;
		private Label label25;
		private TextBox textBoxDefaultOffset;
		private TextBox textBoxDefaultGain;
		private Label label23;
		private Label label24;
		private TextBox textBoxPeriodAverage;
		private TextBox textBoxPeriodMaximum;
		private TextBox textBoxPeriodMinimum;
		private Label label19;
		private Label label20;
		private Label label21;
		private TextBox textBoxInputCardID;
		private TextBox textBoxCurrentState;
		private TextBox textBoxInputCardType;
		private Label label16;
		private Label label17;
		private Label label18;
		private TextBox textBoxGeneralCurrentValue;
		private Label label9;
        private NumericUpDown numericUpDownGain;
        private NumericUpDown numericUpDownOffset;
        private TextBox textBoxCompensationCathodicLevel;
        private TextBox textBoxCompensationPittingLevel;
        private TextBox textBoxCompensationAnodicLevel;
        private Label label26;
        private Label label28;
        private Label label27;
        private Label labelOffsetMaxRate;
        private Label labelGainKFactor;
        private Button btnLogPeriodHelper;
		/// <summary>
		/// Signature of OnChanged, matching the standard EventHandler shape.
		/// </summary>
		public delegate void ChangedEventHandler(object sender, System.EventArgs e);
		/// <summary>
		/// Raised only by buttonApply_Click, after the new values have been written into the
		/// sensor.
		/// </summary>
		public event ChangedEventHandler OnChanged;
        /// <summary>
        /// Used to refresh the sensor on load, to clear its alarm and by the calibration dialog.
        /// </summary>
        private Torlelio.Seldatix.Controller.MultiflexSeriesController controller;

		public SensorPropertiesDialog(Torlelio.Seldatix.Controller.MultiflexSensorInput sensor, Torlelio.Seldatix.Controller.MultiflexSeriesController controller)
		{
			// Controls are built before the fields are stored; no sensor data is read until the
			// Load event.
			InitializeComponent();
			this.sensor = sensor;
            this.controller = controller;
		}

		/// <summary>
		/// Must be assigned before the form is shown: InitializeDialog runs a foreach over it, and
		/// a null list would throw there.
		/// </summary>
		public System.Collections.ArrayList Inputs
		{
			get { return inputs; }
			set { inputs = value; }
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only managed disposal releases the container, which owns the two image lists.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SensorPropertiesDialog));
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.imageListSensorProperties = new System.Windows.Forms.ImageList(this.components);
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.numericUpDownOffset = new System.Windows.Forms.NumericUpDown();
            this.numericUpDownGain = new System.Windows.Forms.NumericUpDown();
            this.labelOffsetMaxRate = new System.Windows.Forms.Label();
            this.textBoxLocation = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.numericUpDownLogPeriod = new System.Windows.Forms.NumericUpDown();
            this.label3 = new System.Windows.Forms.Label();
            this.numericUpDownResolution = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.textBoxUnitsOfMeasure = new System.Windows.Forms.TextBox();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.labelGainKFactor = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.tabPageAlarms = new System.Windows.Forms.TabPage();
            this.buttonClearAlarm = new System.Windows.Forms.Button();
            this.textBoxAlarmsCurrentValue = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.textBoxAlarmStatus = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.numericUpDownAlarmDelay = new System.Windows.Forms.NumericUpDown();
            this.pictureBoxStatus = new System.Windows.Forms.PictureBox();
            this.checkBoxDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBoxAlarmRelay = new System.Windows.Forms.CheckBox();
            this.label12 = new System.Windows.Forms.Label();
            this.textBoxHighAlarmValue = new System.Windows.Forms.TextBox();
            this.textBoxLowAlarmValue = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.tabControlProperties = new System.Windows.Forms.TabControl();
            this.tabPageCompensation = new System.Windows.Forms.TabPage();
            this.groupBoxCompensationThermal = new System.Windows.Forms.GroupBox();
            this.labelCompensationUnusedCompensationMultiplierPercentDegree = new System.Windows.Forms.Label();
            this.numericUpDownCompensationCompensationMultiplier = new System.Windows.Forms.NumericUpDown();
            this.labelCompensationUnusedCompensationMultiplier = new System.Windows.Forms.Label();
            this.labelCompensationUnusedThermalSensor = new System.Windows.Forms.Label();
            this.comboBoxCompensationThermalSensor = new System.Windows.Forms.ComboBox();
            this.groupBoxCompensationManualEntry = new System.Windows.Forms.GroupBox();
            this.numericUpDownCompensationManualEntryValue = new System.Windows.Forms.NumericUpDown();
            this.labelCompensationUnusedManualEntryValue = new System.Windows.Forms.Label();
            this.groupBoxCompensationRateToVolume = new System.Windows.Forms.GroupBox();
            this.comboBoxCompensationTargetMeter = new System.Windows.Forms.ComboBox();
            this.labelTargetMeter = new System.Windows.Forms.Label();
            this.labelRateMeasuredIn = new System.Windows.Forms.Label();
            this.comboBoxCompensationRateMeasuredIn = new System.Windows.Forms.ComboBox();
            this.groupBoxCompensationCorrosionRate = new System.Windows.Forms.GroupBox();
            this.textBoxCompensationCathodicLevel = new System.Windows.Forms.TextBox();
            this.labelAlloyNumber = new System.Windows.Forms.Label();
            this.labelConductivitySensor = new System.Windows.Forms.Label();
            this.comboBoxCompensationConductivitySensor = new System.Windows.Forms.ComboBox();
            this.textBoxCompensationAlloyNumber = new System.Windows.Forms.TextBox();
            this.textBoxCompensationPittingLevel = new System.Windows.Forms.TextBox();
            this.textBoxCompensationAnodicLevel = new System.Windows.Forms.TextBox();
            this.label26 = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.label27 = new System.Windows.Forms.Label();
            this.label29 = new System.Windows.Forms.Label();
            this.comboBoxCompensationCompensationType = new System.Windows.Forms.ComboBox();
            this.tabPageCalibrate = new System.Windows.Forms.TabPage();
            this.groupBoxCalibrate = new System.Windows.Forms.GroupBox();
            this.labelCalibrateSummary = new System.Windows.Forms.Label();
            this.pictureBoxCalibrate = new System.Windows.Forms.PictureBox();
            this.buttonCalibrate = new System.Windows.Forms.Button();
            this.tabPageDiagnostic = new System.Windows.Forms.TabPage();
            this.textBoxSampleSize = new System.Windows.Forms.TextBox();
            this.label25 = new System.Windows.Forms.Label();
            this.textBoxDefaultOffset = new System.Windows.Forms.TextBox();
            this.textBoxDefaultGain = new System.Windows.Forms.TextBox();
            this.label23 = new System.Windows.Forms.Label();
            this.label24 = new System.Windows.Forms.Label();
            this.textBoxPeriodAverage = new System.Windows.Forms.TextBox();
            this.textBoxPeriodMaximum = new System.Windows.Forms.TextBox();
            this.textBoxPeriodMinimum = new System.Windows.Forms.TextBox();
            this.label19 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.textBoxInputCardID = new System.Windows.Forms.TextBox();
            this.textBoxCurrentState = new System.Windows.Forms.TextBox();
            this.textBoxInputCardType = new System.Windows.Forms.TextBox();
            this.label16 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.textBoxGeneralCurrentValue = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
            this.btnLogPeriodHelper = new System.Windows.Forms.Button();
            this.tabPageGeneral.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownOffset)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownGain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownResolution)).BeginInit();
            this.tabPageAlarms.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownAlarmDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatus)).BeginInit();
            this.tabControlProperties.SuspendLayout();
            this.tabPageCompensation.SuspendLayout();
            this.groupBoxCompensationThermal.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownCompensationCompensationMultiplier)).BeginInit();
            this.groupBoxCompensationManualEntry.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownCompensationManualEntryValue)).BeginInit();
            this.groupBoxCompensationRateToVolume.SuspendLayout();
            this.groupBoxCompensationCorrosionRate.SuspendLayout();
            this.tabPageCalibrate.SuspendLayout();
            this.groupBoxCalibrate.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).BeginInit();
            this.tabPageDiagnostic.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.Location = new System.Drawing.Point(146, 426);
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
            this.buttonCancel.Location = new System.Drawing.Point(242, 426);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(88, 24);
            this.buttonCancel.TabIndex = 77;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonApply
            // 
            this.buttonApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonApply.Location = new System.Drawing.Point(338, 426);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(88, 24);
            this.buttonApply.TabIndex = 76;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // imageListSensorProperties
            // 
            this.imageListSensorProperties.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListSensorProperties.ImageStream")));
            // Placeholder art: the .resx holds no ImageStream, so the list gets 2 blank images.
            for (int i = 0; i < 2; i++) this.imageListSensorProperties.Images.Add(new System.Drawing.Bitmap(16, 16));
            this.imageListSensorProperties.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListSensorProperties.Images.SetKeyName(0, "");
            this.imageListSensorProperties.Images.SetKeyName(1, "");
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.Controls.Add(this.btnLogPeriodHelper);
            this.tabPageGeneral.Controls.Add(this.numericUpDownOffset);
            this.tabPageGeneral.Controls.Add(this.numericUpDownGain);
            this.tabPageGeneral.Controls.Add(this.labelOffsetMaxRate);
            this.tabPageGeneral.Controls.Add(this.textBoxLocation);
            this.tabPageGeneral.Controls.Add(this.label7);
            this.tabPageGeneral.Controls.Add(this.label8);
            this.tabPageGeneral.Controls.Add(this.label4);
            this.tabPageGeneral.Controls.Add(this.numericUpDownLogPeriod);
            this.tabPageGeneral.Controls.Add(this.label3);
            this.tabPageGeneral.Controls.Add(this.numericUpDownResolution);
            this.tabPageGeneral.Controls.Add(this.label2);
            this.tabPageGeneral.Controls.Add(this.textBoxUnitsOfMeasure);
            this.tabPageGeneral.Controls.Add(this.textBoxName);
            this.tabPageGeneral.Controls.Add(this.labelGainKFactor);
            this.tabPageGeneral.Controls.Add(this.label14);
            this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.Size = new System.Drawing.Size(410, 384);
            this.tabPageGeneral.TabIndex = 0;
            this.tabPageGeneral.Text = "General";
            // 
            // numericUpDownOffset
            // 
            this.numericUpDownOffset.DecimalPlaces = 4;
            this.numericUpDownOffset.Location = new System.Drawing.Point(16, 176);
            this.numericUpDownOffset.Maximum = new decimal(new int[] {
            99999,
            0,
            0,
            0});
            this.numericUpDownOffset.Minimum = new decimal(new int[] {
            99999,
            0,
            0,
            -2147483648});
            this.numericUpDownOffset.Name = "numericUpDownOffset";
            this.numericUpDownOffset.Size = new System.Drawing.Size(96, 20);
            this.numericUpDownOffset.TabIndex = 100;
            this.numericUpDownOffset.ValueChanged += new System.EventHandler(this.numericUpDownOffset_ValueChanged);
            this.numericUpDownOffset.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownOffset_KeyUp);
            this.numericUpDownOffset.Validating += new System.ComponentModel.CancelEventHandler(this.numericUpDownOffset_Validating);
            // 
            // numericUpDownGain
            // 
            this.numericUpDownGain.DecimalPlaces = 4;
            this.numericUpDownGain.Location = new System.Drawing.Point(16, 128);
            this.numericUpDownGain.Maximum = new decimal(new int[] {
            99999,
            0,
            0,
            0});
            this.numericUpDownGain.Minimum = new decimal(new int[] {
            99999,
            0,
            0,
            -2147483648});
            this.numericUpDownGain.Name = "numericUpDownGain";
            this.numericUpDownGain.Size = new System.Drawing.Size(96, 20);
            this.numericUpDownGain.TabIndex = 99;
            this.numericUpDownGain.ValueChanged += new System.EventHandler(this.numericUpDownGain_ValueChanged);
            this.numericUpDownGain.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownGain_KeyUp);
            this.numericUpDownGain.Validating += new System.ComponentModel.CancelEventHandler(this.numericUpDownGain_Validating);
            // 
            // labelOffsetMaxRate
            // 
            this.labelOffsetMaxRate.ForeColor = System.Drawing.Color.Blue;
            this.labelOffsetMaxRate.Location = new System.Drawing.Point(16, 160);
            this.labelOffsetMaxRate.Name = "labelOffsetMaxRate";
            this.labelOffsetMaxRate.Size = new System.Drawing.Size(112, 16);
            this.labelOffsetMaxRate.TabIndex = 97;
            this.labelOffsetMaxRate.Text = "Offset";
            // 
            // textBoxLocation
            // 
            this.textBoxLocation.Location = new System.Drawing.Point(16, 32);
            this.textBoxLocation.MaxLength = 19;
            this.textBoxLocation.Name = "textBoxLocation";
            this.textBoxLocation.ReadOnly = true;
            this.textBoxLocation.Size = new System.Drawing.Size(152, 20);
            this.textBoxLocation.TabIndex = 74;
            // 
            // label7
            // 
            this.label7.ForeColor = System.Drawing.Color.Blue;
            this.label7.Location = new System.Drawing.Point(16, 64);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(112, 16);
            this.label7.TabIndex = 73;
            this.label7.Text = "Name";
            // 
            // label8
            // 
            this.label8.ForeColor = System.Drawing.Color.Blue;
            this.label8.Location = new System.Drawing.Point(72, 320);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(24, 16);
            this.label8.TabIndex = 72;
            this.label8.Text = "min";
            this.label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // label4
            // 
            this.label4.ForeColor = System.Drawing.Color.Blue;
            this.label4.Location = new System.Drawing.Point(16, 304);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(64, 16);
            this.label4.TabIndex = 70;
            this.label4.Text = "Log Period";
            // 
            // numericUpDownLogPeriod
            // 
            this.numericUpDownLogPeriod.Location = new System.Drawing.Point(16, 320);
            this.numericUpDownLogPeriod.Maximum = new decimal(new int[] {
            1440,
            0,
            0,
            0});
            this.numericUpDownLogPeriod.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.numericUpDownLogPeriod.Name = "numericUpDownLogPeriod";
            this.numericUpDownLogPeriod.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownLogPeriod.TabIndex = 71;
            this.numericUpDownLogPeriod.Value = new decimal(new int[] {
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
            this.label3.Location = new System.Drawing.Point(16, 256);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(64, 16);
            this.label3.TabIndex = 66;
            this.label3.Text = "Resolution";
            // 
            // numericUpDownResolution
            // 
            this.numericUpDownResolution.Location = new System.Drawing.Point(16, 272);
            this.numericUpDownResolution.Maximum = new decimal(new int[] {
            4,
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
            this.label2.Location = new System.Drawing.Point(16, 208);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(96, 16);
            this.label2.TabIndex = 64;
            this.label2.Text = "Units of Measure";
            // 
            // textBoxUnitsOfMeasure
            // 
            this.textBoxUnitsOfMeasure.Location = new System.Drawing.Point(16, 224);
            this.textBoxUnitsOfMeasure.MaxLength = 5;
            this.textBoxUnitsOfMeasure.Name = "textBoxUnitsOfMeasure";
            this.textBoxUnitsOfMeasure.Size = new System.Drawing.Size(88, 20);
            this.textBoxUnitsOfMeasure.TabIndex = 65;
            this.textBoxUnitsOfMeasure.TextChanged += new System.EventHandler(this.textBoxUnitsOfMeasure_TextChanged);
            // 
            // textBoxName
            // 
            this.textBoxName.Location = new System.Drawing.Point(16, 80);
            this.textBoxName.MaxLength = 17;
            this.textBoxName.Name = "textBoxName";
            this.textBoxName.Size = new System.Drawing.Size(152, 20);
            this.textBoxName.TabIndex = 59;
            this.textBoxName.TextChanged += new System.EventHandler(this.textBoxName_TextChanged);
            // 
            // labelGainKFactor
            // 
            this.labelGainKFactor.ForeColor = System.Drawing.Color.Blue;
            this.labelGainKFactor.Location = new System.Drawing.Point(16, 112);
            this.labelGainKFactor.Name = "labelGainKFactor";
            this.labelGainKFactor.Size = new System.Drawing.Size(112, 16);
            this.labelGainKFactor.TabIndex = 60;
            this.labelGainKFactor.Text = "Gain";
            // 
            // label14
            // 
            this.label14.ForeColor = System.Drawing.Color.Blue;
            this.label14.Location = new System.Drawing.Point(16, 16);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(184, 16);
            this.label14.TabIndex = 58;
            this.label14.Text = "Input location on circuit board";
            // 
            // tabPageAlarms
            // 
            this.tabPageAlarms.Controls.Add(this.buttonClearAlarm);
            this.tabPageAlarms.Controls.Add(this.textBoxAlarmsCurrentValue);
            this.tabPageAlarms.Controls.Add(this.label10);
            this.tabPageAlarms.Controls.Add(this.textBoxAlarmStatus);
            this.tabPageAlarms.Controls.Add(this.label11);
            this.tabPageAlarms.Controls.Add(this.numericUpDownAlarmDelay);
            this.tabPageAlarms.Controls.Add(this.pictureBoxStatus);
            this.tabPageAlarms.Controls.Add(this.checkBoxDialOutOnAlarm);
            this.tabPageAlarms.Controls.Add(this.checkBoxAlarmRelay);
            this.tabPageAlarms.Controls.Add(this.label12);
            this.tabPageAlarms.Controls.Add(this.textBoxHighAlarmValue);
            this.tabPageAlarms.Controls.Add(this.textBoxLowAlarmValue);
            this.tabPageAlarms.Controls.Add(this.label13);
            this.tabPageAlarms.Controls.Add(this.label15);
            this.tabPageAlarms.Location = new System.Drawing.Point(4, 22);
            this.tabPageAlarms.Name = "tabPageAlarms";
            this.tabPageAlarms.Size = new System.Drawing.Size(410, 384);
            this.tabPageAlarms.TabIndex = 1;
            this.tabPageAlarms.Text = "Alarms";
            // 
            // buttonClearAlarm
            // 
            this.buttonClearAlarm.Location = new System.Drawing.Point(304, 352);
            this.buttonClearAlarm.Name = "buttonClearAlarm";
            this.buttonClearAlarm.Size = new System.Drawing.Size(88, 23);
            this.buttonClearAlarm.TabIndex = 94;
            this.buttonClearAlarm.Text = "Clear Alarm...";
            this.buttonClearAlarm.Click += new System.EventHandler(this.buttonClearAlarm_Click);
            // 
            // textBoxAlarmsCurrentValue
            // 
            this.textBoxAlarmsCurrentValue.Location = new System.Drawing.Point(280, 24);
            this.textBoxAlarmsCurrentValue.Name = "textBoxAlarmsCurrentValue";
            this.textBoxAlarmsCurrentValue.ReadOnly = true;
            this.textBoxAlarmsCurrentValue.Size = new System.Drawing.Size(120, 20);
            this.textBoxAlarmsCurrentValue.TabIndex = 93;
            // 
            // label10
            // 
            this.label10.ForeColor = System.Drawing.Color.Blue;
            this.label10.Location = new System.Drawing.Point(280, 8);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(112, 16);
            this.label10.TabIndex = 92;
            this.label10.Text = "Current Value";
            // 
            // textBoxAlarmStatus
            // 
            this.textBoxAlarmStatus.Location = new System.Drawing.Point(52, 24);
            this.textBoxAlarmStatus.Name = "textBoxAlarmStatus";
            this.textBoxAlarmStatus.ReadOnly = true;
            this.textBoxAlarmStatus.Size = new System.Drawing.Size(208, 20);
            this.textBoxAlarmStatus.TabIndex = 91;
            // 
            // label11
            // 
            this.label11.ForeColor = System.Drawing.Color.Blue;
            this.label11.Location = new System.Drawing.Point(88, 176);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(24, 16);
            this.label11.TabIndex = 90;
            this.label11.Text = "min";
            this.label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // numericUpDownAlarmDelay
            // 
            this.numericUpDownAlarmDelay.Location = new System.Drawing.Point(16, 176);
            this.numericUpDownAlarmDelay.Name = "numericUpDownAlarmDelay";
            this.numericUpDownAlarmDelay.Size = new System.Drawing.Size(64, 20);
            this.numericUpDownAlarmDelay.TabIndex = 89;
            this.numericUpDownAlarmDelay.ValueChanged += new System.EventHandler(this.numericUpDownAlarmDelay_ValueChanged);
            this.numericUpDownAlarmDelay.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // pictureBoxStatus
            // 
            this.pictureBoxStatus.Location = new System.Drawing.Point(12, 16);
            this.pictureBoxStatus.Name = "pictureBoxStatus";
            this.pictureBoxStatus.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxStatus.TabIndex = 88;
            this.pictureBoxStatus.TabStop = false;
            // 
            // checkBoxDialOutOnAlarm
            // 
            this.checkBoxDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxDialOutOnAlarm.Location = new System.Drawing.Point(16, 240);
            this.checkBoxDialOutOnAlarm.Name = "checkBoxDialOutOnAlarm";
            this.checkBoxDialOutOnAlarm.Size = new System.Drawing.Size(128, 24);
            this.checkBoxDialOutOnAlarm.TabIndex = 87;
            this.checkBoxDialOutOnAlarm.Text = "Dial Out On Alarm";
            this.checkBoxDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.checkBoxDialOutOnAlarm_CheckedChanged);
            // 
            // checkBoxAlarmRelay
            // 
            this.checkBoxAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxAlarmRelay.Location = new System.Drawing.Point(16, 208);
            this.checkBoxAlarmRelay.Name = "checkBoxAlarmRelay";
            this.checkBoxAlarmRelay.Size = new System.Drawing.Size(104, 24);
            this.checkBoxAlarmRelay.TabIndex = 86;
            this.checkBoxAlarmRelay.Text = "Alarm Relay";
            this.checkBoxAlarmRelay.CheckedChanged += new System.EventHandler(this.checkBoxAlarmRelay_CheckedChanged);
            // 
            // label12
            // 
            this.label12.ForeColor = System.Drawing.Color.Blue;
            this.label12.Location = new System.Drawing.Point(16, 160);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(112, 16);
            this.label12.TabIndex = 85;
            this.label12.Text = "Alarm Delay";
            // 
            // textBoxHighAlarmValue
            // 
            this.textBoxHighAlarmValue.Location = new System.Drawing.Point(16, 80);
            this.textBoxHighAlarmValue.Name = "textBoxHighAlarmValue";
            this.textBoxHighAlarmValue.Size = new System.Drawing.Size(120, 20);
            this.textBoxHighAlarmValue.TabIndex = 84;
            this.textBoxHighAlarmValue.TextChanged += new System.EventHandler(this.textBoxHighAlarmValue_TextChanged);
            // 
            // textBoxLowAlarmValue
            // 
            this.textBoxLowAlarmValue.Location = new System.Drawing.Point(16, 128);
            this.textBoxLowAlarmValue.Name = "textBoxLowAlarmValue";
            this.textBoxLowAlarmValue.Size = new System.Drawing.Size(120, 20);
            this.textBoxLowAlarmValue.TabIndex = 82;
            this.textBoxLowAlarmValue.TextChanged += new System.EventHandler(this.textBoxLowAlarmValue_TextChanged);
            // 
            // label13
            // 
            this.label13.ForeColor = System.Drawing.Color.Blue;
            this.label13.Location = new System.Drawing.Point(16, 64);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(112, 16);
            this.label13.TabIndex = 83;
            this.label13.Text = "High Alarm Value";
            // 
            // label15
            // 
            this.label15.ForeColor = System.Drawing.Color.Blue;
            this.label15.Location = new System.Drawing.Point(16, 112);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(112, 16);
            this.label15.TabIndex = 81;
            this.label15.Text = "Low Alarm Value";
            // 
            // tabControlProperties
            // 
            this.tabControlProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControlProperties.Controls.Add(this.tabPageGeneral);
            this.tabControlProperties.Controls.Add(this.tabPageAlarms);
            this.tabControlProperties.Controls.Add(this.tabPageCompensation);
            this.tabControlProperties.Controls.Add(this.tabPageCalibrate);
            this.tabControlProperties.Controls.Add(this.tabPageDiagnostic);
            this.tabControlProperties.ItemSize = new System.Drawing.Size(49, 18);
            this.tabControlProperties.Location = new System.Drawing.Point(8, 8);
            this.tabControlProperties.Name = "tabControlProperties";
            this.tabControlProperties.SelectedIndex = 0;
            this.tabControlProperties.Size = new System.Drawing.Size(418, 410);
            this.tabControlProperties.TabIndex = 0;
            this.tabControlProperties.SelectedIndexChanged += new System.EventHandler(this.tabControlProperties_SelectedIndexChanged);
            // 
            // tabPageCompensation
            // 
            this.tabPageCompensation.Controls.Add(this.groupBoxCompensationThermal);
            this.tabPageCompensation.Controls.Add(this.groupBoxCompensationManualEntry);
            this.tabPageCompensation.Controls.Add(this.groupBoxCompensationRateToVolume);
            this.tabPageCompensation.Controls.Add(this.groupBoxCompensationCorrosionRate);
            this.tabPageCompensation.Controls.Add(this.label29);
            this.tabPageCompensation.Controls.Add(this.comboBoxCompensationCompensationType);
            this.tabPageCompensation.Location = new System.Drawing.Point(4, 22);
            this.tabPageCompensation.Name = "tabPageCompensation";
            this.tabPageCompensation.Size = new System.Drawing.Size(410, 384);
            this.tabPageCompensation.TabIndex = 9;
            this.tabPageCompensation.Text = "Compensation";
            // 
            // groupBoxCompensationThermal
            // 
            this.groupBoxCompensationThermal.Controls.Add(this.labelCompensationUnusedCompensationMultiplierPercentDegree);
            this.groupBoxCompensationThermal.Controls.Add(this.numericUpDownCompensationCompensationMultiplier);
            this.groupBoxCompensationThermal.Controls.Add(this.labelCompensationUnusedCompensationMultiplier);
            this.groupBoxCompensationThermal.Controls.Add(this.labelCompensationUnusedThermalSensor);
            this.groupBoxCompensationThermal.Controls.Add(this.comboBoxCompensationThermalSensor);
            this.groupBoxCompensationThermal.Location = new System.Drawing.Point(8, 56);
            this.groupBoxCompensationThermal.Name = "groupBoxCompensationThermal";
            this.groupBoxCompensationThermal.Size = new System.Drawing.Size(392, 64);
            this.groupBoxCompensationThermal.TabIndex = 121;
            this.groupBoxCompensationThermal.TabStop = false;
            this.groupBoxCompensationThermal.Text = "Thermal";
            // 
            // labelCompensationUnusedCompensationMultiplierPercentDegree
            // 
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.ForeColor = System.Drawing.Color.Blue;
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.Location = new System.Drawing.Point(224, 32);
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.Name = "labelCompensationUnusedCompensationMultiplierPercentDegree";
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.Size = new System.Drawing.Size(55, 16);
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.TabIndex = 97;
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.Text = "%/degree";
            this.labelCompensationUnusedCompensationMultiplierPercentDegree.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // numericUpDownCompensationCompensationMultiplier
            // 
            this.numericUpDownCompensationCompensationMultiplier.DecimalPlaces = 2;
            this.numericUpDownCompensationCompensationMultiplier.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            this.numericUpDownCompensationCompensationMultiplier.Location = new System.Drawing.Point(168, 32);
            this.numericUpDownCompensationCompensationMultiplier.Maximum = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.numericUpDownCompensationCompensationMultiplier.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            -2147483648});
            this.numericUpDownCompensationCompensationMultiplier.Name = "numericUpDownCompensationCompensationMultiplier";
            this.numericUpDownCompensationCompensationMultiplier.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownCompensationCompensationMultiplier.TabIndex = 96;
            this.numericUpDownCompensationCompensationMultiplier.ValueChanged += new System.EventHandler(this.numericUpDownCompensationCompensationMultiplier_ValueChanged);
            this.numericUpDownCompensationCompensationMultiplier.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            this.numericUpDownCompensationCompensationMultiplier.Validating += new System.ComponentModel.CancelEventHandler(this.numericUpDownCompensationCompensationMultiplier_Validating);
            // 
            // labelCompensationUnusedCompensationMultiplier
            // 
            this.labelCompensationUnusedCompensationMultiplier.ForeColor = System.Drawing.Color.Blue;
            this.labelCompensationUnusedCompensationMultiplier.Location = new System.Drawing.Point(168, 16);
            this.labelCompensationUnusedCompensationMultiplier.Name = "labelCompensationUnusedCompensationMultiplier";
            this.labelCompensationUnusedCompensationMultiplier.Size = new System.Drawing.Size(128, 16);
            this.labelCompensationUnusedCompensationMultiplier.TabIndex = 95;
            this.labelCompensationUnusedCompensationMultiplier.Text = "Compensation Multiplier";
            // 
            // labelCompensationUnusedThermalSensor
            // 
            this.labelCompensationUnusedThermalSensor.ForeColor = System.Drawing.Color.Blue;
            this.labelCompensationUnusedThermalSensor.Location = new System.Drawing.Point(16, 16);
            this.labelCompensationUnusedThermalSensor.Name = "labelCompensationUnusedThermalSensor";
            this.labelCompensationUnusedThermalSensor.Size = new System.Drawing.Size(112, 16);
            this.labelCompensationUnusedThermalSensor.TabIndex = 93;
            this.labelCompensationUnusedThermalSensor.Text = "Thermal Sensor";
            // 
            // comboBoxCompensationThermalSensor
            // 
            this.comboBoxCompensationThermalSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCompensationThermalSensor.Location = new System.Drawing.Point(16, 32);
            this.comboBoxCompensationThermalSensor.Name = "comboBoxCompensationThermalSensor";
            this.comboBoxCompensationThermalSensor.Size = new System.Drawing.Size(144, 21);
            this.comboBoxCompensationThermalSensor.TabIndex = 94;
            this.comboBoxCompensationThermalSensor.SelectedIndexChanged += new System.EventHandler(this.comboBoxCompensationThermalSensor_SelectedIndexChanged);
            // 
            // groupBoxCompensationManualEntry
            // 
            this.groupBoxCompensationManualEntry.Controls.Add(this.numericUpDownCompensationManualEntryValue);
            this.groupBoxCompensationManualEntry.Controls.Add(this.labelCompensationUnusedManualEntryValue);
            this.groupBoxCompensationManualEntry.Location = new System.Drawing.Point(8, 128);
            this.groupBoxCompensationManualEntry.Name = "groupBoxCompensationManualEntry";
            this.groupBoxCompensationManualEntry.Size = new System.Drawing.Size(392, 64);
            this.groupBoxCompensationManualEntry.TabIndex = 120;
            this.groupBoxCompensationManualEntry.TabStop = false;
            this.groupBoxCompensationManualEntry.Text = "Manual Entry";
            // 
            // numericUpDownCompensationManualEntryValue
            // 
            this.numericUpDownCompensationManualEntryValue.DecimalPlaces = 2;
            this.numericUpDownCompensationManualEntryValue.Location = new System.Drawing.Point(16, 32);
            this.numericUpDownCompensationManualEntryValue.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDownCompensationManualEntryValue.Minimum = new decimal(new int[] {
            100000,
            0,
            0,
            -2147483648});
            this.numericUpDownCompensationManualEntryValue.Name = "numericUpDownCompensationManualEntryValue";
            this.numericUpDownCompensationManualEntryValue.Size = new System.Drawing.Size(96, 20);
            this.numericUpDownCompensationManualEntryValue.TabIndex = 92;
            this.numericUpDownCompensationManualEntryValue.ValueChanged += new System.EventHandler(this.numericUpDownCompensationManualEntryValue_ValueChanged);
            this.numericUpDownCompensationManualEntryValue.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            this.numericUpDownCompensationManualEntryValue.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numericUpDownCompensationManualEntryValue_KeyPress);
            this.numericUpDownCompensationManualEntryValue.Validating += new System.ComponentModel.CancelEventHandler(this.numericUpDownCompensationManualEntryValue_Validating);
            // 
            // labelCompensationUnusedManualEntryValue
            // 
            this.labelCompensationUnusedManualEntryValue.ForeColor = System.Drawing.Color.Blue;
            this.labelCompensationUnusedManualEntryValue.Location = new System.Drawing.Point(16, 16);
            this.labelCompensationUnusedManualEntryValue.Name = "labelCompensationUnusedManualEntryValue";
            this.labelCompensationUnusedManualEntryValue.Size = new System.Drawing.Size(112, 16);
            this.labelCompensationUnusedManualEntryValue.TabIndex = 91;
            this.labelCompensationUnusedManualEntryValue.Text = "Manual Entry Value";
            // 
            // groupBoxCompensationRateToVolume
            // 
            this.groupBoxCompensationRateToVolume.Controls.Add(this.comboBoxCompensationTargetMeter);
            this.groupBoxCompensationRateToVolume.Controls.Add(this.labelTargetMeter);
            this.groupBoxCompensationRateToVolume.Controls.Add(this.labelRateMeasuredIn);
            this.groupBoxCompensationRateToVolume.Controls.Add(this.comboBoxCompensationRateMeasuredIn);
            this.groupBoxCompensationRateToVolume.Location = new System.Drawing.Point(8, 200);
            this.groupBoxCompensationRateToVolume.Name = "groupBoxCompensationRateToVolume";
            this.groupBoxCompensationRateToVolume.Size = new System.Drawing.Size(392, 64);
            this.groupBoxCompensationRateToVolume.TabIndex = 119;
            this.groupBoxCompensationRateToVolume.TabStop = false;
            this.groupBoxCompensationRateToVolume.Text = "Rate-to-Volume";
            // 
            // comboBoxCompensationTargetMeter
            // 
            this.comboBoxCompensationTargetMeter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCompensationTargetMeter.Location = new System.Drawing.Point(16, 32);
            this.comboBoxCompensationTargetMeter.Name = "comboBoxCompensationTargetMeter";
            this.comboBoxCompensationTargetMeter.Size = new System.Drawing.Size(200, 21);
            this.comboBoxCompensationTargetMeter.TabIndex = 105;
            this.comboBoxCompensationTargetMeter.SelectedIndexChanged += new System.EventHandler(this.comboBoxCompensationTargetMeter_SelectedIndexChanged);
            // 
            // labelTargetMeter
            // 
            this.labelTargetMeter.ForeColor = System.Drawing.Color.Blue;
            this.labelTargetMeter.Location = new System.Drawing.Point(16, 16);
            this.labelTargetMeter.Name = "labelTargetMeter";
            this.labelTargetMeter.Size = new System.Drawing.Size(112, 16);
            this.labelTargetMeter.TabIndex = 104;
            this.labelTargetMeter.Text = "Target Meter";
            // 
            // labelRateMeasuredIn
            // 
            this.labelRateMeasuredIn.ForeColor = System.Drawing.Color.Blue;
            this.labelRateMeasuredIn.Location = new System.Drawing.Point(224, 16);
            this.labelRateMeasuredIn.Name = "labelRateMeasuredIn";
            this.labelRateMeasuredIn.Size = new System.Drawing.Size(112, 16);
            this.labelRateMeasuredIn.TabIndex = 116;
            this.labelRateMeasuredIn.Text = "Rate Measured In";
            // 
            // comboBoxCompensationRateMeasuredIn
            // 
            this.comboBoxCompensationRateMeasuredIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCompensationRateMeasuredIn.Location = new System.Drawing.Point(224, 32);
            this.comboBoxCompensationRateMeasuredIn.Name = "comboBoxCompensationRateMeasuredIn";
            this.comboBoxCompensationRateMeasuredIn.Size = new System.Drawing.Size(120, 21);
            this.comboBoxCompensationRateMeasuredIn.TabIndex = 117;
            this.comboBoxCompensationRateMeasuredIn.SelectedIndexChanged += new System.EventHandler(this.comboBoxCompensationRateMeasuredIn_SelectedIndexChanged);
            // 
            // groupBoxCompensationCorrosionRate
            // 
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.textBoxCompensationCathodicLevel);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.labelAlloyNumber);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.labelConductivitySensor);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.comboBoxCompensationConductivitySensor);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.textBoxCompensationAlloyNumber);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.textBoxCompensationPittingLevel);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.textBoxCompensationAnodicLevel);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.label26);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.label28);
            this.groupBoxCompensationCorrosionRate.Controls.Add(this.label27);
            this.groupBoxCompensationCorrosionRate.Location = new System.Drawing.Point(8, 272);
            this.groupBoxCompensationCorrosionRate.Name = "groupBoxCompensationCorrosionRate";
            this.groupBoxCompensationCorrosionRate.Size = new System.Drawing.Size(392, 104);
            this.groupBoxCompensationCorrosionRate.TabIndex = 118;
            this.groupBoxCompensationCorrosionRate.TabStop = false;
            this.groupBoxCompensationCorrosionRate.Text = "Corrosion Rate";
            // 
            // textBoxCompensationCathodicLevel
            // 
            this.textBoxCompensationCathodicLevel.Location = new System.Drawing.Point(144, 72);
            this.textBoxCompensationCathodicLevel.Name = "textBoxCompensationCathodicLevel";
            this.textBoxCompensationCathodicLevel.ReadOnly = true;
            this.textBoxCompensationCathodicLevel.Size = new System.Drawing.Size(120, 20);
            this.textBoxCompensationCathodicLevel.TabIndex = 111;
            // 
            // labelAlloyNumber
            // 
            this.labelAlloyNumber.ForeColor = System.Drawing.Color.Blue;
            this.labelAlloyNumber.Location = new System.Drawing.Point(16, 16);
            this.labelAlloyNumber.Name = "labelAlloyNumber";
            this.labelAlloyNumber.Size = new System.Drawing.Size(112, 16);
            this.labelAlloyNumber.TabIndex = 112;
            this.labelAlloyNumber.Text = "Alloy Number";
            // 
            // labelConductivitySensor
            // 
            this.labelConductivitySensor.ForeColor = System.Drawing.Color.Blue;
            this.labelConductivitySensor.Location = new System.Drawing.Point(144, 16);
            this.labelConductivitySensor.Name = "labelConductivitySensor";
            this.labelConductivitySensor.Size = new System.Drawing.Size(112, 16);
            this.labelConductivitySensor.TabIndex = 114;
            this.labelConductivitySensor.Text = "Conductivity Sensor";
            // 
            // comboBoxCompensationConductivitySensor
            // 
            this.comboBoxCompensationConductivitySensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCompensationConductivitySensor.Location = new System.Drawing.Point(144, 32);
            this.comboBoxCompensationConductivitySensor.Name = "comboBoxCompensationConductivitySensor";
            this.comboBoxCompensationConductivitySensor.Size = new System.Drawing.Size(120, 21);
            this.comboBoxCompensationConductivitySensor.TabIndex = 115;
            this.comboBoxCompensationConductivitySensor.SelectedIndexChanged += new System.EventHandler(this.comboBoxCompensationConductivitySensor_SelectedIndexChanged);
            // 
            // textBoxCompensationAlloyNumber
            // 
            this.textBoxCompensationAlloyNumber.Location = new System.Drawing.Point(16, 32);
            this.textBoxCompensationAlloyNumber.Name = "textBoxCompensationAlloyNumber";
            this.textBoxCompensationAlloyNumber.Size = new System.Drawing.Size(120, 20);
            this.textBoxCompensationAlloyNumber.TabIndex = 113;
            this.textBoxCompensationAlloyNumber.Text = "0.00";
            this.textBoxCompensationAlloyNumber.TextChanged += new System.EventHandler(this.textBoxCompensationAlloyNumber_TextChanged);
            // 
            // textBoxCompensationPittingLevel
            // 
            this.textBoxCompensationPittingLevel.Location = new System.Drawing.Point(272, 72);
            this.textBoxCompensationPittingLevel.Name = "textBoxCompensationPittingLevel";
            this.textBoxCompensationPittingLevel.ReadOnly = true;
            this.textBoxCompensationPittingLevel.Size = new System.Drawing.Size(112, 20);
            this.textBoxCompensationPittingLevel.TabIndex = 109;
            // 
            // textBoxCompensationAnodicLevel
            // 
            this.textBoxCompensationAnodicLevel.Location = new System.Drawing.Point(16, 72);
            this.textBoxCompensationAnodicLevel.Name = "textBoxCompensationAnodicLevel";
            this.textBoxCompensationAnodicLevel.ReadOnly = true;
            this.textBoxCompensationAnodicLevel.Size = new System.Drawing.Size(120, 20);
            this.textBoxCompensationAnodicLevel.TabIndex = 107;
            // 
            // label26
            // 
            this.label26.ForeColor = System.Drawing.Color.Blue;
            this.label26.Location = new System.Drawing.Point(144, 56);
            this.label26.Name = "label26";
            this.label26.Size = new System.Drawing.Size(112, 16);
            this.label26.TabIndex = 110;
            this.label26.Text = "Cathodic Level";
            // 
            // label28
            // 
            this.label28.ForeColor = System.Drawing.Color.Blue;
            this.label28.Location = new System.Drawing.Point(16, 56);
            this.label28.Name = "label28";
            this.label28.Size = new System.Drawing.Size(112, 16);
            this.label28.TabIndex = 106;
            this.label28.Text = "Anodic Level";
            // 
            // label27
            // 
            this.label27.ForeColor = System.Drawing.Color.Blue;
            this.label27.Location = new System.Drawing.Point(272, 56);
            this.label27.Name = "label27";
            this.label27.Size = new System.Drawing.Size(112, 16);
            this.label27.TabIndex = 108;
            this.label27.Text = "Pitting Level";
            // 
            // label29
            // 
            this.label29.ForeColor = System.Drawing.Color.Blue;
            this.label29.Location = new System.Drawing.Point(8, 8);
            this.label29.Name = "label29";
            this.label29.Size = new System.Drawing.Size(112, 16);
            this.label29.TabIndex = 76;
            this.label29.Text = "Compensation";
            // 
            // comboBoxCompensationCompensationType
            // 
            this.comboBoxCompensationCompensationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCompensationCompensationType.Location = new System.Drawing.Point(8, 24);
            this.comboBoxCompensationCompensationType.Name = "comboBoxCompensationCompensationType";
            this.comboBoxCompensationCompensationType.Size = new System.Drawing.Size(144, 21);
            this.comboBoxCompensationCompensationType.TabIndex = 77;
            this.comboBoxCompensationCompensationType.SelectedIndexChanged += new System.EventHandler(this.comboBoxCompensationCompensationType_SelectedIndexChanged);
            // 
            // tabPageCalibrate
            // 
            this.tabPageCalibrate.Controls.Add(this.groupBoxCalibrate);
            this.tabPageCalibrate.Location = new System.Drawing.Point(4, 22);
            this.tabPageCalibrate.Name = "tabPageCalibrate";
            this.tabPageCalibrate.Size = new System.Drawing.Size(410, 384);
            this.tabPageCalibrate.TabIndex = 10;
            this.tabPageCalibrate.Text = "Calibrate";
            // 
            // groupBoxCalibrate
            // 
            this.groupBoxCalibrate.Controls.Add(this.labelCalibrateSummary);
            this.groupBoxCalibrate.Controls.Add(this.pictureBoxCalibrate);
            this.groupBoxCalibrate.Controls.Add(this.buttonCalibrate);
            this.groupBoxCalibrate.Location = new System.Drawing.Point(16, 16);
            this.groupBoxCalibrate.Name = "groupBoxCalibrate";
            this.groupBoxCalibrate.Size = new System.Drawing.Size(376, 144);
            this.groupBoxCalibrate.TabIndex = 1;
            this.groupBoxCalibrate.TabStop = false;
            this.groupBoxCalibrate.Text = "Calibrate Sensor";
            // 
            // labelCalibrateSummary
            // 
            this.labelCalibrateSummary.ForeColor = System.Drawing.Color.Blue;
            this.labelCalibrateSummary.Location = new System.Drawing.Point(104, 32);
            this.labelCalibrateSummary.Name = "labelCalibrateSummary";
            this.labelCalibrateSummary.Size = new System.Drawing.Size(204, 56);
            this.labelCalibrateSummary.TabIndex = 5;
            this.labelCalibrateSummary.Text = "Click the Calibrate button to perform a Single-Point Calibration on this sensor.";
            // 
            // pictureBoxCalibrate
            // 
            this.pictureBoxCalibrate.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxCalibrate.Image")));
            this.pictureBoxCalibrate.Location = new System.Drawing.Point(16, 32);
            this.pictureBoxCalibrate.Name = "pictureBoxCalibrate";
            this.pictureBoxCalibrate.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxCalibrate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxCalibrate.TabIndex = 4;
            this.pictureBoxCalibrate.TabStop = false;
            // 
            // buttonCalibrate
            // 
            this.buttonCalibrate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCalibrate.Location = new System.Drawing.Point(248, 112);
            this.buttonCalibrate.Name = "buttonCalibrate";
            this.buttonCalibrate.Size = new System.Drawing.Size(112, 23);
            this.buttonCalibrate.TabIndex = 2;
            this.buttonCalibrate.Text = "Calibrate...";
            this.buttonCalibrate.Click += new System.EventHandler(this.buttonSubmitRealValue_Click);
            // 
            // tabPageDiagnostic
            // 
            this.tabPageDiagnostic.Controls.Add(this.textBoxSampleSize);
            this.tabPageDiagnostic.Controls.Add(this.label25);
            this.tabPageDiagnostic.Controls.Add(this.textBoxDefaultOffset);
            this.tabPageDiagnostic.Controls.Add(this.textBoxDefaultGain);
            this.tabPageDiagnostic.Controls.Add(this.label23);
            this.tabPageDiagnostic.Controls.Add(this.label24);
            this.tabPageDiagnostic.Controls.Add(this.textBoxPeriodAverage);
            this.tabPageDiagnostic.Controls.Add(this.textBoxPeriodMaximum);
            this.tabPageDiagnostic.Controls.Add(this.textBoxPeriodMinimum);
            this.tabPageDiagnostic.Controls.Add(this.label19);
            this.tabPageDiagnostic.Controls.Add(this.label20);
            this.tabPageDiagnostic.Controls.Add(this.label21);
            this.tabPageDiagnostic.Controls.Add(this.textBoxInputCardID);
            this.tabPageDiagnostic.Controls.Add(this.textBoxCurrentState);
            this.tabPageDiagnostic.Controls.Add(this.textBoxInputCardType);
            this.tabPageDiagnostic.Controls.Add(this.label16);
            this.tabPageDiagnostic.Controls.Add(this.label17);
            this.tabPageDiagnostic.Controls.Add(this.label18);
            this.tabPageDiagnostic.Controls.Add(this.textBoxGeneralCurrentValue);
            this.tabPageDiagnostic.Controls.Add(this.label9);
            this.tabPageDiagnostic.Location = new System.Drawing.Point(4, 22);
            this.tabPageDiagnostic.Name = "tabPageDiagnostic";
            this.tabPageDiagnostic.Size = new System.Drawing.Size(410, 384);
            this.tabPageDiagnostic.TabIndex = 11;
            this.tabPageDiagnostic.Text = "Diagnostic";
            // 
            // textBoxSampleSize
            // 
            this.textBoxSampleSize.Location = new System.Drawing.Point(280, 32);
            this.textBoxSampleSize.Name = "textBoxSampleSize";
            this.textBoxSampleSize.ReadOnly = true;
            this.textBoxSampleSize.Size = new System.Drawing.Size(120, 20);
            this.textBoxSampleSize.TabIndex = 116;
            // 
            // label25
            // 
            this.label25.ForeColor = System.Drawing.Color.Blue;
            this.label25.Location = new System.Drawing.Point(280, 16);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(112, 16);
            this.label25.TabIndex = 115;
            this.label25.Text = "Sample Size";
            // 
            // textBoxDefaultOffset
            // 
            this.textBoxDefaultOffset.Location = new System.Drawing.Point(16, 176);
            this.textBoxDefaultOffset.Name = "textBoxDefaultOffset";
            this.textBoxDefaultOffset.ReadOnly = true;
            this.textBoxDefaultOffset.Size = new System.Drawing.Size(120, 20);
            this.textBoxDefaultOffset.TabIndex = 114;
            this.textBoxDefaultOffset.TextChanged += new System.EventHandler(this.textBoxDefaultOffset_TextChanged);
            // 
            // textBoxDefaultGain
            // 
            this.textBoxDefaultGain.Location = new System.Drawing.Point(148, 176);
            this.textBoxDefaultGain.Name = "textBoxDefaultGain";
            this.textBoxDefaultGain.ReadOnly = true;
            this.textBoxDefaultGain.Size = new System.Drawing.Size(120, 20);
            this.textBoxDefaultGain.TabIndex = 112;
            // 
            // label23
            // 
            this.label23.ForeColor = System.Drawing.Color.Blue;
            this.label23.Location = new System.Drawing.Point(16, 160);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(112, 16);
            this.label23.TabIndex = 113;
            this.label23.Text = "Default Offset";
            this.label23.Click += new System.EventHandler(this.label23_Click);
            // 
            // label24
            // 
            this.label24.ForeColor = System.Drawing.Color.Blue;
            this.label24.Location = new System.Drawing.Point(148, 160);
            this.label24.Name = "label24";
            this.label24.Size = new System.Drawing.Size(112, 16);
            this.label24.TabIndex = 111;
            this.label24.Text = "Default Gain";
            // 
            // textBoxPeriodAverage
            // 
            this.textBoxPeriodAverage.Location = new System.Drawing.Point(148, 80);
            this.textBoxPeriodAverage.Name = "textBoxPeriodAverage";
            this.textBoxPeriodAverage.ReadOnly = true;
            this.textBoxPeriodAverage.Size = new System.Drawing.Size(120, 20);
            this.textBoxPeriodAverage.TabIndex = 110;
            // 
            // textBoxPeriodMaximum
            // 
            this.textBoxPeriodMaximum.Location = new System.Drawing.Point(280, 80);
            this.textBoxPeriodMaximum.Name = "textBoxPeriodMaximum";
            this.textBoxPeriodMaximum.ReadOnly = true;
            this.textBoxPeriodMaximum.Size = new System.Drawing.Size(120, 20);
            this.textBoxPeriodMaximum.TabIndex = 108;
            // 
            // textBoxPeriodMinimum
            // 
            this.textBoxPeriodMinimum.Location = new System.Drawing.Point(16, 80);
            this.textBoxPeriodMinimum.Name = "textBoxPeriodMinimum";
            this.textBoxPeriodMinimum.ReadOnly = true;
            this.textBoxPeriodMinimum.Size = new System.Drawing.Size(120, 20);
            this.textBoxPeriodMinimum.TabIndex = 106;
            this.textBoxPeriodMinimum.TextChanged += new System.EventHandler(this.textBoxPeriodMinimum_TextChanged);
            // 
            // label19
            // 
            this.label19.ForeColor = System.Drawing.Color.Blue;
            this.label19.Location = new System.Drawing.Point(148, 64);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(112, 16);
            this.label19.TabIndex = 109;
            this.label19.Text = "Period Average";
            // 
            // label20
            // 
            this.label20.ForeColor = System.Drawing.Color.Blue;
            this.label20.Location = new System.Drawing.Point(280, 64);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(112, 16);
            this.label20.TabIndex = 107;
            this.label20.Text = "Period Maximum";
            // 
            // label21
            // 
            this.label21.ForeColor = System.Drawing.Color.Blue;
            this.label21.Location = new System.Drawing.Point(16, 64);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(112, 16);
            this.label21.TabIndex = 105;
            this.label21.Text = "Period Minimum";
            this.label21.Click += new System.EventHandler(this.label21_Click);
            // 
            // textBoxInputCardID
            // 
            this.textBoxInputCardID.Location = new System.Drawing.Point(148, 128);
            this.textBoxInputCardID.Name = "textBoxInputCardID";
            this.textBoxInputCardID.ReadOnly = true;
            this.textBoxInputCardID.Size = new System.Drawing.Size(120, 20);
            this.textBoxInputCardID.TabIndex = 104;
            // 
            // textBoxCurrentState
            // 
            this.textBoxCurrentState.Location = new System.Drawing.Point(148, 32);
            this.textBoxCurrentState.Name = "textBoxCurrentState";
            this.textBoxCurrentState.ReadOnly = true;
            this.textBoxCurrentState.Size = new System.Drawing.Size(120, 20);
            this.textBoxCurrentState.TabIndex = 102;
            // 
            // textBoxInputCardType
            // 
            this.textBoxInputCardType.Location = new System.Drawing.Point(16, 128);
            this.textBoxInputCardType.Name = "textBoxInputCardType";
            this.textBoxInputCardType.ReadOnly = true;
            this.textBoxInputCardType.Size = new System.Drawing.Size(120, 20);
            this.textBoxInputCardType.TabIndex = 100;
            this.textBoxInputCardType.TextChanged += new System.EventHandler(this.textBoxInputCardType_TextChanged);
            // 
            // label16
            // 
            this.label16.ForeColor = System.Drawing.Color.Blue;
            this.label16.Location = new System.Drawing.Point(148, 112);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(112, 16);
            this.label16.TabIndex = 103;
            this.label16.Text = "Input Card ID";
            // 
            // label17
            // 
            this.label17.ForeColor = System.Drawing.Color.Blue;
            this.label17.Location = new System.Drawing.Point(148, 16);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(112, 16);
            this.label17.TabIndex = 101;
            this.label17.Text = "Current State";
            // 
            // label18
            // 
            this.label18.ForeColor = System.Drawing.Color.Blue;
            this.label18.Location = new System.Drawing.Point(16, 112);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(112, 16);
            this.label18.TabIndex = 99;
            this.label18.Text = "Input Card Type";
            this.label18.Click += new System.EventHandler(this.label18_Click);
            // 
            // textBoxGeneralCurrentValue
            // 
            this.textBoxGeneralCurrentValue.Location = new System.Drawing.Point(16, 32);
            this.textBoxGeneralCurrentValue.MaxLength = 19;
            this.textBoxGeneralCurrentValue.Name = "textBoxGeneralCurrentValue";
            this.textBoxGeneralCurrentValue.ReadOnly = true;
            this.textBoxGeneralCurrentValue.Size = new System.Drawing.Size(120, 20);
            this.textBoxGeneralCurrentValue.TabIndex = 98;
            this.textBoxGeneralCurrentValue.TextChanged += new System.EventHandler(this.textBoxGeneralCurrentValue_TextChanged);
            // 
            // label9
            // 
            this.label9.ForeColor = System.Drawing.Color.Blue;
            this.label9.Location = new System.Drawing.Point(16, 16);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(96, 16);
            this.label9.TabIndex = 97;
            this.label9.Text = "Current Value";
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
            this.btnLogPeriodHelper.Location = new System.Drawing.Point(112, 317);
            this.btnLogPeriodHelper.Name = "btnLogPeriodHelper";
            this.btnLogPeriodHelper.Size = new System.Drawing.Size(130, 23);
            this.btnLogPeriodHelper.TabIndex = 101;
            this.btnLogPeriodHelper.Text = "Calculate Log Period...";
            this.btnLogPeriodHelper.UseVisualStyleBackColor = true;
            this.btnLogPeriodHelper.Click += new System.EventHandler(this.btnLogPeriodHelper_Click);
            // 
            // SensorPropertiesDialog
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(434, 456);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.tabControlProperties);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SensorPropertiesDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Sensor Properties";
            this.Load += new System.EventHandler(this.SensorPropertiesDialog_Load);
            this.tabPageGeneral.ResumeLayout(false);
            this.tabPageGeneral.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownOffset)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownGain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownLogPeriod)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownResolution)).EndInit();
            this.tabPageAlarms.ResumeLayout(false);
            this.tabPageAlarms.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownAlarmDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatus)).EndInit();
            this.tabControlProperties.ResumeLayout(false);
            this.tabPageCompensation.ResumeLayout(false);
            this.groupBoxCompensationThermal.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownCompensationCompensationMultiplier)).EndInit();
            this.groupBoxCompensationManualEntry.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownCompensationManualEntryValue)).EndInit();
            this.groupBoxCompensationRateToVolume.ResumeLayout(false);
            this.groupBoxCompensationCorrosionRate.ResumeLayout(false);
            this.groupBoxCompensationCorrosionRate.PerformLayout();
            this.tabPageCalibrate.ResumeLayout(false);
            this.groupBoxCalibrate.ResumeLayout(false);
            this.groupBoxCalibrate.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).EndInit();
            this.tabPageDiagnostic.ResumeLayout(false);
            this.tabPageDiagnostic.PerformLayout();
            this.ResumeLayout(false);

		}
		#endregion

		private void tabControlProperties_SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Runs once when the form is first shown, so the sensor and Inputs must already be set by
		/// then.
		/// </summary>
		private void SensorPropertiesDialog_Load(object sender, System.EventArgs e)
		{
			// The window title shows the sensor's own ToString text in place of the fixed "Sensor
			// Properties".
			this.Text = sensor.ToString();
			InitializeDialog();
		}

		/// <summary>
		/// Turns currentCompensation into group-box state: all four boxes are disabled first, then
		/// at most one is enabled again. None, CalculatedValue and Inventory match no case, so all
		/// four stay disabled for them.
		/// </summary>
		private void initializeCompensationGroupBoxes()
		{
			groupBoxCompensationCorrosionRate.Enabled = false;
			groupBoxCompensationManualEntry.Enabled = false;
			groupBoxCompensationRateToVolume.Enabled = false;
			groupBoxCompensationThermal.Enabled = false;

			switch (currentCompensation)
			{
				case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal:
					groupBoxCompensationThermal.Enabled = true;
					break;
				case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume:
					groupBoxCompensationRateToVolume.Enabled = true;
					break;
				case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.ManualEntry:
					groupBoxCompensationManualEntry.Enabled = true;
					break;
				case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate:
					groupBoxCompensationCorrosionRate.Enabled = true;
					break;
			}
		}

		#region InitializeDialog
		/// <summary>
		/// Copies the sensor into the controls in a fixed order. Several assignments raise the
		/// controls' change handlers, and the selections on the type combo go through
		/// comboBoxCompensationCompensationType_SelectedIndexChanged. For that reason the flag is
		/// reset only at the very end.
		/// </summary>
		private void InitializeDialog()
		{
            // Runs before any sensor property is read, so every value shown below comes after this
            // refresh.
            controller.DownloadAndProcessIDCommand(sensor); //This needs to be here to get the current value

			// Builds a standard "N" numeric format from the resolution. For example, resolution 2
			// gives "N2", which shows 1234.567 as 1,234.57 with the culture's separators.
			int res = sensor.Resolution;
			string resPad = "N" + res.ToString();

			textBoxName.Text = sensor.Name;
			textBoxCurrentState.Text = sensor.CurrentState;
			textBoxLocation.Text = sensor.Location.ToString();
			// The unit is appended after a space, so a value of 7.1 with unit "pH" at resolution 1
			// shows as "7.1 pH".
			textBoxGeneralCurrentValue.Text = sensor.DisplayedValue.ToString(resPad) + " " + sensor.UnitsOfMeasure;
			textBoxUnitsOfMeasure.Text = sensor.UnitsOfMeasure;
			textBoxInputCardType.Text = sensor.InputCardTypeString;
            textBoxInputCardID.Text = sensor.InputCardID.ToString();
			// The resolution control accepts 0 to 4; assigning a stored value outside that range
			// throws from NumericUpDown.
			numericUpDownResolution.Value = sensor.Resolution;
			// The log period control accepts whole minutes from 5 to 1440, so the stored TimeSpan
			// must fall in that range or the assignment throws.
			numericUpDownLogPeriod.Value = Convert.ToDecimal(sensor.LogPeriod.TotalMinutes);
            textBoxSampleSize.Text = sensor.SampleSize.ToString();
            textBoxDefaultOffset.Text = sensor.DefaultOffset.ToString();
            // Offset and gain controls accept -99999 to 99999 with four decimal places; the float
            // is converted to decimal for them.
            numericUpDownOffset.Value = Convert.ToDecimal(sensor.OffsetAdjust);
            numericUpDownGain.Value = Convert.ToDecimal(sensor.Gain);
            textBoxDefaultGain.Text = sensor.DefaultGain.ToString();
			textBoxPeriodMinimum.Text = sensor.PeriodMinimum.ToString();
			textBoxPeriodAverage.Text = sensor.PeriodAverage.ToString();
			textBoxPeriodMaximum.Text = sensor.PeriodMaximum.ToString();
			textBoxLowAlarmValue.Text = sensor.LowAlarmValue.ToString();
			textBoxHighAlarmValue.Text = sensor.HighAlarmValue.ToString();
			// The alarm delay control keeps the NumericUpDown default range of 0 to 100 minutes.
			numericUpDownAlarmDelay.Value = Convert.ToDecimal(sensor.AlarmDelay.TotalMinutes);
			// The tab control takes its icons from the small list: image 0 marks the Alarms tab as
			// normal, image 1 as alarmed.
			tabControlProperties.ImageList = imageListSensorProperties;
			if (!sensor.Alarmed)
			{
				tabPageAlarms.ImageIndex = 0;
			}
			else
			{
				tabPageAlarms.ImageIndex = 1;
			}
			checkBoxAlarmRelay.Checked = sensor.SetAlarmRelay;
			checkBoxDialOutOnAlarm.Checked = sensor.DialOutOnAlarm;
			// The large status picture, the message and the Clear Alarm button all follow the same
			// Alarmed flag, and clearing is only possible while it is set.
			if (sensor.Alarmed)
			{
				pictureBoxStatus.Image = imageList32x32.Images[1];
				textBoxAlarmStatus.Text = "This sensor is in alarm state.";
				buttonClearAlarm.Enabled = true;
			}
			else
			{
				pictureBoxStatus.Image = imageList32x32.Images[0];
				textBoxAlarmStatus.Text = "This sensor is not in alarm state.";
				buttonClearAlarm.Enabled = false;
			}
			textBoxAlarmsCurrentValue.Text = sensor.DisplayedValue.ToString(resPad) + " " + sensor.UnitsOfMeasure;

			// Seeds the compensation kind from the sensor so the group boxes match before the
			// combo is filled. The selections made further down then set it again through the type
			// combo's handler.
			currentCompensation = sensor.CompensationType;
			initializeCompensationGroupBoxes();

			// Each sensor type gets its own list of compensation names. The position of a name in
			// the list is what comboBoxCompensationCompensationType_SelectedIndexChanged maps back
			// to an enum value, so both switches must list the same types in the same order.
			switch (sensor.SensorType)
			{
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.BoilerConductivity:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.pHSensor:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.ORPSensor:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Conductivity:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Temperature:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CondensateCond:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd1000Ohm:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd100Ohm:
					comboBoxCompensationCompensationType.Items.Add("None");
					comboBoxCompensationCompensationType.Items.Add("Thermal");
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Unused:
					comboBoxCompensationCompensationType.Items.Add("None");
					comboBoxCompensationCompensationType.Items.Add("Thermal");
					comboBoxCompensationCompensationType.Items.Add("ManualEntry");
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CorrosionRate:
					comboBoxCompensationCompensationType.Items.Add("None");
					comboBoxCompensationCompensationType.Items.Add("Corrosion Rate");
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CalculatedValue:
					comboBoxCompensationCompensationType.Items.Add("Calculated Value");
					comboBoxCompensationCompensationType.Items.Add("Inventory");
					// Calculated-value sensors can show their kind here but cannot switch it in
					// this dialog.
					comboBoxCompensationCompensationType.Enabled = false;
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Input420mA:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.RateToStroke:
					comboBoxCompensationCompensationType.Items.Add("None");
					comboBoxCompensationCompensationType.Items.Add("Thermal");
					comboBoxCompensationCompensationType.Items.Add("Rate-to-Volume");
					break;
			}
			// Moving from no selection to index 0 raises the type combo's handler, which sets
			// currentCompensation from index 0. For example, it becomes None for a pH sensor and
			// CalculatedValue for a calculated-value sensor.
			comboBoxCompensationCompensationType.SelectedIndex = 0;

			//
			// ThermalCompensationType.
			//
			MultiflexThermalCompensation mfThermalCompensation = new MultiflexThermalCompensation();
			// "None" sits at index 0, so Apply treats any index above 0 as a real thermal sensor.
			comboBoxCompensationThermalSensor.Items.Add("None");
			comboBoxCompensationThermalSensor.SelectedIndex = 0;
			// Temperature, 4-20 mA and both RTD inputs can serve as the thermal source; the sensor
			// itself is left out.
			foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
			{
				if (input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Temperature ||
					input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Input420mA ||
                    input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd1000Ohm ||
                    input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd100Ohm)
				{
					if (input != sensor)
						comboBoxCompensationThermalSensor.Items.Add(input);
				}
			}
			
			// For a stored thermal compensation, index 1 ("Thermal" in every list that offers it)
			// is selected, and the stored source sensor and multiplier are shown.
			if (sensor.CompensationType == Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal)
			{
				comboBoxCompensationCompensationType.SelectedIndex = 1;
				mfThermalCompensation = (MultiflexThermalCompensation)sensor.Compensation;
				foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
				{
					// Inputs are matched by reference, so only the very object held by the
					// compensation is selected.
					if (input == mfThermalCompensation.ThermalSensor)
						comboBoxCompensationThermalSensor.SelectedItem = input;
				}
				// The multiplier control runs from -10 to 0 in steps of 0.01, so a stored
				// multiplier outside that range throws on assignment.
				numericUpDownCompensationCompensationMultiplier.Value = Convert.ToDecimal(mfThermalCompensation.CompensationMultiplier);
			}

			//
			//RateToVolumeType
			//
			comboBoxCompensationTargetMeter.Items.Add("None");
			// Only inputs of the meter type are offered as targets, after the "None" entry.
			foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
			{
				if (input.Type == Torlelio.Seldatix.Controller.Input.InputType.Meter)
					comboBoxCompensationTargetMeter.Items.Add(input);
			}
			// The list holds at least the "None" entry at this point, so index 0 is selected here.
			if (comboBoxCompensationTargetMeter.Items.Count > 0)
			{
				comboBoxCompensationTargetMeter.SelectedIndex = 0;
			}
			comboBoxCompensationRateMeasuredIn.Items.Add("Minutes");
			comboBoxCompensationRateMeasuredIn.Items.Add("Hours");
			comboBoxCompensationRateMeasuredIn.SelectedIndex = 0;

			// Index 2 is "Rate-to-Volume" in the list built for 4-20 mA and rate-to-stroke
			// sensors.
			if (sensor.CompensationType == Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume)
			{
				comboBoxCompensationCompensationType.SelectedIndex = 2;
				MultiflexRateToVolumeCompensation mfRTVCompensation = (MultiflexRateToVolumeCompensation)sensor.Compensation;
				foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
				{
					// The target meter is stored as the first character of its location text. Each
					// input whose location starts with that character is selected in turn, so the
					// last match in Inputs wins.
					if (input.Location.ToString()[0] == mfRTVCompensation.TargetWaterMeterLocation)
						comboBoxCompensationTargetMeter.SelectedItem = input;
				}
				// Minutes and Hours map to combo positions 0 and 1; any other unit leaves the
				// Minutes default from above.
				switch (mfRTVCompensation.RateMeasureInUnits)
				{
					case Torlelio.Seldatix.Controller.TimeUnit.Minutes:
						comboBoxCompensationRateMeasuredIn.SelectedIndex = 0;
						break;
					case Torlelio.Seldatix.Controller.TimeUnit.Hours:
						comboBoxCompensationRateMeasuredIn.SelectedIndex = 1;
						break;
				}
			}
			
			// Index 2 is "ManualEntry" in the list built for unused inputs.
			if (sensor.CompensationType == Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.ManualEntry)
			{
				comboBoxCompensationCompensationType.SelectedIndex = 2;
				// The stored value is shown, so that Apply sends it back unless the user edits it.
				MultiflexManualEntryCompensation mfManualEntryCompensation = sensor.Compensation as MultiflexManualEntryCompensation;
				if (mfManualEntryCompensation != null)
					numericUpDownCompensationManualEntryValue.Value = Convert.ToDecimal(mfManualEntryCompensation.ManualEntryValue);
			}

			//
			// CorrosionRateCompensation.
			//
			comboBoxCompensationConductivitySensor.Items.Add("None");
			comboBoxCompensationConductivitySensor.SelectedIndex = 0;
			// Conductivity and 4-20 mA inputs, other than this sensor, can be chosen as the
			// conductivity source.
			foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
			{
				if (input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Conductivity ||
					input.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Input420mA)
					if (input != sensor)
						comboBoxCompensationConductivitySensor.Items.Add(input);
			}
			// Index 1 is "Corrosion Rate" in the corrosion-rate list. The anodic, cathodic and
			// pitting levels are shown read-only, and Apply does not write them back.
			if (sensor.CompensationType == Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate)
			{
				comboBoxCompensationCompensationType.SelectedIndex = 1;

				MultiflexCorrosionRateCompensation mfCorrosionRateCompensation = (MultiflexCorrosionRateCompensation)sensor.Compensation;
				textBoxCompensationAlloyNumber.Text = mfCorrosionRateCompensation.AlloyNumber.ToString();
				foreach (Torlelio.Seldatix.Controller.MultiflexInput input in inputs)
				{
					if (input == mfCorrosionRateCompensation.ConductivitySensor)
						comboBoxCompensationConductivitySensor.SelectedItem = input;
				}
				textBoxCompensationAnodicLevel.Text = mfCorrosionRateCompensation.AnodicLevel.ToString();
				textBoxCompensationCathodicLevel.Text = mfCorrosionRateCompensation.CathodicLevel.ToString();
				textBoxCompensationPittingLevel.Text = mfCorrosionRateCompensation.PittingLevel.ToString();
			}

			//
			//Initialize Inventory
			//
			if (sensor.CompensationType == Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Inventory)
			{
				// Index 1 is "Inventory" in the calculated-value list, and the handler maps it
				// back to Inventory.
				comboBoxCompensationCompensationType.SelectedIndex = 1;
			}
			
			// The dialog opens on the General tab whatever tab was shown last.
			tabControlProperties.SelectedTab = tabPageGeneral;

			//
			//Labels to accomodate sensortype
			//
			if (sensor.SensorType == Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.RateToStroke)
			{
				// For rate-to-stroke sensors the gain and offset fields are relabelled, but Apply
				// still writes them to Gain and OffsetAdjust.
				labelGainKFactor.Text = "'K' Factor";
				labelOffsetMaxRate.Text = "Max Rate";
			}

			// Filling the controls above raised many change handlers; clearing here makes the form
			// open with nothing pending.
			buttonApply.Enabled = false;
			changed = false;
		}
		#endregion

		/// <summary>
		/// With no pending change, the form closes without setting DialogResult. ShowDialog then
		/// returns Cancel even if Apply already wrote changes. The form stays open when Apply
		/// refused the alarm values.
		/// </summary>
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// buttonApply_Click clears changed only when it has written everything, so a second
			// check of the flag tells whether the write happened.
			if (changed)
			{
				buttonApply_Click(sender, e);
				if (changed)
					return;
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
			else
				this.Close();
		}

		/// <summary>
		/// buttonCancel has DialogResult.Cancel. Anything already written by Apply stays in the
		/// sensor, and OnChanged has already been raised for it.
		/// </summary>
		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		#region buttonApply_Click
		/// <summary>
		/// Does nothing when no edit is pending. Otherwise it writes every field, not just the
		/// edited ones, so the sensor ends up matching the whole form.
		/// </summary>
		private void buttonApply_Click(object sender, System.EventArgs e)
		{
			if (changed)
			{
				// Both alarm values are parsed with float.TryParse using the current culture. If
				// either fails, nothing is written and changed stays true.
				float lowAlarm, highAlarm;
				if (!float.TryParse(textBoxLowAlarmValue.Text, out lowAlarm) || !float.TryParse(textBoxHighAlarmValue.Text, out highAlarm))
				{
					MessageBox.Show("Please enter numeric low and high alarm values.", "Sensor Properties",
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				sensor.Name = textBoxName.Text;
                sensor.Gain = Convert.ToSingle(numericUpDownGain.Value);
                sensor.OffsetAdjust = Convert.ToSingle(numericUpDownOffset.Value);
				sensor.UnitsOfMeasure = textBoxUnitsOfMeasure.Text;
				// Resolution and log period are whole numbers here; the log period becomes a
				// TimeSpan of that many minutes, for example 15 becomes 00:15:00.
				sensor.Resolution = Convert.ToInt32(numericUpDownResolution.Value);
				sensor.LogPeriod = TimeSpan.FromMinutes(Convert.ToInt32(numericUpDownLogPeriod.Value));
				// The alarm values were parsed before anything was written to the sensor.
				sensor.LowAlarmValue = lowAlarm;
				sensor.HighAlarmValue = highAlarm;
				sensor.AlarmDelay = TimeSpan.FromMinutes(Convert.ToDouble(numericUpDownAlarmDelay.Value));
				sensor.SetAlarmRelay = checkBoxAlarmRelay.Checked;
				sensor.DialOutOnAlarm = checkBoxDialOutOnAlarm.Checked;

				// A fresh compensation object is built and assigned for the chosen kind, replacing
				// whatever the sensor held. CalculatedValue and Inventory have no case here, so
				// the sensor's compensation type and object are left as they were.
				switch (currentCompensation)
				{
					case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None:
						sensor.CompensationType = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
						sensor.Compensation = null;
						break;
					case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal:
						sensor.CompensationType = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal;
						MultiflexThermalCompensation MFThermalCompensation = new MultiflexThermalCompensation();
						sensor.Compensation = MFThermalCompensation;
						// Index 0 is the "None" entry, which stores no thermal sensor; any other
						// entry is the input object itself.
						if (comboBoxCompensationThermalSensor.SelectedIndex > 0)
							MFThermalCompensation.ThermalSensor = (Torlelio.Seldatix.Controller.MultiflexSensorInput)comboBoxCompensationThermalSensor.SelectedItem;
						else
							MFThermalCompensation.ThermalSensor = null;
						MFThermalCompensation.CompensationMultiplier = Convert.ToSingle(numericUpDownCompensationCompensationMultiplier.Value);
						break;
					case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate:
						sensor.CompensationType = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate;
						MultiflexCorrosionRateCompensation MFCorrosionRateCompensation = new MultiflexCorrosionRateCompensation();
						sensor.Compensation = MFCorrosionRateCompensation;
						// The alloy number is converted from the free text box with
						// Convert.ToSingle, using the current culture.
						MFCorrosionRateCompensation.AlloyNumber = Convert.ToSingle(textBoxCompensationAlloyNumber.Text);
						if (comboBoxCompensationConductivitySensor.SelectedIndex > 0)
							MFCorrosionRateCompensation.ConductivitySensor = (Torlelio.Seldatix.Controller.MultiflexSensorInput)comboBoxCompensationConductivitySensor.SelectedItem;
						else
							MFCorrosionRateCompensation.ConductivitySensor = null;
						break;
					case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.ManualEntry:
						sensor.CompensationType = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.ManualEntry;
						MultiflexManualEntryCompensation MFManualEntryCompensation = new MultiflexManualEntryCompensation();
						sensor.Compensation = MFManualEntryCompensation;
						MFManualEntryCompensation.ManualEntryValue = Convert.ToSingle(numericUpDownCompensationManualEntryValue.Value);
						break;
					case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume:
						sensor.CompensationType = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume;
						MultiflexRateToVolumeCompensation MFRateToVolumeCompensation = new MultiflexRateToVolumeCompensation();
						sensor.Compensation = MFRateToVolumeCompensation;
						// Position 0 is Minutes and 1 is Hours, the order in which
						// InitializeDialog added them.
						switch (comboBoxCompensationRateMeasuredIn.SelectedIndex)
						{
							case 0:
								MFRateToVolumeCompensation.RateMeasureInUnits = Torlelio.Seldatix.Controller.TimeUnit.Minutes;
								break;
							case 1:
								MFRateToVolumeCompensation.RateMeasureInUnits = Torlelio.Seldatix.Controller.TimeUnit.Hours;
								break;
						}

						// Only the first character of the meter's location text is kept; with
						// "None" selected the character '!' is stored instead.
						if (comboBoxCompensationTargetMeter.SelectedIndex > 0)
							MFRateToVolumeCompensation.TargetWaterMeterLocation = ((Torlelio.Seldatix.Controller.MultiflexMeterInput)comboBoxCompensationTargetMeter.SelectedItem).Location.ToString()[0];
						else
							MFRateToVolumeCompensation.TargetWaterMeterLocation = '!';
						break;
				}
				// The event fires after every write above, so listeners see the new values.
				if (OnChanged != null)
					OnChanged(this, EventArgs.Empty);
				// Clearing the flag and disabling Apply is the success signal that buttonOK_Click
				// checks.
				changed = false;
				buttonApply.Enabled = false;
			}
		}
		#endregion

		/// <summary>
		/// Each edit handler below does the same two things: it marks the form dirty and enables
		/// Apply.
		/// </summary>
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

		/// <summary>
		/// Re-formats the current value on both tabs with the new number of decimals as a preview;
		/// the sensor's Resolution changes only on Apply. For example, moving from 1 to 3 turns
		/// "7.1 pH" into "7.100 pH".
		/// </summary>
		private void numericUpDownResolution_ValueChanged(object sender, System.EventArgs e)
		{
			int res = Convert.ToInt32(numericUpDownResolution.Value);
			string resPad = "N" + res.ToString();
			textBoxGeneralCurrentValue.Text = sensor.DisplayedValue.ToString(resPad) + " " + sensor.UnitsOfMeasure;
			textBoxAlarmsCurrentValue.Text = sensor.DisplayedValue.ToString(resPad) + " " + sensor.UnitsOfMeasure;
			changed = true;
			buttonApply.Enabled = true;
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

		private void comboBoxCompensationTypepHSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxThermalSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationUnusedCompensationType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxAlloyNumber_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxConductivitySensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxTargetMeter_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxRateMeasuredIn_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensation420mACompensationType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}

		private void comboBoxCompensationUnusedThermalSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxManualEntryValue_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void tabPageCompensationUnused_Click(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownCompensationUnusedCompensationMultiplier_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void tabPageCompensationRateToVolume_Click(object sender, System.EventArgs e)
		{
		
		}

		private void comboBoxCompensationThermalCompensationType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationThermalThermalSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownCompensationThermalCompensationMultiplier_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxPittingLevel_TextChanged(object sender, System.EventArgs e)
		{
		}

		private void tabPageCompensationCalculatedValue_Click(object sender, System.EventArgs e)
		{
		}

		private void comboBoxCompensationpHSensorThermalSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownCompensationpHSensorCompensationMultiplier_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationThermalSensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Translates the combo position back into a compensation kind, using the same per-type
		/// lists InitializeDialog built. For example, a 4-20 mA sensor at index 2 gives
		/// RateToVolume, and a calculated-value sensor at index 1 gives Inventory. Sensor types not
		/// listed leave currentCompensation unchanged.
		/// </summary>
		private void comboBoxCompensationCompensationType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			switch (sensor.SensorType)
			{
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.BoilerConductivity:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.pHSensor:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.ORPSensor:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Conductivity:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Temperature:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CondensateCond:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd1000Ohm:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Rtd100Ohm:
					switch (comboBoxCompensationCompensationType.SelectedIndex)
					{
						case 0:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
							break;
						case 1:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal;
							break;
					}
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Unused:
					switch (comboBoxCompensationCompensationType.SelectedIndex)
					{
						case 0:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
							break;
						case 1:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal;
							break;
						case 2:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.ManualEntry;
							break;
					}
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CorrosionRate:
					switch (comboBoxCompensationCompensationType.SelectedIndex)
					{
						case 0:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
							break;
						case 1:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate;
							break;
					}
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.CalculatedValue:
					switch (comboBoxCompensationCompensationType.SelectedIndex)
					{
						case 0:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CalculatedValue;
							break;
						case 1:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Inventory;
							break;
					}
					break;
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.Input420mA:
				case Torlelio.Seldatix.Controller.MultiflexSeriesController.SensorType.RateToStroke:
					switch (comboBoxCompensationCompensationType.SelectedIndex)
					{
						case 0:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.None;
							break;
						case 1:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal;
							break;
						case 2:
							currentCompensation = Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume;
							break;
					}
					break;
			}
			// The group boxes follow the new kind at once, so only the matching settings can be
			// edited.
			initializeCompensationGroupBoxes();
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownCompensationCompensationMultiplier_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownCompensationManualEntryValue_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationTargetMeter_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationRateMeasuredIn_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void textBoxCompensationAlloyNumber_TextChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void comboBoxCompensationConductivitySensor_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Key presses count as an edit at once, since typed digits reach Value only when the text
		/// is committed.
		/// </summary>
		private void numericUpDownCompensationManualEntryValue_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Replacing the sensor after Load does not refresh the controls; they still show the
		/// sensor read in InitializeDialog.
		/// </summary>
		public Torlelio.Seldatix.Controller.MultiflexSensorInput Sensor
		{
			get { return sensor; }
			set { sensor = value; }
		}

		/// <summary>
		/// Shared by the resolution, log period, alarm delay and compensation spinners: typing in a
		/// NumericUpDown does not raise ValueChanged until the text is committed, so a key release
		/// marks the form dirty right away.
		/// </summary>
		private void numericUpDownKeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Opens the calibration dialog modally for the same sensor and controller. This form's
		/// fields and changed flag are not touched by it.
		/// </summary>
		private void buttonSubmitRealValue_Click(object sender, System.EventArgs e)
		{
			CalibrateAnalogSensor cid = new CalibrateAnalogSensor(sensor,controller);
			cid.ShowDialog();
		}

		/// <summary>
		/// Asks the controller to clear the alarm. The local display and the sensor's Alarmed flag
		/// are updated only when that call reports success. This is separate from Apply and does
		/// not mark the form changed.
		/// </summary>
		private void buttonClearAlarm_Click(object sender, System.EventArgs e)
		{
			bool success = false;
            success = controller.ClearIOAlarm((Torlelio.Seldatix.Controller.MultiflexInput)sensor);
			if (success)
			{
				MessageBox.Show("Alarm cleared successfully", "Clear Alarm",
					MessageBoxButtons.OK, MessageBoxIcon.Information);
				pictureBoxStatus.Image = imageList32x32.Images[0];
				textBoxAlarmStatus.Text = "This sensor is not in alarm state.";
				buttonClearAlarm.Enabled = false;
				sensor.Alarmed = false;
			}
			else
			{
				MessageBox.Show("Clearing of alarm has failed.", "Clear Alarm",
					MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}

		}

		private void label18_Click(object sender, System.EventArgs e)
		{
		}

		private void textBoxGeneralCurrentValue_TextChanged(object sender, System.EventArgs e)
		{
		}

		private void textBoxDefaultOffset_TextChanged(object sender, System.EventArgs e)
		{	
		}

		private void label23_Click(object sender, System.EventArgs e)
		{
		}

		private void textBoxPeriodMinimum_TextChanged(object sender, System.EventArgs e)
		{
		}

		private void label21_Click(object sender, System.EventArgs e)
		{
		}

		private void textBoxInputCardType_TextChanged(object sender, System.EventArgs e)
		{
		}		
		
		/// <summary>
		/// Typed offset text enables Apply before the value is committed.
		/// </summary>
		private void numericUpDownOffset_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Typed gain text enables Apply before the value is committed.
		/// </summary>
		private void numericUpDownGain_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Reading Value makes a NumericUpDown parse any text typed by the user. Writing it back
		/// commits that value, which raises ValueChanged before focus leaves.
		/// </summary>
		private void numericUpDownGain_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			NumericUpDown n = sender as NumericUpDown;
			n.Value = n.Value;
		}

		/// <summary>
		/// Same commit-on-leave step as for gain, applied to the offset spinner.
		/// </summary>
		private void numericUpDownOffset_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			NumericUpDown n = sender as NumericUpDown;
			n.Value = n.Value;
		}

		private void numericUpDownOffset_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		private void numericUpDownGain_ValueChanged(object sender, System.EventArgs e)
		{
			changed = true;
			buttonApply.Enabled = true;
		}

		/// <summary>
		/// Commits typed multiplier text when focus leaves, clamped to the control's -10 to 0
		/// range.
		/// </summary>
		private void numericUpDownCompensationCompensationMultiplier_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			NumericUpDown n = sender as NumericUpDown;
			n.Value = n.Value;
		}

		/// <summary>
		/// Commits typed manual-entry text when focus leaves, within the control's ±100000 range.
		/// </summary>
		private void numericUpDownCompensationManualEntryValue_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			NumericUpDown n = sender as NumericUpDown;
			n.Value = n.Value;
		}

		/// <summary>
		/// The helper starts from the current log period, which fits in a short because the control
		/// stops at 1440. An accepted value comes back through lph_OnAccept.
		/// </summary>
		private void btnLogPeriodHelper_Click(object sender, EventArgs e)
		{
			Forms.LogPeriodHelper LPH = new LogPeriodHelper(Convert.ToInt16(numericUpDownLogPeriod.Value));
			LPH.OnAccept += new Torlelio.Seldatix.Forms.LogPeriodHelper.OnAcceptHandler(lph_OnAccept);
			LPH.ShowDialog();
		}
		/// <summary>
		/// Writing the control raises its ValueChanged handler, which marks the form dirty. The
		/// accepted period must lie between 5 and 1440 minutes or the assignment throws.
		/// </summary>
		void lph_OnAccept(decimal logPeriod, EventArgs e)
		{
			numericUpDownLogPeriod.Value = logPeriod;
		}

	}
}
