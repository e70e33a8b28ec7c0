<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotMainPanel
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
        Me.PanelTitleLabel = New System.Windows.Forms.Label
        Me.UnsavedLabel = New System.Windows.Forms.Label
        Me.PlotMainWorkSpace = New WorkSpace
        Me.SuspendLayout()
        '
        'PanelTitleLabel
        '
        Me.PanelTitleLabel.BackColor = System.Drawing.Color.Black
        Me.PanelTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTitleLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.PanelTitleLabel.ForeColor = System.Drawing.Color.White
        Me.PanelTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.PanelTitleLabel.Name = "PanelTitleLabel"
        Me.PanelTitleLabel.Size = New System.Drawing.Size(150, 20)
        Me.PanelTitleLabel.Text = "Plot Information"
        '
        'UnsavedLabel
        '
        Me.UnsavedLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnsavedLabel.BackColor = System.Drawing.Color.Yellow
        Me.UnsavedLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.UnsavedLabel.ForeColor = System.Drawing.Color.Red
        Me.UnsavedLabel.Location = New System.Drawing.Point(136, 6)
        Me.UnsavedLabel.Name = "UnsavedLabel"
        Me.UnsavedLabel.Size = New System.Drawing.Size(8, 8)
        Me.UnsavedLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.UnsavedLabel.Visible = False
        '
        'PlotMainWorkSpace
        '
        Me.PlotMainWorkSpace.AutoScroll = True
        Me.PlotMainWorkSpace.BackColor = System.Drawing.Color.White
        Me.PlotMainWorkSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotMainWorkSpace.Location = New System.Drawing.Point(0, 20)
        Me.PlotMainWorkSpace.Name = "PlotMainWorkSpace"
        Me.PlotMainWorkSpace.Size = New System.Drawing.Size(150, 130)
        '
        'PlotMainPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.UnsavedLabel)
        Me.Controls.Add(Me.PlotMainWorkSpace)
        Me.Controls.Add(Me.PanelTitleLabel)
        Me.Name = "PlotMainPanel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTitleLabel As System.Windows.Forms.Label
    Friend WithEvents PlotMainWorkSpace As WorkSpace
    Friend WithEvents UnsavedLabel As System.Windows.Forms.Label

End Class
