// Stand-in for Gigasoft ProEssentials' "Pesgo" (scientific graph) WinForms control, which cannot be
// had here. It offers the members that the reports (005) call, written from those callers: it
// draws the subsets it is given over dates (stepped or straight lines, one or more Y axes split
// into bands or overlapped), with titles, grid numbers (PeCustomGridNumber), line annotations
// (setpoints, alarms), table annotations and a data cursor that follows clicks and arrow keys;
// it prints through a PrintDocument, exports its data (CSV) or image through a dialog, and
// saves/loads its whole state in a file format of its own (see PeState, "TXB1").
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using Gigasoft.ProEssentials.Enums;
using Gigasoft.ProEssentials.EventArg;

namespace Gigasoft.ProEssentials
{
	public class Pesgo : Control
	{
		internal PeState state = new PeState();
		private PeData peData;
		private PeString peString;
		private PeGrid peGrid;
		private PePlot pePlot;
		private PeAnnotation peAnnotation;
		private PeColor peColor;
		private PeFont peFont;
		private PeConfigure peConfigure;
		private PeLegend peLegend;
		private PeUserInterface peUserInterface;
		private PeFunction peFunction;

		#region Layout kept from the last paint (for clicks)
		private List<Rectangle> axisRects = new List<Rectangle>();
		private List<double> axisMin = new List<double>();
		private List<double> axisMax = new List<double>();
		private List<int> subsetAxis = new List<int>();
		private Rectangle plotRect;
		private double xMin, xMax;
		private double zoomMin = double.NaN, zoomMax = double.NaN;
		private Point dragStart;
		private Rectangle dragRect = Rectangle.Empty;
		#endregion

		private static readonly Color[] SubsetColors = { Color.Blue, Color.Red, Color.FromArgb(0, 128, 0), Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown, Color.Magenta };

		public Pesgo()
		{
			this.SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
			this.peData = new PeData(this);
			this.peString = new PeString(this);
			this.peGrid = new PeGrid(this);
			this.pePlot = new PePlot(this);
			this.peAnnotation = new PeAnnotation(this);
			this.peColor = new PeColor(this);
			this.peFont = new PeFont(this);
			this.peConfigure = new PeConfigure(this);
			this.peLegend = new PeLegend(this);
			this.peUserInterface = new PeUserInterface(this);
			this.peFunction = new PeFunction(this);
		}

		#region Members the reports use
		public PeData PeData { get { return this.peData; } }
		public PeString PeString { get { return this.peString; } }
		public PeGrid PeGrid { get { return this.peGrid; } }
		public PePlot PePlot { get { return this.pePlot; } }
		public PeAnnotation PeAnnotation { get { return this.peAnnotation; } }
		public PeColor PeColor { get { return this.peColor; } }
		public PeFont PeFont { get { return this.peFont; } }
		public PeConfigure PeConfigure { get { return this.peConfigure; } }
		public PeLegend PeLegend { get { return this.peLegend; } }
		public PeUserInterface PeUserInterface { get { return this.peUserInterface; } }
		public PeFunction PeFunction { get { return this.peFunction; } }

		/// <summary>The data cursor moved (by a click on a point or an arrow key).</summary>
		public event EventHandler PeCursorMoved;

		/// <summary>Each grid number passes through here before it is drawn.</summary>
		public event EventHandler<CustomGridNumberEventArgs> PeCustomGridNumber;

		/// <summary>A click landed on a data point (HotSpot.Data).</summary>
		public event EventHandler<DataHotSpotEventArgs> PeDataHotSpot;
		#endregion

		#region State changes
		internal void ResetState()
		{
			this.state.Clear();
			this.zoomMin = this.zoomMax = double.NaN;
			this.Invalidate();
		}

		internal void LoadState(PeState loaded)
		{
			this.state = loaded;
			this.zoomMin = this.zoomMax = double.NaN;
			this.Invalidate();
		}

		/// <summary>A point is drawn when its X is set (not 0) and its Y is not the null value.</summary>
		internal bool IsPoint(int s, int p)
		{
			if (s < 0 || p < 0 || s >= this.state.subsets || p >= this.state.points)
				return false;
			return this.state.x[s][p] != 0 && this.state.y[s][p] != (float)this.peData.NullDataValue;
		}
		#endregion

		#region Axes
		/// <summary>The axis of each subset: MultiAxesSubsets(i) subsets in turn on axis i.</summary>
		private List<int> AxisOfSubsets(out int axes)
		{
			List<int> result = new List<int>();
			List<int> set = this.state.Indexes("Grid.MultiAxesSubsets");
			int axis = 0;
			int left = set.Contains(0) ? this.peGrid.MultiAxesSubsets[0] : int.MaxValue;
			for (int s = 0; s < this.state.subsets; s++)
			{
				while (left <= 0)
				{
					axis++;
					left = set.Contains(axis) ? this.peGrid.MultiAxesSubsets[axis] : int.MaxValue;
				}
				result.Add(axis);
				left--;
			}
			axes = result.Count == 0 ? 1 : result[result.Count - 1] + 1;
			return result;
		}

