/*
 * Shows a small centred dialog with a bold status label above a progress bar, driven step by step
 * by a caller doing work. The caller sets Minimum and Maximum, then advances the bar with
 * Increment or ProgressValue and sets Status. Status and Increment both force a repaint, so the
 * dialog stays current while the caller's loop holds the UI thread.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for frmProgress.
	/// </summary>
	public class frmProgress : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private int minimum;
		private int maximum;

		public System.Windows.Forms.ProgressBar progressBarStatus;
		public System.Windows.Forms.Label labelStatus;
		private string status;
		private bool noBorder = false;


		public int Minimum
		{
			set
			{
				minimum = value;
				progressBarStatus.Minimum = value;
			}
		}

		public int Maximum
		{ 
			set
			{
				maximum = value;
				progressBarStatus.Maximum = value;
			}
		}

		public string Status
		{
			set
			{
				status = value;
				labelStatus.Text = value;
				// Redraws the label at once rather than waiting for the next paint message, which
				// a busy UI thread would not get to.
				labelStatus.Refresh();
			}
		}

		public bool NoBorder
		{
			set
			{
				noBorder = value;
				if (value) this.FormBorderStyle = FormBorderStyle.None; 
				else       this.FormBorderStyle = FormBorderStyle.FixedDialog;
			}
		}

		public string Title
		{
			get
			{
				return this.Text;
			}

			set
			{
				this.Text = value;
			}
		}

		/// <summary>
		/// Adds one to the bar but stops at Maximum, so extra calls are ignored instead of
		/// throwing; with Maximum 10 and Value 10 the value stays 10. DoEvents then handles pending
		/// window messages so the bar repaints before the caller's work resumes.
		/// </summary>
		public void Increment()
		{
			int newValue = progressBarStatus.Value + 1;
			if (newValue <= progressBarStatus.Maximum) progressBarStatus.Value += 1;
			Application.DoEvents();
		}

		public frmProgress()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		public int ProgressValue
		{
			set
			{
				// ProgressBar throws ArgumentOutOfRangeException for values outside
				// Minimum..Maximum, so set those first.
				progressBarStatus.Value = value;
			}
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmProgress));
			this.progressBarStatus = new System.Windows.Forms.ProgressBar();
			this.labelStatus = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// progressBarStatus
			// 
			this.progressBarStatus.Anchor = (((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.progressBarStatus.Location = new System.Drawing.Point(8, 56);
			this.progressBarStatus.Name = "progressBarStatus";
			this.progressBarStatus.Size = new System.Drawing.Size(352, 23);
			this.progressBarStatus.TabIndex = 0;
			// 
			// labelStatus
			// 
			this.labelStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, (System.Drawing.FontStyle.Bold), System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelStatus.ForeColor = System.Drawing.Color.Blue;
			this.labelStatus.Location = new System.Drawing.Point(8, 8);
			this.labelStatus.Name = "labelStatus";
			this.labelStatus.Size = new System.Drawing.Size(352, 40);
			this.labelStatus.TabIndex = 1;
			// 
			// frmProgress
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(368, 86);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.labelStatus,
																		  this.progressBarStatus});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.Name = "frmProgress";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Progress";
			this.Deactivate += new System.EventHandler(this.frmProgress_Deactivate);
			this.Activated += new System.EventHandler(this.frmProgress_Activated);
			this.ResumeLayout(false);

		}
		#endregion

		private void frmProgress_Deactivate(object sender, System.EventArgs e)
		{
		}

		private void frmProgress_Activated(object sender, System.EventArgs e)
		{
		}


	}
}
