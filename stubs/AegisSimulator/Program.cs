// The Aegis controller simulator's command line: AegisSimulator.exe [port] serves a sample
// controller on http://127.0.0.1:port/ (default 8080) until it is stopped.
using System;
using System.Globalization;
using System.Threading;

namespace AegisSimulator
{
	public static class Program
	{
		public static void Main(string[] args)
		{
			int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 8080;
			Simulator simulator = new Simulator(AegisController.CreateSample(DateTime.Now));
			simulator.Start(port);
			Console.WriteLine("Aegis simulator: http://127.0.0.1:" + simulator.Port + "/ serial " + simulator.Controller.SerialNumber
				+ ", password " + simulator.Controller.Password + ". Ctrl+C stops it.");
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
