' Computes per-subgroup control limits for two charts and records them in the `_parameters`
' arrays. `ComputeChartLimits` covers the companion chart, averages or standard deviations
' depending on `RangeChart`, and `ComputeXbarLimits` covers the X-bar chart. Both loop over
' subgroups 1 to `SampleCount` and share class fields such as `CenterValue`, `SigmaWidth` and the
' envelope pairs. Envelopes are only ever widened, so whatever they hold on entry is the starting
' minimum and maximum. Each subgroup ends with a call to
' `ControlChartHelpers.ComputeRegressionLine`, passing that subgroup's regression coefficient
' slots.
Imports stddbl = System.Double, stdint = System.Int32
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ChartDataBuilder

    ''' <summary>
    ''' Per subgroup, picks constants by `RangeChart`, stores center and sigma, then derives primary
    ''' and secondary limits from that subgroup's sigma.
    ''' </summary>
    Private Sub ComputeChartLimits()
        For Index = 1 To SampleCount ' Main for loop subgroup points.
            If _parameters.RangeChart = 0 Then ' THE CHART AS AVERAGES
                MeanTarget = _parameters.ThirdMeanConstant
                ScaleFactor = BaseScale

                ' Both factors depend on the subgroup's own `mincount`, so subgroups of different
                ' sizes get different multipliers.
                SigmaLimitFactor = MathHelper2.LookupSigmaLimitFactor(_parameters.mincount(Index), CoefficientTable)
                SigmaFactorA = MathHelper2.LookupDivisorFactor(_parameters.mincount(Index), DivisorTable)

                CombinedFactor = MathHelper.Larger(ScaleFactor, SigmaFactorA)

                CenterValue = SubgroupTable(Index, ColumnIndex)
                ' The spread is `MeanTarget` times the table sigma, and `SigmaValue` is the larger
                ' of the two spreads. For example, a sigma of 1.5 with `MeanTarget` 2 and factor
                ' 1.8 gives 3.0 and 2.7, so `SigmaValue` is 3.0.
                UpperSpread = MeanTarget * SigmaTable(Index, ColumnIndex)
                LowerSpread = SigmaLimitFactor * SigmaTable(Index, ColumnIndex)
                SigmaValue = MathHelper.Larger(UpperSpread, LowerSpread)

                ' Snapshots the envelope before this subgroup's limits can widen it.
                RangeLowerTemp = LowerEnvelope
                RangeUpperTemp = UpperEnvelope 'max and min of range chart
            Else 'THE CHART AS STANDARD DEVIATIONS
                PreviousCenter = CenterHistory
                RangeMeanValue = _parameters.FirstMeanConstant
                EstimatedSigma = MathHelper2.EstimateSigmaFactor(_parameters.mincount(Index))

                RangeSigmaValue = MathHelper2.ComputeRangeSigmaFactor(_parameters.mincount(Index), EstimatedSigma)

                CenterSigmaTerm = MathHelper.Larger(PreviousCenter, EstimatedSigma)

                UpperCenterTerm = MathHelper.Larger(RangeMeanValue, RangeSigmaValue)

                ' This branch takes its center from `AltCenterTable` instead of `SubgroupTable`
                ' and tracks the separate `*EnvelopeRange` pair.
                CenterValue = AltCenterTable(Index, ColumnIndex)
                UpperSpread = RangeMeanValue * SigmaTable(Index, ColumnIndex)
                LowerSpread = RangeSigmaValue * SigmaTable(Index, ColumnIndex)

                SigmaValue = MathHelper.Larger(UpperSpread, LowerSpread)
                RangeLowerTemp = LowerEnvelopeRange
                RangeUpperTemp = UpperEnvelopeRange 'max and min of range chart
            End If '  THE CHART AS AVERAGES

            ' Center and sigma are stored for every subgroup, even when `PrimaryMult` is zero and
            ' no limits are computed.
            _parameters.rcenter(Index) = CenterValue

            _parameters.rsigma(Index) = SigmaValue

            '****CALCULATION CONTROL LIMITS****'
            If _parameters.PrimaryMult <> 0.0 Then
                ' Primary limits are symmetric about the center and use `UpperSpread`, not
                ' `SigmaValue`. With center 10, `PrimaryMult` 3 and spread 0.5 they come to 11.5
                ' and 8.5.
                UpperLimitTemp = CenterValue +
                                 _parameters.PrimaryMult *
                                 UpperSpread

                LowerLimitTemp = CenterValue -
                                 _parameters.PrimaryMult *
                                 UpperSpread

                ' Only the active chart's limit pair receives the values, and the other pair is
                ' set to zero for this subgroup.
                If _parameters.RangeChart = 0 Then
                    If UpperEnvelope < UpperLimitTemp Then UpperEnvelope = UpperLimitTemp
                    If LowerEnvelope > LowerLimitTemp Then LowerEnvelope = LowerLimitTemp

                    _parameters.rbarLow(Index) = LowerLimitTemp
                    _parameters.rbarUp(Index) = UpperLimitTemp

                    _parameters.sbarLow(Index) = 0.0
                    _parameters.sbarUp(Index) = 0.0
                Else
                    If UpperEnvelopeRange < UpperLimitTemp Then UpperEnvelopeRange = UpperLimitTemp
                    If LowerEnvelopeRange > LowerLimitTemp Then LowerEnvelopeRange = LowerLimitTemp

                    _parameters.rbarLow(Index) = 0.0
                    _parameters.rbarUp(Index) = 0.0

                    _parameters.sbarLow(Index) = LowerLimitTemp
                    _parameters.sbarUp(Index) = UpperLimitTemp
                End If
            End If

            Call AppHelpers.Tick()

            ' Secondary limits use `SigmaValue` and only widen the envelopes. They are not written
            ' to any per-subgroup array.
            If _parameters.SecondaryFlag <> 0 Then
                UpperLimitTemp = CenterValue + _parameters.SecondaryMult * SigmaValue
                LowerLimitTemp = CenterValue - _parameters.SecondaryMult * SigmaValue
                If _parameters.RangeChart = 0 Then
                    If UpperEnvelope < UpperLimitTemp Then UpperEnvelope = UpperLimitTemp
                    If LowerEnvelope > LowerLimitTemp Then LowerEnvelope = LowerLimitTemp
                Else
                    If UpperEnvelopeRange < UpperLimitTemp Then UpperEnvelopeRange = UpperLimitTemp
                    If LowerEnvelopeRange > LowerLimitTemp Then LowerEnvelopeRange = LowerLimitTemp
                End If

            End If

            ' The regression result for this subgroup goes to `arbar`/`brbar`. The X-bar pass uses
            ' `axbar`/`bxbar` instead.
            Call ControlChartHelpers.ComputeRegressionLine(Index,
                    _parameters.obscount,
                    _parameters.ChartType,
                    _parameters.RangeChart,
                    XbarTypes,
                    _parameters.arbar(Index),
                    _parameters.brbar(Index),
                    _panel)
            Call AppHelpers.Tick()
        Next
    End Sub

    Private Sub ComputeXbarLimits()
        ' Spec values are folded into the spec envelope before the loop, so the plotted range
        ' always covers them. The upper spec needs its flag to equal -1 exactly, while any nonzero
        ' lower flag counts.
        If _parameters.showspecs = 1 Then
            If _parameters.UpperSpecFlag = -1 Then
                MathHelper.ExpandRange(_parameters.UpperSpec, LowerSpecEnvelope, UpperSpecEnvelope)
            End If
            If _parameters.LowerSpecFlag <> 0 Then
                MathHelper.ExpandRange(_parameters.LowerSpec, LowerSpecEnvelope, UpperSpecEnvelope)
            End If
        End If

        ' The X-bar sigma divides by the square root of `MaxCount` for every subgroup, whereas the
        ' envelope widths below divide by each subgroup's own `mincount`.
        SqrtCount = Sqrt(_parameters.MaxCount)
        For Index = 1 To SampleCount ' Main for loop subgroup points.
            ' Column 0 holds the fixed mean, and column 1 holds the mean used when no fixed mean
            ' is set.
            If _parameters.FixedMeanInt <> 0 Then
                CenterValue = CenterTable(Index, 0)  ' FIXED MEAN
            Else
                CenterValue = CenterTable(Index, 1) ' GET MEAN FROM DATABASE
            End If
            _parameters.XCenter(Index) = CenterValue

            _parameters.XSigma(Index) = SigmaTable(Index, ColumnIndex) / SqrtCount

            '****CALCULATION CONTROL LIMITS****
            If _parameters.PrimaryMult <> 0.0 Then
                ' With sigma 2 and `MaxCount` 4, `XSigma` is 1, so `PrimaryMult` 3 puts the limits
                ' at center ±3.
                _parameters.xbarUp(Index) =
                        CenterValue +
                        _parameters.PrimaryMult *
                        _parameters.XSigma(Index)

                _parameters.xbarLow(Index) =
                        CenterValue -
                        _parameters.PrimaryMult *
                        _parameters.XSigma(Index)
                ' CALCULATION PRIMARY Specification LIMITS
                SigmaWidth =
                        _parameters.PrimaryMult *
                        SigmaTable(Index, ColumnIndex) /
                        Sqrt(_parameters.mincount(Index))
                ' The width here can exceed the stored limits. With sigma 2 and `mincount` 1 it is
                ' 3×2/1 = 6, so the envelope can reach past the plotted lines for small subgroups.
                If UpperSpecEnvelope < (CenterValue + SigmaWidth) Then _
                UpperSpecEnvelope = CenterValue + SigmaWidth

                If LowerSpecEnvelope > (CenterValue - SigmaWidth) Then _
                LowerSpecEnvelope = CenterValue - SigmaWidth
            End If

            If _parameters.SecondaryFlag <> 0 Then
                ' Secondary limits go to single fields that are overwritten each pass, so after
                ' the loop they hold only the last subgroup's values.
                UpperSecondaryLimit =
                            CenterValue +
                            _parameters.SecondaryMult *
                            _parameters.XSigma(Index)

                LowerSecondaryLimit =
                            CenterValue -
                            _parameters.SecondaryMult *
                            _parameters.XSigma(Index)
                ' CALCULATION Secondary Specification LIMITS
                SigmaWidth =
                    _parameters.SecondaryMult *
                    SigmaTable(Index, ColumnIndex) /
                    Sqrt(_parameters.mincount(Index))
                If UpperSpecEnvelope < CenterValue + SigmaWidth Then _
                UpperSpecEnvelope = CenterValue + SigmaWidth

                If LowerSpecEnvelope > CenterValue - SigmaWidth Then _
                LowerSpecEnvelope = CenterValue - SigmaWidth
            End If

            Call ControlChartHelpers.ComputeRegressionLine(Index,
                    _parameters.obscount,
                    _parameters.ChartType,
                    _parameters.RangeChart,
                    XbarTypes,
                    _parameters.axbar(Index),
                    _parameters.bxbar(Index),
                    _panel)
        Next
    End Sub

End Class
End Namespace
