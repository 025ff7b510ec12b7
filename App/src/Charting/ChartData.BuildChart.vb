' Turns raw observations into control-chart statistics, one subgroup per data row, grouped into
' calculation segments, in a single method of the partial ChartData class. It fixes the row span,
' then reads each row either from the prepared cell matrix (InputType 0) or from the live rows
' First to Last. It fills the Xbartype records in _subgroups and adds per-segment sums into arrays
' indexed by segment number. From those sums it derives grand means, average ranges, average and
' pooled standard deviations, and their sigma estimates in four columns. It then sets
' _parameters.ChartType and calls the limit and run-count routines, which read the state built
' here.
Namespace Charting
Partial Friend NotInheritable Class ChartData

    ''' <summary>
    ''' Sets up all per-segment and per-subgroup state from scratch on each call. On failure it sets
    ''' _errorMessage and returns early, leaving later arrays unset. Columns 1 to NumSegments of
    ''' each per-segment array are filled. In the 2-D arrays, column 0 holds the standard or fixed
    ''' value and columns 1-3 hold estimates from the data.
    ''' </summary>
    Private Sub BuildChart()

        ' Both row ranges are resolved from the same RowStop before their bounds are merged below.
        ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.CalcRows)
        ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.ChartRows)
        ' First and Last become the union of both ranges, so reading covers every row either range
        ' needs. For example, CalcRows 10..50 and ChartRows 1..40 give 1..50.
        _parameters.First = _parameters.CalcRows.First
        _parameters.Last = _parameters.CalcRows.Last
        If _parameters.ChartRows.Last > _parameters.Last Then
            _parameters.Last = _parameters.ChartRows.Last
        End If
        If _parameters.ChartRows.First < _parameters.First Then
            _parameters.First = _parameters.ChartRows.First
        End If
        ' A span of a single row (Last equal to First) is rejected too, with message 116.
        If _parameters.Last <= _parameters.First Then
            _errorMessage = _messages(116)
            Exit Sub
        End If
        ' In matrix mode the subgroup matrix must be built first, and NumVars is then taken from
        ' the subgroup size. This must happen before _binEdges is sized from NumVars below.
        If _parameters.InputType = 0 Then
            ComputeSubgroupSizes()
            BuildSubgroupMatrix()
            _parameters.NumVars = _parameters.SubgroupSize
        End If
        ' One slot per calculation segment. Index 0 of the 1-D per-segment arrays is never written
        ' by the accumulation below.
        _focusIndex = _parameters.CalcRows.NumSegments
        _zValues = New Double(_focusIndex) {}
        _xValues = New Double(_focusIndex) {}
        _yValues = New Double(_focusIndex) {}
        _countsPerGroup = New Integer(_focusIndex) {}
        _columnWidths = New Double(_focusIndex) {}
        _controlLimits = New Double(_focusIndex, 3) {}
        _matrixB = New Double(_focusIndex, 3) {}
        _matrixC = New Double(_focusIndex, 3) {}
        _stdDevs = New Double(_focusIndex) {}
        _altCenterMatrix = New Double(_focusIndex, 3) {}
        _correlationMatrix = New Double(_focusIndex, 3) {}
        _residualMatrix = New Double(_focusIndex, 3) {}
        _crossTabulation = New Double(_focusIndex, 3) {}
        _jacobianMatrix = New Double(_focusIndex, 3) {}
        _knotPoints = New Double(_focusIndex) {}
        _lowerBounds = New Double(_focusIndex) {}
        _upperBounds = New Double(_focusIndex) {}
        ' _residualTable and _coefficientMatrix exist only when _chartType2 is 1.
        If _chartType2 = 1 Then
            _residualTable = New Double(_focusIndex, 3) {}
            _coefficientMatrix = New Double(_focusIndex, 3) {}
        End If
        _endValues = New Double(_focusIndex) {}
        _startValues = New Double(_focusIndex) {}
        _centerMatrix = New Double(_focusIndex, 3) {}
        _transformMatrix = New Double(_focusIndex, 3) {}
        _markerIndices = New Integer(_focusIndex) {}
        _groupOrder = New Integer(_focusIndex) {}
        ' _binEdges holds the current subgroup's values by data column, so it is sized by NumVars,
        ' not by segment.
        _binEdges = New Double(_parameters.NumVars) {}
        _parameters.mincount = New Integer(_focusIndex) {}
        _parameters.XCenter = New Double(_focusIndex) {}
        _parameters.XSigma = New Double(_focusIndex) {}
        _parameters.arbar = New Double(_focusIndex) {}
        _parameters.axbar = New Double(_focusIndex) {}
        _parameters.brbar = New Double(_focusIndex) {}
        _parameters.bxbar = New Double(_focusIndex) {}
        _parameters.rcenter = New Double(_focusIndex) {}
        _parameters.rsigma = New Double(_focusIndex) {}
        _parameters.Mean = New Double(_focusIndex) {}
        _parameters.Sigma = New Double(_focusIndex) {}
        _parameters.capcount = New Double(_focusIndex) {}
        _parameters.cl3Lower = New Double(_focusIndex) {}
        _parameters.cl3upper = New Double(_focusIndex) {}
        _parameters.cl4lower = New Double(_focusIndex) {}
        _parameters.cl4upper = New Double(_focusIndex) {}
        _parameters.PrcntUs = New Object(_focusIndex) {}
        _parameters.PrcntLs = New Object(_focusIndex) {}
        _parameters.bin = New ChartDataModule.LimitsType(_focusIndex, 7) {}
        _parameters.bincount = New Double(_focusIndex, 7) {}
        _parameters.cpk1 = New Object(_focusIndex) {}
        _parameters.cpk2 = New Object(_focusIndex) {}
        _parameters.cpk = New Object(_focusIndex) {}
        _parameters.CpValues = New Object(_focusIndex) {}
        _parameters.ztarget = New Object(_focusIndex) {}
        _parameters.zlower = New Object(_focusIndex) {}
        _parameters.zupper = New Object(_focusIndex) {}
        _parameters.cpLower = New Object(_focusIndex) {}
        _parameters.cpUpper = New Object(_focusIndex) {}
        _parameters.cpkLower = New Object(_focusIndex) {}
        _parameters.cpkUpper = New Object(_focusIndex) {}
        _parameters.Freq = New Integer(_focusIndex, 10) {}
        _parameters.xbarLow = New Double(_focusIndex) {}
        _parameters.xbarUp = New Double(_focusIndex) {}
        _parameters.sbarLow = New Double(_focusIndex) {}
        _parameters.sbarUp = New Double(_focusIndex) {}
        _parameters.rbarLow = New Double(_focusIndex) {}
        _parameters.rbarUp = New Double(_focusIndex) {}
        _parameters.Count = New Integer(_focusIndex) {}
        _stepIndices = New Integer(_focusIndex) {}
        _caseIndices = New Integer(_focusIndex) {}
        _rankIndices = New Integer(_focusIndex) {}
        ' _sampleWeights gets 1001 slots, from _minCount set just above it.
        _minCount = 1000
        _lineStyle = 0
        _sampleWeights = New Double(_minCount) {}
        ' Plot extremes start at the opposite ends of the double range, so the first real value
        ' replaces each of them.
        _rangePlotMin = 1.7E+308
        _rangePlotMax = -1.7E+308
        _meanPlotMin = _rangePlotMin
        _meanPlotMax = _rangePlotMax
        _sdMin = 1.7E+308
        _sdMax = -1.7E+308
        ' These locals are used only when building the segment-break note near the end.
        Dim currentSegment, obsIndex, lastRow, rowIndex As Integer
        For _chartIndex2 = 1 To _focusIndex
            ' Each segment's minimum subgroup size starts at the largest possible size, NumVars.
            ' Any smaller subgroup lowers it.
            _parameters.mincount(_chartIndex2) = _parameters.NumVars
        Next
        _parameters.MaxCount = 0
        ' _valueMin tracks the smallest and _valueMax the largest individual value. Each
        ' starts at the opposite extreme so the first value replaces it.
        _valueMax = -1.7E+308
        _valueMin = 1.7E+308
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(34))
        If _parameters.InputType = 0 Then
            ' Matrix mode: one candidate subgroup per matrix row, up to _maxSubgroupCount.
            ' obscount counts kept rows, so it can never exceed the array size.
            _rawValues = New Object(_parameters.SubgroupSize) {}
            _parameters.obscount = 0
            _subgroups = New ChartDataModule.Xbartype(_maxSubgroupCount) {}
            _pointCodes = New String(_maxSubgroupCount) {}
            _axisNames = New String(_maxSubgroupCount) {}
            For rowIndex = 1 To _maxSubgroupCount
                ' Flags are reallocated per row, so no missing mark carries over from the previous
                ' row.
                _flags = New Boolean(_parameters.SubgroupSize) {}
                ' Every 1000 rows it yields through Tick and writes a progress note.
                If rowIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(874208) & rowIndex)
                End If
                ' Fills _flags (missing per column), _rawValues and _maxCount for this row of
                ' _cellValues.
                ExportHelpers.CollectMissingFlags(rowIndex, _parameters.SubgroupSize, _cellValues, _flags, _rawValues, _maxCount)
                ' A missing label entry lowers _maxCount by one. The row is then kept only while
                ' _maxCount stays below the subgroup size.
                If _maxCount <> 0 AndAlso _parameters.LabelVar > 0 AndAlso _valueEntries(_labelIndex).IsMissing Then
                    _maxCount -= 1
                End If
                If _maxCount < _parameters.SubgroupSize Then
                    _parameters.obscount += 1
                    _pointIndex = _parameters.obscount
                    ' Segment defaults to -1 for rows before every segment. The ascending loop
                    ' lets the last segment whose start is at or before the row win. It gives +k
                    ' when the row lies inside segment k and -k when it lies past that segment's
                    ' end. Example: segments 1..10 and 11..20 give row 15 → 2 and row 25 → -2.
                    _subgroups(_parameters.obscount).Row = rowIndex
                    _subgroups(_parameters.obscount).Segment = -1
                    For _columnCount = 1 To _parameters.CalcRows.NumSegments
                        If _parameters.CalcRows.rFirst(_columnCount) <= rowIndex Then
                            If rowIndex <= _parameters.CalcRows.RLast(_columnCount) Then
                                _subgroups(_parameters.obscount).Segment = _columnCount
                            Else
                                _subgroups(_parameters.obscount).Segment = -_columnCount
                            End If
                        End If
                    Next
                    ' Only a positive segment adds to the per-segment sums. Rows past a segment's
                    ' end are plotted but not used in its statistics.
                    _chartIndex2 = _subgroups(_parameters.obscount).Segment
                    _subgroups(_parameters.obscount).Missing = _maxCount
                    ' The label comes from the column just after the data columns. An empty label
                    ' falls back to the row number as text.
                    If _parameters.LabelVar > 0 Then
                        _rangeLabel = CStr(_cellValues(rowIndex, _parameters.SubgroupSize + 1))
                        If _rangeLabel > "" Then
                            _pointCodes(_parameters.obscount) = _rangeLabel
                        Else
                            _pointCodes(_parameters.obscount) = Format(rowIndex, "")
                        End If
                    Else
                        _pointCodes(_parameters.obscount) = Format(rowIndex, "")
                    End If
                    ' The point-label column sits two past the data columns. When absent or empty,
                    ' the axis name is left blank.
                    If _parameters.PointLabelVar > 0 Then
                        _rangeLabel = CStr(_cellValues(rowIndex, _parameters.SubgroupSize + 2))
                        If _rangeLabel > "" Then
                            _axisNames(_parameters.obscount) = _rangeLabel
                        Else
                            _axisNames(_parameters.obscount) = ""
                        End If
                    Else
                        _axisNames(_parameters.obscount) = ""
                    End If
                    ' Per-subgroup scratch: _lastIndex counts the present values, and _maxValue
                    ' first holds their sum, then their mean.
                    _lastIndex = 0
                    _maxValue = 0.0R
                    _subgroupMin = 1.7E+308
                    _subgroupMax = -1.7E+308
                    With _subgroups(_pointIndex)
                        ' RawData is grown to NumVars so every present value fits. Below it is
                        ' trimmed to the count, leaving RawData(1..n) packed with present values
                        ' in column order.
                        ReDim Preserve .RawData(_parameters.NumVars)
                    End With
                    For _columnCount = 1 To _parameters.NumVars
                        ' Missing columns are skipped, so positions in RawData need not match
                        ' column numbers.
                        If Not _flags(_columnCount) Then
                            _cellValue = CDbl(_rawValues(_columnCount))
                            _binEdges(_columnCount) = _cellValue
                            MathHelper.UpdateMinMax(_cellValue, _valueMin, _valueMax)
                            MathHelper.UpdateMinMax(_cellValue, _subgroupMin, _subgroupMax)
                            _maxValue += _binEdges(_columnCount)
                            _lastIndex += 1
                            _subgroups(_pointIndex).RawData(_lastIndex) = _cellValue
                        End If
                    Next
                    _subgroups(_pointIndex).NumRawData = _lastIndex

                    With _subgroups(_pointIndex)
                        ReDim Preserve .RawData(_lastIndex)
                    End With
                    ' Range is the spread of the present values. A subgroup with one value gets
                    ' range 0 here.
                    _subgroups(_pointIndex).Range = _subgroupMax - _subgroupMin
                    ' Per-segment sums are added before the sum is turned into a mean.
                    ' _centerMatrix column 1 holds the running value total until the final loop
                    ' overwrites it with the grand mean.
                    If _chartIndex2 > 0 Then
                        _parameters.Count(_chartIndex2) += 1
                        _countsPerGroup(_chartIndex2) += _lastIndex
                        _centerMatrix(_chartIndex2, 1) += _maxValue
                        _columnWidths(_chartIndex2) += _subgroups(_pointIndex).Range
                    End If
                    _subgroups(_pointIndex).Count = _lastIndex
                    ' From here _maxValue is the subgroup mean, which the deviation loop below
                    ' depends on.
                    _maxValue /= _lastIndex
                    _subgroups(_pointIndex).xbar = _maxValue
                    ' Moving-average and EWMA fields are reset to the lowest-double sentinel,
                    ' meaning no value yet for this subgroup.
                    If _parameters.ShowMA = 1 Then
                        _subgroups(_pointIndex).Ewmaxbar = -1.7E+308
                        _subgroups(_pointIndex).ExLimits.Upper = -1.7E+308
                        _subgroups(_pointIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _parameters.ShowEwmaXbar = 1 Then
                        _subgroups(_pointIndex).Ewmaxbar = -1.7E+308
                        _subgroups(_pointIndex).ExLimits.Upper = -1.7E+308
                        _subgroups(_pointIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _parameters.ShowEwmaR = 1 Then
                        _subgroups(_pointIndex).EwmaRbar = -1.7E+308
                        _subgroups(_pointIndex).ErLimits.Upper = -1.7E+308
                        _subgroups(_pointIndex).ErLimits.Lower = -1.7E+308
                    End If
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).Range, _rangePlotMin, _rangePlotMax)
                    MathHelper.UpdateMinMax(_subgroups(_pointIndex).xbar, _meanPlotMin, _meanPlotMax)
                    ' mincount and _stepIndices track the smallest and largest subgroup size per
                    ' segment. MaxCount tracks the largest size overall, which later picks the
                    ' constants.
                    If _lastIndex > 0 And _chartIndex2 > 0 Then
                        If _lastIndex < _parameters.mincount(_chartIndex2) Then
                            _parameters.mincount(_chartIndex2) = _lastIndex
                        End If
                    End If
                    If _lastIndex > _parameters.MaxCount Then
                        _parameters.MaxCount = _lastIndex
                    End If
                    If _chartIndex2 > 0 Then
                        If _lastIndex > _stepIndices(_chartIndex2) Then
                            _stepIndices(_chartIndex2) = _lastIndex
                        End If
                        ' _groupOrder counts subgroups per segment, in step with Count above.
                        _groupOrder(_chartIndex2) += 1
                    End If
                    ' With two or more values, squared deviations from the subgroup mean are
                    ' summed into SSTotal, the per-segment _lowerBounds and StandardDeviation.
                    If _lastIndex > 1 Then
                        If _chartIndex2 > 0 Then
                            _markerIndices(_chartIndex2) += 1
                        End If
                        ' _rowCount marks the first value seen, so SsTotalCount and _upperBounds
                        ' gain one per value after the first, which is n-1. Example: 4 present
                        ' values add 3.
                        _rowCount = 0
                        With _subgroups(_pointIndex)
                            .StandardDeviation = 0.0R
                            For _columnCount = 1 To _parameters.NumVars
                                If Not _flags(_columnCount) Then
                                    _yMaxValue = _binEdges(_columnCount) - _maxValue
                                    _yMaxValue *= _yMaxValue
                                    .SSTotal += _yMaxValue
                                    If _chartIndex2 > 0 Then
                                        _lowerBounds(_chartIndex2) += _yMaxValue
                                    End If
                                    .StandardDeviation += _yMaxValue
                                    If _rowCount = 1 Then
                                        .SsTotalCount += 1
                                        If _chartIndex2 > 0 Then
                                            _upperBounds(_chartIndex2) += 1.0R
                                        End If
                                    End If
                                    _rowCount = 1
                                End If
                            Next
                            ' Subgroups whose values are all equal keep standard deviation 0 and
                            ' add nothing to _startValues, _endValues or _stdDevs. They still
                            ' count in _lowerBounds and _upperBounds.
                            If .StandardDeviation > 0.0R Then
                                .StandardDeviation = System.Math.Sqrt(.StandardDeviation / (_lastIndex - 1))
                                If _chartIndex2 > 0 Then
                                    ' SD squared times (n-1) gives back the subgroup's sum of
                                    ' squares. _endValues gathers the matching degrees of freedom
                                    ' for the pooled estimate.
                                    _startValues(_chartIndex2) += .StandardDeviation * .StandardDeviation * (_lastIndex - 1)
                                    _endValues(_chartIndex2) += _lastIndex - 1
                                    _stdDevs(_chartIndex2) += .StandardDeviation
                                End If
                                MathHelper.UpdateMinMax(.StandardDeviation, _sdMin, _sdMax)
                            End If
                        End With
                    Else
                        ' A one-value subgroup adds to the individuals sums (count, sum, sum of
                        ' squares) only when that value is in column 1.
                        If Not _flags(1) Then
                            If _chartIndex2 > 0 Then
                                _xValues(_chartIndex2) += 1.0R
                                _zValues(_chartIndex2) += _binEdges(1)
                                _yValues(_chartIndex2) += _binEdges(1) * _binEdges(1)
                            End If
                        End If
                    End If
                End If

            Next rowIndex
        Else
            ' Row mode walks the live rows First..Last, sizing the subgroup arrays by Last.
            _rawValues = New Object(_binCount) {}
            _parameters.obscount = 0
            _subgroups = New ChartDataModule.Xbartype(_parameters.Last) {}
            _pointCodes = New String(_parameters.Last) {}
            _axisNames = New String(_parameters.Last) {}
            For _rowCursor = _parameters.First To _parameters.Last
                If _rowCursor Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _rowCursor)
                End If
                ' A row is processed only if TryAdvance accepts it and RowInUse reports it as
                ' used.
                If ConditionChecker.TryAdvance(_rowCursor) Then
                    _isCalculated = ControlChartHelpers.RowInUse(_rowCursor, _parameters)
                    If _isCalculated Then
                        ' Fills _valueEntries (per-column missing flag and source variable
                        ' number), _rawValues and _maxCount for the current row.
                        ExportHelpers.ApplyRowValues(_rowCursor, _labelIndex, _valueEntries, _rawValues, _maxCount)
                        ' Missing label and point-label entries each lower _maxCount. The row is
                        ' then kept only while _maxCount stays below NumVars.
                        If _maxCount <> 0 Then
                            If _parameters.LabelVar > 0 AndAlso _valueEntries(_pageNumber).IsMissing Then
                                _maxCount -= 1
                            End If
                            If _parameters.PointLabelVar > 0 AndAlso _valueEntries(_lineNumber).IsMissing Then
                                _maxCount -= 1
                            End If
                        End If
                        If _maxCount < _parameters.NumVars Then
                            _parameters.obscount += 1
                            _pointIndex = _parameters.obscount
                            _subgroups(_parameters.obscount).Row = _rowCursor
                            _subgroups(_parameters.obscount).Segment = -1
                            For _columnCount = 1 To _parameters.CalcRows.NumSegments
                                If _parameters.CalcRows.rFirst(_columnCount) <= _rowCursor Then
                                    If _rowCursor <= _parameters.CalcRows.RLast(_columnCount) Then
                                        _subgroups(_parameters.obscount).Segment = _columnCount
                                    Else
                                        _subgroups(_parameters.obscount).Segment = -_columnCount
                                    End If
                                End If
                            Next
                            _chartIndex2 = _subgroups(_parameters.obscount).Segment
                            _subgroups(_parameters.obscount).Missing = _maxCount
                            If _parameters.LabelVar > 0 Then
                                ' Labels are read directly from the row's values at the label
                                ' variable numbers. An empty label falls back to the row number or
                                ' a blank.
                                _rangeLabel = CStr(_rawValues(_parameters.LabelVar))
                                If _rangeLabel > "" Then
                                    _pointCodes(_parameters.obscount) = _rangeLabel
                                Else
                                    _pointCodes(_parameters.obscount) = Format(_rowCursor, "")
                                End If
                            Else
                                _pointCodes(_parameters.obscount) = Format(_rowCursor, "")
                            End If
                            If _parameters.PointLabelVar > 0 Then
                                _rangeLabel = CStr(_rawValues(_parameters.PointLabelVar))
                                If _rangeLabel > "" Then
                                    _axisNames(_parameters.obscount) = _rangeLabel
                                Else
                                    _axisNames(_parameters.obscount) = ""
                                End If
                            Else
                                _axisNames(_parameters.obscount) = ""
                            End If
                            _lastIndex = 0
                            _maxValue = 0.0R
                            _subgroupMin = 1.7E+308
                            _subgroupMax = -1.7E+308
                            With _subgroups(_pointIndex)
                                ReDim Preserve .RawData(_parameters.NumVars)
                            End With
                            ' Values are looked up through VarNo, so data column order follows
                            ' _valueEntries, not raw variable order.
                            For _columnCount = 1 To _parameters.NumVars
                                If Not _valueEntries(_columnCount).IsMissing Then
                                    _cellValue = CDbl(_rawValues(_valueEntries(_columnCount).VarNo))
                                    _binEdges(_columnCount) = _cellValue
                                    MathHelper.UpdateMinMax(_cellValue, _valueMin, _valueMax)
                                    MathHelper.UpdateMinMax(_cellValue, _subgroupMin, _subgroupMax)
                                    _maxValue += _binEdges(_columnCount)
                                    _lastIndex += 1
                                    _subgroups(_pointIndex).RawData(_lastIndex) = _cellValue
                                End If
                            Next
                            _subgroups(_pointIndex).NumRawData = _lastIndex

                            With _subgroups(_pointIndex)
                                ReDim Preserve .RawData(_lastIndex)
                            End With
                            _subgroups(_pointIndex).Range = _subgroupMax - _subgroupMin
                            If _chartIndex2 > 0 Then
                                _parameters.Count(_chartIndex2) += 1
                                _countsPerGroup(_chartIndex2) += _lastIndex
                                _centerMatrix(_chartIndex2, 1) += _maxValue
                                _columnWidths(_chartIndex2) += _subgroups(_pointIndex).Range
                            End If
                            _subgroups(_pointIndex).Count = _lastIndex
                            _maxValue /= _lastIndex
                            _subgroups(_pointIndex).xbar = _maxValue

                            If _parameters.ShowMA = 1 Then
                                _subgroups(_pointIndex).Ewmaxbar = -1.7E+308
                                _subgroups(_pointIndex).ExLimits.Upper = -1.7E+308
                                _subgroups(_pointIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _parameters.ShowEwmaXbar = 1 Then
                                _subgroups(_pointIndex).Ewmaxbar = -1.7E+308
                                _subgroups(_pointIndex).ExLimits.Upper = -1.7E+308
                                _subgroups(_pointIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _parameters.ShowEwmaR = 1 Then
                                _subgroups(_pointIndex).EwmaRbar = -1.7E+308
                                _subgroups(_pointIndex).ErLimits.Upper = -1.7E+308
                                _subgroups(_pointIndex).ErLimits.Lower = -1.7E+308
                            End If
                            MathHelper.UpdateMinMax(_subgroups(_pointIndex).Range, _rangePlotMin, _rangePlotMax)
                            MathHelper.UpdateMinMax(_subgroups(_pointIndex).xbar, _meanPlotMin, _meanPlotMax)
                            If _lastIndex > 0 And _chartIndex2 > 0 Then
                                If _lastIndex < _parameters.mincount(_chartIndex2) Then
                                    _parameters.mincount(_chartIndex2) = _lastIndex
                                End If
                            End If
                            If _lastIndex > _parameters.MaxCount Then
                                _parameters.MaxCount = _lastIndex
                            End If
                            If _chartIndex2 > 0 Then
                                If _lastIndex > _stepIndices(_chartIndex2) Then
                                    _stepIndices(_chartIndex2) = _lastIndex
                                End If
                                _groupOrder(_chartIndex2) += 1
                            End If
                            ' Same deviation and pooled-variance sums as matrix mode, with missing
                            ' values taken from _valueEntries.
                            If _lastIndex > 1 Then
                                If _chartIndex2 > 0 Then
                                    _markerIndices(_chartIndex2) += 1
                                End If
                                _rowCount = 0
                                With _subgroups(_pointIndex)
                                    .StandardDeviation = 0.0R
                                    For _columnCount = 1 To _parameters.NumVars
                                        If Not _valueEntries(_columnCount).IsMissing Then
                                            _yMaxValue = _binEdges(_columnCount) - _maxValue
                                            _yMaxValue *= _yMaxValue
                                            .SSTotal += _yMaxValue
                                            If _chartIndex2 > 0 Then
                                                _lowerBounds(_chartIndex2) += _yMaxValue
                                            End If
                                            .StandardDeviation += _yMaxValue
                                            If _rowCount = 1 Then
                                                .SsTotalCount += 1
                                                If _chartIndex2 > 0 Then
                                                    _upperBounds(_chartIndex2) += 1.0R
                                                End If
                                            End If
                                            _rowCount = 1
                                        End If
                                    Next
                                    If .StandardDeviation > 0.0R Then
                                        .StandardDeviation = System.Math.Sqrt(.StandardDeviation / (_lastIndex - 1))
                                        If _chartIndex2 > 0 Then
                                            _startValues(_chartIndex2) += .StandardDeviation * .StandardDeviation * (_lastIndex - 1)
                                            _endValues(_chartIndex2) += _lastIndex - 1
                                            _stdDevs(_chartIndex2) += .StandardDeviation
                                        End If
                                        MathHelper.UpdateMinMax(.StandardDeviation, _sdMin, _sdMax)
                                    End If
                                End With
                            Else
                                ' The individuals sums are added only when data column 1 is
                                ' present.
                                If Not _valueEntries(1).IsMissing Then
                                    If _chartIndex2 > 0 Then
                                        _xValues(_chartIndex2) += 1.0R
                                        _zValues(_chartIndex2) += _binEdges(1)
                                        _yValues(_chartIndex2) += _binEdges(1) * _binEdges(1)
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            Next

        End If

        ' For each segment it records the lowest (_ruleViolations) and highest (_outlierIndices)
        ' row among its subgroups. Abs folds in rows past a segment's end, and the default -1
        ' counts toward segment 1. The minimum starts at Last so any row can lower it.
        If _hasEwmaROption <> 0 Then
            _ruleViolations = New Integer(_focusIndex) {}
            For _chartIndex2 = 1 To _focusIndex
                _ruleViolations(_chartIndex2) = _parameters.Last
            Next
            _outlierIndices = New Integer(_focusIndex) {}
            For _pointIndex = 1 To _parameters.obscount
                _chartIndex2 = System.Math.Abs(_subgroups(_pointIndex).Segment)
                If _chartIndex2 > 0 Then
                    _rowCursor = _subgroups(_pointIndex).Row
                    If _rowCursor > _outlierIndices(_chartIndex2) Then
                        _outlierIndices(_chartIndex2) = _rowCursor
                    End If
                    If _rowCursor < _ruleViolations(_chartIndex2) Then
                        _ruleViolations(_chartIndex2) = _rowCursor
                    End If
                End If
            Next
        End If
        AppHelpers.Tick()
        ' With no values or no kept subgroups it stops with message 117 before any limits are
        ' computed.
        If _parameters.MaxCount <= 0 Or _parameters.obscount < 1 Then
            _errorMessage = _messages(117)

            Exit Sub
        End If
        ' Trims _subgroups to the kept count, so later loops can run 1..obscount.
        ReDim Preserve _subgroups(_parameters.obscount)

        For _chartIndex2 = 1 To _focusIndex
            ' Constants are taken for subgroup size MaxCount, or for size 2 when every subgroup is
            ' a single value, to match moving ranges of two points. Example: MaxCount 5 uses n=5,
            ' and MaxCount 1 uses n=2.
            If _parameters.MaxCount > 1 Then
                _pooledSigma = MathHelper2.GetD2(_parameters.MaxCount, _dataValues)
                _centerLine = MathHelper2.GetD3(_parameters.MaxCount, _countFactors)
                _averageCount = MathHelper2.GetC4(_parameters.MaxCount)
                _parameters.FirstMeanConstant = MathHelper2.GetMeanConstant(_parameters.MaxCount, _averageCount)
            Else
                _pooledSigma = MathHelper2.GetD2(2, _dataValues)
                _centerLine = MathHelper2.GetD3(2, _countFactors)
                _averageCount = MathHelper2.GetC4(2)
                _parameters.FirstMeanConstant = MathHelper2.GetMeanConstant(2, _averageCount)
            End If
            ' With more than one pooled degree of freedom, _knotPoints becomes pooled variance
            ' (sum of squares / degrees of freedom). When _chartType2 is 1, column 1 of
            ' _residualTable becomes the pooled SD from subgroups with nonzero spread.
            If _upperBounds(_chartIndex2) > 1.0R Then
                _knotPoints(_chartIndex2) = _lowerBounds(_chartIndex2) / _upperBounds(_chartIndex2)
                If _chartType2 = 1 Then
                    _residualTable(_chartIndex2, 1) = System.Math.Sqrt(_startValues(_chartIndex2) / _endValues(_chartIndex2))
                End If
            Else
                _knotPoints(_chartIndex2) = 0.0R
                _residualTable(_chartIndex2, 1) = 0.0R
            End If
            ' Individuals mode: each point's Range becomes the absolute change from the previous
            ' point's mean across all subgroups. The first point gets the sentinel. Example: means
            ' 5, 8, 6 give ranges sentinel, 3, 2, so the average moving range is 2.5.
            If _parameters.MaxCount = 1 Then
                _parameters.RangeChart = 0
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(133))
                _movingRangeCount = 0
                _movingRangeSum = 0.0R
                _previousXbar = -1.7E+308
                For _pointIndex = 1 To _parameters.obscount
                    If _pointIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                    End If
                    _currentXbar = _subgroups(_pointIndex).xbar
                    If _previousXbar <> -1.7E+308 And _currentXbar <> -1.7E+308 Then
                        _movingRangeCount += 1
                        With _subgroups(_pointIndex)
                            .Range = System.Math.Abs(_previousXbar - _currentXbar)
                        End With
                        MathHelper.UpdateMinMax(_subgroups(_pointIndex).Range, _rangePlotMin, _rangePlotMax)
                        _movingRangeSum += _subgroups(_pointIndex).Range
                    Else
                        _subgroups(_pointIndex).Range = -1.7E+308
                    End If
                    ' A sentinel mean does not replace the previous value, so the next real point
                    ' is compared with the last real one.
                    If _currentXbar <> -1.7E+308 Then
                        _previousXbar = _currentXbar
                    End If
                Next
                AppHelpers.Tick()
                If _movingRangeCount > 0 Then
                    _averageMovingRange = _movingRangeSum / _movingRangeCount
                Else
                    _averageMovingRange = 0.0R
                End If
            End If
            ' Grand mean = value total / value count for the segment, copied into columns 1-3.
            If _countsPerGroup(_chartIndex2) > 0 Then
                _coefficientMatrix(_chartIndex2, 1) = _centerMatrix(_chartIndex2, 1) / _countsPerGroup(_chartIndex2)
                _coefficientMatrix(_chartIndex2, 2) = _coefficientMatrix(_chartIndex2, 1)
                _coefficientMatrix(_chartIndex2, 3) = _coefficientMatrix(_chartIndex2, 1)
            End If
            If _parameters.Count(_chartIndex2) > 0 Then
                ' For subgroups, columns 1-3 of _matrixB hold the average range. Columns 2 and 3
                ' of _correlationMatrix hold the average SD, and column 1 holds the pooled SD.
                If _parameters.MaxCount > 1 Then
                    _matrixB(_chartIndex2, 2) = _columnWidths(_chartIndex2) / _parameters.Count(_chartIndex2)
                    _matrixB(_chartIndex2, 3) = _matrixB(_chartIndex2, 2)
                    _matrixB(_chartIndex2, 1) = _matrixB(_chartIndex2, 2)
                    _correlationMatrix(_chartIndex2, 3) = _stdDevs(_chartIndex2) / _parameters.Count(_chartIndex2)
                    _correlationMatrix(_chartIndex2, 2) = _correlationMatrix(_chartIndex2, 3)
                    _correlationMatrix(_chartIndex2, 1) = _residualTable(_chartIndex2, 1)

                Else
                    ' For individuals, every range column uses the average moving range, and the
                    ' SD-average columns are zero.
                    _matrixB(_chartIndex2, 2) = _averageMovingRange
                    _matrixB(_chartIndex2, 3) = _averageMovingRange
                    _matrixB(_chartIndex2, 1) = _averageMovingRange
                    _correlationMatrix(_chartIndex2, 3) = 0.0R
                    _correlationMatrix(_chartIndex2, 2) = 0.0R
                    ' Sample SD from the sums: (sum of squares - mean² × n) / (n-1). Rounding can
                    ' make this slightly negative, so it is clamped at 0. Example: 2, 4, 6 give
                    ' (56 - 48) / 2 = 4, so the SD is 2, then divided by GetC4 of n.
                    If _xValues(_chartIndex2) > 1.0R Then
                        _zValues(_chartIndex2) = _zValues(_chartIndex2) / _xValues(_chartIndex2)
                        _correlationMatrix(_chartIndex2, 1) = (_yValues(_chartIndex2) - _zValues(_chartIndex2) _
                        * _zValues(_chartIndex2) * _xValues(_chartIndex2)) / (_xValues(_chartIndex2) _
                        - 1.0R)
                        If _correlationMatrix(_chartIndex2, 1) < 0.0R Then
                            _correlationMatrix(_chartIndex2, 1) = 0.0R
                        End If
                        _correlationMatrix(_chartIndex2, 1) = System.Math.Sqrt(_correlationMatrix(_chartIndex2, 1))
                        _meanValue = MathHelper2.GetC4(_xValues(_chartIndex2))
                        _residualTable(_chartIndex2, 1) = _correlationMatrix(_chartIndex2, 1) / _meanValue
                    End If
                End If
            End If
            ' _chartType chooses which sigma column (0-3) is used after the loop. _groupTotal 0
            ' selects column 2 when there is no range chart, otherwise column 3.
            Select Case _groupTotal
                Case 0
                    If _parameters.RangeChart = 0 Then
                        _chartType = 2
                    Else
                        _chartType = 3
                    End If
                Case 1
                    _chartType = 1
                Case 2, 3
                    _chartType = 0
            End Select
            ' Keeps the GetC4 value in _lastCenter, the GetD3 value in ThirdMeanConstant and the
            ' GetD2 value in _fixedMean for the limit routines.
            _lastCenter = _averageCount
            _parameters.ThirdMeanConstant = _centerLine
            _fixedMean = _pooledSigma
            ' Column 0 is the standard sigma: 0 when _decimalPlaces is 0, FixedSigma for a single
            ' stage, otherwise the segment's entry in _histogramCounts. Segments beyond
            ' _rightPadding reuse the entry at _rightPadding.
            If _chartType2 = 1 Then
                If _decimalPlaces = 0 Then
                    _residualTable(_chartIndex2, 0) = 0.0R
                Else
                    If _parameters.StageType = 0 Then
                        _residualTable(_chartIndex2, 0) = _parameters.FixedSigma
                    Else
                        If _chartIndex2 <= _rightPadding Then
                            _residualTable(_chartIndex2, 0) = _histogramCounts(_chartIndex2)
                        Else
                            _residualTable(_chartIndex2, 0) = _histogramCounts(_rightPadding)
                        End If
                    End If
                End If
            End If
            ' The column-0 range is the standard sigma times the GetD2 value. The column-0 SD is
            ' that sigma itself when _bottomPadding is 1, otherwise scaled by GetC4.
            _matrixB(_chartIndex2, 0) = _residualTable(_chartIndex2, 0) * _fixedMean
            If _bottomPadding = 1 Then
                _correlationMatrix(_chartIndex2, 0) = _residualTable(_chartIndex2, 0)
            Else
                _correlationMatrix(_chartIndex2, 0) = _residualTable(_chartIndex2, 0) * _lastCenter
            End If
            ' The column-0 center is 0 when no fixed mean is set, fixedxbar for a single stage,
            ' otherwise per segment from _histogramBins, with segments beyond _leftPadding reusing
            ' the last one.
            If _chartType2 = 1 Then
                If _parameters.FixedMeanInt = 0 Then
                    _coefficientMatrix(_chartIndex2, 0) = 0.0R
                Else
                    If _parameters.StageType = 0 Then
                        _coefficientMatrix(_chartIndex2, 0) = _parameters.fixedxbar
                    Else
                        If _chartIndex2 <= _leftPadding Then
                            _coefficientMatrix(_chartIndex2, 0) = _histogramBins(_chartIndex2)
                        Else
                            _coefficientMatrix(_chartIndex2, 0) = _histogramBins(_leftPadding)
                        End If
                    End If
                End If
            End If
            AppHelpers.Tick()
            _crossTabulation(_chartIndex2, 0) = _residualTable(_chartIndex2, 0)
            _controlLimits(_chartIndex2, 0) = _matrixB(_chartIndex2, 0)
            _altCenterMatrix(_chartIndex2, 0) = _correlationMatrix(_chartIndex2, 0)
            _centerMatrix(_chartIndex2, 0) = _coefficientMatrix(_chartIndex2, 0)
            ' Sigma estimates: column 2 = average range / GetD2 value, column 3 = average SD /
            ' GetC4 value. Example: with average range 6 and GetD2 returning 2, column 2 is 3.
            _residualTable(_chartIndex2, 2) = _matrixB(_chartIndex2, 2) / _fixedMean
            _residualTable(_chartIndex2, 3) = _correlationMatrix(_chartIndex2, 3) / _lastCenter
            ' With subgroups, column 1 is the pooled SD. For individuals it keeps the SD/GetC4
            ' value set above.
            If _parameters.MaxCount > 1 Then _residualTable(_chartIndex2, 1) = _correlationMatrix(_chartIndex2, 1)

            ' Columns 0-3 are copied into the tables the limit routines read. This replaces the
            ' running value total in _centerMatrix column 1 with the grand mean.
            For _columnCount = 1 To 3
                _crossTabulation(_chartIndex2, _columnCount) = _residualTable(_chartIndex2, _columnCount)
                _altCenterMatrix(_chartIndex2, _columnCount) = _correlationMatrix(_chartIndex2, _columnCount)
                _centerMatrix(_chartIndex2, _columnCount) = _coefficientMatrix(_chartIndex2, _columnCount)
                _controlLimits(_chartIndex2, _columnCount) = _matrixB(_chartIndex2, _columnCount)
            Next
        Next
        ' Column 0 of _residualTable now holds the sigma column chosen by _chartType. The column-0
        ' center becomes the grand mean unless a fixed mean is set.
        If _chartType2 = 1 Then
            For _chartIndex2 = 1 To _focusIndex
                _residualTable(_chartIndex2, 0) = _crossTabulation(_chartIndex2, _chartType)
                If _parameters.FixedMeanInt = 0 Then
                    _coefficientMatrix(_chartIndex2, 0) = _centerMatrix(_chartIndex2, 1)
                Else
                    _coefficientMatrix(_chartIndex2, 0) = _centerMatrix(_chartIndex2, 0)
                End If
            Next
        End If
        ' With several segments, each change of Segment between consecutive subgroups appends a
        ' note naming the last subgroup before it. Example: segments 1, 1, 2 add one note for
        ' subgroup 2. A negative segment also counts as a change.
        If _chartType2 = 2 Then
            If _focusIndex > 1 Then
                currentSegment = 1
                For obsIndex = 1 To _parameters.obscount
                    If _subgroups(obsIndex).Segment <> currentSegment Then
                        lastRow = obsIndex - 1
                        _noteText = _noteText & StringTable2.GetText(50052) & lastRow.ToString & StringTable2.GetText(820160)
                        currentSegment = _subgroups(obsIndex).Segment
                    End If
                Next obsIndex
            Else
                _noteText = ""
            End If
        End If
        ' Moving-average and EWMA extremes start at the opposite ends of the double range, so the
        ' computations that follow can widen them.
        _parameters.MAmin = 1.7E+308
        _parameters.MAmax = -1.7E+308
        _parameters.xewmamin = 1.7E+308
        _parameters.xewmamax = -1.7E+308
        _parameters.REWMAmin = 1.7E+308
        _parameters.REWMAmax = -1.7E+308
        _rulerCount = 1
        ' ChartType is set before each limit computation. The CountRunExceptions call after each
        ' one runs while that value is still in place: 1 for the mean limits, then 0 for the chart
        ' limits.
        _parameters.ChartType = 1
        ComputeXbarLimits()
        CountRunExceptions()
        _parameters.ChartType = 0
        ComputeChartLimits()
        CountRunExceptions()
        ComputeControlLimits()

    End Sub

End Class

End Namespace
