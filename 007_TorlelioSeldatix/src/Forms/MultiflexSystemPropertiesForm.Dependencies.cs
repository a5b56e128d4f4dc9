/*
 * Copies relations from the typed configuration DataSet onto the live objects in controller.Inputs
 * and controller.Outputs, and handles two UI events. Each method walks one child table, climbs
 * GetParentRow links to the owning Input or Output row, turns that row's Location name into an
 * enum value and uses its number as the index into the controller's list. Names in the rows that
 * point at other inputs or outputs are resolved the same way and assigned as references, so every
 * location a row names must already hold an object of the expected type before these methods run.
 * Optional columns that are null, empty or not an enum name leave the target property as it was.
 */
using System;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;

namespace Torlelio.Seldatix.Forms
{
    /// <summary>
    /// Summary description for MultiflexSystemProperties.
    /// </summary>
    public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// For each feed verify row, finds the relay output it belongs to and sets that output's
        /// FeedVerify links (bleed meter, bleed relay, inventory and PPM log sensors, verify meter)
        /// to objects already in the controller.
        /// </summary>
        private void SetOutputDependencies()
        {
            // Each row here must have a parent relay row, and that one a parent output row; a
            // missing parent leaves the variable null and the next GetParentRow or Location access
            // throws.
            foreach (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexFeedVerifyRow row in this.multiflexConfigurationSchema1.MultiflexFeedVerify.Rows)
            {
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexRelayOutputRow relayRow;
                // The relation names are the DataSet's relation names and must match the schema
                // exactly, or GetParentRow throws.
                relayRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexRelayOutputRow)row.GetParentRow("MultiflexRelayOutputMultiflexFeedVerify");
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow outputRow;
                outputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow)relayRow.GetParentRow("OutputMultiflexRelayOutput");
                // Enum.IsDefined with a string accepts only an exact member name, so a numeric
                // string such as "3" or a name in another case is skipped, and only names that
                // pass reach Enum.Parse.
                if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), outputRow.Location))
                {

                    Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation;
                    outputLocation = (Torlelio.Seldatix.Controller.Output.OutputLocation)
                        System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                        outputRow.Location, true);

                    Torlelio.Seldatix.Controller.MultiflexRelayOutput relayOutput;
                    // The enum value's number is the index into controller.Outputs, so the list
                    // must be laid out in OutputLocation order; the cast throws
                    // InvalidCastException if the object at that slot is not a
                    // MultiflexRelayOutput.
                    relayOutput =
                        (Torlelio.Seldatix.Controller.MultiflexRelayOutput)this.controller.Outputs[
                        (int)outputLocation];
                    Torlelio.Seldatix.Controller.MultiflexFeedVerify feedVerify;
                    feedVerify = relayOutput.FeedVerify;

                    // The null check comes first because reading a null typed column throws; each
                    // of the following blocks repeats this guard, parse and lookup for one column.
                    if (!row.IsBleedMeterNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.BleedMeter))
                    {
                        Torlelio.Seldatix.Controller.Input.InputLocation inputLocation;
                        inputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                            row.BleedMeter, true);
                        // Assigns the existing controller input, not a copy, so the feed verify
                        // and the controller share one object.
                        feedVerify.BleedMeter = (Torlelio.Seldatix.Controller.Input)
                            this.controller.Inputs[(int)inputLocation];
                    }


                    // The bleed relay is an output name, so it is checked against OutputLocation
                    // and looked up in Outputs rather than Inputs.
                    if (!row.IsBleedRelayNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), row.BleedRelay))
                    {
                        Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation2;

                        outputLocation2 = (Torlelio.Seldatix.Controller.Output.OutputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                            row.BleedRelay, true);
                        feedVerify.BleedRelay = (Torlelio.Seldatix.Controller.Output)
                            this.controller.Outputs[(int)outputLocation2];
                    }

                    // Inventory and PPM log sensors follow the same input pattern as the bleed
                    // meter.
                    if (!row.IsInventoryLogSensorNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.InventoryLogSensor))
                    {
                        Torlelio.Seldatix.Controller.Input.InputLocation inputLocation;
                        inputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                            row.InventoryLogSensor, true);
                        feedVerify.InventoryLogSensor = (Torlelio.Seldatix.Controller.Input)
                            this.controller.Inputs[(int)inputLocation];
                    }
                    if (!row.IsPPMLogSensorNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.PPMLogSensor))
                    {
                        Torlelio.Seldatix.Controller.Input.InputLocation inputLocation;
                        inputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                            row.PPMLogSensor, true);
                        feedVerify.PPMLogSensor = (Torlelio.Seldatix.Controller.Input)
                            this.controller.Inputs[(int)inputLocation];
                    }
                    if (!row.IsVerifyMeterNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.VerifyMeter))
                    {
                        Torlelio.Seldatix.Controller.Input.InputLocation inputLocation;
                        inputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                            row.VerifyMeter, true);
                        feedVerify.VerifyMeter = (Torlelio.Seldatix.Controller.Input)
                            this.controller.Inputs[(int)inputLocation];
                    }
                    // Stores the updated FeedVerify and relay output back at the slot they were
                    // read from.
                    relayOutput.FeedVerify = feedVerify;
                    this.controller.Outputs[(int)outputLocation] = relayOutput;
                }
            }
        }

        /// <summary>
        /// For each sensor input row, finds its controller MultiflexSensorInput and, based on the
        /// compensation type that object already carries, fills in the one link that compensation
        /// needs.
        /// </summary>
        private void SetInputDependencies()
        {
            // Same climb as for outputs: sensor input row to sensor meter input row to input row,
            // whose Location picks the controller slot.
            foreach (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexSensorInputRow row in this.multiflexConfigurationSchema1.MultiflexSensorInput.Rows)
            {
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexSensorMeterInputRow sensorMeterInputRow;
                sensorMeterInputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexSensorMeterInputRow)
                    row.GetParentRow("MultiflexSensorMeterInputMultiflexSensorInput");
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.InputRow inputRow;
                inputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.InputRow)
                    sensorMeterInputRow.GetParentRow("InputMultiflexSensorMeterInput");

                // A Location that is not an exact InputLocation name skips the whole row.
                if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), inputRow.Location))
                {

                    Torlelio.Seldatix.Controller.Input.InputLocation inputLocation1;
                    inputLocation1 = (Torlelio.Seldatix.Controller.Input.InputLocation)
                        System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                        inputRow.Location, true);

                    Torlelio.Seldatix.Controller.MultiflexSensorInput multiflexSensorInput;
                    multiflexSensorInput =
                        (Torlelio.Seldatix.Controller.MultiflexSensorInput)this.controller.Inputs[(int)inputLocation1];

                    // Only inputs that already have a Compensation object are touched; this method
                    // links it but never creates one.
                    if (multiflexSensorInput.Compensation != null)
                    {
                        // The switch goes by the controller object's CompensationType, not by
                        // which columns the row has filled; a type with no case here is left as
                        // is.
                        switch (multiflexSensorInput.CompensationType)
                        {
                            // Corrosion rate compensation needs a conductivity sensor, taken from
                            // the controller input named in ConductivitySensor.
                            case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CorrosionRate:

                                if (!row.IsConductivitySensorNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.ConductivitySensor))
                                {

                                    Torlelio.Seldatix.Controller.Input.InputLocation inputLocation2;

                                    inputLocation2 = (Torlelio.Seldatix.Controller.Input.InputLocation)
                                        System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                                        row.ConductivitySensor, true);

                                    Torlelio.Seldatix.Controller.MultiflexSensorInput conductivitySensor;
                                    conductivitySensor =
                                        (Torlelio.Seldatix.Controller.MultiflexSensorInput)this.controller.Inputs[
                                        (int)inputLocation2];

                                    MultiflexCorrosionRateCompensation corrosionRateCompensation;
                                    // The cast assumes Compensation matches CompensationType; a
                                    // mismatch throws InvalidCastException.
                                    corrosionRateCompensation = (MultiflexCorrosionRateCompensation)multiflexSensorInput.Compensation;

                                    corrosionRateCompensation.ConductivitySensor = conductivitySensor;
                                    multiflexSensorInput.Compensation = corrosionRateCompensation;

                                    this.controller.Inputs[(int)inputLocation1] = multiflexSensorInput;
                                }

                                break;
                            case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.RateToVolume:
                                // Rate to volume needs only a meter location character, so no enum
                                // lookup is made.
                                if (!row.IsTargetWaterMeterLocationNull())
                                {

                                    MultiflexRateToVolumeCompensation rateToVolumeCompensation;
                                    rateToVolumeCompensation = (MultiflexRateToVolumeCompensation)multiflexSensorInput.Compensation;
                                    // Convert.ToChar on a string needs exactly one character: "B"
                                    // gives 'B', while "" or "AB" throws FormatException.
                                    rateToVolumeCompensation.TargetWaterMeterLocation = System.Convert.ToChar(row.TargetWaterMeterLocation);
                                    multiflexSensorInput.Compensation = rateToVolumeCompensation;

                                    this.controller.Inputs[(int)inputLocation1] = multiflexSensorInput;
                                }

                                break;
                            // Thermal compensation links the controller input named in
                            // ThermalSensor, in the same way as the conductivity sensor above.
                            case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.Thermal:
                                if (!row.IsThermalSensorNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.ThermalSensor))
                                {

                                    Torlelio.Seldatix.Controller.Input.InputLocation inputLocation2;
                                    inputLocation2 =
                                        (Torlelio.Seldatix.Controller.Input.InputLocation)
                                        System.Enum.Parse(
                                        typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                                        row.ThermalSensor, true);

                                    Torlelio.Seldatix.Controller.MultiflexSensorInput thermalSensor;
                                    thermalSensor =
                                        (Torlelio.Seldatix.Controller.MultiflexSensorInput)this.controller.Inputs[(int)inputLocation2];
                                    MultiflexThermalCompensation thermalCompensation;
                                    thermalCompensation = (MultiflexThermalCompensation)multiflexSensorInput.Compensation;

                                    thermalCompensation.ThermalSensor = thermalSensor;
                                    multiflexSensorInput.Compensation = thermalCompensation;

                                    // Writes back at the object's own Location index.
                                    this.controller.Inputs[(int)multiflexSensorInput.Location] = multiflexSensorInput;
                                }
                                break;
                            case Torlelio.Seldatix.Controller.MultiflexSensorInput.SensorCompensationType.CalculatedValue:
                                // The column holds the output's OutputLocation name, as saved.
                                if (!row.IsFeedVerifyOutputNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), row.FeedVerifyOutput))
                                {
                                    Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation;
                                    outputLocation =
                                        (Torlelio.Seldatix.Controller.Output.OutputLocation)
                                        System.Enum.Parse(
                                        typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                                        row.FeedVerifyOutput, true);

                                    // The target is cast only to MultiflexOutput, so any output
                                    // type derived from it is accepted here.
                                    Torlelio.Seldatix.Controller.MultiflexOutput feedVerifyOutput;
                                    feedVerifyOutput =
                                        (Torlelio.Seldatix.Controller.MultiflexOutput)this.controller.Outputs[(int)outputLocation];

                                    MultiflexCalculatedValueCompensation calculatedValueCompensation;
                                    calculatedValueCompensation = (MultiflexCalculatedValueCompensation)multiflexSensorInput.Compensation;

                                    calculatedValueCompensation.FeedVerifyOutput = feedVerifyOutput;
                                    multiflexSensorInput.Compensation = calculatedValueCompensation;

                                    // Written back at the index of the sensor's own Location.
                                    this.controller.Inputs[(int)multiflexSensorInput.Location] = multiflexSensorInput;
                                }
                                break;
                        }
                    }
                }
            }
        }


        /// <summary>
        /// For each special control row, builds a new MultiflexSpecialControl from the row's
        /// columns and sets it on the owning relay output, replacing whatever special control was
        /// there.
        /// </summary>
        private void SyncSpecialControl()
        {
            foreach (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexSpecialControlRow row in this.multiflexConfigurationSchema1.MultiflexSpecialControl.Rows)
            {
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexRelayOutputRow relayOutputRow;
                relayOutputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexRelayOutputRow)
                    row.GetParentRow("MultiflexRelayOutputMultiflexSpecialControl");
                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow outputRow;
                outputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow)
                    relayOutputRow.GetParentRow("OutputMultiflexRelayOutput");

                // Rows whose output Location is not an exact OutputLocation name are skipped.
                if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), outputRow.Location))
                {

                    Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation;
                    outputLocation = (Torlelio.Seldatix.Controller.Output.OutputLocation)
                        System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                        outputRow.Location, true);

                    Torlelio.Seldatix.Controller.MultiflexRelayOutput multiflexOutput;
                    multiflexOutput =
                        (Torlelio.Seldatix.Controller.MultiflexRelayOutput)this.controller.Outputs[
                        (int)outputLocation];

                    // An unknown special control type skips the row, so the relay output keeps its
                    // earlier SpecialControl.
                    if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.MultiflexSpecialControl.SpecialControlTypes), row.SpecialControlType))
                    {
                        Torlelio.Seldatix.Controller.MultiflexSpecialControl.SpecialControlTypes specialControlType;
                        specialControlType = (Torlelio.Seldatix.Controller.MultiflexSpecialControl.SpecialControlTypes)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.MultiflexSpecialControl.SpecialControlTypes),
                            row.SpecialControlType, true);

                        Torlelio.Seldatix.Controller.MultiflexSpecialControl multiflexSpecualControl;
                        // Built fresh each time, so fields whose columns are empty keep whatever
                        // the constructor gives them.
                        multiflexSpecualControl = new Torlelio.Seldatix.Controller.MultiflexSpecialControl(specialControlType);

                        multiflexSpecualControl.SpecialControlType = specialControlType;

                        // An empty string means "not set"; a non-empty value must be in TimeSpan
                        // format, e.g. "00:15:00" is 15 minutes and "1.02:00:00" is one day and
                        // two hours, or Parse throws FormatException.
                        if (row.AveragingPeriod.Length > 0)
                        {
                            multiflexSpecualControl.AveragingPeriod = System.TimeSpan.Parse(row.AveragingPeriod);
                        }


                        if (row.BleedRelayLockoutTime.Length > 0)
                        {
                            multiflexSpecualControl.BleedRelayLockoutTime = System.TimeSpan.Parse(row.BleedRelayLockoutTime);
                        }
                        if (row.BleedRelayPrebleedTime.Length > 0)
                        {
                            multiflexSpecualControl.BleedRelayPrebleedTime = System.TimeSpan.Parse(row.BleedRelayPrebleedTime);
                        }
                        if (row.BlowdownTime.Length > 0)
                        {
                            multiflexSpecualControl.BlowdownTime = System.TimeSpan.Parse(row.BlowdownTime);
                        }
                        if (row.MeasureTime.Length > 0)
                        {
                            multiflexSpecualControl.MeasureTime = System.TimeSpan.Parse(row.MeasureTime);
                        }
                        if (row.OnTime.Length > 0)
                        {
                            multiflexSpecualControl.OnTime = System.TimeSpan.Parse(row.OnTime);
                        }
                        // As with the time fields, an empty percent keeps the constructor default.
                        if (row.PercentOfFiveMinutes.Length > 0)
                        {
                            // Convert.ToInt32 needs a whole number string: "25" gives 25, while
                            // "25.5" throws FormatException.
                            multiflexSpecualControl.PercentOfFiveMinutes = System.Convert.ToInt32(row.PercentOfFiveMinutes);
                        }
                        if (row.PercentOfOnTime.Length > 0)
                        {
                            multiflexSpecualControl.PercentOfOnTime = System.Convert.ToInt32(row.PercentOfOnTime);
                        }
                        if (row.ResampleDelayTime.Length > 0)
                        {
                            multiflexSpecualControl.ResampleDelayTime = System.TimeSpan.Parse(row.ResampleDelayTime);
                        }
                        if (row.SamplingTime.Length > 0)
                        {
                            multiflexSpecualControl.SamplingTime = System.TimeSpan.Parse(row.SamplingTime);
                        }
                        if (row.TimedCyclingPeriod.Length > 0)
                        {
                            multiflexSpecualControl.TimedCyclingPeriod = System.TimeSpan.Parse(row.TimedCyclingPeriod);
                        }
                        if (row.TimeOnPeriod.Length > 0)
                        {
                            multiflexSpecualControl.TimeOnPeriod = System.TimeSpan.Parse(row.TimeOnPeriod);
                        }
                        // Only a null check guards this column; a name not in InputLocation makes
                        // Enum.Parse throw ArgumentException.
                        if (!row.IsFailToSampleContactNull())
                        {
                            // Looks up an input whose exact type is Input at that location, and
                            // falls back to a new Input that is not added to the controller.
                            multiflexSpecualControl.FailToSampleContact = GetInputFromVirtualController((Torlelio.Seldatix.Controller.Input.InputLocation)System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.FailToSampleContact, true));
                        }
                        if (!row.IsPrebleedSensorControlNull())
                        {
                            // Same lookup for an exact MultiflexSensorInput; with no match the
                            // special control gets a new, detached sensor input.
                            multiflexSpecualControl.PrebleedSensorControl = GetMultiflexSensorInputFromVirtualController((Torlelio.Seldatix.Controller.Input.InputLocation)System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.PrebleedSensorControl, true));
                        }
                        if (!row.IsPrebleedSensorSetpointNull())
                        {
                            // Converted with the current culture's number format, so "7.5" or
                            // "7,5" may be needed depending on the machine.
                            multiflexSpecualControl.PrebleedSensorSetpoint = System.Convert.ToSingle(row.PrebleedSensorSetpoint);
                        }

                        // The bleed relay, unlike the contact and sensor above, is name-checked
                        // first and silently skipped when unknown.
                        if (!row.IsBleedRelayNull() && System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), row.BleedRelay))
                        {
                            Torlelio.Seldatix.Controller.Output.OutputLocation bleedRelayOutputLocation;

                            bleedRelayOutputLocation =
                                (Torlelio.Seldatix.Controller.Output.OutputLocation)
                                System.Enum.Parse(
                                typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                                row.BleedRelay, true);

                            multiflexSpecualControl.BleedRelay =
                                (Torlelio.Seldatix.Controller.Output)this.controller.Outputs[
                                (int)bleedRelayOutputLocation];
                        }

                        if (multiflexSpecualControl != null)
                        {
                            multiflexOutput.SpecialControl = multiflexSpecualControl;
                        }
                        // Stores the relay output back at the slot it came from.
                        this.controller.Outputs[(int)outputLocation] = multiflexOutput;
                    }
                }
            }
        }


        /// <summary>
        /// For each current loop output row, copies the row's settings onto the controller's
        /// MultiflexCurrentLoopOutput at the parent output row's location.
        /// </summary>
        private void SyncCurrentLoopOutputs()
        {
            foreach (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.MultiflexCurrentLoopOutputRow row in this.multiflexConfigurationSchema1.MultiflexCurrentLoopOutput.Rows)
            {

                Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow outputRow;
                outputRow = (Torlelio.Seldatix.Controller.MultiflexConfigurationSchema.OutputRow)
                    row.GetParentRow("OutputMultiflexCurrentLoopOutput");

                if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), outputRow.Location))
                {

                    Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation;
                    outputLocation = (Torlelio.Seldatix.Controller.Output.OutputLocation)
                        System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                        outputRow.Location, true);

                    Torlelio.Seldatix.Controller.MultiflexCurrentLoopOutput currentLoopOutput;
                    // Throws InvalidCastException if that slot holds another output type.
                    currentLoopOutput =
                        (Torlelio.Seldatix.Controller.MultiflexCurrentLoopOutput)this.controller.Outputs[
                        (int)outputLocation];

                    currentLoopOutput.Name = outputRow.Name;

                    // An empty log period falls back to 60 minutes; otherwise it must parse as a
                    // TimeSpan, e.g. "00:30:00" for 30 minutes.
                    currentLoopOutput.LogPeriod = (outputRow.LogPeriod.Length > 0 ? System.TimeSpan.Parse(outputRow.LogPeriod) : System.TimeSpan.FromMinutes(60));
                    // Every output with a row here is enabled, whatever its earlier state.
                    currentLoopOutput.Enabled = true;
                    currentLoopOutput.AutoControl = row.AutoControl;


                    // ControlledByIO may name either an input or an output; the input names are
                    // tried first, so a name present in both enums resolves to the input.
                    if (!row.IsControlledByIONull())
                    {

                        // With a non-null name that is in neither enum, ControlledByIO keeps its
                        // earlier value.
                        if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.ControlledByIO))
                        {
                            Torlelio.Seldatix.Controller.Input.InputLocation inputLocation;
                            inputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                                System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                                row.ControlledByIO, true);
                            currentLoopOutput.ControlledByIO = (Torlelio.Seldatix.Controller.Input)
                                this.controller.Inputs[(int)inputLocation];
                        }
                        else if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation), row.ControlledByIO))
                        {

                            // Looked up in Outputs and stored through the Output base type.
                            Torlelio.Seldatix.Controller.Output.OutputLocation outputLocation2;
                            outputLocation2 = (Torlelio.Seldatix.Controller.Output.OutputLocation)
                                System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Output.OutputLocation),
                                row.ControlledByIO, true);
                            currentLoopOutput.ControlledByIO = (Torlelio.Seldatix.Controller.Output)
                                this.controller.Outputs[(int)outputLocation2];
                        }
                    }
                    // An input location name not in the enum leaves the earlier InputLocation in
                    // place.
                    if (System.Enum.IsDefined(typeof(Torlelio.Seldatix.Controller.Input.InputLocation), row.InputLocation))
                    {
                        currentLoopOutput.InputLocation = (Torlelio.Seldatix.Controller.Input.InputLocation)
                            System.Enum.Parse(typeof(Torlelio.Seldatix.Controller.Input.InputLocation),
                            row.InputLocation, true);
                    }
                    // The interlock equation is copied as plain text with no checks.
                    currentLoopOutput.InterlockEquation = row.InterlockEquation;
                    // Each numeric field falls back to 0 when its column is empty; non-empty text
                    // is converted with the current culture and throws FormatException when it
                    // does not parse.
                    currentLoopOutput.Level20mABearing = (row.Level20mABearing.Length > 0 ? System.Convert.ToSingle(row.Level20mABearing) : 0);
                    currentLoopOutput.Level4mABearing = (row.Level4mABearing.Length > 0 ? System.Convert.ToSingle(row.Level4mABearing) : 0);
                    currentLoopOutput.LoopOffsetTrim = (row.LoopOffsetTrim.Length > 0 ? System.Convert.ToSingle(row.LoopOffsetTrim) : 0);
                    currentLoopOutput.LoopSpanTrim = (row.LoopSpanTrim.Length > 0 ? System.Convert.ToSingle(row.LoopSpanTrim) : 0);
                    // The manual level must be a whole number string, e.g. "50" for 50 percent.
                    currentLoopOutput.ManualLevelPercent = (row.ManualLevelPercent.Length > 0 ? System.Convert.ToInt32(row.ManualLevelPercent) : 0);

                    // Stores the updated current loop output back at its slot.
                    this.controller.Outputs[(int)outputLocation] = currentLoopOutput;
                }
            }
        }


        private void SyncFeedVerify()
        {
        }


        /// <summary>
        /// Scans controller.Inputs for an object whose exact runtime type is Input at the given
        /// location and returns that shared object.
        /// </summary>
        private Torlelio.Seldatix.Controller.Input GetInputFromVirtualController(Torlelio.Seldatix.Controller.Input.InputLocation inputLocation)
        {
            Torlelio.Seldatix.Controller.Input input;
            input = new Torlelio.Seldatix.Controller.Input(inputLocation);

            // A linear scan, so the first match in list order wins if two entries share a
            // location.
            for (int i = 0; i < this.controller.Inputs.Count; i++)
            {
                // GetType equality, not "is", so derived types such as MultiflexSensorInput are
                // skipped even at the same location.
                if (this.controller.Inputs[i].GetType() == typeof(Torlelio.Seldatix.Controller.Input))
                {
                    Torlelio.Seldatix.Controller.Input virtualInput;
                    virtualInput = (Torlelio.Seldatix.Controller.Input)this.controller.Inputs[i];

                    if (virtualInput.Location == inputLocation)
                    {
                        return virtualInput;
                    }
                }
            }

            // With no match, returns a new Input built for that location; it is not added to
            // controller.Inputs, so later changes to it do not reach the controller.
            return input;
        }

        /// <summary>
        /// Same search as GetInputFromVirtualController, restricted to entries whose exact type is
        /// MultiflexSensorInput.
        /// </summary>
        private Torlelio.Seldatix.Controller.MultiflexSensorInput GetMultiflexSensorInputFromVirtualController(Torlelio.Seldatix.Controller.Input.InputLocation inputLocation)
        {
            Torlelio.Seldatix.Controller.MultiflexSensorInput multiflexSensorInput;
            multiflexSensorInput = new Torlelio.Seldatix.Controller.MultiflexSensorInput(inputLocation);

            for (int i = 0; i < this.controller.Inputs.Count; i++)
            {
                // Exact type match: any subclass of MultiflexSensorInput at the location is not
                // returned.
                if (this.controller.Inputs[i].GetType() == typeof(Torlelio.Seldatix.Controller.MultiflexSensorInput))
                {
                    Torlelio.Seldatix.Controller.MultiflexSensorInput virtualInput;
                    virtualInput = (Torlelio.Seldatix.Controller.MultiflexSensorInput)this.controller.Inputs[i];

                    if (virtualInput.Location == inputLocation)
                    {
                        return virtualInput;
                    }
                }
            }

            // Detached fallback object, as in the plain input lookup.
            return multiflexSensorInput;
        }

        #region Tab Page 4 EventHandlers
        /// <summary>
        /// Disables every controller input and output, then tells the user with a message box once
        /// DisableAllIO returns.
        /// </summary>
        private void button1_Click(object sender, System.EventArgs e)
        {
            this.controller.DisableAllIO();
            MessageBox.Show("All I/O has been disabled");
        }

        #endregion
        #region Tab Control EventHandler
        /// <summary>
        /// Warns a non-admin user on entering the save and restore page; the tab still opens, and
        /// the message box is the only effect.
        /// </summary>
        private void tabControlSystemPropertyPages_SelectedIndexChanged(object sender, System.EventArgs e)
        {

            TabPage selectedPage = tabControlSystemPropertyPages.SelectedTab;
            // Matches the tab page by its Name, so renaming that page stops the check.
            if (selectedPage.Name == "tabPageSaveRestore")
            {
                // An ordinal, case-sensitive compare: "Admin" or "ADMIN" also gets the warning.
                if (controller.UserID != "admin")
                {
                    MessageBox.Show("You are currently logged in as " + controller.UserID + ".\r\nYou must be logged in as the 'admin' user in order to Save and/or Restore a configuration file.",
                            "User Access", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }

        }
        #endregion
    }
}
