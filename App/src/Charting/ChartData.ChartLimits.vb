' Computes center lines, sigmas and control limits for each segment from 1 to _focusIndex, for the
' dispersion chart (range or standard deviation) and for the X-bar chart, and counts run-rule
' exceptions per subgroup. The results go into the per-segment arrays of _parameters, while the
' plot extent fields (_rangePlotMin/Max, _sdPlotMin/Max, _meanPlotMin/Max) are only ever widened
' here, so they must be set up before these methods run. All three methods share _chartIndex2 as
' their loop variable, and every segment is followed by a call into ControlChartHelpers.
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ChartData




    ''' <summary>
    ''' For each segment, chooses range or SD constants by RangeChart, builds two sigma candidates
    ''' from _crossTabulation, stores center and sigma, then uses the candidates for the primary and
    ''' secondary limits.
    ''' </summary>
    Private Sub ComputeChartLimits()
        '
        ' Compute Center and Sigma
        '

        For _chartIndex2 = 1 To _focusIndex
            ' A RangeChart of 0 selects the range chart: the center comes from _controlLimits and
            ' the factors come from the segment's mincount.
            If _parameters.RangeChart = 0 Then

                _d3Constant = _parameters.ThirdMeanConstant
                _dispersion = _fixedMean
                _lowerBound = MathHelper2.D3OfCount(_parameters.mincount(_chartIndex2), _countFactors)
                _kurtosis = MathHelper2.D2ForMinCount(_parameters.mincount(_chartIndex2), _dataValues)
                _pooledSigma = MathHelper.Larger(_dispersion, _kurtosis)
                _center = _controlLimits(_chartIndex2, _chartType)
                ' With a _crossTabulation entry of 2, a _d3Constant of 3 and a _lowerBound of 2.5,
                ' _ppValue is 6 and _sampleMedian is 5, and _ppkValue is whichever of the two
                ' MathHelper.Larger returns.
                _ppValue = _d3Constant * _crossTabulation(_chartIndex2, _chartType)
                _sampleMedian = _lowerBound * _crossTabulation(_chartIndex2, _chartType)
                _ppkValue = MathHelper.Larger(_ppValue, _sampleMedian)

                ' The copy is taken before this segment's limits widen the range extents, so it
                ' reflects only earlier segments.
                _spreadAxisMin = _rangePlotMin
                _spreadAxisMax = _rangePlotMax
            Else

                _previousCenter = _lastCenter
                _cpkValue = _parameters.FirstMeanConstant
                _rangeStdDev = MathHelper2.C4ForMinCount(_parameters.mincount(_chartIndex2))
                _cpValue = MathHelper2.SdOfStdDevFactor(_parameters.mincount(_chartIndex2), _rangeStdDev)
                _averageCount = MathHelper.Larger(_previousCenter, _rangeStdDev)
                _combinedSigmaR = MathHelper.Larger(_cpkValue, _cpValue)
                ' In the SD branch the center comes from _altCenterMatrix, and the sigma
                ' candidates come from FirstMeanConstant and the C4-based factor.
                _center = _altCenterMatrix(_chartIndex2, _chartType)
                _ppValue = _cpkValue * _crossTabulation(_chartIndex2, _chartType)
                _sampleMedian = _cpValue * _crossTabulation(_chartIndex2, _chartType)
                _ppkValue = MathHelper.Larger(_ppValue, _sampleMedian)

                _spreadAxisMin = _sdPlotMin
                _spreadAxisMax = _sdPlotMax
            End If

            ' Center and sigma are stored for every segment, even when PrimaryMult is 0; rsigma
            ' holds _ppkValue, while the primary limits below use _ppValue.
            _parameters.rcenter(_chartIndex2) = _center
            _parameters.rsigma(_chartIndex2) = _ppkValue

            '
            ' * Compute limits to draw
            '

            If _parameters.PrimaryMult <> 0.0 Then

                ' With a center of 10, a PrimaryMult of 3 and a _ppValue of 6, the limits are 28
                ' and -8.
                _limitUpper = _center + _parameters.PrimaryMult * _ppValue
                _limitLower = _center - _parameters.PrimaryMult * _ppValue

                If _parameters.RangeChart = 0 Then
                    If _rangePlotMax < _limitUpper Then _rangePlotMax = _limitUpper
                    If _rangePlotMin > _limitLower Then _rangePlotMin = _limitLower

                    ' Only the active chart's pair gets limits and the other pair is zeroed; when
                    ' PrimaryMult is 0, none of the four arrays is written for this segment.
                    _parameters.rbarLow(_chartIndex2) = _limitLower
                    _parameters.rbarUp(_chartIndex2) = _limitUpper
                    _parameters.sbarLow(_chartIndex2) = 0.0
                    _parameters.sbarUp(_chartIndex2) = 0.0
                Else
                    ' In this branch _sdPlotMax keeps the running maximum and _sdPlotMin the running
                    ' minimum, and each pass copies them into _spreadAxisMin and _spreadAxisMax.
                    If _sdPlotMax < _limitUpper Then _sdPlotMax = _limitUpper
                    If _sdPlotMin > _limitLower Then _sdPlotMin = _limitLower

                    _parameters.rbarLow(_chartIndex2) = 0.0
                    _parameters.rbarUp(_chartIndex2) = 0.0
                    _parameters.sbarLow(_chartIndex2) = _limitLower
                    _parameters.sbarUp(_chartIndex2) = _limitUpper
                End If
            End If

            '
            '   Second set of limits
            '

            AppHelpers.Tick()
            If _parameters.SecondaryFlag <> 0 Then

                ' The secondary limits use _ppkValue and only widen the plot extents; they are not
                ' stored, and the next segment overwrites them.
                _limitUpper = _center + _parameters.SecondaryMult * _ppkValue
                _limitLower = _center - _parameters.SecondaryMult * _ppkValue
                If _parameters.RangeChart = 0 Then
                    If _rangePlotMax < _limitUpper Then _rangePlotMax = _limitUpper
                    If _rangePlotMin > _limitLower Then _rangePlotMin = _limitLower
                Else
                    If _sdPlotMax < _limitUpper Then _sdPlotMax = _limitUpper
                    If _sdPlotMin > _limitLower Then _sdPlotMin = _limitLower
                End If
            End If

            ' 
            '   Create string for center chart
            '
            ControlChartHelpers.ComputeRegressionLine(_chartIndex2, _parameters.obscount, _parameters.ChartType, _parameters.RangeChart, _subgroups, _parameters.arbar(_chartIndex2), _parameters.brbar(_chartIndex2), _panel)
            AppHelpers.Tick()
        Next
    End Sub

    ''' <summary>
    ''' Computes X-bar center, sigma and limits per segment and widens _meanPlotMax and _meanPlotMin as
    ''' the plotting extents.
    ''' </summary>
    Private Sub ComputeXbarLimits()
        '
        ' Center
        '
        If _parameters.showspecs = 1 Then
            ' The upper spec counts only when its flag is exactly -1, but the lower spec counts
            ' whenever its flag is nonzero.
            If _parameters.UpperSpecFlag = (-1) Then MathHelper.ExpandRange(_parameters.UpperSpec, _meanPlotMin, _meanPlotMax)
            If _parameters.LowerSpecFlag <> 0 Then MathHelper.ExpandRange(_parameters.LowerSpec, _meanPlotMin, _meanPlotMax)
        End If

        '
        ' Compute Center and Sigma
        '
        _sqrtMaxCount = Sqrt(_parameters.MaxCount)
        For _chartIndex2 = 1 To _focusIndex
            ' A nonzero FixedMeanInt takes the center from column 0 of _centerMatrix; otherwise it
            ' comes from column 1.
            If _parameters.FixedMeanInt <> 0 Then
                _center = _centerMatrix(_chartIndex2, 0)
            Else
                _center = _centerMatrix(_chartIndex2, 1)
            End If

            _parameters.XCenter(_chartIndex2) = _center
            ' With a _crossTabulation entry of 4 and a MaxCount of 16, XSigma is 1; a MaxCount of
            ' 0 makes this floating division give an infinite or NaN sigma.
            _parameters.XSigma(_chartIndex2) = _crossTabulation(_chartIndex2, _chartType) / _sqrtMaxCount

            '
            '   Compute limits to draw                                                
            '
            '
            '     First set of limits         
            '
            If _parameters.PrimaryMult <> 0.0 Then

                _parameters.xbarUp(_chartIndex2) = _center + _parameters.PrimaryMult * _parameters.XSigma(_chartIndex2)
                _parameters.xbarLow(_chartIndex2) = _center - _parameters.PrimaryMult * _parameters.XSigma(_chartIndex2)

                ' The axis width uses the segment's own mincount rather than MaxCount, so with a
                ' mincount of 4 and a PrimaryMult of 3 the width is 3*4/2 = 6, while the stored
                ' limits above sit 3 from the center.
                _axisLimitWidth = _parameters.PrimaryMult * _crossTabulation(_chartIndex2, _chartType) / Sqrt(_parameters.mincount(_chartIndex2))
                If _meanPlotMax < _center + _axisLimitWidth Then _meanPlotMax = _center + _axisLimitWidth
                If _meanPlotMin > _center - _axisLimitWidth Then _meanPlotMin = _center - _axisLimitWidth
            End If
            '
            '   Second set of limits
            '
            If _parameters.SecondaryFlag <> 0 Then
                ' The secondary limits stay only in these fields and are overwritten by the next
                ' segment; only the axis width below affects later drawing.
                _secondaryUpper = _center + _parameters.SecondaryMult * _parameters.XSigma(_chartIndex2)
                _secondaryLower = _center - _parameters.SecondaryMult * _parameters.XSigma(_chartIndex2)
                _axisLimitWidth = _parameters.SecondaryMult * _crossTabulation(_chartIndex2, _chartType) / Sqrt(_parameters.mincount(_chartIndex2))

                If _meanPlotMax < _center + _axisLimitWidth Then _meanPlotMax = _center + _axisLimitWidth
                If _meanPlotMin > _center - _axisLimitWidth Then _meanPlotMin = _center - _axisLimitWidth
            End If

            ' 
            '   Create string for center chart
            '
            ControlChartHelpers.ComputeRegressionLine(_chartIndex2, _parameters.obscount, _parameters.ChartType, _parameters.RangeChart, _subgroups, _parameters.axbar(_chartIndex2), _parameters.bxbar(_chartIndex2), _panel)
        Next
    End Sub

    ''' <summary>
    ''' Recounts NumExceptions from zero, tagging each subgroup of each segment with the index of
    ''' the first run rule that fired after ControlChartHelpers.EvaluateRunRules fills _runFlags.
    ''' </summary>
    Private Sub CountRunExceptions()
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(136))

        '
        ' Find Exceptions
        '
        _parameters.NumExceptions = 0
        '
        '     See which runs rules will check.
        '
        If _parameters.UseRuns = 0 Then
            ' With runs off, only rule 1 in _runFlags is examined.
            _runRuleCount = 1
        Else

            _runRuleCount = 7
        End If

        For _chartIndex2 = 1 To _focusIndex
            ' These counters are cleared before each segment's points are scanned, so state from
            ' one segment does not carry into the next.
            _parameters.EwmaFirstFlag = 0
            _parameters.Newma = 0
            _parameters.NewmaR = 0
            _parameters.Nma = 0

            For _pointIndex = 1 To _parameters.obscount
                '
                '   Let user know its busy
                '   
                If (_pointIndex Mod 1000) = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                End If

                ' Abs lets negative segment numbers match too; every point is scanned once per
                ' segment, so the loop runs _focusIndex times obscount passes.
                If _chartIndex2 = Abs(_subgroups(_pointIndex).Segment) Then
                    '
                    '            Find exceptions for points in limits for first set of limits.
                    '
                    ControlChartHelpers.EvaluateRunRules(_chartIndex2, _pointIndex, _chartType, _parameters, _centerMatrix, _crossTabulation, _controlLimits, _altCenterMatrix, _subgroups, _runFlags, _panel)

                    ' The lowest-numbered set flag wins: if flags 3 and 5 are set, 3 is recorded;
                    ' if none is set, the stored value is left as it was.
                    For _columnCount = 1 To _runRuleCount
                        If _runFlags(_columnCount) <> 0 Then
                            ' A ChartType of 1 records the rule on the X-bar side; any other value
                            ' records it on the range side.
                            If _parameters.ChartType = 1 Then
                                _subgroups(_pointIndex).Xruns = _columnCount
                            Else
                                _subgroups(_pointIndex).Rruns = _columnCount
                            End If
                            Exit For
                        End If
                    Next

                    ' A subgroup flagged on either chart counts once. Neither flag is cleared in
                    ' this method.
                    If _subgroups(_pointIndex).Xruns <> 0 Or _subgroups(_pointIndex).Rruns <> 0 Then _parameters.NumExceptions = _parameters.NumExceptions + 1
                End If
            Next

            AppHelpers.Tick()
        Next
    End Sub

End Class
End Namespace
