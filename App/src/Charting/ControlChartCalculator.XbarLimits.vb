Namespace Charting
    Partial Friend NotInheritable Class ControlChartCalculator
#Region " computes limits for Retrospective Xbar or S chart "
        ''' <summary>
        ''' Rows run from 1 to SegmentCount. RangeChart = 0 selects the mean chart, and any other value
        ''' selects the spread chart.
        ''' </summary>
        Private Sub ComputeControlLimits2()
            For SegmentIndex = 1 To SegmentCount
                If _chartParams.RangeChart = 0 Then '//// Xbar chart
                    Alpha = _chartParams.ThirdMeanConstant
                    NominalCenter = InitialCenter
                    Beta = CDbl(MathHelper2.D3ForMinCount(_chartParams.mincount(SegmentIndex), Residuals))
                    Intercept = CDbl(MathHelper2.InterceptFactor(_chartParams.mincount(SegmentIndex), SubgroupWeights))
                    CombinedError = MathHelper.Larger(NominalCenter, Intercept)

                    CenterLine = CoefficientTable(SegmentIndex, ColumnIndex)
                    PrimarySigma = Alpha * SegmentSigmas(SegmentIndex, ColumnIndex)
                    Coefficient = Beta * SegmentSigmas(SegmentIndex, ColumnIndex)
                    SigmaCenter = MathHelper.Larger(PrimarySigma, Coefficient)
                    ' Holds the outer bounds as they stood before this row updates them.
                    SpreadAxisMin = RangePlotMin
                    SpreadAxisMax = RangePlotMax
                Else '//// R chart
                    MaxY = PreviousCenter
                    MeanSquare = _chartParams.FirstMeanConstant
                    SigmaEstimate = MathHelper2.SigmaFactor(_chartParams.mincount(SegmentIndex))
                    SecondarySigma = CDbl(MathHelper2.SecondarySigmaFactor(_chartParams.mincount(SegmentIndex), SigmaEstimate))
                    CombinedSpread = MathHelper.Larger(MaxY, SigmaEstimate)
                    SecondaryCombinedSpread = MathHelper.Larger(MeanSquare, SecondarySigma)

                    CenterLine = SecondaryCoefficients(SegmentIndex, ColumnIndex)
                    PrimarySigma = MeanSquare * SegmentSigmas(SegmentIndex, ColumnIndex)
                    Coefficient = SecondarySigma * SegmentSigmas(SegmentIndex, ColumnIndex)
                    SigmaCenter = MathHelper.Larger(PrimarySigma, Coefficient)
                    SpreadAxisMin = SdPlotMin
                    SpreadAxisMax = SdPlotMax
                End If

                _chartParams.rcenter(SegmentIndex) = CenterLine
                _chartParams.rsigma(SegmentIndex) = SigmaCenter
                '//// Primary limits
                If _chartParams.PrimaryMult <> 0 Then
                    ' Primary limits use PrimarySigma, not SigmaCenter. Example: centre 10,
                    ' PrimaryMult 3 and PrimarySigma 0.5 give 8.5 to 11.5. When PrimaryMult is 0, this
                    ' row's limit arrays are left untouched.
                    LimitUpper = CenterLine + _chartParams.PrimaryMult * PrimarySigma
                    LowerLimit = CenterLine - _chartParams.PrimaryMult * PrimarySigma
                    If _chartParams.RangeChart = 0 Then '//// Xbar chart
                        ' RangePlotMax and RangePlotMin (SdPlotMax and SdPlotMin on the spread chart) are
                        ' running extremes across all rows, so they must be seeded before the
                        ' loop.
                        If RangePlotMax < LimitUpper Then
                            RangePlotMax = LimitUpper
                        End If
                        If RangePlotMin > LowerLimit Then
                            RangePlotMin = LowerLimit
                        End If
                        _chartParams.rbarLow(SegmentIndex) = LowerLimit
                        _chartParams.rbarUp(SegmentIndex) = LimitUpper
                        ' Only the active chart's limits are non-zero for a row, because the other
                        ' chart's pair is cleared.
                        _chartParams.sbarLow(SegmentIndex) = 0
                        _chartParams.sbarUp(SegmentIndex) = 0
                    Else '//// R chart
                        If SdPlotMax < LimitUpper Then
                            SdPlotMax = LimitUpper
                        End If
                        If SdPlotMin > LowerLimit Then
                            SdPlotMin = LowerLimit
                        End If
                        _chartParams.rbarLow(SegmentIndex) = 0
                        _chartParams.rbarUp(SegmentIndex) = 0
                        _chartParams.sbarLow(SegmentIndex) = LowerLimit
                        _chartParams.sbarUp(SegmentIndex) = LimitUpper
                    End If
                End If
                '//// Computes secondary limits
                AppHelpers.Tick()
                If _chartParams.SecondaryFlag <> 0 Then
                    ' Reuses LimitUpper and LowerLimit, so this must run after the primary values are
                    ' stored. Secondary limits only widen the outer bounds and are never written
                    ' to the limit arrays.
                    LimitUpper = CenterLine + _chartParams.SecondaryMult * SigmaCenter
                    LowerLimit = CenterLine - _chartParams.SecondaryMult * SigmaCenter
                    If _chartParams.RangeChart = 0 Then '//// Xbar chart
                        If RangePlotMax < LimitUpper Then
                            RangePlotMax = LimitUpper
                        End If
                        If RangePlotMin > LowerLimit Then
                            RangePlotMin = LowerLimit
                        End If
                    Else '//// R chart
                        If SdPlotMax < LimitUpper Then
                            SdPlotMax = LimitUpper
                        End If
                        If SdPlotMin > LowerLimit Then
                            SdPlotMin = LowerLimit
                        End If
                    End If
                End If
                ' Regression coefficients for each row go to arbar and brbar here, and to axbar
                ' and bxbar for single observations.
                ControlChartHelpers.ComputeRegressionLine(SegmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _subgroups, _chartParams.arbar(SegmentIndex), _chartParams.brbar(SegmentIndex), _panelForm)
                AppHelpers.Tick()
            Next SegmentIndex
        End Sub
