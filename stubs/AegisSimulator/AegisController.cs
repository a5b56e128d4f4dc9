// Part of the Aegis controller simulator (stand-in for the device): the controller's state and the
// pages it answers. The formats are those the program reads (HistoricalDataParser, Http,
// AegisBrowser): one line of XML per answer, times as "HH:mm:ss dd/MM/yyyy".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Security;
using System.Text;

namespace AegisSimulator
{
	public class AegisController
	{
		private const string TimeFormat = "HH:mm:ss dd/MM/yyyy";
		private static readonly string[] LiveViews = new string[] { "Inputs", "Outputs", "Alarms" };

		public AegisController(string serialNumber, string name, string model, string password)
		{
			this.SerialNumber = serialNumber;
			this.Name = name;
			this.Model = model;
			this.Password = password;
			this.IOs = new List<AegisIO>();
			this.SystemAlarms = new List<SystemAlarm>();
		}

		public string SerialNumber { get; set; }
		public string Name { get; set; }
		public string Model { get; set; }
		public string Password { get; set; }
		public bool MetricUnits { get; set; }
		public List<AegisIO> IOs { get; private set; }
		public List<SystemAlarm> SystemAlarms { get; private set; }
		/// <summary>Which page the home page shows; "Change LiveView" moves to the next.</summary>
		public int LiveView { get; private set; }

		/// <summary>A cooling-tower controller: conductivity and pH sensors, a water meter, a bleed relay and a feed pump, with a day of history every 15 minutes up to <paramref name="now"/>.</summary>
		public static AegisController CreateSample(DateTime now)
		{
			AegisController controller = new AegisController("A00012345", "Tower 1", "Aegis", "aegis");
			AegisIO conductivity = new AegisIO("A", "Conductivity", "S", "uS");
			conductivity.AlarmHigh = 3000;
			conductivity.AlarmLow = 500;
			AegisIO ph = new AegisIO("B", "pH", "S", "pH");
			ph.AlarmHigh = 8.5;
			ph.AlarmLow = 6.5;
			AegisIO meter = new AegisIO("O", "Makeup", "M", "gal");
			AegisIO bleed = new AegisIO("1", "Bleed", "R", "min");
			bleed.ControlSensor = "A";
			bleed.SetpointUpper = 2500;
			bleed.SetpointLower = 2400;
			AegisIO feed = new AegisIO("2", "Inhibitor", "F", "min");
			controller.IOs.AddRange(new AegisIO[] { conductivity, ph, meter, bleed, feed });

			DateTime start = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute - now.Minute % 15, 0).AddDays(-1);
			for (int i = 0; i < 96; i++) {
				DateTime time = start.AddMinutes(15 * (i + 1));
				double wave = Math.Sin(i / 8.0);
				conductivity.History.Add(Sensor(time, 2000 + 400 * wave, 50));
				ph.History.Add(Sensor(time, Math.Round(7.5 + 0.3 * wave, 2), 0.1));
				meter.History.Add(Value(time, 100 + i % 7));
				bleed.History.Add(Value(time, wave > 0.5 ? 300 : 0));
				feed.History.Add(Value(time, 120));
			}
			controller.SystemAlarms.Add(new SystemAlarm(start.AddHours(2), "Power restored"));
			return controller;
		}

		private static Reading Sensor(DateTime time, double average, double spread)
		{
			Reading reading = new Reading();
			reading.Time = time;
			reading.Average = average;
			reading.Minimum = average - spread;
			reading.Maximum = average + spread;
			return reading;
		}

		private static Reading Value(DateTime time, double value)
		{
			Reading reading = new Reading();
			reading.Time = time;
			reading.Value = value;
			return reading;
		}

		public AegisIO FindIO(string id)
		{
			foreach (AegisIO io in this.IOs) {
				if (string.Equals(io.Id, id, StringComparison.OrdinalIgnoreCase)) {
					return io;
				}
			}
			return null;
		}

		/// <summary>The I/Os in alarm now, and SYS when there are system alarms, separated by spaces.</summary>
		private string ActiveAlarms()
		{
			List<string> active = new List<string>();
			foreach (AegisIO io in this.IOs) {
				string description;
				if (io.AlarmStart(out description) != null) {
					active.Add(io.Id);
				}
			}
			if (this.SystemAlarms.Count > 0) {
				active.Add("SYS");
			}
			return string.Join(" ", active.ToArray());
		}

		/// <summary>taco.cgi?F0=CL&amp;F2=0: the system block.</summary>
		public string SystemBlock()
		{
			StringBuilder xml = new StringBuilder("<?xml version=\"1.0\"?><device_state><d>");
			Element(xml, "sn", this.SerialNumber);
			Element(xml, "s", DateTime.Now.ToString(TimeFormat, CultureInfo.InvariantCulture));
			Element(xml, "t", this.Name);
			Element(xml, "m", this.Model);
			Element(xml, "u", this.MetricUnits ? "1" : "0");
			Element(xml, "a", this.ActiveAlarms());
			xml.Append("</d>");
			foreach (SystemAlarm alarm in this.SystemAlarms) {
				xml.Append("<sa>");
				Element(xml, "a", "SYS");
				Element(xml, "as", alarm.Time.ToString(TimeFormat, CultureInfo.InvariantCulture));
				Element(xml, "ad", alarm.Description);
				xml.Append("</sa>");
			}
			xml.Append("</device_state>");
			return xml.ToString();
		}

