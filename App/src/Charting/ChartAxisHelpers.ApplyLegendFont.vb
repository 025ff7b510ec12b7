Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>
    ''' The legend's group labels that have no font of their own (CustomFont 0) take the legend font,
    ''' number font (SetLegendFont).
    ''' </summary>
    Public Sub ApplyLegendFont(ByVal font As Integer, ByRef plot As ChartStructures.ScatterPlotType)
        If plot.Legend.GLab Is Nothing Then Exit Sub
        For grp As Integer = 0 To plot.Legend.GLab.GetUpperBound(0)
            If plot.Legend.GLab(grp).CustomFont = 0 Then plot.Legend.GLab(grp).TxT.Font = PlotFont(font)
        Next grp
    End Sub

End Module
End Namespace
