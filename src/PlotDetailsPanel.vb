Imports System.Windows.Forms

''' <summary>
''' Plot measurements panel. Its designer part docks a WorkSpace, PlotDetailsEditWorkSpace, to fill
''' the panel.
''' </summary>
Public Class PlotDetailsPanel
    Implements IWorkPanel

    Private Const _PanelLabel As String = "Plot Measurements"
    'delegate and event for activation
    Public Event PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelActivated
    'delegate and event for deactivation
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelDeactivated
    'delegate and event for removal
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelRemoved

    ''' <summary>
    ''' Assigned in New; every property below reads through it.
    ''' </summary>
    Private _Presenter As PlotDetailsPresenter = Nothing

    Public ReadOnly Property ID() As String Implements IWorkPanel.ID
        Get
            ' This is the workspace dictionary key, so it must be unique within the containing
            ' workspace.
            Return _Presenter.ID
        End Get
    End Property

    Public ReadOnly Property PanelTitle() As String Implements IWorkPanel.PanelTitle
        Get
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>
    ''' Accesor for containing workspace
    ''' </summary>
    ''' <value>An <seecref="IWorkSpace"/></value>
    ''' <returns>The current container <seecref="IWorkSpace"/></returns>
    ''' <remarks>
    ''' Maintains reference to the <seecref="IWorkSpace"/> in which
    ''' the panel is embedded
    ''' </remarks>
    Public Property ContainingWorkspace() As IWorkSpace Implements IWorkPanel.ContainingWorkspace
        Get
            Return _Presenter.ContainingWorkspace
        End Get
        Set(ByVal value As IWorkSpace)
            ' WorkSpace.Add sets this when the panel is added.
            _Presenter.ContainingWorkspace = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the panel dirty flag
    ''' </summary>
    ''' <value><c>Read-Only</c></value>
    ''' <returns><c>True</c> is dirty, <c>False</c> if not</returns>
    ''' <remarks>
    ''' The value is retrieved from the presenter
    ''' </remarks>
    Public ReadOnly Property IsDirty() As Boolean Implements IWorkPanel.IsDirty
        Get
            Return _Presenter.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' Gets the panel saveable flag
    ''' </summary>
    ''' <value><c>Read-Only</c></value>
    ''' <returns><c>True</c> can be saved, <c>False</c> if not</returns>
    ''' <remarks>
    ''' The value is retrieved from the presenter
    ''' </remarks>
    Public ReadOnly Property IsSaveable() As Boolean Implements IWorkPanel.IsSaveable
        Get
            Return _Presenter.IsSaveable
        End Get
    End Property

    ''' <summary>
    ''' Constructs an instance
    ''' </summary>
    ''' <param name="controller">The application controller</param>
    ''' <param name="folio">The containing folio</param>
    ''' <remarks>
    ''' Creates the presenter, assigning this panel as view</remarks>
    Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New PlotDetailsPresenter(Constants.PanelItems.PlotDetailsPanel, controller, Me, folio)
        ' Runs only after _Presenter is assigned, because registration can read the delegated
        ' properties.
        _Presenter.RegisterWithController(Me)

    End Sub

    ''' <summary>
    ''' Saves changed work
    ''' </summary>
    ''' <remarks>Save request is delegated to the presenter</remarks>
    Public Sub SaveWork() Implements IWorkPanel.SaveWork

        ' Saving is handled entirely by the presenter.
        _Presenter.SaveWork()

    End Sub

    ''' <summary>
    ''' Handles the Panel Activation
    ''' </summary>
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated

        ' Bubble the panel activation event
        RaiseEvent PanelActivated(Me, New EventArgs())

    End Sub

    ''' <summary>
    ''' Handles the Panel Deactivation
    ''' </summary>
    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated

        'Bubble the panel deactivation event
        RaiseEvent PanelDeactivated(Me, New EventArgs())

    End Sub

    ''' <summary>
    ''' Handles the Panel Removal
    ''' </summary>
    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved

        'Bubble the panel removal event
        RaiseEvent PanelRemoved(Me, New EventArgs())

    End Sub

End Class
