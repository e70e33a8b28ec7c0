Partial Public Class PlotSummaryEditPanel
    Inherits System.Windows.Forms.UserControl
    Implements IWorkPanel

	#Region " Event Declarations "
    ''' <summary>
    ''' These events are raised only by the On* methods below. The presenter's Handles clauses react
    ''' to them.
    ''' </summary>
    Public Event PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelRemoved
    #End Region

    #Region "Fields"
    Private Const _PanelLabel As String = "Edit Summary"
    Private _Presenter As PlotSummaryEditPresenter = Nothing
    #End Region


    #Region "IWorkPanel Interface Members"
    ''' <summary>Get ID or key identifying this work panel.</summary>
    ''' <value>ID equals presenter ID.</value>
    Public ReadOnly Property ID() As System.String Implements QUARARA.CFIFielder.IWorkPanel.ID
        Get
            ' The ID and the other interface members depend on _Presenter, which is set in the
            ' constructor.
            Return _Presenter.ID
        End Get
    End Property

    ''' <summary>Returns the title that can be displayed on a tab or other title bar.</summary>
    Public ReadOnly Property PanelTitle() As String Implements QUARARA.CFIFielder.IWorkPanel.PanelTitle
        Get
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>Returns the parent workspace</summary>
    Public Property ContainingWorkspace() As QUARARA.CFIFielder.IWorkSpace Implements QUARARA.CFIFielder.IWorkPanel.ContainingWorkspace
        Get
            Return _Presenter.ContainingWorkspace
        End Get
        Set(ByVal value As QUARARA.CFIFielder.IWorkSpace)
            _Presenter.ContainingWorkspace = value
        End Set
    End Property


    ''' <summary>Checks the IsDirty property of the panel presenter class.</summary>
    ''' <value>Simply implements Presenter.IsDirty.</value>
    Public ReadOnly Property IsDirty() As Boolean Implements QUARARA.CFIFielder.IWorkPanel.IsDirty
        Get
            Return _Presenter.IsDirty
        End Get
    End Property

    ''' <summary>Checks the IsSaveable property of the panel presenter class.</summary>
    ''' <value>Simply implements Presenter.IsSaveable.</value>
    Public ReadOnly Property IsSaveable() As Boolean Implements QUARARA.CFIFielder.IWorkPanel.IsSaveable
        Get
            Return _Presenter.IsSaveable
        End Get
    End Property

    ''' <summary>Simply calls Presenter.SaveWork()</summary>
    Public Sub SaveWork() Implements QUARARA.CFIFielder.IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub

    ''' <summary>Simply calls Presenter.UpdateRecordVersionStamp()</summary>
    Public Sub UpdateRecordVersion()
        _Presenter.UpdateRecordVersionStamp()
    End Sub

    Public Sub OnPanelActivated() Implements QUARARA.CFIFielder.IWorkPanel.OnPanelActivated
        RaiseEvent PanelActivated(Me, New EventArgs())
    End Sub

    Public Sub OnPanelDeactivated() Implements QUARARA.CFIFielder.IWorkPanel.OnPanelDeactivated
        RaiseEvent PanelDeactivated(Me, New EventArgs())
    End Sub

    Public Sub OnPanelRemoved() Implements QUARARA.CFIFielder.IWorkPanel.OnPanelRemoved
        RaiseEvent PanelRemoved(Me, New EventArgs())
    End Sub
    #End Region

    #Region "Constructors"
    ''' <summary>New.</summary>
    ''' <param name="controller">ApplicationController instance.</param>
    ''' <param name="folio">PlotFolio instance.</param>
    Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio)
        ' The presenter's constructor builds field controls into this view, so it must run after
        ' InitializeComponent. Every instance gets the same ID, "PlotSummaryEditPanel".
        MyBase.New()
        InitializeComponent()
        _Presenter = New PlotSummaryEditPresenter("PlotSummaryEditPanel", controller, Me, folio)
        _Presenter.RegisterWithController(Me)
    End Sub
    #End Region
End Class
