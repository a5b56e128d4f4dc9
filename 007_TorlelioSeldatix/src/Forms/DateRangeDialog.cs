using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Asks for the first and last day of the history to download from the controller (Live View >
	/// Download Data). Start and End are whole days; the controller's download takes in the whole
	/// end day.
	/// </summary>
	public class DateRangeDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelStart;
		private System.Windows.Forms.Label labelEnd;
		private System.Windows.Forms.DateTimePicker dateTimePickerStart;
		private System.Windows.Forms.DateTimePicker dateTimePickerEnd;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		/// <summary>
		/// The range starts on the day of <paramref name="defaultStart"/> and ends today.
		/// </summary>
		public DateRangeDialog(DateTime defaultStart)
		{
			this.InitializeComponent();
			this.dateTimePickerStart.Value = defaultStart.Date;
			this.dateTimePickerEnd.Value = DateTime.Today;
		}

		public DateTime Start
		{
			get
			{
				return this.dateTimePickerStart.Value.Date;
			}
		}

		public DateTime End
		{
			get
			{
				return this.dateTimePickerEnd.Value.Date;
			}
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
			this.labelStart.Location = new System.Drawing.Point(12, 16);
			this.labelStart.Name = "labelStart";
			this.labelStart.Size = new System.Drawing.Size(60, 16);
			this.labelStart.Text = "From:";
			// 
			// dateTimePickerStart
			// 
			this.dateTimePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dateTimePickerStart.Location = new System.Drawing.Point(76, 12);
			this.dateTimePickerStart.Name = "dateTimePickerStart";
			this.dateTimePickerStart.Size = new System.Drawing.Size(120, 20);
			this.dateTimePickerStart.TabIndex = 0;
			// 
			// labelEnd
			// 
			this.labelEnd.Location = new System.Drawing.Point(12, 44);
			this.labelEnd.Name = "labelEnd";
			this.labelEnd.Size = new System.Drawing.Size(60, 16);
			this.labelEnd.Text = "To:";
			// 
			// dateTimePickerEnd
			// 
			this.dateTimePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dateTimePickerEnd.Location = new System.Drawing.Point(76, 40);
			this.dateTimePickerEnd.Name = "dateTimePickerEnd";
			this.dateTimePickerEnd.Size = new System.Drawing.Size(120, 20);
			this.dateTimePickerEnd.TabIndex = 1;
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(40, 76);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 2;
			this.buttonOK.Text = "OK";
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(121, 76);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// DateRangeDialog
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(212, 111);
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
			this.Text = "Download Data";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
