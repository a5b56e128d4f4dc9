/*
 * Holds the configuration and live state of one relay output: its setpoints, on-time alarm limits,
 * blocking and interlock equations, timed events and attached feed-verify, variable-cycle and
 * special-control settings. Nearly all members are plain get/set pairs with no checks. Four
 * setters do more: TimeOnThisActuation and TimeOwed raise their own change events, while On and
 * IsLockedOutOnTime both raise the shared OnStateChange. MeterControlMode is computed from the
 * control equation's text rather than stored.
 */
namespace Torlelio.Seldatix.Controller
{
	using System;

	public class MultiflexRelayOutput : MultiflexOutput
	{
		/// <summary>
		/// Ten relay positions, Relay1 through Relay10.
		/// </summary>
		public enum MultiflexRelayLocation {Relay1, Relay2, Relay3, Relay4, Relay5, Relay6, Relay7, Relay8, Relay9, Relay10};
		public enum EventCycleTypes {Daily, Weekly, Monthly};
		public enum MeterControlModeTypes {Equation, Sequence};
		public enum SetpointControlTypes {FallingSetpoint, RisingSetpoint, BetweenSetpoints};

		/// <summary>
		/// Backing field for On; writing it directly changes the state without raising
		/// OnStateChange.
		/// </summary>
		protected bool on;
		protected TimeSpan timeOnToday;
		protected TimeSpan timeOnThisActuation;
		protected TimeSpan timeOwed;
		protected float turnOnSetpoint;
		protected float turnOffSetpoint;
		/// <summary>
		/// Untyped ArrayList, so nothing here limits what element types it holds.
		/// </summary>
		protected System.Collections.ArrayList blockingRelays;
		protected TimeSpan onTimeAlarmPerActuation;
		protected TimeSpan onTimeAlarmPerDay;
		protected bool dialOutOnAlarm;
		protected bool turnOffWhenAlarmed;
		protected bool setAlarmRelayOnAlarm;
		protected System.Collections.ArrayList timedEvents;
		protected string controlEquation;
		protected MultiflexFeedVerify feedVerify;
		protected MultiflexVariableCycles variableCycles;
		protected MultiflexSpecialControl specialControl;
		protected SetpointControlTypes setpointControlType;
		protected float volumeSetpoint;
		protected Input.InputType controlledByInputType;
		protected string interlockEquation;
		protected string blockingRelaysEquation;
		protected EventCycleTypes eventCycle;
		protected TimeSpan onTimeSetpoint;
		protected bool setpointDuringEvents;
		/// <summary>
		/// Like isInterlocked and isLockedOutOnTime, this is runtime state that the code here only
		/// stores and never computes.
		/// </summary>
		protected bool isBlocked;
		protected bool isInterlocked;
		protected int currentDayInEventCycle;
		protected bool isLockedOutOnTime;
		protected TimeSpan timeCountdown;
		protected int numberOfSamples;
		protected string controlType;
		protected float volumeAtLastFeed;

		/// <summary>
		/// Sets the defaults: a 60-minute log period, disabled, rising-setpoint control, special
		/// control of type None, empty blocking-relay and timed-event lists, and no setpoint during
		/// events. Feed verify, variable cycles and the equations stay null until assigned.
		/// </summary>
		public MultiflexRelayOutput(Output.OutputLocation location) : base (location)
		{
			logPeriod = TimeSpan.FromMinutes(60);

			this.blockingRelays = new System.Collections.ArrayList();

			this.enabled = false;
			this.timedEvents = null;

			this.setpointControlType = SetpointControlTypes.RisingSetpoint;

			this.SpecialControl = new MultiflexSpecialControl(MultiflexSpecialControl.SpecialControlTypes.None);
			// Assigned through the property, so the relay starts with an empty event list rather
			// than a null one.
			this.TimedEvents = new System.Collections.ArrayList();
			this.setpointDuringEvents = false;
		}
		
		public int NumberOfSamples
		{
			get { return this.numberOfSamples; }
			set { this.numberOfSamples = value; }
		}

		public TimeSpan TimeCountdown
		{
			get { return this.timeCountdown; }
			set  {this.timeCountdown = value;}
		}
		public string BlockingRelaysEquation
		{
			get
			{
				return this.blockingRelaysEquation;
			}
			set
			{
				this.blockingRelaysEquation = value;
			}
		}
		
