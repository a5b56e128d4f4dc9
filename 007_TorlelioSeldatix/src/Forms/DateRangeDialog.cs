/*
 * Collects a start and an end time for a log download. The constructor sets the start picker to
 * the caller's value and the end picker to the current time. Start and End read the pickers back
 * once the dialog closes.
 */
using System;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Asks for the span of the controller's I/O log to download: from the given start to now,
	/// unless the user picks other dates. OK returns DialogResult.OK with Start and End set.
	/// </summary>
	public class DateRangeDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelStart;
		private System.Windows.Forms.Label labelEnd;
		private System.Windows.Forms.DateTimePicker dateTimePickerStart;
		private System.Windows.Forms.DateTimePicker dateTimePickerEnd;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public DateRangeDialog(DateTime defaultStart)
		{
			InitializeComponent();

			// A value outside the picker's MinDate to MaxDate range makes this assignment throw.
			this.dateTimePickerStart.Value = defaultStart;
			this.dateTimePickerEnd.Value = DateTime.Now;
		}

		public DateTime Start
		{
			get { return this.dateTimePickerStart.Value; }
		}

		/// <summary>
		/// Both properties read the pickers live, so they hold whatever date and time of day the
		/// user left.
		/// </summary>
		public DateTime End
		{
			get { return this.dateTimePickerEnd.Value; }
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelStart = new System.Windows.Forms.Label();
			this.labelEnd = new System.Windows.Forms.Label();
			this.dateTimePickerStart = new System.Windows.Forms.DateTimePicker();
			this.dateTimePickerEnd = new System.Windows.Forms.DateTimePicker();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelStart
			// 
			this.labelStart.Location = new System.Drawing.Point(12, 15);
			this.labelStart.Name = "labelStart";
			this.labelStart.Size = new System.Drawing.Size(40, 20);
			this.labelStart.Text = "From:";
			// 
			// dateTimePickerStart
			// 
			this.dateTimePickerStart.CustomFormat = "MMMM d, yyyy h:mm tt";
			this.dateTimePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dateTimePickerStart.Location = new System.Drawing.Point(60, 12);
			this.dateTimePickerStart.Name = "dateTimePickerStart";
			this.dateTimePickerStart.Size = new System.Drawing.Size(200, 20);
			this.dateTimePickerStart.TabIndex = 0;
			// 
			// labelEnd
			// 
			this.labelEnd.Location = new System.Drawing.Point(12, 45);
			this.labelEnd.Name = "labelEnd";
			this.labelEnd.Size = new System.Drawing.Size(40, 20);
			this.labelEnd.Text = "To:";
			// 
			// dateTimePickerEnd
			// 
			this.dateTimePickerEnd.CustomFormat = "MMMM d, yyyy h:mm tt";
			this.dateTimePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dateTimePickerEnd.Location = new System.Drawing.Point(60, 42);
			this.dateTimePickerEnd.Name = "dateTimePickerEnd";
			this.dateTimePickerEnd.Size = new System.Drawing.Size(200, 20);
			this.dateTimePickerEnd.TabIndex = 1;
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(104, 76);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 2;
			this.buttonOK.Text = "OK";
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(185, 76);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// DateRangeDialog
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(272, 111);
			this.Controls.Add(this.labelStart);
			this.Controls.Add(this.dateTimePickerStart);
			this.Controls.Add(this.labelEnd);
			this.Controls.Add(this.dateTimePickerEnd);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DateRangeDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Download I/O Log";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
