''' <summary>
''' Loads a PlotFolio from a file path while a busy status shows, then registers the view's labels
''' and two new menu items as named UI sites with the controller. For each record-type module the
''' controller has, it builds a data-entry sub-panel, and every sub-panel receives the same folio.
''' It then refills the left and right menus. Dirty state and saving are gathered over the
''' IWorkPanel children of the view's workspace. Removing the panel clears that workspace and
''' unregisters the sites the constructor added.
''' </summary>
Public Class PlotMainPresenter
    Inherits PanelPresenterBase

    ''' <summary>
    ''' Shadows the base view field with the concrete panel type so the workspace and labels can be
    ''' reached. It is assigned right after the base constructor runs.
    ''' </summary>
    Private Shadows WithEvents _View As PlotMainPanel = Nothing
    Private Const PLOT_HEADER_FORMAT As String = "Plot {0}:"
    Private Const ClosePlotMenuText As String = "Close Plot"
    'Data-entry menu text
    Private Const PlotSummaryMenuText As String = "Summary"
    Private Const PlotDetailMenuText As String = "Details"
    Private Const PlotTreesMenuText As String = "Trees"
    Private Const PlotRegenMenuText As String = "Regen"
    Private Const PlotFuelsMenuText As String = "Fuels"

    Private _PlotFolio As PlotFolio = Nothing
    Private WithEvents _plotSummaryView As PlotSummaryPanel = Nothing
    Private WithEvents _plotDetailsView As PlotDetailsPanel = Nothing
    Private WithEvents _plotTreesView As PlotTreesPanel = Nothing
    Private WithEvents _plotRegenView As PlotRegenPanel = Nothing
    Private WithEvents _plotFuelsView As PlotFuelsPanel = Nothing

