' Fits model parameters by damped least squares and prepares two data plots for the fit report.
' RunMarquardtFit works on one CFitType record passed ByRef. It builds forward-difference
' derivatives row by row through ComputeResidual and adds them into a gradient and a packed
' cross-product matrix. It then solves the damped system with the CurveFitMath Cholesky routines,
' clips the step at the parameter bounds, and accepts the step only when ComputeResidualSums gives
' a smaller SSError. GoTo labels form the loop: SecondTry starts a new iteration after a success,
' and Cholesky retries the same point with a larger lambda after a failure. The two label routines
' fill FPT.Labels and plot settings from _settingCells, then hand raw or transformed Y arrays to
' BootstrapModule.PreparePlotFromArraysAlt.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2

    ''' <summary>
    ''' The routine exits in one of three ways: no free estimate changed, Iteration passed MaxIters
    ''' (Beta is then restored to FBeta), or a compute failure is recorded in FormError.
    ''' </summary>
    Private Sub RunMarquardtFit(ByRef d As CurveFit.CFitType)
        '---------------------------------------------------------------------------
        'Purpose - Marquardt Non-linear regression minimization routine
        '---------------------------------------------------------------------------
        Dim i, w, y, diagIndex, prevCount, k, unchangedCount, p As Integer
        Dim descent, stepLen, ratio, distance, absStep, logStep, logDist As Double
        '--------------------------------------------------------------------------------
        d.NumEqTests = 10
        '--- allocate memory
        d.FPT.NM = CInt(d.FPT.NumParms * (d.FPT.NumParms + 1) / 2)
        ReDim d.SSCP(d.FPT.NM)
        ReDim d.Jacobian(d.FPT.NM)
        ReDim d.T0(d.FPT.NumParms)
        ReDim d.FPT.Gradient(d.FPT.NumParms)
        ReDim d.StdErr(d.FPT.NumParms)
        '--------------------------------------------------------------------------------
        ComputeResidualSums(d)
        '--------------------------------------------------------------------------------
        If d.FPT.NumNmObs < d.FPT.NumParms Then
            d.FormError = ReportSettings.Messages(588)
            Exit Sub
        End If

