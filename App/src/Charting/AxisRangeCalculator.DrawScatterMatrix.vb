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

        ' The drawing reads each group's count from CG (RoutineSet 0); a plain scatter plot's callers
        ' fill no fit groups, so the counts are those of its rows.
        If settings.CG Is Nothing Then
            ReDim settings.CG(settings.NumGroups)
            For row As Integer = 1 To Math.Min(settings.NumRows, plotData.GetUpperBound(0))
                If plotData(row).Group >= 0 And plotData(row).Group <= settings.NumGroups Then settings.CG(plotData(row).Group).NumObs += 1
            Next row
        End If
        plotIn.SPL = settings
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
