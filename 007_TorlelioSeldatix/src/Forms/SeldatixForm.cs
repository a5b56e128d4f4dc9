/*
 * Runs the application's main MDI window and its command-line entry point. Main either imports
 * historical data files or opens binary reports named on the command line, or starts this form.
 * The constructor builds the explorer form, whose events call back into this form, and may open
 * the AutoPoll Manager depending on config.ini. Live View connects to the controller selected in
 * the explorer: Multiflex controllers through a controller object and a live view window, and
 * Aegis, DCM and ProMix controllers through a browser window, optionally over a dialled PPP link.
 * The controller, PPP link, browser and AutoPoll flag are shared fields that the closing prompt
 * and the disconnect handlers read and clear.
 */
namespace Torlelio.Seldatix.Forms {
	using Torlelio.Seldatix.AutoPolling.Communication.Aegis;
	using Torlelio.Seldatix.Controller;
	using Torlelio.Seldatix.Controller.AegisSeries;
	using Torlelio.Seldatix.Database;
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.Drawing;
	using System.Globalization;
	using System.IO;
	using System.Reflection;
	using System.Text;
	using System.Threading;
	using System.Windows.Forms;

	/// <summary>
	/// Summary description for Seldatix.
	/// </summary>
	public class SeldatixForm : System.Windows.Forms.Form
	{
		#region Class Members

		private System.Windows.Forms.StatusBar statusBar1;
		private System.Windows.Forms.MainMenu mainMenuSeldatix;
		private System.Windows.Forms.MenuItem menuItemFile;
		private System.Windows.Forms.MenuItem menuItemFileNew;
		private System.Windows.Forms.MenuItem menuItemFileClose;
		private System.Windows.Forms.MenuItem menuItemWindow;
		private System.Data.DataSet configuration;
		private System.Windows.Forms.MenuItem menuItemHelp;
		private System.Windows.Forms.MenuItem menuItemHelpAbout;
		private System.Windows.Forms.MenuItem menuItemConnect;
		private System.Windows.Forms.MenuItem menuItemConnectComponentView;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.MenuItem menuItemReports;
		private System.Windows.Forms.MenuItem menuItemReportsOpen;
		private System.Windows.Forms.MenuItem menuItemReportsNew;
		private frmComponentSetup componentSetupForm;
		private System.Windows.Forms.MenuItem menuItemFileOpen;
		private System.Windows.Forms.MenuItem menuItemFileSeparator01;
		private System.Windows.Forms.MenuItem menuItemFileSave;
		private System.Windows.Forms.MenuItem menuItemFileSeparator02;
		private System.Windows.Forms.MenuItem menuItemFileExit;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.MenuItem menuItemReportsSeparator01;
		private System.Windows.Forms.MenuItem menuItemReportsEditPage;
		private System.Windows.Forms.MenuItem menuItemReportsDeletePage;
		/// <summary>
		/// Folder of the executing assembly's first module, exposed through ApplicationFolder.
		/// </summary>
		private readonly string APP_FOLDER = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName);
		/// <summary>
		/// Handed to both LiveViewForm and LiveViewEditorForm as their data folder.
		/// </summary>
		private readonly string APP_DATA = Application.StartupPath + @"\LiveViews";
		/// <summary>
		/// Set in the constructor to seldatix.mdb under the common application data folder. It is
		/// exposed through DatabaseFilePath, and Live View opens it to read and store the last view
		/// path of each controller.
		/// </summary>
		private string msAccessDatabasePath;
		private System.Windows.Forms.MenuItem menuItemConnectLiveView;
		private System.Windows.Forms.MenuItem menuItemToolsLiveViewEditor;
		/// <summary>
		/// Default extension of the Live View open dialog.
		/// </summary>
		public const string DEFAULT_FILE_EXT = "txv";
		private string seldatixComponentsFolder;
		/// <summary>
		/// Built once with the form and reused for every PPP dial. It is shown before dialling and
		/// hidden once the link is up or TCP/IP is used.
		/// </summary>
		private frmProgress pppStatusInfo = new frmProgress();
		private LiveViewForm liveViewForm;
		/// <summary>
		/// The Multiflex controller of the current Live View session. It is null when none has been
		/// made, after a failed connect or logon, and after the controller reports a disconnect.
		/// </summary>
		private Controller controller;
		/// <summary>
		/// Set only by ppp_OnConnected and checked right after dialling.
		/// </summary>
		private bool pppIsConnected;
		private System.Windows.Forms.MenuItem menuItemEdit;
		private System.Windows.Forms.MenuItem menuItemTools;
		private System.Windows.Forms.MenuItem menuItemSeldatixExplorer;
		private System.Windows.Forms.MenuItem menuItem4;
		private System.Windows.Forms.MenuItem menuItemEmailAccount;
		private System.Windows.Forms.MenuItem menuItem5;
		private System.Windows.Forms.MenuItem menuItemAutoPollManager;
		private System.Windows.Forms.MenuItem menuItemSaveAs;
		private System.Windows.Forms.MenuItem menuItemView;
		private System.Windows.Forms.MenuItem menuItemData;
		private System.Windows.Forms.MenuItem menuItemDataImport;
		private System.Windows.Forms.MenuItem menuItemFormat;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Windows.Forms.MenuItem mnuHelp_Contents;
		private System.Windows.Forms.MenuItem mnuHelp_Index;
		private System.Windows.Forms.MenuItem menuItem7;
		private bool fullScreenMode;
		private System.Windows.Forms.MenuItem mnuDownloadHistoricalData;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem mnuOpenBinary;
		private System.Windows.Forms.MenuItem mnuSeparator;
		private System.Windows.Forms.MenuItem mnuPrint;
		private System.Windows.Forms.MenuItem mnuSeparator1;
		private System.Windows.Forms.MenuItem mnuExportReportData;
		private System.Windows.Forms.MenuItem menuItem3;
		/// <summary>
		/// Set by OpenAutoPollManager and read by Seldatix_Closing together with the manager's
		/// IsStarted flag.
		/// </summary>
		private bool autoPollIsRunning;
		/// <summary>
		/// The PPP link and browser window of the latest Aegis, DCM or ProMix connection. The
		/// handlers below close or tear them down.
		/// </summary>
		private PPP ppp;
		private AegisBrowser aegisBrowser;
		private System.Windows.Forms.MenuItem menuItem6;
		private System.Windows.Forms.MenuItem mnuCopyDatabase;
		#endregion //Class Members

		#region Class Properties
		public bool AutoPollIsRunning {
			get {
				return this.autoPollIsRunning;
			}
			set {
				this.autoPollIsRunning = value;
			}
		}

		public bool FullScreen
		{
			get
			{
				return this.fullScreenMode;
			}
			set
			{
				this.fullScreenMode = !fullScreenMode;
				// Entering full-screen mode maximizes the window, drops the border and removes the
				// main menu. Leaving it restores the fixed border and the main menu but does not
				// change WindowState.
				if (this.fullScreenMode) {
					this.WindowState = FormWindowState.Maximized;
					this.FormBorderStyle = FormBorderStyle.None;
					this.Menu = null;
				} else {
					this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
					this.Menu = this.mainMenuSeldatix;
				}
			}
		}


		public string ApplicationFolder { get { return this.APP_FOLDER; } }

