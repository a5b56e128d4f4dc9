Partial Class AutoPollAlarmsSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpPollDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DateTimePickerTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBoxRecurrence As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxRecurrence As System.Windows.Forms.ComboBox
    Friend WithEvents grpEMail As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonRemoveEmailFromList As System.Windows.Forms.Button
    Friend WithEvents ButtonAddEmailToList As System.Windows.Forms.Button
    Friend WithEvents TextBoxNotifyEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents ListBoxNotificationList As System.Windows.Forms.ListBox
    Friend WithEvents cbEMailOut As System.Windows.Forms.CheckBox
    Friend WithEvents LabelNotificationList As System.Windows.Forms.Label
    Friend WithEvents LabelEmailAddress As System.Windows.Forms.Label
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents grpPassword As System.Windows.Forms.GroupBox
    Friend WithEvents lblPasswordHelp As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblHR As System.Windows.Forms.Label
    Friend WithEvents LabelSmtpServerInfo As System.Windows.Forms.Label
    Friend WithEvents btnOpenSmtp As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoPollAlarmsSetup))
        Me.grpPollDateTime = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.DateTimePickerTime = New System.Windows.Forms.DateTimePicker
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.GroupBoxRecurrence = New System.Windows.Forms.GroupBox
        Me.ComboBoxRecurrence = New System.Windows.Forms.ComboBox
        Me.grpEMail = New System.Windows.Forms.GroupBox
        Me.btnOpenSmtp = New System.Windows.Forms.Button
        Me.LabelSmtpServerInfo = New System.Windows.Forms.Label
        Me.ButtonRemoveEmailFromList = New System.Windows.Forms.Button
        Me.ButtonAddEmailToList = New System.Windows.Forms.Button
        Me.TextBoxNotifyEmailAddress = New System.Windows.Forms.TextBox
        Me.ListBoxNotificationList = New System.Windows.Forms.ListBox
        Me.cbEMailOut = New System.Windows.Forms.CheckBox
        Me.LabelNotificationList = New System.Windows.Forms.Label
        Me.LabelEmailAddress = New System.Windows.Forms.Label
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.grpPassword = New System.Windows.Forms.GroupBox
        Me.lblPasswordHelp = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblHR = New System.Windows.Forms.Label
        Me.grpPollDateTime.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxRecurrence.SuspendLayout()
        Me.grpEMail.SuspendLayout()
        Me.grpPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPollDateTime
        '
        Me.grpPollDateTime.Controls.Add(Me.PictureBox1)
        Me.grpPollDateTime.Controls.Add(Me.DateTimePickerTime)
        Me.grpPollDateTime.Controls.Add(Me.dtpStartDate)
        Me.grpPollDateTime.Location = New System.Drawing.Point(8, 8)
        Me.grpPollDateTime.Name = "grpPollDateTime"
        Me.grpPollDateTime.Size = New System.Drawing.Size(448, 56)
        Me.grpPollDateTime.TabIndex = 1
        Me.grpPollDateTime.TabStop = False
        Me.grpPollDateTime.Text = "Start Date/Time"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(400, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'DateTimePickerTime
        '
        Me.DateTimePickerTime.CustomFormat = "h:mm tt"
        Me.DateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime.Location = New System.Drawing.Point(224, 24)
        Me.DateTimePickerTime.MaxDate = New Date(2100, 12, 31, 0, 0, 0, 0)
        Me.DateTimePickerTime.MinDate = New Date(1980, 1, 1, 0, 0, 0, 0)
        Me.DateTimePickerTime.Name = "DateTimePickerTime"
        Me.DateTimePickerTime.ShowUpDown = True
        Me.DateTimePickerTime.Size = New System.Drawing.Size(80, 20)
        Me.DateTimePickerTime.TabIndex = 1
        '
        'dtpStartDate
        '
        Me.dtpStartDate.CustomFormat = "dddd, MMMM d, yyyy"
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartDate.Location = New System.Drawing.Point(16, 24)
        Me.dtpStartDate.MaxDate = New Date(2100, 12, 31, 0, 0, 0, 0)
        Me.dtpStartDate.MinDate = New Date(1980, 1, 1, 0, 0, 0, 0)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 0
        Me.dtpStartDate.Value = New Date(2006, 1, 28, 0, 0, 0, 0)
        '
        'GroupBoxRecurrence
        '
        Me.GroupBoxRecurrence.Controls.Add(Me.ComboBoxRecurrence)
        Me.GroupBoxRecurrence.Location = New System.Drawing.Point(8, 70)
        Me.GroupBoxRecurrence.Name = "GroupBoxRecurrence"
        Me.GroupBoxRecurrence.Size = New System.Drawing.Size(448, 56)
        Me.GroupBoxRecurrence.TabIndex = 2
        Me.GroupBoxRecurrence.TabStop = False
        Me.GroupBoxRecurrence.Text = "Recurrence"
        '
        'ComboBoxRecurrence
        '
        Me.ComboBoxRecurrence.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRecurrence.Items.AddRange(New Object() {"Every minute", "Every 5 minutes", "Every 15 minutes", "Every 30 minutes", "Every hour", "Every 3 hours", "Every 6 hours", "Once a day"})
        Me.ComboBoxRecurrence.Location = New System.Drawing.Point(16, 24)
        Me.ComboBoxRecurrence.Name = "ComboBoxRecurrence"
        Me.ComboBoxRecurrence.Size = New System.Drawing.Size(184, 21)
        Me.ComboBoxRecurrence.TabIndex = 2
        '
        'grpEMail
        '
        Me.grpEMail.Controls.Add(Me.btnOpenSmtp)
        Me.grpEMail.Controls.Add(Me.LabelSmtpServerInfo)
        Me.grpEMail.Controls.Add(Me.ButtonRemoveEmailFromList)
        Me.grpEMail.Controls.Add(Me.ButtonAddEmailToList)
        Me.grpEMail.Controls.Add(Me.TextBoxNotifyEmailAddress)
        Me.grpEMail.Controls.Add(Me.ListBoxNotificationList)
        Me.grpEMail.Controls.Add(Me.cbEMailOut)
        Me.grpEMail.Controls.Add(Me.LabelNotificationList)
        Me.grpEMail.Controls.Add(Me.LabelEmailAddress)
        Me.grpEMail.Location = New System.Drawing.Point(8, 194)
        Me.grpEMail.Name = "grpEMail"
        Me.grpEMail.Size = New System.Drawing.Size(448, 168)
        Me.grpEMail.TabIndex = 4
        Me.grpEMail.TabStop = False
        Me.grpEMail.Text = "E-Mail Out"
        '
        'btnOpenSmtp
        '
        Me.btnOpenSmtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenSmtp.Location = New System.Drawing.Point(47, 129)
        Me.btnOpenSmtp.Name = "btnOpenSmtp"
        Me.btnOpenSmtp.Size = New System.Drawing.Size(153, 23)
        Me.btnOpenSmtp.TabIndex = 23
        Me.btnOpenSmtp.Text = "Configure SMTP Server..."
        '
        'LabelSmtpServerInfo
        '
        Me.LabelSmtpServerInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelSmtpServerInfo.ForeColor = System.Drawing.Color.Blue
        Me.LabelSmtpServerInfo.Location = New System.Drawing.Point(16, 93)
        Me.LabelSmtpServerInfo.Name = "LabelSmtpServerInfo"
        Me.LabelSmtpServerInfo.Size = New System.Drawing.Size(216, 63)
        Me.LabelSmtpServerInfo.TabIndex = 9
        Me.LabelSmtpServerInfo.Text = "You must configure the SMTP Server in order for E-Mail Out On Alarms to work."
        '
        'ButtonRemoveEmailFromList
        '
        Me.ButtonRemoveEmailFromList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRemoveEmailFromList.Enabled = False
        Me.ButtonRemoveEmailFromList.Location = New System.Drawing.Point(288, 136)
        Me.ButtonRemoveEmailFromList.Name = "ButtonRemoveEmailFromList"
        Me.ButtonRemoveEmailFromList.Size = New System.Drawing.Size(152, 23)
        Me.ButtonRemoveEmailFromList.TabIndex = 0
        Me.ButtonRemoveEmailFromList.TabStop = False
        Me.ButtonRemoveEmailFromList.Text = "Remove E-Mail From List"
        '
        'ButtonAddEmailToList
        '
        Me.ButtonAddEmailToList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAddEmailToList.Enabled = False
        Me.ButtonAddEmailToList.Location = New System.Drawing.Point(188, 39)
        Me.ButtonAddEmailToList.Name = "ButtonAddEmailToList"
        Me.ButtonAddEmailToList.Size = New System.Drawing.Size(56, 23)
        Me.ButtonAddEmailToList.TabIndex = 5
        Me.ButtonAddEmailToList.Text = "Add >>"
        '
        'TextBoxNotifyEmailAddress
        '
        Me.TextBoxNotifyEmailAddress.Location = New System.Drawing.Point(16, 40)
        Me.TextBoxNotifyEmailAddress.Name = "TextBoxNotifyEmailAddress"
        Me.TextBoxNotifyEmailAddress.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxNotifyEmailAddress.TabIndex = 4
        Me.TextBoxNotifyEmailAddress.Text = "user@company.com"
        '
        'ListBoxNotificationList
        '
        Me.ListBoxNotificationList.Location = New System.Drawing.Point(248, 40)
        Me.ListBoxNotificationList.Name = "ListBoxNotificationList"
        Me.ListBoxNotificationList.Size = New System.Drawing.Size(192, 82)
        Me.ListBoxNotificationList.TabIndex = 0
        Me.ListBoxNotificationList.TabStop = False
        '
        'cbEMailOut
        '
        Me.cbEMailOut.Checked = True
        Me.cbEMailOut.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbEMailOut.Location = New System.Drawing.Point(16, 64)
        Me.cbEMailOut.Name = "cbEMailOut"
        Me.cbEMailOut.Size = New System.Drawing.Size(72, 24)
        Me.cbEMailOut.TabIndex = 6
        Me.cbEMailOut.Text = "Enable"
        '
        'LabelNotificationList
        '
        Me.LabelNotificationList.ForeColor = System.Drawing.Color.Blue
        Me.LabelNotificationList.Location = New System.Drawing.Point(248, 16)
        Me.LabelNotificationList.Name = "LabelNotificationList"
        Me.LabelNotificationList.Size = New System.Drawing.Size(100, 23)
        Me.LabelNotificationList.TabIndex = 3
        Me.LabelNotificationList.Text = "Notification List"
        Me.LabelNotificationList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEmailAddress
        '
        Me.LabelEmailAddress.ForeColor = System.Drawing.Color.Blue
        Me.LabelEmailAddress.Location = New System.Drawing.Point(16, 16)
        Me.LabelEmailAddress.Name = "LabelEmailAddress"
        Me.LabelEmailAddress.Size = New System.Drawing.Size(96, 23)
        Me.LabelEmailAddress.TabIndex = 5
        Me.LabelEmailAddress.Text = "Email Address"
        Me.LabelEmailAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonApply
        '
        Me.ButtonApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonApply.Location = New System.Drawing.Point(296, 400)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(75, 23)
        Me.ButtonApply.TabIndex = 7
        Me.ButtonApply.Text = "Apply"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(384, 400)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "Cancel"
        '
        'grpPassword
        '
        Me.grpPassword.Controls.Add(Me.lblPasswordHelp)
        Me.grpPassword.Controls.Add(Me.lblPassword)
        Me.grpPassword.Controls.Add(Me.txtPassword)
        Me.grpPassword.Location = New System.Drawing.Point(8, 132)
        Me.grpPassword.Name = "grpPassword"
        Me.grpPassword.Size = New System.Drawing.Size(448, 56)
        Me.grpPassword.TabIndex = 3
        Me.grpPassword.TabStop = False
        Me.grpPassword.Text = "Logon Password"
        '
        'lblPasswordHelp
        '
        Me.lblPasswordHelp.Location = New System.Drawing.Point(262, 11)
        Me.lblPasswordHelp.Name = "lblPasswordHelp"
        Me.lblPasswordHelp.Size = New System.Drawing.Size(181, 40)
        Me.lblPasswordHelp.TabIndex = 2
        Me.lblPasswordHelp.Text = "Enter the password that AutoPoll will use when logging into the controller."
        Me.lblPasswordHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(6, 23)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 1
        Me.lblPassword.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(67, 19)
        Me.txtPassword.MaxLength = 8
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(149, 20)
        Me.txtPassword.TabIndex = 3
        '
        'lblHR
        '
        Me.lblHR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHR.Location = New System.Drawing.Point(8, 379)
        Me.lblHR.Name = "lblHR"
        Me.lblHR.Size = New System.Drawing.Size(448, 2)
        Me.lblHR.TabIndex = 8
        '
        'AutoPollAlarmsSetup
        '
        Me.AcceptButton = Me.ButtonApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(466, 432)
        Me.Controls.Add(Me.lblHR)
        Me.Controls.Add(Me.grpPassword)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.grpEMail)
        Me.Controls.Add(Me.GroupBoxRecurrence)
        Me.Controls.Add(Me.grpPollDateTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoPollAlarmsSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AutoPoll Alarms Setup"
        Me.grpPollDateTime.ResumeLayout(False)
        Me.grpPollDateTime.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxRecurrence.ResumeLayout(False)
        Me.grpEMail.ResumeLayout(False)
        Me.grpEMail.PerformLayout()
        Me.grpPassword.ResumeLayout(False)
        Me.grpPassword.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
