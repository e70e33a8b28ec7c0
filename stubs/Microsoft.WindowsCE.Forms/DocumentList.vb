' Stand-in for the Windows Mobile device's DocumentList control (Microsoft.WindowsCE.Forms), which
' no machine here has: it lists the files of \My Documents\<SelectedDirectory> that match the
' filter's pattern and raises DocumentActivated for the one chosen.
Public Class DocumentList
  Inherits ListBox

  Public Event DocumentActivated(ByVal sender As Object, ByVal e As DocumentListEventArgs)

  Public Property SelectedDirectory() As String = String.Empty
  ''' <summary>"description|pattern"; the pattern after the bar picks the files.</summary>
  Public Property Filter() As String = String.Empty
  Public Property FilterIndex() As Integer

  Private ReadOnly Property FolderPath() As String
    Get
      Return "\My Documents\" & SelectedDirectory
    End Get
  End Property

  ''' <summary>The files are listed anew each time the list gets the focus.</summary>
  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    Items.Clear()
    Dim folder As New IO.DirectoryInfo(FolderPath)
    If folder.Exists Then
      ' The device's file system compares names without regard to case.
      Dim pattern As String = LCase(Filter.Substring(Filter.IndexOf("|"c) + 1))
      For Each file As IO.FileInfo In folder.GetFiles()
        If LCase(file.Name) Like pattern Then Items.Add(file.Name)
      Next
    End If
    MyBase.OnGotFocus(e)
  End Sub

  Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
    MyBase.OnDoubleClick(e)
    ActivateSelected()
  End Sub

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    If e.KeyCode = Keys.Enter Then ActivateSelected()
  End Sub

  Private Sub ActivateSelected()
    If SelectedItem IsNot Nothing Then
      RaiseEvent DocumentActivated(Me, New DocumentListEventArgs(FolderPath & "\" & CStr(SelectedItem)))
    End If
  End Sub

End Class
