/*
 * A modal dialog for building a new palette item. The user loads an ON image and, for some types,
 * an OFF image, and can attach flow ports to the ON image. The result is copied into a fresh node
 * that is added to the document of the GoPalette given to the constructor. The ON-image browse
 * creates activeImageNode in the left view, a preview copy in the right view, and enables Add.
 * Both the port buttons and the OFF-image browse act on that node, so they depend on an ON image
 * having been loaded first. Add picks the node class from the palette's Text, copies images and
 * ports, closes with DialogResult.OK and leaves the edited preview nodes behind.
 */
namespace Torlelio.Seldatix.Forms {
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Drawing.Imaging;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Northwoods.Go;
	using Torlelio.Seldatix;
	using static Torlelio.Seldatix.Controller.IO;
	using Torlelio.Seldatix.GoDiagram;

    /// 
    /// AddToPaletteForm
    /// 
	public class LiveViewEditorAddToPalette : System.Windows.Forms.Form
	{
		#region Fields
		private System.Windows.Forms.OpenFileDialog openFileDialog;
		private System.Windows.Forms.Button buttonBrowseActiveImage;
		private System.Windows.Forms.Button buttonAdd;
		private System.Windows.Forms.Button buttonBrowseInactiveImage;
		private System.Windows.Forms.Button buttonCancel;
		private System.ComponentModel.IContainer components;
		private SizeF initialSize;
		/// <summary>
		/// Target palette; its Text both preselects comboBoxType on Load and decides which node
		/// class buttonAdd_Click creates.
		/// </summary>
		private GoPalette palette;
		private Northwoods.Go.GoView goViewActiveImage;
		private Northwoods.Go.GoView goViewInactiveImage;
		/// <summary>
		/// Full path of the last OFF image chosen.
		/// </summary>
		private string inactiveImagePath;
		private System.Windows.Forms.Button buttonAddNorthernFlowPort;
		private System.Windows.Forms.Button buttonAddWesternFlowPort;
		private System.Windows.Forms.Button buttonAddSouthernFlowPort;
		private System.Windows.Forms.GroupBox groupBoxAddPorts;
		private System.Windows.Forms.Button buttonAddEasternFlowPort;
		/// <summary>
		/// Node shown in the left view; it carries the ports and, once an OFF image is loaded, its
		/// InactiveImage, and is null until the first ON image is loaded.
		/// </summary>
		private SeldatixIONode activeImageNode;
		/// <summary>
		/// Preview node in the right view; it starts as a copy of the ON image and is replaced when
		/// an OFF image is browsed.
		/// </summary>
		private SeldatixIONode inactiveImageNode;
		private System.Windows.Forms.Button buttonDeletePorts;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox comboBoxPalette;
		private System.Windows.Forms.ImageList imageList;
		private System.Windows.Forms.ComboBox comboBoxType;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox textBoxDescription;
		/// <summary>
		/// List passed in through Palettes; its items also fill comboBoxPalette.
		/// </summary>
		private System.Collections.ArrayList palettes;
		private System.Windows.Forms.Label lblHR;
		private System.Windows.Forms.GroupBox grpActiveImage;
		private System.Windows.Forms.GroupBox grpInactiveImage;
		private string seldatixApplicationDataPath;
		#endregion

		#region Constructors & Destructors
		//--> Constructors & Destructors
        /// 
		/// Constructor
		/// 
		/// GoPalette in which the item will be placed
		public LiveViewEditorAddToPalette(GoPalette palette) : base()
		{
			// Must come first: every following line touches controls such as openFileDialog and
			// the two GoViews that are created there.
			InitializeComponent();

			// Create a new image list
			imageList = new ImageList();
			
			// Set to null
			activeImageNode = null;
			inactiveImageNode = null;
			inactiveImagePath = "";

			// Set a filter for Pictures
			openFileDialog.Filter = "All supported image types (.bmp,.jpg,.jpeg,.gif,.png)|*.bmp;*.jpg;*.jpeg;*.gif;*.png" + "| Bitmap (.bmp)|*.bmp|Joint Picture Expert Group (.jpg, .jpeg)|*.jpg;*.jpeg|Graphic Interchange File (.gif)|*.gif|Portable Network Graphic (.png)|*.png";
			// FilterIndex is 1-based, so 1 selects the first entry, the combined "All supported
			// image types" filter.
			openFileDialog.FilterIndex = 1;

			// Default size
			initialSize = new SizeF(100.0f,100.0f);

			// Palette
			this.palette = palette;

			// Initialize the view and set the LinkTemplate
			goViewActiveImage.NewLinkClass = typeof(AquaLink);
			// The right view is a preview, so linking is off there; the OFF browse button starts
			// disabled until an ON image has been loaded.
			goViewInactiveImage.AllowLink = false;
			buttonBrowseInactiveImage.Enabled = false;

			// Install a custom MovingTool
			PortMovingTool mt = new PortMovingTool(goViewActiveImage);
			// activeImage_OnPortMoved has an empty body, so moving a port triggers no further work
			// in this form.
			mt.OnPortMoved += new PortMovingTool.PortMovedHandler(activeImage_OnPortMoved);
			// Replaces the view's default tool, so drags in the left view go through
			// PortMovingTool.
			goViewActiveImage.Tool = mt;
						
		}
		#endregion

