// Stand-in for Gigasoft ProEssentials (see Pesgo.cs): the property objects of the chart
// (PeData, PeString, PeGrid, ...). Every setting lives in the chart's PeState, so that Reset
// clears it and SaveObjectToFile writes it as a whole.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using Gigasoft.ProEssentials.Enums;

namespace Gigasoft.ProEssentials
{
	/// <summary>
	/// The chart's whole state: the data points and a bag of named settings. A setting that
	/// belongs to an axis, a table or an index carries it in its key ("Grid.ManualMinY#2").
	/// </summary>
	public class PeState
	{
		internal int subsets;
		internal int points;
		internal double[][] x = new double[0][];
		internal float[][] y = new float[0][];
		internal Dictionary<string, object> bag = new Dictionary<string, object>();

		internal T Get<T>(string key, T def)
		{
			object value;
			if (!this.bag.TryGetValue(key, out value))
				return def;
			if (typeof(T).IsEnum)
				return (T)Enum.ToObject(typeof(T), value);
			return (T)value;
		}

		internal void Set(string key, object value)
		{
			if (value is Enum)
				value = Convert.ToInt32(value);
			this.bag[key] = value;
		}

		internal bool Has(string key)
		{
			return this.bag.ContainsKey(key);
		}

		/// <summary>The indexes set under an array's name, e.g. 0, 1, 3 for "Line.YAxis#0", "#1", "#3".</summary>
		internal List<int> Indexes(string name)
		{
			List<int> result = new List<int>();
			string prefix = name + "#";
			foreach (string key in this.bag.Keys)
			{
				int index;
				if (key.StartsWith(prefix) && int.TryParse(key.Substring(prefix.Length), out index))
					result.Add(index);
			}
			result.Sort();
			return result;
		}

		internal void Clear()
		{
			this.subsets = 0;
			this.points = 0;
			this.x = new double[0][];
			this.y = new float[0][];
			this.bag.Clear();
		}

		/// <summary>Keeps the data that fits when the number of subsets or points changes.</summary>
		internal void Resize(int subsets, int points)
		{
			subsets = Math.Max(0, subsets);
			points = Math.Max(0, points);
			double[][] nx = new double[subsets][];
			float[][] ny = new float[subsets][];
			for (int s = 0; s < subsets; s++)
			{
				nx[s] = new double[points];
				ny[s] = new float[points];
				if (s < this.subsets)
				{
					Array.Copy(this.x[s], nx[s], Math.Min(points, this.points));
					Array.Copy(this.y[s], ny[s], Math.Min(points, this.points));
				}
			}
			this.x = nx;
			this.y = ny;
			this.subsets = subsets;
			this.points = points;
		}

		internal void Grow(int s, int p)
		{
			if (s < 0 || p < 0)
				throw new ArgumentOutOfRangeException("subset or point", "A subset or point index is negative.");
			if (s >= this.subsets || p >= this.points)
				this.Resize(Math.Max(s + 1, this.subsets), Math.Max(p + 1, this.points));
		}

		#region File format
		// A .txb file ("TXB1"), all values little-endian:
		//   4 bytes "TXB1", int32 version (1), int32 subsets S, int32 points P,
		//   S x P times (double X as an OLE Automation date, single Y),
		//   int32 N settings, N times (string key, byte type, value),
		//   type 1 bool, 2 int32, 3 double, 4 single, 5 string, 6 colour (int32 ARGB).
		// Strings are BinaryWriter strings (7-bit encoded length, UTF-8). Nothing may follow.
		private static readonly byte[] Magic = { (byte)'T', (byte)'X', (byte)'B', (byte)'1' };

		internal void Write(Stream stream)
		{
			BinaryWriter writer = new BinaryWriter(stream, System.Text.Encoding.UTF8);
			writer.Write(Magic);
			writer.Write(1);
			writer.Write(this.subsets);
			writer.Write(this.points);
			for (int s = 0; s < this.subsets; s++)
			{
				for (int p = 0; p < this.points; p++)
				{
					writer.Write(this.x[s][p]);
					writer.Write(this.y[s][p]);
				}
			}
			writer.Write(this.bag.Count);
			foreach (KeyValuePair<string, object> entry in this.bag)
			{
				writer.Write(entry.Key);
				object value = entry.Value;
				if (value is bool) { writer.Write((byte)1); writer.Write((bool)value); }
				else if (value is int) { writer.Write((byte)2); writer.Write((int)value); }
				else if (value is double) { writer.Write((byte)3); writer.Write((double)value); }
				else if (value is float) { writer.Write((byte)4); writer.Write((float)value); }
				else if (value is Color) { writer.Write((byte)6); writer.Write(((Color)value).ToArgb()); }
				else { writer.Write((byte)5); writer.Write(value == null ? "" : value.ToString()); }
			}
			writer.Flush();
		}

