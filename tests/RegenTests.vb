''' <summary>
''' Tests the Regeneration page on plot P40, which the constructor opens fresh for every test. The
''' plot has three regen lines whose last field, the DBH, is 0 for {R-1}, 2 for {R-2} and blank for
''' {R-3}. The panel is fetched once by name. Listed reads the list view's texts and Lines reads the
''' working copy. Dispose closes the plot afterwards.
''' </summary>
Public Class RegenTests
    Implements IDisposable

    Private Const Plot As String = "P40"
    Private ReadOnly _Regen As PlotRegenPanel

    Public Sub New()
        CloseAnyPlot()
        OpenPlot(Plot, Header, PlotLine, "3,{R-1},DF,0", "3,{R-2},WH,2", "3,{R-3},RC,")
        Click("Regeneration")
        _Regen = CType(Controller.GetWorkpanelByName("PlotRegenPanel"), PlotRegenPanel)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAnyPlot()
    End Sub

    Private ReadOnly Property Listed() As String()
        Get
            Return _Regen.RegenListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
        End Get
    End Property

    Private ReadOnly Property Lines() As String()
        Get
            Return File.ReadAllLines(WorkCopy(Plot))
        End Get
    End Property

    <Fact>
    Public Sub SeedlingsAndSaplingsListTheRegenByDbhAndChoosingOneOpensIt()
        ' Seedlings lists {R-1} (DBH 0) and {R-3} (blank DBH), and Saplings lists {R-2} (DBH 2),
        ' so a blank DBH falls with the seedlings.
        _Regen.SeedlingsButton.PerformClick()
        Assert.Equal({"{R-1}", "{R-3}"}, Listed)
        _Regen.SaplingsButton.PerformClick()
        Assert.Equal({"{R-2}"}, Listed)
        Activate(_Regen.RegenListView, 0)
        Assert.Equal("2 - Western hemlock", _Regen.ActiveRegenLabel.Text)
        _Regen.CloseRegenEditPanelButton.PerformClick()
        Assert.Null(_Regen.RegenEditWorkSpace.CurrentPanel)
        Assert.Equal("<no regen selected>", _Regen.ActiveRegenLabel.Text)
    End Sub

    <Fact>
    Public Sub SaveWritesTheRegenAndShowsTheListItNowBelongsTo()
        _Regen.SeedlingsButton.PerformClick()
        Activate(_Regen.RegenListView, 0)
        ' With DBH 3, {R-1} moves to the saplings, and after Save the panel shows that list beside
        ' {R-2}.
        CType(FindControl(_Regen.RegenEditWorkSpace, "DBH"), ComboBox).SelectedValue = "3"
        Click("Save")
        Assert.Contains("3,{R-1},DF,3", Lines)
        Assert.Equal({"{R-1}", "{R-2}"}, Listed)
    End Sub

    <Fact>
    Public Sub AddWritesANewRegenWithTheFirstCodesAndRemoveDeletesIt()
        _Regen.AddRegenButton.PerformClick()
        ' Add writes the first codes at once, DF and 0, under a new GUID. The open regen's label
        ' then reads "0 - Douglas-fir".
        Dim guid = CType(_Regen.RegenEditWorkSpace.CurrentPanel, RegenEditPanel).Regen.GetProperty("GUID")
        Assert.Contains("3," & guid & ",DF,0", Lines)
        Assert.Contains(guid, Listed)
        ' With no list selection, Remove acts on the open regen.
        _Regen.RegenListView.SelectedIndices.Clear()
        Dim seen = Answering("Yes", Sub() _Regen.RemoveRegenButton.PerformClick())
        Assert.Equal({"Delete Regen: Delete regen 0 - Douglas-fir?"}, seen)
        Assert.DoesNotContain(Lines, Function(l) l.Contains(guid))
        Assert.DoesNotContain(guid, Listed)
    End Sub

    <Fact>
    Public Sub RemovingARegenChosenOnlyInTheListDeletesIt()
        _Regen.SeedlingsButton.PerformClick()
        Activate(_Regen.RegenListView, 0)
        ' The list selection, {R-3}, is removed rather than the open {R-1}. Its blank DBH leaves
        ' nothing before the dash in the prompt.
        _Regen.RegenListView.SelectedIndices.Clear()
        _Regen.RegenListView.Items(1).Selected = True
        Dim seen = Answering("Yes", Sub() _Regen.RemoveRegenButton.PerformClick())
        Assert.Equal({"Delete Regen: Delete regen -Western redcedar?"}, seen)
        Assert.DoesNotContain(Lines, Function(l) l.Contains("{R-3}"))
        Assert.Equal({"{R-1}"}, Listed)
    End Sub

End Class