        /// 
		/// Property ApplicationDataPath
		/// 
		public string ApplicationDataPath
		{
			// Write-only; the stored path is not read anywhere in this form.
			set { seldatixApplicationDataPath = value; }
		}

        /// <summary>
        /// Setting this replaces the list reference and rebuilds comboBoxPalette from scratch, in
        /// list order.
        /// </summary>
        public System.Collections.ArrayList Palettes
        {
            set
            {
                this.palettes = value;

                // Every item added here must be a SeldatixGoPalette, because
                // comboBoxPalette_SelectedIndexChanged casts to it.
                this.comboBoxPalette.Items.Clear();

                for (int i = 0; i < value.Count; i++ )
                {
                    this.comboBoxPalette.Items.Add(value[i]);

                    // Once the constructor's palette has been added, this selects it; a change of
                    // selection fires comboBoxPalette_SelectedIndexChanged, which syncs
                    // comboBoxType. If this runs before Load fills comboBoxType, IndexOf returns
                    // -1 and the type combo is left without a selection.
                    this.comboBoxPalette.SelectedItem = palette;
                    
                }
            }
        }

		#region Dispose

        /// 
        /// Dispose
        /// 
		protected override void Dispose(bool disposing)
		{
			// Clean up any resources being used.
			if( disposing )
			{
				if (components != null) 
				{
					// Disposes imageList1 and toolTip1, which InitializeComponent created inside
					// this container.
					components.Dispose();	
				}
			}

			base.Dispose( disposing );		
		}

		#endregion

