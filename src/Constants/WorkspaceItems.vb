' Holds the name string of the main workspace.
Namespace Constants
    Public Class WorkspaceItems

        Public Const MainWorkspace As String = "MainWorkspace"

    End Class
End Namespace
