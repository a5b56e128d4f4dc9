/*
 * Fills in the outgoing e-mail account form through its named controls while an SMTP sink listens
 * on a local port. It clicks Test and then Save, and checks the two confirmation boxes that
 * Modal.Run collects, the message the sink received and the row saved in tblEMailConfig.
 * Setup.Instance is then fetched again to check that the form shows the saved account, and that a
 * second Save changes that single row instead of adding one.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using dbWrapper;
using Seldatix.TestSupport;
using Xunit;

namespace Seldatix.Tests
{
	/// <summary>
	/// Tools &gt; Outgoing E-Mail Server: the account form sends its test message to Debian's SMTP sink and
	/// saves the account in tblEMailConfig.
	/// </summary>
	public class EmailTests
	{
		/// <summary>
		/// A new wrapper reads the whole table on each call, so the checks see what the form
		/// committed.
		/// </summary>
		private static DataTable EmailConfig()
		{
			DataAccessOleDbStyle db = new DataAccessOleDbStyle(TestDatabase.DefaultPath);
			db.NewConnection();
			DataSet ds = db.QueryWithDataset("SELECT * FROM tblEMailConfig", "t");
			db.CloseConnection();
			return ds.Tables[0];
		}

		[Fact]
		public void OutgoingEmailServerFormTestsAndSavesTheAccount()
		{
			// A fresh database, so the table starts without an account row.
			TestDatabase.Create();
			using (SmtpSink sink = new SmtpSink())
			{
				Torlelio.Seldatix.Email.Accounts.Setup setup = Torlelio.Seldatix.Email.Accounts.Setup.Instance;
				List<string> seen = Modal.Run(delegate
				{
					setup.Show();
					// Controls are looked up by name, so these strings must match the form's
					// control names.
					setup.Controls["textBoxServer"].Text = "127.0.0.1";
					setup.Controls["textBoxPort"].Text = sink.Port.ToString();
					setup.Controls["textBoxEmailAddress"].Text = "plant@example.test";
					setup.Controls["textBoxName"].Text = "Plant";
					((Button) setup.Controls["buttonTest"]).PerformClick();
					((Button) setup.Controls["buttonSave"]).PerformClick();
					setup.Close();
				});
				Assert.Equal(new string[] {"Outgoing E-Mail Server: A test message was sent to plant@example.test.", "Outgoing E-Mail Server: The outgoing e-mail server settings were saved."}, seen);

				string mail = Assert.Single(sink.Messages());
				Assert.Contains("Subject: Seldatix Test Message", mail);
				Assert.Contains("To: plant@example.test", mail);
				DataRow saved = Assert.Single(EmailConfig().Rows.Cast<DataRow>());
				Assert.Equal("127.0.0.1", saved["sSMTPServerAddress"]);
				// The port is stored as a number equal to the sink's port.
				Assert.Equal(sink.Port, saved["lSmtpServerPort"]);
				Assert.Equal("plant@example.test", saved["sEMailAddress"]);
				Assert.Equal(true, saved["bEnabled"]);

				// opened again, the form shows the saved account; Save now updates that row
				setup = Torlelio.Seldatix.Email.Accounts.Setup.Instance;
				Assert.Equal("plant@example.test", setup.Controls["textBoxEmailAddress"].Text);
				// The port is changed before Show, and the Save click writes it.
				setup.Controls["textBoxPort"].Text = "2525";
				seen = Modal.Run(delegate
				{
					setup.Show();
					((Button) setup.Controls["buttonSave"]).PerformClick();
					setup.Close();
				});
				// There is still a single row, now holding port 2525.
				Assert.Equal(2525, Assert.Single(EmailConfig().Rows.Cast<DataRow>())["lSmtpServerPort"]);
			}
		}
	}
}
