using System;

namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// Base of every controller point (inputs and outputs): its name, enabled and alarmed state, log
	/// period and current state text. EndUpdate tells the listeners (the controller) that an edit is done.
	/// </summary>
	public class IO
	{
		public delegate void ChangedEventHandler(object sender, EventArgs e);

		/// <summary>
		/// Raised by EndUpdate once an edit of the point is finished; the controller then sends the point.
		/// </summary>
		public event ChangedEventHandler OnChanged;

		/// <summary>
		/// State shown by a Live View node; the values are the icon indexes 0, 1 and 2.
		/// </summary>
		public enum IOState
		{
			Active,
			Inactive,
			Disabled
		}

		protected string name;
		protected bool enabled;
		protected bool alarmed;
		protected TimeSpan logPeriod;
		protected string currentState;

		public IO()
		{
			this.name = "";
			this.currentState = "";
		}

		#region Properties

		public string Name
		{
			get { return this.name; }
			set { this.name = value; }
		}

		public bool Enabled
		{
			get { return this.enabled; }
			set { this.enabled = value; }
		}

		public bool Alarmed
		{
			get { return this.alarmed; }
			set { this.alarmed = value; }
		}

		public TimeSpan LogPeriod
		{
			get { return this.logPeriod; }
			set { this.logPeriod = value; }
		}

		public string CurrentState
		{
			get { return this.currentState; }
			set { this.currentState = value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Ends an edit of the point and raises OnChanged.
		/// </summary>
		public virtual void EndUpdate()
		{
			this.RaiseOnChangedEvent(this, EventArgs.Empty);
		}

		protected void RaiseOnChangedEvent(object sender, EventArgs e)
		{
			if (this.OnChanged != null)
			{
				this.OnChanged(sender, e);
			}
		}

		#endregion
	}
}
