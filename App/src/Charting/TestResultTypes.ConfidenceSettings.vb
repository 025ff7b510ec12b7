Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The test of a one-sample analysis against a hypothesized mean: the hypothesized value
    ''' (Tolerance; the paired analysis names it SecondaryAlpha: one value under two names, as the
    ''' T² baseline and the rank tests' hypothesized value show), the significance level, and the
    ''' results of the t test (T) and of the z test with a known standard deviation (Z).
    ''' </summary>
    Public Structure ConfidenceSettings
        Public Tolerance As Double
        Public SignificanceLevel As Double
        Public T As Ttest1Type
        Public Z As Ttest1Type

        Public Property SecondaryAlpha As Double
            Get
                Return Tolerance
            End Get
            Set(value As Double)
                Tolerance = value
            End Set
        End Property
    End Structure

End Module
End Namespace