		/// <summary>The axes of each band: all in one band when overlapped, else OverlapMultiAxes(g) per band.</summary>
		private List<List<int>> Bands(int axes)
		{
			List<List<int>> bands = new List<List<int>>();
			List<int> set = this.state.Indexes("Grid.OverlapMultiAxes");
			int axis = 0;
			for (int g = 0; axis < axes; g++)
			{
				int count = 1;
				if (this.peGrid.Option.MultiAxisStyle == MultiAxisStyle.Overlap)
					count = axes;
				else if (set.Contains(g))
					count = Math.Max(1, this.peGrid.OverlapMultiAxes[g]);
				List<int> band = new List<int>();
				for (int i = 0; i < count && axis < axes; i++)
					band.Add(axis++);
				bands.Add(band);
			}
			return bands;
		}

		private void AxisRange(int axis, List<int> axisOfSubset, out double min, out double max)
		{
			int saved = this.peGrid.WorkingAxis;
			this.state.Set("Grid.WorkingAxis", axis);
			bool manual = this.peGrid.Configure.ManualScaleControlY == ManualScaleControl.MinMax;
			min = this.peGrid.Configure.ManualMinY;
			max = this.peGrid.Configure.ManualMaxY;
			this.state.Set("Grid.WorkingAxis", saved);
			if (!manual)
			{
				min = double.MaxValue;
				max = double.MinValue;
				for (int s = 0; s < axisOfSubset.Count; s++)
				{
					if (axisOfSubset[s] != axis)
						continue;
					for (int p = 0; p < this.state.points; p++)
					{
						if (!this.IsPoint(s, p))
							continue;
						min = Math.Min(min, this.state.y[s][p]);
						max = Math.Max(max, this.state.y[s][p]);
					}
				}
				if (min > max)
				{
					min = 0;
					max = 1;
				}
			}
			if (!(max > min))
			{
				double pad = Math.Abs(min) > 1 ? Math.Abs(min) * 0.1 : 1;
				min -= pad;
				max += pad;
			}
		}

		private void XRange(out double min, out double max)
		{
			min = double.MaxValue;
			max = double.MinValue;
			for (int s = 0; s < this.state.subsets; s++)
			{
				for (int p = 0; p < this.state.points; p++)
				{
					if (this.state.x[s][p] == 0)
						continue;
					min = Math.Min(min, this.state.x[s][p]);
					max = Math.Max(max, this.state.x[s][p]);
				}
			}
			if (min > max)
			{
				min = DateTime.Today.ToOADate();
				max = min + 1;
			}
			if (!(max > min))
			{
				min -= 0.5;
				max += 0.5;
			}
			if (!double.IsNaN(this.zoomMin))
			{
				min = this.zoomMin;
				max = this.zoomMax;
			}
		}

		private static double NiceStep(double span, int count)
		{
			double raw = span / Math.Max(1, count);
			double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
			double norm = raw / mag;
			double nice = norm <= 1 ? 1 : norm <= 2 ? 2 : norm <= 2.5 ? 2.5 : norm <= 5 ? 5 : 10;
			return nice * mag;
		}

		private string GridNumber(int axisType, double value, string text)
		{
			CustomGridNumberEventArgs e = new CustomGridNumberEventArgs(axisType, value, text);
			if (this.PeCustomGridNumber != null)
				this.PeCustomGridNumber(this, e);
			return e.NumberString;
		}

		/// <summary>Text is not clipped to its layout box (a printer's Graphics places it lower than a screen's).</summary>
		private static StringFormat NoClip()
		{
			return new StringFormat(StringFormatFlags.NoClip);
		}

		private static Color Opaque(Color color)
		{
			return Color.FromArgb(255, color);
		}

		private static float Clamp(double v)
		{
			return (float)Math.Max(-100000, Math.Min(100000, v));
		}

		private float XPixel(double x)
		{
			return Clamp(this.plotRect.Left + (x - this.xMin) / (this.xMax - this.xMin) * this.plotRect.Width);
		}

		private float YPixel(int axis, double y)
		{
			Rectangle r = this.axisRects[axis];
			return Clamp(r.Bottom - (y - this.axisMin[axis]) / (this.axisMax[axis] - this.axisMin[axis]) * r.Height);
		}
		#endregion

		#region Painting
		protected override void OnPaint(PaintEventArgs e)
		{
			this.Render(e.Graphics, this.ClientRectangle);
			if (!this.dragRect.IsEmpty)
			{
				using (Pen pen = new Pen(Color.Black))
				{
					pen.DashStyle = DashStyle.Dot;
					e.Graphics.DrawRectangle(pen, this.dragRect);
				}
			}
		}

