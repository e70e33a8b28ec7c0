<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotDetailsPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.PlotDetailsEditWorkSpace = New QUARARA.CFIFielder.WorkSpace()
        Me.SuspendLayout()
        '
        'PlotDetailsEditWorkSpace
        '
        Me.PlotDetailsEditWorkSpace.AutoScroll = True
        Me.PlotDetailsEditWorkSpace.BackColor = System.Drawing.SystemColors.Control
        Me.PlotDetailsEditWorkSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotDetailsEditWorkSpace.Location = New System.Drawing.Point(0, 0)
        Me.PlotDetailsEditWorkSpace.Name = "PlotDetailsEditWorkSpace"
        Me.PlotDetailsEditWorkSpace.Size = New System.Drawing.Size(150, 150)
        '
        'PlotDetailsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Controls.Add(Me.PlotDetailsEditWorkSpace)
        Me.Name = "PlotDetailsPanel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlotDetailsEditWorkSpace As QUARARA.CFIFielder.WorkSpace

End Class
