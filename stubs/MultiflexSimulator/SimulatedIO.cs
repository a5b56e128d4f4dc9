// Part of the Multiflex controller simulator (a stand-in for the device, see README): the state of one
// input (sensor, meter or contact), relay or current loop of the simulated controller.
using System;
using System.Collections.Generic;

namespace MultiflexSimulator
{
	/// <summary>One input A-Z. Sensors are A-N; meters and contacts are O-Z.</summary>
	public class SimulatedInput
	{
		public char Letter;
		/// <summary>'S' sensor, 'M' meter, 'C' contact.</summary>
		public char Kind;
		public bool Enabled;
		public string Name = "";
		public double Gain = 1;
		public double Offset;
		public double DefaultGain = 1;
		public double DefaultOffset;
		public string Units = "";
		public int Resolution;
		/// <summary>Compensation text as the IC reply shows it ("" = none).</summary>
		public string Compensation = "";
		public string CompensationParameter1 = "";
		public string CompensationParameter2 = "";
		public string CardType = "";
		public int CardId;
		public double LogPeriodMinutes = 15;
		/// <summary>The level the sensor card measures; the value is level * gain + offset.</summary>
		public double Level;
		public bool Manual;
		public double ManualValue;

		public double HighAlarm;
		public double LowAlarm;
		public double AlarmDelayMinutes;
		public bool AlarmRelay;
		public bool DialOut;
		/// <summary>Set when an alarm is cleared; the alarm comes back only after its cause has gone.</summary>
		public bool AlarmAcknowledged;
		public DateTime AlarmSince;

		// meters
		public double VolumeToday;
		public double VolumeThisYear;
		public double VolumeLastYear;
		/// <summary>The volume today at the last log: the next log holds the volume since.</summary>
		public double LoggedVolume;
		// contacts
		public bool Closed;
		public double OnTimeTodayMinutes;
		public double OnTimeAlarmMinutes;
		public double OffTimeAlarmMinutes;

		// statistics of the current log period
		public double PeriodMax = double.MinValue;
		public double PeriodMin = double.MaxValue;
		public double PeriodSum;
		public int PeriodSamples;
		public DateTime LastLogged;

		public SimulatedInput(char letter)
		{
			this.Letter = letter;
			this.Kind = letter <= 'N' ? 'S' : 'M';
		}

		/// <summary>The value the controller shows: the sensor reading, the meter's volume today, or 1/0 for a contact.</summary>
		public double Value
		{
			get
			{
				switch (this.Kind)
				{
					case 'S':
						double value = this.Manual ? this.ManualValue : this.Level * this.Gain + this.Offset;
						return Math.Round(value, Math.Max(0, Math.Min(this.Resolution, 6)));
					case 'M':
						return this.VolumeToday;
					default:
						return this.Closed ? 1 : 0;
				}
			}
		}

		/// <summary>True while the value is outside the alarm limits (when limits are set).</summary>
		public bool AlarmCondition
		{
			get
			{
				if (!this.Enabled || this.Kind == 'C' || this.HighAlarm <= this.LowAlarm) return false;
				double value = this.Value;
				return value > this.HighAlarm || value < this.LowAlarm;
			}
		}

		public void Sample()
		{
			double value = this.Value;
			this.PeriodMax = Math.Max(this.PeriodMax, value);
			this.PeriodMin = Math.Min(this.PeriodMin, value);
			this.PeriodSum += value;
			this.PeriodSamples++;
		}
	}

	/// <summary>One relay (1-10) of the simulated controller.</summary>
	public class SimulatedRelay
	{
		public int Number;
		public bool Enabled;
		public string Name = "";
		public double LogPeriodMinutes = 60;
		public DateTime LastLogged;
		/// <summary>The minutes on up to the last log: the next log holds the minutes on since.</summary>
		public double LoggedOnMinutes;
		public int EventCycle = 7;
		public int CurrentDayInCycle = 1;

		public string ControlEquation = "";
		public string SetpointA = "";
		public string SetpointB = "";
		public string Interlock = "";
		public string Blocking = "";
		/// <summary>DF, DR, OS, EF, ER or ES.</summary>
		public string SetpointMode = "DR";
		public string Special = "";
		public string[] SpecialParameters = new string[] { "", "", "", "", "" };
		public bool VariableCycles;
		public bool FeedVerify;

		public double AlarmPerActuationMinutes;
		public double AlarmPerDayMinutes;
		public bool TurnOffWhenAlarmed;
		public bool AlarmRelay;
		public bool DialOut;
		public bool AlarmAcknowledged;

		public bool On;
		public DateTime OnSince;
		public double OnMinutesTodayBefore;
		public DateTime PrimeUntil;
		public double ControlValue;

		// feed verify (OF) and variable cycles (OV)
		public string[] FeedVerifySettings = new string[] { "", "", "", "F", "", "" };
		public string[] VariableCycleSettings = new string[] { "", "", "", "", "", "", "" };

		public List<SimulatedTimedEvent> TimedEvents = new List<SimulatedTimedEvent>();
		public int NextEventId;

		public SimulatedRelay(int number)
		{
			this.Number = number;
			this.Name = "Relay " + number;
		}

		public double OnThisActuationMinutes(DateTime now)
		{
			return this.On ? (now - this.OnSince).TotalMinutes : 0;
		}

		public double OnTodayMinutes(DateTime now)
		{
			return this.OnMinutesTodayBefore + this.OnThisActuationMinutes(now);
		}

		public bool AlarmCondition(DateTime now)
		{
			if (!this.Enabled) return false;
			return (this.AlarmPerActuationMinutes > 0 && this.OnThisActuationMinutes(now) > this.AlarmPerActuationMinutes) ||
				(this.AlarmPerDayMinutes > 0 && this.OnTodayMinutes(now) > this.AlarmPerDayMinutes);
		}

		public void Switch(bool on, DateTime now)
		{
			if (on == this.On) return;
			if (on)
			{
				this.OnSince = now;
			}
			else
			{
				this.OnMinutesTodayBefore += (now - this.OnSince).TotalMinutes;
			}
			this.On = on;
		}
	}

	/// <summary>A timed event of a relay: start day (1-based in the cycle), start time and on-time.</summary>
	public class SimulatedTimedEvent
	{
		public int Id;
		public int StartDay;
		public int Hour;
		public int Minute;
		public double OnMinutes;
		public string Frequency = "O";
	}

	/// <summary>One 4-20 mA current loop (outputs 11-18) of the simulated controller.</summary>
	public class SimulatedLoop
	{
		public int Number;
		public bool Enabled;
		public string Name = "";
		/// <summary>Input letter (A-N) or relay number (1-8) that drives the loop; "" = none.</summary>
		public string Source = "";
		public double Bearing4mA;
		public double Bearing20mA = 1000;
		public string Interlock = "";
		public bool Auto = true;
		public double ManualPercent;
		public double OffsetTrim;
		public double SpanTrim;

		public SimulatedLoop(int number)
		{
			this.Number = number;
			this.Name = "Loop " + (number - 10);
		}
	}
}
