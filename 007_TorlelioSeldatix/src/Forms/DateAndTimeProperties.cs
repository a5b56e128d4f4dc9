/*
 * Shows a controller's clock and lets the user set it. A one-second timer reloads the calendar and
 * time picker from controller.Date until the user edits either control by mouse, keyboard or the
 * sync button. From then on, isDirty is set and the timer moves the edited values forward itself.
 * OK and Apply join the calendar date with the picker time and write the result to the controller.
 * Apply also clears isDirty, so the display follows the controller again.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix.Forms
{
	public class DateAndTimeProperties : Form
	{
		private System.Windows.Forms.Button buttonSyncDateAndTime;
		private System.Windows.Forms.MonthCalendar monthCalendarControllerDate;
		private System.Windows.Forms.DateTimePicker dateTimePickerControllerTime;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonApply;
		private System.Windows.Forms.GroupBox groupBoxDate;
		private System.Windows.Forms.GroupBox groupBoxTime;
		private System.Windows.Forms.Timer timerControllerClock;
		private System.ComponentModel.IContainer components;

		private MultiflexSeriesController controller;
		/// <summary>
		/// Set by any edit and cleared by Load and Apply; it decides whether the timer reads from
		/// the controller or advances the user's values.
		/// </summary>
		private bool isDirty;

		public DateAndTimeProperties(MultiflexSeriesController controller)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.controller = controller;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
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
			this.components = new System.ComponentModel.Container();
			this.buttonSyncDateAndTime = new System.Windows.Forms.Button();
			this.monthCalendarControllerDate = new System.Windows.Forms.MonthCalendar();
			this.dateTimePickerControllerTime = new System.Windows.Forms.DateTimePicker();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonApply = new System.Windows.Forms.Button();
			this.groupBoxDate = new System.Windows.Forms.GroupBox();
			this.groupBoxTime = new System.Windows.Forms.GroupBox();
			this.timerControllerClock = new System.Windows.Forms.Timer(this.components);
			this.groupBoxDate.SuspendLayout();
			this.groupBoxTime.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonSyncDateAndTime
			// 
			this.buttonSyncDateAndTime.Location = new System.Drawing.Point(220, 144);
			this.buttonSyncDateAndTime.Name = "buttonSyncDateAndTime";
			this.buttonSyncDateAndTime.Size = new System.Drawing.Size(136, 23);
			this.buttonSyncDateAndTime.TabIndex = 7;
			this.buttonSyncDateAndTime.Text = "Sync with my computer";
			this.buttonSyncDateAndTime.Click += new System.EventHandler(this.buttonSyncDateAndTime_Click);
			// 
			// monthCalendarControllerDate
			// 
			this.monthCalendarControllerDate.Location = new System.Drawing.Point(11, 15);
			this.monthCalendarControllerDate.MaxDate = new System.DateTime(2100, 12, 31, 0, 0, 0, 0);
			this.monthCalendarControllerDate.MaxSelectionCount = 1;
			this.monthCalendarControllerDate.MinDate = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
			this.monthCalendarControllerDate.Name = "monthCalendarControllerDate";
			this.monthCalendarControllerDate.TabIndex = 1;
			this.monthCalendarControllerDate.MouseUp += new System.Windows.Forms.MouseEventHandler(this.monthCalendarControllerDate_MouseUp);
			this.monthCalendarControllerDate.KeyUp += new System.Windows.Forms.KeyEventHandler(this.clock_KeyUp);
			// 
			// dateTimePickerControllerTime
			// 
			this.dateTimePickerControllerTime.Checked = false;
			this.dateTimePickerControllerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
			this.dateTimePickerControllerTime.Location = new System.Drawing.Point(28, 40);
			this.dateTimePickerControllerTime.Name = "dateTimePickerControllerTime";
			this.dateTimePickerControllerTime.ShowUpDown = true;
			this.dateTimePickerControllerTime.Size = new System.Drawing.Size(88, 20);
			this.dateTimePickerControllerTime.TabIndex = 0;
			this.dateTimePickerControllerTime.Value = new System.DateTime(2005, 7, 19, 12, 17, 0, 0);
			this.dateTimePickerControllerTime.MouseUp += new System.Windows.Forms.MouseEventHandler(this.dateTimePickerControllerTime_MouseUp);
			this.dateTimePickerControllerTime.KeyUp += new System.Windows.Forms.KeyEventHandler(this.clock_KeyUp);
			// 
			// buttonOK
			// 
			this.buttonOK.Location = new System.Drawing.Point(144, 224);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(75, 23);
			this.buttonOK.TabIndex = 8;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.Location = new System.Drawing.Point(224, 224);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 9;
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// buttonApply
			// 
			this.buttonApply.Enabled = false;
			this.buttonApply.Location = new System.Drawing.Point(304, 224);
			this.buttonApply.Name = "buttonApply";
			this.buttonApply.Size = new System.Drawing.Size(75, 23);
			this.buttonApply.TabIndex = 10;
			this.buttonApply.Text = "Apply";
			this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
			// 
			// groupBoxDate
			// 
			this.groupBoxDate.Controls.Add(this.monthCalendarControllerDate);
			this.groupBoxDate.Location = new System.Drawing.Point(8, 8);
			this.groupBoxDate.Name = "groupBoxDate";
			this.groupBoxDate.Size = new System.Drawing.Size(200, 184);
			this.groupBoxDate.TabIndex = 11;
			this.groupBoxDate.TabStop = false;
			this.groupBoxDate.Text = "Date";
			// 
			// groupBoxTime
			// 
			this.groupBoxTime.Controls.Add(this.dateTimePickerControllerTime);
			this.groupBoxTime.Location = new System.Drawing.Point(216, 8);
			this.groupBoxTime.Name = "groupBoxTime";
			this.groupBoxTime.Size = new System.Drawing.Size(144, 100);
			this.groupBoxTime.TabIndex = 12;
			this.groupBoxTime.TabStop = false;
			this.groupBoxTime.Text = "Time";
			// 
			// timerControllerClock
			// 
			this.timerControllerClock.Enabled = true;
			this.timerControllerClock.Interval = 1000;
			this.timerControllerClock.Tick += new System.EventHandler(this.timerControllerClock_Tick);
			// 
			// DateAndTimeProperties
			// 
			this.AcceptButton = this.buttonOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(384, 254);
			this.ControlBox = false;
			this.Controls.Add(this.groupBoxTime);
			this.Controls.Add(this.groupBoxDate);
			this.Controls.Add(this.buttonApply);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.buttonSyncDateAndTime);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.Name = "DateAndTimeProperties";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Date and Time Properties";
			this.Load += new System.EventHandler(this.DateAndTimeProperties_Load);
			this.groupBoxDate.ResumeLayout(false);
			this.groupBoxTime.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			// Closes without committing, so any pending edit is dropped.
			Close();
		}

		private void timerControllerClock_Tick(object sender, System.EventArgs e)
		{
			if (this.isDirty == true)
			{
				// While edited, both controls advance by the timer interval, so a chosen 12:17:00
				// shows 12:17:01 one tick later and the pending value keeps running like a clock.
				dateTimePickerControllerTime.Value = dateTimePickerControllerTime.Value.AddMilliseconds(timerControllerClock.Interval);
				monthCalendarControllerDate.SelectionStart = monthCalendarControllerDate.SelectionStart.AddMilliseconds(timerControllerClock.Interval);
			}
			else
			{
				dateTimePickerControllerTime.Value = controller.Date;
				monthCalendarControllerDate.SelectionStart = controller.Date;
			}
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// Commits only when isDirty is set, then closes.
			CommitChanges();
			Close();
		}

		private bool CommitChanges()
		{
			bool changesMade = true;

			if (this.isDirty == true)
			{
				DateTime date = monthCalendarControllerDate.SelectionStart;
				DateTime time = dateTimePickerControllerTime.Value;
				// The date comes only from the calendar and the time only from the picker; for
				// example 19 July 2005 and 14:05:09 give "2005-7-19 14:05:09", which is parsed
				// back into one DateTime.
				string dateAndTime = date.ToString("yyyy-M-dd") + " " + time.ToString("HH:mm:ss");
				DateTime dateAndTimeValue = Convert.ToDateTime(dateAndTime);

				controller.Date = dateAndTimeValue;
				controller.UpdateClock();
			}

			return changesMade;
		}

		private void EnableApplyButton()
		{
			this.isDirty = true;
			buttonApply.Enabled = true;
		}

		private void buttonSyncDateAndTime_Click(object sender, System.EventArgs e)
		{
			EnableApplyButton();
			// Marking dirty keeps the next tick from overwriting the local time with the
			// controller's value.
			monthCalendarControllerDate.SelectionStart = DateTime.Now;
			dateTimePickerControllerTime.Value = DateTime.Now;
		}

		private void DateAndTimeProperties_Load(object sender, System.EventArgs e)
		{
			dateTimePickerControllerTime.Value = controller.Date;
			monthCalendarControllerDate.SelectionStart = controller.Date;
			buttonApply.Enabled = false;
			this.isDirty = false;
		}

		private void monthCalendarControllerDate_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			EnableApplyButton();
		}

		private void dateTimePickerControllerTime_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			EnableApplyButton();
		}

		/// <summary>
		/// A date or time typed with the keyboard is an edit as much as one made with the mouse.
		/// </summary>
		private void clock_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			EnableApplyButton();
		}

		private void buttonApply_Click(object sender, System.EventArgs e)
		{
			CommitChanges();
			buttonApply.Enabled = false;
			// With isDirty cleared, the next tick reloads both controls from controller.Date.
			this.isDirty = false;
		}
	}
}
