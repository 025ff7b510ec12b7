' Computes per-subgroup control limits for an X-bar chart and a companion range or
' standard-deviation chart, writes subgroup statistics to result cells, fills the chart title
' block and counts run-rule exceptions. Each routine walks _subgroups from 1 to
' _chartParams.obscount and uses segment-level tables (MeanTable, SegmentSigmas, CoefficientTable,
' SecondaryCoefficients) indexed by the absolute segment number and ColumnIndex.
' _chartParams.Mean(SegmentIndex) is used as scratch space: ComputeControlLimits overwrites it
' first with the X-bar centre line and then with the range or deviation centre line. Loop counters
' such as SubgroupIndex and SegmentIndex are not local to these routines.
Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator
#Region "Variable Declarations"
#End Region

#Region "ComputeSubgroupStatistics"
    ''' <summary>
    ''' Writes each subgroup's mean to result column 1 and, at the same row, its range or standard
    ''' deviation to column 2; nothing is written when Mark is zero.
    ''' </summary>
    Private Sub ComputeSubgroupStatistics()
        If Mark = 0 Then Exit Sub
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(49))
        Pivots(1) = 1
        For ScrollOffset = 1 To _chartParams.obscount
            ' Every 1000th subgroup yields to the UI and posts a progress note with the current
            ' count, so it fires at 1000, 2000 and so on.
            If ScrollOffset Mod 1000 = 0 Then AppHelpers.Tick() : RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & ScrollOffset)
            Call ExportHelpers.StoreResultValue(_subgroups(ScrollOffset).xbar, 1, 1, _subgroups(ScrollOffset).Row, Pivots, Cells)
            ' RangeChart = 0 selects the range, matching the same switch in ComputeControlLimits;
            ' any other value selects the standard deviation.
            If _chartParams.RangeChart = 0 Then
                Call ExportHelpers.StoreResultValue(_subgroups(ScrollOffset).Range, 2, 1, _subgroups(ScrollOffset).Row, Pivots, Cells)
            Else
                Call ExportHelpers.StoreResultValue(_subgroups(ScrollOffset).StandardDeviation, 2, 1, _subgroups(ScrollOffset).Row, Pivots, Cells)
            End If
        Next
    End Sub
#End Region

#Region "Headings and Text Subroutines "
    Private Sub SetTitleBlock()
        '  Puts heading on primary chart
        With EstimatorKind.PageTitle
            .Title = _labels(1)
            .Line1a = _labels(19)
            .Line1b = Formula
            ' The comparison is true for any non-empty subtitle; when it is empty, Line2a and
            ' Line2b are left unchanged.
            If _chartParams.ReportSubTitle > "" Then
                .Line2a = _labels(122)
                .Line2b = _chartParams.ReportSubTitle
            End If
            .Line3a = ""
            .Line3b = ""
        End With
    End Sub
#End Region

