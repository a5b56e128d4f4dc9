// Part of the Multiflex controller simulator (a stand-in for the device, see README): the controller's
// state and the commands of its text protocol. Each command line gets its echo, then the data lines;
// the session adds the ">>" prompt. Write commands change the state that the read commands show.
// An empty field leaves a setting unchanged; "!" clears it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace MultiflexSimulator
{
	public class ControllerState
	{
		private static readonly CultureInfo Invariant = CultureInfo.InvariantCulture;
		private static readonly string[] AdminAlarmNames = new string[] {
			"Relay 1-5 Fuse", "Relay 6-10 Fuse", "2.5V Internal", "15V External Supply", "12V Relay Supply", "Power On Fault" };

		private readonly object sync = new object();

		// users: index 0 is the administrator
		private readonly string[] userNames = new string[9];
		private readonly string[] passwords = new string[9];

		// system
		private string serialNumber = "MF10-100245";
		private string firmwareVersion = "4.12";
		private string siteName = "Cooling Tower Site";
		private string controllerName = "Tower 1";
		private bool metric;
		private bool allowLCDLogin = true;
		private bool openAlarmContacts = true;
		private TimeSpan clockOffset = TimeSpan.Zero;
		private DateTime resetToFactory = new DateTime(2025, 3, 1, 8, 0, 0);
		private int watchdogResets;

		private readonly int[] adminAlarmState = new int[6];
		private readonly bool[] adminAlarmRelay = new bool[6];
		private readonly bool[] adminAlarmDialOut = new bool[6];

		private readonly string[] dialNumber = new string[] { "", "", "", "" };
		private readonly int[] dialPagerMessage = new int[] { 999, 999, 999, 999 };
		private readonly int[] dialDelay = new int[] { 15, 15, 15, 15 };
		private readonly bool[] dialPager = new bool[4];

		private string ipAddress = "127.0.0.1";
		private string subnetMask = "255.0.0.0";
		private string gateway = "127.0.0.1";
		private int ringCount = 3;
		private string modemInit = "ATZ";
		private int httpPort = 80;
		private int telnetPort = 23;
		private string macAddress = "00-50-C2-3A-10-5F";
		private bool lockout;

		private readonly List<string> activityLog = new List<string>();
		private readonly List<string> history = new List<string>();

		private readonly SimulatedInput[] inputs = new SimulatedInput[26];
		private readonly SimulatedRelay[] relays = new SimulatedRelay[10];
		private readonly SimulatedLoop[] loops = new SimulatedLoop[8];

		private bool restartRequested;

		/// <summary>
		/// A controller with a typical cooling-tower setup: sensors A-D, a meter on O, a flow switch on P,
		/// relays 1-2 and current loop 1 enabled. The administrator ("admin") logs on with password.
		/// </summary>
		public ControllerState(string password)
		{
			this.userNames[0] = "admin";
			this.passwords[0] = password;
			this.userNames[1] = "operator";
			this.passwords[1] = "operator";
			for (int i = 2; i < 9; i++)
			{
				this.userNames[i] = "";
				this.passwords[i] = "";
			}

			for (int i = 0; i < 26; i++)
			{
				SimulatedInput input = new SimulatedInput((char)('A' + i));
				input.Name = "Input " + input.Letter;
				input.CardType = input.Kind == 'S' ? "Unused" : "Digital Input";
				input.CardId = 10 + i;
				this.inputs[i] = input;
			}
			this.SetupSensor('A', "pH Tower", "pH Sensor", "pH", 2, 7.2, 8.5, 6.5);
			this.SetupSensor('B', "Cond Tower", "Conductivity", "uS", 0, 1500, 3000, 500);
			this.SetupSensor('C', "ORP Tower", "ORP Sensor", "mV", 0, 650, 800, 300);
			this.SetupSensor('D', "Temp Tower", "Temperature", "F", 1, 75.5, 0, 0);
			SimulatedInput meter = this.inputs['O' - 'A'];
			meter.Enabled = true;
			meter.Kind = 'M';
			meter.Name = "Makeup Meter";
			meter.Units = "gal";
			meter.Gain = 10;
			meter.Resolution = 0;
			meter.Compensation = "ContactHead Meter";
			meter.VolumeToday = 1250;
			meter.LoggedVolume = meter.VolumeToday;
			meter.VolumeThisYear = 385000;
			meter.VolumeLastYear = 410500;
			SimulatedInput contact = this.inputs['P' - 'A'];
			contact.Enabled = true;
			contact.Kind = 'C';
			contact.Name = "Flow Switch";
			contact.Closed = true;
			contact.OnTimeTodayMinutes = 480;

			DateTime now = this.Now;
			for (int i = 0; i < 10; i++) this.relays[i] = new SimulatedRelay(i + 1);
			SimulatedRelay bleed = this.relays[0];
			bleed.Enabled = true;
			bleed.Name = "Bleed";
			bleed.ControlEquation = "B";
			bleed.SetpointA = "2000";
			bleed.SetpointB = "1800";
			bleed.SetpointMode = "DR";
			bleed.AlarmPerActuationMinutes = 120;
			bleed.AlarmPerDayMinutes = 600;
			SimulatedRelay biocide = this.relays[1];
			biocide.Enabled = true;
			biocide.Name = "Biocide";
			biocide.EventCycle = 7;
			biocide.TimedEvents.Add(new SimulatedTimedEvent());
			biocide.TimedEvents[0].Id = biocide.NextEventId++;
			biocide.TimedEvents[0].StartDay = 2;
			biocide.TimedEvents[0].Hour = 6;
			biocide.TimedEvents[0].Minute = 30;
			biocide.TimedEvents[0].OnMinutes = 45;

			for (int i = 0; i < 8; i++) this.loops[i] = new SimulatedLoop(i + 11);
			this.loops[0].Enabled = true;
			this.loops[0].Name = "pH Loop";
			this.loops[0].Source = "A";
			this.loops[0].Bearing4mA = 0;
			this.loops[0].Bearing20mA = 14;

			// the controller has been logging for a day before it is first reached
			foreach (SimulatedInput input in this.inputs) input.LastLogged = now.AddDays(-1);
			foreach (SimulatedRelay relay in this.relays) relay.LastLogged = now.AddDays(-1);
			this.Evaluate(now);
		}

		private void SetupSensor(char letter, string name, string cardType, string units, int resolution, double level, double high, double low)
		{
			SimulatedInput sensor = this.inputs[letter - 'A'];
			sensor.Enabled = true;
			sensor.Name = name;
			sensor.CardType = cardType;
			sensor.Units = units;
			sensor.Resolution = resolution;
			sensor.Level = level;
			sensor.HighAlarm = high;
			sensor.LowAlarm = low;
			sensor.AlarmDelayMinutes = 5;
		}

		#region Access for the sessions and for tests

		/// <summary>The controller's clock.</summary>
		public DateTime Now
		{
			get { return DateTime.Now + this.clockOffset; }
		}

		/// <summary>The port the controller reports as its telnet port (CC).</summary>
		public int TelnetPort
		{
			get { lock (this.sync) return this.telnetPort; }
			set { lock (this.sync) this.telnetPort = value; }
		}

		/// <summary>True once a restart (AC field 10) was asked for; the session then closes.</summary>
		public bool TakeRestartRequest()
		{
			lock (this.sync)
			{
				bool requested = this.restartRequested;
				this.restartRequested = false;
				return requested;
			}
		}

		/// <summary>The user whose password this is, or null.</summary>
		public string Logon(string password)
		{
			lock (this.sync)
			{
				for (int i = 0; i < 9; i++)
				{
					if (this.userNames[i].Length > 0 && this.passwords[i].Length > 0 && this.passwords[i] == password)
					{
						this.Log(this.userNames[i], "System", "Telnet logon");
						return this.userNames[i];
					}
				}
				return null;
			}
		}

		/// <summary>Runs f on the state under its lock (for tests and the console).</summary>
		public T Read<T>(Func<ControllerState, T> f)
		{
			lock (this.sync) return f(this);
		}

		/// <summary>Changes the state under its lock, as a process change would (for tests and the console).</summary>
		public void Change(Action<ControllerState> change)
		{
			lock (this.sync)
			{
				change(this);
				this.Evaluate(this.Now);
			}
		}

		public SimulatedInput Input(char letter)
		{
			return this.inputs[char.ToUpperInvariant(letter) - 'A'];
		}

		public SimulatedRelay Relay(int number)
		{
			return this.relays[number - 1];
		}

		public SimulatedLoop Loop(int number)
		{
			return this.loops[number - 11];
		}

		public string SiteName { get { return this.siteName; } }
		public string ControllerName { get { return this.controllerName; } }

		#endregion

		#region Commands

		/// <summary>
		/// Runs one command line for the logged-on user and returns the reply: the echo of the line, then
		/// the data lines, each ending in CR LF.
		/// </summary>
		public string Execute(string line, string user)
		{
			lock (this.sync)
			{
				DateTime now = this.Now;
				this.Evaluate(now);
				string[] f = line.Split(',');
				StringBuilder reply = new StringBuilder();
				reply.Append(line).Append("\r\n");
				string command = f[0].Trim().ToUpperInvariant();
				try
				{
					switch (command)
					{
						case "AT": this.DoAT(f, reply, user); break;
						case "AC": this.DoAC(f, reply, user); break;
						case "AI": this.DoAI(f, reply, user); break;
						case "AA": this.DoAA(f, reply, user); break;
						case "AD": this.DoAD(reply); break;
						case "AE": this.DoAE(f, reply, user); break;
						case "AR": this.DoAR(f, reply, user); break;
						case "CC": this.DoCC(f, reply, user); break;
						case "CM": this.DoCM(f, reply, user); break;
						case "CK": this.DoCK(reply); break;
						case "CS": this.DoCS(reply, now); break;
						case "CL": this.DoCL(f, reply); break;
						case "IC": this.DoIC(f, reply, user); break;
						case "ID": this.DoID(f, reply, now); break;
						case "IA": this.DoIA(f, reply, user); break;
						case "IL": this.DoIL(f, reply, user); break;
						case "OC": this.DoOC(f, reply, user); break;
						case "OD": this.DoOD(f, reply, user, now); break;
						case "OS": this.DoOS(f, reply, user); break;
						case "OA": this.DoOA(f, reply, user, now); break;
						case "OF": this.DoOF(f, reply, user); break;
						case "OV": this.DoOV(f, reply, user); break;
						case "OE": this.DoOE(f, reply, user); break;
						default: reply.Append("!Invalid Command\r\n"); break;
					}
				}
				catch (Exception ex)
				{
					if (ex is FormatException || ex is IndexOutOfRangeException || ex is ArgumentException || ex is OverflowException)
						reply.Append("!Invalid Command\r\n");
					else
						throw;
				}
				this.Evaluate(now);
				return reply.ToString();
			}
		}

		private static string Field(string[] f, int i)
		{
			return i < f.Length ? f[i].Trim() : "";
		}

		/// <summary>Applies a written field: "" keeps the value, "!" clears it.</summary>
		private static string Apply(string[] f, int i, string current)
		{
			string value = Field(f, i);
			if (value.Length == 0) return current;
			return value == "!" ? "" : value;
		}

		private static double ApplyNumber(string[] f, int i, double current)
		{
			string value = Field(f, i);
			if (value.Length == 0 || value == "!") return current;
			return double.Parse(value, Invariant);
		}

		private static bool ApplyFlag(string[] f, int i, bool current)
		{
			string value = Field(f, i);
			if (value.Length == 0 || value == "!") return current;
			return value == "1";
		}

		private static string N(double value)
		{
			return value.ToString("0.######", Invariant);
		}

		private static string B(bool value)
		{
			return value ? "1" : "0";
		}

		private SimulatedInput InputField(string[] f, int i)
		{
			string letter = Field(f, i).ToUpperInvariant();
			if (letter.Length != 1 || letter[0] < 'A' || letter[0] > 'Z') throw new FormatException("input letter");
			return this.inputs[letter[0] - 'A'];
		}

		private void Log(string user, string ioName, string activity)
		{
			// The device logs the user's index (0 administrator .. 8), which the program names from its user list.
			int index = user == null ? -1 : Array.IndexOf(this.userNames, user);
			this.activityLog.Add((index < 0 ? "LCD" : index.ToString()) + "," + ioName + "," + this.Now.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + "," + activity);
			if (this.activityLog.Count > 50) this.activityLog.RemoveAt(0);
		}

		private void DoAT(string[] f, StringBuilder reply, string user)
		{
			if (f.Length > 1 && Field(f, 1).Length > 0)
			{
				DateTime clock = DateTime.Parse(Field(f, 1) + " " + Field(f, 2), Invariant);
				this.clockOffset = clock - DateTime.Now;
				this.Log(user, "System", "Clock set");
			}
			DateTime now = this.Now;
			reply.Append("AT," + now.ToString("yyyy-MM-dd", Invariant) + "," + now.ToString("HH:mm:ss", Invariant) + "," + now.ToString("ddd", Invariant) + "\r\n");
		}

		private void DoAC(string[] f, StringBuilder reply, string user)
		{
			if (f.Length > 1)
			{
				this.siteName = Apply(f, 2, this.siteName);
				this.controllerName = Apply(f, 3, this.controllerName);
				this.metric = ApplyFlag(f, 5, this.metric);
				this.allowLCDLogin = ApplyFlag(f, 6, this.allowLCDLogin);
				this.openAlarmContacts = ApplyFlag(f, 7, this.openAlarmContacts);
				if (Field(f, 10) == "1")
				{
					this.restartRequested = true;
					this.watchdogResets++;
					reply.Append("! Controller restarting\r\n");
					return;
				}
				this.Log(user, "System", "Configuration changed");
			}
			reply.Append("AC,," + this.siteName + "," + this.controllerName + ",," + B(this.metric) + "," + B(this.allowLCDLogin) + "," + B(this.openAlarmContacts) + ",0,0,0\r\n");
		}

		private void DoAI(string[] f, StringBuilder reply, string user)
		{
			if (f.Length > 1)
			{
				int index = Array.IndexOf(this.userNames, Field(f, 1));
				if (index < 0 || Field(f, 2).Length == 0 || Field(f, 2) != Field(f, 3))
				{
					reply.Append("! Password unchanged\r\n");
					return;
				}
				this.passwords[index] = Field(f, 2);
				this.Log(user, "System", "Password changed");
			}
			// every user, with the password shown only on the logged-on user's line
			for (int i = 0; i < 9; i++)
				reply.Append(i + "," + this.userNames[i] + "," + (this.userNames[i] == user ? this.passwords[i] : "") + "\r\n");
		}

		private void DoAA(string[] f, StringBuilder reply, string user)
		{
			int index = int.Parse(Field(f, 1), Invariant);
			if (index < 0 || index > 5) throw new FormatException("alarm index");
			if (f.Length > 2)
			{
				this.adminAlarmRelay[index] = ApplyFlag(f, 4, this.adminAlarmRelay[index]);
				this.adminAlarmDialOut[index] = ApplyFlag(f, 5, this.adminAlarmDialOut[index]);
				if (Field(f, 6) == "1") this.adminAlarmState[index] &= ~0x2;
				this.Log(user, AdminAlarmNames[index], "Alarm settings changed");
			}
			reply.Append("AA," + index + "," + this.adminAlarmState[index] + ",1," + B(this.adminAlarmRelay[index]) + "," + B(this.adminAlarmDialOut[index]) + "\r\n");
		}

		private void DoAD(StringBuilder reply)
		{
			string[] values = new string[] {
				"Serial Number," + this.serialNumber,
				"Firmware Version," + this.firmwareVersion,
				"AC Current," + N(0.42),
				"Relay 1-5 Fuse," + ((this.adminAlarmState[0] & 0x2) != 0 ? "FAIL" : "OK"),
				"Relay 6-10 Fuse," + ((this.adminAlarmState[1] & 0x2) != 0 ? "FAIL" : "OK"),
				"Alarm Contacts," + (this.AnyAlarm(this.Now) && this.openAlarmContacts ? "OPEN" : "CLOSED"),
				"Relays and Digital Inputs,OK",
				"Watchdog Resets," + this.watchdogResets,
				"Reset to Factory," + this.resetToFactory.ToString("yyyy-MM-dd HH:mm:ss", Invariant),
				"Reserved,",
				"Internal 2.5V," + N(2.49),
				"External 15V," + N(15.1),
				"Relay Supply 12V," + N(12.2),
				"Ethernet,YES",
				"Feed Verify,YES"
			};
			for (int i = 0; i < values.Length; i++) reply.Append(i + "," + values[i] + "\r\n");
		}

		private void DoAE(string[] f, StringBuilder reply, string user)
		{
			string letter = Field(f, 1);
			if (letter.Length > 0)
			{
				SimulatedInput input = this.InputField(f, 1);
				input.Enabled = true;
				if (input.Kind == 'S' && input.CardType == "Unused") input.CardType = "4-20mA Input";
				this.Log(user, input.Name, "I/O enabled");
			}
			else
			{
				int index = int.Parse(Field(f, 2), Invariant);
				if (index < 10) this.relays[index].Enabled = true;
				else this.loops[index - 10].Enabled = true;
				this.Log(user, "Output " + (index + 1), "I/O enabled");
			}
			reply.Append("! F2:I/O enabled\r\n");
		}

		private bool AnyAlarm(DateTime now)
		{
			foreach (SimulatedInput input in this.inputs) if (input.AlarmCondition && !input.AlarmAcknowledged) return true;
			foreach (SimulatedRelay relay in this.relays) if (relay.AlarmCondition(now) && !relay.AlarmAcknowledged) return true;
			foreach (int state in this.adminAlarmState) if ((state & 0x2) != 0) return true;
			return false;
		}

		private void DoAR(string[] f, StringBuilder reply, string user)
		{
			DateTime now = this.Now;
			if (Field(f, 1) == "1")
			{
				foreach (SimulatedInput input in this.inputs) if (input.AlarmCondition) input.AlarmAcknowledged = true;
				foreach (SimulatedRelay relay in this.relays) if (relay.AlarmCondition(now)) relay.AlarmAcknowledged = true;
				for (int i = 0; i < 6; i++) this.adminAlarmState[i] &= ~0x2;
				this.Log(user, "System", "Alarms reset");
				reply.Append("! Alarms Cleared\r\n");
				return;
			}
			int count = 0;
			foreach (SimulatedInput input in this.inputs)
			{
				if (input.AlarmCondition && !input.AlarmAcknowledged)
					reply.Append(++count + "," + input.Name + "," + input.AlarmSince.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + "," + (input.Value > input.HighAlarm ? "High Alarm" : "Low Alarm") + "\r\n");
			}
			foreach (SimulatedRelay relay in this.relays)
			{
				if (relay.AlarmCondition(now) && !relay.AlarmAcknowledged)
					reply.Append(++count + "," + relay.Name + "," + relay.OnSince.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + ",On Time Alarm\r\n");
			}
			for (int i = 0; i < 6; i++)
			{
				if ((this.adminAlarmState[i] & 0x2) != 0)
					reply.Append(++count + "," + AdminAlarmNames[i] + "," + now.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + ",System Alarm\r\n");
			}
			if (count == 0) reply.Append("0,No Active Alarms\r\n");
		}

		private void DoCC(string[] f, StringBuilder reply, string user)
		{
			if (f.Length > 1)
			{
				// written layout: ring count, init string, ..., lockout in field 11; the address stays
				this.ringCount = (int)ApplyNumber(f, 1, this.ringCount);
				this.modemInit = Apply(f, 2, this.modemInit);
				this.lockout = ApplyFlag(f, 11, this.lockout);
				this.Log(user, "System", "Communications changed");
			}
			reply.Append("CC," + this.ipAddress + "," + this.subnetMask + "," + this.gateway + ",," + this.ringCount + "," + this.modemInit + ",," +
				this.httpPort + "," + this.telnetPort + "," + this.macAddress + "," + B(this.lockout) + "\r\n");
		}

		private void DoCM(string[] f, StringBuilder reply, string user)
		{
			int d = int.Parse(Field(f, 1), Invariant);
			if (d < 0 || d > 3) throw new FormatException("dialer");
			if (f.Length > 2)
			{
				// a lone space or "!" clears the number
				string number = f[2];
				if (number == " " || number.Trim() == "!") this.dialNumber[d] = "";
				else if (number.Trim().Length > 0) this.dialNumber[d] = number.Trim();
				this.dialPagerMessage[d] = (int)ApplyNumber(f, 3, this.dialPagerMessage[d]);
				this.dialDelay[d] = (int)ApplyNumber(f, 4, this.dialDelay[d]);
				this.dialPager[d] = ApplyFlag(f, 5, this.dialPager[d]);
				this.Log(user, "Dial Out " + (d + 1), "Dial out changed");
			}
			reply.Append("CM," + d + "," + this.dialNumber[d] + "," + this.dialPagerMessage[d] + "," + this.dialDelay[d] + "," + B(this.dialPager[d]) + "\r\n");
		}

		private void DoCK(StringBuilder reply)
		{
			foreach (string entry in this.activityLog) reply.Append(entry).Append("\r\n");
		}

		private void DoCS(StringBuilder reply, DateTime now)
		{
			foreach (SimulatedInput input in this.inputs)
			{
				if (!input.Enabled) continue;
				input.Sample();
				int status = 0x1 | (this.InputAlarmed(input) ? 0x2 : 0) | (input.AlarmRelay ? 0x10 : 0) | (input.Manual ? 0x80 : 0);
				switch (input.Kind)
				{
					case 'S':
						reply.Append(input.Letter + "," + status + ",0," + N(input.Value) + "\r\n");
						break;
					case 'M':
						reply.Append(input.Letter + "M," + status + ",0," + N(input.VolumeToday) + "\r\n");
						break;
					default:
						reply.Append(input.Letter + "C," + status + "," + (input.Closed ? 0x20 : 0) + "," + N(Math.Round(input.OnTimeTodayMinutes)) + "\r\n");
						break;
				}
			}
			foreach (SimulatedRelay relay in this.relays)
			{
				if (!relay.Enabled) continue;
				int status = 0x1 | (this.RelayAlarmed(relay, now) ? 0x2 : 0) | (relay.TimedEvents.Count > 0 ? 0x4 : 0);
				int control = (relay.On ? 0x1 : 0) | (this.Interlocked(relay.Interlock) ? 0x2 : 0) | (relay.VariableCycles ? 0x8 : 0);
				reply.Append((relay.Number - 1) + "," + status + "," + control + ",0," + N(relay.ControlValue) + ",0," +
					((int)(relay.OnThisActuationMinutes(now) * 60)) + "\r\n");
			}
			foreach (SimulatedLoop loop in this.loops)
			{
				if (!loop.Enabled) continue;
				reply.Append((loop.Number - 11) + "I," + (0x1 | (loop.Auto ? 0 : 0x80)) + ",0," + N(Math.Round(this.LoopMilliamps(loop), 2)) + "\r\n");
			}
		}

		private void DoCL(string[] f, StringBuilder reply)
		{
			DateTime start = DateTime.Parse(Field(f, 1), Invariant);
			DateTime end = DateTime.Parse(Field(f, 2), Invariant);
			StringBuilder xml = new StringBuilder();
			xml.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n<controller_history_cnd>");
			xml.Append("<c_m_n>Multiflex M10</c_m_n><c_i>" + this.serialNumber + "</c_i><c_n>" + Xml(this.controllerName) + "</c_n><metric_units>" + B(this.metric) + "</metric_units>\r\n");
			foreach (SimulatedInput input in this.inputs)
			{
				if (!input.Enabled) continue;
				xml.Append("<ch><chi>" + input.Letter + "</chi><chn>" + Xml(input.Name) + "</chn><chu>" + Xml(input.Units) + "</chu><chua>" + N(input.HighAlarm) +
					"</chua><chla>" + N(input.LowAlarm) + "</chla><t_p>" + N(input.LogPeriodMinutes) + "</t_p><chus>0</chus><chls>0</chls><cht>" + input.Kind +
					"</cht><chc></chc>\r\n");
				this.AppendHistory(xml, input.Letter + ",", start, end);
				xml.Append("</ch>\r\n");
			}
			foreach (SimulatedRelay relay in this.relays)
			{
				if (!relay.Enabled) continue;
				xml.Append("<ch><chi>" + (relay.Number - 1) + "</chi><chn>" + Xml(relay.Name) + "</chn><chu>min</chu><t_p>" + N(relay.LogPeriodMinutes) + "</t_p><chus>" +
					Xml(relay.SetpointA) + "</chus><chls>" + Xml(relay.SetpointB) + "</chls><cht>R</cht><chc>" + Xml(relay.ControlEquation) + "</chc>\r\n");
				this.AppendHistory(xml, (relay.Number - 1) + ",", start, end);
				xml.Append("</ch>\r\n");
			}
			xml.Append("</controller_history_cnd>\r\n");
			reply.Append(xml.ToString());
		}

		/// <summary>The logged records of one channel (prefix "A," or a relay's "0,") within the span: a sensor's average,
		/// maximum and minimum, a meter's volume today (t) and since the last log (s), a contact's or relay's seconds on (s).</summary>
		private void AppendHistory(StringBuilder xml, string prefix, DateTime start, DateTime end)
		{
			foreach (string record in this.history)
			{
				if (!record.StartsWith(prefix)) continue;
				string[] r = record.Split(',');
				DateTime stamp = DateTime.Parse(r[1], Invariant);
				if (stamp < start || stamp >= end) continue;
				xml.Append("<hd><dt>" + r[1] + "</dt><av>" + r[2] + "</av><mv>" + r[3] + "</mv><lv>" + r[4] + "</lv><t>" + r[5] + "</t><s>" + r[6] + "</s></hd>\r\n");
			}
		}

		private static string Xml(string text)
		{
			return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
		}

		#endregion

		#region Inputs

		private static readonly Dictionary<string, string> SensorCompensationCodes = new Dictionary<string, string> {
			{ "TH", "Thermal Compen." }, { "TC", "Thermal Compen." }, { "CR", "Corrosion Rate" }, { "RV", "Rate-to-Volume" },
			{ "ME", "Manual Entry" }, { "CV", "Calculated Value" }, { "IN", "Inventory" } };
		private static readonly Dictionary<string, string> MeterCompensationCodes = new Dictionary<string, string> {
			{ "CH", "ContactHead Meter" }, { "TU", "Turbine Meter" } };

		private void DoIC(string[] f, StringBuilder reply, string user)
		{
			SimulatedInput input = this.InputField(f, 1);
			if (f.Length > 2)
			{
				if (Field(f, 11) == "1")
				{
					input.Enabled = false;
					this.Log(user, input.Name, "Input disabled");
					reply.Append("! Input Disabled\r\n");
					return;
				}
				string kind = Field(f, 2).ToUpperInvariant();
				if (kind.Length > 0)
				{
					if (input.Letter <= 'N' ? kind != "S" : (kind != "M" && kind != "C")) throw new FormatException("input type");
					input.Kind = kind[0];
				}
				input.Name = Apply(f, 3, input.Name);
				if (input.Kind != 'C')
				{
					input.Gain = ApplyNumber(f, 4, input.Gain);
					input.Units = Apply(f, 6, input.Units);
					input.Resolution = (int)ApplyNumber(f, 7, input.Resolution);
				}
				string code = Field(f, 8).ToUpperInvariant();
				if (input.Kind == 'S')
				{
					if (code == "ME")
					{
						input.Manual = true;
						input.ManualValue = ApplyNumber(f, 5, input.ManualValue);
					}
					else
					{
						if (code.Length > 0) input.Manual = false;
						input.Offset = ApplyNumber(f, 5, input.Offset);
					}
					if (code == "!") input.Compensation = "";
					else if (SensorCompensationCodes.ContainsKey(code)) input.Compensation = SensorCompensationCodes[code];
					if (code.Length > 0)
					{
						input.CompensationParameter1 = Apply(f, 9, "");
						input.CompensationParameter2 = Apply(f, 10, "");
						// rate-to-volume time units: S (or H) hours, M minutes
						if (code == "RV" && input.CompensationParameter2 == "H") input.CompensationParameter2 = "S";
					}
					if (Field(f, 12).Length > 0 && Field(f, 12) != "!") input.ManualValue = double.Parse(Field(f, 12), Invariant);
				}
				else if (input.Kind == 'M' && MeterCompensationCodes.ContainsKey(code))
				{
					input.Compensation = MeterCompensationCodes[code];
				}
				input.LogPeriodMinutes = ApplyNumber(f, 13, input.LogPeriodMinutes);
				this.Log(user, input.Name, "Input configured");
			}
			if (input.Kind == 'C')
			{
				reply.Append("IC," + input.Letter + ",C," + input.Name + ",,,,,,,,0," + input.CardType + "," + N(input.LogPeriodMinutes) + "\r\n");
			}
			else
			{
				reply.Append("IC," + input.Letter + "," + input.Kind + "," + input.Name + "," + N(input.Gain) + "," + N(input.Offset) + "," + input.Units + "," +
					input.Resolution + "," + input.Compensation + "," + input.CompensationParameter1 + "," + input.CompensationParameter2 + ",0," +
					input.CardType + "," + N(input.LogPeriodMinutes) + "\r\n");
			}
		}

		private bool InputAlarmed(SimulatedInput input)
		{
			return input.AlarmCondition && !input.AlarmAcknowledged;
		}

		private void DoID(string[] f, StringBuilder reply, DateTime now)
		{
			SimulatedInput input = this.InputField(f, 1);
			input.Sample();
			string state = this.InputAlarmed(input) ? (input.Value > input.HighAlarm ? "High Alarm" : "Low Alarm") : "Normal";
			switch (input.Kind)
			{
				case 'S':
					double average = input.PeriodSamples > 0 ? input.PeriodSum / input.PeriodSamples : input.Value;
					reply.Append("0,Name," + input.Name + "\r\n");
					reply.Append("1,Card Type," + input.CardType + "\r\n");
					reply.Append("2,State," + state + "\r\n");
					reply.Append("3,Value," + N(input.Value) + "\r\n");
					reply.Append("4,Period Maximum," + N(input.PeriodMax) + "\r\n");
					reply.Append("5,Period Minimum," + N(input.PeriodMin) + "\r\n");
					reply.Append("6,Period Average," + N(Math.Round(average, 4)) + "\r\n");
					reply.Append("7,Samples," + input.PeriodSamples + "\r\n");
					reply.Append("8,Current Period," + N(Math.Floor((now - input.LastLogged).TotalMinutes)) + "\r\n");
					reply.Append("9,Log Period," + N(input.LogPeriodMinutes) + "\r\n");
					if (input.Compensation == "Corrosion Rate")
					{
						reply.Append("11,Anodic," + N(input.Value * 0.5) + "\r\n");
						reply.Append("12,Cathodic," + N(input.Value * 0.5) + "\r\n");
						reply.Append("13,Pitting,0\r\n");
					}
					reply.Append("14,Measured Level," + N(input.Level) + "\r\n");
					reply.Append("15,Gain," + N(input.Gain) + "\r\n");
					reply.Append("16,Default Gain," + N(input.DefaultGain) + "\r\n");
					reply.Append("17,Offset," + N(input.Offset) + "\r\n");
					reply.Append("18,Default Offset," + N(input.DefaultOffset) + "\r\n");
					reply.Append("19,Card ID," + input.CardId + "\r\n");
					break;
				case 'M':
					reply.Append("0,Name," + input.Name + "\r\n");
					reply.Append("1,Card Type," + input.CardType + "\r\n");
					reply.Append("2,State," + state + "\r\n");
					reply.Append("3,Volume Today," + N(input.VolumeToday) + "\r\n");
					reply.Append("5,Volume This Year," + N(input.VolumeThisYear) + "\r\n");
					reply.Append("6,Volume Last Year," + N(input.VolumeLastYear) + "\r\n");
					break;
				default:
					reply.Append("0,Name," + input.Name + "\r\n");
					reply.Append("1,Card Type," + input.CardType + "\r\n");
					reply.Append("2,State," + (input.Closed ? "On" : "Off") + "\r\n");
					reply.Append("3,Time On Today," + N(Math.Round(input.OnTimeTodayMinutes)) + "\r\n");
					break;
			}
		}

		private void DoIA(string[] f, StringBuilder reply, string user)
		{
			SimulatedInput input = this.InputField(f, 1);
			if (f.Length > 2)
			{
				if (Field(f, 7) == "1")
				{
					input.AlarmAcknowledged = input.AlarmCondition;
					this.Log(user, input.Name, "Alarm cleared");
					reply.Append("! Alarms Cleared\r\n");
					return;
				}
				if (input.Kind == 'C')
				{
					input.OnTimeAlarmMinutes = ApplyNumber(f, 2, input.OnTimeAlarmMinutes);
					input.OffTimeAlarmMinutes = ApplyNumber(f, 3, input.OffTimeAlarmMinutes);
				}
				else
				{
					input.HighAlarm = ApplyNumber(f, 2, input.HighAlarm);
					input.LowAlarm = ApplyNumber(f, 3, input.LowAlarm);
				}
				input.AlarmDelayMinutes = ApplyNumber(f, 4, input.AlarmDelayMinutes);
				input.AlarmRelay = ApplyFlag(f, 5, input.AlarmRelay);
				input.DialOut = ApplyFlag(f, 6, input.DialOut);
				this.Log(user, input.Name, "Alarm settings changed");
			}
			if (input.Kind == 'C')
				reply.Append("IA," + input.Letter + "," + N(input.OnTimeAlarmMinutes) + "," + N(input.OffTimeAlarmMinutes) + "," + N(input.AlarmDelayMinutes) + "," + B(input.AlarmRelay) + "," + B(input.DialOut) + "\r\n");
			else
				reply.Append("IA," + input.Letter + "," + N(input.HighAlarm) + "," + N(input.LowAlarm) + "," + N(input.AlarmDelayMinutes) + "," + B(input.AlarmRelay) + "," + B(input.DialOut) + "\r\n");
		}

		/// <summary>IL: calibrate a sensor to a known value (one point), reset it to the factory calibration, or prepare a 4-20 mA input.</summary>
		private void DoIL(string[] f, StringBuilder reply, string user)
		{
			SimulatedInput input = this.InputField(f, 1);
			if (input.Kind != 'S') throw new FormatException("not a sensor");
			if (Field(f, 4) == "1")
			{
				input.Gain = input.DefaultGain;
				input.Offset = input.DefaultOffset;
				this.Log(user, input.Name, "Calibration reset");
				reply.Append("! Input reset to factory calibration\r\n");
				return;
			}
			if (Field(f, 7) == "1")
			{
				reply.Append("! Ready to calibrate\r\n");
				return;
			}
			double target = double.Parse(Field(f, 2), Invariant);
			double offset = target - input.Level * input.Gain;
			// a calibration that moves the reading by more than half its span is refused unless overridden
			double span = Math.Max(Math.Abs(input.Level * input.Gain), 1);
			bool outOfRange = Math.Abs(offset - input.Offset) > span * 0.5;
			if (outOfRange && Field(f, 5) != "1")
			{
				reply.Append("! Calibration failed: not calibrated\r\n");
				return;
			}
			input.Offset = offset;
			this.Log(user, input.Name, "Calibrated");
			reply.Append(outOfRange ? "! Override: Calibrated\r\n" : "! Calibrated\r\n");
		}

		#endregion

		#region Outputs

		/// <summary>Output number n: 1-10 relays, 11-18 current loops.</summary>
		private int OutputNumber(string[] f)
		{
			int n = int.Parse(Field(f, 1), Invariant);
			if (n < 1 || n > 18) throw new FormatException("output number");
			return n;
		}

		private SimulatedRelay RelayField(string[] f)
		{
			int n = this.OutputNumber(f);
			if (n > 10) throw new FormatException("not a relay");
			return this.relays[n - 1];
		}

		private void DoOC(string[] f, StringBuilder reply, string user)
		{
			int n = this.OutputNumber(f);
			if (n <= 10)
			{
				SimulatedRelay relay = this.relays[n - 1];
				if (f.Length > 2)
				{
					relay.ControlEquation = Apply(f, 2, relay.ControlEquation);
					relay.SetpointA = Apply(f, 3, relay.SetpointA);
					relay.SetpointB = Apply(f, 4, relay.SetpointB);
					relay.Interlock = Apply(f, 5, relay.Interlock);
					relay.Blocking = Apply(f, 6, relay.Blocking);
					relay.SetpointMode = Apply(f, 7, relay.SetpointMode);
					string special = Field(f, 8);
					if (special == "!")
					{
						relay.Special = "";
						relay.SpecialParameters = new string[] { "", "", "", "", "" };
					}
					else if (special.Length > 0)
					{
						relay.Special = special;
						for (int i = 0; i < 5; i++) relay.SpecialParameters[i] = Apply(f, 9 + i, "");
					}
					relay.VariableCycles = ApplyFlag(f, 14, relay.VariableCycles);
					relay.FeedVerify = ApplyFlag(f, 15, relay.FeedVerify);
					this.Log(user, relay.Name, "Relay configured");
				}
				reply.Append("OC," + n + "," + relay.ControlEquation + "," + relay.SetpointA + "," + relay.SetpointB + "," + relay.Interlock + "," +
					relay.Blocking + "," + relay.SetpointMode + "," + relay.Special + "," + string.Join(",", relay.SpecialParameters) + "," +
					B(relay.VariableCycles) + "," + B(relay.FeedVerify) + "\r\n");
			}
			else
			{
				SimulatedLoop loop = this.loops[n - 11];
				if (f.Length > 2)
				{
					loop.Source = Apply(f, 2, loop.Source);
					loop.Bearing4mA = ApplyNumber(f, 3, loop.Bearing4mA);
					loop.Bearing20mA = ApplyNumber(f, 4, loop.Bearing20mA);
					loop.Interlock = Apply(f, 5, loop.Interlock);
					if (Field(f, 6) == "1") loop.Auto = !loop.Auto;
					if (Field(f, 7).Length > 0 && Field(f, 7) != "!")
					{
						loop.ManualPercent = double.Parse(Field(f, 7), Invariant);
						loop.Auto = false;
					}
					this.Log(user, loop.Name, "Current loop configured");
				}
				reply.Append("OC," + n + "," + loop.Source + "," + N(loop.Bearing4mA) + "," + N(loop.Bearing20mA) + "," + loop.Interlock + ",," +
					(loop.Auto ? "" : N(loop.ManualPercent)) + "\r\n");
			}
		}

		private static readonly Dictionary<string, string> SpecialNames = new Dictionary<string, string> {
			{ "HT", "Holding Time" }, { "BF", "Bleed & Feed" }, { "BT", "Bleed then Feed" }, { "PL", "Prebleed-Lockout" },
			{ "TC", "Timed Cycling" }, { "TM", "Time Modulation" }, { "CS", "Captured Sample" }, { "PT", "Percentage Time" } };

		private void DoOD(string[] f, StringBuilder reply, string user, DateTime now)
		{
			int n = this.OutputNumber(f);
			if (n <= 10)
			{
				SimulatedRelay relay = this.relays[n - 1];
				if (Field(f, 2).Length > 0)
				{
					// prime: run the relay for the minutes given
					relay.PrimeUntil = now.AddMinutes(double.Parse(Field(f, 2), Invariant));
					relay.Switch(true, now);
					this.Log(user, relay.Name, "Primed");
					reply.Append("! Relay primed\r\n");
					return;
				}
				reply.Append("0,Relay State," + (relay.On ? "ON" : "OFF") + "\r\n");
				reply.Append("1,Control Value,," + N(relay.ControlValue) + "\r\n");
				reply.Append("2,Setpoint A," + relay.SetpointA + "\r\n");
				reply.Append("3,Setpoint B," + relay.SetpointB + "\r\n");
				reply.Append("4,Volume at Last Feed,0\r\n");
				reply.Append("5,Control Type," + (relay.ControlEquation.Length > 0 ? "Setpoint" : (relay.TimedEvents.Count > 0 ? "Timed Events" : "Manual")) + "\r\n");
				reply.Append("6," + relay.EventCycle + " Day Event Cycle,,Current day " + relay.CurrentDayInCycle + "\r\n");
				reply.Append("7,minutes ON today," + N(Math.Round(relay.OnTodayMinutes(now), 1)) + "\r\n");
				reply.Append("8,ON this actuation," + N(Math.Round(relay.OnThisActuationMinutes(now), 1)) + "\r\n");
				reply.Append("9,Time Owed,0\r\n");
				if (SpecialNames.ContainsKey(relay.Special))
					reply.Append("10," + SpecialNames[relay.Special] + "," + (relay.Special == "HT" ? "0" : (relay.On ? "ON" : "OFF")) + ",0\r\n");
				string method = "";
				if (relay.FeedVerify)
				{
					switch (relay.FeedVerifySettings[3])
					{
						case "F": method = "Fixed Cycles"; break;
						case "C": method = "Bleed Cycles"; break;
						case "V": method = "Meter Cycles"; break;
						default: method = "Offline"; break;
					}
				}
				reply.Append("12,PPM Method," + method + "\r\n");
			}
			else
			{
				SimulatedLoop loop = this.loops[n - 11];
				reply.Append("0,Mode," + (loop.Auto ? "Set to Auto" : "Set to Manual") + "\r\n");
				reply.Append("1,Output,," + N(Math.Round(this.LoopMilliamps(loop), 2)) + "\r\n");
				if (loop.Source.Length == 1 && loop.Source[0] >= 'A' && loop.Source[0] <= 'N')
					reply.Append("14,Controlled By," + loop.Source + "\r\n");
			}
		}

		private void DoOS(string[] f, StringBuilder reply, string user)
		{
			int n = this.OutputNumber(f);
			if (f.Length > 2)
			{
				if (Field(f, 5) == "1")
				{
					if (n <= 10) this.relays[n - 1].Enabled = false;
					else this.loops[n - 11].Enabled = false;
					this.Log(user, "Output " + n, "Output disabled");
					reply.Append("! Output Disabled\r\n");
					return;
				}
			}
			if (n <= 10)
			{
				SimulatedRelay relay = this.relays[n - 1];
				if (f.Length > 2)
				{
					relay.Name = Apply(f, 2, relay.Name);
					relay.LogPeriodMinutes = ApplyNumber(f, 3, relay.LogPeriodMinutes);
					int cycle = (int)ApplyNumber(f, 4, relay.EventCycle);
					if (cycle != 1 && cycle != 7 && cycle != 28) throw new FormatException("event cycle");
					relay.EventCycle = cycle;
					if (relay.CurrentDayInCycle > cycle) relay.CurrentDayInCycle = 1;
					this.Log(user, relay.Name, "Relay setup changed");
				}
				reply.Append("OS," + n + "," + relay.Name + "," + N(relay.LogPeriodMinutes) + "," + relay.EventCycle + "\r\n");
			}
			else
			{
				SimulatedLoop loop = this.loops[n - 11];
				if (f.Length > 2)
				{
					loop.Name = Apply(f, 2, loop.Name);
					loop.OffsetTrim = ApplyNumber(f, 3, loop.OffsetTrim);
					loop.SpanTrim = ApplyNumber(f, 4, loop.SpanTrim);
					this.Log(user, loop.Name, "Current loop setup changed");
				}
				reply.Append("OS," + n + "," + loop.Name + "," + N(loop.OffsetTrim) + "," + N(loop.SpanTrim) + "\r\n");
			}
		}

		private bool RelayAlarmed(SimulatedRelay relay, DateTime now)
		{
			return relay.AlarmCondition(now) && !relay.AlarmAcknowledged;
		}

		private void DoOA(string[] f, StringBuilder reply, string user, DateTime now)
		{
			SimulatedRelay relay = this.RelayField(f);
			if (f.Length > 2)
			{
				if (Field(f, 5) == "1")
				{
					relay.AlarmAcknowledged = relay.AlarmCondition(now);
					this.Log(user, relay.Name, "Alarm cleared");
					reply.Append("! Alarms Cleared\r\n");
					return;
				}
				relay.AlarmPerActuationMinutes = ApplyNumber(f, 2, relay.AlarmPerActuationMinutes);
				relay.AlarmPerDayMinutes = ApplyNumber(f, 3, relay.AlarmPerDayMinutes);
				relay.TurnOffWhenAlarmed = ApplyFlag(f, 4, relay.TurnOffWhenAlarmed);
				relay.AlarmRelay = ApplyFlag(f, 6, relay.AlarmRelay);
				relay.DialOut = ApplyFlag(f, 7, relay.DialOut);
				this.Log(user, relay.Name, "Alarm settings changed");
			}
			if (this.RelayAlarmed(relay, now)) reply.Append("! Alarmed\r\n");
			reply.Append("OA," + relay.Number + "," + N(relay.AlarmPerActuationMinutes) + "," + N(relay.AlarmPerDayMinutes) + "," + B(relay.TurnOffWhenAlarmed) + ",," +
				B(relay.AlarmRelay) + "," + B(relay.DialOut) + "\r\n");
		}

		private void DoOF(string[] f, StringBuilder reply, string user)
		{
			SimulatedRelay relay = this.RelayField(f);
			if (f.Length > 2)
			{
				for (int i = 0; i < 6; i++) relay.FeedVerifySettings[i] = Apply(f, 2 + i, relay.FeedVerifySettings[i]);
				this.Log(user, relay.Name, "Feed verify changed");
			}
			reply.Append("OF," + relay.Number + "," + string.Join(",", relay.FeedVerifySettings) + "\r\n");
		}

		private void DoOV(string[] f, StringBuilder reply, string user)
		{
			SimulatedRelay relay = this.RelayField(f);
			if (f.Length > 2)
			{
				for (int i = 0; i < 7; i++) relay.VariableCycleSettings[i] = Apply(f, 2 + i, relay.VariableCycleSettings[i]);
				this.Log(user, relay.Name, "Variable cycles changed");
			}
			reply.Append("OV," + relay.Number + "," + string.Join(",", relay.VariableCycleSettings) + "\r\n");
		}

		/// <summary>OE: list, add (A), edit (E), delete (D) or delete all (R) timed events; the reply lists them.</summary>
		private void DoOE(string[] f, StringBuilder reply, string user)
		{
			SimulatedRelay relay = this.RelayField(f);
			string action = Field(f, 2).ToUpperInvariant();
			if (action == "A" || action == "E")
			{
				SimulatedTimedEvent timedEvent;
				if (action == "A")
				{
					timedEvent = new SimulatedTimedEvent();
					timedEvent.Id = relay.NextEventId++;
					relay.TimedEvents.Add(timedEvent);
				}
				else
				{
					int id = int.Parse(Field(f, 3), Invariant);
					timedEvent = relay.TimedEvents.Find(delegate(SimulatedTimedEvent e) { return e.Id == id; });
					if (timedEvent == null) throw new FormatException("no such event");
				}
				timedEvent.StartDay = (int)ApplyNumber(f, 4, timedEvent.StartDay);
				if (timedEvent.StartDay < 1 || timedEvent.StartDay > relay.EventCycle) timedEvent.StartDay = 1;
				string time = Field(f, 5);
				if (time.Length > 0)
				{
					string[] hm = time.Split(':');
					timedEvent.Hour = int.Parse(hm[0], Invariant);
					timedEvent.Minute = int.Parse(hm[1], Invariant);
				}
				timedEvent.OnMinutes = ApplyNumber(f, 6, timedEvent.OnMinutes);
				timedEvent.Frequency = Apply(f, 7, timedEvent.Frequency);
				this.Log(user, relay.Name, "Timed event set");
			}
			else if (action == "D")
			{
				int id = int.Parse(Field(f, 3), Invariant);
				relay.TimedEvents.RemoveAll(delegate(SimulatedTimedEvent e) { return e.Id == id; });
				this.Log(user, relay.Name, "Timed event deleted");
			}
			else if (action == "R")
			{
				relay.TimedEvents.Clear();
				this.Log(user, relay.Name, "Timed events deleted");
			}
			foreach (SimulatedTimedEvent e in relay.TimedEvents)
				reply.Append(e.Id + "," + (e.StartDay - 1) + "," + e.Hour + "," + e.Minute + "," + N(e.OnMinutes) + "\r\n");
		}

		#endregion

		#region Process

		private bool Interlocked(string interlock)
		{
			if (interlock.Length == 0) return false;
			bool any = interlock.IndexOf('/') >= 0;
			string[] terms = interlock.Split('+', '/');
			bool result = !any;
			foreach (string term in terms)
			{
				if (term.Length == 0 || term[0] < 'A' || term[0] > 'Z') continue;
				bool closed = this.inputs[term[0] - 'A'].Closed;
				result = any ? (result || !closed) : (result && !closed);
			}
			return result;
		}

		private double LoopMilliamps(SimulatedLoop loop)
		{
			double percent;
			if (!loop.Auto)
			{
				percent = loop.ManualPercent;
			}
			else
			{
				double value = 0;
				if (loop.Source.Length == 1 && loop.Source[0] >= 'A' && loop.Source[0] <= 'N') value = this.inputs[loop.Source[0] - 'A'].Value;
				else if (loop.Source.Length > 0 && char.IsDigit(loop.Source[0])) value = this.relays[loop.Source[0] - '1'].On ? loop.Bearing20mA : loop.Bearing4mA;
				double span = loop.Bearing20mA - loop.Bearing4mA;
				percent = span == 0 ? 0 : (value - loop.Bearing4mA) / span * 100;
			}
			percent = Math.Max(0, Math.Min(100, percent));
			return 4 + 16 * percent / 100;
		}

		/// <summary>
		/// Brings the process up to now: alarms, relays driven by their control equation and setpoints,
		/// and the history log of each input and relay at its log period.
		/// </summary>
		private void Evaluate(DateTime now)
		{
			foreach (SimulatedInput input in this.inputs)
			{
				if (input.AlarmCondition)
				{
					if (input.AlarmSince == DateTime.MinValue) input.AlarmSince = now;
				}
				else
				{
					input.AlarmSince = DateTime.MinValue;
					input.AlarmAcknowledged = false;
				}
			}
			// relays log their seconds on before they switch: their state holds what they did up to now
			foreach (SimulatedRelay relay in this.relays)
			{
				if (!relay.Enabled || relay.LogPeriodMinutes <= 0) continue;
				TimeSpan period = TimeSpan.FromMinutes(relay.LogPeriodMinutes);
				while (now - relay.LastLogged >= period)
				{
					relay.LastLogged += period;
					double onMinutes = relay.OnMinutesTodayBefore + (relay.On ? Math.Max(0, (relay.LastLogged - relay.OnSince).TotalMinutes) : 0);
					this.history.Add((relay.Number - 1) + "," + relay.LastLogged.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + ",,,,," + N(Math.Round((onMinutes - relay.LoggedOnMinutes) * 60)));
					relay.LoggedOnMinutes = onMinutes;
				}
			}
			foreach (SimulatedRelay relay in this.relays)
			{
				if (!relay.Enabled)
				{
					relay.Switch(false, now);
					continue;
				}
				bool on = relay.On;
				string equation = relay.ControlEquation;
				if (equation.Length > 0 && equation[0] >= 'A' && equation[0] <= 'Z')
				{
					SimulatedInput source = this.inputs[equation[0] - 'A'];
					relay.ControlValue = source.Value;
					double a, b;
					bool haveA = double.TryParse(relay.SetpointA, NumberStyles.Float, Invariant, out a);
					bool haveB = double.TryParse(relay.SetpointB, NumberStyles.Float, Invariant, out b);
					if (source.Kind == 'C')
					{
						on = source.Closed;
					}
					else if (haveA && source.Kind == 'S')
					{
						if (!haveB) b = a;
						bool falling = relay.SetpointMode.EndsWith("F");
						if (falling) on = source.Value <= a || (on && source.Value < b);
						else on = source.Value >= a || (on && source.Value > b);
					}
				}
				else if (equation.Length == 0)
				{
					on = false;
				}
				if (relay.PrimeUntil > now) on = true;
				if (this.Interlocked(relay.Interlock)) on = false;
				if (relay.TurnOffWhenAlarmed && relay.AlarmCondition(now)) on = false;
				relay.Switch(on, now);
				if (!relay.AlarmCondition(now)) relay.AlarmAcknowledged = false;
			}
			foreach (SimulatedInput input in this.inputs)
			{
				if (!input.Enabled || input.LogPeriodMinutes <= 0) continue;
				TimeSpan period = TimeSpan.FromMinutes(input.LogPeriodMinutes);
				while (now - input.LastLogged >= period)
				{
					input.LastLogged += period;
					double value = input.Value;
					bool sampled = input.PeriodSamples > 0;
					this.history.Add(input.Letter + "," + input.LastLogged.ToString("yyyy-MM-dd HH:mm:ss", Invariant) + "," +
						N(sampled ? Math.Round(input.PeriodSum / input.PeriodSamples, 4) : value) + "," + N(sampled ? input.PeriodMax : value) + "," +
						N(sampled ? input.PeriodMin : value) + "," + (input.Kind == 'M' ? N(input.VolumeToday) : "") + "," +
						(input.Kind == 'M' ? N(input.VolumeToday - input.LoggedVolume) : input.Kind == 'C' ? N(input.Closed ? input.LogPeriodMinutes * 60 : 0) : ""));
					input.LoggedVolume = input.VolumeToday;
					input.PeriodMax = double.MinValue;
					input.PeriodMin = double.MaxValue;
					input.PeriodSum = 0;
					input.PeriodSamples = 0;
				}
			}
			if (this.history.Count > 20000) this.history.RemoveRange(0, this.history.Count - 20000);
		}

		#endregion
	}
}
