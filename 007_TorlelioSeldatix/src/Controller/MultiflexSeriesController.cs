/*
 * Talks to a controller of this series over a text command link and mirrors its settings in an
 * object model. Each request is a two-letter mnemonic plus comma-separated fields, built by
 * BuildCommandString and sent through comm. A matching Process…Response method splits the
 * multi-line reply on CR/LF and commas and writes the values into the inherited inputs and outputs
 * lists and into system fields such as siteName or systemOffset. The constructors fill both lists
 * in location order, so list position equals location value, and a letter code maps to an input by
 * subtracting 65, the code of 'A'. DownloadFullConfiguration and the Update… methods walk these
 * layouts in each direction, while a timer calls DoAutomaticUpdate to poll status unless
 * RestoreInProcess is set. The private send wrappers return an empty reply without sending while
 * not connected; the Update… methods that call comm directly skip that check.
 */
using System;
using System.Collections;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Text.RegularExpressions;

using Microsoft.VisualBasic;
using Torlelio.Seldatix.Controller.Communication;
using Torlelio.Seldatix.Functions;
namespace Torlelio.Seldatix.Controller
{
	/// <summary>
	/// Summary description for MultiflexSeriesController.
	/// </summary>
	public abstract class MultiflexSeriesController : Controller
	{
		/// <summary>
		/// One entry of the log read by the CK command. ProcessCKResponse fills it from the first
		/// four comma fields of a log line, in the order user, IO name, timestamp, activity.
		/// </summary>
		public struct MultiflexActivityLog
		{
			private string userID;
			private string ioName;
			private DateTime activityDate;
			private string activity;

			public string UserID
			{
				get { return userID; }
				set	{ userID = value; }
			}

			public string IOName
			{
				get	{ return ioName; }
				set	{ ioName = value; }
			}
			public DateTime ActivityDate
			{
				get	{ return activityDate; }
				set	{ activityDate = value; }
			}

			public string Activity
			{
				get	{ return activity; }
				set	{ activity = value; }
			}
		}

		/// <summary>
		/// Letters A to N take the values 0 to 13, the same numbers that subtracting 65 from the
		/// letter gives. ProcessCSResponse treats exactly these letters as sensor slots.
		/// </summary>
		public enum MultiflexSensorLocation
		{
			A = 0,
			B,
			C,
			D,
			E,
			F,
			G,
			H,
			I,
			J,
			K,
			L,
			M,
			N,
		}

		/// <summary>
		/// Continues the lettering at 14, so O is 14 and Z is 25. ProcessCSResponse treats these
		/// letters as meter or contact slots, and the second character of the status name decides
		/// which.
		/// </summary>
		public enum MultiflexMeterContactLocation
		{
			O = 14,
			P,
			Q,
			R,
			S,
			T,
			U,
			V,
			W,
			X,
			Y,
			Z
		}

		/// <summary>
		/// The numeric values double as positions in SensorTypeStrings. ProcessICResponse finds the
		/// reply text in that array and casts its position to this enum, so a new value needs its
		/// text added at the same position.
		/// </summary>
		public enum SensorType
		{
			BoilerConductivity = 0,		// Boiler Conductivity	
			CalculatedValue = 1,		// Calculated
			Unused = 2,					// Unused
			pHSensor = 3,				// pH
			ORPSensor = 4,				// ORP
			Input420mA = 5,				// 4-20mA
			Conductivity = 6,			// Conductivity
			Temperature = 7,			// Temperature
            CorrosionRate = 8,			// Corrosion Rate
            CondensateCond = 9,          // Condensate Conductivity
            RateToStroke = 10,           // Rate-To-Stroke
			Rtd1000Ohm = 11,			// 1000 ohm RTD
			Rtd100Ohm = 12				// 100 ohm RTD
		}

        /// <summary>
        /// Card-type texts are matched exactly, case and punctuation included, against field 12 of
        /// an IC reply. Position n stands for SensorType value n; for example "pH Sensor" sits at
        /// position 3 and yields pHSensor.
        /// </summary>
        public static string[] SensorTypeStrings =
			{
				"Boiler Conduct'ty",
				"Calculated Value",
				"Unused",
				"pH Sensor",
				"ORP Sensor",
				"4-20mA Input",
				"Conductivity",
				"Temperature",
				"Corrosion Rate",
                "Condensate Cond.",
                "Rate-to-Stroke",
				"1000 ohm RTD",
				"100 ohm RTD"
			};

		/// <summary>
		/// Numbered from 1, like the relay numbers written into command fields. The outputs list
		/// and the locations cast from the constructor loop count from 0.
		/// </summary>
		public enum RelayLocation
		{
			Relay1 = 1,
			Relay2,
			Relay3,
			Relay4,
			Relay5,
			Relay6,
			Relay7,
			Relay8,
			Relay9,
			Relay10
		}

		/// <summary>
		/// Settings of one of the four dial-out slots. ProcessCMResponse fills dialOut1 to dialOut4
		/// from CM replies, and UpdateSystemProperties sends them back with CM indexes 0 to 3.
		/// </summary>
		public struct MultiflexDialOutProperty
		{
			public enum DialOutTypes
			{
				Phone,
				Pager,
				/// <summary>
				/// FourZeros is given Phone's value, so it is not a distinct value and compares
				/// equal to Phone.
				/// </summary>
				FourZeros = Phone
			}

			private DialOutTypes dialOutType;
			private string numberToDial;
			/// <summary>
			/// Read from field 4 of a CM line. ProcessCMResponse leaves it at 15 when that field is
			/// empty.
			/// </summary>
			private int pagerDelayInSeconds;
			/// <summary>
			/// Numeric message for a pager. ProcessCMResponse falls back to 999 when the reply
			/// field is not an integer.
			/// </summary>
			private int pagerNumericalMessage;

			public DialOutTypes DialOutType
			{
				get { return dialOutType; }
				set	{ dialOutType = value; }
			}

			public string NumberToDial
			{
				get	{ return numberToDial; }
				set	{ numberToDial = value; }
			}

			public int PagerDelayInSeconds
			{
				get	{ return pagerDelayInSeconds; }
				set	{ pagerDelayInSeconds = value; }
			}

			public int PagerNumericalMessage
			{
				get	{ return pagerNumericalMessage; }
				set	{ pagerNumericalMessage = value; }
			}
		}

		#region Private member variables
		/// <summary>
		/// The slots are structs held by value, so ProcessCMResponse assigns their properties
		/// directly on these fields. Going through the DialOut properties yields a copy, which must
		/// be assigned back whole for a change to stick.
		/// </summary>
		protected MultiflexDialOutProperty dialOut1;
		protected MultiflexDialOutProperty dialOut2;
		protected MultiflexDialOutProperty dialOut3;
		protected MultiflexDialOutProperty dialOut4;

		/// <summary>
		/// Replaced by a new array on each CK reply that has a valid header, never appended to. It
		/// is null until the first such reply.
		/// </summary>
		protected MultiflexActivityLog[] activityLog;
		
		/// <summary>
		/// User-name slots, filled by ProcessAIResponse according to a line's position in the AI
		/// reply: the first data line goes to slot 0. A slot with no matching line keeps its
		/// earlier value.
		/// </summary>
		protected string userIndex0Name;
		protected string userIndex1Name;
		protected string userIndex2Name;
		protected string userIndex3Name;
		protected string userIndex4Name;
		protected string userIndex5Name;
		protected string userIndex6Name;
		protected string userIndex7Name;
		protected string userIndex8Name;

		// this boolean is set to true while
		// a configuration file is being restored
		// during the restore process too many 
		// requests are being set to the particle/controller 
		// resulting in a crash/unwanted events.
		bool restoreInProcess = false;
		/// <summary>
		/// Taken from the CC reply (field 11 in the long layout, field 7 in the short one), where
		/// only the text 1 counts as true. UpdateSystemProperties sends it back as the last CC
		/// field, but only for the admin user.
		/// </summary>
		protected bool lockoutLogin = false;

		// number of fields expected by each command, indexed by CommandType
		protected int[] commandFieldCount = new int[] { 6, 10, 0, 2, 2, 3, 1, 3, 0, 1, 11, 6, 0, 2, 5, 0, 7, 13, -1, 7, -1, -1, -1, -1, -1, 5, -1 };

		// command mnemonics, indexed by CommandType
		protected string[] commandStrings = new string[] { "AA", "AC", "AD", "AE", "AI", "AL", "AR", "AT", "AU", "BS", "CC", "CD", "CK", "CL", "CM", "CS", "IA", "IC", "ID", "IL", "OA", "OC", "OD", "OE", "OF", "OS", "OV" };

		#endregion
		
		#region Public Member variables

		/// <summary>
		/// Besides stopping and starting the timer, DoAutomaticUpdate checks this flag, so a tick
		/// that still fires during a restore sends nothing. Clearing the flag starts polling even
		/// if it was not running before the restore began.
		/// </summary>
		public bool RestoreInProcess
		{
			get
			{
				return restoreInProcess;
			}
			set
			{
				restoreInProcess = value;

				// whenever we start the restore
				// we want to stop the automatic
				// updates.
				if (restoreInProcess)
					StopAutomaticUpdate();
				else
					StartAutomaticUpdate();
			}
		}

		#endregion

		/// <summary>
		/// Raised only at the end of UpdateSystemProperties, after all of its writes have gone out.
		/// Changes made by the download methods raise nothing.
		/// </summary>
		public delegate void SystemPropertyChangeHandler(object sender, EventArgs e);
		public event SystemPropertyChangeHandler OnSystemPropertyChange;

		/// <summary>
		/// The setter changes only the local value. The controller learns of it the next time
		/// UpdateSystemProperties runs for the admin user.
		/// </summary>
		public bool LockoutLogin
		{
			get	{ return lockoutLogin; }
			set	{ lockoutLogin = value;	}
		}
	
		/// <summary>
		/// Read-only views of the names ProcessAIResponse stored. Each one is null until an AI
		/// reply has filled its slot.
		/// </summary>
		public string UserIndex0Name {  get { return userIndex0Name;  } }
		public string UserIndex1Name {  get { return userIndex1Name;  } }
		public string UserIndex2Name {  get { return userIndex2Name;  } }
		public string UserIndex3Name {  get { return userIndex3Name;  } }
		public string UserIndex4Name {  get { return userIndex4Name;  } }
		public string UserIndex5Name {  get { return userIndex5Name;  } }
		public string UserIndex6Name {  get { return userIndex6Name;  } }
		public string UserIndex7Name {  get { return userIndex7Name;  } }
		public string UserIndex8Name {  get { return userIndex8Name;  } }

		/// <summary>
		/// Exposes the array itself rather than a copy. A later CK read swaps in a new array, so a
		/// reference taken earlier keeps showing the old entries.
		/// </summary>
		public MultiflexActivityLog[] ActivityLog
		{
			get { return activityLog; }
			set	{ activityLog = value; }
		}

		#region Constructors

		/// <summary>
		/// Skips the set-up the other two constructors perform: it sets no command prompt, adds no
		/// input or output objects here and creates no logger.
		/// </summary>
		public MultiflexSeriesController()
		{
		}

		/// <summary>
		/// Host and port variant. Inputs are added in InputLocation order so that list position
		/// equals location value, which every letter-minus-65 lookup in this class depends on.
		/// </summary>
		public MultiflexSeriesController(string host, int port)
			: base(host, port)
		{
			// Replies end with this prompt. The line parsers skip any line whose first field
			// equals it.
			this.commandPrompt = ">>";

			MultiflexInput newInput = null;
			MultiflexOutput newOutput = null;

			// Create inputs
			string[] names = Enum.GetNames(typeof(Input.InputLocation));
			// One generic MultiflexInput is created per location, because the kind is unknown at
			// this point. CS and IC replies later swap the entry for a sensor, meter or contact
			// object.
			for (int i = 0; i < names.Length; i++)
			{
				newInput = new MultiflexInput((Input.InputLocation)i);
				newInput.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
				inputs.Add(newInput);
			}

			// Create outputs
			names = Enum.GetNames(typeof(Output.OutputLocation));
			for (int i = 0; i < names.Length; i++)
			{
				Output.OutputLocation newOutputLocation = (Output.OutputLocation)i;
                // Positions 0 to 9 become the ten relays and later positions current loops.
                // DownloadFullConfiguration, DownloadIOConfiguration, ProcessOSResponse and
                // ProcessCSResponse use the same boundary, so it cannot change in one place alone.
                if (i <= 9)
                {
                    outputs.Add(new MultiflexRelayOutput(newOutputLocation));
                }
                else
                {
                    outputs.Add(new MultiflexCurrentLoopOutput(newOutputLocation));
                }

				// add change handler
				newOutput = (MultiflexOutput)outputs[outputs.Count - 1];
				newOutput.OnChanged += new IO.ChangedEventHandler(output_OnChanged);
			}
            
            // create logger
			logger = new SeldatixLogger();


		}

		/// <summary>
		/// Same set-up as the host and port constructor; only the base construction differs. The
		/// command prompt, one input per location, relays then current loops, and the logger are
		/// created identically.
		/// </summary>
		public MultiflexSeriesController(string modem, string comPort)
			: base(modem, comPort)
		{
			this.commandPrompt = ">>";

			MultiflexInput newInput = null;
			MultiflexOutput newOutput = null;

			// Create inputs
			string[] names = Enum.GetNames(typeof(Input.InputLocation));
			for (int i = 0; i < names.Length; i++)
			{
				newInput = new MultiflexInput((Input.InputLocation)i);
				newInput.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
				inputs.Add(newInput);
			}

			// Create outputs
			names = Enum.GetNames(typeof(Output.OutputLocation));
			for (int i = 0; i < names.Length; i++)
			{
				Output.OutputLocation newOutputLocation = (Output.OutputLocation)i;
                if (i <= 9)
                {
                    outputs.Add(new MultiflexRelayOutput(newOutputLocation));
                }
                else
                {
                    outputs.Add(new MultiflexCurrentLoopOutput(newOutputLocation));
                }

				// add change handler
				newOutput = (MultiflexOutput)outputs[outputs.Count - 1];
				newOutput.OnChanged += new IO.ChangedEventHandler(output_OnChanged);
			}
            
            // create logger
			logger = new SeldatixLogger();


		}
		#endregion

		#region Properties
		/// <summary>
		/// Each getter returns a copy of the struct. To change one slot, read it, modify the copy
		/// and assign it back through the setter.
		/// </summary>
		public MultiflexDialOutProperty DialOut1
		{
			get { return dialOut1; }
			set	{ dialOut1 =  value; }
		}

		public MultiflexDialOutProperty DialOut2
		{
			get { return dialOut2; }
			set	{ dialOut2 =  value; }
		}

		public MultiflexDialOutProperty DialOut3
		{
			get { return dialOut3; }
			set	{ dialOut3 =  value; }
		}

		public MultiflexDialOutProperty DialOut4
		{
			get { return dialOut4; }
			set	{ dialOut4 =  value; }
		}
		#endregion

		#region Public Methods
		
		/// <summary>
		/// The getter derives controller time from the PC clock plus systemOffset, which
		/// ProcessATResponse sets. For example, an offset of +5 minutes makes a PC time of 10:00
		/// read as 10:05. The setter only stores the value for UpdateClock to send and does not
		/// change what the getter returns.
		/// </summary>
		public override DateTime Date
		{
			get { return DateTime.Now + systemOffset; }
			set { currentDateTime = value; }
		}
		
		#endregion

		#region Protected Methods - Command String Builder

		/// <summary>
		/// Builds a comma separated command string
		/// </summary>
		/// <param name="commandType"></param>
		/// <param name="fields"></param>
		/// <returns></returns>
		protected string BuildCommandString(CommandType commandType, ArrayList fields)
		{
			// Joins the mnemonic and the fields with commas, then pads with empty fields up to the
			// count in commandFieldCount. For example, fields 3, "" and "1" with a table entry of
			// 6 give the mnemonic followed by ,3,,1,,, which is six fields. Table entries of 0 or
			// -1 add nothing, so those commands carry exactly the fields given.
			string result = "";
			int index = (int)commandType;

			result += commandStrings[index];
			// With no fields the bare mnemonic is sent; the download methods use this form to read
			// a whole section.
			if (fields.Count > 0)
			{
				// A single field, such as a location alone, is never padded. UpdateInput relies on
				// this to build a short wait text like IC,A.
				if (fields.Count == 1)
					result += "," + fields[0].ToString();
				else
				{
					for (int i = 0; i < fields.Count; i++)
						result += "," + fields[i].ToString();

					// Runs only while fewer fields were given than the table entry expects; a
					// field count at or above that value adds nothing.
					for (int i = fields.Count; i < commandFieldCount[index]; i++)
						result += ","; 
				}
			}
			return result;
		}
		#endregion

		#region Protected Methods - Send / Receive Commands

		/// <summary>
		/// Sends the bare mnemonic. When not connected it returns an empty string without sending,
		/// and the parsers then see a reply with no header.
		/// </summary>
		private string SendCommandAndWaitForResponse(
CommandType commandType)
		{
			string result = "";

			if (connected)
			{
				ArrayList fields = new ArrayList();
				string commandString = this.BuildCommandString(commandType, fields);
				// The command text itself is also passed as the text to wait for.
				result = comm.SendCommandAndWaitForResponse(commandString, commandString);
			}
			return result;
		}

		/// <summary>
		/// Refreshes the inherited alarms list through an AR read and returns that same list
		/// object, so a caller's reference is cleared and refilled by the next call.
		/// </summary>
		public ArrayList GetCurrentAlarms()
		{
			this.GetAdminResetAlarms();
			return this.alarms;
		}


		/// <summary>
		/// Field-carrying form of the bare overload. The full command text is again the text waited
		/// for, and nothing is sent while not connected.
		/// </summary>
		private string SendCommandAndWaitForResponse(CommandType commandType, ArrayList fields)
		{
			string result = string.Empty;
			
			if (connected)
			{
				string commandString = BuildCommandString(commandType, fields);
				result = comm.SendCommandAndWaitForResponse(commandString, commandString);
			}

			return result;
		}

		/// <summary>
		/// Lets the caller name a different text to wait for, such as ?xml for the log download,
		/// the OS echo, or the disable notice used by DisableAllIO.
		/// </summary>
		private string SendCommandAndWaitForResponse(CommandType commandType, ArrayList fields, string waitString)
		{
			string result = string.Empty;
			
			if (connected)
			{
				string commandString = BuildCommandString(commandType, fields);
				result = comm.SendCommandAndWaitForResponse(commandString, waitString);
			}

			return result;
		}


		/// <summary>
		/// Asks the controller to switch a digital input between contact and meter. IC goes out
		/// with the location and the opposite code: a contact is sent M and a meter C.
		/// ProcessICResponse then parses the reply, which can replace the list entry with an object
		/// of the new kind. Other input types send nothing.
		/// </summary>
		public override void ToggleDigitalInputType(Input input)
		{
			string result = "";

			ArrayList commandValues = new ArrayList();
			commandValues.Add(input.Location.ToString());
			switch (input.Type)
			{
				case Input.InputType.Contact:
				{
					commandValues.Add("M");
					result = SendCommandAndWaitForResponse(CommandType.InputConfigure, commandValues);
					ProcessICResponse((MultiflexInput) input, result);
					break;
				}
			
				case Input.InputType.Meter:
				{
					commandValues.Add("C");
					result = SendCommandAndWaitForResponse(CommandType.InputConfigure, commandValues);
					ProcessICResponse((MultiflexInput) input, result);
					break;
				}

			}

		}

		/// <summary>
		/// AR without fields; ProcessARResponse rebuilds the alarms list from the reply.
		/// </summary>
		private void GetAdminResetAlarms()
		{
			string response = SendCommandAndWaitForResponse(CommandType.AdminResetAlarms);

			ProcessARResponse(response);
		}
		#endregion

		#region Protected Methods - Process Command Responses
		/// <summary>
		/// Rebuilds the alarms list from an AR reply. The list is cleared first, so a reply whose
		/// first line is not exactly AR leaves it empty; this includes an error reply and the empty
		/// reply returned when not connected.
		/// </summary>
		private void ProcessARResponse(string response)
		{
			this.alarms.Clear();
			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "AR"
			string firstLine = responseLines[0];
			if (firstLine == "AR")  // the controller did not send off an error message
			{
				// for each subsequent line in the response
				foreach (string responseLine in responseLines)
				{
					// split the line up by comma
					string[] responseItems = Regex.Split(responseLine, ",");

					// if we were successful in getting more than one item back, continue processing
					// also skip empty AND the command prompt lines.
					if (responseItems.Length > 1 && responseItems[0].Length > 0 && responseItems[0] != this.commandPrompt)
					{
						// get the index, which is the first item in the array
						int index = Convert.ToInt32(responseItems[0]);
						// Each data line reads index, IO name, timestamp and activity. A name
						// field of "No Active Alarms" adds nothing, so a controller with no alarms
						// yields an empty list.
						if (responseItems[1] != "No Active Alarms")
						{

							// the first line is a response header
							// all other lines are responses to AR command
							Alarm activeAlarm = new Alarm();
							activeAlarm.IOName = responseItems[1];
							activeAlarm.Timestamp = Convert.ToDateTime(responseItems[2]);
							activeAlarm.Activity = responseItems[3];
							alarms.Add(activeAlarm);
						}
					}

				}
			}
		}