' Each accepted step returns here, where lambda is cut and derivatives are rebuilt at the new
' estimates.
SecondTry:

        AppHelpers.Tick()
        '--- get Marquardt's lambda
        d.Lambda = d.LambdaDecrease * d.Lambda / d.LambdaIncrease
        AppHelpers.Tick()

        ' SumSquares is the error at the current point, and a trial step must beat it at the later
        ' comparison.
        d.FPT.SumSquares = d.FPT.SSError

        '--- store iteration results for listing
        If d.ShowIters = 1 Then
            AddIterationLine(d)
            With d.Iter(d.NumIterLines)
                .IterType = 0
                .Iteration = d.Iteration
                .Discrepancy = d.FPT.SumSquares
                .Lambda = d.Lambda
                ReDim .Beta(d.FPT.NumParms)
                For i = 1 To d.FPT.NumParms
                    .Beta(i) = d.FPT.Beta(i)
                Next
            End With
        End If

        '------------------------------------
        ReDim d.FPT.Gradient(d.FPT.NumParms)
        '------------------------------------
        ReDim d.SSCP(d.FPT.NM)
        d.StorePred = 0
        ' This first pass fills ResidTran and ResidRaw for each row at the current estimates, and
        ' the derivative pass reads them as the unperturbed values.
        For d.Row = 1 To d.FPT.NumObs
            If d.Row Mod 100 = 0 Then AppHelpers.Tick()
            ComputeResidual(d)
        Next

        ' Sets the relative step for forward differences; with PrecDbl near 2.2E-16 it is
        ' 10*1.48E-8, about 1.5E-7.
        d.FPT.DerivStep = d.NumEqTests * Math.Sqrt(d.PrecDbl)
        For d.Row = 1 To d.FPT.NumObs
            If d.Row Mod 50 = 0 Then AppHelpers.Tick()
            '------------------------------------------------------------------------------
            'Compute gradient and sums of squares and cross-products
            Dim sv, r As Double
            ' Saves the unperturbed residuals because every perturbed ComputeResidual call
            ' overwrites this row's values.
            sv = d.ResidTran(d.Row)
            r = d.ResidRaw(d.Row)

            For i = 1 To d.FPT.NumParms
                ' Only parameters with a nonzero FixedBound get a derivative; those with 0 are
                ' held.
                If d.FPT.FixedBound(i) <> 0 Then
                    Dim v, w1 As Double
                    v = d.FPT.Beta(i)
                    ' The step grows with the estimate's size and stays positive at zero, so beta
                    ' 100 gives about 1.5E-5 and beta 0 about 2.2E-14.
                    w1 = d.FPT.DerivStep * (Math.Abs(v) + d.FPT.DerivStep)
                    d.FPT.Beta(i) = d.FPT.Beta(i) + w1
                    ComputeResidual(d)
                    If d.ResidTran(d.Row) <> -1.7E+308 And sv <> -1.7E+308 Then
                        ' (sv - ResidVal)/w1 is the forward-difference slope of the transformed
                        ' residual with the sign reversed; StdErr serves here as scratch for this
                        ' row's derivatives. It is skipped when either residual equals -1.7E+308.
                        d.StdErr(i) = (sv - d.ResidVal) / w1
                    End If
                    ' Restores the estimate so that the next parameter is perturbed from the base
                    ' point.
                    d.FPT.Beta(i) = v
                End If
            Next

            ' Puts back the base-point values that the perturbed calls overwrote, so this row's
            ' sums use unperturbed residuals.
            d.ResidVal = sv
            d.ResidTran(d.Row) = sv
            d.ResidRaw(d.Row) = r

            ' Rows whose transformed residual equals -1.7E+308 add nothing to the gradient or the
            ' sums.
            If d.ResidTran(d.Row) <> -1.7E+308 Then
                For i = 1 To d.FPT.NumParms
                    ' The gradient collects minus derivative times residual over the rows; its
                    ' negative becomes the right-hand side T0.
                    d.FPT.Gradient(i) = d.FPT.Gradient(i) - d.StdErr(i) * d.ResidVal
                    '-- column index
                    w = CInt(i * (i - 1) / 2)
                    '---- row index
                    For y = 1 To i
                        ' The lower triangle is packed row by row, with (i, y) at i(i-1)/2 + y, so
                        ' for i = 3 the entries (3,1), (3,2) and (3,3) go to slots 4, 5 and 6.
                        d.SSCP(w + y) = d.SSCP(w + y) + d.StdErr(i) * d.StdErr(y)
                    Next
                Next
            End If
        Next

        '------------------------------------------------------------------------------
        '--- Update iteration counter
        '------------------------------------------------------------------------------
        d.Iteration = d.Iteration + 1
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, ReportSettings.Messages(589) & StringTable2.GetText(50052) & CStr(d.Iteration))
        AppHelpers.Tick()

        '------------------------------------------------------------------------------
        '--- Save jacobian
        '------------------------------------------------------------------------------
        For y = 1 To d.FPT.NM
            ' Keeps the undamped sums; each lambda retry at Cholesky rebuilds SSCP from this copy,
            ' so derivatives are not recomputed.
            d.Jacobian(y) = d.SSCP(y)
        Next

        '------------------------------------------------------------------------------
        '--- save the current beta
        '------------------------------------------------------------------------------
        For y = 1 To d.FPT.NumParms
            ' FBeta is the base point; each trial is formed from it, so a rejected trial needs no
            ' undo.
            d.FBeta(y) = d.FPT.Beta(y)
        Next
        '------------------------------------------------------------------------------
        '--- Eliminate variables with slope = 0 or those which push estimates out of bounds
        '------------------------------------------------------------------------------
        For y = 1 To d.FPT.NumParms
            ' Negative marks come from the bound check after an accepted step: -2 means at the
            ' lower bound and -1 means at the upper bound.
            If d.FPT.FixedBound(y) < 0 Then
                ' FixedBound+1.5 is +0.5 for -1 and -0.5 for -2, so the test holds when the step
                ' direction (minus the gradient) points away from that bound, and the parameter is
                ' released to 1. Otherwise its gradient is zeroed so it is not pushed into the
                ' bound.
                If (d.FPT.FixedBound(y) + 1.5) * d.FPT.Gradient(y) > 0 Then
                    d.FPT.FixedBound(y) = 1
                    If d.ShowIters = 1 Then
                        AddIterationLine(d)
                        With d.Iter(d.NumIterLines)
                            .IterType = 1
                            .Text = StringTable2.GetText(824153) & d.BetaName(y)
                        End With
                    End If
                Else
                    d.FPT.Gradient(y) = 0
                End If
            End If
        Next
        '------------------------------------------------------------------------------
        '--- increase lambda and solve the system
        '------------------------------------------------------------------------------
