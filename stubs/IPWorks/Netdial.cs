// Stand-in for nsoftware IP*Works Netdial (Windows dial-up networking, RAS), which cannot be had
// here. It keeps a phonebook of entries in this process, "dials" an entry by marking it connected
// and reports the RAS connection states through OnStatus (8192 connected, 8193 disconnected), as
// PPP.cs expects. No modem is used and no network link is made.
using System;
using System.Collections.Generic;

namespace nsoftware.IPWorks
{
	public class Netdial
	{
		#region Declarations
		/// <summary>RAS connection states reported through OnStatus.Operation.</summary>
		private const int RASCS_OpenPort = 0;
		private const int RASCS_ConnectDevice = 2;
		private const int RASCS_DeviceConnected = 3;
		private const int RASCS_Connected = 8192;
		private const int RASCS_Disconnected = 8193;

		/// <summary>The phonebook: entry name to phone number. Shared by every Netdial of the process, like the system phonebook.</summary>
		private static readonly Dictionary<string, string> phonebook = new Dictionary<string, string>();
		/// <summary>Entries that are dialed and not hung up.</summary>
		private static readonly List<string> connected = new List<string>();

		public delegate void OnPhonebookEntryHandler(object sender, NetdialPhonebookEntryEventArgs e);
		public event OnPhonebookEntryHandler OnPhonebookEntry;
		public delegate void OnErrorHandler(object sender, NetdialErrorEventArgs e);
		public event OnErrorHandler OnError;
		public delegate void OnStatusHandler(object sender, NetdialStatusEventArgs e);
		public event OnStatusHandler OnStatus;
		public delegate void OnConnectedEntryHandler(object sender, NetdialConnectedEntryEventArgs e);
		public event OnConnectedEntryHandler OnConnectedEntry;
		public delegate void OnDeviceHandler(object sender, NetdialDeviceEventArgs e);
		public event OnDeviceHandler OnDevice;
		#endregion

		#region Properties
		public int Timeout { get; set; }
		public string About { get; set; }
		public string EntryDeviceType { get; set; }
		public string PhonebookEntry { get; set; }
		public string EntryPhoneNumber { get; set; }
		public string EntryIPAddress { get; set; }
		public string User { get; set; }
		#endregion

		#region Methods
		/// <summary>Adds (or replaces) the phonebook entry named PhonebookEntry.</summary>
		public void CreateEntry()
		{
			if (string.IsNullOrEmpty(this.PhonebookEntry)) {
				throw new Exception("No phonebook entry name given.");
			}
			lock (phonebook) {
				phonebook[this.PhonebookEntry] = this.EntryPhoneNumber;
			}
			if (this.OnPhonebookEntry != null) {
				this.OnPhonebookEntry(this, new NetdialPhonebookEntryEventArgs(this.PhonebookEntry));
			}
		}

		/// <summary>Dials the entry named PhonebookEntry, reporting each state through OnStatus.</summary>
		public void Connect()
		{
			string number;
			lock (phonebook) {
				if (this.PhonebookEntry == null || !phonebook.TryGetValue(this.PhonebookEntry, out number)) {
					number = null;
				}
			}
			if (number == null) {
				this.Error(623, "The phonebook entry was not found.");
			}
			if (this.OnDevice != null) {
				this.OnDevice(this, new NetdialDeviceEventArgs("Modem", this.EntryDeviceType));
			}
			this.Status(RASCS_OpenPort, 0, "Opening port");
			this.Status(RASCS_ConnectDevice, 0, "Dialing " + number);
			this.Status(RASCS_DeviceConnected, 0, "Device connected");
			lock (phonebook) {
				if (!connected.Contains(this.PhonebookEntry)) {
					connected.Add(this.PhonebookEntry);
				}
			}
			this.Status(RASCS_Connected, 0, "Connected");
		}

		/// <summary>Raises OnConnectedEntry for each connected entry.</summary>
		public void ListConnections()
		{
			List<string> entries;
			lock (phonebook) {
				entries = new List<string>(connected);
			}
			foreach (string entry in entries) {
				if (this.OnConnectedEntry != null) {
					this.OnConnectedEntry(this, new NetdialConnectedEntryEventArgs(entry));
				}
			}
		}

		/// <summary>Hangs up the entry named PhonebookEntry.</summary>
		public void Disconnect()
		{
			bool wasConnected;
			lock (phonebook) {
				wasConnected = connected.Remove(this.PhonebookEntry);
			}
			if (!wasConnected) {
				this.Error(668, "The connection was terminated.");
			}
			this.Status(RASCS_Disconnected, 0, "Disconnected");
		}

		/// <summary>Removes the entry named PhonebookEntry from the phonebook.</summary>
		public void DeleteEntry()
		{
			lock (phonebook) {
				if (this.PhonebookEntry == null || !phonebook.Remove(this.PhonebookEntry)) {
					throw new Exception("623: The phonebook entry was not found.");
				}
				connected.Remove(this.PhonebookEntry);
			}
		}

		private void Status(int operation, int statusCode, string description)
		{
			if (this.OnStatus != null) {
				this.OnStatus(this, new NetdialStatusEventArgs(operation, statusCode, description));
			}
		}

		private void Error(int code, string description)
		{
			if (this.OnError != null) {
				this.OnError(this, new NetdialErrorEventArgs(code, description));
			}
			throw new Exception(code + ": " + description);
		}
		#endregion
	}
}
