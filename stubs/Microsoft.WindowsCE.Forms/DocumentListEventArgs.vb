' Stand-in for the Windows Mobile device's DocumentListEventArgs (Microsoft.WindowsCE.Forms):
' the path of the file chosen in a DocumentList, in the device's form.
Public Class DocumentListEventArgs
  Inherits EventArgs

  Public ReadOnly Property Path() As String

  Public Sub New(ByVal path As String)
    Me.Path = path
  End Sub

End Class
