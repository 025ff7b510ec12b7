Namespace Charting
Partial Module ContourRenderer

    ''' <summary>
    ''' Draws one contour plot of the given kind into the metafile sp names: the plot's settings are
    ''' read from inString (its defaults when inString holds none), the data are the (x, y, z) points.
    ''' </summary>
    Friend Sub CreateContourPlot(ByVal plotSubType As BRAVATRO.Enums._ContourSubType, ByVal sp As ChartStructures.SpInParmsType, ByVal points() As ChartStructures.PlotArrayType, ByVal inString As String)
        Dim plotIn As ContourPlotInType
        Dim plot As ContourPlotType
        plot.PlotSubType = plotSubType
        plot.LoadFromString(inString)
        plotIn.SPL = sp
        plotIn.InString = inString
        plotIn.XYZData = points
        RenderContour(plotIn, plot, New System.ComponentModel.BackgroundWorker)
    End Sub

End Module
End Namespace
