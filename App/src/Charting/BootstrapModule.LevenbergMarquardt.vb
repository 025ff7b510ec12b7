Namespace Charting
    Partial Module BootstrapModule
        Sub RunLevenbergMarquardt(ByRef FT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType, ByRef NLC As BRAVATRO.PanelFrm)
            '   BMDP VERSION:  10/21/87
            '    VERSION:  10/01/95

            '   Solves Nonlinear Parameters for Gaussian Error.
            '   On  Entry:  G.NumParms is the number of Parameters
            '               G.Lambda is the value of Lambda used in the Iteration
            '   Returns:    G.Beta(NumParms), G.SSError, G.Mdl and the iteration history in G.CI

            'Local variables:

            ' DerivStep - used to compute numerical derivatives.  The
            '           derivative w.r.t.  Beta(i) is computed by adding
            '           DerivStep times (Abs(Beta(i)) + DerivStep) to Beta(i)
            ' nactive - number of parameters that did not move in a step
            ' maxstep - the largest feasible step along the search vector
            ' sum     - gradient times search vector
            Dim NL As Integer
            Dim LVcnt As Integer
            Dim vector As Double
            Dim step_ As Double
            Dim predVal As Double
            Dim beta As Double, h As Double, resid As Double
            Dim NL2 As Integer, i2 As Integer, j As Integer, Lastj As Integer
            Dim sum As Double, maxstep As Double
            Dim fDiv As Double, fZeta As Double, Logtemp1 As Double, Logtemp2 As Double
            Dim FMessage As String, Lab As String, tmpstr As String

            '   Initialization - set all FB for Nonbinding Parameters to 1.
            '   Determine the number of parameters which can change.
            ReDim G.CI(0 To FT.MaxIters)
            G.iter = 0
            G.NumParmsNM = G.NumParms
            Dim i As Integer
            ' Start values are clamped into [LBnd, UBnd] and marked as pinned (-2 lower, -1
            ' upper). When LBnd >= UBnd both tests hit, so the parameter becomes fixed at LBnd and
            ' is counted back into NumParmsNM.
            For i = 1 To G.NumParms
                If G.FBnd(i) <> 0 Then
                    G.FBnd(i) = 1
                    G.NumParmsNM = G.NumParmsNM - 1
                    If G.Beta(i) <= G.LBnd(i) Then
                        G.Beta(i) = G.LBnd(i)
                        G.FBnd(i) = -2
                    End If
                    If G.Beta(i) >= G.UBnd(i) Then
                        If G.FBnd(i) <= -2 Then
                            G.FBnd(i) = 0
                            G.NumParmsNM = G.NumParmsNM + 1
                        Else
                            G.Beta(i) = G.UBnd(i)
                            G.FBnd(i) = -1
                        End If
                    End If
                End If
                G.FBeta(i) = G.Beta(i)
            Next i

            ' For example, 4 parameters need 10 packed entries.
            G.NM = CInt((G.NumParms * (G.NumParms + 1)) / 2) 'specifies number of cross products for use
            'in setting up the normal equations SSCP (=Jcb later)
            ReDim G.SSCP(G.NM)
            ReDim G.Jcb(G.NM)
            ReDim G.T(G.NumParms)
            ReDim G.Grad(G.NumParms)
            ReDim G.StdErr(G.NumParms)
            'Get the error sum of squares and the number of non-missing observations.
            ComputeSumSquares(FT, G)
            ' There must be at least as many usable observations as parameters.
            If G.NumNmObs < G.NumParms Then
                G.FormError = StringTable2.GetText(834416) 'Not enough observations
                Exit Sub
            End If

