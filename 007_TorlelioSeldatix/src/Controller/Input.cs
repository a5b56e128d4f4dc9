using System;

namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// A controller input at one of the 26 input locations A-Z, of type sensor, meter or contact.
	/// </summary>
	public class Input : IO
	{
		/// <summary>
		/// The 26 input letters; the value is the index in the controller's Inputs list (letter - 'A').
		/// </summary>
		public enum InputLocation
		{
			A, B, C, D, E, F, G, H, I, J, K, L, M, N, O, P, Q, R, S, T, U, V, W, X, Y, Z
		}

		public enum InputType
		{
			None,
			Sensor,
			Meter,
			Contact
		}

		protected InputLocation location;
		protected InputType type;

		public Input(InputLocation location)
		{
			this.location = location;
			this.type = InputType.None;
		}

		public InputLocation Location
		{
			get { return this.location; }
		}

		public InputType Type
		{
			get { return this.type; }
			set { this.type = value; }
		}
	}
}
