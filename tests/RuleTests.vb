''' <summary>
''' Checks the rules and parsers behind the forms without showing them. Trees are loaded straight
''' from plot P50 through PlotFolio, and their BrokenErrorChecks text is compared, where an empty
''' string means no rule is broken. Code files are swapped in through ControllerWithCodes, which
''' always reinstalls the real FieldCodes.txt afterwards. Plot files with bad layouts are fed to
''' GetPlotFolio. Tree lines under the installed codes read type, GUID, tree number, period,
''' species, DBH and height.
''' </summary>
Public Class RuleTests

    Private Shared Function LoadTree(ByVal controller As ApplicationController, ByVal guid As String, ByVal ParamArray lines() As String) As Tree
        Return PlotFolio.GetPlotFolio(WritePlot("P50", lines), controller).GetTree(guid)
    End Function

    ''' <summary>
    ''' Prepends the standard header and plot lines, so each case lists only its tree lines.
    ''' </summary>
    Private Shared Function TreeChecks(ByVal guid As String, ByVal ParamArray trees() As String) As String
        Return LoadTree(Controller, guid, {Header, PlotLine}.Concat(trees).ToArray()).BrokenErrorChecks.ToString()
    End Function

    <Fact>
    Public Sub TreeNumberChecks()
        ' A blank tree number, the non-numeric "A1", and a second tree 1 in the same period each
        ' give one message.
        Assert.Equal("TREE required", TreeChecks("{T-1}", "2,{T-1},,2010,DF,22,85,,"))
        Assert.Equal("Tree number A1 not numeric.", TreeChecks("{T-1}", "2,{T-1},A1,2010,DF,22,85,,"))
        Assert.Equal("Tree 1 is duplicated in period 2010.", TreeChecks("{T-1}", "2,{T-1},1,2010,DF,22,85,,", "2,{T-2},1,2010,DF,22,85,,"))

        ' Tree 1 in 2005 does not clash with tree 1 in 2010. Renumbering {T-1} to 2 then clashes
        ' with {T-2}, and an edit gives a different message from a duplicate found on load.
        Dim tree = LoadTree(Controller, "{T-1}", Header, PlotLine, "2,{T-1},1,2010,DF,22,85,,", "2,{T-2},2,2010,DF,22,85,,", "2,{T-3},1,2005,DF,20,80,,")
        Assert.True(tree.IsValid)
        tree.SetProperty("TREE", "2")
        Assert.Equal("Tree number 2 already exists.", tree.BrokenErrorChecks.ToString())
    End Sub

    <Fact>
    Public Sub DbhAndHeightMustNotShrinkSinceThePriorPeriod()
        ' Tree 1 measured in 2000 with DBH 20 and height 80 is the prior record for tree 1 in
        ' 2010.
        Const prior As String = "2,{T-1},1,2000,DF,20,80,,"
        Assert.Equal("", TreeChecks("{T-2}", prior, "2,{T-2},1,2010,DF,20,80,,"))
        Assert.Equal("18 is less than previous DBH of 20", TreeChecks("{T-2}", prior, "2,{T-2},1,2010,DF,18,80,,"))
        Assert.Equal("70 is less than previous Height of 80", TreeChecks("{T-2}", prior, "2,{T-2},1,2010,DF,20,70,,"))
        ' Checks look back only: the earlier {T-1} is not faulted for the smaller later
        ' measurement.
        Assert.Equal("", TreeChecks("{T-1}", prior, "2,{T-2},1,2010,DF,10,70,,"))
    End Sub

    <Theory>
    <InlineData("HISTORY", "0", "1", True)>
    <InlineData("HISTORY", "1", "1", False)>
    <InlineData("CLASS", "1", "3", True)>
    <InlineData("CLASS", "5", "3", False)>
    <InlineData("STATUS", "1", "2", True)>
    <InlineData("STATUS", "3", "2", False)>
    Public Sub TrackingCodesFollowTheirTransitionTable(ByVal field As String, ByVal prior As String, ByVal current As String, ByVal allowed As Boolean)
        ' A minimal code file in which tree field 4 is the tracking field under test, so tree
        ' lines read type, GUID, TREE, MEAS, DBH and that field.
        Dim c = ControllerWithCodes(CodeLine(0, 0, "GUID"), CodeLine(0, 1, "PLOT"), CodeLine(0, 2, "MEASDATE"), CodeLine(1, 0, "GUID"),
                                    CodeLine(2, 0, "GUID"), CodeLine(2, 1, "TREE"), CodeLine(2, 2, "MEAS"), CodeLine(2, 3, "DBH"), CodeLine(2, 4, field))
        Dim tree = LoadTree(c, "{T-2}", "0,{H},12,6/15/2010", "1,{P}", "2,{T-1},1,2005,20," & prior, "2,{T-2},1,2010,20," & current)
        ' A refused row reads, for example, "1 cannot be after previous HISTORY of 1".
        Assert.Equal(If(allowed, "", String.Format("{0} cannot be after previous {1} of {2}", current, field, prior)), tree.BrokenErrorChecks.ToString())
    End Sub

    <Theory>
    <InlineData("", "HISTORY", GetType(FieldCodeProvider.FieldCodeException), "Invalid code file format. Unable to determine record type.")>
    <InlineData("X", "HISTORY", GetType(InvalidCastException), Nothing)>
    <InlineData("2     0", "HISTORY", GetType(ArgumentOutOfRangeException), Nothing)>
    <InlineData("dup", "HISTORY", GetType(FieldCodeProvider.FieldCodeException), "Error adding code 1 to tree measurement HISTORY list codes.")>
    <InlineData(Nothing, "", GetType(Exception), "No tree lifecycle tracking method fields found.")>
    <InlineData(Nothing, "HISTORY CLASS", GetType(Exception), "Tree history and tree class tracking method fields found. Only one allowed.")>
    <InlineData(Nothing, "HISTORY STATUS", GetType(Exception), "Tree history and tree status tracking method fields found. Only one allowed.")>
    <InlineData(Nothing, "CLASS STATUS", GetType(Exception), "Tree class and tree status tracking method fields found. Only one allowed.")>
    <InlineData(Nothing, "HISTORY CLASS STATUS", GetType(Exception), "Tree history, class and status tracking method fields found. Only one allowed.")>
    Public Sub FieldCodeFormatErrorsAndTrackingConflictsStopTheStart(ByVal badLine As String, ByVal tracking As String, ByVal expected As Type, ByVal message As String)
        ' One tracking field is added per word, numbered from 1, each with code 1. For "dup",
        ' HISTORY code 1 is added again under the same number. An empty line, the bare "X" and the
        ' short "2     0" break the fixed columns in three different ways.
        Dim lines As New List(Of String) From {CodeLine(2, 0, "GUID")}
        Dim number = 1
        For Each field In tracking.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            lines.Add(CodeLine(2, number, field, "1"))
            number += 1
        Next
        If badLine = "dup" Then
            lines.Add(CodeLine(2, 1, "HISTORY", "1"))
        ElseIf badLine IsNot Nothing Then
            lines.Add(badLine)
        End If
        ' ControllerWithCodes reinstalls the real file in its Finally even when the constructor
        ' throws, so a failing row leaves later tests their codes.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() ControllerWithCodes(lines.ToArray()))
        Assert.IsType(expected, ex)
        If message IsNot Nothing Then Assert.Equal(message, ex.Message)
    End Sub

    <Theory>
    <InlineData("HISTORY", TreeTrackingType.History)>
    <InlineData("CLASS", TreeTrackingType.Class)>
    <InlineData("STATUS", TreeTrackingType.Status)>
    Public Sub TheOneTrackingFieldChoosesTheTrackingMethod(ByVal field As String, ByVal expected As TreeTrackingType)
        ' With exactly one tracking field present, ProjectTreeTracking takes that field's method.
        Assert.Equal(expected, ControllerWithCodes(CodeLine(2, 0, "GUID"), CodeLine(2, 1, field)).GetFieldCodeProvider().ProjectTreeTracking)
    End Sub

    <Theory>
    <InlineData("", "Plot file contains no data")>
    <InlineData("1,{P},35,180,2,|0,{H},12,6/15/2010,1,,1.0", "Plot header data not found at line 0")>
    <InlineData("0,{H},12|1,{P},35,180,2,", "Record definition and field mismatch on line number 0 in plot header information.")>
    <InlineData("0,{H},12,6/15/2010,1,,1.0|1,{P},35,180,2,|X,{T-1}", "Invalid record type on data line")>
    Public Sub PlotFileErrorsNameTheFault(ByVal lines As String, ByVal message As String)
        ' "|" separates the file's lines and empty entries are dropped, so the first row writes an
        ' empty file. The third row's header "0,{H},12" has too few fields for its definition.
        Dim path = WritePlot("P51", lines.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries))
        Dim ex = Assert.Throws(Of PlotDataProvider.PlotDataProviderException)(Function() PlotFolio.GetPlotFolio(path, Controller))
        Assert.Equal(message, ex.Message)
    End Sub

    <Fact>
    Public Sub TreesInsertedThroughOneProviderAreAllWritten()
        Dim path = WritePlot("P52", Header, PlotLine, "3,{R-1},DF,0")
        Using db As New PlotDataProvider(path)
            db.FieldList = Controller.GetFieldCodeProvider().TreeDataFieldList
            For Each guid In {"{T-1}", "{T-2}"}
                ' Each command gets every tree field by name, with the GUID set and every other
                ' field blank.
                db.ExecuteCommand(PlotDataProvider.CommandType.CreateTree, db.FieldList.Values.ToDictionary(Function(f) f.Name, Function(f) If(f.Name = "GUID", guid, "")))
            Next
        End Using
        ' Both new trees are written, after the header and plot lines and before the regen line,
        ' with one empty column per unset field.
        Assert.Equal({Header, PlotLine, "2,{T-1},,,,,,,", "2,{T-2},,,,,,,", "3,{R-1},DF,0"}, File.ReadAllLines(path))
    End Sub

    <Fact>
    Public Sub GreaterThanValueFindsAnUnsetFieldNotGreater()
        ' An unset (Nothing) DBH fails the rule: it returns False and fills in Description.
        Dim e As New ErrorChecking.GreaterThanValueRuleArgs("DBH", New Dictionary(Of String, String) From {{"DBH", Nothing}}, "5")
        Assert.False(ErrorChecking.GreaterThanValue(Nothing, e))
        Assert.Equal("DBH not greater than 5", e.Description)
    End Sub

End Class
