' Loads a controller's auto-poll schedule from the database, turns it into the one-line text shown
' on this setup form, and handles a few of the form's events. FillControllerAutoPollStruct joins
' tblAutoPoll with its hourly, daily, weekly and monthly detail tables into one udtAutoPoll and
' fills defaults for null columns. The two GetAutoPollSchedSummary overloads build the same
' wording, one from such a structure and one straight from the database; the database one also
' enables or disables chkEnableAutoPoll. The minutely schedule is kept apart: the other queries
' skip recur type Minutely, while GetAlarmScheduleSummary and GetAutoPollAlarmSchedule read and
' show it. The class-level variables AutoPollStruct, autoPollAlarmSchedule and autoPollUpdated
' carry state between these calls and the child setup forms.
Imports GarlaTro.Comm
Imports dbWrapper

Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members take values 0, 1, 2 and so on in declaration order, so lSystemID is 0 and sNotes is
    ''' 16; inserting a member shifts every value after it.
    ''' </summary>
    Private Enum qryGetSystems
        lSystemID
        lParentSystemID
        sSystemName
        bActive
        lSystemInfoID
        sStreet
        sCity
        sState
        sZip
        sZip_4
        sCountry
        sPhone
        sIDCode
        sLocationNumber
        sContactName
        sEmail
        sNotes

    End Enum

    ''' <summary>
    ''' Members count from 0 in order, so lControllerID is 0, sConfigurePassword 8, sUser7Password
    ''' 18 and lSerialComPort 23; reordering changes these values.
    ''' </summary>
    Private Enum qryGetController
        lControllerID
        sControllerType
        lDefaultConnectMethodID
        sControllerName
        sPhoneNumber
        sIPAddress
        sSlaveAddress
        sIPPort
        sConfigurePassword
        sServicePassword
        sObserverPassword
        sAdminPassword
        sUser1Password
        sUser2Password
        sUser3Password
        sUser4Password
        sUser5Password
        sUser6Password
        sUser7Password
        bActive
        sColor
        lDefaultPwdID
        lModemComPort
        lSerialComPort
    End Enum

    ''' <summary>
    ''' Single member with the value 0.
    ''' </summary>
    Private Enum qryGetControllerType
        sControllerType
    End Enum

    ''' <summary>
    ''' Returns one udtAutoPoll for the controller, built from its non-minutely auto-poll rows
    ''' joined to all four detail tables. Each row overwrites every field, so with several rows the
    ''' last one read wins. With no rows the structure comes back as New left it, with zero IDs and
    ''' False flags. Null columns get the defaults below; the columns of a detail table that has no
    ''' row for the schedule are always null.
    ''' </summary>
    Private Function FillControllerAutoPollStruct(ByVal controllerID As Integer) As udtAutoPoll
        Dim ds As New DataSet
        Dim mySqlString As String
        Dim PollStructure As New udtAutoPoll
        Dim temprow As DataRow
        Dim intControllerID As Integer = controllerID

        ' The aliases controllerID and autoPollID are the names the null checks below use; every
        ' other column keeps its own name.
        mySqlString = "SELECT C.lControllerID As controllerID,AP.lAutoPollID As autoPollID," & _
                                  "AP.dtStartDate,AP.lRecurTypeID,AP.bGetDataHistory,AP.bActive,AP.bPollForNewAlarms," & _
                                  "AP.bGetActiveAlarms,AP.lDataHistoryRangeID,AP.bEmailOut,AP.sPassword," & _
                                  "APH.lEveryXHours,APD.lEveryXDays,APW.lEveryXWeeks,APW.bRunOnSun,APW.bRunOnMon,APW.bRunOnTue,APW.bRunOnWed," & _
                                  "APW.bRunOnThu,APW.bRunOnFri,APW.bRunOnSat," & _
                                  "APM.lEveryXMonths,APM.lDayOfMonthToRun,APM.bLastDayOfMonth"
        ' Left joins keep the tblAutoPoll row when a detail table has no matching row, and those
        ' detail columns then read as DBNull.
        mySqlString = mySqlString & " FROM (((((tblController C LEFT OUTER JOIN tblAutoPoll AP" & _
                                    " ON C.lControllerID = AP.lControllerID)" & _
                                    " LEFT OUTER JOIN tblAutoPoll_Hourly APH" & _
                                    " ON AP.lAutoPollID = APH.lAutoPollID)" & _
                                    " LEFT OUTER JOIN tblAutoPoll_Daily APD" & _
                                    " ON AP.lAutoPollID = APD.lAutoPollID)" & _
                                    " LEFT OUTER JOIN tblAutoPoll_Weekly APW" & _
                                    " ON AP.lAutoPollID = APW.lAutoPollID)" & _
                                    " LEFT OUTER JOIN tblAutoPoll_Monthly APM" & _
                                    " ON AP.lAutoPollID = APM.lAutoPollID)"

        ' Minutely schedules are left out here; GetAlarmScheduleSummary reads them on their own.
        mySqlString = mySqlString & "WHERE AP.lRecurTypeID <> " & Convert.ToInt32(udtAutoPollRecurType.Minutely)
        mySqlString = mySqlString & " AND C.lControllerID = " & intControllerID & ";"
        ' The loop below reads the table by the same name passed here, tAutoPoll.
        ds = dwPublic.QueryWithDataset(mySqlString, "tAutoPoll")

        For Each temprow In ds.Tables("tAutoPoll").Rows
            If temprow.IsNull("autoPollID") Then
                PollStructure.autoPollID = -9999
            Else
                PollStructure.autoPollID = CInt(temprow.Item("autoPollID"))
            End If
            ' A null bActive counts as inactive, the same as a stored False.
            If temprow.IsNull("bActive") OrElse temprow.Item("bActive") = False Then
                PollStructure.isActive = False
            Else
                PollStructure.isActive = True
            End If
            If temprow.IsNull("controllerID") Then
                PollStructure.controllerID = -9999
            Else
                PollStructure.controllerID = CInt(temprow.Item("controllerID"))
            End If
            ' Null detail columns default to day 1 of the month and an interval of 1 hour, day or
            ' week. For example, a weekly schedule with no monthly row gets dayOfMonth 1 and
            ' lastDayOfMonth False.
            If temprow.IsNull("lDayOfMonthToRun") Then
                PollStructure.dayOfMonth = 1
            Else
                PollStructure.dayOfMonth = CShort(temprow.Item("lDayOfMonthToRun"))
            End If
            If temprow.IsNull("lEveryXHours") Then
                PollStructure.everyXHour = 1
            Else
                PollStructure.everyXHour = CShort(temprow.Item("lEveryXHours"))
            End If
            If temprow.IsNull("lEveryXDays") Then
                PollStructure.everyXDay = 1
            Else
                PollStructure.everyXDay = CShort(temprow.Item("lEveryXDays"))
            End If
            If temprow.IsNull("lEveryXWeeks") Then
                PollStructure.everyXWeek = 1
            Else
                PollStructure.everyXWeek = CShort(temprow.Item("lEveryXWeeks"))
            End If
            ' These two flags default to True when null, so a schedule with no stored choice
            ' fetches both active alarms and data history.
            If temprow.IsNull("bGetActiveAlarms") Then
                PollStructure.getActiveAlarms = True
            Else
                PollStructure.getActiveAlarms = CBool(temprow.Item("bGetActiveAlarms"))
            End If
            If temprow.IsNull("bGetDataHistory") Then
                PollStructure.getDataHistory = True
            Else
                PollStructure.getDataHistory = CBool(temprow.Item("bGetDataHistory"))
            End If
            ' A null range falls back to AUTOPOLLRANGE_ALL, which is 1.
            If temprow.IsNull("lDataHistoryRangeID") Then
                PollStructure.historyRangeID = AUTOPOLLRANGE_ALL
            Else
                PollStructure.historyRangeID = CInt(temprow.Item("lDataHistoryRangeID"))
            End If
            If temprow.IsNull("bLastDayOfMonth") Then
                PollStructure.lastDayOfMonth = False
            Else
                PollStructure.lastDayOfMonth = CBool(temprow.Item("bLastDayOfMonth"))
            End If
            ' A null recur type becomes Monthly; if the monthly columns are null too, the defaults
            ' above summarize as day 1 of every month.
            If temprow.IsNull("lRecurTypeID") Then
                PollStructure.recurTypeID = udtAutoPollRecurType.Monthly
            Else
                PollStructure.recurTypeID = CShort(temprow.Item("lRecurTypeID"))
            End If

            ' A null weekday flag means the schedule does not run on that day.
            If temprow.IsNull("bRunOnSun") Then
                PollStructure.runOnSun = False
            Else
                PollStructure.runOnSun = CBool(temprow.Item("bRunOnSun"))
            End If
            If temprow.IsNull("bRunOnMon") Then
                PollStructure.runOnMon = False
            Else
                PollStructure.runOnMon = CBool(temprow.Item("bRunOnMon"))
            End If
            If temprow.IsNull("bRunOnTue") Then
                PollStructure.runOnTue = False
            Else
                PollStructure.runOnTue = CBool(temprow.Item("bRunOnTue"))
            End If
            If temprow.IsNull("bRunOnWed") Then
                PollStructure.runOnWed = False
            Else
                PollStructure.runOnWed = CBool(temprow.Item("bRunOnWed"))
            End If
            If temprow.IsNull("bRunOnThu") Then
                PollStructure.runOnThu = False
            Else
                PollStructure.runOnThu = CBool(temprow.Item("bRunOnThu"))
            End If
            If temprow.IsNull("bRunOnFri") Then
                PollStructure.runOnFri = False
            Else
                PollStructure.runOnFri = CBool(temprow.Item("bRunOnFri"))
            End If
            If temprow.IsNull("bRunOnSat") Then
                PollStructure.runOnSat = False
            Else
                PollStructure.runOnSat = CBool(temprow.Item("bRunOnSat"))
            End If
            ' A null start date becomes the current local time, so the summary then shows the time
            ' at which the row was read.
            If temprow.IsNull("dtStartDate") Then
                PollStructure.startDate = Now
            Else
                PollStructure.startDate = CDate(temprow.Item("dtStartDate"))
            End If
            ' Null e-mail and new-alarm flags default to True, and a null password becomes an
            ' empty string.
            If temprow.IsNull("bEmailOut") Then
                PollStructure.EMailEnabled = True
            Else
                PollStructure.EMailEnabled = CBool(temprow.Item("bEmailOut"))
            End If
            If temprow.IsNull("bPollForNewAlarms") Then
                PollStructure.pollForNewAlarms = True
            Else
                PollStructure.pollForNewAlarms = CBool(temprow.Item("bPollForNewAlarms"))
            End If
            If temprow.IsNull("sPassword") Then
                PollStructure.password = ""
            Else
                PollStructure.password = CStr(temprow.Item("sPassword"))
            End If
        Next temprow

        ' Only the DataSet is released; the returned structure is a value type and does not depend
        ' on it.
        ds.Dispose()
        Return PollStructure
    End Function


    ''' <summary>
    ''' Takes the caller's structure by reference, loads or summarizes it, and writes the result
    ''' back into the caller's variable. With a positive controllerID, GoAutoPollInfo is handed the
    ''' form's copy and the label is built from the database. Otherwise the label is built from the
    ''' structure itself and the enable box is made usable.
    ''' </summary>
    Public Sub GetAutoPollStructure(ByRef PassedAutoPollStruct As udtAutoPoll)
        Try
            ' AutoPollStruct is a class-level copy; udtAutoPoll is a Structure, so later changes
            ' to it reach the caller only through the write-back after the If.
            AutoPollStruct = PassedAutoPollStruct
            If IsNumeric(AutoPollStruct.controllerID) AndAlso AutoPollStruct.controllerID > 0 Then
                Dim bProceed As Boolean = GoAutoPollInfo(AutoPollStruct.controllerID, AutoPollStruct)
                lblAutoPollInfo.Text = GetAutoPollSchedSummary(AutoPollStruct.controllerID)

            Else
                lblAutoPollInfo.Text = GetAutoPollSchedSummary(AutoPollStruct)
                chkEnableAutoPoll.Enabled = True

            End If

            PassedAutoPollStruct = AutoPollStruct

        Catch ex As Exception
            ' If anything above throws, the full exception text is shown and the write-back is
            ' skipped, so the caller's variable keeps what it passed in.
            MsgBox(ex.ToString)
        End Try
        ' The checkbox keeps its state, which GoAutoPollInfo has just saved as bActive; in the
        ' controller path its Enabled value is the one set by GetAutoPollSchedSummary(controllerID).
    End Sub
    ''' <summary>
    ''' Stores the minutely alarm schedule in autoPollAlarmSchedule and shows it. An EveryXMinutes
    ''' above zero counts as established: the check box mirrors Active and becomes usable, and 15
    ''' gives "Occurs every 15 minutes.". Zero or less disables the box and leaves its checked state
    ''' as it was.
    ''' </summary>
    Public Sub GetAutoPollAlarmSchedule(ByVal alarmSchedule As Schedule.AutoPollMinutely)
        autoPollAlarmSchedule = alarmSchedule
        If alarmSchedule.EveryXMinutes > 0 Then
            CheckBoxEnableAlarmSchedule.Checked = alarmSchedule.Active
            CheckBoxEnableAlarmSchedule.Enabled = True
            LabelAutoPollAlarmInfo.Text = "Occurs every " & alarmSchedule.EveryXMinutes & " minutes."
        Else
            CheckBoxEnableAlarmSchedule.Enabled = False
            LabelAutoPollAlarmInfo.Text = "AutoPoll Alarms schedule has not yet been established"
        End If
    End Sub
    ''' <summary>
    ''' Reads the controller's minutely schedule through an inner join, so only auto-poll rows with
    ''' a tblAutoPoll_Minutely row count; the recur type itself is not filtered. Each row overwrites
    ''' both values, so the last row wins, and with no rows the object is returned as constructed.
    ''' </summary>
    Public Function GetAlarmScheduleSummary(ByVal controllerID As Integer) As Schedule.AutoPollMinutely
        Dim ds As DataSet
        Dim dr As DataRow
        Dim mysqlstring As String
        Dim minutelySchedule As New Schedule.AutoPollMinutely

        mysqlstring = "SELECT AP.bActive,M.lEveryXMinutes"
        mysqlstring &= " FROM tblAutoPoll AP INNER JOIN tblAutoPoll_Minutely M ON AP.lAutoPollID = M.lAutoPollID"
        mysqlstring &= " WHERE AP.lControllerID = " & controllerID

        ' Unlike the other queries in this file, this one opens a connection just before the query
        ' and closes it right after.
        dwPublic.NewConnection()
        ds = dwPublic.QueryWithDataset(mysqlstring, "AutoPoll")
        dwPublic.CloseConnection()

        For Each dr In ds.Tables(0).Rows
            ' Convert.ToInt32 and Convert.ToBoolean throw on DBNull, so both columns must hold
            ' values.
            minutelySchedule.EveryXMinutes = Convert.ToInt32(dr("lEveryXMinutes"))
            minutelySchedule.Active = Convert.ToBoolean(dr("bActive"))
        Next
        Return minutelySchedule
    End Function

    ''' <summary>
    ''' Builds the schedule text from a structure alone, without the database, in the same wording
    ''' as the controllerID overload. Any recurTypeID outside the four handled cases, such as 0 in a
    ''' new structure or Minutely, keeps the "not yet been established" text.
    ''' </summary>
    Public Function GetAutoPollSchedSummary(ByVal StructToSummarize As udtAutoPoll) As String
        Dim strSummary As String = "Auto Poll schedule has not yet been established"
        Select Case StructToSummarize.recurTypeID
            Case udtAutoPollRecurType.Hourly
                strSummary = "Occurs every "
                strSummary &= StructToSummarize.everyXHour & " hours"
            Case udtAutoPollRecurType.Daily
                strSummary = "Occurs every "
                strSummary &= StructToSummarize.everyXDay & " day(s) at "
                ' The format "h:mm tt" shows only the time of startDate; for example, 14:05 shows
                ' as 2:05 PM under an English culture.
                strSummary &= StructToSummarize.startDate.ToString("h:mm tt")
            Case udtAutoPollRecurType.Weekly
                ' Each chosen day adds its name plus ", " in Sunday-to-Saturday order. For
                ' example, Monday and Wednesday every 2 weeks at 9:00 give "Occurs every 2 week(s)
                ' on Monday, Wednesday,  at 9:00 AM".
                Dim strDaysOfWeek As String = ""
                If StructToSummarize.runOnSun = True Then
                    strDaysOfWeek &= "Sunday, "
                End If
                If StructToSummarize.runOnMon = True Then
                    strDaysOfWeek &= "Monday, "
                End If
                If StructToSummarize.runOnTue = True Then
                    strDaysOfWeek &= "Tuesday, "
                End If
                If StructToSummarize.runOnWed = True Then
                    strDaysOfWeek &= "Wednesday, "
                End If
                If StructToSummarize.runOnThu = True Then
                    strDaysOfWeek &= "Thursday, "
                End If
                If StructToSummarize.runOnFri = True Then
                    strDaysOfWeek &= "Friday, "
                End If
                If StructToSummarize.runOnSat = True Then
                    strDaysOfWeek &= "Saturday, "
                End If

                strSummary = "Occurs every "
                strSummary &= StructToSummarize.everyXWeek & " week(s) on "
                strSummary &= strDaysOfWeek & " at "
                strSummary &= StructToSummarize.startDate.ToString("h:mm tt")
            Case udtAutoPollRecurType.Monthly
                'Determine whether monthly selected was last day every n months
                '   or selected date every n months.
                If StructToSummarize.lastDayOfMonth = True Then
                    ' The last-day flag takes priority over dayOfMonth; udtAutoPoll has no months
                    ' interval, so the text always says every month.
                    strSummary = "Occurs the last day of every month at " & _
                                 StructToSummarize.startDate.ToString("h:mm tt")

                ElseIf StructToSummarize.dayOfMonth <> 0 AndAlso StructToSummarize.dayOfMonth > 0 Then
                    ' A dayOfMonth of 1 or more is shown as it is, so 15 gives "Occurs day 15 of
                    ' every month at ..."; zero or a negative value falls through to the
                    ' reconfigure text.
                    strSummary = "Occurs day " & StructToSummarize.dayOfMonth & " of every month at " & _
                                 StructToSummarize.startDate.ToString("h:mm tt")
                Else
                    strSummary = "This Auto Poll schedule needs to be reconfigured."
                End If
        End Select

        Return strSummary

    End Function
    ''' <summary>
    ''' Builds the schedule text from the database in two queries. The first finds the recur type
    ''' and ID of one non-minutely auto-poll row of the controller; the second joins that row to the
    ''' detail table for its recur type. As a side effect, chkEnableAutoPoll is enabled when such a
    ''' row exists and disabled when none does.
    ''' </summary>
    Public Function GetAutoPollSchedSummary(ByVal controllerID As Integer) As String
        'This function will return one long string containing the recur type
        ' of the autopoll for the particular controller that is passed.
        Dim ds As DataSet
        Dim dsSummary As DataSet
        Dim drAutoPoll As DataRow
        Dim drRecurType As DataRow
        Dim intControllerID As Integer = controllerID
        Dim dateStartDate As Date
        Dim intRecurTypeID As Integer
        Dim lAutoPollID As Integer
        Dim strDaysOfWeek As String
        Dim strGetInfo As String = String.Empty
        Dim strSkeleton As String = String.Empty
        Dim strSummary As String = "Auto Poll schedule has not yet been established"


        ds = New DataSet
        ' TOP 1 limits the result to a single row, so the outer loop runs at most once; with
        ' several schedules, which one comes back is up to the database, since there is no ORDER
        ' BY.
        strGetInfo = "SELECT TOP 1 lRecurTypeID,lAutoPollID" & _
                       " FROM tblAutoPoll" & _
                       " WHERE lRecurTypeID <> " & Convert.ToInt32(udtAutoPollRecurType.Minutely) & _
                       " AND lControllerID = " & intControllerID & ";"
        ds = dwPublic.QueryWithDataset(strGetInfo, "tAutoPollType")

        If IsNumeric(ds.Tables("tAutoPollType").Rows.Count) Then

            If ds.Tables("tAutoPollType").Rows.Count > 0 Then
                'The following initial value is only used when no recurtypeid is 
                ' returned.
                intRecurTypeID = udtAutoPollRecurType.Monthly

                'Go thru each row returned in dataset and assign recur types to preview.
                For Each drRecurType In ds.Tables("tAutoPollType").Rows
                    ' This ID goes into the second query; it is taken from the row just returned.
                    lAutoPollID = drRecurType("lAutoPollID")
                    intRecurTypeID = Convert.ToInt32(drRecurType("lRecurTypeID"))

                    'Build select statement based on RecurType.
                    Select Case intRecurTypeID
                        Case udtAutoPollRecurType.Hourly
                            strSkeleton = "SELECT *"
                            strSkeleton &= " FROM tblAutoPoll AP LEFT OUTER JOIN"
                            strSkeleton &= " tblAutoPoll_Hourly APH ON AP.lAutoPollID = APH.lAutoPollID"
                            strSkeleton &= " WHERE AP.lAutoPollID = " & lAutoPollID & ";"
                        Case udtAutoPollRecurType.Daily
                            strSkeleton = "SELECT *"
                            strSkeleton &= " FROM tblAutoPoll AP LEFT OUTER JOIN"
                            strSkeleton &= " tblAutoPoll_Daily APD ON AP.lAutoPollID = APD.lAutoPollID"
                            strSkeleton &= " WHERE AP.lAutoPollID = " & lAutoPollID & ";"
                        Case udtAutoPollRecurType.Weekly
                            strSkeleton = "SELECT *"
                            strSkeleton &= " FROM tblAutoPoll AP LEFT OUTER JOIN"
                            strSkeleton &= " tblAutoPoll_Weekly APW ON AP.lAutoPollID = APW.lAutoPollID"
                            strSkeleton &= " WHERE AP.lAutoPollID = " & lAutoPollID & ";"
                        Case udtAutoPollRecurType.Monthly
                            strSkeleton = "SELECT *"
                            strSkeleton &= " FROM tblAutoPoll AP LEFT OUTER JOIN"
                            strSkeleton &= " tblAutoPoll_Monthly APM ON AP.lAutoPollID = APM.lAutoPollID"
                            strSkeleton &= " WHERE AP.lAutoPollID = " & lAutoPollID & ";"

                    End Select
                    ' strSkeleton starts as String.Empty, and VB treats Nothing as equal to an
                    ' empty string. So a recur type outside the four cases, such as Yearly, skips
                    ' the detail query and keeps the default text.
                    If strSkeleton = Nothing Then Continue For
                    dsSummary = dwPublic.QueryWithDataset(strSkeleton, "tAutoPollSummary")

                    ' Each joined row rewrites strSummary, so the last row read decides the text.
                    For Each drAutoPoll In dsSummary.Tables("tAutoPollSummary").Rows
                        Select Case intRecurTypeID
                            Case udtAutoPollRecurType.Hourly
                                ' The hourly text shows no time, so a null dtStartDate is
                                ' not converted.
                                If Not IsDBNull(drAutoPoll("dtStartDate")) Then dateStartDate = CDate(drAutoPoll("dtStartDate"))
                                strSummary = "Occurs every "
                                strSummary += drAutoPoll("lEveryXHours") & " hours"
                            Case udtAutoPollRecurType.Daily
                                ' The daily, weekly and monthly texts need a start time, and CDate
                                ' throws on a DBNull dtStartDate, so those rows must hold a start
                                ' date.
                                dateStartDate = CDate(drAutoPoll("dtStartDate"))
                                strSummary = "Occurs every "
                                strSummary += drAutoPoll("lEveryXDays") & " day(s) at "
                                strSummary &= dateStartDate.ToString("h:mm tt")
                            Case udtAutoPollRecurType.Weekly
                                strDaysOfWeek = ""
                                ' IsDBValueNull is given the dataset and the column name, while
                                ' CBool reads the value from the current row.
                                If Not IsDBValueNull(dsSummary, "bRunOnSun") AndAlso CBool(drAutoPoll("bRunOnSun")) = True Then
                                    strDaysOfWeek &= "Sunday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnMon") AndAlso CBool(drAutoPoll("bRunOnMon")) = True Then
                                    strDaysOfWeek &= "Monday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnTue") AndAlso CBool(drAutoPoll("bRunOnTue")) = True Then
                                    strDaysOfWeek &= "Tuesday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnWed") AndAlso CBool(drAutoPoll("bRunOnWed")) = True Then
                                    strDaysOfWeek &= "Wednesday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnThu") AndAlso CBool(drAutoPoll("bRunOnThu")) = True Then
                                    strDaysOfWeek &= "Thursday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnFri") AndAlso CBool(drAutoPoll("bRunOnFri")) = True Then
                                    strDaysOfWeek &= "Friday, "
                                End If
                                If Not IsDBValueNull(dsSummary, "bRunOnSat") AndAlso CBool(drAutoPoll("bRunOnSat")) = True Then
                                    strDaysOfWeek &= "Saturday, "
                                End If

                                dateStartDate = CDate(drAutoPoll("dtStartDate"))
                                strSummary = "Occurs every "
                                ' The interval is concatenated as read from the row, and the
                                ' weekday list has the same layout as in the structure overload,
                                ' trailing comma included.
                                strSummary += drAutoPoll("lEveryXWeeks") & " week(s) on "
                                strSummary &= strDaysOfWeek & " at "
                                strSummary &= dateStartDate.ToString("h:mm tt")
                            Case udtAutoPollRecurType.Monthly
                                dateStartDate = CDate(drAutoPoll("dtStartDate"))

                                'Determine whether monthly selected was last day every n months
                                '   or selected date every n months.
                                If Not IsDBValueNull(dsSummary, "bLastDayOfMonth") AndAlso CBool(drAutoPoll("bLastDayOfMonth")) = True Then
                                    ' The last-day flag takes priority over a stored day number;
                                    ' neither branch reads lEveryXMonths, so the text always says
                                    ' every month.
                                    strSummary = "Occurs the last day of every month at " & _
                                                 dateStartDate.ToString("h:mm tt")

                                ElseIf Not IsDBValueNull(dsSummary, "lDayOfMonthToRun") AndAlso _
                                        IsNumeric(drAutoPoll("lDayOfMonthToRun")) AndAlso _
                                        drAutoPoll("lDayOfMonthToRun") > 0 Then
                                    ' A numeric day above zero is shown as stored, so 1 gives
                                    ' "Occurs day 1 of every month at ...".
                                    strSummary = "Occurs day " & drAutoPoll("lDayOfMonthToRun") & " of every month at " & _
                                                 dateStartDate.ToString("h:mm tt")
                                Else
                                    strSummary = "This Auto Poll schedule needs to be reconfigured."
                                End If
                        End Select
                    Next drAutoPoll

                    dsSummary.Dispose()
                Next drRecurType
                ds.Dispose()

                ' Enabling the box depends only on the first query finding a row, not on whether
                ' the text describes a usable schedule.
                chkEnableAutoPoll.Enabled = True
            Else
                chkEnableAutoPoll.Enabled = False
            End If
        End If
        ' When no row is found, the default "not yet been established" text is returned.
        Return strSummary
    End Function

    ''' <summary>
    ''' Parameterless delegate types; an event declared with one of them passes no arguments to its
    ''' handlers.
    ''' </summary>
    Public Delegate Sub AutoPollChangedEventHandler()
    Public Delegate Sub OnControllerConnectEventHandler()
    Public Delegate Sub OnExportToTrack2EventHandler()
    Public Delegate Sub OnOpenSmtpServerEventHandler()

    Private Sub lblControllerName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblControllerName.Click

    End Sub

    Private Sub chkEnableAutoPoll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableAutoPoll.CheckedChanged

    End Sub

    ''' <summary>
    ''' The live view list can be used only while board view is unchecked.
    ''' </summary>
    Private Sub m_UseBoardView_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_UseBoardView.CheckStateChanged
        If m_UseBoardView.Checked Then
            m_LiveViewList.Enabled = False
        Else
            m_LiveViewList.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Closing the window hides it and cancels the close, so the form instance and all its state
    ''' stay alive for the next Show. The base OnClosing is not called, so the Closing event is not
    ''' raised from here.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Me.Hide()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Both child setup forms report a change by setting the same autoPollUpdated flag; nothing in
    ''' this file clears it.
    ''' </summary>
    Private Sub AutoPollAlarmsSetup_AutoPollUpdated() Handles alarmScheduleSetup.AutoPollUpdated
        autoPollUpdated = True
    End Sub

    Private Sub fAutoPollSetup_AutoPollUpdated() Handles fAutoPollSetup.AutoPollUpdated
        autoPollUpdated = True
    End Sub

    Private Sub ButtonConnectToController_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConnectToController.Click
        ConnectToController()
    End Sub

    Private Sub ButtonAlarmScheduleSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAlarmScheduleSetup.Click
        Dim controllerID As Integer
        ' A positive node index from the shared selectedSeldatixNode is used as the controller ID.
        ' Otherwise -9999 is passed, the same marker FillControllerAutoPollStruct uses for a null
        ' ID.
        If IsNumeric(selectedSeldatixNode.nodeIndex) AndAlso selectedSeldatixNode.nodeIndex > 0 Then
            controllerID = selectedSeldatixNode.nodeIndex
        Else
            controllerID = -9999
        End If
        Try
            ' A new dialog is created on every click. Assigning it to alarmScheduleSetup, the
            ' field named in Handles clauses in this class, hooks its AutoPollUpdated and
            ' OpenSmtpServer events to the handlers here. ShowDialog then blocks until the dialog
            ' closes.
            alarmScheduleSetup = New AutoPollAlarmsSetup(controllerID, Me)
            alarmScheduleSetup.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Requests from either child form to open the SMTP settings are passed on as this form's own
    ''' OnOpenSmtpServer event.
    ''' </summary>
    Private Sub fAutoPollSetup_OpenSmtpConfigForm() Handles fAutoPollSetup.OpenSmtpConfigForm, alarmScheduleSetup.OpenSmtpServer
        RaiseEvent OnOpenSmtpServer()
    End Sub

End Class
