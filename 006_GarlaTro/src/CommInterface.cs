using System;

namespace GarlaTro {
	/// <summary>
	/// The connection and password choices a controller row stores: lDefaultConnectMethodID takes a
	/// DefConnect value (the rows of tlkpConnectMethod) and lDefaultPwdID a PasswordID value.
	/// </summary>
	public class CommInterface {
		public enum DefConnect {
			Modem = 1,
			TCP = 2,
			Direct = 3,
			GPRS = 12
		}

		public enum PasswordID {
			Configure = 1,
			Service = 2,
			Observer = 3,
			Admin = 4,
			User1 = 5,
			User2 = 6,
			User3 = 7,
			User4 = 8,
			User5 = 9,
			User6 = 10,
			User7 = 11
		}
	}
}
