Namespace Charting
    Partial Friend NotInheritable Class ControlChartCalculator
#Region " computes limits for Retrospective Xbar or S chart "
        ''' <summary>
        ''' Rows run from 1 to Length. RangeChart = 0 selects the mean chart, and any other value
        ''' selects the spread chart.
        ''' </summary>
        Private Sub ComputeControlLimits2()
            For RowIndex = 1 To Length
                If _chartParams.RangeChart = 0 Then '//// Xbar chart
                    Alpha = _chartParams.ThirdMeanConstant
                    NominalCenter = InitialCenter
                    Beta = CDbl(MathHelper2.BetaFactor(_chartParams.mincount(RowIndex), Residuals))
                    Intercept = CDbl(MathHelper2.InterceptFactor(_chartParams.mincount(RowIndex), SubgroupWeights))
                    CombinedError = MathHelper.Larger(NominalCenter, Intercept)

                    CenterLine = CoefficientTable(RowIndex, ColumnIndex)
                    Kurtosis = Alpha * Plane(RowIndex, ColumnIndex)
                    Coefficient = Beta * Plane(RowIndex, ColumnIndex)
                    SigmaCenter = MathHelper.Larger(Kurtosis, Coefficient)
                    ' Holds the outer bounds as they stood before this row updates them.
                    CarryLower = Bias
                    CarryUpper = MaxUpper
                Else '//// R chart
                    MaxY = PreviousCenter
                    MeanSquare = _chartParams.FirstMeanConstant
                    SigmaEstimate = MathHelper2.SigmaFactor(_chartParams.mincount(RowIndex))
                    SecondarySigma = CDbl(MathHelper2.SecondarySigmaFactor(_chartParams.mincount(RowIndex), SigmaEstimate))
                    CombinedSpread = MathHelper.Larger(MaxY, SigmaEstimate)
                    SecondaryCombinedSpread = MathHelper.Larger(MeanSquare, SecondarySigma)

                    CenterLine = SecondaryCoefficients(RowIndex, ColumnIndex)
                    Kurtosis = MeanSquare * Plane(RowIndex, ColumnIndex)
                    Coefficient = SecondarySigma * Plane(RowIndex, ColumnIndex)
                    SigmaCenter = MathHelper.Larger(Kurtosis, Coefficient)
                    CarryLower = Constant
                    CarryUpper = Exponent
                End If

                _chartParams.rcenter(RowIndex) = CenterLine
                _chartParams.rsigma(RowIndex) = SigmaCenter
                '//// Primary limits
                If _chartParams.PrimaryMult <> 0 Then
                    ' Primary limits use Kurtosis, not SigmaCenter. Example: centre 10,
                    ' PrimaryMult 3 and Kurtosis 0.5 give 8.5 to 11.5. When PrimaryMult is 0, this
                    ' row's limit arrays are left untouched.
                    Spread = CenterLine + _chartParams.PrimaryMult * Kurtosis
                    LowerLimit = CenterLine - _chartParams.PrimaryMult * Kurtosis
                    If _chartParams.RangeChart = 0 Then '//// Xbar chart
                        ' MaxUpper and Bias (Exponent and Constant on the spread chart) are
                        ' running extremes across all rows, so they must be seeded before the
                        ' loop.
                        If MaxUpper < Spread Then
                            MaxUpper = Spread
                        End If
                        If Bias > LowerLimit Then
                            Bias = LowerLimit
                        End If
                        _chartParams.rbarLow(RowIndex) = LowerLimit
                        _chartParams.rbarUp(RowIndex) = Spread
                        ' Only the active chart's limits are non-zero for a row, because the other
                        ' chart's pair is cleared.
                        _chartParams.sbarLow(RowIndex) = 0
                        _chartParams.sbarUp(RowIndex) = 0
                    Else '//// R chart
                        If Exponent < Spread Then
                            Exponent = Spread
                        End If
                        If Constant > LowerLimit Then
                            Constant = LowerLimit
                        End If
                        _chartParams.rbarLow(RowIndex) = 0
                        _chartParams.rbarUp(RowIndex) = 0
                        _chartParams.sbarLow(RowIndex) = LowerLimit
                        _chartParams.sbarUp(RowIndex) = Spread
                    End If
                End If
                '//// Computes secondary limits
                AppHelpers.Tick()
                If _chartParams.SecondaryFlag <> 0 Then
                    ' Reuses Spread and LowerLimit, so this must run after the primary values are
                    ' stored. Secondary limits only widen the outer bounds and are never written
                    ' to the limit arrays.
                    Spread = CenterLine + _chartParams.SecondaryMult * SigmaCenter
                    LowerLimit = CenterLine - _chartParams.SecondaryMult * SigmaCenter
                    If _chartParams.RangeChart = 0 Then '//// Xbar chart
                        If MaxUpper < Spread Then
                            MaxUpper = Spread
                        End If
                        If Bias > LowerLimit Then
                            Bias = LowerLimit
                        End If
                    Else '//// R chart
                        If Exponent < Spread Then
                            Exponent = Spread
                        End If
                        If Constant > LowerLimit Then
                            Constant = LowerLimit
                        End If
                    End If
                End If
                ' Regression coefficients for each row go to arbar and brbar here, and to axbar
                ' and bxbar for single observations.
                ControlChartHelpers.ComputeRegressionLine(RowIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _subgroups, _chartParams.arbar(RowIndex), _chartParams.brbar(RowIndex), _panelForm)
                AppHelpers.Tick()
            Next RowIndex
        End Sub
