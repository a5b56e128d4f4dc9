/*
 * Data holder for a corrosion-rate compensation: a conductivity sensor input plus four float
 * values (alloy number and anodic, cathodic and pitting levels). Every property is a plain get and
 * set with no validation or range checks, and each float starts at zero until set.
 */
using System.Xml.Serialization;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexCorrosionRateCompensation.
	/// </summary>
	public class MultiflexCorrosionRateCompensation : MultiflexCompensation
	{

		private MultiflexSensorInput conductivitySensor;
		private float alloyNumber;
		private float anodicLevel;
		private float cathodicLevel;
		private float pittingLevel;

		public MultiflexCorrosionRateCompensation()
		{
			
		}

		public MultiflexSensorInput ConductivitySensor
		{
			get
			{
				return conductivitySensor;
			}
			set
			{
				conductivitySensor = value;
			}
		}

		public float AlloyNumber
		{
			get
			{
				return alloyNumber;
			}
			set
			{
				alloyNumber = value;
			}
		}


		public float AnodicLevel
		{
			get
			{
				return anodicLevel;
			}
			set
			{
				anodicLevel = value;
			}
		}

		public float CathodicLevel
		{
			get
			{
				return cathodicLevel;
			}
			set
			{
				cathodicLevel = value;
			}
		}

		public float PittingLevel
		{
			get
			{
				return pittingLevel;
			}
			set
			{
				pittingLevel = value;
			}
		}
	}
}
