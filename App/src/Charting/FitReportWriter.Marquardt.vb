' Fits model parameters by a bounded Levenberg–Marquardt search, and prepares the raw and
' transformed plots of the fit. All three routines read and write the shared fit record passed by
' reference. The iteration routine builds forward-difference derivatives from repeated residual
' calls, accumulates the gradient and the packed cross-product matrix, then solves damped normal
' equations by Cholesky factorization and clips each step at the parameter bounds. Accepted steps
' lower the damping and rebuild the derivatives, while rejected or unsolvable steps raise it and
' re-solve from the saved matrix. The plot routines only fill labels and plot settings before
' handing the arrays to the shared plotting helper, and each returns at once when its show flag is
' zero.
Namespace Charting

    Partial Friend NotInheritable Class FitReportWriter

        ''' <summary>
        ''' The FixedBound codes drive the whole loop: 0 keeps a parameter out of derivatives and
        ''' steps, 1 lets it move freely, -2 pins it at its lower bound and -1 pins it at its upper
        ''' bound. FBeta is the origin of every trial step, and Jacobian keeps the undamped
        ''' cross-product matrix, so a rejected step can be re-solved with a new lambda without
        ''' recomputing derivatives.
        ''' </summary>
        Private Sub RunMarquardtIterations(ByRef FitEq As CurveFit.CFitType)

            Dim Alpha1 As Double
            Dim Alpha2 As Double
            Dim Sum As Double
            Dim Temp1 As Double
            Dim Temp2 As Double
            Dim savedBeta As Double
            Dim Limit As Double
            Dim CurStep As Double
            Dim Col As Integer
            Dim Col2 As Integer
            Dim Row As Integer
            Dim Row2 As Integer
            Dim NM As Integer

            ' This value serves twice: as the multiplier of the derivative step and as the offset
            ' in the single-precision "unchanged" test further down.
            FitEq.NumEqTests = 10

            ' This is the length of a packed lower triangle, for example 3 parameters give 3*4/2 =
            ' 6 entries.
            FitEq.FPT.NM = FitEq.FPT.NumParms * (FitEq.FPT.NumParms + 1) / 2

            ReDim FitEq.SSCP(FitEq.FPT.NM)
            ReDim FitEq.Jacobian(FitEq.FPT.NM)
            ReDim FitEq.T0(FitEq.FPT.NumParms)
            ReDim FitEq.FPT.Gradient(FitEq.FPT.NumParms)
            ReDim FitEq.StdErr(FitEq.FPT.NumParms)

            ComputeSumsOfSquares(FitEq)

            ' With fewer usable observations than parameters the normal equations cannot be
            ' determined, so the fit stops with an error message.
            If FitEq.FPT.NumNmObs < FitEq.FPT.NumParms Then
                FitEq.FormError = ReportSettings.Messages(588) : Exit Sub
            End If

' Each accepted step returns here, so the damping shrinks and the derivatives are rebuilt at the
' new parameters.
Lab110:

            AppHelpers.Tick()

            ' The net effect is a division of lambda by LambdaIncrease/LambdaDecrease. For
            ' example, factors of 0.4 and 10 turn 0.01 into 0.0004.
            FitEq.Lambda = FitEq.LambdaDecrease * FitEq.Lambda / FitEq.LambdaIncrease

            AppHelpers.Tick()

            ' This keeps the current sum of squares as the baseline that a trial step must beat.
            FitEq.FPT.SumSquares = FitEq.FPT.SSError

            If FitEq.ShowIters = 1 Then
                PlotIter(FitEq)

                FitEq.Iter(FitEq.NumIterLines).IterType = 0
                FitEq.Iter(FitEq.NumIterLines).Iteration = FitEq.Iteration
                FitEq.Iter(FitEq.NumIterLines).Discrepancy = FitEq.FPT.SumSquares
                FitEq.Iter(FitEq.NumIterLines).Lambda = FitEq.Lambda
                ReDim FitEq.Iter(FitEq.NumIterLines).Beta(FitEq.FPT.NumParms)

                For Col = 1 To FitEq.FPT.NumParms
                    FitEq.Iter(FitEq.NumIterLines).Beta(Col) = FitEq.FPT.Beta(Col)
                Next Col
            End If

            ' ReDim zeroes both accumulators before this iteration's sums are built.
            ReDim FitEq.FPT.Gradient(FitEq.FPT.NumParms)
            ReDim FitEq.SSCP(FitEq.FPT.NM)

            FitEq.StorePred = 0

            ' ComputeResidual reads FitEq.Row as its cursor and stores each row's residuals, which
            ' the derivative loop below reuses.
            For FitEq.Row = 1 To FitEq.FPT.NumObs

                If FitEq.Row Mod 100 = 0 Then
                    AppHelpers.Tick()
                End If

                ComputeResidual(FitEq)

            Next FitEq.Row

            ' With PrecDbl near 2.2E-16 the step is about 10 * 1.49E-8 = 1.49E-7.
            FitEq.FPT.DerivStep = FitEq.NumEqTests * Math.Sqrt(FitEq.PrecDbl)

            For FitEq.Row = 1 To FitEq.FPT.NumObs

                If FitEq.Row Mod 50 = 0 Then
                    AppHelpers.Tick()
                End If

                ' ComputeResidual overwrites the stored residuals while parameters are perturbed,
                ' so the unperturbed values are kept here and written back afterwards.
                Temp1 = FitEq.ResidTran(FitEq.Row)
                Temp2 = FitEq.ResidRaw(FitEq.Row)

                For Col = 1 To FitEq.FPT.NumParms

                    '10-07-82 Use forward difference formula for derivatives
                    If FitEq.FPT.FixedBound(Col) <> 0 Then

                        savedBeta = FitEq.FPT.Beta(Col)
                        ' The step grows with the parameter's size but stays nonzero at zero. For
                        ' example, beta 100 with step 1.49E-7 gives about 1.49E-5.
                        Sum = FitEq.FPT.DerivStep * (Math.Abs(savedBeta) + FitEq.FPT.DerivStep)
                        FitEq.FPT.Beta(Col) = FitEq.FPT.Beta(Col) + Sum

                        ComputeResidual(FitEq)

                        ' The value -1.7E+308 marks a residual that could not be computed, and no
                        ' derivative is taken from it.
                        If Not (FitEq.ResidTran(FitEq.Row) = -1.7E+308) And Not (Temp1 = -1.7E+308) Then
                            ' Residual minus perturbed residual over the step gives the model's
                            ' derivative for this row. StdErr is used here as the derivative row.
                            FitEq.StdErr(Col) = (Temp1 - FitEq.ResidVal) / Sum
                        End If

                        ' Restoring the parameter keeps later columns' derivatives taken at the
                        ' same base point.
                        FitEq.FPT.Beta(Col) = savedBeta

                    End If

                Next Col

                FitEq.ResidVal = Temp1

                FitEq.ResidTran(FitEq.Row) = Temp1
                FitEq.ResidRaw(FitEq.Row) = Temp2

                If FitEq.ResidTran(FitEq.Row) <> -1.7E+308 Then

                    For Col = 1 To FitEq.FPT.NumParms

                        FitEq.FPT.Gradient(Col) = FitEq.FPT.Gradient(Col) - FitEq.StdErr(Col) * FitEq.ResidVal
                        ' Packed row start: entry (Col, Col2) sits at Col*(Col-1)/2 + Col2, so (3,
                        ' 2) lands at 3 + 2 = 5.
                        Row2 = (Col * (Col - 1)) / 2

                        For Col2 = 1 To Col

                            FitEq.SSCP(Row2 + Col2) = FitEq.SSCP(Row2 + Col2) + FitEq.StdErr(Col) * FitEq.StdErr(Col2)

                        Next Col2

                    Next Col

                End If

            Next FitEq.Row

            ' The counter is incremented before the step is known to succeed, and both exit paths
            ' below decrement it again.
            FitEq.Iteration = FitEq.Iteration + 1

            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, ReportSettings.Messages(589) & StringTable2.GetText(50052) & FitEq.Iteration)
            AppHelpers.Tick()

            ' This saves the undamped matrix, so the damping at Lab300 can be reapplied from
            ' scratch whenever lambda changes.
            For NM = 1 To FitEq.FPT.NM
                FitEq.Jacobian(NM) = FitEq.SSCP(NM)
            Next NM

            For Col = 1 To FitEq.FPT.NumParms
                FitEq.FBeta(Col) = FitEq.FPT.Beta(Col)
            Next Col

            For Col = 1 To FitEq.FPT.NumParms

                If FitEq.FPT.FixedBound(Col) < 0 Then

                    ' Adding 1.5 turns -2 into -0.5 and -1 into +0.5. A parameter at its lower
                    ' bound is released when its gradient is negative, and one at its upper bound
                    ' when its gradient is positive; in both cases the downhill step -Gradient
                    ' points back inside the bounds.
                    If (FitEq.FPT.FixedBound(Col) + 1.5) * FitEq.FPT.Gradient(Col) > 0 Then

                        FitEq.FPT.FixedBound(Col) = 1

                        If FitEq.ShowIters = 1 Then
                            PlotIter(FitEq)
                            FitEq.Iter(FitEq.NumIterLines).IterType = 1
                            FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(824153) & FitEq.BetaName(Col)
                        End If

                    Else

                        ' A zero gradient component keeps a pinned parameter from pulling on the
                        ' solve.
                        FitEq.FPT.Gradient(Col) = 0

                    End If

                End If

            Next Col

' Rejected or unsolvable steps re-enter here with a larger lambda and reuse the saved matrix and
' gradient.
Lab300:
            AppHelpers.Tick()

            For Col = 1 To FitEq.FPT.NumParms

                ' Diagonal positions of the packed triangle are Col*(Col+1)/2, for example 1, 3
                ' and 6 for three parameters.
                Row2 = (Col * (Col + 1)) / 2
                ' Adding NashPhi*lambda damps even a zero diagonal entry, which plain scaling by
                ' (1+lambda) would leave at zero.
                FitEq.SSCP(Row2) = FitEq.Jacobian(Row2) * (1 + FitEq.Lambda) + FitEq.NashPhi * FitEq.Lambda

                FitEq.T0(Col) = -FitEq.FPT.Gradient(Col)

                If Col > 1 Then
                    Col2 = Col - 1
                    ' This copies the off-diagonal entries of row Col, which sit just before its
                    ' diagonal.
                    For Row = 1 To Col2
                        FitEq.SSCP(Row2 - Row) = FitEq.Jacobian(Row2 - Row)
                    Next Row
                End If

            Next Col

            FitEq.FPT.CantCompute = 0

            CurveFitMath.CholeskyDecompose(FitEq.FPT.NumParms, FitEq.FPT.CantCompute, FitEq.S, FitEq.FPT.FixedBound, FitEq.SSCP)

            ' A failed factorization counts as a rejected step: lambda grows at Lab410 and the
            ' system is solved again.
            If FitEq.FPT.CantCompute <> 0 Then
                If FitEq.ShowIters = 1 Then
                    PlotIter(FitEq)
                    FitEq.Iter(FitEq.NumIterLines).IterType = 1
                    FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(1132536)
                End If
                GoTo Lab410

            End If

            CurveFitMath.CholeskySolve(FitEq.FPT.NumParms, FitEq.FPT.NM, FitEq.S, FitEq.FPT.FixedBound, FitEq.SSCP, FitEq.T0)

            Sum = 0

            ' Only free parameters keep a step component. Sum is the slope of the sum of squares
            ' along the step, and a positive slope skips straight to Lab410.
            For Col = 1 To FitEq.FPT.NumParms
                If FitEq.FPT.FixedBound(Col) <> 1 Then _
                    FitEq.T0(Col) = 0
                Sum = Sum + FitEq.FPT.Gradient(Col) * FitEq.T0(Col)
            Next Col

            If Sum <= 0 Then
                FitEq.StepSize = 1
                CurStep = FitEq.StepSize

                ' The step length starts at 1 and is cut to the largest fraction that keeps every
                ' moving parameter within its bounds.
                For Col = 1 To FitEq.FPT.NumParms
                    Limit = CurStep
                    If FitEq.T0(Col) < 0 Then
                        ' Distance and step size are divided through logs so that a tiny step
                        ' cannot overflow. For example, FBeta 2, lower bound 0 and T0 -4 give
                        ' exp(ln 2 - ln 4) = 0.5, which lands the parameter exactly on 0.
                        Temp1 = Math.Abs(FitEq.LowerBound(Col) - FitEq.FBeta(Col))
                        Temp2 = Math.Abs(FitEq.T0(Col))
                        If Temp1 = 0 Then
                            Limit = 0
                        Else
                            Alpha1 = Math.Log(Temp1)
                            If Temp2 = 0 Then
                                Alpha2 = -1.7E+308
                            Else
                                Alpha2 = Math.Log(Temp2)
                            End If
                            ' Ratios above exp(400) are treated as unbounded.
                            If Alpha1 - Alpha2 < 400 Then
                                Limit = Math.Exp(Alpha1 - Alpha2)
                            Else
                                Limit = 1.7E+308
                            End If
                        End If
                        ' When the parameter already lies beyond the bound, the sign product makes
                        ' the limit negative.
                        Limit = Limit * Math.Sign(FitEq.T0(Col)) * Math.Sign(FitEq.LowerBound(Col) - FitEq.FBeta(Col))
                    ElseIf FitEq.T0(Col) > 0 Then
                        Temp1 = Math.Abs(FitEq.UpperBound(Col) - FitEq.FBeta(Col))
                        Temp2 = Math.Abs(FitEq.T0(Col))
                        If Temp1 = 0 Then
                            Limit = 0
                        Else
                            Alpha1 = Math.Log(Temp1)
                            If Temp2 = 0 Then
                                Alpha2 = -1.7E+308
                            Else
                                Alpha2 = Math.Log(Temp2)
                            End If
                            If Alpha1 - Alpha2 < 400 Then
                                Limit = Math.Exp(Alpha1 - Alpha2)
                            Else
                                Limit = 1.7E+308
                            End If
                        End If
                        Limit = Limit * Math.Sign(FitEq.T0(Col)) * Math.Sign(FitEq.UpperBound(Col) - FitEq.FBeta(Col))
                    End If
                    ' A zero or negative limit cuts the whole step to that length for every
                    ' parameter.
                    If CurStep >= Limit Then _
                        CurStep = Limit
                Next Col

                If CurStep < FitEq.StepSize AndAlso FitEq.ShowIters = 1 Then
                    PlotIter(FitEq)
                    FitEq.Iter(FitEq.NumIterLines).IterType = 1
                    FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(824190) & CSng(CurStep) & StringTable2.GetText(824231)
                End If

                Col2 = 0

                For Col = 1 To FitEq.FPT.NumParms
                    If FitEq.FPT.FixedBound(Col) <> 0 Then
                        FitEq.FPT.Beta(Col) = FitEq.FBeta(Col) + CurStep * FitEq.T0(Col)
                        ' Adding 10 before the Single comparison makes the test roughly relative
                        ' to 10 for small values. For example, 0.5 moved by 1E-9 compares equal,
                        ' so it is counted as unchanged and reset to FBeta.
                        If CSng(FitEq.FPT.Beta(Col) + FitEq.NumEqTests) = CSng(FitEq.FBeta(Col) + FitEq.NumEqTests) Then
                            FitEq.FPT.Beta(Col) = FitEq.FBeta(Col)
                            Col2 = Col2 + 1
                        End If
                    End If
                Next Col

                ' When the count of unchanged parameters equals NumParms minus NumParmsNotMasked,
                ' the loop ends with the counter restored.
                If Col2 = FitEq.FPT.NumParms - FitEq.FPT.NumParmsNotMasked Then

                    If FitEq.ShowIters = 1 Then
                        PlotIter(FitEq)
                        FitEq.Iter(FitEq.NumIterLines).IterType = 1
                        FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(725382)
                        PlotIter(FitEq)
                        FitEq.Iter(FitEq.NumIterLines).IterType = 1
                        FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(50052)
                    End If

                    FitEq.Iteration = FitEq.Iteration - 1
                    Exit Sub

                Else

                    ' Hitting the iteration limit returns the last accepted parameters, which are
                    ' kept in FBeta.
                    If FitEq.Iteration > FitEq.MaxIters Then

                        FitEq.Iteration = FitEq.Iteration - 1

                        For Col = 1 To FitEq.FPT.NumParms
                            FitEq.FPT.Beta(Col) = FitEq.FBeta(Col)
                        Next Col

                        If FitEq.ShowIters = 1 Then
                            PlotIter(FitEq)
                            FitEq.Iter(FitEq.NumIterLines).IterType = 1
                            FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(725435)
                            PlotIter(FitEq)
                            FitEq.Iter(FitEq.NumIterLines).IterType = 1
                            FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(50052)
                        End If

                        Exit Sub


                    Else

                        ' The sum of squares is recomputed at the trial parameters, and
                        ' CantCompute reports failure.
                        ComputeSumsOfSquares(FitEq)

                        If FitEq.FPT.CantCompute <> 0 Then
                            FitEq.FormError = ReportSettings.Messages(590)
                            Exit Sub

                        End If

                        ' A lower sum accepts the step. Free parameters that ended within a
                        ' relative PrecDbl of a bound are then pinned before derivatives are
                        ' rebuilt.
                        If FitEq.FPT.SSError < FitEq.FPT.SumSquares Then

                            For Col = 1 To FitEq.FPT.NumParms

                                If FitEq.FPT.FixedBound(Col) > 0 Then

                                    If FitEq.FPT.Beta(Col) - FitEq.LowerBound(Col) <= FitEq.PrecDbl * (Math.Abs(FitEq.LowerBound(Col)) + FitEq.PrecDbl) Then

                                        If FitEq.ShowIters = 1 Then
                                            PlotIter(FitEq)
                                            FitEq.Iter(FitEq.NumIterLines).IterType = 1
                                            FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(1132617) & FitEq.BetaName(Col)
                                        End If

                                        FitEq.FPT.FixedBound(Col) = -2

                                    End If

                                    If FitEq.UpperBound(Col) - FitEq.FPT.Beta(Col) <= FitEq.PrecDbl * (Math.Abs(FitEq.UpperBound(Col)) + FitEq.PrecDbl) Then

                                        If FitEq.ShowIters = 1 Then
                                            PlotIter(FitEq)
                                            FitEq.Iter(FitEq.NumIterLines).IterType = 1
                                            FitEq.Iter(FitEq.NumIterLines).Text = StringTable2.GetText(1132670) & FitEq.BetaName(Col)
                                        End If

                                        FitEq.FPT.FixedBound(Col) = -1

                                    End If

                                End If

                            Next Col

                            GoTo Lab110

                        End If

                    End If

                End If

            End If

' Beta still holds the trial values here, but the next solve restarts from FBeta.
Lab410:

            FitEq.Lambda = FitEq.Lambda * FitEq.LambdaIncrease
            ' A zero lambda would stay zero under multiplication, so it is seeded with PrecDbl.
            If FitEq.Lambda <= 0 Then _
                FitEq.Lambda = FitEq.PrecDbl

            GoTo Lab300

        End Sub 'RunMarquardtIterations

        ''' <summary>
        ''' Plot 0 titles the raw data with the confidence percentage, and Plot 1 labels it with
        ''' TranX. Other values of Plot leave the Y, title, model and group labels as they were.
        ''' </summary>
        Private Sub PrepareRawPlot(ByVal Plot As Integer, ByVal Index1 As Integer, ByVal Index2 As Integer, ByRef FitEq As CurveFit.CFitType, ByVal TranX As String)

            If FitEq.ShowFuncPlotRaw = 0 Then Exit Sub

            FitEq.FPT.FuncType = 1
            FitEq.FPT.RoutineSet = 3

            FitEq.GroupType = 1
            ' Interactive editing comes from the cell at Index2, while the subtype and plot
            ' properties come from the cell at Index1.
            FitEq.FPT.EditInteractive = CInt(Cells(Index2).PlotPropertiesArray(0))
            FitEq.FPT.PlotSubType = Cells(Index1).PlotSubType

            FitEq.FPT.NumRows = FitEq.FPT.NumObs

            FitEq.FPT.Labels.X = FitEq.FPT.LabX

            Dim AlphaStr As String
            Select Case Plot
                Case 0
                    FitEq.FPT.Labels.Y = FitEq.FPT.LabY
                    ' The percentage is the width between the two alpha levels, for example 100 *
                    ' (0.975 - 0.025) = 95.
                    AlphaStr = CStr(100 * (FitEq.FPT.AlphaU - FitEq.FPT.AlphaL))
                    FitEq.FPT.Labels.T = FitEq.FPT.Labels.Y & StringTable2.GetText(512479) & FitEq.FPT.Labels.X & StringTable2.GetText(1075192) & AlphaStr & StringTable2.GetText(1132723)
                    FitEq.FPT.Labels.M = StringTable2.GetText(1132764) & _modelLabel & StringTable2.GetText(519221) & FitEq.FPT.Mdl0
                    FitEq.FPT.Labels.G = StringTable2.GetText(26418)
                Case 1
                    FitEq.FPT.Labels.Y = StringTable2.GetText(1132781) & TranX
                    FitEq.FPT.Labels.T = FitEq.FPT.Labels.Y & StringTable2.GetText(512479) & FitEq.FPT.Labels.X
                    FitEq.FPT.Labels.M = StringTable2.GetText(1132802) & FitEq.FPT.Mdl0
                    FitEq.FPT.Labels.G = StringTable2.GetText(26418)
                    FitEq.FPT.Labels.T2 = StringTable2.GetText(1132837)
            End Select

            FitEq.FPT.Labels.XVar = FitEq.FPT.Labels.X
            FitEq.FPT.Labels.YVar = FitEq.FPT.Labels.Y
            FitEq.FPT.Labels.XVarDataType = ExportHelpers.GetVarType(FitEq.XVar)

            FitEq.FPT.Labels.YVarDataType = ExportHelpers.GetVarType(FitEq.YVar)
            AppHelpers.Tick()

            ' Both axes are passed untransformed, XRaw against YRaw.
            BootstrapModule.PreparePlotFromArraysAlt(FitEq, FitEq.XRaw, FitEq.YRaw, Cells(Index1).PlotPropertiesArray(0), _panelForm)
            AppHelpers.Tick()

        End Sub 'PrepareRawPlot

        ''' <summary>
        ''' Plots the transformed Y values against the untransformed X array, with labels built from
        ''' LabTranY.
        ''' </summary>
        Private Sub PrepareTransformedPlot(ByVal Index1 As Integer, ByVal Index2 As Integer, ByRef FitEq As CurveFit.CFitType)

            If FitEq.ShowFuncPlotTrans = 0 Then Exit Sub

            FitEq.FPT.FuncType = 2
            FitEq.FPT.RoutineSet = 3

            FitEq.GroupType = 1
            FitEq.FPT.EditInteractive = CInt(Cells(Index2).PlotPropertiesArray(0))
            FitEq.FPT.PlotSubType = Cells(Index1).PlotSubType

            FitEq.FPT.NumRows = FitEq.FPT.NumObs

            FitEq.FPT.Labels.X = FitEq.FPT.LabX
            FitEq.FPT.Labels.Y = FitEq.FPT.LabTranY

            FitEq.FPT.Labels.XVar = FitEq.FPT.Labels.X
            FitEq.FPT.Labels.YVar = FitEq.FPT.Labels.Y

            FitEq.FPT.Labels.T = FitEq.FPT.Labels.Y & StringTable2.GetText(512479) & FitEq.FPT.Labels.X
            FitEq.FPT.Labels.G = StringTable2.GetText(26418)
            FitEq.FPT.Labels.M = StringTable2.GetText(1132764) & _modelLabel & StringTable2.GetText(519221) & FitEq.FPT.Mdl0
            ' A real data type is reported only when the transform number is 6; otherwise kind 0
            ' is used.
            FitEq.FPT.Labels.XVarDataType = CType(If(FitEq.FPT.XTransNo = 6, CInt(ExportHelpers.GetVarType(FitEq.XVar)), 0), ValueModule.DataKind)
            FitEq.FPT.Labels.YVarDataType = CType(If(FitEq.FPT.YTransNo = 6, CInt(ExportHelpers.GetVarType(FitEq.YVar)), 0), ValueModule.DataKind)
            AppHelpers.Tick()

            BootstrapModule.PreparePlotFromArraysAlt(FitEq, FitEq.XRaw, FitEq.YTran, Cells(Index1).PlotPropertiesArray(0), _panelForm)
            AppHelpers.Tick()

        End Sub 'PrepareTransformedPlot

    End Class

End Namespace
