Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The chi-square test of a 2 x 2 table: the statistic, its probability level, the level
    ''' Alpha it is judged at and the decision, and the difference of the two row proportions.
    ''' </summary>
    Public Structure Chi2TestType
        Public Chi2 As Double
        Public ProbLevel As Double
        Public Alpha As Double
        Public Decision As String
        Public Value As Double
    End Structure

End Module
End Namespace