Cholesky:
        ' Lambda retries re-enter here with the same base point, cross-products and gradient.
        AppHelpers.Tick()
        '--------------------------------------------------------------------------------
        '--- add lambda along the diagonal of the matrix S before solving the system
        '--------------------------------------------------------------------------------
        For y = 1 To d.FPT.NumParms
            ' Gives the packed index of the diagonal of row y, y(y+1)/2, which is 1, 3 and 6 for y
            ' = 1, 2 and 3.
            diagIndex = y * (y + 1) / 2
            ' Damps the diagonal by scaling it by 1+lambda and adding NashPhi*lambda, so a zero
            ' diagonal still gets a lambda-dependent term.
            d.SSCP(diagIndex) = d.Jacobian(diagIndex) * (1 + d.Lambda) + d.NashPhi * d.Lambda
            d.T0(y) = -d.FPT.Gradient(y)
            ' Row 1 has no off-diagonal entries, so the copy loop is skipped.
            If y <= 1 Then GoTo SecondSolve
            prevCount = y - 1
            For k = 1 To prevCount
                ' The off-diagonal entries of row y sit just before its diagonal (slots 5 and 4
                ' for y = 3) and are copied undamped.
                d.SSCP(diagIndex - k) = d.Jacobian(diagIndex - k)
            Next
