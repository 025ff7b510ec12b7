Namespace Charting
Partial Module WeibullCalculations

    ''' <summary>
    ''' Profile score of the beta likelihood in q. The likelihood equations of Beta(p, q) are
    ''' ψ(p) - ψ(p+q) = meanLog1 (the mean of ln x) and ψ(q) - ψ(p+q) = meanLog2 (the mean of
    ''' ln(1-x)). For the given q the first equation is solved for p, which is returned, and the
    ''' result is the residual of the second: negative when q is too small, positive when too large.
    ''' </summary>
    Function BetaScoreFunction(ByVal q As Double, ByVal meanLog1 As Double, ByVal meanLog2 As Double, ByRef p As Double) As Double
        ' ψ(p) - ψ(p+q) rises with p from -infinity toward 0, so bisection on ln p finds the root.
        Dim lowLog As Double = Math.Log(0.00000001)
        Dim highLog As Double = Math.Log(100000000.0)
        Dim midLog As Double
        Dim i As Integer
        For i = 1 To 200
            midLog = (lowLog + highLog) / 2
            p = Math.Exp(midLog)
            If Digamma(p) - Digamma(p + q) < meanLog1 Then
                lowLog = midLog
            Else
                highLog = midLog
            End If
            If highLog - lowLog < 0.000000000001 Then Exit For
        Next i
        p = Math.Exp((lowLog + highLog) / 2)
        Return Digamma(q) - Digamma(p + q) - meanLog2
    End Function

    ''' <summary>
    ''' Log likelihood of Beta(p, q) for count values on the 0..1 scale, given the sums of ln x
    ''' (sumLog1) and of ln(1-x) (sumLog2): (p-1)·sumLog1 + (q-1)·sumLog2 - count·ln B(p, q).
    ''' </summary>
    Function BetaLogLikelihood(ByVal p As Double, ByVal q As Double, ByVal sumLog1 As Double, ByVal sumLog2 As Double, ByVal count As Double) As Double
        Dim logBeta As Double = MathHelper2.LogGamma(p) + MathHelper2.LogGamma(q) - MathHelper2.LogGamma(p + q)
        Return (p - 1) * sumLog1 + (q - 1) * sumLog2 - count * logBeta
    End Function

    ''' <summary>Digamma ψ(x) for x &gt; 0: recurrence up to 6, then the asymptotic series.</summary>
    Private Function Digamma(ByVal x As Double) As Double
        Dim result As Double = 0
        While x < 6
            result -= 1.0 / x
            x += 1.0
        End While
        Dim y As Double = 1.0 / (x * x)
        result += Math.Log(x) - 0.5 / x - y * (1.0 / 12.0 - y * (1.0 / 120.0 - y * (1.0 / 252.0 - y * (1.0 / 240.0 - y / 132.0))))
        Return result
    End Function

End Module
End Namespace
