Namespace Charting
Partial Module LegendLayout
    ''' <summary>One pass over a rose plot's group entries (1 measures, 2 records), as DrawRoseLegend draws them.</summary>
    Public Sub BuildRoseLegendEntries(ByVal pass As Integer, ByRef plot As ChartStructures.RosePlotType, ByRef canvas As Graphics)
        DrawLegendEntries(plot, pass, plot.PlotData.NumGroups, plot.Symbols, plot.Legend, canvas)
    End Sub
End Module
End Namespace
