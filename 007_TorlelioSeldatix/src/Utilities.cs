namespace Torlelio.Seldatix
{
	/// <summary>
	/// Values shared across the program.
	/// </summary>
	public class Utilities
	{
		/// <summary>
		/// Controller families a history import can create, as tlkpControllerType.lControllerTypeID.
		/// Multiflex is the M10 (4); FlexNet ("F" serials) is the Flex (2); the "A" serials are
		/// the Aegis family, which AutoPoll reaches as types 5 and 6: Alert is the Aegis (5) and
		/// Sentry ("A" serials holding an "X") the DCM (6).
		/// </summary>
		public enum ControllerTypes
		{
			FlexNet = 2,
			Multiflex = 4,
			Alert = 5,
			Sentry = 6
		}
	}
}
