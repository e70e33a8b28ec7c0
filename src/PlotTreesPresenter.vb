#Region "Imports stataments"

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

#End Region

''' <summary>
''' Presenter for the plot trees panel: keeps the period combo box, the tree list view and the tree
''' edit workspace in step with the folio's tree list.
''' </summary>
Public Class PlotTreesPresenter
    Inherits PanelPresenterBase

#Region "Fields"

    ' Constants
    Private Const NoTreeSelected As String = "<no tree selected>"

    ' Form elements
    Private WithEvents _View As PlotTreesPanel = Nothing

    ' Object variables
    Private _PlotFolio As PlotFolio = Nothing
    Private _TreeList As PlotTrees
    Private _PeriodGroupList As ArrayList = Nothing

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            ' Dirty when any IWorkPanel in the tree edit workspace is dirty; other controls in the
            ' workspace are skipped.
            Dim c As Control

            For Each c In _View.TreeEditWorkSpace.Controls
                If TypeOf (c) Is IWorkPanel Then
                    If DirectCast(c, IWorkPanel).IsDirty Then
                        Return True
                    End If
                End If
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

#Region "Constructor"

    Public Sub New(ByVal id As String, _
                   ByVal controller As ApplicationController, _
                   ByVal view As PlotTreesPanel, _
                   ByVal folio As PlotFolio)

        MyBase.New(id, controller, view)

        _View = view

        ' Need to add label to AppController UISites collection
        Me.AppController.UISites.Add(Constants.UISiteItems.ActiveTreeLabel, view.ActiveTreeLabel)
        _PlotFolio = folio
        _TreeList = folio.TreeList
        Me.AddAsMenuItem()
        ' Order matters: period groups are built from _TreeList, the combo box needs
        ' _PeriodGroupList, and the list view filters on the combo box's selected value.
        Me.GenerateTreePeriodGroups()
        Me.LoadPeriodComboBox()
        Me.LoadListView()

        view.ActiveTreeLabel.Text = NoTreeSelected

    End Sub

