using System;
using Northwoods.Go;

namespace Torlelio.Seldatix.GoDiagram
{
	/// <summary>
	/// Mouse tool of the Add To Palette preview: dragging a port moves just that port over the image
	/// (the node itself stays put); anything else is the view's usual select / move handling.
	/// </summary>
	public class PortMovingTool : GoToolManager
	{
		public delegate void PortMovedHandler(object sender, EventArgs e);

		/// <summary>Raised when a port has been dropped at its new place.</summary>
		public event PortMovedHandler OnPortMoved;

		private GoPort port;

		public PortMovingTool(GoView view) : base(view)
		{
		}

		public override void DoMouseDown(GoInputEventArgs e)
		{
			this.port = this.View.PickObject(e.DocPoint, false) as GoPort;
			if (this.port == null)
				base.DoMouseDown(e);
			else
				this.View.StartTransaction();
		}

		public override void DoMouseMove(GoInputEventArgs e)
		{
			if (this.port == null)
				base.DoMouseMove(e);
			else if (e.Buttons == System.Windows.Forms.MouseButtons.Left)
				this.port.Center = e.DocPoint;
		}

		public override void DoMouseUp(GoInputEventArgs e)
		{
			if (this.port == null)
			{
				base.DoMouseUp(e);
				return;
			}
			this.port.Center = e.DocPoint;
			this.port = null;
			this.View.FinishTransaction("Move Port");
			if (this.OnPortMoved != null) this.OnPortMoved(this, EventArgs.Empty);
		}
	}
}
