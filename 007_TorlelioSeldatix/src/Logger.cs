using System;
using System.IO;
using System.Collections;


namespace Torlelio.Seldatix
{
    /// <summary>
    /// Base for dated, delimited log files. Subclasses append their field names after "Timestamp";
    /// the order of fields sets the column order of each line.
    /// </summary>
    public abstract class Logger
    {
        /// <summary>
        /// List of log field names.
        /// </summary>
        protected ArrayList fields = null;

        /// <summary>
        /// Path to log file folder.
        /// </summary>
        protected string logFilePath;

        /// <summary>
        /// Log file writer.
        /// </summary>
        protected StreamWriter logWriter;

        /// <summary>
        /// Type of log file, delimited text or XML.
        /// </summary>
        protected LogTypes logType;

        protected char delimiter = '~';

        public enum LogTypes
        {
            Text,
            XML
        }

        /// <summary>
        /// Logger Initialization
        /// </summary>
        public Logger() {
            logFilePath = "";
            logType = LogTypes.Text;
            delimiter = '~';

            //Normal logging fields
            fields = new ArrayList();
            fields.Add("Timestamp");
        }

        #region ILoggerController Members

        public ArrayList Fields {
            get { return this.fields; }
        }

        /// <summary>
        /// The argument holds the values for fields after Timestamp, so it needs at least
        /// Fields.Count - 1 entries; extras are ignored. Start must have opened the writer first or
        /// this throws.
        /// </summary>
        public virtual void WriteToLog(ArrayList fields) {

            ArrayList fieldVals = new ArrayList();
            DateTime d = DateTime.Now;
            // The hh format gives a 12-hour clock with no AM/PM marker, and milliseconds are not
            // zero-padded, so 5 ms prints as ".5".
            fieldVals.Add(d.ToString("yyyy-MM-dd hh:mm:ss." + d.Millisecond.ToString() + " PST"));

            // Starts at 1 because index 0 is the timestamp. With five fields, four values are each
            // prefixed with '~'.
            for (int i = 1; i < this.fields.Count; i++) {
                fieldVals.Add(this.delimiter.ToString() + fields[i - 1]);
            }

            string line = "";

            foreach (string field in fieldVals) {
                line += field;
            }

            this.logWriter.WriteLine(line);
        }

        public virtual void Start() {

            // Export log    
            if (logWriter == null && logFilePath.Length > 0) {
                // One file per day, such as 20240105.log. The name is fixed when Start runs, so a
                // session that passes midnight keeps writing to the first day's file.
                string filename = logFilePath + "\\" + DateTime.Now.ToString("yyyyMMdd") + ".log";

                if (!Directory.Exists(logFilePath)) Directory.CreateDirectory(logFilePath);

                // Append mode keeps earlier entries from the same day. AutoFlush writes each line
                // straight to disk.
                logWriter = new StreamWriter(filename, true);
                logWriter.AutoFlush = true;
            }
                
        }

        /// <summary>
        /// The writer is closed and set to null, so calling Start again reopens it.
        /// </summary>
        public virtual void Stop() {
            // Export log
            if (logWriter != null) { logWriter.Close(); logWriter = null; }
        }

        #endregion

        #region ILoggerController Properties



        /// <summary>
        /// Write-only. An empty path makes Start do nothing.
        /// </summary>
        public string LogFilePath {
            set {
                // Create directory if not existing
                if (!Directory.Exists(value)) Directory.CreateDirectory(value);

                // Store remote export folder 
                logFilePath = value;
            }
        }
        #endregion

    }
}