		public string DatabaseFilePath { get { return this.msAccessDatabasePath; } }
		#endregion //Class Properties
		#region Constructor/Destructor
		public SeldatixForm()
		{
			// InitializeComponent has to run first. It sets IsMdiContainer, and Windows Forms
			// rejects an MdiParent that is not an MDI container, so the child forms below would
			// fail without it.
			this.InitializeComponent();
			//Setup the Component View Form
			this.componentSetupForm = new frmComponentSetup();
			this.componentSetupForm.MdiParent = this;
			// The explorer's events are wired before it is shown, so its AutoPoll, connect, export
			// and mail-server requests reach this form from the start.
			this.componentSetupForm.AutoPollChanged += new frmComponentSetup.AutoPollChangedEventHandler(componentSetupForm_AutoPollChanged);
			this.componentSetupForm.OnControllerConnect += new frmComponentSetup.OnControllerConnectEventHandler(componentSetupForm_OnControllerConnect);
			this.componentSetupForm.OnExportToTrack2 += new frmComponentSetup.OnExportToTrack2EventHandler(componentSetupForm_OnExportToTrack2);
			this.componentSetupForm.OnOpenSmtpServer += componentSetupForm_OnOpenSmtpServer;

			//Data Member Settings
			this.fullScreenMode = false;
			// Becomes the Multiflex controller's log file path when Live View creates a
			// controller.
			this.seldatixComponentsFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix";
			this.msAccessDatabasePath = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix\Data\seldatix.mdb";

			// Created here but shown only after a successful Multiflex connect. The Live View
			// handler recreates it if the field is null.
			this.liveViewForm = new LiveViewForm(this.APP_DATA);
			this.liveViewForm.MdiParent = this as Form;

			// The explorer is shown at start, and each failed or cancelled connect step shows it
			// again.
			this.componentSetupForm.Show();

			// config.ini is read once for each key. When autopoll-open is set, the manager opens
			// minimized, and it runs its schedules only if autopoll-start is also true.
			if (SeldatixForm.OpenAutoPollManagerOnStartup()) {
				this.OpenAutoPollManager(true, SeldatixForm.StartAutoPollManagerOnStartup());
			}
		}

		private static string GetConfigIniContent()
		{
			const string CONFIG_FILENAME = "config.ini";
			string configPath = AppDomain.CurrentDomain.BaseDirectory + CONFIG_FILENAME;
			bool found = System.IO.File.Exists(configPath);
			string configData = "";
			if (found) {
				try {
					using (TextReader fh = new StreamReader(configPath)) {
						configData = fh.ReadToEnd();
					}
				} catch (System.Exception ex) {
					MessageBox.Show(
						string.Format("An error occurred attempting to open the config.ini file.\r\nThe most common problem for this error is you do not have 'Read' permissions to the config.ini file located in {0}.\r\nThe error is...\r\n{1}", Environment.CurrentDirectory, ex.Message),
						"Error",
						MessageBoxButtons.OK,
						MessageBoxIcon.Error);
				}
			}
			// Lowercasing makes matching of keys and of "true" case-insensitive. For example,
			// "AutoPoll-Open = TRUE" becomes "autopoll-open = true" and counts as enabled. A
			// missing file or a read error yields an empty string, so both startup flags stay
			// false.
			return configData.ToLower();
		}

		private static bool OpenAutoPollManagerOnStartup()
		{
			bool enabled = false;
			const string SEARCH_FIELD = "autopoll-open";
			string configData = GetConfigIniContent();
			if (configData.Length > 0) {
				// parts[1] is all the text after the first "autopoll-open"; only the rest of its
				// line counts. For example, "autopoll-open=true" gives parts[1] = "=true" and
				// enables it.
				string[] parts = configData.Split(new[] { SEARCH_FIELD }, StringSplitOptions.None);
				if ((parts.Length > 1) && parts[1].Split('\n')[0].Contains("true")) {
					enabled = true;
				}
			}
			return enabled;
		}

		private static bool StartAutoPollManagerOnStartup()
		{
			bool enabled = false;
			const string SEARCH_FIELD = "autopoll-start";
			string configData = GetConfigIniContent();
			// There is no empty check here. Splitting an empty string yields a single element, so
			// the result stays false. As above, only the rest of the key's line counts.
			string[] parts = configData.Split(new[] { SEARCH_FIELD }, StringSplitOptions.None);
			if ((parts.Length > 1) && parts[1].Split('\n')[0].Contains("true")) {
				enabled = true;
			}
			return enabled;
		}

		public SeldatixForm(string txbFilePath)
			: this()
		{
			// Runs after this(), so the report opens as an MDI child of a fully built window. An
			// empty path opens nothing.
			if (txbFilePath != String.Empty) {
				OpenBinaryReport(txbFilePath);
			}
		}

		private void componentSetupForm_OnOpenSmtpServer()
		{
			this.OpenSmtpConfigForm();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The designer container owns the menu components, so disposing it releases them with
			// the form.
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}

