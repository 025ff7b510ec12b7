Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Draws one control chart of the given kind into the metafile sp names: the chart's settings
    ''' are read from inString (the kind's defaults when inString holds none), the lines are
    ''' lineData, with the stages and the single-value flag as the chart's input gives them.
    ''' </summary>
    Friend Sub CreateQCPlot(ByVal plotType As QCPlotKind, ByVal sp As ChartStructures.SpInParmsType, ByVal lineData() As QCPlotLineDataType, ByVal inString As String,
                            ByVal numStages As Integer, ByVal stageString As String, ByVal singleValFlag As Integer)
        Dim plotIn As QCPlotInType
        Dim plot As QCPlotType
        plot.PlotType = plotType
        plot.LoadFromText(inString)
        plotIn.SPL = sp
        plotIn.InString = inString
        plotIn.LineData = lineData
        plotIn.MaxDataIndex = lineData.GetUpperBound(0)
        plotIn.NumStages = numStages
        plotIn.StageString = stageString
        plotIn.SingleValFlag = singleValFlag
        BuildPlot(plotIn, plot, New System.ComponentModel.BackgroundWorker)
    End Sub

End Module
End Namespace
