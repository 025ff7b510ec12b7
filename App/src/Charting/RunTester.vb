Namespace Charting
''' <summary>
''' The one-sample rank tests of a WilcoxonType: the Wilcoxon signed-rank test of the values
''' against a hypothesized median (normal approximation with and without continuity correction,
''' and the exact distribution of the rank sum) and the sign test against the hypothesized
''' probability HypoProb. Values are used from index 1.
''' </summary>
Partial Module RunTester

    ''' <summary>Clears a test: counts 0, every statistic and probability -1.7E+308, HypoProb 0.5.</summary>
    Public Sub InitWilcoxon(ByRef w As PassMarkovModule.WilcoxonType)
        Dim none As TestResultTypes.Hypo2Type
        none.Lower = -1.7E+308 : none.Upper = -1.7E+308 : none.Both = -1.7E+308
        w = New PassMarkovModule.WilcoxonType
        w.HypoProb = 0.5
        w.SumRanks = 0 : w.NumTieSets = 0 : w.NumZeros = 0 : w.Numlowers = 0 : w.Numuppers = 0
        w.MeanRanks = -1.7E+308 : w.StddevRanks = -1.7E+308 : w.Multiplicity = 0
        w.Z = none : w.ZccStatistic = none
        w.BinomProb = none : w.ZProb = none : w.ZccProb = none : w.ExactProb = none
    End Sub

    ''' <summary>Same as InitWilcoxon.</summary>
    Public Sub InitializeRankTest(ByRef w As PassMarkovModule.WilcoxonType)
        InitWilcoxon(w)
    End Sub

    ''' <summary>
    ''' Signed-rank test of x(1..n) against hypoValue: zero differences are dropped (NumZeros), the
    ''' rest ranked by size with average ranks for ties; SumRanks is the rank sum of the positive
    ''' differences, MeanRanks = m(m+1)/4 and StddevRanks^2 = m(m+1)(2m+1)/24 - sum(t^3 - t)/48 over
    ''' the tie sets (Multiplicity = sum(t^3 - t)). Lower/Upper/Both hold the probabilities of the
    ''' rank sum being that small, that large, or either.
    ''' </summary>
    Public Sub RunWilcoxonTest(ByVal n As Integer, ByRef x() As Double, ByVal hypoValue As Double, ByRef w As PassMarkovModule.WilcoxonType, ByRef panel As BRAVATRO.PanelFrm)
        Dim d(n) As Double, a(n) As Double, r(n) As Double
        Dim i, j, m, lowers, uppers, zeros, tieSets As Integer
        Dim ties, sumPos, mean, sd, z As Double
        For i = 1 To n
            If x(i) <> -1.7E+308 Then
                If x(i) - hypoValue = 0 Then
                    zeros = zeros + 1
                Else
                    m = m + 1
                    d(m) = x(i) - hypoValue
                    a(m) = Math.Abs(d(m))
                    If d(m) < 0 Then lowers = lowers + 1 Else uppers = uppers + 1
                End If
            End If
        Next i
        w.NumZeros = zeros : w.Numlowers = lowers : w.Numuppers = uppers
        If m = 0 Then Exit Sub
        ' Average ranks of |d|.
        Dim order(m - 1) As Integer, keys(m - 1) As Double
        For i = 1 To m
            order(i - 1) = i : keys(i - 1) = a(i)
        Next i
        Array.Sort(keys, order)
        i = 0
        Do While i < m
            j = i
            Do While j + 1 < m AndAlso keys(j + 1) = keys(i)
                j = j + 1
            Loop
            For l As Integer = i To j
                r(order(l)) = (i + j + 2) / 2.0#
            Next l
            If j > i Then
                tieSets = tieSets + 1
                ties = ties + (j - i + 1) ^ 3 - (j - i + 1)
            End If
            i = j + 1
        Loop
        For i = 1 To m
            If d(i) > 0 Then sumPos = sumPos + r(i)
        Next i
        mean = m * (m + 1) / 4.0#
        sd = Math.Sqrt(m * (m + 1) * (2 * m + 1) / 24.0# - ties / 48.0#)
        w.SumRanks = sumPos : w.NumTieSets = tieSets : w.Multiplicity = ties
        w.MeanRanks = mean : w.StddevRanks = sd
        If sd > 0 Then
            z = (sumPos - mean) / sd
            w.Z.Lower = z : w.Z.Upper = z : w.Z.Both = z
            w.ZProb = TailProbabilities(MathHelper2.NormalCdf(z), 1.0# - MathHelper2.NormalCdf(z))
            w.ZccStatistic.Lower = (sumPos - mean + 0.5) / sd
            w.ZccStatistic.Upper = (sumPos - mean - 0.5) / sd
            w.ZccStatistic.Both = Math.Sign(sumPos - mean) * Math.Max(Math.Abs(sumPos - mean) - 0.5, 0) / sd
            w.ZccProb = TailProbabilities(MathHelper2.NormalCdf(w.ZccStatistic.Lower), 1.0# - MathHelper2.NormalCdf(w.ZccStatistic.Upper))
        End If
        w.ExactProb = ExactSignedRank(m, r, sumPos)
        If w.HypoProb > 0 And w.HypoProb < 1 Then w.BinomProb = SignTest(m, uppers, CDbl(w.HypoProb))
    End Sub

    ''' <summary>Same as RunWilcoxonTest.</summary>
    Public Sub RunSignTest(ByVal n As Integer, ByRef x() As Double, ByVal hypoValue As Double, ByRef w As PassMarkovModule.WilcoxonType, ByRef panel As BRAVATRO.PanelFrm)
        RunWilcoxonTest(n, x, hypoValue, w, panel)
    End Sub

    Private Function TailProbabilities(ByVal lower As Double, ByVal upper As Double) As TestResultTypes.Hypo2Type
        Dim h As TestResultTypes.Hypo2Type
        h.Lower = lower
        h.Upper = upper
        h.Both = Math.Min(1.0#, 2.0# * Math.Min(lower, upper))
        Return h
    End Function

    ''' <summary>
    ''' The exact distribution of the positive rank sum given the ranks (all 2^m sign patterns
    ''' equally likely), counted over doubled ranks so that average ranks stay whole.
    ''' </summary>
    Private Function ExactSignedRank(ByVal m As Integer, ByRef r() As Double, ByVal sumPos As Double) As TestResultTypes.Hypo2Type
        Dim h As TestResultTypes.Hypo2Type
        Dim total, i, s, obs, rk As Integer
        Dim lower, upper As Double
        h.Lower = -1.7E+308 : h.Upper = -1.7E+308 : h.Both = -1.7E+308
        If m > 200 Then Return h
        total = m * (m + 1)
        Dim count(total) As Double
        count(0) = 1.0#
        For i = 1 To m
            rk = CInt(2 * r(i))
            For s = total To rk Step -1
                count(s) = count(s) + count(s - rk)
            Next s
        Next i
        obs = CInt(2 * sumPos)
        Dim all As Double = 2.0# ^ m
        For s = 0 To total
            If s <= obs Then lower = lower + count(s)
            If s >= obs Then upper = upper + count(s)
        Next s
        Return TailProbabilities(lower / all, upper / all)
    End Function

    ''' <summary>Sign test: the number above the hypothesis against binomial(m, p).</summary>
    Private Function SignTest(ByVal m As Integer, ByVal uppers As Integer, ByVal p As Double) As TestResultTypes.Hypo2Type
        Dim k As Integer
        Dim logPmf, pmf, lower, upper As Double
        logPmf = m * Math.Log(1.0# - p)
        For k = 0 To m
            If k > 0 Then logPmf = logPmf + Math.Log((m - k + 1) / k) + Math.Log(p / (1.0# - p))
            pmf = Math.Exp(logPmf)
            If k <= uppers Then lower = lower + pmf
            If k >= uppers Then upper = upper + pmf
        Next k
        Return TailProbabilities(Math.Min(lower, 1.0#), Math.Min(upper, 1.0#))
    End Function

End Module
End Namespace
