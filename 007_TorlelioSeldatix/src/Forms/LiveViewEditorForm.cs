/*
 * Runs a Windows Forms designer for live-view diagrams, with tabbed palettes on the left and an
 * editable diagram view on the right. The constructor builds the designer layout first. It then
 * fills the palette tabs: seven fixed tabs, plus nodes read from .txp XML files under the startup
 * folder. Last it creates the view and an empty document. New, Open, Close and form closing all go
 * through SaveDocument, which asks about unsaved changes and tells the caller whether to abandon
 * its action. lastSavedPath decides whether Save writes straight to disk or falls back to Save As,
 * and the Popup handlers enable menu items from the current selection.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Northwoods.Go;
using Torlelio.Seldatix.GoDiagram;
using Torlelio.Seldatix.GoDiagram.LiveView;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for LiveViewEditorForm.
	/// </summary>
	public class LiveViewEditorForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menuItemFile;
		private System.Windows.Forms.MenuItem menuItemFileOpen;
		private System.Windows.Forms.MenuItem menuItemFileSave;
		private System.Windows.Forms.MenuItem menuItemFileSaveAs;
		private System.Windows.Forms.MenuItem menuItemFileClose;
		private System.Windows.Forms.MenuItem menuItemFileNew;
		private System.Windows.Forms.MenuItem menuItem8;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private System.Drawing.SizeF paletteNodeSize;
		/// <summary>
		/// The menu handlers reach the shown document through goView.Document. goDocument is
		/// assigned only in the constructor and in OpenView, so after New it no longer refers to
		/// the shown document.
		/// </summary>
		private Torlelio.Seldatix.GoDiagram.AquaView goView;
		private Torlelio.Seldatix.GoDiagram.AquaDoc goDocument;
		private string applicationDataPath;
		private System.Windows.Forms.OpenFileDialog openFileDialog;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItemFileExit;
		private System.Runtime.Serialization.Formatters.Binary.BinaryFormatter serializer;
		private System.Windows.Forms.SaveFileDialog saveFileDialog;
		private System.Windows.Forms.MenuItem menuItemEdit;
		private System.Windows.Forms.FontDialog fontDialog;
		private System.Windows.Forms.ImageList imageList;
		private System.Windows.Forms.MenuItem menuItem7;
		private System.Windows.Forms.MenuItem menuItemFormat;
		private System.Windows.Forms.MenuItem menuItemFormatAlign;
		private System.Windows.Forms.MenuItem menuItemAlignLefts;
		private System.Windows.Forms.MenuItem menuItemAlignCenters;
		private System.Windows.Forms.MenuItem menuItemAlignRights;
		private System.Windows.Forms.MenuItem menuItemAlignTops;
		private System.Windows.Forms.MenuItem menuItemAlignMiddles;
		private System.Windows.Forms.MenuItem menuItemAlignBottoms;
		private System.Windows.Forms.MenuItem menuItemEditUndo;
		private System.Windows.Forms.MenuItem menuItemEditRedo;
		private System.Windows.Forms.MenuItem menuItem4;
		private System.Windows.Forms.MenuItem menuItemEditCut;
		private System.Windows.Forms.MenuItem menuItemEditCopy;
		private System.Windows.Forms.MenuItem menuItemEditPaste;
		private System.Windows.Forms.MenuItem menuItemEditDelete;
		private System.Windows.Forms.MenuItem menuItem11;
		private System.Windows.Forms.MenuItem menuItemEditSelectAll;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.MenuItem menuItemImportImage;
		/// <summary>
		/// An empty string means the document has no file yet, so Save goes through Save As. Save
		/// As and Open set this path, and New clears it.
		/// </summary>
		private string lastSavedPath;
		private System.Windows.Forms.MenuItem menuItemView;
		private System.Windows.Forms.MenuItem menuItemViewPalette;
		/// <summary>
		/// Mirrors both menuItemViewPalette.Checked and the palette panel's visibility.
		/// menuItemViewPalette_Click flips all three together.
		/// </summary>
		private bool showPaletteFrame;
		/// <summary>
		/// Used by Save and Save As. SaveDocument and ImportImage create their own local managers
		/// instead.
		/// </summary>
		private Torlelio.Seldatix.GoDiagram.SeldatixGoDiagramManager gdm;
		private System.Windows.Forms.Panel panelGoPalette;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panelGoView;
		private System.Windows.Forms.TabControl tabControlPalettes;

		/// <summary>
		/// The order matters here. InitializeComponent creates tabControlPalettes and panelGoView,
		/// so it must run before LoadStandardPalettes fills the tabs and before goView is added to
		/// the panel.
		/// </summary>
		public LiveViewEditorForm(string applicationDataPath)
		{
			this.applicationDataPath = applicationDataPath;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			LoadStandardPalettes();

			gdm = new SeldatixGoDiagramManager();
			
			serializer = new BinaryFormatter();

			
			this.applicationDataPath = applicationDataPath;
			lastSavedPath = "";

			goView = new AquaView();
			goDocument = new AquaDoc( false );
			goView.Document = goDocument;

			paletteNodeSize = new System.Drawing.SizeF( 100.0f, 100.0f);

			goView.Dock = DockStyle.Fill;
			this.panelGoView.Controls.Add(goView);

			// The palette starts visible, so the flag and the menu checkmark both start true.
			this.showPaletteFrame = this.menuItemViewPalette.Checked = true;

			// Cleared so that closing or replacing an untouched new document does not prompt to
			// save.
			goView.Document.IsModified = false;
		}

		/// <summary>
		/// Adds the seven fixed tabs and fills only General in code. It then reads every .txp file
		/// in the palettes folder. A file whose name matches an existing tab text adds its nodes to
		/// that tab; any other file gets a new tab.
		/// </summary>
		private void LoadStandardPalettes()
		{
			string tabPageName = "General";
			SeldatixPaletteTabPage tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.Dock = DockStyle.Fill;
			tabControlPalettes.TabPages.Add(tabPage);

			// Add the general nodes to the first tab page
			AddGeneralNodes(tabPage.Palette);

			tabPageName = "Sensors";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);

			tabPageName = "Meters";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);

			tabPageName = "Contacts";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);

			tabPageName = "4-20 Inputs";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);

			tabPageName = "Relays";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);
			
			tabPageName = "4-20 Outputs";
			tabPage = new SeldatixPaletteTabPage(tabPageName);
			tabControlPalettes.TabPages.Add(tabPage);

			//// Now load the palette file information
			string paletteFilePath = Path.Combine(Application.StartupPath, "Live View\\Palettes");

			// Each data row below replaces this initial node. The outer and inner switches list
			// the same seven table names, so every row gets a fresh node.
			SeldatixIONode node = new SeldatixIONode();

			// If the folder exists, load the palettes from it
			if(Directory.Exists(paletteFilePath) == true)
			{
				// Load palettes from txp files in that directory
				string[] palettes = Directory.GetFiles(paletteFilePath, "*.txp");
				SeldatixLiveViewDocumentDataSet ds = null;
				
				foreach(string paletteFile in palettes)
				{
					// The palette file name, without .txp, selects the tab. A file named like a
					// standard tab adds its nodes to that tab; any other file gets a tab of its own.
					tabPageName = Path.GetFileNameWithoutExtension(paletteFile);
					tabPage = null;

					// See if we have that palette in the dialog already
					foreach(TabPage tp in tabControlPalettes.TabPages)
					{
						// The match on tab text is exact. For example, a file named "Relays.txp"
						// fills the Relays tab, but "relays.txp" creates a second tab.
						if(tp.Text == tabPageName)
						{
							tabPage = (SeldatixPaletteTabPage)tp;
							break;
						}
					}

					if(tabPage == null)
					{
						tabPage = new SeldatixPaletteTabPage(tabPageName);
						tabControlPalettes.TabPages.Add(tabPage);
					}
					{
						// A fresh dataset per file keeps one file's tables from mixing with
						// another's. The Node, NodeImage, Image and NodePort tables then act only
						// as lookups for that file.
						ds = new SeldatixLiveViewDocumentDataSet();
						ds.ReadXml(paletteFile);

						// Only the seven node tables produce nodes. Every other table in the file
						// falls through the switch untouched.
						foreach(DataTable dt in ds.Tables)
						{
							switch(dt.TableName)
							{
								case "GeneralNode":
								case "SensorNode":
								case "MeterNode":
								case "ContactNode":
								case "Input420Node":
								case "RelayNode":
								case "Output420Node":
								
									foreach(DataRow nodeRow in dt.Rows)
									{
										

										switch(dt.TableName)
										{
											case "GeneralNode":
												node = new SeldatixGeneralNode();
												break;
											case "SensorNode":
												node = new SeldatixSensorNode();
												break;
											case "MeterNode":
												node = new SeldatixMeterNode();
												break;
											case "ContactNode":
												node = new SeldatixContactNode();
												break;
											case "Input420Node":
												node = new Seldatix420InputNode();
												break;
											case "RelayNode":
												node = new SeldatixRelayNode();
												break;
											case "Output420Node":
												node = new Seldatix420OutputNode();
												break;
										}

										DataRow nodeDescriptionRow = null;

										// Each node row needs a Node row with the same NodeID.
										// Both sides are parsed as integers, so "7" and "07"
										// match, and a non-numeric ID throws FormatException.
										foreach(DataRow row in ds.Tables["Node"].Rows)
										{
											if(int.Parse(nodeRow["NodeID"].ToString()) == int.Parse(row["NodeID"].ToString()))
											{
												nodeDescriptionRow = row;
												break;
											}
										}

										// One Description value serves as both the node's
										// description and its tooltip.
										node.Description = node.ToolTipText = nodeDescriptionRow["Description"].ToString();
					
										DataTable nodeImageTable = ds.Tables["NodeImage"];
										ArrayList nodeImages = new ArrayList();
										DataTable dtImage = ds.Tables["Image"];
										ArrayList images = new ArrayList();

										// Get the active image
										foreach(DataRow row in nodeImageTable.Rows)
										{
											if(int.Parse(row["NodeID"].ToString()) == int.Parse(nodeDescriptionRow["NodeID"].ToString()))
											{
												nodeImages.Add(row);
											}
										}

										// Images are gathered in NodeImage row order, and within
										// that in Image table order. The first becomes the active
										// image and the second the inactive one; any further
										// images are ignored.
										foreach(DataRow row in nodeImages)
										{
											foreach(DataRow r in dtImage.Rows)
											{
												if(int.Parse(row["ImageID"].ToString()) == int.Parse(r["ImageID"].ToString()))
												{
													images.Add(r);
												}
											}
										}
										
										// The node needs at least one image, because images[0] is
										// read without a check.
										byte[] data = Convert.FromBase64String(((DataRow)images[0])["Base64String"].ToString());
										MemoryStream ms = new MemoryStream();
										ms.Write(data, 0, data.Length);
										// Write leaves the stream at its end, so the position is
										// reset to 0 for the image decoder to read from the start.
										ms.Position = 0;
										System.Drawing.Image entImage = System.Drawing.Image.FromStream(ms);
										node.ActiveImage = entImage;

										// With exactly one image, InactiveImage is not assigned
										// here.
										if(images.Count > 1)
										{
											data = Convert.FromBase64String(((DataRow)images[1])["Base64String"].ToString());
											ms = new MemoryStream();
											ms.Write(data, 0, data.Length);
											ms.Position = 0;
											entImage = System.Drawing.Image.FromStream(ms);
											node.InactiveImage = entImage;
										}

										DataTable nodePortTable = ds.Tables["NodePort"];
										ArrayList nodePorts = new ArrayList();

										// Each NodePort row with this node's ID adds one port. X
										// and Y become the port's offset, and FromSpot is parsed
										// as an integer spot.
										foreach(DataRow row in nodePortTable.Rows)
										{
											if(int.Parse(row["NodeID"].ToString()) == int.Parse(nodeDescriptionRow["NodeID"].ToString()))
											{
												System.Drawing.SizeF portCenter = new System.Drawing.SizeF(0, 0);
												portCenter.Width = Convert.ToSingle(row["X"]);
												portCenter.Height = Convert.ToSingle(row["Y"]);	

												GoPort port = node.AddPort(-1, portCenter, int.Parse(row["FromSpot"].ToString()));
												port.Style = Northwoods.Go.GoPortStyle.Rectangle;
											}
										}
									
										// Palette nodes are made non-reshapable before being added
										// to the selected tab's palette document.
										node.Reshapable = false;
										tabPage.Palette.Document.Add(node);
									}
									break;
							}
						}
					}
				}
			}
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LiveViewEditorForm));
			this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
			this.menuItemFile = new System.Windows.Forms.MenuItem();
			this.menuItemFileNew = new System.Windows.Forms.MenuItem();
			this.menuItemFileOpen = new System.Windows.Forms.MenuItem();
			this.menuItemFileClose = new System.Windows.Forms.MenuItem();
			this.menuItem8 = new System.Windows.Forms.MenuItem();
			this.menuItemFileSave = new System.Windows.Forms.MenuItem();
			this.menuItemFileSaveAs = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItemImportImage = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.menuItemFileExit = new System.Windows.Forms.MenuItem();
			this.menuItemEdit = new System.Windows.Forms.MenuItem();
			this.menuItemEditUndo = new System.Windows.Forms.MenuItem();
			this.menuItemEditRedo = new System.Windows.Forms.MenuItem();
			this.menuItem4 = new System.Windows.Forms.MenuItem();
			this.menuItemEditCut = new System.Windows.Forms.MenuItem();
			this.menuItemEditCopy = new System.Windows.Forms.MenuItem();
			this.menuItemEditPaste = new System.Windows.Forms.MenuItem();
			this.menuItemEditDelete = new System.Windows.Forms.MenuItem();
			this.menuItem11 = new System.Windows.Forms.MenuItem();
			this.menuItemEditSelectAll = new System.Windows.Forms.MenuItem();
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemViewPalette = new System.Windows.Forms.MenuItem();
			this.menuItemFormat = new System.Windows.Forms.MenuItem();
			this.menuItemFormatAlign = new System.Windows.Forms.MenuItem();
			this.menuItemAlignLefts = new System.Windows.Forms.MenuItem();
			this.menuItemAlignCenters = new System.Windows.Forms.MenuItem();
			this.menuItemAlignRights = new System.Windows.Forms.MenuItem();
			this.menuItem7 = new System.Windows.Forms.MenuItem();
			this.menuItemAlignTops = new System.Windows.Forms.MenuItem();
			this.menuItemAlignMiddles = new System.Windows.Forms.MenuItem();
			this.menuItemAlignBottoms = new System.Windows.Forms.MenuItem();
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
			this.fontDialog = new System.Windows.Forms.FontDialog();
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.panelGoPalette = new System.Windows.Forms.Panel();
			this.tabControlPalettes = new System.Windows.Forms.TabControl();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panelGoView = new System.Windows.Forms.Panel();
			this.panelGoPalette.SuspendLayout();
			this.SuspendLayout();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItemFile,
																					  this.menuItemEdit,
																					  this.menuItemView,
																					  this.menuItemFormat});
			// 
			// menuItemFile
			// 
			this.menuItemFile.Index = 0;
			this.menuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemFileNew,
																						 this.menuItemFileOpen,
																						 this.menuItemFileClose,
																						 this.menuItem8,
																						 this.menuItemFileSave,
																						 this.menuItemFileSaveAs,
																						 this.menuItem1,
																						 this.menuItemImportImage,
																						 this.menuItem2,
																						 this.menuItemFileExit});
			this.menuItemFile.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItemFile.Text = "&File";
			this.menuItemFile.Popup += new System.EventHandler(this.menuItemFile_Popup);
			// 
			// menuItemFileNew
			// 
			this.menuItemFileNew.Index = 0;
			this.menuItemFileNew.MergeOrder = 2;
			this.menuItemFileNew.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
			this.menuItemFileNew.Text = "&New LiveView";
			this.menuItemFileNew.Click += new System.EventHandler(this.menuItemFileNew_Click);
			// 
			// menuItemFileOpen
			// 
			this.menuItemFileOpen.Index = 1;
			this.menuItemFileOpen.MergeOrder = 3;
			this.menuItemFileOpen.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO;
			this.menuItemFileOpen.Text = "&Open LiveView";
			this.menuItemFileOpen.Click += new System.EventHandler(this.menuItemFileOpen_Click);
			// 
			// menuItemFileClose
			// 
			this.menuItemFileClose.Index = 2;
			this.menuItemFileClose.MergeOrder = 4;
			this.menuItemFileClose.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFileClose.Text = "&Close LiveView";
			this.menuItemFileClose.Click += new System.EventHandler(this.menuItemFileClose_Click);
			// 
			// menuItem8
			// 
			this.menuItem8.Index = 3;
			this.menuItem8.MergeOrder = 19;
			this.menuItem8.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItem8.Text = "-";
			// 
			// menuItemFileSave
			// 
			this.menuItemFileSave.Index = 4;
			this.menuItemFileSave.MergeOrder = 20;
			this.menuItemFileSave.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
			this.menuItemFileSave.Text = "&Save LiveView";
			this.menuItemFileSave.Click += new System.EventHandler(this.menuItemFileSave_Click);
			// 
			// menuItemFileSaveAs
			// 
			this.menuItemFileSaveAs.Index = 5;
			this.menuItemFileSaveAs.MergeOrder = 21;
			this.menuItemFileSaveAs.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFileSaveAs.Text = "Save LiveView &As...";
			this.menuItemFileSaveAs.Click += new System.EventHandler(this.menuItemFileSaveAs_Click);
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 6;
			this.menuItem1.MergeOrder = 300;
			this.menuItem1.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItem1.Text = "-";
			// 
			// menuItemImportImage
			// 
			this.menuItemImportImage.Index = 7;
			this.menuItemImportImage.MergeOrder = 301;
			this.menuItemImportImage.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemImportImage.Text = "&Import Image...";
			this.menuItemImportImage.Click += new System.EventHandler(this.menuItemImportImage_Click);
			// 
			// menuItem2
			// 
			this.menuItem2.Index = 8;
			this.menuItem2.MergeOrder = 800;
			this.menuItem2.MergeType = System.Windows.Forms.MenuMerge.MergeItems;
			this.menuItem2.Text = "-";
			// 
			// menuItemFileExit
			// 
			this.menuItemFileExit.Index = 9;
			this.menuItemFileExit.MergeOrder = 801;
			this.menuItemFileExit.Text = "Exit &LiveView Designer";
			this.menuItemFileExit.Click += new System.EventHandler(this.menuItemFileExit_Click);
			// 
			// menuItemEdit
			// 
			this.menuItemEdit.Index = 1;
			this.menuItemEdit.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemEditUndo,
																						 this.menuItemEditRedo,
																						 this.menuItem4,
																						 this.menuItemEditCut,
																						 this.menuItemEditCopy,
																						 this.menuItemEditPaste,
																						 this.menuItemEditDelete,
																						 this.menuItem11,
																						 this.menuItemEditSelectAll});
			this.menuItemEdit.MergeOrder = 1;
			this.menuItemEdit.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemEdit.Text = "Edit";
			this.menuItemEdit.Popup += new System.EventHandler(this.menuItemEdit_Popup);
			// 
			// menuItemEditUndo
			// 
			this.menuItemEditUndo.Index = 0;
			this.menuItemEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ;
			this.menuItemEditUndo.Text = "&Undo";
			this.menuItemEditUndo.Click += new System.EventHandler(this.menuItemEditUndo_Click);
			// 
			// menuItemEditRedo
			// 
			this.menuItemEditRedo.Index = 1;
			this.menuItemEditRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY;
			this.menuItemEditRedo.Text = "&Redo";
			this.menuItemEditRedo.Click += new System.EventHandler(this.menuItemEditRedo_Click);
			// 
			// menuItem4
			// 
			this.menuItem4.Index = 2;
			this.menuItem4.Text = "-";
			// 
			// menuItemEditCut
			// 
			this.menuItemEditCut.Index = 3;
			this.menuItemEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
			this.menuItemEditCut.Text = "Cu&t";
			this.menuItemEditCut.Click += new System.EventHandler(this.menuItemEditCut_Click);
			// 
			// menuItemEditCopy
			// 
			this.menuItemEditCopy.Index = 4;
			this.menuItemEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			this.menuItemEditCopy.Text = "&Copy";
			this.menuItemEditCopy.Click += new System.EventHandler(this.menuItemEditCopy_Click);
			// 
			// menuItemEditPaste
			// 
			this.menuItemEditPaste.Index = 5;
			this.menuItemEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
			this.menuItemEditPaste.Text = "&Paste";
			this.menuItemEditPaste.Click += new System.EventHandler(this.menuItemEditPaste_Click);
			// 
			// menuItemEditDelete
			// 
			this.menuItemEditDelete.Index = 6;
			this.menuItemEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del;
			this.menuItemEditDelete.Text = "&Delete";
			this.menuItemEditDelete.Click += new System.EventHandler(this.menuItemEditDelete_Click);
			// 
			// menuItem11
			// 
			this.menuItem11.Index = 7;
			this.menuItem11.Text = "-";
			// 
			// menuItemEditSelectAll
			// 
			this.menuItemEditSelectAll.Index = 8;
			this.menuItemEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
			this.menuItemEditSelectAll.Text = "Select &All";
			this.menuItemEditSelectAll.Click += new System.EventHandler(this.menuItemEditSelectAll_Click);
			// 
			// menuItemView
			// 
			this.menuItemView.Index = 2;
			this.menuItemView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemViewPalette});
			this.menuItemView.MergeOrder = 2;
			this.menuItemView.MergeType = System.Windows.Forms.MenuMerge.Add;
			this.menuItemView.Text = "View";
			// 
			// menuItemViewPalette
			// 
			this.menuItemViewPalette.Index = 0;
			this.menuItemViewPalette.Shortcut = System.Windows.Forms.Shortcut.F9;
			this.menuItemViewPalette.Text = "Show Palette";
			this.menuItemViewPalette.Click += new System.EventHandler(this.menuItemViewPalette_Click);
			// 
			// menuItemFormat
			// 
			this.menuItemFormat.Index = 3;
			this.menuItemFormat.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						   this.menuItemFormatAlign});
			this.menuItemFormat.MergeOrder = 18;
			this.menuItemFormat.MergeType = System.Windows.Forms.MenuMerge.Replace;
			this.menuItemFormat.Text = "F&ormat";
			// 
			// menuItemFormatAlign
			// 
			this.menuItemFormatAlign.Index = 0;
			this.menuItemFormatAlign.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								this.menuItemAlignLefts,
																								this.menuItemAlignCenters,
																								this.menuItemAlignRights,
																								this.menuItem7,
																								this.menuItemAlignTops,
																								this.menuItemAlignMiddles,
																								this.menuItemAlignBottoms});
			this.menuItemFormatAlign.Text = "&Align";
			this.menuItemFormatAlign.Popup += new System.EventHandler(this.menuItemFormatAlign_Popup);
			// 
			// menuItemAlignLefts
			// 
			this.menuItemAlignLefts.Index = 0;
			this.menuItemAlignLefts.Text = "&Lefts";
			this.menuItemAlignLefts.Click += new System.EventHandler(this.menuItemAlignLefts_Click);
			// 
			// menuItemAlignCenters
			// 
			this.menuItemAlignCenters.Index = 1;
			this.menuItemAlignCenters.Text = "&Centers";
			this.menuItemAlignCenters.Click += new System.EventHandler(this.menuItemAlignCenters_Click);
			// 
			// menuItemAlignRights
			// 
			this.menuItemAlignRights.Index = 2;
			this.menuItemAlignRights.Text = "&Rights";
			this.menuItemAlignRights.Click += new System.EventHandler(this.menuItemAlignRights_Click);
			// 
			// menuItem7
			// 
			this.menuItem7.Index = 3;
			this.menuItem7.Text = "-";
			// 
			// menuItemAlignTops
			// 
			this.menuItemAlignTops.Index = 4;
			this.menuItemAlignTops.Text = "Top&s";
			this.menuItemAlignTops.Click += new System.EventHandler(this.menuItemAlignTops_Click);
			// 
			// menuItemAlignMiddles
			// 
			this.menuItemAlignMiddles.Index = 5;
			this.menuItemAlignMiddles.Text = "&Middles";
			this.menuItemAlignMiddles.Click += new System.EventHandler(this.menuItemAlignMiddles_Click);
			// 
			// menuItemAlignBottoms
			// 
			this.menuItemAlignBottoms.Index = 6;
			this.menuItemAlignBottoms.Text = "&Bottoms";
			this.menuItemAlignBottoms.Click += new System.EventHandler(this.menuItemAlignBottoms_Click);
			// 
			// openFileDialog
			// 
			this.openFileDialog.DefaultExt = "txv";
			this.openFileDialog.Filter = "Seldatix View Files (.txv)|*.txv";
			this.openFileDialog.Title = "Open Seldatix View File";
			this.openFileDialog.FileOk += new System.ComponentModel.CancelEventHandler(this.openFileDialog_FileOk);
			// 
			// saveFileDialog
			// 
			this.saveFileDialog.DefaultExt = "txv";
			this.saveFileDialog.Filter = "Seldatix Live View Files (.txv)|*.txv|All Files|*.*";
			this.saveFileDialog.Title = "Save Seldatix Live View File";
			// 
			// imageList
			// 
			this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList.Images.SetKeyName(0, "");
			this.imageList.Images.SetKeyName(1, "");
			// 
			// panelGoPalette
			// 
			this.panelGoPalette.Controls.Add(this.tabControlPalettes);
			this.panelGoPalette.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelGoPalette.Location = new System.Drawing.Point(0, 0);
			this.panelGoPalette.Name = "panelGoPalette";
			this.panelGoPalette.Size = new System.Drawing.Size(184, 489);
			this.panelGoPalette.TabIndex = 0;
			// 
			// tabControlPalettes
			// 
			this.tabControlPalettes.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tabControlPalettes.Location = new System.Drawing.Point(0, 0);
			this.tabControlPalettes.Multiline = true;
			this.tabControlPalettes.Name = "tabControlPalettes";
			this.tabControlPalettes.SelectedIndex = 0;
			this.tabControlPalettes.Size = new System.Drawing.Size(184, 489);
			this.tabControlPalettes.TabIndex = 0;
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(184, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(3, 489);
			this.splitter1.TabIndex = 1;
			this.splitter1.TabStop = false;
			// 
			// panelGoView
			// 
			this.panelGoView.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelGoView.Location = new System.Drawing.Point(187, 0);
			this.panelGoView.Name = "panelGoView";
			this.panelGoView.Size = new System.Drawing.Size(573, 489);
			this.panelGoView.TabIndex = 2;
			// 
			// LiveViewEditorForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(760, 489);
			this.Controls.Add(this.panelGoView);
			this.Controls.Add(this.splitter1);
			this.Controls.Add(this.panelGoPalette);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Menu = this.mainMenu1;
			this.Name = "LiveViewEditorForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Live View Designer";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.LiveViewEditorForm_Closing);
			this.panelGoPalette.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Fills the General tab with three built-in items: an annotation, a non-editable I/O data
		/// label and a controller node. The label text uses newline characters to break "I/O Data
		/// Label" over three lines.
		/// </summary>
		private void AddGeneralNodes(SeldatixGoPalette palette)
		{
			Annotation ant = new Annotation("Annotation");
			ant.Shadowed = false;
			// The annotation's and label's Background must be a GoRectangle. The as cast gives
			// null otherwise, and the next line then throws.
			GoRectangle goRect = ant.Background as GoRectangle;
			goRect.Brush = Brushes.WhiteSmoke;
			goRect.Pen = Pens.Black;
			palette.Document.Add(ant);
	
			IODataLabel ioNode = new IODataLabel();
			ioNode.Text = "I/O\nData\nLabel";
			ioNode.Shadowed = false;
			ioNode.Resizable = false;
			ioNode.Editable = false;
			ioNode.Label.Editable = false;
			goRect = ioNode.Background as GoRectangle;
			goRect.Brush = Brushes.White;
			goRect.Pen = Pens.Black;
			palette.Document.Add(ioNode);

			ControllerNode conLogo = new ControllerNode();
			palette.Document.Add(conLogo);
		}

		/// <summary>
		/// Returns true when the caller should abandon its action. That happens when the user picks
		/// Cancel, dismisses the Save dialog or the save fails. An unmodified document returns false
		/// without prompting.
		/// </summary>
		private bool SaveDocument()
		{
			// This local manager hides the gdm field; it is used only for the prompt-driven save
			// below.
			SeldatixGoDiagramManager gdm = new SeldatixGoDiagramManager();
			bool cancel = false;
			// An unmodified document skips the prompt and returns false, so the caller goes ahead.
			if (goView.Document.IsModified)
			{
				DialogResult dr = MessageBox.Show("The document has been modified, do you want to save your changes?", "New Document", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation);

				switch (dr)
				{
					case DialogResult.Yes:
						// we have to do save as the first time
						if( lastSavedPath.Length > 0 )
						{
							// A failed save returns false from the manager, which turns into
							// cancel = true and stops the caller.
							cancel = !gdm.SaveDocument((AquaDoc)goView.Document, lastSavedPath);
						}
						else
						{
							
							// With no earlier path, the Save dialog is shown. Dismissing it
							// abandons the caller's action. A save through this branch leaves
							// lastSavedPath and IsModified unchanged.
							dr = saveFileDialog.ShowDialog();
							if( dr == DialogResult.OK )
							{
								cancel = !gdm.SaveDocument((AquaDoc)goView.Document, saveFileDialog.FileName);
							}
							else
							{
								cancel = true;
							}
						}
						break;
					case DialogResult.No:
						break;
					case DialogResult.Cancel:
						cancel = true;
						break;
				}
			}

			return cancel;
		}

		/// <summary>
		/// Runs only if SaveDocument does not ask to abandon. It then replaces the document,
		/// empties its undo history, marks it unmodified and forgets the saved path.
		/// </summary>
		private void menuItemFileNew_Click(object sender, System.EventArgs e)
		{
			bool cancel = SaveDocument();
			if( !cancel )
			{
				goView.Document = new AquaDoc( false );
				// Clearing the undo history stops Undo from reaching actions recorded before the
				// replacement.
				goView.Document.UndoManager.Clear();
				goView.Document.IsModified = false;
				lastSavedPath = "";
			}
		}

		/// <summary>
		/// If the user cancels the Open dialog afterwards, the current document stays in place.
		/// </summary>
		private void menuItemFileOpen_Click(object sender, System.EventArgs e)
		{
			bool cancel = SaveDocument();
			if( !cancel )
			{
				OpenView();
			}
		}


		/// <summary>
		/// Close behaves exactly like New: prompt, then an empty document.
		/// </summary>
		private void menuItemFileClose_Click(object sender, System.EventArgs e)
		{
			menuItemFileNew_Click(this, EventArgs.Empty);
		}

		/// <summary>
		/// Clears IsModified only when the manager reports success. A document with no path goes to
		/// Save As.
		/// </summary>
		private void menuItemFileSave_Click(object sender, System.EventArgs e)
		{
			if( lastSavedPath.Length > 0 )
			{
				if( gdm.SaveDocument((AquaDoc)goView.Document, lastSavedPath) )
					goView.Document.IsModified = false;
			}
			else
			{
				// The Save As handler ignores its arguments, so passing nulls is enough.
				menuItemFileSaveAs_Click( null,null );
			}
		}

		/// <summary>
		/// The dialog opens in the Custom Views folder. The &amp;&amp; short-circuits, so a
		/// cancelled dialog never calls the save. The path and IsModified are updated only when the
		/// dialog is accepted and the save succeeds.
		/// </summary>
		private void menuItemFileSaveAs_Click(object sender, System.EventArgs e)
		{
			string customViewsPath = Path.Combine(Application.StartupPath,"Live View\\Custom Views");
			saveFileDialog.InitialDirectory = customViewsPath;

			DialogResult dr = saveFileDialog.ShowDialog();
			if( dr == DialogResult.OK && gdm.SaveDocument((AquaDoc)goView.Document, saveFileDialog.FileName) )
			{
				lastSavedPath = saveFileDialog.FileName;
				goView.Document.IsModified = false;
			}
		}

		/// <summary>
		/// Returns true only when a file was chosen and loaded. The Custom Views folder is created
		/// first if it is missing, so the dialog can start there.
		/// </summary>
		private bool OpenView()
		{
			bool result = false;

			//// create the Custom Views folder if it does not exist
			string customViewsPath = Path.Combine(Application.StartupPath,"Live View\\Custom Views");
			if( !Directory.Exists(customViewsPath) )
			{
				Directory.CreateDirectory(customViewsPath);
			}

			//// set the default folder to the Custom Views folder
			openFileDialog.InitialDirectory = customViewsPath;

			DialogResult dr = openFileDialog.ShowDialog();
			if( dr == DialogResult.OK )
			{
				// The loaded document replaces both the goDocument field and the view's document.
				goDocument = SeldatixGoDiagramManager.LoadDocument( openFileDialog.FileName, false );
				goView.Document = goDocument;
				lastSavedPath = openFileDialog.FileName;
				// The new document starts with empty undo history and as unmodified, so opening by
				// itself never triggers a save prompt.
				goView.Document.UndoManager.Clear();
				goView.Document.IsModified = false;

				string fileName = Path.GetFileNameWithoutExtension(openFileDialog.FileName);
				// The title uses the file name without folder or extension. For example, a file
				// called Pump.txv gives "Live View Editor - Pump".
				this.Text = "Live View Editor - " + fileName;
				
				result = true;
			}

			return result;
		}

		private void menuItemFileExit_Click(object sender, System.EventArgs e)
		{
			// Close raises the Closing event, so the same save prompt runs before exit.
			Close();
		}

		private void openFileDialog_FileOk(object sender, System.ComponentModel.CancelEventArgs e)
		{
		}


		/// <summary>
		/// The Align popup enables these items only when two or more objects are selected.
		/// </summary>
		private void menuItemAlignLefts_Click(object sender, System.EventArgs e)
		{
			goView.AlignLeftSides();
		}

		private void menuItemAlignCenters_Click(object sender, System.EventArgs e)
		{
			goView.AlignVerticalCenters();
		}

		private void menuItemAlignRights_Click(object sender, System.EventArgs e)
		{
			goView.AlignRightSides();
		}

		private void menuItemAlignTops_Click(object sender, System.EventArgs e)
		{
			goView.AlignTops();
		}

		private void menuItemAlignMiddles_Click(object sender, System.EventArgs e)
		{
			goView.AlignHorizontalCenters();
		}

		private void menuItemAlignBottoms_Click(object sender, System.EventArgs e)
		{
			goView.AlignBottoms();
		}

		/// <summary>
		/// Undo and Redo work on the undo history of whichever document the view currently shows.
		/// </summary>
		private void menuItemEditUndo_Click(object sender, System.EventArgs e)
		{
			goView.Undo();
		}

		private void menuItemEditRedo_Click(object sender, System.EventArgs e)
		{
			goView.Redo();
		}

		private void menuItemEditCut_Click(object sender, System.EventArgs e)
		{
			goView.EditCut();
		}

		private void menuItemEditCopy_Click(object sender, System.EventArgs e)
		{
			goView.EditCopy();
		}

		private void menuItemEditPaste_Click(object sender, System.EventArgs e)
		{
			goView.EditPaste();
		}

		private void menuItemEditDelete_Click(object sender, System.EventArgs e)
		{
			goView.EditDelete();
		}

		private void menuItemEditSelectAll_Click(object sender, System.EventArgs e)
		{
			goView.SelectAll();
		}

		private void menuItemImportImage_Click(object sender, System.EventArgs e)
		{
			ImportImage();
		}

		/// <summary>
		/// Works on the palette of the selected tab. The cast relies on every tab being a
		/// SeldatixPaletteTabPage, as LoadStandardPalettes creates them. The palette is saved only
		/// when the dialog returns OK.
		/// </summary>
		public void ImportImage()
		{
			// Get the currently selected tab page
			SeldatixGoPalette palette = ((SeldatixPaletteTabPage)tabControlPalettes.SelectedTab).Palette;
			LiveViewEditorAddToPalette dlg = new LiveViewEditorAddToPalette(palette);
			DialogResult dr = dlg.ShowDialog();

			if( dr == DialogResult.OK )
			{
				// save the new palette
				SeldatixGoDiagramManager gdm = new SeldatixGoDiagramManager();
				gdm.SavePalette(palette);
			}
		}

		/// <summary>
		/// Popup fires each time the menu opens, so the enabled states always match the current
		/// selection and clipboard.
		/// </summary>
		private void menuItemEdit_Popup(object sender, System.EventArgs e)
		{
			EnableOrDisableEditMenuSubItems();
		}

		private void EnableOrDisableEditMenuSubItems()
		{
			// Cut, Copy and Delete are enabled only while something is selected; Paste is enabled
			// while the clipboard holds diagram data.
			if( goView.Selection.Count > 0 )
			{
				this.menuItemEditCopy.Enabled = true;
				this.menuItemEditCut.Enabled = true;
				this.menuItemEditDelete.Enabled = true;
			}
			else
			{
				this.menuItemEditCopy.Enabled = false;
				this.menuItemEditCut.Enabled = false;
				this.menuItemEditDelete.Enabled = false;
			}
			// Paste follows the view's own check rather than the selection count.
			this.menuItemEditPaste.Enabled = goView.CanEditPaste();
		}

		private void menuItemFormatAlign_Popup(object sender, System.EventArgs e)
		{
			EnableOrDisableFormatAlignMenuSubItems();
		}

		private void EnableOrDisableFormatAlignMenuSubItems()
		{
			// Aligning needs at least two objects. With one or none selected, all six items are
			// disabled.
			if( goView.Selection.Count > 1 )
			{
				this.menuItemAlignBottoms.Enabled = true;
				this.menuItemAlignCenters.Enabled = true;
				this.menuItemAlignLefts.Enabled = true;
				this.menuItemAlignMiddles.Enabled = true;
				this.menuItemAlignRights.Enabled = true;
				this.menuItemAlignTops.Enabled = true;
			}
			else
			{
				this.menuItemAlignBottoms.Enabled = false;
				this.menuItemAlignCenters.Enabled = false;
				this.menuItemAlignLefts.Enabled = false;
				this.menuItemAlignMiddles.Enabled = false;
				this.menuItemAlignRights.Enabled = false;
				this.menuItemAlignTops.Enabled = false;
			}
		}

		/// <summary>
		/// Cancelling the close keeps the form open whenever the user picks Cancel, dismisses the
		/// Save dialog or the save fails.
		/// </summary>
		private void LiveViewEditorForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			bool cancel = SaveDocument();
			if( cancel )
			{
				e.Cancel = true;
			}
		}

		private void panelGoView_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
		
		}

		/// <summary>
		/// Toggling the flag also updates the checkmark, then shows or hides the palette panel to
		/// match.
		/// </summary>
		private void menuItemViewPalette_Click(object sender, System.EventArgs e)
		{
			this.showPaletteFrame = this.menuItemViewPalette.Checked = !this.showPaletteFrame;

			if( this.showPaletteFrame )
				this.panelGoPalette.Visible = true;
			else
				this.panelGoPalette.Visible = false;
		}

		/// <summary>
		/// Save is enabled only while the document has unsaved changes. Save As stays enabled
		/// either way.
		/// </summary>
		private void menuItemFile_Popup(object sender, System.EventArgs e)
		{
			if( this.goView.Document.IsModified )
				this.menuItemFileSave.Enabled = true;
			else 
			this.menuItemFileSave.Enabled = false;
		}

	}
}
