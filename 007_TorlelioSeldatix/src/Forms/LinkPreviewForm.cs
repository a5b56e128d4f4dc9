/*
 * Builds a centered dialog filled by an AquaView bound to a new AquaDoc, and keeps the caller's
 * node list in a field.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Northwoods.Go;
using Torlelio.Seldatix.GoDiagram;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for LinkPreviewForm.
	/// </summary>
	public class LinkPreviewForm : System.Windows.Forms.Form
	{
		private System.ComponentModel.Container components = null;
		AquaView view;
		AquaDoc doc;
		/// <summary>
		/// Holds the caller's list by reference, so later changes to that list are seen here.
		/// </summary>
		ArrayList nodes;

		/// <summary>
		/// Displays a Go Diagram view and keeps the nodes from the list
		/// </summary>
		/// <param name="nodes">Nodes to preview</param>
		public LinkPreviewForm(ArrayList nodes)
		{
			InitializeComponent();
			this.view =new AquaView();
			// Fill docking makes the view resize with the form's client area.
			view.Dock = DockStyle.Fill;
			this.doc = new AquaDoc(false);
			this.view.Document = doc;
			this.nodes = nodes;
			this.Controls.Add(this.view);
			
		}

		protected override void Dispose( bool disposing )
		{
			// The components field starts null here, hence the check before disposing it.
			if( disposing && this.components != null )
				this.components.Dispose();
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(412, 366);
			this.Name = "LinkPreviewForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Link Preview";
			this.Load += new System.EventHandler(this.LinkPreviewForm_Load);
		}
		#region Events
		/// <summary>
		/// Wired up in InitializeComponent; runs once, before the form is first shown.
		/// </summary>
		private void LinkPreviewForm_Load(object sender, System.EventArgs e)
		{
			
		}
		#endregion
	}
}
