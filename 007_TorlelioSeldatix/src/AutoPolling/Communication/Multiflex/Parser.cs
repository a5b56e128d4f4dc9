using System;
using System.IO;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using System.Collections;
using System.Xml;

namespace Torlelio.Seldatix.AutoPolling.Communication.Multiflex {
    public class Parser {
        public Parser() {}

        public static DataSet ConvertHistoricalDataToDataSet(string historicalData) {
            // Initialize the return value
            DataSet returnValue = null;

            // Remove the xml schema
            historicalData = historicalData.Replace("</HistoricalDataSchema>", "");
            historicalData = historicalData.Replace("<HistoricalDataSchema xmlns=\"http://tempuri.org/HistoricalDataSchema.xsd\">", "<?xml version=\"1.0\"?>");

            // Parse the historical hex data characters that are moved along with xml data.
            try {
                string tag = "<?xml";
                string closingTag = "</controller_history_cnd>";
                // The last XML declaration is used, so any earlier declaration or hex noise before
                // it is dropped.
                int index = historicalData.LastIndexOf(tag);
                if (index >= 0) {
                    // Remove all information in front (mostly hex data)
                    historicalData = historicalData.Remove(0, index);

                    // Remove all information that appear at the end
                    int finalIndex = historicalData.IndexOf(closingTag) + closingTag.Length;
                    // If IndexOf finds no closing tag, finalIndex equals closingTag.Length - 1,
                    // and the tail is kept as it is.
                    if (finalIndex > closingTag.Length) {
                        historicalData = historicalData.Remove(finalIndex, historicalData.Length - finalIndex);
                    }

                    // Read the data as a string
                    StringReader reader = new StringReader(historicalData);
                    returnValue = new DataSet();

                    // Convert the data without resolving external entities
                    XmlReaderSettings settings = new XmlReaderSettings();
                    // DTDs are ignored and external entities are never resolved while the reply is
                    // read.
                    settings.DtdProcessing = DtdProcessing.Ignore;
                    settings.XmlResolver = null;
                    using (XmlReader xmlReader = XmlReader.Create(reader, settings)) {
                        returnValue.ReadXml(xmlReader);
                    }

                    // close up the stream
                    reader.Close();
                }
            } catch (Exception ex) {
                // Any parse failure comes back as a plain Exception that holds the original
                // exception's text, not its type.
                throw new Exception(ex.ToString());
            }

            // Send back the return value
            return returnValue;
        }

        /// <summary>
        /// Reads the whole file and parses it the same way as the string overload, so it returns
        /// null when no XML declaration is found.
        /// </summary>
        public static DataSet ConvertHistoricalDataToDataSet(FileInfo historicalDataFile) {
            // Initialize the return value
            DataSet returnValue = null;
            string data = string.Empty;

            StreamReader reader = historicalDataFile.OpenText();
            data = reader.ReadToEnd();
            reader.Close();

            returnValue = ConvertHistoricalDataToDataSet(data);

            // Send back the return value
            return returnValue;
        }


        public static string ConvertXmlToCsv(string xmlData) {
            //Regular expression that represents psig or Aqualog historical channel names.
            Regex historyChannelRegex = new Regex(@"^[a-nA-N]+$");

            //Regular expression that represents historical flow channel names.
            Regex historyFlowChannelRegex = new Regex(@"^[o-zO-Z]+$");

            //Regular expression that represents numeric channel names.
            Regex numberRegex = new Regex(@"^[0-9]+$");

            // Initialize stuff
            StringBuilder returnValue = new StringBuilder();
            DataSet ds = new DataSet();

            // Convert the data just read in as DataSet
            ds = Parser.ConvertHistoricalDataToDataSet(xmlData);

            // Loop through all the tables
            string controllerName = "Controller Name";
            // ds is null when the reply holds no XML declaration, so an empty string is returned in
            // that case.
            if (ds == null) {
                return returnValue.ToString();
            }
            foreach (DataTable dt in ds.Tables) {
                // Get the controller name if at the correct table
                if (dt.TableName == "controller_history_cnd"){
                    foreach(DataColumn dc in dt.Columns){
                        switch(dc.ColumnName){
                            // Row 0 is read as soon as a c_n column exists; an empty
                            // controller_history_cnd table throws here.
                            case "c_n":     controllerName = dt.Rows[0][dc.ColumnName].ToString();  break;
                        }
                    }
                }

                // Loop through all the rows in the child, channel tables
                foreach (DataRow dr in dt.Rows) {
                    // Default values for the data
                    string channelId = "?ID?";
                    // Placeholders stay in the line if the row has no chi or chn column.
                    string channelName = "?Test?";

                    // Loop through all the columns in the child, channel tables
                    foreach (DataColumn dc in dt.Columns) {
                        // Set values from history channel stuff
                        switch (dc.ColumnName) {
                            case "chi":     channelId = dr[dc.ColumnName].ToString();       break;
                            case "chn":     channelName = dr[dc.ColumnName].ToString();     break;
                        }
                    }


                    // Need to link up the parent table data (touch heads)
                    if (dt.TableName == "ch") {
                        // Loop through all the child rows
                        foreach (DataRow drChild in dr.GetChildRows(ds.Relations["ch_hd"])) {
                            // Default values for the data
                            string value = "?value?";
                            string timeStamp = "?date?";

                            // Loop through all the columns in the child, channel touch head tables
                            foreach (DataColumn dcChild in ds.Tables["hd"].Columns) {
                                switch (dcChild.ColumnName) {
                                    case "av":  // Actual value  
                                        // Channels whose id is letters a-n report av as the value;
                                        // ids o-z or all digits report s. Any other id keeps
                                        // "?value?" and is dropped by the numeric check below.
                                        if (historyChannelRegex.IsMatch(channelId)) {
                                            value = drChild[dcChild.ColumnName].ToString();
                                        }
                                        break;

                                    case "s":   // Status
                                        if (historyFlowChannelRegex.IsMatch(channelId) || numberRegex.IsMatch(channelId)) {
                                            value = drChild[dcChild.ColumnName].ToString();
                                        }
                                        break;
                                    case "dt":  // Date      
                                        timeStamp = drChild[dcChild.ColumnName].ToString();
                                        break;
                                }
                            }

                            // Because we want it in Excel format only print out valid dates/times
                            DateTime dateTime;
                            // Rows with an unparseable date or a non-numeric value are skipped
                            // entirely, e.g. "?value?".
                            if (DateTime.TryParse(timeStamp, out dateTime)) {
                                timeStamp = dateTime.ToString("dd-MMM-yyyy HH:mm:ss");
                                double doubleValue;
                                if (Double.TryParse(value, out doubleValue)) {
                                    // Output line format: "<controller> <id> <name>,dd-MMM-yyyy
                                    // HH:mm:ss,<value>".
                                    returnValue.Append(controllerName + " " + channelId + " " + channelName + "," + timeStamp + "," + value + "\r\n");
                                }
                            }
                        }
                    }

                }
            }

            return returnValue.ToString();
        }

