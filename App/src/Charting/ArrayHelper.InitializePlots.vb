Namespace Charting
Partial Module ArrayHelper

    ''' <summary>Plots 1 to count, each with the scatter plot's default settings.</summary>
    Public Sub InitializePlots(ByVal count As Integer, ByRef plots() As ChartStructures.ScatterPlotType)
        ReDim plots(count)
        For index As Integer = 1 To count
            plots(index).ApplyPlotSubType(0)
        Next index
    End Sub

End Module
End Namespace
