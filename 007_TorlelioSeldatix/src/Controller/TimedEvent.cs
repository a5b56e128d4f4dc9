/*
 * Holds the schedule of one timed event on a relay output: start day, start time, on duration,
 * frequency and an identifier, each exposed through a property. StartDay checks its value against
 * the parent relay's event cycle, so ParentRelay has to be set before StartDay. Without a parent,
 * the assignment is dropped and startDay keeps its old value, which starts at 0.
 */
using System;
using System.Data.SqlClient;

namespace Torlelio.Seldatix.Controller
{
    public class TimedEvent
    {
        public enum TimedEventFrequency
        {
            Once,
            Alternate,
            Every
        }
        #region Memebers
        protected int startDay = 0;
        protected DateTime startTime;
        protected TimeSpan onTime;
        protected TimedEventFrequency eventFrequency;
        /// <summary>
        /// Stays -1 when the parameterless constructor is used and EventID is never assigned.
        /// </summary>
        protected int eventID=-1;
        protected MultiflexRelayOutput parentRelay;

        #endregion
        #region Properties
        public TimedEventFrequency EventFrequency
        {
            get { return eventFrequency; }
            set { eventFrequency = value; }
        }
        public TimeSpan OnTime
        {
            get { return onTime; }
            set { onTime = value; }
        }
        public DateTime StartTime
        {
            get { return startTime; }
            set { startTime = value; }
        }
        public int StartDay
        {
            get
            {
                return startDay;
            }
            set
            {
                // With no parent relay the new value is ignored, so setting StartDay before
                // ParentRelay loses it.
                if (parentRelay != null)
                {
                    switch (parentRelay.EventCycle)
                    {
                        case MultiflexRelayOutput.EventCycleTypes.Monthly:
                            // Monthly accepts days 1 to 28, so 15 is stored while 30 or 0 falls
                            // back to 1.
                            if (value <= 28 && value >= 1)
                                startDay = value;
                            else
                                startDay = 1;
                            break;

                        case MultiflexRelayOutput.EventCycleTypes.Weekly:
                            // Weekly accepts days 1 to 7, so 9 is stored as 1.
                            if (value <= 7 && value >= 1)
                                startDay = value;
                            else
                                startDay = 1;
                            break;
                        // Every other cycle type stores 1, whatever value is given.
                        default:
                            startDay = 1;
                            break;
                    }
                }
            }
        }
        public int EventID
        {
            get { return eventID; }
            set { eventID = value; }
        }
        public MultiflexRelayOutput ParentRelay
        {
            get { return parentRelay; }
            set { parentRelay = value; }
        }
        #endregion

        public TimedEvent(int eventID)
        {
            this.eventID = eventID;
        }
        public TimedEvent()
        {
        }
    }
}
