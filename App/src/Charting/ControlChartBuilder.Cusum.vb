' Computes per-point data for a mean chart and its companion spread chart: two-sided CUSUM sums,
' control limits, the values written to the result grid, and the report title lines. All of it
' works through the shared `_points` array, indexed from 1 to `_parameters.obscount`. Points are
' grouped into phases by the absolute value of their `Segment`, and the per-phase statistics are
' looked up by that phase. While building, the methods widen shared plot extents and call
' `AppHelpers.Tick` with a progress note every 1000 points.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder

    ''' <summary>
    ''' Runs a tabular CUSUM separately for each phase whose `XSigma` is positive, and only when
    ''' `showCusum` is 1. Each phase walks its points in index order. For example, with `CuSumK` =
    ''' 0.5 and prior sums of 0, a standardized value of 1.2 gives an upper sum of 0.7, while the
    ''' lower sum stays at 0 because -1.7 is floored.
    ''' </summary>
    Private Sub UpdateCusum()
        Dim FirstPoint As Integer
        ' The plot range starts at plus and minus H, so the decision bounds stay inside it. Each
        ' stored sum can then widen it.
        CusumPlotMax = _parameters.CusumH
        CusumPlotMin = -_parameters.CusumH
        For Phase = 1 To EndColumn
            ' Reset for each phase so the head start below applies once per phase, at its first
            ' non-empty point.
            FirstPoint = 1
            If (_parameters.showCusum = 1 And _parameters.XSigma(Phase) > 0) Then
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(120))
                ' The sums restart at zero for each phase, so no phase carries over another's
                ' drift.
                UpperCusum = 0
                LowerCusum = 0
                For _pointIndex = 1 To _parameters.obscount
                    If _pointIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                    End If
                    ' The sign of `Segment` is ignored, so points with negative segments still
                    ' belong to their phase.
                    If Math.Abs(_points(_pointIndex).Segment) = Phase Then
                        ' Empty subgroups store -1.7E+308 in both sums. They leave the running
                        ' sums and the plot extent unchanged.
                        If _points(_pointIndex).Count = 0 Then
                            _points(_pointIndex).Cusum.Upper = -1.7E+308
                            _points(_pointIndex).Cusum.Lower = -1.7E+308
                        Else
                            If FirstPoint = 1 Then
                                ' A nonzero `CuSumStart` gives both sums a head start of H/2 (for
                                ' example, 2.5 when H is 5), applied before the first update.
                                If _parameters.CuSumStart <> 0 Then
                                    UpperCusum = _parameters.CusumH / 2
                                    LowerCusum = _parameters.CusumH / 2
                                End If
                                FirstPoint = 0
                            End If
                            ' Standardizes the subgroup mean against the phase centre and sigma.
                            Phi = (_points(_pointIndex).xbar - _parameters.XCenter(Phase)) / _parameters.XSigma(Phase)
                            UpperCusum = MathHelper.Larger(0.0#, Phi - _parameters.CuSumK + UpperCusum)
                            LowerCusum = MathHelper.Larger(0.0#, -Phi - _parameters.CuSumK + LowerCusum)
                            _points(_pointIndex).Cusum.Upper = UpperCusum
                            ' The lower sum is kept positive while running but stored negated, so
                            ' it plots below zero.
                            _points(_pointIndex).Cusum.Lower = -LowerCusum
                            MathHelper.Update(UpperCusum, CusumPlotMin, CusumPlotMax)
                            MathHelper.Update(-LowerCusum, CusumPlotMin, CusumPlotMax)
                            ' The crossing point keeps its stored value, and only later points see
                            ' the restart: from 0, from H/2, or no restart for any other
                            ' `CuSumRestart` value.
                            If UpperCusum > _parameters.CusumH Then
                                If _parameters.CuSumRestart = 0 Then
                                    UpperCusum = 0
                                ElseIf _parameters.CuSumRestart = 1 Then
                                    UpperCusum = _parameters.CusumH / 2
                                End If
                            End If
                            If LowerCusum > _parameters.CusumH Then
                                If _parameters.CuSumRestart = 0 Then
                                    LowerCusum = 0
                                ElseIf _parameters.CuSumRestart = 1 Then
                                    LowerCusum = _parameters.CusumH / 2
                                End If
                            End If
                        End If
                    End If
                Next _pointIndex
                AppHelpers.Tick()
            End If
        Next Phase
    End Sub
    ''' <summary>
    ''' Does nothing when `Counter` is 0. Otherwise it writes each point's mean as value 1 at the
    ''' point's `Row`, and its range or standard deviation as value 2. The choice between range and
    ''' standard deviation follows `RangeChart`, the same switch `ComputeControlLimits` uses.
    ''' </summary>
    Private Sub UpdateXbarValues()
        If Counter = 0 Then Exit Sub
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(49))
        PivotIndices(1) = 1
        For Cycle = 1 To _parameters.obscount
            If Cycle Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Cycle))
            End If
            ExportHelpers.StoreResultValue(_points(Cycle).xbar, 1, 1, _points(Cycle).Row, PivotIndices, GridIndices)
            If _parameters.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(_points(Cycle).Range, 2, 1, _points(Cycle).Row, PivotIndices, GridIndices)
            Else
                ExportHelpers.StoreResultValue(_points(Cycle).StandardDeviation, 2, 1, _points(Cycle).Row, PivotIndices, GridIndices)
            End If
        Next Cycle
    End Sub
    ''' <summary>
    ''' Fills the page title from the message table and `Source`. The second line is set only for a
    ''' nonempty subtitle; otherwise it is left as it was. The third line is always cleared.
    ''' </summary>
    Private Sub SetReportHeader()
        Header.PageTitle.Title = _messages(1)
        Header.PageTitle.Line1a = _messages(19)
        Header.PageTitle.Line1b = Source
        If _parameters.ReportSubTitle > "" Then
            Header.PageTitle.Line2a = _messages(122)
            Header.PageTitle.Line2b = _parameters.ReportSubTitle
        End If
        Header.PageTitle.Line3a = ""
        Header.PageTitle.Line3b = ""
    End Sub
    ''' <summary>
    ''' Exits when both the primary and the secondary flag are 0. Otherwise, for each non-empty
    ''' point with a positive phase, it sets mean and spread limits at the centre plus or minus a
    ''' multiple of the statistic's sigma.
    ''' </summary>
    Private Sub ComputeControlLimits()
        If _parameters.PrimaryFlag + _parameters.SecondaryFlag = 0 Then Exit Sub
        ' XLimitsMax and XLimitsMin collect the extent of the mean-chart limits, and RLimitsMax and RLimitsMin collect
        ' that of the spread chart. Each pair starts inverted so the first limit replaces it.
        XLimitsMax = -1.7E+308
        XLimitsMin = -XLimitsMax
        RLimitsMax = -1.7E+308
        RLimitsMin = -RLimitsMax
        For _pointIndex = 1 To _parameters.obscount
            If _pointIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
            End If
            Phase = Math.Abs(_points(_pointIndex).Segment)
            If _points(_pointIndex).Count > 0 And Phase > 0 Then
                ' The sigma of a subgroup mean shrinks with the square root of the count. For
                ' example, a phase sigma of 2 with 4 observations gives 1, so a multiplier of 3
                ' makes limits 3 either side of the mean.
                StatisticSigma = CorrelationMatrix(Phase, Mode) / Math.Sqrt(_points(_pointIndex).Count)
                ' `FixedMeanInt` picks which column of `MeanTable` supplies the centre line.
                If _parameters.FixedMeanInt = 0 Then
                    _parameters.Mean(Phase) = MeanTable(Phase, 1)
                Else
                    _parameters.Mean(Phase) = MeanTable(Phase, 0)
                End If
                If _parameters.PrimaryFlag = 1 Then
                    LimitWidth = _parameters.PrimaryMult * StatisticSigma
                    _points(_pointIndex).XPriLimits.Upper = _parameters.Mean(Phase) + LimitWidth
                    _points(_pointIndex).XPriLimits.Lower = _parameters.Mean(Phase) - LimitWidth
                    MathHelper.Update(_points(_pointIndex).XPriLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.Update(_points(_pointIndex).XPriLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                If _parameters.SecondaryFlag = 1 Then
                    LimitWidth = _parameters.SecondaryMult * StatisticSigma
                    _points(_pointIndex).XSecLimits.Upper = _parameters.Mean(Phase) + LimitWidth
                    _points(_pointIndex).XSecLimits.Lower = _parameters.Mean(Phase) - LimitWidth
                    MathHelper.Update(_points(_pointIndex).XSecLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.Update(_points(_pointIndex).XSecLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                ' `_parameters.Mean(Phase)` is reused here as the spread centre, so after this
                ' loop it holds that centre rather than the mean. For full subgroups (`Count` =
                ' `MaxCount`), the stored constant is used; other sizes get their factor from the
                ' count.
                If _parameters.RangeChart = 0 Then
                    _parameters.Mean(Phase) = Matrix(Phase, Mode)
                    If _points(_pointIndex).Count = _parameters.MaxCount Then
                        Weight = _parameters.ThirdMeanConstant
                    Else
                        Weight = MathHelper2.GetD3OfCount(_points(_pointIndex).Count, ResidualValues)
                    End If
                    StatisticSigma = Weight * CorrelationMatrix(Phase, Mode)
                Else
                    If _points(_pointIndex).Count = _parameters.MaxCount Then
                        MaxValue = _parameters.FirstMeanConstant
                    Else
                        ' For standard-deviation charts with a partial subgroup, the c4 factor for
                        ' the count feeds `GetF1`.
                        OriginX = MathHelper2.GetC4OfCount(_points(_pointIndex).Count)
                        MaxValue = MathHelper2.GetF1(_points(_pointIndex).Count, OriginX)
                    End If
                    _parameters.Mean(Phase) = Heatmap(Phase, Mode)
                    StatisticSigma = MaxValue * CorrelationMatrix(Phase, Mode)
                End If
                If _parameters.PrimaryFlag = 1 Then
                    LimitWidth = _parameters.PrimaryMult * StatisticSigma
                    _points(_pointIndex).Rprilimits.Upper = _parameters.Mean(Phase) + LimitWidth
                    ' Spread statistics cannot be negative, so the lower limit is clipped at 0.
                    ' For example, a centre of 1 with a width of 1.5 gives a lower limit of 0.
                    If _parameters.Mean(Phase) - LimitWidth < 0 Then
                        _points(_pointIndex).Rprilimits.Lower = 0
                    Else
                        _points(_pointIndex).Rprilimits.Lower = _parameters.Mean(Phase) - LimitWidth
                    End If
                    MathHelper.Update(_points(_pointIndex).Rprilimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.Update(_points(_pointIndex).Rprilimits.Lower, RLimitsMin, RLimitsMax)
                End If
                If _parameters.SecondaryFlag = 1 Then
                    LimitWidth = _parameters.SecondaryMult * StatisticSigma
                    _points(_pointIndex).RSecLimits.Upper = _parameters.Mean(Phase) + LimitWidth
                    If _parameters.Mean(Phase) - LimitWidth < 0 Then
                        _points(_pointIndex).RSecLimits.Lower = 0
                    Else
                        _points(_pointIndex).RSecLimits.Lower = _parameters.Mean(Phase) - LimitWidth
                    End If
                    MathHelper.Update(_points(_pointIndex).RSecLimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.Update(_points(_pointIndex).RSecLimits.Lower, RLimitsMin, RLimitsMax)
                End If
            End If
        Next _pointIndex
        ' A final tick follows the loop, since the in-loop tick fires only on multiples of 1000.
        AppHelpers.Tick()
    End Sub
End Class
End Namespace
