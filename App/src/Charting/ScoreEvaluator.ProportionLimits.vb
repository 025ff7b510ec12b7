Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module ScoreEvaluator

        ''' <summary>
        ''' Confidence limits of the proportion x / n at z (either sign, as in
        ''' EffectEstimator.ComputeLimits): method 0 the simple (Wald) limits widened by
        ''' correction / n, 1 the score (Wilson) limits, 2 the exact (Clopper-Pearson) limits at
        ''' the tail 1 - Φ(|z|). Limits stay in [0, 1]; n not positive or another method leaves
        ''' every field -1.7E+308. 8 of 20 at z 1.96 gives 0.4 with score limits 0.219 and 0.613.
        ''' </summary>
        Public Sub ComputeProportionLimits(ByVal method As Integer, ByVal x As Double, ByVal n As Double, ByVal correction As Double, ByVal z As Double, ByRef limits As EquivalenceTests.ConLimType)
            limits.Value = -1.7E+308
            limits.Lower = -1.7E+308
            limits.Upper = -1.7E+308
            limits.SE = -1.7E+308
            If n <= 0 Then Exit Sub
            z = Math.Abs(z)
            Dim p As Double = x / n
            Select Case method
                Case 0
                    limits.SE = Math.Sqrt(p * (1 - p) / n)
                    limits.Lower = p - z * limits.SE - correction / n
                    limits.Upper = p + z * limits.SE + correction / n
                Case 1
                    limits.SE = Math.Sqrt(p * (1 - p) / n)
                    Dim centre As Double = (p + z * z / (2 * n)) / (1 + z * z / n)
                    Dim half As Double = z * Math.Sqrt(p * (1 - p) / n + z * z / (4 * n * n)) / (1 + z * z / n)
                    limits.Lower = centre - half
                    limits.Upper = centre + half
                Case 2
                    limits.SE = Math.Sqrt(p * (1 - p) / n)
                    Dim tail As Double = 1 - MathHelper2.NormalCdf(z)
                    limits.Lower = If(x <= 0, 0.0, MathHelper2.InverseIncompleteBeta(tail, x, n - x + 1))
                    limits.Upper = If(x >= n, 1.0, MathHelper2.InverseIncompleteBeta(1 - tail, x + 1, n - x))
                Case Else
                    Exit Sub
            End Select
            limits.Value = p
            limits.Lower = Math.Max(limits.Lower, 0)
            limits.Upper = Math.Min(limits.Upper, 1)
        End Sub

    End Module
End Namespace
