using System;
using System.Windows.Forms;

namespace Torlelio.Seldatix.GoDiagram.LiveView
{
	/// <summary>
	/// A tab of the Live View Designer's palette: the page and its palette both carry the tab's name,
	/// which also names the palette's .txp file.
	/// </summary>
	public class SeldatixPaletteTabPage : TabPage
	{
		private SeldatixGoPalette palette;

		public SeldatixPaletteTabPage(string name) : base(name)
		{
			this.palette = new SeldatixGoPalette();
			this.palette.Text = name;
			this.palette.Dock = DockStyle.Fill;
			this.Controls.Add(this.palette);
		}

		public SeldatixGoPalette Palette
		{
			get { return this.palette; }
		}
	}
}
