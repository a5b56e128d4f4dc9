using System;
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
	/// This class represents the controller node on a diagram.
	/// Also Contains data about the actual controller connected in the system.  
	/// Data used in determining the controller state display
	/// </summary>
	public class ControllerNode : SeldatixIONode
	{
		Torlelio.Seldatix.Controller.Controller controller;
		MultiflexSystemPropertiesForm sysPropForm;

		LiveViewImageLists imageLists = new LiveViewImageLists();
		/// <summary>
		/// Constructor used to represent the controller on a diagram.
		/// </summary>
		public ControllerNode()
		{
			ImageList imageList = imageLists.imageList32x32;
			Image controllerActiveImage = imageList.Images[0];
			
			// Setting ActiveImage first fills the icon list. Only after that can IOState pick icon
			// index 0.
			this.ActiveImage = controllerActiveImage;
			this.IOState = IOState.Active;
			this.Reshapable = false;
			this.Resizable = false;
			// The controller node has no visible label text.
			this.Text = "";
		}

		/// <summary>
		/// Get or Set the controller corresponding to this controller node.
		/// </summary>
		public Torlelio.Seldatix.Controller.Controller Controller
		{
			get
			{
				return controller;
			}
			set
			{
				controller = value;
			}
		}
		
		#region Go event functions

		/// <summary>
		/// A double-click opens the controller dialog in a live document, like the context menu.
		/// </summary>
		public override bool OnDoubleClick (GoInputEventArgs evt, GoView view)
		{
			if (!(view is GoPalette) && ((AquaDoc)this.Document).IsLive) this.Properties_Click(null, null);
			return true;
		}

		public override bool OnContextClick(GoInputEventArgs evt, GoView view)
		{
			cMenu = new GoContextMenu(view);
			MenuItem mItem = null;
			// Only a live AquaView gets the Properties item. In every other view the menu is shown
			// empty.
			if (!(view is GoPalette) && view is AquaView)
			{
				if (((AquaDoc)((AquaView)view).Document).IsLive)
				{
					mItem = new MenuItem("Properties");

					mItem.Click += new EventHandler(this.Properties_Click);
					cMenu.MenuItems.Add(mItem);
				}
			}

			cMenu.Show(view, evt.ViewPoint);
			return true;
		}

		private void Properties_Click(object sender, EventArgs e)
		{
			/******** Open Controller Properties Dialog ********/
			MultiflexSeriesController multiflexController = null;

			// The dialog always uses the document's first controller, not the Controller property.
			// That controller must be a MultiflexSeriesController, otherwise the cast throws.
			multiflexController = (MultiflexSeriesController) ((AquaDoc)base.Document).Controllers[0];
			sysPropForm = new Torlelio.Seldatix.Forms.MultiflexSystemPropertiesForm(multiflexController);
			sysPropForm.ShowDialog();
		}

		#endregion "Go event functions"
	}
}
