/*
 * Test form that lets the user pick an XML file, reads it into a new DataSet and shows one of its
 * tables in a grid. The read-only path box only echoes the last chosen file. LoadDataSet lets
 * other code bind any DataSet to the same grid.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

namespace Torlelio.Seldatix.Testing.Database
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonLoadXMLFile;
		private System.Windows.Forms.TextBox textBoxXMLFilePath;
		private System.Windows.Forms.GroupBox groupBoxXMLFilePath;
		private System.Windows.Forms.DataGrid dataGridXMLViewer;
		private System.Windows.Forms.GroupBox groupBoxXMLViewer;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.OpenFileDialog openFileDialogLoadXMLFile;
		private System.Windows.Forms.TextBox textBoxDatabaseQueries;
		private System.Windows.Forms.GroupBox groupBoxDatabaseQueries;
		private System.Data.DataSet dsXMLFile;
		
		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.buttonLoadXMLFile = new System.Windows.Forms.Button();
			this.textBoxXMLFilePath = new System.Windows.Forms.TextBox();
			this.groupBoxXMLFilePath = new System.Windows.Forms.GroupBox();
			this.dataGridXMLViewer = new System.Windows.Forms.DataGrid();
			this.groupBoxXMLViewer = new System.Windows.Forms.GroupBox();
			this.openFileDialogLoadXMLFile = new System.Windows.Forms.OpenFileDialog();
			this.textBoxDatabaseQueries = new System.Windows.Forms.TextBox();
			this.groupBoxDatabaseQueries = new System.Windows.Forms.GroupBox();
			this.groupBoxXMLFilePath.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridXMLViewer)).BeginInit();
			this.groupBoxXMLViewer.SuspendLayout();
			this.groupBoxDatabaseQueries.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonLoadXMLFile
			// 
			this.buttonLoadXMLFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonLoadXMLFile.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonLoadXMLFile.Location = new System.Drawing.Point(552, 24);
			this.buttonLoadXMLFile.Name = "buttonLoadXMLFile";
			this.buttonLoadXMLFile.Size = new System.Drawing.Size(96, 23);
			this.buttonLoadXMLFile.TabIndex = 0;
			this.buttonLoadXMLFile.Text = "Load XML File";
			this.buttonLoadXMLFile.Click += new System.EventHandler(this.buttonLoadXMLFile_Click);
			// 
			// textBoxXMLFilePath
			// 
			this.textBoxXMLFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxXMLFilePath.Location = new System.Drawing.Point(24, 25);
			this.textBoxXMLFilePath.Name = "textBoxXMLFilePath";
			this.textBoxXMLFilePath.ReadOnly = true;
			this.textBoxXMLFilePath.Size = new System.Drawing.Size(520, 20);
			this.textBoxXMLFilePath.TabIndex = 1;
			this.textBoxXMLFilePath.Text = "";
			// 
			// groupBoxXMLFilePath
			// 
			this.groupBoxXMLFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.groupBoxXMLFilePath.Controls.AddRange(new System.Windows.Forms.Control[] {
																							  this.buttonLoadXMLFile,
																							  this.textBoxXMLFilePath});
			this.groupBoxXMLFilePath.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBoxXMLFilePath.Location = new System.Drawing.Point(8, 8);
			this.groupBoxXMLFilePath.Name = "groupBoxXMLFilePath";
			this.groupBoxXMLFilePath.Size = new System.Drawing.Size(656, 56);
			this.groupBoxXMLFilePath.TabIndex = 2;
			this.groupBoxXMLFilePath.TabStop = false;
			this.groupBoxXMLFilePath.Text = "Load XML File";
			// 
			// dataGridXMLViewer
			// 
			this.dataGridXMLViewer.DataMember = "";
			this.dataGridXMLViewer.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridXMLViewer.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dataGridXMLViewer.Location = new System.Drawing.Point(3, 16);
			this.dataGridXMLViewer.Name = "dataGridXMLViewer";
			this.dataGridXMLViewer.Size = new System.Drawing.Size(650, 301);
			this.dataGridXMLViewer.TabIndex = 3;
			// 
			// groupBoxXMLViewer
			// 
			this.groupBoxXMLViewer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.groupBoxXMLViewer.Controls.AddRange(new System.Windows.Forms.Control[] {
																							this.dataGridXMLViewer});
			this.groupBoxXMLViewer.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBoxXMLViewer.Location = new System.Drawing.Point(8, 72);
			this.groupBoxXMLViewer.Name = "groupBoxXMLViewer";
			this.groupBoxXMLViewer.Size = new System.Drawing.Size(656, 320);
			this.groupBoxXMLViewer.TabIndex = 4;
			this.groupBoxXMLViewer.TabStop = false;
			this.groupBoxXMLViewer.Text = "XML Viewer";
			// 
			// openFileDialogLoadXMLFile
			// 
			this.openFileDialogLoadXMLFile.Filter = "Multiflex log files (*.xml)|*.xml|All files (*.*)|*.*";
			// 
			// textBoxDatabaseQueries
			// 
			this.textBoxDatabaseQueries.Dock = System.Windows.Forms.DockStyle.Fill;
			this.textBoxDatabaseQueries.Location = new System.Drawing.Point(3, 16);
			this.textBoxDatabaseQueries.Multiline = true;
			this.textBoxDatabaseQueries.Name = "textBoxDatabaseQueries";
			this.textBoxDatabaseQueries.Size = new System.Drawing.Size(650, 125);
			this.textBoxDatabaseQueries.TabIndex = 5;
			this.textBoxDatabaseQueries.Text = "";
			// 
			// groupBoxDatabaseQueries
			// 
			this.groupBoxDatabaseQueries.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.groupBoxDatabaseQueries.Controls.AddRange(new System.Windows.Forms.Control[] {
																								  this.textBoxDatabaseQueries});
			this.groupBoxDatabaseQueries.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBoxDatabaseQueries.Location = new System.Drawing.Point(8, 392);
			this.groupBoxDatabaseQueries.Name = "groupBoxDatabaseQueries";
			this.groupBoxDatabaseQueries.Size = new System.Drawing.Size(656, 144);
			this.groupBoxDatabaseQueries.TabIndex = 6;
			this.groupBoxDatabaseQueries.TabStop = false;
			this.groupBoxDatabaseQueries.Text = "Database Queries";
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(672, 542);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.groupBoxDatabaseQueries,
																		  this.groupBoxXMLViewer,
																		  this.groupBoxXMLFilePath});
			this.Name = "Form1";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Form1";
			this.groupBoxXMLFilePath.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridXMLViewer)).EndInit();
			this.groupBoxXMLViewer.ResumeLayout(false);
			this.groupBoxDatabaseQueries.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void buttonLoadXMLFile_Click(object sender, System.EventArgs e)
		{
			if (openFileDialogLoadXMLFile.ShowDialog() == DialogResult.OK)
            {
				// A new DataSet on each load keeps tables from a previously loaded file out of the
				// new one.
				dsXMLFile = new DataSet("xml");
				String strXMLFilePath = openFileDialogLoadXMLFile.FileName;
				textBoxXMLFilePath.Text = strXMLFilePath;
				dsXMLFile.ReadXml(strXMLFilePath);
				dataGridXMLViewer.DataSource = dsXMLFile;
				// Binds the grid to the controller_history_cnd table only, so the chosen file must
				// produce a table of that name for rows to show.
				dataGridXMLViewer.DataMember = "controller_history_cnd";
            }
		}

		public void LoadDataSet(DataSet ds)
		{
			// DataMember is left as it was, so after a file load the grid still looks for the
			// controller_history_cnd table in ds.
			dataGridXMLViewer.DataSource = ds;
		}
	}
}
