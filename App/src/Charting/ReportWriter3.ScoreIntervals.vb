' Computes interval estimates for comparisons of two proportions. ComputeProfileInterval finds
' confidence limits for a ratio by scanning candidate ratios on grids that narrow with each pass.
' For each candidate, MinimizeByBrent, seeded by ScanForMaximum, finds the largest score over a
' second parameter, and a candidate is accepted while that score stays at or below Alpha.
' ComputeScoreCurve scores an evenly spaced grid and refines each local peak with
' FindBoundByBrent. ComputeBootstrapDistributions turns replicate counts for both groups into
' difference, log odds ratio and log ratio samples, then computes their bootstrap limits. The
' routines post progress notes to the panel's notes box and call AppHelpers.Tick while they work.
Namespace Charting
Partial Module ReportWriter3


#Region "Beta / Binomial Routines"
    '   Computes the confidence interval of the ratio of the two proportions
    Public Sub ComputeProfileInterval(ByRef RENLEVO_Beta As StatTypes.P2ScoreType, PanelFrm As BRAVATRO.PanelFrm)

        Dim BestX As Double
        Dim BestScore As Double
        Dim Flag As Integer
        Dim i As Integer
        Dim DeltaT As Double
        Dim BinCount As Integer
        Dim Count As Integer
        Dim h As Integer
        Dim k As Integer
        Dim First As Integer
        ' Iterations sizes the V and R2 arrays. Count keeps growing across all NumSteps passes,
        ' and each pass adds at most NumBins points, so this leaves room. For example, NumBins =
        ' 21 and NumSteps = 5 give 125 slots for at most 105 points.
        Dim Iterations As Integer = (RENLEVO_Beta.NumBins + 4) * RENLEVO_Beta.NumSteps

        'set delta.t (trinomial spacing)
        RENLEVO_Beta.T.Measure01 = 0

        'set ttype for call to spacing
        RENLEVO_Beta.TType = 1

        'prevent call to simulation
        RENLEVO_Beta.NFlag = 0

        'compute the spacing for the best t
        TableUtil.CompleteTable(RENLEVO_Beta.T)

        Dim MaxAlpha As Double
        Dim MaxR As Double
        Dim MaxR1 As Double
        Dim V1 As Double
        Dim V2 As Double
        Dim V3 As Double
        Dim V4 As Double
        Dim R2 As Double()
        Dim R As Double
        Dim V As Double()
        Dim EndR As Double
        Dim X2 As Double
        Dim StartR As Double
        Dim X1 As Double
        ' S sets the scan direction. With 0 the scan walks from the smaller end of [X1, X2] to the
        ' larger; with 1 it walks down from the larger end. Each search branch sets S before it
        ' jumps to BBLab1.
        Dim S As Integer = 0

        ' When both counts are zero, no search runs and the estimate and limits get fixed sentinel
        ' values.
        If RENLEVO_Beta.T.Measure21 = 0 And RENLEVO_Beta.T.Measure23 = 0 Then
            RENLEVO_Beta.CI.Value = 9.8888E+300
            RENLEVO_Beta.CI.Lower = 0
            RENLEVO_Beta.CI.Upper = 9.876E+300
            Exit Sub
        End If

        ' With no successes in group 1 (Measure21 = 0) the estimate and lower limit are 0, so only the upper limit is
        ' searched, scanning downward.
        If RENLEVO_Beta.T.Measure21 = 0 Then
            RENLEVO_Beta.CI.Value = 0
            RENLEVO_Beta.CI.Lower = 0
            ' The upper limit is searched over [0, 1000], starting at 1000 and moving down. Flag =
            ' 1 brings control back to BBLab2 after the passes finish.
            X1 = 0
            X2 = 1000.0#
            S = 1
            Flag = 1
            GoTo BBLab1
' Reached only from the Flag dispatch after the search, when MaxR1 holds the accepted ratio with
' the largest score.
BBLab2:

            RENLEVO_Beta.CI.Upper = MaxR1
            Exit Sub

        End If

        ' With no successes in group 2 (Measure23 = 0) the estimate and upper limit use the sentinel, so only the lower
        ' limit is searched.
        If RENLEVO_Beta.T.Measure23 = 0 Then
            RENLEVO_Beta.CI.Value = 9.876E+300
            RENLEVO_Beta.CI.Upper = 9.876E+300
            ' The lower limit is searched upward from 1e-10 to 1000, and Flag = 2 brings control
            ' back to BBLab3.
            S = 0
            X1 = 0.0000000001
            X2 = 1000.0#
            Flag = 2
            GoTo BBLab1
