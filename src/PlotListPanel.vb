''' <summary>
''' Windows Forms view for the list of plot files, built the same way as the other work panels. It
''' creates a PlotListPresenter in its constructor and delegates ID, workspace, dirty and saveable
''' state to it. Workspace life-cycle calls become PanelActivated, PanelDeactivated and PanelRemoved
''' events for the presenter. Activating an entry in the document list passes that file's path on so
''' the plot is opened.
''' </summary>
Public Class PlotListPanel
  Implements IWorkPanel


#Region "Private Constants"
  Private Const _PanelLabel As String = "Plot List"
#End Region

  Public Event PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelActivated
  Public Event PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelDeactivated
  Public Event PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelRemoved

#Region "Private Members"
  Private _Presenter As PlotListPresenter = Nothing
#End Region

#Region "Public Properties"
  Public ReadOnly Property ID() As String Implements IWorkPanel.ID
    Get
      Return _Presenter.ID
    End Get
  End Property

  Public ReadOnly Property PanelTitle() As String Implements IWorkPanel.PanelTitle
    Get
      Return _PanelLabel
    End Get
  End Property

  Public Property ContainingWorkspace() As IWorkSpace Implements IWorkPanel.ContainingWorkspace
    Get
      Return _Presenter.ContainingWorkspace
    End Get
    Set(ByVal value As IWorkSpace)
      _Presenter.ContainingWorkspace = value
    End Set
  End Property

  Public ReadOnly Property IsDirty() As Boolean Implements IWorkPanel.IsDirty
    Get
      Return _Presenter.IsDirty
    End Get
  End Property

  Public ReadOnly Property IsSaveable() As Boolean Implements IWorkPanel.IsSaveable
    Get
      Return _Presenter.IsSaveable
    End Get
  End Property

#End Region

  Public Sub New(ByVal controller As ApplicationController)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _Presenter = New PlotListPresenter(Constants.PanelItems.PlotListPanel, controller, Me)
    _Presenter.RegisterWithController(Me)
  End Sub

  Public Sub SaveWork() Implements IWorkPanel.SaveWork
    _Presenter.SaveWork()
  End Sub

  Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
    RaiseEvent PanelActivated(Me, New EventArgs)
  End Sub

  Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
    RaiseEvent PanelDeactivated(Me, New EventArgs)
  End Sub

  Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
    RaiseEvent PanelRemoved(Me, New EventArgs)
  End Sub

  Private Sub _DocumentList_DocumentActivated(ByVal sender As Object, _
                                              ByVal e As Microsoft.WindowsCE.Forms.DocumentListEventArgs) Handles _DocumentList.DocumentActivated
    ' e.Path is the path of the chosen file. Opening, adding and showing the plot panel, and
    ' reporting any failure, all happen in the presenter.
    _Presenter.OnPlotSelected(e.Path)

  End Sub
End Class
