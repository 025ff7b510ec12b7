' Tests whether several samples differ in spread, and compares the distributions of two samples,
' writing statistics and decisions into caller-supplied result records. Samples are rows of the
' 1-based matrix X, and row K holds NumInSample(K) values. Index 0 of the arrays is never read as
' a sample, but UnequalVarianceTest overwrites NumInSample(0) with the total count. Both spread
' tests start Faccept at 1 and leave it there on any early exit, setting 2 or 3 only once a
' probability has been computed. The second and third routines rank values the same way: sort the
' indices, walk them in ascending order, and give each run of equal values the mean of its
' positions.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' Runs a one-way analysis of variance on the absolute deviation of each value from the per-row
    ''' Xbar value that ComputeQuantilesFromOne fills. Faccept ends at 3 when FProb falls below
    ''' Results.Alpha and at 2 otherwise.
    ''' </summary>
    Public Sub EqualVarianceTest(ByRef NumSamples As Integer, ByRef X(,) As Double, ByRef NumInSample() As Integer, ByRef Results As TestResultTypes.EqualVarianceType)
        Dim I As Integer
        Dim Submean(), OverallMean As Double
        Dim TotalN As Double
        Dim PooledVariance, OverallVariance, Fratio, OverallTotal As Double
        Dim NumForTotal As Integer
        Dim Resid(,) As Double
        Dim Xbar() As Double
        Dim T As Integer
        Dim NN As Integer
        Dim K, L As Integer
        Dim SumSquares As Double

        Results.Faccept = 1

        '*** Sample size must be less then MAXNUMPERSAMPLE ***
        For I = 1 To NumSamples
            If NumInSample(I) > ReportSettings.MaxNumPerSample Then Exit Sub
        Next
        If NumSamples < 1 Then Exit Sub
        ' TotalN counts all observations, and NumForTotal keeps the largest row size so that Resid
        ' can hold every row; for sizes 4, 5 and 6 they end at 15 and 6.
        TotalN = NumInSample(1)
        NumForTotal = NumInSample(1)
        For T = 2 To NumSamples
            TotalN += NumInSample(T)
            If NumInSample(T) > NumForTotal Then
                NumForTotal = NumInSample(T)
            End If
        Next
        ' There must be more observations than rows so that the within-group degrees of freedom
        ' (total minus groups) stay positive; two rows of one value each (TotalN 2) exit here.
        If NumSamples >= TotalN Then Exit Sub
        MatrixRoutines.ComputeQuantilesFromOne(NumSamples, NumInSample, X, Xbar)

        ReDim Resid(NumSamples, NumForTotal)
        ReDim Submean(NumSamples)

        OverallTotal = 0

        ' Resid keeps each absolute deviation for the within-group pass. OverallTotal is added
        ' before Submean becomes a row mean, so OverallMean is the mean of all deviations, not the
        ' mean of the row means.
        For K = 1 To NumSamples
            Submean(K) = 0
            For L = 1 To NumInSample(K)
                Resid(K, L) = Math.Abs(X(K, L) - Xbar(K))
                Submean(K) = Submean(K) + Resid(K, L)
            Next L
            OverallTotal = OverallTotal + Submean(K)
            Submean(K) = Submean(K) / NumInSample(K)
        Next K
        OverallMean = OverallTotal / TotalN

        PooledVariance = 0
        NN = 0
        OverallVariance = 0

        ' Every group holding observations counts toward the F degrees of freedom.
        ' OverallVariance holds their total count and NN holds their number.
        For K = 1 To NumSamples
            If NumInSample(K) > 0 Then
                NN = NN + 1
                OverallVariance += NumInSample(K)
            End If
            ' Between-group sum of squares, weighted by row size; the next step divides it by
            ' NumSamples - 1.
            PooledVariance = PooledVariance + NumInSample(K) * (Submean(K) - OverallMean) * (Submean(K) - OverallMean)
        Next K
        PooledVariance = PooledVariance / (NumSamples - 1)

        ' Within-group sum of squares of the deviations about their own row mean.
        SumSquares = 0
        For K = 1 To NumSamples
            For L = 1 To NumInSample(K)
                SumSquares = SumSquares + (Resid(K, L) - Submean(K)) * (Resid(K, L) - Submean(K))
            Next L
        Next K

        ' With sizes 4, 5 and 6 the divisor is 15 - 3 = 12; the guard keeps a zero or negative
        ' divisor from being used.
        If OverallVariance > NN Then
            SumSquares = SumSquares / (OverallVariance - NN)
        End If
        ' Needs a positive within-group mean square and at least two non-empty rows; the F degrees
        ' of freedom are NN - 1 and OverallVariance - NN, which are 2 and 12 in the example.
        If SumSquares > 0 And NN > 1 Then
            Fratio = PooledVariance / SumSquares
            Results.FRatio = Fratio
            Results.FProb = 1 - MathHelper2.FProb(Results.FRatio, NN - 1, OverallVariance - NN)
            If Results.FProb < Results.Alpha Then Results.Faccept = 3 Else Results.Faccept = 2
        End If
    End Sub

    ''' <summary>
    ''' Rank-based test of equal spread: absolute deviations from each row's mean are ranked
    ''' jointly, each rank is squared, and the per-row sums of squared ranks are compared against
    ''' their pooled variance. The statistic goes to MathHelper2.Evaluate with NumSamples - 1
    ''' degrees of freedom.
    ''' </summary>
    Public Sub UnequalVarianceTest(ByRef NumSamples As Integer, ByRef X(,) As Double, ByRef NumInSample() As Integer, ByRef Results As TestResultTypes.EqualVarianceType)
        Dim I, J, K, L, T As Integer
        Dim SumSquares, SumNSW As Double
        Dim SumInvN As Double
        Dim Fratio As Double
        Dim CC As Double
        Dim TotalN As Integer
        Dim Total As Double
        Dim SubMean() As Double
        Dim RESID(,) As Double
        Dim DevianceSum() As Double
        Dim RESID0() As Double
        Dim SIndex() As Integer
        Dim JIndex() As Integer
        Dim ASTERANK() As Double
        Dim NW As Integer
        Dim Tval, NUMTies, TEMP As Double
        Dim NumberOfTieSets, NEQ, INDEX As Integer
        Dim TotalDeviance, SumSubMeans As Double

        ReDim SubMean(NumSamples)

        Results.Faccept = 1
        ' NumInSample(0) is reused as the running total of observations; arrays pass by reference,
        ' so the caller's element 0 is overwritten. SubMean(0) likewise collects the grand total
        ' and then becomes the grand mean.
        NumInSample(0) = 0

        SubMean(0) = 0
        For I = 1 To NumSamples
            If NumInSample(I) > ReportSettings.MaxNumPerSample Then Exit Sub
            If NumInSample(I) > 0 Then
                NumInSample(0) = NumInSample(0) + NumInSample(I)
                SubMean(I) = 0
                For J = 1 To NumInSample(I)
                    SubMean(I) = SubMean(I) + X(I, J)
                Next
                SubMean(0) = SubMean(0) + SubMean(I)
                SubMean(I) = SubMean(I) / NumInSample(I)
            End If
        Next
        If NumSamples < 1 Or NumInSample(0) <= 0 Then Exit Sub

        CC = NumInSample(0)
        SubMean(0) = SubMean(0) / NumInSample(0)
        ' TotalN ends as the largest row size and sets the second bound of RESID; CC holds the
        ' total count.
        TotalN = NumInSample(1)

        For T = 2 To NumSamples
            If NumInSample(T) > TotalN Then TotalN = NumInSample(T)
        Next T
        ' Requiring at least one more observation than rows makes NW at least 2, so the divisor NW
        ' - 1 below is never zero.
        If NumSamples >= CC Then Exit Sub

        ReDim RESID(NumSamples, TotalN)
        ReDim DevianceSum(NumSamples)

        ' RESID holds absolute deviations from each row's own mean, not from the grand mean.
        For K = 1 To NumSamples
            For L = 1 To NumInSample(K)
                RESID(K, L) = Math.Abs(X(K, L) - SubMean(K))
                DevianceSum(K) = DevianceSum(K) + RESID(K, L)
            Next
        Next
        '*** Sort residuals into ascending order ***
        MatrixPrinter.SortRowsAscending(NumSamples, NumInSample, RESID)
        SumSquares = 0
        SumNSW = 0
        SumInvN = 0

        ReDim RESID0(NumInSample(0))
        ReDim SIndex(NumInSample(0))
        ReDim JIndex(NumInSample(0))

        ' Flattens the rows into RESID0 in row order. JIndex records which row each flat position
        ' came from, and SIndex starts as the identity order that SortIndices2 then rearranges.
        I = 0
        For J = 1 To NumSamples
            For K = 1 To NumInSample(J)
                I += 1
                RESID0(I) = RESID(J, K)
                SIndex(I) = I
                JIndex(I) = J
            Next
        Next J

        NW = I

        RankUtilities.SortIndices2(NW, RESID0, SIndex)

        ReDim ASTERANK(NW)

        ' The loop reads SIndex(I) as the flat position of the I-th smallest residual. Tval starts
        ' one below the smallest value, so the first element always opens a new run.
        Tval = RESID0(SIndex(1)) - 1
        NUMTies = 0
        NumberOfTieSets = 0
        NEQ = 0
        TEMP = 0
        For I = 1 To NW
            INDEX = SIndex(I)
            ASTERANK(INDEX) = I
            ' A run of equal values keeps its length in NEQ and the sum of its positions in TEMP.
            ' When the run closes, every member gets TEMP / NEQ, so positions 3, 4 and 5 all get
            ' 4, and NUMTies adds NEQ*(NEQ^2 - 1), which is 24 for that run.
            If (RESID0(INDEX) = Tval) Then
                NEQ += 1
                TEMP += I
                If I = NW Then
                    If (NEQ > 1) Then
                        TEMP /= NEQ
                        For K = 0 To NEQ - 1
                            ASTERANK(SIndex(I - K)) = TEMP
                        Next K
                        NumberOfTieSets += 1
                        NUMTies += NEQ * (NEQ * NEQ - 1.0)
                    End If
                End If
            Else
                If (NEQ > 1) Then
                    TEMP /= NEQ
                    For J = 1 To NEQ
                        ASTERANK(SIndex(I - J)) = TEMP
                    Next J
                    NUMTies += (NEQ * (NEQ * NEQ - 1.0))
                    NumberOfTieSets = NumberOfTieSets + 1
                End If
                NEQ = 1
                Tval = RESID0(INDEX)
                TEMP = I
            End If

        Next I

        For J = 1 To NumSamples
            DevianceSum(J) = 0
        Next J

        TotalDeviance = 0

        ' Each score is a squared rank. DevianceSum(J) sums the scores per row, and TotalDeviance
        ' sums the squared scores (ranks to the fourth power); SumNSW is only scratch.
        For I = 1 To NW
            SumNSW = ASTERANK(I) * ASTERANK(I)
            J = JIndex(I)
            DevianceSum(J) = DevianceSum(J) + SumNSW
            SumNSW = SumNSW * SumNSW
            TotalDeviance = TotalDeviance + SumNSW
        Next I

        SumSubMeans = 0
        SumInvN = 0
        For I = 1 To NumSamples
            SumSubMeans = SumSubMeans + DevianceSum(I)
            If NumInSample(I) > 0 Then SumInvN = SumInvN + (DevianceSum(I) * DevianceSum(I)) / NumInSample(I)
        Next I
        ' Total is the mean score over all NW values, and SumSquares is their variance with NW - 1
        ' in the denominator. Fratio is the sum of DevianceSum(j)^2/n_j minus NW*Total^2, divided
        ' by that variance; when all scores are equal, as when every residual ties, it is 0.
        Total = SumSubMeans / NW
        SumSquares = (TotalDeviance - NW * Total * Total) / (NW - 1)
        If SumSquares <> 0 Then
            Fratio = (SumInvN - NW * Total * Total) / SumSquares
        Else
            Fratio = 0
        End If
        ' With a single row no probability is computed and Faccept stays 1.
        If NumSamples > 1 Then
            Results.FRatio = Fratio
            Results.FProb = 1 - MathHelper2.Evaluate(Results.FRatio, NumSamples - 1)
            If Results.FProb < Results.Alpha Then Results.Faccept = 3 Else Results.Faccept = 2
        End If
    End Sub

    ''' <summary>
    ''' Compares two rows with a two-sample Kolmogorov-Smirnov statistic on the pooled, jointly
    ''' ranked values, then derives rank sums and U values for ComputeMannWhitney. Results.Diff0
    ''' shifts the larger sample before pooling.
    ''' </summary>
    Public Sub KolmogorovSmirnovTest(ByRef Sample1 As Integer, ByRef Sample2 As Integer, ByRef X(,) As Double, ByRef NumInSample() As Integer, ByRef Results As TestResultTypes.MannWhitneytype)
        '*** Two-sample Kolmogorov-Smirnov test; also sums the ranks of both samples ***
        Dim I, J As Integer
        Dim NTotal As Integer
        Dim TotalN As Double
        Dim Values() As Double
        Dim SortIndex() As Integer
        Dim Rank() As Double
        Dim Tval, NEQ, Temp As Double
        Dim Cum1, Cum2 As Double
        Dim CoeffOfRank, NextI As Integer
        Dim Diff12, Diff21, DiffAbs, Hold As Double

        NTotal = NumInSample(Sample1) + NumInSample(Sample2)
        TotalN = NTotal
        ' Exits without touching Results when either row is empty or the pooled count exceeds
        ' MaxNumPerSample.
        If NTotal > ReportSettings.MaxNumPerSample Or NumInSample(Sample1) = 0 Or NumInSample(Sample2) = 0 Then Exit Sub

        ' G1 indexes the smaller sample within Results, with ties going to Sample1, and G2 the
        ' other; N(1) and N(2) always follow Sample1 and Sample2.
        If NumInSample(Sample1) <= NumInSample(Sample2) Then
            Results.G1 = 1
            Results.G2 = 2
        Else
            Results.G1 = 2
            Results.G2 = 1
        End If
        Results.N(1) = NumInSample(Sample1)
        Results.N(2) = NumInSample(Sample2)

        ' Positions 1 to N(G1) hold the smaller sample, so after sorting any index above N(G1)
        ' belongs to the larger one. The sign of the shift depends on which row is larger: Sample2
        ' gets +Diff0, Sample1 gets -Diff0.
        ReDim Values(NTotal)
        ReDim SortIndex(NTotal)

        '*** Smaller sample first, then the shifted larger sample ***
        For I = 1 To CInt(Results.N(Results.G1))
            If Results.G1 = 1 Then
                Values(I) = X(Sample1, I)
            Else
                Values(I) = X(Sample2, I)
            End If
        Next
        J = CInt(Results.N(Results.G1))
        For I = 1 To CInt(Results.N(Results.G2))
            J += 1
            If Results.G1 = 2 Then
                Values(J) = MathHelper.Shift(X(Sample1, I), -Results.Diff0)
            Else
                Values(J) = MathHelper.Shift(X(Sample2, I), Results.Diff0)
            End If
        Next

        RankUtilities.SortIndices2(NTotal, Values, SortIndex)

        ReDim Rank(NTotal)

        Tval = Values(SortIndex(1)) - 1
        Results.Multiplicity = 0
        Results.NumTieSets = 0
        Cum1 = 0
        Cum2 = 0
        Results.ksmaxdiff12 = 0
        Results.ksmaxdiff21 = 0
        Results.KSMaxdiffAbs = 0
        For I = 1 To NTotal
            CoeffOfRank = SortIndex(I)
            Rank(CoeffOfRank) = I
            ' Cum1 and Cum2 step by 1/n and build the two empirical distribution functions; with
            ' sizes 4 and 5 the steps are 0.25 and 0.2.
            If CoeffOfRank > Results.N(Results.G1) Then
                Cum2 += 1 / Results.N(Results.G2)
            Else
                Cum1 += 1 / Results.N(Results.G1)
            End If
            ' Gaps are checked only at the end of a run of equal values, so values tied across the
            ' samples count together. NextI wraps to 1 only to keep the index in range, and I =
            ' NTotal forces the final check.
            NextI = I + 1
            If NextI > NTotal Then NextI = 1
            If Values(CoeffOfRank) <> Values(SortIndex(NextI)) Or I = NTotal Then
                Diff12 = Cum1 - Cum2
                Diff21 = Cum2 - Cum1
                DiffAbs = Math.Abs(Diff12)
                If Diff12 > Results.ksmaxdiff12 Then Results.ksmaxdiff12 = Diff12
                If Diff21 > Results.ksmaxdiff21 Then Results.ksmaxdiff21 = Diff21
                If DiffAbs > Results.KSMaxdiffAbs Then Results.KSMaxdiffAbs = DiffAbs
            End If
            ' Uses the same mid-rank tie scheme as UnequalVarianceTest; NEQ and Temp start at zero
            ' by default, and Tval starts one below the smallest value.
            If Values(CoeffOfRank) = Tval Then
                NEQ += 1
                Temp += I
                If I = NTotal Then
                    If NEQ > 1 Then
                        Temp /= NEQ
                        For J = 0 To CInt(NEQ - 1)
                            Rank(SortIndex(I - J)) = Temp
                        Next
                        Results.NumTieSets = Results.NumTieSets + 1
                        Results.Multiplicity = Results.Multiplicity + NEQ * (NEQ * NEQ - 1)
                    End If
                End If
            Else
                If NEQ > 1 Then
                    Temp /= NEQ
                    For J = 1 To CInt(NEQ)
                        Rank(SortIndex(I - J)) = Temp
                    Next
                    Results.Multiplicity = Results.Multiplicity + NEQ * (NEQ * NEQ - 1)
                    Results.NumTieSets = Results.NumTieSets + 1
                End If
                NEQ = 1
                Tval = Values(CoeffOfRank)
                Temp = I
            End If
        Next I

        ' Cum1 follows the smaller sample, so when that sample is Sample2 the one-sided maxima are
        ' swapped; ksmaxdiff12 then stays as Sample1's distribution minus Sample2's.
        If Results.G1 = 2 Then
            Hold = Results.ksmaxdiff12
            Results.ksmaxdiff12 = Results.ksmaxdiff21
            Results.ksmaxdiff21 = Hold
        End If

        ' When both sizes exceed 20, KSProb95 is a constant times sqrt((n1 + n2)/(n1*n2)); sizes
        ' 25 and 25 give 1.36*0.2828 ≈ 0.385. Otherwise it uses a fixed-coefficient expression in
        ' sqrt(n1 + n2) and sqrt(n1*n2).
        If Results.N(Results.G1) > 20 And Results.N(Results.G2) > 20 Then
            Results.KSProb95 = 1.36 * Math.Sqrt(Results.N(Results.G1) + Results.N(Results.G2)) / Math.Sqrt(Results.N(Results.G1) * Results.N(Results.G2))
        Else
            Results.KSProb95 = 0.5755946 + 0.98961563 * Math.Sqrt(Results.N(Results.G1) + Results.N(Results.G2))
            Results.KSProb95 = Results.KSProb95 / (1 + 0.78939096 * Math.Sqrt(Results.N(Results.G1) * Results.N(Results.G2)))
        End If
        Results.ksprobExact = MathHelper2.KolmogorovSmirnovProb(Results.N(Results.G1), Results.N(Results.G2), Results.KSMaxdiffAbs)
        ' Each one-sided probability is half of what KolmogorovSmirnovProb returns for that
        ' one-sided gap.
        Results.ksprobExactLessThan = MathHelper2.KolmogorovSmirnovProb(Results.N(Results.G1), Results.N(Results.G2), Results.ksmaxdiff12) / 2
        Results.ksprobExactGreaterThan = MathHelper2.KolmogorovSmirnovProb(Results.N(Results.G1), Results.N(Results.G2), Results.ksmaxdiff21) / 2

        ' Rank(1..N(G1)) are the smaller sample's ranks, and the other sum follows from the total
        ' 1 + ... + N, which is 45 for N = 9. U subtracts n(n+1)/2, so a sample of 4 with rank sum
        ' 14 has U = 4.
        Results.SumRanks(Results.G1) = 0
        For I = 1 To CInt(Results.N(Results.G1))
            Results.SumRanks(Results.G1) = Results.SumRanks(Results.G1) + Rank(I)
        Next
        Results.SumRanks(Results.G2) = TotalN * (TotalN + 1) / 2 - Results.SumRanks(Results.G1)
        Results.U(Results.G1) = Results.SumRanks(Results.G1) - Results.N(Results.G1) / 2 * (Results.N(Results.G1) + 1)
        Results.U(Results.G2) = Results.SumRanks(Results.G2) - Results.N(Results.G2) / 2 * (Results.N(Results.G2) + 1)
        ComputeMannWhitney(Results)
    End Sub

End Module
End Namespace