		/// <summary>Draws the whole chart into the bounds (the screen, a printed page or an image).</summary>
		internal void Render(Graphics g, Rectangle bounds)
		{
			g.SmoothingMode = SmoothingMode.None;
			using (SolidBrush desk = new SolidBrush(Opaque(this.peColor.Desk)))
				g.FillRectangle(desk, bounds);
			using (Font titleFont = new Font(this.Font.FontFamily, 12f, FontStyle.Bold))
			using (Font subFont = new Font(this.Font.FontFamily, 9f))
			using (Font numberFont = new Font(this.Font.FontFamily, 7.5f))
			{
				StringFormat center = NoClip();
				center.Alignment = StringAlignment.Center;
				float top = bounds.Top + 4;
				if (this.peString.MainTitle.Length > 0)
				{
					g.DrawString(this.peString.MainTitle, titleFont, Brushes.Black, new RectangleF(bounds.Left, top, bounds.Width, titleFont.Height), center);
					top += titleFont.Height;
				}
				if (this.peString.SubTitle.Length > 0)
				{
					g.DrawString(this.peString.SubTitle, subFont, Brushes.Black, new RectangleF(bounds.Left, top, bounds.Width, subFont.Height), center);
					top += subFont.Height;
				}
				top += 6;

				int axes;
				List<int> axisOfSubset = this.AxisOfSubsets(out axes);
				List<List<int>> bands = this.Bands(axes);
				int widest = 1;
				foreach (List<int> band in bands)
					widest = Math.Max(widest, band.Count);
				const int axisWidth = 58;
				int right = 14;
				if (this.peAnnotation.Line.YAxisShow && this.peAnnotation.Line.RightMargin.Length > 0)
					right = (int)g.MeasureString(StripCode(this.peAnnotation.Line.RightMargin), numberFont).Width + 12;
				int bottom = (numberFont.Height * 2) + 10 + (this.peString.XAxisLabel.Length > 0 ? subFont.Height : 0);
				this.plotRect = new Rectangle(bounds.Left + widest * axisWidth + 6, (int)top, Math.Max(20, bounds.Width - widest * axisWidth - 6 - right), Math.Max(20, bounds.Bottom - (int)top - bottom));
				this.XRange(out this.xMin, out this.xMax);

				// Bands share the plot's height; each axis of a band spans the whole band.
				this.axisRects.Clear();
				this.axisMin.Clear();
				this.axisMax.Clear();
				this.subsetAxis = axisOfSubset;
				for (int a = 0; a < axes; a++)
				{
					this.axisRects.Add(Rectangle.Empty);
					double min, max;
					this.AxisRange(a, axisOfSubset, out min, out max);
					this.axisMin.Add(min);
					this.axisMax.Add(max);
				}
				const int gap = 8;
				float bandHeight = (this.plotRect.Height - gap * (bands.Count - 1)) / (float)bands.Count;
				for (int b = 0; b < bands.Count; b++)
				{
					Rectangle r = new Rectangle(this.plotRect.Left, (int)(this.plotRect.Top + b * (bandHeight + gap)), this.plotRect.Width, Math.Max(10, (int)bandHeight));
					foreach (int a in bands[b])
						this.axisRects[a] = r;
					using (SolidBrush back = new SolidBrush(Opaque(this.peColor.GraphBackground)))
						g.FillRectangle(back, r);
				}

				if (!this.peGrid.InFront)
					this.DrawGrid(g, bands);
				this.DrawData(g, axisOfSubset);
				if (this.peGrid.InFront)
					this.DrawGrid(g, bands);
				this.DrawYNumbers(g, bands, axisOfSubset, numberFont, axisWidth);
				this.DrawXNumbers(g, numberFont, subFont);
				this.DrawLineAnnotations(g, axes, numberFont);
				this.DrawTables(g, axes);
				this.DrawCursor(g);
				foreach (List<int> band in bands)
					g.DrawRectangle(Pens.Black, this.axisRects[band[0]]);
			}
		}

		private List<double> YTicks(int axis)
		{
			List<double> ticks = new List<double>();
			double min = this.axisMin[axis], max = this.axisMax[axis];
			double step = NiceStep(max - min, Math.Max(4, Math.Min(8, this.axisRects[axis].Height / 28)));
			for (double v = Math.Ceiling(min / step) * step; v <= max + step * 1e-9 && ticks.Count < 50; v += step)
				ticks.Add(Math.Abs(v) < step * 1e-9 ? 0 : v);
			return ticks;
		}

