#Region "Imports stataments"

Imports System.ComponentModel
Imports System.Windows.Forms

#End Region

''' <summary>
''' Presenter for one regen record: builds the field controls, writes control changes into the
''' record and wires the shared Save and Cancel menu items while its panel is active.
''' </summary>
Public Class RegenEditPresenter
    Inherits PanelPresenterBase

#Region "Fields"

    ' Form elements
    Private WithEvents _View As RegenEditPanel = Nothing

    ' Object variables
    Private _DataMenuHandlersSet As Boolean = False
    Private _Folio As PlotFolio = Nothing

    ' Regen object
    Private WithEvents _Regen As Regen = Nothing

    ' Control layout variables
    Private _AccumulatedControlHeight As Integer = 0

#End Region

#Region "Properties"

    Public ReadOnly Property Regen() As Regen
        Get
            Return _Regen
        End Get
    End Property

    ''' <summary>
    ''' Dirty state follows the record itself, not the controls.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return _Regen.IsDirty
        End Get
    End Property

    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal id As String, _
                   ByVal controller As ApplicationController, _
                   ByVal view As RegenEditPanel, _
                   ByVal folio As PlotFolio, _
                   ByVal regeninfo As Regen)

        MyBase.New(id, controller, view)

        ' Set the in-scope variables
        _View = view
        _Folio = folio
        _Regen = regeninfo

        ' Create the controls
        Dim ccb As New ControlColumnBuilder(Me.AppController.GetFieldCodeProvider().RegenDataFieldList)
        ccb.ColumnGap = 3
        ccb.RowGap = 3
        ccb.BaseLabelWidth = 70
        ccb.BaseControlHeight = 20
        ccb.MultiLineHeight = 4
        ccb.WideComboBoxes = True

        ' The total height of the built controls becomes the panel height on every activation.
        _AccumulatedControlHeight = CInt(ccb.AssembleControls(view))

        ' Load the controls with existing in-scope data
        Me.LoadControls(Me.AppController.GetFieldCodeProvider().RegenListCodes, _Regen)

        ' Add text change handlers to newly created text boxes.
        ' The text change handler causes the control value to be saved into the
        ' in-scope object.
        Me.SetControlEventHandlers()

    End Sub

#End Region

