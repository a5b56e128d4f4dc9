/*
 * Adapts a controller reached over HTTP to the ITelnet polling interface. Connect only builds a
 * base Uri, and every later read sends one CGI query per I/O location through UrlRequest. LogOn
 * stores the password and probes the system location, checking that the reply holds an <sn>
 * element. GetAlarms reads the system XML for alarms and the list of alarmed I/O, then fetches the
 * latest value of each. GetHistoricalData concatenates system data with locations A to Z and 1 to
 * 9 for a parser. Connect must run first, because every URL is built from the Uri field it sets.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Net;
using System.IO;
using System.Data;
using System.Text.RegularExpressions;
using System.Timers;
using System.Globalization;

namespace Torlelio.Seldatix.Controller.AegisSeries.Communications
{
    /// <summary>
    /// Implements ITelnet explicitly, so only UrlRequest, GetDiagnosticInfo and the two events
    /// below are reachable without casting to the interface.
    /// </summary>
    public class Http : Torlelio.Seldatix.AutoPolling.Communication.ITelnet
    {
        #region Events

        /// <summary>
        /// Progress notification from UrlRequest; the string is a short message naming the URL, not
        /// the response data.
        /// </summary>
        public delegate void DataInEventHandler(string data, EventArgs e);
        public event DataInEventHandler OnDataIn;
        /// <summary>
        /// Raised by the request timer while a download runs; it only notifies and does not cancel
        /// the web request.
        /// </summary>
        public delegate void OnRequestTimedOutHandler(object sender, EventArgs e);
        public event OnRequestTimedOutHandler OnRequestTimedOut;

        #endregion Events

        #region Constructors

        public Http()
        {
            IntitializeComponent();
        }

        #endregion Constructors

        #region Private methods

        /// <summary>
        /// Sent as the F1 field of every request URL; LogOn replaces it with the caller's value.
        /// </summary>
        private string password = "AAAA";
        private System.Timers.Timer requestTimer;
        /// <summary>
        /// Base address set by Connect; it stays null until Connect succeeds, and
        /// DownloadHistoricalData dereferences it for each URL.
        /// </summary>
        private Uri ipAddress;

        private void IntitializeComponent()
        {
            // 60000 ms with AutoReset means OnRequestTimedOut fires once for each full minute a
            // request stays open, not just once.
            requestTimer = new System.Timers.Timer(60000);
            requestTimer.AutoReset = true;
            requestTimer.Elapsed += new System.Timers.ElapsedEventHandler(requestTimer_Elapsed);
        }

        private void requestTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            if (OnRequestTimedOut != null)
                OnRequestTimedOut(this, EventArgs.Empty);
        }

        /// <summary>
        /// Downloads a URL and joins its lines with no separators, because ReadLine drops line
        /// terminators. The timer runs only for the length of this call.
        /// </summary>
        public StringBuilder UrlRequest(string url)
        {
            requestTimer.Start();
            StringBuilder stringbuilder = new StringBuilder();

            try
            {
                HttpWebRequest webRequest = (HttpWebRequest)WebRequest.Create(url);
                using (HttpWebResponse response = (HttpWebResponse)webRequest.GetResponse())
                using (Stream stream = response.GetResponseStream())
                using (StreamReader reader = new StreamReader(stream, System.Text.Encoding.UTF8))
                {
                    int counter = 0;
                    while (!reader.EndOfStream)
                    {
                        counter++;
                        if (counter % 10 == 0 && OnDataIn != null)
                        {
                            string message = "data in from " + url;
                            OnDataIn(message, EventArgs.Empty);
                        }
                        stringbuilder = stringbuilder.Append(reader.ReadLine());
                    }
                }
            }
            catch (Exception ex)
            {
                // Wraps any failure, HTTP errors included, in a plain Exception whose message
                // embeds the original text; the original is not set as InnerException.
                throw new Exception("Unknown error occurred in the URL request!\r\n" + ex);
            }
            finally
            {
                // Stopping in finally keeps a failed request from leaving the timer raising
                // time-outs.
                requestTimer.Stop();
            }

            return stringbuilder;
        }

        #endregion Private methods

        #region Public virtual methods And Properties

        /// <summary>
        /// Does no network I/O: it only validates and stores the address and returns 0, or throws
        /// if neither Uri form parses.
        /// </summary>
        int AutoPolling.Communication.ITelnet.Connect(string ipAddress, int port)
        {
            Console.WriteLine("Connect to Aegis");
            // Tries the address with an http scheme prefixed first, then falls back to the address
            // as given with the port appended, for input that already carries its own scheme.
            if (!Uri.TryCreate("http://" + ipAddress + ":" + port, UriKind.Absolute, out this.ipAddress))
                if(!Uri.TryCreate(ipAddress + ":" + port, UriKind.Absolute, out this.ipAddress))
                    throw new Exception("Invalid IP Address for the Aegis controller.\r\nIP Address: " + ipAddress + "\r\nPort: " + port);

            return 0;
        }

        int AutoPolling.Communication.ITelnet.Disconnect()
        {
            Console.WriteLine("Disconnect from Aegis");
            return 0;
        }

        /// <summary>
        /// Copies the typed alarm list into the untyped ArrayList the interface requires; errors
        /// from GetActiveAlarmIO propagate to the caller.
        /// </summary>
        ArrayList AutoPolling.Communication.ITelnet.GetAlarms()
        {
            ArrayList io = new ArrayList();
            List<Alarm> alarms = GetActiveAlarmIO();

            foreach (Alarm alarm in alarms)
                io.Add(alarm);

            return io;
        }

        public string GetDiagnosticInfo()
        {
            return "";
        }

        /// <summary>
        /// The schedule argument is not passed on; every call downloads the same fixed set of
        /// locations.
        /// </summary>
        DataSet AutoPolling.Communication.ITelnet.GetHistoricalData(AutoPolling.Schedules.Schedule schedule)
        {
            return GetHistoricalData();
        }

        /// <summary>
        /// Reports true whether or not Connect or LogOn has run.
        /// </summary>
        bool AutoPolling.Communication.ITelnet.IsConnected
        {
            get 
            {
                Console.WriteLine("Get IsConnected property from Aegis");
                return true;
            }
        }

        /// <summary>
        /// Returns 0 when the system reply contains "&lt;sn&gt;", otherwise 7.
        /// DownloadHistoricalData swallows errors, so a wrong address, an unreachable host or a
        /// missing Connect also comes back as 7 rather than an exception.
        /// </summary>
        int AutoPolling.Communication.ITelnet.LogOn(string password)
        {
            this.password = password;
            int returnCode = 0;

            StringBuilder stringBuilder = DownloadSystemData();

            if (!stringBuilder.ToString().Contains("<sn>"))
                returnCode = 7;

            return returnCode;
        }

        /// <summary>
        /// Handlers are only logged, never stored, so subscribers to OnConnect or OnDisconnect are
        /// never called.
        /// </summary>
        event EventHandler AutoPolling.Communication.ITelnet.OnConnect
        {
            add { Console.WriteLine("OnConnect Add Handler"); }
            remove { Console.WriteLine("OnConnect Remove Handler"); }
        }

        event EventHandler AutoPolling.Communication.ITelnet.OnDisconnect
        {
            add { Console.WriteLine("OnDisconnect Add Handler"); }
            remove { Console.WriteLine("OnDisconnect Remove Handler"); }
        }


        /// <summary>
        /// Returns a List of Alarms that are active as well as the most recently acknowledged alarm.
        /// </summary>
        /// <returns>Returns a List of Alarms that are active as well as the most recently acknowledged alarm.</returns>
        private System.Collections.Generic.List<Alarm> GetActiveAlarmIO()
        {
            System.Collections.Generic.List<Alarm> alarms = new System.Collections.Generic.List<Alarm>();
            try
            {
                // The downloaded text always ends with the ENDOFFILE marker, so the length check
                // below passes even when the request itself failed.
                StringBuilder systemData = DownloadSystemData();

                string activeIO = String.Empty;

                if (systemData.Length > 0)
                {
                    // The marker must be removed before ReadXml, which would otherwise see
                    // trailing text after the XML.
                    systemData.Replace("ENDOFFILE", "");
                    using (DataSet dataSet = new DataSet())
                    {
                        //create xml reader
                        using (StringReader reader = new StringReader(systemData.ToString()))
                        {
                            // ReadXml builds one DataTable per repeating element name, so the
                            // element names "d" and "sa" become the table names switched on below.
                            dataSet.ReadXml(reader);
                        }

                        #region Get Input and Output Alarm Status

                        // activeIO is overwritten by each "a" value found in "d" or in any "sa"
                        // row, so the last one read wins.
                        foreach (DataTable table in dataSet.Tables)
                        {
                            if (table.Rows.Count > 0)
                            {
                                switch (table.TableName)
                                {
                                    case "d":
                                        foreach (DataColumn column in table.Columns)
                                        {
                                            switch (column.ColumnName)
                                            {
                                                case "a":
                                                    activeIO = table.Rows[0]["a"].ToString();
                                                    break;
                                            }
                                        }
                                        break;
                                    case "sa":
                                        foreach (DataRow row in table.Rows)
                                        {
                                            Alarm alarm = new Alarm();
                                            foreach (System.Data.DataColumn column in table.Columns)
                                            {
                                                switch (column.ColumnName)
                                                {
                                                    case "a":
                                                        activeIO = row["a"].ToString();
                                                        break;
                                                    case "as":
                                                        // A system alarm gets IOName "System" and a
                                                        // timestamp only when its "as" text is non-empty;
                                                        // the format puts time first and day before month,
                                                        // and a mismatch throws.
                                                        if (row["as"].ToString().Length > 0)
                                                        {
                                                            alarm.IOName = "System";
                                                            IFormatProvider culture = new CultureInfo("en-US", true);
                                                            DateTime currentTime = DateTime.ParseExact(row["as"].ToString(), "HH:mm:ss dd/MM/yyyy", culture);
                                                            alarm.Timestamp = currentTime;
                                                        }
                                                        break;
                                                    case "ad":
                                                        if (row["ad"].ToString().Length > 0)
                                                            alarm.Activity = row["ad"].ToString();
                                                        break;
                                                }
                                            }
                                            // Rows without "ad" text are dropped, whether or not
                                            // they had a timestamp.
                                            if(alarm.Activity != null && alarm.Activity.Length > 0)
                                                alarms.Add(alarm);
                                        }
                                        break;
                                }
                            }
                        }

                        #endregion Get Input and Output Alarm Status
                    }
                    #region Look for previous IO Alarm's

                    if (activeIO.Trim().Length > 0)
                    {
                        // Splits the active I/O list on single spaces, so "A 3 SYS" gives A and 3,
                        // and SYS is skipped as already covered by the system rows.
                        string[] activeIOList = Regex.Split(activeIO, " ");
                        for (int idx = 0; idx < activeIOList.Length; idx++)
                        {
                            if (activeIOList[idx] != "SYS")
                            {
                                // Asks for just one value per location, the most recent, to
                                // describe its current alarm.
                                StringBuilder alarmedIO = DownloadHistoricalData(activeIOList[idx], 1);
                                Alarm alarm = ConvertXmlAlarmIntoAlarmClass(alarmedIO);
                                // ConvertXmlAlarmIntoAlarmClass returns a blank Alarm when parsing
                                // fails, and this check drops it.
                                if(alarm.IOName != null && alarm.IOName.Length > 0)
                                    alarms.Add(alarm);
                            }
                        }
                    }

                    #endregion Look for previous IO Alarm's
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                // Logs and rethrows, so a parse failure anywhere in the system data aborts the
                // whole alarm list.
                throw;
            }

            return alarms;
        }

        /// <summary>
        /// Reads the first row of table "h" into one Alarm. Exceptions are logged and swallowed, so
        /// a missing row or bad timestamp yields a partly filled or empty Alarm instead of an
        /// error.
        /// </summary>
        private Alarm ConvertXmlAlarmIntoAlarmClass(StringBuilder alarmedIO)
        {
            Alarm alarm = new Alarm();
            try
            {
                alarmedIO.Replace("ENDOFFILE", "");
                using (DataSet dataSet = new DataSet())
                {
                    //create xml reader
                    using (StringReader reader = new StringReader(alarmedIO.ToString()))
                    {
                        dataSet.ReadXml(reader);
                    }

                    #region Get Input and Output Alarm Status

                    foreach (DataTable table in dataSet.Tables)
                    {
                        switch (table.TableName)
                        {
                            case "h":
                                foreach (DataColumn column in table.Columns)
                                {
                                    switch (column.ColumnName)
                                    {
                                        case "n":
                                            // += on a null string simply yields the column text;
                                            // the same goes for Activity below.
                                            alarm.IOName += table.Rows[0]["n"].ToString();
                                            break;
                                        case "as":
                                            IFormatProvider culture = new CultureInfo("en-US", true);
                                            DateTime currentTime = DateTime.ParseExact(table.Rows[0]["as"].ToString(), "HH:mm:ss dd/MM/yyyy", culture);
                                            alarm.Timestamp = currentTime;
                                            break;
                                        case "ad":
                                            alarm.Activity += table.Rows[0]["ad"].ToString();
                                            break;
                                    }
                                }
                                break;
                        }
                    }

                    #endregion Get Input and Output Alarm Status
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
            }
            return alarm;
        }

        /// <summary>
        /// Makes 36 requests: system data, then 26 input letters and 9 output digits of up to 600
        /// values each. Any failure, including in the parser, returns an empty schema instead of
        /// throwing.
        /// </summary>
        private HistoricalDataSchema GetHistoricalData()
        {
            HistoricalDataSchema schema = null;
            try
            {
                StringBuilder sbInputHistoricalData = new StringBuilder();
                StringBuilder sbSystemData = new StringBuilder();

                sbSystemData.Append(DownloadSystemData().ToString());
                sbInputHistoricalData.Append(DownloadInputHistoricalData().ToString());
                // Output data is appended to the input buffer, so the parser receives all 35 I/O
                // replies as one string, each ending with its own ENDOFFILE marker.
                sbInputHistoricalData.Append(DownloadOutputHistoricalData().ToString());

                schema = HistoricalDataParser.ConvertAegisDataToMultiflexData(sbInputHistoricalData.ToString(), sbSystemData.ToString());
            }
            catch
            {
                schema = new HistoricalDataSchema();
            }

            return schema;
        }

        /// <summary>
        /// Location "0" is the system record; it uses the default of 600 values.
        /// </summary>
        private StringBuilder DownloadSystemData()
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(DownloadHistoricalData("0"));
            return stringBuilder;
        }
        private StringBuilder DownloadInputHistoricalData()
        {
            StringBuilder stringBuilder = new StringBuilder();

            var charA = char.Parse("A");
            var charZ = char.Parse("Z");

            // The loop runs over characters, so it makes exactly 26 requests, for A through Z.
            for (var i = charA; i <= charZ; ++i)
                stringBuilder.Append(DownloadHistoricalData(i.ToString()).ToString());

            return stringBuilder;
        }
        private StringBuilder DownloadOutputHistoricalData()
        {
            StringBuilder stringBuilder = new StringBuilder();

            // Outputs are numbered 1 to 9, so this makes nine requests.
            for (int i = 1; i <= 9; i++)
                stringBuilder.Append(DownloadHistoricalData(i.ToString()).ToString());

            return stringBuilder;
        }

        private StringBuilder DownloadHistoricalData(string ioLocation)
        {
            StringBuilder stringBuilder = DownloadHistoricalData(ioLocation, 600);
            return stringBuilder;
        }

        /// <summary>
        /// F2 names the location, upper-cased here, and F4 caps the number of values returned.
        /// </summary>
        private StringBuilder DownloadHistoricalData(string ioLocation, int numberOfDataValues)
        {
            string url = String.Empty;
            StringBuilder stringBuilder = new StringBuilder();
            try
            {
                string ipAddressAbsolutePath = this.ipAddress.AbsoluteUri.ToString();
                // Turns the stored Uri into a base ending in "/" with any path removed; a
                // non-default port stays in the authority, so port 8080 keeps ":8080".
                string ipAddress = ipAddressAbsolutePath.Replace(this.ipAddress.PathAndQuery, "/");
                url = ipAddress + "taco.cgi?F0=CL&F1=" + password + "&F2=" + ioLocation.ToUpper() + "&F4=" + numberOfDataValues.ToString();
                stringBuilder = UrlRequest(url);
            }
            catch (Exception ex)
            {
                // Masks the password in the logged URL; the exception is not rethrown, so callers
                // get only the marker.
                Console.WriteLine("Failed on Url Request: {0}\r\n{1}", url.Replace("F1=" + password, "F1=****"), ex);
            }
            finally
            {
                // Appending in finally puts ENDOFFILE at the end of every result, success or
                // failure, so a failed request returns exactly "ENDOFFILE".
                stringBuilder.Append("ENDOFFILE");
            }

            return stringBuilder;
        }

        #endregion Public virtual methods And Properties
    }
}
