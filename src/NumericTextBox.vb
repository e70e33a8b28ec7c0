''' <summary>
''' A TextBox that drops typed characters unless they are digits or control keys such as Backspace.
''' </summary>
Public Class NumericTextBox
	Inherits TextBox

	Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
		If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
			e.Handled = True
		End If

		MyBase.OnKeyPress(e)

	End Sub

End Class
