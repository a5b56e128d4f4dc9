/*
 * Link that paints its path with a 3-wide gradient from FromColor at the source port to ToColor at
 * the target port, over a gray highlight, and records color changes so undo and redo restore them.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using Northwoods.Go;
namespace Torlelio.Seldatix.GoDiagram
{
	[Serializable()]
	public class GradientColorLink : GoLink
    {

		public const int ChangedFromColor = 10032;
		public const int ChangedToColor = 10033;
		private Color myFromColor = Color.Blue;
		private Color myToColor = Color.LightBlue;

		public GradientColorLink() : base()
		{
			this.Pen = null;
			this.HighlightPen = new Pen(Color.Gray, 2);
			this.Highlight = true;
		}
		/// <summary>
		/// Falls back to a black pen when either port is gone or both centers coincide, since the
		/// gradient needs two distinct points.
		/// </summary>
		public override void Paint(Graphics g, GoView view)
		{
			GraphicsPath path = MakePath();
			Pen hp = this.HighlightPen;
			if (hp != null && this.Highlight) g.DrawPath(hp, path);
			// if both nodes still exist, use a gradient pen
			if (this.FromPort != null && this.ToPort != null)
			{
				PointF cfrom = this.FromPort.GoObject.Center;
				PointF cto = this.ToPort.GoObject.Center;
				if (cfrom != cto)
				{
					LinearGradientBrush brush =
						new LinearGradientBrush(cfrom, cto, this.FromColor, this.ToColor);
					// Mirrors the gradient beyond the span between the two centers.
					brush.WrapMode = WrapMode.TileFlipXY;
					Pen p2 = new Pen(brush, 3);
					g.DrawPath(p2, path);
					p2.Dispose();
					brush.Dispose();
					return;
				}
			}

            g.DrawPath(Pens.Black, path);
		}

		/// <summary>
		/// Grows the bounds by 3 on each side so the 3-wide gradient stroke is repainted in full.
		/// </summary>
		public override RectangleF ExpandPaintBounds(RectangleF rect, GoView view)
		{
			rect.Inflate(3, 3);
			return rect;
		}

		public Color FromColor
		{
			get { return this.myFromColor; }
			set
			{
				Color old = this.myFromColor;
				if (old != value)
				{
					this.myFromColor = value;
					this.Changed(ChangedFromColor, 0, old, NullRect, 0, value, NullRect);
				}
			}
		}
		
		public Color ToColor
		{
			get { return this.myToColor; }
			set
			{
				Color old = this.myToColor;
				if (old != value)
				{
					this.myToColor = value;
					this.Changed(ChangedToColor, 0, old, NullRect, 0, value, NullRect);
				}
			}
		}

		/// <summary>
		/// Applies the old or the new color stored for the matching hint, as undo selects; any
		/// other hint goes to the base class.
		/// </summary>
		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			if (e.SubHint == ChangedFromColor)
				this.FromColor = (Color) e.GetValue(undo);
			else if (e.SubHint == ChangedToColor)
				this.ToColor = (Color) e.GetValue(undo);
			else
				base.ChangeValue(e, undo);
		}
    }
}
