Namespace Charting
    ''' <summary>
    ''' A rank score (Mann-Whitney form) or trend statistic over ordered levels: the statistic, its
    ''' variance and standard error, the continuity correction, the z value and its probabilities.
    ''' </summary>
    Public Structure ScoreStatistics
        Dim Statistic As Double
        Dim Variance As Double
        Dim StandardError As Double
        Dim Correction As Double
        Dim ZValue As Double
        Dim LowerProbability As Double
        Dim UpperProbability As Double
        Dim TwoSidedProbability As Double
    End Structure
End Namespace
