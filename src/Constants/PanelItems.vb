Namespace Constants
    ''' <summary>
    ''' Panel name strings. The member plotFuelsPanel starts in lower case, but its value is
    ''' "PlotFuelsPanel".
    ''' </summary>
    Public Class PanelItems

        Public Const PlotListPanel As String = "PlotListPanel"
        Public Const PlotMainPanel As String = "PlotMainPanel"
        Public Const PlotSummaryPanel As String = "PlotSummaryPanel"
        Public Const PlotDetailsPanel As String = "PlotDetailsPanel"
        Public Const PlotTreesPanel As String = "PlotTreesPanel"
        Public Const PlotRegenPanel As String = "PlotRegenPanel"
        Public Const plotFuelsPanel As String = "PlotFuelsPanel"

    End Class
End Namespace
