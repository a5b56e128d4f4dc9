/*
 * Holds the settings for one special control mode: the selected type, the timing values, the
 * prebleed sensor and setpoint, the fail-to-sample input and the bleed relay. It only stores
 * values, and each field has a plain get/set property. Defaults come from the field initializers
 * first and then from the constructor. Because the constructor body runs after the initializers,
 * its value is the one callers see wherever both set the same field.
 */
using System;

namespace Torlelio.Seldatix.Controller
{
	public class MultiflexSpecialControl
	{        
        public enum SpecialControlTypes
        {
           None = 0,
           BleedAndFeed = 1,
           BleedThenFeed = 2,
           PrebleedLockout = 3,
           PercentageTime = 4,
           CapturedSampling = 5,
           TimeModulation = 6,
           HoldingTime = 7,
           TimedCycling = 8,
        }

        /// <summary>
        /// The field initializers have already run when this body executes, so timeOnPeriod ends at
        /// 60 seconds rather than the 15 minutes in its initializer. averagingPeriod has no
        /// initializer, so it gets its 30 minutes only here. percentOfOnTime and
        /// percentOfFiveMinutes get the same 50 both ways.
        /// </summary>
        public MultiflexSpecialControl(SpecialControlTypes type)
        {
            this.type = type;
            this.percentOfOnTime = 50;
            this.timeOnPeriod = TimeSpan.FromSeconds(60);
            this.averagingPeriod = TimeSpan.FromMinutes(30);
            this.percentOfFiveMinutes = 50;
            this.prebleedSensorSetpoint = 750;
        }

        /// <summary>
        /// This field has no initializer and the constructor does not set it, so it stays
        /// TimeSpan.Zero until TimedCyclingPeriod is assigned.
        /// </summary>
        protected TimeSpan timedCyclingPeriod;
        protected SpecialControlTypes type;
		/// <summary>
		/// The sensor, the fail-to-sample contact and the bleed relay all start null. Code that
		/// reads their properties gets null until they are assigned.
		/// </summary>
		protected MultiflexSensorInput prebleedSensorControl;
        protected int percentOfOnTime = 50;
        protected TimeSpan onTime = TimeSpan.FromMinutes(30);
		
		protected TimeSpan bleedRelayLockoutTime = TimeSpan.FromMinutes(120);
        protected TimeSpan bleedRelayPrebleedTime = TimeSpan.FromMinutes(30);
        protected TimeSpan averagingPeriod; // From per bleed to say to continue bleed and feed control if over a period of time.                
        protected TimeSpan timeOnPeriod = TimeSpan.FromMinutes(15); // User entry for x seconds minutes
        protected int percentOfFiveMinutes = 50;
		        
        /// <summary>
        /// The constructor leaves these four timings alone, so their initializer values are the
        /// defaults.
        /// </summary>
        protected TimeSpan measureTime = TimeSpan.FromSeconds(60);
        protected TimeSpan samplingTime = TimeSpan.FromSeconds(30);
        protected TimeSpan blowdownTime = TimeSpan.FromSeconds(120);
        protected TimeSpan resampleDelayTime = TimeSpan.FromMinutes(60);
        protected Input failToSampleContact;

        /// <summary>
        /// This field has no initializer, so its default of 750 comes only from the constructor.
        /// </summary>
        protected float prebleedSensorSetpoint;

		protected Output bleedRelay;

		#region Properties

        public TimeSpan TimedCyclingPeriod
        {
            get { return this.timedCyclingPeriod; }
            set { this.timedCyclingPeriod = value; }
        }

		public SpecialControlTypes SpecialControlType
		{
			get { return this.type;}
			set { this.type = value;}
		}

		public MultiflexSensorInput PrebleedSensorControl
		{
			get { return this.prebleedSensorControl;}
			set { this.prebleedSensorControl = value;}
		}

        public TimeSpan OnTime
        {
            get { return this.onTime; }
            set { this.onTime = value; }
        }        

		public TimeSpan AveragingPeriod
		{
			get { return this.averagingPeriod;}
			set { this.averagingPeriod = value;}
		}
		public TimeSpan TimeOnPeriod
		{
			get { return this.timeOnPeriod;}
			set { this.timeOnPeriod = value;}
		}

		public Input FailToSampleContact
		{
			get { return this.failToSampleContact;}
			set { this.failToSampleContact = value;}
		}
        public TimeSpan ResampleDelayTime
		{
			get { return this.resampleDelayTime;}
			set { this.resampleDelayTime = value;}
		}
		public TimeSpan BlowdownTime
		{
			get { return this.blowdownTime;}
			set { this.blowdownTime = value;}
		}
		public TimeSpan SamplingTime
		{
			get { return this.samplingTime;}
			set { this.samplingTime = value;}
		}
		public TimeSpan MeasureTime
		{
			get { return this.measureTime;}
			set { this.measureTime = value;}
		}
		/// <summary>
		/// Neither percentage setter checks a range, so values below 0 or above 100 are stored as
		/// given.
		/// </summary>
		public int PercentOfFiveMinutes
		{
			get { return this.percentOfFiveMinutes;}
			set { this.percentOfFiveMinutes = value;}
		}
		public float PrebleedSensorSetpoint
		{
			get { return this.prebleedSensorSetpoint;}
			set { this.prebleedSensorSetpoint = value;}
		}

		public TimeSpan BleedRelayPrebleedTime
		{
			get { return this.bleedRelayPrebleedTime;}
			set { this.bleedRelayPrebleedTime = value;}
		}
		public TimeSpan BleedRelayLockoutTime
		{
			get { return this.bleedRelayLockoutTime;}
			set { this.bleedRelayLockoutTime = value;}
		}
		public int PercentOfOnTime
		{
			get { return this.percentOfOnTime;}
			set { this.percentOfOnTime = value;}
		}
		public Output BleedRelay
		{
			get { return this.bleedRelay;}
			set { this.bleedRelay = value;}
		}
		#endregion Properties
	}
}
