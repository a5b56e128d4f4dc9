using System;




namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// One analog sensor input, adding calibration, alarm delay, compensation settings and period
	/// statistics to the base meter input.
	/// </summary>
	public class MultiflexSensorInput : MultiflexSensorMeterInput
	{
		/// <summary>
		/// Entries are ordered to match SensorCompensationType values 0 to 6, so casting the enum
		/// to int indexes the display name; keep both lists in the same order when adding a type.
		/// </summary>
		public static string[] CompensationTypes		= { "None", "Calculated Value", "Corrosion Rate", "Inventory",
		                                                    "Rate-to-Volume", "Thermal Compen.", "Manual Entry" };

		public enum SensorCompensationType : int
		{
			None				= 0,	// Used during sensor Setup.			
			CalculatedValue	    = 1,	// No Comp. Based on Analog Input CH11,CS11 3
			CorrosionRate		= 2,	// Comp. Based on Related Rate CH11,CR12 		
			Inventory			= 3, 	// Comp. Based on Related Meter CH11,CM12		
			RateToVolume		= 4,	// Comp. Based on Rate-to-Volume Table   CH11,RV12,9	
			Thermal				= 5,	// Comp. Based on Temperature Input CH11,TC7		
			ManualEntry			= 6		// Comp. Based on Manual Entry                                  
		};
        /// <summary>
        /// These are command codes, not display names, and they do not line up index for index with
        /// SensorCompensationType; this list has nine entries against seven enum values.
        /// </summary>
        public static string[] compensationSetStrings = { "!", "CA", "CH", "CM", "IN", "ME", "RV", "TC", "TU"};
					
		// CA Computed Value. Command: AT(CA)nn. AT,n11,CA7,n11CS7.
		// CH Corrosion Rate. Command: AT(CH)nn. AT,n12,CH7,n12CH7.
		// CM Inventory       Command: AT(CM)nn. AT,n12,CM7, n12CM7.  Remark: To specify "volume factor", send AT,CM6.
		// ME Manual Entry.	  Command: AT(ME)(cc,cc...) Up to 5.  0.00 -> 20 mA, 5.00 -> 4 mA. AT,n11,ME7,cc,cc,cc,cc,cc.
		// RV Rate-tp-Volume. Command: AT(RV)nn. AT,n12,RV12, PM1, PM2, etc
		// TU Thermal  		  Command: AT(TU)nn. AT,n12,TU7, n12TU7.

		private SensorValueChangeHandler OnSensorValueChangeHandler;
		protected float displayedValue;
		protected float periodMinimum;
		protected float periodMaximum;
		protected float periodAverage;
		protected int sampleSize;
		protected Compensation compensation;
		protected SensorCompensationType compensationType;
		protected float measuredLevel;
		protected float defaultGain;
		protected float offsetAdjust;
		protected float defaultOffset;
		protected int inputCardID;
		protected TimeSpan alarmDelay;
		protected MultiflexMeterInput targetMeter;
		protected MultiflexMeterInput thermalSensor;
		protected TimeUnit inputRate;
		protected float compensationMultiplier;

		public TimeUnit InputRate
		{
			get { return inputRate; }
			set 
			{
				inputRate = value;
			}
		}

		public float DefaultOffset
		{
			get 
			{
				return this.defaultOffset; 
			}
			set 
			{
				this.defaultOffset = value; 
			}
		}

        public float OffsetAdjust
        {
            get
            {
                return this.offsetAdjust;
            }
            set
            {
                this.offsetAdjust = value;
            }
        }
		public override string ToString()
		{
			// Used as the display text, e.g. a sensor named "pH" shows as "pH (" plus the location
			// text plus ")".
			return  name + " (" + location.ToString()+")";
		}

		public float CompensationMultiplier
		{
			get 
			{
				return compensationMultiplier;
			}
			set 
			{
				this.compensationMultiplier = value;
			}
		}

		public MultiflexMeterInput ThermalSensor
		{
			get
			{
				return this.thermalSensor;
			}
			set
			{
				this.thermalSensor = value;
			}
		}

		public SensorCompensationType CompensationType
		{
			get
			{
				return this.compensationType;
			}
			set
			{
				this.compensationType = value;
			}
		}

		public MultiflexMeterInput TargetMeter
		{
			get
			{
				return this.targetMeter;
			}
			set
			{
				this.targetMeter = value;
			}
		}

		public TimeSpan AlarmDelay
		{
			get
			{
				return alarmDelay;
			}
			set 
			{
				alarmDelay = value; 
			}
		}

		public int InputCardID
		{
			get
			{
				return this.inputCardID; 
			}
			set
			{
				this.inputCardID = value;
			}
		}

		public float DefaultGain
		{
			get
			{
				return this.defaultGain;
			}
			set
			{
				this.defaultGain = value;
			}
		}

		public float MeasuredLevel
		{
			get 
			{
				return this.measuredLevel;
			}
			set 
			{
				this.measuredLevel = value;
			}
		}

		public Compensation Compensation
		{
			get 
			{
				return compensation;
			}
			set 
			{
				this.compensation = value; 
			}
		}

		public int SampleSize
		{
			get
			{
				return sampleSize; 
			}
			set 
			{
				this.sampleSize = value;
			}
		}

		/// <summary>
		/// Events handling
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public delegate void SensorValueChangeHandler(object sender, EventArgs e);

		/// <summary>
		/// Explicit accessors route subscriptions to the private handler so DisplayedValue can test
		/// it for null before raising.
		/// </summary>
		public event SensorValueChangeHandler OnSensorValueChange
		{
			add 
			{
				OnSensorValueChangeHandler += value;
			}
			remove 
			{
				OnSensorValueChangeHandler -= value;
			}
		}

		/// <summary>
		/// This is the value that is displayed on the Input screen. This value may be dependant on compensation.
		/// </summary>
		public float DisplayedValue
		{
			get	
			{ 
				return displayedValue; 
			}
			set
			{
				// The old value is compared before assignment so setting the same reading again
				// raises no event, and the handler is checked for null so an input with no
				// subscribers never throws.
				bool notifyObservers		= ((displayedValue != value) && (OnSensorValueChangeHandler != null));
				this.displayedValue			= value;
				if (notifyObservers)
				{
					// Handlers run synchronously on the setter's thread after the new value is
					// stored, so a handler reading DisplayedValue sees the new reading.
					OnSensorValueChangeHandler(this, EventArgs.Empty);
				}
			}
		}
		
		public float PeriodMinimum
		{
			get 
			{ 
				return periodMinimum; 
			}
			set
			{
				this.periodMinimum = value;
			}
		}

		public float PeriodMaximum
		{
			get 
			{ 
				return periodMaximum; 
			}
			set
			{
				this.periodMaximum = value;
			}
		}

		public float PeriodAverage
		{
			get 
			{ 
				return periodAverage; 
			}
			set
			{
				this.periodAverage = value;
			}
		}

		/// <summary>
		/// Offsets start at zero so an uncalibrated input reports its raw level, and the alarm
		/// delay defaults to five minutes; other fields keep their type defaults until set.
		/// </summary>
		public MultiflexSensorInput(Input.InputLocation location)
			: base(location)
		{
			offsetAdjust	= 0f;
			defaultOffset	= 0f;
		    alarmDelay      = TimeSpan.FromMinutes(5);
		}

	}
}
