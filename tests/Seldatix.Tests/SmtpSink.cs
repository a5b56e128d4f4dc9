/*
 * Starts a Python aiosmtpd process on a loopback port and waits until it accepts connections.
 * Tests then read the delivered messages from its mailbox folder, and Dispose kills the process
 * and deletes the folder.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Seldatix.Tests
{
	/// <summary>
	/// Debian's SMTP sink (aiosmtpd) on a free loopback port, keeping each message it gets in a
	/// maildir.
	/// </summary>
	internal sealed class SmtpSink : IDisposable
	{
		private Process process;
		public readonly int Port;
		public readonly string Folder = Path.Combine(Path.GetTempPath(), "seldatix-mail-" + Guid.NewGuid().ToString("N"));

		public SmtpSink()
		{
			// Port 0 lets the system choose a free port, which is read back and then released for
			// the sink to bind.
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			this.Port = ((IPEndPoint) probe.LocalEndpoint).Port;
			probe.Stop();
			ProcessStartInfo info = new ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" + this.Port + " -c aiosmtpd.handlers.Mailbox " + this.Folder);
			info.UseShellExecute = false;
			this.process = Process.Start(info);
			// Tries to connect every 100 ms for up to 20 seconds. The first accepted connection
			// means the sink is ready; running out of time throws.
			DateTime end = DateTime.Now.AddSeconds(20);
			while (DateTime.Now < end)
			{
				try
				{
					using (TcpClient client = new TcpClient("127.0.0.1", this.Port))
						return;
				}
				catch (SocketException)
				{
					Thread.Sleep(100);
				}
			}
			throw new Exception("The SMTP sink did not start (apt-get install python3-aiosmtpd).");
		}

		/// <summary>The messages received so far, as raw text.</summary>
		public List<string> Messages()
		{
			List<string> messages = new List<string>();
			// Only the maildir's new subfolder is read. It may not exist before the first message
			// arrives, which gives an empty list.
			string folder = Path.Combine(this.Folder, "new");
			if (Directory.Exists(folder))
				foreach (string file in Directory.GetFiles(folder))
					messages.Add(File.ReadAllText(file));
			return messages;
		}

		public void Dispose()
		{
			if (!this.process.HasExited)
				this.process.Kill();
			this.process.Dispose();
			if (Directory.Exists(this.Folder))
				Directory.Delete(this.Folder, true);
		}
	}
}