#Region "ComputeControlLimits"
    ''' <summary>
    ''' Gives every counted subgroup its own limits as centre ± multiplier × sigma, so limits vary
    ''' with subgroup size; for example a segment sigma of 2 with a count of 4 gives 2/√4 = 1, and
    ''' with PrimaryMult 3 and mean 10 the X-bar limits are 13 and 7.
    ''' </summary>
    Private Sub ComputeControlLimits()
        ' With both the primary and secondary flags at zero no limits are computed and the extrema
        ' keep their previous values.
        If (_chartParams.PrimaryFlag + _chartParams.SecondaryFlag) = 0 Then Exit Sub
        ' Each min/max pair starts at opposite ends near the Double range, so any real limit falls
        ' inside it. XLimitsMin and XLimitsMax track the X-bar limits; RLimitsMin and RLimitsMax track the
        ' range or deviation limits.
        XLimitsMax = -1.7E+308
        XLimitsMin = -XLimitsMax
        RLimitsMax = -1.7E+308
        RLimitsMin = -RLimitsMax
        For SubgroupIndex = 1 To _chartParams.obscount
            If SubgroupIndex Mod 1000 = 0 Then AppHelpers.Tick() : RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
            ' The segment sign is ignored here, so a negative segment uses the same tables as its
            ' positive counterpart.
            SegmentIndex = Math.Abs(_subgroups(SubgroupIndex).Segment)
            ' Subgroups with no observations or segment 0 get no limits and do not move the
            ' extrema.
            If _subgroups(SubgroupIndex).Count > 0 And SegmentIndex > 0 Then  ' Allow for zero starting values
                StatisticSigma = SegmentSigmas(SegmentIndex, ColumnIndex) / Math.Sqrt(_subgroups(SubgroupIndex).Count)
                ' FixedMeanInt = 0 takes the centre from column 1 of MeanTable; any other value
                ' takes column 0.
                If _chartParams.FixedMeanInt = 0 Then
                    _chartParams.Mean(SegmentIndex) = MeanTable(SegmentIndex, 1)
                Else
                    _chartParams.Mean(SegmentIndex) = MeanTable(SegmentIndex, 0)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    LimitWidth = _chartParams.PrimaryMult * StatisticSigma
                    _subgroups(SubgroupIndex).XPriLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    _subgroups(SubgroupIndex).XPriLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    ' Each limit is passed with the running X-bar pair so that pair can reflect
                    ' all primary and secondary limits.
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).XPriLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).XPriLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                If _chartParams.SecondaryFlag = 1 Then
                    LimitWidth = _chartParams.SecondaryMult * StatisticSigma
                    _subgroups(SubgroupIndex).XSecLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    _subgroups(SubgroupIndex).XSecLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).XSecLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).XSecLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                If _chartParams.RangeChart = 0 Then ' Compute range limits
                    ' Mean(SegmentIndex) now switches from the X-bar centre line to the range or
                    ' deviation centre line, so the X-bar limits above must be set before this
                    ' line.
                    _chartParams.Mean(SegmentIndex) = CoefficientTable(SegmentIndex, ColumnIndex)
                    ' Full-size subgroups reuse ThirdMeanConstant rather than recomputing d3;
                    ' other sizes compute it from the count and Residuals. The spread here is
                    ' factor × segment sigma, with no √n division.
                    If _subgroups(SubgroupIndex).Count = _chartParams.MaxCount Then
                        ChiSquare = _chartParams.ThirdMeanConstant
                    Else
                        ChiSquare = MathHelper2.d3(_subgroups(SubgroupIndex).Count, Residuals)
                    End If
                    StatisticSigma = ChiSquare * SegmentSigmas(SegmentIndex, ColumnIndex)
                Else
                    ' For the deviation chart, full-size subgroups use FirstMeanConstant; smaller
                    ' ones derive the factor from C4ForSubgroup and f1 for that count.
                    If _subgroups(SubgroupIndex).Count = _chartParams.MaxCount Then
                        SecondaryCombinedSpread = _chartParams.FirstMeanConstant
                    Else
                        CombinedSpread = MathHelper2.C4ForSubgroup(_subgroups(SubgroupIndex).Count)
                        SecondaryCombinedSpread = MathHelper2.f1(_subgroups(SubgroupIndex).Count, CombinedSpread)
                    End If
                    _chartParams.Mean(SegmentIndex) = SecondaryCoefficients(SegmentIndex, ColumnIndex)
                    StatisticSigma = SecondaryCombinedSpread * SegmentSigmas(SegmentIndex, ColumnIndex)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    LimitWidth = _chartParams.PrimaryMult * StatisticSigma
                    _subgroups(SubgroupIndex).Rprilimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    ' A range or deviation cannot be negative, so the lower limit is floored at 0;
                    ' a centre of 1.5 with width 2.1 gives −0.6, stored as 0.
                    If _chartParams.Mean(SegmentIndex) - LimitWidth < 0 Then
                        _subgroups(SubgroupIndex).Rprilimits.Lower = 0
                    Else
                        _subgroups(SubgroupIndex).Rprilimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    End If
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).Rprilimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).Rprilimits.Lower, RLimitsMin, RLimitsMax)
                End If
                If _chartParams.SecondaryFlag = 1 Then
                    LimitWidth = _chartParams.SecondaryMult * StatisticSigma
                    _subgroups(SubgroupIndex).RSecLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    If _chartParams.Mean(SegmentIndex) - LimitWidth < 0 Then
                        _subgroups(SubgroupIndex).RSecLimits.Lower = 0
                    Else
                        _subgroups(SubgroupIndex).RSecLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    End If
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).RSecLimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.CompareWithUSLLSL(_subgroups(SubgroupIndex).RSecLimits.Lower, RLimitsMin, RLimitsMax)
                End If
            End If
        Next
        ' Final yield to the UI once all subgroups are processed.
        AppHelpers.Tick()
    End Sub
#End Region

#Region "CountRunExceptions"
    ''' <summary>
    ''' Evaluates run rules segment by segment, recording on each subgroup the first rule that fired
    ''' and counting flagged subgroups.
    ''' </summary>
    Private Sub CountRunExceptions()
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(136))
        _chartParams.NumExceptions = 0
        ' With UseRuns = 0 only the first rule slot is inspected; otherwise slots 1 to 7 are.
        If _chartParams.UseRuns = 0 Then Serial = 1 Else Serial = 7
        For SegmentIndex = 1 To SegmentCount
            ' Moving-average state starts fresh for each segment so one segment's history does not
            ' carry into the next.
            _chartParams.EwmaFirstFlag = 0 ' Flag for first 
            _chartParams.Newma = 0
            _chartParams.NewmaR = 0
            _chartParams.Nma = 0
            For SubgroupIndex = 1 To _chartParams.obscount
                If SubgroupIndex Mod 1000 = 0 Then AppHelpers.Tick() : RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
                If SegmentIndex = Math.Abs(_subgroups(SubgroupIndex).Segment) Then
                    Call ControlChartHelpers.EvaluateRunRules(SegmentIndex, SubgroupIndex, ColumnIndex, _chartParams, MeanTable, SegmentSigmas, CoefficientTable, SecondaryCoefficients, _subgroups, Sorted, _panelForm)
                    For PageNumber = 1 To Serial
                        ' The lowest-numbered non-zero slot wins: Sorted = (0, 0, 5, …) records 3.
                        ' ChartType 1 stores it in Xruns, other types in Rruns.
                        If Sorted(PageNumber) <> 0 Then
                            If _chartParams.ChartType = 1 Then
                                _subgroups(SubgroupIndex).Xruns = PageNumber
                                Exit For
                            End If
                            _subgroups(SubgroupIndex).Rruns = PageNumber
                            Exit For
                        End If
                    Next
                    ' NumExceptions counts subgroups whose Rruns is non-zero.
                    If _subgroups(SubgroupIndex).Rruns <> 0 Then _chartParams.NumExceptions += 1
                End If
            Next
            ' Yields to the UI after each segment's pass.
            AppHelpers.Tick()
        Next
    End Sub
#End Region

End Class
End Namespace
