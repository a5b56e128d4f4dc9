Imports dbWrapper

Namespace Seldatix
''' <summary>
''' Reports > Open Template: lists the saved reports (tblReportGroup). Open rebuilds a report's
''' pages in a ReportViewer; Delete removes the report with its pages.
''' </summary>
Public Class OpenReportTemplate
    Inherits System.Windows.Forms.Form

    Friend WithEvents lsvReports As System.Windows.Forms.ListView
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lsvReports = New System.Windows.Forms.ListView
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lsvReports
        '
        Me.lsvReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvReports.FullRowSelect = True
        Me.lsvReports.HideSelection = False
        Me.lsvReports.Location = New System.Drawing.Point(12, 12)
        Me.lsvReports.MultiSelect = False
        Me.lsvReports.Name = "lsvReports"
        Me.lsvReports.Size = New System.Drawing.Size(376, 218)
        Me.lsvReports.View = System.Windows.Forms.View.Details
        Me.lsvReports.Columns.Add("Report", 150, HorizontalAlignment.Left)
        Me.lsvReports.Columns.Add("Notes", 220, HorizontalAlignment.Left)
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Location = New System.Drawing.Point(150, 240)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 24)
        Me.btnOpen.Text = "Open"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(231, 240)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 24)
        Me.btnDelete.Text = "Delete"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(313, 240)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 24)
        Me.btnClose.Text = "Close"
        '
        'OpenReportTemplate
        '
        Me.ClientSize = New System.Drawing.Size(400, 276)
        Me.Controls.Add(Me.lsvReports)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "OpenReportTemplate"
        Me.Text = "Open Report"
        Me.ResumeLayout(False)
    End Sub

    Private Sub OpenReportTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillReportList()
    End Sub

    ''' <summary>
    ''' One row per saved report, by name; the group ID rides in the row's Tag.
    ''' </summary>
    Private Sub FillReportList()
        ' The connection is opened and closed inside this call before the list is touched, and the
        ' query already sorts by name, so the ListView needs no sorting of its own.
        Dim db As New DataAccessOleDbStyle
        db.NewConnection()
        Dim ds As DataSet = db.QueryWithDataset("SELECT lReportGroupID, sReportGroupName, sReportGroupNotes FROM tblReportGroup ORDER BY sReportGroupName", "tReportGroup")
        db.CloseConnection()

        lsvReports.Items.Clear()
        ' With no DataSet the list stays empty after the Clear above, instead of failing on
        ' Tables(0).
        If ds Is Nothing Then Return
        For Each dtrow As DataRow In ds.Tables(0).Rows
            Dim item As New ListViewItem(dtrow("sReportGroupName").ToString)
            item.SubItems.Add(dtrow("sReportGroupNotes").ToString)
            ' The Integer stored here is read back with CInt by SelectedReportGroupID, and both
            ' Open and Delete key on it.
            item.Tag = CInt(dtrow("lReportGroupID"))
            lsvReports.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 when no row is selected; callers treat 0 or below as no report and do nothing.
    ''' </summary>
    Private Function SelectedReportGroupID() As Integer
        If lsvReports.SelectedItems.Count = 0 Then Return 0
        Return CInt(lsvReports.SelectedItems(0).Tag)
    End Function

    ''' <summary>
    ''' Opens the selected report in a new viewer, one tab per saved page.
    ''' </summary>
    Private Sub OpenSelectedReport()
        Dim ReportGroupID As Integer = SelectedReportGroupID()
        If ReportGroupID <= 0 Then Return

        ' The viewer takes this form's MDI parent so it opens in the same main window, and each
        ' page is added as a timeline in the order GetReportGroupPages returns them before the
        ' viewer is shown.
        Dim rv As New ReportViewer(ReportGroupID)
        rv.MdiParent = Me.MdiParent
        For Each page As ReportViewer.ReportPageInfo In CreateReport.GetReportGroupPages(ReportGroupID)
            rv.CreateTimeline(page.FormulaIDList, ReportGroupID, page.ReportID, page.TestIDList, page.StartDate, page.EndDate, page.MainTitle, page.SubTitle)
        Next
        rv.Show()
        ' This picker closes once the viewer is shown, so opening another report means opening
        ' this window again.
        Me.Close()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenSelectedReport()
    End Sub

    ''' <summary>
    ''' Double-click takes the same path as the Open button and uses whichever row is selected.
    ''' </summary>
    Private Sub lsvReports_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvReports.DoubleClick
        OpenSelectedReport()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim ReportGroupID As Integer = SelectedReportGroupID()
        If ReportGroupID <= 0 Then Return
        ' The prompt names the selected row's text, and only Yes deletes. The list is then
        ' refilled from the database so the removed report drops out.
        If MsgBox("Are you sure you want to delete the report """ & lsvReports.SelectedItems(0).Text & """ and all its pages?", MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.Yes Then
            ReportMaintenance.DeleteGroupEntirely(ReportGroupID)
            FillReportList()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
