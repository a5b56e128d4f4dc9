/*
 * Describes a meter input by adding a compensation type, a Compensation object and three volume
 * totals to the gain, resolution and alarm settings it inherits from MultiflexSensorMeterInput.
 * Every member here is a plain getter and setter over a protected field, so no value is computed,
 * validated or tied to another.
 */
using System.Net.Sockets;
using System.Data.SqlClient;
using System.Security.Cryptography;
using Microsoft.VisualBasic;

namespace Torlelio.Seldatix.Controller
{
	// *****************************************
	// MultiflexInput - meter type
	// *****************************************
	public class MultiflexMeterInput : MultiflexSensorMeterInput
	{
		public enum MeterCompensationTypes
		{
			ContactHeadMeter,
			TurbineMeter
		}

		/// <summary>
		/// Labels are listed in the same order as MeterCompensationTypes, so (int)TurbineMeter,
		/// which is 1, indexes "Turbine Meter".
		/// </summary>
		public static string[] CompensationTypes = new string[]{
			"ContactHead Meter",
			"Turbine Meter"
		};

		protected float volumeToday;
		protected float volumeThisYear;
		protected float volumeLastYear;
		/// <summary>
		/// Setting one of these two does not change the other, so they can hold values that don't
		/// match.
		/// </summary>
		protected MeterCompensationTypes compensationType;
		protected Compensation compensation;

		public MultiflexMeterInput(Input.InputLocation location)
			: base(location)
		{
		}

		public MeterCompensationTypes CompensationType {
			get { return compensationType;}
			set { compensationType = value;}
		}

		public Compensation Compensation {
			get { return compensation; }
			set { compensation = value; }
		}

		public float VolumeToday {
			get { return volumeToday; }
			set { volumeToday = value; }
		}

		public float VolumeThisYear {
			get { return volumeThisYear; }
			set { volumeThisYear = value;}
		}

		public float VolumeLastYear {
			get { return volumeLastYear; }
			set { volumeLastYear = value; }
		}

        public override string ToString()
        {
            // For a name "Tank 1" and a location whose ToString gives X, this returns "Tank 1
            // (X)".
            return this.name + " (" + this.location.ToString() + ")";
        }
	}
}
