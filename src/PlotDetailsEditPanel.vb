Imports System.Windows.Forms

''' <summary>
''' Presents folio plot details for editing
''' </summary>
''' <remarks>
''' Has context menus for operating on plot data
''' </remarks>
Public Class PlotDetailsEditPanel
    Implements IWorkPanel

    ''' <summary>
    ''' Shown as the panel title; unlike ID, it is not used as the workspace key.
    ''' </summary>
    Private Const _PanelLabel As String = "Edit Plot"
    'delegate and event for activation
    Public Event PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelActivated
    'delegate and event for deactivation
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelDeactivated
    'delegate and event for removal
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelRemoved

    ''' <summary>
    ''' Assigned in New before anything else can reach it; every property below reads through it.
    ''' </summary>
    Private _Presenter As PlotDetailsEditPresenter = Nothing

    Public ReadOnly Property ID() As String Implements IWorkPanel.ID
        Get
            ' WorkSpace keys its panel dictionary by this value, so two panels with the same ID
            ' cannot both be added to one workspace.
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
            ' WorkSpace.Add sets this. The presenter later casts it to WorkSpace on activation, so
            ' the panel must live in a WorkSpace.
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
        _Presenter = New PlotDetailsEditPresenter("PlotDetailsEditPanel", controller, Me, folio)
        ' Runs only after _Presenter is assigned, because registration can read ID and the other
        ' delegated properties.
        _Presenter.RegisterWithController(Me)

    End Sub

    ''' <summary>
    ''' Saves changed work
    ''' </summary>
    ''' <remarks>Save request is delegated to the presenter</remarks>
    Public Sub SaveWork() Implements IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub

    ''' <summary>
    ''' Handles the Panel Activation
    ''' </summary>
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
        ' The presenter handles this event to size the view and attach the Save and Cancel menu
        ' handlers. WorkSpace also listens, to raise PanelChanged.
        RaiseEvent PanelActivated(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Handles the Panel Deactivation
    ''' </summary>
    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
        ' The presenter detaches the shared Save and Cancel menu handlers on this event.
        RaiseEvent PanelDeactivated(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Handles the Panel Removal
    ''' </summary>
    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
        RaiseEvent PanelRemoved(Me, New EventArgs())
    End Sub

End Class
