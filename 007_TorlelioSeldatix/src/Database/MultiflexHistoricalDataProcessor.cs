/*
 * Imports a controller's downloaded history, already read into a DataSet, into the database
 * through the DataAccessOleDbStyle wrapper. The public entry finds or creates the tblController
 * row by serial number, then drives a fixed pipeline over one working DataSet with tables
 * Controller, ControllerTest and TestData. The pipeline parses the file, splits each sensor
 * channel into Maximum, Minimum and Average tests, updates the controller, matches or inserts
 * tblTest rows, copies the test IDs onto the readings and inserts readings not yet stored. Relay
 * and frequency tests then get tblTestLimit links, and tests on channels absent from the file are
 * made inactive.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using dbWrapper;
using Torlelio.Seldatix.Forms;

namespace Torlelio.Seldatix.Database
{
    /// <summary>
    /// This class is used to parse the xml control history file from the Multiflex Controller.
    /// It will take the xml file and parse it into a database map.  It will then use the
    /// database map class to for the correct tables and data in the database.
    /// </summary>
    public class MultiflexHistoricalDataProcessor
    {
        /// <summary>
        /// Channel kinds. The numbers are the TypeID values kept on ControllerTest rows and written
        /// to tblTest.lTypeID, and the "cht" letter codes in FillTestTableWithRawData map onto the
        /// same numbers.
        /// </summary>
        private enum ChannelType
        {
            /// <summary>
            /// Only Contact has an explicit value and the rest count up from it, so WaterMeter is
            /// 2, Relay 3, Sensor 4 and Frequency 5; InsertTestIntoDatabase and
            /// UpdateTestInDatabase compare TypeID with the text "3", which is Relay.
            /// </summary>
            Contact = 1, WaterMeter, Relay, Sensor, Frequency
        }

        /// <summary>
        /// Holds the path given to the path-taking constructor; it stays null when the
        /// parameterless constructor is used.
        /// </summary>
        private string msAccessDatabasePath = null;
        private DataAccessOleDbStyle db = null;
        /// <summary>
        /// Progress window of the current step group. ProcessMultiflexHistoryFile shows one for the
        /// parsing steps, and InsertTestData replaces it with a second one for the reading inserts.
        /// </summary>
        frmProgress progress = null;
        
        /// <summary>
        /// This method strips off the bad hex data in the header
        /// of the control history file downloaded from the controller.
        /// <param name="historicalData">This is the raw string downloaded from the
        /// controller.
        /// </param>
        /// <returns>String</returns>
        /// </summary>
        public static string CleanXmlDataString(string historicalData)
        {
            // Any exception is swallowed and the string is returned as far as it was trimmed; a
            // null input makes IndexOf throw, so null comes back.
            try
            {
                string firstString = "<?xml";
                string secondString = "</controller_history_cnd>";
                // Everything before the XML declaration is dropped; when no declaration is found
                // the input is returned unchanged and no tail trimming is tried.
                int firstIndex = historicalData.IndexOf(firstString);
                if (firstIndex >= 0)
                {
                    historicalData = historicalData.Remove(0, firstIndex);

                    // secondIndex is the position just past the closing root tag, whose text is 25
                    // characters long. A missing tag gives IndexOf -1, so secondIndex is 24 and
                    // the guard skips the trim; a found tag lies after the declaration at index 0,
                    // so its end is always past 25.
                    int secondIndex = historicalData.IndexOf(secondString) + secondString.Length;
                    if (secondIndex > secondString.Length)
                    {
                        // Drops whatever follows the closing tag. For example, a 100-character
                        // string whose tag ends at position 90 loses its last 10 characters.
                        historicalData = historicalData.Remove(secondIndex, historicalData.Length - secondIndex);
                    }
                }
            }
            catch
            {
            }

            return historicalData;
        }

        /// <summary>
        /// This constructor is used to create an instance of the database and
        /// assign it to the local instance of the class
        /// <param name="msAccessDatabasePath">The dir path to the database.
        /// </param>
        /// </summary>
        public MultiflexHistoricalDataProcessor(string msAccessDatabasePath)
        {
            // Keeps the path and builds the wrapper for that database file; connections are opened
            // later by each step.
            this.msAccessDatabasePath = msAccessDatabasePath;

            db = new DataAccessOleDbStyle(this.msAccessDatabasePath);
        }
        public MultiflexHistoricalDataProcessor()
        {
            // Builds the wrapper with its parameterless constructor, leaving msAccessDatabasePath
            // null.
            db = new DataAccessOleDbStyle();
        }
        /// <summary>
        /// This is the main method to call if you want to process and insert the xml
        /// history file from the controller.  
        /// <param name="controllerID">This is the local database controllerID, which
        /// matches the serial number of the controller that downloaded the data.</param>
        /// <param name="historicalData">This is the result set from the controller
        ///  returns the dataset that was parsed into the database.</param>
        /// This method is used show a success window when the data is uploaded into the
        /// database.
        /// </summary>
        public void ProcessMultiflexHistoryFile(int controllerID, DataSet historicalData, bool showSuccessWindow)
        {
            // The first progress window counts the eight steps up to SetTestIDInTestData. Maximum
            // is 8 and there is one Increment after each step.
            progress = new frmProgress();
            progress.Minimum = 0;
            progress.Maximum = 8;
            progress.Title = "Download I/O Data";
            progress.Show();
            progress.Status = "Parsing raw data...";
            progress.Refresh();



            // Builds the empty working DataSet that every later step fills and passes along. Each
            // step returns it, or in CreateMaxMinAvgTests a copy, so the result is reassigned
            // after every call.
            DataSet controllerInfo = CreateControllerInfoDataSet();
            progress.Increment();
            progress.Refresh();
            // Fills the Controller row first, because the channel and reading rows read its
            // ControllerID and ObjectID from Controller.Rows[0].
            controllerInfo = FillControllerTableWithRawData(controllerID, historicalData, controllerInfo);
            progress.Increment();
            progress.Refresh();

            // Channels and readings are parsed before the max/min/avg split, since that split
            // reads the Channel and TypeID values set here.
            controllerInfo = FillTestTableWithRawData(historicalData, controllerInfo);
            progress.Increment();
            progress.Refresh();

            // From here on controllerInfo is the copy made by CreateMaxMinAvgTests, with original
            // sensor rows replaced by their Maximum, Minimum and Average tests.
            controllerInfo = CreateMaxMinAvgTests(controllerInfo);
            progress.Increment();
            progress.Refresh();

            // Writes the manufacturer, units and serial from the Controller row to tblController,
            // and reactivates the controller and its system.
            UpdateTblController(controllerInfo);
            progress.Increment();
            progress.Refresh();
            // The order matters from here. SyncTestID fills in existing tblTest IDs,
            // MoveControllerTestInfo inserts the tests still lacking one and updates the rest, and
            // only then does every ControllerTest row carry the TestID that SetTestIDInTestData
            // copies onto the readings.
            controllerInfo = SyncTestID(controllerInfo);
            progress.Increment();
            progress.Refresh();
            controllerInfo = MoveControllerTestInfo(controllerInfo);
            progress.Increment();
            progress.Refresh();
            controllerInfo = SetTestIDInTestData(controllerInfo);
            progress.Increment();

            // This window is closed before InsertTestData opens its own, which is sized to the
            // number of reading rows.
            progress.Close();

            // Inserts only readings whose test has no row yet at the same timestamp.
            controllerInfo = InsertTestData(controllerInfo);

            //Run Control Setpoint procedure to match tests with control setpoints
            foreach (DataRow testDataRow in controllerInfo.Tables["ControllerTest"].Rows)
            {
                // Only relay and frequency tests carry a control equation linking them to other
                // tests. TypeID is held as text, so it is converted before being compared with the
                // enum.
                if (Convert.ToInt16(testDataRow["TypeID"]) == (int)ChannelType.Relay || Convert.ToInt16(testDataRow["TypeID"]) == (int)ChannelType.Frequency)
                {
                    RunControlSetpointProcedure(testDataRow);
                }
            }

            // Runs after the inserts. Tests on every channel in this file end active, and this
            // controller's tests on other channels end inactive.
            InactivateUnusedTests(controllerInfo);
            if (showSuccessWindow)
            {
                // GetControllerPath builds the path shown in the message as system name,
                // backslash, controller name, for example "System 1\Pump".
                System.Windows.Forms.MessageBox.Show(
                    "Historical Data has been inserted into your local database successfully."
                        + "\r\nThe data has been inserted into " + GetControllerPath(controllerID),
                    "Historical Data Import",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Information);
            }
        }
        /// <summary>
        /// Holds the last path built by GetControllerPath.
        /// </summary>
        private string controllerPath = string.Empty;

        private void ShowSuccessDialog()
        {
        }


        /// <summary>
        /// This is the method to process and insert the xml
        /// history file from the controller.  It uses serial numbers
        /// and controller type to determine if the controller is already
        /// in the database.
        /// <param name="historicalData">This is the result set from the controller.</param>
        /// </summary>
        public void ProcessMultiflexHistoryFile(DataSet historicalData, bool showSuccessWindow)
        {
            // Any exception during the lookup or the import is shown in a message box with its
            // full text instead of being rethrown.
            try
            {
                //Use the serial number to see if the controller already exists in the database
                string controllerSerialNumber = historicalData.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString();
                string controllerName = historicalData.Tables["controller_history_cnd"].Rows[0]["c_m_n"].ToString();
                string systemName = historicalData.Tables["controller_history_cnd"].Rows[0]["c_n"].ToString();
                // Defaults to "0" when the file has no metric_units column. The column is searched
                // for by name, so files without it still import.
                string metricUnits = "0";
                try
                {
                    foreach (DataColumn dc in historicalData.Tables["controller_history_cnd"].Columns)
                    {
                        switch (dc.ColumnName)
                        {
                            case "metric_units":

                                metricUnits = historicalData.Tables["controller_history_cnd"].Rows[0]["metric_units"].ToString();

                                break;
                        }
                    }
                }
                catch (Exception e)
                {
                    // A failure while reading the units is reported, and the import goes on with
                    // the value read so far.
                    System.Windows.Forms.MessageBox.Show("An error occurred trying to parse the Units (Metric vs. US) for the controller." +
                    "\r\n" + e.ToString(),
                    "Data Parser Error",
                    System.Windows.Forms.MessageBoxButtons.OK);
                }

                // A file carrying this serial number is refused with a message, and nothing is
                // written to the database.
                if (controllerSerialNumber != "M00050005")
                {
                    // The serial is passed through CleanSqlString before being quoted into the
                    // query text.
                    string SQLString = "SELECT lControllerID FROM tblController WHERE sSerialNumber = '" +
                        this.db.CleanSqlString(controllerSerialNumber) + "'";

                    // A separate wrapper, built with the parameterless constructor, runs this one
                    // lookup.
                    DataAccessOleDbStyle db = new DataAccessOleDbStyle();
                    db.NewConnection();

                    DataSet controllerIDSet = db.QueryWithDataset(SQLString, "SerialNumber");
                    try
                    {
                        // The connection is closed right after the query. The DataSet already
                        // holds the rows, and each later step opens its own connection.
                        db.CloseConnection();

                        // -9999 marks "not found"; with several matching rows, the last row's ID
                        // wins.
                        int controllerID = -9999;
                        foreach (DataRow dr in controllerIDSet.Tables[0].Rows)
                        {
                            controllerID = Convert.ToInt32(dr["lControllerID"]);
                        }
                        // An existing controller is reused, so a second import with the same
                        // serial adds readings to it instead of creating another controller.
                        if (controllerID > 0)
                        {
                            ProcessMultiflexHistoryFile(controllerID, historicalData, true);
                        }
                        else
                        {
                            // When no controller matches, one is created and then imported into if
                            // CreateController returns a positive ID. A result of 0 or -9999 ends
                            // the call without an import or a message.
                            int newController = CreateController(controllerName, systemName, controllerSerialNumber
                                , metricUnits);
                            if (newController > 0)
                            {
                                ProcessMultiflexHistoryFile(newController, historicalData, true);
                            }
                        }
                    }
                    finally
                    {
                        // Disposes the lookup DataSet whether or not the import threw.
                        if (controllerIDSet != null)
                        {
                            controllerIDSet.Dispose();
                        }
                    }
                }
                else
                    System.Windows.Forms.MessageBox.Show("The Historical Data File contains an invalid Serial Number of 'M00050005'" +
                    "\r\nThis implies that the Multiflex Controller that generated the historical data file has an invalid Serial Number." +
                    "\r\n\r\nPlease contact Torlelio Instruments to correct this problem."
                    , "Historical Data Import"
                    , System.Windows.Forms.MessageBoxButtons.OK
                    , System.Windows.Forms.MessageBoxIcon.Hand);

            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.ToString());
            }

        }
        /// <summary>
        /// This method is used to return the systemID that is associated with a controllerID. If zero
        /// is returned, it is generally a sign that the controllerID is bad.
        /// <param name="controllerID">This is the controllerID that is used to locate the systemID.</param>
        /// Returns: int
        /// </summary>
        private int GetSystemID(int controllerID)
        {
            // 0 is the not-found result. It stays 0 when no row matches, when lSystemID is null or
            // not an integer, or when the query throws, and the connection is closed in every
            // case.
            int systemID = 0;
            try
            {
                this.db.NewConnection();
                string query = "SELECT lSystemID FROM tblController WHERE lControllerID = " + controllerID;
                using (DataSet dsSystem = this.db.QueryWithDataset(query, "tblSystem"))
                {
                    // One row is expected per controller ID; if more came back, the last one would
                    // win.
                    foreach (DataRow dr in dsSystem.Tables[0].Rows)
                    {
                        if (!Int32.TryParse(dr["lSystemID"].ToString(), out systemID))
                        {
                            systemID = 0;
                        }
                    }
                }
            }
            catch
            {
                systemID = 0;
            }
            finally
            {
                this.db.CloseConnection();
            }
            return systemID;

        }
        /// <summary>
        /// This method is used to get the systemID from the systemName, if it exists.  If zero
        /// is returned, it is generally a sign that the system does not exist in the database.
        /// <param name="systemName">This is the name of the system.</param>
        /// Returns: int
        /// </summary>
        private int GetSystemID(string systemName)
        {
            int systemID = 0;
            try
            {
                // The name is trimmed before the lookup. Only top-level systems, those with no
                // parent, are matched, so a child system with the same name is never returned.
                systemName = systemName.Trim();
                this.db.NewConnection();
                string query = "SELECT lSystemID FROM tblSystem WHERE sSystemName = '" + this.db.CleanSqlString(systemName) + "' AND lParentSystemID IS NULL";
                using (DataSet dsSystem = this.db.QueryWithDataset(query, "tblSystem"))
                {
                    foreach (DataRow dr in dsSystem.Tables[0].Rows)
                    {
                        if (!Int32.TryParse(dr["lSystemID"].ToString(), out systemID))
                        {
                            systemID = 0;
                        }
                    }
                }
            }
            catch
            {
                systemID = 0;
            }
            finally
            {
                this.db.CloseConnection();
            }
            return systemID;
        }

        /// <summary>
        /// This method is used to get the get a unique controller name if the controller name
        /// received from the uploaded controller history file is found to already exist.
        /// <param name="controllerName">This is the duplicate controller name</param>
        /// <param name="systemID">This is the systemID</param>
        /// Returns: string
        /// </summary>
        private string GetUniqueControllerName(string controllerName, int systemID)
        {
            try
            {

                // Names only have to be unique within one system; the same name under another
                // systemID is allowed.
                string SQLString = "SELECT sControllerName FROM tblController WHERE sControllerName = '" + db.CleanSqlString(controllerName) +
                "' AND lSystemID = " + systemID;
                
                    db.NewConnection();


                    using (DataSet controllerSet = db.QueryWithDataset(SQLString, "ControllerName"))
                    {
                        if (controllerSet.Tables[0].Rows.Count > 0)
                        {

                            string newControllerName = string.Empty;
                            string controllerNameAttempt = string.Empty;

                            int count = 1;
                            // Tries the name with 1, 2, 3 and so on appended until one is free.
                            // With "Pump" and "Pump1" taken, the result is "Pump2", and each
                            // attempt is one query on the open connection.
                            while (newControllerName.Length == 0)
                            {
                                controllerNameAttempt = controllerName + count.ToString();
                                SQLString = "SELECT sControllerName FROM tblController WHERE sControllerName = '" + db.CleanSqlString(controllerNameAttempt) +
                                "' AND lSystemID = " + systemID;
                                using (DataSet newNameSet = db.QueryWithDataset(SQLString, "Controller"))
                                {
                                    if (newNameSet.Tables[0].Rows.Count == 0)
                                    {
                                        newControllerName = controllerNameAttempt;
                                    }
                                }
                                count++;
                            }
                            controllerName = newControllerName;
                        }
                    }
                
            }
            catch
            {
                // On any exception, a random number from 0 to 98 is appended instead; for example,
                // "Pump" might become "Pump42".
                Random r = new Random();
                int randNum = r.Next(99);
                controllerName = controllerName + randNum.ToString();
            }
            finally
            {
                // The connection opened above is closed whether the name was found free, renamed
                // or the lookup failed.
                db.CloseConnection();
            }
            return controllerName;
        }
        /// <summary>
        /// This method is used to create a new controller in the database.
        /// <param name="systemName">This is the name of the system.</param>
        /// <param name="serialNumber">The serial number</param>
        /// <param name="metricunits">Boolean value that flags the units
        /// as metric or English</param>
        /// <param name="controllerName">The name of the controller to be created
        /// if none already exists</param>
        /// Returns: int
        /// </summary>
        private int CreateController(string systemName, string controllerName, string serialNumber, string metricunits)
        {
            // -9999 is returned when no object ID comes back, and 0 when any step throws.
            int controllerID = -9999;
            // The controller type comes from the serial prefix. "F…" is FlexNet, "A…" containing
            // "X" is Sentry, any other "A…" is Alert, and everything else is Multiflex. The Sentry
            // test comes before Alert because both start with "A": "A12X3" is Sentry and "A123" is
            // Alert.
            int controllerTypeID = (int)Utilities.ControllerTypes.Multiflex;
            if (serialNumber.StartsWith("F"))
            {
                controllerTypeID = (int)Utilities.ControllerTypes.FlexNet;
            }
            else if (serialNumber.StartsWith("A") && serialNumber.Contains("X"))
            {
                controllerTypeID = (int)Utilities.ControllerTypes.Sentry;
            }
            else if (serialNumber.StartsWith("A"))
            {
                controllerTypeID = (int)Utilities.ControllerTypes.Alert;
            }
            try
            {
                // Blank names get defaults. The system becomes "System 1", and the controller
                // takes its serial number, so serial "M1234" with no name gives a controller named
                // "M1234".
                if (systemName.Trim().Length <= 0)
                {
                    systemName = "System 1";
                }
                if (controllerName.Trim().Length <= 0)
                {
                    controllerName = serialNumber;
                }
                // Reuses a top-level system with that name; otherwise it inserts one and reads the
                // new ID with @@IDENTITY. That value is the last identity created on this
                // connection, so the read has to follow the insert on the same open connection.
                int systemID = GetSystemID(systemName);
                db.NewConnection();
                string SQLString = string.Empty;
                if (systemID <= 0)
                {
                    SQLString = "INSERT INTO tblSystem(sSystemName,bActive) VALUES('" + db.CleanSqlString(systemName) + "',TRUE)";
                    db.ExecuteNonQuery(SQLString);
                    SQLString = "SELECT @@IDENTITY AS newSystemID FROM tblSystem";
                    using (DataSet systemSet = db.QueryWithDataset(SQLString, "NewSystem"))
                    {
                        foreach (DataRow dr in systemSet.Tables[0].Rows)
                        {
                            systemID = Convert.ToInt32(dr["newSystemID"]);
                            break;
                        }
                    }
                }
                // Each controller first gets its own tblObject row. Its ID becomes lObjectID, and
                // readings later record it as AddedByObjectID through GetObjectID.
                SQLString = "INSERT INTO tblObject(lObjectTypeID) VALUES(2)";
                db.ExecuteNonQuery(SQLString);
                SQLString = "SELECT @@IDENTITY AS newObjectID FROM tblObject";
                using (DataSet objectIDSet = db.QueryWithDataset(SQLString, "NewObject"))
                {
                    int objectID = -9999;
                    foreach (DataRow dr in objectIDSet.Tables[0].Rows)
                    {
                        objectID = Convert.ToInt32(dr["newObjectID"]);
                        break;
                    }
                    // Makes the name unique within the chosen system before inserting the
                    // controller.
                    controllerName = GetUniqueControllerName(controllerName, systemID);

                    if (objectID > 0)
                    {
                        SQLString = "INSERT INTO tblController";
                        SQLString = SQLString + "(lObjectID,lSystemID,lControllerTypeID,sControllerName,sSerialNumber,bMetricUnits,bActive)";
                        SQLString = SQLString + " VALUES(" + objectID + ",";
                        SQLString = SQLString + systemID + ",";
                        SQLString = SQLString + controllerTypeID + ",";
                        SQLString = SQLString + "'" + db.CleanSqlString(controllerName) + "',";
                        SQLString = SQLString + "'" + db.CleanSqlString(serialNumber) + "',";
                        // ToSqlFlag turns the units flag into SQL text: "1" stays 1, "true"
                        // becomes TRUE, and blank or other text becomes 0.
                        SQLString = SQLString + ToSqlFlag(metricunits) + ",";
                        SQLString = SQLString + "TRUE);";
                        db.ExecuteNonQuery(SQLString);
                        // The new lControllerID is read with @@IDENTITY right after the insert and
                        // becomes the method's result.
                        SQLString = "SELECT @@IDENTITY AS newControllerID FROM tblController";
                        DataSet controllerIDSet = db.QueryWithDataset(SQLString, "NewController");
                        foreach (DataRow dr in controllerIDSet.Tables[0].Rows)
                        {
                            controllerID = Convert.ToInt32(dr["newControllerID"]);
                            break;
                        }
                    }
                }
            }
            catch
            {
                controllerID = 0;
            }
            finally
            {
                db.CloseConnection();
            }
            return controllerID;
        }

        /// <summary>
        /// This method is used to get the controller path for use when displaying
        /// the success window.
        /// <param name="controllerID">The controllerID</param>
        /// Returns: string
        /// </summary>
        private string GetControllerPath(int controllerID)
        {
            string controllerName = string.Empty;
            string systemName = string.Empty;
            string SQLString = string.Empty;

            // The RIGHT OUTER JOIN keeps the controller row even when its system row is missing.
            // The system part is then empty and the path comes out as "\Pump".
            SQLString = "SELECT S.sSystemName,C.sControllerName";
            SQLString = SQLString + " FROM tblSystem S RIGHT OUTER JOIN tblController C ON S.lSystemID = C.lSystemID";
            SQLString = SQLString + " WHERE C.lControllerID = " + controllerID;

            using (DataSet ds = db.QueryWithDataset(SQLString, "ControllerName"))
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    // Blank names leave their part empty rather than overwriting it; with no
                    // matching row at all, the result is just a backslash.
                    if (dr["sControllerName"].ToString().Length > 0)
                    {
                        controllerName = dr["sControllerName"].ToString();
                    }
                    if (dr["sSystemName"].ToString().Length > 0)
                    {
                        systemName = dr["sSystemName"].ToString();
                    }
                }
            }
            // Stores the path in controllerPath and returns it. System "System 1" with controller
            // "Pump" gives "System 1\Pump".
            return this.controllerPath = systemName + "\\" + controllerName;
        }

        /// <summary>
        /// This method is used to initialize the base datatables that the parser will
        /// use.
        /// Returns: DataSet</DataSet>
        /// </summary>
        private DataSet CreateControllerInfoDataSet()
        {
            // Columns.Add with only a name creates string columns, so every value in these tables
            // is held as text. That is why later steps compare through ToString and parse with
            // TryParse; for example, TypeID 4 is stored as "4".
            DataTable controller = new DataTable("Controller");
            controller.Columns.Add("ControllerID");
            controller.Columns.Add("ObjectID");
            controller.Columns.Add("ControllerName");
            controller.Columns.Add("ManufacturerName");
            controller.Columns.Add("SerialNumber");
            controller.Columns.Add("MetricUnits");

            // Holds one row per test: either a plain channel test or one of the Maximum, Minimum
            // and Average tests made from a sensor channel. MaxMinAvg tells them apart with "",
            // "max", "min" or "avg".
            DataTable controllerTest = new DataTable("ControllerTest");
            controllerTest.Columns.Add("Channel");
            controllerTest.Columns.Add("TestName");
            controllerTest.Columns.Add("ChannelType");
            controllerTest.Columns.Add("UOM");
            controllerTest.Columns.Add("UpperAlarm");
            controllerTest.Columns.Add("LowerAlarm");
            controllerTest.Columns.Add("TimePeriod");
            controllerTest.Columns.Add("UpperSetpoint");
            controllerTest.Columns.Add("LowerSetpoint");
            controllerTest.Columns.Add("ControllerID");
            controllerTest.Columns.Add("TypeID");
            controllerTest.Columns.Add("TestID");
            controllerTest.Columns.Add("MaxMinAvg");
            controllerTest.Columns.Add("ControlEquation");

            // Holds one row per reading in the file, tied to its channel. Sensor readings later
            // get three test IDs (TestID_Max, TestID_Min, TestID_Avg), and other readings get one
            // (TestID).
            DataTable testData = new DataTable("TestData");
            testData.Columns.Add("Channel");
            testData.Columns.Add("AddedByObjectID");
            testData.Columns.Add("TestData");
            testData.Columns.Add("TestData_Max");
            testData.Columns.Add("TestData_Min");
            testData.Columns.Add("TestData_Avg");
            testData.Columns.Add("TestData_Total");
            testData.Columns.Add("TestData_Sum");
            testData.Columns.Add("DateAdded");
            testData.Columns.Add("TestID");
            testData.Columns.Add("TestID_Max");
            testData.Columns.Add("TestID_Min");
            testData.Columns.Add("TestID_Avg");

            DataSet controllerInfoDataSet = new DataSet();
            controllerInfoDataSet.Tables.Add(controller);
            controllerInfoDataSet.Tables.Add(controllerTest);
            controllerInfoDataSet.Tables.Add(testData);
            return controllerInfoDataSet;
        }
        /// <summary>
        /// This method is used to parse the default controller information
        /// from the 'controller_history_cnd' into the working dataset.
        /// <param name="controllerID">This is the id of the controller.</param>
        /// <param name="rawDataSet">This is the result set from the controller</param>
        /// <param name="workingDataSet">This is the dataset that will be used to
        /// contain all the parsed information.</param>
        /// Returns: DataSet</DataSet>
        /// </summary>
        private DataSet FillControllerTableWithRawData(int controllerID, DataSet rawDataSet, DataSet workingDataSet)
        {
            // Reads the raw table at position 0; each of its rows becomes a Controller row, though
            // later steps read only Rows[0].
            foreach (DataRow rowController in rawDataSet.Tables[0].Rows)
            {
                DataRow controllerDataRow = workingDataSet.Tables["Controller"].NewRow();
                workingDataSet.Tables["Controller"].Rows.Add(controllerDataRow);
                controllerDataRow["ControllerID"] = controllerID;
                // ObjectID is read from tblController, so the controller row has to exist before
                // this step. Every reading is later stamped with this ID.
                controllerDataRow["ObjectID"] = GetObjectID(controllerID);
                foreach (DataColumn dc in rawDataSet.Tables[0].Columns)
                {
                    // Each field is accepted under either a long or a short column name, so both
                    // file layouts import the same way. Unknown columns are ignored, and missing
                    // ones leave DBNull.
                    switch (dc.ColumnName)
                    {
                        case "controller_manufacturer_name":
                        case "c_m_n":
                            controllerDataRow["ManufacturerName"] = rowController[dc.ColumnName];
                            break;
                        case "controller_id":
                        case "c_i":
                            controllerDataRow["SerialNumber"] = rowController[dc.ColumnName];
                            break;
                        case "controller_name":
                        case "c_n":
                            controllerDataRow["ControllerName"] = rowController[dc.ColumnName];
                            break;
                        case "metric_units":
                            controllerDataRow["MetricUnits"] = rowController[dc.ColumnName];
                            break;
                    }
                }
            }
            return workingDataSet;
        }

        /// <summary>
        /// This method is used to determine if the Io Location is a relay for the purposes of
        /// creating the controller table.
        /// <param name="s">This is the string that represents the IoLocation such as 'A'</param>
        /// Returns: bool</DataSet>
        /// </summary>
        private bool IsRelay(string s)
        {
            // Returns true only for a single digit "0" to "9". Inputs such as "10", "A" or "" give
            // false, so two-digit channels are never shifted by FillTestTableWithRawData.
            bool ioIsRelay = false;
            switch (s)
            {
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
                    ioIsRelay = true;
                    break;
            }
            return ioIsRelay;
        }

        /// <summary>
        /// This method is used to parse the default Test information
        /// from the 'test' into the working dataset. This is the information that is defined
        /// in the controller including test names and statistics for each report interval
        /// <param name="rawDataSet">This is the result set from the controller</param>
        /// <param name="workingDataSet">This is the dataset that will be used to
        /// contain all the parsed information.</param>
        /// Returns: DataSet</DataSet>
        /// </summary>
        private DataSet FillTestTableWithRawData(DataSet rawDataSet, DataSet workingDataSet)
        {
            // A serial that starts with "A" or "U" and contains "X" marks a Sentry controller, for
            // example "U5X1". If the table or column is missing, the flag stays false.
            bool isSentryController = false;
            try
            {
                if (rawDataSet.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString().StartsWith("A") ||
rawDataSet.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString().StartsWith("U"))
                {
                    if (rawDataSet.Tables["controller_history_cnd"].Rows[0]["c_i"].ToString().Contains("X"))
                    {
                        isSentryController = true;
                    }
                }
            }
            catch
            {
                isSentryController = false;
            }
            // Raw table 1 holds one row per channel, and raw table 2 holds the readings, linked to
            // their channel by the "ch_hd" relation.
            foreach (DataRow rowControllerTest in rawDataSet.Tables[1].Rows)
            {
                DataRow controllerTestDataRow = workingDataSet.Tables["ControllerTest"].NewRow();
                workingDataSet.Tables["ControllerTest"].Rows.Add(controllerTestDataRow);
                foreach (DataColumn dc in rawDataSet.Tables[1].Columns)
                {
                    switch (dc.ColumnName)
                    {
                        case "channel_id":
                        case "chi":
                            // Single-digit channels on non-Sentry controllers are shifted up by
                            // one, so raw "0" is stored as 1 and raw "9" as 10. Sentry channels
                            // keep their raw number.
                            if (IsRelay(rowControllerTest[dc.ColumnName].ToString()) && !isSentryController)
                            {
                                controllerTestDataRow["Channel"] = (Convert.ToInt32(rowControllerTest[dc.ColumnName]) + 1);
                            }
                            else
                            {
                                controllerTestDataRow["Channel"] = rowControllerTest[dc.ColumnName];
                            }
                            break;
                        case "channel_name":
                        case "chn":
                            controllerTestDataRow["TestName"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "channel_uom":
                        case "chu":
                            controllerTestDataRow["UOM"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "channel_upper_alarm":
                        case "chua":
                            controllerTestDataRow["UpperAlarm"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "channel_lower_alarm":
                        case "chla":
                            controllerTestDataRow["LowerAlarm"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "time_period":
                        case "t_p":
                            controllerTestDataRow["TimePeriod"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "channel_upper_setpoint":
                        case "chus":
                            controllerTestDataRow["UpperSetpoint"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "channel_lower_setpoint":
                        case "chls":
                            controllerTestDataRow["LowerSetpoint"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "cht":
                            controllerTestDataRow["ChannelType"] = rowControllerTest[dc.ColumnName];
                            break;
                        case "chc":
                            controllerTestDataRow["ControlEquation"] = rowControllerTest[dc.ColumnName];
                            break;
                    }
                    // These are set on every pass of the column loop, so they end the same
                    // whatever the column order. MaxMinAvg "" is the key SetTestIDInTestData later
                    // uses to find plain channel tests.
                    controllerTestDataRow["ControllerID"] = workingDataSet.Tables["Controller"].Rows[0]["ControllerID"];
                    controllerTestDataRow["MaxMinAvg"] = "";
                }
                // Channels are classed by their first character, case-sensitively: A–N are
                // sensors, digits are relays and O–Z are protection outputs.
                Regex nonSystems = new Regex("^[A-N]");
                Regex systems = new Regex("^[0-9]");
                Regex protectionOutputs = new Regex("^[O-Z]");


                // An explicit "cht" letter takes priority. S, M, C, R and F map onto Sensor 4,
                // WaterMeter 2, Contact 1, Relay 3 and Frequency 5, and any other letter gives 0.
                if (controllerTestDataRow["ChannelType"] != null && controllerTestDataRow["ChannelType"].ToString().Trim() != "")
                {
                    switch (controllerTestDataRow["ChannelType"].ToString())
                    {
                        case "S":
                            controllerTestDataRow["TypeID"] = 4;
                            break;
                        case "M":
                            controllerTestDataRow["TypeID"] = 2;
                            break;
                        case "C":
                            controllerTestDataRow["TypeID"] = 1;
                            break;
                        case "R":
                            controllerTestDataRow["TypeID"] = 3;
                            break;
                        case "F":
                            controllerTestDataRow["TypeID"] = 5;
                            break;
                        default:
                            controllerTestDataRow["TypeID"] = 0;
                            break;
                    }
                }
                else if (nonSystems.IsMatch(controllerTestDataRow["Channel"].ToString()))
                {
                    controllerTestDataRow["TypeID"] = (int)ChannelType.Sensor;
                }
                else if (systems.IsMatch(controllerTestDataRow["Channel"].ToString()))
                {
                    // Sentry channels 6 to 9 are Frequency inputs, and other digit channels are
                    // Relays. Sentry "7" is Frequency, while on a Multiflex a raw "7" has already
                    // become 8 and is a Relay. A channel such as "3a" fails TryParse, counts as 0
                    // and is a Relay.
                    int num;
                    if (!Int32.TryParse(controllerTestDataRow["Channel"].ToString(), out num))
                    {
                        num = 0;
                    }
                    if (isSentryController && (num > 5 && num < 10))
                    {
                        controllerTestDataRow["TypeID"] = (int)ChannelType.Frequency;
                    }
                    else
                    {
                        controllerTestDataRow["TypeID"] = (int)ChannelType.Relay;
                    }
                }
                else if (protectionOutputs.IsMatch(controllerTestDataRow["Channel"].ToString()))
                {
                    controllerTestDataRow["TypeID"] = (int)ChannelType.Contact;
                }
                else
                {
                    // Channels matching none of the classes, such as lowercase letters, get TypeID
                    // "0".
                    controllerTestDataRow["TypeID"] = "0";
                }
                try
                {
                    // Each reading row under this channel becomes a TestData row carrying the
                    // channel and the controller's ObjectID.
                    foreach (DataRow rowTest in rowControllerTest.GetChildRows(rawDataSet.Relations["ch_hd"]))
                    {
                        DataRow testDataRow = workingDataSet.Tables["TestData"].NewRow();
                        workingDataSet.Tables["TestData"].Rows.Add(testDataRow);
                        testDataRow["Channel"] = controllerTestDataRow["Channel"];
                        testDataRow["AddedByObjectID"] = workingDataSet.Tables["Controller"].Rows[0]["ObjectID"];
                        foreach (DataColumn dc in rawDataSet.Tables[2].Columns)
                        {
                            switch (dc.ColumnName)
                            {
                                case "maximum_value":
                                case "mv":
                                    testDataRow["TestData_Max"] = rowTest[dc.ColumnName];
                                    break;
                                case "average_value":
                                case "av":
                                    testDataRow["TestData_Avg"] = rowTest[dc.ColumnName];
                                    break;
                                case "minimum_value":
                                case "lv":
                                    testDataRow["TestData_Min"] = rowTest[dc.ColumnName];
                                    break;
                                case "total":
                                case "t":
                                    // A non-blank total on an O–Z channel turns its test into a
                                    // WaterMeter, overriding any type set above, including one
                                    // taken from "cht".
                                    switch (controllerTestDataRow["Channel"].ToString())
                                    {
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
                                            if (rowTest[dc.ColumnName].ToString().Trim().Length > 0)
                                            {
                                                controllerTestDataRow["TypeID"] = (int)ChannelType.WaterMeter;
                                            }
                                            break;
                                        default:
                                            break;
                                    }
                                    testDataRow["TestData_Total"] = rowTest[dc.ColumnName];
                                    break;
                                case "sum":
                                case "s":
                                    testDataRow["TestData_Sum"] = rowTest[dc.ColumnName];
                                    break;
                                case "date_time_stamp":
                                case "dt":
                                    testDataRow["DateAdded"] = rowTest[dc.ColumnName];
                                    break;
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // A failure while reading this channel's readings is written to the console.
                    // Rows already added stay, and the loop goes on with the next channel.
                    System.Console.WriteLine("Test Channel: " + controllerTestDataRow["Channel"] + "\r\n" + e.ToString());
                }
            }
            return workingDataSet;
        }

        /// <summary>
        /// This method is used to get the ObjectID from the database using the local
        /// controllerID.
        /// <param name="controllerID">This is the local controllerID.</param>
        /// Returns: int</DataSet>
        /// </summary>
        private int GetObjectID(int controllerID)
        {
            // Returns -9999 when no tblController row has this ID. The unboxing cast requires
            // lObjectID to come back as a 32-bit integer.
            db.NewConnection();
            string SQLString = "SELECT lObjectID FROM tblController WHERE lControllerID = " + controllerID;
            DataSet controllerSet = db.QueryWithDataset(SQLString, "ObjectID");
            db.CloseConnection();
            int objectID = -9999;
            foreach (DataRow dr in controllerSet.Tables[0].Rows)
            {
                objectID = (int)dr[0];
            }
            return objectID;
        }

        /// <summary>
        /// This method is used to create some necessary tests for use when inserting
        /// the test data.  It creates max, min, and avg for tests that are found
        /// to have min, max, and avg readings because we need to move the readings into
        /// different tests.
        /// <param name="workingDataSet">This is the working dataset.</param>
        ///  returns the dataset with new tests.
        /// Returns: DataSet</DataSet>
        /// </summary>
        private DataSet CreateMaxMinAvgTests(DataSet workingDataSet)
        {
            // Works on a copy of the working set and returns it, so the rows added and removed
            // here exist only in the result the caller reassigns.
            DataSet controllerInfoDataSet = new DataSet();
            controllerInfoDataSet = workingDataSet.Copy();

            //Add max, min, and average tests to the controller test datatable
            foreach (DataRow dr in workingDataSet.Tables["ControllerTest"].Rows)
            {
                Regex nonSystems = new Regex("^[A-N]");
                if (nonSystems.IsMatch(dr["Channel"].ToString()))
                {
                    for (int i = 1; i <= 3; i++)
                    {
                        DataRow newDr = controllerInfoDataSet.Tables["ControllerTest"].NewRow();
                        controllerInfoDataSet.Tables["ControllerTest"].Rows.Add(newDr);
                        newDr["Channel"] = dr["Channel"];
                        switch (i)
                        {
                            case 1:
                                newDr["TestName"] = dr["TestName"] + " Maximum";
                                newDr["MaxMinAvg"] = "max";
                                break;
                            case 2:
                                newDr["TestName"] = dr["TestName"] + " Minimum";
                                newDr["MaxMinAvg"] = "min";
                                break;
                            case 3:
                                newDr["TestName"] = dr["TestName"] + " Average";
                                newDr["MaxMinAvg"] = "avg";
                                break;
                        }
                        newDr["UOM"] = dr["UOM"];
                        newDr["UpperAlarm"] = dr["UpperAlarm"];
                        newDr["LowerAlarm"] = dr["LowerAlarm"];
                        newDr["TimePeriod"] = dr["TimePeriod"];
                        newDr["UpperSetpoint"] = dr["UpperSetpoint"];
                        newDr["LowerSetpoint"] = dr["LowerSetpoint"];
                        newDr["ControllerID"] = dr["ControllerID"];
                        newDr["TypeID"] = dr["TypeID"];
                    }
                }
            }

            //Start deleting the sensor tests that have no min, max, or average readings
            //in the testdata datatable
            Regex rgSensorTest = new Regex("^[A-N]");
            // Next, the original sensor rows, those whose MaxMinAvg is none of max, min or avg,
            // are removed. This leaves only the three derived rows per sensor channel.
            int IndexMax = controllerInfoDataSet.Tables["ControllerTest"].Rows.Count;
            int IndexControllerTest = 0;
            DataRow dataRow = controllerInfoDataSet.Tables["ControllerTest"].Rows[IndexControllerTest];
            do
            {
                dataRow = controllerInfoDataSet.Tables["ControllerTest"].Rows[IndexControllerTest];
                if (rgSensorTest.IsMatch(dataRow["Channel"].ToString()))
                {
                    if (dataRow["MaxMinAvg"].ToString() != "max" &
                     dataRow["MaxMinAvg"].ToString() != "min" &
                     dataRow["MaxMinAvg"].ToString() != "avg")
                    {
                        // These rows were added and never accepted, so Delete removes them from
                        // the collection at once. The count is re-read and the index is not
                        // advanced, so the row that slid into this slot is checked next. Example:
                        // [A, 1, A Max, A Min, A Avg] becomes [1, A Max, A Min, A Avg] with
                        // IndexMax 4, and index 0 then checks channel 1.
                        dataRow.Delete();
                        IndexMax = controllerInfoDataSet.Tables["ControllerTest"].Rows.Count;
                    }
                    else
                    {
                        IndexControllerTest++;
                    }
                }
                else
                {
                    IndexControllerTest++;
                }
            } while (IndexControllerTest < IndexMax);
            return controllerInfoDataSet;
        }

        /// <summary>
        /// This method is used to update info about the controller from the working dataset
        /// after it has been parsed.
        /// <param name="workingDataSet">This is the working dataset.</param>
        /// </summary>
        private void UpdateTblController(DataSet workingDataSet)
        {
            int controllerID;
            // Metric units parse from "true" or "false", or from a number, where any nonzero value
            // means metric, matching the number CreateController writes as given.
            if (Int32.TryParse(workingDataSet.Tables[0].Rows[0]["ControllerID"].ToString(), out controllerID))
            {
                try
                {
                    bool metricUnits;
                    if (!Boolean.TryParse(workingDataSet.Tables[0].Rows[0]["MetricUnits"].ToString(), out metricUnits))
                    {
                        metricUnits = ToSqlFlag(workingDataSet.Tables[0].Rows[0]["MetricUnits"].ToString()) != "0";
                    }

                    // The update also marks the controller active and not deleted, so a controller
                    // flagged as deleted comes back when its history is imported again.
                    // bMetricUnits is written as bool text, "True" or "False".
                    string SQLString = "UPDATE tblController";
                    SQLString = SQLString + " SET sManufacturer = '" + db.CleanSqlString(workingDataSet.Tables[0].Rows[0]["ManufacturerName"].ToString()) + "',";
                    SQLString = SQLString + " bMetricUnits = " + metricUnits + ",";
                    SQLString = SQLString + " bActive = TRUE ,";
                    SQLString = SQLString + " bDeleted = FALSE ,";
                    SQLString = SQLString + " sSerialNumber = '" + db.CleanSqlString(workingDataSet.Tables[0].Rows[0]["SerialNumber"].ToString()) + "'";
                    SQLString = SQLString + " WHERE lControllerID = " + workingDataSet.Tables[0].Rows[0]["ControllerID"];
                    db.NewConnection();
                    db.ExecuteNonQuery(SQLString);
                    // Reactivates and undeletes the controller's system as well, looked up by
                    // controller ID.
                    ActivateSystem(true, false, GetSystemID(controllerID));
                }
                catch (Exception e)
                {
                    System.Windows.Forms.MessageBox.Show(e.ToString());
                }
                finally
                {
                    db.CloseConnection();
                }
            }
        }

        /// <summary>
        /// This method is used to activate and delete a system.
        /// <param name="activateSystem">This boolean activates the system if set to true.</param>
        /// <param name="deleteSystem">This boolean deletes the system if set to true.</param>
        /// <param name="systemID">Indicates which system the activates/deletes should affect.</param>
        /// </summary>
        private void ActivateSystem(bool activateSystem, bool deleteSystem, int systemID)
        {
            try
            {
                // Sets both flags in one update; each bool is written as its text, "True" or
                // "False".
                string SQLString = "UPDATE tblSystem SET tblSystem.bActive = " + activateSystem + ", tblSystem.bDeleted = " + deleteSystem + " WHERE (((tblSystem.lSystemID)= " + systemID + "));";
                db.NewConnection();
                db.ExecuteNonQuery(SQLString);
            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.ToString());
            }
            finally
            {
                db.CloseConnection();
            }
        }

        /// <summary>
        /// This method is used to find a systemID in the database using the system name
        /// and then pass the results of that query to another method that activates
        /// and/or deletes a system.
        /// <param name="activateSystem">This boolean activates the system if set to true.</param>
        /// <param name="enableSystem">This boolean deletes the system if set to true.</param>
        /// <param name="systemName">Indicates which system the activates/deletes should affect.
        /// Passing a systemName will get the corresponding systemID.</param>
        /// </summary>
        private void ActivateSystem(bool activateSystem, bool enableSystem, string systemName)
        {
            try
            {
                // Matches by trimmed name across all systems, parents or children alike. If
                // several share the name, the last row's ID is used, and nothing is updated when
                // no positive ID is found.
                string SQLString = "SELECT lSystemID FROM tblSystem WHERE sSystemName = '" + this.db.CleanSqlString(systemName.Trim()) + "';";
                DataAccessOleDbStyle db = new DataAccessOleDbStyle();
                db.NewConnection();
                DataSet systemSet = db.QueryWithDataset(SQLString, "tblSystem");
                int systemID = 0;
                foreach (DataRow dr in systemSet.Tables["tblSystem"].Rows)
                {
                    if (!Int32.TryParse(dr["lSystemID"].ToString(), out systemID))
                    {
                        systemID = 0;
                    }
                }
                if (systemID > 0)
                {
                    ActivateSystem(activateSystem, enableSystem, systemID);
                }
            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.ToString());
            }
            finally
            {
                db.CloseConnection();
            }
        }
        /// <summary>
        /// This method is used to set to inactive all the tests that
        /// are no longer being recorded by a controller.
        /// <param name="controllerInfo">This is the working dataset.</param>
        /// </summary>
        private void InactivateUnusedTests(DataSet controllerInfo)
        {
            try
            {
                // Collects each distinct channel once as a quoted SQL literal. A sensor channel
                // appears in three rows but is added once, giving a list such as 'A','1','O'.
                ArrayList testList = new ArrayList();

                string ioLocation = string.Empty;

                foreach (DataRow dr in controllerInfo.Tables["ControllerTest"].Rows)
                {
                    ioLocation = "'" + db.CleanSqlString(dr["Channel"].ToString()) + "'";
                    if (!testList.Contains(ioLocation))
                    {
                        testList.Add(ioLocation);
                    }
                }
                string[] testArray = (string[])testList.ToArray(typeof(string));

                string values = String.Join(",", testArray);
                string SQLString = "UPDATE tblTest";
                SQLString = SQLString + " SET bActive = FALSE";
                // Uses the ControllerID of the first test row; every row carries the same value,
                // copied from the Controller table.
                SQLString = SQLString + " WHERE lControllerID = " + controllerInfo.Tables["ControllerTest"].Rows[0]["ControllerID"];
                SQLString = SQLString + " AND sChannel NOT IN (" + values + ")";
                string selectTests = "UPDATE tblTest SET bActive = TRUE WHERE lControllerID = " + controllerInfo.Tables["ControllerTest"].Rows[0]["ControllerID"] + ";";
                db.NewConnection();
                // First all of this controller's tests are made active, then those on channels
                // absent from the file are made inactive. Run the other way round, the second
                // update would reactivate everything.
                db.ExecuteNonQuery(selectTests);
                db.ExecuteNonQuery(SQLString);
                db.CloseConnection();
            }
            catch (Exception e)
            {
                // A failure here is only written to the console, so the import is still reported
                // as successful.
                Console.WriteLine(e.ToString());
            }
        }
        /// <summary>
        /// This method is used to insert new test into the tests datatable.
        /// <param name="testDR">This is the test datarow that is being inserted.</param>
        /// <returns>Datarow</returns>
        /// </summary>
        private DataRow InsertTestIntoDatabase(DataRow testDR)
        {
            // @@IDENTITY is read on the same connection right after the insert, so it returns the
            // new lTestID.
            string SQLString2 = "SELECT @@IDENTITY AS NewTestID FROM tblTest;";

            string SQLString = "";
            // Relay tests (TypeID "3") always get the unit "min"; other tests keep their trimmed
            // unit.
            string UOM = testDR["TypeID"].ToString() == "3" ? "min" : testDR["UOM"].ToString().Trim();

            SQLString = "INSERT INTO tblTest";
            SQLString = SQLString + " (sTestName,sChannel,sUOM,bActive,lTimePeriod,lControllerID,lTypeID,lHighAlarm,lLowAlarm)";
            SQLString = SQLString + " VALUES('" + db.CleanSqlString(testDR["TestName"].ToString().Trim()) + "'";
            SQLString = SQLString + ",'" + db.CleanSqlString(testDR["Channel"].ToString()) + "'";
            SQLString = SQLString + ",'" + db.CleanSqlString(UOM) + "'";
            SQLString = SQLString + ",TRUE";
            // The time period goes through ToSqlNumber, so "15" is written as 15, and blank or
            // non-numeric text as NULL.
            SQLString = SQLString + "," + ToSqlNumber(testDR["TimePeriod"].ToString());
            SQLString = SQLString + "," + testDR["ControllerID"];
            SQLString = SQLString + "," + testDR["TypeID"];
            decimal upperAlarm;
            // Alarms are parsed as invariant decimals and written back in invariant form. "12.5"
            // is written as 12.5, while "1,5", blank or non-numeric text becomes Null.
            if (testDR["UpperAlarm"].ToString().Length > 0 && Decimal.TryParse(testDR["UpperAlarm"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out upperAlarm) == true)
            {
                SQLString = SQLString + "," + upperAlarm.ToString(CultureInfo.InvariantCulture);
            }
            else
            {
                SQLString = SQLString + ",Null";
            }
            decimal lowerAlarm;
            if (testDR["LowerAlarm"].ToString().Length > 0 && Decimal.TryParse(testDR["LowerAlarm"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out lowerAlarm))
            {
                SQLString = SQLString + "," + lowerAlarm.ToString(CultureInfo.InvariantCulture);
            }
            else
            {
                SQLString = SQLString + ",Null";
            }
            SQLString = SQLString + ");";

            db.NewConnection();
            db.ExecuteNonQuery(SQLString);
            DataSet testSet = db.QueryWithDataset(SQLString2, "NewTestID");
            try
            {
                db.CloseConnection();
                foreach (DataRow dr in testSet.Tables[0].Rows)
                {
                    // The new ID is written back onto the ControllerTest row as text.
                    // SetTestIDInTestData and RunControlSetpointProcedure read this side effect,
                    // not the return value.
                    testDR["TestID"] = dr[0].ToString();
                    break;
                }
            }
            finally
            {
                if (testSet != null)
                {
                    testSet.Dispose();
                }
            }

            return testDR;
        }

        /// <summary>
        /// Links a relay or frequency test to every test on the one channel named in its control
        /// equation by writing tblTestLimit rows that carry this test's setpoints.
        /// </summary>
        private void RunControlSetpointProcedure(DataRow testDataRow)
        {
            if (Convert.ToInt16(testDataRow["TypeID"]) == (int)ChannelType.Relay || Convert.ToInt16(testDataRow["TypeID"]) == (int)ChannelType.Frequency)
            {
                // Only a one-character equation, a single channel such as "A", is handled; empty
                // or longer equations are skipped.
                if (testDataRow["ControlEquation"].ToString().Trim().Length == 1)
                {
                    int controllerID, controlTestID;
                    string ControlEquation = testDataRow["ControlEquation"].ToString().Trim();
                    
                    // Setpoints that do not parse as invariant floats fall back to 1 for the upper
                    // and 0 for the lower setpoint.
                    float upperSetpoint;
                    if (!float.TryParse(testDataRow["UpperSetpoint"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out upperSetpoint))
                    {
                        upperSetpoint = 1;
                    }

                    float lowerSetpoint;
                    if (!float.TryParse(testDataRow["LowerSetpoint"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out lowerSetpoint))
                    {
                        lowerSetpoint = 0;
                    }

                    // Needs the TestID set by the earlier steps; rows without a numeric TestID or
                    // ControllerID are skipped.
                    if (int.TryParse(testDataRow["TestID"].ToString(), out controlTestID))
                    {
                        if (int.TryParse(testDataRow["ControllerID"].ToString(), out controllerID))
                        {
                            // A sensor channel returns its Maximum, Minimum and Average tests, so
                            // a relay controlled by "A" gets three limit rows, one per test.
                            List<int> testIDs = GetTestID(controllerID, ControlEquation);

                            foreach (int SensorTestID in testIDs)
                            {
                                SetControlSetpoints(SensorTestID, controlTestID, upperSetpoint, lowerSetpoint);
                            }
                        }
                    }

                }
            }
        }

        /// <summary>
        /// This method is used to update an existing test into the tests datatable.
        /// <param name="testDR">This is the test datarow that is being updated.</param>
        /// <returns>Datarow</returns>
        /// </summary>
        private DataRow UpdateTestInDatabase(DataRow testDR)
        {
            string SQLString = "";
            // Relay tests get the unit "min", as on insert, so updating a test keeps the same unit
            // rule.
            string UOM = testDR["TypeID"].ToString() == "3" ? "min" : testDR["UOM"].ToString().Trim();

            SQLString = "UPDATE tblTest";
            SQLString = SQLString + " SET sTestName = '" + db.CleanSqlString(testDR["TestName"].ToString().Trim()) + "'";
            SQLString = SQLString + ",sChannel = '" + db.CleanSqlString(testDR["Channel"].ToString()) + "'";
            SQLString = SQLString + ",sUOM = '" + db.CleanSqlString(UOM) + "'";
            // The time period and both alarms follow the same rules as InsertTestIntoDatabase:
            // non-numeric text becomes NULL, and numbers are written in invariant form.
            SQLString = SQLString + ",lTimePeriod = " + ToSqlNumber(testDR["TimePeriod"].ToString());
            SQLString = SQLString + ",lTypeID = " + testDR["TypeID"];
            decimal upperAlarm;
            if (testDR["UpperAlarm"].ToString().Length > 0 && Decimal.TryParse(testDR["UpperAlarm"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out upperAlarm))
            {
                SQLString = SQLString + ",lHighAlarm = " + upperAlarm.ToString(CultureInfo.InvariantCulture);
            }
            else
            {
                SQLString = SQLString + ",lHighAlarm = Null";
            }
            decimal lowerAlarm;
            if (testDR["LowerAlarm"].ToString().Length > 0 && Decimal.TryParse(testDR["LowerAlarm"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out lowerAlarm))
            {
                SQLString = SQLString + ",lLowAlarm = " + lowerAlarm.ToString(CultureInfo.InvariantCulture);
            }
            else
            {
                SQLString = SQLString + ",lLowAlarm = Null";
            }
            SQLString = SQLString + ",bActive = TRUE";

            // The row is matched by its TestID only. lControllerID is not changed, and the test is
            // set active again.
            SQLString = SQLString + " WHERE lTestID = " + testDR["TestID"];

            db.NewConnection();
            db.ExecuteNonQuery(SQLString);
            db.CloseConnection();
            return testDR;
        }

        /// <summary>
        /// This method is used to move the tests from the controllerInfo dataset to
        /// the testInfo dataset.  It is at this level that we separate test names, test information, controller
        /// info, and test data.  We can then insert them in easily into the datbase.
        /// <param name="workingDataSet">This is the working set of data.</param>
        /// <returns>dataset</returns>
        /// </summary>
        private DataSet SyncTestID(DataSet workingDataSet)
        {
            // One connection stays open for all the lookups and is closed at the end.
            db.NewConnection();

            Regex rgSensorTest = new Regex("^[A-N]");

            foreach (DataRow dr in workingDataSet.Tables["ControllerTest"].Rows)
            {
                string SQLString;
                string TestName;

                if (rgSensorTest.IsMatch(dr["Channel"].ToString()))
                {
                    TestName = dr["TestName"].ToString();

                    // Sensor tests are matched by channel and by the end of the name, not the full
                    // name. "Boiler Temp Maximum" is looked up as LIKE '%Maximum', so a channel
                    // renamed on the controller still finds its existing tests.
                    if (TestName.EndsWith("Maximum"))
                    {
                        TestName = "Maximum";
                    }
                    else if (TestName.EndsWith("Minimum"))
                    {
                        TestName = "Minimum";
                    }
                    else if (TestName.EndsWith("Average"))
                    {
                        TestName = "Average";
                    }

                    SQLString = "SELECT lTestID";
                    SQLString = SQLString + " FROM tblTest";
                    SQLString = SQLString + " WHERE sChannel = '" + db.CleanSqlString(dr["Channel"].ToString()) + "'";
                    SQLString = SQLString + " AND lControllerID = " + dr["ControllerID"];
                    SQLString = SQLString + " AND sTestName LIKE '%" + db.CleanSqlString(TestName).ToString() + "';";
                }
                else
                {
                    // Other tests are matched by channel and controller alone.
                    SQLString = "SELECT lTestID";
                    SQLString = SQLString + " FROM tblTest";
                    SQLString = SQLString + " WHERE sChannel = '" + db.CleanSqlString(dr["Channel"].ToString()) + "'";
                    SQLString = SQLString + " AND lControllerID = " + dr["ControllerID"] + ";";
                }
                using (DataSet testIDDataSet = db.QueryWithDataset(SQLString, "TestID"))
                {

                    // With no match, TestID stays DBNull, which MoveControllerTestInfo treats as a
                    // new test; with several matches, the last one wins.
                    foreach (DataRow drTestID in testIDDataSet.Tables[0].Rows)
                    {
                        dr["TestID"] = (int)drTestID["lTestID"];
                    }
                }
            }
            db.CloseConnection();
            return workingDataSet;
        }
        /// <summary>
        /// This method is used to move the tests from the controllerInfo dataset to
        /// the testInfo dataset.  It is at this level that we separate test names, test information, controller
        /// info, and test data.  We can then insert them in easily into the datbase.
        /// <param name="workingDataSet">This is the working set of data.</param>
        /// <returns>dataset</returns>
        /// </summary>
        private DataSet MoveControllerTestInfo(DataSet workingDataSet)
        {
            foreach (DataRow dr in workingDataSet.Tables["ControllerTest"].Rows)
            {
                // New rows start with DBNull in every column, so a row that SyncTestID found no ID
                // for is inserted, and every other row is updated.
                if (dr["TestID"] is DBNull)
                {
                    InsertTestIntoDatabase(dr);
                }
                else
                {
                    UpdateTestInDatabase(dr);
                }
            }
            return workingDataSet;
        }
        /// <summary>
        /// This method is used to move the testIDs to the test data datatable from
        /// the test datatable.
        /// <param name="workingDataSet">This is the working set of data.</param>
        /// <returns>dataset</returns>
        /// </summary>
        private DataSet SetTestIDInTestData(DataSet workingDataSet)
        {
            Regex rgSensorTest = new Regex("^[A-N]");
            foreach (DataRow dr in workingDataSet.Tables["TestData"].Rows)
            {
                // Channel plus MaxMinAvg is made the primary key of ControllerTest so that
                // Rows.Find can look tests up. Setting the key throws if two tests share the same
                // pair.
                DataColumn[] findPK = new DataColumn[2];
                findPK[0] = workingDataSet.Tables["ControllerTest"].Columns["Channel"];
                findPK[1] = workingDataSet.Tables["ControllerTest"].Columns["MaxMinAvg"];

                workingDataSet.Tables["ControllerTest"].PrimaryKey = findPK;
                object[] values = new object[2];
                // A sensor reading gets the IDs of its channel's max, min and avg tests. For
                // example, a reading on "B" takes TestID_Max from the row keyed ("B","max").
                if (rgSensorTest.IsMatch(dr["Channel"].ToString()))
                {
                    values[0] = dr["Channel"];
                    values[1] = "max";
                    DataRow findDR = workingDataSet.Tables["ControllerTest"].Rows.Find(values);
                    dr["TestID_Max"] = findDR["TestID"];
                    values[1] = "min";
                    findDR = workingDataSet.Tables["ControllerTest"].Rows.Find(values);
                    dr["TestID_Min"] = findDR["TestID"];
                    values[1] = "avg";
                    findDR = workingDataSet.Tables["ControllerTest"].Rows.Find(values);
                    dr["TestID_Avg"] = findDR["TestID"];
                }
                else
                {
                    // Other readings find their single test under the key (channel, "").
                    values[0] = dr["Channel"];
                    values[1] = "";
                    DataRow findDR = workingDataSet.Tables["ControllerTest"].Rows.Find(values);
                    dr["TestID"] = findDR["TestID"];
                }
            }
            return workingDataSet;
        }
        /// <summary>
        /// This method is used to insert the test data into the tbltestdata table.
        /// <param name="workingDataSet">This is the working set of data.</param>
        /// <returns>dataset</returns>
        /// </summary>
        private DataSet InsertTestData(DataSet workingDataSet)
        {
            // A second progress window advances once per reading row.
            progress = new frmProgress();
            progress.Minimum = 0;
            progress.Maximum = workingDataSet.Tables["TestData"].Rows.Count;
            progress.Title = "Download I/O Data";
            progress.Status = "Importing data into database...";
            progress.Show();
            progress.Refresh();
            // The connection stays open for every check and insert and is closed after the loop.
            db.NewConnection();

            Regex rgSensorTest = new Regex("^[A-N]");
            string SQLString;
            int duplicateTestID = 0;
            bool isDuplicate = false;

            foreach (DataRow dr in workingDataSet.Tables["TestData"].Rows)
            {
                if (rgSensorTest.IsMatch(dr["Channel"].ToString()))
                {
                    string testDataMax;
                    // Values of 1 to 14 characters after trimming go through ToSqlNumber. Blank
                    // values and those of 15 or more characters become NULL, so "123456789012345"
                    // is written as NULL.
                    if (dr["TestData_Max"].ToString().Trim().Length > 0 && dr["TestData_Max"].ToString().Trim().Length < 15)
                    {
                        testDataMax = ToSqlNumber(dr["TestData_Max"].ToString());
                    }
                    else
                    {
                        testDataMax = "NULL";
                    }
                    SQLString = "INSERT INTO tblTestData";
                    SQLString = SQLString + "(lTestID,lAddedByObjectID,lTestData,dtAdded)";
                    SQLString = SQLString + " VALUES(";
                    SQLString = SQLString + dr["TestID_Max"];
                    SQLString = SQLString + "," + dr["AddedByObjectID"];
                    SQLString = SQLString + "," + testDataMax;
                    SQLString = SQLString + "," + ToSqlDate(dr["DateAdded"]) + ");";

                    // The timestamp goes into this query through ToSqlDate, the same fixed
                    // invariant format used for the inserted value.
                    duplicateTestID = Convert.ToInt32(dr["TestID_Max"]);
                    isDuplicate = false;
                    string SQLStmt = "SELECT lTestDataID";
                    SQLStmt = SQLStmt + " FROM tblTestData";
                    SQLStmt = SQLStmt + " WHERE lTestID = " + duplicateTestID;
                    SQLStmt = SQLStmt + " AND dtAdded = " + ToSqlDate(dr["DateAdded"]) + ";";

                    // The duplicate check looks only at the Maximum test. If that test already has
                    // a row at this timestamp, the Minimum and Average rows for the same reading
                    // are skipped too, so re-importing an overlapping file adds nothing twice.
                    using (DataSet testIDSet = db.QueryWithDataset(SQLStmt, "duplicateTestID"))
                    {
                        if (testIDSet.Tables[0].Rows.Count > 0)
                        {
                            isDuplicate = true;
                        }
                        if (!isDuplicate)
                        {
                            // Max is inserted first, then Min and Avg, each with the same
                            // timestamp and object ID, on the same open connection.
                            db.ExecuteNonQuery(SQLString);

                            string testDataMin;
                            if (dr["TestData_Min"].ToString().Trim().Length > 0 && dr["TestData_Min"].ToString().Trim().Length < 15)
                            {
                                testDataMin = ToSqlNumber(dr["TestData_Min"].ToString());
                            }
                            else
                            {
                                testDataMin = "NULL";
                            }
                            string testDataAvg;
                            if (dr["TestData_Avg"].ToString().Trim().Length > 0 && dr["TestData_Avg"].ToString().Trim().Length < 15)
                            {
                                testDataAvg = ToSqlNumber(dr["TestData_Avg"].ToString());
                            }
                            else
                            {
                                testDataAvg = "NULL";
                            }
                            SQLString = "INSERT INTO tblTestData";
                            SQLString = SQLString + "(lTestID,lAddedByObjectID,lTestData,dtAdded)";
                            SQLString = SQLString + " VALUES(";
                            SQLString = SQLString + dr["TestID_Min"];
                            SQLString = SQLString + "," + dr["AddedByObjectID"];
                            SQLString = SQLString + "," + testDataMin;
                            SQLString = SQLString + "," + ToSqlDate(dr["DateAdded"]) + ");";
                            duplicateTestID = Convert.ToInt32(dr["TestID_Min"]);
                            db.ExecuteNonQuery(SQLString);

                            SQLString = "INSERT INTO tblTestData";
                            SQLString = SQLString + "(lTestID,lAddedByObjectID,lTestData,dtAdded)";
                            SQLString = SQLString + " VALUES(";
                            SQLString = SQLString + dr["TestID_Avg"];
                            SQLString = SQLString + "," + dr["AddedByObjectID"];
                            SQLString = SQLString + "," + testDataAvg;
                            SQLString = SQLString + "," + ToSqlDate(dr["DateAdded"]) + ");";
                            duplicateTestID = Convert.ToInt32(dr["TestID_Avg"]);
                            db.ExecuteNonQuery(SQLString);
                        }
                    }
                }
                else
                {
                    string testDataSum;
                    // Non-sensor channels store their Sum, not Total, as the reading. Sum is
                    // parsed as a float in the invariant culture, and its invariant text form is
                    // written into the SQL.
                    if (dr["TestData_Sum"].ToString().Trim().Length > 0 && dr["TestData_Sum"].ToString().Trim().Length < 15)
                    {
                        float tempNum;
                        if (float.TryParse(dr["TestData_Sum"].ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out tempNum))
                        {
                            testDataSum = tempNum.ToString(CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            testDataSum = "NULL";
                        }
                    }
                    else
                    {
                        testDataSum = "NULL";
                    }
                    SQLString = "INSERT INTO tblTestData";
                    SQLString = SQLString + "(lTestID,lAddedByObjectID,lTestData,dtAdded)";
                    SQLString = SQLString + " VALUES(";
                    SQLString = SQLString + dr["TestID"];
                    SQLString = SQLString + "," + dr["AddedByObjectID"];
                    SQLString = SQLString + "," + testDataSum;
                    SQLString = SQLString + "," + ToSqlDate(dr["DateAdded"]) + ");";

                    // Non-sensor readings are skipped when their test already has a row at the
                    // same timestamp.
                    duplicateTestID = Convert.ToInt32(dr["TestID"]);
                    isDuplicate = false;
                    string SQLStmt = "SELECT lTestDataID";
                    SQLStmt = SQLStmt + " FROM tblTestData";
                    SQLStmt = SQLStmt + " WHERE lTestID = " + duplicateTestID;
                    SQLStmt = SQLStmt + " AND dtAdded = " + ToSqlDate(dr["DateAdded"]) + ";";

                    using (DataSet testIDSet = db.QueryWithDataset(SQLStmt, "duplicateTestID"))
                    {
                        if (testIDSet.Tables[0].Rows.Count > 0)
                        {
                            isDuplicate = true;
                        }
                    }
                    if (!isDuplicate)
                    {
                        db.ExecuteNonQuery(SQLString);
                    }
                }
                // Advances once per reading row, whether it was inserted or skipped.
                progress.Increment();

            }
            progress.Close();
            db.CloseConnection();
            return workingDataSet;
        }

        /// <summary>
        /// Parses the trimmed text as an invariant decimal and returns its invariant text, or
        /// "NULL". The Float style allows a sign, a decimal point and an exponent but no thousands
        /// separator: "1e3" gives "1000", "-2.5" gives "-2.5", and "1,5" or "" give "NULL".
        /// </summary>
        private static string ToSqlNumber(string text)
        {
            decimal number;
            if (Decimal.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out number))
            {
                return number.ToString(CultureInfo.InvariantCulture);
            }
            return "NULL";
        }

        /// <summary>
        /// Parses the value with the current culture's date rules and writes it as an Access #…#
        /// literal in the fixed yyyy-MM-dd HH:mm:ss form, so the SQL text does not depend on
        /// locale. An empty or unparsable value throws FormatException.
        /// </summary>
        private static string ToSqlDate(object value)
        {
            DateTime date = Convert.ToDateTime(value.ToString());
            return "#" + date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "#";
        }

        /// <summary>
        /// Returns an integer's invariant text ("01" gives "1", " -2 " gives "-2"), TRUE or FALSE
        /// for "true" or "false" in any case, and "0" for null, blank or any other text.
        /// </summary>
        private static string ToSqlFlag(string value)
        {
            string text = (value ?? string.Empty).Trim();
            long number;
            if (Int64.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out number))
            {
                return number.ToString(CultureInfo.InvariantCulture);
            }
            bool flag;
            if (Boolean.TryParse(text, out flag))
            {
                return flag ? "TRUE" : "FALSE";
            }
            return "0";
        }
        /// <summary>
        /// Used to search for tests that have a controltestID matching the given Ioloactino
        /// </summary>
        /// <param name="controllerID"></param>
        /// <param name="ioLocation"></param>
        /// <returns>List of int of testIDs</returns>
        private List<int> GetTestID(int controllerID, string ioLocation)
        {
            // Returns every test of this controller on the given channel, or an empty list when
            // there are none; IDs that do not parse as int are left out.
            List<int> testIDList = new List<int>();

            int tempNum;
            string SQLStmt = "SELECT lTestID FROM tblTest WHERE lControllerID = " + controllerID + " AND sChannel = '" + db.CleanSqlString(ioLocation) + "';";
            using (DataSet testSet = db.QueryWithDataset(SQLStmt, "Tests"))
            {
                foreach (DataRow dr in testSet.Tables[0].Rows)
                {
                    if (int.TryParse(dr["lTestID"].ToString(), out tempNum))
                    {
                        testIDList.Add(tempNum);
                    }
                }
            }

            return testIDList;
        }

        private bool ControlSetpointExists(int controlTestID, int sensorTestID)
        {
            bool setpointExists = false;


            string SQLString = "SELECT lTestLimitID";
            SQLString = SQLString + " FROM tblTestLimit WHERE lTestID = " + sensorTestID + " AND lControlTestID = " + controlTestID + ";";

            db.NewConnection();
            // The connection is closed inside the using block. The filled DataSet already holds
            // the rows, so counting them afterwards needs no connection.
            using (DataSet setpointSet = db.QueryWithDataset(SQLString, "ControlSetpoint"))
            {
                db.CloseConnection();
                // True when a limit row already links this sensor test to this control test.
                setpointExists = setpointSet.Tables[0].Rows.Count > 0 ? true : false;
            }

            return setpointExists;
        }

        private void SetControlSetpoints(int sensorTestID, int controlTestID, float upperSetpoint, float lowerSetpoint)
        {
            string SQLString = string.Empty;
            // An existing link is updated with the new limits, a fresh dtChanged and bActive TRUE;
            // otherwise a new active row is inserted with dtAdded set to the current local time.
            if (ControlSetpointExists(controlTestID, sensorTestID))
            {
                SQLString = "UPDATE tblTestLimit";
                SQLString = SQLString + " SET lUpperLimit = " + upperSetpoint.ToString(CultureInfo.InvariantCulture) + ",";
                SQLString = SQLString + " lLowerLimit = " + lowerSetpoint.ToString(CultureInfo.InvariantCulture) + ",";
                SQLString = SQLString + " lTestID = " + sensorTestID + ",";
                SQLString = SQLString + " lControlTestID = " + controlTestID + ",";
                // The timestamp is local time, written in the invariant culture.
                SQLString = SQLString + " dtChanged = #" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "#,";
                SQLString = SQLString + " bActive = TRUE";
                SQLString = SQLString + " WHERE lControlTestID = " + controlTestID + " AND lTestID = " + sensorTestID + ";";
            }
            else
            {
                SQLString = "INSERT INTO tblTestLimit";
                SQLString = SQLString + "(lUpperLimit,lLowerLimit,lTestID,dtAdded,bActive,lControlTestID)";
                SQLString = SQLString + " VALUES(";
                SQLString = SQLString + upperSetpoint.ToString(CultureInfo.InvariantCulture) + ",";
                SQLString = SQLString + lowerSetpoint.ToString(CultureInfo.InvariantCulture) + ",";
                SQLString = SQLString + sensorTestID + ",#" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "#,TRUE,";
                SQLString = SQLString + controlTestID;
                SQLString = SQLString + ");";
            }

            //Clear Out setpoints for controltest if sensortest's control test id has changed
            string deleteTestLimit = string.Empty;
            // The subquery picks every test whose channel differs from the current sensor test's
            // channel. Changing a relay's equation from "A" to "B" therefore deletes its limit
            // rows on A's tests while keeping those on B.
            deleteTestLimit = "DELETE *";
            deleteTestLimit = deleteTestLimit + " FROM tblTestLimit WHERE lControlTestID = " + controlTestID + " AND lTestID IN ";
            deleteTestLimit = deleteTestLimit + " (SELECT lTestID AS sensorID FROM tblTest WHERE sChannel NOT IN (SELECT sChannel FROM tblTest WHERE lTestID = " + sensorTestID + "));";


            db.NewConnection();
            // The upsert runs before the delete. The delete removes only rows on other channels,
            // so the row just written stays.
            db.ExecuteNonQuery(SQLString);
            db.ExecuteNonQuery(deleteTestLimit);
            db.CloseConnection();
        }
    }
}