		/// <summary>
		/// Parses the date from field 1 and the time from field 2 of the comma-split reply, then
		/// stores controller time minus PC time as systemOffset. For example, a reply of 10:05:00
		/// read at PC time 10:00:00 gives +5 minutes, which the Date getter adds. A parse failure
		/// shows a message box and leaves both values as they were.
		/// </summary>
		private void ProcessATResponse(string response)
		{
			try
			{
				// break the response up by comma
				string[] responseItems = Regex.Split(response, ",");
				currentDateTime = DateTime.Parse(responseItems[1] + " " + responseItems[2]);
				systemOffset = currentDateTime - DateTime.Now;
			}
			catch (Exception e)
			{
				MessageBox.Show("Error reading controller clock." + "\r\n" + e.ToString(), "Controller Read Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}


		private void ProcessCCResponse(string response)
		{
			string firstLine;
			string[] responseLine;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "CC"
			firstLine = responseLines[0];
			// The header is tested with StartsWith, so extra text may follow CC. The data is then
			// taken from the second line.
			if (firstLine.StartsWith("CC"))  // the controller did not send off an error message
			{
				firstLine = responseLines[1];
				responseLine = Regex.Split(firstLine, ",");
				if (responseLine.Length >= 10)
				{
                    // Modem(MXS)
					for (int i = 0; i < responseLine.Length; i++)
					{
						switch(i)
						{
							case 1:
								telnetHost = responseLine[i];
								break;
							case 2:
								subnetMask = responseLine[i];
								break;
							case 3:
								gateway = responseLine[i];
								break;
							case 5:
								// Convert.ToInt32 throws on an empty or non-numeric field, and the
								// exception reaches the caller because nothing here catches it.
								modemRingCount = Convert.ToInt32(responseLine[i]);
								break;
							case 6:
								modemInitString = responseLine[i];
								break;
							case 8:
								httpPort = Convert.ToInt32(responseLine[i]);
								break;
							case 9:
								telnetPort = Convert.ToInt32(responseLine[i]);
								break;
							case 10:
								macAddress = responseLine[i];
								break;
							case 11:
								// Only the text 1 sets the lockout; anything else, an empty field
								// included, clears it.
								if (responseLine[i] == "1")
									lockoutLogin = true;
								else
									lockoutLogin = false;
								break;

						}
					}
				}
				else
				{
					// Modbus
					for (int i = 0; i < responseLine.Length; i++)
					{
						switch(i)
						{
							case 1:
								modemRingCount = Convert.ToInt32(responseLine[i]);
								break;
							case 2:
								modemInitString = responseLine[i];
								break;

							case 4:
								httpPort = Convert.ToInt32(responseLine[i]);
								break;
							case 5:
								telnetPort = Convert.ToInt32(responseLine[i]);
								break;
							case 6:
								macAddress = responseLine[i];
								break;
							case 7:
								if (responseLine[i] == "1")
									lockoutLogin = true;
								else
									lockoutLogin = false;
								break;

						}
					}
				}
			
			}
		}

		/// <summary>
		/// Builds a fresh activity log from a CK reply whose first line is exactly CK. Each line
		/// with more than three comma fields becomes one entry, in reply order. For example, a line
		/// u1,Relay 1,&lt;timestamp&gt;,ON gives user u1, IO Relay 1, the parsed time and activity
		/// ON. Fields past the fourth are ignored.
		/// </summary>
		private void ProcessCKResponse(string response)
		{
			string firstLine;
			string[] responseItems = null;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "CK"
			firstLine = responseLines[0];
			if (firstLine == "CK")  // the controller did not send off an error message
			{
				ArrayList activityLogLines = new ArrayList();
				// for each subsequent line in the response
				int i;
				for (i = 0; i < responseLines.Length; i++)
				{
					// split the line up by comma
					responseItems = Regex.Split(responseLines[i], ",");

					// if we were successful in getting the items back, continue processing
					if (responseItems.Length > 3)
					{
						activityLogLines.Add(responseLines[i]);

					}
				}

				// create my activity log	
				MultiflexActivityLog[] actLog = new MultiflexActivityLog[activityLogLines.Count];

				// get the values from the array
				for (i = 0; i < activityLogLines.Count; i++)
				{
					responseItems = Regex.Split((string)activityLogLines[i], ",");
					for (int j = 0; j < responseItems.Length; j++)
					{
						switch(j)
						{
							case 0:
								actLog[i].UserID = responseItems[j];
								break;
							case 1:
								actLog[i].IOName = responseItems[j];
								break;
							case 2:
								// Convert.ToDateTime parses with the current culture, so the
								// controller's timestamp text must be in a form that culture
								// accepts.
								actLog[i].ActivityDate = Convert.ToDateTime(responseItems[j]);
								break;
							case 3:
								actLog[i].Activity = responseItems[j];
								break;							
						}
					}
				}

				// The array is replaced whole, so code holding the previous array keeps seeing its
				// old entries.
				activityLog = actLog;
			}
		}

		/// <summary>
		/// Stores one dial-out slot from a CM reply. Field 1 is the zero-based slot index, turned
		/// into the dialer number by adding 1, so index 2 fills dialOut3. Field 2 is the number,
		/// field 3 the pager message, field 4 the delay and field 5 the type, where 1 means Pager.
		/// </summary>
		private void ProcessCMResponse(string response)
		{
            // A reply containing Bypassed is dropped before any parsing, leaving all four slots
            // unchanged.
            if (response.Contains("Bypassed"))
            {
                return;
            }

			string firstLine;
			string[] responseLine;
			string doName = "";
			// Defaults for fields the reply leaves out or empty: message 999, delay 15 seconds and
			// the phone type.
			int doPagerNumber = 999;
			int doDelayInSeconds = 15;
			MultiflexDialOutProperty.DialOutTypes doType = MultiflexDialOutProperty.DialOutTypes.Phone;
			int dialerNumber = 0;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "CM"
			firstLine = responseLines[0];
			if (firstLine.StartsWith("CM"))  // the controller did not send off an error message
			{
				
				firstLine = responseLines[1];
				responseLine = Regex.Split(firstLine, ",");
				for (int i = 0; i < responseLine.Length; i++)
				{
					switch(i)
					{
						case 1:
                            // Reading responseLine[1] is the same as reading responseLine[i],
                            // because this case runs only when i is 1. An empty index field gives
                            // 0, which matches no slot.
                            dialerNumber = responseLine[i].Length > 0 ? Convert.ToInt32(responseLine[1]) + 1 : 0;
							break;
						case 2:
							doName = responseLine[i];
							break;
						case 3:
							// A non-integer message field falls back to 999 instead of throwing.
							doPagerNumber = (Functions.Functions.IsInteger(responseLine[i])) ? Convert.ToInt32(responseLine[i]) : 999;
							break;
						case 4:
							if(responseLine[i].Length > 0)
								doDelayInSeconds = Convert.ToInt32(responseLine[i]);
							break;
						case 5:
							// Only the text 1 means pager; any other value, including an empty
							// field, means phone.
							doType = (responseLine[i].ToString() == "1") ? MultiflexDialOutProperty.DialOutTypes.Pager : MultiflexDialOutProperty.DialOutTypes.Phone;
							break;
					}
				}
				// Dialer numbers outside 1 to 4 match no case, and the parsed values are
				// discarded.
				switch (dialerNumber)
				{
					case 1:
						dialOut1.NumberToDial = doName;
						dialOut1.PagerDelayInSeconds = doDelayInSeconds;
						dialOut1.PagerNumericalMessage = doPagerNumber;
						dialOut1.DialOutType = doType;
						break;
					case 2:
						dialOut2.NumberToDial = doName;
						dialOut2.PagerDelayInSeconds = doDelayInSeconds;
						dialOut2.PagerNumericalMessage = doPagerNumber;
						dialOut2.DialOutType = doType;
						break;
					case 3:
						dialOut3.NumberToDial = doName;
						dialOut3.PagerDelayInSeconds = doDelayInSeconds;
						dialOut3.PagerNumericalMessage = doPagerNumber;
						dialOut3.DialOutType = doType;
						break;
					case 4:
						dialOut4.NumberToDial = doName;
						dialOut4.PagerDelayInSeconds = doDelayInSeconds;
						dialOut4.PagerNumericalMessage = doPagerNumber;
						dialOut4.DialOutType = doType;
						break;
				}
			}
		}

		private void ProcessICResponse(MultiflexInput input, string response)
		{
			ArrayList data = new ArrayList();
			string firstLine;
			string[] responseLine;
			MultiflexSensorInput sensorInput;
            MultiflexMeterInput meterInput;
            MultiflexContactInput contactInput;
			MultiflexSensorInput.SensorCompensationType compensationType;
			int index = -1;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "IC,(Location)"
			firstLine = responseLines[0];
			// An error reply, or the empty reply returned when not connected, fails this test and
			// nothing changes.
			if (firstLine.StartsWith("IC," + input.Location.ToString()))  // the controller did not send off an error message
			{
				firstLine = responseLines[1];
				responseLine = Regex.Split(firstLine, ",");

				// bail if response has an error code
				if (firstLine.StartsWith("!"))
				{
					MessageBox.Show(firstLine.ToString(), "Input Configure Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return;
				}

				// build up a new input depending on input type
				switch (responseLine[2])
				{
					case "S":
					{
                        // The type test is exact. An existing sensor object is updated in place,
                        // so settings this reply does not carry, such as alarm limits, survive.
                        if (input.GetType() == typeof(MultiflexSensorInput))
                        {
                            sensorInput = (MultiflexSensorInput)input;
                        }
                        else
                        {
                            // create new Sensor type input
                            sensorInput = new MultiflexSensorInput(input.Location);
                            sensorInput.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
                            inputs[(int)input.Location] = sensorInput;
                        }
                        // Log period arrives in minutes in field 13; for example, 15 becomes a
                        // 15-minute TimeSpan.
                        sensorInput.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[13]));
						sensorInput.Type = Input.InputType.Sensor;
						sensorInput.Name = responseLine[3];
						sensorInput.Gain = Convert.ToSingle(responseLine[4]);
						sensorInput.OffsetAdjust = Convert.ToSingle(responseLine[5]);
						sensorInput.UnitsOfMeasure = responseLine[6];
						sensorInput.Resolution = Convert.ToInt32(responseLine[7]);

						// Linear search for the field 12 card text in SensorTypeStrings. The
						// position found becomes the SensorType value, so Temperature at position
						// 7 gives SensorType.Temperature. The raw text is also kept in
						// InputCardTypeString.
						index = 0;
						while (responseLine[12].ToString() != SensorTypeStrings[index])
							index++;
						// SensorType
						sensorInput.SensorType = (SensorType)index;
						sensorInput.InputCardTypeString = responseLine[12];
						
						// create a compensation as appropriate
						if (responseLine[8].Length > 0)
						{
							// The search starts at position 1, so position 0 of CompensationTypes
							// is never matched from reply text; an empty field maps to None
							// instead.
							index = 1;
							while (responseLine[8] != MultiflexSensorInput.CompensationTypes[index])
								index++;
							compensationType = (MultiflexSensorInput.SensorCompensationType)index;
						}
						else
							compensationType = MultiflexSensorInput.SensorCompensationType.None;

						switch (compensationType)
						{
							case MultiflexSensorInput.SensorCompensationType.None:
								sensorInput.Compensation = null;
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.None;
								break;
							case MultiflexSensorInput.SensorCompensationType.ManualEntry:
							{
								// A fresh manual-entry object is attached. The manual value itself
								// is not read from this reply; UpdateInput sends it in the offset
								// slot.
								sensorInput.Compensation = new MultiflexManualEntryCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.ManualEntry;
								MultiflexManualEntryCompensation newCompensation = new MultiflexManualEntryCompensation();
								sensorInput.Compensation = newCompensation;
								break;
							}
							case MultiflexSensorInput.SensorCompensationType.CorrosionRate:
							{
								// Field 9 is the alloy number and field 10 the letter of the
								// conductivity input. An upper-case letter links the input at that
								// letter's position, which must already be a sensor object because
								// it is cast to one. Any other first character, or an empty field,
								// clears the link.
								sensorInput.Compensation = new MultiflexCorrosionRateCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.CorrosionRate;
								((MultiflexCorrosionRateCompensation)sensorInput.Compensation).AlloyNumber = Convert.ToSingle(responseLine[9]);
								if (responseLine[10].Length > 0)
								{
									string responseValue = responseLine[10];
									if (Char.IsUpper(responseLine[10][0]))
									{
										char result = responseValue[0];
										// Subtracting 65, the code of 'A', turns the letter into a
										// list position: A gives 0 and D gives 3.
										index = result - 65;
										((MultiflexCorrosionRateCompensation)sensorInput.Compensation).ConductivitySensor = 
											(MultiflexSensorInput)inputs[index]; 
									}
									else 
										((MultiflexCorrosionRateCompensation)sensorInput.Compensation).ConductivitySensor = null;
								}
								else
									((MultiflexCorrosionRateCompensation)sensorInput.Compensation).ConductivitySensor = null;

								break;
							}
							case MultiflexSensorInput.SensorCompensationType.Inventory:
							{
								sensorInput.Compensation = new MultiflexInventoryCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.Inventory;
								break;
							}
							case MultiflexSensorInput.SensorCompensationType.CalculatedValue:
							{
								sensorInput.Compensation = new MultiflexCalculatedValueCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.CalculatedValue;
								break;
							}
							case MultiflexSensorInput.SensorCompensationType.Thermal:
							{
								sensorInput.Compensation = new MultiflexThermalCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.Thermal;
								MultiflexThermalCompensation thermalCompensation = (MultiflexThermalCompensation)sensorInput.Compensation;
								string responseValue = responseLine[9].Trim();
								// The thermal sensor is linked only when the field starts with an
								// upper-case letter and the input at that position is already a
								// sensor input. Otherwise, an empty field too, the link is cleared.
								if (responseValue.Length > 0 && Char.IsUpper(responseValue, 0) && (inputs[(int)responseValue[0]-65] is MultiflexSensorInput))
								{
									thermalCompensation.ThermalSensor = (MultiflexSensorInput)inputs[(int)responseValue[0]-65];
								}
								else
									thermalCompensation.ThermalSensor = null;
                                responseValue = responseLine[10].Trim();
                                // The factor is stored as a negative number a hundred times
                                // larger, so 0.02 and -0.02 both become -2. UpdateInput divides by
                                // 100 when writing back, so the controller then receives -0.02.
                                thermalCompensation.CompensationMultiplier = (float)Math.Abs(Convert.ToSingle(responseValue) * 100) * -1;
								break;
							}
							case MultiflexSensorInput.SensorCompensationType.RateToVolume:
							{
								// The first character of field 9 is the target meter letter, and
								// field 10 is the rate unit: H or S mean hours, M means minutes,
								// and anything else leaves the unit unset here. When field 9 is
								// empty, neither value is read.
								sensorInput.Compensation = new MultiflexRateToVolumeCompensation();
								sensorInput.CompensationType = MultiflexSensorInput.SensorCompensationType.RateToVolume;
								string responseValue = responseLine[9].Trim();
								if (responseValue.Length > 0)
								{
									MultiflexRateToVolumeCompensation newCompensation = (MultiflexRateToVolumeCompensation)sensorInput.Compensation;
									newCompensation.TargetWaterMeterLocation = responseValue[0];

									responseValue = responseLine[10].Trim();
									switch (responseValue)
									{
										case "H":
										case "S":
											newCompensation.RateMeasureInUnits = TimeUnit.Hours;
											break;
										case "M":
											newCompensation.RateMeasureInUnits = TimeUnit.Minutes;
											break;
									}
								}
								break;
							}
						}

						sensorInput.Enabled = true;
						break;
					}
					case "M":
					{
                        // Meters read name, log period, gain, units and resolution, but no offset.
                        // A non-empty field 8 is searched for from position 0 of the meter
                        // CompensationTypes; an empty one keeps the previous compensation type.
                        if (input.GetType() == typeof(MultiflexMeterInput))
                        {
                            meterInput = (MultiflexMeterInput)input;
                        }
                        else
                        {
                            // create new Meter type input
                            meterInput = new MultiflexMeterInput(input.Location);
                            meterInput.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
                            inputs[(int)input.Location] = meterInput;
                        }
						meterInput.Type = Input.InputType.Meter;
						meterInput.Name = responseLine[3];
						meterInput.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[13]));
						meterInput.Gain = Convert.ToSingle(responseLine[4]);
						meterInput.UnitsOfMeasure = responseLine[6];
						meterInput.Resolution = Convert.ToInt32(responseLine[7]);

						if (responseLine[8].ToString().Length > 0)
						{
							index = 0;
							while (responseLine[8].ToString() != MultiflexMeterInput.CompensationTypes[index])
								index++;
							meterInput.CompensationType = (MultiflexMeterInput.MeterCompensationTypes)index;
						}
						meterInput.Enabled = true;
						break;
					}
					case "C":
                    {
                        // Contacts take only the name and log period from the reply.
                        if (input.GetType() == typeof(MultiflexContactInput))
                        {
                            contactInput = (MultiflexContactInput)input;
                        }
                        else
                        {
                            // create new Contact type input
                            contactInput = new MultiflexContactInput(input.Location);
                            contactInput.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
                            inputs[(int)input.Location] = contactInput;
                        }
						contactInput.Type = Input.InputType.Contact;
						contactInput.Name = responseLine[3];
						contactInput.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[13]));
						contactInput.Enabled = true;
						break;
					}
				}
			}

