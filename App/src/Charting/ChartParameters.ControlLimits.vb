' Computes per-subgroup control limits for a mean chart and a companion range or
' standard-deviation chart, records subgroup statistics into result tables, fills the report page
' titles, and marks which run rule fired for each subgroup. ComputeControlLimits and
' CountRunExceptions both walk XbarCharts by subgroup. Each subgroup maps to a segment through the
' absolute value of its Segment field, and that segment indexes tables such as _sigmaTable
' together with ReferenceCount. ComputeControlLimits writes the limit pairs and the scale extremes
' XLimitsMin/Max and RLimitsMin/Max, and reuses _chartParams.Mean as a per-segment working value.
' The long loops append a progress note and call AppHelpers.Tick every 1000 subgroups.
Namespace Charting
Partial Friend NotInheritable Class ChartParameters
    ''' <summary>
    ''' Writes each subgroup's mean into column 1 and either its range or its standard deviation
    ''' into column 2 through ExportHelpers.StoreResultValue, at the row held in the subgroup's Row
    ''' field; does nothing when TableRows is 0.
    ''' </summary>
    Private Sub FillSubgroupStatistics()
        If TableRows = 0 Then Exit Sub

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(49))

        ClassBoundaries(1) = 1
        For ColorIndex = 1 To _chartParams.obscount
            ' Every 1000th subgroup (1000, 2000, ...) yields through AppHelpers.Tick and appends a
            ' progress note ending in the subgroup number.
            If ColorIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & ColorIndex)
            End If
            ExportHelpers.StoreResultValue(XbarCharts(ColorIndex).xbar, 1, 1, XbarCharts(ColorIndex).Row, ClassBoundaries, ContingencyTable)
            ' RangeChart 0 selects the range as the second statistic; any other value selects the
            ' standard deviation.
            If _chartParams.RangeChart = 0 Then
                ExportHelpers.StoreResultValue(XbarCharts(ColorIndex).Range, 2, 1, XbarCharts(ColorIndex).Row, ClassBoundaries, ContingencyTable)

            Else
                ExportHelpers.StoreResultValue(XbarCharts(ColorIndex).StandardDeviation, 2, 1, XbarCharts(ColorIndex).Row, ClassBoundaries, ContingencyTable)

            End If
        Next

    End Sub
    ''' <summary>
    ''' Fills the page title, a source-name line, an optional subtitle line, and an emptied third
    ''' line.
    ''' </summary>
    Private Sub SetReportTitles()
        '=====================================================================
        '        DEFINE PLAIN TEXT TITLES
        '-----------------------------------------------------------------------
        ReferenceType.PageTitle.Title = _messages(1)
        ReferenceType.PageTitle.Line1a = _messages(19)
        ReferenceType.PageTitle.Line1b = SourceName
        If _chartParams.ReportSubTitle > "" Then
            ReferenceType.PageTitle.Line2a = _messages(122)
            ReferenceType.PageTitle.Line2b = _chartParams.ReportSubTitle
        End If
        ReferenceType.PageTitle.Line3a = ""
        ReferenceType.PageTitle.Line3b = ""
    End Sub
    ''' <summary>
    ''' For each usable subgroup, computes primary and secondary limits first for the mean chart and
    ''' then for the range or standard-deviation chart, widening the running extremes that scale
    ''' both charts; exits at once when neither limit set is enabled.
    ''' </summary>
    Private Sub ComputeControlLimits()
        If _chartParams.PrimaryFlag + _chartParams.SecondaryFlag = 0 Then Exit Sub

        ' DOES GENERAL CALCULATIONS FOR HET CHARTS

        'determine the range for the primary and secondary scales
        XLimitsMax = -1.7E+308
        ' The maximum starts at the lowest Double and the minimum at the highest, so any finite
        ' limit lies between them. XLimitsMax and XLimitsMin hold the extremes of the mean chart
        ' limits.
        XLimitsMin = -XLimitsMax
        RLimitsMax = -1.7E+308
        ' RLimitsMax and RLimitsMin are seeded the same way for the range or spread chart limits.
        RLimitsMin = -RLimitsMax

        For SubgroupIndex = 1 To _chartParams.obscount
            If SubgroupIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
            End If
            ' Segment may be negative, and its absolute value picks the segment row; a subgroup
            ' with segment 0 or a count of 0 is skipped and keeps whatever limits it already had.
            SegmentIndex = Math.Abs(XbarCharts(SubgroupIndex).Segment)
            If XbarCharts(SubgroupIndex).Count > 0 And SegmentIndex > 0 Then
                ' StatisticSigma is the spread of a sample mean, sigma divided by the square root of
                ' the sample size. For example, sigma 2 and Count 4 give 1, so PrimaryMult 3 puts
                ' the limits at mean plus or minus 3.
                StatisticSigma = _sigmaTable(SegmentIndex, ReferenceCount) / Math.Sqrt(XbarCharts(SubgroupIndex).Count)
                'Get Mean for whole series or by subseries if run stats
                If _chartParams.FixedMeanInt = 0 Then
                    ' FixedMeanInt 0 takes the center line from column 1 of ResidualMatrix, and
                    ' any other value takes it from column 0.
                    _chartParams.Mean(SegmentIndex) = ResidualMatrix(SegmentIndex, 1)
                Else
                    _chartParams.Mean(SegmentIndex) = ResidualMatrix(SegmentIndex, 0)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    LimitWidth = _chartParams.PrimaryMult * StatisticSigma
                    XbarCharts(SubgroupIndex).XPriLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    XbarCharts(SubgroupIndex).XPriLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    ' Each new limit is passed with the running minimum and maximum, so after the
                    ' loop XLimitsMin and XLimitsMax span every primary and secondary mean-chart
                    ' limit.
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).XPriLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).XPriLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                If _chartParams.SecondaryFlag = 1 Then
                    LimitWidth = _chartParams.SecondaryMult * StatisticSigma
                    XbarCharts(SubgroupIndex).XSecLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    XbarCharts(SubgroupIndex).XSecLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).XSecLimits.Upper, XLimitsMin, XLimitsMax)
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).XSecLimits.Lower, XLimitsMin, XLimitsMax)
                End If
                ' From here Mean(SegmentIndex) is overwritten with the spread chart's center, so
                ' the mean-chart limits above must be set first, and after the loop Mean holds
                ' spread-chart centers. For a range chart a full-size subgroup (Count = MaxCount)
                ' uses the stored ThirdMeanConstant, while a smaller one gets GetD3Constant for
                ' its own count.
                If _chartParams.RangeChart = 0 Then
                    _chartParams.Mean(SegmentIndex) = CovarianceMatrix(SegmentIndex, ReferenceCount)
                    If XbarCharts(SubgroupIndex).Count = _chartParams.MaxCount Then
                        Target = _chartParams.ThirdMeanConstant
                    Else
                        Target = MathHelper2.GetD3Constant(XbarCharts(SubgroupIndex).Count, FittedValues)
                    End If
                    StatisticSigma = Target * _sigmaTable(SegmentIndex, ReferenceCount)
                Else
                    ' For a standard-deviation chart the factor is FirstMeanConstant at full size,
                    ' or otherwise GetF1Constant from the count and its normalized form. For
                    ' example, a factor of 0.3 with sigma 2 gives StatisticSigma 0.6, and
                    ' PrimaryMult 3 then gives a width of 1.8.
                    If XbarCharts(SubgroupIndex).Count = _chartParams.MaxCount Then
                        MaximumY = _chartParams.FirstMeanConstant
                    Else
                        MarginRight = MathHelper2.NormalizeCount(XbarCharts(SubgroupIndex).Count)
                        MaximumY = MathHelper2.GetF1Constant(XbarCharts(SubgroupIndex).Count, MarginRight)
                    End If
                    _chartParams.Mean(SegmentIndex) = _altMeanTable(SegmentIndex, ReferenceCount)
                    StatisticSigma = MaximumY * _sigmaTable(SegmentIndex, ReferenceCount)
                End If
                If _chartParams.PrimaryFlag = 1 Then
                    LimitWidth = _chartParams.PrimaryMult * StatisticSigma
                    XbarCharts(SubgroupIndex).Rprilimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    ' A range or standard deviation is never negative, so the lower limit is
                    ' clamped at 0. For example, mean 1.5 with LimitWidth 2.4 gives 0, not -0.9.
                    If _chartParams.Mean(SegmentIndex) - LimitWidth < 0 Then
                        XbarCharts(SubgroupIndex).Rprilimits.Lower = 0
                    Else
                        XbarCharts(SubgroupIndex).Rprilimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    End If
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).Rprilimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).Rprilimits.Lower, RLimitsMin, RLimitsMax)
                End If
                ' Secondary limits follow the same rule with SecondaryMult, including the clamp at
                ' 0.
                If _chartParams.SecondaryFlag = 1 Then
                    LimitWidth = _chartParams.SecondaryMult * StatisticSigma
                    XbarCharts(SubgroupIndex).RSecLimits.Upper = _chartParams.Mean(SegmentIndex) + LimitWidth
                    If _chartParams.Mean(SegmentIndex) - LimitWidth < 0 Then
                        XbarCharts(SubgroupIndex).RSecLimits.Lower = 0
                    Else
                        XbarCharts(SubgroupIndex).RSecLimits.Lower = _chartParams.Mean(SegmentIndex) - LimitWidth
                    End If
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).RSecLimits.Upper, RLimitsMin, RLimitsMax)
                    MathHelper.UpdateRange(XbarCharts(SubgroupIndex).RSecLimits.Lower, RLimitsMin, RLimitsMax)
                End If
            End If
        Next

        ' Ticks once more after the loop, whatever the subgroup count.
        AppHelpers.Tick()
    End Sub
    ''' <summary>
    ''' Takes each segment in turn and runs the rule check on that segment's subgroups in subgroup
    ''' order, storing the number of the first rule that fired in Xruns or Rruns; NumExceptions
    ''' counts the subgroups whose Rruns is non-zero.
    ''' </summary>
    Private Sub CountRunExceptions()
        '-----------------------------------------------------------------------
        'Purpose: Track runs outside 2-sigma, 3-sigma and 6-sigma
        'Records: NumExceptions, Rruns
        '-----------------------------------------------------------------------
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(136))
        _chartParams.NumExceptions = 0

        ' If runs requested, differentiate between runs of 2- and 3-sigma
        ' from beyond 3-sigma by using last two rules.
        If _chartParams.UseRuns = 0 Then
            ' With runs off only rule 1 is examined; with runs on, rules 1 through 7 are, so
            ' Ordering needs at least SectionCount entries.
            SectionCount = 1
        Else
            SectionCount = 7
        End If

        '  Cycle through each segment.
        For SegmentIndex = 1 To BinCount
            ' The EWMA and moving-average state is cleared for each segment, so one segment's
            ' history does not carry into the next.
            _chartParams.EwmaFirstFlag = 0
            _chartParams.Newma = 0
            _chartParams.NewmaR = 0
            _chartParams.Nma = 0

            ' Cycle through each sample in segment
            For SubgroupIndex = 1 To _chartParams.obscount
                If SubgroupIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
                End If

                If SegmentIndex = Math.Abs(XbarCharts(SubgroupIndex).Segment) Then
                    'Call routine to check zones, output text within the routine
                    ControlChartHelpers.EvaluateRunRules(SegmentIndex, SubgroupIndex, ReferenceCount, _chartParams, ResidualMatrix, _sigmaTable, CovarianceMatrix, _altMeanTable, XbarCharts, Ordering, _panel)
                    ' Exit For makes the lowest-numbered non-zero Ordering entry win: with
                    ' Ordering(1) = 0 and Ordering(3) = 5, the value recorded is 3. ChartType 1
                    ' stores it in Xruns, and any other type stores it in Rruns.
                    For SortKey = 1 To SectionCount
                        If Ordering(SortKey) <> 0 Then
                            If _chartParams.ChartType = 1 Then
                                XbarCharts(SubgroupIndex).Xruns = SortKey
                            Else
                                XbarCharts(SubgroupIndex).Rruns = SortKey
                            End If
                            Exit For
                        End If
                    Next
                    ' Only Rruns is tested here, whatever the chart type.
                    If XbarCharts(SubgroupIndex).Rruns <> 0 Then
                        _chartParams.NumExceptions = _chartParams.NumExceptions + 1
                    End If
                End If
            Next 'obs loop
            ' Ticks once at the end of each segment.
            AppHelpers.Tick()
        Next 'segment loop
    End Sub
End Class
End Namespace
