using System;
using System.Threading;
using System.Windows.Forms;

namespace Seldatix.Tests
{
	/// <summary>
	/// Waits for what a test expects while pumping the message loop, so that the program's timers
	/// and the events it raises on this thread keep running.
	/// </summary>
	internal static class Wait
	{
		/// <summary>True as soon as the condition holds; false when it still does not after the time given.</summary>
		public static bool Until(Func<bool> condition, int milliseconds)
		{
			DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
			while (!condition())
			{
				if (DateTime.Now > end) return false;
				Application.DoEvents();
				Thread.Sleep(20);
			}
			return true;
		}
	}
}
