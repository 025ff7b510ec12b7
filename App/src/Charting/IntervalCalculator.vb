Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>Standard errors and intervals for the cell means of a two-period crossover layout.</summary>
    Partial Module IntervalCalculator

        ''' <summary>
        ''' For two cells of n1 and n2 values with standard deviations sd1 and sd2: pooledSD is
        ''' sqrt(((n1 - 1) sd1² + (n2 - 1) sd2²) / (n1 + n2 - 2)) and standardError the standard
        ''' error of the unweighted average of the two cell means, pooledSD / 2 · sqrt(1/n1 + 1/n2).
        ''' Both are -1.7E+308 when a cell is empty, a deviation is missing or no degrees of
        ''' freedom remain.
        ''' </summary>
        Public Sub ComputePooledStdError(ByVal n1 As Double, ByVal sd1 As Double, ByVal n2 As Double, ByVal sd2 As Double, ByRef pooledSD As Double, ByRef standardError As Double)
            pooledSD = -1.7E+308
            standardError = -1.7E+308
            If n1 <= 0 OrElse n2 <= 0 OrElse n1 + n2 - 2 <= 0 OrElse sd1 = -1.7E+308 OrElse sd2 = -1.7E+308 Then Return
            pooledSD = Math.Sqrt(((n1 - 1) * sd1 * sd1 + (n2 - 1) * sd2 * sd2) / (n1 + n2 - 2))
            standardError = pooledSD / 2 * Math.Sqrt(1 / n1 + 1 / n2)
        End Sub

    End Module
End Namespace
