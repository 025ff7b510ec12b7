Namespace Charting
Partial Module ChartStructures
    ''' <summary>What the pie chart dialog edits: the plot's settings, its settings text and the slices.</summary>
    Public Structure PieChartInType
        Public InString As String
        Public SPL As SpInParmsType
        Public XYData() As PieArrayType
    End Structure
End Module
End Namespace
