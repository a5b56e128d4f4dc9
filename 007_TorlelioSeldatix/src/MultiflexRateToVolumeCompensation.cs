/*
 * Holds a target water meter location as a single char and the time unit the rate is measured in,
 * both plain properties, deriving directly from Compensation.
 */
using System.Xml.Serialization;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexRateToVolumeCompensation.
	/// </summary>
	public class MultiflexRateToVolumeCompensation : Compensation
	{
		private char targetWaterMeterLocation;
		private TimeUnit rateMeasureInUnits;

		public MultiflexRateToVolumeCompensation()
		{
			// Rates are taken per hour unless a caller sets another unit.
			rateMeasureInUnits = TimeUnit.Hours;
		}

		public char TargetWaterMeterLocation
		{
			get
			{
				return targetWaterMeterLocation;
			}
			set
			{
				targetWaterMeterLocation = value;
			}
		}

		public TimeUnit RateMeasureInUnits
		{
			get
			{
				return this.rateMeasureInUnits;
			}
			set
			{
				this.rateMeasureInUnits = value;
			}
		}
	}
}
