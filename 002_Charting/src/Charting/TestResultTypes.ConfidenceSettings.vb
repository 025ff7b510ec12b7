Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The confidence settings of a one-sample analysis: the tolerance and the significance level
    ''' its intervals and tests are computed for, and the second level some tests use
    ''' (SecondaryAlpha).
    ''' </summary>
    Public Structure ConfidenceSettings
        Public Tolerance As Double
        Public SignificanceLevel As Double
        Public SecondaryAlpha As Double
    End Structure

End Module
End Namespace