		private void XTicks(out List<double> ticks, out string format)
		{
			ticks = new List<double>();
			double span = this.xMax - this.xMin;
			int count = Math.Max(2, this.plotRect.Width / 90);
			if (!this.peData.DateTimeMode)
			{
				double step = NiceStep(span, count);
				for (double v = Math.Ceiling(this.xMin / step) * step; v <= this.xMax && ticks.Count < 60; v += step)
					ticks.Add(v);
				format = null;
				return;
			}
			// Steps in days: minutes, hours, days, weeks, months (about 30 days), years.
			double[] steps = { 1 / 1440.0, 5 / 1440.0, 15 / 1440.0, 30 / 1440.0, 1 / 24.0, 2 / 24.0, 3 / 24.0, 6 / 24.0, 12 / 24.0, 1, 2, 7, 14, 30, 91, 182, 365 };
			double chosen = steps[steps.Length - 1];
			foreach (double step in steps)
			{
				if (span / step <= count)
				{
					chosen = step;
					break;
				}
			}
			format = chosen < 1 ? "M/d|h:mm tt" : "M/d/yy|ddd";
			for (double v = Math.Ceiling(this.xMin / chosen - 1e-9) * chosen; v <= this.xMax + 1e-9 && ticks.Count < 60; v += chosen)
				ticks.Add(v);
		}

		private void DrawGrid(Graphics g, List<List<int>> bands)
		{
			using (Pen pen = new Pen(Color.Gray))
			{
				if (this.peGrid.Style == GridStyle.Dot)
					pen.DashStyle = DashStyle.Dot;
				List<double> xTicks;
				string format;
				this.XTicks(out xTicks, out format);
				foreach (List<int> band in bands)
				{
					Rectangle r = this.axisRects[band[0]];
					foreach (double v in this.YTicks(band[0]))
					{
						float y = this.YPixel(band[0], v);
						g.DrawLine(pen, r.Left, y, r.Right, y);
					}
					foreach (double v in xTicks)
					{
						float x = this.XPixel(v);
						g.DrawLine(pen, x, r.Top, x, r.Bottom);
					}
				}
			}
		}

		private void DrawData(Graphics g, List<int> axisOfSubset)
		{
			for (int s = 0; s < this.state.subsets; s++)
			{
				int axis = axisOfSubset[s];
				bool stepped = this.pePlot.SubsetLineTypes[s] == LineType.Stepped_Down_Line;
				Region clip = g.Clip;
				g.SetClip(this.axisRects[axis]);
				using (Pen pen = new Pen(SubsetColors[s % SubsetColors.Length], 2f))
				{
					List<PointF> run = new List<PointF>();
					for (int p = 0; p <= this.state.points; p++)
					{
						if (p < this.state.points && this.IsPoint(s, p))
						{
							PointF point = new PointF(this.XPixel(this.state.x[s][p]), this.YPixel(axis, this.state.y[s][p]));
							if (stepped && run.Count > 0)
								run.Add(new PointF(point.X, run[run.Count - 1].Y));
							run.Add(point);
							if (this.pePlot.MarkDataPoints)
								g.FillRectangle(pen.Brush, point.X - 2, point.Y - 2, 4, 4);
							continue;
						}
						// A gap (no value) ends the line; a lone point is drawn as a dot.
						if (p < this.state.points && this.state.x[s][p] == 0 && this.state.y[s][p] == 0)
							continue;
						if (run.Count > 1)
							g.DrawLines(pen, run.ToArray());
						else if (run.Count == 1)
							g.FillEllipse(pen.Brush, run[0].X - 2, run[0].Y - 2, 4, 4);
						run.Clear();
					}
				}
				g.Clip = clip;
			}
		}

		private void DrawYNumbers(Graphics g, List<List<int>> bands, List<int> axisOfSubset, Font font, int axisWidth)
		{
			StringFormat rightAlign = NoClip();
			rightAlign.Alignment = StringAlignment.Far;
			rightAlign.LineAlignment = StringAlignment.Center;
			int saved = this.peGrid.WorkingAxis;
			foreach (List<int> band in bands)
			{
				for (int i = 0; i < band.Count; i++)
				{
					int axis = band[i];
					Rectangle r = this.axisRects[axis];
					float columnRight = r.Left - 4 - (band.Count - 1 - i) * axisWidth;
					Color color = Color.Black;
					if (band.Count > 1)
					{
						int first = axisOfSubset.IndexOf(axis);
						if (first >= 0)
							color = SubsetColors[first % SubsetColors.Length];
					}
					using (SolidBrush brush = new SolidBrush(color))
					{
						List<double> ticks = this.YTicks(axis);
						foreach (double v in ticks)
						{
							string text = this.GridNumber(0, v, v.ToString("0.######", CultureInfo.CurrentCulture));
							g.DrawString(text, font, brush, new RectangleF(columnRight - axisWidth + 14, this.YPixel(axis, v) - font.Height, axisWidth - 14, font.Height * 2), rightAlign);
						}
						this.state.Set("Grid.WorkingAxis", axis);
						string label = this.peString.YAxisLabel;
						if (label.Length > 0)
						{
							GraphicsState gs = g.Save();
							g.TranslateTransform(columnRight - axisWidth + 2, r.Top + r.Height / 2f);
							g.RotateTransform(-90);
							StringFormat center = NoClip();
							center.Alignment = StringAlignment.Center;
							g.DrawString(label, font, brush, new RectangleF(-r.Height / 2f, 0, r.Height, font.Height), center);
							g.Restore(gs);
						}
					}
				}
			}
			this.state.Set("Grid.WorkingAxis", saved);
		}

