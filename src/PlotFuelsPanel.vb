''' <summary>
''' Windows Forms view for the fuels panel that owns a PlotFuelsPresenter and forwards its
''' IWorkPanel members to it. ID, workspace, dirty and saveable state all come from the presenter.
''' The On* methods turn calls from the workspace into PanelActivated, PanelDeactivated and
''' PanelRemoved events, which the presenter handles.
''' </summary>
Public Class PlotFuelsPanel
  Implements IWorkPanel


#Region "Private Constants"
  Private Const _PanelLabel As String = "Fuels"
#End Region

  Public Event PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelActivated
  Public Event PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelDeactivated
  Public Event PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelRemoved

#Region "Private Members"
  Private _Presenter As PlotFuelsPresenter = Nothing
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

  Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _Presenter = New PlotFuelsPresenter(Constants.PanelItems.PlotFuelsPanel, controller, Me, folio)
    _Presenter.RegisterWithController(Me)
  End Sub

  Public Sub SaveWork() Implements IWorkPanel.SaveWork
    _Presenter.SaveWork()
  End Sub

  Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
    ' The presenter hooks this event through its WithEvents view field, so raising it runs the
    ' presenter's activation handler.
    RaiseEvent PanelActivated(Me, New EventArgs)
  End Sub

  Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
    RaiseEvent PanelDeactivated(Me, New EventArgs)
  End Sub

  Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
    RaiseEvent PanelRemoved(Me, New EventArgs)
  End Sub

End Class
