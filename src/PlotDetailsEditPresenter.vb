Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows.Forms

''' <summary>
''' Manages presentation of folio plot for editing
''' </summary>
''' <remarks>
''' Presents the plot details data for the selected
''' folio, allowing modification and saving.
''' </remarks>
Public Class PlotDetailsEditPresenter
    Inherits PanelPresenterBase

#Region "Member Data and Properties"
    'property requiring event subscription
    Private WithEvents _View As PlotDetailsEditPanel = Nothing
    ''' <summary>
    ''' Guards against attaching the Save and Cancel handlers twice. WorkSpace re-raises activation
    ''' for a panel that is already current, and a second handler would run each save twice.
    ''' </summary>
    Private _DataMenuHandlersSet As Boolean = False
    Private _Folio As PlotFolio = Nothing
    ''' <summary>
    ''' WithEvents: assigning a new plot in UpdateView moves the PropertyChanged subscription to the
    ''' new object.
    ''' </summary>
    Private WithEvents _Plot As Plot = Nothing
    ''' <summary>
    ''' Height returned by the column builder. It is applied to the view on each activation.
    ''' </summary>
    Private _AccumulatedControlHeight As Integer = 0

    ''' <summary>
    ''' Returns the presenter dirty flag
    ''' </summary>
    ''' <value><c>Read-only</c></value>
    ''' <returns><c>True</c> if modified, <c>False</c> if not</returns>
    ''' <remarks>
    ''' Base class property override. Uses the
    ''' plot's dirty flag
    ''' </remarks>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            ' Requires a plot; folio.Plot must not be Nothing.
            Return _Plot.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' Returns the panel saveable flag
    ''' </summary>
    ''' <value><c>Read-only</c></value>
    ''' <returns><c>True> if savable, <c>False</c> if not</returns>
    ''' <remarks>
    ''' Base class property override. True if panel has
    ''' a valid plot to save
    ''' </remarks>
    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            'For future use
            Return True
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Constructs a presenter instance
    ''' </summary>
    ''' <param name="id">The string ident</param>
    ''' <param name="controller">The application controller</param>
    ''' <param name="view">The containing <seecref="PlotDetailsEditPanel"/></param>
    ''' <param name="folio">The containing <seecref="PlotFolio"/></param>
    ''' <remarks>
    ''' Loads the controls with data from the plot, and sets
    ''' up event handlers
    ''' </remarks>
    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As PlotDetailsEditPanel, ByVal folio As PlotFolio)
        MyBase.New(id, controller, view)
        _View = view
        _Folio = folio
        ' The folio and its plot must be non-null here, or this line and IsDirty fail.
        _Plot = folio.Plot

        Dim builder As New ControlColumnBuilder(AppController.GetFieldCodeProvider().PlotDataFieldList)
        builder.ColumnGap = 3
        builder.RowGap = 3
        builder.BaseLabelWidth = 70
        builder.BaseControlHeight = 20
        builder.MultiLineHeight = 4
        ' Returns the total height of the built controls. It is kept for activation, when the view
        ' is resized.
        _AccumulatedControlHeight = builder.AssembleControls(view)

        ' Controls are filled before the change handlers are set, so the initial load does not
        ' pass through the plot update methods below.
        LoadControls(AppController.GetFieldCodeProvider().PlotListCodes, _Plot)
        SetControlEventHandlers()
    End Sub

#Region "View Event Handlers"
    ''' <summary>
    ''' Handles the view <c>PanelActivated</c> event
    ''' </summary>
    ''' <param name="sender">Object raising the event</param>
    ''' <param name="e">Passed parameters</param>
    ''' <remarks>
    ''' Presenter behavior on the event varies depending whether the
    ''' view is created, activated again, inactivated, or
    ''' other.
    ''' </remarks>
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelActivated
        MyBase.OnPanelActivated()
        ' The height comes from the builder and the width from the workspace's client area.
        _View.Height = _AccumulatedControlHeight
        ' Throws InvalidCastException if the containing workspace is some other IWorkSpace
        ' implementation.
        _View.Width = (CType(ContainingWorkspace, WorkSpace).ClientSize.Width)
        ' Handlers stay attached only while this panel is active. That way the shared menu items
        ' act on the visible plot only.
        AddPanelDataMenuHandlers()
        ' Save and Cancel are enabled only while the plot has unsaved changes.
        EnablePanelDataMenus(_Plot.IsDirty)
        SetUnsavedLabel(_Plot.IsDirty)
    End Sub

    ''' <summary>
    ''' Handles the view <c>PanelDeactivated</c> event
    ''' </summary>
    ''' <param name="sender">Object raising the event</param>
    ''' <param name="e">Passed parameters</param>
    ''' <remarks>
    ''' Presenter behavior on the event varies depending whether the
    ''' view is deactivated or other.
    ''' </remarks>
    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelDeactivated
        MyBase.OnPanelDeactivated()
        RemovePanelDataMenuHandlers()
    End Sub

    ''' <summary>
    ''' Handles the view <c>PanelRemoved</c> event
    ''' </summary>
    ''' <param name="sender">Object raising the event</param>
    ''' <param name="e">Passed parameters</param>
    ''' <remarks>
    ''' Presenter behavior on the event varies depending whether the
    ''' view is removed or other.
    ''' </remarks>
    Private Sub _View_PanelRemoved(sender As Object, e As EventArgs) Handles _View.PanelRemoved
        MyBase.OnPanelRemoved()
    End Sub

    ''' <summary>
    ''' Handles the plot <c>PropertyChanged</c> event
    ''' </summary>
    ''' <param name="sender">Object raising the event</param>
    ''' <param name="e">Passed parameters</param>
    ''' <remarks>
    ''' Sets the panel unsaved indicator, and sets menu enablement
    ''' for panel data operations.
    ''' </remarks>
    Private Sub _Plot_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _Plot.PropertyChanged
        ' Runs on every plot property change, so the indicator and menus track each edit.
        SetUnsavedLabel(_Plot.IsDirty)
        EnablePanelDataMenus(_Plot.IsDirty)
    End Sub
