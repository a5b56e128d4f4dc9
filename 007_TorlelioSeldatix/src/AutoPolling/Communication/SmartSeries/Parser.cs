#region Using Directives
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.SmartSeries
{
	/// <summary>
	/// Reads the replies of a SmartSeries controller. Every reply is lines of text ended by "\r\n"
	/// and closed by the prompt "&gt;" (which the link strips); no other "&gt;" appears in it. Times are
	/// written "yyyy-MM-dd HH:mm:ss". The replies (stubs/SmartSeriesSimulator speaks the same):
	/// <list type="bullet">
	/// <item>AL: "IO &lt;n&gt; &lt;name&gt;" for each active I/O alarm (n is sent back as "AL&lt;n&gt;"),
	/// "SYS &lt;title&gt;,&lt;description&gt;" for each system event, or "No active alarms".</item>
	/// <item>AL&lt;n&gt;: "IO=&lt;location&gt;", "Name=", "Type=" (High, Low, MeterHigh, MeterLow, MaxPerDay,
	/// MaxOnTime), "Limit=", "Time=".</item>
	/// <item>DAT, DAW, DAA (history of today, of the last full week from Sunday, of all):
	/// "Name=", "Model=", "Metric=" (0 or 1), then "CH &lt;location&gt;,&lt;type S/M/C/R/F&gt;,&lt;name&gt;,&lt;units&gt;,&lt;period&gt;"
	/// per channel, then "HD &lt;location&gt;,&lt;time&gt;,..." per reading: average, minimum, maximum for a
	/// sensor (S), the reading and an optional total for the others. Relays are numbered from 1.</item>
	/// <item>UG: "Unit ID=&lt;serial&gt;".</item>
	/// <item>AL@A, AL@F, AL@S, AL@R: one line per input or relay, "&lt;location&gt;,&lt;name&gt;,&lt;a&gt;,&lt;b&gt;": the
	/// high and low alarm of an analog input or a flow meter, the state of a status input, the
	/// maximum starts per day and the maximum on-time of a relay.</item>
	/// <item>PA&lt;location&gt;: "Name=", and "Units=" for an analog input or "Meter units=" for a meter.</item>
	/// <item>SW&lt;location&gt;: "Name=", "CE=" (control equation: the sensor it follows), "US=" and
	/// "UE=" (turn on and turn off), "PI=" and "PT=" (pump volume and pump time, blank when the
	/// relay is not a feed pump).</item>
	/// </list>
	/// </summary>
	public class Parser
	{
		#region Nested types
		/// <summary>
		/// One I/O alarm, or the alarm settings of one input or relay.
		/// </summary>
		public class IOAlarm
		{
			public string IOName = string.Empty;
			public DateTime Timestamp;
			public string IOLocation = string.Empty;
			public string AnalogHighAlarm = string.Empty;
			public string AnalogLowAlarm = string.Empty;
			public string MeterHighAlarm = string.Empty;
			public string MeterLowAlarm = string.Empty;
			public string RelayMaxPerDay = string.Empty;
			public string RelayMaxOntime = string.Empty;
		}

		public class SystemAlarm
		{
			public string Title = string.Empty;
			public string Description = string.Empty;
		}

		public class Parameter
		{
			public string AnalogUnits = string.Empty;
			public string MeterUnits = string.Empty;
		}

		public class SWCommandData
		{
			public string ControlEquation = string.Empty;
			public string PumpVolume = string.Empty;
			public string PumpTime = string.Empty;
			public string TurnOn = string.Empty;
			public string TurnOff = string.Empty;
		}
		#endregion

		private const string TimeFormat = "yyyy-MM-dd HH:mm:ss";

		#region Helpers
		/// <summary>
		/// The non-blank lines of a reply, trimmed.
		/// </summary>
		private static List<string> Lines(string response)
		{
			List<string> lines = new List<string>();
			foreach (string line in (response ?? string.Empty).Split(new char[] {'\r', '\n'}))
			{
				if (line.Trim().Length > 0)
					lines.Add(line.Trim());
			}
			return lines;
		}

		/// <summary>
		/// The "key=value" lines of a reply; keys are compared without case.
		/// </summary>
		private static Dictionary<string, string> Values(string response)
		{
			Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
			foreach (string line in Lines(response))
			{
				int equals = line.IndexOf('=');
				if (equals > 0)
					values[line.Substring(0, equals).Trim()] = line.Substring(equals + 1).Trim();
			}
			return values;
		}

		private static string Value(Dictionary<string, string> values, string key)
		{
			string value;
			return values.TryGetValue(key, out value) ? value : string.Empty;
		}

		/// <summary>
		/// The "location,name,a,b" lines of an AL@ reply, as IOAlarms with a and b handed to the
		/// setter.
		/// </summary>
		private static List<IOAlarm> ParseSettingLines(string response, Action<IOAlarm, string, string> setter)
		{
			List<IOAlarm> alarms = new List<IOAlarm>();
			foreach (string line in Lines(response))
			{
				string[] fields = line.Split(',');
				if (fields.Length < 2)
					continue;
				IOAlarm alarm = new IOAlarm();
				alarm.IOLocation = fields[0].Trim();
				alarm.IOName = fields[1].Trim();
				setter(alarm, fields.Length > 2 ? fields[2].Trim() : string.Empty, fields.Length > 3 ? fields[3].Trim() : string.Empty);
				alarms.Add(alarm);
			}
			return alarms;
		}
		#endregion

		#region Alarms
		/// <summary>
		/// The numbers of the active I/O alarms in an AL reply.
		/// </summary>
		public static ArrayList ParseALResponseForActiveIOAlarms(string response)
		{
			ArrayList alarms = new ArrayList();
			foreach (string line in Lines(response))
			{
				string[] fields = line.Split(new char[] {' '}, 3, StringSplitOptions.RemoveEmptyEntries);
				if (fields.Length >= 2 && fields[0] == "IO")
					alarms.Add(fields[1]);
			}
			return alarms;
		}

		/// <summary>
		/// The system events of an AL reply.
		/// </summary>
		public static List<SystemAlarm> ParseALResponseForSystemAlarms(string response)
		{
			List<SystemAlarm> alarms = new List<SystemAlarm>();
			foreach (string line in Lines(response))
			{
				if (!line.StartsWith("SYS "))
					continue;
				string text = line.Substring(4).Trim();
				int comma = text.IndexOf(',');
				SystemAlarm alarm = new SystemAlarm();
				alarm.Title = comma >= 0 ? text.Substring(0, comma).Trim() : text;
				alarm.Description = comma >= 0 ? text.Substring(comma + 1).Trim() : string.Empty;
				alarms.Add(alarm);
			}
			return alarms;
		}

		/// <summary>
		/// One alarm from an AL&lt;n&gt; reply: the limit it passed goes into the field of its type.
		/// </summary>
		public static IOAlarm ParseALAlarmInfoString(string response)
		{
			Dictionary<string, string> values = Values(response);
			IOAlarm alarm = new IOAlarm();
			alarm.IOName = Value(values, "Name");
			alarm.IOLocation = Value(values, "IO");
			DateTime.TryParseExact(Value(values, "Time"), TimeFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out alarm.Timestamp);

			string limit = Value(values, "Limit");
			switch (Value(values, "Type").ToLowerInvariant())
			{
				case "high":		alarm.AnalogHighAlarm = limit;	break;
				case "low":			alarm.AnalogLowAlarm = limit;	break;
				case "meterhigh":	alarm.MeterHighAlarm = limit;	break;
				case "meterlow":	alarm.MeterLowAlarm = limit;	break;
				case "maxperday":	alarm.RelayMaxPerDay = limit;	break;
				case "maxontime":	alarm.RelayMaxOntime = limit;	break;
			}
			return alarm;
		}

		/// <summary>
		/// The activity text of an alarm, from the limit it passed.
		/// </summary>
		public static string InferAlarmActivity(IOAlarm alarm)
		{
			if (alarm.AnalogHighAlarm.Length > 0)
				return "High Alarm (" + alarm.AnalogHighAlarm + ")";
			if (alarm.AnalogLowAlarm.Length > 0)
				return "Low Alarm (" + alarm.AnalogLowAlarm + ")";
			if (alarm.MeterHighAlarm.Length > 0)
				return "High Flow Alarm (" + alarm.MeterHighAlarm + ")";
			if (alarm.MeterLowAlarm.Length > 0)
				return "Low Flow Alarm (" + alarm.MeterLowAlarm + ")";
			if (alarm.RelayMaxPerDay.Length > 0)
				return "Max Starts Per Day (" + alarm.RelayMaxPerDay + ")";
			if (alarm.RelayMaxOntime.Length > 0)
				return "Max On Time (" + alarm.RelayMaxOntime + ")";
			return "Alarm";
		}

		public static List<IOAlarm> ParseAnalogAlarms(string response)
		{
			return ParseSettingLines(response, delegate(IOAlarm a, string high, string low) { a.AnalogHighAlarm = high; a.AnalogLowAlarm = low; });
		}

		public static List<IOAlarm> ParseFlowMeterAlarms(string response)
		{
			return ParseSettingLines(response, delegate(IOAlarm a, string high, string low) { a.MeterHighAlarm = high; a.MeterLowAlarm = low; });
		}

		public static List<IOAlarm> ParseStatusInputAlarms(string response)
		{
			return ParseSettingLines(response, delegate(IOAlarm a, string state, string unused) { });
		}

		public static List<IOAlarm> ParseRelayAlarms(string response)
		{
			return ParseSettingLines(response, delegate(IOAlarm a, string perDay, string onTime) { a.RelayMaxPerDay = perDay; a.RelayMaxOntime = onTime; });
		}
		#endregion

		#region Settings
		public static Parameter ParsePACommand(string response)
		{
			Dictionary<string, string> values = Values(response);
			Parameter parameter = new Parameter();
			parameter.AnalogUnits = Value(values, "Units");
			parameter.MeterUnits = Value(values, "Meter units");
			return parameter;
		}

		public static SWCommandData ParseSWCommand(string response)
		{
			Dictionary<string, string> values = Values(response);
			SWCommandData data = new SWCommandData();
			data.ControlEquation = Value(values, "CE");
			data.TurnOn = Value(values, "US");
			data.TurnOff = Value(values, "UE");
			data.PumpVolume = Value(values, "PI");
			data.PumpTime = Value(values, "PT");
			return data;
		}

		public static string ParseOutSerialNumber(string response)
		{
			return Value(Values(response), "Unit ID");
		}
		#endregion

		#region History
		/// <summary>
		/// A DA reply as a HistoricalDataSchema: one controller row (its serial is left blank for
		/// the UG reply), a ch row per channel keyed by its location, and its hd readings.
		/// </summary>
		public static DataSet ParseDACommand(string response)
		{
			HistoricalDataSchema ds = new HistoricalDataSchema();
			Dictionary<string, string> values = Values(response);
			HistoricalDataSchema.controller_history_cndRow controller = ds.controller_history_cnd.Newcontroller_history_cndRow();
			controller.controller_history_cnd_Id = "0";
			controller.c_i = string.Empty;
			controller.c_n = Value(values, "Name");
			controller.c_m_n = Value(values, "Model");
			controller.metric_units = Value(values, "Metric") == "1" ? "true" : "false";
			ds.controller_history_cnd.Addcontroller_history_cndRow(controller);

			Dictionary<string, string> types = new Dictionary<string, string>();
			foreach (string line in Lines(response))
			{
				if (line.StartsWith("CH "))
				{
					string[] fields = line.Substring(3).Split(',');
					if (fields.Length < 5)
						continue;
					HistoricalDataSchema.chRow ch = ds.ch.NewchRow();
					ch.controller_history_cnd_Id = controller.controller_history_cnd_Id;
					ch.ch_Id = fields[0].Trim();
					ch.chi = fields[0].Trim();
					ch.cht = fields[1].Trim();
					ch.chn = fields[2].Trim();
					ch.chu = fields[3].Trim();
					ch.t_p = fields[4].Trim();
					types[ch.ch_Id] = ch.cht;
					ds.ch.AddchRow(ch);
				}
				else if (line.StartsWith("HD "))
				{
					string[] fields = line.Substring(3).Split(',');
					string type;
					if (fields.Length < 3 || !types.TryGetValue(fields[0].Trim(), out type))
						continue;
					HistoricalDataSchema.hdRow hd = ds.hd.NewhdRow();
					hd.ch_Id = fields[0].Trim();
					hd.dt = fields[1].Trim();
					if (type == "S")
					{
						hd.av = fields[2].Trim();
						hd.lv = fields.Length > 3 ? fields[3].Trim() : fields[2].Trim();
						hd.mv = fields.Length > 4 ? fields[4].Trim() : fields[2].Trim();
					}
					else
					{
						hd.s = fields[2].Trim();
						if (fields.Length > 3)
							hd.t = fields[3].Trim();
					}
					ds.hd.AddhdRow(hd);
				}
			}
			return ds;
		}

		/// <summary>
		/// Turns the DataSet's XML (HistoricalDataSchema.GetXml) into the text of a .txd file: the
		/// typed DataSet's wrapper element goes, an XML declaration comes first.
		/// </summary>
		public static string CleanXmlHistoricalData(string xml)
		{
			xml = xml.Replace("<HistoricalDataSchema xmlns=\"http://tempuri.org/HistoricalDataSchema.xsd\">", "");
			xml = xml.Replace("</HistoricalDataSchema>", "");
			return "<?xml version=\"1.0\" standalone=\"yes\"?>\r\n" + xml.Trim();
		}
		#endregion
	}
}
