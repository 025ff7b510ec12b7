' Builds the summary statistics for an X-bar control chart, reading subgroups either from grid
' columns (InputType 0) or from record rows. Each kept subgroup becomes an entry in _bars, and
' per-segment totals go into shared class arrays. The single procedure first merges the
' calculation and chart row ranges and sizes every per-segment array. It then makes one pass over
' the data, summing values, ranges, standard deviations and squared deviations per segment. A
' second loop over segments turns those sums into centers and sigma estimates held in work and
' table arrays with columns 0 to 3, optionally folding in fixed sigma and mean values. Only after
' that does it call ComputeControlLimits and ComputeCapability; the two early exits set _titleText
' and skip both.
Option Strict Off
Option Explicit On
Namespace Charting

    Partial Friend NotInheritable Class ReportBuilder13

        ''' <summary>
        ''' Fills _bars and every per-segment array, then derives centers and sigma estimates per
        ''' segment. _chartParams must already carry RowStop, CalcRows, InputType and the label
        ''' settings. _passMode 1 writes fixed values and the chosen sigma into column 0, while
        ''' _passMode 2 lists segment boundaries in _labelPrefix. Segments are numbered from 1, and
        ''' per-segment arrays are read from index 1 upward.
        ''' </summary>
        Private Sub CalculateXbarChart()
            '------------------------------------------------------------------------
            '    This procedure gets summary statistics from the raw data.
            '------------------------------------------------------------------------

            Dim rowid As Integer
            ' oldcalcrow, obsno and i are used only by the segment-boundary label pass near the
            ' end.
            Dim oldcalcrow As Integer
            Dim obsno As Integer
            Dim i As Integer

            ' Both ranges are derived from the same RowStop. CalcRows later assigns each subgroup
            ' its segment, while ChartRows only widens the First to Last span below.
            ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
            ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)
            ' First and Last become the union of both ranges, taking the smaller First and the
            ' larger Last. With calc rows 10 to 50 and chart rows 1 to 40, the span is 1 to 50.
            _chartParams.First = _chartParams.CalcRows.First
            _chartParams.Last = _chartParams.CalcRows.Last
            If _chartParams.ChartRows.Last > _chartParams.Last Then _chartParams.Last = _chartParams.ChartRows.Last
            If _chartParams.ChartRows.First < _chartParams.First Then _chartParams.First = _chartParams.ChartRows.First

            ' An empty or single-row span stops here with _titleText taken from label 116, before
            ' any array is sized, so nothing after this point runs.
            If _chartParams.Last <= _chartParams.First Then
                _titleText = _columnLabels(116)
                Exit Sub
            End If

            ' For grid input the subgroup width is fixed, so NumVars is set to SubgroupSize after
            ' ComputeSubgroupSizes and BuildChartRows. The record branch keeps the NumVars already
            ' in _chartParams.
            If _chartParams.InputType = 0 Then
                ComputeSubgroupSizes()
                BuildChartRows()
                _chartParams.NumVars = _chartParams.SubgroupSize
            End If

            ' Every per-segment array gets indexes 0 to _segmentCount, and the two-dimensional
            ' tables get columns 0 to 3. Column 0 holds fixed values and columns 1 to 3 hold the
            ' estimates set further down. ReDim without Preserve also zeroes each accumulator,
            ' which the += steps below rely on.
            _segmentCount = _chartParams.CalcRows.NumSegments
            ReDim _zValues(_segmentCount)
            ReDim _xValues(_segmentCount)
            ReDim _yValues(_segmentCount)
            ReDim _segmentValueCounts(_segmentCount)
            ReDim _rangeSum(_segmentCount)
            ReDim _rangeTable(_segmentCount, 3)
            ReDim _rangeWork(_segmentCount, 3)
            ReDim _matrixC(_segmentCount, 3)
            ReDim _sdSum(_segmentCount)
            ReDim _sdTable(_segmentCount, 3)
            ReDim _sdWork(_segmentCount, 3)
            ReDim _designMatrix(_segmentCount, 3)
            ReDim _sigmaTable(_segmentCount, 3)
            ReDim _residualGrid(_segmentCount, 3)
            ReDim _pooledVariance(_segmentCount)
            ReDim _pooledSumSquares(_segmentCount)
            ReDim _pooledDf(_segmentCount)
            ' _sigmaWork and _centerWork are resized, and so cleared, only when _passMode is 1.
            If _passMode = 1 Then
                ReDim _sigmaWork(_segmentCount, 3)
                ReDim _centerWork(_segmentCount, 3)
            End If
            ReDim _sumSubgroupDf(_segmentCount)
            ReDim _sumVariances(_segmentCount)
            ReDim _centerTable(_segmentCount, 3)
            ReDim _quadMatrix(_segmentCount, 3)
            ReDim _symbolIndices(_segmentCount)
            ReDim _groupSizes(_segmentCount)
            ' _subgroupValues is indexed by value position within a subgroup, not by segment.
            ReDim _subgroupValues(_chartParams.NumVars)
            ReDim _sortKeys(_segmentCount)
            ReDim _sortOrders(_segmentCount)
            ReDim _chartParams.mincount(_segmentCount)
            ReDim _chartParams.XCenter(_segmentCount)
            ReDim _chartParams.XSigma(_segmentCount)
            ReDim _chartParams.arbar(_segmentCount)
            ReDim _chartParams.axbar(_segmentCount)
            ReDim _chartParams.brbar(_segmentCount)
            ReDim _chartParams.bxbar(_segmentCount)
            ReDim _chartParams.rcenter(_segmentCount)
            ReDim _chartParams.rsigma(_segmentCount)
            ReDim _chartParams.Mean(_segmentCount)
            ReDim _chartParams.Sigma(_segmentCount)
            ReDim _chartParams.capcount(_segmentCount)
            ReDim _chartParams.cl3Lower(_segmentCount)
            ReDim _chartParams.cl3upper(_segmentCount)
            ReDim _chartParams.cl4lower(_segmentCount)
            ReDim _chartParams.cl4upper(_segmentCount)
            ReDim _chartParams.PrcntUs(_segmentCount)
            ReDim _chartParams.PrcntLs(_segmentCount)
            ' bin and bincount get columns 0 to 7 per segment, and Freq gets 0 to 10; this
            ' procedure only sizes them.
            ReDim _chartParams.bin(_segmentCount, 7)
            ReDim _chartParams.bincount(_segmentCount, 7)
            ReDim _chartParams.cpk1(_segmentCount)
            ReDim _chartParams.cpk2(_segmentCount)
            ReDim _chartParams.cpk(_segmentCount)
            ReDim _chartParams.CpValues(_segmentCount)
            ReDim _chartParams.ztarget(_segmentCount)
            ReDim _chartParams.zlower(_segmentCount)
            ReDim _chartParams.zupper(_segmentCount)
            ReDim _chartParams.cpLower(_segmentCount)
            ReDim _chartParams.cpUpper(_segmentCount)
            ReDim _chartParams.cpkLower(_segmentCount)
            ReDim _chartParams.cpkUpper(_segmentCount)
            ReDim _chartParams.Freq(_segmentCount, 10)
            ReDim _chartParams.xbarLow(_segmentCount)
            ReDim _chartParams.xbarUp(_segmentCount)
            ReDim _chartParams.sbarLow(_segmentCount)
            ReDim _chartParams.sbarUp(_segmentCount)
            ReDim _chartParams.rbarLow(_segmentCount)
            ReDim _chartParams.rbarUp(_segmentCount)
            ReDim _chartParams.Count(_segmentCount)
            ReDim _pointGroups(_segmentCount)
            ReDim _rowOrder(_segmentCount)
            ReDim _columnOrder(_segmentCount)

            ' _cumulative gets a fixed 1000 slots regardless of data size, and _dropIndex restarts
            ' at 0.
            _dataEnd = 1000
            _dropIndex = 0
            ReDim _cumulative(_dataEnd)

            ' 1.7E+308 and -1.7E+308 act as plus and minus infinity. Each min/max pair starts
            ' inverted, so the first TrackMinMax call sets both ends. _factorF and _factorE are
            ' such a pair for subgroup means. -1.7E+308 is also used below as a marker for no
            ' value.
            _minRange = 1.7E+308
            _maxRange = -1.7E+308
            _factorF = _minRange
            _factorE = _maxRange
            _minSubgroupSd = 1.7E+308
            _maxSubgroupSd = -1.7E+308

            ' mincount starts at the widest possible subgroup, so the first smaller subgroup in a
            ' segment lowers it.
            For _segmentNumber = 1 To _segmentCount
                _chartParams.mincount(_segmentNumber) = _chartParams.NumVars
            Next

            ' MaxCount, the largest subgroup size seen anywhere, decides later whether the data is
            ' treated as subgroups or as individuals.
            _chartParams.MaxCount = 0
            _dataHigh = -1.7E+308
            _dataLow = 1.7E+308

            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _columnLabels(34))

            If _chartParams.InputType = 0 Then

                ' In grid input each row of _gridValues up to _groupCount2 is one candidate
                ' subgroup, and the bar and label arrays are sized to that row count.
                ReDim _pendingValues(_chartParams.SubgroupSize)
                _chartParams.obscount = 0
                ReDim _bars(_groupCount2)
                ReDim _commandNames(_groupCount2)
                ReDim _optionNames(_groupCount2)

                For rowid = 1 To _groupCount2
                    ReDim _flags(_chartParams.SubgroupSize)

                    ' Every 1000 rows the UI gets a tick and a progress note.
                    If (rowid Mod 1000 = 0) Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _statusText & StringTable2.GetText(279486) & rowid)
                    End If
                    ' Below, _flags is read as per-position missing marks, _pendingValues as the
                    ' row's values and _tableIndex as a missing count. _flags is re-created each
                    ' row, so no mark carries over from the previous row.
                    ExportHelpers.CollectMissingFlags(rowid, _chartParams.SubgroupSize, _gridValues, _flags, _pendingValues, _tableIndex)
                    ' When LabelVar is set and _valueItems(_focusIndex) is missing, the count
                    ' drops by one before the drop test below.
                    If _tableIndex <> 0 Then
                        If _chartParams.LabelVar > 0 Then
                            If _valueItems(_focusIndex).IsMissing Then _tableIndex = _tableIndex - 1
                        End If
                    End If

                    ' Rows whose missing count reaches SubgroupSize are dropped and never receive
                    ' an observation number.
                    If _tableIndex >= _chartParams.SubgroupSize Then
                        '  Do Nothing
                    Else

                        _chartParams.obscount = _chartParams.obscount + 1

                        _observationIndex = _chartParams.obscount
                        _bars(_chartParams.obscount).Row = rowid
                        _bars(_chartParams.obscount).Segment = -1
                        ' Each segment whose rFirst is at or before the row overwrites Segment, so
                        ' the last such segment wins. Inside that segment's RLast the value is
                        ' positive, past it negative, and before every segment it stays -1. With
                        ' segments 1 to 10 and 11 to 20, row 15 gets 2 and row 25 gets -2.
                        For _itemIndex = 1 To _chartParams.CalcRows.NumSegments
                            If _chartParams.CalcRows.rFirst(_itemIndex) <= rowid Then
                                If rowid <= _chartParams.CalcRows.RLast(_itemIndex) Then
                                    _bars(_chartParams.obscount).Segment = _itemIndex
                                Else
                                    _bars(_chartParams.obscount).Segment = 0 - _itemIndex
                                End If
                            End If
                        Next

                        ' Only positive segment numbers pass the > 0 tests that guard the
                        ' per-segment sums below.
                        _segmentNumber = _bars(_chartParams.obscount).Segment
                        _bars(_chartParams.obscount).Missing = _tableIndex

                        ' Labels come from the two columns right after the subgroup values. An
                        ' empty label falls back to the row number as text, while an empty point
                        ' label stays empty.
                        If _chartParams.LabelVar > 0 Then
                            _rowMark = CStr(_gridValues(rowid, _chartParams.SubgroupSize + 1))

                            If _rowMark > "" Then
                                _commandNames(_chartParams.obscount) = _rowMark
                            Else
                                _commandNames(_chartParams.obscount) = Format(rowid, "")
                            End If
                        Else
                            _commandNames(_chartParams.obscount) = Format(rowid, "")
                        End If

                        If _chartParams.PointLabelVar > 0 Then
                            _rowMark = CStr(_gridValues(rowid, _chartParams.SubgroupSize + 2))

                            If _rowMark > "" Then
                                _optionNames(_chartParams.obscount) = _rowMark
                            Else
                                _optionNames(_chartParams.obscount) = ""
                            End If
                        Else
                            _optionNames(_chartParams.obscount) = ""
                        End If

                        ' _subgroupMean holds a running sum until the division further down.
                        ' RawData is first widened to NumVars, then present values are packed from
                        ' index 1 and the array is trimmed to the count, so it never has gaps for
                        ' missing values.
                        _columnCount = 0
                        _subgroupMean = 0
                        _subgroupLow = 1.7E+308
                        _subgroupHigh = -1.7E+308
                        ReDim Preserve _bars(_observationIndex).RawData(_chartParams.NumVars)

                        For _itemIndex = 1 To _chartParams.NumVars
                            If Not _flags(_itemIndex) Then
                                _rawValue = CDbl(_pendingValues(_itemIndex))
                                _subgroupValues(_itemIndex) = _rawValue
                                MathHelper.TrackMinMax(_rawValue, _dataLow, _dataHigh)
                                MathHelper.TrackMinMax(_rawValue, _subgroupLow, _subgroupHigh)
                                _subgroupMean = _subgroupMean + _subgroupValues(_itemIndex)
                                _columnCount = _columnCount + 1
                                _bars(_observationIndex).RawData(_columnCount) = _rawValue
                            End If
                        Next

                        _bars(_observationIndex).NumRawData = _columnCount
                        ReDim Preserve _bars(_observationIndex).RawData(_columnCount)
                        ' Range is the high minus the low of the present values, so a single value
                        ' gives 0.
                        _bars(_observationIndex).Range = _subgroupHigh - _subgroupLow

                        ' These sums run before the division below, so _centerTable(seg, 1)
                        ' collects the total of the raw values, not of the means. Dividing later
                        ' by _segmentValueCounts gives a mean weighted by value count: subgroups
                        ' 1, 2, 3 and 10 give 16 / 4 = 4, not the mean of means 6.
                        If _segmentNumber > 0 Then
                            _chartParams.Count(_segmentNumber) += 1
                            _segmentValueCounts(_segmentNumber) += _columnCount
                            _centerTable(_segmentNumber, 1) += _subgroupMean
                            _rangeSum(_segmentNumber) += _bars(_observationIndex).Range
                        End If

                        _bars(_observationIndex).Count = _columnCount
                        ' Only here does _subgroupMean become the mean; the segment sums above
                        ' already used the total.
                        _subgroupMean = _subgroupMean / _columnCount
                        _bars(_observationIndex).xbar = _subgroupMean

                        ' When moving-average or EWMA display is on, the bar's EWMA values and
                        ' limits start at the -1.7E+308 no-value marker.
                        If _chartParams.ShowMA = 1 Then
                            _bars(_observationIndex).Ewmaxbar = -1.7E+308
                            _bars(_observationIndex).ExLimits.Upper = -1.7E+308
                            _bars(_observationIndex).ExLimits.Lower = -1.7E+308
                        End If
                        If _chartParams.ShowEwmaXbar = 1 Then
                            _bars(_observationIndex).Ewmaxbar = -1.7E+308
                            _bars(_observationIndex).ExLimits.Upper = -1.7E+308
                            _bars(_observationIndex).ExLimits.Lower = -1.7E+308
                        End If
                        If _chartParams.ShowEwmaR = 1 Then
                            _bars(_observationIndex).EwmaRbar = -1.7E+308
                            _bars(_observationIndex).ErLimits.Upper = -1.7E+308
                            _bars(_observationIndex).ErLimits.Lower = -1.7E+308
                        End If

                        ' Range and mean extremes cover every kept observation, including those
                        ' outside any segment.
                        MathHelper.TrackMinMax(_bars(_observationIndex).Range, _minRange, _maxRange)
                        MathHelper.TrackMinMax(_bars(_observationIndex).xbar, _factorF, _factorE)

                        ' mincount ignores observations outside a segment, while MaxCount covers
                        ' every observation.
                        If _columnCount > 0 And _segmentNumber > 0 Then
                            If _columnCount < _chartParams.mincount(_segmentNumber) Then _chartParams.mincount(_segmentNumber) = _columnCount
                        End If
                        If _chartParams.MaxCount < _columnCount Then _chartParams.MaxCount = _columnCount
                        If _pointGroups(_segmentNumber) < _columnCount Then _pointGroups(_segmentNumber) = _columnCount

                        ' _groupSizes counts every kept subgroup of the segment, while
                        ' _symbolIndices below counts only those with two or more values.
                        If _segmentNumber > 0 Then _groupSizes(_segmentNumber) = _groupSizes(_segmentNumber) + 1

                        If _columnCount > 1 Then
                            If _segmentNumber > 0 Then _symbolIndices(_segmentNumber) = _symbolIndices(_segmentNumber) + 1
                            _labelCount = 0

                            ' StandardDeviation first accumulates the sum of squared deviations
                            ' and is replaced by the square root further down.
                            _bars(_observationIndex).StandardDeviation = 0.0#

                            For _itemIndex = 1 To _chartParams.NumVars

                                If Not _flags(_itemIndex) Then
                                    ' Sum of squared deviations from the subgroup mean.
                                    ' _labelCount skips the first present value, so _pooledDf gains
                                    ' n-1 per subgroup, its degrees of freedom. For values 2, 4
                                    ' and 6 the mean is 4, the squared deviations total 8, and 2
                                    ' is added to _pooledDf.
                                    _squaredDeviation = _subgroupValues(_itemIndex) - _subgroupMean
                                    _squaredDeviation *= _squaredDeviation
                                    _bars(_observationIndex).SSTotal += _squaredDeviation

                                    If _segmentNumber > 0 Then
                                        _pooledSumSquares(_segmentNumber) += _squaredDeviation
                                    End If
                                    _bars(_observationIndex).StandardDeviation += _squaredDeviation

                                    If _labelCount = 1 Then
                                        _bars(_observationIndex).SsTotalCount += 1
                                        If _segmentNumber > 0 Then _pooledDf(_segmentNumber) += 1.0#
                                    End If

                                    _labelCount = 1
                                End If
                            Next
                            If _bars(_observationIndex).StandardDeviation > 0.0# Then
                                ' Sample standard deviation with divisor n-1. For 2, 4 and 6 this
                                ' is Sqrt(8 / 2) = 2. Subgroups with zero spread skip this block,
                                ' so they add nothing to _sdSum but still count in Count, which
                                ' lowers the average s.
                                _bars(_observationIndex).StandardDeviation = Math.Sqrt(_bars(_observationIndex).StandardDeviation / (_columnCount - 1))

                                ' s squared times (n-1) gives back the subgroup's sum of squares,
                                ' and _sumSubgroupDf gains the matching n-1. Their ratio later gives
                                ' the pooled variance across subgroups.
                                _sumVariances(_segmentNumber) += _bars(_observationIndex).StandardDeviation * _bars(_observationIndex).StandardDeviation * (_columnCount - 1)
                                _sumSubgroupDf(_segmentNumber) += _columnCount - 1
                                ' Only subgroups with positive spread move the sd extremes, so a
                                ' constant subgroup never sets _minSubgroupSd to 0.
                                MathHelper.TrackMinMax(_bars(_observationIndex).StandardDeviation, _minSubgroupSd, _maxSubgroupSd)
                                If _segmentNumber > 0 Then _sdSum(_segmentNumber) += _bars(_observationIndex).StandardDeviation
                            End If
                        Else
                            ' A one-value subgroup whose position 1 is present adds its value to
                            ' count, sum and sum of squares in _xValues, _zValues and _yValues.
                            ' These feed the individuals estimate used when MaxCount is 1.
                            If Not (_flags(1)) Then
                                If _segmentNumber > 0 Then
                                    _xValues(_segmentNumber) += 1.0#
                                    _zValues(_segmentNumber) += _subgroupValues(1)
                                    _yValues(_segmentNumber) += _subgroupValues(1) * _subgroupValues(1)
                                End If
                            End If
                        End If
                    End If
                Next
            Else

                ' In record input each data row is one subgroup whose values sit at the VarNo
                ' positions listed in _valueItems. The bar and label arrays are sized to Last as
                ' an upper bound and trimmed to obscount after the loop.
                ReDim _pendingValues(_dataStart)
                _chartParams.obscount = 0
                ReDim _bars(_chartParams.Last)
                ReDim _commandNames(_chartParams.Last)
                ReDim _optionNames(_chartParams.Last)
                ' Record input reads rows First to Last, keeping only rows that pass TryAdvance
                ' and RowInUse.
                For _dataRow = _chartParams.First To _chartParams.Last
                    If (_dataRow Mod 1000 = 0) Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _dataRow)
                    End If
                    If ConditionChecker.TryAdvance(_dataRow) Then
                        _isRowIncluded = ControlChartHelpers.RowInUse(_dataRow, _chartParams)
                        If _isRowIncluded Then
                            ExportHelpers.ApplyRowValues(_dataRow, _focusIndex, _valueItems, _pendingValues, _tableIndex)
                            If _tableIndex <> 0 Then
                                If _chartParams.LabelVar > 0 Then
                                    If _valueItems(_focusIndex).IsMissing Then _tableIndex = _tableIndex - 1
                                End If
                            End If

                            ' In this branch the drop test compares against NumVars, the number of
                            ' value items, rather than SubgroupSize.
                            If _tableIndex >= _chartParams.NumVars Then
                                '  Do Nothing
                            Else
                                _chartParams.obscount = _chartParams.obscount + 1

                                _observationIndex = _chartParams.obscount
                                _bars(_chartParams.obscount).Row = _dataRow
                                _bars(_chartParams.obscount).Segment = -1
                                For _itemIndex = 1 To _chartParams.CalcRows.NumSegments
                                    If _chartParams.CalcRows.rFirst(_itemIndex) <= _dataRow Then
                                        If _dataRow <= _chartParams.CalcRows.RLast(_itemIndex) Then
                                            _bars(_chartParams.obscount).Segment = _itemIndex
                                        Else
                                            _bars(_chartParams.obscount).Segment = 0 - _itemIndex
                                        End If
                                    End If
                                Next

                                _segmentNumber = _bars(_chartParams.obscount).Segment
                                _bars(_chartParams.obscount).Missing = _tableIndex

                                ' Labels are read from _pendingValues at the LabelVar and
                                ' PointLabelVar positions, with the same fallbacks as in the grid
                                ' branch.
                                If _chartParams.LabelVar > 0 Then
                                    _rowMark = CStr(_pendingValues(_chartParams.LabelVar))

                                    If _rowMark > "" Then
                                        _commandNames(_chartParams.obscount) = _rowMark
                                    Else
                                        _commandNames(_chartParams.obscount) = Format(_dataRow, "")
                                    End If
                                Else
                                    _commandNames(_chartParams.obscount) = Format(_dataRow, "")
                                End If

                                If _chartParams.PointLabelVar > 0 Then
                                    _rowMark = CStr(_pendingValues(_chartParams.PointLabelVar))

                                    If _rowMark > "" Then
                                        _optionNames(_chartParams.obscount) = _rowMark
                                    Else
                                        _optionNames(_chartParams.obscount) = ""
                                    End If
                                Else
                                    _optionNames(_chartParams.obscount) = ""
                                End If

                                _columnCount = 0
                                _subgroupMean = 0
                                _subgroupLow = 1.7E+308
                                _subgroupHigh = -1.7E+308
                                ReDim Preserve _bars(_observationIndex).RawData(_chartParams.NumVars)

                                ' Missing status comes from _valueItems rather than _flags, and
                                ' each value is fetched by its item's VarNo. The statistics that
                                ' follow mirror the grid branch step for step.
                                For _itemIndex = 1 To _chartParams.NumVars
                                    If Not _valueItems(_itemIndex).IsMissing Then
                                        _rawValue = CDbl(_pendingValues(_valueItems(_itemIndex).VarNo))
                                        _subgroupValues(_itemIndex) = _rawValue
                                        MathHelper.TrackMinMax(_rawValue, _dataLow, _dataHigh)
                                        MathHelper.TrackMinMax(_rawValue, _subgroupLow, _subgroupHigh)
                                        _subgroupMean = _subgroupMean + _subgroupValues(_itemIndex)
                                        _columnCount = _columnCount + 1
                                        _bars(_observationIndex).RawData(_columnCount) = _rawValue
                                    End If
                                Next
                                _bars(_observationIndex).NumRawData = _columnCount
                                ReDim Preserve _bars(_observationIndex).RawData(_columnCount)
                                _bars(_observationIndex).Range = _subgroupHigh - _subgroupLow

                                If _segmentNumber > 0 Then
                                    _chartParams.Count(_segmentNumber) += 1
                                    _segmentValueCounts(_segmentNumber) += _columnCount
                                    _centerTable(_segmentNumber, 1) += _subgroupMean
                                    _rangeSum(_segmentNumber) += _bars(_observationIndex).Range
                                End If

                                _bars(_observationIndex).Count = _columnCount
                                _subgroupMean = _subgroupMean / _columnCount
                                _bars(_observationIndex).xbar = _subgroupMean

                                If _chartParams.ShowMA = 1 Then
                                    _bars(_observationIndex).Ewmaxbar = -1.7E+308
                                    _bars(_observationIndex).ExLimits.Upper = -1.7E+308
                                    _bars(_observationIndex).ExLimits.Lower = -1.7E+308
                                End If
                                If _chartParams.ShowEwmaXbar = 1 Then
                                    _bars(_observationIndex).Ewmaxbar = -1.7E+308
                                    _bars(_observationIndex).ExLimits.Upper = -1.7E+308
                                    _bars(_observationIndex).ExLimits.Lower = -1.7E+308
                                End If

                                If _chartParams.ShowEwmaR = 1 Then
                                    _bars(_observationIndex).EwmaRbar = -1.7E+308
                                    _bars(_observationIndex).ErLimits.Upper = -1.7E+308
                                    _bars(_observationIndex).ErLimits.Lower = -1.7E+308
                                End If

                                MathHelper.TrackMinMax(_bars(_observationIndex).Range, _minRange, _maxRange)
                                MathHelper.TrackMinMax(_bars(_observationIndex).xbar, _factorF, _factorE)

                                If _columnCount > 0 And _segmentNumber > 0 Then
                                    If _columnCount < _chartParams.mincount(_segmentNumber) Then _chartParams.mincount(_segmentNumber) = _columnCount
                                End If
                                If _chartParams.MaxCount < _columnCount Then _chartParams.MaxCount = _columnCount
                                If _pointGroups(_segmentNumber) < _columnCount Then _pointGroups(_segmentNumber) = _columnCount

                                If _segmentNumber > 0 Then _groupSizes(_segmentNumber) = _groupSizes(_segmentNumber) + 1

                                If _columnCount > 1 Then

                                    If _segmentNumber > 0 Then _symbolIndices(_segmentNumber) = _symbolIndices(_segmentNumber) + 1
                                    _labelCount = 0

                                    _bars(_observationIndex).StandardDeviation = 0.0#

                                    For _itemIndex = 1 To _chartParams.NumVars

                                        If Not _valueItems(_itemIndex).IsMissing Then
                                            _squaredDeviation = _subgroupValues(_itemIndex) - _subgroupMean
                                            _squaredDeviation *= _squaredDeviation
                                            _bars(_observationIndex).SSTotal += _squaredDeviation

                                            If _segmentNumber > 0 Then
                                                _pooledSumSquares(_segmentNumber) += _squaredDeviation
                                            End If
                                            _bars(_observationIndex).StandardDeviation += _squaredDeviation

                                            If _labelCount = 1 Then
                                                _bars(_observationIndex).SsTotalCount += 1
                                                If _segmentNumber > 0 Then _pooledDf(_segmentNumber) += 1.0#
                                            End If

                                            _labelCount = 1
                                        End If
                                    Next

                                    If _bars(_observationIndex).StandardDeviation > 0.0# Then
                                        _bars(_observationIndex).StandardDeviation = Math.Sqrt(_bars(_observationIndex).StandardDeviation / (_columnCount - 1))

                                        _sumVariances(_segmentNumber) += _bars(_observationIndex).StandardDeviation * _bars(_observationIndex).StandardDeviation * (_columnCount - 1)
                                        _sumSubgroupDf(_segmentNumber) += _columnCount - 1
                                        MathHelper.TrackMinMax(_bars(_observationIndex).StandardDeviation, _minSubgroupSd, _maxSubgroupSd)
                                        If _segmentNumber > 0 Then _sdSum(_segmentNumber) += _bars(_observationIndex).StandardDeviation
                                    End If
                                Else

                                    If Not _valueItems(1).IsMissing Then
                                        If _segmentNumber > 0 Then
                                            _xValues(_segmentNumber) += 1.0#
                                            _zValues(_segmentNumber) += _subgroupValues(1)
                                            _yValues(_segmentNumber) += _subgroupValues(1) * _subgroupValues(1)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            AppHelpers.Tick()
            ' Nothing usable was read when no row survived the missing test or every kept row had
            ' no values. _titleText then takes label 117, and the limit and capability steps are
            ' skipped.
            If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
                _titleText = _columnLabels(117)
                Exit Sub
            End If

            ' _bars is trimmed to the kept observations, so later loops can run from 1 to
            ' obscount.
            ReDim Preserve _bars(_chartParams.obscount)

            ' This loop turns the per-segment sums into centers, ranges and sigma estimates. The
            ' constants depend only on MaxCount, the largest subgroup in the whole data set, so
            ' every segment uses the same ones even when its own subgroups are smaller.
            For _segmentNumber = 1 To _segmentCount

                ' For individuals (MaxCount 1) the constants are taken for n = 2, matching moving
                ' ranges of two consecutive points. AdjustedSigma receives the c4 constant.
                If _chartParams.MaxCount > 1 Then
                    _d2Factor = MathHelper2.GetD2Factor(_chartParams.MaxCount, _coefficients)
                    _d3Factor = MathHelper2.GetD3Factor(_chartParams.MaxCount, ControlFactorTable)
                    AdjustedSigma = MathHelper2.GetC4Factor(_chartParams.MaxCount)
                    _chartParams.FirstMeanConstant = MathHelper2.GetFirstMeanConstant(_chartParams.MaxCount, AdjustedSigma)
                Else
                    _d2Factor = MathHelper2.GetD2Factor(2, _coefficients)
                    _d3Factor = MathHelper2.GetD3Factor(2, ControlFactorTable)
                    AdjustedSigma = MathHelper2.GetC4Factor(2.0#)
                    _chartParams.FirstMeanConstant = MathHelper2.GetFirstMeanConstant(2, AdjustedSigma)
                End If

                ' Pooled variance needs more than one degree of freedom in the segment. In pass
                ' mode 1, column 1 of _sigmaWork gets the pooled sigma. Subgroups 2, 4, 6 and 1, 3
                ' have squares 8 and 2 over 2 and 1 degrees of freedom, giving Sqrt(10 / 3).
                If _pooledDf(_segmentNumber) > 1.0# Then
                    _pooledVariance(_segmentNumber) = _pooledSumSquares(_segmentNumber) / _pooledDf(_segmentNumber)
                    If _passMode = 1 Then
                        _sigmaWork(_segmentNumber, 1) = Math.Sqrt(_sumVariances(_segmentNumber) / _sumSubgroupDf(_segmentNumber))
                    End If
                Else
                    _pooledVariance(_segmentNumber) = 0.0#
                    _sigmaWork(_segmentNumber, 1) = 0.0#
                End If

                ' Individuals path, with RangeChart forced to 0 so display mode 0 picks the R-bar
                ' column. Moving ranges use every observation in order regardless of segment, so
                ' each segment receives the same average. The first observation keeps the marker.
                ' Means 5, 8 and 6 give ranges 3 and 2, averaging 2.5.
                If _chartParams.MaxCount = 1 Then
                    _chartParams.RangeChart = 0
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _columnLabels(133))
                    _movingRangeCount = 0
                    _movingRangeSum = 0.0#
                    _previousMean = -1.7E+308

                    For _observationIndex = 1 To _chartParams.obscount
                        If _observationIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _observationIndex)
                        End If
                        _currentMean = _bars(_observationIndex).xbar

                        ' The marker on either side means no value. A missing mean leaves
                        ' _previousMean unchanged, so the next range bridges the gap.
                        If _previousMean <> -1.7E+308 And _currentMean <> -1.7E+308 Then
                            _movingRangeCount = _movingRangeCount + 1
                            _bars(_observationIndex).Range = Math.Abs(_previousMean - _currentMean)
                            MathHelper.TrackMinMax(_bars(_observationIndex).Range, _minRange, _maxRange)
                            _movingRangeSum = _movingRangeSum + _bars(_observationIndex).Range
                        Else
                            _bars(_observationIndex).Range = -1.7E+308
                        End If
                        If _currentMean <> -1.7E+308 Then _previousMean = _currentMean
                    Next
                    AppHelpers.Tick()
                    If _movingRangeCount > 0 Then
                        _averageMovingRange = _movingRangeSum / _movingRangeCount
                    Else
                        _averageMovingRange = 0.0#
                    End If
                End If

                ' Center columns 1 to 3 all get the value-weighted grand mean. Segments with no
                ' values are left unchanged here.
                If _segmentValueCounts(_segmentNumber) > 0 Then
                    _centerWork(_segmentNumber, 1) = _centerTable(_segmentNumber, 1) / _segmentValueCounts(_segmentNumber)
                    _centerWork(_segmentNumber, 2) = _centerWork(_segmentNumber, 1)
                    _centerWork(_segmentNumber, 3) = _centerWork(_segmentNumber, 1)
                End If

                ' Subgroup path: range columns 1 to 3 get R-bar. Sd columns 2 and 3 get the
                ' average s over all subgroups, including those with zero spread, and column 1
                ' gets the pooled sigma from above.
                If _chartParams.Count(_segmentNumber) > 0 Then
                    If _chartParams.MaxCount > 1 Then
                        _rangeWork(_segmentNumber, 2) = _rangeSum(_segmentNumber) / _chartParams.Count(_segmentNumber)
                        _rangeWork(_segmentNumber, 3) = _rangeWork(_segmentNumber, 2)
                        _rangeWork(_segmentNumber, 1) = _rangeWork(_segmentNumber, 2)
                        _sdWork(_segmentNumber, 3) = _sdSum(_segmentNumber) / _chartParams.Count(_segmentNumber)
                        _sdWork(_segmentNumber, 2) = _sdWork(_segmentNumber, 3)
                        _sdWork(_segmentNumber, 1) = _sigmaWork(_segmentNumber, 1)
                    Else
                        _rangeWork(_segmentNumber, 2) = _averageMovingRange
                        _rangeWork(_segmentNumber, 3) = _averageMovingRange
                        _rangeWork(_segmentNumber, 1) = _averageMovingRange
                        _sdWork(_segmentNumber, 3) = 0.0#
                        _sdWork(_segmentNumber, 2) = 0.0#
                        If _xValues(_segmentNumber) > 1.0# Then
                            _zValues(_segmentNumber) = _zValues(_segmentNumber) / _xValues(_segmentNumber)
                            _sdWork(_segmentNumber, 1) = (_yValues(_segmentNumber) - _zValues(_segmentNumber) * _zValues(_segmentNumber) * _xValues(_segmentNumber)) / (_xValues(_segmentNumber) - 1.0#)

                            If _sdWork(_segmentNumber, 1) < 0.0# Then _sdWork(_segmentNumber, 1) = 0.0#
                            _sdWork(_segmentNumber, 1) = Math.Sqrt(_sdWork(_segmentNumber, 1))
                            _c4Individuals = MathHelper2.GetC4Factor(_xValues(_segmentNumber))
                            _sigmaWork(_segmentNumber, 1) = _sdWork(_segmentNumber, 1) / _c4Individuals
                        End If
                    End If
                End If

                ' _sigmaColumn picks which sigma column feeds the limits. Column 0 is the fixed
                ' sigma, column 1 the pooled or individuals sd, column 2 R-bar / d2, and column 3
                ' s-bar / c4.
                Select Case _displayMode
                    Case 0
                        If _chartParams.RangeChart = 0 Then
                            _sigmaColumn = 2
                        Else
                            _sigmaColumn = 3
                        End If
                    Case 1
                        _sigmaColumn = 1
                    Case 2, 3
                        _sigmaColumn = 0
                End Select

                ' _c4 and _d2 take the c4 and d2 constants for the fixed-sigma and estimate
                ' steps below.
                _c4 = AdjustedSigma
                _chartParams.ThirdMeanConstant = _d3Factor
                _d2 = _d2Factor

                ' Column 0 holds the fixed sigma. It is 0 when none is set, one value for
                ' StageType 0, and otherwise one value per segment; segments past _groupCount
                ' reuse the entry at _groupCount.
                If _passMode = 1 Then
                    If _isCompact = 0 Then
                        _sigmaWork(_segmentNumber, 0) = 0.0#
                    ElseIf _chartParams.StageType = 0 Then
                        _sigmaWork(_segmentNumber, 0) = _chartParams.FixedSigma
                    ElseIf _segmentNumber <= _groupCount Then
                        _sigmaWork(_segmentNumber, 0) = _rightSeries(_segmentNumber)
                    Else
                        _sigmaWork(_segmentNumber, 0) = _rightSeries(_groupCount)
                    End If
                End If

                ' From the fixed sigma, the range center is sigma times d2, so a sigma of 2 with a
                ' d2 of 2.326 gives 4.652. The sd center is sigma itself when _replicateCount is
                ' 1, otherwise sigma times c4.
                _rangeWork(_segmentNumber, 0) = _sigmaWork(_segmentNumber, 0) * _d2

                If _replicateCount = 1 Then
                    _sdWork(_segmentNumber, 0) = _sigmaWork(_segmentNumber, 0)
                Else
                    _sdWork(_segmentNumber, 0) = _sigmaWork(_segmentNumber, 0) * _c4
                End If

                ' The fixed mean in column 0 follows the same rule as the fixed sigma. It is 0
                ' when FixedMeanInt is 0 and fixedxbar for StageType 0. Otherwise each segment
                ' reads its _leftSeries entry, and segments past _levelCount reuse the last one.
                If _passMode = 1 Then
                    If _chartParams.FixedMeanInt = 0 Then
                        _centerWork(_segmentNumber, 0) = 0.0#
                    ElseIf _chartParams.StageType = 0 Then
                        _centerWork(_segmentNumber, 0) = _chartParams.fixedxbar
                    ElseIf _segmentNumber <= _levelCount Then
                        _centerWork(_segmentNumber, 0) = _leftSeries(_segmentNumber)
                    Else
                        _centerWork(_segmentNumber, 0) = _leftSeries(_levelCount)
                    End If
                End If

                AppHelpers.Tick()

                ' Column 0 of every table takes the fixed values. Columns 2 and 3 of _sigmaWork
                ' become R-bar / d2 and s-bar / c4. For individuals, column 2 is the average
                ' moving range over d2 for n = 2, so 2.5 gives about 2.5 / 1.128 = 2.216.
                _sigmaTable(_segmentNumber, 0) = _sigmaWork(_segmentNumber, 0)
                _rangeTable(_segmentNumber, 0) = _rangeWork(_segmentNumber, 0)
                _sdTable(_segmentNumber, 0) = _sdWork(_segmentNumber, 0)
                _centerTable(_segmentNumber, 0) = _centerWork(_segmentNumber, 0)
                _sigmaWork(_segmentNumber, 2) = _rangeWork(_segmentNumber, 2) / _d2
                _sigmaWork(_segmentNumber, 3) = _sdWork(_segmentNumber, 3) / _c4
                ' Column 1 is copied from _sdWork only for subgroups. For individuals it already
                ' holds sd / c4 while _sdWork(seg, 1) holds the uncorrected sd, so copying would
                ' drop the c4 correction.
                If _chartParams.MaxCount > 1 Then _sigmaWork(_segmentNumber, 1) = _sdWork(_segmentNumber, 1)

                ' Work columns 1 to 3 are copied into the tables, which keep the estimates after
                ' pass mode 1 overwrites work column 0 below.
                For _itemIndex = 1 To 3
                    _sigmaTable(_segmentNumber, _itemIndex) = _sigmaWork(_segmentNumber, _itemIndex)
                    _sdTable(_segmentNumber, _itemIndex) = _sdWork(_segmentNumber, _itemIndex)
                    _centerTable(_segmentNumber, _itemIndex) = _centerWork(_segmentNumber, _itemIndex)
                    _rangeTable(_segmentNumber, _itemIndex) = _rangeWork(_segmentNumber, _itemIndex)
                Next
            Next

            ' Pass mode 1 turns work column 0 into the values in use. Sigma comes from the column
            ' picked by _sigmaColumn, and the center is the grand mean unless a fixed mean is set,
            ' in which case it is table column 0. _sigmaColumn comes from the last segment's pass
            ' but depends only on _displayMode and RangeChart.
            If _passMode = 1 Then
                For _segmentNumber = 1 To _segmentCount
                    _sigmaWork(_segmentNumber, 0) = _sigmaTable(_segmentNumber, _sigmaColumn)
                    If _chartParams.FixedMeanInt = 0 Then
                        _centerWork(_segmentNumber, 0) = _centerTable(_segmentNumber, 1)
                    Else
                        _centerWork(_segmentNumber, 0) = _centerTable(_segmentNumber, 0)
                    End If
                Next
            End If

            ' With several segments, pass mode 2 appends to _labelPrefix the index of the last
            ' observation before each change of segment. Segments 1, 1, 1, 2, 2 add 3. oldcalcrow
            ' starts at 1, so a first observation outside segment 1 adds 0.
            If _passMode = 2 Then
                If _segmentCount > 1 Then
                    oldcalcrow = 1
                    For obsno = 1 To _chartParams.obscount
                        If _bars(obsno).Segment <> oldcalcrow Then
                            i = obsno - 1
                            _labelPrefix = _labelPrefix & StringTable2.GetText(50052) & i.ToString & StringTable2.GetText(820160)
                            oldcalcrow = _bars(obsno).Segment
                        End If
                    Next
                Else
                    _labelPrefix = ""
                End If
            End If

            ' Moving-average and EWMA extremes restart from the inverted sentinels before the
            ' limit step.
            _chartParams.MAmin = 1.7E+308
            _chartParams.MAmax = -1.7E+308
            _chartParams.xewmamin = 1.7E+308
            _chartParams.xewmamax = -1.7E+308
            _chartParams.REWMAmin = 1.7E+308
            _chartParams.REWMAmax = -1.7E+308

            _minRows = 1

            _chartParams.ChartType = 1
            _chartParams.ChartType = 0
            ' ComputeControlLimits and ComputeCapability run only past both early exits, once
            ' every segment table and, in pass mode 1, work column 0 are filled. ChartType is 0
            ' when they run.
            ComputeControlLimits()
            ComputeCapability()

        End Sub

    End Class

End Namespace