#End Region

#Region "Control Event Handlers"
    ''' <summary>
    ''' Handles panel <c>TextChanged</c> events for text controls
    ''' </summary>
    ''' <param name="sender">A <c>TextBox</c> control</param>
    ''' <param name="e">Pass-through parameters</param>
    ''' <remarks>
    ''' Updates corresponding plot properties after the base
    ''' presenter change handling
    ''' </remarks>
    Public Overrides Sub OnControlTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The base handling runs first, then the plot is updated. The sender must be a TextBox, or
        ' the cast throws.
        MyBase.OnControlTextChanged(sender, e)
        UpdateTextControl(_Plot, CType(sender, TextBox))
    End Sub

    ''' <summary>
    ''' Handles panel <c>SelectedValueChanged</c> events for list controls
    ''' </summary>
    ''' <param name="sender">A <c>ComboBox</c> control</param>
    ''' <param name="e">Pass-through parameters</param>
    ''' <remarks>
    ''' Updates corresponding plot properties after the base
    ''' presenter change handling</remarks>
    Public Overrides Sub OnListSelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnListSelectedValueChanged(sender, e)
        ' The sender must be a ComboBox, or the cast throws.
        UpdateListControl(_Plot, CType(sender, ComboBox))
    End Sub

    ''' <summary>
    ''' Handles panel <c>ValueChanged</c> events for numeric controls
    ''' </summary>
    ''' <param name="sender">A generic <c>Control</c></param>
    ''' <param name="e">Pass-through parameters</param>
    ''' <remarks>
    ''' Updates corresponding plot properties after the base
    ''' presenter change handling
    ''' </remarks>
    Public Overrides Sub OnControlValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnControlValueChanged(sender, e)
        ' Any control type is accepted here; the value update decides how to read it.
        UpdateValueControl(_Plot, CType(sender, Control))
    End Sub

    ''' <summary>
    ''' Handles context menu save request
    ''' </summary>
    ''' <param name="sender">An emnu item</param>
    ''' <param name="e">Passed through event arguments</param>
    ''' <remarks>
    ''' Saves plot changes</remarks>
    Protected Overrides Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        SaveWork()
        ' Reloads from the folio after saving so the controls, indicator and menus show the saved
        ' state.
        UpdateView()
    End Sub

    ''' <summary>
    ''' Handles context menu cancel request
    ''' </summary>
    ''' <param name="sender">An emnu item</param>
    ''' <param name="e">Passed through event arguments</param>
    ''' <remarks>
    ''' Cancels plot changes</remarks>
    Protected Overrides Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        ' No (Button2) is the default, so an accidental Enter keeps the edits.
        If MessageBox.Show("Cancel changes since last save?", "Cancel Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            _Folio.RefreshPlot()
            UpdateView()
        End If
    End Sub
#End Region

#Region "Data Management"
    ''' <summary>
    ''' Directs plot to save its data
    ''' </summary>
    ''' <remarks>
    ''' Specifies the assigned folio file path
    ''' </remarks>
    Public Overrides Sub SaveWork()
        ' Writes to the folio's assigned file path.
        _Plot.Save(_Folio.PlotFilePath, Me.AppController)
    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Adds plot data menu handlers to the top level menu
    ''' </summary>
    ''' <remarks>
    ''' Sets handlers for the data menu items defined on
    ''' the shell menu.
    ''' </remarks>
    Private Sub AddPanelDataMenuHandlers()
        If _DataMenuHandlersSet = False Then
            ' The controller must return MenuItem objects for these names, or the cast throws.
            Dim saveItem As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            Dim cancelItem As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

            AddHandler saveItem.Click, AddressOf Me.OnSaveMenuItemClicked
            AddHandler cancelItem.Click, AddressOf Me.OnCancelMenuItemClicked
            _DataMenuHandlersSet = True
        End If
    End Sub

    ''' <summary>
    ''' Removes plot menu data handler entries from the top level menu
    ''' </summary>
    ''' <remarks>
    ''' Removes handlers for the data menu items defined on
    ''' the shell menu.
    ''' </remarks>
    Private Sub RemovePanelDataMenuHandlers()
        If _DataMenuHandlersSet = True Then
            Dim saveItem As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            Dim cancelItem As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)
            ' Same method on the same instance, so this removes exactly the delegate added on
            ' activation.
            RemoveHandler saveItem.Click, AddressOf Me.OnSaveMenuItemClicked
            RemoveHandler cancelItem.Click, AddressOf Me.OnCancelMenuItemClicked
            _DataMenuHandlersSet = False

        End If
    End Sub

    ''' <summary>
    ''' Populates controls on save/cancel
    ''' </summary>
    ''' <remarks>
    ''' Gets the saved data from the folio, clears the panel,
    ''' and updates the status indicators.
    ''' </remarks>
    Private Sub UpdateView()
        ' Re-reads the folio's plot. Because _Plot is WithEvents, this also moves the change
        ' subscription.
        _Plot = _Folio.Plot
        LoadControls(AppController.GetFieldCodeProvider().PlotListCodes, _Plot)
        SetUnsavedLabel(_Plot.IsDirty)
        EnablePanelDataMenus(_Plot.IsDirty)
    End Sub

#End Region

#End Region

End Class
