Namespace Charting
Partial Module LineRenderer

    ''' <summary>Whether the data point (x, y) lies within the plot's X and Y ranges (Meta's Min and Max at iX and iY, ends included).</summary>
    Friend Function IsInPlotArea(ByVal x As Double, ByVal y As Double, ByVal meta As ChartStructures.MetaType) As Boolean
        Return AxisRangeCalculator.IsWithin(x, meta.Min(meta.iX), meta.Max(meta.iX)) AndAlso AxisRangeCalculator.IsWithin(y, meta.Min(meta.iY), meta.Max(meta.iY))
    End Function

End Module
End Namespace