#End Region

    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelActivated
        Dim statusbar As StatusBar

        MyBase.OnPanelActivated()

        _View.TreeListView.Focus()

        statusbar = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
        statusbar.Text = "Enter tree measurements"

        ' Set the Panel title on mainform
        SetMainPanelTitle()

        ' With no open tree panel, the data menus and the remove button stay off; otherwise the
        ' current panel is shown again so it receives activation.
        If _View.TreeEditWorkSpace.CurrentPanel Is Nothing Then
            EnablePanelDataMenus(False)
            SetUnsavedLabel(False)
            _View.RemoveTreeButton.Enabled = False
            _View.CloseTreeEditPanelButton.Visible = False
        Else

            ' Makes sure that this is not the first time the panel view has been activated and there
            ' some tree address data there.
            _View.TreeEditWorkSpace.ShowInWorkspace(_View.TreeEditWorkSpace.CurrentPanel)
            _View.CloseTreeEditPanelButton.Visible = True

        End If

    End Sub

    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelDeactivated

        ' Raise the PanelDeactivated event
        MyBase.OnPanelDeactivated()

        ' Deactivation is passed on to the open child panel as well.
        If Not _View.TreeEditWorkSpace.CurrentPanel Is Nothing Then
            _View.TreeEditWorkSpace.CurrentPanel.OnPanelDeactivated()
        End If

        Me.ResetMainPanelTitle()

    End Sub

    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles _View.PanelRemoved

        ' Undoes the menu item and the ActiveTreeLabel UI site added in the constructor.
        MyBase.OnPanelRemoved()
        Me.RemoveAsMenuItem()
        _View.TreeEditWorkSpace.Clear()
        Me.AppController.UISites.Remove(Constants.UISiteItems.ActiveTreeLabel)

    End Sub

    Private Sub _View_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _View.Resize

        Dim c As Control

        For Each c In _View.TreeEditWorkSpace.Controls
            ' Child panels use DockStyle.None, so their width is set by hand to follow the
            ' workspace.
            c.Width = _View.TreeEditWorkSpace.ClientSize.Width
        Next

    End Sub

    Public Overrides Sub SaveWork()

        Dim c As Control

        ' Saves every saveable child panel, whether or not it is dirty.
        For Each c In _View.TreeEditWorkSpace.Controls
            If TypeOf (c) Is IWorkPanel Then
                If DirectCast(c, IWorkPanel).IsSaveable Then
                    DirectCast(c, IWorkPanel).SaveWork()
                End If
            End If
        Next

    End Sub

    ' Add menu item to right page menu
    Private Sub AddAsMenuItem()

        Dim rightmenu As MenuItem
        Dim treesmenuitem As MenuItem

        ' RemoveAsMenuItem finds this item by its text, so PanelTitle must not change while the
        ' panel is open.
        rightmenu = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        treesmenuitem = New MenuItem
        treesmenuitem.Text = View.PanelTitle
        rightmenu.MenuItems.Add(treesmenuitem)
        AddHandler treesmenuitem.Click, AddressOf Me.OnMenuItemClicked

    End Sub

    Private Sub RemoveAsMenuItem()

        Dim rightmenu As MenuItem
        Dim smenuitem As MenuItem

        rightmenu = CType(Me.AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
        ' Exit For must stay right after Remove, because the collection changes under the
        ' enumerator.
        For Each smenuitem In rightmenu.MenuItems
            If smenuitem.Text = View.PanelTitle Then
                rightmenu.MenuItems.Remove(smenuitem)
                Exit For
            End If
        Next

    End Sub

    Protected Overrides Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        MyBase.OnMenuItemClicked(sender, e)
        View.ContainingWorkspace.ShowInWorkspace(View)

    End Sub

    ' An added or modified tree has been saved
    Private Sub OnTreeSaved(ByVal sender As Object, ByVal e As TreeEditPanel.SavedTreeEventArgs)

        Using sb As New StatusBusy("Saving tree data...", AppController)

            ' Refresh the in-memory tree item list 
            _TreeList = _PlotFolio.TreeList

            ' Regenerate the list of unique time periods. If no tree is there yet
            ' for a given period, then the period is excluded from the list.
            Me.GenerateTreePeriodGroups()

            ' Reload the combo box of time periods
            Me.LoadPeriodComboBox()

            ' Reload the list view of trees
            Me.LoadListView()

        End Using

    End Sub

    ' Editable panel in the work space has been changed
    Public Sub OnTreeEditWorkspacePanelChanged(ByVal sender As Object, ByVal e As PanelChangedEventArgs)

        If e.Panel Is Nothing Then
            _View.ActiveTreeLabel.Text = NoTreeSelected
            EnablePanelDataMenus(False)
            SetUnsavedLabel(False)
            _View.RemoveTreeButton.Enabled = False
            _View.CloseTreeEditPanelButton.Visible = False
        Else
            _View.RemoveTreeButton.Enabled = True
            _View.CloseTreeEditPanelButton.Visible = True
        End If

    End Sub

    ' User chooses new tree period from combo box view
    Public Sub PeriodSelected(ByVal sender As Object, ByVal e As EventArgs)

        ' Load the view's list box control with tree items that match the newly selected time period.
        Me.LoadListView()

    End Sub

    ' User wants to close a tree editing panel
    Public Sub CloseTreeEditPanel()

        ' CurrentPanel must not be Nothing here. The panel is removed on every path, so answering
        ' No drops its unsaved edits.
        If _View.TreeEditWorkSpace.CurrentPanel.IsSaveable Then
            If _View.TreeEditWorkSpace.CurrentPanel.IsDirty Then
                Using sb As New StatusBusy("Saving tree data...", AppController)
                    ' Button2 makes No the default answer.
                    If MessageBox.Show("Save changes?", _
                                       "Unsaved Changes", _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Warning, _
                                       MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _View.TreeEditWorkSpace.CurrentPanel.SaveWork()

                        ' Refresh the in-memory tree item list 
                        _TreeList = _PlotFolio.TreeList

                        ' Regenerate the list of unique time periods
                        Me.GenerateTreePeriodGroups()

                        ' Reload the combo box of time periods
                        Me.LoadPeriodComboBox()

                        ' Reload the list view of trees
                        Me.LoadListView()

                    End If
                End Using
            End If
        End If


        ' Remove from workspace
        _View.TreeEditWorkSpace.Remove(_View.TreeEditWorkSpace.CurrentPanel)

    End Sub

    ' User double-clicks on a tree item in the editing list
    Public Sub TreeActivated(ByVal sender As Object, ByVal e As EventArgs)

        Dim workspace As WorkSpace
        Dim index As Integer
        Dim tree As Tree

        ' Get the workspace
        workspace = _View.TreeEditWorkSpace

        ' Get the index of selected tree
        index = CType(sender, ListView).SelectedIndices(0)

        ' Get the tree object
        tree = Nothing

        ' Retrieve tree data from file
        Using sb As New StatusBusy("Retrieving tree data...", AppController)
            ' Needs at least one selected item in the sending ListView. The tree's GUID names its
            ' edit panel, so activating an open tree only brings its panel forward.
            tree = _PlotFolio.GetTree(CType(CType(sender, ListView).Items(index).Tag, PlotTreesItem).TreeKey)

            ' Check to see if tree edit panel already exists
            If Not workspace.ContainsByName(tree.GetProperty(Constants.TreeFieldNameConstants.TreeID)) Then

                ' Create a new child panel form
                Dim ttep As New TreeEditPanel(AppController, _PlotFolio, tree)    ' Presenter and view both instantiated

                ' Add the new form item to the list of tabbed workspace pages
                workspace.AutoScrollPosition = New Point(0, 0)
                workspace.Add(ttep, DockStyle.None)
                ' Width is set after Add to match the workspace client area.
                ttep.Width = workspace.ClientSize.Width
                workspace.ShowInWorkspace(ttep)

                ' Register the SavedTree event handler
                AddHandler ttep.SavedTree, AddressOf OnTreeSaved

            Else

                ' Panel already exists within the workspace.  Get it by name
                ' and then set it to be the current panel if required.
                workspace.ShowInWorkspace(workspace.GetPanelByName(tree.GetProperty(Constants.TreeFieldNameConstants.TreeID)))

            End If

        End Using

    End Sub

    ' Create a new tree object and display for editing
    Public Sub NewTree()

        Dim newtree As Tree
        Dim workspace As WorkSpace

        ' Get WorkSpace
        workspace = _View.TreeEditWorkSpace

        ' Create new item.  Save it to file without GUID property value.
        ' Then reload so that it has a valid GUID.  Save again.
        Using sb As New StatusBusy("Creating tree...", AppController)
            newtree = _PlotFolio.NewTree()
            newtree.Save(_PlotFolio.PlotFilePath, AppController)

            ' Now reload
            newtree = _PlotFolio.GetTree(newtree.GetProperty(Constants.TreeFieldNameConstants.TreeID))

            ' Refresh the in-memory tree item list 
            _TreeList = _PlotFolio.TreeList

            ' Create new presenter and tree edit panel
            Dim ttep As New TreeEditPanel(AppController, _PlotFolio, newtree)    ' Presenter and view both instantiated

            ' Add the new tree edit panel to the list of tabbed workspace pages
            workspace.AutoScrollPosition = New Point(0, 0)
            workspace.Add(ttep, DockStyle.None)
            ttep.Width = workspace.ClientSize.Width
            ' If ShowInWorkspace makes this panel current, the combo box reload below selects the
            ' new tree's MEAS period instead of the latest period.
            workspace.ShowInWorkspace(ttep)

            ' Register the SavedTree event handler
            AddHandler ttep.SavedTree, AddressOf OnTreeSaved

            ' Regenerate the list of unique time periods
            Me.GenerateTreePeriodGroups()

            ' Reload the combo box of time periods
            Me.LoadPeriodComboBox()

            ' Reload the list view of trees
            Me.LoadListView()

        End Using

    End Sub

    ' Remove a tree
    Public Sub RemoveTree()

        Dim tep As TreeEditPanel
        Dim workspace As WorkSpace
        Dim index As Integer
        Dim treekey As String
        Dim treedesc As String

        ' Get WorkSpace
        workspace = _View.TreeEditWorkSpace

        ' Get the index of selected tree
        index = Integer.MinValue
        treekey = String.Empty
        treedesc = String.Empty
        ' A selection in the list view takes precedence over the open edit panel.
        If _View.TreeListView.SelectedIndices.Count > 0 Then
            index = _View.TreeListView.SelectedIndices(0)
            treekey = CType(_View.TreeListView.Items(index).Tag, PlotTreesItem).TreeKey
            treedesc = CType(_View.TreeListView.Items(index).Tag, PlotTreesItem).ListDescription
        ElseIf Not workspace.CurrentPanel Is Nothing Then
            treekey = CType(workspace.CurrentPanel, TreeEditPanel).Tree.GetProperty(Constants.TreeFieldNameConstants.TreeID)
            ' Drops "Tree " (five characters) from the active tree label; the label must be at
            ' least five characters long or String.Remove throws.
            treedesc = _View.ActiveTreeLabel.Text.Remove(0, 5)
        Else
            Exit Sub
        End If

        Using sb As New StatusBusy("Deleting tree...", AppController)

            ' Get confirmation
            If MessageBox.Show(String.Format("Delete tree {0}?", treedesc), _
                               "Delete Tree", _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Warning, _
                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                ' Read the tree by its key, and close its editing panel if one is open
                Dim tree As Tree = _PlotFolio.GetTree(treekey)
                If workspace.ContainsByName(treekey) Then
                    tep = CType(workspace.GetPanelByName(treekey), TreeEditPanel)
                    workspace.Remove(tep)
                    ' Detached so the closed panel no longer triggers a reload of this list.
                    RemoveHandler tep.SavedTree, AddressOf Me.OnTreeSaved
                End If

                ' Set Removed property and save the file
                tree.Remove()
                ' Saving a removed tree deletes its line from the file, then the list is read
                ' again from the folio.
                tree.Save(_PlotFolio.PlotFilePath, AppController)

                ' Refresh the in-memory tree item list 
                _TreeList = _PlotFolio.TreeList

                ' Regenerate the list of unique time periods
                Me.GenerateTreePeriodGroups()

                ' Reload the combo box of time periods
                Me.LoadPeriodComboBox()

                ' Reload the list view of trees
                Me.LoadListView()
            End If

        End Using

    End Sub

    ' Load the tree list in the view
    Public Sub LoadListView()

        Dim tpi As PlotTreesItem
        Dim li As ListViewItem

        ' With no period selected, SelectedValue is Nothing, Equals matches nothing and the list
        ' view stays empty.
        _View.TreeListView.BeginUpdate()

        ' Clear previous items from the list view
        _View.TreeListView.Items.Clear()

        ' Add new items into the list view based on selected period
        For Each tpi In _TreeList

            ' Only reload the items in the list view if the selected period
            ' combo box value equals the the current tree item.
            If tpi.TreePeriod.Equals(_View.PeriodComboBox.SelectedValue) Then

                ' Add the item to the view's tree item list
                li = New ListViewItem(tpi.TreeKey)
                ' The first column shows the description instead of the key; the key is still
                ' reachable through the Tag.
                li.SubItems(0).Text = tpi.ListDescription
                li.Tag = tpi
                _View.TreeListView.Items.Add(li)

            End If

        Next

        _View.TreeListView.EndUpdate()

    End Sub

    ' Load the combo box
    Public Sub LoadPeriodComboBox()

        ' Clear the list view items
        _View.PeriodComboBox.DataSource = Nothing
        ' DataSource is cleared first, because Items cannot be changed while the combo box is
        ' bound.
        _View.PeriodComboBox.Items.Clear()

        ' Add new period items to the combo box
        If _PeriodGroupList.Count > 0 Then
            _View.PeriodComboBox.DataSource = _PeriodGroupList
            ' Entries are KeyValuePair items, so binding uses their Key and Value.
            _View.PeriodComboBox.ValueMember = "Key"
            _View.PeriodComboBox.DisplayMember = "Value"
            ' With no open tree panel the last, highest sorting period is selected; otherwise the
            ' open tree's MEAS value.
            If _View.TreeEditWorkSpace.CurrentPanel Is Nothing Then
                _View.PeriodComboBox.SelectedIndex = _PeriodGroupList.Count - 1
            Else
                _View.PeriodComboBox.SelectedValue = _
                           CType(_View.TreeEditWorkSpace.CurrentPanel, TreeEditPanel).Tree.GetProperty(Constants.TreeFieldNameConstants.TreePeriod)
            End If
        End If

    End Sub

    ' Builds a SortedList collection containing the available period group categories
    ' with unique tree item periods.
    Private Sub GenerateTreePeriodGroups()

        Dim sortedperiods As SortedList(Of String, String)
        Dim treeitem As PlotTreesItem

        ' Periods are sorted as strings, so "9" sorts after "10". For example, "2015", "2010",
        ' "2015" become ("2010","2010") and ("2015","2015").
        sortedperiods = New SortedList(Of String, String)
        For Each treeitem In _TreeList
            If Not sortedperiods.ContainsKey(treeitem.TreePeriod) Then
                sortedperiods.Add(treeitem.TreePeriod, treeitem.TreePeriod)
            End If
        Next
        _PeriodGroupList = New ArrayList
        ' The ArrayList holds KeyValuePair entries for data binding; an empty tree list gives an
        ' empty list.
        _PeriodGroupList.AddRange(sortedperiods)

    End Sub

End Class
