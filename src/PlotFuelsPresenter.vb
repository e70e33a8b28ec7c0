''' <summary>
''' Presenter for the fuels panel that wires the panel into the application's menus. The constructor
''' adds a right-menu item named after the panel title, which shows the panel in its workspace when
''' clicked. Removing the panel takes that item out again. The Save and Cancel menu handlers are
''' attached on activation and removed on deactivation, and each click shows a message box naming
''' the chosen item. It reports itself as never dirty and always saveable.
''' </summary>
Public Class PlotFuelsPresenter
  Inherits PanelPresenterBase

#Region "Private Members"
  Private WithEvents _View As PlotFuelsPanel = Nothing
  Private _PlotFolio As PlotFolio = Nothing
#End Region

  Public Overrides ReadOnly Property IsDirty() As Boolean
    Get
      Return False
    End Get
  End Property

  Public Overrides ReadOnly Property IsSaveable() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Sub New(ByVal id As String, ByVal controller As ApplicationController, _
                 ByVal view As PlotFuelsPanel, ByVal folio As PlotFolio)
    MyBase.New(id, controller, view)
    _View = view
    _PlotFolio = folio
    AddAsMenuItem()
  End Sub

  Private Sub _View_PanelActivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelActivated
    MyBase.OnPanelActivated()

    Dim MainStatusBar As StatusBar = CType(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
    MainStatusBar.Text = "Enter plot fuels measurements"
    SetMainPanelTitle()

    ' Handlers are attached on every activation, so RemovePanelDataMenuHandlers on deactivation
    ' must undo them. Otherwise each later activation adds another subscription, and one click
    ' would run the handler several times, even while a different panel is showing.
    AddPanelDataMenuHandlers()
  End Sub

  Private Sub _View_PanelDeactivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelDeactivated
    MyBase.OnPanelDeactivated()

    RemovePanelDataMenuHandlers()
    ResetMainPanelTitle()
  End Sub

  Private Sub _View_PanelRemoved(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelRemoved
    MyBase.OnPanelRemoved()
    RemoveAsMenuItem()
  End Sub


  Public Overrides Sub SaveWork()
  End Sub

  Private Sub AddAsMenuItem()
    Dim RightMenu As System.Windows.Forms.MenuItem
    Dim WorkItem As System.Windows.Forms.MenuItem

    RightMenu = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), System.Windows.Forms.MenuItem)
    WorkItem = New System.Windows.Forms.MenuItem()
    WorkItem.Text = View.PanelTitle
    RightMenu.MenuItems.Add(WorkItem)

    AddHandler WorkItem.Click, AddressOf OnMenuItemClicked
  End Sub

  Private Sub RemoveAsMenuItem()
    Dim RightMenu As System.Windows.Forms.MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), System.Windows.Forms.MenuItem)
    Dim SoftkeyItem As System.Windows.Forms.MenuItem

    For Each SoftkeyItem In RightMenu.MenuItems
      ' Removes only the first item whose text equals the panel title and leaves the loop at once,
      ' so the altered collection is not enumerated again.
      If SoftkeyItem.Text = View.PanelTitle Then
        RightMenu.MenuItems.Remove(SoftkeyItem)
        Exit For
      End If
    Next
  End Sub

  Private Sub AddPanelDataMenuHandlers()
    Dim SaveMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
    Dim CancelMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

    AddHandler SaveMenu.Click, AddressOf OnSaveMenuItemClicked
    AddHandler CancelMenu.Click, AddressOf OnCancelMenuItemClicked
  End Sub

  Private Sub RemovePanelDataMenuHandlers()
    Dim SaveMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
    Dim CancelMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

    ' RemoveHandler with the same AddressOf targets detaches the handlers added in
    ' AddPanelDataMenuHandlers. If they were never added, nothing changes.
    RemoveHandler SaveMenu.Click, AddressOf OnSaveMenuItemClicked
    RemoveHandler CancelMenu.Click, AddressOf OnCancelMenuItemClicked
  End Sub

  Protected Overrides Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    MyBase.OnMenuItemClicked(sender, e)
    View.ContainingWorkspace.ShowInWorkspace(View)
  End Sub

  Protected Overrides Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    MyBase.OnMenuItemClicked(sender, e)

    ' The caption is the text of the menu item that raised Click, so sender has to be a MenuItem.
    ' The same applies to the Cancel handler below.
    MessageBox.Show(String.Format("{0} menu item selected", CType(sender, MenuItem).Text), "Fuels Menus")

  End Sub

  Protected Overrides Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    MyBase.OnMenuItemClicked(sender, e)

    MessageBox.Show(String.Format("{0} menu item selected", CType(sender, MenuItem).Text), "Fuels Menus")

  End Sub

End Class
