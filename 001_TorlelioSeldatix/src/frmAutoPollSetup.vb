Option Explicit On

''' <summary>
''' The auto-poll (historical data) schedule of one controller: start date and time, recurrence
''' (every X hours, days or weeks on chosen days, or a day of the month), the history range to
''' download, e-mail out and the addresses mailed, and the logon password. Apply hands the
''' schedule to the caller's GetAutoPollStructure, which saves it.
''' </summary>
Public Class frmAutoPollSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the schedule and the caller for the handlers. Load reads the schedule into the
    ''' controls, the recurrence handlers and Apply write back into it, and Apply hands it to the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal autoPoll As udtAutoPoll, ByVal Caller As Object)
        MyBase.New()

        InitializeComponent()

        _autoPoll = autoPoll
        _caller = Caller
    End Sub

#Region "Private Members"
    ''' <summary>
    ''' The schedule being edited. Each recurrence type has its own interval field (everyXHour,
    ''' everyXDay, everyXWeek), so switching the type in the dialog brings back that type's stored
    ''' interval.
    ''' </summary>
    Private _autoPoll As udtAutoPoll
    ''' <summary>
    ''' Used late bound. It must offer a ControllerID property and a GetAutoPollStructure method
    ''' that takes the schedule, and both are resolved only when Apply runs.
    ''' </summary>
    Private _caller As Object
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised by Apply after the caller has been given the schedule and the notify rows have been
    ''' rewritten.
    ''' </summary>
    Public Event AutoPollUpdated()
    ''' <summary>
    ''' The dialog does not open the SMTP settings itself; its button only raises this event for the
    ''' owner to handle.
    ''' </summary>
    Public Event OpenSmtpConfigForm()
#End Region

