/*
 * Extends the base logger with four more field names after Timestamp. It writes its daily log file
 * into a Logs subfolder of the configured path rather than into the path itself. LogFilePath must
 * be set before Start, because an empty path leaves the writer unopened.
 */
using System;
using System.IO;


namespace Torlelio.Seldatix
{
    public class SeldatixLogger : Logger
    {
        #region constructor

        /// <summary>
        /// Logger Initialization
        /// </summary>
        public SeldatixLogger()
            : base() {
            // The order matters: the base WriteToLog pairs field i with value i-1, so callers must
            // pass values in the order Host, Command, Fields, Comment.
            fields.Add("Host");
            fields.Add("Command");
            fields.Add("Fields");
            fields.Add("Comment");
        }

        #endregion

        #region public methods

        /// <summary>
        /// Start logging process.
        /// </summary>
        /// 
        public override void Start() {

            // Export log    
            if (logWriter == null && logFilePath.Length > 0) {

                string logFolder = Path.Combine(logFilePath , "Logs");
                if (!Directory.Exists(logFolder)) Directory.CreateDirectory(logFolder);

                // The name is the date when Start runs, as yyyyMMdd plus .log. Opening in append
                // mode adds to that day's existing file.
                string filename = logFolder + "\\" + DateTime.Now.ToString("yyyyMMdd") + ".log";
                logWriter = new StreamWriter(filename, true);
                logWriter.AutoFlush = true;
            }
                
        }

        #endregion
    }
}