		/// <summary>Reads a whole file; a file that is not in this format throws InvalidDataException.</summary>
		internal static PeState Read(Stream stream)
		{
			PeState state = new PeState();
			BinaryReader reader = new BinaryReader(stream, System.Text.Encoding.UTF8);
			try
			{
				byte[] magic = reader.ReadBytes(4);
				if (magic.Length != 4 || magic[0] != Magic[0] || magic[1] != Magic[1] || magic[2] != Magic[2] || magic[3] != Magic[3])
					throw new InvalidDataException("Not a Seldatix binary report.");
				if (reader.ReadInt32() != 1)
					throw new InvalidDataException("Unknown version of the binary report.");
				int subsets = reader.ReadInt32();
				int points = reader.ReadInt32();
				if (subsets < 0 || points < 0 || (long)subsets * points * 12 > stream.Length)
					throw new InvalidDataException("The binary report is damaged.");
				state.Resize(subsets, points);
				for (int s = 0; s < subsets; s++)
				{
					for (int p = 0; p < points; p++)
					{
						state.x[s][p] = reader.ReadDouble();
						state.y[s][p] = reader.ReadSingle();
					}
				}
				int count = reader.ReadInt32();
				if (count < 0)
					throw new InvalidDataException("The binary report is damaged.");
				for (int i = 0; i < count; i++)
				{
					string key = reader.ReadString();
					byte type = reader.ReadByte();
					switch (type)
					{
						case 1: state.bag[key] = reader.ReadBoolean(); break;
						case 2: state.bag[key] = reader.ReadInt32(); break;
						case 3: state.bag[key] = reader.ReadDouble(); break;
						case 4: state.bag[key] = reader.ReadSingle(); break;
						case 5: state.bag[key] = reader.ReadString(); break;
						case 6: state.bag[key] = Color.FromArgb(reader.ReadInt32()); break;
						default: throw new InvalidDataException("The binary report is damaged.");
					}
				}
				if (stream.Position != stream.Length)
					throw new InvalidDataException("The binary report has trailing data.");
			}
			catch (EndOfStreamException)
			{
				throw new InvalidDataException("The binary report is cut short.");
			}
			return state;
		}
		#endregion
	}

	/// <summary>An indexed setting (one or two indexes), optionally scoped to the working axis or table.</summary>
	public class PeArray<T>
	{
		private Pesgo owner;
		private string name;
		private T def;
		private Func<string> scope;
		internal Action<int, int> onSet;

		internal PeArray(Pesgo owner, string name, T def, Func<string> scope)
		{
			this.owner = owner;
			this.name = name;
			this.def = def;
			this.scope = scope;
		}

		internal string Name
		{
			get { return this.scope == null ? this.name : this.name + this.scope(); }
		}

		public T this[int index]
		{
			get { return this.owner.state.Get(this.Name + "#" + index, this.def); }
			set { this.owner.state.Set(this.Name + "#" + index, value); }
		}

		public T this[int row, int column]
		{
			get { return this.owner.state.Get(this.Name + "#" + row + "," + column, this.def); }
			set
			{
				this.owner.state.Set(this.Name + "#" + row + "," + column, value);
				if (this.onSet != null)
					this.onSet(row, column);
			}
		}

		public void Clear()
		{
			string prefix = this.Name + "#";
			foreach (string key in new List<string>(this.owner.state.bag.Keys))
			{
				if (key.StartsWith(prefix))
					this.owner.state.bag.Remove(key);
			}
		}
	}

	/// <summary>Base of the property objects: typed access to the chart's state.</summary>
	public abstract class PeObject
	{
		internal Pesgo owner;

