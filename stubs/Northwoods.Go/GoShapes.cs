// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: shapes, strokes, links, ports,
// images and text.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Northwoods.Go
{
	public enum GoPortStyle { None, Rectangle, Triangle }

	public enum GoViewGridStyle { None, Line }

	/// <summary>
	/// Only a line and a Bezier style exist in this stub; GoDiagram's GoStrokeStyle also has
	/// rounded and jump-over styles.
	/// </summary>
	public enum GoStrokeStyle { Line, Bezier }

	/// <summary>Something a link connects to.</summary>
	public interface IGoPort
	{
		GoObject GoObject { get; }
		int PartID { get; }
	}

	/// <summary>A link between two ports.</summary>
	public interface IGoLink
	{
	}

	/// <summary>An object drawn with a pen and filled with a brush.</summary>
	[Serializable]
	public class GoShape : GoObject
	{
		[NonSerialized]
		private Pen pen = Pens.Black;
		[NonSerialized]
		private Brush brush;

		public Pen Pen
		{
			get { return this.pen; }
			set
			{
				Pen old = this.pen;
				if (old == value) return;
				this.pen = value;
				this.Changed(ChangedPen, 0, old, NullRect, 0, value, NullRect);
			}
		}

		public Brush Brush
		{
			get { return this.brush; }
			set
			{
				Brush old = this.brush;
				if (old == value) return;
				this.brush = value;
				this.Changed(ChangedBrush, 0, old, NullRect, 0, value, NullRect);
			}
		}

		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			if (e.SubHint == ChangedPen) this.Pen = (Pen)e.GetValue(undo);
			else if (e.SubHint == ChangedBrush) this.Brush = (Brush)e.GetValue(undo);
			else base.ChangeValue(e, undo);
		}
	}

	[Serializable]
	public class GoRectangle : GoShape
	{
		public override void Paint(Graphics g, GoView view)
		{
			RectangleF r = this.Bounds;
			if (this.Brush != null) g.FillRectangle(this.Brush, r);
			if (this.Pen != null) g.DrawRectangle(this.Pen, r.X, r.Y, r.Width, r.Height);
		}
	}

	/// <summary>A line through a list of points; its bounds follow the points.</summary>
	[Serializable]
	public class GoStroke : GoShape
	{
		private PointF[] points = new PointF[0];
		[NonSerialized]
		private Pen highlightPen;
		private bool highlight;
		private GoStrokeStyle style = GoStrokeStyle.Line;
		private float curviness;

		public Pen HighlightPen { get { return this.highlightPen; } set { this.highlightPen = value; this.Changed(0, 0, null, NullRect, 0, null, NullRect); } }
		public bool Highlight { get { return this.highlight; } set { this.highlight = value; this.Changed(0, 0, null, NullRect, 0, null, NullRect); } }
		public GoStrokeStyle Style { get { return this.style; } set { this.style = value; } }
		public float Curviness { get { return this.curviness; } set { this.curviness = value; } }

		internal int PointsCount
		{
			get { return this.points.Length; }
		}

		internal PointF GetPoint(int i)
		{
			return this.points[i];
		}

		public virtual void SetPoints(PointF[] p)
		{
			PointF[] old = this.points;
			this.points = p == null ? new PointF[0] : (PointF[])p.Clone();
			this.AssignBounds(this.ComputeBounds());
			this.Changed(ChangedPoints, 0, old, NullRect, 0, this.points, NullRect);
		}

		public virtual PointF[] CopyPointsArray()
		{
			return (PointF[])this.points.Clone();
		}

		private RectangleF ComputeBounds()
		{
			if (this.points.Length == 0) return RectangleF.Empty;
			float x1 = this.points[0].X, y1 = this.points[0].Y, x2 = x1, y2 = y1;
			foreach (PointF p in this.points)
			{
				x1 = Math.Min(x1, p.X); y1 = Math.Min(y1, p.Y);
				x2 = Math.Max(x2, p.X); y2 = Math.Max(y2, p.Y);
			}
			return new RectangleF(x1, y1, x2 - x1, y2 - y1);
		}

		/// <summary>Moving or resizing a stroke moves or scales its points.</summary>
		internal override void SetBounds(RectangleF value)
		{
			RectangleF old = this.Bounds;
			if (value == old || this.points.Length == 0) return;
			float sx = old.Width > 0f ? value.Width / old.Width : 1f;
			float sy = old.Height > 0f ? value.Height / old.Height : 1f;
			PointF[] np = new PointF[this.points.Length];
			for (int i = 0; i < np.Length; i++)
				np[i] = new PointF(value.X + (this.points[i].X - old.X) * sx, value.Y + (this.points[i].Y - old.Y) * sy);
			this.SetPoints(np);
		}

		/// <summary>
		/// This always joins the points with straight segments, so Style and Curviness change
		/// nothing in this stub. GoDiagram instead draws a Bezier curve through the points when
		/// Style is Bezier.
		/// </summary>
		public virtual GraphicsPath MakePath()
		{
			GraphicsPath path = new GraphicsPath();
			if (this.points.Length > 1) path.AddLines(this.points);
			return path;
		}

		public override void Paint(Graphics g, GoView view)
		{
			if (this.points.Length < 2) return;
			using (GraphicsPath path = this.MakePath())
			{
				if (this.highlight && this.highlightPen != null) g.DrawPath(this.highlightPen, path);
				if (this.Pen != null) g.DrawPath(this.Pen, path);
			}
		}

		/// <summary>True when p lies within the pen's reach of a segment.</summary>
		internal override bool ContainsPoint(PointF p)
		{
			float reach = 3f + Math.Max(this.Pen != null ? this.Pen.Width : 1f, this.highlightPen != null ? this.highlightPen.Width : 0f) / 2f;
			for (int i = 1; i < this.points.Length; i++)
				if (DistanceToSegment(p, this.points[i - 1], this.points[i]) <= reach) return true;
			return false;
		}

		internal static float DistanceToSegment(PointF p, PointF a, PointF b)
		{
			float dx = b.X - a.X, dy = b.Y - a.Y;
			float len2 = dx * dx + dy * dy;
			float t = len2 > 0f ? ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2 : 0f;
			t = Math.Max(0f, Math.Min(1f, t));
			float cx = a.X + t * dx - p.X, cy = a.Y + t * dy - p.Y;
			return (float)Math.Sqrt(cx * cx + cy * cy);
		}

		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			if (e.SubHint == ChangedPoints)
			{
				this.points = (PointF[])e.GetValue(undo);
				this.AssignBounds(this.ComputeBounds());
				this.Changed(0, 0, null, NullRect, 0, null, NullRect);
			}
			else base.ChangeValue(e, undo);
		}

		public override GoObject CopyObject(GoCopyDictionary env)
		{
			GoStroke copy = (GoStroke)base.CopyObject(env);
			copy.points = (PointF[])this.points.Clone();
			return copy;
		}
	}

	/// <summary>
	/// A stroke from one port to another. It routes itself (straight, or orthogonal out of the ports'
	/// spots) whenever a port moves, and leaves the document with either end's node.
	/// </summary>
	[Serializable]
	public class GoLink : GoStroke, IGoLink
	{
		private IGoPort fromPort;
		private IGoPort toPort;
		private bool orthogonal;
		private bool avoidsNodes;
		private bool relinkable;

		public GoLink()
		{
			this.Selectable = true;
			this.Resizable = false;
		}

		public IGoPort FromPort
		{
			get { return this.fromPort; }
			set
			{
				IGoPort old = this.fromPort;
				if (old == value) return;
				this.Detach();
				this.fromPort = value;
				this.Attach();
				this.Changed(ChangedFromPort, 0, old, NullRect, 0, value, NullRect);
				this.UpdateRoute();
			}
		}

		public IGoPort ToPort
		{
			get { return this.toPort; }
			set
			{
				IGoPort old = this.toPort;
				if (old == value) return;
				this.Detach();
				this.toPort = value;
				this.Attach();
				this.Changed(ChangedToPort, 0, old, NullRect, 0, value, NullRect);
				this.UpdateRoute();
			}
		}

		public bool Orthogonal { get { return this.orthogonal; } set { this.orthogonal = value; this.UpdateRoute(); } }
		/// <summary>
		/// AvoidsNodes is only stored, because UpdateRoute never reads it. In GoDiagram, an
		/// orthogonal link with AvoidsNodes set routes around nodes that lie in its way.
		/// </summary>
		public bool AvoidsNodes { get { return this.avoidsNodes; } set { this.avoidsNodes = value; } }
		public bool Relinkable { get { return this.relinkable; } set { this.relinkable = value; } }

		/// <summary>Registers the link with its ports while it is in a document.</summary>
		internal void Attach()
		{
			if (this.Document == null) return;
			GoPort p = this.fromPort as GoPort;
			if (p != null && !p.Links.Contains(this)) p.Links.Add(this);
			p = this.toPort as GoPort;
			if (p != null && !p.Links.Contains(this)) p.Links.Add(this);
		}

		internal void Detach()
		{
			GoPort p = this.fromPort as GoPort;
			if (p != null) p.Links.Remove(this);
			p = this.toPort as GoPort;
			if (p != null) p.Links.Remove(this);
		}

		private static PointF SpotDirection(IGoPort port, bool from)
		{
			GoPort p = port as GoPort;
			int spot = p == null ? 0 : (from ? p.FromSpot : p.ToSpot);
			switch (spot)
			{
				case MiddleTop: return new PointF(0f, -1f);
				case MiddleRight: return new PointF(1f, 0f);
				case MiddleBottom: return new PointF(0f, 1f);
				case MiddleLeft: return new PointF(-1f, 0f);
			}
			return PointF.Empty;
		}

		/// <summary>Computes the points from the ports' centres and spots.</summary>
		internal void UpdateRoute()
		{
			if (this.fromPort == null || this.toPort == null || this.fromPort.GoObject == null || this.toPort.GoObject == null) return;
			GoDocument doc = this.Document;
			if (doc != null && doc.ApplyingUndo) return;
			// Each route here starts and ends at the ports' centres. GoDiagram instead ends links
			// at the ports' spots on their edges.
			PointF a = this.fromPort.GoObject.Center, b = this.toPort.GoObject.Center;
			if (!this.orthogonal)
			{
				this.SetPoints(new PointF[] { a, b });
				return;
			}
			const float ext = 12f;
			PointF da = SpotDirection(this.fromPort, true), db = SpotDirection(this.toPort, false);
			PointF a1 = new PointF(a.X + da.X * ext, a.Y + da.Y * ext);
			PointF b1 = new PointF(b.X + db.X * ext, b.Y + db.Y * ext);
			List<PointF> pts = new List<PointF>();
			pts.Add(a);
			pts.Add(a1);
			if (da.Y != 0f || (da.X == 0f && db.X != 0f))
				pts.Add(new PointF(a1.X, b1.Y));
			else
				pts.Add(new PointF(b1.X, a1.Y));
			pts.Add(b1);
			pts.Add(b);
			this.SetPoints(pts.ToArray());
		}

		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			if (e.SubHint == ChangedFromPort || e.SubHint == ChangedToPort)
			{
				this.Detach();
				if (e.SubHint == ChangedFromPort) this.fromPort = (IGoPort)e.GetValue(undo);
				else this.toPort = (IGoPort)e.GetValue(undo);
				this.Attach();
			}
			else base.ChangeValue(e, undo);
		}

		/// <summary>The copy has no ports until the copier connects it to copied ports.</summary>
		public override GoObject CopyObject(GoCopyDictionary env)
		{
			GoLink copy = (GoLink)base.CopyObject(env);
			copy.fromPort = null;
			copy.toPort = null;
			return copy;
		}

		internal void SetPortsOfCopy(IGoPort from, IGoPort to)
		{
			this.fromPort = from;
			this.toPort = to;
		}
	}

	/// <summary>A place on a node where links start and end.</summary>
	[Serializable]
	public class GoPort : GoShape, IGoPort
	{
		private GoPortStyle style = GoPortStyle.Rectangle;
		private int fromSpot;
		private int toSpot;
		[NonSerialized]
		private List<GoLink> links = new List<GoLink>();

		public GoPort()
		{
			this.Size = new SizeF(8f, 8f);
			this.Brush = Brushes.SteelBlue;
			this.AutoRescales = false;
			this.Selectable = false;
		}

		public GoObject GoObject
		{
			get { return this; }
		}

		public GoPortStyle Style
		{
			get { return this.style; }
			set { this.style = value; this.Changed(0, 0, null, NullRect, 0, null, NullRect); }
		}

		public int FromSpot { get { return this.fromSpot; } set { this.fromSpot = value; } }
		public int ToSpot { get { return this.toSpot; } set { this.toSpot = value; } }

		internal List<GoLink> Links
		{
			get { return this.links; }
		}

		internal override void OnBoundsChanged(RectangleF old)
		{
			foreach (GoLink l in this.links.ToArray()) l.UpdateRoute();
		}

		internal override bool ContainsPoint(PointF p)
		{
			RectangleF r = this.Bounds;
			r.Inflate(2f, 2f);
			return r.Contains(p);
		}

		public override void Paint(Graphics g, GoView view)
		{
			RectangleF r = this.Bounds;
			switch (this.style)
			{
				case GoPortStyle.Rectangle:
					if (this.Brush != null) g.FillRectangle(this.Brush, r);
					if (this.Pen != null) g.DrawRectangle(this.Pen, r.X, r.Y, r.Width, r.Height);
					break;
				case GoPortStyle.Triangle:
					PointF c = this.Center;
					PointF[] tri;
					switch (this.toSpot)
					{
						case MiddleTop: tri = new PointF[] { new PointF(r.Left, r.Top), new PointF(r.Right, r.Top), new PointF(c.X, r.Bottom) }; break;
						case MiddleBottom: tri = new PointF[] { new PointF(r.Left, r.Bottom), new PointF(r.Right, r.Bottom), new PointF(c.X, r.Top) }; break;
						case MiddleLeft: tri = new PointF[] { new PointF(r.Left, r.Top), new PointF(r.Left, r.Bottom), new PointF(r.Right, c.Y) }; break;
						default: tri = new PointF[] { new PointF(r.Right, r.Top), new PointF(r.Right, r.Bottom), new PointF(r.Left, c.Y) }; break;
					}
					if (this.Brush != null) g.FillPolygon(this.Brush, tri);
					if (this.Pen != null) g.DrawPolygon(this.Pen, tri);
					break;
			}
		}

		public override GoObject CopyObject(GoCopyDictionary env)
		{
			GoPort copy = (GoPort)base.CopyObject(env);
			copy.links = new List<GoLink>();
			return copy;
		}
	}

	/// <summary>A picture: either an Image, or entry Index of an ImageList; drawn scaled to its bounds.</summary>
	[Serializable]
	public class GoImage : GoObject
	{
		[NonSerialized]
		private Image image;
		[NonSerialized]
		private ImageList imageList;
		private int index = -1;

		public Image Image
		{
			get { return this.image; }
			set
			{
				Image old = this.image;
				this.image = value;
				if (value != null && (this.Width <= 0f || this.Height <= 0f)) this.Size = value.Size;
				this.Changed(ChangedImage, 0, old, NullRect, 0, value, NullRect);
			}
		}

		internal ImageList ImageList
		{
			get { return this.imageList; }
			set { this.imageList = value; }
		}

		public int Index
		{
			get { return this.index; }
			set
			{
				int old = this.index;
				if (old == value) return;
				this.index = value;
				this.Changed(ChangedIndex, old, null, NullRect, value, null, NullRect);
			}
		}

		public override void Paint(Graphics g, GoView view)
		{
			if (this.image != null)
				g.DrawImage(this.image, this.Bounds);
			else if (this.imageList != null && this.index >= 0 && this.index < this.imageList.Images.Count)
				using (Image img = this.imageList.Images[this.index]) g.DrawImage(img, this.Bounds);  // a new copy on each get
		}

		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			if (e.SubHint == ChangedIndex) this.Index = undo ? e.OldInt : e.NewInt;
			else if (e.SubHint == ChangedImage) this.Image = (Image)e.GetValue(undo);
			else base.ChangeValue(e, undo);
		}
	}

	/// <summary>Text, one or more lines, sized to fit; editable in place when Editable.</summary>
	[Serializable]
	public class GoText : GoObject
	{
		private static readonly Bitmap measureBitmap = new Bitmap(1, 1);
		private static readonly Graphics measureGraphics = Graphics.FromImage(measureBitmap);
		// One default font for every text: libgdiplus can free a generic font family twice when the
		// finalizer deletes one copy while another thread makes the next, and the program then aborts.
		private static readonly Font defaultFont = new Font(FontFamily.GenericSansSerif, 10f);

		private string text = "";
		[NonSerialized]
		private Font font = defaultFont;
		private Color textColor = Color.Black;
		private bool centered;

		public GoText()
		{
			this.AutoRescales = false;
			this.Editable = false;
		}

		/// <summary>Centres the lines (and keeps the text's centre when it resizes).</summary>
		internal bool Centered
		{
			get { return this.centered; }
			set { this.centered = value; }
		}

		public string Text
		{
			get { return this.text; }
			set
			{
				string old = this.text;
				if (value == null) value = "";
				if (old == value) return;
				this.text = value;
				this.Changed(ChangedText, 0, old, NullRect, 0, value, NullRect);
				this.FitSize();
			}
		}

		public Font Font
		{
			get { return this.font; }
			set
			{
				Font old = this.font;
				if (value == null || old == value) return;
				this.font = value;
				this.Changed(ChangedFont, 0, old, NullRect, 0, value, NullRect);
				this.FitSize();
			}
		}

		public float FontSize
		{
			get { return this.font.Size; }
			set { if (value > 0f && value != this.font.Size) this.Font = new Font(this.font.FontFamily, value, this.font.Style); }
		}

		public Color TextColor
		{
			get { return this.textColor; }
			set
			{
				Color old = this.textColor;
				if (old == value) return;
				this.textColor = value;
				this.Changed(ChangedTextColor, 0, old, NullRect, 0, value, NullRect);
			}
		}

		public string FamilyName { get { return this.font.FontFamily.Name; } }
		public bool Bold { get { return this.font.Bold; } }
		public bool Italic { get { return this.font.Italic; } }
		public bool Underline { get { return this.font.Underline; } }

		internal SizeF Measure()
		{
			if (this.text.Length == 0) return SizeF.Empty;
			lock (measureGraphics)
			{
				SizeF s = measureGraphics.MeasureString(this.text, this.font);
				return new SizeF((float)Math.Ceiling(s.Width), (float)Math.Ceiling(s.Height));
			}
		}

		private void FitSize()
		{
			SizeF s = this.Measure();
			RectangleF b = this.Bounds;
			float x = this.centered ? b.X + (b.Width - s.Width) / 2f : b.X;
			this.SetBounds(new RectangleF(x, b.Y, s.Width, s.Height));
		}

		public override void Paint(Graphics g, GoView view)
		{
			if (this.text.Length == 0) return;
			using (SolidBrush b = new SolidBrush(this.textColor))
			using (StringFormat sf = new StringFormat())
			{
				if (this.centered) sf.Alignment = StringAlignment.Center;
				RectangleF r = this.Bounds;
				r.Inflate(2f, 0f);
				g.DrawString(this.text, this.font, b, r, sf);
			}
		}

		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			switch (e.SubHint)
			{
				case ChangedText: this.text = (string)e.GetValue(undo); this.Changed(0, 0, null, NullRect, 0, null, NullRect); break;
				case ChangedFont: this.font = (Font)e.GetValue(undo); this.Changed(0, 0, null, NullRect, 0, null, NullRect); break;
				case ChangedTextColor: this.TextColor = (Color)e.GetValue(undo); break;
				default: base.ChangeValue(e, undo); break;
			}
		}
	}
}
