/*
 * Holds the settings for one feed-verification setup: the PPM method, a fixed cycles value, and
 * the input and output points used for metering, logging and bleeding. The constructor sets only
 * the method, so every other field stays null or 0 until its property is assigned. Nothing here
 * checks that the assigned points fit the chosen method. ToString turns the method into a display
 * label.
 */
namespace Torlelio.Seldatix.Controller
{
	public class MultiflexFeedVerify
    {
        public enum PPMMethodType
        {
            None = 0,
            BleedCycles = 1,
            FixedCycles = 2,
            MeterCycles = 3,
        };

        public MultiflexFeedVerify( PPMMethodType ppmMethodType )
        {
            this.ppmMethod = ppmMethodType;
        }

        /// <summary>
        /// Each enum member maps to its own label; for example, None gives "Offline". A value cast
        /// from an integer outside 0 to 3 matches no case, so the empty string is returned.
        /// </summary>
        public override string ToString()
        {
            string returnMethod = "";

            switch (this.ppmMethod)
            {
                case PPMMethodType.None:
                    returnMethod = "Offline";
                    break;
                 case PPMMethodType.FixedCycles:
                    returnMethod = "Fixed Cycles";
                    break;
                case PPMMethodType.MeterCycles:
                    returnMethod = "Meter Cycles";
                    break;
                case PPMMethodType.BleedCycles:
                    returnMethod = "Bleed Cycles";
                    break;
           }
            return returnMethod;
        }
        protected Input verifyMeter;
		protected Input inventoryLogSensor;
		protected Input ppmLogSensor;

		protected PPMMethodType ppmMethod;
		/// <summary>
		/// The constructor does not set this, so FixedCycle reads 0 until it is assigned.
		/// </summary>
		protected float fixedCycles;

		protected Input bleedMeter;		
		protected Output bleedRelay;

		#region PROPERTIES

		public Output BleedRelay
		{
			get { return(this.bleedRelay);}
			set { this.bleedRelay = value;}
		}

		public Input BleedMeter
		{
			get { return(this.bleedMeter);}
			set { this.bleedMeter = value;}
		}
		public float FixedCycle
		{
			get { return(this.fixedCycles);}
			set { this.fixedCycles = value;}
		}

		public PPMMethodType PPMMethod
		{
			get { return(this.ppmMethod);}
			set { this.ppmMethod = value;}
		}

		public Input VerifyMeter
		{
			get { return(this.verifyMeter);}
			set { this.verifyMeter = value;}
		}
		public Input InventoryLogSensor
		{
			get { return(this.inventoryLogSensor);}
			set { this.inventoryLogSensor = value;}
		}
		public Input PPMLogSensor
		{
			get { return(this.ppmLogSensor);}
			set { this.ppmLogSensor = value;}
		}
		#endregion PROPERTIES

	}
}
