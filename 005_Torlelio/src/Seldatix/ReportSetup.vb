' Builds one timeline report page. The user picks controller tests from a component tree backed by
' the database and user-defined formulas from a list, then sets titles and a date span. The chosen
' items are handed to a ReportViewer. Which of the three constructors runs fixes the scope, and
' AddPageToReport later uses that scope to choose the matching CreateTimeline call. The selection
' is held twice, as ItemToGraph entries in lsbSelectedParams and as IDs in TestIDList and
' FormulaIDList, and each add, remove or delete updates both and passes the lists to the date-span
' picker. Load builds the tree through query helpers that call one another, from systems down to
' tests, on the connection Load opens.
Imports dbWrapper
Imports FormulaSetup
Namespace Seldatix
Public Class ReportSetup
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Starts with empty ID lists and no ReportViewer. Because the scope is CreateNewReportViewer,
    ''' AddPageToReport creates the viewer when OK is pressed.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        arlTestIDList = New Collections.ArrayList
        _FormulaIDList = New Collections.ArrayList
        ReportScope = enmReportScope.CreateNewReportViewer

    End Sub
    'Calling this constructor sets all the information necessary for adding or
    'editing the selected page on a report page.
    Public Sub New(ByVal FormulaIDList As ArrayList, ByVal ReportViewer As ReportViewer, ByVal ReportPage As TabPage, ByVal TestIDList As ArrayList)
        ' Edit scope needs a page that has at least one control, all of them ReportPage_Timeline,
        ' since Controls(0) is read first.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any constructor code after InitializeComponent call
        _FormulaIDList = FormulaIDList
        ' The caller's ArrayList objects are stored by reference, so every add or remove made in
        ' this dialog also changes the lists the caller holds.
        arlTestIDList = TestIDList
        Me.ReportPage = ReportPage
        Me.ReportViewer = ReportViewer
        ReportScope = enmReportScope.EditPageInExistingReportViewer
        Me.ReportName = ReportName
        ' The viewer is marked dirty as soon as the dialog opens, whether or not OK is pressed
        ' later.
        Me.ReportViewer.IsDirty = True

        'add report pages here
        Dim rptTimeline As New ReportPage_Timeline
        ' The type check compares full type names against a throwaway ReportPage_Timeline
        ' instance. Any other first control only shows a message and leaves the radio buttons,
        ' titles and dates unset.
        If ReportPage.Controls(0).GetType.ToString = rptTimeline.GetType.ToString Then
            rbtTimelineChart.Checked = True
            Dim tmpTimeline As ReportPage_Timeline
            ' The typed loop variable casts each control on the page, so with several timeline
            ' controls the titles and dates of the last one win.
            For Each tmpTimeline In ReportPage.Controls
                MainTitle = tmpTimeline.PageMainTitle
                SubTitle = tmpTimeline.PageSubTitle
                ' The dates go straight into the picker, which is what AddPageToReport reads. Load
                ' skips SetDefaultDates in this scope, so these values stay.
                DatespanPicker1.dtpStartDate.Value = tmpTimeline.StartDate
                DatespanPicker1.dtpEndDate.Value = tmpTimeline.EndDate
            Next
        Else
            MsgBox("Please select a report type", MsgBoxStyle.Information, "Report Setup")
        End If
        tcSetup.SelectedIndex = 1
        ' Filling the list box here, before Load runs, is safe to keep because Load never clears
        ' lsbSelectedParams.
        LoadTestIDListIntoListBox()
        LoadFormulaIDListIntoListBox()
        SetDatePickerTestIDList(TestIDList, FormulaIDList)
    End Sub

    ''' <summary>
    ''' Add-page scope starts with an empty selection, and Load gives the picker its default dates.
    ''' </summary>
    Public Sub New(ByVal ReportViewer As ReportViewer)
        MyBase.New()
        InitializeComponent()
        Me.ReportViewer = ReportViewer
        _FormulaIDList = New ArrayList
        arlTestIDList = New ArrayList
        ReportScope = enmReportScope.AddPageToExistingReportViewer
        Me.ReportViewer.IsDirty = True

    End Sub

