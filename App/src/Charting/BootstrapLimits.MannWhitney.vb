' Computes two-group test statistics in place on structures passed ByRef: Mann-Whitney exact and
' normal-approximation tail probabilities, power sums and moments of a sample about a point, and
' pooled and Welch t statistics with an F test on the variance ratio. Each routine reads counts
' and sums already stored in its arguments and writes results back into the same structures, so
' callers must fill those inputs first. Distribution work goes to MathHelper2, and
' ComputeTwoSampleTest runs ComputeMeanStatistics on each group before it uses their means, sums
' of squares and standard deviations.
Imports System.Math


Namespace Charting
Partial Module BootstrapLimits


    Public Sub ComputeMannWhitney(ByRef mw As TestResultTypes.MannWhitneytype)

        ' If either group is empty, nothing is written, so every result field keeps its earlier
        ' value.
        If mw.N(mw.G1) < 1 Or mw.N(mw.G2) < 1 Then
            Exit Sub
        End If

        Dim midPoint As Integer
        Dim total As Double
        If mw.N(mw.G1) <= 20 And mw.N(mw.G2) <= 20 Then
            ' Exact probabilities for small samples
            Dim n1 As Integer = CInt(mw.N(mw.G1))
            Dim n2 As Integer = CInt(mw.N(mw.G2))
            ' u is the Mann-Whitney U for group G1: its rank sum minus the smallest possible sum
            ' n1(n1+1)/2. For example, n1=3 with a rank sum of 10 gives u=4.
            Dim u As Integer = CInt(mw.SumRanks(mw.G1) - CDbl(n1) * CDbl(n1 + 1) / 2)
            ' A u outside 0..n1*n2 gets fixed extreme probabilities instead of a call to the exact
            ' routine.
            If u < 0 Then
                mw.ExactProb.Lower = 0
                mw.ExactProb.Upper = 1
                mw.ExactProb.Both = 0
            ElseIf u > n1 * n2 Then
                mw.ExactProb.Lower = 1
                mw.ExactProb.Upper = 0
                mw.ExactProb.Both = 1
            Else
                ' Negating before Int makes this the ceiling of n1*n2/2. With 3x4, -6 gives 6;
                ' with 3x3, -4.5 floors to -5, giving 5.
                midPoint = CInt(Abs(Int(-n1 * n2 / 2)))
                Dim prob As Double = MannWhitneyExactProb(n1, n2, mw.SumRanks(mw.G1))
                ' At or below the midpoint the exact result is taken as the lower tail; above it,
                ' the complement is used. Both is the doubled tail, capped at 1 below.
                If u <= midPoint Then
                    mw.ExactProb.Lower = prob
                    mw.ExactProb.Both = 2 * mw.ExactProb.Lower
                Else
                    mw.ExactProb.Lower = 1 - prob
                    mw.ExactProb.Both = 2 - 2 * mw.ExactProb.Lower
                End If
                If mw.ExactProb.Both > 1 Then
                    mw.ExactProb.Both = 1
                End If
                ' When G1 is group 2 the lower tail is mirrored, and Upper is derived only after
                ' this flip.
                If mw.G1 = 2 Then
                    mw.ExactProb.Lower = 1 - mw.ExactProb.Lower
                End If
                mw.ExactProb.Upper = 1 - mw.ExactProb.Lower
            End If
        Else
            ' Either group above 20 gives the sentinel -1.7E+308, marking the exact probabilities
            ' as not computed.
            mw.ExactProb.Upper = -1.7E+308
            mw.ExactProb.Lower = -1.7E+308
            mw.ExactProb.Both = -1.7E+308
        End If

        ' Normal approximation
        total = mw.N(mw.G1) + mw.N(mw.G2)
        ' Expected rank sums. With N1=3 and N2=4, total=7, giving 12 and 16.
        mw.Wnmean(mw.G1) = mw.N(mw.G1) * (total + 1) / 2
        mw.Wnmean(mw.G2) = mw.N(mw.G2) * (total + 1) / 2
        ' Wnmean(G1)*N2/6 equals N1*N2*(total+1)/12. In the 3x4 example that is 8, so sigma is
        ' about 2.83 when Multiplicity is 0.
        mw.wnsigma = mw.Wnmean(mw.G1) * mw.N(mw.G2) / 6
        ' Subtracts a term proportional to Multiplicity. Abs keeps Sqrt off negative input, and
        ' total is at least 2 here, so total-1 is never zero.
        mw.wnsigma = Sqrt(Abs(mw.wnsigma - mw.N(mw.G1) * mw.N(mw.G2) * mw.Multiplicity / 12 / total / (total - 1)))
        ' A zero sigma leaves Z, ZProb, zcc and zProbcc unchanged from earlier values.
        If mw.wnsigma > 0 Then
            mw.Z = (mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1)) / mw.wnsigma
            mw.ZProb.Lower = MathHelper2.NormalProb(mw.Z)
            If mw.G1 = 2 Then
                mw.ZProb.Lower = 1 - mw.ZProb.Lower
            End If
            mw.ZProb.Upper = 1 - mw.ZProb.Lower
            ' The two-sided value is twice the smaller tail.
            If mw.ZProb.Lower < mw.ZProb.Upper Then
                mw.ZProb.Both = 2 * mw.ZProb.Lower
            Else
                mw.ZProb.Both = 2 * mw.ZProb.Upper
            End If

            ' Continuity correction
            If mw.G1 = 1 Then
                mw.zcc.Lower = (mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1) + 0.5) / mw.wnsigma
                mw.zcc.Upper = (mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1) - 0.5) / mw.wnsigma
            Else
                mw.zcc.Lower = (mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1) - 0.5) / mw.wnsigma
                mw.zcc.Upper = (mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1) + 0.5) / mw.wnsigma
            End If
            ' The two-sided z moves |SumRanks-Wnmean| half a unit toward zero. Below 0.5 it turns
            ' positive, so the doubled probability can pass 1, hence the cap.
            mw.zcc.Both = (-Abs(mw.SumRanks(mw.G1) - mw.Wnmean(mw.G1)) + 0.5) / mw.wnsigma
            mw.zProbcc.Lower = MathHelper2.NormalProb(mw.zcc.Lower)
            If mw.G1 = 2 Then
                mw.zProbcc.Lower = 1 - mw.zProbcc.Lower
            End If
            mw.zProbcc.Upper = 1 - MathHelper2.NormalProb(mw.zcc.Upper)
            If mw.G1 = 2 Then
                mw.zProbcc.Upper = 1 - mw.zProbcc.Upper
            End If
            mw.zProbcc.Both = 2 * MathHelper2.NormalProb(mw.zcc.Both)
            If mw.zProbcc.Both > 1 Then
                mw.zProbcc.Both = 1
            End If
            ' The magnitude is stored only after the signed value has been used for the
            ' probability.
            mw.zcc.Both = Abs(mw.zcc.Both)
        End If
    End Sub

    ''' <summary>
    ''' Accumulates sums of powers 2..momentK of deviations from z into zko, then divides them by
    ''' ntot into zk.
    ''' </summary>
    Public Sub ComputeSeriesTerms(ByRef ntot As Double, ByRef X() As Double, _
                          ByRef z As Double, ByRef momentK As Integer, _
                          ByRef zko() As Double, ByRef zk() As Double, _
                          ByRef Panel As BRAVATRO.PanelFrm)
        
        ' Compute the central moments about z
        ReDim zko(momentK)
        ' ReDim without Preserve zeroes both arrays, so sums start at 0. Indices 0 and 1 are never
        ' filled and stay 0.
        ReDim zk(momentK)
        ' An empty sample returns the freshly zeroed arrays.
        If ntot < 1 Then
            Exit Sub
        End If
        Dim k As Integer
        ' X is read from index 1 through ntot; X(0) is not used.
        For k = 1 To ntot
            ' Every 10000 items this ticks progress and appends a note with the current count to
            ' the panel.
            If k Mod 10000 = 0 Then
                AppHelpers.Tick()
            End If
            If k Mod 10000 = 0 Then
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(k))
            End If
            Dim dev As Double = MathHelper.SafeAdd(X(k), -z)
            ' tw holds dev^j. The inner loop starts at 2, so the first power is never accumulated.
            Dim tw As Double = dev
            Dim j As Integer
            For j = 2 To momentK
                tw = tw * dev
                zko(j) = zko(j) + tw
            Next j
        Next k
        AppHelpers.Tick()
        Dim j2 As Integer
        For j2 = 2 To momentK
            ' For X = {1, 3} and z=2, the deviations are -1 and +1. That gives zk(2)=1 and
            ' zk(3)=0.
            zk(j2) = zko(j2) / ntot
        Next j2
    End Sub

    ''' <summary>
    ''' Fills the pooled-variance and Welch t results for g1 minus g2, then an F test on their
    ''' variances.
    ''' </summary>
    Public Sub ComputeTwoSampleTest(ByRef g1 As TestResultTypes.MeanType, ByRef g2 As TestResultTypes.MeanType, ByRef ttest2 As TestResultTypes.Ttest2TwoMeansType)

        ' Faccept stays 1 whenever the F test is skipped, either by an early exit or when either N
        ' is 1.
        ttest2.Faccept = 1
        If g1.N < 1 Or g2.N < 1 Then
            Exit Sub
        End If

        ComputeMeanStatistics(g1)
        ComputeMeanStatistics(g2)

        ttest2.Equal.Diff = g1.Mean - g2.Mean
        ttest2.Unequal.Diff = ttest2.Equal.Diff
        ' Two single observations give df 0. The routine then exits with only the differences set.
        ttest2.Equal.df = g1.N + g2.N - 2
        If ttest2.Equal.df < 1 Then
            Exit Sub
        End If

        ' Pooled variance. With n1=n2=5, SS1=8 and SS2=12, this is 20/8=2.5, giving StdDev about
        ' 1.58 and SE=sqrt(2.5*0.4)=1.
        Dim tm As Double = Abs((g1.SumSquares + g2.SumSquares) / _
                               ttest2.Equal.df)
        ttest2.Equal.StdDev = Sqrt(tm)
        tm = tm * (1 / g1.N + 1 / g2.N)
        ttest2.Equal.SE = Sqrt(tm)

        Dim df1, df2, t1, rden As Double
        If ttest2.Equal.SE > 0 Then
            ttest2.Equal.TValue = (ttest2.Equal.Diff - ttest2.Equal.HypoValue) / ttest2.Equal.SE
            ' Doubling the lower tail at -|t| gives the two-sided probability.
            ttest2.Equal.TprobBoth = MathHelper2.ProbT(-Abs(ttest2.Equal.TValue), ttest2.Equal.df) * 2
            ttest2.Equal.TprobLower = MathHelper2.ProbT(ttest2.Equal.TValue, ttest2.Equal.df)
            ttest2.Equal.TprobUpper = 1 - ttest2.Equal.TprobLower
            ' TAlpha is the critical t for Alpha/2, so LCL..UCL is a two-sided interval around
            ' Diff.
            ttest2.Equal.TAlpha = Abs(MathHelper2.TInv(ttest2.Equal.Alpha / 2, ttest2.Equal.df))
            ttest2.Equal.UCL = ttest2.Equal.Diff + ttest2.Equal.TAlpha * ttest2.Equal.SE
            ttest2.Equal.LCL = ttest2.Equal.Diff - ttest2.Equal.TAlpha * ttest2.Equal.SE

            ' Compute Approximate Power of t test
            ttest2.Equal.Power05.Both = MathHelper2.PowerT(0, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.05)
            ' The first argument 0, 1 or 2 matches the Both, Lower or Upper field it fills, at
            ' levels 0.05 and 0.01.
            ttest2.Equal.Power05.Lower = MathHelper2.PowerT(1, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.05)
            ttest2.Equal.Power05.Upper = MathHelper2.PowerT(2, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.05)
            ttest2.Equal.Power01.Both = MathHelper2.PowerT(0, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.01)
            ttest2.Equal.Power01.Lower = MathHelper2.PowerT(1, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.01)
            ttest2.Equal.Power01.Upper = MathHelper2.PowerT(2, ttest2.Equal.TValue, _
                                    ttest2.Equal.df, 0.01)
        End If

        ' Now compute Unequal t and df
        If g1.N > 1 And g2.N > 1 Then
            ' Each term is the variance over n, SS/(n(n-1)). Their sum squared is the Welch SE
            ' squared. In the example, 0.4+0.6 gives SE=1.
            df1 = g1.SumSquares / (g1.N * (g1.N - 1))
            df2 = g2.SumSquares / (g2.N * (g2.N - 1))
            rden = df1 + df2
            ttest2.Unequal.StdDev = Sqrt(Abs(g1.SumSquares / (g1.N - 1) + _
                            g2.SumSquares / (g2.N - 1)))
            ttest2.Unequal.SE = Sqrt(rden)
            t1 = df1 + df2
            ' These are the Welch-Satterthwaite denominator terms. In the example 0.16/4 + 0.36/4
            ' = 0.13, so df = 1/0.13, about 7.69.
            df1 = df1 * df1 / (g1.N - 1)
            df2 = df2 * df2 / (g2.N - 1)

            If df1 + df2 > 0 And ttest2.Unequal.SE > 0 Then
                ttest2.Unequal.df = t1 * t1 / (df1 + df2)
                ttest2.Unequal.TValue = (ttest2.Unequal.Diff - ttest2.Unequal.HypoValue) / _
                          ttest2.Unequal.SE
                ttest2.Unequal.TprobBoth = MathHelper2.ProbT(-Abs(ttest2.Unequal.TValue), _
                         ttest2.Unequal.df) * 2
                ttest2.Unequal.TprobLower = MathHelper2.ProbT(ttest2.Unequal.TValue, ttest2.Unequal.df)
                ttest2.Unequal.TprobUpper = 1 - ttest2.Unequal.TprobLower
                ttest2.Unequal.TAlpha = Abs(MathHelper2.TInv(ttest2.Unequal.Alpha / 2, _
                                    ttest2.Unequal.df))
                ttest2.Unequal.UCL = ttest2.Unequal.Diff + ttest2.Unequal.TAlpha * _
                                     ttest2.Unequal.SE
                ttest2.Unequal.LCL = ttest2.Unequal.Diff - ttest2.Unequal.TAlpha * _
                     ttest2.Unequal.SE

                ' Compute Approximate Power of t test
                ttest2.Unequal.Power05.Both = MathHelper2.PowerT(0, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.05)
                ttest2.Unequal.Power05.Lower = MathHelper2.PowerT(1, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.05)
                ttest2.Unequal.Power05.Upper = MathHelper2.PowerT(2, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.05)
                ttest2.Unequal.Power01.Both = MathHelper2.PowerT(0, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.01)
                ttest2.Unequal.Power01.Lower = MathHelper2.PowerT(1, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.01)
                ttest2.Unequal.Power01.Upper = MathHelper2.PowerT(2, ttest2.Unequal.TValue, _
                                        ttest2.Unequal.df, 0.01)
            End If
        End If

        ' Now Perform F-Test for Equal Variances
        If g1.N > 1 And g2.N > 1 Then
            Dim dfd As Double = g1.N - 1
            Dim dfr As Double = g2.N - 1
            If g1.StdDev > 0 And g2.StdDev > 0 Then
                ' The larger standard deviation goes on top, and its group's degrees of freedom
                ' become the first F parameter.
                If g1.StdDev < g2.StdDev Then
                    ttest2.FRatio = g2.StdDev / g1.StdDev
                    dfd = g2.N - 1
                    dfr = g1.N - 1
                Else
                    ttest2.FRatio = g1.StdDev / g2.StdDev
                End If
            ElseIf g1.StdDev = 0 And g2.StdDev > 0 Then
                ' A zero g1 deviation with positive g2 uses the fixed ratio 99999, with degrees of
                ' freedom swapped as if g2 were larger.
                ttest2.FRatio = 99999
                dfd = g2.N - 1
                dfr = g1.N - 1
            ElseIf g1.StdDev = 0 And g2.StdDev = 0 Then
                ttest2.FRatio = 1
            Else
                ttest2.FRatio = 99999
            End If
            ' Squaring turns the deviation ratio into a variance ratio. In the example,
            ' sqrt3/sqrt2 gives 1.5 on 4 and 4 df.
            ttest2.FRatio = ttest2.FRatio * ttest2.FRatio
            ' The two-sided probability is 2-2*ProbF, capped at 1.
            ttest2.FProb = 2 - 2 * MathHelper2.ProbF(ttest2.FRatio, dfd, dfr)
            If ttest2.FProb > 1 Then
                ttest2.FProb = 1
            End If
            ' Compares against Equal.Alpha: 3 when FProb falls below it, 2 otherwise.
            If ttest2.FProb < ttest2.Equal.Alpha Then
                ttest2.Faccept = 3
            Else
                ttest2.Faccept = 2
            End If
        End If
    End Sub
End Module
End Namespace
