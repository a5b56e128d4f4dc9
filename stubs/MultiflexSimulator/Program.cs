// Console front of the Multiflex controller simulator (a stand-in for the device, see README):
//   mono MultiflexSimulator.exe [--telnet-port 2323] [--modem-port 2424] [--password secret] [--trace]
// It listens on 127.0.0.1 until Enter is pressed (or, without a console, until it is stopped).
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
			if (Console.IsInputRedirected)
			{
				Thread.Sleep(Timeout.Infinite);
			}
			Console.WriteLine("Press Enter to stop.");
			Console.ReadLine();
			simulator.Stop();
			return 0;
		}
	}
}
