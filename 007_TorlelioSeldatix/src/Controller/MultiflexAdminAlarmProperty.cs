using System;

namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// One of the six Multiflex system (admin) alarms read and written with AA: whether it is alarmed,
	/// and whether it turns on the alarm relay or dials out.
	/// </summary>
	public class MultiflexAdminAlarmProperty
	{
		/// <summary>
		/// The alarm's index in the AA command.
		/// </summary>
		public enum IndexNames
		{
			Relay1Thru5Fuse = 0,
			Relay6Thru10Fuse = 1,
			Internal25V = 2,
			ExternalSupply15V = 3,
			RelaySupply12V = 4,
			PowerOnFault = 5
		}

		private bool turnOnAlarmRelayWhenAlarmed;
		private bool dialOutWhenAlarmed;
		private bool isAlarmed;

		public bool TurnOnAlarmRelayWhenAlarmed
		{
			get { return this.turnOnAlarmRelayWhenAlarmed; }
			set { this.turnOnAlarmRelayWhenAlarmed = value; }
		}

		public bool DialOutWhenAlarmed
		{
			get { return this.dialOutWhenAlarmed; }
			set { this.dialOutWhenAlarmed = value; }
		}

		public bool IsAlarmed
		{
			get { return this.isAlarmed; }
			set { this.isAlarmed = value; }
		}
	}
}