#End Region
#Region "Properties"
    ''' <summary>
    ''' The setter pushes the value into the picker, but the getter returns only the field, so
    ''' changes made in the picker itself are not seen through this property.
    ''' </summary>
    Property StartDate() As Date
        Get
            Return dtStartDate
        End Get

        Set(ByVal Value As Date)
            dtStartDate = Value
            DatespanPicker1.dtpStartDate.Text = StartDate
        End Set
    End Property
    Property EndDate() As Date
        Get
            Return dtEndDate
        End Get

        Set(ByVal Value As Date)
            dtEndDate = Value
            DatespanPicker1.dtpEndDate.Text = EndDate
        End Set
    End Property
    Property FormulaIDList() As ArrayList
        Get
            Return _FormulaIDList
        End Get

        Set(ByVal Value As ArrayList)
            _FormulaIDList = Value
        End Set
    End Property
    Property TestIDList() As ArrayList
        Get
            Return arlTestIDList
        End Get

        Set(ByVal Value As ArrayList)
            arlTestIDList = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is mirrored into txtMainTitle. AddPageToReport reads the text box, so whatever the
    ''' user types there is what reaches the report.
    ''' </summary>
    Property MainTitle() As String
        Get
            Return strMainTitle
        End Get

        Set(ByVal Value As String)
            strMainTitle = Value
            txtMainTitle.Text = MainTitle
        End Set
    End Property
    Property SubTitle() As String
        Get
            Return strSubTitle
        End Get

        Set(ByVal Value As String)
            strSubTitle = Value
            txtSubTitle.Text = SubTitle
        End Set
    End Property
    Property ReportName() As String
        Get
            Return strReportName
        End Get

        Set(ByVal Value As String)
            strReportName = Value
        End Set
    End Property
    Property EditReportPage() As Boolean
        Get
            Return bEditReportPage
        End Get

        Set(ByVal Value As Boolean)
            bEditReportPage = Value
        End Set
    End Property
    Property ReportType() As enmReportType
        Get
            Return intReportType
        End Get

        Set(ByVal Value As enmReportType)
            intReportType = Value
        End Set
    End Property


#End Region

