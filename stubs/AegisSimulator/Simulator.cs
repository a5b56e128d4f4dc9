// Part of the Aegis controller simulator (stand-in for the device): a small HTTP/1.0 server on
// 127.0.0.1 that answers the controller's pages from an AegisController's state.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace AegisSimulator
{
	public class Simulator : IDisposable
	{
		private readonly AegisController controller;
		private TcpListener listener;
		private Thread acceptThread;

		public Simulator(AegisController controller)
		{
			this.controller = controller;
		}

		public AegisController Controller { get { return this.controller; } }
		public int Port { get; private set; }

		/// <summary>Listens on 127.0.0.1:<paramref name="port"/> (0 takes a free port, see Port).</summary>
		public void Start(int port)
		{
			this.listener = new TcpListener(IPAddress.Loopback, port);
			this.listener.Start();
			this.Port = ((IPEndPoint)this.listener.LocalEndpoint).Port;
			this.acceptThread = new Thread(this.AcceptLoop);
			this.acceptThread.IsBackground = true;
			this.acceptThread.Start();
		}

		public void Stop()
		{
			if (this.listener != null) {
				this.listener.Stop();
				this.listener = null;
			}
		}

		public void Dispose()
		{
			this.Stop();
		}

		private void AcceptLoop()
		{
			TcpListener current = this.listener;
			try {
				while (true) {
					TcpClient client = current.AcceptTcpClient();
					ThreadPool.QueueUserWorkItem(delegate { this.Serve(client); });
				}
			} catch (SocketException) {
			} catch (ObjectDisposedException) {
			}
		}

		private void Serve(TcpClient client)
		{
			using (client) {
				try {
					NetworkStream stream = client.GetStream();
					StreamReader reader = new StreamReader(stream, Encoding.ASCII);
					string requestLine = reader.ReadLine();
					string line;
					while ((line = reader.ReadLine()) != null && line.Length > 0) {
					}
					int status;
					string contentType;
					string body = this.Answer(requestLine, out status, out contentType);
					byte[] content = Encoding.UTF8.GetBytes(body);
					string head = "HTTP/1.0 " + status + (status == 200 ? " OK" : status == 404 ? " Not Found" : " Bad Request") + "\r\n"
						+ "Content-Type: " + contentType + "\r\nContent-Length: " + content.Length + "\r\nConnection: close\r\n\r\n";
					byte[] headBytes = Encoding.ASCII.GetBytes(head);
					stream.Write(headBytes, 0, headBytes.Length);
					stream.Write(content, 0, content.Length);
					stream.Flush();
				} catch (IOException) {
				}
			}
		}

		/// <summary>The answer to one request line ("GET /taco.cgi?F0=CL&amp;F1=pw&amp;F2=A&amp;F4=600 HTTP/1.1").</summary>
		private string Answer(string requestLine, out int status, out string contentType)
		{
			status = 200;
			contentType = "text/html";
			string[] parts = (requestLine ?? "").Split(' ');
			if (parts.Length < 2 || parts[0] != "GET") {
				status = 400;
				return "";
			}
			string target = parts[1];
			string path = target;
			Dictionary<string, string> query = new Dictionary<string, string>();
			int mark = target.IndexOf('?');
			if (mark >= 0) {
				path = target.Substring(0, mark);
				foreach (string pair in target.Substring(mark + 1).Split('&')) {
					int equals = pair.IndexOf('=');
					if (equals > 0) {
						query[pair.Substring(0, equals)] = Uri.UnescapeDataString(pair.Substring(equals + 1).Replace('+', ' '));
					}
				}
			}
			lock (this.controller) {
				if (path == "/" || path == "/index.html") {
					return this.controller.HomePage();
				}
				if (path != "/taco.cgi") {
					status = 404;
					return "<html><body>Not found</body></html>";
				}
				string function = Value(query, "F0");
				if (function == "AH") {
					return this.controller.NextLiveView();
				}
				if (function != "CL") {
					status = 400;
					return "";
				}
				if (Value(query, "F1") != this.controller.Password) {
					return AegisController.LogonFailedPage();
				}
				string io = Value(query, "F2");
				if (io == null) {
					return this.controller.HomePage();
				}
				contentType = "text/xml";
				if (io == "0") {
					return this.controller.SystemBlock();
				}
				int count;
				if (!int.TryParse(Value(query, "F4"), NumberStyles.Integer, CultureInfo.InvariantCulture, out count)) {
					count = 1;
				}
				return this.controller.IOBlock(io, count);
			}
		}

		private static string Value(Dictionary<string, string> query, string key)
		{
			string value;
			return query.TryGetValue(key, out value) ? value : null;
		}
	}
}
