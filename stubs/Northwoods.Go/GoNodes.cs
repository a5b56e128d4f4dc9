// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: nodes (plain, iconic, comment).
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Northwoods.Go
{
	/// <summary>A group that stands for one thing on the diagram, with text, a tooltip and ports.</summary>
	[Serializable]
	public class GoNode : GoGroup
	{
		private string toolTipText;

		public virtual string Text
		{
			get { return ""; }
			set { }
		}

		public string ToolTipText
		{
			get { return this.toolTipText; }
			set { this.toolTipText = value; }
		}

		/// <summary>A snapshot of the node's ports, so ports may be removed while walking it.</summary>
		public IEnumerable Ports
		{
			get
			{
				ArrayList ports = new ArrayList();
				foreach (GoObject c in this.Children)
					if (c is GoPort) ports.Add(c);
				return ports;
			}
		}
	}

	/// <summary>A node made of an icon with a label centred under it, and optionally a port.</summary>
	[Serializable]
	public class GoIconicNode : GoNode
	{
		private GoImage icon;
		private GoText label;
		private GoPort port;
		private bool draggableLabel = true;

		/// <summary>(Re)builds the icon from an image list entry, the label and the port.</summary>
		public virtual void Initialize(ImageList imglist, int imgindex, string name)
		{
			this.Initializing = true;
			try
			{
				PointF pos = this.icon != null ? this.icon.Position : this.Bounds.Location;
				if (this.icon != null) this.Remove(this.icon);
				if (this.label != null) this.Remove(this.label);
				if (this.port != null) this.Remove(this.port);

				GoImage img = new GoImage();
				img.ImageList = imglist;
				img.Index = imgindex;
				Size size = imglist != null ? imglist.ImageSize : new Size(16, 16);
				img.Bounds = new RectangleF(pos, size);
				this.icon = img;
				this.InsertChild(0, img);

				GoText text = new GoText();
				text.Centered = true;
				text.Selectable = false;
				text.Text = name ?? "";
				this.label = text;
				this.InsertChild(1, text);
				this.LayoutLabel();

				this.port = this.CreatePort();
				if (this.port != null)
				{
					this.port.Center = img.Center;
					this.Add(this.port);
				}
			}
			finally
			{
				this.Initializing = false;
			}
		}

		protected virtual GoPort CreatePort()
		{
			return new GoPort();
		}

		public GoObject Icon
		{
			get { return this.icon; }
		}

		public GoImage Image
		{
			get { return this.icon; }
		}

		public GoText Label
		{
			get { return this.label; }
		}

		public bool DraggableLabel
		{
			get { return this.draggableLabel; }
			set { this.draggableLabel = value; }
		}

		public override GoObject SelectionObject
		{
			get { return this.icon != null ? (GoObject)this.icon : this; }
		}

		public override string Text
		{
			get { return this.label != null ? this.label.Text : ""; }
			set { if (this.label != null) this.label.Text = value; }
		}

		private void LayoutLabel()
		{
			if (this.icon == null || this.label == null) return;
			SizeF s = this.label.Size;
			this.label.Bounds = new RectangleF(this.icon.Center.X - s.Width / 2f, this.icon.Bottom, s.Width, s.Height);
		}

		protected override void OnChildBoundsChanged(GoObject child, RectangleF old)
		{
			if (child != null && (child == this.icon || child == this.label)) this.LayoutLabel();
			base.OnChildBoundsChanged(child, old);
		}

		/// <summary>
		/// Resizing the node makes the icon fill the new size above the label (which keeps its size);
		/// the other children (ports) keep their places. Resizing the icon itself instead lets the
		/// node place its other children (OnChildBoundsChanged).
		/// </summary>
		internal override void RescaleChildren(RectangleF old, RectangleF now)
		{
			if (this.icon == null)
			{
				base.RescaleChildren(old, now);
				return;
			}
			float labelHeight = this.label != null && this.label.Visible ? this.label.Height : 0f;
			RectangleF ib = this.icon.Bounds;
			this.SuspendNotify(true);
			try
			{
				this.icon.Bounds = new RectangleF(ib.X, ib.Y, Math.Max(1f, now.Width), Math.Max(1f, now.Height - labelHeight));
				this.LayoutLabel();
			}
			finally
			{
				this.SuspendNotify(false);
			}
		}

		protected override void CopyChildren(GoGroup newgroup, GoCopyDictionary env)
		{
			base.CopyChildren(newgroup, env);
			GoIconicNode n = (GoIconicNode)newgroup;
			n.icon = (GoImage)env.Find(this.icon);
			n.label = (GoText)env.Find(this.label);
			n.port = (GoPort)env.Find(this.port);
		}
	}

	/// <summary>A note: a multi-line label on a filled rectangle that grows with the text.</summary>
	[Serializable]
	public class GoComment : GoNode
	{
		private const float MarginX = 4f, MarginY = 3f;
		private GoRectangle background;
		private GoText label;

		public GoComment()
		{
			this.background = new GoRectangle();
			this.background.Brush = new SolidBrush(Color.LemonChiffon);
			this.background.Pen = Pens.Gray;
			this.background.Selectable = false;
			this.Add(this.background);
			this.label = new GoText();
			this.label.Editable = true;
			this.label.Selectable = false;
			this.Add(this.label);
			this.Resizable = false;
			this.LayoutBackground();
		}

		public GoText Label
		{
			get { return this.label; }
		}

		public GoObject Background
		{
			get { return this.background; }
		}

		public override string Text
		{
			get { return this.label.Text; }
			set { this.label.Text = value; }
		}

		private void LayoutBackground()
		{
			if (this.background == null || this.label == null) return;
			RectangleF r = this.label.Bounds;
			SizeF s = this.label.Size;
			if (s.Width < 20f) s.Width = 20f;
			if (s.Height < 12f) s.Height = 12f;
			this.background.Bounds = new RectangleF(r.X - MarginX, r.Y - MarginY, s.Width + 2f * MarginX, s.Height + 2f * MarginY);
		}

		protected override void OnChildBoundsChanged(GoObject child, RectangleF old)
		{
			if (child != null && child == this.label) this.LayoutBackground();
			base.OnChildBoundsChanged(child, old);
		}

		internal override void RescaleChildren(RectangleF old, RectangleF now)
		{
			this.background.Bounds = now;
			this.label.Position = new PointF(now.X + MarginX, now.Y + MarginY);
		}

		protected override void CopyChildren(GoGroup newgroup, GoCopyDictionary env)
		{
			base.CopyChildren(newgroup, env);
			GoComment c = (GoComment)newgroup;
			c.background = (GoRectangle)env.Find(this.background);
			c.label = (GoText)env.Find(this.label);
		}
	}
}
