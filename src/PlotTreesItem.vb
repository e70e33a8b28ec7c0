''' <summary>
''' Read-only summary of one tree record, used in tree lists. Fetch copies the ID, number, period
''' and DBH from the field dictionary and takes the height when it is present. It then picks the
''' tracking value from the history, class or status field, according to the project's tracking
''' type. Equality rests on the type and TreeKey, and ListDescription pairs number and period for
''' display.
''' </summary>
Public Class PlotTreesItem

    Private _TreeID As String = String.Empty
    Private _TreeNumber As String = String.Empty
    Private _TreePeriod As String = String.Empty
    Private _TreeDBH As String = String.Empty
    Private _TreeHeight As String = String.Empty
    ''' <summary>
    ''' Holds whichever of history, class or status the project tracks; it stays empty if the
    ''' tracking type matches none of the three cases.
    ''' </summary>
    Private _TreeTracking As String = String.Empty
    Private _ListDescription As String = String.Empty

    Public ReadOnly Property TreeKey As String
        Get
            Return Me._TreeID
        End Get
    End Property

    ''' <summary>
    ''' Items are equal only when both have the same runtime type and equal TreeKey strings; an item
    ''' whose key is Nothing matches nothing.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return Me.GetType().Equals(obj.GetType()) AndAlso (Me.TreeKey IsNot Nothing) AndAlso CType(obj, PlotTreesItem).TreeKey.Equals(Me.TreeKey)
    End Function

    Public ReadOnly Property TreeNumber As String
        Get
            Return Me._TreeNumber
        End Get
    End Property
    Public ReadOnly Property TreePeriod As String
        Get
            Return Me._TreePeriod
        End Get
    End Property
    Public ReadOnly Property DBH As String
        Get
            Return _TreeDBH
        End Get
    End Property
    Public ReadOnly Property Height As String
        Get
            Return _TreeHeight
        End Get
    End Property
    Public ReadOnly Property Tracking As String
        Get
            Return _TreeTracking
        End Get
    End Property

    Public ReadOnly Property ListDescription As String
        Get
            Return Me._ListDescription
        End Get
    End Property

    Friend Sub New(controller As ApplicationController, data As Generic.Dictionary(Of String, String))
        Me.Fetch(controller, data)
    End Sub

    Private Sub Fetch(controller As ApplicationController, data As Generic.Dictionary(Of String, String))
        ' The ID, number, period and DBH keys must be present, or the indexer throws
        ' KeyNotFoundException.
        Me._TreeID = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeID)
        Me._TreeNumber = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeNumber)
        Me._TreePeriod = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreePeriod)
        Me._TreeDBH = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeDBH)
        If data.ContainsKey(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeHeight) Then
            Me._TreeHeight = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeHeight)
        Else
            ' With no height field, the Integer 0 is converted to the string "0", so Height reads
            ' "0".
            Me._TreeHeight = 0
        End If

        ' Only the field for the configured tracking type is read, so the other two need not exist
        ' in data.
        Select Case controller.GetFieldCodeProvider.ProjectTreeTracking
            Case TreeTrackingType.History
                Me._TreeTracking = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeHistory)
            Case TreeTrackingType.Class
                Me._TreeTracking = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeClass)
            Case TreeTrackingType.Status
                Me._TreeTracking = data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeStatus)
        End Select

        ' For example, tree number "12" in period "2" gives "12 - 2".
        Me._ListDescription = String.Format("{0} - {1}", data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreeNumber), data(QUARARA.CFIFielder.Constants.TreeFieldNameConstants.TreePeriod))
    End Sub
End Class
