' Field names used as keys in regen record dictionaries; the ID field shares the name GUID with
' tree records.
Namespace Constants
    Public Class RegenFieldNameConstants
        Inherits FieldNames

        Public Const RegenID As String = "GUID"
        Public Const RegenDBH As String = "DBH"
        Public Const RegenSpeciesCode As String = "SPECIES"

    End Class
End Namespace