		public int CurrentDayInEventCycle
		{
			get
			{
				return this.currentDayInEventCycle;
			}
			set
			{
				this.currentDayInEventCycle = value;
			}
		}
		public string ControlEquation
		{
			get
			{
				return controlEquation;
			}
			set
			{
				controlEquation = value;
			}
		}
		public System.Collections.ArrayList TimedEvents
		{
			get
			{
				return timedEvents;
			}
			set
			{
				timedEvents = value;
			}
		}
		public bool SetAlarmRelayOnAlarm
		{
			get
			{
				return setAlarmRelayOnAlarm;
			}
			set
			{
				setAlarmRelayOnAlarm = value;
			}
		}
		public bool TurnOffWhenAlarmed
		{
			get
			{
				return turnOffWhenAlarmed;
			}
			set
			{
				turnOffWhenAlarmed = value;
			}
		}
		public bool DialOutOnAlarm
		{
			get
			{
				return dialOutOnAlarm;
			}
			set
			{
				dialOutOnAlarm = value;
			}
		}
		public TimeSpan OnTimeAlarmPerDay
		{
			get
			{
				return onTimeAlarmPerDay;
			}
			set
			{
				onTimeAlarmPerDay = value;
			}
		}
		public TimeSpan OnTimeAlarmPerActuation
		{
			get
			{
				return onTimeAlarmPerActuation;
			}
			set
			{
				onTimeAlarmPerActuation = value;
			}
		}
		public System.Collections.ArrayList BlockingRelays
		{
			get
			{
				return blockingRelays;
			}
			set
			{
				blockingRelays = value;
			}
		}
		public float VolumeSetpoint 
		{
			get
			{
				return volumeSetpoint;
			}
			set
			{
				volumeSetpoint = value;
			}
		}
		
		public float TurnOnSetpoint
		{ 
			get
			{ 
				return turnOnSetpoint;
			}
			set
			{ 
				turnOnSetpoint = value;
			}
		}
		
		public float TurnOffSetpoint
		{ 
			get
			{ 
				return turnOffSetpoint;
			}
			set
			{ 
				turnOffSetpoint = value;
			}
		}
		
		public TimeSpan TimeOnThisActuation
		{
			get
			{
				return timeOnThisActuation;
			}
			// Raises OnTimeOnThisActuationChanged only when the new value differs, and stores it
			// first so handlers read the updated time.
			set
			{
				TimeSpan oldOnTimeThisActuation = timeOnThisActuation;
				if (oldOnTimeThisActuation != value)
				{
					timeOnThisActuation = value;

					if (OnTimeOnThisActuationChanged != null)
						OnTimeOnThisActuationChanged(this, EventArgs.Empty);
				}
			}
		}
		/// <summary>
		/// Fired by the TimeOnThisActuation setter with EventArgs.Empty, so handlers must read the
		/// new value back from the sender.
		/// </summary>
		public delegate void TimeOnThisActuationChangedHandler(object sender, EventArgs e);
		public event TimeOnThisActuationChangedHandler OnTimeOnThisActuationChanged;

		public TimeSpan TimeOnToday
		{
			get
			{
				return timeOnToday;
			}
			set
			{
				timeOnToday = value;
			}
		}
		
		public bool On
		{
			get
			{
				return on;
			}
			// Saves the old value so the event fires only on a real off-to-on or on-to-off change;
			// setting true twice raises it once.
			set
			{
				bool oldOn = on;
				on = value;
				if (oldOn != value && OnStateChange != null)
				{
					OnStateChange(this, EventArgs.Empty);
				}
			}
		}
		/// <summary>
		/// Shared by On and IsLockedOutOnTime, so a handler cannot tell from the event alone which
		/// of the two changed and must read both.
		/// </summary>
		public delegate void RelayOnOffStateEventHandler(object sender, EventArgs e);
		public event RelayOnOffStateEventHandler OnStateChange;
		
		public float VolumeAtLastFeed
		{
			get{ return volumeAtLastFeed;}
			set{ volumeAtLastFeed = value;}
		}
		