#End Region

#Region " computes limits for Retrospective Xbar chart for single observations "
        Private Sub ComputeXbarLimits()
            ' Spec limits go into Mass and MaxSpecLimit before the loop, which then only widens
            ' the same pair. UpperSpecFlag must be exactly -1, while any non-zero LowerSpecFlag
            ' counts.
            If _chartParams.showspecs = 1 Then
                If _chartParams.UpperSpecFlag = -1 Then '//// -1 = Upper spec present
                    MathHelper.UpdateRange(_chartParams.UpperSpec, Mass, MaxSpecLimit)
                End If
                If _chartParams.LowerSpecFlag <> 0 Then
                    MathHelper.UpdateRange(_chartParams.LowerSpec, Mass, MaxSpecLimit)
                End If
            End If

            ' With a MaxCount of zero, the Double division below gives Infinity or NaN rather than
            ' raising an error. Example: Plane 2 and MaxCount 4 give XSigma 1.
            Baseline = Math.Sqrt(_chartParams.MaxCount)

            For RowIndex = 1 To Length
                ' A non-zero FixedMeanInt takes the centre from column 0 of MeanTable, otherwise
                ' from column 1.
                If _chartParams.FixedMeanInt <> 0 Then
                    CenterLine = MeanTable(RowIndex, 0)
                Else
                    CenterLine = MeanTable(RowIndex, 1)
                End If

                _chartParams.XCenter(RowIndex) = CenterLine
                _chartParams.XSigma(RowIndex) = Plane(RowIndex, ColumnIndex) / Baseline

                '//// Primary limits
                If _chartParams.PrimaryMult <> 0 Then
                    _chartParams.xbarUp(RowIndex) = CenterLine + _chartParams.PrimaryMult * _chartParams.XSigma(RowIndex)
                    _chartParams.xbarLow(RowIndex) = CenterLine - _chartParams.PrimaryMult * _chartParams.XSigma(RowIndex)

                    ' Widens the plotting bounds with this row's own mincount rather than
                    ' Baseline, so a smaller group gives a wider band than the stored limits.
                    ' Example: Plane 2, PrimaryMult 3, MaxCount 4 and mincount 1 give stored
                    ' limits at centre ±3 but bounds at centre ±6.
                    Energy = _chartParams.PrimaryMult * Plane(RowIndex, ColumnIndex) / Math.Sqrt(_chartParams.mincount(RowIndex))
                    If MaxSpecLimit < CenterLine + Energy Then
                        MaxSpecLimit = CenterLine + Energy
                    End If
                    If Mass > CenterLine - Energy Then
                        Mass = CenterLine - Energy
                    End If
                End If

                '//// Computes secondary limits
                If _chartParams.SecondaryFlag <> 0 Then
                    Drift = CenterLine + _chartParams.SecondaryMult * _chartParams.XSigma(RowIndex)
                    Decay = CenterLine - _chartParams.SecondaryMult * _chartParams.XSigma(RowIndex)
                    Energy = _chartParams.SecondaryMult * Plane(RowIndex, ColumnIndex) / Math.Sqrt(_chartParams.mincount(RowIndex))
                    If MaxSpecLimit < CenterLine + Energy Then
                        MaxSpecLimit = CenterLine + Energy
                    End If
                    If Mass > CenterLine - Energy Then
                        Mass = CenterLine - Energy
                    End If
                End If
                ControlChartHelpers.ComputeRegressionLine(RowIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _subgroups, _chartParams.axbar(RowIndex), _chartParams.bxbar(RowIndex), _panelForm)
            Next RowIndex
        End Sub
#End Region

    End Class
End Namespace
