Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>Binomial probabilities for the order-statistic (distribution-free) intervals.</summary>
    Partial Public Module ProbabilityFunctions

        ''' <summary>
        ''' For X ~ Binomial(n, p): kind 0 gives the lower tail P(X &lt;= k), any other kind the
        ''' upper tail P(X &gt;= k). The tolerance limits use kind 0, where P(X &lt;= n - 2r) is the
        ''' confidence that (x(r), x(n - r + 1)) covers a proportion p.
        ''' </summary>
        Public Function BinomialProbability(ByVal kind As Integer, ByVal k As Double, ByVal n As Double, ByVal p As Double) As Double
            Dim size As Integer = CInt(n)
            Dim sum As Double = 0
            For x As Integer = 0 To size
                If (kind = 0 AndAlso x <= k) OrElse (kind <> 0 AndAlso x >= k) Then
                    If p <= 0 Then
                        sum += If(x = 0, 1.0, 0.0)
                    ElseIf p >= 1 Then
                        sum += If(x = size, 1.0, 0.0)
                    Else
                        sum += Math.Exp(TableUtil.LogChoose(size, x) + x * Math.Log(p) + (size - x) * Math.Log(1 - p))
                    End If
                End If
            Next
            Return Math.Min(sum, 1.0)
        End Function

    End Module
End Namespace
