' Holds the name strings for the menu bar, the status bar and the labels placed on the
' application's user interface sites.
Namespace Constants
    Public Class UISiteItems

        Public Const MainAppMenuBar As String = "MainAppMenuBar"
        Public Const MainStatusBar As String = "MainStatusBar"
        Public Const PlotMainPanelLabel As String = "PlotMainPanelLabel"
        Public Const UnsavedLabel As String = "UnsavedLabel"
        Public Const ActiveTreeLabel As String = "ActiveTreeLabel"
        Public Const ActiveRegenLabel As String = "ActiveRegenLabel"

    End Class
End Namespace
