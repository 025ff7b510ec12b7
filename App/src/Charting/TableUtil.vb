Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>Helpers for 2 x 2 and r x c table computations.</summary>
    Partial Module TableUtil

        ''' <summary>ln C(n, k), the log of the number of ways to choose k of n; -1E+300 when k is outside 0..n.</summary>
        Public Function LogChoose(ByVal n As Double, ByVal k As Double) As Double
            If k < 0 OrElse k > n OrElse n < 0 Then Return -1.0E+300
            Return MathHelper2.LogGamma(n + 1) - MathHelper2.LogGamma(k + 1) - MathHelper2.LogGamma(n - k + 1)
        End Function

    End Module
End Namespace
