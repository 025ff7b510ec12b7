Namespace Charting
Partial Module Network

    ''' <summary>
    ''' One arc of a network problem, read from a data row (RowNumber, or ParentRow in the
    ''' maximal-flow problem): its end nodes as indices (StartNode/EndNode, FromNode/ToNode,
    ''' FromObs/ToObs) and as the cell values they came from (StartLabel/EndLabel,
    ''' FromValue/ToValue, FromK/ToK), its length, cost or capacity, the flow found and whether
    ''' the shortest route uses it; the flow's bounds in the transshipment problem.
    ''' </summary>
    Public Structure Arc
        Public RowNumber As Integer
        Public ParentRow As Integer
        Public StartNode As Integer
        Public EndNode As Integer
        Public FromNode As Integer
        Public ToNode As Integer
        Public FromObs As Integer
        Public ToObs As Integer
        Public StartLabel As Object
        Public EndLabel As Object
        Public FromValue As Object
        Public ToValue As Object
        Public FromK As Object
        Public ToK As Object
        Public Distance As Double
        Public Cost As Double
        Public Capacity As Double
        Public Flow As Double
        Public Used As Integer
        Public UpperLimit As Double
        Public LowerLimit As Double
    End Structure

End Module
End Namespace
