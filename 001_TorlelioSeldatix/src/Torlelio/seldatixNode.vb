' Extends the WinForms tree node with five extra values that callers set and read back. The
' properties only store what they are given, without checks, and the node's tree behaviour is
' inherited unchanged.
Imports Torlelio.Seldatix
Imports System
Imports System.data
Imports System.Windows.Forms


Namespace Global.Torlelio
Public Class seldatixNode
    Inherits System.Windows.Forms.TreeNode

    ''' <summary>
    ''' Each backing field keeps its type default, zero or Nothing, until a caller assigns it.
    ''' </summary>
    Private intSeldatixNodeType As Integer
    Private strTableName As String
    Private lngAutoindex As Long
    Private strParentID As String
    Private intObjectID As Integer


    Public Property nodeType() As Integer
        Get
            Return intSeldatixNodeType
        End Get
        Set(ByVal Value As Integer)
            intSeldatixNodeType = Value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return strTableName
        End Get
        Set(ByVal Value As String)
            strTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' This is separate from the inherited Index, which reports the node's position among its
    ''' siblings.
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
End Namespace
