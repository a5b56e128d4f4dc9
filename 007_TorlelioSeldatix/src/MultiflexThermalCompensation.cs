/*
 * Holds the settings for a thermal compensation: the sensor input it uses, which is null until
 * assigned, and a multiplier that starts at -0.97. Both are plain read-write properties with no
 * checks.
 */
using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
    public class MultiflexThermalCompensation : MultiflexCompensation
    {
        private MultiflexSensorInput thermalSensor; 
        private float compensationMultiplier;

        public MultiflexThermalCompensation()
        {
            compensationMultiplier = -0.97F;
            thermalSensor = null;
        }

        public MultiflexSensorInput ThermalSensor
        {
            get { return thermalSensor; }
            set { thermalSensor = value; }
        }

        public float CompensationMultiplier
        {
            get { return compensationMultiplier;}
            set { compensationMultiplier = value;}
        }
    }
}
