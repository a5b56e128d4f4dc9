/*
 * Models controller outputs (relays and current loops) as configuration objects built on IO.
 * Output adds a physical location, and its EndUpdate raises the inherited changed event so
 * listeners hear about a finished batch of edits. MultiflexOutput adds a list of interlocking
 * contacts and a float control value. MultiflexCurrentLoopOutput holds one loop's settings: 4 mA
 * and 20 mA bearings, manual percent, the controlling IO, auto mode, trims and the interlock
 * equation. Nearly every member is a plain get/set pair with no validation, so the ranges named in
 * the comments are not enforced here.
 */
using System;

namespace Torlelio.Seldatix.Controller
{
    public class Output : IO
    {
        protected OutputLocation location;

        public Output(OutputLocation location)
        {
            this.location = location;
        }

        /// <summary>
        /// Relays take 0-9 and current loops take 10-17, so a loop's value here is 10 more than in
        /// CurrentLoopLocation: CurrentLoop3 is 12 here but 2 there.
        /// </summary>
        public enum OutputLocation
        {
            Relay1 = 0,
            Relay2 = 1,
            Relay3 = 2,
            Relay4 = 3,
            Relay5 = 4,
            Relay6 = 5,
            Relay7 = 6,
            Relay8 = 7,
            Relay9 = 8,
            Relay10 = 9,
            CurrentLoop1 = 10,
            CurrentLoop2 = 11,
            CurrentLoop3 = 12,
            CurrentLoop4 = 13,
            CurrentLoop5 = 14,
            CurrentLoop6 = 15,
            CurrentLoop7 = 16,
            CurrentLoop8 = 17,
        }

        public OutputLocation Location
        {
            get { return this.location; }
            set { this.location = value; }
        }

        /// <summary>
        /// Always raises the changed event, with this object as sender and empty EventArgs, whether
        /// or not any value actually changed.
        /// </summary>
        public override void EndUpdate()
        {
            base.RaiseOnChangedEvent(this, new EventArgs());
        }

        public override string ToString()
        {
            // Combines the name inherited from IO with the enum name, so an output named Pump on
            // the third relay shows as "Pump (Relay3)".
            return name + " (" + location.ToString() + ")";
        }
    }

    public abstract class MultiflexOutput : Output
    {
        //Interlocking contacts
        protected System.Collections.ArrayList interlockingContacts;
        protected float controlValue;

        public MultiflexOutput(OutputLocation location) :
            base(location)
        {
            // Starts as an empty untyped ArrayList, so InterlockingContacts is not null unless the
            // setter assigns null; the types of added elements are not checked.
            this.interlockingContacts = new System.Collections.ArrayList();
        }

        public enum CurrentLoopLocation
        {
            CurrentLoop1 = 0,
            CurrentLoop2 = 1,
            CurrentLoop3 = 2,
            CurrentLoop4 = 3,
            CurrentLoop5 = 4,
            CurrentLoop6 = 5,
            CurrentLoop7 = 6,
            CurrentLoop8 = 7
        }

        public System.Collections.ArrayList InterlockingContacts
        {
            get { return this.interlockingContacts; }
            // Replaces the list reference itself rather than copying its elements.
            set { this.interlockingContacts = value; }
        }

        public float ControlValue
        {
            get { return this.controlValue; }
            set { this.controlValue = value; }
        }
    }

    public class MultiflexCurrentLoopOutput : MultiflexOutput
    {
        //mA bearing for 4mA.  Should be between 0 and 1023.
        protected float level4mABearing;
        //mA bearing for 20mA.  Should be between 0 and 1023.
        protected float level20mABearing;

        //0 - 100 manual setting
        protected int manualLevelPercent;

        protected IO controlledByIO;
        protected bool autoControl;
        protected Input.InputLocation physicalLocation;

        protected bool orInterlockMode;

        //These are used by the configData read routines to set themselves when read, and
        //then brought to the controller at the end of the
        //read routine
        protected float loopOffsetTrim;
        protected float loopSpanTrim;
        protected string interlockEquation;
        protected bool toggleControlMode;

