/*
 * Holds labels and a Cancel button that the dialing code fills and wires. No close logic lives
 * here, and with the control box hidden only code can close the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Status window shown while the modem dials a controller: the number, the COM port, the state,
	/// and a Cancel button (the modem link hangs up on its Click).
	/// </summary>
	public class DialingController : System.Windows.Forms.Form
	{
		/// <summary>
		/// Public so the caller writes the texts directly.
		/// </summary>
		public System.Windows.Forms.Label labelPhoneNumber;
		public System.Windows.Forms.Label labelComPort;
		public System.Windows.Forms.Label labelStatus;
		public System.Windows.Forms.Button buttonCancel;

		public DialingController()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelPhoneNumber = new System.Windows.Forms.Label();
			this.labelComPort = new System.Windows.Forms.Label();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelPhoneNumber
			// 
			this.labelPhoneNumber.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
			this.labelPhoneNumber.Location = new System.Drawing.Point(8, 8);
			this.labelPhoneNumber.Name = "labelPhoneNumber";
			this.labelPhoneNumber.Size = new System.Drawing.Size(264, 20);
			this.labelPhoneNumber.TabIndex = 0;
			// 
			// labelComPort
			// 
			this.labelComPort.Location = new System.Drawing.Point(8, 32);
			this.labelComPort.Name = "labelComPort";
			this.labelComPort.Size = new System.Drawing.Size(264, 20);
			this.labelComPort.TabIndex = 1;
			// 
			// labelStatus
			// 
			this.labelStatus.ForeColor = System.Drawing.Color.Blue;
			this.labelStatus.Location = new System.Drawing.Point(8, 56);
			this.labelStatus.Name = "labelStatus";
			this.labelStatus.Size = new System.Drawing.Size(264, 20);
			this.labelStatus.TabIndex = 2;
			// 
			// buttonCancel
			// 
			this.buttonCancel.Location = new System.Drawing.Point(197, 84);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(75, 23);
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// DialingController
			// 
			this.ClientSize = new System.Drawing.Size(280, 115);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.labelPhoneNumber,
																		  this.labelComPort,
																		  this.labelStatus,
																		  this.buttonCancel});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DialingController";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Dialing Controller";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
