' Fits parameters by damped least squares with bounds: each outer iteration builds a
' finite-difference derivative row for every data row, sums the gradient into Residuals and the
' packed lower triangle of the normal matrix into WorkMatrix, then tries steps with Cholesky
' factoring. A rejected trial raises MarquardtLambda and rebuilds from the saved NormalMatrix. An
' accepted trial lowers MarquardtLambda and starts a new iteration. ParameterStatus tracks each
' parameter: 0 fixed, 1 free, negative held at a bound. The solver ends when no free parameter
' moves, when MaxIterations is passed, or with a Message on failure.
Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

    Private Sub Solve()
        'create space and assign constants
        ThirdCode = 10

        ' Size of a packed symmetric matrix; ParameterCount 3 gives 6. Arrays are used from index 1.
        PackedSize = CInt(ParameterCount * (ParameterCount + 1) / 2)

        WorkMatrix = New Double(PackedSize) {}
        NormalMatrix = New Double(PackedSize) {}

        SolveVector = New Double(ParameterCount) {}
        Residuals = New Double(ParameterCount) {}
        Multipliers = New Double(ParameterCount) {}

        ComputeSummary()

        ' With fewer usable rows than parameters the normal matrix cannot be positive definite, so
        ' the solver stops before iterating.
        If UsedRowCount < ParameterCount Then
            Message = ReportSettings.Messages(588)
            Return
        End If

NextIteration:

        ' Runs on first entry and after every accepted step, scaling MarquardtLambda by Decay over
        ' Damping.
        MarquardtLambda = Decay * MarquardtLambda / Damping

        AppHelpers.Tick()

        ' The start point's sum of squares is kept so the trial point can be accepted only if it
        ' is strictly lower.
        PreviousResidualSS = ResidualSS

        WriteResultTable()

        ' Residuals and WorkMatrix are sums over rows, so they must be cleared before each new
        ' pass.
        Residuals = New Double(ParameterCount) {}

        WorkMatrix = New Double(PackedSize) {}

        ParseLabels()

        IsCollecting = 0

        ' The second pass reads RowResiduals as the unperturbed residuals, so this pass must first
        ' fill them at the current ParameterValues.
        For CurrentIndex = 1 To LastIndex
            If CurrentIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentIndex))
            End If
            ProcessRow()
        Next

        ' The relative step is ThirdCode times the square root of Radius; Radius 1E-8 gives
        ' 10*0.0001=0.001.
        RelativeStep = ThirdCode * Math.Sqrt(Radius)
        For CurrentIndex = 1 To LastIndex
            If CurrentIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentIndex))
            End If
            UnperturbedResidual = RowResiduals(CurrentIndex)

            ' Fixed parameters (status 0) get no derivative and keep their previous Multipliers
            ' entry.
            For PerturbedIndex = 1 To ParameterCount
                If ParameterStatus(PerturbedIndex) <> 0.0 Then
                    UnperturbedParameter = ParameterValues(PerturbedIndex)

                    ' The step grows with the parameter's size: RelativeStep 0.001 and UnperturbedParameter 2 give
                    ' 0.001*2.001=0.002001.
                    DifferenceStep = RelativeStep * (Math.Abs(UnperturbedParameter) + RelativeStep)

                    ParameterValues(PerturbedIndex) = ParameterValues(PerturbedIndex) + DifferenceStep

                    ' The current row is evaluated again with one parameter shifted; the
                    ' derivative is taken from CurrentResidual as ProcessRow leaves it.
                    ParseLabels()
                    ProcessRow()

                    ' The derivative is stored only when the perturbed row residual is not the
                    ' -1.7E+308 value and the row's magnitude is not Ratio.
                    If RowResiduals(CurrentIndex) <> -1.7E+308 And Math.Abs(UnperturbedResidual) <> Ratio Then
                        Multipliers(PerturbedIndex) = (UnperturbedResidual - CurrentResidual) / DifferenceStep
                    End If
                    ' Restoring the exact saved value keeps the next parameter's difference free
                    ' of this shift.
                    ParameterValues(PerturbedIndex) = UnperturbedParameter
                End If
            Next

            ' The perturbed ProcessRow calls may overwrite CurrentResidual and RowResiduals, so
            ' both are reset to the unperturbed value.
            CurrentResidual = UnperturbedResidual
            RowResiduals(CurrentIndex) = UnperturbedResidual

            ' Rows whose residual magnitude equals Ratio add nothing to the gradient or the
            ' matrix.
            If Math.Abs(RowResiduals(CurrentIndex)) <> Ratio Then
                For CharCode = 1 To ParameterCount
                    Residuals(CharCode) = Residuals(CharCode) - Multipliers(CharCode) * CurrentResidual
                    ' Row CharCode of the packed lower triangle starts after
                    ' CharCode*(CharCode-1)/2 entries, so element (3,2) is at 3+2=5.
                    PackedOffset = CInt(CharCode * (CharCode - 1) / 2)

                    For Version = 1 To CharCode
                        WorkMatrix(PackedOffset + Version) = WorkMatrix(PackedOffset + Version) + Multipliers(CharCode) * Multipliers(Version)
                    Next
                Next
            End If
        Next

        AppHelpers.Tick()

        IterationCount += 1

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, ReportSettings.Messages(589) & StringTable2.GetText(50052) & CStr(IterationCount))

        AppHelpers.Tick()

        'set up the variables
        For CharCode = 1 To PackedSize
            ' Keep an undamped copy so a failed trial can rebuild with a larger MarquardtLambda without
            ' repeating the row passes.
            NormalMatrix(CharCode) = WorkMatrix(CharCode)
        Next

        For CharCode = 1 To ParameterCount
            ' Every trial step for this iteration starts from these values, so a retry after a
            ' rejection does not build on the rejected point.
            StepStartValues(CharCode) = ParameterValues(CharCode)
        Next

        For CharCode = 1 To ParameterCount
            ' A negative ParameterStatus marks a parameter held at a bound (-2 upper, -1 lower). With
            ' the +1.5 offset, -2 releases it when Residuals is negative and -1 when it is
            ' positive; otherwise its Residuals entry is zeroed so it stays put.
            If ParameterStatus(CharCode) < 0.0 Then
                If (ParameterStatus(CharCode) + 1.5) * Residuals(CharCode) > 0.0 Then
                    ParameterStatus(CharCode) = 1.0
                    If ShowIterations = 1 Then
                        If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                            WriteSummaryTable()
                        End If

                        ReportPrinter.WriteCell(StringTable2.GetText(824153) & Items(CharCode), 0, HeData)
                    End If
                Else
                    Residuals(CharCode) = 0.0
                End If
            End If
        Next

