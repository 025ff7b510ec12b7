Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>
    ''' Draws one life-data chart of the given kind into the metafile parms names: the chart's
    ''' settings are read from inString (its defaults when inString holds none), the lines are
    ''' lineData (index 1 up).
    ''' </summary>
    Friend Sub CreateKMPlot(ByVal plotKind As PlotKind, ByVal parms As ChartStructures.SpInParmsType, ByVal lineData() As ChartStructures.LinePlotLineDataType, ByVal inString As String)
        Dim plotIn As KMPlotInType
        Dim plot As KMPlotType
        plot.PlotType = plotKind
        plot.Deserialize(inString)
        plotIn.SpInParms = parms
        plotIn.InString = inString
        plotIn.LineData = lineData
        plotIn.MaxDataIndex = lineData.GetUpperBound(0)
        RenderPlot(plotIn, plot, New System.ComponentModel.BackgroundWorker)
    End Sub

End Module
End Namespace
