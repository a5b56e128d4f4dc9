' Drives a tree of systems, controllers, manual test groups and tests together with the form's
' detail panels. Mouse-down sets the shared selectedSeldatixNode, and most handlers here read it:
' the context menu, the delete buttons, the detail loaders and drag-and-drop. A drag runs
' ItemDrag, then DragEnter, then DragOver to accept or reject the move, then DragDrop, which moves
' the node and writes its new parent to the matching table. Status changes such as deletion are
' soft flag updates that spread from a system down to its child systems and their controllers.
' Several actions end by removing tvParent and rebuilding the tree from the database.
Imports System.Data.SqlClient
Imports garlaTro.Timer

Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form

#Region " System Component "

    ''' <summary>
    ''' Loads the selected system into the system panel. The LEFT OUTER JOIN still returns the
    ''' tblSystem row when no tblSystemInfo row exists; in that case every SysI column is DBNull and
    ''' ValidateTextBox turns each one into an empty string.
    ''' </summary>
    Private Function FillCurrentSystem() As Boolean

        Dim strSelect As String = "SELECT Sys.lSystemID,sys.lParentSystemID,Sys.sSystemName,Sys.bActive,"
        strSelect += "SysI.lSystemInfoID,SysI.sStreet,SysI.sCity,SysI.sState,"
        strSelect += "SysI.sZip,SysI.sZip_4,SysI.sCountry,SysI.sPhone,SysI.sIDCode,"
        strSelect += "SysI.sLocationNumber,SysI.sContactName,SysI.sEmail,SysI.sNotes "
        strSelect += "FROM tblSystem Sys LEFT OUTER JOIN tblSystemInfo SysI ON Sys.lSystemID = SysI.lSystemID "
        ' The key is the selected node's nodeIndex, so a node with ID 42 gives "WHERE
        ' Sys.lSystemID = 42".
        strSelect += "WHERE Sys.lSystemID = " & selectedSeldatixNode.nodeIndex


        Dim dataSet As New DataSet

        Try

            dataSet = QueryWithDataset(strSelect, "tblSystemInfo")

            ' ValidateTextBox does not read its control argument; each value comes only from the
            ' named column of the first row.
            Me.txtSystemName.Text = ValidateTextBox(txtSystemName, dataSet, "sSystemName")
            Me.txtSysStreet.Text = ValidateTextBox(txtSysStreet, dataSet, "sStreet")
            Me.txtSysCity.Text = ValidateTextBox(txtSysStreet, dataSet, "sCity")
            Me.txtSysState.Text = ValidateTextBox(txtSysState, dataSet, "sState")
            Me.txtSysCountry.Text = ValidateTextBox(txtSysCountry, dataSet, "sCountry")
            Me.txtSysZip.Text = ValidateTextBox(txtSysZip, dataSet, "sZip")
            Me.txtSysZip4.Text = ValidateTextBox(txtSysZip4, dataSet, "sZip_4")
            Me.txtSysPhone.Text = ValidateTextBox(txtSysPhone, dataSet, "sPhone")
            Me.txtSysIDCode.Text = ValidateTextBox(txtSysIDCode, dataSet, "sIDCode")
            Me.txtSysLocCode.Text = ValidateTextBox(txtSysLocCode, dataSet, "sLocationNumber")
            Me.txtSysContactName.Text = ValidateTextBox(txtSysContactName, dataSet, "sContactName")
            Me.txtSysEmail.Text = ValidateTextBox(txtSysEmail, dataSet, "sEmail")
            Me.txtSysNotes.Text = ValidateTextBox(txtSysNotes, dataSet, "sNotes")

            ' The returned string is converted to Boolean for Checked, so "True" checks the radio
            ' button. An empty string from a null bActive cannot be converted, and the exception
            ' is shown by the Catch below.
            Me.rbtSystemActive.Checked = ValidateTextBox(rbtSystemActive, dataSet, "bActive")

            ' The inactive radio button is always set to the opposite of the active one, so
            ' exactly one of the pair is shown as checked.
            If Me.rbtSystemActive.Checked Then
                Me.rbtSystemInActive.Checked = False
            Else
                Me.rbtSystemInActive.Checked = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            dataSet = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the named column of the first row as a string, or an empty string when the value is
    ''' DBNull.
    ''' </summary>
    Private Function ValidateTextBox(ByVal curTextBox As System.Windows.Forms.Control, ByVal curDataSet As DataSet, ByVal strTableIndex As String) As String

        ' Rows(0) is read before the Try. An empty result therefore raises out of this function to
        ' the caller's handler.
        Dim curDataRow As DataRow = curDataSet.Tables(0).Rows(0)
        Dim curDataColumn As DataColumn

        Try
            ' For an unknown column name the lookup gives Nothing, and IsNull then throws. The
            ' Catch below turns that case into an empty string as well.
            curDataColumn = curDataSet.Tables(0).Columns.Item(strTableIndex)

            If curDataRow.IsNull(strTableIndex) = False Then
                Return curDataRow.Item(strTableIndex)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reports whether the named column of the first row holds DBNull. If the column lookup fails,
    ''' the message is shown and the Boolean default, False, is returned.
    ''' </summary>
    Private Function IsDBValueNull(ByVal dataSet As DataSet, ByVal columnName As String) As Boolean

        Dim curDataRow As DataRow = dataSet.Tables(0).Rows(0)
        Dim curDataColumn As DataColumn

        Try
            curDataColumn = dataSet.Tables(0).Columns.Item(columnName)

            If curDataRow.IsNull(columnName) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads one status column for one record, with table, column, key column and key value all
    ''' spliced into the SQL text. Only the first row is examined; it returns True when that value
    ''' equals True.
    ''' </summary>
    Private Function GetCurrentActiveStatus(ByVal tableName As String, _
                                                          ByVal statusFieldName As String, _
                                                          ByVal idFieldName As String, _
                                                          ByVal idValue As String) As Boolean

        Dim strQuery As String = "SELECT " & statusFieldName
        strQuery += " FROM " & tableName
        strQuery += " WHERE " & idFieldName & " = " & idValue & ";"

        Dim dataSet As New DataSet

        dataSet = QueryWithDataset(strQuery, "StatusTable")

        If dataSet.Tables(0).Rows.Count > 0 Then

            For Each Row As DataRow In dataSet.Tables(0).Rows

                If Row(0) = True Then
                    Return True
                Else
                    Return False
                End If

            Next

        End If

        ' Nothing converts to False for a Boolean, so a missing record reads as not set.
        Return Nothing

    End Function

    ''' <summary>
    ''' Sets a status column on every system whose parent is systemID and on every controller of
    ''' systemID, then recurses into each child system. Each level applies the same two updates one
    ''' layer deeper, so the whole subtree below systemID changes. The system row itself is not
    ''' updated here; btnDeleteSystem_Click updates it separately first.
    ''' </summary>
    Public Function UpdateSystemChildrenStatus(ByVal systemID As Integer, ByVal statusValue As Boolean, ByVal statusFieldName As String) As Boolean

        If IsNumeric(systemID) Then

            ' Update this System and all Controllers belonging to that System
            Dim strUpdate As String = "UPDATE tblSystem"

            ' Boolean concatenation yields "True" or "False". For example, systemID 5, True and
            ' "bDeleted" give "UPDATE tblSystem SET bDeleted = True WHERE lParentSystemID = 5;".
            strUpdate += " SET " & statusFieldName & " = " & statusValue
            strUpdate += " WHERE lParentSystemID = " & systemID & ";"

            Dim blnSuccess As Boolean = dwPublic.ExecuteNonQuery(strUpdate)

            ' The controller update runs whether or not the child-system update succeeded.
            Dim blnControllerSuccess As Boolean = UpdateControllerStatus(systemID, statusFieldName, statusValue)

            ' Update tblSystem children
            If blnSuccess Then

                ' Child IDs are read only after the parent update reported success, so a failed
                ' update stops the descent at this level.
                Dim strSelect As String = "SELECT lSystemID"
                strSelect += " FROM tblSystem"
                strSelect += " WHERE lParentSystemID = " & systemID

                Dim dataSet As New DataSet

                dataSet = QueryWithDataset(strSelect, "tblSystemChildren")

                If dataSet.Tables(0).Rows.Count > 0 Then

                    For Each Row As DataRow In dataSet.Tables(0).Rows

                        ' Recursion depth equals how deeply systems nest beneath systemID.
                        UpdateSystemChildrenStatus(Row(0), statusValue, statusFieldName)

                    Next

                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Sets the given status column on every tblController row whose lSystemID is parentSystemID,
    ''' for example "UPDATE tblController SET bActive = False WHERE lSystemID = 7".
    ''' </summary>
    Public Function UpdateControllerStatus(ByVal parentSystemID As Integer, ByVal statusFieldName As String, ByVal statusValue As Boolean) As Boolean

        Dim intParentSystemID As Integer = parentSystemID
        Dim strUpdate As String = "UPDATE tblController"
        Dim blnValue As Boolean = statusValue

        Dim dataSet As New DataSet
        Dim curResult As Boolean

        strUpdate += " SET " & statusFieldName & " = " & statusValue

        strUpdate += " WHERE lSystemID = " & intParentSystemID
        curResult = dwPublic.ExecuteNonQuery(strUpdate)

    End Function

