' Hosts the main shell window, registers its parts with the controller, shows a plot list panel on
' load, and shrinks the workspace while the device's soft input panel is open.
Imports Microsoft.WindowsCE.Forms

Public Class MainAppForm

  Private _AppController As ApplicationController = Nothing
  Private WithEvents _InputPanel As InputPanel
  Private _MainWorkspaceOriginalHeight As Integer

#Region "Constructor"
  Public Sub New(ByVal controller As ApplicationController)
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    Me.Text = AppInfo.Title
    Me.MainWorkspace.Bounds = Me.ClientRectangle
    ' Leaves room for the status bar, and this height is restored whenever the input panel closes.
    _MainWorkspaceOriginalHeight = Me.MainWorkspace.Height - Me.MainStatusBar.Height
    Me.MainWorkspace.Height = _MainWorkspaceOriginalHeight
    _InputPanel = New InputPanel

    _AppController = controller

    _AppController.Add(Constants.AppFormItems.ShellForm, Me)
    _AppController.Add(Constants.WorkspaceItems.MainWorkspace, Me.MainWorkspace)
    _AppController.Add(Constants.UISiteItems.MainAppMenuBar, Me.MainAppMenu)
    _AppController.Add(Constants.AppMenuItems.LeftMenu, Me.LeftMenuItem)
    _AppController.Add(Constants.AppMenuItems.RightMenu, Me.RightMenuItem)
    _AppController.Add(Constants.UISiteItems.MainStatusBar, Me.MainStatusBar)


  End Sub
#End Region

  Private Sub MainAppForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim oPlotListPanel As PlotListPanel = New PlotListPanel(_AppController)
    MainWorkspace.Add(oPlotListPanel, DockStyle.Fill)
    MainWorkspace.ShowInWorkspace(oPlotListPanel)

  End Sub

  Private Sub _InputPanel_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _InputPanel.EnabledChanged
    If Not _InputPanel.Enabled Then
      Me.MainWorkspace.Height = _MainWorkspaceOriginalHeight
    Else
      ' VisibleDesktop is the screen area the input panel leaves uncovered, so the workspace is
      ' fitted above the panel.
      Me.MainWorkspace.Height = _InputPanel.VisibleDesktop.Height

    End If
  End Sub

End Class
