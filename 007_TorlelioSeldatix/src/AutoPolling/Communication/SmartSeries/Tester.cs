/*
 * A Windows Forms test harness that links to one controller by telnet, modem or serial port, then
 * fetches its alarms or its historical data since midnight. btnConnect_Click reads both radio
 * groups, SetTelnetCommunication builds at most one of the telnet, modem or serial fields, and the
 * later handlers dispatch to the first non-null field in the order telnet, modem, serial.
 * telnet_OnConnect and telnet_OnDisconnect flip the buttons and status label: telnet objects raise
 * them through events, while the modem and serial paths call them directly.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.AutoPolling.Communication.SmartSeries
{
    using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
    public class Tester : System.Windows.Forms.Form
    {
        #region Fields
        /// <summary>
        /// After SetTelnetCommunication at most one of these three link fields is non-null; every
        /// dispatching handler tests them in this order.
        /// </summary>
        private ITelnet telnet = null;
        private IModem modem = null;
        private Serial serial = null;
        /// <summary>
        /// Designer container, released in Dispose.
        /// </summary>
        private IContainer components = null;
        private Button btnConnect;
        private Label label1;
        private Label label2;
        private TextBox txtIpAddress;
        private TextBox txtTelnetPort;
        private Label label3;
        private TextBox txtPassword;
        private Button btnDisconnect;
        private RadioButton rbtConTelnet;
        private GroupBox grpConnectMethod;
        private TextBox txtSerialPort;
        private Label label5;
        private TextBox txtModemPort;
        private Label label4;
        private RadioButton rbtConSerial;
        private RadioButton rbtConModem;
        private GroupBox grpControllerType;
        private RadioButton rbtSmartSeries;
        private RadioButton rbtMultiflex;
        private StatusStrip statusStrip1;
        private ToolStripStatusLabel tslConnectStatus;
        private Button btnGetAlarms;
        private Button btnGetData;
        private TextBox txtPhoneNumber;
        private Label label6;
        #endregion
        #region SetCommControls
        public Tester()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Wired to CheckedChanged of all three connect-method radios, so it enables only the
        /// inputs of the checked method; the phone number box is never toggled.
        /// </summary>
        private void ConnectMethod_Changed(object sender, EventArgs e)
        {
            txtIpAddress.Enabled = rbtConTelnet.Checked;
            txtTelnetPort.Enabled = rbtConTelnet.Checked;
            txtSerialPort.Enabled = rbtConSerial.Checked;
            txtModemPort.Enabled = rbtConModem.Checked;
        }
        /// <summary>
        /// Clears all three fields first so the get and disconnect handlers cannot reach a link
        /// from an earlier choice. Multiflex with Serial leaves all three null, since the Multiflex
        /// switch has no Serial case.
        /// </summary>
        private void SetTelnetCommunication(string controllerType, string connectionType)
        {
            telnet = null;
            modem = null;
            serial = null;
            switch (controllerType)
            {
                case "Multiflex":
                    switch (connectionType)
                    {
                        case "Telnet":
                        {
                            telnet = new AutoPolling.Communication.Multiflex.Telnet(); 
                            break;
                        }
                        case "Modem":
                            modem = new AutoPolling.Communication.Multiflex.Modem();
                            break;
                    }
                    break;
                case "SmartSeries":
                    switch (connectionType)
                    {
                        case "Telnet":
                            telnet = new Telnet();
                            break;
                        case "Modem":
                            modem = new AutoPolling.Communication.SmartSeries.Modem();
                            break;
                        case "Serial":
                            serial = new Serial();
                            break;

                    }
                    break;
            }
            // Only the telnet objects get event handlers here; the modem and serial paths call
            // telnet_OnConnect and telnet_OnDisconnect themselves.
            if (telnet != null)
            {
                telnet.OnConnect += new EventHandler(telnet_OnConnect);
                telnet.OnDisconnect += new EventHandler(telnet_OnDisconnect);
            }
        }
        /// <summary>
        /// The sender is ignored, so any link type can call this; Disconnect and both get buttons
        /// are set to the inverse of Connect, so the four buttons always change together.
        /// </summary>
        private void telnet_OnDisconnect(object sender, EventArgs e)
        {
            btnConnect.Enabled = true;
            btnDisconnect.Enabled = !btnConnect.Enabled;
            btnGetAlarms.Enabled = !btnConnect.Enabled;
            btnGetData.Enabled = !btnConnect.Enabled;
            tslConnectStatus.Text = "Disconnected";
        }
        private void telnet_OnConnect(object sender, EventArgs e)
        {
            btnConnect.Enabled = false;
            btnDisconnect.Enabled = !btnConnect.Enabled;
            btnGetAlarms.Enabled = !btnConnect.Enabled;
            btnGetData.Enabled = !btnConnect.Enabled;
            tslConnectStatus.Text = "Connected";
        }
        #endregion
        #region Connect
        private void btnConnect_Click(object sender, EventArgs e)
        {
            string controllerType;
            string connectionType;
            int status = -1;
            // These strings must match the case labels in SetTelnetCommunication exactly. With no
            // default case, a mismatch leaves every field null.
            controllerType = rbtMultiflex.Checked ? "Multiflex" : "SmartSeries";
            // Falls through to Serial when neither Telnet nor Modem is checked, matching the radio
            // group where one method is always checked (Serial by default).
            connectionType = rbtConTelnet.Checked ? "Telnet" : rbtConModem.Checked ? "Modem" : "Serial";
            SetTelnetCommunication(controllerType, connectionType);
            if (rbtConTelnet.Checked)
            {
                // Convert.ToInt32 throws on non-numeric or out-of-range port text such as "abc",
                // and nothing here catches it.
                status = telnet.Connect(txtIpAddress.Text, Convert.ToInt32(txtTelnetPort.Text));
                if (status < 0)
                {
                    status = telnet.LogOn(txtPassword.Text.Trim());
                }
            }
            if (rbtConModem.Checked)
            {
                modem.Phone = txtPhoneNumber.Text;
                // Convert.ToInt16 limits the port to the Int16 range; text above 32767 throws
                // OverflowException.
                modem.ComPort = Convert.ToInt16(txtModemPort.Text);
                if (!modem.Connect())
                {
                    MessageBox.Show("Error connecting to controller via Modem!");
                }
                else
                {
                    if (!modem.Logon(txtPassword.Text))
                    {
                        // A failed logon drops the line and resets the buttons to the disconnected
                        // state before the message appears.
                        modem.Disconnect();
                        telnet_OnDisconnect(modem, new EventArgs());
                        MessageBox.Show("Error Logging on to controller via Modem!");
                    }
                    else
                    {
                        telnet_OnConnect(modem, new EventArgs());
                    }
                }
            }
            // Only the SmartSeries has a serial link here, so a Multiflex leaves serial null.
            if (rbtConSerial.Checked && serial == null)
            {
                MessageBox.Show("Error connecting to controller via Serial!");
            }
            else if (rbtConSerial.Checked)
            {
                serial.ComPort = Convert.ToInt16(txtSerialPort.Text);
                if (!serial.Connect())
                {
                    MessageBox.Show("Error connecting to controller via Serial!");
                }
                else
                {
                    if (!serial.Logon(txtPassword.Text))
                    {
                        serial.Disconnect();
                        telnet_OnDisconnect(serial, new EventArgs());
                        MessageBox.Show("Error Logging on to controller via Serial!");
                    }
                    else
                    {
                        telnet_OnConnect(serial, new EventArgs());
                    }
                }
            }
            // status starts at -1 and only the telnet branch assigns it, so this block can run
            // only after a telnet attempt.
            if (status >= 0)
            {
                MessageBox.Show("Could not connect and/or logon");
                telnet.Disconnect();
            }
            
        }
        /// <summary>
        /// Wired to both controller-type radios, so it runs for the one unchecked and the one
        /// checked; both calls write the same defaults. AppSettings returns null for a missing key,
        /// leaving the address box empty.
        /// </summary>
        private void ControllerTypeChanged(object sender, EventArgs E)
        {
            if (rbtMultiflex.Checked)
            {
                txtTelnetPort.Text = "23";
                txtIpAddress.Text = System.Configuration.ConfigurationManager.AppSettings["TesterMultiflexAddress"];
            }
            else
            {
                txtTelnetPort.Text = "3001";
                txtIpAddress.Text = System.Configuration.ConfigurationManager.AppSettings["TesterSmartSeriesAddress"];
            }
        }
        /// <summary>
        /// Telnet relies on its own OnDisconnect event to reset the buttons, while modem and serial
        /// reset them here with the form as sender.
        /// </summary>
        private void btnDisconnect_Click(object sender, EventArgs e)
        {
            if (telnet != null)
            {
                telnet.Disconnect();
            }
            else if (modem != null)
            {
                modem.Disconnect();
                telnet_OnDisconnect(this, new EventArgs());
            }
            else if (serial != null)
            {
                serial.Disconnect();
                telnet_OnDisconnect(this, new EventArgs());
            }
        }
        #endregion
        /// <summary>
        /// Results go to the console only; Refresh repaints the form first. The timestamp format
        /// gives a 12-hour hour without a leading zero followed by the AM/PM marker.
        /// </summary>
        private void btnGetAlarms_Click(object sender, EventArgs e)
        {
            System.Collections.ArrayList alarms = null;
            if (telnet != null)
            {
                alarms = telnet.GetAlarms();
            }
            else if (modem != null)
            {
                alarms = modem.GetAlarms();
            }
            else if (serial != null)
            {
                alarms = serial.GetAlarms();
            }
            this.Refresh();
            if (alarms != null)
            {
                // The ArrayList is untyped, so each element is cast to Alarm as the loop reads it.
                foreach (Alarm alarm in alarms)
                {
                    Console.WriteLine("Alarm Info.... IOName: {0}, Activity: {1}, Time: {2}", alarm.IOName, alarm.Activity, alarm.Timestamp.ToString("yyyy-MM-dd h:mmtt"));
                }
            }
        }

        /// <summary>
        /// The Daily schedule is used only for its DataRange, last midnight until now; the DataSet
        /// is written as XML to HistoricalData.txd, a relative path resolved against the process's
        /// current directory.
        /// </summary>
        private void btnGetData_Click(object sender, EventArgs e)
        {
            Daily schedule = new Daily();
            schedule.DataRange = Schedule.DataHistoryRange.LastMidnightToNow;
            DataSet historicalData = null;
            if (telnet != null)
            {
                historicalData = telnet.GetHistoricalData(schedule);
            }
            else if (modem != null)
            {
                historicalData = modem.GetHistoricalData(schedule);
            }
            else if (serial != null)
            {
                historicalData = serial.GetHistoricalData(schedule);
            }

            historicalData.WriteXml("HistoricalData.txd");
        }
        #region Designer
        /// <summary>
        /// Standard designer disposal: managed components are released only when disposing is true,
        /// then the base Form cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Designer layout. The defaults are Serial and SmartSeries checked, with Disconnect and
        /// both get buttons disabled until a connect succeeds. The initial address and port 3001
        /// match what ControllerTypeChanged sets for SmartSeries.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnConnect = new Button();
            this.label1 = new Label();
            this.label2 = new Label();
            this.txtIpAddress = new TextBox();
            this.txtTelnetPort = new TextBox();
            this.label3 = new Label();
            this.txtPassword = new TextBox();
            this.btnDisconnect = new Button();
            this.rbtConTelnet = new RadioButton();
            this.grpConnectMethod = new GroupBox();
            this.txtPhoneNumber = new TextBox();
            this.label6 = new Label();
            this.txtSerialPort = new TextBox();
            this.txtModemPort = new TextBox();
            this.label5 = new Label();
            this.label4 = new Label();
            this.rbtConSerial = new RadioButton();
            this.rbtConModem = new RadioButton();
            this.grpControllerType = new GroupBox();
            this.rbtSmartSeries = new RadioButton();
            this.rbtMultiflex = new RadioButton();
            this.statusStrip1 = new StatusStrip();
            this.tslConnectStatus = new ToolStripStatusLabel();
            this.btnGetAlarms = new Button();
            this.btnGetData = new Button();
            this.grpConnectMethod.SuspendLayout();
            this.grpControllerType.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnConnect
            // 
            this.btnConnect.Location = new Point(361, 344);
            this.btnConnect.Name = "btnConnect";
            this.btnConnect.Size = new Size(75, 23);
            this.btnConnect.TabIndex = 0;
            this.btnConnect.Text = "Connect";
            this.btnConnect.UseVisualStyleBackColor = true;
            this.btnConnect.Click += new EventHandler(this.btnConnect_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new Point(99, 22);
            this.label1.Name = "label1";
            this.label1.Size = new Size(26, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Port";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new Point(260, 23);
            this.label2.Name = "label2";
            this.label2.Size = new Size(58, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "IP Address";
            // 
            // txtIpAddress
            // 
            this.txtIpAddress.Location = new Point(320, 19);
            this.txtIpAddress.Name = "txtIpAddress";
            this.txtIpAddress.Size = new Size(100, 20);
            this.txtIpAddress.TabIndex = 3;
            this.txtIpAddress.Text = System.Configuration.ConfigurationManager.AppSettings["TesterSmartSeriesAddress"];
            // 
            // txtTelnetPort
            // 
            this.txtTelnetPort.Location = new Point(125, 18);
            this.txtTelnetPort.Name = "txtTelnetPort";
            this.txtTelnetPort.Size = new Size(100, 20);
            this.txtTelnetPort.TabIndex = 4;
            this.txtTelnetPort.Text = "3001";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new Point(12, 22);
            this.label3.Name = "label3";
            this.label3.Size = new Size(53, 13);
            this.label3.TabIndex = 5;
            this.label3.Text = "Password";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new Point(71, 18);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new Size(53, 20);
            this.txtPassword.TabIndex = 6;
            this.txtPassword.Text = "<password>";
            // 
            // btnDisconnect
            // 
            this.btnDisconnect.Enabled = false;
            this.btnDisconnect.Location = new Point(280, 344);
            this.btnDisconnect.Name = "btnDisconnect";
            this.btnDisconnect.Size = new Size(75, 23);
            this.btnDisconnect.TabIndex = 7;
            this.btnDisconnect.Text = "Disconnect";
            this.btnDisconnect.UseVisualStyleBackColor = true;
            this.btnDisconnect.Click += new EventHandler(this.btnDisconnect_Click);
            // 
            // rbtConTelnet
            // 
            this.rbtConTelnet.AutoSize = true;
            this.rbtConTelnet.Location = new Point(6, 19);
            this.rbtConTelnet.Name = "rbtConTelnet";
            this.rbtConTelnet.Size = new Size(58, 17);
            this.rbtConTelnet.TabIndex = 8;
            this.rbtConTelnet.Text = "Telnet:";
            this.rbtConTelnet.UseVisualStyleBackColor = true;
            this.rbtConTelnet.CheckedChanged += new EventHandler(this.ConnectMethod_Changed);
            // 
            // grpConnectMethod
            // 
            this.grpConnectMethod.Controls.Add(this.txtPhoneNumber);
            this.grpConnectMethod.Controls.Add(this.label6);
            this.grpConnectMethod.Controls.Add(this.txtSerialPort);
            this.grpConnectMethod.Controls.Add(this.txtModemPort);
            this.grpConnectMethod.Controls.Add(this.txtTelnetPort);
            this.grpConnectMethod.Controls.Add(this.txtIpAddress);
            this.grpConnectMethod.Controls.Add(this.label5);
            this.grpConnectMethod.Controls.Add(this.label4);
            this.grpConnectMethod.Controls.Add(this.rbtConSerial);
            this.grpConnectMethod.Controls.Add(this.rbtConModem);
            this.grpConnectMethod.Controls.Add(this.rbtConTelnet);
            this.grpConnectMethod.Controls.Add(this.label1);
            this.grpConnectMethod.Controls.Add(this.label2);
            this.grpConnectMethod.Location = new Point(11, 50);
            this.grpConnectMethod.Name = "grpConnectMethod";
            this.grpConnectMethod.Size = new Size(425, 119);
            this.grpConnectMethod.TabIndex = 9;
            this.grpConnectMethod.TabStop = false;
            this.grpConnectMethod.Text = "Connect Method";
            // 
            // txtPhoneNumber
            // 
            this.txtPhoneNumber.Location = new Point(320, 55);
            this.txtPhoneNumber.Name = "txtPhoneNumber";
            this.txtPhoneNumber.Size = new Size(100, 20);
            this.txtPhoneNumber.TabIndex = 16;
            this.txtPhoneNumber.Text = "777";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new Point(240, 59);
            this.label6.Name = "label6";
            this.label6.Size = new Size(78, 13);
            this.label6.TabIndex = 15;
            this.label6.Text = "Phone Number";
            // 
            // txtSerialPort
            // 
            this.txtSerialPort.Location = new Point(125, 88);
            this.txtSerialPort.Name = "txtSerialPort";
            this.txtSerialPort.Size = new Size(100, 20);
            this.txtSerialPort.TabIndex = 14;
            this.txtSerialPort.Text = "4";
            // 
            // txtModemPort
            // 
            this.txtModemPort.Location = new Point(125, 53);
            this.txtModemPort.Name = "txtModemPort";
            this.txtModemPort.Size = new Size(100, 20);
            this.txtModemPort.TabIndex = 12;
            this.txtModemPort.Text = "3";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new Point(99, 92);
            this.label5.Name = "label5";
            this.label5.Size = new Size(26, 13);
            this.label5.TabIndex = 13;
            this.label5.Text = "Port";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new Point(99, 57);
            this.label4.Name = "label4";
            this.label4.Size = new Size(26, 13);
            this.label4.TabIndex = 11;
            this.label4.Text = "Port";
            // 
            // rbtConSerial
            // 
            this.rbtConSerial.AutoSize = true;
            this.rbtConSerial.Checked = true;
            this.rbtConSerial.Location = new Point(6, 90);
            this.rbtConSerial.Name = "rbtConSerial";
            this.rbtConSerial.Size = new Size(54, 17);
            this.rbtConSerial.TabIndex = 10;
            this.rbtConSerial.TabStop = true;
            this.rbtConSerial.Text = "Serial:";
            this.rbtConSerial.UseVisualStyleBackColor = true;
            this.rbtConSerial.CheckedChanged += new EventHandler(this.ConnectMethod_Changed);
            // 
            // rbtConModem
            // 
            this.rbtConModem.AutoSize = true;
            this.rbtConModem.Location = new Point(6, 55);
            this.rbtConModem.Name = "rbtConModem";
            this.rbtConModem.Size = new Size(63, 17);
            this.rbtConModem.TabIndex = 9;
            this.rbtConModem.Text = "Modem:";
            this.rbtConModem.UseVisualStyleBackColor = true;
            this.rbtConModem.CheckedChanged += new EventHandler(this.ConnectMethod_Changed);
            // 
            // grpControllerType
            // 
            this.grpControllerType.Controls.Add(this.rbtSmartSeries);
            this.grpControllerType.Controls.Add(this.rbtMultiflex);
            this.grpControllerType.Location = new Point(12, 175);
            this.grpControllerType.Name = "grpControllerType";
            this.grpControllerType.Size = new Size(422, 86);
            this.grpControllerType.TabIndex = 10;
            this.grpControllerType.TabStop = false;
            this.grpControllerType.Text = "Controller Type";
            // 
            // rbtSmartSeries
            // 
            this.rbtSmartSeries.AutoSize = true;
            this.rbtSmartSeries.Checked = true;
            this.rbtSmartSeries.Location = new Point(6, 55);
            this.rbtSmartSeries.Name = "rbtSmartSeries";
            this.rbtSmartSeries.Size = new Size(84, 17);
            this.rbtSmartSeries.TabIndex = 11;
            this.rbtSmartSeries.TabStop = true;
            this.rbtSmartSeries.Text = "Smart Series";
            this.rbtSmartSeries.UseVisualStyleBackColor = true;
            this.rbtSmartSeries.CheckedChanged += new EventHandler(this.ControllerTypeChanged);
            // 
            // rbtMultiflex
            // 
            this.rbtMultiflex.AutoSize = true;
            this.rbtMultiflex.Location = new Point(6, 19);
            this.rbtMultiflex.Name = "rbtMultiflex";
            this.rbtMultiflex.Size = new Size(66, 17);
            this.rbtMultiflex.TabIndex = 10;
            this.rbtMultiflex.Text = "MultiFlex";
            this.rbtMultiflex.UseVisualStyleBackColor = true;
            this.rbtMultiflex.CheckedChanged += new EventHandler(this.ControllerTypeChanged);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new ToolStripItem[] {
            this.tslConnectStatus});
            this.statusStrip1.Location = new Point(0, 380);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new Size(446, 22);
            this.statusStrip1.TabIndex = 11;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // tslConnectStatus
            // 
            this.tslConnectStatus.Name = "tslConnectStatus";
            this.tslConnectStatus.Size = new Size(71, 17);
            this.tslConnectStatus.Text = "Disconnected";
            // 
            // btnGetAlarms
            // 
            this.btnGetAlarms.Enabled = false;
            this.btnGetAlarms.Location = new Point(359, 267);
            this.btnGetAlarms.Name = "btnGetAlarms";
            this.btnGetAlarms.Size = new Size(75, 23);
            this.btnGetAlarms.TabIndex = 12;
            this.btnGetAlarms.Text = "Get Alarms";
            this.btnGetAlarms.UseVisualStyleBackColor = true;
            this.btnGetAlarms.Click += new EventHandler(this.btnGetAlarms_Click);
            // 
            // btnGetData
            // 
            this.btnGetData.Enabled = false;
            this.btnGetData.Location = new Point(243, 267);
            this.btnGetData.Name = "btnGetData";
            this.btnGetData.Size = new Size(110, 23);
            this.btnGetData.TabIndex = 13;
            this.btnGetData.Text = "Get Historical Data";
            this.btnGetData.UseVisualStyleBackColor = true;
            this.btnGetData.Click += new EventHandler(this.btnGetData_Click);
            // 
            // Tester
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(446, 402);
            this.Controls.Add(this.btnGetData);
            this.Controls.Add(this.btnGetAlarms);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.grpControllerType);
            this.Controls.Add(this.grpConnectMethod);
            this.Controls.Add(this.btnDisconnect);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnConnect);
            this.Name = "Tester";
            this.Text = "Tester";
            this.grpConnectMethod.ResumeLayout(false);
            this.grpConnectMethod.PerformLayout();
            this.grpControllerType.ResumeLayout(false);
            this.grpControllerType.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
