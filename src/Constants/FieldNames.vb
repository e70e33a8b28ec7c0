' Holds the record version field name and is the base class of both field-name constant sets.
Namespace Constants
    Public Class FieldNames

        Public Const RecordVersion As String = "VER"

    End Class
End Namespace
