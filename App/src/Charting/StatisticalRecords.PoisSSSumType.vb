Namespace Charting
Partial Module StatisticalRecords

    ''' <summary>
    ''' The best model of one size found by a subset search: its R2, number of terms and the
    ''' number of active X columns (MX).
    ''' </summary>
    <Serializable()> _
    Public Structure PoisSSSumType
        Public R2 As Double
        Public NumTerms As Integer
        Public MX As Integer
    End Structure

End Module
End Namespace
