' Declares the state for a component setup form: tree view image index constants, auto-poll
' scheduling objects, child setup forms, a public event, a native SendMessage import and the
' designer-created controls. Fields declared WithEvents let Handles clauses in the class react to
' events from these objects. Assigning a new object to such a field detaches those handlers from
' the old object and attaches them to the new one. Controls are Friend, so any code in the
' assembly can reach them.
#Region "Imports"

Imports GarlaTro
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb

Imports System.Drawing
#End Region

Partial Public Class frmComponentSetup
    Inherits System.Windows.Forms.Form
#Region "Vars"

    ' WCF work - make this var public

#Region "TreeView Image List Indexes Enumerated"

    ''' <summary>
    ''' Each tree node kind has a pair of indexes: the normal image at an even index and the
    ''' selected image at the next index. For example, CONTROLLER_NORMAL is 2 and
    ''' CONTROLLER_SELECTED is 3. Images must sit in the image list in this order, or nodes will
    ''' show the wrong picture.
    ''' </summary>
    Const ROOT_NORMAL As Integer = 0
    Const ROOT_SELECTED As Integer = 1
    Const CONTROLLER_NORMAL As Integer = 2
    Const CONTROLLER_SELECTED As Integer = 3
    Const SYSTEM_NORMAL As Integer = 4
    Const SYSTEM_SELECTED As Integer = 5
    Const TESTGROUP_NORMAL As Integer = 6
    Const TESTGROUP_SELECTED As Integer = 7
    Const MANTEST_NORMAL As Integer = 8
    Const MANTEST_SELECTED As Integer = 9


