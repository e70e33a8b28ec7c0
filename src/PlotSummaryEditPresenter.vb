''' <summary>
''' Edits the plot header of a PlotFolio through generated field controls. The constructor lays out
''' one control per header field with ControlColumnBuilder, keeps the resulting height, and then
''' fills the controls from the header; this order matters because LoadControls needs the controls
''' to exist. Text, list and value changes are written into _PlotHeader, and its PropertyChanged
''' event updates the unsaved label and the data menus. The shared Save and Cancel menu items are
''' hooked on activation and unhooked on deactivation. Save writes the header to the plot file,
''' Cancel re-reads it from the folio, and both then rebind through UpdateView.
''' </summary>
Public Class PlotSummaryEditPresenter
    Inherits PanelPresenterBase
    #Region "Fields"
    Private WithEvents _View As PlotSummaryEditPanel = Nothing
    ''' <summary>
    ''' Tracks whether the shared Save and Cancel menu Click events are hooked, so that repeated
    ''' activations never attach the handlers twice and run a save twice per click.
    ''' </summary>
    Private _DataMenuHandlersSet As Boolean = False
    Private _Folio As PlotFolio = Nothing
    ''' <summary>
    ''' Declared WithEvents, so assigning a new header in UpdateView moves the PropertyChanged
    ''' handling to that header.
    ''' </summary>
    Private WithEvents _PlotHeader As Parm = Nothing
    ''' <summary>
    ''' Total height returned by AssembleControls, applied as the view height each time the panel is
    ''' activated.
    ''' </summary>
    Private _AccumulatedControlHeight As Integer = 0
    #End Region

    #Region "Properties"
    ''' <summary>Returns true if datafield edit controls contain unsaved data.</summary>
    ''' <value><c>_PlotHeader.IsDirty</c> if _PlotHeader has unsaved changes.</value>
    ''' <returns>True/False.</returns>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return _PlotHeader.IsDirty
        End Get
    End Property

    ''' <summary>Returns True since this panelpresenter implements saving.</summary>
    ''' <value>Always returns True.</value>
    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            Return True
        End Get
    End Property

    #End Region

    #Region "Constructors"
    ''' <summary>New constructor.</summary>
    ''' <param name="id">Panel ID key (identifies panel for workspace) </param>
    ''' <param name="controller">Application controller.</param>
    ''' <param name="view">Calling view control.</param>
    ''' <param name="folio">Open PlotFolio instance.</param>
    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As PlotSummaryEditPanel, ByVal folio As PlotFolio)
        MyBase.New(id, controller, view)
        _View = view
        _Folio = folio
        _PlotHeader = folio.Header

        Dim cfb As New ControlColumnBuilder(AppController.GetFieldCodeProvider.PlotHeaderDataFieldList)
        cfb.ColumnGap = 3
        cfb.RowGap = 3
        cfb.BaseLabelWidth = 70
        cfb.BaseControlHeight = 20
        cfb.MultiLineHeight = 3

        ' Builds the controls on the view first; LoadControls then fills them with the header's
        ' values and list codes.
        _AccumulatedControlHeight = CInt(cfb.AssembleControls(view))
        LoadControls(AppController.GetFieldCodeProvider.PlotHeaderListCodes, _PlotHeader)
        SetControlEventHandlers()
    End Sub
    #End Region

    #Region "Event Handlers"
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelActivated
        MyBase.OnPanelActivated()
        ' Height and width are reapplied on each activation: the height fits all built controls,
        ' and the width matches the containing workspace.
        _View.Height = _AccumulatedControlHeight
        _View.Width = CType(ContainingWorkspace, WorkSpace).ClientSize.Width
        AddPanelDataMenuHandlers()
        EnablePanelDataMenus(_PlotHeader.IsDirty)
        SetUnsavedLabel(_PlotHeader.IsDirty)
    End Sub

    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelDeactivated
        MyBase.OnPanelDeactivated()
        RemovePanelDataMenuHandlers()
    End Sub

    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelRemoved
        MyBase.OnPanelRemoved()
    End Sub

    Private Sub _PlotHeader_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _PlotHeader.PropertyChanged
        ' Any header property change refreshes the unsaved label and enables the data menus only
        ' while the header is dirty.
        SetUnsavedLabel(_PlotHeader.IsDirty)
        EnablePanelDataMenus(_PlotHeader.IsDirty)
    End Sub

    Public Overrides Sub OnControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlTextChanged(sender, e)
        ' Each edit control pushes its new value into the header, which raises PropertyChanged
        ' when the value changes.
        UpdateTextControl(_PlotHeader, CType(sender, TextBox))
    End Sub

    Public Overrides Sub OnListSelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnListSelectedValueChanged(sender, e)
        UpdateListControl(_PlotHeader, CType(sender, ComboBox))
    End Sub

    Public Overrides Sub OnControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlValueChanged(sender, e)
        UpdateValueControl(_PlotHeader, CType(sender, Control))
    End Sub

    Protected Overrides Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        SaveWork()
        ' Reloads the header from the folio after saving, so that the controls, unsaved label and
        ' menus show the stored state.
        UpdateView()
    End Sub

    Protected Overrides Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        If MessageBox.Show("Cancel changes since last save?", "Cancel Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Rereading the header from the file is what drops the unsaved edits. The default
            ' answer is No.
            _Folio.RefreshHeader()
            UpdateView()
        End If
    End Sub
    #End Region

    #Region "Functions"
    Public Overrides Sub SaveWork()
        _PlotHeader.Save(_Folio.PlotFilePath, AppController)
    End Sub

    Private Sub AddPanelDataMenuHandlers()
        ' Guarded by the flag so that a second activation without a deactivation in between adds
        ' nothing.
        If _DataMenuHandlersSet Then Exit Sub
        Dim savemenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
        Dim cancelmenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

        AddHandler savemenu.Click, AddressOf OnSaveMenuItemClicked
        AddHandler cancelmenu.Click, AddressOf OnCancelMenuItemClicked
        _DataMenuHandlersSet = True
    End Sub

    Private Sub RemovePanelDataMenuHandlers()
        ' Only unhooks if the handlers were hooked, so that deactivation before any activation
        ' does nothing.
        If Not _DataMenuHandlersSet Then Exit Sub
        Dim savemenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
        Dim cancelmenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

        RemoveHandler savemenu.Click, AddressOf OnSaveMenuItemClicked
        RemoveHandler cancelmenu.Click, AddressOf OnCancelMenuItemClicked
        _DataMenuHandlersSet = False
    End Sub

    Private Sub UpdateView()
        ' Rebinds to the folio's current header object, which RefreshHeader may have replaced,
        ' before the controls are reloaded from it.
        _PlotHeader = _Folio.Header
        LoadControls(AppController.GetFieldCodeProvider.PlotHeaderListCodes, _PlotHeader)
        SetUnsavedLabel(_PlotHeader.IsDirty)
        EnablePanelDataMenus(_PlotHeader.IsDirty)
    End Sub

    Public Sub UpdateRecordVersionStamp()
        ' Writes the required record version into the header's RecordVersion field; it reaches the
        ' file only when SaveWork runs.
        _PlotHeader.SetProperty(Constants.ParmFieldNameConstants.RecordVersion, AppInfo.RequiredRecordVersion)
    End Sub
    #End Region

End Class
