// Stand-in for Gigasoft ProEssentials (see Pesgo.cs): the event arguments the report code reads.
using System;

namespace Gigasoft.ProEssentials.EventArg
{
	/// <summary>Raised for each grid number before it is drawn; AxisType 0 is a Y axis, 2 the X axis.</summary>
	public class CustomGridNumberEventArgs : EventArgs
	{
		private int axisType;
		private double numberValue;
		private string numberString;

		public CustomGridNumberEventArgs(int axisType, double numberValue, string numberString)
		{
			this.axisType = axisType;
			this.numberValue = numberValue;
			this.numberString = numberString;
		}

		public int AxisType { get { return this.axisType; } }
		public double NumberValue { get { return this.numberValue; } }
		public string NumberString { get { return this.numberString; } set { this.numberString = value; } }
	}

	/// <summary>Raised when a click lands on a data point.</summary>
	public class DataHotSpotEventArgs : EventArgs
	{
		private int subsetIndex;
		private int pointIndex;

		public DataHotSpotEventArgs(int subsetIndex, int pointIndex)
		{
			this.subsetIndex = subsetIndex;
			this.pointIndex = pointIndex;
		}

		public int SubsetIndex { get { return this.subsetIndex; } }
		public int PointIndex { get { return this.pointIndex; } }
	}
}
