' Lets a user build a named formula from selected tests and save it to the database. On load the
' form fills a tree from the database: controllers, systems and manual test groups that have no
' system hang off one root node, each system recursively holds its own controllers, test groups
' and subsystems, and each controller lists its tests. Adding a controller test passes its ID to
' the shared FormulaSetup object, and the list view is rebuilt from that object after every add or
' remove. The expression box feeds FormulaSetup as its text changes. Verify must pass alias and
' syntax checks before Save is enabled, and Save writes the formula row, then one link row per
' selected test.
Option Explicit On 

Imports dbWrapper

Public Class frmFormulaSetup

    ''' <summary>
    ''' Holds the selected tests, expression, unit of measure and query for the formula being built.
    ''' The list view is only a rebuilt view of it, and InsertToDatabase reads its values when
    ''' saving.
    ''' </summary>
    Private FormulaSetup As New FormulaSetup

    ''' <summary>
    ''' One data-access object shared by every tree-loading query and by the save. Of the loaders,
    ''' only AddControllersOLEDB calls NewConnection and CloseConnection around its own query;
    ''' InsertToDatabase does the same around the whole save.
    ''' </summary>
    Private db As New DataAccessOleDbStyle

    ''' <summary>
    ''' Image list index pairs, normal then selected, for each node type. Controller-test nodes take
    ''' the manual-test pair, as the literal numbers 8 and 9.
    ''' </summary>
    Private Const ROOT_NORMAL As Integer = 0
    Private Const ROOT_SELECTED As Integer = 1
    Private Const CONTROLLER_NORMAL As Integer = 2
    Private Const CONTROLLER_SELECTED As Integer = 3
    Private Const SYSTEM_NORMAL As Integer = 4
    Private Const SYSTEM_SELECTED As Integer = 5
    Private Const TESTGROUP_NORMAL As Integer = 6
    Private Const TESTGROUP_SELECTED As Integer = 7
    Private Const MANTEST_NORMAL As Integer = 8
    Private Const MANTEST_SELECTED As Integer = 9
    Private Const CONTROLTEST_NORMAL As Integer = 10
    Private Const CONTROLTEST_SELECTED As Integer = 11

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Methods "

    ''' <summary>
    ''' TreeNode subclass that carries the database identity of each tree entry. The loaders set
    ''' nodeType to root, controller, system, manualtestgroup, manualtest or controllertest, and
    ''' nodeIndex to the row ID, which AddTest reads back.
    ''' </summary>
    Public Class seldatixNode
        Inherits System.Windows.Forms.TreeNode


        Private strSeldatixNodeType As String
        Private strTableName As String

        ''' <summary>
        ''' Row ID of the entity shown, or -1 for the root.
        ''' </summary>
        Private lngAutoindex As Long
        Private strParentID As String
        Private intObjectID As Integer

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

    ''' <summary>
    ''' Adds one node per non-deleted controller of the given system, ordered by name, and fills
    ''' each with its tests. The empty string passed for the root selects controllers that have no
    ''' system instead.
    ''' </summary>
    Public Function AddControllersOLEDB(ByVal topNode As seldatixNode, _
                                     ByVal strSystemID As String) As Boolean

        Dim rowIndex As DataRow
        Dim dsControllerQuery As DataSet
        Dim strControllerQueryString As String

        ' OrElse keeps CDbl from running on non-numeric text. For example, "" stops at IsNumeric,
        ' while "0" passes it and then fails the below-1 test, so both take the IS NULL branch.
        If IsNumeric(strSystemID) = False OrElse CDbl(strSystemID) < 1 Then

            strControllerQueryString = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController) " & _
                                        " WHERE bDeleted = FALSE AND lSystemID IS NULL ORDER BY sControllerName;"

        Else

            strControllerQueryString = "SELECT lControllerID, lObjectID, sControllerName FROM(tblController)" & _
                                        " WHERE bDeleted = FALSE AND lSystemID = " & strSystemID & " ORDER BY sControllerName;"

        End If

        ' The dataset is filled before the loop, so the connection is already closed when
        ' AddControllerTests issues its own query for each controller.
        db.NewConnection()
        dsControllerQuery = db.QueryWithDataset(strControllerQueryString, "tblController")
        db.CloseConnection()

        For Each rowIndex In dsControllerQuery.Tables("tblController").Rows

            Dim curChildNode As seldatixNode = New seldatixNode
            Dim strControllerID As String = CStr(rowIndex("lControllerID"))

            curChildNode.Text = CStr(rowIndex("sControllerName"))
            curChildNode.nodeType = "controller"
            curChildNode.nodeIndex = CLng(strControllerID)
            curChildNode.ImageIndex = CONTROLLER_NORMAL
            curChildNode.SelectedImageIndex = CONTROLLER_SELECTED
            topNode.Nodes.Add(curChildNode)

            ' Tests are loaded right after the controller node is attached, so each controller's
            ' tests sit beneath it.
            Dim ret As Boolean = AddControllerTests(curChildNode, strControllerID)

        Next

        dsControllerQuery = Nothing

    End Function

    ''' <summary>
    ''' Adds a node per test row of the given controller, ordered by test name, then channel. The
    ''' query builds the label as the name followed by the channel in brackets, so a test Flow on
    ''' channel 3 shows as Flow [3].
    ''' </summary>
    Public Function AddControllerTests(ByVal topNode As seldatixNode, _
                                         ByVal strParentControllerID As String) As Boolean

        Dim rowIndex As DataRow
        Dim strTestString As String
        Dim dsTestQuery As DataSet

        strTestString = "Select T.lTestID,  sTestName + ' [' + sChannel + ']' AS chanTestName"
        strTestString = strTestString & " From tblTest T"
        strTestString = strTestString & " Where T.lControllerID = " & strParentControllerID
        strTestString = strTestString & " Order By T.sTestName,T.sChannel;"

        dsTestQuery = db.QueryWithDataset(strTestString, "tblTest")

        For Each rowIndex In dsTestQuery.Tables("tblTest").Rows

            Dim curChildNode As seldatixNode = New seldatixNode

            curChildNode.Text = CStr(rowIndex("chanTestName"))
            ' This type string is what AddTest checks for: only nodes tagged controllertest can be
            ' added to the formula.
            curChildNode.nodeType = "controllertest"
            curChildNode.nodeIndex = CLng(rowIndex("lTestID"))
            curChildNode.ImageIndex = 8
            curChildNode.SelectedImageIndex = 9
            topNode.Nodes.Add(curChildNode)

        Next

        dsTestQuery.Dispose()

    End Function

    ''' <summary>
    ''' Builds the system hierarchy recursively. An empty parent ID loads the top-level systems; any
    ''' other ID loads the children of that system. Each system node receives its controllers, then
    ''' its manual test groups, then its subsystems, so those kinds appear in that order under it.
    ''' The recursion ends at systems that return no child rows.
    ''' </summary>
    Public Function AddSystemsOLEDB(ByVal topNode As seldatixNode, _
                                ByVal strParentSystemID As String) As Boolean

        Dim rowIndex As DataRow
        Dim dsSystemQuery As DataSet
        Dim strSystemQueryString As String

        ' Only the empty string selects root systems. There is no numeric check here, unlike
        ' AddControllersOLEDB, so callers pass either "" or an ID read from lSystemID.
        If strParentSystemID = "" Then

            strSystemQueryString = "SELECT [lSystemID], [sSystemName] FROM(tblSystem) " & _
                                    " WHERE bDeleted = FALSE AND lParentSystemID IS NULL;"
        Else

            strSystemQueryString = "SELECT [lSystemID], [sSystemName], [lParentSystemID]" & _
                            "FROM(tblSystem)" & _
                            "WHERE bDeleted = FALSE AND lParentSystemID = " & strParentSystemID & ";"

        End If

        dsSystemQuery = db.QueryWithDataset(strSystemQueryString, "tblSystem")

        For Each rowIndex In dsSystemQuery.Tables("tblSystem").Rows

            Dim curChildNode As seldatixNode = New seldatixNode
            Dim strSystemID As String = CStr(rowIndex("lSystemID"))

            curChildNode.Text = CStr(rowIndex("sSystemName"))
            curChildNode.nodeType = "system"
            curChildNode.nodeIndex = CLng(strSystemID)
            curChildNode.ImageIndex = SYSTEM_NORMAL
            curChildNode.SelectedImageIndex = SYSTEM_SELECTED

            topNode.Nodes.Add(curChildNode)

            ' The system ID string comes from a database row, so AddControllersOLEDB takes its
            ' lSystemID = branch for every ID of 1 or more.
            Dim ret As Boolean = AddControllersOLEDB(curChildNode, strSystemID)
            ret = AddTestGroupsOLEDB(curChildNode, strSystemID)
            ' Recursive call for the child system. The depth follows the chain of lParentSystemID
            ' links in tblSystem.
            ret = AddSystemsOLEDB(curChildNode, strSystemID)

        Next

        dsSystemQuery = Nothing

    End Function

    ''' <summary>
    ''' Adds a node per non-deleted manual test group of the given system, or groups with no system
    ''' when the ID is empty. AddTestsOLEDB fills each group with its manual tests.
    ''' </summary>
    Public Function AddTestGroupsOLEDB(ByVal topNode As seldatixNode, _
                                       ByVal strSystemID As String) As Boolean

        Dim rowIndex As DataRow
        Dim dsTestGroupQuery As DataSet
        Dim strTestGroupQueryString As String


        If strSystemID = "" Then
            strTestGroupQueryString = "SELECT [lManualTestGroupID], [sManualTestGroup] FROM(tblManualTestGroup) " & _
                                    " WHERE bDeleted = FALSE AND lSystemID IS NULL;"
        Else
            strTestGroupQueryString = "SELECT [lManualTestGroupID], [sManualTestGroup]" & _
                                     "FROM(tblManualTestGroup)" & _
                                     "WHERE bDeleted = FALSE AND lSystemID = " & strSystemID & ";"
        End If

        dsTestGroupQuery = db.QueryWithDataset(strTestGroupQueryString, "tblManualTestGroup")

        For Each rowIndex In dsTestGroupQuery.Tables("tblManualTestGroup").Rows

            Dim curChildNode As seldatixNode = New seldatixNode
            Dim strTestGroupID As String = CStr(rowIndex("lManualTestGroupID"))

            curChildNode.Text = CStr(rowIndex("sManualTestGroup"))
            curChildNode.nodeType = "manualtestgroup"
            curChildNode.nodeIndex = CLng(strTestGroupID)
            curChildNode.ImageIndex = TESTGROUP_NORMAL
            curChildNode.SelectedImageIndex = TESTGROUP_SELECTED

            ' Tests are attached while the group node is still detached, and the group then joins
            ' topNode with its children already in place.
            Dim ret As Boolean = AddTestsOLEDB(curChildNode, strTestGroupID)

            topNode.Nodes.Add(curChildNode)

        Next

        rowIndex = Nothing

    End Function

    ''' <summary>
    ''' Adds a manualtest node for every tblTest row linked to the given group, in the order the
    ''' query returns them. These nodes use the manual-test images, but AddTest ignores them because
    ''' their type is not controllertest.
    ''' </summary>
    Private Function AddTestsOLEDB(ByVal curNode As seldatixNode, _
                                    ByVal strTestGrpId As String) As Boolean

        Dim rowIndex As DataRow
        Dim dsAddTestsQuery As DataSet
        Dim strTestsQueryString As String

        strTestsQueryString = "SELECT [lTestID], [sTestName]" & _
                                "FROM(tblTest)" & _
                                "WHERE lManualTestGroupID = " & strTestGrpId & ";"

        dsAddTestsQuery = db.QueryWithDataset(strTestsQueryString, "tblTest")

        For Each rowIndex In dsAddTestsQuery.Tables("tblTest").Rows

            Dim strTestID As String
            Dim curTestNode As seldatixNode = New seldatixNode

            strTestID = CStr(rowIndex("lTestID"))
            curTestNode.Text = CStr(rowIndex("sTestName"))
            curTestNode.nodeType = "manualtest"
            curTestNode.nodeIndex = CLng(strTestID)
            curTestNode.ImageIndex = MANTEST_NORMAL
            curTestNode.SelectedImageIndex = MANTEST_SELECTED

            curNode.Nodes.Add(curTestNode)

        Next

    End Function

    ''' <summary>
    ''' Builds the whole tree under one detached root node and adds the root to the tree view last.
    ''' Three groups sit directly under the root: controllers with no system, then top-level systems
    ''' with their subtrees, then test groups with no system.
    ''' </summary>
    Public Function FillSeldatixTreeNew(ByVal curTreeview As TreeView) As Boolean

        Dim topNode As seldatixNode = New seldatixNode

        topNode.Text = "Seldatix Components"
        topNode.nodeType = "root"
        ' -1 marks the root, which has no database row.
        topNode.nodeIndex = -1

        curTreeview.ShowRootLines = False

        Dim ret As Boolean = AddControllersOLEDB(topNode, "")
        ret = AddSystemsOLEDB(topNode, "")
        ret = AddTestGroupsOLEDB(topNode, "")

        curTreeview.Nodes.Add(topNode)
        curTreeview.Refresh()

    End Function

