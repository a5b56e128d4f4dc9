// Part of the Aegis controller simulator (stand-in for the device): one input or output of the
// controller with its settings and the history it has logged.
using System;
using System.Collections.Generic;

namespace AegisSimulator
{
	public class AegisIO
	{
		public AegisIO(string id, string name, string type, string unit)
		{
			this.Id = id;
			this.Name = name;
			this.Type = type;
			this.Unit = unit;
			this.Period = 15;
			this.History = new List<Reading>();
		}

		/// <summary>Location: A..Z for inputs, 1..9 for outputs.</summary>
		public string Id { get; private set; }
		public string Name { get; set; }
		/// <summary>S sensor, M water meter, C contact, R relay, F frequency (feed) output.</summary>
		public string Type { get; set; }
		public string Unit { get; set; }
		/// <summary>Alarm limits of a sensor; null when it has none.</summary>
		public double? AlarmHigh { get; set; }
		public double? AlarmLow { get; set; }
		/// <summary>Logging period in minutes.</summary>
		public int Period { get; set; }
		/// <summary>Of an output: the sensor it controls and its set points.</summary>
		public string ControlSensor { get; set; }
		public double? SetpointUpper { get; set; }
		public double? SetpointLower { get; set; }
		/// <summary>Oldest first.</summary>
		public List<Reading> History { get; private set; }

		public bool IsSensor { get { return this.Type == "S"; } }

		/// <summary>The reading that starts the alarm the I/O is in now (the latest readings above the high or below the low limit), or null.</summary>
		public Reading AlarmStart(out string description)
		{
			description = null;
			Reading start = null;
			for (int i = this.History.Count - 1; i >= 0; i--) {
				string state = this.AlarmState(this.History[i]);
				if (state == null || (description != null && state != description)) {
					break;
				}
				description = state;
				start = this.History[i];
			}
			return start;
		}

		private string AlarmState(Reading reading)
		{
			if (!this.IsSensor) {
				return null;
			}
			if (this.AlarmHigh.HasValue && reading.Average > this.AlarmHigh.Value) {
				return "High Alarm";
			}
			if (this.AlarmLow.HasValue && reading.Average < this.AlarmLow.Value) {
				return "Low Alarm";
			}
			return null;
		}
	}

	/// <summary>One logged record: average, minimum and maximum of a sensor, or the value (on time, volume, count) of another I/O.</summary>
	public class Reading
	{
		public DateTime Time { get; set; }
		public double Average { get; set; }
		public double Minimum { get; set; }
		public double Maximum { get; set; }
		public double Value { get; set; }
	}
}
