/*
 * Converts a count of readings a day into a log period. The up-down control runs from 1 to 288
 * readings (1440 / 5). Each change recomputes LogPeriod into the read-only box, and OK raises
 * OnAccept with that same value before closing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// "Calculate Log Period..." of the sensor and meter dialogs: the user says how many readings a
	/// day the controller should log, and the helper turns that into a log period in minutes
	/// (1440 / readings, within the dialogs' 5 to 1440 minute range). OK hands the period back
	/// through OnAccept; Cancel hands back nothing.
	/// </summary>
	public class LogPeriodHelper : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelReadingsPerDay;
		private System.Windows.Forms.NumericUpDown numericUpDownReadingsPerDay;
		private System.Windows.Forms.Label labelLogPeriod;
		private System.Windows.Forms.TextBox textBoxLogPeriod;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public delegate void OnAcceptHandler(decimal logPeriod, EventArgs e);
		/// <summary>
		/// Raised by OK with the calculated log period in minutes.
		/// </summary>
		public event OnAcceptHandler OnAccept;

		private const int MinutesPerDay = 1440;
		private const int MinimumLogPeriod = 5;

		/// <summary>
		/// Opens on the readings a day that the current log period gives.
		/// </summary>
		public LogPeriodHelper(int logPeriodMinutes)
		{
			InitializeComponent();

			if (logPeriodMinutes < MinimumLogPeriod)
				logPeriodMinutes = MinimumLogPeriod;
			// For example, a 60-minute period opens at 1440 / 60 = 24 readings. A period of 7
			// gives 205 by integer division. A period above 1440 gives 0, which Math.Max lifts to
			// 1.
			this.numericUpDownReadingsPerDay.Value = Math.Max(1, Math.Min(MinutesPerDay / MinimumLogPeriod, MinutesPerDay / logPeriodMinutes));
			// Needed even though setting Value shows the period: when the value stays at the
			// designer's 24, no ValueChanged fires.
			this.ShowLogPeriod();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelReadingsPerDay = new System.Windows.Forms.Label();
			this.numericUpDownReadingsPerDay = new System.Windows.Forms.NumericUpDown();
			this.labelLogPeriod = new System.Windows.Forms.Label();
			this.textBoxLogPeriod = new System.Windows.Forms.TextBox();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownReadingsPerDay)).BeginInit();
			this.SuspendLayout();
			// 
			// labelReadingsPerDay
			// 
			this.labelReadingsPerDay.Location = new System.Drawing.Point(12, 14);
			this.labelReadingsPerDay.Name = "labelReadingsPerDay";
			this.labelReadingsPerDay.Size = new System.Drawing.Size(150, 20);
			this.labelReadingsPerDay.Text = "Readings to log each day:";
			// 
			// numericUpDownReadingsPerDay
			// 
			this.numericUpDownReadingsPerDay.Location = new System.Drawing.Point(168, 12);
			this.numericUpDownReadingsPerDay.Maximum = new decimal(MinutesPerDay / MinimumLogPeriod);
			this.numericUpDownReadingsPerDay.Minimum = new decimal(1);
			this.numericUpDownReadingsPerDay.Name = "numericUpDownReadingsPerDay";
			this.numericUpDownReadingsPerDay.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownReadingsPerDay.TabIndex = 0;
			this.numericUpDownReadingsPerDay.Value = new decimal(24);
			this.numericUpDownReadingsPerDay.ValueChanged += new System.EventHandler(this.numericUpDownReadingsPerDay_ValueChanged);
			// 
			// labelLogPeriod
			// 
			this.labelLogPeriod.Location = new System.Drawing.Point(12, 44);
			this.labelLogPeriod.Name = "labelLogPeriod";
			this.labelLogPeriod.Size = new System.Drawing.Size(150, 20);
			this.labelLogPeriod.Text = "Log period (minutes):";
			// 
			// textBoxLogPeriod
			// 
			this.textBoxLogPeriod.Location = new System.Drawing.Point(168, 42);
			this.textBoxLogPeriod.Name = "textBoxLogPeriod";
			this.textBoxLogPeriod.ReadOnly = true;
			this.textBoxLogPeriod.Size = new System.Drawing.Size(64, 20);
			this.textBoxLogPeriod.TabStop = false;
			// 
			// buttonOK
			// 
			this.buttonOK.Location = new System.Drawing.Point(76, 80);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 1;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(157, 80);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 2;
			this.buttonCancel.Text = "Cancel";
			// 
			// LogPeriodHelper
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(246, 114);
			this.Controls.Add(this.labelReadingsPerDay);
			this.Controls.Add(this.numericUpDownReadingsPerDay);
			this.Controls.Add(this.labelLogPeriod);
			this.Controls.Add(this.textBoxLogPeriod);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LogPeriodHelper";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Calculate Log Period";
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownReadingsPerDay)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		/// <summary>
		/// Whole minutes: 1440 / readings, rounded, never under the 5-minute minimum.
		/// </summary>
		private decimal LogPeriod
		{
			get
			{
				// Math.Round on a decimal rounds halves to even. For example, 7 readings give
				// 205.71, which rounds to 206, while 64 readings give 22.5, which rounds to 22.
				decimal minutes = Math.Round(MinutesPerDay / this.numericUpDownReadingsPerDay.Value);
				return Math.Max(MinimumLogPeriod, Math.Min(MinutesPerDay, minutes));
			}
		}

		private void ShowLogPeriod()
		{
			this.textBoxLogPeriod.Text = this.LogPeriod.ToString();
		}

		private void numericUpDownReadingsPerDay_ValueChanged(object sender, System.EventArgs e)
		{
			this.ShowLogPeriod();
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// Without a subscriber the period is simply dropped.
			if (this.OnAccept != null)
				this.OnAccept(this.LogPeriod, EventArgs.Empty);
			this.DialogResult = DialogResult.OK;
			this.Close();
		}
	}
}
