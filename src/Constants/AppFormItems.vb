' Holds the string name used to refer to the shell form.
Namespace Constants
    Public Class AppFormItems

        Public Const ShellForm As String = "ShellForm"

    End Class
End Namespace