SecondSolve:
        Next
        ' Clears the flag so that a value left by an earlier attempt or by ComputeResidualSums
        ' cannot mark this decomposition as failed.
        d.FPT.CantCompute = 0

        CurveFitMath.CholeskyDecompose(d.FPT.NumParms, d.FPT.CantCompute, _
                                       d.S, d.FPT.FixedBound, d.SSCP)

        ' A failed decomposition is retried with a larger lambda, which adds more to the diagonal.
        If d.FPT.CantCompute <> 0 Then
            If d.ShowIters = 1 Then
                AddIterationLine(d)
                With d.Iter(d.NumIterLines)
                    .IterType = 1
                    .Text = StringTable2.GetText(1132536)
                End With
            End If
            GoTo IncreaseLambda
        End If

        ' T0 goes in as minus the gradient and comes out read as the proposed step.
        CurveFitMath.CholeskySolve(d.FPT.NumParms, d.FPT.NM, d.S, d.FPT.FixedBound, d.SSCP, d.T0)

        '--------------------------------------------------------------------------------
        '--- Check to insure that the descent direction is correct
        '--- Verify that t*s > 0 which is true where t is the new descent direction and s is the gradient
        '--------------------------------------------------------------------------------
        descent = 0
        For y = 1 To d.FPT.NumParms
            ' Only parameters with FixedBound = 1 move; held (0) and bound-marked (negative) ones
            ' get a zero step.
            If d.FPT.FixedBound(y) <> 1 Then d.T0(y) = 0
            descent = descent + d.FPT.Gradient(y) * d.T0(y)
        Next

        ' A positive sum means the step goes uphill along the gradient, so more damping is applied
        ' and the step is solved again.
        If descent > 0 Then GoTo IncreaseLambda
        '--------------------------------------------------
        '--- create possible new beta
        '--------------------------------------------------
        d.StepSize = 1
        ' stepLen starts as a full step of 1 and shrinks to the fraction at which the first bound
        ' is reached.
        stepLen = d.StepSize
        For i = 1 To d.FPT.NumParms
            ratio = stepLen
            If d.T0(i) < 0 Then
                ' When moving down, the ratio is the distance to the lower bound over the step
                ' size; for example FBeta 2, lower bound 0 and step -4 give exp(ln 2 - ln 4) =
                ' 0.5.
                distance = Math.Abs(d.LowerBound(i) - d.FBeta(i))
                absStep = Math.Abs(d.T0(i))
                ' An estimate already on the bound it moves toward gives a ratio of 0, which makes
                ' stepLen 0 for every parameter.
                If distance = 0 Then
                    ratio = 0
                Else
                    ' Working in logs avoids overflow when a large distance is divided by a tiny
                    ' step; a log ratio of 400 or more is capped at 1.7E+308.
                    logDist = Math.Log(distance)
                    If absStep = 0 Then
                        logStep = -1.7E+308
                    Else
                        logStep = Math.Log(absStep)
                    End If
                    If logDist - logStep < 400 Then
                        ratio = Math.Exp(logDist - logStep)
                    Else
                        ratio = 1.7E+308
                    End If
                End If
                ' The sign product is +1 when the estimate lies above the lower bound and is
                ' moving toward it.
                ratio = ratio * Math.Sign(d.T0(i)) * Math.Sign(d.LowerBound(i) - d.FBeta(i))
            ElseIf d.T0(i) > 0 Then
                ' The upward case mirrors the lower-bound case, using the upper bound.
                distance = Math.Abs(d.UpperBound(i) - d.FBeta(i))
                absStep = Math.Abs(d.T0(i))
                If distance = 0 Then
                    ratio = 0
                Else
                    logDist = Math.Log(distance)
                    If absStep = 0 Then
                        logStep = -1.7E+308
                    Else
                        logStep = Math.Log(absStep)
                    End If
                    If logDist - logStep < 400 Then
                        ratio = Math.Exp(logDist - logStep)
                    Else
                        ratio = 1.7E+308
                    End If
                End If
                ratio = ratio * Math.Sign(d.T0(i)) * Math.Sign(d.UpperBound(i) - d.FBeta(i))
            End If
            ' Keeps the smallest ratio; parameters with a zero step leave stepLen as it is.
            If stepLen >= ratio Then stepLen = ratio
        Next
        If stepLen < d.StepSize AndAlso d.ShowIters = 1 Then
            AddIterationLine(d)
            With d.Iter(d.NumIterLines)
                .IterType = 1
                .Text = StringTable2.GetText(824190) & CStr(CSng(stepLen)) & StringTable2.GetText(824231)
            End With
        End If
        unchangedCount = 0
        For i = 1 To d.FPT.NumParms
            If d.FPT.FixedBound(i) <> 0 Then
                d.FPT.Beta(i) = d.FBeta(i) + stepLen * d.T0(i)
                '-- if value did not change, then count it
                If CSng(d.FPT.Beta(i) + d.NumEqTests) = CSng(d.FBeta(i) + d.NumEqTests) Then
                    d.FPT.Beta(i) = d.FBeta(i)
                    unchangedCount = unchangedCount + 1
                End If
            End If
        Next
        ' When the count equals NumParms minus NumParmsNotMasked, Iteration is stepped back
        ' because no step was taken, and the routine ends.
        If unchangedCount = d.FPT.NumParms - d.FPT.NumParmsNotMasked Then
            '--- no estimate changed
            If d.ShowIters = 1 Then
                AddIterationLine(d)
                With d.Iter(d.NumIterLines)
                    .IterType = 1
                    .Text = StringTable2.GetText(725382)
                End With
                AddIterationLine(d)
                With d.Iter(d.NumIterLines)
                    .IterType = 1
                    .Text = StringTable2.GetText(50052)
                End With
            End If
            d.Iteration = d.Iteration - 1
            Exit Sub
        End If
        ' Once past MaxIters the trial is discarded: the estimates go back to FBeta and the count
        ' is stepped back.
        If d.Iteration > d.MaxIters Then
            d.Iteration = d.Iteration - 1
            For i = 1 To d.FPT.NumParms
                d.FPT.Beta(i) = d.FBeta(i)
            Next
            If d.ShowIters = 1 Then
                AddIterationLine(d)
                With d.Iter(d.NumIterLines)
                    .IterType = 1
                    .Text = StringTable2.GetText(725435)
                End With
                AddIterationLine(d)
                With d.Iter(d.NumIterLines)
                    .IterType = 1
                    .Text = StringTable2.GetText(50052)
                End With
            End If
            Exit Sub
        End If
        ' Evaluates the trial estimates, and the new SSError is compared with SumSquares.
        ComputeResidualSums(d)

        If d.FPT.CantCompute <> 0 Then
            d.FormError = ReportSettings.Messages(590)
            Exit Sub
        End If
        ' An improvement accepts the trial: Beta keeps the new values and control returns to
        ' SecondTry with a smaller lambda.
        If d.FPT.SSError < d.FPT.SumSquares Then
            '--- go and try another one
            For p = 1 To d.FPT.NumParms
                If d.FPT.FixedBound(p) > 0 Then
                    ' An accepted estimate within PrecDbl*(|bound|+PrecDbl) of a bound is marked
                    ' -2 (lower) or -1 (upper); the upper test runs second, so it wins when both
                    ' hold.
                    If d.FPT.Beta(p) - d.LowerBound(p) <= _
                       d.PrecDbl * (Math.Abs(d.LowerBound(p)) + d.PrecDbl) Then
                        If d.ShowIters = 1 Then
                            AddIterationLine(d)
                            With d.Iter(d.NumIterLines)
                                .IterType = 1
                                .Text = StringTable2.GetText(1132617) & d.BetaName(p)
                            End With
                        End If
                        d.FPT.FixedBound(p) = -2
                    End If
                    If d.UpperBound(p) - d.FPT.Beta(p) <= _
                       d.PrecDbl * (Math.Abs(d.UpperBound(p)) + d.PrecDbl) Then
                        If d.ShowIters = 1 Then
                            AddIterationLine(d)
                            With d.Iter(d.NumIterLines)
                                .IterType = 1
                                .Text = StringTable2.GetText(1132670) & d.BetaName(p)
                            End With
                        End If
                        d.FPT.FixedBound(p) = -1
                    End If
                End If
            Next
            GoTo SecondTry
        End If

        '--------------------------------------------------------------------------------
