''' <summary>
''' Tests the Trees page on plot P30, which the constructor opens fresh for every test. The plot
''' holds tree 1 in 2005 and in 2010, and tree 2 in 2010. Trees are opened by activating a list
''' entry. Results are read from the list's texts, the active label, the edit work space's current
''' panel and the tree's one line in the working copy. Dispose closes the plot after each test.
''' </summary>
Public Class TreeTests
    Implements IDisposable

    Private Const Plot As String = "P30"
    Private ReadOnly _Trees As PlotTreesPanel

    Public Sub New()
        CloseAnyPlot()
        OpenPlot(Plot, Header, PlotLine, "2,{T-1},1,2005,DF,20,80,,0", "2,{T-2},1,2010,DF,22,85,,1", "2,{T-3},2,2010,WH,14,60,,1")
        Click("Trees")
        _Trees = CType(Controller.GetWorkpanelByName("PlotTreesPanel"), PlotTreesPanel)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAnyPlot()
    End Sub

    Private ReadOnly Property Listed() As String()
        Get
            Return _Trees.TreeListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
        End Get
    End Property

    Private Function OpenTree(ByVal index As Integer) As TreeEditPanel
        Activate(_Trees.TreeListView, index)
        Return CType(_Trees.TreeEditWorkSpace.CurrentPanel, TreeEditPanel)
    End Function

    Private Function TreeLine(ByVal guid As String) As String
        ' Single throws when the GUID has no line or more than one, so a lost or doubled write
        ' fails the test.
        Return File.ReadAllLines(WorkCopy(Plot)).Single(Function(l) l.StartsWith("2," & guid & ","))
    End Function

    <Fact>
    Public Sub ThePeriodComboFiltersTheListAndChoosingATreeOpensIt()
        ' The combo starts at the latest period, 2010. The list shows "number - period" for that
        ' period only, so the 2005 tree appears only after switching.
        Assert.Equal("2010", CStr(_Trees.PeriodComboBox.SelectedValue))
        Assert.Equal({"1 - 2010", "2 - 2010"}, Listed)
        _Trees.PeriodComboBox.SelectedValue = "2005"
        Assert.Equal({"1 - 2005"}, Listed)
        OpenTree(0)
        Assert.Equal("Tree 1 - 2005", _Trees.ActiveTreeLabel.Text)
    End Sub

    <Fact>
    Public Sub SaveWritesTheTreeAndRefreshesTheListAndCancelDropsTheEdit()
        Dim tree = OpenTree(1)
        FindControl(tree, "TREE").Text = "5"
        Assert.True(MainPanel.UnsavedLabel.Visible)
        Click("Save")
        ' Renumbering {T-3} to 5 rewrites only its tree-number field, and the list shows the new
        ' number.
        Assert.Equal("2,{T-3},5,2010,WH,14,60,,1", TreeLine("{T-3}"))
        Assert.Equal({"1 - 2010", "5 - 2010"}, Listed)
        Assert.False(MainPanel.UnsavedLabel.Visible)

        Dim dbh = FindControl(tree, "DBH")
        dbh.Text = "99"
        ' Yes to Cancel's prompt brings back the saved DBH 14 without touching the file.
        Answering("Yes", Sub() Click("Cancel"))
        Assert.Equal("14", dbh.Text)
        Assert.Equal("2,{T-3},5,2010,WH,14,60,,1", TreeLine("{T-3}"))
    End Sub

    <Fact>
    Public Sub FocusingTaperShowsTheCalculatedTaperDiameter()
        Dim tree = OpenTree(0)
        Raise(FindControl(tree, "TAPER"), "OnGotFocus", EventArgs.Empty)
        ' Index 0 in 2010 is {T-2} with DBH 22. The expected text computes 22 × 0.1 × 0.8 as a
        ' Single, so it formats the same way as the status bar.
        Assert.Equal("Calculated Taper Diameter is " & CSng(22 * 0.1 * 0.8).ToString(), StatusText)
    End Sub

    <Fact>
    Public Sub AddingATreeWritesTheNextPlaceholderNumberInTheCurrentPeriod()
        _Trees.AddTreeButton.PerformClick()
        Dim tree = CType(_Trees.TreeEditWorkSpace.CurrentPanel, TreeEditPanel)
        ' With trees 1 and 2 in 2010, the new tree gets placeholder <3>, and it is already written
        ' with the current period.
        Assert.Equal("<3>", tree.Tree.GetProperty("TREE"))
        Assert.StartsWith("2," & tree.Tree.GetProperty("GUID") & ",<3>,2010,", TreeLine(tree.Tree.GetProperty("GUID")))
        Assert.Equal("Tree <3> - 2010", _Trees.ActiveTreeLabel.Text)
    End Sub

    <Fact>
    Public Sub RemovingTheOpenTreeNamesItAndDeletesIt()
        _Trees.AddTreeButton.PerformClick()
        Dim guid = CType(_Trees.TreeEditWorkSpace.CurrentPanel, TreeEditPanel).Tree.GetProperty("GUID")
        ' Nothing is selected in the list, so Remove acts on the open tree, and the list goes back
        ' to the two original trees.
        Assert.Empty(_Trees.TreeListView.SelectedIndices)
        Dim seen = Answering("Yes", Sub() _Trees.RemoveTreeButton.PerformClick())
        Assert.Equal({"Delete Tree: Delete tree <3> - 2010?"}, seen)
        Assert.DoesNotContain(File.ReadAllLines(WorkCopy(Plot)), Function(l) l.Contains(guid))
        Assert.Equal({"1 - 2010", "2 - 2010"}, Listed)
    End Sub

    <Fact>
    Public Sub RemovingATreeChosenOnlyInTheListDeletesItAndKeepsTheOpenTree()
        ' The list selection, not the open tree, decides what is removed: {T-3} goes and the open
        ' editor stays current.
        Dim opened = OpenTree(0)
        _Trees.TreeListView.SelectedIndices.Clear()
        _Trees.TreeListView.Items(1).Selected = True
        Dim seen = Answering("Yes", Sub() _Trees.RemoveTreeButton.PerformClick())
        Assert.Equal({"Delete Tree: Delete tree 2 - 2010?"}, seen)
        Assert.DoesNotContain(File.ReadAllLines(WorkCopy(Plot)), Function(l) l.Contains("{T-3}"))
        Assert.Equal({"1 - 2010"}, Listed)
        Assert.Same(opened, _Trees.TreeEditWorkSpace.CurrentPanel)
    End Sub

    <Fact>
    Public Sub ClosingATreeShowsTheTreeShownBeforeIt()
        ' Editors shown in turn are {T-2}, {T-3}, the new tree, then {T-2} again; closing the last
        ' one brings back the new tree.
        OpenTree(0)
        OpenTree(1)
        _Trees.AddTreeButton.PerformClick()
        Dim added = _Trees.TreeEditWorkSpace.CurrentPanel
        OpenTree(0)
        _Trees.CloseTreeEditPanelButton.PerformClick()
        Assert.Same(added, _Trees.TreeEditWorkSpace.CurrentPanel)
        Assert.Equal("Tree <3> - 2010", _Trees.ActiveTreeLabel.Text)
    End Sub

    <Fact>
    Public Sub ClosingAChangedTreeAsksToSaveAndYesSaves()
        Dim tree = OpenTree(0)
        FindControl(tree, "DBH").Text = "23"
        ' Closing an edited tree asks "Save changes?". Yes writes DBH 23 and leaves no editor
        ' open.
        Dim seen = Answering("Yes", Sub() _Trees.CloseTreeEditPanelButton.PerformClick())
        Assert.Equal({"Unsaved Changes: Save changes?"}, seen)
        Assert.Equal("2,{T-2},1,2010,DF,23,85,,1", TreeLine("{T-2}"))
        Assert.Null(_Trees.TreeEditWorkSpace.CurrentPanel)
    End Sub

End Class