		internal PeObject(Pesgo owner)
		{
			this.owner = owner;
		}

		internal T Get<T>(string key, T def)
		{
			return this.owner.state.Get(key, def);
		}

		internal void Set(string key, object value)
		{
			this.owner.state.Set(key, value);
		}

		internal string Axis
		{
			get { return "@" + this.owner.PeGrid.WorkingAxis; }
		}
	}

	public class PeData : PeObject
	{
		private PeXData xii;
		private PeYData y;

		internal PeData(Pesgo owner) : base(owner)
		{
			this.xii = new PeXData(owner);
			this.y = new PeYData(owner);
		}

		public int Subsets
		{
			get { return this.owner.state.subsets; }
			set { this.owner.state.Resize(value, this.owner.state.points); }
		}

		public int Points
		{
			get { return this.owner.state.points; }
			set { this.owner.state.Resize(this.owner.state.subsets, value); }
		}

		/// <summary>A Y equal to this is no value (a gap). -99999 until set otherwise, also after Reset.</summary>
		public double NullDataValue
		{
			get { return this.Get("Data.NullDataValue", -99999.0); }
			set { this.Set("Data.NullDataValue", value); }
		}

		public bool UsingXDataii
		{
			get { return this.Get("Data.UsingXDataii", false); }
			set { this.Set("Data.UsingXDataii", value); }
		}

		public bool DateTimeMode
		{
			get { return this.Get("Data.DateTimeMode", false); }
			set { this.Set("Data.DateTimeMode", value); }
		}

		/// <summary>X of each point (an OLE Automation date in DateTimeMode); 0 is no point.</summary>
		public PeXData Xii { get { return this.xii; } }

		public PeYData Y { get { return this.y; } }
	}

	public class PeXData
	{
		private Pesgo owner;

		internal PeXData(Pesgo owner)
		{
			this.owner = owner;
		}

		public double this[int subset, int point]
		{
			get { return this.owner.state.x[subset][point]; }
			set
			{
				this.owner.state.Grow(subset, point);
				this.owner.state.x[subset][point] = value;
			}
		}
	}

	public class PeYData
	{
		private Pesgo owner;

		internal PeYData(Pesgo owner)
		{
			this.owner = owner;
		}

		public float this[int subset, int point]
		{
			get { return this.owner.state.y[subset][point]; }
			set
			{
				this.owner.state.Grow(subset, point);
				this.owner.state.y[subset][point] = value;
			}
		}
	}

	public class PeString : PeObject
	{
		private PeArray<string> subsetLabels;

		internal PeString(Pesgo owner) : base(owner)
		{
			this.subsetLabels = new PeArray<string>(owner, "String.SubsetLabels", "", null);
		}

		public string MainTitle
		{
			get { return this.Get("String.MainTitle", ""); }
			// no title (null) reads back as an empty one
			set { this.Set("String.MainTitle", value ?? ""); }
		}

		public string SubTitle
		{
			get { return this.Get("String.SubTitle", ""); }
			set { this.Set("String.SubTitle", value ?? ""); }
		}

		public string XAxisLabel
		{
			get { return this.Get("String.XAxisLabel", ""); }
			set { this.Set("String.XAxisLabel", value); }
		}

		/// <summary>The label of the working axis (PeGrid.WorkingAxis).</summary>
		public string YAxisLabel
		{
			get { return this.Get("String.YAxisLabel" + this.Axis, ""); }
			set { this.Set("String.YAxisLabel" + this.Axis, value); }
		}

		public PeArray<string> SubsetLabels { get { return this.subsetLabels; } }
	}

	public class PeGrid : PeObject
	{
		private PeGridConfigure configure;
		private PeGridOption option;
		private PeArray<int> multiAxesSubsets;
		private PeArray<int> overlapMultiAxes;

		internal PeGrid(Pesgo owner) : base(owner)
		{
			this.configure = new PeGridConfigure(owner);
			this.option = new PeGridOption(owner);
			this.multiAxesSubsets = new PeArray<int>(owner, "Grid.MultiAxesSubsets", 0, null);
			this.overlapMultiAxes = new PeArray<int>(owner, "Grid.OverlapMultiAxes", 0, null);
		}

