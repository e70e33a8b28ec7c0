''' <summary>
''' Hosts the plot's main screen as a work panel and hands nearly all of its work to a
''' PlotMainPresenter that it creates in its constructor. The ID, containing workspace, dirty state
''' and saveable state are all read from or written to that presenter, and only the title is fixed
''' here. Each lifecycle call (activated, deactivated, removed) runs the presenter's handler first
''' and then raises the matching event, so listeners see state the presenter has already updated.
''' </summary>
Public Class PlotMainPanel
    Implements IWorkPanel

    Private Const _PanelLabel As String = "Plot Main"
    Public Event PanelActivated(ByVal sender As System.Object, ByVal args As System.EventArgs) Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated(ByVal sender As System.Object, ByVal args As System.EventArgs) Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved(ByVal sender As System.Object, ByVal args As System.EventArgs) Implements IWorkPanel.PanelRemoved

    Private _Presenter As PlotMainPresenter = Nothing

#Region " Public properties "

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

    ''' <summary>
    ''' The presenter must be built after InitializeComponent, because its constructor reads
    ''' PanelTitleLabel, UnsavedLabel and PlotMainWorkSpace from this view. Until the constructor
    ''' finishes, _Presenter is Nothing and every property here would throw.
    ''' </summary>
    Public Sub New(ByVal controller As ApplicationController, ByVal plotfilepath As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New PlotMainPresenter(Constants.PanelItems.PlotMainPanel, controller, Me, plotfilepath)
        _Presenter.RegisterWithController(Me)
    End Sub

    ''' <summary>
    ''' This is not part of IWorkPanel. The presenter removes this view from its containing
    ''' workspace without the unsaved-changes prompt that the Close Plot menu shows.
    ''' </summary>
    Public Sub ClosePanel()
        _Presenter.CloseView()
    End Sub

    Public Sub SaveWork() Implements IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub

    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
        _Presenter.OnPanelActivated()
        ' The event is raised only after the presenter has handled activation.
        RaiseEvent PanelActivated(Me, New System.EventArgs)
    End Sub

    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
        _Presenter.OnPanelDeactivated()
        RaiseEvent PanelDeactivated(Me, New System.EventArgs)
    End Sub

    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
        _Presenter.OnPanelRemoved()
        RaiseEvent PanelRemoved(Me, New System.EventArgs)
    End Sub
End Class