		#region Windows Form Designer generated code
        ///  
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// 
		private void InitializeComponent() 
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LiveViewEditorAddToPalette));
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.buttonAdd = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.goViewActiveImage = new Northwoods.Go.GoView();
			this.goViewInactiveImage = new Northwoods.Go.GoView();
			this.groupBoxAddPorts = new System.Windows.Forms.GroupBox();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.label3 = new System.Windows.Forms.Label();
			this.comboBoxPalette = new System.Windows.Forms.ComboBox();
			this.comboBoxType = new System.Windows.Forms.ComboBox();
			this.label4 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.textBoxDescription = new System.Windows.Forms.TextBox();
			this.lblHR = new System.Windows.Forms.Label();
			this.grpActiveImage = new System.Windows.Forms.GroupBox();
			this.grpInactiveImage = new System.Windows.Forms.GroupBox();
			this.buttonBrowseInactiveImage = new System.Windows.Forms.Button();
			this.buttonAddSouthernFlowPort = new System.Windows.Forms.Button();
			this.buttonAddNorthernFlowPort = new System.Windows.Forms.Button();
			this.buttonAddEasternFlowPort = new System.Windows.Forms.Button();
			this.buttonAddWesternFlowPort = new System.Windows.Forms.Button();
			this.buttonDeletePorts = new System.Windows.Forms.Button();
			this.buttonBrowseActiveImage = new System.Windows.Forms.Button();
			this.groupBoxAddPorts.SuspendLayout();
			this.grpActiveImage.SuspendLayout();
			this.grpInactiveImage.SuspendLayout();
			this.SuspendLayout();
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "");
			this.imageList1.Images.SetKeyName(1, "");
			this.imageList1.Images.SetKeyName(2, "");
			this.imageList1.Images.SetKeyName(3, "");
			this.imageList1.Images.SetKeyName(4, "");
			// 
			// buttonAdd
			// 
			this.buttonAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonAdd.Enabled = false;
			this.buttonAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonAdd.Location = new System.Drawing.Point(440, 486);
			this.buttonAdd.Name = "buttonAdd";
			this.buttonAdd.Size = new System.Drawing.Size(88, 24);
			this.buttonAdd.TabIndex = 3;
			this.buttonAdd.Text = "Add";
			this.toolTip1.SetToolTip(this.buttonAdd, "Add The Image To The Palette");
			this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonCancel.Location = new System.Drawing.Point(536, 486);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(88, 24);
			this.buttonCancel.TabIndex = 7;
			this.buttonCancel.Text = "Cancel";
			this.toolTip1.SetToolTip(this.buttonCancel, "Cancel And Close");
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// goViewActiveImage
			// 
			this.goViewActiveImage.ArrowMoveLarge = 10F;
			this.goViewActiveImage.ArrowMoveSmall = 1F;
			this.goViewActiveImage.BackColor = System.Drawing.Color.White;
			this.goViewActiveImage.Location = new System.Drawing.Point(3, 34);
			this.goViewActiveImage.Name = "goViewActiveImage";
			this.goViewActiveImage.Size = new System.Drawing.Size(302, 275);
			this.goViewActiveImage.TabIndex = 9;
			this.toolTip1.SetToolTip(this.goViewActiveImage, "Active Image");
			// 
			// goViewInactiveImage
			// 
			this.goViewInactiveImage.ArrowMoveLarge = 10F;
			this.goViewInactiveImage.ArrowMoveSmall = 1F;
			this.goViewInactiveImage.BackColor = System.Drawing.Color.White;
			this.goViewInactiveImage.Location = new System.Drawing.Point(3, 34);
			this.goViewInactiveImage.Name = "goViewInactiveImage";
			this.goViewInactiveImage.Size = new System.Drawing.Size(302, 275);
			this.goViewInactiveImage.TabIndex = 10;
			this.toolTip1.SetToolTip(this.goViewInactiveImage, "Inactive Image");
			// 
			// groupBoxAddPorts
			// 
			this.groupBoxAddPorts.Controls.Add(this.buttonAddSouthernFlowPort);
			this.groupBoxAddPorts.Controls.Add(this.buttonAddNorthernFlowPort);
			this.groupBoxAddPorts.Controls.Add(this.buttonAddEasternFlowPort);
			this.groupBoxAddPorts.Controls.Add(this.buttonAddWesternFlowPort);
			this.groupBoxAddPorts.Controls.Add(this.buttonDeletePorts);
			this.groupBoxAddPorts.Location = new System.Drawing.Point(167, 327);
			this.groupBoxAddPorts.Name = "groupBoxAddPorts";
			this.groupBoxAddPorts.Size = new System.Drawing.Size(104, 112);
			this.groupBoxAddPorts.TabIndex = 16;
			this.groupBoxAddPorts.TabStop = false;
			this.groupBoxAddPorts.Text = "Add Ports";
			// 
			// label3
			// 
			this.label3.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label3.ForeColor = System.Drawing.Color.Blue;
			this.label3.Location = new System.Drawing.Point(481, 336);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(144, 16);
			this.label3.TabIndex = 17;
			this.label3.Text = "Palette";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.label3.Visible = false;
			// 
			// comboBoxPalette
			// 
			this.comboBoxPalette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxPalette.Location = new System.Drawing.Point(481, 352);
			this.comboBoxPalette.Name = "comboBoxPalette";
			this.comboBoxPalette.Size = new System.Drawing.Size(144, 21);
			this.comboBoxPalette.TabIndex = 18;
			this.comboBoxPalette.Visible = false;
			this.comboBoxPalette.SelectedIndexChanged += new System.EventHandler(this.comboBoxPalette_SelectedIndexChanged);
			// 
			// comboBoxType
			// 
			this.comboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxType.Location = new System.Drawing.Point(481, 395);
			this.comboBoxType.Name = "comboBoxType";
			this.comboBoxType.Size = new System.Drawing.Size(144, 21);
			this.comboBoxType.TabIndex = 20;
			this.comboBoxType.Visible = false;
			this.comboBoxType.SelectedIndexChanged += new System.EventHandler(this.comboBoxType_SelectedIndexChanged);
			// 
			// label4
			// 
			this.label4.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label4.ForeColor = System.Drawing.Color.Blue;
			this.label4.Location = new System.Drawing.Point(481, 379);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(144, 16);
			this.label4.TabIndex = 19;
			this.label4.Text = "Type";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.label4.Visible = false;
			// 
			// label2
			// 
			this.label2.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label2.ForeColor = System.Drawing.Color.Blue;
			this.label2.Location = new System.Drawing.Point(295, 424);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(144, 16);
			this.label2.TabIndex = 21;
			this.label2.Text = "Description";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.label2.Visible = false;
			// 
			// textBoxDescription
			// 
			this.textBoxDescription.Location = new System.Drawing.Point(295, 440);
			this.textBoxDescription.Name = "textBoxDescription";
			this.textBoxDescription.Size = new System.Drawing.Size(336, 20);
			this.textBoxDescription.TabIndex = 22;
			this.textBoxDescription.Visible = false;
			// 
			// lblHR
			// 
			this.lblHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblHR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblHR.Location = new System.Drawing.Point(-3, 472);
			this.lblHR.Name = "lblHR";
			this.lblHR.Size = new System.Drawing.Size(640, 2);
			this.lblHR.TabIndex = 23;
			this.lblHR.Text = "Description";
			this.lblHR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblHR.Visible = false;
			// 
			// grpActiveImage
			// 
			this.grpActiveImage.Controls.Add(this.goViewActiveImage);
			this.grpActiveImage.Location = new System.Drawing.Point(6, 12);
			this.grpActiveImage.Name = "grpActiveImage";
			this.grpActiveImage.Size = new System.Drawing.Size(308, 312);
			this.grpActiveImage.TabIndex = 24;
			this.grpActiveImage.TabStop = false;
			this.grpActiveImage.Text = "Active Image";
			// 
			// grpInactiveImage
			// 
			this.grpInactiveImage.Controls.Add(this.goViewInactiveImage);
			this.grpInactiveImage.Location = new System.Drawing.Point(320, 12);
			this.grpInactiveImage.Name = "grpInactiveImage";
			this.grpInactiveImage.Size = new System.Drawing.Size(311, 312);
			this.grpInactiveImage.TabIndex = 25;
			this.grpInactiveImage.TabStop = false;
			this.grpInactiveImage.Text = "Inactive Image";
			// 
			// buttonBrowseInactiveImage
			// 
			this.buttonBrowseInactiveImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.buttonBrowseInactiveImage.ImageIndex = 4;
			this.buttonBrowseInactiveImage.ImageList = this.imageList1;
			this.buttonBrowseInactiveImage.Location = new System.Drawing.Point(328, 328);
			this.buttonBrowseInactiveImage.Name = "buttonBrowseInactiveImage";
			this.buttonBrowseInactiveImage.Size = new System.Drawing.Size(119, 47);
			this.buttonBrowseInactiveImage.TabIndex = 6;
			this.buttonBrowseInactiveImage.Text = "Open the OFF image";
			this.buttonBrowseInactiveImage.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.toolTip1.SetToolTip(this.buttonBrowseInactiveImage, "Browse for the image that will be used for the OFF state.");
			this.buttonBrowseInactiveImage.Click += new System.EventHandler(this.buttonBrowseInactiveImage_Click);
			// 
			// buttonAddSouthernFlowPort
			// 
			this.buttonAddSouthernFlowPort.Image = global::Torlelio.Seldatix.Properties.Resources.Arrow_Blue_Up;
			this.buttonAddSouthernFlowPort.Location = new System.Drawing.Point(40, 72);
			this.buttonAddSouthernFlowPort.Name = "buttonAddSouthernFlowPort";
			this.buttonAddSouthernFlowPort.Size = new System.Drawing.Size(24, 24);
			this.buttonAddSouthernFlowPort.TabIndex = 14;
			this.toolTip1.SetToolTip(this.buttonAddSouthernFlowPort, "Add a port to the image that will force pipes upward.");
			this.buttonAddSouthernFlowPort.Click += new System.EventHandler(this.buttonAddSouthernFlowPort_Click);
			// 
			// buttonAddNorthernFlowPort
			// 
			this.buttonAddNorthernFlowPort.Image = global::Torlelio.Seldatix.Properties.Resources.Arrow_Blue_Down;
			this.buttonAddNorthernFlowPort.Location = new System.Drawing.Point(40, 24);
			this.buttonAddNorthernFlowPort.Name = "buttonAddNorthernFlowPort";
			this.buttonAddNorthernFlowPort.Size = new System.Drawing.Size(24, 24);
			this.buttonAddNorthernFlowPort.TabIndex = 12;
			this.toolTip1.SetToolTip(this.buttonAddNorthernFlowPort, "Add a port to the image that will force pipes downward.");
			this.buttonAddNorthernFlowPort.Click += new System.EventHandler(this.buttonAddNorthernFlowPort_Click);
			// 
			// buttonAddEasternFlowPort
			// 
			this.buttonAddEasternFlowPort.Image = global::Torlelio.Seldatix.Properties.Resources.Arrow_Blue_Left;
			this.buttonAddEasternFlowPort.Location = new System.Drawing.Point(64, 48);
			this.buttonAddEasternFlowPort.Name = "buttonAddEasternFlowPort";
			this.buttonAddEasternFlowPort.Size = new System.Drawing.Size(24, 24);
			this.buttonAddEasternFlowPort.TabIndex = 15;
			this.toolTip1.SetToolTip(this.buttonAddEasternFlowPort, "Add a port to the image that will force pipes to the right.");
			this.buttonAddEasternFlowPort.Click += new System.EventHandler(this.buttonAddEasternFlowPort_Click);
			// 
			// buttonAddWesternFlowPort
			// 
			this.buttonAddWesternFlowPort.Image = global::Torlelio.Seldatix.Properties.Resources.Arrow_Blue_Right;
			this.buttonAddWesternFlowPort.Location = new System.Drawing.Point(16, 48);
			this.buttonAddWesternFlowPort.Name = "buttonAddWesternFlowPort";
			this.buttonAddWesternFlowPort.Size = new System.Drawing.Size(24, 24);
			this.buttonAddWesternFlowPort.TabIndex = 13;
			this.toolTip1.SetToolTip(this.buttonAddWesternFlowPort, "Add a port to the image that will force pipes to the left.");
			this.buttonAddWesternFlowPort.Click += new System.EventHandler(this.buttonAddWesternFlowPort_Click);
			// 
			// buttonDeletePorts
			// 
			this.buttonDeletePorts.ImageIndex = 1;
			this.buttonDeletePorts.ImageList = this.imageList1;
			this.buttonDeletePorts.Location = new System.Drawing.Point(40, 48);
			this.buttonDeletePorts.Name = "buttonDeletePorts";
			this.buttonDeletePorts.Size = new System.Drawing.Size(24, 24);
			this.buttonDeletePorts.TabIndex = 17;
			this.toolTip1.SetToolTip(this.buttonDeletePorts, "Delete all ports");
			this.buttonDeletePorts.Click += new System.EventHandler(this.buttonDeletePorts_Click);
			// 
			// buttonBrowseActiveImage
			// 
			this.buttonBrowseActiveImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.buttonBrowseActiveImage.ImageIndex = 3;
			this.buttonBrowseActiveImage.ImageList = this.imageList1;
			this.buttonBrowseActiveImage.Location = new System.Drawing.Point(6, 328);
			this.buttonBrowseActiveImage.Name = "buttonBrowseActiveImage";
			this.buttonBrowseActiveImage.Size = new System.Drawing.Size(119, 47);
			this.buttonBrowseActiveImage.TabIndex = 2;
			this.buttonBrowseActiveImage.Text = "Open the ON image";
			this.buttonBrowseActiveImage.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.toolTip1.SetToolTip(this.buttonBrowseActiveImage, "Browse for the image that will be used for the Active/ON state.");
			this.buttonBrowseActiveImage.Click += new System.EventHandler(this.buttonBrowseActiveImage_Click);
			// 
			// LiveViewEditorAddToPalette
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(634, 518);
			this.ControlBox = false;
			this.Controls.Add(this.buttonBrowseInactiveImage);
			this.Controls.Add(this.grpInactiveImage);
			this.Controls.Add(this.grpActiveImage);
			this.Controls.Add(this.lblHR);
			this.Controls.Add(this.textBoxDescription);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.comboBoxType);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.comboBoxPalette);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.groupBoxAddPorts);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonBrowseActiveImage);
			this.Controls.Add(this.buttonAdd);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "LiveViewEditorAddToPalette";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Add To Palette";
			this.Load += new System.EventHandler(this.LiveViewEditorAddToPalette_Load);
			this.groupBoxAddPorts.ResumeLayout(false);
			this.grpActiveImage.ResumeLayout(false);
			this.grpInactiveImage.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		#region Initialize Controls

		/// 
		/// Event handler to initialize this form further
		/// 
		void LiveViewEditorAddToPalette_Load(object sender, EventArgs e)
		{
			
			// Popolate the combobox
			this.comboBoxType.Items.Add("General");
			// Item order fixes the indexes: General 0, Sensor 1, Meter 2, Contact 3, 4-20 Input 4,
			// Relay 5, 4-20 Output 6.
			this.comboBoxType.Items.Add("Sensor");
			this.comboBoxType.Items.Add("Meter");
			this.comboBoxType.Items.Add("Contact");
			this.comboBoxType.Items.Add("4-20 Input");
			this.comboBoxType.Items.Add("Relay");
			this.comboBoxType.Items.Add("4-20 Output");

			// Update the default value to the relative palette's text
			string paletteText = palette.Text;
            // Palette names are plural while type items are singular, so each case maps one to the
            // other, e.g. "Sensors" gives IndexOf("Sensor") = 1. Any other palette text leaves
            // comboBoxType without a selection.
            switch(paletteText)
			{
				case ("General"):
					// "General" is the same word in both lists, so the palette text is looked up
					// directly.
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf(paletteText);
					break;
				case ("Sensors"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Sensor");
					break;
				case ("Meters"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Meter");
					break;
				case ("Contacts"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Contact");
					break;
				case ("4-20 Inputs"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("4-20 Input");
					break;
				case ("Relays"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Relay");
					break;
				case ("4-20 Outputs"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("4-20 Output");
					break;
			}

		}

		/// <summary>
		/// Types with an OFF state (General, Contact, Relay) get the OFF browse button enabled; the
		/// others disable both the button and the right view.
		/// </summary>
		private void SetControlsByImportType()
		{

			switch(comboBoxType.SelectedItem.ToString())
			{
				case ("General"):
					buttonBrowseInactiveImage.Enabled = true;
					break;
				case ("Contact"):
					buttonBrowseInactiveImage.Enabled = true;
					break;
				case ("Relay"):
					buttonBrowseInactiveImage.Enabled = true;
					break;
				case ("Sensor"):
					this.goViewInactiveImage.Enabled = false;
					buttonBrowseInactiveImage.Enabled = false;
					break;
				case ("Meter"):
					this.goViewInactiveImage.Enabled = false;
					buttonBrowseInactiveImage.Enabled = false;
					break;
				case ("4-20 Input"):
					this.goViewInactiveImage.Enabled = false;
					buttonBrowseInactiveImage.Enabled = false;
					break;
				case ("4-20 Output"):
					this.goViewInactiveImage.Enabled = false;
					buttonBrowseInactiveImage.Enabled = false;
					break;
			}

		}

        /// <summary>
        /// Open a file dialog to display the item to be added and add the item to the appropriate palette.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void buttonBrowseActiveImage_Click(object sender, System.EventArgs e)
		{
		
			// Create a SeldatixIONode that will temporarily hold the IO Object.
			SeldatixIONode tempNode = null;
				
			// Open the Load File dialog
			DialogResult result  = openFileDialog.ShowDialog();
			// Cancelling the dialog leaves the current nodes and views untouched.
			if (result == DialogResult.OK)
			{
				
				// Retrieve the image.
				Image img = Image.FromFile(openFileDialog.FileName);

				// Create a new node to hold these image and position it in the center of the view.
				
				switch(comboBoxType.SelectedItem.ToString())
				{
					// The node class follows the selected type; "General" and anything unmatched
					// fall to the base SeldatixIONode. buttonAdd_Click later builds its own node
					// from the palette text, not from this choice.
					case ("Contact"):
						activeImageNode = new SeldatixContactNode();
						break;
					case ("Relay"):
						activeImageNode = new SeldatixRelayNode();
						break;
					case ("Sensor"):
						activeImageNode = new SeldatixSensorNode();
						break;
					case ("Meter"):
						activeImageNode = new SeldatixMeterNode();
						break;
					case ("4-20 Input"):
						activeImageNode = new Seldatix420InputNode();
						break;
					case ("4-20 Output"):
						activeImageNode = new Seldatix420OutputNode();
						break;
					default:
						activeImageNode = new SeldatixIONode();
						break;
				}

				// The centring below runs after this assignment and reads the node's Width and
				// Height.
				activeImageNode.ActiveImage = img;

				//... calculate position of image to drawn.
				float X = (goViewActiveImage.Width - activeImageNode.Width) / 2.0f;
				float Y = (goViewActiveImage.Height - activeImageNode.Height) / 2.0f;

				//... statically position this new Node in the center of the GoView (in document coordinates).
				activeImageNode.Movable = false;
				activeImageNode.Position  = new System.Drawing.PointF(X, Y);
				activeImageNode.Selectable = true;

				//... clear the document of the last screen redraw item
				goViewActiveImage.Document.Clear();
				//... add the node to the view.
				goViewActiveImage.Document.Add(activeImageNode);

				// Setup the Inactive image with the same picture until an OFF image is chosen.
				tempNode = new SeldatixIONode();
				// Only the preview gets the ON image; activeImageNode.InactiveImage stays unset
				// here, so Add copies no OFF image unless one is browsed later.
				tempNode.ActiveImage = img;

				//... statically position this new Node in the center of the GoView (in document coordinates).
				tempNode.Movable = false;
				tempNode.Position  = new System.Drawing.PointF(X, Y);
				tempNode.Selectable = false;

				//... Set the pointer to the tempNode to the inactiveImageNode
				inactiveImageNode = tempNode;

				//... clear the document of the last screen redraw item
				goViewInactiveImage.Document.Clear();
				//... add the node to the view.
				goViewInactiveImage.Document.Add(inactiveImageNode);
				
				// Now that the item has been added to the view, enable the add button
				buttonAdd.Enabled = true;

				//... do some substring math to shorten the path in the message title.
				int pathLength = openFileDialog.FileName.Length;
				// Keeps at most the last 40 characters of the path: a 55-character path gives
				// remainder 15, and Remove(0,15) leaves its last 40 after "..."; a 30-character
				// path gives -10 and is shown whole. A path of exactly 40 gives remainder 0 and is
				// shown whole but with "..." in front.
				int clipLength = 40;
				int remainder = pathLength - clipLength;

				// Truncate the filename.
				grpActiveImage.Text = "Active Image - ";
				if (remainder < 0)
				{
					grpActiveImage.Text += openFileDialog.FileName;
				}
				else
				{
					grpActiveImage.Text = grpActiveImage.Text + "..." +
						openFileDialog.FileName.Remove(0,remainder);
				}
                // Only the two-state types enable the OFF browse button; other types leave its
                // current state as it is.
                switch (comboBoxType.SelectedItem.ToString())
                {
                    case ("General"):
                        buttonBrowseInactiveImage.Enabled = true;
                        break;
                    case ("Contact"):
                        buttonBrowseInactiveImage.Enabled = true;
                        break;
                    case ("Relay"):
                        buttonBrowseInactiveImage.Enabled = true;
                        break;
                    default:
                        break;
                }



			} // End if (result == DialogResult.OK)

		}
		
		#endregion

		#region Add/Cancel
		///  
		/// Event to handle adding the object once the OK Button has been enabled.
		///  
		void buttonAdd_Click(object sender, System.EventArgs e)
		{			
			
			// Set the description.
			activeImageNode.Description = activeImageNode.ToolTipText = textBoxDescription.Text;

			// Determine where it should be added to.
			string paletteText = palette.Text;

			// Updatge the Active Image to the proper type
			SeldatixIONode paletteNode = null;
			// Chosen by the palette's Text, so "General" yields SeldatixGeneralNode even though
			// the preview node was a plain SeldatixIONode.
			switch(paletteText)
			{
				case ("General"):
					paletteNode = new SeldatixGeneralNode();
					break;
				case ("Sensors"):
					paletteNode = new SeldatixSensorNode();
					break;
				case ("Meters"):
					paletteNode = new SeldatixMeterNode();
					break;
				case ("Contacts"):
					paletteNode = new SeldatixContactNode();
					break;
				case ("4-20 Inputs"):
					paletteNode = new Seldatix420InputNode();
					break;
				case ("Relays"):
					paletteNode = new SeldatixRelayNode();
					break;
				case ("4-20 Outputs"):
					paletteNode = new Seldatix420OutputNode();
					break;
			}

			// Set the images
			paletteNode.ActiveImage = activeImageNode.ActiveImage;
			// InactiveImage is copied only when an OFF image was loaded; otherwise paletteNode keeps
			// whatever it had on construction.
			if (activeImageNode.InactiveImage != null)
			{
				paletteNode.InactiveImage = activeImageNode.InactiveImage;
			}

			// Copy the ports
			foreach (GoPort p in  activeImageNode.Ports)
			{
				GoPort newPort = paletteNode.CreateMultiNodePort();
				// Converts the port's location to an offset from the preview node's top-left, plus
				// half the port size; e.g. node Left 101, port X 95 and width 10 give 95 - 101 + 5
				// = -1.
				float X = p.Location.X - activeImageNode.Left + p.Width/2;
				float Y = p.Location.Y - activeImageNode.Top + p.Height/2;
				// FromSpot is passed on, so each copied port keeps the direction code it was
				// created with.
				newPort = paletteNode.AddPort(-1,
					new SizeF(X,Y),
					p.FromSpot);
				// Copied ports are given no visible port style in the palette node.
				newPort.Style = GoPortStyle.None;
			}

			// Add the node to the palette and close the form.
			palette.Document.Add(paletteNode);
			// Setting DialogResult before Close lets a caller using ShowDialog tell Add apart from
			// Cancel.
			DialogResult = DialogResult.OK;
			Close();
		
		}

        /// <summary>
        /// Add a port to the activeImage
        /// </summary>
        /// <param name="fromToFlow"></param>
		private void AddPort(int fromToFlow)
		{
			// Add a port to the image with the given flow direction.
			if (activeImageNode == null)
			{
				// Without a loaded ON image the port buttons do nothing.
				return;
			}
            activeImageNode.CreateMultiNodePort();
			// New ports start at offset (0,0) on the node, and the user then drags them with the
			// PortMovingTool installed in the constructor.
			activeImageNode.AddPort(-1,new System.Drawing.SizeF(0,0),fromToFlow);
		}

        /// <summary>
        /// Browse for the inactive image.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void buttonBrowseInactiveImage_Click(object sender, System.EventArgs e)
		{
			// Enable the group
			grpInactiveImage.Enabled = true;

			// Open the Load File dialog
			DialogResult result  = openFileDialog.ShowDialog();
			if (result == DialogResult.OK)
			{
				// The full path is kept in inactiveImagePath; the group box title is not updated
				// for the OFF image.
				inactiveImagePath = openFileDialog.FileName;

				// Retrieve the image.
				Image img = Image.FromFile(inactiveImagePath);

				// Create a new node to hold these image and position it in the center of the view.
				inactiveImageNode = new SeldatixIONode();
				inactiveImageNode.ActiveImage = img;				

				// Calculate the center 
				float X = (goViewInactiveImage.Width - inactiveImageNode.Width) / 2.0f;
				float Y = (goViewInactiveImage.Height - inactiveImageNode.Height) / 2.0f;
								
				// Position the node
				inactiveImageNode.Location = new Point((int)X,(int)Y);
				inactiveImageNode.Selectable = false;

				// This is the copy that buttonAdd_Click transfers; inactiveImageNode is only the
				// on-screen preview. The line reads the node created by the ON-image browse.
				activeImageNode.InactiveImage = img;
				activeImageNode.IOState = IOState.Active;

				// Clearing first replaces the placeholder, which was a copy of the ON image.
				goViewInactiveImage.Document.Clear();
				goViewInactiveImage.Document.Add(inactiveImageNode);

			}
		}

		/// 
		/// Event handler to cancel this form.
		/// 
		void buttonCancel_Click(object sender, System.EventArgs e)
		{
			// With ControlBox off, this button and Add are the form's ways to close it.
			this.Close();
		}

		#endregion

		#region Port Movement Tool Event Handling

		/// 
		/// Custom event handling to handle MovingTool.OnPortMoved
		/// 
		void activeImage_OnPortMoved(object sender, System.EventArgs e)
		{
		}

		#endregion

		#region Port Insertion

		/// 
		/// Event handler to add a northern flow port to the activeImage
		/// 
		void buttonAddNorthernFlowPort_Click(object sender, System.EventArgs e)
		{
            
			// Each direction button passes its own fixed code through AddPort; these are the
			// values that Add reads back from each port's FromSpot.
			AddPort(32);
		}
		/// 
		/// Event handler to add a western flow port to the activeImage
		/// 
		void buttonAddWesternFlowPort_Click(object sender, System.EventArgs e)
		{
		
			AddPort(256);
					
		}

		/// 
		/// Event handler to add a southern flow port to the activeImage
		/// 
		void buttonAddSouthernFlowPort_Click(object sender, System.EventArgs e)
		{
		
			AddPort(128);

		}

		/// 
		/// Event handler to add an Eastern flow port to the activeImage
		/// 
		void buttonAddEasternFlowPort_Click(object sender, System.EventArgs e)
		{
		
			AddPort(64);		
		}

		#endregion

		#region Port Deletion

		/// 
		/// Event handler to Delete all Ports from the activeImage
		/// 
		void buttonDeletePorts_Click(object sender, System.EventArgs e)
		{
			// Ask if they are sure
			System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show("This will delete all the ports from your image. Do you want to continue?", "Delete All Ports", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);
			// Ports are removed only after the user confirms and an ON image is loaded.
			if (result == DialogResult.Yes && activeImageNode != null)
			{
				// Remove all the ports
				List<GoPort> ports = new List<GoPort>();
				foreach(GoPort port in activeImageNode.Ports)
				{
					ports.Add(port);
				}
				foreach(GoPort port in ports)
				{
					activeImageNode.Remove(port);
				}
			}

		}

		#endregion

		#region Palette Changed

		/// 
		/// Event handling for when the palette Combo Box changes
		/// 
		void comboBoxPalette_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Set the text
			string paletteText = ((SeldatixGoPalette)this.comboBoxPalette.SelectedItem).Text;

			// Set the selected index of the combo box based on the palette name
			switch(paletteText)
			{
				case ("General"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf(paletteText);
					break;
				case ("Sensors"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Sensor");
					break;
				case ("Meters"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Meter");
					break;
				case ("Contacts"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Contact");
					break;
				case ("4-20 Inputs"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("4-20 Input");
					break;
				case ("Relays"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("Relay");
					break;
				case ("4-20 Outputs"):
					comboBoxType.SelectedIndex = comboBoxType.Items.IndexOf("4-20 Output");
					break;
			}
		}

		#endregion

		/// <summary>
		/// Changing the type triggers no further work in this form, since this handler has an empty
		/// body.
		/// </summary>
		private void comboBoxType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}		

	}
}
