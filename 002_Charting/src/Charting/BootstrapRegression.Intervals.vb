Imports System.math

Namespace Charting
Partial Module BootstrapRegression



    ''' <summary>
    ''' This computes, for one point (X0, Y0), the outputs selected by d.ResidFlag. The value
    ''' -1.7E+308 marks a missing input or an output not computed. The Max* fields of d are updated
    ''' in place.
    ''' </summary>
    Public Sub ComputeIntervals(ByRef d As DemingModel.LinRegType, ByRef e As DemingModel.EllipseBounds)

        Dim S As Double


        Dim cov As Double, PPtx As Double, TraceQXX As Double, PPty As Double
        Dim YLower As Double, YUpper As Double


        Dim Chat(,) As Double

        Dim CD(,) As Double


        Dim DFBetaSE As Double
        Dim covYY As Double, temp As Double, TVAL As Double, TVAL2 As Double
        Dim PROD As Double, SUM As Double, TraceXXI As Double, PP As Double
        Dim RESQ0 As Double, CONSTSQ As Double


        'Set the flags for whether to calculate the regression estimates, standard
        'errors, and residuals. Only the necessary quantites will be computed, to
        'minimize computational time.

        If d.ResidFlag = -1 Then Exit Sub
        ' PredY is always reset. Each case then clears only the outputs that its flag will
        ' compute.
        e.PredY = -1.7E+308
        Select Case d.ResidFlag
            Case 1
                e.PredBXY = -1.7E+308
                e.CLIND.Lower = -1.7E+308
                e.CLIND.Upper = -1.7E+308
                e.CLIND.StdError = -1.7E+308

            Case 2
                e.PredBXY = -1.7E+308
                e.CLIP.Lower = -1.7E+308
                e.CLIP.Upper = -1.7E+308
                e.CLIP.StdError = -1.7E+308
            Case 3
                e.PredBXY = -1.7E+308
                e.Resid = -1.7E+308
                e.PMSE = -1.7E+308
                e.STDresid = -1.7E+308
            Case 4
                e.Resid = -1.7E+308
                e.RStudent = -1.7E+308
                e.PredY = -1.7E+308
                e.CooksD = -1.7E+308
                e.DFFITS = -1.7E+308
                e.stRR = -1.7E+308
                e.PMSE = -1.7E+308
            Case 5
                e.STDresid = -1.7E+308
                e.RStudent = -1.7E+308
                e.PredY = -1.7E+308
                e.CooksD = -1.7E+308
                e.DFFITS = -1.7E+308
                e.stRR = -1.7E+308
                e.DFBETAS(0) = -1.7E+308
                e.DFBETAS(1) = -1.7E+308
            Case 9
                e.PredX = -1.7E+308
                e.INDINT.Lower = -1.7E+308
                e.INDINT.Upper = -1.7E+308
                e.INDINT.StdError = -1.7E+308

            Case 10
                e.PredX = -1.7E+308
                e.INDPRD.Lower = -1.7E+308
                e.INDPRD.Upper = -1.7E+308
                e.INDPRD.StdError = -1.7E+308
            Case 11
                e.PredBXY = -1.7E+308
                e.BAND.Lower = -1.7E+308
                e.BAND.Upper = -1.7E+308
                e.BAND.StdError = -1.7E+308
            Case 12
                e.DW_Y.Lower = -1.7E+308
                e.DW_Y.Upper = -1.7E+308
                If e.X0 <> -1.7E+308 And d.N > 2 Then

                    PPtx = e.X0 - d.mean(1)
                    S = -2 * d.SXY * PPtx
                    PPty = PPtx * PPtx * d.SYY - d.DetXY * d.t2
                    cov = S * S - 4 * d.SXX * PPty
                    If cov >= 0 Then
                        cov = System.Math.Sqrt(cov)
                        ' The Y range solves SXX*u^2 + S*u + PPty = 0 for u = Y - mean(2). A
                        ' negative discriminant means no real Y exists for this X0, and DW_Y keeps
                        ' the -1.7E+308 marker.
                        YLower = (-S - cov) / (d.SXX + d.SXX) + d.mean(2)
                        YUpper = (-S + cov) / (d.SXX + d.SXX) + d.mean(2)
                        ' Both roots share the divisor 2*SXX, so a negative SXX reverses their
                        ' order. The swap keeps Lower <= Upper.
                        If YLower > YUpper Then
                            MathHelper.Swap(YUpper, YLower)
                        End If

                        e.DW_Y.Lower = YLower
                        e.DW_Y.Upper = YUpper
                    End If
                End If
            Case 0
                e.CooksD = -1.7E+308
                e.stRR = -1.7E+308
                e.DFBETAS(0) = -1.7E+308
                e.DFBETAS(1) = -1.7E+308
                e.DFFITS = -1.7E+308
                e.PredY = -1.7E+308
                e.CLIP.Lower = -1.7E+308
                e.CLIP.Upper = -1.7E+308
                e.CLIP.StdError = -1.7E+308
                e.CLIND.Lower = -1.7E+308
                e.CLIND.Upper = -1.7E+308
                e.CLIND.StdError = -1.7E+308
                e.BAND.Lower = -1.7E+308
                e.BAND.Upper = -1.7E+308
                e.BAND.StdError = -1.7E+308
                e.PMSE = -1.7E+308
                e.PRESID = -1.7E+308
                e.Resid = -1.7E+308
                e.RStudent = -1.7E+308
                e.STDresid = -1.7E+308
                e.PredX = -1.7E+308
                e.INDINT.Lower = -1.7E+308
                e.INDINT.Upper = -1.7E+308
                e.INDINT.StdError = -1.7E+308
                e.INDPRD.Lower = -1.7E+308
                e.INDPRD.Upper = -1.7E+308
                e.INDPRD.StdError = -1.7E+308
        End Select
        ' ResidFlag of 9 or 0 indicates that the X limits in INDINT should be calculated.

        If d.ResidFlag = 9 Or d.ResidFlag = 0 Then
            If e.Y0 <> -1.7E+308 And d.Beta(1) <> 0 Then
                e.PredX = (e.Y0 - d.Beta(0)) / d.Beta(1)
                If d.NoInt = 0 Then
                    ' With an intercept, this subtracts XX(0,1)^2/XX(0,0) from XX(1,1). Without
                    ' one, XX(1,1) is used as is.
                    covYY = d.XX(1, 1) - d.XX(0, 1) * d.XX(0, 1) / d.XX(0, 0)
                Else
                    covYY = (d.XX(1, 1))
                End If
                ' Abs keeps Sqrt from returning NaN if MSE is slightly negative.
                temp = System.Math.Sqrt(System.Math.Abs(d.MSE))
                TVAL = d.TCrit / d.Beta(1) * temp
                ' TVAL2 is g = (TCrit*s/Beta(1))^2 / covYY. The limits are (PredX - g*mean(1) +/-
                ' TVAL*sqrt((1-g)/N + (PredX-mean(1))^2/covYY)) / (1-g). When g >= 1 the
                ' denominator is zero or negative, and the swap below only reorders the two
                ' values.
                TVAL2 = TVAL * TVAL / covYY
                PROD = e.PredX - TVAL2 * d.mean(1)
                SUM = (1 - TVAL2) / d.N + System.Math.Pow(e.PredX - d.mean(1), 2) / covYY
                SUM = TVAL * System.Math.Sqrt(System.Math.Abs(SUM))
                e.INDINT.Lower = (PROD - SUM) / (1 - TVAL2)
                e.INDINT.Upper = (PROD + SUM) / (1 - TVAL2)
                If e.INDINT.Lower > e.INDINT.Upper Then
                    MathHelper.Swap(e.INDINT.Lower, e.INDINT.Upper)
                End If
            End If
        End If
        If d.ResidFlag = 10 Or d.ResidFlag = 0 Then
            If e.Y0 <> -1.7E+308 And d.Beta(1) <> 0 Then
                e.PredX = (e.Y0 - d.Beta(0)) / d.Beta(1)
                If d.NoInt = 0 Then
                    covYY = d.XX(1, 1) - d.XX(0, 1) * d.XX(0, 1) / d.XX(0, 0)
                Else
                    covYY = (d.XX(1, 1))
                End If
                temp = System.Math.Sqrt(System.Math.Abs(d.MSE))
                TVAL = d.TCrit / d.Beta(1) * temp
                TVAL2 = TVAL * TVAL / covYY
                PROD = e.PredX - TVAL2 * d.mean(1)
                ' The prediction limits scale the (1-g) term by (N+1)/N instead of 1/N. For
                ' example, with N = 10 it is 1.1*(1-g) rather than 0.1*(1-g).
                SUM = (1 - TVAL2) / d.N * (d.N + 1) + System.Math.Pow(e.PredX - d.mean(1), 2) / covYY
                SUM = TVAL * System.Math.Sqrt(System.Math.Abs(SUM))
                e.INDPRD.Lower = (PROD - SUM) / (1 - TVAL2)
                e.INDPRD.Upper = (PROD + SUM) / (1 - TVAL2)
                If e.INDPRD.Lower > e.INDPRD.Upper Then
                    MathHelper.Swap(e.INDPRD.Lower, e.INDPRD.Upper)
                End If
            End If
        End If

        ' Flags 9 and 10 need only the inverse X limits, so the fit at X0 is skipped for them.
        If e.X0 <> -1.7E+308 And d.ResidFlag <> 9 And d.ResidFlag <> 10 Then

            ' Regression estimates and intervals at X0
            e.PredBXY = d.Beta(0) + d.Beta(1) * (e.X0)
            e.PredBYX = d.BXY(0) + (d.BXY(1) * (e.X0))
            If d.BYX(0) <> -1.7E+308 And d.BYX(1) <> -1.7E+308 Then
                ' BYXY0 stays marked missing when either BYX coefficient is missing.
                e.BYXY0 = d.BYX(0) + (d.BYX(1) * (e.X0))
            Else
                e.BYXY0 = -1.7E+308
            End If

            If d.NoInt = 0 Then
                ' Leverage h = XXI(0,0) + 2*X0*XXI(0,1) + X0^2*XXI(1,1). For example, XXI(0,0) =
                ' 0.5, XXI(0,1) = -0.1, XXI(1,1) = 0.02 and X0 = 3 give 0.5 - 0.6 + 0.18 = 0.08.
                e.PredY = d.XXI(0, 0) + 2.0# * (e.X0) * d.XXI(0, 1) + (e.X0) * (e.X0) * d.XXI(1, 1)
                ' TraceXXI keeps the unweighted leverage for the interval widths. PredY is scaled
                ' by WMult below for the diagnostics.
                TraceXXI = e.PredY
            Else
                e.PredY = (e.X0) * (e.X0) * d.XXI(1, 1)
                TraceXXI = e.PredY
            End If

            If e.WMult > 0 Then
                e.PredY = e.PredY * e.WMult
            End If
            ' MaxHat is tracked only when HMinMax is 0.
            If d.HMinMax = 0 Then
                ' Update MaxHat (maximum diagonal element in hat matrix)

                temp = System.Math.Abs(e.PredY)
                ModelFitter.UpdateMinMax(temp, d.MaxHat)
            End If
            ' TraceQXX is 1 - h. The divisions that follow are guarded against it being zero.
            TraceQXX = 1 - e.PredY
            If d.ResidFlag = 0 Or d.ResidFlag = 1 Then
                e.CLIND.StdError = System.Math.Sqrt(System.Math.Abs(d.MSE * TraceXXI))
                e.CLIND.Upper = e.PredBXY + (d.TCrit * e.CLIND.StdError)
                e.CLIND.Lower = e.PredBXY - (d.TCrit * e.CLIND.StdError)
            End If

            If d.ResidFlag = 0 Or d.ResidFlag = 2 Then
                ' Prediction intervals add 1 to the leverage to include the variance of a new
                ' observation.
                e.CLIP.StdError = System.Math.Sqrt(System.Math.Abs(d.MSE * (TraceXXI + 1)))
                e.CLIP.Upper = e.PredBXY + (d.TCrit * e.CLIP.StdError)
                e.CLIP.Lower = e.PredBXY - (d.TCrit * e.CLIP.StdError)
            End If

            If d.ResidFlag = 0 Or d.ResidFlag = 11 Then
                e.BAND.StdError = System.Math.Sqrt(System.Math.Abs(d.MSE * TraceXXI))
                ' The band uses Fcrit where the confidence interval uses TCrit, over the same
                ' standard error.
                e.BAND.Upper = e.PredBXY + (d.Fcrit * e.BAND.StdError)
                e.BAND.Lower = e.PredBXY - (d.Fcrit * e.BAND.StdError)
            End If

            ' Flags 1, 2 and 11 want only their interval, so no residuals are computed for them.
            If d.ResidFlag = 1 Or d.ResidFlag = 2 Or d.ResidFlag = 11 Then
                Exit Sub
            End If

            ' Regression residuals and Diagnostics
            ' Save the residuals in Resid.
            If e.Y0 <> -1.7E+308 Then

                e.Resid = e.Y0 - e.PredBXY
                temp = System.Math.Abs(e.Resid)
                ModelFitter.UpdateMinMax(temp, d.MaxResid)

                If d.NP >= ReportSettings.Tolerance Then
                    If TraceQXX <> 0 Then

                        ' This is the deleted (PRESS) residual Resid/(1-h).
                        e.PRESID = e.Resid / TraceQXX
                        ' Standardized residuals

                        If d.MSE > ReportSettings.Tolerance Then
                            e.STDresid = e.Resid / System.Math.Sqrt(System.Math.Abs(TraceQXX * d.MSE))
                            temp = System.Math.Abs(e.STDresid)
                            ModelFitter.UpdateMinMax(temp, d.MaxStdResid)
                        End If
                        ' Calculate PMSE, the noniterative jackknife estimate
                        '               of variance
                        If e.WMult > 0 Then
                            If (d.NP1 > 0) Then
                                ' This is the variance with this point removed: (NP*MSE -
                                ' WMult*Resid^2/(1-h)) / NP1. If NP1 is not positive, PMSE is 0,
                                ' and the RStudent block below is then skipped.
                                e.PMSE = (d.NP * d.MSE - e.WMult * System.Math.Pow(e.Resid, 2) / TraceQXX) / d.NP1
                            Else
                                e.PMSE = 0
                            End If
                        End If
                        ' Calculate RStudent and DFFITS

                        If d.ResidFlag = 3 Then
                            Exit Sub
                        End If

                        If e.PMSE > ReportSettings.Tolerance Then
                            ' RStudent divides by PMSE rather than MSE, so the point's own
                            ' residual does not inflate its scale. DFFITS = RStudent *
                            ' sqrt(h/(1-h)).
                            e.RStudent = e.Resid / System.Math.Sqrt(System.Math.Abs(e.PMSE * TraceQXX))
                            temp = System.Math.Abs(e.RStudent)
                            ModelFitter.UpdateMinMax(temp, d.MaxRstudent)
                            e.DFFITS = e.RStudent * System.Math.Sqrt(System.Math.Abs(e.PredY / TraceQXX))
                            temp = System.Math.Abs(e.DFFITS)
                            ModelFitter.UpdateMinMax(temp, d.MaxDffits)
                            If d.MSE > ReportSettings.Tolerance Then
                                ' This computes (PMSE/MSE)^P / (1-h).
                                e.stRR = System.Math.Pow(e.PMSE / d.MSE, (d.P)) / TraceQXX
                            End If
                            ' Calculate Cook's D
                            If TraceQXX > 0 And d.MSE > 0 Then
                                ' Cook's D = WMult/(P*MSE) * h * (Resid/(1-h))^2.
                                e.CooksD = e.WMult / d.P / d.MSE * e.PredY * System.Math.Pow(e.Resid / TraceQXX, 2)
                                temp = System.Math.Abs(e.CooksD)
                                ModelFitter.UpdateMinMax(temp, d.MaxCooksD)
                            End If
                            ' Calculate the DFBETAS, the studentized perturbations of the regression
                            ' coefficients

                            If d.ResidFlag = 5 Or d.ResidFlag = 0 Then

                                ' Chat holds XX with this point's weighted contribution removed,
                                ' and column 2 holds the Y cross-products. CD is the 2x2 inverse
                                ' of its leading block.
                                ReDim Chat(2, 2), CD(1, 1)
                                ' Remove the effects of observation (X0, Y0) from XX.
                                PP = e.WMult * e.X0
                                Chat(1, 1) = d.XX(1, 1) - (PP * e.X0)
                                Chat(1, 2) = d.XX(1, 2) - (PP * e.Y0)

                                If d.NoInt = 0 Then
                                    Chat(0, 0) = d.XX(0, 0) - e.WMult
                                    Chat(0, 1) = d.XX(0, 1) - PP
                                    Chat(0, 2) = d.XX(0, 2) - (e.WMult * e.Y0)

                                    Chat(1, 0) = Chat(0, 1)
                                    Chat(2, 0) = Chat(0, 2)
                                    temp = Chat(0, 0) * Chat(1, 1) - Chat(0, 1) * Chat(1, 0)
                                    ' If the reduced determinant is not above Tolerance, RESQ0 and
                                    ' CONSTSQ keep their initial value of zero.
                                    If temp > ReportSettings.Tolerance Then

                                        CD(0, 0) = Chat(1, 1) / temp
                                        CD(1, 1) = Chat(0, 0) / temp
                                        CD(0, 1) = -Chat(0, 1) / temp
                                        CD(1, 0) = CD(0, 1)
                                        ' RESQ0 and CONSTSQ are the intercept and slope refitted
                                        ' without this point.
                                        RESQ0 = CD(0, 0) * Chat(0, 2) + CD(0, 1) * Chat(1, 2)
                                        CONSTSQ = CD(0, 1) * Chat(0, 2) + CD(1, 1) * Chat(1, 2)
                                    End If
                                Else
                                    temp = Chat(1, 1)
                                    If temp > ReportSettings.Tolerance Then
                                        CD(1, 1) = 1 / temp
                                        ' Without an intercept, only the slope is refitted, and
                                        ' the intercept change is taken as zero.
                                        RESQ0 = 0
                                        CONSTSQ = CD(1, 1) * Chat(1, 2)
                                    End If
                                End If
                                ' Calculate DFBETAS_0, the studentized perturbation of the constant
                                If d.NoInt = 0 Then
                                    ' DFBETAS(0) exists only with an intercept and is not tracked
                                    ' in any maximum. Only DFBETAS(1) updates MaxDFBeta.
                                    DFBetaSE = System.Math.Sqrt(System.Math.Abs(e.PMSE * d.XXI(0, 0)))
                                    If DFBetaSE > ReportSettings.Tolerance Then
                                        e.DFBETAS(0) = (d.Beta(0) - RESQ0) / DFBetaSE
                                    End If
                                End If
                                ' Calculate DFBETAS_1, the studentized perturbation of the X1
                                ' coefficient

                                DFBetaSE = System.Math.Sqrt(System.Math.Abs(e.PMSE * d.XXI(1, 1)))
                                If DFBetaSE > ReportSettings.Tolerance Then
                                    e.DFBETAS(1) = (d.Beta(1) - CONSTSQ) / DFBetaSE
                                    temp = System.Math.Abs(e.DFBETAS(1))
                                    ModelFitter.UpdateMinMax(temp, d.MaxDFBeta)
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub


End Module
End Namespace