#End Region


    Public Function setSystemBinding() As Boolean

    End Function

    ''' <summary>
    ''' Mirrors the controller name into the selected node's label as the user types. Clearing the
    ''' box leaves the last non-empty label in place.
    ''' </summary>
    Private Sub txtControllerName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtControllerName.TextChanged

        If txtControllerName.Text.Length > 0 Then
            selectedSeldatixNode.Text = Me.txtControllerName.Text
        End If

    End Sub

    ''' <summary>
    ''' Same live mirroring for a system name, with the same rule that empty text is not copied.
    ''' </summary>
    Private Sub txtSystemName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSystemName.TextChanged

        If txtSystemName.Text.Length > 0 Then
            selectedSeldatixNode.Text = txtSystemName.Text
        End If

    End Sub

    ''' <summary>
    ''' Resets the selected node to the tree's regular font and stores intCurID as its nodeIndex.
    ''' </summary>
    Private Sub SetNodeNormal(ByVal intCurID As Integer)

        selectedSeldatixNode.NodeFont = New Font( _
            tvSeldatixExplorer.Font, FontStyle.Regular)

        selectedSeldatixNode.nodeIndex = intCurID

    End Sub

    ''' <summary>
    ''' Deletes a controller in the database first and touches the tree only when that call
    ''' succeeds. Zero or negative IDs do nothing.
    ''' </summary>
    Public Function RemoveControllerFromTreeView(ByVal controllerID As Integer) As Boolean

        Dim intControllerID As Integer = controllerID

        If IsNumeric(intControllerID) Then

            If intControllerID > 0 Then
                Dim blnDeleteResult As Boolean = DeleteController(intControllerID)

                If blnDeleteResult Then

                    Try

                        ClearControllerFields()

                        ' The parent is captured before Remove, because a removed TreeNode no
                        ' longer reports its former parent.
                        Dim parentNode As New seldatixNode
                        parentNode = selectedSeldatixNode.Parent
                        selectedSeldatixNode.Remove()
                        ' Selecting the parent and refreshing the panel keeps the detail area from
                        ' showing the deleted controller.
                        tvSeldatixExplorer.SelectedNode = parentNode
                        ShowSelectedNodePanel()

                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                End If

            End If

        End If

    End Function

    Private Sub btnDeleteController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteController.Click

        RemoveControllerFromTreeView(selectedSeldatixNode.nodeIndex)

    End Sub

