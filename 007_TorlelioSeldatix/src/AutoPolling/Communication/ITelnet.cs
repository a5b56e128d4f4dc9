using System;
using System.Collections;
using System.Data;

namespace Torlelio.Seldatix.AutoPolling.Communication
{
    /// <summary>
    /// ITelnet interface
    /// </summary>
    internal interface ITelnet
    {

        /// <summary>
        /// Opens a connection to the controller
        /// </summary>
        /// <param name="ipAddress">ipAddress of destination for the connection</param>
        /// <param name="port">port to connect to controller with</param>
        int Connect(string ipAddress, int port);

        /// <summary>
        /// this method closes the connection
        /// </summary>
        int Disconnect();

        /// <summary>
        /// this method gets the alarms from a session
        /// </summary>
        /// <returns>alarms in an arraylist</returns>
        ArrayList GetAlarms();

        /// <summary>
        /// this method gets the historical information from the controller
        /// </summary>
        /// <param name="schedule">schedule which denotes when to start from</param>
        /// <returns>DataSet of the historical data</returns>
        DataSet GetHistoricalData(Torlelio.Seldatix.AutoPolling.Schedules.Schedule schedule);
        
        /// <summary>
        /// get's the diagnostic log from an existing connection
        /// </summary>
        /// <returns>the diagnostic log string</returns>
        string GetDiagnosticInfo();

        /// <summary>
        /// This returns whether or not the connection is open
        /// </summary>
        bool IsConnected
        {
            // Check this before GetAlarms or GetHistoricalData, since Connect and LogOn return int
            // codes rather than true or false.
            get;
        }

        /// <summary>
        /// This logs on to the controller
        /// </summary>
        /// <param name="password">the password to log on to the controller with</param>
        int LogOn(string password);

        /// <summary>
        /// Raised when a connection opens, unlike IModem, which only exposes IsConnected for
        /// polling.
        /// </summary>
        event EventHandler OnConnect;

        /// <summary>
        /// Raised when the connection closes, so listeners can stop issuing commands on the
        /// session.
        /// </summary>
        event EventHandler OnDisconnect;
    }
}
