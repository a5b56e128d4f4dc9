/*
 * Represents a contact-type Multiflex input that stores whether it is on, how long it has been on
 * today, an actuation on time, and on and off alarm durations, with its units reported as minutes.
 * Each value is kept exactly as set, and the display text joins the inherited name with the
 * location.
 */
using System;

namespace Torlelio.Seldatix.Controller
{
    public class MultiflexContactInput : MultiflexInput
    {

        private TimeSpan timeOnToday;
        private TimeSpan onTimeAlarm;

        private TimeSpan offTimeAlarm;
        
        private bool on;

        private TimeSpan actuationOnTime;



        public MultiflexContactInput(InputLocation location) : base(location)
        {
            // This runs after the base constructor, which leaves the units null, and replaces them
            // with "min"; UnitsOfMeasure then returns "min" unchanged, because only "---" is
            // blanked.
            unitsOfMeasure = "min";
        }

        
        
        public bool On
        {
            get
            {
                return on;
            }
            set
            {
                on = value;
            }
        }
        public TimeSpan TimeOnToday
        {
            get
            {
                return timeOnToday;
            }
            set
            {
                timeOnToday = value;
            }
        }
        
        public TimeSpan ActuationOnTime
        {
            get
            {
                return actuationOnTime;
            }
            set
            {
                actuationOnTime = value;
            }
        }



        /// <summary>
        /// A null name adds nothing to the text, but a null location throws NullReferenceException.
        /// </summary>
        public override string ToString()
        {
            return name + " (" + location.ToString() + ")";
        }


        public TimeSpan OnTimeAlarm
        {
            get
            {
                return onTimeAlarm;
            }
            set
            {
                onTimeAlarm = value;
            }
        }

        public TimeSpan OffTimeAlarm
        {
            get
            {
                return offTimeAlarm;
            }
            set
            {
                offTimeAlarm = value;
            }
        }


    }
}