        public static bool SaveResponseToDisk(string response, string directoryPath) {
            // Set a default return value
            bool isOK = true;

            try{
                // Clean new Aegis data
                response = Database.MultiflexHistoricalDataProcessor.CleanXmlDataString(response);

                // Get a StringReader of the data
                using (StringReader stringReader = new StringReader(response)) {
                    // Set up the file to be written to disk
                    using (TextWriter textWriter = new StreamWriter(directoryPath)) {
                        // For each line in the data, write to disk
                        string currentLine = string.Empty;
                        // The final ReadLine returns null and that null is still written, which
                        // adds one trailing empty line to the file.
                        do {
                            currentLine = stringReader.ReadLine();
                            textWriter.WriteLine(currentLine);
                        } while (currentLine != null);
                    }
                }
            } catch {
                isOK = false;
            }

            // return the result of the function
            return isOK;
        }

        /// <summary>
        /// Writes under .\HistoricalDataLogs in the current directory, with a file name taken from
        /// the local time to the second. Two saves within the same second overwrite each other.
        /// </summary>
        public static bool SaveResponseToDisk(string response, string extension, bool dumb) {
            // Set a default return value
            bool isOK = true;

            try{
                // Get the date and remote unit id
                string currentDirectory = Directory.GetCurrentDirectory();
                string fileName = DateTime.Now.ToString("yyyyMMddHHmmss") + "." + extension;

                // Set up the main directory
                currentDirectory += "\\HistoricalDataLogs";

                // Set up the file Path
                string filePath = currentDirectory + "\\" + fileName;

                //Create the directory in case it's not there
                if (!Directory.Exists(currentDirectory)) {
                    Directory.CreateDirectory(currentDirectory);
                }

                if (!Parser.SaveResponseToDisk(response, filePath)) {
                    isOK = false;
                }
            } catch {
                isOK = false;
            }
            
            // return the result of the function
            return isOK;
        }

        #region Parsing Methods
        public static ArrayList ParseARResponse(string response) {
            ArrayList alarms;
            // Returns null on any failure, such as a short line or a bad date, but returns an
            // empty list when the first line is not "AR".
            try {
                // Create the array list to be populated with alarms
                alarms = new ArrayList();;

                // Split the response by returns
                string[] returns = System.Text.RegularExpressions.Regex.Split(response, "\r\n");

                // Check for an "AR" response
                String searchFor = returns[0];
                // The reply must begin with an "AR" line.
                if (searchFor == "AR") {
                    foreach (string line in returns) {
                        // Split the response by commas
                        string[] values = System.Text.RegularExpressions.Regex.Split(line, ",");

                        // Make sure we have good values in the array
                        if (values.Length > 1 && values[0].Length > 0 && values[0] != ">>" && values[1] != "No Active Alarms") {
                            // Create a new alarm and populate with the response values
                            Alarm alarm = new Alarm();
                            alarm.IOName = values[1];
                            // Uses the current culture's date format; an unparseable field makes
                            // the whole call return null.
                            alarm.Timestamp = Convert.ToDateTime(values[2]);
                            alarm.Activity = values[3];

                            // Add the alarm to the collection
                            alarms.Add(alarm);
                        }
                    }
                }
                return alarms;
            } catch (Exception ex) {
                Console.WriteLine(ex.ToString());
                return null;
            }
        }
        #endregion
    }
}
