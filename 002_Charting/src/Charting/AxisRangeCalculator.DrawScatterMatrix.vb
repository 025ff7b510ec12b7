Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Draws the scatter plot of settings and plotData into the metafile settings.MetaFileName names:
    ''' the plot's layout is read from inputText (the text the plot dialog edits, in the extended
    ''' layout ScatterPlotType.ParseTextPrimary reads; too short a text gives the defaults of the
    ''' settings' plot subtype), then BootstrapModule.DrawScatterPlot draws it.
    ''' </summary>
    Public Sub DrawScatterMatrix(ByRef settings As ChartStructures.SpInParmsType, ByRef plotData() As ChartStructures.PlotArrayType, ByRef inputText As String)
        Dim plotIn As ChartStructures.ScatterPlotInType
        Dim plot As ChartStructures.ScatterPlotType

        plotIn.SPL = settings
        ' A plain scatter plot carries no curve-fit groups: each group's fitted count is then 0.
        If settings.CG Is Nothing Then ReDim plotIn.SPL.CG(settings.NumGroups)
        plotIn.XYData = plotData
        plotIn.InString = inputText
        plot.PlotSubType = settings.PlotSubType
        plot.ParseTextPrimary(inputText)
        BootstrapModule.DrawScatterPlot(plotIn, plot, New System.ComponentModel.BackgroundWorker)
    End Sub

    ''' <summary>
    ''' The scatter plot with error bars: the same drawing as DrawScatterMatrix, whose layout text
    ''' carries the X and Y error bar settings; the error input types are in settings.
    ''' </summary>
    Public Sub DrawScatterMatrixError(ByRef settings As ChartStructures.SpInParmsType, ByRef plotData() As ChartStructures.PlotArrayType, ByRef inputText As String)
        DrawScatterMatrix(settings, plotData, inputText)
    End Sub

End Module
End Namespace
