' Computes tail probabilities for runs tests and tabulates the runs found in a coded sequence.
' Each Compute routine reads the observed run count, its possible range, the expected count, the
' group sizes and the total from the shared DistributionState, then writes the probabilities back
' into that same state. None of these routines computes MeanRuns, MinRuns or MaxRuns, so those
' must already be set. If the observed count is outside its range, every output is set to
' -1.7E+308. BuildRunsTable works on its own arguments and does not touch the state.
Namespace Charting
Partial Module ProbabilityCalculator
   '''<summary>
   ''' Exact probabilities for the number of runs in a sequence of two groups,
   ''' found by summing the exact distribution over the tail that holds the
   ''' observed value and over the tail that is as far from the mean.
   '''</summary>
   Public Sub ComputeExactRunsProbabilities(ByRef state As DistributionState)
      ' Every probability below depends on the observed count lying within the possible range;
      ' otherwise the Else branch fills in the marker value.
      If state.Runs >= state.MinRuns And state.Runs <= state.MaxRuns Then
         ' The distance from the mean defines the opposite tail. For example, with mean 6.5 and 4
         ' runs, the distance is 2.5, so the opposite tail starts at 9.
         Dim distance As Double = Math.Abs(state.Runs - state.MeanRuns)
         state.ProbEqual = MathHelper2.RunsProbability(state.TotalCount, state.Counts(1), state.Counts(2), state.Runs)
         ' The tail to sum directly is chosen by which end of the range is closer to the observed
         ' count, not by which side of the mean it falls on.
         If state.Runs - state.MinRuns <= state.MaxRuns - state.Runs Then
            ' The observed value is in the lower part of the range
            state.ProbLower = 0
            For i As Integer = CInt(state.MinRuns) To CInt(state.Runs - 1)
               state.ProbLower = state.ProbLower + MathHelper2.RunsProbability(state.TotalCount, state.Counts(1), state.Counts(2), i)
            Next
            ' ProbLower becomes P(R <= runs), so it includes the observed value itself.
            state.ProbLower = state.ProbLower + state.ProbEqual
            ' The sum without the observed term is P(R < runs), so this gives P(R >= runs).
            state.ProbUpper = 1 - (state.ProbLower - state.ProbEqual)
            ' Ceiling rounds the opposite tail inward to whole run counts. With mean 6 and 3 runs,
            ' the sum covers 9 through MaxRuns.
            Dim upperStart As Integer = CInt(Math.Ceiling(state.MeanRuns + distance))
            state.ProbTwoSided = state.ProbLower
            For j As Integer = upperStart To CInt(state.MaxRuns)
               state.ProbTwoSided = state.ProbTwoSided + MathHelper2.RunsProbability(state.TotalCount, state.Counts(1), state.Counts(2), j)
            Next
            ' If the observed count is at or near the mean, the two tails can share terms and the
            ' sum can exceed 1. For example, with mean and runs both 6, the upper loop starts at 6
            ' and counts P(6) twice. The clamp caps the result at 1.
            state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
         Else
            ' The observed value is in the upper part of the range
            state.ProbUpper = state.ProbEqual
            ' Terms are summed from runs + 1 upward on top of P(R = runs), which gives P(R >=
            ' runs).
            For n As Integer = CInt(state.Runs + 1) To CInt(state.MaxRuns)
               state.ProbUpper = state.ProbUpper + MathHelper2.RunsProbability(state.TotalCount, state.Counts(1), state.Counts(2), n)
            Next
            ' This is the complement of P(R > runs), which equals P(R <= runs).
            state.ProbLower = 1 - (state.ProbUpper - state.ProbEqual)
            ' Floor mirrors the Ceiling in the other branch. With mean 6 and 9 runs, the opposite
            ' tail is MinRuns through 3.
            Dim lowerEnd As Integer = CInt(Math.Floor(state.MeanRuns - distance))
            state.ProbTwoSided = state.ProbUpper
            For o As Integer = CInt(state.MinRuns) To lowerEnd
               state.ProbTwoSided = state.ProbTwoSided + MathHelper2.RunsProbability(state.TotalCount, state.Counts(1), state.Counts(2), o)
            Next
            state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
         End If
      Else
         ' The observed value is outside the range
         state.ProbEqual = -1.7E+308
         state.ProbLower = -1.7E+308
         state.ProbUpper = -1.7E+308
         state.ProbTwoSided = -1.7E+308
      End If
   End Sub

   '''<summary>
   ''' Normal approximation for the number of runs in a sequence of two groups.
   '''</summary>
   Public Sub ComputeRunsNormalApproximation(ByRef state As DistributionState, ByVal continuityCorrection As Boolean)
      If state.Runs >= state.MinRuns And state.Runs <= state.MaxRuns Then
         ' For two groups of 5 (N = 10), the variance is 2*25*(50-10)/(100*9) ≈ 2.222, so StdDev ≈
         ' 1.491.
         state.Variance = 2 * state.Counts(1) * state.Counts(2) * (2 * state.Counts(1) * state.Counts(2) - state.TotalCount) / (state.TotalCount ^ 2 * (state.TotalCount - 1))
         state.StdDev = Math.Sqrt(state.Variance)
         If state.StdDev > 0 Then
            ' The continuity correction moves the observed count half a run toward the mean. With
            ' runs 9, mean 6 and StdDev 1.491, Z goes from 2.012 to 1.677.
            If Not continuityCorrection Then
               state.Z = (state.Runs - state.MeanRuns) / state.StdDev
            ElseIf state.Runs >= state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns - 0.5) / state.StdDev
            ElseIf state.Runs < state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns + 0.5) / state.StdDev
            End If
         Else
            state.Z = -1.7E+308
         End If
         state.ProbLower = MathHelper2.NormalCdf(state.Z)
         state.ProbUpper = 1 - MathHelper2.NormalCdf(state.Z)
         ' The two-sided value doubles the tail on the side of the mean where the observed count
         ' lies, and the next step caps it at 1.
         If state.Runs >= state.MeanRuns Then
            state.ProbTwoSided = 2 * state.ProbUpper
         Else
            state.ProbTwoSided = 2 * state.ProbLower
         End If
         state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
      Else
         state.Variance = -1.7E+308
         state.StdDev = -1.7E+308
         state.Z = -1.7E+308
         state.ProbLower = -1.7E+308
         state.ProbUpper = -1.7E+308
         state.ProbTwoSided = -1.7E+308
      End If
   End Sub

   '''<summary>
   ''' Normal approximation for the number of runs in a sequence of several groups.
   '''</summary>
   Public Sub ComputeMultiGroupRunsApproximation(ByRef state As DistributionState, ByVal continuityCorrection As Boolean)
      Dim sumSquares, sumCubes As Double
      ' Group sizes are read from Counts(1) to Counts(GroupCount), which is 1-based. These sums
      ' are built before the range check, but only the in-range branch uses them.
      For j As Integer = 1 To state.GroupCount
         sumSquares += state.Counts(j) ^ 2
         sumCubes += state.Counts(j) ^ 3
      Next
      If state.Runs >= state.MinRuns And state.Runs <= state.MaxRuns Then
         ' With two groups this reduces to the two-group variance. For sizes 5 and 5, sumSquares
         ' is 50 and sumCubes is 250, giving (50*160 - 5000 - 1000)/900 ≈ 2.222, the same as
         ' above.
         state.Variance = (sumSquares * (sumSquares + state.TotalCount * (state.TotalCount + 1)) - 2 * state.TotalCount * sumCubes - state.TotalCount ^ 3) / (state.TotalCount ^ 2 * (state.TotalCount - 1))
         state.StdDev = Math.Sqrt(state.Variance)
         If state.StdDev > 0 Then
            If Not continuityCorrection Then
               state.Z = (state.Runs - state.MeanRuns) / state.StdDev
            ElseIf state.Runs >= state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns - 0.5) / state.StdDev
            ElseIf state.Runs < state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns + 0.5) / state.StdDev
            End If
         Else
            state.Z = -1.7E+308
         End If
         state.ProbLower = MathHelper2.NormalCdf(state.Z)
         state.ProbUpper = 1 - MathHelper2.NormalCdf(state.Z)
         If state.Runs >= state.MeanRuns Then
            state.ProbTwoSided = 2 * state.ProbUpper
         Else
            state.ProbTwoSided = 2 * state.ProbLower
         End If
         state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
      Else
         state.Variance = -1.7E+308
         state.StdDev = -1.7E+308
         state.Z = -1.7E+308
         state.ProbLower = -1.7E+308
         state.ProbUpper = -1.7E+308
         state.ProbTwoSided = -1.7E+308
      End If
   End Sub

   '''<summary>
   ''' Exact probabilities for the number of runs up and down, for 2 to 25 values.
   '''</summary>
   Public Sub ComputeExactRunsUpDownProbabilities(ByRef state As DistributionState)
      ' The exact distribution is used only for 2 to 25 values. Larger sequences fall through to
      ' the marker values.
      If state.Runs >= state.MinRuns And state.Runs <= state.MaxRuns And state.TotalCount >= 2 And state.TotalCount <= 25 Then
         Dim distance As Double = Math.Abs(state.Runs - state.MeanRuns)
         ' RunsUpDownCdf gives P(R <= k), so the probability of exactly the observed count is a
         ' difference of two CDF values. When there are only 2 values, the CDF at the observed
         ' count is used on its own.
         state.ProbEqual = If(state.TotalCount > 2, MathHelper2.RunsUpDownCdf(state.TotalCount, state.Runs) - MathHelper2.RunsUpDownCdf(state.TotalCount, state.Runs - 1), MathHelper2.RunsUpDownCdf(state.TotalCount, state.Runs))
         ' Unlike the two-group exact routine, the branch here is chosen by which side of the mean
         ' the observed count is on.
         If state.Runs < state.MeanRuns Then
            state.ProbLower = MathHelper2.RunsUpDownCdf(state.TotalCount, state.Runs)
            ' P(R >= runs) is one minus P(R < runs), and P(R < runs) is the CDF with the exact
            ' term removed.
            state.ProbUpper = 1 - (state.ProbLower - state.ProbEqual)
            Dim upperStart As Integer = CInt(Math.Ceiling(state.MeanRuns + distance))
            ' The opposite upper tail is added as one minus the CDF just below upperStart, that
            ' is, P(R >= upperStart).
            state.ProbTwoSided = state.ProbLower + 1 - If(state.TotalCount > 2, MathHelper2.RunsUpDownCdf(state.TotalCount, upperStart - 1), MathHelper2.RunsUpDownCdf(state.TotalCount, upperStart))
            state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
         Else
            state.ProbLower = MathHelper2.RunsUpDownCdf(state.TotalCount, state.Runs)
            state.ProbUpper = 1 - (state.ProbLower - state.ProbEqual)
            Dim lowerEnd As Integer = CInt(Math.Floor(state.MeanRuns - distance))
            ' The opposite lower tail is read directly as the CDF at lowerEnd.
            state.ProbTwoSided = state.ProbUpper + MathHelper2.RunsUpDownCdf(state.TotalCount, lowerEnd)
            state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
         End If
      Else
         state.ProbEqual = -1.7E+308
         state.ProbLower = -1.7E+308
         state.ProbUpper = -1.7E+308
         state.ProbTwoSided = -1.7E+308
      End If
   End Sub

   '''<summary>
   ''' Normal approximation for the number of runs up and down.
   '''</summary>
   Public Sub ComputeRunsUpDownApproximation(ByRef state As DistributionState, ByVal continuityCorrection As Boolean)
      If state.Runs >= state.MinRuns And state.Runs <= state.MaxRuns And state.TotalCount >= 2 Then
         ' Variance of runs up and down depends only on the number of values. For 10 values it is
         ' 131/90 ≈ 1.456.
         state.Variance = (16 * state.TotalCount - 29) / 90
         state.StdDev = Math.Sqrt(state.Variance)
         If state.StdDev > 0 Then
            If Not continuityCorrection Then
               state.Z = (state.Runs - state.MeanRuns) / state.StdDev
            ElseIf state.Runs >= state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns - 0.5) / state.StdDev
            ElseIf state.Runs < state.MeanRuns Then
               state.Z = (state.Runs - state.MeanRuns + 0.5) / state.StdDev
            End If
         Else
            state.Z = -1.7E+308
         End If
         state.ProbLower = MathHelper2.NormalCdf(state.Z)
         state.ProbUpper = 1 - MathHelper2.NormalCdf(state.Z)
         If state.Runs >= state.MeanRuns Then
            state.ProbTwoSided = 2 * state.ProbUpper
         Else
            state.ProbTwoSided = 2 * state.ProbLower
         End If
         state.ProbTwoSided = Math.Min(state.ProbTwoSided, 1)
      Else
         state.Variance = -1.7E+308
         state.StdDev = -1.7E+308
         state.Z = -1.7E+308
         state.ProbLower = -1.7E+308
         state.ProbUpper = -1.7E+308
         state.ProbTwoSided = -1.7E+308
      End If
   End Sub

   '''<summary>
   ''' Counts the runs in a sequence of category codes (1-based, element 0 is
   ''' the value before the first) and tabulates them by run length and category.
   '''</summary>
   Public Sub BuildRunsTable(ByVal valueCount As Integer, _
                             ByVal categoryCount As Integer, _
                             ByVal categories As Integer(), _
                             ByRef totalRuns As Integer, _
                             ByRef runsPerCategory As Integer(), _
                             ByRef longestRunPerCategory As Integer(), _
                             ByRef longestRun As Integer, _
                             ByRef lengthCount As Integer, _
                             ByRef runTable As Integer(,), _
                             ByRef runLengths As Integer())
      Dim runLength As Integer
      Dim currentCategory As Integer
      Dim found As Boolean
      Dim previousLength As Integer
      Dim previousCategory As Integer
      If valueCount > 0 Then
         ReDim runsPerCategory(categoryCount)
         ReDim longestRunPerCategory(categoryCount)
         Dim newRun As Boolean
         Dim counts(categoryCount, valueCount) As Integer
         totalRuns = 0
         ' Position 1 starts a run only if its code differs from the code stored in element 0.
         For position As Integer = 1 To valueCount
            If categories(position) <> categories(position - 1) Then
               totalRuns = totalRuns + 1
               ' Category codes index runsPerCategory and the counts table directly, so every code
               ' must lie between 0 and categoryCount.
               runsPerCategory(categories(position)) += 1
               previousCategory = currentCategory
               currentCategory = categories(position)
               previousLength = runLength
               runLength = 1
               newRun = True
            Else
               runLength = runLength + 1
               newRun = False
            End If
            ' The current run's length is folded into the maxima at every step, so a run that is
            ' still growing is covered before it ends.
            longestRun = Math.Max(longestRun, runLength)
            longestRunPerCategory(currentCategory) = Math.Max(longestRunPerCategory(currentCategory), runLength)
            ' A run is tabulated only once it ends. At the start of a new run, the previous run's
            ' category and length are counted. Position 1 is skipped because no earlier run exists
            ' there.
            If position <> 1 Then
               If newRun Then
                  counts(previousCategory, previousLength) += 1
               End If
            End If
            ' The final run never meets a change of code, so it is counted here. For codes 1,1,2
            ' this gives one run of length 2 in category 1 and one run of length 1 in category 2.
            If position = valueCount Then
               counts(currentCategory, runLength) += 1
            End If
         Next
         ReDim runLengths(longestRun)
         lengthCount = 0
         ' Lengths with no runs are dropped by moving each occupied length's column down to the
         ' next free slot. Copying in place is safe because the target slot is never past the
         ' source. If only lengths 2 and 5 occur, runLengths becomes (2, 5) and columns 1 and 2
         ' hold their counts.
         For length As Integer = 1 To longestRun
            found = False
            For category As Integer = 1 To categoryCount
               If counts(category, length) > 0 Then
                  found = True
                  lengthCount = lengthCount + 1
                  runLengths(lengthCount) = length
                  Exit For
               End If
            Next
            If found Then
               For category As Integer = 1 To categoryCount
                  counts(category, lengthCount) = counts(category, length)
               Next
            End If
         Next
         ' Rows of runTable are the compacted lengths and its columns are categories, so the
         ' counts are transposed from category-by-length into length-by-category.
         ReDim runTable(lengthCount, categoryCount)
         For row As Integer = 1 To lengthCount
            For category As Integer = 1 To categoryCount
               runTable(row, category) = counts(category, row)
            Next
         Next
         ReDim Preserve runTable(lengthCount, categoryCount)
         ' This trims runLengths from longestRun entries down to the number of lengths that
         ' actually occur, keeping the values already written.
         ReDim Preserve runLengths(lengthCount)
         ReDim counts(0, 0)
      End If
   End Sub
End Module
End Namespace
