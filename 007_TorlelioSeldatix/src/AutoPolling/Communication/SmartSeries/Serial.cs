#region Using Directives
using System;
using System.Text;
using System.Threading;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.SmartSeries
{
	/// <summary>
	/// The direct cable link to a SmartSeries controller: the modem link without the modem. The
	/// port is opened and a carriage return wakes the controller's "Password:" prompt; logon and
	/// commands are the modem link's.
	/// </summary>
	public class Serial : Modem
	{
		public override bool Connect()
		{
			bool rc = false;
			try
			{
				if (!this.modem.IsOpen)
				{
					this.modem.Open();
					this.FlushModemBuffer();
					this.modem.Write("\r");

					StringBuilder buffer = new StringBuilder();
					DateTime startTime = DateTime.Now;
					while (!rc && (DateTime.Now - startTime).TotalSeconds < 10)
					{
						string line = this.modem.ReadLine();
						buffer.Append(line);
						rc = buffer.ToString().IndexOf("Password:") >= 0;
						if (line.Length == 0)
							Thread.Sleep(20);
					}
					this.connected = rc;
				}
				if (!rc)
					this.CleanUpResources();
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				rc = false;
			}
			return rc;
		}
	}
}
