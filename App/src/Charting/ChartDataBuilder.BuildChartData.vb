' Computes the per-point subgroup statistics and the per-segment center lines and sigma values for
' a ChartDataBuilder, then starts the limit and run-count routines. BuildChartData merges the
' calculation and chart row ranges. It then reads data either from a grid (InputType 0) or row by
' row. Each usable row becomes a point in XbarTypes with its values, mean, range and standard
' deviation, and also adds to sums kept per calculation segment. A second pass over the segments
' turns those sums into columns 0 to 3 of SigmaTable, CenterTable, SubgroupTable and
' AltCenterTable, and the limit methods run last. All state is held in class fields and
' _parameters, which the called methods share.
Namespace Charting
    Partial Friend NotInheritable Class ChartDataBuilder

        ''' <summary>
        ''' Both early exits set _errorMessage from _messages before returning: one when the merged
        ''' row span is empty, one when no usable point is found. Otherwise the method fills
        ''' XbarTypes and the segment tables and ends by calling the limit routines.
        ''' </summary>
        Private Sub BuildChartData()
            ' CalcRows supplies the segments and statistics used below. Within this method
            ' ChartRows only widens the span of rows that are read.
            ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.CalcRows)
            ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.ChartRows)

            ' First and Last become the union of the two ranges. Calc rows 10..50 with chart rows
            ' 5..40 give First 5 and Last 50, and the row-wise reader loops over exactly this
            ' span.
            _parameters.First = _parameters.CalcRows.First
            _parameters.Last = _parameters.CalcRows.Last
            If _parameters.ChartRows.Last > _parameters.Last Then
                _parameters.Last = _parameters.ChartRows.Last
            End If
            If _parameters.ChartRows.First < _parameters.First Then
                _parameters.First = _parameters.ChartRows.First
            End If

            ' A span with no row after First is rejected, for example First 7 and Last 7, before
            ' any storage is allocated.
            If _parameters.Last <= _parameters.First Then
                _errorMessage = _messages(116)
                Exit Sub
            End If

            ' For grid input the subgroup size becomes the number of variables, so every later
            ' loop over NumVars walks the grid's subgroup columns.
            If _parameters.InputType = 0 Then
                CalculateSubgroupSizes()
                BuildChartMatrix()

                _parameters.NumVars = _parameters.SubgroupSize
            End If

            'allocate storage for the min max, mean, sd
            SampleCount = _parameters.CalcRows.NumSegments
            ' Every per-segment array has one slot per calculation segment, used from 1 to
            ' SampleCount; every write to these sums below is guarded by a positive segment index.
            ' In the two-dimensional tables, column 0 holds the known value and columns 1 to 3
            ' hold values computed in the segment loop.
            ReDim _sectionSigmas(SampleCount)
            ReDim _sectionMeans(SampleCount)
            ReDim _sectionRanges(SampleCount)
            ReDim _cellIndexes(SampleCount)
            ReDim _rawValues(SampleCount)
            ReDim SubgroupTable(SampleCount, 3)
            ReDim _correlationMatrix(SampleCount, 3)
            ReDim _transformMatrix(SampleCount, 3)
            ReDim _baselineSeries(SampleCount)
            ReDim AltCenterTable(SampleCount, 3)
            ReDim _blendMatrix(SampleCount, 3)
            ReDim _scatterMatrix(SampleCount, 3)
            ReDim SigmaTable(SampleCount, 3)
            ReDim _gridScales(SampleCount, 3)
            ReDim _ellipseAngles(SampleCount)
            ReDim _jitterValues(SampleCount)
            ReDim _xCoordinates(SampleCount)
            ' These two tables are sized here only in report mode 1, the mode that later writes
            ' the known sigma and known mean into their column 0.
            If _reportMode = 1 Then
                ReDim _gridOffsets(SampleCount, 3)
                ReDim _leftMatrix(SampleCount, 3)
            End If
            ReDim _colorValues(SampleCount)
            ReDim _yCoordinates(SampleCount)
            ReDim CenterTable(SampleCount, 3)
            ReDim _diffMatrix(SampleCount, 3)
            ReDim _sortedIndexes(SampleCount)
            ReDim _rankIndexes(SampleCount)
            ' _histogramEdges holds one row's values by variable position and is reused for every
            ' row. It is sized by NumVars, which for grid input was just set to the subgroup size.
            ReDim _histogramEdges(_parameters.NumVars)

            ' Of these _parameters arrays, this method writes only mincount and Count; the others
            ' are only sized here, each with SampleCount slots.
            ReDim _parameters.mincount(SampleCount)
            ReDim _parameters.XCenter(SampleCount)
            ReDim _parameters.XSigma(SampleCount)
            ReDim _parameters.arbar(SampleCount)
            ReDim _parameters.axbar(SampleCount)
            ReDim _parameters.brbar(SampleCount)
            ReDim _parameters.bxbar(SampleCount)
            ReDim _parameters.rcenter(SampleCount)
            ReDim _parameters.rsigma(SampleCount)

            ReDim _parameters.Mean(SampleCount)
            ReDim _parameters.Sigma(SampleCount)

            ReDim _parameters.capcount(SampleCount)
            ReDim _parameters.cl3Lower(SampleCount)
            ReDim _parameters.cl3upper(SampleCount)
            ReDim _parameters.cl4lower(SampleCount)
            ReDim _parameters.cl4upper(SampleCount)
            ReDim _parameters.PrcntUs(SampleCount)
            ReDim _parameters.PrcntLs(SampleCount)
            ReDim _parameters.bin(SampleCount, 7)
            ReDim _parameters.bincount(SampleCount, 7)

            ReDim _parameters.cpk1(SampleCount)
            ReDim _parameters.cpk2(SampleCount)
            ReDim _parameters.cpk(SampleCount)

            ReDim _parameters.CpValues(SampleCount)
            ReDim _parameters.ztarget(SampleCount)
            ReDim _parameters.zlower(SampleCount)
            ReDim _parameters.zupper(SampleCount)

            ReDim _parameters.cpLower(SampleCount)
            ReDim _parameters.cpUpper(SampleCount)
            ReDim _parameters.cpkLower(SampleCount)
            ReDim _parameters.cpkUpper(SampleCount)

            ReDim _parameters.Freq(SampleCount, 10)

            ReDim _parameters.xbarLow(SampleCount)
            ReDim _parameters.xbarUp(SampleCount)
            ReDim _parameters.sbarLow(SampleCount)
            ReDim _parameters.sbarUp(SampleCount)
            ReDim _parameters.rbarLow(SampleCount)
            ReDim _parameters.rbarUp(SampleCount)

            ReDim _parameters.Count(SampleCount)
            ReDim _groupIds(SampleCount)
            ReDim _ruleHitIndexes(SampleCount)
            ReDim _ruleHitCounts(SampleCount)

            'Dimension for display subgroups
            _minRunSize = 1000
            _alignment = 0

            ' _pairValues gets a fixed 1000 slots through _minRunSize, whatever the size of the
            ' data.
            ReDim _pairValues(_minRunSize)

            ' Extreme starting values make the first UpdateMinMax call replace both bounds.
            ' LowerEnvelope and UpperEnvelope track subgroup ranges, and the Spec pair tracks
            ' subgroup means. The value -1.7E+308 also marks "no value" in the point fields below.
            LowerEnvelope = 1.7E+308
            UpperEnvelope = -1.7E+308

            LowerSpecEnvelope = LowerEnvelope
            UpperSpecEnvelope = UpperEnvelope
            _sdMin = 1.7E+308
            _sdMax = -1.7E+308

            ' mincount starts at NumVars so the per-segment minimum of subgroup counts can only go
            ' down. A segment with no counted subgroup keeps NumVars.
            For Index = 1 To SampleCount
                _parameters.mincount(Index) = _parameters.NumVars
            Next Index

            ' MaxCount stays 0 if no point gets a value, which triggers the exit after the reading
            ' loops.
            _parameters.MaxCount = 0
            _valueMax = -1.7E+308
            _valueMin = 1.7E+308
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(34))

            If _parameters.InputType = 0 Then
                'Calculate the cell statistics
                Dim rowsread As Integer
                ' _headerCells receives one grid row's values. obscount counts the points kept and
                ' is the index into XbarTypes, _pointLabels and _axisNames.
                ReDim _headerCells(_parameters.SubgroupSize)
                _parameters.obscount = 0

                ' Sized to the full grid row count because any grid row may become a point.
                ' XbarTypes is cut back to obscount after the reading loop.
                ReDim XbarTypes(_qcRowCount)
                ReDim _pointLabels(_qcRowCount)
                ReDim _axisNames(_qcRowCount)

                For rowsread = 1 To _qcRowCount
                    ' Re-created for each row so every flag starts False. A False flag means the
                    ' value at that position is used.
                    ReDim _visibleSeries(_parameters.SubgroupSize)
                    ' Every 1000 rows the UI is ticked and the row number is appended to the
                    ' notes.
                    If rowsread Mod 1000 = 0 Then
                        'Display the current plot number for the user
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(874208) & CStr(rowsread))
                    End If
                    ' After this call, _maxRunSize is used as the number of missing cells in the
                    ' row and compared with SubgroupSize below.
                    ExportHelpers.CollectMissingFlags(rowsread, _parameters.SubgroupSize, _cellGrid, _visibleSeries,
                                                      _headerCells, _maxRunSize)

                    ' When a label variable is set, a missing label cell is taken back out of the
                    ' missing count, so a blank label does not push the row toward rejection.
                    If _maxRunSize <> 0 Then
                        If _parameters.LabelVar > 0 Then
                            If _valueRecords(_labelIndex).IsMissing = True Then
                                _maxRunSize = _maxRunSize - 1
                            End If
                        End If
                    End If

                    ' A row becomes a point only if at least one of its SubgroupSize cells is
                    ' present. A row with every cell missing is skipped and gets no label.
                    If _maxRunSize < _parameters.SubgroupSize Then
                        'Store the Default X values and middle of calculated segment
                        'that it occurred in
                        _parameters.obscount = _parameters.obscount + 1
                        _pointIndex = _parameters.obscount
                        XbarTypes(_parameters.obscount).Row = rowsread
                        XbarTypes(_parameters.obscount).Segment = -1
                        ' The last segment whose rFirst is at or before the row decides: +k if the
                        ' row is also within its RLast, otherwise -k. Segment stays -1 when no
                        ' segment has started. With segments 1..20 and 21..40, row 25 gets 2, row
                        ' 45 gets -2 and row 10 gets 1.
                        For _lineCount = 1 To _parameters.CalcRows.NumSegments
                            If _parameters.CalcRows.rFirst(_lineCount) <= rowsread Then
                                If rowsread <= _parameters.CalcRows.RLast(_lineCount) Then
                                    XbarTypes(_parameters.obscount).Segment = _lineCount
                                Else
                                    XbarTypes(_parameters.obscount).Segment = -_lineCount
                                End If
                            End If
                        Next _lineCount

                        ' Index holds the signed segment. Every per-segment sum below is guarded
                        ' by Index > 0, so rows outside a segment's calculation range are still
                        ' plotted but add nothing to segment statistics.
                        Index = XbarTypes(_parameters.obscount).Segment
                        XbarTypes(_parameters.obscount).Missing = _maxRunSize

                        If _parameters.LabelVar > 0 Then
                            ' Column SubgroupSize+1 of the grid holds the label and column
                            ' SubgroupSize+2 the point label. An empty label falls back to the row
                            ' number, and an empty point label stays empty.
                            _titleText = CStr(_cellGrid(rowsread, _parameters.SubgroupSize + 1))
                            If _titleText > "" Then
                                _pointLabels(_parameters.obscount) = _titleText
                            Else
                                _pointLabels(_parameters.obscount) = Format$(rowsread, "")
                            End If
                        Else
                            _pointLabels(_parameters.obscount) = Format$(rowsread, "")
                        End If

                        If _parameters.PointLabelVar > 0 Then
                            _titleText = CStr(_cellGrid(rowsread, _parameters.SubgroupSize + 2))
                            If _titleText > "" Then
                                _axisNames(_parameters.obscount) = _titleText
                            Else
                                _axisNames(_parameters.obscount) = ""
                            End If
                        Else
                            _axisNames(_parameters.obscount) = ""
                        End If
                        ' _decimalPlaces2 counts the present values and _upperControl sums them;
                        ' after the division below, _upperControl holds the mean. _subgroupMin and
                        ' _subgroupMax give the range.
                        _decimalPlaces2 = 0
                        _upperControl = 0
                        _subgroupMin = 1.7E+308
                        _subgroupMax = -1.7E+308

                        ' RawData is grown to NumVars to hold the present values packed from index
                        ' 1. It is then cut to the actual count after the loop, so its upper bound
                        ' equals NumRawData.
                        ReDim Preserve XbarTypes(_pointIndex).RawData(_parameters.NumVars)

                        For _lineCount = 1 To _parameters.NumVars

                            ' A present value goes to _histogramEdges at its own position, so the
                            ' deviation loop can revisit it by position. It also goes to the next
                            ' packed slot of RawData.
                            If _visibleSeries(_lineCount) = False Then
                                _cellValue = CDbl(_headerCells(_lineCount))
                                _histogramEdges(_lineCount) = _cellValue
                                MathHelper.UpdateMinMax(_cellValue, _valueMin, _valueMax)
                                MathHelper.UpdateMinMax(_cellValue, _subgroupMin, _subgroupMax)

                                'need to get sum of all values
                                _upperControl = _upperControl + _histogramEdges(_lineCount)
                                _decimalPlaces2 = _decimalPlaces2 + 1
                                XbarTypes(_pointIndex).RawData(_decimalPlaces2) = _cellValue
                            End If
                        Next _lineCount

                        XbarTypes(_pointIndex).NumRawData = _decimalPlaces2
                        ReDim Preserve XbarTypes(_pointIndex).RawData(_decimalPlaces2)
                        ' Range is the maximum minus the minimum of the present values, so a
                        ' single value gives 0.
                        XbarTypes(_pointIndex).Range = _subgroupMax - _subgroupMin

                        ' Count and _rankIndexes count subgroups, _cellIndexes counts values,
                        ' _rawValues sums ranges and CenterTable(Index, 1) sums values.
                        ' CenterTable(Index, 1) holds this raw sum until the segment loop
                        ' overwrites it with the center line.
                        If Index > 0 Then
                            'For respective segment and stage calculate summaries of what was done above
                            _parameters.Count(Index) = _parameters.Count(Index) + 1
                            _cellIndexes(Index) = _cellIndexes(Index) + _decimalPlaces2
                            CenterTable(Index, 1) = CenterTable(Index, 1) + _upperControl
                            _rawValues(Index) = _rawValues(Index) + XbarTypes(_pointIndex).Range
                        End If
                        XbarTypes(_pointIndex).Count = _decimalPlaces2

                        'Caclulates the means and standard deviation
                        _upperControl = _upperControl / _decimalPlaces2
                        ' xbar is the mean of the present values: 2, 4 and 6 give 12 / 3 = 4.
                        XbarTypes(_pointIndex).xbar = _upperControl

                        ' These flags only preset the moving-average and EWMA fields to the
                        ' no-value marker. ShowMA and ShowEwmaXbar both write the same three
                        ' fields.
                        If _parameters.ShowMA = 1 Then
                            XbarTypes(_pointIndex).Ewmaxbar = -1.7E+308
                            XbarTypes(_pointIndex).ExLimits.Upper = -1.7E+308
                            XbarTypes(_pointIndex).ExLimits.Lower = -1.7E+308
                        End If

                        If _parameters.ShowEwmaXbar = 1 Then
                            XbarTypes(_pointIndex).Ewmaxbar = -1.7E+308
                            XbarTypes(_pointIndex).ExLimits.Upper = -1.7E+308
                            XbarTypes(_pointIndex).ExLimits.Lower = -1.7E+308
                        End If

                        If _parameters.ShowEwmaR = 1 Then
                            XbarTypes(_pointIndex).EwmaRbar = -1.7E+308
                            XbarTypes(_pointIndex).ErLimits.Upper = -1.7E+308
                            XbarTypes(_pointIndex).ErLimits.Lower = -1.7E+308
                        End If

                        'get the max and min for the y range
                        MathHelper.UpdateMinMax(XbarTypes(_pointIndex).Range, LowerEnvelope, UpperEnvelope)
                        ' Points outside any segment also widen both envelopes.
                        MathHelper.UpdateMinMax(XbarTypes(_pointIndex).xbar, LowerSpecEnvelope, UpperSpecEnvelope)

                        ' mincount and _groupIds keep the smallest and largest subgroup count per
                        ' segment. MaxCount is the largest count over all points, inside a segment
                        ' or not. Subgroups of 5, 4 and 5 values in one segment give mincount 4
                        ' and _groupIds 5.
                        If _decimalPlaces2 > 0 And Index > 0 Then
                            If _decimalPlaces2 < _parameters.mincount(Index) Then
                                _parameters.mincount(Index) = _decimalPlaces2
                            End If
                        End If

                        If _decimalPlaces2 > _parameters.MaxCount Then
                            _parameters.MaxCount = _decimalPlaces2
                        End If

                        If Index > 0 AndAlso _decimalPlaces2 > _groupIds(Index) Then
                            _groupIds(Index) = _decimalPlaces2
                        End If

                        If Index > 0 Then
                            _rankIndexes(Index) = _rankIndexes(Index) + 1
                        End If

                        ' Only subgroups with two or more values get a standard deviation, and
                        ' _sortedIndexes counts those per segment.
                        If _decimalPlaces2 > 1 Then
                            If Index > 0 Then
                                _sortedIndexes(Index) = _sortedIndexes(Index) + 1
                            End If
                            ' _subgroupCount skips the first present value, so SsTotalCount and
                            ' _xCoordinates grow by the count minus one: a subgroup of 4 values
                            ' adds 3.
                            _subgroupCount = 0
                            XbarTypes(_pointIndex).StandardDeviation = 0

                            For _lineCount = 1 To _parameters.NumVars
                                If _visibleSeries(_lineCount) = False Then
                                    ' The squared deviation from the subgroup mean goes to the
                                    ' point's SSTotal and the segment total _jitterValues. It also
                                    ' goes temporarily into StandardDeviation, which holds the sum
                                    ' of squares until the square root below.
                                    _baseline = _histogramEdges(_lineCount) - _upperControl
                                    _baseline = _baseline * _baseline

                                    XbarTypes(_pointIndex).SSTotal = XbarTypes(_pointIndex).SSTotal + _baseline
                                    If Index > 0 Then
                                        _jitterValues(Index) = _jitterValues(Index) + _baseline
                                    End If
                                    XbarTypes(_pointIndex).StandardDeviation = XbarTypes(_pointIndex).StandardDeviation + _baseline

                                    If _subgroupCount = 1 Then
                                        XbarTypes(_pointIndex).SsTotalCount = XbarTypes(_pointIndex).SsTotalCount + 1
                                        If Index > 0 Then
                                            _xCoordinates(Index) = _xCoordinates(Index) + 1
                                        End If
                                    End If
                                    _subgroupCount = 1
                                End If
                            Next _lineCount

                            ' A zero sum of squares (all values equal) leaves the deviation at 0
                            ' and skips the pooled and average sums. Values 2, 4 and 6 give a sum
                            ' of squares of 8 and a deviation of sqrt(8 / 2) = 2.
                            If XbarTypes(_pointIndex).StandardDeviation > 0 Then
                                XbarTypes(_pointIndex).StandardDeviation = Math.Sqrt(XbarTypes(_pointIndex).StandardDeviation / (_decimalPlaces2 - 1))
                                If Index > 0 Then
                                    ' _yCoordinates gets the sum of squares back (deviation
                                    ' squared times n minus 1) and _colorValues gets n minus 1.
                                    ' Their ratio later gives a pooled variance over subgroups
                                    ' with nonzero spread. _baselineSeries sums the deviations for
                                    ' their average.
                                    _yCoordinates(Index) = _yCoordinates(Index) +
                                        XbarTypes(_pointIndex).StandardDeviation * XbarTypes(_pointIndex).StandardDeviation * (_decimalPlaces2 - 1)
                                    _colorValues(Index) = _colorValues(Index) + (_decimalPlaces2 - 1)
                                End If

                                MathHelper.UpdateMinMax(XbarTypes(_pointIndex).StandardDeviation, _sdMin, _sdMax)
                                If Index > 0 Then
                                    _baselineSeries(Index) = _baselineSeries(Index) + XbarTypes(_pointIndex).StandardDeviation
                                End If
                            End If
                        Else
                            'Store values in arrays for subgroup size =1 only
                            If _visibleSeries(1) = False Then
                                ' For one-value subgroups whose position 1 is present, the segment
                                ' keeps a count (_sectionMeans), a sum (_sectionSigmas) and a sum
                                ' of squares (_sectionRanges) of the values. The segment loop
                                ' derives a standard deviation from these.
                                If Index > 0 Then
                                    _sectionMeans(Index) = _sectionMeans(Index) + 1
                                    _sectionSigmas(Index) = _sectionSigmas(Index) + _histogramEdges(1)
                                    _sectionRanges(Index) = _sectionRanges(Index) + _histogramEdges(1) * _histogramEdges(1)
                                End If
                            End If
                        End If
                    End If
                Next rowsread

            Else
                'More than one subgroup size and row wise data input
                'Calculate the distributional parameters

                ReDim _headerCells(_ruleNumber)
                ' For row-wise input, _headerCells is sized by _ruleNumber and filled for each row
                ' by ApplyRowValues. Values are then picked out through each record's VarNo.
                _parameters.obscount = 0

                ' Sized to Last, because obscount grows by at most one for each row from First to
                ' Last.
                ReDim XbarTypes(_parameters.Last)
                ReDim _pointLabels(_parameters.Last)
                ReDim _axisNames(_parameters.Last)

                ' A row in the merged span is used only if TryAdvance accepts it and RowInUse
                ' reports it as in use.
                For _currentRow = _parameters.First To _parameters.Last
                    If _currentRow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_currentRow))
                    End If
                    ' The progress note above uses the data row number, so it fires on multiples
                    ' of 1000 even before any row is accepted.
                    If ConditionChecker.TryAdvance(_currentRow) = True Then

                        _isDirty = ControlChartHelpers.RowInUse(_currentRow, _parameters)
                        If _isDirty = True Then

                            ' After this call, _maxRunSize is used as the row's count of missing
                            ' records, as in the grid branch.
                            ExportHelpers.ApplyRowValues(_currentRow, _labelIndex, _valueRecords, _headerCells,
                                                         _maxRunSize)

                            ' Missing label and point label records are taken out of the missing
                            ' count, so only value variables decide whether the row is rejected.
                            If _maxRunSize <> 0 Then
                                If _parameters.LabelVar > 0 Then
                                    If _valueRecords(_extraIndex).IsMissing = True Then
                                        _maxRunSize = _maxRunSize - 1
                                    End If
                                End If
                                If _parameters.PointLabelVar > 0 Then
                                    If _valueRecords(_extraLimit).IsMissing = True Then
                                        _maxRunSize = _maxRunSize - 1
                                    End If
                                End If
                            End If

                            ' The row is kept when fewer than NumVars of its variables are
                            ' missing, that is, when at least one value is present.
                            If _maxRunSize < _parameters.NumVars Then
                                'Store the Default X values and middle of calculated segment
                                'that it occurred in
                                _parameters.obscount = _parameters.obscount + 1
                                _pointIndex = _parameters.obscount
                                XbarTypes(_parameters.obscount).Row = _currentRow
                                XbarTypes(_parameters.obscount).Segment = -1
                                ' This is the same segment mapping as for grid rows, applied to
                                ' the data row number.
                                For _lineCount = 1 To _parameters.CalcRows.NumSegments
                                    If _parameters.CalcRows.rFirst(_lineCount) <= _currentRow Then
                                        If _currentRow <= _parameters.CalcRows.RLast(_lineCount) Then
                                            XbarTypes(_parameters.obscount).Segment = _lineCount
                                        Else
                                            XbarTypes(_parameters.obscount).Segment = -_lineCount
                                        End If
                                    End If
                                Next _lineCount

                                ' Only a positive Index adds to the per-segment sums, as in the
                                ' grid branch.
                                Index = XbarTypes(_parameters.obscount).Segment
                                XbarTypes(_parameters.obscount).Missing = _maxRunSize

                                If _parameters.LabelVar > 0 Then
                                    ' Labels are read from _headerCells by variable number. An
                                    ' empty label falls back to the row number.
                                    _titleText = CStr(_headerCells(_parameters.LabelVar))
                                    If _titleText > "" Then
                                        _pointLabels(_parameters.obscount) = _titleText
                                    Else
                                        _pointLabels(_parameters.obscount) = Format$(_currentRow, "")
                                    End If
                                Else
                                    _pointLabels(_parameters.obscount) = Format$(_currentRow, "")
                                End If

                                If _parameters.PointLabelVar > 0 Then
                                    _titleText = CStr(_headerCells(_parameters.PointLabelVar))
                                    If _titleText > "" Then
                                        _axisNames(_parameters.obscount) = _titleText
                                    Else
                                        _axisNames(_parameters.obscount) = ""
                                    End If
                                Else
                                    _axisNames(_parameters.obscount) = ""
                                End If
                                ' These per-point accumulators are reset for each row.
                                _decimalPlaces2 = 0
                                _upperControl = 0
                                _subgroupMin = 1.7E+308
                                _subgroupMax = -1.7E+308

                                ' RawData is packed and trimmed exactly as for grid input.
                                ReDim Preserve XbarTypes(_pointIndex).RawData(_parameters.NumVars)

                                For _lineCount = 1 To _parameters.NumVars

                                    ' Present values are read through each record's VarNo but
                                    ' stored in _histogramEdges by record position. The deviation
                                    ' loop and the one-value branch read them back by position.
                                    If _valueRecords(_lineCount).IsMissing = False Then
                                        _cellValue = CDbl(_headerCells(_valueRecords(_lineCount).VarNo))
                                        _histogramEdges(_lineCount) = _cellValue
                                        MathHelper.UpdateMinMax(_cellValue, _valueMin, _valueMax)
                                        MathHelper.UpdateMinMax(_cellValue, _subgroupMin, _subgroupMax)

                                        'need to get sum of all values
                                        _upperControl = _upperControl + _histogramEdges(_lineCount)
                                        _decimalPlaces2 = _decimalPlaces2 + 1
                                        XbarTypes(_pointIndex).RawData(_decimalPlaces2) = _cellValue
                                    End If
                                Next _lineCount

                                ' NumRawData and the trimmed upper bound of RawData both equal the
                                ' number of present values.
                                XbarTypes(_pointIndex).NumRawData = _decimalPlaces2
                                ReDim Preserve XbarTypes(_pointIndex).RawData(_decimalPlaces2)
                                XbarTypes(_pointIndex).Range = _subgroupMax - _subgroupMin

                                ' These are the same per-segment subgroup, value, sum and range
                                ' totals as in the grid branch.
                                If Index > 0 Then
                                    'For respective segment and stage calculate summaries of what was done above
                                    _parameters.Count(Index) = _parameters.Count(Index) + 1
                                    _cellIndexes(Index) = _cellIndexes(Index) + _decimalPlaces2
                                    CenterTable(Index, 1) = CenterTable(Index, 1) + _upperControl
                                    _rawValues(Index) = _rawValues(Index) + XbarTypes(_pointIndex).Range
                                End If
                                XbarTypes(_pointIndex).Count = _decimalPlaces2

                                'Caclulates the means and standard deviation
                                _upperControl = _upperControl / _decimalPlaces2
                                ' The mean of present values becomes the point's xbar.
                                XbarTypes(_pointIndex).xbar = _upperControl

                                If _parameters.ShowMA = 1 Then
                                    XbarTypes(_pointIndex).Ewmaxbar = -1.7E+308
                                    XbarTypes(_pointIndex).ExLimits.Upper = -1.7E+308
                                    XbarTypes(_pointIndex).ExLimits.Lower = -1.7E+308
                                End If

                                If _parameters.ShowEwmaXbar = 1 Then
                                    XbarTypes(_pointIndex).Ewmaxbar = -1.7E+308
                                    XbarTypes(_pointIndex).ExLimits.Upper = -1.7E+308
                                    XbarTypes(_pointIndex).ExLimits.Lower = -1.7E+308
                                End If

                                If _parameters.ShowEwmaR = 1 Then
                                    XbarTypes(_pointIndex).EwmaRbar = -1.7E+308
                                    XbarTypes(_pointIndex).ErLimits.Upper = -1.7E+308
                                    XbarTypes(_pointIndex).ErLimits.Lower = -1.7E+308
                                End If

                                'get the max and min for the y range
                                MathHelper.UpdateMinMax(XbarTypes(_pointIndex).Range, LowerEnvelope, UpperEnvelope)
                                MathHelper.UpdateMinMax(XbarTypes(_pointIndex).xbar, LowerSpecEnvelope, UpperSpecEnvelope)

                                ' Per-segment minimum and maximum counts and the overall MaxCount
                                ' follow the same rules as for grid input.
                                If _decimalPlaces2 > 0 And Index > 0 Then
                                    If _decimalPlaces2 < _parameters.mincount(Index) Then
                                        _parameters.mincount(Index) = _decimalPlaces2
                                    End If
                                End If

                                If _decimalPlaces2 > _parameters.MaxCount Then
                                    _parameters.MaxCount = _decimalPlaces2
                                End If

                                If Index > 0 AndAlso _decimalPlaces2 > _groupIds(Index) Then
                                    _groupIds(Index) = _decimalPlaces2
                                End If

                                If Index > 0 Then
                                    _rankIndexes(Index) = _rankIndexes(Index) + 1
                                End If

                                ' The deviation pass is the same as in the grid branch, with
                                ' presence taken from _valueRecords instead of _visibleSeries.
                                If _decimalPlaces2 > 1 Then
                                    If Index > 0 Then
                                        _sortedIndexes(Index) = _sortedIndexes(Index) + 1
                                    End If

                                    _subgroupCount = 0
                                    XbarTypes(_pointIndex).StandardDeviation = 0

                                    For _lineCount = 1 To _parameters.NumVars
                                        If _valueRecords(_lineCount).IsMissing = False Then
                                            _baseline = _histogramEdges(_lineCount) - _upperControl
                                            _baseline = _baseline * _baseline

                                            XbarTypes(_pointIndex).SSTotal = XbarTypes(_pointIndex).SSTotal + _baseline
                                            If Index > 0 Then
                                                _jitterValues(Index) = _jitterValues(Index) + _baseline
                                            End If
                                            XbarTypes(_pointIndex).StandardDeviation = XbarTypes(_pointIndex).StandardDeviation + _baseline

                                            If _subgroupCount = 1 Then
                                                XbarTypes(_pointIndex).SsTotalCount = XbarTypes(_pointIndex).SsTotalCount + 1
                                                If Index > 0 Then
                                                    _xCoordinates(Index) = _xCoordinates(Index) + 1
                                                End If
                                            End If
                                            _subgroupCount = 1
                                        End If
                                    Next _lineCount
                                    'standard deviations for each segment
                                    If XbarTypes(_pointIndex).StandardDeviation > 0 Then
                                        ' A zero sum of squares leaves StandardDeviation at 0 and
                                        ' adds nothing to the pooled sums or the deviation
                                        ' envelope.
                                        XbarTypes(_pointIndex).StandardDeviation = Math.Sqrt(XbarTypes(_pointIndex).StandardDeviation / (_decimalPlaces2 - 1))
                                        If Index > 0 Then
                                            _yCoordinates(Index) = _yCoordinates(Index) +
                                                XbarTypes(_pointIndex).StandardDeviation * XbarTypes(_pointIndex).StandardDeviation * (_decimalPlaces2 - 1)
                                            _colorValues(Index) = _colorValues(Index) + (_decimalPlaces2 - 1)
                                        End If

                                        MathHelper.UpdateMinMax(XbarTypes(_pointIndex).StandardDeviation, _sdMin, _sdMax)
                                        If Index > 0 Then
                                            _baselineSeries(Index) = _baselineSeries(Index) + XbarTypes(_pointIndex).StandardDeviation
                                        End If
                                    End If

                                Else
                                    'Store values in arrays for subgroup size =1 only
                                    If _valueRecords(1).IsMissing = False Then
                                        ' The single value is counted into the segment's count,
                                        ' sum and sum of squares only when its first record is
                                        ' present.
                                        If Index > 0 Then
                                            _sectionMeans(Index) = _sectionMeans(Index) + 1
                                            _sectionSigmas(Index) = _sectionSigmas(Index) + _histogramEdges(1)
                                            _sectionRanges(Index) = _sectionRanges(Index) + _histogramEdges(1) * _histogramEdges(1)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next _currentRow

                ' With only single-value subgroups, calculation method 1 or 3 and a row before
                ' First, the first variable of that earlier row is kept in _xbarBeforeFirst. This
                ' lets the first point get a moving range.
                If _parameters.MaxCount = 1 AndAlso (_parameters.CalcRows.Method = 1 Or _parameters.CalcRows.Method = 3) _
                    AndAlso _parameters.First > 1 Then
                    ReDim _footerCells(1)
                    ExportHelpers.ApplyRowValues(_parameters.First - 1, _labelIndex, _valueRecords, _footerCells,
                                                 _maxRunSize)
                    If _valueRecords(1).IsMissing = False Then
                        ' A missing earlier value stores the no-value marker, so no moving range
                        ' is taken for the first point.
                        _xbarBeforeFirst = CDbl(_footerCells(_valueRecords(1).VarNo))
                    Else
                        _xbarBeforeFirst = -1.7E+308
                    End If
                End If
            End If

            'get variable limits
            If _layoutRows <> 0 Then
                ' _violationFlags starts at Last and takes the smallest row per segment;
                ' _groupSizes starts at 0 and takes the largest. Abs(Segment) also counts rows
                ' outside segment k's range toward k. Rows 18, 22 and 45 with segments 1, 2 and -2
                ' give segment 2 the span 22..45.
                ReDim _violationFlags(SampleCount)
                For Index = 1 To SampleCount
                    _violationFlags(Index) = _parameters.Last
                Next Index
                ReDim _groupSizes(SampleCount)
                For _pointIndex = 1 To _parameters.obscount
                    Index = Math.Abs(XbarTypes(_pointIndex).Segment)
                    If Index > 0 Then
                        _currentRow = XbarTypes(_pointIndex).Row

                        If _currentRow > _groupSizes(Index) Then
                            _groupSizes(Index) = _currentRow
                        End If
                        If _currentRow < _violationFlags(Index) Then
                            _violationFlags(Index) = _currentRow
                        End If
                    End If
                Next _pointIndex

            End If

            'End the status message and exit if no data (Maxcount = 0)
            AppHelpers.Tick()

            ' With no point holding a value there is nothing to chart, so the message from
            ' _messages is set and the method stops.
            If _parameters.MaxCount <= 0 Or _parameters.obscount < 1 Then
                _errorMessage = _messages(117)
                Exit Sub
            End If

            ' XbarTypes is cut to the number of points, so its upper bound equals obscount for the
            ' methods called at the end.
            ReDim Preserve XbarTypes(_parameters.obscount)

            ' Each segment turns its sums into center lines and sigma values. CenterTable(Index,
            ' 1) must still hold the raw sum when the center line is computed, because the copy at
            ' the end of this iteration overwrites it.
            For Index = 1 To SampleCount

                'Calculate means for each segment and variable
                'construct x bar chart and r chart limits.
                If _parameters.MaxCount > 1 Then

                    ' These constants depend only on MaxCount, so every segment gets the same
                    ' values. When every subgroup has a single value, the constants for size 2 are
                    ' used, matching moving ranges taken over two points.
                    CombinedFactor = MathHelper2.LookupDivisor(_parameters.MaxCount, DivisorTable)
                    _d3Constant = MathHelper2.LookupCoefficient(_parameters.MaxCount, CoefficientTable)
                    CenterSigmaTerm = MathHelper2.C4OfSize(_parameters.MaxCount)

                    _parameters.FirstMeanConstant = MathHelper2.MeanConstant(_parameters.MaxCount, CenterSigmaTerm)
                Else
                    'Only one element summary is present so it has to be dealt
                    'with differently
                    'Factors are calculated with max# = 2

                    CombinedFactor = MathHelper2.LookupDivisor(2, DivisorTable)
                    _d3Constant = MathHelper2.LookupCoefficient(2, CoefficientTable)

                    CenterSigmaTerm = MathHelper2.C4OfSize(2)

                    _parameters.FirstMeanConstant = MathHelper2.MeanConstant(2, CenterSigmaTerm)
                End If


                ' With more than one degree of freedom, _ellipseAngles gets the sum of squared
                ' deviations over the degrees of freedom. In report mode 1, _gridOffsets(Index, 1)
                ' gets the pooled deviation. Subgroups 2, 4, 6 and 1, 3 give (8 + 2) / 3 = 3.33
                ' and sqrt(10 / 3) = 1.83.
                If _xCoordinates(Index) > 1 Then

                    _ellipseAngles(Index) = _jitterValues(Index) / _xCoordinates(Index)
                    If _reportMode = 1 Then
                        _gridOffsets(Index, 1) = Math.Sqrt(_yCoordinates(Index) / _colorValues(Index))
                    End If
                Else
                    _ellipseAngles(Index) = 0.0#
                    _gridOffsets(Index, 1) = 0.0#
                End If

                ' For individual values the range chart is switched off. Each point's Range is
                ' replaced by the absolute change from the last point that has a mean.
                If _parameters.MaxCount = 1 Then
                    _parameters.RangeChart = 0
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(133))

                    _movingRangeCount = 0
                    _movingRangeSum = 0
                    ' The first comparison uses the stored row before First for methods 1 and 3.
                    ' Otherwise it starts from the no-value marker, so the first point has no
                    ' moving range.
                    If _parameters.CalcRows.Method = 1 Or _parameters.CalcRows.Method = 3 Then
                        If _parameters.First > 1 Then
                            _previousXbar = _xbarBeforeFirst
                        Else
                            _previousXbar = -1.7E+308
                        End If
                    Else
                        _previousXbar = -1.7E+308
                    End If
                    ' The walk covers all points, not only those of segment Index, so every
                    ' segment ends with the same average moving range. Means 5, 8 and 6 with no
                    ' earlier value give ranges (none), 3 and 2, and an average of 2.5.
                    For _pointIndex = 1 To _parameters.obscount
                        If _pointIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                        End If
                        _currentXbar = XbarTypes(_pointIndex).xbar
                        If _previousXbar <> -1.7E+308 And _currentXbar <> -1.7E+308 Then
                            _movingRangeCount = _movingRangeCount + 1
                            XbarTypes(_pointIndex).Range = Math.Abs(_previousXbar - _currentXbar)
                            MathHelper.UpdateMinMax(XbarTypes(_pointIndex).Range, LowerEnvelope, UpperEnvelope)
                            _movingRangeSum = _movingRangeSum + XbarTypes(_pointIndex).Range
                        Else
                            XbarTypes(_pointIndex).Range = -1.7E+308
                        End If
                        ' A point without a mean keeps the previous one, so the next moving range
                        ' bridges over it.
                        If _currentXbar <> -1.7E+308 Then _previousXbar = _currentXbar
                    Next _pointIndex
                    AppHelpers.Tick()

                    ' Without any moving range the average is 0 instead of a division by zero.
                    If _movingRangeCount > 0 Then
                        _averageMovingRange = _movingRangeSum / _movingRangeCount
                    Else
                        _averageMovingRange = 0
                    End If
                End If


                'Calculate the center line sbar and rbar
                If _cellIndexes(Index) > 0 Then
                    ' The center line is the segment's sum of values over its count of values, so
                    ' larger subgroups weigh more. Sums 12 over 3 values and 4 over 2 give 16 / 5
                    ' = 3.2.
                    _leftMatrix(Index, 1) = CenterTable(Index, 1) / _cellIndexes(Index)
                    _leftMatrix(Index, 2) = _leftMatrix(Index, 1)
                    _leftMatrix(Index, 3) = _leftMatrix(Index, 1)
                End If

                If _parameters.Count(Index) > 0 Then

                    If _parameters.MaxCount > 1 Then
                        ' Columns 1 to 3 of _correlationMatrix get the average range. _blendMatrix
                        ' columns 2 and 3 get the average deviation, divided by every subgroup
                        ' counted, including those with zero or no deviation. Column 1 takes the
                        ' pooled deviation.
                        _correlationMatrix(Index, 2) = _rawValues(Index) / _parameters.Count(Index)
                        _correlationMatrix(Index, 3) = _correlationMatrix(Index, 2)
                        _correlationMatrix(Index, 1) = _correlationMatrix(Index, 2)
                        _blendMatrix(Index, 3) = _baselineSeries(Index) / _parameters.Count(Index)
                        _blendMatrix(Index, 2) = _blendMatrix(Index, 3)
                        _blendMatrix(Index, 1) = _gridOffsets(Index, 1)
                    Else

                        ' For individual values every range column gets the average moving range
                        ' and the deviation averages are 0. Column 1 is set below from the spread
                        ' of the segment's single values.
                        _correlationMatrix(Index, 2) = _averageMovingRange
                        _correlationMatrix(Index, 3) = _averageMovingRange
                        _correlationMatrix(Index, 1) = _averageMovingRange

                        _blendMatrix(Index, 3) = 0
                        _blendMatrix(Index, 2) = 0

                        If _sectionMeans(Index) > 0 Then
                            ' _sectionSigmas is turned from a sum into the mean in place. The
                            ' variance is then the sum of squares minus n times the mean squared,
                            ' over n minus 1. Values 2, 4 and 6 give mean 4 and (56 - 48) / 2 = 4,
                            ' so a deviation of 2.
                            _sectionSigmas(Index) = _sectionSigmas(Index) / _sectionMeans(Index)
                            _blendMatrix(Index, 1) = _
                                (_sectionRanges(Index) - _
                                 _sectionSigmas(Index) * _sectionSigmas(Index) * _sectionMeans(Index)) / (_sectionMeans(Index) - 1)

                            ' A negative result from rounding, or a single value (where the
                            ' division is 0 / 0), is forced to 0 before the square root.
                            If _blendMatrix(Index, 1) < 0 OrElse _sectionMeans(Index) < 2 Then _blendMatrix(Index, 1) = 0

                            _blendMatrix(Index, 1) = Math.Sqrt(_blendMatrix(Index, 1))

                            _lowerLimit = MathHelper2.C4OfSize(_sectionMeans(Index))

                            ' _gridOffsets(Index, 1) gets that deviation divided by the factor
                            ' C4OfSize returns for the number of values.
                            _gridOffsets(Index, 1) = _blendMatrix(Index, 1) / _lowerLimit
                        End If
                    End If

                End If

                'get fixed sigma
                Select Case _chartKind
                    ' ColumnIndex picks the sigma column used after this loop in report mode 1.
                    ' Kind 0 takes column 2 or 3 by RangeChart, kind 1 column 1, and kinds 2 and 3
                    ' the known value in column 0. Any other kind keeps the previous value.
                    ' RangeChart is forced to 0 when MaxCount is 1, so kind 0 then takes column 2.
                    Case 0
                        If _parameters.RangeChart = 0 Then
                            ColumnIndex = 2
                        Else
                            ColumnIndex = 3
                        End If

                    Case 1
                        ColumnIndex = 1
                    Case 2, 3
                        ColumnIndex = 0
                End Select

                ' The factors computed at the top of this iteration are copied to the fields used
                ' in the column-0 and sigma steps below.
                CenterHistory = CenterSigmaTerm
                _parameters.ThirdMeanConstant = _d3Constant
                BaseScale = CombinedFactor

                'Set the known sigma value to be used in all calcs
                If _reportMode = 1 Then
                    ' No data column gives sigma 0. Stage type 0 uses one fixed sigma for all
                    ' segments. Otherwise each segment up to _sampleEnd has its own value, and
                    ' later segments reuse the entry at _sampleEnd.
                    If _dataColumnCount = 0 Then
                        _gridOffsets(Index, 0) = 0.0#
                    ElseIf _parameters.StageType = 0 Then
                        _gridOffsets(Index, 0) = _parameters.FixedSigma
                    ElseIf Index <= _sampleEnd Then
                        _gridOffsets(Index, 0) = _lowerBoundSeries(Index)
                    Else
                        _gridOffsets(Index, 0) = _lowerBoundSeries(_sampleEnd)
                    End If
                End If

                ' Column 0 gets the values implied by the known sigma. The range center is sigma
                ' times BaseScale. The deviation center is sigma itself when _stepSize is 1,
                ' otherwise sigma times CenterHistory.
                _correlationMatrix(Index, 0) = _gridOffsets(Index, 0) * BaseScale

                If _stepSize = 1 Then
                    _blendMatrix(Index, 0) = _gridOffsets(Index, 0)
                Else
                    _blendMatrix(Index, 0) = _gridOffsets(Index, 0) * CenterHistory
                End If


                'Set the known mean value to be used in all calcs
                If _reportMode = 1 Then
                    ' The known mean follows the same choice as the known sigma, with
                    ' FixedMeanInt, fixedxbar, _upperBoundSeries and _sampleStart in place of the
                    ' sigma fields.
                    If _parameters.FixedMeanInt = 0 Then
                        _leftMatrix(Index, 0) = 0.0#
                    ElseIf _parameters.StageType = 0 Then
                        _leftMatrix(Index, 0) = _parameters.fixedxbar
                    ElseIf Index <= _sampleStart Then
                        _leftMatrix(Index, 0) = _upperBoundSeries(Index)
                    Else
                        _leftMatrix(Index, 0) = _upperBoundSeries(_sampleStart)
                    End If
                End If

                'Set sigma value and all derived values for use in subsequent calculations
                AppHelpers.Tick()
                ' Column 0 of each output table gets the known values. Column 2 of _gridOffsets
                ' becomes the average range over BaseScale (4 over 2 gives 2), and column 3 the
                ' average deviation over CenterHistory.
                SigmaTable(Index, 0) = _gridOffsets(Index, 0)
                SubgroupTable(Index, 0) = _correlationMatrix(Index, 0)
                AltCenterTable(Index, 0) = _blendMatrix(Index, 0)
                CenterTable(Index, 0) = _leftMatrix(Index, 0)
                _gridOffsets(Index, 2) = _correlationMatrix(Index, 2) / BaseScale
                _gridOffsets(Index, 3) = _blendMatrix(Index, 3) / CenterHistory
                ' With subgroups of two or more, column 1 is the pooled deviation. For individual
                ' values it keeps the value set from the single-value deviation above.
                If _parameters.MaxCount > 1 Then _gridOffsets(Index, 1) = _blendMatrix(Index, 1)

                ' Columns 1 to 3 are copied into the public tables, so CenterTable(Index, 1) now
                ' holds the center line instead of the raw sum. SigmaTable gets the sigma values,
                ' SubgroupTable the range centers, AltCenterTable the deviation centers and
                ' CenterTable the means.
                For _lineCount = 1 To 3
                    SigmaTable(Index, _lineCount) = _gridOffsets(Index, _lineCount)
                    AltCenterTable(Index, _lineCount) = _blendMatrix(Index, _lineCount)
                    CenterTable(Index, _lineCount) = _leftMatrix(Index, _lineCount)
                    SubgroupTable(Index, _lineCount) = _correlationMatrix(Index, _lineCount)
                Next _lineCount
            Next Index

            'Open segmented
            If _reportMode = 1 Then
                ' In report mode 1, column 0 of _gridOffsets is replaced by the sigma column
                ' chosen through ColumnIndex. Column 0 of _leftMatrix gets the computed mean when
                ' no fixed mean is set. SigmaTable(Index, 0) keeps the known sigma copied earlier.
                For Index = 1 To SampleCount
                    _gridOffsets(Index, 0) = SigmaTable(Index, ColumnIndex)

                    If _parameters.FixedMeanInt = 0 Then
                        _leftMatrix(Index, 0) = CenterTable(Index, 1)
                    Else
                        _leftMatrix(Index, 0) = CenterTable(Index, 0)
                    End If
                Next Index
            End If

            ' Create Range String
            If _reportMode = 2 Then
                ' For several segments, each change of Segment between consecutive points appends
                ' a text piece with the number of the last point before the change. Negative
                ' segment values count as changes too. Segments 1, 1, 2, 2 append once, with 2.
                If SampleCount > 1 Then
                    Dim SegNo As Integer = 1
                    Dim RowNum As Integer
                    Dim LastRow As Integer
                    For RowNum = 1 To _parameters.obscount
                        If XbarTypes(RowNum).Segment <> SegNo Then
                            LastRow = RowNum - 1
                            _extraLabel = _extraLabel & StringTable2.GetText(50052) & LastRow.ToString() & StringTable2.GetText(820160)
                            SegNo = XbarTypes(RowNum).Segment
                        End If
                    Next RowNum
                Else
                    _extraLabel = ""
                End If
            End If

            'Calculate the output parameters for both Xbar and S and R charts
            _parameters.MAmin = 1.7E+308
            ' Each minimum starts at the largest value and each maximum at the smallest, so the
            ' first real value replaces it.
            _parameters.MAmax = -1.7E+308
            _parameters.xewmamin = 1.7E+308
            _parameters.xewmamax = -1.7E+308
            _parameters.REWMAmin = 1.7E+308
            _parameters.REWMAmax = -1.7E+308
            _rulerCount2 = 1

            ' ChartType is 1 before the first limit and run-count pair and 0 before the second, so
            ' the two CountRunExceptions calls differ only in that value. ComputeControlLimits
            ' runs last, after both pairs.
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