		public bool SetpointDuringEvents
		{
			get
			{
				return setpointDuringEvents;
			}
			set
			{
				setpointDuringEvents = value;
			}
		}
		
		
		/// <summary>
		/// Read-only and recomputed on each call. For example, an equation "A:B" gives Sequence,
		/// while "X&gt;5" gives Equation.
		/// </summary>
		public MeterControlModeTypes MeterControlMode
		{
			get
			{
				MeterControlModeTypes meterControlMode = MeterControlModeTypes.Equation;
				// A null controlEquation, which the constructor never assigns, counts as an
				// equation; any equation containing a colon counts as a
				// sequence.
				if (this.controlEquation == null || this.controlEquation.IndexOf(":") == -1)		// Can't find the delimiter for sequence control
				{
					meterControlMode = MeterControlModeTypes.Equation;
				}
				else
				{
					meterControlMode = MeterControlModeTypes.Sequence;
				}
				return meterControlMode;
			}
		}
		
		public TimeSpan OnTimeSetpoint
		{
			get
			{
				return onTimeSetpoint;
			}
			set
			{
				onTimeSetpoint = value;
			}
		}
		
		public TimeSpan TimeOwed
		{
			get
			{
				return timeOwed;
			}
			// Same change-only pattern as TimeOnThisActuation: an equal value is ignored, and a
			// different one is stored before OnTimeOwedChanged fires.
			set
			{
				TimeSpan oldTimeOwed = timeOwed;
				if (oldTimeOwed != value)
				{
					timeOwed = value;
				
					if (OnTimeOwedChanged != null)
						OnTimeOwedChanged(this, EventArgs.Empty);
				}
			}
		}
		public delegate void TimeOwedChangedHandler(object sender, EventArgs e);
		public event TimeOwedChangedHandler OnTimeOwedChanged;
		
		public EventCycleTypes EventCycle
		{
			get
			{
				return eventCycle;
			}
			set
			{
				eventCycle = value;
			}
		}
		
		public Input.InputType ControlledByInputType
		{
			get
			{
				return controlledByInputType;
			}
			set
			{
				controlledByInputType = value;
			}
		}
		
		public string InterlockEquation
		{
			get
			{
				return interlockEquation;
			}
			set
			{
				interlockEquation = value;
			}
		}

		public bool IsLockedOutOnTime
		{
			get
			{
				return isLockedOutOnTime;
			}
			// Changing the lockout raises OnStateChange even though On is unchanged, so state
			// listeners also refresh on lockout transitions.
			set
			{
				bool oldIsLockedOutOnTime = isLockedOutOnTime;

				if (oldIsLockedOutOnTime != value)
				{
					isLockedOutOnTime = value;
					if (OnStateChange != null)
					{
						OnStateChange(this, EventArgs.Empty);
					}
				}				
			}
		}
		
		public SetpointControlTypes SetpointControl
		{
			get
			{
				return setpointControlType;
			}
			set
			{
				setpointControlType = value;
			}
		}
		
		public bool IsBlocked
		{
			get
			{
				return isBlocked;
			}
			set
			{
				isBlocked = value;
			}
		}
		public bool IsInterlocked
		{
			get
			{
				return isInterlocked;
			}
			set
			{
				isInterlocked = value;
			}
		}
		
		/// <summary>
		/// Uses the zero-based location index plus one. For example, a relay named "Pump" at index
		/// 0 displays as "Pump (1)".
		/// </summary>
		public override string ToString()
		{
			return this.name + " (" + ((int)this.location + 1).ToString() + ")";
		}
		
		public string ControlType
		{
			get 
			{
				return this.controlType;
			}
			set
			{
				this.controlType = value;
			}
		}

		
		/// <summary>
		/// No null check, so assigning null leaves a null special control for anyone who reads it.
		/// </summary>
		public MultiflexSpecialControl SpecialControl
		{
			get
			{
				return specialControl;
			}
			set
			{
				specialControl = value;
			}
		}
		
		
		/// <summary>
		/// Null after construction until a caller assigns one, as is VariableCycles.
		/// </summary>
		public MultiflexFeedVerify FeedVerify
		{
			get{ return this.feedVerify;}
			set{ this.feedVerify = value;}
		}
		
		public MultiflexVariableCycles VariableCycles
		{
			get{ return this.variableCycles;}
			set { this.variableCycles = value;}
		}
		
	}
}
