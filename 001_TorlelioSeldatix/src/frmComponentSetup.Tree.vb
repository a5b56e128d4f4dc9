' Builds and drives the component setup form: a tree of systems, controllers, manual test groups
' and tests read from the database, plus the panels and buttons that act on the selected node. On
' load the form opens a connection, fills the tree under one root node, and closes the connection.
' It then fills the controller-type and COM port lists and seeds the in-memory auto-poll settings.
' The form-level selectedSeldatixNode is set by AfterSelect, and every add, apply and delete
' handler works on it. Each node keeps its record ID in nodeIndex, with -1 for the root; panel
' filling skips an index of 0, and apply updates only when the index is above 0.
#Region "Imports"

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Globalization.CultureInfo
Imports TYPES = GarlaTro.Messages.TYPES
Imports CONSTS = GarlaTro.Messages.CONSTS
Imports GarlaTro.Messages
Imports GarlaTro
#End Region

#Region "Namespace statement"
#End Region

#Region "Class Definition"
Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form
#End Region

    ''' <summary>
    ''' Flips the contact group's visibility and keeps the button caption in step, so the caption
    ''' always names the action the next click will take.
    ''' </summary>
    Private Sub btnSysShowContactInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSysShowContactInfo.Click
        If grpSysContactInfo.Visible = True Then
            grpSysContactInfo.Visible = False
            btnSysShowContactInfo.Text = "Show Contact Info..."
        Else
            grpSysContactInfo.Visible = True
            btnSysShowContactInfo.Text = "Hide Contact Info..."
        End If
    End Sub

    ''' <summary>
    ''' Suggests connection defaults for the chosen controller type, but only while the IP port box
    ''' is empty or whitespace. Once a port is present, for example after the first change fills in
    ''' 23, later type changes alter nothing until the box is cleared.
    ''' </summary>
    Private Sub cboControllerType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboControllerType.SelectedIndexChanged
        If txtIPPort.Text.Trim.Length >= 1 Then

        Else
            rbtDefaultPhone.Enabled = True
            lblControllerPhone.Enabled = True
            txtControllerPhone.Enabled = True
            lblModemPort.Enabled = True
            cboModemPort.Enabled = True

            ' Indexes follow the order the form load adds the type names. Indexes 0–1 get port 23,
            ' 4–6 get port 80, and 2–3 fall to the Else branch with port 3001. Only the Else
            ' branch enables the direct serial port and its radio button.
            If cboControllerType.SelectedIndex = 0 Or cboControllerType.SelectedIndex = 1 Then
                grpMultiflexPwd.Visible = False
                grpASFlexPwd.Visible = False
                txtIPPort.Text = CStr(23)
                cboSerialPort.Enabled = False
                rbtDefaultDirect.Enabled = False
            ElseIf cboControllerType.SelectedIndex = 4 Or cboControllerType.SelectedIndex = 5 Or cboControllerType.SelectedIndex = 6 Then
                txtIPPort.Text = CStr(80)
                cboSerialPort.Enabled = False
                rbtDefaultDirect.Enabled = False
                rbtDefaultPhone.Enabled = True
                lblModemPort.Enabled = True
                cboModemPort.Enabled = True
            Else
                grpMultiflexPwd.Visible = False
                grpASFlexPwd.Visible = False
                txtIPPort.Text = CStr(3001)
                cboSerialPort.Enabled = True
                rbtDefaultDirect.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the panel changes; the tree and any node added for the controller are left as they are.
    ''' </summary>
    Private Sub btnCancelController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelController.Click
        ShowComponentPanel("default")
    End Sub
    Private Sub btnExitComponentSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExitComponentSetup.Click
        Me.Close()
    End Sub
    Private Sub btnNewSystem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewSystem.Click
        AddSystemToNode()
    End Sub
    ''' <summary>
    ''' Adds an unsaved system node under whatever node is selected, so selectedSeldatixNode must
    ''' not be Nothing. Image pair 4/5 is the system pair also used by AddSystemsOLEDB.
    ''' </summary>
    Private Sub AddSystemToNode()
        Dim NewNode As New seldatixNode

        NewNode.Text = "New System"
        NewNode.nodeType = NODE_SYSTEM
        ' With the root selected the parent ID is -1, the nodeIndex the root gets in
        ' FillSeldatixTreeNew.
        NewNode.nodeParentID = selectedSeldatixNode.nodeIndex

        ' Set node to display proper images
        NewNode.ImageIndex = 4
        NewNode.SelectedImageIndex = 5

        ' Add node as a child of the currently selected node
        selectedSeldatixNode.Nodes.Add(NewNode)
        ' Setting SelectedNode raises AfterSelect, which points selectedSeldatixNode at the new
        ' node. Later steps therefore work on the new node, not on its parent.
        Me.tvSeldatixExplorer.SelectedNode = NewNode

        ClearSystemFields()
        ShowComponentPanel("system")
    End Sub
    Private Sub btnNewController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewController.Click
        AddControllerToNode()
    End Sub
    ''' <summary>
    ''' Mirrors AddSystemToNode, but uses the controller image pair 2/3 and records the selected
    ''' node's index as the parent.
    ''' </summary>
    Private Sub AddControllerToNode()
        Dim NewNode As New seldatixNode

        NewNode.Text = "New Controller"
        NewNode.nodeType = NODE_CONTROLLER
        NewNode.nodeParentID = selectedSeldatixNode.nodeIndex

        ' Set node to display proper images
        NewNode.ImageIndex = 2
        NewNode.SelectedImageIndex = 3

        'Add node as a child of the currently selected node
        selectedSeldatixNode.Nodes.Add(NewNode)
        Me.tvSeldatixExplorer.SelectedNode = NewNode

        ' With the new controller selected, neither a controller nor a system can be added under
        ' it until another node's panel re-enables the buttons.
        btnNewController.Enabled = False
        btnNewSystem.Enabled = False
        ClearControllerFields()
        ShowComponentPanel("CONTROLLER")
    End Sub
    ''' <summary>
    ''' Unlike systems and controllers, these two buttons only switch panels and add no tree node.
    ''' </summary>
    Private Sub btnNewManTestGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewManTestGroup.Click
        ShowComponentPanel("MANUALTESTGROUP")
    End Sub
    Private Sub btnNewManTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewManTest.Click
        ShowComponentPanel("MANUALTEST")
    End Sub
    Private Sub frmComponentSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim success As Boolean
        Dim strSystemHelpInfo As String
        Dim strHelpInfo As String

        ' If the connection cannot be opened, by a False result or an exception, the form closes
        ' before any tree or list is filled.
        Try
            success = dwPublic.NewConnection()
            If Not success Then
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
            Exit Sub
        End Try

        ' The tree is filled while the connection from NewConnection is open. It is closed right
        ' after, so the later handlers open their own.
        success = FillSeldatixTreeNew(tvSeldatixExplorer)
        ' Nodes(0) is the root node added by FillSeldatixTreeNew.
        tvSeldatixExplorer.Nodes(0).Expand()

        dwPublic.CloseConnection()

        ' The order of these entries fixes the index ranges tested in
        ' cboControllerType_SelectedIndexChanged; inserting or reordering names shifts which port
        ' each type gets.
        cboControllerType.Items.Add("M5 MultiFlex")
        cboControllerType.Items.Add("M10 MultiFlex")
        cboControllerType.Items.Add("AS")
        cboControllerType.Items.Add("Flex")
        cboControllerType.Items.Add("Aegis")
        cboControllerType.Items.Add("DCM")
        cboControllerType.Items.Add("ProMix")

        ' Assigning SelectedIndex raises SelectedIndexChanged, so with an empty port box this
        ' applies the index-1 defaults, including port 23.
        cboControllerType.SelectedIndex = 1 ' default to M10

        'Fill in the combo boxes which contain Directly Connected Comm Ports
        Dim loop1 As Integer
        ' Both combo boxes get the same eight entries, COM1 through COM8, so item index n maps to
        ' port n+1.
        For loop1 = 1 To 8
            cboSerialPort.Items.Add("COM" & loop1)
            cboModemPort.Items.Add("COM" & loop1)
        Next

        strSystemHelpInfo = String.Empty
        strHelpInfo = String.Empty

        strSystemHelpInfo = "Summary:"
        strSystemHelpInfo &= vbCrLf & "1. Systems are to be used as holding cells to organize your controllers."
        strSystemHelpInfo &= vbCrLf & "2. Systems can be stored in other Systems"
        strSystemHelpInfo &= vbCrLf & vbCrLf & "Add a System:"
        strSystemHelpInfo &= vbCrLf & "1. Click the Seldatix Explorer icon or another System that you would like to add a System to"
        strSystemHelpInfo &= vbCrLf & "2. Click the System icon"
        strSystemHelpInfo &= vbCrLf & "3. Enter in the System information in the provided text boxes"
        strSystemHelpInfo &= vbCrLf & "4. Click the Apply button"
        strSystemHelpInfo &= vbCrLf & vbCrLf & "Edit a System:"
        strSystemHelpInfo &= vbCrLf & "1. Click the System thay you want to edit"
        strSystemHelpInfo &= vbCrLf & "2. Make necessary changes in the provided text boxes"
        strSystemHelpInfo &= vbCrLf & "3. Click the Apply button"
        strSystemHelpInfo &= vbCrLf & vbCrLf & "Delete a System:"
        strSystemHelpInfo &= vbCrLf & "1. Click the System that you want to delete"
        strSystemHelpInfo &= vbCrLf & "2. Click the Delete button"

        strHelpInfo = "Summary:"
        strHelpInfo &= vbCrLf & "1. A Controller is what you will use to communicate to a physical controller."
        strHelpInfo &= vbCrLf & "2. To interact with your physical controller, you must connect to the physical controller."
        strHelpInfo &= vbCrLf & vbCrLf & "Add a Controller:"
        strHelpInfo &= vbCrLf & "1. Click the System that you would like to add a Controller to"
        strHelpInfo &= vbCrLf & "2. Click the Controller icon"
        strHelpInfo &= vbCrLf & "3. Enter in the Controller information in the provided text boxes"
        strHelpInfo &= vbCrLf & "4. Click the Apply button"
        strHelpInfo &= vbCrLf & vbCrLf & "Connect to a Controller:"
        strHelpInfo &= vbCrLf & "1. Right-Click the Controller that you want to connect to"
        strHelpInfo &= vbCrLf & "2. Click Connect to Controller"
        strHelpInfo &= vbCrLf & vbCrLf & "Edit a Controller:"
        strHelpInfo &= vbCrLf & "1. Click the Controller thay you want to edit"
        strHelpInfo &= vbCrLf & "2. Make necessary changes in the provided text boxes"
        strHelpInfo &= vbCrLf & "3. Click the Apply button"
        strHelpInfo &= vbCrLf & vbCrLf & "Delete a Controller:"
        strHelpInfo &= vbCrLf & "1. Click the Controller that you want to delete"
        strHelpInfo &= vbCrLf & "2. Click the Delete button"

        Me.rtbSystemHelp.Text = strSystemHelpInfo
        rtbControllerHelp.Text = strHelpInfo

        ShowComponentPanel("DEFAULT")

        ' Default schedule for a controller with no saved auto-poll record: monthly on day 1,
        ' inactive, full history range, no weekday flags. apply uses it for the summary when the
        ' node has no positive ID.
        AutoPollStruct.autoPollID = 0
        AutoPollStruct.controllerID = 0
        AutoPollStruct.dayOfMonth = 1
        AutoPollStruct.everyXDay = 1
        AutoPollStruct.everyXHour = 1
        AutoPollStruct.everyXWeek = 1
        AutoPollStruct.getActiveAlarms = True
        AutoPollStruct.getDataHistory = True
        AutoPollStruct.historyRangeID = AUTOPOLLRANGE_ALL
        AutoPollStruct.isActive = False
        AutoPollStruct.lastDayOfMonth = False
        AutoPollStruct.recurTypeID = AUTOPOLLRECURTYPE_MONTHLY
        AutoPollStruct.runOnSun = False
        AutoPollStruct.runOnMon = False
        AutoPollStruct.runOnTue = False
        AutoPollStruct.runOnWed = False
        AutoPollStruct.runOnThu = False
        AutoPollStruct.runOnFri = False
        AutoPollStruct.runOnSat = False
        AutoPollStruct.changesHaveBeenMade = False
        AutoPollStruct.startDate = Date.Now
    End Sub
    ''' <summary>
    ''' Creates the root, with index -1, and fills it with top-level records first: controllers,
    ''' then systems (each recursing into its own children), then test groups. The root is attached
    ''' to the TreeView only after all children exist. Passing "" selects rows whose parent column
    ''' is NULL.
    ''' </summary>
    Function FillSeldatixTreeNew(ByVal curTreeview As TreeView) As Boolean

        Dim booRetVal As Boolean

        tvParent = New seldatixNode
        tvParent.Text = "Seldatix Components"
        tvParent.nodeType = NODE_ROOT
        tvParent.nodeIndex = -1
        tvParent.ImageIndex = 0
        tvParent.SelectedImageIndex = 0

        curTreeview.ShowRootLines = False

        ' Fill controllers
        booRetVal = AddControllersOLEDB(tvParent, "")

        ' Fill systems
        booRetVal = AddSystemsOLEDB(tvParent, "")

        ' Fill manual test groups
        booRetVal = AddTestGroupsOLEDB(tvParent, "")

        ' HideSelection False keeps the selected node highlighted when the tree loses focus, for
        ' example while editing panel fields.
        curTreeview.Nodes.Add(tvParent)
        curTreeview.HideSelection = False
        curTreeview.Refresh()

        tvParent.Expand()
    End Function
    ''' <summary>
    ''' Records the event's node as current, like AfterSelect does, but without its Nothing check or
    ''' font change.
    ''' </summary>
    Private Sub SetSelectedSeldatixNode(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        selectedSeldatixNode = e.Node
    End Sub
    Private Sub tvSeldatixExplorer_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSeldatixExplorer.AfterSelect

        selectedSeldatixNode = e.Node

        ' Mono raises AfterSelect with no node once the tree has been rebuilt.
        If selectedSeldatixNode Is Nothing Then
            Exit Sub
        End If

        ' A node with index 0 is drawn in italics and every other selected node in regular style.
        ' The font is set only on the node being selected, so a previously italic node keeps its
        ' font.
        If selectedSeldatixNode.nodeIndex = 0 Then
            selectedSeldatixNode.NodeFont = New Font(Me.tvSeldatixExplorer.Font, FontStyle.Italic)
            tvSeldatixExplorer.HideSelection = False
        Else
            selectedSeldatixNode.NodeFont = New Font(Me.tvSeldatixExplorer.Font, FontStyle.Regular)
        End If
    End Sub
    ''' <summary>
    ''' Switches the panel and the four add buttons to match the selected node's type. Only
    ''' controller and system nodes load a saved record, and only when their index is not 0.
    ''' </summary>
    Private Sub ShowSelectedNodePanel()

        ' If there is no node, the reshow
        If selectedSeldatixNode Is "" Or selectedSeldatixNode Is Nothing Then
            Exit Sub
        End If

        Dim boolRetVal As Boolean

        Select Case selectedSeldatixNode.nodeType
            ' Reset to default panel
            Case NODE_ROOT
                ShowComponentPanel("DEFAULT")
                btnNewSystem.Enabled = True
                btnNewController.Enabled = False
                btnNewManTestGroup.Enabled = True
                btnNewManTest.Enabled = False

            ' Show the controller panel, disable all buttons
            Case NODE_CONTROLLER
                ShowComponentPanel("CONTROLLER")
                btnNewSystem.Enabled = False
                btnNewController.Enabled = False
                btnNewManTestGroup.Enabled = False
                btnNewManTest.Enabled = False
                If CDbl(selectedSeldatixNode.nodeIndex.ToString) <> 0 Then
                    boolRetVal = FillCurrentController()
                End If

            ' Show the system panel, enable the 3 add buttons
            Case NODE_SYSTEM
                ' The new-test button is not set here, so it keeps whatever state the previously
                ' shown node type left.
                ShowComponentPanel("SYSTEM")
                btnNewSystem.Enabled = True
                btnNewController.Enabled = True
                btnNewManTestGroup.Enabled = True
                If CDbl(selectedSeldatixNode.nodeIndex.ToString) <> 0 Then
                    boolRetVal = FillCurrentSystem()
                End If

            ' Show the test group panel, disable all but the new test button
            Case NODE_MANUALTESTGROUP
                ShowComponentPanel("MANUALTESTGROUP")
                btnNewSystem.Enabled = False
                btnNewController.Enabled = False
                btnNewManTestGroup.Enabled = False
                btnNewManTest.Enabled = True

            ' Show the manual test panel
            Case NODE_TEST
                ShowComponentPanel("MANUALTEST")
                btnNewSystem.Enabled = False
                btnNewController.Enabled = False
                btnNewManTestGroup.Enabled = False
                btnNewManTest.Enabled = False

            Case Else
                ' Show blank panel
                ShowComponentPanel("DEFAULT")
        End Select

    End Sub

#Region "Tree filling"

    ''' <summary>
    ''' Adds a child node for each undeleted controller of one system, ordered by name. Columns are
    ''' read by position (0 = ID, 1 = object ID, 2 = name), so the SELECT list order must not
    ''' change.
    ''' </summary>
    Public Function AddControllersOLEDB(ByVal topNode As seldatixNode, ByVal strSystemID As String) As Boolean
        Dim drSeldatix As System.Data.DataRow
        Dim dsSeldatix As DataSet
        Dim newID As String
        Dim strSQL As String

        ' Anything non-numeric or below 1 counts as top level. For example, "" or "0" selects
        ' controllers with a NULL system, while "7" selects those with lSystemID = 7.
        If Not IsNumeric(strSystemID) OrElse CDbl(strSystemID) < 1 Then
            ' Add the upper level systems
            strSQL = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController)  WHERE lSystemID IS NULL AND bDeleted = FALSE ORDER BY sControllerName;"
        Else
            strSQL = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController) WHERE bDeleted = FALSE AND lSystemID = " & strSystemID & " ORDER BY sControllerName;"

        End If

        dsSeldatix = New DataSet
        dsSeldatix = dwPublic.QueryWithDataset(strSQL, "tblController")
        ' Create nodes for all holding cells
        For Each drSeldatix In dsSeldatix.Tables(0).Rows
            Dim ptrNode As New seldatixNode
            ptrNode.Text = drSeldatix(2)
            newID = CStr(drSeldatix(0))
            ptrNode.nodeType = NODE_CONTROLLER
            ptrNode.nodeIndex = newID
            ' Top-level controllers get the empty string passed by FillSeldatixTreeNew as their
            ' parent ID.
            ptrNode.nodeParentID = strSystemID
            ptrNode.nodeObjectID = drSeldatix(1)
            ptrNode.ImageIndex = 2
            ptrNode.SelectedImageIndex = 3

            topNode.Nodes.Add(ptrNode)
        Next

    End Function
    ''' <summary>
    ''' Adds each undeleted system under topNode and recurses into it depth-first. A system with ID
    ''' 7 triggers the controller, test group and sub-system queries with 7 as the parent, and each
    ''' child system repeats this. Unlike AddControllersOLEDB, only an exact "" means top level.
    ''' </summary>
    Public Function AddSystemsOLEDB(ByVal topNode As seldatixNode, ByVal strSystemID As String) As Boolean
        Dim drSeldatix As System.Data.DataRow
        Dim dsSeldatix As DataSet
        Dim newID As String
        Dim strSQL As String
        Dim retVal As Boolean

        ' Add the upper level Systems
        If strSystemID = "" Then
            ' Column 0 is the ID and column 1 the name. The extra parent column in the child query
            ' is not read.
            strSQL = "SELECT [lSystemID], [sSystemName] FROM(tblSystem)  WHERE bDeleted = FALSE AND lParentSystemID IS NULL;"
        Else
            strSQL = "SELECT [lSystemID], [sSystemName], [lParentSystemID]FROM(tblSystem)WHERE bDeleted = FALSE AND lParentSystemID = " & strSystemID & ";"
        End If

        dsSeldatix = New DataSet
        dsSeldatix = dwPublic.QueryWithDataset(strSQL, "tblSystem")

        ' Create nodes for all holding cells
        For Each drSeldatix In dsSeldatix.Tables(0).Rows
            Dim ptrNode As New seldatixNode

            ptrNode.Text = drSeldatix(1)
            newID = CStr(drSeldatix(0))
            ptrNode.nodeType = NODE_SYSTEM
            ptrNode.nodeIndex = newID
            ptrNode.ImageIndex = 4
            ptrNode.SelectedImageIndex = 5

            topNode.Nodes.Add(ptrNode)
            ' Add Controllers first so they will ALWAYS display BEFORE sub-systems
            retVal = AddControllersOLEDB(ptrNode, newID)
            retVal = AddTestGroupsOLEDB(ptrNode, newID)
            ' Sub-systems are added last, so they list after the system's controllers and test
            ' groups. The recursion ends when a query returns no child systems.
            retVal = AddSystemsOLEDB(ptrNode, newID)

        Next
        dsSeldatix = Nothing
    End Function
    ''' <summary>
    ''' Same top-level rule as AddSystemsOLEDB (exact ""). Unlike the system and controller queries,
    ''' this query has no bDeleted filter.
    ''' </summary>
    Public Function AddTestGroupsOLEDB(ByVal topNode As seldatixNode, ByVal strSystemID As String) As Boolean
        Dim drSeldatix As System.Data.DataRow
        Dim dsSeldatix As DataSet
        Dim newID As String
        Dim strSQL As String
        Dim retVal As Boolean

        ' Add the upper level test groups
        If strSystemID = "" Then
            strSQL = "SELECT [lManualTestGroupID], [sManualTestGroup] FROM(tblManualTestGroup)  WHERE lSystemID IS NULL;"
        Else
            strSQL = "SELECT [lManualTestGroupID], [sManualTestGroup]FROM(tblManualTestGroup)WHERE lSystemID = " & strSystemID & ";"
        End If

        dsSeldatix = New DataSet
        dsSeldatix = dwPublic.QueryWithDataset(strSQL, "tblSystem")

        ' Create nodes for all holding cells
        For Each drSeldatix In dsSeldatix.Tables(0).Rows
            Dim ptrNode As New seldatixNode

            ptrNode.Text = drSeldatix(1)
            newID = CStr(drSeldatix(0))
            ptrNode.nodeType = NODE_MANUALTESTGROUP
            ptrNode.nodeIndex = newID
            ptrNode.ImageIndex = 6
            ptrNode.SelectedImageIndex = 7

            ' Tests are attached to the group node before the group joins topNode; the order does
            ' not change the result, since both end up in the same subtree.
            retVal = AddTestsOLEDB(ptrNode, newID)
            topNode.Nodes.Add(ptrNode)
        Next
        drSeldatix = Nothing

    End Function
    ''' <summary>
    ''' Adds the undeleted tests of one test group, using image pair 8/9. The group ID is inserted
    ''' into the SQL as text, so it must be a numeric string.
    ''' </summary>
    Private Function AddTestsOLEDB(ByVal curNode As seldatixNode, ByVal strTestGrpId As String) As Boolean
        Dim drSeldatix As System.Data.DataRow
        Dim dsSeldatix As DataSet
        Dim newID As String
        Dim strSQL As String

        strSQL = "SELECT [lTestID], [sTestName]FROM(tblTest)WHERE bDeleted = FALSE AND lManualTestGroupID = " & strTestGrpId & ";"

        dsSeldatix = New DataSet
        dsSeldatix = dwPublic.QueryWithDataset(strSQL, "tblTest")
        ' Create nodes for all holding cells
        For Each drSeldatix In dsSeldatix.Tables(0).Rows
            Dim ptrNode As New seldatixNode
            ptrNode.Text = drSeldatix(1)
            newID = CStr(drSeldatix(0))
            ptrNode.nodeType = NODE_TEST
            ptrNode.nodeIndex = newID
            ptrNode.ImageIndex = 8
            ptrNode.SelectedImageIndex = 9

            curNode.Nodes.Add(ptrNode)
        Next

    End Function

#End Region

    ''' <summary>
    ''' Copies the controller name box into the selected node's label without touching the database.
    ''' </summary>
    Private Sub refreshTree()
        selectedSeldatixNode.Text = txtControllerName.Text
    End Sub

    ''' <summary>
    ''' Runs the default-connection and password steps, each failure showing an advisory message and
    ''' continuing. It then picks insert or update by index and refreshes the schedule summary. It
    ''' writes the alarm schedule's active flag and finally raises AutoPollChanged if an auto-poll
    ''' change was recorded.
    ''' </summary>
    Private Sub btnApplyController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplyController.Click
        Dim strMode As String

        Try
            SelectDefaultConnection()
        Catch ex As Exception
            MsgBox("You may want to select a default connection", MsgBoxStyle.OkOnly)
        End Try

        Try
            SelectDefaultConnectPassword()
        Catch ex As Exception
            MsgBox("You may want to select a default password", MsgBoxStyle.OkOnly)
        End Try

        ' Saved controllers have a positive index. A new node, or any index of 0 or below, is
        ' treated as an insert.
        If selectedSeldatixNode.nodeIndex > 0 Then
            strMode = "update"
        Else
            strMode = "insert"
        End If

        If Not ControllerErrorCheck(strMode) Then
            selectedSeldatixNode.NodeFont = New Font(Me.tvSeldatixExplorer.Font, FontStyle.Regular)
        End If

        ' Refresh the Alarm schedule info text
        If IsNumeric(selectedSeldatixNode.nodeIndex) AndAlso selectedSeldatixNode.nodeIndex > 0 Then
            ' A saved controller's summary comes from its ID; otherwise the in-memory
            ' AutoPollStruct defaults are summarised.
            lblAutoPollInfo.Text = GetAutoPollSchedSummary(selectedSeldatixNode.nodeIndex)
        Else
            lblAutoPollInfo.Text = GetAutoPollSchedSummary(AutoPollStruct)
        End If

        Dim strSQL As String

        Try
            ' Concatenating the Boolean yields "True" or "False". For a checked box and controller
            ' 12, this becomes "... SET bActive = True WHERE lControllerID = 12 AND lRecurTypeID =
            ' " followed by the minutely constant. Only minutely schedules are touched.
            strSQL = "UPDATE tblAutoPoll SET bActive = " & Me.CheckBoxEnableAlarmSchedule.Checked
            strSQL &= " WHERE lControllerID = " & CStr(selectedSeldatixNode.nodeIndex) & " AND lRecurTypeID = " & CStr(AUTOPOLLRECURTYPE_MINUTELY)

            ' The tree was filled on a connection that load already closed, so this opens a new
            ' one; the Finally block closes it even when the update throws.
            dwPublic.NewConnection()

            dwPublic.ExecuteNonQuery(strSQL)
        Catch ex As Exception
            MsgBox("Error updating the active/inactive property of the Alarm Schedule", MsgBoxStyle.Exclamation, "Alarm Schedule Setting Error")
        Finally
            dwPublic.CloseConnection()
        End Try

        If autoPollUpdated = True Then
            RaiseEvent AutoPollChanged()
        End If

        ' The flag is cleared whether or not the event was raised, so one change raises
        ' AutoPollChanged only once.
        autoPollUpdated = False
    End Sub
    ''' <summary>
    ''' Returns ExecuteNonQuery's success flag for inserting one tblObject row of the given type.
    ''' The new row's ID has to be read separately, for example through GetMaxID.
    ''' </summary>
    Public Function InsertNewObject(ByVal objectTypeID As Byte) As Boolean

        Dim success As Boolean
        Dim strInsertSQL As String

        strInsertSQL = "INSERT INTO tblObject (lObjectTypeID) Values(" & objectTypeID & ")"

        success = dwPublic.ExecuteNonQuery(strInsertSQL)

        If success = True Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns the largest value of a column, or 0 if the query fails. On an empty table MAX is
    ''' NULL, CInt throws on DBNull, the message box shows, and currentID stays 0.
    ''' </summary>
    Public Function GetMaxID(ByVal strTableName As String, ByVal strIDField As String) As Integer
        Dim drSystem As System.Data.DataRow
        Dim dsSystem As DataSet
        Dim currentID As Integer
        Dim strSQL As String

        strSQL = "SELECT MAX(" & strIDField & ") As maxID FROM " & strTableName

        dsSystem = New DataSet

        Try
            dsSystem = dwPublic.QueryWithDataset(strSQL, strTableName)
            drSystem = dsSystem.Tables(0).Rows(0)
            currentID = CInt(drSystem(0))

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try

        Return currentID

    End Function
    ''' <summary>
    ''' Marks a controller, then its tests, as deleted rather than removing rows. Answering No skips
    ''' everything, and the function ends with its default result of False.
    ''' </summary>
    Public Function DeleteController(ByVal intControllerID As Integer) As Boolean
        Dim strTestSql As String
        Dim strControllerSQL As String
        Dim result As MsgBoxResult

        result = MsgBox("Are you sure you want to delete this controller?", MsgBoxStyle.YesNo, "Delete Confirmation")

        If result = MsgBoxResult.Yes Then
            If IsNumeric(intControllerID) Then
                Dim success As Boolean
                Dim successTest As Boolean

                strControllerSQL = "UPDATE tblController SET bDeleted = TRUE " & _
                                   "WHERE lControllerID = " & intControllerID

                strTestSql = "UPDATE tblTest SET bDeleted = TRUE " & _
                             "WHERE lControllerID = " & intControllerID
                success = dwPublic.ExecuteNonQuery(strControllerSQL)

                If success = True Then
                    ' Tests are flagged only after the controller update succeeds. If this second
                    ' update fails, the controller stays flagged while its tests do not.
                    successTest = dwPublic.ExecuteNonQuery(strTestSql)

                    If successTest = True Then
                        MsgBox("The Controller and all of its Test's have been successfully deleted", MsgBoxStyle.Information, "Controller Update Success")
                        ShowComponentPanel("System")

                        Return True
                    Else
                        MsgBox("Seldatix was unable to delete the Controller Tests", MsgBoxStyle.Exclamation, "Controller Update Failure")

                        Return False
                    End If

                Else
                    MsgBox("Seldatix was unable to delete the Controller Object", MsgBoxStyle.Exclamation, "Controller Update Failure")

                    Return False

                End If
            Else
                MsgBox("Controller is not defined", MsgBoxStyle.Exclamation, "Controller Update Failure")

                Return False
            End If

        End If

    End Function
    ''' <summary>
    ''' The aggregate query always returns one row. When no controller matches, MAX is NULL,
    ''' ToString gives an empty string, and TryParse fails.
    ''' </summary>
    Private Function GetDefaultModemPort() As Integer
        ' Returns the highest modem port currently used by remote controllers, or 1 if none is found.
        Dim intHighestPort As Integer = 1
        Dim ds As DataSet
        Dim dr As DataRow
        Dim strSql As String = "SELECT MAX(lModemComPort) AS MaxComPort FROM tblController WHERE lDefaultConnectMethodID = 1"

        ds = dwPublic.QueryWithDataset(strSql, "tblController")

        For Each dr In ds.Tables(0).Rows
            ' A failed TryParse sets intHighestPort to 0, so it is reset to 1 to keep the
            ' documented fallback.
            If Not Int32.TryParse(dr("MaxComPort").ToString, intHighestPort) Then
                intHighestPort = 1
            End If
        Next

        Return intHighestPort

    End Function

End Class 'frmComponentSetup
