Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module ScoreEvaluator

        ' The score statistics of a 2 x 2 record (successes Measure21 of Measure15, Measure23 of
        ' Measure16) against the hypothesised difference, ratio or odds ratio, returned in DY.
        ' NFlag 0 takes the Farrington-Manning variance; another NFlag multiplies it by
        ' N / (N - 1) as Miettinen and Nurminen do.

        ''' <summary>The score statistic of p1 - p2 against Delta in DY.</summary>
        Public Sub P2TestDifference(ByRef score As StatTypes.P2ScoreType)
            If score.T.Measure01 = 0 Then TableUtil.CompleteTable(score.T)
            score.DY = BoundEvaluator.DifferenceScore(score.T.Measure21, score.T.Measure15, score.T.Measure23, score.T.Measure16, score.Delta, score.NFlag <> 0)
        End Sub

        ''' <summary>The score statistic of p1 / p2 against Ratio in DY.</summary>
        Public Sub P2TestRatio(ByRef score As StatTypes.P2ScoreType)
            If score.T.Measure01 = 0 Then TableUtil.CompleteTable(score.T)
            score.DY = BoundEvaluator.RatioScore(score.T.Measure21, score.T.Measure15, score.T.Measure23, score.T.Measure16, score.Ratio, score.NFlag <> 0)
        End Sub

        ''' <summary>
        ''' The score statistic of the odds ratio against OddsRatio in DY: the first cell less its
        ''' expectation under the restricted estimates (same total of successes, odds ratio
        ''' OddsRatio), over its standard error. Cells 10/20 and 5/20 against 1 give 1.63.
        ''' </summary>
        Public Sub P2TestOR(ByRef score As StatTypes.P2ScoreType)
            If score.T.Measure01 = 0 Then TableUtil.CompleteTable(score.T)
            Dim x1 As Double = score.T.Measure21, n1 As Double = score.T.Measure15
            Dim x2 As Double = score.T.Measure23, n2 As Double = score.T.Measure16
            Dim psi As Double = score.OddsRatio
            Dim m As Double = x1 + x2
            ' p2 solves n2 (psi - 1) p2² + (n1 psi + n2 - m (psi - 1)) p2 - m = 0 in [0, 1].
            Dim b As Double = n1 * psi + n2 - m * (psi - 1)
            Dim p2 As Double = 0
            If m > 0 Then p2 = 2 * m / (b + Math.Sqrt(Math.Max(b * b + 4 * n2 * (psi - 1) * m, 0)))
            Dim p1 As Double = psi * p2 / (1 + p2 * (psi - 1))
            Dim v1 As Double = n1 * p1 * (1 - p1), v2 As Double = n2 * p2 * (1 - p2)
            Dim diff As Double = x1 - n1 * p1
            If v1 <= 0 OrElse v2 <= 0 Then
                score.DY = If(diff > 0, 1.0E+300, If(diff < 0, -1.0E+300, 0.0))
                Exit Sub
            End If
            Dim variance As Double = 1 / (1 / v1 + 1 / v2)
            If score.NFlag <> 0 Then variance *= (n1 + n2) / (n1 + n2 - 1)
            score.DY = diff / Math.Sqrt(variance)
        End Sub

    End Module
End Namespace
