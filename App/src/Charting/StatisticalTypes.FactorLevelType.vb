Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>One line of a stem-and-leaf display: the depth, the stem and the leaves.</summary>
    Public Structure FactorLevelType
        Dim DepthText As String
        Dim StemText As String
        Dim LeafText As String
    End Structure

End Module
End Namespace