IncreaseLambda:
        '--- increase lambda
        '--------------------------------------------------------------------------------
        d.Lambda = d.Lambda * d.LambdaIncrease
        ' A lambda of zero would stay zero when multiplied, so it restarts from PrecDbl.
        If d.Lambda <= 0 Then d.Lambda = d.PrecDbl
        ' Retries from the same FBeta; a growing lambda shrinks the step until it lowers the error
        ' or changes no estimate.
        GoTo Cholesky

    End Sub

    ''' <summary>
    ''' Sets the plot type, editing flag and labels on fit.FPT, then passes XRaw and YRaw to the
    ''' plot builder; it returns at once when ShowFuncPlotRaw is 0.
    ''' </summary>
    Private Sub SetRawPlotLabels(ByVal plotType As Integer, ByVal plotGroup As Integer, ByVal editGroup As Integer, ByRef fit As CurveFit.CFitType, ByVal residLabel As String)
        '----------------------------------------
        'Purpose - plot cases vs raw residuals
        '----------------------------------------
        With fit
            '------------------------------------------------------------------------------------------------
            If .ShowFuncPlotRaw = 0 Then
                Exit Sub
            End If
            .FPT.FuncType = 1
            .FPT.RoutineSet = 3
            .GroupType = 1
            .FPT.EditInteractive = CInt(_settingCells(editGroup).Choices(0))
            .FPT.PlotSubType = _settingCells(plotGroup).SubType
            .FPT.NumRows = .FPT.NumObs
            .FPT.Labels.X = .FPT.LabX

            Select Case plotType
                Case 0
                    .FPT.Labels.Y = .FPT.LabY
                    ' The percent is the span between the two alpha levels, so AlphaL 0.025 and
                    ' AlphaU 0.975 give "95".
                    Dim percent As String = CStr(100 * (.FPT.AlphaU - .FPT.AlphaL))
                    .FPT.Labels.T = .FPT.Labels.Y & StringTable2.GetText(512479) & .FPT.Labels.X & StringTable2.GetText(1075192) & _
                                    percent & StringTable2.GetText(1132723)
                    .FPT.Labels.M = StringTable2.GetText(1132764) & _
                    _modelName & StringTable2.GetText(519221) & .FPT.Mdl0
                    .FPT.Labels.G = StringTable2.GetText(26418)
                ' Case 1 labels Y with the residLabel argument and adds a second title line, T2.
                Case 1
                    .FPT.Labels.Y = StringTable2.GetText(1132781) & residLabel
                    .FPT.Labels.T = .FPT.Labels.Y & StringTable2.GetText(512479) & .FPT.Labels.X
                    .FPT.Labels.M = StringTable2.GetText(1132802) & .FPT.Mdl0
                    .FPT.Labels.G = StringTable2.GetText(26418)
                    .FPT.Labels.T2 = StringTable2.GetText(1132837)
                ' Any other plotType leaves Y, T, M and G at their earlier values, while XVar and
                ' YVar below are still copied from them.
                Case Else
            End Select

            .FPT.Labels.XVar = .FPT.Labels.X
            .FPT.Labels.YVar = .FPT.Labels.Y
            .FPT.Labels.XVarDataType = ExportHelpers.GetVarType(.XVar)
            .FPT.Labels.YVarDataType = ExportHelpers.GetVarType(.YVar)
            '------------------------------------------------------------------------------------------------
            AppHelpers.Tick()
            ' The Y array is YRaw whatever the plotType; Choices(0) of the plot settings cell goes
            ' to the builder.
            BootstrapModule.PreparePlotFromArraysAlt(fit, .XRaw, .YRaw, _settingCells(plotGroup).Choices(0), _panelForm)
            AppHelpers.Tick()
        End With
    End Sub

    ''' <summary>
    ''' Works like SetRawPlotLabels but with no plotType choice; Y is labelled from LabTranY, and it
    ''' returns when ShowFuncPlotTrans is 0.
    ''' </summary>
    Private Sub SetTransPlotLabels(ByVal plotGroup As Integer, ByVal editGroup As Integer, ByRef fit As CurveFit.CFitType)
        '----------------------------------------------------
        'Purpose - plot cases vs transformed residuals
        '----------------------------------------------------
        With fit
            '-------------------------------------------------------------------------------------------------
            If .ShowFuncPlotTrans = 0 Then
                Exit Sub
            End If
            .FPT.FuncType = 2
            .FPT.RoutineSet = 3
            .GroupType = 1
            .FPT.EditInteractive = CInt(_settingCells(editGroup).Choices(0))
            .FPT.PlotSubType = _settingCells(plotGroup).SubType
            .FPT.NumRows = .FPT.NumObs

            .FPT.Labels.X = .FPT.LabX

            .FPT.Labels.Y = .FPT.LabTranY

            .FPT.Labels.XVar = .FPT.Labels.X
            .FPT.Labels.YVar = .FPT.Labels.Y

            .FPT.Labels.T = .FPT.Labels.Y & StringTable2.GetText(512479) & .FPT.Labels.X
            .FPT.Labels.G = StringTable2.GetText(26418)
            .FPT.Labels.M = StringTable2.GetText(1132764) & _
                      _modelName & StringTable2.GetText(519221) & .FPT.Mdl0
            ' Only transform number 6 keeps the variable's own data type; any other transform
            ' gives DataKind 0, for X and Y alike.
            .FPT.Labels.XVarDataType = CType(If(.FPT.XTransNo = 6, CInt(ExportHelpers.GetVarType(.XVar)), 0), ValueModule.DataKind)
            .FPT.Labels.YVarDataType = CType(If(.FPT.YTransNo = 6, CInt(ExportHelpers.GetVarType(.YVar)), 0), ValueModule.DataKind)
            '-------------------------------------------------------------------------------------------------
            AppHelpers.Tick()
            ' X stays untransformed (XRaw) while Y is taken from YTran.
            BootstrapModule.PreparePlotFromArraysAlt(fit, .XRaw, .YTran, _settingCells(plotGroup).Choices(0), _panelForm)
            AppHelpers.Tick()
        End With
    End Sub

End Class
End Namespace
