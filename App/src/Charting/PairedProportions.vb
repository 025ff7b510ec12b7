Namespace Charting
''' <summary>
''' The statistics of two correlated (paired) proportions that Props2corr2014 prints. The table
''' holds the counts n11, n12, n21, n22 (Proportions.Proportion1 to 4) of the pairs; the two
''' proportions are P1 = (n11 + n12) / n and P2 = (n11 + n21) / n.
''' </summary>
Partial Module PairedProportions

    Private Const Missing As Double = -1.7E+308

    ''' <summary>
    ''' Fills every estimate, interval and test of the report from the counts and the settings that
    ''' Props2corr2014 read in: the difference D0 (NullDifference.Value), the ratio R0
    ''' (SecondRate.Value), the equivalence bounds (FirstRange, SecondRange), alpha and the critical
    ''' values. Differences: score (Tango 1998), hybrid score (Newcombe 1998), Wald and Wald with
    ''' continuity correction; tests of D0: score (McNemar's test when D0 = 0), score with continuity
    ''' correction, exact binomial (D0 = 0 only) and Wald. Ratios: score (Tang, Tang and Chan 2003)
    ''' and the Wald interval of the log ratio. Equivalence: two one-sided score tests.
    ''' </summary>
    Public Sub ComputePairedProportionStatistics(ByRef co As Context.ColumnOptionsType)
        Dim a As Double = co.Proportions.Proportion1, b As Double = co.Proportions.Proportion2
        Dim c As Double = co.Proportions.Proportion3, d As Double = co.Proportions.Proportion4
        Dim n As Double = a + b + c + d
        Dim p1 As Double = (a + b) / n, p2 As Double = (a + c) / n
        Dim alpha As Double = co.Alpha2

        co.Proportion1 = p1 : co.Proportion2 = p2
        co.Rho.Value = p1 : co.Z.Value = p2
        co.FirstProportion.Value = p1 : co.SecondProportion.Value = p2
        co.FirstNumber.Value = p1 : co.SecondNumber.Value = p2
        co.Difference.Value = p1 - p2
        co.AlphaLabel = co.AlphaText
        co.ConfidenceLabel = co.ConfidenceText
        co.StatisticLabel = co.ConfidenceText
        co.Suffix = co.AdjustedConfidenceText

        ' Intervals at the confidence level and, for the equivalence sections, at 1 - 2 alpha.
        Dim zc As Double = co.CriticalValue
        co.FirstInterval = DifferenceScoreInterval(b, c, n, zc)
        co.SecondInterval = NewcombeInterval(a, b, c, d, zc)
        co.ThirdInterval = WaldInterval(b, c, n, zc, 0)
        co.FourthInterval = WaldInterval(b, c, n, zc, 1 / n)
        co.FifthEstimate = RatioScoreInterval(a, b, c, n, zc)
        co.SixthEstimate = LogRatioInterval(a, b, c, zc)
        co.DifferenceInterval = DifferenceScoreInterval(b, c, n, co.AbsoluteAlpha)
        co.RatioInterval = RatioScoreInterval(a, b, c, n, co.AbsoluteAlpha)

        ' Tests of the difference D0: two-sided (method 0), upper tail (the one-sided sections).
        Dim d0 As Double = co.NullDifference.Value
        Dim zs As Double = DifferenceScoreZ(b, c, n, d0)
        co.SeventhSample = TestResult(d0, zs, TwoSided(zs), alpha)
        Dim zcc As Double = Missing
        Dim sd As Double = DifferenceScoreSD(b, c, n, d0)
        If sd > 0 Then zcc = Math.Sign(b - c - n * d0) * Math.Max(Math.Abs(b - c - n * d0) - 1, 0) / sd
        co.SixthSample = TestResult(d0, zcc, TwoSided(zcc), alpha)
        co.FifthSample = TestResult(d0, If(d0 = 0, b, Missing), ExactMcNemar(b, c, d0), alpha)
        Dim zw As Double = Missing
        Dim se As Double = Math.Sqrt(Math.Max((b + c) - (b - c) ^ 2 / n, 0)) / n
        If se > 0 Then zw = (p1 - p2 - d0) / se
        co.ThirdSample = TestResult(d0, zw, TwoSided(zw), alpha)
        co.SecondSample = TestResult(d0, zs, UpperTail(zs), alpha)
        co.FourthSample = TestResult(d0, zw, UpperTail(zw), alpha)

        ' Tests of the ratio R0: two-sided, upper tail and lower tail.
        Dim r0 As Double = co.SecondRate.Value
        Dim zr As Double = RatioScoreZ(a, b, c, n, r0)
        co.FirstRate = TestResult(r0, zr, TwoSided(zr), alpha)
        co.SecondRate = TestResult(r0, zr, UpperTail(zr), alpha)
        co.ThirdRate = TestResult(r0, zr, If(zr = Missing, Missing, MathHelper2.NormalCdf(zr)), alpha)

        ' Equivalence of the difference: H0 D <= LowBound and H0 D >= UpBound, each at alpha.
        Dim zl As Double = DifferenceScoreZ(b, c, n, co.FirstRange.LowBound)
        Dim zu As Double = DifferenceScoreZ(b, c, n, co.FirstRange.UpBound)
        co.FirstTest.Statistic = zl : co.FirstTest.Probability = UpperTail(zl)
        co.SecondTest.Statistic = zu : co.SecondTest.Probability = If(zu = Missing, Missing, MathHelper2.NormalCdf(zu))
        co.FirstRange.CI = co.DifferenceInterval
        EquivalenceResult(co.FirstRange, co.FirstTest.Probability, co.SecondTest.Probability)

        ' Equivalence of the ratio, with its bounds in SecondRange.
        zl = RatioScoreZ(a, b, c, n, co.SecondRange.LowBound)
        zu = RatioScoreZ(a, b, c, n, co.SecondRange.UpBound)
        co.FirstGroup.Estimate = zl : co.FirstGroup.Tolerance = UpperTail(zl)
        co.SecondGroup.Estimate = zu : co.SecondGroup.Tolerance = If(zu = Missing, Missing, MathHelper2.NormalCdf(zu))
        co.SecondRange.CI = co.RatioInterval
        EquivalenceResult(co.SecondRange, co.FirstGroup.Tolerance, co.SecondGroup.Tolerance)
    End Sub

    ' One test with every name the report reads it under; the decision compares p with alpha.
    Private Function TestResult(ByVal value As Double, ByVal stat As Double, ByVal p As Double, ByVal alpha As Double) As Context.ColumnTestType
        Dim t As Context.ColumnTestType
        t.Value = value : t.Level = value : t.Proportion = value : t.AlphaLevel = alpha
        t.Statistic = stat : t.TestStatistic = stat : t.Ts = stat
        t.PValue = p : t.Prob = p : t.ProbLevel = p
        t.Decision = Decision(p, alpha)
        Return t
    End Function

    Private Function Decision(ByVal p As Double, ByVal alpha As Double) As String
        If p = Missing Then Return System.String.Empty
        Return If(p < alpha, StringTable2.GetText(275725), StringTable2.GetText(275732))
    End Function

    Private Sub EquivalenceResult(ByRef range As Context.ColumnRangeType, ByVal pLower As Double, ByVal pUpper As Double)
        range.PValue = If(pLower = Missing Or pUpper = Missing, Missing, Math.Max(pLower, pUpper))
        range.Decision = Decision(range.PValue, range.Alpha)
    End Sub

    Private Function TwoSided(ByVal z As Double) As Double
        If z = Missing Then Return Missing
        Return 2 * MathHelper2.NormalCdf(-Math.Abs(z))
    End Function

    Private Function UpperTail(ByVal z As Double) As Double
        If z = Missing Then Return Missing
        Return MathHelper2.NormalCdf(-z)
    End Function

    ' Standard deviation of n12 - n21 when the difference is d0, from the constrained maximum
    ' likelihood estimate of p21 (Tango 1998).
    Private Function DifferenceScoreSD(ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal d0 As Double) As Double
        Dim w As Double = -b - c + (2 * n - b + c) * d0
        Dim p21 As Double = (Math.Sqrt(w * w + 8 * n * c * d0 * (1 - d0)) - w) / (4 * n)
        Return Math.Sqrt(Math.Max(n * (2 * p21 + d0 * (1 - d0)), 0))
    End Function

    Private Function DifferenceScoreZ(ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal d0 As Double) As Double
        Dim sd As Double = DifferenceScoreSD(b, c, n, d0)
        If sd <= 0 Then Return Missing
        Return (b - c - n * d0) / sd
    End Function

    ' Score statistic of the ratio P1 / P2 = r0 (Tang, Tang and Chan 2003).
    Private Function RatioScoreZ(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal r0 As Double) As Double
        If r0 <= 0 Then Return Missing
        Dim qa As Double = n * (1 + r0)
        Dim qb As Double = (a + c) * r0 * r0 - (a + b + 2 * c)
        Dim qc As Double = c * (1 - r0) * (a + b + c) / n
        Dim p21 As Double = (-qb + Math.Sqrt(Math.Max(qb * qb - 4 * qa * qc, 0))) / (2 * qa)
        Dim v As Double = n * (1 + r0) * p21 + (a + b + c) * (r0 - 1)
        If v <= 0 Then Return Missing
        Return (a + b - r0 * (a + c)) / Math.Sqrt(v)
    End Function

    ' Inverts the difference score test: the limits where the statistic equals +z and -z.
    Private Function DifferenceScoreInterval(ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal z As Double) As Context.ColumnEstimateType
        Dim e As Context.ColumnEstimateType
        e.Value = (b - c) / n
        e.Lower = Root(Function(x) DifferenceScoreZ(b, c, n, x), z, -1, e.Value)
        e.Upper = Root(Function(x) DifferenceScoreZ(b, c, n, x), -z, e.Value, 1)
        Return e
    End Function

    ' Inverts the ratio score test, searching on the log scale.
    Private Function RatioScoreInterval(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal z As Double) As Context.ColumnEstimateType
        Dim e As Context.ColumnEstimateType
        If a + c <= 0 Then
            e.Value = Missing : e.Lower = Missing : e.Upper = Missing
            Return e
        End If
        e.Value = (a + b) / (a + c)
        If a + b <= 0 Then
            e.Lower = 0
        Else
            e.Lower = Math.Exp(Root(Function(x) RatioScoreZ(a, b, c, n, Math.Exp(x)), z, -30, Math.Log(e.Value)))
        End If
        e.Upper = Math.Exp(Root(Function(x) RatioScoreZ(a, b, c, n, Math.Exp(x)), -z, If(a + b > 0, Math.Log(e.Value), -30), 30))
        Return e
    End Function

    ' Bisection for f(x) = target on [lo, hi], f decreasing; a missing value counts as beyond the
    ' target on the side of the nearer end.
    Private Function Root(ByVal f As System.Func(Of Double, Double), ByVal target As Double, ByVal lo As Double, ByVal hi As Double) As Double
        Dim a As Double = lo, b As Double = hi
        For i As Integer = 1 To 200
            Dim m As Double = (a + b) / 2
            Dim v As Double = f(m)
            If v = Missing Then v = If(m - lo < hi - m, Double.MaxValue, -Double.MaxValue)
            If v > target Then a = m Else b = m
        Next i
        Return (a + b) / 2
    End Function

    Private Function WaldInterval(ByVal b As Double, ByVal c As Double, ByVal n As Double, ByVal z As Double, ByVal correction As Double) As Context.ColumnEstimateType
        Dim e As Context.ColumnEstimateType
        e.Value = (b - c) / n
        Dim half As Double = z * Math.Sqrt(Math.Max((b + c) - (b - c) ^ 2 / n, 0)) / n + correction
        e.Lower = Math.Max(e.Value - half, -1)
        e.Upper = Math.Min(e.Value + half, 1)
        Return e
    End Function

    ' Newcombe's (1998) hybrid score interval from the Wilson limits of P1 and P2 and the phi
    ' correlation of the table.
    Private Function NewcombeInterval(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal z As Double) As Context.ColumnEstimateType
        Dim n As Double = a + b + c + d
        Dim p1 As Double = (a + b) / n, p2 As Double = (a + c) / n
        Dim l1, u1, l2, u2 As Double
        Wilson(p1, n, z, l1, u1)
        Wilson(p2, n, z, l2, u2)
        Dim den As Double = (a + b) * (c + d) * (a + c) * (b + d)
        Dim phi As Double = If(den > 0, (a * d - b * c) / Math.Sqrt(den), 0)
        Dim e As Context.ColumnEstimateType
        e.Value = p1 - p2
        e.Lower = e.Value - Math.Sqrt(Math.Max((p1 - l1) ^ 2 - 2 * phi * (p1 - l1) * (u2 - p2) + (u2 - p2) ^ 2, 0))
        e.Upper = e.Value + Math.Sqrt(Math.Max((u1 - p1) ^ 2 - 2 * phi * (u1 - p1) * (p2 - l2) + (p2 - l2) ^ 2, 0))
        Return e
    End Function

    Private Sub Wilson(ByVal p As Double, ByVal n As Double, ByVal z As Double, ByRef lower As Double, ByRef upper As Double)
        Dim centre As Double = 2 * n * p + z * z
        Dim half As Double = z * Math.Sqrt(z * z + 4 * n * p * (1 - p))
        lower = (centre - half) / (2 * (n + z * z))
        upper = (centre + half) / (2 * (n + z * z))
    End Sub

    ' Wald interval of the log of P1 / P2: Var(log ratio) = (n12 + n21) / ((n11 + n12)(n11 + n21)).
    Private Function LogRatioInterval(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal z As Double) As Context.ColumnEstimateType
        Dim e As Context.ColumnEstimateType
        If a + b <= 0 Or a + c <= 0 Then
            e.Value = Missing : e.Lower = Missing : e.Upper = Missing
            Return e
        End If
        e.Value = (a + b) / (a + c)
        Dim se As Double = Math.Sqrt((b + c) / ((a + b) * (a + c)))
        e.Lower = e.Value * Math.Exp(-z * se)
        e.Upper = e.Value * Math.Exp(z * se)
        Return e
    End Function

    ' Exact two-sided McNemar test: n12 given n12 + n21 is binomial with probability 1/2.
    Private Function ExactMcNemar(ByVal b As Double, ByVal c As Double, ByVal d0 As Double) As Double
        Dim m As Double = b + c
        If d0 <> 0 Or m <= 0 Or b <> Math.Floor(b) Or c <> Math.Floor(c) Then Return Missing
        Dim pk As Double = Math.Exp(-m * Math.Log(2))
        Dim below As Double = 0, above As Double = 0
        For k As Integer = 0 To CInt(m)
            If k <= b Then below += pk
            If k >= b Then above += pk
            pk = pk * (m - k) / (k + 1)
        Next k
        Return Math.Min(1, 2 * Math.Min(below, above))
    End Function

End Module
End Namespace
