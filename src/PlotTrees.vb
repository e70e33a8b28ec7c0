''' <summary>
''' Bindable list of tree summaries for one plot file, created only through GetPlotTrees. Fetch
''' reads every tree record using the project's tree field list and wraps each record as a
''' PlotTreesItem. ContainsKey and ItemByKey find an item by scanning in order and comparing
''' TreeKey.
''' </summary>
Public Class PlotTrees
    Inherits System.ComponentModel.BindingList(Of PlotTreesItem)

    ''' <summary>
    ''' Linear scan, so cost grows with the number of trees; the key comparison is ordinal and
    ''' case-sensitive.
    ''' </summary>
    Public Function ContainsKey(ByVal key As String) As Boolean
        For Each t As PlotTreesItem In Me
            If t.TreeKey.Equals(key) Then
                Return True
            End If
        Next t
        Return False
    End Function
    Public Function ItemByKey(ByVal key As String) As PlotTreesItem
        For Each t As PlotTreesItem In Me
            If t.TreeKey.Equals(key) Then
                Return t
            End If
        Next t
        ' Nothing means that no tree has the key.
        Return Nothing
    End Function

    Private Sub New()
        ' require use of factory methods
    End Sub

    Private Sub New(ByVal plotfilepath As String, controller As ApplicationController)
        Me.Fetch(plotfilepath, controller)
    End Sub

    Public Shared Function GetPlotTrees(ByVal plotfilepath As String, controller As ApplicationController) As PlotTrees
        Return New PlotTrees(plotfilepath, controller)
    End Function

    Private Sub Fetch(ByVal plotfilepath As String, controller As ApplicationController)
        ' The provider is disposed only after every record has been wrapped and added.
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.TreeDataFieldList
            Dim alist = dao.ExecuteListReader(PlotDataProvider.ReadListCommandType.RetrieveTrees)
            For Each rec As Generic.Dictionary(Of String, String) In alist
                Add(New PlotTreesItem(controller, rec))
            Next
        End Using
    End Sub
End Class