		/// <summary>The axis that the per-axis settings (labels, scale) apply to.</summary>
		public int WorkingAxis
		{
			get { return this.Get("Grid.WorkingAxis", 0); }
			set { this.Set("Grid.WorkingAxis", value); }
		}

		/// <summary>
		/// Only Dot changes the drawing in this stub, and every other style gives the same thin
		/// gray solid lines, whereas ProEssentials draws each grid style in its own way.
		/// </summary>
		public GridStyle Style
		{
			get { return this.Get("Grid.Style", GridStyle.Thin); }
			set { this.Set("Grid.Style", value); }
		}

		public bool InFront
		{
			get { return this.Get("Grid.InFront", false); }
			set { this.Set("Grid.InFront", value); }
		}

		public PeGridConfigure Configure { get { return this.configure; } }

		public PeGridOption Option { get { return this.option; } }

		/// <summary>Item i is the number of subsets on axis i, taken in order; none set means one axis.</summary>
		public PeArray<int> MultiAxesSubsets { get { return this.multiAxesSubsets; } }

		/// <summary>Item g is the number of axes that share band g; a band not set holds one axis.</summary>
		public PeArray<int> OverlapMultiAxes { get { return this.overlapMultiAxes; } }
	}

	public class PeGridConfigure : PeObject
	{
		internal PeGridConfigure(Pesgo owner) : base(owner)
		{
		}

		public ManualScaleControl ManualScaleControlY
		{
			get { return this.Get("Grid.ManualScaleControlY" + this.Axis, ManualScaleControl.None); }
			set { this.Set("Grid.ManualScaleControlY" + this.Axis, value); }
		}

		public double ManualMinY
		{
			get { return this.Get("Grid.ManualMinY" + this.Axis, 0.0); }
			set { this.Set("Grid.ManualMinY" + this.Axis, value); }
		}

		public double ManualMaxY
		{
			get { return this.Get("Grid.ManualMaxY" + this.Axis, 0.0); }
			set { this.Set("Grid.ManualMaxY" + this.Axis, value); }
		}
	}

	public class PeGridOption : PeObject
	{
		internal PeGridOption(Pesgo owner) : base(owner)
		{
		}

		public MultiAxisStyle MultiAxisStyle
		{
			get { return this.Get("Grid.MultiAxisStyle", MultiAxisStyle.MultiAxes); }
			set { this.Set("Grid.MultiAxisStyle", value); }
		}
	}

	public class PePlot : PeObject
	{
		private PeArray<LineType> subsetLineTypes;

		internal PePlot(Pesgo owner) : base(owner)
		{
			this.subsetLineTypes = new PeArray<LineType>(owner, "Plot.SubsetLineTypes", LineType.ThinSolid, null);
		}

		/// <summary>
		/// Drawing here tells only Stepped_Down_Line apart from the rest, so every other line type
		/// comes out as a solid two-pixel line, whereas ProEssentials draws the dashed and dotted
		/// types as such.
		/// </summary>
		public PeArray<LineType> SubsetLineTypes { get { return this.subsetLineTypes; } }

		/// <summary>
		/// This setting is only stored, and the stub always draws lines (stepped or straight)
		/// whatever the method, unlike ProEssentials, which plots points, bars, areas and its other
		/// methods as set.
		/// </summary>
		public SGraphPlottingMethod Method
		{
			get { return this.Get("Plot.Method", SGraphPlottingMethod.Line); }
			set { this.Set("Plot.Method", value); }
		}

		public bool MarkDataPoints
		{
			get { return this.Get("Plot.MarkDataPoints", false); }
			set { this.Set("Plot.MarkDataPoints", value); }
		}
	}

	public class PeAnnotation : PeObject
	{
		private PeAnnotationGraph graph;
		private PeAnnotationLine line;
		private PeAnnotationTable table;

		internal PeAnnotation(Pesgo owner) : base(owner)
		{
			this.graph = new PeAnnotationGraph(owner);
			this.line = new PeAnnotationLine(owner);
			this.table = new PeAnnotationTable(owner);
		}

		/// <summary>Shows graph annotations; line and table annotations have their own switches.</summary>
		public bool Show
		{
			// This is only stored, because the stub draws no graph annotations, so neither Show
			// nor Graph.TextDodge changes the chart, unlike ProEssentials, where Show makes the
			// graph annotations appear.
			get { return this.Get("Annotation.Show", false); }
			set { this.Set("Annotation.Show", value); }
		}