#Region " Public interface implementation "

    ''' <summary>
    ''' True as soon as any child that implements IWorkPanel reports dirty. Other controls are
    ''' skipped, and an empty workspace gives False.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            For Each ctrl As Control In _View.PlotMainWorkSpace.Controls
                If TypeOf ctrl Is IWorkPanel AndAlso CType(ctrl, IWorkPanel).IsDirty Then Return True
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#Region " New/Intialization "

    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As PlotMainPanel, ByVal plotfilepath As String)
        MyBase.New(id, controller, view)
        _View = view

        ' The Using block limits the busy status to the folio load and ends it even if loading
        ' throws.
        Using New StatusBusy("Retrieving plot data...", AppController)
            _PlotFolio = PlotFolio.GetPlotFolio(plotfilepath, controller)
        End Using

        ' These four sites are removed again in OnPanelRemoved. Any key added here needs a
        ' matching Remove there.
        AppController.UISites.Add(Constants.UISiteItems.PlotMainPanelLabel, view.PanelTitleLabel)
        AppController.UISites.Add(Constants.UISiteItems.UnsavedLabel, view.UnsavedLabel)
        AppController.UISites.Add(Constants.AppMenuItems.SaveMenuItem, New MenuItem)
        AppController.UISites.Add(Constants.AppMenuItems.CancelMenuItem, New MenuItem)

        ' With a PLOT header property of 12, for example, the title reads "Plot 12:".
        view.PanelTitleLabel.Text = String.Format(PLOT_HEADER_FORMAT, _PlotFolio.Header.GetProperty("PLOT"))
        ' The left and right menu sites are cleared before SetupMainMenu fills them, so items from
        ' an earlier panel do not remain.
        ResetMainMenu(AppController.GetUISiteByName(Constants.UISiteItems.MainAppMenuBar))
        SetupMainPanels()
        SetupMainMenu()
        ' The summary is shown first only when the PlotHeader module exists. Without it, no
        ' sub-panel is brought forward here.
        If Not _plotSummaryView Is Nothing Then
            view.PlotMainWorkSpace.ShowInWorkspace(_plotSummaryView)
        End If
    End Sub

#End Region

#Region " Public interface "

    Public Overrides Sub OnPanelActivated()
        MyBase.OnPanelActivated()
        _View.Focus()
    End Sub

    ''' <summary>
    ''' Clears the sub-panels and drops the plot data item and the UI sites registered in the
    ''' constructor.
    ''' </summary>
    Public Overrides Sub OnPanelRemoved()
        MyBase.OnPanelRemoved()
        _View.PlotMainWorkSpace.Clear()
        AppController.Items.Remove(Constants.AppInfoItems.PlotData)
        AppController.UISites.Remove(Constants.UISiteItems.UnsavedLabel)
        AppController.UISites.Remove(Constants.AppMenuItems.SaveMenuItem)
        AppController.UISites.Remove(Constants.AppMenuItems.CancelMenuItem)
        AppController.UISites.Remove(Constants.UISiteItems.PlotMainPanelLabel)
    End Sub

#End Region

#Region " Event handlers "

    Protected Overrides Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Items are matched by their display text, so the text constants must stay in step with
        ' the text given to the menu items when they are built.
        Select Case CType(sender, MenuItem).Text
            Case ClosePlotMenuText
                If IsDirty Then
                    Using New StatusBusy("Saving changes...", AppController)
                        ' Cancel is the default button. Choosing it leaves the plot open with its
                        ' changes unsaved, while OK saves every saveable sub-panel and then
                        ' closes.
                        If MessageBox.Show("Choose OK to save all, or Cancel to return and review changes.", "Unsaved Changes", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                            SaveWork()
                            ContainingWorkspace.Remove(View)
                        End If
                    End Using
                Else
                    ContainingWorkspace.Remove(View)
                End If
            ' Any other menu text is ignored here.
            Case Constants.AppMenuItems.AboutMenuItem
                OnDefaultMenuItemClicked(sender, e)
        End Select
    End Sub

    Public Overrides Sub SaveWork()
        ' Every saveable child is saved, whether or not it is dirty.
        For Each ctrl As Control In _View.PlotMainWorkSpace.Controls
            If TypeOf ctrl Is IWorkPanel AndAlso CType(ctrl, IWorkPanel).IsSaveable Then
                CType(ctrl, IWorkPanel).SaveWork()
            End If
        Next
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Each sub-panel is created only if the controller has the module for its record type, and
    ''' each is docked to fill the workspace.
    ''' </summary>
    Private Sub SetupMainPanels()
        If AppController.AppModules.ContainsKey(RecordType.PlotHeader) Then
            _plotSummaryView = New PlotSummaryPanel(AppController, _PlotFolio)
            _View.PlotMainWorkSpace.Add(_plotSummaryView, DockStyle.Fill)
        End If

        If AppController.AppModules.ContainsKey(RecordType.PlotMeasurement) Then
            _plotDetailsView = New PlotDetailsPanel(AppController, _PlotFolio)
            _View.PlotMainWorkSpace.Add(_plotDetailsView, DockStyle.Fill)
        End If

        If AppController.AppModules.ContainsKey(RecordType.Tree) Then
            _plotTreesView = New PlotTreesPanel(AppController, _PlotFolio)
            _View.PlotMainWorkSpace.Add(_plotTreesView, DockStyle.Fill)
        End If

        If AppController.AppModules.ContainsKey(RecordType.Regen) Then
            _plotRegenView = New PlotRegenPanel(AppController, _PlotFolio)
            _View.PlotMainWorkSpace.Add(_plotRegenView, DockStyle.Fill)
        End If

        If AppController.AppModules.ContainsKey(RecordType.Fuel) Then
            _plotFuelsView = New PlotFuelsPanel(AppController, _PlotFolio)
            _View.PlotMainWorkSpace.Add(_plotFuelsView, DockStyle.Fill)
        End If
    End Sub

    Protected Overrides Sub SetupMainMenu()
        Dim LeftMenu As MenuItem = AppController.GetUISiteByName(Constants.AppMenuItems.LeftMenu)
        Dim RightMenu As MenuItem = AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu)

        ' Left menu layout: the data-entry menus, a separator, then Close Plot. The right menu
        ' gets a separator followed by the default items.
        AddPanelDataMenus(LeftMenu)

        AddMenuSeparator(LeftMenu)

        Dim MainMenuItem As MenuItem

        MainMenuItem = New MenuItem
        With MainMenuItem
            .Text = ClosePlotMenuText
            LeftMenu.MenuItems.Add(MainMenuItem)
            AddHandler .Click, AddressOf OnMenuItemClicked
        End With


        AddMenuSeparator(RightMenu)

        SetupDefaultRightMenu()
    End Sub

    Protected Overrides Sub ResetMainMenu(ByVal mainappmenu As System.Windows.Forms.MainMenu)
        Dim leftMenu As MenuItem = AppController.GetUISiteByName(Constants.AppMenuItems.LeftMenu)
        Dim rightMenu As MenuItem = AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu)

        ResetMenu(leftMenu)
        ResetMenu(rightMenu)
    End Sub

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Unlike the Close Plot menu item, this removes the view without checking for unsaved changes.
    ''' </summary>
    Public Sub CloseView()
        ContainingWorkspace.Remove(View)
    End Sub

#End Region
End Class
