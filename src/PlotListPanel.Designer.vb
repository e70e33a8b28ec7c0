<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotListPanel
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
    Me._DocumentList = New Microsoft.WindowsCE.Forms.DocumentList
    Me.SuspendLayout()
    '
    '_DocumentList
    '
    Me._DocumentList.Location = New System.Drawing.Point(0, 0)
    Me._DocumentList.Name = "_DocumentList"
    Me._DocumentList.Size = New System.Drawing.Size(150, 150)
    Me._DocumentList.TabIndex = 0
    '
    'PlotListPanel
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.Controls.Add(Me._DocumentList)
    Me.Name = "PlotListPanelX"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents _DocumentList As Microsoft.WindowsCE.Forms.DocumentList

End Class
