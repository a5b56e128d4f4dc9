' Builds a chart page that plots logged I/O test readings and formula results over a date span,
' with one chart subset and one Y axis for each test or formula. The richer constructors store the
' ID lists, dates and titles and then call CreateTimelineChart. That method asks GetChartData for
' one DataTable per ID, converts each reading into plotted units, adds setpoint and alarm lines,
' scales the axis and writes a summary table for it. The Update button and the four check boxes
' copy the picker dates back and rerun CreateTimelineChart, while the Y-axis radio buttons only
' regroup the existing axes through HideMultiYAxes and ShowMultiYAxes. Query methods share the one
' db object and open its connection with NewConnection before each query.
Imports dbWrapper
Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums

Namespace Seldatix
Public Class ReportPage_Timeline

    ''' <summary>
    ''' A page of tests alone: its formula list, which CreateTimelineChart iterates, is empty.
    ''' </summary>
    Public Sub New(ByVal TestIDList As System.Collections.ArrayList, ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        ' InitializeComponent has to run before CreateTimelineChart, because the chart control and
        ' the setpoint and alarm check boxes it reads are created there.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.FormulaIDList = New System.Collections.ArrayList
        Me.TestIDList = TestIDList
        Me.StartDate = StartDate
        Me.EndDate = EndDate
        Me.Dock = DockStyle.Fill
        ' Runs last so that the lists, dates and Dock set above are already in place when the
        ' chart reads them.
        CreateTimelineChart()
    End Sub

    ''' <summary>
    ''' Same build sequence as the test-only constructor, but the caller supplies the formula list
    ''' and the page titles; the titles are shown only when at least one subset returns rows.
    ''' </summary>
    Public Sub New(ByVal FormulaIDList As System.Collections.ArrayList, ByVal TestIDList As System.Collections.ArrayList, ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.FormulaIDList = FormulaIDList
        Me.TestIDList = TestIDList
        Me.StartDate = StartDate
        Me.EndDate = EndDate
        Me.Dock = DockStyle.Fill
        Me.PageMainTitle = PageMainTitle
        Me.PageSubTitle = PageSubTitle
        ' Built after the titles are stored, because CreateTimelineChart copies PageMainTitle and
        ' PageSubTitle into the chart.
        CreateTimelineChart()
    End Sub

    ''' <summary>
    ''' Adds ReportGroupID to the previous overload; the value is stored for callers and is not read
    ''' by the chart build.
    ''' </summary>
    Public Sub New(ByVal ReportGroupID As Integer, ByVal FormulaIDList As System.Collections.ArrayList, ByVal TestIDList As System.Collections.ArrayList, ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.FormulaIDList = FormulaIDList
        Me.TestIDList = TestIDList
        Me.StartDate = StartDate
        Me.EndDate = EndDate
        Me.Dock = DockStyle.Fill
        Me.PageMainTitle = PageMainTitle
        Me.PageSubTitle = PageSubTitle
        Me.ReportGroupID = ReportGroupID
        CreateTimelineChart()
    End Sub

    ''' <summary>
    ''' Adds ReportPageID as well; both IDs are stored before the chart is built, although the build
    ''' never reads them.
    ''' </summary>
    Public Sub New(ByVal ReportGroupID As Integer, ByVal ReportPageID As Integer, ByVal FormulaIDList As System.Collections.ArrayList, ByVal TestIDList As System.Collections.ArrayList, ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.FormulaIDList = FormulaIDList
        Me.TestIDList = TestIDList
        Me.StartDate = StartDate
        Me.EndDate = EndDate
        Me.Dock = DockStyle.Fill
        Me.PageMainTitle = PageMainTitle
        Me.PageSubTitle = PageSubTitle
        Me.ReportPageID = ReportPageID
        Me.ReportGroupID = ReportGroupID
        CreateTimelineChart()
    End Sub

    ''' <summary>
    ''' Stores the test list but builds no chart and leaves FormulaIDList unset, so the chart stays
    ''' blank until a handler such as the Update button calls CreateTimelineChart.
    ''' </summary>
    Public Sub New(ByVal TestIDList As System.Collections.ArrayList)
        MyBase.New()
        Me.TestIDList = TestIDList
        Me.Dock = DockStyle.Fill

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' Sets only docking; the chart is not built and no list or date is assigned.
    ''' </summary>
    Public Sub New(ByVal ReportID As Integer)
        MyBase.New()

        Me.Dock = DockStyle.Fill

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' Parameterless form for the designer and for callers that fill the properties themselves; no
    ''' chart is built here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.Dock = DockStyle.Fill

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Test IDs drive one IOPOINT subset each, and they come before the formula subsets in the
    ''' chart's subset numbering.
    ''' </summary>
    Private arlTestIDList As System.Collections.ArrayList
    ''' <summary>
    ''' Formula IDs drive one FORMULA subset each, numbered after all test subsets.
    ''' </summary>
    Private _FormulaIDList As System.Collections.ArrayList
    ''' <summary>
    ''' Single data-access object shared by every query method; each query reopens its connection
    ''' through NewConnection.
    ''' </summary>
    Private db As New DataAccessOleDbStyle
    Private intReportGroupID As Integer
    Private dtStartDate As DateTime
    Private dtEndDate As DateTime
    ''' <summary>
    ''' Held only for the DateSpan property; the chart build filters by StartDate and EndDate
    ''' instead.
    ''' </summary>
    Private intDateSpan As Integer
    Private strPageMainTitle As String
    Private strPageSubTitle As String
    Private intReportPageID As Integer
    ''' <summary>
    ''' Set to True only by CreateTimelineChart when both ID lists are empty; nothing here sets it
    ''' back to False.
    ''' </summary>
    Private bIsEmpty As Boolean
    ''' <summary>
    ''' These Y-axis settings are stored and returned through their properties only; the chart build
    ''' computes its own scale.
    ''' </summary>
    Private strMultiYAxes As String
    Private sngYAxesRangeMin As Single
    Private sngYAxesRangeMax As Single
    Private strYAxesRangeSelection As String
    Private objReportType As Object

    ''' <summary>
    ''' The numeric values line up with lControllerTypeID in the controller type table; GetChartData
    ''' compares the parsed ID against them.
    ''' </summary>
    Public Enum ControllerType
        UNDEFINED = 0
        SmartAS = 1
        SmartFlex = 2
        Multiflex5 = 3
        Multiflex10 = 4
        Aegis = 5
        DCM500 = 6
    End Enum

    ''' <summary>
    ''' The values match the lTypeID codes that GetChartData maps, so 1 is a contact and 5 is a
    ''' frequency channel.
    ''' </summary>
    Public Enum ChannelType
        UNDEFINED = 0
        CONTACT = 1
        WATERMETER = 2
        RELAY = 3
        SENSOR = 4
        FREQUENCY = 5
    End Enum

    ''' <summary>
    ''' Filled by GetChartData's sibling GetChannelSummary from aggregate SQL, with each figure
    ''' rounded to three decimals.
    ''' </summary>
    Public Structure ChannelSummary
        Public Average As Decimal
        Public Minimum As Decimal
        Public Maximum As Decimal
        Public Total As Decimal
        Public ChannelTypeID As ChannelType
        Public UnitsOfMeasure As String
    End Structure

    ''' <summary>
    ''' Chooses which query GetChartData runs: a logged test (IOPOINT) or a stored formula query
    ''' (FORMULA).
    ''' </summary>
    Public Enum SubsetType
        UNDEFINED = 0
        IOPOINT = 1
        FORMULA = 2
    End Enum

    ''' <summary>
    ''' Lower bound of the data window; GetChartData includes readings stamped exactly at this time.
    ''' </summary>
    Public Property StartDate() As DateTime
        Get
            Return dtStartDate
        End Get
        Set(ByVal Value As DateTime)
            dtStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound of the data window, also inclusive in both the test and the formula paths.
    ''' </summary>
    Public Property EndDate() As DateTime
        Get
            Return dtEndDate
        End Get
        Set(ByVal Value As DateTime)
            dtEndDate = Value
        End Set
    End Property

    Public Property DateSpan() As Integer
        Get
            Return intDateSpan
        End Get
        Set(ByVal Value As Integer)
            intDateSpan = Value
        End Set
    End Property

    Public Property FormulaIDList() As System.Collections.ArrayList
        Get
            Return _FormulaIDList
        End Get

        Set(ByVal Value As System.Collections.ArrayList)
            _FormulaIDList = Value
        End Set
    End Property

    Public Property TestIDList() As System.Collections.ArrayList
        Get
            Return arlTestIDList
        End Get

        Set(ByVal Value As System.Collections.ArrayList)
            arlTestIDList = Value
        End Set
    End Property

    Public Property PageMainTitle() As String
        Get
            Return strPageMainTitle
        End Get

        Set(ByVal Value As String)
            strPageMainTitle = Value
        End Set
    End Property

    Public Property PageSubTitle() As String
        Get
            Return strPageSubTitle
        End Get

        Set(ByVal Value As String)
            strPageSubTitle = Value
        End Set
    End Property

    Public Property ReportPageID() As Integer
        Get
            Return intReportPageID
        End Get

        Set(ByVal Value As Integer)
            intReportPageID = Value
        End Set
    End Property

    Public Property ReportGroupID() As Integer
        Get
            Return intReportGroupID
        End Get

        Set(ByVal Value As Integer)
            intReportGroupID = Value
        End Set
    End Property


    ''' <summary>
    ''' Fixed value that tells the report viewer this page is a timeline, whatever the constructor
    ''' arguments were.
    ''' </summary>
    Public ReadOnly Property ReportType() As ReportViewer.ReportPageType
        Get
            Return ReportViewer.ReportPageType.ReportPage_Timeline
        End Get
    End Property

    Public Property YAxesRangeMin() As Single
        Get
            Return sngYAxesRangeMin
        End Get

        Set(ByVal Value As Single)
            sngYAxesRangeMin = Value
        End Set
    End Property

    Public Property YAxesRangeMax() As Single
        Get
            Return sngYAxesRangeMax
        End Get

        Set(ByVal Value As Single)
            sngYAxesRangeMax = Value
        End Set
    End Property

    Public Property YAxesRangeSelection() As String
        Get
            Return strYAxesRangeSelection
        End Get

        Set(ByVal Value As String)
            strYAxesRangeSelection = Value
        End Set
    End Property

    Public Property MultiYAxes() As String
        Get
            Return strMultiYAxes
        End Get

        Set(ByVal Value As String)
            strMultiYAxes = Value
        End Set
    End Property

    ''' <summary>
    ''' True after a chart build that had neither test nor formula IDs.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return bIsEmpty
        End Get
    End Property

    ''' <summary>
    ''' Joins the items with commas and no spaces, so {4, 7, 9} becomes "4,7,9" and an empty list
    ''' gives String.Empty; this is the shape the IN clauses of the log-period queries expect.
    ''' </summary>
    Private Function ArrayListToString(ByVal TestIDList As System.Collections.ArrayList) As String
        Dim strReturnString As String = String.Empty
        For i As Integer = 0 To TestIDList.Count - 1
            If i = 0 Then
                strReturnString = TestIDList(i)
            Else
                strReturnString += "," & TestIDList(i)
            End If
        Next
        Return strReturnString
    End Function

    ''' <summary>
    ''' Returns one table per subset with the same twelve columns for both subset types, so
    ''' CreateTimelineChart can read any subset the same way.
    ''' </summary>
    Private Function GetChartData(ByVal subsetID As Integer, ByVal type As SubsetType) As DataTable
        Dim tb As New DataTable
        tb.Columns.Add("ID", GetType(Integer))
        tb.Columns.Add("Name", GetType(String))
        tb.Columns.Add("Date", GetType(DateTime))
        ' Value, HighAlarm and LowAlarm are added without a type, so ADO.NET makes them String
        ' columns; numbers are stored as text and parsed again by CreateTimelineChart.
        tb.Columns.Add("Value")
        tb.Columns.Add("UOM", GetType(String))
        tb.Columns.Add("LogPeriod", GetType(Integer))
        tb.Columns.Add("ChannelType", GetType(ChannelType))
        tb.Columns.Add("IOChannel", GetType(String))
        tb.Columns.Add("HighAlarm")
        tb.Columns.Add("LowAlarm")
        tb.Columns.Add("MetricUnits", GetType(Boolean))
        tb.Columns.Add("ControllerType", GetType(ControllerType))

        Select Case type
            Case SubsetType.IOPOINT
                ' One query joins system, controller, test, logged data and controller type, so
                ' each data row already carries the names, units, alarms and controller kind.
                Dim strSQL As String = "Select S.sSystemName,C.sControllerName,C.bMetricUnits,T.sTestName,T.sChannel,T.sUOM,T.lTestID,T.lTypeID,T.lTimePeriod,TD.lTestData,TD.dtAdded,T.lHighAlarm,T.lLowAlarm, CT.lControllerTypeID"
                strSQL += " From (((tblSystem S RIGHT OUTER JOIN tblController C ON S.lSystemID = C.lSystemID) LEFT OUTER JOIN tblTest T ON C.lControllerID = T.lControllerID) LEFT OUTER JOIN tblTestData TD ON T.lTestID = TD.lTestID) LEFT OUTER JOIN tlkpControllerType CT ON C.lControllerTypeID = CT.lControllerTypeID"
                strSQL += " Where T.lTestID = " & subsetID
                ' The dates are placed inside # delimiters as Access-style date literals; BETWEEN
                ' keeps both ends of the window.
                strSQL += " AND (TD.dtAdded BETWEEN #" & StartDate & "# AND #" & EndDate & "#)"
                ' Sorted by time, so point indexes in the chart run in time order for the stepped
                ' line.
                strSQL += " Order By T.lTestID,TD.dtAdded;"

                db.NewConnection()
                Dim ds As DataSet = db.QueryWithDataset(strSQL, "Data")
                db.CloseConnection()
                For Each row As DataRow In ds.Tables(0).Rows
                    Dim newRow As DataRow = tb.NewRow()
                    ' Convert.ToInt16 throws an OverflowException for a test ID above 32767.
                    newRow.Item("ID") = Convert.ToInt16(row.Item("lTestID").ToString)
                    ' The label has the form "[channel] system.controller.test", for example "[3]
                    ' A.B.C", and CreateTimelineChart uses it as the subset label.
                    newRow.Item("Name") = "[" & row("sChannel").ToString & "] " & row.Item("sSystemName").ToString & "." & row.Item("sControllerName").ToString & "." & row.Item("sTestName").ToString
                    newRow.Item("Date") = Convert.ToDateTime(row.Item("dtAdded"))
                    ' The null test comes first so the Not on the last clause is never applied to
                    ' a DBNull; a null, "0" or false flag all count as non-metric.
                    If row.IsNull("bMetricUnits") OrElse row.Item("bMetricUnits").ToString = "0" OrElse Not row.Item("bMetricUnits") Then
                        newRow("MetricUnits") = False
                    Else
                        newRow("MetricUnits") = True
                    End If

                    If Not row.IsNull("lTestData") Then
                        newRow.Item("Value") = row("lTestData")
                    Else
                        ' A missing reading keeps its time slot but carries the chart's null
                        ' marker instead of a number.
                        newRow.Item("Value") = Pesgo1.PeData.NullDataValue
                    End If
                    newRow.Item("UOM") = row.Item("sUOM").ToString
                    ' A null period leaves LogPeriod as DBNull, and the DCM500 water-meter branch
                    ' then falls back to 3600 seconds.
                    If Not row.IsNull("lTimePeriod") Then newRow.Item("LogPeriod") = Convert.ToInt16(row.Item("lTimePeriod"))

                    ' The type code is matched as text, and any code outside 1 to 5 becomes
                    ' UNDEFINED.
                    Select Case row.Item("lTypeID").ToString
                        Case "1" 'Contact
                            newRow.Item("ChannelType") = ChannelType.CONTACT
                        Case "3" 'Relay
                            newRow.Item("ChannelType") = ChannelType.RELAY
                        Case "4" 'Sensor
                            newRow.Item("ChannelType") = ChannelType.SENSOR
                        Case "2" 'Water Meter
                            newRow.Item("ChannelType") = ChannelType.WATERMETER
                        Case "5" 'Frequency
                            newRow.Item("ChannelType") = ChannelType.FREQUENCY
                        Case Else
                            newRow.Item("ChannelType") = ChannelType.UNDEFINED
                    End Select
                    newRow.Item("IOChannel") = row.Item("sChannel").ToString
                    If Not row.IsNull("lHighAlarm") Then newRow.Item("HighAlarm") = row.Item("lHighAlarm")
                    If Not row.IsNull("lLowAlarm") Then newRow.Item("LowAlarm") = row.Item("lLowAlarm")
                    ' A null controller type leaves the column as DBNull, which the water-meter
                    ' check in CreateTimelineChart tests with IsNull before casting.
                    If Not row.IsNull("lControllerTypeID") Then
                        Select Case Integer.Parse(row.Item("lControllerTypeID").ToString)
                            Case ControllerType.Aegis
                                newRow.Item("ControllerType") = ControllerType.Aegis
                            Case ControllerType.DCM500
                                newRow.Item("ControllerType") = ControllerType.DCM500
                            Case ControllerType.Multiflex10
                                newRow.Item("ControllerType") = ControllerType.Multiflex10
                            Case ControllerType.Multiflex5
                                newRow.Item("ControllerType") = ControllerType.Multiflex5
                            Case ControllerType.SmartAS
                                newRow.Item("ControllerType") = ControllerType.SmartAS
                            Case ControllerType.SmartFlex
                                newRow.Item("ControllerType") = ControllerType.SmartFlex
                            Case Else
                                newRow.Item("ControllerType") = ControllerType.UNDEFINED
                        End Select
                    End If
                    tb.Rows.Add(newRow)
                Next
            ' A formula subset holds the rows that the formula's own stored SQL returns, limited
            ' here to the date window.
            Case SubsetType.FORMULA
                Dim strSQL As String = "SELECT lFormulaID,sFormulaName,sFormulaExpression,sFormulaQuery,sFormulaNotes,sUOM"
                strSQL += " FROM tblFormula WHERE lFormulaID = " & subsetID
                db.NewConnection()
                Dim formulaDS As DataSet = db.QueryWithDataset(strSQL, "Formula")
                Dim sqlString As String = String.Empty
                Dim formulaName As String = String.Empty
                Dim formulaUOM As String = String.Empty
                ' An unknown formula ID skips everything below and returns an empty table, which
                ' still becomes a subset with no points.
                If formulaDS.Tables(0).Rows.Count > 0 Then
                    Dim formulaID As Integer
                    ' Should several rows match, the last one's query, name, unit and ID are used.
                    For Each row As DataRow In formulaDS.Tables(0).Rows
                        sqlString = row("sFormulaQuery").ToString
                        formulaName = row("sFormulaName").ToString
                        formulaUOM = row("sUOM").ToString
                        formulaID = Convert.ToInt16(row("lFormulaID"))
                    Next

                    Try
                        ' The stored query has to return DateAdded and Result columns; a missing
                        ' column throws and is handled by the Catch below.
                        Dim subSet As DataSet = db.QueryWithDataset(sqlString, "Data")
                        If subSet.Tables(0).Rows.Count > 0 Then
                            For Each row As DataRow In subSet.Tables(0).Rows
                                'Get only dates inside our date range
                                If Convert.ToDateTime(row("DateAdded")) >= StartDate And Convert.ToDateTime(row("DateAdded")) <= EndDate Then
                                    Dim newRow As DataRow = tb.NewRow()
                                    If formulaName <> String.Empty Then newRow("Name") = formulaName
                                    newRow("ID") = formulaID
                                    newRow("Date") = Convert.ToDateTime(row("DateAdded"))
                                    If Not row.IsNull("Result") Then newRow.Item("Value") = row.Item("Result")
                                    If formulaUOM <> String.Empty Then newRow("UOM") = formulaUOM.ToString
                                    newRow("ChannelType") = ChannelType.UNDEFINED
                                    tb.Rows.Add(newRow)
                                End If
                            Next
                        Else
                            ' A query with no rows still adds one row with no date or value, so
                            ' the formula keeps its subset label and summary line.
                            Dim newRow As DataRow = tb.NewRow()
                            newRow("Name") = formulaName
                            newRow("ID") = formulaID
                            newRow("UOM") = formulaUOM.ToString
                            newRow("ChannelType") = ChannelType.UNDEFINED
                            tb.Rows.Add(newRow)
                        End If
                    Catch ex As Exception
                        ' A failing formula query is handled the same way as an empty one: a
                        ' single placeholder row with name, ID and unit.
                        Dim newRow As DataRow = tb.NewRow()
                        newRow("Name") = formulaName
                        newRow("ID") = formulaID
                        newRow("UOM") = formulaUOM.ToString
                        newRow("ChannelType") = ChannelType.UNDEFINED
                        tb.Rows.Add(newRow)
                    Finally
                        db.CloseConnection()
                    End Try
                End If
                ' Leaves the Select here, so the formula path never reaches the shared Return
                ' below.
                Return tb
        End Select
        Return tb
    End Function

    ''' <summary>
    ''' Plain holder for one relay's limits on a sensor, filled by GetSetpoints and drawn as two
    ''' dashed lines.
    ''' </summary>
    Public Class Setpoint
        Public Property RelayName() As String
            Get
                Return _relayName
            End Get
            Set(ByVal value As String)
                _relayName = value
            End Set
        End Property
        Public Property UpperSetpoint() As Single
            Get
                Return _upperSetpoint
            End Get
            Set(ByVal value As Single)
                _upperSetpoint = value
            End Set
        End Property
        Private _upperSetpoint As Single
        Public Property LowerSetpoint() As Single
            Get
                Return _lowerSetpoint
            End Get
            Set(ByVal value As Single)
                _lowerSetpoint = value
            End Set
        End Property
        Private _lowerSetpoint As Single
        Public Property RelayID() As Int16
            Get
                Return _relayID
            End Get
            Set(ByVal value As Int16)
                _relayID = value
            End Set
        End Property
        Private _relayID As Int16
        Public Property SensorID() As Int16
            Get
                Return _sensorID
            End Get
            Set(ByVal value As Int16)
                _sensorID = value
            End Set
        End Property
        Private _sensorID As Int16
        Private _relayName As String
    End Class

    ''' <summary>
    ''' Returns the active, non-deleted limits that watch the given sensor, one Setpoint per
    ''' controlling relay, named after that relay's test.
    ''' </summary>
    Private Function GetSetpoints(ByVal sensorID As Int16) As List(Of Setpoint)
        Dim returnList As New List(Of Setpoint)
        Dim strSQL As String = "SELECT TL.lTestID As SensorID, T.sTestName AS RelayName, TL.lUpperLimit, TL.lLowerLimit, TL.lControlTestID As RelayID "
        strSQL += " FROM tblTest T INNER JOIN tblTestLimit TL ON T.lTestID = TL.lControlTestID "
        strSQL += " WHERE TL.bActive=True AND TL.bDeleted=False AND TL.lTestID = " & CInt(sensorID) & ";"
        db.NewConnection()
        Dim ds As DataSet = db.QueryWithDataset(strSQL, "Setpoints")
        db.CloseConnection()
        For Each row As DataRow In ds.Tables(0).Rows
            Dim sp As New Setpoint
            ' Limits are read through their text form, so a null limit becomes an empty string and
            ' Convert.ToSingle throws, which ends the call.
            sp.LowerSetpoint = Convert.ToSingle(row.Item("lLowerLimit").ToString)
            sp.RelayID = Convert.ToInt16(row.Item("RelayID").ToString)
            sp.RelayName = row.Item("RelayName").ToString
            sp.SensorID = Convert.ToInt16(row.Item("SensorID").ToString)
            sp.UpperSetpoint = Convert.ToSingle(row.Item("lUpperLimit").ToString)

            returnList.Add(sp)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Rebuilds the whole chart from the database using the current dates and check boxes; every
    ''' handler that changes data or annotations calls it again.
    ''' </summary>
    Private Sub CreateTimelineChart()
        ' Reset and Reinitialize clear the previous build's subsets, annotations and axis settings
        ' before new data is loaded.
        Pesgo1.PeFunction.Reset()
        Pesgo1.PeFunction.Reinitialize()
        Pesgo1.PeConfigure.PrepareImages = True

        Dim ds As New DataSet
        ' Tests are added before formulas, so a table's index in ds is also its subset index and
        ' its axis index.
        For Each subsetID As Integer In TestIDList
            ds.Tables.Add(GetChartData(subsetID, SubsetType.IOPOINT))
        Next
        For Each formulaID As Integer In FormulaIDList
            ds.Tables.Add(GetChartData(formulaID, SubsetType.FORMULA))
        Next
        ' The chart gets one point count for all subsets, so it is sized to the longest table and
        ' shorter subsets leave the remaining slots untouched.
        Dim totalRows As Integer = 0
        For Each tb As DataTable In ds.Tables
            If tb.Rows.Count > totalRows Then totalRows = tb.Rows.Count
        Next

        Pesgo1.PeData.Subsets = ds.Tables.Count
        Pesgo1.PeData.Points = totalRows
        ' Placeholder titles appear only when every subset came back with no rows at all.
        If (totalRows > 0) Then
            Pesgo1.PeString.MainTitle = PageMainTitle
            Pesgo1.PeString.SubTitle = PageSubTitle
        Else
            Pesgo1.PeString.MainTitle = "No data exists in the selected date range"
            Pesgo1.PeString.SubTitle = "Choose a new start date and end date"
        End If

        'hold the subset counter
        Dim subsetCounter As Integer = 0
        'hold the point counter
        Dim pointCounter As Integer = 0
        ' Declared outside the subset loop so that setpoint and alarm lines from different subsets
        ' use consecutive annotation indexes and never overwrite one another.
        Dim setpointCounter As Short = 0
        For Each subsetTable As DataTable In ds.Tables
            'Set Lowest price
            Dim lowestValue As Single = -99999
            'Set Highest price
            Dim highestValue As Single = -99999
            'Set average price
            Dim avgValue As Decimal
            'Set min price as null value
            Dim minValue As Decimal = Pesgo1.PeData.NullDataValue
            'Set max price as null value
            Dim maxValue As Decimal = Pesgo1.PeData.NullDataValue
            'Set total value
            Dim totalValue As Decimal = Decimal.Zero
            'Set last item name
            Dim lastItemName As String = String.Empty
            'Set last UOM
            Dim lastUOM As String = String.Empty
            'Set last ChannelType to Undefined
            Dim lastChannelType As ChannelType = ChannelType.UNDEFINED

            ' Selecting the working axis first makes the YAxisLabel and ManualMinY/ManualMaxY set
            ' below belong to this subset's axis.
            Pesgo1.PeGrid.WorkingAxis = subsetCounter
            Pesgo1.PePlot.SubsetLineTypes(subsetCounter) = LineType.Stepped_Down_Line
            Pesgo1.PePlot.Method = SGraphPlottingMethod.Line

            'Set Y-Axis label
            Try
                ' Relay and contact readings are plotted in minutes, so their axis is labelled
                ' "min"; the comparison uses the text form of the first row's ChannelType.
                If subsetTable.Rows(0).Item("ChannelType").ToString = "3" Or subsetTable.Rows(0).Item("ChannelType").ToString = "1" Then
                    Pesgo1.PeString.YAxisLabel = "min"
                Else
                    Pesgo1.PeString.YAxisLabel = CStr(subsetTable.Rows(0).Item("UOM"))
                End If
            Catch ex As Exception
                ' A table with no rows makes Rows(0) throw, and the axis label is then cleared.
                Pesgo1.PeString.YAxisLabel = ""
            End Try
            'Loop each subset
            For Each item As DataRow In subsetTable.Rows
                ' Every row writes the same label again; in effect the table's row name becomes
                ' the subset label.
                Pesgo1.PeString.SubsetLabels(subsetCounter) = CStr(item.Item("Name"))
                'X-Axis Dates
                Dim dtPointDate As DateTime
                ' Placeholder formula rows have no date and are placed at DateTime.MinValue.
                If Not item.IsNull("Date") Then
                    DateTime.TryParse(item.Item("Date").ToString, dtPointDate)
                Else
                    dtPointDate = DateTime.MinValue
                End If

                ' X values are OLE Automation dates, matching the DateTimeMode set in
                ' PesgoAttributes.
                'X-Values for Graph
                Pesgo1.PeData().Xii(subsetCounter, pointCounter) = dtPointDate.ToOADate
                ' Pesgo1.PeData.Y holds Singles, so a blank value is written as the null marker
                ' cast to Single.
                If item.IsNull("Value") Then
                    'Y-Values for Graph
                    Pesgo1.PeData.Y(subsetCounter, pointCounter) = CType(Pesgo1.PeData.NullDataValue, Single)
                Else
                    Try
                        ' Relay and contact values are divided by 60 and rounded through "N1"
                        ' text, so a raw 150 plots as 2.5.
                        If CInt(item.Item("ChannelType")) = ChannelType.RELAY Or CInt(item.Item("ChannelType")) = ChannelType.CONTACT Then
                            Pesgo1.PeData.Y(subsetCounter, pointCounter) = CType((Convert.ToSingle(item.Item("Value")) / 60).ToString("N1"), Single)
                        ElseIf CInt(item.Item("ChannelType")) = ChannelType.FREQUENCY Then
                            Dim rawFrequency As Single = Convert.ToSingle(item.Item("Value"))
                            Dim factor As Single
                            Dim outputFormat As String = "N0"
                            Dim unitDesc As String
                            ' Frequency values of 100 or more are scaled. A metric 2500 becomes
                            ' 2.50 labelled L, a non-metric 2500 becomes 0.66 labelled G, and
                            ' values under 100 stay unscaled, labelled mL.
                            If rawFrequency >= 100 Then
                                If CBool(item.Item("MetricUnits")) Then
                                    factor = 0.001
                                    unitDesc = "L"
                                    outputFormat = "N2"
                                Else
                                    factor = 0.00026417206
                                    unitDesc = "G"
                                    outputFormat = "N2"
                                End If

                            Else
                                factor = 1
                                unitDesc = "mL"
                                outputFormat = "N0"
                            End If
                            Dim adjustedFrequency As Single = rawFrequency * factor
                            ' The scaled text is written back into the row, so the summary pass
                            ' further down totals scaled values and not raw counts.
                            item("Value") = adjustedFrequency.ToString(outputFormat)

                            Pesgo1.PeData.Y(subsetCounter, pointCounter) = CType((adjustedFrequency.ToString(outputFormat)), Single)
                            ' The label is overwritten on each frequency point, so the axis shows
                            ' the unit of the subset's last such point.
                            Pesgo1.PeString.YAxisLabel = unitDesc
                        ElseIf Not item.IsNull("ControllerType") AndAlso CInt(item.Item("ControllerType")) = ControllerType.DCM500 AndAlso CInt(item.Item("ChannelType")) = ChannelType.WATERMETER Then
                            ' Water meters on a DCM500 controller plot the logged total spread
                            ' over the log period's minutes: a value of 120 over 900 seconds is
                            ' 120 / 15 = 8.
                            Dim intLogPeriod As Integer = 3600   '3600 is the default record interval if not set in the database!
                            If Not item.IsNull("LogPeriod") Then intLogPeriod = Convert.ToInt32(item("LogPeriod"))
                            ' CInt rounds, so a period of 30 seconds or less gives zero minutes;
                            ' the division then fails and the Catch stores a null point.
                            Dim intLogMinutes As Integer = CInt(intLogPeriod / 60)
                            Dim AvgVolume As Decimal = item("Value") / intLogMinutes
                            Pesgo1.PeData.Y(subsetCounter, pointCounter) = AvgVolume
                        Else
                            ' All other channels, formulas included, are plotted rounded to three
                            ' decimals.
                            Pesgo1.PeData.Y(subsetCounter, pointCounter) = CType(Convert.ToSingle(item.Item("Value")).ToString("N3"), Single)
                        End If
                    Catch ex As Exception
                        ' Any value that will not convert is plotted as a gap instead of ending
                        ' the build.
                        Pesgo1.PeData.Y(subsetCounter, pointCounter) = Pesgo1.PeData.NullDataValue
                    End Try

                    'Are we showing setpoints that exceed our data values
                    If lowestValue >= Pesgo1.PeData.Y(subsetCounter, pointCounter) Or lowestValue = -99999 Then
                        ' -99999 means "not yet set", so the first plotted value always seeds both
                        ' lowestValue and highestValue; the range therefore follows the converted
                        ' units.
                        lowestValue = Pesgo1.PeData.Y(subsetCounter, pointCounter)
                    End If
                    If highestValue <= Pesgo1.PeData.Y(subsetCounter, pointCounter) Or highestValue = -99999 Then
                        highestValue = Pesgo1.PeData.Y(subsetCounter, pointCounter)
                    End If
                End If

                'increment counter
                pointCounter += 1
                'Now lets get the summary data for the table and Totals, Avgs., etc.
                Dim p As Decimal
                ' The summary reads the row's text again: blank values fail TryParse and are
                ' skipped. Frequency rows now hold scaled text, while relay and contact rows still
                ' hold raw values that are divided by 60 when shown.
                If Decimal.TryParse(item.Item("Value").ToString, p) Then
                    'Set lowest if low is null or set to initial low if this price is lower than LowestPrice
                    If Convert.ToDouble(minValue) = Pesgo1.PeData.NullDataValue AndAlso Convert.ToDouble(p) <> Pesgo1.PeData.NullDataValue Then
                        minValue = p
                    ElseIf Convert.ToDouble(minValue) <> Pesgo1.PeData.NullDataValue AndAlso Convert.ToDouble(p) <> Pesgo1.PeData.NullDataValue Then
                        If minValue > p Then minValue = p
                    End If

                    If Convert.ToDouble(maxValue) = Pesgo1.PeData.NullDataValue AndAlso Convert.ToDouble(p) <> Pesgo1.PeData.NullDataValue Then
                        maxValue = p
                    Else
                        If maxValue < p Then maxValue = p
                    End If

                    'If price is not null add it to total price
                    If Convert.ToDouble(p) <> Pesgo1.PeData.NullDataValue Then
                        totalValue += p
                    End If

                    ' pointCounter counts every row seen so far, blank ones included, so values
                    ' 10, blank and 20 give total 30 and average 30 / 3 = 10.
                    avgValue = totalValue / pointCounter
                    lastItemName = item.Item("Name").ToString
                    If Len(Trim(lastUOM)) = 0 Then lastUOM = item.Item("UOM").ToString
                    lastChannelType = item.Item("ChannelType")
                End If
            Next

            'Showing Setpoints
            If chkShowSetpoints.Checked AndAlso subsetTable.Rows.Count > 0 AndAlso CInt(subsetTable.Rows(0).Item("ChannelType")) = ChannelType.SENSOR Then
                Dim sensorSubsetID As Short = Convert.ToInt16(subsetTable.Rows(0).Item("ID"))
                Pesgo1.PeAnnotation.Line.YAxisShow = True
                Dim useBlue As Boolean = True
                Dim longestString As String = String.Empty
                ' TextDodge makes line labels that would collide move apart instead of
                ' overlapping.
                Pesgo1.PeAnnotation.Graph.TextDodge = 100
                For Each sp As Setpoint In GetSetpoints(sensorSubsetID)
                    'set UpperSetpoint
                    If chkScaleToSetpoints.Checked Then
                        If lowestValue >= sp.LowerSetpoint Or lowestValue = -99999 Then lowestValue = sp.LowerSetpoint
                        If highestValue <= sp.UpperSetpoint Or highestValue = -99999 Then highestValue = sp.UpperSetpoint
                    End If

                    ' Every setpoint uses two consecutive annotation slots, upper then lower, and
                    ' both are tied to this subset's axis through YAxisAxis.
                    Pesgo1.PeAnnotation.Line.YAxis(setpointCounter) = sp.UpperSetpoint
                    Pesgo1.PeAnnotation.Line.YAxisType(setpointCounter) = LineAnnotationType.Dash
                    Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter) = "|R" & sp.RelayName & ": " & sp.UpperSetpoint.ToString
                    If useBlue = True Then
                        Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.Blue
                    Else
                        Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.DarkBlue
                    End If
                    Pesgo1.PeAnnotation.Line.YAxisAxis(setpointCounter) = subsetCounter

                    setpointCounter += 1

                    Pesgo1.PeAnnotation.Line.YAxis(setpointCounter) = sp.LowerSetpoint
                    Pesgo1.PeAnnotation.Line.YAxisType(setpointCounter) = LineAnnotationType.Dash
                    Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter) = "|R" & sp.RelayName & ": " & sp.LowerSetpoint.ToString
                    If useBlue = True Then
                        Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.Blue
                    Else
                        Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.DarkBlue
                    End If
                    Pesgo1.PeAnnotation.Line.YAxisAxis(setpointCounter) = subsetCounter

                    ' The right margin is sized to the longest label drawn so far, so the text
                    ' beside the lines is not clipped.
                    If longestString.Length < Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter).Length Then
                        Pesgo1.PeAnnotation.Line.RightMargin = Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter)
                        longestString = Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter)
                    End If

                    setpointCounter += 1
                    ' The colour alternates for each relay, so the line pairs of neighbouring
                    ' relays can be told apart.
                    useBlue = Not useBlue
                Next
            End If

            If chkShowAlarms.Checked AndAlso subsetTable.Rows.Count > 0 Then
                'Showing High/Low Alarms
                Pesgo1.PeAnnotation.Line.YAxisShow = True
                Dim highAlarm As Single
                Dim lowAlarm As Single
                ' Alarms come from the first row; a blank alarm gives a high of 1 and a low of 0.
                If Not Single.TryParse(subsetTable.Rows(0).Item("HighAlarm").ToString, highAlarm) Then highAlarm = 1
                If Not Single.TryParse(subsetTable.Rows(0).Item("LowAlarm").ToString, lowAlarm) Then lowAlarm = 0
                If chkScaleToAlarms.Checked Then
                    If lowestValue >= lowAlarm Or lowestValue = -99999 Then lowestValue = lowAlarm
                    If highestValue <= highAlarm Or highestValue = -99999 Then highestValue = highAlarm
                End If
                Pesgo1.PeAnnotation.Line.YAxis(setpointCounter) = highAlarm
                Pesgo1.PeAnnotation.Line.YAxisType(setpointCounter) = LineAnnotationType.ThinSolid
                Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.Red
                Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter) = "|lHigh Alarm: " & highAlarm
                Pesgo1.PeAnnotation.Line.YAxisAxis(setpointCounter) = subsetCounter
                setpointCounter += 1

                Pesgo1.PeAnnotation.Line.YAxis(setpointCounter) = lowAlarm
                Pesgo1.PeAnnotation.Line.YAxisType(setpointCounter) = LineAnnotationType.ThinSolid
                Pesgo1.PeAnnotation.Line.YAxisColor(setpointCounter) = Color.Red
                Pesgo1.PeAnnotation.Line.YAxisText(setpointCounter) = "|lLow Alarm: " & lowAlarm
                Pesgo1.PeAnnotation.Line.YAxisAxis(setpointCounter) = subsetCounter
                setpointCounter += 1

            End If

            ' The axis is padded by 30% of the range on each side: lowest 2 and highest 12 give a
            ' pad of 3 and an axis from -1 to 15. A single value or a flat line gives a pad of 0.
            Dim increaseAmount As Single = (highestValue - lowestValue) * 0.3
            'Maxy and Miny need to exceed our data values by the 'increaseAmount' Percent
            Pesgo1.PeGrid.Configure.ManualScaleControlY = ManualScaleControl.MinMax
            Pesgo1.PeGrid.Configure.ManualMaxY = highestValue + increaseAmount
            Pesgo1.PeGrid.Configure.ManualMinY = lowestValue - increaseAmount

            'increment subsetCounter
            pointCounter = 0
            subsetCounter += 1

            ' One annotation table per subset, with a single row of three cells: name, statistics,
            ' and a cursor reading that PeCursorMoved fills in later.
            Pesgo1.PeAnnotation.Table.Working = subsetCounter - 1
            Pesgo1.PeAnnotation.Table.Rows = 1
            Pesgo1.PeAnnotation.Table.Columns = 3
            Pesgo1.PeAnnotation.Table.Justification(0, 0) = TAJustification.Left
            Pesgo1.PeAnnotation.Table.Justification(0, 1) = TAJustification.Center
            Pesgo1.PeAnnotation.Table.Justification(0, 2) = TAJustification.Right
            Pesgo1.PeAnnotation.Table.Border = TABorder.DropShadow
            Pesgo1.PeAnnotation.Table.BackColor = Color.FromArgb(0, 225, 225, 225)
            Pesgo1.PeAnnotation.Table.TextSize = 65
            Pesgo1.PeAnnotation.Table.Font = "Microsoft Sans Serif"
            Pesgo1.PeFont.Fixed = True
            Pesgo1.PeAnnotation.Table.Show = True
            ' Only the first six subsets get a position inside their own axis; later tables keep
            ' the control's default position.
            Select Case subsetCounter - 1
                Case 0
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis0
                Case 1
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis1
                Case 2
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis2
                Case 3
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis3
                Case 4
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis4
                Case 5
                    Pesgo1.PeAnnotation.Table.Location = SGraphTALocation.InsideAxis5
            End Select
            Pesgo1.PeAnnotation.Table.Text(0, 0) = lastItemName & ": "

            'Now we want to show channel-based values for either relay, contact or whatever
            Select Case lastChannelType
                Case ChannelType.CONTACT
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & (minValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & (maxValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & (avgValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Total: " & (totalValue / 60).ToString("N1")
                Case ChannelType.RELAY
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & (minValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & (maxValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & (avgValue / 60).ToString("N1")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Total: " & (totalValue / 60).ToString("N1")
                Case ChannelType.SENSOR
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & minValue.ToString("N3")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & maxValue.ToString("N3")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & avgValue.ToString("N3")
                Case ChannelType.WATERMETER
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & minValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & maxValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & avgValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Total: " & totalValue.ToString("N2")
                Case ChannelType.FREQUENCY
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & minValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & maxValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & avgValue.ToString("N2")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Total: " & totalValue.ToString("N2")
                Case Else
                    Pesgo1.PeAnnotation.Table.Text(0, 1) = " Min: " & minValue.ToString("N3")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Max: " & maxValue.ToString("N3")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Avg: " & avgValue.ToString("N3")
                    Pesgo1.PeAnnotation.Table.Text(0, 1) += " || Total: " & totalValue.ToString("N3")
            End Select
            Pesgo1.PeAnnotation.Table.Color(0, 0) = Color.Blue
            Pesgo1.PeAnnotation.Table.Color(0, 1) = Color.Gray
            Pesgo1.PeAnnotation.Table.Color(0, 2) = Color.Green
        Next
        ' The appearance settings, axis grouping and final redraw run only when some ID was
        ' requested; otherwise the user is prompted and the page is marked empty.
        If FormulaIDList.Count > 0 Or TestIDList.Count > 0 Then
            ' Sets NullDataValue to -99999 after the data has been loaded, which agrees with the
            ' -99999 sentinel used for the axis bounds above.
            PesgoAttributes()
            ShowMultiYAxes()
            Pesgo1.PeFunction.ReinitializeResetImage()
        Else
            MsgBox("Please select an I/O and/or a Formula.", MsgBoxStyle.Exclamation, "Reports")
            bIsEmpty = True
        End If
    End Sub

    Private Function GetSmallestLogPeriod(ByVal testIDList As String) As Double
        Try
            Dim row As DataRow = Nothing
            Dim sqlString As String = String.Empty
            sqlString = "SELECT Min(lTimePeriod) AS minLogPeriod"
            sqlString += " FROM(tblTest) WHERE (((tblTest.lTestID) In (" & testIDList & ")));"
            db.NewConnection()
            Dim ds As DataSet = db.QueryWithDataset(sqlString, "MinLogPeriod")
            db.CloseConnection()
            Dim logPeriod As Double = 3600
            For Each row In ds.Tables(0).Rows
                logPeriod = Convert.ToDouble(row("minLogPeriod"))
            Next
            Return logPeriod
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Longest lTimePeriod among the listed tests, with the same behaviour: 3600 only if no row
    ''' comes back, and 0 on a null aggregate or any failure.
    ''' </summary>
    Private Function GetLargestLogPeriod(ByVal testIDList As String) As Double
        Try
            Dim row As DataRow = Nothing
            Dim sqlString As String = String.Empty
            sqlString = "SELECT Max(lTimePeriod) AS maxLogPeriod"
            sqlString += " FROM(tblTest) WHERE (((tblTest.lTestID) In (" & testIDList & ")));"
            db.NewConnection()
            Dim ds As DataSet = db.QueryWithDataset(sqlString, "MaxLogPeriod")
            db.CloseConnection()
            Dim logPeriod As Double = 3600
            For Each row In ds.Tables(0).Rows
                logPeriod = Convert.ToDouble(row("maxLogPeriod"))
            Next
            Return logPeriod
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Replaces the grid number 0 on axes of type 0 with the text "OFF"; every other number keeps
    ''' its default text.
    ''' </summary>
    Private Sub Pesgo1_PeCustomGridNumber(ByVal sender As Object, ByVal e As Gigasoft.ProEssentials.EventArg.CustomGridNumberEventArgs) Handles Pesgo1.PeCustomGridNumber
        If e.AxisType = 0 AndAlso e.NumberValue = 0 Then
            e.NumberString = "OFF"
        End If
    End Sub

    ''' <summary>
    ''' Returns the test IDs linked to a formula, as they come from the database, or an empty list
    ''' when none are linked.
    ''' </summary>
    Private Function GetFormulaTestIDList(ByVal FormulaID As Integer) As System.Collections.ArrayList
        Dim TestIDList As New System.Collections.ArrayList
        Dim sqlString As String = "SELECT lTestID FROM tblFormulaTestLink WHERE lFormulaID = " & FormulaID.ToString
        db.NewConnection()
        Dim ds As DataSet = db.QueryWithDataset(sqlString, "TestTable")
        db.CloseConnection()
        If Not ds Is Nothing Then
            For Each row As DataRow In ds.Tables(0).Rows
                TestIDList.Add(row.Item("lTestID"))
            Next
        End If
        Return TestIDList
    End Function

    ''' <summary>
    ''' Runs each matching formula's stored query and adds string columns FormulaName and Expression
    ''' whose DefaultValue is that formula's name and expression.
    ''' </summary>
    Private Function GetFormulaData(ByVal FormulaID As Integer) As DataSet
        Dim sqlString As String = "SELECT * FROM tblFormula"
        sqlString &= " WHERE lFormulaID = " & FormulaID

        db.NewConnection()
        Dim ds As DataSet = db.QueryWithDataset(sqlString, "tFormula")
        Dim dsCalc As DataSet = Nothing
        Dim newColumn As DataColumn
        Dim expressionColumn As DataColumn
        For Each row As DataRow In ds.Tables(0).Rows
            sqlString = CStr(row.Item("sFormulaQuery"))
            dsCalc = db.QueryWithDataset(sqlString, "tCalc")
            'Create new columns in the dataset
            newColumn = New DataColumn()
            With newColumn
                .ColumnName = "FormulaName"
                .DataType = System.Type.GetType("System.String")
                .Unique = False
                .AutoIncrement = False
                .DefaultValue = row.Item("sFormulaName")
            End With
            dsCalc.Tables("tCalc").Columns.Add(newColumn) 'Add the column to the datatable
            expressionColumn = New DataColumn()
            With expressionColumn
                .ColumnName = "Expression"
                .DataType = System.Type.GetType("System.String")
                .Unique = False
                .AutoIncrement = False
                .DefaultValue = row.Item("sFormulaExpression")
            End With
            dsCalc.Tables("tCalc").Columns.Add(expressionColumn) 'Add the column to the datatable
        Next
        db.CloseConnection()
        ' Holds the result of the last formula row processed, or Nothing when the ID matches no
        ' formula.
        Return dsCalc
    End Function

    Private Sub PesgoAttributes()
        Pesgo1.PeData.NullDataValue = -99999

        Pesgo1.PeAnnotation.Show = False

        Pesgo1.PeGrid.Style = GridStyle.Dot
        Pesgo1.PeGrid.InFront = True

        Pesgo1.PeData.UsingXDataii = True
        Pesgo1.PeData.DateTimeMode = True

        Pesgo1.PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert
        Pesgo1.PeUserInterface.Allow.ZoomStyle = ZoomStyle.FramedRect
        Pesgo1.PeUserInterface.Scrollbar.ScrollingHorzZoom = True
        Pesgo1.PeUserInterface.Scrollbar.ScrollingVertZoom = True
        Pesgo1.PeUserInterface.Scrollbar.ScrollingScaleControl = False

        Pesgo1.PeLegend.Show = False

        Pesgo1.PeColor.QuickStyle = QuickStyle.MediumInset
        Pesgo1.PeColor.GraphBackground = Color.FromArgb(0, 225, 225, 225)
        Pesgo1.PeColor.Desk = Color.FromArgb(0, 225, 225, 225)

        Pesgo1.PeFont.Fixed = False

        Pesgo1.PeLegend.Location = LegendLocation.Bottom
        Pesgo1.PePlot.MarkDataPoints = False
        Pesgo1.PeString.XAxisLabel = ""

        Pesgo1.PeUserInterface.HotSpot.Data = True

        Pesgo1.PeUserInterface.Cursor.Mode = CursorMode.DataSquare
        Pesgo1.PeUserInterface.Cursor.MouseCursorControl = True
        Pesgo1.PeUserInterface.Cursor.PromptTracking = False
        Pesgo1.PeUserInterface.Cursor.PromptStyle = CursorPromptStyle.None

    End Sub

    ''' <summary>
    ''' Reads the channel type and then aggregates the logged values in SQL instead of using
    ''' GetChartData's rows; a value that comes back null leaves that field at its default.
    ''' </summary>
    Function GetChannelSummary(ByVal TestID As Int32, ByVal StartDate As DateTime, ByVal EndDate As DateTime) As ChannelSummary
        Dim sqlString As String
        Dim returnRow As DataRow
        Dim ds As DataSet
        Dim dsReturn As DataSet
        Dim dtStart, dtEnd As DateTime
        Dim intChannelTypeID As Integer = 0
        Dim dtDayAfterEnd As DateTime = EndDate.AddDays(1)
        'Add a minute to the start date so we don't skew the data
        dtStart = New DateTime(StartDate.Year, StartDate.Month, StartDate.Day, 0, 1, 0)
        dtEnd = New DateTime(dtDayAfterEnd.Year, dtDayAfterEnd.Month, dtDayAfterEnd.Day, 0, 0, 0)

        Dim objCSData As New ChannelSummary

        sqlString = "SELECT lTypeID"
        sqlString += " FROM tblTest"
        sqlString += " WHERE lTestID = " & TestID
        db.NewConnection()
        ds = db.QueryWithDataset(sqlString, "tChannelType")
        db.CloseConnection()

        For Each returnRow In ds.Tables("tChannelType").Rows
            If Not returnRow.IsNull("lTypeID") Then
                intChannelTypeID = CInt(returnRow.Item("lTypeID"))
                ds.Dispose()
            End If
        Next returnRow

        sqlString = "Select T.sUOM,MinVal,MaxVal,AvgVal,TotalVal"
        ' A derived table computes min, max, average and sum over the window and is joined to the
        ' test so that the unit comes back in the same row.
        sqlString += " FROM tblTest T,(SELECT Min(TD.lTestData) as MinVal,Max(TD.lTestData) as MaxVal,Avg(TD.lTestData) as AvgVal,Sum(TD.lTestData) as TotalVal "
        sqlString += " FROM tblTest T LEFT OUTER JOIN tblTestData TD ON T.lTestID = TD.lTestID "
        sqlString += " WHERE T.lTestID = " & TestID & " AND (TD.dtAdded BETWEEN #" & dtStart & "# AND #" & dtEnd & "#))"
        sqlString += " WHERE T.lTestID = " & TestID & ";"

        db.NewConnection()
        dsReturn = db.QueryWithDataset(sqlString, "tChannelValues")
        db.CloseConnection()

        Try
            For Each returnRow In dsReturn.Tables("tChannelValues").Rows
                objCSData.ChannelTypeID = intChannelTypeID
                If Not returnRow.IsNull("MinVal") Then objCSData.Minimum = Decimal.Round(CDec(returnRow.Item("MinVal")), 3)
                If Not returnRow.IsNull("MaxVal") Then objCSData.Maximum = Decimal.Round(CDec(returnRow.Item("MaxVal")), 3)
                If Not returnRow.IsNull("AvgVal") Then objCSData.Average = Decimal.Round(CDec(returnRow.Item("AvgVal")), 3)
                If Not returnRow.IsNull("TotalVal") Then objCSData.Total = Decimal.Round(CDec(returnRow.Item("TotalVal")), 3)
                If Not returnRow.IsNull("sUOM") Then objCSData.UnitsOfMeasure = CStr(returnRow.Item("sUOM"))
            Next returnRow
            dsReturn.Dispose()
        Catch ex As Exception
            ' Any failure while reading the aggregates is shown to the user, and the fields filled
            ' so far are still returned.
            MsgBox(ex.ToString)
        Finally

        End Try

        Return objCSData

    End Function

    Private Sub btnUpdateDatespan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateDatespan.Click
        ' Copies the picker dates into the page first, because CreateTimelineChart reads StartDate
        ' and EndDate and not the pickers.
        StartDate = DatespanPicker1.dtpStartDate.Value
        EndDate = DatespanPicker1.dtpEndDate.Value
        CreateTimelineChart()
        Pesgo1.Refresh()
    End Sub

    Private Sub rbtYAxesOverlap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtYAxesOverlap.CheckedChanged
        ' CheckedChanged fires for the button being cleared as well as the one being checked, so
        ' the axes are regrouped only by the newly checked one.
        If rbtYAxesOverlap.Checked Then
            HideMultiYAxes()
            ShowMultiYAxes()
        End If
        ' Runs on both events; it is idempotent, so table visibility ends up matching the final
        ' radio state.
        ShowIOSummaryAnnotationTables()
    End Sub

    Private Sub rbtYAxesSplit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtYAxesSplit.CheckedChanged
        If rbtYAxesSplit.Checked Then
            HideMultiYAxes()
            ShowMultiYAxes()
        End If
        ShowIOSummaryAnnotationTables()
    End Sub

    ''' <summary>
    ''' Summary tables are shown only in split mode, where each axis has its own area; the loop
    ''' covers indexes 0 to 5, matching the six table positions set in CreateTimelineChart.
    ''' </summary>
    Private Sub ShowIOSummaryAnnotationTables()
        Dim counter As Short = 0
        ' A counter of 0 to 5 means six tables, the same limit as the InsideAxis positions.
        While counter <= 5
            Pesgo1.PeAnnotation.Table.Working = counter
            Pesgo1.PeAnnotation.Table.Show = rbtYAxesSplit.Checked
            counter += 1
        End While
    End Sub

    ''' <summary>
    ''' Disabling multiple axes puts every subset on one shared axis.
    ''' </summary>
    Private Sub rbtMultYDisable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtMultYDisable.CheckedChanged
        If rbtMultYDisable.Checked Then
            HideMultiYAxes()
        End If
        ShowIOSummaryAnnotationTables()
    End Sub

    Private Sub HideMultiYAxes()
        Dim numSubsets As Integer = Pesgo1.PeData.Subsets
        ' Assigning the full subset count to the first axis group places all subsets on a single
        ' axis.
        Pesgo1.PeGrid.MultiAxesSubsets(0) = numSubsets
        Pesgo1.Refresh()
    End Sub

    ''' <summary>
    ''' Gives each subset its own Y axis, either stacked in one area (overlap) or in separate areas
    ''' (split); with neither radio button checked it clears the grouping and returns.
    ''' </summary>
    Private Sub ShowMultiYAxes()
        Pesgo1.PeGrid.MultiAxesSubsets.Clear()
        Dim numSubsets As Integer = Pesgo1.PeData.Subsets

        If rbtYAxesOverlap.Checked Then
            Pesgo1.PeGrid.Option.MultiAxisStyle = Enums.MultiAxisStyle.Overlap
            ' Setting the first overlap group to the subset count draws all the per-subset axes in
            ' one shared plot area.
            Pesgo1.PeGrid.OverlapMultiAxes(0) = numSubsets
        ElseIf rbtYAxesSplit.Checked Then
            Pesgo1.PeGrid.Option.MultiAxisStyle = Enums.MultiAxisStyle.MultiAxes
            ' An overlap group of 1 gives each axis its own plot area, and MultiAxesSizing lets
            ' the user drag the borders between them.
            Pesgo1.PeGrid.OverlapMultiAxes(0) = 1
            Pesgo1.PeUserInterface.Allow.MultiAxesSizing = True
        Else
            Exit Sub
        End If

        For i As Integer = 0 To numSubsets - 1
            ' One subset per axis, so subset i is drawn against axis i, which received its scale
            ' and label in CreateTimelineChart.
            Pesgo1.PeGrid.MultiAxesSubsets(i) = 1
            Pesgo1.PeGrid.WorkingAxis = i
            Pesgo1.PeGrid.WorkingAxis = 0
        Next
        ' The image is rebuilt because changes to the axis grouping do not appear until the chart
        ' is reinitialized.
        Pesgo1.PeFunction.ReinitializeResetImage()
        Pesgo1.Refresh()
    End Sub

    Private Sub rbtYAxisAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtYAxisAuto.CheckedChanged

    End Sub

    Private Sub radYAxisMinMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtYAxisMinMax.CheckedChanged

    End Sub

    Private Sub radYAxisMin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtYAxisMin.CheckedChanged

    End Sub

    Private Sub rbtYAxisMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtYAxisMax.CheckedChanged

    End Sub

    Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged

    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged

    End Sub

    Private Sub DatespanPicker1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatespanPicker1.Load
        ' The pickers start at the page's date span, which Update and the setpoint and alarm boxes
        ' rebuild from.
        Me.DatespanPicker1.dtpStartDate.Value = Me.StartDate
        Me.DatespanPicker1.dtpEndDate.Value = Me.EndDate
        'Set testIDList of the DSP
        If Not TestIDList Is Nothing AndAlso TestIDList.Count > 0 Then
            Me.DatespanPicker1.TestIDList = Me.TestIDList
        End If
        If Not FormulaIDList Is Nothing AndAlso FormulaIDList.Count > 0 Then
            Me.DatespanPicker1.FormulaIDList = Me.FormulaIDList
        End If
    End Sub

    Private Sub Pesgo1_PeDataHotSpot(ByVal sender As System.Object, ByVal e As Gigasoft.ProEssentials.EventArg.DataHotSpotEventArgs) Handles Pesgo1.PeDataHotSpot
        ' Moves the data cursor to the point that was hit; this in turn raises PeCursorMoved,
        ' which updates the labels.
        Pesgo1.PeUserInterface.Cursor.Point = e.PointIndex
    End Sub

    Private Sub ReportPage_Timeline_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting these at load raises their CheckedChanged handlers, so the first display uses
        ' split axes with summary tables shown.
        Me.rbtYAxesSplit.Checked = True
        Me.rbtYAxisAuto.Checked = True
    End Sub

    Private Sub chkShowSetpoints_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowSetpoints.CheckedChanged
        ' Every check box handler re-reads the picker dates, so a date change not yet applied with
        ' Update also takes effect here.
        StartDate = DatespanPicker1.dtpStartDate.Value
        EndDate = DatespanPicker1.dtpEndDate.Value
        CreateTimelineChart()
        Pesgo1.Refresh()
    End Sub

    Private Sub Pesgo1_PeCursorMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pesgo1.PeCursorMoved
        Try
            ' X values are read back as OLE Automation dates and turned into DateTime below, the
            ' reverse of the ToOADate call used when plotting.
            Dim varXValue As Double = Pesgo1.PeData.Xii(Pesgo1.PeUserInterface.Cursor.Subset, Pesgo1.PeUserInterface.Cursor.Point)
            Dim varYValue As Single = Pesgo1.PeData.Y(Pesgo1.PeUserInterface.Cursor.Subset, Pesgo1.PeUserInterface.Cursor.Point)
            'set the bar label chart label to xDate mmm d
            Dim dtChannelDate As DateTime = DateTime.FromOADate(varXValue)
            lblSelectedDate.Text = dtChannelDate.ToString("ddd MMM d") & " at " & dtChannelDate.ToString("h:mm tt")
            lblSelectedValue.Text = varYValue
            lblSubsetName.Text = Me.Pesgo1.PeString.SubsetLabels(Pesgo1.PeUserInterface.Cursor.Subset)
            ' The working axis is switched to the cursor's subset before YAxisLabel is read, so
            ' the unit shown is the one stored for that subset's axis.
            Pesgo1.PeGrid.WorkingAxis = Pesgo1.PeUserInterface.Cursor.Subset
            lblSelectedValue.Text &= " " & Pesgo1.PeString.YAxisLabel
            Pesgo1.PeAnnotation.Table.Working = Pesgo1.PeUserInterface.Cursor.Subset
            ' Fills the third cell of the subset's summary table with the reading under the
            ' cursor, its unit and its time.
            Pesgo1.PeAnnotation.Table.Text(0, 2) = "  " & varYValue.ToString & Pesgo1.PeString.YAxisLabel & " " & dtChannelDate.ToString("ddd, MMM d") & " " & dtChannelDate.ToString("h:mmtt")
            Pesgo1.Refresh()
        Catch ex As Exception
            ' Any failure while reading the cursor position resets the labels to "..." instead of
            ' leaving stale values.
            lblSelectedDate.Text = "..."
            lblSelectedValue.Text = "..."
            lblSubsetName.Text = "..."
        End Try
    End Sub

    Private Sub lnkHowToReadGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkHowToReadGraph.Click
        ' The help window opens without blocking the report page.
        Dim frmHowToReadRelayGraph As New Torlelio.HowToReadGraph
        frmHowToReadRelayGraph.Show()
    End Sub

    ''' <summary>
    ''' Scaling to setpoints changes the axis range computed during the build, so the whole chart is
    ''' rebuilt.
    ''' </summary>
    Private Sub chkScaleToSetpoints_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScaleToSetpoints.CheckedChanged
        StartDate = DatespanPicker1.dtpStartDate.Value
        EndDate = DatespanPicker1.dtpEndDate.Value
        CreateTimelineChart()
        Pesgo1.Refresh()
    End Sub

    ''' <summary>
    ''' Alarm lines are added only during the chart build, so switching them on or off needs a full
    ''' rebuild.
    ''' </summary>
    Private Sub chkShowAlarms_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowAlarms.CheckedChanged
        StartDate = DatespanPicker1.dtpStartDate.Value
        EndDate = DatespanPicker1.dtpEndDate.Value
        CreateTimelineChart()
        Pesgo1.Refresh()
    End Sub

    ''' <summary>
    ''' Like scaling to setpoints, scaling to alarms widens lowestValue and highestValue during the
    ''' build, so the chart is rebuilt from the picker dates.
    ''' </summary>
    Private Sub chkScaleToAlarms_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScaleToAlarms.CheckedChanged
        StartDate = DatespanPicker1.dtpStartDate.Value
        EndDate = DatespanPicker1.dtpEndDate.Value
        CreateTimelineChart()
        Pesgo1.Refresh()
    End Sub
End Class
End Namespace
