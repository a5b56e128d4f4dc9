#region

using System;
using System.Collections;
using System.Data;

#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication
{
    /// <summary>
    /// IModem interface
    /// </summary>
    internal interface IModem
    {
        /// <summary>
        /// Accessor for the com port the modem is on
        /// </summary>
        int ComPort
        {
            // The modem is reached through this serial port number, so set it before calling
            // Connect.
            get;
            set;
        }

        /// <summary>
        /// Connects to the modem
        /// </summary>
        /// <returns>true if successful, false otherwise</returns>
        bool Connect();

        /// <summary>
        /// Disconnects from the modem
        /// </summary>
        void Disconnect();

        /// <summary>
        /// Queries CommStudio for data on this controller and returns the alarms
        /// </summary>
        /// <returns>an arraylist of alarms</returns>
        ArrayList GetAlarms();

        /// <summary>
        /// Queries CommStudio for data on this cotnroller
        /// </summary>
        DataSet GetHistoricalData(Schedules.Schedule schedule);

        /// <summary>
        /// Returns useful diagnostic information about the modem
        /// Connection
        /// </summary>
        /// <returns>String with useful diagnostic information about the modem connection</returns>
        string GetDiagnosticInfo();

        /// <summary>
        /// Queries CommStudio for whether we're connected to the modem or not
        /// </summary>
        bool IsConnected
        {
            // Reports the link state only, so a connected modem may still need Logon before
            // commands are answered.
            get;
        }

        /// <summary>
        /// Logs this computer on to the controller
        /// </summary>
        /// <param name="password">the password of the controller to log onto</param>
        /// <returns>true if successful, false otherwise</returns>
        bool Logon(string password);

        /// <summary>
        /// Stores the phone number of the modem
        /// </summary>
        string Phone
        {
            // The number dialled to reach the controller, so it must be set before Connect.
            get;
            set;
        }

        /// <summary>
        /// Sends a command and waits for the given response
        /// </summary>
        /// <param name="commandString"></param>
        /// <param name="waitForResponse"></param>
        /// <returns>string containing the controller's response</returns>
        string SendCommandAndWaitForResponse(string commandString, string waitForResponse);
    }
}
