Namespace Charting
Partial Module AxisGeometry
    ''' <summary>Lays out a rose plot's page as a scatter plot's page (AddPlotDiagram): its axis box, titles and legend.</summary>
    Public Sub ComputeRoseLayout(ByRef plot As ChartStructures.RosePlotType, ByRef g As Graphics)
        Dim page As ChartStructures.ScatterPlotType
        page.PlotData = plot.PlotData : page.Labs = plot.Labs : page.Axis = plot.Axis
        page.Meta = plot.Meta : page.Legend = plot.Legend
        AddPlotDiagram(page, g)
        plot.Meta = page.Meta : plot.Legend = page.Legend
    End Sub
End Module
End Namespace
