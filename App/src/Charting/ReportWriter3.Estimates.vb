' Computes proportions, odds-ratio estimates with confidence limits, a relative risk and
' iteratively refined limits from the four cell counts a, b, c and d of a 2x2 table, and writes
' every result back into the Data argument passed ByRef. Everything happens in one method, in a
' fixed order. The simple ratios come first, then a continuity-adjusted log-scale interval. Four
' normal-approximation blocks follow, then two root searches that share one State value, then
' calls into IntervalCalculator, MathKernels and BoundEvaluator. The order matters: the root
' searches start from the log-scale limits, and the Yates block reads LogOddsRatioPC.Value after
' it has been converted back from the log scale.
Namespace Charting
Partial Module ReportWriter3


    Public Sub ComputeAllEstimates(ByRef Data As RowData.TableAnalysis)

        ' Each ratio is guarded by a positive denominator, so when that sum is zero the field
        ' keeps whatever value it already had.
        If Data.a + Data.c > 0 Then
            Data.PrevalenceGroup1 = Data.a / (Data.a + Data.c)
        End If

        If Data.b + Data.d > 0 Then
            Data.PrevalenceGroup2 = Data.d / (Data.b + Data.d)
        End If

        If Data.a + Data.b > 0 Then
            Data.RowRatio1 = Data.a / (Data.a + Data.b)
        End If

        If Data.c + Data.d > 0 Then
            Data.RowRatio2 = Data.d / (Data.c + Data.d)
        End If

        If Data.a + Data.b + Data.c + Data.d > 0 Then
            Data.ColumnTotal = (Data.a + Data.c) / (Data.a + Data.b + Data.c + Data.d)
        End If

        ' OverallOddsRatio is assigned only when PrevalenceGroup2 differs from 1, which keeps the
        ' denominator nonzero.
        If Data.PrevalenceGroup2 <> 1 Then
            Data.OverallOddsRatio = Data.PrevalenceGroup1 / (1 - Data.PrevalenceGroup2)
        End If

        Dim I As Integer
        Dim T As Double
        Dim P As Double
        Dim State As AnalysisTypes.IterationState

        ' T is the magnitude of the InverseNormal result at half of ConfLevel, and T2 is its
        ' square, which is the target the two root searches below aim for.
        Dim Q As Double = Data.ConfLevel / 2
        T = Math.Abs(MathHelper2.InverseNormal(Q))
        Dim T2 As Double = T * T

        Dim C As Double = Data.Continuity
        ' A Continuity value of zero falls back to 0.5, so the adjusted cells AX..DX are never all
        ' left uncorrected.
        If C = 0 Then
            C = 0.5
        End If

        Dim AX As Double
        Dim CX As Double
        Dim BX As Double
        Dim DX As Double
        AX = Data.a + C
        BX = Data.b + C
        CX = Data.c + C
        DX = Data.d + C
        ' Worked example with a=10, b=20, c=5, d=15 and C=0.5: g1 = 10.5/20.5 ≈ 0.512, g2 =
        ' 5.5/15.5 ≈ 0.355, and OddsRatio2 ≈ 1.443. The limits are exp(ln 1.443 ± T·LogSE).
        Data.g1 = AX / BX
        Data.g2 = CX / DX
        Data.OddsRatio2 = Data.g1 / Data.g2
        Data.MHat = Math.Log(Data.OddsRatio2)
        Data.LogSE = Math.Sqrt(1 / AX + 1 / BX + 1 / CX + 1 / DX)
        Data.Sigma = Data.OddsRatio2 * Data.LogSE
        Data.Log_RHi = Data.MHat + T * Data.LogSE
        Data.Log_RLow = Data.MHat - T * Data.LogSE
        Data.RHi = Math.Exp(Data.Log_RHi)
        Data.RLow = Math.Exp(Data.Log_RLow)
        ' These two fields capture RLow and RHi now, because both are overwritten later with the
        ' results of the root searches.
        Data.OddsRatioLower = Data.RLow
        Data.OddsRatioUpper = Data.RHi

        'Odds ratio limits (without continuity correction)
        Data.OddsRatio.Lower = -1.7E+308
        Data.OddsRatio.Upper = -1.7E+308
        Data.OddsRatio.SE = -1.7E+308
        Data.OddsRatio.Value = -1.7E+308
        If Data.a > 0 And Data.b > 0 And Data.c > 0 And Data.d > 0 Then
            Data.OddsRatio.Value = Data.a / Data.b * Data.d / Data.c ' ODDS RATIO
            Data.OddsRatio.SE = Data.OddsRatio.Value * Math.Sqrt(1 / Data.a + 1 / Data.b + 1 / Data.c + 1 / Data.d)
            Data.OddsRatio.Lower = Data.OddsRatio.Value - Math.Abs(T) * Data.OddsRatio.SE
            Data.OddsRatio.Upper = Data.OddsRatio.Value + Math.Abs(T) * Data.OddsRatio.SE
            ' A negative lower limit is raised to 0, because an odds ratio cannot be below zero.
            If Data.OddsRatio.Lower < 0 Then Data.OddsRatio.Lower = 0
        End If

        'Odds ratio limits (with continuity correction)
        Data.OddsRatioPC.Lower = -1.7E+308
        Data.OddsRatioPC.Upper = -1.7E+308
        Data.OddsRatioPC.SE = -1.7E+308
        Data.OddsRatioPC.Value = -1.7E+308
        Dim Aa As Double
        Dim Bb As Double
        Dim Cc As Double
        Dim Dd As Double
        ' Int drops any fractional part before 0.5 is added, so a=3.7 becomes 3.5. For counts of
        ' zero or more every cell stays positive, so this block runs without a guard.
        Aa = Int(Data.a) + 0.5
        Bb = Int(Data.b) + 0.5
        Cc = Int(Data.c) + 0.5
        Dd = Int(Data.d) + 0.5
        Data.OddsRatioPC.Value = Aa / Bb * Dd / Cc ' ODDS RATIO
        Data.OddsRatioPC.SE = Data.OddsRatioPC.Value * Math.Sqrt(1 / Aa + 1 / Bb + 1 / Cc + 1 / Dd)
        Data.OddsRatioPC.Lower = Data.OddsRatioPC.Value - Math.Abs(T) * Data.OddsRatioPC.SE
        Data.OddsRatioPC.Upper = Data.OddsRatioPC.Value + Math.Abs(T) * Data.OddsRatioPC.SE
        If Data.OddsRatioPC.Lower < 0 Then Data.OddsRatioPC.Lower = 0

        'Log odds ratio limits (without continuity correction)
        Data.LogOddsRatio.Lower = -1.7E+308
        Data.LogOddsRatio.Upper = -1.7E+308
        Data.LogOddsRatio.SE = -1.7E+308
        Data.LogOddsRatio.Value = -1.7E+308
        If Data.a > 0 And Data.b > 0 And Data.c > 0 And Data.d > 0 Then
            Data.LogOddsRatio.Value = Math.Log(Data.a / Data.b * Data.d / Data.c)
            Data.LogOddsRatio.SE = Math.Sqrt(1 / Data.a + 1 / Data.b + 1 / Data.c + 1 / Data.d)
            Data.LogOddsRatio.Lower = Data.LogOddsRatio.Value - Math.Abs(T) * Data.LogOddsRatio.SE
            Data.LogOddsRatio.Upper = Data.LogOddsRatio.Value + Math.Abs(T) * Data.LogOddsRatio.SE
            ' The limits are built on the log scale and then exponentiated. A log-scale upper
            ' limit of 100 or more is reported as 99999 instead. Value is exponentiated last, so
            ' it ends up holding the ratio itself, not its log.
            Data.LogOddsRatio.Lower = Math.Exp(Data.LogOddsRatio.Lower)
            If Data.LogOddsRatio.Upper < 100 Then
                Data.LogOddsRatio.Upper = Math.Exp(Data.LogOddsRatio.Upper)
            Else
                Data.LogOddsRatio.Upper = 99999
            End If
            Data.LogOddsRatio.Value = Math.Exp(Data.LogOddsRatio.Value)
        End If

        'Log odds ratio limits (with continuity correction)
        Data.LogOddsRatioPC.Lower = -1.7E+308
        Data.LogOddsRatioPC.Upper = -1.7E+308
        Data.LogOddsRatioPC.SE = -1.7E+308
        Data.LogOddsRatioPC.Value = -1.7E+308
        Aa = Int(Data.a) + 0.5
        Bb = Int(Data.b) + 0.5
        Cc = Int(Data.c) + 0.5
        Dd = Int(Data.d) + 0.5
        ' This repeats the log-scale computation with the 0.5-adjusted cells, so zero counts still
        ' give finite values.
        Data.LogOddsRatioPC.Value = Math.Log(Aa / Bb * Dd / Cc)
        Data.LogOddsRatioPC.SE = Math.Sqrt(1 / Aa + 1 / Bb + 1 / Cc + 1 / Dd)
        Data.LogOddsRatioPC.Lower = Data.LogOddsRatioPC.Value - Math.Abs(T) * Data.LogOddsRatioPC.SE
        Data.LogOddsRatioPC.Upper = Data.LogOddsRatioPC.Value + Math.Abs(T) * Data.LogOddsRatioPC.SE
        Data.LogOddsRatioPC.Lower = Math.Exp(Data.LogOddsRatioPC.Lower)
        If Data.LogOddsRatioPC.Upper < 100 Then
            Data.LogOddsRatioPC.Upper = Math.Exp(Data.LogOddsRatioPC.Upper)
        Else
            Data.LogOddsRatioPC.Upper = 99999
        End If
        Data.LogOddsRatioPC.Value = Math.Exp(Data.LogOddsRatioPC.Value)

        'Row1Total - The sum of the top two numbers of the table.
        'Col1Total - The sum of the left two numbers of the table.
        'Row2Total - The sum of the bottom two numbers of the table.
        'Col2Total - The sum of the right two numbers of the table.

        State.Row1Total = Data.a + Data.b
        State.Col1Total = Data.c + Data.a
        State.Row2Total = Data.c + Data.d
        State.Col2Total = Data.d + Data.b
        State.GrandTotal = Data.b + Data.c + Data.a + Data.d

        If Data.c > 0 Then
            ' The expression equals (a/(a+b)) / (c/(c+d)). When c is zero the field is left
            ' unchanged.
            Data.RelativeRisk = Data.a * State.Row2Total / (Data.c * State.Row1Total)
        End If

        Dim Iteration As Integer
        Dim [Error] As Double

        ' Each search runs at most 100 steps and stops early once the residual DF is within 1e-7
        ' of zero.
        Iteration = 100
        [Error] = 0.0000001
        'compute lower limit
        '1 find a root of H, number of reps, start value, error precision

        State.F = Data.RLow
        For I = 1 To Iteration
            Call MathKernels.Get_A0_B0_C0_D0(State)
            If State.A0 > 0 And State.C0 > 0 And State.B0 > 0 And State.D0 > 0 Then
                State.SumInv = 1 / State.A0 + 1 / State.B0 + 1 / State.C0 + 1 / State.D0
                ' DF is zero when SumInv times the squared deviation of a from A0, shifted by 0.5,
                ' equals T2. The lower search subtracts 0.5 here and the upper search adds it.
                State.DF = State.SumInv * (Data.a - State.A0 - 0.5) ^ 2 - T2
                If Math.Abs(State.DF) < [Error] Then Exit For
                State.VAR0 = 1 / (2 * (State.F - 1) ^ 2)
                State.VAR0 = State.VAR0 * (State.Root - State.GrandTotal - (State.F - 1) / State.Root * (State.Coef * (State.Row1Total + State.Col1Total) - 2 * State.Row1Total * State.Col1Total * (State.F + State.F - 1)))
                State.XE0 = (1 / State.B0) ^ 2 + (1 / State.C0) ^ 2 - (1 / State.A0) ^ 2 - (1 / State.D0) ^ 2
                State.CF1 = State.VAR0 * ((Data.a - State.A0 - 0.5) ^ 2 * State.XE0 - 2 * State.SumInv * (Data.a - State.A0 - 0.5))
                State.F = State.F - State.DF / State.CF1
                ' If a step drives F to zero or below, F restarts at one tenth of the starting
                ' value. Data.RLow still holds that starting value at this point.
                If State.F <= 0 Then State.F = Data.RLow * 0.1
            End If
        Next I

        'f---converged root is OR limit
        Data.RLow = State.F
        If State.F <> 1 Then
            Call MathKernels.Get_A0_B0_C0_D0(State)
            ' g11 is the relative-risk form A0·Row2Total/(C0·Row1Total), taken at the fitted cells
            ' for the limit. When F is exactly 1, it is set to 1 directly.
            If State.C0 > 0 And State.Row1Total > 0 Then Data.g11 = State.A0 * State.Row2Total / (State.C0 * State.Row1Total)
        Else
            Data.g11 = 1
        End If

        'compute upper limit
        '1 find a root of H, number of reps, start value, error precision
        State.F = Data.RHi
        For I = 1 To Iteration
            Call MathKernels.Get_A0_B0_C0_D0(State)
            If State.A0 > 0 And State.C0 > 0 And State.B0 > 0 And State.D0 > 0 Then
                State.SumInv = 1 / State.A0 + 1 / State.B0 + 1 / State.C0 + 1 / State.D0
                State.DF = State.SumInv * (Data.a - State.A0 + 0.5) ^ 2 - T2
                If Math.Abs(State.DF) < [Error] Then Exit For

                State.VAR0 = 1 / (2 * (State.F - 1) ^ 2)

                State.VAR0 = State.VAR0 * (State.Root - State.GrandTotal - (State.F - 1) / State.Root * (State.Coef * (State.Row1Total + State.Col1Total) - 2 * State.Row1Total * State.Col1Total * (State.F + State.F - 1)))

                State.XE0 = (1 / State.B0) ^ 2 + (1 / State.C0) ^ 2 - (1 / State.A0) ^ 2 - (1 / State.D0) ^ 2

                State.CF1 = State.VAR0 * ((Data.a - State.A0 + 0.5) ^ 2 * State.XE0 - 2 * State.SumInv * (Data.a - State.A0 + 0.5))

                State.F = State.F - State.DF / State.CF1

                If State.F <= 0 Then State.F = Data.RHi * 1.1
            End If
        Next I
        'f---converged root is OR limit
        Data.RHi = State.F
        If State.F <> 1 Then
            Call MathKernels.Get_A0_B0_C0_D0(State)
            ' g22 is the relative-risk value at the upper limit, found the same way as g11.
            If State.C0 > 0 And State.Row1Total > 0 Then Data.g22 = State.A0 * State.Row2Total / (State.C0 * State.Row1Total)
        Else
            Data.g22 = 1
        End If

        ' The counts are copied both onto sc_a and onto sc_a.Cells, because the calls below read
        ' them from Cells.
        Data.sc_a.SuppliedValue = Data.a
        Data.sc_a.SuppliedValue2 = Data.b
        Data.sc_a.SuppliedValue3 = Data.c
        Data.sc_a.SuppliedValue4 = Data.d
        Data.sc_a.Cells.SuppliedValue = Data.a
        Data.sc_a.Cells.SuppliedValue2 = Data.b
        Data.sc_a.Cells.SuppliedValue3 = Data.c
        Data.sc_a.Cells.SuppliedValue4 = Data.d
        Data.sc_a.ConfLevel = Data.ConfLevel

        ' Get_SC0_Cells must run before the next lines, since SC0.Cell1 becomes the HypoValue for
        ' SC_2 and SC_4, which Get_Std_Chi2 then reads.
        Call IntervalCalculator.Get_SC0_Cells(Data.sc_a.Cells)

        Data.sc_a.SC_2.HypoValue = Data.sc_a.Cells.SC0.Cell1
        Data.sc_a.SC_4.HypoValue = Data.sc_a.Cells.SC0.Cell1
        Call IntervalCalculator.Get_Std_Chi2(Data.sc_a.SC_1, Data.sc_a.Cells, Data.sc_a.SC_2, Data.sc_a.SC_4)
        ' Only b and b+c are passed here. P receives an output that is not read afterwards in this
        ' method.
        Call MathKernels.Get_Exact_CI(0, Data.sc_a.Cells.SuppliedValue2, Data.sc_a.Cells.SuppliedValue2 + Data.sc_a.Cells.SuppliedValue3, Data.sc_a.ConfLevel, P, Data.sc_a.ExactCI)
        Call IntervalCalculator.Get_Std_Chi(0, Data.sc_a.Cells.SuppliedValue2, Data.sc_a.Cells.SuppliedValue3, Data.sc_a.ConfLevel, Data.sc_a.SC01)
        Call IntervalCalculator.Get_Std_Chi(1, Data.sc_a.Cells.SuppliedValue2, Data.sc_a.Cells.SuppliedValue3, Data.sc_a.ConfLevel, Data.sc_a.SC02)

        If Data.Chi2DF = 1 Then
            Call BoundEvaluator.Calc_2RC_Chi2_Limits(Data.ConfLevel, Data.a, Data.b, Data.c, Data.d, Data.OR95_C2_Yates.Lower, Data.OR95_C2_Yates.Upper)

            ' The Yates limits come from BoundEvaluator. Value reuses the corrected odds ratio,
            ' already exponentiated above, and SE stays at the unset marker.
            Data.OR95_C2_Yates.Value = Data.LogOddsRatioPC.Value
            Data.OR95_C2_Yates.SE = -1.7E+308
            Data.OR95_C2_SC1.Lower = -1.7E+308
            Data.OR95_C2_SC1.Upper = -1.7E+308
            Data.OR95_C2_SC1.SE = -1.7E+308
            Data.OR95_C2_SC1.Value = -1.7E+308
            If Data.a > 0 And Data.b > 0 And Data.c > 0 And Data.d > 0 Then
                Data.OR95_C2_SC1.Value = Math.Log(Data.a / Data.b * Data.d / Data.c)
                ' AX..DX are reused as scratch values, holding a+d, b+c, ad and bc. Their earlier
                ' values are no longer needed at this point.
                AX = Data.a + Data.d
                BX = Data.c + Data.b
                CX = Data.a * Data.d
                DX = Data.c * Data.b
                ' With P=a+d, Q=b+c, R=ad and S=bc, the variance of the log odds ratio is P/(2R) +
                ' (PS+QR)/(2RS) + QS/(2S²). For a=10, b=20, c=5, d=15: P=25, Q=25, R=150, S=100,
                ' so the variance is about 0.0833 + 0.1458 + 0.125 ≈ 0.354, and SE ≈ 0.595.
                Data.OR95_C2_SC1.SE = AX / (2 * CX) + (AX * DX + BX * CX) / (2 * CX * DX) + BX * DX / (2 * DX * DX)
                Data.OR95_C2_SC1.SE = Math.Sqrt(Data.OR95_C2_SC1.SE)
                Data.OR95_C2_SC1.Lower = Data.OR95_C2_SC1.Value - Math.Abs(T) * Data.OR95_C2_SC1.SE
                Data.OR95_C2_SC1.Upper = Data.OR95_C2_SC1.Value + Math.Abs(T) * Data.OR95_C2_SC1.SE

                Data.OR95_C2_SC1.Lower = Math.Exp(Data.OR95_C2_SC1.Lower)
                ' As in the blocks above, the limits are exponentiated, a log-scale upper limit of
                ' 100 or more is capped at 99999, and Value is exponentiated last.
                If Data.OR95_C2_SC1.Upper < 100 Then
                    Data.OR95_C2_SC1.Upper = Math.Exp(Data.OR95_C2_SC1.Upper)
                Else
                    Data.OR95_C2_SC1.Upper = 99999
                End If
                Data.OR95_C2_SC1.Value = Math.Exp(Data.OR95_C2_SC1.Value)
            End If

        End If
    End Sub

End Module
End Namespace
