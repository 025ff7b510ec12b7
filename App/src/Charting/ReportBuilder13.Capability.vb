' Computes process-capability statistics for each segment of a chart. For each segment, mean and
' sigma come from the center and sigma tables, and wider sigma bands are derived from them. The
' segment's non-missing observations are then scanned to count spec violations, buffer the values
' for normality tests and tally them into seven z-score bins. Raw counts then become percentages
' and bin boundaries. When sigma is positive, z-values, Cpk, Cp, their confidence limits and
' target-adjusted Cpkm and Cpm are derived, with per-segment results stored in the _chartParams
' arrays indexed by segment number.
Option Strict Off
Option Explicit On
Imports System.Math

Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder13

#Region "Module: 5: Part 5"

        ''' <summary>
        ''' Runs once over segments 1 to _segmentCount, and its loop variables are class fields
        ''' rather than locals. It expects _centerTable, _sigmaTable, _bars and the spec settings in
        ''' _chartParams to be filled beforehand.
        ''' </summary>
        Private Sub ComputeCapability()
            Dim isMissing As Boolean
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _columnLabels(135))
            ' Everything per segment is recomputed from scratch in this pass, so results from a
            ' previous call are overwritten rather than accumulated, except the value buffer
            ' below.
            For _segmentNumber = 1 To _segmentCount
                ' Column 0 of _centerTable is used when FixedMeanInt is set, column 1 otherwise;
                ' sigma always comes from the column chosen by _sigmaColumn.
                If _chartParams.FixedMeanInt Then
                    _chartParams.Mean(_segmentNumber) = _centerTable(_segmentNumber, 0)
                Else
                    _chartParams.Mean(_segmentNumber) = _centerTable(_segmentNumber, 1)
                End If
                _chartParams.Sigma(_segmentNumber) = _sigmaTable(_segmentNumber, _sigmaColumn)
                ' These start as raw counts of out-of-spec values and are only turned into
                ' percentages after the observation scan.
                _chartParams.PrcntUs(_segmentNumber) = 0
                _chartParams.PrcntLs(_segmentNumber) = 0
                ' The 3-sigma limits are left untouched when sigma is zero or negative, while the
                ' 4-, 5- and 6-sigma limits below are written regardless and collapse onto the
                ' mean when sigma is 0.
                If _chartParams.Sigma(_segmentNumber) > 0 Then
                    _chartParams.cl3Lower(_segmentNumber) = _chartParams.Mean(_segmentNumber) - 3 * _chartParams.Sigma(_segmentNumber)
                    _chartParams.cl3upper(_segmentNumber) = _chartParams.Mean(_segmentNumber) + 3 * _chartParams.Sigma(_segmentNumber)
                End If
                _chartParams.cl4lower(_segmentNumber) = _chartParams.Mean(_segmentNumber) - 4 * _chartParams.Sigma(_segmentNumber)
                _chartParams.cl4upper(_segmentNumber) = _chartParams.Mean(_segmentNumber) + 4 * _chartParams.Sigma(_segmentNumber)
                _lowerFiveSigma = _chartParams.Mean(_segmentNumber) - 5 * _chartParams.Sigma(_segmentNumber)
                _upperFiveSigma = _chartParams.Mean(_segmentNumber) + 5 * _chartParams.Sigma(_segmentNumber)
                _lowerSixSigma = _chartParams.Mean(_segmentNumber) - 6 * _chartParams.Sigma(_segmentNumber)
                _upperSixSigma = _chartParams.Mean(_segmentNumber) + 6 * _chartParams.Sigma(_segmentNumber)
                ' capcount counts the usable (non-missing) values of this segment and later serves
                ' as the denominator for percentages and the sample size for confidence limits.
                _chartParams.capcount(_segmentNumber) = 0
                For _observationIndex = 1 To _chartParams.obscount
                    ' Every 1000th observation index, whether or not it belongs to this segment,
                    ' triggers a tick and a progress note with the index.
                    If _observationIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, ResourceStrings.GetString(268331) & _observationIndex)
                    End If
                    If _bars(_observationIndex).Segment = _segmentNumber Then
                        ' When runs are in use, a bar with a nonzero Xruns, or failing that Rruns,
                        ' gets a nonzero _sampleSize and is therefore skipped by the test below.
                        If _chartParams.UseRuns = 0 Then
                            _sampleSize = 0
                        Else
                            _sampleSize = _bars(_observationIndex).Xruns
                            If _sampleSize = 0 Then
                                _sampleSize = _bars(_observationIndex).Rruns
                            End If
                        End If
                        ' Only bars with at least one value and no runs marker contribute. For
                        ' InputType 0 the row is read into _pendingValues with per-item missing
                        ' flags, otherwise values are placed by variable number.
                        If _bars(_observationIndex).Count > 0 And _sampleSize = 0 Then
                            If _chartParams.InputType = 0 Then
                                ReDim _flags(_chartParams.SubgroupSize)
                                ExportHelpers.CollectMissingFlags(_bars(_observationIndex).Row, _chartParams.SubgroupSize, _gridValues, _flags, _pendingValues, _tableIndex)
                            Else
                                ExportHelpers.ApplyRowValues(_bars(_observationIndex).Row, _chartParams.NumVars, _valueItems, _pendingValues, _tableIndex)
                            End If
                            ' For InputType 0 each item's missing state comes from _flags.
                            ' Otherwise a value at or below -1.7E+308 is treated as missing.
                            For _itemIndex = 1 To _chartParams.NumVars
                                If _chartParams.InputType = 0 Then
                                    _observedValue = _pendingValues(_itemIndex)
                                    isMissing = _flags(_itemIndex)
                                Else
                                    _observedValue = _pendingValues(_valueItems(_itemIndex).VarNo)
                                    If _observedValue > -1.7E+308 Then
                                        isMissing = False
                                    Else
                                        isMissing = True
                                    End If
                                End If
                                If Not isMissing Then
                                    ' Specs are checked strictly: a value equal to UpperSpec or
                                    ' LowerSpec is not counted as outside.
                                    If ((_chartParams.UpperSpecFlag = -1) AndAlso (_observedValue > _chartParams.UpperSpec)) Then
                                        _chartParams.PrcntUs(_segmentNumber) = _chartParams.PrcntUs(_segmentNumber) + 1
                                    End If
                                    If ((_chartParams.LowerSpecFlag) AndAlso (_observedValue < _chartParams.LowerSpec)) Then
                                        _chartParams.PrcntLs(_segmentNumber) = _chartParams.PrcntLs(_segmentNumber) + 1
                                    End If
                                    ' _cumulative grows in steps of 100 slots whenever _dropIndex
                                    ' passes _dataEnd, so it can hold any number of values without
                                    ' resizing on every append.
                                    _dropIndex += 1
                                    If _dropIndex > _dataEnd Then
                                        _dataEnd += 100
                                        ReDim Preserve _cumulative(_dataEnd)
                                    End If
                                    _cumulative(_dropIndex) = _observedValue
                                    _chartParams.capcount(_segmentNumber) = _chartParams.capcount(_segmentNumber) + 1
                                    ' With no positive sigma every value gets z = 0 and lands in
                                    ' the centre bin.
                                    If _chartParams.Sigma(_segmentNumber) > 0 Then
                                        _medianValue = (_observedValue - _chartParams.Mean(_segmentNumber)) / _chartParams.Sigma(_segmentNumber)
                                    Else
                                        _medianValue = 0
                                    End If
                                    ' Maps z to a bin index in 2..8. Bin 5 covers z from -0.5 up
                                    ' to 0.5, so z = 0 gives Int(550)\100 = 5, z = -1.2 gives
                                    ' 430\100 = 4, and z = 1.7 gives 720\100 = 7.
                                    _cursorIndex = Int(_medianValue * 100 + 550) \ 100
                                    ' Clamping makes bins 2 and 8 open-ended: z = -6 gives -50\100
                                    ' = 0, which is raised to 2.
                                    If (_cursorIndex < 2) Then
                                        _cursorIndex = 2
                                    ElseIf (_cursorIndex > 8) Then
                                        _cursorIndex = 8
                                    End If
                                    _chartParams.Freq(_segmentNumber, _cursorIndex) = _chartParams.Freq(_segmentNumber, _cursorIndex) + 1
                                End If
                            Next
                        End If
                    End If
                Next
                ' The buffered values are sorted before the Shapiro-Wilk computation, which needs
                ' more than two values. The skewness test below needs at least eight.
                If _dropIndex > 2 Then
                    RankUtilities.SortValues2(_dropIndex, _cumulative)
                    ShapiroWilkHelper.ComputeShapiroWilk(_dropIndex, _cumulative, _dampingFactor, _height, _decimalPlaces)
                End If
                If _dropIndex >= 8 Then ShapiroWilkHelper.ComputeSkewnessTest(_dropIndex, _cumulative, 2, MinX, MaxX, _decimalPlaces)
                AppHelpers.Tick()
                If _chartParams.capcount(_segmentNumber) > 0 Then
                    ' The raw out-of-spec counts are saved into _sortOrders and _sortKeys before
                    ' the next lines overwrite PrcntUs and PrcntLs with percentages, so 3 upper
                    ' violations among 60 values become 5.
                    _sortOrders(_segmentNumber) = _chartParams.PrcntUs(_segmentNumber)
                    _sortKeys(_segmentNumber) = _chartParams.PrcntLs(_segmentNumber)
                    _chartParams.PrcntUs(_segmentNumber) = _chartParams.PrcntUs(_segmentNumber) / _chartParams.capcount(_segmentNumber) * 100
                    _chartParams.PrcntLs(_segmentNumber) = _chartParams.PrcntLs(_segmentNumber) / _chartParams.capcount(_segmentNumber) * 100
                    _baselineValue = 0
                    _cursorIndex = 2
                    ' Copies Freq bins 2..8 into bincount and Bin slots 1..7 (_markerSize =
                    ' _cursorIndex - 1) and converts z boundaries to data units via z * sigma +
                    ' mean. _baselineValue ends as the total count across all seven bins.
                    Do
                        _markerSize = _cursorIndex - 1
                        ' The outer bins only get their inner edge at ±2.5 sigma here. Their other
                        ' edge is taken from the neighbouring bin after the loop.
                        If _cursorIndex = 2 Then
                            _factorB = -2.5 * _chartParams.Sigma(_segmentNumber) + _chartParams.Mean(_segmentNumber)
                            _chartParams.Bin(_segmentNumber, _markerSize).Lower = _factorB
                        ElseIf _cursorIndex = 8 Then
                            _factorB = 2.5 * _chartParams.Sigma(_segmentNumber) + _chartParams.Mean(_segmentNumber)
                            _chartParams.Bin(_segmentNumber, _markerSize).Upper = _factorB
                        Else
                            ' Middle bins read their z edges from _sortedValues at positions
                            ' _cursorIndex - 1 and _cursorIndex, so that array must be filled
                            ' before this method runs.
                            _rangeLow = _sortedValues(_cursorIndex - 1)
                            _rangeHigh = _sortedValues(_cursorIndex)
                            _factorB = _rangeLow * _chartParams.Sigma(_segmentNumber) + _chartParams.Mean(_segmentNumber)
                            _factorC = _rangeHigh * _chartParams.Sigma(_segmentNumber) + _chartParams.Mean(_segmentNumber)
                            _chartParams.Bin(_segmentNumber, _markerSize).Lower = _factorB
                            _chartParams.Bin(_segmentNumber, _markerSize).Upper = _factorC
                        End If
                        _baselineValue = _baselineValue + _chartParams.Freq(_segmentNumber, _cursorIndex)
                        _chartParams.bincount(_segmentNumber, _markerSize) = _chartParams.Freq(_segmentNumber, _cursorIndex)
                        _cursorIndex = _cursorIndex + 1
                    Loop Until _cursorIndex > 8
                    ' Joins bin 1 to bin 2 and bin 7 to bin 6, so adjacent bins share a boundary
                    ' with no gap.
                    _chartParams.Bin(_segmentNumber, 1).Upper = _chartParams.Bin(_segmentNumber, 2).Lower
                    _chartParams.Bin(_segmentNumber, 7).Lower = _chartParams.Bin(_segmentNumber, 6).Upper
                End If
                AppHelpers.Tick()
                ' All z-values and indices below divide by sigma, so they are skipped entirely
                ' when sigma is not positive and keep whatever values they held before.
                If _chartParams.Sigma(_segmentNumber) > 0 Then
                    ' zlower is negative when the mean is above LowerSpec, so Cpk1 = -zlower / 3
                    ' equals (mean - LowerSpec) / (3 * sigma) and is positive for a centred
                    ' process.
                    If _chartParams.LowerSpecFlag Then _chartParams.zlower(_segmentNumber) = (_chartParams.LowerSpec - _chartParams.Mean(_segmentNumber)) / _chartParams.Sigma(_segmentNumber)
                    If _chartParams.LowerSpecFlag Then _chartParams.Cpk1(_segmentNumber) = -_chartParams.zlower(_segmentNumber) / 3
                    If _chartParams.UpperSpecFlag Then _chartParams.zupper(_segmentNumber) = (_chartParams.UpperSpec - _chartParams.Mean(_segmentNumber)) / _chartParams.Sigma(_segmentNumber)
                    If _chartParams.UpperSpecFlag Then _chartParams.Cpk2(_segmentNumber) = _chartParams.zupper(_segmentNumber) / 3
                    If _chartParams.TargetFlag Then _chartParams.ztarget(_segmentNumber) = (_chartParams.Target - _chartParams.Mean(_segmentNumber)) / _chartParams.Sigma(_segmentNumber)
                    ' The flags are compared with -1, the value of True. With both specs present
                    ' Cpk is the smaller one-sided index, otherwise it is the one that exists.
                    If (_chartParams.LowerSpecFlag = -1 Or _chartParams.UpperSpecFlag = -1) Then
                        If _chartParams.LowerSpecFlag = -1 Then
                            If _chartParams.UpperSpecFlag = -1 Then
                                If _chartParams.Cpk1(_segmentNumber) < _chartParams.Cpk2(_segmentNumber) Then
                                    _chartParams.Cpk(_segmentNumber) = _chartParams.Cpk1(_segmentNumber)
                                Else
                                    _chartParams.Cpk(_segmentNumber) = _chartParams.Cpk2(_segmentNumber)
                                End If
                            Else
                                _chartParams.Cpk(_segmentNumber) = _chartParams.Cpk1(_segmentNumber)
                            End If
                        Else
                            _chartParams.Cpk(_segmentNumber) = _chartParams.Cpk2(_segmentNumber)
                        End If
                        ' With df = n - 1, the variance estimate is Cpk^2 / (2(df - 2)) * (1 +
                        ' 6/df) + df / (9(df - 2)) / n. For Cpk = 1 and n = 51 this is about
                        ' 0.01394, whose root is about 0.118. Scaled by a normal quantile of
                        ' magnitude 1.96, that is a margin near 0.23.
                        If _chartParams.capcount(_segmentNumber) > 1 Then
                            _cpDf = _chartParams.capcount(_segmentNumber) - 1
                            _cpkMargin = (_chartParams.Cpk(_segmentNumber) * _chartParams.Cpk(_segmentNumber) / (2 * (_cpDf - 2))) * (1 + 6 / _cpDf)
                            _cpkMargin = _cpkMargin + _cpDf / (9 * (_cpDf - 2)) / _chartParams.capcount(_segmentNumber)
                            ' cpkLower adds the signed margin and cpkUpper subtracts it, so which
                            ' of the two is lower depends on the sign InverseNormal returns for
                            ' _alpha / 2. Abs keeps the square root real.
                            _normalQuantile = MathHelper2.InverseNormal(_alpha / 2)
                            _cpkMargin = _normalQuantile * Sqrt(Abs(_cpkMargin))
                            _chartParams.cpkLower(_segmentNumber) = _chartParams.Cpk(_segmentNumber) + _cpkMargin
                            _chartParams.cpkUpper(_segmentNumber) = _chartParams.Cpk(_segmentNumber) - _cpkMargin
                        End If
                        ' Cpkm divides Cpk by Sqrt(1 + ((mean - target) / sigma)^2). With mean 10,
                        ' target 10.5 and sigma 0.5 the ratio is -1, so Cpkm = Cpk / Sqrt(2). The
                        ' result goes to the single field _cpkm, which each segment overwrites.
                        If _chartParams.TargetFlag = -1 Then
                            _cpkm = _chartParams.Cpk(_segmentNumber) / Sqrt(1 + ((_chartParams.Mean(_segmentNumber) - _chartParams.Target) / _chartParams.Sigma(_segmentNumber)) ^ 2)
                        End If
                    End If
                    ' Cp needs both specs: (zupper - zlower) / 6 equals (UpperSpec - LowerSpec) /
                    ' (6 * sigma). For specs 7 and 13 with sigma 1 that gives 6 / 6 = 1.
                    If (_chartParams.LowerSpecFlag = -1 And _chartParams.UpperSpecFlag = -1) Then
                        _chartParams.CpValues(_segmentNumber) = (_chartParams.zupper(_segmentNumber) - _chartParams.zlower(_segmentNumber)) / 6
                        If _chartParams.capcount(_segmentNumber) > 1 Then
                            _cpDf = _chartParams.capcount(_segmentNumber) - 1
                            ' Cp limits scale Cp by Sqrt(chi-square quantile / nu), using
                            ' _alpha split evenly between the two tails.
                            _chiSquareLow = MathHelper2.InverseChiSquare(_alpha / 2, _chartParams.capcount(_segmentNumber) - 1)
                            _chiSquareHigh = MathHelper2.InverseChiSquare(1 - _alpha / 2, _chartParams.capcount(_segmentNumber) - 1)
                            ' Both limits scale the same Cp, so their order follows the order of
                            ' the two chi-square quantiles.
                            _chartParams.cpLower(_segmentNumber) = _chartParams.CpValues(_segmentNumber) * Sqrt(Abs(_chiSquareLow / _cpDf))
                            _chartParams.cpUpper(_segmentNumber) = _chartParams.CpValues(_segmentNumber) * Sqrt(Abs(_chiSquareHigh / _cpDf))
                        End If
                        ' Cpm applies the same off-target penalty as Cpkm but to Cp. It is also
                        ' kept in one field, so after the loop it holds the last segment's value.
                        If _chartParams.TargetFlag = -1 Then
                            _cpm = _chartParams.CpValues(_segmentNumber) / Sqrt(1 + ((_chartParams.Mean(_segmentNumber) - _chartParams.Target) / _chartParams.Sigma(_segmentNumber)) ^ 2)
                        End If
                    End If
                End If
                ' Each segment ends with a tick, after its capability figures are complete.
                AppHelpers.Tick()
            Next
        End Sub

#End Region

    End Class
End Namespace