#Region " Drag-Drop "

    ''' <summary>
    ''' Moves the dragged node under the drop target, both in the tree and in the database. The
    ''' dragged node is selectedSeldatixNode, set by MouseDown; the drag data is not read.
    ''' </summary>
    Private Sub tvSeldatixExplorer_DragDrop(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DragEventArgs) Handles tvSeldatixExplorer.DragDrop

        ' Turn off AutoSort for tvSeldatixExplorer
        tvSeldatixExplorer.Sorted = False

        Dim parentNode As New seldatixNode
        Dim draggedNode As New seldatixNode

        ' Selected node is the node to be dragged and dropped.
        ' Use the DoDragDrop method with this node within the TreeView_DragDrop event.
        Dim dropPoint As Point = tvSeldatixExplorer.PointToClient(New Point(e.X, e.Y))
        ' Obtain the node at the drop location.
        parentNode = tvSeldatixExplorer.GetNodeAt(dropPoint)

        ' Rejects a drop onto the dragged node itself or onto any of its descendants, which would
        ' make the node its own ancestor. A Nothing target never reaches this point, because
        ' DragOver sets the effect to None there.
        If Not selectedSeldatixNode.Equals(parentNode) AndAlso Not IsInSubtree(selectedSeldatixNode, parentNode) Then

            ' Remove the node from the old location then add it to the collection.

            draggedNode = selectedSeldatixNode

            ' A TreeNode can belong to only one collection, so it must leave its old parent before
            ' Nodes.Add will accept it.
            selectedSeldatixNode.Remove()

            Try

                parentNode.Nodes.Add(draggedNode)

            Catch ex As Exception

                MsgBox(ex.Message)

            End Try

            parentNode.Expand()
            ' recall that selectedSeldatixNode was removed from collection before being added back - to be dropped in collection - 
            selectedSeldatixNode = parentNode.LastNode

            Dim strParentNodeIndex As String = String.Empty
            Dim strSQL As String = String.Empty

            ' A target whose nodeIndex is below 1 is written as SQL Null. For example, dropping
            ' system 12 there gives "UPDATE tblSystem SET lParentSystemID = Null WHERE lSystemID =
            ' 12".
            If parentNode.nodeIndex < 1 Then
                strParentNodeIndex = "Null"
            Else
                strParentNodeIndex = parentNode.nodeIndex
            End If

            Dim blnResult As Boolean

            ' switch case need the node Dragged as most appropriate target
            Select Case draggedNode.nodeType

                Case NODE_ROOT

                Case NODE_SYSTEM

                    strSQL = "UPDATE tblSystem SET lParentSystemID = " & strParentNodeIndex & _
                                    " WHERE lSystemID = " & draggedNode.nodeIndex

                Case NODE_CONTROLLER

                    strSQL = "UPDATE tblController SET lSystemID = " & _
                            strParentNodeIndex & " WHERE lControllerID = " & _
                            draggedNode.nodeIndex

                Case NODE_MANUALTESTGROUP

                    strSQL = "UPDATE tblManualTestGroup SET lSystemID = " & _
                                strParentNodeIndex & " WHERE lManualTestGroupID = " & _
                                draggedNode.nodeIndex

                Case NODE_TEST

                    strSQL = "UPDATE tblTest SET lManualTestGroupID = " & _
                                strParentNodeIndex & " WHERE lTestID = " & _
                                draggedNode.nodeIndex

            End Select

            blnResult = dwPublic.ExecuteNonQuery(strSQL)

            tvSeldatixExplorer.SelectedNode = selectedSeldatixNode

        End If

        tvSeldatixExplorer.Refresh()

    End Sub

    ''' <summary>
    ''' Walks from curNode up through its parents. It returns True when ancestorNode is met,
    ''' including when curNode is ancestorNode, and False when the root is passed.
    ''' </summary>
    Private Function IsInSubtree(ByVal ancestorNode As TreeNode, ByVal curNode As TreeNode) As Boolean

        Do While curNode IsNot Nothing
            If curNode Is ancestorNode Then Return True
            curNode = curNode.Parent
        Loop

        Return False

    End Function

    ''' <summary>
    ''' Moves curNode in front of the first sibling whose nodeType differs from its own. For
    ''' siblings [System A, System B, Controller C, System D] with D as curNode, C is found at index
    ''' 2 and D is reinserted there, giving [A, B, D, C].
    ''' </summary>
    Private Sub SortTree(ByVal curNode As seldatixNode)

        Dim curParent As seldatixNode = curNode.Parent()
        Dim findNode As seldatixNode
        Dim i As Integer

        For i = 0 To curParent.GetNodeCount(False) - 1

            findNode = curParent.Nodes.Item(i)

            If findNode.nodeType <> curNode.nodeType Then

                ' The loop exits right after changing the collection, so the removal never
                ' disturbs later iterations.
                curParent.Nodes.Remove(curNode)
                curParent.Nodes.Insert(findNode.Index, curNode)
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' The dragged item is not read back from the drag data; DragDrop moves selectedSeldatixNode,
    ''' which MouseDown set when the press began.
    ''' </summary>
    Private Sub tvSeldatixExplorer_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvSeldatixExplorer.ItemDrag

        ' Set the drag node and initiate the DragDrop Kind.Move dragdropeffects.
        DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

    Private Sub tvSeldatixExplorer_DragEnter(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DragEventArgs) Handles tvSeldatixExplorer.DragEnter

        ' Move is accepted on entry; DragOver then narrows the effect by source and target type as
        ' the cursor moves.
        e.Effect = DragDropEffects.Move

        Try

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#Region " Drag Drop - scrolling "

    ''' <summary>
    ''' Runs repeatedly while a drag is over the tree. It scrolls near the edges and decides whether
    ''' the node under the cursor may receive the selected node.
    ''' </summary>
    Private Sub tvSeldatixExplorer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvSeldatixExplorer.DragOver

        ' Set the location (assuming TreeView fills whole form).
        Dim point As Point = tvSeldatixExplorer.PointToClient(Cursor.Position)

        ' See if we need to scroll up or down.
        Const SB_LINEDOWN As Integer = 1
        Const SB_LINEUP As Integer = 0
        Const WM_VSCROLL As Integer = &H115
        ' Within 20 pixels of the bottom or top edge, one WM_VSCROLL line step is sent on each
        ' DragOver event, so holding the cursor there keeps scrolling.
        If ((point.Y + 20) > tvSeldatixExplorer.Height) Then
            SendMessage(tvSeldatixExplorer.Handle, WM_VSCROLL, SB_LINEDOWN, 1)
        ElseIf point.Y < 20 Then
            SendMessage(tvSeldatixExplorer.Handle, WM_VSCROLL, SB_LINEUP, 1)
        End If

        ' Retrieve the node at the drop location.
        Dim targetNode As New seldatixNode
        targetNode = tvSeldatixExplorer.GetNodeAt( _
            tvSeldatixExplorer.PointToClient(New Point(e.X, e.Y)))

        ' Empty space below the nodes is not a valid target, and a None effect prevents DragDrop
        ' from running.
        If targetNode Is Nothing Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' Systems, controllers and manual test groups may be dropped on a system or on the root.
        ' Tests may be dropped only on a manual test group, and the root never moves.
        Select Case selectedSeldatixNode.nodeType

            Case NODE_ROOT

                ' A move (drag and drop) is not possible for the Network parent node.
                e.Effect = DragDropEffects.None

            Case NODE_SYSTEM

                ' System will not drag in any other level (in testing phase)
                If targetNode.nodeType = NODE_SYSTEM Then
                    e.Effect = DragDropEffects.Move
                ElseIf targetNode.nodeType = NODE_ROOT Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If

            Case NODE_CONTROLLER

                ' Controller will not drag in any other
                If targetNode.nodeType = NODE_SYSTEM Then
                    e.Effect = DragDropEffects.Move
                ElseIf targetNode.nodeType = NODE_ROOT Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If

            Case NODE_MANUALTESTGROUP

                If targetNode.nodeType = NODE_SYSTEM Then
                    e.Effect = DragDropEffects.Move
                ElseIf targetNode.nodeType = NODE_ROOT Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If

            Case NODE_TEST

                If targetNode.nodeType = NODE_MANUALTESTGROUP Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If

        End Select

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Rebuilds the context menu on every popup from the selected node's type. MouseDown has
    ''' already selected the node under a right-click.
    ''' </summary>
    Private Sub tvContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvContextMenu.Popup

        If selectedSeldatixNode Is "" Or selectedSeldatixNode Is Nothing Then
            Exit Sub
        End If

        Dim miAddSystem As New MenuItem
        Dim miAddController As New MenuItem
        Dim miAddTestGroup As New MenuItem
        Dim miAddTest As New MenuItem
        Dim miDownloadData As New MenuItem
        Dim miConnect As New MenuItem
        Dim miRefreshSeldatixTree As New MenuItem
        Dim miExportToTrack3 As New MenuItem

        miAddSystem.Text = "Add System"
        AddHandler miAddSystem.Click, AddressOf miAddSystem_click

        miAddController.Text = "Add Controller"
        AddHandler miAddController.Click, AddressOf miAddController_click

        miAddTestGroup.Text = "Add Manual Test Group"
        AddHandler miAddTestGroup.Click, AddressOf miAddTestGroup_click

        miAddTest.Text = "Add Test"
        AddHandler miAddTest.Click, AddressOf miAddTest_click

        miDownloadData.Text = "Download Data"
        miDownloadData.Enabled = True
        AddHandler miDownloadData.Click, AddressOf miDownloadData_click

        miConnect.Text = "Connect to Controller"
        miConnect.Enabled = True
        AddHandler miConnect.Click, AddressOf miConnect_click

        miRefreshSeldatixTree.Text = "Refresh Tree"
        AddHandler miRefreshSeldatixTree.Click, AddressOf miRefresh_click

        miExportToTrack3.Text = "Export Data To Track3..."
        miExportToTrack3.Enabled = True
        AddHandler miExportToTrack3.Click, AddressOf miExportToTrack2_click

        ' The old items are cleared first; otherwise each popup would append another copy of the
        ' items.
        tvContextMenu.MenuItems.Clear()

        Select Case selectedSeldatixNode.nodeType

            ' The root and system nodes offer adding a system or controller; only the root also
            ' offers a refresh. Controllers offer connect and export. Manual test groups and tests
            ' get an empty menu.
            Case NODE_ROOT

                tvContextMenu.MenuItems.Add(miAddSystem)
                tvContextMenu.MenuItems.Add(miAddController)
                tvContextMenu.MenuItems.Add("-")
                tvContextMenu.MenuItems.Add(miRefreshSeldatixTree)

            Case NODE_SYSTEM

                tvContextMenu.MenuItems.Add(miAddSystem)
                tvContextMenu.MenuItems.Add(miAddController)

            Case NODE_CONTROLLER

                tvContextMenu.MenuItems.Add(miConnect)
                tvContextMenu.MenuItems.Add(miExportToTrack3)

            Case NODE_MANUALTESTGROUP

            Case NODE_TEST

        End Select

    End Sub

    ''' <summary>
    ''' The tree is rebuilt by removing the tvParent node and repopulating it from the database.
    ''' </summary>
    Private Sub miRefresh_click(ByVal sender As Object, ByVal e As System.EventArgs)

        tvSeldatixExplorer.Nodes.Remove(tvParent)
        FillSeldatixTreeNew(tvSeldatixExplorer)

    End Sub

    Private Sub miAddSystem_click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddSystemToNode()

    End Sub

    Private Sub miAddController_click(ByVal sender As Object, ByVal e As System.EventArgs)

        AddControllerToNode()

    End Sub

    Private Sub miAddTestGroup_click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub miAddTest_click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub miExportToTrack2_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The export is handled by whoever subscribes to OnExportToTrack2; this form only raises
        ' the event.
        RaiseEvent OnExportToTrack2()
    End Sub

    Private Sub miDownloadData_click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ConnectToController()
        ' The connection itself is handled by subscribers of OnControllerConnect.
        RaiseEvent OnControllerConnect()
    End Sub

    Private Sub miConnect_click(ByVal sender As Object, ByVal e As System.EventArgs)

        ConnectToController()

    End Sub

    ''' <summary>
    ''' Selection is taken on any mouse button, so a right-click selects the node before
    ''' tvContextMenu_Popup reads selectedSeldatixNode, and a drag starts from the node pressed
    ''' here.
    ''' </summary>
    Private Sub tvSeldatixExplorer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvSeldatixExplorer.MouseDown

        ' GetNodeAt returns Nothing over empty space, so clicking there clears the selection. The
        ' panel is still refreshed for that case before the Nothing check.
        selectedSeldatixNode = tvSeldatixExplorer.GetNodeAt(e.X, e.Y)

        tvSeldatixExplorer.SelectedNode = selectedSeldatixNode

        ShowSelectedNodePanel()

        If selectedSeldatixNode Is "" Or selectedSeldatixNode Is Nothing Then
            Exit Sub
        End If

        ' A node whose nodeIndex is 0 is taken out of the tree when pressed. If the removal
        ' throws, the handler simply ends.
        If selectedSeldatixNode.nodeIndex = 0 Then
            Try
                selectedSeldatixNode.Remove()
            Catch ex As Exception
                Exit Sub
            End Try
        End If

    End Sub

    Private Sub btnCancelSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelSystem.Click

        ShowComponentPanel("DEFAULT")

    End Sub

    ''' <summary>
    ''' Soft-deletes the selected system by setting bDeleted, then cascades the flag through
    ''' UpdateSystemChildrenStatus to child systems and their controllers.
    ''' </summary>
    Private Sub btnDeleteSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSystem.Click

        Dim intDeleteResult As Integer

        intDeleteResult = MsgBox("WARNING: Deleting a System results in deleting all of its members." _
                                 & vbCrLf & vbCrLf _
                                 & "Are you sure you want to delete this System?", _
                                     MsgBoxStyle.YesNo, "Delete Confirmation")

        If intDeleteResult = vbYes Then

            Dim blnSuccess As Boolean
            Dim intCurSystemID As Integer = selectedSeldatixNode.nodeIndex
            Dim strUpdate As String

            strUpdate = String.Empty

            strUpdate += "UPDATE tblSystem"
            strUpdate += " SET bDeleted = TRUE"
            strUpdate += " WHERE lSystemID = " & intCurSystemID & ";"

            blnSuccess = ExecuteNonQuery(strUpdate)

            ' Update Active fields in System and Controller table
            UpdateSystemChildrenStatus(intCurSystemID, True, "bDeleted")

            ' The success message reflects only the system's own update, not the cascade.
            If blnSuccess Then
                MsgBox("The System has successfully been deleted", MsgBoxStyle.Information, "System Delete")
            Else
                MsgBox("Unable to delete the System", MsgBoxStyle.Critical, "System Delete")
            End If

        Else
            MsgBox("System remains in tact", MsgBoxStyle.Information, "System Delete")
        End If

        ' The tree is rebuilt whether the user chose Yes or No.
        tvSeldatixExplorer.Nodes.Remove(tvParent)
        FillSeldatixTreeNew(tvSeldatixExplorer)

    End Sub

#Region " Controller Component "

    ''' <summary>
    ''' When no default connection is chosen, one is picked from the filled fields in this order: IP
    ''' address, then phone, then direct. For example, an empty IP and phone "5551234" select the
    ''' phone option.
    ''' </summary>
    Public Function SelectDefaultConnection() As Boolean

        If rbtDefaultDirect.Checked = False And rbtDefaultIP.Checked = False And rbtDefaultPhone.Checked = False Then

            If txtIPAddress.Text.Length > 0 Then

                rbtDefaultIP.Checked = True

            ElseIf txtControllerPhone.Text.Length > 0 Then

                rbtDefaultPhone.Checked = True

            Else

                rbtDefaultDirect.Checked = True

            End If

        End If

    End Function

    ''' <summary>
    ''' When no default login is chosen, the first role with a non-empty password becomes the
    ''' default. If every password is empty, nothing is checked.
    ''' </summary>
    Public Function SelectDefaultConnectPassword() As Boolean

        Select Case cboControllerType.SelectedIndex

            ' Index 1 uses the eight-entry admin-and-users scheme. Every other index, including -1
            ' with nothing selected, uses the three-role scheme.
            Case 1

                ' old Trac2
                If rbtAdminDefault.Checked = False And _
                        rbtUser1Default.Checked = False And _
                            rbtUser2Default.Checked = False And _
                                rbtUser3Default.Checked = False And _
                                    rbtUser4Default.Checked = False And _
                                        rbtUser5Default.Checked = False And _
                                            rbtUser6Default.Checked = False And _
                                                rbtUser7Default.Checked = False Then

                    If txtAdminPwd.Text.Length > 0 Then
                        rbtAdminDefault.Checked = True
                    ElseIf txtUser1Pwd.Text.Length > 0 Then
                        rbtUser1Default.Checked = True
                    ElseIf txtUser2Pwd.Text.Length > 0 Then
                        rbtUser2Default.Checked = True
                    ElseIf txtUser3Pwd.Text.Length > 0 Then
                        rbtUser3Default.Checked = True
                    ElseIf txtUser4Pwd.Text.Length > 0 Then
                        rbtUser4Default.Checked = True
                    ElseIf txtUser5Pwd.Text.Length > 0 Then
                        rbtUser5Default.Checked = True
                    ElseIf txtUser6Pwd.Text.Length > 0 Then
                        rbtUser6Default.Checked = True
                    ElseIf txtUser7Pwd.Text.Length > 0 Then
                        rbtUser7Default.Checked = True
                    End If

                End If

            Case Else

                ' new Trac3
                If rbtConfigDefault.Checked = False And _
                        rbtServiceDefault.Checked = False And _
                                rbtObserveDefault.Checked = False Then

                    If txtConfigPwd.Text.Length > 0 Then
                        rbtConfigDefault.Checked = True
                    ElseIf txtServicePwd.Text.Length > 0 Then
                        rbtServiceDefault.Checked = True
                    ElseIf txtObservePwd.Text.Length > 0 Then
                        rbtObserveDefault.Checked = True
                    End If

                End If

        End Select


    End Function

