''' <summary>
''' Checks what a start yields: the shell showing the plot list with the field codes registered and
''' a tracking method chosen, a message naming FieldCodes.txt when that file is missing, and a
''' working copy made when a plot is chosen.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsThePlotListWithTheFieldCodesRegistered()
        CloseAnyPlot()
        Assert.True(Shell.Visible)
        Assert.Equal(TreeTrackingType.History, Controller.GetFieldCodeProvider().ProjectTreeTracking)
        ' Five modules are registered, keyed 0 through 4.
        Assert.Equal({0, 1, 2, 3, 4}, Controller.AppModules.Keys.OrderBy(Function(k) k).ToArray())
        Dim workspace = CType(Controller.GetWorkspaceByName("MainWorkspace"), WorkSpace)
        Assert.IsType(Of PlotListPanel)(workspace.CurrentPanel)
        Assert.Equal("Tap a plot file from list to continue", StatusText)
    End Sub

    <Fact>
    Public Sub StartWithoutFieldCodesFileNamesTheFile()
        ' Controller's first use reinstalls FieldCodes.txt, so it is touched before the file is
        ' deleted.
        Controller.ToString()
        File.Delete(FieldCodesPath)
        Try
            Dim ex = Assert.Throws(Of FieldCodeProvider.FieldCodeException)(Function() New FieldCodeProvider(New ApplicationController()))
            Assert.Contains("FieldCodes.txt not Found", ex.Message)
        Finally
            InstallFieldCodes()
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAPlotOpensItFromAWorkingCopy()
        CloseAnyPlot()
        Dim panel = OpenPlot("P12", Header, PlotLine)
        Assert.StartsWith("Plot 12:", panel.PanelTitleLabel.Text)
        ' The working .nwk starts as an exact copy of the chosen .cfi.
        Assert.Equal(File.ReadAllText(PlotFolder & "\P12.cfi"), File.ReadAllText(WorkCopy("P12")))
        CloseAnyPlot()
    End Sub

End Class
