' Drives the plot file list. It points the view's document list at the application's document
' folder, filtered to .CFI files. On activation it focuses that list, sets the status text and
' rebuilds the default left and right menus. When a file is chosen, OnPlotSelected builds a
' PlotMainPanel for that path, adds it to the containing workspace so it fills it, and shows it.
' Failures are reported in a message box and the list's menus are set up again. The panel is never
' dirty or saveable.
Imports Microsoft.WindowsCE.Forms

Public Class PlotListPresenter
  Inherits PanelPresenterBase

#Region "Private Members"
  Private WithEvents _View As PlotListPanel = Nothing
  Private _SelectedDirectory As String = String.Empty
  Private _Filter As String = String.Empty
  Private _FilterIndex As Integer = 0
#End Region

#Region "Public Properties"
  Public Property SelectedDirectory() As String
    Get
      Return _SelectedDirectory
    End Get
    Set(ByVal value As String)
      _SelectedDirectory = value
    End Set
  End Property

  Public Property Filter() As String
    Get
      Return _Filter
    End Get
    Set(ByVal value As String)
      _Filter = value
    End Set
  End Property

  Public Property FilterIndex() As Integer
    Get
      Return _FilterIndex
    End Get
    Set(ByVal value As Integer)
      _FilterIndex = value
    End Set
  End Property

  Public Overrides ReadOnly Property IsDirty() As Boolean
    Get
      Return False
    End Get
  End Property

  Public Overrides ReadOnly Property IsSaveable() As Boolean
    Get
      Return False
    End Get
  End Property

#End Region

  'Constructor

  Public Sub New(ByVal id As String, ByVal controller As ApplicationController, _
                 ByVal view As PlotListPanel)
    MyBase.New(id, controller, view)
    _View = view
    view._DocumentList.SelectedDirectory = AppInfo.DocumentFolder
    ' The filter uses the description|pattern form, so only files matching *.CFI are listed; index
    ' 0 selects that single filter.
    view._DocumentList.Filter = "New Plot files (*.CFI)|*.CFI"
    view._DocumentList.FilterIndex = 0

  End Sub


  Private Sub _View_PanelActivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelActivated
    MyBase.OnPanelActivated()

    Dim MainStatusBar As StatusBar = CType(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
    ' Focus goes to the document list so taps and keys select a plot file straight away.
    _View._DocumentList.Focus()
    MainStatusBar.Text = "Tap a plot file from list to continue"

    SetupMainMenu()
  End Sub

  Public Sub OnPlotSelected(ByVal path As String)
    Dim plotPanel As PlotMainPanel = Nothing
    Dim ErrorOccurred As Boolean = False

    Try
      plotPanel = New PlotMainPanel(AppController, path)

      ContainingWorkspace.Add(plotPanel, DockStyle.Fill)

      ContainingWorkspace.ShowInWorkspace(plotPanel)

    Catch DPEx As PlotDataProvider.PlotDataProviderException
      MessageBox.Show(DPEx.Message, "Plot Data Provider")
      ErrorOccurred = True
    Catch PPBEx As PanelPresenterBase.PanelPresenterException
      MessageBox.Show(PPBEx.Message, "Panel Presenter Base")
      ErrorOccurred = True
    Catch eX As Exception
      MessageBox.Show(eX.Message, "Other Plot Error")
      ErrorOccurred = True
    End Try

    ' After a failure the list stays in use, so its default menus are set up again.
    If ErrorOccurred Then
      SetupMainMenu()
    End If
  End Sub

  Private Sub _View_PanelDeactivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelDeactivated
    MyBase.OnPanelDeactivated()

  End Sub

  Private Sub _View_PanelRemoved(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _View.PanelRemoved
    MyBase.OnPanelRemoved()

  End Sub

  Protected Overrides Sub SetupMainMenu()
    Dim LeftMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.LeftMenu), MenuItem)
    Dim RightMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)

    ' Both menus are cleared before the defaults go in, so repeated activations do not stack
    ' duplicate items.
    ResetMenu(LeftMenu)
    ResetMenu(RightMenu)

    SetupDefaultLeftMenu()
    SetupDefaultRightMenu()

  End Sub

End Class
