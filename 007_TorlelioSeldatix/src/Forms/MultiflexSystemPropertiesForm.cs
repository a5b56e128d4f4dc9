/*
 * Holds the controls of a tabbed dialog for one MultiflexSeriesController's system properties,
 * with pages for general, communication, alarm dial-out, system alarms, active alarms, activity
 * log, diagnostic and save/restore settings, plus OK, Apply and Cancel buttons. The constructor
 * first builds the controls, then keeps the controller it is given and works out the
 * saved-configuration folder from where the program itself lives. The controller reference links
 * construction and disposal: Dispose uses it to detach this form's property-change handler.
 * Without that step, a controller that stays alive would keep a delegate pointing at the closed
 * form, and would keep the form in memory and keep calling it.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Net.NetworkInformation;
using System.Reflection;

using GarlaTro;
using Torlelio;

using Torlelio.Seldatix;
using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;

namespace Torlelio.Seldatix.Forms
{
    /// <summary>
    /// Summary description for MultiflexSystemPropertiesForm.
    /// </summary>
    public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Every control is a private field, so only this class, across all of its partial
		/// definition, can reach it. Most input boxes sit beside a label whose name has the same
		/// suffix, such as textBoxSiteName with labelSiteName.
		/// </summary>
		private System.Windows.Forms.GroupBox groupBoxTCPIP;
		private System.Windows.Forms.GroupBox groupBoxCommunicationModem;
		private System.Windows.Forms.GroupBox groupBoxNames;
		private System.Windows.Forms.TextBox textBoxControllerName;
		private System.Windows.Forms.Label labelControllerName;
		private System.Windows.Forms.TextBox textBoxSiteName;
		private System.Windows.Forms.Label labelSiteName;
        private System.Windows.Forms.CheckBox checkBoxUseMetricUnits;
        private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.GroupBox groupBoxIndentification;
		private System.Windows.Forms.TextBox textBoxFirmwareVersion;
		private System.Windows.Forms.Label labelFirmwareVersion;
		private System.Windows.Forms.TextBox textBoxSerialNumber;
		private System.Windows.Forms.Label labelSerialNumber;
		/// <summary>
		/// The diagnostic page's read-outs each pair a text box with a label of the matching name,
		/// covering the firmware version, serial number, supply readings, reset counts and AC
		/// current.
		/// </summary>
		private System.Windows.Forms.TabPage tabPageDiagnostic;
		private System.Windows.Forms.TextBox textBoxInternal25V;
		private System.Windows.Forms.Label labelInternal25V;
		private System.Windows.Forms.TextBox textBoxResetToFactory;
		private System.Windows.Forms.Label labelResetToFactory;
		private System.Windows.Forms.TextBox textBoxWatchdogResets;
		private System.Windows.Forms.Label labelWatchdogResets;
		private System.Windows.Forms.Label label12VRelaySupply;
		private System.Windows.Forms.TextBox textBox15VExternalSupply;
		private System.Windows.Forms.Label label15VExternalSupply;
		private System.Windows.Forms.TextBox textBoxACCurrent;
		private System.Windows.Forms.Label labelACCurrent;
        /// <summary>
        /// The four dial-out slots are parallel sets told apart only by the digit in their names.
        /// Each slot has a type combo box, a number text box and a pager group holding a delay box
        /// and a message box. A change to one slot's controls has to be matched in the other three.
        /// </summary>
        private System.Windows.Forms.TabPage tabPageAlarmDialOut;
        private System.Windows.Forms.CheckBox checkBoxFeedVerify;
		private System.Windows.Forms.GroupBox groupBoxResetInfo;
		private System.Windows.Forms.GroupBox groupBoxAlarmStatus;
		private System.Windows.Forms.GroupBox groupBoxImplementedFunctions;
        private System.Windows.Forms.GroupBox groupBoxDialOut1;
		private System.Windows.Forms.ComboBox comboBoxDialOut1Type;
        private System.Windows.Forms.Label labelDialOut1Type;
        private System.Windows.Forms.Label labelPagerDelaySeconds1;
        private System.Windows.Forms.NumericUpDown numericUpDownPagerDelay1;
        private System.Windows.Forms.Label labelPagerDelay1;
        private System.Windows.Forms.NumericUpDown numericUpDownPagerMessage1;
		private System.Windows.Forms.Label labelPagerMessage1;
		private System.Windows.Forms.TextBox textBoxDialOut1Number;
		private System.Windows.Forms.Label labelDialOut1Number;
		private System.Windows.Forms.GroupBox groupBoxPagerInfo1;
		private System.Windows.Forms.GroupBox groupBoxDialOut2;
		private System.Windows.Forms.GroupBox groupBoxPagerInfo2;
		private System.Windows.Forms.Label labelPagerDelaySeconds2;
		private System.Windows.Forms.NumericUpDown numericUpDownPagerDelay2;
		private System.Windows.Forms.Label labelPagerDelay2;
		private System.Windows.Forms.NumericUpDown numericUpDownPagerMessage2;
		private System.Windows.Forms.Label labelPagerMessage2;
		private System.Windows.Forms.Label labelDialOutType2;
        private System.Windows.Forms.ComboBox comboBoxDialOut2Type;
        private System.Windows.Forms.TextBox textBoxDialOut2Number;
        private System.Windows.Forms.Label labelDialOut2Number;
        private System.Windows.Forms.GroupBox groupBoxPagerInfo3;
        private System.Windows.Forms.Label labelPagerDelaySeconds3;
        private System.Windows.Forms.NumericUpDown numericUpDownPagerDelay3;
        private System.Windows.Forms.Label labelPagerDelay3;
        private System.Windows.Forms.NumericUpDown numericUpDownPagerMessage3;
        private System.Windows.Forms.Label labelPagerMessage3;
        private System.Windows.Forms.Label labelDialOutType3;
        
		private System.Windows.Forms.GroupBox groupBoxPagerInfo4;
		private System.Windows.Forms.Label labelPagerDelaySeconds4;
		private System.Windows.Forms.Label labelPagerDelay4;
		private System.Windows.Forms.NumericUpDown numericUpDownPagerMessage4;
		private System.Windows.Forms.Label labelPagerMessage4;
		private System.Windows.Forms.Label labelDialOutType4;
		private System.Windows.Forms.Label labelPagerNumber4;
		private System.Windows.Forms.GroupBox groupBoxDialOut4;
		private System.Windows.Forms.TabControl tabControlSystemPropertyPages;
		/// <summary>
		/// Each monitored condition gets a group with a dial-out-on-alarm check box and, in most
		/// groups, a set-alarm-relay check box. The two fuse groups are the exception: their
		/// set-alarm-relay boxes are declared separately, further down among the fields.
		/// </summary>
		private System.Windows.Forms.GroupBox groupBoxPowerOnFault;
		private System.Windows.Forms.CheckBox checkBoxPowerOnFaultDialOutOnAlarm;
		private System.Windows.Forms.CheckBox checkBoxPowerOnFaultSetAlarmRelay;		
		private System.Windows.Forms.GroupBox groupBox12VRelaySupply;
		private System.Windows.Forms.CheckBox checkBox12VRelaySupplyDialOutOnAlarm;
		private System.Windows.Forms.CheckBox checkBox12VRelaySupplySetAlarmRelay;
		private System.Windows.Forms.GroupBox groupBox15VExternalSupply;
		private System.Windows.Forms.CheckBox checkBox15VExternalSupplyDialOutOnAlarm;
		private System.Windows.Forms.CheckBox checkBox15VExternalSupplySetAlarmRelay;
		private System.Windows.Forms.GroupBox groupBoxInternal25V;
		private System.Windows.Forms.CheckBox checkBoxInternal25VDialOutOnAlarm;
		private System.Windows.Forms.CheckBox checkBoxInternal25VSetAlarmRelay;
		private System.Windows.Forms.GroupBox groupBoxRelay610Fuse;
		private System.Windows.Forms.CheckBox checkBoxRelay610FuseDialOutOnAlarm;
		private System.Windows.Forms.GroupBox groupBoxRelay15Fuse;
		private System.Windows.Forms.GroupBox groupBoxDateAndTime;
        private System.Windows.Forms.TabPage tabPageGeneral;
        private System.Windows.Forms.TabPage tabPageCommunication;
		private System.Windows.Forms.NumericUpDown numericUpDownModemRingcount;
		private System.Windows.Forms.TextBox textBoxModemInitString;
		private System.Windows.Forms.Label labelModemInitString;
		private System.Windows.Forms.Label labelModemRingcount;
        private System.Windows.Forms.NumericUpDown numericUpDownTelnetPort;
        private System.Windows.Forms.NumericUpDown numericUpDownHttpPort;
        private System.Windows.Forms.Label labelTelnetPort;
        private System.Windows.Forms.Label labelHttpPort;
        private System.Windows.Forms.Label labelIPAddress;
        private System.Windows.Forms.TextBox textBoxGateway;
		private System.Windows.Forms.Label labelGateway;
		private System.Windows.Forms.TextBox textBoxNetmask;
		private System.Windows.Forms.Label labelNetmask;
        private System.Windows.Forms.TextBox textBoxIPAddress;
        private System.Windows.Forms.TextBox textBoxMacAddress;
        private System.Windows.Forms.Label labelMacAddress;
        private System.Windows.Forms.TabPage tabPageSaveRestore;
        private System.Windows.Forms.GroupBox groupBoxSaveToLocalDisk;
        private System.Windows.Forms.GroupBox groupBoxRestoreFromLocalDisk;
        private System.Windows.Forms.Label labelModemRingcountRings;
        private System.Windows.Forms.TabPage tabPageActivityLog;
        private System.Windows.Forms.GroupBox groupBoxLogin;
        private System.Windows.Forms.CheckBox checkBoxLCDPasswords;
        private System.Windows.Forms.Label labelConfirmPassword;
        private System.Windows.Forms.TextBox textBoxPassword;
        private System.Windows.Forms.Label labelPassword;
        private System.Windows.Forms.TextBox textBoxUserID;
        private System.Windows.Forms.Label labelUserID;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

        private System.Windows.Forms.NumericUpDown numericUpDownPagerDelay4;
		private System.Windows.Forms.GroupBox groupBoxDialOut3;
        private System.Windows.Forms.Label labelDialOut3Number;
        
		private System.Windows.Forms.Label labelRelaysEnabled;
		private System.Windows.Forms.TextBox textBoxRelaysEnabled;
		private System.Windows.Forms.CheckBox checkBoxRelay610FuseSetAlarmRelay;
		private System.Windows.Forms.CheckBox checkBoxRelay15FuseDialOutOnAlarm;
		private System.Windows.Forms.TabPage tabPageActiveAlarms;
		private System.Windows.Forms.GroupBox groupBoxActiveAlarms;
		private System.Windows.Forms.Button buttonClearAlarms;
		private System.Windows.Forms.GroupBox groupBoxDisplay;
        private System.Windows.Forms.GroupBox groupBoxAlarmRelayStateControl;
        private System.Windows.Forms.ComboBox comboBoxDialOut4Type;
        private System.Windows.Forms.ComboBox comboBoxDialOut3Type;
        private System.Windows.Forms.GroupBox groupBoxVoltage;
        private System.Windows.Forms.TextBox textBoxRelaySupply12V;

        private System.Windows.Forms.Timer timerControllerClock;
        private System.Windows.Forms.TextBox textBoxPasswordConfirm;

		private System.Windows.Forms.DataGrid dataGridActiveAlarms;
		private System.Windows.Forms.CheckBox checkBoxOpenAlarmRelayContactsOnAlarm;
		/// <summary>
		/// The clear buttons and alarm pictures come in two matching sets of six, one per monitored
		/// condition. Each set shares the suffixes Relay15Fuse, Relay610Fuse, ExternalSupply15V,
		/// Internal25V, PowerOnFault and RelaySupply12V, which tie a button and its picture to one
		/// condition.
		/// </summary>
		private System.Windows.Forms.Button buttonClearAlarmRelay15Fuse;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedRelay15Fuse;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedRelay610Fuse;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedExternalSupply15V;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedInternal25V;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedPowerOnFault;
        private System.Windows.Forms.PictureBox pictureBoxAlarmedRelaySupply12V;
		private System.Windows.Forms.Button buttonClearAlarmRelay610Fuse;
		private System.Windows.Forms.Button buttonClearAlarmExternalSupply15V;
		private System.Windows.Forms.Button buttonClearAlarmInternal25V;
		private System.Windows.Forms.Button buttonClearAlarmPowerOnFault;
		private System.Windows.Forms.Button buttonClearAlarmRelaySupply12V;
		private System.Windows.Forms.TabPage tabPageSystemAlarms;

        private System.Windows.Forms.TextBox textBoxDialOut4Number;
        private System.Windows.Forms.TextBox textBoxDialOut3Number;


	    /// <summary>
	    /// There are four phone-and-modem pictures, numbered like the four dial-out slots.
	    /// </summary>
	    private System.Windows.Forms.PictureBox pictureBoxPhoneAndModem1;
	    private System.Windows.Forms.PictureBox pictureBoxPhoneAndModem2;
	    private System.Windows.Forms.PictureBox pictureBoxPhoneAndModem3;
	    private System.Windows.Forms.PictureBox pictureBoxPhoneAndModem4;

	    private System.Windows.Forms.Label label32AlarmContactsStatus;
	    private System.Windows.Forms.TextBox textBoxAlarmRelayContactsStatus;

	    /// <summary>
	    /// This field is set once in the constructor from its argument, with no null check. Dispose
	    /// tests it for null before unsubscribing, so a form built with a null controller can still
	    /// be disposed without an exception.
	    /// </summary>
	    private Torlelio.Seldatix.Controller.MultiflexSeriesController controller;
	    private System.Windows.Forms.DataGrid dataGridActivityLog;
	    private System.Windows.Forms.DataGridTableStyle dataGridTableStyleActiveAlarms;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnName;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnDate;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnActivity;
	    private System.Windows.Forms.DataGridTableStyle dataGridTableStyleActivityLog;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnUser;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnIOName;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnActivityDate;
	    private System.Windows.Forms.DataGridTextBoxColumn dataGridTextBoxColumnActivity1;
	    private System.Windows.Forms.CheckBox checkBoxRelay15FuseSetAlarmRelay;
	    private System.Windows.Forms.ErrorProvider errorProviderSystemProperties;
	    private System.Windows.Forms.Label labelPasswordNote;
	    private System.Windows.Forms.CheckBox checkBoxEthernetEnabled;
	    private System.Windows.Forms.GroupBox groupBoxTime;
	    private System.Windows.Forms.GroupBox groupBoxDate;
	    private System.Windows.Forms.MonthCalendar monthCalendarControllerDate;
	    private System.Windows.Forms.Button buttonOpenClockEditor;
	    private System.Windows.Forms.Label labelControllerTime;
	    private System.Windows.Forms.ImageList imageList32x32;
	    private System.Windows.Forms.TextBox textBoxConfigurationName;
	    private System.Windows.Forms.TextBox textBoxConfigurationDescription;
	    private System.Windows.Forms.Label label1;
	    private System.Windows.Forms.Label label2;
	    private System.Windows.Forms.Button buttonSaveConfiguration;
	    private System.Windows.Forms.Button buttonRestoreConfiguration;
	    private Torlelio.Seldatix.Controller.MultiflexConfigurationSchema multiflexConfigurationSchema1;
	    private System.Windows.Forms.ListView listViewSavedConfigFiles;
	    private System.Windows.Forms.ColumnHeader columnHeaderName;
	    private System.Windows.Forms.ColumnHeader columnHeaderDescription;
	    private System.Windows.Forms.ColumnHeader columnHeaderDateCreated;
	    /// <summary>
	    /// Both paths are set once in the constructor and never recomputed. The save/restore path
	    /// is always built from the root path, so the two cannot point to unrelated places.
	    /// </summary>
	    private string seldatixRootDirectoryPath;
	    private string saveAndRestoreDirectoryPath;
	    private System.Windows.Forms.ColumnHeader columnHeaderFirmwareVersion;
	    private System.Windows.Forms.ImageList imageList16x16;
        private System.Windows.Forms.ColumnHeader columnHeaderFullPath;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.CheckBox checkBoxLockoutLogin;
	    private System.Windows.Forms.ToolTip toolTip1;

	    /// <summary>
	    /// The field initializer runs before the constructor body, so each new form starts with
	    /// this flag cleared, whatever an earlier instance left behind.
	    /// </summary>
	    private bool isDirty = false;


		/// <summary>
		/// The caller's controller is kept by reference and shared, not copied, so changes made
		/// through this form act on the same controller object the rest of the program uses.
		/// </summary>
		public MultiflexSystemPropertiesForm(Torlelio.Seldatix.Controller.MultiflexSeriesController controller)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            // The controller is assigned only after InitializeComponent returns. Any handler that
            // fires while the controls are being built still sees this field as null.
            this.controller = controller;

            // The folder is taken from the file of this assembly's first module, not from the
            // current directory, so saved configurations land beside the program however it was
            // started. For a single-module program at C:\Apps\Seldatix\Seldatix.exe this gives
            // C:\Apps\Seldatix.
            seldatixRootDirectoryPath = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName);
            // Only the path is built here. This constructor neither creates nor checks the folder,
            // so code that lists or writes saved configurations has to cope with it not existing
            // yet. Continuing the example, the result is C:\Apps\Seldatix\SaveAndRestore.
            saveAndRestoreDirectoryPath = System.IO.Path.Combine(seldatixRootDirectoryPath, "SaveAndRestore");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// When disposing is false, managed objects may already have been finalized. In that
			// case the components container and the controller event are left alone, and only the
			// base class gets the chance to clean up.
			if( disposing )
			{
				// The components container can be null when no designer component needed one. The
				// null check keeps Dispose from throwing in that case.
				if( components != null )
					components.Dispose();
				// CommitChanges subscribes to the controller, which outlives this form.
				if( controller != null )
					controller.OnSystemPropertyChange -= new Torlelio.Seldatix.Controller.MultiflexSeriesController.SystemPropertyChangeHandler(controller_OnSystemPropertyChange);
			}
			// The base Dispose runs on both paths, whatever the value of disposing, so the window
			// handle and base resources are always released.
			base.Dispose( disposing );
		}

	}
}
