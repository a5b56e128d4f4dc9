/*
 * Copies the settings of the form's `controller` object, plus the configuration name and
 * description typed into the form, into the typed dataset `multiflexConfigurationSchema1`, and
 * then calls `SaveConfigurationFileToDisk`. The dataset is cleared first. It then receives one
 * document-info row, one controller row and four dial-out rows. Next comes one `Output` row for
 * each enabled output and one `Input` row for each enabled input. Each of those is followed by
 * child rows in type-specific tables, and the child rows refer back to their parent only through a
 * shared `OutputID` or `InputID` number. Those numbers are assigned sequentially as the loops run,
 * so the row order and the counter handling below together define how parent and child rows line
 * up.
 */
using System;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;

using dbWrapper;
using nsoftware.IPWorks;

namespace Torlelio.Seldatix.Forms
{
	public partial class MultiflexSystemPropertiesForm : Form
	{
		/// <summary>
		/// Builds the whole dataset in one pass, reading `controller` and the two description text
		/// boxes, and writes to disk only at the very end. If any step throws,
		/// `SaveConfigurationFileToDisk` is never reached and the dataset is left partly filled.
		/// </summary>
		private void SaveConfigurationToXML()
		{
			// Empties every table before refilling. Without this, a second save from the same form
			// would append a second document-info row, a second controller row and repeated output
			// and input IDs on top of the first set.
			multiflexConfigurationSchema1.Clear();

			MultiflexConfigurationSchema.DocumentInfoRow infoRow = multiflexConfigurationSchema1.DocumentInfo.NewDocumentInfoRow();

			// Records the moment of saving in local time, not any time taken from the controller.
			infoRow.DateCreated = DateTime.Now;
			// Leading and trailing whitespace typed by the user is removed from both the name and
			// the description before storing.
			infoRow.Name = textBoxConfigurationName.Text.Trim();
			infoRow.Description = textBoxConfigurationDescription.Text.Trim();
			// A fixed label stored with the document-info row, independent of any controller
			// property.
			infoRow.ControllerType = "Multiflex";

			multiflexConfigurationSchema1.DocumentInfo.AddDocumentInfoRow(infoRow);

			MultiflexConfigurationSchema.ControllerRow controllerRow = multiflexConfigurationSchema1.Controller.NewControllerRow();

			// Each administrative alarm carries two flags, turning on the alarm relay and dialling
			// out. They are flattened into a pair of controller columns with `_AlarmRelay` and
			// `_DialOut` suffixes, six alarms giving twelve columns.
			controllerRow.AdminAlarm12VRelaySupply_AlarmRelay = controller.AdminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarm12VRelaySupply_DialOut = controller.AdminAlarm12VRelaySupply.DialOutWhenAlarmed;
			controllerRow.AdminAlarm15VExternalSupply_AlarmRelay = controller.AdminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarm15VExternalSupply_DialOut = controller.AdminAlarm15VExternalSupply.DialOutWhenAlarmed;
			controllerRow.AdminAlarm25VInternal_AlarmRelay = controller.AdminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarm25VInternal_DialOut = controller.AdminAlarm25VInternal.DialOutWhenAlarmed;
			controllerRow.AdminAlarmPowerOnFault_AlarmRelay = controller.AdminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarmPowerOnFault_DialOut = controller.AdminAlarmPowerOnFault.DialOutWhenAlarmed;
			controllerRow.AdminAlarmRelay1Thru5Fuse_AlarmRelay = controller.AdminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarmRelay1Thru5Fuse_DialOut = controller.AdminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed;
			controllerRow.AdminAlarmRelay6Thru10Fuse_AlarmRelay = controller.AdminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed;
			controllerRow.AdminAlarmRelay6Thru10Fuse_DialOut = controller.AdminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed;
			// The remaining controller-wide settings are copied across one to one, with no
			// conversion to text.
			controllerRow.AllowLCDLogin = controller.AllowLCDLogin;
			controllerRow.FirmwareVersion = controller.FirmwareVersion;
			controllerRow.Gateway = controller.Gateway;
			controllerRow.HttpPort = controller.HttpPort;
			controllerRow.ModemInitString = controller.ModemInitString;
			controllerRow.ModemRingCount = controller.ModemRingCount;
			controllerRow.Name = controller.Name;
			controllerRow.OpenAlarmRelayContactsOnAlarm = controller.OpenAlarmRelayContactsOnAlarm;
			controllerRow.SiteName = controller.SiteName;
			controllerRow.SubnetMask = controller.SubnetMask;
			controllerRow.TelnetHost = controller.TelnetHost;
			controllerRow.TelnetPort = controller.TelnetPort;
			controllerRow.UseMetricUnits = controller.UseMetricUnits;
			// The nine user-name slots, 0 through 8, each have their own column rather than a
			// child table.
			controllerRow.UserIndex0Name = controller.UserIndex0Name;
			controllerRow.UserIndex1Name = controller.UserIndex1Name;
			controllerRow.UserIndex2Name = controller.UserIndex2Name;
			controllerRow.UserIndex3Name = controller.UserIndex3Name;
			controllerRow.UserIndex4Name = controller.UserIndex4Name;
			controllerRow.UserIndex5Name = controller.UserIndex5Name;
			controllerRow.UserIndex6Name = controller.UserIndex6Name;
			controllerRow.UserIndex7Name = controller.UserIndex7Name;
			controllerRow.UserIndex8Name = controller.UserIndex8Name;

			multiflexConfigurationSchema1.Controller.AddControllerRow(controllerRow);

			// The four dial-out channels become four rows whose `DialOutID` is hard-coded as 1 to
			// 4 to match `DialOut1` to `DialOut4`. `DialOutType` is stored as its `ToString` text,
			// so a reader must parse it back by name.
			MultiflexConfigurationSchema.MultiflexDialOutPropertyRow dialOutPropertyRow = multiflexConfigurationSchema1.MultiflexDialOutProperty.NewMultiflexDialOutPropertyRow();

			dialOutPropertyRow.DialOutID = 1;
			dialOutPropertyRow.DialOutType = controller.DialOut1.DialOutType.ToString();
			dialOutPropertyRow.NumberToDial = controller.DialOut1.NumberToDial;
			dialOutPropertyRow.PagerDelayInSeconds = controller.DialOut1.PagerDelayInSeconds;
			dialOutPropertyRow.PagerNumericalMessage = controller.DialOut1.PagerNumericalMessage;

			multiflexConfigurationSchema1.MultiflexDialOutProperty.AddMultiflexDialOutPropertyRow(dialOutPropertyRow);

			// A fresh row must be created for each channel. Re-adding the row object already added
			// above would make ADO.NET throw, because a DataRow can belong to a table only once.
			dialOutPropertyRow = multiflexConfigurationSchema1.MultiflexDialOutProperty.NewMultiflexDialOutPropertyRow();

			dialOutPropertyRow.DialOutID = 2;
			dialOutPropertyRow.DialOutType = controller.DialOut2.DialOutType.ToString();
			dialOutPropertyRow.NumberToDial = controller.DialOut2.NumberToDial;
			dialOutPropertyRow.PagerDelayInSeconds = controller.DialOut2.PagerDelayInSeconds;
			dialOutPropertyRow.PagerNumericalMessage = controller.DialOut2.PagerNumericalMessage;

			multiflexConfigurationSchema1.MultiflexDialOutProperty.AddMultiflexDialOutPropertyRow(dialOutPropertyRow);

			dialOutPropertyRow = multiflexConfigurationSchema1.MultiflexDialOutProperty.NewMultiflexDialOutPropertyRow();

			dialOutPropertyRow.DialOutID = 3;
			dialOutPropertyRow.DialOutType = controller.DialOut3.DialOutType.ToString();
			dialOutPropertyRow.NumberToDial = controller.DialOut3.NumberToDial;
			dialOutPropertyRow.PagerDelayInSeconds = controller.DialOut3.PagerDelayInSeconds;
			dialOutPropertyRow.PagerNumericalMessage = controller.DialOut3.PagerNumericalMessage;

			multiflexConfigurationSchema1.MultiflexDialOutProperty.AddMultiflexDialOutPropertyRow(dialOutPropertyRow);

			dialOutPropertyRow = multiflexConfigurationSchema1.MultiflexDialOutProperty.NewMultiflexDialOutPropertyRow();

			dialOutPropertyRow.DialOutID = 4;
			dialOutPropertyRow.DialOutType = controller.DialOut4.DialOutType.ToString();
			dialOutPropertyRow.NumberToDial = controller.DialOut4.NumberToDial;
			dialOutPropertyRow.PagerDelayInSeconds = controller.DialOut4.PagerDelayInSeconds;
			dialOutPropertyRow.PagerNumericalMessage = controller.DialOut4.PagerNumericalMessage;

			multiflexConfigurationSchema1.MultiflexDialOutProperty.AddMultiflexDialOutPropertyRow(dialOutPropertyRow);

			// Numbers enabled outputs only, so IDs stay dense no matter where disabled outputs
			// sit. For example, outputs enabled, disabled, enabled get IDs 1 and 2, and the third
			// output receives 2, not 3.
			int currentCounter = 1;

			foreach (Output output in controller.Outputs)
			{
				// Disabled outputs produce no `Output` row and none of the child rows below, and
				// they do not advance the counter.
				if (output.Enabled == true)
				{
					MultiflexConfigurationSchema.OutputRow outputRow = multiflexConfigurationSchema1.Output.NewOutputRow();

					outputRow.OutputID = currentCounter;
					// Location and log period are stored as their `ToString` text. Linked outputs
					// and inputs elsewhere in this method are also recorded by this same Location
					// text.
					outputRow.Location = output.Location.ToString();
					outputRow.LogPeriod = output.LogPeriod.ToString();
					outputRow.Name = output.Name;

					multiflexConfigurationSchema1.Output.AddOutputRow(outputRow);

					// The exact-type comparison via `GetType` means only objects whose runtime
					// type is exactly `MultiflexRelayOutput` or `MultiflexCurrentLoopOutput` get
					// extra rows. Any other output type, including a subclass of either, ends up
					// with just the plain `Output` row.
					if (output.GetType() == typeof(MultiflexRelayOutput))
					{
						MultiflexRelayOutput relayOutput = (MultiflexRelayOutput)output;

						MultiflexConfigurationSchema.MultiflexRelayOutputRow multiflexRelayOutputRow =
							multiflexConfigurationSchema1.MultiflexRelayOutput.NewMultiflexRelayOutputRow();

						// Every child row for this output reuses `currentCounter` as its
						// `OutputID`, which is the only link back to the `Output` row added above.
						multiflexRelayOutputRow.OutputID = currentCounter;
						multiflexRelayOutputRow.BlockingRelaysEquation = relayOutput.BlockingRelaysEquation;
						multiflexRelayOutputRow.ControlEquation = relayOutput.ControlEquation;
						multiflexRelayOutputRow.ControlledByInputType = relayOutput.ControlledByInputType.ToString();
						multiflexRelayOutputRow.DialOutOnAlarm = relayOutput.DialOutOnAlarm;
						multiflexRelayOutputRow.EventCycleType = relayOutput.EventCycle.ToString();
						multiflexRelayOutputRow.InterlockEquation = relayOutput.InterlockEquation;
						multiflexRelayOutputRow.OnTimeAlarmPerActuation = relayOutput.OnTimeAlarmPerActuation.ToString();
						multiflexRelayOutputRow.OnTimeAlarmPerDay = relayOutput.OnTimeAlarmPerDay.ToString();
						multiflexRelayOutputRow.OnTimeSetpoint = relayOutput.OnTimeSetpoint.ToString();
						multiflexRelayOutputRow.SetAlarmRelayOnAlarm = relayOutput.SetAlarmRelayOnAlarm;
						multiflexRelayOutputRow.SetpointControlType = relayOutput.SetpointControl.ToString();
						multiflexRelayOutputRow.SetpointDuringEvents = relayOutput.SetpointDuringEvents;
						multiflexRelayOutputRow.TurnOffSetpoint = relayOutput.TurnOffSetpoint.ToString();
						multiflexRelayOutputRow.TurnOffWhenAlarmed = relayOutput.TurnOffWhenAlarmed;
						multiflexRelayOutputRow.TurnOnSetpoint = relayOutput.TurnOnSetpoint.ToString();
						multiflexRelayOutputRow.VolumeSetpoint = relayOutput.VolumeSetpoint.ToString();

						multiflexConfigurationSchema1.MultiflexRelayOutput.AddMultiflexRelayOutputRow(multiflexRelayOutputRow);

						// A special-control row is written only when a special control type other
						// than `None` is set. Otherwise the table gets no row for this output at
						// all.
						if (relayOutput.SpecialControl.SpecialControlType != MultiflexSpecialControl.SpecialControlTypes.None)
						{
							MultiflexConfigurationSchema.MultiflexSpecialControlRow specialControlRow =
								multiflexConfigurationSchema1.MultiflexSpecialControl.NewMultiflexSpecialControlRow();

							specialControlRow.OutputID = currentCounter;

							specialControlRow.SpecialControlType = relayOutput.SpecialControl.SpecialControlType.ToString();
							specialControlRow.AveragingPeriod = relayOutput.SpecialControl.AveragingPeriod.ToString();

							// The optional linked relay, contact and sensor are referenced by
							// Location text. When one is null, its column is simply left unset on
							// the row.
							if (relayOutput.SpecialControl.BleedRelay != null)
								specialControlRow.BleedRelay = relayOutput.SpecialControl.BleedRelay.Location.ToString();

							specialControlRow.BleedRelayLockoutTime = relayOutput.SpecialControl.BleedRelayLockoutTime.ToString();
							specialControlRow.BleedRelayPrebleedTime = relayOutput.SpecialControl.BleedRelayPrebleedTime.ToString();
							specialControlRow.BlowdownTime = relayOutput.SpecialControl.BlowdownTime.ToString();

							if (relayOutput.SpecialControl.FailToSampleContact != null)
								specialControlRow.FailToSampleContact = relayOutput.SpecialControl.FailToSampleContact.Location.ToString();

							specialControlRow.MeasureTime = relayOutput.SpecialControl.MeasureTime.ToString();
							specialControlRow.OnTime = relayOutput.SpecialControl.OnTime.ToString();
							specialControlRow.PercentOfFiveMinutes = relayOutput.SpecialControl.PercentOfFiveMinutes.ToString();
							specialControlRow.PercentOfOnTime = relayOutput.SpecialControl.PercentOfOnTime.ToString();

							if (relayOutput.SpecialControl.PrebleedSensorControl != null)
								specialControlRow.PrebleedSensorControl = relayOutput.SpecialControl.PrebleedSensorControl.Location.ToString();

							specialControlRow.PrebleedSensorSetpoint = relayOutput.SpecialControl.PrebleedSensorSetpoint.ToString();
							specialControlRow.ResampleDelayTime = relayOutput.SpecialControl.ResampleDelayTime.ToString();
							specialControlRow.SamplingTime = relayOutput.SpecialControl.SamplingTime.ToString();
							specialControlRow.TimedCyclingPeriod = relayOutput.SpecialControl.TimedCyclingPeriod.ToString();
							specialControlRow.TimeOnPeriod = relayOutput.SpecialControl.TimeOnPeriod.ToString();

							multiflexConfigurationSchema1.MultiflexSpecialControl.AddMultiflexSpecialControlRow(specialControlRow);
						}

						// Feed-verify settings are optional per relay output. Each of the five
						// linked meters, relays and sensors is independently nullable and is
						// stored by Location only when present.
						if (relayOutput.FeedVerify != null)
						{
							MultiflexConfigurationSchema.MultiflexFeedVerifyRow feedVerifyRow = multiflexConfigurationSchema1.MultiflexFeedVerify.NewMultiflexFeedVerifyRow();

							feedVerifyRow.OutputID = currentCounter;

							if (relayOutput.FeedVerify.BleedMeter != null)
								feedVerifyRow.BleedMeter = relayOutput.FeedVerify.BleedMeter.Location.ToString();
							if (relayOutput.FeedVerify.BleedRelay != null)
								feedVerifyRow.BleedRelay = relayOutput.FeedVerify.BleedRelay.Location.ToString();
							if (relayOutput.FeedVerify.InventoryLogSensor != null)
								feedVerifyRow.InventoryLogSensor = relayOutput.FeedVerify.InventoryLogSensor.Location.ToString();
							if (relayOutput.FeedVerify.PPMLogSensor != null)
								feedVerifyRow.PPMLogSensor = relayOutput.FeedVerify.PPMLogSensor.Location.ToString();
							if (relayOutput.FeedVerify.VerifyMeter != null)
								feedVerifyRow.VerifyMeter = relayOutput.FeedVerify.VerifyMeter.Location.ToString();

							// Fixed cycle and PPM method are written unconditionally once a
							// `FeedVerify` object exists.
							feedVerifyRow.FixedCycle = relayOutput.FeedVerify.FixedCycle.ToString();
							feedVerifyRow.PPMMethod = relayOutput.FeedVerify.PPMMethod.ToString();

							multiflexConfigurationSchema1.MultiflexFeedVerify.AddMultiflexFeedVerifyRow(feedVerifyRow);
						}

						// The variable-cycles row likewise appears only when the relay output has
						// a `VariableCycles` object. All seven values are stored as text.
						if (relayOutput.VariableCycles != null)
						{
							MultiflexConfigurationSchema.MultiflexVariableCyclesRow multiflexVariableCyclesRow =
								multiflexConfigurationSchema1.MultiflexVariableCycles.NewMultiflexVariableCyclesRow();

							multiflexVariableCyclesRow.OutputID = currentCounter;
							multiflexVariableCyclesRow.HighCycles = relayOutput.VariableCycles.HighCycles.ToString();
							multiflexVariableCyclesRow.HighRange = relayOutput.VariableCycles.HighRange.ToString();
							multiflexVariableCyclesRow.LowCycles = relayOutput.VariableCycles.LowCycles.ToString();
							multiflexVariableCyclesRow.LowRange = relayOutput.VariableCycles.LowRange.ToString();
							multiflexVariableCyclesRow.MaximumConductivity = relayOutput.VariableCycles.MaximumConductivity.ToString();
							multiflexVariableCyclesRow.MediumCycles = relayOutput.VariableCycles.MediumCycles.ToString();
							multiflexVariableCyclesRow.MediumRange = relayOutput.VariableCycles.MediumRange.ToString();

							multiflexConfigurationSchema1.MultiflexVariableCycles.AddMultiflexVariableCyclesRow(multiflexVariableCyclesRow);
						}

						// Timed-event numbering restarts at 1 for every relay output, so an event
						// is identified by the pair (`OutputID`, `TimedEventID`). For example,
						// output 2 with three events yields (2,1), (2,2) and (2,3).
						int currentCounterOne = 1;

						foreach (TimedEvent timedEvent in relayOutput.TimedEvents)
						{
							MultiflexConfigurationSchema.TimedEventRow timedEventRow =
								multiflexConfigurationSchema1.TimedEvent.NewTimedEventRow();

							timedEventRow.OutputID = currentCounter;
							timedEventRow.TimedEventID = currentCounterOne;
							timedEventRow.OnTime = timedEvent.OnTime.ToString();
							timedEventRow.StartDay = timedEvent.StartDay.ToString();
							timedEventRow.StartTime = timedEvent.StartTime.ToString();

							multiflexConfigurationSchema1.TimedEvent.AddTimedEventRow(timedEventRow);

							currentCounterOne++;
						}
					}
					else if (output.GetType() == typeof(MultiflexCurrentLoopOutput))
					{
						// Current-loop outputs get one child row, keyed by the same
						// `currentCounter`, holding the auto-control flag, the controlling point
						// and the loop scaling and trim values.
						MultiflexCurrentLoopOutput currentLoopOutput = (MultiflexCurrentLoopOutput)output;

						MultiflexConfigurationSchema.MultiflexCurrentLoopOutputRow multiflexCurrentLoopOutputRow =
							multiflexConfigurationSchema1.MultiflexCurrentLoopOutput.NewMultiflexCurrentLoopOutputRow();

						multiflexCurrentLoopOutputRow.OutputID = currentCounter;
						multiflexCurrentLoopOutputRow.AutoControl = currentLoopOutput.AutoControl;

						// The controlling point may be a relay output or a sensor input, and in
						// either case only its Location text is stored. A null reference, or an
						// object of any other exact type, leaves the column unset.
						if (currentLoopOutput.ControlledByIO != null)
						{
							if (currentLoopOutput.ControlledByIO.GetType() == typeof(MultiflexRelayOutput))
							{
								MultiflexRelayOutput relayOutput = (MultiflexRelayOutput)currentLoopOutput.ControlledByIO;

								multiflexCurrentLoopOutputRow.ControlledByIO = relayOutput.Location.ToString();
							}
							else if (currentLoopOutput.ControlledByIO.GetType() == typeof(MultiflexSensorInput))
							{
								MultiflexSensorInput sensorInput = (MultiflexSensorInput)currentLoopOutput.ControlledByIO;

								multiflexCurrentLoopOutputRow.ControlledByIO = sensorInput.Location.ToString();
							}
						}

						// The remaining loop settings are written as `ToString` text, except the
						// interlock equation, which is copied directly.
						multiflexCurrentLoopOutputRow.InputLocation = currentLoopOutput.InputLocation.ToString();
						multiflexCurrentLoopOutputRow.InterlockEquation = currentLoopOutput.InterlockEquation;
						multiflexCurrentLoopOutputRow.Level20mABearing = currentLoopOutput.Level20mABearing.ToString();
						multiflexCurrentLoopOutputRow.Level4mABearing = currentLoopOutput.Level4mABearing.ToString();
						multiflexCurrentLoopOutputRow.LoopOffsetTrim = currentLoopOutput.LoopOffsetTrim.ToString();
						multiflexCurrentLoopOutputRow.LoopSpanTrim = currentLoopOutput.LoopSpanTrim.ToString();
						multiflexCurrentLoopOutputRow.ManualLevelPercent = currentLoopOutput.ManualLevelPercent.ToString();
						multiflexCurrentLoopOutputRow.PhysicalLocation = currentLoopOutput.PhysicalLocation.ToString();

						multiflexConfigurationSchema1.MultiflexCurrentLoopOutput.AddMultiflexCurrentLoopOutputRow(multiflexCurrentLoopOutputRow);
					}

					// Incremented only after the parent and all child rows for this output have
					// been written with the current ID, keeping every row for one output on the
					// same number.
					currentCounter++;
				}
			}

			// Input IDs restart at 1 and are numbered independently of output IDs, so an `InputID`
			// and an `OutputID` of the same value are unrelated.
			currentCounter = 1;

			foreach (Input inputs in controller.Inputs)
			{
				if (inputs.Enabled == true)
				{
					// A direct cast is used, so every enabled input must be a `MultiflexInput`.
					// Any other type throws `InvalidCastException` and aborts the save.
					MultiflexInput input = (MultiflexInput)inputs;

					MultiflexConfigurationSchema.InputRow inputRow = multiflexConfigurationSchema1.Input.NewInputRow();

					inputRow.InputID = currentCounter;
					inputRow.DialOutOnAlarm = input.DialOutOnAlarm;
					inputRow.InputCardTypeString = input.InputCardTypeString;
					inputRow.Location = input.Location.ToString();
					inputRow.LogPeriod = input.LogPeriod.ToString();
					inputRow.Name = input.Name;
					inputRow.SensorType = input.SensorType.ToString();
					inputRow.SetAlarmRelay = input.SetAlarmRelay;
					// `Type` is stored as text and also selects, in the switch below, which child
					// tables receive rows.
					inputRow.Type = input.Type.ToString();
					inputRow.UnitsOfMeasure = input.UnitsOfMeasure;

					multiflexConfigurationSchema1.Input.AddInputRow(inputRow);

					// Contact inputs get a contact row. Meter and sensor inputs share one
					// sensor/meter row and then get a more specific row as well. Any other `Type`
					// value leaves the input with only its `Input` row.
					switch (input.Type)
					{
						case Input.InputType.Contact:
							// The `Contact` type is expected to come with a
							// `MultiflexContactInput` object. If it does not, `as` yields null and
							// the next member access throws `NullReferenceException`.
							MultiflexContactInput contactInput = input as MultiflexContactInput;

							MultiflexConfigurationSchema.MultiflexContactInputRow contactInputRow =
								multiflexConfigurationSchema1.MultiflexContactInput.NewMultiflexContactInputRow();

							contactInputRow.InputID = currentCounter;
							contactInputRow.OffTimeAlarm = contactInput.OffTimeAlarm.ToString();
							contactInputRow.OnTimeAlarm = contactInput.OnTimeAlarm.ToString();

							multiflexConfigurationSchema1.MultiflexContactInput.AddMultiflexContactInputRow(contactInputRow);
							break;
						case Input.InputType.Meter:
						case Input.InputType.Sensor:
							// Meter and sensor inputs fall through to the same branch, because
							// both carry gain, alarm limits and resolution in a common table.
							MultiflexSensorMeterInput sensorMeterInput = input as MultiflexSensorMeterInput;

							MultiflexConfigurationSchema.MultiflexSensorMeterInputRow sensorMeterInputRow =
								multiflexConfigurationSchema1.MultiflexSensorMeterInput.NewMultiflexSensorMeterInputRow();

							sensorMeterInputRow.InputID = currentCounter;
							sensorMeterInputRow.Gain = sensorMeterInput.Gain.ToString();
							sensorMeterInputRow.HighAlarmValue = sensorMeterInput.HighAlarmValue.ToString();
							sensorMeterInputRow.LowAlarmValue = sensorMeterInput.LowAlarmValue.ToString();
							sensorMeterInputRow.Resolution = sensorMeterInput.Resolution.ToString();

							multiflexConfigurationSchema1.MultiflexSensorMeterInput.AddMultiflexSensorMeterInputRow(sensorMeterInputRow);

							// `Type` is checked a second time to pick the specific table. Each
							// case again relies on `as` succeeding for the object's actual class.
							if (sensorMeterInput.Type == Input.InputType.Meter)
							{
								MultiflexMeterInput meterInput = sensorMeterInput as MultiflexMeterInput;

								MultiflexConfigurationSchema.MultiflexMeterInputRow meterInputRow =
									multiflexConfigurationSchema1.MultiflexMeterInput.NewMultiflexMeterInputRow();

								meterInputRow.InputID = currentCounter;
								meterInputRow.CompensationType = meterInput.CompensationType.ToString();

								multiflexConfigurationSchema1.MultiflexMeterInput.AddMultiflexMeterInputRow(meterInputRow);
							}
							else if (sensorMeterInput.Type == Input.InputType.Sensor)
							{
								MultiflexSensorInput sensorInput = sensorMeterInput as MultiflexSensorInput;

								MultiflexConfigurationSchema.MultiflexSensorInputRow sensorInputRow =
									multiflexConfigurationSchema1.MultiflexSensorInput.NewMultiflexSensorInputRow();

								sensorInputRow.InputID = currentCounter;
								sensorInputRow.AlarmDelay = sensorInput.AlarmDelay.ToString();
								sensorInputRow.CompensationMultiplier = sensorInput.CompensationMultiplier.ToString();
								sensorInputRow.CompensationType = sensorInput.CompensationType.ToString();
								sensorInputRow.DefaultGain = sensorInput.DefaultGain.ToString();
								sensorInputRow.DefaultOffset = sensorInput.DefaultOffset.ToString();
								sensorInputRow.InputCardID = sensorInput.InputCardID.ToString();
								sensorInputRow.InputRate = sensorInput.InputRate.ToString();
								sensorInputRow.OffsetAdjust = sensorInput.OffsetAdjust.ToString();

								// A target meter is optional and, when present, is recorded by its
								// Location text.
								if (sensorInput.TargetMeter != null)
									sensorInputRow.TargetMeter = sensorInput.TargetMeter.Location.ToString();

								// Extra columns are chosen by `CompensationType`, and the
								// `Compensation` object is expected to be the matching class. Any
								// compensation type not listed here adds no extra columns.
								switch (sensorInput.CompensationType)
								{

									// Calculated-value compensation contributes only the Location
									// of its feed-verify output, and only when one is set.
									case MultiflexSensorInput.SensorCompensationType.CalculatedValue:

										MultiflexCalculatedValueCompensation calculatedValueCompensation =
											sensorInput.Compensation as MultiflexCalculatedValueCompensation;

										if (calculatedValueCompensation.FeedVerifyOutput != null)
											sensorInputRow.FeedVerifyOutput = calculatedValueCompensation.FeedVerifyOutput.Location.ToString();

										break;

									// Corrosion-rate compensation stores the alloy number and the
									// anodic, cathodic and pitting levels, plus the conductivity
									// sensor's Location when that sensor is set.
									case MultiflexSensorInput.SensorCompensationType.CorrosionRate:

										MultiflexCorrosionRateCompensation corrosionRateCompensation =
											sensorInput.Compensation as MultiflexCorrosionRateCompensation;

										sensorInputRow.AlloyNumber = corrosionRateCompensation.AlloyNumber.ToString();
										sensorInputRow.AnodicLevel = corrosionRateCompensation.AnodicLevel.ToString();
										sensorInputRow.CathodicLevel = corrosionRateCompensation.CathodicLevel.ToString();

										if (corrosionRateCompensation.ConductivitySensor != null)
											sensorInputRow.ConductivitySensor = corrosionRateCompensation.ConductivitySensor.Location.ToString();

										sensorInputRow.PittingLevel = corrosionRateCompensation.PittingLevel.ToString();

										break;

									// Inventory compensation, like calculated value, contributes
									// only the Location of its feed-verify output, and only when
									// one is set.
									case MultiflexSensorInput.SensorCompensationType.Inventory:

										MultiflexInventoryCompensation inventoryCompensation =
											sensorInput.Compensation as MultiflexInventoryCompensation;

										if (inventoryCompensation.FeedVerifyOutput != null)
											sensorInputRow.FeedVerifyOutput = inventoryCompensation.FeedVerifyOutput.Location.ToString();

										break;

									// Rate-to-volume compensation stores the rate unit and the
									// target water meter location, both converted with `ToString`.
									case MultiflexSensorInput.SensorCompensationType.RateToVolume:

										MultiflexRateToVolumeCompensation rateToVolumeCompensation =
											sensorInput.Compensation as MultiflexRateToVolumeCompensation;

										sensorInputRow.RateMeasureInUnits = rateToVolumeCompensation.RateMeasureInUnits.ToString();
										sensorInputRow.TargetWaterMeterLocation = rateToVolumeCompensation.TargetWaterMeterLocation.ToString();

										break;

									case MultiflexSensorInput.SensorCompensationType.Thermal:

										MultiflexThermalCompensation thermalCompensation =
											sensorInput.Compensation as MultiflexThermalCompensation;

										// For thermal compensation, this replaces the
										// `CompensationMultiplier` already written from
										// `sensorInput` above with the value held by the thermal
										// compensation object.
										sensorInputRow.CompensationMultiplier = thermalCompensation.CompensationMultiplier.ToString();

										if (thermalCompensation.ThermalSensor != null)
											sensorInputRow.ThermalSensor = thermalCompensation.ThermalSensor.Location.ToString();

										break;
								}

								// The sensor row is added once, after the compensation switch has
								// filled whichever optional columns apply.
								multiflexConfigurationSchema1.MultiflexSensorInput.AddMultiflexSensorInputRow(sensorInputRow);
							}
							break;
					}

					// As with outputs, the counter advances only for enabled inputs, after all of
					// their rows have been written.
					currentCounter++;
				}
			}

			// Reached only after every table has been filled. The completed dataset is then handed
			// to `SaveConfigurationFileToDisk` for writing.
			SaveConfigurationFileToDisk();
		}
	}
}
