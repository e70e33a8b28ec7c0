''' <summary>
''' Hosts the plot summary screen as a work panel that is a thin shell over PlotSummaryPresenter.
''' The constructor builds the presenter, passing itself as the view, and every interface property,
''' save call and button click is forwarded to it. The On... methods only raise the matching panel
''' events. The presenter handles those events through its WithEvents field, so the workspace's
''' activation, deactivation and removal calls reach the presenter by way of this view.
''' </summary>
Public Class PlotSummaryPanel
    Implements IWorkPanel

#Region "Attributes"

    ''' <summary>
    ''' Fixed title returned by PanelTitle, which the presenter also uses as the menu item text.
    ''' </summary>
    Private Const _PanelLabel As String = "Plot"

#End Region

#Region "Events"

    Public Event PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelRemoved

#End Region

#Region "PanelPresenter"

    ''' <summary>
    ''' Set once in the constructor and used by every member, so nothing here works before
    ''' construction completes.
    ''' </summary>
    Private _Presenter As PlotSummaryPresenter = Nothing

#End Region


#Region "Constructor(s)"

    Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio)
        InitializeComponent()
        ' InitializeComponent must run first, because the presenter's constructor adds its edit
        ' panel to PlotSummaryEditWorkSpace and so needs that control to exist.
        _Presenter = New PlotSummaryPresenter(Constants.PanelItems.PlotSummaryPanel, controller, Me, folio)
        _Presenter.RegisterWithController(Me)
    End Sub

#End Region

#Region "Properties"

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

    ''' <summary>
    ''' True when any work panel hosted in the edit workspace reports unsaved changes, as decided by
    ''' the presenter.
    ''' </summary>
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


#Region "Methods (public)"
    Public Sub SaveWork() Implements IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub

    ''' <summary>
    ''' The presenter does its activation work in a handler for this event, so raising it is how
    ''' activation reaches the presenter.
    ''' </summary>
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
        RaiseEvent PanelActivated(Me, New System.EventArgs)
    End Sub

    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
        RaiseEvent PanelDeactivated(Me, New System.EventArgs)
    End Sub

    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
        RaiseEvent PanelRemoved(Me, New System.EventArgs)
    End Sub

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Both buttons pass the sender along so the presenter can read the clicked button's text.
    ''' </summary>
    Private Sub ValidateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateButton.Click
        _Presenter.OnValidateButtonClicked(sender, e)
    End Sub

    Private Sub TurnInButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TurnInButton.Click
        _Presenter.OnTurnInButtonClicked(sender, e)
    End Sub

#End Region
End Class
