' Loads one controller's settings and its auto-poll and alarm schedule summaries from the database
' into the setup form, and writes auto-poll schedules back. FillCurrentController reads the
' tblController row for selectedSeldatixNode.nodeIndex, refreshes the form-level AutoPollStruct
' and sets radio buttons, text boxes and combos from the row. GoAutoPollInfo saves a udtAutoPoll
' in two steps: first the main tblAutoPoll row, then one child row in the table for its recurrence
' type, linked by lAutoPollID. UpdateAutoPollStatus only switches the active flag of a
' controller's existing schedules. All SQL is built by string concatenation and run through
' dwPublic.
Option Strict On
Option Explicit On 

Imports GarlaTro
Imports GarlaTro.CommInterface
Imports Torlelio.Seldatix.Schedule

Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

#Region " Global Declarations "
    'udtAutoPoll is the User defined type (structure).
#End Region

#Region " Window Procedures "
    ''' <summary>
    ''' Loads the controller row chosen in selectedSeldatixNode and the alarm and auto-poll
    ''' schedule summaries into the form's controls. A failure while reading or filling the row
    ''' shows a message box, and the controls not yet reached keep their previous values.
    ''' </summary>
    Private Function FillCurrentController() As Boolean
        Dim dsController As DataSet
        Dim strCommand As String

        ' The controller ID is joined straight into the SQL text. The LEFT OUTER JOIN keeps the
        ' controller row even when no tlkpControllerType row matches; sControllerType then comes
        ' back null.
        strCommand = "SELECT C.lControllerID," & _
            "CT.sControllerType," & _
            "C.lDefaultConnectMethodID," & _
            "C.sControllerName, " & _
            "C.sPhoneNumber," & _
            "C.sIPAddress," & _
            "C.sSlaveAddress," & _
            "C.sIPPort," & _
            "C.sConfigurePassword," & _
            "C.sServicePassword," & _
            "C.sObserverPassword, " & _
            "C.sAdminPassword," & _
            "C.sUser1Password," & _
            "C.sUser2Password," & _
            "C.sUser3Password," & _
            "C.sUser4Password," & _
            "C.sUser5Password, " & _
            "C.sUser6Password," & _
            "C.sUser7Password," & _
            "C.bActive," & _
            "C.sColor," & _
            "C.lDefaultPwdID," & _
            "C.lModemComPort," & _
            "C.lSerialComPort, " & _
            "C.sDefaultCustomView," & _
            "bBoardView " & _
                            "FROM (tblController C LEFT OUTER JOIN tlkpControllerType CT ON C.lControllerTypeID = CT.lControllerTypeID)" & _
                                " WHERE C.lControllerID = " & selectedSeldatixNode.nodeIndex


        dsController = New DataSet

        ' fill in the initial info
        If IsNumeric(selectedSeldatixNode.nodeIndex) AndAlso selectedSeldatixNode.nodeIndex > 0 Then
            ' AutoPollStruct is form-level state that GoAutoPollInfo also reads. It is only
            ' refreshed for a positive node index, so for any other index it keeps the previous
            ' controller's values, and those drive chkEnableAutoPoll further down.
            AutoPollStruct = FillControllerAutoPollStruct(CInt(selectedSeldatixNode.nodeIndex))
        End If

        If IsNumeric(selectedSeldatixNode.nodeIndex) AndAlso selectedSeldatixNode.nodeIndex > 0 Then
            Dim APMStruct As Torlelio.Seldatix.Schedule.AutoPollMinutely
            ' An EveryXMinutes of zero or less is treated as no alarm schedule, and the checkbox
            ' is then disabled. With a 15-minute schedule the label reads "Occurs every 15
            ' minutes." and the checkbox shows the schedule's Active flag.
            APMStruct = GetAlarmScheduleSummary(CInt(selectedSeldatixNode.nodeIndex))
            If APMStruct.EveryXMinutes > 0 Then
                CheckBoxEnableAlarmSchedule.Checked = APMStruct.Active
                CheckBoxEnableAlarmSchedule.Enabled = True
                LabelAutoPollAlarmInfo.Text = "Occurs every " & CStr(APMStruct.EveryXMinutes) & " minutes."
            Else
                CheckBoxEnableAlarmSchedule.Enabled = False
                LabelAutoPollAlarmInfo.Text = "AutoPoll Alarms schedule has not yet been established"
            End If
        End If

        Try
            Dim defConnect As String = ""

            ' The query runs inside the Try. Any exception from here on jumps to the message box,
            ' so the steps after the failing one never run.
            dsController = dwPublic.QueryWithDataset(strCommand, "tblController")
            txtControllerName.Text = ValidateTextBox(txtControllerName, dsController, "sControllerName")
            ' Controller Active?
            rbtControllerActive.Checked = CBool(ValidateTextBox(rbtControllerActive, dsController, "bActive"))
            ' The bActive text goes through CBool, so "False" or "0" leaves the active button
            ' unchecked and the else branch checks rbtControllerInActive instead.
            If rbtControllerActive.Checked Then
                rbtControllerActive.Checked = True
            Else
                rbtControllerInActive.Checked = True
            End If


            ' The stored ID is compared as text against CStr of each enum value, so the column
            ' must hold the enum's numeric value. Modem and GPRS both select the phone button, and
            ' a blank or unknown ID falls through to Direct.
            Select Case ValidateTextBox(grpControllerConnection, dsController, "lDefaultConnectMethodID")
                Case CStr(CommInterface.DefConnect.Modem)
                    rbtDefaultPhone.Checked = True
                Case CStr(CommInterface.DefConnect.TCP)
                    rbtDefaultIP.Checked = True
                Case CStr(CommInterface.DefConnect.Direct)
                    rbtDefaultDirect.Checked = True
                Case CStr(CommInterface.DefConnect.GPRS)
                    rbtDefaultPhone.Checked = True
                Case Else
                    rbtDefaultDirect.Checked = True
            End Select

            ' Any type name that starts with "DCM" is shown as plain "DCM", so the combo gets one
            ' DCM entry whatever the suffix. This assignment must come before the password Case
            ' Else, which reads cboControllerType.SelectedIndex.
            Dim myVal As String = ValidateTextBox(cboControllerType, dsController, "sControllerType")
            If myVal.StartsWith("DCM") = True Then
                myVal = "DCM"
            End If
            cboControllerType.Text = myVal

            defConnect = ValidateTextBox(grpControllerConnection, dsController, "lDefaultPwdID")
            ' A blank or unrecognised lDefaultPwdID goes to Case Else, where the default is picked
            ' from the controller group.
            Select Case ValidateTextBox(grpControllerConnection, dsController, "lDefaultPwdID")
                Case CStr(CommInterface.PasswordID.Configure)
                    rbtConfigDefault.Checked = True
                Case CStr(CommInterface.PasswordID.Service)
                    rbtServiceDefault.Checked = True
                Case CStr(CommInterface.PasswordID.Observer)
                    rbtObserveDefault.Checked = True
                Case CStr(CommInterface.PasswordID.Admin)
                    rbtAdminDefault.Checked = True
                Case CStr(CommInterface.PasswordID.User1)
                    rbtUser1Default.Checked = True
                Case CStr(CommInterface.PasswordID.User2)
                    rbtUser2Default.Checked = True
                Case CStr(CommInterface.PasswordID.User3)
                    rbtUser3Default.Checked = True
                Case CStr(CommInterface.PasswordID.User4)
                    rbtUser4Default.Checked = True
                Case CStr(CommInterface.PasswordID.User5)
                    rbtUser5Default.Checked = True
                Case CStr(CommInterface.PasswordID.User6)
                    rbtUser6Default.Checked = True
                Case CStr(CommInterface.PasswordID.User7)
                    rbtUser7Default.Checked = True
                ' cboControllerType is assigned above, so this test reads this controller's
                ' type. It also relies on the combo's item order matching the ControllerGroups
                ' values.
                Case Else
                    ' when blank default to Admin on back end controllers and Configure for
                    ' what is left on RS232
                    If cboControllerType.SelectedIndex = CType(Torlelio.ControllerGroups.DCM, Integer) Or _
                    cboControllerType.SelectedIndex = CType(Torlelio.ControllerGroups.MODBUS, Integer) Then
                        rbtAdminDefault.Checked = True
                    Else
                        rbtConfigDefault.Checked = True
                    End If
            End Select

            txtControllerPhone.Text = ValidateTextBox(txtControllerPhone, dsController, "sPhoneNumber")
            txtIPPort.Text = ValidateTextBox(txtIPPort, dsController, "sIPPort")
            txtAdminPwd.Text = ValidateTextBox(txtAdminPwd, dsController, "sAdminPassword")
            txtUser1Pwd.Text = ValidateTextBox(txtUser1Pwd, dsController, "sUser1Password")
            txtUser2Pwd.Text = ValidateTextBox(txtUser2Pwd, dsController, "sUser2Password")
            txtUser3Pwd.Text = ValidateTextBox(txtUser3Pwd, dsController, "sUser3Password")
            txtUser4Pwd.Text = ValidateTextBox(txtUser4Pwd, dsController, "sUser4Password")
            txtUser5Pwd.Text = ValidateTextBox(txtUser5Pwd, dsController, "sUser5Password")
            txtUser6Pwd.Text = ValidateTextBox(txtUser6Pwd, dsController, "sUser6Password")
            txtUser7Pwd.Text = ValidateTextBox(txtUser7Pwd, dsController, "sUser7Password")
            txtConfigPwd.Text = ValidateTextBox(txtConfigPwd, dsController, "sConfigurePassword")
            txtServicePwd.Text = ValidateTextBox(txtServicePwd, dsController, "sServicePassword")
            txtObservePwd.Text = ValidateTextBox(txtObservePwd, dsController, "sObserverPassword")
            txtIPAddress.Text = ValidateTextBox(txtIPAddress, dsController, "sIPAddress")

            Try
                ' The modem port is stored 1-based and the combo index is 0-based, so port 3
                ' selects index 2. A null value leaves the current selection alone. Errors from a
                ' missing row or an index outside the list are swallowed here, so the rest of the
                ' load still runs.
                If Not dsController.Tables(0).Rows(0).IsNull("lModemComPort") Then
                    Dim myInt As Integer = CInt(dsController.Tables(0).Rows(0).Item("lModemComPort"))
                    cboModemPort.SelectedIndex = myInt - 1
                End If
            Catch ex As Exception

            End Try
            ' The serial port is only changed when the combo already has a selection. A stored
            ' value of "2" goes through CDbl to 2, minus 1 gives index 1. This step has no inner
            ' Try, so a blank value throws to the outer catch, and the auto-poll checkbox, summary
            ' and buttons below are then left unset.
            If cboSerialPort.SelectedIndex >= 0 Then
                cboSerialPort.SelectedIndex = CInt(CDbl(ValidateTextBox(cboSerialPort, dsController, "lSerialComPort")) - 1)
            End If
            ' Takes its value from the struct loaded by FillControllerAutoPollStruct at the top of
            ' this method.
            chkEnableAutoPoll.Checked = AutoPollStruct.isActive
            If IsNumeric(selectedSeldatixNode.nodeIndex) AndAlso selectedSeldatixNode.nodeIndex > 0 Then
                lblAutoPollInfo.Text = GetAutoPollSchedSummary(CInt(selectedSeldatixNode.nodeIndex))
            End If
            ' Button availability follows the form's ControllerID, not nodeIndex. With no positive
            ' ID, the schedule setup and connect buttons stay disabled.
            If IsNumeric(ControllerID) AndAlso ControllerID > 0 Then
                EnableAutoPollButtons(True)
                ButtonConnectToController.Enabled = True
            Else
                EnableAutoPollButtons(False)
                ButtonConnectToController.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Only drops the local reference to the DataSet; it is not disposed here.
            dsController = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Enables or disables the alarm and auto-poll setup buttons together. The alarm checkbox is
    ''' left out because its state depends on whether an alarm schedule exists.
    ''' </summary>
    Private Sub EnableAutoPollButtons(ByVal enable As Boolean)
        ButtonAlarmScheduleSetup.Enabled = enable
        btnAutoPollSetup.Enabled = enable
        ' CheckBoxEnableAlarmSchedule - set in FillCurrentController
    End Sub
    ''' <summary>
    ''' Sets bActive on every tblAutoPoll row of the controller from chkEnableAutoPoll and returns
    ''' the ExecuteNonQuery result. A non-positive ID shows a message, runs no SQL and returns
    ''' False.
    ''' </summary>
    Private Function UpdateAutoPollStatus(ByVal controllerID As Integer) As Boolean
        Dim strCommand As String
        Dim stat As Boolean

        If controllerID > 0 Then

            strCommand = "UPDATE tblAutoPoll"
            ' CStr on a Boolean gives "True" or "False", and that text goes into the SQL as the
            ' value. Rows whose recurrence type is MODBUSHEARTBEAT are excluded, so the checkbox
            ' never switches them.
            strCommand = strCommand & " SET bActive = " & CStr(chkEnableAutoPoll.Checked)
            strCommand = strCommand & " WHERE lRecurTypeID <> " & CStr(CInt(RecurType.MODBUSHEARTBEAT))
            strCommand = strCommand & " AND lControllerID = " & CStr(controllerID) & ";"

            stat = dwPublic.ExecuteNonQuery(strCommand)
        Else
            MsgBox("An Auto Poll ID was not defined", MsgBoxStyle.Exclamation, "Auto Poll Setup Error")
        End If
        Return stat
    End Function
    ''' <summary>
    ''' Saves APStruct as a tblAutoPoll row plus a recurrence-specific child row. For a new schedule
    ''' it writes the new lAutoPollID back into APStruct through the ByRef parameter. Returns the
    ''' result of the last command run.
    ''' </summary>
    Private Function GoAutoPollInfo(ByVal controllerID As Integer, ByRef APStruct As udtAutoPoll) As Boolean
        Dim tblExistingRecord As DataSet
        Dim strCommand As String = ""
        Dim addingNewAutoPoll As Boolean
        Dim subcommand As String = ""
        Dim pre_interval_command As String = ""
        Dim recordExists As Boolean = False
        Dim stat As Boolean

        ' A positive autoPollID marks an existing tblAutoPoll row to update. Zero or a negative
        ' value means a new row is inserted.
        If IsNumeric(APStruct.autoPollID) AndAlso APStruct.autoPollID > 0 Then
            addingNewAutoPoll = False
        Else
            addingNewAutoPoll = True
        End If
        If Not addingNewAutoPoll Then   ' there is already a record of this connection in tblAutoPoll
            strCommand = "UPDATE tblAutoPoll"
            strCommand = strCommand & " SET lControllerID = " & CStr(APStruct.controllerID) & ","
            ' Dates are turned into text with CStr, which uses the current culture's format, and
            ' placed between # delimiters. dtNextRuntime is cleared to NULL and dtAdded is reset
            ' to now on each update. bActive comes from the checkbox, not from the struct.
            strCommand = strCommand & " dtStartDate = #" & CStr(APStruct.startDate) & "#,"
            strCommand = strCommand & " dtNextRuntime = NULL,"
            strCommand = strCommand & " dtAdded = #" & CStr(DateTime.Now) & "#,"
            strCommand = strCommand & " lRecurTypeID = " & CInt(APStruct.recurTypeID) & ","
            strCommand = strCommand & " bGetDataHistory = TRUE,"            ' all MODBUS AutoPolls must do this
            strCommand = strCommand & " bGetActiveAlarms = FALSE,"
            strCommand = strCommand & " lDataHistoryRangeID = " & CStr(APStruct.historyRangeID) & ","
            strCommand = strCommand & " bActive = " & CStr(chkEnableAutoPoll.Checked) & ","
            strCommand = strCommand & " bEmailOut = " & CStr(APStruct.EMailEnabled) & ","
            ' Single quotes in the password are doubled so the string literal stays closed; for
            ' example ab'c is written as 'ab''c'.
            strCommand = strCommand & " sPassword = '" & Replace(APStruct.password, "'", "''") & "'"
            strCommand = strCommand & " WHERE lAutoPollID = " & CInt(APStruct.autoPollID) & ";"

            ' Checks whether the child table for the chosen recurrence type already has a row for
            ' this schedule. Recurrence types other than these four leave the probe empty, and no
            ' child row is read or written for them.
            Select Case APStruct.recurTypeID
                Case RecurType.HOURLY
                    pre_interval_command = "SELECT lAutoPollID FROM tblAutoPoll_Hourly WHERE lAutoPollID = " & CStr(APStruct.autoPollID)
                Case RecurType.DAILY
                    pre_interval_command = "SELECT lAutoPollID FROM tblAutoPoll_Daily WHERE lAutoPollID = " & CStr(APStruct.autoPollID)
                Case RecurType.WEEKLY
                    pre_interval_command = "SELECT lAutoPollID FROM tblAutoPoll_Weekly WHERE lAutoPollID = " & CStr(APStruct.autoPollID)
                Case RecurType.MONTHLY
                    pre_interval_command = "SELECT lAutoPollID FROM tblAutoPoll_Monthly WHERE lAutoPollID = " & CStr(APStruct.autoPollID)
            End Select

            ' VB compares a String with Nothing as if Nothing were "", so an empty probe command
            ' skips the query and recordExists stays False.
            If pre_interval_command <> Nothing Then
                tblExistingRecord = dwPublic.QueryWithDataset(pre_interval_command, "tExistingRecord")
                If tblExistingRecord.Tables("tExistingRecord").Rows.Count > 0 Then
                    recordExists = True
                Else
                    recordExists = False
                End If
                tblExistingRecord.Dispose()
            End If
        Else    ' addingNewAutoPoll
            ' The insert takes the controller from the controllerID parameter, while the update
            ' above uses APStruct.controllerID.
            strCommand = "INSERT INTO tblAutoPoll"
            strCommand = strCommand & " (lControllerID,"
            strCommand = strCommand & "dtStartDate,"
            strCommand = strCommand & "bEmailOut,"
            strCommand = strCommand & "dtAdded,"
            strCommand = strCommand & "lRecurTypeID,"
            strCommand = strCommand & "bActive,"
            strCommand = strCommand & "bGetDataHistory,"
            strCommand = strCommand & "bGetActiveAlarms,"
            strCommand = strCommand & "lDataHistoryRangeID,"
            strCommand = strCommand & "sPassword)"
            strCommand = strCommand & " VALUES("
            strCommand = strCommand & CStr(controllerID) & ","
            strCommand = strCommand & "#" & CStr(APStruct.startDate) & "#,"
            strCommand = strCommand & CStr(APStruct.EMailEnabled) & ","
            strCommand = strCommand & "#" & CStr(DateTime.Now) & "#,"
            strCommand = strCommand & CInt(APStruct.recurTypeID) & ","
            strCommand = strCommand & CStr(chkEnableAutoPoll.Checked) & ","
            strCommand = strCommand & "TRUE,"                       ' all MODBUS AutoPolls must do this
            strCommand = strCommand & "FALSE,"                      ' set this if an active alarm occurs with AutoPoll
            strCommand = strCommand & CStr(APStruct.historyRangeID) & ","
            strCommand = strCommand & "'" & Replace(APStruct.password, "'", "''") & "')"
        End If

        ' The main row is written first, so that a new schedule has an ID before its child row is
        ' created.
        stat = dwPublic.ExecuteNonQuery(strCommand)
        If addingNewAutoPoll Then
            ' The new ID is taken as the highest lAutoPollID in tblAutoPoll. recordExists is still
            ' False on this path, so the child row below is always inserted.
            APStruct.autoPollID = GetMaxID("tblAutoPoll", "lAutoPollID")
        End If
        ' Child rows are only written when the main command reported success.
        If stat Then
            ' now update or insert the specifics
            If recordExists Then
                ' The child row exists in this recurrence type's table, so only its interval
                ' fields change. If the type changed, a row in the previous type's table is not
                ' touched here.
                Select Case APStruct.recurTypeID
                    Case RecurType.HOURLY
                        subcommand = "UPDATE tblAutoPoll_Hourly"
                        subcommand = subcommand & " SET lEveryXHours = " & CInt(APStruct.everyXHour)
                        subcommand = subcommand & " WHERE lAutoPollID = " & CInt(APStruct.autoPollID) & ";"
                    Case RecurType.DAILY
                        subcommand = "UPDATE tblAutoPoll_Daily"
                        subcommand = subcommand & " SET lEveryXDays = " & CInt(APStruct.everyXDay)
                        subcommand = subcommand & " WHERE lAutoPollID = " & CInt(APStruct.autoPollID) & ";"
                    Case RecurType.WEEKLY
                        subcommand = "UPDATE tblAutoPoll_Weekly"
                        subcommand = subcommand & " SET lEveryXWeeks = " & CInt(APStruct.everyXWeek) & ","
                        subcommand = subcommand & "bRunOnSun = " & CStr(APStruct.runOnSun) & ","
                        subcommand = subcommand & "bRunOnMon = " & CStr(APStruct.runOnMon) & ","
                        subcommand = subcommand & "bRunOnTue = " & CStr(APStruct.runOnTue) & ","
                        subcommand = subcommand & "bRunOnWed = " & CStr(APStruct.runOnWed) & ","
                        subcommand = subcommand & "bRunOnThu = " & CStr(APStruct.runOnThu) & ","
                        subcommand = subcommand & "bRunOnFri = " & CStr(APStruct.runOnFri) & ","
                        subcommand = subcommand & "bRunOnSat = " & CStr(APStruct.runOnSat)
                        subcommand = subcommand & " WHERE lAutoPollID = " & CInt(APStruct.autoPollID) & ";"
                    Case RecurType.MONTHLY
                        subcommand = "UPDATE tblAutoPoll_Monthly"
                        ' Monthly schedules are always saved with lEveryXMonths = 1. Only the day
                        ' of month and the last-day flag come from the struct.
                        subcommand = subcommand & " SET lEveryXMonths = 1,"
                        subcommand = subcommand & " lDayOfMonthToRun = " & CInt(APStruct.dayOfMonth) & ","
                        subcommand = subcommand & " bLastDayOfMonth = " & CStr(APStruct.lastDayOfMonth)
                        subcommand = subcommand & " WHERE lAutoPollID = " & CInt(APStruct.autoPollID) & ";"
                End Select
            Else
                ' No child row exists yet for this type, so one is inserted with the current
                ' autoPollID.
                Select Case APStruct.recurTypeID
                    Case RecurType.HOURLY
                        subcommand = "INSERT INTO tblAutoPoll_Hourly"
                        subcommand = subcommand & " (lAutoPollID,lEveryXHours)"
                        subcommand = subcommand & " VALUES(" & CInt(APStruct.autoPollID) & "," & CInt(APStruct.everyXHour) & ");"
                    Case RecurType.DAILY
                        subcommand = "INSERT INTO tblAutoPoll_Daily"
                        subcommand = subcommand & " (lAutoPollID,lEveryXDays)"
                        subcommand = subcommand & " VALUES(" & CInt(APStruct.autoPollID) & "," & CInt(APStruct.everyXDay) & ");"
                    Case RecurType.WEEKLY
                        subcommand = "INSERT INTO tblAutoPoll_Weekly"
                        subcommand = subcommand & " (lAutoPollID,"
                        subcommand = subcommand & "lEveryXWeeks,"
                        subcommand = subcommand & "bRunOnSun,"
                        subcommand = subcommand & "bRunOnMon,"
                        subcommand = subcommand & "bRunOnTue,"
                        subcommand = subcommand & "bRunOnWed,"
                        subcommand = subcommand & "bRunOnThu,"
                        subcommand = subcommand & "bRunOnFri,"
                        subcommand = subcommand & "bRunOnSat)"
                        subcommand = subcommand & " VALUES("
                        subcommand = subcommand & CInt(APStruct.autoPollID) & ","
                        subcommand = subcommand & CInt(APStruct.everyXWeek) & ","
                        subcommand = subcommand & CStr(APStruct.runOnSun) & ","
                        subcommand = subcommand & CStr(APStruct.runOnMon) & ","
                        subcommand = subcommand & CStr(APStruct.runOnTue) & ","
                        subcommand = subcommand & CStr(APStruct.runOnWed) & ","
                        subcommand = subcommand & CStr(APStruct.runOnThu) & ","
                        subcommand = subcommand & CStr(APStruct.runOnFri) & ","
                        subcommand = subcommand & CStr(APStruct.runOnSat) & ");"
                    Case RecurType.MONTHLY
                        subcommand = "INSERT INTO tblAutoPoll_Monthly"
                        subcommand = subcommand & " (lAutoPollID,"
                        subcommand = subcommand & "lEveryXMonths,"
                        subcommand = subcommand & "lDayOfMonthToRun,"
                        subcommand = subcommand & "bLastDayOfMonth)"
                        subcommand = subcommand & " VALUES("
                        subcommand = subcommand & CInt(APStruct.autoPollID) & ","
                        subcommand = subcommand & "1,"
                        subcommand = subcommand & CInt(APStruct.dayOfMonth) & ","
                        subcommand = subcommand & CStr(APStruct.lastDayOfMonth) & ");"
                End Select
            End If
            ' subcommand is still empty for recurrence types outside the four handled above, and
            ' then nothing more runs.
            If subcommand <> Nothing Then
                Try
                    stat = dwPublic.ExecuteNonQuery(subcommand)
                    ' Clears the flag on the form-level AutoPollStruct, not on APStruct. This
                    ' happens whenever the child command returns without throwing, whatever it
                    ' returns. If it throws, the full exception text is shown and stat keeps the
                    ' main command's result.
                    AutoPollStruct.changesHaveBeenMade = False
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        End If

        ' Returns the child command's result when one ran, otherwise the main command's result.
        Return stat
    End Function
#End Region
End Class
