''' <summary>
''' Presents the plot details panel by hosting one PlotDetailsEditPanel inside the view's
''' PlotDetailsEditWorkSpace and relaying panel life-cycle events to it. The constructor creates the
''' edit panel, adds it to the workspace and puts a right-menu item named after the panel title;
''' clicking that item shows the panel in its containing workspace. Activation and deactivation
''' update the main status bar and title and forward the same event to the edit panel. Removal drops
''' the menu item and empties the workspace. Dirty checks and saving scan the workspace's IWorkPanel
''' children.
''' </summary>
Public Class PlotDetailsPresenter
  Inherits PanelPresenterBase

#Region "Private Members"
  Private WithEvents _View As PlotDetailsPanel = Nothing
  Private WithEvents _PlotDetailsEditView As PlotDetailsEditPanel = Nothing
#End Region

  Public Overrides ReadOnly Property IsDirty() As Boolean
    Get
      Dim childControl As Control
      Dim DirtyOne As Boolean

      ' The result becomes True as soon as any IWorkPanel child reports dirty, and the loop stops
      ' there. Controls of other types are skipped, and an empty workspace leaves the result
      ' False.
      For Each childControl In _View.PlotDetailsEditWorkSpace.Controls
        If TypeOf childControl Is IWorkPanel Then
          If CType(childControl, IWorkPanel).IsDirty Then
            DirtyOne = True
            Exit For
          End If
        End If
      Next

      Return DirtyOne
    End Get
  End Property

  Public Overrides ReadOnly Property IsSaveable() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Sub New(ByVal id As String, ByVal controller As ApplicationController, _
                 ByVal view As PlotDetailsPanel, ByVal folio As PlotFolio)
    MyBase.New(id, controller, view)
    ' Assigning the WithEvents field is what hooks the PanelActivated, PanelDeactivated,
    ' PanelRemoved and Resize handlers below.
    _View = view


    _PlotDetailsEditView = New PlotDetailsEditPanel(controller, folio)
    view.PlotDetailsEditWorkSpace.Add(_PlotDetailsEditView, DockStyle.None)
    AddAsMenuItem()
  End Sub

  Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelActivated
    MyBase.OnPanelActivated()

    Dim MainStatusBar As StatusBar = CType(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
    MainStatusBar.Text = "Enter plot measurement details"
    SetMainPanelTitle()

    _PlotDetailsEditView.OnPanelActivated()
  End Sub

  Private Sub _View_PanelDeactivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelDeactivated
    MyBase.OnPanelDeactivated()

    _PlotDetailsEditView.OnPanelDeactivated()
    ResetMainPanelTitle()
  End Sub

  Private Sub _View_PanelRemoved(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelRemoved
    MyBase.OnPanelRemoved()
    RemoveAsMenuItem()

    _View.PlotDetailsEditWorkSpace.Clear()
  End Sub

  Private Sub _View_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.Resize
    ' Resize handling starts as soon as _View is set, before the edit panel is created, so this
    ' field can still be Nothing here. Otherwise the edit panel is kept as wide as the workspace's
    ' client area.
    If Not _PlotDetailsEditView Is Nothing Then
      _PlotDetailsEditView.Width = _View.PlotDetailsEditWorkSpace.ClientSize.Width
    End If
  End Sub

  Public Overrides Sub SaveWork()
    Dim childControl As Control

    ' Only children that report themselves saveable are asked to save. No exception is caught
    ' here, so a failing child stops the loop.
    For Each childControl In _View.PlotDetailsEditWorkSpace.Controls
      If TypeOf childControl Is IWorkPanel Then
        If CType(childControl, IWorkPanel).IsSaveable Then
          CType(childControl, IWorkPanel).SaveWork()
        End If
      End If
    Next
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

    ' Matches by title, so only the first item whose text equals this panel's title is removed.
    ' Exit For leaves the loop right after Remove, so the changed collection is not enumerated
    ' further.
    For Each SoftkeyItem In RightMenu.MenuItems
      If SoftkeyItem.Text = View.PanelTitle Then
        RightMenu.MenuItems.Remove(SoftkeyItem)
        Exit For
      End If
    Next
  End Sub

  Protected Overrides Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    MyBase.OnMenuItemClicked(sender, e)
    View.ContainingWorkspace.ShowInWorkspace(View)
  End Sub

End Class
