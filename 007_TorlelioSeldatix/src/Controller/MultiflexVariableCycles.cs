/*
 * Holds three range thresholds, a cycles value for each range, and a maximum conductivity, all as
 * plain float properties. The constructor does nothing, so all seven values start at 0 until they
 * are set.
 */
namespace Torlelio.Seldatix.Controller
{
	public class MultiflexVariableCycles
	{
		public MultiflexVariableCycles()
		{
		}

        
        /// <summary>
        /// No setter enforces low at or below medium at or below high. Only the Low, Medium and
        /// High names pair each range with its cycles value.
        /// </summary>
        protected float lowRange;
        protected float mediumRange;
        protected float highRange;

        protected float lowCycles;
        protected float mediumCycles;
        protected float highCycles;

        /// <summary>
        /// Maximum conductivity is kept apart from the three ranges and has no check against them.
        /// </summary>
        protected float maximumConductivity;

        #region Properties
        public float MaximumConductivity
        {
            get { return this.maximumConductivity; }
            set { this.maximumConductivity = value; }
        }
        public float LowCycles
        {
            get { return this.lowCycles; }
            set { this.lowCycles = value; }
        }
        public float MediumCycles
        {
            get { return this.mediumCycles; }
            set { this.mediumCycles = value; }
        }
        public float HighCycles
        {
            get { return this.highCycles; }
            set { this.highCycles = value; }
        }
        public float LowRange
        {
            get { return this.lowRange; }
            set { this.lowRange = value; }
        }
        public float MediumRange
        {
            get { return this.mediumRange; }
            set { this.mediumRange = value; }
        }
        public float HighRange
        {
            get { return this.highRange; }
            set { this.highRange = value; }
        }
        #endregion
	}
}
