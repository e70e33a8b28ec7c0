' Records failed error checks as read-only snapshots and keeps them in a list that outside code
' can read but only this assembly can change. Adding a check first drops any entry with the same
' check name, so a name appears at most once while entries come only through Add.
Namespace ErrorChecking

    Public Class BrokenErrorCheck

        Public ReadOnly Property ErrorCheckName() As String
        Public ReadOnly Property Description() As String
        Public ReadOnly Property FieldName() As String

        ''' <summary>
        ''' Copies the name, description and field name at construction, so later reassignment of
        ''' the check's args does not alter this entry.
        ''' </summary>
        Friend Sub New(check As ErrorCheckMethod)
            _ErrorCheckName = check.ErrorCheckName
            _Description = check.ErrorCheckArgs.Description
            _FieldName = check.ErrorCheckArgs.FieldName
        End Sub

    End Class

    Public Class BrokenErrorCheckRulesCollection
        Inherits ReadOnlyBindingList(Of BrokenErrorCheck)

#Region " Collection business methods "

        ''' <summary>
        ''' Scans in list order and returns the first entry for the field, or Nothing when no entry
        ''' matches.
        ''' </summary>
        Public Function GetFirstBrokenCheck(fieldname As String) As BrokenErrorCheck
            For Each rule As BrokenErrorCheck In Me
                If rule.FieldName = fieldname Then
                    Return rule
                End If
            Next

            Return Nothing
        End Function

#End Region

#Region " Code not requiring Authorization "

        Friend Sub New()

        End Sub

        Friend Sub Add(rule As ErrorCheckMethod)

            ' Removing first keeps one entry per check name, and a re-added check moves to the end
            ' of the list.
            Remove(rule)
            ' Read-only is lifted only around the base Add and then restored, so outside callers
            ' still cannot change the list.
            IsReadOnly = False
            MyBase.Add(New BrokenErrorCheck(rule))
            IsReadOnly = True

        End Sub

        Friend Sub Remove(rule As ErrorCheckMethod)

            Me.IsReadOnly = False
            For index As Integer = 0 To Me.Count - 1
                If Me(index).ErrorCheckName = rule.ErrorCheckName Then
                    Me.RemoveAt(index)
                    ' The loop bound is fixed at the starting count, so going on after RemoveAt
                    ' could index past the shortened list; only the first match is removed.
                    Exit For
                End If
            Next
            Me.IsReadOnly = True

        End Sub

        Public Overrides Function ToString() As String

            Dim currentrule As BrokenErrorCheck
            Dim blnfirst As Boolean = True

            Dim strBuilder As New Text.StringBuilder

            For Each currentrule In Me

                ' Puts a newline only between descriptions, so entries "A" and "B" give "A", a
                ' newline and "B" with no trailing newline, and an empty list gives "".
                If blnfirst Then
                    blnfirst = False
                Else
                    strBuilder.Append(Environment.NewLine)
                End If
                strBuilder.Append(currentrule.Description)

            Next

            Return strBuilder.ToString

        End Function

#End Region

    End Class


End Namespace
