Partial Class frmComponentSetup
    Inherits System.Windows.Forms.Form


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComponentSetup))
        Me.grpSeldatixExplorer = New System.Windows.Forms.GroupBox
        Me.btnNewManTest = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnNewManTestGroup = New System.Windows.Forms.Button
        Me.btnNewController = New System.Windows.Forms.Button
        Me.btnNewSystem = New System.Windows.Forms.Button
        Me.tvSeldatixExplorer = New System.Windows.Forms.TreeView
        Me.tvContextMenu = New System.Windows.Forms.ContextMenu
        Me.grpComponentInfo = New System.Windows.Forms.GroupBox
        Me.pnlControllerInfo = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblAutoPollInfo = New System.Windows.Forms.Label
        Me.pnlAutoPollButtons = New System.Windows.Forms.Panel
        Me.btnAutoPollSetup = New System.Windows.Forms.Button
        Me.chkEnableAutoPoll = New System.Windows.Forms.CheckBox
        Me.GroupBoxAlarmSchedule = New System.Windows.Forms.GroupBox
        Me.LabelAutoPollAlarmInfo = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.ButtonAlarmScheduleSetup = New System.Windows.Forms.Button
        Me.CheckBoxEnableAlarmSchedule = New System.Windows.Forms.CheckBox
        Me.LabelHR = New System.Windows.Forms.Label
        Me.ButtonConnectToController = New System.Windows.Forms.Button
        Me.m_DefaultViewGroupBox = New System.Windows.Forms.GroupBox
        Me.m_UseBoardView = New System.Windows.Forms.CheckBox
        Me.m_LiveViewList = New System.Windows.Forms.ComboBox
        Me.pnlControllerButtons = New System.Windows.Forms.Panel
        Me.btnApplyController = New System.Windows.Forms.Button
        Me.btnCancelController = New System.Windows.Forms.Button
        Me.btnDeleteController = New System.Windows.Forms.Button
        Me.grpControllerStatus = New System.Windows.Forms.GroupBox
        Me.rbtControllerInActive = New System.Windows.Forms.RadioButton
        Me.rbtControllerActive = New System.Windows.Forms.RadioButton
        Me.cboControllerType = New System.Windows.Forms.ComboBox
        Me.lblControllerType = New System.Windows.Forms.Label
        Me.txtControllerName = New System.Windows.Forms.TextBox
        Me.lblControllerName = New System.Windows.Forms.Label
        Me.grpControllerConnection = New System.Windows.Forms.GroupBox
        Me.rbtDefaultPhone = New System.Windows.Forms.RadioButton
        Me.rbtDefaultIP = New System.Windows.Forms.RadioButton
        Me.cboModemPort = New System.Windows.Forms.ComboBox
        Me.txtIPAddress = New System.Windows.Forms.TextBox
        Me.lblModemPort = New System.Windows.Forms.Label
        Me.txtIPPort = New System.Windows.Forms.TextBox
        Me.lblIPPort = New System.Windows.Forms.Label
        Me.rbtDefaultDirect = New System.Windows.Forms.RadioButton
        Me.cboSerialPort = New System.Windows.Forms.ComboBox
        Me.txtControllerPhone = New System.Windows.Forms.TextBox
        Me.lblControllerDirect = New System.Windows.Forms.Label
        Me.lblControllerIP = New System.Windows.Forms.Label
        Me.lblControllerPhone = New System.Windows.Forms.Label
        Me.grpMultiflexPwd = New System.Windows.Forms.GroupBox
        Me.rbtUser3Default = New System.Windows.Forms.RadioButton
        Me.rbtUser2Default = New System.Windows.Forms.RadioButton
        Me.rbtUser1Default = New System.Windows.Forms.RadioButton
        Me.rbtAdminDefault = New System.Windows.Forms.RadioButton
        Me.txtUser3Pwd = New System.Windows.Forms.TextBox
        Me.txtUser2Pwd = New System.Windows.Forms.TextBox
        Me.txtUser1Pwd = New System.Windows.Forms.TextBox
        Me.txtAdminPwd = New System.Windows.Forms.TextBox
        Me.lblUser3Pwd = New System.Windows.Forms.Label
        Me.lblUser2Pwd = New System.Windows.Forms.Label
        Me.lblUser1Pwd = New System.Windows.Forms.Label
        Me.lblAdminPwd = New System.Windows.Forms.Label
        Me.rbtUser7Default = New System.Windows.Forms.RadioButton
        Me.rbtUser6Default = New System.Windows.Forms.RadioButton
        Me.rbtUser5Default = New System.Windows.Forms.RadioButton
        Me.rbtUser4Default = New System.Windows.Forms.RadioButton
        Me.txtUser7Pwd = New System.Windows.Forms.TextBox
        Me.txtUser6Pwd = New System.Windows.Forms.TextBox
        Me.txtUser5Pwd = New System.Windows.Forms.TextBox
        Me.txtUser4Pwd = New System.Windows.Forms.TextBox
        Me.lblUser7Pwd = New System.Windows.Forms.Label
        Me.lblUser6Pwd = New System.Windows.Forms.Label
        Me.lblUser5Pwd = New System.Windows.Forms.Label
        Me.lblUser4Pwd = New System.Windows.Forms.Label
        Me.grpASFlexPwd = New System.Windows.Forms.GroupBox
        Me.rbtObserveDefault = New System.Windows.Forms.RadioButton
        Me.rbtServiceDefault = New System.Windows.Forms.RadioButton
        Me.rbtConfigDefault = New System.Windows.Forms.RadioButton
        Me.txtObservePwd = New System.Windows.Forms.TextBox
        Me.txtServicePwd = New System.Windows.Forms.TextBox
        Me.txtConfigPwd = New System.Windows.Forms.TextBox
        Me.lblObservePwd = New System.Windows.Forms.Label
        Me.lblServicePwd = New System.Windows.Forms.Label
        Me.lblConfigPwd = New System.Windows.Forms.Label
        Me.pnlSystemInfo = New System.Windows.Forms.Panel
        Me.pnlSystemButtons = New System.Windows.Forms.Panel
        Me.btnDeleteSystem = New System.Windows.Forms.Button
        Me.btnApplySystem = New System.Windows.Forms.Button
        Me.btnCancelSystem = New System.Windows.Forms.Button
        Me.grpSystemStatus = New System.Windows.Forms.GroupBox
        Me.rbtSystemInActive = New System.Windows.Forms.RadioButton
        Me.rbtSystemActive = New System.Windows.Forms.RadioButton
        Me.btnSysShowContactInfo = New System.Windows.Forms.Button
        Me.grpSysContactInfo = New System.Windows.Forms.GroupBox
        Me.lblSysState = New System.Windows.Forms.Label
        Me.txtSysState = New System.Windows.Forms.TextBox
        Me.lblSysNotes = New System.Windows.Forms.Label
        Me.txtSysNotes = New System.Windows.Forms.TextBox
        Me.lblSysEmail = New System.Windows.Forms.Label
        Me.txtSysEmail = New System.Windows.Forms.TextBox
        Me.lblSysZip4 = New System.Windows.Forms.Label
        Me.txtSysZip4 = New System.Windows.Forms.TextBox
        Me.lblSysContactName = New System.Windows.Forms.Label
        Me.lblSysLocCode = New System.Windows.Forms.Label
        Me.lblSysIDCode = New System.Windows.Forms.Label
        Me.lblSysPhone = New System.Windows.Forms.Label
        Me.lblSysZip = New System.Windows.Forms.Label
        Me.lblSysCountry = New System.Windows.Forms.Label
        Me.lblSysCity = New System.Windows.Forms.Label
        Me.txtSysContactName = New System.Windows.Forms.TextBox
        Me.txtSysLocCode = New System.Windows.Forms.TextBox
        Me.txtSysIDCode = New System.Windows.Forms.TextBox
        Me.txtSysPhone = New System.Windows.Forms.TextBox
        Me.txtSysZip = New System.Windows.Forms.TextBox
        Me.txtSysCountry = New System.Windows.Forms.TextBox
        Me.txtSysCity = New System.Windows.Forms.TextBox
        Me.txtSysStreet = New System.Windows.Forms.TextBox
        Me.lblSysStreet = New System.Windows.Forms.Label
        Me.txtSystemName = New System.Windows.Forms.TextBox
        Me.lblSystemName = New System.Windows.Forms.Label
        Me.pnlCompSetupDefault = New System.Windows.Forms.Panel
        Me.grpControllerHelp = New System.Windows.Forms.GroupBox
        Me.rtbControllerHelp = New System.Windows.Forms.RichTextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.grpSystemHelp = New System.Windows.Forms.GroupBox
        Me.rtbSystemHelp = New System.Windows.Forms.RichTextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnlCompSetupDefaultButtons = New System.Windows.Forms.Panel
        Me.btnExitComponentSetup = New System.Windows.Forms.Button
        Me.pnlManTestGroup = New System.Windows.Forms.Panel
        Me.pnlManTestGroupButtons = New System.Windows.Forms.Panel
        Me.btnManTestGroup = New System.Windows.Forms.Button
        Me.btnApplyManTestGroup = New System.Windows.Forms.Button
        Me.btnDeleteManTestGroup = New System.Windows.Forms.Button
        Me.txtManTestGroupNotes = New System.Windows.Forms.TextBox
        Me.lblManTestGroupNotes = New System.Windows.Forms.Label
        Me.txtManTestGroupName = New System.Windows.Forms.TextBox
        Me.lblManTestGroup = New System.Windows.Forms.Label
        Me.pnlManTest = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDeleteManTest = New System.Windows.Forms.Button
        Me.btnApplyManTest = New System.Windows.Forms.Button
        Me.btnCancelManTest = New System.Windows.Forms.Button
        Me.grpAlarms = New System.Windows.Forms.GroupBox
        Me.lblLoAlarmCorAction = New System.Windows.Forms.Label
        Me.txtLoAlarmCorAction = New System.Windows.Forms.TextBox
        Me.chkLoAlarmNotify = New System.Windows.Forms.CheckBox
        Me.lblLowerAlarm = New System.Windows.Forms.Label
        Me.txtLowerAlarm = New System.Windows.Forms.TextBox
        Me.lblUpAlarmCorAction = New System.Windows.Forms.Label
        Me.txtUpAlarmCorAction = New System.Windows.Forms.TextBox
        Me.chkUpAlarmNotify = New System.Windows.Forms.CheckBox
        Me.lblUpperAlarm = New System.Windows.Forms.Label
        Me.txtUpperAlarm = New System.Windows.Forms.TextBox
        Me.grpManTestLimits = New System.Windows.Forms.GroupBox
        Me.lblLoLimitCorAction = New System.Windows.Forms.Label
        Me.txtLoLimitCorAction = New System.Windows.Forms.TextBox
        Me.chkLoLimitNotify = New System.Windows.Forms.CheckBox
        Me.lblLowerLimit = New System.Windows.Forms.Label
        Me.txtLowerLimit = New System.Windows.Forms.TextBox
        Me.lblUpLimitCorAction = New System.Windows.Forms.Label
        Me.txtUpLimitCorAction = New System.Windows.Forms.TextBox
        Me.chkUpLimitNotify = New System.Windows.Forms.CheckBox
        Me.lblUpperLimit = New System.Windows.Forms.Label
        Me.txtUpperLimit = New System.Windows.Forms.TextBox
        Me.txtManualTestName = New System.Windows.Forms.TextBox
        Me.lblManualTestName = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.ToolTipSeldatixExplorer = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpSeldatixExplorer.SuspendLayout()
        Me.grpComponentInfo.SuspendLayout()
        Me.pnlControllerInfo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlAutoPollButtons.SuspendLayout()
        Me.GroupBoxAlarmSchedule.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.m_DefaultViewGroupBox.SuspendLayout()
        Me.pnlControllerButtons.SuspendLayout()
        Me.grpControllerStatus.SuspendLayout()
        Me.grpControllerConnection.SuspendLayout()
        Me.grpMultiflexPwd.SuspendLayout()
        Me.grpASFlexPwd.SuspendLayout()
        Me.pnlSystemInfo.SuspendLayout()
        Me.pnlSystemButtons.SuspendLayout()
        Me.grpSystemStatus.SuspendLayout()
        Me.grpSysContactInfo.SuspendLayout()
        Me.pnlCompSetupDefault.SuspendLayout()
        Me.grpControllerHelp.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSystemHelp.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCompSetupDefaultButtons.SuspendLayout()
        Me.pnlManTestGroup.SuspendLayout()
        Me.pnlManTestGroupButtons.SuspendLayout()
        Me.pnlManTest.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpAlarms.SuspendLayout()
        Me.grpManTestLimits.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSeldatixExplorer
        '
        Me.grpSeldatixExplorer.Controls.Add(Me.btnNewManTest)
        Me.grpSeldatixExplorer.Controls.Add(Me.btnNewManTestGroup)
        Me.grpSeldatixExplorer.Controls.Add(Me.btnNewController)
        Me.grpSeldatixExplorer.Controls.Add(Me.btnNewSystem)
        Me.grpSeldatixExplorer.Controls.Add(Me.tvSeldatixExplorer)
        Me.grpSeldatixExplorer.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpSeldatixExplorer.Location = New System.Drawing.Point(0, 0)
        Me.grpSeldatixExplorer.Name = "grpSeldatixExplorer"
        Me.grpSeldatixExplorer.Size = New System.Drawing.Size(160, 493)
        Me.grpSeldatixExplorer.TabIndex = 0
        Me.grpSeldatixExplorer.TabStop = False
        Me.grpSeldatixExplorer.Text = "Seldatix Explorer"
        '
        'btnNewManTest
        '
        Me.btnNewManTest.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewManTest.ImageIndex = 8
        Me.btnNewManTest.ImageList = Me.ImageList1
        Me.btnNewManTest.Location = New System.Drawing.Point(119, 16)
        Me.btnNewManTest.Name = "btnNewManTest"
        Me.btnNewManTest.Size = New System.Drawing.Size(31, 24)
        Me.btnNewManTest.TabIndex = 4
        Me.btnNewManTest.UseVisualStyleBackColor = False
        Me.btnNewManTest.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ' The tree's icons are not part of the source: ten blank 16x16 placeholders stand in for them.
        If Me.ImageList1.Images.Count = 0 Then Me.ImageList1.Images.AddStrip(New System.Drawing.Bitmap(160, 16))
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "AquaDrop16x16.ico")
        Me.ImageList1.Images.SetKeyName(1, "AquaDrop16x16.ico")
        Me.ImageList1.Images.SetKeyName(2, "Controller16x16.ico")
        Me.ImageList1.Images.SetKeyName(3, "Controller16x16.ico")
        Me.ImageList1.Images.SetKeyName(4, "Site16x16.ico")
        Me.ImageList1.Images.SetKeyName(5, "Site16x16.ico")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        '
        'btnNewManTestGroup
        '
        Me.btnNewManTestGroup.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewManTestGroup.ImageIndex = 6
        Me.btnNewManTestGroup.ImageList = Me.ImageList1
        Me.btnNewManTestGroup.Location = New System.Drawing.Point(82, 16)
        Me.btnNewManTestGroup.Name = "btnNewManTestGroup"
        Me.btnNewManTestGroup.Size = New System.Drawing.Size(31, 24)
        Me.btnNewManTestGroup.TabIndex = 3
        Me.btnNewManTestGroup.UseVisualStyleBackColor = False
        Me.btnNewManTestGroup.Visible = False
        '
        'btnNewController
        '
        Me.btnNewController.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewController.Enabled = False
        Me.btnNewController.ImageIndex = 2
        Me.btnNewController.ImageList = Me.ImageList1
        Me.btnNewController.Location = New System.Drawing.Point(45, 16)
        Me.btnNewController.Name = "btnNewController"
        Me.btnNewController.Size = New System.Drawing.Size(31, 24)
        Me.btnNewController.TabIndex = 2
        Me.btnNewController.Tag = ""
        Me.ToolTipSeldatixExplorer.SetToolTip(Me.btnNewController, "Add a Controller to the selected System")
        Me.btnNewController.UseVisualStyleBackColor = False
        '
        'btnNewSystem
        '
        Me.btnNewSystem.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewSystem.ImageIndex = 4
        Me.btnNewSystem.ImageList = Me.ImageList1
        Me.btnNewSystem.Location = New System.Drawing.Point(8, 16)
        Me.btnNewSystem.Name = "btnNewSystem"
        Me.btnNewSystem.Size = New System.Drawing.Size(31, 24)
        Me.btnNewSystem.TabIndex = 1
        Me.btnNewSystem.Tag = ""
        Me.ToolTipSeldatixExplorer.SetToolTip(Me.btnNewSystem, "Add a System")
        Me.btnNewSystem.UseVisualStyleBackColor = False
        '
        'tvSeldatixExplorer
        '
        Me.tvSeldatixExplorer.AllowDrop = True
        Me.tvSeldatixExplorer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvSeldatixExplorer.ContextMenu = Me.tvContextMenu
        Me.tvSeldatixExplorer.ImageIndex = 0
        Me.tvSeldatixExplorer.ImageList = Me.ImageList1
        Me.tvSeldatixExplorer.Location = New System.Drawing.Point(8, 48)
        Me.tvSeldatixExplorer.Name = "tvSeldatixExplorer"
        Me.tvSeldatixExplorer.SelectedImageIndex = 0
        Me.tvSeldatixExplorer.Size = New System.Drawing.Size(144, 437)
        Me.tvSeldatixExplorer.TabIndex = 0
        '
        'grpComponentInfo
        '
        Me.grpComponentInfo.Controls.Add(Me.pnlControllerInfo)
        Me.grpComponentInfo.Controls.Add(Me.pnlSystemInfo)
        Me.grpComponentInfo.Controls.Add(Me.pnlCompSetupDefault)
        Me.grpComponentInfo.Controls.Add(Me.pnlManTestGroup)
        Me.grpComponentInfo.Controls.Add(Me.pnlManTest)
        Me.grpComponentInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpComponentInfo.Location = New System.Drawing.Point(164, 0)
        Me.grpComponentInfo.Name = "grpComponentInfo"
        Me.grpComponentInfo.Size = New System.Drawing.Size(574, 493)
        Me.grpComponentInfo.TabIndex = 1
        Me.grpComponentInfo.TabStop = False
        Me.grpComponentInfo.Text = "Component Information"
        '
        'pnlControllerInfo
        '
        Me.pnlControllerInfo.Controls.Add(Me.GroupBox1)
        Me.pnlControllerInfo.Controls.Add(Me.GroupBoxAlarmSchedule)
        Me.pnlControllerInfo.Controls.Add(Me.LabelHR)
        Me.pnlControllerInfo.Controls.Add(Me.ButtonConnectToController)
        Me.pnlControllerInfo.Controls.Add(Me.m_DefaultViewGroupBox)
        Me.pnlControllerInfo.Controls.Add(Me.pnlControllerButtons)
        Me.pnlControllerInfo.Controls.Add(Me.grpControllerStatus)
        Me.pnlControllerInfo.Controls.Add(Me.cboControllerType)
        Me.pnlControllerInfo.Controls.Add(Me.lblControllerType)
        Me.pnlControllerInfo.Controls.Add(Me.txtControllerName)
        Me.pnlControllerInfo.Controls.Add(Me.lblControllerName)
        Me.pnlControllerInfo.Controls.Add(Me.grpControllerConnection)
        Me.pnlControllerInfo.Controls.Add(Me.grpMultiflexPwd)
        Me.pnlControllerInfo.Controls.Add(Me.grpASFlexPwd)
        Me.pnlControllerInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControllerInfo.Location = New System.Drawing.Point(3, 16)
        Me.pnlControllerInfo.Name = "pnlControllerInfo"
        Me.pnlControllerInfo.Size = New System.Drawing.Size(568, 474)
        Me.pnlControllerInfo.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblAutoPollInfo)
        Me.GroupBox1.Controls.Add(Me.pnlAutoPollButtons)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 221)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(553, 80)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "AutoPoll Historical Data"
        '
        'lblAutoPollInfo
        '
        Me.lblAutoPollInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAutoPollInfo.Location = New System.Drawing.Point(3, 16)
        Me.lblAutoPollInfo.Name = "lblAutoPollInfo"
        Me.lblAutoPollInfo.Size = New System.Drawing.Size(547, 29)
        Me.lblAutoPollInfo.TabIndex = 113
        '
        'pnlAutoPollButtons
        '
        Me.pnlAutoPollButtons.Controls.Add(Me.btnAutoPollSetup)
        Me.pnlAutoPollButtons.Controls.Add(Me.chkEnableAutoPoll)
        Me.pnlAutoPollButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAutoPollButtons.Location = New System.Drawing.Point(3, 45)
        Me.pnlAutoPollButtons.Name = "pnlAutoPollButtons"
        Me.pnlAutoPollButtons.Size = New System.Drawing.Size(547, 32)
        Me.pnlAutoPollButtons.TabIndex = 114
        '
        'btnAutoPollSetup
        '
        Me.btnAutoPollSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAutoPollSetup.Enabled = False
        Me.btnAutoPollSetup.Location = New System.Drawing.Point(367, 8)
        Me.btnAutoPollSetup.Name = "btnAutoPollSetup"
        Me.btnAutoPollSetup.Size = New System.Drawing.Size(178, 23)
        Me.btnAutoPollSetup.TabIndex = 0
        Me.btnAutoPollSetup.Text = "AutoPoll Historical Data Setup..."
        '
        'chkEnableAutoPoll
        '
        Me.chkEnableAutoPoll.Location = New System.Drawing.Point(8, 8)
        Me.chkEnableAutoPoll.Name = "chkEnableAutoPoll"
        Me.chkEnableAutoPoll.Size = New System.Drawing.Size(112, 24)
        Me.chkEnableAutoPoll.TabIndex = 1
        Me.chkEnableAutoPoll.Text = "Enable"
        '
        'GroupBoxAlarmSchedule
        '
        Me.GroupBoxAlarmSchedule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxAlarmSchedule.Controls.Add(Me.LabelAutoPollAlarmInfo)
        Me.GroupBoxAlarmSchedule.Controls.Add(Me.Panel4)
        Me.GroupBoxAlarmSchedule.Location = New System.Drawing.Point(8, 137)
        Me.GroupBoxAlarmSchedule.Name = "GroupBoxAlarmSchedule"
        Me.GroupBoxAlarmSchedule.Size = New System.Drawing.Size(553, 80)
        Me.GroupBoxAlarmSchedule.TabIndex = 4
        Me.GroupBoxAlarmSchedule.TabStop = False
        Me.GroupBoxAlarmSchedule.Text = "AutoPoll Alarms"
        '
        'LabelAutoPollAlarmInfo
        '
        Me.LabelAutoPollAlarmInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelAutoPollAlarmInfo.Location = New System.Drawing.Point(3, 16)
        Me.LabelAutoPollAlarmInfo.Name = "LabelAutoPollAlarmInfo"
        Me.LabelAutoPollAlarmInfo.Size = New System.Drawing.Size(547, 29)
        Me.LabelAutoPollAlarmInfo.TabIndex = 113
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ButtonAlarmScheduleSetup)
        Me.Panel4.Controls.Add(Me.CheckBoxEnableAlarmSchedule)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(3, 45)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(547, 32)
        Me.Panel4.TabIndex = 114
        '
        'ButtonAlarmScheduleSetup
        '
        Me.ButtonAlarmScheduleSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAlarmScheduleSetup.Enabled = False
        Me.ButtonAlarmScheduleSetup.Location = New System.Drawing.Point(367, 8)
        Me.ButtonAlarmScheduleSetup.Name = "ButtonAlarmScheduleSetup"
        Me.ButtonAlarmScheduleSetup.Size = New System.Drawing.Size(178, 23)
        Me.ButtonAlarmScheduleSetup.TabIndex = 0
        Me.ButtonAlarmScheduleSetup.Text = "AutoPoll Alarms Setup..."
        '
        'CheckBoxEnableAlarmSchedule
        '
        Me.CheckBoxEnableAlarmSchedule.Location = New System.Drawing.Point(8, 8)
        Me.CheckBoxEnableAlarmSchedule.Name = "CheckBoxEnableAlarmSchedule"
        Me.CheckBoxEnableAlarmSchedule.Size = New System.Drawing.Size(112, 24)
        Me.CheckBoxEnableAlarmSchedule.TabIndex = 1
        Me.CheckBoxEnableAlarmSchedule.Text = "Enable"
        '
        'LabelHR
        '
        Me.LabelHR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelHR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelHR.Location = New System.Drawing.Point(8, 437)
        Me.LabelHR.Name = "LabelHR"
        Me.LabelHR.Size = New System.Drawing.Size(552, 3)
        Me.LabelHR.TabIndex = 117
        Me.LabelHR.Text = "Label1"
        '
        'ButtonConnectToController
        '
        Me.ButtonConnectToController.Enabled = False
        Me.ButtonConnectToController.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonConnectToController.ForeColor = System.Drawing.Color.Blue
        Me.ButtonConnectToController.Image = My.Resources.Resources.Power_48x48
        Me.ButtonConnectToController.Location = New System.Drawing.Point(188, 353)
        Me.ButtonConnectToController.Name = "ButtonConnectToController"
        Me.ButtonConnectToController.Size = New System.Drawing.Size(148, 78)
        Me.ButtonConnectToController.TabIndex = 7
        Me.ButtonConnectToController.Text = "Connect to Controller"
        Me.ButtonConnectToController.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonConnectToController.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'm_DefaultViewGroupBox
        '
        Me.m_DefaultViewGroupBox.Controls.Add(Me.m_UseBoardView)
        Me.m_DefaultViewGroupBox.Controls.Add(Me.m_LiveViewList)
        Me.m_DefaultViewGroupBox.Enabled = False
        Me.m_DefaultViewGroupBox.Location = New System.Drawing.Point(392, 368)
        Me.m_DefaultViewGroupBox.Name = "m_DefaultViewGroupBox"
        Me.m_DefaultViewGroupBox.Size = New System.Drawing.Size(104, 48)
        Me.m_DefaultViewGroupBox.TabIndex = 114
        Me.m_DefaultViewGroupBox.TabStop = False
        Me.m_DefaultViewGroupBox.Text = "Default View"
        Me.m_DefaultViewGroupBox.Visible = False
        '
        'm_UseBoardView
        '
        Me.m_UseBoardView.Location = New System.Drawing.Point(8, 16)
        Me.m_UseBoardView.Name = "m_UseBoardView"
        Me.m_UseBoardView.Size = New System.Drawing.Size(88, 24)
        Me.m_UseBoardView.TabIndex = 1
        Me.m_UseBoardView.Text = "Board View"
        '
        'm_LiveViewList
        '
        Me.m_LiveViewList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_LiveViewList.Location = New System.Drawing.Point(-80, 16)
        Me.m_LiveViewList.Name = "m_LiveViewList"
        Me.m_LiveViewList.Size = New System.Drawing.Size(176, 21)
        Me.m_LiveViewList.TabIndex = 0
        '
        'pnlControllerButtons
        '
        Me.pnlControllerButtons.Controls.Add(Me.btnApplyController)
        Me.pnlControllerButtons.Controls.Add(Me.btnCancelController)
        Me.pnlControllerButtons.Controls.Add(Me.btnDeleteController)
        Me.pnlControllerButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControllerButtons.Location = New System.Drawing.Point(0, 442)
        Me.pnlControllerButtons.Name = "pnlControllerButtons"
        Me.pnlControllerButtons.Size = New System.Drawing.Size(568, 32)
        Me.pnlControllerButtons.TabIndex = 109
        '
        'btnApplyController
        '
        Me.btnApplyController.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyController.Location = New System.Drawing.Point(408, 5)
        Me.btnApplyController.Name = "btnApplyController"
        Me.btnApplyController.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyController.TabIndex = 6
        Me.btnApplyController.Text = "Apply"
        '
        'btnCancelController
        '
        Me.btnCancelController.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelController.Location = New System.Drawing.Point(488, 5)
        Me.btnCancelController.Name = "btnCancelController"
        Me.btnCancelController.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelController.TabIndex = 8
        Me.btnCancelController.Text = "Cancel"
        '
        'btnDeleteController
        '
        Me.btnDeleteController.Location = New System.Drawing.Point(8, 5)
        Me.btnDeleteController.Name = "btnDeleteController"
        Me.btnDeleteController.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteController.TabIndex = 99
        Me.btnDeleteController.Text = "Delete"
        '
        'grpControllerStatus
        '
        Me.grpControllerStatus.Controls.Add(Me.rbtControllerInActive)
        Me.grpControllerStatus.Controls.Add(Me.rbtControllerActive)
        Me.grpControllerStatus.Enabled = False
        Me.grpControllerStatus.Location = New System.Drawing.Point(64, 333)
        Me.grpControllerStatus.Name = "grpControllerStatus"
        Me.grpControllerStatus.Size = New System.Drawing.Size(72, 48)
        Me.grpControllerStatus.TabIndex = 108
        Me.grpControllerStatus.TabStop = False
        Me.grpControllerStatus.Text = "Controller Status"
        Me.grpControllerStatus.Visible = False
        '
        'rbtControllerInActive
        '
        Me.rbtControllerInActive.Location = New System.Drawing.Point(96, 16)
        Me.rbtControllerInActive.Name = "rbtControllerInActive"
        Me.rbtControllerInActive.Size = New System.Drawing.Size(64, 24)
        Me.rbtControllerInActive.TabIndex = 41
        Me.rbtControllerInActive.Text = "Inactive"
        '
        'rbtControllerActive
        '
        Me.rbtControllerActive.Location = New System.Drawing.Point(16, 16)
        Me.rbtControllerActive.Name = "rbtControllerActive"
        Me.rbtControllerActive.Size = New System.Drawing.Size(64, 24)
        Me.rbtControllerActive.TabIndex = 40
        Me.rbtControllerActive.Text = "Active"
        '
        'cboControllerType
        '
        Me.cboControllerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboControllerType.Location = New System.Drawing.Point(336, 8)
        Me.cboControllerType.Name = "cboControllerType"
        Me.cboControllerType.Size = New System.Drawing.Size(121, 21)
        Me.cboControllerType.TabIndex = 2
        '
        'lblControllerType
        '
        Me.lblControllerType.Location = New System.Drawing.Point(288, 10)
        Me.lblControllerType.Name = "lblControllerType"
        Me.lblControllerType.Size = New System.Drawing.Size(40, 16)
        Me.lblControllerType.TabIndex = 105
        Me.lblControllerType.Text = "Type"
        '
        'txtControllerName
        '
        Me.txtControllerName.Location = New System.Drawing.Point(104, 8)
        Me.txtControllerName.MaxLength = 50
        Me.txtControllerName.Name = "txtControllerName"
        Me.txtControllerName.Size = New System.Drawing.Size(136, 20)
        Me.txtControllerName.TabIndex = 1
        '
        'lblControllerName
        '
        Me.lblControllerName.Location = New System.Drawing.Point(8, 10)
        Me.lblControllerName.Name = "lblControllerName"
        Me.lblControllerName.Size = New System.Drawing.Size(88, 16)
        Me.lblControllerName.TabIndex = 104
        Me.lblControllerName.Text = "Controller Name"
        '
        'grpControllerConnection
        '
        Me.grpControllerConnection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpControllerConnection.Controls.Add(Me.rbtDefaultPhone)
        Me.grpControllerConnection.Controls.Add(Me.rbtDefaultIP)
        Me.grpControllerConnection.Controls.Add(Me.cboModemPort)
        Me.grpControllerConnection.Controls.Add(Me.txtIPAddress)
        Me.grpControllerConnection.Controls.Add(Me.lblModemPort)
        Me.grpControllerConnection.Controls.Add(Me.txtIPPort)
        Me.grpControllerConnection.Controls.Add(Me.lblIPPort)
        Me.grpControllerConnection.Controls.Add(Me.rbtDefaultDirect)
        Me.grpControllerConnection.Controls.Add(Me.cboSerialPort)
        Me.grpControllerConnection.Controls.Add(Me.txtControllerPhone)
        Me.grpControllerConnection.Controls.Add(Me.lblControllerDirect)
        Me.grpControllerConnection.Controls.Add(Me.lblControllerIP)
        Me.grpControllerConnection.Controls.Add(Me.lblControllerPhone)
        Me.grpControllerConnection.Location = New System.Drawing.Point(8, 40)
        Me.grpControllerConnection.Name = "grpControllerConnection"
        Me.grpControllerConnection.Size = New System.Drawing.Size(553, 82)
        Me.grpControllerConnection.TabIndex = 3
        Me.grpControllerConnection.TabStop = False
        Me.grpControllerConnection.Text = "Connection Settings"
        '
        'rbtDefaultPhone
        '
        Me.rbtDefaultPhone.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtDefaultPhone.Location = New System.Drawing.Point(8, 14)
        Me.rbtDefaultPhone.Name = "rbtDefaultPhone"
        Me.rbtDefaultPhone.Size = New System.Drawing.Size(64, 24)
        Me.rbtDefaultPhone.TabIndex = 0
        Me.rbtDefaultPhone.Text = "Default"
        '
        'rbtDefaultIP
        '
        Me.rbtDefaultIP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtDefaultIP.Checked = True
        Me.rbtDefaultIP.Location = New System.Drawing.Point(8, 38)
        Me.rbtDefaultIP.Name = "rbtDefaultIP"
        Me.rbtDefaultIP.Size = New System.Drawing.Size(64, 24)
        Me.rbtDefaultIP.TabIndex = 0
        Me.rbtDefaultIP.TabStop = True
        Me.rbtDefaultIP.Text = "Default"
        '
        'cboModemPort
        '
        Me.cboModemPort.BackColor = System.Drawing.Color.White
        Me.cboModemPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModemPort.ItemHeight = 13
        Me.cboModemPort.Location = New System.Drawing.Point(417, 16)
        Me.cboModemPort.Name = "cboModemPort"
        Me.cboModemPort.Size = New System.Drawing.Size(80, 21)
        Me.cboModemPort.TabIndex = 2
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(176, 40)
        Me.txtIPAddress.MaxLength = 50
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(152, 20)
        Me.txtIPAddress.TabIndex = 3
        '
        'lblModemPort
        '
        Me.lblModemPort.Location = New System.Drawing.Point(340, 18)
        Me.lblModemPort.Name = "lblModemPort"
        Me.lblModemPort.Size = New System.Drawing.Size(72, 16)
        Me.lblModemPort.TabIndex = 20
        Me.lblModemPort.Text = "Modem Port"
        Me.lblModemPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIPPort
        '
        Me.txtIPPort.Location = New System.Drawing.Point(417, 40)
        Me.txtIPPort.MaxLength = 5
        Me.txtIPPort.Name = "txtIPPort"
        Me.txtIPPort.Size = New System.Drawing.Size(80, 20)
        Me.txtIPPort.TabIndex = 4
        '
        'lblIPPort
        '
        Me.lblIPPort.Location = New System.Drawing.Point(372, 42)
        Me.lblIPPort.Name = "lblIPPort"
        Me.lblIPPort.Size = New System.Drawing.Size(40, 16)
        Me.lblIPPort.TabIndex = 18
        Me.lblIPPort.Text = "IP Port"
        Me.lblIPPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbtDefaultDirect
        '
        Me.rbtDefaultDirect.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtDefaultDirect.Location = New System.Drawing.Point(8, 117)
        Me.rbtDefaultDirect.Name = "rbtDefaultDirect"
        Me.rbtDefaultDirect.Size = New System.Drawing.Size(64, 24)
        Me.rbtDefaultDirect.TabIndex = 11
        Me.rbtDefaultDirect.Text = "Default"
        Me.rbtDefaultDirect.Visible = False
        '
        'cboSerialPort
        '
        Me.cboSerialPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSerialPort.ItemHeight = 13
        Me.cboSerialPort.Location = New System.Drawing.Point(176, 119)
        Me.cboSerialPort.Name = "cboSerialPort"
        Me.cboSerialPort.Size = New System.Drawing.Size(120, 21)
        Me.cboSerialPort.TabIndex = 8
        Me.cboSerialPort.Visible = False
        '
        'txtControllerPhone
        '
        Me.txtControllerPhone.Location = New System.Drawing.Point(176, 16)
        Me.txtControllerPhone.MaxLength = 25
        Me.txtControllerPhone.Name = "txtControllerPhone"
        Me.txtControllerPhone.Size = New System.Drawing.Size(152, 20)
        Me.txtControllerPhone.TabIndex = 1
        '
        'lblControllerDirect
        '
        Me.lblControllerDirect.Location = New System.Drawing.Point(80, 121)
        Me.lblControllerDirect.Name = "lblControllerDirect"
        Me.lblControllerDirect.Size = New System.Drawing.Size(64, 16)
        Me.lblControllerDirect.TabIndex = 3
        Me.lblControllerDirect.Text = "Serial Port"
        Me.lblControllerDirect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblControllerDirect.Visible = False
        '
        'lblControllerIP
        '
        Me.lblControllerIP.Location = New System.Drawing.Point(80, 42)
        Me.lblControllerIP.Name = "lblControllerIP"
        Me.lblControllerIP.Size = New System.Drawing.Size(80, 16)
        Me.lblControllerIP.TabIndex = 1
        Me.lblControllerIP.Text = "IP Address"
        Me.lblControllerIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblControllerPhone
        '
        Me.lblControllerPhone.Location = New System.Drawing.Point(80, 18)
        Me.lblControllerPhone.Name = "lblControllerPhone"
        Me.lblControllerPhone.Size = New System.Drawing.Size(80, 16)
        Me.lblControllerPhone.TabIndex = 0
        Me.lblControllerPhone.Text = "Phone Number"
        Me.lblControllerPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpMultiflexPwd
        '
        Me.grpMultiflexPwd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser3Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser2Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser1Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtAdminDefault)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser3Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser2Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser1Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtAdminPwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser3Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser2Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser1Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblAdminPwd)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser7Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser6Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser5Default)
        Me.grpMultiflexPwd.Controls.Add(Me.rbtUser4Default)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser7Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser6Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser5Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.txtUser4Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser7Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser6Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser5Pwd)
        Me.grpMultiflexPwd.Controls.Add(Me.lblUser4Pwd)
        Me.grpMultiflexPwd.Enabled = False
        Me.grpMultiflexPwd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.grpMultiflexPwd.Location = New System.Drawing.Point(22, 386)
        Me.grpMultiflexPwd.Name = "grpMultiflexPwd"
        Me.grpMultiflexPwd.Size = New System.Drawing.Size(160, 35)
        Me.grpMultiflexPwd.TabIndex = 106
        Me.grpMultiflexPwd.TabStop = False
        Me.grpMultiflexPwd.Text = "MultiFlex Password"
        Me.grpMultiflexPwd.Visible = False
        '
        'rbtUser3Default
        '
        Me.rbtUser3Default.Location = New System.Drawing.Point(144, 88)
        Me.rbtUser3Default.Name = "rbtUser3Default"
        Me.rbtUser3Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser3Default.TabIndex = 26
        Me.rbtUser3Default.Text = "Default"
        Me.rbtUser3Default.Visible = False
        '
        'rbtUser2Default
        '
        Me.rbtUser2Default.Location = New System.Drawing.Point(144, 64)
        Me.rbtUser2Default.Name = "rbtUser2Default"
        Me.rbtUser2Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser2Default.TabIndex = 25
        Me.rbtUser2Default.Text = "Default"
        Me.rbtUser2Default.Visible = False
        '
        'rbtUser1Default
        '
        Me.rbtUser1Default.Location = New System.Drawing.Point(144, 40)
        Me.rbtUser1Default.Name = "rbtUser1Default"
        Me.rbtUser1Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser1Default.TabIndex = 24
        Me.rbtUser1Default.Text = "Default"
        Me.rbtUser1Default.Visible = False
        '
        'rbtAdminDefault
        '
        Me.rbtAdminDefault.Checked = True
        Me.rbtAdminDefault.Location = New System.Drawing.Point(162, 16)
        Me.rbtAdminDefault.Name = "rbtAdminDefault"
        Me.rbtAdminDefault.Size = New System.Drawing.Size(64, 24)
        Me.rbtAdminDefault.TabIndex = 23
        Me.rbtAdminDefault.TabStop = True
        Me.rbtAdminDefault.Text = "Default"
        '
        'txtUser3Pwd
        '
        Me.txtUser3Pwd.Location = New System.Drawing.Point(72, 90)
        Me.txtUser3Pwd.MaxLength = 10
        Me.txtUser3Pwd.Name = "txtUser3Pwd"
        Me.txtUser3Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser3Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser3Pwd.TabIndex = 18
        Me.txtUser3Pwd.Visible = False
        '
        'txtUser2Pwd
        '
        Me.txtUser2Pwd.Location = New System.Drawing.Point(72, 66)
        Me.txtUser2Pwd.MaxLength = 10
        Me.txtUser2Pwd.Name = "txtUser2Pwd"
        Me.txtUser2Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser2Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser2Pwd.TabIndex = 17
        Me.txtUser2Pwd.Visible = False
        '
        'txtUser1Pwd
        '
        Me.txtUser1Pwd.Location = New System.Drawing.Point(72, 42)
        Me.txtUser1Pwd.MaxLength = 10
        Me.txtUser1Pwd.Name = "txtUser1Pwd"
        Me.txtUser1Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser1Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser1Pwd.TabIndex = 16
        Me.txtUser1Pwd.Visible = False
        '
        'txtAdminPwd
        '
        Me.txtAdminPwd.Location = New System.Drawing.Point(72, 18)
        Me.txtAdminPwd.MaxLength = 10
        Me.txtAdminPwd.Name = "txtAdminPwd"
        Me.txtAdminPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtAdminPwd.Size = New System.Drawing.Size(82, 20)
        Me.txtAdminPwd.TabIndex = 15
        '
        'lblUser3Pwd
        '
        Me.lblUser3Pwd.Location = New System.Drawing.Point(16, 92)
        Me.lblUser3Pwd.Name = "lblUser3Pwd"
        Me.lblUser3Pwd.Size = New System.Drawing.Size(40, 16)
        Me.lblUser3Pwd.TabIndex = 47
        Me.lblUser3Pwd.Text = "User 3"
        Me.lblUser3Pwd.Visible = False
        '
        'lblUser2Pwd
        '
        Me.lblUser2Pwd.Location = New System.Drawing.Point(16, 68)
        Me.lblUser2Pwd.Name = "lblUser2Pwd"
        Me.lblUser2Pwd.Size = New System.Drawing.Size(40, 16)
        Me.lblUser2Pwd.TabIndex = 46
        Me.lblUser2Pwd.Text = "User 2"
        Me.lblUser2Pwd.Visible = False
        '
        'lblUser1Pwd
        '
        Me.lblUser1Pwd.Location = New System.Drawing.Point(16, 44)
        Me.lblUser1Pwd.Name = "lblUser1Pwd"
        Me.lblUser1Pwd.Size = New System.Drawing.Size(48, 16)
        Me.lblUser1Pwd.TabIndex = 45
        Me.lblUser1Pwd.Text = "User 1"
        Me.lblUser1Pwd.Visible = False
        '
        'lblAdminPwd
        '
        Me.lblAdminPwd.AutoSize = True
        Me.lblAdminPwd.Location = New System.Drawing.Point(16, 20)
        Me.lblAdminPwd.Name = "lblAdminPwd"
        Me.lblAdminPwd.Size = New System.Drawing.Size(53, 13)
        Me.lblAdminPwd.TabIndex = 44
        Me.lblAdminPwd.Text = "Password"
        '
        'rbtUser7Default
        '
        Me.rbtUser7Default.Location = New System.Drawing.Point(360, 88)
        Me.rbtUser7Default.Name = "rbtUser7Default"
        Me.rbtUser7Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser7Default.TabIndex = 30
        Me.rbtUser7Default.Text = "Default"
        Me.rbtUser7Default.Visible = False
        '
        'rbtUser6Default
        '
        Me.rbtUser6Default.Location = New System.Drawing.Point(360, 64)
        Me.rbtUser6Default.Name = "rbtUser6Default"
        Me.rbtUser6Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser6Default.TabIndex = 29
        Me.rbtUser6Default.Text = "Default"
        Me.rbtUser6Default.Visible = False
        '
        'rbtUser5Default
        '
        Me.rbtUser5Default.Location = New System.Drawing.Point(360, 40)
        Me.rbtUser5Default.Name = "rbtUser5Default"
        Me.rbtUser5Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser5Default.TabIndex = 28
        Me.rbtUser5Default.Text = "Default"
        Me.rbtUser5Default.Visible = False
        '
        'rbtUser4Default
        '
        Me.rbtUser4Default.Location = New System.Drawing.Point(360, 16)
        Me.rbtUser4Default.Name = "rbtUser4Default"
        Me.rbtUser4Default.Size = New System.Drawing.Size(64, 24)
        Me.rbtUser4Default.TabIndex = 27
        Me.rbtUser4Default.Text = "Default"
        Me.rbtUser4Default.Visible = False
        '
        'txtUser7Pwd
        '
        Me.txtUser7Pwd.Location = New System.Drawing.Point(288, 90)
        Me.txtUser7Pwd.MaxLength = 10
        Me.txtUser7Pwd.Name = "txtUser7Pwd"
        Me.txtUser7Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser7Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser7Pwd.TabIndex = 22
        Me.txtUser7Pwd.Visible = False
        '
        'txtUser6Pwd
        '
        Me.txtUser6Pwd.Location = New System.Drawing.Point(288, 66)
        Me.txtUser6Pwd.MaxLength = 10
        Me.txtUser6Pwd.Name = "txtUser6Pwd"
        Me.txtUser6Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser6Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser6Pwd.TabIndex = 21
        Me.txtUser6Pwd.Visible = False
        '
        'txtUser5Pwd
        '
        Me.txtUser5Pwd.Location = New System.Drawing.Point(288, 42)
        Me.txtUser5Pwd.MaxLength = 10
        Me.txtUser5Pwd.Name = "txtUser5Pwd"
        Me.txtUser5Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser5Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser5Pwd.TabIndex = 20
        Me.txtUser5Pwd.Visible = False
        '
        'txtUser4Pwd
        '
        Me.txtUser4Pwd.Location = New System.Drawing.Point(288, 18)
        Me.txtUser4Pwd.MaxLength = 10
        Me.txtUser4Pwd.Name = "txtUser4Pwd"
        Me.txtUser4Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUser4Pwd.Size = New System.Drawing.Size(64, 20)
        Me.txtUser4Pwd.TabIndex = 19
        Me.txtUser4Pwd.Visible = False
        '
        'lblUser7Pwd
        '
        Me.lblUser7Pwd.Location = New System.Drawing.Point(232, 92)
        Me.lblUser7Pwd.Name = "lblUser7Pwd"
        Me.lblUser7Pwd.Size = New System.Drawing.Size(40, 16)
        Me.lblUser7Pwd.TabIndex = 35
        Me.lblUser7Pwd.Text = "User 7"
        Me.lblUser7Pwd.Visible = False
        '
        'lblUser6Pwd
        '
        Me.lblUser6Pwd.Location = New System.Drawing.Point(232, 68)
        Me.lblUser6Pwd.Name = "lblUser6Pwd"
        Me.lblUser6Pwd.Size = New System.Drawing.Size(40, 16)
        Me.lblUser6Pwd.TabIndex = 34
        Me.lblUser6Pwd.Text = "User 6"
        Me.lblUser6Pwd.Visible = False
        '
        'lblUser5Pwd
        '
        Me.lblUser5Pwd.Location = New System.Drawing.Point(232, 44)
        Me.lblUser5Pwd.Name = "lblUser5Pwd"
        Me.lblUser5Pwd.Size = New System.Drawing.Size(48, 16)
        Me.lblUser5Pwd.TabIndex = 33
        Me.lblUser5Pwd.Text = "User 5"
        Me.lblUser5Pwd.Visible = False
        '
        'lblUser4Pwd
        '
        Me.lblUser4Pwd.Location = New System.Drawing.Point(232, 20)
        Me.lblUser4Pwd.Name = "lblUser4Pwd"
        Me.lblUser4Pwd.Size = New System.Drawing.Size(48, 16)
        Me.lblUser4Pwd.TabIndex = 32
        Me.lblUser4Pwd.Text = "User 4"
        Me.lblUser4Pwd.Visible = False
        '
        'grpASFlexPwd
        '
        Me.grpASFlexPwd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpASFlexPwd.Controls.Add(Me.rbtObserveDefault)
        Me.grpASFlexPwd.Controls.Add(Me.rbtServiceDefault)
        Me.grpASFlexPwd.Controls.Add(Me.rbtConfigDefault)
        Me.grpASFlexPwd.Controls.Add(Me.txtObservePwd)
        Me.grpASFlexPwd.Controls.Add(Me.txtServicePwd)
        Me.grpASFlexPwd.Controls.Add(Me.txtConfigPwd)
        Me.grpASFlexPwd.Controls.Add(Me.lblObservePwd)
        Me.grpASFlexPwd.Controls.Add(Me.lblServicePwd)
        Me.grpASFlexPwd.Controls.Add(Me.lblConfigPwd)
        Me.grpASFlexPwd.Enabled = False
        Me.grpASFlexPwd.Location = New System.Drawing.Point(19, 353)
        Me.grpASFlexPwd.Name = "grpASFlexPwd"
        Me.grpASFlexPwd.Size = New System.Drawing.Size(149, 28)
        Me.grpASFlexPwd.TabIndex = 107
        Me.grpASFlexPwd.TabStop = False
        Me.grpASFlexPwd.Text = "AS/Flex Passwords"
        Me.grpASFlexPwd.Visible = False
        '
        'rbtObserveDefault
        '
        Me.rbtObserveDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtObserveDefault.Location = New System.Drawing.Point(184, 72)
        Me.rbtObserveDefault.Name = "rbtObserveDefault"
        Me.rbtObserveDefault.Size = New System.Drawing.Size(84, 24)
        Me.rbtObserveDefault.TabIndex = 38
        Me.rbtObserveDefault.Text = "Default"
        '
        'rbtServiceDefault
        '
        Me.rbtServiceDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtServiceDefault.Location = New System.Drawing.Point(184, 48)
        Me.rbtServiceDefault.Name = "rbtServiceDefault"
        Me.rbtServiceDefault.Size = New System.Drawing.Size(84, 24)
        Me.rbtServiceDefault.TabIndex = 37
        Me.rbtServiceDefault.Text = "Default"
        '
        'rbtConfigDefault
        '
        Me.rbtConfigDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtConfigDefault.Location = New System.Drawing.Point(184, 24)
        Me.rbtConfigDefault.Name = "rbtConfigDefault"
        Me.rbtConfigDefault.Size = New System.Drawing.Size(84, 24)
        Me.rbtConfigDefault.TabIndex = 36
        Me.rbtConfigDefault.Text = "Default"
        '
        'txtObservePwd
        '
        Me.txtObservePwd.Location = New System.Drawing.Point(88, 72)
        Me.txtObservePwd.MaxLength = 10
        Me.txtObservePwd.Name = "txtObservePwd"
        Me.txtObservePwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtObservePwd.Size = New System.Drawing.Size(84, 20)
        Me.txtObservePwd.TabIndex = 35
        '
        'txtServicePwd
        '
        Me.txtServicePwd.Location = New System.Drawing.Point(88, 48)
        Me.txtServicePwd.MaxLength = 10
        Me.txtServicePwd.Name = "txtServicePwd"
        Me.txtServicePwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtServicePwd.Size = New System.Drawing.Size(84, 20)
        Me.txtServicePwd.TabIndex = 34
        '
        'txtConfigPwd
        '
        Me.txtConfigPwd.Location = New System.Drawing.Point(88, 24)
        Me.txtConfigPwd.MaxLength = 10
        Me.txtConfigPwd.Name = "txtConfigPwd"
        Me.txtConfigPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfigPwd.Size = New System.Drawing.Size(84, 20)
        Me.txtConfigPwd.TabIndex = 33
        '
        'lblObservePwd
        '
        Me.lblObservePwd.Location = New System.Drawing.Point(16, 72)
        Me.lblObservePwd.Name = "lblObservePwd"
        Me.lblObservePwd.Size = New System.Drawing.Size(60, 16)
        Me.lblObservePwd.TabIndex = 34
        Me.lblObservePwd.Text = "Observe"
        Me.lblObservePwd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServicePwd
        '
        Me.lblServicePwd.Location = New System.Drawing.Point(16, 48)
        Me.lblServicePwd.Name = "lblServicePwd"
        Me.lblServicePwd.Size = New System.Drawing.Size(60, 16)
        Me.lblServicePwd.TabIndex = 33
        Me.lblServicePwd.Text = "Service"
        Me.lblServicePwd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblConfigPwd
        '
        Me.lblConfigPwd.Location = New System.Drawing.Point(16, 24)
        Me.lblConfigPwd.Name = "lblConfigPwd"
        Me.lblConfigPwd.Size = New System.Drawing.Size(60, 16)
        Me.lblConfigPwd.TabIndex = 32
        Me.lblConfigPwd.Text = "Configure"
        Me.lblConfigPwd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSystemInfo
        '
        Me.pnlSystemInfo.Controls.Add(Me.pnlSystemButtons)
        Me.pnlSystemInfo.Controls.Add(Me.grpSystemStatus)
        Me.pnlSystemInfo.Controls.Add(Me.btnSysShowContactInfo)
        Me.pnlSystemInfo.Controls.Add(Me.grpSysContactInfo)
        Me.pnlSystemInfo.Controls.Add(Me.txtSystemName)
        Me.pnlSystemInfo.Controls.Add(Me.lblSystemName)
        Me.pnlSystemInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSystemInfo.Location = New System.Drawing.Point(3, 16)
        Me.pnlSystemInfo.Name = "pnlSystemInfo"
        Me.pnlSystemInfo.Size = New System.Drawing.Size(568, 474)
        Me.pnlSystemInfo.TabIndex = 8
        '
        'pnlSystemButtons
        '
        Me.pnlSystemButtons.Controls.Add(Me.btnDeleteSystem)
        Me.pnlSystemButtons.Controls.Add(Me.btnApplySystem)
        Me.pnlSystemButtons.Controls.Add(Me.btnCancelSystem)
        Me.pnlSystemButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSystemButtons.Location = New System.Drawing.Point(0, 442)
        Me.pnlSystemButtons.Name = "pnlSystemButtons"
        Me.pnlSystemButtons.Size = New System.Drawing.Size(568, 32)
        Me.pnlSystemButtons.TabIndex = 49
        '
        'btnDeleteSystem
        '
        Me.btnDeleteSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteSystem.Location = New System.Drawing.Point(8, 5)
        Me.btnDeleteSystem.Name = "btnDeleteSystem"
        Me.btnDeleteSystem.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteSystem.TabIndex = 19
        Me.btnDeleteSystem.Text = "Delete"
        '
        'btnApplySystem
        '
        Me.btnApplySystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplySystem.Location = New System.Drawing.Point(408, 5)
        Me.btnApplySystem.Name = "btnApplySystem"
        Me.btnApplySystem.Size = New System.Drawing.Size(75, 23)
        Me.btnApplySystem.TabIndex = 17
        Me.btnApplySystem.Text = "Apply"
        '
        'btnCancelSystem
        '
        Me.btnCancelSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelSystem.Location = New System.Drawing.Point(488, 5)
        Me.btnCancelSystem.Name = "btnCancelSystem"
        Me.btnCancelSystem.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelSystem.TabIndex = 18
        Me.btnCancelSystem.Text = "Cancel"
        '
        'grpSystemStatus
        '
        Me.grpSystemStatus.Controls.Add(Me.rbtSystemInActive)
        Me.grpSystemStatus.Controls.Add(Me.rbtSystemActive)
        Me.grpSystemStatus.Location = New System.Drawing.Point(352, 8)
        Me.grpSystemStatus.Name = "grpSystemStatus"
        Me.grpSystemStatus.Size = New System.Drawing.Size(120, 72)
        Me.grpSystemStatus.TabIndex = 47
        Me.grpSystemStatus.TabStop = False
        Me.grpSystemStatus.Text = "Status"
        '
        'rbtSystemInActive
        '
        Me.rbtSystemInActive.Location = New System.Drawing.Point(16, 40)
        Me.rbtSystemInActive.Name = "rbtSystemInActive"
        Me.rbtSystemInActive.Size = New System.Drawing.Size(64, 24)
        Me.rbtSystemInActive.TabIndex = 3
        Me.rbtSystemInActive.Text = "Inactive"
        '
        'rbtSystemActive
        '
        Me.rbtSystemActive.Location = New System.Drawing.Point(16, 16)
        Me.rbtSystemActive.Name = "rbtSystemActive"
        Me.rbtSystemActive.Size = New System.Drawing.Size(64, 24)
        Me.rbtSystemActive.TabIndex = 2
        Me.rbtSystemActive.Text = "Active"
        '
        'btnSysShowContactInfo
        '
        Me.btnSysShowContactInfo.Location = New System.Drawing.Point(16, 56)
        Me.btnSysShowContactInfo.Name = "btnSysShowContactInfo"
        Me.btnSysShowContactInfo.Size = New System.Drawing.Size(120, 23)
        Me.btnSysShowContactInfo.TabIndex = 45
        Me.btnSysShowContactInfo.Text = "Show Contact Info..."
        '
        'grpSysContactInfo
        '
        Me.grpSysContactInfo.Controls.Add(Me.lblSysState)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysState)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysNotes)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysNotes)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysEmail)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysEmail)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysZip4)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysZip4)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysContactName)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysLocCode)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysIDCode)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysPhone)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysZip)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysCountry)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysCity)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysContactName)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysLocCode)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysIDCode)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysPhone)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysZip)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysCountry)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysCity)
        Me.grpSysContactInfo.Controls.Add(Me.txtSysStreet)
        Me.grpSysContactInfo.Controls.Add(Me.lblSysStreet)
        Me.grpSysContactInfo.Location = New System.Drawing.Point(16, 88)
        Me.grpSysContactInfo.Name = "grpSysContactInfo"
        Me.grpSysContactInfo.Size = New System.Drawing.Size(456, 312)
        Me.grpSysContactInfo.TabIndex = 46
        Me.grpSysContactInfo.TabStop = False
        Me.grpSysContactInfo.Text = "Contact Information"
        Me.grpSysContactInfo.Visible = False
        '
        'lblSysState
        '
        Me.lblSysState.Location = New System.Drawing.Point(16, 72)
        Me.lblSysState.Name = "lblSysState"
        Me.lblSysState.Size = New System.Drawing.Size(48, 16)
        Me.lblSysState.TabIndex = 24
        Me.lblSysState.Text = "State"
        '
        'txtSysState
        '
        Me.txtSysState.Location = New System.Drawing.Point(112, 72)
        Me.txtSysState.MaxLength = 50
        Me.txtSysState.Name = "txtSysState"
        Me.txtSysState.Size = New System.Drawing.Size(208, 20)
        Me.txtSysState.TabIndex = 7
        '
        'lblSysNotes
        '
        Me.lblSysNotes.Location = New System.Drawing.Point(16, 272)
        Me.lblSysNotes.Name = "lblSysNotes"
        Me.lblSysNotes.Size = New System.Drawing.Size(80, 16)
        Me.lblSysNotes.TabIndex = 22
        Me.lblSysNotes.Text = "Notes"
        '
        'txtSysNotes
        '
        Me.txtSysNotes.Location = New System.Drawing.Point(112, 264)
        Me.txtSysNotes.MaxLength = 1000
        Me.txtSysNotes.Multiline = True
        Me.txtSysNotes.Name = "txtSysNotes"
        Me.txtSysNotes.Size = New System.Drawing.Size(336, 40)
        Me.txtSysNotes.TabIndex = 16
        '
        'lblSysEmail
        '
        Me.lblSysEmail.Location = New System.Drawing.Point(16, 240)
        Me.lblSysEmail.Name = "lblSysEmail"
        Me.lblSysEmail.Size = New System.Drawing.Size(80, 16)
        Me.lblSysEmail.TabIndex = 20
        Me.lblSysEmail.Text = "Contact Email"
        '
        'txtSysEmail
        '
        Me.txtSysEmail.Location = New System.Drawing.Point(112, 240)
        Me.txtSysEmail.MaxLength = 100
        Me.txtSysEmail.Name = "txtSysEmail"
        Me.txtSysEmail.Size = New System.Drawing.Size(208, 20)
        Me.txtSysEmail.TabIndex = 15
        '
        'lblSysZip4
        '
        Me.lblSysZip4.Location = New System.Drawing.Point(208, 120)
        Me.lblSysZip4.Name = "lblSysZip4"
        Me.lblSysZip4.Size = New System.Drawing.Size(40, 16)
        Me.lblSysZip4.TabIndex = 18
        Me.lblSysZip4.Text = "Zip+4"
        '
        'txtSysZip4
        '
        Me.txtSysZip4.Location = New System.Drawing.Point(256, 120)
        Me.txtSysZip4.MaxLength = 6
        Me.txtSysZip4.Name = "txtSysZip4"
        Me.txtSysZip4.Size = New System.Drawing.Size(48, 20)
        Me.txtSysZip4.TabIndex = 10
        '
        'lblSysContactName
        '
        Me.lblSysContactName.Location = New System.Drawing.Point(16, 216)
        Me.lblSysContactName.Name = "lblSysContactName"
        Me.lblSysContactName.Size = New System.Drawing.Size(80, 16)
        Me.lblSysContactName.TabIndex = 16
        Me.lblSysContactName.Text = "Contact Name"
        '
        'lblSysLocCode
        '
        Me.lblSysLocCode.Location = New System.Drawing.Point(16, 192)
        Me.lblSysLocCode.Name = "lblSysLocCode"
        Me.lblSysLocCode.Size = New System.Drawing.Size(80, 16)
        Me.lblSysLocCode.TabIndex = 15
        Me.lblSysLocCode.Text = "Location Code"
        '
        'lblSysIDCode
        '
        Me.lblSysIDCode.Location = New System.Drawing.Point(16, 168)
        Me.lblSysIDCode.Name = "lblSysIDCode"
        Me.lblSysIDCode.Size = New System.Drawing.Size(48, 16)
        Me.lblSysIDCode.TabIndex = 14
        Me.lblSysIDCode.Text = "ID Code"
        '
        'lblSysPhone
        '
        Me.lblSysPhone.Location = New System.Drawing.Point(16, 144)
        Me.lblSysPhone.Name = "lblSysPhone"
        Me.lblSysPhone.Size = New System.Drawing.Size(48, 16)
        Me.lblSysPhone.TabIndex = 13
        Me.lblSysPhone.Text = "Phone"
        '
        'lblSysZip
        '
        Me.lblSysZip.Location = New System.Drawing.Point(16, 120)
        Me.lblSysZip.Name = "lblSysZip"
        Me.lblSysZip.Size = New System.Drawing.Size(48, 16)
        Me.lblSysZip.TabIndex = 12
        Me.lblSysZip.Text = "Zip"
        '
        'lblSysCountry
        '
        Me.lblSysCountry.Location = New System.Drawing.Point(16, 96)
        Me.lblSysCountry.Name = "lblSysCountry"
        Me.lblSysCountry.Size = New System.Drawing.Size(48, 16)
        Me.lblSysCountry.TabIndex = 11
        Me.lblSysCountry.Text = "Country"
        '
        'lblSysCity
        '
        Me.lblSysCity.Location = New System.Drawing.Point(16, 50)
        Me.lblSysCity.Name = "lblSysCity"
        Me.lblSysCity.Size = New System.Drawing.Size(48, 16)
        Me.lblSysCity.TabIndex = 10
        Me.lblSysCity.Text = "City"
        '
        'txtSysContactName
        '
        Me.txtSysContactName.Location = New System.Drawing.Point(112, 216)
        Me.txtSysContactName.MaxLength = 80
        Me.txtSysContactName.Name = "txtSysContactName"
        Me.txtSysContactName.Size = New System.Drawing.Size(208, 20)
        Me.txtSysContactName.TabIndex = 14
        '
        'txtSysLocCode
        '
        Me.txtSysLocCode.Location = New System.Drawing.Point(112, 192)
        Me.txtSysLocCode.MaxLength = 50
        Me.txtSysLocCode.Name = "txtSysLocCode"
        Me.txtSysLocCode.Size = New System.Drawing.Size(208, 20)
        Me.txtSysLocCode.TabIndex = 13
        '
        'txtSysIDCode
        '
        Me.txtSysIDCode.Location = New System.Drawing.Point(112, 168)
        Me.txtSysIDCode.MaxLength = 50
        Me.txtSysIDCode.Name = "txtSysIDCode"
        Me.txtSysIDCode.Size = New System.Drawing.Size(208, 20)
        Me.txtSysIDCode.TabIndex = 12
        '
        'txtSysPhone
        '
        Me.txtSysPhone.Location = New System.Drawing.Point(112, 144)
        Me.txtSysPhone.MaxLength = 30
        Me.txtSysPhone.Name = "txtSysPhone"
        Me.txtSysPhone.Size = New System.Drawing.Size(208, 20)
        Me.txtSysPhone.TabIndex = 11
        '
        'txtSysZip
        '
        Me.txtSysZip.Location = New System.Drawing.Point(112, 120)
        Me.txtSysZip.MaxLength = 10
        Me.txtSysZip.Name = "txtSysZip"
        Me.txtSysZip.Size = New System.Drawing.Size(56, 20)
        Me.txtSysZip.TabIndex = 9
        '
        'txtSysCountry
        '
        Me.txtSysCountry.Location = New System.Drawing.Point(112, 96)
        Me.txtSysCountry.MaxLength = 50
        Me.txtSysCountry.Name = "txtSysCountry"
        Me.txtSysCountry.Size = New System.Drawing.Size(208, 20)
        Me.txtSysCountry.TabIndex = 8
        '
        'txtSysCity
        '
        Me.txtSysCity.Location = New System.Drawing.Point(112, 48)
        Me.txtSysCity.MaxLength = 50
        Me.txtSysCity.Name = "txtSysCity"
        Me.txtSysCity.Size = New System.Drawing.Size(208, 20)
        Me.txtSysCity.TabIndex = 6
        '
        'txtSysStreet
        '
        Me.txtSysStreet.Location = New System.Drawing.Point(112, 24)
        Me.txtSysStreet.MaxLength = 50
        Me.txtSysStreet.Name = "txtSysStreet"
        Me.txtSysStreet.Size = New System.Drawing.Size(208, 20)
        Me.txtSysStreet.TabIndex = 5
        '
        'lblSysStreet
        '
        Me.lblSysStreet.Location = New System.Drawing.Point(16, 26)
        Me.lblSysStreet.Name = "lblSysStreet"
        Me.lblSysStreet.Size = New System.Drawing.Size(48, 16)
        Me.lblSysStreet.TabIndex = 0
        Me.lblSysStreet.Text = "Street"
        '
        'txtSystemName
        '
        Me.txtSystemName.Location = New System.Drawing.Point(112, 16)
        Me.txtSystemName.MaxLength = 50
        Me.txtSystemName.Name = "txtSystemName"
        Me.txtSystemName.Size = New System.Drawing.Size(224, 20)
        Me.txtSystemName.TabIndex = 44
        '
        'lblSystemName
        '
        Me.lblSystemName.Location = New System.Drawing.Point(16, 18)
        Me.lblSystemName.Name = "lblSystemName"
        Me.lblSystemName.Size = New System.Drawing.Size(80, 16)
        Me.lblSystemName.TabIndex = 43
        Me.lblSystemName.Text = "System Name"
        '
        'pnlCompSetupDefault
        '
        Me.pnlCompSetupDefault.Controls.Add(Me.grpControllerHelp)
        Me.pnlCompSetupDefault.Controls.Add(Me.grpSystemHelp)
        Me.pnlCompSetupDefault.Controls.Add(Me.pnlCompSetupDefaultButtons)
        Me.pnlCompSetupDefault.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCompSetupDefault.Location = New System.Drawing.Point(3, 16)
        Me.pnlCompSetupDefault.Name = "pnlCompSetupDefault"
        Me.pnlCompSetupDefault.Size = New System.Drawing.Size(568, 474)
        Me.pnlCompSetupDefault.TabIndex = 6
        '
        'grpControllerHelp
        '
        Me.grpControllerHelp.Controls.Add(Me.rtbControllerHelp)
        Me.grpControllerHelp.Controls.Add(Me.Panel3)
        Me.grpControllerHelp.Location = New System.Drawing.Point(0, 212)
        Me.grpControllerHelp.Name = "grpControllerHelp"
        Me.grpControllerHelp.Size = New System.Drawing.Size(512, 215)
        Me.grpControllerHelp.TabIndex = 8
        Me.grpControllerHelp.TabStop = False
        Me.grpControllerHelp.Text = "Controllers"
        '
        'rtbControllerHelp
        '
        Me.rtbControllerHelp.BackColor = System.Drawing.Color.White
        Me.rtbControllerHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbControllerHelp.Location = New System.Drawing.Point(3, 16)
        Me.rtbControllerHelp.Name = "rtbControllerHelp"
        Me.rtbControllerHelp.ReadOnly = True
        Me.rtbControllerHelp.Size = New System.Drawing.Size(461, 196)
        Me.rtbControllerHelp.TabIndex = 4
        Me.rtbControllerHelp.Text = "RichTextBox1"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PictureBox2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(464, 16)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(45, 196)
        Me.Panel3.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Controller32x321
        Me.PictureBox2.Location = New System.Drawing.Point(6, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'grpSystemHelp
        '
        Me.grpSystemHelp.Controls.Add(Me.rtbSystemHelp)
        Me.grpSystemHelp.Controls.Add(Me.Panel2)
        Me.grpSystemHelp.Location = New System.Drawing.Point(0, 0)
        Me.grpSystemHelp.Name = "grpSystemHelp"
        Me.grpSystemHelp.Size = New System.Drawing.Size(512, 210)
        Me.grpSystemHelp.TabIndex = 7
        Me.grpSystemHelp.TabStop = False
        Me.grpSystemHelp.Text = "Systems"
        '
        'rtbSystemHelp
        '
        Me.rtbSystemHelp.BackColor = System.Drawing.Color.White
        Me.rtbSystemHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbSystemHelp.Location = New System.Drawing.Point(3, 16)
        Me.rtbSystemHelp.Name = "rtbSystemHelp"
        Me.rtbSystemHelp.ReadOnly = True
        Me.rtbSystemHelp.Size = New System.Drawing.Size(461, 191)
        Me.rtbSystemHelp.TabIndex = 3
        Me.rtbSystemHelp.Text = "RichTextBox1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(464, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(45, 191)
        Me.Panel2.TabIndex = 2
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Site32x32
        Me.PictureBox1.Location = New System.Drawing.Point(6, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'pnlCompSetupDefaultButtons
        '
        Me.pnlCompSetupDefaultButtons.Controls.Add(Me.btnExitComponentSetup)
        Me.pnlCompSetupDefaultButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCompSetupDefaultButtons.Location = New System.Drawing.Point(0, 434)
        Me.pnlCompSetupDefaultButtons.Name = "pnlCompSetupDefaultButtons"
        Me.pnlCompSetupDefaultButtons.Size = New System.Drawing.Size(568, 40)
        Me.pnlCompSetupDefaultButtons.TabIndex = 11
        '
        'btnExitComponentSetup
        '
        Me.btnExitComponentSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExitComponentSetup.Location = New System.Drawing.Point(438, 8)
        Me.btnExitComponentSetup.Name = "btnExitComponentSetup"
        Me.btnExitComponentSetup.Size = New System.Drawing.Size(128, 23)
        Me.btnExitComponentSetup.TabIndex = 6
        Me.btnExitComponentSetup.Text = "Exit Component Setup"
        '
        'pnlManTestGroup
        '
        Me.pnlManTestGroup.Controls.Add(Me.pnlManTestGroupButtons)
        Me.pnlManTestGroup.Controls.Add(Me.txtManTestGroupNotes)
        Me.pnlManTestGroup.Controls.Add(Me.lblManTestGroupNotes)
        Me.pnlManTestGroup.Controls.Add(Me.txtManTestGroupName)
        Me.pnlManTestGroup.Controls.Add(Me.lblManTestGroup)
        Me.pnlManTestGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlManTestGroup.Location = New System.Drawing.Point(3, 16)
        Me.pnlManTestGroup.Name = "pnlManTestGroup"
        Me.pnlManTestGroup.Size = New System.Drawing.Size(568, 474)
        Me.pnlManTestGroup.TabIndex = 5
        '
        'pnlManTestGroupButtons
        '
        Me.pnlManTestGroupButtons.Controls.Add(Me.btnManTestGroup)
        Me.pnlManTestGroupButtons.Controls.Add(Me.btnApplyManTestGroup)
        Me.pnlManTestGroupButtons.Controls.Add(Me.btnDeleteManTestGroup)
        Me.pnlManTestGroupButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlManTestGroupButtons.Location = New System.Drawing.Point(0, 434)
        Me.pnlManTestGroupButtons.Name = "pnlManTestGroupButtons"
        Me.pnlManTestGroupButtons.Size = New System.Drawing.Size(568, 40)
        Me.pnlManTestGroupButtons.TabIndex = 31
        '
        'btnManTestGroup
        '
        Me.btnManTestGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnManTestGroup.Location = New System.Drawing.Point(486, 8)
        Me.btnManTestGroup.Name = "btnManTestGroup"
        Me.btnManTestGroup.Size = New System.Drawing.Size(75, 23)
        Me.btnManTestGroup.TabIndex = 29
        Me.btnManTestGroup.Text = "Cancel"
        '
        'btnApplyManTestGroup
        '
        Me.btnApplyManTestGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyManTestGroup.Location = New System.Drawing.Point(406, 8)
        Me.btnApplyManTestGroup.Name = "btnApplyManTestGroup"
        Me.btnApplyManTestGroup.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyManTestGroup.TabIndex = 28
        Me.btnApplyManTestGroup.Text = "Apply"
        '
        'btnDeleteManTestGroup
        '
        Me.btnDeleteManTestGroup.Location = New System.Drawing.Point(8, 8)
        Me.btnDeleteManTestGroup.Name = "btnDeleteManTestGroup"
        Me.btnDeleteManTestGroup.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteManTestGroup.TabIndex = 27
        Me.btnDeleteManTestGroup.Text = "Delete"
        '
        'txtManTestGroupNotes
        '
        Me.txtManTestGroupNotes.Location = New System.Drawing.Point(120, 48)
        Me.txtManTestGroupNotes.Multiline = True
        Me.txtManTestGroupNotes.Name = "txtManTestGroupNotes"
        Me.txtManTestGroupNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtManTestGroupNotes.Size = New System.Drawing.Size(344, 64)
        Me.txtManTestGroupNotes.TabIndex = 26
        '
        'lblManTestGroupNotes
        '
        Me.lblManTestGroupNotes.Location = New System.Drawing.Point(8, 56)
        Me.lblManTestGroupNotes.Name = "lblManTestGroupNotes"
        Me.lblManTestGroupNotes.Size = New System.Drawing.Size(80, 16)
        Me.lblManTestGroupNotes.TabIndex = 25
        Me.lblManTestGroupNotes.Text = "Notes"
        '
        'txtManTestGroupName
        '
        Me.txtManTestGroupName.Location = New System.Drawing.Point(120, 8)
        Me.txtManTestGroupName.MaxLength = 50
        Me.txtManTestGroupName.Name = "txtManTestGroupName"
        Me.txtManTestGroupName.Size = New System.Drawing.Size(208, 20)
        Me.txtManTestGroupName.TabIndex = 24
        '
        'lblManTestGroup
        '
        Me.lblManTestGroup.Location = New System.Drawing.Point(8, 10)
        Me.lblManTestGroup.Name = "lblManTestGroup"
        Me.lblManTestGroup.Size = New System.Drawing.Size(101, 16)
        Me.lblManTestGroup.TabIndex = 23
        Me.lblManTestGroup.Text = "Manual Test Group"
        '
        'pnlManTest
        '
        Me.pnlManTest.Controls.Add(Me.Panel1)
        Me.pnlManTest.Controls.Add(Me.grpAlarms)
        Me.pnlManTest.Controls.Add(Me.grpManTestLimits)
        Me.pnlManTest.Controls.Add(Me.txtManualTestName)
        Me.pnlManTest.Controls.Add(Me.lblManualTestName)
        Me.pnlManTest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlManTest.Location = New System.Drawing.Point(3, 16)
        Me.pnlManTest.Name = "pnlManTest"
        Me.pnlManTest.Size = New System.Drawing.Size(568, 474)
        Me.pnlManTest.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnDeleteManTest)
        Me.Panel1.Controls.Add(Me.btnApplyManTest)
        Me.Panel1.Controls.Add(Me.btnCancelManTest)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 434)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(568, 40)
        Me.Panel1.TabIndex = 35
        '
        'btnDeleteManTest
        '
        Me.btnDeleteManTest.Location = New System.Drawing.Point(8, 8)
        Me.btnDeleteManTest.Name = "btnDeleteManTest"
        Me.btnDeleteManTest.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteManTest.TabIndex = 32
        Me.btnDeleteManTest.Text = "Delete"
        '
        'btnApplyManTest
        '
        Me.btnApplyManTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyManTest.Location = New System.Drawing.Point(398, 8)
        Me.btnApplyManTest.Name = "btnApplyManTest"
        Me.btnApplyManTest.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyManTest.TabIndex = 33
        Me.btnApplyManTest.Text = "Apply"
        '
        'btnCancelManTest
        '
        Me.btnCancelManTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelManTest.Location = New System.Drawing.Point(486, 8)
        Me.btnCancelManTest.Name = "btnCancelManTest"
        Me.btnCancelManTest.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelManTest.TabIndex = 34
        Me.btnCancelManTest.Text = "Cancel"
        '
        'grpAlarms
        '
        Me.grpAlarms.Controls.Add(Me.lblLoAlarmCorAction)
        Me.grpAlarms.Controls.Add(Me.txtLoAlarmCorAction)
        Me.grpAlarms.Controls.Add(Me.chkLoAlarmNotify)
        Me.grpAlarms.Controls.Add(Me.lblLowerAlarm)
        Me.grpAlarms.Controls.Add(Me.txtLowerAlarm)
        Me.grpAlarms.Controls.Add(Me.lblUpAlarmCorAction)
        Me.grpAlarms.Controls.Add(Me.txtUpAlarmCorAction)
        Me.grpAlarms.Controls.Add(Me.chkUpAlarmNotify)
        Me.grpAlarms.Controls.Add(Me.lblUpperAlarm)
        Me.grpAlarms.Controls.Add(Me.txtUpperAlarm)
        Me.grpAlarms.Location = New System.Drawing.Point(8, 200)
        Me.grpAlarms.Name = "grpAlarms"
        Me.grpAlarms.Size = New System.Drawing.Size(464, 152)
        Me.grpAlarms.TabIndex = 31
        Me.grpAlarms.TabStop = False
        Me.grpAlarms.Text = "Alarms"
        '
        'lblLoAlarmCorAction
        '
        Me.lblLoAlarmCorAction.Location = New System.Drawing.Point(8, 120)
        Me.lblLoAlarmCorAction.Name = "lblLoAlarmCorAction"
        Me.lblLoAlarmCorAction.Size = New System.Drawing.Size(160, 16)
        Me.lblLoAlarmCorAction.TabIndex = 33
        Me.lblLoAlarmCorAction.Text = "Lower Alarm corrective action"
        '
        'txtLoAlarmCorAction
        '
        Me.txtLoAlarmCorAction.Location = New System.Drawing.Point(200, 112)
        Me.txtLoAlarmCorAction.MaxLength = 500
        Me.txtLoAlarmCorAction.Multiline = True
        Me.txtLoAlarmCorAction.Name = "txtLoAlarmCorAction"
        Me.txtLoAlarmCorAction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLoAlarmCorAction.Size = New System.Drawing.Size(248, 32)
        Me.txtLoAlarmCorAction.TabIndex = 32
        '
        'chkLoAlarmNotify
        '
        Me.chkLoAlarmNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkLoAlarmNotify.Location = New System.Drawing.Point(320, 88)
        Me.chkLoAlarmNotify.Name = "chkLoAlarmNotify"
        Me.chkLoAlarmNotify.Size = New System.Drawing.Size(136, 24)
        Me.chkLoAlarmNotify.TabIndex = 31
        Me.chkLoAlarmNotify.Text = "Notify on Lower Limit"
        '
        'lblLowerAlarm
        '
        Me.lblLowerAlarm.Location = New System.Drawing.Point(8, 92)
        Me.lblLowerAlarm.Name = "lblLowerAlarm"
        Me.lblLowerAlarm.Size = New System.Drawing.Size(78, 16)
        Me.lblLowerAlarm.TabIndex = 29
        Me.lblLowerAlarm.Text = "Lower Alarm"
        '
        'txtLowerAlarm
        '
        Me.txtLowerAlarm.Location = New System.Drawing.Point(200, 90)
        Me.txtLowerAlarm.MaxLength = 10
        Me.txtLowerAlarm.Name = "txtLowerAlarm"
        Me.txtLowerAlarm.Size = New System.Drawing.Size(48, 20)
        Me.txtLowerAlarm.TabIndex = 30
        '
        'lblUpAlarmCorAction
        '
        Me.lblUpAlarmCorAction.Location = New System.Drawing.Point(8, 48)
        Me.lblUpAlarmCorAction.Name = "lblUpAlarmCorAction"
        Me.lblUpAlarmCorAction.Size = New System.Drawing.Size(160, 16)
        Me.lblUpAlarmCorAction.TabIndex = 28
        Me.lblUpAlarmCorAction.Text = "Upper Alarm corrective action"
        '
        'txtUpAlarmCorAction
        '
        Me.txtUpAlarmCorAction.Location = New System.Drawing.Point(200, 40)
        Me.txtUpAlarmCorAction.MaxLength = 500
        Me.txtUpAlarmCorAction.Multiline = True
        Me.txtUpAlarmCorAction.Name = "txtUpAlarmCorAction"
        Me.txtUpAlarmCorAction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtUpAlarmCorAction.Size = New System.Drawing.Size(248, 32)
        Me.txtUpAlarmCorAction.TabIndex = 26
        '
        'chkUpAlarmNotify
        '
        Me.chkUpAlarmNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkUpAlarmNotify.Location = New System.Drawing.Point(320, 16)
        Me.chkUpAlarmNotify.Name = "chkUpAlarmNotify"
        Me.chkUpAlarmNotify.Size = New System.Drawing.Size(136, 24)
        Me.chkUpAlarmNotify.TabIndex = 25
        Me.chkUpAlarmNotify.Text = "Notify on Upper Alarm"
        '
        'lblUpperAlarm
        '
        Me.lblUpperAlarm.Location = New System.Drawing.Point(8, 20)
        Me.lblUpperAlarm.Name = "lblUpperAlarm"
        Me.lblUpperAlarm.Size = New System.Drawing.Size(72, 16)
        Me.lblUpperAlarm.TabIndex = 20
        Me.lblUpperAlarm.Text = "Upper Alarm"
        '
        'txtUpperAlarm
        '
        Me.txtUpperAlarm.Location = New System.Drawing.Point(200, 18)
        Me.txtUpperAlarm.MaxLength = 10
        Me.txtUpperAlarm.Name = "txtUpperAlarm"
        Me.txtUpperAlarm.Size = New System.Drawing.Size(48, 20)
        Me.txtUpperAlarm.TabIndex = 21
        '
        'grpManTestLimits
        '
        Me.grpManTestLimits.Controls.Add(Me.lblLoLimitCorAction)
        Me.grpManTestLimits.Controls.Add(Me.txtLoLimitCorAction)
        Me.grpManTestLimits.Controls.Add(Me.chkLoLimitNotify)
        Me.grpManTestLimits.Controls.Add(Me.lblLowerLimit)
        Me.grpManTestLimits.Controls.Add(Me.txtLowerLimit)
        Me.grpManTestLimits.Controls.Add(Me.lblUpLimitCorAction)
        Me.grpManTestLimits.Controls.Add(Me.txtUpLimitCorAction)
        Me.grpManTestLimits.Controls.Add(Me.chkUpLimitNotify)
        Me.grpManTestLimits.Controls.Add(Me.lblUpperLimit)
        Me.grpManTestLimits.Controls.Add(Me.txtUpperLimit)
        Me.grpManTestLimits.Location = New System.Drawing.Point(8, 40)
        Me.grpManTestLimits.Name = "grpManTestLimits"
        Me.grpManTestLimits.Size = New System.Drawing.Size(464, 152)
        Me.grpManTestLimits.TabIndex = 30
        Me.grpManTestLimits.TabStop = False
        Me.grpManTestLimits.Text = "Limits"
        '
        'lblLoLimitCorAction
        '
        Me.lblLoLimitCorAction.Location = New System.Drawing.Point(8, 120)
        Me.lblLoLimitCorAction.Name = "lblLoLimitCorAction"
        Me.lblLoLimitCorAction.Size = New System.Drawing.Size(134, 16)
        Me.lblLoLimitCorAction.TabIndex = 33
        Me.lblLoLimitCorAction.Text = "Lower Limit correct action"
        '
        'txtLoLimitCorAction
        '
        Me.txtLoLimitCorAction.Location = New System.Drawing.Point(200, 112)
        Me.txtLoLimitCorAction.MaxLength = 500
        Me.txtLoLimitCorAction.Multiline = True
        Me.txtLoLimitCorAction.Name = "txtLoLimitCorAction"
        Me.txtLoLimitCorAction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLoLimitCorAction.Size = New System.Drawing.Size(248, 32)
        Me.txtLoLimitCorAction.TabIndex = 32
        '
        'chkLoLimitNotify
        '
        Me.chkLoLimitNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkLoLimitNotify.Location = New System.Drawing.Point(320, 88)
        Me.chkLoLimitNotify.Name = "chkLoLimitNotify"
        Me.chkLoLimitNotify.Size = New System.Drawing.Size(136, 24)
        Me.chkLoLimitNotify.TabIndex = 31
        Me.chkLoLimitNotify.Text = "Notify on Lower Limit"
        '
        'lblLowerLimit
        '
        Me.lblLowerLimit.Location = New System.Drawing.Point(8, 92)
        Me.lblLowerLimit.Name = "lblLowerLimit"
        Me.lblLowerLimit.Size = New System.Drawing.Size(78, 16)
        Me.lblLowerLimit.TabIndex = 29
        Me.lblLowerLimit.Text = "Lower  Limit"
        '
        'txtLowerLimit
        '
        Me.txtLowerLimit.Location = New System.Drawing.Point(200, 90)
        Me.txtLowerLimit.MaxLength = 10
        Me.txtLowerLimit.Name = "txtLowerLimit"
        Me.txtLowerLimit.Size = New System.Drawing.Size(48, 20)
        Me.txtLowerLimit.TabIndex = 30
        '
        'lblUpLimitCorAction
        '
        Me.lblUpLimitCorAction.Location = New System.Drawing.Point(8, 48)
        Me.lblUpLimitCorAction.Name = "lblUpLimitCorAction"
        Me.lblUpLimitCorAction.Size = New System.Drawing.Size(152, 16)
        Me.lblUpLimitCorAction.TabIndex = 28
        Me.lblUpLimitCorAction.Text = "Upper Limit corrective action"
        '
        'txtUpLimitCorAction
        '
        Me.txtUpLimitCorAction.Location = New System.Drawing.Point(200, 40)
        Me.txtUpLimitCorAction.MaxLength = 500
        Me.txtUpLimitCorAction.Multiline = True
        Me.txtUpLimitCorAction.Name = "txtUpLimitCorAction"
        Me.txtUpLimitCorAction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtUpLimitCorAction.Size = New System.Drawing.Size(248, 32)
        Me.txtUpLimitCorAction.TabIndex = 26
        '
        'chkUpLimitNotify
        '
        Me.chkUpLimitNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkUpLimitNotify.Location = New System.Drawing.Point(320, 16)
        Me.chkUpLimitNotify.Name = "chkUpLimitNotify"
        Me.chkUpLimitNotify.Size = New System.Drawing.Size(136, 24)
        Me.chkUpLimitNotify.TabIndex = 25
        Me.chkUpLimitNotify.Text = "Notify on Upper Limit"
        '
        'lblUpperLimit
        '
        Me.lblUpperLimit.Location = New System.Drawing.Point(8, 20)
        Me.lblUpperLimit.Name = "lblUpperLimit"
        Me.lblUpperLimit.Size = New System.Drawing.Size(64, 16)
        Me.lblUpperLimit.TabIndex = 20
        Me.lblUpperLimit.Text = "Upper Limit"
        '
        'txtUpperLimit
        '
        Me.txtUpperLimit.Location = New System.Drawing.Point(200, 18)
        Me.txtUpperLimit.MaxLength = 10
        Me.txtUpperLimit.Name = "txtUpperLimit"
        Me.txtUpperLimit.Size = New System.Drawing.Size(48, 20)
        Me.txtUpperLimit.TabIndex = 21
        '
        'txtManualTestName
        '
        Me.txtManualTestName.Location = New System.Drawing.Point(120, 8)
        Me.txtManualTestName.MaxLength = 50
        Me.txtManualTestName.Name = "txtManualTestName"
        Me.txtManualTestName.Size = New System.Drawing.Size(208, 20)
        Me.txtManualTestName.TabIndex = 29
        '
        'lblManualTestName
        '
        Me.lblManualTestName.Location = New System.Drawing.Point(8, 10)
        Me.lblManualTestName.Name = "lblManualTestName"
        Me.lblManualTestName.Size = New System.Drawing.Size(101, 16)
        Me.lblManualTestName.TabIndex = 28
        Me.lblManualTestName.Text = "Manual Test"
        Me.lblManualTestName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Splitter1.Location = New System.Drawing.Point(160, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 493)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'frmComponentSetup
        '
        Me.AcceptButton = Me.btnApplyController
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(738, 493)
        Me.Controls.Add(Me.grpComponentInfo)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.grpSeldatixExplorer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 700)
        Me.Name = "frmComponentSetup"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seldatix Explorer"
        Me.grpSeldatixExplorer.ResumeLayout(False)
        Me.grpComponentInfo.ResumeLayout(False)
        Me.pnlControllerInfo.ResumeLayout(False)
        Me.pnlControllerInfo.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlAutoPollButtons.ResumeLayout(False)
        Me.GroupBoxAlarmSchedule.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.m_DefaultViewGroupBox.ResumeLayout(False)
        Me.pnlControllerButtons.ResumeLayout(False)
        Me.grpControllerStatus.ResumeLayout(False)
        Me.grpControllerConnection.ResumeLayout(False)
        Me.grpControllerConnection.PerformLayout()
        Me.grpMultiflexPwd.ResumeLayout(False)
        Me.grpMultiflexPwd.PerformLayout()
        Me.grpASFlexPwd.ResumeLayout(False)
        Me.grpASFlexPwd.PerformLayout()
        Me.pnlSystemInfo.ResumeLayout(False)
        Me.pnlSystemInfo.PerformLayout()
        Me.pnlSystemButtons.ResumeLayout(False)
        Me.grpSystemStatus.ResumeLayout(False)
        Me.grpSysContactInfo.ResumeLayout(False)
        Me.grpSysContactInfo.PerformLayout()
        Me.pnlCompSetupDefault.ResumeLayout(False)
        Me.grpControllerHelp.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSystemHelp.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCompSetupDefaultButtons.ResumeLayout(False)
        Me.pnlManTestGroup.ResumeLayout(False)
        Me.pnlManTestGroup.PerformLayout()
        Me.pnlManTestGroupButtons.ResumeLayout(False)
        Me.pnlManTest.ResumeLayout(False)
        Me.pnlManTest.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.grpAlarms.ResumeLayout(False)
        Me.grpAlarms.PerformLayout()
        Me.grpManTestLimits.ResumeLayout(False)
        Me.grpManTestLimits.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
