''' <summary>
''' Holds one field: its name, a data-type string and the ControlDefinition that says how it is
''' shown. All three are fixed by the constructor. ControlColumnBuilder names each created control
''' after Name and reads ControlDefinition for the control type, lock and label text.
''' </summary>
Public Class FieldDataDefinition

#Region "  Fields  "

	Private _FieldName As String = String.Empty
	Private _FieldDataType As String = String.Empty
	Private _ControlDefinition As ControlDefinition = Nothing

#End Region '  Fields

#Region "  Properties  "

	Public ReadOnly Property Name() As String
		Get
			Return _FieldName
		End Get
	End Property

	Public ReadOnly Property DataType() As String
		Get
			Return _FieldDataType
		End Get
	End Property

	Public ReadOnly Property ControlDefinition() As ControlDefinition
		Get
			Return _ControlDefinition
		End Get
	End Property

#End Region '  Properties

#Region "  construction and finalization  "

	Public Sub New(ByVal name As String, ByVal datatype As String, _
			ByVal controldefinition As ControlDefinition)
		_FieldName = name
		_FieldDataType = datatype
		_ControlDefinition = controldefinition
	End Sub

#End Region '  construction and finalization

End Class
