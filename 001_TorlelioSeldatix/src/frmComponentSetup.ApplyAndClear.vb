Imports GarlaTro

Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form

#Region " Data access "

    Private Function QueryWithDataset(ByVal strSql As String, ByVal strTableName As String) As DataSet

        Return dwPublic.QueryWithDataset(strSql, strTableName)

    End Function

    ''' <summary>
    ''' The values are bound in order to the statement's ? placeholders (Nothing is written as Null).
    ''' </summary>
    Private Function ExecuteNonQuery(ByVal strSql As String, ByVal ParamArray values() As Object) As Boolean

        ' Returns dwPublic's success flag. The save routines below chain on it and show their
        ' failure message when it is False.
        Return dwPublic.ExecuteNonQuery(strSql, values)

    End Function

#End Region

#Region " System Component "

    ''' <summary>
    ''' Resets the system panel for a new system. Active is preselected, so a new system is saved as
    ''' active unless the user changes it.
    ''' </summary>
    Private Sub ClearSystemFields()

        txtSystemName.Clear()
        txtSysStreet.Clear()
        txtSysCity.Clear()
        txtSysState.Clear()
        txtSysZip.Clear()
        txtSysZip4.Clear()
        txtSysCountry.Clear()
        txtSysPhone.Clear()
        txtSysIDCode.Clear()
        txtSysLocCode.Clear()
        txtSysContactName.Clear()
        txtSysEmail.Clear()
        txtSysNotes.Clear()
        rbtSystemActive.Checked = True

    End Sub

    ''' <summary>
    ''' Saves the selected system: a new node (nodeIndex 0) gets its tblObject row and a tblSystem
    ''' row under its parent node, a stored one is updated, and a change of its Active flag is passed
    ''' on to its sub-systems and controllers. Its contact info is written as its one tblSystemInfo
    ''' row.
    ''' </summary>
    Private Sub btnApplySystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySystem.Click

        ' Nothing is written without a name, and focus goes to the name box.
        If txtSystemName.Text.Trim.Length = 0 Then
            MsgBox("Please enter a name for the System", MsgBoxStyle.Exclamation, "System Update Failure")
            txtSystemName.Focus()
            Exit Sub
        End If

        ' nodeIndex is the stored lSystemID. A value of 0 marks a node not yet saved, which takes
        ' the insert branch below.
        Dim intSystemID As Integer = selectedSeldatixNode.nodeIndex
        Dim blnSuccess As Boolean

        If intSystemID > 0 Then

            ' Read before the UPDATE, because afterwards the stored flag already equals the radio
            ' button and no change could be detected.
            Dim blnWasActive As Boolean = GetCurrentActiveStatus("tblSystem", "bActive", "lSystemID", intSystemID)

            blnSuccess = ExecuteNonQuery("UPDATE tblSystem SET sSystemName = ?, bActive = ? WHERE lSystemID = ?", _
                                         txtSystemName.Text, rbtSystemActive.Checked, intSystemID)

            ' Children are updated only when the save worked and the flag really changed.
            ' Deactivating an active system passes False to UpdateSystemChildrenStatus, while
            ' saving with the flag unchanged touches no child.
            If blnSuccess AndAlso blnWasActive <> rbtSystemActive.Checked Then
                UpdateSystemChildrenStatus(intSystemID, rbtSystemActive.Checked, "bActive")
            End If

        Else

            ' A system without a positive numeric parent is stored with a Null parent. A parent ID
            ' of "12" becomes 12, while "", "0" or non-numeric text keep DBNull.
            Dim parentID As Object = DBNull.Value
            If IsNumeric(selectedSeldatixNode.nodeParentID) AndAlso CDbl(selectedSeldatixNode.nodeParentID) > 0 Then
                parentID = CInt(selectedSeldatixNode.nodeParentID)
            End If

            ' The object row is inserted first, and its ID is taken as the highest lObjectID. This
            ' requires that no other object row is added between the insert and the read.
            If InsertNewObject(NODE_SYSTEM) Then
                selectedSeldatixNode.nodeObjectID = GetMaxID("tblObject", "lObjectID")
            End If

            blnSuccess = ExecuteNonQuery("INSERT INTO tblSystem (sSystemName, lParentSystemID, bActive, bDeleted) VALUES (?, ?, ?, FALSE)", _
                                         txtSystemName.Text, parentID, rbtSystemActive.Checked)

            If blnSuccess Then
                ' The new system's ID is likewise read as the highest lSystemID straight after the
                ' insert, and is given to SetNodeNormal for the tree node.
                intSystemID = GetMaxID("tblSystem", "lSystemID")
                SetNodeNormal(intSystemID)
            End If

        End If

        ' The info row is deleted and inserted rather than updated, so this works whether or not a
        ' row exists yet. AndAlso skips the insert when the delete fails, and either failure ends
        ' in the error message.
        If blnSuccess Then
            blnSuccess = ExecuteNonQuery("DELETE FROM tblSystemInfo WHERE lSystemID = ?", intSystemID) AndAlso _
                ExecuteNonQuery("INSERT INTO tblSystemInfo (lSystemID, sStreet, sCity, sState, sZip, sZip_4, sCountry, sPhone, sIDCode, sLocationNumber, sContactName, sEmail, sNotes) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                                intSystemID, txtSysStreet.Text, txtSysCity.Text, txtSysState.Text, txtSysZip.Text, txtSysZip4.Text, txtSysCountry.Text, _
                                txtSysPhone.Text, txtSysIDCode.Text, txtSysLocCode.Text, txtSysContactName.Text, txtSysEmail.Text, txtSysNotes.Text)
        End If

        If blnSuccess Then
            ' A regular font marks the node as saved. New Controller is enabled so controllers can
            ' be added under this system.
            selectedSeldatixNode.NodeFont = New Font(tvSeldatixExplorer.Font, FontStyle.Regular)
            btnNewController.Enabled = True
        Else
            MsgBox("Seldatix was unable to save the System", MsgBoxStyle.Exclamation, "System Update Failure")
        End If

    End Sub

#End Region

#Region " Controller Component "

    ''' <summary>
    ''' Empties the controller panel for a new controller: no default connection or password is
    ''' chosen, the modem port is the highest one in use, and no schedule is set.
    ''' </summary>
    Private Sub ClearControllerFields()

        ' The type is unselected before the port is emptied, so that selecting a type afterwards
        ' (ShowComponentPanel) fills in that type's default port.
        cboControllerType.SelectedIndex = -1
        txtControllerName.Clear()
        txtControllerPhone.Clear()
        txtIPAddress.Clear()
        txtIPPort.Clear()
        ' All eleven password boxes are emptied.
        For Each pwd As TextBox In New TextBox() {txtConfigPwd, txtServicePwd, txtObservePwd, txtAdminPwd, _
                txtUser1Pwd, txtUser2Pwd, txtUser3Pwd, txtUser4Pwd, txtUser5Pwd, txtUser6Pwd, txtUser7Pwd}
            pwd.Clear()
        Next
        ' Unchecking every connection and password button leaves none chosen. Unless the user
        ' picks one, ControllerErrorCheck saves the Direct connection and PWD_NONE.
        For Each rbt As RadioButton In New RadioButton() {rbtDefaultIP, rbtDefaultPhone, rbtDefaultDirect, _
                rbtConfigDefault, rbtServiceDefault, rbtObserveDefault, rbtAdminDefault, rbtUser1Default, rbtUser2Default, _
                rbtUser3Default, rbtUser4Default, rbtUser5Default, rbtUser6Default, rbtUser7Default}
            rbt.Checked = False
        Next
        rbtControllerActive.Checked = True

        ' No serial port selected is saved as Null.
        cboSerialPort.SelectedIndex = -1
        If cboModemPort.Items.Count > 0 Then
            ' The selected index is the default port number minus 1, capped at the last item. A
            ' default of 5 with 3 ports listed selects index 2 (port 3), 2 selects index 1, and 0
            ' gives index -1, which is no selection.
            cboModemPort.SelectedIndex = Math.Min(GetDefaultModemPort(), cboModemPort.Items.Count) - 1
        End If

        ' Zero IDs mark that no schedule exists. The schedule checkboxes and buttons stay disabled
        ' until ControllerErrorCheck has saved the controller and enables them.
        AutoPollStruct.autoPollID = 0
        AutoPollStruct.controllerID = 0
        chkEnableAutoPoll.Checked = False
        chkEnableAutoPoll.Enabled = False
        lblAutoPollInfo.Text = "Auto Poll schedule has not yet been established"
        CheckBoxEnableAlarmSchedule.Checked = False
        CheckBoxEnableAlarmSchedule.Enabled = False
        LabelAutoPollAlarmInfo.Text = "AutoPoll Alarms schedule has not yet been established"
        EnableAutoPollButtons(False)
        ButtonConnectToController.Enabled = False

    End Sub

    ''' <summary>
    ''' Checks the controller panel and saves it: strMode "insert" adds the controller's tblObject
    ''' and tblController rows under its parent node, "update" rewrites the stored row (its place in
    ''' the tree is kept; drag and drop moves it). Returns True when there is an error, False once
    ''' saved.
    ''' </summary>
    Private Function ControllerErrorCheck(ByVal strMode As String) As Boolean

        ' Checks run in this order and stop at the first failure, focusing its box. An IP address
        ' or phone number is required only for the matching default connection.
        If txtControllerName.Text.Trim.Length = 0 Then
            MsgBox("Please enter a name for the Controller", MsgBoxStyle.Exclamation, "Controller Update Failure")
            txtControllerName.Focus()
            Return True
        End If
        If rbtDefaultIP.Checked AndAlso txtIPAddress.Text.Trim.Length = 0 Then
            MsgBox("Please enter the IP Address of the Controller", MsgBoxStyle.Exclamation, "Controller Update Failure")
            txtIPAddress.Focus()
            Return True
        End If
        If rbtDefaultPhone.Checked AndAlso txtControllerPhone.Text.Trim.Length = 0 Then
            MsgBox("Please enter the Phone Number of the Controller", MsgBoxStyle.Exclamation, "Controller Update Failure")
            txtControllerPhone.Focus()
            Return True
        End If

        ' The method is Direct unless a button says otherwise. IP gives TCP. Phone gives GPRS for
        ' Aegis, DCM and ProMix, and Modem for the other types, so a Flex set to phone is saved as
        ' Modem.
        Dim connectMethod As Integer = CommInterface.DefConnect.Direct
        If rbtDefaultIP.Checked Then
            connectMethod = CommInterface.DefConnect.TCP
        ElseIf rbtDefaultPhone.Checked AndAlso (cboControllerType.Text = "Aegis" OrElse cboControllerType.Text = "DCM" OrElse cboControllerType.Text = "ProMix") Then
            connectMethod = CommInterface.DefConnect.GPRS
        ElseIf rbtDefaultPhone.Checked Then
            connectMethod = CommInterface.DefConnect.Modem
        End If

        ' The password buttons in the order of CommInterface.PasswordID (Configure = 1).
        Dim pwdID As Integer = PWD_NONE
        Dim pwdButtons() As RadioButton = {rbtConfigDefault, rbtServiceDefault, rbtObserveDefault, rbtAdminDefault, rbtUser1Default, _
            rbtUser2Default, rbtUser3Default, rbtUser4Default, rbtUser5Default, rbtUser6Default, rbtUser7Default}
        ' The ID is the button's index plus PWD_CONFIGURE, so rbtAdminDefault at index 3 gives
        ' PWD_CONFIGURE + 3. With none checked, PWD_NONE stays; if several were checked, the last
        ' one would win.
        For i As Integer = 0 To pwdButtons.Length - 1
            If pwdButtons(i).Checked Then
                pwdID = i + PWD_CONFIGURE
            End If
        Next

        Dim controllerTypeID As Integer
        ' Type text other than these seven leaves controllerTypeID at 0, the Integer default.
        Select Case cboControllerType.Text
            Case "AS"
                controllerTypeID = CONTROLLERTYPE_AS
            Case "Flex"
                controllerTypeID = CONTROLLERTYPE_FLEX
            Case "M5 MultiFlex"
                controllerTypeID = CONTROLLERTYPE_M5
            Case "M10 MultiFlex"
                controllerTypeID = CONTROLLERTYPE_M10
            Case "Aegis"
                controllerTypeID = CONTROLLERTYPE_AEGIS
            Case "DCM"
                controllerTypeID = CONTROLLERTYPE_DCM
            Case "ProMix"
                controllerTypeID = CONTROLLERTYPE_PROMIX
        End Select

        ' Ports are stored 1-based from the list index, so index 0 is port 1. No selection is
        ' stored as Null.
        Dim modemPort As Object = DBNull.Value
        If cboModemPort.SelectedIndex >= 0 Then
            modemPort = cboModemPort.SelectedIndex + 1
        End If
        Dim serialPort As Object = DBNull.Value
        If cboSerialPort.SelectedIndex >= 0 Then
            serialPort = cboSerialPort.SelectedIndex + 1
        End If

        ' The columns and the values must stay in the same order and length, 21 each, because
        ' placeholders are bound by position. Adding a column means adding its value at the same
        ' place.
        Dim columns As String = "lControllerTypeID,sControllerName,bActive,lDefaultConnectMethodID,lDefaultPwdID,sPhoneNumber,sIPAddress,sIPPort," & _
            "lModemComPort,lSerialComPort,sConfigurePassword,sServicePassword,sObserverPassword,sAdminPassword," & _
            "sUser1Password,sUser2Password,sUser3Password,sUser4Password,sUser5Password,sUser6Password,sUser7Password"
        ' Name, phone, IP address and port are trimmed; the passwords are saved exactly as typed.
        Dim values As New ArrayList(New Object() {controllerTypeID, txtControllerName.Text.Trim, rbtControllerActive.Checked, connectMethod, pwdID, _
            txtControllerPhone.Text.Trim, txtIPAddress.Text.Trim, txtIPPort.Text.Trim, modemPort, serialPort, _
            txtConfigPwd.Text, txtServicePwd.Text, txtObservePwd.Text, txtAdminPwd.Text, txtUser1Pwd.Text, txtUser2Pwd.Text, _
            txtUser3Pwd.Text, txtUser4Pwd.Text, txtUser5Pwd.Text, txtUser6Pwd.Text, txtUser7Pwd.Text})

        Dim intControllerID As Integer
        Dim blnSuccess As Boolean

        If strMode = "update" Then

            intControllerID = selectedSeldatixNode.nodeIndex
            ' A GPRS (PPP) controller is shown with the phone option: saved by phone, it stays GPRS.
            Dim strUpdate As String = "UPDATE tblController SET " & columns.Replace(",", " = ?,") & " = ? WHERE lControllerID = ?"
            ' Replacing each comma with " = ?," turns the list into "lControllerTypeID =
            ' ?,...,sUser7Password = ?". The connect method's single placeholder then becomes an
            ' IIF with two. A Modem value on a row stored as GPRS writes GPRS back, and any other
            ' value is written as given.
            strUpdate = strUpdate.Replace("lDefaultConnectMethodID = ?", "lDefaultConnectMethodID = IIF(? = " & CInt(CommInterface.DefConnect.Modem) & _
                " AND lDefaultConnectMethodID = " & CInt(CommInterface.DefConnect.GPRS) & ", " & CInt(CommInterface.DefConnect.GPRS) & ", ?)")
            ' The IIF holds two placeholders, so connectMethod is inserted a second time next to
            ' the first one. The ID for the WHERE clause goes last, giving 23 values for 23
            ' placeholders.
            values.Insert(3, connectMethod)
            values.Add(intControllerID)
            blnSuccess = ExecuteNonQuery(strUpdate, values.ToArray())

        Else

            ' Same parent rule as for a new system: Null unless the parent node ID is numeric and
            ' above 0.
            Dim systemID As Object = DBNull.Value
            If IsNumeric(selectedSeldatixNode.nodeParentID) AndAlso CDbl(selectedSeldatixNode.nodeParentID) > 0 Then
                systemID = CInt(selectedSeldatixNode.nodeParentID)
            End If

            Dim objectID As Integer
            ' If the object insert fails, objectID stays 0 and is still written to the controller
            ' row.
            If InsertNewObject(NODE_CONTROLLER) Then
                objectID = GetMaxID("tblObject", "lObjectID")
            End If

            ' objectID and systemID go first to match lObjectID and lSystemID at the head of the
            ' statement's column list, giving 23 values.
            values.InsertRange(0, New Object() {objectID, systemID})
            ' bDeleted is the literal FALSE, so placeholders are needed for the other 23 values.
            ' The 21 commas each become ",?" and follow "?,?", giving 2 + 21 = 23.
            blnSuccess = ExecuteNonQuery("INSERT INTO tblController (lObjectID,lSystemID,bDeleted," & columns & ") VALUES (?,?,FALSE" & _
                                         New String(","c, values.Count - 2).Replace(",", ",?") & ")", values.ToArray())

            If blnSuccess Then
                ' The new ID is read back as the highest lControllerID and given to the tree node,
                ' along with its object ID.
                intControllerID = GetMaxID("tblController", "lControllerID")
                SetNodeNormal(intControllerID)
                selectedSeldatixNode.nodeObjectID = objectID
            End If

        End If

        ' True means not saved, the same result the validation failures above return.
        If Not blnSuccess Then
            MsgBox("Seldatix was unable to save the Controller", MsgBoxStyle.Exclamation, "Controller Update Failure")
            Return True
        End If

        ' Once saved, the controller has an ID the schedules can refer to. Its auto-poll status is
        ' loaded, and the schedule and connect buttons that ClearControllerFields disabled are
        ' enabled.
        UpdateAutoPollStatus(intControllerID)
        EnableAutoPollButtons(True)
        ButtonConnectToController.Enabled = True

        Return False

    End Function

#End Region

End Class
