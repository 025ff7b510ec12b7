Namespace Charting
   ''' <summary>
   ''' Runs a one-sample Hotelling T² analysis of a batch of values measured against a baseline.
   ''' ComputeAnalysis builds the mean and covariance in context.Groups(0), and the other routines
   ''' derive from them the overall, adjacent-difference, leave-one-out and single-variable
   ''' statistics, plus sign-flip permutation p-values when requested. Arrays are used from index 1,
   ''' and -1.7E+308 marks a missing result throughout.
   ''' </summary>
   Friend Module HotellingT2Analysis

      ''' <summary>
      ''' Fills context with a single-variable, single-group analysis of count values, each centred
      ''' on baseline, then runs the four statistic routines in the order their inputs require.
      ''' values is read from index 1 up to CInt(count), so it must hold that many elements past
      ''' index 0.
      ''' </summary>
      Public Sub ComputeAnalysis( _
        ByRef context As StatTypes.AnalysisContext, _
        ByRef count As Double, _
        ByRef baseline As Double, _
        ByRef values As Double(), _
        ByRef panel As BRAVATRO.PanelFrm)
         Dim m As Integer 'Looping
         Dim n As Integer 'Looping 
         Dim o As Integer 'Looping 
         Dim r As Integer 'Looping 
         Dim x As Double 'n minus one when VCV matrix is finally formed
         ' VarCount is fixed at 1, so every array below has indices 0 and 1, only index 1 is used,
         ' and the multivariate loops each run once.
         context.VarCount = 1
         context.GroupCount = 1
         context.Status = 0
         context.Groups = New StatTypes.T2GroupType(0) {}
         context.Vars = _
             New StatTypes.T2VarType(context.VarCount) {}

         context.Groups(0).Mean = _
             New Double(context.VarCount) {}

         context.Groups(0).Vc = _
             New Double(context.VarCount, context.VarCount) {}

         context.Groups(0).Ss = _
             New Double(context.VarCount, context.VarCount) {}

         With context.Groups(0)
            .N = CInt(count)
            context.ObsCount = CInt(count)            'set the global value too
         End With

         ' p holds the centred observations from index 1 and is passed on to the permutation step,
         ' which flips their signs.
         Dim p(context.Groups(0).N) _
                   As StatTypes.GroupEntry 'a y value

         For r = 1 To context.Groups(0).N
            With p(r)
               .obsIndex = r
               .RunLength = 0
               .Values = New Double(context.VarCount) {}
               ' Every variable slot gets the same centred value because there is one input
               ' series; the running total in Mean becomes the mean after the division below.
               For n = 1 To context.VarCount
                  .Values(n) = values(r) - baseline 'baseline is the mean of the x values of this batch of y-values
                  context.Groups(0).Mean(n) = context.Groups(0).Mean(n) + .Values(n)
               Next
            End With
         Next
         With context.Groups(0)
            ' The guard avoids dividing by zero when count is 0, in which case the mean stays 0.
            If (.N > 0) Then
               For n = 1 To context.VarCount
                  .Mean(n) = .Mean(n) / .N
               Next
            End If
         End With

         Dim q As Double

         Dim dl() As Double = New Double(context.VarCount) {}

         ' This second pass sums cross-products of deviations from the mean over the upper
         ' triangle only (o starts at n), and the lower half is mirrored afterwards. For example,
         ' centred values 1, 3, 5 give a mean of 3 and Ss(1,1) = 4 + 0 + 4 = 8.
         For r = 1 To context.ObsCount
            If (r Mod 200 = 0) Then
               AppHelpers.Tick()
            End If
            With p(r)
               For m = 1 To context.VarCount
                  dl(m) = MathHelper.AddValues(.Values(m), -context.Groups(0).Mean(m)) 'x has already been converted to a difference from the group mean
               Next

               For n = 1 To context.VarCount
                  q = dl(n)
                  For o = n To context.VarCount
                     x = q * dl(o)
                     context.Groups(0).Ss(n, o) = context.Groups(0).Ss(n, o) + x
                  Next
               Next
            End With
         Next

         With context.Groups(0)
            ' Vc is the sample covariance, Ss divided by N − 1, so the example gives Vc(1,1) = 8 /
            ' 2 = 4. ComputeGroupT2 reports missing for N ≤ 1 before it reads Vc.
            x = .N - 1.0

            For n = 1 To context.VarCount
               For o = n To context.VarCount
                  .Vc(n, o) = .Ss(n, o) / x
                  .Vc(o, n) = .Vc(n, o)
                  .Ss(o, n) = .Ss(n, o)
               Next
            Next
         End With

         AppHelpers.Tick()
         ' Order matters: ComputeLeaveOneOutT2 reads Overall.T2Value from this call, and the
         ' permutation step compares against Overall.DiffT2Value and VarResults(n).SingleTValue.
         Call ComputeGroupT2(context.VarCount, _
            context.Groups(0), context.Overall)


         Call ComputeDifferenceT2(context.VarCount, _
            context.Groups(0), context.Overall)

         Call ComputeLeaveOneOutT2(context.VarCount, _
                     context.Groups, context.Overall, _
                     context.VarResults)
         Call ComputePermutationPValues(context, p, panel)
      End Sub

      ' t2 = sum over m( x(m)* sum over n (inv(m)*(x(n))
      Public Sub ComputeGroupT2( _
      ByRef order As Integer, _
      ByRef group As StatTypes.T2GroupType, _
      ByRef result As StatTypes.ItemRecord)
         ' Computes T² = N·m'·V⁻¹·m from the group's mean vector m and covariance V over indices
         ' 1..order, along with its upper-tail p-value using order and N − 1 degrees of freedom.
         Dim det As Double
         Dim count As Double
         Dim m(,) As Double

         count = group.N

         ' With fewer than two observations there is no covariance, so both outputs are set to the
         ' missing marker.
         If (count <= 1) Then
            result.T2Value = -1.7E+308
            result.PValue = -1.7E+308
            Exit Sub
         End If
         'need to get the mean and the m matrix 

         result.MeanVector = New Double(order) {}
         ' After the inversion call, m is read as the inverse, so the inversion happens in m;
         ' copying V into it first leaves group.Vc intact for the callers that reuse it.
         m = New Double(order, order) {}
         Dim n As Integer 'Looping variable
         Dim q As Integer 'another looping integer
         For n = 1 To order
            result.MeanVector(n) = group.Mean(n) 'puts the mean of each varaible into temp location
            For q = 1 To order
               m(n, q) = group.Vc(n, q)
            Next
         Next

         result.T2Value = 0.0
         'need to get the inverse of m
         MatrixPrinter.InvertGaussJordan(m, order, det, ReportSettings.Tolerance)
         ' A determinant at or below ReportSettings.Tolerance is treated as singular, and the
         ' statistic is then reported missing without setting Df1 or Df2.
         If (det > ReportSettings.Tolerance) Then
            result.T2Value = 0.0
            For n = 1 To order
               For q = 1 To order
                  result.T2Value = result.T2Value + m(n, q) * result.MeanVector(n) * _
                              result.MeanVector(q)
               Next
            Next

            ' In the one-variable example with centred values 1, 3, 5, the mean is 3, V is 4 and
            ' its inverse 0.25, so T² = 3 × 0.25 × 9 = 6.75, the square of the one-sample t of
            ' 2.598.
            result.T2Value = result.T2Value * count
         Else
            result.T2Value = -1.7E+308 'missing
            result.PValue = -1.7E+308 'missing
            Exit Sub
         End If

         result.Df1 = order
         result.Df2 = count - 1.0
         ' Upper tail: one minus the value from MathHelper2.HotellingT2Cdf.
         result.PValue = 1.0 - MathHelper2.HotellingT2Cdf(result.T2Value, order, result.Df2)

      End Sub

      ''' <summary>
      ''' Tests whether adjacent variable means are equal. It forms the order − 1 differences d(i) =
      ''' x(i) − x(i+1) from the existing mean and covariance and passes them through
      ''' ComputeGroupT2, storing the T², p-value and N − 1 in the Diff fields of result. It needs
      ''' at least two variables and two observations, so when called from ComputeAnalysis, where
      ''' VarCount is 1, it returns the missing marker.
      ''' </summary>
      Public Sub ComputeDifferenceT2( _
      ByRef order As Integer, _
      ByRef group As StatTypes.T2GroupType, _
      ByRef result As StatTypes.ItemRecord)
         Dim i As Integer
         Dim j As Integer
         Dim m As Integer
         Dim n As Integer
         Dim count As Double
         Dim diffOrder As Integer
         Dim diffGroup As StatTypes.T2GroupType 'temporary t2groupstructure for use here
         Dim diffResult As StatTypes.ItemRecord

         ' diffGroup keeps group's N and array sizes, and only indices up to diffOrder are written
         ' here and later read.
         diffGroup = CType(group.Clone(), StatTypes.T2GroupType)  'get a copy of the incoming t2groupstructure

         'first get the difference matrices
         count = group.N

         If ((count <= 1) Or (order <= 1)) Then
            result.DiffT2Value = -1.7E+308
            result.DiffPValue = -1.7E+308
            result.DiffDf = -1.7E+308
            Exit Sub
         End If

         diffOrder = order - 1
         For i = 1 To diffOrder
            j = i + 1

            diffGroup.Mean(i) = group.Mean(i) - group.Mean(j)
            For m = i To diffOrder
               n = m + 1
               ' The covariance of two differences is Cov(x_i − x_j, x_m − x_n) = V(i,m) + V(j,n)
               ' − V(i,n) − V(j,m). For i = m = 1 this gives V(1,1) + V(2,2) − 2·V(1,2), the
               ' variance of x1 − x2.
               diffGroup.Vc(i, m) = group.Vc(i, m) + group.Vc(j, n) - group.Vc(i, n) - group.Vc(j, m)
               diffGroup.Vc(m, i) = diffGroup.Vc(i, m)
            Next m
         Next i

         Call ComputeGroupT2(diffOrder, diffGroup, diffResult)
         result.DiffT2Value = diffResult.T2Value
         result.DiffPValue = diffResult.PValue
         result.DiffDf = diffResult.Df2

      End Sub

      ''' <summary>
      ''' For each variable, computes the T² of the remaining variables and tests how much removing
      ''' that variable lowers the overall T², then computes each variable's own one-variable T², t
      ''' and p-value. results is reallocated with one record per variable at indices 1..order, and
      ''' overall.T2Value must already hold the full T².
      ''' </summary>
      Public Sub ComputeLeaveOneOutT2( _
      ByRef order As Integer, _
      ByRef groups() As StatTypes.T2GroupType, _
      ByRef overall As StatTypes.ItemRecord, _
      ByRef results() As StatTypes.ItemRecord)
         Dim j As Integer
         Dim subGroup() As StatTypes.T2GroupType
         Dim n As Integer
         Dim o As Integer
         Dim subOrder As Integer
         Dim count As Double
         Dim fRatio As Double
         Dim q1 As Integer
         Dim q2 As Integer
         Dim singleResult As StatTypes.ItemRecord

         results = New StatTypes.ItemRecord(order) {}

         subOrder = order - 1     'the order of the matrix to be evaluated

         count = groups(0).N           'get group_1 number of trials

         'first do the test based on one less variable than the present one
         If (subOrder > 0) Then
            For n = 1 To order
               subGroup = New StatTypes.T2GroupType(0) {}
               subGroup(0).Vc = New Double(subOrder, subOrder) {}
               subGroup(0).Mean = New Double(subOrder) {}
               subGroup(0).N = groups(0).N 'put the number of trials in its proper place in t2group structure
               'put all vars in the group except the n-th one
               o = 0
               ' Copies the mean and covariance while skipping row and column n, with o and q1 as
               ' the compacted indices. For order 3 and n = 2, variables 1 and 3 land at positions
               ' 1 and 2.
               For j = 1 To order
                  If (j <> n) Then
                     o = o + 1 'increment the vectors with n counter
                     subGroup(0).Mean(o) = groups(0).Mean(j)
                     q1 = 0
                     For q2 = 1 To order
                        If (q2 <> n) Then
                           q1 = q1 + 1
                           subGroup(0).Vc(o, q1) = groups(0).Vc(j, q2)
                        End If
                     Next
                  End If
               Next
               'return the values in the structure variable with the index n
               Call ComputeGroupT2(subOrder, subGroup(0), results(n))

               With results(n)
                  ' The change is computed only when the reduced T² is valid (the missing marker
                  ' is negative) and does not exceed the overall T².
                  If ((overall.T2Value >= .T2Value) And _
                      (.T2Value >= 0.0)) Then
                     .T2Change = overall.T2Value - .T2Value

                     ' The division happens before the multiplication: F = change / (N − 1 +
                     ' reduced T²) × (N − order). For N = 20, order 3, overall 15 and reduced 9,
                     ' the change is 6 and F = 6/28 × 17 ≈ 3.64, tested with 1 and 16 degrees of
                     ' freedom.
                     fRatio = .T2Change / _
                         (count - 1 + .T2Value) * (count - order)

                     .ChangePValue = 1.0 - MathHelper2.FDistribution(fRatio, 1.0, count - order - 1.0)
                  Else
                     .T2Change = -1.7E+308
                     .ChangePValue = -1.7E+308
                  End If
               End With
            Next
         End If
         'now get the one variable t2 values

         subGroup = New StatTypes.T2GroupType(0) {}
         subGroup(0).Vc = New Double(1, 1) {}
         subGroup(0).Mean = New Double(1) {}
         subGroup(0).N = groups(0).N
         For j = 1 To order
            With results(j)
               subGroup(0).Mean(1) = groups(0).Mean(j)
               subGroup(0).Vc(1, 1) = groups(0).Vc(j, j)
               Call ComputeGroupT2(1, subGroup(0), singleResult)
               .SingleT2Value = singleResult.T2Value
               If (singleResult.T2Value <> -1.7E+308) Then
                  ' The one-variable T² equals t², so its square root is |t|, the value the
                  ' permutation step compares against.
                  .SingleTValue = Math.Sqrt(Math.Abs(singleResult.T2Value))
               Else
                  .SingleTValue = -1.7E+308
               End If
               .SinglePValue = singleResult.PValue
            End With
         Next
      End Sub

      ''' <summary>
      ''' Sign-flip permutation test: each of the PermutationCount − 1 randomized samples is
      ''' compared with the observed T² (slot 0), each variable's |t| (slots 1..VarCount) and the
      ''' difference T². Counts start at 1 to include the observed sample, so p = (1 + draws at or
      ''' above observed) / (1 + valid draws). For example, 100 permutations with 4 exceedances and
      ''' no flagged draws give 5/100 = 0.05.
      ''' </summary>
      Public Sub ComputePermutationPValues(ByRef context As StatTypes.AnalysisContext, _
    ByRef entries() As StatTypes.GroupEntry, _
      ByRef panel As BRAVATRO.PanelFrm)

         Dim i As Integer
         Dim flags() As Integer
         Dim lrFlag As Integer
         Dim n As Integer
         Dim stats(context.VarCount) As Double
         Dim lrValue As Double

         If (context.PermutationCount = 0) Then Exit Sub

         ReDim context.RunFlags(context.ObsCount)
         ReDim context.RunValues(context.ObsCount)
         ReDim context.Overall.PermPValues(context.VarCount)
         ReDim context.Overall.PermTotals(context.VarCount)

         context.Overall.InitialPValue = 1.0
         context.Overall.InitialTotal = 1.0
         For i = 0 To context.VarCount
            context.Overall.PermPValues(i) = 1.0
            context.Overall.PermTotals(i) = 1.0
         Next

         For i = 2 To context.PermutationCount
            If (i Mod 200 = 0) Then
               ' Every 200 randomizations, a progress note is written: a string-table text
               ' followed by the iteration number.
               RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(965116) & i)
               AppHelpers.Tick()
            End If

            'call a special y-array evaluation routine

            Call ComputeRandomizedStatistic(context, entries, stats, lrValue, flags, lrFlag)

            'now add to the ru and the n
            If (flags(0) = 0) Then
               ' A flag of 1 means that randomized statistic could not be formed because of a
               ' singular covariance or zero variance, so the draw adds to neither the count nor
               ' the total for that slot.
               If (context.Overall.T2Value <= stats(0)) Then
                  context.Overall.PermPValues(0) = context.Overall.PermPValues(0) + 1.0
               End If
               context.Overall.PermTotals(0) = context.Overall.PermTotals(0) + 1.0
            End If
            For n = 1 To context.VarCount
               If (flags(n) = 0) Then
                  If (context.VarResults(n).SingleTValue <= stats(n)) Then
                     context.Overall.PermPValues(n) = context.Overall.PermPValues(n) + 1.0
                  End If
                  context.Overall.PermTotals(n) = context.Overall.PermTotals(n) + 1.0
               End If
            Next
            ' The difference counters are not reset in this routine, so they build on whatever
            ' context already holds. With one variable, the randomized routine sets lrFlag and
            ' these counters do not advance.
            If (lrFlag = 0) Then
               context.Overall.DiffPermTotal = context.Overall.DiffPermTotal + 1.0
               If (context.Overall.DiffT2Value <= lrValue) Then
                  context.Overall.DiffPermPValue = context.Overall.DiffPermPValue + 1.0
               End If
            End If
         Next i


         'divide RI by N to get average RL
         For n = 0 To context.VarCount
            If (context.Overall.PermTotals(n) > 0.0) Then
               context.Overall.PermPValues(n) = context.Overall.PermPValues(n) /
          context.Overall.PermTotals(n)
            Else
               context.Overall.PermPValues(n) = -1.7E+308
            End If
         Next

         ' DiffPermTotal gets no starting 1 here, so the missing marker is used whenever it is not
         ' positive.
         If (context.Overall.DiffPermTotal > 0.0) Then
            context.Overall.DiffPermPValue = context.Overall.DiffPermPValue /
       context.Overall.DiffPermTotal
         Else
            context.Overall.DiffPermPValue = -1.7E+308
         End If
      End Sub

      ''' <summary>
      ''' Draws one sign-flipped sample: each centred observation is kept or negated, and its mean
      ''' and covariance are built in one pass. From them it returns each variable's |t| in
      ''' stats(1..), the full T² in stats(0), and the adjacent-difference T² in lrValue. flags is
      ''' reallocated as all zeros on each call, while lrFlag is only ever set here.
      ''' </summary>
      Public Sub ComputeRandomizedStatistic( _
      ByRef context As StatTypes.AnalysisContext, _
      ByRef entries() As StatTypes.GroupEntry, _
      ByRef stats() As Double, _
      ByRef lrValue As Double, _
      ByRef flags() As Integer, _
      ByRef lrFlag As Integer)

         Dim n As Integer 'Looping integer
         Dim o As Integer
         Dim q As Integer
         Dim diffMean() As Double  'the mean vector of the differences
         Dim diffVc(,) As Double 'the m matrix
         Dim count As Double
         Dim diffDet As Double
         Dim det As Double
         Dim sample As StatTypes.T2GroupType
         Dim ncol As Integer
         Dim nn As Integer       'n minus 1
         Dim q1 As Integer
         Dim prevCount As Double
         Dim rootN As Double
         Dim signedValues(context.VarCount) As Double 'the observation with a random sign
         Dim df As Double
         Dim seen As Double
         Dim delta As Double
         Dim scaled As Double

         ncol = context.VarCount 'ncol is now the order of the m matrix

         ReDim flags(ncol)
         count = context.Groups(0).N

         rootN = Math.Sqrt(count)
         df = count - 1.0

         sample.Mean = New Double(ncol) {}
         sample.Vc = New Double(ncol, ncol) {}

         nn = ncol - 1
         If (nn >= 1) Then
            diffMean = New Double(nn) {}
            diffVc = New Double(nn, nn) {}
         End If

         For n = 1 To context.Groups(0).N
            sample.N = sample.N + 1
            prevCount = seen
            seen = seen + 1
            ' NextDouble lies in [0, 1), so each sign is chosen with probability of about one
            ' half.
            If (RandomSource.NextDouble() > 0.5) Then
               For q = 1 To ncol
                  signedValues(q) = entries(n).Values(q)
               Next
            Else
               For q = 1 To ncol
                  signedValues(q) = -entries(n).Values(q)
               Next
            End If

            ' One-pass update: with k = seen, delta = (x − mean) / k, and the co-moment grows by
            ' (k − 1)·delta·(x_q − mean_q). Mean(o) changes only after its row, and columns q ≥ o
            ' change later, so every product uses the old means. For values 2 then 4, the mean
            ' becomes 2, then delta is 1, the co-moment is 1 × 1 × 2 = 2 and the mean is 3.
            For o = 1 To ncol
               If (sample.N > 1) Then
                  delta = (signedValues(o) - sample.Mean(o)) / seen
                  scaled = prevCount * delta
                  For q = o To ncol
                     sample.Vc(o, q) = sample.Vc(o, q) + scaled * (signedValues(q) - sample.Mean(q))
                  Next
               Else
                  delta = (signedValues(o) - sample.Mean(o)) / seen
               End If
               sample.Mean(o) = sample.Mean(o) + delta
            Next
         Next

         ' Dividing by N − 1 turns co-moments into covariances, and stats(o) = √N·|mean/sd| is the
         ' one-sample |t|, comparable with VarResults(o).SingleTValue. A zero variance flags the
         ' slot instead.
         For o = 1 To ncol
            For q = o To ncol
               sample.Vc(o, q) = sample.Vc(o, q) / df
               If (o <> q) Then
                  sample.Vc(q, o) = sample.Vc(o, q)
               End If
            Next
            If (sample.Vc(o, o) > 0.0) Then
               stats(o) = rootN * Math.Abs(sample.Mean(o) / Math.Sqrt(Math.Abs(sample.Vc(o, o))))
            Else
               stats(o) = 0.0
               flags(o) = 1
            End If
         Next

         'now get the differences of neighbouring variables
         For o = 1 To nn
            ' diffMean and diffVc exist only when nn ≥ 1, which is exactly when this loop runs. It
            ' uses the same covariance formula as ComputeDifferenceT2 and must run before
            ' sample.Vc is replaced by its inverse below.
            n = o + 1
            diffMean(o) = sample.Mean(o) - sample.Mean(n)
            For q = o To nn
               q1 = q + 1
               diffVc(o, q) = sample.Vc(o, q) + sample.Vc(n, q1) - sample.Vc(o, q1) - sample.Vc(n, q)
               If (o <> q) Then
                  diffVc(q, o) = diffVc(o, q)
               End If
            Next
         Next

         'get inv of vcv matrix
         MatrixPrinter.InvertGaussJordan(sample.Vc, ncol, det, ReportSettings.Tolerance)

         If (nn > 0) Then
            'get inv of m matrix
            MatrixPrinter.InvertGaussJordan(diffVc, nn, diffDet, ReportSettings.Tolerance)
            ' lrValue is cleared only when a difference matrix exists. With one variable, diffDet
            ' stays 0, so lrFlag is set below and the caller ignores lrValue.
            lrValue = 0.0
         End If

         'now to get the t2 value
         stats(0) = 0.0
         ' The singularity rule and quadratic form match ComputeGroupT2, with sample.Vc now
         ' holding the inverse.
         If (det > ReportSettings.Tolerance) Then
            For n = 1 To ncol
               For q = 1 To ncol
                  stats(0) = stats(0) + sample.Vc(n, q) * sample.Mean(n) * sample.Mean(q)
               Next
            Next
            stats(0) = stats(0) * count
         Else
            flags(0) = 1
         End If

         'now get the statistic of the differences
         If (diffDet > ReportSettings.Tolerance) Then
            For n = 1 To nn
               For q = 1 To nn
                  lrValue = lrValue + diffVc(n, q) * diffMean(n) * diffMean(q)
               Next
            Next
            lrValue = lrValue * count
         Else
            lrFlag = 1
         End If

      End Sub

   End Module
End Namespace