		private void DrawXNumbers(Graphics g, Font font, Font labelFont)
		{
			List<double> ticks;
			string format;
			this.XTicks(out ticks, out format);
			StringFormat center = NoClip();
			center.Alignment = StringAlignment.Center;
			foreach (double v in ticks)
			{
				string text;
				if (format == null)
					text = v.ToString("0.###", CultureInfo.CurrentCulture);
				else
				{
					DateTime date = DateTime.FromOADate(v);
					string[] parts = format.Split('|');
					text = date.ToString(parts[0], CultureInfo.CurrentCulture) + "\n" + date.ToString(parts[1], CultureInfo.CurrentCulture);
				}
				text = this.GridNumber(2, v, text);
				float x = this.XPixel(v);
				g.DrawLine(Pens.Black, x, this.plotRect.Bottom, x, this.plotRect.Bottom + 3);
				g.DrawString(text, font, Brushes.Black, new RectangleF(x - 45, this.plotRect.Bottom + 4, 90, font.Height * 2 + 2), center);
			}
			if (this.peString.XAxisLabel.Length > 0)
				g.DrawString(this.peString.XAxisLabel, labelFont, Brushes.Black, new RectangleF(this.plotRect.Left, this.plotRect.Bottom + font.Height * 2 + 8, this.plotRect.Width, labelFont.Height), center);
		}

		private static string StripCode(string text)
		{
			return text.StartsWith("|") && text.Length >= 2 ? text.Substring(2) : text;
		}

		private void DrawLineAnnotations(Graphics g, int axes, Font font)
		{
			if (!this.peAnnotation.Line.YAxisShow)
				return;
			PeAnnotationLine line = this.peAnnotation.Line;
			foreach (int i in this.state.Indexes("Line.YAxis"))
			{
				int axis = line.YAxisAxis[i];
				if (axis < 0 || axis >= axes)
					continue;
				Rectangle r = this.axisRects[axis];
				float y = this.YPixel(axis, line.YAxis[i]);
				if (y < r.Top || y > r.Bottom)
					continue;
				Color color = Opaque(line.YAxisColor[i]);
				using (Pen pen = new Pen(color))
				using (SolidBrush brush = new SolidBrush(color))
				{
					if (line.YAxisType[i] == LineAnnotationType.Dash)
						pen.DashStyle = DashStyle.Dash;
					g.DrawLine(pen, r.Left, y, r.Right, y);
					string text = line.YAxisText[i];
					if (text.StartsWith("|R"))
						g.DrawString(StripCode(text), font, brush, r.Right + 4, y - font.Height / 2f);
					else
						g.DrawString(StripCode(text), font, brush, r.Left + 4, y - font.Height);
				}
			}
		}

		private void DrawTables(Graphics g, int axes)
		{
			PeAnnotationTable table = this.peAnnotation.Table;
			int saved = table.Working;
			foreach (int w in this.TableIndexes())
			{
				this.state.Set("Table.Working", w);
				int axis = (int)table.Location;
				if (!table.Show || axis >= axes || table.Rows <= 0 || table.Columns <= 0)
					continue;
				Rectangle band = this.axisRects[axis];
				float size = Math.Max(6f, 11f * table.TextSize / 100f);
				using (Font font = new Font(table.Font, size))
				{
					float[] widths = new float[table.Columns];
					for (int r = 0; r < table.Rows; r++)
						for (int c = 0; c < table.Columns; c++)
							widths[c] = Math.Max(widths[c], g.MeasureString(table.Text[r, c], font).Width);
					float width = 6, height = table.Rows * font.Height + 4;
					foreach (float cw in widths)
						width += cw;
					RectangleF box = new RectangleF(band.Left + 6, band.Top + 4, Math.Min(width, band.Width - 12), height);
					if (table.Border == TABorder.DropShadow)
						g.FillRectangle(Brushes.DimGray, box.X + 3, box.Y + 3, box.Width, box.Height);
					using (SolidBrush back = new SolidBrush(Opaque(table.BackColor)))
						g.FillRectangle(back, box);
					g.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height);
					for (int r = 0; r < table.Rows; r++)
					{
						float x = box.X + 3;
						for (int c = 0; c < table.Columns; c++)
						{
							StringFormat format = NoClip();
							TAJustification j = table.Justification[r, c];
							format.Alignment = j == TAJustification.Right ? StringAlignment.Far : j == TAJustification.Center ? StringAlignment.Center : StringAlignment.Near;
							using (SolidBrush brush = new SolidBrush(Opaque(table.Color[r, c])))
								g.DrawString(table.Text[r, c], font, brush, new RectangleF(x, box.Y + 2 + r * font.Height, widths[c], font.Height), format);
							x += widths[c];
						}
					}
				}
			}
			this.state.Set("Table.Working", saved);
		}