#End Region

#Region " computes limits for Retrospective Xbar chart for single observations "
        Private Sub ComputeXbarLimits()
            ' Spec limits go into MeanPlotMin and MeanPlotMax before the loop, which then only widens
            ' the same pair. UpperSpecFlag must be exactly -1, while any non-zero LowerSpecFlag
            ' counts.
            If _chartParams.showspecs = 1 Then
                If _chartParams.UpperSpecFlag = -1 Then '//// -1 = Upper spec present
                    MathHelper.UpdateRange(_chartParams.UpperSpec, MeanPlotMin, MeanPlotMax)
                End If
                If _chartParams.LowerSpecFlag <> 0 Then
                    MathHelper.UpdateRange(_chartParams.LowerSpec, MeanPlotMin, MeanPlotMax)
                End If
            End If

            ' With a MaxCount of zero, the Double division below gives Infinity or NaN rather than
            ' raising an error. Example: SegmentSigmas 2 and MaxCount 4 give XSigma 1.
            Baseline = Math.Sqrt(_chartParams.MaxCount)

            For SegmentIndex = 1 To SegmentCount
                ' A non-zero FixedMeanInt takes the centre from column 0 of MeanTable, otherwise
                ' from column 1.
                If _chartParams.FixedMeanInt <> 0 Then
                    CenterLine = MeanTable(SegmentIndex, 0)
                Else
                    CenterLine = MeanTable(SegmentIndex, 1)
                End If

                _chartParams.XCenter(SegmentIndex) = CenterLine
                _chartParams.XSigma(SegmentIndex) = SegmentSigmas(SegmentIndex, ColumnIndex) / Baseline

                '//// Primary limits
                If _chartParams.PrimaryMult <> 0 Then
                    _chartParams.xbarUp(SegmentIndex) = CenterLine + _chartParams.PrimaryMult * _chartParams.XSigma(SegmentIndex)
                    _chartParams.xbarLow(SegmentIndex) = CenterLine - _chartParams.PrimaryMult * _chartParams.XSigma(SegmentIndex)

                    ' Widens the plotting bounds with this row's own mincount rather than
                    ' Baseline, so a smaller group gives a wider band than the stored limits.
                    ' Example: SegmentSigmas 2, PrimaryMult 3, MaxCount 4 and mincount 1 give stored
                    ' limits at centre ±3 but bounds at centre ±6.
                    AxisLimitWidth = _chartParams.PrimaryMult * SegmentSigmas(SegmentIndex, ColumnIndex) / Math.Sqrt(_chartParams.mincount(SegmentIndex))
                    If MeanPlotMax < CenterLine + AxisLimitWidth Then
                        MeanPlotMax = CenterLine + AxisLimitWidth
                    End If
                    If MeanPlotMin > CenterLine - AxisLimitWidth Then
                        MeanPlotMin = CenterLine - AxisLimitWidth
                    End If
                End If

                '//// Computes secondary limits
                If _chartParams.SecondaryFlag <> 0 Then
                    SecondaryUpper = CenterLine + _chartParams.SecondaryMult * _chartParams.XSigma(SegmentIndex)
                    SecondaryLower = CenterLine - _chartParams.SecondaryMult * _chartParams.XSigma(SegmentIndex)
                    AxisLimitWidth = _chartParams.SecondaryMult * SegmentSigmas(SegmentIndex, ColumnIndex) / Math.Sqrt(_chartParams.mincount(SegmentIndex))
                    If MeanPlotMax < CenterLine + AxisLimitWidth Then
                        MeanPlotMax = CenterLine + AxisLimitWidth
                    End If
                    If MeanPlotMin > CenterLine - AxisLimitWidth Then
                        MeanPlotMin = CenterLine - AxisLimitWidth
                    End If
                End If
                ControlChartHelpers.ComputeRegressionLine(SegmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _subgroups, _chartParams.axbar(SegmentIndex), _chartParams.bxbar(SegmentIndex), _panelForm)
            Next SegmentIndex
        End Sub
#End Region

    End Class
End Namespace
