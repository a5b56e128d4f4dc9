/*
 * Edits one current-loop output in a modal properties dialog with tabs for name, auto or manual
 * control, interlock equation and read-only diagnostics. The caller supplies the loop to the
 * constructor and the input and output lists through the Inputs and Outputs setters; Load copies
 * the loop's values into the controls and resets the pending-change flags. The change handlers
 * only mark the form dirty and enable Apply, while Apply validates the numeric fields, writes
 * every value back to the loop at once and raises OnChanged. OK runs Apply when something is
 * pending and closes only if Apply succeeded.
 */
namespace Torlelio.Seldatix.Forms
{
	#region Using Directives

	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Windows.Forms;

	#endregion

	/// <summary>
	/// Summary description for MultiflexCurrentLoopOutputPropertiesForm.
	/// </summary>
	public class MultiflexCurrentLoopOutputPropertiesForm : System.Windows.Forms.Form
	{
        /// <summary>
        /// Dirty flag set by the change handlers and cleared by Load and by a successful Apply; OK
        /// and Apply both test it.
        /// </summary>
        protected bool  changed;

        //CHANGEDEVENT
        public delegate void ChangedEventHandler( System.Object sender, EventArgs e );
        /// <summary>
        /// Raised by Apply after all values are written to the loop, so subscribers see the
        /// finished state.
        /// </summary>
        public event ChangedEventHandler OnChanged;
        //CHANGEDEVENT

		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;
		private System.Windows.Forms.TabControl tabControlProperties;
		private System.Windows.Forms.TabPage tabPageGeneral;
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.TextBox textBoxName;
		/// <summary>
		/// The loop being edited; Apply writes straight into this instance, and the CurrentLoop
		/// property returns it.
		/// </summary>
		private Torlelio.Seldatix.Controller.MultiflexCurrentLoopOutput currentLoop;
		/// <summary>
		/// Read by Load, InitializeContactListBox and the Clear handlers with foreach, so it must
		/// be set through Inputs before the form loads.
		/// </summary>
		private System.Collections.ArrayList inputs;

		/// <summary>
		/// Only stores the loop; its values are copied into the controls in Load, not here.
		/// </summary>
		public MultiflexCurrentLoopOutputPropertiesForm(Torlelio.Seldatix.Controller.MultiflexCurrentLoopOutput currentLoop)
		{
			InitializeComponent();
			this.currentLoop = currentLoop;
            // These flags are reset again at the end of Load, because filling the controls there
            // fires the change handlers.
            toggleControlMode = false;
            controlByValueChanged = false;
		}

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

