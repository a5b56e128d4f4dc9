using System;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// One active alarm of a controller: the point's name, when it was raised, and what happened.
	/// </summary>
	public class Alarm
	{
		private string ioName;
		private DateTime timestamp;
		private string activity;

		public Alarm()
		{
			this.ioName = "";
			this.activity = "";
		}

		public string IOName
		{
			get { return this.ioName; }
			set { this.ioName = value; }
		}

		public DateTime Timestamp
		{
			get { return this.timestamp; }
			set { this.timestamp = value; }
		}

		public string Activity
		{
			get { return this.activity; }
			set { this.activity = value; }
		}
	}
}
