Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' One exact (hypergeometric) tail of a 2 x 2 table: the margins RowTotal1, RowTotal2 and
    ''' ColumnTotal1, the observed first cell CellValue, the tail (0 lower, 1 upper), the weight of
    ''' the observed table's own probability (1 counts it fully) and the resulting Probability.
    ''' </summary>
    Public Structure EvalPoint
        Public RowTotal1 As Double
        Public RowTotal2 As Double
        Public ColumnTotal1 As Double
        Public CellValue As Double
        Public Tail As Integer
        Public Weight As Double
        Public Probability As Double
    End Structure

End Module
End Namespace
