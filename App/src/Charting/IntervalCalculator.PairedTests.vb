Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module IntervalCalculator

        ' The paired (McNemar) analysis of a table a, b, c, d: b and c are the discordant pairs.

        ''' <summary>The cells expected under marginal homogeneity into SC0: a, (b + c) / 2 twice, d.</summary>
        Public Sub Get_SC0_Cells(ByRef cells As RowData.PairedCells)
            cells.SC0.Cell1 = cells.SuppliedValue
            cells.SC0.Cell2 = (cells.SuppliedValue2 + cells.SuppliedValue3) / 2
            cells.SC0.Cell3 = cells.SC0.Cell2
            cells.SC0.Cell4 = cells.SuppliedValue4
        End Sub

        ''' <summary>
        ''' The tests of marginal homogeneity: chiSquare McNemar's chi-square (b - c)² / (b + c),
        ''' corrected the same with the continuity correction (|b - c| - 1)², exact the exact
        ''' binomial test of b among b + c at one half (Ts b, two-sided Prob). Value is b - c in
        ''' each; without discordant pairs Ts and Prob are -1.7E+308.
        ''' </summary>
        Public Sub Get_Std_Chi2(ByRef chiSquare As StatisticalRecords.HypoType, ByRef cells As RowData.PairedCells, ByRef corrected As StatisticalRecords.HypoType, ByRef exact As StatisticalRecords.HypoType)
            Dim b As Double = cells.SuppliedValue2, c As Double = cells.SuppliedValue3
            chiSquare.Value = b - c
            corrected.Value = b - c
            exact.Value = b - c
            If b + c <= 0 Then
                chiSquare.Ts = -1.7E+308 : chiSquare.Prob = -1.7E+308
                corrected.Ts = -1.7E+308 : corrected.Prob = -1.7E+308
                exact.Ts = -1.7E+308 : exact.Prob = -1.7E+308
                Exit Sub
            End If
            chiSquare.Ts = (b - c) ^ 2 / (b + c)
            chiSquare.Prob = 1 - MathHelper2.ChiSquareCdf(chiSquare.Ts, 1)
            corrected.Ts = Math.Max(Math.Abs(b - c) - 1, 0) ^ 2 / (b + c)
            corrected.Prob = 1 - MathHelper2.ChiSquareCdf(corrected.Ts, 1)
            ' The lower binomial (b + c, 1/2) tail at min(b, c), doubled.
            Dim n As Double = b + c, tail As Double = 0, k As Double
            For k = 0 To Math.Min(b, c)
                tail += Math.Exp(TableUtil.LogChoose(n, k) - n * Math.Log(2))
            Next k
            exact.Ts = b
            exact.Prob = Math.Min(1, 2 * tail)
        End Sub

        ''' <summary>
        ''' Limits of the discordant proportion b / (b + c) at the two-sided level alpha: kind 0
        ''' the score (chi-square) limits, kind 1 the simple limits with a half-count continuity
        ''' correction (ScoreEvaluator.ComputeProportionLimits).
        ''' </summary>
        Public Sub Get_Std_Chi(ByVal kind As Integer, ByVal b As Double, ByVal c As Double, ByVal alpha As Double, ByRef limits As EquivalenceTests.ConLimType)
            Dim z As Double = Math.Abs(MathHelper2.InverseNormal(alpha / 2))
            If kind = 0 Then
                ScoreEvaluator.ComputeProportionLimits(1, b, b + c, 0, z, limits)
            Else
                ScoreEvaluator.ComputeProportionLimits(0, b, b + c, 0.5, z, limits)
            End If
        End Sub

    End Module
End Namespace
