''' <summary>
''' Provides a workspace panel for viewing and editing a plot folio's regeneration records, acting
''' as a thin view that forwards its work to a PlotRegenPresenter. Identity, workspace, dirty and
''' saveable state all live in the presenter, so the panel keeps no data of its own beyond its fixed
''' title. List, button and nested edit-workspace events go straight to the presenter. The host
''' calls the On methods to make the panel raise its lifecycle events.
''' </summary>
Public Class PlotRegenPanel
    Implements IWorkPanel

#Region "Declarations"

    ''' <summary>
    ''' Fixed title returned by PanelTitle, unlike ID, which comes from the presenter.
    ''' </summary>
    Private Const _PanelLabel As String = "Regeneration"


#Region "Events"

    Public Event PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelActivated

    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) _
    Implements IWorkPanel.PanelDeactivated

    Public Event PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelRemoved

#End Region

#Region "Members"

    ''' <summary>
    ''' Assigned in the constructor after InitializeComponent; the properties and handlers below
    ''' read it without a null check, so they rely on it having been assigned.
    ''' </summary>
    Private _Presenter As PlotRegenPresenter = Nothing

#End Region

#Region "Properties"

    ''' <summary>
    ''' The ID is whatever the presenter holds, not a value stored in the panel.
    ''' </summary>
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

    'Reference to the WorkSpace in which this workpanel lives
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

#End Region

#Region "Methods"

#Region "Constructor"


    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before the presenter is
    ''' created with this panel as its view.
    ''' </summary>
    Public Sub New(ByVal controller As ApplicationController,ByVal folio As PlotFolio)

        'This call is required by the Windows Form Designer.
        'Initialize Form Components
        InitializeComponent()


        'Instantiate the presenter for this control, passing in a reference
        'to this panel and the current applicationcontroller.
        _Presenter = New PlotRegenPresenter(Constants.PanelItems.PlotRegenPanel, controller, Me, folio)

        ' Registration comes last, so the controller receives a panel whose presenter is already
        ' assigned.
        _Presenter.RegisterWithController(Me)

    End Sub


#End Region

#Region "IWorkPanel Implementation"

    Public Sub SaveWork() Implements IWorkPanel.SaveWork

        'Save the folio
        _Presenter.SaveWork()

    End Sub

    ''' <summary>
    ''' These three lifecycle events are raised only from their On methods, each with a new empty
    ''' EventArgs.
    ''' </summary>
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated

        RaiseEvent PanelActivated(Me, New EventArgs)

    End Sub

    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated

        RaiseEvent PanelDeactivated(Me, New EventArgs)

    End Sub

    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved

        RaiseEvent PanelRemoved(Me, New EventArgs)

    End Sub

#End Region

#Region "View Event Handlers"

    Private Sub RegenListView_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles RegenListView.ItemActivate

        'Open the selected item for editing
        _Presenter.RegenActivated(sender, e)

    End Sub

    ''' <summary>
    ''' Both type buttons call the same presenter method and differ only in the RegenType they pass.
    ''' </summary>
    Private Sub SeedlingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles SeedlingsButton.Click

        'Show the list of Seedling Regen's in the current plot
        _Presenter.RegenTypeSelected(RegenType.Seedlings)

    End Sub

    Private Sub SaplingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles SaplingsButton.Click

        'Show the list of Sapling Regen's in the current plot
        _Presenter.RegenTypeSelected(RegenType.Saplings)

    End Sub

    Private Sub AddRegenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles AddRegenButton.Click

        _Presenter.NewRegen()

    End Sub

    Private Sub RemoveRegenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RemoveRegenButton.Click

        'Remove the current regen
        _Presenter.RemoveRegen()

    End Sub

    Private Sub CloseRegenEditPanelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CloseRegenEditPanelButton.Click

        _Presenter.CloseRegenEditPanel()

    End Sub

#End Region

#Region "Workspace Event Handlers"

    ''' <summary>
    ''' Handles the onPanelChanged Event of the RegenEditWorkspace
    ''' </summary>
    Private Sub RegenEditWorkSpace_PanelChanged(ByVal sender As Object, ByVal e As PanelChangedEventArgs) Handles RegenEditWorkSpace.PanelChanged

        ' Panel changes in the nested edit workspace are forwarded with the original sender and
        ' arguments unchanged.
        _Presenter.OnRegenEditWorkspacePanelChanged(sender, e)

    End Sub

#End Region

#End Region

End Class
