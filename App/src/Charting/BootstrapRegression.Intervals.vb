' Fills one DemingModel.EllipseBounds record with fitted values, interval limits and case
' diagnostics for a single point (X0, Y0), using fitted quantities already held in a
' DemingModel.LinRegType: coefficients, the cross-product matrix XX and its inverse XXI, MSE and
' critical values. linReg.ResidFlag chooses the work. The Select first resets the outputs that
' flag will produce to the missing marker -1.7E+308. Later blocks then compute inverse-prediction
' X limits (flags 9, 10 and 0), intervals at X0, and residual diagnostics when Y0 is present.
' Outputs outside the chosen flag's list keep whatever the caller left in bounds. The absolute
' value of each diagnostic is passed to ModelFitter.UpdateMinMax together with a Max* field of
' linReg, so repeated calls, one per point, feed those running fields.
Imports System.math

Namespace Charting
Partial Module BootstrapRegression



    ''' <summary>
    ''' This computes, for one point (X0, Y0), the outputs selected by linReg.ResidFlag. The value
    ''' -1.7E+308 marks a missing input or an output not computed. The Max* fields of linReg are updated
    ''' in place.
    ''' </summary>
    Public Sub ComputeIntervals(ByRef linReg As DemingModel.LinRegType, ByRef bounds As DemingModel.EllipseBounds)

        ' S holds the linear coefficient of the quadratic that is solved for the flag 12 Y limits.
        Dim S As Double


        ' cov is reused: first as the discriminant of that quadratic, then as its square root.
        ' TraceXXI becomes the unweighted leverage of X0 and TraceQXX becomes 1 minus the weighted
        ' leverage.
        Dim cov As Double, PPtx As Double, TraceQXX As Double, PPty As Double
        Dim YLower As Double, YUpper As Double


        ' Chat is XX with the current point's terms removed, with row and column 2 carrying the Y
        ' sums. CD is the inverse of its 2x2 X block. Both are sized only for DFBETAS.
        Dim Chat(,) As Double

        Dim CD(,) As Double


        Dim DFBetaSE As Double
        Dim covYY As Double, temp As Double, TVAL As Double, TVAL2 As Double
        Dim PROD As Double, SUM As Double, TraceXXI As Double, PP As Double
        Dim RESQ0 As Double, CONSTSQ As Double


        'Set the flags for whether to calculate the regression estimates, standard
        'errors, and residuals. Only the necessary quantites will be computed, to
        'minimize computational time.

        If linReg.ResidFlag = -1 Then Exit Sub
        ' PredY, the leverage of X0, is cleared for every flag except -1, so a leverage from an
        ' earlier call never survives into this one.
        bounds.PredY = -1.7E+308
        ' Each case clears only the outputs that flag will fill. Flag 0 clears nearly everything
        ' because it requests nearly everything.
        Select Case linReg.ResidFlag
            Case 1
                bounds.PredBXY = -1.7E+308
                bounds.CLIND.Lower = -1.7E+308
                bounds.CLIND.Upper = -1.7E+308
                bounds.CLIND.StdError = -1.7E+308

            Case 2
                bounds.PredBXY = -1.7E+308
                bounds.CLIP.Lower = -1.7E+308
                bounds.CLIP.Upper = -1.7E+308
                bounds.CLIP.StdError = -1.7E+308
            Case 3
                bounds.PredBXY = -1.7E+308
                bounds.Resid = -1.7E+308
                bounds.PMSE = -1.7E+308
                bounds.STDresid = -1.7E+308
            Case 4
                bounds.Resid = -1.7E+308
                bounds.RStudent = -1.7E+308
                bounds.PredY = -1.7E+308
                bounds.CooksD = -1.7E+308
                bounds.DFFITS = -1.7E+308
                bounds.stRR = -1.7E+308
                bounds.PMSE = -1.7E+308
            Case 5
                bounds.STDresid = -1.7E+308
                bounds.RStudent = -1.7E+308
                bounds.PredY = -1.7E+308
                bounds.CooksD = -1.7E+308
                bounds.DFFITS = -1.7E+308
                bounds.stRR = -1.7E+308
                bounds.DFBETAS(0) = -1.7E+308
                bounds.DFBETAS(1) = -1.7E+308
            Case 9
                bounds.PredX = -1.7E+308
                bounds.INDINT.Lower = -1.7E+308
                bounds.INDINT.Upper = -1.7E+308
                bounds.INDINT.StdError = -1.7E+308

            Case 10
                bounds.PredX = -1.7E+308
                bounds.INDPRD.Lower = -1.7E+308
                bounds.INDPRD.Upper = -1.7E+308
                bounds.INDPRD.StdError = -1.7E+308
            Case 11
                bounds.PredBXY = -1.7E+308
                bounds.BAND.Lower = -1.7E+308
                bounds.BAND.Upper = -1.7E+308
                bounds.BAND.StdError = -1.7E+308
            Case 12
                bounds.DW_Y.Lower = -1.7E+308
                bounds.DW_Y.Upper = -1.7E+308
                ' Flag 12 computes its Y limits here and is not excluded from the X0 block below,
                ' so fitted values and residual diagnostics are also produced for it when X0 and
                ' Y0 are present.
                If bounds.X0 <> -1.7E+308 And linReg.N > 2 Then

                    ' This solves SXX*d^2 + S*d + PPty = 0 for d = Y - mean(2), where PPtx is X0's
                    ' distance from mean(1). The two roots, shifted back by mean(2), become the Y
                    ' limits at X0.
                    PPtx = bounds.X0 - linReg.mean(1)
                    S = -2 * linReg.SXY * PPtx
                    PPty = PPtx * PPtx * linReg.SYY - linReg.DetXY * linReg.t2
                    ' Example: SXX=1, SXY=0 and PPty=-4 give S=0 and cov=16, so the roots are ±2
                    ' and the limits are mean(2)-2 and mean(2)+2. A negative discriminant has no
                    ' real root, and both limits then stay at the marker.
                    cov = S * S - 4 * linReg.SXX * PPty
                    If cov >= 0 Then
                        cov = System.Math.Sqrt(cov)
                        YLower = (-S - cov) / (linReg.SXX + linReg.SXX) + linReg.mean(2)
                        YUpper = (-S + cov) / (linReg.SXX + linReg.SXX) + linReg.mean(2)
                        ' The root order depends on the sign of SXX, and the swap keeps Lower <=
                        ' Upper.
                        If YLower > YUpper Then
                            MathHelper.Swap(YUpper, YLower)
                        End If

                        bounds.DW_Y.Lower = YLower
                        bounds.DW_Y.Upper = YUpper
                    End If
                End If
            Case 0
                bounds.CooksD = -1.7E+308
                bounds.stRR = -1.7E+308
                bounds.DFBETAS(0) = -1.7E+308
                bounds.DFBETAS(1) = -1.7E+308
                bounds.DFFITS = -1.7E+308
                bounds.PredY = -1.7E+308
                bounds.CLIP.Lower = -1.7E+308
                bounds.CLIP.Upper = -1.7E+308
                bounds.CLIP.StdError = -1.7E+308
                bounds.CLIND.Lower = -1.7E+308
                bounds.CLIND.Upper = -1.7E+308
                bounds.CLIND.StdError = -1.7E+308
                bounds.BAND.Lower = -1.7E+308
                bounds.BAND.Upper = -1.7E+308
                bounds.BAND.StdError = -1.7E+308
                bounds.PMSE = -1.7E+308
                bounds.PRESID = -1.7E+308
                bounds.Resid = -1.7E+308
                bounds.RStudent = -1.7E+308
                bounds.STDresid = -1.7E+308
                bounds.PredX = -1.7E+308
                bounds.INDINT.Lower = -1.7E+308
                bounds.INDINT.Upper = -1.7E+308
                bounds.INDINT.StdError = -1.7E+308
                bounds.INDPRD.Lower = -1.7E+308
                bounds.INDPRD.Upper = -1.7E+308
                bounds.INDPRD.StdError = -1.7E+308
        End Select
        ' ResidFlag of 9 or 0 indicates that the X limits in INDINT should be calculated.

        If linReg.ResidFlag = 9 Or linReg.ResidFlag = 0 Then
            ' Inverse prediction needs an observed Y0 and a nonzero slope because PredX divides by
            ' Beta(1). Otherwise the X limits stay missing.
            If bounds.Y0 <> -1.7E+308 And linReg.Beta(1) <> 0 Then
                ' Example: Beta(0)=1, Beta(1)=2 and Y0=5 give PredX=2.
                bounds.PredX = (bounds.Y0 - linReg.Beta(0)) / linReg.Beta(1)
                If linReg.NoInt = 0 Then
                    ' With an intercept, XX(1,1) is corrected by XX(0,1)^2/XX(0,0). Without one,
                    ' the raw XX(1,1) is used.
                    covYY = linReg.XX(1, 1) - linReg.XX(0, 1) * linReg.XX(0, 1) / linReg.XX(0, 0)
                Else
                    covYY = (linReg.XX(1, 1))
                End If
                temp = System.Math.Sqrt(System.Math.Abs(linReg.MSE))
                ' TVAL is TCrit times root MSE divided by the slope. TVAL2 = TVAL^2/covYY, and the
                ' limits are (PROD ± SUM)/(1 - TVAL2), so a TVAL2 near 1 makes them very wide.
                TVAL = linReg.TCrit / linReg.Beta(1) * temp
                TVAL2 = TVAL * TVAL / covYY
                ' Example: with PredX=2, mean(1)=3 and TVAL2=0.1, PROD = 2 - 0.3 = 1.7. The limits
                ' are then centred on 1.7/0.9 ≈ 1.89, pulled from PredX toward mean(1).
                PROD = bounds.PredX - TVAL2 * linReg.mean(1)
                SUM = (1 - TVAL2) / linReg.N + System.Math.Pow(bounds.PredX - linReg.mean(1), 2) / covYY
                SUM = TVAL * System.Math.Sqrt(System.Math.Abs(SUM))
                bounds.INDINT.Lower = (PROD - SUM) / (1 - TVAL2)
                bounds.INDINT.Upper = (PROD + SUM) / (1 - TVAL2)
                ' When TVAL2 exceeds 1 the divisor is negative and the limits come out reversed;
                ' the swap restores Lower <= Upper.
                If bounds.INDINT.Lower > bounds.INDINT.Upper Then
                    MathHelper.Swap(bounds.INDINT.Lower, bounds.INDINT.Upper)
                End If
            End If
        End If
        ' This uses the same formula as INDINT, but for a new observation. With flag 0 both blocks
        ' run, and PredX is recomputed to the same value.
        If linReg.ResidFlag = 10 Or linReg.ResidFlag = 0 Then
            If bounds.Y0 <> -1.7E+308 And linReg.Beta(1) <> 0 Then
                bounds.PredX = (bounds.Y0 - linReg.Beta(0)) / linReg.Beta(1)
                If linReg.NoInt = 0 Then
                    covYY = linReg.XX(1, 1) - linReg.XX(0, 1) * linReg.XX(0, 1) / linReg.XX(0, 0)
                Else
                    covYY = (linReg.XX(1, 1))
                End If
                temp = System.Math.Sqrt(System.Math.Abs(linReg.MSE))
                TVAL = linReg.TCrit / linReg.Beta(1) * temp
                TVAL2 = TVAL * TVAL / covYY
                PROD = bounds.PredX - TVAL2 * linReg.mean(1)
                ' The only change from INDINT is that (1 - TVAL2)/N becomes (1 - TVAL2)(N+1)/N,
                ' which adds the scatter of a single new Y. With N=10 the factor grows from 0.1(1
                ' - TVAL2) to 1.1(1 - TVAL2).
                SUM = (1 - TVAL2) / linReg.N * (linReg.N + 1) + System.Math.Pow(bounds.PredX - linReg.mean(1), 2) / covYY
                SUM = TVAL * System.Math.Sqrt(System.Math.Abs(SUM))
                bounds.INDPRD.Lower = (PROD - SUM) / (1 - TVAL2)
                bounds.INDPRD.Upper = (PROD + SUM) / (1 - TVAL2)
                If bounds.INDPRD.Lower > bounds.INDPRD.Upper Then
                    MathHelper.Swap(bounds.INDPRD.Lower, bounds.INDPRD.Upper)
                End If
            End If
        End If

        ' Work at X0 needs a present X0 and is skipped for flags 9 and 10, which only ask for X
        ' limits.
        If bounds.X0 <> -1.7E+308 And linReg.ResidFlag <> 9 And linReg.ResidFlag <> 10 Then

            ' Regression estimates and intervals at X0
            bounds.PredBXY = linReg.Beta(0) + linReg.Beta(1) * (bounds.X0)
            ' PredBYX and BYXY0 evaluate the lines held in linReg.BXY and linReg.BYX at X0. BYXY0
            ' is missing if either BYX coefficient carries the marker.
            bounds.PredBYX = linReg.BXY(0) + (linReg.BXY(1) * (bounds.X0))
            If linReg.BYX(0) <> -1.7E+308 And linReg.BYX(1) <> -1.7E+308 Then
                bounds.BYXY0 = linReg.BYX(0) + (linReg.BYX(1) * (bounds.X0))
            Else
                bounds.BYXY0 = -1.7E+308
            End If

            If linReg.NoInt = 0 Then
                ' PredY is the quadratic form [1, X0] XXI [1, X0]'. Example: XXI(0,0)=0.5,
                ' XXI(0,1)=-0.1, XXI(1,1)=0.05 and X0=2 give 0.5 - 0.4 + 0.2 = 0.3. Without an
                ' intercept only the X0^2 term remains.
                bounds.PredY = linReg.XXI(0, 0) + 2.0# * (bounds.X0) * linReg.XXI(0, 1) + (bounds.X0) * (bounds.X0) * linReg.XXI(1, 1)
                ' TraceXXI keeps the unweighted value for the interval standard errors, before
                ' PredY is scaled by the point's weight.
                TraceXXI = bounds.PredY
            Else
                bounds.PredY = (bounds.X0) * (bounds.X0) * linReg.XXI(1, 1)
                TraceXXI = bounds.PredY
            End If

            ' A positive WMult makes PredY the weighted leverage; zero or a negative value leaves
            ' it unweighted.
            If bounds.WMult > 0 Then
                bounds.PredY = bounds.PredY * bounds.WMult
            End If
            ' MaxHat is fed only when HMinMax is 0.
            If linReg.HMinMax = 0 Then
                ' Update MaxHat (maximum diagonal element in hat matrix)

                temp = System.Math.Abs(bounds.PredY)
                ModelFitter.UpdateMinMax(temp, linReg.MaxHat)
            End If
            ' TraceQXX is the divisor in PRESID, the studentized residuals, DFFITS, stRR and
            ' Cook's D. For the example leverage of 0.3 it is 0.7.
            TraceQXX = 1 - bounds.PredY
            If linReg.ResidFlag = 0 Or linReg.ResidFlag = 1 Then
                ' The mean-response interval uses SE = sqrt(MSE*TraceXXI) and limits PredBXY ±
                ' TCrit*SE. Abs keeps Sqrt from returning NaN on a negative product.
                bounds.CLIND.StdError = System.Math.Sqrt(System.Math.Abs(linReg.MSE * TraceXXI))
                bounds.CLIND.Upper = bounds.PredBXY + (linReg.TCrit * bounds.CLIND.StdError)
                bounds.CLIND.Lower = bounds.PredBXY - (linReg.TCrit * bounds.CLIND.StdError)
            End If

            If linReg.ResidFlag = 0 Or linReg.ResidFlag = 2 Then
                ' The added 1 contributes the variance of a single new observation, so for
                ' positive MSE and leverage CLIP is wider than CLIND.
                bounds.CLIP.StdError = System.Math.Sqrt(System.Math.Abs(linReg.MSE * (TraceXXI + 1)))
                bounds.CLIP.Upper = bounds.PredBXY + (linReg.TCrit * bounds.CLIP.StdError)
                bounds.CLIP.Lower = bounds.PredBXY - (linReg.TCrit * bounds.CLIP.StdError)
            End If

            If linReg.ResidFlag = 0 Or linReg.ResidFlag = 11 Then
                bounds.BAND.StdError = System.Math.Sqrt(System.Math.Abs(linReg.MSE * TraceXXI))
                ' BAND uses the same standard error as CLIND, with Fcrit in place of TCrit.
                bounds.BAND.Upper = bounds.PredBXY + (linReg.Fcrit * bounds.BAND.StdError)
                bounds.BAND.Lower = bounds.PredBXY - (linReg.Fcrit * bounds.BAND.StdError)
            End If

            ' Flags 1, 2 and 11 want only their interval, so the residual work stops here for
            ' them.
            If linReg.ResidFlag = 1 Or linReg.ResidFlag = 2 Or linReg.ResidFlag = 11 Then
                Exit Sub
            End If

            ' Regression residuals and Diagnostics
            ' Save the residuals in Resid.
            If bounds.Y0 <> -1.7E+308 Then

                ' Residual diagnostics need an observed Y0, and Resid is observed minus fitted.
                bounds.Resid = bounds.Y0 - bounds.PredBXY
                temp = System.Math.Abs(bounds.Resid)
                ModelFitter.UpdateMinMax(temp, linReg.MaxResid)

                ' PRESID and every later ratio divide by TraceQXX, hence the nonzero check.
                If linReg.NP >= ReportSettings.Tolerance Then
                    If TraceQXX <> 0 Then

                        ' PRESID is Resid/(1 - leverage). Example: Resid 1 with TraceQXX 0.7 gives
                        ' about 1.43.
                        bounds.PRESID = bounds.Resid / TraceQXX
                        ' Standardized residuals

                        If linReg.MSE > ReportSettings.Tolerance Then
                            ' The internally studentized residual is Resid/sqrt(MSE*(1 - h)),
                            ' computed only when MSE exceeds the tolerance.
                            bounds.STDresid = bounds.Resid / System.Math.Sqrt(System.Math.Abs(TraceQXX * linReg.MSE))
                            temp = System.Math.Abs(bounds.STDresid)
                            ModelFitter.UpdateMinMax(temp, linReg.MaxStdResid)
                        End If
                        ' Calculate PMSE, the noniterative jackknife estimate
                        '               of variance
                        If bounds.WMult > 0 Then
                            If (linReg.NP1 > 0) Then
                                ' The point's weighted squared deleted residual is removed from
                                ' NP*MSE, and the rest is divided by NP1. Example: NP=8, MSE=2,
                                ' WMult=1, Resid=1, TraceQXX=0.5 and NP1=7 give (16 - 2)/7 = 2. If
                                ' WMult is not positive, PMSE is not assigned here.
                                bounds.PMSE = (linReg.NP * linReg.MSE - bounds.WMult * System.Math.Pow(bounds.Resid, 2) / TraceQXX) / linReg.NP1
                            Else
                                bounds.PMSE = 0
                            End If
                        End If
                        ' Calculate RStudent and DFFITS

                        If linReg.ResidFlag = 3 Then
                            ' Flag 3 stops after PMSE.
                            Exit Sub
                        End If

                        If bounds.PMSE > ReportSettings.Tolerance Then
                            ' RStudent scales by PMSE instead of MSE. This and every later step
                            ' need PMSE above the tolerance.
                            bounds.RStudent = bounds.Resid / System.Math.Sqrt(System.Math.Abs(bounds.PMSE * TraceQXX))
                            temp = System.Math.Abs(bounds.RStudent)
                            ModelFitter.UpdateMinMax(temp, linReg.MaxRstudent)
                            ' DFFITS = RStudent * sqrt(h/(1 - h)).
                            bounds.DFFITS = bounds.RStudent * System.Math.Sqrt(System.Math.Abs(bounds.PredY / TraceQXX))
                            temp = System.Math.Abs(bounds.DFFITS)
                            ModelFitter.UpdateMinMax(temp, linReg.MaxDffits)
                            If linReg.MSE > ReportSettings.Tolerance Then
                                ' stRR = (PMSE/MSE)^P/(1 - h), which has the covariance-ratio
                                ' form.
                                bounds.stRR = System.Math.Pow(bounds.PMSE / linReg.MSE, (linReg.P)) / TraceQXX
                            End If
                            ' Calculate Cook's D
                            If TraceQXX > 0 And linReg.MSE > 0 Then
                                ' Cook's D is WMult*h*(Resid/(1 - h))^2/(P*MSE). Example: WMult 1,
                                ' h 0.3, Resid 1, P 2 and MSE 2 give 0.3*2.04/4 ≈ 0.153.
                                bounds.CooksD = bounds.WMult / linReg.P / linReg.MSE * bounds.PredY * System.Math.Pow(bounds.Resid / TraceQXX, 2)
                                temp = System.Math.Abs(bounds.CooksD)
                                ModelFitter.UpdateMinMax(temp, linReg.MaxCooksD)
                            End If
                            ' Calculate the DFBETAS, the studentized perturbations of the regression
                            ' coefficients

                            If linReg.ResidFlag = 5 Or linReg.ResidFlag = 0 Then

                                ' ReDim gives fresh zeroed arrays on each call. Subtracting WMult
                                ' times this point's terms leaves the cross products of the other
                                ' points, from which the refit coefficients are solved.
                                ReDim Chat(2, 2), CD(1, 1)
                                ' Remove the effects of observation (X0, Y0) from XX.
                                PP = bounds.WMult * bounds.X0
                                Chat(1, 1) = linReg.XX(1, 1) - (PP * bounds.X0)
                                Chat(1, 2) = linReg.XX(1, 2) - (PP * bounds.Y0)

                                If linReg.NoInt = 0 Then
                                    Chat(0, 0) = linReg.XX(0, 0) - bounds.WMult
                                    Chat(0, 1) = linReg.XX(0, 1) - PP
                                    Chat(0, 2) = linReg.XX(0, 2) - (bounds.WMult * bounds.Y0)

                                    Chat(1, 0) = Chat(0, 1)
                                    Chat(2, 0) = Chat(0, 2)
                                    ' temp is the determinant of the 2x2 X block. The explicit
                                    ' inverse is used only above the tolerance; otherwise RESQ0
                                    ' and CONSTSQ keep their initial 0.
                                    temp = Chat(0, 0) * Chat(1, 1) - Chat(0, 1) * Chat(1, 0)
                                    If temp > ReportSettings.Tolerance Then

                                        CD(0, 0) = Chat(1, 1) / temp
                                        CD(1, 1) = Chat(0, 0) / temp
                                        CD(0, 1) = -Chat(0, 1) / temp
                                        CD(1, 0) = CD(0, 1)
                                        ' RESQ0 and CONSTSQ are the intercept and slope refitted
                                        ' without the point, found as the inverse times the Y
                                        ' column.
                                        RESQ0 = CD(0, 0) * Chat(0, 2) + CD(0, 1) * Chat(1, 2)
                                        CONSTSQ = CD(0, 1) * Chat(0, 2) + CD(1, 1) * Chat(1, 2)
                                    End If
                                Else
                                    ' Without an intercept the refit slope is the single ratio
                                    ' Chat(1,2)/Chat(1,1), and the intercept is 0.
                                    temp = Chat(1, 1)
                                    If temp > ReportSettings.Tolerance Then
                                        CD(1, 1) = 1 / temp
                                        RESQ0 = 0
                                        CONSTSQ = CD(1, 1) * Chat(1, 2)
                                    End If
                                End If
                                ' Calculate DFBETAS_0, the studentized perturbation of the constant
                                If linReg.NoInt = 0 Then
                                    ' Each DFBETAS divides the coefficient change by sqrt(PMSE *
                                    ' XXI(j,j)). The intercept term exists only when the model has
                                    ' an intercept.
                                    DFBetaSE = System.Math.Sqrt(System.Math.Abs(bounds.PMSE * linReg.XXI(0, 0)))
                                    If DFBetaSE > ReportSettings.Tolerance Then
                                        bounds.DFBETAS(0) = (linReg.Beta(0) - RESQ0) / DFBetaSE
                                    End If
                                End If
                                ' Calculate DFBETAS_1, the studentized perturbation of the X1
                                ' coefficient

                                DFBetaSE = System.Math.Sqrt(System.Math.Abs(bounds.PMSE * linReg.XXI(1, 1)))
                                If DFBetaSE > ReportSettings.Tolerance Then
                                    ' Only DFBETAS(1) is passed on to MaxDFBeta.
                                    bounds.DFBETAS(1) = (linReg.Beta(1) - CONSTSQ) / DFBetaSE
                                    temp = System.Math.Abs(bounds.DFBETAS(1))
                                    ModelFitter.UpdateMinMax(temp, linReg.MaxDFBeta)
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
