Namespace Charting
Partial Module BarChartRenderer

    ''' <summary>
    ''' Draws the bar chart of plotIn into the metafile its settings name: the chart's settings are
    ''' read from plotIn.InString (the defaults of formType when it holds none), with the kind of
    ''' bar chart plotType.
    ''' </summary>
    Friend Sub FinishGraphics(ByVal formType As BRAVATRO.Enums._FormType, ByVal plotType As PlotKind, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)
        Dim chart As BarChartStructure
        chart.PlotType = plotType
        chart.ParseFields(formType, plotIn.InString)
        chart.PlotType = plotType
        RenderBarChart(plotIn, chart, New System.ComponentModel.BackgroundWorker)
    End Sub

End Module
End Namespace
