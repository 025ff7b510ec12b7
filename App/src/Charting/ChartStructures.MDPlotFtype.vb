Namespace Charting
Partial Module ChartStructures

    ''' <summary>The format settings of a multi-plot panel (ProbPlotSettings and ScatterPlotReport hold one; none of its members is read yet).</summary>
    Public Class MDPlotFtype
    End Class

End Module
End Namespace
