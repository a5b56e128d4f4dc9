/*
 * Shows one controller's live diagram in a read-only view and refreshes it whenever the controller
 * raises OnUpdated. Start loads the document, attaches the controller and subscribes; later
 * updates redraw the view and write the controller's clock into the status bar, switching to the
 * form's own thread if needed. The toolbar runs disconnect, historical download, alarm clearing,
 * system properties and live-view switching, and the last one calls Start again with a new file.
 * Closing asks for confirmation, disconnects and clears the controller, and hides the form.
 * LiveViewImageLists is a separate form that only holds a 32x32 image list.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.IO;

using Torlelio.Seldatix.GoDiagram;
using Torlelio.Seldatix;
using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Database;

namespace Torlelio.Seldatix.Forms
{
	public class LiveViewForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Lets SetControllerClockStatus call itself again through Invoke with the same date
		/// argument.
		/// </summary>
		private delegate void SetControllerDateDisplayHandler(DateTime controllerDateTime);
		private Torlelio.Seldatix.GoDiagram.AquaView view;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Ends with a backslash, so combining it with "Data\\seldatix.mdb" gives the same file
		/// that ChangeLiveView opens through dataPath.
		/// </summary>
		private string APP_DATA = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix\";

		/// <summary>
		/// Set by Start and set to null on disconnect; null makes closing skip the prompt and makes
		/// update events do nothing.
		/// </summary>
		private Controller.Controller controller;
		private System.Windows.Forms.MainMenu mainMenu1;
		private Torlelio.Seldatix.GoDiagram.AquaDoc doc;
		private ImageList imageList;
		private bool fullScreenMode;
		/// <summary>
		/// Holds the MDI parent while in full screen, because MdiParent is set to null then and
		/// must be restored on exit.
		/// </summary>
		private Form fullScreenParent;
		private MenuItem menuItemData;
		private MenuItem menuItemDownloadControllerData;
		private string seldatixAppDataPath;
		private frmProgress progress;
		/// <summary>
		/// Keeps the XML text of the last historical download.
		/// </summary>
		private string xmlHistData;
		private OpenFileDialog openFileDialog;
		private ToolBar toolBar1;
		private ToolBarButton toolBarButtonDownloadData;
		private ToolBarButton toolBarButtonClearAlarms;
		private ToolBarButton toolBarButtonSystemProperties;
		private ToolBarButton toolBarButtonDisconnect;
		private ToolBarButton toolBarButtonSelectLiveView;
		private MenuItem menuItemView;
		private MenuItem menuItemViewToolbar;
		private MenuItem menuItemToolbarShow;
		private MenuItem menuItemToolbarHide;
		private StatusStrip statusStrip1;
		private ToolStripStatusLabel tsslControllerClock;

		public LiveViewForm(string seldatixAppDataPath)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.fullScreenMode = false;
			this.seldatixAppDataPath = seldatixAppDataPath;
			this.openFileDialog = new OpenFileDialog();
		}

		/// <summary>
		/// ChangeLiveView calls this again to swap documents, so it must work on a form that is
		/// already running. Each call loads a fresh document and adds the controller to it.
		/// </summary>
		public void Start(Controller.Controller controller, string liveViewDocPath)
		{
			this.doc = SeldatixGoDiagramManager.LoadDocument(liveViewDocPath, true);
			this.doc.IsLive = true;
			this.doc.Controllers.Add(controller);
			this.view.Document = this.doc;
			this.view.ParentForm = this;
			// These four flags together make the live diagram read-only for the user.
			this.view.AllowLink = false;
			this.view.AllowMove = false;
			this.view.AllowEdit = false;
			this.view.AllowResize = false;
			this.controller = controller;
			this.Text = "Live View - " + this.controller.Name;
			this.controller.LastConnectedLiveViewPath = liveViewDocPath;

			// Removing before adding keeps exactly one subscription of this handler when Start
			// runs more than once for the same controller.
			this.controller.OnUpdated -= new Controller.Controller.UpdatedEventHandler(controller_OnUpdated );
			this.controller.OnUpdated += new Controller.Controller.UpdatedEventHandler(controller_OnUpdated );
		}

		public Torlelio.Seldatix.Controller.Controller Controller
		{
			get
			{
				return controller;
			}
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LiveViewForm));
			this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemViewToolbar = new System.Windows.Forms.MenuItem();
			this.menuItemToolbarShow = new System.Windows.Forms.MenuItem();
			this.menuItemToolbarHide = new System.Windows.Forms.MenuItem();
			this.menuItemData = new System.Windows.Forms.MenuItem();
			this.menuItemDownloadControllerData = new System.Windows.Forms.MenuItem();
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.toolBar1 = new System.Windows.Forms.ToolBar();
			this.toolBarButtonDisconnect = new System.Windows.Forms.ToolBarButton();
			this.toolBarButtonDownloadData = new System.Windows.Forms.ToolBarButton();
			this.toolBarButtonClearAlarms = new System.Windows.Forms.ToolBarButton();
			this.toolBarButtonSystemProperties = new System.Windows.Forms.ToolBarButton();
			this.toolBarButtonSelectLiveView = new System.Windows.Forms.ToolBarButton();
			this.view = new Torlelio.Seldatix.GoDiagram.AquaView();
			this.statusStrip1 = new System.Windows.Forms.StatusStrip();
			this.tsslControllerClock = new System.Windows.Forms.ToolStripStatusLabel();
			this.statusStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItemView,
																					  this.menuItemData});
			// 
			// menuItemView
			// 
			this.menuItemView.Index = 0;
			this.menuItemView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemViewToolbar});
			this.menuItemView.MergeOrder = 2;
			this.menuItemView.MergeType = System.Windows.Forms.MenuMerge.Add;
			this.menuItemView.Text = "&View";
			// 
			// menuItemViewToolbar
			// 
			this.menuItemViewToolbar.Index = 0;
			this.menuItemViewToolbar.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								this.menuItemToolbarShow,
																								this.menuItemToolbarHide});
			this.menuItemViewToolbar.Text = "&Toolbar";
			// 
			// menuItemToolbarShow
			// 
			this.menuItemToolbarShow.Checked = true;
			this.menuItemToolbarShow.Index = 0;
			this.menuItemToolbarShow.Shortcut = System.Windows.Forms.Shortcut.F9;
			this.menuItemToolbarShow.Text = "&Show";
			this.menuItemToolbarShow.Click += new System.EventHandler(this.menuItemToolbarShow_Click);
			// 
			// menuItemToolbarHide
			// 
			this.menuItemToolbarHide.Index = 1;
			this.menuItemToolbarHide.Shortcut = System.Windows.Forms.Shortcut.F9;
			this.menuItemToolbarHide.Text = "&Hide";
			this.menuItemToolbarHide.Visible = false;
			this.menuItemToolbarHide.Click += new System.EventHandler(this.menuItemToolbarHide_Click);
			// 
			// menuItemData
			// 
			this.menuItemData.Index = 1;
			this.menuItemData.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemDownloadControllerData});
			this.menuItemData.MergeOrder = 16;
			this.menuItemData.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemData.Text = "D&ata";
			// 
			// menuItemDownloadControllerData
			// 
			this.menuItemDownloadControllerData.Index = 0;
			this.menuItemDownloadControllerData.MergeOrder = 7;
			this.menuItemDownloadControllerData.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemDownloadControllerData.Text = "Download &Historical Data...";
			this.menuItemDownloadControllerData.Click += new System.EventHandler(this.menuItemDownloadControllerData_Click);
			// 
			// imageList
			// 
			this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList.Images.SetKeyName(0, "");
			this.imageList.Images.SetKeyName(1, "");
			this.imageList.Images.SetKeyName(2, "");
			this.imageList.Images.SetKeyName(3, "");
			this.imageList.Images.SetKeyName(4, "");
			// 
			// toolBar1
			// 
			this.toolBar1.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
																						this.toolBarButtonDisconnect,
																						this.toolBarButtonDownloadData,
																						this.toolBarButtonClearAlarms,
																						this.toolBarButtonSystemProperties,
																						this.toolBarButtonSelectLiveView});
			this.toolBar1.ButtonSize = new System.Drawing.Size(127, 38);
			this.toolBar1.DropDownArrows = true;
			this.toolBar1.ImageList = this.imageList;
			this.toolBar1.Location = new System.Drawing.Point(0, 0);
			this.toolBar1.Name = "toolBar1";
			this.toolBar1.ShowToolTips = true;
			this.toolBar1.Size = new System.Drawing.Size(744, 44);
			this.toolBar1.TabIndex = 3;
			this.toolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right;
			this.toolBar1.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
			// 
			// toolBarButtonDisconnect
			// 
			this.toolBarButtonDisconnect.ImageIndex = 4;
			this.toolBarButtonDisconnect.Name = "toolBarButtonDisconnect";
			this.toolBarButtonDisconnect.Text = "Disconnect";
			this.toolBarButtonDisconnect.ToolTipText = "Disconnect Seldatix from the controller";
			// 
			// toolBarButtonDownloadData
			// 
			this.toolBarButtonDownloadData.ImageIndex = 0;
			this.toolBarButtonDownloadData.Name = "toolBarButtonDownloadData";
			this.toolBarButtonDownloadData.Text = "Download Data";
			this.toolBarButtonDownloadData.ToolTipText = "Downloads historical data from the controller and inserts data into your local da" +
				"tabase";
			// 
			// toolBarButtonClearAlarms
			// 
			this.toolBarButtonClearAlarms.ImageIndex = 1;
			this.toolBarButtonClearAlarms.Name = "toolBarButtonClearAlarms";
			this.toolBarButtonClearAlarms.Text = "Clear Alarms";
			this.toolBarButtonClearAlarms.ToolTipText = "Clears all the active I/O alarms";
			// 
			// toolBarButtonSystemProperties
			// 
			this.toolBarButtonSystemProperties.ImageIndex = 2;
			this.toolBarButtonSystemProperties.Name = "toolBarButtonSystemProperties";
			this.toolBarButtonSystemProperties.Text = "System Properties";
			this.toolBarButtonSystemProperties.ToolTipText = "Opens the System Level Properties page";
			// 
			// toolBarButtonSelectLiveView
			// 
			this.toolBarButtonSelectLiveView.ImageIndex = 3;
			this.toolBarButtonSelectLiveView.Name = "toolBarButtonSelectLiveView";
			this.toolBarButtonSelectLiveView.Text = "Change LiveView";
			this.toolBarButtonSelectLiveView.ToolTipText = "Opens a window to allow you to select a different LiveView";
			// 
			// view
			// 
			this.view.AllowCopy = false;
			this.view.ArrowMoveLarge = 10F;
			this.view.ArrowMoveSmall = 1F;
			this.view.BackColor = System.Drawing.Color.White;
			this.view.DisconnectOnDispose = false;
			this.view.Dock = System.Windows.Forms.DockStyle.Fill;
			this.view.Location = new System.Drawing.Point(0, 44);
			this.view.Name = "view";
			this.view.Size = new System.Drawing.Size(744, 262);
			this.view.TabIndex = 1;
			this.view.Text = "goView1";
			// 
			// statusStrip1
			// 
			this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
																						  this.tsslControllerClock});
			this.statusStrip1.Location = new System.Drawing.Point(0, 284);
			this.statusStrip1.Name = "statusStrip1";
			this.statusStrip1.Size = new System.Drawing.Size(744, 22);
			this.statusStrip1.TabIndex = 4;
			this.statusStrip1.Text = "statusStrip1";
			// 
			// tsslControllerClock
			// 
			this.tsslControllerClock.Name = "tsslControllerClock";
			this.tsslControllerClock.Size = new System.Drawing.Size(0, 17);
			// 
			// LiveViewForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(744, 306);
			this.Controls.Add(this.statusStrip1);
			this.Controls.Add(this.view);
			this.Controls.Add(this.toolBar1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Menu = this.mainMenu1;
			this.Name = "LiveViewForm";
			this.Text = "LiveViewForm";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.LiveViewForm_Closing);
			this.Load += new System.EventHandler(this.LiveViewForm_Load);
			this.statusStrip1.ResumeLayout(false);
			this.statusStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}



		#endregion
		private void controller_OnUpdated(object sender, EventArgs e)
		{
			// The handler stays subscribed after a disconnect, so this check keeps late events
			// from using a cleared controller.
			if(this.controller != null)
			{
				this.view.RefreshLiveStatus(this.controller);
				this.SetControllerClockStatus(this.controller.Date);
			}
		}

		private void SetControllerClockStatus(DateTime controllerDateTime)
		{
			// When called from a thread other than the form's, Invoke runs this same method
			// synchronously on the form's thread, and that call takes the else branch.
			if(this.InvokeRequired)
			{
				SetControllerDateDisplayHandler handler = new SetControllerDateDisplayHandler(SetControllerClockStatus);
				this.Invoke(handler, new object[] {controllerDateTime});
			}
			else
			{
				// The format gives the full month name, the day without a leading zero, the year,
				// and a 12-hour time with an AM/PM designator.
				this.tsslControllerClock.Text = "Controller Date: " + controllerDateTime.ToString("MMMM d, yyyy h:mm tt");
			}			
		}
		private void menuItemViewFullScreen_Click(object sender, System.EventArgs e)
		{
			// Flips the stored flag and applies it through the FullScreen setter, which also
			// updates the main form.
			this.fullScreenMode = !this.fullScreenMode;
			this.FullScreen = fullScreenMode;
		}


		/// <summary>
		/// On Yes the form disconnects and is only hidden, to be started again on the next
		/// connection; it closes without asking once disconnected, and closes with the main window.
		/// </summary>
		private void LiveViewForm_Closing(object sender, FormClosingEventArgs e)
		{
			if(this.controller == null) return;
			DialogResult result = MessageBox.Show("Are you sure you want to disconnect from the controller?\r\n\r\nClick Yes to disconnect. Click No to stay connected.", "Controller Disconnect", MessageBoxButtons.YesNo, MessageBoxIcon.Question);

			if(result == DialogResult.Yes)
			{
				// Disconnect from The Controller
				this.controller.Disconnect();
				this.controller = null;

				// Hide LiveView
				e.Cancel = e.CloseReason != CloseReason.MdiFormClosing;
				this.Hide();

			}
			else
			{
				// No leaves both the connection and the window open.
				e.Cancel = true;
			}
		}

		private void menuItemDownloadControllerData_Click(object sender, System.EventArgs e)
		{
			this.DownloadControllerData();
		}

		/// <summary>
		/// Turns the controller's XML output into a DataSet and inserts it into the local Access
		/// database. Any exception from the dialog, the controller, parsing or the database is
		/// caught and shown in full.
		/// </summary>
		private void DownloadControllerData()
		{
			try
			{
				// The date range offered by default begins seven days before the current time.
				DateTime defaultStart = DateTime.Now.AddDays(Convert.ToDouble(-7));
				DateRangeDialog dlg = new DateRangeDialog(defaultStart);
				dlg.ShowDialog(this);

				// Cancelling the range dialog downloads nothing and shows no progress window.
				if(dlg.DialogResult == DialogResult.OK)
				{
					this.progress = new frmProgress();
					this.progress.Minimum = 0;
					this.progress.Maximum = 5;
					this.progress.Title = "Download I/O Log";
					this.progress.Show();

					this.progress.Status="Downloading raw data from Controller.\r\nThis may take a few minutes.\r\nPlease wait...";
					this.progress.Refresh();
					this.progress.Increment();

					//downloads the historical data based on the time
					//selected and returns a string of xml data.
					this.xmlHistData = this.controller.DownloadHistoricalData(dlg.Start, dlg.End);
					this.progress.Increment();
					this.progress.Refresh();

					DataSet ds = new DataSet("HistoricalData");
					StringReader stream = new StringReader(xmlHistData);
					// ReadXml builds the tables and columns from the XML text itself, because the
					// DataSet starts with no schema.
					ds.ReadXml(stream);
					this.progress.Increment();

					SeldatixMSAccessDB db = new SeldatixMSAccessDB(System.IO.Path.Combine(APP_DATA, "Data\\seldatix.mdb"));
					this.progress.Refresh();
					this.progress.Increment();

					this.progress.Dispose();

					// The rows are stored under the controller's ID, and this runs after the
					// progress window is gone.
					db.InsertControllerHistoricalData(this.controller.ControllerID, ds);
				}
			}
			catch(Exception e)
			{
				// Concatenating the exception uses its ToString, so the message box shows the
				// type, message and stack trace.
				MessageBox.Show("An error occurred trying to download data.\r\n\r\n" + e, "Download Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void menuItemConnectLiveView_Click(object sender, System.EventArgs e)
		{
			string filePath = ChooseLiveViewFileFromDisk();

			// An empty path means the file dialog was cancelled.
			if(filePath.Length > 0)
			{
				this.Start(this.controller , filePath);
			}
		}

		
		/// <summary>
		/// Returns the chosen file path, or an empty string on cancel. It creates the custom-views
		/// folder first so the dialog can open there, and it reuses the form's single dialog
		/// instance.
		/// </summary>
		private string ChooseLiveViewFileFromDisk()
		{

			string filePath = "";
			string startDir = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Live View\\Custom Views");

			//if does not exist; create the folder
			if(!System.IO.Directory.Exists(startDir))
			{
				System.IO.Directory.CreateDirectory(startDir);
			}

			openFileDialog.InitialDirectory = startDir;
			DialogResult result = openFileDialog.ShowDialog();

			if(result == DialogResult.OK)
			{
				filePath = openFileDialog.FileName;
			}

			return filePath;
		}

		private void LiveViewForm_Load(object sender, EventArgs e)
		{
		
		}

		private void toolBar1_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			// The cases follow the order of the buttons in AddRange in InitializeComponent, so
			// reordering the buttons changes which action runs.
			switch(this.toolBar1.Buttons.IndexOf(e.Button))
			{
				case 0:
					// Close raises LiveViewForm_Closing, so the toolbar disconnect gets the same
					// confirmation prompt.
					this.Close();
					break;

				case 1:
					DownloadControllerData();
					break;

				case 2:
					// Only MultiflexSeriesController supports this action; for any other
					// controller type the button does nothing.
					if(controller is Torlelio.Seldatix.Controller.MultiflexSeriesController)
					{
						DialogResult result = MessageBox.Show("Are you sure you want to clear all I/O alarms?", "Clear I/O Alarms",
							MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

						// Both No and Cancel leave the alarms as they are.
						if(result == DialogResult.Yes)
						{
							MultiflexSeriesController mfsc = (Torlelio.Seldatix.Controller.MultiflexSeriesController) controller;
							mfsc.ClearAllAlarms();
						}

						
					}
					break;

				case 3:
					if(controller is Torlelio.Seldatix.Controller.MultiflexSeriesController)
					{

						Torlelio.Seldatix.Controller.MultiflexSeriesController mfsc = (Torlelio.Seldatix.Controller.MultiflexSeriesController) controller;
						Torlelio.Seldatix.Forms.MultiflexSystemPropertiesForm dlg = new MultiflexSystemPropertiesForm(mfsc);
						dlg.ShowDialog();			
			
					}
					break;
				case 4:
					this.ChangeLiveView();
					break;

			}
		}

		/// <summary>
		/// Uses its own dialog that requires an existing file. After restarting the view with the
		/// chosen file, it saves the path in the database under the controller's ID, so the path is
		/// recorded both there and on the controller by Start.
		/// </summary>
		private void ChangeLiveView()
		{
			string LiveViewFolder = Path.Combine(System.Windows.Forms.Application.StartupPath, "Live View\\Custom Views");
			string txvPath = "";
			string dataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix\Data\seldatix.mdb";
            Torlelio.Seldatix.Database.SeldatixMSAccessDB data = new SeldatixMSAccessDB(dataPath);
			OpenFileDialog openFileDialog;

			openFileDialog = new OpenFileDialog();
			openFileDialog.RestoreDirectory = true;
			openFileDialog.CheckPathExists = true;
			openFileDialog.CheckFileExists = true;
			openFileDialog.DefaultExt = "txv";

			if(!Directory.Exists(LiveViewFolder))
			{
				Directory.CreateDirectory(LiveViewFolder);
			}
			
			openFileDialog.InitialDirectory = LiveViewFolder;

			if(openFileDialog.ShowDialog() == DialogResult.OK)
		    {
				txvPath = openFileDialog.FileName;

				this.Start(this.controller, txvPath);
				data.UpdateLastConnectedLiveViewPath(controller.ControllerID, txvPath);

				this.Refresh();
 
			}


		}

		private void menuItemToolbarShow_Click(object sender, System.EventArgs e)
		{
			// The toolbar's new visibility is the opposite of the current check state, and the
			// check then flips, so the check mark keeps matching the toolbar.
			toolBar1.Visible = !this.menuItemToolbarShow.Checked;
			this.menuItemToolbarShow.Checked = !this.menuItemToolbarShow.Checked;
		}

		private void menuItemToolbarHide_Click(object sender, System.EventArgs e)
		{
			this.toolBar1.Visible=false;
		}

		/// <summary>
		/// Sets whether the Form is shown FullScreen or not
		/// </summary>
		public bool FullScreen
		{
			// Entering full screen requires the form to be an MDI child of SeldatixForm. It tells
			// the main form, detaches from the parent, drops the menu and border, and maximizes.
			// Leaving reverses each step.
			set
			{
				this.fullScreenMode = value;
				
				if(fullScreenMode)
				{
					//set the full screen mode to true
					SeldatixForm mainForm = (SeldatixForm)this.MdiParent;
					mainForm.FullScreen = value;

					//remove the parent and hide the menu
					this.fullScreenParent = this.MdiParent;
					this.MdiParent = null;
					this.Menu = null;

					//hide the border
					this.FormBorderStyle = FormBorderStyle.None;
					this.WindowState = FormWindowState.Maximized;


				}
				else
				{

					//set the MDI parent form
					this.MdiParent = this.fullScreenParent;

					//set the full screen mode to false
					SeldatixForm mainForm = (SeldatixForm)this.MdiParent;
					mainForm.FullScreen = value;

					//show the menu
					this.Menu = this.mainMenu1;


					//show the border
					this.FormBorderStyle = FormBorderStyle.Sizable;

					//set it back to normal
					this.WindowState = FormWindowState.Normal;
				}

			}
		}


	}

	/// <summary>
	/// A form used only as a holder for a 32-bit, 32x32 image list loaded from its resources; it
	/// has no controls of its own.
	/// </summary>
	public class LiveViewImageLists : System.Windows.Forms.Form
	{
		/// <summary>
		/// Public so that other code can take images from it.
		/// </summary>
		public System.Windows.Forms.ImageList imageList32x32;
		private System.ComponentModel.IContainer components;

		public LiveViewImageLists()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(LiveViewImageLists));
			this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
			// 
			// imageList32x32
			// 
			this.imageList32x32.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			this.imageList32x32.ImageSize = new System.Drawing.Size(32, 32);
			this.imageList32x32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList32x32.ImageStream")));
			this.imageList32x32.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// LiveViewImageLists
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(292, 266);
			this.Name = "LiveViewImageLists";
			this.Text = "LiveViewImageLists";

		}
		#endregion
	}
}
