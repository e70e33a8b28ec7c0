Namespace Constants
    ''' <summary>
    ''' Panel name strings kept as constants so every reference uses the same spelling.
    ''' </summary>
    Public Class PanelItems

        Public Const PlotListPanel As String = "PlotListPanel"
        Public Const PlotMainPanel As String = "PlotMainPanel"
        Public Const PlotSummaryPanel As String = "PlotSummaryPanel"
        Public Const PlotDetailsPanel As String = "PlotDetailsPanel"
        Public Const PlotTreesPanel As String = "PlotTreesPanel"
        Public Const PlotRegenPanel As String = "PlotRegenPanel"
        Public Const PlotFuelsPanel As String = "PlotFuelsPanel"

    End Class
End Namespace
