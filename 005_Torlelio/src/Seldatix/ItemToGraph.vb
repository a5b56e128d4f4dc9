' Holds one item that can be graphed, either a controller parameter or a user-defined formula,
' with its ID, name and note, and uses the name as its text form.
Imports System

Namespace Seldatix
Public Class ItemToGraph

	Public Enum eItemType
		ControllerParameter
		UserDefinedFormula
	End Enum


	Private _ItemID As Integer
	Public Property [ItemID]() As Integer
		Get
			Return _ItemID
		End Get
		Set(ByVal Value As Integer)
			_ItemID = Value
		End Set
	End Property

	Private _ItemType As eItemType
	Public Property [ItemType]() As eItemType
		Get
			Return _ItemType
		End Get
		Set(ByVal Value As eItemType)
			_ItemType = Value
		End Set
	End Property

	Private _ItemName As String
	Public Property [ItemName]() As String
		Get
			Return _ItemName
		End Get
		Set(ByVal Value As String)
			_ItemName = Value
		End Set
	End Property

	Private _ItemNote As String
	Public Property [ItemNote]() As String
		Get
			Return _ItemNote
		End Get
		Set(ByVal Value As String)
			_ItemNote = Value
		End Set
	End Property

	''' <summary>
	''' Each value is stored unchanged through its property, so a null name or note stays null.
	''' </summary>
	Public Sub New(ID As Integer, ByVal Type As eItemType, ByVal Name As String, ByVal Note As String)
		Me.ItemID = ID
		Me.ItemName = Name
		Me.ItemNote = Note
		Me.ItemType = Type
	End Sub

	''' <summary>
	''' Returns the name as the item's string form, which is Nothing when no name was set.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.ItemName
	End Function

End Class

End Namespace
