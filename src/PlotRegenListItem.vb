''' <summary>
''' Read-only summary of one regen record, built from a field dictionary and the project's regen
''' code lists, with key-based equality and a DBH-species description for display lists.
''' </summary>
Public Class PlotRegenListItem

    Private _RegenID As String = String.Empty
    Private _SpeciesCode As String = String.Empty
    Private _SpeciesName As String = "N/A"
    Private _DBH As String = String.Empty

    Public ReadOnly Property RegenKey As String
        Get
            Return Me._RegenID
        End Get
    End Property
    Public ReadOnly Property SpeciesCode As String
        Get
            Return Me._SpeciesCode
        End Get
    End Property
    Public ReadOnly Property SpeciesName As String
        Get
            Return Me._SpeciesName
        End Get
    End Property
    Public ReadOnly Property DBH As String
        Get
            Return Me._DBH
        End Get
    End Property

    ''' <summary>
    ''' Two items match only when their runtime types are identical and their RegenKey strings are
    ''' equal; an item whose key is Nothing matches nothing.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return Me.GetType().Equals(obj.GetType()) AndAlso (Me.RegenKey IsNot Nothing) AndAlso CType(obj, PlotRegenListItem).RegenKey.Equals(Me.RegenKey)
    End Function

    Friend Sub New(controller As ApplicationController, data As Generic.Dictionary(Of String, String))
        Me.Fetch(controller, data)
    End Sub
    Private Sub Fetch(controller As ApplicationController, data As Generic.Dictionary(Of String, String))
        ' The ID, species and DBH keys must all be present in data, or the dictionary indexer
        ' throws KeyNotFoundException.
        Me._RegenID = data(QUARARA.CFIFielder.Constants.RegenFieldNameConstants.RegenID)
        Me._SpeciesCode = data(QUARARA.CFIFielder.Constants.RegenFieldNameConstants.RegenSpeciesCode)
        ' Resolves the display name by code in the species code list; a code missing from that
        ' list also makes the indexer throw.
        Me._SpeciesName = controller.GetFieldCodeProvider.RegenListCodes(Constants.RegenFieldNameConstants.RegenSpeciesCode)(Me._SpeciesCode)
        Me._DBH = data(QUARARA.CFIFielder.Constants.RegenFieldNameConstants.RegenDBH)
    End Sub

    Public ReadOnly Property Description As String
        Get
            ' For example, DBH "4" and species name "Oak" give "4-Oak".
            Return String.Format("{0}-{1}", DBH, SpeciesName)
        End Get
    End Property

End Class
