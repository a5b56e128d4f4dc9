namespace Torlelio.Seldatix.Forms
{
    public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultiflexSystemPropertiesForm));
            this.tabControlSystemPropertyPages = new System.Windows.Forms.TabControl();
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.groupBoxDisplay = new System.Windows.Forms.GroupBox();
            this.checkBoxUseMetricUnits = new System.Windows.Forms.CheckBox();
            this.groupBoxLogin = new System.Windows.Forms.GroupBox();
            this.checkBoxLockoutLogin = new System.Windows.Forms.CheckBox();
            this.labelPasswordNote = new System.Windows.Forms.Label();
            this.checkBoxLCDPasswords = new System.Windows.Forms.CheckBox();
            this.textBoxPasswordConfirm = new System.Windows.Forms.TextBox();
            this.labelConfirmPassword = new System.Windows.Forms.Label();
            this.textBoxPassword = new System.Windows.Forms.TextBox();
            this.labelPassword = new System.Windows.Forms.Label();
            this.textBoxUserID = new System.Windows.Forms.TextBox();
            this.labelUserID = new System.Windows.Forms.Label();
            this.groupBoxDateAndTime = new System.Windows.Forms.GroupBox();
            this.buttonOpenClockEditor = new System.Windows.Forms.Button();
            this.groupBoxTime = new System.Windows.Forms.GroupBox();
            this.labelControllerTime = new System.Windows.Forms.Label();
            this.groupBoxDate = new System.Windows.Forms.GroupBox();
            this.monthCalendarControllerDate = new System.Windows.Forms.MonthCalendar();
            this.groupBoxIndentification = new System.Windows.Forms.GroupBox();
            this.textBoxFirmwareVersion = new System.Windows.Forms.TextBox();
            this.labelFirmwareVersion = new System.Windows.Forms.Label();
            this.textBoxSerialNumber = new System.Windows.Forms.TextBox();
            this.labelSerialNumber = new System.Windows.Forms.Label();
            this.groupBoxNames = new System.Windows.Forms.GroupBox();
            this.textBoxControllerName = new System.Windows.Forms.TextBox();
            this.labelControllerName = new System.Windows.Forms.Label();
            this.textBoxSiteName = new System.Windows.Forms.TextBox();
            this.labelSiteName = new System.Windows.Forms.Label();
            this.tabPageActiveAlarms = new System.Windows.Forms.TabPage();
            this.groupBoxActiveAlarms = new System.Windows.Forms.GroupBox();
            this.dataGridActiveAlarms = new System.Windows.Forms.DataGrid();
            this.dataGridTableStyleActiveAlarms = new System.Windows.Forms.DataGridTableStyle();
            this.dataGridTextBoxColumnName = new System.Windows.Forms.DataGridTextBoxColumn();
            this.dataGridTextBoxColumnDate = new System.Windows.Forms.DataGridTextBoxColumn();
            this.dataGridTextBoxColumnActivity = new System.Windows.Forms.DataGridTextBoxColumn();
            this.buttonClearAlarms = new System.Windows.Forms.Button();
            this.tabPageSystemAlarms = new System.Windows.Forms.TabPage();
            this.groupBoxAlarmRelayStateControl = new System.Windows.Forms.GroupBox();
            this.checkBoxOpenAlarmRelayContactsOnAlarm = new System.Windows.Forms.CheckBox();
            this.groupBoxPowerOnFault = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedPowerOnFault = new System.Windows.Forms.PictureBox();
            this.buttonClearAlarmPowerOnFault = new System.Windows.Forms.Button();
            this.checkBoxPowerOnFaultDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBoxPowerOnFaultSetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.groupBox12VRelaySupply = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedRelaySupply12V = new System.Windows.Forms.PictureBox();
            this.buttonClearAlarmRelaySupply12V = new System.Windows.Forms.Button();
            this.checkBox12VRelaySupplyDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBox12VRelaySupplySetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.groupBox15VExternalSupply = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedExternalSupply15V = new System.Windows.Forms.PictureBox();
            this.buttonClearAlarmExternalSupply15V = new System.Windows.Forms.Button();
            this.checkBox15VExternalSupplyDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBox15VExternalSupplySetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.groupBoxInternal25V = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedInternal25V = new System.Windows.Forms.PictureBox();
            this.buttonClearAlarmInternal25V = new System.Windows.Forms.Button();
            this.checkBoxInternal25VDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBoxInternal25VSetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.groupBoxRelay610Fuse = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedRelay610Fuse = new System.Windows.Forms.PictureBox();
            this.buttonClearAlarmRelay610Fuse = new System.Windows.Forms.Button();
            this.checkBoxRelay610FuseDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.checkBoxRelay610FuseSetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.groupBoxRelay15Fuse = new System.Windows.Forms.GroupBox();
            this.pictureBoxAlarmedRelay15Fuse = new System.Windows.Forms.PictureBox();
            this.checkBoxRelay15FuseSetAlarmRelay = new System.Windows.Forms.CheckBox();
            this.buttonClearAlarmRelay15Fuse = new System.Windows.Forms.Button();
            this.checkBoxRelay15FuseDialOutOnAlarm = new System.Windows.Forms.CheckBox();
            this.tabPageDiagnostic = new System.Windows.Forms.TabPage();
            this.groupBoxImplementedFunctions = new System.Windows.Forms.GroupBox();
            this.checkBoxEthernetEnabled = new System.Windows.Forms.CheckBox();
            this.checkBoxFeedVerify = new System.Windows.Forms.CheckBox();
            this.groupBoxAlarmStatus = new System.Windows.Forms.GroupBox();
            this.label32AlarmContactsStatus = new System.Windows.Forms.Label();
            this.textBoxAlarmRelayContactsStatus = new System.Windows.Forms.TextBox();
            this.labelRelaysEnabled = new System.Windows.Forms.Label();
            this.textBoxRelaysEnabled = new System.Windows.Forms.TextBox();
            this.groupBoxResetInfo = new System.Windows.Forms.GroupBox();
            this.textBoxResetToFactory = new System.Windows.Forms.TextBox();
            this.labelResetToFactory = new System.Windows.Forms.Label();
            this.textBoxWatchdogResets = new System.Windows.Forms.TextBox();
            this.labelWatchdogResets = new System.Windows.Forms.Label();
            this.groupBoxVoltage = new System.Windows.Forms.GroupBox();
            this.textBox15VExternalSupply = new System.Windows.Forms.TextBox();
            this.label15VExternalSupply = new System.Windows.Forms.Label();
            this.textBoxInternal25V = new System.Windows.Forms.TextBox();
            this.labelInternal25V = new System.Windows.Forms.Label();
            this.textBoxRelaySupply12V = new System.Windows.Forms.TextBox();
            this.textBoxACCurrent = new System.Windows.Forms.TextBox();
            this.labelACCurrent = new System.Windows.Forms.Label();
            this.label12VRelaySupply = new System.Windows.Forms.Label();
            this.tabPageActivityLog = new System.Windows.Forms.TabPage();
            this.dataGridActivityLog = new System.Windows.Forms.DataGrid();
            this.dataGridTableStyleActivityLog = new System.Windows.Forms.DataGridTableStyle();
            this.dataGridTextBoxColumnUser = new System.Windows.Forms.DataGridTextBoxColumn();
            this.dataGridTextBoxColumnIOName = new System.Windows.Forms.DataGridTextBoxColumn();
            this.dataGridTextBoxColumnActivityDate = new System.Windows.Forms.DataGridTextBoxColumn();
            this.dataGridTextBoxColumnActivity1 = new System.Windows.Forms.DataGridTextBoxColumn();
            this.tabPageSaveRestore = new System.Windows.Forms.TabPage();
            this.groupBoxRestoreFromLocalDisk = new System.Windows.Forms.GroupBox();
            this.listViewSavedConfigFiles = new System.Windows.Forms.ListView();
            this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDescription = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderFirmwareVersion = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDateCreated = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderFullPath = new System.Windows.Forms.ColumnHeader();
            this.imageList16x16 = new System.Windows.Forms.ImageList(this.components);
            this.buttonRestoreConfiguration = new System.Windows.Forms.Button();
            this.groupBoxSaveToLocalDisk = new System.Windows.Forms.GroupBox();
            this.buttonSaveConfiguration = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.textBoxConfigurationDescription = new System.Windows.Forms.TextBox();
            this.textBoxConfigurationName = new System.Windows.Forms.TextBox();
            this.tabPageAlarmDialOut = new System.Windows.Forms.TabPage();
            this.groupBoxDialOut4 = new System.Windows.Forms.GroupBox();
            this.pictureBoxPhoneAndModem4 = new System.Windows.Forms.PictureBox();
            this.groupBoxPagerInfo4 = new System.Windows.Forms.GroupBox();
            this.labelPagerDelaySeconds4 = new System.Windows.Forms.Label();
            this.numericUpDownPagerDelay4 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerDelay4 = new System.Windows.Forms.Label();
            this.numericUpDownPagerMessage4 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerMessage4 = new System.Windows.Forms.Label();
            this.labelDialOutType4 = new System.Windows.Forms.Label();
            this.comboBoxDialOut4Type = new System.Windows.Forms.ComboBox();
            this.textBoxDialOut4Number = new System.Windows.Forms.TextBox();
            this.labelPagerNumber4 = new System.Windows.Forms.Label();
            this.groupBoxDialOut3 = new System.Windows.Forms.GroupBox();
            this.pictureBoxPhoneAndModem3 = new System.Windows.Forms.PictureBox();
            this.groupBoxPagerInfo3 = new System.Windows.Forms.GroupBox();
            this.labelPagerDelaySeconds3 = new System.Windows.Forms.Label();
            this.numericUpDownPagerDelay3 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerDelay3 = new System.Windows.Forms.Label();
            this.numericUpDownPagerMessage3 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerMessage3 = new System.Windows.Forms.Label();
            this.labelDialOutType3 = new System.Windows.Forms.Label();
            this.comboBoxDialOut3Type = new System.Windows.Forms.ComboBox();
            this.textBoxDialOut3Number = new System.Windows.Forms.TextBox();
            this.labelDialOut3Number = new System.Windows.Forms.Label();
            this.groupBoxDialOut2 = new System.Windows.Forms.GroupBox();
            this.pictureBoxPhoneAndModem2 = new System.Windows.Forms.PictureBox();
            this.groupBoxPagerInfo2 = new System.Windows.Forms.GroupBox();
            this.labelPagerDelaySeconds2 = new System.Windows.Forms.Label();
            this.numericUpDownPagerDelay2 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerDelay2 = new System.Windows.Forms.Label();
            this.numericUpDownPagerMessage2 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerMessage2 = new System.Windows.Forms.Label();
            this.labelDialOutType2 = new System.Windows.Forms.Label();
            this.comboBoxDialOut2Type = new System.Windows.Forms.ComboBox();
            this.textBoxDialOut2Number = new System.Windows.Forms.TextBox();
            this.labelDialOut2Number = new System.Windows.Forms.Label();
            this.groupBoxDialOut1 = new System.Windows.Forms.GroupBox();
            this.pictureBoxPhoneAndModem1 = new System.Windows.Forms.PictureBox();
            this.groupBoxPagerInfo1 = new System.Windows.Forms.GroupBox();
            this.labelPagerDelaySeconds1 = new System.Windows.Forms.Label();
            this.numericUpDownPagerDelay1 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerDelay1 = new System.Windows.Forms.Label();
            this.numericUpDownPagerMessage1 = new System.Windows.Forms.NumericUpDown();
            this.labelPagerMessage1 = new System.Windows.Forms.Label();
            this.labelDialOut1Type = new System.Windows.Forms.Label();
            this.comboBoxDialOut1Type = new System.Windows.Forms.ComboBox();
            this.textBoxDialOut1Number = new System.Windows.Forms.TextBox();
            this.labelDialOut1Number = new System.Windows.Forms.Label();
            this.tabPageCommunication = new System.Windows.Forms.TabPage();
            this.groupBoxCommunicationModem = new System.Windows.Forms.GroupBox();
            this.labelModemRingcountRings = new System.Windows.Forms.Label();
            this.numericUpDownModemRingcount = new System.Windows.Forms.NumericUpDown();
            this.textBoxModemInitString = new System.Windows.Forms.TextBox();
            this.labelModemInitString = new System.Windows.Forms.Label();
            this.labelModemRingcount = new System.Windows.Forms.Label();
            this.groupBoxTCPIP = new System.Windows.Forms.GroupBox();
            this.numericUpDownTelnetPort = new System.Windows.Forms.NumericUpDown();
            this.numericUpDownHttpPort = new System.Windows.Forms.NumericUpDown();
            this.labelTelnetPort = new System.Windows.Forms.Label();
            this.labelHttpPort = new System.Windows.Forms.Label();
            this.labelIPAddress = new System.Windows.Forms.Label();
            this.textBoxGateway = new System.Windows.Forms.TextBox();
            this.labelGateway = new System.Windows.Forms.Label();
            this.textBoxNetmask = new System.Windows.Forms.TextBox();
            this.labelNetmask = new System.Windows.Forms.Label();
            this.textBoxIPAddress = new System.Windows.Forms.TextBox();
            this.textBoxMacAddress = new System.Windows.Forms.TextBox();
            this.labelMacAddress = new System.Windows.Forms.Label();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonOK = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.timerControllerClock = new System.Windows.Forms.Timer(this.components);
            this.errorProviderSystemProperties = new System.Windows.Forms.ErrorProvider(this.components);
            this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
            this.multiflexConfigurationSchema1 = new Torlelio.Seldatix.Controller.MultiflexConfigurationSchema();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tabControlSystemPropertyPages.SuspendLayout();
            this.tabPageGeneral.SuspendLayout();
            this.groupBoxDisplay.SuspendLayout();
            this.groupBoxLogin.SuspendLayout();
            this.groupBoxDateAndTime.SuspendLayout();
            this.groupBoxTime.SuspendLayout();
            this.groupBoxDate.SuspendLayout();
            this.groupBoxIndentification.SuspendLayout();
            this.groupBoxNames.SuspendLayout();
            this.tabPageActiveAlarms.SuspendLayout();
            this.groupBoxActiveAlarms.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActiveAlarms)).BeginInit();
            this.tabPageSystemAlarms.SuspendLayout();
            this.groupBoxAlarmRelayStateControl.SuspendLayout();
            this.groupBoxPowerOnFault.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedPowerOnFault)).BeginInit();
            this.groupBox12VRelaySupply.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelaySupply12V)).BeginInit();
            this.groupBox15VExternalSupply.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedExternalSupply15V)).BeginInit();
            this.groupBoxInternal25V.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedInternal25V)).BeginInit();
            this.groupBoxRelay610Fuse.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelay610Fuse)).BeginInit();
            this.groupBoxRelay15Fuse.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelay15Fuse)).BeginInit();
            this.tabPageDiagnostic.SuspendLayout();
            this.groupBoxImplementedFunctions.SuspendLayout();
            this.groupBoxAlarmStatus.SuspendLayout();
            this.groupBoxResetInfo.SuspendLayout();
            this.groupBoxVoltage.SuspendLayout();
            this.tabPageActivityLog.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActivityLog)).BeginInit();
            this.tabPageSaveRestore.SuspendLayout();
            this.groupBoxRestoreFromLocalDisk.SuspendLayout();
            this.groupBoxSaveToLocalDisk.SuspendLayout();
            this.tabPageAlarmDialOut.SuspendLayout();
            this.groupBoxDialOut4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem4)).BeginInit();
            this.groupBoxPagerInfo4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage4)).BeginInit();
            this.groupBoxDialOut3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem3)).BeginInit();
            this.groupBoxPagerInfo3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage3)).BeginInit();
            this.groupBoxDialOut2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem2)).BeginInit();
            this.groupBoxPagerInfo2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage2)).BeginInit();
            this.groupBoxDialOut1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem1)).BeginInit();
            this.groupBoxPagerInfo1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage1)).BeginInit();
            this.tabPageCommunication.SuspendLayout();
            this.groupBoxCommunicationModem.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownModemRingcount)).BeginInit();
            this.groupBoxTCPIP.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTelnetPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownHttpPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderSystemProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.multiflexConfigurationSchema1)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControlSystemPropertyPages
            // 
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageGeneral);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageActiveAlarms);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageSystemAlarms);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageDiagnostic);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageActivityLog);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageSaveRestore);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageAlarmDialOut);
            this.tabControlSystemPropertyPages.Controls.Add(this.tabPageCommunication);
            this.tabControlSystemPropertyPages.Location = new System.Drawing.Point(8, 8);
            this.tabControlSystemPropertyPages.Name = "tabControlSystemPropertyPages";
            this.tabControlSystemPropertyPages.SelectedIndex = 0;
            this.tabControlSystemPropertyPages.Size = new System.Drawing.Size(656, 480);
            this.tabControlSystemPropertyPages.TabIndex = 0;
            this.tabControlSystemPropertyPages.SelectedIndexChanged += new System.EventHandler(this.tabControlSystemPropertyPages_SelectedIndexChanged);
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.Controls.Add(this.groupBoxDisplay);
            this.tabPageGeneral.Controls.Add(this.groupBoxLogin);
            this.tabPageGeneral.Controls.Add(this.groupBoxDateAndTime);
            this.tabPageGeneral.Controls.Add(this.groupBoxIndentification);
            this.tabPageGeneral.Controls.Add(this.groupBoxNames);
            this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.Size = new System.Drawing.Size(648, 454);
            this.tabPageGeneral.TabIndex = 4;
            this.tabPageGeneral.Text = "General";
            // 
            // groupBoxDisplay
            // 
            this.groupBoxDisplay.Controls.Add(this.checkBoxUseMetricUnits);
            this.groupBoxDisplay.Location = new System.Drawing.Point(16, 400);
            this.groupBoxDisplay.Name = "groupBoxDisplay";
            this.groupBoxDisplay.Size = new System.Drawing.Size(328, 48);
            this.groupBoxDisplay.TabIndex = 70;
            this.groupBoxDisplay.TabStop = false;
            this.groupBoxDisplay.Text = "Display";
            // 
            // checkBoxUseMetricUnits
            // 
            this.checkBoxUseMetricUnits.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxUseMetricUnits.Location = new System.Drawing.Point(16, 16);
            this.checkBoxUseMetricUnits.Name = "checkBoxUseMetricUnits";
            this.checkBoxUseMetricUnits.Size = new System.Drawing.Size(112, 24);
            this.checkBoxUseMetricUnits.TabIndex = 5;
            this.checkBoxUseMetricUnits.Text = "Use Metric Units";
            this.checkBoxUseMetricUnits.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBoxLogin
            // 
            this.groupBoxLogin.Controls.Add(this.checkBoxLockoutLogin);
            this.groupBoxLogin.Controls.Add(this.labelPasswordNote);
            this.groupBoxLogin.Controls.Add(this.checkBoxLCDPasswords);
            this.groupBoxLogin.Controls.Add(this.textBoxPasswordConfirm);
            this.groupBoxLogin.Controls.Add(this.labelConfirmPassword);
            this.groupBoxLogin.Controls.Add(this.textBoxPassword);
            this.groupBoxLogin.Controls.Add(this.labelPassword);
            this.groupBoxLogin.Controls.Add(this.textBoxUserID);
            this.groupBoxLogin.Controls.Add(this.labelUserID);
            this.groupBoxLogin.Location = new System.Drawing.Point(16, 144);
            this.groupBoxLogin.Name = "groupBoxLogin";
            this.groupBoxLogin.Size = new System.Drawing.Size(328, 256);
            this.groupBoxLogin.TabIndex = 69;
            this.groupBoxLogin.TabStop = false;
            this.groupBoxLogin.Text = "Login Identification";
            // 
            // checkBoxLockoutLogin
            // 
            this.checkBoxLockoutLogin.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxLockoutLogin.Location = new System.Drawing.Point(16, 216);
            this.checkBoxLockoutLogin.Name = "checkBoxLockoutLogin";
            this.checkBoxLockoutLogin.Size = new System.Drawing.Size(224, 32);
            this.checkBoxLockoutLogin.TabIndex = 71;
            this.checkBoxLockoutLogin.Text = "Lockout Login After 5 Failed Attempts";
            this.checkBoxLockoutLogin.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // labelPasswordNote
            // 
            this.labelPasswordNote.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.labelPasswordNote.Location = new System.Drawing.Point(184, 40);
            this.labelPasswordNote.Name = "labelPasswordNote";
            this.labelPasswordNote.Size = new System.Drawing.Size(100, 32);
            this.labelPasswordNote.TabIndex = 70;
            this.labelPasswordNote.Text = "Note: Passwords are case sensitive";
            // 
            // checkBoxLCDPasswords
            // 
            this.checkBoxLCDPasswords.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxLCDPasswords.Location = new System.Drawing.Point(16, 184);
            this.checkBoxLCDPasswords.Name = "checkBoxLCDPasswords";
            this.checkBoxLCDPasswords.Size = new System.Drawing.Size(120, 32);
            this.checkBoxLCDPasswords.TabIndex = 69;
            this.checkBoxLCDPasswords.Text = "Force LCD Logins";
            this.checkBoxLCDPasswords.Validating += new System.ComponentModel.CancelEventHandler(this.checkBoxLCDPasswords_Validating);
            this.checkBoxLCDPasswords.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // textBoxPasswordConfirm
            // 
            this.textBoxPasswordConfirm.Location = new System.Drawing.Point(16, 152);
            this.textBoxPasswordConfirm.MaxLength = 8;
            this.textBoxPasswordConfirm.Name = "textBoxPasswordConfirm";
            this.textBoxPasswordConfirm.PasswordChar = '*';
            this.textBoxPasswordConfirm.Size = new System.Drawing.Size(112, 20);
            this.textBoxPasswordConfirm.TabIndex = 68;
            this.textBoxPasswordConfirm.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxPasswordConfirm.Validated += new System.EventHandler(this.textBoxPasswordConfirm_Validated);
            this.textBoxPasswordConfirm.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxPasswordConfirm_Validating);
            // 
            // labelConfirmPassword
            // 
            this.labelConfirmPassword.ForeColor = System.Drawing.Color.Blue;
            this.labelConfirmPassword.Location = new System.Drawing.Point(16, 128);
            this.labelConfirmPassword.Name = "labelConfirmPassword";
            this.labelConfirmPassword.Size = new System.Drawing.Size(104, 23);
            this.labelConfirmPassword.TabIndex = 67;
            this.labelConfirmPassword.Text = "Confirm Password";
            this.labelConfirmPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxPassword
            // 
            this.textBoxPassword.Location = new System.Drawing.Point(16, 96);
            this.textBoxPassword.MaxLength = 8;
            this.textBoxPassword.Name = "textBoxPassword";
            this.textBoxPassword.PasswordChar = '*';
            this.textBoxPassword.Size = new System.Drawing.Size(112, 20);
            this.textBoxPassword.TabIndex = 66;
            this.textBoxPassword.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxPassword.Validated += new System.EventHandler(this.textBoxPassword_Validated);
            this.textBoxPassword.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxPassword_Validating);
            // 
            // labelPassword
            // 
            this.labelPassword.ForeColor = System.Drawing.Color.Blue;
            this.labelPassword.Location = new System.Drawing.Point(16, 72);
            this.labelPassword.Name = "labelPassword";
            this.labelPassword.Size = new System.Drawing.Size(72, 23);
            this.labelPassword.TabIndex = 65;
            this.labelPassword.Text = "Password";
            this.labelPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxUserID
            // 
            this.textBoxUserID.Location = new System.Drawing.Point(16, 40);
            this.textBoxUserID.MaxLength = 11;
            this.textBoxUserID.Name = "textBoxUserID";
            this.textBoxUserID.Size = new System.Drawing.Size(112, 20);
            this.textBoxUserID.TabIndex = 64;
            this.textBoxUserID.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // labelUserID
            // 
            this.labelUserID.ForeColor = System.Drawing.Color.Blue;
            this.labelUserID.Location = new System.Drawing.Point(16, 16);
            this.labelUserID.Name = "labelUserID";
            this.labelUserID.Size = new System.Drawing.Size(72, 23);
            this.labelUserID.TabIndex = 63;
            this.labelUserID.Text = "User ID";
            this.labelUserID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxDateAndTime
            // 
            this.groupBoxDateAndTime.Controls.Add(this.buttonOpenClockEditor);
            this.groupBoxDateAndTime.Controls.Add(this.groupBoxTime);
            this.groupBoxDateAndTime.Controls.Add(this.groupBoxDate);
            this.groupBoxDateAndTime.Location = new System.Drawing.Point(352, 8);
            this.groupBoxDateAndTime.Name = "groupBoxDateAndTime";
            this.groupBoxDateAndTime.Size = new System.Drawing.Size(288, 440);
            this.groupBoxDateAndTime.TabIndex = 68;
            this.groupBoxDateAndTime.TabStop = false;
            this.groupBoxDateAndTime.Text = "Date and Time";
            // 
            // buttonOpenClockEditor
            // 
            this.buttonOpenClockEditor.Location = new System.Drawing.Point(136, 384);
            this.buttonOpenClockEditor.Name = "buttonOpenClockEditor";
            this.buttonOpenClockEditor.Size = new System.Drawing.Size(144, 23);
            this.buttonOpenClockEditor.TabIndex = 71;
            this.buttonOpenClockEditor.Text = "Change Date and Time...";
            this.buttonOpenClockEditor.Click += new System.EventHandler(this.buttonOpenClockEditor_Click);
            // 
            // groupBoxTime
            // 
            this.groupBoxTime.Controls.Add(this.labelControllerTime);
            this.groupBoxTime.Location = new System.Drawing.Point(40, 216);
            this.groupBoxTime.Name = "groupBoxTime";
            this.groupBoxTime.Size = new System.Drawing.Size(200, 56);
            this.groupBoxTime.TabIndex = 70;
            this.groupBoxTime.TabStop = false;
            this.groupBoxTime.Text = "Time";
            // 
            // labelControllerTime
            // 
            this.labelControllerTime.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelControllerTime.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelControllerTime.ForeColor = System.Drawing.Color.Blue;
            this.labelControllerTime.Location = new System.Drawing.Point(3, 16);
            this.labelControllerTime.Name = "labelControllerTime";
            this.labelControllerTime.Size = new System.Drawing.Size(194, 37);
            this.labelControllerTime.TabIndex = 1;
            this.labelControllerTime.Text = "Time";
            this.labelControllerTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // groupBoxDate
            // 
            this.groupBoxDate.Controls.Add(this.monthCalendarControllerDate);
            this.groupBoxDate.Location = new System.Drawing.Point(40, 24);
            this.groupBoxDate.Name = "groupBoxDate";
            this.groupBoxDate.Size = new System.Drawing.Size(200, 184);
            this.groupBoxDate.TabIndex = 69;
            this.groupBoxDate.TabStop = false;
            this.groupBoxDate.Text = "Date";
            // 
            // monthCalendarControllerDate
            // 
            this.monthCalendarControllerDate.Enabled = false;
            this.monthCalendarControllerDate.Location = new System.Drawing.Point(11, 15);
            this.monthCalendarControllerDate.MaxDate = new System.DateTime(2100, 12, 31, 0, 0, 0, 0);
            this.monthCalendarControllerDate.MaxSelectionCount = 1;
            this.monthCalendarControllerDate.MinDate = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.monthCalendarControllerDate.Name = "monthCalendarControllerDate";
            this.monthCalendarControllerDate.ShowToday = false;
            this.monthCalendarControllerDate.ShowTodayCircle = false;
            this.monthCalendarControllerDate.TabIndex = 1;
            this.monthCalendarControllerDate.MouseDown += new System.Windows.Forms.MouseEventHandler(this.clock_MouseDown);
            // 
            // groupBoxIndentification
            // 
            this.groupBoxIndentification.Controls.Add(this.textBoxFirmwareVersion);
            this.groupBoxIndentification.Controls.Add(this.labelFirmwareVersion);
            this.groupBoxIndentification.Controls.Add(this.textBoxSerialNumber);
            this.groupBoxIndentification.Controls.Add(this.labelSerialNumber);
            this.groupBoxIndentification.Location = new System.Drawing.Point(184, 8);
            this.groupBoxIndentification.Name = "groupBoxIndentification";
            this.groupBoxIndentification.Size = new System.Drawing.Size(160, 128);
            this.groupBoxIndentification.TabIndex = 66;
            this.groupBoxIndentification.TabStop = false;
            this.groupBoxIndentification.Text = "Identification";
            // 
            // textBoxFirmwareVersion
            // 
            this.textBoxFirmwareVersion.Enabled = false;
            this.textBoxFirmwareVersion.Location = new System.Drawing.Point(8, 96);
            this.textBoxFirmwareVersion.Name = "textBoxFirmwareVersion";
            this.textBoxFirmwareVersion.ReadOnly = true;
            this.textBoxFirmwareVersion.Size = new System.Drawing.Size(144, 20);
            this.textBoxFirmwareVersion.TabIndex = 23;
            // 
            // labelFirmwareVersion
            // 
            this.labelFirmwareVersion.ForeColor = System.Drawing.Color.Blue;
            this.labelFirmwareVersion.Location = new System.Drawing.Point(8, 72);
            this.labelFirmwareVersion.Name = "labelFirmwareVersion";
            this.labelFirmwareVersion.Size = new System.Drawing.Size(96, 23);
            this.labelFirmwareVersion.TabIndex = 22;
            this.labelFirmwareVersion.Text = "Firmware Version";
            this.labelFirmwareVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxSerialNumber
            // 
            this.textBoxSerialNumber.Enabled = false;
            this.textBoxSerialNumber.Location = new System.Drawing.Point(8, 40);
            this.textBoxSerialNumber.Name = "textBoxSerialNumber";
            this.textBoxSerialNumber.ReadOnly = true;
            this.textBoxSerialNumber.Size = new System.Drawing.Size(144, 20);
            this.textBoxSerialNumber.TabIndex = 21;
            // 
            // labelSerialNumber
            // 
            this.labelSerialNumber.ForeColor = System.Drawing.Color.Blue;
            this.labelSerialNumber.Location = new System.Drawing.Point(8, 16);
            this.labelSerialNumber.Name = "labelSerialNumber";
            this.labelSerialNumber.Size = new System.Drawing.Size(80, 23);
            this.labelSerialNumber.TabIndex = 20;
            this.labelSerialNumber.Text = "Serial Number";
            this.labelSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxNames
            // 
            this.groupBoxNames.Controls.Add(this.textBoxControllerName);
            this.groupBoxNames.Controls.Add(this.labelControllerName);
            this.groupBoxNames.Controls.Add(this.textBoxSiteName);
            this.groupBoxNames.Controls.Add(this.labelSiteName);
            this.groupBoxNames.Location = new System.Drawing.Point(16, 8);
            this.groupBoxNames.Name = "groupBoxNames";
            this.groupBoxNames.Size = new System.Drawing.Size(160, 128);
            this.groupBoxNames.TabIndex = 64;
            this.groupBoxNames.TabStop = false;
            this.groupBoxNames.Text = "Names";
            // 
            // textBoxControllerName
            // 
            this.textBoxControllerName.Location = new System.Drawing.Point(16, 96);
            this.textBoxControllerName.MaxLength = 17;
            this.textBoxControllerName.Name = "textBoxControllerName";
            this.textBoxControllerName.Size = new System.Drawing.Size(104, 20);
            this.textBoxControllerName.TabIndex = 3;
            this.textBoxControllerName.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxControllerName.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxName_Validating);
            // 
            // labelControllerName
            // 
            this.labelControllerName.ForeColor = System.Drawing.Color.Blue;
            this.labelControllerName.Location = new System.Drawing.Point(16, 72);
            this.labelControllerName.Name = "labelControllerName";
            this.labelControllerName.Size = new System.Drawing.Size(100, 23);
            this.labelControllerName.TabIndex = 2;
            this.labelControllerName.Text = "Controller Name";
            this.labelControllerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxSiteName
            // 
            this.textBoxSiteName.Location = new System.Drawing.Point(16, 40);
            this.textBoxSiteName.MaxLength = 17;
            this.textBoxSiteName.Name = "textBoxSiteName";
            this.textBoxSiteName.Size = new System.Drawing.Size(104, 20);
            this.textBoxSiteName.TabIndex = 1;
            this.textBoxSiteName.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxSiteName.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxName_Validating);
            // 
            // labelSiteName
            // 
            this.labelSiteName.ForeColor = System.Drawing.Color.Blue;
            this.labelSiteName.Location = new System.Drawing.Point(16, 16);
            this.labelSiteName.Name = "labelSiteName";
            this.labelSiteName.Size = new System.Drawing.Size(100, 23);
            this.labelSiteName.TabIndex = 0;
            this.labelSiteName.Text = "Site Name";
            this.labelSiteName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tabPageActiveAlarms
            // 
            this.tabPageActiveAlarms.Controls.Add(this.groupBoxActiveAlarms);
            this.tabPageActiveAlarms.Location = new System.Drawing.Point(4, 22);
            this.tabPageActiveAlarms.Name = "tabPageActiveAlarms";
            this.tabPageActiveAlarms.Size = new System.Drawing.Size(648, 454);
            this.tabPageActiveAlarms.TabIndex = 10;
            this.tabPageActiveAlarms.Text = "Active Alarms";
            // 
            // groupBoxActiveAlarms
            // 
            this.groupBoxActiveAlarms.Controls.Add(this.dataGridActiveAlarms);
            this.groupBoxActiveAlarms.Controls.Add(this.buttonClearAlarms);
            this.groupBoxActiveAlarms.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxActiveAlarms.Location = new System.Drawing.Point(0, 0);
            this.groupBoxActiveAlarms.Name = "groupBoxActiveAlarms";
            this.groupBoxActiveAlarms.Size = new System.Drawing.Size(648, 454);
            this.groupBoxActiveAlarms.TabIndex = 10;
            this.groupBoxActiveAlarms.TabStop = false;
            this.groupBoxActiveAlarms.Text = "Active I/O and System Alarms";
            // 
            // dataGridActiveAlarms
            // 
            this.dataGridActiveAlarms.CaptionForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.dataGridActiveAlarms.DataMember = "";
            this.dataGridActiveAlarms.Dock = System.Windows.Forms.DockStyle.Top;
            this.dataGridActiveAlarms.HeaderForeColor = System.Drawing.SystemColors.ControlText;
            this.dataGridActiveAlarms.Location = new System.Drawing.Point(3, 16);
            this.dataGridActiveAlarms.Name = "dataGridActiveAlarms";
            this.dataGridActiveAlarms.PreferredColumnWidth = 200;
            this.dataGridActiveAlarms.ReadOnly = true;
            this.dataGridActiveAlarms.RowHeaderWidth = 20;
            this.dataGridActiveAlarms.SelectionForeColor = System.Drawing.SystemColors.Control;
            this.dataGridActiveAlarms.Size = new System.Drawing.Size(642, 400);
            this.dataGridActiveAlarms.TabIndex = 1;
            this.dataGridActiveAlarms.TableStyles.AddRange(new System.Windows.Forms.DataGridTableStyle[] {
            this.dataGridTableStyleActiveAlarms});
            // 
            // dataGridTableStyleActiveAlarms
            // 
            this.dataGridTableStyleActiveAlarms.DataGrid = this.dataGridActiveAlarms;
            this.dataGridTableStyleActiveAlarms.ForeColor = System.Drawing.Color.Blue;
            this.dataGridTableStyleActiveAlarms.GridColumnStyles.AddRange(new System.Windows.Forms.DataGridColumnStyle[] {
            this.dataGridTextBoxColumnName,
            this.dataGridTextBoxColumnDate,
            this.dataGridTextBoxColumnActivity});
            this.dataGridTableStyleActiveAlarms.HeaderForeColor = System.Drawing.Color.Blue;
            this.dataGridTableStyleActiveAlarms.ReadOnly = true;
            this.dataGridTableStyleActiveAlarms.RowHeadersVisible = false;
            // 
            // dataGridTextBoxColumnName
            // 
            this.dataGridTextBoxColumnName.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnName.Format = "";
            this.dataGridTextBoxColumnName.FormatInfo = null;
            this.dataGridTextBoxColumnName.HeaderText = "Name";
            this.dataGridTextBoxColumnName.MappingName = "Name";
            this.dataGridTextBoxColumnName.ReadOnly = true;
            this.dataGridTextBoxColumnName.Width = 150;
            // 
            // dataGridTextBoxColumnDate
            // 
            this.dataGridTextBoxColumnDate.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnDate.Format = "MMMM d, yyyy h:mm tt";
            this.dataGridTextBoxColumnDate.FormatInfo = null;
            this.dataGridTextBoxColumnDate.HeaderText = "Date";
            this.dataGridTextBoxColumnDate.MappingName = "Date";
            this.dataGridTextBoxColumnDate.ReadOnly = true;
            this.dataGridTextBoxColumnDate.Width = 170;
            // 
            // dataGridTextBoxColumnActivity
            // 
            this.dataGridTextBoxColumnActivity.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnActivity.Format = "";
            this.dataGridTextBoxColumnActivity.FormatInfo = null;
            this.dataGridTextBoxColumnActivity.HeaderText = "Activity";
            this.dataGridTextBoxColumnActivity.MappingName = "Activity";
            this.dataGridTextBoxColumnActivity.ReadOnly = true;
            this.dataGridTextBoxColumnActivity.Width = 150;
            // 
            // buttonClearAlarms
            // 
            this.buttonClearAlarms.Location = new System.Drawing.Point(544, 424);
            this.buttonClearAlarms.Name = "buttonClearAlarms";
            this.buttonClearAlarms.Size = new System.Drawing.Size(96, 23);
            this.buttonClearAlarms.TabIndex = 0;
            this.buttonClearAlarms.Text = "Clear All Alarms";
            this.buttonClearAlarms.Click += new System.EventHandler(this.buttonClearAlarms_Click);
            // 
            // tabPageSystemAlarms
            // 
            this.tabPageSystemAlarms.Controls.Add(this.groupBoxAlarmRelayStateControl);
            this.tabPageSystemAlarms.Controls.Add(this.groupBoxPowerOnFault);
            this.tabPageSystemAlarms.Controls.Add(this.groupBox12VRelaySupply);
            this.tabPageSystemAlarms.Controls.Add(this.groupBox15VExternalSupply);
            this.tabPageSystemAlarms.Controls.Add(this.groupBoxInternal25V);
            this.tabPageSystemAlarms.Controls.Add(this.groupBoxRelay610Fuse);
            this.tabPageSystemAlarms.Controls.Add(this.groupBoxRelay15Fuse);
            this.tabPageSystemAlarms.Location = new System.Drawing.Point(4, 22);
            this.tabPageSystemAlarms.Name = "tabPageSystemAlarms";
            this.tabPageSystemAlarms.Size = new System.Drawing.Size(648, 454);
            this.tabPageSystemAlarms.TabIndex = 0;
            this.tabPageSystemAlarms.Text = "System Alarms";
            // 
            // groupBoxAlarmRelayStateControl
            // 
            this.groupBoxAlarmRelayStateControl.Controls.Add(this.checkBoxOpenAlarmRelayContactsOnAlarm);
            this.groupBoxAlarmRelayStateControl.Location = new System.Drawing.Point(8, 368);
            this.groupBoxAlarmRelayStateControl.Name = "groupBoxAlarmRelayStateControl";
            this.groupBoxAlarmRelayStateControl.Size = new System.Drawing.Size(600, 48);
            this.groupBoxAlarmRelayStateControl.TabIndex = 8;
            this.groupBoxAlarmRelayStateControl.TabStop = false;
            this.groupBoxAlarmRelayStateControl.Text = "Alarm Relay State Control";
            // 
            // checkBoxOpenAlarmRelayContactsOnAlarm
            // 
            this.checkBoxOpenAlarmRelayContactsOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxOpenAlarmRelayContactsOnAlarm.Location = new System.Drawing.Point(8, 16);
            this.checkBoxOpenAlarmRelayContactsOnAlarm.Name = "checkBoxOpenAlarmRelayContactsOnAlarm";
            this.checkBoxOpenAlarmRelayContactsOnAlarm.Size = new System.Drawing.Size(584, 24);
            this.checkBoxOpenAlarmRelayContactsOnAlarm.TabIndex = 7;
            this.checkBoxOpenAlarmRelayContactsOnAlarm.Text = "Open the Alarm Relay Contacts when the Alarm Relay is alarmed";
            this.checkBoxOpenAlarmRelayContactsOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBoxPowerOnFault
            // 
            this.groupBoxPowerOnFault.Controls.Add(this.pictureBoxAlarmedPowerOnFault);
            this.groupBoxPowerOnFault.Controls.Add(this.buttonClearAlarmPowerOnFault);
            this.groupBoxPowerOnFault.Controls.Add(this.checkBoxPowerOnFaultDialOutOnAlarm);
            this.groupBoxPowerOnFault.Controls.Add(this.checkBoxPowerOnFaultSetAlarmRelay);
            this.groupBoxPowerOnFault.Location = new System.Drawing.Point(8, 256);
            this.groupBoxPowerOnFault.Name = "groupBoxPowerOnFault";
            this.groupBoxPowerOnFault.Size = new System.Drawing.Size(280, 104);
            this.groupBoxPowerOnFault.TabIndex = 6;
            this.groupBoxPowerOnFault.TabStop = false;
            this.groupBoxPowerOnFault.Text = "Power On Fault";
            // 
            // pictureBoxAlarmedPowerOnFault
            // 
            this.pictureBoxAlarmedPowerOnFault.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedPowerOnFault.Image")));
            this.pictureBoxAlarmedPowerOnFault.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedPowerOnFault.Name = "pictureBoxAlarmedPowerOnFault";
            this.pictureBoxAlarmedPowerOnFault.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedPowerOnFault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedPowerOnFault.TabIndex = 4;
            this.pictureBoxAlarmedPowerOnFault.TabStop = false;
            // 
            // buttonClearAlarmPowerOnFault
            // 
            this.buttonClearAlarmPowerOnFault.Enabled = false;
            this.buttonClearAlarmPowerOnFault.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmPowerOnFault.Location = new System.Drawing.Point(200, 72);
            this.buttonClearAlarmPowerOnFault.Name = "buttonClearAlarmPowerOnFault";
            this.buttonClearAlarmPowerOnFault.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmPowerOnFault.TabIndex = 3;
            this.buttonClearAlarmPowerOnFault.Text = "Clear Alarm";
            this.buttonClearAlarmPowerOnFault.Click += new System.EventHandler(this.buttonClearAlarmPowerOnFault_Click);
            // 
            // checkBoxPowerOnFaultDialOutOnAlarm
            // 
            this.checkBoxPowerOnFaultDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxPowerOnFaultDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBoxPowerOnFaultDialOutOnAlarm.Name = "checkBoxPowerOnFaultDialOutOnAlarm";
            this.checkBoxPowerOnFaultDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBoxPowerOnFaultDialOutOnAlarm.TabIndex = 1;
            this.checkBoxPowerOnFaultDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBoxPowerOnFaultDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // checkBoxPowerOnFaultSetAlarmRelay
            // 
            this.checkBoxPowerOnFaultSetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxPowerOnFaultSetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBoxPowerOnFaultSetAlarmRelay.Name = "checkBoxPowerOnFaultSetAlarmRelay";
            this.checkBoxPowerOnFaultSetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBoxPowerOnFaultSetAlarmRelay.TabIndex = 0;
            this.checkBoxPowerOnFaultSetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBoxPowerOnFaultSetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBox12VRelaySupply
            // 
            this.groupBox12VRelaySupply.Controls.Add(this.pictureBoxAlarmedRelaySupply12V);
            this.groupBox12VRelaySupply.Controls.Add(this.buttonClearAlarmRelaySupply12V);
            this.groupBox12VRelaySupply.Controls.Add(this.checkBox12VRelaySupplyDialOutOnAlarm);
            this.groupBox12VRelaySupply.Controls.Add(this.checkBox12VRelaySupplySetAlarmRelay);
            this.groupBox12VRelaySupply.Location = new System.Drawing.Point(320, 256);
            this.groupBox12VRelaySupply.Name = "groupBox12VRelaySupply";
            this.groupBox12VRelaySupply.Size = new System.Drawing.Size(280, 104);
            this.groupBox12VRelaySupply.TabIndex = 5;
            this.groupBox12VRelaySupply.TabStop = false;
            this.groupBox12VRelaySupply.Text = "12V Relay Supply";
            // 
            // pictureBoxAlarmedRelaySupply12V
            // 
            this.pictureBoxAlarmedRelaySupply12V.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedRelaySupply12V.Image")));
            this.pictureBoxAlarmedRelaySupply12V.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedRelaySupply12V.Name = "pictureBoxAlarmedRelaySupply12V";
            this.pictureBoxAlarmedRelaySupply12V.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedRelaySupply12V.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedRelaySupply12V.TabIndex = 4;
            this.pictureBoxAlarmedRelaySupply12V.TabStop = false;
            // 
            // buttonClearAlarmRelaySupply12V
            // 
            this.buttonClearAlarmRelaySupply12V.Enabled = false;
            this.buttonClearAlarmRelaySupply12V.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmRelaySupply12V.Location = new System.Drawing.Point(200, 72);
            this.buttonClearAlarmRelaySupply12V.Name = "buttonClearAlarmRelaySupply12V";
            this.buttonClearAlarmRelaySupply12V.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmRelaySupply12V.TabIndex = 3;
            this.buttonClearAlarmRelaySupply12V.Text = "Clear Alarm";
            this.buttonClearAlarmRelaySupply12V.Click += new System.EventHandler(this.buttonClearAlarmRelaySupply12V_Click);
            // 
            // checkBox12VRelaySupplyDialOutOnAlarm
            // 
            this.checkBox12VRelaySupplyDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBox12VRelaySupplyDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBox12VRelaySupplyDialOutOnAlarm.Name = "checkBox12VRelaySupplyDialOutOnAlarm";
            this.checkBox12VRelaySupplyDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBox12VRelaySupplyDialOutOnAlarm.TabIndex = 1;
            this.checkBox12VRelaySupplyDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBox12VRelaySupplyDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // checkBox12VRelaySupplySetAlarmRelay
            // 
            this.checkBox12VRelaySupplySetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBox12VRelaySupplySetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBox12VRelaySupplySetAlarmRelay.Name = "checkBox12VRelaySupplySetAlarmRelay";
            this.checkBox12VRelaySupplySetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBox12VRelaySupplySetAlarmRelay.TabIndex = 0;
            this.checkBox12VRelaySupplySetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBox12VRelaySupplySetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBox15VExternalSupply
            // 
            this.groupBox15VExternalSupply.Controls.Add(this.pictureBoxAlarmedExternalSupply15V);
            this.groupBox15VExternalSupply.Controls.Add(this.buttonClearAlarmExternalSupply15V);
            this.groupBox15VExternalSupply.Controls.Add(this.checkBox15VExternalSupplyDialOutOnAlarm);
            this.groupBox15VExternalSupply.Controls.Add(this.checkBox15VExternalSupplySetAlarmRelay);
            this.groupBox15VExternalSupply.Location = new System.Drawing.Point(320, 132);
            this.groupBox15VExternalSupply.Name = "groupBox15VExternalSupply";
            this.groupBox15VExternalSupply.Size = new System.Drawing.Size(280, 104);
            this.groupBox15VExternalSupply.TabIndex = 4;
            this.groupBox15VExternalSupply.TabStop = false;
            this.groupBox15VExternalSupply.Text = "15V External Supply";
            // 
            // pictureBoxAlarmedExternalSupply15V
            // 
            this.pictureBoxAlarmedExternalSupply15V.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedExternalSupply15V.Image")));
            this.pictureBoxAlarmedExternalSupply15V.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedExternalSupply15V.Name = "pictureBoxAlarmedExternalSupply15V";
            this.pictureBoxAlarmedExternalSupply15V.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedExternalSupply15V.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedExternalSupply15V.TabIndex = 4;
            this.pictureBoxAlarmedExternalSupply15V.TabStop = false;
            // 
            // buttonClearAlarmExternalSupply15V
            // 
            this.buttonClearAlarmExternalSupply15V.Enabled = false;
            this.buttonClearAlarmExternalSupply15V.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmExternalSupply15V.Location = new System.Drawing.Point(200, 72);
            this.buttonClearAlarmExternalSupply15V.Name = "buttonClearAlarmExternalSupply15V";
            this.buttonClearAlarmExternalSupply15V.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmExternalSupply15V.TabIndex = 3;
            this.buttonClearAlarmExternalSupply15V.Text = "Clear Alarm";
            this.buttonClearAlarmExternalSupply15V.Click += new System.EventHandler(this.buttonClearAlarmExternalSupply15V_Click);
            // 
            // checkBox15VExternalSupplyDialOutOnAlarm
            // 
            this.checkBox15VExternalSupplyDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBox15VExternalSupplyDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBox15VExternalSupplyDialOutOnAlarm.Name = "checkBox15VExternalSupplyDialOutOnAlarm";
            this.checkBox15VExternalSupplyDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBox15VExternalSupplyDialOutOnAlarm.TabIndex = 1;
            this.checkBox15VExternalSupplyDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBox15VExternalSupplyDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // checkBox15VExternalSupplySetAlarmRelay
            // 
            this.checkBox15VExternalSupplySetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBox15VExternalSupplySetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBox15VExternalSupplySetAlarmRelay.Name = "checkBox15VExternalSupplySetAlarmRelay";
            this.checkBox15VExternalSupplySetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBox15VExternalSupplySetAlarmRelay.TabIndex = 0;
            this.checkBox15VExternalSupplySetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBox15VExternalSupplySetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBoxInternal25V
            // 
            this.groupBoxInternal25V.Controls.Add(this.pictureBoxAlarmedInternal25V);
            this.groupBoxInternal25V.Controls.Add(this.buttonClearAlarmInternal25V);
            this.groupBoxInternal25V.Controls.Add(this.checkBoxInternal25VDialOutOnAlarm);
            this.groupBoxInternal25V.Controls.Add(this.checkBoxInternal25VSetAlarmRelay);
            this.groupBoxInternal25V.Location = new System.Drawing.Point(8, 132);
            this.groupBoxInternal25V.Name = "groupBoxInternal25V";
            this.groupBoxInternal25V.Size = new System.Drawing.Size(280, 104);
            this.groupBoxInternal25V.TabIndex = 3;
            this.groupBoxInternal25V.TabStop = false;
            this.groupBoxInternal25V.Text = "Internal 2.5V";
            // 
            // pictureBoxAlarmedInternal25V
            // 
            this.pictureBoxAlarmedInternal25V.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedInternal25V.Image")));
            this.pictureBoxAlarmedInternal25V.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedInternal25V.Name = "pictureBoxAlarmedInternal25V";
            this.pictureBoxAlarmedInternal25V.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedInternal25V.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedInternal25V.TabIndex = 4;
            this.pictureBoxAlarmedInternal25V.TabStop = false;
            // 
            // buttonClearAlarmInternal25V
            // 
            this.buttonClearAlarmInternal25V.Enabled = false;
            this.buttonClearAlarmInternal25V.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmInternal25V.Location = new System.Drawing.Point(200, 72);
            this.buttonClearAlarmInternal25V.Name = "buttonClearAlarmInternal25V";
            this.buttonClearAlarmInternal25V.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmInternal25V.TabIndex = 3;
            this.buttonClearAlarmInternal25V.Text = "Clear Alarm";
            this.buttonClearAlarmInternal25V.Click += new System.EventHandler(this.buttonClearAlarmInternal25V_Click);
            // 
            // checkBoxInternal25VDialOutOnAlarm
            // 
            this.checkBoxInternal25VDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxInternal25VDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBoxInternal25VDialOutOnAlarm.Name = "checkBoxInternal25VDialOutOnAlarm";
            this.checkBoxInternal25VDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBoxInternal25VDialOutOnAlarm.TabIndex = 1;
            this.checkBoxInternal25VDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBoxInternal25VDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // checkBoxInternal25VSetAlarmRelay
            // 
            this.checkBoxInternal25VSetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxInternal25VSetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBoxInternal25VSetAlarmRelay.Name = "checkBoxInternal25VSetAlarmRelay";
            this.checkBoxInternal25VSetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBoxInternal25VSetAlarmRelay.TabIndex = 0;
            this.checkBoxInternal25VSetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBoxInternal25VSetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBoxRelay610Fuse
            // 
            this.groupBoxRelay610Fuse.Controls.Add(this.pictureBoxAlarmedRelay610Fuse);
            this.groupBoxRelay610Fuse.Controls.Add(this.buttonClearAlarmRelay610Fuse);
            this.groupBoxRelay610Fuse.Controls.Add(this.checkBoxRelay610FuseDialOutOnAlarm);
            this.groupBoxRelay610Fuse.Controls.Add(this.checkBoxRelay610FuseSetAlarmRelay);
            this.groupBoxRelay610Fuse.Location = new System.Drawing.Point(320, 8);
            this.groupBoxRelay610Fuse.Name = "groupBoxRelay610Fuse";
            this.groupBoxRelay610Fuse.Size = new System.Drawing.Size(280, 104);
            this.groupBoxRelay610Fuse.TabIndex = 2;
            this.groupBoxRelay610Fuse.TabStop = false;
            this.groupBoxRelay610Fuse.Text = "Relay 6-10 Fuse";
            // 
            // pictureBoxAlarmedRelay610Fuse
            // 
            this.pictureBoxAlarmedRelay610Fuse.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedRelay610Fuse.Image")));
            this.pictureBoxAlarmedRelay610Fuse.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedRelay610Fuse.Name = "pictureBoxAlarmedRelay610Fuse";
            this.pictureBoxAlarmedRelay610Fuse.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedRelay610Fuse.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedRelay610Fuse.TabIndex = 4;
            this.pictureBoxAlarmedRelay610Fuse.TabStop = false;
            // 
            // buttonClearAlarmRelay610Fuse
            // 
            this.buttonClearAlarmRelay610Fuse.Enabled = false;
            this.buttonClearAlarmRelay610Fuse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmRelay610Fuse.Location = new System.Drawing.Point(200, 72);
            this.buttonClearAlarmRelay610Fuse.Name = "buttonClearAlarmRelay610Fuse";
            this.buttonClearAlarmRelay610Fuse.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmRelay610Fuse.TabIndex = 3;
            this.buttonClearAlarmRelay610Fuse.Text = "Clear Alarm";
            this.buttonClearAlarmRelay610Fuse.Click += new System.EventHandler(this.buttonClearAlarmRelay610Fuse_Click);
            // 
            // checkBoxRelay610FuseDialOutOnAlarm
            // 
            this.checkBoxRelay610FuseDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxRelay610FuseDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBoxRelay610FuseDialOutOnAlarm.Name = "checkBoxRelay610FuseDialOutOnAlarm";
            this.checkBoxRelay610FuseDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBoxRelay610FuseDialOutOnAlarm.TabIndex = 1;
            this.checkBoxRelay610FuseDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBoxRelay610FuseDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // checkBoxRelay610FuseSetAlarmRelay
            // 
            this.checkBoxRelay610FuseSetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxRelay610FuseSetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBoxRelay610FuseSetAlarmRelay.Name = "checkBoxRelay610FuseSetAlarmRelay";
            this.checkBoxRelay610FuseSetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBoxRelay610FuseSetAlarmRelay.TabIndex = 0;
            this.checkBoxRelay610FuseSetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBoxRelay610FuseSetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // groupBoxRelay15Fuse
            // 
            this.groupBoxRelay15Fuse.Controls.Add(this.pictureBoxAlarmedRelay15Fuse);
            this.groupBoxRelay15Fuse.Controls.Add(this.checkBoxRelay15FuseSetAlarmRelay);
            this.groupBoxRelay15Fuse.Controls.Add(this.buttonClearAlarmRelay15Fuse);
            this.groupBoxRelay15Fuse.Controls.Add(this.checkBoxRelay15FuseDialOutOnAlarm);
            this.groupBoxRelay15Fuse.Location = new System.Drawing.Point(8, 8);
            this.groupBoxRelay15Fuse.Name = "groupBoxRelay15Fuse";
            this.groupBoxRelay15Fuse.Size = new System.Drawing.Size(280, 104);
            this.groupBoxRelay15Fuse.TabIndex = 1;
            this.groupBoxRelay15Fuse.TabStop = false;
            this.groupBoxRelay15Fuse.Text = "Relay 1-5 Fuse";
            // 
            // pictureBoxAlarmedRelay15Fuse
            // 
            this.pictureBoxAlarmedRelay15Fuse.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxAlarmedRelay15Fuse.Image")));
            this.pictureBoxAlarmedRelay15Fuse.Location = new System.Drawing.Point(240, 16);
            this.pictureBoxAlarmedRelay15Fuse.Name = "pictureBoxAlarmedRelay15Fuse";
            this.pictureBoxAlarmedRelay15Fuse.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAlarmedRelay15Fuse.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxAlarmedRelay15Fuse.TabIndex = 3;
            this.pictureBoxAlarmedRelay15Fuse.TabStop = false;
            // 
            // checkBoxRelay15FuseSetAlarmRelay
            // 
            this.checkBoxRelay15FuseSetAlarmRelay.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxRelay15FuseSetAlarmRelay.Location = new System.Drawing.Point(8, 16);
            this.checkBoxRelay15FuseSetAlarmRelay.Name = "checkBoxRelay15FuseSetAlarmRelay";
            this.checkBoxRelay15FuseSetAlarmRelay.Size = new System.Drawing.Size(160, 24);
            this.checkBoxRelay15FuseSetAlarmRelay.TabIndex = 0;
            this.checkBoxRelay15FuseSetAlarmRelay.Text = "Set Alarm Relay on failure";
            this.checkBoxRelay15FuseSetAlarmRelay.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // buttonClearAlarmRelay15Fuse
            // 
            this.buttonClearAlarmRelay15Fuse.Enabled = false;
            this.buttonClearAlarmRelay15Fuse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonClearAlarmRelay15Fuse.Location = new System.Drawing.Point(197, 72);
            this.buttonClearAlarmRelay15Fuse.Name = "buttonClearAlarmRelay15Fuse";
            this.buttonClearAlarmRelay15Fuse.Size = new System.Drawing.Size(75, 23);
            this.buttonClearAlarmRelay15Fuse.TabIndex = 2;
            this.buttonClearAlarmRelay15Fuse.Text = "Clear Alarm";
            this.buttonClearAlarmRelay15Fuse.Click += new System.EventHandler(this.buttonClearAlarmRelay15Fuse_Click);
            // 
            // checkBoxRelay15FuseDialOutOnAlarm
            // 
            this.checkBoxRelay15FuseDialOutOnAlarm.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxRelay15FuseDialOutOnAlarm.Location = new System.Drawing.Point(8, 40);
            this.checkBoxRelay15FuseDialOutOnAlarm.Name = "checkBoxRelay15FuseDialOutOnAlarm";
            this.checkBoxRelay15FuseDialOutOnAlarm.Size = new System.Drawing.Size(120, 24);
            this.checkBoxRelay15FuseDialOutOnAlarm.TabIndex = 1;
            this.checkBoxRelay15FuseDialOutOnAlarm.Text = "Dial out on alarm";
            this.checkBoxRelay15FuseDialOutOnAlarm.CheckedChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // tabPageDiagnostic
            // 
            this.tabPageDiagnostic.Controls.Add(this.groupBoxImplementedFunctions);
            this.tabPageDiagnostic.Controls.Add(this.groupBoxAlarmStatus);
            this.tabPageDiagnostic.Controls.Add(this.groupBoxResetInfo);
            this.tabPageDiagnostic.Controls.Add(this.groupBoxVoltage);
            this.tabPageDiagnostic.Location = new System.Drawing.Point(4, 22);
            this.tabPageDiagnostic.Name = "tabPageDiagnostic";
            this.tabPageDiagnostic.Size = new System.Drawing.Size(648, 454);
            this.tabPageDiagnostic.TabIndex = 1;
            this.tabPageDiagnostic.Text = "Diagnostic";
            // 
            // groupBoxImplementedFunctions
            // 
            this.groupBoxImplementedFunctions.Controls.Add(this.checkBoxEthernetEnabled);
            this.groupBoxImplementedFunctions.Controls.Add(this.checkBoxFeedVerify);
            this.groupBoxImplementedFunctions.Location = new System.Drawing.Point(208, 144);
            this.groupBoxImplementedFunctions.Name = "groupBoxImplementedFunctions";
            this.groupBoxImplementedFunctions.Size = new System.Drawing.Size(168, 128);
            this.groupBoxImplementedFunctions.TabIndex = 54;
            this.groupBoxImplementedFunctions.TabStop = false;
            this.groupBoxImplementedFunctions.Text = "Implemented Functions";
            // 
            // checkBoxEthernetEnabled
            // 
            this.checkBoxEthernetEnabled.Checked = true;
            this.checkBoxEthernetEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxEthernetEnabled.Enabled = false;
            this.checkBoxEthernetEnabled.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxEthernetEnabled.Location = new System.Drawing.Point(16, 52);
            this.checkBoxEthernetEnabled.Name = "checkBoxEthernetEnabled";
            this.checkBoxEthernetEnabled.Size = new System.Drawing.Size(128, 24);
            this.checkBoxEthernetEnabled.TabIndex = 54;
            this.checkBoxEthernetEnabled.Text = "Ethernet";
            // 
            // checkBoxFeedVerify
            // 
            this.checkBoxFeedVerify.Enabled = false;
            this.checkBoxFeedVerify.ForeColor = System.Drawing.Color.Blue;
            this.checkBoxFeedVerify.Location = new System.Drawing.Point(16, 24);
            this.checkBoxFeedVerify.Name = "checkBoxFeedVerify";
            this.checkBoxFeedVerify.Size = new System.Drawing.Size(88, 24);
            this.checkBoxFeedVerify.TabIndex = 46;
            this.checkBoxFeedVerify.Text = "Feed Verify";
            // 
            // groupBoxAlarmStatus
            // 
            this.groupBoxAlarmStatus.Controls.Add(this.label32AlarmContactsStatus);
            this.groupBoxAlarmStatus.Controls.Add(this.textBoxAlarmRelayContactsStatus);
            this.groupBoxAlarmStatus.Controls.Add(this.labelRelaysEnabled);
            this.groupBoxAlarmStatus.Controls.Add(this.textBoxRelaysEnabled);
            this.groupBoxAlarmStatus.Location = new System.Drawing.Point(16, 144);
            this.groupBoxAlarmStatus.Name = "groupBoxAlarmStatus";
            this.groupBoxAlarmStatus.Size = new System.Drawing.Size(184, 128);
            this.groupBoxAlarmStatus.TabIndex = 53;
            this.groupBoxAlarmStatus.TabStop = false;
            this.groupBoxAlarmStatus.Text = "Alarm Status";
            this.toolTip1.SetToolTip(this.groupBoxAlarmStatus, resources.GetString("groupBoxAlarmStatus.ToolTip"));
            // 
            // label32AlarmContactsStatus
            // 
            this.label32AlarmContactsStatus.ForeColor = System.Drawing.Color.Blue;
            this.label32AlarmContactsStatus.Location = new System.Drawing.Point(8, 16);
            this.label32AlarmContactsStatus.Name = "label32AlarmContactsStatus";
            this.label32AlarmContactsStatus.Size = new System.Drawing.Size(152, 23);
            this.label32AlarmContactsStatus.TabIndex = 26;
            this.label32AlarmContactsStatus.Text = "Alarm Relay Contacts";
            this.label32AlarmContactsStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxAlarmRelayContactsStatus
            // 
            this.textBoxAlarmRelayContactsStatus.Location = new System.Drawing.Point(8, 40);
            this.textBoxAlarmRelayContactsStatus.Name = "textBoxAlarmRelayContactsStatus";
            this.textBoxAlarmRelayContactsStatus.ReadOnly = true;
            this.textBoxAlarmRelayContactsStatus.Size = new System.Drawing.Size(160, 20);
            this.textBoxAlarmRelayContactsStatus.TabIndex = 27;
            // 
            // labelRelaysEnabled
            // 
            this.labelRelaysEnabled.ForeColor = System.Drawing.Color.Blue;
            this.labelRelaysEnabled.Location = new System.Drawing.Point(8, 72);
            this.labelRelaysEnabled.Name = "labelRelaysEnabled";
            this.labelRelaysEnabled.Size = new System.Drawing.Size(168, 23);
            this.labelRelaysEnabled.TabIndex = 28;
            this.labelRelaysEnabled.Text = "Digital Inputs and Relay Outputs";
            this.labelRelaysEnabled.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxRelaysEnabled
            // 
            this.textBoxRelaysEnabled.Location = new System.Drawing.Point(8, 96);
            this.textBoxRelaysEnabled.Name = "textBoxRelaysEnabled";
            this.textBoxRelaysEnabled.ReadOnly = true;
            this.textBoxRelaysEnabled.Size = new System.Drawing.Size(160, 20);
            this.textBoxRelaysEnabled.TabIndex = 29;
            // 
            // groupBoxResetInfo
            // 
            this.groupBoxResetInfo.Controls.Add(this.textBoxResetToFactory);
            this.groupBoxResetInfo.Controls.Add(this.labelResetToFactory);
            this.groupBoxResetInfo.Controls.Add(this.textBoxWatchdogResets);
            this.groupBoxResetInfo.Controls.Add(this.labelWatchdogResets);
            this.groupBoxResetInfo.Location = new System.Drawing.Point(384, 8);
            this.groupBoxResetInfo.Name = "groupBoxResetInfo";
            this.groupBoxResetInfo.Size = new System.Drawing.Size(168, 128);
            this.groupBoxResetInfo.TabIndex = 52;
            this.groupBoxResetInfo.TabStop = false;
            this.groupBoxResetInfo.Text = "Reset Info";
            // 
            // textBoxResetToFactory
            // 
            this.textBoxResetToFactory.Location = new System.Drawing.Point(16, 40);
            this.textBoxResetToFactory.Name = "textBoxResetToFactory";
            this.textBoxResetToFactory.ReadOnly = true;
            this.textBoxResetToFactory.Size = new System.Drawing.Size(136, 20);
            this.textBoxResetToFactory.TabIndex = 41;
            this.toolTip1.SetToolTip(this.textBoxResetToFactory, "Date and Time of most recent full reset of the controller.");
            // 
            // labelResetToFactory
            // 
            this.labelResetToFactory.ForeColor = System.Drawing.Color.Blue;
            this.labelResetToFactory.Location = new System.Drawing.Point(16, 16);
            this.labelResetToFactory.Name = "labelResetToFactory";
            this.labelResetToFactory.Size = new System.Drawing.Size(88, 23);
            this.labelResetToFactory.TabIndex = 40;
            this.labelResetToFactory.Text = "Reset to Factory";
            this.labelResetToFactory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.labelResetToFactory, "Date and Time of most recent full reset of the controller.");
            // 
            // textBoxWatchdogResets
            // 
            this.textBoxWatchdogResets.Location = new System.Drawing.Point(16, 96);
            this.textBoxWatchdogResets.Name = "textBoxWatchdogResets";
            this.textBoxWatchdogResets.ReadOnly = true;
            this.textBoxWatchdogResets.Size = new System.Drawing.Size(136, 20);
            this.textBoxWatchdogResets.TabIndex = 39;
            this.toolTip1.SetToolTip(this.textBoxWatchdogResets, "Watchdog resets indicate external electrical spikes and/or internal controller fa" +
        "ults.");
            // 
            // labelWatchdogResets
            // 
            this.labelWatchdogResets.ForeColor = System.Drawing.Color.Blue;
            this.labelWatchdogResets.Location = new System.Drawing.Point(16, 72);
            this.labelWatchdogResets.Name = "labelWatchdogResets";
            this.labelWatchdogResets.Size = new System.Drawing.Size(96, 23);
            this.labelWatchdogResets.TabIndex = 38;
            this.labelWatchdogResets.Text = "Watchdog Resets";
            this.labelWatchdogResets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.labelWatchdogResets, "Watchdog resets indicate external electrical spikes and/or internal controller fa" +
        "ults.");
            // 
            // groupBoxVoltage
            // 
            this.groupBoxVoltage.Controls.Add(this.textBox15VExternalSupply);
            this.groupBoxVoltage.Controls.Add(this.label15VExternalSupply);
            this.groupBoxVoltage.Controls.Add(this.textBoxInternal25V);
            this.groupBoxVoltage.Controls.Add(this.labelInternal25V);
            this.groupBoxVoltage.Controls.Add(this.textBoxRelaySupply12V);
            this.groupBoxVoltage.Controls.Add(this.textBoxACCurrent);
            this.groupBoxVoltage.Controls.Add(this.labelACCurrent);
            this.groupBoxVoltage.Controls.Add(this.label12VRelaySupply);
            this.groupBoxVoltage.Location = new System.Drawing.Point(16, 8);
            this.groupBoxVoltage.Name = "groupBoxVoltage";
            this.groupBoxVoltage.Size = new System.Drawing.Size(360, 128);
            this.groupBoxVoltage.TabIndex = 50;
            this.groupBoxVoltage.TabStop = false;
            this.groupBoxVoltage.Text = "Voltage";
            // 
            // textBox15VExternalSupply
            // 
            this.textBox15VExternalSupply.Location = new System.Drawing.Point(176, 40);
            this.textBox15VExternalSupply.Name = "textBox15VExternalSupply";
            this.textBox15VExternalSupply.ReadOnly = true;
            this.textBox15VExternalSupply.Size = new System.Drawing.Size(168, 20);
            this.textBox15VExternalSupply.TabIndex = 31;
            this.toolTip1.SetToolTip(this.textBox15VExternalSupply, "Current loop and turbine water meter power supply.\r\nThermally fused will read <10" +
        "V if there is a wiring loop or meter fault");
            // 
            // label15VExternalSupply
            // 
            this.label15VExternalSupply.ForeColor = System.Drawing.Color.Blue;
            this.label15VExternalSupply.Location = new System.Drawing.Point(176, 16);
            this.label15VExternalSupply.Name = "label15VExternalSupply";
            this.label15VExternalSupply.Size = new System.Drawing.Size(112, 23);
            this.label15VExternalSupply.TabIndex = 30;
            this.label15VExternalSupply.Text = "15V External Supply";
            this.label15VExternalSupply.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.label15VExternalSupply, "Current loop and turbine water meter power supply.\r\nThermally fused will read <10" +
        "V if there is a wiring loop or meter fault");
            // 
            // textBoxInternal25V
            // 
            this.textBoxInternal25V.Location = new System.Drawing.Point(16, 40);
            this.textBoxInternal25V.Name = "textBoxInternal25V";
            this.textBoxInternal25V.ReadOnly = true;
            this.textBoxInternal25V.Size = new System.Drawing.Size(136, 20);
            this.textBoxInternal25V.TabIndex = 45;
            this.toolTip1.SetToolTip(this.textBoxInternal25V, "Internal calibration check Factor required to correct internal 2.5V reference 1" +
        " +/- 0.05");
            // 
            // labelInternal25V
            // 
            this.labelInternal25V.ForeColor = System.Drawing.Color.Blue;
            this.labelInternal25V.Location = new System.Drawing.Point(16, 16);
            this.labelInternal25V.Name = "labelInternal25V";
            this.labelInternal25V.Size = new System.Drawing.Size(80, 23);
            this.labelInternal25V.TabIndex = 44;
            this.labelInternal25V.Text = "Internal 2.5V";
            this.labelInternal25V.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.labelInternal25V, "Internal calibration check Factor required to correct internal 2.5V reference 1" +
        " +/- 0.05");
            // 
            // textBoxRelaySupply12V
            // 
            this.textBoxRelaySupply12V.Location = new System.Drawing.Point(16, 96);
            this.textBoxRelaySupply12V.Name = "textBoxRelaySupply12V";
            this.textBoxRelaySupply12V.ReadOnly = true;
            this.textBoxRelaySupply12V.Size = new System.Drawing.Size(136, 20);
            this.textBoxRelaySupply12V.TabIndex = 33;
            this.toolTip1.SetToolTip(this.textBoxRelaySupply12V, "Ethernet Option & Feed Verify Option");
            // 
            // textBoxACCurrent
            // 
            this.textBoxACCurrent.Location = new System.Drawing.Point(176, 96);
            this.textBoxACCurrent.Name = "textBoxACCurrent";
            this.textBoxACCurrent.ReadOnly = true;
            this.textBoxACCurrent.Size = new System.Drawing.Size(168, 20);
            this.textBoxACCurrent.TabIndex = 21;
            this.toolTip1.SetToolTip(this.textBoxACCurrent, "AC Current is the total controller current including all pumps, valve & solenoid " +
        "current");
            // 
            // labelACCurrent
            // 
            this.labelACCurrent.ForeColor = System.Drawing.Color.Blue;
            this.labelACCurrent.Location = new System.Drawing.Point(176, 72);
            this.labelACCurrent.Name = "labelACCurrent";
            this.labelACCurrent.Size = new System.Drawing.Size(80, 23);
            this.labelACCurrent.TabIndex = 20;
            this.labelACCurrent.Text = "AC Current";
            this.labelACCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.labelACCurrent, "AC Current is the total controller current including all pumps, valve & solenoid " +
        "current");
            // 
            // label12VRelaySupply
            // 
            this.label12VRelaySupply.ForeColor = System.Drawing.Color.Blue;
            this.label12VRelaySupply.Location = new System.Drawing.Point(16, 72);
            this.label12VRelaySupply.Name = "label12VRelaySupply";
            this.label12VRelaySupply.Size = new System.Drawing.Size(136, 23);
            this.label12VRelaySupply.TabIndex = 32;
            this.label12VRelaySupply.Text = "Internal 12V Relay Supply";
            this.label12VRelaySupply.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolTip1.SetToolTip(this.label12VRelaySupply, "Ethernet Option & Feed Verify Option");
            // 
            // tabPageActivityLog
            // 
            this.tabPageActivityLog.Controls.Add(this.dataGridActivityLog);
            this.tabPageActivityLog.Location = new System.Drawing.Point(4, 22);
            this.tabPageActivityLog.Name = "tabPageActivityLog";
            this.tabPageActivityLog.Size = new System.Drawing.Size(648, 454);
            this.tabPageActivityLog.TabIndex = 8;
            this.tabPageActivityLog.Text = "Activity Log";
            // 
            // dataGridActivityLog
            // 
            this.dataGridActivityLog.CaptionForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.dataGridActivityLog.DataMember = "";
            this.dataGridActivityLog.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridActivityLog.HeaderForeColor = System.Drawing.SystemColors.ControlText;
            this.dataGridActivityLog.Location = new System.Drawing.Point(0, 0);
            this.dataGridActivityLog.Name = "dataGridActivityLog";
            this.dataGridActivityLog.ReadOnly = true;
            this.dataGridActivityLog.Size = new System.Drawing.Size(648, 454);
            this.dataGridActivityLog.TabIndex = 0;
            this.dataGridActivityLog.TableStyles.AddRange(new System.Windows.Forms.DataGridTableStyle[] {
            this.dataGridTableStyleActivityLog});
            // 
            // dataGridTableStyleActivityLog
            // 
            this.dataGridTableStyleActivityLog.DataGrid = this.dataGridActivityLog;
            this.dataGridTableStyleActivityLog.ForeColor = System.Drawing.Color.Blue;
            this.dataGridTableStyleActivityLog.GridColumnStyles.AddRange(new System.Windows.Forms.DataGridColumnStyle[] {
            this.dataGridTextBoxColumnUser,
            this.dataGridTextBoxColumnIOName,
            this.dataGridTextBoxColumnActivityDate,
            this.dataGridTextBoxColumnActivity1});
            this.dataGridTableStyleActivityLog.HeaderForeColor = System.Drawing.Color.Blue;
            this.dataGridTableStyleActivityLog.ReadOnly = true;
            this.dataGridTableStyleActivityLog.RowHeadersVisible = false;
            // 
            // dataGridTextBoxColumnUser
            // 
            this.dataGridTextBoxColumnUser.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnUser.Format = "";
            this.dataGridTextBoxColumnUser.FormatInfo = null;
            this.dataGridTextBoxColumnUser.HeaderText = "User";
            this.dataGridTextBoxColumnUser.MappingName = "User";
            this.dataGridTextBoxColumnUser.ReadOnly = true;
            this.dataGridTextBoxColumnUser.Width = 75;
            // 
            // dataGridTextBoxColumnIOName
            // 
            this.dataGridTextBoxColumnIOName.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnIOName.Format = "";
            this.dataGridTextBoxColumnIOName.FormatInfo = null;
            this.dataGridTextBoxColumnIOName.HeaderText = "I/O Name";
            this.dataGridTextBoxColumnIOName.MappingName = "I/O Name";
            this.dataGridTextBoxColumnIOName.ReadOnly = true;
            this.dataGridTextBoxColumnIOName.Width = 150;
            // 
            // dataGridTextBoxColumnActivityDate
            // 
            this.dataGridTextBoxColumnActivityDate.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnActivityDate.Format = "MMMM d, yyyy h:mm tt";
            this.dataGridTextBoxColumnActivityDate.FormatInfo = null;
            this.dataGridTextBoxColumnActivityDate.HeaderText = "Date";
            this.dataGridTextBoxColumnActivityDate.MappingName = "Date";
            this.dataGridTextBoxColumnActivityDate.ReadOnly = true;
            this.dataGridTextBoxColumnActivityDate.Width = 150;
            // 
            // dataGridTextBoxColumnActivity1
            // 
            this.dataGridTextBoxColumnActivity1.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
            this.dataGridTextBoxColumnActivity1.Format = "";
            this.dataGridTextBoxColumnActivity1.FormatInfo = null;
            this.dataGridTextBoxColumnActivity1.HeaderText = "Activity";
            this.dataGridTextBoxColumnActivity1.MappingName = "Activity";
            this.dataGridTextBoxColumnActivity1.ReadOnly = true;
            this.dataGridTextBoxColumnActivity1.Width = 150;
            // 
            // tabPageSaveRestore
            // 
            this.tabPageSaveRestore.Controls.Add(this.groupBoxRestoreFromLocalDisk);
            this.tabPageSaveRestore.Controls.Add(this.groupBoxSaveToLocalDisk);
            this.tabPageSaveRestore.Location = new System.Drawing.Point(4, 22);
            this.tabPageSaveRestore.Name = "tabPageSaveRestore";
            this.tabPageSaveRestore.Size = new System.Drawing.Size(648, 454);
            this.tabPageSaveRestore.TabIndex = 9;
            this.tabPageSaveRestore.Text = "Save/Restore";
            // 
            // groupBoxRestoreFromLocalDisk
            // 
            this.groupBoxRestoreFromLocalDisk.Controls.Add(this.listViewSavedConfigFiles);
            this.groupBoxRestoreFromLocalDisk.Controls.Add(this.buttonRestoreConfiguration);
            this.groupBoxRestoreFromLocalDisk.Location = new System.Drawing.Point(12, 136);
            this.groupBoxRestoreFromLocalDisk.Name = "groupBoxRestoreFromLocalDisk";
            this.groupBoxRestoreFromLocalDisk.Size = new System.Drawing.Size(624, 312);
            this.groupBoxRestoreFromLocalDisk.TabIndex = 0;
            this.groupBoxRestoreFromLocalDisk.TabStop = false;
            this.groupBoxRestoreFromLocalDisk.Text = "Restore Controller Configuration";
            // 
            // listViewSavedConfigFiles
            // 
            this.listViewSavedConfigFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderName,
            this.columnHeaderDescription,
            this.columnHeaderFirmwareVersion,
            this.columnHeaderDateCreated,
            this.columnHeaderFullPath});
            this.listViewSavedConfigFiles.Dock = System.Windows.Forms.DockStyle.Top;
            this.listViewSavedConfigFiles.ForeColor = System.Drawing.Color.Blue;
            this.listViewSavedConfigFiles.FullRowSelect = true;
            this.listViewSavedConfigFiles.GridLines = true;
            this.listViewSavedConfigFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewSavedConfigFiles.Location = new System.Drawing.Point(3, 16);
            this.listViewSavedConfigFiles.MultiSelect = false;
            this.listViewSavedConfigFiles.Name = "listViewSavedConfigFiles";
            this.listViewSavedConfigFiles.Size = new System.Drawing.Size(618, 256);
            this.listViewSavedConfigFiles.SmallImageList = this.imageList16x16;
            this.listViewSavedConfigFiles.TabIndex = 6;
            this.listViewSavedConfigFiles.UseCompatibleStateImageBehavior = false;
            this.listViewSavedConfigFiles.View = System.Windows.Forms.View.Details;
            this.listViewSavedConfigFiles.SelectedIndexChanged += new System.EventHandler(this.listViewSavedConfigFiles_SelectedIndexChanged);
            // 
            // columnHeaderName
            // 
            this.columnHeaderName.Text = "Name";
            this.columnHeaderName.Width = 144;
            // 
            // columnHeaderDescription
            // 
            this.columnHeaderDescription.Text = "Description";
            this.columnHeaderDescription.Width = 259;
            // 
            // columnHeaderFirmwareVersion
            // 
            this.columnHeaderFirmwareVersion.Text = "Firmware Version";
            this.columnHeaderFirmwareVersion.Width = 108;
            // 
            // columnHeaderDateCreated
            // 
            this.columnHeaderDateCreated.Text = "Date Created";
            this.columnHeaderDateCreated.Width = 156;
            // 
            // columnHeaderFullPath
            // 
            this.columnHeaderFullPath.Text = "Path";
            this.columnHeaderFullPath.Width = 120;
            // 
            // imageList16x16
            // 
            this.imageList16x16.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList16x16.ImageStream")));
            // Placeholder art: the .resx holds no ImageStream, so the list gets 3 blank images.
            for (int i = 0; i < 3; i++) this.imageList16x16.Images.Add(new System.Drawing.Bitmap(16, 16));
            this.imageList16x16.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList16x16.Images.SetKeyName(0, "");
            this.imageList16x16.Images.SetKeyName(1, "");
            this.imageList16x16.Images.SetKeyName(2, "");
            // 
            // buttonRestoreConfiguration
            // 
            this.buttonRestoreConfiguration.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonRestoreConfiguration.Enabled = false;
            this.buttonRestoreConfiguration.Location = new System.Drawing.Point(424, 280);
            this.buttonRestoreConfiguration.Name = "buttonRestoreConfiguration";
            this.buttonRestoreConfiguration.Size = new System.Drawing.Size(192, 23);
            this.buttonRestoreConfiguration.TabIndex = 5;
            this.buttonRestoreConfiguration.Text = "Restore Controller Configuration...";
            this.buttonRestoreConfiguration.Click += new System.EventHandler(this.buttonRestoreConfiguration_Click);
            // 
            // groupBoxSaveToLocalDisk
            // 
            this.groupBoxSaveToLocalDisk.Controls.Add(this.buttonSaveConfiguration);
            this.groupBoxSaveToLocalDisk.Controls.Add(this.label2);
            this.groupBoxSaveToLocalDisk.Controls.Add(this.label1);
            this.groupBoxSaveToLocalDisk.Controls.Add(this.textBoxConfigurationDescription);
            this.groupBoxSaveToLocalDisk.Controls.Add(this.textBoxConfigurationName);
            this.groupBoxSaveToLocalDisk.Location = new System.Drawing.Point(12, 8);
            this.groupBoxSaveToLocalDisk.Name = "groupBoxSaveToLocalDisk";
            this.groupBoxSaveToLocalDisk.Size = new System.Drawing.Size(624, 112);
            this.groupBoxSaveToLocalDisk.TabIndex = 2;
            this.groupBoxSaveToLocalDisk.TabStop = false;
            this.groupBoxSaveToLocalDisk.Text = "Save Controller Configuration";
            // 
            // buttonSaveConfiguration
            // 
            this.buttonSaveConfiguration.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonSaveConfiguration.Enabled = false;
            this.buttonSaveConfiguration.Location = new System.Drawing.Point(424, 80);
            this.buttonSaveConfiguration.Name = "buttonSaveConfiguration";
            this.buttonSaveConfiguration.Size = new System.Drawing.Size(192, 23);
            this.buttonSaveConfiguration.TabIndex = 4;
            this.buttonSaveConfiguration.Text = "Save Controller Configuration...";
            this.buttonSaveConfiguration.Click += new System.EventHandler(this.buttonSaveConfiguration_Click);
            // 
            // label2
            // 
            this.label2.ForeColor = System.Drawing.Color.Blue;
            this.label2.Location = new System.Drawing.Point(224, 24);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 23);
            this.label2.TabIndex = 3;
            this.label2.Text = "Description";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label1
            // 
            this.label1.ForeColor = System.Drawing.Color.Blue;
            this.label1.Location = new System.Drawing.Point(16, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(40, 23);
            this.label1.TabIndex = 2;
            this.label1.Text = "Name";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxConfigurationDescription
            // 
            this.textBoxConfigurationDescription.Location = new System.Drawing.Point(224, 48);
            this.textBoxConfigurationDescription.MaxLength = 100;
            this.textBoxConfigurationDescription.Name = "textBoxConfigurationDescription";
            this.textBoxConfigurationDescription.Size = new System.Drawing.Size(360, 20);
            this.textBoxConfigurationDescription.TabIndex = 1;
            this.textBoxConfigurationDescription.TextChanged += new System.EventHandler(this.textBoxConfiguration_TextChanged);
            this.textBoxConfigurationDescription.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxConfiguration_Validating);
            // 
            // textBoxConfigurationName
            // 
            this.textBoxConfigurationName.Location = new System.Drawing.Point(16, 48);
            this.textBoxConfigurationName.MaxLength = 35;
            this.textBoxConfigurationName.Name = "textBoxConfigurationName";
            this.textBoxConfigurationName.Size = new System.Drawing.Size(168, 20);
            this.textBoxConfigurationName.TabIndex = 0;
            this.textBoxConfigurationName.TextChanged += new System.EventHandler(this.textBoxConfiguration_TextChanged);
            this.textBoxConfigurationName.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxConfiguration_Validating);
            // 
            // tabPageAlarmDialOut
            // 
            this.tabPageAlarmDialOut.Controls.Add(this.groupBoxDialOut4);
            this.tabPageAlarmDialOut.Controls.Add(this.groupBoxDialOut3);
            this.tabPageAlarmDialOut.Controls.Add(this.groupBoxDialOut2);
            this.tabPageAlarmDialOut.Controls.Add(this.groupBoxDialOut1);
            this.tabPageAlarmDialOut.Location = new System.Drawing.Point(4, 22);
            this.tabPageAlarmDialOut.Name = "tabPageAlarmDialOut";
            this.tabPageAlarmDialOut.Size = new System.Drawing.Size(648, 454);
            this.tabPageAlarmDialOut.TabIndex = 7;
            this.tabPageAlarmDialOut.Text = "Alarm Dial-Out";
            // 
            // groupBoxDialOut4
            // 
            this.groupBoxDialOut4.Controls.Add(this.pictureBoxPhoneAndModem4);
            this.groupBoxDialOut4.Controls.Add(this.groupBoxPagerInfo4);
            this.groupBoxDialOut4.Controls.Add(this.labelDialOutType4);
            this.groupBoxDialOut4.Controls.Add(this.comboBoxDialOut4Type);
            this.groupBoxDialOut4.Controls.Add(this.textBoxDialOut4Number);
            this.groupBoxDialOut4.Controls.Add(this.labelPagerNumber4);
            this.groupBoxDialOut4.Location = new System.Drawing.Point(8, 344);
            this.groupBoxDialOut4.Name = "groupBoxDialOut4";
            this.groupBoxDialOut4.Size = new System.Drawing.Size(632, 104);
            this.groupBoxDialOut4.TabIndex = 3;
            this.groupBoxDialOut4.TabStop = false;
            this.groupBoxDialOut4.Text = "Dial-Out #4";
            // 
            // pictureBoxPhoneAndModem4
            // 
            this.pictureBoxPhoneAndModem4.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxPhoneAndModem4.Image")));
            this.pictureBoxPhoneAndModem4.Location = new System.Drawing.Point(32, 32);
            this.pictureBoxPhoneAndModem4.Name = "pictureBoxPhoneAndModem4";
            this.pictureBoxPhoneAndModem4.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxPhoneAndModem4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxPhoneAndModem4.TabIndex = 16;
            this.pictureBoxPhoneAndModem4.TabStop = false;
            // 
            // groupBoxPagerInfo4
            // 
            this.groupBoxPagerInfo4.Controls.Add(this.labelPagerDelaySeconds4);
            this.groupBoxPagerInfo4.Controls.Add(this.numericUpDownPagerDelay4);
            this.groupBoxPagerInfo4.Controls.Add(this.labelPagerDelay4);
            this.groupBoxPagerInfo4.Controls.Add(this.numericUpDownPagerMessage4);
            this.groupBoxPagerInfo4.Controls.Add(this.labelPagerMessage4);
            this.groupBoxPagerInfo4.Location = new System.Drawing.Point(336, 16);
            this.groupBoxPagerInfo4.Name = "groupBoxPagerInfo4";
            this.groupBoxPagerInfo4.Size = new System.Drawing.Size(192, 80);
            this.groupBoxPagerInfo4.TabIndex = 13;
            this.groupBoxPagerInfo4.TabStop = false;
            this.groupBoxPagerInfo4.Text = "Pager Info";
            // 
            // labelPagerDelaySeconds4
            // 
            this.labelPagerDelaySeconds4.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelaySeconds4.Location = new System.Drawing.Point(136, 16);
            this.labelPagerDelaySeconds4.Name = "labelPagerDelaySeconds4";
            this.labelPagerDelaySeconds4.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelaySeconds4.TabIndex = 7;
            this.labelPagerDelaySeconds4.Text = "seconds";
            this.labelPagerDelaySeconds4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerDelay4
            // 
            this.numericUpDownPagerDelay4.Location = new System.Drawing.Point(80, 16);
            this.numericUpDownPagerDelay4.Maximum = new decimal(new int[] {
            120,
            0,
            0,
            0});
            this.numericUpDownPagerDelay4.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay4.Name = "numericUpDownPagerDelay4";
            this.numericUpDownPagerDelay4.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerDelay4.TabIndex = 6;
            this.numericUpDownPagerDelay4.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay4.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerDelay4.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerDelay4
            // 
            this.labelPagerDelay4.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelay4.Location = new System.Drawing.Point(16, 16);
            this.labelPagerDelay4.Name = "labelPagerDelay4";
            this.labelPagerDelay4.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelay4.TabIndex = 5;
            this.labelPagerDelay4.Text = "Delay";
            this.labelPagerDelay4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerMessage4
            // 
            this.numericUpDownPagerMessage4.Location = new System.Drawing.Point(80, 48);
            this.numericUpDownPagerMessage4.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.numericUpDownPagerMessage4.Minimum = new decimal(new int[] {
            999,
            0,
            0,
            -2147483648});
            this.numericUpDownPagerMessage4.Name = "numericUpDownPagerMessage4";
            this.numericUpDownPagerMessage4.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerMessage4.TabIndex = 4;
            this.numericUpDownPagerMessage4.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerMessage4.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerMessage4
            // 
            this.labelPagerMessage4.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerMessage4.Location = new System.Drawing.Point(16, 48);
            this.labelPagerMessage4.Name = "labelPagerMessage4";
            this.labelPagerMessage4.Size = new System.Drawing.Size(64, 23);
            this.labelPagerMessage4.TabIndex = 3;
            this.labelPagerMessage4.Text = "Message";
            this.labelPagerMessage4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelDialOutType4
            // 
            this.labelDialOutType4.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOutType4.Location = new System.Drawing.Point(160, 8);
            this.labelDialOutType4.Name = "labelDialOutType4";
            this.labelDialOutType4.Size = new System.Drawing.Size(100, 23);
            this.labelDialOutType4.TabIndex = 12;
            this.labelDialOutType4.Text = "Dial-Out Type";
            this.labelDialOutType4.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // comboBoxDialOut4Type
            // 
            this.comboBoxDialOut4Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDialOut4Type.Items.AddRange(new object[] {
            "Pager",
            "Phone"});
            this.comboBoxDialOut4Type.Location = new System.Drawing.Point(160, 32);
            this.comboBoxDialOut4Type.Name = "comboBoxDialOut4Type";
            this.comboBoxDialOut4Type.Size = new System.Drawing.Size(128, 21);
            this.comboBoxDialOut4Type.TabIndex = 11;
            this.comboBoxDialOut4Type.SelectedIndexChanged += new System.EventHandler(this.OnDialOutTypeGroupBoxChange);
            this.comboBoxDialOut4Type.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // textBoxDialOut4Number
            // 
            this.textBoxDialOut4Number.Location = new System.Drawing.Point(160, 72);
            this.textBoxDialOut4Number.MaxLength = 20;
            this.textBoxDialOut4Number.Name = "textBoxDialOut4Number";
            this.textBoxDialOut4Number.Size = new System.Drawing.Size(128, 20);
            this.textBoxDialOut4Number.TabIndex = 2;
            this.textBoxDialOut4Number.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxDialOut4Number.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxDialOutNumber_Validating);
            // 
            // labelPagerNumber4
            // 
            this.labelPagerNumber4.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerNumber4.Location = new System.Drawing.Point(160, 48);
            this.labelPagerNumber4.Name = "labelPagerNumber4";
            this.labelPagerNumber4.Size = new System.Drawing.Size(120, 23);
            this.labelPagerNumber4.TabIndex = 1;
            this.labelPagerNumber4.Text = "Number";
            this.labelPagerNumber4.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // groupBoxDialOut3
            // 
            this.groupBoxDialOut3.Controls.Add(this.pictureBoxPhoneAndModem3);
            this.groupBoxDialOut3.Controls.Add(this.groupBoxPagerInfo3);
            this.groupBoxDialOut3.Controls.Add(this.labelDialOutType3);
            this.groupBoxDialOut3.Controls.Add(this.comboBoxDialOut3Type);
            this.groupBoxDialOut3.Controls.Add(this.textBoxDialOut3Number);
            this.groupBoxDialOut3.Controls.Add(this.labelDialOut3Number);
            this.groupBoxDialOut3.Location = new System.Drawing.Point(8, 232);
            this.groupBoxDialOut3.Name = "groupBoxDialOut3";
            this.groupBoxDialOut3.Size = new System.Drawing.Size(632, 104);
            this.groupBoxDialOut3.TabIndex = 2;
            this.groupBoxDialOut3.TabStop = false;
            this.groupBoxDialOut3.Text = "Dial-Out #3";
            // 
            // pictureBoxPhoneAndModem3
            // 
            this.pictureBoxPhoneAndModem3.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxPhoneAndModem3.Image")));
            this.pictureBoxPhoneAndModem3.Location = new System.Drawing.Point(32, 32);
            this.pictureBoxPhoneAndModem3.Name = "pictureBoxPhoneAndModem3";
            this.pictureBoxPhoneAndModem3.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxPhoneAndModem3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxPhoneAndModem3.TabIndex = 16;
            this.pictureBoxPhoneAndModem3.TabStop = false;
            // 
            // groupBoxPagerInfo3
            // 
            this.groupBoxPagerInfo3.Controls.Add(this.labelPagerDelaySeconds3);
            this.groupBoxPagerInfo3.Controls.Add(this.numericUpDownPagerDelay3);
            this.groupBoxPagerInfo3.Controls.Add(this.labelPagerDelay3);
            this.groupBoxPagerInfo3.Controls.Add(this.numericUpDownPagerMessage3);
            this.groupBoxPagerInfo3.Controls.Add(this.labelPagerMessage3);
            this.groupBoxPagerInfo3.Location = new System.Drawing.Point(336, 16);
            this.groupBoxPagerInfo3.Name = "groupBoxPagerInfo3";
            this.groupBoxPagerInfo3.Size = new System.Drawing.Size(192, 80);
            this.groupBoxPagerInfo3.TabIndex = 13;
            this.groupBoxPagerInfo3.TabStop = false;
            this.groupBoxPagerInfo3.Text = "Pager Info";
            // 
            // labelPagerDelaySeconds3
            // 
            this.labelPagerDelaySeconds3.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelaySeconds3.Location = new System.Drawing.Point(136, 16);
            this.labelPagerDelaySeconds3.Name = "labelPagerDelaySeconds3";
            this.labelPagerDelaySeconds3.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelaySeconds3.TabIndex = 7;
            this.labelPagerDelaySeconds3.Text = "seconds";
            this.labelPagerDelaySeconds3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerDelay3
            // 
            this.numericUpDownPagerDelay3.Location = new System.Drawing.Point(80, 16);
            this.numericUpDownPagerDelay3.Maximum = new decimal(new int[] {
            120,
            0,
            0,
            0});
            this.numericUpDownPagerDelay3.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay3.Name = "numericUpDownPagerDelay3";
            this.numericUpDownPagerDelay3.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerDelay3.TabIndex = 6;
            this.numericUpDownPagerDelay3.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay3.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerDelay3.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerDelay3
            // 
            this.labelPagerDelay3.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelay3.Location = new System.Drawing.Point(16, 16);
            this.labelPagerDelay3.Name = "labelPagerDelay3";
            this.labelPagerDelay3.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelay3.TabIndex = 5;
            this.labelPagerDelay3.Text = "Delay";
            this.labelPagerDelay3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerMessage3
            // 
            this.numericUpDownPagerMessage3.Location = new System.Drawing.Point(80, 48);
            this.numericUpDownPagerMessage3.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.numericUpDownPagerMessage3.Minimum = new decimal(new int[] {
            999,
            0,
            0,
            -2147483648});
            this.numericUpDownPagerMessage3.Name = "numericUpDownPagerMessage3";
            this.numericUpDownPagerMessage3.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerMessage3.TabIndex = 4;
            this.numericUpDownPagerMessage3.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerMessage3.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerMessage3
            // 
            this.labelPagerMessage3.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerMessage3.Location = new System.Drawing.Point(16, 48);
            this.labelPagerMessage3.Name = "labelPagerMessage3";
            this.labelPagerMessage3.Size = new System.Drawing.Size(64, 23);
            this.labelPagerMessage3.TabIndex = 3;
            this.labelPagerMessage3.Text = "Message";
            this.labelPagerMessage3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelDialOutType3
            // 
            this.labelDialOutType3.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOutType3.Location = new System.Drawing.Point(160, 8);
            this.labelDialOutType3.Name = "labelDialOutType3";
            this.labelDialOutType3.Size = new System.Drawing.Size(100, 23);
            this.labelDialOutType3.TabIndex = 12;
            this.labelDialOutType3.Text = "Dial-Out Type";
            this.labelDialOutType3.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // comboBoxDialOut3Type
            // 
            this.comboBoxDialOut3Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDialOut3Type.Items.AddRange(new object[] {
            "Pager",
            "Phone"});
            this.comboBoxDialOut3Type.Location = new System.Drawing.Point(160, 32);
            this.comboBoxDialOut3Type.Name = "comboBoxDialOut3Type";
            this.comboBoxDialOut3Type.Size = new System.Drawing.Size(128, 21);
            this.comboBoxDialOut3Type.TabIndex = 11;
            this.comboBoxDialOut3Type.SelectedIndexChanged += new System.EventHandler(this.OnDialOutTypeGroupBoxChange);
            this.comboBoxDialOut3Type.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // textBoxDialOut3Number
            // 
            this.textBoxDialOut3Number.Location = new System.Drawing.Point(160, 72);
            this.textBoxDialOut3Number.MaxLength = 20;
            this.textBoxDialOut3Number.Name = "textBoxDialOut3Number";
            this.textBoxDialOut3Number.Size = new System.Drawing.Size(128, 20);
            this.textBoxDialOut3Number.TabIndex = 2;
            this.textBoxDialOut3Number.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxDialOut3Number.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxDialOutNumber_Validating);
            // 
            // labelDialOut3Number
            // 
            this.labelDialOut3Number.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOut3Number.Location = new System.Drawing.Point(160, 48);
            this.labelDialOut3Number.Name = "labelDialOut3Number";
            this.labelDialOut3Number.Size = new System.Drawing.Size(120, 23);
            this.labelDialOut3Number.TabIndex = 1;
            this.labelDialOut3Number.Text = "Number";
            this.labelDialOut3Number.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // groupBoxDialOut2
            // 
            this.groupBoxDialOut2.Controls.Add(this.pictureBoxPhoneAndModem2);
            this.groupBoxDialOut2.Controls.Add(this.groupBoxPagerInfo2);
            this.groupBoxDialOut2.Controls.Add(this.labelDialOutType2);
            this.groupBoxDialOut2.Controls.Add(this.comboBoxDialOut2Type);
            this.groupBoxDialOut2.Controls.Add(this.textBoxDialOut2Number);
            this.groupBoxDialOut2.Controls.Add(this.labelDialOut2Number);
            this.groupBoxDialOut2.Location = new System.Drawing.Point(8, 120);
            this.groupBoxDialOut2.Name = "groupBoxDialOut2";
            this.groupBoxDialOut2.Size = new System.Drawing.Size(632, 104);
            this.groupBoxDialOut2.TabIndex = 1;
            this.groupBoxDialOut2.TabStop = false;
            this.groupBoxDialOut2.Text = "Dial-Out #2";
            // 
            // pictureBoxPhoneAndModem2
            // 
            this.pictureBoxPhoneAndModem2.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxPhoneAndModem2.Image")));
            this.pictureBoxPhoneAndModem2.Location = new System.Drawing.Point(32, 32);
            this.pictureBoxPhoneAndModem2.Name = "pictureBoxPhoneAndModem2";
            this.pictureBoxPhoneAndModem2.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxPhoneAndModem2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxPhoneAndModem2.TabIndex = 15;
            this.pictureBoxPhoneAndModem2.TabStop = false;
            // 
            // groupBoxPagerInfo2
            // 
            this.groupBoxPagerInfo2.Controls.Add(this.labelPagerDelaySeconds2);
            this.groupBoxPagerInfo2.Controls.Add(this.numericUpDownPagerDelay2);
            this.groupBoxPagerInfo2.Controls.Add(this.labelPagerDelay2);
            this.groupBoxPagerInfo2.Controls.Add(this.numericUpDownPagerMessage2);
            this.groupBoxPagerInfo2.Controls.Add(this.labelPagerMessage2);
            this.groupBoxPagerInfo2.Location = new System.Drawing.Point(336, 16);
            this.groupBoxPagerInfo2.Name = "groupBoxPagerInfo2";
            this.groupBoxPagerInfo2.Size = new System.Drawing.Size(192, 80);
            this.groupBoxPagerInfo2.TabIndex = 13;
            this.groupBoxPagerInfo2.TabStop = false;
            this.groupBoxPagerInfo2.Text = "Pager Info";
            // 
            // labelPagerDelaySeconds2
            // 
            this.labelPagerDelaySeconds2.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelaySeconds2.Location = new System.Drawing.Point(136, 16);
            this.labelPagerDelaySeconds2.Name = "labelPagerDelaySeconds2";
            this.labelPagerDelaySeconds2.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelaySeconds2.TabIndex = 7;
            this.labelPagerDelaySeconds2.Text = "seconds";
            this.labelPagerDelaySeconds2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerDelay2
            // 
            this.numericUpDownPagerDelay2.Location = new System.Drawing.Point(80, 16);
            this.numericUpDownPagerDelay2.Maximum = new decimal(new int[] {
            120,
            0,
            0,
            0});
            this.numericUpDownPagerDelay2.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay2.Name = "numericUpDownPagerDelay2";
            this.numericUpDownPagerDelay2.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerDelay2.TabIndex = 6;
            this.numericUpDownPagerDelay2.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay2.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerDelay2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerDelay2
            // 
            this.labelPagerDelay2.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelay2.Location = new System.Drawing.Point(16, 16);
            this.labelPagerDelay2.Name = "labelPagerDelay2";
            this.labelPagerDelay2.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelay2.TabIndex = 5;
            this.labelPagerDelay2.Text = "Delay";
            this.labelPagerDelay2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerMessage2
            // 
            this.numericUpDownPagerMessage2.Location = new System.Drawing.Point(80, 48);
            this.numericUpDownPagerMessage2.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.numericUpDownPagerMessage2.Minimum = new decimal(new int[] {
            999,
            0,
            0,
            -2147483648});
            this.numericUpDownPagerMessage2.Name = "numericUpDownPagerMessage2";
            this.numericUpDownPagerMessage2.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerMessage2.TabIndex = 4;
            this.numericUpDownPagerMessage2.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerMessage2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerMessage2
            // 
            this.labelPagerMessage2.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerMessage2.Location = new System.Drawing.Point(16, 48);
            this.labelPagerMessage2.Name = "labelPagerMessage2";
            this.labelPagerMessage2.Size = new System.Drawing.Size(64, 23);
            this.labelPagerMessage2.TabIndex = 3;
            this.labelPagerMessage2.Text = "Message";
            this.labelPagerMessage2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelDialOutType2
            // 
            this.labelDialOutType2.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOutType2.Location = new System.Drawing.Point(160, 8);
            this.labelDialOutType2.Name = "labelDialOutType2";
            this.labelDialOutType2.Size = new System.Drawing.Size(100, 23);
            this.labelDialOutType2.TabIndex = 12;
            this.labelDialOutType2.Text = "Dial-Out Type";
            this.labelDialOutType2.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // comboBoxDialOut2Type
            // 
            this.comboBoxDialOut2Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDialOut2Type.Items.AddRange(new object[] {
            "Pager",
            "Phone"});
            this.comboBoxDialOut2Type.Location = new System.Drawing.Point(160, 32);
            this.comboBoxDialOut2Type.Name = "comboBoxDialOut2Type";
            this.comboBoxDialOut2Type.Size = new System.Drawing.Size(128, 21);
            this.comboBoxDialOut2Type.TabIndex = 11;
            this.comboBoxDialOut2Type.SelectedIndexChanged += new System.EventHandler(this.OnDialOutTypeGroupBoxChange);
            // 
            // textBoxDialOut2Number
            // 
            this.textBoxDialOut2Number.Location = new System.Drawing.Point(160, 72);
            this.textBoxDialOut2Number.MaxLength = 20;
            this.textBoxDialOut2Number.Name = "textBoxDialOut2Number";
            this.textBoxDialOut2Number.Size = new System.Drawing.Size(128, 20);
            this.textBoxDialOut2Number.TabIndex = 2;
            this.textBoxDialOut2Number.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxDialOut2Number.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxDialOutNumber_Validating);
            // 
            // labelDialOut2Number
            // 
            this.labelDialOut2Number.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOut2Number.Location = new System.Drawing.Point(160, 48);
            this.labelDialOut2Number.Name = "labelDialOut2Number";
            this.labelDialOut2Number.Size = new System.Drawing.Size(120, 23);
            this.labelDialOut2Number.TabIndex = 1;
            this.labelDialOut2Number.Text = "Number";
            this.labelDialOut2Number.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // groupBoxDialOut1
            // 
            this.groupBoxDialOut1.Controls.Add(this.pictureBoxPhoneAndModem1);
            this.groupBoxDialOut1.Controls.Add(this.groupBoxPagerInfo1);
            this.groupBoxDialOut1.Controls.Add(this.labelDialOut1Type);
            this.groupBoxDialOut1.Controls.Add(this.comboBoxDialOut1Type);
            this.groupBoxDialOut1.Controls.Add(this.textBoxDialOut1Number);
            this.groupBoxDialOut1.Controls.Add(this.labelDialOut1Number);
            this.groupBoxDialOut1.Location = new System.Drawing.Point(8, 8);
            this.groupBoxDialOut1.Name = "groupBoxDialOut1";
            this.groupBoxDialOut1.Size = new System.Drawing.Size(632, 104);
            this.groupBoxDialOut1.TabIndex = 0;
            this.groupBoxDialOut1.TabStop = false;
            this.groupBoxDialOut1.Text = "Dial-Out #1";
            // 
            // pictureBoxPhoneAndModem1
            // 
            this.pictureBoxPhoneAndModem1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxPhoneAndModem1.Image")));
            this.pictureBoxPhoneAndModem1.Location = new System.Drawing.Point(32, 32);
            this.pictureBoxPhoneAndModem1.Name = "pictureBoxPhoneAndModem1";
            this.pictureBoxPhoneAndModem1.Size = new System.Drawing.Size(48, 48);
            this.pictureBoxPhoneAndModem1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBoxPhoneAndModem1.TabIndex = 14;
            this.pictureBoxPhoneAndModem1.TabStop = false;
            // 
            // groupBoxPagerInfo1
            // 
            this.groupBoxPagerInfo1.Controls.Add(this.labelPagerDelaySeconds1);
            this.groupBoxPagerInfo1.Controls.Add(this.numericUpDownPagerDelay1);
            this.groupBoxPagerInfo1.Controls.Add(this.labelPagerDelay1);
            this.groupBoxPagerInfo1.Controls.Add(this.numericUpDownPagerMessage1);
            this.groupBoxPagerInfo1.Controls.Add(this.labelPagerMessage1);
            this.groupBoxPagerInfo1.Location = new System.Drawing.Point(336, 16);
            this.groupBoxPagerInfo1.Name = "groupBoxPagerInfo1";
            this.groupBoxPagerInfo1.Size = new System.Drawing.Size(192, 80);
            this.groupBoxPagerInfo1.TabIndex = 13;
            this.groupBoxPagerInfo1.TabStop = false;
            this.groupBoxPagerInfo1.Text = "Pager Info";
            // 
            // labelPagerDelaySeconds1
            // 
            this.labelPagerDelaySeconds1.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelaySeconds1.Location = new System.Drawing.Point(136, 16);
            this.labelPagerDelaySeconds1.Name = "labelPagerDelaySeconds1";
            this.labelPagerDelaySeconds1.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelaySeconds1.TabIndex = 7;
            this.labelPagerDelaySeconds1.Text = "seconds";
            this.labelPagerDelaySeconds1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerDelay1
            // 
            this.numericUpDownPagerDelay1.Location = new System.Drawing.Point(80, 16);
            this.numericUpDownPagerDelay1.Maximum = new decimal(new int[] {
            120,
            0,
            0,
            0});
            this.numericUpDownPagerDelay1.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay1.Name = "numericUpDownPagerDelay1";
            this.numericUpDownPagerDelay1.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerDelay1.TabIndex = 6;
            this.numericUpDownPagerDelay1.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownPagerDelay1.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerDelay1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerDelay1
            // 
            this.labelPagerDelay1.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerDelay1.Location = new System.Drawing.Point(16, 16);
            this.labelPagerDelay1.Name = "labelPagerDelay1";
            this.labelPagerDelay1.Size = new System.Drawing.Size(48, 23);
            this.labelPagerDelay1.TabIndex = 5;
            this.labelPagerDelay1.Text = "Delay";
            this.labelPagerDelay1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownPagerMessage1
            // 
            this.numericUpDownPagerMessage1.Location = new System.Drawing.Point(80, 48);
            this.numericUpDownPagerMessage1.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.numericUpDownPagerMessage1.Minimum = new decimal(new int[] {
            999,
            0,
            0,
            -2147483648});
            this.numericUpDownPagerMessage1.Name = "numericUpDownPagerMessage1";
            this.numericUpDownPagerMessage1.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownPagerMessage1.TabIndex = 4;
            this.numericUpDownPagerMessage1.Value = new decimal(new int[] {
            2,
            0,
            0,
            0});
            this.numericUpDownPagerMessage1.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownPagerMessage1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelPagerMessage1
            // 
            this.labelPagerMessage1.ForeColor = System.Drawing.Color.Blue;
            this.labelPagerMessage1.Location = new System.Drawing.Point(16, 48);
            this.labelPagerMessage1.Name = "labelPagerMessage1";
            this.labelPagerMessage1.Size = new System.Drawing.Size(64, 23);
            this.labelPagerMessage1.TabIndex = 3;
            this.labelPagerMessage1.Text = "Message";
            this.labelPagerMessage1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelDialOut1Type
            // 
            this.labelDialOut1Type.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOut1Type.Location = new System.Drawing.Point(160, 8);
            this.labelDialOut1Type.Name = "labelDialOut1Type";
            this.labelDialOut1Type.Size = new System.Drawing.Size(100, 23);
            this.labelDialOut1Type.TabIndex = 12;
            this.labelDialOut1Type.Text = "Dial-Out Type";
            this.labelDialOut1Type.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // comboBoxDialOut1Type
            // 
            this.comboBoxDialOut1Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDialOut1Type.Items.AddRange(new object[] {
            "Pager",
            "Phone"});
            this.comboBoxDialOut1Type.Location = new System.Drawing.Point(160, 32);
            this.comboBoxDialOut1Type.Name = "comboBoxDialOut1Type";
            this.comboBoxDialOut1Type.Size = new System.Drawing.Size(128, 21);
            this.comboBoxDialOut1Type.TabIndex = 11;
            this.comboBoxDialOut1Type.Tag = "";
            this.comboBoxDialOut1Type.SelectedIndexChanged += new System.EventHandler(this.OnDialOutTypeGroupBoxChange);
            // 
            // textBoxDialOut1Number
            // 
            this.textBoxDialOut1Number.Location = new System.Drawing.Point(160, 72);
            this.textBoxDialOut1Number.MaxLength = 20;
            this.textBoxDialOut1Number.Name = "textBoxDialOut1Number";
            this.textBoxDialOut1Number.Size = new System.Drawing.Size(128, 20);
            this.textBoxDialOut1Number.TabIndex = 2;
            this.textBoxDialOut1Number.TextChanged += new System.EventHandler(this.EnableApplyButton);
            this.textBoxDialOut1Number.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxDialOutNumber_Validating);
            // 
            // labelDialOut1Number
            // 
            this.labelDialOut1Number.ForeColor = System.Drawing.Color.Blue;
            this.labelDialOut1Number.Location = new System.Drawing.Point(160, 56);
            this.labelDialOut1Number.Name = "labelDialOut1Number";
            this.labelDialOut1Number.Size = new System.Drawing.Size(120, 16);
            this.labelDialOut1Number.TabIndex = 1;
            this.labelDialOut1Number.Text = "Number";
            this.labelDialOut1Number.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // tabPageCommunication
            // 
            this.tabPageCommunication.Controls.Add(this.groupBoxCommunicationModem);
            this.tabPageCommunication.Controls.Add(this.groupBoxTCPIP);
            this.tabPageCommunication.Location = new System.Drawing.Point(4, 22);
            this.tabPageCommunication.Name = "tabPageCommunication";
            this.tabPageCommunication.Size = new System.Drawing.Size(648, 454);
            this.tabPageCommunication.TabIndex = 6;
            this.tabPageCommunication.Text = "Communication";
            // 
            // groupBoxCommunicationModem
            // 
            this.groupBoxCommunicationModem.Controls.Add(this.labelModemRingcountRings);
            this.groupBoxCommunicationModem.Controls.Add(this.numericUpDownModemRingcount);
            this.groupBoxCommunicationModem.Controls.Add(this.textBoxModemInitString);
            this.groupBoxCommunicationModem.Controls.Add(this.labelModemInitString);
            this.groupBoxCommunicationModem.Controls.Add(this.labelModemRingcount);
            this.groupBoxCommunicationModem.Location = new System.Drawing.Point(8, 8);
            this.groupBoxCommunicationModem.Name = "groupBoxCommunicationModem";
            this.groupBoxCommunicationModem.Size = new System.Drawing.Size(632, 96);
            this.groupBoxCommunicationModem.TabIndex = 20;
            this.groupBoxCommunicationModem.TabStop = false;
            this.groupBoxCommunicationModem.Text = "Modem";
            // 
            // labelModemRingcountRings
            // 
            this.labelModemRingcountRings.ForeColor = System.Drawing.Color.Blue;
            this.labelModemRingcountRings.Location = new System.Drawing.Point(192, 16);
            this.labelModemRingcountRings.Name = "labelModemRingcountRings";
            this.labelModemRingcountRings.Size = new System.Drawing.Size(32, 23);
            this.labelModemRingcountRings.TabIndex = 17;
            this.labelModemRingcountRings.Text = "rings";
            this.labelModemRingcountRings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericUpDownModemRingcount
            // 
            this.numericUpDownModemRingcount.Location = new System.Drawing.Point(144, 17);
            this.numericUpDownModemRingcount.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numericUpDownModemRingcount.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownModemRingcount.Name = "numericUpDownModemRingcount";
            this.numericUpDownModemRingcount.Size = new System.Drawing.Size(40, 20);
            this.numericUpDownModemRingcount.TabIndex = 16;
            this.numericUpDownModemRingcount.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownModemRingcount.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownModemRingcount.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // textBoxModemInitString
            // 
            this.textBoxModemInitString.Location = new System.Drawing.Point(16, 64);
            this.textBoxModemInitString.MaxLength = 17;
            this.textBoxModemInitString.Name = "textBoxModemInitString";
            this.textBoxModemInitString.Size = new System.Drawing.Size(104, 20);
            this.textBoxModemInitString.TabIndex = 9;
            this.textBoxModemInitString.Text = "AT";
            this.textBoxModemInitString.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // labelModemInitString
            // 
            this.labelModemInitString.ForeColor = System.Drawing.Color.Blue;
            this.labelModemInitString.Location = new System.Drawing.Point(16, 40);
            this.labelModemInitString.Name = "labelModemInitString";
            this.labelModemInitString.Size = new System.Drawing.Size(96, 23);
            this.labelModemInitString.TabIndex = 8;
            this.labelModemInitString.Text = "Modem Init String";
            this.labelModemInitString.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelModemRingcount
            // 
            this.labelModemRingcount.ForeColor = System.Drawing.Color.Blue;
            this.labelModemRingcount.Location = new System.Drawing.Point(16, 16);
            this.labelModemRingcount.Name = "labelModemRingcount";
            this.labelModemRingcount.Size = new System.Drawing.Size(120, 23);
            this.labelModemRingcount.TabIndex = 6;
            this.labelModemRingcount.Text = "Modem answers after";
            this.labelModemRingcount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxTCPIP
            // 
            this.groupBoxTCPIP.Controls.Add(this.numericUpDownTelnetPort);
            this.groupBoxTCPIP.Controls.Add(this.numericUpDownHttpPort);
            this.groupBoxTCPIP.Controls.Add(this.labelTelnetPort);
            this.groupBoxTCPIP.Controls.Add(this.labelHttpPort);
            this.groupBoxTCPIP.Controls.Add(this.labelIPAddress);
            this.groupBoxTCPIP.Controls.Add(this.textBoxGateway);
            this.groupBoxTCPIP.Controls.Add(this.labelGateway);
            this.groupBoxTCPIP.Controls.Add(this.textBoxNetmask);
            this.groupBoxTCPIP.Controls.Add(this.labelNetmask);
            this.groupBoxTCPIP.Controls.Add(this.textBoxIPAddress);
            this.groupBoxTCPIP.Controls.Add(this.textBoxMacAddress);
            this.groupBoxTCPIP.Controls.Add(this.labelMacAddress);
            this.groupBoxTCPIP.Location = new System.Drawing.Point(8, 112);
            this.groupBoxTCPIP.Name = "groupBoxTCPIP";
            this.groupBoxTCPIP.Size = new System.Drawing.Size(632, 304);
            this.groupBoxTCPIP.TabIndex = 19;
            this.groupBoxTCPIP.TabStop = false;
            this.groupBoxTCPIP.Text = "TCP/IP";
            // 
            // numericUpDownTelnetPort
            // 
            this.numericUpDownTelnetPort.Location = new System.Drawing.Point(96, 208);
            this.numericUpDownTelnetPort.Maximum = new decimal(new int[] {
            65000,
            0,
            0,
            0});
            this.numericUpDownTelnetPort.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownTelnetPort.Name = "numericUpDownTelnetPort";
            this.numericUpDownTelnetPort.ReadOnly = true;
            this.numericUpDownTelnetPort.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownTelnetPort.TabIndex = 22;
            this.numericUpDownTelnetPort.Value = new decimal(new int[] {
            23,
            0,
            0,
            0});
            this.numericUpDownTelnetPort.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownTelnetPort.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // numericUpDownHttpPort
            // 
            this.numericUpDownHttpPort.Location = new System.Drawing.Point(16, 208);
            this.numericUpDownHttpPort.Maximum = new decimal(new int[] {
            65000,
            0,
            0,
            0});
            this.numericUpDownHttpPort.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numericUpDownHttpPort.Name = "numericUpDownHttpPort";
            this.numericUpDownHttpPort.ReadOnly = true;
            this.numericUpDownHttpPort.Size = new System.Drawing.Size(56, 20);
            this.numericUpDownHttpPort.TabIndex = 21;
            this.numericUpDownHttpPort.Value = new decimal(new int[] {
            80,
            0,
            0,
            0});
            this.numericUpDownHttpPort.ValueChanged += new System.EventHandler(this.EnableApplyButton);
            this.numericUpDownHttpPort.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericUpDownKeyUp);
            // 
            // labelTelnetPort
            // 
            this.labelTelnetPort.ForeColor = System.Drawing.Color.Blue;
            this.labelTelnetPort.Location = new System.Drawing.Point(96, 184);
            this.labelTelnetPort.Name = "labelTelnetPort";
            this.labelTelnetPort.Size = new System.Drawing.Size(72, 23);
            this.labelTelnetPort.TabIndex = 20;
            this.labelTelnetPort.Text = "Telnet Port";
            this.labelTelnetPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelHttpPort
            // 
            this.labelHttpPort.ForeColor = System.Drawing.Color.Blue;
            this.labelHttpPort.Location = new System.Drawing.Point(16, 184);
            this.labelHttpPort.Name = "labelHttpPort";
            this.labelHttpPort.Size = new System.Drawing.Size(72, 23);
            this.labelHttpPort.TabIndex = 19;
            this.labelHttpPort.Text = "HTTP Port";
            this.labelHttpPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelIPAddress
            // 
            this.labelIPAddress.ForeColor = System.Drawing.Color.Blue;
            this.labelIPAddress.Location = new System.Drawing.Point(16, 16);
            this.labelIPAddress.Name = "labelIPAddress";
            this.labelIPAddress.Size = new System.Drawing.Size(72, 23);
            this.labelIPAddress.TabIndex = 0;
            this.labelIPAddress.Text = "IP Address";
            this.labelIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxGateway
            // 
            this.textBoxGateway.Location = new System.Drawing.Point(16, 152);
            this.textBoxGateway.Name = "textBoxGateway";
            this.textBoxGateway.ReadOnly = true;
            this.textBoxGateway.Size = new System.Drawing.Size(192, 20);
            this.textBoxGateway.TabIndex = 5;
            this.textBoxGateway.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // labelGateway
            // 
            this.labelGateway.ForeColor = System.Drawing.Color.Blue;
            this.labelGateway.Location = new System.Drawing.Point(16, 128);
            this.labelGateway.Name = "labelGateway";
            this.labelGateway.Size = new System.Drawing.Size(72, 23);
            this.labelGateway.TabIndex = 4;
            this.labelGateway.Text = "Gateway";
            this.labelGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxNetmask
            // 
            this.textBoxNetmask.Location = new System.Drawing.Point(16, 96);
            this.textBoxNetmask.Name = "textBoxNetmask";
            this.textBoxNetmask.ReadOnly = true;
            this.textBoxNetmask.Size = new System.Drawing.Size(192, 20);
            this.textBoxNetmask.TabIndex = 3;
            this.textBoxNetmask.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // labelNetmask
            // 
            this.labelNetmask.ForeColor = System.Drawing.Color.Blue;
            this.labelNetmask.Location = new System.Drawing.Point(16, 72);
            this.labelNetmask.Name = "labelNetmask";
            this.labelNetmask.Size = new System.Drawing.Size(72, 23);
            this.labelNetmask.TabIndex = 2;
            this.labelNetmask.Text = "Netmask";
            this.labelNetmask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxIPAddress
            // 
            this.textBoxIPAddress.Location = new System.Drawing.Point(16, 40);
            this.textBoxIPAddress.Name = "textBoxIPAddress";
            this.textBoxIPAddress.ReadOnly = true;
            this.textBoxIPAddress.Size = new System.Drawing.Size(192, 20);
            this.textBoxIPAddress.TabIndex = 1;
            this.textBoxIPAddress.TextChanged += new System.EventHandler(this.EnableApplyButton);
            // 
            // textBoxMacAddress
            // 
            this.textBoxMacAddress.Location = new System.Drawing.Point(16, 264);
            this.textBoxMacAddress.Name = "textBoxMacAddress";
            this.textBoxMacAddress.ReadOnly = true;
            this.textBoxMacAddress.Size = new System.Drawing.Size(192, 20);
            this.textBoxMacAddress.TabIndex = 15;
            // 
            // labelMacAddress
            // 
            this.labelMacAddress.ForeColor = System.Drawing.Color.Blue;
            this.labelMacAddress.Location = new System.Drawing.Point(16, 240);
            this.labelMacAddress.Name = "labelMacAddress";
            this.labelMacAddress.Size = new System.Drawing.Size(80, 23);
            this.labelMacAddress.TabIndex = 14;
            this.labelMacAddress.Text = "MAC Address";
            this.labelMacAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.CausesValidation = false;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(496, 496);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 2;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonApply
            // 
            this.buttonApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonApply.Enabled = false;
            this.buttonApply.Location = new System.Drawing.Point(584, 496);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 3;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.Location = new System.Drawing.Point(408, 496);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 4;
            this.buttonOK.Text = "OK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // button1
            // 
            this.button1.BackColor = System.Drawing.Color.Red;
            this.button1.Location = new System.Drawing.Point(32, 496);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(112, 23);
            this.button1.TabIndex = 5;
            this.button1.Text = "Disable All I/O";
            this.button1.UseVisualStyleBackColor = false;
            this.button1.Visible = false;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // timerControllerClock
            // 
            this.timerControllerClock.Enabled = true;
            this.timerControllerClock.Interval = 1000;
            this.timerControllerClock.Tick += new System.EventHandler(this.timerControllerClock_Tick);
            // 
            // errorProviderSystemProperties
            // 
            this.errorProviderSystemProperties.ContainerControl = this;
            // 
            // imageList32x32
            // 
            this.imageList32x32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList32x32.ImageStream")));
            // Placeholder art: the .resx holds no ImageStream, so the list gets 5 blank images.
            for (int i = 0; i < 5; i++) this.imageList32x32.Images.Add(new System.Drawing.Bitmap(16, 16));
            this.imageList32x32.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList32x32.Images.SetKeyName(0, "");
            this.imageList32x32.Images.SetKeyName(1, "");
            this.imageList32x32.Images.SetKeyName(2, "");
            this.imageList32x32.Images.SetKeyName(3, "");
            this.imageList32x32.Images.SetKeyName(4, "");
            // 
            // multiflexConfigurationSchema1
            // 
            this.multiflexConfigurationSchema1.DataSetName = "MultiflexConfigurationSchema";
            this.multiflexConfigurationSchema1.Locale = new System.Globalization.CultureInfo("en-US");
            this.multiflexConfigurationSchema1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // toolTip1
            // 
            this.toolTip1.AutomaticDelay = 100;
            this.toolTip1.AutoPopDelay = 10000;
            this.toolTip1.InitialDelay = 100;
            this.toolTip1.ReshowDelay = 20;
            this.toolTip1.ToolTipTitle = "Diagnostic Tool Tip";
            // 
            // MultiflexSystemPropertiesForm
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(672, 526);
            this.ControlBox = false;
            this.Controls.Add(this.button1);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.tabControlSystemPropertyPages);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "MultiflexSystemPropertiesForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "System Properties";
            this.Load += new System.EventHandler(this.MultiflexSystemPropertiesForm_Load);
            this.tabControlSystemPropertyPages.ResumeLayout(false);
            this.tabPageGeneral.ResumeLayout(false);
            this.groupBoxDisplay.ResumeLayout(false);
            this.groupBoxLogin.ResumeLayout(false);
            this.groupBoxLogin.PerformLayout();
            this.groupBoxDateAndTime.ResumeLayout(false);
            this.groupBoxTime.ResumeLayout(false);
            this.groupBoxDate.ResumeLayout(false);
            this.groupBoxIndentification.ResumeLayout(false);
            this.groupBoxIndentification.PerformLayout();
            this.groupBoxNames.ResumeLayout(false);
            this.groupBoxNames.PerformLayout();
            this.tabPageActiveAlarms.ResumeLayout(false);
            this.groupBoxActiveAlarms.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActiveAlarms)).EndInit();
            this.tabPageSystemAlarms.ResumeLayout(false);
            this.groupBoxAlarmRelayStateControl.ResumeLayout(false);
            this.groupBoxPowerOnFault.ResumeLayout(false);
            this.groupBoxPowerOnFault.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedPowerOnFault)).EndInit();
            this.groupBox12VRelaySupply.ResumeLayout(false);
            this.groupBox12VRelaySupply.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelaySupply12V)).EndInit();
            this.groupBox15VExternalSupply.ResumeLayout(false);
            this.groupBox15VExternalSupply.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedExternalSupply15V)).EndInit();
            this.groupBoxInternal25V.ResumeLayout(false);
            this.groupBoxInternal25V.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedInternal25V)).EndInit();
            this.groupBoxRelay610Fuse.ResumeLayout(false);
            this.groupBoxRelay610Fuse.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelay610Fuse)).EndInit();
            this.groupBoxRelay15Fuse.ResumeLayout(false);
            this.groupBoxRelay15Fuse.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAlarmedRelay15Fuse)).EndInit();
            this.tabPageDiagnostic.ResumeLayout(false);
            this.groupBoxImplementedFunctions.ResumeLayout(false);
            this.groupBoxAlarmStatus.ResumeLayout(false);
            this.groupBoxAlarmStatus.PerformLayout();
            this.groupBoxResetInfo.ResumeLayout(false);
            this.groupBoxResetInfo.PerformLayout();
            this.groupBoxVoltage.ResumeLayout(false);
            this.groupBoxVoltage.PerformLayout();
            this.tabPageActivityLog.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActivityLog)).EndInit();
            this.tabPageSaveRestore.ResumeLayout(false);
            this.groupBoxRestoreFromLocalDisk.ResumeLayout(false);
            this.groupBoxSaveToLocalDisk.ResumeLayout(false);
            this.groupBoxSaveToLocalDisk.PerformLayout();
            this.tabPageAlarmDialOut.ResumeLayout(false);
            this.groupBoxDialOut4.ResumeLayout(false);
            this.groupBoxDialOut4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem4)).EndInit();
            this.groupBoxPagerInfo4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage4)).EndInit();
            this.groupBoxDialOut3.ResumeLayout(false);
            this.groupBoxDialOut3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem3)).EndInit();
            this.groupBoxPagerInfo3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage3)).EndInit();
            this.groupBoxDialOut2.ResumeLayout(false);
            this.groupBoxDialOut2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem2)).EndInit();
            this.groupBoxPagerInfo2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage2)).EndInit();
            this.groupBoxDialOut1.ResumeLayout(false);
            this.groupBoxDialOut1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPhoneAndModem1)).EndInit();
            this.groupBoxPagerInfo1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerDelay1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPagerMessage1)).EndInit();
            this.tabPageCommunication.ResumeLayout(false);
            this.groupBoxCommunicationModem.ResumeLayout(false);
            this.groupBoxCommunicationModem.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownModemRingcount)).EndInit();
            this.groupBoxTCPIP.ResumeLayout(false);
            this.groupBoxTCPIP.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTelnetPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownHttpPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderSystemProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.multiflexConfigurationSchema1)).EndInit();
            this.ResumeLayout(false);

        }

    }
}
