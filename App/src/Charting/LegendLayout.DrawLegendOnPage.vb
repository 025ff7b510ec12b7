Namespace Charting
Partial Module LegendLayout

    ''' <summary>The scatter plot's legend (its groups' symbols) on page handle (ChartAxisHelpers.BeginPlot).</summary>
    Public Sub DrawLegend(ByVal handle As Integer, ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType)
        Dim g As Graphics = ChartAxisHelpers.PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        DrawScatterLegend(plot, g)
    End Sub

End Module
End Namespace
