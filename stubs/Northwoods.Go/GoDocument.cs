// Stand-in for the Northwoods GoDiagram library (namespace Northwoods.Go), written for Seldatix from
// the calls its code makes; it is not the maker's code. This file: the document, its layers, part
// ids and the undo manager.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Northwoods.Go
{
	/// <summary>
	/// The model shown by views: top-level objects in layers (drawn first to last), with part ids,
	/// a modified flag, change notification and undo.
	/// </summary>
	[Serializable]
	public class GoDocument : IEnumerable
	{
		private GoLayerCollection layers;
		private GoLayer linksLayer;
		private bool maintainsPartID;
		private int lastPartID;
		private GoUndoManager undoManager;
		private bool isModified;
		[NonSerialized]
		private EventHandler<GoChangedEventArgs> changed;

		public GoDocument()
		{
			this.layers = new GoLayerCollection(this);
		}

		#region Layers and objects
		public GoLayerCollection Layers
		{
			get { return this.layers; }
		}

		/// <summary>Where links go; the default layer unless set.</summary>
		public GoLayer LinksLayer
		{
			get { return this.linksLayer ?? this.layers.Default; }
			set { this.linksLayer = value; }
		}

		/// <summary>Adds a top-level object: links to the links layer, the rest to the default layer.</summary>
		public void Add(GoObject o)
		{
			if (o is IGoLink) this.LinksLayer.Add(o);
			else this.layers.Default.Add(o);
		}

		public void Remove(GoObject o)
		{
			if (o == null) return;
			if (o.layer != null && o.layer.Document == this) o.layer.Remove(o);
			else if (o.parent != null && o.Document == this) o.parent.Remove(o);
		}

		public void Clear()
		{
			foreach (GoLayer l in this.layers.All)
				foreach (GoObject o in l.Snapshot()) l.Remove(o);
		}

		/// <summary>All top-level objects of all layers, in drawing order (a snapshot).</summary>
		public IEnumerator GetEnumerator()
		{
			List<GoObject> all = new List<GoObject>();
			foreach (GoLayer l in this.layers.All) all.AddRange(l.Snapshot());
			return all.GetEnumerator();
		}

		internal IEnumerable<GoObject> AllObjects()
		{
			foreach (GoLayer l in this.layers.All)
				foreach (GoObject o in l.Snapshot()) yield return o;
		}

		/// <summary>The object with this part id, searched through the groups too.</summary>
		public GoObject FindPart(int id)
		{
			foreach (GoObject o in this.AllObjects())
			{
				GoObject found = FindPart(o, id);
				if (found != null) return found;
			}
			return null;
		}

		private static GoObject FindPart(GoObject o, int id)
		{
			if (o.PartID == id) return o;
			GoGroup g = o as GoGroup;
			if (g != null)
				foreach (GoObject c in g.Children)
				{
					GoObject found = FindPart(c, id);
					if (found != null) return found;
				}
			return null;
		}
		#endregion

		#region Part ids
		public bool MaintainsPartID
		{
			get { return this.maintainsPartID; }
			set { this.maintainsPartID = value; }
		}

		internal void NotePartID(int id)
		{
			if (id > this.lastPartID) this.lastPartID = id;
		}

		/// <summary>An object (with its children) came into the document.</summary>
		internal void ObjectEntered(GoObject o)
		{
			if (this.maintainsPartID)
			{
				if (o.PartID == -1 && (o is GoNode || o is GoPort || o is GoLink)) o.PartID = ++this.lastPartID;
				else this.NotePartID(o.PartID);
			}
			GoLink link = o as GoLink;
			if (link != null) link.Attach();
			GoGroup g = o as GoGroup;
			if (g != null)
				foreach (GoObject c in g.Children.ToArray()) this.ObjectEntered(c);
		}

		/// <summary>An object is about to leave the document: links of its ports go with it.</summary>
		internal void ObjectLeaving(GoObject o)
		{
			GoLink link = o as GoLink;
			if (link != null) link.Detach();
			GoPort port = o as GoPort;
			if (port != null)
				foreach (GoLink l in port.Links.ToArray()) this.Remove(l);
			GoGroup g = o as GoGroup;
			if (g != null)
				foreach (GoObject c in g.Children.ToArray()) this.ObjectLeaving(c);
		}
		#endregion

		#region Changes
		public GoUndoManager UndoManager
		{
			get { return this.undoManager; }
			set { this.undoManager = value; }
		}

		public bool IsModified
		{
			get { return this.isModified; }
			set { this.isModified = value; }
		}

		internal bool ApplyingUndo
		{
			get { return this.undoManager != null && this.undoManager.Applying; }
		}

		/// <summary>Raised for every change of the document or of an object in it (any thread).</summary>
		internal event EventHandler<GoChangedEventArgs> ChangedInternal
		{
			add { this.changed += value; }
			remove { this.changed -= value; }
		}

		internal void RaiseChanged(GoChangedEventArgs e)
		{
			if (e.SubHint != 0)
			{
				this.isModified = true;
				if (this.undoManager != null) this.undoManager.Record(e);
			}
			EventHandler<GoChangedEventArgs> h = this.changed;
			if (h != null) h(this, e);
		}
		#endregion
	}

	/// <summary>An ordered list of top-level objects of a document.</summary>
	[Serializable]
	public class GoLayer : IEnumerable
	{
		private readonly GoDocument document;
		private readonly List<GoObject> objects = new List<GoObject>();

		internal GoLayer(GoDocument document)
		{
			this.document = document;
		}

		internal GoDocument Document
		{
			get { return this.document; }
		}

		public void Add(GoObject o)
		{
			this.Insert(this.objects.Count, o);
		}

		internal void Insert(int index, GoObject o)
		{
			if (o == null || o.layer == this) return;
			if (o.parent != null) o.parent.Remove(o);
			else if (o.layer != null) o.layer.Remove(o);
			this.objects.Insert(Math.Min(index, this.objects.Count), o);
			o.layer = this;
			this.document.ObjectEntered(o);
			this.document.RaiseChanged(new GoChangedEventArgs(o, GoObject.InsertedInLayer, index, this, GoObject.NullRect, index, this, GoObject.NullRect));
			GoLink link = o as GoLink;
			if (link != null && link.PointsCount == 0) link.UpdateRoute();
		}

		internal void Remove(GoObject o)
		{
			int index = this.objects.IndexOf(o);
			if (index < 0) return;
			this.document.ObjectLeaving(o);
			index = this.objects.IndexOf(o);
			this.objects.RemoveAt(index);
			o.layer = null;
			this.document.RaiseChanged(new GoChangedEventArgs(o, GoObject.RemovedFromLayer, index, this, GoObject.NullRect, index, this, GoObject.NullRect));
		}

		/// <summary>Undo/redo of an insertion or removal, without side effects.</summary>
		internal void Apply(GoObject o, int index, bool insert)
		{
			if (insert)
			{
				if (o.layer != null) return;
				this.objects.Insert(Math.Min(index, this.objects.Count), o);
				o.layer = this;
				GoLink link = o as GoLink;
				if (link != null) link.Attach();
			}
			else
			{
				if (o.layer != this) return;
				GoLink link = o as GoLink;
				if (link != null) link.Detach();
				this.objects.Remove(o);
				o.layer = null;
			}
			this.document.RaiseChanged(new GoChangedEventArgs(o, insert ? GoObject.InsertedInLayer : GoObject.RemovedFromLayer, index, this, GoObject.NullRect, index, this, GoObject.NullRect));
		}

		internal GoObject[] Snapshot()
		{
			return this.objects.ToArray();
		}

		public IEnumerator GetEnumerator()
		{
			return this.Snapshot().GetEnumerator();
		}
	}

	/// <summary>The layers of a document, bottom (drawn first) to top.</summary>
	[Serializable]
	public class GoLayerCollection
	{
		private readonly GoDocument document;
		private readonly List<GoLayer> layers = new List<GoLayer>();
		private readonly GoLayer defaultLayer;

		internal GoLayerCollection(GoDocument document)
		{
			this.document = document;
			this.defaultLayer = new GoLayer(document);
			this.layers.Add(this.defaultLayer);
		}

		public GoLayer Default
		{
			get { return this.defaultLayer; }
		}

		public GoLayer CreateNewLayerBefore(GoLayer before)
		{
			GoLayer l = new GoLayer(this.document);
			int i = this.layers.IndexOf(before);
			this.layers.Insert(i < 0 ? 0 : i, l);
			return l;
		}

		internal GoLayer[] All
		{
			get { return this.layers.ToArray(); }
		}
	}

	/// <summary>
	/// Keeps the changes made inside transactions, one entry per finished transaction, and puts
	/// them back on Undo / Redo. Changes outside a transaction are not kept.
	/// </summary>
	[Serializable]
	public class GoUndoManager
	{
		private readonly List<List<GoChangedEventArgs>> undoList = new List<List<GoChangedEventArgs>>();
		private readonly List<List<GoChangedEventArgs>> redoList = new List<List<GoChangedEventArgs>>();
		[NonSerialized]
		private List<GoChangedEventArgs> current;
		[NonSerialized]
		private int level;
		[NonSerialized]
		private bool applying;

		public GoUndoManager()
		{
		}

		public void Clear()
		{
			this.undoList.Clear();
			this.redoList.Clear();
			this.current = null;
			this.level = 0;
		}

		internal bool Applying
		{
			get { return this.applying; }
		}

		internal bool CanUndo { get { return this.undoList.Count > 0 && this.level == 0; } }
		internal bool CanRedo { get { return this.redoList.Count > 0 && this.level == 0; } }

		internal void StartTransaction()
		{
			if (this.level++ == 0) this.current = new List<GoChangedEventArgs>();
		}

		internal void FinishTransaction(string name)
		{
			if (this.level == 0) return;
			if (--this.level > 0) return;
			if (this.current != null && this.current.Count > 0)
			{
				this.undoList.Add(this.current);
				this.redoList.Clear();
			}
			this.current = null;
		}

		internal void Record(GoChangedEventArgs e)
		{
			if (this.applying || this.current == null) return;
			this.current.Add(e);
		}

		internal void Undo()
		{
			if (!this.CanUndo) return;
			List<GoChangedEventArgs> edit = this.undoList[this.undoList.Count - 1];
			this.undoList.RemoveAt(this.undoList.Count - 1);
			this.Apply(edit, true);
			this.redoList.Add(edit);
		}

		internal void Redo()
		{
			if (!this.CanRedo) return;
			List<GoChangedEventArgs> edit = this.redoList[this.redoList.Count - 1];
			this.redoList.RemoveAt(this.redoList.Count - 1);
			this.Apply(edit, false);
			this.undoList.Add(edit);
		}

		private void Apply(List<GoChangedEventArgs> edit, bool undo)
		{
			this.applying = true;
			try
			{
				for (int n = 0; n < edit.Count; n++)
				{
					GoChangedEventArgs e = edit[undo ? edit.Count - 1 - n : n];
					if (e.SubHint == GoObject.InsertedInLayer || e.SubHint == GoObject.RemovedFromLayer)
						((GoLayer)e.OldValue).Apply(e.Object, e.OldInt, (e.SubHint == GoObject.InsertedInLayer) != undo);
					else
						e.Object.ChangeValue(e, undo);
				}
			}
			finally
			{
				this.applying = false;
			}
		}
	}
}
