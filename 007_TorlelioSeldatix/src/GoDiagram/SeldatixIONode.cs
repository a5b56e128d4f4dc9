/*
 * Base diagram node for a controller input or output. It keeps state icons in an ImageList, shows
 * the icon that matches the node's IOState, and overlays a hidden alarm graphic that Alarmed turns
 * on and off. It also stores a location binding string, which becomes the label text as well. That
 * binding drives both the context menus and the property dialogs. Outside live mode the menu lets
 * the user pick a binding. In a live AquaDoc the binding is turned into an index into the first
 * controller's Inputs or Outputs, and the matching dialog opens. Icon indexes assume ActiveImage
 * is set before InactiveImage, because each setter appends to the ImageList that IOState indexes
 * into.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using Northwoods.Go;
using Northwoods.Go.Xml;

using Torlelio.Seldatix.Controller;
using static Torlelio.Seldatix.Controller.IO;
using Torlelio.Seldatix.Forms;

namespace Torlelio.Seldatix.GoDiagram 
{
	/// <summary>
	/// This is the base class for all the I/O and Controller nodes.
	/// </summary>
	[ Serializable()]
	public class SeldatixIONode : SeldatixGoNode
	{
		/// <summary>
		/// Location string such as "A", "7", "10" or "C3". The menus treat "None" as unbound, while
		/// the initial empty string matches no location at all.
		/// </summary>
		protected string			ioBinding = string.Empty;
		protected bool				alarmed;
		/// <summary>
		/// Last state assigned through IOState; the displayed icon index follows from it.
		/// </summary>
		protected IO.IOState		ioState;
		protected GoContextMenu		cMenu;
		protected System.Drawing.Image	alarmImage;
		protected GoImage			alarmGoImage;
		/// <summary>
		/// Makes the greyscale copy of the inactive icon, which becomes ImageList index 2, the
		/// Disabled icon.
		/// </summary>
		protected ConvertToGreyscale ctg;
		
		/// <summary>
		/// Source images by state: position 0 is active and position 1 is inactive. This list is
		/// separate from iconImageList, which gets one entry per setter call plus the greyscale
		/// copy.
		/// </summary>
		protected ArrayList			images;
		[ NonSerialized()]
		protected ImageList			iconImageList;
		LiveViewImageLists imageLists = new LiveViewImageLists();

		/// <summary>
		/// Creates an I/O node
		/// </summary>
		public SeldatixIONode()
		{
			images = new ArrayList();
			// Icon list the node displays from; IOState picks entries in it by index.
			iconImageList = new ImageList();

			ImageList imageList = imageLists.imageList32x32;
			
			// The alarm picture is the second image of the shared 32x32 list, and the overlay
			// stays hidden and fixed in place until Alarmed is set.
			alarmImage = imageList.Images[1];
			alarmGoImage = new GoImage();
			alarmGoImage.Image = alarmImage;
			alarmGoImage.Movable = false;
			alarmGoImage.Selectable = false;
			alarmGoImage.Reshapable = false;
			alarmGoImage.Visible = false;

			// All lists use 32-bit colour so the icons keep full colour and transparency.
			imageLists.imageList32x32.ColorDepth = ColorDepth.Depth32Bit;
			imageList.ColorDepth = ColorDepth.Depth32Bit;
			iconImageList.ColorDepth = ColorDepth.Depth32Bit;
			this.ctg = new ConvertToGreyscale();
		}

		/// <summary>
		/// Resize the labels and icon for all IO boxes on the diagram to keep them all consistent size.
		/// </summary>
		/// <param name="image"></param>
		private void ShrinkToFit(System.Drawing.Image image)
		{
			// Sets iconImageList.ImageSize so that the longer side of the image is at most 256
			// pixels and the aspect ratio is kept; 256 is also the largest side an ImageList
			// accepts.
			int desiredWidth	= 256, desiredHeight	= 256;
			float  ratio		= 1.0f;
			int tmpWidth	= 0, tmpHeight	= 0;

					
			// When both sides are too large, the image is scaled by the longer side. For 600x400
			// the ratio is 600/256 = 2.34375 and the height is (int)(400/2.34375) = 170, giving
			// 256x170. Square images over 256 take the inner else branch and become 256x256.
			if(image.Width > desiredWidth && image.Height > desiredHeight)
			{
				//need to scale
				if(image.Width > image.Height)
				{
					// Resize the width to desired.  Shink the height by the same proportion
					ratio = (float)image.Width/(float)desiredWidth;

					tmpHeight = (int)(image.Height/ratio);
					iconImageList.ImageSize = new System.Drawing.Size(desiredWidth, tmpHeight);
				}
				else
				{
					// Resize the height to desired.  Shink the width by the same proportion
					ratio = (float)image.Height/(float)desiredHeight;

					tmpWidth = (int)(image.Width/ratio);
					iconImageList.ImageSize = new System.Drawing.Size(tmpWidth, desiredHeight);

				}

			}
			else if(image.Width > desiredWidth && image.Height <= desiredHeight)
			{
				
				// Resize the width to desired.  Shink the height by the same proportion
				ratio = (float)image.Width/(float)desiredWidth;

				// Only the width is too large here. For 512x100 the ratio is 2 and the height is
				// 50, giving 256x50; the cast truncates toward zero.
				tmpHeight = (int)(image.Height/ratio);
				iconImageList.ImageSize = new System.Drawing.Size(desiredWidth, tmpHeight);
			}
			else if(image.Width <= desiredWidth && image.Height > desiredHeight)
			{
				// Resize the height to desired.  Shink the width by the same proportion
				ratio = (float)image.Height/(float)desiredHeight;

				tmpWidth = (int)(image.Width/ratio);
				iconImageList.ImageSize = new System.Drawing.Size(tmpWidth, desiredHeight);
			}
			else
			{
				// Images at or under 256 on both sides keep their own size, so small images are
				// never enlarged.
				iconImageList.ImageSize = new System.Drawing.Size(image.Width, image.Height);
			}

		}

		
			
		/// <summary>
		/// Only the setter is overridden, so reading Text uses the inherited getter. When there is
		/// no Label, the assigned value is dropped.
		/// </summary>
		public override string Text
		{
			set
			{				
				if (Label != null)
				{
					Label.Text = value;
					// Every text change also resets the label font to 7.5 points.
					Label.FontSize = 7.5f;
				}
			}
		}

		/// <summary>
		/// Get or set this I/O Node's state [Active, Inactive, Disabled]
		/// </summary>
		public IO.IOState IOState
		{
			get
			{
				return ioState;
			}
			set
			{
				try
				{
					// The state is stored before any icon work, so it stays changed even if an
					// exception below is swallowed by the empty catch.
					ioState = value;
					// Width and Height are saved here and reapplied after the icon index changes,
					// so switching icons keeps the node at its current size.
					float iosWidth = this.Width;
					float iosHeight = this.Height;

					switch (ioState)
					{
						case	IOState.Active:
							// Index 0 is the first ActiveImage entry, 1 is the InactiveImage entry
							// and 2 is the greyscale copy made from it, provided each setter ran
							// once in that order.
							Image.Index = 0;
							break;
						
						case	IOState.Inactive:
							Image.Index = 1;
							break;

						case	IOState.Disabled:
							Image.Index = 2;
							break;
						
						// Any other state value leaves the icon as it was.
						default:
							break;
					}

					this.Height = iosHeight;
					this.Width = iosWidth;
				}
				catch
				{ ;}
			}
		}

		/// <summary>
		/// Get the I/O binding for this node (I/O block Location [A-Z][1-10][C1-C8])
		/// </summary>
		public string IOBinding
		{
			get
			{
				return ioBinding;
			}
			set
			{
				// The chained assignment also runs the Text setter, so the label shows the
				// binding.
				ioBinding = Text = value;
			}
		}

		/// <summary>
		/// Get or set the alarm condition on this node.
		/// If alarmed the node will show the alarmed rendering [alarm graphic]
		/// </summary>
		public bool Alarmed
		{
			get
			{
				return alarmed;
			}
			set
			{
				alarmed = value;
				if (alarmed)
				{
					// The overlay is placed at the node's top-left corner at the moment the alarm
					// is switched on.
					alarmGoImage.Left = this.Left;
					alarmGoImage.Top = this.Top;
					alarmGoImage.Visible = true;
				}
				else
				{
					alarmGoImage.Visible = false;
				}
			}
		}

		/// <summary>
		/// Get a list containing the icons that represent the 
		/// various states of this node
		/// </summary>
		public ArrayList Images
		{
			get
			{
				return images;
			}
		}

		/// <summary>
		/// Get the "Active" icon for this node
		/// </summary>
		public Image ActiveImage
		{
			get
			{
				Image v = null;

				// Returns null until an active image has been set.
				if (images.Count > 0)
				{
					v = (Image) images[0];
				}

				return v;
			}
			set
			{
				// images[0] is the "Active" image
				if (images.Count == 0)
				{
					images.Add(value);
				}
				else
				{
					images[0] = value;
				}

				// The image is appended on every call, so only the first call puts it at list
				// index 0. Later calls add entries after the existing ones, while Initialize below
				// still uses index 0.
				iconImageList.Images.Add(value);

				// Because the list is sized from this image, the icon size follows the most
				// recently set active image.
				ShrinkToFit(value);

				Initialize(iconImageList, 0, "");
				this.Icon.Resizable = true;
				this.Icon.Reshapable = false;
				this.Icon.ResizesRealtime = true;
	
				// The alarm overlay is shrunk so it is never larger than the active image in
				// either dimension.
				if (alarmGoImage.Width > value.Width)
					alarmGoImage.Width = (float)value.Width;
				if (alarmGoImage.Height > value.Height)
					alarmGoImage.Height = (float)value.Height;

				// Adds the overlay as a child of this node; this happens on every call of the
				// setter.
				Add(this.alarmGoImage);
			}
		}

		/// <summary>
		/// Get the "Inactive" icon for this node
		/// </summary>
		public Image InactiveImage
		{
			get
			{
				Image v = null;

				// Returns null until at least two images are stored.
				if (images.Count > 1)
				{
					v = (Image) images[1];
				}

				return v;
			}
			
			set
			{
				// If no active image has been set yet, Add puts this image at position 0 of images
				// rather than position 1.
				if (images.Count < 2)
				{
					images.Add(value);
				}
				else
				{
					images[1] = value;
				}

				// Expected to land at index 1 of the icon list, right after the active image.
				iconImageList.Images.Add(value);

				// Shows the inactive icon, then builds the greyscale copy from list entry 1. The
				// copy is appended at index 2, which IOState uses for Disabled.
				Image.Index = 1;
				iconImageList.Images.Add(ctg.Convert((Bitmap) iconImageList.Images[1]));
			}
		}

		/// <summary>
		/// Convert the input placement port to a multi-connection port
		/// </summary>
		/// <returns></returns>
		public GoPort CreateMultiNodePort()
		{
			// Returns whatever port the base node creates; no port settings are changed here.
			return base.CreatePort();
		}

		#region Go event functions

		public override bool OnContextClick (GoInputEventArgs evt, GoView view)
		{
			this.cMenu = new GoContextMenu(view);
			MenuItem mItem = null;
			MenuItem mItemCase = null;

			// In a palette the only choice is deleting the image. In an AquaView, the menu depends
			// on whether its document is live.
			if (view is GoPalette)
			{
				mItem = new MenuItem("Delete");

				mItem.Click +=new EventHandler(Delete_Click);
				cMenu.MenuItems.Add(mItem);

			}
			else if (view is AquaView)
			{
				
				if (((AquaDoc)((AquaView)view).Document).IsLive)
				{
					// A binding of "None" gets the Enable item instead. An empty binding passes
					// this check but matches no case below, so io stays null and nothing is added.
					if (ioBinding != "None")
					{
						//Only add the menu items if the node is bound
						//and its I/O is enabled
						Torlelio.Seldatix.Controller.Controller torlelioController = (Torlelio.Seldatix.Controller.Controller) ((AquaDoc)base.Document).Controllers[0];
						IO io = null;
						switch (ioBinding)
						{
							case "A":
							case "B":
							case "C":
							case "D":
							case "E":
							case "F":
							case "G":
							case "H":
							case "I":
							case "J":
							case "K":
							case "L":
							case "M":
							case "N":
							case "O":
							case "P":
							case "Q":
							case "R":
							case "S":
							case "T":
							case "U":
							case "V":
							case "W":
							case "X":
							case "Y":
							case "Z":
								// Letters map to inputs by subtracting 'A' (65), so "C" is 67 - 65
								// = index 2.
								io = (IO)torlelioController.Inputs[ioBinding[0] - 65];
								break;
							case "1":
							case "2":
							case "3":
							case "4":
							case "5":
							case "6":
							case "7":
							case "8":
							case "9":
							case "10":
								// "10" needs its own branch because its first character '1' would
								// give index 0. "1" to "9" subtract '1' (49), so "3" is 51 - 49 =
								// 2.
								io = (IO)torlelioController.Outputs[ioBinding == "10" ? 9 : ioBinding[0] - 49];
								break;
							case "C1":
							case "C2":
							case "C3":
							case "C4":
							case "C5":
							case "C6":
							case "C7":
							case "C8":
								// C-locations follow the ten outputs at indexes 0 to 9: "C3" gives
								// '3' - 49 = 2, plus 10, which is index 12.
								io = (IO)torlelioController.Outputs[ioBinding[1] - 49 + 10];
								break;
						}
						// Items are added only for an existing, enabled I/O; otherwise the menu
						// stays empty.
						if (io != null && io.Enabled)
						{
							mItem = new MenuItem("Disable");
							cMenu.MenuItems.Add(mItem);
							mItem = new MenuItem("-");
							cMenu.MenuItems.Add(mItem);
							mItem = new MenuItem("Properties");
							cMenu.MenuItems.Add(mItem);
						}
					}
					else
					{
						//In Live Mode and not bound so add Enable menu item
						mItem = new MenuItem("Enable");
						cMenu.MenuItems.Add(mItem);
					}
				}
				else
				{
					// Outside live mode the user picks the binding from a submenu of None, A to Z,
					// 1 to 9 and 10, with the current binding checked.
					mItem = new MenuItem("Bind To");
					cMenu.MenuItems.Add(mItem);

					mItemCase = new MenuItem("None");
					if ("None" == ioBinding)
					{
						mItemCase.Checked = true;
					}
					mItemCase.Click += new EventHandler(Binding_Click);
					mItem.MenuItems.Add(mItemCase);

					// 65 to 90 are the character codes of 'A' to 'Z'.
					for (int i = 65; i <= 90; i++)
					{
						mItemCase = new MenuItem(((char)i).ToString());
						if (((char)i).ToString() == ioBinding)
						{
							mItemCase.Checked = true;
						}
						mItemCase.Click +=new EventHandler(Binding_Click);
						mItem.MenuItems.Add(mItemCase);
					}

					// 49 to 57 are the codes of '1' to '9'. "10" has two characters, so it is
					// added separately below.
					for(int i = 49; i <= 57; i++)
					{
						mItemCase = new MenuItem(((char)i).ToString());
						if (((char)i).ToString() == ioBinding)
						{
							mItemCase.Checked = true;
						}
						mItemCase.Click +=new EventHandler(Binding_Click);
						mItem.MenuItems.Add(mItemCase);
					}
				
					mItemCase = new MenuItem("10");
					if ("10" == ioBinding)
					{
						mItemCase.Checked = true;
					}
					mItemCase.Click +=new EventHandler(Binding_Click);
					mItem.MenuItems.Add(mItemCase);
				}
			}

			// The menu is shown even when it has no items, and returning true marks the click as
			// handled.
			cMenu.Show(view, evt.ViewPoint);
			return true;
		}
	
		protected void Binding_Click(object sender, EventArgs e)
		{
			MenuItem mItemCase = (sender as MenuItem);
			// The clicked item's caption becomes the binding and, through the Text setter, the
			// label.
			ioBinding = Text = mItemCase.Text;
		}

		/// <summary>
		/// Both copy overrides only defer to the base class.
		/// </summary>
		public override GoObject CopyObject(GoCopyDictionary env)
		{
			return base.CopyObject (env);
		}

		protected override void CopyChildren(GoGroup newgroup, GoCopyDictionary env)
		{
			base.CopyChildren (newgroup, env);
		}

		public override bool OnDoubleClick (GoInputEventArgs evt, GoView view)
		{
			try
			{
				if (!(view is GoPalette))
				{
					// A document that is not an AquaDoc makes this cast throw; the catch below
					// still returns true.
					AquaDoc doc = (AquaDoc)base.Document;
					if (doc.IsLive)
					{
						Properties_Click(this, EventArgs.Empty);
					}
				}

				return true;
			}
			catch
			{
				return true;
			}
		}
		
		protected void Properties_Click(object sender, EventArgs e)
		{
			// An empty binding also passes this check, but OpenPropertiesDialog matches no case
			// for it and opens nothing.
			if (ioBinding != "None" && ioBinding != null)
			{
				//Only open the properties if the node is bound now
				OpenPropertiesDialog(ioBinding);
			}
		}

		/// <summary>
		/// Open the properties dialog of the correct io type based on user location input.
		/// </summary>
		/// <param name="ioLocation"></param>
		private void OpenPropertiesDialog(string ioLocation)
		{
			AquaDoc doc = (AquaDoc) base.Document;
			// The node always edits the document's first controller, and the location string is
			// turned into an index the same way as in OnContextClick.
			Torlelio.Seldatix.Controller.Controller torlelioController = (Torlelio.Seldatix.Controller.Controller) doc.Controllers[0];
			Input iop;
			SensorPropertiesDialog sensorPropForm;
			MeterPropertiesDialog meterPropForm;
			ContactPropertiesDialog contactPropForm;
			int location;
			Output relayOutput;
			MultiflexRelayOutputPropertiesForm relayPropForm;
			MultiflexCurrentLoopOutputPropertiesForm currLoopOutputPropForm;


			switch (ioLocation)
			{
				case "A":
				case "B":
				case "C":
				case "D":
				case "E":
				case "F":
				case "G":
				case "H":
				case "I":
				case "J":
				case "K":
				case "L":
				case "M":
				case "N":
				case "O":
				case "P":
				case "Q":
				case "R":
				case "S":
				case "T":
				case "U":
				case "V":
				case "W":
				case "X":
				case "Y":
				case "Z":
					
					iop = (Input) torlelioController.Inputs[ioLocation[0] - 65];

					// A disabled input opens no dialog. Otherwise the input's Type picks the
					// dialog and the concrete input class it is cast to.
					if (iop.Enabled)
					{
						switch(iop.Type)
						{
							case Input.InputType.Sensor:
								sensorPropForm = new Torlelio.Seldatix.Forms.SensorPropertiesDialog((MultiflexSensorInput) iop, (MultiflexSeriesController) torlelioController);
								// Unlike the meter and contact dialogs, the sensor dialog also
								// receives the controller's full input list.
								sensorPropForm.Inputs = torlelioController.Inputs;
								sensorPropForm.OnChanged += new Torlelio.Seldatix.Forms.SensorPropertiesDialog.ChangedEventHandler(this.SensorPropertiesDialog_OnChanged);
								// ShowDialog is modal, so this call returns only after the dialog
								// closes.
								sensorPropForm.ShowDialog();
								break;

							case Input.InputType.Meter:
								meterPropForm = new Torlelio.Seldatix.Forms.MeterPropertiesDialog((Torlelio.Seldatix.Controller.MultiflexMeterInput) iop, (Torlelio.Seldatix.Controller.MultiflexSeriesController) torlelioController);
								meterPropForm.OnChanged += new Torlelio.Seldatix.Forms.MeterPropertiesDialog.ChangedEventHandler(this.MeterPropertiesDialog_OnChanged);
								meterPropForm.ShowDialog();
								break;

							case Input.InputType.Contact:
								contactPropForm = new Torlelio.Seldatix.Forms.ContactPropertiesDialog((Torlelio.Seldatix.Controller.MultiflexContactInput) iop, (Torlelio.Seldatix.Controller.MultiflexSeriesController) torlelioController);
								contactPropForm.OnChanged += new Torlelio.Seldatix.Forms.ContactPropertiesDialog.ChangedEventHandler(this.ContactPropertiesDialog_OnChanged);
								contactPropForm.ShowDialog();
								break;

							default:
								break;
						}
					}

					break;

				case "1":
				case "2":
				case "3":
				case "4":
				case "5":
				case "6":
				case "7":
				case "8":
				case "9":
				case "10":

					// Digits subtract '1' (49); "10" would give 0 from its first character, so it
					// is reset to 9 below.
					location = ioLocation[0] - 49;
					if (ioLocation == "10")
						location = 9;

					relayOutput = (Output) torlelioController.Outputs[location];
					if (relayOutput.Enabled)
					{
						relayPropForm = new Torlelio.Seldatix.Forms.MultiflexRelayOutputPropertiesForm(relayOutput);
						relayPropForm.Inputs = torlelioController.Inputs;
						relayPropForm.Outputs = torlelioController.Outputs;
						relayPropForm.Controller = (Torlelio.Seldatix.Controller.MultiflexSeriesController)torlelioController;
						relayPropForm.OnChanged += new Torlelio.Seldatix.Forms.MultiflexRelayOutputPropertiesForm.ChangedEventHandler(this.RelayProperties_OnChanged);
						relayPropForm.ShowDialog();

					}

					break;

				case "C1":
				case "C2":
				case "C3":
				case "C4":
				case "C5":
				case "C6":
				case "C7":
				case "C8":
					
					// C-locations hold current loop outputs, which are cast to
					// MultiflexCurrentLoopOutput for their dialog.
					relayOutput = (Output) torlelioController.Outputs[ioLocation[1] - 49 + 10]; 
					if (relayOutput.Enabled)
					{
						currLoopOutputPropForm = new Torlelio.Seldatix.Forms.MultiflexCurrentLoopOutputPropertiesForm((MultiflexCurrentLoopOutput) relayOutput);
						currLoopOutputPropForm.Inputs = torlelioController.Inputs;
						currLoopOutputPropForm.Outputs = torlelioController.Outputs;
						currLoopOutputPropForm.OnChanged += new Torlelio.Seldatix.Forms.MultiflexCurrentLoopOutputPropertiesForm.ChangedEventHandler(this.CurrentLoopOutputProperties_OnChanged);
						currLoopOutputPropForm.ShowDialog();
					}

					break;

				default:
					break;
			}
		}

		/// <summary>
		/// Each OnChanged handler casts the sender back to its dialog type and calls EndUpdate on
		/// the object that dialog edits.
		/// </summary>
		private void SensorPropertiesDialog_OnChanged(object sender, EventArgs e)
		{
			SensorPropertiesDialog spd = (SensorPropertiesDialog) sender;

			spd.Sensor.EndUpdate();
		}

		private void MeterPropertiesDialog_OnChanged(object sender, EventArgs e)
		{
			MeterPropertiesDialog spd = (MeterPropertiesDialog) sender;

			spd.Meter.EndUpdate();
		}

		private void ContactPropertiesDialog_OnChanged(object sender, EventArgs e)
		{
			ContactPropertiesDialog spd = (ContactPropertiesDialog) sender;

			spd.Contact.EndUpdate();
		}

		private void RelayProperties_OnChanged(object sender, EventArgs e)
		{
			MultiflexRelayOutputPropertiesForm spd = (MultiflexRelayOutputPropertiesForm) sender;

			spd.Relay.EndUpdate();
		}

		private void CurrentLoopOutputProperties_OnChanged(object sender, EventArgs e)
		{
			MultiflexCurrentLoopOutputPropertiesForm spd = (MultiflexCurrentLoopOutputPropertiesForm) sender;

			spd.CurrentLoop.EndUpdate();
		}


		protected void Delete_Click(object sender, EventArgs e)
		{
			DialogResult result;

			// Only Yes deletes; No and Cancel both leave the palette unchanged.
			result = MessageBox.Show(null, "Are you sure you want to delete this image from the palette?", "Delete Image From Palette", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);

			if (result == DialogResult.Yes)
			{
				// The node is removed before the palette is saved, so the saved palette leaves
				// this image out. Palette data is saved only when the click came from a context
				// menu on a SeldatixGoPalette.
				base.Document.Remove(this);
				
				//update palette data
				if (sender is MenuItem)
				{
					MenuItem mItem = (MenuItem)sender;
					if (mItem.Parent is GoContextMenu)
					{
						GoContextMenu contextMenu = (GoContextMenu)mItem.Parent;
						if (contextMenu.View is SeldatixGoPalette)
						{
							SeldatixGoPalette palette = (SeldatixGoPalette)contextMenu.View;
							// A new manager instance is created only to write the palette.
							SeldatixGoDiagramManager DiagramMgr = new SeldatixGoDiagramManager();
							DiagramMgr.SavePalette(palette);
						}
					}
				}
			}
		}


		#endregion "Go event functions"
	}
}
