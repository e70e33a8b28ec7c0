''' <summary>
''' A workspace panel for editing one regen record that delegates every IWorkPanel property, and
''' SaveWork, to a RegenEditPresenter built in the constructor and bound to this panel. The On*
''' methods only raise the matching events; the presenter listens to them through its WithEvents
''' field. On activation it sizes the panel to the workspace width and attaches the Save and Cancel
''' menu handlers, and on deactivation it detaches them. After a save from the menu, the presenter
''' calls OnRegenSaved, and listeners receive SavedRegen with the saved record.
''' </summary>
Public Class RegenEditPanel
    Implements IWorkPanel

#Region "Fields"

    Private Const _PanelLabel As String = "Edit Regen"
    Private _Presenter As RegenEditPresenter = Nothing

#End Region

#Region "Properties"

    ''' <summary>
    ''' The presenter replaces its Regen with a fresh copy from the folio after each save or
    ''' confirmed cancel, so callers should read this property again rather than keep an old
    ''' reference.
    ''' </summary>
    Public ReadOnly Property Regen() As Regen
        Get
            Return _Presenter.Regen
        End Get
    End Property

    ''' <summary>
    ''' The ID is the record's RegenID value at the time the panel was built.
    ''' </summary>
    Public ReadOnly Property ID() As String Implements IWorkPanel.ID
        Get
            Return _Presenter.ID
        End Get
    End Property

    Public ReadOnly Property PanelTitle() As String _
           Implements IWorkPanel.PanelTitle
        Get
            Return _PanelLabel
        End Get
    End Property

    Public Property ContainingWorkspace() As IWorkSpace _
           Implements IWorkPanel.ContainingWorkspace
        Get
            Return _Presenter.ContainingWorkspace
        End Get
        Set(ByVal Value As IWorkSpace)
            _Presenter.ContainingWorkspace = Value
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

#Region "Events"

    Public Event PanelActivated As IWorkPanel.PanelActivatedEventHandler _
           Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated As IWorkPanel.PanelDeactivatedEventHandler _
           Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved As IWorkPanel.PanelRemovedEventHandler _
           Implements IWorkPanel.PanelRemoved

    Public Event SavedRegen(ByVal sender As Object, ByVal e As SavedRegenEventArgs)

#End Region

#Region "New Constructor"

    Public Sub New(ByVal controller As ApplicationController, _
                   ByVal folio As PlotFolio, _
                   ByVal regeninfo As Regen)
        MyBase.New()

        Me.InitializeComponent()

        ' InitializeComponent must run first because the presenter's constructor builds the field
        ' controls onto this panel and fills them with the record's values.
        _Presenter = New RegenEditPresenter(regeninfo.GetProperty(Constants.RegenFieldNameConstants.RegenID), _
                                            controller, Me, folio, regeninfo)
        _Presenter.RegisterWithController(Me)

    End Sub

#End Region

#Region "Subs and Functions"

    ' Save the record to disk
    Public Sub SaveWork() Implements IWorkPanel.SaveWork

        _Presenter.SaveWork()

    End Sub

#End Region

#Region "Event Handler Subs"

    ' Handle the Activated event from within this class
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated

        ' The presenter's handler for this event needs ContainingWorkspace to be a WorkSpace,
        ' because it reads the workspace's client width to size the panel.
        RaiseEvent PanelActivated(Me, New EventArgs)

    End Sub

    ' Handle the Deactivated event from within this class
    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated

        RaiseEvent PanelDeactivated(Me, New EventArgs)

    End Sub

    ' Handle the PanelRemoved event from within this class
    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved

        RaiseEvent PanelRemoved(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' The presenter calls this after it saves and reloads the record, so the event carries the
    ''' reloaded Regen, not the edited copy.
    ''' </summary>
    Public Sub OnRegenSaved(ByVal savedregen As Regen)

        RaiseEvent SavedRegen(Me, New SavedRegenEventArgs(savedregen))

    End Sub

#End Region

    Public Class SavedRegenEventArgs
        Inherits EventArgs

#Region "Fields"

        Private _Regen As Regen = Nothing

#End Region

#Region "Properties"

        Public ReadOnly Property Regen() As Regen
            Get
                Return _Regen
            End Get
        End Property

#End Region

#Region "Constructor"

        Public Sub New(ByVal savedregen As Regen)

            _Regen = savedregen

        End Sub

#End Region

    End Class

End Class
