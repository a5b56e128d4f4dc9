// Stand-in for the event arguments of nsoftware IP*Works Netdial (see Netdial.cs).
using System;

namespace nsoftware.IPWorks
{
	public class NetdialStatusEventArgs : EventArgs
	{
		public NetdialStatusEventArgs(int operation, int statusCode, string description)
		{
			this.Operation = operation;
			this.StatusCode = statusCode;
			this.Description = description;
		}
		/// <summary>The RAS connection state (8192 connected, 8193 disconnected).</summary>
		public int Operation { get; private set; }
		/// <summary>0, or the RAS error code (678 no answer, 691 authentication, 721 PPP timeout).</summary>
		public int StatusCode { get; private set; }
		public string Description { get; private set; }
	}

	public class NetdialConnectedEntryEventArgs : EventArgs
	{
		public NetdialConnectedEntryEventArgs(string entry)
		{
			this.Entry = entry;
		}
		public string Entry { get; private set; }
	}

	public class NetdialPhonebookEntryEventArgs : EventArgs
	{
		public NetdialPhonebookEntryEventArgs(string entry)
		{
			this.Entry = entry;
		}
		public string Entry { get; private set; }
	}

	public class NetdialDeviceEventArgs : EventArgs
	{
		public NetdialDeviceEventArgs(string deviceName, string deviceType)
		{
			this.DeviceName = deviceName;
			this.DeviceType = deviceType;
		}
		public string DeviceName { get; private set; }
		public string DeviceType { get; private set; }
	}

	public class NetdialErrorEventArgs : EventArgs
	{
		public NetdialErrorEventArgs(int errorCode, string description)
		{
			this.ErrorCode = errorCode;
			this.Description = description;
		}
		public int ErrorCode { get; private set; }
		public string Description { get; private set; }
	}
}
