' Computes per-group control limits and stores each group's center, sigma and limit values in
' Parameters, while widening running minimum and maximum values used as plot extremes.
' CalculateLimits picks one of two sets of factors and tables according to Parameters.RangeChart.
' CalculateSpecBands first takes in the spec limits and then each group's mean limits. Both
' methods loop the class member GroupIndex from 1 to GroupCount2, read SigmaTable at the shared
' ColumnIndex column, and end each group with ControlChartHelpers.ComputeRegressionLine. The
' extremes are only ever widened here and never reset, so they must hold starting values before
' either method runs.
Option Strict Off
Option Explicit On

Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder

        Private Sub CalculateLimits()

            ' Because GroupIndex is a class member, it is left at GroupCount2 + 1 after the loop;
            ' if GroupCount2 is below 1, no group is processed and no Parameters entry is written.
            For GroupIndex = 1 To GroupCount2
                If Parameters.RangeChart = 0 Then
                    _meanScale = Parameters.ThirdMeanConstant
                    _centerSum = _baseCenter
                    _stdDevScale = MathHelper2.LookupCountFactor(Parameters.mincount(GroupIndex), CountTable)
                    _rangeSigma = MathHelper2.LookupSeriesFactor(Parameters.mincount(GroupIndex), _dataSeries)
                    _combinedSigma = MathHelper.Larger(_centerSum, _rangeSigma)
                    _centerValue = RangeFactors(GroupIndex, ColumnIndex)
                    ' The same SigmaTable entry is scaled by two factors. _sigmaDeviation alone
                    ' drives the primary limits below, and the combined _sigmaBand drives the
                    ' secondary ones.
                    _sigmaDeviation = _meanScale * SigmaTable(GroupIndex, ColumnIndex)
                    _heightValue = _stdDevScale * SigmaTable(GroupIndex, ColumnIndex)
                    _sigmaBand = MathHelper.Larger(_sigmaDeviation, _heightValue)
                    ' _lowerLimitMin and _poolScale copy the extremes as they stand before this
                    ' group widens them, so for group 3 they reflect only groups 1 and 2.
                    _lowerLimitMin = _minLowerBound
                    _poolScale = _maxUpperBound
                Else
                    _lowerControlLimit = _centerLine
                    _lastMean = Parameters.FirstMeanConstant
                    _groupSigma = MathHelper2.ComputeGroupSigma(Parameters.mincount(GroupIndex))
                    _averageLength = MathHelper2.SdOfStdDevForGroup(Parameters.mincount(GroupIndex), _groupSigma)
                    CountSigma = MathHelper.Larger(_lowerControlLimit, _groupSigma)
                    F1Factor = MathHelper.Larger(_lastMean, _averageLength)
                    _centerValue = AltMeanTable(GroupIndex, ColumnIndex)
                    _sigmaDeviation = _lastMean * SigmaTable(GroupIndex, ColumnIndex)
                    _heightValue = _averageLength * SigmaTable(GroupIndex, ColumnIndex)
                    _sigmaBand = MathHelper.Larger(_sigmaDeviation, _heightValue)
                    ' The same copy happens here, but from the pair of extremes that this branch
                    ' widens, which is a separate pair from the RangeChart = 0 branch.
                    _lowerLimitMin = _rangeLowerMin
                    _poolScale = _lineOffset
                End If

                ' The center and band are recorded for every group, even when both PrimaryMult and
                ' SecondaryFlag are zero.
                Parameters.rcenter(GroupIndex) = _centerValue
                Parameters.rsigma(GroupIndex) = _sigmaBand

                If Parameters.PrimaryMult <> 0 Then
                    ' For example, center 10, PrimaryMult 3 and _sigmaDeviation 2 give an upper
                    ' limit of 16 and a lower limit of 4. Each limit replaces the running extreme
                    ' only if it lies further out.
                    _maxDeviation = _centerValue + Parameters.PrimaryMult * _sigmaDeviation
                    _lowerBound = _centerValue - Parameters.PrimaryMult * _sigmaDeviation

                    If Parameters.RangeChart = 0 Then
                        If (_maxUpperBound < _maxDeviation) Then
                            _maxUpperBound = _maxDeviation
                        End If
                        If (_minLowerBound > _lowerBound) Then
                            _minLowerBound = _lowerBound
                        End If

                        ' Only the limit pair that matches RangeChart receives the values; for
                        ' this group, the other pair is set to zero.
                        Parameters.rbarLow(GroupIndex) = _lowerBound
                        Parameters.rbarUp(GroupIndex) = _maxDeviation
                        Parameters.sbarLow(GroupIndex) = 0
                        Parameters.sbarUp(GroupIndex) = 0

                    Else
                        If (_lineOffset < _maxDeviation) Then
                            _lineOffset = _maxDeviation
                        End If
                        If (_rangeLowerMin > _lowerBound) Then
                            _rangeLowerMin = _lowerBound
                        End If

                        Parameters.rbarLow(GroupIndex) = 0
                        Parameters.rbarUp(GroupIndex) = 0
                        Parameters.sbarLow(GroupIndex) = _lowerBound
                        Parameters.sbarUp(GroupIndex) = _maxDeviation

                    End If
                End If

                AppHelpers.Tick()

                ' The check is on SecondaryFlag, but the multiplier is SecondaryMult. These limits
                ' use _sigmaBand and only widen the running extremes; they are not written to
                ' Parameters.
                If Parameters.SecondaryFlag <> 0 Then
                    _maxDeviation = _centerValue + Parameters.SecondaryMult * _sigmaBand
                    _lowerBound = _centerValue - Parameters.SecondaryMult * _sigmaBand

                    If Parameters.RangeChart = 0 Then
                        If (_maxUpperBound < _maxDeviation) Then
                            _maxUpperBound = _maxDeviation
                        End If
                        If (_minLowerBound > _lowerBound) Then
                            _minLowerBound = _lowerBound
                        End If
                    Else
                        If (_lineOffset < _maxDeviation) Then
                            _lineOffset = _maxDeviation
                        End If
                        If (_rangeLowerMin > _lowerBound) Then
                            _rangeLowerMin = _lowerBound
                        End If
                    End If
                End If

                ' This passes this group's arbar and brbar entries. CalculateSpecBands makes the
                ' same call with axbar and bxbar.
                ControlChartHelpers.ComputeRegressionLine(GroupIndex, Parameters.obscount, Parameters.ChartType, Parameters.RangeChart, Bars, Parameters.arbar(GroupIndex), Parameters.brbar(GroupIndex), Panel)
                AppHelpers.Tick()

            Next GroupIndex

        End Sub
        ''' <summary>
        ''' This widens _meanPlotMin (the lower bound) and _meanPlotMax (the upper bound) to take
        ''' in the spec limits, then the mean-chart limits of every group.
        ''' </summary>
        Private Sub CalculateSpecBands()

            ' Spec limits enter the plot range before any group limits. UpperSpecFlag must be
            ' exactly -1, while any nonzero LowerSpecFlag is enough.
            If Parameters.showspecs = 1 Then
                If Parameters.UpperSpecFlag = -1 Then
                    MathHelper.ExpandRange(Parameters.UpperSpec, _meanPlotMin, _meanPlotMax)
                End If
                If Parameters.LowerSpecFlag <> 0 Then
                    MathHelper.ExpandRange(Parameters.LowerSpec, _meanPlotMin, _meanPlotMax)
                End If
            End If

            ' The square root is taken once, so every group's stored XSigma divides by the largest
            ' count. For example, SigmaTable 4 with MaxCount 4 gives an XSigma of 2.
            _sqrtMaxCount = Math.Sqrt(Parameters.MaxCount)

            For GroupIndex = 1 To GroupCount2

                ' A nonzero FixedMeanInt selects column 0 of _centerTable and a zero value selects
                ' column 1. ColumnIndex plays no part in this choice.
                If Parameters.FixedMeanInt <> 0 Then
                    _centerValue = _centerTable(GroupIndex, 0)
                Else
                    _centerValue = _centerTable(GroupIndex, 1)
                End If

                Parameters.XCenter(GroupIndex) = _centerValue
                Parameters.XSigma(GroupIndex) = SigmaTable(GroupIndex, ColumnIndex) / _sqrtMaxCount

                If Parameters.PrimaryMult <> 0 Then

                    Parameters.xbarUp(GroupIndex) = _centerValue + Parameters.PrimaryMult * Parameters.XSigma(GroupIndex)
                    Parameters.xbarLow(GroupIndex) = _centerValue - Parameters.PrimaryMult * Parameters.XSigma(GroupIndex)
                    ' The plot range instead divides by this group's own mincount, so it can reach
                    ' beyond the stored limits. With PrimaryMult 3, SigmaTable 4, MaxCount 4 and
                    ' mincount 1, the stored limits are center ±6 but the plot range covers center
                    ' ±12.
                    _bandWidth = Parameters.PrimaryMult * SigmaTable(GroupIndex, ColumnIndex) / Math.Sqrt(Parameters.mincount(GroupIndex))
                    If _meanPlotMax < _centerValue + _bandWidth Then
                        _meanPlotMax = _centerValue + _bandWidth
                    End If
                    If _meanPlotMin > _centerValue - _bandWidth Then
                        _meanPlotMin = _centerValue - _bandWidth
                    End If

                End If

                If Parameters.SecondaryFlag <> 0 Then
                    _centroidY = _centerValue + Parameters.SecondaryMult * Parameters.XSigma(GroupIndex)
                    _centroidX = _centerValue - Parameters.SecondaryMult * Parameters.XSigma(GroupIndex)
                    ' As with the primary band, only this mincount-based width affects
                    ' _meanPlotMin and _meanPlotMax.
                    _bandWidth = Parameters.SecondaryMult * SigmaTable(GroupIndex, ColumnIndex) / Math.Sqrt(Parameters.mincount(GroupIndex))
                    If _meanPlotMax < _centerValue + _bandWidth Then
                        _meanPlotMax = _centerValue + _bandWidth
                    End If
                    If _meanPlotMin > _centerValue - _bandWidth Then
                        _meanPlotMin = _centerValue - _bandWidth
                    End If
                End If

                ' Unlike CalculateLimits, no AppHelpers.Tick call follows each group here.
                ControlChartHelpers.ComputeRegressionLine(GroupIndex, Parameters.obscount, Parameters.ChartType, Parameters.RangeChart, Bars, Parameters.axbar(GroupIndex), Parameters.bxbar(GroupIndex), Panel)
            Next GroupIndex

        End Sub

    End Class
End Namespace
