Namespace Charting
Partial Module WeibullFunctions

    ''' <summary>
    ''' The p point of the distribution of the rank-th of total ordered uniform values, a
    ''' Beta(rank, total - rank + 1) variable; p = 0.5 gives the exact median rank (rank 1 of 10:
    ''' 1 - 0.5^(1/10) = 0.0670). Fractional ranks (adjusted for censoring) are allowed.
    ''' </summary>
    Public Function MedianRank(ByVal p As Double, ByVal rank As Double, ByVal total As Double) As Double
        Return MathHelper2.InverseIncompleteBeta(p, rank, total - rank + 1)
    End Function

End Module
End Namespace
