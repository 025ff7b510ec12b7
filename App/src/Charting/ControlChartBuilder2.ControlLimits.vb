' Computes per-segment control limits for the spread chart and the mean chart, then counts points
' that break run rules, writing results into the shared _barParams arrays indexed by segment
' 1.._pointCount2. CalculateControlLimits and CalculateSpecLimits also widen the running plot
' extents (_rangePlotMin/Max or _sdPlotMin/Max, and _meanPlotMin/Max) so every limit line fits on
' its axis. Both hand each segment to ControlChartHelpers.ComputeRegressionLine with that chart's
' slope and intercept slots. CountRunExceptions relies on the centre and sigma tables these fill,
' and on _groupSizes being refreshed by EvaluateRunRules for each point.
Namespace Charting
    Partial Friend NotInheritable Class ControlChartBuilder2

        ''' <summary>
        ''' For each segment, picks a centre line and two scaled sigmas (range-based when RangeChart
        ''' is 0, otherwise from the other constants), stores them in rcenter and rsigma, then
        ''' derives primary and secondary limit bands from them.
        ''' </summary>
        Private Sub CalculateControlLimits()
            For _chartIndex = 1 To _pointCount2
                ' Both branches scale the segment's _sampleSizes entry by two constants; only the
                ' constants, the centre table and the axis pair differ.
                If _barParams.RangeChart = 0 Then
                    _meanValue = _barParams.ThirdMeanConstant
                    _meanSeed = _fallbackMean
                    _meanAverage = MathHelper2.LookupTableValue(_barParams.mincount(_chartIndex), _sampleMeans)
                    _rangeSpan = MathHelper2.LookupTableValue2(_barParams.mincount(_chartIndex), _sampleSums)
                    _combinedSigma = MathHelper.Larger(_meanSeed, _rangeSpan)
                    _centerLine = _centerFactors(_chartIndex, _columnIndex)
                    _residual = _meanValue * _sampleSizes(_chartIndex, _columnIndex)
                    _correlation = _meanAverage * _sampleSizes(_chartIndex, _columnIndex)
                    ' _intercept keeps the larger of the two scaled sigmas and is what rsigma
                    ' records; _residual, not _intercept, drives the primary band below.
                    _intercept = MathHelper.Larger(_residual, _correlation)
                    _spreadAxisMin = _rangePlotMin
                    _spreadAxisMax = _rangePlotMax
                Else
                    _previousCenter = _barWidth
                    _firstSample = _barParams.FirstMeanConstant
                    _barGap = MathHelper2.ComputeFactor(_barParams.mincount(_chartIndex))
                    _secondSample = MathHelper2.ComputeFactor2(_barParams.mincount(_chartIndex), _barGap)
                    _axisOffset = MathHelper.Larger(_previousCenter, _barGap)
                    _f1Value = MathHelper.Larger(_firstSample, _secondSample)
                    _centerLine = _altCenterTable(_chartIndex, _columnIndex)
                    _residual = _firstSample * _sampleSizes(_chartIndex, _columnIndex)
                    _correlation = _secondSample * _sampleSizes(_chartIndex, _columnIndex)
                    _intercept = MathHelper.Larger(_residual, _correlation)
                    _spreadAxisMin = _sdPlotMin
                    _spreadAxisMax = _sdPlotMax
                End If
                _barParams.rcenter(_chartIndex) = _centerLine
                _barParams.rsigma(_chartIndex) = _intercept
                If _barParams.PrimaryMult <> 0 Then
                    ' With centre 2.0, PrimaryMult 3 and _residual 0.5, the band is 0.5 to 3.5; a
                    ' _rangePlotMax of 3.0 would then rise to 3.5.
                    _limitUpper = _centerLine + _barParams.PrimaryMult * _residual
                    _limitLower = _centerLine - _barParams.PrimaryMult * _residual
                    If _barParams.RangeChart = 0 Then
                        ' Across all segments, _rangePlotMax and _rangePlotMin keep the highest
                        ' upper and lowest lower limit for RangeChart 0. _sdPlotMax and _sdPlotMin do
                        ' the same for the other kind. All four must be seeded before the loop.
                        If _rangePlotMax < _limitUpper Then
                            _rangePlotMax = _limitUpper
                        End If
                        If _rangePlotMin > _limitLower Then
                            _rangePlotMin = _limitLower
                        End If
                        ' The unused chart kind's limit slots are zeroed for this segment so later
                        ' readers see limits on exactly one of the two charts.
                        _barParams.rbarLow(_chartIndex) = _limitLower
                        _barParams.rbarUp(_chartIndex) = _limitUpper
                        _barParams.sbarLow(_chartIndex) = 0
                        _barParams.sbarUp(_chartIndex) = 0
                    Else
                        If _sdPlotMax < _limitUpper Then
                            _sdPlotMax = _limitUpper
                        End If
                        If _sdPlotMin > _limitLower Then
                            _sdPlotMin = _limitLower
                        End If
                        _barParams.rbarLow(_chartIndex) = 0
                        _barParams.rbarUp(_chartIndex) = 0
                        _barParams.sbarLow(_chartIndex) = _limitLower
                        _barParams.sbarUp(_chartIndex) = _limitUpper
                    End If
                End If
                AppHelpers.Tick()
                If _barParams.SecondaryFlag <> 0 Then
                    ' The secondary band uses SecondaryMult with the larger sigma _intercept; here
                    ' it only widens the plot extents and is not written to _barParams.
                    _limitUpper = _centerLine + _barParams.SecondaryMult * _intercept
                    _limitLower = _centerLine - _barParams.SecondaryMult * _intercept
                    If _barParams.RangeChart = 0 Then
                        If _rangePlotMax < _limitUpper Then
                            _rangePlotMax = _limitUpper
                        End If
                        If _rangePlotMin > _limitLower Then
                            _rangePlotMin = _limitLower
                        End If
                    Else
                        If _sdPlotMax < _limitUpper Then
                            _sdPlotMax = _limitUpper
                        End If
                        If _sdPlotMin > _limitLower Then
                            _sdPlotMin = _limitLower
                        End If
                    End If
                End If
                ' Fills arbar and brbar for this segment from the points in _points, using
                ' obscount as the row count.
                ControlChartHelpers.ComputeRegressionLine(_chartIndex, _barParams.obscount, _barParams.ChartType, _barParams.RangeChart, _points, _barParams.arbar(_chartIndex), _barParams.brbar(_chartIndex), _panelForm)
                AppHelpers.Tick()
            Next
        End Sub

        ''' <summary>
        ''' Sets the mean chart's centre and sigma per segment and widens _meanPlotMin/Max so spec
        ''' limits and control bands stay on the axis.
        ''' </summary>
        Private Sub CalculateSpecLimits()
            If _barParams.showspecs = 1 Then
                ' UpperSpecFlag must equal -1 (VB True), while LowerSpecFlag accepts any non-zero
                ' value.
                If _barParams.UpperSpecFlag = -1 Then
                    MathHelper.ExpandRange(_barParams.UpperSpec, _meanPlotMin, _meanPlotMax)
                End If
                If _barParams.LowerSpecFlag <> 0 Then
                    MathHelper.ExpandRange(_barParams.LowerSpec, _meanPlotMin, _meanPlotMax)
                End If
            End If
            _sqrtMaxCount = Math.Sqrt(_barParams.MaxCount)
            For _chartIndex = 1 To _pointCount2
                ' Column 0 of _centerTable is used when FixedMeanInt is set, column 1 otherwise.
                If _barParams.FixedMeanInt <> 0 Then
                    _centerLine = _centerTable(_chartIndex, 0)
                Else
                    _centerLine = _centerTable(_chartIndex, 1)
                End If
                _barParams.XCenter(_chartIndex) = _centerLine
                ' Sigma of the mean is the segment's sample-size entry over the square root of
                ' MaxCount; with 2.0 and MaxCount 4, XSigma is 1.0 and a PrimaryMult of 3 gives
                ' limits at centre plus or minus 3.
                _barParams.XSigma(_chartIndex) = _sampleSizes(_chartIndex, _columnIndex) / _sqrtMaxCount
                If _barParams.PrimaryMult <> 0 Then
                    _barParams.xbarUp(_chartIndex) = _centerLine + _barParams.PrimaryMult * _barParams.XSigma(_chartIndex)
                    _barParams.xbarLow(_chartIndex) = _centerLine - _barParams.PrimaryMult * _barParams.XSigma(_chartIndex)
                    ' The plot half-width divides by the square root of this segment's mincount
                    ' rather than MaxCount, so with mincount 1 the example above widens the axis
                    ' to centre plus or minus 6.
                    _halfWidth = _barParams.PrimaryMult * _sampleSizes(_chartIndex, _columnIndex) / Math.Sqrt(_barParams.mincount(_chartIndex))
                    If _meanPlotMax < _centerLine + _halfWidth Then
                        _meanPlotMax = _centerLine + _halfWidth
                    End If
                    If _meanPlotMin > _centerLine - _halfWidth Then
                        _meanPlotMin = _centerLine - _halfWidth
                    End If
                End If
                If _barParams.SecondaryFlag <> 0 Then
                    ' The secondary band values are left in _fStat and _secondLowerBand; only the
                    ' plot extents use the half-width below.
                    _fStat = _centerLine + _barParams.SecondaryMult * _barParams.XSigma(_chartIndex)
                    _secondLowerBand = _centerLine - _barParams.SecondaryMult * _barParams.XSigma(_chartIndex)
                    _halfWidth = _barParams.SecondaryMult * _sampleSizes(_chartIndex, _columnIndex) / Math.Sqrt(_barParams.mincount(_chartIndex))
                    If _meanPlotMax < _centerLine + _halfWidth Then
                        _meanPlotMax = _centerLine + _halfWidth
                    End If
                    If _meanPlotMin > _centerLine - _halfWidth Then
                        _meanPlotMin = _centerLine - _halfWidth
                    End If
                End If
                ControlChartHelpers.ComputeRegressionLine(_chartIndex, _barParams.obscount, _barParams.ChartType, _barParams.RangeChart, _points, _barParams.axbar(_chartIndex), _barParams.bxbar(_chartIndex), _panelForm)
            Next
        End Sub

        ''' <summary>
        ''' Resets NumExceptions, then for each segment evaluates run rules on that segment's points
        ''' and counts each point that carries a run flag.
        ''' </summary>
        Private Sub CountRunExceptions()
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(136))
            _barParams.NumExceptions = 0
            ' _minorTicks is how many _groupSizes slots are scanned per point: only slot 1 without
            ' runs, slots 1 to 7 with them.
            If _barParams.UseRuns = 0 Then
                _minorTicks = 1
            Else
                _minorTicks = 7
            End If
            For _chartIndex = 1 To _pointCount2
                ' The EWMA and moving-average counters restart per segment, so run state never
                ' carries across a segment boundary.
                _barParams.EwmaFirstFlag = 0
                _barParams.Newma = 0
                _barParams.NewmaR = 0
                _barParams.Nma = 0
                ' Every segment scans all obscount rows, so work grows as segments times
                ' observations; every 1000th row reports progress.
                For _currentRow = 1 To _barParams.obscount
                    If _currentRow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
                    End If
                    ' A point belongs to a segment by the absolute value of its Segment, so a
                    ' negative segment number still matches.
                    If _chartIndex = Math.Abs(_points(_currentRow).Segment) Then
                        ControlChartHelpers.EvaluateRunRules(_chartIndex, _currentRow, _columnIndex, _barParams, _centerTable, _sampleSizes, _centerFactors, _altCenterTable, _points, _groupSizes, _panelForm)
                        ' The first non-zero slot wins: with _groupSizes(1) = 0 and _groupSizes(2)
                        ' = 3, the point is flagged with 2.
                        For _dataRows = 1 To _minorTicks
                            If _groupSizes(_dataRows) <> 0 Then
                                ' ChartType 1 records the flag in Xruns; every other chart type
                                ' records it in Rruns.
                                If _barParams.ChartType = 1 Then
                                    _points(_currentRow).Xruns = _dataRows
                                    Exit For
                                End If
                                _points(_currentRow).Rruns = _dataRows
                                Exit For
                            End If
                        Next
                        ' A point flagged on either chart counts once.
                        If _points(_currentRow).Xruns <> 0 Or _points(_currentRow).Rruns <> 0 Then
                            _barParams.NumExceptions = _barParams.NumExceptions + 1
                        End If
                    End If
                Next
                AppHelpers.Tick()
            Next
        End Sub
    End Class
End Namespace
