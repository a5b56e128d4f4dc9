Imports System.Reflection
Imports dbWrapper
Imports Seldatix.TestSupport
Imports Torlelio.Seldatix

''' <summary>
''' The Explorer (001 frmComponentSetup) on a fresh database: the form is shown and driven through
''' its own controls and handlers, as a user would.
''' </summary>
Public Class ExplorerTests
    Implements IDisposable

    Private ReadOnly _form As frmComponentSetup

    ''' <summary>
    ''' The database is created before the form is constructed, so the form loads from a fresh
    ''' database and every row a test inserts with Exec is one it reads on Show.
    ''' </summary>
    Public Sub New()
        TestDatabase.Create()
        _form = New frmComponentSetup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the form made in New is disposed here; the second Explorers opened in some tests
        ' are released by their own Using blocks.
        _form.Dispose()
    End Sub

    <Fact>
    Public Sub ApplyingNewSystemAndControllerWritesRowsTheTreeLists()
        Show()
        ' The root node is selected before New System, so the system is made at the top level: the
        ' query below finds its lParentSystemID null.
        ClickNode(_form.tvParent)
        Ctl(Of Button)("btnNewSystem").PerformClick()
        Ctl(Of TextBox)("txtSystemName").Text = "North Plant"
        Ctl(Of TextBox)("txtSysCity").Text = "Springfield"
        Ctl(Of Button)("btnApplySystem").PerformClick()

        Ctl(Of Button)("btnNewController").PerformClick()
        Ctl(Of TextBox)("txtControllerName").Text = "Tower 1"
        Ctl(Of TextBox)("txtIPAddress").Text = "127.0.0.1"
        ' Modal.Run is given the Apply click, and its result is checked as the list of windows
        ' shown during it; an empty list means Apply raised no message.
        Dim seen = Modal.Run(Sub() Ctl(Of Button)("btnApplyController").PerformClick())
        Assert.Empty(seen)

        ' The inner join finds a system only when both its tblSystem row and its tblSystemInfo row
        ' were written, so one row with the typed city proves both tables were written.
        Dim systems = Query("SELECT S.lSystemID, S.lParentSystemID, I.sCity FROM tblSystem S INNER JOIN tblSystemInfo I ON S.lSystemID = I.lSystemID")
        Assert.Equal(1, systems.Rows.Count)
        Assert.True(IsDBNull(systems.Rows(0)("lParentSystemID")))
        Assert.Equal("Springfield", systems.Rows(0)("sCity"))
        Dim controller = Query("SELECT * FROM tblController").Rows(0)
        Assert.Equal(systems.Rows(0)("lSystemID"), controller("lSystemID"))
        Assert.Equal(4, CInt(controller("lControllerTypeID")))      ' M10 MultiFlex, the default type
        Assert.Equal(2, CInt(controller("lDefaultConnectMethodID"))) ' TCP/IP, as an address is given
        ' No port was typed, so this is the value Apply filled in on its own.
        Assert.Equal("23", controller("sIPPort"))
        ' The controller's lObjectID must also have a tblObject row of type 2, and exactly one of
        ' them.
        Assert.Equal(1, Query("SELECT * FROM tblObject WHERE lObjectTypeID = 2 AND lObjectID = " & controller("lObjectID")).Rows.Count)

        ' The saved node now stands for its row: a second Apply updates it.
        Ctl(Of TextBox)("txtControllerName").Text = "Tower 2"
        ' No Modal.Run here: the update is expected to pass without a window, and the count check
        ' after it proves no second controller row was added.
        Ctl(Of Button)("btnApplyController").PerformClick()
        Assert.Equal("Tower 2", Query("SELECT sControllerName FROM tblController").Rows(0)(0))
        Assert.Equal(1, Query("SELECT * FROM tblController").Rows.Count)

        ' A second Explorer reads everything from the database, so these names show that both
        ' Applies were stored, not only held in the first form's tree.
        Using again As New frmComponentSetup()
            again.Show()
            Dim plant = again.tvParent.Nodes(0)
            Assert.Equal("North Plant", plant.Text)
            Assert.Equal("Tower 2", plant.Nodes(0).Text)
            ' Selecting the system node fills its fields from its stored rows, which is why the
            ' city typed earlier comes back.
            ClickNode(plant)
            Assert.Equal("Springfield", Member(Of TextBox)(again, "txtSysCity").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyingGprsControllerByPhoneKeepsGprs()
        ' Three controllers, at root level: one already on method 12, one on method 2 with no
        ' type, and one of type 5 on method 2.
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lDefaultConnectMethodID, sPhoneNumber) VALUES (4, 1, 'Remote', 12, '5550100')")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lDefaultConnectMethodID, sPhoneNumber) VALUES (5, 2, 'Dialled', 2, '5550101')")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lControllerTypeID, lDefaultConnectMethodID, sPhoneNumber) VALUES (6, 3, 'Aegis', 5, 2, '5550102')")
        Show()
        ' For each controller the node is selected, Phone is chosen and Apply is pressed, in ID
        ' order 4, 5, 6.
        For Each name In {"Remote", "Dialled", "Aegis"}
            ClickNode(FindNode(_form.tvParent.Nodes, name))
            Ctl(Of RadioButton)("rbtDefaultPhone").Checked = True
            Ctl(Of Button)("btnApplyController").PerformClick()
        Next
        ' Read back in ID order: the one on 12 keeps 12, the untyped one on 2 gets 1, and the type
        ' 5 one gets 12.
        Assert.Equal("12,1,12", Ids("SELECT lDefaultConnectMethodID FROM tblController ORDER BY lControllerID"))
    End Sub

    <Fact>
    Public Sub DeletingSystemMarksItsChildrenDeleted()
        ' Plant (1) has Cooling (2) as its child, and Other (3) stands apart; each of the three
        ' systems has one controller.
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (1, 'Plant', TRUE)")
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, lParentSystemID, bActive) VALUES (2, 'Cooling', 1, TRUE)")
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (3, 'Other', TRUE)")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lSystemID) VALUES (11, 1, 'In Plant', 1)")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lSystemID) VALUES (12, 2, 'In Cooling', 2)")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lSystemID) VALUES (13, 3, 'In Other', 3)")
        Show()

        ClickNode(FindNode(_form.tvParent.Nodes, "Plant"))
        ' Delete first asks to confirm and then reports success; both texts come back in that
        ' order.
        Dim seen = Modal.Run(Sub() Ctl(Of Button)("btnDeleteSystem").PerformClick())

        Assert.Equal(2, seen.Count)
        Assert.StartsWith("Delete Confirmation", seen(0))
        Assert.Equal("System Delete: The System has successfully been deleted", seen(1))
        ' The child system and both controllers under the deleted tree are marked too, while Other
        ' (3) and its controller 13 stay unmarked.
        Assert.Equal("1,2", Ids("SELECT lSystemID FROM tblSystem WHERE bDeleted = TRUE ORDER BY lSystemID"))
        Assert.Equal("11,12", Ids("SELECT lControllerID FROM tblController WHERE bDeleted = TRUE ORDER BY lControllerID"))
        ' The deleted system's node goes from the tree at once, leaving Other as the only root
        ' child.
        Assert.Equal(1, _form.tvParent.Nodes.Count)
        Assert.Equal("Other", _form.tvParent.Nodes(0).Text)

        ' Refresh Tree on the root, twice in a row, rebuilds the tree and keeps the Explorer. The
        ' right button is pressed on the root, the menu item chosen, and the button let go on the tree.
        Dim tree = Ctl(Of TreeView)("tvSeldatixExplorer")
        For i = 1 To 2
            ' The press point is the centre of the root node's bounds; for example Left 20 and
            ' Width 100 give X = 20 + 100 \ 2 = 70.
            Dim press As New MouseEventArgs(MouseButtons.Right, 1, _form.tvParent.Bounds.Left + _form.tvParent.Bounds.Width \ 2, _form.tvParent.Bounds.Top + _form.tvParent.Bounds.Height \ 2, 0)
            ' OnMouseDown is protected on Control, so it is called by reflection; this raises the
            ' tree's MouseDown as a real right-button press would.
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {press})
            ' ContextMenuItem runs the menu's Popup handler first, so the items exist for the node
            ' pressed on.
            ContextMenuItem("Refresh Tree").PerformClick()
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {press})
        Next
        ' After two refreshes the rebuilt tree still shows only the system that was not deleted.
        Assert.Equal("Other", _form.tvParent.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub DeletingControllerMarksItAndItsTestsDeleted()
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (1, 'Plant', TRUE)")
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (2, 'Other', TRUE)")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lSystemID) VALUES (5, 1, 'Old Unit', 2)")
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName) VALUES (6, 2, 'Kept Unit')")
        ' Test 51 belongs to controller 5 and to the Lab group of Plant; test 61 on the kept
        ' controller 6 must not be touched.
        Exec("INSERT INTO tblManualTestGroup (lManualTestGroupID, sManualTestGroup, lSystemID) VALUES (7, 'Lab', 1)")
        Exec("INSERT INTO tblTest (lTestID, lControllerID, sTestName, lManualTestGroupID) VALUES (51, 5, 'Conductivity', 7)")
        Exec("INSERT INTO tblTest (lTestID, lControllerID, sTestName) VALUES (61, 6, 'pH')")
        Show()
        ' Plant is selected first so its values fill the system fields; the final text check then
        ' shows they were replaced by those of Old Unit's own parent, Other.
        ClickNode(FindNode(_form.tvParent.Nodes, "Plant"))
        ClickNode(FindNode(_form.tvParent.Nodes, "Old Unit"))

        Dim seen = Modal.Run(Sub() Ctl(Of Button)("btnDeleteController").PerformClick())

        Assert.Equal(2, seen.Count)
        Assert.Equal("Controller Update Success: The Controller and all of its Test's have been successfully deleted", seen(1))
        ' Only controller 5 and its test 51 are marked; controller 6 and test 61 stay as they
        ' were.
        Assert.Equal("5", Ids("SELECT lControllerID FROM tblController WHERE bDeleted = TRUE"))
        Assert.Equal("51", Ids("SELECT lTestID FROM tblTest WHERE bDeleted = TRUE"))
        ' The node leaves the open tree without a reload, and the controller fields are cleared.
        Assert.Null(FindNode(_form.tvParent.Nodes, "Old Unit"))
        Assert.Equal("", Ctl(Of TextBox)("txtControllerName").Text)
        Assert.Equal("Other", Ctl(Of TextBox)("txtSystemName").Text) ' the parent's own values, not Plant's
        ' The reloaded tree leaves the deleted test out of its test group too.
        Using again As New frmComponentSetup()
            again.Show()
            ' The Lab group still loads, because only its test was deleted.
            Assert.NotNull(FindNode(again.tvParent.Nodes, "Lab"))
            Assert.Null(FindNode(again.tvParent.Nodes, "Conductivity"))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingControllerOntoSystemOrRootMovesIt()
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (1, 'Plant', TRUE)")
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, bActive) VALUES (2, 'Other', TRUE)")
        Exec("INSERT INTO tblSystem (lSystemID, sSystemName, lParentSystemID, bActive) VALUES (3, 'Cooling', 1, TRUE)")
        ' Unit starts under Other, so each drag moves it somewhere new.
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName, lSystemID) VALUES (11, 1, 'Unit', 2)")
        Show()

        ' Unit is dropped first on Plant and then on the root, whose drop clears its system.
        For Each target In {"Plant", "Seldatix Components"}
            ' Expanding makes every node shown, so the Bounds that Drag uses for the mouse point
            ' are real ones.
            _form.tvParent.ExpandAll()
            ClickNode(FindNode(_form.tvParent.Nodes, "Unit"))
            ' The root target is tvParent itself, the node that stands for the whole tree.
            Assert.Equal(DragDropEffects.Move, Drag(If(target = "Plant", FindNode(_form.tvParent.Nodes, target), _form.tvParent)))
        Next
        ' After the last drop on the root the controller's lSystemID is null.
        Assert.True(IsDBNull(Query("SELECT lSystemID FROM tblController WHERE lControllerID = 11").Rows(0)(0)))
        ' A controller moved to the root is placed after the root's other children.
        Assert.Equal("Unit", _form.tvParent.LastNode.Text)

        ' A system dropped on its own sub-system stays where it is.
        _form.tvParent.ExpandAll()
        ClickNode(FindNode(_form.tvParent.Nodes, "Plant"))
        ' The drop's effect is not checked; only the unchanged row and tree count here.
        Drag(FindNode(_form.tvParent.Nodes, "Cooling"))
        ' Plant keeps no parent, and Cooling keeps Plant as its parent, so a drop into its own
        ' subtree changes neither the row nor the tree.
        Assert.True(IsDBNull(Query("SELECT lParentSystemID FROM tblSystem WHERE lSystemID = 1").Rows(0)(0)))
        Assert.Equal("Plant", FindNode(_form.tvParent.Nodes, "Cooling").Parent.Text)
    End Sub

    <Fact>
    Public Sub AlarmScheduleSetupSavesMinutelyScheduleAndEmailList()
        ' The controller has no system, so its node is found at root level.
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName) VALUES (7, 1, 'Boiler')")
        Show()
        ClickNode(FindNode(_form.tvParent.Nodes, "Boiler"))

        ' The second lambda gets the dialog opened by the click, fills it and applies while it is
        ' shown.
        Dim seen = Modal.Run(Sub() Ctl(Of Button)("ButtonAlarmScheduleSetup").PerformClick(),
            Sub(dialog)
                Member(Of ComboBox)(dialog, "ComboBoxRecurrence").SelectedIndex = 5 ' Every 3 hours
                Member(Of TextBox)(dialog, "txtPassword").Text = "alarmpw"
                For Each address In {"ops@example.com", "chief@example.com"}
                    Member(Of TextBox)(dialog, "TextBoxNotifyEmailAddress").Text = address
                    Member(Of Button)(dialog, "ButtonAddEmailToList").Enabled = True ' as typing does (KeyUp)
                    Member(Of Button)(dialog, "ButtonAddEmailToList").PerformClick()
                Next
                Member(Of Button)(dialog, "ButtonApply").PerformClick()
            End Sub)

        ' The whole run, including the two email adds and Apply, shows one window.
        Assert.Equal(1, seen.Count)
        ' The inner join finds the schedule only if the minutely detail row was written too.
        Dim schedule = Query("SELECT AP.lAutoPollID, AP.lRecurTypeID, AP.sPassword, M.lEveryXMinutes FROM tblAutoPoll AP INNER JOIN tblAutoPoll_Minutely M ON AP.lAutoPollID = M.lAutoPollID WHERE AP.lControllerID = 7")
        Assert.Equal(1, schedule.Rows.Count)
        Assert.Equal(6, CInt(schedule.Rows(0)("lRecurTypeID")))
        ' Every 3 hours is stored as 3 × 60 = 180 minutes.
        Assert.Equal(180, CInt(schedule.Rows(0)("lEveryXMinutes")))
        Assert.Equal("alarmpw", schedule.Rows(0)("sPassword"))
        ' The addresses are sorted by the query, so chief comes before ops whatever order they
        ' were added in.
        Assert.Equal("chief@example.com,ops@example.com", Ids("SELECT sEmailAddress FROM tblAutoPollNotify WHERE lControllerID = 7 AND lAutoPollID = " & schedule.Rows(0)("lAutoPollID") & " ORDER BY sEmailAddress"))
        ' The Explorer's own label is refreshed from the saved schedule without reopening
        ' anything.
        Assert.Equal("Occurs every 180 minutes.", Ctl(Of Label)("LabelAutoPollAlarmInfo").Text)

        ' Opened again, the dialog shows what was saved.
        Dim shown As String = Nothing
        ' This time the handler only reads the combo text and the list count, then closes the
        ' dialog without applying.
        Modal.Run(Sub() Ctl(Of Button)("ButtonAlarmScheduleSetup").PerformClick(),
            Sub(dialog)
                shown = Member(Of ComboBox)(dialog, "ComboBoxRecurrence").Text & "|" & Member(Of ListBox)(dialog, "ListBoxNotificationList").Items.Count
                dialog.Close()
            End Sub)
        Assert.Equal("Every 3 hours|2", shown)
    End Sub

    <Fact>
    Public Sub AutoPollSetupSavesWeeklySchedule()
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName) VALUES (8, 1, 'Tower')")
        Show()
        ClickNode(FindNode(_form.tvParent.Nodes, "Tower"))

        ' Two passes: the first makes a schedule every week, the second reopens it and changes it
        ' to every 3 weeks.
        For Each everyXWeeks In {1, 3}
            ' The handler lambda captures this local copy of the loop value.
            Dim weeks = everyXWeeks
            Dim seen = Modal.Run(Sub() Ctl(Of Button)("btnAutoPollSetup").PerformClick(),
                Sub(dialog)
                    Member(Of RadioButton)(dialog, "rbtWeekly").Checked = True
                    Member(Of NumericUpDown)(dialog, "nudEveryX").Value = weeks
                    Member(Of CheckBox)(dialog, "chkMon").Checked = True
                    Member(Of CheckBox)(dialog, "chkThu").Checked = True
                    ' The label checked at the end shows this time as 6:30 AM.
                    Member(Of DateTimePicker)(dialog, "dtpStartTime").Value = New DateTime(2026, 1, 5, 6, 30, 0)
                    ' An address is added only on the first pass; the check after the loop shows
                    ' it was kept by the second Apply.
                    If weeks = 1 Then
                        Member(Of TextBox)(dialog, "txtNotifyEmail").Text = "ops@example.com"
                        Member(Of Button)(dialog, "btnAddEmail").PerformClick()
                    End If
                    Member(Of Button)(dialog, "btnApply").PerformClick()
                End Sub)
            ' Each pass shows just the one window titled AutoPoll Setup.
            Assert.Equal(New String() {"AutoPoll Setup"}, seen.ToArray())
            ' One weekly row holding the latest value is read after each pass, so the second Apply
            ' updates the schedule rather than adding one; two rows would read "1,3".
            Assert.Equal(CStr(weeks), Ids("SELECT lEveryXWeeks FROM tblAutoPoll_Weekly"))
        Next
        ' The address added for the new schedule is stored under its ID, shown again and kept.
        Assert.Equal("ops@example.com", Ids("SELECT N.sEmailAddress FROM tblAutoPollNotify N INNER JOIN tblAutoPoll AP ON N.lAutoPollID = AP.lAutoPollID AND N.lControllerID = AP.lControllerID WHERE AP.lControllerID = 8"))

        Dim schedule = Query("SELECT AP.lRecurTypeID, W.* FROM tblAutoPoll AP INNER JOIN tblAutoPoll_Weekly W ON AP.lAutoPollID = W.lAutoPollID WHERE AP.lControllerID = 8")
        Assert.Equal(1, schedule.Rows.Count)
        Dim row = schedule.Rows(0)
        Assert.Equal(3, CInt(row("lRecurTypeID")))
        Assert.Equal(3, CInt(row("lEveryXWeeks")))
        ' The bRunOn column of each day is read; only Monday and Thursday are set.
        Assert.Equal("Mon,Thu", String.Join(",", From d In {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"} Where CBool(row("bRunOn" & d))))
        ' The two spaces before "at" are part of the label's text.
        Assert.Equal("Occurs every 3 week(s) on Monday, Thursday,  at 6:30 AM", Ctl(Of Label)("lblAutoPollInfo").Text)
    End Sub

    <Fact>
    Public Sub ConnectExportSmtpAndScheduleChangesReachTheMainWindow()
        Exec("INSERT INTO tblController (lControllerID, lObjectID, sControllerName) VALUES (9, 1, 'Well')")
        Dim requests As New List(Of String)
        ' Each handler records its event in order; ControllerID is read when the event is raised,
        ' after Well is selected.
        AddHandler _form.OnControllerConnect, Sub() requests.Add("connect " & _form.ControllerID)
        AddHandler _form.OnExportToTrack2, Sub() requests.Add("export " & _form.ControllerID)
        AddHandler _form.OnOpenSmtpServer, Sub() requests.Add("smtp")
        AddHandler _form.AutoPollChanged, Sub() requests.Add("autopoll changed")
        Show()
        ClickNode(FindNode(_form.tvParent.Nodes, "Well"))

        Ctl(Of Button)("ButtonConnectToController").PerformClick()
        ContextMenuItem("Export Data To Track3...").PerformClick()
        Modal.Run(Sub() Ctl(Of Button)("ButtonAlarmScheduleSetup").PerformClick(),
            Sub(dialog)
                Member(Of Button)(dialog, "btnOpenSmtp").PerformClick()
                dialog.Close()
            End Sub)
        ' This Apply, before any schedule change, adds nothing to the list.
        Ctl(Of Button)("btnApplyController").PerformClick()
        ' The schedule is applied unchanged, then the controller is applied again; "autopoll
        ' changed" is expected once, as the last request.
        Modal.Run(Sub() Ctl(Of Button)("btnAutoPollSetup").PerformClick(), Sub(dialog) Member(Of Button)(dialog, "btnApply").PerformClick())
        Ctl(Of Button)("btnApplyController").PerformClick()

        Assert.Equal("connect 9|export 9|smtp|autopoll changed", String.Join("|", requests))
    End Sub

#Region " Helpers "

    Private Sub Show()
        _form.Show()
        ' DoEvents processes the messages that showing the form queued, so it is loaded before a
        ' test touches it.
        Application.DoEvents()
    End Sub

    ''' <summary>Presses the mouse on the node, as a user selects it (the tree's MouseDown handler).</summary>
    Private Sub ClickNode(ByVal node As TreeNode)
        ' EnsureVisible expands the node's parents and scrolls to it, and DoEvents lets the tree
        ' lay it out, so its Bounds hold its real place.
        node.EnsureVisible()
        Application.DoEvents()
        ' The click point is the node's centre; Left 40 and Width 60 give X = 40 + 60 \ 2 = 70.
        Dim centre = New System.Drawing.Point(node.Bounds.Left + node.Bounds.Width \ 2, node.Bounds.Top + node.Bounds.Height \ 2)
        ' The handler is private, so it is found by reflection and invoked on the node's form,
        ' with the tree as sender.
        GetType(frmComponentSetup).GetMethod("tvSeldatixExplorer_MouseDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(node.TreeView.FindForm(), New Object() {node.TreeView, New MouseEventArgs(MouseButtons.Left, 1, centre.X, centre.Y, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Drags the selected node over the target and, when the tree allows the move there, drops it
    ''' (the tree's DragOver and DragDrop handlers, the mouse on the target). Returns the effect allowed.
    ''' </summary>
    Private Function Drag(ByVal target As TreeNode) As DragDropEffects
        Dim tree = Ctl(Of TreeView)("tvSeldatixExplorer")
        ' The point lies 2 pixels inside the target's top-left corner, turned into screen
        ' coordinates, as DragEventArgs carry them.
        Dim screen = tree.PointToScreen(New System.Drawing.Point(target.Bounds.Left + 2, target.Bounds.Top + 2))
        ' The cursor is moved to the same screen point the event gives.
        Cursor.Position = screen
        ' Move is both the allowed effect and the starting effect, so DragOver must lower it to
        ' None to refuse.
        Dim e As New DragEventArgs(New DataObject(), 0, screen.X, screen.Y, DragDropEffects.Move, DragDropEffects.Move)
        For Each handler In {"tvSeldatixExplorer_DragOver", "tvSeldatixExplorer_DragDrop"}
            ' When DragOver has set None the drop handler is not called, and None is returned.
            If e.Effect = DragDropEffects.None Then Exit For
            GetType(frmComponentSetup).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_form, New Object() {tree, e})
        Next
        Return e.Effect
    End Function

    ''' <summary>The item of the tree's context menu with this text, after the menu's Popup handler has built it.</summary>
    Private Function ContextMenuItem(ByVal text As String) As MenuItem
        Dim menu = Ctl(Of ContextMenu)("tvContextMenu")
        ' Popup builds the items for the current selection, so it must run before the items are
        ' searched.
        GetType(frmComponentSetup).GetMethod("tvContextMenu_Popup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_form, New Object() {menu, EventArgs.Empty})
        ' Single fails the test when no item, or more than one, has this text.
        Return menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = text)
    End Function

    ''' <summary>A control of the Explorer: the designer's Friend WithEvents members, read by name.</summary>
    Private Function Ctl(Of T)(ByVal name As String) As T
        ' Controls are read through Member from the Explorer made in New.
        Return Member(Of T)(_form, name)
    End Function

    Private Shared Function Query(ByVal sql As String) As DataTable
        Dim db As New DataAccessOleDbStyle()
        ' The Finally block closes the connection even when the query throws.
        Try
            db.NewConnection()
            ' The result is the first table of the dataset filled under the name "t".
            Return db.QueryWithDataset(sql, "t").Tables(0)
        Finally
            db.CloseConnection()
        End Try
    End Function

    Private Shared Sub Exec(ByVal sql As String)
        Dim db As New DataAccessOleDbStyle()
        db.NewConnection()
        ' A False result from ExecuteNonQuery fails the test at the statement that did not run.
        Assert.True(db.ExecuteNonQuery(sql))
        db.CloseConnection()
    End Sub

    Private Shared Function Ids(ByVal sql As String) As String
        ' The first column of each row is turned to text and joined with commas; no rows give an
        ' empty string.
        Return String.Join(",", From r In Query(sql).Rows.Cast(Of DataRow)() Select CStr(r(0)))
    End Function

#End Region

End Class
