' Carries the field name a check applies to, fixed at construction, plus a settable description.
' ToString returns the field name, which ErrorCheckMethod uses to build each check's name.
Namespace ErrorChecking
	Public Class ErrorCheckArgs
		Private _FieldName As String
		Private _Description As String

		Public ReadOnly Property FieldName() As String
			Get
				Return _FieldName
			End Get
		End Property

		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		Public Sub New(ByVal fieldname As String)
			_FieldName = fieldname
		End Sub

		Public Overrides Function ToString() As String
			Return _FieldName
		End Function

	End Class
End Namespace
