' Exposes the controller connection settings entered on this setup form as read-only properties,
' so other code can read the name, host, port, password, phone, connection type and modem port
' from the form's controls. Each property reads its control when it is called, so it returns
' whatever the user has entered so far and nothing is cached. The form also declares three events
' for other code to handle.
Option Strict Off
Option Explicit On 

Imports GarlaTro.Sap
Imports dbWrapper
Partial Public Class frmComponentSetup
	Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        btnExitComponentSetup.Visible = False
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The null check covers the case where no component container was created.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Member Variables"
    Dim dwPublic As New DataAccessOleDbStyle
    Public Event OnControllerConnect As OnControllerConnectEventHandler
    Public Event OnExportToTrack2 As OnExportToTrack2EventHandler
    Public Event OnOpenSmtpServer As OnOpenSmtpServerEventHandler
#End Region

#Region "Controller Properties"
    Public ReadOnly Property ControllerName() As String
        Get
            ControllerName = txtControllerName.Text
        End Get
    End Property

    Public ReadOnly Property ControllerHost() As String
        Get
            ControllerHost = txtIPAddress.Text
        End Get
    End Property

    Public ReadOnly Property ControllerPort() As String
        Get
            ControllerPort = txtIPPort.Text
        End Get
    End Property

    Public ReadOnly Property ControllerAdminPassword() As String
        Get
            ControllerAdminPassword = txtAdminPwd.Text
        End Get
    End Property

    Public ReadOnly Property ControllerID() As Integer
        Get
            ControllerID = Convert.ToInt32(selectedSeldatixNode.nodeIndex)
        End Get
    End Property

    Public ReadOnly Property ModemConnection() As Boolean
        Get
            ModemConnection = Me.rbtDefaultPhone.Checked
        End Get
    End Property

    Public ReadOnly Property TCPIPConnection() As Boolean
        Get
            TCPIPConnection = Me.rbtDefaultIP.Checked
        End Get
    End Property

    Public ReadOnly Property Phone() As String
        Get
            Phone = txtControllerPhone.Text
        End Get
    End Property

    Public ReadOnly Property COMPort() As Integer
        Get
            ' SelectedIndex starts at zero, so the first list entry gives port 1; with nothing
            ' selected, SelectedIndex is -1 and the result is 0.
            COMPort = Me.cboModemPort.SelectedIndex + 1
        End Get
    End Property

#End Region

End Class
