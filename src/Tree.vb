' Editable tree record held as a field-name-to-value property list on BusinessBase, loaded from
' and saved to a plot file through PlotDataProvider. GetTree loads a record by ID with _IsLoading
' set while the checks run. NewTree seeds a record with a fresh GUID, a placeholder number such as
' "<8>" and the folio's current period. Checks cover the tree number, DBH and height growth, and
' the tracking trend. Save picks delete, insert or update from the flags, then refreshes the
' folio's tree list.
Imports QUARARA.CFIFielder.Constants

Public Class Tree
    Inherits BusinessBase

    ''' <summary>
    ''' Wraps generated numbers in angle brackets, which NextDefaultNumber recognises as
    ''' placeholders.
    ''' </summary>
    Private Const DEFAULT_TREE_NUMBER_PATTERN As String = "<{0}>"

    ''' <summary>
    ''' Owning folio; it supplies the tree list for the duplicate check and the default number, the
    ''' current period, and the list that Save refreshes.
    ''' </summary>
    Private _PlotFolio As PlotFolio = Nothing
    Private _MyFieldCodeLists As New Generic.Dictionary(Of String, Generic.Dictionary(Of String, String))
    ''' <summary>
    ''' Set from the project in both constructors; it chooses which tracking field AddErrorChecks
    ''' passes to the trend rule.
    ''' </summary>
    Private _TrackingType As TreeTrackingType = TreeTrackingType.History
    ''' <summary>
    ''' True only while GetTree's constructor runs its checks; while set, a number found once in the
    ''' period passes the duplicate check.
    ''' </summary>
    Private _IsLoading As Boolean

    Public ReadOnly Property PlotFolio As PlotFolio
        Get
            Return Me._PlotFolio
        End Get
    End Property
    Public ReadOnly Property TrackingType As TreeTrackingType
        Get
            Return Me._TrackingType
        End Get
    End Property

    ''' <summary>
    ''' Computed as DBH × 0.1 × 0.8, so DBH "25" gives "2"; an empty or zero DBH gives "0", and a
    ''' non-numeric DBH makes CSng throw.
    ''' </summary>
    Public ReadOnly Property TaperDiameter As String
        Get
            Dim TaperDia As Single = 0.0
            If Not String.IsNullOrEmpty(GetProperty(Constants.TreeFieldNameConstants.TreeDBH)) Then
                If CSng(GetProperty(Constants.TreeFieldNameConstants.TreeDBH)) <> 0 Then
                    TaperDia = CSng(GetProperty(Constants.TreeFieldNameConstants.TreeDBH)) * 0.1 * 0.8
                End If
            End If
            Return TaperDia.ToString
        End Get
    End Property

    Protected Overrides Sub AddErrorChecks()
        ' Tree number rules: required, numeric, and single within its period.
        ErrorCheckRules.AddCheck(AddressOf QUARARA.CFIFielder.ErrorChecking.QUARARAErrorChecks.StringRequired, Constants.TreeFieldNameConstants.TreeNumber)
        ErrorCheckRules.AddCheck(AddressOf ValidTreeNumber, Constants.TreeFieldNameConstants.TreeNumber)
        ErrorCheckRules.AddCheck(AddressOf SingleOccuranceOfTreeNumber, Constants.TreeFieldNameConstants.TreeNumber)

        ' The growth rules get the live PropertiesList and the period field name, so they read
        ' current values each time the rules run.
        ErrorCheckRules.AddCheck(AddressOf QUARARA.CFIFielder.ErrorChecking.QUARARAErrorChecks.DBHGrowing, _
                                 New ErrorChecking.QUARARAErrorChecks.DBHGrowingRuleArgs(Constants.TreeFieldNameConstants.TreeDBH, PropertiesList, Constants.TreeFieldNameConstants.TreePeriod))
        ' The height rule is added only when the property list holds a height field.
        If PropertiesList.ContainsKey(Constants.TreeFieldNameConstants.TreeHeight) Then ErrorCheckRules.AddCheck(AddressOf QUARARA.CFIFielder.ErrorChecking.QUARARAErrorChecks.HeightGrowing, _
                                 New ErrorChecking.QUARARAErrorChecks.HeightGrowingRuleArgs(Constants.TreeFieldNameConstants.TreeHeight, PropertiesList, Constants.TreeFieldNameConstants.TreePeriod))
        ' If the tracking type matches no case, fieldname stays empty and the trend rule gets an
        ' empty field name.
        Dim fieldname As String = String.Empty
        Select Case _TrackingType
            Case TreeTrackingType.History
                fieldname = Constants.TreeFieldNameConstants.TreeHistory
            Case TreeTrackingType.Class
                fieldname = Constants.TreeFieldNameConstants.TreeClass
            Case TreeTrackingType.Status
                fieldname = Constants.TreeFieldNameConstants.TreeStatus
        End Select

        ErrorCheckRules.AddCheck(AddressOf QUARARA.CFIFielder.ErrorChecking.QUARARAErrorChecks.TreeTrackingTrend, _
                                 New ErrorChecking.QUARARAErrorChecks.TreeTrackingTrendRuleArgs(fieldname, PropertiesList, Constants.TreeFieldNameConstants.TreePeriod, _TrackingType))

    End Sub

    Private Function ValidTreeNumber(target As Object, e As ErrorCheckArgs) As Boolean
        ' An empty number passes here because StringRequired reports it; a placeholder such as
        ' "<8>" is not numeric, so a new tree fails this rule until a real number is entered.
        ValidTreeNumber = True

        Dim tmpval = CType(target, Tree).GetProperty(e.FieldName)
        If Not String.IsNullOrEmpty(tmpval) Then
            If Not IsNumeric(tmpval) Then
                ValidTreeNumber = False
                e.Description = String.Format("Tree number {0} not numeric.", tmpval)
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the tree numbers seen in this tree's period (PeriodNumbers) and the numbers seen
    ''' more than once (DuplicatedNumbers). Periods are compared as exact strings.
    ''' </summary>
    Private Function SingleOccuranceOfTreeNumber(target As Object, e As ErrorCheckArgs) As Boolean
        ' Example: period "2" holds numbers 5, 7 and 5. A new tree numbered 7 fails with "already
        ' exists", a loading tree numbered 5 fails as duplicated, and a loading tree numbered 7
        ' passes.
        SingleOccuranceOfTreeNumber = True

        Dim PeriodNumbers As New System.Collections.Generic.List(Of String)
        Dim DuplicatedNumbers As New System.Collections.Generic.List(Of String)

        Dim tmpval As String = CType(target, Tree).GetProperty(e.FieldName)
        Dim tmpPeriod As String = CType(target, Tree).GetProperty(Constants.TreeFieldNameConstants.TreePeriod)
        For Each plotTree In Me._PlotFolio.TreeList
            If plotTree.TreePeriod.Equals(tmpPeriod) Then
                ' A number's first sighting goes into PeriodNumbers and its second into
                ' DuplicatedNumbers; later sightings add nothing.
                If Not PeriodNumbers.Contains(plotTree.TreeNumber) Then
                    PeriodNumbers.Add(plotTree.TreeNumber)
                ElseIf Not DuplicatedNumbers.Contains(plotTree.TreeNumber) Then
                    DuplicatedNumbers.Add(plotTree.TreeNumber)
                End If
            End If
        Next

        ' While loading, a number found once in the period is accepted, and only a number found
        ' twice fails.
        If _IsLoading = False AndAlso PeriodNumbers.Contains(tmpval) Then
            SingleOccuranceOfTreeNumber = False
            e.Description = String.Format("Tree number {0} already exists.", tmpval)
        ElseIf DuplicatedNumbers.Contains(tmpval) Then
            SingleOccuranceOfTreeNumber = False
            e.Description = String.Format("Tree {0} is duplicated in period {1}.", tmpval, tmpPeriod)
        End If
    End Function

