#region Using Directives
using System;
using System.Net.Sockets;
using System.Text;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication
{
	/// <summary>
	/// A plain TCP text session with a controller, shared by the Multiflex and SmartSeries telnet
	/// links: connect with a time limit, write text, read until one of the expected texts.
	/// </summary>
	internal class TcpSession
	{
		private TcpClient client;
		private NetworkStream stream;

		public bool IsOpen
		{
			get{return this.client != null && this.client.Connected;}
		}

		/// <summary>
		/// Opens the connection; false when it cannot be made within the time limit.
		/// </summary>
		public bool Open(string host, int port, int seconds)
		{
			this.Close();
			this.client = new TcpClient();
			IAsyncResult attempt = this.client.BeginConnect(host, port, null, null);
			if (!attempt.AsyncWaitHandle.WaitOne(seconds * 1000) || !this.client.Connected)
			{
				this.Close();
				return false;
			}
			this.client.EndConnect(attempt);
			this.stream = this.client.GetStream();
			return true;
		}

		/// <summary>
		/// A telnet link's Connect: opens the connection and waits up to the seconds given for the
		/// controller's greeting, read up to the marker, to hold the text given. Returns the
		/// ErrorCode (NoError once greeted); the connection is closed when it fails.
		/// </summary>
		public int Connect(string host, int port, string marker, string greeting, int seconds)
		{
			try
			{
				if (!this.Open(host, port, 10))
					return (int) Enums.ErrorCode.UnknownErrorCouldNotConnectToController;

				string text = this.ReadUntil(new string[] {marker}, seconds);
				if (text == null || text.IndexOf(greeting) < 0)
				{
					this.Close();
					return (int) Enums.ErrorCode.ConnectedToControllerButNoResponse;
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
				this.Close();
				return (int) Enums.ErrorCode.UnknownErrorCouldNotConnectToController;
			}
			return (int) Enums.ErrorCode.NoError;
		}

		public void Write(string text)
		{
			byte[] data = Encoding.ASCII.GetBytes(text);
			this.stream.Write(data, 0, data.Length);
		}

		/// <summary>
		/// Reads until the text holds one of the markers and returns all of it; null when the
		/// time runs out or the controller closes the connection first.
		/// </summary>
		public string ReadUntil(string[] markers, int seconds)
		{
			StringBuilder text = new StringBuilder();
			byte[] data = new byte[4096];
			DateTime end = DateTime.Now.AddSeconds(seconds);
			while (DateTime.Now < end)
			{
				if (!this.client.Client.Poll(50000, SelectMode.SelectRead))
					continue;
				int count = this.stream.Read(data, 0, data.Length);
				if (count == 0)
					return null;
				text.Append(Encoding.ASCII.GetString(data, 0, count));
				foreach (string marker in markers)
				{
					if (text.ToString().Contains(marker))
						return text.ToString();
				}
			}
			return null;
		}

		public void Close()
		{
			if (this.client != null)
				this.client.Close();
			this.client = null;
			this.stream = null;
		}
	}
}