		/// <summary>taco.cgi?F0=CL&amp;F2=io&amp;F4=count: the I/O's settings and its last <paramref name="count"/> records; for an unused location a block without the serial number.</summary>
		public string IOBlock(string id, int count)
		{
			AegisIO io = this.FindIO(id);
			if (io == null) {
				return "<?xml version=\"1.0\"?><io_data></io_data>";
			}
			StringBuilder xml = new StringBuilder("<?xml version=\"1.0\"?><io_data><l>");
			Element(xml, "sn", this.SerialNumber);
			xml.Append("</l><h>");
			Element(xml, "n", io.Name);
			Element(xml, "i", io.Id);
			Element(xml, "t", io.Type);
			Element(xml, "u", io.Unit);
			if (io.AlarmHigh.HasValue) {
				Element(xml, "ah", Number(io.AlarmHigh.Value));
			}
			if (io.AlarmLow.HasValue) {
				Element(xml, "al", Number(io.AlarmLow.Value));
			}
			Element(xml, "p", io.Period.ToString(CultureInfo.InvariantCulture));
			if (io.ControlSensor != null) {
				Element(xml, "sc", io.ControlSensor);
			}
			if (io.SetpointUpper.HasValue) {
				Element(xml, "su", Number(io.SetpointUpper.Value));
			}
			if (io.SetpointLower.HasValue) {
				Element(xml, "sl", Number(io.SetpointLower.Value));
			}
			string description;
			Reading alarmStart = io.AlarmStart(out description);
			if (alarmStart != null) {
				Element(xml, "as", alarmStart.Time.ToString(TimeFormat, CultureInfo.InvariantCulture));
				Element(xml, "ad", description);
			}
			xml.Append("</h>");
			for (int i = Math.Max(0, io.History.Count - count); i < io.History.Count; i++) {
				Reading reading = io.History[i];
				xml.Append("<d>");
				Element(xml, "s", reading.Time.ToString(TimeFormat, CultureInfo.InvariantCulture));
				if (io.IsSensor) {
					Element(xml, "a", Number(reading.Average));
					Element(xml, "m", Number(reading.Minimum));
					Element(xml, "x", Number(reading.Maximum));
				} else {
					Element(xml, io.Type == "R" ? "o" : "v", Number(reading.Value));
				}
				xml.Append("</d>");
			}
			xml.Append("</io_data>");
			return xml.ToString();
		}

		/// <summary>The home page: the controller, its serial number and the current live view.</summary>
		public string HomePage()
		{
			StringBuilder html = new StringBuilder("<html><head><title>");
			html.Append(SecurityElement.Escape(this.Name)).Append("</title></head><body><h1>");
			html.Append(SecurityElement.Escape(this.Name)).Append(" (").Append(SecurityElement.Escape(this.Model));
			html.Append(")</h1><p>sn: ").Append(SecurityElement.Escape(this.SerialNumber)).Append("</p><h2>");
			html.Append(LiveViews[this.LiveView]).Append("</h2><table>");
			foreach (AegisIO io in this.IOs) {
				bool input = char.IsLetter(io.Id[0]);
				if (io.History.Count == 0 || (this.LiveView == 0 && !input) || (this.LiveView == 1 && input)) {
					continue;
				}
				string description;
				bool alarmed = io.AlarmStart(out description) != null;
				if (this.LiveView == 2 && !alarmed) {
					continue;
				}
				Reading last = io.History[io.History.Count - 1];
				html.Append("<tr><td>").Append(io.Id).Append("</td><td>").Append(SecurityElement.Escape(io.Name));
				html.Append("</td><td>").Append(Number(io.IsSensor ? last.Average : last.Value)).Append(" ");
				html.Append(SecurityElement.Escape(io.Unit)).Append("</td><td>").Append(alarmed ? description : "").Append("</td></tr>");
			}
			html.Append("</table></body></html>");
			return html.ToString();
		}

		/// <summary>taco.cgi?F0=AH: moves the home page to the next live view.</summary>
		public string NextLiveView()
		{
			this.LiveView = (this.LiveView + 1) % LiveViews.Length;
			return "<html><body>" + LiveViews[this.LiveView] + "</body></html>";
		}

		/// <summary>The page for a wrong password (it names no serial number).</summary>
		public static string LogonFailedPage()
		{
			return "<html><head><title>Aegis</title></head><body>Wrong password.</body></html>";
		}

		private static void Element(StringBuilder xml, string name, string value)
		{
			xml.Append('<').Append(name).Append('>').Append(SecurityElement.Escape(value ?? "")).Append("</").Append(name).Append('>');
		}

		private static string Number(double value)
		{
			return value.ToString("0.###", CultureInfo.InvariantCulture);
		}
	}

	/// <summary>An alarm of the controller itself (power, clock, communication).</summary>
	public class SystemAlarm
	{
		public SystemAlarm(DateTime time, string description)
		{
			this.Time = time;
			this.Description = description;
		}
		public DateTime Time { get; private set; }
		public string Description { get; private set; }
	}
}
