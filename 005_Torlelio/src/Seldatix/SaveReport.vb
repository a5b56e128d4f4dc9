' A dialog that saves a list of report pages under a report group, either updating an existing
' group or creating a new one. Callers pass the page list and, optionally, an existing group ID.
' On load, a positive ID fills the name and notes boxes from tblReportGroup. On Save, the group is
' written first, then each page is stored against its ID, then OnReportSaved is raised and the
' form closes.
Imports dbWrapper

Namespace Seldatix
Public Class SaveReport

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' Opens the dialog for an existing group: a positive ReportGroupID makes Load fill the boxes
    ''' and Save update that group instead of inserting one.
    ''' </summary>
    Public Sub New(ByVal ReportArrayList As ArrayList, ByVal ReportGroupID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.ReportArrayList = ReportArrayList
        Me.ReportGroupID = ReportGroupID

    End Sub
    ''' <summary>
    ''' ReportGroupID stays at its default of 0, so Save inserts a new group.
    ''' </summary>
    Public Sub New(ByVal ReportArrayList As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.ReportArrayList = ReportArrayList
    End Sub

#Region "Private Variables"

    Private intReportGroupID As Integer
    Private arlReportArrayList As ArrayList

#End Region

#Region "Public Properties"


    Public Property ReportGroupID() As Integer
        Get
            Return intReportGroupID
        End Get
        Set(ByVal Value As Integer)
            intReportGroupID = Value
        End Set
    End Property
    Public Property ReportArrayList() As ArrayList
        Get
            Return arlReportArrayList
        End Get
        Set(ByVal Value As ArrayList)
            arlReportArrayList = Value
        End Set
    End Property

#End Region

#Region "Events"

    Public Event OnReportSaved()

#End Region

#Region "Private Methods"

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The group is written from the name and notes boxes before any page, because the pages
        ' are stored against a positive group ID.
        If ReportGroupID > 0 Then
            ReportMaintenance.UpdateReportGroup(ReportGroupID, txtReportName.Text, txtReportNotes.Text)
        Else
            ReportGroupID = ReportMaintenance.InsertReportGroup(txtReportName.Text, txtReportNotes.Text)
            ' No group was made (no name given): nothing is saved and the dialog stays open.
            If ReportGroupID <= 0 Then Return
        End If
        ' A Nothing or empty list saves only the group.
        If Not ReportArrayList Is Nothing Then
            For intreport As Integer = 0 To ReportArrayList.Count - 1
                Dim ReportInfo As ReportViewer.ReportPageInfo = CType(ReportArrayList(intreport), ReportViewer.ReportPageInfo)
                ReportMaintenance.InsertPageInfo(ReportInfo, ReportGroupID)
                ' The list keeps the page's ID as stored, which the viewer takes on.
                ReportArrayList(intreport) = ReportInfo
            Next
        End If

        ' Listeners run before the form closes, while ReportGroupID holds the stored group's ID.
        RaiseEvent OnReportSaved()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns the empty string when no row matches; if several rows match, the last one read wins.
    ''' </summary>
    Private Function GetReportGroupName(ByVal ReportGroupID As Integer) As String
        Dim ReportGroupName As String = String.Empty
        Dim dr As DataRow
        'dataset
        Dim ds As DataSet
        'query
        Dim strSQL As String
        strSQL = "SELECT sReportGroupName"
        strSQL = strSQL & " FROM tblReportGroup"
        ' ReportGroupID is an Integer, so only digits are added to the WHERE clause.
        strSQL = strSQL & " WHERE lReportGroupID = " & ReportGroupID
        ' open a connection
        Dim dbConnection As New DataAccessOleDbStyle
        dbConnection.NewConnection()
        ds = dbConnection.QueryWithDataset(strSQL, "table")
        ' Closing here is fine because the DataSet already holds the rows read below.
        dbConnection.CloseConnection()
        ' retrieve results
        For Each dr In ds.Tables(0).Rows
            ReportGroupName = dr("sReportGroupName")
        Next

        Return ReportGroupName
    End Function

    ''' <summary>
    ''' Same query and row handling as GetReportGroupName, reading the notes column instead.
    ''' </summary>
    Private Function GetReportGroupNote(ByVal ReportGroupID As Integer) As String
        Dim ReportGroupNote As String = String.Empty
        Dim dr As DataRow
        'dataset
        Dim ds As DataSet
        'query
        Dim strSQL As String
        strSQL = "SELECT sReportGroupNotes"
        strSQL = strSQL & " FROM tblReportGroup"
        strSQL = strSQL & " WHERE lReportGroupID = " & ReportGroupID
        ' open a connection
        Dim dbConnection As New DataAccessOleDbStyle
        dbConnection.NewConnection()
        ds = dbConnection.QueryWithDataset(strSQL, "table")
        dbConnection.CloseConnection()
        ' retrieve results
        For Each dr In ds.Tables(0).Rows
            ReportGroupNote = dr("sReportGroupNotes")
        Next

        Return ReportGroupNote
    End Function

    Private Sub SaveReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a stored group is read back; a new group keeps the boxes as the designer set them.
        If Me.ReportGroupID > 0 Then
            txtReportName.Text = GetReportGroupName(Me.ReportGroupID)
            txtReportNotes.Text = GetReportGroupNote(Me.ReportGroupID)
        End If
    End Sub

#End Region


End Class
End Namespace
