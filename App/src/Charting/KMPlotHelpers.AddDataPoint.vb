Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>Adds a point with no confidence limits (lower and upper missing) and no censoring.</summary>
    Friend Sub AddDataPoint(ByVal x As Double, ByVal y As Double, ByRef plotLineData As ChartStructures.LinePlotDataType)
        AddDataPoint(x, y, -1.7E+308, -1.7E+308, 0, plotLineData)
    End Sub

End Module
End Namespace
