' Hosts a tabbed set of report pages, each tab holding one timeline page control, and handles
' adding, editing, deleting, saving, printing and exporting those pages. The CreateTimeline
' overloads build a page control and either add a new tab or refill an existing one. The private
' Get* helpers read page settings back from whichever control sits in a tab. StructurizeReport
' packs those settings into a list of ReportPageInfo values for the save dialogs, and TakeSavedIDs
' then writes the stored IDs back onto the tabs. The IsDirty flag connects deletion, saving and
' the close prompt.
Imports System.ComponentModel

Namespace Seldatix
Public Class ReportViewer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Stores the group ID before the form loads, so that ReportViewer_Load can look up the group
    ''' name for the title when the ID is above zero.
    ''' </summary>
    Public Sub New(ByVal ReportGroupID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.ReportGroupID = ReportGroupID

    End Sub

#Region " Properties "


    ''' <summary>
    ''' Zero means the report has no stored group yet. The Load handler and the Save path both rely
    ''' on this.
    ''' </summary>
    Private intReportGroupID As Integer
    ''' <summary>
    ''' Set after a page is deleted and cleared by ReportSaved. OnClosing reads it to decide whether
    ''' to prompt for a save.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Return bIsDirty
        End Get
        Set(ByVal Value As Boolean)
            bIsDirty = Value
        End Set
    End Property
    Private bIsDirty As Boolean


    Public Property ReportGroupID() As Integer
        Get
            Return intReportGroupID
        End Get
        Set(ByVal Value As Integer)
            intReportGroupID = Value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Adds an empty tab first, then builds the timeline inside it and selects it as the last tab.
    ''' </summary>
    Public Sub CreateTimeline(ByVal TestIDList As ArrayList, ByVal StartDate As Date, ByVal EndDate As Date)
        Dim tpReportPage As TabPage = Me.NewTabPage()
        Dim rpReportPage As New ReportPage_Timeline(TestIDList, StartDate, EndDate)

        tpReportPage.Controls.Add(rpReportPage)
        tcReportPages.SelectedIndex = (tcReportPages.TabCount - 1)
    End Sub
    ''' <summary>
    ''' Builds the page before creating any tab, so a page whose IsEmpty is True leaves no blank tab
    ''' behind. This is the only overload that checks IsEmpty.
    ''' </summary>
    Public Sub CreateTimeline(ByVal FormulaIDList As ArrayList, ByVal TestIDList As ArrayList, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        Dim rpReportPage As New ReportPage_Timeline(FormulaIDList, TestIDList, StartDate, EndDate, PageMainTitle, PageSubTitle)

        If (Not rpReportPage.IsEmpty) Then
            Dim tpReportPage As TabPage = Me.NewTabPage()
            tpReportPage.Controls.Add(rpReportPage)
            tcReportPages.SelectedIndex = (tcReportPages.TabCount - 1)
        End If
    End Sub
    ''' <summary>
    ''' Like the overload above, but passes the stored group ID on to the page and skips the IsEmpty
    ''' check.
    ''' </summary>
    Public Sub CreateTimeline(ByVal ReportGroupID As Integer, ByVal FormulaIDList As ArrayList, ByVal TestIDList As ArrayList, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        Dim tpReportPage As TabPage = Me.NewTabPage()
        Dim rpReportPage As New ReportPage_Timeline(ReportGroupID, FormulaIDList, TestIDList, StartDate, EndDate, PageMainTitle, PageSubTitle)

        tpReportPage.Controls.Add(rpReportPage)
        tcReportPages.SelectedIndex = (tcReportPages.TabCount - 1)
    End Sub
    ''' <summary>
    ''' Carries both the group and the page ID, as when loading a saved page. Unlike the other
    ''' adding overloads it does not change the selected tab.
    ''' </summary>
    Public Sub CreateTimeline(ByVal FormulaIDList As ArrayList, ByVal ReportGroupID As Integer, ByVal ReportPageID As Integer, ByVal TestIDList As ArrayList, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        Dim tpReportPage As TabPage = Me.NewTabPage()
        Dim rpReportPage As New ReportPage_Timeline(ReportGroupID, ReportPageID, FormulaIDList, TestIDList, StartDate, EndDate, PageMainTitle, PageSubTitle)

        tpReportPage.Controls.Add(rpReportPage)
    End Sub
    ''' <summary>
    ''' This overload replaces the content of an existing tab rather than adding a new one. The new
    ''' page keeps the group and page ID of the one it replaces.
    ''' </summary>
    Public Sub CreateTimeline(ByVal FormulaIDList As ArrayList, ByVal ReportPage As TabPage, ByVal TestIDList As ArrayList, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PageMainTitle As String, ByVal PageSubTitle As String)
        ' The old page ID must be read before Controls.Clear removes the control that holds it;
        ' after the clear, GetReportPageID would find no control and return 0.
        Dim rpReportPage As New ReportPage_Timeline(Me.ReportGroupID, GetReportPageID(ReportPage), FormulaIDList, TestIDList, StartDate, EndDate, PageMainTitle, PageSubTitle)

        ReportPage.Controls.Clear()
        ReportPage.Controls.Add(rpReportPage)
    End Sub
#End Region

#Region " Widget Methods "
    ''' <summary>
    ''' The tab is added before its caption is set, so TabCount already includes it. The third tab
    ''' added becomes "Page 3".
    ''' </summary>
    Private Function NewTabPage() As TabPage
        Dim tpReportPage As New TabPage
        Dim cmContextMenu As New ContextMenu

        tcReportPages.TabPages.Add(tpReportPage)
        tpReportPage.Text = "Page " & tcReportPages.TabCount

        Return tpReportPage
    End Function
    Private Sub mnuNewPage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' The setup dialog gets this viewer and the tab, so it can rebuild the page through the
    ''' tab-replacing CreateTimeline overload. It opens modally.
    ''' </summary>
    Private Sub EditPage(ByVal ReportPage As TabPage)
        Dim TestIDList As ArrayList = GetTestIDList(ReportPage)
        Dim FormulaIDList As ArrayList = GetFormulaIDList(ReportPage)
        Dim frmReportSetup As New ReportSetup(FormulaIDList, Me, ReportPage, TestIDList)

        frmReportSetup.ShowDialog()
    End Sub
    ''' <summary>
    ''' Every control in the tab is read through late binding, and the last control's list wins. An
    ''' empty tab returns a new empty list. A control without a TestIDList member raises at run
    ''' time.
    ''' </summary>
    Private Function GetTestIDList(ByVal ReportPage As TabPage) As ArrayList
        Dim TestIDList As New ArrayList
        For Each oControl As Object In ReportPage.Controls
            TestIDList = oControl.TestIDList
        Next

        Return TestIDList
    End Function
    Private Function GetFormulaIDList(ByVal ReportPage As TabPage) As ArrayList
        Dim FormulaIDList As New ArrayList
        For Each oControl As Object In ReportPage.Controls
            FormulaIDList = oControl.FormulaIDList
        Next

        Return FormulaIDList
    End Function
    ''' <summary>
    ''' Same last-control-wins pattern as GetTestIDList. It returns String.Empty when the tab has no
    ''' controls.
    ''' </summary>
    Private Function GetMainTitle(ByVal ReportPage As TabPage) As String
        Dim sMainTitle As String = String.Empty
        For Each oControl As Object In ReportPage.Controls
            sMainTitle = oControl.PageMainTitle
        Next

        Return sMainTitle
    End Function
    Private Function GetSubTitle(ByVal ReportPage As TabPage) As String
        Dim sSubTitle As String = String.Empty
        For Each oControl As Object In ReportPage.Controls
            sSubTitle = oControl.PageSubTitle
        Next

        Return sSubTitle
    End Function
    ''' <summary>
    ''' With no control in the tab, this returns the default Date value.
    ''' </summary>
    Private Function GetStartDate(ByVal ReportPage As TabPage) As Date
        Dim dStartDate As Date
        For Each oControl As Object In ReportPage.Controls
            dStartDate = oControl.StartDate
        Next

        Return dStartDate
    End Function
    Private Function GetEndDate(ByVal ReportPage As TabPage) As Date
        Dim dEndDate As Date
        For Each oControl As Object In ReportPage.Controls
            dEndDate = oControl.EndDate
        Next

        Return dEndDate
    End Function
    Private Function GetDateSpan(ByVal ReportPage As TabPage) As Integer
        Dim intDateSpan As Integer
        For Each oControl As Object In ReportPage.Controls
            intDateSpan = oControl.DateSpan
        Next

        Return intDateSpan
    End Function
    ''' <summary>
    ''' The enum value is returned as its Integer value, 1 for a timeline.
    ''' </summary>
    Private Function GetReportType(ByVal ReportPage As TabPage) As Integer
        Dim iReportType As ReportPageType
        For Each oControl As Object In ReportPage.Controls
            iReportType = oControl.ReportType
        Next

        Return iReportType
    End Function
    ''' <summary>
    ''' Returns 0 for a tab with no control. The rest of the class treats 0 as a page that has never
    ''' been stored.
    ''' </summary>
    Private Function GetReportPageID(ByVal ReportPage As TabPage) As Integer
        Dim iReportPageID As Integer
        For Each oControl As Object In ReportPage.Controls
            iReportPageID = oControl.ReportPageID
        Next

        Return iReportPageID
    End Function
    ''' <summary>
    ''' Only controls whose ReportType is the timeline type are read; otherwise the empty default is
    ''' returned.
    ''' </summary>
    Private Function GetMultiYAxesSelection(ByVal ReportPage As TabPage) As String
        Dim sMultiYAxes As String = String.Empty
        For Each oControl As Object In ReportPage.Controls
            If oControl.ReportType.Equals(ReportPageType.ReportPage_Timeline) Then
                sMultiYAxes = oControl.MultiYAxes
            End If
        Next

        Return sMultiYAxes
    End Function
    ''' <summary>
    ''' The value is read into a Decimal and converted to Single on return. StructurizeReport then
    ''' widens it back into the Decimal field.
    ''' </summary>
    Private Function GetYAxesRangeMin(ByVal ReportPage As TabPage) As Single
        Dim sRange As Decimal

        For Each oControl As Object In ReportPage.Controls
            If oControl.ReportType.Equals(ReportPageType.ReportPage_Timeline) Then
                sRange = oControl.YAxesRangeMin
            End If
        Next

        Return Convert.ToSingle(sRange)
    End Function
    Private Function GetYAxesRangeMax(ByVal ReportPage As TabPage) As Decimal
        Dim dRange As Decimal

        For Each oControl As Object In ReportPage.Controls
            If oControl.ReportType.Equals(ReportPageType.ReportPage_Timeline) Then
                dRange = oControl.YAxesRangeMax
            End If
        Next

        Return dRange
    End Function
    ''' <summary>
    ''' Defaults to "auto" when no timeline control is found in the tab.
    ''' </summary>
    Private Function GetYAxesRangeSelection(ByVal ReportPage As TabPage) As String
        Dim sRangeSelection As String = "auto"

        For Each oControl As Object In ReportPage.Controls
            If oControl.ReportType.Equals(ReportPageType.ReportPage_Timeline) Then
                sRangeSelection = oControl.YAxesRangeSelection
            End If
        Next

        Return sRangeSelection
    End Function
#End Region

#Region " Menu Methods "


    Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Passing the current group ID lets the dialog store the report under its existing group. Both
    ''' handlers run when the dialog raises OnReportSaved: the first clears IsDirty, and the lambda
    ''' copies the saved IDs back onto the tabs.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Dim al As ArrayList = StructurizeReport(False)
        Dim dlg As New SaveReport(al, Me.ReportGroupID)

        AddHandler dlg.OnReportSaved, New SaveReport.OnReportSavedEventHandler(AddressOf ReportSaved)
        AddHandler dlg.OnReportSaved, Sub() TakeSavedIDs(dlg.ReportGroupID, al)

        dlg.ShowDialog()
    End Sub

    Private Sub ReportSaved()
        Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' After a save, the viewer and its pages take the IDs they were stored under, so the next
    ''' Save updates them instead of inserting the report again.
    ''' </summary>
    Private Sub TakeSavedIDs(ByVal ReportGroupID As Integer, ByVal ReportPageList As ArrayList)
        ' Position i in the list is paired with tab i. This holds because StructurizeReport adds
        ' one entry per tab in TabPages order.
        Me.ReportGroupID = ReportGroupID
        For i As Integer = 0 To ReportPageList.Count - 1
            For Each oControl As Object In tcReportPages.TabPages(i).Controls
                oControl.ReportGroupID = ReportGroupID
                ' The list holds boxed ReportPageInfo values, so the CType unboxes a copy to read
                ' ReportID.
                oControl.ReportPageID = CType(ReportPageList(i), ReportPageInfo).ReportID
            Next
        Next
        ' Reloads the title from the database, now that the group ID is known.
        Me.SetFormTitle(ReportGroupID)
    End Sub

    ''' <summary>
    ''' Unlike Save, no group ID is passed and every page ID is zeroed. The pages are therefore
    ''' stored as a new report, and TakeSavedIDs moves the viewer onto the new IDs.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim al As ArrayList = StructurizeReport(True)    ' Pass True for SaveAs... method
        Dim dlg As New SaveReport(al)

        AddHandler dlg.OnReportSaved, New SaveReport.OnReportSavedEventHandler(AddressOf ReportSaved)
        AddHandler dlg.OnReportSaved, Sub() TakeSavedIDs(dlg.ReportGroupID, al)

        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' One ReportPageInfo variable is reused for every tab. It is a Structure, so each
    ''' ArrayList.Add boxes a separate copy, and later tabs do not overwrite earlier entries.
    ''' </summary>
    Private Function StructurizeReport(ByVal newReport As Boolean) As ArrayList
        Try
            Dim ReportPageList As New ArrayList
            Dim ReportPageInfo As New ReportPageInfo
            ' The page number starts at 0, so the first tab is stored as page 0 even though its
            ' caption reads "Page 1".
            Dim pageNum As Integer

            For Each rp As TabPage In tcReportPages.TabPages
                ReportPageInfo.TestIDList = Me.GetTestIDList(rp)
                ReportPageInfo.EndDate = Me.GetEndDate(rp)
                ReportPageInfo.MainTitle = Me.GetMainTitle(rp)
                ReportPageInfo.MultiYAxes = Me.GetMultiYAxesSelection(rp)
                ReportPageInfo.PageNumber = pageNum
                ReportPageInfo.ReportTypeID = Me.GetReportType(rp)
                ReportPageInfo.StartDate = Me.GetStartDate(rp)
                ReportPageInfo.SubTitle = Me.GetSubTitle(rp)
                ReportPageInfo.YAxesRangeMax = Me.GetYAxesRangeMax(rp)

                ReportPageInfo.YAxesRangeMin = Me.GetYAxesRangeMin(rp)
                ReportPageInfo.YAxesRangeSelect = Me.GetYAxesRangeSelection(rp)
                ' When newReport is True, ReportID is forced to 0, so every page counts as
                ' unsaved. Otherwise each page keeps the ID its control holds.
                If newReport = True Then
                    ReportPageInfo.ReportID = 0
                Else
                    ReportPageInfo.ReportID = Me.GetReportPageID(rp)
                End If
                ReportPageInfo.FormulaIDList = Me.GetFormulaIDList(rp)

                pageNum += 1
                ReportPageList.Add(ReportPageInfo)
            Next

            Return ReportPageList
        Catch ex As Exception
            ' On any error the user sees the exception text and the caller receives Nothing
            ' instead of a partial list.
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The caption is set once for each row returned. If no group row matches, the form's existing
    ''' Text stays as it is.
    ''' </summary>
    Public Sub SetFormTitle(ByVal ReportGroupID As Integer)
        Dim dao As New dbWrapper.DataAccessOleDbStyle
        Dim cmdSQL As String = "SELECT sReportGroupName"
        Dim dsDataset As DataSet

        cmdSQL &= " FROM tblReportGroup"
        cmdSQL &= " WHERE lReportGroupID = " & ReportGroupID

        ' The connection is opened just for this query and closed before the rows are read; the
        ' rows come from the DataSet, not from the open connection.
        dao.NewConnection()
        dsDataset = dao.QueryWithDataset(cmdSQL, "table")
        dao.CloseConnection()
        dao = Nothing

        For Each drRow As DataRow In dsDataset.Tables(0).Rows
            Me.Text = "Report: " & drRow("sReportGroupName")
        Next

        dsDataset.Dispose()
    End Sub

    ''' <summary>
    ''' A viewer built with the parameterless constructor keeps ReportGroupID at 0 and skips the
    ''' database lookup.
    ''' </summary>
    Private Sub ReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.ReportGroupID > 0 Then
            Me.SetFormTitle(Me.ReportGroupID)
        End If
    End Sub

    ''' <summary>
    ''' Renames the tabs in their current order starting at 1. This closes the gaps left after a tab
    ''' is removed, so removing "Page 2" of three turns "Page 3" into "Page 2".
    ''' </summary>
    Public Sub RefreshPageNumbers()
        Dim pageNUM As Integer = 1

        For Each rp As TabPage In tcReportPages.TabPages
            rp.Text = "Page " & pageNUM
            pageNUM += 1
        Next
    End Sub

    Private Sub menuItemReportsInsertPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemReportsInsertPage.Click
        ' The single-argument dialog receives only this viewer, so any page it creates comes
        ' through one of the tab-adding CreateTimeline overloads.
        Dim frmReportSetup As New ReportSetup(Me)

        frmReportSetup.ShowDialog()
    End Sub


    Private Sub menuItemReportsEditPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemReportsEditPage.Click
        ' EditPage works on the tab that is selected at the time of the click; with no tab there is none.
        If tcReportPages.SelectedIndex < 0 Then Return
        EditPage(tcReportPages.TabPages(tcReportPages.SelectedIndex))
    End Sub

    Private Sub menuItemReportsDeletePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemReportsDeletePage.Click
        Dim iReply As MsgBoxResult
        iReply = MsgBox("Are you sure you want to delete this report page?", vbYesNo, "Confirm Delete")
        If iReply = MsgBoxResult.Yes Then
            ' Deletion is refused silently when only one tab is left, so the viewer always keeps
            ' at least one page.
            If (tcReportPages.TabPages.Count > 1) Then
                Try
                    Dim ReportPageID As Integer

                    Dim TabPageToRemove As TabPage = tcReportPages.SelectedTab

                    For Each oControl As Object In TabPageToRemove.Controls
                        ReportPageID = oControl.ReportPageID
                    Next

                    ' A page ID above zero means the page was stored, so its stored data is
                    ' deleted at once, before the tab is removed and independently of any later
                    ' save.
                    If ReportPageID > 0 Then
                        ReportMaintenance.DeleteEntireReportPage(ReportPageID)
                    End If
                    tcReportPages.TabPages.Remove(TabPageToRemove)

                    RefreshPageNumbers()
                    ' Marks the report as changed so closing asks about saving.
                    bIsDirty = True
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Only a dirty report prompts. A clean one closes through the base handler right away.
        If bIsDirty Then
            Dim dlgResult As System.Windows.Forms.DialogResult
            dlgResult = MsgBox("Do you want to save the changes to this report?", MsgBoxStyle.YesNoCancel, "Save Changes")
            ' After the save dialog closes, the form goes on closing only if the report was saved.
            ' Cancel keeps it open too.
            If dlgResult = DialogResult.Yes Then
                mnuSave_Click(Me, EventArgs.Empty)
                e.Cancel = bIsDirty
                MyBase.OnClosing(e)
            ElseIf dlgResult = DialogResult.No Then
                MyBase.OnClosing(e)
            Else
                e.Cancel = True
            End If
        Else
            MyBase.OnClosing(e)
        End If
    End Sub

    ''' <summary>
    ''' The file dialog runs before the try block, so cancelling it returns without touching any
    ''' page.
    ''' </summary>
    Private Sub mnuSaveBinary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveBinary.Click
        Me.SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Me.SaveFileDialog1.DefaultExt = "txb"
        Me.SaveFileDialog1.Filter = "Seldatix Binary Report (*.txb)|*.txb"
        Dim dlgResult As DialogResult = Me.SaveFileDialog1.ShowDialog()
        Me.SaveFileDialog1.RestoreDirectory = True
        If dlgResult <> DialogResult.OK Then Return

        Try
            Dim tabPage As TabPage = tcReportPages.SelectedTab
            ' The search looks only at the selected tab and goes one level deep: timeline page
            ' controls, then their direct Pesgo chart children.
            For Each oControl As System.Windows.Forms.Control In tabPage.Controls
                If oControl.GetType Is GetType(ReportPage_Timeline) Then
                    For Each oPlotControl As System.Windows.Forms.Control In oControl.Controls
                        If oPlotControl.GetType Is GetType(Gigasoft.ProEssentials.Pesgo) Then
                            Dim Pesgo As Gigasoft.ProEssentials.Pesgo = oPlotControl

                            Pesgo.PeFunction.SaveObjectToFile(Me.SaveFileDialog1.FileName)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Any failure, including having no selected tab, ends with a general message instead
            ' of the exception details.
            MsgBox("An error occurred in trying to save the report to binary format.", MsgBoxStyle.OkOnly, "Seldatix Binary Report")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same selected-tab and chart search as the binary save, but opens the chart's print
    ''' dialog.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Try
            Dim tabPage As TabPage = tcReportPages.SelectedTab
            For Each oControl As System.Windows.Forms.Control In tabPage.Controls
                If oControl.GetType Is GetType(ReportPage_Timeline) Then
                    For Each oPlotControl As System.Windows.Forms.Control In oControl.Controls
                        If oPlotControl.GetType Is GetType(Gigasoft.ProEssentials.Pesgo) Then
                            Dim pesgo As Gigasoft.ProEssentials.Pesgo = oPlotControl

                            pesgo.PeFunction.Dialog.Print(True, 100, 100)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("An error occurred in trying to open the Print Dialog", MsgBoxStyle.OkOnly, "Print Report")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same chart search again, opening the chart's own export dialog for the selected
    ''' tab.
    ''' </summary>
    Private Sub mnuExportReportData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportReportData.Click
        Try
            Dim tabPage As TabPage = tcReportPages.SelectedTab
            For Each oControl As System.Windows.Forms.Control In tabPage.Controls
                If oControl.GetType Is GetType(ReportPage_Timeline) Then
                    For Each oPlotControl As System.Windows.Forms.Control In oControl.Controls
                        If oPlotControl.GetType Is GetType(Gigasoft.ProEssentials.Pesgo) Then
                            Dim Pesgo As Gigasoft.ProEssentials.Pesgo = oPlotControl

                            Pesgo.PeFunction.Dialog.Export()
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("An error occurred in trying to open the Export Dialog", MsgBoxStyle.OkOnly, "Export Report Data")
            Return
        End Try
    End Sub

#End Region

#Region " Enums "
    ''' <summary>
    ''' ReportPageType has one value, 1. The Get* helpers compare each control's ReportType against
    ''' it to decide which controls to read.
    ''' </summary>
    Public Enum ReportPageType
        ReportPage_Timeline = 1
    End Enum
#End Region

#Region " Structures "
    ''' <summary>
    ''' Holds one tab's settings for the save dialogs. StructurizeReport fills each field from the
    ''' Get* helpers, and TakeSavedIDs reads ReportID back after a save.
    ''' </summary>
    Public Structure ReportPageInfo
        Public FormulaIDList As ArrayList
        Public TestIDList As ArrayList
        ''' <summary>
        ''' Zero means the page is not yet stored. A positive value names an existing stored page.
        ''' </summary>
        Public ReportID As Integer
        Public DateSpanID As Integer
        Public MainTitle As String
        Public SubTitle As String
        Public ReportTypeID As ReportPageType
        Public StartDate As Date
        Public EndDate As Date
        ''' <summary>
        ''' Zero-based, unlike the one-based tab captions.
        ''' </summary>
        Public PageNumber As Integer
        Public MultiYAxes As String
        Public YAxesRangeSelect As String
        Public YAxesRangeMin As Decimal
        Public YAxesRangeMax As Decimal
    End Structure

#End Region

End Class
End Namespace
