<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotTreesPanel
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
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.TreeListView = New System.Windows.Forms.ListView()
        Me.AddTreeButton = New System.Windows.Forms.Button()
        Me.ActiveTreeLabel = New System.Windows.Forms.Label()
        Me.RemoveTreeButton = New System.Windows.Forms.Button()
        Me.PeriodComboBox = New System.Windows.Forms.ComboBox()
        Me.CloseTreeEditPanelButton = New System.Windows.Forms.Button()
        Me.TreeEditWorkSpace = New QUARARA.CFIFielder.WorkSpace()
        Me.SuspendLayout()
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Trees"
        Me.ColumnHeader1.Width = 100
        '
        'TreeListView
        '
        Me.TreeListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.TreeListView.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom
        Me.TreeListView.Columns.Add(Me.ColumnHeader1)
        Me.TreeListView.FullRowSelect = True
        Me.TreeListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TreeListView.Location = New System.Drawing.Point(3, 24)
        Me.TreeListView.Name = "TreeListView"
        Me.TreeListView.Size = New System.Drawing.Size(70, 95)
        Me.TreeListView.TabIndex = 0
        Me.TreeListView.View = System.Windows.Forms.View.Details
        '
        'AddTreeButton
        '
        Me.AddTreeButton.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom
        Me.AddTreeButton.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.AddTreeButton.Location = New System.Drawing.Point(3, 125)
        Me.AddTreeButton.Name = "AddTreeButton"
        Me.AddTreeButton.Size = New System.Drawing.Size(30, 22)
        Me.AddTreeButton.TabIndex = 1
        Me.AddTreeButton.Text = "+"
        '
        'ActiveTreeLabel
        '
        Me.ActiveTreeLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActiveTreeLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.ActiveTreeLabel.Location = New System.Drawing.Point(79, 3)
        Me.ActiveTreeLabel.Name = "ActiveTreeLabel"
        Me.ActiveTreeLabel.Size = New System.Drawing.Size(43, 15)
        Me.ActiveTreeLabel.Text = "X"
        '
        'RemoveTreeButton
        '
        Me.RemoveTreeButton.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom
        Me.RemoveTreeButton.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.RemoveTreeButton.Location = New System.Drawing.Point(43, 125)
        Me.RemoveTreeButton.Name = "RemoveTreeButton"
        Me.RemoveTreeButton.Size = New System.Drawing.Size(30, 22)
        Me.RemoveTreeButton.TabIndex = 2
        Me.RemoveTreeButton.Text = "-"
        '
        'PeriodComboBox
        '
        Me.PeriodComboBox.Location = New System.Drawing.Point(3, 3)
        Me.PeriodComboBox.Name = "PeriodComboBox"
        Me.PeriodComboBox.Size = New System.Drawing.Size(70, 22)
        Me.PeriodComboBox.TabIndex = 8
        '
        'CloseTreeEditPanelButton
        '
        Me.CloseTreeEditPanelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseTreeEditPanelButton.BackColor = System.Drawing.Color.Red
        Me.CloseTreeEditPanelButton.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CloseTreeEditPanelButton.ForeColor = System.Drawing.Color.White
        Me.CloseTreeEditPanelButton.Location = New System.Drawing.Point(127, 3)
        Me.CloseTreeEditPanelButton.Name = "CloseTreeEditPanelButton"
        Me.CloseTreeEditPanelButton.Size = New System.Drawing.Size(20, 15)
        Me.CloseTreeEditPanelButton.TabIndex = 11
        Me.CloseTreeEditPanelButton.Text = "X"
        '
        'TreeEditWorkSpace
        '
        Me.TreeEditWorkSpace.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TreeEditWorkSpace.AutoScroll = True
        Me.TreeEditWorkSpace.BackColor = System.Drawing.SystemColors.Control
        Me.TreeEditWorkSpace.Location = New System.Drawing.Point(79, 21)
        Me.TreeEditWorkSpace.Name = "TreeEditWorkSpace"
        Me.TreeEditWorkSpace.Size = New System.Drawing.Size(68, 126)
        '
        'PlotTreesPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.CloseTreeEditPanelButton)
        Me.Controls.Add(Me.PeriodComboBox)
        Me.Controls.Add(Me.RemoveTreeButton)
        Me.Controls.Add(Me.ActiveTreeLabel)
        Me.Controls.Add(Me.AddTreeButton)
        Me.Controls.Add(Me.TreeEditWorkSpace)
        Me.Controls.Add(Me.TreeListView)
        Me.Name = "PlotTreesPanel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AddTreeButton As System.Windows.Forms.Button
    Friend WithEvents TreeEditWorkSpace As QUARARA.CFIFielder.WorkSpace
    Friend WithEvents TreeListView As System.Windows.Forms.ListView
    Friend WithEvents ActiveTreeLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveTreeButton As System.Windows.Forms.Button
    Friend WithEvents PeriodComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CloseTreeEditPanelButton As System.Windows.Forms.Button

End Class
