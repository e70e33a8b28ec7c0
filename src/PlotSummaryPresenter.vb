''' <summary>
''' Drives the plot summary view by hosting a PlotSummaryEditPanel inside the view's edit workspace
''' and managing a matching entry in the application's right menu. The view's activation,
''' deactivation and removal events are relayed to the base presenter and the edit panel. Removal
''' also takes the menu entry away and clears the workspace. Dirty and save checks go over whatever
''' work panels that workspace holds. Turning in confirms with the user, saves any pending
''' main-panel changes, versions and saves the edit data, marks the folio turned in, then closes the
''' main plot panel.
''' </summary>
Public Class PlotSummaryPresenter
    Inherits PanelPresenterBase

#Region "Attributes"
    Private WithEvents _View As PlotSummaryPanel = Nothing
    Private WithEvents _PlotSummaryEditView As PlotSummaryEditPanel = Nothing
    Private _Folio As PlotFolio = Nothing
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            ' Controls that are not work panels are skipped, so an empty workspace reports False.
            For Each subpanel As Control In _View.PlotSummaryEditWorkSpace.Controls
                If TypeOf subpanel Is IWorkPanel AndAlso CType(subpanel, IWorkPanel).IsDirty Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            ' Always True, so containers will call SaveWork, which saves only the subpanels that
            ' are themselves saveable.
            Return True
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As PlotSummaryPanel, ByVal folio As PlotFolio)
        MyBase.New(id, controller, view)
        _Folio = folio
        ' _View is assigned before the edit panel is created, so a Resize raised in between finds
        ' _PlotSummaryEditView still Nothing, which the Resize handler checks for.
        _View = view
        _PlotSummaryEditView = New PlotSummaryEditPanel(controller, folio)
        ' DockStyle.None is used, so the width is kept in step by the Resize handler instead.
        view.PlotSummaryEditWorkSpace.Add(_PlotSummaryEditView, DockStyle.None)
        AddAsMenuItem()
    End Sub
#End Region

#Region "Methods (public)"
    Public Overrides Sub SaveWork()
        For Each subpanel As Control In _View.PlotSummaryEditWorkSpace.Controls
            If TypeOf subpanel Is IWorkPanel AndAlso CType(subpanel, IWorkPanel).IsSaveable Then
                CType(subpanel, IWorkPanel).SaveWork()
            End If
        Next
    End Sub
#End Region

#Region "Methods (private)"
    Private Sub AddAsMenuItem()
        Dim rightmenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        Dim smenu As New MenuItem
        smenu.Text = View.PanelTitle
        rightmenu.MenuItems.Add(smenu)
        ' The handler is attached to this item only and is not detached when RemoveAsMenuItem
        ' removes the item.
        AddHandler smenu.Click, AddressOf OnPanelMenuItemClicked
    End Sub

    Private Sub RemoveAsMenuItem()
        Dim rightmenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        ' Items are matched by their text, so only the first item titled like this panel is
        ' removed, and Exit For ends the loop right after the collection changes.
        For Each smenu As MenuItem In rightmenu.MenuItems
            If smenu.Text = View.PanelTitle Then
                rightmenu.MenuItems.Remove(smenu)
                Exit For
            End If
        Next
    End Sub

    Private Sub OnPanelMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        ' After the base handling, the panel is brought to the front of whatever workspace holds
        ' it.
        View.ContainingWorkspace.ShowInWorkspace(View)
    End Sub
#End Region

#Region "Event Handlers"
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelActivated
        MyBase.OnPanelActivated()
        Dim mainstatusbar As StatusBar = CType(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
        mainstatusbar.Text = "Enter plot information"
        SetMainPanelTitle()
        _PlotSummaryEditView.OnPanelActivated()
    End Sub

    ''' <summary>
    ''' This runs in the reverse order of activation: the edit panel is deactivated before the main
    ''' title is reset.
    ''' </summary>
    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelDeactivated
        MyBase.OnPanelDeactivated()
        _PlotSummaryEditView.OnPanelDeactivated()
        ResetMainPanelTitle()
    End Sub

    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelRemoved
        MyBase.OnPanelRemoved()
        RemoveAsMenuItem()
        ' Removal clears the hosted edit panel as well as the menu item, so the panel is not
        ' reused afterward.
        _View.PlotSummaryEditWorkSpace.Clear()
    End Sub

    Private Sub _View_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.Resize
        If _PlotSummaryEditView IsNot Nothing Then
            _PlotSummaryEditView.Width = _View.PlotSummaryEditWorkSpace.ClientSize.Width
        End If
    End Sub

    ''' <summary>
    ''' Both prompts make Cancel the default button, so pressing Enter does not turn in the plot or
    ''' skip the review.
    ''' </summary>
    Public Sub OnTurnInButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If MessageBox.Show("Once completed, plot data will no longer be accessible. Ensure all data is entered before choosing 'OK'", _
                           "Turn In Plot", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            Using New StatusBusy("Preparing plot file for turn-in...", AppController)
                If AppController.GetWorkpanelByName(Constants.PanelItems.PlotMainPanel).IsDirty Then
                    Using New StatusBusy("Saving changes...", AppController)
                        If MessageBox.Show("Choose OK to save all, or Cancel to return and review changes.", "Unsaved Changes", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                            AppController.GetWorkpanelByName(Constants.PanelItems.PlotMainPanel).SaveWork()
                        Else
                            ' Exiting here disposes both StatusBusy scopes, and nothing has been
                            ' saved or turned in at this point.
                            Exit Sub
                        End If
                    End Using
                End If
                ' The edit data is versioned and saved before the folio is marked turned in, and
                ' the main plot panel is closed only as the last step.
                _PlotSummaryEditView.UpdateRecordVersion()
                _PlotSummaryEditView.SaveWork()
                _Folio.TurnInPlot()
                CType(AppController.GetWorkpanelByName(Constants.PanelItems.PlotMainPanel), PlotMainPanel).ClosePanel()
            End Using
        End If
    End Sub

    Public Sub OnValidateButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Placeholder action that only shows the clicked button's caption, so the sender must be a
        ' Button.
        MessageBox.Show(String.Format("The {0} button has been pressed.", CType(sender, Button).Text), "Plot Admin")
    End Sub

#End Region
End Class
