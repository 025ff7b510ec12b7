Namespace Charting
Partial Module LegendLayout

    ''' <summary>
    ''' A line legend entry of a life-data plot: the group's line with its symbol. The data tick mark
    ''' (the censoring mark of the curve) is not part of the legend sample.
    ''' </summary>
    Friend Sub DrawLegendEntry(ByVal kind As Integer, ByVal pass As Integer, ByVal labelIndex As Integer, ByRef column As Integer, ByVal entryText As String, ByVal isFirst As Boolean, ByVal isLast As Boolean, ByRef legend As ChartStructures.LegendType, ByRef lineFormat As ChartStructures.LineStructure, ByRef symbol As ChartStructures.SymbolStructure, ByRef dataTick As ChartStructures.TickmarkStructure, ByRef gr As System.Drawing.Graphics)
        DrawLegendEntry(kind, pass, labelIndex, column, entryText, isFirst, isLast, legend, lineFormat, symbol, gr)
    End Sub

End Module
End Namespace