GotBetter: 'go back to here for next iteration
            AppHelpers.Tick()
            'save current information
            G.Lambda = G.LambdaDecrease * G.Lambda / G.LambdaIncrease
            ' SumSquares holds the last accepted error sum, against which each trial step is
            ' compared.
            G.SumSquares = G.SSError   '  SSError set in ComputeSumSquares
            ReDim G.Grad(G.NumParms) 'gradient
            ReDim G.SSCP(G.NM) 'Hessian approximation (packed lower triangle)

            FT.StorePred = 0

            'Now set up numerical derivatives for the SSCP matrix
            'set forward difference step size
            G.DerivStep = 10 * Math.Sqrt(FT.PrecDbl)

            For NL = 1 To G.NumObs
                If NL Mod 100 = 0 Then AppHelpers.Tick()
                'Skip obs where not doing nonlinear estimation
                If G.D(NL).Cnt <= 0 OrElse G.D(NL).XTran = -1.7E+308 OrElse _
                    G.D(NL).ResidTran = -1.7E+308 Then GoTo NextObs

                'Using forward finite differences, set Jacobian Matrix
                For i = 1 To G.NumParms
                    'Setting up Jacobian
                    If G.FBnd(i) <> 0 Then
                        beta = G.Beta(i)
                        h = G.DerivStep * (Math.Abs(beta) + G.DerivStep)
                        G.Beta(i) = G.Beta(i) + h
                        ComputeModelValue(G.D(NL).XTran, FT.FPT.ModelType, G, predVal)
                        If predVal <> -1.7E+308 Then
                            resid = G.D(NL).YTran - predVal
                            ' StdErr is used as scratch for one Jacobian row. (ResidTran -
                            ' resid)/h equals (model(beta + h) - model(beta))/h, the
                            ' forward-difference model derivative.
                            G.StdErr(i) = (G.D(NL).ResidTran - resid) / h
                        Else
                            G.StdErr(i) = 0
                        End If
                        ' Restoring the saved value, rather than subtracting h, returns Beta
                        ' exactly with no rounding drift.
                        G.Beta(i) = beta
                    End If
                Next i
                'Now set up a part of the Normal Equations (approx the SSCP matrix)
                For i = 1 To G.NumParms
                    ' Grad accumulates -J*r*Cnt, which is half the gradient of the weighted sum of
                    ' squares. Cnt weights both the gradient and the cross products.
                    G.Grad(i) = G.Grad(i) - G.StdErr(i) * G.D(NL).ResidTran * G.D(NL).Cnt
                    ' Packed lower triangle. Row i starts after i(i-1)/2 entries, so element
                    ' (i,i2) is at i(i-1)/2 + i2. For example, row 3 uses slots 4, 5 and 6.
                    NL2 = CInt((i * (i - 1)) / 2)
                    For i2 = 1 To i
                        G.SSCP(NL2 + i2) = G.SSCP(NL2 + i2) + G.StdErr(i) * G.StdErr(i2) * G.D(NL).Cnt
                    Next i2
                Next i

NextObs:
            Next NL

            G.iter = G.iter + 1
            With NLC
                RichTextHelper.AppendNote(.RichTextBox_Notes, _
                    StringTable2.GetText(834525) & G.iter)
            End With
            AppHelpers.Tick()
            'Get a copy -- the Cholesky decomposition destroys the matrix
            For i = 1 To G.NM
                ' Jcb keeps the unmodified cross products, because DoSearchGT rebuilds SSCP from
                ' Jcb each time lambda changes. Without this copy, a retry would add lambda on top
                ' of an already damped and decomposed matrix.
                G.Jcb(i) = G.SSCP(i)
            Next i

            'set FBeta(i) back to Beta(i) to see if there's an improvement
            'from the last iteration
            For i = 1 To G.NumParms
                G.FBeta(i) = G.Beta(i)
            Next i

            'Use the gradient to find bounds to set
            For i = 1 To G.NumParms
                If G.FBnd(i) < 0 Then
                    ' A pinned parameter is released only when the descent direction -Grad points
                    ' away from its bound. With FBnd -2 (at lower bound) the test passes when Grad
                    ' < 0, so the move is upward. With FBnd -1 (at upper bound) it passes when
                    ' Grad > 0, so the move is downward. Otherwise its gradient is zeroed and it
                    ' stays on the bound.
                    If (G.FBnd(i) + 1.5) * G.Grad(i) > 0 Then
                        G.FBnd(i) = 1
                    Else
                        G.Grad(i) = 0
                    End If
                End If
            Next i