#Region "Event Handlers"

    ' Handle the View's Activate event
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelActivated

        ' Raise the PanelActivated event
        MyBase.OnPanelActivated()

        ' Make the size of the user control adjust to the size of the 
        ' Work Space.
        _View.Height = _AccumulatedControlHeight
        ' The containing workspace must be a WorkSpace for this cast to work.
        _View.Width = CType(Me.ContainingWorkspace, WorkSpace).ClientSize.Width

        ' Add View-specific data menu handlers
        Me.AddPanelDataMenuHandlers()

        ' Set the label in the MainForm showing the number of the active regen
        CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.ActiveRegenLabel), Label).Text = Me.GetActiveRegenLabelText()
        ' Set menus appropriate to whether or not data has ever been saved.
        EnablePanelDataMenus(_Regen.IsDirty)
        SetUnsavedLabel(_Regen.IsDirty)

    End Sub

    ' Handle the View's Deactivate event
    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelDeactivated

        ' Raise the RegenEditPanelDeactivated event
        MyBase.OnPanelDeactivated()

        ' Remove View-specific data menu handlers
        Me.RemovePanelDataMenuHandlers()


    End Sub

    ' Handle the View's Removed event
    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelRemoved

        'NOTE: The View-specific data menu handlers have already
        'been removed through the panel deactivated event handler
        'which raised before the panel was removed.

        ' Raise the RegenEditPanelRemoved event
        MyBase.OnPanelRemoved()

    End Sub

    ' Handle click on SAVE data menu item
    Protected Overrides Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Order: save to file, reload the record and controls, then raise SavedRegen with the
        ' reloaded record.
        MyBase.OnMenuItemClicked(sender, e)

        ' Save the record and dataset
        Me.SaveWork()

        ' Reload controls with data in the rebuilt dataset
        Me.UpdateView()

        ' Raise the SavedRegen event
        _View.OnRegenSaved(_Regen)

    End Sub

    ' Handle click on CANCEL data menu item
    Protected Overrides Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        MyBase.OnMenuItemClicked(sender, e)

        ' Ask for confirmation, then reload controls with data in the rebuilt dataset
        If MessageBox.Show("Cancel changes since last save?", _
                           "Cancel Changes", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Warning, _
                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Reloading from the file throws away in-memory edits made since the last save.
            Me.UpdateView()
        End If

    End Sub

    ' Perform automatic controlrecord updates for all textbox controls
    Public Overrides Sub OnControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlTextChanged(sender, e)

        ' Update the record from the text box
        UpdateTextControl(_Regen, CType(sender, TextBox))

    End Sub

    ' Perform automatic controlrecord updates for all list controls
    ' that are combo boxes
    Public Overrides Sub OnListSelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnListSelectedValueChanged(sender, e)

        ' Update the record from the combo box
        UpdateListControl(_Regen, CType(sender, ComboBox))

    End Sub

    ' _Regen was modified
    Private Sub _Regen_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Regen.PropertyChanged

        ' Update the mainform's status and data menu items
        SetUnsavedLabel(_Regen.IsDirty)
        EnablePanelDataMenus(_Regen.IsDirty)

    End Sub

#End Region

#Region "Subs and Functions"

    ' Save the record to disk
    Public Overrides Sub SaveWork()

        _Regen.Save(_Folio.PlotFilePath, AppController)

    End Sub

    ' Add data menu event handlers specific to this View
    Private Sub AddPanelDataMenuHandlers()

        Dim savemenuitem As MenuItem
        Dim cancelmenuitem As MenuItem

        ' The flag stops repeated activations from attaching the handlers twice, which would make
        ' one click run Save twice.
        If Not Me._DataMenuHandlersSet Then
            savemenuitem = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            cancelmenuitem = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)

            AddHandler savemenuitem.Click, AddressOf Me.OnSaveMenuItemClicked
            AddHandler cancelmenuitem.Click, AddressOf Me.OnCancelMenuItemClicked
            Me._DataMenuHandlersSet = True
        End If


    End Sub

    ' Remove data menu event handlers specific to this View
    Private Sub RemovePanelDataMenuHandlers()

        Dim savemenuitem As MenuItem
        Dim cancelmenuitem As MenuItem

        ' Handlers are detached only when they were attached.
        If Me._DataMenuHandlersSet Then
            savemenuitem = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            cancelmenuitem = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)
            RemoveHandler savemenuitem.Click, AddressOf Me.OnSaveMenuItemClicked
            RemoveHandler cancelmenuitem.Click, AddressOf Me.OnCancelMenuItemClicked
            Me._DataMenuHandlersSet = False
        End If

    End Sub

    ' Update the contents of the view
    Private Sub UpdateView()

        ' Reload the object
        _Regen = _Folio.GetRegenItem(_Regen.GetProperty(Constants.RegenFieldNameConstants.RegenID))

        ' Reload controls with data in the rebuilt dataset
        Me.LoadControls(Me.AppController.GetFieldCodeProvider().RegenListCodes, _Regen)

        ' Set menus appropriate to whether or not data has ever been saved.
        SetUnsavedLabel(_Regen.IsDirty)
        EnablePanelDataMenus(_Regen.IsDirty)

        ' Update the active regen record label
        CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.ActiveRegenLabel), Label).Text = Me.GetActiveRegenLabelText()

    End Sub

    ' Build label to display in mainform describing the active regen record
    Private Function GetActiveRegenLabelText() As String

        Dim species As String

        ' Get the species description for the active regen record
        species = Me.AppController.GetFieldCodeProvider().RegenListCodes.Item(Constants.RegenFieldNameConstants.RegenSpeciesCode).Item(_Regen.GetProperty(Constants.RegenFieldNameConstants.RegenSpeciesCode))

        ' For example, DBH 12 and species description X give "12 - X".
        Return String.Format("{0} - {1}", _Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH), species)


    End Function

#End Region

End Class