BBLab3:
            RENLEVO_Beta.CI.Lower = MaxR1
            Exit Sub

        End If

        ' When both groups have successes, two searches run in turn. The first finds the lower
        ' limit between 1e-10 and the point estimate, scanning up because S is still 0. The second
        ' finds the upper limit between the estimate and 500, scanning down.
        X1 = 0.0000000001

        ' The point estimate is Measure18 / Measure19, or 1 when Measure19 is not positive. It is
        ' the boundary between the two searches.
        If RENLEVO_Beta.T.Measure19 > 0 Then
            RENLEVO_Beta.CI.Value = RENLEVO_Beta.T.Measure18 / RENLEVO_Beta.T.Measure19
        Else
            RENLEVO_Beta.CI.Value = 1.0#
        End If
        X2 = RENLEVO_Beta.CI.Value

        Flag = 3
        GoTo BBLab1

BBLab4:
        ' MaxR1 from the first search becomes the lower limit, and the point estimate becomes the
        ' lower end of the upper search.
        RENLEVO_Beta.CI.Lower = MaxR1
        X1 = RENLEVO_Beta.CI.Value
        X2 = 500.0#
        S = 1
        Flag = 4
        GoTo BBLab1

BBLab5:
        RENLEVO_Beta.CI.Upper = MaxR1
        Exit Sub

