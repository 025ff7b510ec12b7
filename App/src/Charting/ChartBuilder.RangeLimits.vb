' Computes each sample's center line, sigma and control limits for a range or sigma chart and for
' an X-bar chart, stores them in the shared chart parameter arrays, and widens running minimum and
' maximum extents that the plot scale can use. ComputeRangeLimits picks one of two constant sets
' from RangeChart and fills either the rbar or the sbar limit arrays. ComputeXbarBounds first
' folds any shown specification limits into SpecMin and SpecMax, then derives each sample's X-bar
' sigma and limits. Both methods finish each sample with ComputeRegressionLine. The extents they
' widen are class fields that these methods never reset, so each call starts from whatever values
' the fields already hold.
Imports System.Math

Namespace Charting

    Friend NotInheritable Partial Class ChartBuilder

#Region "Xbar Chart Variables"

#End Region

        ''' <summary>
        ''' Samples run from 1 to SampleCount. RangeChart = 0 uses ThirdMeanConstant, row constants
        ''' and the MinLower/MaxUpper extents. Any other value uses FirstMeanConstant, Means and
        ''' RangeMin/RangeMax.
        ''' </summary>
        Private Sub ComputeRangeLimits()
            For Index = 1 To SampleCount
                If (_chartParams.RangeChart = 0) Then
                    MeanFactor = _chartParams.ThirdMeanConstant
                    Mean = FixedMean
                    SampleSigma = MathHelper2.GetSampleSigmaFactor(_chartParams.mincount(Index), CountFactors)
                    SigmaFactor = MathHelper2.GetSigmaFactor(_chartParams.mincount(Index), RangeFactors)
                    Bound = MathHelper.Larger(Mean, SigmaFactor)
                    Center = Constants(Index, ColumnIndex)
                    ' ChartMax is the primary half-width per unit multiplier. For example, a
                    ' factor of 3 and a sigma of 2 give 6.
                    ChartMax = MeanFactor * Sigmas(Index, ColumnIndex)
                    WeightedSpread = SampleSigma * Sigmas(Index, ColumnIndex)
                    Sigma = MathHelper.Larger(ChartMax, WeightedSpread)
                    ' These copy the extents before this sample widens them, so they reflect only
                    ' the earlier samples.
                    RangeMeanMin = MinLower
                    RangeMeanMax = MaxUpper
                Else
                    PreviousMean = LastMean
                    FixedRangeMean = _chartParams.FirstMeanConstant
                    Deviation = MathHelper2.GetDeviationFactor(_chartParams.mincount(Index))
                    RangeDeviation = MathHelper2.GetRangeDeviationFactor(_chartParams.mincount(Index), Deviation)
                    Spread = MathHelper.Larger(PreviousMean, Deviation)
                    CombinedSigma = MathHelper.Larger(FixedRangeMean, RangeDeviation)
                    Center = Means(Index, ColumnIndex)
                    ChartMax = FixedRangeMean * Sigmas(Index, ColumnIndex)
                    WeightedSpread = RangeDeviation * Sigmas(Index, ColumnIndex)
                    Sigma = MathHelper.Larger(ChartMax, WeightedSpread)
                    RangeMeanMin = RangeMin
                    RangeMeanMax = RangeMax
                End If
                _chartParams.rcenter(Index) = Center
                _chartParams.rsigma(Index) = Sigma
                ' Primary limits scale ChartMax rather than Sigma. For example, Center 10,
                ' PrimaryMult 3 and ChartMax 2 give limits of 16 and 4. When PrimaryMult is zero,
                ' this sample's limit arrays are left as they were.
                If _chartParams.PrimaryMult <> 0.0 Then
                    UpperBar = Center + _chartParams.PrimaryMult * ChartMax
                    LowerBar = Center - _chartParams.PrimaryMult * ChartMax
                    If (_chartParams.RangeChart = 0) Then
                        If (MaxUpper < UpperBar) Then
                            MaxUpper = UpperBar
                        End If
                        If (MinLower > LowerBar) Then
                            MinLower = LowerBar
                        End If
                        ' Only the pair matching the chart kind gets limits. The other pair is
                        ' zeroed so a stale value cannot remain in it.
                        _chartParams.rbarLow(Index) = LowerBar
                        _chartParams.rbarUp(Index) = UpperBar
                        _chartParams.sbarLow(Index) = 0
                        _chartParams.sbarUp(Index) = 0
                    Else
                        If (RangeMax < UpperBar) Then
                            RangeMax = UpperBar
                        End If
                        If (RangeMin > LowerBar) Then
                            RangeMin = LowerBar
                        End If
                        _chartParams.rbarLow(Index) = 0
                        _chartParams.rbarUp(Index) = 0
                        _chartParams.sbarLow(Index) = LowerBar
                        _chartParams.sbarUp(Index) = UpperBar
                    End If
                End If
                AppHelpers.Tick()
                ' Secondary limits scale Sigma and are gated by SecondaryFlag, not by
                ' SecondaryMult. They only widen the extents and are not stored per sample.
                If _chartParams.SecondaryFlag <> 0 Then
                    UpperBar = Center + _chartParams.SecondaryMult * Sigma
                    LowerBar = Center - _chartParams.SecondaryMult * Sigma
                    If (_chartParams.RangeChart = 0) Then
                        If (MaxUpper < UpperBar) Then
                            MaxUpper = UpperBar
                        End If
                        If (MinLower > LowerBar) Then
                            MinLower = LowerBar
                        End If
                    Else
                        If (RangeMax < UpperBar) Then
                            RangeMax = UpperBar
                        End If
                        If (RangeMin > LowerBar) Then
                            RangeMin = LowerBar
                        End If
                    End If
                End If
                ' The range chart's regression uses this sample's arbar and brbar entries.
                ControlChartHelpers.ComputeRegressionLine(Index, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, RuleFlags, _chartParams.arbar(Index), _chartParams.brbar(Index), _panelForm)
                AppHelpers.Tick()
            Next Index
        End Sub

#Region "X-Bar Chart Function Variables"

#End Region

        Private Sub ComputeXbarBounds()
            If _chartParams.showspecs = 1 Then
                ' The upper limit counts only when its flag equals -1, the value of True in Visual
                ' Basic. The lower limit counts for any nonzero flag.
                If _chartParams.UpperSpecFlag = -1 Then
                    MathHelper.UpdateRange(_chartParams.UpperSpec, SpecMin, SpecMax)
                End If
                If _chartParams.LowerSpecFlag <> 0 Then
                    MathHelper.UpdateRange(_chartParams.LowerSpec, SpecMin, SpecMax)
                End If
            End If
            ' XSigma divides by the square root of MaxCount, while the margins below use the
            ' sample's own mincount. For example, with Sigmas 4 and MaxCount 16, XSigma is 1, and
            ' with mincount 4 and PrimaryMult 3 the margin is 6 against a stored offset of 3. So
            ' the extents can reach past the stored limits.
            SqrtCount = Sqrt(_chartParams.MaxCount)
            For Index = 1 To SampleCount
                ' A nonzero FixedMeanInt takes the center from column 0, otherwise from column 1.
                If _chartParams.FixedMeanInt <> 0 Then
                    Center = ReferenceCenters(Index, 0)
                Else
                    Center = ReferenceCenters(Index, 1)
                End If
                _chartParams.XCenter(Index) = Center
                _chartParams.XSigma(Index) = Sigmas(Index, ColumnIndex) / SqrtCount
                If _chartParams.PrimaryMult <> 0 Then
                    _chartParams.xbarUp(Index) = Center + _chartParams.PrimaryMult * _chartParams.XSigma(Index)
                    _chartParams.xbarLow(Index) = Center - _chartParams.PrimaryMult * _chartParams.XSigma(Index)
                    ' The spec extents only grow, so they end up covering the specification limits
                    ' and every sample's margin band.
                    Margin = _chartParams.PrimaryMult * Sigmas(Index, ColumnIndex) / Sqrt(_chartParams.mincount(Index))
                    If SpecMax < Center + Margin Then
                        SpecMax = Center + Margin
                    End If
                    If SpecMin > Center - Margin Then
                        SpecMin = Center - Margin
                    End If
                End If
                If _chartParams.SecondaryFlag <> 0 Then
                    SecondaryUpperBar = Center + _chartParams.SecondaryMult * _chartParams.XSigma(Index)
                    SecondaryLowerBar = Center - _chartParams.SecondaryMult * _chartParams.XSigma(Index)
                    ' The secondary band widens the same extents using SecondaryMult in place of
                    ' PrimaryMult.
                    Margin = _chartParams.SecondaryMult * Sigmas(Index, ColumnIndex) / Sqrt(_chartParams.mincount(Index))
                    If SpecMax < Center + Margin Then
                        SpecMax = Center + Margin
                    End If
                    If SpecMin > Center - Margin Then
                        SpecMin = Center - Margin
                    End If
                End If
                ' The X-bar chart's regression uses this sample's axbar and bxbar entries.
                ControlChartHelpers.ComputeRegressionLine(Index, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, RuleFlags, _chartParams.axbar(Index), _chartParams.bxbar(Index), _panelForm)
            Next Index
        End Sub

    End Class

End Namespace
