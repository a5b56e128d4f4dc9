/*
 * Carries the gain, resolution and low and high alarm limits for an input as plain properties over
 * protected fields, which subclasses such as MultiflexMeterInput can also read directly.
 */
using System.Net.Sockets;
using System.Data.SqlClient;
using System.Security.Cryptography;
using Microsoft.VisualBasic;

namespace Torlelio.Seldatix.Controller
{
	public class MultiflexSensorMeterInput : MultiflexInput
	{
		protected float gain;
		protected int resolution;
		/// <summary>
		/// Nothing here keeps lowAlarmValue at or below highAlarmValue.
		/// </summary>
		protected float lowAlarmValue;
		protected float highAlarmValue;

		public MultiflexSensorMeterInput(Input.InputLocation location)
			: base(location)
		{
			// Only resolution gets a non-zero default, so gain and both alarm limits start at 0
			// until set.
			resolution = 2;
		}

		public float Gain {
            get { return gain; }
            set { gain = value; }
        }

        public int Resolution {
            get { return resolution; }
            set { resolution = value; }
        }

        public float LowAlarmValue {
            get { return lowAlarmValue; }
            set { lowAlarmValue = value; }
        }

        public float HighAlarmValue {
            get { return highAlarmValue; }
            set { highAlarmValue = value; }
        }
	}
}