' Shared search body. Count, MaxR and MaxR1 are reset here, so each search starts fresh from the
' X1, X2 and S its caller set, and leaves its result in MaxR1.
BBLab1:

        ReDim V(Iterations), R2(Iterations)

        Count = 0
        MaxR = 0
        MaxR1 = 0

        ' Each pass rescans [X1, X2] with NumBins evenly spaced ratios, then shrinks X1 and X2
        ' around the best accepted ratio, so the next pass works at finer spacing.
        For i = 1 To RENLEVO_Beta.NumSteps

            If S = 0 Then
                StartR = MathHelper.MinValue(X2, X1)
                EndR = MathHelper.Larger(X2, X1)
                DeltaT = Math.Abs(EndR - StartR) / (RENLEVO_Beta.NumBins - 1.0#)
            Else
                EndR = MathHelper.MinValue(X2, X1)
                StartR = MathHelper.Larger(X2, X1)
                ' In the downward case DeltaT is negative. For example, X1 = 0, X2 = 1000 and
                ' NumBins = 11 give DeltaT = -100 and visit 1000, 900, ..., 0.
                DeltaT = -Math.Abs(EndR - StartR) / (RENLEVO_Beta.NumBins - 1.0#)
            End If

            BinCount = 0
            First = 0
            ' Starting one step before StartR makes the first increment land exactly on StartR.
            R = StartR - DeltaT

            'Loop over the bins for this X value
            For k = 1 To RENLEVO_Beta.NumBins

                R = R + DeltaT
                BinCount = BinCount + 1

                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(1127200) & S & StringTable2.GetText(1127213) & i & StringTable2.GetText(1127226) & BinCount)
                If BinCount Mod 20 = 0 Then AppHelpers.Tick()

                V1 = 0

                ' The inner range is [0, min(1, 1/R)], so R times any point in it is at most 1.
                ' For R = 4 the range is [0, 0.25]; for R = 0.5 it is [0, 1].
                If R > 0 Then
                    V2 = MathHelper.MinValue(1.0#, 1.0# / R)
                Else
                    V2 = 1.0#
                End If

                ' Both branches give the same inner range.
                Select Case S
                    Case 0
                        V3 = V1
                        V4 = V2
                    Case Else
                        V3 = V1
                        V4 = V2
                End Select
                ' BestX receives the location of the best point and BestScore the largest RSum found for
                ' this R over [V3, V4].
                MinimizeByBrent(R, RENLEVO_Beta, V3, V4, BestX, BestScore)

                ' Every evaluated ratio is stored with its score. The refinement after the bin
                ' loop works from these stored pairs, including those from earlier passes.
                Count = Count + 1
                V(Count) = R
                R2(Count) = BestScore

                'Compare AlphaUsed to alpha, if AlphaUsed is within 0.00000001 of zero

                If BestScore < 0.00000001 Then
                    If First = 1 Then
                        X2 = R
                    End If

                ElseIf BestScore <= RENLEVO_Beta.Alpha Then
                    ' Only scores at or below Alpha count as accepted, and the largest of them is
                    ' kept with its ratio in MaxR1. MaxR is not reset between passes, so a later
                    ' pass changes MaxR1 here only by beating the best score of every earlier
                    ' pass.
                    If BestScore > MaxR Then
                        First = 1
                        MaxR1 = R
                        MaxR = BestScore
                        RENLEVO_Beta.Ratio = R
                        RENLEVO_Beta.RSum = MaxR
                    End If
                Else
                    ' The first score above Alpha ends the pass, so bins past the crossing are not
                    ' evaluated.
                    Exit For
                End If

            Next

            ' Upward scan: X2 becomes the smallest stored ratio whose score exceeds Alpha, or the
            ' last R if none does. That value is the new right edge.
            If S = 0 Then
                X2 = R
                For h = 1 To Count
                    If R2(h) > RENLEVO_Beta.Alpha Then
                        If X2 > V(h) Then X2 = V(h)
                    End If
                Next

                MaxAlpha = 0.0#
                ' MaxR1 is then chosen again as the stored ratio at or below that edge with the
                ' largest accepted score. This can replace the value set inside the bin loop.
                For h = 1 To Count
                    If V(h) <= X2 Then
                        If R2(h) <= RENLEVO_Beta.Alpha Then
                            If R2(h) > MaxAlpha Then
                                MaxAlpha = R2(h)
                                MaxR1 = V(h)
                            End If
                        End If
                    End If
                Next

                ' The new left edge sits two spacings below MaxR1. From pass NumSteps - 2 onward
                ' (passes 3 to 5 when NumSteps = 5), it becomes the next-to-last stored ratio
                ' instead, when more than one exists.
                If i + 2 < RENLEVO_Beta.NumSteps Then
                    X1 = MaxR1 - 2.0# * DeltaT
                ElseIf Count > 1 Then
                    X1 = V(Count - 1)
                Else
                    X1 = MaxR1 - 2.0# * DeltaT
                End If

                ' The clamp keeps the scan from going below zero.
                If X1 < 0.0# Then X1 = 0.0#

            Else
                ' The downward scan mirrors this: X1 becomes the largest stored ratio whose score
                ' exceeds Alpha, or 0 if none does, and that is the new lower edge.
                X1 = 0.0#
                For h = 1 To Count
                    If R2(h) > RENLEVO_Beta.Alpha Then
                        If X1 < V(h) Then X1 = V(h)
                    End If
                Next

                MaxAlpha = 0.0#
                For h = 1 To Count
                    If V(h) >= X1 Then
                        If R2(h) <= RENLEVO_Beta.Alpha Then
                            If R2(h) > MaxAlpha Then
                                MaxAlpha = R2(h)
                                MaxR1 = V(h)
                            End If
                        End If
                    End If
                Next

                ' DeltaT is negative here, so X2 lands two spacings above MaxR1. For example,
                ' MaxR1 = 300 with DeltaT = -100 gives X2 = 500.
                X2 = MaxR1 - 2.0# * DeltaT

            End If

            AppHelpers.Tick()

        Next

        ' Flag records which search ran and sends control back to the code that stores its result.
        ' Flag 4 and any other value go to BBLab5.
        Select Case Flag
            Case 1
                GoTo BBLab2
            Case 2
                GoTo BBLab3
            Case 3
                GoTo BBLab4
            Case Else
                GoTo BBLab5
        End Select

    End Sub


    'Computes the bootstrap distributions of the difference, log odds ratio and log ratio
    Public Sub ComputeBootstrapDistributions(ByRef RENLEVO_Beta As Statistics.AnalysisInput, _
                                    ByRef Boot As Network.BootType, _
                                    ByRef PanelFrm As BRAVATRO.PanelFrm)

        ' Each array holds Boot.Nb replicates, read from index 1.
        ReDim Boot.P2B.D.X(Boot.Nb), Boot.P2B.O.X(Boot.Nb), Boot.P2B.r.X(Boot.Nb)

        Dim Replicate As Integer
        Dim MarginalS1() As Integer
        Dim MarginalS2() As Integer
        ' Int truncates each count before summing, so Size1 and Size2 are whole group sizes.
        Dim Size1 As Integer = CInt(Int(RENLEVO_Beta.Successes1) + Int(RENLEVO_Beta.Failures1))
        Dim Size2 As Integer = CInt(Int(RENLEVO_Beta.Successes2) + Int(RENLEVO_Beta.Failures2))

        'generate the bootstrap counts
        Call GenerateBinomialSamples(Size1, RENLEVO_Beta.P1, Boot.Nb, MarginalS1)
        Call GenerateBinomialSamples(Size2, RENLEVO_Beta.P2, Boot.Nb, MarginalS2)

        Dim Prop1 As Double
        Dim Prop2 As Double
        Dim S1 As Double
        Dim F1 As Double
        Dim S2 As Double
        Dim F2 As Double

        'calculate statistics
        For Replicate = 1 To Boot.Nb
            ' A progress note is posted every 100 replicates and a UI tick every 500.
            If Replicate Mod 100 = 0 Then
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(834732) & Replicate)
                If Replicate Mod 500 = 0 Then AppHelpers.Tick()
            End If
            ' MarginalS1(Replicate) is read as the success count of that replicate. Failures are the
            ' remainder of the group size.
            S1 = MarginalS1(Replicate)
            F1 = Size1 - S1
            S2 = MarginalS2(Replicate)
            F2 = Size2 - S2

            ' CorrectionType 1 replaces only zero cells with CorrectionAdjust, and 2 adds it to
            ' every cell. Any other value leaves the counts as drawn.
            Select Case RENLEVO_Beta.CorrectionType
                Case 1
                    If S1 = 0.0# Then S1 = RENLEVO_Beta.CorrectionAdjust
                    If F1 = 0.0# Then F1 = RENLEVO_Beta.CorrectionAdjust
                    If S2 = 0.0# Then S2 = RENLEVO_Beta.CorrectionAdjust
                    If F2 = 0.0# Then F2 = RENLEVO_Beta.CorrectionAdjust
                Case 2
                    S1 = S1 + RENLEVO_Beta.CorrectionAdjust
                    F1 = F1 + RENLEVO_Beta.CorrectionAdjust
                    S2 = S2 + RENLEVO_Beta.CorrectionAdjust
                    F2 = F2 + RENLEVO_Beta.CorrectionAdjust
            End Select

            Prop1 = S1 / (S1 + F1)
            Prop2 = S2 / (S2 + F2)
            ' The difference uses the corrected counts, before the extra 0.5 below is added.
            Boot.P2B.D.X(Replicate) = Prop1 - Prop2
            ' If a cell is still zero, 0.5 is added to all four so that the logs and divisions
            ' below stay finite. Example with no correction: S1 = 0, F1 = 10, S2 = 5, F2 = 5 give
            ' a difference of -0.5. The cells become 0.5, 10.5, 5.5 and 5.5, so the log odds ratio
            ' is ln(0.5*5.5/(10.5*5.5)) ≈ -3.04 and the log ratio is ln((0.5/11)/0.5) ≈ -2.40.
            If S1 = 0 Or F1 = 0 Or S2 = 0 Or F2 = 0 Then
                S1 = S1 + 0.5
                F1 = F1 + 0.5
                S2 = S2 + 0.5
                F2 = F2 + 0.5
            End If

            Prop1 = S1 / (S1 + F1)
            Prop2 = S2 / (S2 + F2)
            ' This equals ln(S1*F2/(F1*S2)) on the adjusted cells.
            Boot.P2B.O.X(Replicate) = Math.Log(Prop1 * (1 - Prop2) / Prop2 / (1 - Prop1))
            Boot.P2B.r.X(Replicate) = Math.Log(Prop1 / Prop2)

        Next Replicate


        ' The per-replicate counts are no longer needed once the statistics are stored.
        ReDim MarginalS1(0)
        ReDim MarginalS2(0)

        ' A difference of two proportions lies in [-1, 1]. The two log scales get the widest
        ' finite range, since Math.Abs(-1.7E+308) is 1.7E+308.
        Boot.P2B.D.Min = -1
        Boot.P2B.D.Max = 1
        Boot.P2B.O.Min = -1.7E+308
        Boot.P2B.O.Max = Math.Abs(-1.7E+308)
        Boot.P2B.r.Min = -1.7E+308
        Boot.P2B.r.Max = Math.Abs(-1.7E+308)

        ' The observed values use the same scale as the replicates. A non-positive odds ratio
        ' gives 0, while a non-positive ratio leaves r.Value as it already was.
        If RENLEVO_Beta.Estimate.OddsRatio > 0.0# Then
            Boot.P2B.O.Value = Math.Log(RENLEVO_Beta.Estimate.OddsRatio)
        Else
            Boot.P2B.O.Value = 0.0#
        End If

        If RENLEVO_Beta.Estimate.Ratio > 0.0# Then
            Boot.P2B.r.Value = Math.Log(RENLEVO_Beta.Estimate.Ratio)
        End If

        Boot.P2B.D.Value = RENLEVO_Beta.P1 - RENLEVO_Beta.P2

        ' All three statistics get limits from the same Nb, alpha levels, percentiles and interval
        ' type.
        Call BootstrapRegression.ComputeBootstrapLimits(Boot.Nb, Boot.NAlphas, Boot.Percentiles, Boot.CL_Type, Boot.Alpha, Boot.P2B.D)
        Call BootstrapRegression.ComputeBootstrapLimits(Boot.Nb, Boot.NAlphas, Boot.Percentiles, Boot.CL_Type, Boot.Alpha, Boot.P2B.O)
        Call BootstrapRegression.ComputeBootstrapLimits(Boot.Nb, Boot.NAlphas, Boot.Percentiles, Boot.CL_Type, Boot.Alpha, Boot.P2B.r)

    End Sub
#End Region

#Region "Proportion 2"

    '   Brent minimization of the negative score between A and B
    Public Sub MinimizeByBrent(ByRef Ratio As Double, _
                               ByRef RENLEVO_Beta As StatTypes.P2ScoreType, _
                               ByRef A As Double, _
                               ByRef B As Double, _
                               ByRef XBest As Double, _
                               ByRef FBest As Double)

        Dim DStep As Double
        Dim C As Double
        Dim PTerm As Double
        Dim QTerm As Double
        Dim RTerm As Double
        Dim Iter As Integer
        ' The loop runs at most 100 iterations. C is the golden-section fraction (3 - √5)/2, used
        ' whenever a parabolic step is rejected.
        Dim ITMAX As Integer = 100
        C = 0.381966

        Dim X As Double
        Dim V As Double
        Dim W As Double
        Dim U As Double
        Dim MidPoint As Double
        Dim XM As Double
        Dim Values1 As Double
        Dim Values2 As Double
        Dim EStep As Double
        Dim ETemp As Double
        Dim FX As Double
        Dim FV As Double
        Dim FW As Double
        Dim FU As Double
        Dim Tol As Double
        Dim Tol1 As Double
        Dim Tol2 As Double
        ' The loop stops once X is within 2*Tol1 - (b - a)/2 of the bracket midpoint. Tol1 =
        ' 1e-11*|X| + 1e-10, so the test still works near X = 0.
        Dim ZEPS As Double = 0.0000000001
        Tol = 0.00000000001

        ' Values1 and Values2 hold the current bracket [a, b]. EStep = 0 makes the first step a
        ' golden-section step.
        MidPoint = (A + B) / 2.0#
        Values1 = MathHelper.MinValue(A, B)
        Values2 = MathHelper.Larger(A, B)
        V = MidPoint
        W = V
        X = V
        EStep = 0.0#

        ' A coarse scan supplies the starting X and its score. Scores are negated throughout, so
        ' minimizing FX maximizes RSum.
        ScanForMaximum(Ratio, RENLEVO_Beta, A, B, XBest, FBest)
        RENLEVO_Beta.Ratio = Ratio
        X = XBest

        FX = -FBest
        FV = FX
        FW = FX

        For Iter = 1 To ITMAX

            XM = 0.5 * (Values1 + Values2)
            Tol1 = Tol * Math.Abs(X) + ZEPS
            Tol2 = 2.0# * Tol1

            If (Math.Abs(X - XM) <= Tol2 - 0.5 * (Values2 - Values1)) Then
                Exit For
            End If

            ' Parabolic step: a parabola is fitted through X, W and V. The step is rejected if it
            ' is not smaller than half the step before last, or if it would leave the bracket.
            If (Math.Abs(EStep) > Tol1) Then
                RTerm = (X - W) * (FX - FV)
                QTerm = (X - V) * (FX - FW)
                PTerm = (X - V) * QTerm - (X - W) * RTerm
                QTerm = 2.0 * (QTerm - RTerm)
                If (QTerm > 0.0) Then PTerm = -PTerm
                QTerm = Math.Abs(QTerm)
                ETemp = EStep
                EStep = DStep

                If (Math.Abs(PTerm) >= Math.Abs(0.5 * QTerm * ETemp) _
                      Or PTerm <= QTerm * (Values1 - X) _
                      Or PTerm >= QTerm * (Values2 - X)) Then
                    GoTo IParabolicInterpolationFailed

                End If

                DStep = PTerm / QTerm
                U = X + DStep
                ' A trial point within Tol2 of either end is replaced by a step of Tol1 toward the
                ' midpoint.
                If ((U - Values1 < Tol2 Or Values2 - U < Tol2)) Then
                    If ((XM - X) < 0.0) Then
                        DStep = -Math.Abs(Tol1)
                    Else
                        DStep = Math.Abs(Tol1)
                    End If
                End If
                GoTo ParabolicInterpolationSuccess
            End If
IParabolicInterpolationFailed:

            ' Golden-section step into the larger of the two segments on either side of X.
            If (X >= XM) Then
                EStep = (Values1 - X)
            Else
                EStep = (Values2 - X)
            End If
            DStep = C * EStep

ParabolicInterpolationSuccess:

            ' No evaluation is ever closer than Tol1 to X.
            If (Math.Abs(DStep) >= Tol1) Then
                U = X + DStep
            ElseIf (DStep < 0.0) Then
                U = X - Math.Abs(Tol1)
            Else
                U = X + Math.Abs(Tol1)
            End If

            ' Ratio is written into the structure before each evaluation so that the field holds
            ' the R being profiled. The result is read from RSum.
            RENLEVO_Beta.Ratio = Ratio
            Call ScoreEvaluator.EvaluateScore(1, U, RENLEVO_Beta)

            FU = -RENLEVO_Beta.RSum

            ' If U is no worse, the bracket drops the side beyond the old X, and X, W and V shift
            ' down one place. Otherwise U only tightens its own side and may become W or V, the
            ' second and third best points.
            If (FU <= FX) Then
                If (U >= X) Then
                    Values1 = X
                Else
                    Values2 = X
                End If
                V = W
                FV = FW
                W = X
                FW = FX
                X = U
                FX = FU

            Else
                If (U < X) Then
                    Values1 = U
                Else
                    Values2 = U
                End If
                If (FU <= FW Or W = X) Then
                    V = W
                    FV = FW
                    W = U
                    FW = FU
                ElseIf (FU <= FV Or V = X Or V = W) Then
                    V = U
                    FV = FU
                End If

            End If

        Next Iter

        ' The score is negated back, so FBest is the largest RSum found.
        XBest = X
        FBest = -FX

    End Sub


    '   Scans the interval between A and B for the largest score
    Public Sub ScanForMaximum(ByRef Ratio As Double, _
                              ByRef RENLEVO_Beta As StatTypes.P2ScoreType, _
                              ByRef A As Double, _
                              ByRef B As Double, _
                              ByRef XBest As Double, _
                              ByRef FBest As Double)

        Dim Range As Double
        Dim k As Integer
        Dim StepSize As Double
        Dim NSteps As Integer
        Dim Y As Double
        Dim Upper As Double
        Dim Lower As Double = MathHelper.MinValue(A, B)
        Upper = MathHelper.Larger(A, B)
        Range = Upper - Lower

        ' Wider intervals get more points: 15 above 1, 10 above 0.5, otherwise 5. For example, A =
        ' 0 and B = 0.25 give the points 0, 0.0625, 0.125, 0.1875 and 0.25, with the midpoint
        ' among them.
        If Range > 1.0# Then
            NSteps = 15
        ElseIf Range > 0.5 Then
            NSteps = 10
        Else
            NSteps = 5
        End If

        StepSize = (Upper - Lower) / (NSteps - 1)
        Y = Lower - StepSize

        RENLEVO_Beta.Ratio = Ratio
        ' The midpoint is scored first. A grid point replaces it only with a strictly larger RSum,
        ' so ties keep the earlier point.
        XBest = (A + B) / 2.0#
        Call ScoreEvaluator.EvaluateScore(1, XBest, RENLEVO_Beta)
        FBest = RENLEVO_Beta.RSum

        ' The grid includes both ends of the interval.
        For k = 1 To NSteps
            Y = Y + StepSize
            Call ScoreEvaluator.EvaluateScore(1, Y, RENLEVO_Beta)
            If RENLEVO_Beta.RSum > FBest Then
                FBest = RENLEVO_Beta.RSum
                XBest = Y
            End If
        Next

    End Sub


    '   Computes the score curve over the grid and refines its local maxima
    Public Sub ComputeScoreCurve(ByRef RENLEVO_Beta As StatTypes.P2ScoreType, _
                                 ByRef Grid As Statistics.ScoreData, _
                                 ByRef MaxScores As Double(), _
                                 ByRef MaxParams As Double(), _
                                 PanelFrm As BRAVATRO.PanelFrm)

        ' Only index 1 of MaxParams and MaxScores is used. The grid arrays are read from 1 to
        ' NumPoints.
        ReDim MaxParams(1)
        ReDim MaxScores(1)
        ReDim Grid.GridX(Grid.NumPoints)
        ReDim Grid.GridScore(Grid.NumPoints)

        ' The limits keep the grid inside (0, 1). For TType 1, x + Delta also stays inside (0, 1):
        ' Delta = 0.2 gives [1e-10, 0.7999999999] and Delta = -0.2 gives [0.2000000001,
        ' 0.9999999999]. For TType 2 and 3, Ratio or OddsRatio times x is at most 1. Any other
        ' TType keeps the limits Grid already had.
        Select Case RENLEVO_Beta.TType
            Case 1
                If RENLEVO_Beta.Delta > 0.0# Then
                    Grid.LowerLimit = 0.0000000001
                    Grid.UpperLimit = 0.9999999999 - RENLEVO_Beta.Delta
                Else
                    Grid.LowerLimit = Math.Abs(RENLEVO_Beta.Delta) + 0.0000000001
                    Grid.UpperLimit = 0.9999999999
                End If
            Case 2
                Grid.LowerLimit = 0.0000000001
                Grid.UpperLimit = MathHelper.MinValue(0.9999999999, 1.0# / RENLEVO_Beta.Ratio)
            Case 3
                Grid.LowerLimit = 0.0000000001
                Grid.UpperLimit = MathHelper.MinValue(0.9999999999, 1.0# / RENLEVO_Beta.OddsRatio)
        End Select

        TableUtil.CompleteTable(RENLEVO_Beta.T)

        Dim Prefix As String
        Dim BestParam As Double
        Dim k As Integer
        ' NumPoints must be at least 2 for the spacing and the neighbour lookups below to be
        ' defined.
        Dim StepSize As Double = Math.Abs(Grid.UpperLimit - Grid.LowerLimit) / (Grid.NumPoints - 1)
        Grid.MaxScore = 0
        Grid.MaxAt = 0
        ' Prefix holds only the scan prefix. Every later note appends it, not the existing notes text.
        Prefix = StringTable2.GetText(1077831)

        Dim XLow As Double
        Dim XHigh As Double
        Dim BestX As Double
        Dim BestScore As Double

        For k = 1 To Grid.NumPoints
            If k Mod 5 = 0 Then
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, Prefix & StringTable2.GetText(1077838) & k)
                AppHelpers.Tick()
            End If
            Grid.GridX(k) = Grid.LowerLimit + (k - 1) * StepSize
            ' AccumulateScoreInterval writes the score into GridScore(k) and a second output into
            ' MaxParams(1).
            Call HypothesisTests.AccumulateScoreInterval(Grid.GridX(k), RENLEVO_Beta, Grid.GridScore(k), MaxParams(1))
            ' With >=, the last of several tied grid maxima wins. BestParam keeps the MaxParams(1)
            ' value paired with it, because every later evaluation overwrites MaxParams(1).
            If Grid.GridScore(k) >= Grid.MaxScore Then
                Grid.MaxScore = Grid.GridScore(k)
                Grid.MaxAt = Grid.GridX(k)
                BestParam = MaxParams(1)
            End If
        Next

        ' In the refinement pass, an end point higher than its neighbour, or an interior point
        ' higher than both neighbours, is searched by Brent between the neighbouring grid points.
        ' The result replaces the grid maximum only if it is strictly higher.
        For k = 1 To Grid.NumPoints
            If k = 1 Then
                If Grid.GridScore(k + 1) < Grid.GridScore(k) Then
                    XLow = Grid.GridX(k)
                    XHigh = Grid.GridX(k + 1)
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, Prefix & StringTable2.GetText(1077851) & k)
                    AppHelpers.Tick()
                    FindBoundByBrent(RENLEVO_Beta, XLow, XHigh, BestX, BestScore, MaxParams(1))
                    If BestScore > Grid.MaxScore Then
                        Grid.MaxScore = BestScore
                        Grid.MaxAt = BestX
                        BestParam = MaxParams(1)
                    End If
                End If
            ElseIf k = Grid.NumPoints Then
                If Grid.GridScore(k - 1) < Grid.GridScore(k) Then
                    XLow = Grid.GridX(k - 1)
                    XHigh = Grid.GridX(k)
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, Prefix & StringTable2.GetText(1077851) & k)
                    AppHelpers.Tick()
                    FindBoundByBrent(RENLEVO_Beta, XLow, XHigh, BestX, BestScore, MaxParams(1))
                    If BestScore > Grid.MaxScore Then
                        Grid.MaxScore = BestScore
                        Grid.MaxAt = BestX
                        BestParam = MaxParams(1)
                    End If
                End If
            ElseIf Grid.GridScore(k - 1) < Grid.GridScore(k) And Grid.GridScore(k + 1) < Grid.GridScore(k) Then
                XLow = Grid.GridX(k - 1)
                XHigh = Grid.GridX(k + 1)
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, Prefix & StringTable2.GetText(1077851) & k)
                AppHelpers.Tick()
                FindBoundByBrent(RENLEVO_Beta, XLow, XHigh, BestX, BestScore, MaxParams(1))
                If BestScore > Grid.MaxScore Then
                    Grid.MaxScore = BestScore
                    Grid.MaxAt = BestX
                    BestParam = MaxParams(1)
                End If
            End If
        Next

        ' The parameter paired with the best score is restored here, because the refinements leave
        ' MaxParams(1) set by their last evaluation.
        MaxParams(1) = BestParam
        MaxScores(1) = Grid.MaxScore

    End Sub


    '   Brent search for the largest score interval value between A and B
    Public Sub FindBoundByBrent(ByRef RENLEVO_Beta As StatTypes.P2ScoreType, _
                                ByRef A As Double, _
                                ByRef B As Double, _
                                ByRef XBest As Double, _
                                ByRef FBest As Double, _
                                ByRef Param As Double)

        Dim FX As Double
        Dim FU As Double
        Dim DStep As Double
        Dim C As Double
        Dim PTerm As Double
        Dim QTerm As Double
        Dim RTerm As Double
        Dim FW As Double
        Dim FV As Double
        Dim Iter As Integer
        Dim ITMAX As Integer = 100
        C = 0.381966

        Dim EStep As Double
        Dim ETemp As Double
        Dim Tol As Double
        Dim Tol1 As Double
        Dim Tol2 As Double
        Dim V As Double
        Dim XM As Double
        Dim W As Double
        Dim Values2 As Double
        Dim Values1 As Double
        Dim MidPoint As Double
        Dim U As Double
        Dim X As Double
        Dim ZEPS As Double = 0.0000000001
        ' Same Brent iteration as MinimizeByBrent, but with a tighter relative tolerance of 1e-13,
        ' no coarse scan, and AccumulateScoreInterval as the score.
        Tol = 1.0E-13

        MidPoint = (A + B) / 2.0#
        Values1 = MathHelper.MinValue(A, B)
        Values2 = MathHelper.Larger(A, B)
        V = MidPoint
        W = V
        X = V
        EStep = 0.0#

        ' The search starts at the bracket midpoint, and scores are negated so that the
        ' minimization finds the largest score.
        Call HypothesisTests.AccumulateScoreInterval(X, RENLEVO_Beta, FX, Param)
        FX = -FX
        FV = FX
        FW = FX

        For Iter = 1 To ITMAX

            XM = 0.5 * (Values1 + Values2)
            Tol1 = Tol * Math.Abs(X) + ZEPS
            Tol2 = 2.0# * Tol1

            If (Math.Abs(X - XM) <= Tol2 - 0.5 * (Values2 - Values1)) Then
                Exit For
            End If

            If (Math.Abs(EStep) > Tol1) Then
                RTerm = (X - W) * (FX - FV)
                QTerm = (X - V) * (FX - FW)
                PTerm = (X - V) * QTerm - (X - W) * RTerm
                QTerm = 2.0 * (QTerm - RTerm)
                If (QTerm > 0.0) Then PTerm = -PTerm
                QTerm = Math.Abs(QTerm)
                ETemp = EStep
                EStep = DStep

                If (Math.Abs(PTerm) >= Math.Abs(0.5 * QTerm * ETemp) _
                      Or PTerm <= QTerm * (Values1 - X) _
                      Or PTerm >= QTerm * (Values2 - X)) Then
                    GoTo IParabolicInterpolationFailed

                End If

                DStep = PTerm / QTerm
                U = X + DStep
                If ((U - Values1 < Tol2 Or Values2 - U < Tol2)) Then
                    If ((XM - X) < 0.0) Then
                        DStep = -Math.Abs(Tol1)
                    Else
                        DStep = Math.Abs(Tol1)
                    End If
                End If
                GoTo ParabolicInterpolationSuccess
            End If