		public PeAnnotationGraph Graph { get { return this.graph; } }

		public PeAnnotationLine Line { get { return this.line; } }

		public PeAnnotationTable Table { get { return this.table; } }
	}

	public class PeAnnotationGraph : PeObject
	{
		internal PeAnnotationGraph(Pesgo owner) : base(owner)
		{
		}

		public int TextDodge
		{
			get { return this.Get("Graph.TextDodge", 0); }
			set { this.Set("Graph.TextDodge", value); }
		}
	}

	/// <summary>
	/// Horizontal lines at a Y value of an axis. The text starts with a two-character code:
	/// "|R" is drawn right of the plot (in the room of RightMargin), "|l" inside on the left.
	/// </summary>
	public class PeAnnotationLine : PeObject
	{
		private PeArray<double> yAxis;
		private PeArray<LineAnnotationType> yAxisType;
		private PeArray<string> yAxisText;
		private PeArray<Color> yAxisColor;
		private PeArray<int> yAxisAxis;

		internal PeAnnotationLine(Pesgo owner) : base(owner)
		{
			this.yAxis = new PeArray<double>(owner, "Line.YAxis", 0.0, null);
			// When drawn here only Dash gives a dashed line, and every other type, ThinSolid
			// included, is a thin solid line, whereas ProEssentials draws each line annotation
			// type in its own style.
			this.yAxisType = new PeArray<LineAnnotationType>(owner, "Line.YAxisType", LineAnnotationType.ThinSolid, null);
			this.yAxisText = new PeArray<string>(owner, "Line.YAxisText", "", null);
			this.yAxisColor = new PeArray<Color>(owner, "Line.YAxisColor", Color.Black, null);
			this.yAxisAxis = new PeArray<int>(owner, "Line.YAxisAxis", 0, null);
		}

		public bool YAxisShow
		{
			get { return this.Get("Line.YAxisShow", false); }
			set { this.Set("Line.YAxisShow", value); }
		}

		public PeArray<double> YAxis { get { return this.yAxis; } }
		public PeArray<LineAnnotationType> YAxisType { get { return this.yAxisType; } }
		public PeArray<string> YAxisText { get { return this.yAxisText; } }
		public PeArray<Color> YAxisColor { get { return this.yAxisColor; } }
		public PeArray<int> YAxisAxis { get { return this.yAxisAxis; } }

		/// <summary>A sample text whose width is kept free right of the plot.</summary>
		public string RightMargin
		{
			get { return this.Get("Line.RightMargin", ""); }
			set { this.Set("Line.RightMargin", value); }
		}
	}

	/// <summary>Boxes of text cells; Working selects the table that the other members apply to.</summary>
	public class PeAnnotationTable : PeObject
	{
		private PeArray<TAJustification> justification;
		private PeArray<string> text;
		private PeArray<System.Drawing.Color> color;

		internal PeAnnotationTable(Pesgo owner) : base(owner)
		{
			this.justification = new PeArray<TAJustification>(owner, "Table.Justification", TAJustification.Left, () => this.Scope);
			this.text = new PeArray<string>(owner, "Table.Text", "", () => this.Scope);
			this.color = new PeArray<System.Drawing.Color>(owner, "Table.Color", System.Drawing.Color.Black, () => this.Scope);
			// A cell written below the last row adds rows down to it.
			this.text.onSet = (row, column) =>
			{
				if (row >= this.Rows)
					this.Rows = row + 1;
			};
		}

		internal string Scope
		{
			get { return "@" + this.Working; }
		}

		public int Working
		{
			get { return this.Get("Table.Working", 0); }
			set { this.Set("Table.Working", value); }
		}

		public int Rows
		{
			get { return this.Get("Table.Rows" + this.Scope, 0); }
			set { this.Set("Table.Rows" + this.Scope, value); }
		}

		public int Columns
		{
			get { return this.Get("Table.Columns" + this.Scope, 0); }
			set { this.Set("Table.Columns" + this.Scope, value); }
		}

		public TABorder Border
		{
			get { return this.Get("Table.Border" + this.Scope, (TABorder)0); }
			set { this.Set("Table.Border" + this.Scope, value); }
		}