#Region " Factory Method "

    Private Sub New()
        ' require use of factory methods
    End Sub
    ''' <summary>
    ''' _IsLoading is set before the checks and cleared after them, so the tree number duplicate
    ''' check runs in its loading mode.
    ''' </summary>
    Private Sub New(plotfolio As PlotFolio, controller As ApplicationController, treeID As String)
        Me._IsLoading = True
        Me._PlotFolio = plotfolio
        ' The code lists and tracking type are set before Fetch and AddErrorChecks, because
        ' AddErrorChecks picks its tracking field from _TrackingType.
        Me._MyFieldCodeLists = controller.GetFieldCodeProvider.TreeListCodes()
        Me._TrackingType = controller.GetFieldCodeProvider.ProjectTreeTracking
        Me.Fetch(plotfolio.PlotFilePath, controller, treeID)
        ' Rules are added after Fetch, so the height test in AddErrorChecks sees the loaded
        ' fields.
        Me.AddErrorChecks()
        Me.ErrorCheckRules.CheckRules()
        ' Cleared afterwards, so later rechecks treat a number already present in the period as a
        ' clash.
        Me._IsLoading = False
    End Sub

    Private Sub New(plotfolio As PlotFolio, controller As ApplicationController)
        ' _PlotFolio must be set before the field loop, because NextDefaultNumber and
        ' CurrentPeriod read it.
        Me._PlotFolio = plotfolio
        Me._MyFieldCodeLists = controller.GetFieldCodeProvider.TreeListCodes
        Me._TrackingType = controller.GetFieldCodeProvider.ProjectTreeTracking
        For Each f As Generic.KeyValuePair(Of Integer, FieldDataDefinition) In controller.GetFieldCodeProvider.TreeDataFieldList
            If f.Value.Name.Equals(Constants.TreeFieldNameConstants.TreeID) Then
                Dim id As System.Guid = Guid.NewGuid
                Me.PropertiesList.Add(f.Value.Name, "{" & id.ToString & "}")
            ElseIf f.Value.Name.Equals(Constants.TreeFieldNameConstants.TreeNumber) Then
                ' For example, a tree list of ["<7>"] gives the new tree the number "<8>".
                Me.PropertiesList.Add(f.Value.Name, String.Format(DEFAULT_TREE_NUMBER_PATTERN, NextDefaultNumber()))
            ElseIf f.Value.Name.Equals(Constants.TreeFieldNameConstants.TreePeriod) Then
                Me.PropertiesList.Add(f.Value.Name, Me._PlotFolio.CurrentPeriod)
            Else
                Me.PropertiesList.Add(f.Value.Name, String.Empty)
            End If
        Next
        ' _IsLoading stays False here, so a tree number that already exists in the period fails
        ' at once.
        Me.MarkAsNew()
        ' Rules are added only after every field exists, so the height rule is included whenever
        ' the field list defines height.
        Me.AddErrorChecks()
        Me.ErrorCheckRules.CheckRules()
    End Sub

    Public Shared Function NewTree(plotfolio As PlotFolio, controller As ApplicationController) As Tree
        Return New Tree(plotfolio, controller)
    End Function
    Public Shared Function GetTree(plotfolio As PlotFolio, controller As ApplicationController, treeID As String) As Tree
        Return New Tree(plotfolio, controller, treeID)
    End Function