#Region " Windows Form Designer generated code "
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpRecurrence As System.Windows.Forms.GroupBox
    Friend WithEvents rbtHourly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtDaily As System.Windows.Forms.RadioButton
    Friend WithEvents rbtWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    ''' <summary>
    ''' One box serves the hourly, daily and weekly intervals, and the schedule field it writes
    ''' depends on which recurrence button is checked.
    ''' </summary>
    Friend WithEvents nudEveryX As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEveryUnit As System.Windows.Forms.Label
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents lblDayOfMonth As System.Windows.Forms.Label
    Friend WithEvents nudDayOfMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLastDayOfMonth As System.Windows.Forms.CheckBox
    Friend WithEvents lblHistoryRange As System.Windows.Forms.Label
    Friend WithEvents cboHistoryRange As System.Windows.Forms.ComboBox
    Friend WithEvents cbEMailOut As System.Windows.Forms.CheckBox
    Friend WithEvents btnOpenSmtp As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblNotify As System.Windows.Forms.Label
    Friend WithEvents txtNotifyEmail As System.Windows.Forms.TextBox
    Friend WithEvents btnAddEmail As System.Windows.Forms.Button
    Friend WithEvents lstNotify As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveEmail As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker
        Me.grpRecurrence = New System.Windows.Forms.GroupBox
        Me.rbtHourly = New System.Windows.Forms.RadioButton
        Me.rbtDaily = New System.Windows.Forms.RadioButton
        Me.rbtWeekly = New System.Windows.Forms.RadioButton
        Me.rbtMonthly = New System.Windows.Forms.RadioButton
        Me.lblEvery = New System.Windows.Forms.Label
        Me.nudEveryX = New System.Windows.Forms.NumericUpDown
        Me.lblEveryUnit = New System.Windows.Forms.Label
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.lblDayOfMonth = New System.Windows.Forms.Label
        Me.nudDayOfMonth = New System.Windows.Forms.NumericUpDown
        Me.chkLastDayOfMonth = New System.Windows.Forms.CheckBox
        Me.lblHistoryRange = New System.Windows.Forms.Label
        Me.cboHistoryRange = New System.Windows.Forms.ComboBox
        Me.cbEMailOut = New System.Windows.Forms.CheckBox
        Me.btnOpenSmtp = New System.Windows.Forms.Button
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblNotify = New System.Windows.Forms.Label
        Me.txtNotifyEmail = New System.Windows.Forms.TextBox
        Me.btnAddEmail = New System.Windows.Forms.Button
        Me.lstNotify = New System.Windows.Forms.ListBox
        Me.btnRemoveEmail = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpRecurrence.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpStartDate.Location = New System.Drawing.Point(16, 16)
        Me.dtpStartDate.Size = New System.Drawing.Size(120, 20)
        '
        'dtpStartTime
        '
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Location = New System.Drawing.Point(152, 16)
        Me.dtpStartTime.Size = New System.Drawing.Size(104, 20)
        '
        'grpRecurrence
        '
        Me.grpRecurrence.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbtHourly, Me.rbtDaily, Me.rbtWeekly, Me.rbtMonthly, _
            Me.lblEvery, Me.nudEveryX, Me.lblEveryUnit, Me.chkSun, Me.chkMon, Me.chkTue, Me.chkWed, Me.chkThu, Me.chkFri, Me.chkSat, _
            Me.lblDayOfMonth, Me.nudDayOfMonth, Me.chkLastDayOfMonth})
        Me.grpRecurrence.Location = New System.Drawing.Point(8, 48)
        Me.grpRecurrence.Size = New System.Drawing.Size(448, 128)
        Me.grpRecurrence.Text = "Recurrence"
        Me.rbtHourly.Text = "Hourly"
        Me.rbtHourly.Location = New System.Drawing.Point(12, 20)
        Me.rbtHourly.Size = New System.Drawing.Size(80, 20)
        Me.rbtDaily.Text = "Daily"
        Me.rbtDaily.Location = New System.Drawing.Point(12, 44)
        Me.rbtDaily.Size = New System.Drawing.Size(80, 20)
        Me.rbtWeekly.Text = "Weekly"
        Me.rbtWeekly.Location = New System.Drawing.Point(12, 68)
        Me.rbtWeekly.Size = New System.Drawing.Size(80, 20)
        Me.rbtMonthly.Text = "Monthly"
        Me.rbtMonthly.Location = New System.Drawing.Point(12, 92)
        Me.rbtMonthly.Size = New System.Drawing.Size(80, 20)
        Me.lblEvery.Text = "Every"
        Me.lblEvery.Location = New System.Drawing.Point(104, 22)
        Me.lblEvery.Size = New System.Drawing.Size(40, 16)
        Me.nudEveryX.Location = New System.Drawing.Point(148, 20)
        Me.nudEveryX.Size = New System.Drawing.Size(56, 20)
        Me.nudEveryX.Minimum = 1
        Me.nudEveryX.Maximum = 99
        Me.lblEveryUnit.Location = New System.Drawing.Point(212, 22)
        Me.lblEveryUnit.Size = New System.Drawing.Size(80, 16)
        Dim dayBoxes() As System.Windows.Forms.CheckBox = {Me.chkSun, Me.chkMon, Me.chkTue, Me.chkWed, Me.chkThu, Me.chkFri, Me.chkSat}
        Dim dayNames() As String = {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"}
        For i As Integer = 0 To dayBoxes.Length - 1
            dayBoxes(i).Text = dayNames(i)
            dayBoxes(i).Location = New System.Drawing.Point(104 + i * 48, 48)
            dayBoxes(i).Size = New System.Drawing.Size(48, 20)
        Next
        Me.lblDayOfMonth.Text = "Day of month"
        Me.lblDayOfMonth.Location = New System.Drawing.Point(104, 94)
        Me.lblDayOfMonth.Size = New System.Drawing.Size(80, 16)
        Me.nudDayOfMonth.Location = New System.Drawing.Point(188, 92)
        Me.nudDayOfMonth.Size = New System.Drawing.Size(48, 20)
        Me.nudDayOfMonth.Minimum = 1
        Me.nudDayOfMonth.Maximum = 31
        Me.chkLastDayOfMonth.Text = "Last day of the month"
        Me.chkLastDayOfMonth.Location = New System.Drawing.Point(248, 92)
        Me.chkLastDayOfMonth.Size = New System.Drawing.Size(160, 20)
        '
        'cboHistoryRange
        '
        Me.lblHistoryRange.Text = "Download data history:"
        Me.lblHistoryRange.Location = New System.Drawing.Point(16, 190)
        Me.lblHistoryRange.Size = New System.Drawing.Size(128, 16)
        Me.cboHistoryRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ' In the order of the AUTOPOLLRANGE_* IDs, so that the ID is the index + 1.
        Me.cboHistoryRange.Items.AddRange(New Object() {"All", "Last full week", "Last 24 hours", "Last 7 days", "Last 14 days"})
        Me.cboHistoryRange.Location = New System.Drawing.Point(152, 188)
        Me.cboHistoryRange.Size = New System.Drawing.Size(152, 21)
        '
        'cbEMailOut
        '
        Me.cbEMailOut.Text = "E-mail the results"
        Me.cbEMailOut.Location = New System.Drawing.Point(16, 218)
        Me.cbEMailOut.Size = New System.Drawing.Size(136, 20)
        Me.btnOpenSmtp.Text = "SMTP Server..."
        Me.btnOpenSmtp.Location = New System.Drawing.Point(152, 216)
        Me.btnOpenSmtp.Size = New System.Drawing.Size(104, 23)
        '
        'txtPassword
        '
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.Location = New System.Drawing.Point(16, 250)
        Me.lblPassword.Size = New System.Drawing.Size(128, 16)
        Me.txtPassword.Location = New System.Drawing.Point(152, 248)
        Me.txtPassword.Size = New System.Drawing.Size(152, 20)
        Me.txtPassword.PasswordChar = "*"c
        Me.txtPassword.MaxLength = 20
        '
        'lstNotify: the addresses the results are mailed to
        '
        Me.lblNotify.Text = "E-mail to:"
        Me.lblNotify.Location = New System.Drawing.Point(16, 282)
        Me.lblNotify.Size = New System.Drawing.Size(128, 16)
        Me.txtNotifyEmail.Location = New System.Drawing.Point(152, 280)
        Me.txtNotifyEmail.Size = New System.Drawing.Size(200, 20)
        Me.btnAddEmail.Text = "Add"
        Me.btnAddEmail.Location = New System.Drawing.Point(360, 279)
        Me.btnAddEmail.Size = New System.Drawing.Size(75, 23)
        Me.lstNotify.Location = New System.Drawing.Point(152, 306)
        Me.lstNotify.Size = New System.Drawing.Size(200, 56)
        Me.btnRemoveEmail.Text = "Remove"
        Me.btnRemoveEmail.Location = New System.Drawing.Point(360, 306)
        Me.btnRemoveEmail.Size = New System.Drawing.Size(75, 23)
        '
        'btnApply, btnCancel
        '
        Me.btnApply.Text = "Apply"
        Me.btnApply.Location = New System.Drawing.Point(296, 372)
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(380, 372)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        '
        'frmAutoPollSetup
        '
        Me.AcceptButton = Me.btnApply
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(464, 404)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.dtpStartDate, Me.dtpStartTime, Me.grpRecurrence, Me.lblHistoryRange, _
            Me.cboHistoryRange, Me.cbEMailOut, Me.btnOpenSmtp, Me.lblPassword, Me.txtPassword, _
            Me.lblNotify, Me.txtNotifyEmail, Me.btnAddEmail, Me.lstNotify, Me.btnRemoveEmail, Me.btnApply, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AutoPoll Setup"
        Me.grpRecurrence.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region

#Region "Private Methods"
    Private Sub frmAutoPollSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A DateTimePicker rejects a value below its MinDate, so an unset or too early start date,
        ' such as the default DateTime, is replaced by the current time.
        If _autoPoll.startDate >= dtpStartDate.MinDate Then
            dtpStartDate.Value = _autoPoll.startDate
        Else
            dtpStartDate.Value = Now()
        End If
        ' The time picker gets the same value. Apply reads only its hour and minute, and only the
        ' date picker's year, month and day.
        dtpStartTime.Value = dtpStartDate.Value

        ' Any recurrence ID other than hourly, daily or weekly is shown as monthly, and Apply then
        ' saves it as monthly.
        Select Case _autoPoll.recurTypeID
            Case udtAutoPollRecurType.Hourly
                rbtHourly.Checked = True
            Case udtAutoPollRecurType.Daily
                rbtDaily.Checked = True
            Case udtAutoPollRecurType.Weekly
                rbtWeekly.Checked = True
            Case Else
                rbtMonthly.Checked = True
        End Select
        ' Called after the button is checked, so the interval box, weekday boxes and day-of-month
        ' controls match the chosen type.
        ShowRecurrence()

        chkSun.Checked = _autoPoll.runOnSun
        chkMon.Checked = _autoPoll.runOnMon
        chkTue.Checked = _autoPoll.runOnTue
        chkWed.Checked = _autoPoll.runOnWed
        chkThu.Checked = _autoPoll.runOnThu
        chkFri.Checked = _autoPoll.runOnFri
        chkSat.Checked = _autoPoll.runOnSat
        ' Clamped to the box's 1 to 31 range, because NumericUpDown throws on a value outside its
        ' Minimum and Maximum. A stored 0 shows as 1, and 40 shows as 31.
        nudDayOfMonth.Value = Math.Min(Math.Max(_autoPoll.dayOfMonth, 1), 31)
        chkLastDayOfMonth.Checked = _autoPoll.lastDayOfMonth

        ' IDs run from 1 in the list's order, so ID 3 selects index 2, "Last 24 hours". An ID
        ' below AUTOPOLLRANGE_ALL or above the five items selects the first item, "All".
        If _autoPoll.historyRangeID >= AUTOPOLLRANGE_ALL AndAlso _autoPoll.historyRangeID <= cboHistoryRange.Items.Count Then
            cboHistoryRange.SelectedIndex = _autoPoll.historyRangeID - 1
        Else
            cboHistoryRange.SelectedIndex = 0
        End If
        cbEMailOut.Checked = _autoPoll.EMailEnabled
        txtPassword.Text = _autoPoll.password

        Dim db As New dbWrapper.DataAccessOleDbStyle
        db.NewConnection()
        ' Lists the addresses already stored for this schedule. From here on the list box is where
        ' they are edited, until Apply rewrites the table from it.
        For Each row As DataRow In db.QueryWithDataset("SELECT sEmailAddress FROM tblAutoPollNotify WHERE lAutoPollID = ?", "Notify", _autoPoll.autoPollID).Tables(0).Rows
            lstNotify.Items.Add(row("sEmailAddress"))
        Next
        db.CloseConnection()
    End Sub

    ''' <summary>
    ''' Replaces the notify rows of the saved schedule with the list box contents, as
    ''' AutoPollAlarmsSetup does for the alarm schedule. Call it only after the schedule has its id.
    ''' </summary>
    Private Sub UpdateEmailNotificationList(ByVal controllerID As Int32, ByVal autoPollID As Int32)
        Dim db As New dbWrapper.DataAccessOleDbStyle
        db.NewConnection()
        ' Deleting every row first makes the table match the list exactly. Removed addresses
        ' disappear, and an empty list leaves the schedule with no notify rows.
        db.ExecuteNonQuery("DELETE FROM tblAutoPollNotify WHERE lAutoPollID = ?", autoPollID)
        For Each email As String In lstNotify.Items
            db.ExecuteNonQuery("INSERT INTO tblAutoPollNotify (lControllerID,sEmailAddress,lAutoPollID) VALUES(?,?,?)", controllerID, email, autoPollID)
        Next
        db.CloseConnection()
    End Sub

    ''' <summary>
    ''' Shows the interval of the chosen recurrence and enables the weekday or day-of-month boxes
    ''' that belong to it.
    ''' </summary>
    Private Sub ShowRecurrence()
        ' Monthly has no interval, so it keeps 1, and the box shows 1 but is disabled.
        Dim everyX As Short = 1
        If rbtHourly.Checked Then
            everyX = _autoPoll.everyXHour
            lblEveryUnit.Text = "hour(s)"
        ElseIf rbtDaily.Checked Then
            everyX = _autoPoll.everyXDay
            lblEveryUnit.Text = "day(s)"
        ElseIf rbtWeekly.Checked Then
            everyX = _autoPoll.everyXWeek
            lblEveryUnit.Text = "week(s)"
        End If
        ' Clamped to the box's 1 to 99 range, so a stored 0 shows as 1. Setting Value raises
        ' ValueChanged only when the value differs, and that handler writes the clamped number
        ' back to the checked type's field.
        nudEveryX.Value = Math.Min(Math.Max(everyX, 1), 99)
        nudEveryX.Enabled = Not rbtMonthly.Checked
        lblEvery.Enabled = nudEveryX.Enabled
        lblEveryUnit.Enabled = nudEveryX.Enabled
        For Each day As CheckBox In New CheckBox() {chkSun, chkMon, chkTue, chkWed, chkThu, chkFri, chkSat}
            day.Enabled = rbtWeekly.Checked
        Next
        ' The day number is ignored while "Last day of the month" is checked, so it can be edited
        ' only for monthly schedules with that box cleared.
        nudDayOfMonth.Enabled = rbtMonthly.Checked AndAlso Not chkLastDayOfMonth.Checked
        chkLastDayOfMonth.Enabled = rbtMonthly.Checked
    End Sub

    ''' <summary>
    ''' chkLastDayOfMonth is included so that toggling it enables or disables the day number.
    ''' </summary>
    Private Sub Recurrence_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtHourly.CheckedChanged, rbtDaily.CheckedChanged, rbtWeekly.CheckedChanged, rbtMonthly.CheckedChanged, chkLastDayOfMonth.CheckedChanged
        ShowRecurrence()
    End Sub

    ''' <summary>
    ''' Writes the box into the interval field of the checked recurrence only. With monthly checked,
    ''' nothing is written.
    ''' </summary>
    Private Sub nudEveryX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudEveryX.ValueChanged
        If rbtHourly.Checked Then
            _autoPoll.everyXHour = CShort(nudEveryX.Value)
        ElseIf rbtDaily.Checked Then
            _autoPoll.everyXDay = CShort(nudEveryX.Value)
        ElseIf rbtWeekly.Checked Then
            _autoPoll.everyXWeek = CShort(nudEveryX.Value)
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Takes the date from the date picker and the hour and minute from the time picker, and
        ' drops the seconds: a picked time of 14:37:52 is saved as 14:37:00.
        _autoPoll.startDate = New DateTime(dtpStartDate.Value.Year, dtpStartDate.Value.Month, dtpStartDate.Value.Day, dtpStartTime.Value.Hour, dtpStartTime.Value.Minute, 0, 0)
        If rbtHourly.Checked Then
            _autoPoll.recurTypeID = udtAutoPollRecurType.Hourly
        ElseIf rbtDaily.Checked Then
            _autoPoll.recurTypeID = udtAutoPollRecurType.Daily
        ElseIf rbtWeekly.Checked Then
            _autoPoll.recurTypeID = udtAutoPollRecurType.Weekly
        Else
            _autoPoll.recurTypeID = udtAutoPollRecurType.Monthly
        End If
        ' ValueChanged fires only on a change, so the interval is written explicitly here.
        ' Example: the box starts at its Minimum of 1, and a stored hourly value of 0 is clamped
        ' to 1. Because the value did not change, no event wrote it, and without this call
        ' everyXHour would stay 0.
        nudEveryX_ValueChanged(nudEveryX, EventArgs.Empty)
        _autoPoll.runOnSun = chkSun.Checked
        _autoPoll.runOnMon = chkMon.Checked
        _autoPoll.runOnTue = chkTue.Checked
        _autoPoll.runOnWed = chkWed.Checked
        _autoPoll.runOnThu = chkThu.Checked
        _autoPoll.runOnFri = chkFri.Checked
        _autoPoll.runOnSat = chkSat.Checked
        _autoPoll.dayOfMonth = CShort(nudDayOfMonth.Value)
        _autoPoll.lastDayOfMonth = chkLastDayOfMonth.Checked
        ' Load always selects an item and the list is a DropDownList, so the index is at least 0
        ' and the saved ID at least 1.
        _autoPoll.historyRangeID = cboHistoryRange.SelectedIndex + 1
        _autoPoll.getDataHistory = True
        _autoPoll.EMailEnabled = cbEMailOut.Checked
        _autoPoll.password = txtPassword.Text.Trim()
        _autoPoll.changesHaveBeenMade = True
        ' A controller without a schedule yet comes with no controller ID in its structure: the
        ' schedule belongs to the controller the caller has selected.
        If _autoPoll.controllerID <= 0 Then
            _autoPoll.controllerID = _caller.ControllerID
        End If

        ' Bound at run time, like AutoPollAlarmsSetup's call of GetAutoPollAlarmSchedule; the
        ' caller saves the schedule and hands back its ID.
        _caller.GetAutoPollStructure(_autoPoll)
        ' Must run after GetAutoPollStructure, because the notify rows are keyed on the autoPollID
        ' held in the schedule after that call.
        UpdateEmailNotificationList(_autoPoll.controllerID, _autoPoll.autoPollID)

        RaiseEvent AutoPollUpdated()
        ' Setting DialogResult to OK tells a ShowDialog caller that the schedule was applied. The
        ' Cancel button keeps its designer result, Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel writes nothing to the schedule or the notify table, so changes made in the list
        ' box are dropped.
        Me.Close()
    End Sub

    Private Sub btnOpenSmtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSmtp.Click
        RaiseEvent OpenSmtpConfigForm()
    End Sub

    Private Sub btnAddEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddEmail.Click
        ' Addresses are trimmed and blanks are ignored. An address equal to one already listed is
        ' not added again; the comparison is case-sensitive. This keeps
        ' UpdateEmailNotificationList from inserting the same row twice.
        If txtNotifyEmail.Text.Trim.Length > 0 AndAlso Not lstNotify.Items.Contains(txtNotifyEmail.Text.Trim) Then
            lstNotify.Items.Add(txtNotifyEmail.Text.Trim)
        End If
        ' The text box is emptied whether or not the address was added.
        txtNotifyEmail.Clear()
    End Sub

    Private Sub btnRemoveEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveEmail.Click
        lstNotify.Items.Remove(lstNotify.SelectedItem)
    End Sub
#End Region

End Class
