// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: the view's standard mouse tool
// (select, rubber-band, move, resize, link, relink, drag out of a palette).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Northwoods.Go
{
	/// <summary>A view's standard mouse handling; derive from it to change part of it.</summary>
	public class GoToolManager : IGoTool
	{
		private enum Mode { None, Pending, Move, Resize, Link, Relink, Rubber, DragOut }

		private readonly GoView view;
		private Mode mode;
		private PointF downPoint, lastPoint;
		private GoObject resized;
		private int handle;
		private RectangleF resizeStart;
		private GoPort linkStart;
		private GoLink relinked;
		private bool relinkFrom;
		private GoView dropTarget;

		public GoToolManager(GoView view)
		{
			this.view = view;
		}

		public GoView View
		{
			get { return this.view; }
		}

		/// <summary>
		/// This stub handles every gesture itself through its own Mode field. GoDiagram's
		/// GoToolManager instead picks a tool from the view's mouse-down, mouse-move and mouse-up
		/// tool lists and hands the events to that tool.
		/// </summary>
		public virtual void DoMouseDown(GoInputEventArgs e)
		{
			GoView v = this.view;
			PointF p = e.DocPoint;
			this.downPoint = this.lastPoint = p;
			this.mode = Mode.None;

			// a resize handle of a selected object
			foreach (GoObject o in v.Selection.ToArray())
			{
				if (!v.CanResize(o)) continue;
				PointF[] hs = GoView.HandlePoints(o.SelectionObject.Bounds, o.SelectionObject.Reshapable);
				for (int i = 0; i < hs.Length; i++)
				{
					if (float.IsNaN(hs[i].X) || Math.Abs(hs[i].X - p.X) > GoView.HandleSize || Math.Abs(hs[i].Y - p.Y) > GoView.HandleSize) continue;
					this.mode = Mode.Resize;
					this.resized = o.SelectionObject;
					this.handle = i;
					this.resizeStart = this.resized.Bounds;
					v.StartTransaction();
					return;
				}
			}

			// an end of a selected relinkable link
			if (v.AllowLink)
			{
				foreach (GoObject o in v.Selection.ToArray())
				{
					GoLink l = o as GoLink;
					if (l == null || !l.Relinkable || l.PointsCount < 2) continue;
					bool atFrom = Near(l.GetPoint(0), p), atTo = Near(l.GetPoint(l.PointsCount - 1), p);
					if (!atFrom && !atTo) continue;
					this.mode = Mode.Relink;
					this.relinked = l;
					this.relinkFrom = atFrom;
					return;
				}
			}

			GoObject hit = v.PickObject(p, false);
			GoPort port = hit as GoPort;
			if (port != null && v.AllowLink && !(v is GoPalette))
			{
				this.mode = Mode.Link;
				this.linkStart = port;
				return;
			}

			GoObject top = hit != null ? hit.TopLevelObject : null;
			if (top != null && top.Selectable)
			{
				if ((e.Modifiers & Keys.Control) != 0)
				{
					if (v.Selection.Contains(top)) v.Selection.Remove(top);
					else v.Selection.Add(top);
				}
				else if (!v.Selection.Contains(top))
				{
					v.Selection.Clear();
					v.Selection.Add(top);
				}
				this.mode = Mode.Pending;
			}
			else
			{
				if ((e.Modifiers & Keys.Control) == 0) v.Selection.Clear();
				this.mode = Mode.Rubber;
			}
			v.Invalidate();
		}

		private static bool Near(PointF a, PointF b)
		{
			return Math.Abs(a.X - b.X) <= GoView.HandleSize && Math.Abs(a.Y - b.Y) <= GoView.HandleSize;
		}

		public virtual void DoMouseMove(GoInputEventArgs e)
		{
			GoView v = this.view;
			PointF p = e.DocPoint;
			if (e.Buttons == MouseButtons.None && this.mode == Mode.None) v.Cursor = this.CursorAt(p);
			if (e.Buttons != MouseButtons.Left) return;
			switch (this.mode)
			{
				case Mode.Pending:
					if (Math.Abs(p.X - this.downPoint.X) < 3f && Math.Abs(p.Y - this.downPoint.Y) < 3f) return;
					if (v is GoPalette) this.mode = Mode.DragOut;
					else if (v.AllowMove)
					{
						this.mode = Mode.Move;
						v.StartTransaction();
					}
					else return;
					this.DoMouseMove(e);
					return;
				case Mode.Move:
					v.MoveSelection(p.X - this.lastPoint.X, p.Y - this.lastPoint.Y);
					break;
				case Mode.Resize:
					this.resized.Bounds = this.ResizedBounds(p);
					break;
				case Mode.Link:
					v.FeedbackLine = new PointF[] { this.linkStart.Center, p };
					break;
				case Mode.Relink:
					PointF fixedEnd = this.relinkFrom ? this.relinked.GetPoint(this.relinked.PointsCount - 1) : this.relinked.GetPoint(0);
					v.FeedbackLine = new PointF[] { fixedEnd, p };
					break;
				case Mode.Rubber:
					v.FeedbackRect = RectangleF.FromLTRB(Math.Min(p.X, this.downPoint.X), Math.Min(p.Y, this.downPoint.Y),
						Math.Max(p.X, this.downPoint.X), Math.Max(p.Y, this.downPoint.Y));
					break;
				case Mode.DragOut:
					this.DragOut(e, false);
					break;
			}
			this.lastPoint = p;
			v.Invalidate();
		}

		public virtual void DoMouseUp(GoInputEventArgs e)
		{
			GoView v = this.view;
			PointF p = e.DocPoint;
			Mode m = this.mode;
			this.mode = Mode.None;
			v.FeedbackLine = null;
			switch (m)
			{
				case Mode.Move:
					v.FinishTransaction("Move Selection");
					break;
				case Mode.Resize:
					v.FinishTransaction("Resize");
					break;
				case Mode.Link:
					GoPort target = v.PickObject(p, false) as GoPort;
					if (target != null && target != this.linkStart && v.Document != null)
					{
						v.StartTransaction();
						GoLink link = (GoLink)Activator.CreateInstance(v.NewLinkClass ?? typeof(GoLink));
						link.FromPort = this.linkStart;
						link.ToPort = target;
						v.Document.LinksLayer.Add(link);
						v.FinishTransaction("New Link");
						v.Selection.Clear();
						v.Selection.Add(link);
					}
					break;
				case Mode.Relink:
					GoPort end = v.PickObject(p, false) as GoPort;
					if (end != null)
					{
						v.StartTransaction();
						if (this.relinkFrom) this.relinked.FromPort = end;
						else this.relinked.ToPort = end;
						v.FinishTransaction("Relink");
					}
					break;
				case Mode.Rubber:
					RectangleF r = v.FeedbackRect;
					v.FeedbackRect = RectangleF.Empty;
					if (!r.IsEmpty) v.SelectWithin(r);
					break;
				case Mode.DragOut:
					this.DragOut(e, true);
					break;
			}
			this.linkStart = null;
			this.relinked = null;
			this.resized = null;
			v.Invalidate();
		}

		/// <summary>Resize arrows over a handle, a cross over a port that links can start from.</summary>
		private Cursor CursorAt(PointF p)
		{
			GoView v = this.view;
			foreach (GoObject o in v.Selection.ToArray())
			{
				if (!v.CanResize(o)) continue;
				PointF[] hs = GoView.HandlePoints(o.SelectionObject.Bounds, o.SelectionObject.Reshapable);
				for (int i = 0; i < hs.Length; i++)
					if (!float.IsNaN(hs[i].X) && Near(hs[i], p))
						return (i % 4 == 0) ? Cursors.SizeNWSE : (i % 4 == 2) ? Cursors.SizeNESW : (i % 4 == 1) ? Cursors.SizeNS : Cursors.SizeWE;
			}
			if (v.AllowLink && !(v is GoPalette) && v.PickObject(p, false) is GoPort) return Cursors.Cross;
			return Cursors.Default;
		}

		/// <summary>The new bounds of the resized object for the mouse at p (aspect kept unless Reshapable).</summary>
		private RectangleF ResizedBounds(PointF p)
		{
			RectangleF r = this.resizeStart;
			float left = r.Left, top = r.Top, right = r.Right, bottom = r.Bottom;
			switch (this.handle)
			{
				case 0: left = p.X; top = p.Y; break;
				case 1: top = p.Y; break;
				case 2: right = p.X; top = p.Y; break;
				case 3: right = p.X; break;
				case 4: right = p.X; bottom = p.Y; break;
				case 5: bottom = p.Y; break;
				case 6: left = p.X; bottom = p.Y; break;
				case 7: left = p.X; break;
			}
			float w = Math.Max(4f, right - left), h = Math.Max(4f, bottom - top);
			if (!this.resized.Reshapable && r.Width > 0f && r.Height > 0f)
			{
				float s = Math.Max(w / r.Width, h / r.Height);
				w = r.Width * s;
				h = r.Height * s;
			}
			float x = (this.handle == 0 || this.handle == 6 || this.handle == 7) ? r.Right - w : r.Left;
			float y = (this.handle == 0 || this.handle == 1 || this.handle == 2) ? r.Bottom - h : r.Top;
			return new RectangleF(x, y, w, h);
		}

		/// <summary>Drags the palette's selection to the view under the mouse; drops copies there on release.</summary>
		private void DragOut(GoInputEventArgs e, bool drop)
		{
			GoView v = this.view;
			Point screen = v.PointToScreen(e.ViewPoint);
			GoView target = FindView(v.TopLevelControl, screen, v);
			if (this.dropTarget != null && this.dropTarget != target)
			{
				this.dropTarget.FeedbackRect = RectangleF.Empty;
				this.dropTarget.Invalidate();
			}
			this.dropTarget = target;
			GoObject[] objects = v.Selection.ToArray();
			if (objects.Length == 0) return;
			RectangleF u = objects[0].Bounds;
			foreach (GoObject o in objects) u = RectangleF.Union(u, o.Bounds);
			v.Cursor = target != null && target.AllowEdit ? Cursors.Hand : Cursors.No;
			if (target == null) return;
			PointF at = target.ConvertViewToDoc(target.PointToClient(screen));
			PointF topLeft = new PointF(at.X - (this.downPoint.X - u.X), at.Y - (this.downPoint.Y - u.Y));
			if (drop)
			{
				target.FeedbackRect = RectangleF.Empty;
				target.Invalidate();
				v.Cursor = Cursors.Default;
				this.dropTarget = null;
				target.DropCopies(objects, topLeft);
			}
			else if (target.AllowEdit)
			{
				target.FeedbackRect = new RectangleF(topLeft, u.Size);
				target.Invalidate();
			}
		}

		/// <summary>The visible GoView (other than the source) under a screen point, searched from a top control down.</summary>
		private static GoView FindView(Control parent, Point screen, GoView source)
		{
			if (parent == null) return null;
			foreach (Control c in parent.Controls)
			{
				if (!c.Visible || !c.RectangleToScreen(c.ClientRectangle).Contains(screen)) continue;
				GoView gv = c as GoView;
				if (gv != null && gv != source) return gv;
				GoView inner = FindView(c, screen, source);
				if (inner != null) return inner;
			}
			return null;
		}
	}
}
