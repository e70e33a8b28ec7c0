Namespace ErrorChecking

    ''' <summary>
    ''' A binding list that refuses every change from outside while IsReadOnly is True. A derived
    ''' list sets it False around its own changes, then True again.
    ''' </summary>
    Public Class ReadOnlyBindingList(Of T)
        Inherits ComponentModel.BindingList(Of T)

        Protected Property IsReadOnly() As Boolean = True

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            CheckWritable()
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            CheckWritable()
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            CheckWritable()
            MyBase.ClearItems()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            CheckWritable()
            MyBase.SetItem(index, item)
        End Sub

        Private Sub CheckWritable()
            If IsReadOnly Then Throw New NotSupportedException("The list is read-only.")
        End Sub

    End Class

End Namespace
