' Stand-in for the Windows Mobile device's InputPanel (Microsoft.WindowsCE.Forms), the on-screen
' keyboard, which no machine here has: it keeps Enabled and leaves the whole working area visible.
Public Class InputPanel

  Public Event EnabledChanged(ByVal sender As Object, ByVal e As EventArgs)

  Private _Enabled As Boolean

  Public Property Enabled() As Boolean
    Get
      Return _Enabled
    End Get
    Set(ByVal value As Boolean)
      If value <> _Enabled Then
        _Enabled = value
        RaiseEvent EnabledChanged(Me, EventArgs.Empty)
      End If
    End Set
  End Property

  Public ReadOnly Property VisibleDesktop() As Drawing.Rectangle
    Get
      Return Screen.PrimaryScreen.WorkingArea
    End Get
  End Property

End Class
