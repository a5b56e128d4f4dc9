// SmartSeries controller simulator (a device stand-in): a controller with a configuration
// (inputs, relays, meters and their alarm settings), a history of readings up to the present,
// alarms that follow from the latest readings, and a password. It speaks the SmartSeries text
// protocol that 007 AutoPolling/Communication/SmartSeries/Parser.cs reads (the reply layouts are
// listed there) on two loopback TCP ports:
//  - the telnet port: "Password:" on connect, then commands;
//  - the line port, which stands for the serial cable and the modem: before the session it
//    answers the modem's AT commands (ATDT answers CONNECT and then "Password:") and answers an
//    empty line with "Password:" (direct cable).
// Commands end with "\r"; each reply is "\r\n" + lines + "\r\n>". "by" ends the session.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SmartSeriesSimulator
{
	/// <summary>
	/// One input, relay or meter of the simulated controller.
	/// </summary>
	public class Channel
	{
		public string Location;
		/// <summary>S sensor, F flow meter, C contact (status input), R relay.</summary>
		public string Type;
		public string Name;
		public string Units;
		public int Period = 60;
		/// <summary>High and low alarm of an input or meter; starts per day and on-time of a relay.</summary>
		public string High = string.Empty;
		public string Low = string.Empty;
		public string ControlEquation = string.Empty;
		public string TurnOn = string.Empty;
		public string TurnOff = string.Empty;
		public string PumpVolume = string.Empty;
		public string PumpTime = string.Empty;
	}

	/// <summary>
	/// One logged reading: average, minimum, maximum for a sensor; the reading and a total for
	/// the others.
	/// </summary>
	public class Reading
	{
		public string Location;
		public DateTime Time;
		public double[] Values;
	}

	public class Simulator
	{
		private const string TimeFormat = "yyyy-MM-dd HH:mm:ss";

		private readonly object sync = new object();
		private readonly List<TcpListener> listeners = new List<TcpListener>();
		private readonly List<TcpClient> clients = new List<TcpClient>();
		private volatile bool running;

		public string SerialNumber = "S00012345";
		public string Name = "Tower 2";
		public string Model = "SmartFlex";
		public string Password = "1234";
		public bool Metric = false;
		public readonly List<Channel> Channels = new List<Channel>();
		public readonly List<Reading> History = new List<Reading>();
		/// <summary>System events shown by AL, as "title,description".</summary>
		public readonly List<string> SystemEvents = new List<string>();
		/// <summary>Every command received, in order (for a look at the dialogue).</summary>
		public readonly List<string> Commands = new List<string>();

		/// <summary>
		/// A conductivity sensor that drives a bleed relay, and a make-up water meter, logged every
		/// hour for the last fifteen days.
		/// </summary>
		public Simulator()
		{
			Channel sensor = new Channel();
			sensor.Location = "A"; sensor.Type = "S"; sensor.Name = "Conductivity"; sensor.Units = "uS";
			sensor.High = "3000"; sensor.Low = "500";
			this.Channels.Add(sensor);

			Channel relay = new Channel();
			relay.Location = "1"; relay.Type = "R"; relay.Name = "Bleed"; relay.Units = "min";
			relay.High = "24"; relay.Low = "120";
			relay.ControlEquation = "A"; relay.TurnOn = "1600"; relay.TurnOff = "1550";
			this.Channels.Add(relay);

			Channel meter = new Channel();
			meter.Location = "O"; meter.Type = "F"; meter.Name = "Makeup"; meter.Units = "gal";
			meter.High = "5000"; meter.Low = "0";
			this.Channels.Add(meter);

			DateTime now = DateTime.Now;
			double total = 10000;
			for (DateTime t = now.Date.AddDays(-15); t <= now; t = t.AddHours(1))
			{
				double av = Math.Round(1500 + 80 * Math.Sin(t.Hour / 24.0 * 2 * Math.PI));
				this.AddReading("A", t, av, av - 40, av + 40);
				this.AddReading("1", t, t.Hour % 4);
				double flow = 10 + t.Hour % 5;
				total += flow;
				this.AddReading("O", t, flow, total);
			}
		}

		public void AddReading(string location, DateTime time, params double[] values)
		{
			Reading reading = new Reading();
			reading.Location = location;
			reading.Time = time;
			reading.Values = values;
			lock (this.sync)
				this.History.Add(reading);
		}

		public Channel GetChannel(string location)
		{
			foreach (Channel channel in this.Channels)
				if (string.Equals(channel.Location, location, StringComparison.OrdinalIgnoreCase))
					return channel;
			return null;
		}

		#region Listening
		/// <summary>
		/// Starts the telnet listener on 127.0.0.1 (port 0 picks a free one) and returns its port.
		/// </summary>
		public int StartTelnet(int port)
		{
			return this.Listen(port, false);
		}

		/// <summary>
		/// Starts the serial/modem line listener on 127.0.0.1 and returns its port.
		/// </summary>
		public int StartLine(int port)
		{
			return this.Listen(port, true);
		}

		private int Listen(int port, bool line)
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, port);
			listener.Start();
			this.running = true;
			lock (this.sync)
				this.listeners.Add(listener);
			Thread thread = new Thread(delegate()
			{
				while (this.running)
				{
					TcpClient client;
					try { client = listener.AcceptTcpClient(); }
					catch { break; }
					lock (this.sync)
						this.clients.Add(client);
					Thread session = new Thread(delegate() { this.Serve(client, line); });
					session.IsBackground = true;
					session.Start();
				}
			});
			thread.IsBackground = true;
			thread.Start();
			return ((IPEndPoint) listener.LocalEndpoint).Port;
		}

		public void Stop()
		{
			this.running = false;
			lock (this.sync)
			{
				foreach (TcpListener listener in this.listeners)
					listener.Stop();
				foreach (TcpClient client in this.clients)
					client.Close();
				this.listeners.Clear();
				this.clients.Clear();
			}
		}
		#endregion

		#region Session
		private void Serve(TcpClient client, bool line)
		{
			try
			{
				using (client)
				{
					NetworkStream stream = client.GetStream();
					// On the line the session starts only after a dial or an empty line.
					bool online = !line;
					bool loggedOn = false;
					if (online)
						Write(stream, "Password:");

					string command;
					while ((command = ReadCommand(stream)) != null)
					{
						lock (this.sync)
							this.Commands.Add(command);

						if (!online)
						{
							string at = command.Trim().ToUpperInvariant();
							if (at.StartsWith("ATD"))
							{
								Write(stream, "\r\nCONNECT 9600\r\nPassword:\r\n");
								online = true;
							}
							else if (at.StartsWith("AT"))
								Write(stream, "\r\nOK\r\n");
							else if (at.Length == 0)
							{
								Write(stream, "Password:\r\n");
								online = true;
							}
						}
						else if (!loggedOn)
						{
							if (command.Length == 0)
								continue;
							if (command.Trim() == this.Password)
							{
								loggedOn = true;
								Write(stream, "\r\nPassword correct\r\n");
							}
							else
								Write(stream, "\r\nPassword incorrect\r\nPassword:");
						}
						else if (command.Trim().Length > 0)
						{
							string name = command.Trim().ToUpperInvariant();
							Write(stream, "\r\n" + this.Answer(name) + "\r\n>");
							if (name == "BY")
							{
								if (!line)
									break;
								online = false;
								loggedOn = false;
							}
						}
					}
				}
			}
			catch (IOException)
			{
			}
			catch (ObjectDisposedException)
			{
			}
		}

		/// <summary>
		/// Reads one command up to "\r" ("\n" is skipped); null when the line closes.
		/// </summary>
		private static string ReadCommand(Stream stream)
		{
			StringBuilder text = new StringBuilder();
			while (true)
			{
				int b = stream.ReadByte();
				if (b < 0)
					return null;
				if (b == '\r')
					return text.ToString();
				if (b != '\n')
					text.Append((char) b);
			}
		}

		private static void Write(Stream stream, string text)
		{
			byte[] data = Encoding.ASCII.GetBytes(text);
			stream.Write(data, 0, data.Length);
			stream.Flush();
		}
		#endregion

		#region Commands
		private string Answer(string command)
		{
			lock (this.sync)
			{
				if (command == "BY")
					return "Goodbye";
				if (command == "UG")
					return "Unit ID=" + this.SerialNumber;
				if (command == "DI")
					return "Diagnostics\r\nModel=" + this.Model + "\r\nUnit ID=" + this.SerialNumber + "\r\nClock=" + DateTime.Now.ToString(TimeFormat, CultureInfo.InvariantCulture);
				if (command == "AL")
					return this.AlarmSummary();
				if (command == "AL@A")
					return this.Settings("S");
				if (command == "AL@F")
					return this.Settings("F");
				if (command == "AL@S")
					return this.Settings("C");
				if (command == "AL@R")
					return this.Settings("R");
				if (command == "DAT" || command == "DAW" || command == "DAA")
					return this.HistoryText(command[2]);
				if (command.StartsWith("AL"))
					return this.AlarmInfo(command.Substring(2));
				if (command.StartsWith("CU"))
				{
					Channel channel = this.GetChannel(command.Substring(2));
					Reading last = channel == null ? null : this.LastReading(channel.Location);
					return last == null ? "Unknown parameter" : channel.Location + " " + channel.Name + " " + Number(last.Values[0]) + " " + channel.Units;
				}
				if (command.StartsWith("PA"))
				{
					Channel channel = this.GetChannel(command.Substring(2));
					if (channel == null || channel.Type == "R")
						return "Unknown parameter";
					return "Name=" + channel.Name + "\r\n" + (channel.Type == "F" ? "Meter units=" : "Units=") + channel.Units;
				}
				if (command.StartsWith("SW"))
				{
					Channel channel = this.GetChannel(command.Substring(2));
					if (channel == null || channel.Type != "R")
						return "Unknown parameter";
					return "Name=" + channel.Name + "\r\nCE=" + channel.ControlEquation + "\r\nUS=" + channel.TurnOn + "\r\nUE=" + channel.TurnOff + "\r\nPI=" + channel.PumpVolume + "\r\nPT=" + channel.PumpTime;
				}
				return "Unknown command";
			}
		}

		private string Settings(string type)
		{
			StringBuilder text = new StringBuilder();
			foreach (Channel channel in this.Channels)
				if (channel.Type == type)
					text.Append(channel.Location + "," + channel.Name + "," + channel.High + "," + channel.Low + "\r\n");
			return text.ToString().TrimEnd();
		}

		private Reading LastReading(string location)
		{
			Reading last = null;
			foreach (Reading reading in this.History)
				if (reading.Location == location && (last == null || reading.Time > last.Time))
					last = reading;
			return last;
		}

		/// <summary>
		/// The active I/O alarms: a sensor or meter whose latest reading is past its high or low
		/// alarm, a relay whose latest on-time is past its maximum.
		/// </summary>
		private List<string[]> ActiveAlarms()
		{
			List<string[]> alarms = new List<string[]>();
			foreach (Channel channel in this.Channels)
			{
				Reading last = this.LastReading(channel.Location);
				double high, low;
				if (last == null)
					continue;
				bool hasHigh = double.TryParse(channel.High, NumberStyles.Float, CultureInfo.InvariantCulture, out high);
				bool hasLow = double.TryParse(channel.Low, NumberStyles.Float, CultureInfo.InvariantCulture, out low);
				double value = last.Values[0];
				string type = null, limit = null;
				if (channel.Type == "S" && hasHigh && value > high) { type = "High"; limit = channel.High; }
				else if (channel.Type == "S" && hasLow && value < low) { type = "Low"; limit = channel.Low; }
				else if (channel.Type == "F" && hasHigh && value > high) { type = "MeterHigh"; limit = channel.High; }
				else if (channel.Type == "F" && hasLow && value < low) { type = "MeterLow"; limit = channel.Low; }
				else if (channel.Type == "R" && hasLow && value > low) { type = "MaxOnTime"; limit = channel.Low; }
				if (type != null)
					alarms.Add(new string[] {channel.Location, channel.Name, type, limit, last.Time.ToString(TimeFormat, CultureInfo.InvariantCulture)});
			}
			return alarms;
		}

		private string AlarmSummary()
		{
			StringBuilder text = new StringBuilder();
			List<string[]> alarms = this.ActiveAlarms();
			for (int x = 0; x < alarms.Count; x++)
				text.Append("IO " + (x + 1) + " " + alarms[x][1] + "\r\n");
			foreach (string e in this.SystemEvents)
				text.Append("SYS " + e + "\r\n");
			return text.Length == 0 ? "No active alarms" : text.ToString().TrimEnd();
		}

		private string AlarmInfo(string number)
		{
			List<string[]> alarms = this.ActiveAlarms();
			int n;
			if (!int.TryParse(number.Trim(), out n) || n < 1 || n > alarms.Count)
				return "Unknown parameter";
			string[] a = alarms[n - 1];
			return "Alarm " + n + "\r\nIO=" + a[0] + "\r\nName=" + a[1] + "\r\nType=" + a[2] + "\r\nLimit=" + a[3] + "\r\nTime=" + a[4];
		}

		/// <summary>
		/// The DA reply: T today's readings, W those of the last full week from Sunday, A all.
		/// </summary>
		private string HistoryText(char range)
		{
			DateTime from = DateTime.MinValue, to = DateTime.MaxValue;
			DateTime today = DateTime.Now.Date;
			if (range == 'T')
				from = today;
			else if (range == 'W')
			{
				to = today.AddDays(-(int) today.DayOfWeek);
				from = to.AddDays(-7);
			}

			StringBuilder text = new StringBuilder();
			text.Append("Name=" + this.Name + "\r\nModel=" + this.Model + "\r\nMetric=" + (this.Metric ? "1" : "0") + "\r\n");
			foreach (Channel channel in this.Channels)
				text.Append("CH " + channel.Location + "," + channel.Type + "," + channel.Name + "," + channel.Units + "," + channel.Period + "\r\n");
			foreach (Reading reading in this.History)
			{
				if (reading.Time < from || reading.Time >= to)
					continue;
				text.Append("HD " + reading.Location + "," + reading.Time.ToString(TimeFormat, CultureInfo.InvariantCulture));
				foreach (double value in reading.Values)
					text.Append("," + Number(value));
				text.Append("\r\n");
			}
			return text.ToString().TrimEnd();
		}

		private static string Number(double value)
		{
			return value.ToString("0.##", CultureInfo.InvariantCulture);
		}
		#endregion
	}
}
