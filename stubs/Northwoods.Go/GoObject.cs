// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: the base object, groups, copying
// and the change/input event arguments.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Northwoods.Go
{
	/// <summary>
	/// A diagram object: bounds in document coordinates, flags, a part id, painting and hit-testing.
	/// </summary>
	[Serializable]
	public class GoObject
	{
		#region Constants
		public const int MiddleTop = 32;
		public const int MiddleRight = 64;
		public const int MiddleBottom = 128;
		public const int MiddleLeft = 256;
		public static readonly RectangleF NullRect = new RectangleF(0f, 0f, -1f, -1f);

		internal const int ChangedBounds = 1001;
		internal const int ChangedVisible = 1002;
		internal const int ChangedText = 1010;
		internal const int ChangedFont = 1011;
		internal const int ChangedTextColor = 1012;
		internal const int ChangedPen = 1020;
		internal const int ChangedBrush = 1021;
		internal const int ChangedImage = 1030;
		internal const int ChangedIndex = 1031;
		internal const int ChangedPoints = 1040;
		internal const int ChangedFromPort = 1041;
		internal const int ChangedToPort = 1042;
		internal const int InsertedChild = 1050;
		internal const int RemovedChild = 1051;
		internal const int InsertedInLayer = 1060;
		internal const int RemovedFromLayer = 1061;
		#endregion

		#region Fields
		private RectangleF bounds;
		[NonSerialized]
		internal GoGroup parent;
		[NonSerialized]
		internal GoLayer layer;
		private bool visible = true;
		private bool selectable = true;
		private bool movable = true;
		private bool resizable = true;
		private bool reshapable = true;
		private bool resizesRealtime = true;
		private bool autoRescales = true;
		private bool shadowed;
		private bool editable;
		private int userFlags;
		private int partID = -1;
		#endregion

		#region Document and hierarchy
		public virtual GoDocument Document
		{
			get
			{
				GoObject top = this.TopLevelObject;
				return top.layer != null ? top.layer.Document : null;
			}
		}

		internal GoObject TopLevelObject
		{
			get
			{
				GoObject o = this;
				while (o.parent != null) o = o.parent;
				return o;
			}
		}

		/// <summary>The child shown with selection handles; the object itself unless a group names one.</summary>
		public virtual GoObject SelectionObject
		{
			get { return this; }
		}
		#endregion

		#region Geometry
		public RectangleF Bounds
		{
			get { return this.bounds; }
			set { this.SetBounds(value); }
		}

		public PointF Position
		{
			get { return this.bounds.Location; }
			set { this.SetBounds(new RectangleF(value, this.bounds.Size)); }
		}

		/// <summary>The top-left corner, like Position.</summary>
		public virtual PointF Location
		{
			get { return this.bounds.Location; }
			set { this.SetBounds(new RectangleF(value, this.bounds.Size)); }
		}

		public SizeF Size
		{
			get { return this.bounds.Size; }
			set { this.SetBounds(new RectangleF(this.bounds.Location, value)); }
		}

		public PointF Center
		{
			get { return new PointF(this.bounds.X + this.bounds.Width / 2f, this.bounds.Y + this.bounds.Height / 2f); }
			set { this.SetBounds(new RectangleF(value.X - this.bounds.Width / 2f, value.Y - this.bounds.Height / 2f, this.bounds.Width, this.bounds.Height)); }
		}

		public float Left
		{
			get { return this.bounds.X; }
			set { this.Position = new PointF(value, this.bounds.Y); }
		}

		public float Top
		{
			get { return this.bounds.Y; }
			set { this.Position = new PointF(this.bounds.X, value); }
		}

		public float Right
		{
			get { return this.bounds.Right; }
			set { this.Position = new PointF(value - this.bounds.Width, this.bounds.Y); }
		}

		public float Bottom
		{
			get { return this.bounds.Bottom; }
			set { this.Position = new PointF(this.bounds.X, value - this.bounds.Height); }
		}

		public float Width
		{
			get { return this.bounds.Width; }
			set { this.Size = new SizeF(value, this.bounds.Height); }
		}

		public float Height
		{
			get { return this.bounds.Height; }
			set { this.Size = new SizeF(this.bounds.Width, value); }
		}

		/// <summary>
		/// Sets the bounds, lets the object move or rescale what hangs on it, records the change and
		/// tells the parent group.
		/// </summary>
		internal virtual void SetBounds(RectangleF value)
		{
			if (value == this.bounds) return;
			RectangleF old = this.bounds;
			this.bounds = value;
			this.OnBoundsChanged(old);
			if (this.bounds == old) return;
			this.Changed(ChangedBounds, 0, null, old, 0, null, this.bounds);
			if (this.parent != null) this.parent.ChildBoundsChanged(this, old);
		}

		/// <summary>Sets the bounds without any follow-up (undo, union of a group's children).</summary>
		internal void SetBoundsRaw(RectangleF value)
		{
			if (value == this.bounds) return;
			RectangleF old = this.bounds;
			this.bounds = value;
			this.Changed(ChangedBounds, 0, null, old, 0, null, value);
		}

		internal void AssignBounds(RectangleF value)
		{
			this.bounds = value;
		}

		internal virtual void OnBoundsChanged(RectangleF old)
		{
		}

		internal virtual bool ContainsPoint(PointF p)
		{
			return this.bounds.Contains(p);
		}
		#endregion

		#region Flags
		public bool Visible
		{
			get { return this.visible; }
			set
			{
				if (this.visible == value) return;
				this.visible = value;
				this.Changed(ChangedVisible, 0, !value, NullRect, 0, value, NullRect);
				if (this.parent != null) this.parent.ChildVisibilityChanged(this);
			}
		}

		public bool Selectable { get { return this.selectable; } set { this.selectable = value; } }
		public bool Movable { get { return this.movable; } set { this.movable = value; } }
		public bool Resizable { get { return this.resizable; } set { this.resizable = value; } }
		/// <summary>False keeps the aspect ratio while resizing.</summary>
		public bool Reshapable { get { return this.reshapable; } set { this.reshapable = value; } }
		public bool ResizesRealtime { get { return this.resizesRealtime; } set { this.resizesRealtime = value; } }
		/// <summary>Whether the size follows when the parent group is resized (else only the place does).</summary>
		public bool AutoRescales { get { return this.autoRescales; } set { this.autoRescales = value; } }
		public bool Shadowed { get { return this.shadowed; } set { this.shadowed = value; } }
		/// <summary>Whether the user may edit the object's text in place.</summary>
		public bool Editable { get { return this.editable; } set { this.editable = value; } }
		public int UserFlags { get { return this.userFlags; } set { this.userFlags = value; } }

		/// <summary>An id unique in a document that maintains part ids; -1 until given one.</summary>
		public int PartID
		{
			get { return this.partID; }
			set
			{
				this.partID = value;
				GoDocument doc = this.Document;
				if (doc != null) doc.NotePartID(value);
			}
		}
		#endregion

		#region Events from the view
		public virtual bool OnContextClick(GoInputEventArgs evt, GoView view)
		{
			return false;
		}

		public virtual bool OnDoubleClick(GoInputEventArgs evt, GoView view)
		{
			return false;
		}
		#endregion

		#region Painting
		public virtual void Paint(Graphics g, GoView view)
		{
		}

		public virtual RectangleF ExpandPaintBounds(RectangleF rect, GoView view)
		{
			return rect;
		}
		#endregion

		#region Changes and undo
		/// <summary>
		/// Reports a change of this object to its document: it marks the document modified,
		/// repaints its views and, inside a transaction, is kept for undo.
		/// </summary>
		public virtual void Changed(int subhint, int oldI, object oldVal, RectangleF oldRect, int newI, object newVal, RectangleF newRect)
		{
			GoDocument doc = this.Document;
			if (doc != null) doc.RaiseChanged(new GoChangedEventArgs(this, subhint, oldI, oldVal, oldRect, newI, newVal, newRect));
		}

		/// <summary>Puts back the old (undo) or new (redo) value of a recorded change.</summary>
		public virtual void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			switch (e.SubHint)
			{
				case ChangedBounds:
					this.SetBoundsRaw(undo ? e.OldRect : e.NewRect);
					break;
				case ChangedVisible:
					this.Visible = (bool)e.GetValue(undo);
					break;
			}
		}
		#endregion

		#region Copying
		/// <summary>A copy outside any document and group, with no part id.</summary>
		public virtual GoObject CopyObject(GoCopyDictionary env)
		{
			GoObject copy = (GoObject)this.MemberwiseClone();
			copy.parent = null;
			copy.layer = null;
			copy.partID = -1;
			env.Map[this] = copy;
			return copy;
		}
		#endregion
	}

	/// <summary>
	/// An object made of children. Its bounds are the union of its visible children; moving it moves
	/// them, resizing it rescales them.
	/// </summary>
	[Serializable]
	public class GoGroup : GoObject
	{
		private List<GoObject> children = new List<GoObject>();
		private bool initializing;
		[NonSerialized]
		private int suspendUnion;
		[NonSerialized]
		private int suspendNotify;

		#region Children
		internal List<GoObject> Children
		{
			get { return this.children; }
		}

		public virtual void Add(GoObject o)
		{
			this.InsertChild(this.children.Count, o);
		}

		internal void InsertChild(int index, GoObject o)
		{
			if (o == null || o.parent == this) return;
			if (o.parent != null) o.parent.Remove(o);
			else if (o.layer != null) o.layer.Remove(o);
			this.children.Insert(index, o);
			o.parent = this;
			GoDocument doc = this.Document;
			if (doc != null) doc.ObjectEntered(o);
			this.Changed(InsertedChild, index, o, NullRect, index, o, NullRect);
			this.UpdateUnion();
		}

		public virtual void Remove(GoObject o)
		{
			int index = this.children.IndexOf(o);
			if (index < 0) return;
			GoDocument doc = this.Document;
			if (doc != null) doc.ObjectLeaving(o);
			this.children.RemoveAt(index);
			o.parent = null;
			this.Changed(RemovedChild, index, o, NullRect, index, o, NullRect);
			this.UpdateUnion();
		}

		public GoGroupEnumerator GetEnumerator()
		{
			return new GoGroupEnumerator(this.children.ToArray());
		}

		/// <summary>True while a node builds its children (GoIconicNode.Initialize).</summary>
		public bool Initializing
		{
			get { return this.initializing; }
			set { this.initializing = value; }
		}
		#endregion

		#region Bounds
		internal RectangleF ComputeUnion()
		{
			bool any = false;
			RectangleF u = RectangleF.Empty;
			foreach (GoObject c in this.children)
			{
				if (!c.Visible) continue;
				u = any ? RectangleF.Union(u, c.Bounds) : c.Bounds;
				any = true;
			}
			return any ? u : new RectangleF(this.Bounds.Location, SizeF.Empty);
		}

		internal void UpdateUnion()
		{
			if (this.suspendUnion > 0) return;
			RectangleF u = this.ComputeUnion();
			if (u == this.Bounds) return;
			RectangleF old = this.Bounds;
			this.SetBoundsRaw(u);
			if (this.parent != null) this.parent.ChildBoundsChanged(this, old);
		}

		internal void SuspendNotify(bool suspend)
		{
			this.suspendNotify += suspend ? 1 : -1;
		}

		internal void ChildBoundsChanged(GoObject child, RectangleF old)
		{
			if (this.suspendNotify > 0) return;
			GoDocument doc = this.Document;
			if (doc != null && doc.ApplyingUndo) return;
			this.OnChildBoundsChanged(child, old);
		}

		internal void ChildVisibilityChanged(GoObject child)
		{
			GoDocument doc = this.Document;
			if (doc != null && doc.ApplyingUndo) return;
			this.UpdateUnion();
		}

		/// <summary>Called after a child's bounds changed; the base keeps the group's bounds the union.</summary>
		protected virtual void OnChildBoundsChanged(GoObject child, RectangleF old)
		{
			this.UpdateUnion();
		}

		/// <summary>Moves the children with the group, then rescales them when the size changed.</summary>
		internal override void OnBoundsChanged(RectangleF old)
		{
			GoDocument doc = this.Document;
			if (doc != null && doc.ApplyingUndo) return;
			RectangleF now = this.Bounds;
			this.suspendUnion++;
			try
			{
				float dx = now.X - old.X, dy = now.Y - old.Y;
				if (dx != 0f || dy != 0f)
				{
					this.suspendNotify++;
					try
					{
						foreach (GoObject c in this.children.ToArray())
						{
							RectangleF b = c.Bounds;
							c.SetBounds(new RectangleF(b.X + dx, b.Y + dy, b.Width, b.Height));
						}
					}
					finally { this.suspendNotify--; }
				}
				if (now.Width != old.Width || now.Height != old.Height)
					this.RescaleChildren(new RectangleF(now.X, now.Y, old.Width, old.Height), now);
			}
			finally { this.suspendUnion--; }
			this.AssignBounds(this.ComputeUnion());
		}

		/// <summary>Scales the children's places (and sizes, where they AutoRescale) from one rectangle to another.</summary>
		internal virtual void RescaleChildren(RectangleF old, RectangleF now)
		{
			float sx = old.Width > 0f ? now.Width / old.Width : 1f;
			float sy = old.Height > 0f ? now.Height / old.Height : 1f;
			this.suspendNotify++;
			try
			{
				foreach (GoObject c in this.children.ToArray())
				{
					RectangleF b = c.Bounds;
					float w = c.AutoRescales ? b.Width * sx : b.Width;
					float h = c.AutoRescales ? b.Height * sy : b.Height;
					c.SetBounds(new RectangleF(now.X + (b.X - old.X) * sx, now.Y + (b.Y - old.Y) * sy, w, h));
				}
			}
			finally { this.suspendNotify--; }
		}

		internal override bool ContainsPoint(PointF p)
		{
			foreach (GoObject c in this.children)
				if (c.Visible && c.ContainsPoint(p)) return true;
			return false;
		}

		/// <summary>The deepest visible child at p, or null.</summary>
		internal GoObject PickChild(PointF p)
		{
			for (int i = this.children.Count - 1; i >= 0; i--)
			{
				GoObject c = this.children[i];
				if (!c.Visible || !c.ContainsPoint(p)) continue;
				GoGroup g = c as GoGroup;
				if (g != null)
				{
					GoObject inner = g.PickChild(p);
					return inner ?? g;
				}
				return c;
			}
			return null;
		}
		#endregion

		#region Painting
		public override void Paint(Graphics g, GoView view)
		{
			foreach (GoObject c in this.children.ToArray())
				if (c.Visible) c.Paint(g, view);
		}
		#endregion

		#region Undo
		public override void ChangeValue(GoChangedEventArgs e, bool undo)
		{
			GoObject child = e.OldValue as GoObject;
			if (e.SubHint == InsertedChild || e.SubHint == RemovedChild)
			{
				bool insert = (e.SubHint == InsertedChild) != undo;
				if (insert)
				{
					if (child.parent == null)
					{
						this.children.Insert(Math.Min(e.OldInt, this.children.Count), child);
						child.parent = this;
						GoDocument doc = this.Document;
						if (doc != null) doc.ObjectEntered(child);
					}
				}
				else if (child.parent == this)
				{
					GoDocument doc = this.Document;
					if (doc != null) doc.ObjectLeaving(child);
					this.children.Remove(child);
					child.parent = null;
				}
				this.Changed(0, 0, null, NullRect, 0, null, NullRect);
				return;
			}
			base.ChangeValue(e, undo);
		}
		#endregion

		#region Copying
		public override GoObject CopyObject(GoCopyDictionary env)
		{
			GoGroup copy = (GoGroup)base.CopyObject(env);
			copy.children = new List<GoObject>();
			copy.suspendUnion = 0;
			copy.suspendNotify = 0;
			this.CopyChildren(copy, env);
			return copy;
		}

		/// <summary>Adds a copy of each child to the new group.</summary>
		protected virtual void CopyChildren(GoGroup newgroup, GoCopyDictionary env)
		{
			foreach (GoObject c in this.children)
			{
				GoObject cc = c.CopyObject(env);
				newgroup.children.Add(cc);
				cc.parent = newgroup;
			}
		}
		#endregion
	}

	/// <summary>Walks a snapshot of a group's children.</summary>
	public struct GoGroupEnumerator
	{
		private GoObject[] items;
		private int index;

		internal GoGroupEnumerator(GoObject[] items)
		{
			this.items = items;
			this.index = -1;
		}

		public bool MoveNext()
		{
			return ++this.index < this.items.Length;
		}

		public GoObject Current
		{
			get { return this.items[this.index]; }
		}
	}

	/// <summary>Maps each copied object to its copy while a set of objects is copied.</summary>
	public class GoCopyDictionary
	{
		internal readonly Dictionary<GoObject, GoObject> Map = new Dictionary<GoObject, GoObject>();

		internal GoObject Find(object original)
		{
			GoObject o = original as GoObject;
			GoObject copy;
			if (o != null && this.Map.TryGetValue(o, out copy)) return copy;
			return null;
		}
	}

	/// <summary>One recorded change of an object: what changed, with the old and the new value.</summary>
	public class GoChangedEventArgs : EventArgs
	{
		internal readonly GoObject Object;
		private readonly int subHint;
		internal readonly int OldInt;
		internal readonly object OldValue;
		internal readonly RectangleF OldRect;
		internal readonly int NewInt;
		internal readonly object NewValue;
		internal readonly RectangleF NewRect;

		internal GoChangedEventArgs(GoObject obj, int subhint, int oldI, object oldVal, RectangleF oldRect, int newI, object newVal, RectangleF newRect)
		{
			this.Object = obj;
			this.subHint = subhint;
			this.OldInt = oldI;
			this.OldValue = oldVal;
			this.OldRect = oldRect;
			this.NewInt = newI;
			this.NewValue = newVal;
			this.NewRect = newRect;
		}

		public int SubHint
		{
			get { return this.subHint; }
		}

		public object GetValue(bool undo)
		{
			return undo ? this.OldValue : this.NewValue;
		}
	}

	/// <summary>A mouse event in a view, in view (client) and document coordinates.</summary>
	public class GoInputEventArgs : EventArgs
	{
		private readonly Point viewPoint;
		private readonly PointF docPoint;
		private readonly MouseButtons buttons;
		private readonly Keys modifiers;

		internal GoInputEventArgs(Point viewPoint, PointF docPoint, MouseButtons buttons, Keys modifiers)
		{
			this.viewPoint = viewPoint;
			this.docPoint = docPoint;
			this.buttons = buttons;
			this.modifiers = modifiers;
		}

		public Point ViewPoint { get { return this.viewPoint; } }
		public PointF DocPoint { get { return this.docPoint; } }
		public MouseButtons Buttons { get { return this.buttons; } }
		internal Keys Modifiers { get { return this.modifiers; } }
	}
}
