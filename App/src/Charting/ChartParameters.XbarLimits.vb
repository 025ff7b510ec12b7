' Computes per-segment control limits and widens the chart's display extents so each band fits.
' ComputeXbarLimits picks one of two sigma formulas by RangeChart. It stores each segment's centre
' and sigma, fills either the rbar or the sbar limit arrays, and stretches either the
' control-limit pair or the SdDisplay pair. ComputeSpecBounds sets the xbar centre, sigma and
' limits, dividing the table sigma by the square root of MaxCount, and stretches AxisOrigin and
' AxisLength. Both read _sigmaTable at column ReferenceCount for segments 1 to BinCount and call
' ComputeRegressionLine once per segment.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Namespace Charting
Partial Friend NotInheritable Class ChartParameters

    ''' <summary>
    ''' For each segment, Height is the larger of two scaled sigma estimates. It is stored with the
    ''' segment's centre, and then the primary and secondary bands widen the display limits.
    ''' </summary>
    Private Sub ComputeXbarLimits()
        For SegmentIndex = 1 To BinCount
            If _chartParams.RangeChart = 0 Then
                ' When RangeChart is 0, the centre comes from CovarianceMatrix. The table sigma is
                ' scaled by ThirdMeanConstant and by a factor that depends on the segment's
                ' mincount.
                LimitLow = _chartParams.ThirdMeanConstant
                Slope = Correlation
                LimitHigh = MathHelper2.AnnXSigmaPrimary(_chartParams.mincount(SegmentIndex), FittedValues)
                Variance = MathHelper2.AnnXSigmaSecondary(_chartParams.mincount(SegmentIndex), SampleValues)
                Residual = MathHelper.Larger(Slope, Variance)
                Tolerance = CovarianceMatrix(SegmentIndex, ReferenceCount)
                ' Height keeps the wider scaled sigma. For example, table sigma 2 with factors 1.5
                ' and 2 gives 3 and 4, so Height is 4.
                PrimarySigma = LimitLow * _sigmaTable(SegmentIndex, ReferenceCount)
                Density = LimitHigh * _sigmaTable(SegmentIndex, ReferenceCount)
                Height = MathHelper.Larger(PrimarySigma, Density)
                ' MidValue and EndValue capture the control limits before this segment can widen
                ' them.
                MidValue = LowerControlLimit
                EndValue = UpperControlLimit
            Else
                ' In the other case the centre comes from _altMeanTable, the scale factors are
                ' FirstMeanConstant and AnnSSigmaPrimary, and the SdDisplay pair is the range that
                ' gets widened.
                UpperLimit = AxisStep
                Spacing = _chartParams.FirstMeanConstant
                MarginLeft = MathHelper2.QCFirstStageGSigma(_chartParams.mincount(SegmentIndex))
                Width = MathHelper2.AnnSSigmaPrimary(_chartParams.mincount(SegmentIndex), MarginLeft)
                MarginRight = MathHelper.Larger(UpperLimit, MarginLeft)
                MaximumY = MathHelper.Larger(Spacing, Width)
                Tolerance = _altMeanTable(SegmentIndex, ReferenceCount)
                PrimarySigma = Spacing * _sigmaTable(SegmentIndex, ReferenceCount)
                Density = Width * _sigmaTable(SegmentIndex, ReferenceCount)
                Height = MathHelper.Larger(PrimarySigma, Density)
                MidValue = SdDisplayMin
                EndValue = SdDisplayMax
            End If

            _chartParams.rcenter(SegmentIndex) = Tolerance
            _chartParams.rsigma(SegmentIndex) = Height

            ' When PrimaryMult is 0, no rbar or sbar limits are written for this segment.
            If _chartParams.PrimaryMult <> 0 Then
                ' The primary band is built from PrimarySigma. For example, Tolerance 10, PrimaryMult 3
                ' and PrimarySigma 2 give 16 and 4.
                Range = Tolerance + _chartParams.PrimaryMult * PrimarySigma
                Mean = Tolerance - _chartParams.PrimaryMult * PrimarySigma

                ' Display limits only ever grow outward. The limit pair for the chart kind not in
                ' use is set to 0, so only one pair carries the band.
                If _chartParams.RangeChart = 0 Then
                    If UpperControlLimit < Range Then
                        UpperControlLimit = Range
                    End If
                    If LowerControlLimit > Mean Then
                        LowerControlLimit = Mean
                    End If
                    _chartParams.rbarLow(SegmentIndex) = Mean
                    _chartParams.rbarUp(SegmentIndex) = Range
                    _chartParams.sbarLow(SegmentIndex) = 0
                    _chartParams.sbarUp(SegmentIndex) = 0
                Else
                    If SdDisplayMax < Range Then
                        SdDisplayMax = Range
                    End If
                    If SdDisplayMin > Mean Then
                        SdDisplayMin = Mean
                    End If
                    _chartParams.rbarLow(SegmentIndex) = 0
                    _chartParams.rbarUp(SegmentIndex) = 0
                    _chartParams.sbarLow(SegmentIndex) = Mean
                    _chartParams.sbarUp(SegmentIndex) = Range
                End If
            End If

            AppHelpers.Tick()

            ' The secondary band uses Height, not PrimarySigma, and only widens the display range.
            ' For example, Tolerance 10, SecondaryMult 2 and Height 4 give 18 and 2.
            If _chartParams.SecondaryFlag <> 0 Then
                Range = Tolerance + _chartParams.SecondaryMult * Height
                Mean = Tolerance - _chartParams.SecondaryMult * Height

                If _chartParams.RangeChart = 0 Then
                    If UpperControlLimit < Range Then
                        UpperControlLimit = Range
                    End If
                    If LowerControlLimit > Mean Then
                        LowerControlLimit = Mean
                    End If
                Else
                    If SdDisplayMax < Range Then
                        SdDisplayMax = Range
                    End If
                    If SdDisplayMin > Mean Then
                        SdDisplayMin = Mean
                    End If
                End If
            End If

            ' This segment's regression coefficients go into arbar and brbar.
            ControlChartHelpers.ComputeRegressionLine(SegmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, XbarCharts, _chartParams.arbar(SegmentIndex), _chartParams.brbar(SegmentIndex), _panel)
            AppHelpers.Tick()
        Next
    End Sub

    ''' <summary>
    ''' AxisOrigin acts as the upper display bound and AxisLength as the lower one, and each band
    ''' pushes them outward.
    ''' </summary>
    Private Sub ComputeSpecBounds()
        ' Spec bounds are used only when showspecs is exactly 1. UpperSpecFlag must equal -1, the
        ' value of True, while any non-zero LowerSpecFlag counts.
        If _chartParams.showspecs = 1 Then
            If _chartParams.UpperSpecFlag = -1 Then
                MathHelper.GetDisplayMinMax(_chartParams.UpperSpec, AxisLength, AxisOrigin)
            End If
            If _chartParams.LowerSpecFlag <> 0 Then
                MathHelper.GetDisplayMinMax(_chartParams.LowerSpec, AxisLength, AxisOrigin)
            End If
        End If

        ' Every segment's stored sigma is divided by the same square root of MaxCount.
        ScatterRadius = Math.Sqrt(_chartParams.MaxCount)
        For SegmentIndex = 1 To BinCount
            ' A non-zero FixedMeanInt takes the centre from column 0 of ResidualMatrix, otherwise
            ' from column 1.
            If _chartParams.FixedMeanInt <> 0 Then
                Tolerance = ResidualMatrix(SegmentIndex, 0)
            Else
                Tolerance = ResidualMatrix(SegmentIndex, 1)
            End If
            _chartParams.XCenter(SegmentIndex) = Tolerance
            _chartParams.XSigma(SegmentIndex) = _sigmaTable(SegmentIndex, ReferenceCount) / ScatterRadius
            If _chartParams.PrimaryMult <> 0 Then
                _chartParams.xbarUp(SegmentIndex) = Tolerance + _chartParams.PrimaryMult * _chartParams.XSigma(SegmentIndex)
                _chartParams.xbarLow(SegmentIndex) = Tolerance - _chartParams.PrimaryMult * _chartParams.XSigma(SegmentIndex)
                ' The axis uses this segment's mincount, not MaxCount, so it can reach past the
                ' stored limits. For example, sigma 6, MaxCount 9, mincount 4 and PrimaryMult 3
                ' give limits of Tolerance ±6 but an axis of ±9.
                Kurtosis = _chartParams.PrimaryMult * _sigmaTable(SegmentIndex, ReferenceCount) / Math.Sqrt(_chartParams.mincount(SegmentIndex))
                If AxisOrigin < Tolerance + Kurtosis Then
                    AxisOrigin = Tolerance + Kurtosis
                End If
                If AxisLength > Tolerance - Kurtosis Then
                    AxisLength = Tolerance - Kurtosis
                End If
            End If
            If _chartParams.SecondaryFlag <> 0 Then
                ' Secondary limits are held in KernelScale and KernelOffset rather than in
                ' _chartParams, and the axis is widened the same way.
                KernelScale = Tolerance + _chartParams.SecondaryMult * _chartParams.XSigma(SegmentIndex)
                KernelOffset = Tolerance - _chartParams.SecondaryMult * _chartParams.XSigma(SegmentIndex)
                Kurtosis = _chartParams.SecondaryMult * _sigmaTable(SegmentIndex, ReferenceCount) / Math.Sqrt(_chartParams.mincount(SegmentIndex))
                If AxisOrigin < Tolerance + Kurtosis Then
                    AxisOrigin = Tolerance + Kurtosis
                End If
                If AxisLength > Tolerance - Kurtosis Then
                    AxisLength = Tolerance - Kurtosis
                End If
            End If
            ' This segment's regression coefficients go into axbar and bxbar.
            ControlChartHelpers.ComputeRegressionLine(SegmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, XbarCharts, _chartParams.axbar(SegmentIndex), _chartParams.bxbar(SegmentIndex), _panel)
        Next
    End Sub
End Class
End Namespace
