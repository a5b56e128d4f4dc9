// Starts the SmartSeries controller simulator (see Simulator.cs) until Enter is pressed.
// Usage: SmartSeriesSimulator.exe [telnet port, default 3001] [line port, default 3002]
using System;

namespace SmartSeriesSimulator
{
	public static class Program
	{
		public static void Main(string[] args)
		{
			Simulator simulator = new Simulator();
			int telnet = simulator.StartTelnet(args.Length > 0 ? int.Parse(args[0]) : 3001);
			int line = simulator.StartLine(args.Length > 1 ? int.Parse(args[1]) : 3002);
			Console.WriteLine("SmartSeries simulator " + simulator.SerialNumber + " (password " + simulator.Password + "): telnet on 127.0.0.1:" + telnet + ", serial/modem line on 127.0.0.1:" + line + ". Enter stops it.");
			Console.ReadLine();
			simulator.Stop();
		}
	}
}
