Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder3

#Region " Variables "

#End Region

#Region " Methods "

        ''' <summary>
        ''' Fills the centre line and spread for each subgroup from 1 to Iterations, for the range
        ''' chart when RangeChart = 0 or the sigma chart otherwise. It also widens that chart's
        ''' bounds pair to cover every limit computed.
        ''' </summary>
        Private Sub ComputeRangeChart()
            For _currentIndex = 1 To Iterations
                ' RangeChart = 0 takes the centre from Matrix and widens LowerSpec/Target. Any
                ' other value takes it from Transform and widens Floor/Gap.
                If _chartParams.RangeChart = 0 Then
                    Alpha = _chartParams.ThirdMeanConstant
                    Ratio = Weight
                    Beta = MathHelper2.LookupSampleFactor(_chartParams.mincount(_currentIndex), Samples)
                    Tolerance = MathHelper2.LookupValueFactor(_chartParams.mincount(_currentIndex), Values)
                    Precision = MathHelper.Larger(Ratio, Tolerance)
                    StepY = Matrix(_currentIndex, Capacity)
                    Deviation = Alpha * OffsetMatrix(_currentIndex, Capacity)
                    Variance = Beta * OffsetMatrix(_currentIndex, Capacity)
                    ControlLowerLimit = MathHelper.Larger(Deviation, Variance)
                    Survival = Target
                    Hazard = LowerSpec
                Else
                    MaxY = OriginX
                    Centerline = _chartParams.FirstMeanConstant
                    OriginY = MathHelper2.ComputeOrigin(_chartParams.mincount(_currentIndex))
                    ControlUpperLimit = MathHelper2.ComputeUpperFactor(_chartParams.mincount(_currentIndex), OriginY)
                    StepX = MathHelper.Larger(MaxY, OriginY)
                    Maximum = MathHelper.Larger(Centerline, ControlUpperLimit)
                    StepY = Transform(_currentIndex, Capacity)
                    Deviation = Centerline * OffsetMatrix(_currentIndex, Capacity)
                    Variance = ControlUpperLimit * OffsetMatrix(_currentIndex, Capacity)
                    ControlLowerLimit = MathHelper.Larger(Deviation, Variance)
                    Survival = Gap
                    Hazard = Floor
                End If
                ' rsigma gets the combined spread, while the primary limits below use Deviation
                ' alone.
                _chartParams.rcenter(_currentIndex) = StepY
                _chartParams.rsigma(_currentIndex) = ControlLowerLimit
                ' When PrimaryMult is zero, the limit arrays for this subgroup keep whatever they
                ' held. Example: StepY 10, PrimaryMult 3 and Deviation 2 give limits of 16 and 4.
                If _chartParams.PrimaryMult <> 0 Then
                    Average = StepY + _chartParams.PrimaryMult * Deviation
                    MedianValue = StepY - _chartParams.PrimaryMult * Deviation
                    If _chartParams.RangeChart = 0 Then
                        ' LowerSpec only ever rises to the highest upper limit and Target only
                        ' ever falls to the lowest lower limit, so their values before the loop
                        ' act as starting bounds.
                        If LowerSpec < Average Then LowerSpec = Average
                        If Target > MedianValue Then Target = MedianValue
                        _chartParams.rbarLow(_currentIndex) = MedianValue
                        _chartParams.rbarUp(_currentIndex) = Average
                        ' The sigma-chart limits are zeroed so that only the range-chart pair is
                        ' set for this subgroup.
                        _chartParams.sbarLow(_currentIndex) = 0
                        _chartParams.sbarUp(_currentIndex) = 0
                    Else
                        If Floor < Average Then Floor = Average
                        If Gap > MedianValue Then Gap = MedianValue
                        _chartParams.rbarLow(_currentIndex) = 0
                        _chartParams.rbarUp(_currentIndex) = 0
                        _chartParams.sbarLow(_currentIndex) = MedianValue
                        _chartParams.sbarUp(_currentIndex) = Average
                    End If
                End If
                AppHelpers.Tick()
                ' Secondary limits are not stored; they only widen the bounds. They are built from
                ' the rsigma spread rather than from Deviation.
                If _chartParams.SecondaryFlag <> 0 Then
                    Average = StepY + _chartParams.SecondaryMult * ControlLowerLimit
                    MedianValue = StepY - _chartParams.SecondaryMult * ControlLowerLimit
                    If _chartParams.RangeChart = 0 Then
                        If LowerSpec < Average Then LowerSpec = Average
                        If Target > MedianValue Then Target = MedianValue
                    Else
                        If Floor < Average Then Floor = Average
                        If Gap > MedianValue Then Gap = MedianValue
                    End If
                End If

                ControlChartHelpers.ComputeRegressionLine(_currentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _xbarRecords, _chartParams.arbar(_currentIndex), _chartParams.brbar(_currentIndex), _panel)
                AppHelpers.Tick()

            Next
        End Sub

        ''' <summary>
        ''' Computes the mean-chart centre and sigma for each subgroup. It widens
        ''' Capacitance/Resistance to fit the control limits and, when showspecs is 1, the
        ''' specification limits.
        ''' </summary>
        Private Sub ComputeXbarChart()
            If _chartParams.showspecs = 1 Then
                If _chartParams.UpperSpecFlag = -1 Then
                    MathHelper.GetLimits(_chartParams.UpperSpec, Capacitance, Resistance)
                End If
                If _chartParams.LowerSpecFlag <> 0 Then
                    MathHelper.GetLimits(_chartParams.LowerSpec, Capacitance, Resistance)
                End If
            End If
            ' A single divisor serves every subgroup. With MaxCount of 0 it is zero, and XSigma
            ' becomes infinite or NaN.
            StandardError = System.Math.Sqrt(_chartParams.MaxCount)

            For _currentIndex = 1 To Iterations
                ' A non-zero FixedMeanInt takes column 0 of Mesh; otherwise column 1 is used.
                If _chartParams.FixedMeanInt <> 0 Then
                    StepY = Mesh(_currentIndex, 0)
                Else
                    StepY = Mesh(_currentIndex, 1)
                End If
                _chartParams.XCenter(_currentIndex) = StepY
                ' Example: a spread of 6 with MaxCount 4 gives an XSigma of 3.
                _chartParams.XSigma(_currentIndex) = OffsetMatrix(_currentIndex, Capacity) / StandardError

                If _chartParams.PrimaryMult <> 0 Then
                    _chartParams.xbarUp(_currentIndex) = StepY + _chartParams.PrimaryMult * _chartParams.XSigma(_currentIndex)
                    _chartParams.xbarLow(_currentIndex) = StepY - _chartParams.PrimaryMult * _chartParams.XSigma(_currentIndex)
                    ' The bounds use this subgroup's mincount rather than MaxCount, so they can
                    ' differ from the stored xbarUp/xbarLow. Example: PrimaryMult 3, spread 6 and
                    ' mincount 4 give a half-width of 9.
                    LearningRate = _chartParams.PrimaryMult * OffsetMatrix(_currentIndex, Capacity) / System.Math.Sqrt(_chartParams.mincount(_currentIndex))
                    If Resistance < (StepY + LearningRate) Then Resistance = StepY + LearningRate
                    If Capacitance > (StepY - LearningRate) Then Capacitance = StepY - LearningRate
                End If
                ' Secondary limits only widen Resistance/Capacitance; nothing is written to the
                ' chart parameters.
                If _chartParams.SecondaryFlag <> 0 Then
                    Decay = StepY + _chartParams.SecondaryMult * _chartParams.XSigma(_currentIndex)
                    Damping = StepY - _chartParams.SecondaryMult * _chartParams.XSigma(_currentIndex)
                    LearningRate = _chartParams.SecondaryMult * OffsetMatrix(_currentIndex, Capacity) / System.Math.Sqrt(_chartParams.mincount(_currentIndex))
                    If Resistance < (StepY + LearningRate) Then Resistance = StepY + LearningRate
                    If Capacitance > (StepY - LearningRate) Then Capacitance = StepY - LearningRate
                End If

                ControlChartHelpers.ComputeRegressionLine(_currentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _xbarRecords, _chartParams.axbar(_currentIndex), _chartParams.bxbar(_currentIndex), _panel)

            Next
        End Sub

#End Region

    End Class
End Namespace
