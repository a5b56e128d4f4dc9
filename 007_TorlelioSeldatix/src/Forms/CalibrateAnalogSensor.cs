/*
 * Dialog for calibrating one analog sensor input on the controller. The user either enters the
 * real measured value (for RateToStroke sensors, the real 'K' factor) or asks for a
 * factory-default reset. The constructor subscribes to the sensor's value-change event so the live
 * reading is refreshed on the UI thread through Invoke, and it fills the default and original
 * gain/offset boxes. Editing the numeric field or either check box marks the form dirty and
 * enables Apply. OK and Apply both go through ExecuteCalibration, and closing the form
 * unsubscribes from the sensor.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Forms
{
	public class CalibrateAnalogSensor : System.Windows.Forms.Form
	{
		private System.Windows.Forms.GroupBox groupBoxCalibrate;
		private System.Windows.Forms.Label labelUnitsOfMeasure;
        private System.Windows.Forms.PictureBox pictureBoxCalibrate;
        private System.Windows.Forms.Label labelRealValue;
		private System.ComponentModel.Container components = null;
        private MultiflexSensorInput sensor;
        private System.Windows.Forms.NumericUpDown numericUpDownRealValue;
        private System.Windows.Forms.Label labelLiveUom;
        private System.Windows.Forms.Label labelLiveValue;
        private System.Windows.Forms.Label labelLiveValueTitle;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.CheckBox checkBoxFactoryDefault;
        private System.Windows.Forms.Button buttonApply;
        private System.Windows.Forms.Button buttonOk;
        private System.Windows.Forms.GroupBox groupBoxGainOffset;
        private System.Windows.Forms.Label labelVR;
        private MultiflexSeriesController controller;
        private Label labelDefaultOffset;
        private Label labelDefaultGain;
        private TextBox textBoxDefaultOffset;
        private TextBox textBoxDefaultGain;
        private Label labelOriginalOffset;
        private Label labelOriginalGain;
        private TextBox textBoxOriginalOffset;
        private TextBox textBoxOriginalGain;
        private Label label5;
        private Label labelNewOffset;
        private Label labelNewGain;
        private TextBox textBoxNewOffset;
        private TextBox textBoxNewGain;
        private Label labelDefaultValues;
        private Label labelOriginalValues;
        private Label labelNewValues;
        private Label labelHR;
        private bool isDirty;
        private Label labelHR2;
        private CheckBox chkOverrideFailure;

		public CalibrateAnalogSensor(MultiflexSensorInput sensor, MultiflexSeriesController controller)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            this.sensor = sensor;
            this.controller = controller;
            
            // Matches the spin box's decimals to the sensor's Resolution, which SetText also uses
            // for the live reading; with Resolution 2, values are edited as 12.35.
            numericUpDownRealValue.DecimalPlaces = this.sensor.Resolution;

            // Removed again in CalibrateAnalogSensor_FormClosing; the sensor outlives this form
            // and would otherwise keep calling into it.
            this.sensor.OnSensorValueChange += new MultiflexSensorInput.SensorValueChangeHandler(sensor_OnSensorValueChange);

            // For RateToStroke the field edits the gain ('K' factor) instead of a measured value,
            // so unit labels are blanked and factory reset is disabled.
            if (this.sensor.SensorType == MultiflexSeriesController.SensorType.RateToStroke)
            {
                //Labels to configure; needed for k factor
                labelUnitsOfMeasure.Text = "";
                labelLiveUom.Text = "";
                labelLiveValueTitle.Text = "Current 'K' Factor";
                labelLiveValue.Text = this.sensor.Gain.ToString();
                labelRealValue.Text = "Real 'K' Factor";

                //Disable "Set to factory default" check box
                checkBoxFactoryDefault.Enabled = false;
            }
            else
            {
                //labels for showing support for sensor adjust- default behaviour
                labelLiveUom.Text = this.sensor.UnitsOfMeasure;
                labelUnitsOfMeasure.Text = this.sensor.UnitsOfMeasure;
                labelLiveValue.Text = this.sensor.DisplayedValue.ToString();
            }

            // The Value setter throws when the number lies outside -99999..99999, and
            // Convert.ToDecimal throws on NaN or infinity; the empty catch leaves the box at its
            // initial value.
            try
            {
                if (this.sensor.SensorType == MultiflexSeriesController.SensorType.RateToStroke)
                {
                    numericUpDownRealValue.Value = Convert.ToDecimal(this.sensor.Gain);
                }
                else
                {
                    numericUpDownRealValue.Value = Convert.ToDecimal(this.sensor.DisplayedValue);
                }
            }
            catch
            {
            }

            // Setting Value above can raise ValueChanged, which calls ChangesWereMade; these two
            // lines undo that so the form opens with nothing pending.
            buttonApply.Enabled = false;
            isDirty = false;

            // show the gain and offset
            textBoxDefaultGain.Text = this.sensor.DefaultGain.ToString();
            textBoxDefaultOffset.Text = this.sensor.DefaultOffset.ToString();
            textBoxOriginalGain.Text = this.sensor.Gain.ToString();
            textBoxOriginalOffset.Text = this.sensor.OffsetAdjust.ToString();
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CalibrateAnalogSensor));
            this.groupBoxCalibrate = new System.Windows.Forms.GroupBox();
            this.labelHR2 = new System.Windows.Forms.Label();
            this.checkBoxFactoryDefault = new System.Windows.Forms.CheckBox();
            this.labelLiveUom = new System.Windows.Forms.Label();
            this.labelLiveValueTitle = new System.Windows.Forms.Label();
            this.numericUpDownRealValue = new System.Windows.Forms.NumericUpDown();
            this.labelUnitsOfMeasure = new System.Windows.Forms.Label();
            this.pictureBoxCalibrate = new System.Windows.Forms.PictureBox();
            this.labelRealValue = new System.Windows.Forms.Label();
            this.labelLiveValue = new System.Windows.Forms.Label();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.groupBoxGainOffset = new System.Windows.Forms.GroupBox();
            this.labelNewValues = new System.Windows.Forms.Label();
            this.labelOriginalValues = new System.Windows.Forms.Label();
            this.labelDefaultValues = new System.Windows.Forms.Label();
            this.labelNewOffset = new System.Windows.Forms.Label();
            this.labelNewGain = new System.Windows.Forms.Label();
            this.textBoxNewOffset = new System.Windows.Forms.TextBox();
            this.textBoxNewGain = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.labelOriginalOffset = new System.Windows.Forms.Label();
            this.labelOriginalGain = new System.Windows.Forms.Label();
            this.textBoxOriginalOffset = new System.Windows.Forms.TextBox();
            this.textBoxOriginalGain = new System.Windows.Forms.TextBox();
            this.labelVR = new System.Windows.Forms.Label();
            this.labelDefaultOffset = new System.Windows.Forms.Label();
            this.labelDefaultGain = new System.Windows.Forms.Label();
            this.textBoxDefaultOffset = new System.Windows.Forms.TextBox();
            this.textBoxDefaultGain = new System.Windows.Forms.TextBox();
            this.labelHR = new System.Windows.Forms.Label();
            this.chkOverrideFailure = new System.Windows.Forms.CheckBox();
            this.groupBoxCalibrate.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRealValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).BeginInit();
            this.groupBoxGainOffset.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxCalibrate
            // 
            this.groupBoxCalibrate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxCalibrate.Controls.Add(this.chkOverrideFailure);
            this.groupBoxCalibrate.Controls.Add(this.labelHR2);
            this.groupBoxCalibrate.Controls.Add(this.labelLiveUom);
            this.groupBoxCalibrate.Controls.Add(this.labelLiveValueTitle);
            this.groupBoxCalibrate.Controls.Add(this.numericUpDownRealValue);
            this.groupBoxCalibrate.Controls.Add(this.labelUnitsOfMeasure);
            this.groupBoxCalibrate.Controls.Add(this.pictureBoxCalibrate);
            this.groupBoxCalibrate.Controls.Add(this.labelRealValue);
            this.groupBoxCalibrate.Controls.Add(this.labelLiveValue);
            this.groupBoxCalibrate.Location = new System.Drawing.Point(8, 8);
            this.groupBoxCalibrate.Name = "groupBoxCalibrate";
            this.groupBoxCalibrate.Size = new System.Drawing.Size(408, 184);
            this.groupBoxCalibrate.TabIndex = 3;
            this.groupBoxCalibrate.TabStop = false;
            this.groupBoxCalibrate.Text = "Calibrate Sensor";
            // 
            // labelHR2
            // 
            this.labelHR2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.labelHR2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelHR2.Location = new System.Drawing.Point(112, 80);
            this.labelHR2.Name = "labelHR2";
            this.labelHR2.Size = new System.Drawing.Size(240, 3);
            this.labelHR2.TabIndex = 10;
            // 
            // checkBoxFactoryDefault
            // 
            this.checkBoxFactoryDefault.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxFactoryDefault.Location = new System.Drawing.Point(12, 396);
            this.checkBoxFactoryDefault.Name = "checkBoxFactoryDefault";
            this.checkBoxFactoryDefault.Size = new System.Drawing.Size(128, 24);
            this.checkBoxFactoryDefault.TabIndex = 2;
            this.checkBoxFactoryDefault.Text = "Set to factory default";
            this.checkBoxFactoryDefault.CheckedChanged += new System.EventHandler(this.checkBoxFactoryDefault_CheckedChanged);
            // 
            // labelLiveUom
            // 
            this.labelLiveUom.ForeColor = System.Drawing.Color.Blue;
            this.labelLiveUom.Location = new System.Drawing.Point(214, 40);
            this.labelLiveUom.Name = "labelLiveUom";
            this.labelLiveUom.Size = new System.Drawing.Size(92, 23);
            this.labelLiveUom.TabIndex = 8;
            this.labelLiveUom.Text = "Units of Measure";
            this.labelLiveUom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelLiveValueTitle
            // 
            this.labelLiveValueTitle.ForeColor = System.Drawing.Color.Blue;
            this.labelLiveValueTitle.Location = new System.Drawing.Point(118, 16);
            this.labelLiveValueTitle.Name = "labelLiveValueTitle";
            this.labelLiveValueTitle.Size = new System.Drawing.Size(154, 23);
            this.labelLiveValueTitle.TabIndex = 7;
            this.labelLiveValueTitle.Text = "Live Value";
            this.labelLiveValueTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownRealValue
            // 
            this.numericUpDownRealValue.Location = new System.Drawing.Point(118, 120);
            this.numericUpDownRealValue.Maximum = new decimal(new int[] {
            99999,
            0,
            0,
            0});
            this.numericUpDownRealValue.Minimum = new decimal(new int[] {
            99999,
            0,
            0,
            -2147483648});
            this.numericUpDownRealValue.Name = "numericUpDownRealValue";
            this.numericUpDownRealValue.Size = new System.Drawing.Size(96, 20);
            this.numericUpDownRealValue.TabIndex = 1;
            this.numericUpDownRealValue.ValueChanged += new System.EventHandler(this.numericUpDownRealValue_ValueChanged);
            this.numericUpDownRealValue.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownRealValue_KeyUp);
            this.numericUpDownRealValue.Validating += new System.ComponentModel.CancelEventHandler(this.numericUpDownRealValue_Validating);
            // 
            // labelUnitsOfMeasure
            // 
            this.labelUnitsOfMeasure.ForeColor = System.Drawing.Color.Blue;
            this.labelUnitsOfMeasure.Location = new System.Drawing.Point(214, 120);
            this.labelUnitsOfMeasure.Name = "labelUnitsOfMeasure";
            this.labelUnitsOfMeasure.Size = new System.Drawing.Size(100, 23);
            this.labelUnitsOfMeasure.TabIndex = 5;
            this.labelUnitsOfMeasure.Text = "Units of Measure";
            this.labelUnitsOfMeasure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // pictureBoxCalibrate
            // 
            this.pictureBoxCalibrate.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxCalibrate.Image")));
            this.pictureBoxCalibrate.Location = new System.Drawing.Point(16, 24);
            this.pictureBoxCalibrate.Name = "pictureBoxCalibrate";
            this.pictureBoxCalibrate.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxCalibrate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxCalibrate.TabIndex = 4;
            this.pictureBoxCalibrate.TabStop = false;
            // 
            // labelRealValue
            // 
            this.labelRealValue.ForeColor = System.Drawing.Color.Blue;
            this.labelRealValue.Location = new System.Drawing.Point(118, 96);
            this.labelRealValue.Name = "labelRealValue";
            this.labelRealValue.Size = new System.Drawing.Size(154, 23);
            this.labelRealValue.TabIndex = 3;
            this.labelRealValue.Text = "Real Value";
            this.labelRealValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelLiveValue
            // 
            this.labelLiveValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelLiveValue.ForeColor = System.Drawing.Color.Blue;
            this.labelLiveValue.Location = new System.Drawing.Point(118, 40);
            this.labelLiveValue.Name = "labelLiveValue";
            this.labelLiveValue.Size = new System.Drawing.Size(96, 23);
            this.labelLiveValue.TabIndex = 2;
            this.labelLiveValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(258, 400);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 4;
            this.buttonCancel.Text = "Cancel";
            // 
            // buttonApply
            // 
            this.buttonApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonApply.Enabled = false;
            this.buttonApply.Location = new System.Drawing.Point(338, 400);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 5;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonOk
            // 
            this.buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOk.Location = new System.Drawing.Point(178, 400);
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.Size = new System.Drawing.Size(75, 23);
            this.buttonOk.TabIndex = 3;
            this.buttonOk.Text = "OK";
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // groupBoxGainOffset
            // 
            this.groupBoxGainOffset.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxGainOffset.Controls.Add(this.labelNewValues);
            this.groupBoxGainOffset.Controls.Add(this.labelOriginalValues);
            this.groupBoxGainOffset.Controls.Add(this.labelDefaultValues);
            this.groupBoxGainOffset.Controls.Add(this.labelNewOffset);
            this.groupBoxGainOffset.Controls.Add(this.labelNewGain);
            this.groupBoxGainOffset.Controls.Add(this.textBoxNewOffset);
            this.groupBoxGainOffset.Controls.Add(this.textBoxNewGain);
            this.groupBoxGainOffset.Controls.Add(this.label5);
            this.groupBoxGainOffset.Controls.Add(this.labelOriginalOffset);
            this.groupBoxGainOffset.Controls.Add(this.labelOriginalGain);
            this.groupBoxGainOffset.Controls.Add(this.textBoxOriginalOffset);
            this.groupBoxGainOffset.Controls.Add(this.textBoxOriginalGain);
            this.groupBoxGainOffset.Controls.Add(this.labelVR);
            this.groupBoxGainOffset.Controls.Add(this.labelDefaultOffset);
            this.groupBoxGainOffset.Controls.Add(this.labelDefaultGain);
            this.groupBoxGainOffset.Controls.Add(this.textBoxDefaultOffset);
            this.groupBoxGainOffset.Controls.Add(this.textBoxDefaultGain);
            this.groupBoxGainOffset.Location = new System.Drawing.Point(8, 200);
            this.groupBoxGainOffset.Name = "groupBoxGainOffset";
            this.groupBoxGainOffset.Size = new System.Drawing.Size(408, 176);
            this.groupBoxGainOffset.TabIndex = 6;
            this.groupBoxGainOffset.TabStop = false;
            this.groupBoxGainOffset.Text = "Gain / Offset";
            // 
            // labelNewValues
            // 
            this.labelNewValues.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelNewValues.ForeColor = System.Drawing.Color.Black;
            this.labelNewValues.Location = new System.Drawing.Point(284, 24);
            this.labelNewValues.Name = "labelNewValues";
            this.labelNewValues.Size = new System.Drawing.Size(112, 23);
            this.labelNewValues.TabIndex = 20;
            this.labelNewValues.Text = "New Values";
            this.labelNewValues.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelOriginalValues
			// 
            this.labelOriginalValues.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelOriginalValues.ForeColor = System.Drawing.Color.Black;
            this.labelOriginalValues.Location = new System.Drawing.Point(148, 24);
            this.labelOriginalValues.Name = "labelOriginalValues";
            this.labelOriginalValues.Size = new System.Drawing.Size(112, 23);
            this.labelOriginalValues.TabIndex = 19;
            this.labelOriginalValues.Text = "Original Values";
            this.labelOriginalValues.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelDefaultValues
			// 
            this.labelDefaultValues.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelDefaultValues.ForeColor = System.Drawing.Color.Black;
            this.labelDefaultValues.Location = new System.Drawing.Point(12, 24);
            this.labelDefaultValues.Name = "labelDefaultValues";
            this.labelDefaultValues.Size = new System.Drawing.Size(112, 23);
            this.labelDefaultValues.TabIndex = 18;
            this.labelDefaultValues.Text = "Default Values";
            this.labelDefaultValues.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelNewOffset
			// 
            this.labelNewOffset.ForeColor = System.Drawing.Color.Blue;
            this.labelNewOffset.Location = new System.Drawing.Point(288, 120);
            this.labelNewOffset.Name = "labelNewOffset";
            this.labelNewOffset.Size = new System.Drawing.Size(80, 23);
            this.labelNewOffset.TabIndex = 17;
            this.labelNewOffset.Text = "Offset";
            this.labelNewOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelNewGain
			// 
            this.labelNewGain.ForeColor = System.Drawing.Color.Blue;
            this.labelNewGain.Location = new System.Drawing.Point(288, 64);
            this.labelNewGain.Name = "labelNewGain";
            this.labelNewGain.Size = new System.Drawing.Size(80, 23);
            this.labelNewGain.TabIndex = 16;
            this.labelNewGain.Text = "Gain";
            this.labelNewGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxNewOffset
			// 
            this.textBoxNewOffset.Location = new System.Drawing.Point(288, 144);
            this.textBoxNewOffset.Name = "textBoxNewOffset";
            this.textBoxNewOffset.ReadOnly = true;
            this.textBoxNewOffset.Size = new System.Drawing.Size(100, 20);
            this.textBoxNewOffset.TabIndex = 15;
			// 
			// textBoxNewGain
			// 
            this.textBoxNewGain.Location = new System.Drawing.Point(288, 88);
            this.textBoxNewGain.Name = "textBoxNewGain";
            this.textBoxNewGain.ReadOnly = true;
            this.textBoxNewGain.Size = new System.Drawing.Size(100, 20);
            this.textBoxNewGain.TabIndex = 14;
			// 
			// label5
			// 
            this.label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label5.Location = new System.Drawing.Point(266, 16);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(3, 144);
            this.label5.TabIndex = 13;
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelOriginalOffset
			// 
            this.labelOriginalOffset.ForeColor = System.Drawing.Color.Blue;
            this.labelOriginalOffset.Location = new System.Drawing.Point(154, 120);
            this.labelOriginalOffset.Name = "labelOriginalOffset";
            this.labelOriginalOffset.Size = new System.Drawing.Size(80, 23);
            this.labelOriginalOffset.TabIndex = 12;
            this.labelOriginalOffset.Text = "Offset";
            this.labelOriginalOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelOriginalGain
			// 
            this.labelOriginalGain.ForeColor = System.Drawing.Color.Blue;
            this.labelOriginalGain.Location = new System.Drawing.Point(154, 64);
            this.labelOriginalGain.Name = "labelOriginalGain";
            this.labelOriginalGain.Size = new System.Drawing.Size(80, 23);
            this.labelOriginalGain.TabIndex = 11;
            this.labelOriginalGain.Text = "Gain";
            this.labelOriginalGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxOriginalOffset
			// 
            this.textBoxOriginalOffset.Location = new System.Drawing.Point(154, 144);
            this.textBoxOriginalOffset.Name = "textBoxOriginalOffset";
            this.textBoxOriginalOffset.ReadOnly = true;
            this.textBoxOriginalOffset.Size = new System.Drawing.Size(100, 20);
            this.textBoxOriginalOffset.TabIndex = 10;
			// 
			// textBoxOriginalGain
			// 
            this.textBoxOriginalGain.Location = new System.Drawing.Point(154, 88);
            this.textBoxOriginalGain.Name = "textBoxOriginalGain";
            this.textBoxOriginalGain.ReadOnly = true;
            this.textBoxOriginalGain.Size = new System.Drawing.Size(100, 20);
            this.textBoxOriginalGain.TabIndex = 9;
			// 
			// labelVR
			// 
            this.labelVR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelVR.Location = new System.Drawing.Point(138, 24);
            this.labelVR.Name = "labelVR";
            this.labelVR.Size = new System.Drawing.Size(3, 144);
            this.labelVR.TabIndex = 8;
            this.labelVR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelDefaultOffset
			// 
            this.labelDefaultOffset.ForeColor = System.Drawing.Color.Blue;
            this.labelDefaultOffset.Location = new System.Drawing.Point(16, 120);
            this.labelDefaultOffset.Name = "labelDefaultOffset";
            this.labelDefaultOffset.Size = new System.Drawing.Size(80, 23);
            this.labelDefaultOffset.TabIndex = 5;
            this.labelDefaultOffset.Text = "Offset";
            this.labelDefaultOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelDefaultGain
			// 
            this.labelDefaultGain.ForeColor = System.Drawing.Color.Blue;
            this.labelDefaultGain.Location = new System.Drawing.Point(16, 64);
            this.labelDefaultGain.Name = "labelDefaultGain";
            this.labelDefaultGain.Size = new System.Drawing.Size(80, 23);
            this.labelDefaultGain.TabIndex = 4;
            this.labelDefaultGain.Text = "Gain";
            this.labelDefaultGain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxDefaultOffset
			// 
            this.textBoxDefaultOffset.Location = new System.Drawing.Point(16, 144);
            this.textBoxDefaultOffset.Name = "textBoxDefaultOffset";
            this.textBoxDefaultOffset.ReadOnly = true;
            this.textBoxDefaultOffset.Size = new System.Drawing.Size(100, 20);
            this.textBoxDefaultOffset.TabIndex = 1;
			// 
			// textBoxDefaultGain
			// 
            this.textBoxDefaultGain.Location = new System.Drawing.Point(16, 88);
            this.textBoxDefaultGain.Name = "textBoxDefaultGain";
            this.textBoxDefaultGain.ReadOnly = true;
            this.textBoxDefaultGain.Size = new System.Drawing.Size(100, 20);
            this.textBoxDefaultGain.TabIndex = 0;
			// 
			// labelHR
			// 
            this.labelHR.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.labelHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelHR.Location = new System.Drawing.Point(13, 384);
            this.labelHR.Name = "labelHR";
            this.labelHR.Size = new System.Drawing.Size(400, 3);
            this.labelHR.TabIndex = 9;
            // 
            // chkOverrideFailure
            // 
            this.chkOverrideFailure.AutoSize = true;
            this.chkOverrideFailure.ForeColor = System.Drawing.Color.Blue;
            this.chkOverrideFailure.Location = new System.Drawing.Point(117, 146);
            this.chkOverrideFailure.Name = "chkOverrideFailure";
            this.chkOverrideFailure.Size = new System.Drawing.Size(149, 17);
            this.chkOverrideFailure.TabIndex = 11;
            this.chkOverrideFailure.Text = "Override Failed Calibration";
            this.chkOverrideFailure.CheckedChanged += new System.EventHandler(this.chkOverrideFailure_CheckedChanged);
            // 
            // CalibrateAnalogSensor
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(426, 432);
            this.Controls.Add(this.groupBoxGainOffset);
            this.Controls.Add(this.buttonOk);
            this.Controls.Add(this.checkBoxFactoryDefault);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.groupBoxCalibrate);
            this.Controls.Add(this.labelHR);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CalibrateAnalogSensor";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Calibrate Sensor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CalibrateAnalogSensor_FormClosing);
            this.groupBoxCalibrate.ResumeLayout(false);
            this.groupBoxCalibrate.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRealValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxCalibrate)).EndInit();
            this.groupBoxGainOffset.ResumeLayout(false);
            this.groupBoxGainOffset.PerformLayout();
            this.ResumeLayout(false);

		}


        /// <summary>
        /// closeWindowWhenDone is true for OK and false for Apply. On success OK closes silently
        /// while Apply reports and stays open; on failure both show an error and keep the form
        /// open.
        /// </summary>
        private void ExecuteCalibration(bool closeWindowWhenDone)
        {
            // to avoid extraneous calls to the unit if the Ok or Apply button is pressed even though nothing changed
            if (!isDirty)
            {
                if (closeWindowWhenDone)
                {
                    Close();
                }
            
                return;
            }

            bool calibrateOk;

            if (checkBoxFactoryDefault.Checked)
            {
                // The true argument selects the factory reset overload; the entered value is not
                // sent.
                calibrateOk = controller.CalibrateAnalogSensor(sensor, true);

                if (calibrateOk)
                {
                    // Called before sensor.Gain and OffsetAdjust are read into the New boxes.
                    GetGainAndOffset();

                    textBoxNewGain.Text = sensor.Gain.ToString();
                    textBoxNewOffset.Text = sensor.OffsetAdjust.ToString();
                    
                    if (closeWindowWhenDone)
                    {
                        Close();
                    }
                    else
                    {
                        MessageBox.Show("Reset to factory default successfully.", "Calibration Response",
                                     MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBox.Show("Reset to factory default failed.\r\n\r\nTry again.", "Calibration Response",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                // The decimal entry is narrowed to float, and the override check box is passed
                // through unchanged.
                calibrateOk = controller.CalibrateAnalogSensor(sensor, (float)numericUpDownRealValue.Value, chkOverrideFailure.Checked);

                if (calibrateOk)
                {
                    GetGainAndOffset();

                    textBoxNewGain.Text = sensor.Gain.ToString();
                    textBoxNewOffset.Text = sensor.OffsetAdjust.ToString();

                    // The entered value is the new 'K' factor, on OK as on Apply.
                    if (sensor.SensorType == MultiflexSeriesController.SensorType.RateToStroke)
                    {
                        // Runs after the New boxes were filled, so the New gain box shows the
                        // value read back from the controller, not this one.
                        sensor.Gain = Convert.ToSingle(numericUpDownRealValue.Value);
                    }
                    
                    if (closeWindowWhenDone)
                    {
                        Close();
                    }
                    else
                    {
                        MessageBox.Show("Calibration was successfull.", "Calibration Response",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBox.Show("The controller rejected the calibration value.\r\n\r\nTry again.", "Calibration Response",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            // Reached after success and failure alike, so a rejected value also leaves Apply
            // disabled until the user edits again.
            CalibrationExecuted();
        }

        /// <summary>
        /// Parameterless delegate used only to marshal SetText onto the UI thread.
        /// </summary>
        public delegate void SetTextSafely();

        void sensor_OnSensorValueChange(object sender, EventArgs e)
        {
            CalibrateAnalogSensor.SetTextSafely setTextSafely = new CalibrateAnalogSensor.SetTextSafely(SetText);

            // Invoke throws when the window handle does not exist, so events raised before the
            // form is shown or after it is destroyed are dropped. Invoke blocks the raising thread
            // until SetText finishes.
            if (this.IsHandleCreated)
            {
                this.Invoke(setTextSafely);
            }
        }

        /// <summary>
        /// Uses the same RateToStroke split as the constructor. Non-rate readings use the "N"
        /// format, so Resolution 2 and 1234.5 give "1,234.50" under an en-US culture. The
        /// constructor's first text uses plain ToString.
        /// </summary>
        private void SetText()
        {
            if (sensor.SensorType == MultiflexSeriesController.SensorType.RateToStroke)
            {
                //update 'K' factor on live value
                labelLiveValue.Text = sensor.Gain.ToString();
            }
            else
            {
                //update live value
                labelLiveValue.Text = sensor.DisplayedValue.ToString("N" + sensor.Resolution.ToString());
            }
        }



        /// <summary>
        /// The numeric field is disabled while factory reset is chosen because ExecuteCalibration
        /// ignores it then; checking or unchecking both count as a change.
        /// </summary>
        private void checkBoxFactoryDefault_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBoxFactoryDefault.Checked)
            {
                numericUpDownRealValue.Enabled = false;
            }
            else
            {
                numericUpDownRealValue.Enabled = true;
            }

            ChangesWereMade();
        }

        private void numericUpDownRealValue_ValueChanged(object sender, EventArgs e)
        {
            ChangesWereMade();
        }

        /// <summary>
        /// Typed text is not yet in Value, so KeyUp enables Apply as soon as the user types.
        /// </summary>
        private void numericUpDownRealValue_KeyUp(object sender, KeyEventArgs e)
        {
            ChangesWereMade();
        }

        private void numericUpDownRealValue_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            NumericUpDown ctl = sender as NumericUpDown;
            // Reading Value makes the control parse and commit any typed text, so OK and Apply use
            // what was typed.
            ctl.Value = ctl.Value;
        }

        private void ChangesWereMade()
        {
            buttonApply.Enabled = true;
            isDirty = true;
        }

        /// <summary>
        /// Resets the dirty state that ChangesWereMade sets.
        /// </summary>
        private void CalibrationExecuted()
        {
            buttonApply.Enabled = false;
            isDirty = false;
        }


        private void buttonOk_Click(object sender, EventArgs e)
        {
            ExecuteCalibration(true);
        }

        private void buttonApply_Click(object sender, EventArgs e)
        {
            ExecuteCalibration(false);
        }


        private void GetGainAndOffset()
        {
            // use the dedicated instruction for gain and offset
            controller.DownloadInputDiagnostics(sensor);
        }

        private void CalibrateAnalogSensor_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A new delegate instance still removes the earlier subscription because delegates
            // compare equal when target and method match.
            sensor.OnSensorValueChange -= new MultiflexSensorInput.SensorValueChangeHandler(sensor_OnSensorValueChange);
        }

        /// <summary>
        /// Toggling the override alone enables Apply even if the value is unchanged.
        /// </summary>
        private void chkOverrideFailure_CheckedChanged(object sender, EventArgs e)
        {
            ChangesWereMade();
        }
	}
}