			base.Dispose( disposing );
		}
		#endregion //Constructor/Destructor

		#region Code
		#region Enums
		#endregion Enums
		#region Methods
		#region Public

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			// Both cultures are fixed to en-US for this thread, so formatting and parsing of
			// numbers and dates do not vary with the machine's regional settings.
			Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US");
			Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("en-US");
			try {

				// With arguments, no main window is created. Each argument naming an existing file
				// is handled by its extension, and the switch matches exactly, so only lowercase
				// .txz, .txd and .txb are acted on. Other files and missing paths are ignored.
				if (args.Length > 0) {
					foreach (string arg in args) {
						if (File.Exists(arg)) {
							string extension = System.IO.Path.GetExtension(arg);
							switch (extension) {
								//If the extension type is either .txz or .txd then its a historical data file.
								case ".txz":
								case ".txd":
									// Imports without a main window: no explorer, no AutoPoll
									// Manager.
									SeldatixForm.ImportHistoricalDataFile(arg);
									break;
								//If the .txb (Seldatix Binary File), open a binary view
								case ".txb":
									// Application.Run blocks until the viewer closes, so several
									// .txb arguments open one after another.
									Application.Run(new BinaryViewer(arg));									
									break;
							}
						}
					}
				} else {
					// With no arguments, the normal MDI window starts.
					Application.EnableVisualStyles();
					Application.DoEvents();
					Application.Run(new SeldatixForm());
				}
			} catch (System.Exception ex) {
				// Any exception that escapes startup or the message loop ends here, and the
				// message shows both the message and the stack trace.
				MessageBox.Show(ex.Message + "\n\n" + ex.StackTrace, "Error");
			}
		}
		#endregion //Methods

		#region Private
		private void BuildConfigurationDataSet()
		{
			// Builds two tables whose columns all take the default string type. Controller rows
			// name their site through SiteName, but no relation between the tables is declared.
			this.configuration = new DataSet("SeldatixConfiguration");
			this.configuration.Tables.Add("Site");
			this.configuration.Tables["Site"].Columns.Add("Name");

			this.configuration.Tables.Add("Controller");
			this.configuration.Tables["Controller"].Columns.Add("SiteName");
			this.configuration.Tables["Controller"].Columns.Add("Name");
			this.configuration.Tables["Controller"].Columns.Add("HostIP");
			this.configuration.Tables["Controller"].Columns.Add("HostPort");
		}

		/// <summary>
		/// Builds the menu bar and status bar and hooks Load and Closing. MergeOrder with
		/// MergeItems lets the menus of MDI children merge into this bar at those positions, and
		/// the Window menu lists open children through MdiList. Many entries start disabled, and
		/// Diagnostic View and SmartSeries Tester are hidden. Only entries given a Click handler
		/// here act from this menu.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SeldatixForm));
			this.statusBar1 = new System.Windows.Forms.StatusBar();
			this.mainMenuSeldatix = new System.Windows.Forms.MainMenu(this.components);
			this.menuItemFile = new System.Windows.Forms.MenuItem();
			this.menuItemFileNew = new System.Windows.Forms.MenuItem();
			this.menuItemFileOpen = new System.Windows.Forms.MenuItem();
			this.menuItemFileClose = new System.Windows.Forms.MenuItem();
			this.menuItemFileSeparator01 = new System.Windows.Forms.MenuItem();
			this.menuItemFileSave = new System.Windows.Forms.MenuItem();
			this.menuItemSaveAs = new System.Windows.Forms.MenuItem();
			this.mnuSeparator = new System.Windows.Forms.MenuItem();
			this.mnuPrint = new System.Windows.Forms.MenuItem();
			this.menuItemFileSeparator02 = new System.Windows.Forms.MenuItem();
			this.menuItemFileExit = new System.Windows.Forms.MenuItem();
			this.menuItemEdit = new System.Windows.Forms.MenuItem();
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemConnect = new System.Windows.Forms.MenuItem();
			this.menuItemConnectComponentView = new System.Windows.Forms.MenuItem();
			this.menuItemConnectLiveView = new System.Windows.Forms.MenuItem();
			this.menuItemReports = new System.Windows.Forms.MenuItem();
			this.menuItemReportsNew = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItemReportsOpen = new System.Windows.Forms.MenuItem();
			this.mnuOpenBinary = new System.Windows.Forms.MenuItem();
			this.menuItemReportsSeparator01 = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.menuItemReportsEditPage = new System.Windows.Forms.MenuItem();
			this.menuItemReportsDeletePage = new System.Windows.Forms.MenuItem();
			this.menuItemData = new System.Windows.Forms.MenuItem();
			this.menuItemDataImport = new System.Windows.Forms.MenuItem();
			this.mnuDownloadHistoricalData = new System.Windows.Forms.MenuItem();
			this.mnuSeparator1 = new System.Windows.Forms.MenuItem();
			this.mnuExportReportData = new System.Windows.Forms.MenuItem();
			this.menuItem6 = new System.Windows.Forms.MenuItem();
			this.mnuCopyDatabase = new System.Windows.Forms.MenuItem();
			this.menuItemFormat = new System.Windows.Forms.MenuItem();
			this.menuItemTools = new System.Windows.Forms.MenuItem();
			this.menuItemToolsLiveViewEditor = new System.Windows.Forms.MenuItem();
			this.menuItem4 = new System.Windows.Forms.MenuItem();
			this.menuItemEmailAccount = new System.Windows.Forms.MenuItem();
			this.menuItem5 = new System.Windows.Forms.MenuItem();
			this.menuItemAutoPollManager = new System.Windows.Forms.MenuItem();
			this.menuItemWindow = new System.Windows.Forms.MenuItem();
			this.menuItemSeldatixExplorer = new System.Windows.Forms.MenuItem();
			this.menuItemHelp = new System.Windows.Forms.MenuItem();
			this.mnuHelp_Contents = new System.Windows.Forms.MenuItem();
			this.mnuHelp_Index = new System.Windows.Forms.MenuItem();
			this.menuItem7 = new System.Windows.Forms.MenuItem();
			this.menuItemHelpAbout = new System.Windows.Forms.MenuItem();
			this.menuItem3 = new System.Windows.Forms.MenuItem();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.SuspendLayout();
			// 
			// statusBar1
			// 
			this.statusBar1.Location = new System.Drawing.Point(0, 615);
			this.statusBar1.Name = "statusBar1";
			this.statusBar1.Size = new System.Drawing.Size(808, 22);
			this.statusBar1.TabIndex = 1;
			// 
			// mainMenuSeldatix
			// 
			this.mainMenuSeldatix.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFile,
            this.menuItemEdit,
            this.menuItemView,
            this.menuItemConnect,
            this.menuItemReports,
            this.menuItemData,
            this.menuItemFormat,
            this.menuItemTools,
            this.menuItemWindow,
            this.menuItemHelp,
            this.menuItem3});
			// 
			// menuItemFile
			// 
			this.menuItemFile.Index = 0;
			this.menuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFileNew,
            this.menuItemFileOpen,
            this.menuItemFileClose,
            this.menuItemFileSeparator01,
            this.menuItemFileSave,
            this.menuItemSaveAs,
            this.mnuSeparator,
            this.mnuPrint,
            this.menuItemFileSeparator02,
            this.menuItemFileExit});
			this.menuItemFile.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFile.Text = "&File";
			// 
			// menuItemFileNew
			// 
			this.menuItemFileNew.Enabled = false;
			this.menuItemFileNew.Index = 0;
			this.menuItemFileNew.MergeOrder = 2;
			this.menuItemFileNew.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileNew.Text = "&New";
			// 
			// menuItemFileOpen
			// 
			this.menuItemFileOpen.Enabled = false;
			this.menuItemFileOpen.Index = 1;
			this.menuItemFileOpen.MergeOrder = 3;
			this.menuItemFileOpen.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileOpen.Text = "&Open";
			// 
			// menuItemFileClose
			// 
			this.menuItemFileClose.Enabled = false;
			this.menuItemFileClose.Index = 2;
			this.menuItemFileClose.MergeOrder = 4;
			this.menuItemFileClose.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileClose.Text = "&Close";
			// 
			// menuItemFileSeparator01
			// 
			this.menuItemFileSeparator01.Index = 3;
			this.menuItemFileSeparator01.MergeOrder = 19;
			this.menuItemFileSeparator01.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileSeparator01.Text = "-";
			// 
			// menuItemFileSave
			// 
			this.menuItemFileSave.Enabled = false;
			this.menuItemFileSave.Index = 4;
			this.menuItemFileSave.MergeOrder = 20;
			this.menuItemFileSave.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileSave.Text = "&Save";
			// 
			// menuItemSaveAs
			// 
			this.menuItemSaveAs.Enabled = false;
			this.menuItemSaveAs.Index = 5;
			this.menuItemSaveAs.MergeOrder = 21;
			this.menuItemSaveAs.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemSaveAs.Text = "Save &As";
			// 
			// mnuSeparator
			// 
			this.mnuSeparator.Index = 6;
			this.mnuSeparator.MergeOrder = 700;
			this.mnuSeparator.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuSeparator.Text = "-";
			// 
			// mnuPrint
			// 
			this.mnuPrint.Enabled = false;
			this.mnuPrint.Index = 7;
			this.mnuPrint.MergeOrder = 701;
			this.mnuPrint.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuPrint.Text = "&Print...";
			// 
			// menuItemFileSeparator02
			// 
			this.menuItemFileSeparator02.Index = 8;
			this.menuItemFileSeparator02.MergeOrder = 999;
			this.menuItemFileSeparator02.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileSeparator02.Text = "-";
			// 
			// menuItemFileExit
			// 
			this.menuItemFileExit.Index = 9;
			this.menuItemFileExit.MergeOrder = 1000;
			this.menuItemFileExit.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFileExit.Text = "E&xit Seldatix";
			this.menuItemFileExit.Click += new System.EventHandler(this.menuItemFileExit_Click);
			// 
			// menuItemEdit
			// 
			this.menuItemEdit.Enabled = false;
			this.menuItemEdit.Index = 1;
			this.menuItemEdit.MergeOrder = 1;
			this.menuItemEdit.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemEdit.Text = "&Edit";
			// 
			// menuItemView
			// 
			this.menuItemView.Enabled = false;
			this.menuItemView.Index = 2;
			this.menuItemView.MergeOrder = 2;
			this.menuItemView.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemView.Text = "&View";
			// 
			// menuItemConnect
			// 
			this.menuItemConnect.Index = 3;
			this.menuItemConnect.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemConnectComponentView,
            this.menuItemConnectLiveView});
			this.menuItemConnect.MergeOrder = 5;
			this.menuItemConnect.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemConnect.Text = "&Connect";
			// 
			// menuItemConnectComponentView
			// 
			this.menuItemConnectComponentView.Index = 0;
			this.menuItemConnectComponentView.Text = "&Diagnostic View";
			this.menuItemConnectComponentView.Visible = false;
			// 
			// menuItemConnectLiveView
			// 
			this.menuItemConnectLiveView.Index = 1;
			this.menuItemConnectLiveView.Text = "Live View";
			this.menuItemConnectLiveView.Click += new System.EventHandler(this.menuItemConnectLiveView_Click);
			// 
			// menuItemReports
			// 
			this.menuItemReports.Index = 4;
			this.menuItemReports.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemReportsNew,
            this.menuItem1,
            this.menuItemReportsOpen,
            this.mnuOpenBinary,
            this.menuItemReportsSeparator01,
            this.menuItem2,
            this.menuItemReportsEditPage,
            this.menuItemReportsDeletePage});
			this.menuItemReports.MergeOrder = 15;
			this.menuItemReports.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReports.Text = "&Reports";
			// 
			// menuItemReportsNew
			// 
			this.menuItemReportsNew.Index = 0;
			this.menuItemReportsNew.MergeOrder = 1;
			this.menuItemReportsNew.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReportsNew.Text = "&New";
			this.menuItemReportsNew.Click += new System.EventHandler(this.menuItemReportsNew_Click);
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 1;
			this.menuItem1.MergeOrder = 9;
			this.menuItem1.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItem1.Text = "-";
			// 
			// menuItemReportsOpen
			// 
			this.menuItemReportsOpen.Index = 2;
			this.menuItemReportsOpen.MergeOrder = 11;
			this.menuItemReportsOpen.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReportsOpen.Text = "&Open Template...";
			this.menuItemReportsOpen.Click += new System.EventHandler(this.menuItemReportsOpen_Click);
			// 
			// mnuOpenBinary
			// 
			this.mnuOpenBinary.Index = 3;
			this.mnuOpenBinary.MergeOrder = 12;
			this.mnuOpenBinary.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuOpenBinary.Text = "Open &Binary...";
			this.mnuOpenBinary.Click += new System.EventHandler(this.mnuOpenBinary_Click);
			// 
			// menuItemReportsSeparator01
			// 
			this.menuItemReportsSeparator01.Index = 4;
			this.menuItemReportsSeparator01.MergeOrder = 25;
			this.menuItemReportsSeparator01.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReportsSeparator01.Text = "-";
			// 
			// menuItem2
			// 
			this.menuItem2.Enabled = false;
			this.menuItem2.Index = 5;
			this.menuItem2.MergeOrder = 29;
			this.menuItem2.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItem2.Text = "&Insert Page";
			// 
			// menuItemReportsEditPage
			// 
			this.menuItemReportsEditPage.Enabled = false;
			this.menuItemReportsEditPage.Index = 6;
			this.menuItemReportsEditPage.MergeOrder = 30;
			this.menuItemReportsEditPage.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReportsEditPage.Text = "&Edit Page";
			// 
			// menuItemReportsDeletePage
			// 
			this.menuItemReportsDeletePage.Enabled = false;
			this.menuItemReportsDeletePage.Index = 7;
			this.menuItemReportsDeletePage.MergeOrder = 31;
			this.menuItemReportsDeletePage.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemReportsDeletePage.Text = "&Delete Page";
			// 
			// menuItemData
			// 
			this.menuItemData.Index = 5;
			this.menuItemData.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemDataImport,
            this.mnuDownloadHistoricalData,
            this.mnuSeparator1,
            this.mnuExportReportData,
            this.menuItem6,
            this.mnuCopyDatabase});
			this.menuItemData.MergeOrder = 16;
			this.menuItemData.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemData.Text = "D&ata";
			// 
			// menuItemDataImport
			// 
			this.menuItemDataImport.Index = 0;
			this.menuItemDataImport.MergeOrder = 5;
			this.menuItemDataImport.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemDataImport.Text = "&Import Historical Data File...";
			this.menuItemDataImport.Click += new System.EventHandler(this.menuItemDataImport_Click);
			// 
			// mnuDownloadHistoricalData
			// 
			this.mnuDownloadHistoricalData.Index = 1;
			this.mnuDownloadHistoricalData.MergeOrder = 6;
			this.mnuDownloadHistoricalData.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuDownloadHistoricalData.Text = "&Direct Download...";
			this.mnuDownloadHistoricalData.Click += new System.EventHandler(this.mnuDownloadHistoricalData_Click);
			// 
			// mnuSeparator1
			// 
			this.mnuSeparator1.Index = 2;
			this.mnuSeparator1.MergeOrder = 10;
			this.mnuSeparator1.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuSeparator1.Text = "-";
			// 
			// mnuExportReportData
			// 
			this.mnuExportReportData.Enabled = false;
			this.mnuExportReportData.Index = 3;
			this.mnuExportReportData.MergeOrder = 11;
			this.mnuExportReportData.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.mnuExportReportData.Text = "E&xport Report Data...";
			// 
			// menuItem6
			// 
			this.menuItem6.Index = 4;
			this.menuItem6.Text = "-";
			// 
			// mnuCopyDatabase
			// 
			this.mnuCopyDatabase.Index = 5;
			this.mnuCopyDatabase.Text = "&Export/Replace database...";
			this.mnuCopyDatabase.Click += new System.EventHandler(this.mnuCopyDatabase_Click);
			// 
			// menuItemFormat
			// 
			this.menuItemFormat.Enabled = false;
			this.menuItemFormat.Index = 6;
			this.menuItemFormat.MergeOrder = 18;
			this.menuItemFormat.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFormat.Text = "F&ormat";
			// 
			// menuItemTools
			// 
			this.menuItemTools.Index = 7;
			this.menuItemTools.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemToolsLiveViewEditor,
            this.menuItem4,
            this.menuItemEmailAccount,
            this.menuItem5,
            this.menuItemAutoPollManager});
			this.menuItemTools.MergeOrder = 20;
			this.menuItemTools.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemTools.Text = "Tools";
			// 
			// menuItemToolsLiveViewEditor
			// 
			this.menuItemToolsLiveViewEditor.Index = 0;
			this.menuItemToolsLiveViewEditor.Text = "Live View Designer";
			this.menuItemToolsLiveViewEditor.Click += new System.EventHandler(this.menuItemToolsLiveViewEditor_Click);
			// 
			// menuItem4
			// 
			this.menuItem4.Index = 1;
			this.menuItem4.Text = "-";
			// 
			// menuItemEmailAccount
			// 
			this.menuItemEmailAccount.Index = 2;
			this.menuItemEmailAccount.Text = "Outgoing E-Mail Server...";
			this.menuItemEmailAccount.Click += new System.EventHandler(this.menuItemEmailAccount_Click);
			// 
			// menuItem5
			// 
			this.menuItem5.Index = 3;
			this.menuItem5.Text = "-";
			// 
			// menuItemAutoPollManager
			// 
			this.menuItemAutoPollManager.Index = 4;
			this.menuItemAutoPollManager.Text = "AutoPoll Manager";
			this.menuItemAutoPollManager.Click += new System.EventHandler(this.menuItemAutoPollManager_Click);
			// 
			// menuItemWindow
			// 
			this.menuItemWindow.Index = 8;
			this.menuItemWindow.MdiList = true;
			this.menuItemWindow.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemSeldatixExplorer});
			this.menuItemWindow.MergeOrder = 30;
			this.menuItemWindow.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemWindow.Text = "&Window";
			// 
			// menuItemSeldatixExplorer
			// 
			this.menuItemSeldatixExplorer.Index = 0;
			this.menuItemSeldatixExplorer.Text = "&Seldatix Explorer";
			this.menuItemSeldatixExplorer.Click += new System.EventHandler(this.menuItemSeldatixExplorer_Click);
			// 
			// menuItemHelp
			// 
			this.menuItemHelp.Index = 9;
			this.menuItemHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuHelp_Contents,
            this.mnuHelp_Index,
            this.menuItem7,
            this.menuItemHelpAbout});
			this.menuItemHelp.MergeOrder = 40;
			this.menuItemHelp.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemHelp.Text = "&Help";
			// 
			// mnuHelp_Contents
			// 
			this.mnuHelp_Contents.Index = 0;
			this.mnuHelp_Contents.Text = "&Contents";
			this.mnuHelp_Contents.Click += new System.EventHandler(this.mnuHelp_Contents_Click);
			// 
			// mnuHelp_Index
			// 
			this.mnuHelp_Index.Index = 1;
			this.mnuHelp_Index.Text = "&Index";
			this.mnuHelp_Index.Click += new System.EventHandler(this.mnuHelp_Index_Click);
			// 
			// menuItem7
			// 
			this.menuItem7.Index = 2;
			this.menuItem7.Text = "-";
			// 
			// menuItemHelpAbout
			// 
			this.menuItemHelpAbout.Index = 3;
			this.menuItemHelpAbout.Text = "&About Seldatix";
			this.menuItemHelpAbout.Click += new System.EventHandler(this.menuItemHelpAbout_Click);
			// 
			// menuItem3
			// 
			this.menuItem3.Index = 10;
			this.menuItem3.Text = "SmartSeries Tester";
			this.menuItem3.Visible = false;
			this.menuItem3.Click += new System.EventHandler(this.menuItemSmartSeriesTester_Click);
			// 
			// SeldatixForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(808, 637);
			this.Controls.Add(this.statusBar1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.IsMdiContainer = true;
			this.Menu = this.mainMenuSeldatix;
			this.Name = "SeldatixForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Fabrikam Seldatix";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Seldatix_Closing);
			this.Load += new System.EventHandler(this.Seldatix_Load);
			this.ResumeLayout(false);

		}
		#endregion //Methods
		#region Event Handlers
		private void Seldatix_Load(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// A running AutoPoll Manager takes priority over the connected-controller prompt. The
		/// manager is asked only when it was opened (AutoPollIsRunning).
		/// Answering No brings the manager forward and cancels the close. Answering Yes closes the
		/// manager first.
		/// </summary>
		private void Seldatix_Closing(object sender, CancelEventArgs e)
		{
			if (this.autoPollIsRunning && Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance.IsStarted) {
				DialogResult response = MessageBox.Show("Seldatix has detected that the AutoPoll Manager is running and/or open.\r\nIf you close Seldatix, AutoPoll will also be closed and will stop executing any schedules that may be in the que.\r\n\r\nAre you sure you want to close Seldatix?\r\nClick Yes to close Seldatix.\r\nClick No to keep Seldatix open and continue running the AutoPoll Manager.", "Closing Seldatix Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
				if (response != DialogResult.Yes) {
					Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance.Show();
					Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance.BringToFront();
					e.Cancel = true;
				} else {
					Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance.Close();
					e.Cancel = false;
				}
			} else if (this.controller != null && this.controller.Connected) {
				DialogResult response = MessageBox.Show("You are currently connected to a controller. Are you sure you want to close Seldatix?\r\n\r\nClick Yes to close Seldatix. Click No to keep Seldatix open.", "Exit Seldatix", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
				if (response == DialogResult.Yes) {
					e.Cancel = false;
				} else {
					e.Cancel = true;
				}
			} else {
				e.Cancel = false;
			}
		}

		#region Menu Item Events
		private void menuItemHelpAbout_Click(object sender, System.EventArgs e)
		{
			// Shown modally, with this form as the owner.
			HelpAboutDialog dialog = new HelpAboutDialog();
			dialog.ShowDialog(this);
		}




		private void menuItemReportsOpen_Click(object sender, System.EventArgs e)
		{
			// Each click creates a new non-modal MDI child. Earlier instances are not reused.
			OpenReportTemplate openReportForm = new OpenReportTemplate();
			openReportForm.MdiParent = this;
			openReportForm.Show();
		}

		private void menuItemReportsNew_Click(object sender, System.EventArgs e)
		{
			ReportSetup newReport = new ReportSetup();
			newReport.MdiParent = this;
			newReport.Show();
		}

		private void menuItemConnectLiveView_Click(object sender, System.EventArgs e)
		{
			// These are the defaults. A controller with no matching row, or with a type ID outside
			// 1 to 7, is treated as Multiflex.
			int controllerID = -1;
			ControllerType controllerType = ControllerType.Multiflex;
			try {
				// Any exception while reading the selection or querying the type shows the same
				// "select a controller" warning as an unselected explorer.
				if (this.componentSetupForm.ControllerID > 0) {
					controllerID = this.componentSetupForm.ControllerID;
					dbWrapper.DataAccessOleDbStyle da = new dbWrapper.DataAccessOleDbStyle();
					string sql = "SELECT lControllerTypeID FROM tblController WHERE lControllerID = " + controllerID;
					da.NewConnection();
					DataSet dsControllerType = da.QueryWithDataset(sql, "ControllerType");
					da.CloseConnection();
					foreach (DataRow row in dsControllerType.Tables[0].Rows) {
						// The database type ID is read as text. IDs 3 and 4 both map to Multiflex;
						// for example, "5" becomes Aegis and "7" becomes ProMix.
						switch (row["lControllerTypeID"].ToString()) {
							case "1":
								controllerType = ControllerType.SmartAS;
								break;
							case "2":
								controllerType = ControllerType.SmartFlex;
								break;
							case "3":
								controllerType = ControllerType.Multiflex;
								break;
							case "4":
								controllerType = ControllerType.Multiflex;
								break;
							case "5":
								controllerType = ControllerType.Aegis;
								break;
							case "6":
								controllerType = ControllerType.DCM;
								break;
							case "7":
								controllerType = ControllerType.ProMix;
								break;
						}
						//If the Controller is a SmartSeries controller, show a messagebox and return
						if (controllerType == ControllerType.SmartAS || controllerType == ControllerType.SmartFlex || controllerType == ControllerType.SmartSeries) {
							MessageBox.Show("Sorry, Seldatix only supports LiveViews with Multiflex controllers.\r\nThe SmartSeries controllers (Flex/AS) can be used in AutoPoll and Direct Download ONLY.", "Invalid Controller Type", MessageBoxButtons.OK);
							this.componentSetupForm.Show();
							return;
						}
					}
				} else {
					MessageBox.Show(this, "Please select a Controller from the Seldatix Explorer window.", "Controller Connect", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					this.componentSetupForm.Show();
					return;
				}
			} catch {
				MessageBox.Show(this, "Please select a Controller from the Seldatix Explorer window.", "Controller Connect", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				this.componentSetupForm.Show();
				return;
			}
			// The password is asked for every supported type. Cancelling returns to the explorer
			// without connecting.
			UserPassword changePassword = new UserPassword();
			string controllerPassword = string.Empty;
			DialogResult result = changePassword.ShowDialog();
			if (result == DialogResult.OK) {
				controllerPassword = changePassword.txtPassword.Text.Trim();
			} else {
				this.componentSetupForm.Show();
				return;
			}

			// Multiflex path: reuse or build a controller object, choose a view file, connect, log
			// on and start the live view.
			if (controllerType == ControllerType.Multiflex) {
				string viewsFolder = System.IO.Path.Combine(Application.StartupPath, @"Live View\Custom Views");
				string viewFilePath = "";
					bool result1 = false;
					//Instantiate the database object
					SeldatixMSAccessDB database = new SeldatixMSAccessDB(this.msAccessDatabasePath);

					//Check to see if the LiveView form is instantiated
					if (this.liveViewForm == null) {
						this.liveViewForm = new LiveViewForm(this.APP_DATA);
						this.liveViewForm.MdiParent = this;
					}
					this.componentSetupForm.Hide();

					// The existing controller object is kept only when it belongs to the
					// controller selected in the explorer. Otherwise a new one is built from the
					// explorer's connection settings.
					if (this.controller == null || this.controller.ControllerID != this.componentSetupForm.ControllerID) {
						//Set the controller to null
						this.controller = null;

						//Check to see if the connection is via modem or TCPIP
						ConnectionType connectionType;
						if (this.componentSetupForm.ModemConnection) {
							connectionType = ConnectionType.Modem;
						} else {
							connectionType = ConnectionType.TCPIP;
						}

						//Instantiate the controller
						switch (connectionType) {
							case ConnectionType.Modem:
								// The modem variant dials the explorer's phone number on a named
								// serial port; for example, COMPort 3 gives "COM3".
								this.controller = new MultiflexM10Controller(this.componentSetupForm.Phone, "COM" + this.componentSetupForm.COMPort.ToString());
								this.controller.Password = controllerPassword;
								this.controller.Name = this.componentSetupForm.ControllerName;
								break;
							case ConnectionType.TCPIP:
								this.controller = new MultiflexM10Controller(this.componentSetupForm.ControllerHost, Convert.ToInt32(this.componentSetupForm.ControllerPort));
								this.controller.Password = controllerPassword;
								this.controller.Name = this.componentSetupForm.ControllerName;
								break;
						}
						this.controller.ControllerID = this.componentSetupForm.ControllerID;
						this.controller.LogFilePath = this.seldatixComponentsFolder;
						this.controller.Logging = false;

						//Setup the DisconnectedEvent Handler
						this.controller.OnDisconnected += new Controller.DisconnectedEventHandler(controller_OnDisconnected);
					}

					//Read the LastConnectedLiveViewPath property from the database
					this.controller.LastConnectedLiveViewPath = database.ReadLastConnectedLiveViewPath(this.controller.ControllerID);

					//Check that the property has a value, if so, validate that the path is still valid.
					if ((this.controller.LastConnectedLiveViewPath.Length > 0 && System.IO.File.Exists(this.controller.LastConnectedLiveViewPath)) && !(this.controller.Connected)) {
						viewFilePath = this.controller.LastConnectedLiveViewPath;
					} else {
						//Setup the objects for the Open File Dialog
						OpenFileDialog dialogOpenLiveView = new OpenFileDialog();
						dialogOpenLiveView.RestoreDirectory = true;
						dialogOpenLiveView.CheckPathExists = true;
						dialogOpenLiveView.CheckFileExists = true;
						dialogOpenLiveView.DefaultExt = DEFAULT_FILE_EXT;

						//If the folder does not exist, create the directory.
						if (!System.IO.Directory.Exists(viewsFolder)) {
							// The folder is created if missing, so the dialog can open in it.
							System.IO.Directory.CreateDirectory(viewsFolder);
						}
						dialogOpenLiveView.InitialDirectory = viewsFolder;
						if (dialogOpenLiveView.ShowDialog() != DialogResult.OK) {
							return;
						}
						viewFilePath = dialogOpenLiveView.FileName;
					}

					//Check the connectivity
					if (!(this.controller.Connected)) {
						// result1 records Connect and then Logon. It stays false unless both
						// succeed on this path; an already connected controller counts as success.
						if (result1 = this.controller.Connect()) {
							if (result1 = this.controller.Logon(this.controller.Password)) {
								if (this.controller != null) {
									//Store the LastConnectedLiveViewPath in the database
									database.UpdateLastConnectedLiveViewPath(this.controller.ControllerID, viewFilePath);
									this.liveViewForm.Start(this.controller, viewFilePath);
									this.liveViewForm.WindowState = FormWindowState.Maximized;
									this.liveViewForm.Show();
									this.liveViewForm.Refresh();
									this.controller.DownloadFullConfiguration();
									this.controller.StartAutomaticUpdate();
								} else {
									this.componentSetupForm.Show();
								}
							} else {
								MessageBox.Show("Invalid Password.\r\nThe controller could not authenticate your password.\r\n\r\nKeep in mind that Multiflex Passwords are Case-Sensitive.\r\n\r\nIf you know you are sending the correct password and you continue to get this message, the most probable causes are:\r\n\t1. The password has been changed by another user.\r\n\t2. The password has been changed due to a Firmware Upgrade.", "Logon Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
								this.componentSetupForm.Show();
							}
						} else {
							this.componentSetupForm.Show();
						}
					} else {
						// An already connected controller only restarts the live view with the
						// chosen file and stores that path; no new connect or logon takes place.
						result1 = true;
						this.liveViewForm.Start(this.controller, viewFilePath);
						//Store the LastConnectedLiveViewPath in the database
						database.UpdateLastConnectedLiveViewPath(this.controller.ControllerID, viewFilePath);
						this.liveViewForm.Refresh();
					}
					// Any failure drops the controller object, so the next attempt starts from a
					// new one.
					if (!result1) {
						this.controller = null;
						return;
					}
			} else if (controllerType == ControllerType.Aegis || controllerType == ControllerType.DCM || controllerType == ControllerType.ProMix) {
				// Aegis, DCM and ProMix reach the controller through a browser. Over a modem, a
				// PPP link is dialled first.
				if (this.componentSetupForm.ModemConnection) {
					int port = 80;
					// A blank or non-numeric port falls back to 80; for example, "abc" gives 80
					// and "8080" gives 8080.
					if (!int.TryParse(this.componentSetupForm.ControllerPort, out port)) {
						port = 80;
					}
					this.ppp = new PPP(this.componentSetupForm.Phone, port, this.componentSetupForm.ControllerHost, "Aegis");
					this.ppp.OnConnected += new PPP.OnConnectedHandler(ppp_OnConnected);
					this.ppp.OnDisconnected += new PPP.OnDiscconnectedHandler(ppp_OnDisconnected);
					this.pppStatusInfo.labelStatus.Text = "Creating PPP Connection...";
					this.pppStatusInfo.progressBarStatus.Style = ProgressBarStyle.Marquee;
					this.pppStatusInfo.Title = "Point-to-Point Protocol";
					this.pppStatusInfo.Show();
					try {
						this.ppp.DialPppConnection();
					} catch (Exception exception) {
						// If dialling throws, the PPP connection is deleted and the full exception
						// is shown. pppIsConnected is not changed here.
						this.ppp.DeletePppConnection();
						MessageBox.Show(exception.ToString());
					}
				}
				// TCP/IP skips dialling. A modem connection continues only once ppp_OnConnected
				// has set pppIsConnected.
				if (this.pppIsConnected || this.componentSetupForm.TCPIPConnection) {
					this.pppStatusInfo.Hide();
					try {
						string url = this.componentSetupForm.ControllerHost + ":" + this.componentSetupForm.ControllerPort;
						if (!url.StartsWith("http://")) {
							url = "http://" + url;
						}
						Uri webAddress;
						// If the text does not form an absolute URI, no browser opens and no
						// message is shown.
						if (Uri.TryCreate(url, UriKind.Absolute, out webAddress)) {
							this.aegisBrowser = new AegisBrowser(webAddress, controllerPassword, this.componentSetupForm.ControllerName);
							// The serial number, disconnect and connection-error events are wired
							// before Show, so events raised on the first load are handled.
							this.aegisBrowser.SerialNumberAvailable += new AegisBrowser.SerialNumberAvailableHandler(aegisBrowser_SerialNumberAvailable);
							this.aegisBrowser.MdiParent = this;
							this.aegisBrowser.OnDisconnect += new AegisBrowser.OnDisconnectHandler(aegisBrowser_OnDisconnect);
							this.aegisBrowser.OnConnectionError += new AegisBrowser.ConnectionErrorHandler(aegisBrowser_OnConnectionError);
							this.aegisBrowser.Show();
						}
					} catch (Exception exception) {
						// On failure, the PPP link is deleted, and the browser's OnDisconnect
						// handler is removed before it is closed, so aegisBrowser_OnDisconnect
						// does not also run.
						MessageBox.Show(exception.Message);
						if (this.ppp != null) {
							this.ppp.DeletePppConnection();
						}
						if (this.aegisBrowser != null) {
							this.aegisBrowser.OnDisconnect -= new AegisBrowser.OnDisconnectHandler(aegisBrowser_OnDisconnect);
							this.aegisBrowser.Close();
						}
					}
				}
			}
		}

		private void aegisBrowser_OnConnectionError(object sender, EventArgs e)
		{
			MessageBox.Show("Unable to connect to the controller.\r\nPossible causes:\r\n1. Wrong password\r\n2. Faulty wiring\r\n3. Wrong IP Address and/or Phone Number.", "Authentication Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			// Both handlers are removed first, so neither aegisBrowser_OnDisconnect nor
			// ppp_OnDisconnected runs for this teardown. The PPP connection is then deleted rather
			// than just disconnected.
			this.aegisBrowser.OnConnectionError -= new AegisBrowser.ConnectionErrorHandler(aegisBrowser_OnConnectionError);
			this.aegisBrowser.OnDisconnect -= new AegisBrowser.OnDisconnectHandler(aegisBrowser_OnDisconnect);
			if (this.ppp != null) {
				//Dereference the PPP Disconnected event handler
				this.ppp.OnDisconnected -= new PPP.OnDiscconnectedHandler(ppp_OnDisconnected);
				this.ppp.DeletePppConnection();
			}
			if (this.aegisBrowser != null) {
				this.aegisBrowser.Close();
			}
		}

		private void ppp_OnDisconnected(object sender, EventArgs e)
		{
			//Dereference the PPP Disconnected event handler
			this.ppp.OnDisconnected -= new PPP.OnDiscconnectedHandler(ppp_OnDisconnected);
			try {
				//If the browser is already open, close the browser window.
				if (this.aegisBrowser != null) {
					this.aegisBrowser.Close();
				}
			} catch {
				// This message appears only when closing the browser throws.
				MessageBox.Show("The PPP connection has been disconnected.");
			}
		}

		private void ppp_OnConnected(object sender, EventArgs e)
		{
			pppIsConnected = true;
		}

		private void aegisBrowser_OnDisconnect(object sender, EventArgs e)
		{
			// Closing the browser and dropping the link sit in separate try blocks, so a failure
			// in one still lets the other run. Here the PPP link is only disconnected; the error
			// paths above delete it.
			try {
				if (this.aegisBrowser != null) {
					this.aegisBrowser.Close();
				}
			} catch (Exception ex) {
				MessageBox.Show("An error occurred while trying to close the Aegis browser.\r\n" + ex.Message);
			}
			try {
				if (this.ppp != null) {
					this.ppp.Disconnect();
				}
			} catch (Exception ex) {
				MessageBox.Show("An error occurred while trying to close the PPP connection.\r\n" + ex.Message);
			}
		}

		private void aegisBrowser_SerialNumberAvailable(object sender, EventArgs e)
		{
			//Type check
			if (sender is AegisBrowser) {
				// The sender replaces the stored browser window.
				this.aegisBrowser = sender as AegisBrowser;
				// The controller ID is the explorer's selection when the event fires, not
				// necessarily the one used to connect.
				this.SetAegisSerialNumber(this.aegisBrowser, this.componentSetupForm.ControllerID);
			}
		}

		private void SetAegisSerialNumber(AegisBrowser aegis, int controllerID)
		{
			try {
				string serialNumber = aegis.SerialNumber;
				// Only serial numbers that are 9 characters long after trimming are stored; any
				// other length is ignored without a message.
				if (serialNumber.Trim().Length == 9) {
					dbWrapper.DataAccessOleDbStyle da = new dbWrapper.DataAccessOleDbStyle();
					// Single quotes are doubled to stay inside the SQL literal; for example, A'B
					// becomes A''B.
					string sql = "UPDATE tblController SET sSerialNumber = '" + serialNumber.Replace("'", "''") + "' WHERE lControllerID = " + controllerID;
					da.NewConnection();
					da.ExecuteNonQuery(sql);
					da.CloseConnection();
				}
			} catch (Exception ex) {
				// A null serial number or a database failure ends here, and the full exception
				// text is shown.
				MessageBox.Show("An error occurred trying to associate the controller Serial Number with its Primary Key.\r\n" + ex.ToString(), "Database Error", MessageBoxButtons.OK);
			}
		}

		private void controller_OnDisconnected(object sender, EventArgs e)
		{
            // With the field cleared, closing no longer warns about a connection, and the next
            // Live View builds a new controller.
            this.controller = null;
			this.componentSetupForm.Show();
		}

		/// <summary>
		/// Launches the Live View Design and Editing Form
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void menuItemToolsLiveViewEditor_Click(object sender, EventArgs e)
		{
			this.OpenLiveViewEditor();
		}

		private void OpenLiveViewEditor()
		{
			bool formAlreadyOpen = false;
			// The loop does not stop at the first match, so every open editor is brought forward
			// and maximized.
			for (int i = 0; i < this.MdiChildren.Length; i++) {
				if (this.MdiChildren[i].GetType() == typeof(LiveViewEditorForm)) {
					this.MdiChildren[i].BringToFront();
					this.MdiChildren[i].WindowState = FormWindowState.Maximized;
					this.MdiChildren[i].Show();
					formAlreadyOpen = true;
				}
			}

			//If the form is not already open, then create a new instance of the form
			if (!formAlreadyOpen) {
				// A new editor is created only when none is open.
				LiveViewEditorForm editor = new LiveViewEditorForm(this.APP_DATA);
				editor.MdiParent = this;
				editor.WindowState = FormWindowState.Maximized;
				editor.Show();
			}
		}
		private void menuItemSeldatixExplorer_Click(object sender, EventArgs e)
		{
			this.componentSetupForm.Show();
		}

		private void menuItemFileExit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		#region Methods

		private void OpenAutoPollManager(bool minimizeWindowState, bool runSchedules)
		{
			// The manager is a single shared instance, so its window state and parent persist
			// between calls.
			var manager = Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance;
		
			if (minimizeWindowState) {
				manager.WindowState = FormWindowState.Minimized;	
			} else {
				manager.WindowState = FormWindowState.Normal;
			}
			
			manager.BringToFront();
			// The parent is set before Show, so the manager knows this form from its first
			// display.
			manager.SetParentForm(this);
			manager.Show();

			// Marks AutoPoll as running for the closing prompt, even when no schedules are
			// executed.
			this.autoPollIsRunning = true;

			// After Show, a minimized manager is forced visible, and otherwise the window state is
			// set to Normal again.
			if (manager.WindowState == FormWindowState.Minimized) {
				manager.Visible = true; //Ensure the form is visible if the autopoll manager gets minimized
				manager.BringToFront();
			} else {
				manager.WindowState = FormWindowState.Normal;
				manager.Show();
			}

			// Schedules run from startup only when autopoll-start is set. The menu entry passes
			// false, so it never runs them.
			if (runSchedules) {
				manager.ExecuteAutoPollSchedules();
			}
		}

		private void menuItemAutoPollManager_Click(object sender, EventArgs e)
		{
			OpenAutoPollManager(false, false);
		}

		#endregion

		private void menuItemEmailAccount_Click(object sender, System.EventArgs e)
		{
			OpenSmtpConfigForm();
		}

		private void OpenSmtpConfigForm()
		{
			// A single shared instance, shown as a top-level window rather than an MDI child. Both
			// the menu and the explorer's request come here.
			var smtp = Torlelio.Seldatix.Email.Accounts.Setup.Instance;
			smtp.BringToFront();
			smtp.Show();
		}

		#region Class Event Handlers
		private void componentSetupForm_AutoPollChanged()
		{
			var manager = Torlelio.Seldatix.AutoPolling.Forms.Manager.Instance;
			// The manager started here knows this window too, so that exiting warns that AutoPoll
			// runs and the manager's own close and Open Seldatix reach it.
			manager.SetParentForm(this);
			// The manager is notified of the change first and then runs its schedules.
			// autoPollIsRunning is not set here, so the closing prompt depends on the manager
			// having been opened through OpenAutoPollManager.
			manager.AutoPollUpdated();
			manager.ExecuteAutoPollSchedules();
		}

		private void componentSetupForm_OnControllerConnect()
		{
			// The explorer's connect request takes the same path as the Live View menu, with a
			// null sender.
			this.menuItemConnectLiveView_Click(null, EventArgs.Empty);
		}
		#endregion //Class Event Handlers

		#endregion //Event Handlers

		private void menuItemDataImport_Click(object sender, EventArgs e)
		{
			this.openFileDialog1.InitialDirectory = @"[DesktopFolder]";
			// openFileDialog1 is shared with mnuOpenBinary_Click, so the filter and index are set
			// again on every use.
			this.openFileDialog1.Filter = "Seldatix Historical Data Files(*.txz;*.txd)|*.txz;*.txd|All files (*.*)|*.*";
			this.openFileDialog1.FilterIndex = 1;
			this.openFileDialog1.RestoreDirectory = true;

			DialogResult dResult = this.openFileDialog1.ShowDialog();
			if (dResult == DialogResult.OK) {
				ImportHistoricalDataFile(this.openFileDialog1.FileName);
			}
		}

		#region Import Historical Data File Methods
		/// <summary>
		/// Static so that Main can import a file without creating a window.
		/// </summary>
		private static void ImportHistoricalDataFile(string fileFullPath)
		{
			try {
				string operatingFilePath = fileFullPath;
				// Any path that contains ".txz", compared case-sensitively, is unzipped to a
				// temporary .txd file first. Other paths are parsed directly.
				if (operatingFilePath.IndexOf(".txz") >= 0) {
					operatingFilePath = SeldatixForm.DecompressTxzFile(operatingFilePath);
					if (operatingFilePath == null) {
						MessageBox.Show("An error occurred trying to unzip the .txz file.", "Decompress Historical Data File", MessageBoxButtons.OK, MessageBoxIcon.Error);
						return;
					}
				}
				FileInfo file = new FileInfo(operatingFilePath);
				// A null result means the file could not be read as Multiflex historical data.
				DataSet dsHistory = Torlelio.Seldatix.AutoPolling.Communication.Multiflex.Parser.ConvertHistoricalDataToDataSet(file);
				if (dsHistory != null) {
					// The serial number comes from the first row of controller_history_cnd. An
					// empty table throws here, and the outer catch shows the exception.
					string testSerialNumber = dsHistory.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString();
						if (testSerialNumber != "M00050005") {
							MultiflexHistoricalDataProcessor processor = new MultiflexHistoricalDataProcessor();
							// Only files whose serial number differs from the rejected value reach
							// the processor.
							processor.ProcessMultiflexHistoryFile(dsHistory, true);
						} else {
						MessageBox.Show("The Historical Data File contains an invalid Serial Number of 'M00050005'\r\nThis implies that the Multiflex Controller that generated the historical data file has an invalid Serial Number.\r\n\r\nPlease contact Torlelio Instruments to correct this problem.", "Historical Data Import", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				} else {
					MessageBox.Show("A valid Multiflex Historical Data file could not be found at...\r\n" + operatingFilePath, "Historical Data Import", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			} catch (Exception ex) {
				// Every failure in unzipping, parsing or processing is shown with the full
				// exception text.
				MessageBox.Show(ex.ToString());
			}
		}

		private static string DecompressTxzFile(string filePath)
		{
			try {
				ICSharpCode.SharpZipLib.Zip.ZipInputStream s = new ICSharpCode.SharpZipLib.Zip.ZipInputStream(File.OpenRead(filePath));
				// GetTempFileName creates an empty temporary file, and only its base name is
				// reused with a .txd extension; for example, tmp1A2B.tmp leads to tmp1A2B.txd in
				// the same temp folder.
				string tempFile = System.IO.Path.GetTempFileName();
				string tempFolder = System.IO.Path.GetTempPath();
				string extension = ".txd";
				string rootFileName = System.IO.Path.GetFileNameWithoutExtension(tempFile) + extension;
				string pathName = System.IO.Path.Combine(tempFolder, rootFileName);
				StreamWriter writer = new StreamWriter(pathName, false);

				// Every entry in the archive is appended to the same output file.
				while (s.GetNextEntry() != null) {
					int size = 2048;
					byte[] data = new byte[2048];
					while (true) {
						size = s.Read(data, 0, data.Length);
						if (size > 0) {
							// Each chunk of up to 2048 bytes is decoded as ASCII, so bytes above
							// 127 do not survive unchanged.
							writer.Write(new System.Text.ASCIIEncoding().GetString(data, 0, size));
						} else {
							break;
						}
					}
				}
				writer.Close();
				return pathName;
			} catch {
				// Any failure returns null, which the caller reports as an unzip error.
				return null;
			}
		}

		#endregion Import Historical Data File Methods

		void componentSetupForm_OnExportToTrack2()
		{
			this.ExportToTrack2();
		}

		private void ExportToTrack2()
		{
			int controllerID = -1;
			try {
				// Reading the explorer's selection may throw, and that case shows the same warning
				// as no selection.
				if (this.componentSetupForm.ControllerID > 0) {
					controllerID = this.componentSetupForm.ControllerID;
				} else {
					MessageBox.Show(this, "Please select a Controller from the Seldatix Explorer window.", "Export Data", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					this.componentSetupForm.Show();
					return;
				}
			} catch {
				MessageBox.Show(this, "Please select a Controller from the Seldatix Explorer window.", "Export Data", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				this.componentSetupForm.Show();
				return;
			}
			Torlelio.Seldatix.Forms.Export.ExportData exportData = new Torlelio.Seldatix.Forms.Export.ExportData(controllerID);
			// The export dialog runs modally for the selected controller's ID.
			exportData.ShowDialog();
		}

		private void mnuHelp_Search_Click(object sender, EventArgs e)
		{
			Help.ShowHelp(this, "Seldatix.chm", HelpNavigator.KeywordIndex);
		}

		private void mnuHelp_Contents_Click(object sender, EventArgs e)
		{
			try {
				// The help file name is relative. Any exception from ShowHelp produces the "not
				// found" message.
				Help.ShowHelp(this, "SeldatixHelp.chm", HelpNavigator.TableOfContents);
			} catch {
				MessageBox.Show("The Seldatix Help file could not be found.", "Seldatix Help Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void mnuHelp_Index_Click(object sender, EventArgs e)
		{
			try {
				Help.ShowHelp(this, "SeldatixHelp.chm", HelpNavigator.Index);
			} catch {
				MessageBox.Show("The Seldatix Help file could not be found.", "Seldatix Help Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void mnuHelp_HowTo_Click(object sender, EventArgs e)
		{
			try {
				// Opens a single page inside the help file rather than its contents or index.
				Help.ShowHelp(this, "SeldatixHelp.chm", HelpNavigator.Topic, @"HowToProcedures.html");
			} catch {
				MessageBox.Show("The Seldatix Help file could not be found.", "Seldatix Help Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void mnuDownloadHistoricalData_Click(object sender, EventArgs e)
		{
			OpenQuickDownload();
		}

		private void OpenQuickDownload() {
			Torlelio.Seldatix.Data.QuickDownload quickDownload = new Torlelio.Seldatix.Data.QuickDownload();
			// Opened as a separate non-modal window, not as an MDI child.
			quickDownload.Show();
		}

		//This method will create a BinaryViewer object according to the path passed to it.        
		public void OpenBinaryReport(string path)
		{
			// Any exception while building or showing the viewer produces one message listing the
			// likely causes.
			try {
				//Create and show the BinaryViewer form               
				Torlelio.BinaryViewer newForm = new Torlelio.BinaryViewer(path);
				newForm.MdiParent = this;
				newForm.Show();//Open the file for reading when a new instance of the form is instantiated.
			} catch {
				MessageBox.Show("An error occurred in opening the Seldatix report.\r\n\r\nPossible Causes:\r\n1. The file is not a valid Seldatix Binary Report.\r\n2. The version of the report file is incompatible with the Seldatix Binary Reader that you are using.\r\n3. The file is corrupt.", "Seldatix Binary Report", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void mnuOpenBinary_Click(object sender, EventArgs e)
		{
			//Setup the properties for the OpenReport Dialog
			this.openFileDialog1.Title = "Open a Seldatix Binary Report";
			this.openFileDialog1.InitialDirectory = @"[DesktopFolder]";
			this.openFileDialog1.Filter = "Seldatix Binary Report (*.txb)|*.txb";
			this.openFileDialog1.FilterIndex = 1;
			this.openFileDialog1.RestoreDirectory = true;

			DialogResult dResult = this.openFileDialog1.ShowDialog();
			if (dResult == DialogResult.OK) {
				// The chosen report opens as an MDI child through the same method as the file-path
				// constructor.
				OpenBinaryReport(openFileDialog1.FileName);
			}
		}
		#endregion


		private void menuItemSmartSeriesTester_Click(object sender, EventArgs e)
		{
			// Reached only through a menu entry that is hidden by default.
			Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Tester tester = new Torlelio.Seldatix.AutoPolling.Communication.SmartSeries.Tester();
			tester.Show();
		}

		private void mnuCopyDatabase_Click(object sender, EventArgs e)
		{
			Torlelio.Seldatix.Forms.Export.SaveCopyOfDatabase SaveCopyOfDatabase = new Torlelio.Seldatix.Forms.Export.SaveCopyOfDatabase();
			// Shown modally, so the main window waits until the database dialog closes.
			SaveCopyOfDatabase.ShowDialog();
		}
		#endregion //Methods
		#endregion //Code
	}
}
