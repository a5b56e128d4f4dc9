Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports dbWrapper
Imports Gigasoft.ProEssentials
Imports Seldatix.TestSupport
Imports Torlelio.Seldatix

''' <summary>
''' The report jobs (005, with 002's formula editor) as the program runs them: Report Setup makes a
''' viewer with timeline pages from the database's readings, the viewer saves and reopens its
''' report, and a page goes to a .txb file and back.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Day 1 of the readings: each test reads every two hours from its midnight.
    ''' </summary>
    Private Shared ReadOnly Day1 As New Date(2024, 3, 1)
    ''' <summary>
    ''' Tests are inserted without IDs and found by these values, so the code relies on them being
    ''' numbered 1 and 2 in insert order.
    ''' </summary>
    Private Const PhTestID As Integer = 1
    Private Const BleedTestID As Integer = 2

    Public Sub New()
        ' As Seldatix's Main does: the code writes dates into its SQL in this culture.
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US")
        ' The UI culture is set to match as well.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("en-US")
        ' Each test class instance starts from a fresh database, holding one system, one
        ' controller and the two tests.
        TestDatabase.Create()
        Execute("INSERT INTO tblSystem (sSystemName, bActive, bDeleted) VALUES ('North', yes, no)",
                "INSERT INTO tblController (lSystemID, lControllerTypeID, sControllerName, bActive, bDeleted, bMetricUnits) VALUES (1, 3, 'Tower', yes, no, no)",
                "INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, lTypeID, lTimePeriod, bActive, bDeleted, lHighAlarm, lLowAlarm) VALUES (1, 'pH', '1', 'pH', 4, 7200, yes, no, 9, 6)",
                "INSERT INTO tblTest (lControllerID, sTestName, sChannel, sUOM, lTypeID, lTimePeriod, bActive, bDeleted) VALUES (1, 'Bleed', 'A', '', 3, 7200, yes, no)")
        ' pH every two hours on day 1, and one reading before and one after it.
        For i As Integer = 0 To 11
            ' For i from 0 to 11, readings fall at 00:00 to 22:00; pH runs 7.0, 7.1 up to 8.1, and
            ' Bleed cycles 0, 60, 120.
            Reading(PhTestID, Day1.AddHours(2 * i), 7 + i / 10)
            Reading(BleedTestID, Day1.AddHours(2 * i), 60 * (i Mod 3))
        Next
        ' Readings 10 days before and 4 days after lie outside every day 1 span, so a span filter
        ' shows by leaving them out.
        Reading(PhTestID, Day1.AddDays(-10), 5)
        Reading(PhTestID, Day1.AddDays(4), 9)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms is copied first, as disposing a form changes that collection during the loop.
        For Each form As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            ' Clearing IsDirty lets a viewer with unsaved changes go without the save question its
            ' closing asks.
            If TypeOf form Is ReportViewer Then CType(form, ReportViewer).IsDirty = False
            form.Dispose()
        Next
    End Sub

    ''' <summary>The pH readings of day 1, as (date, value) text.</summary>
    Private Shared Function Day1Readings(factor As Double) As String()
        ' A factor of 2 gives the values of the doubled formula; for example i = 3 gives
        ' 2024-03-01 06:00 = 7.300, or 14.600 when doubled.
        Return Enumerable.Range(0, 12).Select(Function(i) Point(Day1.AddHours(2 * i), (7 + i / 10) * factor)).ToArray()
    End Function

    <Fact>
    Public Sub NewReportPageHoldsItsTestsReadingsWithinItsSpan()
        ' The span 00:00 to 23:00 holds all 12 day 1 readings and none of the two outside it.
        Dim seen = Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))

        Assert.Empty(seen)
        Dim chart = PageChart(OpenViewer(), 0)
        Assert.Equal(1, chart.PeData.Subsets)
        Assert.Equal("Tower pH", chart.PeString.MainTitle)
        Assert.Equal(Day1Readings(1), Points(chart, 0))
        ' Each Y grid line is labelled with its own value.
        Dim labels As New List(Of EventArg.CustomGridNumberEventArgs)
        ' Labels of the Y axis (AxisType 0) are collected while the chart draws to a bitmap, which
        ' makes it raise the event.
        AddHandler chart.PeCustomGridNumber, Sub(sender, e) If e.AxisType = 0 Then labels.Add(e)
        chart.DrawToBitmap(New System.Drawing.Bitmap(chart.Width, chart.Height), chart.ClientRectangle)
        ' Each label's text must equal its value written with up to six decimals.
        Assert.Equal(labels.Select(Function(label) label.NumberValue.ToString("0.######")).ToArray(), labels.Select(Function(label) label.NumberString).ToArray())
        ' The page's Update rebuilds it from its own date pickers, which hold its span.
        Click(Pages(OpenViewer())(0), "btnUpdateDatespan")
        Assert.Equal(Day1Readings(1), Points(chart, 0))
        ' A page made from the test list alone holds the same readings.
        OpenViewer().CreateTimeline(New System.Collections.ArrayList From {PhTestID}, Day1, Day1.AddHours(23))
        Assert.Equal(Day1Readings(1), Points(PageChart(OpenViewer(), 1), 0))
    End Sub

    <Fact>
    Public Sub SavedFormulaPlotsItsQueryResultsOnItsPage()
        Dim setup As New ReportSetup()
        setup.Show()
        Dim editor As New List(Of String)
        ' The editor shows as a modal window; the second lambda writes, verifies and saves the
        ' formula in it.
        Dim seen = Modal.Run(Sub() Click(setup, "btnOpenFormulaEditor"),
                             Sub(form) WriteFormula(form, "Double pH", "*2", editor))
        ' The Verify step leaves the sample form open, found by its type name.
        Dim sample = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmFormulaSample")
        Dim sampleRows = CType(Member(Of DataGrid)(sample, "DataGrid1").DataSource, DataTable).Rows.Count

        Dim formulas = Member(Of ListView)(setup, "lsvFormulaList")
        ' The saved formula is selected in the list before Add, so it becomes the page's
        ' parameter.
        formulas.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = "Double pH").Selected = True
        seen.AddRange(Modal.Run(Sub()
                                    Click(setup, "btnAddParam")
                                    SetSpan(setup, Day1, Day1.AddHours(23))
                                    Click(setup, "btnOK")
                                End Sub))

        ' The runs' windows come first, then the editor's Verify and Save ones; exactly these two
        ' texts are expected in all.
        Assert.Equal({"Formula Setup", "Formula Saved: Your formula was successfully saved." & vbCrLf & "To view a report on this formula, select it from the Report Setup page."}, seen.Concat(editor).ToArray())
        ' The sample has no span: all 12 pH readings of day 1 plus the 2 outside it give 14 rows.
        Assert.Equal(14, sampleRows)
        Dim chart = PageChart(OpenViewer(), 0)
        ' The page plots the formula's doubled values, and only those inside its span.
        Assert.Equal(Day1Readings(2), Points(chart, 0))
        ' Saved, then Edit Page swaps the formula for the pH test and Save again: the formula's link goes.
        Save(OpenViewer(), "Formula day")
        Modal.Run(Sub() Member(Of MenuItem)(OpenViewer(), "menuItemReportsEditPage").PerformClick(),
                  Sub(form)
                      ' The formula is removed from the page's parameters, then the pH test is
                      ' added in its place.
                      Member(Of ListBox)(form, "lsbSelectedParams").SelectedIndex = 0
                      Click(form, "btnRemoveItem")
                      FillSetup(form, "pH [1]", Day1, Day1.AddHours(23))
                      Click(form, "btnOK")
                  End Sub)
        Save(OpenViewer(), "Formula day")
        ' After the second save no formula link is left in tblReportFormula.
        Assert.Empty(Query("SELECT lReportFormulaID FROM tblReportFormula").Rows)
    End Sub

    <Fact>
    Public Sub SavedReportOpensAgainWithItsPages()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Dim viewer = OpenViewer()
        ' The windows seen while the page is inserted begin the list that the later saves add to.
        Dim seen = InsertPage(viewer, "Bleed [A]", Day1, Day1.AddHours(11))
        ' Closed unsaved: Yes to saving, then the save window shut without a save, keeps it open.
        Dim closing = Modal.Run(Sub() viewer.Close(), Sub(form) form.Close())
        Assert.Equal("Save Report", closing(1))
        Assert.False(viewer.IsDisposed)
        ' Saved twice: the second Save updates what the first one stored.
        For i As Integer = 1 To 2
            seen.AddRange(Save(viewer, "Tower day"))
        Next
        viewer.Close()

        ' The insert page window is skipped; each of the two saves shows the Save Report window.
        Assert.Equal({"Save Report", "Save Report"}, seen.Skip(1).ToArray())
        ' One report group and one tblReport row per page, although the report was saved twice.
        Assert.Equal(1, Query("SELECT lReportGroupID FROM tblReportGroup").Rows.Count)
        Assert.Equal(2, Query("SELECT lReportID FROM tblReport").Rows.Count)
        Dim open As New OpenReportTemplate()
        open.Show()
        Dim reports = Member(Of ListView)(open, "lsvReports")
        Assert.Equal({"Tower day"}, reports.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray())
        reports.Items(0).Selected = True
        ' Opening the chosen report shows no window.
        Assert.Empty(Modal.Run(Sub() Click(open, "btnOpen")))
        Dim reopened = OpenViewer()
        Assert.Equal("Report: Tower day", reopened.Text)
        Dim reopenedPages = Pages(reopened)
        ' The pages come back in their saved order, each with its test and title.
        Assert.Equal({PhTestID, BleedTestID}, reopenedPages.Select(Function(p) CInt(p.TestIDList(0))).ToArray())
        Assert.Equal({"Tower pH", "Tower Bleed"}, reopenedPages.Select(Function(p) p.PageMainTitle).ToArray())
        ' A saved span is kept as its length, ending now.
        Assert.Equal({TimeSpan.FromHours(23), TimeSpan.FromHours(11)}, reopenedPages.Select(Function(p) p.EndDate - p.StartDate).ToArray())
    End Sub

    <Fact>
    Public Sub PageSavedAsBinaryOpensInTheBinaryViewerWithItsData()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Dim viewer = OpenViewer()
        Dim file As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "seldatix-page.txb")
        ' A file left by an earlier run is removed, so only this save can make it.
        System.IO.File.Delete(file)
        Dim seen = Modal.Run(Sub() Member(Of MenuItem)(viewer, "mnuSaveBinary").PerformClick(),
                             Sub(form) SaveFileAs(Member(Of SaveFileDialog)(viewer, "SaveFileDialog1"), file))

        Assert.Single(seen)
        ' The file is read back by a separate viewer, not by the report viewer that wrote it.
        Dim binary As New Torlelio.BinaryViewer(file)
        binary.Show()
        Dim chart = Controls(Of Pesgo)(binary).Single()
        Assert.Equal("Tower pH", chart.PeString.MainTitle)
        Assert.Equal(Day1Readings(1), Points(chart, 0))
        ' The viewer writes the cursor's point into the subset's table.
        chart.PeAnnotation.Table.Working = 0
        Assert.Equal("Fri Mar 1, 2024 || 12:00 AM || 7", chart.PeAnnotation.Table.Text(1, 0))
    End Sub

    <Fact>
    Public Sub EditedPageIsSavedOverItsStoredPage()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Dim viewer = OpenViewer()
        ' Saved first, so the edit that follows belongs to a stored page.
        Save(viewer, "Tower day")
        Dim seen = Modal.Run(Sub() Member(Of MenuItem)(viewer, "menuItemReportsEditPage").PerformClick(),
                             Sub(form)
                                 Member(Of TextBox)(form, "txtMainTitle").Text = "Tower pH, edited"
                                 Click(form, "btnOK")
                             End Sub)
        Save(viewer, "Tower day")

        ' One row holding the edited title: the second save replaced the first one's title rather
        ' than adding a page.
        Assert.Equal({"Tower pH, edited"}, Query("SELECT sMainTitle FROM tblReport").Rows.Cast(Of DataRow)().Select(Function(row) row(0).ToString()).ToArray())
        ' A viewer with no page yet has none to edit.
        Dim empty As New ReportViewer()
        empty.Show()
        Assert.Empty(Modal.Run(Sub() Member(Of MenuItem)(empty, "menuItemReportsEditPage").PerformClick()))
    End Sub

    <Fact>
    Public Sub DeletedPagesLeaveTheViewerAndTheSavedReport()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Dim viewer = OpenViewer()
        Dim tabs = Member(Of TabControl)(viewer, "tcReportPages")
        ' Two Bleed pages join the pH page, and all three are saved.
        For i As Integer = 1 To 2
            InsertPage(viewer, "Bleed [A]", Day1, Day1.AddHours(11))
        Next
        Save(viewer, "Tower day")

        ' Page 3 is stored, then a new page 4 is not: both go.
        InsertPage(viewer, "Bleed [A]", Day1, Day1.AddHours(11))
        ' Index 2 is deleted twice: first stored page 3, then new page 4, which has moved into
        ' index 2.
        For Each page As Integer In {2, 2}
            tabs.SelectedIndex = page
            Assert.Equal({"Confirm Delete: Are you sure you want to delete this report page?"}, Modal.Run(Sub() Member(Of MenuItem)(viewer, "menuItemReportsDeletePage").PerformClick()).ToArray())
        Next

        ' The remaining tabs keep the names Page 1 and Page 2, and the stored report keeps two
        ' pages.
        Assert.Equal({"Page 1", "Page 2"}, tabs.TabPages.Cast(Of TabPage)().Select(Function(tab) tab.Text).ToArray())
        Assert.Equal(2, Query("SELECT lReportID FROM tblReport").Rows.Count)
    End Sub

    <Fact>
    Public Sub DeletedReportLeavesTheListWithItsPages()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Save(OpenViewer(), "Tower day")
        OpenViewer().Close()
        Dim open As New OpenReportTemplate()
        open.Show()
        Dim reports = Member(Of ListView)(open, "lsvReports")
        reports.Items(0).Selected = True

        ' The doubled quotes put the report's name between quote marks in the expected text.
        Assert.Equal({"Confirm Delete: Are you sure you want to delete the report ""Tower day"" and all its pages?"}, Modal.Run(Sub() Click(open, "btnDelete")).ToArray())
        Assert.Empty(reports.Items)
        ' The report's rows and its test rows are both gone.
        Assert.Equal(0, Query("SELECT lReportID FROM tblReport").Rows.Count)
        Assert.Equal(0, Query("SELECT lReportTestID FROM tblReportTest").Rows.Count)
    End Sub

    <Fact>
    Public Sub ExportWritesThePagesData()
        Modal.Run(Sub() NewReport("pH [1]", Day1, Day1.AddHours(23)))
        Dim file As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "seldatix-page.csv")
        System.IO.File.Delete(file)
        Dim seen = Modal.Run(Sub() Member(Of MenuItem)(OpenViewer(), "mnuExportReportData").PerformClick(),
                             Sub(form)
                                 ' The export window's single text box takes the path before its
                                 ' Export button is pressed.
                                 Controls(Of TextBox)(form).Single().Text = file
                                 Controls(Of Button)(form).Single(Function(b) b.Text = "Export").PerformClick()
                             End Sub)

        Assert.Equal({"Export"}, seen.ToArray())
        ' The expected file has a header, then one line per day 1 reading; values go through CSng,
        ' so i = 1 is written as 7.1.
        Dim expected = {"Subset,Date,Value"}.Concat(Enumerable.Range(0, 12).Select(Function(i) """[1] North.Tower.pH""," & Day1.AddHours(2 * i).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "," & CSng(7 + i / 10).ToString(CultureInfo.InvariantCulture)))
        Assert.Equal(expected.ToArray(), System.IO.File.ReadAllLines(file))
    End Sub

#Region " Helpers "
    ''' <summary>Reports > Insert Page, set up for the test and span given; returns the windows seen.</summary>
    Private Shared Function InsertPage(viewer As ReportViewer, test As String, start As Date, [end] As Date) As List(Of String)
        ' The page setup window shows as a modal; the second lambda fills it and presses OK.
        Return Modal.Run(Sub() Member(Of MenuItem)(viewer, "menuItemReportsInsertPage").PerformClick(),
                         Sub(form)
                             FillSetup(form, test, start, [end])
                             Click(form, "btnOK")
                         End Sub)
    End Function

    ''' <summary>File > Save Report, named; returns the windows seen.</summary>
    Private Shared Function Save(viewer As ReportViewer, name As String) As List(Of String)
        ' The save window opened by the menu item is filled and saved by the second lambda.
        Return Modal.Run(Sub() Member(Of MenuItem)(viewer, "mnuSave").PerformClick(),
                         Sub(form)
                             Member(Of TextBox)(form, "txtReportName").Text = name
                             Click(form, "btnSave")
                         End Sub)
    End Function

    Private Shared Sub Execute(ParamArray sql() As String)
        Dim db As New DataAccessOleDbStyle
        ' Verbose is turned off for these helper connections.
        db.Verbose = False
        db.NewConnection()
        For Each statement As String In sql
            ' The statement itself is the failure message, so a failing insert names itself.
            Assert.True(db.ExecuteNonQuery(statement), statement)
        Next
        db.CloseConnection()
    End Sub

    Private Shared Function Query(sql As String) As DataTable
        Dim db As New DataAccessOleDbStyle
        db.Verbose = False
        db.NewConnection()
        Dim ds = db.QueryWithDataset(sql, "t")
        db.CloseConnection()
        Return ds.Tables(0)
    End Function

    Private Shared Sub Reading(testID As Integer, at As Date, value As Double)
        ' The value uses a decimal point and the date a #M/d/yyyy h:mm:ss tt# literal, both in
        ' invariant culture, whatever the thread's culture.
        Execute("INSERT INTO tblTestData (lTestID, lTestData, dtAdded) VALUES (" & testID & ", " & value.ToString(CultureInfo.InvariantCulture) & ", #" & at.ToString("M/d/yyyy h:mm:ss tt", CultureInfo.InvariantCulture) & "#)")
    End Sub

    Private Shared Function Point(at As Date, value As Double) As String
        ' Minutes and three decimals make points comparable as text, for example "2024-03-01 02:00
        ' = 7.100".
        Return at.ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture) & " = " & value.ToString("0.000", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The points the chart draws for a subset (a set date and a value that is not null).</summary>
    Private Shared Function Points(chart As Pesgo, subset As Integer) As String()
        Dim result As New List(Of String)
        ' An X of 0 marks a point with no date set, and a Y equal to NullDataValue is a gap; both
        ' are left out.
        For p As Integer = 0 To chart.PeData.Points - 1
            Dim x = chart.PeData.Xii(subset, p)
            Dim y = chart.PeData.Y(subset, p)
            ' X is held as an OLE Automation date, so FromOADate turns it back into a Date.
            If x <> 0 AndAlso y <> chart.PeData.NullDataValue Then result.Add(Point(Date.FromOADate(x), y))
        Next
        Return result.ToArray()
    End Function

    ''' <summary>Reports > New: one test, a span and titles, then OK.</summary>
    Private Shared Sub NewReport(test As String, start As Date, [end] As Date)
        Dim setup As New ReportSetup()
        setup.Show()
        FillSetup(setup, test, start, [end])
        Click(setup, "btnOK")
    End Sub

    Private Shared Sub FillSetup(setup As Form, test As String, start As Date, [end] As Date)
        Dim tree = Member(Of TreeView)(setup, "tvComponents")
        ' The test node is selected before Add; the title is "Tower " and the test's first word,
        ' so "pH [1]" gives "Tower pH".
        tree.SelectedNode = FindNode(tree.Nodes, test)
        Click(setup, "btnAddParam")
        Member(Of TextBox)(setup, "txtMainTitle").Text = "Tower " & test.Split(" "c)(0)
        SetSpan(setup, start, [end])
    End Sub

    Private Shared Sub SetSpan(setup As Form, start As Date, [end] As Date)
        Dim picker = Member(Of DatespanPicker)(setup, "DatespanPicker1")
        Member(Of DateTimePicker)(picker, "dtpStartDate").Value = start
        Member(Of DateTimePicker)(picker, "dtpEndDate").Value = [end]
    End Sub

    ''' <summary>The formula editor: add the pH test, write alias + rest, Verify, name it, Save, close.</summary>
    Private Shared Sub WriteFormula(form As Form, name As String, rest As String, seen As List(Of String))
        Dim tree = Member(Of TreeView)(form, "tvExplorer")
        tree.SelectedNode = FindNode(tree.Nodes, "pH [1]")
        Click(form, "btnAddTest")
        ' The alias the editor gave the test is read from its list rather than written by the
        ' test.
        Dim testAlias As String = Member(Of ListView)(form, "lsvSelectedTests").Items(0).Text
        Member(Of RichTextBox)(form, "rtbFormulaExpression").Text = testAlias & rest
        seen.AddRange(Modal.Run(Sub() Click(form, "btnVerify")))
        Member(Of TextBox)(form, "txtFormulaName").Text = name
        seen.AddRange(Modal.Run(Sub() Click(form, "btnSave")))
        ' Cancel closes the editor after the save, so the Modal.Run that opened it can return.
        Click(form, "btnCancel")
    End Sub

    ''' <summary>Answers Mono's save dialog with a path, as a user typing it would.</summary>
    Private Shared Sub SaveFileAs(dialog As FileDialog, file As String)
        Dim fields = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The dialog's file name box and save button are private fields, reached by reflection.
        CType(GetType(FileDialog).GetField("fileNameComboBox", fields).GetValue(dialog), ComboBox).Text = file
        CType(GetType(FileDialog).GetField("openSaveButton", fields).GetValue(dialog), Button).PerformClick()
    End Sub

    Private Shared Sub Click(owner As Object, button As String)
        Member(Of Button)(owner, button).PerformClick()
    End Sub

    Private Shared Function Controls(Of T As Control)(root As Control) As List(Of T)
        Dim result As New List(Of T)
        For Each child As Control In root.Controls
            If TypeOf child Is T Then result.Add(CType(child, T))
            ' Searches depth first through every nested control, not only the direct children.
            result.AddRange(Controls(Of T)(child))
        Next
        Return result
    End Function

    Private Shared Function OpenViewer() As ReportViewer
        ' Single fails the test unless exactly one report viewer is open.
        Return Application.OpenForms.OfType(Of ReportViewer)().Single()
    End Function

    Private Shared Function Pages(viewer As ReportViewer) As List(Of ReportPage_Timeline)
        Return Controls(Of ReportPage_Timeline)(viewer)
    End Function

    Private Shared Function PageChart(viewer As ReportViewer, page As Integer) As Pesgo
        ' Each timeline page must hold exactly one chart.
        Return Controls(Of Pesgo)(Pages(viewer)(page)).Single()
    End Function
#End Region

End Class