#End Region

#Region " form binding "

    ''' <summary>
    ''' Brings the named detail panel to the front. The name is upper-cased, so "system" and
    ''' "System" match, and any unknown name falls back to the default panel.
    ''' </summary>
    Public Function ShowComponentPanel(ByVal componentName As String) As Boolean

        Select Case componentName.ToUpper

            Case "SYSTEM"

                pnlSystemInfo.BringToFront()
                txtSystemName.Focus()

            Case "CONTROLLER"

                ' Opening the controller panel always resets the type to index 1, which makes
                ' SelectDefaultConnectPassword use the eight-entry scheme until the user changes
                ' it.
                cboControllerType.SelectedIndex = 1
                pnlControllerInfo.BringToFront()
                txtControllerName.Focus()

            Case "MANUALTESTGROUP"

                pnlManTestGroup.BringToFront()

            Case "MANUALTEST"

                pnlManTest.BringToFront()

            Case "DEFAULT"

                pnlCompSetupDefault.BringToFront()

            Case Else

                pnlCompSetupDefault.BringToFront()

        End Select


    End Function

#End Region

#Region " Manual Test Component "
    ''' <summary>
    ''' This button only rebuilds the tree from the database; no delete statement is issued here.
    ''' </summary>
    Private Sub btnDeleteManTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteManTest.Click

        tvSeldatixExplorer.Nodes.Remove(tvParent)
        FillSeldatixTreeNew(tvSeldatixExplorer)

    End Sub

#End Region

    ''' <summary>
    ''' Opens the auto-poll setup dialog for the selected controller.
    ''' </summary>
    Private Sub btnAutoPollSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoPollSetup.Click

        Dim lngControllerID As Integer

        ' A positive nodeIndex is used as the controller ID; otherwise -9999 is passed to
        ' FillControllerAutoPollStruct.
        If (IsNumeric(selectedSeldatixNode.nodeIndex) = True) AndAlso (selectedSeldatixNode.nodeIndex > 0) Then

            lngControllerID = selectedSeldatixNode.nodeIndex

        Else

            lngControllerID = -9999

        End If

        ' Clearing the shared struct first means a failed fill cannot leave the previous
        ' controller's settings in place.
        AutoPollStruct = Nothing

        Try
            AutoPollStruct = FillControllerAutoPollStruct(lngControllerID)
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' If the struct cannot be built, the dialog is not opened.
            Exit Sub
        End Try

        Try

            ' The dialog is shown modally and receives the struct together with this form.
            fAutoPollSetup = New frmAutoPollSetup(AutoPollStruct, Me)

            fAutoPollSetup.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

End Class