		public System.Drawing.Color BackColor
		{
			get { return this.Get("Table.BackColor" + this.Scope, System.Drawing.Color.White); }
			set { this.Set("Table.BackColor" + this.Scope, value); }
		}

		/// <summary>Text size in percent of the normal size.</summary>
		public int TextSize
		{
			get { return this.Get("Table.TextSize" + this.Scope, 100); }
			set { this.Set("Table.TextSize" + this.Scope, value); }
		}

		public string Font
		{
			get { return this.Get("Table.Font" + this.Scope, "Microsoft Sans Serif"); }
			set { this.Set("Table.Font" + this.Scope, value); }
		}

		public bool Show
		{
			get { return this.Get("Table.Show" + this.Scope, false); }
			set { this.Set("Table.Show" + this.Scope, value); }
		}

		public SGraphTALocation Location
		{
			get { return this.Get("Table.Location" + this.Scope, SGraphTALocation.InsideAxis0); }
			set { this.Set("Table.Location" + this.Scope, value); }
		}

		public PeArray<TAJustification> Justification { get { return this.justification; } }
		public PeArray<string> Text { get { return this.text; } }
		public PeArray<System.Drawing.Color> Color { get { return this.color; } }
	}

	public class PeColor : PeObject
	{
		internal PeColor(Pesgo owner) : base(owner)
		{
		}

		/// <summary>
		/// This is only stored, as the stub paints the desk and plot from Desk and GraphBackground
		/// and never applies a quick style, while ProEssentials takes its colour scheme from it.
		/// </summary>
		public QuickStyle QuickStyle
		{
			get { return this.Get("Color.QuickStyle", QuickStyle.MediumInset); }
			set { this.Set("Color.QuickStyle", value); }
		}

		/// <summary>The plot area's colour (its alpha is not used).</summary>
		public Color GraphBackground
		{
			get { return this.Get("Color.GraphBackground", Color.White); }
			set { this.Set("Color.GraphBackground", value); }
		}

		/// <summary>The colour around the plot (its alpha is not used).</summary>
		public Color Desk
		{
			get { return this.Get("Color.Desk", Color.FromArgb(225, 225, 225)); }
			set { this.Set("Color.Desk", value); }
		}
	}

	public class PeFont : PeObject
	{
		internal PeFont(Pesgo owner) : base(owner)
		{
		}

		public bool Fixed
		{
			get { return this.Get("Font.Fixed", false); }
			set { this.Set("Font.Fixed", value); }
		}
	}

	public class PeConfigure : PeObject
	{
		internal PeConfigure(Pesgo owner) : base(owner)
		{
		}

		/// <summary>
		/// This is only stored, since the stub draws straight into the Graphics it is given at each
		/// paint, whereas ProEssentials with PrepareImages builds the chart image in memory first.
		/// </summary>
		public bool PrepareImages
		{
			get { return this.Get("Configure.PrepareImages", false); }
			set { this.Set("Configure.PrepareImages", value); }
		}
	}

	public class PeLegend : PeObject
	{
		internal PeLegend(Pesgo owner) : base(owner)
		{
		}

		/// <summary>
		/// Show and Location are only stored, because nothing in this stub draws a legend, even
		/// with Show at its default of true, unlike ProEssentials, which draws the subset legend.
		/// </summary>
		public bool Show
		{
			get { return this.Get("Legend.Show", true); }
			set { this.Set("Legend.Show", value); }
		}

		public LegendLocation Location
		{
			get { return this.Get("Legend.Location", LegendLocation.Bottom); }
			set { this.Set("Legend.Location", value); }
		}
	}

	public class PeUserInterface : PeObject
	{
		private PeAllow allow;
		private PeScrollbar scrollbar;
		private PeHotSpot hotSpot;
		private PeCursor cursor;

		internal PeUserInterface(Pesgo owner) : base(owner)
		{
			this.allow = new PeAllow(owner);
			this.scrollbar = new PeScrollbar(owner);
			this.hotSpot = new PeHotSpot(owner);
			this.cursor = new PeCursor(owner);
		}

