Imports System.Math

Namespace Charting
Module Solver

    ''' <summary>
    ''' Works like differential evolution: s(1) is the start vector from Dat.Betas, s(2..Level) are
    ''' random points around it, and each fold proposes a replacement for every member. The
    ''' criterion is minimized, and Best indexes the member with the lowest Obj seen so far. Fx(0)
    ''' holds the start's criterion and Fx(iter) the best after each fold.
    ''' </summary>
    Public Sub RunSearch(ByRef Dat As StatTypes.EstimationSettings, ByRef F As BRAVATRO.PanelFrm, ByRef Data(,) As Double, _
                                ByRef s() As StatTypes.FBIterType, ByRef Fx() As Double)

        ReDim Fx(Dat.Folds)
        Dim tmp As Double
        Dim Best As Integer
        ' h1 is a one-element trial array, so EvaluateCriterion can score a candidate at index 0
        ' without touching the population s.
        Dim h1 As StatTypes.FBIterType() = New StatTypes.FBIterType(0) {}
        ' s is used from index 1 to Level; element 0 stays unused.
        ReDim s(Dat.Level)
        s(1).Beta = New Double(Dat.BetaCount) {}
        h1(0).Beta = New Double(Dat.BetaCount) {}
        Dim j, i, iter, UP, LP As Integer
        Dim bestCriterion As Double
        Dim Optf As Integer  'Were we successful?
        For j = 1 To Dat.BetaCount
            s(1).Beta(j) = Dat.Betas(j).Beta
        Next j
        '*********************************************************************************** 
        '*
        '*     Calculate the Function Value at the Center
        '*
        '************************************************************************************  
        Best = 1
        With s(1)
            .Obj = EvaluateCriterion(1, Dat, Data, s)
        End With
        bestCriterion = s(1).Obj
        Fx(0) = bestCriterion
        AppHelpers.Tick()

        '*
        '*  Evaluate the Function at Each Trial Point
        '*
        For i = 2 To Dat.Level
            s(i).Beta = New Double(Dat.BetaCount) {}
            s(i) = CType(s(1).Clone, StatTypes.FBIterType)

            For j = 1 To Dat.BetaCount
                ' Uniform perturbation of up to plus or minus Bandwidth times the bound width
                ' around the start. Example: bounds 0..10, Bandwidth 0.1, a start of 5 and a draw
                ' of 0.75 give 5 + 0.5*0.1*10 = 5.5. A coordinate that would leave its bounds
                ' keeps the start value from the clone.
                tmp = s(1).Beta(j) + (2 * RandomSource.NextDouble() - 1) * Dat.Bandwidth * _
                             (Dat.Betas(j).UpperBound - Dat.Betas(j).LowerBound)
                If tmp >= Dat.Betas(j).LowerBound And _
                                  tmp <= Dat.Betas(j).UpperBound Then
                    s(i).Beta(j) = tmp
                End If
            Next j
            With s(i)
                .Obj = EvaluateCriterion(i, Dat, Data, s)
            End With
            ' Strict less-than, so on a tie the earlier member stays best.
            If s(i).Obj < bestCriterion Then
                bestCriterion = s(i).Obj
                Best = i
            End If
        Next i

        ' Fx(1) is written here and written again by the first fold.
        Fx(1) = bestCriterion

        For iter = 1 To Dat.Folds
            ' Dat.Replications follows the fold counter, so after the loop it holds the last fold
            ' that ran.
            Dat.Replications = iter
            RichTextHelper.AppendNote(F.RichTextBox_Notes, StringTable2.GetText(971363) & iter & _
                            StringTable2.GetText(971384) & bestCriterion)
            AppHelpers.Tick()

            Optf = 0
            For i = 1 To Dat.Level
                ' NextDouble*Level lies in [0, Level), and CInt rounds to nearest, so adding 1
                ' gives 1..Level+1, and the clamp folds the top case back. Example: Level 10 and a
                ' draw of 0.97 give 9.7, then 10, then 11, clamped to 10; a draw of 0.02 gives 1.
                ' UP and LP may coincide, which cancels the difference term.
                UP = CInt(CSng(RandomSource.NextDouble() * Dat.Level)) + 1
                If UP > Dat.Level Then UP = Dat.Level
                LP = CInt(CSng(RandomSource.NextDouble() * Dat.Level)) + 1
                If LP > Dat.Level Then LP = Dat.Level

                For j = 1 To Dat.BetaCount
                    ' The candidate moves member i toward the best by Weight and, with probability
                    ' 1 - Tolerance, adds Weight times the difference of two random members.
                    ' Example: Weight 0.5, s(i) 2 and best 4 give 3; with s(UP) 5 and s(LP) 3 it
                    ' becomes 4.
                    tmp = s(i).Beta(j) * (1 - Dat.Weight) + s(Best).Beta(j) * Dat.Weight
                    If RandomSource.NextDouble() > Dat.Tolerance Then
                        tmp += Dat.Weight * (s(UP).Beta(j) - s(LP).Beta(j))
                    End If
                    With Dat.Betas(j)
                        ' Candidates are checked per coordinate. A coordinate outside its bounds
                        ' is not written, so it keeps its current value in h1(0).
                        If tmp >= .LowerBound And tmp <= .UpperBound Then
                            h1(0).Beta(j) = tmp
                        End If
                    End With
                Next j
                With h1(0)
                    .Obj = EvaluateCriterion(0, Dat, Data, h1)
                End With
                ' Greedy replacement: member i changes only when the candidate scores strictly
                ' lower, and Optf counts these replacements for the stopping test.
                If h1(0).Obj < s(i).Obj Then
                    Optf += 1
                    s(i) = CType(h1(0).Clone, StatTypes.FBIterType)
                    If s(i).Obj < bestCriterion Then
                        bestCriterion = s(i).Obj
                        Best = i
                    End If
                End If
            Next i
            Fx(iter) = bestCriterion
            ' A fold with no replacement ends the search, as does a best criterion below
            ' Dat.Variance. Otherwise the search runs all Dat.Folds folds.
            If Optf = 0 Then Exit For
            If bestCriterion < Dat.Variance Then Exit For
        Next iter

        ' Assign beta from the best point
        With s(Best)
            ' The best member's coordinates become the parameter estimates, and its criterion is
            ' kept in Dat.Scale.
            For j = 1 To Dat.BetaCount
                Dat.Betas(j).Beta = .Beta(j)
            Next j
        End With
        Dat.Scale = s(Best).Obj

    End Sub

    ''' <summary>
    ''' Builds the regressor vector for one observation, one entry per parameter, taken from row
    ''' VIndex of Data. Type 1 parameters get a 0/1 indicator of equality with .Discrete, so with
    ''' Discrete 3 a value of 3 gives 1 and 2.5 gives 0. Other types pass the raw value through.
    ''' Values is re-dimensioned on every call.
    ''' </summary>
    Public Sub FillBetaValues(ByRef Obs As Integer, ByRef Data(,) As Double, _
                                ByRef Dat As StatTypes.EstimationSettings, ByRef Values() As Double)
        ReDim Values(Dat.BetaCount)
        Dim j As Integer
        For j = 1 To Dat.BetaCount
            With Dat.Betas(j)
                If .[Type] = 1 Then
                    Values(j) = Data(.VIndex, Obs)
                    If Values(j) = .Discrete Then
                        Values(j) = 1
                    Else
                        Values(j) = 0
                    End If
                Else
                    Values(j) = Data(.VIndex, Obs)
                End If
            End With
        Next j
    End Sub

    ''' <summary>
    ''' Bounded nonlinear least squares. Each outer pass, starting at NewIteration, builds the
    ''' gradient and J'J at the accepted point. The inner Do loop then solves the damped normal
    ''' equations, clips the step to the bounds and accepts it only if the residual sum of squares
    ''' falls; otherwise it raises the damping and retries. History and Notes record the accepted
    ''' criterion and the messages of each iteration, indexed by Dat.Count.
    ''' </summary>
    Public Sub RunFit(ByRef Dat As StatTypes.EstimationSettings, ByRef F As BRAVATRO.PanelFrm, ByRef Data(,) As Double, _
                                ByRef History() As Double, ByRef Notes() As String, ByRef Msg As String)
        Dim Fit, Resid, ResidStep, StepLen, FitStep, FitDummy As Double
        AppHelpers.Tick()
        ReDim History(Dat.Rank)
        ReDim Notes(Dat.Rank)
        Dat.Count = 0
        Dat.Upper = 0
        Dat.[End] = Dat.BetaCount
        Dim OldBeta, Delta, DirDeriv As Double
        Dim k, i As Integer
        Dim HessSave() As Double
        Dim Im1, jj, IJ, Obs As Integer
        Dim Hess() As Double
        Msg = ""
        ' FixedBound codes used throughout: 0 holds a parameter fixed, 1 is free, -2 rests on the
        ' lower bound and -1 on the upper bound. Every nonzero input is first made free, and End
        ' (which starts at BetaCount) loses one, so End ends up counting the fixed parameters.
        For i = 1 To Dat.BetaCount
            With Dat.Betas(i)
                If .FixedBound <> 0 Then
                    .FixedBound = 1
                    Dat.[End] -= 1
                    ' A start value at or below the lower bound is clamped to it.
                    If .Beta <= .LowerBound Then
                        If Dat.Flag = 1 Then
                            Msg = Msg & .BetaName & StringTable2.GetText(824062) & CSng(.Beta) & _
                                StringTable2.GetText(819697) & CSng(.LowerBound) & StringTable2.GetText(172067)
                        End If
                        .Beta = .LowerBound
                        .FixedBound = -2
                    End If
                    If .Beta >= .UpperBound Then
                        If Dat.Flag = 1 Then
                            Msg = Msg & .BetaName & StringTable2.GetText(824062) & CSng(.Beta) & _
                                StringTable2.GetText(819697) & CSng(.UpperBound) & StringTable2.GetText(172067)
                        End If
                        ' A FixedBound of -2 here means the value was just clamped to the lower
                        ' bound and still reaches the upper one, so the bounds are equal or
                        ' crossed. The parameter is then held fixed at the lower bound, and End
                        ' regains one.
                        If .FixedBound > -2 Then
                            .Beta = .UpperBound
                            .FixedBound = -1
                        Else
                            .FixedBound = 0
                            Dat.[End] += 1
                            If Dat.Flag = 1 Then
                                Msg = Msg & StringTable2.GetText(971395) & .BetaName & StringTable2.GetText(971430) & _
                                    CSng(.UpperBound) & StringTable2.GetText(172067)
                            End If
                        End If
                    End If
                End If
                ' FBeta stores the base point that each step is measured from.
                .FBeta = .Beta
            End With
        Next i
        Dat.[Step] = 10
        ' Start is the size of a packed lower triangle with BetaCount rows; with 3 parameters it
        ' is 6. Entry (row r, column c <= r) is stored at r(r-1)/2 + c, so the diagonals sit at
        ' r(r+1)/2.
        Dat.Start = CInt(Dat.BetaCount * (Dat.BetaCount + 1) / 2)
        ReDim Hess(Dat.Start)
        ReDim HessSave(Dat.Start)
        ComputeGradientStats(Dat, F, Data, Resid, FitDummy)
        ' With fewer usable observations than parameters the normal equations are underdetermined,
        ' so the fit stops with a message.
        If Dat.UsedCount < Dat.BetaCount Then
            Dat.Suffix = ReportSettings.Messages(588)
            Exit Sub
        End If

NewIteration:
        ' The damping Minimum is multiplied by Maximum/Mean2 at the start of each accepted
        ' iteration, and by Mean2 after each failed trial further down.
        Dat.Minimum = Dat.Maximum * Dat.Minimum / Dat.Mean2
        ' AcceptedResidualSS keeps the criterion at the accepted point, and a trial point is accepted only when
        ' ResidualSS falls below it.
        Dat.AcceptedResidualSS = Dat.ResidualSS
        AppHelpers.Tick()
        History(Dat.Count) = Dat.AcceptedResidualSS
        Notes(Dat.Count) = Msg
        Msg = ""
        ' Hess is cleared so that J'J can be accumulated fresh.
        ReDim Hess(Dat.Start)
        For i = 1 To Dat.BetaCount
            Dat.Betas(i).Gradient = 0
        Next i
        ' Threshold is the relative finite-difference step. Delta scales it by |beta| + Threshold
        ' so that a zero parameter still moves. Example: Threshold 0.001 and beta 2 give Delta
        ' 0.002001.
        Dat.Threshold = Dat.[Step] * Sqrt(Dat.Intercept2)
        For Obs = 1 To Dat.Column
            If Obs Mod 100 = 0 Then
                RichTextHelper.AppendNote(F.RichTextBox_Notes, StringTable2.GetText(971463) & Dat.Count & _
                                StringTable2.GetText(971498) & Obs)
                AppHelpers.Tick()
            End If
            ' This is the base fit and residual for the observation. Only parameters that are not
            ' fixed get a fresh derivative below.
            EvaluateFitAndResidual(1, Obs, Dat, Data, Fit, Resid)
            For i = 1 To Dat.BetaCount
                If Dat.Betas(i).FixedBound <> 0 Then
                    OldBeta = Dat.Betas(i).Beta
                    Delta = Dat.Threshold * (Abs(OldBeta) + Dat.Threshold)
                    Dat.Betas(i).Beta = Dat.Betas(i).Beta + Delta
                    EvaluateFitAndResidual(1, Obs, Dat, Data, FitStep, ResidStep)
                    If ResidStep <> -1.7E+308 And Resid <> -1.7E+308 Then
                        ' Since Resid = y - Fit, (Resid - ResidStep)/Delta equals (FitStep -
                        ' Fit)/Delta, the forward-difference derivative of the fit, which StdErr
                        ' holds for the current observation. The -1.7E+308 sentinel marks
                        ' observations outside Indices, and these get no derivative.
                        Dat.Betas(i).StdErr = (Resid - ResidStep) / Delta
                    End If
                    ' Restoring the old value makes each later parameter's difference start from
                    ' the base point.
                    Dat.Betas(i).Beta = OldBeta
                End If
            Next i
            AppHelpers.Tick()
            If Resid <> -1.7E+308 Then
                For i = 1 To Dat.BetaCount
                    With Dat.Betas(i)
                        ' Gradient accumulates -J'r, and Hess accumulates the packed J'J row by
                        ' row. For i = 3 the row begins after IJ = 3 and fills entries 4..6, with
                        ' entry 6 as the diagonal.
                        .Gradient = .Gradient - .StdErr * Resid
                        IJ = CInt(i * (i - 1) / 2)
                        For jj = 1 To i
                            Hess(IJ + jj) = Hess(IJ + jj) + .StdErr * Dat.Betas(jj).StdErr
                        Next jj
                    End With
                Next i
            End If
        Next Obs
        Dat.Count += 1
        RichTextHelper.AppendNote(F.RichTextBox_Notes, StringTable2.GetText(971463) & Dat.Count)
        AppHelpers.Tick()
        For i = 1 To Dat.Start
            HessSave(i) = Hess(i)
        Next i
        For i = 1 To Dat.BetaCount
            With Dat.Betas(i)
                .FBeta = .Beta
            End With
        Next i
        For i = 1 To Dat.BetaCount
            With Dat.Betas(i)
                ' A parameter on a bound is freed when the descent direction -Gradient points back
                ' into the feasible range. For -2 the factor -0.5 makes the test Gradient < 0, and
                ' for -1 the factor 0.5 makes it Gradient > 0. Otherwise its gradient is zeroed so
                ' the step leaves it on the bound.
                If .FixedBound < 0 Then
                    If (.FixedBound + 1.5) * .Gradient > 0 Then
                        .FixedBound = 1
                        If Dat.Flag = 1 Then
                            Msg = Msg & StringTable2.GetText(824153) & .BetaName & StringTable2.GetText(172067)
                        End If
                    Else
                        .Gradient = 0
                    End If
                End If
            End With
        Next i

        ' Each pass forms the damped normal equations from HessSave. The loop repeats until a step
        ' is accepted, the fit converges or the iteration cap is reached.
        Do
            For i = 1 To Dat.BetaCount
                With Dat.Betas(i)
                    IJ = CInt(i * (i + 1) / 2)
                    ' Diagonal damping: the J'J diagonal times (1 + Minimum), plus Offset*Minimum.
                    ' The off-diagonals of row i, at IJ-1 down to IJ-i+1, are copied unchanged,
                    ' which replaces the in-place factor left by the previous try.
                    Hess(IJ) = HessSave(IJ) * (1 + Dat.Minimum) + Dat.Offset * Dat.Minimum
                    .T = -.Gradient
                    If i > 1 Then
                        Im1 = i - 1
                        For k = 1 To Im1
                            Hess(IJ - k) = HessSave(IJ - k)
                        Next k
                    End If
                End With
            Next i
            ' CholeskyFactor sets SingularFlag to 1 on a non-positive pivot of a free parameter. A
            ' failed factor then only raises the damping further down.
            Dat.SingularFlag = 0
            AppHelpers.Tick()
            CholeskyFactor(Dat, Hess)
            If Dat.SingularFlag <> 0 Then
                If Dat.Flag = 1 Then
                    Msg = Msg & StringTable2.GetText(725700)
                End If
            Else
                ' T now holds the solution of the damped system whose right side is -Gradient.
                SolveWithCholeskyFactor(Dat, Hess)
                DirDeriv = 0
                For i = 1 To Dat.BetaCount
                    With Dat.Betas(i)
                        ' Components that are not free (fixed or on a bound) are forced to zero.
                        ' DirDeriv = Gradient·T must be non-positive for a descent step; otherwise
                        ' the damping is raised.
                        If .FixedBound <> 1 Then
                            .T = 0
                        End If
                        DirDeriv += .Gradient * .T
                    End With
                Next i
                If DirDeriv <= 0 Then
                    ' Lower becomes the largest fraction, up to 1, of the step that stays inside
                    ' every bound. Example: FBeta 2, T 4 and upper bound 3 give StepLen 0.25, so
                    ' the step is cut to a quarter. A zero T component yields 1 and cannot shorten
                    ' the step.
                    Dat.Upper = 1
                    Dat.Lower = Dat.Upper
                    For i = 1 To Dat.BetaCount
                        With Dat.Betas(i)
                            If .T < 0 Then
                                StepLen = (.LowerBound - .FBeta) / .T
                            ElseIf .T > 0 Then
                                StepLen = (.UpperBound - .FBeta) / .T
                            Else
                                StepLen = Dat.Upper
                            End If
                            If Dat.Lower >= StepLen Then
                                Dat.Lower = StepLen
                            End If
                        End With
                    Next i
                    If Dat.Lower < Dat.Upper AndAlso Dat.Flag = 1 Then
                        Msg = Msg & StringTable2.GetText(971509) & CSng(Dat.Lower) & StringTable2.GetText(824231)
                    End If
                    Dat.Status = 0
                    For i = 1 To Dat.BetaCount
                        With Dat.Betas(i)
                            If .FixedBound <> 0 Then
                                .Beta = .FBeta + Dat.Lower * .T
                                ' The comparison rounds to single precision and adds Step, so a
                                ' move too small to show at that resolution counts as no move, and
                                ' the coordinate is reset to FBeta.
                                If CSng(.Beta) + Dat.[Step] = CSng(.FBeta) + Dat.[Step] Then
                                    .Beta = .FBeta
                                    Dat.Status += 1
                                End If
                            End If
                        End With
                    Next i
                    ' Status counts free coordinates that did not move, and BetaCount - End is the
                    ' number of non-fixed parameters. Equality means the step changed nothing, so
                    ' after more than Order iterations the fit stops as converged.
                    If Dat.Status = Dat.BetaCount - Dat.[End] And Dat.Count > Dat.Order Then
                        Msg = StringTable2.GetText(725382)
                        Dat.Count -= 1
                        Exit Do
                    End If
                    ' Dat.Rank caps the iteration count. The decrement makes Count again equal the
                    ' index of the last History entry written.
                    If Dat.Count > Dat.Rank Then
                        Dat.Count -= 1
                        Msg = StringTable2.GetText(725435)
                        Exit Do
                    End If
                    ' The trial point is scored over all observations, and acceptance compares its
                    ' ResidualSS with the accepted one.
                    ComputeGradientStats(Dat, F, Data, Resid, FitDummy)
                    If Dat.SingularFlag <> 0 Then
                        Dat.Suffix = ReportSettings.Messages(590)
                        Exit Sub
                    End If
                    If Dat.ResidualSS < Dat.AcceptedResidualSS Then
                        ' After acceptance, a free parameter within the relative tolerance
                        ' Intercept2*(|bound| + Intercept2) of a bound is marked as resting on it;
                        ' when both tests hold, the upper mark wins.
                        For i = 1 To Dat.BetaCount
                            With Dat.Betas(i)
                                If .FixedBound > 0 Then
                                    If .Beta - .LowerBound <= Dat.Intercept2 * (Abs(.LowerBound) + Dat.Intercept2) Then
                                        If Dat.Flag = 1 Then
                                            Msg = Msg & StringTable2.GetText(971552) & .BetaName & StringTable2.GetText(172067)
                                        End If
                                        .FixedBound = -2
                                    End If
                                    If .UpperBound - .Beta <= Dat.Intercept2 * (Abs(.UpperBound) + Dat.Intercept2) Then
                                        If Dat.Flag = 1 Then
                                            Msg = Msg & StringTable2.GetText(971597) & .BetaName & StringTable2.GetText(172067)
                                        End If
                                        .FixedBound = -1
                                    End If
                                End If
                            End With
                        Next i
                        GoTo NewIteration
                    End If
                End If
            End If
            ' This is reached after a singular factor, an ascent direction or a rejected step. The
            ' damping grows by Mean2 and restarts from Intercept2 if it is no longer positive, and
            ' then the system is solved again from the same base point.
            Dat.Minimum = Dat.Minimum * Dat.Mean2
            If Dat.Minimum <= 0 Then
                Dat.Minimum = Dat.Intercept2
            End If
        Loop

        ' Spread is (sum y)^2 / n, Total is the total minus the residual and mean parts, and
        ' Deviation is Total / CorrectedSS floored at 0. For example, y = 1, 2, 3 gives SumSquaresY 14, CorrectedSS
        ' 2 and Spread 12; a residual sum of 0.5 then gives Total 1.5 and Deviation 0.75.
        Dat.Spread = Dat.SumSquaresY - Dat.CorrectedSS
        Dat.Total = Dat.SumSquaresY - Dat.ResidualSS - Dat.Spread
        Dat.Deviation = Dat.Total / Dat.CorrectedSS
        If Dat.Deviation < 0 Then
            Dat.Deviation = 0
        End If
    End Sub

    ''' <summary>
    ''' Only observations with Indices &gt; 0 are used. ResidualSS gets the residual sum of squares,
    ''' UsedCount the count, SumY sum y, SumSquaresY sum y^2 and CorrectedSS the centered total sum of squares.
    ''' </summary>
    Public Sub ComputeGradientStats(ByRef Dat As StatTypes.EstimationSettings, ByRef F As BRAVATRO.PanelFrm, _
                                ByRef Data(,) As Double, ByRef Resid As Double, ByRef Fit As Double)
        Dat.ResidualSS = 0
        Dat.SingularFlag = 0
        Dat.UsedCount = 0
        Dat.SumSquaresY = 0
        Dat.SumY = 0
        Dim Obs As Integer
        For Obs = 1 To Dat.Column
            If Obs Mod 100 = 0 Then
                AppHelpers.Tick()
            End If
            EvaluateFitAndResidual(1, Obs, Dat, Data, Fit, Resid)
            If Dat.Indices(Obs) > 0 Then
                Dat.UsedCount += 1
                ' A residual of magnitude 1.0E+150 or more adds |r| instead of r^2, which keeps
                ' the sum finite.
                If Abs(Resid) < 1.0E+150 Then
                    Dat.ResidualSS = Dat.ResidualSS + Resid * Resid
                Else
                    Dat.ResidualSS = Dat.ResidualSS + Abs(Resid)
                End If
                Dat.SumY = Dat.SumY + Data(Dat.Size, Obs)
                Dat.SumSquaresY = Dat.SumSquaresY + Data(Dat.Size, Obs) * Data(Dat.Size, Obs)
            End If
        Next Obs
        AppHelpers.Tick()
        If Dat.UsedCount > 0 Then
            ' This is the centered sum of squares: the sum of y^2 minus (sum y)^2/n. For example,
            ' y = 2, 4 gives 20 - 36/2 = 2.
            Dat.CorrectedSS = Dat.SumSquaresY - Dat.SumY * Dat.SumY / Dat.UsedCount
        Else
            Dat.CorrectedSS = 0
        End If
    End Sub

    '***************************************************************************************************************
    Public Function EvaluateCriterion(ByRef TrialIndex As Integer, ByRef Dat As StatTypes.EstimationSettings, _
                            ByRef Data(,) As Double, ByRef Trials() As StatTypes.FBIterType) As Double
        '**************************************************************************************************************
        Dim d2() As Double
        ' Scores the trial vector Trials(TrialIndex) against the response row Dat.Size, using the
        ' error measure that Dat.Precision selects; RunSearch treats lower as better. Only
        ' observations with Indices > 0 count, and every mode except 7 also needs a positive
        ' response. A Precision outside 1..7 returns 0.
        Dim T, criterion As Double
        Dim tmp As Integer
        Dim Cnt As Double
        Dim JindexN As Integer
        Dim NO As Double = 0
        AppHelpers.Tick()
        JindexN = Dat.Size
        Dim i As Integer
        Dim S As Double
        Select Case Dat.Precision
            ' Mode 1 is the mean absolute percentage error. Example: y 2 predicted as 1.5 and y 4
            ' predicted as 5 are both 25% off, so the criterion is 25. With at most one usable
            ' observation it returns 1.7E+308.
            Case 1
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        T = S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials)
                        NO += Abs(T / S)
                        Cnt += 1
                    End If
                Next i
                If Cnt > 1 Then
                    criterion = NO / Cnt * 100
                Else
                    criterion = 1.7E+308
                End If

            ' Mode 2 is the largest absolute percentage error. With no usable observation it stays
            ' at its -1.7E+308 start.
            Case 2
                NO = -1.7E+308
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        T = Abs(S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials)) / S * 100
                        If T > NO Then NO = T
                    End If
                Next i
                criterion = NO

            ' Mode 3 is the median of the percentage errors gathered in d2(1..tmp).
            Case 3
                NO = -1.7E+308 : tmp = 0
                ReDim d2(Dat.Column)
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        tmp += 1
                        d2(tmp) = Abs(S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials)) / S * 100
                    End If
                Next i
                If tmp > 0 Then criterion = StatisticsFunctions.CalculateMedian(tmp, d2) Else criterion = -1.7E+308

            ' Mode 4 sorts the percentage errors and takes the quantile at Dat.Slope.
            Case 4
                NO = -1.7E+308 : tmp = 0
                ReDim d2(Dat.Column)
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        tmp += 1
                        d2(tmp) = Abs(S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials)) / S * 100
                    End If
                Next i
                If tmp > 0 Then
                    RankUtilities.SortValues2(tmp, d2)
                    criterion = Percentiles2.ComputeQuantileDirect(1, Dat.Slope, tmp, d2)
                Else
                    criterion = -1.7E+308
                End If

            ' Mode 5 is the mean absolute error, still taken only over positive responses. Cnt
            ' starts at 0 as a Double.
            Case 5
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        T = S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials)
                        NO = NO + Abs(T)
                        Cnt += 1
                    End If
                Next i
                If Cnt > 1 Then criterion = NO / Cnt Else criterion = 1.7E+308

            ' Mode 6 is the median absolute error over positive responses.
            Case 6
                NO = -1.7E+308 : tmp = 0
                ReDim d2(Dat.Column)
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 And S > 0.0# Then
                        tmp += 1
                        d2(tmp) = Abs(S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials))
                    End If
                Next i
                If tmp > 0 Then criterion = StatisticsFunctions.CalculateMedian(tmp, d2) Else criterion = -1.7E+308

            ' Mode 7 is the quantile at Dat.Slope of the absolute errors. It is the only mode that
            ' also keeps non-positive responses.
            Case 7
                NO = -1.7E+308 : tmp = 0
                ReDim d2(Dat.Column)
                For i = 1 To Dat.Column
                    S = Data(JindexN, i)
                    If Dat.Indices(i) > 0 Then
                        tmp += 1
                        d2(tmp) = Abs(S - ComputeTrialPrediction(TrialIndex, i, Dat, Data, Trials))
                    End If
                Next i
                If tmp > 0 Then
                    RankUtilities.SortValues2(tmp, d2)
                    criterion = Percentiles2.ComputeQuantileDirect(1, Dat.Slope, tmp, d2)
                Else
                    criterion = -1.7E+308
                End If

        End Select

        Return criterion
    End Function

    ''' <summary>
    ''' Computes descriptive statistics of ic.Data(1..VarLevel). With fewer than two values ic is
    ''' left untouched, since the variance divides by VarLevel - 1. q holds the sort order, so
    ''' LowerQuartile and UpperQuartile receive the smallest and largest values. Each hinge and the
    ''' median average the two order statistics that Percentile picks.
    ''' </summary>
    Public Sub ComputeSummaryStats(ByRef ic As StatTypes.BetaItem)
        If ic.VarLevel < 2 Then Exit Sub
        Dim L1, sq As Double
        Dim i As Integer, k1 As Integer, j1 As Integer
        Dim ICnt As Double = ic.VarLevel
        Dim q(ic.VarLevel) As Integer
        RankUtilities.SortIndices2(ic.VarLevel, ic.Data, q)
        ic.LowerQuartile = ic.Data(q(1))
        ic.UpperQuartile = ic.Data(q(ic.VarLevel))
        PlotCalculations.Percentile(0.25, ICnt, k1, j1)
        ic.LowerHingeOfVar = (ic.Data(q(k1)) + ic.Data(q(j1))) / 2
        PlotCalculations.Percentile(0.5, ICnt, k1, j1)
        ic.MedianOfVar = (ic.Data(q(k1)) + ic.Data(q(j1))) / 2
        PlotCalculations.Percentile(0.75, ICnt, k1, j1)
        ic.UpperHingeOfVar = (ic.Data(q(k1)) + ic.Data(q(j1))) / 2
        ic.RangeHinge = ic.UpperHingeOfVar - ic.LowerHingeOfVar
        ic.RangeVar = ic.UpperQuartile - ic.LowerQuartile

        L1 = 0
        Dim vari As Double
        Dim s1 As Double = 0
        For i = 1 To ic.VarLevel
            s1 += ic.Data(i)
        Next i
        ' Example: the values 1, 2, 3, 6 give a mean of 3, variance (4 + 1 + 0 + 9)/3 = 4.67,
        ' StdDev 2.16 and CVVar 72.
        ic.MeanOfVar = s1 / ICnt
        vari = 0
        For i = 1 To ic.VarLevel
            ' L1 sums the absolute deviations from the median, so MeanDevVar is the mean absolute
            ' deviation about the median.
            L1 += Abs(ic.Data(i) - ic.MedianOfVar)
            sq = ic.Data(i) - ic.MeanOfVar
            vari += (sq * sq)
        Next i
        ic.VarVar = vari / (ICnt - 1)
        ic.StdDev = Sqrt(Abs(ic.VarVar))
        ic.MeanDevVar = L1 / ICnt
        ' Each coefficient of variation is set to 0 instead of dividing by a zero median or mean.
        If ic.MedianOfVar <> 0 Then
            ic.CVMedian = 100 * ic.MeanDevVar / ic.MedianOfVar
        Else : ic.CVMedian = 0
        End If
        If ic.MeanOfVar <> 0 Then
            ic.CVVar = 100 * ic.StdDev / ic.MeanOfVar
        Else : ic.CVVar = 0
        End If
    End Sub

    ''' <summary>
    ''' This is the model prediction for trial TrialIndex. Each group n = 1..Block gives (sum x*beta) *
    ''' product of beta^x * product of x^beta. Group 0 only supplies factors applied to the whole
    ''' sum, and groups with a zero location sum drop out. For example, location 2*3 = 6 with
    ''' exponential 1.5^2 = 2.25 gives 13.5.
    ''' </summary>
    Public Function ComputeTrialPrediction(ByRef TrialIndex As Integer, ByRef Obs As Integer, ByRef Dat As StatTypes.EstimationSettings, _
                                ByRef Data(,) As Double, ByRef Trials() As StatTypes.FBIterType) As Double
        Dim n, k As Integer
        ' Row n of Terms holds group n's location sum (column 0), exponential product (column 1)
        ' and power product (column 2). Sums start at 0 and products at 1, and .Group must lie in
        ' 0..Block.
        Dim Terms(Dat.Block, 2) As Double
        Dim X() As Double = Nothing
        Dim Sum As Double
        For n = 0 To Dat.Block
            Terms(n, 0) = 0
            Terms(n, 1) = 1
            Terms(n, 2) = 1
        Next n
        For k = 1 To Dat.BetaCount
            ' X is rebuilt for every k, though only X(k) is read.
            FillBetaValues(Obs, Data, Dat, X)
            With Dat.Betas(k)
                Select Case .[Type]
                    Case 0 'Location
                        Terms(.Group, 0) = Terms(.Group, 0) + X(k) * Trials(TrialIndex).Beta(k)
                    Case 1 'Exponential
                        ' Exponential factors need a positive beta and a nonzero x. With the 0/1
                        ' indicator from FillBetaValues, a match multiplies by beta itself.
                        If Trials(TrialIndex).Beta(k) > 0 And X(k) <> 0.0# Then
                            Terms(.Group, 1) = Terms(.Group, 1) * Trials(TrialIndex).Beta(k) ^ X(k)
                        End If
                    Case Else 'Power
                        ' Power factors skip non-positive x.
                        If X(k) > 0 Then
                            Terms(.Group, 2) = Terms(.Group, 2) * X(k) ^ Trials(TrialIndex).Beta(k)
                        End If
                End Select
            End With
        Next k
        Sum = 0
        For n = 1 To Dat.Block
            If Terms(n, 0) <> 0.0# Then
                Sum += Terms(n, 0) * Terms(n, 1) * Terms(n, 2)
            End If
        Next n
        Return Sum * Terms(0, 1) * Terms(0, 2)
    End Function

    '============================================================================================
    Public Function SafePower(ByRef Mode As Integer, ByRef X As Double, ByRef Y As Double) As Double
        ' Returns a product (Mode 0), X^Y (Mode 1) or Y^X (other modes), computed through
        ' logarithms. A -1.7E+308 in either input passes through as the missing marker.
        ' EvaluateFitAndResidual passes X = beta and Y = x, so other modes yield x^beta.
        Dim Thrshld As Double = 1.0E+50
        Dim LYt, YLt, S As Double
        If X = -1.7E+308 Or Y = -1.7E+308 Then
            S = -1.7E+308
        Else
            Select Case Mode
                Case 0
                    'Doing product
                    If X = 0.0# Or Y = 0.0# Then
                        S = 0.0#
                    Else
                        ' Mode 0 multiplies the magnitudes as exp(log|X| + log|Y|) and then flips
                        ' the sign once per negative factor. For example, X = -2 and Y = 3 give
                        ' exp(log 6) = 6, which is negated to -6. A zero factor returns 0 before
                        ' any logarithm is taken.
                        LYt = Log(Abs(X))
                        YLt = Log(Abs(Y))
                        S = LYt + YLt
                        If S > Thrshld Then
                            S = Thrshld
                        Else
                            S = Exp(S)
                        End If
                        If Sign(Y) < 0 Then S = -S
                        If Sign(X) < 0 Then S = -S
                    End If

                Case 1
                    'Doing the power
                    Select Case Y
                        Case 0
                            S = 1.0#
                        Case 1
                            S = X
                        Case 2
                            S = SafePower(0, X, X)
                        Case Else
                            ' For other exponents a non-positive base uses |X| and returns a
                            ' negative result. For example, X = -2 and Y = 3 give -exp(3 log 2) =
                            ' -8.
                            If X > 0 Then
                                S = Log(X) * Y
                                If S < Thrshld Then
                                    S = Exp(S)
                                Else
                                    S = Thrshld
                                End If
                            Else
                                S = Log(Abs(X)) * Y
                                If S < Thrshld Then
                                    S = -Exp(S)
                                Else
                                    S = -Thrshld
                                End If
                            End If
                    End Select

                Case Else
                    ' Here Y is the base: 0 gives 0 and 1 gives 1 for any exponent X, and a
                    ' negative base again gives a negative result.
                    Select Case Y
                        Case 0
                            S = 0.0#
                        Case 1
                            S = 1.0#
                        Case Else
                            If Y > 0 Then
                                S = Log(Y) * X
                                If S < Thrshld Then
                                    S = Exp(S)
                                Else
                                    S = Thrshld
                                End If
                            Else
                                S = Log(Abs(Y)) * X
                                If S < Thrshld Then
                                    S = -Exp(S)
                                Else
                                    S = -Thrshld
                                End If
                            End If
                    End Select
            End Select
        End If
        Return S
    End Function

    ''' <summary>
    ''' Reorders a factor's level codes by ColumnIndexes after the call to
    ''' StorageHelper.ResolveIndexMap, converts numeric codes to Double, and chooses the reference
    ''' level. A factor with at most one code is left unchanged.
    ''' </summary>
    Public Sub PrepareFactorLevels(ByRef VV As StatisticalTypes.FactorType)

        If VV.NumCs <= 1 Then Exit Sub

        StorageHelper.ResolveIndexMap(VV.NumCs, VV.Codes, VV.ColumnIndexes, VV.ColumnIndexSet, VV.Var)
        VV.NumLevels = VV.NumCs
        Dim VVV As StatisticalTypes.FactorType = CType(VV.Clone, StatisticalTypes.FactorType)
        Dim iV As Integer
        ReDim VV.Levels(VV.NumCs)
        For iV = 1 To VV.NumCs
            ' Codes are read from the clone VVV because VV.Codes is overwritten position by
            ' position, while the earlier positions may still be needed as sources.
            If IsNumeric(VVV.Codes(VVV.ColumnIndexes(iV))) Then
                VV.Codes(iV) = MathHelper.ReadDouble(VVV.Codes(VVV.ColumnIndexes(iV)))
            Else
                VV.Codes(iV) = VVV.Codes(VVV.ColumnIndexes(iV))
            End If
            VV.Levels(iV) = VV.ColumnIndexes(iV)
        Next iV
        ' With RefFlag 1 the reference is the first code equal to Ref; if none matches and
        ' RefIndex is still 0, the last level is used. Otherwise the last level becomes the
        ' reference, and Ref takes its code.
        If VV.RefFlag = 1 Then
            For iV = 1 To VV.NumCs
                If StatisticsFunctions.AreVariantsEqual(VV.Var.DataType, VV.Ref, VV.Codes(iV)) Then
                    VV.RefIndex = iV
                    Exit For
                End If
            Next iV
            If VV.RefIndex = 0 Then VV.RefIndex = VV.NumCs
        Else
            VV.RefIndex = VV.NumCs
            VV.Ref = VV.Codes(VV.NumCs)
        End If

    End Sub

    ''' <summary>
    ''' Solves L L' t = T in place on the Betas' T fields, with L packed as CholeskyFactor leaves
    ''' it. The first half is forward substitution, with IJ walking through the rows; the second
    ''' half is back substitution. Error holds the reciprocal pivot as scratch. For any parameter
    ''' with FixedBound &lt;= 0 it is 0, so that component comes out 0 and its zero pivot is never
    ''' divided by.
    ''' </summary>
    Public Sub SolveWithCholeskyFactor(ByRef PN As StatTypes.EstimationSettings, ByRef V() As Double)
        Dim i, J, IJ, Ibi As Integer

        If PN.Betas(1).FixedBound > 0 Then
            PN.[Error] = 1 / V(1)
        Else
            PN.[Error] = 0
        End If
        PN.Betas(1).T = PN.Betas(1).T * PN.[Error]
        If PN.BetaCount <> 1 Then
            IJ = 1
            For i = 2 To PN.BetaCount
                With PN.Betas(i)
                    Ibi = i - 1
                    If i Mod 50 = 0 Then
                        AppHelpers.Tick()
                    End If
                    ' For row i the off-diagonals are entries IJ+1..IJ+i-1, and the next entry is
                    ' the diagonal. With i = 3, IJ enters at 3, reads entries 4 and 5, then uses 6
                    ' as the diagonal.
                    For J = 1 To Ibi
                        IJ = IJ + 1
                        .T = .T - V(IJ) * PN.Betas(J).T
                    Next J
                    IJ = IJ + 1
                    If .FixedBound <= 0 Then
                        PN.[Error] = 0
                    Else
                        PN.[Error] = 1 / V(IJ)
                    End If
                    .T = .T * PN.[Error]
                End With
            Next i
            AppHelpers.Tick()
        End If

        ' The last component is divided once more by the last diagonal, V(Start), which begins the
        ' back substitution with L'.
        With PN.Betas(PN.BetaCount)
            If .FixedBound <= 0 Then
                PN.[Error] = 0
            Else
                PN.[Error] = 1 / V(PN.Start)
            End If
            .T = .T * PN.[Error]
        End With
        If PN.BetaCount <> 1 Then
            For i = PN.BetaCount To 2 Step -1
                Ibi = i - 1
                If i Mod 50 = 0 Then
                    AppHelpers.Tick()
                End If
                ' IJ = i(i-1)/2 is the diagonal of row i-1, and IJ+J is entry (i, J); for i = 3
                ' these are 3 and 4..5. Row i's solved value is removed from all earlier
                ' components before component i-1 is divided by its pivot.
                IJ = CInt(i * Ibi / 2)
                With PN.Betas(i)
                    For J = 1 To Ibi
                        PN.Betas(J).T = PN.Betas(J).T - .T * V(IJ + J)
                    Next J
                End With
                With PN.Betas(Ibi)
                    If .FixedBound <= 0 Then
                        PN.[Error] = 0
                    Else
                        PN.[Error] = 1 / V(IJ)
                    End If
                    .T = .T * PN.[Error]
                End With
            Next i
        End If

    End Sub

    Public Sub CholeskyFactor(ByRef PN As StatTypes.EstimationSettings, ByRef V() As Double)
        Dim io, j, i, imj As Integer
        Dim SJ, SI As Integer
        'Decompose the matrix into its Cholesky factor L, stored in the
        '  lower part of the matrix; set the singular flag if the matrix
        '  is not positive definite

        For i = 1 To PN.BetaCount

            ' Works column by column on the packed triangle: SI is the diagonal of column i, and
            ' SJ = j(j-1)/2 + i is entry (j, i).
            SI = CInt(i * (i + 1) / 2)

            If i > 1 Then
                ' Subtracts the dot product of rows j and i over the earlier columns, using
                ' entries (j, i-imj) and (i, i-imj).
                For j = i To PN.BetaCount
                    SJ = CInt(j * (j - 1) / 2 + i)
                    PN.[Error] = V(SJ)
                    io = i - 1
                    For imj = 1 To io
                        PN.[Error] = PN.[Error] - V(SJ - imj) * V(SI - imj)
                    Next imj
                    V(SJ) = PN.[Error]
                Next j
            End If
            ' Fixed or bound-held parameters get a zero column, diagonal included, which removes
            ' them from the system. A positive pivot scales the column by 1/sqrt(pivot), which
            ' leaves sqrt(pivot) on the diagonal. Example: the packed values 4, 2, 3 become 2, 1,
            ' 1.414, since 3 - 1*1 = 2 and sqrt 2 = 1.414.
            If PN.Betas(i).FixedBound <= 0 Then
                PN.[Error] = 0 : V(SI) = 0
            ElseIf V(SI) > 0 Then
                PN.[Error] = 1 / Sqrt(V(SI))
            Else
                PN.SingularFlag = 1
                Exit For
            End If

            For j = i To PN.BetaCount
                SJ = CInt(j * (j - 1) / 2 + i)
                V(SJ) = V(SJ) * PN.[Error]
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Computes the model fit at Dat.Betas for one observation, with the same group structure as
    ''' ComputeTrialPrediction, but every factor goes through SafePower. Location adds beta*x,
    ''' exponential multiplies by beta^x and power multiplies by x^beta. Unlike
    ''' ComputeTrialPrediction, the exponential and power factors are applied whatever the sign of
    ''' beta and x.
    ''' </summary>
    Public Sub EvaluateFitAndResidual(ByRef Mode As Integer, ByRef Obs As Integer, ByRef Dat As StatTypes.EstimationSettings, _
                                        ByRef Data(,) As Double, ByRef Fit As Double, ByRef Resid As Double)
        Dim Thrshld As Double = 1.0E+50
        ' Dat.Index is set to 2 and serves as the upper bound of the second Terms dimension.
        Dat.Index = 2
        Dim n, k As Integer
        Dim Terms(Dat.Block, Dat.Index) As Double
        Dim X() As Double = Nothing
        For n = 0 To Dat.Block
            Terms(n, 0) = 0
            Terms(n, 1) = 1
            Terms(n, 2) = 1
        Next n
        For k = 1 To Dat.BetaCount
            FillBetaValues(Obs, Data, Dat, X)
            With Dat.Betas(k)
                Select Case .[Type]
                    Case 0 'Location
                        Terms(.Group, 0) = Terms(.Group, 0) + SafePower(0, .Beta, X(k))
                    Case 1 'Exponential
                        Terms(.Group, 1) = Terms(.Group, 1) * SafePower(1, .Beta, X(k))
                    Case Else 'Power
                        Terms(.Group, 2) = Terms(.Group, 2) * SafePower(2, .Beta, X(k))
                End Select
            End With
        Next k
        Fit = 0
        For n = 1 To Dat.Block
            If Terms(n, 0) <> 0.0# Then
                Fit = Fit + Terms(n, 0) * Terms(n, 1) * Terms(n, 2)
            End If
        Next n
        ' The group sum is clipped to plus or minus 1.0E+50 before the group-0 factors multiply
        ' it, so those factors can still carry it past the clip.
        If Fit > Thrshld Then Fit = Thrshld
        If Fit < -Thrshld Then Fit = -Thrshld
        Fit = Fit * Terms(0, 1) * Terms(0, 2)
        ' Only Mode 1 updates Resid. Observations with Indices <= 0 get the -1.7E+308 sentinel
        ' that RunFit tests for.
        If Mode = 1 Then
            If Dat.Indices(Obs) > 0 Then
                Resid = Data(Dat.Size, Obs) - Fit
            Else
                Resid = -1.7E+308
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds label text from two terms, with separators taken from StringTable2; Label equal to
    ''' table text 521985 is treated as an empty label. Mode 1 appends Term1, separator, Term2 to
    ''' Label. Mode 2 appends them in reverse order, after wrapping Term1 in table delimiters when
    ''' it contains text 180058. Mode 3 appends Term2 and Term1 with its own joiner.
    ''' </summary>
    Public Sub JoinPairwiseLabel(ByRef Mode As Integer, ByRef Label As String, ByRef Term1 As String, ByRef Term2 As String)
        Select Case Mode
            Case 1
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term1 & StringTable2.GetText(180183) & Term2
                Else
                    Label = Label & StringTable2.GetText(971642) & Term1 & StringTable2.GetText(180183) & Term2
                End If
            Case 2
                If InStr(Term1, StringTable2.GetText(180058)) > 0 Then
                    Term1 = StringTable2.GetText(37187) & Term1 & StringTable2.GetText(36886)
                End If
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(180183) & Term1
                Else
                    Label = Label & StringTable2.GetText(971642) & Term2 & StringTable2.GetText(180183) & Term1
                End If
            Case 3
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(971642) & Term1
                Else
                    Label = Label & StringTable2.GetText(855510) & Term2 & StringTable2.GetText(971642) & Term1
                End If
            Case Else
                ' Other modes leave Label alone and write the combination into Term2: Term2 takes
                ' Label, then Term1 follows, wrapped between an opening table text and text 36886.
                ' Nothing is written when both Label and Term1 equal the placeholder text.
                If Label <> StringTable2.GetText(521985) Or Term1 <> StringTable2.GetText(521985) Then
                    If Label <> StringTable2.GetText(521985) Then
                        Term2 = Label
                    Else
                        Term2 = ""
                    End If
                    If Term1 <> StringTable2.GetText(521985) Then
                        If Term2 = "" Then
                            Term2 = Term1
                        Else
                            Term2 = Term2 & StringTable2.GetText(971647) & Term1 & StringTable2.GetText(36886)
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same structure as JoinPairwiseLabel; only the separator texts taken from StringTable2
    ''' differ.
    ''' </summary>
    Public Sub JoinPairwiseSpaced(ByRef Mode As Integer, ByRef Label As String, ByRef Term1 As String, ByRef Term2 As String)
        Select Case Mode
            Case 1
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term1 & StringTable2.GetText(180183) & Term2
                Else
                    Label = Label & StringTable2.GetText(181313) & Term1 & StringTable2.GetText(180183) & Term2
                End If
            Case 2
                If InStr(Term1, StringTable2.GetText(180058)) > 0 Then
                    Term1 = StringTable2.GetText(37187) & Term1 & StringTable2.GetText(36886)
                End If
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(180183) & Term1
                Else
                    Label = Label & StringTable2.GetText(181313) & Term2 & StringTable2.GetText(180183) & Term1
                End If
            Case 3
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(181313) & Term1
                Else
                    Label = Label & StringTable2.GetText(181242) & Term2 & StringTable2.GetText(181313) & Term1
                End If
            Case Else
                If Label <> StringTable2.GetText(521985) Or Term1 <> StringTable2.GetText(521985) Then
                    If Label <> StringTable2.GetText(521985) Then
                        Term2 = Label
                    Else
                        Term2 = ""
                    End If
                    If Term1 <> StringTable2.GetText(521985) Then
                        If Term2 = "" Then
                            Term2 = Term1
                        Else
                            Term2 = Term2 & StringTable2.GetText(512696) & Term1 & StringTable2.GetText(36886)
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same structure as JoinPairwiseLabel, with a third set of separator texts from StringTable2.
    ''' </summary>
    Public Sub JoinPairwiseDash(ByRef Mode As Integer, ByRef Label As String, ByRef Term1 As String, ByRef Term2 As String)
        Select Case Mode
            Case 1
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term1 & StringTable2.GetText(180183) & Term2
                Else
                    Label = Label & StringTable2.GetText(971654) & Term1 & StringTable2.GetText(180183) & Term2
                End If
            Case 2
                If InStr(Term1, StringTable2.GetText(180058)) > 0 Then
                    Term1 = StringTable2.GetText(37187) & Term1 & StringTable2.GetText(36886)
                End If
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(180183) & Term1
                Else
                    Label = Label & StringTable2.GetText(971654) & Term2 & StringTable2.GetText(180183) & Term1
                End If
            Case 3
                If Label = StringTable2.GetText(521985) Then Label = ""
                If Label = "" Then
                    Label = Term2 & StringTable2.GetText(971654) & Term1
                Else
                    Label = Label & StringTable2.GetText(532058) & Term2 & StringTable2.GetText(971654) & Term1
                End If
            Case Else
                If Label <> StringTable2.GetText(521985) Or Term1 <> StringTable2.GetText(521985) Then
                    If Label <> StringTable2.GetText(521985) Then
                        Term2 = Label
                    Else
                        Term2 = ""
                    End If
                    If Term1 <> StringTable2.GetText(521985) Then
                        If Term2 = "" Then
                            Term2 = Term1
                        Else
                            Term2 = Term2 & StringTable2.GetText(969402) & Term1 & StringTable2.GetText(36886)
                        End If
                    End If
                End If
        End Select
    End Sub

End Module
End Namespace
