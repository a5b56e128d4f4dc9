// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: the view control, its selection,
// clipboard, in-place text editing and context menus.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Northwoods.Go
{
	/// <summary>Handles a view's mouse input (the view's standard tool is GoToolManager).</summary>
	public interface IGoTool
	{
		void DoMouseDown(GoInputEventArgs e);
		void DoMouseMove(GoInputEventArgs e);
		void DoMouseUp(GoInputEventArgs e);
	}

	/// <summary>The selected top-level objects; the first one is the primary selection.</summary>
	public class GoSelection : IEnumerable
	{
		private readonly List<GoObject> items = new List<GoObject>();

		public GoObject Primary
		{
			get { return this.items.Count > 0 ? this.items[0] : null; }
		}

		public int Count
		{
			get { return this.items.Count; }
		}

		internal bool Contains(GoObject o) { return this.items.Contains(o); }
		internal void Add(GoObject o) { if (o != null && !this.items.Contains(o)) this.items.Add(o); }
		internal void Remove(GoObject o) { this.items.Remove(o); }
		internal void Clear() { this.items.Clear(); }
		internal GoObject[] ToArray() { return this.items.ToArray(); }

		public IEnumerator GetEnumerator()
		{
			return this.items.ToArray().GetEnumerator();
		}
	}

	/// <summary>A context menu shown for objects of a view.</summary>
	public class GoContextMenu : ContextMenu
	{
		private readonly GoView view;

		public GoContextMenu(GoView view)
		{
			this.view = view;
		}

		public GoView View
		{
			get { return this.view; }
		}
	}

	/// <summary>
	/// A WinForms control showing a GoDocument: paints it (scrolling, grid), selects, moves, resizes
	/// and links through its Tool, edits text in place, copies and pastes, undoes, and accepts objects
	/// dragged out of a GoPalette.
	/// </summary>
	public class GoView : ScrollableControl
	{
		#region Fields
		internal const float HandleSize = 6f;
		/// <summary>
		/// Copied objects go into this static list, shared by every view in the process, whereas
		/// GoDiagram puts copies on the Windows clipboard, so here nothing copied reaches other
		/// programs or outlives the process.
		/// </summary>
		private static List<GoObject> clipboard = new List<GoObject>();

		private GoDocument document;
		private readonly GoSelection selection = new GoSelection();
		private IGoTool tool;
		private bool allowCopy = true, allowLink = true, allowMove = true, allowEdit = true, allowResize = true;
		private float arrowMoveLarge = 10f, arrowMoveSmall = 1f;
		private Type newLinkClass = typeof(GoLink);
		private SizeF gridCellSize = new SizeF(50f, 50f);
		private GoViewGridStyle gridStyle = GoViewGridStyle.None;
		private PointF gridOrigin = PointF.Empty;
		private Color gridMajorLineColor = Color.LightGray;
		private int updateCount;
		private ContextMenu contextMenu;
		private ToolTip toolTip;
		private string shownToolTip;
		private Timer toolTipTimer;
		private Point toolTipPoint;
		private int pasteCount;
		private TextBox editor;
		private GoText editedText;
		internal PointF[] FeedbackLine;
		internal RectangleF FeedbackRect = RectangleF.Empty;
		#endregion

		public GoView()
		{
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer
				| ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
			this.BackColor = Color.White;
			this.AutoScroll = true;
			this.TabStop = true;
			this.tool = new GoToolManager(this);
			this.Document = this.CreateDocument();
		}

		public virtual GoDocument CreateDocument()
		{
			return new GoDocument();
		}

		#region Properties
		public GoDocument Document
		{
			get { return this.document; }
			set
			{
				if (this.document == value) return;
				this.EndEdit(false);
				if (this.document != null) this.document.ChangedInternal -= this.Document_Changed;
				this.document = value;
				this.selection.Clear();
				if (this.document != null) this.document.ChangedInternal += this.Document_Changed;
				this.OnDocumentReplaced();
				this.UpdateExtent();
				this.Invalidate();
			}
		}

		internal virtual void OnDocumentReplaced()
		{
		}

		public GoSelection Selection { get { return this.selection; } }
		public bool AllowCopy { get { return this.allowCopy; } set { this.allowCopy = value; } }
		public bool AllowLink { get { return this.allowLink; } set { this.allowLink = value; } }
		public bool AllowMove { get { return this.allowMove; } set { this.allowMove = value; } }
		/// <summary>Whether the user may change the document: edit text, delete, cut, paste and drop.</summary>
		public bool AllowEdit { get { return this.allowEdit; } set { this.allowEdit = value; } }
		public bool AllowResize { get { return this.allowResize; } set { this.allowResize = value; } }
		public float ArrowMoveLarge { get { return this.arrowMoveLarge; } set { this.arrowMoveLarge = value; } }
		public float ArrowMoveSmall { get { return this.arrowMoveSmall; } set { this.arrowMoveSmall = value; } }
		/// <summary>The GoLink subclass that linking creates.</summary>
		public Type NewLinkClass { get { return this.newLinkClass; } set { this.newLinkClass = value; } }
		public SizeF GridCellSize { get { return this.gridCellSize; } set { this.gridCellSize = value; this.Invalidate(); } }
		public GoViewGridStyle GridStyle { get { return this.gridStyle; } set { this.gridStyle = value; this.Invalidate(); } }
		public PointF GridOrigin { get { return this.gridOrigin; } set { this.gridOrigin = value; this.Invalidate(); } }
		public Color GridMajorLineColor { get { return this.gridMajorLineColor; } set { this.gridMajorLineColor = value; this.Invalidate(); } }

		public IGoTool Tool
		{
			get { return this.tool; }
			set { this.tool = value ?? new GoToolManager(this); }
		}

		/// <summary>The view's own menu, shown on a right click where no object handles it.</summary>
		public new ContextMenu ContextMenu
		{
			get { return this.contextMenu; }
			set { this.contextMenu = value; }
		}
		#endregion

		#region Document changes
		private void Document_Changed(object sender, GoChangedEventArgs e)
		{
			if (e.SubHint == GoObject.RemovedFromLayer || e.SubHint == GoObject.RemovedChild)
			{
				GoObject gone = e.SubHint == GoObject.RemovedChild ? (GoObject)e.OldValue : e.Object;
				this.selection.Remove(gone);
				if (this.editedText != null && this.editedText.Document != this.document) this.EndEdit(false);
			}
			this.OnDocumentChanged(e);
			if (this.updateCount > 0 || this.IsDisposed) return;
			if (this.InvokeRequired)
			{
				if (this.IsHandleCreated) this.BeginInvoke(new MethodInvoker(this.RefreshView));
				return;
			}
			this.RefreshView();
		}

		internal virtual void OnDocumentChanged(GoChangedEventArgs e)
		{
		}

		private void RefreshView()
		{
			if (this.IsDisposed) return;
			this.UpdateExtent();
			this.Invalidate();
		}

		private void UpdateExtent()
		{
			if (this.document == null) return;
			float right = 0f, bottom = 0f;
			foreach (GoObject o in this.document.AllObjects())
			{
				if (!o.Visible) continue;
				right = Math.Max(right, o.Bounds.Right);
				bottom = Math.Max(bottom, o.Bounds.Bottom);
			}
			Size min = new Size((int)right + 20, (int)bottom + 20);
			if (min != this.AutoScrollMinSize) this.AutoScrollMinSize = min;
		}

		/// <summary>Stops repainting (and all control access) until EndUpdate; callable from any thread.</summary>
		public void BeginUpdate()
		{
			System.Threading.Interlocked.Increment(ref this.updateCount);
		}

		public void EndUpdate()
		{
			if (System.Threading.Interlocked.Decrement(ref this.updateCount) <= 0)
			{
				this.updateCount = 0;
				this.RefreshView();
			}
		}

		public void StartTransaction()
		{
			if (this.document != null && this.document.UndoManager != null) this.document.UndoManager.StartTransaction();
		}

		public void FinishTransaction(string name)
		{
			if (this.document != null && this.document.UndoManager != null) this.document.UndoManager.FinishTransaction(name);
		}
		#endregion

		#region Coordinates and picking
		internal PointF ConvertViewToDoc(Point p)
		{
			return new PointF(p.X - this.AutoScrollPosition.X, p.Y - this.AutoScrollPosition.Y);
		}

		internal Point ConvertDocToView(PointF p)
		{
			return new Point((int)Math.Round(p.X + this.AutoScrollPosition.X), (int)Math.Round(p.Y + this.AutoScrollPosition.Y));
		}

		/// <summary>The deepest visible object at p; with selectableOnly, its selectable top-level object.</summary>
		public GoObject PickObject(PointF p, bool selectableOnly)
		{
			if (this.document == null) return null;
			GoLayer[] layers = this.document.Layers.All;
			for (int li = layers.Length - 1; li >= 0; li--)
			{
				GoObject[] objs = layers[li].Snapshot();
				for (int i = objs.Length - 1; i >= 0; i--)
				{
					GoObject o = objs[i];
					if (!o.Visible || !o.ContainsPoint(p)) continue;
					if (selectableOnly) return o.Selectable ? o : null;
					GoGroup g = o as GoGroup;
					GoObject inner = g != null ? g.PickChild(p) : null;
					return inner ?? o;
				}
			}
			return null;
		}

		internal GoInputEventArgs MakeArgs(MouseEventArgs e)
		{
			return new GoInputEventArgs(e.Location, this.ConvertViewToDoc(e.Location), e.Button, Control.ModifierKeys);
		}
		#endregion

		#region Painting
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			g.Clear(this.BackColor);
			g.TranslateTransform(this.AutoScrollPosition.X, this.AutoScrollPosition.Y);
			g.SmoothingMode = SmoothingMode.AntiAlias;
			PointF origin = this.ConvertViewToDoc(Point.Empty);
			RectangleF visible = new RectangleF(origin, this.ClientSize);
			// Only the Line grid style is drawn in this stub, and any other style leaves the
			// background plain, whereas GoDiagram also draws its dot and cross grids.
			if (this.gridStyle == GoViewGridStyle.Line && this.gridCellSize.Width > 1f && this.gridCellSize.Height > 1f)
			{
				using (Pen p = new Pen(this.gridMajorLineColor))
				{
					float x0 = this.gridOrigin.X + (float)Math.Floor((visible.Left - this.gridOrigin.X) / this.gridCellSize.Width) * this.gridCellSize.Width;
					float y0 = this.gridOrigin.Y + (float)Math.Floor((visible.Top - this.gridOrigin.Y) / this.gridCellSize.Height) * this.gridCellSize.Height;
					for (float x = x0; x <= visible.Right; x += this.gridCellSize.Width) g.DrawLine(p, x, visible.Top, x, visible.Bottom);
					for (float y = y0; y <= visible.Bottom; y += this.gridCellSize.Height) g.DrawLine(p, visible.Left, y, visible.Right, y);
				}
			}
			if (this.document != null)
			{
				foreach (GoObject o in this.document.AllObjects())
				{
					if (!o.Visible) continue;
					RectangleF pb = o.ExpandPaintBounds(o.Bounds, this);
					pb.Inflate(6f, 6f);
					if (pb.IntersectsWith(visible)) o.Paint(g, this);
				}
			}
			this.PaintSelection(g);
			if (this.FeedbackLine != null && this.FeedbackLine.Length > 1)
				using (Pen p = new Pen(Color.Blue, 1f)) { p.DashStyle = DashStyle.Dash; g.DrawLines(p, this.FeedbackLine); }
			if (!this.FeedbackRect.IsEmpty)
				using (Pen p = new Pen(Color.Blue, 1f)) { p.DashStyle = DashStyle.Dot; g.DrawRectangle(p, this.FeedbackRect.X, this.FeedbackRect.Y, this.FeedbackRect.Width, this.FeedbackRect.Height); }
			base.OnPaint(e);
		}

		private void PaintSelection(Graphics g)
		{
			SmoothingMode sm = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.None;
			foreach (GoObject o in this.selection.ToArray())
			{
				GoStroke stroke = o as GoStroke;
				if (stroke != null)
				{
					for (int i = 0; i < stroke.PointsCount; i += Math.Max(1, stroke.PointsCount - 1))
						DrawHandle(g, stroke.GetPoint(i));
					continue;
				}
				RectangleF r = o.SelectionObject.Bounds;
				using (Pen p = new Pen(Color.DodgerBlue, 1f))
				{
					p.DashStyle = DashStyle.Dash;
					g.DrawRectangle(p, r.X - 2f, r.Y - 2f, r.Width + 4f, r.Height + 4f);
				}
				if (this.CanResize(o))
					foreach (PointF h in HandlePoints(r, o.SelectionObject.Reshapable))
						if (!float.IsNaN(h.X)) DrawHandle(g, h);
			}
			g.SmoothingMode = sm;
		}

		private static void DrawHandle(Graphics g, PointF c)
		{
			RectangleF r = new RectangleF(c.X - HandleSize / 2f, c.Y - HandleSize / 2f, HandleSize, HandleSize);
			g.FillRectangle(Brushes.White, r);
			g.DrawRectangle(Pens.DodgerBlue, r.X, r.Y, r.Width, r.Height);
		}

		internal bool CanResize(GoObject o)
		{
			return this.allowResize && o.Resizable && o.SelectionObject.Resizable && !(o is IGoLink);
		}

		/// <summary>Handle centres clockwise from top-left; side handles are NaN when the shape keeps its aspect.</summary>
		internal static PointF[] HandlePoints(RectangleF r, bool sides)
		{
			PointF nan = new PointF(float.NaN, float.NaN);
			float cx = r.X + r.Width / 2f, cy = r.Y + r.Height / 2f;
			return new PointF[] {
				new PointF(r.Left, r.Top), sides ? new PointF(cx, r.Top) : nan, new PointF(r.Right, r.Top), sides ? new PointF(r.Right, cy) : nan,
				new PointF(r.Right, r.Bottom), sides ? new PointF(cx, r.Bottom) : nan, new PointF(r.Left, r.Bottom), sides ? new PointF(r.Left, cy) : nan };
		}
		#endregion

		#region Mouse and keys
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (this.toolTip != null) this.toolTip.Hide(this);
			this.EndEdit(true);
			if (!this.Focused) this.Focus();
			GoInputEventArgs a = this.MakeArgs(e);
			if (e.Button == MouseButtons.Left)
			{
				if (e.Clicks >= 2) this.DoDoubleClick(a);
				else this.tool.DoMouseDown(a);
			}
			else if (e.Button == MouseButtons.Right)
			{
				GoObject top = this.PickObject(a.DocPoint, true);
				if (top != null && !this.selection.Contains(top))
				{
					this.selection.Clear();
					this.selection.Add(top);
					this.Invalidate();
				}
			}
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			GoInputEventArgs a = this.MakeArgs(e);
			if (e.Button == MouseButtons.None) this.UpdateToolTip(e.Location, a.DocPoint);
			this.tool.DoMouseMove(a);
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			GoInputEventArgs a = this.MakeArgs(e);
			if (e.Button == MouseButtons.Right) this.DoContextClick(a);
			else this.tool.DoMouseUp(a);
		}

		/// <summary>Asks the object under the mouse, then its parents, to handle the click; else shows the view's menu.</summary>
		private void DoContextClick(GoInputEventArgs a)
		{
			GoObject hit = this.PickObject(a.DocPoint, false);
			for (GoObject o = hit; o != null; o = o.parent)
				if (o.OnContextClick(a, this)) return;
			if (hit == null && this.contextMenu != null) this.contextMenu.Show(this, a.ViewPoint);
		}

		private void DoDoubleClick(GoInputEventArgs a)
		{
			GoObject hit = this.PickObject(a.DocPoint, false);
			for (GoObject o = hit; o != null; o = o.parent)
				if (o.OnDoubleClick(a, this)) return;
			GoText text = hit as GoText;
			if (text != null && text.Editable && this.allowEdit) this.BeginEdit(text);
		}

		/// <summary>Shows the ToolTipText of the node under the mouse once the mouse rests on it.</summary>
		private void UpdateToolTip(Point viewPoint, PointF p)
		{
			GoObject hit = this.PickObject(p, false);
			GoNode node = hit != null ? hit.TopLevelObject as GoNode : null;
			string tip = node != null ? node.ToolTipText : null;
			if (tip == "") tip = null;
			if (tip == this.shownToolTip) return;
			this.shownToolTip = tip;
			if (this.toolTip == null)
			{
				this.toolTip = new ToolTip();
				this.toolTipTimer = new Timer();
				this.toolTipTimer.Interval = 600;
				this.toolTipTimer.Tick += this.ToolTipTimer_Tick;
			}
			this.toolTip.Hide(this);
			this.toolTipTimer.Stop();
			this.toolTipPoint = new Point(viewPoint.X + 12, viewPoint.Y + 18);
			if (tip != null) this.toolTipTimer.Start();
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			this.UpdateToolTip(Point.Empty, new PointF(float.NaN, float.NaN));
		}

		private void ToolTipTimer_Tick(object sender, EventArgs e)
		{
			this.toolTipTimer.Stop();
			if (this.shownToolTip != null && !this.IsDisposed) this.toolTip.Show(this.shownToolTip, this, this.toolTipPoint, 5000);
		}

		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Left: case Keys.Right: case Keys.Up: case Keys.Down: return true;
			}
			return base.IsInputKey(keyData);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			float step = e.Control ? this.arrowMoveSmall : this.arrowMoveLarge;
			float dx = 0f, dy = 0f;
			switch (e.KeyCode)
			{
				case Keys.Delete: this.EditDelete(); e.Handled = true; return;
				case Keys.Left: dx = -step; break;
				case Keys.Right: dx = step; break;
				case Keys.Up: dy = -step; break;
				case Keys.Down: dy = step; break;
				default: return;
			}
			e.Handled = true;
			if (!this.allowMove || this.selection.Count == 0) return;
			this.StartTransaction();
			this.MoveSelection(dx, dy);
			this.FinishTransaction("Move Selection");
		}

		internal void MoveSelection(float dx, float dy)
		{
			foreach (GoObject o in this.selection.ToArray())
				if (o.Movable && !(o is IGoLink)) o.Position = new PointF(o.Left + dx, o.Top + dy);
		}
		#endregion

		#region Editing commands
		public virtual void EditCopy()
		{
			if (!this.allowCopy || this.selection.Count == 0) return;
			clipboard = CopyObjects(this.selection.ToArray());
			this.pasteCount = 0;
		}

		public void EditCut()
		{
			if (!this.allowEdit) return;
			this.EditCopy();
			this.EditDelete();
		}

		public void EditPaste()
		{
			if (!this.CanEditPaste()) return;
			float off = 10f * ++this.pasteCount;
			this.InsertCopies(clipboard.ToArray(), off, off);
			this.document.IsModified = true;
		}

		public virtual bool CanEditPaste()
		{
			return this.allowEdit && clipboard.Count > 0 && this.document != null;
		}

		public void EditDelete()
		{
			if (!this.allowEdit || this.selection.Count == 0 || this.document == null) return;
			this.StartTransaction();
			foreach (GoObject o in this.selection.ToArray()) this.document.Remove(o);
			this.FinishTransaction("Delete Selection");
			this.selection.Clear();
			this.Invalidate();
		}

		public void SelectAll()
		{
			this.selection.Clear();
			this.SelectWithin(RectangleF.Empty);
		}

		/// <summary>Adds the selectable objects inside r (all when r is empty), nodes first so that the primary selection is not a link.</summary>
		internal void SelectWithin(RectangleF r)
		{
			if (this.document != null)
			{
				foreach (GoObject o in this.document.AllObjects())
					if (o.Visible && o.Selectable && !(o is IGoLink) && (r.IsEmpty || r.Contains(o.Bounds))) this.selection.Add(o);
				foreach (GoObject o in this.document.AllObjects())
					if (o.Visible && o.Selectable && o is IGoLink && (r.IsEmpty || r.Contains(o.Bounds))) this.selection.Add(o);
			}
			this.Invalidate();
		}

		public void Undo()
		{
			this.EndEdit(true);
			if (this.document != null && this.document.UndoManager != null) this.document.UndoManager.Undo();
			this.RefreshView();
		}

		public void Redo()
		{
			this.EndEdit(true);
			if (this.document != null && this.document.UndoManager != null) this.document.UndoManager.Redo();
			this.RefreshView();
		}

		/// <summary>Copies objects in memory; links come along when both their ports are copied.</summary>
		internal static List<GoObject> CopyObjects(IEnumerable objects)
		{
			GoCopyDictionary env = new GoCopyDictionary();
			List<GoObject> copies = new List<GoObject>();
			List<GoLink> links = new List<GoLink>();
			foreach (GoObject o in objects)
			{
				GoLink l = o as GoLink;
				if (l != null) links.Add(l);
				else copies.Add(o.CopyObject(env));
			}
			foreach (GoLink l in links)
			{
				GoObject from = env.Find(l.FromPort), to = env.Find(l.ToPort);
				if (from == null || to == null) continue;
				GoLink c = (GoLink)l.CopyObject(env);
				c.SetPortsOfCopy((IGoPort)from, (IGoPort)to);
				copies.Add(c);
			}
			return copies;
		}

		/// <summary>Adds copies of the objects, moved by (dx, dy), as one undoable step, and selects them.</summary>
		internal void InsertCopies(GoObject[] objects, float dx, float dy)
		{
			List<GoObject> copies = CopyObjects(objects);
			this.StartTransaction();
			this.selection.Clear();
			foreach (GoObject c in copies)
				if (!(c is IGoLink)) c.Position = new PointF(c.Left + dx, c.Top + dy);
			foreach (GoObject c in copies)
			{
				GoStroke s = c as GoStroke;
				if (s != null) s.Bounds = new RectangleF(s.Left + dx, s.Top + dy, s.Width, s.Height);
				this.document.Add(c);
				if (c.Selectable) this.selection.Add(c);
			}
			this.FinishTransaction("Insert Copies");
			this.Invalidate();
		}

		/// <summary>Objects dragged out of a palette land here with their top-left at the given point.</summary>
		internal bool DropCopies(GoObject[] objects, PointF topLeft)
		{
			if (!this.allowEdit || this.document == null || objects.Length == 0 || this is GoPalette) return false;
			RectangleF u = objects[0].Bounds;
			foreach (GoObject o in objects) u = RectangleF.Union(u, o.Bounds);
			this.InsertCopies(objects, topLeft.X - u.X, topLeft.Y - u.Y);
			this.document.IsModified = true;
			Form f = this.FindForm();
			if (f != null) f.Activate();
			this.Focus();
			return true;
		}
		#endregion

		#region In-place text editing
		private void BeginEdit(GoText text)
		{
			this.EndEdit(true);
			this.editedText = text;
			this.editor = new TextBox();
			this.editor.Multiline = true;
			this.editor.AcceptsReturn = true;
			this.editor.Font = text.Font;
			this.editor.Text = text.Text.Replace("\r\n", "\n").Replace("\n", "\r\n");
			Point p = this.ConvertDocToView(text.Position);
			this.editor.Bounds = new Rectangle(p.X - 2, p.Y - 2, Math.Max(80, (int)text.Width + 30), Math.Max(24, (int)text.Height + 10));
			this.editor.KeyDown += this.Editor_KeyDown;
			this.editor.Leave += this.Editor_Leave;
			this.Controls.Add(this.editor);
			this.editor.Focus();
			this.editor.SelectAll();
		}

		private void Editor_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape) { this.EndEdit(false); e.Handled = true; }
			else if (e.KeyCode == Keys.Enter && e.Control) { this.EndEdit(true); e.Handled = true; }
		}

		private void Editor_Leave(object sender, EventArgs e)
		{
			this.EndEdit(true);
		}

		/// <summary>Closes the text box, keeping its text (one undoable step) when accept is true.</summary>
		internal void EndEdit(bool accept)
		{
			TextBox box = this.editor;
			GoText text = this.editedText;
			if (box == null) return;
			this.editor = null;
			this.editedText = null;
			if (accept && text != null && text.Text != box.Text.Replace("\r\n", "\n"))
			{
				this.StartTransaction();
				text.Text = box.Text.Replace("\r\n", "\n");
				this.FinishTransaction("Text Edit");
			}
			box.Leave -= this.Editor_Leave;
			this.Controls.Remove(box);
			box.Dispose();
			this.Focus();
		}
		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.document != null) this.document.ChangedInternal -= this.Document_Changed;
				if (this.toolTip != null)
				{
					this.toolTipTimer.Dispose();
					this.toolTip.Dispose();
				}
			}
			base.Dispose(disposing);
		}
	}
}