IParabolicInterpolationFailed:

            If (X >= XM) Then
                EStep = (Values1 - X)
            Else
                EStep = (Values2 - X)
            End If
            DStep = C * EStep

ParabolicInterpolationSuccess:

            If (Math.Abs(DStep) >= Tol1) Then
                U = X + DStep
            ElseIf (DStep < 0.0) Then
                U = X - Math.Abs(Tol1)
            Else
                U = X + Math.Abs(Tol1)
            End If

            ' Param is overwritten by every evaluation, so on return it holds the output for the
            ' last evaluated U.
            Call HypothesisTests.AccumulateScoreInterval(U, RENLEVO_Beta, FU, Param)
            FU = -FU

            If (FU <= FX) Then
                If (U >= X) Then
                    Values1 = X
                Else
                    Values2 = X
                End If
                V = W
                FV = FW
                W = X
                FW = FX
                X = U
                FX = FU

            Else
                If (U < X) Then
                    Values1 = U
                Else
                    Values2 = U
                End If
                If (FU <= FW Or W = X) Then
                    V = W
                    FV = FW
                    W = U
                    FW = FU
                ElseIf (FU <= FV Or V = X Or V = W) Then
                    V = U
                    FV = FU
                End If

            End If

        Next Iter

        ' FBest is the largest score found, at XBest.
        XBest = X
        FBest = -FX

    End Sub

#End Region

End Module
End Namespace
