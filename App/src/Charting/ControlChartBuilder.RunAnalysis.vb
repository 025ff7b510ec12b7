' Re-estimates the control chart centre line and spread for the current Phase by repeated
' trimming. Passes run RowSpan times, and each one rebuilds limits from the previous pass's
' results. Each pass keeps only the phase's points whose means fall inside those limits and, for
' subgroups, whose spread is under a cut-off. From what it keeps it sums moving ranges or subgroup
' ranges, standard deviations, pooled sums of squares and count-weighted means. For single
' observations a second trimming loop then reads raw row values and replaces the index-1 centre
' and sigma. At the end every result is copied into CorrelationMatrix, Heatmap, MeanTable and
' Matrix.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder
      ''' <summary>
      ''' Buffer that ExportHelpers.ApplyRowValues fills with one row's values, indexed by variable
      ''' number.
      ''' </summary>
      Dim RowValues As Object()

      Private Sub RunAnalysis()
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(134))
            ' Seeds the working tables for this phase from the base estimates, so the first pass
            ' trims around the starting centre and sigma.
            For LineIndex = 0 To 3
                  ChartStats(Phase, LineIndex) = BaseValues(Phase, LineIndex)
                  ErrorMatrix(Phase, LineIndex) = BaseMeans(Phase, LineIndex)
            Next
            Coefficient = _parameters.ThirdMeanConstant
            ' Each pass reads ChartStats(Phase, Mode) and ErrorMatrix(Phase, 1) as the previous
            ' pass left them, so the limits follow the latest estimate.
            For Iteration = 1 To RowSpan
                  If _parameters.MaxCount > 1 Then
                        If _parameters.RangeChart = 0 Then
                              ' SpreadCutoff is the upper cut-off for a subgroup's range, or for its
                              ' standard deviation when RangeChart is not 0. Subgroups above it
                              ' are dropped.
                              SpreadCutoff = ChartStats(Phase, Mode) * (Mean + Norm * _parameters.ThirdMeanConstant)
                        Else
                              ' The standard deviation chart uses MinY and FirstMeanConstant in
                              ' place of Mean and ThirdMeanConstant.
                              SpreadCutoff = ChartStats(Phase, Mode) * (MinY + Norm * _parameters.FirstMeanConstant)
                        End If
                  Else
                        SpreadCutoff = ChartStats(Phase, Mode) * (Mean + Norm * _parameters.ThirdMeanConstant)
                  End If
                  MajorTicks = 0
                  Epsilon = 0
                  SdSum = 0
                  SsCountSum = 0
                  SsTotalSum = 0
                  ' Limits for subgroup means use sigma over the square root of the subgroup size;
                  ' for example Norm 3, sigma 2 and MaxCount 4 give the centre plus or minus 3.
                  SqrtMaxCount = Math.Sqrt(_parameters.MaxCount)
                  UpperTrimLimit = ErrorMatrix(Phase, 1) + Norm * ChartStats(Phase, Mode) / SqrtMaxCount
                  LowerTrimLimit = ErrorMatrix(Phase, 1) - Norm * ChartStats(Phase, Mode) / SqrtMaxCount
                  ColumnSpan = 0
                  Gradient = 0
                  CountTotal = 0
                  If _parameters.MaxCount = 1 Then
                        ' -1.7E+308 marks that no earlier in-limit value exists yet, so the first
                        ' kept point starts the chain without adding a moving range.
                        PreviousXbar = -1.7E+308
                        For _pointIndex = 1 To _parameters.obscount
                              ' Every 1000 points the code ticks and writes a progress note with
                              ' the point number.
                              If _pointIndex Mod 1000 = 0 Then
                                    AppHelpers.Tick()
                                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                              End If
                              If Phase = _points(_pointIndex).Segment Then
                                    CurrentXbar = _points(_pointIndex).xbar
                                    If _points(_pointIndex).xbar >= LowerTrimLimit And _points(_pointIndex).xbar <= UpperTrimLimit Then
                                          ' Only points with an in-limit predecessor are counted,
                                          ' so every sum here skips the first in-limit point. For
                                          ' example, xbar 10, 12, 30 (out), 11 give ranges 2 and
                                          ' 1, so Epsilon is 3 over 2 counts.
                                          If Not (PreviousXbar = -1.7E+308) And Not (CurrentXbar = -1.7E+308) Then
                                                MajorTicks += 1
                                                Epsilon += Math.Abs(PreviousXbar - CurrentXbar)
                                                ColumnSpan += 1
                                                ' Gradient collects xbar weighted by subgroup count;
                                                ' it is divided by CountTotal after the loop.
                                                Gradient += _points(_pointIndex).xbar * _points(_pointIndex).Count
                                                CountTotal += _points(_pointIndex).Count
                                                If _points(_pointIndex).StandardDeviation > 0 Then
                                                      SdSum += _points(_pointIndex).StandardDeviation
                                                End If
                                                SsTotalSum += _points(_pointIndex).SSTotal
                                                SsCountSum += _points(_pointIndex).SsTotalCount
                                          End If
                                    Else
                                          ' An out-of-limit value is marked so that PreviousXbar keeps
                                          ' the last in-limit value. The next moving range then
                                          ' skips over the dropped point.
                                          CurrentXbar = -1.7E+308
                                    End If
                                    If CurrentXbar <> -1.7E+308 Then
                                          PreviousXbar = CurrentXbar
                                    End If
                              End If
                        Next
                  Else
                        For _pointIndex = 1 To _parameters.obscount
                              If _pointIndex Mod 1000 = 0 Then
                                    AppHelpers.Tick()
                                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                              End If
                              If Phase = _points(_pointIndex).Segment Then
                                    If _parameters.RangeChart = 0 Then
                                          SpreadValue = _points(_pointIndex).Range
                                    Else
                                          SpreadValue = _points(_pointIndex).StandardDeviation
                                    End If
                                    ' A subgroup counts only if its spread is present (above the
                                    ' marker), not above SpreadCutoff, and its mean lies within
                                    ' the trim limits.
                                    If SpreadValue > -1.7E+308 AndAlso SpreadValue <= SpreadCutoff AndAlso (_points(_pointIndex).xbar >= LowerTrimLimit And _points(_pointIndex).xbar <= UpperTrimLimit) Then
                                          MajorTicks += 1
                                          ' For subgroups Epsilon sums the subgroup ranges rather
                                          ' than moving ranges.
                                          Epsilon += _points(_pointIndex).Range
                                          If _points(_pointIndex).StandardDeviation > 0 Then
                                                SdSum += _points(_pointIndex).StandardDeviation
                                          End If
                                          SsTotalSum += _points(_pointIndex).SSTotal
                                          SsCountSum += _points(_pointIndex).SsTotalCount
                                          ColumnSpan += 1
                                          Gradient += _points(_pointIndex).xbar * _points(_pointIndex).Count
                                          CountTotal += _points(_pointIndex).Count
                                    End If
                              End If
                        Next
                  End If
                  ' With no kept points Gradient stays 0, and that becomes the centre on the next
                  ' lines.
                  If CountTotal > 0 Then
                        Gradient /= CountTotal
                  End If
                  For LineIndex = 1 To 3
                        ErrorMatrix(Phase, LineIndex) = Gradient
                  Next
                  AppHelpers.Tick()
                  ' Turns the sums into averages per kept point. SdSum only added positive
                  ' deviations but is still divided by every kept point.
                  If MajorTicks > 0 Then
                        SdSum /= MajorTicks
                        Epsilon /= MajorTicks
                  Else
                        SdSum = 0
                        Epsilon = 0
                  End If
                  ' The average range and average deviation are stored for all three lines of this
                  ' phase.
                  For LineIndex = 1 To 3
                        ProjectionMatrix(Phase, LineIndex) = Epsilon
                        SdStats(Phase, LineIndex) = SdSum
                  Next
                  ' The pooled sigma is the square root of SSTotal over SsTotalCount. It needs
                  ' SsCountSum above 1, otherwise it is set to 0.
                  If SsCountSum > 1 Then
                        PooledVariance = SsTotalSum / SsCountSum
                        ChartStats(Phase, 1) = Math.Sqrt(PooledVariance)
                  Else
                        PooledVariance = 0
                        ChartStats(Phase, 1) = 0
                  End If
                  AppHelpers.Tick()
                  ' Each average is divided by its own constant to give the sigma estimates at
                  ' indices 3 and 2. Mode picks which one drives the next pass's limits.
                  ChartStats(Phase, 3) = SdSum / MinY
                  ChartStats(Phase, 2) = Epsilon / Mean
            Next
            AppHelpers.Tick()
            ' Writes the final pass's weighted mean to the centre lines again.
            For LineIndex = 1 To 3
                  ErrorMatrix(Phase, LineIndex) = Gradient
            Next
            AppHelpers.Tick()
            ' Single observations get a second estimate taken from the raw values, starting again
            ' from the base sigma and centre.
            If _parameters.MaxCount = 1 Then
                  TrimSigma = BaseValues(Phase, 1)
                  TrimCenter = BaseMeans(Phase, 1)
                  For Iteration = 1 To RowSpan
                        ' These limits use the full sigma, since each point is one value.
                        UpperTrimLimit = TrimCenter + Norm * TrimSigma
                        LowerTrimLimit = TrimCenter - Norm * TrimSigma
                        YValues(Phase) = 0
                        ZValues(Phase) = 0
                        XValues(Phase) = 0
                        For _pointIndex = 1 To _parameters.obscount
                              If _pointIndex Mod 1000 = 0 Then
                                    AppHelpers.Tick()
                                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                              End If
                              If _points(_pointIndex).Segment = Phase Then
                                    ' The row's values go into RowValues. The measured variable is
                                    ' the one at SampleValues(1).VarNo.
                                    ExportHelpers.ApplyRowValues(_points(_pointIndex).Row, _parameters.NumVars, SampleValues, RowValues, Flags)
                                    ' Reads the measured variable from the row and converts it to
                                    ' Double.
                                    CellValue = CDbl(RowValues(SampleValues(1).VarNo))
                                    If CellValue >= LowerTrimLimit And CellValue <= UpperTrimLimit Then
                                          XValues(Phase) += 1
                                          ZValues(Phase) += CellValue
                                          YValues(Phase) += CellValue * CellValue
                                    End If
                              End If
                        Next
                        AppHelpers.Tick()
                        ' If fewer than two values are in limits, TrimCenter and TrimSigma keep
                        ' their old values, so the next pass reuses the same limits.
                        If XValues(Phase) > 1 Then
                              ZValues(Phase) = ZValues(Phase) / XValues(Phase)
                              ' This is the sample variance, found as (sum of squares minus n
                              ' times mean squared) over (n minus 1). For example, 2, 4 and 6 give
                              ' (56 - 48) / 2 = 4, so sigma is 2. It needs more than one value in
                              ' limits, otherwise the results are set to 0.
                              SampleSd = (YValues(Phase) - ZValues(Phase) * ZValues(Phase) * XValues(Phase)) / (XValues(Phase) - 1)
                              SampleSd = Math.Sqrt(SampleSd)
                              ' The sample deviation is divided by MathHelper2.UnbiasingConstant
                              ' for the kept count to give the sigma used for the next limits.
                              MinX = MathHelper2.UnbiasingConstant(XValues(Phase))
                              TrimSigma = SampleSd / MinX
                              TrimCenter = ZValues(Phase)
                              ' These overwrite the pooled index-1 results from the first loop.
                              ErrorMatrix(Phase, 1) = TrimCenter
                              ChartStats(Phase, 1) = TrimSigma
                              SdStats(Phase, 1) = SampleSd
                        Else
                              ErrorMatrix(Phase, 1) = 0
                              ChartStats(Phase, 1) = 0
                              SdStats(Phase, 1) = 0
                        End If
                  Next
            End If
            ' Index 0 is copied unchanged from the base and input tables, and indices 1 to 3 take
            ' this run's results.
            CorrelationMatrix(Phase, 0) = BaseValues(Phase, 0)
            Heatmap(Phase, 0) = DistanceMatrix(Phase, 0)
            MeanTable(Phase, 0) = BaseMeans(Phase, 0)
            Matrix(Phase, 0) = CovarianceMatrix(Phase, 0)
            For LineIndex = 1 To 3
                  CorrelationMatrix(Phase, LineIndex) = ChartStats(Phase, LineIndex)
                  Heatmap(Phase, LineIndex) = SdStats(Phase, LineIndex)
                  MeanTable(Phase, LineIndex) = ErrorMatrix(Phase, LineIndex)
                  Matrix(Phase, LineIndex) = ProjectionMatrix(Phase, LineIndex)
            Next
            AppHelpers.Tick()
      End Sub
End Class
End Namespace