#Region "Declarations"
    ''' <summary>
    ''' The scope decides whether Load sets default dates and which CreateTimeline overload
    ''' AddPageToReport calls.
    ''' </summary>
    Public Enum enmReportScope
        CreateNewReportViewer = 0           'Sets up the window for a brand new ReportViewer
        AddPageToExistingReportViewer = 1   'Sets up the window for adding a page to an existing ReportViewer
        EditPageInExistingReportViewer = 2  'dito, used for also setting up Mainpage
    End Enum
    Dim ReportViewer As ReportViewer
    Dim ReportPage As TabPage
    Public Enum enmReportType
        StandardTimeline = 0
        StandardPie = 1
    End Enum
    Dim intReportType As enmReportType = enmReportType.StandardTimeline

    Dim ReportScope As enmReportScope
    Dim arlTestIDList As ArrayList
    Private _FormulaIDList As ArrayList
    Dim dtStartDate, dtEndDate As Date
    Dim strReportName As String
    Dim strMainTitle As String
    Dim strSubTitle As String

    Dim bEditReportPage As Boolean = False
    ''' <summary>
    ''' Shared wrapper: Load opens its connection, and the tree-building helpers query through it
    ''' without opening one of their own. FillFormulaListView closes it afterwards.
    ''' </summary>
    Public db As New dbWrapper.DataAccessOleDbStyle()

    Private WithEvents _FormulaSetup As frmFormulaSetup
    'These Constants are imagelist indexes for the treeview
    Const ROOT_NORMAL As Integer = 0
    Const ROOT_SELECTED As Integer = 1
    ''' <summary>
    ''' Node kinds use these in NORMAL/SELECTED pairs. Controller tests and manual tests are both
    ''' given the MANTEST pair.
    ''' </summary>
    Const CONTROLLER_NORMAL As Integer = 2
    Const CONTROLLER_SELECTED As Integer = 3
    Const SYSTEM_NORMAL As Integer = 4
    Const SYSTEM_SELECTED As Integer = 5
    Const TESTGROUP_NORMAL As Integer = 6
    Const TESTGROUP_SELECTED As Integer = 7
    Const MANTEST_NORMAL As Integer = 8
    Const MANTEST_SELECTED As Integer = 9
    Const CONTROLTEST_NORMAL As Integer = 10
    Const CONTROLTEST_SELECTED As Integer = 11
    ''' <summary>
    ''' A tree node that also carries a kind string and a numeric database ID, so handlers such as
    ''' AddItemToList can tell what a selected node stands for. The kinds set in this file are
    ''' "root", "system", "controller", "controllertest", "manualtestgroup" and "manualtest".
    ''' </summary>
    Public Class seldatixNode
        Inherits System.Windows.Forms.TreeNode
        Dim strSeldatixNodeType As String

        Dim strTableName As String

        Dim lngAutoindex As Long

        Dim strParentID As String

        Dim intObjectID As Integer

        Public Property nodeType() As String
            Get
                Return strSeldatixNodeType
            End Get
            Set(ByVal Value As String)
                strSeldatixNodeType = Value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return strTableName
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        ''' <summary>
        ''' Holds the row ID from the node's table, or -1 for the root. Callers assign strings and
        ''' DataRow values, which are converted to Long on assignment.
        ''' </summary>
        Public Property nodeIndex() As Long
            Get
                Return lngAutoindex
            End Get
            Set(ByVal Value As Long)
                lngAutoindex = Value
            End Set
        End Property
        Public Property nodeParentID() As String
            Get
                Return strParentID
            End Get
            Set(ByVal Value As String)
                strParentID = Value
            End Set
        End Property
        Public Property nodeObjectID() As Integer
            Get
                Return intObjectID
            End Get
            Set(ByVal Value As Integer)
                intObjectID = Value
            End Set
        End Property
    End Class



#End Region
    'fills the formula listview with all formulas to be found
    Private Sub FillFormulaListView()
        ' Clear removes the columns as well as the items, so all four columns are added again on
        ' each refill. This runs on Load, after the formula editor reports an edit, and after
        ' deletes.
        lsvFormulaList.BeginUpdate()
        lsvFormulaList.Clear()
        Dim strsql As String = "SELECT * FROM tblFormula ORDER BY sFormulaName"
        Dim ds As DataSet
        Dim dtrow As DataRow
        Dim i As Integer

        ' Opens a connection only when none is open, as on Load where the tree fill already has
        ' one, and closes it after the query in either case.
        If db.connectionCount < 1 Then db.NewConnection()
        ds = db.QueryWithDataset(strsql, "tFormula")
        db.CloseConnection()

        lsvFormulaList.Columns.Add("Formula", 50, HorizontalAlignment.Left)
        lsvFormulaList.Columns.Add("Notes", 100, HorizontalAlignment.Left)
        lsvFormulaList.Columns.Add("Expression", 100, HorizontalAlignment.Left)
        ' The zero-width column hides lFormulaID, yet SubItems(3) is where AddFormulaToList and
        ' both delete handlers read the formula ID.
        lsvFormulaList.Columns.Add("ID", 0, HorizontalAlignment.Left)
        ' Items.Add appends, so i is the index of the item just added and its subitems land on the
        ' right row.
        i = 0
        For Each dtrow In ds.Tables(0).Rows
            lsvFormulaList.Items.Add(dtrow("sFormulaName"))
            lsvFormulaList.Items(i).SubItems.Add(dtrow("sFormulaNotes"))
            lsvFormulaList.Items(i).SubItems.Add(dtrow("sFormulaExpression"))
            lsvFormulaList.Items(i).SubItems.Add(dtrow("lFormulaID"))
            i += 1
        Next
        ds = Nothing
        lsvFormulaList.EndUpdate()
    End Sub
    ''' <summary>
    ''' Lists the non-deleted controllers of one system, each with its active tests. An ID that is
    ''' empty, non-numeric or below 1 selects the controllers with no system instead; for example ""
    ''' gives the unassigned controllers and "7" gives those of system 7.
    ''' </summary>
    Public Function AddControllersOLEDB(ByVal topNode As seldatixNode, ByVal strSystemID As String) As Boolean
        Dim dtrow As DataRow
        Dim ds As DataSet
        Dim strControllerID As String
        Dim Bool As Boolean
        Dim curNode As seldatixNode
        Dim strsql As String

        ' OrElse keeps CDbl from running on text that is not numeric.
        If Not IsNumeric(strSystemID) OrElse CDbl(strSystemID) < 1 Then
            strsql = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController) "
            strsql += " WHERE bDeleted = FALSE AND lSystemID IS NULL ORDER BY sControllerName;"
        Else
            strsql = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController)"
            strsql = strsql & " WHERE bDeleted = FALSE AND lSystemID = " & strSystemID
            strsql += " ORDER BY sControllerName;"
        End If
        ds = db.QueryWithDataset(strsql, "tblController")

        For Each dtrow In ds.Tables("tblController").Rows
            curNode = New seldatixNode
            strControllerID = dtrow("lControllerID")
            curNode.Text = dtrow("sControllerName")
            curNode.nodeType = "controller"
            ' The controller ID is stored on the node and passed on, so AddControllerTests hangs
            ' that controller's tests beneath it.
            curNode.nodeIndex = strControllerID
            curNode.ImageIndex = CONTROLLER_NORMAL
            curNode.SelectedImageIndex = CONTROLLER_SELECTED
            topNode.Nodes.Add(curNode)
            Bool = AddControllerTests(curNode, strControllerID)
        Next
        ds = Nothing
    End Function
    ''' <summary>
    ''' Adds the active tests of one controller, labelled by name and channel; for example test
    ''' "Temp" on channel "3" shows as "Temp [3]". These "controllertest" nodes are the only kind
    ''' AddItemToList accepts.
    ''' </summary>
    Public Function AddControllerTests(ByVal topNode As seldatixNode, ByVal strParentControllerID As String) As Boolean
        Dim curNode As seldatixNode
        Dim dtrow As DataRow
        Dim ds As DataSet

        Dim strsql As String = "Select T.lTestID,  sTestName + ' [' + sChannel + ']' AS chanTestName"
        strsql += " From tblTest T"
        strsql = strsql & " Where T.lControllerID = " & strParentControllerID
        strsql += " AND T.bActive = TRUE"
        strsql += " Order By T.sTestName,T.sChannel;"

        ds = db.QueryWithDataset(strsql, "tblTest")
        For Each dtrow In ds.Tables("tblTest").Rows
            curNode = New seldatixNode
            curNode.Text = dtrow("chanTestName")
            curNode.nodeType = "controllertest"
            curNode.nodeIndex = dtrow("lTestID")
            curNode.ImageIndex = MANTEST_NORMAL
            curNode.SelectedImageIndex = MANTEST_SELECTED
            topNode.Nodes.Add(curNode)
        Next
        ds.Dispose()
    End Function
    ''' <summary>
    ''' An empty parent ID lists root systems; any other ID lists the children of that system. Each
    ''' system node gets its controllers, then its manual test groups, then its subsystems through a
    ''' recursive call, so its children appear in that order. Recursion stops at systems with no
    ''' children, so it relies on the parent links forming a tree.
    ''' </summary>
    Public Function AddSystemsOLEDB(ByVal topNode As seldatixNode, ByVal strParentSystemID As String) As Boolean
        Dim strSystemID As String
        Dim strsql As String
        Dim ds As DataSet
        Dim curNode As seldatixNode
        Dim Bool As Boolean
        Dim dtrow As DataRow
        'First add all the systems with this parent
        If strParentSystemID = "" Then
            strsql = "SELECT [lSystemID], [sSystemName] FROM(tblSystem) "
            strsql += " WHERE bDeleted = FALSE AND lParentSystemID IS NULL;"
        Else
            strsql = "SELECT [lSystemID], [sSystemName], [lParentSystemID]"
            strsql = strsql & "FROM(tblSystem)WHERE bDeleted = FALSE AND lParentSystemID = " & strParentSystemID & ";"
        End If

        ds = db.QueryWithDataset(strsql, "tblSystem")
        For Each dtrow In ds.Tables("tblSystem").Rows
            curNode = New seldatixNode
            strSystemID = dtrow("lSystemID")
            curNode.Text = dtrow("sSystemName")
            curNode.nodeType = "system"
            curNode.nodeIndex = strSystemID
            curNode.ImageIndex = SYSTEM_NORMAL
            curNode.SelectedImageIndex = SYSTEM_SELECTED


            topNode.Nodes.Add(curNode)
            Bool = AddControllersOLEDB(curNode, strSystemID)
            Bool = AddTestGroupsOLEDB(curNode, strSystemID)

            'if we are recursing systems then call ourselves again
            Bool = AddSystemsOLEDB(curNode, strSystemID)
        Next

        ds = Nothing
    End Function
    ''' <summary>
    ''' An empty ID lists test groups with no system. Each group node is filled with its tests
    ''' before it is attached, which gives the same tree as attaching it first.
    ''' </summary>
    Public Function AddTestGroupsOLEDB(ByVal topNode As seldatixNode, ByVal strSystemID As String) As Boolean
        Dim strTestGroupID As String
        Dim curNode As seldatixNode
        Dim strsql As String
        Dim ds As DataSet
        Dim Bool As Boolean
        Dim dtrow As DataRow

        If strSystemID = "" Then
            strsql = "SELECT [lManualTestGroupID], [sManualTestGroup] FROM(tblManualTestGroup) "
            strsql += " WHERE bDeleted = FALSE AND lSystemID IS NULL;"
        Else
            strsql = "SELECT [lManualTestGroupID], [sManualTestGroup]"
            strsql = strsql & "FROM(tblManualTestGroup)WHERE bDeleted = FALSE AND lSystemID = " & strSystemID & ";"
        End If

        ds = db.QueryWithDataset(strsql, "tblManualTestGroup")
        For Each dtrow In ds.Tables("tblManualTestGroup").Rows
            curNode = New seldatixNode
            strTestGroupID = dtrow("lManualTestGroupID")
            curNode.Text = dtrow("sManualTestGroup")
            curNode.nodeType = "manualtestgroup"
            curNode.nodeIndex = strTestGroupID
            curNode.ImageIndex = TESTGROUP_NORMAL
            curNode.SelectedImageIndex = TESTGROUP_SELECTED
            Bool = AddTestsOLEDB(curNode, strTestGroupID)
            topNode.Nodes.Add(curNode)

        Next


        dtrow = Nothing


    End Function
    ''' <summary>
    ''' Adds the tests of one manual test group as "manualtest" nodes. AddItemToList ignores this
    ''' kind, so these tests are shown but cannot be added to a page.
    ''' </summary>
    Private Function AddTestsOLEDB(ByVal curNode As seldatixNode, ByVal strTestGrpId As String) As Boolean
        Dim strTestID As String
        Dim strsql As String
        Dim ds As DataSet
        Dim newNode As seldatixNode
        Dim dtrow As DataRow
        strsql = "SELECT [lTestID], [sTestName]"
        strsql += "FROM(tblTest)WHERE lManualTestGroupID = " & strTestGrpId & ";"

        ds = db.QueryWithDataset(strsql, "tblTest")
        For Each dtrow In ds.Tables("tblTest").Rows
            newNode = New seldatixNode
            strTestID = dtrow("lTestID")
            newNode.Text = dtrow("sTestName")
            newNode.nodeType = "manualtest"
            newNode.nodeIndex = strTestID
            newNode.ImageIndex = MANTEST_NORMAL
            newNode.SelectedImageIndex = MANTEST_SELECTED
            curNode.Nodes.Add(newNode)
        Next
    End Function
    ''' <summary>
    ''' Builds the whole tree under one root before adding it to the TreeView. The root's children
    ''' are the unassigned controllers, then the root systems with everything below them, then the
    ''' unassigned test groups. It needs the connection opened by Load.
    ''' </summary>
    Public Function FillSeldatixTreeNew(ByVal curTreeview As TreeView) As Boolean
        Dim bool As Boolean
        Dim topNode As New seldatixNode

        topNode.Text = "Seldatix Components"
        topNode.nodeType = "root"
        ' -1 marks the root, which stands for no database row.
        topNode.nodeIndex = -1
        curTreeview.ShowRootLines = False

        'add all controllers to the treeview first.. this is a little redundant
        'but necessary as they may not be tied to systems
        bool = AddControllersOLEDB(topNode, "")
        'now we use an SQL statement to add all systems and controllers with a code that
        'indicates the parent of each system... start with all root systems, or the 
        'ones without a parent system
        bool = AddSystemsOLEDB(topNode, "")
        bool = AddTestGroupsOLEDB(topNode, "")

        curTreeview.Nodes.Add(topNode)
        curTreeview.Refresh()

    End Function
    ''' <summary>
    ''' Runs on OK. It needs at least one test or formula, reads the picker dates and the title text
    ''' boxes, and lets the scope choose the CreateTimeline call. The dialog closes only once the
    ''' viewer has at least one tab page.
    ''' </summary>
    Private Sub AddPageToReport()
        If (TestIDList.Count > 0) Or (FormulaIDList.Count > 0) Then
            'set a boolean to check if the report report settings are complete
            Dim bError As Boolean = False

            If rbtTimelineChart.Checked = True Then
                'Setup items for a new reportviewer
                Select Case ReportScope

                    Case enmReportScope.AddPageToExistingReportViewer   'The user selected an existing ReportViewer in 'MDIWindowActivate' in ROS
                        ReportViewer.CreateTimeline(FormulaIDList, TestIDList, DatespanPicker1.dtpStartDate.Value, DatespanPicker1.dtpEndDate.Value, txtMainTitle.Text, txtSubTitle.Text)
                    Case enmReportScope.CreateNewReportViewer   'User clicked 'New Report Window' in ROS
                        ReportViewer = New ReportViewer
                        ReportViewer.MdiParent = Me.ParentForm
                        If rbtTimelineChart.Checked Then ReportViewer.CreateTimeline(FormulaIDList, TestIDList, DatespanPicker1.dtpStartDate.Value, DatespanPicker1.dtpEndDate.Value, txtMainTitle.Text, txtSubTitle.Text)
                    Case enmReportScope.EditPageInExistingReportViewer  'this is just like the above command but used to edit an existing page
                        ' Same arguments as the add case, plus the ReportPage that was given to
                        ' the edit constructor.
                        ReportViewer.CreateTimeline(FormulaIDList, ReportPage, TestIDList, DatespanPicker1.dtpStartDate.Value, DatespanPicker1.dtpEndDate.Value, txtMainTitle.Text, txtSubTitle.Text)
                    Case Else
                        MsgBox("Arrgh! Seldatix could not determine what to do!", MsgBoxStyle.Exclamation, "ReportSetup.vb [AddPageToReport]")
                        bError = True
                End Select


            ElseIf rbtPieChart.Checked = True Then
            Else
                MsgBox("Please choose a report type", MsgBoxStyle.Exclamation, "Report Setup")
                bError = True
            End If
            ' If the viewer has no tab pages after the call, the dialog stays open, but the viewer
            ' is still marked dirty.
            If bError = False Then
                'Report setup was successful, now show the report and close the window

                If ReportViewer.tcReportPages.TabPages.Count > 0 Then
                    ReportViewer.Show()
                    Me.Close()
                End If
                ReportViewer.IsDirty = True

            End If
        Else
            MsgBox("Select at least one parameter", MsgBoxStyle.Exclamation, "Report Setup")
        End If

    End Sub
    ''' <summary>
    ''' Adds the selected tree node only if it is a controller test. Its ID goes into TestIDList and
    ''' its full tree path becomes the list box text, e.g. "Seldatix Components\Plant\Ctrl 1\Temp
    ''' [3]" with the default separator. An ID already in TestIDList is skipped without a message.
    ''' </summary>
    Private Sub AddItemToList()
        If TooManySelectedParams() Then Return
        Dim bItemExists As Boolean = False
        Dim curNode As seldatixNode = New seldatixNode
        ' Every node in tvComponents is built as a seldatixNode, so the conversion of SelectedNode
        ' holds.
        curNode = tvComponents.SelectedNode
        If Not curNode Is Nothing Then
            If curNode.nodeType = "controllertest" Then
                Dim strId, strtext, strTableName, strPath As String
                strId = curNode.nodeIndex
                strtext = curNode.Text
                strTableName = curNode.nodeType
                strPath = tvComponents.SelectedNode.FullPath
                ' Contains compares against the boxed Long from nodeIndex, the same kind of value
                ' stored on the next line.
                If Not TestIDList.Contains(curNode.nodeIndex) Then
                    TestIDList.Add(curNode.nodeIndex)
                    Dim NewItemToGraph As New ItemToGraph(curNode.nodeIndex, ItemToGraph.eItemType.ControllerParameter, strPath, "")
                    ' Inserting at Count appends, so the list box keeps the order in which items
                    ' were selected.
                    lsbSelectedParams.Items.Insert(lsbSelectedParams.Items.Count, NewItemToGraph)
                    SetDatePickerTestIDList(TestIDList, FormulaIDList)
                End If
                Return
            End If
        End If
    End Sub
    Private Function TooManySelectedParams() As Boolean
        ' Tests and formulas are counted together, since both sit in lsbSelectedParams. Only a
        ' count of six or more triggers the warning; otherwise the function returns False.
        If lsbSelectedParams.Items.Count >= 6 Then
            ' With five entries this returns False and one more item may be added, so a page tops
            ' out at six entries.
            MsgBox("Sorry, only 6 items are allowed for each report page. " & ControlChars.NewLine & _
                    "If you want to include more than 6 I/O's and/or Formula's to your report, you will need to insert more pages." & ControlChars.NewLine & _
                    "To insert more pages, continue on with creating your report. Once the report is created, in the Main Menu, go to Reports > Insert Page", MsgBoxStyle.Exclamation, "Report Setup")
            Return True
        End If
    End Function
    ''' <summary>
    ''' Adds every formula selected in the list view and checks the limit again for each item, so a
    ''' multi-selection stops once six entries are reached. For example, with four entries and three
    ''' formulas selected, two are added and the third brings up the message.
    ''' </summary>
    Private Sub AddFormulaToList()
        If TooManySelectedParams() Then Return
        Dim elem As ListViewItem
        Dim NewItemToGraph As ItemToGraph
        Dim I As Integer
        For Each elem In lsvFormulaList.SelectedItems
            If TooManySelectedParams() Then Exit For
            NewItemToGraph = New ItemToGraph(elem.SubItems(3).Text, ItemToGraph.eItemType.UserDefinedFormula, elem.Text, elem.SubItems(2).Text)

            'Check if the item is already on the list
            Dim blnFound As Boolean = False
            Dim tmpItemToGraph As ItemToGraph
            ' A formula already in the list box, matched by type and by the ID text from the
            ' hidden column, is not added twice. A test that shares the same number is not
            ' mistaken for it.
            For I = 0 To lsbSelectedParams.Items.Count - 1
                tmpItemToGraph = lsbSelectedParams.Items(I)
                If tmpItemToGraph.ItemType = ItemToGraph.eItemType.UserDefinedFormula AndAlso tmpItemToGraph.ItemID = elem.SubItems(3).Text Then
                    blnFound = True
                End If
            Next

            If blnFound = False Then
                lsbSelectedParams.Items.Insert(lsbSelectedParams.Items.Count, NewItemToGraph)
                FormulaIDList.Add(NewItemToGraph.ItemID)
            End If
        Next

        ' The picker is updated once, after the whole selection has been processed.
        SetDatePickerTestIDList(TestIDList, FormulaIDList)
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        AddPageToReport()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the new and add scopes get default dates, because the edit constructor has already put
    ''' the page's dates into the picker.
    ''' </summary>
    Private Sub ReportSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ReportScope = enmReportScope.CreateNewReportViewer Then
            DatespanPicker1.SetDefaultDates()
        ElseIf ReportScope = enmReportScope.AddPageToExistingReportViewer Then
            DatespanPicker1.SetDefaultDates()
        Else
            'do nothing, the dates will be set by the calling procedure
        End If
        tcSetup.SelectedIndex = 1
        ' This connection stays open through the tree fill, whose helpers do not open their own,
        ' and FillFormulaListView closes it.
        Dim bool As Boolean = db.NewConnection
        bool = FillSeldatixTreeNew(tvComponents)
        ' The root node always exists, because FillSeldatixTreeNew adds it even when every query
        ' returns no rows.
        tvComponents.Nodes(0).Expand()
        lsvFormulaList.ContextMenuStrip = cmsFormula
        FillFormulaListView()
    End Sub

    Private Sub tvComponents_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvComponents.DoubleClick
        AddItemToList()
    End Sub

    ''' <summary>
    ''' One click adds both the selected tree node, if it is a controller test, and any formulas
    ''' selected in the list view.
    ''' </summary>
    Private Sub btnAddParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddParam.Click
        AddItemToList()
        AddFormulaToList()
    End Sub
    ''' <summary>
    ''' Removes the entry at the given list box index, then the first matching ID from the list for
    ''' its type, and then updates the picker. An index of -1, meaning nothing is selected, returns
    ''' at once.
    ''' </summary>
    Private Sub RemoveItemFromList(ByVal SelectedIndex As Integer)
        If SelectedIndex < 0 Then Return
        Dim NewItemToGraph As ItemToGraph
        NewItemToGraph = lsbSelectedParams.Items(SelectedIndex)
        lsbSelectedParams.Items.RemoveAt(SelectedIndex)

        Dim I As Integer  'iterator
        If NewItemToGraph.ItemType = ItemToGraph.eItemType.ControllerParameter Then
            'Remove from TestID list
            For I = 0 To TestIDList.Count - 1
                ' Exit For stops after the first match. This matters because RemoveAt shifts the
                ' later elements while the loop bound was fixed on entry.
                If TestIDList(I) = NewItemToGraph.ItemID Then
                    TestIDList.RemoveAt(I)
                    Exit For
                End If
            Next

        ElseIf NewItemToGraph.ItemType = ItemToGraph.eItemType.UserDefinedFormula Then
            'Remove from FormulaID list
            For I = 0 To FormulaIDList.Count - 1
                If FormulaIDList(I) = NewItemToGraph.ItemID Then
                    FormulaIDList.RemoveAt(I)
                    Exit For
                End If
            Next

        End If
        SetDatePickerTestIDList(TestIDList, FormulaIDList)

    End Sub


    Private Sub lsbSelectedParams_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsbSelectedParams.DoubleClick
        ' SelectedIndex is an Integer, so this test passes even for -1. The no-selection case is
        ' caught inside RemoveItemFromList.
        If IsNumeric(lsbSelectedParams.SelectedIndex) Then
            RemoveItemFromList(lsbSelectedParams.SelectedIndex)
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Used by the edit constructor. It runs one query per test ID and shows each test as
    ''' "System\Controller\Test [channel]". The right outer joins keep a test whose controller or
    ''' system row is missing. An ID with no matching test adds nothing.
    ''' </summary>
    Private Sub LoadTestIDListIntoListBox()
        If Not TestIDList Is Nothing AndAlso TestIDList.Count > 0 Then
            Dim dtrow As DataRow
            Dim ds As DataSet
            Dim I As Integer
            Dim strSQL As String
            Dim NewItemToGraph As ItemToGraph
            For I = 0 To TestIDList.Count - 1
                strSQL = "Select T.lTestID,T.sTestNotes,Sys.sSystemName + '\' + C.sControllerName + '\' + T.sTestName + ' [' + T.sChannel + ']' AS chanTestName"
                strSQL += " From ((tblSystem Sys RIGHT OUTER JOIN tblController C ON Sys.lSystemID = C.lSystemID)"
                strSQL += " RIGHT OUTER JOIN tblTest T ON C.lControllerID = T.lControllerID)"
                strSQL += " Where T.lTestID = " & TestIDList(I)
                strSQL += " Order By Sys.sSystemName,C.sControllerName,T.sTestName,T.sChannel;"

                ' Each ID opens and closes its own connection, because this runs before Load opens
                ' the shared one.
                db.NewConnection()
                ds = db.QueryWithDataset(strSQL, "tblTest")
                db.CloseConnection()
                For Each dtrow In ds.Tables("tblTest").Rows
                    NewItemToGraph = New ItemToGraph(dtrow("lTestID"), ItemToGraph.eItemType.ControllerParameter, dtrow("chanTestName").ToString, "")
                    'Add to List Box
                    lsbSelectedParams.Items.Add(NewItemToGraph)
                Next
                ds.Dispose()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same per-ID pattern for formulas, showing the formula name. An ID not found in tblFormula
    ''' adds nothing.
    ''' </summary>
    Private Sub LoadFormulaIDListIntoListBox()
        If Not FormulaIDList Is Nothing AndAlso FormulaIDList.Count > 0 Then
            Dim dtrow As DataRow
            Dim ds As DataSet
            Dim I As Integer
            Dim strSQL As String
            Dim NewItemToGraph As ItemToGraph
            For I = 0 To FormulaIDList.Count - 1
                strSQL = "SELECT *"
                strSQL += " From tblFormula"
                strSQL += " Where lFormulaID = " & FormulaIDList(I)
                db.NewConnection()
                ds = db.QueryWithDataset(strSQL, "tFormula")
                db.CloseConnection()
                For Each dtrow In ds.Tables("tFormula").Rows
                    NewItemToGraph = New ItemToGraph(dtrow("lFormulaID"), ItemToGraph.eItemType.UserDefinedFormula, dtrow("sFormulaName"), "")

                    'Add to List Box
                    lsbSelectedParams.Items.Add(NewItemToGraph)
                Next
                ds.Dispose()
            Next
        End If
    End Sub
    Private Sub btnRemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveItem.Click
        If IsNumeric(lsbSelectedParams.SelectedIndex) Then
            RemoveItemFromList(lsbSelectedParams.SelectedIndex)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Keeps the date-span picker aware of the current tests and formulas. It receives the same
    ''' ArrayList objects, not copies.
    ''' </summary>
    Private Sub SetDatePickerTestIDList(ByVal TestIDList As ArrayList, ByVal FormulaIDList As ArrayList)
        DatespanPicker1.SetTestIDList(TestIDList, FormulaIDList)
    End Sub
    Private Sub lsvFormulaList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvFormulaList.DoubleClick
        AddFormulaToList()
    End Sub
    ''' <summary>
    ''' The editor is modal. While it is open, its OnFormulaEdit event reaches FormulaUpdated
    ''' through the WithEvents field.
    ''' </summary>
    Private Sub btnOpenFormulaEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFormulaEditor.Click
        _FormulaSetup = New frmFormulaSetup()
        _FormulaSetup.ShowDialog()
    End Sub
    ''' <summary>
    ''' Refreshes the list so that formulas edited or added in the editor appear with their current
    ''' text.
    ''' </summary>
    Private Sub FormulaUpdated() Handles _FormulaSetup.OnFormulaEdit
        FillFormulaListView()
    End Sub
    ''' <summary>
    ''' After confirmation, deletes each selected formula's row and its rows in tblReportFormula and
    ''' tblFormulaTestLink, then drops it from this page's selection. Items whose hidden ID is not
    ''' an integer are skipped.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If lsvFormulaList.SelectedItems.Count > 0 Then
            Dim result As Windows.Forms.DialogResult = MessageBox.Show("Are you sure you want to permanently delete the selected Formula?", "Delete Formula", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result = Windows.Forms.DialogResult.Yes Then
                ' A local wrapper shadows the form's db, so this handler works on its own
                ' connection.
                Dim db As New DataAccessOleDbStyle
                db.NewConnection()
                Dim elem As ListViewItem
                Dim strSQL As String
                Dim FormulaID As Integer
                ' The list view is refilled only after the loop, because its Clear would empty
                ' SelectedItems while it is being enumerated.
                For Each elem In lsvFormulaList.SelectedItems
                    If Integer.TryParse(elem.SubItems(3).Text, FormulaID) Then
                        strSQL = "DELETE FROM tblFormula WHERE lFormulaID = " & FormulaID
                        db.ExecuteNonQuery(strSQL)
                        strSQL = "DELETE FROM tblReportFormula WHERE lFormulaID = " & FormulaID
                        db.ExecuteNonQuery(strSQL)
                        strSQL = "DELETE FROM tblFormulaTestLink WHERE lFormulaID = " & FormulaID
                        db.ExecuteNonQuery(strSQL)
                        RemoveFormulaFromSelection(FormulaID)
                    End If

                Next
                db.CloseConnection()
                FillFormulaListView()
            End If
        End If
    End Sub

    ''' <summary>Takes a deleted formula off the page's list box and ID list alike.</summary>
    Private Sub RemoveFormulaFromSelection(ByVal FormulaID As Integer)
        Dim lsbItemToGraph As ItemToGraph
        Dim I As Integer
        ' Walking backwards lets RemoveAt run without shifting entries that have not been visited
        ' yet.
        For I = lsbSelectedParams.Items.Count - 1 To 0 Step -1
            lsbItemToGraph = lsbSelectedParams.Items(I)
            If lsbItemToGraph.ItemType = ItemToGraph.eItemType.UserDefinedFormula And lsbItemToGraph.ItemID = FormulaID Then
                FormulaIDList.Remove(FormulaID)
                lsbSelectedParams.Items.RemoveAt(I)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Context-menu path to the same add logic as double-clicking the formula list.
    ''' </summary>
    Private Sub AddToReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToReportToolStripMenuItem.Click
        AddFormulaToList()
    End Sub

    Private Sub cmAddToReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAddToReport.Click

    End Sub

    ''' <summary>
    ''' Another menu path into AddFormulaToList, with the same limit and duplicate checks.
    ''' </summary>
    Private Sub ToolStripMenuItemAddFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFormula.Click
        AddFormulaToList()
    End Sub

    ''' <summary>
    ''' Same delete steps as DeleteToolStripMenuItem_Click, reached from the other menu item.
    ''' </summary>
    Private Sub ToolStripMenuItemDeleteFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDeleteFormula.Click
        If lsvFormulaList.SelectedItems.Count > 0 Then
            Dim result As Windows.Forms.DialogResult = MessageBox.Show("Are you sure you want to permanently delete the selected Formula?", "Delete Formula", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result = Windows.Forms.DialogResult.Yes Then
                Dim db As New DataAccessOleDbStyle
                db.NewConnection()
                Dim elem As ListViewItem
                Dim strSQL As String
                Dim FormulaID As Integer
                For Each elem In lsvFormulaList.SelectedItems
                    If Integer.TryParse(elem.SubItems(3).Text, FormulaID) Then
                        strSQL = "DELETE FROM tblFormula WHERE lFormulaID = " & FormulaID
                        db.ExecuteNonQuery(strSQL)
                        strSQL = "DELETE FROM tblReportFormula WHERE lFormulaID = " & FormulaID
                        db.ExecuteNonQuery(strSQL)
                        strSQL = "DELETE FROM tblFormulaTestLink WHERE lFormulaID = " & FormulaID


                        db.ExecuteNonQuery(strSQL)
                        RemoveFormulaFromSelection(FormulaID)
                    End If

                Next
                db.CloseConnection()
                FillFormulaListView()
            End If
        End If
    End Sub

End Class
End Namespace
