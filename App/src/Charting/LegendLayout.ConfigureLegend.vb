Namespace Charting
Partial Module LegendLayout
    ''' <summary>The legend's entries: one for each group it shows (GLab(1) onward with ShowGroup set).</summary>
    Public Sub ConfigureLegend(ByVal style As BRAVATRO.Enums._BarStyle, ByVal numFactors As Integer, ByRef legend As ChartStructures.LegendType)
        legend.NumEntries = 0
        If legend.GLab Is Nothing Then Exit Sub
        For i As Integer = 1 To legend.GLab.GetUpperBound(0)
            If legend.GLab(i).ShowGroup Then legend.NumEntries += 1
        Next
    End Sub
End Module
End Namespace
