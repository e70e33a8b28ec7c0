' Holds the name strings for the shell application, field code and plot data items.
Namespace Constants
    Public Class AppInfoItems
        Public Const ShellApp As String = "ShellApp"
        Public Const FieldCodes As String = "FieldCodes"
        Public Const PlotData As String = "PlotData"
    End Class
End Namespace
