/*
 * Exercises the controller model end to end against a Multiflex simulator that the constructor
 * creates and starts, and that Dispose stops once each test ends. Most tests log on by telnet
 * through a shared helper, download the configuration inside Modal.Run so that any message box is
 * collected and can be asserted absent, then act and compare the model with the simulator's
 * ControllerState. Some tests instead run ScriptedController, a hand-written socket server, to
 * send replies the simulator alone would not send. Two tests dial through the simulator's modem
 * port by mapping a COM name to it in an environment variable. Tests that leave a link open call
 * Disconnect at the end.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Windows.Forms;
using MultiflexSimulator;
using Seldatix.TestSupport;
using Torlelio.Seldatix;
using Torlelio.Seldatix.Controller;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// The controller model (007 Controller/**) against the Multiflex simulator on a free loopback port.
	/// </summary>
	public class ControllerTests : IDisposable
	{
		/// <summary>
		/// The simulator is built with this password, and ConnectByTelnet and the scripted logons
		/// pass the same value so that Logon succeeds.
		/// </summary>
		private const string Password = "secret";
		private readonly Simulator simulator;

		public ControllerTests()
		{
			this.simulator = new Simulator(Password);
			// The tests read the resulting ports back from TelnetPort and ModemPort, so no port
			// number is fixed here.
			this.simulator.Start(0, 0);
		}

		public void Dispose()
		{
			// xUnit disposes the class instance after each test, even a failing one, so every test
			// gets its own simulator.
			this.simulator.Stop();
		}

		private MultiflexM10Controller ConnectByTelnet()
		{
			// Returns a controller that is already connected and logged on to this test's
			// simulator.
			return Simulators.LoggedOnController(this.simulator, Password);
		}

		private static void Download(Controller controller)
		{
			// Modal.Run returns the texts of the boxes shown while the delegate runs, so an empty
			// list means the download raised no message.
			List<string> boxes = Modal.Run(delegate { controller.DownloadFullConfiguration(); });
			Assert.Empty(boxes);
		}

		/// <summary>
		/// A controller on a free loopback port that takes one telnet logon, then writes reply(line) for each
		/// command line, prompt included. Gives the port.
		/// </summary>
		private static int ScriptedController(Func<string, string> reply)
		{
			// Port 0 lets the operating system pick a free port, and LocalEndpoint reports that
			// port once Start has run.
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			// The server runs on a pool thread so that the method can return the port before any
			// client connects.
			Task.Run(delegate
			{
				using (TcpClient client = listener.AcceptTcpClient())
				{
					// Listening stops after the first client, so the server takes exactly one
					// connection.
					listener.Stop();
					StreamReader reader = new StreamReader(client.GetStream());
					StreamWriter writer = new StreamWriter(client.GetStream());
					writer.AutoFlush = true;
					writer.Write("!Telnet connection established\r\n>>");
					// The client's logon line is read and discarded, so any password is accepted.
					reader.ReadLine();
					writer.Write("!Current User admin\r\n>>");
					// The loop runs until the client closes and ReadLine gives null. The reply
					// text is written verbatim, so it must carry its own prompt if the controller
					// is to see a complete reply.
					for (string line = reader.ReadLine(); line != null; line = reader.ReadLine())
						writer.Write(reply(line));
				}
			});
			return ((IPEndPoint)listener.LocalEndpoint).Port;
		}

		[Fact]
		public void DownloadFullConfiguration_ModelMatchesTheController()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			// Change applies an edit to the simulator's state. The relay's mode set here must come
			// through the download as SetpointDuringEvents being true.
			this.simulator.State.Change(delegate(ControllerState s) { s.Relay(1).SetpointMode = "ER"; });
			Download(controller);
			Assert.True(((MultiflexRelayOutput)controller.Outputs[0]).SetpointDuringEvents);
			// set back to plain rising on the controller, a download reads it so
			this.simulator.State.Change(delegate(ControllerState s) { s.Relay(1).SetpointMode = "DR"; });
			// A second download must overwrite the earlier true, which shows that the flag is read
			// each time and not kept from before.
			Download(controller);
			Assert.False(((MultiflexRelayOutput)controller.Outputs[0]).SetpointDuringEvents);

			ControllerState device = this.simulator.State;
			// The 26 inputs lettered A to Z map to Inputs[0] to Inputs[25]. For example, i = 15
			// gives 'P'.
			for (int i = 0; i < 26; i++)
			{
				SimulatedInput expected = device.Input((char)('A' + i));
				MultiflexInput input = (MultiflexInput)controller.Inputs[i];
				Assert.Equal(expected.Enabled, input.Enabled);
				// For a disabled input only Enabled is compared.
				if (!expected.Enabled) continue;
				Assert.Equal(expected.Name, input.Name);
				Assert.Equal(expected.LogPeriodMinutes, input.LogPeriod.TotalMinutes);
				// Kind decides which subclass the model must have built: 'S' a sensor, 'M' a
				// meter, and any other value a contact.
				switch (expected.Kind)
				{
					case 'S':
						MultiflexSensorInput sensor = Assert.IsType<MultiflexSensorInput>(input);
						// Simulator values are doubles and the model's are floats, so the expected
						// value is cast to float first. For example, 7.2 is compared as 7.2f.
						Assert.Equal((float)expected.Value, sensor.DisplayedValue);
						Assert.Equal(expected.Units, sensor.UnitsOfMeasure);
						Assert.Equal((float)expected.HighAlarm, sensor.HighAlarmValue);
						break;
					case 'M':
						Assert.Equal((float)expected.VolumeToday, Assert.IsType<MultiflexMeterInput>(input).VolumeToday);
						break;
					default:
						Assert.Equal(expected.Closed, Assert.IsType<MultiflexContactInput>(input).On);
						break;
				}
			}
			// Relays 1 to 10 sit at Outputs[0] to Outputs[9]. Loops 11 to 18 follow at Outputs[10]
			// to Outputs[17].
			for (int n = 1; n <= 10; n++)
			{
				MultiflexRelayOutput relay = (MultiflexRelayOutput)controller.Outputs[n - 1];
				Assert.Equal(device.Relay(n).Enabled, relay.Enabled);
				if (relay.Enabled) Assert.Equal(device.Relay(n).Name, relay.Name);
			}
			// These fixed values come from the simulator's default state, not from anything the
			// test changed.
			Assert.Equal("B", ((MultiflexRelayOutput)controller.Outputs[0]).ControlEquation);
			Assert.Single(((MultiflexRelayOutput)controller.Outputs[1]).TimedEvents);
			for (int n = 11; n <= 18; n++)
				Assert.Equal(device.Loop(n).Enabled, ((Output)controller.Outputs[n - 1]).Enabled);
			Assert.Equal("MF10-100245", controller.SerialNumber);
			// AC is read once the user is known, so the site and the controller's own name arrive
			Assert.Equal(device.SiteName, controller.SiteName);
			Assert.Equal(device.ControllerName, controller.Name);

			controller.Disconnect();
		}

		[Fact]
		public void DownloadFullConfiguration_TakesAnAdminIdListOfFewerThanNineUsers()
		{
			int port = ScriptedController(delegate(string line)
			{
				// The scripted server answers AI with a list of only two users and passes every
				// other command to the simulator's Execute as admin. The prompt is appended to
				// each reply.
				return (line == "AI" ? "AI\r\n0,admin,secret\r\n1,operator,\r\n" : this.simulator.State.Execute(line, "admin")) + ">>";
			});
			MultiflexM10Controller controller = new MultiflexM10Controller("127.0.0.1", port);
			Assert.True(controller.Connect() && controller.Logon(Password));

			Download(controller);
			// The user at index 1 of that short list is still read into the model.
			Assert.Equal("operator", controller.UserIndex1Name);
			controller.Disconnect();
		}

		[Fact]
		public void Command_WhoseReplyNeverEnds_ReturnsOnceTheLinkFallsSilent()
		{
			// the reply comes, its prompt never does
			MultiflexM10Controller controller = new MultiflexM10Controller("127.0.0.1", ScriptedController(delegate(string line) { return this.simulator.State.Execute(line, "admin"); }));
			Assert.True(controller.Connect() && controller.Logon(Password));

			// Execute's reply carries no prompt, so the controller must stop waiting on its own.
			// Wait(60000) bounds the test so that a hang fails the test instead of blocking it.
			Assert.True(Task.Run(delegate { controller.UpdateClock(); }).Wait(60000));
			controller.Disconnect();
		}

		[Fact]
		public void Logon_WrongPassword_IsRefusedAndDisconnects()
		{
			MultiflexM10Controller controller = new MultiflexM10Controller("127.0.0.1", this.simulator.TelnetPort);
			bool disconnected = false;
			controller.OnDisconnected += delegate { disconnected = true; };
			Assert.True(controller.Connect());

			// A refused logon returns false and raises OnDisconnected, which the handler attached
			// above records.
			Assert.False(controller.Logon("not-the-password"));
			Assert.True(disconnected);
		}

		[Fact]
		public void InputEndUpdate_SendsTheChangeToTheController()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);

			MultiflexSensorInput sensor = (MultiflexSensorInput)controller.Inputs[0];
			sensor.Name = "pH Basin";
			sensor.HighAlarmValue = 9.25f;
			// EndUpdate sends both edits. The checks below read the simulator's state directly and
			// not the model.
			sensor.EndUpdate();
			// a contact's log period goes in the same field as a sensor's
			MultiflexContactInput contact = (MultiflexContactInput)controller.Inputs['P' - 'A'];
			// 'P' - 'A' is 15, the index of input P.
			contact.LogPeriod = TimeSpan.FromMinutes(30);
			contact.EndUpdate();

			SimulatedInput a = this.simulator.State.Input('A');
			Assert.Equal("pH Basin", a.Name);
			Assert.Equal(9.25, a.HighAlarm);
			Assert.Equal(30, this.simulator.State.Input('P').LogPeriodMinutes);
			controller.Disconnect();
		}

		[Fact]
		public void Modem_DialsThroughTheModemFrontAndLogsOn()
		{
			// The variable maps COM7 to the simulator's modem port, which the controller built for
			// COM7 then reaches.
			Environment.SetEnvironmentVariable("SELDATIX_COM7", this.simulator.ModemPort.ToString());
			MultiflexM10Controller controller = new MultiflexM10Controller("5551234", "COM7");
			// Connect, Logon and the download run inside Modal.Run so that any dialog shown while
			// dialling is collected.
			List<string> boxes = Modal.Run(delegate
			{
				Assert.True(controller.Connect());
				Assert.True(controller.Logon(Password));
				controller.DownloadSystemProperties();
			});

			Assert.Empty(boxes);
			Assert.Equal("MF10-100245", controller.SerialNumber);
			Assert.Equal("admin", controller.UserID);
			controller.Disconnect();
		}

		[Fact]
		public void AutomaticUpdate_RaisesOnUpdatedWithTheNewValue()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);
			MultiflexSensorInput sensor = (MultiflexSensorInput)controller.Inputs[0];
			// NaN equals nothing, not even 6.1f, so the wait cannot pass before an update has set
			// this value.
			float seen = float.NaN;
			controller.OnUpdated += delegate { seen = ((MultiflexSensorInput)controller.Inputs[0]).DisplayedValue; };

			this.simulator.State.Change(delegate(ControllerState s) { s.Input('A').Level = 6.1; });
			controller.AutomaticUpdateInterval = 0.2f;
			controller.StartAutomaticUpdate();

			// DisplayedValue is a float, so the check uses 6.1f.
			Assert.True(Wait.Until(delegate { return seen == 6.1f; }, 10000));
			controller.StopAutomaticUpdate();
			controller.Disconnect();
		}

		[Fact]
		public void LostConnection_RaisesOnDisconnected()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			bool disconnected = false;
			controller.OnDisconnected += delegate { disconnected = true; };

			// The simulator closes its side of the link. The controller must notice this without
			// any call from the test.
			this.simulator.DropConnections();

			Assert.True(Wait.Until(delegate { return disconnected; }, 5000));
			Assert.False(controller.Connected);
		}

		[Fact]
		public void SystemProperties_ChangesAndClockReachTheController()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);

			controller.SiteName = "Site Two";
			// UpdateSystemProperties must show no box. UpdateClock then runs outside Modal.Run.
			Assert.Empty(Modal.Run(delegate { controller.UpdateSystemProperties(); }));
			controller.Date = new DateTime(2026, 3, 4, 10, 20, 30);
			controller.UpdateClock();

			Assert.Equal("Site Two", this.simulator.State.SiteName);
			// The range runs from one second before the set time to a minute after it, which
			// allows for the clock running on between setting it and reading it.
			Assert.InRange(this.simulator.State.Now, new DateTime(2026, 3, 4, 10, 20, 29), new DateTime(2026, 3, 4, 10, 21, 30));
			Assert.InRange(controller.Date, new DateTime(2026, 3, 4, 10, 20, 29), new DateTime(2026, 3, 4, 10, 21, 30));
			controller.Disconnect();
		}

		[Fact]
		public void Alarms_AreListedAndCleared()
		{
			// The level is raised before the controller connects, so the alarm already exists at
			// logon, and GetCurrentAlarms works without a download.
			this.simulator.State.Change(delegate(ControllerState s) { s.Input('A').Level = 9.9; });
			MultiflexM10Controller controller = this.ConnectByTelnet();

			ArrayList alarms = controller.GetCurrentAlarms();
			Assert.Equal("pH Tower", Assert.IsType<Torlelio.Seldatix.Alarm>(Assert.Single(alarms)).IOName);
			Assert.True(controller.ClearAllAlarms());
			// Asking again after ClearAllAlarms gives an empty list.
			Assert.Empty(controller.GetCurrentAlarms());
			controller.Disconnect();
		}

		[Fact]
		public void EnableAndDisableIO_ChangeTheController()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);

			// Inputs is indexed by letter offset, so E gives 4. The check that follows confirms
			// that the simulator's input changed too.
			Assert.True(controller.EnableIO((IO)controller.Inputs['E' - 'A']));
			Assert.True(this.simulator.State.Input('E').Enabled);
			// After enabling, the model's entry at E is a sensor.
			MultiflexSensorInput sensor = Assert.IsType<MultiflexSensorInput>(controller.Inputs['E' - 'A']);
			Assert.True(sensor.Enabled);
			Assert.True(controller.DisableIO(sensor));
			Assert.False(this.simulator.State.Input('E').Enabled);
			Assert.False(sensor.Enabled);
			controller.Disconnect();
		}

		[Fact]
		public void CalibrateAnalogSensor_MovesTheReading()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);
			MultiflexSensorInput sensor = (MultiflexSensorInput)controller.Inputs[0];

			Assert.True(controller.CalibrateAnalogSensor(sensor, 7.0f, false));
			// DownloadInputDiagnostics reads the value again, so the model shows what the
			// controller reports after calibration.
			controller.DownloadInputDiagnostics(sensor);

			Assert.Equal(7.0f, sensor.DisplayedValue);
			Assert.Equal(7.0, this.simulator.State.Input('A').Value);
			controller.Disconnect();
		}

		[Fact]
		public void DownloadHistoricalData_GivesTheLoggedRecordsAsXml()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			// The simulator's clock is used and not the machine's, so the date range covers the
			// simulator's logged records.
			DateTime today = this.simulator.State.Now.Date;

			string xml = controller.DownloadHistoricalData(today.AddDays(-1), today);
			DataSet data = new DataSet();
			data.ReadXml(new StringReader(xml));

			// The XML must name the controller by its serial number, and channel A's first record
			// must hold the logged value.
			Assert.Equal("MF10-100245", data.Tables["controller_history_cnd"].Rows[0]["c_i"]);
			DataRow channel = data.Tables["ch"].Select("chi = 'A'")[0];
			DataRow[] records = channel.GetChildRows(data.Relations["ch_hd"]);
			Assert.NotEmpty(records);
			Assert.Equal("7.2", records[0]["av"]);
			controller.Disconnect();
		}

		[Fact]
		public void Logging_WritesTheTrafficToTheLogFile()
		{
			// A folder unique to each run, so log files from earlier runs cannot be counted.
			string folder = Path.Combine(Path.GetTempPath(), "seldatix-controller-log-" + Guid.NewGuid().ToString("N"));
			MultiflexM10Controller controller = new MultiflexM10Controller("127.0.0.1", this.simulator.TelnetPort);
			controller.LogFilePath = folder;
			controller.Logging = true;
			Assert.True(controller.Connect());
			Assert.True(controller.Logon(Password));
			Download(controller);
			controller.Logging = false;
			controller.Disconnect();

			// The log is written into a Logs subfolder, and exactly one file is expected there.
			string[] files = Directory.GetFiles(Path.Combine(folder, "Logs"), "*.log");
			Assert.Contains("~127.0.0.1~AT~", File.ReadAllText(Assert.Single(files)));
			// The folder is deleted recursively, together with its Logs subfolder.
			Directory.Delete(folder, true);
		}

		[Fact]
		public void Modem_LostCarrier_RaisesOnDisconnected()
		{
			// This test uses a different COM name from the other modem test, so each sets its own
			// variable.
			Environment.SetEnvironmentVariable("SELDATIX_COM8", this.simulator.ModemPort.ToString());
			MultiflexM10Controller controller = new MultiflexM10Controller("5551234", "COM8");
			bool disconnected = false;
			controller.OnDisconnected += delegate { disconnected = true; };
			Assert.Empty(Modal.Run(delegate
			{
				Assert.True(controller.Connect());
				Assert.True(controller.Logon(Password));
			}));

			// Dropping connections must end the modem link as well as telnet links.
			this.simulator.DropConnections();

			Assert.True(Wait.Until(delegate { return disconnected; }, 5000));
			Assert.False(controller.Connected);
		}

		[Fact]
		public void ThermalCompensation_MultiplierKeepsItsScaleThroughTheController()
		{
			MultiflexM10Controller controller = this.ConnectByTelnet();
			Download(controller);
			MultiflexSensorInput conductivity = (MultiflexSensorInput)controller.Inputs[1];
			MultiflexThermalCompensation thermal = new MultiflexThermalCompensation();
			thermal.ThermalSensor = (MultiflexSensorInput)controller.Inputs[3];
			// A multiplier of -2 reaches the simulator as "-0.02" in the second parameter, that is
			// -2 / 100. The download must turn it back into -2.
			thermal.CompensationMultiplier = -2;
			conductivity.Compensation = thermal;
			conductivity.CompensationType = MultiflexSensorInput.SensorCompensationType.Thermal;
			conductivity.EndUpdate();

			Assert.Equal("-0.02", this.simulator.State.Input('B').CompensationParameter2);
			Download(controller);
			MultiflexThermalCompensation read = Assert.IsType<MultiflexThermalCompensation>(((MultiflexSensorInput)controller.Inputs[1]).Compensation);
			Assert.Equal(-2f, read.CompensationMultiplier);
			// Assert.Same checks that the compensation points at the very object held in
			// Inputs[3].
			Assert.Same(controller.Inputs[3], read.ThermalSensor);

			// with no thermal sensor linked the field comes back empty, and the download still reads it
			conductivity = (MultiflexSensorInput)controller.Inputs[1];
			// No ThermalSensor is set here, so the first parameter goes out empty.
			thermal = new MultiflexThermalCompensation();
			thermal.CompensationMultiplier = -2;
			conductivity.Compensation = thermal;
			conductivity.EndUpdate();
			Assert.Equal("", this.simulator.State.Input('B').CompensationParameter1);
			Download(controller);
			read = Assert.IsType<MultiflexThermalCompensation>(((MultiflexSensorInput)controller.Inputs[1]).Compensation);
			// An empty field reads back as a null sensor, while the multiplier still comes
			// through.
			Assert.Null(read.ThermalSensor);
			Assert.Equal(-2f, read.CompensationMultiplier);
			controller.Disconnect();
		}
	}
}
