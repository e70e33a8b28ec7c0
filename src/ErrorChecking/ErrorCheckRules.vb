' Keeps, per field name, the checks registered for one target object, runs them on demand, and
' tracks which of them currently fail. AddCheck groups checks by field. CheckRules(field) reruns
' one field's checks and CheckRules() reruns them all, moving each check into or out of the broken
' collection according to its result. IsValid is true only while that collection is empty. Each
' check captures the target when it is added, so SetTarget affects only checks added after it is
' called.
Namespace ErrorChecking
	Public Class ErrorCheckRules
		Private _BrokenErrorChecks As BrokenErrorCheckRulesCollection
		Private _Target As Object
		Private _ErrorCheckRulesList As Dictionary(Of String, List(Of ErrorCheckMethod))

		Friend Sub New(ByVal objecttocheck As Object)
			SetTarget(objecttocheck)
		End Sub

		Friend Sub SetTarget(ByVal objecttocheck As Object)
			_Target = objecttocheck
		End Sub

		''' <summary>
		''' Created on first use, so an object whose checks have never been run holds no collection
		''' until it is asked for.
		''' </summary>
		Private ReadOnly Property BrokenErrorCheckRulesList() As BrokenErrorCheckRulesCollection
			Get
				If _BrokenErrorChecks Is Nothing Then _BrokenErrorChecks = New BrokenErrorCheckRulesCollection
				Return _BrokenErrorChecks
			End Get

		End Property

		Private ReadOnly Property ErrorCheckRulesList() As Dictionary(Of String, List(Of ErrorCheckMethod))
			Get
				If _ErrorCheckRulesList Is Nothing Then
					_ErrorCheckRulesList = New Dictionary(Of String, List(Of ErrorCheckMethod))
				End If

				Return _ErrorCheckRulesList

			End Get
		End Property

		''' <summary>
		''' Returns the field's list, creating and registering an empty one on first request, so
		''' both AddCheck overloads can append without a separate lookup.
		''' </summary>
		Private Function GetChecksForField(ByVal fieldname As String) As List(Of ErrorCheckMethod)
			Dim list As List(Of ErrorCheckMethod) = Nothing

			If ErrorCheckRulesList.ContainsKey(fieldname) Then
				list = ErrorCheckRulesList(fieldname)
			End If

			If list Is Nothing Then
				list = New List(Of ErrorCheckMethod)
				ErrorCheckRulesList.Add(fieldname, list)
			End If

			Return list
		End Function

		Public Sub AddCheck(ByVal handler As ErrorCheckHandler, ByVal fieldName As String)
			Dim checks As List(Of ErrorCheckMethod) = GetChecksForField(fieldName)
			checks.Add(New ErrorCheckMethod(_Target, handler, fieldName))
		End Sub

		''' <summary>
		''' Groups the check under the field name carried in args, so the same args object serves as
		''' the key and as the handler's input.
		''' </summary>
		Public Sub AddCheck(ByVal handler As ErrorCheckHandler, ByVal args As ErrorCheckArgs)
			Dim checks As List(Of ErrorCheckMethod) = GetChecksForField(args.FieldName)
			checks.Add(New ErrorCheckMethod(_Target, handler, args))
		End Sub

		''' <summary>
		''' An unregistered field name does nothing. A check appears in the broken list only after
		''' it has been run and has returned False.
		''' </summary>
		Public Sub CheckRules(ByVal fieldname As String)
			If ErrorCheckRulesList.ContainsKey(fieldname) Then

				Dim checks As List(Of ErrorCheckMethod) = ErrorCheckRulesList(fieldname)
				If checks Is Nothing Then Exit Sub

				For Each check As ErrorCheckMethod In checks
					If check.Invoke() Then
						BrokenErrorCheckRulesList.Remove(check)
					Else
						BrokenErrorCheckRulesList.Add(check)
					End If
				Next
			End If
		End Sub

		Public Sub CheckRules()
			For Each kvp As KeyValuePair(Of String, List(Of ErrorCheckMethod)) In ErrorCheckRulesList
				Dim checks As List(Of ErrorCheckMethod) = kvp.Value
				For Each check As ErrorCheckMethod In checks
					If check.Invoke() Then
						BrokenErrorCheckRulesList.Remove(check)
					Else
						BrokenErrorCheckRulesList.Add(check)
					End If
				Next
			Next
		End Sub

		''' <summary>
		''' Reflects only checks that have already run. Checks added since the last CheckRules call
		''' have no effect until the rules are rerun.
		''' </summary>
		Friend ReadOnly Property IsValid() As Boolean
			Get
				Return (BrokenErrorCheckRulesList.Count = 0)
			End Get
		End Property

		Public Function GetBrokenErrorCheckRules() As BrokenErrorCheckRulesCollection
			Return BrokenErrorCheckRulesList
		End Function
	End Class
End Namespace
