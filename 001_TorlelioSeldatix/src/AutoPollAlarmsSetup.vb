' Lets the user set up a per-controller schedule that polls alarms every so many minutes, with a
' password and an email list, and saves it to the database. On Load, GetScheduleInformation reads
' the schedule into _alarmSchedule and SyncFormFieldsWithAlarmSchedule copies it into the
' controls. On Apply, SyncAlarmScheduleWithFormFields copies the controls back, the caller object
' is handed the schedule, and UpdateAlarmSchedule and UpdateEmailNotificationList write it out.
' _alarmSchedule is the one shared state between these steps. The ComboBoxRecurrence index mapping
' must stay the same in both sync methods.
Option Explicit On
Imports dbWrapper
Imports System.Data.OleDb

Public Class AutoPollAlarmsSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caller is late-bound: Apply calls its GetAutoPollAlarmSchedule method, so it must expose
    ''' one.
    ''' </summary>
    Public Sub New(ByVal controllerID As Int32, ByVal Caller As Object)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must be set before InitializeAlarmSchedule, which copies _controllerID into the
        ' schedule.
        _controllerID = controllerID

        'Initial setup
        InitializeAlarmSchedule()

        _caller = Caller
    End Sub

#Region "Private Members"
    Private _controllerID As Int32
    ''' <summary>
    ''' Used only by GetScheduleInformation; the save and SMTP checks each open their own
    ''' DataAccessOleDbStyle.
    ''' </summary>
    Private _db As DataAccessOleDbStyle = New DataAccessOleDbStyle
    ''' <summary>
    ''' Holds the schedule being edited, from constructor defaults through Load to Apply.
    ''' </summary>
    Private _alarmSchedule As Schedule.AutoPollMinutely = New Schedule.AutoPollMinutely
    Private _caller As Object
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised by btnOpenSmtp so the owner can show its SMTP settings; this form does not open them
    ''' itself.
    ''' </summary>
    Public Event OpenSmtpServer()
    ''' <summary>
    ''' Raised only after UpdateAlarmSchedule succeeds, just before the form closes.
    ''' </summary>
    Public Event AutoPollUpdated()
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Reads the controller's schedule joined to its minutely row, then its notify addresses. With
    ''' no matching row, the constructor defaults stay, AutoPollID stays -9999, and the email query
    ''' returns nothing. With several rows, the last one's values win. Errors are shown and
    ''' swallowed, so the form still opens with whatever was loaded.
    ''' </summary>
    Private Sub GetScheduleInformation()
        Dim ds As DataSet
        Dim sql As String
        Dim dr As DataRow
        Dim emailDr As DataRow
        Try
            sql = "SELECT AP.lAutoPollID,AP.lControllerID,AP.dtStartDate,AP.lRecurTypeID,AP.dtFailedRuntime,AP.bActive,AP.dtLastRuntime,AP.bEmailOut,AP.sPassword,M.lEveryXMinutes,M.lAutoPollMinutelyID"
            sql &= " FROM tblAutoPoll AP INNER JOIN tblAutoPoll_Minutely M ON AP.lAutoPollID = M.lAutoPollID WHERE AP.lControllerID = " & _controllerID
            _db.NewConnection()
            ds = _db.QueryWithDataset(sql, "schedule")
            For Each dr In ds.Tables(0).Rows
                _alarmSchedule.Active = Convert.ToBoolean(dr("bActive"))
                _alarmSchedule.AutoPollID = Convert.ToInt32(dr("lAutoPollID"))
                _alarmSchedule.AutoPollMinutelyID = Convert.ToInt32(dr("lAutoPollMinutelyID"))
                _alarmSchedule.ControllerID = Convert.ToInt32(dr("lControllerID"))
                _alarmSchedule.EmailOut = Convert.ToBoolean(dr("bEmailOut"))
                _alarmSchedule.Password = Convert.ToString(dr("sPassword"))
                _alarmSchedule.RecurTypeID = Convert.ToInt32(dr("lRecurTypeID"))
                If dr("lEveryXMinutes") Is DBNull.Value Then
                    _alarmSchedule.EveryXMinutes = _alarmSchedule.EveryXMinutes
                Else
                    _alarmSchedule.EveryXMinutes = Convert.ToInt32(dr("lEveryXMinutes"))
                End If

                If dr("dtFailedRuntime") Is DBNull.Value Then
                    _alarmSchedule.FailedRuntime = Date.MinValue
                Else
                    _alarmSchedule.FailedRuntime = Convert.ToDateTime(dr("dtFailedRuntime"))
                End If

                If dr("dtLastRuntime") Is DBNull.Value Then
                    _alarmSchedule.LastRuntime = Date.MinValue
                Else
                    _alarmSchedule.LastRuntime = Convert.ToDateTime(dr("dtLastRuntime"))
                End If

                If dr("dtStartDate") Is DBNull.Value Then
                    ' A missing start date becomes the current time, the same default
                    ' InitializeAlarmSchedule uses.
                    _alarmSchedule.StartDate = Now()
                Else
                    _alarmSchedule.StartDate = Convert.ToDateTime(dr("dtStartDate"))
                End If
            Next

            ' Runs after the loop so it uses the AutoPollID just loaded. EmailList is appended to,
            ' not cleared, which assumes this runs once per form.
            sql = "SELECT * FROM tblAutoPollNotify WHERE lAutoPollID = " & _alarmSchedule.AutoPollID
            ds = _db.QueryWithDataset(sql, "EmailList")
            For Each emailDr In ds.Tables(0).Rows
                If emailDr("sEmailAddress") Is DBNull.Value Then
                    ' If the email address is not valid, skip it. Don't add it to the list.
                Else
                    _alarmSchedule.EmailList.Add(emailDr("sEmailAddress"))
                End If
            Next
        Catch ex As Exception
            MsgBox("Error retrieving Alarm Schedule from database" & vbCr & ex.ToString, MsgBoxStyle.Exclamation, "AutoPoll Alarm Schedule")
        Finally
            _db.CloseConnection()
        End Try
    End Sub
    ''' <summary>
    ''' Copies _alarmSchedule into the controls. Must run after GetScheduleInformation, as Load
    ''' does.
    ''' </summary>
    Private Sub SyncFormFieldsWithAlarmSchedule()

        'Check if this is actually the first time we've loaded up this form...
        If _alarmSchedule.StartDate >= dtpStartDate.MinDate Then
            ' A start date below the picker's MinDate, such as Date.MinValue, would make the
            ' picker throw, so the current time is used instead.
            dtpStartDate.Value = _alarmSchedule.StartDate
        Else
            dtpStartDate.Value = Now()
        End If
        ' The time picker gets the start date's hour and minute with seconds zeroed;
        ' SyncAlarmScheduleWithFormFields later takes only its hour and minute.
        DateTimePickerTime.Value = New DateTime(Year(dtpStartDate.Value), Month(dtpStartDate.Value), DateAndTime.Day(dtpStartDate.Value), Hour(dtpStartDate.Value), Minute(dtpStartDate.Value), 0, 0)
        txtPassword.Text = _alarmSchedule.Password

        ' Index 3 is the fallback here and in SyncAlarmScheduleWithFormFields. For example, the
        ' default Every30Minutes hits Case Else, giving index 3, and index 3 maps back to
        ' Every30Minutes on save. Any unlisted interval is shown as index 3 and saved as
        ' Every30Minutes.
        Select Case _alarmSchedule.EveryXMinutes
            Case EveryMinute
                ComboBoxRecurrence.SelectedIndex = 0
            Case Every5Minutes
                ComboBoxRecurrence.SelectedIndex = 1
            Case Every15Minutes
                ComboBoxRecurrence.SelectedIndex = 2
            Case EveryHour
                ComboBoxRecurrence.SelectedIndex = 4
            Case Every3Hours
                ComboBoxRecurrence.SelectedIndex = 5
            Case Every6Hours
                ComboBoxRecurrence.SelectedIndex = 6
            Case OnceADay
                ComboBoxRecurrence.SelectedIndex = 7
            Case Else
                ComboBoxRecurrence.SelectedIndex = 3
        End Select

        Dim email As String
        ListBoxNotificationList.Items.Clear()
        For Each email In _alarmSchedule.EmailList
            ListBoxNotificationList.Items.Add(email)
        Next

        ' Setting Checked raises cbEMailOut_CheckedChanged, which writes the same value back to
        ' the schedule.
        cbEMailOut.Checked = _alarmSchedule.EmailOut
    End Sub
    Private Sub AutoPollAlarmsSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetScheduleInformation()
        SyncFormFieldsWithAlarmSchedule()
        ' The label only advises; Apply saves whether or not SMTP is configured.
        If IsSmtpConfigured() Then
            LabelSmtpServerInfo.Text = "SMTP Server is configured."
        Else
            LabelSmtpServerInfo.Text = "You must configure the SMTP Server in order for email's to be sent out."
        End If
    End Sub

    ''' <summary>
    ''' Defaults for a controller with no saved schedule. AutoPollID -9999 is not above zero, so
    ''' UpdateAlarmSchedule will insert rather than update.
    ''' </summary>
    Private Sub InitializeAlarmSchedule()
        _alarmSchedule.StartDate = Now()
        _alarmSchedule.LastRuntime = Date.MinValue
        _alarmSchedule.FailedRuntime = Date.MinValue
        _alarmSchedule.Active = True
        _alarmSchedule.AutoPollID = -9999
        _alarmSchedule.AutoPollMinutelyID = -9999
        _alarmSchedule.ControllerID = _controllerID
        _alarmSchedule.EmailOut = True
        _alarmSchedule.EveryXMinutes = Every30Minutes
        _alarmSchedule.RecurTypeID = AUTOPOLLRECURTYPE_MINUTELY
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the start time from the date picker's day plus the time picker's hour and minute. For
    ''' example, a time picker at 14:35:20 gives that day at 14:35:00.
    ''' </summary>
    Private Sub SyncAlarmScheduleWithFormFields()
        Dim startDateTime As DateTime
        startDateTime = New DateTime(Year(dtpStartDate.Value), Month(dtpStartDate.Value), DateAndTime.Day(dtpStartDate.Value), Hour(DateTimePickerTime.Value), Minute(DateTimePickerTime.Value), 0, 0)
        _alarmSchedule.StartDate = startDateTime
        _alarmSchedule.Password = txtPassword.Text.Trim()

        ' A SelectedIndex of -1 (nothing chosen) also falls to Case Else and saves Every30Minutes.
        Select Case ComboBoxRecurrence.SelectedIndex
            Case 0
                _alarmSchedule.EveryXMinutes = EveryMinute
            Case 1
                _alarmSchedule.EveryXMinutes = Every5Minutes
            Case 2
                _alarmSchedule.EveryXMinutes = Every15Minutes
            Case 4
                _alarmSchedule.EveryXMinutes = EveryHour
            Case 5
                _alarmSchedule.EveryXMinutes = Every3Hours
            Case 6
                _alarmSchedule.EveryXMinutes = Every6Hours
            Case 7
                _alarmSchedule.EveryXMinutes = OnceADay
            Case Else
                _alarmSchedule.EveryXMinutes = Every30Minutes
        End Select


        'Add each item in the list, to the schedule EmailList property
        _alarmSchedule.EmailList.Clear()
        ' The list box is the source of truth on save, so removals made in the form replace the
        ' loaded list.
        For i As Integer = 0 To ListBoxNotificationList.Items.Count - 1
            _alarmSchedule.EmailList.Add(ListBoxNotificationList.Items(i))
        Next
        _alarmSchedule.EmailOut = cbEMailOut.Checked
    End Sub

    ''' <summary>
    ''' Only answering No to the empty-password prompt continues; Yes and Cancel both return focus
    ''' to the password box and abort.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        If txtPassword.Text.Trim.Length = 0 Then
            Dim msg As String = "The Password textbox is empty. Without a password, Seldatix will be unable to login to the controller." & vbNewLine & vbNewLine & _
                "Do you want to enter the Admin Password?" & vbNewLine & vbNewLine & _
                "Click Yes to enter the Admin Password. Click No to ignore this message."
            Dim result As DialogResult = MessageBox.Show(msg, "Invalid Password", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

            If result <> DialogResult.No Then
                txtPassword.Focus()
                Exit Sub
            End If
        End If

        ' Pulls the edited values into _alarmSchedule before the caller or the database sees them.
        SyncAlarmScheduleWithFormFields()

        ' Late-bound call that passes the edited schedule to the owner before it is written to the
        ' database.
        _caller.GetAutoPollAlarmSchedule(_alarmSchedule)

        ' On failure the form stays open with the user's edits and AutoPollUpdated is not raised.
        If Not UpdateAlarmSchedule(_alarmSchedule) Then Exit Sub
        ' Rewrites the notify rows from the list box, skipping empty entries, after
        ' UpdateAlarmSchedule has already written them from EmailList.
        UpdateEmailNotificationList(_alarmSchedule.ControllerID, _alarmSchedule.AutoPollID)
        RaiseEvent AutoPollUpdated()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Updates the tblAutoPoll and tblAutoPoll_Minutely rows when AutoPollID is positive, and
    ''' otherwise inserts both. Then it replaces every notify row for the schedule. Dates go into #
    ''' delimiters and Booleans as their text, and single quotes in strings are doubled. Any
    ''' exception shows a message and returns False; the connection is closed either way.
    ''' </summary>
    Private Function UpdateAlarmSchedule(ByVal alarmSchedule As Schedule.AutoPollMinutely) As Boolean

        Dim sql As String
        Dim db As New DataAccessOleDbStyle
        Try
            db.NewConnection()

            If alarmSchedule.AutoPollID > 0 Then

                'Update
                sql = "UPDATE tblAutoPoll"
                sql &= " SET lControllerID = " & alarmSchedule.ControllerID & ","
                sql &= " dtStartDate = #" & alarmSchedule.StartDate & "#,"
                ' dtAdded is reset to the save time on updates as well as on inserts.
                sql &= " dtAdded = #" & Now & "#,"
                sql &= " lRecurTypeID = " & alarmSchedule.RecurTypeID & ","
                sql &= " bActive = " & alarmSchedule.Active & ","
                sql &= " bEmailOut = " & alarmSchedule.EmailOut & ","
                sql &= " sPassword = '" & Replace(alarmSchedule.Password, "'", "''") & "'"
                sql &= " WHERE lAutoPollID = " & alarmSchedule.AutoPollID
                db.ExecuteNonQuery(sql)

                sql = "UPDATE tblAutoPoll_Minutely"
                sql &= " SET lEveryXMinutes = " & alarmSchedule.EveryXMinutes
                sql &= " WHERE lAutoPollID = " & alarmSchedule.AutoPollID
                db.ExecuteNonQuery(sql)
            Else
                'Insert
                sql = "INSERT INTO tblAutoPoll(lControllerID,dtStartDate,dtAdded,lRecurTypeID,bActive,bEmailOut,sPassword)"
                sql &= " VALUES("
                sql &= alarmSchedule.ControllerID & ","
                sql &= "#" & alarmSchedule.StartDate & "#,"
                sql &= "#" & Now() & "#,"
                sql &= alarmSchedule.RecurTypeID & ","
                sql &= alarmSchedule.Active & ","
                sql &= alarmSchedule.EmailOut & ","
                sql &= "'" & Replace(alarmSchedule.Password, "'", "''") & "')"
                db.ExecuteNonQuery(sql)

                ' @@IDENTITY gives the identity of the last insert on this connection, so it must
                ' run on the same db connection as the INSERT above. The FROM clause yields one
                ' row per table row, so only the first is read.
                sql = "SELECT @@IDENTITY AS NewAutoPollID FROM tblAutoPoll;"
                Dim ds As DataSet
                ds = db.QueryWithDataset(sql, "AutoPoll")
                For Each dr As DataRow In ds.Tables(0).Rows
                    alarmSchedule.AutoPollID = Convert.ToInt32(dr("NewAutoPollID"))
                    Exit For
                Next

                ' The minutely row needs the new AutoPollID, so it can only be inserted after the
                ' identity is read.
                sql = "INSERT INTO tblAutoPoll_Minutely(lAutoPollID,lEveryXMinutes)"
                sql &= " VALUES("
                sql &= alarmSchedule.AutoPollID & ","
                sql &= alarmSchedule.EveryXMinutes & ")"
                db.ExecuteNonQuery(sql)
            End If

            'Now update email list

            sql = "DELETE FROM tblAutoPollNotify WHERE lAutoPollID = " & alarmSchedule.AutoPollID
            db.ExecuteNonQuery(sql)
            For Each email As String In alarmSchedule.EmailList
                sql = "INSERT INTO tblAutoPollNotify (sEmailAddress,lControllerID,lAutoPollID) VALUES("
                sql &= "'" & Replace(email, "'", "''") & "',"
                sql &= alarmSchedule.ControllerID & ","
                sql &= alarmSchedule.AutoPollID & ")"
                db.ExecuteNonQuery(sql)
            Next

        Catch ex As Exception
            MsgBox("Error adding Alarm Schedule information to the database.", MsgBoxStyle.Exclamation, "Alarm Schedule Database Error")
            Return False
        Finally
            db.CloseConnection()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Deletes all notify rows for autoPollID and inserts one per non-empty list box entry. Errors
    ''' are shown but not returned, so Apply still raises AutoPollUpdated and closes after a failure
    ''' here.
    ''' </summary>
    Private Sub UpdateEmailNotificationList(ByVal controllerID As Int32, ByVal autoPollID As Int32)
        Dim db As New DataAccessOleDbStyle
        Dim sql As String = "DELETE FROM tblAutoPollNotify WHERE lAutoPollID = " & autoPollID
        Dim email As String
        Try
            db.NewConnection()

            'Remove the old email notification list
            db.ExecuteNonQuery(sql)
            'Add each email in the notification list to the database
            For Each email In ListBoxNotificationList.Items
                If email.Length > 0 Then
                    sql = "INSERT INTO tblAutoPollNotify (lControllerID,sEmailAddress,lAutoPollID) VALUES(" & controllerID & ",'" & Replace(email, "'", "''") & "'," & autoPollID & ");"
                    db.ExecuteNonQuery(sql)
                End If
            Next

        Catch ex As Exception
            MsgBox("An error occurred while trying to add the notification list to the database. " & ex.ToString, MsgBoxStyle.Exclamation, "Email Notification")
        Finally
            db.CloseConnection()
        End Try
    End Sub
