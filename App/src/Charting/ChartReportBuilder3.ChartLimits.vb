' Computes each subgroup's centre, spread and control limits for the range or standard-deviation
' chart and for the mean chart, storing them in arrays on _chartParams indexed from 1 to
' Iterations. Both methods step the shared field _currentIndex through the subgroups and read the
' sigma column of OffsetMatrix. They only ever widen the plot bound fields (RangePlotMin/Max,
' SdPlotMin/Max and MeanPlotMin/Max), so those fields must be seeded before either method runs.
' Every subgroup ends with a call to ControlChartHelpers.ComputeRegressionLine for that chart's
' arrays.
Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder3

#Region " Variables "

#End Region

#Region " Methods "

        ''' <summary>
        ''' For each subgroup, picks constants by chart kind and takes the spread as the larger of
        ''' two multiples of the subgroup sigma. It stores rcenter and rsigma, then writes the
        ''' primary limits into the rbar or sbar pair and zeroes the other pair.
        ''' </summary>
        Private Sub ComputeRangeChart()
            ' _currentIndex is a field rather than a local, so every member that reads it during
            ' the loop sees the subgroup being processed.
            For _currentIndex = 1 To Iterations
                ' RangeChart = 0 takes the centre from Matrix and widens RangePlotMax/RangePlotMin. Any
                ' other value takes it from Transform and widens SdPlotMax/SdPlotMin.
                If _chartParams.RangeChart = 0 Then
                    Alpha = _chartParams.ThirdMeanConstant
                    Ratio = D2Constant
                    ' Both factors are looked up by the subgroup's own mincount, so subgroups of
                    ' different sizes get different multipliers.
                    Beta = MathHelper2.LookupSampleFactor(_chartParams.mincount(_currentIndex), Samples)
                    Tolerance = MathHelper2.LookupValueFactor(_chartParams.mincount(_currentIndex), Values)
                    Precision = MathHelper.Larger(Ratio, Tolerance)
                    CenterValue = Matrix(_currentIndex, SigmaColumn)
                    ' Example: sigma 2, Alpha 3 and Beta 2.5 give Deviation 6, Variance 5 and
                    ' CombinedSpread 6. Only Deviation sets the primary limits, while
                    ' CombinedSpread feeds rsigma and the secondary limits.
                    Deviation = Alpha * OffsetMatrix(_currentIndex, SigmaColumn)
                    Variance = Beta * OffsetMatrix(_currentIndex, SigmaColumn)
                    CombinedSpread = MathHelper.Larger(Deviation, Variance)
                    ' These capture the active chart's bounds before this subgroup's limits widen
                    ' them.
                    SpreadAxisMin = RangePlotMin
                    SpreadAxisMax = RangePlotMax
                Else
                    MaxY = C4Constant
                    Centerline = _chartParams.FirstMeanConstant
                    ' ComputeOrigin must run before ComputeUpperFactor, which takes OriginY as an
                    ' input.
                    OriginY = MathHelper2.ComputeOrigin(_chartParams.mincount(_currentIndex))
                    ControlUpperLimit = MathHelper2.ComputeUpperFactor(_chartParams.mincount(_currentIndex), OriginY)
                    StepX = MathHelper.Larger(MaxY, OriginY)
                    Maximum = MathHelper.Larger(Centerline, ControlUpperLimit)
                    CenterValue = Transform(_currentIndex, SigmaColumn)
                    ' Same pattern as the range branch, with Centerline and ControlUpperLimit as
                    ' the two multipliers of the subgroup sigma.
                    Deviation = Centerline * OffsetMatrix(_currentIndex, SigmaColumn)
                    Variance = ControlUpperLimit * OffsetMatrix(_currentIndex, SigmaColumn)
                    CombinedSpread = MathHelper.Larger(Deviation, Variance)
                    SpreadAxisMin = SdPlotMin
                    SpreadAxisMax = SdPlotMax
                End If
                ' Written for every subgroup whatever the multipliers are, unlike the limit arrays
                ' below.
                _chartParams.rcenter(_currentIndex) = CenterValue
                _chartParams.rsigma(_currentIndex) = CombinedSpread
                ' When PrimaryMult is zero, the limit arrays for this subgroup keep whatever they
                ' held. Example: CenterValue 10, PrimaryMult 3 and Deviation 2 give limits of 16 and 4.
                If _chartParams.PrimaryMult <> 0 Then
                    LimitUpper = CenterValue + _chartParams.PrimaryMult * Deviation
                    LimitLower = CenterValue - _chartParams.PrimaryMult * Deviation
                    If _chartParams.RangeChart = 0 Then
                        ' RangePlotMax only ever rises to the highest upper limit and RangePlotMin only
                        ' ever falls to the lowest lower limit, so their values before the loop
                        ' act as starting bounds.
                        If RangePlotMax < LimitUpper Then RangePlotMax = LimitUpper
                        If RangePlotMin > LimitLower Then RangePlotMin = LimitLower
                        ' Zeroing the sbar pair leaves limits only in the active chart's arrays
                        ' for this subgroup.
                        _chartParams.rbarLow(_currentIndex) = LimitLower
                        _chartParams.rbarUp(_currentIndex) = LimitUpper
                        _chartParams.sbarLow(_currentIndex) = 0
                        _chartParams.sbarUp(_currentIndex) = 0
                    Else
                        If SdPlotMax < LimitUpper Then SdPlotMax = LimitUpper
                        If SdPlotMin > LimitLower Then SdPlotMin = LimitLower
                        _chartParams.rbarLow(_currentIndex) = 0
                        _chartParams.rbarUp(_currentIndex) = 0
                        _chartParams.sbarLow(_currentIndex) = LimitLower
                        _chartParams.sbarUp(_currentIndex) = LimitUpper
                    End If
                End If
                AppHelpers.Tick()
                If _chartParams.SecondaryFlag <> 0 Then
                    ' Secondary limits use CombinedSpread, not Deviation, and only widen the axis
                    ' bounds. Example: CenterValue 10, SecondaryMult 2 and CombinedSpread 6 give
                    ' 22 and -2.
                    LimitUpper = CenterValue + _chartParams.SecondaryMult * CombinedSpread
                    LimitLower = CenterValue - _chartParams.SecondaryMult * CombinedSpread
                    If _chartParams.RangeChart = 0 Then
                        If RangePlotMax < LimitUpper Then RangePlotMax = LimitUpper
                        If RangePlotMin > LimitLower Then RangePlotMin = LimitLower
                    Else
                        If SdPlotMax < LimitUpper Then SdPlotMax = LimitUpper
                        If SdPlotMin > LimitLower Then SdPlotMin = LimitLower
                    End If
                End If

                ' Receives this subgroup's arbar and brbar elements along with the record list and
                ' panel.
                ControlChartHelpers.ComputeRegressionLine(_currentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _xbarRecords, _chartParams.arbar(_currentIndex), _chartParams.brbar(_currentIndex), _panel)
                AppHelpers.Tick()

            Next
        End Sub

        ''' <summary>
        ''' Computes the mean-chart centre and sigma for each subgroup. It widens
        ''' MeanPlotMin/MeanPlotMax to fit the control limits and, when showspecs is 1, the
        ''' specification limits.
        ''' </summary>
        Private Sub ComputeXbarChart()
            ' UpperSpecFlag must equal exactly -1 for the upper spec to count, while any nonzero
            ' LowerSpecFlag counts for the lower spec.
            If _chartParams.showspecs = 1 Then
                If _chartParams.UpperSpecFlag = -1 Then
                    MathHelper.UpdateRange(_chartParams.UpperSpec, MeanPlotMin, MeanPlotMax)
                End If
                If _chartParams.LowerSpecFlag <> 0 Then
                    MathHelper.UpdateRange(_chartParams.LowerSpec, MeanPlotMin, MeanPlotMax)
                End If
            End If
            ' One divisor, from MaxCount, serves every subgroup, whereas the axis widths below
            ' divide by the square root of each subgroup's own mincount.
            StandardError = System.Math.Sqrt(_chartParams.MaxCount)

            For _currentIndex = 1 To Iterations
                ' A nonzero FixedMeanInt takes the centre from column 0 of Mesh, otherwise from
                ' column 1.
                If _chartParams.FixedMeanInt <> 0 Then
                    CenterValue = Mesh(_currentIndex, 0)
                Else
                    CenterValue = Mesh(_currentIndex, 1)
                End If
                _chartParams.XCenter(_currentIndex) = CenterValue
                _chartParams.XSigma(_currentIndex) = OffsetMatrix(_currentIndex, SigmaColumn) / StandardError

                If _chartParams.PrimaryMult <> 0 Then
                    _chartParams.xbarUp(_currentIndex) = CenterValue + _chartParams.PrimaryMult * _chartParams.XSigma(_currentIndex)
                    _chartParams.xbarLow(_currentIndex) = CenterValue - _chartParams.PrimaryMult * _chartParams.XSigma(_currentIndex)
                    ' When mincount is below MaxCount, this width exceeds the stored limits.
                    ' Example: sigma 4, MaxCount 4, mincount 1 and PrimaryMult 3 give XSigma 2 and
                    ' limits of centre ± 6, but an axis width of 12.
                    AxisLimitWidth = _chartParams.PrimaryMult * OffsetMatrix(_currentIndex, SigmaColumn) / System.Math.Sqrt(_chartParams.mincount(_currentIndex))
                    If MeanPlotMax < (CenterValue + AxisLimitWidth) Then MeanPlotMax = CenterValue + AxisLimitWidth
                    If MeanPlotMin > (CenterValue - AxisLimitWidth) Then MeanPlotMin = CenterValue - AxisLimitWidth
                End If
                ' Secondary limits only widen MeanPlotMax/MeanPlotMin; nothing is written to the
                ' chart parameters.
                If _chartParams.SecondaryFlag <> 0 Then
                    SecondaryUpper = CenterValue + _chartParams.SecondaryMult * _chartParams.XSigma(_currentIndex)
                    SecondaryLower = CenterValue - _chartParams.SecondaryMult * _chartParams.XSigma(_currentIndex)
                    AxisLimitWidth = _chartParams.SecondaryMult * OffsetMatrix(_currentIndex, SigmaColumn) / System.Math.Sqrt(_chartParams.mincount(_currentIndex))
                    If MeanPlotMax < (CenterValue + AxisLimitWidth) Then MeanPlotMax = CenterValue + AxisLimitWidth
                    If MeanPlotMin > (CenterValue - AxisLimitWidth) Then MeanPlotMin = CenterValue - AxisLimitWidth
                End If

                ' Receives this subgroup's axbar and bxbar elements, so the mean chart's
                ' per-subgroup values sit apart from the range chart's arbar and brbar.
                ControlChartHelpers.ComputeRegressionLine(_currentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _xbarRecords, _chartParams.axbar(_currentIndex), _chartParams.bxbar(_currentIndex), _panel)

            Next
        End Sub

#End Region

    End Class
End Namespace
