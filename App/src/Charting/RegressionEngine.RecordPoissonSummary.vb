Namespace Charting
Partial Module RegressionEngine

    ''' <summary>
    ''' Stores the best model of size sizeIndex found so far: its R2, number of terms and active X
    ''' columns. summaries must already reach sizeIndex.
    ''' </summary>
    Public Sub RecordPoissonSummary(ByVal sizeIndex As Integer, ByVal r2 As Double, ByVal termCount As Integer, ByVal mx As Integer, ByRef summaries() As StatisticalRecords.PoisSSSumType)
        summaries(sizeIndex).R2 = r2
        summaries(sizeIndex).NumTerms = termCount
        summaries(sizeIndex).MX = mx
    End Sub

End Module
End Namespace
