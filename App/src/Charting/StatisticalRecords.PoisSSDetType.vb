Namespace Charting
Partial Module StatisticalRecords

    ''' <summary>
    ''' One step of a stepwise or subset search: the action taken, the variable entered (Varin) and
    ''' removed (VarOut), the R2 reached, the model index MX and its number of terms.
    ''' </summary>
    <Serializable()> _
    Public Structure PoisSSDetType
        Public Action As Integer
        Public Varin As Integer
        Public VarOut As Integer
        Public R2 As Double
        Public MX As Integer
        Public NumTerms As Integer
    End Structure

End Module
End Namespace