		private List<int> TableIndexes()
		{
			List<int> result = new List<int>();
			foreach (string key in this.state.bag.Keys)
			{
				int w;
				if (key.StartsWith("Table.Rows@") && int.TryParse(key.Substring("Table.Rows@".Length), out w))
					result.Add(w);
			}
			result.Sort();
			return result;
		}

		private void DrawCursor(Graphics g)
		{
			PeCursor cursor = this.peUserInterface.Cursor;
			if (cursor.Mode != CursorMode.DataSquare || !this.IsPoint(cursor.Subset, cursor.Point))
				return;
			int axis = this.subsetAxis[cursor.Subset];
			float x = this.XPixel(this.state.x[cursor.Subset][cursor.Point]);
			float y = this.YPixel(axis, this.state.y[cursor.Subset][cursor.Point]);
			g.DrawRectangle(Pens.Black, x - 4, y - 4, 8, 8);
			g.DrawRectangle(Pens.White, x - 3, y - 3, 6, 6);
		}
		#endregion

		#region Mouse and keys
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			this.Focus();
			if (e.Button == MouseButtons.Right)
			{
				this.zoomMin = this.zoomMax = double.NaN;
				this.Invalidate();
				return;
			}
			if (e.Button != MouseButtons.Left)
				return;
			int subset, point;
			if ((this.peUserInterface.HotSpot.Data || this.peUserInterface.Cursor.MouseCursorControl) && this.HitPoint(e.Location, out subset, out point))
			{
				this.peUserInterface.Cursor.Subset = subset;
				this.peUserInterface.Cursor.Point = point;
				if (this.peUserInterface.HotSpot.Data && this.PeDataHotSpot != null)
					this.PeDataHotSpot(this, new DataHotSpotEventArgs(subset, point));
				this.RaiseCursorMoved();
				return;
			}
			if (this.peUserInterface.Allow.Zooming != AllowZooming.None && this.plotRect.Contains(e.Location))
				this.dragStart = e.Location;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (e.Button == MouseButtons.Left && !this.dragStart.IsEmpty)
			{
				this.dragRect = Rectangle.FromLTRB(Math.Min(this.dragStart.X, e.X), this.plotRect.Top, Math.Max(this.dragStart.X, e.X), this.plotRect.Bottom);
				this.Invalidate();
			}
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			// Dragging a frame zooms the dates into it.
			if (this.dragRect.Width > 5)
			{
				double span = this.xMax - this.xMin;
				double min = this.xMin + (this.dragRect.Left - this.plotRect.Left) * span / this.plotRect.Width;
				double max = this.xMin + (this.dragRect.Right - this.plotRect.Left) * span / this.plotRect.Width;
				this.zoomMin = min;
				this.zoomMax = max;
			}
			this.dragStart = Point.Empty;
			this.dragRect = Rectangle.Empty;
			this.Invalidate();
		}

		private bool HitPoint(Point at, out int subset, out int point)
		{
			subset = point = -1;
			double best = 8 * 8;
			for (int s = 0; s < this.state.subsets && s < this.subsetAxis.Count; s++)
			{
				for (int p = 0; p < this.state.points; p++)
				{
					if (!this.IsPoint(s, p))
						continue;
					double dx = this.XPixel(this.state.x[s][p]) - at.X;
					double dy = this.YPixel(this.subsetAxis[s], this.state.y[s][p]) - at.Y;
					if (dx * dx + dy * dy <= best)
					{
						best = dx * dx + dy * dy;
						subset = s;
						point = p;
					}
				}
			}
			return subset >= 0;
		}

		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData)
			{
				case Keys.Left:
				case Keys.Right:
				case Keys.Up:
				case Keys.Down:
					return true;
			}
			return base.IsInputKey(keyData);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (!this.peUserInterface.Cursor.MouseCursorControl || this.state.subsets == 0)
				return;
			PeCursor cursor = this.peUserInterface.Cursor;
			int subset = cursor.Subset, point = cursor.Point;
			if (e.KeyCode == Keys.Left)
				point = Math.Max(0, point - 1);
			else if (e.KeyCode == Keys.Right)
				point = Math.Min(this.state.points - 1, point + 1);
			else if (e.KeyCode == Keys.Up)
				subset = Math.Max(0, subset - 1);
			else if (e.KeyCode == Keys.Down)
				subset = Math.Min(this.state.subsets - 1, subset + 1);
			else
				return;
			cursor.Subset = subset;
			cursor.Point = point;
			this.RaiseCursorMoved();
		}

		private void RaiseCursorMoved()
		{
			this.Invalidate();
			if (this.PeCursorMoved != null)
				this.PeCursorMoved(this, EventArgs.Empty);
		}
		#endregion

		#region Export and print
		/// <summary>Writes every point (subset label, date, value) as comma-separated text.</summary>
		internal void WriteData(TextWriter writer)
		{
			writer.WriteLine(this.peData.DateTimeMode ? "Subset,Date,Value" : "Subset,X,Value");
			for (int s = 0; s < this.state.subsets; s++)
			{
				string label = "\"" + this.peString.SubsetLabels[s].Replace("\"", "\"\"") + "\"";
				for (int p = 0; p < this.state.points; p++)
				{
					if (!this.IsPoint(s, p))
						continue;
					string x = this.peData.DateTimeMode ? DateTime.FromOADate(this.state.x[s][p]).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) : this.state.x[s][p].ToString(CultureInfo.InvariantCulture);
					writer.WriteLine(label + "," + x + "," + this.state.y[s][p].ToString(CultureInfo.InvariantCulture));
				}
			}
		}

		internal Bitmap RenderImage()
		{
			Bitmap image = new Bitmap(Math.Max(640, this.Width), Math.Max(480, this.Height));
			using (Graphics g = Graphics.FromImage(image))
				this.Render(g, new Rectangle(0, 0, image.Width, image.Height));
			return image;
		}
		#endregion
	}

	public class PeFunction
	{
		private Pesgo owner;
		private PeDialog dialog;

		internal PeFunction(Pesgo owner)
		{
			this.owner = owner;
			this.dialog = new PeDialog(owner);
		}

		public PeDialog Dialog { get { return this.dialog; } }

		/// <summary>Clears the data, annotations and axes back to their defaults.</summary>
		public void Reset()
		{
			this.owner.ResetState();
		}

		/// <summary>
		/// In this stub this only repaints, because painting reads the state afresh each time, so
		/// changed settings show at the next paint with or without this call, whereas ProEssentials
		/// needs a reinitialize before changed settings take effect.
		/// </summary>
		public void Reinitialize()
		{
			this.owner.Invalidate();
		}

		/// <summary>
		/// This is the same repaint as Reinitialize here, whereas ProEssentials rebuilds its data
		/// and its chart image on this call.
		/// </summary>
		public void ReinitializeResetImage()
		{
			this.owner.Invalidate();
		}

		/// <summary>
		/// This writes the stub's own TXB1 layout through PeState.Write, not the ProEssentials file
		/// format, and returns true whenever nothing throws, since a file that cannot be created
		/// throws from File.Create instead.
		/// </summary>
		public bool SaveObjectToFile(string fileName)
		{
			using (FileStream stream = File.Create(fileName))
				this.owner.state.Write(stream);
			return true;
		}

		/// <summary>Loads a file written by SaveObjectToFile; any other file throws.</summary>
		public bool LoadObjectFromFile(string fileName)
		{
			// Only TXB1 files load, so a file saved by ProEssentials itself fails the header check
			// in PeState.Read and throws InvalidDataException, and a missing file throws from
			// File.OpenRead, which means the result is never false.
			using (FileStream stream = File.OpenRead(fileName))
				this.owner.LoadState(PeState.Read(stream));
			return true;
		}
	}

	public class PeDialog
	{
		private Pesgo owner;

		internal PeDialog(Pesgo owner)
		{
			this.owner = owner;
		}

		/// <summary>
		/// Prints the chart on one landscape page, widthPercent and heightPercent of the page's
		/// printable area; with showDialog the print dialog comes first.
		/// </summary>
		public void Print(bool showDialog, int widthPercent, int heightPercent)
		{
			using (PrintDocument document = new PrintDocument())
			{
				document.DocumentName = this.owner.PeString.MainTitle.Length > 0 ? this.owner.PeString.MainTitle : "Chart";
				document.DefaultPageSettings.Landscape = true;
				document.PrintPage += delegate(object sender, PrintPageEventArgs e)
				{
					Rectangle area = e.MarginBounds;
					area.Width = area.Width * widthPercent / 100;
					area.Height = area.Height * heightPercent / 100;
					// Drawn as a picture at twice the page's units (1/100 inch): Mono places a
					// printer's text apart from its lines.
					using (Bitmap image = new Bitmap(Math.Max(1, area.Width * 2), Math.Max(1, area.Height * 2)))
					{
						using (Graphics g = Graphics.FromImage(image))
						{
							g.ScaleTransform(2f, 2f);
							this.owner.Render(g, new Rectangle(0, 0, area.Width, area.Height));
						}
						e.Graphics.DrawImage(image, area);
					}
					e.HasMorePages = false;
				};
				if (showDialog)
				{
					using (PrintDialog dialog = new PrintDialog())
					{
						dialog.Document = document;
						dialog.AllowPrintToFile = true;
						if (dialog.ShowDialog(this.owner.FindForm()) != DialogResult.OK)
							return;
					}
				}
				document.Print();
				this.owner.Invalidate();
			}
		}

		/// <summary>Asks what to export (the data as text, or an image) and where, then writes the file.</summary>
		public bool Export()
		{
			// This stub's dialog offers only comma-separated data or a PNG, BMP or JPEG image
			// written to a file, while the ProEssentials export dialog also offers metafiles and
			// export to the clipboard or a printer.
			using (ExportDialog dialog = new ExportDialog(this.owner))
				return dialog.ShowDialog(this.owner.FindForm()) == DialogResult.OK;
		}
	}

	/// <summary>The export dialog: data (comma-separated text) or an image (PNG, BMP, JPEG) to a file.</summary>
	public class ExportDialog : Form
	{
		private Pesgo owner;
		internal RadioButton rbtData = new RadioButton();
		internal RadioButton rbtImage = new RadioButton();
		internal ComboBox cboImageFormat = new ComboBox();
		internal TextBox txtFileName = new TextBox();
		private Button btnBrowse = new Button();
		private Button btnExport = new Button();
		private Button btnCancel = new Button();

		public ExportDialog(Pesgo owner)
		{
			this.owner = owner;
			this.Text = "Export";
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.ClientSize = new Size(400, 150);
			this.rbtData.Name = "rbtData";
			this.rbtData.Text = "Data (comma-separated text)";
			this.rbtData.Bounds = new Rectangle(12, 10, 220, 22);
			this.rbtData.Checked = true;
			this.rbtImage.Name = "rbtImage";
			this.rbtImage.Text = "Image";
			this.rbtImage.Bounds = new Rectangle(12, 36, 80, 22);
			this.cboImageFormat.Name = "cboImageFormat";
			this.cboImageFormat.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cboImageFormat.Items.AddRange(new object[] { "PNG", "BMP", "JPEG" });
			this.cboImageFormat.SelectedIndex = 0;
			this.cboImageFormat.Bounds = new Rectangle(96, 36, 90, 22);
			this.txtFileName.Name = "txtFileName";
			this.txtFileName.Bounds = new Rectangle(12, 70, 290, 22);
			this.btnBrowse.Text = "Browse...";
			this.btnBrowse.Bounds = new Rectangle(310, 69, 78, 24);
			this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
			this.btnExport.Name = "btnExport";
			this.btnExport.Text = "Export";
			this.btnExport.Bounds = new Rectangle(226, 112, 78, 26);
			this.btnExport.Click += new EventHandler(this.btnExport_Click);
			this.btnCancel.Text = "Cancel";
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Bounds = new Rectangle(310, 112, 78, 26);
			this.AcceptButton = this.btnExport;
			this.CancelButton = this.btnCancel;
			this.Controls.AddRange(new Control[] { this.rbtData, this.rbtImage, this.cboImageFormat, this.txtFileName, this.btnBrowse, this.btnExport, this.btnCancel });
		}

		private void btnBrowse_Click(object sender, EventArgs e)
		{
			using (SaveFileDialog dialog = new SaveFileDialog())
			{
				dialog.Filter = this.rbtData.Checked ? "Text (*.csv;*.txt)|*.csv;*.txt" : "Image (*.png;*.bmp;*.jpg)|*.png;*.bmp;*.jpg";
				dialog.FileName = this.txtFileName.Text;
				if (dialog.ShowDialog(this) == DialogResult.OK)
					this.txtFileName.Text = dialog.FileName;
			}
		}

		/// <summary>Writes the file; closes with OK, or shows why it could not.</summary>
		internal void btnExport_Click(object sender, EventArgs e)
		{
			if (this.txtFileName.Text.Trim().Length == 0)
			{
				MessageBox.Show(this, "Choose a file to export to.", "Export");
				return;
			}
			try
			{
				if (this.rbtData.Checked)
				{
					using (StreamWriter writer = new StreamWriter(this.txtFileName.Text))
						this.owner.WriteData(writer);
				}
				else
				{
					System.Drawing.Imaging.ImageFormat format = this.cboImageFormat.Text == "BMP" ? System.Drawing.Imaging.ImageFormat.Bmp : this.cboImageFormat.Text == "JPEG" ? System.Drawing.Imaging.ImageFormat.Jpeg : System.Drawing.Imaging.ImageFormat.Png;
					using (Bitmap image = this.owner.RenderImage())
						image.Save(this.txtFileName.Text, format);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, "Export");
				return;
			}
			this.DialogResult = DialogResult.OK;
			this.Close();
		}
	}
}
