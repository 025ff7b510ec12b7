' Formats test outcomes and computes statistics for two-by-two tables: one-sided equivalence
' p-values and decisions, row, column and marginal proportions with their limits, binomial random
' draws, and real roots of cubics. Every method is a Sub whose parameters are all ByRef, so
' results are written into the passed structure or output arguments. The value -1.7E+308 is the
' missing-value marker throughout: helpers such as SolveRoot and SolveQuadratic are checked for
' it, and these methods store it wherever a result cannot be formed. Both contingency methods copy
' counts into cells and derive all totals before asking for any limits, so the limit calls see
' filled totals.
Namespace Charting
Partial Friend Module ReportWriter3

    ''' <summary>
    ''' Chooses display text for one result. A negative PValue or a Value equal to the sentinel
    ''' marks it unavailable; otherwise both numbers are formatted and the decision comes from
    ''' comparing PValue with Alpha.
    ''' </summary>
    Public Sub ResolveLabels(ByRef Value As Double, ByRef PValue As Double, ByRef Alpha As Double, ByRef ValueFormat As String, ByRef PValueFormat As String, ByRef MissingLabel As String, ByRef RejectLabel As String, ByRef AcceptLabel As String, ByRef ValueText As String, ByRef PValueText As String, ByRef DecisionText As String)

        ' Both texts are blanked in the missing case so that no number is shown beside
        ' MissingLabel.
        If (PValue < 0.0) Or (Value = -1.7E+308) Then
            ValueText = ""
            PValueText = ""
            DecisionText = MissingLabel
        Else
            ValueText = FormatHelpers.FormatNumber(Value, ValueFormat)
            PValueText = FormatHelpers.FormatNumber(PValue, PValueFormat)
            ' The comparison is inclusive: PValue 0.05 with Alpha 0.05 gives RejectLabel, while
            ' 0.0501 gives AcceptLabel.
            If PValue <= Alpha Then
                DecisionText = RejectLabel
            Else
                DecisionText = AcceptLabel
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs two one-sided searches, against LowBound and then UpBound, turns each root into a
    ''' p-value, and sets the decisions from confidence limits. EquivTest serves as both input
    ''' (bounds, ZScore) and output.
    ''' </summary>
    Public Sub RunEquivalenceTest(ByRef TestType As Integer, ByRef CellA As Double, ByRef CellB As Double, ByRef CellC As Double, ByRef CellD As Double, ByRef EquivTest As EquivalenceTests.EquivTestType)

        Dim Small As Double
        Dim StepValue As Double
        Dim Max As Double
        Dim Min As Double
        Dim Z(7) As Double
        Dim LimitLower As Double
        Dim Answer As Double
        Dim Mean As Double
        Dim Iterations As Integer
        Dim CN2 As Double
        Dim SearchArg1 As Integer
        Dim SearchArg2 As Integer

        ' Fills EquivTest.ConfidenceLimit, which only the decision steps at the end read; the root
        ' searches below work from Z.
        EffectEstimator.ComputeLimits(TestType, CellA, CellB, CellC, CellD, EquivTest.ZScore, EquivTest.ConfidenceLimit)

        ' Z packs the inputs shared by the search routines from index 1 (index 0 is unused): the
        ' four cells, the bound under test, a side flag, and TestType. The flag is 1.0 for the
        ' lower pass and 0.0 for the upper pass.
        Z(1) = CellA
        Z(2) = CellB
        Z(3) = CellC
        Z(4) = CellD
        Z(5) = EquivTest.LowBound
        Z(6) = 1.0
        Z(7) = TestType

        ' Both passes share the iteration cap of 500 and the tolerance 1E-12 handed to the range
        ' search and the root solver.
        Iterations = 500
        Small = 0.000000000001

        Min = -10.0
        Max = 10.0
        StepValue = 1.0

        '*****START LOWER TEST HERE*****

        SearchArg1 = 12
        ' LimitLower and Mean are filled here and then passed straight to SolveRoot as its two
        ' starting values.
        TableUtil.CNSearchRange(SearchArg1, Min, Max, StepValue, LimitLower, Mean, Z, Iterations)

        ' When the two returned values coincide, LimitLower falls back to Min (-10), so the values
        ' handed to SolveRoot differ.
        If LimitLower = Mean Then LimitLower = Min

        ' The search arguments are passed ByRef and can be changed by the callee, so they are set
        ' again before each call.
        SearchArg1 = 12
        SearchArg2 = 0
        ' When SolveRoot yields the sentinel, the check below stores the sentinel in PValue1
        ' instead of converting it.
        Answer = BoundEvaluator.SolveRoot(SearchArg1, SearchArg2, LimitLower, Mean, Small, Z, Iterations)

        '*****END LOWER TEST HERE*****

        If Answer <> -1.7E+308 Then
            EquivTest.PValue1 = MathHelper2.CNpValue_Auto(Answer)
        Else
            EquivTest.PValue1 = -1.7E+308
        End If

        '*****UPPER LIMIT TEST STARTS HERE*****

        Z(5) = EquivTest.UpBound
        ' The second pass reuses Z with UpBound in slot 5 and flag 0.0; the cells and TestType
        ' stay from the first pass, while LimitLower and Mean are overwritten.
        Z(6) = 0.0

        SearchArg2 = 12
        TableUtil.CNSearchRange(SearchArg2, Min, Max, StepValue, LimitLower, Mean, Z, Iterations)
        SearchArg2 = 12
        SearchArg1 = 0
        ' The roles of the two argument variables swap here, but the values passed stay 12 then 0,
        ' as in the lower pass.
        CN2 = BoundEvaluator.SolveRoot(SearchArg2, SearchArg1, LimitLower, Mean, Small, Z, Iterations)

        '*****UPPER LIMIT TEST ENDED HERE*****

        If CN2 <> -1.7E+308 Then
            EquivTest.PValue2 = MathHelper2.CNpValue_Auto(CN2)
        Else
            EquivTest.PValue2 = -1.7E+308
        End If

        ' The overall p-value comes from the two one-sided p-values through MathHelper.Larger, and
        ' either may be the sentinel.
        EquivTest.PValue = MathHelper.Larger(EquivTest.PValue1, EquivTest.PValue2)

        ' The combined decision needs both limits. With limits -0.3 and 0.5 and bounds -0.5 and
        ' 0.6, both checks pass and text 275725 is chosen; an upper limit of 0.7 would choose
        ' 275732.
        If (EquivTest.ConfidenceLimit.Lower <> -1.7E+308) And (EquivTest.ConfidenceLimit.Upper <> -1.7E+308) Then
            If (EquivTest.ConfidenceLimit.Lower >= EquivTest.LowBound) And (EquivTest.ConfidenceLimit.Upper <= EquivTest.UpBound) Then
                EquivTest.Decision = StringTable2.GetText(275725)
            Else
                EquivTest.Decision = StringTable2.GetText(275732)
            End If
            ' MinBound takes the absolute values of both limits; limits -0.3 and 0.5 pass 0.3 and
            ' 0.5 to MathHelper.Larger.
            EquivTest.MinBound = MathHelper.Larger(Math.Abs(EquivTest.ConfidenceLimit.Lower), Math.Abs(EquivTest.ConfidenceLimit.Upper))
        Else
            EquivTest.Decision = StringTable2.GetText(152145)
            ' With either limit missing, Decision gets text 152145 and MinBound the sentinel.
            EquivTest.MinBound = -1.7E+308
        End If

        ' Decision2 judges only the upper limit against UpBound, so it can be set even when the
        ' lower limit is missing.
        If EquivTest.ConfidenceLimit.Upper <> -1.7E+308 Then
            If (EquivTest.ConfidenceLimit.Upper <= EquivTest.UpBound) Then
                EquivTest.Decision2 = StringTable2.GetText(275725)
            Else
                EquivTest.Decision2 = StringTable2.GetText(275732)
            End If
        Else
            EquivTest.Decision2 = StringTable2.GetText(152145)
        End If

        ' Decision1 is the mirror check, using only the lower limit against LowBound.
        If EquivTest.ConfidenceLimit.Lower <> -1.7E+308 Then
            If (EquivTest.ConfidenceLimit.Lower >= EquivTest.LowBound) Then
                EquivTest.Decision1 = StringTable2.GetText(275725)
            Else
                EquivTest.Decision1 = StringTable2.GetText(275732)
            End If
        Else
            EquivTest.Decision1 = StringTable2.GetText(152145)
        End If

    End Sub

    ''' <summary>
    ''' Fills a ContingencyTable from its four counts: totals, marginal and conditional proportions,
    ''' then limits for A within row one and D within row two, effect limits in both column orders,
    ''' and odds ratio limits, each at the given Alpha.
    ''' </summary>
    Public Sub ComputeContingencyRatios(ByRef Alpha As Double, ByRef Table As EquivalenceTests.ContingencyTable)

        ' The cells are copied from the counts first because every later step, including the limit
        ' calls, reads the cells.
        Table.CellA = Table.CountA
        Table.CellB = Table.CountB
        Table.CellC = Table.CountC
        Table.CellD = Table.CountD
        ' A and B form row one, C and D row two, so A and C form column one. With A=3, B=1, C=2,
        ' D=4: Row1Total 4, Row2Total 6, Col1Total 5, Col2Total 5, GrandTotal 10.
        Table.Col1Total = Table.CountA + Table.CountC
        Table.Col2Total = Table.CountB + Table.CountD
        Table.Row1Total = Table.CountA + Table.CountB
        Table.Row2Total = Table.CountC + Table.CountD
        Table.GrandTotal = Table.Col1Total + Table.Col2Total
        ' Shares of the grand total; in the example Row1Prop is 0.4 and Col1Prop 0.5.
        Table.Row1Prop = Table.Row1Total / Table.GrandTotal
        Table.Row2Prop = Table.Row2Total / Table.GrandTotal
        Table.Col1Prop = Table.Col1Total / Table.GrandTotal
        Table.Col2Prop = Table.Col2Total / Table.GrandTotal

        ' Within-row proportions need a positive row total, otherwise both get the sentinel; in
        ' the example RowPropA is 3/4 = 0.75 and RowPropB 0.25.
        If Table.Row1Total > 0.0 Then
            Table.RowPropA = Table.CellA / Table.Row1Total
            Table.RowPropB = Table.CellB / Table.Row1Total
        Else
            Table.RowPropA = -1.7E+308
            Table.RowPropB = -1.7E+308
        End If

        If Table.Row2Total > 0.0 Then
            Table.RowPropC = Table.CellC / Table.Row2Total
            Table.RowPropD = Table.CellD / Table.Row2Total
        Else
            Table.RowPropC = -1.7E+308
            Table.RowPropD = -1.7E+308
        End If

        ' Column proportions divide by column totals: ColPropA is 3/5 = 0.6 in the example.
        If Table.Col1Total > 0.0 Then
            Table.ColPropA = Table.CellA / Table.Col1Total
            Table.ColPropC = Table.CellC / Table.Col1Total
        Else
            Table.ColPropA = -1.7E+308
            Table.ColPropC = -1.7E+308
        End If

        If Table.Col2Total > 0.0 Then
            Table.ColPropB = Table.CellB / Table.Col2Total
            Table.ColPropD = Table.CellD / Table.Col2Total
        Else
            Table.ColPropB = -1.7E+308
            Table.ColPropD = -1.7E+308
        End If

        ' Correction is never assigned here, so both proportion-limit calls receive the default 0.
        Dim Correction As Double
        Dim LimitType As Integer = 1
        ScoreEvaluator.ComputeProportionLimits(LimitType, Table.CellA, Table.Row1Total, Correction, Alpha, Table.LimitsRowA)
        ' LimitType is passed ByRef and is set again before each call in case the callee changes
        ' it.
        LimitType = 1
        ScoreEvaluator.ComputeProportionLimits(LimitType, Table.CellD, Table.Row2Total, Correction, Alpha, Table.LimitsRowD)
        LimitType = 8
        EffectEstimator.ComputeLimits(LimitType, Table.CellA, Table.CellB, Table.CellC, Table.CellD, Alpha, Table.EffectLimits)
        LimitType = 8
        ' The same effect limits with the columns swapped (B, A, D, C), describing the table with
        ' its column order reversed.
        EffectEstimator.ComputeLimits(LimitType, Table.CellB, Table.CellA, Table.CellD, Table.CellC, Alpha, Table.ReverseEffectLimits)
        ' This call asks for two odds ratio limit results; the extended method below asks for
        ' three.
        ComputeOddsRatioLimits(Table.CellA, Table.CellB, Table.CellC, Table.CellD, Alpha, Table.OddsRatioLimits1, Table.OddsRatioLimits2)

    End Sub

    ''' <summary>
    ''' Extended form of ComputeContingencyRatios: it adds diagonal totals, applies the table's
    ''' LimitMethod to every cell within its row and column and to three shares of the grand total,
    ''' and lets EffectMethod choose the effect measure.
    ''' </summary>
    Public Sub ComputeExtendedContingencyStatistics(ByRef ContinuityValue As Double, ByRef Alpha As Double, ByRef Table As EquivalenceTests.ExtendedContingencyTable)

        Table.CellA = Table.CountA
        Table.CellB = Table.CountB
        Table.CellC = Table.CountC
        Table.CellD = Table.CountD
        Table.Col1Total = Table.CountA + Table.CountC
        Table.Col2Total = Table.CountB + Table.CountD
        Table.Row1Total = Table.CountA + Table.CountB
        Table.Row2Total = Table.CountC + Table.CountD
        ' Diagonal A+D and off-diagonal B+C; with A=3, B=1, C=2, D=4 they are 7 and 3.
        Table.DiagonalTotal = Table.CountA + Table.CountD
        Table.OffDiagonalTotal = Table.CountB + Table.CountC
        Table.GrandTotal = Table.Col1Total + Table.Col2Total
        Table.Row1Prop = Table.Row1Total / Table.GrandTotal
        Table.Row2Prop = Table.Row2Total / Table.GrandTotal
        Table.Col1Prop = Table.Col1Total / Table.GrandTotal
        Table.Col2Prop = Table.Col2Total / Table.GrandTotal

        If Table.Row1Total > 0.0 Then
            Table.RowPropA = Table.CellA / Table.Row1Total
            Table.RowPropB = Table.CellB / Table.Row1Total
        Else
            Table.RowPropA = -1.7E+308
            Table.RowPropB = -1.7E+308
        End If

        If Table.Row2Total > 0.0 Then
            Table.RowPropC = Table.CellC / Table.Row2Total
            Table.RowPropD = Table.CellD / Table.Row2Total
        Else
            Table.RowPropC = -1.7E+308
            Table.RowPropD = -1.7E+308
        End If

        If Table.Col1Total > 0.0 Then
            Table.ColPropA = Table.CellA / Table.Col1Total
            Table.ColPropC = Table.CellC / Table.Col1Total
        Else
            Table.ColPropA = -1.7E+308
            Table.ColPropC = -1.7E+308
        End If

        If Table.Col2Total > 0.0 Then
            Table.ColPropB = Table.CellB / Table.Col2Total
            Table.ColPropD = Table.CellD / Table.Col2Total
        Else
            Table.ColPropB = -1.7E+308
            Table.ColPropD = -1.7E+308
        End If

        Dim Correction As Double
        ' ContinuityValue is applied only when LimitMethod is 0; for other methods Correction
        ' keeps its default 0.
        If Table.LimitMethod = 0 Then
            Correction = ContinuityValue
        End If

        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellA, Table.Row1Total, Correction, Alpha, Table.LimitsRowA)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellD, Table.Row2Total, Correction, Alpha, Table.LimitsRowD)
        ' LimitValueSum adds the Value fields of the two row limits, so it must follow both calls
        ' above.
        Table.LimitValueSum = Table.LimitsRowA.Value + Table.LimitsRowD.Value
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellB, Table.Row1Total, Correction, Alpha, Table.LimitsRowB)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellC, Table.Row2Total, Correction, Alpha, Table.LimitsRowC)
        ' Column limits pair each cell with its own column total: A and C with Col1Total, B and D
        ' with Col2Total.
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellA, Table.Col1Total, Correction, Alpha, Table.LimitsColA)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellD, Table.Col2Total, Correction, Alpha, Table.LimitsColD)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellB, Table.Col2Total, Correction, Alpha, Table.LimitsColB)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.CellC, Table.Col1Total, Correction, Alpha, Table.LimitsColC)
        ' Three shares of GrandTotal: row one, the diagonal and the off-diagonal.
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.Row1Total, Table.GrandTotal, Correction, Alpha, Table.LimitsRow1)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.DiagonalTotal, Table.GrandTotal, Correction, Alpha, Table.LimitsDiagonal)
        ScoreEvaluator.ComputeProportionLimits(Table.LimitMethod, Table.OffDiagonalTotal, Table.GrandTotal, Correction, Alpha, Table.LimitsOffDiagonal)

        Dim EffectType As Integer
        ' Maps EffectMethod 0 to 4 onto the codes 19, 119, 8, 5 and 6 passed to ComputeLimits; any
        ' other value leaves EffectType at its default 0.
        Select Case Table.EffectMethod
            Case 0
                EffectType = 19
            Case 1
                EffectType = 119
            Case 2
                EffectType = 8
            Case 3
                EffectType = 5
            Case 4
                EffectType = 6
        End Select

        EffectEstimator.ComputeLimits(EffectType, Table.CellA, Table.CellB, Table.CellC, Table.CellD, Alpha, Table.EffectLimits)
        EffectEstimator.ComputeLimits(EffectType, Table.CellB, Table.CellA, Table.CellD, Table.CellC, Alpha, Table.ReverseEffectLimits)
        ComputeOddsRatioLimits(Table.CellA, Table.CellB, Table.CellC, Table.CellD, Alpha, Table.OddsRatioLimits1, Table.OddsRatioLimits2, Table.OddsRatioLimits3)

    End Sub

    ''' <summary>
    ''' Draws SampleCount binomial values for Trials and Probability by looking up uniform draws in
    ''' a cumulative table. Samples is sized 0 to SampleCount; draws fill slots 1 to SampleCount and
    ''' slot 0 keeps 0.
    ''' </summary>
    Public Sub GenerateBinomialSamples(ByRef Trials As Integer, ByRef Probability As Double, ByRef SampleCount As Integer, ByRef Samples() As Integer)

        ReDim Samples(SampleCount)

        Dim Cumulative() As Double
        Dim LogOdds As Double
        Dim High As Integer
        Dim K As Integer
        Dim SampleIndex As Integer
        Dim Low As Integer
        Dim LogP As Double
        Dim LogTerm As Double
        Dim LogQ As Double
        Dim MaxSteps As Integer
        Dim Term As Double
        Dim Q As Double
        Dim Pick As Integer
        Dim U As Double

        ' No trials or a probability of zero or less gives all zeros; a probability of one or more
        ' gives Trials for every sample.
        If (Probability <= 0.0) Or (Trials < 1) Then
            For K = 1 To SampleCount
                Samples(K) = 0
            Next
            Exit Sub
        End If

        If Probability >= 1.0 Then
            For K = 1 To SampleCount
                Samples(K) = Trials
            Next
            Exit Sub
        End If

        ' Each term is kept as a logarithm and exponentiated one at a time, so no power or
        ' binomial coefficient is formed directly.
        ReDim Cumulative(Trials)
        Q = 1.0 - Probability
        LogP = Math.Log(Probability)
        LogQ = Math.Log(Q)
        LogOdds = LogP - LogQ
        LogTerm = Trials * LogQ
        Term = Math.Exp(LogTerm)
        Cumulative(0) = Term
        ' MaxSteps, twice Trials, caps the number of search passes per draw.
        MaxSteps = Trials + Trials

        For K = 1 To Trials
            ' Recurrence: term K equals term K-1 times p/q times (Trials-K+1)/K. For Trials 2 and
            ' p 0.5 the terms are 0.25, 0.5, 0.25 and the cumulative values 0.25, 0.75, 1.0.
            LogTerm = LogTerm + LogOdds + Math.Log(Trials - K + 1) - Math.Log(K)
            Term = Math.Exp(LogTerm)
            Cumulative(K) = Cumulative(K - 1) + Term
        Next

        For SampleIndex = 1 To SampleCount
            U = RandomSource.NextDouble()
            Low = 0
            High = Trials
            ' Tail shortcuts: U below Cumulative(0) gives 0, and U above Cumulative(Trials-1)
            ' gives Trials.
            If U < Cumulative(0) Then
                Pick = 0
            ElseIf U > Cumulative(Trials - 1) Then
                Pick = Trials
            Else
                ' Bisection for the Pick with Cumulative(Pick-1) < U <= Cumulative(Pick). With the
                ' table above and U=0.6: Low 0, High 2, Pick 1; 0.6 is at most 0.75 and above
                ' 0.25, so the loop exits with 1.
                For K = 1 To MaxSteps
                    If Low = High Then
                        Pick = Low
                        Exit For
                    End If
                    If High - Low > 1 Then
                        ' CInt rounds halves to even: Low 0 and High 3 give 2, and Low 0 and High
                        ' 5 also give 2.
                        Pick = CInt((Low + High) / 2.0)
                        If U > Cumulative(Pick) Then
                            Low = Pick
                        Else
                            If Not (U <= Cumulative(Pick - 1)) Then
                                Exit For
                            End If
                            High = Pick
                        End If
                    ElseIf U > Cumulative(Low) Then
                        Pick = High
                    Else
                        Pick = Low
                    End If
                Next
            End If
            Samples(SampleIndex) = Pick
        Next

    End Sub

    ''' <summary>
    ''' Finds real roots of Coef(4)x³+Coef(3)x²+Coef(2)x+Coef(1). Roots is sized 0 to 3; the roots
    ''' go in slots 1 to RootCount, and RootCount is between 0 and 3.
    ''' </summary>
    Public Sub SolveCubic(ByRef Coef() As Double, ByRef Roots() As Double, ByRef RootCount As Integer)

        Dim NA As Double
        Dim Shift As Double
        Dim NB As Double
        Dim NC As Double
        Dim TwentySeven As Double = 27.0
        Dim Ratio As Double
        Dim Disc As Double
        Dim P As Double
        Dim Amp As Double
        Dim Angle As Double
        Dim Q As Double
        Dim Root1 As Double
        Dim Root2 As Double
        Dim Root3 As Double
        Dim SqrtDisc As Double
        Dim CubeA As Double
        Dim CubeB As Double
        Dim CubeArg As Double

        ReDim Roots(3)
        Dim Lead As Double = Coef(4)
        RootCount = 0

        ' With a zero leading coefficient the problem is a quadratic; roots returned as the
        ' sentinel are not counted.
        If Lead = 0.0 Then
            ScoreEvaluator.SolveQuadratic(Coef(3), Coef(2), Coef(1), Roots(1), Roots(2))
            If Roots(1) <> -1.7E+308 Then
                RootCount = 1
            End If
            If Roots(2) <> -1.7E+308 Then
                RootCount = RootCount + 1
            End If
        ElseIf Coef(1) = 0.0 Then
            ' With a zero constant term, x factors out, leaving a quadratic in the upper three
            ' coefficients, and 0 is stored after the counted roots.
            ScoreEvaluator.SolveQuadratic(Coef(4), Coef(3), Coef(2), Roots(1), Roots(2))
            If Roots(1) <> -1.7E+308 Then
                RootCount = 1
            End If
            If Roots(2) <> -1.7E+308 Then
                RootCount = RootCount + 1
            End If
            RootCount = RootCount + 1
            Roots(RootCount) = 0.0
        Else
            ' Dividing by the leading coefficient gives x³+NA x²+NB x+NC; putting x = t - NA/3
            ' turns it into t³+P t+Q.
            NA = Coef(3) / Lead
            NB = Coef(2) / Lead
            NC = Coef(1) / Lead
            P = (3.0 * NB - NA * NA) / 3.0
            Q = NC + 2.0 * NA * NA * NA / TwentySeven - NA * NB / 3.0
            ' Disc equals (P/3)³+(Q/2)²: positive gives one real root, zero a repeated root,
            ' negative three distinct real roots.
            Disc = P * P * P / TwentySeven + Q * Q / 4.0

            If Disc > 0.0 Then
                RootCount = 1
                SqrtDisc = Math.Sqrt(Disc)
                ' The real root is the sum of the cube roots of -Q/2 plus and minus the square
                ' root of Disc, shifted back by -NA/3.
                CubeArg = SqrtDisc - Q / 2.0
                CubeA = TensorBuilder.CubeRoot(CubeArg)
                CubeArg = -SqrtDisc - Q / 2.0
                CubeB = TensorBuilder.CubeRoot(CubeArg)
                Roots(1) = CubeA + CubeB - NA / 3.0
            ElseIf Disc = 0.0 Then
                RootCount = 2
                ' With u the cube root of -Q/2, the roots are 2u - NA/3 and the double root -u -
                ' NA/3.
                CubeArg = -Q / 2.0
                CubeA = TensorBuilder.CubeRoot(CubeArg)
                Roots(1) = CubeA + CubeA - NA / 3.0
                Roots(2) = -CubeA - NA / 3.0
            Else
                RootCount = 3
                ' Trigonometric case. For x³-6x²+11x-6: NA -6, NB 11, NC -6, so P -1, Q 0, Disc
                ' -1/27. Ratio is 0, Angle π/2, Shift 2, Amp -1.1547, giving Root1 3, Root2 1,
                ' Root3 2.
                Ratio = Math.Abs(P) / 3.0
                Ratio = Math.Pow(Ratio, 3.0)
                Ratio = -Q / 2.0 / Math.Sqrt(Ratio)
                Angle = MathHelper.ArcCos(Ratio)
                Shift = -NA / 3.0
                Amp = -2.0 * Math.Sqrt(Math.Abs(P / 3.0))
                Root1 = Shift - Amp * Math.Cos(Angle / 3.0)
                Root2 = Shift + Amp * Math.Cos((Angle - 3.14159265358979) / 3.0)
                Root3 = Shift + Amp * Math.Cos((Angle + 3.14159265358979) / 3.0)

                ' The root that is strictly smallest goes first, and the other two are then
                ' ordered between themselves; the example stores 1, 2, 3.
                If (Root1 < Root2) And (Root1 < Root3) Then
                    Roots(1) = Root1
                    If Root2 < Root3 Then
                        Roots(2) = Root2
                        Roots(3) = Root3
                    Else
                        Roots(2) = Root3
                        Roots(3) = Root2
                    End If
                ElseIf (Root2 < Root1) And (Root2 < Root3) Then
                    Roots(1) = Root2
                    If Root1 < Root3 Then
                        Roots(2) = Root1
                        Roots(3) = Root3
                    Else
                        Roots(2) = Root3
                        Roots(3) = Root1
                    End If
                Else
                    Roots(1) = Root3
                    If Root1 < Root2 Then
                        Roots(2) = Root1
                        Roots(3) = Root2
                    Else
                        Roots(2) = Root2
                        Roots(3) = Root1
                    End If
                End If
            End If
        End If

    End Sub

End Module
End Namespace
