' Provides a pair of start and end date pickers driven by a preset combo box: choosing a preset's
' text computes a start and end date and writes them into the two pickers. Presets that depend on
' stored data first merge the caller's test IDs with the tests linked to the caller's formula IDs.
' They then ask tblTestData for the earliest or latest dtAdded among those tests. Callers supply
' the ID lists through the properties or SetTestIDList before picking such a preset. Any change to
' either picker reruns the trimming that cuts both values to whole seconds.
Namespace Seldatix

Partial Public Class DatespanPicker

    ''' <summary>
    ''' Builds the controls, then trims the pickers' starting values to whole seconds, so the two
    ''' pickers start out in the same form that later changes keep them in.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Call ResetTimeValues()


    End Sub

#Region "Private Variables"
    ''' <summary>
    ''' Test IDs whose data bounds the data-driven presets; may be Nothing, in which case only the
    ''' formula list is used.
    ''' </summary>
    Private arlTestIDList As ArrayList
    ''' <summary>
    ''' Formula IDs, each expanded into its linked test IDs through tblFormulaTestLink before any
    ''' date query.
    ''' </summary>
    Private arlFormulaIDList As ArrayList
#End Region

#Region "Public Properties"

    Public Property TestIDList() As ArrayList
        Get
            Return arlTestIDList
        End Get
        Set(ByVal Value As ArrayList)
            arlTestIDList = Value
        End Set
    End Property

    Public Property FormulaIDList() As ArrayList
        Get
            Return arlFormulaIDList
        End Get
        Set(ByVal Value As ArrayList)
            arlFormulaIDList = Value
        End Set
    End Property

#End Region

#Region "Public Enumerations"

    ''' <summary>
    ''' Numbered preset kinds; the combo handler below matches on the item's display text, not on
    ''' these values.
    ''' </summary>
    Public Enum enuDateSpans As Integer
        AllAvailableDates = 1
        EarliestToDate = 2
        YearToDate = 3
        QuarterToDate = 4
        MonthToDate = 5
        Last12Months = 6
        Last2Weeks = 7
        Last7Days = 8
        Yesterday = 9
        YesterdayToToday = 10
        Today = 11

    End Enum

#End Region

    ''' <summary>
    ''' Turns the chosen preset into a start and end date. Each assignment fires the pickers'
    ''' ValueChanged handlers, so the stored values end up trimmed to whole seconds.
    ''' </summary>
    Private Sub cboAutoDateSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAutoDateSelect.SelectedIndexChanged

        Dim strPreviousDate As String
        Dim dtCustomDate As DateTime
        Dim strSelection As String
        Dim intLastMonth As Integer
        Dim intLastYear As Integer
        Dim dtPreviousMonth As DateTime
        Dim intCurrentMonth As Integer
        Dim dtQuarterDate As DateTime


        'Store previous selection
        strPreviousDate = cboAutoDateSelect.SelectedItem.ToString

        ' Presets are matched on the item's text, so the combo's items must equal these Case
        ' strings exactly; any other text falls through to Case Else.
        strSelection = cboAutoDateSelect.SelectedItem.ToString

        Select Case strSelection


            Case "All Available Dates"
                ' Runs when at least one list is set, and both helpers merge the two lists
                ' themselves; with both lists Nothing the pickers keep their current values.
                If Not arlTestIDList Is Nothing Or Not arlFormulaIDList Is Nothing Then
                    Me.dtpStartDate.Value = GetEarliestTestDataDate(arlTestIDList, arlFormulaIDList)
                    dtpEndDate.Value = GetLatestTestDataDate(arlTestIDList, arlFormulaIDList)
                End If

            Case "Earliest To Date"
                If Not arlTestIDList Is Nothing Or Not arlFormulaIDList Is Nothing Then
                    dtpStartDate.Value = GetEarliestTestDataDate(arlTestIDList, arlFormulaIDList)
                    dtpEndDate.Value = Now
                End If

            Case "Year To Date"
                ' Builds midnight of January 1 in the current year from text that CDate parses.
                dtpStartDate.Value = CDate("January 1," & Year(Now))
                dtpEndDate.Value = Now

            Case "Quarter To Date"
                ' Picks the first day of the current quarter; for example, month 8 fails the tests
                ' against 3 and 6 and passes the one against 9, giving July 1.
                intCurrentMonth = Month(Now)
                If intCurrentMonth <= 3 Then
                    dtpStartDate.Value = CDate("January 1," & Year(Now))
                ElseIf intCurrentMonth <= 6 Then
                    dtpStartDate.Value = CDate("April 1," & Year(Now))
                ElseIf intCurrentMonth <= 9 Then
                    dtpStartDate.Value = CDate("July 1," & Year(Now))
                Else
                    dtpStartDate.Value = CDate("October 1," & Year(Now))
                End If
                dtpEndDate.Value = Now


            Case "Month To Date"
                ' Month number, day 1 and year are joined into text that CDate parses to midnight
                ' on the first of the current month.
                dtpStartDate.Value = CDate(Month(Now) & " 1, " & Year(Now))
                dtpEndDate.Value = Now

            Case "Last Year"
                ' Covers the whole previous calendar year, ending one second before the new year.
                intLastYear = Year(Now) - 1
                dtpStartDate.Value = CDate("January 1, " & intLastYear)
                dtpEndDate.Value = CDate("December 31, " & intLastYear & " 23:59:59")

            Case "Last 12 Months"
                ' Keeps the current time of day, so the start is exactly twelve months before now
                ' rather than a midnight.
                dtpStartDate.Value = DateAdd(DateInterval.Month, -12, Now)
                dtpEndDate.Value = Now

            Case "Last Month"
                ' Subtracting one month also handles the year boundary: in month 1 the previous
                ' month falls in the prior year, and both the start and the end use that year.
                dtPreviousMonth = DateAdd(DateInterval.Month, -1, Now)
                dtpStartDate.Value = CDate(Month(dtPreviousMonth) & " 1, " & Year(dtPreviousMonth))
                ' DaysInMonth supplies the last day, for example 28 for month 2 in a non-leap
                ' year, so the end lands on that day at 23:59:59.
                dtpEndDate.Value = CDate(Month(dtPreviousMonth) & "/" & DateTime.DaysInMonth(Year(dtPreviousMonth), Month(dtPreviousMonth)) & "/" & Year(dtPreviousMonth) & " 23:59:59")

            Case "Last Quarter"
                ' Finds the first day of the current quarter, which the next step steps back from.
                Select Case Month(Now)
                    Case Is <= 3 : dtQuarterDate = CDate("January 1," & Year(Now))
                    Case Is <= 6 : dtQuarterDate = CDate("April 1," & Year(Now))
                    Case Is <= 9 : dtQuarterDate = CDate("July 1," & Year(Now))
                    Case Else : dtQuarterDate = CDate("October 1," & Year(Now))
                End Select
                ' For month 5 the current quarter starts April 1, so the previous quarter starts
                ' January 1.
                dtpStartDate.Value = DateAdd(DateInterval.Quarter, -1, dtQuarterDate)
                ' Adds a quarter to the new start and subtracts a day, giving the previous
                ' quarter's last day (March 31 in the example above). The time text is appended,
                ' and the result converts back to a date.
                dtpEndDate.Value = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Quarter, 1, Me.dtpStartDate.Value)) & " 23:59:59"

            Case "Last 2 Weeks"
                ' Today is midnight, so the span begins at the start of the day fourteen days back
                ' and runs to the current moment.
                dtpStartDate.Value = DateAdd(DateInterval.Day, -14, Today)
                dtpEndDate.Value = Now

            Case "Last 7 Days"
                dtpStartDate.Value = DateAdd(DateInterval.Day, -7, Today)
                dtpEndDate.Value = Now

            Case "Yesterday"
                dtpStartDate.Value = DateAdd(DateInterval.Day, -1, Today)
                ' 1439 minutes after midnight is 23:59, so yesterday ends one minute before today.
                dtpEndDate.Value = DateAdd(DateInterval.Minute, 1439, dtpStartDate.Value)

            Case "Yesterday To Today"
                dtpStartDate.Value = DateAdd(DateInterval.Day, -1, Today)
                dtpEndDate.Value = Now

            Case "Today"
                dtpStartDate.Value = Today
                dtpEndDate.Value = Now

            Case Else
                ' Same span as SetDefaultDates: one month back from today's midnight up to now.
                dtpStartDate.Value = Today.AddMonths(-1)
                dtpEndDate.Value = Now


        End Select

    End Sub

    ''' <summary>
    ''' Returns the test IDs linked to one formula, in query order. It returns an empty list when
    ''' the query yields no dataset.
    ''' </summary>
    Private Function GetFormulaTestIDList(ByVal FormulaID As Integer) As ArrayList

        Dim objDBLayer As dbWrapper.DataAccessOleDbStyle
        Dim rowCurrent As DataRow
        Dim dsFormulaList As DataSet
        Dim strSQL As String
        Dim arlFormulaTestIDList As New ArrayList

        objDBLayer = New dbWrapper.DataAccessOleDbStyle
        ' FormulaID is an Integer, so only its digits reach the SQL text.
        strSQL = "SELECT lTestID " & _
                    "FROM tblFormulaTestLink " & _
                    "WHERE lFormulaID = " & FormulaID.ToString

        objDBLayer.NewConnection()
        dsFormulaList = objDBLayer.QueryWithDataset(strSQL, "TestTable")
        objDBLayer.CloseConnection()

        If Not dsFormulaList Is Nothing Then

            For Each rowCurrent In dsFormulaList.Tables(0).Rows
                arlFormulaTestIDList.Add(rowCurrent("lTestID"))
            Next

        End If

        Return arlFormulaTestIDList

    End Function

    ''' <summary>
    ''' Returns the earliest dtAdded for the merged test list, or one year before now when no
    ''' matching data exists.
    ''' </summary>
    Public Function GetEarliestTestDataDate(ByVal tList As ArrayList, ByVal fList As ArrayList) As DateTime
        Dim objDBLayer As dbWrapper.DataAccessOleDbStyle
        Dim boolOpen As Boolean
        Dim rowWork As DataRow
        Dim dsEarliestDate As DataSet
        Dim dtEarliestDate As DateTime
        Dim strSQL As String
        Dim strTestIDList As String
        Dim arlActualTestIDList As New ArrayList
        Dim intTestID As Integer
        Dim intFormulaID As Integer
        Dim intFormulaTestID As Integer

        'Build array with all available test and formula test IDs
        'Add the first tList to this list
        If Not tList Is Nothing Then

            ' Each element is converted to Integer as it is read; caller IDs are copied without
            ' checking for duplicates.
            For Each intTestID In tList

                arlActualTestIDList.Add(intTestID)

            Next

        End If

        If Not fList Is Nothing Then
            For Each intFormulaID In fList
                For Each intFormulaTestID In GetFormulaTestIDList(intFormulaID)
                    ' Skips formula tests already present, so a test reached through both lists or
                    ' through two formulas is listed once.
                    If Not arlActualTestIDList.Contains(intFormulaTestID) Then
                        arlActualTestIDList.Add(intFormulaTestID)
                    End If
                Next
            Next
        End If

        objDBLayer = New dbWrapper.DataAccessOleDbStyle
        boolOpen = objDBLayer.NewConnection()
        strTestIDList = ArrayListToString(arlActualTestIDList)

        ' An empty ID list drops the filter, so the minimum is taken over every row of
        ' tblTestData.
        If strTestIDList <> "" Then
            strSQL = "Select Min(dtAdded) As MinDate "
            strSQL = strSQL & "From tblTestData "
            strSQL = strSQL & "Where lTestID IN (" & strTestIDList & ");"
        Else
            strSQL = "Select Min(dtAdded) As MinDate From tblTestData;"
        End If
        dsEarliestDate = objDBLayer.QueryWithDataset(strSQL, "tblTestData")
        objDBLayer.CloseConnection()
        ' Default value; it is replaced on every return path below.
        dtEarliestDate = Now
        rowWork = dsEarliestDate.Tables("tblTestData").Rows(0)
        ' Min over no matching rows still yields one row whose value is null; that case falls back
        ' to one year before now.
        If rowWork.IsNull("MinDate") = False Then
            If dsEarliestDate.Tables("tblTestData").Rows.Count > 0 Then
                For Each rowWork In dsEarliestDate.Tables("tblTestData").Rows
                    dtEarliestDate = CDate(rowWork("MinDate"))
                Next
                Return dtEarliestDate
            Else
                dtEarliestDate = DateAdd(DateInterval.Year, -1, Now)
                Return dtEarliestDate
            End If
        Else
            dtEarliestDate = DateAdd(DateInterval.Year, -1, Now)
            Return dtEarliestDate
        End If
    End Function


    ''' <summary>
    ''' Mirrors GetEarliestTestDataDate with Max, but falls back to now instead of a year back. With
    ''' no data, "All Available Dates" therefore spans one year up to now.
    ''' </summary>
    Public Function GetLatestTestDataDate(ByVal tList As ArrayList, ByVal fList As ArrayList) As DateTime
        Dim objDBLayer As dbWrapper.DataAccessOleDbStyle
        Dim boolOpen As Boolean
        Dim rowWork As DataRow
        Dim dsLatestDate As DataSet
        Dim dtLatestDate As DateTime
        Dim strSQL As String
        Dim strTestIDList As String
        Dim arlActualTestIDList As New ArrayList
        Dim intTestID As Integer
        Dim intFormulaID As Integer
        Dim intFormulaTestID As Integer

        'Build array with all available test and formula test IDs
        'Add the first tList to this list
        If Not tList Is Nothing Then

            For Each intTestID In tList

                arlActualTestIDList.Add(intTestID)

            Next

        End If

        If Not fList Is Nothing Then
            For Each intFormulaID In fList
                For Each intFormulaTestID In GetFormulaTestIDList(intFormulaID)
                    If Not arlActualTestIDList.Contains(intFormulaTestID) Then
                        arlActualTestIDList.Add(intFormulaTestID)
                    End If
                Next
            Next
        End If

        objDBLayer = New dbWrapper.DataAccessOleDbStyle
        boolOpen = objDBLayer.NewConnection()

        strTestIDList = ArrayListToString(arlActualTestIDList)

        If strTestIDList <> "" Then

            strSQL = "Select Max(dtAdded) As MaxDate "
            strSQL = strSQL & "From tblTestData "
            strSQL = strSQL & "Where lTestID IN (" & strTestIDList & ");"

        Else

            strSQL = "Select Max(dtAdded) As MaxDate From tblTestData;"

        End If
        dsLatestDate = objDBLayer.QueryWithDataset(strSQL, "tblTestData")
        objDBLayer.CloseConnection()
        ' Stays as the result whenever MaxDate is null.
        dtLatestDate = Now
        rowWork = dsLatestDate.Tables("tblTestData").Rows(0)
        If rowWork.IsNull("MaxDate") = False Then
            If dsLatestDate.Tables("tblTestData").Rows.Count > 0 Then
                For Each rowWork In dsLatestDate.Tables("tblTestData").Rows
                    dtLatestDate = CDate(rowWork("MaxDate"))
                Next
                Return dtLatestDate
            Else
                Return dtLatestDate
            End If
        Else
            Return dtLatestDate
        End If
    End Function

    ''' <summary>
    ''' Joins the IDs with commas for an SQL IN list; for example, 4, 9 and 12 give "4,9,12", and an
    ''' empty list gives String.Empty. Callers always pass a list they created themselves, never
    ''' Nothing.
    ''' </summary>
    Private Function ArrayListToString(ByVal TestIDList As ArrayList) As String
        Dim strList As String = String.Empty
        Dim i As Integer


        For i = 0 To TestIDList.Count - 1
            If i = 0 Then
                strList = TestIDList(i)
            Else
                strList += "," & TestIDList(i)
            End If
        Next

        Return strList

    End Function

    ''' <summary>
    ''' Stores the caller's list references, so later edits to those lists affect the next
    ''' data-driven preset.
    ''' </summary>
    Public Sub SetTestIDList(ByVal tList As ArrayList, ByVal fList As ArrayList)
        arlTestIDList = tList
        arlFormulaIDList = fList

    End Sub

    ''' <summary>
    ''' Sets the same span as the combo's fallback case: one month back from today's midnight up to
    ''' now.
    ''' </summary>
    Public Sub SetDefaultDates()
        dtpStartDate.Value = Today.AddMonths(-1)
        dtpEndDate.Value = Now
    End Sub

    Private Sub dtpEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpEndDate.ValueChanged
        Call ResetTimeValues()
    End Sub

    Private Sub dtpStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartDate.ValueChanged
        Call ResetTimeValues()
    End Sub

    ''' <summary>
    ''' Rebuilds each value from its year through second, dropping fractions of a second left by
    ''' Now. When that changes a value, ValueChanged fires once more, but the second pass finds
    ''' nothing left to trim.
    ''' </summary>
    Private Sub ResetTimeValues()
        Me.dtpStartDate.Value = New Date(Year(Me.dtpStartDate.Value), Month(Me.dtpStartDate.Value), DateAndTime.Day(Me.dtpStartDate.Value), Hour(Me.dtpStartDate.Value), Minute(Me.dtpStartDate.Value), Second(Me.dtpStartDate.Value))
        Me.dtpEndDate.Value = New Date(Year(Me.dtpEndDate.Value), Month(Me.dtpEndDate.Value), DateAndTime.Day(Me.dtpEndDate.Value), Hour(Me.dtpEndDate.Value), Minute(Me.dtpEndDate.Value), Second(Me.dtpEndDate.Value))
    End Sub

End Class

End Namespace
