' Builds per-subgroup statistics for a control chart and turns them into per-segment center and
' sigma estimates. It first takes the union of the calc and chart row ranges and sizes the
' per-segment arrays on _pointCount2, the number of calc segments. It then reads each data row,
' either from _cellGrid when InputType is 0 or through ApplyRowValues otherwise. For each row it
' stores the present values, mean, range, standard deviation and segment number in _points, and
' adds them into segment totals. After checking that at least one value was kept, it derives
' center and sigma tables per segment, using moving ranges when every subgroup holds one value,
' and finally calls the limit and run-exception routines in a fixed order. Failures set
' _errorMessage and leave the sub early.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder2

    '-------------------------------------------------------------------------------
	Private Sub BuildChart()
		'Purpose  : Initialize variables
		
		Dim i As Integer
		Dim segmentNo As Integer
		Dim obsIndex As Integer
		Dim lastObs As Integer
		
		' The span used below is the union of the calc and chart row ranges: First becomes the
		' smaller of the two first rows and Last the larger of the two last rows.
		Call ControlChartHelpers.ComputeRowRange(_barParams.RowStop, _barParams.CalcRows)
		
		Call ControlChartHelpers.ComputeRowRange(_barParams.RowStop, _barParams.ChartRows)
		
		_barParams.First = _barParams.CalcRows.First
		_barParams.Last = _barParams.CalcRows.Last
		
		If _barParams.ChartRows.Last > _barParams.Last Then
			_barParams.Last = _barParams.ChartRows.Last
		End If
		
		If _barParams.ChartRows.First < _barParams.First Then
			_barParams.First = _barParams.ChartRows.First
		End If
		
		' An empty or single-row span, such as First = 5 and Last = 5, stops here with message 116
		' before any array is sized, so every later step is skipped.
		If _barParams.Last <= _barParams.First Then
			_errorMessage = _messages(116)
			Exit Sub
		End If
		
		If _barParams.InputType = 0 Then
			'--- Initialize and assign the row selector type
			Call BuildSubgroups()
			
			'--- Initialize and assign column selector type
			Call BuildSubgroupsWithLabels()
			
			' For grid input, each subgroup member is one variable, so the value loops below run
			' over SubgroupSize positions.
			_barParams.NumVars = _barParams.SubgroupSize
			
		End If
		
		' Every per-segment array below is indexed 1.._pointCount2 by segment number. In the
		' (segment, 0..3) tables, column 0 later takes a fixed or stage value and columns 1 to 3
		' take alternative estimates.
		_pointCount2 = _barParams.CalcRows.NumSegments
		
		ReDim _residuals(_pointCount2)
		ReDim _xValues(_pointCount2)
		ReDim _yValues(_pointCount2)
		ReDim _pivotOrder(_pointCount2)
		ReDim _gridValues(_pointCount2)
		ReDim _centerFactors(_pointCount2, 3)
		ReDim _matrixB(_pointCount2, 3)
		ReDim _covariance(_pointCount2, 3)
		ReDim _xCoords(_pointCount2)
		ReDim _altCenterTable(_pointCount2, 3)
		ReDim _normalMatrix(_pointCount2, 3)
		ReDim _projection(_pointCount2, 3)
		ReDim _sampleSizes(_pointCount2, 3)
		ReDim _tableC(_pointCount2, 3)
		ReDim _rowWeights(_pointCount2)
		ReDim _leftSeries(_pointCount2)
		ReDim _rightSeries(_pointCount2)
		
		' _tableB and _matrixC are sized only when _modeIndex is 1.
		If _modeIndex = 1 Then
			ReDim _tableB(_pointCount2, 3)
			ReDim _matrixC(_pointCount2, 3)
		End If
		
		ReDim _lowerBounds(_pointCount2)
		ReDim _upperBounds(_pointCount2)
		ReDim _centerTable(_pointCount2, 3)
		ReDim _matrixE(_pointCount2, 3)
		ReDim _orderMap(_pointCount2)
		ReDim _columnIndexes(_pointCount2)
		
		' Indexed by variable position rather than by segment, this holds the current row's values
		' so the second pass can form squared deviations from the row mean.
		ReDim _offsetValues(_barParams.NumVars)
		
		ReDim _barParams.mincount(_pointCount2)
		
		ReDim _barParams.XCenter(_pointCount2)
		ReDim _barParams.XSigma(_pointCount2)
		
		ReDim _barParams.arbar(_pointCount2)
		ReDim _barParams.axbar(_pointCount2)
		ReDim _barParams.brbar(_pointCount2)
		ReDim _barParams.bxbar(_pointCount2)
		
		ReDim _barParams.rcenter(_pointCount2)
		ReDim _barParams.rsigma(_pointCount2)
		
		ReDim _barParams.Mean(_pointCount2)
		ReDim _barParams.Sigma(_pointCount2)
		
		ReDim _barParams.capcount(_pointCount2)
		ReDim _barParams.cl3Lower(_pointCount2)
		ReDim _barParams.cl3upper(_pointCount2)
		ReDim _barParams.cl4lower(_pointCount2)
		ReDim _barParams.cl4upper(_pointCount2)
		
		ReDim _barParams.PrcntUs(_pointCount2)
		ReDim _barParams.PrcntLs(_pointCount2)
		
		ReDim _barParams.bin(_pointCount2, 7)
		ReDim _barParams.bincount(_pointCount2, 7)
		
		ReDim _barParams.cpk1(_pointCount2)
		ReDim _barParams.cpk2(_pointCount2)
		ReDim _barParams.cpk(_pointCount2)
		ReDim _barParams.CpValues(_pointCount2)
		ReDim _barParams.ztarget(_pointCount2)
		ReDim _barParams.zlower(_pointCount2)
		ReDim _barParams.zupper(_pointCount2)
		ReDim _barParams.cpLower(_pointCount2)
		ReDim _barParams.cpUpper(_pointCount2)
		ReDim _barParams.cpkLower(_pointCount2)
		ReDim _barParams.cpkUpper(_pointCount2)
		
		ReDim _barParams.Freq(_pointCount2, 10)
		
		ReDim _barParams.xbarLow(_pointCount2)
		ReDim _barParams.xbarUp(_pointCount2)
		ReDim _barParams.sbarLow(_pointCount2)
		ReDim _barParams.sbarUp(_pointCount2)
		ReDim _barParams.rbarLow(_pointCount2)
		ReDim _barParams.rbarUp(_pointCount2)
		
		ReDim _barParams.Count(_pointCount2)
		ReDim _rankOrder(_pointCount2)
		ReDim _ranks(_pointCount2)
		ReDim _tieCounts(_pointCount2)
		' _bufferC gets 1000 + 1 slots, and _flagJ is reset for this build.
		_sampleOffset = 1000
		_flagJ = 0
		ReDim _bufferC(_sampleOffset)
		' Plot extremes start at opposite ends of the Double range so the first value passed to
		' UpdateMinMax can replace both. The same -1.7E+308 is also used below as the marker for a
		' value that is not set.
		_rangePlotMin = 1.7E+308
		_rangePlotMax = -1.7E+308
		_meanPlotMin = _rangePlotMin
		_meanPlotMax = _rangePlotMax
		_zScore = 1.7E+308
		_rawScore = -1.7E+308
		' Each segment's smallest subgroup size starts at the full width and can only be lowered
		' by the check after each row.
		For _chartIndex = 1 To _pointCount2
			_barParams.mincount(_chartIndex) = _barParams.NumVars
		Next 
		
		_barParams.MaxCount = 0
		' _threshold and _tolerance hold the minimum and maximum over every individual value read,
		' in any segment.
		_tolerance = -1.7E+308
		_threshold = 1.7E+308
		
		Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(34))
		
		If _barParams.InputType = 0 Then
			'------------- Processing data with rows across by subgroup
			ReDim _rowValues(_barParams.SubgroupSize)
			' obscount counts only kept rows, so _points, _names and _categories are filled
			' densely from index 1 even when rows are skipped.
			_barParams.obscount = 0
			ReDim _points(_columnCount)
			ReDim _names(_columnCount)
			ReDim _categories(_columnCount)
			For i = 1 To _columnCount
				
				' Re-sizing per row resets every flag to False before the helper marks this row's
				' missing positions.
				ReDim _flags(_barParams.SubgroupSize)
				' Every 1000 rows the UI is ticked and a progress note carrying the row number is
				' appended.
				If i Mod 1000 = 0 Then
					Call AppHelpers.Tick()
					Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(874208) & i)
				End If
				
				' After this call, _flags(k) = True marks value k of row i as missing, _rowValues
				' holds the row's values, and _binCount is the missing count compared against
				' SubgroupSize.
				Call ExportHelpers.CollectMissingFlags(i, _barParams.SubgroupSize, _cellGrid, _flags, _rowValues, _binCount)
				
				If _binCount <> 0 Then
					' A missing label cell is taken back out of the missing count, so a missing
					' label alone does not bring a row closer to being dropped.
					If _barParams.LabelVar > 0 Then
						If _valueSetA(_anchorCol).IsMissing Then
							_binCount = _binCount - 1
						End If
					End If
				End If
				
				' A row is kept only while fewer than all members are missing: with SubgroupSize
				' 5, a count of 5 skips the row and a count of 4 keeps it with one value.
				If _binCount < _barParams.SubgroupSize Then
					_barParams.obscount = _barParams.obscount + 1
					_currentRow = _barParams.obscount
					_points(_barParams.obscount).Row = i
					_points(_barParams.obscount).Segment = -1
					
					' The last segment whose first row is at or before i decides the number. It is
					' positive if i is inside that segment and negative if past its end. A row
					' before every segment keeps -1. For segments 1..10 and 21..30, row 5 gives 1,
					' row 15 gives -1, row 25 gives 2 and row 35 gives -2.
					For _dataRows = 1 To _barParams.CalcRows.NumSegments
						
						If _barParams.CalcRows.rFirst(_dataRows) <= i Then
							If i <= _barParams.CalcRows.RLast(_dataRows) Then
								_points(_barParams.obscount).Segment = _dataRows
							Else
								
								_points(_barParams.obscount).Segment = -_dataRows
							End If
						End If
					Next
					
					_chartIndex = _points(_barParams.obscount).Segment
					_points(_barParams.obscount).Missing = _binCount
					If _barParams.LabelVar > 0 Then
						' The label sits in the column just after the subgroup values. An empty
						' cell falls back to the row number as text.
						_rangeHeading = _cellGrid(i, _barParams.SubgroupSize + 1)
						If _rangeHeading > "" Then
							_names(_barParams.obscount) = _rangeHeading
						Else
							_names(_barParams.obscount) = Format(i, "")
						End If
					Else
						_names(_barParams.obscount) = Format(i, "")
					End If
					If _barParams.PointLabelVar > 0 Then
						' The point label sits two columns after the subgroup values; an empty
						' cell leaves the category blank.
						_rangeHeading = _cellGrid(i, _barParams.SubgroupSize + 2)
						If _rangeHeading > "" Then
							_categories(_barParams.obscount) = _rangeHeading
						Else
							_categories(_barParams.obscount) = ""
						End If
					Else
						_categories(_barParams.obscount) = ""
					End If
					' These are per-row accumulators: _rowCount is the number of present values,
					' _lineOffset is their sum (later the mean), and _deviation and _targetValue
					' are the row's minimum and maximum.
					_rowCount = 0
					_lineOffset = 0
					_deviation = 1.7E+308
					_targetValue = -1.7E+308
					' RawData is sized for every variable and then trimmed to _rowCount, so
					' present values end up packed at 1.._rowCount with gaps removed.
					ReDim Preserve _points(_currentRow).RawData(_barParams.NumVars)
					For _dataRows = 1 To _barParams.NumVars
						If _flags(_dataRows) = False Then
							_axisMin = _rowValues(_dataRows)
							_offsetValues(_dataRows) = _axisMin
							Call MathHelper.UpdateMinMax(_axisMin, _threshold, _tolerance)
							Call MathHelper.UpdateMinMax(_axisMin, _deviation, _targetValue)
							_lineOffset = _lineOffset + _offsetValues(_dataRows)
							_rowCount = _rowCount + 1
							_points(_currentRow).RawData(_rowCount) = _axisMin
						End If
					Next
					_points(_currentRow).NumRawData = _rowCount
					ReDim Preserve _points(_currentRow).RawData(_rowCount)
					' Range is the maximum minus the minimum of the present values: 4, 7, 5 gives
					' 3, and a single value gives 0.
					_points(_currentRow).Range = _targetValue - _deviation
					' Only rows inside a segment feed its totals: the subgroup count, the total
					' values (_pivotOrder), the sum of values (_centerTable column 1) and the sum
					' of ranges (_gridValues).
					If _chartIndex > 0 Then
						_barParams.Count(_chartIndex) = _barParams.Count(_chartIndex) + 1
						_pivotOrder(_chartIndex) = _pivotOrder(_chartIndex) + _rowCount
						_centerTable(_chartIndex, 1) = _centerTable(_chartIndex, 1) + _lineOffset
						_gridValues(_chartIndex) = _gridValues(_chartIndex) + _points(_currentRow).Range
						
					End If
					
					_points(_currentRow).Count = _rowCount
					' The sum becomes the subgroup mean: 4, 7, 5 gives 16 / 3 ≈ 5.33.
					_lineOffset = _lineOffset / _rowCount
					
					
					_points(_currentRow).xbar = _lineOffset
					
					' --- Initialize XbarType for xbar Chart
					If _barParams.ShowMA = 1 Then
						' The moving-average value and its limits start at the not-set marker.
						' ShowMA and ShowEwmaXbar write the same three fields.
						_points(_currentRow).Ewmaxbar = -1.7E+308
						_points(_currentRow).ExLimits.Upper = -1.7E+308
						_points(_currentRow).ExLimits.Lower = -1.7E+308
						
					End If
					
					If _barParams.ShowEwmaXbar = 1 Then
						_points(_currentRow).Ewmaxbar = -1.7E+308
						_points(_currentRow).ExLimits.Upper = -1.7E+308
						_points(_currentRow).ExLimits.Lower = -1.7E+308
					End If
					
					' --- Initialize XbarType for R Chart
					If _barParams.ShowEwmaR = 1 Then
						' The range EWMA value and its limits start at the not-set marker.
						_points(_currentRow).EwmaRbar = -1.7E+308
						_points(_currentRow).ErLimits.Upper = -1.7E+308
						_points(_currentRow).ErLimits.Lower = -1.7E+308
						
					End If
					
					' Plot extremes take in every kept row, including rows outside any segment.
					Call MathHelper.UpdateMinMax(_points(_currentRow).Range, _rangePlotMin, _rangePlotMax)
					Call MathHelper.UpdateMinMax(_points(_currentRow).xbar, _meanPlotMin, _meanPlotMax)
					
					' Per segment, mincount tracks the smallest non-empty subgroup and _rankOrder
					' the largest. MaxCount is the largest subgroup over all rows, and it decides
					' the individuals branch later.
					If (_rowCount > (0) And _chartIndex > 0) Then
						If (_rowCount < _barParams.mincount(_chartIndex)) Then _barParams.mincount(_chartIndex) = _rowCount
					End If
					
					If _rowCount > _barParams.MaxCount Then
						_barParams.MaxCount = _rowCount
					End If
					
					If _chartIndex > 0 Then
						If _rowCount > _rankOrder(_chartIndex) Then _rankOrder(_chartIndex) = _rowCount
					End If
					
					If _chartIndex > 0 Then
						_columnIndexes(_chartIndex) = _columnIndexes(_chartIndex) + 1
					End If
					
					' Only subgroups with two or more values get a standard deviation, and
					' _orderMap counts them per segment.
					If _rowCount > 1 Then
						If _chartIndex > 0 Then _orderMap(_chartIndex) = _orderMap(_chartIndex) + 1
						_labelCount = 0
						_points(_currentRow).StandardDeviation = 0
						For _dataRows = 1 To _barParams.NumVars
							If _flags(_dataRows) = False Then
								' Each present value's squared deviation from the row mean goes
								' into the row's sum of squares and the segment's _leftSeries.
								_rulerSpacing = _offsetValues(_dataRows) - _lineOffset
								_rulerSpacing = _rulerSpacing * _rulerSpacing
								_points(_currentRow).SSTotal = _points(_currentRow).SSTotal + _rulerSpacing
								If _chartIndex > 0 Then
									_leftSeries(_chartIndex) = _leftSeries(_chartIndex) + _rulerSpacing
								End If
								
								_points(_currentRow).StandardDeviation = _points(_currentRow).StandardDeviation + _rulerSpacing
								' _labelCount marks values after the first, so SsTotalCount and
								' the segment's _rightSeries gain n - 1 per subgroup, which is the
								' degrees of freedom: three values add 2.
								If _labelCount = 1 Then
									_points(_currentRow).SsTotalCount = _points(_currentRow).SsTotalCount + 1
									If _chartIndex > 0 Then _rightSeries(_chartIndex) = _rightSeries(_chartIndex) + 1
								End If
								_labelCount = 1
							End If
						Next
						' Sample deviation is sqrt(SS / (n - 1)). For 4, 7, 5, SS is about 4.667,
						' giving sqrt(2.333) ≈ 1.528. When all values are equal, SS is 0, so the
						' deviation stays 0 and the segment sums below are not updated.
						If _points(_currentRow).StandardDeviation > 0 Then
							_points(_currentRow).StandardDeviation = System.Math.Sqrt(_points(_currentRow).StandardDeviation / (_rowCount - 1))
							If _chartIndex > 0 Then
								' s² × (n - 1) restores SS, so _upperBounds holds pooled SS and
								' _lowerBounds pooled degrees of freedom for the pooled sigma
								' taken later.
								_upperBounds(_chartIndex) = _upperBounds(_chartIndex) + _points(_currentRow).StandardDeviation * _points(_currentRow).StandardDeviation * (_rowCount - 1)
								_lowerBounds(_chartIndex) = _lowerBounds(_chartIndex) + (_rowCount - 1)
							End If
							Call MathHelper.UpdateMinMax(_points(_currentRow).StandardDeviation, _zScore, _rawScore)
							
							If _chartIndex > 0 Then
								_xCoords(_chartIndex) = _xCoords(_chartIndex) + _points(_currentRow).StandardDeviation
							End If
						End If
					Else
						' For one-value subgroups, the segment keeps the count, sum and sum of
						' squares of variable 1 for the individuals sigma. This happens only when
						' variable 1 is the one present.
						If _flags(1) = False Then
							If _chartIndex > 0 Then
								_xValues(_chartIndex) = _xValues(_chartIndex) + 1
								_residuals(_chartIndex) = _residuals(_chartIndex) + _offsetValues(1)
								_yValues(_chartIndex) = _yValues(_chartIndex) + _offsetValues(1) * _offsetValues(1)
							End If
						End If
						
					End If
					
				End If
			Next 
		Else
			' Row-oriented input walks source rows First..Last directly, so the point arrays are
			' sized by the last row number.
			ReDim _rowValues(_sampleSize)
			_barParams.obscount = 0
			ReDim _points(_barParams.Last)
			ReDim _names(_barParams.Last)
			ReDim _categories(_barParams.Last)
			For _decimalIndex = _barParams.First To _barParams.Last
				If _decimalIndex Mod 1000 = 0 Then
					Call AppHelpers.Tick()
                    Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _decimalIndex)
				End If
				
				' A row is read only if TryAdvance accepts it and RowInUse reports it in use.
				If ConditionChecker.TryAdvance(_decimalIndex) Then
					_isDirty = ControlChartHelpers.RowInUse(_decimalIndex, _barParams)
					If _isDirty Then
                        Call ExportHelpers.ApplyRowValues(_decimalIndex, _anchorCol, _valueSetA, _rowValues, _binCount)
                        ' A zero count means nothing was reported missing. Otherwise, missing
                        ' label and point-label cells are removed from the count so that only data
                        ' values decide whether the row is dropped.
                        If _binCount = 0 Then ' no implied missing from the data string
                        Else
                            If _barParams.LabelVar > 0 Then
                                If _valueSetA(_printCopies).IsMissing Then
                                    _binCount = _binCount - 1
                                End If
                            End If
                            If _barParams.PointLabelVar > 0 Then
                                If _valueSetA(_exportFormat).IsMissing Then
                                    _binCount = _binCount - 1
                                End If
                            End If
                        End If

                        ' The same keep rule as the grid path applies, measured against NumVars.
                        If _binCount < _barParams.NumVars Then
                            _barParams.obscount = _barParams.obscount + 1
                            _currentRow = _barParams.obscount
                            _points(_barParams.obscount).Row = _decimalIndex
                            _points(_barParams.obscount).Segment = -1

                            For _dataRows = 1 To _barParams.CalcRows.NumSegments

                                If _barParams.CalcRows.rFirst(_dataRows) <= _decimalIndex Then
                                    If _decimalIndex <= _barParams.CalcRows.RLast(_dataRows) Then
                                        _points(_barParams.obscount).Segment = _dataRows
                                    Else

                                        _points(_barParams.obscount).Segment = -_dataRows
                                    End If
                                End If
                            Next

                            _chartIndex = _points(_barParams.obscount).Segment
                            _points(_barParams.obscount).Missing = _binCount
                            If _barParams.LabelVar > 0 Then
                                ' Labels come from the row's own values at the LabelVar and
                                ' PointLabelVar positions instead of fixed grid columns.
                                _rangeHeading = _rowValues(_barParams.LabelVar)
                                If _rangeHeading > "" Then
                                    _names(_barParams.obscount) = _rangeHeading
                                Else
                                    _names(_barParams.obscount) = Format(_decimalIndex, "")
                                End If
                            Else
                                _names(_barParams.obscount) = Format(_decimalIndex, "")
                            End If
                            If _barParams.PointLabelVar > 0 Then
                                _rangeHeading = _rowValues(_barParams.PointLabelVar)
                                If _rangeHeading > "" Then
                                    _categories(_barParams.obscount) = _rangeHeading
                                Else
                                    _categories(_barParams.obscount) = ""
                                End If
                            Else
                                _categories(_barParams.obscount) = ""
                            End If
                            _rowCount = 0
                            _lineOffset = 0
                            _deviation = 1.7E+308
                            _targetValue = -1.7E+308
                            ReDim Preserve _points(_currentRow).RawData(_barParams.NumVars)
                            For _dataRows = 1 To _barParams.NumVars
                                If _valueSetA(_dataRows).IsMissing = False Then
                                    ' Variable k's value is fetched through its VarNo, but
                                    ' _offsetValues stays indexed by k so the deviation pass lines
                                    ' up with the IsMissing test.
                                    _axisMin = _rowValues(_valueSetA(_dataRows).VarNo)
                                    _offsetValues(_dataRows) = _axisMin
                                    Call MathHelper.UpdateMinMax(_axisMin, _threshold, _tolerance)
                                    Call MathHelper.UpdateMinMax(_axisMin, _deviation, _targetValue)
                                    _lineOffset = _lineOffset + _offsetValues(_dataRows)
                                    _rowCount = _rowCount + 1
                                    _points(_currentRow).RawData(_rowCount) = _axisMin
                                End If
                            Next
                            _points(_currentRow).NumRawData = _rowCount
                            ReDim Preserve _points(_currentRow).RawData(_rowCount)
                            _points(_currentRow).Range = _targetValue - _deviation
                            If _chartIndex > 0 Then
                                _barParams.Count(_chartIndex) = _barParams.Count(_chartIndex) + 1
                                _pivotOrder(_chartIndex) = _pivotOrder(_chartIndex) + _rowCount
                                _centerTable(_chartIndex, 1) = _centerTable(_chartIndex, 1) + _lineOffset
                                _gridValues(_chartIndex) = _gridValues(_chartIndex) + _points(_currentRow).Range

                            End If

                            _points(_currentRow).Count = _rowCount
                            _lineOffset = _lineOffset / _rowCount


                            _points(_currentRow).xbar = _lineOffset

                            ' --- Initialize XbarType for xbar Chart
                            If _barParams.ShowMA = 1 Then
                                _points(_currentRow).Ewmaxbar = -1.7E+308
                                _points(_currentRow).ExLimits.Upper = -1.7E+308
                                _points(_currentRow).ExLimits.Lower = -1.7E+308

                            End If

                            If _barParams.ShowEwmaXbar = 1 Then
                                _points(_currentRow).Ewmaxbar = -1.7E+308
                                _points(_currentRow).ExLimits.Upper = -1.7E+308
                                _points(_currentRow).ExLimits.Lower = -1.7E+308
                            End If

                            ' --- Initialize XbarType for R Chart
                            If _barParams.ShowEwmaR = 1 Then
                                _points(_currentRow).EwmaRbar = -1.7E+308
                                _points(_currentRow).ErLimits.Upper = -1.7E+308
                                _points(_currentRow).ErLimits.Lower = -1.7E+308

                            End If

                            Call MathHelper.UpdateMinMax(_points(_currentRow).Range, _rangePlotMin, _rangePlotMax)
                            Call MathHelper.UpdateMinMax(_points(_currentRow).xbar, _meanPlotMin, _meanPlotMax)

                            If (_rowCount > (0) And _chartIndex > 0) Then
                                If (_rowCount < _barParams.mincount(_chartIndex)) Then _barParams.mincount(_chartIndex) = _rowCount
                            End If

                            If _rowCount > _barParams.MaxCount Then
                                _barParams.MaxCount = _rowCount
                            End If

                            If _chartIndex > 0 Then
                                If _rowCount > _rankOrder(_chartIndex) Then _rankOrder(_chartIndex) = _rowCount
                            End If

                            If _chartIndex > 0 Then
                                _columnIndexes(_chartIndex) = _columnIndexes(_chartIndex) + 1
                            End If

                            If _rowCount > 1 Then
                                If _chartIndex > 0 Then _orderMap(_chartIndex) = _orderMap(_chartIndex) + 1
                                _labelCount = 0
                                _points(_currentRow).StandardDeviation = 0
                                For _dataRows = 1 To _barParams.NumVars
                                    If _valueSetA(_dataRows).IsMissing = False Then
                                        _rulerSpacing = _offsetValues(_dataRows) - _lineOffset
                                        _rulerSpacing = _rulerSpacing * _rulerSpacing
                                        _points(_currentRow).SSTotal = _points(_currentRow).SSTotal + _rulerSpacing
                                        If _chartIndex > 0 Then
                                            _leftSeries(_chartIndex) = _leftSeries(_chartIndex) + _rulerSpacing
                                        End If

                                        _points(_currentRow).StandardDeviation = _points(_currentRow).StandardDeviation + _rulerSpacing
                                        If _labelCount = 1 Then
                                            _points(_currentRow).SsTotalCount = _points(_currentRow).SsTotalCount + 1
                                            If _chartIndex > 0 Then _rightSeries(_chartIndex) = _rightSeries(_chartIndex) + 1
                                        End If
                                        _labelCount = 1
                                    End If
                                Next
                                If _points(_currentRow).StandardDeviation > 0 Then
                                    _points(_currentRow).StandardDeviation = System.Math.Sqrt(_points(_currentRow).StandardDeviation / (_rowCount - 1))
                                    If _chartIndex > 0 Then
                                        _upperBounds(_chartIndex) = _upperBounds(_chartIndex) + _points(_currentRow).StandardDeviation * _points(_currentRow).StandardDeviation * (_rowCount - 1)
                                        _lowerBounds(_chartIndex) = _lowerBounds(_chartIndex) + (_rowCount - 1)
                                    End If
                                    Call MathHelper.UpdateMinMax(_points(_currentRow).StandardDeviation, _zScore, _rawScore)

                                    If _chartIndex > 0 Then
                                        _xCoords(_chartIndex) = _xCoords(_chartIndex) + _points(_currentRow).StandardDeviation
                                    End If
                                End If
                            Else
                                If _valueSetA(1).IsMissing = False Then
                                    If _chartIndex > 0 Then
                                        _xValues(_chartIndex) = _xValues(_chartIndex) + 1
                                        _residuals(_chartIndex) = _residuals(_chartIndex) + _offsetValues(1)
                                        _yValues(_chartIndex) = _yValues(_chartIndex) + _offsetValues(1) * _offsetValues(1)
                                    End If
                                End If

                            End If
                        End If
					End If
				End If
			Next 
		End If
		
		' Per segment, this finds the lowest and highest source row among the kept observations.
		' Abs folds rows past a segment's end into that segment. The minimum starts at Last and
		' the maximum at 0.
		If _hasExtraRows <> 0 Then
			ReDim _groupIndices(_pointCount2)
			For _chartIndex = 1 To _pointCount2
				_groupIndices(_chartIndex) = _barParams.Last
			Next 
			ReDim _colIndices(_pointCount2)
			For _currentRow = 1 To _barParams.obscount
				_chartIndex = System.Math.Abs(_points(_currentRow).Segment)
				If _chartIndex > 0 Then
					_decimalIndex = _points(_currentRow).Row
					If _decimalIndex > _colIndices(_chartIndex) Then
						_colIndices(_chartIndex) = _decimalIndex
					End If
					If _decimalIndex < _groupIndices(_chartIndex) Then
						_groupIndices(_chartIndex) = _decimalIndex
					End If
				End If
			Next 
		End If
		
		
		Call AppHelpers.Tick()
		
		' Failing here means no row kept a value; the sub reports message 117 before any limit is
		' built.
		If _barParams.MaxCount <= 0 Or _barParams.obscount < 1 Then
			_errorMessage = _messages(117)
			Exit Sub
		End If
		' Trims the point array to the kept rows, so later loops can use its full length.
		ReDim Preserve _points(_barParams.obscount)
		
		
		' The factors depend only on MaxCount, which is global, so every segment gets the same
		' values. Single-value data uses size 2, the span of one moving range.
		For _chartIndex = 1 To _pointCount2
			If _barParams.MaxCount > 1 Then
				
				_combinedSigma = MathHelper2.CalculateMeanFactor(_barParams.MaxCount, _sampleSums)
				_d3Value = MathHelper2.CalculateD3Factor(_barParams.MaxCount, _sampleMeans)
				_axisOffset = MathHelper2.CalculateC4Factor(_barParams.MaxCount)
				_barParams.FirstMeanConstant = MathHelper2.CalculateF1Factor(_barParams.MaxCount, _axisOffset)
			Else
				_combinedSigma = MathHelper2.CalculateMeanFactor(2, _sampleSums)
				_d3Value = MathHelper2.CalculateD3Factor(2, _sampleMeans)
				_axisOffset = MathHelper2.CalculateC4Factor(2)
				_barParams.FirstMeanConstant = MathHelper2.CalculateF1Factor(2, _axisOffset)
				
			End If
			
            
			' With more than one degree of freedom, _rowWeights is the pooled variance SS / df and
			' _tableB column 1 is the pooled sigma. For example, two subgroups of 3 with SS 4 and
			' 6 give 10 / 4 = 2.5 and sqrt(2.5) ≈ 1.58.
			If _rightSeries(_chartIndex) > 1 Then
				_rowWeights(_chartIndex) = _leftSeries(_chartIndex) / _rightSeries(_chartIndex)
				If _modeIndex = 1 AndAlso _lowerBounds(_chartIndex) > 0 Then _tableB(_chartIndex, 1) = System.Math.Sqrt(_upperBounds(_chartIndex) / _lowerBounds(_chartIndex))
			Else
				_rowWeights(_chartIndex) = 0
				_tableB(_chartIndex, 1) = 0
			End If
			
            
			' When every subgroup holds one value, ranges are replaced by moving ranges between
			' consecutive kept points. This runs over all points, not just this segment, so each
			' segment gets the same _averageMovingRange.
			If _barParams.MaxCount = 1 Then
				_barParams.RangeChart = 0
				
				Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(133))
				_movingRangeCount = 0
				_movingRangeSum = 0
				_previousXbar = -1.7E+308
				For _currentRow = 1 To _barParams.obscount
					If _currentRow Mod 1000 = 0 Then
						Call AppHelpers.Tick()
                        Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
					End If
					
					_currentXbar = _points(_currentRow).xbar
					
					' The first point, or a not-set mean, gets the not-set marker as its range,
					' and the previous mean carries over the gap. Means 5, 8, not set, 6 give
					' ranges not set, 3, not set and 2, with an average of 2.5.
					If _previousXbar <> -1.7E+308 And _currentXbar <> -1.7E+308 Then
						_movingRangeCount = _movingRangeCount + 1
						_points(_currentRow).Range = System.Math.Abs(_previousXbar - _currentXbar)
						
						Call MathHelper.UpdateMinMax(_points(_currentRow).Range, _rangePlotMin, _rangePlotMax)
						
						_movingRangeSum = _movingRangeSum + _points(_currentRow).Range
					Else
						_points(_currentRow).Range = -1.7E+308
					End If
					If _currentXbar <> -1.7E+308 Then
						_previousXbar = _currentXbar
					End If
				Next
				
				Call AppHelpers.Tick()
				
				If _movingRangeCount > 0 Then
					_averageMovingRange = _movingRangeSum / _movingRangeCount
				Else
					_averageMovingRange = 0
				End If
			End If
			
			If _pivotOrder(_chartIndex) > 0 Then
				' The grand mean is the sum of values over the number of values, copied into
				' columns 1 to 3. For example, 10 subgroups of 5 summing to 500 give 10.
				_matrixC(_chartIndex, 1) = _centerTable(_chartIndex, 1) / _pivotOrder(_chartIndex)
				_matrixC(_chartIndex, 2) = _matrixC(_chartIndex, 1)
				_matrixC(_chartIndex, 3) = _matrixC(_chartIndex, 1)
				
			End If
			
			If _barParams.Count(_chartIndex) > 0 Then
				If _barParams.MaxCount > 1 Then
					' Columns 1 to 3 of _matrixB take the average subgroup range. _normalMatrix
					' columns 2 and 3 take the summed deviations over the subgroup count, and
					' column 1 takes the pooled sigma.
					_matrixB(_chartIndex, 2) = _gridValues(_chartIndex) / _barParams.Count(_chartIndex)
					_matrixB(_chartIndex, 3) = _matrixB(_chartIndex, 2)
					_matrixB(_chartIndex, 1) = _matrixB(_chartIndex, 2)
					_normalMatrix(_chartIndex, 3) = _xCoords(_chartIndex) / _barParams.Count(_chartIndex)
					_normalMatrix(_chartIndex, 2) = _normalMatrix(_chartIndex, 3)
					_normalMatrix(_chartIndex, 1) = _tableB(_chartIndex, 1)
				Else
					' For individuals, the range-scale columns take the average moving range, and
					' the deviation columns 2 and 3 stay 0.
					_matrixB(_chartIndex, 2) = _averageMovingRange
					_matrixB(_chartIndex, 3) = _averageMovingRange
					_matrixB(_chartIndex, 1) = _averageMovingRange
					_normalMatrix(_chartIndex, 3) = 0
					_normalMatrix(_chartIndex, 2) = 0
					
					'---  need pooled estimate of the standard deviation
					If _xValues(_chartIndex) > 0 Then
						_residuals(_chartIndex) = _residuals(_chartIndex) / _xValues(_chartIndex)
						' Variance is (Σx² - n·mean²) / (n - 1), and a negative result is clamped
						' to 0 before the square root. Values 2, 4, 6 give (56 - 48) / 2 = 4, so
						' sigma is 2, which is then divided by the factor CalculateC4Factor
						' returns for n.
						_normalMatrix(_chartIndex, 1) = (_yValues(_chartIndex) - _residuals(_chartIndex) * _residuals(_chartIndex) * _xValues(_chartIndex)) / (_xValues(_chartIndex) - 1)
						
						If _normalMatrix(_chartIndex, 1) < 0 Then _normalMatrix(_chartIndex, 1) = 0
						_normalMatrix(_chartIndex, 1) = System.Math.Sqrt(_normalMatrix(_chartIndex, 1))
						_yMin = MathHelper2.CalculateC4Factor(_xValues(_chartIndex))
						
						_tableB(_chartIndex, 1) = _normalMatrix(_chartIndex, 1) / _yMin
					End If
				End If
			End If
			
			
			' The choice depends on _blockSize: 0 picks column 2 or 3 by RangeChart, 1 picks the
			' pooled column 1, and 2 or 3 pick the fixed column 0. Any other value leaves
			' _columnIndex as it was.
			Select Case _blockSize
				Case 0
                    If _barParams.RangeChart = 0 Then
                        _columnIndex = 2
                    Else
                        _columnIndex = 3
                    End If
				Case 1
					_columnIndex = 1
				Case 2, 3
					_columnIndex = 0
			End Select
			
			
			' These per-chart constants are shared by the scaling below and the limit routines
			' called at the end.
			_barWidth = _axisOffset
			_barParams.ThirdMeanConstant = _d3Value
            _fallbackMean = _combinedSigma
			
			
			If _modeIndex = 1 Then
				If _seriesCount = 0 Then
					_tableB(_chartIndex, 0) = 0 'use last good
				ElseIf _barParams.StageType = 0 Then
					' A fixed sigma is used in StageType 0. Otherwise each segment reads its stage
					' buffer entry, and segments beyond _depth reuse the entry at _level.
					_tableB(_chartIndex, 0) = _barParams.FixedSigma
				Else
					If _chartIndex <= _depth Then
                        _tableB(_chartIndex, 0) = _bufferB(_chartIndex)
					Else
                        _tableB(_chartIndex, 0) = _bufferB(_level)
					End If
				End If
			End If
            ' The fixed sigma is turned into range scale with the mean factor, and into deviation
            ' scale with _barWidth unless _missCount is 1.
            _matrixB(_chartIndex, 0) = _tableB(_chartIndex, 0) * _fallbackMean
			
			If _missCount = 1 Then
				_normalMatrix(_chartIndex, 0) = _tableB(_chartIndex, 0)
			Else
				_normalMatrix(_chartIndex, 0) = _tableB(_chartIndex, 0) * _barWidth
			End If
			
			If _modeIndex = 1 Then
				If _barParams.FixedMeanInt = 0 Then
					_matrixC(_chartIndex, 0) = 0 'use last good
				ElseIf _barParams.StageType = 0 Then
					' The fixed mean is used in StageType 0. Otherwise segments up to _level read
					' their own stage entry, and later segments reuse the entry at _level.
					_matrixC(_chartIndex, 0) = _barParams.fixedxbar
				Else
					If _chartIndex <= _level Then
						_matrixC(_chartIndex, 0) = _bufferA(_chartIndex)
					Else
						_matrixC(_chartIndex, 0) = _bufferA(_level)
					End If
				End If
			End If
			
			
            Call AppHelpers.Tick()
			
			' get all possible sigmas
            _sampleSizes(_chartIndex, 0) = _tableB(_chartIndex, 0)
            _centerFactors(_chartIndex, 0) = _matrixB(_chartIndex, 0)
            _altCenterTable(_chartIndex, 0) = _normalMatrix(_chartIndex, 0)
            _centerTable(_chartIndex, 0) = _matrixC(_chartIndex, 0)
            ' Dividing by the factors turns the average range and average deviation back into
            ' sigma estimates: an average range of 4.0 over a factor of 2.0 gives 2.0.
            _tableB(_chartIndex, 2) = _matrixB(_chartIndex, 2) / _fallbackMean
            _tableB(_chartIndex, 3) = _normalMatrix(_chartIndex, 3) / _barWidth
            ' Only subgroup data overwrites column 1 with the pooled sigma; for individuals it
            ' keeps the value set from the moving-value variance.
            If _barParams.MaxCount > 1 Then _tableB(_chartIndex, 1) = _normalMatrix(_chartIndex, 1)
			For _dataRows = 1 To 3
				' Snapshot tables get columns 1 to 3 for later selection: sigma in _sampleSizes,
				' deviation scale in _altCenterTable, center in _centerTable and range scale in
				' _centerFactors.
				_sampleSizes(_chartIndex, _dataRows) = _tableB(_chartIndex, _dataRows)
                _altCenterTable(_chartIndex, _dataRows) = _normalMatrix(_chartIndex, _dataRows)
                ' This overwrites _centerTable(,1), which until now held the segment's running sum
                ' of values, so that sum must be read before this loop runs.
                _centerTable(_chartIndex, _dataRows) = _matrixC(_chartIndex, _dataRows)
                _centerFactors(_chartIndex, _dataRows) = _matrixB(_chartIndex, _dataRows)
			Next 
		Next 
		
        If _modeIndex = 1 Then
            For _chartIndex = 1 To _pointCount2
                ' _columnIndex depends only on _blockSize and RangeChart, so the value from the
                ' last segment pass applies to every segment. The center uses the grand mean
                ' unless a fixed mean was given.
                _tableB(_chartIndex, 0) = _sampleSizes(_chartIndex, _columnIndex)
                If _barParams.FixedMeanInt = 0 Then
                    _matrixC(_chartIndex, 0) = _centerTable(_chartIndex, 1)
                Else
                    _matrixC(_chartIndex, 0) = _centerTable(_chartIndex, 0)
                End If
            Next
        End If
		
        If _modeIndex = 2 Then
            If _pointCount2 > 1 Then
                segmentNo = 1
                ' Each change in Segment appends the number of the observation just before it. The
                ' sequence 1, 1, 1, 2, 2 adds one entry with 3. A first observation outside
                ' segment 1 adds an entry with 0.
                For obsIndex = 1 To _barParams.obscount
                    If _points(obsIndex).Segment <> segmentNo Then
                        lastObs = obsIndex - 1
                        _caption = _caption & StringTable2.GetText(50052) & lastObs.ToString() & StringTable2.GetText(820160)
                        segmentNo = _points(obsIndex).Segment
                    End If
                Next
            Else
                _caption = ""
            End If
        End If
		
        ' Moving-average and EWMA extremes start at the opposite ends of the Double range before
        ' the limit routines fill them.
        _barParams.MAmin = 1.7E+308
        _barParams.MAmax = -1.7E+308
        _barParams.xewmamin = 1.7E+308
        _barParams.xewmamax = -1.7E+308
        _barParams.REWMAmin = 1.7E+308
        _barParams.REWMAmax = -1.7E+308
        _tickCount = 1
        ' The run-exception count runs twice: once with ChartType 1 after the spec limits, and
        ' once with ChartType 0 after the control limits. Moving ChartType or these calls changes
        ' what each pass sees.
        _barParams.ChartType = 1
        Call CalculateSpecLimits()
        Call CountRunExceptions()
        _barParams.ChartType = 0
        Call CalculateControlLimits()
        Call CountRunExceptions()
        Call CalculateLimits()
	End Sub

	
End Class
End Namespace