        /// <summary>
        /// Values 0-13 are the lettered sources and 14-23 are relays, so Relay1 is 14 here but 0 in
        /// OutputLocation.
        /// </summary>
        public enum CurrentLoopControlledByLocation
        {
            A = 0,
            B = 1,
            C = 2,
            D = 3,
            E = 4,
            F = 5,
            G = 6,
            H = 7,
            I = 8,
            J = 9,
            K = 10,
            L = 11,
            M = 12,
            N = 13,
            Relay1 = 14,
            Relay2 = 15,
            Relay3 = 16,
            Relay4 = 17,
            Relay5 = 18,
            Relay6 = 19,
            Relay7 = 20,
            Relay8 = 21,
            Relay9 = 22,
            Relay10 = 23
        }

        //For use when mimicking setup outputs for
        //clipboard copy/paste
        protected Input.InputLocation inputLocation;

        /// <summary>
        /// Applies the defaults: 0% manual level, a bearing of 0 for 4 mA and 1000 for 20 mA (both
        /// inside the 0-1023 range noted above), toggle mode off. Fields not set here keep the
        /// language defaults, so autoControl and orInterlockMode are false and interlockEquation
        /// and controlledByIO are null.
        /// </summary>
        public MultiflexCurrentLoopOutput(Output.OutputLocation location) :
            base(location)
        {
            this.manualLevelPercent = 0;
            this.level4mABearing = 0;
            this.level20mABearing = 1000;
            toggleControlMode = false;
            // controlByValueChanged is assigned here even though it is declared below the
            // constructor; C# field order does not limit use inside the class.
            controlByValueChanged = false;
        }

        //Don't serialize!
        protected bool controlByValueChanged;

        public bool ControlByValueChanged
        {
            get { return controlByValueChanged; }
            set { controlByValueChanged = value; }
        }

        /// <summary>
        /// Carries the same names and values as MultiflexOutput.CurrentLoopLocation, 0-7, with no
        /// offset.
        /// </summary>
        public enum MultiflexCurrentLoopLocation
        {
            CurrentLoop1 = 0,
            CurrentLoop2 = 1,
            CurrentLoop3 = 2,
            CurrentLoop4 = 3,
            CurrentLoop5 = 4,
            CurrentLoop6 = 5,
            CurrentLoop7 = 6,
            CurrentLoop8 = 7
        }

        public Input.InputLocation InputLocation
        {
            get { return this.inputLocation; }
            set { this.inputLocation = value; }
        }

        public bool ToggleControlMode
        {
            get { return toggleControlMode; }
            set { toggleControlMode = value; }
        }

        public string InterlockEquation
        {
            get { return this.interlockEquation; }
            set { this.interlockEquation = value; }
        }

        public float LoopOffsetTrim
        {
            get { return this.loopOffsetTrim; }
            set { this.loopOffsetTrim = value; }
        }

        public float LoopSpanTrim
        {
            get { return this.loopSpanTrim; }
            set { this.loopSpanTrim = value; }
        }

        public bool OrInterlockMode
        {
            get { return this.orInterlockMode; }
            set { this.orInterlockMode = value; }
        }

        public Input.InputLocation PhysicalLocation
        {
            get { return this.physicalLocation; }
            set { this.physicalLocation = value; }
        }

        //mA bearing for 4mA.  Should be between 0 and 1023
        public float Level4mABearing
        {
            get { return this.level4mABearing; }
            // No clamping is done, so values outside 0-1023 are stored as given.
            set { this.level4mABearing = value; }
        }

        ////mA bearing for 20mA.  Should be between 0 and 1023        
        public float Level20mABearing
        {
            get { return this.level20mABearing; }
            set { this.level20mABearing = value; }
        }

        //0 - 100 manual setting
        public int ManualLevelPercent
        {
            get { return this.manualLevelPercent; }
            // Values outside 0-100 are stored unchanged, because the setter does not check the
            // range.
            set { this.manualLevelPercent = value; }
        }

        public IO ControlledByIO
        {
            get { return this.controlledByIO; }
            // Holds a reference to another IO object rather than a location value, and is null
            // until assigned.
            set { this.controlledByIO = value; }
        }

        public bool AutoControl
        {
            get { return this.autoControl; }
            set { this.autoControl = value; }
        }

    }
}
