' Computes statistics and probabilities for many hypothesis tests on one two-sample table record,
' and formats the results as report rows. FillHypothesisResults marks every hypothesis as not
' computed, copies settings into the table, and calls ComputeHypothesisCase once per selected
' test. Each case fills its group of Hyp entries from a closed formula, or by passing the work to
' ScoreEvaluator, ReportWriter3, ComputeCellWeights or ScanProfileLikelihood. The exact routines
' enumerate tables that keep Measure15 and Measure16 and add up the probabilities of those in the
' critical region. ScanProfileLikelihood repeats this over a grid and refines peaks with
' MinimizeBrent.
Namespace Charting
    ''' <summary>
    ''' Conventions shared by this module: arrays are used from index 1, and -1.7E+308 marks a
    ''' statistic or probability as not computed. Whenever a record's cells are rewritten, Measure01
    ''' is set to 0 before TableUtil.CompleteTable is called.
    ''' </summary>
    Module HypothesisTests

        ''' <summary>
        ''' Returns Ratio as the sum of PI(i)*Coeff(i) for i from 1 to |fType|, with rLower and
        ''' rUpper as its limits. fType picks the formula: 1 divides by scaled chi-square quantiles;
        ''' 2, 3 and 4 combine per-term widths as squares; -2 and -3 add cross terms between terms;
        ''' -4 solves two quadratics. PI, Coeff and N must hold at least |fType| entries from index
        ''' 1. Every argument is ByRef, but only Ratio, rLower and rUpper are written.
        ''' </summary>
        Public Sub ComputeIntervalBounds(ByRef fType As Integer, ByRef PI() As Double, ByRef Coeff() As Double, ByRef N() As Double, ByRef Alpha As Double, ByRef Ratio As Double, ByRef rLower As Double, ByRef rUpper As Double)
            ' This subroutine computes the confidence limits of the ratio using the given method.

            Dim Diff As Double
            Dim Denom243 As Double
            Dim Denom234 As Double
            Dim B As Double
            Dim A As Double
            Dim D As Double
            Dim C As Double
            Dim g1 As Double
            Dim g2 As Double
            Dim S() As Double
            Dim G12 As Double
            Dim G13 As Double
            Dim G14 As Double
            Dim G23 As Double
            Dim R() As Double
            Dim H12 As Double
            Dim H13 As Double
            Dim H14 As Double
            Dim H23 As Double
            Dim i As Integer
            Dim M As Integer
            Dim VarMinus As Double
            Dim VarPlus As Double
            ' M is the number of terms. ReDim S(M) and R(M) give slots 0 to M, so S(i) and R(i)
            ' line up with PI(i), Coeff(i) and N(i).
            M = System.Math.Abs(fType)
            ReDim S(M)
            ReDim R(M)

            ' Diff is the upper quantile level and 1 - Diff the lower one. With Alpha = 0.05, Diff
            ' = 0.975 and 1 - Diff = 0.025.
            Diff = 1.0# - (Alpha / 2.0#)
            ' The outputs start at 0, so an early return below leaves both limits at 0.
            rLower = 0.0#
            rUpper = 0.0#
            Ratio = 0.0#
            For i = 1 To M
                Ratio = Ratio + (PI(i) * Coeff(i))
                ' Any N(i) at or below 0 ends the routine with both limits 0. Ratio is then only a
                ' partial sum. With M = 3 and N(2) = 0, Ratio holds PI(1)*Coeff(1) +
                ' PI(2)*Coeff(2), and the third term is never added.
                If (N(i) <= 0.0#) Then Return
            Next i
            ' An fType not listed below leaves Ratio at the sum and both limits at 0.
            Select Case fType
                Case 1
                    ' Case 1 reads one term only. g1 and g2 are the InverseChiSquare values at
                    ' Diff and at 1 - Diff, each divided by N(1), and Ratio is divided by each of
                    ' them. A value of 0 or less leaves that limit at 0 instead of dividing by it.
                    g1 = MathHelper2.InverseChiSquare(Diff, N(1)) / N(1)
                    g2 = MathHelper2.InverseChiSquare(1.0# - Diff, N(1)) / N(1)
                    If g1 > 0.0# Then
                        rLower = Ratio / g1
                    Else
                        rLower = 0.0#
                    End If
                    If g2 > 0.0# Then
                        rUpper = Ratio / g2
                    Else
                        rUpper = 0.0#
                    End If
                ' Cases 2, 3 and 4 share one formula and differ only in how many terms the loop
                ' reads.
                Case 2, 3, 4
                    For i = 1 To M
                        ' S(i) = 1 - 1/F uses the FQuantile at Diff, and R(i) = 1/F - 1 uses the
                        ' FQuantile at 1 - Diff. Both calls pass N(i) and 10000 as the last two
                        ' arguments. A quantile at or below 0 sets the factor to 0, so that term
                        ' adds nothing to the width.
                        S(i) = MathHelper2.FQuantile(Diff, N(i), 10000.0#)
                        If S(i) > 0.0# Then
                            S(i) = 1.0# - (1.0# / S(i))
                        Else
                            S(i) = 0.0#
                        End If
                        R(i) = MathHelper2.FQuantile(1.0# - Diff, N(i), 10000.0#)
                        If R(i) > 0.0# Then
                            R(i) = (1.0# / R(i)) - 1.0#
                        Else
                            R(i) = 0.0#
                        End If

                        ' The widths add as squares of factor*PI(i)*Coeff(i). Example: S = 0.3 and
                        ' 0.4 with PI*Coeff products of 2 and 1 give 0.36 + 0.16 = 0.52. Its
                        ' square root, 0.7211, is subtracted from Ratio = 3, so rLower = 2.2789.
                        ' The R factors build rUpper the same way.
                        rLower = rLower + ((S(i) * PI(i) * Coeff(i)) ^ 2.0#)
                        rUpper = rUpper + ((R(i) * PI(i) * Coeff(i)) ^ 2.0#)
                    Next i
                    rLower = Ratio - System.Math.Sqrt(rLower)
                    ' In cases 2 to 4 only rLower is floored at 0. Ratio and rUpper are left as
                    ' computed.
                    If (rLower < 0.0#) Then rLower = 0.0#
                    rUpper = Ratio + System.Math.Sqrt(rUpper)
                ' Case -2 uses the same per-term factors for two terms and adds one cross term to
                ' each side. In the lower sum R(2) joins S(1), and in the upper sum S(2) joins
                ' R(1), so the second term enters with the factor of the opposite side.
                Case -2
                    For i = 1 To M
                        S(i) = MathHelper2.FQuantile(Diff, N(i), 10000.0#)
                        If S(i) > 0.0# Then
                            S(i) = 1.0# - (1.0# / S(i))
                        Else
                            S(i) = 0.0#
                        End If
                        R(i) = MathHelper2.FQuantile(1.0# - Diff, N(i), 10000.0#)
                        If R(i) > 0.0# Then
                            R(i) = (1.0# / R(i)) - 1.0#
                        Else
                            R(i) = 0.0#
                        End If
                    Next i
                    ' The cross-term factors divide by the quantile, so FQuantile must not
                    ' return 0 here.
                    G12 = MathHelper2.FQuantile(Diff, N(1), N(2))
                    ' G12 = ((F - 1)^2 - (S(1)*F)^2 - R(2)^2) / F, where F is the quantile fetched
                    ' on the line above. The assignment overwrites F with the factor, so the
                    ' quantile is no longer available afterwards. H12 follows the same pattern
                    ' with (1 - F), R(1) and S(2).
                    G12 = (((G12 - 1.0#) ^ 2.0#) - ((S(1) * G12) ^ 2.0#) - (R(2) * R(2))) / G12
                    H12 = MathHelper2.FQuantile(1.0# - Diff, N(1), N(2))
                    H12 = (((1.0# - H12) ^ 2.0#) - ((R(1) * H12) ^ 2.0#) - (S(2) * S(2))) / H12
                    ' The cross term multiplies the plain PI(1) by Abs(PI(2)), so its sign comes
                    ' from PI(1), Coeff(1), Coeff(2) and the G or H factor.
                    rLower = ((S(1) * PI(1) * Coeff(1)) ^ 2.0#) + ((R(2) * PI(2) * Coeff(2)) ^ 2.0#) + (G12 * PI(1) * System.Math.Abs(PI(2)) * Coeff(1) * Coeff(2))
                    rUpper = ((R(1) * PI(1) * Coeff(1)) ^ 2.0#) + ((S(2) * PI(2) * Coeff(2)) ^ 2.0#) + (H12 * PI(1) * System.Math.Abs(PI(2)) * Coeff(1) * Coeff(2))
                    ' The squares are never negative, but a negative cross term can push a sum
                    ' below 0. The Abs keeps the square root from giving NaN in that case.
                    rLower = Ratio - System.Math.Sqrt(System.Math.Abs(rLower))
                    rUpper = Ratio + System.Math.Sqrt(System.Math.Abs(rUpper))
                    ' Unlike cases 2 to 4, Ratio is floored at 0 here along with both limits.
                    If (Ratio < 0.0#) Then Ratio = 0.0#
                    If (rLower < 0.0#) Then rLower = 0.0#
                    If (rUpper < 0.0#) Then rUpper = 0.0#
                ' Case -3 needs three terms. The first two enter the lower sum with S and the
                ' third with R, and the upper sum is the reverse. G13 and G23 pair each of the
                ' first two terms with the third on the lower side, and H13 and H23 do the same on
                ' the upper side.
                Case -3
                    For i = 1 To M
                        S(i) = MathHelper2.FQuantile(Diff, N(i), 10000.0#)
                        If S(i) > 0.0# Then
                            S(i) = 1.0# - (1.0# / S(i))
                        Else
                            S(i) = 0.0#
                        End If
                        R(i) = MathHelper2.FQuantile(1.0# - Diff, N(i), 10000.0#)
                        If R(i) > 0.0# Then
                            R(i) = (1.0# / R(i)) - 1.0#
                        Else
                            R(i) = 0.0#
                        End If
                    Next i
                    ' Each G and H factor here has the case -2 form. It uses the quantile fetched
                    ' on the line above, S of the first index and R of the second for G, and R of
                    ' the first index and S of the second for H.
                    G13 = MathHelper2.FQuantile(Diff, N(1), N(3))
                    G13 = (((G13 - 1.0#) ^ 2.0#) - ((S(1) * G13) ^ 2.0#) - (R(3) * R(3))) / G13
                    G23 = MathHelper2.FQuantile(Diff, N(2), N(3))
                    G23 = (((G23 - 1.0#) ^ 2.0#) - ((S(2) * G23) ^ 2.0#) - (R(3) * R(3))) / G23
                    ' This G12 is not the case -2 form. It takes the quantile at Diff with N(1) +
                    ' N(2) and 10000, and scales (1 - 1/F)^2 by (N(1) + N(2))^2/(N(1)*N(2)). It
                    ' then subtracts S(1)^2*N(1)/N(2) and S(2)^2*N(2)/N(1). It multiplies the
                    ' plain PI(1)*PI(2) and goes into the lower sum only; the upper sum has no
                    ' term pairing the first two.
                    G12 = MathHelper2.FQuantile(Diff, N(1) + N(2), 10000.0#)
                    G12 = ((1.0# - (1.0# / G12)) ^ 2.0#) * ((N(1) + N(2)) ^ 2.0#) / N(1) / N(2)
                    G12 = G12 - (S(1) * S(1) * N(1) / N(2)) - (S(2) * S(2) * N(2) / N(1))
                    H13 = MathHelper2.FQuantile(1.0# - Diff, N(1), N(3))
                    H13 = (((1.0# - H13) ^ 2.0#) - ((R(1) * H13) ^ 2.0#) - (S(3) * S(3))) / H13
                    H23 = MathHelper2.FQuantile(1.0# - Diff, N(2), N(3))
                    H23 = (((1.0# - H23) ^ 2.0#) - ((R(2) * H23) ^ 2.0#) - (S(3) * S(3))) / H23
                    rLower = ((S(1) * PI(1) * Coeff(1)) ^ 2.0#) + ((S(2) * PI(2) * Coeff(2)) ^ 2.0#)
                    rLower = rLower + ((R(3) * PI(3) * Coeff(3)) ^ 2.0#)
                    rLower = rLower + (G13 * PI(1) * System.Math.Abs(PI(3)) * Coeff(1) * Coeff(3))
                    rLower = rLower + (G23 * PI(2) * System.Math.Abs(PI(3)) * Coeff(2) * Coeff(3))
                    rLower = rLower + (G12 * PI(1) * PI(2) * Coeff(1) * Coeff(2))
                    rUpper = ((R(1) * PI(1) * Coeff(1)) ^ 2.0#) + ((R(2) * PI(2) * Coeff(2)) ^ 2.0#)
                    rUpper = rUpper + ((S(3) * PI(3) * Coeff(3)) ^ 2.0#)
                    rUpper = rUpper + (H13 * PI(1) * System.Math.Abs(PI(3)) * Coeff(1) * Coeff(3))
                    rUpper = rUpper + (H23 * PI(2) * System.Math.Abs(PI(3)) * Coeff(2) * Coeff(3))
                    ' The square roots, the Abs and the floors at 0 for Ratio and both limits work
                    ' as in case -2.
                    rLower = Ratio - System.Math.Sqrt(System.Math.Abs(rLower))
                    rUpper = Ratio + System.Math.Sqrt(System.Math.Abs(rUpper))
                    If (Ratio < 0.0#) Then Ratio = 0.0#
                    If (rLower < 0.0#) Then rLower = 0.0#
                    If (rUpper < 0.0#) Then rUpper = 0.0#
                ' Case -4 needs four terms. Instead of adding widths, it finds each limit as the
                ' root of a quadratic. It pairs term 1 with terms 2, 3 and 4 through G factors on
                ' the lower side and H factors on the upper side.
                Case -4
                    For i = 1 To M
                        S(i) = MathHelper2.FQuantile(Diff, N(i), 10000.0#)
                        If S(i) > 0.0# Then
                            S(i) = 1.0# - (1.0# / S(i))
                        Else
                            S(i) = 0.0#
                        End If
                        R(i) = MathHelper2.FQuantile(1.0# - Diff, N(i), 10000.0#)
                        If R(i) > 0.0# Then
                            R(i) = (1.0# / R(i)) - 1.0#
                        Else
                            R(i) = 0.0#
                        End If
                    Next i
                    ' All six cross factors use the case -2 form, with N(1) as the first quantile
                    ' argument against N(2), N(3) and N(4) in turn.
                    G12 = MathHelper2.FQuantile(Diff, N(1), N(2))
                    G12 = (((G12 - 1.0#) ^ 2.0#) - ((S(1) * G12) ^ 2.0#) - (R(2) * R(2))) / G12
                    G13 = MathHelper2.FQuantile(Diff, N(1), N(3))
                    G13 = (((G13 - 1.0#) ^ 2.0#) - ((S(1) * G13) ^ 2.0#) - (R(3) * R(3))) / G13
                    G14 = MathHelper2.FQuantile(Diff, N(1), N(4))
                    G14 = (((G14 - 1.0#) ^ 2.0#) - ((S(1) * G14) ^ 2.0#) - (R(4) * R(4))) / G14
                    H12 = MathHelper2.FQuantile(1.0# - Diff, N(1), N(2))
                    H12 = (((1.0# - H12) ^ 2.0#) - ((R(1) * H12) ^ 2.0#) - (S(2) * S(2))) / H12
                    H13 = MathHelper2.FQuantile(1.0# - Diff, N(1), N(3))
                    H13 = (((1.0# - H13) ^ 2.0#) - ((R(1) * H13) ^ 2.0#) - (S(3) * S(3))) / H13
                    H14 = MathHelper2.FQuantile(1.0# - Diff, N(1), N(4))
                    H14 = (((1.0# - H14) ^ 2.0#) - ((R(1) * H14) ^ 2.0#) - (S(4) * S(4))) / H14

                    ' Denom234 uses the S factors of terms 2 to 4, and Denom243 uses the R
                    ' factors. Both weight term 3 by (PI(1) - 1) and term 4 by PI(1)*(PI(3) - 1),
                    ' the same weights as in the denominator of Ratio below. Each is a divisor in
                    ' the final limits, so it must be nonzero.
                    Denom234 = ((1.0# - (S(2) * S(2))) * Coeff(2) * Coeff(2)) + (((PI(1) - 1.0#) ^ 2.0#) * (1.0# - (S(3) * S(3))) * Coeff(3) * Coeff(3))
                    Denom234 += PI(1) * PI(1) * (PI(3) - 1.0#) * (PI(3) - 1.0#) * (1.0# - (S(4) * S(4))) * Coeff(4) * Coeff(4)
                    Denom234 = Denom234 + (2.0# * (PI(1) - 1.0#) * Coeff(2) * Coeff(3)) + (2.0# * PI(1) * (PI(3) - 1.0#) * Coeff(2) * Coeff(4))
                    Denom234 += 2.0# * PI(1) * (PI(1) - 1.0#) * (PI(3) - 1.0#) * Coeff(3) * Coeff(4)

                    Denom243 = ((1.0# - (R(2) * R(2))) * Coeff(2) * Coeff(2)) + (((PI(1) - 1.0#) ^ 2.0#) * (1.0# - (R(3) * R(3))) * Coeff(3) * Coeff(3))
                    Denom243 += PI(1) * PI(1) * (PI(3) - 1.0#) * (PI(3) - 1.0#) * (1.0# - (R(4) * R(4))) * Coeff(4) * Coeff(4)
                    Denom243 = Denom243 + (2.0# * (PI(1) - 1.0#) * Coeff(2) * Coeff(3)) + (2.0# * PI(1) * (PI(3) - 1.0#) * Coeff(2) * Coeff(4))
                    Denom243 += 2.0# * PI(1) * (PI(1) - 1.0#) * (PI(3) - 1.0#) * Coeff(3) * Coeff(4)

                    ' A and B are the linear coefficients of the two quadratics. A uses the H
                    ' factors and S(3) for the upper root. B uses the G factors and R(3) for the
                    ' lower root. Both subtract the same plain Coeff products for terms 2, 3 and
                    ' 4.
                    A = (-2.0# * (PI(1) - 1.0#) * (1.0# - (S(3) * S(3))) * Coeff(3) * Coeff(3)) + ((2.0# + H12) * Coeff(1) * Coeff(2))
                    A += (2.0# + H13) * (PI(1) - 1.0#) * Coeff(1) * Coeff(3)
                    A += (2.0# + H14) * PI(1) * (PI(3) - 1.0#) * Coeff(1) * Coeff(4)
                    A = A - (2.0# * Coeff(2) * Coeff(3)) - (2.0# * PI(1) * (PI(3) - 1.0#) * Coeff(3) * Coeff(4))

                    B = (-2.0# * (PI(1) - 1.0#) * (1.0# - (R(3) * R(3))) * Coeff(3) * Coeff(3)) + ((2.0# + G12) * Coeff(1) * Coeff(2))
                    B += (2.0# + G13) * (PI(1) - 1.0#) * Coeff(1) * Coeff(3)
                    B += (2.0# + G14) * PI(1) * (PI(3) - 1.0#) * Coeff(1) * Coeff(4)
                    B = B - (2.0# * Coeff(2) * Coeff(3)) - (2.0# * PI(1) * (PI(3) - 1.0#) * Coeff(3) * Coeff(4))

                    ' D and C are the constant coefficients and use only terms 1 and 3. D pairs
                    ' S(1) and R(3) with G13 for the lower root. C pairs R(1) and S(3) with H13
                    ' for the upper root.
                    D = ((1.0# - (S(1) * S(1))) * Coeff(1) * Coeff(1)) + ((1.0# - (R(3) * R(3))) * Coeff(3) * Coeff(3)) - ((2.0# + G13) * Coeff(1) * Coeff(3))
                    C = ((1.0# - (R(1) * R(1))) * Coeff(1) * Coeff(1)) + ((1.0# - (S(3) * S(3))) * Coeff(3) * Coeff(3)) - ((2.0# + H13) * Coeff(1) * Coeff(3))
                    ' A discriminant below 0 is clamped to 0, so that quadratic gives one repeated
                    ' root instead of none. After this clamp, the Abs in the later square roots
                    ' has no effect.
                    VarMinus = (B * B) - (4.0# * Denom243 * D)
                    If VarMinus < 0.0# Then VarMinus = 0.0#
                    VarPlus = (A * A) - (4.0# * Denom234 * C)
                    If VarPlus < 0.0# Then VarPlus = 0.0#

                    ' rUpper and rLower hold Ratio's numerator and denominator for a moment. Ratio
                    ' becomes ((Coeff(1) - Coeff(3))/(PI(2)*PI(3))) divided by ((Coeff(2) + (PI(1)
                    ' - 1)*Coeff(3) + PI(1)*(PI(3) - 1)*Coeff(4))/(PI(1)*PI(3))). This replaces
                    ' the sum formed in the first loop, so PI(1), PI(2) and PI(3) must be nonzero.
                    rUpper = (Coeff(1) - Coeff(3)) / PI(2) / PI(3)
                    rLower = (Coeff(2) + ((PI(1) - 1.0#) * Coeff(3)) + (PI(1) * (PI(3) - 1.0#) * Coeff(4))) / PI(1) / PI(3)
                    Ratio = rUpper / rLower
                    ' Each limit is a quadratic root scaled by PI(1)/PI(2). The upper limit is (A
                    ' + sqrt(A^2 - 4*Denom234*C))/(2*Denom234); the lower limit takes the minus
                    ' root with B, D and Denom243. This case floors neither the limits nor Ratio
                    ' at 0.
                    rUpper = PI(1) / PI(2) / 2.0# / Denom234 * (A + System.Math.Sqrt(System.Math.Abs(VarPlus)))
                    rLower = PI(1) / PI(2) / 2.0# / Denom243 * (B - System.Math.Sqrt(System.Math.Abs(VarMinus)))
            End Select

        End Sub

        ''' <summary>
        ''' Reads only fields that CompleteTable fills. TS = (Measure18 - Measure19) /
        ''' sqrt(|Measure20*(1 - Measure20)*(1/Measure15 + 1/Measure16)|). The record is completed
        ''' here only when its Measure01 is 0, so a caller that changes cells must clear Measure01
        ''' first.
        ''' </summary>
        Public Sub ComputeStandardError(ByRef n12 As PlotData.NumericRecord, ByRef TS As Double)
            ' This subroutine returns the test statistic based on the
            ' pooled standard error of the difference.

            If (n12.Measure01 = 0) Then
                TableUtil.CompleteTable(n12)
            End If
            ' TS starts at 0, so a table that fails the check below, or has a zero denominator,
            ' returns 0 instead of a stale value.
            TS = 0.0#
            ' At least one proportion must be between 0 and 1 to continue
            If Not ((Int(n12.Measure21) + Int(n12.Measure23)) = 0.0#) And Not ((Int(n12.Measure22) + Int(n12.Measure24)) = 0.0#) Then
                Dim Varr As Double
                ' Example: Measure20 = 0.4, Measure15 = 30 and Measure16 = 70 give
                ' sqrt(0.24*(0.03333 + 0.01429)) = 0.1069. A difference Measure18 - Measure19 =
                ' 0.1 then gives TS = 0.9354.
                Varr = System.Math.Sqrt(System.Math.Abs(n12.Measure20 * (1.0# - n12.Measure20) * ((1.0# / n12.Measure15) + (1.0# / n12.Measure16))))
                If (Varr > 0.0#) Then
                    TS = (n12.Measure18 - n12.Measure19) / Varr
                Else
                    TS = 0.0#
                End If
            End If

        End Sub

        ''' <summary>
        ''' PL is the total GR_PMF2 probability of every enumerated table in the critical region set
        ''' by the observed record. The grid value Difference is passed as both of the last two
        ''' GR_PMF2 arguments. Alpha serves as an output here: it receives the observed value from
        ''' ComputeStandardError, and each table's TS2 is then compared with it.
        ''' </summary>
        Public Sub AccumulateTableProbability(ByRef Difference As Double, ByRef n12 As PlotData.NumericRecord, ByRef PL As Double, ByRef Alpha As Double)
            ' This subroutine computes the PL of the critical region for the
            ' given difference.

            Dim n As Integer
            Dim m As Integer
            Dim TS2 As Double
            Dim n1 As Integer
            Dim n2 As Integer
            Dim T As PlotData.NumericRecord

            T = n12
            PL = 0.0#
            ' Clearing Measure01 makes ComputeStandardError complete n12 before it computes the
            ' observed value.
            n12.Measure01 = 0
            n1 = CInt(n12.Measure15)
            n2 = CInt(n12.Measure16)
            ' TS is ByRef, so the observed value lands in the caller's variable.
            ' ScanProfileLikelihood and MinimizeBrent pass MuHat(1) or z here, and that is how the
            ' observed value reaches their outputs.
            ComputeStandardError(n12, Alpha)

            ' Find the critical region and compute the PL
            For n = 0 To n1
                For m = 0 To n2
                    ' Two tables are skipped. One has n + m = 0, with all counts in Measure22 and
                    ' Measure24. The other has n + m = n1 + n2, with all counts in Measure21 and
                    ' Measure23. ComputeStandardError would give 0 for both. With n1 = 2 and n2 =
                    ' 3, 10 of the 12 tables are evaluated.
                    If ((n + m) = 0 Or (n + m) = (n1 + n2)) Then Continue For
                    T = n12
                    T.Measure21 = n
                    T.Measure23 = m
                    T.Measure22 = n1 - n
                    T.Measure24 = n2 - m
                    T.Measure01 = 0
                    TableUtil.CompleteTable(T)
                    ComputeStandardError(T, TS2)
                    ' Measure11 selects the region. 0 compares absolute values. 1 adds a table
                    ' when MathHelper.Min(Alpha, -TS2) is at most 0, and any other value adds it
                    ' when that minimum is at least 0. ComputeHypothesisCase sets 0 for two-sided,
                    ' 2 for lower and 1 for upper before each scan.
                    Select Case T.Measure11
                        Case 0 ' Two-Sided
                            If (MathHelper.Min(System.Math.Abs(Alpha), -System.Math.Abs(TS2)) <= 0.0#) Then
                                ' It is in the CR, so add its probability to PL
                                PL = PL + MathHelper2.GR_PMF2(T.Measure21, T.Measure23, T.Measure15, T.Measure16, Difference, Difference)
                            End If
                        Case 1
                            If (MathHelper.Min(Alpha, -TS2) <= 0.0#) Then
                                PL = PL + MathHelper2.GR_PMF2(T.Measure21, T.Measure23, T.Measure15, T.Measure16, Difference, Difference)
                            End If
                        Case Else
                            If (MathHelper.Min(Alpha, -TS2) >= 0.0#) Then
                                PL = PL + MathHelper2.GR_PMF2(T.Measure21, T.Measure23, T.Measure15, T.Measure16, Difference, Difference)
                            End If
                    End Select

                Next m
            Next n

        End Sub

        ''' <summary>
        ''' Finds the Difference between 1E-10 and just under 1 that gives the largest PL from
        ''' AccumulateTableProbability. It scans a grid first, then refines local peaks with
        ''' MinimizeBrent. The results go to PL(1) and MuHat(1), and T gets the grid, the value at
        ''' each point, MaxLikelihood and MaxValue. The first and last checks below read a
        ''' neighbour, so T.GridCount must be at least 2.
        ''' </summary>
        Public Sub ScanProfileLikelihood(ByRef T As Statistics.ScoreData, ByRef X As PlotData.NumericRecord, ByRef PL() As Double, ByRef MuHat() As Double, ByVal frmRoot As BRAVATRO.PanelFrm)
            ' This subroutine scans a grid for the value with the largest PL
            ' and then refines the maximum.

            Dim i As Integer
            Dim z As Double
            Dim saver As String
            Dim Delta As Double
            Dim d1, d2, X1, X2 As Double

            ' MuHat and PL are recreated with two slots each, and only index 1 is filled.
            ReDim MuHat(1)
            ReDim PL(1)
            ' ReDim without Preserve discards any earlier grid, so each call starts fresh with
            ' GridCount + 1 slots and uses 1 to GridCount.
            ReDim T.GridValues(T.GridCount)
            ReDim T.GridLikelihood(T.GridCount)

            ' The bounds are reset on every call to values just inside 0 and 1, replacing whatever
            ' the caller set.
            T.LowerBound = 0.0000000001
            T.UpperBound = 0.9999999999

            ' AccumulateTableProbability clears X.Measure01 on every call, so X is completed again
            ' there for each grid value.
            TableUtil.CompleteTable(X)

            ' Point i lies at LowerBound + (i - 1)*Delta, so the last point is one Delta below
            ' UpperBound. With GridCount = 10, Delta is about 0.1 and the points run from 1E-10 to
            ' about 0.9.
            Delta = System.Math.Abs(T.UpperBound - T.LowerBound) / T.GridCount
            ' MaxLikelihood starts at 0 and the comparison below is strict. If every grid value is
            ' 0, MaxValue stays 0 and z keeps its default of 0, which then becomes MuHat(1). Among
            ' equal maxima, the first point wins.
            T.MaxLikelihood = 0.0#
            T.MaxValue = 0.0#
            ' saver holds only the scan prefix. Every progress update appends that same prefix
            ' plus a marker and the grid index, not the existing notes text.
            saver = StringTable2.GetText(1077831)

            For i = 1 To T.GridCount
                ' A progress note and a tick are issued on every fifth grid point, so a 10-point
                ' grid gives two notes.
                If ((i Mod 5) = 0) Then
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, saver & StringTable2.GetText(1077838) & CStr(i))
                    AppHelpers.Tick()
                End If

                T.GridValues(i) = T.LowerBound + ((i - 1) * Delta)
                ' Each call overwrites MuHat(1) with the observed value. z keeps the copy taken at
                ' the current best point.
                AccumulateTableProbability(T.GridValues(i), X, T.GridLikelihood(i), MuHat(1))

                ' Save the One With The Largest PL
                If (T.GridLikelihood(i) > T.MaxLikelihood) Then
                    T.MaxLikelihood = T.GridLikelihood(i)
                    T.MaxValue = T.GridValues(i)
                    z = MuHat(1)
                End If
            Next i

            ' Now bracket the true max of PL
            For i = 1 To T.GridCount
                ' The first point is refined when the values fall away from it, because the peak
                ' may lie at the edge. The bracket is GridValues(1) to GridValues(2).
                If (i = 1) Then
                    If (T.GridLikelihood(i + 1) < T.GridLikelihood(i)) Then
                        d1 = T.GridValues(i)
                        d2 = T.GridValues(i + 1)
                        RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, saver & StringTable2.GetText(1077851) & CStr(i))
                        AppHelpers.Tick()
                        ' MinimizeBrent writes its observed value into MuHat(1) and returns the
                        ' refined point in X1 and its PL in X2. The best result is replaced only
                        ' when X2 is larger.
                        MinimizeBrent(X, d1, d2, X1, X2, MuHat(1))
                        If (X2 > T.MaxLikelihood) Then
                            T.MaxLikelihood = X2
                            T.MaxValue = X1
                            z = MuHat(1)
                        End If
                    End If
                ElseIf (i = T.GridCount) Then
                    ' The last point is refined, with its left neighbour as the other end, when
                    ' the values rise into it.
                    If (T.GridLikelihood(i - 1) < T.GridLikelihood(i)) Then
                        d1 = T.GridValues(i - 1)
                        d2 = T.GridValues(i)
                        RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, saver & StringTable2.GetText(1077851) & CStr(i))
                        AppHelpers.Tick()
                        MinimizeBrent(X, d1, d2, X1, X2, MuHat(1))
                        If (X2 > T.MaxLikelihood) Then
                            T.MaxLikelihood = X2
                            T.MaxValue = X1
                            z = MuHat(1)
                        End If
                    End If
                ElseIf (T.GridLikelihood(i - 1) < T.GridLikelihood(i)) And (T.GridLikelihood(i + 1) < T.GridLikelihood(i)) Then
                    ' An interior point is refined only at a strict peak, one higher than both
                    ' neighbours. A plateau of equal values is never refined. The Brent result
                    ' replaces the maximum only if it is larger, so refinement can never lower PL(1).
                    d1 = T.GridValues(i - 1)
                    d2 = T.GridValues(i + 1)
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, saver & StringTable2.GetText(1077851) & CStr(i))
                    AppHelpers.Tick()
                    MinimizeBrent(X, d1, d2, X1, X2, MuHat(1))
                    If (X2 > T.MaxLikelihood) Then
                        T.MaxLikelihood = X2
                        T.MaxValue = X1
                        z = MuHat(1)
                    End If
                End If
            Next i
            ' Only z, saved at the best grid or Brent point, is returned. MuHat(1) as left by the
            ' last MinimizeBrent call is discarded.
            MuHat(1) = z
            PL(1) = T.MaxLikelihood

        End Sub

        ''' <summary>
        ''' Maximizes PL by minimizing its negative between Bound1 and Bound2, which may come in
        ''' either order. It uses parabolic steps through the three best points and falls back to
        ''' golden-section steps. On return, xBest is the best point, PL is its value with the sign
        ''' restored, and z is the observed value from the last evaluation. At most 100 iterations
        ''' run, each costing one full table enumeration.
        ''' </summary>
        Public Sub MinimizeBrent(ByRef n12 As PlotData.NumericRecord, ByRef Bound1 As Double, ByRef Bound2 As Double, ByRef xBest As Double, ByRef PL As Double, ByRef z As Double)
            ' This subroutine will find the difference that maximizes the PL as
            ' a function of the two given proportions.
            ' This is Brent's method from numerical recipes.

            Dim fx As Double
            Dim fu As Double
            Dim d As Double
            Dim gold As Double
            Dim p As Double
            Dim q As Double
            Dim r As Double
            Dim fw As Double
            Dim fv As Double
            Dim iter As Integer
            Dim Max_Iter As Integer = 100
            ' gold is 1 minus the inverse golden ratio, the fraction of the larger part of the
            ' bracket covered by one golden-section step.
            gold = 0.381966
            Dim e As Double
            Dim etemp As Double
            Dim ZEPS As Double
            Dim tol1 As Double
            Dim tol2 As Double
            Dim v As Double
            Dim x As Double
            Dim xm As Double
            Dim w As Double
            Dim b As Double
            Dim a As Double
            Dim u As Double
            ' tol is the absolute part of the tolerance and ZEPS the relative part. tol1 =
            ' ZEPS*|x| + tol is recomputed on each iteration; with x = 0.5 it is about 1E-10.
            Dim tol As Double = 0.0000000001
            ZEPS = 1.0E-13

            ' The search starts at the midpoint. With Bound1 = 0.3 and Bound2 = 0.1, a = 0.1, b =
            ' 0.3 and x = v = w = 0.2. Since e starts at 0, the first step is golden section: x is
            ' not below xm, so e = a - x = -0.1, d = -0.0381966 and u = 0.1618034.
            xm = (Bound1 + Bound2) / 2.0#
            a = MathHelper.MinValue(Bound1, Bound2)
            b = MathHelper.Larger(Bound1, Bound2)
            v = xm
            w = v
            x = v
            e = 0.0#
            ' The first evaluation also sets z, and every later evaluation overwrites it.
            AccumulateTableProbability(x, n12, fx, z)
            ' Negating turns the largest PL into the smallest fx. Each later evaluation is negated
            ' the same way.
            fx = -fx
            fv = fx
            fw = fx
            For iter = 1 To Max_Iter
                xm = 0.5# * (a + b)
                tol1 = (ZEPS * System.Math.Abs(x)) + tol
                tol2 = 2.0# * tol1
                ' The loop stops when x is within tol2 - (b - a)/2 of the midpoint. That can
                ' happen only once b - a is at most 2*tol2.
                If (System.Math.Abs(x - xm) <= (tol2 - (0.5# * (b - a)))) Then
                    Exit For
                End If
                ' A parabola is fitted through x, w and v, and p/q is the step from x to its
                ' vertex. q is made positive and its sign moved into p, so the bound tests below
                ' compare p alone.
                If (System.Math.Abs(e) > tol1) Then
                    r = (x - w) * (fx - fv)
                    q = (x - v) * (fx - fw)
                    p = ((x - v) * q) - ((x - w) * r)
                    q = 2.0# * (q - r)
                    If (q > 0.0#) Then p = -p
                    q = System.Math.Abs(q)
                    etemp = e
                    e = d
                    ' The parabolic step is refused when it is not smaller than half the step
                    ' before last (etemp), or when it would land outside a to b. A golden-section
                    ' step into the larger part of the bracket is taken instead.
                    If (System.Math.Abs(p) >= System.Math.Abs(0.5# * q * etemp)) Or (p <= q * (a - x)) Or (p >= q * (b - x)) Then
                        ' Did not use interpolation, so use golden ratio
                        If (x >= xm) Then
                            e = a - x
                        Else
                            e = b - x
                        End If
                        d = gold * e
                    Else
                        d = p / q
                        u = x + d
                        ' A parabolic point within tol2 of either end is replaced by a step of
                        ' tol1 from x toward the midpoint.
                        If ((u - a) < tol2) Or ((b - u) < tol2) Then
                            If ((xm - x) < 0.0#) Then
                                d = -System.Math.Abs(tol1)
                            Else
                                d = System.Math.Abs(tol1)
                            End If
                        End If
                    End If
                Else
                    If (x >= xm) Then
                        e = a - x
                    Else
                        e = b - x
                    End If
                    d = gold * e
                End If
                ' Each new point is at least tol1 from x, so no evaluation repeats the current
                ' best point.
                If (System.Math.Abs(d) >= tol1) Then
                    u = x + d
                ElseIf (d < 0.0#) Then
                    u = x - System.Math.Abs(tol1)
                Else
                    u = x + System.Math.Abs(tol1)
                End If
                ' u is evaluated and negated in the same way as the starting point, and z is
                ' overwritten with this call's observed value.
                AccumulateTableProbability(u, n12, fu, z)
                fu = -fu
                ' When u is at least as good as x, the bracket end on the far side of u moves to
                ' x. Then v, w and x shift down, so x holds the best point, w the second best and
                ' v the former w.
                If fu <= fx Then
                    If (u >= x) Then
                        a = x
                    Else
                        b = x
                    End If
                    v = w
                    fv = fw
                    w = x
                    fw = fx
                    x = u
                    fx = fu
                Else
                    ' When u is worse, it becomes the bracket end on its side. It replaces w or v
                    ' only if it beats them or they coincide with x, which keeps three distinct
                    ' points for the next parabola.
                    If (u < x) Then
                        a = u
                    Else
                        b = u
                    End If
                    If (fu <= fw) Or (w = x) Then
                        v = w
                        fv = fw
                        w = u
                        fw = fu
                    ElseIf (fu <= fv) Or (v = x) Or (v = w) Then
                        v = u
                        fv = fu
                    End If
                End If
            Next iter
            ' If all 100 iterations run without meeting the tolerance, the best x so far is still
            ' returned.
            xBest = x
            PL = -fx
        End Sub

        ''' <summary>
        ''' Sets Stats(1..5) to TTT's own statistics from ComputeChiSquareStatistics. Weights(1..5)
        ''' becomes the summed weights of the tables whose completed Measure13 and Measure14 match
        ''' TTT's and whose statistic lies in the region set by TTT. Both arrays are recreated with
        ''' six zeroed slots, so their earlier contents are lost.
        ''' </summary>
        Public Sub ComputeCellWeights(ByRef TTT As PlotData.NumericRecord, ByRef Weights() As Double, ByRef Stats() As Double)
            Dim J As Integer
            Dim K As Integer
            Dim R() As Double
            Dim KMtheta As Double
            Dim L As Integer
            Dim LogProb0 As Double
            Dim LogProb As Double
            Dim MM As Integer
            Dim KK As Integer
            Dim Q As PlotData.NumericRecord
            ReDim Stats(5)
            ReDim R(5)
            ReDim Weights(5)
            Q = TTT
            ' CInt rounds Measure15 and Measure16 to whole numbers, and the loops visit (MM +
            ' 1)*(KK + 1) candidate tables. Unlike AccumulateTableProbability, no table is
            ' skipped; the margin test below filters them.
            MM = CInt(TTT.Measure15)
            KK = CInt(TTT.Measure16)
            ' Stats holds the observed table's five values, which are the thresholds each
            ' candidate table is compared against.
            ComputeChiSquareStatistics(TTT, Stats, LogProb0)
            For J = 0 To MM
                For K = 0 To KK
                    Q = TTT
                    Q.Measure21 = J
                    Q.Measure23 = K
                    Q.Measure22 = MM - J
                    Q.Measure24 = KK - K
                    Q.Measure01 = 0
                    TableUtil.CompleteTable(Q)
                    ' Q must be sorted first, because the Measure13 and Measure14 values compared
                    ' here are read only after CompleteTable.
                    If (Q.Measure13 = TTT.Measure13) And (Q.Measure14 = TTT.Measure14) Then
                        ComputeChiSquareStatistics(Q, R, LogProb)
                        ' KMtheta = Exp(LogProb) is this table's weight, built from the LogChoose
                        ' terms in ComputeChiSquareStatistics. When TTT's cells are whole numbers,
                        ' the observed table is among those visited and adds its own weight.
                        KMtheta = System.Math.Exp(LogProb)
                        ' Statistics 1 to 3 and statistic 4 add the weight when
                        ' MathHelper.Min(observed, -candidate) is at most 0; statistic 5 adds it
                        ' when the minimum is at least 0. Stats(4) and Stats(5) both hold
                        ' Measure21, so those two results differ only in the direction of this
                        ' test.
                        For L = 1 To 3
                            If (MathHelper.Min(Stats(L), -R(L)) <= 0.0#) Then
                                Weights(L) = Weights(L) + KMtheta
                            End If
                        Next L
                        If (MathHelper.Min(Stats(4), -R(4)) <= 0.0#) Then
                            Weights(4) = Weights(4) + KMtheta
                        End If
                        If (MathHelper.Min(Stats(5), -R(5)) >= 0.0#) Then
                            Weights(5) = Weights(5) + KMtheta
                        End If
                    End If
                Next K
            Next J
        End Sub

        ''' <summary>
        ''' Sets DY to the total GR_PMF2 probability, at parameter XVal, of every table whose score
        ''' lies in the critical region set by the observed table; Z gets the observed score.
        ''' N12.TType picks the scoring routine: 1 for P2TestDifference, 2 for P2TestRatio and 3 for
        ''' P2TestOR. Measure11 on the table picks the region.
        ''' </summary>
        Public Sub AccumulateScoreInterval(ByRef XVal As Double, ByRef N12 As StatTypes.P2ScoreType, ByRef DY As Double, ByRef Z As Double)
            Dim J As Integer
            Dim K As Integer
            Dim Z2 As Double
            Dim n1 As Integer
            Dim n2 As Integer
            Dim Z0 As Double
            Dim Trial As StatTypes.P2ScoreType

            ' The work is done on clones of N12, so the cell changes below are made on the clones.
            ' Only N12.T.Measure01 is cleared on N12 itself.
            Trial = CType(N12.Clone(), StatTypes.P2ScoreType)
            DY = 0.0#
            N12.T.Measure01 = 0
            ' n1 and n2 are rounded from the clone's Measure15 and Measure16 and set the range of
            ' the enumeration below.
            n1 = CInt(Trial.T.Measure15)
            n2 = CInt(Trial.T.Measure16)
            Select Case N12.TType
                Case 1 ' Scoring parameter is the difference
                    ' Z0 is the value passed to GR_PMF2 along with XVal. For a difference, XVal =
                    ' 0.3 with Delta = 0.1 gives 0.4. For a ratio, XVal = 0.3 with Ratio = 2 gives
                    ' 0.6.
                    Z0 = XVal + N12.Delta
                    ScoreEvaluator.P2TestDifference(Trial)
                Case 2 ' Scoring parameter is the ratio
                    Z0 = XVal * N12.Ratio
                    ScoreEvaluator.P2TestRatio(Trial)
                Case 3 ' Scoring parameter is the odds ratio
                    ' For the odds ratio, Z0 = OddsRatio*XVal / (1 + XVal*(OddsRatio - 1)).
                    ' OddsRatio = 3 with XVal = 0.25 gives 0.75/1.5 = 0.5. A zero denominator, for
                    ' example OddsRatio = 0.5 with XVal = 2, sets Z0 to 0.9999999999 instead of
                    ' dividing.
                    Z0 = 1.0# + (XVal * (N12.OddsRatio - 1.0#))
                    If (Z0 <> 0.0#) Then
                        Z0 = (N12.OddsRatio * XVal) / Z0
                    Else
                        Z0 = 0.9999999999
                    End If
                    ScoreEvaluator.P2TestOR(Trial)
            End Select
            ' Z is the DY left on the clone by the routine chosen above. A TType outside 1 to 3
            ' runs no routine and leaves Z0 at 0.
            Z = Trial.DY

            ' Now find all critical regions and total likelihood
            For J = 0 To n1
                For K = 0 To n2
                    Trial = CType(N12.Clone(), StatTypes.P2ScoreType)
                    Trial.T.Measure21 = J
                    Trial.T.Measure23 = K
                    Trial.T.Measure22 = n1 - J
                    Trial.T.Measure24 = n2 - K
                    Trial.T.Measure01 = 0
                    TableUtil.CompleteTable(Trial.T)
                    Select Case Trial.TType
                        Case 1
                            ScoreEvaluator.P2TestDifference(Trial)
                        Case 2
                            ScoreEvaluator.P2TestRatio(Trial)
                        Case 3
                            ScoreEvaluator.P2TestOR(Trial)
                    End Select

                    Z2 = Trial.DY
                    ' The one-sided comparisons here differ from those in
                    ' AccumulateTableProbability. Case 1 uses >= and Case Else uses <=, both
                    ' against -Z2. A change to one routine is not carried over to the
                    ' other.
                    Select Case Trial.T.Measure11
                        Case 0 ' Two-sided test
                            ' For the two-sided region, the comparison uses |Z| and -|Z2|, so the
                            ' sign of the scores plays no part.
                            If (MathHelper.Min(System.Math.Abs(Z), -System.Math.Abs(Z2)) <= 0.0#) Then
                                ' It is in the critical region, so add its probability
                                DY = DY + MathHelper2.GR_PMF2(Trial.T.Measure21, Trial.T.Measure23, Trial.T.Measure15, Trial.T.Measure16, Z0, XVal)
                            End If
                        Case 1
                            If (MathHelper.Min(Z, -Z2) >= 0.0#) Then
                                DY = DY + MathHelper2.GR_PMF2(Trial.T.Measure21, Trial.T.Measure23, Trial.T.Measure15, Trial.T.Measure16, Z0, XVal)
                            End If
                        Case Else
                            If (MathHelper.Min(Z, -Z2) <= 0.0#) Then
                                DY = DY + MathHelper2.GR_PMF2(Trial.T.Measure21, Trial.T.Measure23, Trial.T.Measure15, Trial.T.Measure16, Z0, XVal)
                            End If
                    End Select
                Next K
            Next J

        End Sub

        ''' <summary>
        ''' Writes one report row for HE through ReportPrinter.WriteCell, unless ii is 0. MStr
        ''' formats statistics and cStr formats probabilities. Yes1 is written when Prob is at or
        ''' below Alpha and Yes2 otherwise, so Prob = 0.05 with Alpha = 0.05 writes Yes1.
        ''' </summary>
        Public Sub WriteHypothesisRow(ByRef ii As Integer, ByRef NCols As String, ByRef W1 As String, ByRef HE As StatisticalRecords.HypoType, ByRef Alpha As Double, ByRef MStr As String, ByRef [cStr] As String, ByRef Yes1 As String, ByRef Yes2 As String, ByRef RowType As PlotData.HeType)
            ' Routine to save results of the tests as results are computed for each hypothesis.
            If ii = 0 Then Return
            Dim T2 As String
            Dim Ws4 As String
            Dim Ws6 As String
            Dim R9 As String
            Dim UU2 As String
            Dim Ws3 As String
            Dim Ws5 As String
            ' When WFlag is 0, the row holds W1, the statistic, the probability and the decision.
            ' For any other WFlag, as the equivalence cases set, it holds both component
            ' statistics and probabilities, then the combined probability and the decision, and W1
            ' is not written.
            If (HE.WFlag = 0) Then
                ' Prob < 0 catches any negative probability, including the -1.7E+308 marker. The
                ' Ts check catches a probability that was computed alongside a statistic still
                ' holding the marker. Either one blanks all three cells.
                If (HE.Prob < 0.0#) Or (HE.Ts = -1.7E+308) Then
                    UU2 = ""
                    T2 = ""
                    R9 = ""
                Else
                    UU2 = FormatHelpers.FormatNumber(HE.Ts, MStr)
                    T2 = FormatHelpers.FormatNumber(HE.Prob, [cStr])
                    If (HE.Prob <= Alpha) Then
                        R9 = Yes1
                    Else
                        R9 = Yes2
                    End If
                End If
                ReportPrinter.WriteCell(NCols, 0, W1, 0, UU2, 0, T2, 0, R9, 0, RowType)
            Else
                ' Each component pair is blanked on its own, so TS1 and Prob1 still print when TS2
                ' or Prob2 was not computed.
                If (HE.Prob1 < 0.0#) Or (HE.TS1 = -1.7E+308) Then
                    Ws3 = ""
                    Ws4 = ""
                Else
                    Ws3 = FormatHelpers.FormatNumber(HE.TS1, MStr)
                    Ws4 = FormatHelpers.FormatNumber(HE.Prob1, [cStr])
                End If
                If (HE.Prob2 < 0.0#) Or (HE.TS2 = -1.7E+308) Then
                    Ws5 = ""
                    Ws6 = ""
                Else
                    Ws5 = FormatHelpers.FormatNumber(HE.TS2, MStr)
                    Ws6 = FormatHelpers.FormatNumber(HE.Prob2, [cStr])
                End If
                If (HE.Prob < 0.0#) Or (HE.Ts = -1.7E+308) Then
                    UU2 = ""
                    T2 = ""
                    R9 = ""
                Else
                    UU2 = FormatHelpers.FormatNumber(HE.Ts, MStr)
                    T2 = FormatHelpers.FormatNumber(HE.Prob, [cStr])
                    If (HE.Prob <= Alpha) Then
                        R9 = Yes1
                    Else
                        R9 = Yes2
                    End If
                End If
                ReportPrinter.WriteCell(NCols, 0, Ws3, 0, Ws4, 0, Ws5, 0, Ws6, 0, T2, 0, R9, 0, RowType)
            End If
        End Sub

        ''' <summary>
        ''' Fills Stats(1) with the Pearson sum of (cell - expected)^2/expected and Stats(2) with
        ''' twice the sum of cell*ln(cell/expected). Stats(3) comes from LogProb and Measure13 to
        ''' Measure17, and Stats(4) and Stats(5) both hold Measure21. T must already be completed,
        ''' because the expected counts and the LogChoose arguments read Measure13 to Measure17.
        ''' </summary>
        Public Sub ComputeChiSquareStatistics(ByRef T As PlotData.NumericRecord, ByRef Stats() As Double, ByRef LogProb As Double)
            Dim i As Integer
            Dim j As Integer
            Dim ColSum As Double
            Dim RowSum As Double
            Dim Expected As Double
            Dim Cells(2, 2) As Double
            ReDim Stats(5)
            ' LogProb = LogChoose(Measure15, Measure21) + LogChoose(Measure16, Measure23) -
            ' LogChoose(Measure17, Measure13). ComputeCellWeights takes its Exp as each table's
            ' weight.
            LogProb = TableUtil.LogChoose(T.Measure15, T.Measure21) + TableUtil.LogChoose(T.Measure16, T.Measure23) - TableUtil.LogChoose(T.Measure17, T.Measure13)
            Cells(1, 1) = T.Measure21
            Cells(1, 2) = T.Measure22
            Cells(2, 1) = T.Measure23
            Cells(2, 2) = T.Measure24
            Stats(1) = 0.0#
            Stats(2) = 0.0#
            Stats(3) = 0.0#
            ' Stats(4) and Stats(5) hold the same value on purpose: ComputeCellWeights compares
            ' them in opposite directions.
            Stats(4) = T.Measure21
            Stats(5) = T.Measure21
            For i = 1 To 2
                For j = 1 To 2
                    RowSum = Cells(i, 1) + Cells(i, 2)
                    ColSum = Cells(1, j) + Cells(2, j)
                    ' Expected = column sum * row sum / Measure17. Example: cells 10, 20, 30, 40
                    ' with Measure17 = 100 give row sums 30 and 70 and column sums 40 and 60. The
                    ' expected counts are then 12, 18, 28 and 42, and Stats(1) = 4/12 + 4/18 +
                    ' 4/28 + 4/42 = 0.7937.
                    Expected = ColSum / T.Measure17 * RowSum
                    ' A zero expected count is left out of the Pearson sum. The log term is left
                    ' out for empty cells, whose limit contribution is 0. A nonempty cell always
                    ' has a positive row and column sum, so its expected count is positive
                    ' whenever Measure17 is.
                    If Expected > 0.0# Then
                        Stats(1) = Stats(1) + ((Cells(i, j) - Expected) ^ 2.0#) / Expected
                    End If
                    If Cells(i, j) > 0.0# Then
                        ' In the example above, the four log terms are -1.8232, 2.1072, 2.0698 and
                        ' -1.9516. Their sum is 0.4022, and doubling it gives Stats(2) = 0.8043.
                        Stats(2) = Stats(2) + Cells(i, j) * System.Math.Log(Cells(i, j) / Expected)
                    End If
                Next j
            Next i
            Stats(2) = Stats(2) + Stats(2)
            ' Stats(3) stays 0 unless Measure13 to Measure16 are all positive, which keeps the
            ' argument of the logarithm above 0.
            If T.Measure13 > 0.0# And T.Measure14 > 0.0# And T.Measure15 > 0.0# And T.Measure16 > 0.0# Then
                Stats(3) = -2.0# * LogProb - System.Math.Log(2.51 * (T.Measure17 ^ (-1.5)) * System.Math.Sqrt(T.Measure13 * T.Measure14) * System.Math.Sqrt(T.Measure15 * T.Measure16))
            End If
        End Sub

        ''' <summary>
        ''' Runs the whole set of tests. It completes Data.Table, copies nine settings into it,
        ''' marks the results as not computed, then calls ComputeHypothesisCase for each test the
        ''' Data flags select. Data.Table goes to every case ByRef. Case 21 writes its Measure11, so
        ''' any case after it gets the record with that value.
        ''' </summary>
        Public Sub FillHypothesisResults(ByRef Data As Statistics.AnalysisInput, ByVal frmRoot As BRAVATRO.PanelFrm)
            TableUtil.CompleteTable(Data.Table)
            ' The copies are made after CompleteTable, so Measure02 to Measure10 on the table hold
            ' Data's values when the cases start.
            Data.Table.Measure08 = Data.Measure08
            Data.Table.Measure10 = Data.Measure10
            Data.Table.Measure09 = Data.Measure09
            Data.Table.Measure02 = Data.Measure02
            Data.Table.Measure04 = Data.Measure04
            Data.Table.Measure03 = Data.Measure03
            Data.Table.Measure05 = Data.Measure05
            Data.Table.Measure07 = Data.Measure07
            Data.Table.Measure06 = Data.Measure06
            Dim i As Integer
            ' Setting Prob, Ts and Value to -1.7E+308 and copying the run's Alpha makes
            ' WriteHypothesisRow blank every test that the flags skip or whose guard fails. TS1,
            ' TS2, Prob1, Prob2 and WFlag are not reset here.
            For i = 1 To Data.HypothesisCount
                With Data.Hypotheses(i)
                    .Alpha = Data.Alpha
                    .Prob = -1.7E+308
                    .Ts = -1.7E+308
                    .Value = -1.7E+308
                End With
            Next i
            ' Cases 1, 5, 9, 10 and 13 run for every table. They fill Hyp 1 to 4, 5 to 8, 9, 10 to
            ' 12 and 13 to 15.
            ComputeHypothesisCase(1, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            ComputeHypothesisCase(5, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            ComputeHypothesisCase(9, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            ComputeHypothesisCase(10, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            ComputeHypothesisCase(13, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            ' Case 16 enumerates tables through ComputeCellWeights. It runs only when UseExact is
            ' nonzero and Measure17 does not exceed Data.Limits.MaxN.
            If Data.UseExact <> 0 AndAlso Data.Table.Measure17 <= Data.Limits.MaxN Then
                ComputeHypothesisCase(16, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            End If
            ' With integer flags, And and Or act bitwise here. UseExact And UseLikelihood is
            ' nonzero only when the two share a set bit; with flags of 0 and 1, that means both
            ' are on.
            If (Data.UseExact And Data.UseLikelihood) <> 0 AndAlso (Data.UseDifference Or Data.UseRatio) <> 0 Then
                ComputeHypothesisCase(21, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            End If
            ' The odds-ratio bounds of case 24 run only when at least one test direction is
            ' selected.
            If Data.UseOddsRatio <> 0 AndAlso (Data.TestLower Or Data.TestUpper Or Data.TestTwoSided) <> 0 Then
                ComputeHypothesisCase(24, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
            End If
            ' Inequality tests are grouped by direction: two-sided, then lower, then upper. In
            ' each group, difference and ratio always run three asymptotic score cases and add
            ' exact cases per method flag. The odds-ratio cases need UseAsymptotic or UseExact.
            If Data.UseInequality <> 0 Then
                If Data.TestTwoSided <> 0 Then
                    If Data.UseDifference <> 0 Then
                        ComputeHypothesisCase(41, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(49, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(55, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactDiffMethod0 <> 0 Then
                                ComputeHypothesisCase(43, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod1 <> 0 Then
                                ComputeHypothesisCase(69, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod2 <> 0 Then
                                ComputeHypothesisCase(70, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseRatio <> 0 Then
                        ComputeHypothesisCase(42, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(52, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(58, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactRatioMethod0 <> 0 Then
                                ComputeHypothesisCase(71, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod1 <> 0 Then
                                ComputeHypothesisCase(44, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod2 <> 0 Then
                                ComputeHypothesisCase(72, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseOddsRatio <> 0 Then
                        If Data.UseAsymptotic <> 0 Then
                            ComputeHypothesisCase(81, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            ComputeHypothesisCase(82, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.UseExact <> 0 Then
                            If Data.ExactOddsMethod0 <> 0 Then
                                ComputeHypothesisCase(91, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactOddsMethod1 <> 0 Then
                                ComputeHypothesisCase(92, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                End If
                If Data.TestLower <> 0 Then
                    If Data.UseDifference <> 0 Then
                        ComputeHypothesisCase(37, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(50, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(56, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactDiffMethod0 <> 0 Then
                                ComputeHypothesisCase(39, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod1 <> 0 Then
                                ComputeHypothesisCase(65, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod2 <> 0 Then
                                ComputeHypothesisCase(66, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseRatio <> 0 Then
                        ComputeHypothesisCase(38, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(53, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(59, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactRatioMethod0 <> 0 Then
                                ComputeHypothesisCase(67, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod1 <> 0 Then
                                ComputeHypothesisCase(40, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod2 <> 0 Then
                                ComputeHypothesisCase(68, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseOddsRatio <> 0 Then
                        If Data.UseAsymptotic <> 0 Then
                            ComputeHypothesisCase(83, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            ComputeHypothesisCase(84, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.UseExact <> 0 Then
                            If Data.ExactOddsMethod0 <> 0 Then
                                ComputeHypothesisCase(93, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactOddsMethod1 <> 0 Then
                                ComputeHypothesisCase(94, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                End If
                If Data.TestUpper <> 0 Then
                    If Data.UseDifference <> 0 Then
                        ComputeHypothesisCase(33, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(51, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(57, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactDiffMethod0 <> 0 Then
                                ComputeHypothesisCase(35, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod1 <> 0 Then
                                ComputeHypothesisCase(61, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactDiffMethod2 <> 0 Then
                                ComputeHypothesisCase(62, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseRatio <> 0 Then
                        ComputeHypothesisCase(34, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(54, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(60, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        If Data.UseExact <> 0 Then
                            If Data.ExactRatioMethod0 <> 0 Then
                                ComputeHypothesisCase(63, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod1 <> 0 Then
                                ComputeHypothesisCase(36, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactRatioMethod2 <> 0 Then
                                ComputeHypothesisCase(64, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                    If Data.UseOddsRatio <> 0 Then
                        If Data.UseAsymptotic <> 0 Then
                            ComputeHypothesisCase(85, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            ComputeHypothesisCase(86, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.UseExact <> 0 Then
                            If Data.ExactOddsMethod0 <> 0 Then
                                ComputeHypothesisCase(95, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                            If Data.ExactOddsMethod1 <> 0 Then
                                ComputeHypothesisCase(96, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                            End If
                        End If
                    End If
                End If
            End If
            ' Every equivalence case is gated by UseAsymptotic or UseExact, for all three
            ' measures. Each one fills TS1, TS2, Prob1 and Prob2 and sets WFlag, so
            ' WriteHypothesisRow uses the two-part layout.
            If Data.UseEquivalence <> 0 Then
                If Data.UseDifference <> 0 Then
                    If Data.UseAsymptotic <> 0 Then
                        ComputeHypothesisCase(45, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(73, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(74, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                    End If
                    If Data.UseExact <> 0 Then
                        If Data.ExactDiffMethod0 <> 0 Then
                            ComputeHypothesisCase(47, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.ExactDiffMethod1 <> 0 Then
                            ComputeHypothesisCase(75, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.ExactDiffMethod2 <> 0 Then
                            ComputeHypothesisCase(76, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                    End If
                End If
                If Data.UseRatio <> 0 Then
                    If Data.UseAsymptotic <> 0 Then
                        ComputeHypothesisCase(77, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(46, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(78, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                    End If
                    If Data.UseExact <> 0 Then
                        If Data.ExactRatioMethod0 <> 0 Then
                            ComputeHypothesisCase(79, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.ExactRatioMethod1 <> 0 Then
                            ComputeHypothesisCase(48, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.ExactRatioMethod2 <> 0 Then
                            ComputeHypothesisCase(80, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                    End If
                End If
                If Data.UseOddsRatio <> 0 Then
                    If Data.UseAsymptotic <> 0 Then
                        ComputeHypothesisCase(87, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        ComputeHypothesisCase(88, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                    End If
                    If Data.UseExact <> 0 Then
                        If Data.ExactOddsMethod0 <> 0 Then
                            ComputeHypothesisCase(89, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                        If Data.ExactOddsMethod1 <> 0 Then
                            ComputeHypothesisCase(90, Data.TestLower, Data.TestUpper, Data.TestTwoSided, Data.Scores, Data.Table, Data.Hypotheses, frmRoot)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finds the limits in Score.CI by calling BoundEvaluator.SolveRoot. Params(1..7) carries
        ''' the four cells, ZeroMethod, ZeroValue and Alpha. Score.CI.Value must hold the point
        ''' value before the call. When CIType is not 0, Score.CI.Lower and Score.CI.Upper must hold
        ''' the outer search ends.
        ''' </summary>
        Public Sub ComputeConfidenceLimits(ByRef CIType As Integer, ByRef Score As StatTypes.P2ScoreType)
            ' This subroutine searches for the boundaries of the confidence
            ' interval.  The settings in Score are used for this purpose.
            Dim Params() As Double
            Dim Lo As Double
            Dim Hi As Double
            Dim MaxIter As Integer
            Dim AccDig As Double = 1.0E-12
            MaxIter = 500
            ReDim Params(7)
            ' Score.T is completed first, so the four cells copied into Params are current.
            TableUtil.CompleteTable(Score.T)

            Params(1) = Score.T.Measure21
            Params(2) = Score.T.Measure23
            Params(3) = Score.T.Measure22
            Params(4) = Score.T.Measure24
            Params(5) = Score.ZeroMethod
            Params(6) = Score.ZeroValue
            Params(7) = Score.Alpha

            ' For CIType 0, both limits are searched with code 17 on fixed ends: -0.9999999999 to
            ' Value - 1E-10, and Value + 1E-10 to 0.9999999999. The 1E-10 gap keeps Value itself
            ' out of each bracket.
            If (CIType = 0) Then ' Two-Sided Test
                ' Determine the lower limit
                Lo = -0.9999999999
                Hi = Score.CI.Value - 1.0E-10
                Score.CI.Lower = BoundEvaluator.SolveRoot(17, 0, Lo, Hi, AccDig, Params, MaxIter)
                ' Determine the upper limit
                Lo = Score.CI.Value + 1.0E-10
                Hi = 0.9999999999
                Score.CI.Upper = BoundEvaluator.SolveRoot(17, 0, Lo, Hi, AccDig, Params, MaxIter)
            ElseIf (Score.T.Measure21 = 0.0#) Then
                If (Score.T.Measure23 = 0.0#) Then
                    Score.CI.Lower = 0.0#
                    Score.CI.Upper = 9.876E+300
                    Score.CI.Value = 9.8888E+300
                Else
                    Score.CI.Lower = 0.0#
                    Score.CI.Value = 0.0#
                    Lo = Score.CI.Value + 1.0E-10
                    Hi = Score.CI.Upper
                    Score.CI.Upper = BoundEvaluator.SolveRoot(18, 0, Lo, Hi, AccDig, Params, MaxIter)
                End If
            ElseIf (Score.T.Measure23 = 0.0#) Then
                ' Find lower limit only
                Lo = Score.CI.Lower
                ' If only Measure23 is 0, only Lower is searched, from the old Lower to Value -
                ' 1E-10. Value and Upper then both get 9.876E+300.
                Hi = Score.CI.Value - 1.0E-10
                Score.CI.Lower = BoundEvaluator.SolveRoot(18, 0, Lo, Hi, AccDig, Params, MaxIter)
                Score.CI.Value = 9.876E+300
                Score.CI.Upper = 9.876E+300
            Else
                ' If neither is 0, Lower is searched below Value and Upper above it, each from its
                ' preset outer end, with the same 1E-10 gap around Value.
                Lo = Score.CI.Lower
                Hi = Score.CI.Value - 1.0E-10
                Score.CI.Lower = BoundEvaluator.SolveRoot(18, 0, Lo, Hi, AccDig, Params, MaxIter)
                Lo = Score.CI.Value + 1.0E-10
                Hi = Score.CI.Upper
                Score.CI.Upper = BoundEvaluator.SolveRoot(18, 0, Lo, Hi, AccDig, Params, MaxIter)
            End If
        End Sub

        ''' <summary>
        ''' Fills the Hyp entries for one test number. Cases 1 to 13 compute closed-form results
        ''' from the completed Table, 16 and 21 enumerate tables, and 24 calls
        ''' ReportWriter3.ComputeBounds. Cases 33 and above clone Table into the local Score, take
        ''' Delta, Ratio or OddsRatio from one of Measure02 to Measure10, and call a ScoreEvaluator
        ''' routine or ReportWriter3.ComputeScoreCurve. A test number not listed does nothing.
        ''' </summary>
        Public Sub ComputeHypothesisCase(ByRef TestCase As Integer, ByRef TestLower As Integer, ByRef TestUpper As Integer, ByRef TestTwoSided As Integer, ByRef Scores As Statistics.ScoreData, ByRef Table As PlotData.NumericRecord, ByRef Hyp() As StatisticalRecords.HypoType, ByVal frmRoot As BRAVATRO.PanelFrm)
            ' This routine computes the test statistic and probability
            ' associated with the given hypothesis test.
            Dim ProbVals() As Double
            Dim Expected As Double
            Dim TsVals() As Double
            Dim Score As StatTypes.P2ScoreType
            Dim SD As Double
            Dim Varr As Double

            Select Case TestCase
                Case 1, 2, 3, 4
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1077866))
                    AppHelpers.Tick()
                    ' Value = Measure18 - Measure19, and SE is the same pooled quantity
                    ' ComputeStandardError uses. Ts = Value/SE, or the not-computed marker when SE
                    ' is 0.
                    Hyp(1).SE = System.Math.Sqrt(System.Math.Abs(Table.Measure20 * (1.0# - Table.Measure20) * ((1.0# / Table.Measure15) + (1.0# / Table.Measure16))))
                    Hyp(1).Value = Table.Measure18 - Table.Measure19
                    If Hyp(1).SE > 0.0# Then
                        Hyp(1).Ts = Hyp(1).Value / Hyp(1).SE
                    Else
                        Hyp(1).Ts = -1.7E+308
                    End If
                    ' Hyp(2) and Hyp(3) are cloned before any probability is set. With SE = 0 they
                    ' carry the marker Ts and whatever Prob Hyp(1) held. Hyp(4) is cloned only
                    ' when SE is positive.
                    Hyp(2) = CType(Hyp(1).Clone(), StatisticalRecords.HypoType)
                    Hyp(3) = CType(Hyp(1).Clone(), StatisticalRecords.HypoType)
                    If Hyp(1).SE > 0.0# Then
                        ' With Ts = 1.96: Hyp(1).Prob = 2*NormalCdf(-1.96), Hyp(2).Prob =
                        ' NormalCdf(1.96) and Hyp(3).Prob = 1 - NormalCdf(1.96). Hyp(4) keeps
                        ' Hyp(1)'s probability with Ts = 3.8416.
                        Hyp(1).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Abs(Hyp(1).Ts))
                        Hyp(2).Prob = MathHelper2.NormalCdf(Hyp(2).Ts)
                        Hyp(3).Prob = 1.0# - Hyp(2).Prob
                        Hyp(4) = CType(Hyp(1).Clone(), StatisticalRecords.HypoType)
                        Hyp(4).Ts = Hyp(1).Ts ^ 2.0#
                    End If
                Case 5, 6, 7, 8
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1077913))
                    AppHelpers.Tick()
                    ' Value is set before the guard, so it is filled even when a margin is 0 and
                    ' the rest of Hyp(5) keeps the marker.
                    Hyp(5).Value = Table.Measure18 - Table.Measure19
                    If Table.Measure13 > 0.0# And Table.Measure14 > 0.0# And Table.Measure15 > 0.0# And Table.Measure16 > 0.0# Then
                        ' Ts = (|Measure21*Measure24 - Measure22*Measure23| - Measure17/2)^2 *
                        ' Measure17 / (Measure13*Measure14*Measure15*Measure16). Subtracting
                        ' Measure17/2 is the continuity correction. Hyp(5).Prob =
                        ' 2*NormalCdf(-sqrt(|Ts|)) covers both sides.
                        Hyp(5).Ts = ((System.Math.Abs(Table.Measure21 * Table.Measure24 - Table.Measure22 * Table.Measure23) - Table.Measure17 / 2.0#) ^ 2.0#) / Table.Measure15 / Table.Measure16 / Table.Measure13 / Table.Measure14 * Table.Measure17
                        Hyp(5).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Sqrt(System.Math.Abs(Hyp(5).Ts)))
                        Hyp(6) = CType(Hyp(5).Clone(), StatisticalRecords.HypoType)
                        ' Hyp(6) takes the square root of Ts with the sign of Value, and Hyp(7)
                        ' takes the other tail. Hyp(8) keeps Hyp(5)'s two-sided probability but
                        ' shows the signed root. Example: Ts = 4 with Value below 0 gives
                        ' Hyp(6).Ts = -2.
                        Hyp(6).Ts = System.Math.Sqrt(Hyp(5).Ts) * System.Math.Sign(Hyp(5).Value)
                        Hyp(6).Prob = MathHelper2.NormalCdf(Hyp(6).Ts)
                        Hyp(7) = CType(Hyp(6).Clone(), StatisticalRecords.HypoType)
                        Hyp(7).Prob = 1.0# - Hyp(6).Prob
                        Hyp(8) = CType(Hyp(5).Clone(), StatisticalRecords.HypoType)
                        Hyp(8).Ts = Hyp(6).Ts
                    End If
                Case 9
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1077970))
                    AppHelpers.Tick()
                    ' Each cell enters a logarithm, so all four must be positive. Otherwise Hyp(9)
                    ' keeps the marker in Value, Ts and Prob.
                    If Table.Measure21 > 0.0# And Table.Measure22 > 0.0# And Table.Measure23 > 0.0# And Table.Measure24 > 0.0# Then
                        Hyp(9).Value = Table.Measure18 - Table.Measure19
                        ' Ts = 2*(sum of x ln x over the four cells + Measure17 ln Measure17 - the
                        ' same over Measure13 to Measure16). Prob is 1 minus
                        ' MathHelper2.Evaluate(Ts, 1).
                        Hyp(9).Ts = (Table.Measure21 * System.Math.Log(Table.Measure21)) + (Table.Measure22 * System.Math.Log(Table.Measure22)) + (Table.Measure23 * System.Math.Log(Table.Measure23)) + (Table.Measure24 * System.Math.Log(Table.Measure24))
                        Hyp(9).Ts = Hyp(9).Ts + (Table.Measure17 * System.Math.Log(Table.Measure17)) - (Table.Measure13 * System.Math.Log(Table.Measure13)) - (Table.Measure14 * System.Math.Log(Table.Measure14)) - (Table.Measure15 * System.Math.Log(Table.Measure15)) - (Table.Measure16 * System.Math.Log(Table.Measure16))
                        Hyp(9).Ts = Hyp(9).Ts * 2.0#
                        Hyp(9).Prob = 1.0# - MathHelper2.Evaluate(Hyp(9).Ts, 1.0#)
                    End If
                Case 10
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(407970))
                    AppHelpers.Tick()
                    Hyp(10).Value = Table.Measure18 - Table.Measure19
                    ' The product Measure17*(Measure16*Measure21*Measure22 +
                    ' Measure15*Measure23*Measure24) must be positive. Then Ts = sqrt((Measure17 -
                    ' 2)/product)*(Measure21*Measure24 - Measure22*Measure23), and Measure17 - 2
                    ' is the second TCdf argument. Hyp(11) takes TCdf(Ts) and Hyp(12) takes 1
                    ' minus it.
                    Hyp(10).Ts = Table.Measure17 * (Table.Measure16 * Table.Measure21 * Table.Measure22 + Table.Measure15 * Table.Measure23 * Table.Measure24)
                    If Hyp(10).Ts > 0.0# Then
                        Hyp(10).Ts = System.Math.Sqrt((Table.Measure17 - 2.0#) / Hyp(10).Ts) * (Table.Measure21 * Table.Measure24 - Table.Measure22 * Table.Measure23)
                        Hyp(10).Prob = 2.0# * MathHelper2.TCdf(-System.Math.Abs(Hyp(10).Ts), Table.Measure17 - 2.0#)
                        Hyp(11) = CType(Hyp(10).Clone(), StatisticalRecords.HypoType)
                        Hyp(12) = CType(Hyp(10).Clone(), StatisticalRecords.HypoType)
                        Hyp(11).Prob = MathHelper2.TCdf(Hyp(10).Ts, Table.Measure17 - 2.0#)
                        Hyp(12).Prob = 1.0# - Hyp(11).Prob
                    End If
                Case 13
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078029))
                    AppHelpers.Tick()
                    Hyp(13).Value = Table.Measure21
                    ' Case 13 compares Measure21 with Expected = Measure15*Measure13/Measure17.
                    ' The variance is
                    ' Measure13*Measure15*Measure14*Measure16/(Measure17^2*(Measure17 - 1)).
                    ' Example: 40, 60, 30, 70 and 100 for Measure13 to Measure17 give Expected =
                    ' 12, variance 5.0909 and SD 2.2563, so Measure21 = 10 gives Ts = -0.8864.
                    Expected = Table.Measure15 * Table.Measure13 / Table.Measure17
                    ' Measure17 must exceed 1 because the variance divides by Measure17 - 1.
                    ' Hyp(14) and Hyp(15) take NormalCdf(Ts) and 1 minus it.
                    If Table.Measure17 > 1.0# Then
                        Varr = Table.Measure13 * Table.Measure15 / Table.Measure17 * Table.Measure14 * Table.Measure16 / Table.Measure17 / (Table.Measure17 - 1.0#)
                        SD = System.Math.Sqrt(System.Math.Abs(Varr))
                        If SD > 0.0# Then
                            Hyp(13).Ts = (Table.Measure21 - Expected) / SD
                            Hyp(13).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Abs(Hyp(13).Ts))
                            Hyp(14) = CType(Hyp(13).Clone(), StatisticalRecords.HypoType)
                            Hyp(15) = CType(Hyp(14).Clone(), StatisticalRecords.HypoType)
                            Hyp(14).Prob = MathHelper2.NormalCdf(Hyp(14).Ts)
                            Hyp(15).Prob = 1.0# - Hyp(14).Prob
                        End If
                    End If
                Case 16, 17, 18, 19, 20
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078070))
                    AppHelpers.Tick()
                    Hyp(16).Value = Table.Measure18 - Table.Measure19
                    Hyp(17).Value = Table.Measure18 - Table.Measure19
                    Hyp(18).Value = Table.Measure18 - Table.Measure19
                    ' ComputeCellWeights returns the weights in its second argument and the
                    ' observed statistics in its third. So ProbVals and TsVals, indices 1 to 5,
                    ' fill Hyp(16) to Hyp(20). Only Hyp(16) to Hyp(18) get a Value.
                    ComputeCellWeights(Table, ProbVals, TsVals)
                    Hyp(16).Prob = ProbVals(1)
                    Hyp(17).Prob = ProbVals(2)
                    Hyp(18).Prob = ProbVals(3)
                    Hyp(16).Ts = TsVals(1)
                    Hyp(17).Ts = TsVals(2)
                    Hyp(18).Ts = TsVals(3)
                    Hyp(19).Ts = TsVals(4)
                    Hyp(19).Prob = ProbVals(4)
                    Hyp(20).Ts = TsVals(5)
                    Hyp(20).Prob = ProbVals(5)
                Case 21, 22, 23
                    ' Each selected direction sets Table.Measure11 (0 two-sided, 2 lower, 1 upper)
                    ' and runs a full grid scan. Table is ByRef, so Measure11 keeps the last value
                    ' set after this case. The scan puts PL(1) in ProbVals(1) and MuHat(1) in
                    ' TsVals(1).
                    If TestTwoSided <> 0 Then
                        RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078117))
                        Table.Measure11 = 0
                        ScanProfileLikelihood(Scores, Table, ProbVals, TsVals, frmRoot)
                        Hyp(21).Ts = TsVals(1)
                        Hyp(21).Prob = ProbVals(1)
                    End If
                    If TestLower <> 0 Then
                        RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078162))
                        Table.Measure11 = 2
                        ScanProfileLikelihood(Scores, Table, ProbVals, TsVals, frmRoot)
                        Hyp(22).Ts = TsVals(1)
                        Hyp(22).Prob = ProbVals(1)
                    End If
                    If TestUpper <> 0 Then
                        RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078162))
                        Table.Measure11 = 1
                        ScanProfileLikelihood(Scores, Table, ProbVals, TsVals, frmRoot)
                        Hyp(23).Ts = TsVals(1)
                        Hyp(23).Prob = ProbVals(1)
                    End If
                Case 24, 25, 26, 27, 28, 29, 30, 31, 32
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078207))
                    AppHelpers.Tick()
                    ' ComputeBounds takes the statistics array before the probability array.
                    ' Entries 1 to 9 of each map in order onto Hyp(24) to Hyp(32).
                    ReportWriter3.ComputeBounds(Table, TsVals, ProbVals)
                    Hyp(24).Ts = TsVals(1)
                    Hyp(25).Ts = TsVals(2)
                    Hyp(26).Ts = TsVals(3)
                    Hyp(24).Prob = ProbVals(1)
                    Hyp(25).Prob = ProbVals(2)
                    Hyp(26).Prob = ProbVals(3)
                    Hyp(27).Ts = TsVals(4)
                    Hyp(28).Ts = TsVals(5)
                    Hyp(29).Ts = TsVals(6)
                    Hyp(27).Prob = ProbVals(4)
                    Hyp(28).Prob = ProbVals(5)
                    Hyp(29).Prob = ProbVals(6)
                    Hyp(30).Ts = TsVals(7)
                    Hyp(30).Prob = ProbVals(7)
                    Hyp(31).Ts = TsVals(8)
                    Hyp(31).Prob = ProbVals(8)
                    Hyp(32).Ts = TsVals(9)
                    Hyp(32).Prob = ProbVals(9)
                Case 33, 51, 57
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078266))
                    AppHelpers.Tick()
                    ' Each score case starts from Table.Clone(), clears Measure01 and completes
                    ' the clone before reading Measure08 into Delta.
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    ' NFlag is 0, 1 or 2 by position in the case list. The result 1 -
                    ' NormalCdf(DY) makes this the upper-tail group.
                    If TestCase = 33 Then Score.NFlag = 0
                    If TestCase = 51 Then Score.NFlag = 1
                    If TestCase = 57 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                ' Cases 133, 151 and 157 repeat the 33 group step for step and write Hyp(133),
                ' Hyp(151) or Hyp(157), so Hyp must reach index 157 for them. The other cases
                ' above 100 follow the same pattern for their own base cases.
                Case 133, 151, 157
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078266))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    If TestCase = 133 Then Score.NFlag = 0
                    If TestCase = 151 Then Score.NFlag = 1
                    If TestCase = 157 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                Case 34, 54, 60
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078321))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    ' In the ratio groups, NFlag does not follow the case order: 54 gets 0, 34
                    ' gets 1 and 60 gets 2. The difference groups do follow their listed order.
                    If TestCase = 54 Then Score.NFlag = 0
                    If TestCase = 34 Then Score.NFlag = 1
                    If TestCase = 60 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                Case 134, 154, 160
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078321))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    If TestCase = 154 Then Score.NFlag = 0
                    If TestCase = 134 Then Score.NFlag = 1
                    If TestCase = 160 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                Case 35, 61, 62
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078380))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    ' Exact cases pass the work to ReportWriter3.ComputeScoreCurve.
                    ' Score.T.Measure11 picks the region: 2 here, 1 in the 39 and 40 groups, 0 in
                    ' the 43 and 44 groups. TType picks the measure as in AccumulateScoreInterval:
                    ' 1 difference, 2 ratio, 3 odds ratio.
                    Score.T.Measure11 = 2
                    Score.TType = 1
                    If TestCase = 35 Then Score.NFlag = 0
                    If TestCase = 61 Then Score.NFlag = 1
                    If TestCase = 62 Then Score.NFlag = 2
                    ' ComputeScoreCurve fills ProbVals and TsVals, and only index 1 of each is
                    ' stored.
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 135, 161, 162
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078380))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    Score.T.Measure11 = 2
                    Score.TType = 1
                    If TestCase = 135 Then Score.NFlag = 0
                    If TestCase = 161 Then Score.NFlag = 1
                    If TestCase = 162 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 36, 63, 64
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078447))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    Score.T.Measure11 = 2
                    Score.TType = 2
                    If TestCase = 63 Then Score.NFlag = 0
                    If TestCase = 36 Then Score.NFlag = 1
                    If TestCase = 64 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 136, 163, 164
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078447))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    Score.T.Measure11 = 2
                    Score.TType = 2
                    If TestCase = 163 Then Score.NFlag = 0
                    If TestCase = 136 Then Score.NFlag = 1
                    If TestCase = 164 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 37, 50, 56
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078516))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    If TestCase = 37 Then Score.NFlag = 0
                    If TestCase = 50 Then Score.NFlag = 1
                    If TestCase = 56 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    Hyp(TestCase).Ts = Score.DY
                    ' The 37 group uses NormalCdf(DY) directly, the lower-tail form of the 33
                    ' group.
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                Case 137, 150, 156
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078516))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    If TestCase = 137 Then Score.NFlag = 0
                    If TestCase = 150 Then Score.NFlag = 1
                    If TestCase = 156 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                Case 38, 53, 59
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078571))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    If TestCase = 53 Then Score.NFlag = 0
                    If TestCase = 38 Then Score.NFlag = 1
                    If TestCase = 59 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                Case 138, 153, 159
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078571))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    If TestCase = 153 Then Score.NFlag = 0
                    If TestCase = 138 Then Score.NFlag = 1
                    If TestCase = 159 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                Case 39, 65, 66
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078630))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    Score.T.Measure11 = 1
                    Score.TType = 1
                    If TestCase = 39 Then Score.NFlag = 0
                    If TestCase = 65 Then Score.NFlag = 1
                    If TestCase = 66 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 139, 165, 166
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078630))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    Score.T.Measure11 = 1
                    Score.TType = 1
                    If TestCase = 139 Then Score.NFlag = 0
                    If TestCase = 165 Then Score.NFlag = 1
                    If TestCase = 166 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 40, 67, 68
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078697))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    Score.T.Measure11 = 1
                    Score.TType = 2
                    If TestCase = 67 Then Score.NFlag = 0
                    If TestCase = 40 Then Score.NFlag = 1
                    If TestCase = 68 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 140, 167, 168
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078697))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    Score.T.Measure11 = 1
                    Score.TType = 2
                    If TestCase = 167 Then Score.NFlag = 0
                    If TestCase = 140 Then Score.NFlag = 1
                    If TestCase = 168 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 41, 49, 55
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078766))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    If TestCase = 41 Then Score.NFlag = 0
                    If TestCase = 49 Then Score.NFlag = 1
                    If TestCase = 55 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    Hyp(TestCase).Ts = Score.DY
                    ' The two-sided form 2*NormalCdf(-|DY|) gives the same probability for DY = 2
                    ' and DY = -2.
                    Hyp(TestCase).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Abs(Score.DY))
                Case 42, 52, 58
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078807))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    If TestCase = 52 Then Score.NFlag = 0
                    If TestCase = 42 Then Score.NFlag = 1
                    If TestCase = 58 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Abs(Score.DY))
                Case 43, 69, 70
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078852))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Delta = Score.T.Measure08
                    Score.T.Measure11 = 0
                    Score.TType = 1
                    If TestCase = 43 Then Score.NFlag = 0
                    If TestCase = 69 Then Score.NFlag = 1
                    If TestCase = 70 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 44, 71, 72
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078905))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.Ratio = Score.T.Measure10
                    Score.T.Measure11 = 0
                    Score.TType = 2
                    If TestCase = 71 Then Score.NFlag = 0
                    If TestCase = 44 Then Score.NFlag = 1
                    If TestCase = 72 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 45, 73, 74
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078960))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' Equivalence by difference runs P2TestDifference twice on the same Score. The
                    ' first run uses Delta = Measure02 and gives TS2 with Prob2 = NormalCdf(DY).
                    ' The second uses Delta = Measure05 and gives TS1 with Prob1 = 1 -
                    ' NormalCdf(DY). Ts and Prob are then MathHelper.Larger of each pair.
                    Score.Delta = Score.T.Measure02
                    If TestCase = 45 Then Score.NFlag = 0
                    If TestCase = 73 Then Score.NFlag = 1
                    If TestCase = 74 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestDifference(Score)
                    With Hyp(TestCase)
                        .TS2 = Score.DY
                        .Prob2 = MathHelper2.NormalCdf(Score.DY)
                        Score.Delta = Score.T.Measure05
                        ScoreEvaluator.P2TestDifference(Score)
                        .TS1 = Score.DY
                        .Prob1 = 1.0# - MathHelper2.NormalCdf(Score.DY)
                        ' WFlag = 1 sends this hypothesis to the two-part layout in
                        ' WriteHypothesisRow.
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 46, 77, 78
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1078997))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' Ratio equivalence follows the difference pattern, with Ratio = Measure04 for
                    ' TS2 and Prob2, then Measure07 for TS1 and Prob1.
                    Score.Ratio = Score.T.Measure04
                    If TestCase = 77 Then Score.NFlag = 0
                    If TestCase = 46 Then Score.NFlag = 1
                    If TestCase = 78 Then Score.NFlag = 2
                    ScoreEvaluator.P2TestRatio(Score)
                    With Hyp(TestCase)
                        .TS2 = Score.DY
                        .Prob2 = MathHelper2.NormalCdf(Score.DY)
                        Score.Ratio = Score.T.Measure07
                        ScoreEvaluator.P2TestRatio(Score)
                        .Prob1 = 1.0# - MathHelper2.NormalCdf(Score.DY)
                        .TS1 = Score.DY
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 47, 75, 76
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079036))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' The exact difference equivalence runs ComputeScoreCurve twice. The first run
                    ' uses Delta = Measure05 with Measure11 = 2. Score.T is then cloned and
                    ' completed again, and the second run uses Delta = Measure02 with Measure11 =
                    ' 1.
                    Score.Delta = Score.T.Measure05
                    Score.T.Measure11 = 2
                    Score.TType = 1
                    If TestCase = 47 Then Score.NFlag = 0
                    If TestCase = 75 Then Score.NFlag = 1
                    If TestCase = 76 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    With Hyp(TestCase)
                        .TS1 = TsVals(1)
                        .Prob1 = ProbVals(1)
                        Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                        Score.T.Measure01 = 0
                        TableUtil.CompleteTable(Score.T)
                        Score.Delta = Score.T.Measure02
                        Score.T.Measure11 = 1
                        Score.TType = 1
                        ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                        .Prob2 = ProbVals(1)
                        .TS2 = TsVals(1)
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 48, 79, 80
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079085))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' The exact ratio equivalence keeps Score.T between its two runs without
                    ' re-cloning. It changes only Ratio (Measure07, then Measure04), Measure11 and
                    ' TType, and TS2 is read from Score.DY rather than TsVals(1).
                    Score.Ratio = Score.T.Measure07
                    Score.T.Measure11 = 2
                    Score.TType = 2
                    If TestCase = 79 Then Score.NFlag = 0
                    If TestCase = 48 Then Score.NFlag = 1
                    If TestCase = 80 Then Score.NFlag = 2
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    With Hyp(TestCase)
                        .TS1 = TsVals(1)
                        .Prob1 = ProbVals(1)
                        Score.Ratio = Score.T.Measure04
                        Score.T.Measure11 = 1
                        Score.TType = 2
                        ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                        .Prob2 = ProbVals(1)
                        .TS2 = Score.DY
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 81, 82
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079136))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' Odds-ratio score cases take OddsRatio from Measure09 and use only NFlag 0
                    ' and 1. 81 and 82 are two-sided, 83 and 84 take NormalCdf(DY), and 85 and 86
                    ' take 1 - NormalCdf(DY).
                    Score.OddsRatio = Score.T.Measure09
                    If TestCase = 81 Then Score.NFlag = 0
                    If TestCase = 82 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 2.0# * MathHelper2.NormalCdf(-System.Math.Abs(Score.DY))
                Case 83, 84
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079177))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    If TestCase = 83 Then Score.NFlag = 0
                    If TestCase = 84 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                ' Cases 183 to 186 and 193 to 196 repeat their base cases unchanged apart from the
                ' Hyp index they write.
                Case 183, 184
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079177))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    If TestCase = 183 Then Score.NFlag = 0
                    If TestCase = 184 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = MathHelper2.NormalCdf(Score.DY)
                Case 85, 86
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079232))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    If TestCase = 85 Then Score.NFlag = 0
                    If TestCase = 86 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                Case 185, 186
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079232))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    If TestCase = 185 Then Score.NFlag = 0
                    If TestCase = 186 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    Hyp(TestCase).Ts = Score.DY
                    Hyp(TestCase).Prob = 1.0# - MathHelper2.NormalCdf(Score.DY)
                Case 87, 88
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079287))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' Equivalence by odds ratio uses Measure03 for TS2 with NormalCdf(DY), then
                    ' Measure06 for TS1 with 1 - NormalCdf(DY). It keeps MathHelper.Larger of each
                    ' pair and sets WFlag.
                    Score.OddsRatio = Score.T.Measure03
                    If TestCase = 87 Then Score.NFlag = 0
                    If TestCase = 88 Then Score.NFlag = 1
                    ScoreEvaluator.P2TestOR(Score)
                    With Hyp(TestCase)
                        .TS2 = Score.DY
                        .Prob2 = MathHelper2.NormalCdf(Score.DY)
                        Score.OddsRatio = Score.T.Measure06
                        ScoreEvaluator.P2TestOR(Score)
                        .TS1 = Score.DY
                        .Prob1 = 1.0# - MathHelper2.NormalCdf(Score.DY)
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 89, 90
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079324))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    ' The exact odds-ratio equivalence runs Measure06 with Measure11 = 2 first,
                    ' then Measure03 with Measure11 = 1 on the same Score.T. TS2 is read from
                    ' Score.DY.
                    Score.OddsRatio = Score.T.Measure06
                    Score.T.Measure11 = 2
                    Score.TType = 3
                    If TestCase = 89 Then Score.NFlag = 0
                    If TestCase = 90 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    With Hyp(TestCase)
                        .TS1 = TsVals(1)
                        .Prob1 = ProbVals(1)
                        Score.OddsRatio = Score.T.Measure03
                        Score.T.Measure11 = 1
                        Score.TType = 3
                        ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                        .Prob2 = ProbVals(1)
                        .TS2 = Score.DY
                        .Ts = MathHelper.Larger(.TS1, .TS2)
                        .Prob = MathHelper.Larger(.Prob1, .Prob2)
                        .WFlag = 1
                    End With
                Case 91, 92
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079385))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    ' The exact odds-ratio inequality cases differ only in Measure11: 0 for 91 and
                    ' 92, 1 for 93 and 94, and 2 for 95 and 96.
                    Score.T.Measure11 = 0
                    Score.TType = 3
                    If TestCase = 91 Then Score.NFlag = 0
                    If TestCase = 92 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 93, 94
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079450))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    Score.T.Measure11 = 1
                    Score.TType = 3
                    If TestCase = 93 Then Score.NFlag = 0
                    If TestCase = 94 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 193, 194
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079450))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    Score.T.Measure11 = 1
                    Score.TType = 3
                    If TestCase = 193 Then Score.NFlag = 0
                    If TestCase = 194 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 95, 96
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079529))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    Score.T.Measure11 = 2
                    Score.TType = 3
                    If TestCase = 95 Then Score.NFlag = 0
                    If TestCase = 96 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
                Case 195, 196
                    RichTextHelper.AppendNote(frmRoot.RichTextBox_Notes, StringTable2.GetText(1079529))
                    AppHelpers.Tick()
                    Score.T = CType(Table.Clone(), PlotData.NumericRecord)
                    Score.T.Measure01 = 0
                    TableUtil.CompleteTable(Score.T)
                    Score.OddsRatio = Score.T.Measure09
                    Score.T.Measure11 = 2
                    Score.TType = 3
                    If TestCase = 195 Then Score.NFlag = 0
                    If TestCase = 196 Then Score.NFlag = 1
                    ReportWriter3.ComputeScoreCurve(Score, Scores, ProbVals, TsVals, frmRoot)
                    Hyp(TestCase).Ts = TsVals(1)
                    Hyp(TestCase).Prob = ProbVals(1)
            End Select
        End Sub

    End Module
End Namespace
