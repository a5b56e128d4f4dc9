using System;
using System.Drawing;
using Northwoods.Go;

namespace Torlelio.Seldatix.GoDiagram
{
	/// <summary>
	/// A small square port of a MultiPortNode; AddPort places it on the icon and gives it its spots
	/// and id, and pipes (links) are drawn from one such port to another.
	/// </summary>
	[Serializable]
	public class MultiPortNodePort : GoPort
	{
		public MultiPortNodePort()
		{
			this.Size = new SizeF(8f, 8f);
		}
	}
}