#End Region

    ''' <summary>
    ''' Holds a modConsts.udtAutoPoll value, which the class keeps for its own use.
    ''' </summary>
    Private AutoPollStruct As modConsts.udtAutoPoll
    Private autoPollAlarmSchedule As Torlelio.Seldatix.Schedule.AutoPollMinutely
    ''' <summary>
    ''' WithEvents lets handlers in the class respond to this setup object's events. Replacing the
    ''' object moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents alarmScheduleSetup As AutoPollAlarmsSetup

    ''' <summary>
    ''' Public, so code outside the form can read or set this node directly.
    ''' </summary>
    Public tvParent As seldatixNode
    ''' <summary>
    ''' Declared WithEvents, so Handles clauses can pick up events from the auto-poll setup form
    ''' while it is assigned here.
    ''' </summary>
    Private WithEvents fAutoPollSetup As frmAutoPollSetup
    ''' <summary>
    ''' A private flag of the form; it starts as False, like every Boolean field.
    ''' </summary>
    Private autoPollUpdated As Boolean

    ''' <summary>
    ''' Subscribers attach handlers of the AutoPollChangedEventHandler delegate type. RaiseEvent
    ''' does nothing when there are no subscribers.
    ''' </summary>
    Public Event AutoPollChanged As AutoPollChangedEventHandler

    ''' <summary>
    ''' The Ansi modifier binds to the ANSI entry point, SendMessageA. SendMessage runs
    ''' synchronously and returns only after the target window procedure has handled the message.
    ''' wParam and lParam are declared as Integer, so each carries a 32-bit value.
    ''' </summary>
    Private Declare Ansi Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

#End Region


#Region "Components Designer Properties"

  ''' <summary>
  ''' Disposing this container disposes every component that was added to it.
  ''' </summary>
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' Friend WithEvents makes each control visible across the assembly and lets Handles clauses in
  ''' this class bind to its events.
  ''' </summary>
  Friend WithEvents grpSeldatixExplorer As System.Windows.Forms.GroupBox
  Friend WithEvents tvSeldatixExplorer As System.Windows.Forms.TreeView
  Friend WithEvents btnNewSystem As System.Windows.Forms.Button
  Friend WithEvents btnNewController As System.Windows.Forms.Button
  Friend WithEvents btnNewManTestGroup As System.Windows.Forms.Button
  Friend WithEvents btnNewManTest As System.Windows.Forms.Button
  Friend WithEvents grpComponentInfo As System.Windows.Forms.GroupBox
  ''' <summary>
  ''' A ContextMenu is built from MenuItem objects and is shown through a control's ContextMenu
  ''' property.
  ''' </summary>
  Friend WithEvents tvContextMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  ''' <summary>
  ''' The panels below group the controls for each kind of component, so one set of fields can be
  ''' shown at a time.
  ''' </summary>
  Friend WithEvents pnlManTest As System.Windows.Forms.Panel
  Friend WithEvents btnCancelManTest As System.Windows.Forms.Button
  Friend WithEvents btnApplyManTest As System.Windows.Forms.Button
  Friend WithEvents btnDeleteManTest As System.Windows.Forms.Button
  Friend WithEvents grpAlarms As System.Windows.Forms.GroupBox
  Friend WithEvents lblLoAlarmCorAction As System.Windows.Forms.Label
  Friend WithEvents txtLoAlarmCorAction As System.Windows.Forms.TextBox
  Friend WithEvents chkLoAlarmNotify As System.Windows.Forms.CheckBox
  Friend WithEvents lblLowerAlarm As System.Windows.Forms.Label
  Friend WithEvents txtLowerAlarm As System.Windows.Forms.TextBox
  Friend WithEvents lblUpAlarmCorAction As System.Windows.Forms.Label
  Friend WithEvents txtUpAlarmCorAction As System.Windows.Forms.TextBox
  Friend WithEvents chkUpAlarmNotify As System.Windows.Forms.CheckBox
  Friend WithEvents lblUpperAlarm As System.Windows.Forms.Label
  Friend WithEvents txtUpperAlarm As System.Windows.Forms.TextBox
  Friend WithEvents grpManTestLimits As System.Windows.Forms.GroupBox
  Friend WithEvents lblLoLimitCorAction As System.Windows.Forms.Label
  Friend WithEvents txtLoLimitCorAction As System.Windows.Forms.TextBox
  Friend WithEvents chkLoLimitNotify As System.Windows.Forms.CheckBox
  Friend WithEvents lblLowerLimit As System.Windows.Forms.Label
  Friend WithEvents txtLowerLimit As System.Windows.Forms.TextBox
  Friend WithEvents lblUpLimitCorAction As System.Windows.Forms.Label
  Friend WithEvents txtUpLimitCorAction As System.Windows.Forms.TextBox
  Friend WithEvents chkUpLimitNotify As System.Windows.Forms.CheckBox
  Friend WithEvents lblUpperLimit As System.Windows.Forms.Label
  Friend WithEvents txtUpperLimit As System.Windows.Forms.TextBox
  Friend WithEvents txtManualTestName As System.Windows.Forms.TextBox
  Friend WithEvents lblManualTestName As System.Windows.Forms.Label
  Friend WithEvents pnlManTestGroup As System.Windows.Forms.Panel
  Friend WithEvents btnManTestGroup As System.Windows.Forms.Button
  Friend WithEvents btnApplyManTestGroup As System.Windows.Forms.Button
  Friend WithEvents btnDeleteManTestGroup As System.Windows.Forms.Button
  Friend WithEvents txtManTestGroupNotes As System.Windows.Forms.TextBox
  Friend WithEvents lblManTestGroupNotes As System.Windows.Forms.Label
  Friend WithEvents txtManTestGroupName As System.Windows.Forms.TextBox
  Friend WithEvents lblManTestGroup As System.Windows.Forms.Label
  ''' <summary>
  ''' Panel for the default view, holding the controller and system help group boxes declared next.
  ''' </summary>
  Friend WithEvents pnlCompSetupDefault As System.Windows.Forms.Panel
  Friend WithEvents grpControllerHelp As System.Windows.Forms.GroupBox
  Friend WithEvents grpSystemHelp As System.Windows.Forms.GroupBox
  Friend WithEvents btnExitComponentSetup As System.Windows.Forms.Button
  Friend WithEvents pnlControllerInfo As System.Windows.Forms.Panel
  Friend WithEvents pnlControllerButtons As System.Windows.Forms.Panel
  Friend WithEvents btnApplyController As System.Windows.Forms.Button
  Friend WithEvents btnCancelController As System.Windows.Forms.Button
  Friend WithEvents btnDeleteController As System.Windows.Forms.Button
  Friend WithEvents grpControllerStatus As System.Windows.Forms.GroupBox
  ''' <summary>
  ''' Radio buttons that share a parent container check exclusively of one another. Checking one
  ''' unchecks the others in the same container.
  ''' </summary>
  Friend WithEvents rbtControllerInActive As System.Windows.Forms.RadioButton
  Friend WithEvents rbtControllerActive As System.Windows.Forms.RadioButton
  Friend WithEvents grpControllerConnection As System.Windows.Forms.GroupBox
  ''' <summary>
  ''' Modem port choices are kept apart from the serial port list below, so each kind of connection
  ''' keeps its own selection.
  ''' </summary>
  Friend WithEvents cboModemPort As System.Windows.Forms.ComboBox
  Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
  Friend WithEvents lblModemPort As System.Windows.Forms.Label
  Friend WithEvents txtIPPort As System.Windows.Forms.TextBox
  Friend WithEvents lblIPPort As System.Windows.Forms.Label
  ''' <summary>
  ''' These three default-connection buttons exclude one another only when they share a parent
  ''' container.
  ''' </summary>
  Friend WithEvents rbtDefaultIP As System.Windows.Forms.RadioButton
  Friend WithEvents rbtDefaultDirect As System.Windows.Forms.RadioButton
  Friend WithEvents rbtDefaultPhone As System.Windows.Forms.RadioButton
  Friend WithEvents cboSerialPort As System.Windows.Forms.ComboBox
  Friend WithEvents txtControllerPhone As System.Windows.Forms.TextBox
  Friend WithEvents lblControllerDirect As System.Windows.Forms.Label
  Friend WithEvents lblControllerIP As System.Windows.Forms.Label
  Friend WithEvents lblControllerPhone As System.Windows.Forms.Label
  Friend WithEvents cboControllerType As System.Windows.Forms.ComboBox
  Friend WithEvents lblControllerType As System.Windows.Forms.Label
  Friend WithEvents txtControllerName As System.Windows.Forms.TextBox
  Friend WithEvents lblControllerName As System.Windows.Forms.Label
  ''' <summary>
  ''' Its user default buttons follow the same rule: only one can be checked within a shared
  ''' container.
  ''' </summary>
  Friend WithEvents grpMultiflexPwd As System.Windows.Forms.GroupBox
  Friend WithEvents rbtUser3Default As System.Windows.Forms.RadioButton
  Friend WithEvents rbtUser2Default As System.Windows.Forms.RadioButton
#End Region

End Class
