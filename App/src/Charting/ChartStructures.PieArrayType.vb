Namespace Charting
Partial Module ChartStructures
    ''' <summary>One slice of a pie chart: its group, the value (Y) and the position (X).</summary>
    <Serializable()> _
    Public Structure PieArrayType
        Public Group As Integer
        Public X As Double
        Public Y As Double
    End Structure
End Module
End Namespace
