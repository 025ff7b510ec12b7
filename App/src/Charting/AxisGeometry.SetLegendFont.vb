Namespace Charting
Partial Module AxisGeometry

    ''' <summary>The legend font: font gets the number (GetFontColor) of the font of the plot's legend label.</summary>
    Public Sub SetLegendFont(ByRef font As Integer, ByRef plot As ChartStructures.ScatterPlotType)
        ChartAxisHelpers.GetFontColor(plot.Legend.Label.Font, font)
    End Sub

End Module
End Namespace
