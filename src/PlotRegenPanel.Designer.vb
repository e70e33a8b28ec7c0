<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotRegenPanel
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
        Me.RegenEditWorkSpace = New WorkSpace()
        Me.RegenListView = New System.Windows.Forms.ListView()
        Me.RegenIDColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.DiameterColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SpeciesColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.AddRegenButton = New System.Windows.Forms.Button()
        Me.SeedlingsButton = New System.Windows.Forms.Button()
        Me.SaplingsButton = New System.Windows.Forms.Button()
        Me.ActiveRegenLabel = New System.Windows.Forms.Label()
        Me.RemoveRegenButton = New System.Windows.Forms.Button()
        Me.CloseRegenEditPanelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RegenEditWorkSpace
        '
        Me.RegenEditWorkSpace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.RegenEditWorkSpace.AutoScroll = True
        Me.RegenEditWorkSpace.BackColor = System.Drawing.SystemColors.Control
        Me.RegenEditWorkSpace.Location = New System.Drawing.Point(79, 21)
        Me.RegenEditWorkSpace.Name = "RegenEditWorkSpace"
        Me.RegenEditWorkSpace.Size = New System.Drawing.Size(68, 126)
        '
        'RegenListView
        '
        Me.RegenListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.RegenListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegenListView.Columns.Add(Me.RegenIDColumnHeader)
        Me.RegenListView.Columns.Add(Me.DiameterColumnHeader)
        Me.RegenListView.Columns.Add(Me.SpeciesColumnHeader)
        Me.RegenListView.FullRowSelect = True
        Me.RegenListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.RegenListView.Location = New System.Drawing.Point(3, 55)
        Me.RegenListView.Name = "RegenListView"
        Me.RegenListView.Size = New System.Drawing.Size(70, 64)
        Me.RegenListView.TabIndex = 2
        Me.RegenListView.View = System.Windows.Forms.View.Details
        '
        'RegenIDColumnHeader
        '
        Me.RegenIDColumnHeader.Text = "RegenID"
        Me.RegenIDColumnHeader.Width = 0
        '
        'DiameterColumnHeader
        '
        Me.DiameterColumnHeader.Text = "Diameter"
        Me.DiameterColumnHeader.Width = 60
        '
        'SpeciesColumnHeader
        '
        Me.SpeciesColumnHeader.Text = "Species"
        Me.SpeciesColumnHeader.Width = 60
        '
        'AddRegenButton
        '
        Me.AddRegenButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddRegenButton.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.AddRegenButton.Location = New System.Drawing.Point(3, 125)
        Me.AddRegenButton.Name = "AddRegenButton"
        Me.AddRegenButton.Size = New System.Drawing.Size(30, 22)
        Me.AddRegenButton.TabIndex = 3
        Me.AddRegenButton.Text = "+"
        '
        'SeedlingsButton
        '
        Me.SeedlingsButton.Location = New System.Drawing.Point(3, 3)
        Me.SeedlingsButton.Name = "SeedlingsButton"
        Me.SeedlingsButton.Size = New System.Drawing.Size(70, 20)
        Me.SeedlingsButton.TabIndex = 0
        Me.SeedlingsButton.Text = "Seedlings"
        '
        'SaplingsButton
        '
        Me.SaplingsButton.Location = New System.Drawing.Point(3, 29)
        Me.SaplingsButton.Name = "SaplingsButton"
        Me.SaplingsButton.Size = New System.Drawing.Size(70, 20)
        Me.SaplingsButton.TabIndex = 1
        Me.SaplingsButton.Text = "Saplings"
        '
        'ActiveRegenLabel
        '
        Me.ActiveRegenLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActiveRegenLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.ActiveRegenLabel.Location = New System.Drawing.Point(79, 3)
        Me.ActiveRegenLabel.Name = "ActiveRegenLabel"
        Me.ActiveRegenLabel.Size = New System.Drawing.Size(43, 15)
        Me.ActiveRegenLabel.Text = "X"
        '
        'RemoveRegenButton
        '
        Me.RemoveRegenButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveRegenButton.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.RemoveRegenButton.Location = New System.Drawing.Point(43, 125)
        Me.RemoveRegenButton.Name = "RemoveRegenButton"
        Me.RemoveRegenButton.Size = New System.Drawing.Size(30, 22)
        Me.RemoveRegenButton.TabIndex = 4
        Me.RemoveRegenButton.Text = "-"
        '
        'CloseRegenEditPanelButton
        '
        Me.CloseRegenEditPanelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseRegenEditPanelButton.BackColor = System.Drawing.Color.Red
        Me.CloseRegenEditPanelButton.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CloseRegenEditPanelButton.ForeColor = System.Drawing.Color.White
        Me.CloseRegenEditPanelButton.Location = New System.Drawing.Point(127, 3)
        Me.CloseRegenEditPanelButton.Name = "CloseRegenEditPanelButton"
        Me.CloseRegenEditPanelButton.Size = New System.Drawing.Size(20, 15)
        Me.CloseRegenEditPanelButton.TabIndex = 12
        Me.CloseRegenEditPanelButton.Text = "X"
        '
        'PlotRegenPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.CloseRegenEditPanelButton)
        Me.Controls.Add(Me.RemoveRegenButton)
        Me.Controls.Add(Me.ActiveRegenLabel)
        Me.Controls.Add(Me.SaplingsButton)
        Me.Controls.Add(Me.SeedlingsButton)
        Me.Controls.Add(Me.AddRegenButton)
        Me.Controls.Add(Me.RegenListView)
        Me.Controls.Add(Me.RegenEditWorkSpace)
        Me.Name = "PlotRegenPanel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RegenEditWorkSpace As WorkSpace
    Friend WithEvents RegenListView As System.Windows.Forms.ListView
    Friend WithEvents AddRegenButton As System.Windows.Forms.Button
    Friend WithEvents RegenIDColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SeedlingsButton As System.Windows.Forms.Button
    Friend WithEvents SaplingsButton As System.Windows.Forms.Button
    Friend WithEvents DiameterColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SpeciesColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ActiveRegenLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveRegenButton As System.Windows.Forms.Button
    Friend WithEvents CloseRegenEditPanelButton As System.Windows.Forms.Button

End Class
