/*
 * Copies a saved configuration from the typed dataset multiflexConfigurationSchema1 onto the
 * form's in-memory controller object. A single method does the work in a fixed order:
 * controller-wide settings, then the four dial-out slots, then inputs, then relay outputs. Both
 * the dataset and the controller are fields shared with the rest of the form, and the method
 * writes only to the controller. A row with an unknown input or output location, or an unknown
 * input type, is reported in an error dialog and skipped while the other rows carry on. A
 * malformed time or number string makes TimeSpan.Parse or Convert throw, which aborts the rest of
 * the sync.
 */
using System;
using System.Windows.Forms;
using Torlelio.Seldatix.Controller;
using static Torlelio.Seldatix.Controller.Input;
using static Torlelio.Seldatix.Controller.Output;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for MultiflexSystemPropertiesForm.
	/// </summary>
	public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Reads every table of the dataset and overwrites the matching controller properties.
		/// Values missing from the data are either filled with fixed defaults or left as they
		/// already were on the controller, depending on the field.
		/// </summary>
		private void SyncVirtualControllerWithTxcData()
		{
			multiflexConfigurationSchema1.Controller.NewControllerRow();
			// Every Controller row writes to the same controller fields, so with several rows the
			// last row's values are the ones that remain.
			for(int a=0;a<multiflexConfigurationSchema1.Controller.Rows.Count;a++)
			{
				controller.AdminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm12VRelaySupply_AlarmRelay;
				controller.AdminAlarm12VRelaySupply.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm12VRelaySupply_DialOut;
				controller.AdminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm15VExternalSupply_AlarmRelay;
				controller.AdminAlarm15VExternalSupply.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm15VExternalSupply_DialOut;
				controller.AdminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm25VInternal_AlarmRelay;
				controller.AdminAlarm25VInternal.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarm25VInternal_DialOut;
				controller.AdminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmPowerOnFault_AlarmRelay;
				controller.AdminAlarmPowerOnFault.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmPowerOnFault_DialOut;
				controller.AdminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmRelay1Thru5Fuse_AlarmRelay;
				controller.AdminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmRelay1Thru5Fuse_DialOut;
				controller.AdminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmRelay6Thru10Fuse_AlarmRelay;
				controller.AdminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed = multiflexConfigurationSchema1.Controller[a].AdminAlarmRelay6Thru10Fuse_DialOut;
				controller.AllowLCDLogin = multiflexConfigurationSchema1.Controller[a].AllowLCDLogin;
				// Null columns in the dataset are replaced here: empty strings for the text fields
				// and 1 for the ring count.
				controller.ModemInitString = multiflexConfigurationSchema1.Controller[a].IsModemInitStringNull()?string.Empty:multiflexConfigurationSchema1.Controller[a].ModemInitString;
				controller.ModemRingCount = multiflexConfigurationSchema1.Controller[a].IsModemRingCountNull()?1:multiflexConfigurationSchema1.Controller[a].ModemRingCount;				
				controller.Name = multiflexConfigurationSchema1.Controller[a].IsNameNull()?string.Empty:multiflexConfigurationSchema1.Controller[a].Name;
				controller.OpenAlarmRelayContactsOnAlarm = multiflexConfigurationSchema1.Controller[a].OpenAlarmRelayContactsOnAlarm;
				controller.SiteName = multiflexConfigurationSchema1.Controller[a].IsSiteNameNull()?string.Empty:multiflexConfigurationSchema1.Controller[a].SiteName;
				controller.UseMetricUnits = multiflexConfigurationSchema1.Controller[a].UseMetricUnits;
			}
			// Dial-out settings are copied only when UserID is exactly "admin". The comparison is
			// case-sensitive, so "Admin" skips this block and keeps the controller's current
			// dial-outs.
			if(controller.UserID=="admin")
			{
				for(int b=0;b<multiflexConfigurationSchema1.MultiflexDialOutProperty.Rows.Count;b++)
				{
					// A new object is made for every row so that each DialOut slot gets its own
					// instance. A DialOutID outside 1 to 4 matches no case and the object is
					// dropped. If an ID appears twice, the later row replaces the earlier one.
					MultiflexSeriesController.MultiflexDialOutProperty dialOutProp = new MultiflexSeriesController.MultiflexDialOutProperty();
					switch(multiflexConfigurationSchema1.MultiflexDialOutProperty[b].DialOutID)
					{
						case 1:
							// The stored type is compared as text with the enum name "Phone". Any
							// other text, including an empty string or a different case, becomes
							// Pager.
							if(multiflexConfigurationSchema1.MultiflexDialOutProperty[b].DialOutType==MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone.ToString())
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone;
							}
							else
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;
							}
							dialOutProp.NumberToDial = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].NumberToDial;
							dialOutProp.PagerDelayInSeconds = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerDelayInSeconds;
							dialOutProp.PagerNumericalMessage = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerNumericalMessage;
							// The four cases below differ only in the DialOut property they
							// assign.
							controller.DialOut1=dialOutProp;
							break;
						case 2:
							if(multiflexConfigurationSchema1.MultiflexDialOutProperty[b].DialOutType==MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone.ToString())
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone;
							}
							else
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;
							}
							dialOutProp.NumberToDial = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].NumberToDial;
							dialOutProp.PagerDelayInSeconds = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerDelayInSeconds;
							dialOutProp.PagerNumericalMessage = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerNumericalMessage;
							controller.DialOut2=dialOutProp;
							break;
						case 3:
							if(multiflexConfigurationSchema1.MultiflexDialOutProperty[b].DialOutType==MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone.ToString())
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone;
							}
							else
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;
							}
							dialOutProp.NumberToDial = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].NumberToDial;
							dialOutProp.PagerDelayInSeconds = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerDelayInSeconds;
							dialOutProp.PagerNumericalMessage = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerNumericalMessage;
							controller.DialOut3=dialOutProp;
							break;
						case 4:
							if(multiflexConfigurationSchema1.MultiflexDialOutProperty[b].DialOutType==MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone.ToString())
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone;
							}
							else
							{
								dialOutProp.DialOutType = MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;
							}
							dialOutProp.NumberToDial = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].NumberToDial;
							dialOutProp.PagerDelayInSeconds = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerDelayInSeconds;
							dialOutProp.PagerNumericalMessage = multiflexConfigurationSchema1.MultiflexDialOutProperty[b].PagerNumericalMessage;
							controller.DialOut4=dialOutProp;
							break;
					}
				}
			}
			// These starting values are never used for a row that fails validation, because a
			// failed check skips the row with continue before the switch.
			InputType inputType = InputType.None;
			InputLocation inputLocation=InputLocation.A;
			foreach (MultiflexConfigurationSchema.InputRow row in multiflexConfigurationSchema1.Input.Rows)
			{
				// Enum.IsDefined with a string accepts only a name that matches the case exactly.
				// So a row passes this check only when its text is already a valid name, and the
				// ignore-case parse then returns that same member.
				if(Enum.IsDefined(typeof(InputLocation),row.Location))
				{
					inputLocation=(InputLocation)Enum.Parse(typeof(InputLocation),row.Location,true);
				}
				else
				{
					// Reports the bad location, then skips the row so the remaining inputs are
					// still restored.
					MessageBox.Show(this,"Undefined input location - "+row.Location.ToString(),"Controller Restore Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
					continue;
				}
				if(Enum.IsDefined(typeof(InputType),row.Type))
				{
					inputType = (InputType)Enum.Parse(typeof(InputType),row.Type,true);
				}
				else
				{
					MessageBox.Show(this,"Undefined input type - "+row.Type.ToString(),"Controller Restore Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
					continue;
				}
				// Only Contact, Meter and Sensor produce an input. Any other defined type, such as
				// None, leaves that input slot as it was on the controller.
				switch(inputType)
				{
						#region contact input
					case InputType.Contact:
						// One input object is built for each contact child row. All of them go
						// into the same slot, so the last child row wins. An Input row with no
						// child row restores nothing.
						foreach (MultiflexConfigurationSchema.MultiflexContactInputRow multiflexContactInputRow in row.GetChildRows("InputMultiflexContactInput"))
						{
							MultiflexContactInput contactInput = new MultiflexContactInput(inputLocation);
							contactInput.DialOutOnAlarm=row.DialOutOnAlarm;
							contactInput.Enabled=true;
							// LogPeriod must hold a valid TimeSpan string such as "01:00:00".
							// Unlike the output code, there is no fallback for an empty value, so
							// TimeSpan.Parse throws.
							contactInput.LogPeriod = TimeSpan.Parse(row.LogPeriod);
							contactInput.Name=row.Name;
							contactInput.Type = InputType.Contact;
							// A sensor type name that is unknown, or cased differently, falls back
							// to Unused instead of stopping the sync.
							if(Enum.IsDefined(typeof(MultiflexSeriesController.SensorType),row.SensorType))
							{
								contactInput.SensorType = (MultiflexSeriesController.SensorType)Enum.Parse(typeof(MultiflexSeriesController.SensorType),row.SensorType,true);
							}
							else
							{
								contactInput.SensorType = MultiflexSeriesController.SensorType.Unused;
							}
							contactInput.UnitsOfMeasure = row.UnitsOfMeasure.Length>0?row.UnitsOfMeasure:"";
							contactInput.SetAlarmRelay = row.SetAlarmRelay;
							// An empty alarm time becomes zero. A value such as "00:05:00" becomes
							// five minutes.
							contactInput.OffTimeAlarm = multiflexContactInputRow.OffTimeAlarm.Length>0?TimeSpan.Parse(multiflexContactInputRow.OffTimeAlarm):TimeSpan.Zero;
							contactInput.OnTimeAlarm = multiflexContactInputRow.OnTimeAlarm.Length>0?TimeSpan.Parse(multiflexContactInputRow.OnTimeAlarm):TimeSpan.Zero;
							// The slot index comes from the first letter of the location name
							// minus the character code of 'A'. For example, location A gives 65 -
							// 65 = 0 and B gives 1, so this relies on location names beginning
							// with consecutive capital letters.
							controller.Inputs[contactInput.Location.ToString()[0]-65]=contactInput;
						}
						break;
						#endregion
						#region meter input
					case InputType.Meter:
						// A meter input reads its gain, alarm limits and resolution from the
						// shared sensor/meter child table. Its compensation type comes from a
						// further child table.
						foreach (MultiflexConfigurationSchema.MultiflexSensorMeterInputRow sensorMeterInputRow in row.GetChildRows("InputMultiflexSensorMeterInput"))
						{
							MultiflexMeterInput meterInput = new MultiflexMeterInput(inputLocation);
							meterInput.DialOutOnAlarm=row.DialOutOnAlarm;
							meterInput.Enabled=true;
							meterInput.LogPeriod = TimeSpan.Parse(row.LogPeriod);
							meterInput.Name=row.Name;
							meterInput.UnitsOfMeasure = row.UnitsOfMeasure.Length>0?row.UnitsOfMeasure:"";
							meterInput.SetAlarmRelay = row.SetAlarmRelay;
							meterInput.Type = InputType.Meter;
							if(Enum.IsDefined(typeof(MultiflexSeriesController.SensorType),row.SensorType))
							{
								meterInput.SensorType = (MultiflexSeriesController.SensorType)Enum.Parse(typeof(MultiflexSeriesController.SensorType),row.SensorType,true);
							}
							else
							{
								meterInput.SensorType = MultiflexSeriesController.SensorType.Unused;
							}
							// Convert.ToSingle uses the current culture's number format. An empty
							// string becomes 0, while text that is not a number throws.
							meterInput.Gain = sensorMeterInputRow.Gain.Length>0?Convert.ToSingle(sensorMeterInputRow.Gain):Convert.ToSingle(0);
							meterInput.HighAlarmValue = sensorMeterInputRow.HighAlarmValue.Length>0?Convert.ToSingle(sensorMeterInputRow.HighAlarmValue):Convert.ToSingle(0);
							meterInput.LowAlarmValue = sensorMeterInputRow.LowAlarmValue.Length>0?Convert.ToSingle(sensorMeterInputRow.LowAlarmValue):Convert.ToSingle(0);
							meterInput.Resolution = sensorMeterInputRow.Resolution.Length>0?Convert.ToInt32(sensorMeterInputRow.Resolution):0;
							// The meter input is stored in controller.Inputs only inside this
							// inner loop. If there are no MultiflexMeterInput rows, the object
							// built above is never stored. An unknown compensation type keeps
							// whatever value the constructor set.
							foreach (MultiflexConfigurationSchema.MultiflexMeterInputRow meterInputRow in sensorMeterInputRow.GetChildRows("MultiflexSensorMeterInputMultiflexMeterInput"))
							{
								if(Enum.IsDefined(typeof(MultiflexMeterInput.MeterCompensationTypes),meterInputRow.CompensationType))
								{
									meterInput.CompensationType = (MultiflexMeterInput.MeterCompensationTypes)Enum.Parse(typeof(MultiflexMeterInput.MeterCompensationTypes),meterInputRow.CompensationType,true);
								}
								controller.Inputs[meterInput.Location.ToString()[0]-65]=meterInput;
							}
						}
						break;
						#endregion
						#region sensor input
					case InputType.Sensor:
						// Same shape as the meter case: common fields from the sensor/meter row,
						// then sensor-specific fields and compensation from the
						// MultiflexSensorInput child rows.
						foreach (MultiflexConfigurationSchema.MultiflexSensorMeterInputRow sensorMeterInputRow in row.GetChildRows("InputMultiflexSensorMeterInput"))
						{
							MultiflexSensorInput sensorInput = new MultiflexSensorInput(inputLocation);
							sensorInput.DialOutOnAlarm=row.DialOutOnAlarm;
							sensorInput.Enabled=true;
							sensorInput.LogPeriod = TimeSpan.Parse(row.LogPeriod);
							sensorInput.Name=row.Name;
							sensorInput.UnitsOfMeasure = row.UnitsOfMeasure.Length>0?row.UnitsOfMeasure:"";
							sensorInput.SetAlarmRelay = row.SetAlarmRelay;
							sensorInput.Type = InputType.Sensor;
							if(Enum.IsDefined(typeof(MultiflexSeriesController.SensorType),row.SensorType))
							{
								sensorInput.SensorType = (MultiflexSeriesController.SensorType)Enum.Parse(typeof(MultiflexSeriesController.SensorType),row.SensorType,true);
							}
							else
							{
								sensorInput.SensorType = MultiflexSeriesController.SensorType.Unused;
							}
							sensorInput.Gain = sensorMeterInputRow.Gain.Length>0?Convert.ToSingle(sensorMeterInputRow.Gain):Convert.ToSingle(0);
							sensorInput.HighAlarmValue = sensorMeterInputRow.HighAlarmValue.Length>0?Convert.ToSingle(sensorMeterInputRow.HighAlarmValue):Convert.ToSingle(0);
							sensorInput.LowAlarmValue = sensorMeterInputRow.LowAlarmValue.Length>0?Convert.ToSingle(sensorMeterInputRow.LowAlarmValue):Convert.ToSingle(0);
							sensorInput.Resolution = sensorMeterInputRow.Resolution.Length>0?Convert.ToInt32(sensorMeterInputRow.Resolution):0;
							// The sensor input is stored only inside this loop, so it needs at
							// least one MultiflexSensorInput row. With several rows, each one
							// overwrites the fields and the slot again.
							foreach (MultiflexConfigurationSchema.MultiflexSensorInputRow sensorInputRow in sensorMeterInputRow.GetChildRows("MultiflexSensorMeterInputMultiflexSensorInput"))
							{
								MultiflexCalculatedValueCompensation calculatedValueCompensation;
								#region set up PPM compensations
								// An empty alarm delay means no delay, that is TimeSpan.Zero.
								sensorInput.AlarmDelay = sensorInputRow.AlarmDelay.Length>0?TimeSpan.Parse(sensorInputRow.AlarmDelay):TimeSpan.Zero;
								sensorInput.CompensationMultiplier = sensorInputRow.CompensationMultiplier.Length>0?Convert.ToSingle(sensorInputRow.CompensationMultiplier):Convert.ToSingle(0);
								// Compensation type names are matched exactly. A name that matches
								// no case leaves CompensationType and Compensation at their
								// previous values, and "None" sets the type without touching
								// Compensation.
								switch(sensorInputRow.CompensationType)
								{
									case "CalculatedValue":
										sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.CalculatedValue;
										// A calculated-value compensation takes no settings from
										// the row; it is attached as newly constructed.
										calculatedValueCompensation = new MultiflexCalculatedValueCompensation();
										sensorInput.Compensation = calculatedValueCompensation;
										break;
									case "CorrosionRate":
										sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.CorrosionRate;
										MultiflexCorrosionRateCompensation corrosionRateCompensation = new MultiflexCorrosionRateCompensation();
										// Each corrosion level is empty-checked separately, so any
										// missing level becomes 0 without affecting the others.
										corrosionRateCompensation.AlloyNumber = sensorInputRow.AlloyNumber.Length>0?Convert.ToSingle(sensorInputRow.AlloyNumber):Convert.ToSingle(0);
										corrosionRateCompensation.AnodicLevel = sensorInputRow.AnodicLevel.Length>0?Convert.ToSingle(sensorInputRow.AnodicLevel):Convert.ToSingle(0);
										corrosionRateCompensation.CathodicLevel = sensorInputRow.CathodicLevel.Length>0?Convert.ToSingle(sensorInputRow.CathodicLevel):Convert.ToSingle(0);
										corrosionRateCompensation.PittingLevel = sensorInputRow.PittingLevel.Length>0?Convert.ToSingle(sensorInputRow.PittingLevel):Convert.ToSingle(0);
										sensorInput.Compensation = corrosionRateCompensation;
										break;
									case "RateToVolume":
										sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.RateToVolume;
										MultiflexRateToVolumeCompensation rateToVolumeCompensation = new MultiflexRateToVolumeCompensation();
										// If the rate unit name is not defined in TimeUnit,
										// RateMeasureInUnits keeps the constructor's value.
										if(Enum.IsDefined(typeof(TimeUnit),sensorInputRow.RateMeasureInUnits))
										{
											rateToVolumeCompensation.RateMeasureInUnits = (TimeUnit)Enum.Parse(typeof(TimeUnit),sensorInputRow.RateMeasureInUnits,true);
										}
										sensorInput.Compensation = rateToVolumeCompensation;
										break;
									case "Thermal":
										sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.Thermal;
										MultiflexThermalCompensation thermalCompensation = new MultiflexThermalCompensation();
										// Here the multiplier is converted with no empty check. It
										// therefore needs a numeric string; an empty string makes
										// Convert.ToSingle throw.
										thermalCompensation.CompensationMultiplier = Convert.ToSingle(sensorInputRow.CompensationMultiplier);
										sensorInput.Compensation = thermalCompensation;
										break;
									case "None":
										sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.None;
										break;
								}
								sensorInput.DefaultGain = sensorInputRow.DefaultGain.Length>0?Convert.ToSingle(sensorInputRow.DefaultGain):Convert.ToSingle(0);
								sensorInput.DefaultOffset = sensorInputRow.DefaultOffset.Length>0?Convert.ToSingle(sensorInputRow.DefaultOffset):Convert.ToSingle(0);
								// InputRate is set only for a defined TimeUnit name; otherwise the
								// sensor keeps its existing rate.
								if(Enum.IsDefined(typeof(TimeUnit),sensorInputRow.InputRate))
								{
									sensorInput.InputRate = (TimeUnit)Enum.Parse(typeof(TimeUnit),sensorInputRow.InputRate,true);
								}
								sensorInput.OffsetAdjust = sensorInputRow.OffsetAdjust.Length>0?Convert.ToSingle(sensorInputRow.OffsetAdjust):Convert.ToSingle(0);
								sensorInput.CompensationMultiplier = sensorInputRow.CompensationMultiplier.Length>0?Convert.ToSingle(sensorInputRow.CompensationMultiplier):Convert.ToSingle(0);
								// Stored into a slot using the same letter-to-index rule as the
								// contact case.
								controller.Inputs[sensorInput.Location.ToString()[0]-65]=sensorInput;
								#endregion
							}
						}
						break;
						#endregion 
				}
			}
			#region set up the outputs
			{
				// Outputs use the same rule as inputs: a row with an undefined location is
				// reported in a dialog and skipped.
				OutputLocation outputLocation = OutputLocation.Relay1;
				foreach (MultiflexConfigurationSchema.OutputRow row in multiflexConfigurationSchema1.Output.Rows)
				{
					if(Enum.IsDefined(typeof(OutputLocation),row.Location))
					{
						outputLocation=(OutputLocation)Enum.Parse(typeof(OutputLocation),row.Location,true);
					}
					else
					{
						MessageBox.Show(this,"Undefined output location - "+row.Location.ToString(),"Controller Restore Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
						continue;
					}
					// Each relay child row builds a fresh relay for the parent's location. If a
					// location has several child rows, the last one stays in the slot.
					foreach (MultiflexConfigurationSchema.MultiflexRelayOutputRow multiflexRelayOutputRow in row.GetChildRows("OutputMultiflexRelayOutput"))
					{
						MultiflexRelayOutput relayOutput = new MultiflexRelayOutput(outputLocation);
						// An empty log period defaults to 60 minutes. Any other text must parse as
						// a TimeSpan.
						relayOutput.LogPeriod =  row.LogPeriod.Length>0?TimeSpan.Parse(row.LogPeriod):TimeSpan.FromMinutes(60);
						relayOutput.Name = row.Name;
						relayOutput.Enabled = true;
						relayOutput.BlockingRelaysEquation = multiflexRelayOutputRow.BlockingRelaysEquation;
						relayOutput.ControlEquation = multiflexRelayOutputRow.ControlEquation;
						// An unknown or differently cased input type name means the relay is
						// treated as controlled by no input type.
						if(Enum.IsDefined(typeof(InputType),multiflexRelayOutputRow.ControlledByInputType))
						{
							relayOutput.ControlledByInputType = (InputType)Enum.Parse(typeof(InputType),multiflexRelayOutputRow.ControlledByInputType,true);
						}
						else
						{
							relayOutput.ControlledByInputType = InputType.None;
						}
						relayOutput.DialOutOnAlarm = multiflexRelayOutputRow.DialOutOnAlarm;
						// Event cycle names other than Daily, Monthly or Weekly match no case,
						// leaving EventCycle at the constructor's value.
						switch(multiflexRelayOutputRow.EventCycleType)
						{
							case "Daily":
								relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Daily;
								break;
							case "Monthly":
								relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Monthly;
								break;
							case "Weekly":
								relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Weekly;
								break;
						}
						relayOutput.InterlockEquation = multiflexRelayOutputRow.InterlockEquation;
						// Each of these three times is set only when the text is non-empty, so an
						// empty field keeps the relay's current value instead of becoming zero.
						if(multiflexRelayOutputRow.OnTimeAlarmPerActuation.Length>0)
						{
							relayOutput.OnTimeAlarmPerActuation = TimeSpan.Parse(multiflexRelayOutputRow.OnTimeAlarmPerActuation);
						}
						if(multiflexRelayOutputRow.OnTimeAlarmPerDay.Length>0)
						{
							relayOutput.OnTimeAlarmPerDay = TimeSpan.Parse(multiflexRelayOutputRow.OnTimeAlarmPerDay);
						}
						if(multiflexRelayOutputRow.OnTimeSetpoint.Length>0)
						{
							relayOutput.OnTimeSetpoint = TimeSpan.Parse(multiflexRelayOutputRow.OnTimeSetpoint);
						}
						relayOutput.SetAlarmRelayOnAlarm = multiflexRelayOutputRow.SetAlarmRelayOnAlarm;
						// Unmatched setpoint control names leave SetpointControl unchanged, just
						// as with the event cycle.
						switch(multiflexRelayOutputRow.SetpointControlType)
						{
							case "BetweenSetpoints":
								relayOutput.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.BetweenSetpoints;
								break;
							case "FallingSetpoint":
								relayOutput.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.FallingSetpoint;
								break;
							case "RisingSetpoint":
								relayOutput.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.RisingSetpoint;
								break;
						}
						relayOutput.SetpointDuringEvents = multiflexRelayOutputRow.SetpointDuringEvents;
						// These three setpoints are converted without an empty check, so each
						// column must hold a number in the current culture's format.
						relayOutput.TurnOffSetpoint = Convert.ToSingle(multiflexRelayOutputRow.TurnOffSetpoint);
						relayOutput.TurnOffWhenAlarmed = multiflexRelayOutputRow.TurnOffWhenAlarmed;
						relayOutput.TurnOnSetpoint = Convert.ToSingle(multiflexRelayOutputRow.TurnOnSetpoint);
						relayOutput.VolumeSetpoint = Convert.ToSingle(multiflexRelayOutputRow.VolumeSetpoint);
						// Every feed-verify child row replaces FeedVerify, so only the last row's
						// settings remain. A PPM method name that is not recognised becomes None.
						foreach (MultiflexConfigurationSchema.MultiflexFeedVerifyRow multiflexVerifyRow in multiflexRelayOutputRow.GetChildRows("MultiflexRelayOutputMultiflexFeedVerify"))
						{
							MultiflexFeedVerify verify;
							switch(multiflexVerifyRow.PPMMethod)
							{
								case "BleedCycles":
									verify = new MultiflexFeedVerify(MultiflexFeedVerify.PPMMethodType.BleedCycles);
									break;
								case "FixedCycles":
									verify = new MultiflexFeedVerify(MultiflexFeedVerify.PPMMethodType.FixedCycles);
									break;
								case "MeterCycles":
									verify = new MultiflexFeedVerify(MultiflexFeedVerify.PPMMethodType.MeterCycles);
									break;
								default:
									verify = new MultiflexFeedVerify(MultiflexFeedVerify.PPMMethodType.None);
									break;
							}
							verify.FixedCycle = Convert.ToSingle(multiflexVerifyRow.FixedCycle);
							if(verify!=null)
							{
								relayOutput.FeedVerify = verify;
							}
						}
						// As with feed verify, each variable-cycles row replaces the previous one,
						// and the last row wins. All seven values must be numeric strings.
						foreach (MultiflexConfigurationSchema.MultiflexVariableCyclesRow VariableCyclesRow in multiflexRelayOutputRow.GetChildRows("MultiflexRelayOutputMultiflexVariableCycles"))
						{
							MultiflexVariableCycles variableCycles = new MultiflexVariableCycles();
							variableCycles.HighCycles = Convert.ToSingle(VariableCyclesRow.HighCycles);
							variableCycles.HighRange = Convert.ToSingle(VariableCyclesRow.HighRange);
							variableCycles.LowCycles = Convert.ToSingle(VariableCyclesRow.LowCycles);
							variableCycles.LowRange = Convert.ToSingle(VariableCyclesRow.LowRange);
							variableCycles.MaximumConductivity = Convert.ToSingle(VariableCyclesRow.MaximumConductivity);
							variableCycles.MediumCycles = Convert.ToSingle(VariableCyclesRow.MediumCycles);
							variableCycles.MediumRange = Convert.ToSingle(VariableCyclesRow.MediumRange);
							if(variableCycles!=null)
							{
								relayOutput.VariableCycles = variableCycles;
							}
						}
						// The timed events are cleared first so the relay ends up holding exactly
						// the events listed in the data, with nothing left over from earlier
						// settings.
						relayOutput.TimedEvents.Clear();
						foreach (MultiflexConfigurationSchema.TimedEventRow timedEventRow in multiflexRelayOutputRow.GetChildRows("MultiflexRelayOutputTimedEvent"))
						{
							// The event is created with its stored ID. Its on-time, start day and
							// start time must all parse, or the sync stops with an exception.
							TimedEvent timedEvent = new TimedEvent(timedEventRow.TimedEventID);
							// ParentRelay refers to the relay being restored here.
							timedEvent.ParentRelay = relayOutput;
							timedEvent.OnTime=TimeSpan.Parse(timedEventRow.OnTime);
							timedEvent.StartDay=Convert.ToInt16(timedEventRow.StartDay);
							timedEvent.StartTime=Convert.ToDateTime(timedEventRow.StartTime);
							if(timedEvent!=null)
							{
								relayOutput.TimedEvents.Add(timedEvent);
							}
						}
						// Outputs are indexed by the enum's integer value, unlike inputs, which
						// are indexed by the first letter of the location name.
						controller.Outputs[(int)relayOutput.Location] = relayOutput;
					}
				}
			}
			#endregion
		}
	}
}
