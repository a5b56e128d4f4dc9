/*
 * Holds the settings that every Multiflex input adds to the base Input: a logging period, units,
 * alarm text and time, alarm actions, sensor and card type, and two-point calibration data. The
 * constructor sets the defaults first, and subclass constructors such as the contact input's can
 * then override them, for example by setting the units. The properties only store and return their
 * fields, except the units getter, which turns a "---" placeholder into an empty string.
 */
using System;

namespace Torlelio.Seldatix.Controller
{
    public class MultiflexInput : Input
    {
        protected TimeSpan currentPeriod;
        protected string unitsOfMeasure;
        protected string alarmMessage;
        protected DateTime alarmDate;
        protected bool setAlarmRelay;
        protected bool dialOutOnAlarm;
        protected bool clearAlarm;

        /// <summary>
        /// The calibration points and values have no accessors in this class, so as protected
        /// fields they can be reached only from this class and its subclasses.
        /// </summary>
        protected float calibration1stPoint;
        protected float calibration2ndPoint;

        protected bool useFactoryDefaultCalibration;
        protected bool overrideCalibrationFailureWarningMessage;

        protected float calibration1stValue;
        protected float calibration2ndValue;

        protected string inputCardTypeString;

        protected MultiflexSeriesController.SensorType sensorType;

        /// <summary>
        /// A new input logs every five minutes and starts with the alarm relay, dial-out, alarm
        /// clearing and both calibration overrides switched off. The current period, units, alarm
        /// text, alarm date, sensor type and calibration numbers keep their type defaults until
        /// they are set: zero, null, DateTime.MinValue, or the enum's zero value.
        /// </summary>
        public MultiflexInput(InputLocation location) : base(location)
        {
            logPeriod = TimeSpan.FromMinutes(5);
            setAlarmRelay = false;
            dialOutOnAlarm = false;
            clearAlarm = false;
            setAlarmRelay = false;
            dialOutOnAlarm = false;
            useFactoryDefaultCalibration = false;
            overrideCalibrationFailureWarningMessage = false;
        }

        public MultiflexSeriesController.SensorType SensorType
        {
            get
            {
                return sensorType;
            }
            set
            {
                sensorType = value;
            }
        }
        public string InputCardTypeString
        {
            get
            {
                return inputCardTypeString;
            }
            set
            {
                inputCardTypeString = value;
            }
        }
        public TimeSpan CurrentPeriod
        {
            get
            {
                return currentPeriod;
            }
            set
            {
                currentPeriod = value;
            }
        }
        public string AlarmMessage
        {
            get
            {
                return alarmMessage;
            }

            set
            {
                alarmMessage = value;
            }
        }
        public DateTime AlarmDate
        {
            get
            {
                return alarmDate;
            }

            set
            {
                alarmDate = value;
            }
        }
        /// <summary>
        /// The stored field is left unchanged, so a value set as "---" reads back as "" while "min"
        /// reads back as "min". A null field returns null, so callers that expect text must allow
        /// for it.
        /// </summary>
        public string UnitsOfMeasure
        {
            get
            {
                string units = unitsOfMeasure;
                if (units == "---")
                {
                    units = "";
                }

                return units;
            }

            set
            {
                unitsOfMeasure = value;
            }
        }
        public bool SetAlarmRelay
        {
            get
            {
                return setAlarmRelay;
            }
            set
            {
                setAlarmRelay = value;
            }
        }

        public bool DialOutOnAlarm
        {
            get
            {
                return dialOutOnAlarm;
            }
            set
            {
                dialOutOnAlarm = value;
            }
        }

        public bool ClearAlarm
        {
            get
            {
                return clearAlarm;
            }
            set
            {
                clearAlarm = value;
            }
        }


    }
}
