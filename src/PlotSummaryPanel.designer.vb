<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotSummaryPanel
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
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.ValidateButton = New System.Windows.Forms.Button
        Me.TurnInButton = New System.Windows.Forms.Button
        Me.PlotSummaryEditWorkSpace = New QUARARA.CFIFielder.WorkSpace
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonPanel.Controls.Add(Me.TurnInButton)
        Me.ButtonPanel.Controls.Add(Me.ValidateButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 124)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(150, 26)
        '
        'ValidateButton
        '
        Me.ValidateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ValidateButton.Location = New System.Drawing.Point(3, 3)
        Me.ValidateButton.Name = "ValidateButton"
        Me.ValidateButton.Size = New System.Drawing.Size(72, 20)
        Me.ValidateButton.TabIndex = 0
        Me.ValidateButton.Text = "Validate"
        Me.ValidateButton.Visible = False
        '
        'TurnInButton
        '
        Me.TurnInButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TurnInButton.Location = New System.Drawing.Point(75, 3)
        Me.TurnInButton.Name = "TurnInButton"
        Me.TurnInButton.Size = New System.Drawing.Size(72, 20)
        Me.TurnInButton.TabIndex = 1
        Me.TurnInButton.Text = "Turn In"
        '
        'PlotSummaryEditWorkSpace
        '
        Me.PlotSummaryEditWorkSpace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PlotSummaryEditWorkSpace.AutoScroll = True
        Me.PlotSummaryEditWorkSpace.BackColor = System.Drawing.SystemColors.Control
        Me.PlotSummaryEditWorkSpace.Location = New System.Drawing.Point(0, 0)
        Me.PlotSummaryEditWorkSpace.Name = "PlotSummaryEditWorkSpace"
        Me.PlotSummaryEditWorkSpace.Size = New System.Drawing.Size(150, 118)
        '
        'PlotSummaryPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.PlotSummaryEditWorkSpace)
        Me.Name = "PlotSummaryPanel"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlotSummaryEditWorkSpace As WorkSpace
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TurnInButton As System.Windows.Forms.Button
    Friend WithEvents ValidateButton As System.Windows.Forms.Button
End Class
