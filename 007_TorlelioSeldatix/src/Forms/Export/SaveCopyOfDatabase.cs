/*
 * A dialog that works on the application's working database file, whose path comes from a
 * CopyDatabase instance. Export copies that file to a path the user types or picks. Replace moves
 * the working file into a backup folder on the desktop, copies a chosen file into its place, and
 * then may run DBUpdater.exe. Each file operation runs through the shell with its own dialogs, and
 * errors are shown in message boxes rather than passed to the caller.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Torlelio.Seldatix.Data.Export;
using Microsoft.VisualBasic.FileIO;
using System.Diagnostics;

namespace Torlelio.Seldatix.Forms.Export
{
	public class SaveCopyOfDatabase : System.Windows.Forms.Form
	{
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Label labelHR;
		private System.Windows.Forms.Button buttonCreate;
		private System.Windows.Forms.Button buttonCancel;
		private System.ComponentModel.Container components;
		/// <summary>
		/// Supplies DatabaseLocation, which the constructor and the export, replace and open-folder
		/// handlers all read.
		/// </summary>
		private CopyDatabase copyDatabase = new CopyDatabase();
		private System.Windows.Forms.Label lblInstructions;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label lblDatabaseLocation;
		private System.Windows.Forms.TextBox textBoxFilePath;
		private System.Windows.Forms.Label labelSaveAs;
		private System.Windows.Forms.Button buttonBrowse;
		private System.Windows.Forms.GroupBox grpImportDatabase;
		private System.Windows.Forms.TextBox txtSourceDatabasePath;
		private System.Windows.Forms.Button btnFindDatabase;
		private System.Windows.Forms.Button btnReplaceDatabase;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Windows.Forms.Label lblWorkingDbLocation;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Button btnOpenDatabaseFolder;
		private System.Windows.Forms.OpenFileDialog openFileDialog2;
		private frmProgress progress = new frmProgress();

		public SaveCopyOfDatabase()
		{
			InitializeComponent();
			
			// Both labels show the working database path; they are set only here, and nothing
			// later in this form refreshes them.
			lblDatabaseLocation.Text = copyDatabase.DatabaseLocation;
			lblWorkingDbLocation.Text = lblDatabaseLocation.Text;
			// Default export target is seldatix.mdb on the user's desktop.
			textBoxFilePath.Text =
				Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + 
					"\\seldatix.mdb";
		}
		
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		//Required method for Designer support - do not modify
		//the contents of this method with the code editor.
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SaveCopyOfDatabase));
			this.buttonCreate = new System.Windows.Forms.Button();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.labelHR = new System.Windows.Forms.Label();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.lblInstructions = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.lblDatabaseLocation = new System.Windows.Forms.Label();
			this.textBoxFilePath = new System.Windows.Forms.TextBox();
			this.labelSaveAs = new System.Windows.Forms.Label();
			this.buttonBrowse = new System.Windows.Forms.Button();
			this.grpImportDatabase = new System.Windows.Forms.GroupBox();
			this.txtSourceDatabasePath = new System.Windows.Forms.TextBox();
			this.btnFindDatabase = new System.Windows.Forms.Button();
			this.btnReplaceDatabase = new System.Windows.Forms.Button();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.lblWorkingDbLocation = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.btnOpenDatabaseFolder = new System.Windows.Forms.Button();
			this.openFileDialog2 = new System.Windows.Forms.OpenFileDialog();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.groupBox1.SuspendLayout();
			this.grpImportDatabase.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonCreate
			// 
			this.buttonCreate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonCreate.Location = new System.Drawing.Point(242, 70);
			this.buttonCreate.Name = "buttonCreate";
			this.buttonCreate.Size = new System.Drawing.Size(114, 23);
			this.buttonCreate.TabIndex = 0;
			this.buttonCreate.Text = "Export database";
			this.buttonCreate.Click += new System.EventHandler(this.buttonCreate_Click);
			// 
			// pictureBox1
			// 
			this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location = new System.Drawing.Point(16, 16);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(130, 230);
			this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.pictureBox1.TabIndex = 5;
			this.pictureBox1.TabStop = false;
			// 
			// labelHR
			// 
			this.labelHR.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelHR.Location = new System.Drawing.Point(-3, 502);
			this.labelHR.Name = "labelHR";
			this.labelHR.Size = new System.Drawing.Size(690, 3);
			this.labelHR.TabIndex = 6;
			this.labelHR.Text = "label1";
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(604, 521);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 9;
			this.buttonCancel.Text = "Close";
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// lblInstructions
			// 
			this.lblInstructions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblInstructions.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblInstructions.Location = new System.Drawing.Point(161, 16);
			this.lblInstructions.Name = "lblInstructions";
			this.lblInstructions.Size = new System.Drawing.Size(518, 245);
			this.lblInstructions.TabIndex = 10;
			this.lblInstructions.Text = resources.GetString("lblInstructions.Text");
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.lblDatabaseLocation);
			this.groupBox1.Controls.Add(this.textBoxFilePath);
			this.groupBox1.Controls.Add(this.labelSaveAs);
			this.groupBox1.Controls.Add(this.buttonBrowse);
			this.groupBox1.Controls.Add(this.buttonCreate);
			this.groupBox1.Location = new System.Drawing.Point(16, 274);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(663, 105);
			this.groupBox1.TabIndex = 12;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Export Database";
			// 
			// lblDatabaseLocation
			// 
			this.lblDatabaseLocation.AutoSize = true;
			this.lblDatabaseLocation.Location = new System.Drawing.Point(124, 26);
			this.lblDatabaseLocation.Name = "lblDatabaseLocation";
			this.lblDatabaseLocation.Size = new System.Drawing.Size(59, 13);
			this.lblDatabaseLocation.TabIndex = 15;
			this.lblDatabaseLocation.Text = "db location";
			this.lblDatabaseLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxFilePath
			// 
			this.textBoxFilePath.Location = new System.Drawing.Point(44, 44);
			this.textBoxFilePath.Name = "textBoxFilePath";
			this.textBoxFilePath.Size = new System.Drawing.Size(493, 20);
			this.textBoxFilePath.TabIndex = 14;
			// 
			// labelSaveAs
			// 
			this.labelSaveAs.AutoSize = true;
			this.labelSaveAs.Location = new System.Drawing.Point(48, 26);
			this.labelSaveAs.Name = "labelSaveAs";
			this.labelSaveAs.Size = new System.Drawing.Size(82, 13);
			this.labelSaveAs.TabIndex = 13;
			this.labelSaveAs.Text = "Save a copy of ";
			this.labelSaveAs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// buttonBrowse
			// 
			this.buttonBrowse.Location = new System.Drawing.Point(543, 43);
			this.buttonBrowse.Name = "buttonBrowse";
			this.buttonBrowse.Size = new System.Drawing.Size(114, 23);
			this.buttonBrowse.TabIndex = 12;
			this.buttonBrowse.Text = "Change location...";
			this.buttonBrowse.Click += new System.EventHandler(this.buttonBrowse_Click);
			// 
			// grpImportDatabase
			// 
			this.grpImportDatabase.Controls.Add(this.lblWorkingDbLocation);
			this.grpImportDatabase.Controls.Add(this.label2);
			this.grpImportDatabase.Controls.Add(this.txtSourceDatabasePath);
			this.grpImportDatabase.Controls.Add(this.btnFindDatabase);
			this.grpImportDatabase.Controls.Add(this.btnReplaceDatabase);
			this.grpImportDatabase.Location = new System.Drawing.Point(16, 385);
			this.grpImportDatabase.Name = "grpImportDatabase";
			this.grpImportDatabase.Size = new System.Drawing.Size(663, 105);
			this.grpImportDatabase.TabIndex = 13;
			this.grpImportDatabase.TabStop = false;
			this.grpImportDatabase.Text = "Replace Database";
			// 
			// txtSourceDatabasePath
			// 
			this.txtSourceDatabasePath.Location = new System.Drawing.Point(44, 44);
			this.txtSourceDatabasePath.Name = "txtSourceDatabasePath";
			this.txtSourceDatabasePath.Size = new System.Drawing.Size(493, 20);
			this.txtSourceDatabasePath.TabIndex = 14;
			// 
			// btnFindDatabase
			// 
			this.btnFindDatabase.Location = new System.Drawing.Point(543, 43);
			this.btnFindDatabase.Name = "btnFindDatabase";
			this.btnFindDatabase.Size = new System.Drawing.Size(114, 23);
			this.btnFindDatabase.TabIndex = 12;
			this.btnFindDatabase.Text = "Find database ...";
			this.btnFindDatabase.Click += new System.EventHandler(this.btnFindDatabase_Click);
			// 
			// btnReplaceDatabase
			// 
			this.btnReplaceDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnReplaceDatabase.Location = new System.Drawing.Point(242, 70);
			this.btnReplaceDatabase.Name = "btnReplaceDatabase";
			this.btnReplaceDatabase.Size = new System.Drawing.Size(114, 23);
			this.btnReplaceDatabase.TabIndex = 0;
			this.btnReplaceDatabase.Text = "Replace database";
			this.btnReplaceDatabase.Click += new System.EventHandler(this.btnReplaceDatabase_Click);
			// 
			// openFileDialog1
			// 
			this.openFileDialog1.FileName = "openFileDialog1";
			// 
			// lblWorkingDbLocation
			// 
			this.lblWorkingDbLocation.AutoSize = true;
			this.lblWorkingDbLocation.Location = new System.Drawing.Point(92, 26);
			this.lblWorkingDbLocation.Name = "lblWorkingDbLocation";
			this.lblWorkingDbLocation.Size = new System.Drawing.Size(59, 13);
			this.lblWorkingDbLocation.TabIndex = 17;
			this.lblWorkingDbLocation.Text = "db location";
			this.lblWorkingDbLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(48, 26);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(50, 13);
			this.label2.TabIndex = 16;
			this.label2.Text = "Replace ";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// btnOpenDatabaseFolder
			// 
			this.btnOpenDatabaseFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOpenDatabaseFolder.Location = new System.Drawing.Point(12, 521);
			this.btnOpenDatabaseFolder.Name = "btnOpenDatabaseFolder";
			this.btnOpenDatabaseFolder.Size = new System.Drawing.Size(203, 23);
			this.btnOpenDatabaseFolder.TabIndex = 14;
			this.btnOpenDatabaseFolder.Text = "Open the Seldatix database folder";
			this.btnOpenDatabaseFolder.Click += new System.EventHandler(this.btnOpenDatabaseFolder_Click);
			// 
			// openFileDialog2
			// 
			this.openFileDialog2.FileName = "openFileDialog1";
			// 
			// SaveCopyOfDatabase
			// 
			this.AcceptButton = this.buttonCreate;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(688, 556);
			this.Controls.Add(this.btnOpenDatabaseFolder);
			this.Controls.Add(this.grpImportDatabase);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.lblInstructions);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.labelHR);
			this.Controls.Add(this.pictureBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SaveCopyOfDatabase";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Transfer Seldatix Database";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.grpImportDatabase.ResumeLayout(false);
			this.grpImportDatabase.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// Also runs when Enter is pressed, since this button is the form's AcceptButton.
		/// </summary>
		private void buttonCreate_Click(object sender, System.EventArgs e)
		{
			try 
			{
				// Only a path naming an existing folder is rejected. Any other text, including an
				// existing file, goes to CopyFile, where AllDialogs lets the shell show its own
				// progress and conflict prompts; cancelling one throws, as a failed copy does.
				if (!System.IO.Directory.Exists(textBoxFilePath.Text)) 
				{					
					FileSystem.CopyFile(copyDatabase.DatabaseLocation, textBoxFilePath.Text, UIOption.AllDialogs, UICancelOption.ThrowException );
					MessageBox.Show("You have successfully saved a copy of the Seldatix database at " + textBoxFilePath.Text, "Database Copy", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				else
				{
					MessageBox.Show("Invalid Path", "Database Copy Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}
			} 
			catch (Exception ex)
			{
				// Reports a failed or cancelled copy; no partial state is cleaned up here.
				MessageBox.Show(ex.Message, "Error copying database", MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}			
		}

		private void buttonBrowse_Click(object sender, System.EventArgs e)
		{
			// The picker starts in the Personal folder, although the default path in the text box
			// points at the Desktop; the text box changes only when the user clicks OK.
			saveFileDialog1.InitialDirectory=Environment.GetFolderPath(Environment.SpecialFolder.Personal);
			DialogResult result=saveFileDialog1.ShowDialog();
			if(result==DialogResult.OK)
			{
				textBoxFilePath.Text=saveFileDialog1.FileName;
			}
		}

		private void OpenFolder(string path)
		{
			System.IO.File.Open(path, System.IO.FileMode.Open);
		}

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btnFindDatabase_Click(object sender, System.EventArgs e)
		{
			openFileDialog1.InitialDirectory=Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
			openFileDialog1.FileName="";
			// Two filter entries; the .mdb entry is listed first, so the dialog opens with it
			// selected.
			openFileDialog1.Filter="Seldatix 3 Database(*.mdb;)|*.mdb;|All files (*.*)|*.*";
			DialogResult result=openFileDialog1.ShowDialog();
			if(result==DialogResult.OK)
			{
				txtSourceDatabasePath.Text=openFileDialog1.FileName;
			}
		}

		private void btnReplaceDatabase_Click(object sender, System.EventArgs e)
		{
			// Gates the three stages in order: back up the working file, copy the new file in, run
			// the updater. Each stage runs only if every earlier stage succeeded.
			bool ErrorOccurred = false;
			// A fixed path, so every replace uses the same backup file name inside the same
			// desktop folder.
			string backupPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\\Seldatix Database Backup\\seldatix.mdb";
			try 
			{					
				// Moving the working database out, not copying it, frees its path for the copy
				// below. If the move throws or is cancelled, the flag skips every later step and the
				// working file stays where it was.
				FileSystem.MoveFile(copyDatabase.DatabaseLocation, backupPath, UIOption.AllDialogs, UICancelOption.ThrowException );							
			} 
			catch (Exception ex)
			{
				ErrorOccurred = true;
				MessageBox.Show(ex.Message + "\r\nThe database was not successfully replaced.", "Error backing up database", MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}

			if (ErrorOccurred == false)
			{
				try 
				{					
					// If this copy fails or is cancelled after the move, the original is moved back
					// from the desktop backup folder.
					FileSystem.CopyFile(txtSourceDatabasePath.Text, copyDatabase.DatabaseLocation, UIOption.AllDialogs, UICancelOption.ThrowException );							
					MessageBox.Show("You have successfully replaced the Seldatix database.\r\n\r\nA backup of your original database has been saved on your desktop in 'Seldatix Database Backup'.", "Replace Seldatix Database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				} 
				catch (Exception ex)
				{
					ErrorOccurred = true;
					// Passing true for overwrite lets the backup replace whatever file the failed
					// copy may have left at the working path.
					FileSystem.MoveFile(backupPath, copyDatabase.DatabaseLocation, true);
					MessageBox.Show(ex.Message + "\r\nThe database was not successfully replaced.", "Error moving database", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}

				if (ErrorOccurred == false)
				{
					try
					{
						// The build places DBUpdater.exe beside Seldatix.exe; the updater is offered
						// only when found there.
						string updaterPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DBUpdater.exe");
						if (System.IO.File.Exists(updaterPath)) 
						{
							DialogResult answer = MessageBox.Show("Seldatix needs to update the new database.\r\n\r\nClick OK to update the database", "Run DBUpdater.exe", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);
							// If the user chooses Cancel, the new database stays in place without
							// being updated, and no further message is shown.
							if (answer == DialogResult.OK) 
							{
								Process exeProcess = new Process();
								exeProcess.StartInfo.FileName = updaterPath;
								// WaitForExit below blocks the UI thread, so this dialog does not
								// respond until the updater closes.
								exeProcess.Start();
								// Success is reported only once the updater has finished without error.
								exeProcess.WaitForExit();
								// A nonzero exit code is turned into an exception so that it
								// reaches the catch below. That catch reports the database as
								// replaced but not updated, and no rollback happens.
								if (exeProcess.ExitCode != 0)
									throw new Exception("DBUpdater.exe exited with code " + exeProcess.ExitCode + ".");
								MessageBox.Show("The database has been successfully updated.\r\n\r\nTo start using the new database, please restart Seldatix.", "Run DBUpdater.exe", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
							}
						}
					}
					catch (Exception ex) 
					{
						ErrorOccurred = true;
						MessageBox.Show(ex.Message + "\r\nThe database was successfully replaced, however the DBUpdater.exe program failed to update the new database.\r\nSeldatix may experience problems if you do not run the DBUpdater.exe program.", "Error updating database version", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					}
				}
			}
		}

		private void btnOpenDatabaseFolder_Click(object sender, System.EventArgs e)
		{
			// GetParentPath gives the folder that holds the working database, and Explorer opens
			// it. Explorer runs as a separate process and this call does not wait for it.
			Process.Start("explorer.exe", FileSystem.GetParentPath(copyDatabase.DatabaseLocation));
		}
	}

}
