/*
 * Wraps an IPWorks Netdial component to create, dial and remove a modem dial-up phonebook entry
 * for a controller, and turns its status events into OnConnected and OnDisconnected. The
 * constructor configures the component, hooks its events and creates the entry, so
 * DialPppConnection can follow directly. Connection state is read through the isConnected flag,
 * which the OnConnectedEntry handler sets while ListConnections runs.
 */
using System;

using nsoftware.IPWorks;

namespace Torlelio.Seldatix.AutoPolling.Communication.Aegis {
    class PPP {
        #region Declarations
        private nsoftware.IPWorks.Netdial netDial;
        /// <summary>
        /// Only netDial_OnConnectedEntry sets this; IsConnected clears it first, so it reflects the
        /// latest listing rather than a live state.
        /// </summary>
        private bool isConnected = false;
        public delegate void OnConnectedHandler(object sender, EventArgs e);
        public event OnConnectedHandler OnConnected;
        public delegate void OnDiscconnectedHandler(object sender, EventArgs e);
        public event OnDiscconnectedHandler OnDisconnected;

        private string phoneNumber = string.Empty;
        private string ipAddress = string.Empty;
        private int port = 80;
        private string connectionName = "Aegis_PPP";
        #endregion

        #region Constructor
        public PPP(string controllerPhoneNumber, int controllerPort, string controllerIPAddress, string connectionName) {
            phoneNumber = controllerPhoneNumber;
            ipAddress = controllerIPAddress;
            port = controllerPort;
            this.connectionName = connectionName;

            // Must exist before InitializeComponent and CreatePPPConnection, which both configure
            // it.
            netDial = new Netdial();

            InitializeComponent();
            CreatePPPConnection();
        }
        #endregion

        #region Protected Methods
        private void InitializeComponent() {
            netDial.Timeout = 120;
            netDial.About = "PPP Connection";
            netDial.EntryDeviceType = "modem";
            netDial.OnPhonebookEntry += new Netdial.OnPhonebookEntryHandler(netDial_OnPhonebookEntry);
            netDial.OnError += new Netdial.OnErrorHandler(netDial_OnError);
            netDial.OnStatus += new Netdial.OnStatusHandler(netDial_OnStatus);
            netDial.OnConnectedEntry += new Netdial.OnConnectedEntryHandler(netDial_OnConnectedEntry);
            netDial.OnDevice += new Netdial.OnDeviceHandler(netDial_OnDevice);
        }

        private void CreatePPPConnection() {
            // With either value empty no entry is created; the entry's IP comes from the
            // AegisLocalAddress app setting, while ipAddress only serves this check.
            if (phoneNumber != string.Empty && ipAddress != string.Empty) {
                netDial.PhonebookEntry = this.connectionName;
                netDial.EntryPhoneNumber = this.phoneNumber;
                netDial.User = "user";
                netDial.EntryIPAddress = System.Configuration.ConfigurationManager.AppSettings["AegisLocalAddress"];

                try {
                    netDial.CreateEntry();
                } catch (Exception ex) {
                    // A failure is only written to the console, so the constructor still returns.
                    Console.WriteLine(ex.ToString());
                }

            }
        }

        private bool IsConnected() {
            // If ListConnections reports no entry named like netDial.PhonebookEntry, the result
            // stays false.
            isConnected = false;
            netDial.ListConnections();
            return isConnected;
        }
        #endregion

        #region Public Methods
        public void DialPppConnection() {
            netDial.Connect();
            netDial.ListConnections();
        }

        public void Disconnect() {
            try {
                if (IsConnected()) {
                    netDial.Disconnect();
                }
                // Runs even when nothing was connected, and only the constructor creates the
                // entry, so this object can't dial again afterwards.
                netDial.DeleteEntry();
            } catch (Exception ex) {
                Console.WriteLine(ex.ToString());
            }
        }

        public void DeletePppConnection() {
            Disconnect();
        }
        #endregion

        #region Events
        private void netDial_OnDevice(object sender, NetdialDeviceEventArgs e) {
            Console.WriteLine("netDial_OnDevice Fired! " + e.DeviceName + ":" + e.DeviceType);
        }

        private void netDial_OnConnectedEntry(object sender, NetdialConnectedEntryEventArgs e) {
            // Only this object's own entry counts as connected.
            if (e.Entry == netDial.PhonebookEntry) {
                isConnected = true;
            }
        }

        /// <summary>
        /// Status 678 and 721 throw from inside the handler, and 691 is only logged. Status 0 with
        /// operation 8192 raises OnConnected, and with 8193 raises OnDisconnected; other
        /// combinations are ignored.
        /// </summary>
        private void netDial_OnStatus(object sender, NetdialStatusEventArgs e) {
            if (e.StatusCode == 678) {
                throw new Exception("Unable to connect to the controller.");
            } else if (e.StatusCode == 691) {
                Console.WriteLine("Invalid username/password for PPP connection");
            } else if (e.Operation == 8192 && e.StatusCode == 0) {
                if (this.OnConnected != null) {
                    this.OnConnected(this, new EventArgs());
                }
            } else if (e.Operation == 8193 && e.StatusCode == 0) {
                if (this.OnDisconnected != null) {
                    this.OnDisconnected(this, new EventArgs());
                }
            } else if (e.StatusCode == 721) {
                throw new Exception("Timedout trying to connect to controller.");
            }
        }

        private void netDial_OnError(object sender, NetdialErrorEventArgs e) {
        }

        private void netDial_OnPhonebookEntry(object sender, NetdialPhonebookEntryEventArgs e) {
        }
        #endregion
    }
}
