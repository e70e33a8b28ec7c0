''' <summary>
''' Shows a plot's regen records split into a seedlings list and a saplings list, and hosts their
''' edit panels in the view's RegenEditWorkSpace. Regens with an empty or zero DBH are treated as
''' seedlings and any other DBH as saplings. RegenTypeSelected is the one path that switches the
''' highlighted button and reloads the list through LoadListView, which reads the cached
''' _RegenListData. Because of this, every method that creates, saves or deletes a regen first
''' re-reads folio.RegenList and then calls RegenTypeSelected with the type that matches the DBH.
''' Edit panels are looked up in the workspace by their regen ID, and each one has OnRegenSaved
''' attached to its SavedRegen event.
''' </summary>
Public Class PlotRegenPresenter
    Inherits PanelPresenterBase

    #Region "Fields"
    ''' <summary>
    ''' Text shown in the active regen label whenever no edit panel is current.
    ''' </summary>
    Private Const NoRegenSelected As String = "<no regen selected>"
    Private WithEvents _View As PlotRegenPanel = Nothing
    Private _PlotFolio As PlotFolio = Nothing
    ''' <summary>
    ''' Cached copy of the folio's regen list; LoadListView reads only this field, so it must be
    ''' re-read from _PlotFolio before reloading after any change.
    ''' </summary>
    Private _RegenListData As PlotRegenList
    ''' <summary>
    ''' Last type passed to RegenTypeSelected; RemoveRegen reloads this type when no edit panel
    ''' remains current.
    ''' </summary>
    Private _RegenTypeSelected As RegenType
    #End Region

    #Region "Properties"
    ''' <summary>Returns true if datafield edit controls contain unsaved data.</summary>
    ''' <value>Calls IWorkPanel.IsDirty for all open panels in RegenEditWorkSpace.</value>
    ''' <returns>True if IWorkPanel.IsDirty is True for any panel in RegenEditWorkSpace.</returns>
    ''' <remarks>Calls IWorkPanel.IsDirty for all open panels in RegenEditWorkSpace.</remarks>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            ' Stops at the first child that is an IWorkPanel and is dirty; child controls that are
            ' not IWorkPanels are skipped, and an empty workspace gives False.
            For Each ctrl As Control In _View.RegenEditWorkSpace.Controls
                If TypeOf ctrl Is IWorkPanel Then
                    If CType(ctrl, IWorkPanel).IsDirty Then
                        Return True
                    End If
                End If
            Next
            Return False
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
    ''' <summary>Constructor</summary>
    ''' <param name="id">Unique key identifying this instance.</param>
    ''' <param name="controller">Instance of application controller.</param>
    ''' <param name="view">Instance of view (control) that contains the WorkSpace to which this panel is added.</param>
    ''' <param name="folio">Instance of plot folio.</param>
    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As PlotRegenPanel, ByVal folio As PlotFolio)
        MyBase.New(id, controller, view)
        _View = view
        ' Registers the active regen label as a UI site so other parts can reach it by name;
        ' _View_PanelRemoved removes the same key.
        AppController.UISites.Add(Constants.UISiteItems.ActiveRegenLabel, view.ActiveRegenLabel)
        _PlotFolio = folio
        ' Must be set before RegenTypeSelected below, because that call fills the list from this
        ' field.
        _RegenListData = folio.RegenList
        ' The menu item uses View.PanelTitle as its text, which RemoveAsMenuItem later matches to
        ' find it again.
        AddAsMenuItem()
        RegenTypeSelected(RegenType.Seedlings)
        view.ActiveRegenLabel.Text = NoRegenSelected
    End Sub
    #End Region

    #Region "Event Handlers"
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelActivated
        MyBase.OnPanelActivated()
        _View.RegenListView.Focus()

        Dim mainStatusBar As StatusBar = CType(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
        mainStatusBar.Text = "Enter Seedlings|Saplings measurements"
        SetMainPanelTitle()
        ' With no edit panel open, the data menus, unsaved label, remove button and close button
        ' are reset, the same way as in OnRegenEditWorkspacePanelChanged for a null panel.
        If _View.RegenEditWorkSpace.CurrentPanel Is Nothing Then
            EnablePanelDataMenus(False)
            SetUnsavedLabel(False)
            _View.RemoveRegenButton.Enabled = False
            _View.CloseRegenEditPanelButton.Visible = False
        Else
            ' Shows the edit panel that was open when this panel was left, so the user returns to
            ' the same regen.
            _View.RegenEditWorkSpace.ShowInWorkspace(_View.RegenEditWorkSpace.CurrentPanel)
            _View.CloseRegenEditPanelButton.Visible = True
        End If
    End Sub

    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelDeactivated
        MyBase.OnPanelDeactivated()
        If _View.RegenEditWorkSpace.CurrentPanel IsNot Nothing Then
            ' Forwards the deactivation to the open edit panel so that it is deactivated together
            ' with this panel.
            _View.RegenEditWorkSpace.CurrentPanel.OnPanelDeactivated()
        End If
        ResetMainPanelTitle()
    End Sub

    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelRemoved
        MyBase.OnPanelRemoved()
        RemoveAsMenuItem()
        ' Clears every edit panel along with this panel, and then unregisters the label site added
        ' in the constructor.
        _View.RegenEditWorkSpace.Clear()
        AppController.UISites.Remove(Constants.UISiteItems.ActiveRegenLabel)
    End Sub

    Private Sub _View_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _View.Resize
        For Each childctrl As Control In _View.RegenEditWorkSpace.Controls
            ' Edit panels are added with DockStyle.None, so they do not follow the workspace size;
            ' their width is set by hand here and when they are created.
            childctrl.Width = _View.RegenEditWorkSpace.ClientSize.Width
        Next
    End Sub

    Public Overrides Sub SaveWork()
        'Presume that when a regen edit panel saves regen data, we want to update the regen file right away.
        'Changes to regen data must be saved or canceled without intervening navigation.
        For Each childctrl As Control In _View.RegenEditWorkSpace.Controls
            ' Saves each child that is an IWorkPanel and reports IsSaveable; other controls are
            ' ignored.
            If TypeOf childctrl Is IWorkPanel AndAlso CType(childctrl, IWorkPanel).IsSaveable Then
                CType(childctrl, IWorkPanel).SaveWork()
            End If
        Next
    End Sub

    Private Sub AddAsMenuItem()
        Dim rightMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        Dim regenMenuItem As New MenuItem
        regenMenuItem.Text = View.PanelTitle
        rightMenu.MenuItems.Add(regenMenuItem)
        ' Clicking this menu item runs OnMenuItemClicked, which brings this panel back into its
        ' workspace.
        AddHandler regenMenuItem.Click, AddressOf OnMenuItemClicked
    End Sub

    Private Sub RemoveAsMenuItem()
        Dim rightMenu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        ' Stops at the first item whose text equals the panel title, so only one item is removed
        ' even if titles repeat.
        For Each item As MenuItem In rightMenu.MenuItems
            If item.Text = View.PanelTitle Then
                rightMenu.MenuItems.Remove(item)
                Exit Sub
            End If
        Next
    End Sub

    Protected Overrides Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        View.ContainingWorkspace.ShowInWorkspace(View)
    End Sub

    ''' <summary>
    ''' Attached to each edit panel's SavedRegen event. It re-reads the list and shows the list that
    ''' matches the saved regen, e.g. a DBH of "4" gives Saplings, while "" or "0" gives Seedlings.
    ''' </summary>
    Private Sub OnRegenSaved(ByVal sender As Object, ByVal e As RegenEditPanel.SavedRegenEventArgs)
        _RegenListData = _PlotFolio.RegenList
        Dim dbh As Integer = 0
        If Not String.IsNullOrEmpty(e.Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH)) Then
            dbh = CInt(e.Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH))
        End If
        If dbh = 0 Then
            RegenTypeSelected(RegenType.Seedlings)
        Else
            RegenTypeSelected(RegenType.Saplings)
        End If
    End Sub

    Public Sub OnRegenEditWorkspacePanelChanged(ByVal sender As Object, ByVal e As PanelChangedEventArgs)
        ' A null panel means the workspace has no current edit panel, so the remove and close
        ' controls are disabled or hidden.
        If e.Panel Is Nothing Then
            _View.ActiveRegenLabel.Text = NoRegenSelected
            EnablePanelDataMenus(False)
            SetUnsavedLabel(False)
            _View.RemoveRegenButton.Enabled = False
            _View.CloseRegenEditPanelButton.Visible = False
        Else
            _View.RemoveRegenButton.Enabled = True
            _View.CloseRegenEditPanelButton.Visible = True
        End If
    End Sub
    #End Region

    #Region "Functions"
    Public Sub CloseRegenEditPanel()
        ' Requires the current workspace panel to be a RegenEditPanel.
        Dim editPanel As RegenEditPanel = CType(_View.RegenEditWorkSpace.CurrentPanel, RegenEditPanel)
        ' The question defaults to No. The panel is removed whatever the answer, so answering No
        ' drops its unsaved edits.
        If editPanel.IsSaveable AndAlso editPanel.IsDirty Then 'only ask if workpanel presents some form of saving.
            If MessageBox.Show("Save changes?", "Unsaved Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                editPanel.SaveWork()
                ' After saving, the list is re-read and switched to the type that matches the
                ' saved DBH, as in OnRegenSaved.
                _RegenListData = _PlotFolio.RegenList
                Dim dbh As Integer = 0
                If Not String.IsNullOrEmpty(editPanel.Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH)) Then
                    dbh = CInt(editPanel.Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH))
                End If
                If dbh = 0 Then
                    RegenTypeSelected(RegenType.Seedlings)
                Else
                    RegenTypeSelected(RegenType.Saplings)
                End If
            End If
        End If
        _View.RegenEditWorkSpace.Remove(editPanel)
    End Sub

    Public Sub RegenTypeSelected(ByVal selectedregen As RegenType)
        Select Case selectedregen
            Case RegenType.Seedlings
                _RegenTypeSelected = RegenType.Seedlings
                ' Toggles the highlight only if this button is not already orange: the other
                ' button takes this button's old colour and this one turns orange. The list is
                ' reloaded in either case.
                If Not _View.SeedlingsButton.BackColor = Color.Orange Then
                    'toggle button states
                    _View.SaplingsButton.BackColor = _View.SeedlingsButton.BackColor
                    _View.SeedlingsButton.BackColor = Color.Orange
                End If

                LoadListView(RegenType.Seedlings)
            Case RegenType.Saplings
                _RegenTypeSelected = RegenType.Saplings
                If Not _View.SaplingsButton.BackColor = Color.Orange Then
                    'toggle button states
                    _View.SeedlingsButton.BackColor = _View.SaplingsButton.BackColor
                    _View.SaplingsButton.BackColor = Color.Orange
                End If
                LoadListView(RegenType.Saplings)
        End Select

    End Sub

    Public Sub RegenActivated(ByVal sender As Object, ByVal e As EventArgs)
        Dim regenEditWorkSpace As WorkSpace = _View.RegenEditWorkSpace
        ' Expects the sender to be the regen ListView with at least one selected item; the item's
        ' Tag holds the PlotRegenListItem whose RegenKey finds the regen.
        Dim selectedindex As Integer = CType(sender, ListView).SelectedIndices(0)
        Dim regenItem As Regen = Nothing
        Using New StatusBusy("Retrieving regen data...", AppController)
            'If a regen edit panel exists, simply display it in workspace.
            '    else new panel for this regen
            regenItem = _PlotFolio.GetRegenItem(CType(CType(sender, ListView).Items(selectedindex).Tag, PlotRegenListItem).RegenKey)
            ' Edit panels are named by RegenID, so activating the same regen twice reuses its
            ' panel instead of creating a second one.
            If Not regenEditWorkSpace.ContainsByName(regenItem.GetProperty(Constants.RegenFieldNameConstants.RegenID)) Then
                Dim editPanel As New RegenEditPanel(AppController, _PlotFolio, regenItem)
                regenEditWorkSpace.AutoScrollPosition = New Point(0, 0)
                regenEditWorkSpace.Add(editPanel, DockStyle.None)
                ' Width is set after Add because a DockStyle.None panel keeps its own size.
                editPanel.Width = regenEditWorkSpace.ClientSize.Width
                regenEditWorkSpace.ShowInWorkspace(editPanel)
                AddHandler editPanel.SavedRegen, AddressOf OnRegenSaved
            Else
                'toggle between regen list and editpanel display
                regenEditWorkSpace.ShowInWorkspace(regenEditWorkSpace.GetPanelByName(regenItem.GetProperty(Constants.RegenFieldNameConstants.RegenID)))
            End If
        End Using
    End Sub

    Public Sub NewRegen()
        Dim regenEditWorkSpace As WorkSpace = _View.RegenEditWorkSpace
        Using New StatusBusy("Creating regen...", AppController)
            Dim regenItem As Regen = _PlotFolio.NewRegen
            ' The new regen is written to the plot file at once, then read back by its ID, so the
            ' edit panel works on the stored record.
            regenItem.Save(_PlotFolio.PlotFilePath, AppController)
            regenItem = _PlotFolio.GetRegenItem(regenItem.GetProperty(Constants.RegenFieldNameConstants.RegenID))
            _RegenListData = _PlotFolio.RegenList
            Dim editPanel As New RegenEditPanel(AppController, _PlotFolio, regenItem)
            regenEditWorkSpace.AutoScrollPosition = New Point(0, 0)
            regenEditWorkSpace.Add(editPanel, DockStyle.None)
            editPanel.Width = regenEditWorkSpace.ClientSize.Width
            regenEditWorkSpace.ShowInWorkspace(editPanel)
            AddHandler editPanel.SavedRegen, AddressOf OnRegenSaved
            ' The new regen's DBH decides which list is shown, by the same empty-or-zero rule used
            ' elsewhere.
            Dim dbh As Integer = 0
            If Not String.IsNullOrEmpty(regenItem.GetProperty(Constants.RegenFieldNameConstants.RegenDBH)) Then
                dbh = CInt(regenItem.GetProperty(Constants.RegenFieldNameConstants.RegenDBH))
            End If
            If dbh = 0 Then
                RegenTypeSelected(RegenType.Seedlings)
            Else
                RegenTypeSelected(RegenType.Saplings)
            End If
        End Using
    End Sub

    Public Sub RemoveRegen()
        Dim regenEditWorkSpace As WorkSpace = _View.RegenEditWorkSpace
        Dim currentindex As Integer = Integer.MinValue
        Dim regenkey As String = String.Empty
        Dim description As String = String.Empty
        'Deleting a regen in the regen list occurs implicitly when a regen edit panel is currently showing in workspace (ie. list view isnt shown)
        'Here we need to establish if selected regen in regen list is the one showing in the edit panel
        '  In this case regen IDs will match.
        If _View.RegenListView.SelectedIndices.Count > 0 Then
            ' When a list item is selected, it names the regen to delete. Otherwise the current
            ' edit panel's regen is used, and the label text serves as its description; if neither
            ' exists, nothing happens.
            currentindex = _View.RegenListView.SelectedIndices(0)
            regenkey = CType(_View.RegenListView.Items(currentindex).Tag, PlotRegenListItem).RegenKey
            description = CType(_View.RegenListView.Items(currentindex).Tag, PlotRegenListItem).Description
        Else
            If regenEditWorkSpace.CurrentPanel Is Nothing Then Exit Sub
            regenkey = CType(regenEditWorkSpace.CurrentPanel, RegenEditPanel).Regen.GetProperty(Constants.RegenFieldNameConstants.RegenID)
            description = _View.ActiveRegenLabel.Text
        End If

        Using New StatusBusy("Deleting regen...", AppController)
            If MessageBox.Show(String.Format("Delete regen {0}?", description), "Delete Regen", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' The regen is read by its key, and its edit panel, if open, is closed first.
                Dim regenItem As Regen = _PlotFolio.GetRegenItem(regenkey)
                ' If the regen has an open edit panel, it is removed and its SavedRegen handler is
                ' detached.
                If regenEditWorkSpace.ContainsByName(regenkey) Then
                    Dim editPanel As RegenEditPanel = CType(regenEditWorkSpace.GetPanelByName(regenkey), RegenEditPanel)
                    regenEditWorkSpace.Remove(editPanel)
                    RemoveHandler editPanel.SavedRegen, AddressOf OnRegenSaved
                End If
                regenItem.Remove()
                ' Remove is followed by Save with the plot file path, so the deletion is written
                ' to the file in the same way that NewRegen writes a new regen.
                regenItem.Save(_PlotFolio.PlotFilePath, AppController)
                _RegenListData = _PlotFolio.RegenList
                ' After the deletion, the list follows the edit panel that is now current; if no
                ' panel is current, the type shown before is reloaded.
                If Not regenEditWorkSpace.CurrentPanel Is Nothing Then
                    Dim dbhstr As String = CType(regenEditWorkSpace.CurrentPanel, RegenEditPanel).Regen.GetProperty(Constants.RegenFieldNameConstants.RegenDBH)
                    Dim dbh As Integer = 0
                    If Not String.IsNullOrEmpty(dbhstr) Then
                        dbh = CInt(dbhstr)
                    End If
                    If dbh = 0 Then
                        RegenTypeSelected(RegenType.Seedlings)
                    Else
                        RegenTypeSelected(RegenType.Saplings)
                    End If
                Else
                    RegenTypeSelected(_RegenTypeSelected)
                End If
            End If
        End Using
    End Sub

    Public Sub LoadListView(ByVal typeofregen As RegenType)
        Dim maxwidth As Integer = 0
        Dim multiplier As Integer = 1
        Dim match As Boolean = False

        _View.RegenListView.Items.Clear()
        ' Each item is matched by its DBH: empty or 0 goes to Seedlings and greater than 0 to
        ' Saplings, so a negative DBH appears in neither list. Because match is reset at the end
        ' of each pass, one item's result never carries over to the next.
        For Each item As PlotRegenListItem In _RegenListData
            Dim dbh As Integer = 0
            If Not String.IsNullOrEmpty(item.DBH) Then
                dbh = CInt(item.DBH)
            End If
            Select Case typeofregen
                Case RegenType.Seedlings
                    If dbh = 0 Then match = True
                Case RegenType.Saplings
                    If dbh > 0 Then match = True
            End Select

            If match Then
                Dim listitem As New ListViewItem(item.RegenKey)
                Dim description As String = item.Description
                listitem.SubItems.Add(description)
                ' The Tag keeps the PlotRegenListItem so that RegenActivated and RemoveRegen can
                ' read its RegenKey and Description.
                listitem.Tag = item 'pass the data item along with the listview item so we can find the associated regen file by its filename.
                If description.Length > maxwidth Then
                    maxwidth = description.Length
                End If
                _View.RegenListView.Items.Add(listitem)
            End If
            match = False
        Next


        If Screen.PrimaryScreen.Bounds.Width = 480 Then
            multiplier = 2
        End If
        ' The column width scales with the longest description, e.g. 12 characters gives 12*7 =
        ' 84, or 168 when the primary screen is 480 wide.
        _View.DiameterColumnHeader.Width = maxwidth * 7 * multiplier
    End Sub
    #End Region
End Class
