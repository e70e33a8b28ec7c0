<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainAppForm
  Inherits Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.MainAppMenu = New System.Windows.Forms.MainMenu
    Me.LeftMenuItem = New System.Windows.Forms.MenuItem
    Me.RightMenuItem = New System.Windows.Forms.MenuItem
    Me.MainStatusBar = New System.Windows.Forms.StatusBar
    Me.MainWorkspace = New QUARARA.CFIFielder.WorkSpace
    Me.SuspendLayout()
    '
    'MainAppMenu
    '
    Me.MainAppMenu.MenuItems.Add(Me.LeftMenuItem)
    Me.MainAppMenu.MenuItems.Add(Me.RightMenuItem)
    '
    'LeftMenuItem
    '
    Me.LeftMenuItem.Text = "File"
    '
    'RightMenuItem
    '
    Me.RightMenuItem.Text = "Menu"
    '
    'MainStatusBar
    '
    Me.MainStatusBar.Location = New System.Drawing.Point(0, 246)
    Me.MainStatusBar.Name = "MainStatusBar"
    Me.MainStatusBar.Size = New System.Drawing.Size(240, 22)
    '
    'MainWorkspace
    '
    Me.MainWorkspace.AutoScroll = True
    Me.MainWorkspace.Location = New System.Drawing.Point(3, 3)
    Me.MainWorkspace.Name = "MainWorkspace"
    Me.MainWorkspace.Size = New System.Drawing.Size(205, 215)
    '
    'MainAppForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.AutoScroll = True
    Me.ClientSize = New System.Drawing.Size(240, 268)
    Me.Controls.Add(Me.MainStatusBar)
    Me.Controls.Add(Me.MainWorkspace)
    Me.Menu = Me.MainAppMenu
    Me.Name = "MainAppForm"
    Me.Text = "< Program Name >"
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents MainAppMenu As System.Windows.Forms.MainMenu
  Private WithEvents MainWorkspace As WorkSpace
  Friend WithEvents MainStatusBar As System.Windows.Forms.StatusBar
  Friend WithEvents LeftMenuItem As System.Windows.Forms.MenuItem
  Friend WithEvents RightMenuItem As System.Windows.Forms.MenuItem

End Class
