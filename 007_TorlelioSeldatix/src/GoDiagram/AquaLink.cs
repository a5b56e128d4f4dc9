/*
 * Link whose constructor sets its look and routing: a light gray, 8-wide orthogonal Bezier route
 * that avoids nodes, a black 9-wide highlight, rescaling and relinking.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using Northwoods.Go;
using Torlelio.Seldatix.GoDiagram;

namespace Torlelio.Seldatix.GoDiagram
{
	[Serializable()]
	public class AquaLink : GoLink
    {
		public AquaLink() : base()
		{
			this.Orthogonal = true;
			this.Curviness = 3;
			this.Style = GoStrokeStyle.Bezier;
			this.AvoidsNodes = true;
				
			this.Pen = new Pen(System.Drawing.Color.FromArgb(211,211,211),8);
			this.HighlightPen = new Pen(System.Drawing.Color.Black,9);
			this.Highlight = true;
			this.AutoRescales = true;
			this.AvoidsNodes = true;
			this.Relinkable = true;
		}
	}
}
