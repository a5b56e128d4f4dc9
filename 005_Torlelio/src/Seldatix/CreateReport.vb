' Reads report page settings from the database and builds an ArrayList of page objects for one
' report group, ordered by page number. GetReportGroupPages runs the main query. For each page row
' it calls CreateTestIDArrayList and CreateFormulaIDArrayList, which each open their own
' connection, to get the linked test and formula IDs. The stored start and end dates are used only
' for the length of the span. The span is shifted so that it always ends at the current time.
Imports System.Data.OleDb
Imports dbWrapper
Imports Torlelio.Seldatix.ReportViewer
Namespace Seldatix
Public Class CreateReport

    ''' <summary>
    ''' The ID and list kept by an instance; the Shared query methods below do not read them.
    ''' </summary>
    Private intReportGroupID As Integer
    Private arlReportGroupArrayList As ArrayList


    Public Sub New()
    End Sub

    Public Property ReportGroupID() As Integer
        Get
            Return intReportGroupID
        End Get
        Set(ByVal Value As Integer)
            intReportGroupID = Value
        End Set
    End Property

    Public Property ReportGroupArrayList() As ArrayList
        Get
            Return arlReportGroupArrayList
        End Get
        Set(ByVal Value As ArrayList)
            arlReportGroupArrayList = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty list when the query gives back no DataSet. Columns that are DBNull leave
    ''' the matching property as it was, apart from the two dates, which fall back to defaults.
    ''' </summary>
    Public Shared Function GetReportGroupPages(ByVal ReportGroupID As Integer) As ArrayList
        Dim daso1 As DataAccessOleDbStyle
        Dim currentRow As DataRow
        Dim ds As DataSet
        Dim arr As New ArrayList
        daso1 = New DataAccessOleDbStyle
        Dim reportPage As New ReportPageInfo
        Dim sSql As String = "SELECT * FROM tblReport"
        sSql &= " WHERE lReportGroupID = " & _
                  ReportGroupID
        ' lPageNumber order is important
        sSql &= " ORDER BY lPageNumber"
        daso1.NewConnection()

        ds = daso1.QueryWithDataset(sSql, "tReport")
        daso1.CloseConnection()
        If ds Is Nothing Then Return arr

        For Each currentRow In ds.Tables("tReport").Rows
            If Not IsDBNull(currentRow("lDateSpanID")) Then
                reportPage.DateSpanID = CType _
                    (currentRow("lDateSpanID"), Integer)
            End If

            If Not IsDBNull(currentRow("sMainTitle")) Then
                reportPage.MainTitle = CType _
                    (currentRow("sMainTitle"), String)
            End If

            If Not IsDBNull(currentRow("sMultiYAxes")) Then
                reportPage.MultiYAxes = CType _
                    (currentRow("sMultiYAxes"), String)
            End If

            If Not IsDBNull(currentRow("sSubTitle")) Then
                reportPage.SubTitle = CType _
                    (currentRow("sSubTitle"), String)
            End If

            If Not IsDBNull(currentRow("sYAxesRangeSelect")) Then
                reportPage.YAxesRangeSelect = CType _
                    (currentRow("sYAxesRangeSelect"), String)
            End If

            If Not IsDBNull(currentRow("lPageNumber")) Then
                reportPage.PageNumber = CType _
                    (currentRow("lPageNumber"), Integer)
            End If

            If Not IsDBNull(currentRow("lReportID")) Then
                reportPage.ReportID = CType _
                    (currentRow("lReportID"), Integer)
            End If

            ' The integer column is cast straight to the ReportPageType enum.
            If Not IsDBNull(currentRow("lReportTypeID")) Then
                reportPage.ReportTypeID = CType _
                    (currentRow("lReportTypeID"), ReportPageType)
            End If

            ' lReportID drives two more queries per row, so each page costs three database round
            ' trips in all.
            If Not IsDBNull(currentRow("lReportID")) Then
                reportPage.TestIDList = CreateTestIDArrayList _
                    (CType(currentRow("lReportID"), Integer))
            End If

            If Not IsDBNull(currentRow("lReportID")) Then
                reportPage.FormulaIDList = CreateFormulaIDArrayList _
                    (CType(currentRow("lReportID"), Integer))
            End If

            If Not IsDBNull(currentRow("lYAxesRangeMax")) Then
                reportPage.YAxesRangeMax = CType _
                    (currentRow("lYAxesRangeMax"), Decimal)
            End If

            If Not IsDBNull(currentRow("lYAxesRangeMin")) Then
                reportPage.YAxesRangeMin = CType _
                    (currentRow("lYAxesRangeMin"), Decimal)
            End If

            ' A missing start date falls back to one year before now, and a missing end date falls
            ' back to now.
            If Not IsDBNull(currentRow("dtStartDate")) Then
                reportPage.StartDate = CType _
                (currentRow("dtStartDate"), Date)
            Else
                reportPage.StartDate = Date.Now.AddYears(-1)
            End If

            If Not IsDBNull(currentRow("dtEndDate")) Then
                reportPage.EndDate = CType _
                  (currentRow("dtEndDate"), Date)
            Else
                reportPage.EndDate = Date.Now
            End If

            ' Keeps only the length of the stored span and moves it to end now. For example, a
            ' stored range 30 days long gives StartDate = now minus 30 days and EndDate = now. If
            ' both dates are null, the span is about one year.
            Dim now As DateTime = DateTime.Now
            Dim ts As TimeSpan = GetTimespan(reportPage.StartDate, reportPage.EndDate)

            reportPage.StartDate = now - ts
            reportPage.EndDate = now

            arr.Add(reportPage)
        Next currentRow
        Return arr
    End Function

    ''' <summary>
    ''' Returns a negative TimeSpan when endDate comes before startDate. In that case the rebased
    ''' StartDate lands after now.
    ''' </summary>
    Private Shared Function GetTimespan(ByVal startDate As DateTime, ByVal endDate As DateTime) As TimeSpan
        Return (endDate - startDate)
    End Function


    ''' <summary>
    ''' Gathers the raw lTestID values of one report as objects, in the order the query returns
    ''' them. It gives an empty list when the query gives back no DataSet.
    ''' </summary>
    Public Shared Function CreateTestIDArrayList(ByVal ReportID As Integer) As ArrayList
        Dim currentRow As DataRow
        Dim ds As DataSet
        Dim arr As New ArrayList
        Dim sSql As String
        sSql = "SELECT lTestID"
        sSql &= " FROM tblReportTest"
        sSql &= " WHERE lReportID = " & _
            ReportID
        Dim daso1 As New DataAccessOleDbStyle
        daso1.NewConnection()

        ds = daso1.QueryWithDataset(sSql, "tTests")
        daso1.CloseConnection()
        daso1 = Nothing
        If Not ds Is Nothing Then
            For Each currentRow In ds.Tables("tTests").Rows
                arr.Add(currentRow("lTestID"))
            Next currentRow
        End If
        Return arr
    End Function

    ''' <summary>
    ''' Same pattern as CreateTestIDArrayList, but it reads lFormulaID from tblReportFormula. An
    ''' empty list comes back when there is no DataSet.
    ''' </summary>
    Public Shared Function CreateFormulaIDArrayList(ByVal ReportID As Integer) As ArrayList
        Dim currentRow As DataRow
        Dim ds As DataSet
        Dim arr As New ArrayList
        Dim sSql As String = "SELECT lFormulaID"
        sSql &= " FROM tblReportFormula"
        sSql &= " WHERE lReportID = " & _
        ReportID
        Dim daso1 As New DataAccessOleDbStyle
        daso1.NewConnection()
        ds = daso1.QueryWithDataset(sSql, "tFormulas")
        daso1.CloseConnection()
        daso1 = Nothing
        If Not ds Is Nothing Then
            For Each currentRow In ds.Tables("tFormulas").Rows
                arr.Add(currentRow("lFormulaID"))
            Next currentRow
        End If
        Return arr
    End Function

End Class
End Namespace