		public PeAllow Allow { get { return this.allow; } }
		public PeScrollbar Scrollbar { get { return this.scrollbar; } }
		public PeHotSpot HotSpot { get { return this.hotSpot; } }
		public PeCursor Cursor { get { return this.cursor; } }
	}

	public class PeAllow : PeObject
	{
		internal PeAllow(Pesgo owner) : base(owner)
		{
		}

		/// <summary>Drag a rectangle to zoom into it; a right click zooms out again.</summary>
		public AllowZooming Zooming
		{
			// Any value but None allows the same zoom here, a frame dragged across the plot that
			// narrows only the X range, and ZoomStyle and MultiAxesSizing are never read, whereas
			// ProEssentials also zooms vertically when this asks for it.
			get { return this.Get("Allow.Zooming", AllowZooming.None); }
			set { this.Set("Allow.Zooming", value); }
		}

		public ZoomStyle ZoomStyle
		{
			get { return this.Get("Allow.ZoomStyle", ZoomStyle.FramedRect); }
			set { this.Set("Allow.ZoomStyle", value); }
		}

		public bool MultiAxesSizing
		{
			get { return this.Get("Allow.MultiAxesSizing", false); }
			set { this.Set("Allow.MultiAxesSizing", value); }
		}
	}

	public class PeScrollbar : PeObject
	{
		internal PeScrollbar(Pesgo owner) : base(owner)
		{
		}

		/// <summary>
		/// All three scroll bar settings are only stored, so no scroll bar appears while zoomed in
		/// this stub, unlike ProEssentials, which shows a horizontal scroll bar over a horizontal
		/// zoom when this is true.
		/// </summary>
		public bool ScrollingHorzZoom
		{
			get { return this.Get("Scrollbar.ScrollingHorzZoom", false); }
			set { this.Set("Scrollbar.ScrollingHorzZoom", value); }
		}

		public bool ScrollingVertZoom
		{
			get { return this.Get("Scrollbar.ScrollingVertZoom", false); }
			set { this.Set("Scrollbar.ScrollingVertZoom", value); }
		}

		public bool ScrollingScaleControl
		{
			get { return this.Get("Scrollbar.ScrollingScaleControl", false); }
			set { this.Set("Scrollbar.ScrollingScaleControl", value); }
		}
	}

	public class PeHotSpot : PeObject
	{
		internal PeHotSpot(Pesgo owner) : base(owner)
		{
		}

		/// <summary>A click on a data point raises PeDataHotSpot.</summary>
		public bool Data
		{
			get { return this.Get("HotSpot.Data", false); }
			set { this.Set("HotSpot.Data", value); }
		}
	}

	public class PeCursor : PeObject
	{
		internal PeCursor(Pesgo owner) : base(owner)
		{
		}

		public CursorMode Mode
		{
			get { return this.Get("Cursor.Mode", CursorMode.NoCursor); }
			set { this.Set("Cursor.Mode", value); this.owner.Invalidate(); }
		}

		/// <summary>A click on a point or the arrow keys move the cursor.</summary>
		public bool MouseCursorControl
		{
			get { return this.Get("Cursor.MouseCursorControl", false); }
			set { this.Set("Cursor.MouseCursorControl", value); }
		}

		/// <summary>
		/// This is only stored, as is PromptStyle, because this stub shows no prompt of point
		/// values, unlike ProEssentials, where prompt tracking shows the values as the mouse moves
		/// over the chart.
		/// </summary>
		public bool PromptTracking
		{
			get { return this.Get("Cursor.PromptTracking", false); }
			set { this.Set("Cursor.PromptTracking", value); }
		}

		public CursorPromptStyle PromptStyle
		{
			get { return this.Get("Cursor.PromptStyle", CursorPromptStyle.None); }
			set { this.Set("Cursor.PromptStyle", value); }
		}

		/// <summary>
		/// The setter is internal here, so only clicks and arrow keys in Pesgo move the cursor to
		/// another subset, while in ProEssentials callers can set Subset themselves.
		/// </summary>
		public int Subset
		{
			get { return this.Get("Cursor.Subset", 0); }
			internal set { this.Set("Cursor.Subset", value); this.owner.Invalidate(); }
		}

		public int Point
		{
			get { return this.Get("Cursor.Point", 0); }
			set { this.Set("Cursor.Point", value); this.owner.Invalidate(); }
		}
	}
}
