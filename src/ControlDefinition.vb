''' <summary>
''' How one field is shown: a ControlType value, a FieldLock value and the
''' label text. It cannot be changed after construction.
''' </summary>
Public Class ControlDefinition

#Region "  Fields  "

	Private _ControlType As Integer = -1
	Private _Lock As Integer = -1
	Private _DisplayName As String = String.Empty

#End Region '  Fields

#Region "  Properties  "

	Public ReadOnly Property ControlType() As Integer
		Get
			Return _ControlType
		End Get
	End Property

	Public ReadOnly Property [Lock]() As Integer
		Get
			Return _Lock
		End Get
	End Property

	Public ReadOnly Property DisplayName() As String
		Get
			Return _DisplayName
		End Get
	End Property

#End Region '  Properties

#Region "  construction and finalization  "

	Public Sub New(ByVal type As Integer, ByVal [lock] As Integer, ByVal name As String)
		_ControlType = type
		_Lock = [lock]
		_DisplayName = name
	End Sub

#End Region '  construction and finalization

End Class