		/// <summary>
		/// Write-only; must be assigned before the form is shown, since Load enumerates it.
		/// </summary>
		public System.Collections.ArrayList Inputs
		{
			set 
			{
				inputs = value;
			}
		}
		/// <summary>
		/// Write-only; must be assigned before the form is shown, since Load enumerates it.
		/// </summary>
		public System.Collections.ArrayList Outputs
		{
			set 
			{
				outputs = value;
			}
		}
		private void InitializeComponent()
		{
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.tabControlProperties = new System.Windows.Forms.TabControl();
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.textBoxLocation = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.tabPageControl = new System.Windows.Forms.TabPage();
            this.groupBoxManualLevelPercent = new System.Windows.Forms.GroupBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.textBoxManualLevelPercent = new System.Windows.Forms.TextBox();
            this.trackBarManualLevelPercent = new System.Windows.Forms.TrackBar();
            this.groupBoxAutoControl = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.comboBoxControlledByIO = new System.Windows.Forms.ComboBox();
            this.label4mALevelUOM = new System.Windows.Forms.Label();
            this.label20mALevelUOM = new System.Windows.Forms.Label();
            this.textBox20mALevel = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.textBox4mALevel = new System.Windows.Forms.TextBox();
            this.label15 = new System.Windows.Forms.Label();
            this.checkBoxManualControl = new System.Windows.Forms.CheckBox();
            this.tabPageInterlocks = new System.Windows.Forms.TabPage();
            this.label13 = new System.Windows.Forms.Label();
            this.buttonClearInterlockEquation = new System.Windows.Forms.Button();
            this.buttonInterLockEquationDivide = new System.Windows.Forms.Button();
            this.buttonInterlockEquationAdd = new System.Windows.Forms.Button();
            this.listBoxInterlockingContacts = new System.Windows.Forms.ListBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBoxInterlockEquation = new System.Windows.Forms.TextBox();
            this.tabPageDiagnostic = new System.Windows.Forms.TabPage();
            this.textBoxLoopSpanTrim = new System.Windows.Forms.TextBox();
            this.textBoxLoopOffsetTrim = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.textBoxInputLocation = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.textBoxCurrentState = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.tabControlProperties.SuspendLayout();
            this.tabPageGeneral.SuspendLayout();
            this.tabPageControl.SuspendLayout();
            this.groupBoxManualLevelPercent.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarManualLevelPercent)).BeginInit();
            this.groupBoxAutoControl.SuspendLayout();
            this.tabPageInterlocks.SuspendLayout();
            this.tabPageDiagnostic.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.Location = new System.Drawing.Point(98, 346);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(88, 24);
            this.buttonOK.TabIndex = 81;
            this.buttonOK.Text = "OK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(194, 346);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(88, 24);
            this.buttonCancel.TabIndex = 80;
            this.buttonCancel.Text = "Cancel";
            // 
            // buttonApply
            // 
            this.buttonApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonApply.Location = new System.Drawing.Point(290, 346);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(88, 24);
            this.buttonApply.TabIndex = 79;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // tabControlProperties
            // 
            this.tabControlProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControlProperties.Controls.Add(this.tabPageGeneral);
            this.tabControlProperties.Controls.Add(this.tabPageControl);
            this.tabControlProperties.Controls.Add(this.tabPageInterlocks);
            this.tabControlProperties.Controls.Add(this.tabPageDiagnostic);
            this.tabControlProperties.Location = new System.Drawing.Point(8, 8);
            this.tabControlProperties.Name = "tabControlProperties";
            this.tabControlProperties.SelectedIndex = 0;
            this.tabControlProperties.Size = new System.Drawing.Size(370, 330);
            this.tabControlProperties.TabIndex = 82;
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.Controls.Add(this.textBoxLocation);
            this.tabPageGeneral.Controls.Add(this.label4);
            this.tabPageGeneral.Controls.Add(this.label7);
            this.tabPageGeneral.Controls.Add(this.textBoxName);
            this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.Size = new System.Drawing.Size(362, 304);
            this.tabPageGeneral.TabIndex = 0;
            this.tabPageGeneral.Text = "General";
            this.tabPageGeneral.UseVisualStyleBackColor = true;
            this.tabPageGeneral.Click += new System.EventHandler(this.tabPageGeneral_Click);
            // 
            // textBoxLocation
            // 
            this.textBoxLocation.Location = new System.Drawing.Point(182, 24);
            this.textBoxLocation.MaxLength = 19;
            this.textBoxLocation.Name = "textBoxLocation";
            this.textBoxLocation.ReadOnly = true;
            this.textBoxLocation.Size = new System.Drawing.Size(120, 20);
            this.textBoxLocation.TabIndex = 124;
            // 
            // label4
            // 
            this.label4.ForeColor = System.Drawing.Color.Blue;
            this.label4.Location = new System.Drawing.Point(179, 5);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(112, 16);
            this.label4.TabIndex = 123;
            this.label4.Text = "Output Location";
            // 
            // label7
            // 
            this.label7.ForeColor = System.Drawing.Color.Blue;
            this.label7.Location = new System.Drawing.Point(5, 5);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(112, 16);
            this.label7.TabIndex = 75;
            this.label7.Text = "Name";
            // 
            // textBoxName
            // 
            this.textBoxName.Location = new System.Drawing.Point(8, 24);
            this.textBoxName.MaxLength = 17;
            this.textBoxName.Name = "textBoxName";
            this.textBoxName.Size = new System.Drawing.Size(120, 20);
            this.textBoxName.TabIndex = 74;
            this.textBoxName.TextChanged += new System.EventHandler(this.textBoxName_TextChanged);
            // 
            // tabPageControl
            // 
            this.tabPageControl.Controls.Add(this.groupBoxManualLevelPercent);
            this.tabPageControl.Controls.Add(this.groupBoxAutoControl);
            this.tabPageControl.Controls.Add(this.checkBoxManualControl);
            this.tabPageControl.Location = new System.Drawing.Point(4, 22);
            this.tabPageControl.Name = "tabPageControl";
            this.tabPageControl.Size = new System.Drawing.Size(362, 304);
            this.tabPageControl.TabIndex = 1;
            this.tabPageControl.Text = "Control";
            this.tabPageControl.UseVisualStyleBackColor = true;
            // 
            // groupBoxManualLevelPercent
            // 
            this.groupBoxManualLevelPercent.Controls.Add(this.label6);
            this.groupBoxManualLevelPercent.Controls.Add(this.label5);
            this.groupBoxManualLevelPercent.Controls.Add(this.textBoxManualLevelPercent);
            this.groupBoxManualLevelPercent.Controls.Add(this.trackBarManualLevelPercent);
            this.groupBoxManualLevelPercent.Location = new System.Drawing.Point(8, 216);
            this.groupBoxManualLevelPercent.Name = "groupBoxManualLevelPercent";
            this.groupBoxManualLevelPercent.Size = new System.Drawing.Size(344, 80);
            this.groupBoxManualLevelPercent.TabIndex = 134;
            this.groupBoxManualLevelPercent.TabStop = false;
            this.groupBoxManualLevelPercent.Text = "Manual Level Percent";
            // 
            // label6
            // 
            this.label6.ForeColor = System.Drawing.Color.Blue;
            this.label6.Location = new System.Drawing.Point(280, 48);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(24, 16);
            this.label6.TabIndex = 108;
            this.label6.Text = "100";
            // 
            // label5
            // 
            this.label5.ForeColor = System.Drawing.Color.Blue;
            this.label5.Location = new System.Drawing.Point(24, 56);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(24, 16);
            this.label5.TabIndex = 107;
            this.label5.Text = "0";
            // 
            // textBoxManualLevelPercent
            // 
            this.textBoxManualLevelPercent.Location = new System.Drawing.Point(304, 24);
            this.textBoxManualLevelPercent.MaxLength = 19;
            this.textBoxManualLevelPercent.Name = "textBoxManualLevelPercent";
            this.textBoxManualLevelPercent.Size = new System.Drawing.Size(32, 20);
            this.textBoxManualLevelPercent.TabIndex = 106;
            this.textBoxManualLevelPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.textBoxManualLevelPercent.KeyUp += new System.Windows.Forms.KeyEventHandler(this.textBoxManualLevelPercent_KeyUp);
            this.textBoxManualLevelPercent.TextChanged += new System.EventHandler(this.textBoxManualLevelPercent_TextChanged);
            // 
            // trackBarManualLevelPercent
            // 
            this.trackBarManualLevelPercent.LargeChange = 10;
            this.trackBarManualLevelPercent.Location = new System.Drawing.Point(8, 16);
            this.trackBarManualLevelPercent.Maximum = 100;
            this.trackBarManualLevelPercent.Name = "trackBarManualLevelPercent";
            this.trackBarManualLevelPercent.Size = new System.Drawing.Size(296, 45);
            this.trackBarManualLevelPercent.TabIndex = 104;
            this.trackBarManualLevelPercent.TickFrequency = 10;
            this.trackBarManualLevelPercent.Scroll += new System.EventHandler(this.trackBarManualLevelPercent_Scroll);
            // 
            // groupBoxAutoControl
            // 
            this.groupBoxAutoControl.Controls.Add(this.label1);
            this.groupBoxAutoControl.Controls.Add(this.comboBoxControlledByIO);
            this.groupBoxAutoControl.Controls.Add(this.label4mALevelUOM);
            this.groupBoxAutoControl.Controls.Add(this.label20mALevelUOM);
            this.groupBoxAutoControl.Controls.Add(this.textBox20mALevel);
            this.groupBoxAutoControl.Controls.Add(this.label2);
            this.groupBoxAutoControl.Controls.Add(this.textBox4mALevel);
            this.groupBoxAutoControl.Controls.Add(this.label15);
            this.groupBoxAutoControl.Location = new System.Drawing.Point(8, 40);
            this.groupBoxAutoControl.Name = "groupBoxAutoControl";
            this.groupBoxAutoControl.Size = new System.Drawing.Size(200, 160);
            this.groupBoxAutoControl.TabIndex = 133;
            this.groupBoxAutoControl.TabStop = false;
            this.groupBoxAutoControl.Text = "Auto Control";
            // 
            // label1
            // 
            this.label1.ForeColor = System.Drawing.Color.Blue;
            this.label1.Location = new System.Drawing.Point(8, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(112, 16);
            this.label1.TabIndex = 130;
            this.label1.Text = "Controlled By IO";
            // 
            // comboBoxControlledByIO
            // 
            this.comboBoxControlledByIO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxControlledByIO.Location = new System.Drawing.Point(8, 32);
            this.comboBoxControlledByIO.Name = "comboBoxControlledByIO";
            this.comboBoxControlledByIO.Size = new System.Drawing.Size(184, 21);
            this.comboBoxControlledByIO.TabIndex = 131;
            this.comboBoxControlledByIO.SelectedIndexChanged += new System.EventHandler(this.comboBoxControlledByIO_SelectedIndexChanged_1);
            // 
            // label4mALevelUOM
            // 
            this.label4mALevelUOM.ForeColor = System.Drawing.Color.Blue;
            this.label4mALevelUOM.Location = new System.Drawing.Point(136, 80);
            this.label4mALevelUOM.Name = "label4mALevelUOM";
            this.label4mALevelUOM.Size = new System.Drawing.Size(48, 16);
            this.label4mALevelUOM.TabIndex = 111;
            this.label4mALevelUOM.Text = "mV";
            this.label4mALevelUOM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.label4mALevelUOM.Click += new System.EventHandler(this.label4mALevelUOM_Click);
            // 
            // label20mALevelUOM
            // 
            this.label20mALevelUOM.ForeColor = System.Drawing.Color.Blue;
            this.label20mALevelUOM.Location = new System.Drawing.Point(136, 128);
            this.label20mALevelUOM.Name = "label20mALevelUOM";
            this.label20mALevelUOM.Size = new System.Drawing.Size(48, 16);
            this.label20mALevelUOM.TabIndex = 112;
            this.label20mALevelUOM.Text = "mV";
            this.label20mALevelUOM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBox20mALevel
            // 
            this.textBox20mALevel.Location = new System.Drawing.Point(8, 128);
            this.textBox20mALevel.Name = "textBox20mALevel";
            this.textBox20mALevel.Size = new System.Drawing.Size(120, 20);
            this.textBox20mALevel.TabIndex = 110;
            this.textBox20mALevel.TextChanged += new System.EventHandler(this.textBox20mALevel_TextChanged_1);
            // 
            // label2
            // 
            this.label2.ForeColor = System.Drawing.Color.Blue;
            this.label2.Location = new System.Drawing.Point(8, 112);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(112, 16);
            this.label2.TabIndex = 109;
            this.label2.Text = "20mA Level";
            // 
            // textBox4mALevel
            // 
            this.textBox4mALevel.Location = new System.Drawing.Point(8, 80);
            this.textBox4mALevel.Name = "textBox4mALevel";
            this.textBox4mALevel.Size = new System.Drawing.Size(120, 20);
            this.textBox4mALevel.TabIndex = 108;
            this.textBox4mALevel.TextChanged += new System.EventHandler(this.textBox4mALevel_TextChanged_1);
            // 
            // label15
            // 
            this.label15.ForeColor = System.Drawing.Color.Blue;
            this.label15.Location = new System.Drawing.Point(8, 64);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(112, 16);
            this.label15.TabIndex = 107;
            this.label15.Text = "4mA Level";
            // 
            // checkBoxManualControl
            // 
            this.checkBoxManualControl.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxManualControl.Location = new System.Drawing.Point(8, 8);
            this.checkBoxManualControl.Name = "checkBoxManualControl";
            this.checkBoxManualControl.Size = new System.Drawing.Size(128, 24);
            this.checkBoxManualControl.TabIndex = 132;
            this.checkBoxManualControl.Text = "Manual Control";
            this.checkBoxManualControl.CheckedChanged += new System.EventHandler(this.checkBoxManualControl_CheckedChanged_1);
            // 
            // tabPageInterlocks
            // 
            this.tabPageInterlocks.Controls.Add(this.label13);
            this.tabPageInterlocks.Controls.Add(this.buttonClearInterlockEquation);
            this.tabPageInterlocks.Controls.Add(this.buttonInterLockEquationDivide);
            this.tabPageInterlocks.Controls.Add(this.buttonInterlockEquationAdd);
            this.tabPageInterlocks.Controls.Add(this.listBoxInterlockingContacts);
            this.tabPageInterlocks.Controls.Add(this.label3);
            this.tabPageInterlocks.Controls.Add(this.textBoxInterlockEquation);
            this.tabPageInterlocks.Location = new System.Drawing.Point(4, 22);
            this.tabPageInterlocks.Name = "tabPageInterlocks";
            this.tabPageInterlocks.Size = new System.Drawing.Size(362, 304);
            this.tabPageInterlocks.TabIndex = 2;
            this.tabPageInterlocks.Text = "Interlocks";
            this.tabPageInterlocks.UseVisualStyleBackColor = true;
            // 
            // label13
            // 
            this.label13.ForeColor = System.Drawing.Color.Blue;
            this.label13.Location = new System.Drawing.Point(8, 88);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(112, 16);
            this.label13.TabIndex = 135;
            this.label13.Text = "Interlock Equation";
            // 
            // buttonClearInterlockEquation
            // 
            this.buttonClearInterlockEquation.Location = new System.Drawing.Point(160, 136);
            this.buttonClearInterlockEquation.Name = "buttonClearInterlockEquation";
            this.buttonClearInterlockEquation.Size = new System.Drawing.Size(32, 24);
            this.buttonClearInterlockEquation.TabIndex = 134;
            this.buttonClearInterlockEquation.Text = "Clr";
            this.buttonClearInterlockEquation.Click += new System.EventHandler(this.buttonClearInterlockEquation_Click);
            // 
            // buttonInterLockEquationDivide
            // 
            this.buttonInterLockEquationDivide.Enabled = false;
            this.buttonInterLockEquationDivide.Location = new System.Drawing.Point(32, 136);
            this.buttonInterLockEquationDivide.Name = "buttonInterLockEquationDivide";
            this.buttonInterLockEquationDivide.Size = new System.Drawing.Size(24, 24);
            this.buttonInterLockEquationDivide.TabIndex = 133;
            this.buttonInterLockEquationDivide.Text = "/";
            this.buttonInterLockEquationDivide.Click += new System.EventHandler(this.buttonInterLockEquationDivide_Click);
            // 
            // buttonInterlockEquationAdd
            // 
            this.buttonInterlockEquationAdd.Enabled = false;
            this.buttonInterlockEquationAdd.Location = new System.Drawing.Point(8, 136);
            this.buttonInterlockEquationAdd.Name = "buttonInterlockEquationAdd";
            this.buttonInterlockEquationAdd.Size = new System.Drawing.Size(24, 24);
            this.buttonInterlockEquationAdd.TabIndex = 132;
            this.buttonInterlockEquationAdd.Text = "+";
            this.buttonInterlockEquationAdd.Click += new System.EventHandler(this.buttonInterlockEquationAdd_Click);
            // 
            // listBoxInterlockingContacts
            // 
            this.listBoxInterlockingContacts.Location = new System.Drawing.Point(8, 24);
            this.listBoxInterlockingContacts.Name = "listBoxInterlockingContacts";
            this.listBoxInterlockingContacts.Size = new System.Drawing.Size(184, 56);
            this.listBoxInterlockingContacts.TabIndex = 131;
            this.listBoxInterlockingContacts.DoubleClick += new System.EventHandler(this.listBoxInterlockingContacts_DoubleClick);
            // 
            // label3
            // 
            this.label3.ForeColor = System.Drawing.Color.Blue;
            this.label3.Location = new System.Drawing.Point(8, 8);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(112, 16);
            this.label3.TabIndex = 130;
            this.label3.Text = "Interlocking Contacts";
            // 
            // textBoxInterlockEquation
            // 
            this.textBoxInterlockEquation.Location = new System.Drawing.Point(8, 104);
            this.textBoxInterlockEquation.Name = "textBoxInterlockEquation";
            this.textBoxInterlockEquation.ReadOnly = true;
            this.textBoxInterlockEquation.Size = new System.Drawing.Size(184, 20);
            this.textBoxInterlockEquation.TabIndex = 129;
            // 
            // tabPageDiagnostic
            // 
            this.tabPageDiagnostic.Controls.Add(this.textBoxLoopSpanTrim);
            this.tabPageDiagnostic.Controls.Add(this.textBoxLoopOffsetTrim);
            this.tabPageDiagnostic.Controls.Add(this.label11);
            this.tabPageDiagnostic.Controls.Add(this.label10);
            this.tabPageDiagnostic.Controls.Add(this.textBoxInputLocation);
            this.tabPageDiagnostic.Controls.Add(this.label14);
            this.tabPageDiagnostic.Controls.Add(this.textBoxCurrentState);
            this.tabPageDiagnostic.Controls.Add(this.label12);
            this.tabPageDiagnostic.Location = new System.Drawing.Point(4, 22);
            this.tabPageDiagnostic.Name = "tabPageDiagnostic";
            this.tabPageDiagnostic.Size = new System.Drawing.Size(362, 304);
            this.tabPageDiagnostic.TabIndex = 3;
            this.tabPageDiagnostic.Text = "Diagnostic";
            this.tabPageDiagnostic.UseVisualStyleBackColor = true;
            // 
            // textBoxLoopSpanTrim
            // 
            this.textBoxLoopSpanTrim.Location = new System.Drawing.Point(178, 89);
            this.textBoxLoopSpanTrim.Name = "textBoxLoopSpanTrim";
            this.textBoxLoopSpanTrim.ReadOnly = true;
            this.textBoxLoopSpanTrim.Size = new System.Drawing.Size(156, 20);
            this.textBoxLoopSpanTrim.TabIndex = 130;
            // 
            // textBoxLoopOffsetTrim
            // 
            this.textBoxLoopOffsetTrim.Location = new System.Drawing.Point(6, 89);
            this.textBoxLoopOffsetTrim.Name = "textBoxLoopOffsetTrim";
            this.textBoxLoopOffsetTrim.ReadOnly = true;
            this.textBoxLoopOffsetTrim.Size = new System.Drawing.Size(156, 20);
            this.textBoxLoopOffsetTrim.TabIndex = 128;
            // 
            // label11
            // 
            this.label11.ForeColor = System.Drawing.Color.Blue;
            this.label11.Location = new System.Drawing.Point(178, 68);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(112, 16);
            this.label11.TabIndex = 129;
            this.label11.Text = "Loop Span Trim";
            // 
            // label10
            // 
            this.label10.ForeColor = System.Drawing.Color.Blue;
            this.label10.Location = new System.Drawing.Point(6, 68);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(112, 16);
            this.label10.TabIndex = 127;
            this.label10.Text = "Loop Offset Trim";
            // 
            // textBoxInputLocation
            // 
            this.textBoxInputLocation.Location = new System.Drawing.Point(6, 33);
            this.textBoxInputLocation.MaxLength = 19;
            this.textBoxInputLocation.Name = "textBoxInputLocation";
            this.textBoxInputLocation.ReadOnly = true;
            this.textBoxInputLocation.Size = new System.Drawing.Size(156, 20);
            this.textBoxInputLocation.TabIndex = 126;
            // 
            // label14
            // 
            this.label14.ForeColor = System.Drawing.Color.Blue;
            this.label14.Location = new System.Drawing.Point(6, 12);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(136, 16);
            this.label14.TabIndex = 125;
            this.label14.Text = "Input Location (Physical)";
            // 
            // textBoxCurrentState
            // 
            this.textBoxCurrentState.Location = new System.Drawing.Point(180, 33);
            this.textBoxCurrentState.MaxLength = 19;
            this.textBoxCurrentState.Name = "textBoxCurrentState";
            this.textBoxCurrentState.ReadOnly = true;
            this.textBoxCurrentState.Size = new System.Drawing.Size(156, 20);
            this.textBoxCurrentState.TabIndex = 124;
            // 
            // label12
            // 
            this.label12.ForeColor = System.Drawing.Color.Blue;
            this.label12.Location = new System.Drawing.Point(178, 12);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(112, 16);
            this.label12.TabIndex = 123;
            this.label12.Text = "Current State";
            // 
            // MultiflexCurrentLoopOutputPropertiesForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(386, 376);
            this.ControlBox = false;
            this.Controls.Add(this.tabControlProperties);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonApply);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "MultiflexCurrentLoopOutputPropertiesForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Current Loop Output Properties";
            this.Load += new System.EventHandler(this.MultiflexCurrentLoopOutputPropertiesForm_Load);
            this.tabControlProperties.ResumeLayout(false);
            this.tabPageGeneral.ResumeLayout(false);
            this.tabPageGeneral.PerformLayout();
            this.tabPageControl.ResumeLayout(false);
            this.groupBoxManualLevelPercent.ResumeLayout(false);
            this.groupBoxManualLevelPercent.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarManualLevelPercent)).EndInit();
            this.groupBoxAutoControl.ResumeLayout(false);
            this.groupBoxAutoControl.PerformLayout();
            this.tabPageInterlocks.ResumeLayout(false);
            this.tabPageInterlocks.PerformLayout();
            this.tabPageDiagnostic.ResumeLayout(false);
            this.tabPageDiagnostic.PerformLayout();
            this.ResumeLayout(false);

        }

        #region Display routines

        /// <summary>
        /// Switches the Control tab between modes: true enables the auto group, disables the manual
        /// level group and unchecks Manual Control; false does the reverse.
        /// </summary>
        private void SetControlStates(bool auto)
        {
            if (!auto)
            {
                groupBoxAutoControl.Enabled = false;
                groupBoxManualLevelPercent.Enabled = true;
                checkBoxManualControl.Checked = true;
            }
            else
            {  
                groupBoxAutoControl.Enabled = true;
                groupBoxManualLevelPercent.Enabled = false;
                checkBoxManualControl.Checked = false;
            }
            
        }

        /// <summary>
        /// Handlers are already wired by InitializeComponent, so every assignment here fires them;
        /// the flags and Apply button are reset at the end so the dialog opens clean.
        /// </summary>
        private void MultiflexCurrentLoopOutputPropertiesForm_Load( System.Object sender, System.EventArgs e )
        {
            this.Text = currentLoop.ToString();
			textBoxName.Text = currentLoop.Name;
			// Shows the location minus 9 with a "C" prefix; an integer location of 10 is shown as
			// "C1".
			textBoxLocation.Text = "C" + ((int)(currentLoop.Location)-9).ToString();
            // Setting the track bar first and then copying its value keeps the text box inside the
            // bar's 0 to 100 range.
            trackBarManualLevelPercent.Value = currentLoop.ManualLevelPercent;
            textBoxManualLevelPercent.Text = trackBarManualLevelPercent.Value.ToString();
            textBox4mALevel.Text = currentLoop.Level4mABearing.ToString();
            textBox20mALevel.Text = currentLoop.Level20mABearing.ToString();
  
            // Index 0 is always "None"; Apply maps index 0 to no controlling IO.
            comboBoxControlledByIO.Items.Add("None");
            comboBoxControlledByIO.SelectedIndex = 0;
		    foreach( Torlelio.Seldatix.Controller.Input input in inputs )
			{
                // Only enabled inputs whose integer location is 13 or less are offered.
                if ((int)input.Location <= 13 && input.Enabled)
                {
                    comboBoxControlledByIO.Items.Add(input);
                    // Compares references through object, so only the exact instance assigned to
                    // the loop is selected.
                    if ((object)input == (object)currentLoop.ControlledByIO)
                    {
                        comboBoxControlledByIO.SelectedItem = input;
                        // The matched input is cast to MultiflexSensorInput to get its units, so
                        // it must be of that type or the cast throws.
                        label4mALevelUOM.Text = ((Torlelio.Seldatix.Controller.MultiflexSensorInput)(object)input).UnitsOfMeasure;
                        label20mALevelUOM.Text = ((Torlelio.Seldatix.Controller.MultiflexSensorInput)(object)input).UnitsOfMeasure;

                    }
                }
			}
            foreach (Torlelio.Seldatix.Controller.Output output in outputs)
			{
                // Only enabled outputs whose integer location is 9 or less are offered; a matching
                // output shows levels in seconds.
                if ((int)output.Location <= 9 && output.Enabled)
                {
                    comboBoxControlledByIO.Items.Add(output);
                    if ((object)output == (object)currentLoop.ControlledByIO)
                    {
                        comboBoxControlledByIO.SelectedItem = output;
                        label4mALevelUOM.Text = "sec";
                        label20mALevelUOM.Text = "sec";

                    }
                }

            }
            // Fires the check box handler, which flips toggleControlMode; that is why the flag is
            // cleared again below.
            checkBoxManualControl.Checked = !currentLoop.AutoControl;

            InitializeContactListBox();
            
            textBoxInterlockEquation.Text = currentLoop.InterlockEquation;
            // A stored equation ends in a contact, so the list stays disabled until an operator
            // button is pressed.
            if(currentLoop.InterlockEquation.Length > 0)
            {
                listBoxInterlockingContacts.Enabled = false;
            }

            // The offset trim is shown with a " mV" suffix; the span trim is shown bare.
            textBoxLoopOffsetTrim.Text = currentLoop.LoopOffsetTrim.ToString() + " mV";
            textBoxLoopSpanTrim.Text = currentLoop.LoopSpanTrim.ToString();

            trackBarManualLevelPercent.Value = currentLoop.ManualLevelPercent;

            textBoxInputLocation.Text = currentLoop.InputLocation.ToString();
            textBoxCurrentState.Text = currentLoop.CurrentState;

            // Both operator buttons start enabled after loading, whatever the equation holds.
            buttonInterlockEquationAdd.Enabled = true;
            buttonInterLockEquationDivide.Enabled = true;

			SetControlStates(currentLoop.AutoControl);
            
            // Clears everything the assignments above set through the handlers, so only user edits
            // count.
            toggleControlMode = false;
            controlByValueChanged = false;
            changed = false;
			buttonApply.Enabled = false;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Joins each interlocking contact's Location text with "+", with none after the last; an
        /// empty contact list yields an empty string.
        /// </summary>
        private string InterlockString
        {
            get    
            {
                string s = "";
                for (int i = 0; i < currentLoop.InterlockingContacts.Count ; i++)
                {
                    s += ((Torlelio.Seldatix.Controller.MultiflexContactInput)currentLoop.InterlockingContacts[i]).Location.ToString();
                    if (i != (currentLoop.InterlockingContacts.Count - 1))
                        s += "+";
                }

                return s;
            }
        }
            
        #endregion

        #region Event handlers

        /// <summary>
        /// Copies the bar value into the text box, whose TextChanged handler then sets the bar to
        /// the same value.
        /// </summary>
        private void trackBarManualLevelPercent_Scroll(object sender, System.EventArgs e)
        {
            textBoxManualLevelPercent.Text = trackBarManualLevelPercent.Value.ToString();

            changed = true;
            buttonApply.Enabled = true;
		}
		
        /// <summary>
        /// Text that does not convert, including empty text, throws and is caught, leaving the bar
        /// where it was; the form is still marked dirty.
        /// </summary>
        private void textBoxManualLevelPercent_TextChanged(object sender, System.EventArgs e)
        {
            try
            {
                int value = Convert.ToInt32(textBoxManualLevelPercent.Text);
                // Clamps to the bar's range: 150 sets the bar to 100, -5 sets it to 0.
                if(value < 0)
                    value = 0;
                else if(value > 100)
                    value = 100;
                trackBarManualLevelPercent.Value = value;
            }
            catch(Exception ex)
            {
                System.String exc = ex.Message;
            }

            changed = true;
            buttonApply.Enabled = true;
        }

        /// <summary>
        /// Appends "+" only while the equation is under 7 characters and has no "/", so "+" and "/"
        /// are never mixed; on an empty equation nothing is added.
        /// </summary>
        private void buttonInterlockEquationAdd_Click(object sender, System.EventArgs e)
        {
            if(textBoxInterlockEquation.Text.Length < 7 && textBoxInterlockEquation.Text.IndexOf("/") == -1)
            {
                if(textBoxInterlockEquation.Text.Length > 0)
                    textBoxInterlockEquation.Text += "+";
                // Operators are disabled and the list enabled, so the next entry must be a
                // contact.
                buttonInterlockEquationAdd.Enabled = false;
                buttonInterLockEquationDivide.Enabled = false;
                listBoxInterlockingContacts.Enabled = true;
                changed = true;
                buttonApply.Enabled = true;
            }
        }
        
        /// <summary>
        /// Does nothing unless changed is set; when validation fails it returns before writing
        /// anything and leaves changed true, which keeps OK from closing.
        /// </summary>
        private void buttonApply_Click(object sender, System.EventArgs e)
        {
            if (changed == true)
            {
                // update multiflex
                float level4mA, level20mA;
                int manualLevel;
                // All three fields are parsed up front so a bad value cannot leave the loop
                // half-updated.
                if (!float.TryParse(textBox4mALevel.Text, out level4mA) || !float.TryParse(textBox20mALevel.Text, out level20mA)
                    || !int.TryParse(textBoxManualLevelPercent.Text, out manualLevel))
                {
                    MessageBox.Show(this, "Please enter numeric 4mA, 20mA and manual levels.", "Current Loop Output Properties",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                currentLoop.Name = textBoxName.Text;
                // Index 0 is the "None" entry added in Load, so it clears the controlling IO.
                if (comboBoxControlledByIO.SelectedIndex > 0)
                    currentLoop.ControlledByIO = (Torlelio.Seldatix.Controller.IO)comboBoxControlledByIO.SelectedItem;
                else
                    currentLoop.ControlledByIO = null;
  
                // The levels were parsed before anything was written to the loop.
                currentLoop.Level4mABearing = level4mA;
                currentLoop.Level20mABearing = level20mA;
                currentLoop.InterlockEquation = textBoxInterlockEquation.Text;
                // The stored value comes from the text box, clamped to 0 to 100 as on Return.
                currentLoop.ManualLevelPercent = Math.Min(100, Math.Max(0, manualLevel));
                // True only when the check box changed an odd number of times since the last load
                // or apply.
                currentLoop.ToggleControlMode = toggleControlMode;
                
                if(checkBoxManualControl.Checked == true)
                {
                    currentLoop.AutoControl = false;    
                }
                else
                {
                    currentLoop.AutoControl = true;
                    
                }

                // Only ever set to true here; this method never clears the loop's flag.
                if (controlByValueChanged == true)
                {
                    currentLoop.ControlByValueChanged = true;
                }
                // Falls back to manual when auto is on, the mode was not toggled, the controlling
                // IO changed and none is selected; choosing "None" in auto mode therefore turns
                // the loop to manual.
                if (currentLoop.AutoControl && (!currentLoop.ToggleControlMode && currentLoop.ControlByValueChanged)
                    && (currentLoop.ControlledByIO == null))
                {
                    currentLoop.AutoControl = false;
                }   

                //CHANGEDEVENT
                if (OnChanged != null)
                {
                    OnChanged(this, EventArgs.Empty);  // this is called when the delegate because assigned in the parent
                }
                //CHANGEDEVENT
              
                
                SetControlStates(currentLoop.AutoControl);
                // Reset after SetControlStates, because changing the check box there fires its
                // handler and sets these flags.
                changed = false;
                buttonApply.Enabled = false;
                toggleControlMode = false;
                controlByValueChanged = false;
              
            }
        }

        /// <summary>
        /// Marks the form dirty even when nothing is selected or nothing is appended.
        /// </summary>
        private void listBoxInterlockingContacts_DoubleClick(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
            if(listBoxInterlockingContacts.SelectedItems.Count > 0)
			{
                Torlelio.Seldatix.Controller.MultiflexInput contact = (Torlelio.Seldatix.Controller.MultiflexInput)listBoxInterlockingContacts.SelectedItem;
                // Appends only while the equation is under 7 characters; otherwise nothing
                // changes.
                if(textBoxInterlockEquation.Text.Length < 7)
                {
                    textBoxInterlockEquation.Text += (contact.Location).ToString();
                    // The chosen contact leaves the list so it cannot be added twice.
                    listBoxInterlockingContacts.Items.Remove(contact);
                    if(listBoxInterlockingContacts.Items.Count > 0)
                    {
                        if(textBoxInterlockEquation.Text.IndexOf("+") > 0 || textBoxInterlockEquation.Text.Length == 1)
                            buttonInterlockEquationAdd.Enabled = true;
                        if(textBoxInterlockEquation.Text.IndexOf("/") > 0 || textBoxInterlockEquation.Text.Length == 1)
                            buttonInterLockEquationDivide.Enabled = true;
                    }
                    
                    // The list is disabled until an operator is pressed, and both operator buttons
                    // end up enabled whatever the checks above decided.
                    listBoxInterlockingContacts.Enabled = false;
                    buttonInterlockEquationAdd.Enabled = true;  //add the operators
                    buttonInterLockEquationDivide.Enabled = true;  //add the operators

                    return;
                }
			}
			else
            {
                // With no selection both operator buttons are disabled.
                buttonInterlockEquationAdd.Enabled = false;
                buttonInterLockEquationDivide.Enabled = false;
            }
        }

        /// <summary>
        /// Refills the list with every contact input, since the equation is now empty, and ends
        /// with the list and both operator buttons enabled.
        /// </summary>
        private void buttonClearInterlockEquation_Click(object sender, System.EventArgs e)
        {
            textBoxInterlockEquation.Clear();
            listBoxInterlockingContacts.Items.Clear();
		    foreach( Torlelio.Seldatix.Controller.Input input in inputs )
			{
                if(input.Type == Torlelio.Seldatix.Controller.Input.InputType.Contact)
                {
                    listBoxInterlockingContacts.Items.Add(input);
                }
			}
            listBoxInterlockingContacts.SelectedIndex = -1;
            buttonInterlockEquationAdd.Enabled = false;
            buttonInterLockEquationDivide.Enabled = false;
            listBoxInterlockingContacts.Enabled = true;
            buttonInterlockEquationAdd.Enabled = true;
            buttonInterLockEquationDivide.Enabled = true;
            changed = true;
            buttonApply.Enabled = true;
        }

        /// <summary>
        /// Appends "/" only while the equation is under 3 characters and has no "+".
        /// </summary>
        private void buttonInterLockEquationDivide_Click(object sender, System.EventArgs e)
        {
            if(textBoxInterlockEquation.Text.Length < 3 && textBoxInterlockEquation.Text.IndexOf("+") == -1)
            {
                if(textBoxInterlockEquation.Text.Length > 0)
                    textBoxInterlockEquation.Text += "/";
                buttonInterlockEquationAdd.Enabled = false;
                buttonInterLockEquationDivide.Enabled = false;
                listBoxInterlockingContacts.Enabled = true;
                changed = true;
                buttonApply.Enabled = true;
            }
        }

        private void textBoxName_TextChanged(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        private void comboBoxControlledByIO_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;            
        }

        private void textBox4mALevel_TextChanged(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        private void textBox20mALevel_TextChanged(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        private void textBoxInterlockEquation_TextChanged(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        private void tabPageGeneral_Click(object sender, System.EventArgs e)
        {
        
        }

        #endregion

        /// <summary>
        /// Maps the check box to SetControlStates: checked means manual, so it passes false.
        /// </summary>
        private void checkBoxManualControl_CheckedChanged(object sender, System.EventArgs e)
        {
            bool control = !checkBoxManualControl.Checked;
        
            SetControlStates(control);

  
  
        }

        /// <summary>
        /// Pending edits are applied before closing; the form stays open when Apply refuses a
        /// level. Cancel has no handler, so it discards only what has not been applied.
        /// </summary>
        private void buttonOK_Click(object sender, System.EventArgs e)
        {
            // Apply clears changed on success, so the second test closes the form only when the
            // edits were written.
            if (changed == true)
            {
                buttonApply_Click(null, null);
            }

            if (changed == false)
                Close();
        }
        /// <summary>
        /// Flipped on every check box change, so two changes cancel out; Load and Apply reset it.
        /// </summary>
        private bool toggleControlMode;

        /// <summary>
        /// Sets the group states directly rather than through SetControlStates, so the check box is
        /// not set again from its own handler.
        /// </summary>
        private void checkBoxManualControl_CheckedChanged_1(object sender, System.EventArgs e)
        {
            toggleControlMode = !toggleControlMode;
            changed = true;
            buttonApply.Enabled = true;

            groupBoxAutoControl.Enabled = !checkBoxManualControl.Checked;
            groupBoxManualLevelPercent.Enabled = checkBoxManualControl.Checked;

        }

        private void label4mALevelUOM_Click(object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Set whenever the controlling IO selection changes; Apply copies it to the loop, then
        /// Load and Apply clear it.
        /// </summary>
        bool controlByValueChanged;

        private void comboBoxControlledByIO_SelectedIndexChanged_1(object sender, System.EventArgs e)
        {
            controlByValueChanged = true;
            changed = true;
            buttonApply.Enabled = true;
        }

        /// <summary>
        /// Like the other Clear handler, but casts each input to MultiflexInput while enumerating,
        /// and leaves the operator buttons as they were.
        /// </summary>
        private void buttonClearInterlockEquation_Click_1(object sender, System.EventArgs e)
        {
             textBoxInterlockEquation.Text = "";
            listBoxInterlockingContacts.Items.Clear();
		    foreach( Torlelio.Seldatix.Controller.MultiflexInput input in inputs )
			{
                if(input.Type == Torlelio.Seldatix.Controller.Input.InputType.Contact)
                {
                    listBoxInterlockingContacts.Items.Add(input);
                }
			}

            listBoxInterlockingContacts.Enabled = true;
            changed = true;
            buttonApply.Enabled = true;
        }

        /// <summary>
        /// Clamps and moves the bar only on Return; text that does not parse is ignored. The
        /// TextChanged handler has already marked the form dirty.
        /// </summary>
        private void textBoxManualLevelPercent_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if(e.KeyCode == Keys.Return)
            {
                int value;
                if (int.TryParse(textBoxManualLevelPercent.Text, out value))
                {
                    if (value < 0)
                        value = 0;
                    else if (value > 100)
                        value = 100;
                    trackBarManualLevelPercent.Value = value;
                }
            }
        }

        private void textBox4mALevel_TextChanged_1(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        private void textBox20mALevel_TextChanged_1(object sender, System.EventArgs e)
        {
            changed = true;
            buttonApply.Enabled = true;
        }

        /// <summary>
        /// Lists contact-type inputs not already among the loop's interlocking contacts; it adds
        /// without clearing, so calling it twice would duplicate entries.
        /// </summary>
        void InitializeContactListBox() 
        {
            foreach( Torlelio.Seldatix.Controller.Input input in inputs )
			{
                if(input.Type == Torlelio.Seldatix.Controller.Input.InputType.Contact && !currentLoop.InterlockingContacts.Contains(input))
                {
                    listBoxInterlockingContacts.Items.Add(input);
                }
			}
        }

        /// <summary>
        /// Returns the instance given to the constructor, including any edits Apply made in place.
        /// </summary>
        public Torlelio.Seldatix.Controller.MultiflexCurrentLoopOutput CurrentLoop
        {
            get { return currentLoop; }
        }

        private System.Windows.Forms.TextBox textBoxInputLocation;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.TextBox textBoxCurrentState;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.TextBox textBoxLoopSpanTrim;
        private System.Windows.Forms.TextBox textBoxLoopOffsetTrim;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label10;
		private System.Windows.Forms.TabPage tabPageControl;
        private System.Windows.Forms.TabPage tabPageInterlocks;
		private System.Windows.Forms.TextBox textBox20mALevel;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textBox4mALevel;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.CheckBox checkBoxManualControl;
		private System.Windows.Forms.ComboBox comboBoxControlledByIO;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox groupBoxAutoControl;
		private System.Windows.Forms.GroupBox groupBoxManualLevelPercent;
		private System.Windows.Forms.Button buttonClearInterlockEquation;
		private System.Windows.Forms.Button buttonInterLockEquationDivide;
		private System.Windows.Forms.Button buttonInterlockEquationAdd;
		private System.Windows.Forms.ListBox listBoxInterlockingContacts;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox textBoxInterlockEquation;
		private System.Windows.Forms.TextBox textBoxManualLevelPercent;
		private System.Windows.Forms.TrackBar trackBarManualLevelPercent;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4mALevelUOM;
        private System.Windows.Forms.Label label20mALevelUOM;
        /// <summary>
        /// Set through the Outputs property and enumerated by Load, so it must be assigned before
        /// the form loads.
        /// </summary>
        private System.Collections.ArrayList outputs;
        private System.Windows.Forms.TextBox textBoxLocation;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TabPage tabPageDiagnostic;


    }
}
