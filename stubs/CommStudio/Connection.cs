// Stand-in for CommStudio's Connection base class: holds the received text and raises DataAvailable.
using System;
using System.Text;
using System.Threading;

namespace CommStudio.Connections
{
	public abstract class Connection
	{
		public delegate void DataAvailableEventHandler(object sender, EventArgs e);

		/// <summary>Raised on the reader thread each time new data has arrived.</summary>
		public event DataAvailableEventHandler DataAvailable;

		/// <summary>Milliseconds a ReadUntil or ReadLine waits for more data.</summary>
		private const int ReadTimeout = 2000;

		private StringBuilder received = new StringBuilder();

		/// <summary>Number of received characters not read yet.</summary>
		public int Available
		{
			get { lock (this.received) { return this.received.Length; } }
		}

		/// <summary>Takes up to count received characters without waiting.</summary>
		public string Read(int count)
		{
			lock (this.received)
			{
				count = Math.Min(count, this.received.Length);
				string text = this.received.ToString(0, count);
				this.received.Remove(0, count);
				return text;
			}
		}

		/// <summary>Reads up to and with terminator; found tells whether it came before maxChars or the timeout.</summary>
		public string ReadUntil(int maxChars, string terminator, ref bool found)
		{
			int index = -1;
			string text = this.ReadUntil(maxChars, new string[] { terminator }, ref index);
			found = index == 0;
			return text;
		}

		/// <summary>Reads up to and with the first of the terminators to arrive; index is its position in the list, or -1.</summary>
		public string ReadUntil(int maxChars, string[] terminators, ref int index)
		{
			DateTime deadline = DateTime.Now.AddMilliseconds(ReadTimeout);
			index = -1;
			lock (this.received)
			{
				while (true)
				{
					string text = this.received.ToString();
					int end = -1;
					for (int i = 0; i < terminators.Length; i++)
					{
						int at = text.IndexOf(terminators[i], StringComparison.Ordinal);
						if (at >= 0 && at + terminators[i].Length <= maxChars && (end < 0 || at + terminators[i].Length < end))
						{
							end = at + terminators[i].Length;
							index = i;
						}
					}
					if (end < 0 && text.Length >= maxChars) end = maxChars;
					TimeSpan left = deadline - DateTime.Now;
					if (end < 0 && (left <= TimeSpan.Zero || !this.IsOpen)) end = text.Length;
					if (end >= 0)
					{
						this.received.Remove(0, end);
						return text.Substring(0, end);
					}
					Monitor.Wait(this.received, left);
				}
			}
		}

		/// <summary>Reads one line without its terminator, or the text received so far when no whole line has come;
		/// empty at once when nothing is pending (the SmartSeries link empties its input by reading until empty).</summary>
		public string ReadLine()
		{
			lock (this.received)
			{
				string text = this.received.ToString();
				int end = text.IndexOf('\n');
				end = end < 0 ? text.Length : end + 1;
				this.received.Remove(0, end);
				return text.Substring(0, end).TrimEnd('\r', '\n');
			}
		}

		/// <summary>Drops received data that was not read (with true, the inbound buffer).</summary>
		public void Flush(bool inbound)
		{
			if (inbound)
			{
				lock (this.received) { this.received.Length = 0; }
			}
		}

		public abstract bool IsOpen { get; }

		/// <summary>Called by the transport when data has arrived.</summary>
		protected void Received(string text)
		{
			lock (this.received)
			{
				this.received.Append(text);
				Monitor.PulseAll(this.received);
			}
			if (this.DataAvailable != null) this.DataAvailable(this, EventArgs.Empty);
		}

		/// <summary>Wakes any waiting read, e.g. when the link has closed.</summary>
		protected void WakeReaders()
		{
			lock (this.received) { Monitor.PulseAll(this.received); }
		}
	}
}