DoSearchGT:
            '   Sets B = (Hessian + Lambda*I) and T = -Grad, then solves B t = -g
            '   for the search vector T.

            'add lambda to the diagonal elements of the Hessian matrix
            For i = 1 To G.NumParms
                ' The diagonal of row i sits at i(i+1)/2, for example slot 6 for i = 3.
                NL2 = CInt((i * (i + 1)) / 2) 'index for diagonal of Hessian
                ' The diagonal is scaled by (1 + Lambda) and NashPhi*Lambda is added. A zero
                ' diagonal entry therefore still receives damping once Lambda > 0.
                G.SSCP(NL2) = G.Jcb(NL2) * (1 + G.Lambda) + G.NashPhi * G.Lambda
                G.T(i) = -G.Grad(i)
                If i > 1 Then
                    Lastj = i - 1
                    For j = 1 To Lastj
                        'only need lower half of normal equation hessian
                        G.SSCP(NL2 - j) = G.Jcb(NL2 - j)
                    Next j
                End If
            Next i
            G.CantCompute = 0
            'Can't compute means that the matrix is not positive definite
            CurveFitMath.CholeskyDecompose(G.NumParms, G.CantCompute, vector, G.FBnd, G.SSCP)

            ' On a failed decomposition the message is set and control falls through to raise
            ' lambda, not to exit.
            If G.CantCompute <> 0 Then
                G.FMessage = StringTable2.GetText(725700) 'Calcs halted, singularity or other.
            Else
                CurveFitMath.CholeskySolve(G.NumParms, G.NM, vector, G.FBnd, G.SSCP, G.T)
                ' sum is the gradient times the search vector. Only a non-positive value is a
                ' descent direction. Otherwise control falls through to raise lambda and solve
                ' again.
                sum = 0
                For i = 1 To G.NumParms
                    ' Only free parameters (FBnd = 1) may move. Fixed and pinned ones get a zero
                    ' search component, so they add nothing to sum and are skipped by the step
                    ' below.
                    If G.FBnd(i) <> 1 Then G.T(i) = 0
                    sum = sum + G.Grad(i) * G.T(i)
                Next i
                'Sum is gT

                If sum <= 0 Then

                    'find the largest feasible step along the search vector
                    maxstep = 1
                    ' Each parameter gets a step fraction that would bring it exactly onto its
                    ' bound. maxstep keeps the smallest of these, capped at 1. For example, FBeta
                    ' 2, LBnd 0 and T -4 give 0.5, so the new Beta lands on 0. The ratio is formed
                    ' as exp(log distance - log |T|) so a tiny T cannot overflow. Differences of
                    ' 400 or more are treated as unbounded.
                    For i = 1 To G.NumParms
                        step_ = 1.7E+308
                        If G.T(i) < 0 Then
                            fDiv = Math.Abs(G.LBnd(i) - G.FBeta(i))
                            fZeta = Math.Abs(G.T(i))
                            If fDiv = 0 Then
                                step_ = 0
                            Else
                                Logtemp1 = Math.Log(fDiv)
                                If fZeta = 0 Then
                                    Logtemp2 = -1.7E+308
                                Else
                                    Logtemp2 = Math.Log(fZeta)
                                End If
                                If Logtemp1 - Logtemp2 < 400 Then
                                    step_ = Math.Exp(Logtemp1 - Logtemp2)
                                Else
                                    step_ = 1.7E+308
                                End If
                            End If
                            step_ = step_ * Math.Sign(G.T(i)) * Math.Sign(G.LBnd(i) - G.FBeta(i))
                        ElseIf G.T(i) > 0 Then
                            fDiv = Math.Abs(G.UBnd(i) - G.FBeta(i))
                            fZeta = Math.Abs(G.T(i))
                            If fDiv = 0 Then
                                step_ = 0
                            Else
                                Logtemp1 = Math.Log(fDiv)
                                If fZeta = 0 Then
                                    Logtemp2 = -1.7E+308
                                Else
                                    Logtemp2 = Math.Log(fZeta)
                                End If
                                If Logtemp1 - Logtemp2 < 400 Then
                                    step_ = Math.Exp(Logtemp1 - Logtemp2)
                                Else
                                    step_ = 1.7E+308
                                End If
                            End If
                            step_ = step_ * Math.Sign(G.T(i)) * Math.Sign(G.UBnd(i) - G.FBeta(i))
                        End If

                        If maxstep >= step_ Then maxstep = step_
                    Next i

                    Dim nactive As Integer
                    nactive = 0
                    ' take the step
                    For i = 1 To G.NumParms
                        If G.FBnd(i) <> 0 Then
                            G.Beta(i) = G.FBeta(i) + maxstep * G.T(i)
                            If G.Beta(i) = G.FBeta(i) Then
                                G.Beta(i) = G.FBeta(i)
                                nactive = nactive + 1
                            End If
                        End If
                    Next i
                    ' NumParmsNM counts the fixed parameters (FBnd 0), so this tests whether every
                    ' movable parameter failed to change. The step taken here did not count as an
                    ' iteration, so iter is stepped back.
                    If nactive = G.NumParms - G.NumParmsNM Then
                        G.FMessage = StringTable2.GetText(725382)
                        G.iter = G.iter - 1
                        GoTo FinishFit
                    End If

                    ' CI was dimensioned 0 To MaxIters, and ComputeSumSquares writes CI(G.iter).
                    ' This check must come before that call so the index stays in range.
                    If G.iter > FT.MaxIters Then
                        G.iter = G.iter - 1
                        For i = 1 To G.NumParms
                            G.Beta(i) = G.FBeta(i)
                        Next i
                        G.FMessage = StringTable2.GetText(725435) ' few iterations
                        GoTo FinishFit
                    End If

                    ' error sum of squares at the new parameters
                    ComputeSumSquares(FT, G)

                    If G.CantCompute <> 0 Then
                        G.FormError = StringTable2.GetText(834566)
                        Exit Sub
                    End If

                    ' A step is accepted only if it lowers SSError. An accepted parameter that
                    ' lands within relative precision of a bound is pinned there. If both tests
                    ' hold, the upper-bound setting (-1) wins.
                    If G.SSError < G.SumSquares Then
                        For i = 1 To G.NumParms
                            If G.FBnd(i) > 0 Then
                                'new beta close to lower bound
                                If G.Beta(i) - G.LBnd(i) <= FT.PrecDbl * (Math.Abs(G.LBnd(i)) + FT.PrecDbl) Then
                                    G.FBnd(i) = -2
                                End If
                                'new beta close to upper bound
                                If G.UBnd(i) - G.Beta(i) <= FT.PrecDbl * (Math.Abs(G.UBnd(i)) + FT.PrecDbl) Then
                                    G.FBnd(i) = -1
                                End If
                            End If
                        Next i
                        GoTo GotBetter 'better SSError obtained
                    End If
                End If
            End If

            'no improvement - increase lambda and search again
            G.Lambda = G.Lambda * G.LambdaIncrease
            ' When Lambda is 0, multiplying by LambdaIncrease would leave it at 0 forever.
            ' Resetting it to PrecDbl lets the damping grow on later retries.
            If G.Lambda <= 0 Then
                G.Lambda = FT.PrecDbl
            End If
            AppHelpers.Tick()
            GoTo DoSearchGT

