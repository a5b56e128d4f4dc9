using MultiflexSimulator;
using Torlelio.Seldatix.Controller;
using Xunit;

namespace Seldatix.Tests
{
	internal static class Simulators
	{
		/// <summary>The program's M10 model of the simulated controller, connected over telnet and logged on.</summary>
		public static MultiflexM10Controller LoggedOnController(Simulator simulator, string password)
		{
			MultiflexM10Controller controller = new MultiflexM10Controller("127.0.0.1", simulator.TelnetPort);
			controller.Password = password;
			Assert.True(controller.Connect());
			Assert.True(controller.Logon(controller.Password));
			return controller;
		}
	}
}
