''' <summary>
''' Drives the open plot's main panel through the Harness as a user would. Each test first closes
''' any plot left open, writes a plot file, chooses it in the plot list and switches pages from the
''' right menu. Edits are made by setting a named control's Text. Results are read back from the
''' working copy under In Work or from the Finished folder. Message boxes are answered through
''' Answering, and its "caption: text" strings are compared.
''' </summary>
Public Class PlotPageTests
    Implements IDisposable

    ''' <summary>
    ''' Most tests reopen this plot, and WritePlot first deletes its working and finished copies, so
    ''' no test sees another test's saved edits.
    ''' </summary>
    Private Const Plot As String = "P20"

    ''' <summary>
    ''' xUnit disposes the class after each test, so the shell is back at the plot list even when an
    ''' assertion fails midway.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAnyPlot()
    End Sub

    ''' <summary>
    ''' The header's plot number 12, not the file name P20, is what the title "Plot 12:" shows. One
    ''' tree line and one regen line are added so that every page has data.
    ''' </summary>
    Private Function OpenPage(ByVal page As String) As PlotMainPanel
        CloseAnyPlot()
        Dim panel = OpenPlot(Plot, Header, PlotLine, "2,{T-1},1,2010,DF,22,85,,1", "3,{R-1},DF,0")
        Click(page)
        Return panel
    End Function

    <Theory>
    <InlineData("Plot", "REMARKS", "Windthrow", 0, "0,{H},12,6/15/2010,1,Windthrow,2.0")>
    <InlineData("Plot Measurements", "NOTES", "Old road", 1, "1,{P},35,180,2,Old road")>
    Public Sub SaveWritesThePageAndCancelBringsTheStoredValueBack(ByVal page As String, ByVal field As String, ByVal value As String, ByVal line As Integer, ByVal saved As String)
        Dim panel = OpenPage(page)
        Dim ctrl = FindControl(panel, field)
        ctrl.Text = value
        ' Setting Text alone marks the plot unsaved, before anything is written.
        Assert.True(panel.UnsavedLabel.Visible)
        Click("Save")
        Assert.Equal(saved, File.ReadAllLines(WorkCopy(Plot))(line))
        Assert.False(panel.UnsavedLabel.Visible)

        ' This is captured after the save so the final Close can show that Cancel's reversion and
        ' the close wrote nothing more.
        Dim stored = File.ReadAllText(WorkCopy(Plot))
        ctrl.Text = "Dropped"
        ' Cancel asks for confirmation. Yes brings back the saved value, such as "Windthrow", not
        ' the last typed "Dropped".
        Answering("Yes", Sub() Click("Cancel"))
        Assert.Equal(value, ctrl.Text)
        Assert.False(panel.UnsavedLabel.Visible)
        Click("Close Plot")
        Assert.Equal(stored, File.ReadAllText(WorkCopy(Plot)))
    End Sub

    <Fact>
    Public Sub ABrokenPlotFileShowsTheProviderMessageAndTheNextPlotStillOpens()
        CloseAnyPlot()
        ' The third line's record type is "X", not a number, so the provider fails while the plot
        ' opens.
        WritePlot("P21", Header, PlotLine, "X,{T-1},1,2010,DF,22,85,,1")
        Dim seen = Answering("OK", Sub() ChoosePlot("P21"))
        ' The failure reaches the user as one OK box captioned with the provider's name, and no
        ' main panel is left registered.
        Assert.Equal({"Plot Data Provider: Invalid record type on data line"}, seen)
        Assert.False(Controller.Workpanels.ContainsKey("PlotMainPanel"))

        ' The same shell then opens a sound file, which shows the failure left nothing half-open.
        Dim panel = OpenPlot(Plot, Header, PlotLine)
        Assert.StartsWith("Plot 12:", panel.PanelTitleLabel.Text)
    End Sub

    <Fact>
    Public Sub TheRightMenuSwitchesPages()
        Dim panel = OpenPage("Plot")
        Dim pages = {"Plot", "Plot Measurements", "Trees", "Regeneration", "Fuels"}
        ' The right menu holds the five pages, a separator shown as "-", and About...;
        ' Harness.MenuItem searches this menu as well as the left one.
        Assert.Equal(pages.Concat({"-", "About..."}), Shell.RightMenuItem.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
        For Each page In pages
            Click(page)
            ' Each click sets both the work space's current panel and the title, for example "Plot
            ' 12: Trees".
            Assert.Equal(page, panel.PlotMainWorkSpace.CurrentPanel.PanelTitle)
            Assert.Equal("Plot 12: " & page, panel.PanelTitleLabel.Text)
        Next
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsDetails()
        OpenPage("Plot")
        Dim shown As String = Nothing
        ' The About box is not a message box, so WhileOpen is used directly. The handler reads the
        ' five text boxes, closes the box and returns True to stop handing it forms.
        WhileOpen(Sub() Click("About..."), Function(f)
                                               Dim about = TryCast(f, AboutDialog)
                                               If about Is Nothing Then Return False
                                               shown = String.Join("|", about.CompanyNameTextBox.Text, about.CopyrightTextBox.Text, about.ProductTextBox.Text, about.VersionTextBox.Text, about.DescriptionTextBox.Text)
                                               about.Close()
                                               Return True
                                           End Function)
        ' The version comes from the assembly holding AppInfo, so the expected text follows
        ' whatever version is built.
        Dim version = GetType(AppInfo).Assembly.GetName().Version.ToString()
        Assert.Equal("QUARARA|Developed by QUARARA  2010|CFI Fielder|" & version & "|CFI Field Data Recording System", shown)
    End Sub

    <Fact>
    Public Sub FuelsSaveAndCancelShowTheirMessages()
        ' Fuels leaves Save and Cancel as the page before it set them: an edit there enables them.
        FindControl(OpenPage("Plot"), "REMARKS").Text = "Windthrow"
        ' Each click shows an OK box captioned "Fuels Menus" that names the item, in place of a
        ' save or cancel.
        Click("Fuels")
        Assert.Equal({"Fuels Menus: Save menu item selected"}, Answering("OK", Sub() Click("Save")))
        Assert.Equal({"Fuels Menus: Cancel menu item selected"}, Answering("OK", Sub() Click("Cancel")))
    End Sub

    <Fact>
    Public Sub ClosePlotWithChangesSavesEveryPageOnOk()
        Dim panel = OpenPage("Plot")
        FindControl(panel, "REMARKS").Text = "Windthrow"
        Click("Plot Measurements")
        FindControl(panel, "NOTES").Text = "Old road"
        Dim seen = Answering("OK", Sub() Click("Close Plot"))
        Assert.Equal({"Unsaved Changes: Choose OK to save all, or Cancel to return and review changes."}, seen)
        Dim lines = File.ReadAllLines(WorkCopy(Plot))
        Assert.Equal("0,{H},12,6/15/2010,1,Windthrow,2.0", lines(0))
        Assert.Equal("1,{P},35,180,2,Old road", lines(1))
        AssertPlotListShown()
    End Sub

    <Fact>
    Public Sub ClosePlotWithoutChangesClosesAtOnce()
        ' Trees is opened but nothing is edited, so no box appears and Answering returns an empty
        ' list.
        OpenPage("Trees")
        Assert.Empty(Answering("OK", Sub() Click("Close Plot")))
        AssertPlotListShown()
    End Sub

    <Fact>
    Public Sub TurnInFinishesThePlotAndTakesItOffTheList()
        Dim panel = OpenPage("Plot")
        ' Turn In is a button on the Plot page's summary panel, not a menu item, so it is clicked
        ' directly and one box is answered.
        Dim seen = Answering("OK", Sub() CType(panel.PlotMainWorkSpace.CurrentPanel, PlotSummaryPanel).TurnInButton.PerformClick())
        Assert.Single(seen)
        ' The finished .out keeps the header with its last field at 2.0, while both the .cfi and
        ' the .nwk working copy are gone.
        Assert.Equal("0,{H},12,6/15/2010,1,North slope,2.0", File.ReadAllLines(PlotFolder & "\Finished\" & Plot & ".out")(0))
        Assert.False(File.Exists(PlotFolder & "\" & Plot & ".cfi"))
        Assert.False(File.Exists(WorkCopy(Plot)))
        AssertPlotListShown()
        Assert.DoesNotContain(Plot & ".cfi", PlotList.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' A closed plot means no PlotMainPanel is registered and the plot list is MainWorkspace's
    ''' current panel.
    ''' </summary>
    Private Sub AssertPlotListShown()
        Assert.False(Controller.Workpanels.ContainsKey("PlotMainPanel"))
        Assert.IsType(Of PlotListPanel)(CType(Controller.GetWorkspaceByName("MainWorkspace"), WorkSpace).CurrentPanel)
    End Sub

End Class
