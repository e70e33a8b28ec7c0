' Binds one check handler to the object it checks and to that check's arguments, so the rule set
' can rerun it later through Invoke and identify it by name.
Namespace ErrorChecking
	Friend Class ErrorCheckMethod
		Private _Target As Object
		Private _Handler As ErrorCheckHandler
		Private _ErrorCheckName As String = String.Empty
		Private _ErrorCheckArgs As ErrorCheckArgs

		Public Overrides Function ToString() As String
			Return _ErrorCheckName
		End Function

		Public ReadOnly Property ErrorCheckName() As String
			Get
				Return _ErrorCheckName
			End Get
		End Property

		Public ReadOnly Property ErrorCheckArgs() As ErrorCheckArgs
			Get
				Return _ErrorCheckArgs
			End Get
		End Property

		Public Sub New(ByVal target As Object, ByVal handler As ErrorCheckHandler, ByVal fieldname As String)
			_Target = target
			_Handler = handler
			_ErrorCheckArgs = New ErrorCheckArgs(fieldname)

			' The name joins the handler's method name and the field name: a handler named
			' CheckRequired on field PLOT gives "CheckRequired!PLOT".
			_ErrorCheckName = handler.Method.Name & "!" & _ErrorCheckArgs.ToString

		End Sub

		Public Sub New(ByVal target As Object, ByVal handler As ErrorCheckHandler, ByVal args As ErrorCheckArgs)
			_Target = target
			_Handler = handler
			_ErrorCheckArgs = args

			_ErrorCheckName = handler.Method.Name & "!" & _ErrorCheckArgs.ToString

		End Sub

		''' <summary>
		''' True means the check passed. ErrorCheckRules removes a passing check from its broken
		''' list and adds a failing one.
		''' </summary>
		Public Function Invoke() As Boolean
			Return _Handler.Invoke(_Target, _ErrorCheckArgs)
		End Function

	End Class
End Namespace
