// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: the palette, and the namespaces
// that Seldatix names only in using directives.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Northwoods.Go
{
	/// <summary>
	/// A read-only view that lays its objects out in grid cells, row by row in the order they were
	/// added; its objects are dragged out into other views as copies.
	/// </summary>
	public class GoPalette : GoView
	{
		private SortOrder sorting = SortOrder.Ascending;
		private bool layingOut;

		public GoPalette()
		{
			this.AllowMove = false;
			this.AllowLink = false;
			this.AllowEdit = false;
			this.AllowResize = false;
		}

		public SortOrder Sorting
		{
			get { return this.sorting; }
			set { this.sorting = value; this.LayoutItems(); }
		}

		internal override void OnDocumentReplaced()
		{
			this.LayoutItems();
		}

		internal override void OnDocumentChanged(GoChangedEventArgs e)
		{
			if (e.SubHint == GoObject.InsertedInLayer || e.SubHint == GoObject.RemovedFromLayer) this.LayoutItems();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			this.LayoutItems();
		}

		/// <summary>Centres each object in the next free cells; a large object takes as many cells as it needs.</summary>
		private void LayoutItems()
		{
			if (this.layingOut || this.Document == null) return;
			this.layingOut = true;
			try
			{
				SizeF cell = this.GridCellSize;
				float width = Math.Max(cell.Width, this.ClientSize.Width);
				float x = this.GridOrigin.X, y = this.GridOrigin.Y, rowHeight = cell.Height;
				System.Collections.Generic.List<GoObject> items = new System.Collections.Generic.List<GoObject>(this.Document.AllObjects());
				if (this.sorting != SortOrder.None)
				{
					items.Sort(delegate(GoObject a, GoObject b)
					{
						int c = string.Compare(ItemText(a), ItemText(b), StringComparison.CurrentCulture);
						return this.sorting == SortOrder.Descending ? -c : c;
					});
				}
				foreach (GoObject o in items)
				{
					float w = (float)Math.Ceiling(o.Width / cell.Width) * cell.Width;
					float h = (float)Math.Ceiling(o.Height / cell.Height) * cell.Height;
					if (w <= 0f) w = cell.Width;
					if (h <= 0f) h = cell.Height;
					if (x > this.GridOrigin.X && x + w > width)
					{
						x = this.GridOrigin.X;
						y += rowHeight;
						rowHeight = cell.Height;
					}
					o.Position = new PointF(x + (w - o.Width) / 2f, y + (h - o.Height) / 2f);
					rowHeight = Math.Max(rowHeight, h);
					x += w;
				}
			}
			finally
			{
				this.layingOut = false;
			}
		}

		private static string ItemText(GoObject o)
		{
			GoNode n = o as GoNode;
			return n != null ? n.Text : "";
		}
	}
}

namespace Northwoods.Go.Layout
{
	internal static class NamespaceMarker { }
}

namespace Northwoods.Go.Xml
{
	internal static class NamespaceMarker { }
}

namespace Northwoods.Go.Demo
{
	internal static class NamespaceMarker { }
}
