' Field names used as keys in tree record dictionaries; the record version name comes from
' FieldNames.
Namespace Constants
    Public Class TreeFieldNameConstants
        Inherits FieldNames

        Public Const TreeID As String = "GUID"
        Public Const TreePeriod As String = "MEAS"
        Public Const TreeNumber As String = "TREE"
        Public Const TreeDBH As String = "DBH"
        Public Const TreeHeight As String = "HGHT"
        Public Const TreeTaperDiameter As String = "TAPER"
        ''' <summary>
        ''' History, class and status are alternatives, and the project's tree tracking type picks
        ''' which one a tree reads.
        ''' </summary>
        Public Const TreeHistory As String = "HISTORY"
        Public Const TreeClass As String = "CLASS"
        Public Const TreeStatus As String = "STATUS"

    End Class
End Namespace