RebuildMatrix:
        AppHelpers.Tick()

        For CharCode = 1 To ParameterCount
            ' CharCode*(CharCode+1)/2 is the diagonal slot; for CharCode 3 it is 6, and that row's
            ' off-diagonals are 5 and 4.
            PackedOffset = CInt(CharCode * (CharCode + 1) / 2)
            ' Damp only the diagonal: for example NormalMatrix 4, MarquardtLambda 0.5, Smoothing 1 gives
            ' 4*1.5+0.5=6.5.
            WorkMatrix(PackedOffset) = NormalMatrix(PackedOffset) * (1 + MarquardtLambda) + Smoothing * MarquardtLambda
            ' The right-hand side is the negated gradient sum; after the solve SolveVector holds
            ' the step.
            SolveVector(CharCode) = -Residuals(CharCode)

            If CharCode > 1 Then
                Rows = CharCode - 1
                For ColumnIndex = 1 To Rows
                    ' Off-diagonal terms are copied undamped, so each retry starts from the same
                    ' NormalMatrix.
                    WorkMatrix(PackedOffset - ColumnIndex) = NormalMatrix(PackedOffset - ColumnIndex)
                Next
            End If
        Next

        DecompositionFailed = 0
        CurveFitMath.CholeskyDecompose(ParameterCount, DecompositionFailed, Height, ParameterStatus, WorkMatrix)

        AppHelpers.Tick()

        ' A failed decomposition falls through to a larger MarquardtLambda and another try.
        If DecompositionFailed <> 0 Then
            If ShowIterations = 1 Then
                If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                    WriteSummaryTable()
                End If
                ReportPrinter.WriteCell(Labels(48), 0, HeData)
            End If
        Else
            ' Reached only when factoring succeeded, so WorkMatrix now holds the factor used to
            ' solve for SolveVector.
            CurveFitMath.CholeskySolve(ParameterCount, PackedSize, Height, ParameterStatus, WorkMatrix, SolveVector)
            AppHelpers.Tick()

            GradientProjection = 0.0
            For CharCode = 1 To ParameterCount
                ' Only free parameters (ParameterStatus = 1) take a step.
                If ParameterStatus(CharCode) <> 1 Then
                    SolveVector(CharCode) = 0.0
                End If
                ' Residuals entries of held parameters were zeroed earlier, so they add nothing
                ' here.
                GradientProjection += Residuals(CharCode) * SolveVector(CharCode) 'projection onto gradient vector
            Next

            ' A positive projection skips the step and goes on to raise MarquardtLambda.
            If GradientProjection <= 0.0 Then
                FullStep = 1.0
                StepFraction = FullStep

                ' Shrink the step fraction StepFraction to the nearest bound any moving parameter
                ' would reach, so ParameterValues never leaves its limits.
                For CharCode = 1 To ParameterCount
                    If SolveVector(CharCode) < 0.0 Then
                        ' The fraction of the step that reaches the bound; start 1, LowerBounds 0
                        ' and SolveVector -4 give (0-1)/-4=0.25.
                        BoundStepFraction = (LowerBounds(CharCode) - StepStartValues(CharCode)) / SolveVector(CharCode) 'dist from UB
                    ElseIf SolveVector(CharCode) > 0.0 Then
                        BoundStepFraction = (UpperBounds(CharCode) - StepStartValues(CharCode)) / SolveVector(CharCode) 'dist from LB
                    End If
                    ' The smallest fraction over all moving parameters wins, and a parameter
                    ' already at its bound can cut StepFraction to zero.
                    If SolveVector(CharCode) <> 0.0 AndAlso StepFraction >= BoundStepFraction Then 'We WANT >= to safely force elimination
                        StepFraction = BoundStepFraction
                    End If
                Next

                If StepFraction < FullStep Then
                    If ShowIterations = 1 Then
                        If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                            WriteSummaryTable()
                        End If

                        ReportPrinter.WriteCell(StringTable2.GetText(824190) & CStr(CSng(StepFraction)) & StringTable2.GetText(824231), 0, HeData)
                    End If
                End If

                UnmovedCount = 0
                For CharCode = 1 To ParameterCount
                    If ParameterStatus(CharCode) <> 0.0 Then
                        ParameterValues(CharCode) = StepStartValues(CharCode) + StepFraction * SolveVector(CharCode)
                        ' Values are compared after rounding to Single and adding ThirdCode, so a
                        ' change too small to show at that precision counts as no move and the
                        ' start value is restored.
                        If CSng(ParameterValues(CharCode)) + ThirdCode = CSng(StepStartValues(CharCode)) + ThirdCode Then
                            ParameterValues(CharCode) = StepStartValues(CharCode)
                            UnmovedCount += 1
                        End If
                    End If
                Next

                ' Every non-fixed parameter staying put counts as convergence; IterationCount is
                ' lowered by one before returning.
                If UnmovedCount = ParameterCount - FixedParameterCount Then
                    If ShowIterations = 1 Then
                        If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount - 1 Then
                            WriteSummaryTable()
                        End If

                        ReportPrinter.WriteCell(Labels(22), 0, HeData)
                        ReportPrinter.Commit(HeData)
                    End If
                    IterationCount -= 1
                    Return
                End If

                ' Stop once the iteration count passes MaxIterations.
                If IterationCount > MaxIterations Then
                    ' As in the convergence case, the count is lowered by one; the limit message
                    ' is written only when ShowIterations is 1.
                    IterationCount -= 1
                    If ShowIterations <> 1 Then
                        Return
                    End If
                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount - 1 Then
                        WriteSummaryTable()
                    End If
                    ReportPrinter.WriteCell(Labels(23), 0, HeData)
                    ReportPrinter.Commit(HeData)
                    Return
                End If

                ' Recomputes ResidualSS at the trial ParameterValues for the acceptance test
                ' below.
                ComputeSummary()

                ' DecompositionFailed was zero on entering this branch, so a nonzero value here
                ' comes from ComputeSummary.
                If DecompositionFailed <> 0 Then
                    Message = ReportSettings.Messages(590)
                    Return
                End If

                If ResidualSS < PreviousResidualSS Then
                    For CharCode = 1 To ParameterCount
                        If ParameterStatus(CharCode) > 0.0 Then
                            ' A parameter counts as at its bound within Radius*(|bound|+Radius);
                            ' Radius 0.001 and LowerBounds 5 give 0.005001.
                            If ParameterValues(CharCode) - LowerBounds(CharCode) <= Radius * (Math.Abs(LowerBounds(CharCode)) + Radius) Then
                                If ShowIterations = 1 Then
                                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                                        WriteSummaryTable()
                                    End If

                                    ReportPrinter.WriteCell(Labels(24) & StringTable2.GetText(50052) & Items(CharCode), 0, HeData)
                                End If
                                ' In this code a parameter near its lower bound is held with -2
                                ' and one near its upper bound with -1; if both tests pass, -1 is
                                ' written last and stays.
                                ParameterStatus(CharCode) = -2.0
                            End If
                            If UpperBounds(CharCode) - ParameterValues(CharCode) <= Radius * (Math.Abs(UpperBounds(CharCode)) + Radius) Then
                                If ShowIterations = 1 Then
                                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                                        WriteSummaryTable()
                                    End If

                                    ReportPrinter.WriteCell(Labels(25) & StringTable2.GetText(50052) & Items(CharCode), 0, HeData)
                                End If
                                ParameterStatus(CharCode) = -1.0
                            End If
                        End If
                    Next

                    ' An accepted step starts a full new iteration with fresh derivatives at the
                    ' new ParameterValues.
                    GoTo NextIteration
                End If
            End If
        End If

        ' Reached after a failed decomposition, a non-descent direction or a sum of squares that
        ' did not drop; the larger MarquardtLambda shortens the step and tilts it toward the
        ' gradient.
        MarquardtLambda *= Damping

        ' A MarquardtLambda of zero could never grow by multiplying, so restart it at Radius.
        If MarquardtLambda <= 0.0 Then
            MarquardtLambda = Radius
        End If

        ' Retries reuse NormalMatrix and Residuals, so no row passes are repeated; ParameterValues
        ' left by the rejected trial are replaced from StepStartValues.
        GoTo RebuildMatrix
    End Sub

End Class
End Namespace