			if (this.logging)
			{
				switch (this.ConnectionType)
				{
					case ConnectionType.TCPIP:
						data.Add(this.telnetHost);
						break;
				}
				data.Add("IC");
				data.Add("");
				data.Add("Response processed");
			}
		}

		private void ProcessIAResponse(MultiflexInput input, string response)
		{
			string firstLine;
			string[] responseLine;
			MultiflexSensorInput sensorInput;
            MultiflexMeterInput meterInput;
            MultiflexContactInput contactInput;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "IA,(Location)"
			firstLine = responseLines[0];
			// The header test is equality, unlike the StartsWith test in ProcessICResponse, so any
			// extra text after the letter rejects the reply.
			if (firstLine == "IA," + input.Location.ToString())		// the controller did not send off an error message
			{
				firstLine = responseLines[1];
				responseLine = Regex.Split(firstLine, ",");
				
				// build up a new input depending on input type
				switch (input.Type)
				{
					case Input.InputType.Sensor:
					{
						sensorInput = (MultiflexSensorInput)input;

						sensorInput.LowAlarmValue = Convert.ToSingle(responseLine[3]);
						sensorInput.HighAlarmValue = Convert.ToSingle(responseLine[2]);
						// Delay arrives in minutes; for example, 2.5 gives two and a half minutes.
						sensorInput.AlarmDelay = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[4]));

						// Only 0 and 1 are expected. Any other value, including an empty field, is
						// treated like 0.
						switch (responseLine[5])
						{
							case "0":
								sensorInput.SetAlarmRelay = false;
								break;
							case "1":
								sensorInput.SetAlarmRelay = true;
								break;
							default:
								sensorInput.SetAlarmRelay = false;
								break;
						}
                        switch (responseLine[6])
                        {
                            case "0":
                                sensorInput.DialOutOnAlarm = false;
                                break;
                            case "1":
                                sensorInput.DialOutOnAlarm = true;
                                break;
                            default:
                                sensorInput.DialOutOnAlarm = false;
                                break;
                        }
                        break;
					}
					case Input.InputType.Meter:
					{
						// Meters have no alarm delay, so field 4 is not read for them.
						meterInput = (MultiflexMeterInput)input;
						meterInput.LowAlarmValue = Convert.ToSingle(responseLine[3]);
						meterInput.HighAlarmValue = Convert.ToSingle(responseLine[2]);
						
						switch (responseLine[5])
						{
							case "0":
								meterInput.SetAlarmRelay = false;
								break;
							case "1":
								meterInput.SetAlarmRelay = true;
								break;
							default:
								meterInput.SetAlarmRelay = false;
								break;
						}
                        switch (responseLine[6])
                        {
                            case "0":
                                meterInput.DialOutOnAlarm = false;
                                break;
                            case "1":
                                meterInput.DialOutOnAlarm = true;
                                break;
                            default:
                                meterInput.DialOutOnAlarm = false;
                                break;
                        }
						break;
					}
					case Input.InputType.Contact:
					{
						contactInput = (MultiflexContactInput)input;

						// For contacts, fields 2 and 3 hold times in minutes rather than levels.
						contactInput.OnTimeAlarm = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
						contactInput.OffTimeAlarm = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
						switch (responseLine[5])
						{
							case "0":
								contactInput.SetAlarmRelay = false;
								break;
							case "1":
								contactInput.SetAlarmRelay = true;
								break;
							default:
								contactInput.SetAlarmRelay = false;
								break;
						}
                        switch (responseLine[6])
                        {
                            case "0":
                                contactInput.DialOutOnAlarm = false;
                                break;
                            case "1":
                                contactInput.DialOutOnAlarm = true;
                                break;
                            default:
                                contactInput.DialOutOnAlarm = false;
                                break;
                        }
                        break;
					}
				}
			}
		}

		private void ProcessIDResponse(MultiflexInput input, string response)
		{
			string[] responseLine;
			MultiflexSensorInput sensorInput;
            MultiflexMeterInput meterInput;
            MultiflexContactInput contactInput;
			int index = -1;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// for each subsequent line in the response
			for (int j = 1; j < responseLines.Length; j++)
			{
				// split the line up by comma
				responseLine = Regex.Split(responseLines[j], ",");

				// if we were successful in getting the items back, continue processing
				// also skip empty AND the command prompt lines.
				if (responseLine.Length > 0 && responseLine[0].Length > 0 && responseLine[0] != this.commandPrompt)
				{
					// set and get the index such that we can get the various diagnostic index entries/responses correctly.
					index = Convert.ToInt32(responseLine[0]);

					// Dispatch follows the model's Type rather than anything in the reply, so
					// items are read with the meaning for the kind last set by CS or IC.
					switch (input.Type)
					{
						case Input.InputType.Sensor:
						{
							sensorInput = (MultiflexSensorInput) input;

							switch (index)
							{
								case 0: break;
								// Other card texts leave SensorType as the IC reply set it.
								// UpdateOutput re-reads every sensor whose type is Calculated
								// Value or Unused, and these two cases are how an ID reply can set
								// those types.
								case 1:
								{
									switch (responseLine[2])
									{
										case "Unused":
											sensorInput.SensorType = SensorType.Unused;
											break;
										case "Calculated Value":
											sensorInput.SensorType = SensorType.CalculatedValue;
											break;
									}
									break;
								}
								case 2: sensorInput.CurrentState = responseLine[2]; break;
								case 3: sensorInput.DisplayedValue = Convert.ToSingle(responseLine[2]); break;
								case 4: sensorInput.PeriodMaximum = Convert.ToSingle(responseLine[2]); break;
								case 5: sensorInput.PeriodMinimum = Convert.ToSingle(responseLine[2]); break;
								case 6: sensorInput.PeriodAverage = Convert.ToSingle(responseLine[2]); break;
								case 7: sensorInput.SampleSize = Convert.ToInt32(responseLine[2]); break;
								// Items 8 and 9 are periods given in minutes.
								case 8: sensorInput.CurrentPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2])); break;
								case 9: sensorInput.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2])); break;
								case 11:
								case 12:
								case 13:
								{
									switch (index)
									{
										case 11:
											// The type test keeps the anodic, cathodic and pitting
											// levels in items 11 to 13 from going to any other
											// compensation kind.
											if (sensorInput.Compensation.GetType() == typeof (MultiflexCorrosionRateCompensation))
												((MultiflexCorrosionRateCompensation) sensorInput.Compensation).
													AnodicLevel = Convert.ToSingle(responseLine[2]);
											break;
										case 12:
											if (sensorInput.Compensation.GetType() == typeof (MultiflexCorrosionRateCompensation))
												((MultiflexCorrosionRateCompensation) sensorInput.Compensation).
													CathodicLevel = Convert.ToSingle(responseLine[2]);
											break;
										case 13:
											if (sensorInput.Compensation.GetType() == typeof (MultiflexCorrosionRateCompensation))
												((MultiflexCorrosionRateCompensation) sensorInput.Compensation).
													PittingLevel = Convert.ToSingle(responseLine[2]);
											break;
									}
									break;
								}
								case 14:
									sensorInput.MeasuredLevel = Convert.ToSingle(responseLine[2]);
									break;
								case 15:
									sensorInput.Gain = Convert.ToSingle(responseLine[2]);
									break;
								case 16:
									sensorInput.DefaultGain = Convert.ToSingle(responseLine[2]);
									break;
								case 17:
									sensorInput.OffsetAdjust = Convert.ToSingle(responseLine[2]);
									break;
								case 18:
									sensorInput.DefaultOffset = Convert.ToSingle(responseLine[2]);
									break;
								case 19:
									sensorInput.InputCardID = Convert.ToInt32(responseLine[2]);
									break;
							}
							break;
						}
						case Input.InputType.Meter:
						{
							meterInput = (MultiflexMeterInput) input;

							switch (index)
							{
								case 0: break;
								case 1:
									meterInput.InputCardTypeString = responseLine[2];
									break;
								case 2:
									meterInput.CurrentState = responseLine[2];
									break;
								case 3:
									meterInput.VolumeToday = Convert.ToSingle(responseLine[2]);
									break;
								// Item 4 is not read for meters. Items 3, 5 and 6 give today's,
								// this year's and last year's volume.
								case 5:
									meterInput.VolumeThisYear = Convert.ToSingle(responseLine[2]);
									break;
								case 6:
									meterInput.VolumeLastYear = Convert.ToSingle(responseLine[2]);
									break;
							}
							break;
						}
						case Input.InputType.Contact:
						{
							contactInput= (MultiflexContactInput) input;

							switch (index)
							{
								case 0: break;
								case 1:	// Card type
									contactInput.InputCardTypeString = responseLine[2];
									break;
								case 2:	// Current state
									contactInput.CurrentState = responseLine[2];
									break;
								case 3:	// Time on today
									// Time on today is given in minutes.
									contactInput.TimeOnToday = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
									break;
							}
							break;
						}
					}
				}
		    }
		}

		private void ProcessAAResponse(string response)
		{
			string firstLine;
			string[] responseLine;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "AA"
			firstLine = responseLines[1];
			responseLine = Regex.Split(firstLine, ",");
			if (responseLine[0].StartsWith("!"))
			{
				firstLine = responseLines[2];
				responseLine = Regex.Split(firstLine, ",");
			}

			if (responseLine[0] == "AA")  // the controller did not send off an error message
			{
				MultiflexAdminAlarmProperty.IndexNames indexName = 
					(MultiflexAdminAlarmProperty.IndexNames)(Convert.ToInt32(responseLine[1]));

				// Indexes outside the six names handled below are ignored.
				switch (indexName)
				{
					case MultiflexAdminAlarmProperty.IndexNames.Relay1Thru5Fuse:
					{
						adminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						// Bit test on the status word: 2 or 3 gives true, while 1 or 4 gives
						// false.
						adminAlarmRelay1Thru5Fuse.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
					case MultiflexAdminAlarmProperty.IndexNames.Relay6Thru10Fuse:
					{
						adminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						adminAlarmRelay6Thru10Fuse.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
					case MultiflexAdminAlarmProperty.IndexNames.Internal25V:
					{
						adminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarm25VInternal.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						adminAlarm25VInternal.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
					case MultiflexAdminAlarmProperty.IndexNames.ExternalSupply15V:
					{
						adminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarm15VExternalSupply.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						adminAlarm15VExternalSupply.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
					case MultiflexAdminAlarmProperty.IndexNames.RelaySupply12V:
					{
						adminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarm12VRelaySupply.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						adminAlarm12VRelaySupply.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
					case MultiflexAdminAlarmProperty.IndexNames.PowerOnFault:
					{
						adminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed = (responseLine[4] == "1") ? true : false;
						adminAlarmPowerOnFault.DialOutWhenAlarmed = (responseLine[5] == "1") ? true : false;
						adminAlarmPowerOnFault.IsAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[2]) & 0x2);
						break;
					}
				}
			}
		}

		private void ProcessACResponse(string response)
		{
			string firstLine;
			string[] responseLine;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");
			
			// get the first line and examine it
			// for now we only want to process it if the first line is "AC"
			firstLine = responseLines[0];
			if (firstLine == "AC")  // the controller did not send off an error message
			{
				firstLine = responseLines[1];
				responseLine = Regex.Split(firstLine, ",");
				for (int i = 0; i < responseLine.Length; i++)
				{
					switch (i)
					{
						case 2:
							siteName = responseLine[i];
							break;
						case 3:
							name = responseLine[i];
							break;
						case 5:
							useMetricUnits = (responseLine[i].ToString() == "1") ? true : false;
							break;
						case 6:
							// Reverse default: LCD login stays allowed for any text but 0, while
							// the neighbouring flags need 1 to become true.
							allowLCDLogin = (responseLine[i].ToString() == "0") ? false : true;
							break;
						case 7:
							openAlarmRelayContactsOnAlarm = (responseLine[i].ToString() == "1") ? true : false;
							break;
					}
				}
			}
		}

		/// <summary>
		/// Reads the AD diagnostic list, one item per line after the header, with the item number
		/// in field 0 and its value in field 2. Status texts map to booleans with false as the
		/// fallback: item 3 is true only for OK, item 5 only for OPEN, item 13 only for YES. Item
		/// numbers without a case, such as 9, are skipped.
		/// </summary>
		private void ProcessADResponse(string response)
		{
			string[] responseLine = null;
			int index = -1;
			ArrayList data = new ArrayList();

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// bool for parsing true/false strings
			bool testBool = false;

			string firstLine = responseLines[0];
			if (firstLine == "AD")  // the controller did not send off an error message
			{
				// for each subsequent line in the response
				for (int j = 1; j < responseLines.Length; j++)
				{
					// split the line up by comma
					responseLine = Regex.Split(responseLines[j], ",");

					// if we were successful in getting the items back, continue processing
					// also skip empty AND the command prompt lines.
					if (responseLine.Length > 0 && responseLine[0].Length > 0 && responseLine[0] != this.commandPrompt)
					{
						// set and get the index such that we can get the various diagnostic index entries/responses correctly.
						index = Convert.ToInt32(responseLine[0]);
						
						switch (index)
						{
							case 0:
							{
								serialNumber = responseLine[2];
								break;
							}
							case 1:
							{
								firmwareVersion = responseLine[2];
								break;
							}
							case 2:
							{
								acCurrent = Convert.ToSingle(responseLine[2]);
								break;
							}
							case 3:
							{
								string value = responseLine[2].Trim();
								// testBool is reset before each match, so an unexpected text gives
								// false rather than a value left over from an earlier item.
								testBool = false;;
								switch (value)
								{
									case "OK":
										testBool = true;
										break;
									case "FAIL":
										testBool = false;
										break;
								}
								relay15Fuse = testBool;
		
								break;
							}
							case 4:
							{
								string value = responseLine[2].Trim();
								testBool = false;;
								switch (value)
								{
									case "OK":
										testBool = true;
										break;
									case "FAIL":
										testBool = false;
										break;
								}
								relay610Fuse = testBool;
		
								break;
							}
							case 5:
							{
								string value = responseLine[2].Trim();
								testBool = false;;
								switch (value)
								{
									case "OPEN":
										testBool = true;
										break;
									case "CLOSED":
										testBool = false;
										break;
								}
								alarmRelayContactsAreOpen = testBool;
								break;
							}
							case 6:
							{
								relayOutputsAndDigitalInputsEnabled = responseLine[2].StartsWith("OK");
								break;
							}
							case 7:
							{
								watchdogResetCount = (Convert.ToInt32(responseLine[2]));
								break;
							}
							case 8:
							{
								// A timestamp that fails to parse is swallowed, and resetToFactory
								// keeps its previous value.
								try
								{
									resetToFactory = Convert.ToDateTime(responseLine[2]);
								}
								catch{}
								break;
							}
							case 10:
							{
								internal2Point5Volt = Convert.ToSingle(responseLine[2]);
								break;
							}
							case 11:
							{
								externalSupply15Volt = Convert.ToSingle(responseLine[2]);
								break;
							}
							case 12:
							{
								relaySupply12V = Convert.ToSingle(responseLine[2]);
								break;
							}
							case 13:
							{
								string value = responseLine[2].Trim();
								testBool = false;
								switch (value)
								{
									case "YES":
										testBool = true;
										break;
									case "NO":
										testBool = false;
										break;
								}
								ethernetEnabled = testBool;
							
								break;
							}
							case 14:
							{
								// Unlike item 13, this value is not trimmed, so YES with
								// surrounding spaces gives false.
								string value = responseLine[2];
								testBool = false;
								switch (value)
								{
									case "YES":
										testBool = true;
										break;
									case "NO":
										testBool = false;
										break;
								}
								feedVerify = testBool;

								break;
							}
						}
					}
				}

				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP: 
							data.Add(this.telnetHost);
							break;
					}
					data.Add("AD");
					data.Add("");
					data.Add("Response processed");
				}
			}
		}

		/// <summary>
		/// Reads the user table from an AI reply whose header is exactly AI. Each data line fills
		/// the name slot matching its position after the header with trimmed field 1, so the slot
		/// is chosen by line order rather than by field 0. Any line with a non-empty field 2
		/// overwrites userID and password with fields 1 and 2, so the last such line wins.
		/// </summary>
		private void ProcessAIResponse(string response)
		{
			string firstLine;
			string[] responseLine = null;
			ArrayList passwords = new ArrayList();

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "AI"
			firstLine = responseLines[0];
			if (firstLine == "AI")  // the controller did not send off an error message
			{
				// for each subsequent line in the response
				for (int j = 1; j < responseLines.Length; j++)
				{
					// split the line up by comma
					responseLine = Regex.Split(responseLines[j], ",");

					// if we were successful in getting the items back, continue processing
					// also skip empty AND the command prompt lines.
					if (responseLine.Length > 0 && responseLine[0].Length > 0 && responseLine[0] != this.commandPrompt)
					{
						// set and get the index such that we can get the various diagnostic index entries/responses correctly.
						int index = Convert.ToInt32(responseLine[0]);

						// A line with an empty field 2 still names a slot but leaves the current
						// user alone. The later download steps compare userID with admin.
						if (responseLine[2].Length > 0)
						{
							userID = responseLine[1];
							password = responseLine[2];
						}

						// set the Index Names for the current user
						switch (j-1)
						{
							case 0:
								userIndex0Name = responseLine[1].Trim();
								break;
							case 1:
								userIndex1Name = responseLine[1].Trim();
								break;
							case 2:
								userIndex2Name = responseLine[1].Trim();
								break;
							case 3:
								userIndex3Name = responseLine[1].Trim();
								break;
							case 4:
								userIndex4Name = responseLine[1].Trim();
								break;
							case 5:
								userIndex5Name = responseLine[1].Trim();
								break;
							case 6:
								userIndex6Name = responseLine[1].Trim();
								break;
							case 7:
								userIndex7Name = responseLine[1].Trim();
								break;
							case 8:
								userIndex8Name = responseLine[1].Trim();
								break;
						}
					}
				}
			}		
		}

		/// <summary>
		/// Hands the password straight to the communication object; the connected flag and userID
		/// are not touched here.
		/// </summary>
		public override bool Logon(string password)
		{
			bool result = false;

			result = comm.Logon(password);

			return result;
		}


		/// <summary>
		/// Reads the whole controller into the model while a progress window is shown. The steps
		/// are AT for the clock offset, the system properties, AD diagnostics, CS status, and then
		/// the full configuration of each enabled input and output. When logging is on, each step
		/// logs the command sent and the reply. An exception stops the remaining steps and is shown
		/// in a message box, and the window is closed in every case.
		/// </summary>
		public override void DownloadFullConfiguration()
		{
			ArrayList data = new ArrayList();
			Forms.frmProgress frmProgress = new Torlelio.Seldatix.Forms.frmProgress();
			frmProgress.Title = "Connecting To " + name + " (";


			// Any communication object other than the modem type is cast to the telnet type to
			// build the title.
			if (comm.GetType() == typeof(MultiflexSeriesModemCommunication))
			{
				MultiflexSeriesModemCommunication modemComm = (MultiflexSeriesModemCommunication)comm; 

				frmProgress.Title += modemComm.Phone + ")";					
			}
			else
			{
				MultiflexSeriesTelnetCommunication telnetComm = (MultiflexSeriesTelnetCommunication)comm; 
				frmProgress.Title = frmProgress.Title + telnetComm.TelnetHost + ":" + telnetComm.TelnetPort.ToString() + ")";
			}
			// make the progress window visible
			frmProgress.Show();
			frmProgress.Refresh();

			MultiflexInput newInput = null;
			try
			{
				// Each command is logged once when sent and once with its reply. data is cleared
				// after each write so that entries do not run together.
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;

						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("AT");
					data.Add("");
					data.Add("Sending command");
					logger.WriteToLog(data);
					data.Clear();
				}

				// AT without fields reads the clock. ProcessATResponse turns the reply into
				// systemOffset, so later Date reads follow the controller's clock.
				string response = SendCommandAndWaitForResponse(CommandType.AdminTimeAndDate);

				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;

						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("AT");
					data.Add(response);
					data.Add("Response received");
					logger.WriteToLog(data);
					data.Clear();
				}

				ProcessATResponse(response);

				// DownloadSystemProperties runs its own AD read, so AD is requested again just
				// below and its values are overwritten by the second reply.
				frmProgress.Status = "Downloading System Properties...";	
				// download the system properties
				DownloadSystemProperties();
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;
					
						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("AD");
					data.Add("");
					data.Add("Sending command");
					logger.WriteToLog(data);
					data.Clear();
				}

				frmProgress.Status = "Downloading Controller Configuration...";	

				// AD: Diagnostic
				response = SendCommandAndWaitForResponse(CommandType.AdminDiagnostic);
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;
						
						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("AD");
					data.Add(response);
					data.Add("Response received");
					logger.WriteToLog(data);
					data.Clear();
				}

				ProcessADResponse(response);

				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;
					
						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("CS");
					data.Add("");
					data.Add("Sending command");
					logger.WriteToLog(data);
					data.Clear();
				}

				frmProgress.Status = "Checking For Enabled I/O...";	
				// CS: Solenoid and input status
				response = SendCommandAndWaitForResponse(CommandType.CommunicationsStreaming);
				// CS has to come before the two IO loops below: it sets Enabled on each input and
				// output it reports and swaps in typed input objects, and the loops download only
				// enabled entries.
				string[] responseLines = Regex.Split(response, "\r\n");
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;

						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("CS");
					data.Add(response);
					data.Add("Response received");
					logger.WriteToLog(data);
					data.Clear();
				}


				ProcessCSResponse(response);
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;

						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("CS");
					data.Add("");
					data.Add("Response processed");
					logger.WriteToLog(data);
					data.Clear();
				}

				frmProgress.Minimum = 0;
				// The bar's maximum comes from the CS line count minus three rather than from a
				// count of enabled IO.
				frmProgress.Maximum = responseLines.Length - 3;

				ArrayList relayOutput = new ArrayList();
				string[] names;

				// read each input!
				names = Enum.GetNames(typeof(Input.InputLocation));
				for (int i = 0; i < names.Length; i++)
				{
					// Indexing inputs by enum position relies on the constructor having added them
					// in location order.
					newInput = (MultiflexInput)inputs[i];
					if (newInput.Enabled == true)
					{
						frmProgress.Status = "Downloading Input " + names[i] + " Configuration...";	
						DownloadIOConfiguration(newInput);
						frmProgress.Increment();
						// DoEvents lets the progress window repaint between the blocking reads.
						Application.DoEvents();
					}
				}

				names = Enum.GetNames(typeof(Output.OutputLocation));
				for (int i = 0; i < names.Length; i++)
				{
					MultiflexOutput newOutput = (MultiflexOutput)outputs[i];
					if (newOutput.Enabled == true)
					{
						string name;
						// Positions 0 to 9 are labelled Relay 1 to 10, and later positions Current
						// Loop counting from 1; for example, position 10 shows as Current Loop 1.
						if ((int)newOutput.Location <= 9)
						{
							name = "Relay " + (((int)newOutput.Location)+1).ToString();
						}
						else
						{
							name = "Current Loop " + (((int)newOutput.Location)+1-10).ToString();
						}
						frmProgress.Status = "Downloading " + name + " Configuration...";	
						DownloadIOConfiguration(newOutput);
						Application.DoEvents();
						frmProgress.Increment();
					}
				}
			}
			catch(Exception e)
			{
				MessageBox.Show("Exception occurred in DownloadFullConfiguration()" + "\r\n" + e.Message + "\r\n" + e.StackTrace);
			}
			finally
			{
				// ensure to close the progress window
				frmProgress.Close();
			}

		}

		/// <summary>
		/// Reads the system-level settings in a fixed order. AI must come first because the CM, AC
		/// and CC steps are skipped unless the userID it sets is admin, while AA, AD and CK run for
		/// any user.
		/// </summary>
		public override void DownloadSystemProperties()
		{
			// download the system properties
			// AI: Admin IDs (first: AC is read only for the admin user that AI tells)
			DownloadAndProccessAICommand();

			// AC - Admin Config
			DownloadAndProccessACCommand();

			//admin alarms
			DownloadAndProccessAACommand();

			// comm. modem configuration
			DownloadAndProcessCMCommand();
		
			// CC: Comm Config
			DownloadAndProccessCCCommand();

			// AD: Diagnostic
			DownloadAndProccessADCommand();

			// CK: KeyPress log
			DownloadAndProccessCKCommand();
		}

		/// <summary>
		/// Lighter refresh without AI, CM or CC. The admin test inside the AC step uses whatever
		/// userID an earlier AI read left behind.
		/// </summary>
		public void RefreshSystemProperties()
		{
			//admin alarms
			DownloadAndProccessAACommand();

			// AC - Admin Config
			DownloadAndProccessACCommand();

			// AD: Diagnostic
			DownloadAndProccessADCommand();

			// CK: KeyPress log
			DownloadAndProccessCKCommand();

		}

		/// <summary>
		/// For the admin user only: reads dial-out slots 0 to 3 with one CM request each, and
		/// ProcessCMResponse places each reply into dialOut1 to dialOut4.
		/// </summary>
		private void DownloadAndProcessCMCommand()
		{
            if (userID == "admin")
            {
                string response;
                ArrayList fields = new ArrayList();

                for (int i = 0; i < 4; i++)
                {
                    fields.Clear();
                    fields.Add(i);
                    response = SendCommandAndWaitForResponse(CommandType.CommunicationsModemConfigure, fields);
                    ProcessCMResponse(response);
                }
            }
		}

		/// <summary>
		/// Relay numbers in commands count from 1, so list position 0 is sent as 1.
		/// </summary>
		public void DownloadAndProcessODCommand(MultiflexRelayOutput relay)
		{
			string response;
			ArrayList fields = new ArrayList();
			fields.Add((int)relay.Location + 1);

			response = SendCommandAndWaitForResponse(CommandType.OutputDiagnostic, fields);
			ProcessODResponse(relay, response);
		}

		/// <summary>
		/// Same as DownloadAndProcessODCommand under a second name.
		/// </summary>
		public void DownloadRelayDiagnostics(MultiflexRelayOutput relay)
		{
			DownloadAndProcessODCommand(relay);
		}

		/// <summary>
		/// OE with only the relay number reads the timed events. ProcessOEResponse clears the
		/// relay's list and rebuilds it from the reply.
		/// </summary>
		public void GetTimedEvents(MultiflexRelayOutput relay)
		{
			string response;
			ArrayList fields = new ArrayList();
			fields.Add((int)relay.Location + 1);

			response = SendCommandAndWaitForResponse(CommandType.OutputEvents, fields);
			ProcessOEResponse(relay, response);
		}

		public void GetCurrentDayOfEventCycle(MultiflexRelayOutput relay)
		{
			// will return all the current relay diagnostics, which includes day of event cycle
			// use case: when the event cycle type is DAILY, nothing is returned from the timed event request 
			// CurrentDayInEventCycle is pulled from the diagnostics for any event type
			DownloadAndProcessODCommand(relay);
		}

		private void DownloadAndProccessADCommand()
		{
			string response = SendCommandAndWaitForResponse(CommandType.AdminDiagnostic);
			ProcessADResponse(response);
		}

		private void DownloadAndProccessCKCommand()
		{
			// CK without fields; the reply replaces activityLog when its header is valid.
			string response = SendCommandAndWaitForResponse(CommandType.CommunicationsKeypressLog);
			ProcessCKResponse(response);
		}

		/// <summary>
		/// Reads the six admin alarms with indexes 0 to 5, one AA round trip each.
		/// </summary>
		private void DownloadAndProccessAACommand()
		{
			string response;
			ArrayList fields = new ArrayList();
			for (int i = 0; i < 6; i++)
			{
				fields.Clear();
				fields.Add(i);
				response = SendCommandAndWaitForResponse(CommandType.AdminAlarms, fields);
				ProcessAAResponse(response);
			}
		}

		/// <summary>
		/// Sends AA with the alarm index in field 1 and 1 in field 6, which matches AA's six-field
		/// entry in commandFieldCount, so no padding is added. The local IsAlarmed is cleared as
		/// soon as the send returns, whatever the reply says. False is returned only when an
		/// exception is thrown.
		/// </summary>
		public bool ClearAdminAlarm(MultiflexAdminAlarmProperty.IndexNames indexName)
		{
			ArrayList fields = new ArrayList();
			fields.Add(Convert.ToInt32(indexName));
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("1");
			
			try
			{
				SendCommandAndWaitForResponse(CommandType.AdminAlarms, fields);

				switch(indexName)
				{
					case (MultiflexAdminAlarmProperty.IndexNames.ExternalSupply15V) :
					{
						adminAlarm15VExternalSupply.IsAlarmed = false;
						break;
					}
					case (MultiflexAdminAlarmProperty.IndexNames.Internal25V) :
					{
						adminAlarm25VInternal.IsAlarmed = false;
						break;
					}
					case (MultiflexAdminAlarmProperty.IndexNames.PowerOnFault) :
					{
						adminAlarmPowerOnFault.IsAlarmed = false;
						break;
					}
					case (MultiflexAdminAlarmProperty.IndexNames.Relay1Thru5Fuse) :
					{						
						adminAlarmRelay1Thru5Fuse.IsAlarmed = false;
						break;
					}
					case (MultiflexAdminAlarmProperty.IndexNames.Relay6Thru10Fuse) :
					{
						adminAlarmRelay6Thru10Fuse.IsAlarmed = false;
						break;
					}
					case (MultiflexAdminAlarmProperty.IndexNames.RelaySupply12V) :
					{
						adminAlarm12VRelaySupply.IsAlarmed = false;
						break;
					}
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// AI without fields; the reply sets userID, password and the user-name slots.
		/// </summary>
		private void DownloadAndProccessAICommand()
		{
			string response = SendCommandAndWaitForResponse(CommandType.AdminIDs);

			ProcessAIResponse(response);
		}

		/// <summary>
		/// Skipped for non-admin users, so siteName and the other AC values keep their previous
		/// contents.
		/// </summary>
		private void DownloadAndProccessACCommand()
		{
            if (userID == "admin")
            {
                string response = SendCommandAndWaitForResponse(CommandType.AdminConfigure);

                ProcessACResponse(response);
            }
		}

		/// <summary>
		/// Skipped for non-admin users, so the network and modem fields keep their previous
		/// contents.
		/// </summary>
		private void DownloadAndProccessCCCommand()
		{
            if (userID == "admin")
            {
                string response = SendCommandAndWaitForResponse(CommandType.CommunicationsConfigure);

                ProcessCCResponse(response);
            }
		}


		/// <summary>
		/// Sends AC with nine empty fields and 1 as the tenth, which fills the ten-field AC entry
		/// of commandFieldCount without padding. The reply is only logged, not parsed.
		/// </summary>
		public override void Restart()
		{
			ArrayList data = new ArrayList();
			ArrayList fields = new ArrayList();

			for (int i = 0; i < 9; i++)
				fields.Add("");

			// setting RS = 1
			fields.Add("1");

			if (this.logging)
			{
				switch (this.ConnectionType)
				{
					case ConnectionType.TCPIP:
						data.Add(this.telnetHost);
						break;
					case ConnectionType.Modem:
						data.Add(this.comm.Phone);
						break;
				}
				data.Add("AC");
				// Rebuilds the comma-joined field list for the log entry; ten fields with only the
				// last one set log as nine commas followed by 1.
				string _data = "";
				for (int j = 0; j < fields.Count; j++)
				{
					if (j > 0)
						_data += ",";
					_data += fields[j].ToString();
				}
				data.Add(_data);
				data.Add("Sending command");
				logger.WriteToLog(data);
				data.Clear();
			}

			// send the restart command
			string response = SendCommandAndWaitForResponse(CommandType.AdminConfigure, fields);
			if (this.logging)
			{
				switch (this.ConnectionType)
				{
					case ConnectionType.TCPIP:
						data.Add(this.telnetHost);
						break;
					case ConnectionType.Modem:
						data.Add(this.comm.Phone); 
						break;
				}
				data.Add("AC");
				data.Add(response);
				data.Add("Response received");
				logger.WriteToLog(data);
				data.Clear();
        	}

		}

		/// <summary>
		/// Guarded by automaticUpdate, so a second call does not restart the timer;
		/// StopAutomaticUpdate mirrors the guard.
		/// </summary>
		public override void StartAutomaticUpdate()
        {        
				if (this.automaticUpdate == false)
				{
					this.automaticUpdate = true;
					this.automaticUpdateTimer.Start();
				}
			}
			
		public override void StopAutomaticUpdate()
		{
			if (this.automaticUpdate == true)
			{
				this.automaticUpdate = false;
				this.automaticUpdateTimer.Stop();
        	}
		}

		/// <summary>
		/// One polling tick. CS refreshes values, alarm flags and enabled flags for the reported
		/// IO, then each enabled relay gets an OD read. Exceptions are caught per output so one
		/// failing relay does not stop the rest, but the CS step has no such catch.
		/// </summary>
		protected override void DoAutomaticUpdate()
		{
			// dont check the CS, data until we are done restoring!
			if (!this.restoreInProcess)
			{
				string response; 

				response = SendCommandAndWaitForResponse(CommandType.CommunicationsStreaming);
				ProcessCSResponse(response);
		
				for (int i = 0; i < outputs.Count; i++)
				{
					try
					{
						Output output = (Output)outputs[i];
						if (output != null)
						{
							// Current loops are skipped; only enabled relays get an OD read here.
							if (output.Enabled && output is MultiflexRelayOutput)
							{
								MultiflexRelayOutput relay = (MultiflexRelayOutput)outputs[i];
								DownloadAndProcessODCommand(relay);
							}
						}
					}
					catch{};
				}
			}
		}


		/// <summary>
		/// Copies host and port into the communication object before connecting, so changes to
		/// telnetHost or telnetPort take effect at the next Connect. The result goes into
		/// connected, which gates all three private send wrappers.
		/// </summary>
		public override bool Connect()
		{
			this.comm.TelnetHost = this.telnetHost;
			this.comm.TelnetPort = this.telnetPort;
			this.connected = comm.Connect();

			return this.connected;
		}

		/// <summary>
		/// Requests logged data for a range of days with CL and waits for ?xml in the reply. Only
		/// the date parts are sent, as year-month-day with leading zeros.
		/// </summary>
		public override string DownloadHistoricalData(DateTime start, DateTime end)
		{

		ArrayList data = new ArrayList();
		ArrayList fields = new ArrayList();

		// adjust end time to include full end day
		end = end.AddDays(1);
			
		// end was moved one day later before formatting, so a range ending on the 5th is sent as
		// ending on the 6th and includes all of the 5th.
		fields.Add(start.ToString("yyyy-MM-dd"));
		fields.Add(end.ToString("yyyy-MM-dd"));

		if (this.logging)
		{
			switch (this.ConnectionType)
			{
				case ConnectionType.TCPIP:
					data.Add(this.telnetHost);
					break;
				case ConnectionType.Modem:
					data.Add(this.comm.Phone);
					break;
			}
			data.Add("CL");
			string _data = "";
			for (int i = 0; i < fields.Count; i++)
			{
				if (i > 0)
					_data += ",";
				_data += fields[i].ToString();
			}
			data.Add(_data);
			data.Add("Sending command");
			logger.WriteToLog(data);
			data.Clear();
		}

		string response = SendCommandAndWaitForResponse(CommandType.CommunicationsLog, fields, "?xml");

		if (this.logging)
		{
			switch (this.ConnectionType)
			{
				case ConnectionType.TCPIP:
					data.Add(this.telnetHost);
					break;
				case ConnectionType.Modem:
					data.Add(this.comm.Phone); 
					break;
			}
			data.Add("CL");
			data.Add("");
			data.Add("Response received");
			logger.WriteToLog(data);
			data.Clear();
		}

		// first CR/LF index
		int index = response.IndexOf("\r\n");

		// ignore all the stuff before the start of the history data
		if (index >= 0)
			response = response.Remove(0, index);
		// Remove keeps the CR/LF at the cut point and Trim then strips it. With no line break in
		// the reply, the whole text is kept and only trimmed.
		response = response.Trim();


		return response;
		}

		#endregion

		/// <summary>
		/// Stored in seconds and handed to the timer in milliseconds; for example, 2.5 becomes
		/// 2500. Zero and negative values are ignored, leaving both unchanged.
		/// </summary>
		public override float AutomaticUpdateInterval
		{
			get
			{
				return this.automaticUpdateInterval;
			}
			set
			{
                
			// interval in seconds
			if (value > 0)
			{
				this.automaticUpdateInterval = value;

				// interval in milliseconds
				double interval = value * 1000; 
				this.automaticUpdateTimer.Interval = interval;
			}
		}
		}
		#region Protected Methods
		/// <summary>
		/// Disables each enabled output and input and clears its local Enabled flag whatever the
		/// reply. Outputs get OS with the 1-based number and 1 in the fifth field, which fills OS's
		/// five-field entry. Inputs get IC with the location and 1 in the eleventh field, which is
		/// padded with two empty fields to IC's thirteen.
		/// </summary>
		public void DisableAllIO()
		{
			ArrayList fields = new ArrayList();

			// first we want to walk through the outputs.
			for (int i = 0; i < outputs.Count; i++)
			{
				fields.Clear();
				MultiflexOutput output = (MultiflexOutput)this.outputs[i];
				if (output.Enabled == true)
				{
					// build the fields and send it
					fields.Add((int)output.Location + 1);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("1");
					// Waits only for the OS echo rather than the full command text.
					this.SendCommandAndWaitForResponse(CommandType.OutputSetup, fields, "OS");
					output.Enabled = false;
				}
			}

			// do the inputs too
			for (int i = 0; i < inputs.Count; i++)
			{
				fields.Clear();
				MultiflexInput input = (MultiflexInput)this.inputs[i];
				if (input.Enabled == true)
				{
					// build the fields and send it
					fields.Add(input.Location);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("1");
					// The wait text is the controller's disable notice rather than the command
					// echo.
					this.SendCommandAndWaitForResponse(CommandType.InputConfigure, fields, "! Input Disabled");
					input.Enabled = false;
				}
			}		
		}


		/// <summary>
		/// Sends AE for each disabled input and output; the local Enabled flags are not changed
		/// here and stay false until a later CS or download reports the IO. Inputs send their
		/// letter in the first field, while outputs leave the first field empty and send their
		/// Location value in the second. Any exception shows a message box and returns false.
		/// </summary>
		public override bool EnableAllIO()
		{
			try
			{
				ArrayList fields = new ArrayList();

				// first enable all the Inputs with AE if need be - AE works on inputs only, will not enable outputs
				for (int i = 0; i < inputs.Count; i++)
				{
					Input input = (Input)this.inputs[i];

					// input is disabled, enable it!
					if (input.Enabled == false)
					{
						fields.Clear();
						fields.Add(input.Location.ToString());
						this.SendCommandAndWaitForResponse(CommandType.AdminEnable, fields, "AE");
					}
				}

				// now, enable outputs with the proper method, based on connection type
				for (int i = 0; i < outputs.Count; i++)
				{
					Output output = (Output)this.outputs[i];

					// output is disabled, enable it!
					if (output.Enabled == false)
					{
						fields.Clear();
						fields.Add("");
						fields.Add((int)output.Location);

						// The wait text depends on the link: the enable notice over TCP/IP, the
						// command echo over a modem. Other connection types send nothing for
						// outputs.
						if (connectionType == ConnectionType.TCPIP)
						{
							this.SendCommandAndWaitForResponse(CommandType.AdminEnable, fields, "! F2:I/O enabled");
						}
						else if (connectionType == ConnectionType.Modem)
						{
							this.SendCommandAndWaitForResponse(CommandType.AdminEnable, fields);
						}
					}
				}
				return true;
			}
			catch (Exception e)
			{
				MessageBox.Show("Error occurred enabling I/O\r\n\r\n" + e, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
		}

		/// <summary>
		/// Enables one input or output with AE. When the reply lacks !Invalid Command, the full
		/// configuration is read back and the IO is marked enabled; otherwise the method returns
		/// false and Enabled is left alone. Inputs are recognised by exact type and outputs by
		/// MultiflexOutput being their direct base class, so relay and current-loop objects qualify
		/// but a plain MultiflexOutput does not.
		/// </summary>
		public override bool EnableIO(IO io)
		{
			bool success = false;

			// build up local copy

			ArrayList fields = new ArrayList();
			string response; 

			// build the command if we're enabling an input
			if (io.GetType() == typeof(MultiflexInput) || 
				io.GetType()== typeof(MultiflexSensorInput) ||
				io.GetType()== typeof(MultiflexMeterInput) ||
				io.GetType()== typeof(MultiflexContactInput))
			{
				fields.Clear();
				fields.Add(((MultiflexInput)io).Location.ToString());
				response = SendCommandAndWaitForResponse(CommandType.AdminEnable, fields);
				if (response.IndexOf("!Invalid Command") == -1)
				{
					// get diagnostic of this input and default it
					DownloadIOConfiguration(io);
					io.Enabled = true;
					success = true;
				}
			}
			else if (io.GetType().BaseType == typeof(MultiflexOutput))
			{
				MultiflexOutput output = (MultiflexOutput)io;
				fields.Clear();
				fields.Add("");
				fields.Add((int)output.Location);
				response = SendCommandAndWaitForResponse(CommandType.AdminEnable, fields);
				if (response.IndexOf("!Invalid Command") == -1)
				{
					// get diagnostic of this output and default it
					DownloadIOConfiguration(io);
					io.Enabled = true;
					success = true;
				}
			}

			return success;
		}

		/// <summary>
		/// Disables one input (IC with 1 in the eleventh field) or output (OS with the 1-based
		/// number and 1 in the fifth field). A reply containing unchanged or Invalid Command counts
		/// as failure and sets the local flag back to true. Any other reply counts as success,
		/// including the empty reply returned when not connected.
		/// </summary>
		public override bool DisableIO(IO io)
		{
			bool success = false;

			// build up local copy
			ArrayList fields = new ArrayList();
			string response;

			// build the command if we're disabling an input
			if (io.GetType() == typeof(MultiflexInput) || 
				io.GetType()== typeof(MultiflexSensorInput) ||
				io.GetType()== typeof(MultiflexMeterInput) ||
				io.GetType()== typeof(MultiflexContactInput))
			{
				fields.Clear();
				fields.Add(((MultiflexInput)io).Location.ToString());
				for (int j = 0; j < 9; j++)
					fields.Add("");
				fields.Add("1");
				response = SendCommandAndWaitForResponse(CommandType.InputConfigure, fields);
				if (response.Contains("unchanged") || response.Contains("Invalid Command"))
				{
					success = false;
					io.Enabled = true;
				}
				else
				{
					success = true;
					io.Enabled = false;
				}
			}
			// build the command if we're disabling an output
			else if (io.GetType() == typeof(MultiflexOutput) ||
				io.GetType()== typeof(MultiflexRelayOutput)||
				io.GetType()== typeof(MultiflexCurrentLoopOutput))
			{
				fields.Clear();
				int relayLocation = (((int)((MultiflexOutput)io).Location)+1);
				fields.Add(relayLocation);
				for (int j = 0; j < 3; j++)
					fields.Add("");
				fields.Add("1");
				response = SendCommandAndWaitForResponse(CommandType.OutputSetup, fields);
				if (response.Contains("unchanged") || response.Contains("Invalid Command"))
				{
					success = false;
					io.Enabled = true;
				}
				else
				{
					success = true;
					io.Enabled = false;
				}
			}

			return success;
		}


		/// <summary>
		/// Determines if we are safe to send an ID command without risking a timeout
		/// of certain commands.  it attempts to avoid the second boundry of the clock
		/// so as to atleast maintain the acceptable time to respond.
		/// </summary>
		/// <returns></returns>
		private bool CanISafelySendID()
		{
			// Works on controller time, the PC clock plus systemOffset, and refuses seconds 59, 0
			// and 1. For example, 12:00:59 and 12:01:01 give false and 12:01:02 gives true.
			bool result = true;

			DateTime dateTime = DateTime.Now + systemOffset;

			int second = dateTime.Second;
			if (second > 58 || second < 2)
				result = false;
			return result;
		}

		/// <summary>
		/// Reads one input's or output's full configuration in a fixed chain, where each step runs
		/// only if the previous reply lacks !Invalid Command. Inputs go IC, then ID once
		/// CanISafelySendID allows it, then IA. Relays go OC, OD, OS and OA, then OF and OV when
		/// their objects exist, then timed events. Current loops stop after OS.
		/// </summary>
		private void DownloadIOConfiguration(IO io)
		{
			ArrayList data = new ArrayList();
			ArrayList fields = new ArrayList();
			string response;

			// build the command if we're enabling an input
			if (io.GetType() == typeof(MultiflexInput) || 
				io.GetType()== typeof(MultiflexSensorInput) ||
				io.GetType()== typeof(MultiflexMeterInput) ||
				io.GetType()== typeof(MultiflexContactInput))
			{
				MultiflexInput input = (MultiflexInput)io;

				fields.Clear();
				// The location is added as an enum value; BuildCommandString and the log line call
				// ToString on it, which writes the name, such as A.
				fields.Add(((MultiflexInput)io).Location);
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;
						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("IC");
					string _data = "";
					for (int j = 0; j < fields.Count; j++)
					{
						if (j > 0)
							_data += ",";
						_data += fields[j].ToString();
					}
					data.Add(_data);
					data.Add("Sending command");
					logger.WriteToLog(data);
					data.Clear();
				}

				response = SendCommandAndWaitForResponse(CommandType.InputConfigure, fields);
				if (this.logging)
				{
					switch (this.ConnectionType)
					{
						case ConnectionType.TCPIP:
							data.Add(this.telnetHost);
							break;
						case ConnectionType.Modem:
							data.Add(this.comm.Phone);
							break;
					}
					data.Add("IC");
					data.Add(response);
					data.Add("Response received");
					logger.WriteToLog(data);
					data.Clear();
				}

				if (response.IndexOf("!Invalid Command") == -1)
				{
					ProcessICResponse((MultiflexInput)io, response);
					if (this.logging)
					{
						switch (this.ConnectionType)
						{
							case ConnectionType.TCPIP:
								data.Add(this.telnetHost);
								break;
							case ConnectionType.Modem:
								data.Add(this.comm.Phone);
								break;
						}
						data.Add("IC");
						data.Add("");
						data.Add("Response processed");
						logger.WriteToLog(data);
						data.Clear();
					}

					if (this.logging)
					{
						switch (this.ConnectionType)
						{
							case ConnectionType.TCPIP:
								data.Add(this.telnetHost);
								break;
							case ConnectionType.Modem:
								data.Add(this.comm.Phone);
								break;
						}
						data.Add("ID");
						string _data = "";
						for (int j = 0; j < fields.Count; j++)
						{
							if (j > 0)
								_data += ",";
							_data += fields[j].ToString();
						}
						data.Add(_data);
						data.Add("Sending command");
						logger.WriteToLog(data);
						data.Clear();
					}

					// choke until it is safe to send the ID command.
					while (!CanISafelySendID())
						Application.DoEvents();

					// The wait loop above calls DoEvents without sleeping until controller time
					// leaves the window from second 59 to second 1.
					response = SendCommandAndWaitForResponse(CommandType.InputDiagnostic, fields);
					if (this.logging)
					{
						switch (this.ConnectionType)
						{
							case ConnectionType.TCPIP:
								data.Add(this.telnetHost);
								break;
							case ConnectionType.Modem:
								data.Add(this.comm.Phone);
								break;
						}
						data.Add("ID");
						data.Add(response);
						data.Add("Response received");
						logger.WriteToLog(data);
						data.Clear();
					}

					if (response.IndexOf("!Invalid Command") == -1)
					{
						ProcessIDResponse((MultiflexInput)io, response);
						if (this.logging)
						{
							switch (this.ConnectionType)
							{
								case ConnectionType.TCPIP:
									data.Add(this.telnetHost);
									break;
								case ConnectionType.Modem:
									data.Add(this.comm.Phone);
									break;
							}
							data.Add("ID");
							data.Add("");
							data.Add("Response processed");
							logger.WriteToLog(data);
							data.Clear();
						}

						if (this.logging)
						{
							switch (this.ConnectionType)
							{
								case ConnectionType.TCPIP:
									data.Add(this.telnetHost);
									break;
								case ConnectionType.Modem:
									data.Add(this.comm.Phone);
									break;
							}
							data.Add("IA");
							string _data = "";
							for (int j = 0; j < fields.Count; j++)
							{
								if (j > 0)
									_data += ",";
								_data += fields[j].ToString();
							}
							data.Add(_data);
							data.Add("Sending command");
							logger.WriteToLog(data);
							data.Clear();
						}

						response = SendCommandAndWaitForResponse(CommandType.InputAlarms, fields);
						if (this.logging)
						{
							switch (this.ConnectionType)
							{
								case ConnectionType.TCPIP:
									data.Add(this.telnetHost);
									break;
								case ConnectionType.Modem:
									data.Add(this.comm.Phone);
									break;
							}
							data.Add("IA");
							data.Add(response);
							data.Add("Response received");
							logger.WriteToLog(data);
							data.Clear();
						}

						if (response.IndexOf("!Invalid Command") == -1)
						{
							ProcessIAResponse((MultiflexInput)io, response);
							if (this.logging)
							{
								switch (this.ConnectionType)
								{
									case ConnectionType.TCPIP:
										data.Add(this.telnetHost);
										break;
									case ConnectionType.Modem:
										data.Add(this.comm.Phone);
										break;
								}
								data.Add("IA");
								data.Add("");
								data.Add("Response processed");
								logger.WriteToLog(data);
								data.Clear();
							}
						}
					}
				}
			}
			// build the command if we're setting an output
			else if (io.GetType() == typeof(MultiflexOutput) ||
				io.GetType()== typeof(MultiflexRelayOutput)||
				io.GetType()== typeof(MultiflexCurrentLoopOutput))
			{
				fields.Clear();
				// Outputs are addressed from 1, so list position 0 is sent as 1.
				int relayLocation = ((int)((MultiflexOutput)io).Location);
				relayLocation++;
				fields.Add((relayLocation));

				response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				if (response.IndexOf("!Invalid Command") == -1)
				{
					// OD must come before the OF decision below, because OD's item 12 creates,
					// updates or clears FeedVerify.
					ProcessOCResponse((MultiflexOutput)io, response);

					response = SendCommandAndWaitForResponse(CommandType.OutputDiagnostic, fields);
					if (response.IndexOf("!Invalid Command") == -1)
					{
						ProcessODResponse((MultiflexOutput)io, response);

						response = SendCommandAndWaitForResponse(CommandType.OutputSetup, fields);
						if (response.IndexOf("!Invalid Command") == -1)
						{
							ProcessOSResponse((MultiflexOutput)io, response);

							// Relay-only steps follow; current loops at positions 10 and above end
							// here.
							if ((int) ((MultiflexOutput) io).Location <= 9)
							{
								response = SendCommandAndWaitForResponse(CommandType.OutputAlarms, fields);
								if (response.IndexOf("!Invalid Command") == -1)
								{
									ProcessOAResponse((MultiflexOutput) io, response);
												
									// FeedVerify comes from OD item 12 and VariableCycles from a
									// CS status bit, so these two reads depend on those earlier
									// replies.
									if (((MultiflexRelayOutput)io).FeedVerify != null)
									{
										response = SendCommandAndWaitForResponse(CommandType.OutputFeedVerify, fields);
										if (response.IndexOf("!Invalid Command") == -1)
										{
											ProcessOFResponse((MultiflexRelayOutput)io, response);
										}
									}

									if (((MultiflexRelayOutput)io).VariableCycles != null)
									{
										response = SendCommandAndWaitForResponse(CommandType.OutputVariableCycles, fields);
										if (response.IndexOf("!Invalid Command") == -1)
										{
											ProcessOVResponse((MultiflexRelayOutput)io, response);
										}
									}
								} // response invalid command check for OutputAlarms
								// Timed events are read for each relay that got this far, even
								// when its OA reply was rejected.
								GetTimedEvents((MultiflexRelayOutput)io);
							}
						}
					}
				}
			}
		}

		private void ProcessCSResponse(string response)
		{
					ArrayList data = new ArrayList();
			string firstLine;
			string[] responseLine = null;
			string name;
			int value;
			int value2;
			bool alarmRelayIsOpen = false;

			MultiflexRelayOutput relayOutput = null;
			MultiflexCurrentLoopOutput currentLoopOutput = null;
			MultiflexInput input = null;
			MultiflexSensorInput sensorInput = null;
			MultiflexMeterInput meterInput = null;
			MultiflexContactInput contactInput = null;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "CS"
			firstLine = responseLines[0];
			if (firstLine == "CS")  // the controller did not send off an error message
			{
				// for each subsequent line in the response
				for (int j = 1; j < responseLines.Length; j++)
				{
					// split the line up by comma
					responseLine = Regex.Split(responseLines[j], ",");

					// if we were successful in getting the items back, continue processing
					// also skip empty AND the command prompt lines.
					if (responseLine.Length > 0 && responseLine[0].Length > 0 && responseLine[0] != this.commandPrompt)
					{
						name = responseLine[0];
						value = Convert.ToInt32(responseLine[1]);
						switch (name[0].ToString())
						{
							case "A":
							case "B":
							case "C":
							case "D":
							case "E":
							case "F":
							case "G":
							case "H":
							case "I":
							case "J":
							case "K":
							case "L":
							case "M":
							case "N":
							{
								// Subtracting 65, the code of 'A', turns the letter into a list
								// position, so C becomes 2.
								input = (MultiflexInput)inputs[(int)name[0]-65];

								// A reported letter from A to N is forced to a sensor object,
								// replacing any meter or contact entry in that slot; the new
								// object gets the change handler as in the constructor.
								if (input.Type != Input.InputType.Sensor)
								{
									inputs[(int)name[0]-65] = new MultiflexSensorInput((Input.InputLocation)(name[0]-65));
									input = (MultiflexInput)inputs[(int)name[0]-65]; 
									input.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
								}

								sensorInput = (MultiflexSensorInput)inputs[(int)name[0]-65];
								sensorInput.DisplayedValue = Convert.ToSingle(responseLine[3]);
									
								sensorInput.Enabled = true;
								// Example: status 18 is 0x12, so bits 0x2 and 0x10 are both set,
								// the sensor is alarmed, and the alarm relay is counted as open.
								sensorInput.Alarmed = Convert.ToBoolean(value & 0x2);
								bool isInRelayList = Convert.ToBoolean(value & 0x10);
								if(sensorInput.Alarmed && isInRelayList)
								{
									alarmRelayIsOpen = true;
								}

								break;
							}
							case "O":
							case "P":
							case "Q":
							case "R":
							case "S":
							case "T":
							case "U":
							case "V":
							case "W":
							case "X":
							case "Y":
							case "Z":
							{
								input = (MultiflexInput)inputs[(int)name[0]-65];
								// The second character decides meter or contact. Any other
								// character leaves the entry's kind unchanged, but the enabled and
								// alarm updates below still apply.
								switch (name[1].ToString())
								{
									case "M":	// meter
									{
										if (input.Type != Input.InputType.Meter)
										{
											inputs[(int)name[0]-65] = new MultiflexMeterInput((Input.InputLocation)(name[0]-65));
											input = (MultiflexInput)inputs[(int)name[0]-65];
											input.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
										}

										meterInput = (MultiflexMeterInput)inputs[(int)name[0]-65];
										meterInput.VolumeToday = Convert.ToSingle(responseLine[3]);
										break;
									}
									case "C":	// contact
									{
										if (input.Type != Input.InputType.Contact)
										{
											inputs[(int)name[0]-65] = new MultiflexContactInput((Input.InputLocation)(name[0]-65));
											input = (MultiflexInput)inputs[(int)name[0]-65];
											input.OnChanged += new IO.ChangedEventHandler(input_OnChanged);
										}

										contactInput = (MultiflexContactInput)inputs[(int)name[0]-65];
										value2 = Convert.ToInt32(responseLine[2]);
										contactInput.ActuationOnTime = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
										// Contact on/off comes from the second status word in
										// field 2, bit 0x20; for example, 32 or 33 means on and 0
										// means off.
										contactInput.On = Convert.ToBoolean(value2 & 0x20);
										if (contactInput.On)
											contactInput.CurrentState = "On";
										else
											contactInput.CurrentState = "Off";
										break;
									}
								}

								// Re-read from the list, because the entry may just have been
								// replaced.
								input = (MultiflexInput)inputs[(int)name[0]-65];
								input.Enabled = true;
								input.Alarmed = Convert.ToBoolean(value & 0x2);
								bool isInRelayList = Convert.ToBoolean(value & 0x10);
								if (input.Alarmed && isInRelayList)
								{
									alarmRelayIsOpen = true;
								}

								break;
							}
							case "0":
							case "1":
							case "2":
							case "3":
							case "4":
							case "5":
							case "6":
							case "7":
							case "8":
							case "9":
							{
								if (name.Length > 1)
								{
									if (name[1] == 'I')
									{
										int i = name[0] - 48 + 10;
										currentLoopOutput = (MultiflexCurrentLoopOutput)outputs[i];
										currentLoopOutput.Enabled = true;
										currentLoopOutput.ControlValue = Convert.ToSingle(responseLine[3]);
										// Bit 0x80 of the first status word set means manual, so
										// AutoControl is its inverse.
										currentLoopOutput.AutoControl = !Convert.ToBoolean(value & 0x80);
									}
								}
								else
								{
									relayOutput = (MultiflexRelayOutput)outputs[name[0] - 48];
									relayOutput.Enabled = true;
									value2 = Convert.ToInt32(responseLine[2]);
									// Time owed in field 5 and on-time in field 6 are read as
									// seconds.
									TimeSpan temp = new TimeSpan(0, 0, Convert.ToInt32(responseLine[5]));
									relayOutput.TimeOwed = temp;
									// Status bits only create the VariableCycles object (0x8 of
									// the second word) and the TimedEvents list (0x4 of the first
									// word) when the bit is set and the object is missing. A
									// cleared bit never removes either.
									if (Convert.ToBoolean(value2 & 0x8) && relayOutput.VariableCycles == null)
										relayOutput.VariableCycles = new MultiflexVariableCycles();
									// Second status word bits: 0x40 blocked, 0x2 interlocked, 0x4
									// locked out on time, 0x1 on; for example, 5 means on and
									// locked out.
									relayOutput.IsBlocked = Convert.ToBoolean(value2 & 0x40);
									relayOutput.IsInterlocked = Convert.ToBoolean(value2 & 0x2);
									relayOutput.IsLockedOutOnTime = Convert.ToBoolean(value2 & 0x4);
									relayOutput.On = Convert.ToBoolean(value2 & 0x1);
									if (Convert.ToBoolean(value & 0x4) && relayOutput.TimedEvents == null)
										relayOutput.TimedEvents = new ArrayList();
									relayOutput.ControlValue = Convert.ToSingle(responseLine[4]);
									relayOutput.TimeOnThisActuation = new TimeSpan(0, 0, Convert.ToInt32(responseLine[6]));
									relayOutput.Alarmed = Convert.ToBoolean(value & 0x2);
								}
								break;
							}
						}
					}
				}
				// Written only after a reply whose header is exactly CS; any other reply leaves
				// the previous value. Relays never make it true, only alarmed inputs in the relay
				// list.
				alarmRelayContactsAreOpen = alarmRelayIsOpen;
			}
		}

		/// <summary>
		/// Writes a relay or a current loop back to the controller. A relay gets OS with name, log
		/// period and event cycle, OA alarm limits, each timed event, the full OC control line, the
		/// feed-verify sequence, an ID refresh of calculated or unused sensors, and OV. A current
		/// loop gets OS and OC after its auto or manual mode is set. Replies are not parsed apart
		/// from one OC text check.
		/// </summary>
		public override bool UpdateOutput(Output output)
		{
			MultiflexCurrentLoopOutput currentLoop = null;
			MultiflexRelayOutput relay = null;
			ArrayList fields = new ArrayList();
			string response;

			if (output.GetType() == typeof(MultiflexRelayOutput))
			{
				relay = (MultiflexRelayOutput)output;
				fields.Add((int)output.Location + 1);
				fields.Add(output.Name);
				// Log period goes out in minutes and the event cycle as 1, 7 or 28, the values
				// ProcessOSResponse reads back.
				fields.Add(output.LogPeriod.TotalMinutes.ToString());

				switch (relay.EventCycle)
				{
					case MultiflexRelayOutput.EventCycleTypes.Daily:
						fields.Add("1");
						break;
					case MultiflexRelayOutput.EventCycleTypes.Weekly:
						fields.Add("7");
						break;
					case MultiflexRelayOutput.EventCycleTypes.Monthly:
						fields.Add("28");
						break;
				}

				response = SendCommandAndWaitForResponse(CommandType.OutputSetup, fields);
				
				// OA fields: number, per-actuation and per-day on-time limits in minutes, turn-off
				// flag, an empty fifth field, then alarm-relay and dial-out flags as 1 or 0. This
				// is the layout ProcessOAResponse reads from fields 2 to 7.
				fields.Clear();
				fields.Add((int)output.Location + 1);
				fields.Add(relay.OnTimeAlarmPerActuation.TotalMinutes);
				fields.Add(relay.OnTimeAlarmPerDay.TotalMinutes);
				if (relay.TurnOffWhenAlarmed)
					fields.Add(1);
				else
					fields.Add(0);
				fields.Add("");
				if (relay.SetAlarmRelayOnAlarm)
					fields.Add(1);
				else
					fields.Add(0);
				if (relay.DialOutOnAlarm)
					fields.Add(1);
				else
					fields.Add(0);
				response = SendCommandAndWaitForResponse(CommandType.OutputAlarms, fields);
				
				// SetTimedEvent refills relay.TimedEvents from the reply, so a copy is walked.
				ArrayList timedEvents = new ArrayList(relay.TimedEvents);
				for (int i = 0; i < timedEvents.Count; i++)
				{
					this.SetTimedEvent((TimedEvent)timedEvents[i]);
				}

				// output details
				fields.Clear();
				fields.Add((int)output.Location + 1);

				// An empty equation is sent as ! instead of an empty field; the interlock and
				// blocking equations below follow the same rule.
				if (relay.ControlEquation.Length > 0)
					fields.Add(relay.ControlEquation);
				else
					fields.Add("!");

				// The two setpoint fields depend on what drives the relay. A sensor sends on and
				// off setpoints and a contact only the on setpoint. A meter in equation mode sends
				// the volume setpoint and the on-time in seconds; in sequence mode it sends on and
				// off setpoints. ProcessOCResponse reads them the same way.
				switch (relay.ControlledByInputType)
				{
					case Input.InputType.None:
					{
						fields.Add("");
						break;
					}
					case Input.InputType.Sensor:
					{
						fields.Add(relay.TurnOnSetpoint);
						break;
					}
					case Input.InputType.Meter:
					{
						if (relay.MeterControlMode == MultiflexRelayOutput.MeterControlModeTypes.Equation)
							fields.Add(relay.VolumeSetpoint);
						else
							fields.Add(relay.TurnOnSetpoint);
						break;
					}
					case Input.InputType.Contact:
					{
						fields.Add(relay.TurnOnSetpoint);
						break;
					}
				}

				switch (relay.ControlledByInputType)
				{
					case Input.InputType.None:
					{
						fields.Add("");
						break;
					}
					case Input.InputType.Sensor:
					{
						fields.Add(relay.TurnOffSetpoint);
						break;
					}
					case Input.InputType.Contact:
					{
						fields.Add("");
						break;
					}
					case Input.InputType.Meter:
					{
						if (relay.MeterControlMode == MultiflexRelayOutput.MeterControlModeTypes.Equation)
							fields.Add(relay.OnTimeSetpoint.TotalSeconds);
						else
							fields.Add(relay.TurnOffSetpoint);
						break;
					}
				}

				if (relay.InterlockEquation.Length > 0)
					fields.Add(relay.InterlockEquation);
				else
					fields.Add("!");

				if (relay.BlockingRelaysEquation.Length > 0)
					fields.Add(relay.BlockingRelaysEquation);
				else
					fields.Add("!");

				// The code starts with E when setpoints also apply during events, otherwise D, or
				// O for between setpoints; a rising setpoint with SetpointDuringEvents gives ER.
				switch (relay.SetpointControl)
				{
					case MultiflexRelayOutput.SetpointControlTypes.FallingSetpoint:
					{
						if (relay.SetpointDuringEvents)
							fields.Add("EF");
						else
							fields.Add("DF");
						break;
					}
					case MultiflexRelayOutput.SetpointControlTypes.RisingSetpoint:
					{
						if (relay.SetpointDuringEvents)
							fields.Add("ER");
						else
							fields.Add("DR");
						break;
					}
					case MultiflexRelayOutput.SetpointControlTypes.BetweenSetpoints:
					{
						if (relay.SetpointDuringEvents)
							fields.Add("ES");
						else
							fields.Add("OS");
						break;
					}
				}

				// Each listed kind writes six fields: the code and five parameters padded with
				// empties, or six ! for None. This keeps the feature flags that follow in the same
				// positions.
				switch (relay.SpecialControl.SpecialControlType)
				{
					case MultiflexSpecialControl.SpecialControlTypes.None:
					{
						fields.Add("!");
						fields.Add("!");
						fields.Add("!");
						fields.Add("!");
						fields.Add("!");
						fields.Add("!");
						
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.BleedAndFeed:
					{
						fields.Add("BF");
						fields.Add((int)(relay.SpecialControl.BleedRelay.Location)+1);
						fields.Add(relay.SpecialControl.PercentOfOnTime);
						fields.Add("");
						fields.Add("");
						fields.Add("");
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.BleedThenFeed:
					{
						fields.Add("BT");
						fields.Add((int)(relay.SpecialControl.BleedRelay.Location)+1);
						fields.Add(relay.SpecialControl.PercentOfOnTime);
						fields.Add("");
						fields.Add("");
						fields.Add("");	
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.PrebleedLockout:
					{
						fields.Add("PL");
						fields.Add((int)(relay.SpecialControl.BleedRelay.Location)+1);
						// PL sends lockout and prebleed times in minutes, then the sensor letter
						// or !, then the sensor setpoint.
						fields.Add(relay.SpecialControl.BleedRelayLockoutTime.TotalMinutes);
						fields.Add(relay.SpecialControl.BleedRelayPrebleedTime.TotalMinutes);
						if (relay.SpecialControl.PrebleedSensorControl != null)
							fields.Add(relay.SpecialControl.PrebleedSensorControl.Location.ToString());
						else fields.Add("!");
						fields.Add(relay.SpecialControl.PrebleedSensorSetpoint);	
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.CapturedSampling:
					{
						fields.Add("CS");
						// CS sends sampling, measure and blowdown times in seconds, the resample
						// delay in minutes, and the fail-to-sample contact letter or !.
						fields.Add(relay.SpecialControl.SamplingTime.TotalSeconds);
						fields.Add(relay.SpecialControl.MeasureTime.TotalSeconds);
						fields.Add(relay.SpecialControl.BlowdownTime.TotalSeconds);
						fields.Add(relay.SpecialControl.ResampleDelayTime.TotalMinutes);
						if (relay.SpecialControl.FailToSampleContact != null)
							fields.Add(relay.SpecialControl.FailToSampleContact.Location.ToString());
						else fields.Add("!");
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.HoldingTime:
					{
						fields.Add("HT");
						fields.Add(relay.SpecialControl.AveragingPeriod.TotalMinutes);
						fields.Add("");	
						fields.Add("");
						fields.Add("");	
						fields.Add("");	
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.PercentageTime:
					{
						fields.Add("PT");
						fields.Add(relay.SpecialControl.PercentOfFiveMinutes);
						fields.Add("");	
						fields.Add("");
						fields.Add("");	
						fields.Add("");	
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.TimedCycling:
					{
						fields.Add("TC");
						fields.Add(relay.SpecialControl.OnTime.TotalMinutes);
						fields.Add(relay.SpecialControl.TimedCyclingPeriod.TotalMinutes);	
						fields.Add("");	
						fields.Add("");	
						fields.Add("");	
						break;
					}
					case MultiflexSpecialControl.SpecialControlTypes.TimeModulation:
					{
						fields.Add("TM");
						fields.Add(relay.SpecialControl.TimeOnPeriod.TotalSeconds);
						fields.Add("");	
						fields.Add("");	
						fields.Add("");
						fields.Add("");
						break;
					}
				}

				// The feature flags are 1 or 0 depending only on whether the objects exist.
				if (relay.VariableCycles != null)
				{
					fields.Add("1");
				}
				else
					fields.Add("0");

				if (relay.FeedVerify != null)
				{
					fields.Add("1");
				}
				else
					fields.Add("0");

				response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				// A reply containing ! F7:Setpoints switched and any other reply both lead to the
				// same fields being sent once more, so OC reaches the controller twice here.
				if (response.Contains("! F7:Setpoints switched")) // means you have to switch to feed/verify setpoints
				{
					// resend command
					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				}
				else
				{
					// resend command
					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				}

				// Two short OC lines follow that differ only in the fifteenth field, 0 then 1; the
				// fourteen fields before it are the relay number and thirteen empties. The OF
				// write comes after both.
				if (relay.FeedVerify != null)
				{
					// need to unlock output for this
					// fake output as enabled for this command
					fields.Clear();
					fields.Add((int)output.Location + 1);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");

					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("0");

					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);					

					// restore output configure command
					fields.Clear();
					fields.Add((int)output.Location + 1);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");

					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("1");

					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);

					// build the feed verify command
					fields.Clear();
					// OF fields: number, verify meter, inventory sensor and PPM sensor letters (!
					// when unset), method code C, V or F, the fixed cycle for F only, then the
					// bleed meter letter for V or the 1-based bleed relay for C. ProcessOFResponse
					// reads the same positions.
					fields.Add((int)output.Location + 1);
					if (relay.FeedVerify.VerifyMeter != null)
						fields.Add(relay.FeedVerify.VerifyMeter.Location.ToString());
					else fields.Add("!");

					if (relay.FeedVerify.InventoryLogSensor != null)
						fields.Add(relay.FeedVerify.InventoryLogSensor.Location.ToString());
					else fields.Add("!");

					if (relay.FeedVerify.PPMLogSensor != null)
						fields.Add(relay.FeedVerify.PPMLogSensor.Location.ToString());
					else fields.Add("!");

					// A method not listed falls through the default into F.
					switch (relay.FeedVerify.PPMMethod)
					{
						case MultiflexFeedVerify.PPMMethodType.BleedCycles:
							fields.Add("C");
							break;
						case MultiflexFeedVerify.PPMMethodType.MeterCycles:
							fields.Add("V");
							break;
						case MultiflexFeedVerify.PPMMethodType.FixedCycles:
						default:
							fields.Add("F");
							break;
					}

					if (relay.FeedVerify.PPMMethod == MultiflexFeedVerify.PPMMethodType.FixedCycles)
						fields.Add(relay.FeedVerify.FixedCycle.ToString());
					else
						fields.Add("!");
					
					switch(relay.FeedVerify.PPMMethod)
					{
						case MultiflexFeedVerify.PPMMethodType.MeterCycles:
							if (relay.FeedVerify.BleedMeter != null)
								fields.Add(relay.FeedVerify.BleedMeter.Location.ToString());
							else fields.Add("!");
							break;
						case MultiflexFeedVerify.PPMMethodType.BleedCycles:
							if (relay.FeedVerify.BleedRelay != null)
								fields.Add((int)relay.FeedVerify.BleedRelay.Location+1);
							else fields.Add("!");
							break;
						case MultiflexFeedVerify.PPMMethodType.FixedCycles:
						default:
							fields.Add("!");
							break;
					}

					response = SendCommandAndWaitForResponse(CommandType.OutputFeedVerify, fields);
				}

				// build inputs so that when a setpoint flag of "I" is detected, they can be re-enabled
				foreach (Input tempInput in inputs)
				{
					// Only objects of the sensor class are checked, and ProcessIDResponse parses
					// their ID reply.
					if (tempInput is MultiflexSensorInput)
					{
						MultiflexSensorInput mutliFlexSensorInput = (MultiflexSensorInput)tempInput;
						if (mutliFlexSensorInput.SensorType == SensorType.CalculatedValue ||
							(mutliFlexSensorInput.SensorType == SensorType.Unused))
						{
							DownloadAndProcessIDCommand((MultiflexSensorInput)tempInput);
						}
					}
				}

				// OV fields: number, low range and cycles, medium range and cycles, high range and
				// cycles, maximum conductivity, in the order ProcessOVResponse reads fields 2 to
				// 8.
				if (relay.VariableCycles != null)
				{
					fields.Clear();
					fields.Add((int)output.Location + 1);
					fields.Add(relay.VariableCycles.LowRange);
					fields.Add(relay.VariableCycles.LowCycles);
					fields.Add(relay.VariableCycles.MediumRange);
					fields.Add(relay.VariableCycles.MediumCycles);
					fields.Add(relay.VariableCycles.HighRange);
					fields.Add(relay.VariableCycles.HighCycles);
					fields.Add(relay.VariableCycles.MaximumConductivity);

					response = SendCommandAndWaitForResponse(CommandType.OutputVariableCycles, fields);
				}
			}
			else if (output.GetType() == typeof(MultiflexCurrentLoopOutput))
			{
				// Current loops send only number and name in OS, then an OC line whose layout
				// depends on the mode chosen below.
				currentLoop = (MultiflexCurrentLoopOutput)output;
				fields.Clear();
				fields.Add((int)output.Location + 1);
				fields.Add(output.Name);

				response = SendCommandAndWaitForResponse(CommandType.OutputSetup, fields);
				
				fields.Clear();
				fields.Add((int)output.Location + 1);
				// Auto mode needs a source; without one the loop is set to manual.
				if (currentLoop.ControlledByIO != null && currentLoop.AutoControl)
				{
					SetCurrentLoopOutputMode(currentLoop, true);

					// The source is the sensor's letter, or otherwise a relay number counting from
					// 1, which is how ProcessOCResponse reads a loop's source.
					if (currentLoop.ControlledByIO.GetType() == typeof(MultiflexSensorInput))
					{
						fields.Add(((MultiflexSensorInput)currentLoop.ControlledByIO).Location.ToString());
					}
					else
					{
						fields.Add((int)((MultiflexRelayOutput)currentLoop.ControlledByIO).Location+1);
					}

					// Auto line: source, 4 mA and 20 mA bearings, interlock (! when empty) and an
					// empty field, with no manual level.
					fields.Add(currentLoop.Level4mABearing.ToString());
					fields.Add(currentLoop.Level20mABearing.ToString());
					if (currentLoop.InterlockEquation.Length > 0)
						fields.Add(currentLoop.InterlockEquation);
					else
						fields.Add("!");
					fields.Add("");
				}
				else
				{
					SetCurrentLoopOutputMode(currentLoop, false);

					// Manual line: ! as source, empty bearings, interlock, an empty field, then
					// the manual percent as the seventh field, which ProcessOCResponse reads back
					// as manual mode.
					fields.Add("!");
					fields.Add("");
					fields.Add("");
					if (currentLoop.InterlockEquation.Length > 0)
						fields.Add(currentLoop.InterlockEquation);
					else
						fields.Add("!");
					fields.Add("");
					fields.Add(currentLoop.ManualLevelPercent.ToString());

				}

				if (currentLoop.AutoControl && !currentLoop.ToggleControlMode && currentLoop.ControlByValueChanged && currentLoop.ControlledByIO == null)
					currentLoop.AutoControl = false;

				response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
			}

			return false;
		}

		/// <summary>
		/// Brings the controller's mode in line with the wanted one. An OD reply is read first, and
		/// the text Set to Auto in it means the controller is in auto. OC with 1 in the sixth field
		/// is sent only when the two differ, and the same fields are sent to switch either way. The
		/// local AutoControl is set to the wanted value in both cases.
		/// </summary>
		private void SetCurrentLoopOutputMode(MultiflexCurrentLoopOutput currentLoop, bool setToAutoMode)
		{
			ArrayList fields = new ArrayList();
			fields.Add((int)currentLoop.Location+1);
			string response = SendCommandAndWaitForResponse(CommandType.OutputDiagnostic, fields);

			// this call just returns our "local" version of automode - we want the controller's version!
			bool controllerAutoMode = response.Contains("Set to Auto");

			if (setToAutoMode)
			{
				currentLoop.AutoControl = true;
				if (!controllerAutoMode)
				{
					fields.Clear();
					fields.Add((int)currentLoop.Location+1);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("1");
					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				}
			}
			else
			{
				currentLoop.AutoControl = false;
				if (controllerAutoMode)
				{
					fields.Clear();
					fields.Add((int)currentLoop.Location+1);
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("");
					fields.Add("1");
					response = SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields);
				}
			}
		}

		/// <summary>
		/// AR with a single 1 field. The reply is not checked, so true means only that no exception
		/// occurred.
		/// </summary>
		public bool ClearAllAlarms()
		{
			try
			{
				ArrayList fields = new ArrayList();
				fields.Add("1");
				SendCommandAndWaitForResponse(CommandType.AdminResetAlarms, fields);
				
				return true;
			}
			catch
			{
				return false;
			}

		}


		/// <summary>
		/// OA with the 1-based number and 1 in the fifth field. Success is a reply containing
		/// Alarms, one whitespace character and Cleared.
		/// </summary>
		public bool ClearIOAlarm(MultiflexOutput output)
		{
			Regex response = new Regex("Alarms\\sCleared");
			bool alarmsCleared = false;

			string result = "";
			ArrayList fields = new ArrayList();
			fields.Add((int)output.Location + 1);
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("1");
			result = SendCommandAndWaitForResponse(CommandType.OutputAlarms, fields);
			
			if (response.IsMatch(result))
				alarmsCleared = true;

			return alarmsCleared;
		}

		/// <summary>
		/// IA with the location and 1 in the seventh field, which fills IA's seven-field table
		/// entry. Success is judged by the same Alarms Cleared text.
		/// </summary>
		public bool ClearIOAlarm(MultiflexInput input)
		{
			Regex response = new Regex("Alarms\\sCleared");
			bool alarmsCleared = false; 

			string result = "";
			ArrayList fields = new ArrayList();
			fields.Add(input.Location);
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("");
			fields.Add("1");
			result = SendCommandAndWaitForResponse(CommandType.InputAlarms, fields);

			if (response.IsMatch(result))
				alarmsCleared = true;

			return alarmsCleared;
		}
		
		/// <summary>
		/// Writes the system settings back in one pass, straight through comm without the connected
		/// check of the private wrappers. It sends six AA lines, then AC for admin, AI with user
		/// and password, CC and the four CM dial-out slots for admin, and finally raises
		/// OnSystemPropertyChange. Replies are not parsed.
		/// </summary>
		public bool UpdateSystemProperties()
		{
			string commandString;

			ArrayList fields = new ArrayList();
			fields.Clear();
			// AA fields: alarm index, empty, 1, relay flag, dial-out flag. These five fields get
			// one trailing comma to fill AA's six. The indexes pair with properties as written: 3
			// with the 15 V supply, 2 internal, 5 power-on fault, 0 and 1 the fuse pairs, 4 the 12
			// V relay supply.
			fields.Add(3);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarm15VExternalSupply.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			fields.Clear();
			fields.Add(2);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarm25VInternal.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			fields.Clear();
			fields.Add(5);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarmPowerOnFault.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			fields.Clear();
			fields.Add(0);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			fields.Clear();
			fields.Add(1);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			fields.Clear();
			fields.Add(4);
			fields.Add("");
			fields.Add("1");
			fields.Add((adminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed)?"1":"0");
			fields.Add((adminAlarm12VRelaySupply.DialOutWhenAlarmed)?"1":"0");
			commandString = BuildCommandString(CommandType.AdminAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

			
			if (userID == "admin") 
			{
				// Counting the mnemonic as field 0, site name, name and the three flags land in
				// fields 2, 3, 5, 6 and 7, where ProcessACResponse reads them. Ten fields match
				// the AC entry.
				fields.Clear();
				fields.Add("");
				fields.Add(siteName);
				fields.Add(name);
				fields.Add("");
				fields.Add((useMetricUnits == true) ? "1" : "0");
				fields.Add((allowLCDLogin == true) ? "1" : "0");
				fields.Add((openAlarmRelayContactsOnAlarm == true) ? "1" : "0");
				fields.Add(""); // positive pressure
				fields.Add(""); // frequency test
				fields.Add(""); // frequency test

				commandString = BuildCommandString(CommandType.AdminConfigure, fields);
				comm.SendCommandAndWaitForResponse(commandString, commandString);
			}

			fields.Clear();
			// AI carries the user, then the password twice.
			fields.Add(userID);
			fields.Add(password);
			fields.Add(password);

			commandString = BuildCommandString(CommandType.AdminIDs, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString);

           if (userID == "admin")
            {
                fields.Clear();
                // Eleven CC fields, matching its table entry; only ring count, init string and the
                // lockout flag carry values.
                fields.Add(modemRingCount.ToString());	// modem ring count
                fields.Add(modemInitString);	// modem init string
                fields.Add("");	// listen port
                fields.Add("");	// numeric pager dial string
                fields.Add("");	// numerical message to send
                fields.Add("");	// delay before sending message target
                fields.Add("");	// numeric pager type
                fields.Add("");	// dialout string
                fields.Add("");	// ip address
                fields.Add("");	// subnet mask
                fields.Add((lockoutLogin == true) ? "1" : "0");	// lockoutLogin
                commandString = BuildCommandString(CommandType.CommunicationsConfigure, fields);
                comm.SendCommandAndWaitForResponse(commandString, commandString);
            }
			
			if (userID == "admin")
			{
				// CM - Telephone Configuration
				fields.Clear();
				fields.Add(0);
				// An empty or blank number is sent as a single space rather than an empty field.
				fields.Add((dialOut1.NumberToDial.Trim().Length == 0)? " " : dialOut1.NumberToDial);
				fields.Add(dialOut1.PagerNumericalMessage);
				fields.Add(dialOut1.PagerDelayInSeconds);
				// Type goes out as 0 for phone and 1 for pager, the coding ProcessCMResponse
				// reads.
				fields.Add((dialOut1.DialOutType == MultiflexDialOutProperty.DialOutTypes.Phone) ? 0 : 1);
				commandString = BuildCommandString(CommandType.CommunicationsModemConfigure, fields);
				comm.SendCommandAndWaitForResponse(commandString, commandString);

				fields.Clear();
				fields.Add(1);
				fields.Add((dialOut2.NumberToDial.Trim().Length == 0)? " " : dialOut2.NumberToDial);
				fields.Add(dialOut2.PagerNumericalMessage);
				fields.Add(dialOut2.PagerDelayInSeconds);
				fields.Add((dialOut2.DialOutType == MultiflexDialOutProperty.DialOutTypes.Phone) ? 0 : 1);
				commandString = BuildCommandString(CommandType.CommunicationsModemConfigure, fields);
				comm.SendCommandAndWaitForResponse(commandString, commandString);

				fields.Clear();
				fields.Add(2);
				fields.Add((dialOut3.NumberToDial.Trim().Length == 0)? " " : dialOut3.NumberToDial);
				fields.Add(dialOut3.PagerNumericalMessage);
				fields.Add(dialOut3.PagerDelayInSeconds);
				fields.Add((dialOut3.DialOutType == MultiflexDialOutProperty.DialOutTypes.Phone) ? 0 : 1);
				commandString = BuildCommandString(CommandType.CommunicationsModemConfigure, fields);
				comm.SendCommandAndWaitForResponse(commandString, commandString);

				fields.Clear();
				fields.Add(3);
				fields.Add((dialOut4.NumberToDial.Trim().Length == 0)? " " : dialOut4.NumberToDial);
				fields.Add(dialOut4.PagerNumericalMessage);
				fields.Add(dialOut4.PagerDelayInSeconds);
				fields.Add((dialOut4.DialOutType == MultiflexDialOutProperty.DialOutTypes.Phone) ? 0 : 1);
				commandString = BuildCommandString(CommandType.CommunicationsModemConfigure, fields);
				comm.SendCommandAndWaitForResponse(commandString, commandString);
			}

			if (OnSystemPropertyChange != null)
				OnSystemPropertyChange(this, EventArgs.Empty);

			return true;
		}

		/// <summary>
		/// Sends the value last stored through the Date setter as AT date, time and weekday, then
		/// parses the reply like a clock read to refresh systemOffset.
		/// </summary>
		public bool UpdateClock()
		{
		ArrayList fields = new ArrayList();
		fields.Clear();
		// The month goes out without a leading zero and the day with one, the time in 24-hour
		// form, and the weekday as the culture's short day name.
		fields.Add(currentDateTime.ToString("yyyy-M-dd"));	//date
		fields.Add(currentDateTime.ToString("HH:mm:ss"));	//time
		fields.Add(currentDateTime.ToString("ddd"));	//day of the week

		string commandString = BuildCommandString(CommandType.AdminTimeAndDate, fields);
		string response = comm.SendCommandAndWaitForResponse(commandString, commandString);
		ProcessATResponse(response);
		
		return true;
		}
		
		/// <summary>
		/// Writes one input back with two commands straight through comm: IC for configuration and
		/// IA for alarms. Each waits only for the echo of mnemonic and location, built from a
		/// single field so it is never padded, for example IC,A.
		/// </summary>
		public override bool UpdateInput(Input input)
		{
			MultiflexInput multiflexInput = (MultiflexInput)input;
			MultiflexSensorMeterInput sensorMeter = null;
			MultiflexContactInput contact;
			MultiflexSensorInput sensor;

			ArrayList fields = new ArrayList();
			// IC field order: location, kind letter, name, gain, offset, units, resolution, three
			// compensation fields, two empties, log period in minutes. That makes thirteen fields,
			// the IC table entry.
			fields.Add(input.Location.ToString());

			switch (input.Type)
			{
				case Input.InputType.Contact:
					fields.Add("C");
					break;
				case Input.InputType.Meter:
					fields.Add("M");
					break;
				case Input.InputType.Sensor:
					fields.Add("S");
					break;
				default:
					fields.Add("");
					break;
			}
			
			// Name
			fields.Add(input.Name);

			// Gain
			switch (input.Type)
			{
				case Input.InputType.Sensor:
				case Input.InputType.Meter:
					sensorMeter = (MultiflexSensorMeterInput)input;
					fields.Add(sensorMeter.Gain.ToString());
					break;
				default:
					// contacts keep the gain's place, so the later fields stay where the controller reads them
					fields.Add("");
					break;
			}

			// Offset
			if (input.Type == Input.InputType.Sensor)
			{
				sensor = (MultiflexSensorInput)input;
				// With manual entry the offset slot carries the manual value instead of the
				// offset.
				if (sensor.CompensationType == MultiflexSensorInput.SensorCompensationType.ManualEntry)
				{
					MultiflexManualEntryCompensation manualEntry = (MultiflexManualEntryCompensation)sensor.Compensation;
					fields.Add(manualEntry.ManualEntryValue.ToString());
				}
				else fields.Add(sensor.OffsetAdjust.ToString());
			}
			else
				fields.Add("");

			// UOM
			fields.Add(multiflexInput.UnitsOfMeasure);

			// Resolution
			switch (input.Type)
			{
				case Input.InputType.Sensor:
				case Input.InputType.Meter:
					sensorMeter = (MultiflexSensorMeterInput)input;
					fields.Add(sensorMeter.Resolution.ToString());
					break;
				default:
					fields.Add("");
					break;
			}

			// Compensation
			switch (input.Type)
			{
				case Input.InputType.Sensor:
				{
					sensor = (MultiflexSensorInput)input;
					switch (sensor.CompensationType)
					{
						case MultiflexSensorInput.SensorCompensationType.None:
						{
							// No compensation sends ! and two empties so the three compensation
							// slots stay filled.
							fields.Add("!");  fields.Add(""); fields.Add(""); 
							break;
						}
						case MultiflexSensorInput.SensorCompensationType.Thermal:
						{
							fields.Add("TH");
							MultiflexThermalCompensation thermalCompensation = (MultiflexThermalCompensation)sensor.Compensation;
							if (thermalCompensation.ThermalSensor != null)
								fields.Add(thermalCompensation.ThermalSensor.Location.ToString());
							else fields.Add("");
							// the model holds percent per degree (read as x * 100); the controller takes the factor
							fields.Add((thermalCompensation.CompensationMultiplier / 100).ToString());
							break;
						}
						case MultiflexSensorInput.SensorCompensationType.CorrosionRate:
						{
							fields.Add("CR");
							MultiflexCorrosionRateCompensation corrosionRate = (MultiflexCorrosionRateCompensation)sensor.Compensation;
							fields.Add(corrosionRate.AlloyNumber.ToString());
							if (corrosionRate.ConductivitySensor != null)
								fields.Add(corrosionRate.ConductivitySensor.Location.ToString());
							else fields.Add("!");
							break;
						}
						case MultiflexSensorInput.SensorCompensationType.RateToVolume:
						{
							fields.Add("RV");
							MultiflexRateToVolumeCompensation rateToVolume = (MultiflexRateToVolumeCompensation)sensor.Compensation;
							// Only an upper-case meter letter is sent; anything else, such as the
							// default character, gives !.
							if ((rateToVolume.TargetWaterMeterLocation.ToString().Length > 0) &&
								(Char.IsUpper(rateToVolume.TargetWaterMeterLocation)))
								fields.Add(rateToVolume.TargetWaterMeterLocation.ToString());
							else fields.Add("!");
							switch (rateToVolume.RateMeasureInUnits)
							{
								case TimeUnit.Hours:
									fields.Add("H");
									break;
								case TimeUnit.Minutes:
									fields.Add("M");
									break;
							}
							break;
						}
						case MultiflexSensorInput.SensorCompensationType.ManualEntry:
						{
							fields.Add("ME");
							MultiflexManualEntryCompensation manualEntryCompensation = (MultiflexManualEntryCompensation)sensor.Compensation;
							// ME sends two empty parameter fields; the value itself travels in the
							// offset slot above.
							fields.Add("");  fields.Add("");
							break;
						}
					}
					break;
				}
				case Input.InputType.Meter:
				{
					MultiflexMeterInput meter = (MultiflexMeterInput)input;
					// Meter codes CH or TU are followed by two empties; a compensation type not
					// listed adds only the two empties.
					switch (meter.CompensationType)
					{
						case MultiflexMeterInput.MeterCompensationTypes.ContactHeadMeter:
							fields.Add("CH");
							break;
						case MultiflexMeterInput.MeterCompensationTypes.TurbineMeter:
							fields.Add("TU");
							break;
					}
					fields.Add(""); fields.Add("");
					break;
				}
				default:
				{
					fields.Add(""); fields.Add(""); fields.Add("");
					break;
				}
			}
			fields.Add(""); // compensation multipler
			fields.Add(""); // manual entry value

			// log period
			fields.Add(multiflexInput.LogPeriod.TotalMinutes);

			// Build up a new command and send it off
			// build a blank command to bypass the command verification
			string commandString = BuildCommandString(CommandType.InputConfigure, fields);
			fields.Clear();
			fields.Add(input.Location.ToString());
			string commandString2 = BuildCommandString(CommandType.InputConfigure, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString2);

			#region Alarms
			fields.Clear();
			// IA fields: location, high and low alarm, sensor delay in minutes or empty, then
			// relay and dial-out flags as 0 or 1. Six fields are padded to IA's seven.
			fields.Add(multiflexInput.Location.ToString());
			switch (multiflexInput.Type)
			{
				case Input.InputType.Sensor:
				case Input.InputType.Meter:
					// sensorMeter was set during the gain step for sensors and meters, so it
					// already refers to this input here.
					fields.Add(sensorMeter.HighAlarmValue);
					fields.Add(sensorMeter.LowAlarmValue);
					break;
				case Input.InputType.Contact:
					contact = (MultiflexContactInput)input;
					fields.Add(contact.OnTimeAlarm.TotalMinutes);
					fields.Add(contact.OffTimeAlarm.TotalMinutes);
					break;
			}

			if (multiflexInput.Type == Input.InputType.Sensor)
			{
				fields.Add(((MultiflexSensorInput)input).AlarmDelay.TotalMinutes);
			}
			else
				fields.Add("");
			// Convert.ToInt32 on a bool gives 1 or 0.
			fields.Add(Convert.ToInt32(multiflexInput.SetAlarmRelay));
			fields.Add(Convert.ToInt32(multiflexInput.DialOutOnAlarm));

			commandString = BuildCommandString(CommandType.InputAlarms, fields);
			fields.Clear();
			fields.Add(input.Location.ToString());
			commandString2 = BuildCommandString(CommandType.InputAlarms, fields);
			comm.SendCommandAndWaitForResponse(commandString, commandString2);
			#endregion

			base.UpdateInput(null);
			return true;
		}

		public void ProcessOAResponse(MultiflexOutput output, string response)
		{
			string firstLine;
			string[] responseLine;

			string[] responseLines = Regex.Split(response, "\r\n");
			firstLine = responseLines[1];
			if (responseLines.Length > 3)
			{
				// Only ever sets Alarmed to true; a reply without the notice does not clear it.
				if (firstLine.Trim() == "! Alarmed")
				{
					output.Alarmed = true;
				}
				firstLine = responseLines[2];
			}
			responseLine = Regex.Split(firstLine, ",");

			int location = Convert.ToInt32(responseLine[1]);
			MultiflexRelayOutput multiflexOutput;

			switch(location)
			{	
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
				case 10:
				{
					// The relay is looked up by the number in the reply rather than through the
					// output passed in; number 1 is list position 0.
					multiflexOutput = (MultiflexRelayOutput)outputs[location - 1];

					if (responseLine[2].Length > 0)
						multiflexOutput.OnTimeAlarmPerActuation = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
					
					if (responseLine[3].Length > 0)
						multiflexOutput.OnTimeAlarmPerDay = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
					
					if (responseLine[4].Length > 0)
						multiflexOutput.TurnOffWhenAlarmed = Convert.ToBoolean(Convert.ToInt32(responseLine[4]));
					
					if (responseLine[6].Length > 0)
						multiflexOutput.SetAlarmRelayOnAlarm = Convert.ToBoolean(Convert.ToInt32(responseLine[6]));

					if (responseLine[7].Length > 0)
						multiflexOutput.DialOutOnAlarm = Convert.ToBoolean(Convert.ToInt32(responseLine[7]));
					break;
				}
			}
		}

		#region Force Processing of commands (used in scheduler, etc.)

		/// <summary>
		/// Sends each relay an OC line with ! for source, interlock, blocking and special control,
		/// empty setpoints and both flags 0, fifteen fields in all. Each current loop gets !
		/// source, empty bearings and ! interlock, plus a sixth field of 1 when it is in manual
		/// mode. Each waits for the OC echo. The first exception stops the loop and is shown in a
		/// message box.
		/// </summary>
		public void InitializeAllOutputs()
		{
		ArrayList fields;

		// exceptions may be thrown and need to be caught

		try
		{
			// initialize all outputs
			for (int i = 0; i < outputs.Count; i++)
			{
				if (outputs[i].GetType() == typeof(MultiflexRelayOutput))
				{
					MultiflexRelayOutput output = (MultiflexRelayOutput)outputs[i];
					fields = new ArrayList();

					fields.Clear();
					fields.Add((int)output.Location + 1);				//^location
					fields.Add("!");										//^source
					fields.Add("");										//^setpoint a
					fields.Add("");										//^setpoint b
					fields.Add("!");										//^interlock
					fields.Add("!");										//^blocking relays
					fields.Add("");										//^setpoint control
					fields.Add("!");										//^special control
					fields.Add("");										//^special control param 1
					fields.Add("");										//^special control param 2
					fields.Add("");										//^special control param 3
					fields.Add("");										//^special control param 4
					fields.Add("");										//^special control param 5
					fields.Add("0");										//^FN=0 for feed/verify, 1 for variable cycles
					fields.Add("0");										//^FV diagnostics = 1

					this.SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields, "OC");
				}
				else if (outputs[i].GetType() == typeof(MultiflexCurrentLoopOutput))
				{
					MultiflexCurrentLoopOutput output = (MultiflexCurrentLoopOutput)outputs[i];
					fields = new ArrayList();

					fields.Clear();
					fields.Add((int)output.Location + 1);				//^relay location
					fields.Add("!");										//^source
					fields.Add("");										//^4mA bearing
					fields.Add("");										//^20mA bearing
					fields.Add("!");										//^interlock
					if (!output.AutoControl)
						fields.Add("1");                                    //^manual setting
                    this.SendCommandAndWaitForResponse(CommandType.OutputConfigure, fields, "OC");
				}
			}
		}
		catch (Exception ex)
		{
			MessageBox.Show("Error occurred initializing Output\r\n\r\n" + ex, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
		}

		public void ProcessOCResponse(MultiflexOutput output, string response)
		{
			string firstLine;
			string[] responseLine;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// get the first line and examine it
			// for now we only want to process it if the first line is "OC"
			firstLine = responseLines[1];
			responseLine = Regex.Split(firstLine, ",");

			int location = Convert.ToInt32(responseLine[1]);
			MultiflexRelayOutput multiflexOutput;
			switch(location)
			{	
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
				case 10:
				{
					MultiflexRelayOutput relay = (MultiflexRelayOutput)outputs[location - 1];
					MultiflexRelayOutput.MeterControlModeTypes controlType = MultiflexRelayOutput.MeterControlModeTypes.Equation;

					// Field 2 is the control equation. A + after its first character splits it on
					// +, otherwise it splits on /, and a single character stands alone; A+B gives
					// A and B. Only the first term's letter decides the input kind.
					relay.ControlEquation = responseLine[2];
					Input.InputType inputType;
					if (responseLine[2].Length > 0)
					{
						string[] controls;
						if (responseLine[2].Length > 1)
						{
							if (responseLine[2].IndexOf("+") > 0)
							{	
								controls = Regex.Split(responseLine[2], "\\+");
							}
							else
							{
								controls = Regex.Split(responseLine[2], "/");
							}
						}
						else
						{
							controls = new string[1];
							controls[0] = responseLine[2];
						}

						// determine object the input is mapped to
						char firstInputChar = controls[0][0];
						// The letter minus 65 indexes inputs, so O gives 14, and that entry's Type
						// decides how fields 3 and 4 are read.
						inputType = ((MultiflexInput)inputs[firstInputChar-65]).Type;
						if (inputType == Input.InputType.Meter)
						{
							// A meter equation containing : is read as a sequence with on and off
							// setpoints, otherwise as a volume plus an on-time in seconds.
							if (relay.ControlEquation.IndexOf(":") == -1)
								controlType = MultiflexRelayOutput.MeterControlModeTypes.Equation;
							else
								controlType = MultiflexRelayOutput.MeterControlModeTypes.Sequence;
						}
					}
					else inputType = Input.InputType.None;

					switch (inputType)
					{	
						case Input.InputType.Sensor:
						{
							relay.ControlledByInputType = Input.InputType.Sensor;
							relay.TurnOffSetpoint = Convert.ToSingle(responseLine[4]);
							relay.TurnOnSetpoint = Convert.ToSingle(responseLine[3]);
							break;
						}
						case Input.InputType.Contact:
						{
							relay.ControlledByInputType = Input.InputType.Contact;
							relay.TurnOnSetpoint = Convert.ToSingle(responseLine[3]);
							break;
						}
						case Input.InputType.Meter:
						{
							relay.ControlledByInputType = Input.InputType.Meter;
							if (controlType == MultiflexRelayOutput.MeterControlModeTypes.Equation)
							{
								relay.VolumeSetpoint = Convert.ToSingle(responseLine[3]);
								// On-time arrives in seconds, matching what UpdateOutput sends in
								// equation mode.
								relay.OnTimeSetpoint = TimeSpan.FromSeconds(Convert.ToDouble(responseLine[4]));
							}
							else
							{
								relay.TurnOnSetpoint = Convert.ToSingle(responseLine[3]);
								relay.TurnOffSetpoint = Convert.ToSingle(responseLine[4]);
							}
							break;
						}
						default:
						{
							relay.ControlledByInputType = Input.InputType.None;
							break;
						}
					}
					
					// Field 5 is the interlock equation, split by the same rule, and each term's
					// first letter is taken as a contact input. The list is cleared first, so it
					// matches the reply exactly.
					string responseValue = responseLine[5].Trim();	// Interlock conditions
					relay.InterlockEquation = responseValue;
					relay.InterlockingContacts.Clear();
					if(responseValue.Length > 0)
					{
						string[] interlocks;
						if (responseValue.Length > 1)
						{
							if (responseValue.IndexOf("+") > 0)
							{	
								interlocks = Regex.Split(responseLine[5], "\\+");
							}
							else
							{
								interlocks = Regex.Split(responseLine[5], "/");
							}
						}
						else
						{
							interlocks = new string[1];
							interlocks[0] = responseValue;
						}

						foreach (string s in interlocks)
						{
							char firstInputChar = s[0];
							if (inputs[firstInputChar-65] != null)
							{
								MultiflexContactInput interlockingContact = (MultiflexContactInput)inputs[firstInputChar-65];
								relay.InterlockingContacts.Add(interlockingContact);
							}
						}

					}
					
					// Field 6 lists blocking relays as 1-based numbers joined by +, so 2+5 gives
					// list positions 1 and 4. A term that is not a number is skipped.
					responseValue = responseLine[6].Trim();	// Blocking Relays
					relay.BlockingRelaysEquation = responseValue;
					relay.BlockingRelays.Clear();
					if(responseValue.Length > 0)
					{
						string[] blockers;
						if (responseValue.Length > 1)
						{
							blockers = Regex.Split(responseLine[6], "\\+");
						}
						else
						{
							blockers = new string[1];
							blockers[0] = responseValue;
						}
					
						foreach (string s in blockers)
						{
							int tempLocation;
							if ((int.TryParse(s, out tempLocation)) && (outputs[tempLocation-1] != null))
							{
								MultiflexRelayOutput blockingRelay = (MultiflexRelayOutput)outputs[tempLocation - 1];
								relay.BlockingRelays.Add(blockingRelay);
							}
						}
					}

					// D codes apply only outside events, E codes also during events, and OS means
					// between setpoints outside events. An unknown code still clears
					// SetpointDuringEvents and keeps the old control type.
					if (responseLine[7].Length > 0)	// Setpoint Control
					{
						relay.SetpointDuringEvents = false;
						switch(responseLine[7])
						{
							case "DF":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.FallingSetpoint;
								break;
							case "DR":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.RisingSetpoint;
								break;
							case "OS":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.BetweenSetpoints;
								break;
							case "EF":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.FallingSetpoint;
								relay.SetpointDuringEvents = true;
								break;
							case "ER":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.RisingSetpoint;
								relay.SetpointDuringEvents = true;
								break;
							case "ES":
								relay.SetpointControl = MultiflexRelayOutput.SetpointControlTypes.BetweenSetpoints;
								relay.SetpointDuringEvents = true;
								break;
						}
					}

					#region Special Control
					// Special control is taken from field 8 only when its first parameter in field
					// 9 is non-empty; otherwise it is set to None. The switches below read
					// parameters 10 to 13 by code, each only when the field is non-empty.
					if (responseLine[9].Length > 0)	// Special Control
					{
						switch(responseLine[8])
						{
							case "BF":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.BleedAndFeed;
								break;
							case "BT":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.BleedThenFeed;
								break;
							case "PL":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.PrebleedLockout;
								break;
							case "CS":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.CapturedSampling;
								break;
							case "HT":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.HoldingTime;
								break;
							case "PT":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.PercentageTime;
								break;
							case "TC":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.TimedCycling;
								break;
							case "TM":
								relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.TimeModulation;
								break;
						}

						switch(responseLine[8])
						{
							case "BF":
							case "BT":
							case "PL":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.BleedRelay = (Output)outputs[Convert.ToInt32(responseLine[9])-1];
								break;
							case "CS":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.SamplingTime = 
										TimeSpan.FromSeconds(Convert.ToDouble(responseLine[9]));
								break;
							case "HT":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.AveragingPeriod =
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[9]));
								break;
							case "PT":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.PercentOfFiveMinutes = Convert.ToInt32(Convert.ToDouble(responseLine[9]));
								break;
							case "TC":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.TimedCyclingPeriod =
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[9]));
								break;
							case "TM":
								if (responseLine[9].Length > 0)
									relay.SpecialControl.TimeOnPeriod = TimeSpan.FromSeconds(Convert.ToDouble(responseLine[9]));
								break;
						}

						switch(responseLine[8])
						{
							case "BF":
							case "BT":
								if (responseLine[10].Length > 0)
									relay.SpecialControl.PercentOfOnTime = Convert.ToInt32(Convert.ToDouble(responseLine[10]));
								break;
							case "CS":
								if (responseLine[10].Length > 0)
									relay.SpecialControl.MeasureTime =
										TimeSpan.FromSeconds(Convert.ToDouble(responseLine[10]));
								break;
							case "PL":
								if (responseLine[10].Length > 0)
									relay.SpecialControl.BleedRelayLockoutTime =
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[10]));
								break;
							case "TC":
								if (responseLine[10].Length > 0)
									relay.SpecialControl.OnTime = 
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[10]));
								break;
						}

						switch(responseLine[8])
						{
							case "CS":
								if (responseLine[11].Length > 0)
									relay.SpecialControl.BlowdownTime =
										TimeSpan.FromSeconds(Convert.ToDouble(responseLine[11]));
								break;
							case "PL":
								if (responseLine[11].Length > 0)
									relay.SpecialControl.BleedRelayPrebleedTime =
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[11]));
								break;
						}

						switch(responseLine[8])
						{
							case "CS":
								if (responseLine[12].Length > 0)
									relay.SpecialControl.ResampleDelayTime =
										TimeSpan.FromMinutes(Convert.ToDouble(responseLine[12]));
								break;
							case "PL":
								if (responseLine[12].Length > 0)
								{
									// A field 12 that is not a sensor's letter makes the cast
									// throw. The message advises a reset through the web page, and
									// parsing continues with the next field.
									try
									{
										relay.SpecialControl.PrebleedSensorControl = 
											(MultiflexSensorInput)inputs[responseLine[12][0]-65];
									}
									catch 
									{
										string message = "An error occurred with reading the Special Control Prebleed Sensor on " + 
											output.Name + "[Relay " + output.Location + "]\r\n\r\n" +
											"To resolve this problem, please connect to the controller using your web browser, then " +
											"reset the relay's configuration by clicking the Submit button located on the relay's " +
											"Control > Configuration page.";
										MessageBox.Show(message, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
									}
								}
								break;
						}

						switch(responseLine[8])
						{
							case "CS":
							{
								if (responseLine[13].Length > 0)
									relay.SpecialControl.FailToSampleContact = 
										(Input)inputs[responseLine[13][0]-65];
								else
									relay.SpecialControl.FailToSampleContact = null;
								break;
							}
							case "PL":
							{
								// The setpoint position depends on the line length: field 13 in a
								// 16-field line, field 12 in a 15-field line.
								if (responseLine.Length == 16)
								{
									if (responseLine[13].Length > 0)
										relay.SpecialControl.PrebleedSensorSetpoint = 
											Convert.ToSingle(responseLine[13]);
								}
								else if (responseLine.Length == 15)
								{
									if (responseLine[12].Length > 0)
										relay.SpecialControl.PrebleedSensorSetpoint = 
											Convert.ToSingle(responseLine[12]);
								}
								break;
							}
						}

					}
					else
						relay.SpecialControl.SpecialControlType = MultiflexSpecialControl.SpecialControlTypes.None;

					#endregion
					break;
				}

				// Current loops: field 2 is the source, either a sensor letter A to N or a relay
				// digit 1 to 8. Other text leaves the source unchanged.
				case 11:
				case 12:
				case 13:
				case 14:
				case 15:
				case 16:
				case 17:
				case 18:
				{
					MultiflexCurrentLoopOutput curLoop = (MultiflexCurrentLoopOutput)outputs[location - 1];
					if (responseLine[2].Length > 0)
					{
						switch(responseLine[2])
						{
							case "A":
							case "B":
							case "C":
							case "D":
							case "E":
							case "F":
							case "G":
							case "H":
							case "I":
							case "J":
							case "K":
							case "L":
							case "M":
							case "N":
							{
								MultiflexSensorInput sensorInput = (MultiflexSensorInput)inputs[responseLine[2][0] - 65];
								curLoop.ControlledByIO = sensorInput;
								break;
							}
							case "1":
							case "2":
							case "3":
							case "4":
							case "5":
							case "6":
							case "7":
							case "8":
							{
								// Subtracting 49, the code of '1', maps relay 1 to list position
								// 0.
								MultiflexRelayOutput relayOutput = (MultiflexRelayOutput)outputs[responseLine[2][0] - 49];
								curLoop.ControlledByIO = relayOutput;
								break;
							}
						}
					}
					// The bearings are read as a pair whenever field 3 is non-empty.
					if (responseLine[3].Length > 0)
					{
						curLoop.Level4mABearing = Convert.ToSingle(responseLine[3]);
						curLoop.Level20mABearing = Convert.ToSingle(responseLine[4]);
					}
					
					string[] interlocks = null;
					string responseValue = responseLine[5].Trim();	// Interlock conditions
					curLoop.InterlockEquation = responseValue;
					curLoop.InterlockingContacts.Clear();
					if(responseValue.Length > 0)
					{
						if (responseValue.Length > 1)
						{
							// A + sets AND mode (OrInterlockMode false) and / sets OR. A
							// single-letter interlock leaves the mode as it was.
							if (responseValue.IndexOf("+") > 0)
							{	
								interlocks = Regex.Split(responseLine[5], "\\+");
								curLoop.OrInterlockMode = false;
							}
							else
							{
								interlocks = Regex.Split(responseLine[5], "/");
								curLoop.OrInterlockMode = true;
							}
						}
						else
						{
							interlocks = new string[1];
							interlocks[0] = responseValue;
						}

						foreach (string s in interlocks)
						{
							char firstInputChar = s[0];
							MultiflexContactInput interlockingContact = (MultiflexContactInput)inputs[firstInputChar-65];
							curLoop.InterlockingContacts.Add(interlockingContact);
						}
					}
					// A manual level in field 7 means manual control and an empty field means
					// auto, matching the manual line UpdateOutput builds.
					if (responseLine[7].Length > 0)
					{
						curLoop.ManualLevelPercent = Convert.ToInt32(Convert.ToDouble(responseLine[7]));
						curLoop.AutoControl = false;
					}
					else
						curLoop.AutoControl = true;
					break;
				}
			}
		}

		public void ProcessODResponse(MultiflexOutput output, string response)
		{
			string[] responseLine;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");

			// for each subsequent line in the response
			int index = -1;
			for (int j = 1; j < responseLines.Length; j++)
			{
				// split the line up into columns
				responseLine = Regex.Split(responseLines[j], ",");

				// check for an empty entry because it's certainly a header we do not want
				// also skip empty AND the command prompt lines.
				if (responseLine.Length > 0 && responseLine[0].Length > 0 && responseLine[0] != this.commandPrompt)
				{
					// indexes are column values
					index = Convert.ToInt32(responseLine[0]);

					switch (output.Location)
					{
						case Output.OutputLocation.Relay1:
						case Output.OutputLocation.Relay2:
						case Output.OutputLocation.Relay3:
						case Output.OutputLocation.Relay4:
						case Output.OutputLocation.Relay5:
						case Output.OutputLocation.Relay6:
						case Output.OutputLocation.Relay7:
						case Output.OutputLocation.Relay8:
						case Output.OutputLocation.Relay9:
						case Output.OutputLocation.Relay10:
						{
							MultiflexRelayOutput relay = (MultiflexRelayOutput)outputs[(int)output.Location];
							switch(index)
							{
								case 0:
									// Item 0 gives the state text. ON or OFF in field 2 sets On,
									// and the same test on field 3, when present, overrides it.
									relay.CurrentState = responseLine[2].Trim();

									switch(responseLine[2].Trim())
									{
										case "OFF":
											relay.On = false;
											break;

										case "ON":
											relay.On = true;
											break;
									}
									
									if (responseLine.Length >= 4)
									{
										switch(responseLine[3].Trim())
										{
											case "OFF":
												relay.On = false;
												break;

											case "ON":
												relay.On = true;
												break;
										}
									}
									break;
								case 1:
									if (responseLine.Length < 4)
										continue;
									relay.ControlValue = Convert.ToSingle(responseLine[3]);
									break;
								case 4:
									if (responseLine.Length < 3)
										continue;

									relay.VolumeAtLastFeed = Convert.ToSingle(responseLine[2]);
									break;
								case 5:
									relay.ControlType = (responseLine[2].Trim() != "")?responseLine[2].Trim():"";
									break;
								case 6:
									// Item 6 must carry the Day Event Cycle label, whose first
									// word (1, 7 or 28) is the cycle. Each integer word in field 3
									// overwrites the current day, so the last one wins; for
									// example, Day 3 gives 3.
									if (!responseLine[1].Contains("Day Event Cycle"))
										continue;
									string[] testArray = Regex.Split(responseLine[1], " ");
									switch (testArray[0].Trim())
									{
										case "1":
											relay.EventCycle = MultiflexRelayOutput.EventCycleTypes.Daily;
											break;
										case "7":
											relay.EventCycle = MultiflexRelayOutput.EventCycleTypes.Weekly;
											break;
										case "28":
											relay.EventCycle = MultiflexRelayOutput.EventCycleTypes.Monthly;
											break;
									}

									testArray = Regex.Split(responseLine[3], " ");
									try
									{
										foreach (string s in testArray)
										{
											if (Functions.Functions.IsInteger(s))
											{
												relay.CurrentDayInEventCycle = Convert.ToInt32(s);
											}
										}
									}
									catch (Exception ex)
									{
										MessageBox.Show("An error occurred trying to read the 'Current Day' of the Event Cycle.\r\n\r\n" + ex.StackTrace, "Process Output Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error);
									}
									break;

								case 7:
									if (responseLine[1].Trim() != "minutes ON today" )
										continue;

									// Time on today is given in minutes.
									relay.TimeOnToday = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
									break;
								case 8:
									if (responseLine[1].Trim() != "ON this actuation")
										continue;

									relay.TimeOnThisActuation = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
									break;
								case 9:
								{
									if (responseLine[1].Trim() != "Time Owed")
										continue;

									relay.TimeOwed = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[2]));
									break;
								}
								case 10:
								{
									// Item 10 depends on the special-control label in field 1.
									// Bleed labels switch the linked bleed relay's On flag.
									// Countdown labels fill TimeCountdown, in minutes for prebleed
									// and timed cycling and in seconds for the others. Holding
									// Time gives the sample count.
									switch (responseLine[1].Trim())
									{
										case "Holding Time":
										{		
											relay.NumberOfSamples = (responseLine[2].Trim() != "") ? Convert.ToInt32(responseLine[2]) : 0;
											break;
										}
										case "Bleed & Feed":
										{
											MultiflexRelayOutput bleedRelay = (MultiflexRelayOutput)relay.SpecialControl.BleedRelay;
											// With no bleed relay linked, the line is skipped.
											if (bleedRelay == null)
												continue;
											
											bleedRelay.On = (responseLine[2].Trim() == "ON") ? true : false;
											break;
										}
										case "Bleed then Feed":
										{
											relay.TimeOwed = (responseLine[3].Trim() == "") ? 
												TimeSpan.FromSeconds(0) : 
												TimeSpan.FromSeconds(Convert.ToDouble(responseLine[3]));
											
											MultiflexRelayOutput bleedRelayOne = (MultiflexRelayOutput)relay.SpecialControl.BleedRelay;
											if (bleedRelayOne == null)
												continue;
											
											bleedRelayOne.On = (responseLine[2].Trim() == "ON") ? true : false;
											break;
										}
										case "Prebleed-Lockout":
										{
											relay.CurrentState = responseLine[2];
											// The countdown is read only when the fourth field
											// holds text.
											if (responseLine.Length >= 4)
											{
												if (responseLine[3].Trim() != "")
												{
													relay.TimeCountdown = (responseLine[3].Trim() == "") ? 
														TimeSpan.FromMinutes(0) : 
														TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
												}
											}
											break; 
										} 
										case "Timed Cycling":
										{
											relay.TimeCountdown = (responseLine[3].Trim() == "") ? 
												TimeSpan.FromMinutes(0) : 
												TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
											relay.On = (responseLine[2].Trim() == "ON") ? true : false;
											break;
										}
										case "Time Modulation":
										{
											relay.TimeCountdown = (responseLine[3].Trim() == "") ? 
												TimeSpan.FromSeconds(0) : 
												TimeSpan.FromSeconds(Convert.ToDouble(responseLine[3]));
											relay.On = (responseLine[2].Trim() == "ON") ? true : false;
											break;
										}
										case "Captured Sample":
										{
											relay.CurrentState = responseLine[2];
											relay.TimeCountdown = (responseLine[3].Trim() == "") ? 
												TimeSpan.FromSeconds(0) : 
												TimeSpan.FromSeconds(Convert.ToDouble(responseLine[3]));											
											break;
										}
										case "Percentage Time":
										{
											relay.TimeCountdown = (responseLine[2].Trim() == "") ? 
												TimeSpan.FromSeconds(0) : 
												TimeSpan.FromSeconds(Convert.ToDouble(responseLine[2]));
											break;
										}
									}
									break;
								}
								case 12:
								{
									string tempValue = responseLine[2];
									MultiflexFeedVerify.PPMMethodType type = MultiflexFeedVerify.PPMMethodType.None;
									if (tempValue.Length > 0)
									{
										// Item 12 gives the feed-verify method. Offline maps to
										// None but keeps a FeedVerify object, while an empty field
										// removes it; DownloadIOConfiguration reads OF only when
										// the object exists.
										switch(tempValue)
										{
											case "Offline":
												type = MultiflexFeedVerify.PPMMethodType.None;
												break;
											case "Fixed Cycles":
												type = MultiflexFeedVerify.PPMMethodType.FixedCycles;
												break;
											case "Meter Cycles":
												type = MultiflexFeedVerify.PPMMethodType.MeterCycles;
												break;
											case "Bleed Cycles":
												type = MultiflexFeedVerify.PPMMethodType.BleedCycles;
												break;
										}
										if (((MultiflexRelayOutput)outputs[(int)output.Location]).FeedVerify == null)
											((MultiflexRelayOutput)outputs[(int)output.Location]).FeedVerify = new MultiflexFeedVerify(type);
										else ((MultiflexRelayOutput)outputs[(int)output.Location]).FeedVerify.PPMMethod = type;
									}
									else
										((MultiflexRelayOutput)outputs[(int)output.Location]).FeedVerify = null;
									break;
								}
							}
							break;
						}
						case Output.OutputLocation.CurrentLoop1:
						case Output.OutputLocation.CurrentLoop2:
						case Output.OutputLocation.CurrentLoop3:
						case Output.OutputLocation.CurrentLoop4:
						case Output.OutputLocation.CurrentLoop5:
						case Output.OutputLocation.CurrentLoop6:
						case Output.OutputLocation.CurrentLoop7:
						case Output.OutputLocation.CurrentLoop8:
						{
							switch(index)
							{
								case 0:
									((MultiflexCurrentLoopOutput)outputs[(int)output.Location]).CurrentState = responseLine[2];
									break;

								case 1:
									((MultiflexCurrentLoopOutput)outputs[(int)output.Location]).ControlValue = 
										responseLine[3].Trim() != "" ? Convert.ToSingle(responseLine[3]) : 0F;
									break;

								// Item 14 gives the input letter; subtracting 65 yields its
								// InputLocation, so B is 1.
								case 14:
									((MultiflexCurrentLoopOutput)outputs[(int)output.Location]).InputLocation = 
										(Input.InputLocation)(responseLine[2][0] - 65); 
									break;
							}
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Rebuilds the relay's timed events from an OE reply. The list is cleared first, then each
		/// line after the first with more than one field becomes an event. An exception stops at
		/// that line, keeps the events added so far and shows a message.
		/// </summary>
		public void ProcessOEResponse(MultiflexRelayOutput relay, string response)
		{
		relay.TimedEvents.Clear();

		
		try
		{
			string[] firstLines = null;
			string[] responseLine = null;
			
			// break the return string up into individual lines
			firstLines = Regex.Split(response, "\r\n");
			
			if (firstLines.Length > 1)
			{
				for (int i = 1; i < firstLines.Length; i++)
				{
					responseLine = Regex.Split(firstLines[i], ",");
					if (responseLine.Length > 1)
					{
						TimedEvent timedEvent = new TimedEvent();
						timedEvent.ParentRelay = relay;
						
						// get the event id
						timedEvent.EventID = Convert.ToInt32(responseLine[0]);
						// The start day is the field plus 1, so 0 becomes day 1. The start time is
						// placed on today's PC date using the hour and minute fields, and the
						// on-time is in minutes.
						timedEvent.StartDay = Convert.ToInt32(responseLine[1]) + 1;
						timedEvent.StartTime = new DateTime(System.DateTime.Now.Year, System.DateTime.Now.Month,
							System.DateTime.Now.Day, Convert.ToInt32(responseLine[2]), 
							Convert.ToInt32(responseLine[3]), 0);
						timedEvent.OnTime = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[4]));
	

						relay.TimedEvents.Add(timedEvent);
					}
				}
			}
		}
		catch (Exception ex)
		{
			MessageBox.Show("An error occurred processing a Timed Event for relay '" + relay.Name + "' [" +
				relay.Location.ToString() + "]" + "\r\n\r\n" + ex, "Timed Event Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
		}

		public void ProcessOFResponse(MultiflexRelayOutput relay, string response)
		{
			try
			{
				string[] firstLines = null;
				string[] responseLine = null;

				firstLines = Regex.Split(response, "\r\n");

				responseLine = Regex.Split(firstLines[1], ",");

				if (responseLine[2].Length > 0)
				{
					MultiflexMeterInput meter = (MultiflexMeterInput)inputs[responseLine[2][0]-65]; 
					relay.FeedVerify.VerifyMeter = meter;
				}

				if (responseLine[3].Length > 0)
				{
					MultiflexSensorInput sensor = (MultiflexSensorInput)inputs[responseLine[3][0]-65]; 
					relay.FeedVerify.InventoryLogSensor = sensor; ;
				}

				if (responseLine[4].Length > 0)
				{
					MultiflexSensorInput sensor = (MultiflexSensorInput)inputs[responseLine[4][0]-65]; 
					relay.FeedVerify.PPMLogSensor = sensor;
				}

				float number;
				// Single.TryParse leaves the fixed cycle unchanged when the text is not a number.
				if ((responseLine[6].Length > 0) && 
					(responseLine[5].ToString() == "F") &&
					(Single.TryParse(responseLine[6].ToString(), out number)))
					relay.FeedVerify.FixedCycle = number;

				if (responseLine[7].Length > 0)
				{
					int tempResult;
					// A numeric field 7 is a bleed relay, so 2 is list position 1; a letter is a
					// bleed meter found by subtracting 65.
					if (int.TryParse(responseLine[7].ToString(), out tempResult))
						relay.FeedVerify.BleedRelay = (MultiflexRelayOutput)outputs[tempResult-1];
					else
						relay.FeedVerify.BleedMeter = (MultiflexMeterInput)inputs[responseLine[7][0]-65];
				}
			}
			catch{};
		}

		public void ProcessOSResponse(MultiflexOutput output, string response)
		{
			string[] responseLine = null;

			MultiflexRelayOutput relayOutput = null;
			MultiflexCurrentLoopOutput currentLoopOutput = null;
			if ((int)output.Location <= 9)
				relayOutput = (MultiflexRelayOutput)output;
			else
				currentLoopOutput = (MultiflexCurrentLoopOutput)output;

			// break the return string up into individual lines
			string[] responseLines = Regex.Split(response, "\r\n");
			responseLine = Regex.Split(responseLines[1], ",");

			int location = Convert.ToInt32(responseLine[1]);
			output.Name = responseLine[2];
			switch (location)
			{
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				case 6:
				case 7:
				case 8:
				case 9:
				case 10:
					relayOutput.LogPeriod = TimeSpan.FromMinutes(Convert.ToDouble(responseLine[3]));
					switch(responseLine[4])
					{
						case "1":
							relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Daily;
							break;
						case "7":
							relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Weekly;
							break;
						case "28":
							relayOutput.EventCycle = MultiflexRelayOutput.EventCycleTypes.Monthly;
							break;
					}
					break;
				case 11:
				case 12:
				case 13:
				case 14:
				case 15:
				case 16:
				case 17:
				case 18:
					currentLoopOutput.LoopOffsetTrim = Convert.ToSingle(responseLine[3]);
					currentLoopOutput.LoopSpanTrim = Convert.ToSingle(responseLine[4]); 
					break;
			}
		}

		public void ProcessOVResponse(MultiflexRelayOutput relay, string response)
		{
			try
			{
				string[] firstLines = null;
				string[] responseLine = null;

				firstLines = Regex.Split(response, "\r\n");

				responseLine = Regex.Split(firstLines[1], ",");

				if (responseLine[2].Length > 0)
					relay.VariableCycles.LowRange = Convert.ToSingle(responseLine[2]);

				if (responseLine[3].Length > 0)
					relay.VariableCycles.LowCycles = Convert.ToSingle(responseLine[3]);
				
				if (responseLine[4].Length > 0)
					relay.VariableCycles.MediumRange = Convert.ToSingle(responseLine[4]);

				if (responseLine[5].Length > 0)
					relay.VariableCycles.MediumCycles = Convert.ToSingle(responseLine[5]);

				if (responseLine[6].Length > 0)
					relay.VariableCycles.HighRange = Convert.ToSingle(responseLine[6]);

				if (responseLine[7].Length > 0)
					relay.VariableCycles.HighCycles = Convert.ToSingle(responseLine[7]);

				if (responseLine[8].Length > 0)
					relay.VariableCycles.MaximumConductivity = Convert.ToSingle(responseLine[8]); 
			}
			catch{};
		}
		
		#endregion

		#region Public Relay Output Methods

		/// <summary>
		/// Sends OD with the 1-based relay number and a minute count, then after half a second
		/// polls CS so the model shows the relay's new state.
		/// </summary>
		public void PrimeRelayOutput(MultiflexRelayOutput relay, int minutes)
		{
			ArrayList fields = new ArrayList();

			fields.Clear();
			fields.Add((int)relay.Location + 1);
			fields.Add(minutes);
		
			string response = SendCommandAndWaitForResponse(CommandType.OutputDiagnostic, fields);

			// on/off returned from above?  Sleep and push comm. update
			System.Threading.Thread.Sleep(500);

			// CS refresh after the pause; the reply updates every reported IO, not only this
			// relay.
			response = SendCommandAndWaitForResponse(CommandType.CommunicationsStreaming);
			ProcessCSResponse(response);
		}
		#endregion

		#region Public Analog Sensor Methods

		/// <summary>
		/// Calibrates a sensor to a known value with IL. A 4-20 mA input first gets a separate IL
		/// with 1 in the seventh field, filling IL's seven-field entry. The calibration line is the
		/// location and the value, plus two empties and 1 when overrideFailure is set. Any reply
		/// matching one of the three patterns counts as success.
		/// </summary>
		public bool CalibrateAnalogSensor(MultiflexSensorInput input, float realValue, bool overrideFailure)
		{
			Regex calibratedCheck = new Regex("Calibrated");
			Regex overrideCheck = new Regex("Override");
			// alibrated matches both Calibrated and calibrated anywhere inside a longer text.
			Regex calibrationFailCheck = new Regex("alibrated");

			bool response = false;
			string calibrateResponse = "";

			ArrayList fields = new ArrayList();
			if (input.SensorType == SensorType.Input420mA)
			{
				fields.Add(input.Location);
				fields.Add("");
				fields.Add("");
				fields.Add("");
				fields.Add("");
				fields.Add("");
				fields.Add("1");
				this.SendCommandAndWaitForResponse(CommandType.InputLevelCalibrate, fields);
				fields.Clear();
			}

			fields.Add(input.Location);
			fields.Add(realValue);
			if (overrideFailure)
			{ 
				fields.Add("");
				fields.Add("");
				fields.Add("1");
			}

			calibrateResponse = this.SendCommandAndWaitForResponse(CommandType.InputLevelCalibrate, fields);

			if (calibratedCheck.IsMatch(calibrateResponse) || overrideCheck.IsMatch(calibrateResponse) || calibrationFailCheck.IsMatch(calibrateResponse))
				response = true;

			return response;
		}

		/// <summary>
		/// Sends IL with the location, two empties and 1 in the fourth field, padded with three
		/// empties to IL's seven. Success is a reply containing Input, one whitespace character and
		/// reset.
		/// </summary>
		public bool CalibrateAnalogSensor(MultiflexSensorInput input, bool resetToFactoryDefault)
		{
			Regex calibratedCheck = new Regex("Input\\sreset");
			bool response = false;
			string calibrateResponse = "";

			ArrayList fields = new ArrayList();
			fields.Add(input.Location);
			fields.Add("");
			fields.Add("");
			fields.Add("1");

			calibrateResponse = SendCommandAndWaitForResponse(CommandType.InputLevelCalibrate, fields);

			if (calibratedCheck.IsMatch(calibrateResponse))
				response = true;

			return response;
		}

		/// <summary>
		/// Sends ID to each input whose exact type is MultiflexSensorInput, one at a time, without
		/// the timing check DownloadIOConfiguration makes through CanISafelySendID.
		/// </summary>
		public void DownloadSensorType()
		{
			ArrayList fields = new ArrayList(); 

			// initialize all sensors
			for (int i = 0; i < inputs.Count; i++)
			{
				if (inputs[i].GetType() == typeof(MultiflexSensorInput))
				{
					fields.Clear();
					MultiflexSensorInput input = (MultiflexSensorInput)inputs[i];
					fields.Add(input.Location);

					string response = SendCommandAndWaitForResponse(CommandType.InputDiagnostic, fields);
					ProcessIDResponse(input, response);
				}
			}
		}

		/// <summary>
		/// Any exception, parse failures included, is shown in a message box, and fields set before
		/// it keep their new values.
		/// </summary>
		public void DownloadInputDiagnostics(MultiflexSensorInput input)
		{
			try
			{
				ArrayList fields = new ArrayList();
				fields.Add(input.Location);
		
				string response = SendCommandAndWaitForResponse(CommandType.InputDiagnostic, fields);
				ProcessIDResponse(input, response);
			}
			catch (Exception ex)
			{
				MessageBox.Show("An error occurred trying to download diagnostic information for input " + input.Name + ".\r\n\r\n" + ex.StackTrace, "Input Diagnostic Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
	
			}
		}

		#endregion

		#region Public Timed Events

		/// <summary>
		/// OE with D and the event id. The reply is not parsed, so the relay's TimedEvents list
		/// keeps the event until the next OE read.
		/// </summary>
		public void DeleteTimedEvent(TimedEvent timedEvent)
		{
			ArrayList fields = new ArrayList();
			fields.Add((int)timedEvent.ParentRelay.Location + 1);
			fields.Add(@"D");
			fields.Add(timedEvent.EventID);
					
			SendCommandAndWaitForResponse(CommandType.OutputEvents, fields);
		}

		/// <summary>
		/// OE with R for the relay; the local TimedEvents list is not cleared.
		/// </summary>
		public void DeleteAllTimedEvents(MultiflexRelayOutput relay)
		{
			ArrayList fields = new ArrayList();
			fields.Add((int)relay.Location + 1);
			fields.Add("R");
			
			SendCommandAndWaitForResponse(CommandType.OutputEvents, fields);
		}

		/// <summary>
		/// Any cycle other than daily or weekly is sent as 28. OS leaves name and log period empty,
		/// and the reply is parsed, so the name and log period it reports overwrite the model.
		/// </summary>
		public void SetRelayEventCycle(MultiflexRelayOutput relay, MultiflexRelayOutput.EventCycleTypes cycle)
		{
			string eventCycle;
			switch (cycle)
			{
				case MultiflexRelayOutput.EventCycleTypes.Daily:
					eventCycle = "1";
					break;
				case MultiflexRelayOutput.EventCycleTypes.Weekly:
					eventCycle = "7";
					break;
				default:
					eventCycle = "28";
					break;
			}

			string response;
			ArrayList fields = new ArrayList();

			fields = new ArrayList();
			fields.Add((int)relay.Location + 1);
			fields.Add("");
			fields.Add("");
			fields.Add(eventCycle);

			response = SendCommandAndWaitForResponse(CommandType.OutputSetup, fields);
			this.ProcessOSResponse(relay, response);
		}

		/// <summary>
		/// Edits an event that has a non-negative id, sending E, id, day, start as HH:mm, minutes
		/// and O. Otherwise it adds one, sending A, an empty id, the day, start, minutes and the
		/// frequency code A, W or O. ProcessOEResponse then parses the reply into the parent relay,
		/// and any exception is shown in a message box.
		/// </summary>
		public void SetTimedEvent(TimedEvent timedEvent)
		{
			try
			{
				string response;
				if (Functions.Functions.IsInteger(timedEvent.EventID.ToString()) && (timedEvent.EventID >= 0))
				{
					// edit time event
					ArrayList fields = new ArrayList();
					fields.Add((int)timedEvent.ParentRelay.Location + 1);
					fields.Add("E");
					fields.Add(timedEvent.EventID.ToString());
					fields.Add(timedEvent.StartDay.ToString());
					fields.Add(timedEvent.StartTime.ToString("HH:mm"));
					fields.Add(timedEvent.OnTime.TotalMinutes.ToString());
					fields.Add("O"); // set all fields
					response = SendCommandAndWaitForResponse(CommandType.OutputEvents, fields);
                    
				}
				else
				{
					// new time event
					ArrayList fields = new ArrayList();
					fields.Add((int)timedEvent.ParentRelay.Location + 1);
					fields.Add("A");
					fields.Add("");
					// A start day of 0 or less is sent as 1.
					fields.Add((timedEvent.StartDay <= 0) ? 1 : timedEvent.StartDay);
					fields.Add(timedEvent.StartTime.ToString("HH:mm"));
					fields.Add(timedEvent.OnTime.TotalMinutes.ToString());
					switch (timedEvent.EventFrequency)
					{
						case TimedEvent.TimedEventFrequency.Alternate:
							fields.Add(@"A");
							break;
						case TimedEvent.TimedEventFrequency.Every:
							fields.Add(@"W");
							break;
						default:
							fields.Add(@"O");
							break;
					}

					response = SendCommandAndWaitForResponse(CommandType.OutputEvents, fields);
				}
				this.ProcessOEResponse(timedEvent.ParentRelay, response);
			}
			catch (Exception ex)
			{
				MessageBox.Show("An error occurred setting the Timed Event.\r\n\r\n" + ex.ToString(), "Timed Event Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		#endregion
		/// <summary>
		/// The location is sent as its name. UpdateOutput calls this for each sensor whose type is
		/// Calculated Value or Unused.
		/// </summary>
		public void DownloadAndProcessIDCommand(MultiflexInput input)
		{
		string response;
		ArrayList fields = new ArrayList();
		fields.Add(input.Location.ToString());

		response = SendCommandAndWaitForResponse(CommandType.InputDiagnostic, fields);
		ProcessIDResponse(input, response);
		}
		#endregion
	}
}