#End Region

#Region " Methods: Select Tests "

    ''' <summary>
    ''' Wired to both tree double-click and the Add button. Both act on whichever tree node is
    ''' currently selected.
    ''' </summary>
    Private Sub AddTest_Command(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvExplorer.DoubleClick, btnAddTest.Click
        Call AddTest()
    End Sub

    ''' <summary>
    ''' With no selection nothing happens. Otherwise a controller test's row ID goes to
    ''' FormulaSetup.AddTest, and the list is rebuilt after any selection, even when nothing was
    ''' added.
    ''' </summary>
    Private Sub AddTest()
        Dim theNode As seldatixNode = New seldatixNode
        If tvExplorer.SelectedNode Is Nothing Then
        Else
            ' The assignment works because the loaders create every node in tvExplorer as a
            ' seldatixNode.
            theNode = tvExplorer.SelectedNode
            If theNode.nodeType = "controllertest" Then FormulaSetup.AddTest(CInt(theNode.nodeIndex))
            RefreshSelectedItemsListBox()
        End If
    End Sub

    ''' <summary>
    ''' Collects the hidden Test ID text (sub-item 6) of every selected row and removes them all in
    ''' one FormulaSetup call. It then rebuilds the list, so the view shows only the tests
    ''' FormulaSetup still holds.
    ''' </summary>
    Private Sub RemoveTest()
        If lsvSelectedTests.SelectedItems.Count > 0 Then
            Dim aryTestsToRemove As New ArrayList
            Dim x As Integer
            For x = 0 To lsvSelectedTests.SelectedItems.Count - 1
                aryTestsToRemove.Add(lsvSelectedTests.SelectedItems.Item(x).SubItems.Item(6).Text)
            Next
            FormulaSetup.RemoveTest(aryTestsToRemove)
            RefreshSelectedItemsListBox()
        End If
    End Sub

    ''' <summary>
    ''' Single-ID overload used by the context menu and by list double-click.
    ''' </summary>
    Private Sub RemoveTest(ByVal TestID As Integer)
        FormulaSetup.RemoveTest(TestID)
        RefreshSelectedItemsListBox()
    End Sub

    Private Sub RemoveTest_Command(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveTest.Click
        RemoveTest()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from FormulaSetup in index order, so row x shows test x. The item text is
    ''' sub-item 0, and the six values added after it take indexes 1 to 6 in column order. That
    ''' places the test ID at sub-item 6, the index both removal paths read.
    ''' </summary>
    Private Sub RefreshSelectedItemsListBox()
        lsvSelectedTests.Items.Clear()
        Dim x As Integer
        For x = 0 To FormulaSetup.TestCount - 1
            lsvSelectedTests.Items.Add(FormulaSetup.GetTest(x).TestAlias)
            lsvSelectedTests.Items.Item(x).SubItems.Add(FormulaSetup.GetTest(x).TestName)
            lsvSelectedTests.Items.Item(x).SubItems.Add(FormulaSetup.GetTest(x).Channel)
            lsvSelectedTests.Items.Item(x).SubItems.Add(FormulaSetup.GetTest(x).ParentNameOfTest)
            lsvSelectedTests.Items.Item(x).SubItems.Add(FormulaSetup.GetTest(x).SystemPath)
            lsvSelectedTests.Items.Item(x).SubItems.Add(FormulaSetup.GetTest(x).ParentNameAlias)
            lsvSelectedTests.Items.Item(x).SubItems.Add(CStr(FormulaSetup.GetTest(x).TestID))
        Next
    End Sub

    Private Sub frmFormulaSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillSeldatixTreeNew(Me.tvExplorer)
        ' Nodes(0) is the root added by FillSeldatixTreeNew, so this must follow the fill.
        tvExplorer.Nodes(0).Expand()
        InitializeListView()
    End Sub

    ''' <summary>
    ''' Seven columns matching the seven values per row in RefreshSelectedItemsListBox. The Test ID
    ''' column has width 0, so it stays hidden while still holding the ID read back on removal.
    ''' </summary>
    Private Sub InitializeListView()
        Me.lsvSelectedTests.Columns.Add("Alias", 80, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("I/O", 150, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("I/O ID", 60, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("Controller", 100, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("Site", 80, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("Controller Alias", 100, HorizontalAlignment.Left)
        Me.lsvSelectedTests.Columns.Add("Test ID", 0, HorizontalAlignment.Left)
    End Sub

#End Region

#Region " Methods: Build Formula "

    ''' <summary>
    ''' Closes at once, without the confirmation asked by btnClose.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The context menu opens only when the right-click lands on an item, not on empty list space.
    ''' </summary>
    Private Sub lsvSelectedTests_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvSelectedTests.MouseUp
        Dim itemEvent As ListViewItem

        itemEvent = lsvSelectedTests.GetItemAt(e.X, e.Y)       ' returns the item object
        If Not itemEvent Is Nothing Then
            If e.Button = MouseButtons.Right Then
                ctmSelectedParameters.Show(lsvSelectedTests, New System.Drawing.Point(e.X, e.Y))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first selected row, by the ID in its hidden sub-item 6.
    ''' </summary>
    Private Sub mnuRemoveFromList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveFromList.Click, lsvSelectedTests.DoubleClick
        Dim curSelectedItem As ListViewItem = lsvSelectedTests.SelectedItems.Item(0)
        RemoveTest(CInt(curSelectedItem.SubItems.Item(6).Text))
    End Sub

    ''' <summary>
    ''' Appends the first selected row's alias (its item text) at the end of the expression, not at
    ''' the caret.
    ''' </summary>
    Private Sub mnuAddToExpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddToExpression.Click
        Dim curSelectedItem As ListViewItem = lsvSelectedTests.SelectedItems.Item(0)
        rtbFormulaExpression.AppendText(curSelectedItem.SubItems.Item(0).Text)
    End Sub

    ''' <summary>
    ''' Save is enabled only here. The expression is copied into FormulaSetup and aliases are
    ''' re-cased to match the list. Every token must then be a known alias or a number, and
    ''' CheckFormulaSyntax must return False, since True means bad syntax. With a bad alias, the
    ''' message names only the first invalid token.
    ''' </summary>
    Private Sub btnVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerify.Click
        FormulaSetup.FormulaExpression = rtbFormulaExpression.Text
        ' A rewrite that changes the box text fires TextChanged, which stores the re-cased,
        ' trimmed text in FormulaSetup.FormulaExpression. The syntax check below therefore sees
        ' the re-cased expression.
        Call UpdateAliasCasing()
        Dim aryInvalidAlias As ArrayList = GetBadAliasList()
        If aryInvalidAlias.Count = 0 Then
            ' check syntax
            Dim bolBadSyntax As Boolean = FormulaSetup.CheckFormulaSyntax(FormulaSetup.FormulaExpression)
            If bolBadSyntax Then
                btnSave.Enabled = False
            Else
                btnSave.Enabled = True
            End If
        Else
            MsgBox("You have entered an invalid Alias." & vbCrLf & "Invalid Alias: " & aryInvalidAlias(0), MsgBoxStyle.Critical, "Formula Setup: I/O Alias Error")
        End If
    End Sub

    ''' <summary>
    ''' Splits the expression on the five operator characters and strips parentheses from each
    ''' piece. It keeps any piece that is neither an alias in the list (compared after Trim,
    ''' case-sensitive) nor parseable as a Decimal. Example: with alias T1 listed, "(T1 + 2.5) * X"
    ''' yields "T1 ", " 2.5 " and " X"; the first matches T1, the second parses, and " X" is
    ''' returned.
    ''' </summary>
    Private Function GetBadAliasList() As ArrayList
        Dim aryInvalidTestList As New ArrayList
        Dim newSeparator() As Char = {"*"c, "+"c, "-"c, "/"c, "^"c}
        Dim s As String() = rtbFormulaExpression.Text.Split(newSeparator)
        Dim word As String
        For Each word In s
            word = word.Replace(")", "")
            word = word.Replace("(", "")
            Dim bolFound As Boolean = False
            Dim li As ListViewItem
            For Each li In lsvSelectedTests.Items
                Dim dblValue As Decimal
                ' Numbers are accepted only inside this loop over list items. With no tests in the
                ' list, every piece is reported, numbers included. An empty piece, as between two
                ' adjacent operators, matches nothing and is reported too.
                If word.Trim = li.Text = True Or Decimal.TryParse(word, dblValue) = True Then
                    bolFound = True
                    Exit For
                End If
            Next
            If bolFound = False Then
                aryInvalidTestList.Add(word)
            End If
        Next
        Return aryInvalidTestList
    End Function

    ''' <summary>
    ''' For each alias, replaces case-insensitive matches in the expression with the alias as
    ''' listed, so t1 becomes T1 and the case-sensitive comparison in GetBadAliasList then succeeds.
    ''' The alias acts as a regex pattern, so it also matches inside longer tokens: alias T1 turns
    ''' t12 into T12.
    ''' </summary>
    Private Sub UpdateAliasCasing()
        Dim li As ListViewItem
        For Each li In lsvSelectedTests.Items
            rtbFormulaExpression.Text = System.Text.RegularExpressions.Regex.Replace(rtbFormulaExpression.Text, li.Text, li.Text, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
    End Sub

    ''' <summary>
    ''' Clearing also disables Save, since an empty expression has not been verified.
    ''' </summary>
    Private Sub btnClearFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearFormula.Click
        rtbFormulaExpression.Clear()
        btnSave.Enabled = False
    End Sub

    ''' <summary>
    ''' The operator and parenthesis buttons below append at the end of the expression. TextChanged
    ''' then updates FormulaSetup and disables Save.
    ''' </summary>
    Private Sub AppendText(ByVal Text As String)
        rtbFormulaExpression.AppendText(Text)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AppendText("+")
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtract.Click
        AppendText("-")
    End Sub

    Private Sub btnMultiply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMultiply.Click
        AppendText("*")
    End Sub

    Private Sub btnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDivide.Click
        AppendText("/")
    End Sub

    Private Sub btnExponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExponent.Click
        AppendText("^")
    End Sub

    Private Sub btnClosingParenth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClosingParenth.Click
        AppendText(")")
    End Sub

    Private Sub btnOpenParenth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenParenth.Click
        AppendText("(")
    End Sub

    ''' <summary>
    ''' Blocks typed characters that FormulaSetup.AllowedFormulaChars lacks, while letting control
    ''' keys such as Backspace through. Save is disabled on every key press, even a blocked one.
    ''' </summary>
    Private Sub rtbFormulaExpression_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbFormulaExpression.KeyPress

        If FormulaSetup.AllowedFormulaChars.Contains(e.KeyChar.ToString) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
        btnSave.Enabled = False

    End Sub

    ''' <summary>
    ''' Keeps FormulaSetup.FormulaExpression in step with the box, trimmed. Any change, whether from
    ''' typing, buttons, the menu or re-casing, requires a new Verify before Save.
    ''' </summary>
    Private Sub rtbFormulaExpression_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbFormulaExpression.TextChanged
        FormulaSetup.FormulaExpression = Trim(rtbFormulaExpression.Text)
        btnSave.Enabled = False
    End Sub

    ''' <summary>
    ''' Requires a non-blank name. Since any edit disables Save, the expression saved is the one
    ''' last verified.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If txtFormulaName.Text.Trim.Length > 0 Then
            If InsertToDatabase() Then
                MsgBox("Your formula was successfully saved." & vbCrLf & "To view a report on this formula, select it from the Report Setup page.", MsgBoxStyle.OkOnly, "Formula Saved")
            Else
                MsgBox("Your formula was NOT saved.", MsgBoxStyle.OkOnly, "Formula Setup Error")
            End If
        Else
            MsgBox("Please give your formula a name", MsgBoxStyle.Exclamation, "Formula Setup")
        End If
    End Sub

    ''' <summary>
    ''' Stored trimmed; InsertToDatabase writes it to sUOM.
    ''' </summary>
    Private Sub txtUOM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUOM.TextChanged
        FormulaSetup.UOM = Trim(txtUOM.Text)
    End Sub

    Private Function InsertToDatabase() As Boolean

        ' setup return value
        Dim bolSuccess As Boolean = False

        Dim strIntoFormula As String

        strIntoFormula = "INSERT INTO tblFormula"
        strIntoFormula = strIntoFormula & " (sFormulaName,sFormulaExpression,sFormulaQuery,sFormulaNotes,sUOM)"
        strIntoFormula = strIntoFormula & " VALUES"
        ' Text values are wrapped in single quotes with embedded quotes doubled, so the name
        ' Tank's flow is written as 'Tank''s flow'.
        strIntoFormula = strIntoFormula & " ('" & txtFormulaName.Text.Replace("'", "''") & "',"
        strIntoFormula = strIntoFormula & "'" & FormulaSetup.FormulaExpression.Replace("'", "''") & "',"
        strIntoFormula = strIntoFormula & "'" & FormulaSetup.FormulaQuery.Replace("'", "''") & "',"
        strIntoFormula = strIntoFormula & "'" & txtFormulaNotes.Text.Replace("'", "''") & "',"
        strIntoFormula = strIntoFormula & "'" & FormulaSetup.UOM.Replace("'", "''") & "');"

        ' @@IDENTITY reports the last identity on the current connection, so this query must run
        ' after the insert and before CloseConnection.
        Dim strSelectNewAutoIndex As String = "SELECT @@IDENTITY AS NewFormulaID FROM tblFormula"
        Dim strIntoFormulaTestLink As String

        Try
            Dim curSubRowIndex As DataRow
            Dim dsSelectCurrentID As DataSet

            Dim lngNewFormulaID As Integer
            Dim bolAdded As Boolean
            Dim x As Integer
            Dim intTestID As Integer

            ' open cn
            db.NewConnection()

            ' add the formula
            bolAdded = db.ExecuteNonQuery(strIntoFormula)

            If bolAdded = True Then

                ' get the new formula id
                dsSelectCurrentID = db.QueryWithDataset(strSelectNewAutoIndex, "tNewFormulaID")

                ' lngNewFormulaID starts at 0, so if no row comes back the link inserts are
                ' skipped. When rows do come back, the loop keeps the value from the last one.
                For Each curSubRowIndex In dsSelectCurrentID.Tables("tNewFormulaID").Rows
                    lngNewFormulaID = CInt(curSubRowIndex("NewFormulaID"))
                Next

                ' if we got the new formula id then save the tests to the tblFormulaTestLink
                If lngNewFormulaID > 0 Then
                    For x = 0 To FormulaSetup.TestCount() - 1
                        intTestID = FormulaSetup.GetTest(x).TestID
                        strIntoFormulaTestLink = "INSERT INTO tblFormulaTestLink"
                        strIntoFormulaTestLink = strIntoFormulaTestLink & " (lFormulaID,lTestID)"
                        strIntoFormulaTestLink = strIntoFormulaTestLink & " VALUES ("
                        strIntoFormulaTestLink = strIntoFormulaTestLink & lngNewFormulaID & ","
                        strIntoFormulaTestLink = strIntoFormulaTestLink & intTestID & ")"
                        ' One link row per test, in FormulaSetup's order. Test IDs are integers,
                        ' so they are written unquoted.
                        db.ExecuteNonQuery(strIntoFormulaTestLink)
                    Next
                End If

            End If

            ' Raise the event to update the reports tree view
            If bolAdded Then RaiseEvent OnFormulaEdit()

            ' set the success flag
            bolSuccess = bolAdded

        Catch ex As Exception
            ' bolSuccess is still False here, because it is set only after every insert has
            ' finished.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Save Formula")
        Finally
            db.CloseConnection()
        End Try

        Return bolSuccess

    End Function

    ''' <summary>
    ''' Raised after a save that adds the formula row, so listeners can refresh their report tree.
    ''' </summary>
    Public Event OnFormulaEdit()

    ''' <summary>
    ''' Closes only after the user confirms with Yes.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If MsgBox("Are you sure you want to close the Formula Setup window?", MsgBoxStyle.YesNo, "Close Formula Setup") = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

#End Region

End Class
