/*
 * Edits the outgoing SMTP account in one reusable window. The constructor fills the text boxes
 * from a newly constructed SmtpServer. Test and Save each build a new SmtpServer from the boxes
 * through ReadSettings, then hand it to that object's own TestServerSettings or Add. ReadSettings
 * is the only validation step, and a null from it stops either button before anything is sent or
 * stored.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Email.Accounts
{
	/// <summary>
	/// Tools &gt; Outgoing E-Mail Server: the SMTP account AutoPoll sends through (tblEMailConfig).
	/// Test sends a message with the settings as typed; Save stores them. One window at a time.
	/// </summary>
	public class Setup : Form
	{
		#region Members
		private static Setup instance = null;
		private static readonly object padlock = new object();

		private Label labelServer;
		private Label labelPort;
		private Label labelEmailAddress;
		private Label labelName;
		private Label labelUserName;
		private Label labelPassword;
		private TextBox textBoxServer;
		private TextBox textBoxPort;
		private TextBox textBoxEmailAddress;
		private TextBox textBoxName;
		private TextBox textBoxUserName;
		private TextBox textBoxPassword;
		private CheckBox checkBoxEnabled;
		private Button buttonTest;
		private Button buttonSave;
		private Button buttonClose;
		#endregion

		public Setup()
		{
			InitializeComponent();
			LoadSettings();
		}

		/// <summary>
		/// Creates the form on first use, and again once the previous one has been disposed, as
		/// happens when a shown form is closed; the lock keeps two callers from each creating one.
		/// </summary>
		public static Setup Instance
		{
			get
			{
				lock (padlock)
				{
					if (instance == null || instance.IsDisposed)
						instance = new Setup();
					return instance;
				}
			}
		}

		#region Methods
		private void LoadSettings()
		{
			SmtpServer server = new SmtpServer();
			this.textBoxServer.Text = server.SmtpServerAddress;
			// A stored port of zero or less is shown as 25.
			this.textBoxPort.Text = server.SmtpServerPort > 0 ? server.SmtpServerPort.ToString() : "25";
			this.textBoxEmailAddress.Text = server.EmailAddress;
			this.textBoxName.Text = server.Name;
			this.textBoxUserName.Text = server.UserName;
			this.textBoxPassword.Text = server.Password;
			// The box starts checked when EmailConfigID is zero or less, whatever Enabled holds;
			// otherwise it shows the stored Enabled value.
			this.checkBoxEnabled.Checked = server.EmailConfigID <= 0 || server.Enabled;
		}

		/// <summary>
		/// The saved account with the typed settings over it (so Add updates the saved row); null
		/// when the port is not a number.
		/// </summary>
		private SmtpServer ReadSettings()
		{
			int port;
			// Rejects text that is not a whole number and any number below 1, so "abc", "" and "0"
			// all give the warning and null.
			if (!Int32.TryParse(this.textBoxPort.Text.Trim(), out port) || port <= 0)
			{
				MessageBox.Show("Please enter the port number of the SMTP server.", "Outgoing E-Mail Server", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return null;
			}
			SmtpServer server = new SmtpServer();
			server.SmtpServerAddress = this.textBoxServer.Text.Trim();
			server.SmtpServerPort = port;
			server.EmailAddress = this.textBoxEmailAddress.Text.Trim();
			server.Name = this.textBoxName.Text.Trim();
			server.UserName = this.textBoxUserName.Text.Trim();
			// Unlike the other fields, the password is not trimmed, so leading or trailing spaces
			// are kept.
			server.Password = this.textBoxPassword.Text;
			server.Enabled = this.checkBoxEnabled.Checked;
			return server;
		}
		#endregion

		#region Event Handlers
		private void buttonTest_Click(object sender, EventArgs e)
		{
			SmtpServer server = ReadSettings();
			if (server == null)
				return;

			// The test send runs on the UI thread, so the wait cursor is the only feedback until
			// it returns.
			Cursor = Cursors.WaitCursor;
			bool sent = server.TestServerSettings(server);
			Cursor = Cursors.Default;

			if (sent)
				MessageBox.Show("A test message was sent to " + server.EmailAddress + ".", "Outgoing E-Mail Server", MessageBoxButtons.OK, MessageBoxIcon.Information);
			else
				MessageBox.Show("The test message could not be sent. Check the server, port, e-mail address, user name and password.", "Outgoing E-Mail Server", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		private void buttonSave_Click(object sender, EventArgs e)
		{
			SmtpServer server = ReadSettings();
			if (server == null)
				return;

			if (server.Add(server))
				MessageBox.Show("The outgoing e-mail server settings were saved.", "Outgoing E-Mail Server", MessageBoxButtons.OK, MessageBoxIcon.Information);
			else
				MessageBox.Show("The outgoing e-mail server settings could not be saved.", "Outgoing E-Mail Server", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		private void buttonClose_Click(object sender, EventArgs e)
		{
			Close();
		}
		#endregion

		#region Designer
		/// <summary>
		/// Lays out the six label and text-box pairs in rows 28 pixels apart, with tab order 0 to
		/// 5; the Password box lands at y 152, just above the check box at 182. Enter triggers Save
		/// and Escape triggers Close.
		/// </summary>
		private void InitializeComponent()
		{
			this.labelServer = new Label();
			this.labelPort = new Label();
			this.labelEmailAddress = new Label();
			this.labelName = new Label();
			this.labelUserName = new Label();
			this.labelPassword = new Label();
			this.textBoxServer = new TextBox();
			this.textBoxPort = new TextBox();
			this.textBoxEmailAddress = new TextBox();
			this.textBoxName = new TextBox();
			this.textBoxUserName = new TextBox();
			this.textBoxPassword = new TextBox();
			this.checkBoxEnabled = new CheckBox();
			this.buttonTest = new Button();
			this.buttonSave = new Button();
			this.buttonClose = new Button();
			this.SuspendLayout();

			Label[] labels = new Label[] {this.labelServer, this.labelPort, this.labelEmailAddress, this.labelName, this.labelUserName, this.labelPassword};
			string[] texts = new string[] {"SMTP server:", "Port:", "E-mail address:", "Display name:", "User name:", "Password:"};
			string[] names = new string[] {"textBoxServer", "textBoxPort", "textBoxEmailAddress", "textBoxName", "textBoxUserName", "textBoxPassword"};
			TextBox[] boxes = new TextBox[] {this.textBoxServer, this.textBoxPort, this.textBoxEmailAddress, this.textBoxName, this.textBoxUserName, this.textBoxPassword};
			for (int x = 0; x < labels.Length; x++)
			{
				labels[x].Location = new Point(12, 15 + x * 28);
				labels[x].Size = new Size(100, 20);
				labels[x].Text = texts[x];
				boxes[x].Location = new Point(115, 12 + x * 28);
				boxes[x].Size = new Size(220, 20);
				boxes[x].TabIndex = x;
				boxes[x].Name = names[x];
				this.Controls.Add(labels[x]);
				this.Controls.Add(boxes[x]);
			}
			this.textBoxPort.Size = new Size(60, 20);
			this.textBoxPassword.PasswordChar = '*';

			this.checkBoxEnabled.Name = "checkBoxEnabled";
			this.checkBoxEnabled.Location = new Point(115, 182);
			this.checkBoxEnabled.Size = new Size(220, 20);
			this.checkBoxEnabled.Text = "Enabled";
			this.checkBoxEnabled.TabIndex = 6;

			this.buttonTest.Name = "buttonTest";
			this.buttonTest.Location = new Point(98, 215);
			this.buttonTest.Size = new Size(75, 23);
			this.buttonTest.Text = "Test";
			this.buttonTest.TabIndex = 7;
			this.buttonTest.Click += new EventHandler(this.buttonTest_Click);

			this.buttonSave.Name = "buttonSave";
			this.buttonSave.Location = new Point(179, 215);
			this.buttonSave.Size = new Size(75, 23);
			this.buttonSave.Text = "Save";
			this.buttonSave.TabIndex = 8;
			this.buttonSave.Click += new EventHandler(this.buttonSave_Click);

			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Location = new Point(260, 215);
			this.buttonClose.Size = new Size(75, 23);
			this.buttonClose.Text = "Close";
			this.buttonClose.TabIndex = 9;
			this.buttonClose.Click += new EventHandler(this.buttonClose_Click);

			this.AcceptButton = this.buttonSave;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new Size(350, 252);
			this.Controls.Add(this.checkBoxEnabled);
			this.Controls.Add(this.buttonTest);
			this.Controls.Add(this.buttonSave);
			this.Controls.Add(this.buttonClose);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Outgoing E-Mail Server";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
