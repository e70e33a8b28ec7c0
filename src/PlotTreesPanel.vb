''' <summary>
''' Serves as the view for a plot's trees, holding a presenter built in the constructor from the
''' controller, this control and the folio. The ID, workspace, dirty and saveable members, saving,
''' and the combo box, list, button and nested workspace events are all handed to that presenter.
''' The title is a fixed label, and the three On methods only raise the matching events. A loading
''' flag keeps period changes from reaching the presenter while it is being created and registered.
''' </summary>
Public Class PlotTreesPanel : Inherits UserControl : Implements IWorkPanel
    Private Const _PanelLabel As String = "Trees"

    Public Event PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Implements IWorkPanel.PanelRemoved

    Private _Presenter As PlotTreesPresenter = Nothing
    ''' <summary>
    ''' True only while the constructor builds and registers the presenter; the period handler
    ''' checks it and drops any selection change raised in that window.
    ''' </summary>
    Private _IsLoading As Boolean = False

    Public ReadOnly Property ID As String Implements IWorkPanel.ID
        Get
            Return _Presenter.ID
        End Get
    End Property

    Public ReadOnly Property PanelTitle As String Implements IWorkPanel.PanelTitle
        Get
            Return _PanelLabel
        End Get
    End Property

    Public Property ContainingWorkspace As IWorkSpace Implements IWorkPanel.ContainingWorkspace
        Get
            Return _Presenter.ContainingWorkspace
        End Get
        Set(ByVal value As IWorkSpace)
            _Presenter.ContainingWorkspace = value
        End Set
    End Property

    Public ReadOnly Property IsDirty As Boolean Implements IWorkPanel.IsDirty
        Get
            Return _Presenter.IsDirty
        End Get
    End Property

    Public ReadOnly Property IsSaveable As Boolean Implements IWorkPanel.IsSaveable
        Get
            Return _Presenter.IsSaveable
        End Get
    End Property

    Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio)
        InitializeComponent()

        ' Set before the presenter exists, so a period change fired during its construction or
        ' registration is ignored rather than forwarded to a half-built presenter.
        _IsLoading = True
        _Presenter = New PlotTreesPresenter(Constants.PanelItems.PlotTreesPanel, controller, Me, folio)
        _Presenter.RegisterWithController(Me)
        ' Cleared once setup finishes, so later user selections reach the presenter.
        _IsLoading = False
    End Sub


    Public Sub SaveWork() Implements IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub

    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
        ' Only raises the event; any response to activation is left to its subscribers.
        RaiseEvent PanelActivated(Me, New EventArgs)
    End Sub

    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
        RaiseEvent PanelDeactivated(Me, New EventArgs)
    End Sub

    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
        RaiseEvent PanelRemoved(Me, New EventArgs)
    End Sub

    Private Sub PeriodComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeriodComboBox.SelectedValueChanged
        ' Only period changes are gated by the loading flag; the other handlers forward
        ' unconditionally.
        If Not _IsLoading Then
            _Presenter.PeriodSelected(sender, e)
        End If
    End Sub

    Private Sub TreeListView_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeListView.ItemActivate
        _Presenter.TreeActivated(sender, e)
    End Sub

    Private Sub AddTreeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddTreeButton.Click
        _Presenter.NewTree()
    End Sub

    Private Sub RemoveTreeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveTreeButton.Click
        _Presenter.RemoveTree()
    End Sub

    Private Sub CloseTreeEditPanelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseTreeEditPanelButton.Click
        _Presenter.CloseTreeEditPanel()
    End Sub

    Private Sub TreeEditWorkSpace_PanelChanged(ByVal sender As Object, ByVal e As PanelChangedEventArgs) Handles TreeEditWorkSpace.PanelChanged
        ' Changes in the nested tree edit workspace pass through with their original sender and
        ' arguments.
        _Presenter.OnTreeEditWorkspacePanelChanged(sender, e)
    End Sub
End Class