#End Region

#Region " Business Methods "

    Public Sub Save(ByVal plotfilepath As String, controller As ApplicationController)
        ' A new tree that was deleted before saving is never written; the refresh and the flag
        ' reset still run.
        If Me.IsDeleted AndAlso Not Me.IsNew Then
            Me.Delete(plotfilepath, controller)
        ElseIf Me.IsNew AndAlso Not Me.IsDeleted Then
            Me.Insert(plotfilepath, controller)
        ElseIf Not Me.IsNew AndAlso Me.IsDirty Then
            Me.Update(plotfilepath, controller)
        End If
        ' The refresh follows the write, so the duplicate-number check and NextDefaultNumber see
        ' the saved state.
        Me._PlotFolio.RefreshTreeList()
        Me.MarkAsClean()
        Me.MarkAsOld()
    End Sub
    Public Sub Remove()
        ' Only flags the tree; the record is deleted from the file on the next Save.
        Me.MarkForDeletion()
    End Sub

#End Region

#Region " Data Access "

    ' used by factory method of editable root object
    Private Sub Fetch(ByVal plotfilepath As String, controller As ApplicationController, treeID As String)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.TreeDataFieldList
            ' Reads the single record whose ID is treeID, using the tree field list.
            Dim rec = dao.ExecuteLineReader(PlotDataProvider.ReadLineCommandType.RetrieveTree, treeID)
            Me.LoadProperties(rec, PropertiesList)
        End Using
        ' The snapshot holds the freshly loaded values and is taken before the object is marked
        ' clean and old.
        Me.MakePropertiesSnapshot()
        Me.MarkAsClean()
        Me.MarkAsOld()
    End Sub

#Region " Persistance Methods "

    Private Sub Insert(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.TreeDataFieldList
            dao.ExecuteCommand(PlotDataProvider.CommandType.CreateTree, Me.PropertiesList)
        End Using
    End Sub

    Private Sub Update(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.TreeDataFieldList
            ' Writes the whole property list back with the tree field list set on the provider.
            dao.ExecuteCommand(PlotDataProvider.CommandType.UpdateFile, Me.PropertiesList)
        End Using
    End Sub

    Private Sub Delete(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.TreeDataFieldList
            ' The ID field value, a braced GUID string, identifies the row to delete.
            dao.ExecuteDeleteRecord(Me.PropertiesList(Constants.TreeFieldNameConstants.TreeID))
        End Using
    End Sub

    ''' <summary>
    ''' Walks TreeList in order. A plain number sets the running value directly. A placeholder
    ''' sets it only when its number is greater, so "&lt;10&gt;" ranks above "&lt;9&gt;".
    ''' For example, ["7", "&lt;3&gt;"] gives "8", and an empty list gives "1".
    ''' </summary>
    Private Function NextDefaultNumber() As String
        Dim nextnumber As String = "0"
        For Each treeRecord In _PlotFolio.TreeList
            ' A number containing both brackets counts as a placeholder; Substring drops the first
            ' and last characters, so "<12>" yields "12".
            If treeRecord.TreeNumber.Contains("<") AndAlso treeRecord.TreeNumber.Contains(">") Then
                ' Val compares numerically, so "10" ranks above "9", where a string comparison
                ' would not.
                If Val(treeRecord.TreeNumber.Substring(1, treeRecord.TreeNumber.Length - 2)) > Val(nextnumber) Then
                    nextnumber = treeRecord.TreeNumber.Substring(1, treeRecord.TreeNumber.Length - 2)
                End If
            Else
                ' A plain number replaces the running value even when it is smaller, so ["<9>",
                ' "3"] gives "4".
                nextnumber = treeRecord.TreeNumber.ToString
            End If

        Next
        ' The chosen text must convert with CInt; a plain entry such as "12A" would throw here.
        nextnumber = (CInt(nextnumber) + 1).ToString
        Return nextnumber
    End Function

#End Region

#End Region

End Class
