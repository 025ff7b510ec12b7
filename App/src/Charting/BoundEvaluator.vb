Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>
    ''' Root searches for the score and exact confidence limits of two proportions
    ''' (EffectEstimator.ComputeLimits). args holds {0, successes 1, failures 1, successes 2,
    ''' failures 2, target, 0}; the limit is the parameter where the selector's statistic equals
    ''' the target (+|z| gives the lower limit, -|z| the upper; selectors 6 and 8 take z²).
    ''' </summary>
    Partial Module BoundEvaluator

        Private Const Missing As Double = -1.7E+308

        ''' <summary>
        ''' The root in [low, high] of the selector's statistic minus args(5), by bisection to
        ''' tolerance within maxIter steps; -1.7E+308 when the statistic does not cross the target
        ''' inside the bracket. Selectors: 3 difference (Farrington-Manning score), 103 difference
        ''' (Miettinen-Nurminen score), 19 ratio (Farrington-Manning), 119 ratio
        ''' (Miettinen-Nurminen), 6 and 8 ratio (Koopman's chi-square score against z²), 20 odds
        ''' ratio (exact conditional), 120 odds ratio (exact conditional, mid-P), 12 the z at which
        ''' the limit of method args(7) (lower when args(6) is 1) meets args(5), 17 and 18 the
        ''' difference where the score test's two- or one-sided p-value meets alpha (args laid out as
        ''' HypothesisTests.ComputeConfidenceLimits does). Other selectors
        ''' give -1.7E+308.
        ''' </summary>
        Public Function SolveRoot(ByVal selector As Integer, ByVal mode As Integer, ByVal low As Double, ByVal high As Double, ByVal tolerance As Double, ByVal args() As Double, ByVal maxIter As Integer) As Double
            Dim fLow As Double = Discrepancy(selector, low, args)
            Dim fHigh As Double = Discrepancy(selector, high, args)
            If Double.IsNaN(fLow) OrElse Double.IsNaN(fHigh) Then Return Missing
            If fLow = 0 Then Return low
            If fHigh = 0 Then Return high
            If Math.Sign(fLow) = Math.Sign(fHigh) Then Return Missing
            Dim middle As Double = (low + high) / 2
            For i As Integer = 1 To maxIter
                middle = (low + high) / 2
                Dim fMid As Double = Discrepancy(selector, middle, args)
                If Double.IsNaN(fMid) Then Return Missing
                If fMid = 0 Then Return middle
                If Math.Sign(fMid) = Math.Sign(fLow) Then
                    low = middle
                    fLow = fMid
                Else
                    high = middle
                End If
                If Math.Abs(high - low) < tolerance Then Exit For
            Next
            Return (low + high) / 2
        End Function

        Friend Function Discrepancy(ByVal selector As Integer, ByVal value As Double, ByVal args() As Double) As Double
            Dim x1 As Double = args(1), n1 As Double = args(1) + args(2)
            Dim x2 As Double = args(3), n2 As Double = args(3) + args(4)
            Dim target As Double = args(5)
            Select Case selector
                Case 3, 103
                    Return DifferenceScore(x1, n1, x2, n2, value, selector = 103) - target
                Case 19, 119
                    Return RatioScore(x1, n1, x2, n2, value, selector = 119) - target
                Case 6, 8
                    Return RatioChiSquare(x1, n1, x2, n2, value) - target
                Case 20, 120
                    Return ExactOddsTail(x1, n1, x2, n2, value, target, selector = 120)
                Case 17, 18
                    ' HypothesisTests' layout {0, x1, x2, failures 1, failures 2, zero method,
                    ' zero value, alpha}: the score test's p-value of the difference at value
                    ' (two-sided for 17, one-sided for 18) minus alpha. A zero method other than 0
                    ' adds the zero value to every cell when one of them is 0.
                    Dim c1 As Double = args(1), c2 As Double = args(3), c3 As Double = args(2), c4 As Double = args(4)
                    If args(5) <> 0 AndAlso (c1 = 0 OrElse c2 = 0 OrElse c3 = 0 OrElse c4 = 0) Then
                        c1 += args(6) : c2 += args(6) : c3 += args(6) : c4 += args(6)
                    End If
                    Dim z As Double = DifferenceScore(c1, c1 + c2, c3, c3 + c4, value, False)
                    Dim tail As Double = 1 - MathHelper2.NormalCdf(Math.Abs(z))
                    Return If(selector = 17, 2 * tail, tail) - args(7)
                Case 12
                    ' value is a z: the limit of method args(7) at that z (lower when args(6) is 1)
                    ' minus the bound args(5).
                    Dim limits As EquivalenceTests.ConLimType
                    EffectEstimator.ComputeLimits(CInt(args(7)), args(1), args(2), args(3), args(4), value, limits)
                    Dim limit As Double = If(args(6) = 1, limits.Lower, limits.Upper)
                    If limit = Missing Then Return Double.NaN
                    Return limit - target
                Case Else
                    Return Double.NaN
            End Select
        End Function

        ''' <summary>(p1 - p2 - delta) / SE under the restricted estimates for p1 - p2 = delta.</summary>
        Friend Function DifferenceScore(ByVal x1 As Double, ByVal n1 As Double, ByVal x2 As Double, ByVal n2 As Double, ByVal delta As Double, ByVal unbiased As Boolean) As Double
            Dim total As Double = n1 + n2
            ' Restricted maximum likelihood estimate of p2 (Miettinen and Nurminen's cubic)
            Dim l3 As Double = total
            Dim l2 As Double = (n1 + 2 * n2) * delta - total - x1 - x2
            Dim l1 As Double = (n2 * delta - total - 2 * x2) * delta + x1 + x2
            Dim l0 As Double = x2 * delta * (1 - delta)
            Dim q As Double = l2 ^ 3 / (3 * l3) ^ 3 - l1 * l2 / (6 * l3 * l3) + l0 / (2 * l3)
            Dim p As Double = Math.Sqrt(Math.Max(l2 * l2 / (3 * l3) ^ 2 - l1 / (3 * l3), 0))
            If q < 0 Then p = -p
            Dim p2 As Double
            If p = 0 Then
                p2 = -l2 / (3 * l3)
            Else
                Dim ratio As Double = Math.Max(-1, Math.Min(1, q / p ^ 3))
                p2 = 2 * p * Math.Cos((Math.PI + Math.Acos(ratio)) / 3) - l2 / (3 * l3)
            End If
            Dim p1 As Double = p2 + delta
            p1 = Math.Min(Math.Max(p1, 0), 1)
            p2 = Math.Min(Math.Max(p2, 0), 1)
            Dim variance As Double = p1 * (1 - p1) / n1 + p2 * (1 - p2) / n2
            If unbiased Then variance *= total / (total - 1)
            Dim diff As Double = x1 / n1 - x2 / n2 - delta
            If variance <= 0 Then Return If(diff > 0, 1.0E+300, If(diff < 0, -1.0E+300, 0.0))
            Return diff / Math.Sqrt(variance)
        End Function

        ''' <summary>Restricted maximum likelihood estimates of p1 and p2 under p1 = phi · p2.</summary>
        Private Sub RatioEstimates(ByVal x1 As Double, ByVal n1 As Double, ByVal x2 As Double, ByVal n2 As Double, ByVal phi As Double, ByRef p1 As Double, ByRef p2 As Double)
            Dim a As Double = (n1 + n2) * phi
            Dim b As Double = -(n1 * phi + x1 + n2 + x2 * phi)
            Dim c As Double = x1 + x2
            p2 = (-b - Math.Sqrt(Math.Max(b * b - 4 * a * c, 0))) / (2 * a)
            p1 = Math.Min(phi * p2, 1)
        End Sub

        ''' <summary>(p1 - phi · p2) / SE under the restricted estimates for p1 / p2 = phi.</summary>
        Friend Function RatioScore(ByVal x1 As Double, ByVal n1 As Double, ByVal x2 As Double, ByVal n2 As Double, ByVal phi As Double, ByVal unbiased As Boolean) As Double
            Dim p1, p2 As Double
            RatioEstimates(x1, n1, x2, n2, phi, p1, p2)
            Dim variance As Double = p1 * (1 - p1) / n1 + phi * phi * p2 * (1 - p2) / n2
            If unbiased Then variance *= (n1 + n2) / (n1 + n2 - 1)
            Dim diff As Double = x1 / n1 - phi * x2 / n2
            If variance <= 0 Then Return If(diff > 0, 1.0E+300, If(diff < 0, -1.0E+300, 0.0))
            Return diff / Math.Sqrt(variance)
        End Function

        ''' <summary>Koopman's chi-square score for p1 / p2 = phi.</summary>
        Private Function RatioChiSquare(ByVal x1 As Double, ByVal n1 As Double, ByVal x2 As Double, ByVal n2 As Double, ByVal phi As Double) As Double
            Dim p1, p2 As Double
            RatioEstimates(x1, n1, x2, n2, phi, p1, p2)
            Dim v1 As Double = n1 * p1 * (1 - p1), v2 As Double = n2 * p2 * (1 - p2)
            If v1 <= 0 OrElse v2 <= 0 Then Return 1.0E+300
            Return (x1 - n1 * p1) ^ 2 / v1 + (x2 - n2 * p2) ^ 2 / v2
        End Function

        ''' <summary>
        ''' Exact conditional tail of the first cell given the margins, at odds ratio psi, minus
        ''' the one-sided level 1 - Φ(|z|): the upper tail P(X ≥ x1) for a lower limit (target &gt; 0),
        ''' the lower tail P(X ≤ x1) for an upper limit, the observed table counting half under mid-P.
        ''' </summary>
        Private Function ExactOddsTail(ByVal x1 As Double, ByVal n1 As Double, ByVal x2 As Double, ByVal n2 As Double, ByVal psi As Double, ByVal target As Double, ByVal midP As Boolean) As Double
            Dim m1 As Double = x1 + x2
            Dim first As Integer = CInt(Math.Max(0, m1 - n2)), last As Integer = CInt(Math.Min(n1, m1))
            Dim logs(last - first) As Double
            Dim top As Double = Double.NegativeInfinity
            For k As Integer = first To last
                logs(k - first) = TableUtil.LogChoose(n1, k) + TableUtil.LogChoose(n2, m1 - k) + k * Math.Log(psi)
                top = Math.Max(top, logs(k - first))
            Next
            Dim total As Double = 0, tail As Double = 0, atObserved As Double = 0
            Dim upper As Boolean = target > 0
            For k As Integer = first To last
                Dim w As Double = Math.Exp(logs(k - first) - top)
                total += w
                If k = CInt(x1) Then
                    atObserved = w
                ElseIf (upper AndAlso k > x1) OrElse (Not upper AndAlso k < x1) Then
                    tail += w
                End If
            Next
            tail += If(midP, 0.5, 1.0) * atObserved
            Return tail / total - (1 - MathHelper2.NormalCdf(Math.Abs(target)))
        End Function

    End Module
End Namespace
