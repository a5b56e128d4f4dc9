/*
 * Exports one controller's stored readings to a CSV file. The constructor fixes the database path
 * and reads the controller's names to fill the heading and a default file path. Export runs the
 * joined readings query and writes a header plus one line a reading, and its click handler reports
 * the count or the exception text. Query opens a fresh connection on each call and binds the
 * controller ID to the one placeholder of whatever SQL it gets.
 */
using System;
using System.Data;
using JetOleDb;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms.Export
{
	/// <summary>
	/// "Export Data To Track3...": writes every reading of one controller's tests to a
	/// comma-separated file (one line a reading: system, controller, test, channel, unit, date,
	/// value), which Track3 imports.
	/// </summary>
	public class ExportData : System.Windows.Forms.Form
	{
		#region Class Members
		private int controllerID;
		private string databaseFilePath;
		private System.Windows.Forms.Label labelController;
		private System.Windows.Forms.Label labelSaveAs;
		private System.Windows.Forms.TextBox textBoxFilePath;
		private System.Windows.Forms.Button buttonBrowse;
		private System.Windows.Forms.Button buttonExport;
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		#endregion

		#region Constructor
		public ExportData(int controllerID)
		{
			this.InitializeComponent();
			this.controllerID = controllerID;
			// The database must exist here already, since the constructor queries it next.
			this.databaseFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Torlelio\Seldatix\Data\seldatix.mdb";

			string name = this.ReadControllerName();
			this.labelController.Text = "Controller: " + name;
			// The backslash between system and controller becomes a dot so it is not read as a
			// folder: for example, North\Pump 2 gives North.Pump 2.csv. An unknown controller
			// gives .csv.
			this.textBoxFilePath.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), name.Replace("\\", ".") + ".csv");
		}
		#endregion

		#region Methods
		/// <summary>Runs a query of this controller's rows (the controller's ID is its one parameter).</summary>
		private DataTable Query(string sql)
		{
			// Fill loads every row into the DataSet before the using block closes the connection,
			// so the returned table can still be read afterwards.
			using (OleDbConnection connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + this.databaseFilePath)) {
				connection.Open();
				OleDbCommand command = new OleDbCommand(sql, connection);
				// OleDb binds parameters by position, so the name is ignored and the ID fills the
				// query's only placeholder.
				command.Parameters.Add(new OleDbParameter("@controllerID", this.controllerID));
				DataSet ds = new DataSet();
				new OleDbDataAdapter(command).Fill(ds, "Rows");
				return ds.Tables["Rows"];
			}
		}

		/// <summary>"System\Controller" of the controller being exported.</summary>
		private string ReadControllerName()
		{
			DataTable rows = this.Query("SELECT s.sSystemName, c.sControllerName FROM tblController c INNER JOIN tblSystem s ON c.lSystemID = s.lSystemID WHERE c.lControllerID = ?");
			return rows.Rows.Count == 0 ? "" : rows.Rows[0]["sSystemName"] + "\\" + rows.Rows[0]["sControllerName"];
		}

		/// <summary>Writes the controller's readings to <paramref name="filePath"/> and returns how many there were.</summary>
		private int Export(string filePath)
		{
			// Deleted tests are left out. Sorting by channel, test and date keeps each series
			// together in time order.
			DataTable rows = this.Query("SELECT s.sSystemName, c.sControllerName, t.sTestName, t.sChannel, t.sUOM, d.dtAdded, d.lTestData"
				+ " FROM ((tblTestData d INNER JOIN tblTest t ON d.lTestID = t.lTestID) INNER JOIN tblController c ON t.lControllerID = c.lControllerID)"
				+ " INNER JOIN tblSystem s ON c.lSystemID = s.lSystemID"
				+ " WHERE c.lControllerID = ? AND t.bDeleted = 0 ORDER BY t.sChannel, t.sTestName, d.dtAdded");
			// An existing file is overwritten. With Encoding.UTF8 the writer starts the file with
			// a byte-order mark.
			using (StreamWriter writer = new StreamWriter(filePath, false, Encoding.UTF8)) {
				writer.WriteLine("System,Controller,Test,Channel,Unit,Date,Value");
				foreach (DataRow row in rows.Rows) {
					// Date and value use the invariant culture so that no locale can put a comma
					// inside them: 3.5 stays 3.5 rather than 3,5. For that reason they skip Field,
					// and a null value gives an empty field.
					writer.WriteLine(string.Join(",", new string[] {
						Field(row["sSystemName"]), Field(row["sControllerName"]), Field(row["sTestName"]),
						Field(row["sChannel"]), Field(row["sUOM"]),
						Convert.ToDateTime(row["dtAdded"]).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
						row["lTestData"] == DBNull.Value ? "" : Convert.ToDouble(row["lTestData"]).ToString(CultureInfo.InvariantCulture) }));
				}
			}
			// The count excludes the header line.
			return rows.Rows.Count;
		}

		/// <summary>A CSV field: quoted when it holds a comma, a quote or a line break.</summary>
		private static string Field(object value)
		{
			string text = value == DBNull.Value ? "" : value.ToString();
			// For example, the text a"b,c becomes "a""b,c". Text without those characters is
			// returned as it is.
			if (text.IndexOfAny(new char[] { ',', '"', '\r', '\n' }) >= 0) {
				text = "\"" + text.Replace("\"", "\"\"") + "\"";
			}
			return text;
		}
		#endregion

		#region Event Handlers
		private void buttonBrowse_Click(object sender, EventArgs e)
		{
			// The save dialog opens on the path already typed.
			this.saveFileDialog1.FileName = this.textBoxFilePath.Text;
			if (this.saveFileDialog1.ShowDialog() == DialogResult.OK) {
				this.textBoxFilePath.Text = this.saveFileDialog1.FileName;
			}
		}

		private void buttonExport_Click(object sender, EventArgs e)
		{
			try {
				int count = this.Export(this.textBoxFilePath.Text);
				MessageBox.Show(count + " readings have been exported to " + this.textBoxFilePath.Text, "Export Data", MessageBoxButtons.OK, MessageBoxIcon.Information);
			} catch (Exception ex) {
				MessageBox.Show(ex.Message, "Export Data Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void buttonClose_Click(object sender, EventArgs e)
		{
			this.Close();
		}
		#endregion

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelController = new System.Windows.Forms.Label();
			this.labelSaveAs = new System.Windows.Forms.Label();
			this.textBoxFilePath = new System.Windows.Forms.TextBox();
			this.buttonBrowse = new System.Windows.Forms.Button();
			this.buttonExport = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.SuspendLayout();
			// 
			// labelController
			// 
			this.labelController.Location = new System.Drawing.Point(12, 12);
			this.labelController.Name = "labelController";
			this.labelController.Size = new System.Drawing.Size(440, 20);
			this.labelController.TabIndex = 0;
			// 
			// labelSaveAs
			// 
			this.labelSaveAs.Location = new System.Drawing.Point(12, 44);
			this.labelSaveAs.Name = "labelSaveAs";
			this.labelSaveAs.Size = new System.Drawing.Size(60, 20);
			this.labelSaveAs.TabIndex = 1;
			this.labelSaveAs.Text = "Save as:";
			// 
			// textBoxFilePath
			// 
			this.textBoxFilePath.Location = new System.Drawing.Point(76, 42);
			this.textBoxFilePath.Name = "textBoxFilePath";
			this.textBoxFilePath.Size = new System.Drawing.Size(296, 20);
			this.textBoxFilePath.TabIndex = 2;
			// 
			// buttonBrowse
			// 
			this.buttonBrowse.Location = new System.Drawing.Point(378, 40);
			this.buttonBrowse.Name = "buttonBrowse";
			this.buttonBrowse.Size = new System.Drawing.Size(75, 23);
			this.buttonBrowse.TabIndex = 3;
			this.buttonBrowse.Text = "Browse...";
			this.buttonBrowse.Click += new System.EventHandler(this.buttonBrowse_Click);
			// 
			// buttonExport
			// 
			this.buttonExport.Location = new System.Drawing.Point(297, 80);
			this.buttonExport.Name = "buttonExport";
			this.buttonExport.Size = new System.Drawing.Size(75, 23);
			this.buttonExport.TabIndex = 4;
			this.buttonExport.Text = "Export";
			this.buttonExport.Click += new System.EventHandler(this.buttonExport_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(378, 80);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(75, 23);
			this.buttonClose.TabIndex = 5;
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// saveFileDialog1
			// 
			this.saveFileDialog1.DefaultExt = "csv";
			this.saveFileDialog1.Filter = "Track3 data (*.csv)|*.csv|All files (*.*)|*.*";
			// 
			// ExportData
			// 
			this.AcceptButton = this.buttonExport;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(465, 115);
			this.Controls.Add(this.labelController);
			this.Controls.Add(this.labelSaveAs);
			this.Controls.Add(this.textBoxFilePath);
			this.Controls.Add(this.buttonBrowse);
			this.Controls.Add(this.buttonExport);
			this.Controls.Add(this.buttonClose);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ExportData";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Export Data To Track3";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