#End Region

    Private Sub TextBoxNotifyEmailAddress_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxNotifyEmailAddress.GotFocus
        ' Clears the placeholder text on first focus so it is not added as an address.
        If TextBoxNotifyEmailAddress.Text = "user@company.com" Then
            TextBoxNotifyEmailAddress.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds the typed address only if it is non-empty and not already an exact, case-sensitive
    ''' match in the list. The textbox is cleared either way. The button stays disabled until KeyUp
    ''' sees new text.
    ''' </summary>
    Private Sub ButtonAddEmailToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddEmailToList.Click

        'Exit if the ListBoxNotificationList already contains the email address
        ButtonAddEmailToList.Enabled = False
        Dim Contains As Boolean = False
        Dim s As String
        For Each s In ListBoxNotificationList.Items
            If s = TextBoxNotifyEmailAddress.Text Then
                Contains = True
            End If
        Next
        If Not Contains Then
            'Add it to the ListBoxNotificationList
            If TextBoxNotifyEmailAddress.Text.Length > 0 Then
                ListBoxNotificationList.Items.Add(TextBoxNotifyEmailAddress.Text)
            End If
        End If

        TextBoxNotifyEmailAddress.Focus()
        TextBoxNotifyEmailAddress.Clear()
    End Sub

    ''' <summary>
    ''' Keeps the remove button in step with the selection, so Remove is only clickable with an item
    ''' selected.
    ''' </summary>
    Private Sub ListBoxNotificationList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxNotificationList.SelectedIndexChanged
        If ListBoxNotificationList.SelectedItems.Count > 0 Then
            'At least one item has been selected, enable the ButtonRemoveEmailFromList
            ButtonRemoveEmailFromList.Enabled = True
        Else
            'No items have been selected, disable the ButtonRemoveEmailFromList
            ButtonRemoveEmailFromList.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enables the add button only while the textbox has text.
    ''' </summary>
    Private Sub TextBoxNotifyEmailAddress_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxNotifyEmailAddress.KeyUp
        If TextBoxNotifyEmailAddress.Text.Length > 0 Then
            'Enable ButtonAddEmailToList
            ButtonAddEmailToList.Enabled = True
        Else
            'Disable ButtonAddEmailToList
            ButtonAddEmailToList.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Keeps the schedule in step with the checkbox right away; SyncAlarmScheduleWithFormFields
    ''' sets the same value again on Apply.
    ''' </summary>
    Private Sub cbEMailOut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEMailOut.CheckedChanged
        _alarmSchedule.EmailOut = cbEMailOut.Checked
    End Sub

    ''' <summary>
    ''' Only SelectedItem, the first selected entry, is removed per click.
    ''' </summary>
    Private Sub ButtonRemoveEmailFromList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemoveEmailFromList.Click
        ListBoxNotificationList.Items.Remove(ListBoxNotificationList.SelectedItem)
    End Sub

    Private Sub btnOpenSmtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSmtp.Click
        RaiseEvent OpenSmtpServer()
    End Sub
    ''' <summary>
    ''' Returns False if any enabled tblEmailConfig row has a blank server, sender address or port,
    ''' or if the query fails. With no rows, or only disabled rows, it returns True.
    ''' </summary>
    Private Function IsSmtpConfigured() As Boolean
        Dim db As New DataAccessOleDbStyle
        Dim Smtp As Boolean = True
        Try
            Dim sql As String = "SELECT sSMTPServerAddress,sEMailAddress,bEnabled,lSmtpServerPort FROM tblEmailConfig"
            db.NewConnection()
            Dim ds As DataSet = db.QueryWithDataset(sql, "Smtp")
            ' Closed before the loop since the DataSet holds the rows; on an exception there is no
            ' Finally, so this close is skipped.
            db.CloseConnection()

            For Each dr As DataRow In ds.Tables(0).Rows
                If Convert.ToBoolean(dr("bEnabled")) Then
                    ' Email Out enabled...check for configuration
                    If dr("sSMTPServerAddress").ToString.Trim.Length < 1 Then
                        Smtp = False
                    End If
                    If dr("sEMailAddress").ToString.Trim.Length < 1 Then
                        Smtp = False
                    End If
                    If dr("lSmtpServerPort").ToString.Trim.Length < 1 Then
                        Smtp = False
                    End If
                End If
            Next dr
        Catch ex As Exception
            Smtp = False
        End Try
        Return Smtp
    End Function

End Class
