// Console front of the Multiflex controller simulator (a stand-in for the device, see README):
//   mono MultiflexSimulator.exe [--telnet-port 2323] [--modem-port 2424] [--password secret] [--trace]
// It listens on 127.0.0.1 until an empty line is entered (at the end of its input it goes on until stopped);
// a line X=value changes input X.
using System;
using System.Threading;

namespace MultiflexSimulator
{
	public static class Program
	{
		public static int Main(string[] args)
		{
			int telnetPort = 2323;
			int modemPort = 2424;
			string password = "secret";
			bool trace = false;
			for (int i = 0; i < args.Length; i++)
			{
				switch (args[i])
				{
					case "--telnet-port": telnetPort = int.Parse(args[++i]); break;
					case "--modem-port": modemPort = int.Parse(args[++i]); break;
					case "--password": password = args[++i]; break;
					case "--trace": trace = true; break;
					default:
						Console.Error.WriteLine("usage: MultiflexSimulator.exe [--telnet-port N] [--modem-port N (-1: none)] [--password P] [--trace]");
						return 2;
				}
			}

			Simulator simulator = new Simulator(password);
			if (trace) simulator.Trace = Console.Out;
			simulator.Start(telnetPort, modemPort);
			Console.WriteLine("Multiflex simulator: telnet 127.0.0.1:" + simulator.TelnetPort +
				(simulator.ModemPort > 0 ? ", modem 127.0.0.1:" + simulator.ModemPort : "") + ", password '" + password + "'.");
			// a line "A=7.5" sets sensor A's level, a meter's volume today or a contact (1 closed, 0 open)
			Console.WriteLine("Type X=value to change input X; an empty line stops.");
			string line;
			while ((line = Console.ReadLine()) != null && line.Trim().Length > 0)
			{
				string[] parts = line.Split('=');
				double value;
				if (parts.Length != 2 || parts[0].Trim().Length != 1 || !char.IsLetter(parts[0].Trim()[0]) ||
					!double.TryParse(parts[1], System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out value))
				{
					Console.WriteLine("?");
					continue;
				}
				char letter = char.ToUpperInvariant(parts[0].Trim()[0]);
				simulator.State.Change(delegate(ControllerState state)
				{
					SimulatedInput input = state.Input(letter);
					if (input.Kind == 'S') input.Level = value;
					else if (input.Kind == 'M') input.VolumeToday = value;
					else input.Closed = value != 0;
				});
				Console.WriteLine(letter + " = " + simulator.State.Read(delegate(ControllerState state) { return state.Input(letter).Value; }));
			}
			// at the end of the input (e.g. started with < /dev/null) it keeps serving until it is stopped
			if (line == null) Thread.Sleep(Timeout.Infinite);
			simulator.Stop();
			return 0;
		}
	}
}