FinishFit:
            'Return inverse of matrix in SSCP
            CurveFitMath.CholeskyDecompose(G.NumParms, G.CantCompute, vector, G.FBnd, G.SSCP)
            AppHelpers.Tick()

            'Compute the statistics of the fit
            CurveFitMath.ComputeStatistics(FT, G)
            AppHelpers.Tick()

            FMessage = StringTable2.GetText(834625)
            Lab = StringTable2.GetText(37187) & FT.FPT.LabTranX & StringTable2.GetText(36886) ' Independent Variable
            G.Mdl = FormatHelpers.ReplaceAllOccurrences(0, G.Mdl, FMessage, Lab)
            For NL = G.NumParms To 1 Step -1
                FMessage = StringTable2.GetText(37187) & G.BName(NL) & StringTable2.GetText(36886) ' Parm
                If LVcnt = 2 Then
                    tmpstr = Trim(CStr(CSng(G.Beta(NL))))
                Else
                    tmpstr = Trim(CStr(G.Beta(NL)))
                End If
                tmpstr = StringTable2.GetText(37187) & tmpstr & StringTable2.GetText(36886)
                G.Mdl = FormatHelpers.ReplaceAllOccurrences(0, G.Mdl, FMessage, tmpstr)
            Next NL

            AppHelpers.Tick()
            tmpstr = ""

            Exit Sub
        End Sub

        '   Compute model estimate
        'Returns: YHat with confidence limits
        '   If G = 1 Then limits for the observation are computed
        '            Else only the model prediction
        Sub PredictWithLimits(ByRef G As Integer, ByRef X As Double, ByRef FT As CurveFit.CFitType, ByRef C As CurveFit.CFGroupType, ByRef p2 As CurveFit.PredValueType)

            Dim XTran As Double, stdevmean As Double

            '   Find the appropriate transformation
            XTran = CurveFitMath.ForwardTransform(FT.FPT.XTransNo, X)
            If XTran = -1.7E+308 Then
                p2.Yhat = -1.7E+308
                p2.LCL = -1.7E+308
                p2.UCL = -1.7E+308
                Exit Sub
            End If

            If G = 1 Then
                '   Compute for observation
                ComputePredictionError(FT, C, XTran, p2.Yhat, stdevmean)
                If p2.Yhat = -1.7E+308 Then
                    p2.LCL = -1.7E+308
                    p2.UCL = -1.7E+308
                    Exit Sub
                End If

                ' The limits are symmetric only on the transformed scale. After InverseTransform
                ' and the bias adjustment they may be asymmetric or reversed, hence the swap at
                ' the end.
                p2.LCL = p2.Yhat - C.TV * stdevmean
                p2.UCL = p2.Yhat + C.TV * stdevmean
            Else

                '! Find the model prediction (YHat)
                ComputeModelValue(XTran, FT.FPT.ModelType, C, p2.Yhat)
            End If

            p2.Yhat = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.Yhat)
            If G = 1 Then
                p2.LCL = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.LCL)
                p2.UCL = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.UCL)
            End If

            If FT.Bias <> 0 Then
                p2.Yhat = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.Yhat, C.Sgm2, C.LogSgm2) 'global sigma
                If G = 1 Then
                    p2.LCL = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.LCL, C.Sgm2, C.LogSgm2)
                    p2.UCL = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.UCL, C.Sgm2, C.LogSgm2)
                End If
            End If

            'In case not sorted
            If p2.UCL < p2.LCL Then MathHelper.Swap(p2.UCL, p2.LCL)

        End Sub

        '   Error sum of squares for the Gaussian case
        'Return: SSError, SSTotal, SSCTotal, SSMean, SSModel, R2, NumNmObs, SumCnt
        '        and the iteration record G.CI(G.iter)
        Sub ComputeSumSquares(ByRef FT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType)
            'BMDP VERSION  10/21/87
            'VERSION: 09/22/1995

            G.SSError = 0
            G.CantCompute = 0
            G.NumNmObs = 0
            G.SSTotal = 0
            G.YTotal = 0
            G.SumCnt = 0
            ' Predictions are stored by ComputeResidual only while this flag is 1, which is during
            ' this loop.
            FT.StorePred = 1

            Dim NL As Integer
            Dim dx As Double, YHat As Double
            For NL = 1 To G.NumObs
                With G.D(NL)
                    ComputeResidual(NL, FT, G, dx, YHat)
                    ' The bound of 1E+150 keeps dx*dx at or below 1E+300, below the Double
                    ' maximum, so one wild residual cannot overflow SSError. Observations with
                    ' missing values or Cnt <= 0 add nothing to any total.
                    If dx <> -1.7E+308 And Math.Abs(dx) < 1.0E+150 And .Cnt > 0 Then
                        G.NumNmObs = G.NumNmObs + 1
                        G.SumCnt = G.SumCnt + .Cnt
                        G.SSError = G.SSError + (dx * dx) * .Cnt
                        G.YTotal = G.YTotal + (.YTran * .Cnt)
                        G.SSTotal = G.SSTotal + .YTran * .YTran * .Cnt
                    End If
                End With 'Data
            Next NL

            ' One record per iteration; iter must lie in 0..MaxIters.
            ReDim G.CI(G.iter).Beta(0 To G.NumParms)
            G.CI(G.iter).SSError = G.SSError
            G.CI(G.iter).SumObs = G.SumCnt
            For NL = 1 To G.NumParms
                G.CI(G.iter).Beta(NL) = G.Beta(NL)
            Next NL

            FT.StorePred = 0
            If G.SumCnt > 0 Then
                ' This is the corrected total, sum of y^2 - (sum of y)^2/n. For y = 1, 2, 3 with
                ' Cnt 1 it gives 14 - 36/3 = 2. SSModel reduces to SSCTotal - SSError, so R2 = 1 -
                ' SSError/SSCTotal, floored at 0.
                G.SSCTotal = G.SSTotal - G.YTotal * G.YTotal / G.SumCnt
                G.SSMean = G.SSTotal - G.SSCTotal
                G.SSModel = (G.SSTotal - G.SSError - G.SSMean)
                If G.SSCTotal > 0 Then
                    G.R2 = G.SSModel / G.SSCTotal
                    If G.R2 < 0 Then G.R2 = 0
                Else
                    ' SSCTotal <= 0 means all Y values are equal, so R2 is set to the missing
                    ' value. When SumCnt is 0, none of these totals are updated.
                    G.R2 = -1.7E+308
                End If
            End If

            Exit Sub

        End Sub

        '   Compute the model prediction YHat at X and the standard error of the predicted mean
        Sub ComputePredictionError(ByRef FT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType, ByRef X As Double, ByRef YHat As Double, ByRef stdevmean As Double)
            Dim cnt As Integer, i As Integer
            Dim i2 As Integer
            Dim beta As Double, step_ As Double
            Dim SdTermSum As Double
            Dim TBeta As Double

            If G.NumParms > 0 Then

                'Solution for Non-Linear case
                ComputeModelValue(X, FT.FPT.ModelType, G, YHat)

                For cnt = 1 To G.NumParms

                    G.Grad(cnt) = 0
                    'Numerical derivatives of YHat with respect to each parameter
                    If G.FBnd(cnt) <> 0 AndAlso YHat <> -1.7E+308 Then

                        beta = G.Beta(cnt)

                        step_ = G.DerivStep * (Math.Abs(beta) + G.DerivStep)
                        G.Beta(cnt) = G.Beta(cnt) + step_

                        ComputeModelValue(X, FT.FPT.ModelType, G, TBeta)
                        If TBeta <> -1.7E+308 Then
                            ' Grad is reused here for model derivatives, overwriting the fitting
                            ' gradient. Fixed parameters and missing evaluations leave 0.
                            G.Grad(cnt) = (TBeta - YHat) / step_
                        End If
                        G.Beta(cnt) = beta
                    End If
                Next cnt

                '   Calculate the variance (square of the standard error of the
                '   predicted mean, or stdevmean)

                SdTermSum = 1.0#
                ' SdTermSum starts at 1, so stdevmean = SdErr * Sqrt(1 + sum of
                ' g(i)*g(i2)*CorrInv(i,i2)). With all derivatives zero it equals SdErr.
                For i = 1 To G.NumParms
                    For i2 = 1 To G.NumParms
                        SdTermSum = SdTermSum + G.Grad(i2) * G.Grad(i) * G.CorrInv(i, i2)
                    Next i2
                Next i
                stdevmean = G.SdErr * Math.Sqrt(SdTermSum)
            Else
                'there are no parameters
                ComputeModelValue(X, FT.FPT.ModelType, G, YHat)
                stdevmean = G.SdErr
            End If

        End Sub

        '   Set up Observations Residuals for later analysis
        'Entry: G.D(NL) case to be examined
        'Return: dx, the transformed residual, and YHat for the case
        Sub ComputeResidual(ByRef NL As Integer, ByRef FT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType, ByRef dx As Double, ByRef YHat As Double)
            Dim temp As Double, obsRaw As Double

            With G.D(NL)
                If .XTran = -1.7E+308 Then
                    YHat = -1.7E+308
                    dx = -1.7E+308
                    .ResidTran = -1.7E+308
                    .ResidRaw = -1.7E+308
                    .yraw = -1.7E+308
                    Exit Sub
                End If

                'Compute the predicted Y value
                ComputeModelValue(.XTran, FT.FPT.ModelType, G, YHat)
                If .YTran = -1.7E+308 Or YHat = -1.7E+308 Then
                    dx = -1.7E+308
                    .ResidRaw = -1.7E+308
                    .ResidTran = -1.7E+308
                Else
                    '   Tran residual
                    dx = .YTran - YHat
                    .ResidTran = dx
                    '   Raw residual
                    temp = CurveFitMath.InverseTransform(FT.FPT.YTransNo, YHat)
                    .ResidRaw = -1.7E+308
                    If temp <> -1.7E+308 Then
                        ' ResidRaw is predicted minus observed on the raw scale, the opposite sign
                        ' of dx.
                        .ResidRaw = temp
                        obsRaw = CurveFitMath.InverseTransform(FT.FPT.YTransNo, .YTran)
                        If obsRaw <> -1.7E+308 Then
                            .ResidRaw = .ResidRaw - obsRaw
                        Else
                            .ResidRaw = -1.7E+308
                        End If
                    End If
                End If
                If FT.StorePred = 1 Then
                    .PredVal = temp
                End If
            End With

        End Sub


        '   Compute observation values for GAUSS model along with limits
        'Entry: NL the observation
        Sub PredictObservation(ByRef NL As Integer, ByRef FT As CurveFit.CFitType, ByRef G As CurveFit.CFGroupType, ByRef p2 As CurveFit.PredValueType)
            p2.Y = CurveFitMath.InverseTransform(FT.FPT.YTransNo, G.D(NL).YTran)
            Dim tvar As Double, stdevmean As Double, stdev As Double, yhat As Double
            'Fit model to obtain Ytran, estimate variance, and compute limits
            If G.D(NL).XTran <> -1.7E+308 Then
                '       Predicted value
                ComputePredictionError(FT, G, G.D(NL).XTran, yhat, stdevmean)
                p2.Yhat = yhat

                tvar = CurveFitMath.InverseTransform(FT.FPT.XTransNo, G.D(NL).XTran)
                ' As above, the limits are formed on the transformed scale before mapping back, so
                ' they can come out reversed.
                If p2.Yhat <> -1.7E+308 Then
                    stdev = G.TV * stdevmean
                    p2.UCL = p2.Yhat + stdev
                    p2.LCL = p2.Yhat - stdev
                    p2.Yhat = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.Yhat)
                    p2.LCL = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.LCL)
                    p2.UCL = CurveFitMath.InverseTransform(FT.FPT.YTransNo, p2.UCL)

                    If FT.Bias <> 0 Then
                        p2.Yhat = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.Yhat, G.Sgm2, G.LogSgm2) 'global sigma
                        p2.LCL = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.LCL, G.Sgm2, G.LogSgm2) 'global sigma
                        p2.UCL = CurveFitMath.ApplyBiasTransform(FT.FPT.YTransNo, p2.UCL, G.Sgm2, G.LogSgm2) 'global sigma
                    End If

                    'In case not sorted
                    If p2.UCL < p2.LCL Then MathHelper.Swap(p2.UCL, p2.LCL)

                    'Compute residual
                    'If none of the variables are missing, get residual
                    If p2.Y <> -1.7E+308 And p2.Yhat <> -1.7E+308 Then
                        p2.Resid = p2.Y - p2.Yhat
                    Else
                        p2.Resid = -1.7E+308
                    End If
                Else
                    p2.Resid = -1.7E+308
                    p2.UCL = -1.7E+308
                    p2.LCL = -1.7E+308
                End If
            Else
                'X missing - set prediction and limits to missing
                tvar = -1.7E+308
                p2.UCL = -1.7E+308
                p2.LCL = -1.7E+308
                p2.Resid = -1.7E+308
                p2.Yhat = -1.7E+308
            End If

        End Sub

        Sub ParseBoundSpec(ByRef ivr As Integer, ByRef FT As CurveFit.CFitType, ByRef ivr2 As Integer, ByRef lvr2 As Integer, ByRef rc As PlotData.VariableInfo())
            '   Set up bounds

            Dim vname As String

            Dim nc As Integer
            Dim fields() As String = Nothing

            With FT.Bound(ivr)
                .Parm = UCase(Trim(CStr(rc(ivr2).Values(0))))

                'Get the limits
                vname = UCase(Trim(CStr(rc(lvr2).Values(0))))

                'Get lower, starting, and upper values, if given.
                nc = LineParser.SplitWords(vname, fields)

                ' Exactly three fields are required: lower, start and upper.
                If nc <> 3 Then
                    FT.FPT.FormError = StringTable2.GetText(834632) & .Parm 'Different number of bounds in
                    'parameter statement at Para =
                    Exit Sub
                End If

                'Get the LOWER limit
                If fields(1) = StringTable2.GetText(834727) Then '-*
                    ' Unbounded limits are stood in by plus or minus 1E+9.
                    .Lower = -1000000000.0
                ElseIf fields(1) = StringTable2.GetText(2604) Then ' +*
                    .Lower = 1000000000.0
                Else
                    .Lower = MathHelper.ParseIntegerPart(fields(1))
                End If
                'Get the UPPER limit
                If fields(3) = StringTable2.GetText(834727) Then ' -*
                    .Upper = -1000000000.0
                ElseIf fields(3) = StringTable2.GetText(2604) Then ' +*
                    .Upper = 1000000000.0
                Else
                    .Upper = MathHelper.ParseIntegerPart(fields(3))
                End If

                '   If the upper is less than the lower, swap
                If .Lower > .Upper Then
                    ' The start-value range check below relies on Lower <= Upper.
                    MathHelper.Swap(.Upper, .Lower)
                End If

                If Trim(fields(2)) = StringTable2.GetText(269294) Then ' ""
                    '           Missing starting values
                    .Start = 0
                    ' StartFlag 0 records that no start value was given.
                    .StartFlag = 0
                Else
                    '           Starting value
                    .Start = MathHelper.ParseIntegerPart(fields(2))
                    .StartFlag = 1
                    'If the starting value is out of bounds, use the middle of the range
                    If .Start < .Lower Or .Start > .Upper Then
                        ' For example, Lower -2, Upper 6 and start 10 give a start of 2.
                        .Start = ((.Upper + .Lower) / 2)
                    End If
                End If
            End With

        End Sub
    End Module
End Namespace
