' Builds the per-point and per-segment statistics that the control limits are drawn from. It first
' sets the scan range to the union of the calculation rows and the chart rows, then sizes every
' per-segment array. Next it reads either wide input (one subgroup per row, InputType 0) or
' stacked input, row by row. Each kept row becomes a RuleFlags entry holding its raw values, mean,
' range and SD, while running sums build up per segment. After the scan it turns those sums into
' center lines, average ranges and sigmas using factors from MathHelper2 for the largest subgroup
' size. It then calls ComputeXbarBounds, CountRunExceptions, ComputeRangeLimits,
' CountRunExceptions and ComputeControlLimits2 in that order.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ChartBuilder
	Private Sub ComputeControlLimits()

		Dim Row As Integer
		Dim CurSeg, ObsNo, PrevObs As Integer
		' LGHT is a sentinel near the largest Double: running minimums start at LGHT and maximums
		' at -LGHT so the first real value replaces them, and -LGHT also marks a range or EWMA
		' field as having no value.
		Const LGHT As Double = 1.7E+308

		' Both ranges are resolved against the same RowStop; CalcRows drives the statistics and
		' segment numbering, while ChartRows only widens First and Last.
		ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
		ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)

		'setup first and last row - allow for different range for charts

		_chartParams.First = _chartParams.CalcRows.First
		' First and Last become the union of the two ranges, e.g. CalcRows 10..50 and ChartRows
		' 1..40 give First 1 and Last 50.
		_chartParams.Last = _chartParams.CalcRows.Last
		If _chartParams.ChartRows.Last > _chartParams.Last Then _chartParams.Last = _chartParams.ChartRows.Last
		If _chartParams.ChartRows.First < _chartParams.First Then _chartParams.First = _chartParams.ChartRows.First

		' A range of one row is also rejected; the message goes out through _captionText and
		' nothing further is computed.
		If _chartParams.Last <= _chartParams.First Then
			_captionText = _captionTexts(116) 'Insufficient data in range
			Exit Sub
		End If

		' For wide input NumVars is set to SubgroupSize, so the per-observation loops below visit
		' every column of the subgroup.
		If _chartParams.InputType = 0 Then
			CalculateSubgroupSizes()
			BuildResultTable()
			_chartParams.NumVars = _chartParams.SubgroupSize
		End If

		' Each array gets one slot per segment, used from index 1, and the ReDim also zeroes every
		' accumulator so sums from an earlier call do not carry over. In the second dimension,
		' column 0 holds fixed or reference values and columns 1 to 3 hold calculated ones.
		SampleCount = _chartParams.CalcRows.NumSegments
		ReDim _bufferZ(SampleCount), _bufferX(SampleCount), _bufferY(SampleCount), _cellOrder(SampleCount), _coefficients(SampleCount), Constants(SampleCount, 3), _matrixB(SampleCount, 3), _matrixC(SampleCount, 3), _baselineSeries(SampleCount), Means(SampleCount, 3), _transformMatrix(SampleCount, 3), _weightMatrix(SampleCount, 3), Sigmas(SampleCount, 3), _centerMatrix(SampleCount, 3), _cellWidths(SampleCount), _meanSeries(SampleCount), _upperSeries(SampleCount)
		' _rightMatrix and _matrixD are reallocated only when _iterationLimit is 1; otherwise
		' their existing contents, including column 0, are read in the segment loop below.
		If _iterationLimit = 1 Then ReDim _rightMatrix(SampleCount, 3), _matrixD(SampleCount, 3)
		ReDim _deviationSeries(SampleCount), _lowerSeries(SampleCount), ReferenceCenters(SampleCount, 3), _matrixF(SampleCount, 3)
		ReDim _adjacencyList(SampleCount), _edgeWeights(SampleCount), _vectorC(_chartParams.NumVars)

		ReDim _chartParams.mincount(SampleCount), _chartParams.XCenter(SampleCount), _chartParams.XSigma(SampleCount), _chartParams.arbar(SampleCount), _chartParams.axbar(SampleCount), _chartParams.brbar(SampleCount), _chartParams.bxbar(SampleCount), _chartParams.rcenter(SampleCount), _chartParams.rsigma(SampleCount)
		ReDim _chartParams.Mean(SampleCount), _chartParams.Sigma(SampleCount), _chartParams.capcount(SampleCount), _chartParams.cl3Lower(SampleCount), _chartParams.cl3upper(SampleCount), _chartParams.cl4lower(SampleCount), _chartParams.cl4upper(SampleCount)
		ReDim _chartParams.PrcntUs(SampleCount), _chartParams.PrcntLs(SampleCount), _chartParams.bin(SampleCount, 7), _chartParams.bincount(SampleCount, 7)
		ReDim _chartParams.cpk1(SampleCount), _chartParams.cpk2(SampleCount), _chartParams.cpk(SampleCount), _chartParams.CpValues(SampleCount), _chartParams.ztarget(SampleCount), _chartParams.zlower(SampleCount), _chartParams.zupper(SampleCount)
		ReDim _chartParams.cpLower(SampleCount), _chartParams.cpUpper(SampleCount), _chartParams.cpkLower(SampleCount), _chartParams.cpkUpper(SampleCount), _chartParams.Freq(SampleCount, 10)
		ReDim _chartParams.xbarLow(SampleCount), _chartParams.xbarUp(SampleCount), _chartParams.sbarLow(SampleCount), _chartParams.sbarUp(SampleCount), _chartParams.rbarLow(SampleCount), _chartParams.rbarUp(SampleCount), _chartParams.Count(SampleCount)
		ReDim _groupSizes(SampleCount), _tickMarksX(SampleCount), _tickMarksY(SampleCount)

		_gridSpacingY = 1000
		_convergenceCheck = 0
		ReDim _vectorA(_gridSpacingY)
		' The range extremes (MinLower/MaxUpper), the xbar extremes (SpecMin/SpecMax) and the SD
		' extremes (_confidenceHigh/_confidenceLow) start at opposite ends of the Double range
		' before any point is seen.
		MinLower = LGHT
		MaxUpper = -LGHT
		SpecMin = MinLower
		SpecMax = MaxUpper
		_confidenceHigh = LGHT
		_confidenceLow = -LGHT

		' mincount starts at NumVars, the largest possible count, and can only decrease as points
		' are scanned.
		For Index = 1 To SampleCount
			_chartParams.mincount(Index) = _chartParams.NumVars
		Next Index

		_chartParams.MaxCount = 0 'gets set here
		' _kurtosis and _skewness start at opposite extremes and receive the extremes of every raw
		' value through MathHelper.MinMax during the scan.
		_skewness = -LGHT
		_kurtosis = LGHT
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(34))

		If _chartParams.InputType = 0 Then
			ReDim _rawValues(_chartParams.SubgroupSize)
			_chartParams.obscount = 0

			' Sized to the number of groups, but obscount counts only the rows kept, so the tail
			' stays unused until RuleFlags is trimmed after the scan.
			ReDim RuleFlags(_groupCount), _columnLabels(_groupCount), _pointRemarks(_groupCount)
			For Row = 1 To _groupCount
				ReDim _flags(_chartParams.SubgroupSize)
				' Every 1000 rows the UI is ticked and a progress note is written.
				If Row Mod 1000 = 0 Then
					AppHelpers.Tick()
					RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(874208) & CStr(Row))
				End If

				ExportHelpers.CollectMissingFlags(Row, _chartParams.SubgroupSize, _cellGrid, _flags, _rawValues, _markerShape)

				'check subgroup for missing
				If _markerShape <> 0 Then
					'Check for label column
					If _chartParams.LabelVar > 0 Then
						' A missing label column is not held against the subgroup, so _markerShape
						' is reduced by one.
						If _valuesA(_labelVarIndex).IsMissing Then _markerShape = _markerShape - 1
					End If
				End If

				' A row is kept only if fewer values are missing than the subgroup holds; with
				' subgroup size 5 and all 5 missing, the row is skipped.
				If _markerShape < _chartParams.SubgroupSize Then
					_chartParams.obscount = _chartParams.obscount + 1
					_pointIndex = _chartParams.obscount

					RuleFlags(_chartParams.obscount).Row = Row
					RuleFlags(_chartParams.obscount).Segment = -1

					' The loop never breaks, so the last segment whose first row is at or before
					' Row decides. Take segments 1..10 and 20..30: row 25 gets 2, row 35 gets -2,
					' and row 15 gets -1 (past the end of segment 1). A row before every segment
					' stays -1.
					For _runIndex = 1 To _chartParams.CalcRows.NumSegments
						If _chartParams.CalcRows.rFirst(_runIndex) <= Row Then
							If Row <= _chartParams.CalcRows.RLast(_runIndex) Then
								RuleFlags(_chartParams.obscount).Segment = _runIndex
							Else
								RuleFlags(_chartParams.obscount).Segment = -_runIndex
							End If
						End If
					Next _runIndex

					' A Segment of zero or below means the point is stored but left out of every
					' per-segment sum below.
					Index = RuleFlags(_chartParams.obscount).Segment
					RuleFlags(_chartParams.obscount).Missing = _markerShape

					If _chartParams.LabelVar > 0 Then
						' In _cellGrid the label sits in column SubgroupSize+1 and the point
						' remark in SubgroupSize+2; an empty label falls back to the row number.
						_titleText = CStr(_cellGrid(Row, _chartParams.SubgroupSize + 1))
						If _titleText > "" Then
							_columnLabels(_chartParams.obscount) = _titleText
						Else
							_columnLabels(_chartParams.obscount) = Format(Row, "")
						End If
					Else
						_columnLabels(_chartParams.obscount) = Format(Row, "")
					End If

					If _chartParams.PointLabelVar > 0 Then
						_titleText = CStr(_cellGrid(Row, _chartParams.SubgroupSize + 2))
						If _titleText > "" Then
							_pointRemarks(_chartParams.obscount) = _titleText
						Else
							_pointRemarks(_chartParams.obscount) = ""
						End If
					Else
						_pointRemarks(_chartParams.obscount) = ""
					End If

					'get subgroup mean
					_gridLineCount = 0
					_averageValue = 0
					_offsetD = LGHT
					_offsetC = -LGHT

					' RawData is first sized for every variable and then trimmed to the count
					' actually present, so RawData(1..NumRawData) holds only non-missing values,
					' in column order.
					ReDim Preserve RuleFlags(_pointIndex).RawData(_chartParams.NumVars)
					For _runIndex = 1 To _chartParams.NumVars
						If Not _flags(_runIndex) Then
							_lastValue = CDbl(_rawValues(_runIndex))
							_vectorC(_runIndex) = _lastValue
							MathHelper.MinMax(_lastValue, _kurtosis, _skewness)
							MathHelper.MinMax(_lastValue, _offsetD, _offsetC)
							_averageValue = _averageValue + _vectorC(_runIndex)
							_gridLineCount = _gridLineCount + 1
							RuleFlags(_pointIndex).RawData(_gridLineCount) = _lastValue 'retain all raw data values
						End If
					Next _runIndex

					RuleFlags(_pointIndex).NumRawData = _gridLineCount
					'redim/preserve array to save space
					ReDim Preserve RuleFlags(_pointIndex).RawData(_gridLineCount)
					' Range is the largest minus the smallest value present, so a subgroup with
					' one value has range 0.
					RuleFlags(_pointIndex).Range = _offsetC - _offsetD

					' Per segment this adds one to the point count, the number of values to
					' _cellOrder, the subgroup mean to ReferenceCenters column 1 and the range to
					' _coefficients.
					If Index > 0 Then
						_chartParams.Count(Index) += 1
						_cellOrder(Index) += _gridLineCount 'counts number of data values
						ReferenceCenters(Index, 1) += _averageValue
						_coefficients(Index) += RuleFlags(_pointIndex).Range
					End If

					RuleFlags(_pointIndex).Count = _gridLineCount

					_averageValue = _averageValue / _gridLineCount
					RuleFlags(_pointIndex).xbar = _averageValue

					' ShowMA and ShowEwmaXbar both reset the same xbar EWMA fields to -LGHT, which
					' marks them as not yet computed for the later steps.
					If _chartParams.ShowMA = 1 Then
						RuleFlags(_pointIndex).Ewmaxbar = -LGHT
						RuleFlags(_pointIndex).ExLimits.Upper = -LGHT
						RuleFlags(_pointIndex).ExLimits.Lower = -LGHT
					End If

					If _chartParams.ShowEwmaXbar = 1 Then
						RuleFlags(_pointIndex).Ewmaxbar = -LGHT
						RuleFlags(_pointIndex).ExLimits.Upper = -LGHT
						RuleFlags(_pointIndex).ExLimits.Lower = -LGHT
					End If

					If _chartParams.ShowEwmaR = 1 Then
						RuleFlags(_pointIndex).EwmaRbar = -LGHT
						RuleFlags(_pointIndex).ErLimits.Upper = -LGHT
						RuleFlags(_pointIndex).ErLimits.Lower = -LGHT
					End If

					MathHelper.MinMax(RuleFlags(_pointIndex).Range, MinLower, MaxUpper)
					MathHelper.MinMax(RuleFlags(_pointIndex).xbar, SpecMin, SpecMax)

					' mincount and _groupSizes keep the smallest and largest subgroup size per
					' segment; _edgeWeights counts points per segment.
					If _gridLineCount > 0 And Index > 0 Then
						If _gridLineCount < _chartParams.mincount(Index) Then _chartParams.mincount(Index) = _gridLineCount
					End If

					If _gridLineCount > _chartParams.MaxCount Then _chartParams.MaxCount = _gridLineCount
					If Index > 0 Then
						If _gridLineCount > _groupSizes(Index) Then
							_groupSizes(Index) = _gridLineCount
						End If
						_edgeWeights(Index) = _edgeWeights(Index) + 1
					End If
					' For values 4, 6, 8 the mean is 6 and the squared deviations 4, 0, 4 sum to
					' 8, giving a sample SD of sqrt(8/2) = 2. SsTotalCount and _upperSeries grow
					' for every present value after the first, so each ends at n-1.
					If _gridLineCount > 1 Then
						If Index > 0 Then _adjacencyList(Index) = _adjacencyList(Index) + 1
						_seriesIndex = 0
						RuleFlags(_pointIndex).StandardDeviation = 0
						For _runIndex = 1 To _chartParams.NumVars
							If Not _flags(_runIndex) Then
								_baselineValue = _vectorC(_runIndex) - _averageValue
								_baselineValue = _baselineValue * _baselineValue
								RuleFlags(_pointIndex).SSTotal += _baselineValue
								If Index > 0 Then
									_meanSeries(Index) += _baselineValue
								End If
								RuleFlags(_pointIndex).StandardDeviation += _baselineValue
								If _seriesIndex = 1 Then
									RuleFlags(_pointIndex).SsTotalCount += 1
									If Index > 0 Then _upperSeries(Index) += 1
								End If
								_seriesIndex = 1
							End If
						Next _runIndex 'number of variables

						' When all values are equal the SD stays 0, and the point adds nothing to
						' the pooled sums or the SD extremes.
						If RuleFlags(_pointIndex).StandardDeviation > 0 Then
							RuleFlags(_pointIndex).StandardDeviation = Sqrt(RuleFlags(_pointIndex).StandardDeviation / (_gridLineCount - 1)) 'sample SD
							If Index > 0 Then
								' SD squared times (n-1) gives back the sum of squares, and
								' _deviationSeries adds up the degrees of freedom, so
								' sqrt(_lowerSeries / _deviationSeries) later gives the pooled SD.
								' _baselineSeries sums SDs for the average SD.
								_lowerSeries(Index) += RuleFlags(_pointIndex).StandardDeviation * RuleFlags(_pointIndex).StandardDeviation * (_gridLineCount - 1)
								_deviationSeries(Index) += (_gridLineCount - 1)
								_baselineSeries(Index) += RuleFlags(_pointIndex).StandardDeviation
							End If
							MathHelper.MinMax(RuleFlags(_pointIndex).StandardDeviation, _confidenceHigh, _confidenceLow)
						End If
					Else
						' A subgroup with one value adds to the count, sum and sum of squares per
						' segment; these feed the individuals SD after the scan.
						If Not _flags(1) Then '1 variable data input
							If Index > 0 Then
								_bufferX(Index) += 1
								_bufferZ(Index) += _vectorC(1)
								_bufferY(Index) += _vectorC(1) * _vectorC(1)
							End If
						End If
					End If
				End If 'not completely missing
			Next Row

		Else '[Stacked Data]
			' For stacked input, RuleFlags is indexed by observation number but sized by the last
			' row, which is an upper bound on the number of rows kept.
			ReDim _rawValues(_gridSpacingX)
			_chartParams.obscount = 0
			ReDim RuleFlags(_chartParams.Last), _columnLabels(_chartParams.Last), _pointRemarks(_chartParams.Last)
			For _currentRow = _chartParams.First To _chartParams.Last
				If _currentRow Mod 1000 = 0 Then
					AppHelpers.Tick()
					RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_currentRow))
				End If
				' A row is used only if ConditionChecker.TryAdvance accepts it and
				' ControlChartHelpers.RowInUse reports it as in use for these chart settings.
				If ConditionChecker.TryAdvance(_currentRow) Then

					_isEnabled = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
					If _isEnabled Then
						' _valuesA maps each variable to its column (VarNo) and its missing state;
						' the labels use the _historyLength and _historyCapacity entries.
						ExportHelpers.ApplyRowValues(_currentRow, _labelVarIndex, _valuesA, _rawValues, _markerShape)
						If _markerShape <> 0 Then
							'Check for label and point column
							If _chartParams.LabelVar > 0 Then
								If _valuesA(_historyLength).IsMissing Then _markerShape = _markerShape - 1
							End If
							If _chartParams.PointLabelVar > 0 Then
								If _valuesA(_historyCapacity).IsMissing Then _markerShape = _markerShape - 1
							End If
						End If
						' Here the missing count is compared against NumVars, while the wide
						' branch compares it against SubgroupSize.
						If _markerShape < _chartParams.NumVars Then
							_chartParams.obscount = _chartParams.obscount + 1
							_pointIndex = _chartParams.obscount

							RuleFlags(_chartParams.obscount).Row = _currentRow
							RuleFlags(_chartParams.obscount).Segment = -1

							For _runIndex = 1 To _chartParams.CalcRows.NumSegments
								If _chartParams.CalcRows.rFirst(_runIndex) <= _currentRow Then
									If _currentRow <= _chartParams.CalcRows.RLast(_runIndex) Then
										RuleFlags(_chartParams.obscount).Segment = _runIndex
									Else
										RuleFlags(_chartParams.obscount).Segment = -_runIndex
									End If
								End If
							Next _runIndex

							Index = RuleFlags(_chartParams.obscount).Segment
							RuleFlags(_chartParams.obscount).Missing = _markerShape

							If _chartParams.LabelVar > 0 Then
								' The labels come from the row's own values at the LabelVar and
								' PointLabelVar columns, not from _cellGrid.
								_titleText = CStr(_rawValues(_chartParams.LabelVar))
								If _titleText > "" Then
									_columnLabels(_chartParams.obscount) = _titleText
								Else
									_columnLabels(_chartParams.obscount) = Format(_currentRow, "")
								End If
							Else
								_columnLabels(_chartParams.obscount) = Format(_currentRow, "")
							End If

							If _chartParams.PointLabelVar > 0 Then
								_titleText = CStr(_rawValues(_chartParams.PointLabelVar))
								If _titleText > "" Then
									_pointRemarks(_chartParams.obscount) = _titleText
								Else
									_pointRemarks(_chartParams.obscount) = ""
								End If
							Else
								_pointRemarks(_chartParams.obscount) = ""
							End If

							'get subgroup mean
							_gridLineCount = 0
							_averageValue = 0
							_offsetD = LGHT
							_offsetC = -LGHT
							ReDim Preserve RuleFlags(_pointIndex).RawData(_chartParams.NumVars)
							For _runIndex = 1 To _chartParams.NumVars
								If Not _valuesA(_runIndex).IsMissing Then
									_lastValue = CDbl(_rawValues(_valuesA(_runIndex).VarNo))
									_vectorC(_runIndex) = _lastValue
									MathHelper.MinMax(_lastValue, _kurtosis, _skewness)
									MathHelper.MinMax(_lastValue, _offsetD, _offsetC)
									_averageValue = _averageValue + _vectorC(_runIndex)
									_gridLineCount = _gridLineCount + 1
									RuleFlags(_pointIndex).RawData(_gridLineCount) = _lastValue 'retain all raw data values
								End If
							Next _runIndex

							RuleFlags(_pointIndex).NumRawData = _gridLineCount
							'redim/preserve array to save space
							ReDim Preserve RuleFlags(_pointIndex).RawData(_gridLineCount)
							RuleFlags(_pointIndex).Range = _offsetC - _offsetD
							If Index > 0 Then
								_chartParams.Count(Index) += 1
								_cellOrder(Index) += _gridLineCount 'counts number of data values
								ReferenceCenters(Index, 1) += _averageValue
								_coefficients(Index) += RuleFlags(_pointIndex).Range
							End If

							RuleFlags(_pointIndex).Count = _gridLineCount

							_averageValue = _averageValue / _gridLineCount
							RuleFlags(_pointIndex).xbar = _averageValue

							If _chartParams.ShowMA = 1 Then
								RuleFlags(_pointIndex).Ewmaxbar = -LGHT
								RuleFlags(_pointIndex).ExLimits.Upper = -LGHT
								RuleFlags(_pointIndex).ExLimits.Lower = -LGHT
							End If

							If _chartParams.ShowEwmaXbar = 1 Then
								RuleFlags(_pointIndex).Ewmaxbar = -LGHT
								RuleFlags(_pointIndex).ExLimits.Upper = -LGHT
								RuleFlags(_pointIndex).ExLimits.Lower = -LGHT
							End If

							If _chartParams.ShowEwmaR = 1 Then
								RuleFlags(_pointIndex).EwmaRbar = -LGHT
								RuleFlags(_pointIndex).ErLimits.Upper = -LGHT
								RuleFlags(_pointIndex).ErLimits.Lower = -LGHT
							End If

							MathHelper.MinMax(RuleFlags(_pointIndex).Range, MinLower, MaxUpper)
							MathHelper.MinMax(RuleFlags(_pointIndex).xbar, SpecMin, SpecMax)

							If _gridLineCount > 0 And Index > 0 Then
								If _gridLineCount < _chartParams.mincount(Index) Then _chartParams.mincount(Index) = _gridLineCount
							End If

							If _gridLineCount > _chartParams.MaxCount Then _chartParams.MaxCount = _gridLineCount
							If Index > 0 Then
								If _gridLineCount > _groupSizes(Index) Then
									_groupSizes(Index) = _gridLineCount
								End If
								_edgeWeights(Index) = _edgeWeights(Index) + 1
							End If
							If _gridLineCount > 1 Then
								If Index > 0 Then _adjacencyList(Index) = _adjacencyList(Index) + 1
								_seriesIndex = 0
								RuleFlags(_pointIndex).StandardDeviation = 0
								For _runIndex = 1 To _chartParams.NumVars
									If Not _valuesA(_runIndex).IsMissing Then
										_baselineValue = _vectorC(_runIndex) - _averageValue
										_baselineValue = _baselineValue * _baselineValue
										RuleFlags(_pointIndex).SSTotal += _baselineValue
										If Index > 0 Then
											_meanSeries(Index) += _baselineValue
										End If
										RuleFlags(_pointIndex).StandardDeviation += _baselineValue
										If _seriesIndex = 1 Then
											RuleFlags(_pointIndex).SsTotalCount += 1
											If Index > 0 Then _upperSeries(Index) += 1
										End If
										_seriesIndex = 1
									End If
								Next _runIndex 'number of variables

								If RuleFlags(_pointIndex).StandardDeviation > 0 Then
									RuleFlags(_pointIndex).StandardDeviation = Sqrt(RuleFlags(_pointIndex).StandardDeviation / (_gridLineCount - 1)) 'sample SD
									If Index > 0 Then
										_lowerSeries(Index) += RuleFlags(_pointIndex).StandardDeviation * RuleFlags(_pointIndex).StandardDeviation * (_gridLineCount - 1)
										_deviationSeries(Index) += (_gridLineCount - 1)
										_baselineSeries(Index) += RuleFlags(_pointIndex).StandardDeviation
									End If
									MathHelper.MinMax(RuleFlags(_pointIndex).StandardDeviation, _confidenceHigh, _confidenceLow)
								End If
							Else
								If Not _valuesA(1).IsMissing Then '1 variable data
									If Index > 0 Then
										_bufferX(Index) += 1
										_bufferZ(Index) += _vectorC(1)
										_bufferY(Index) += _vectorC(1) * _vectorC(1)
									End If
								End If
							End If
						End If 'not totally missing
					End If
				End If 'in subset
			Next
		End If

		' For each segment this records the earliest row (_sortOrder, starting at Last) and latest
		' row (_columnIndices, starting at 0) among stored points. It uses the absolute segment
		' number, so a point past a segment's end still counts for that segment.
		If _hasRSection <> 0 Then
			ReDim _sortOrder(SampleCount)
			For Index = 1 To SampleCount
				_sortOrder(Index) = _chartParams.Last
			Next

			ReDim _columnIndices(SampleCount)
			'calculate maximum and minimum rows for each segment
			For _pointIndex = 1 To _chartParams.obscount
				Index = Abs(RuleFlags(_pointIndex).Segment)
				If Index > 0 Then
					_currentRow = RuleFlags(_pointIndex).Row
					If _currentRow > _columnIndices(Index) Then _columnIndices(Index) = _currentRow
					If _currentRow < _sortOrder(Index) Then _sortOrder(Index) = _currentRow
				End If
			Next
		End If
		AppHelpers.Tick()
		' With no stored point or no values at all, message 117 is set and no limits are computed.
		If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
			_captionText = _captionTexts(117)
			Exit Sub
		End If

		' RuleFlags is trimmed to the points actually stored, so later steps can loop to obscount
		' or to the upper bound.
		ReDim Preserve RuleFlags(_chartParams.obscount)

		' The factors depend only on MaxCount and are recalculated for each segment. A MaxCount of
		' 1 uses 2, since a moving range spans two consecutive points.
		For Index = 1 To SampleCount
			If _chartParams.MaxCount > 1 Then
				Bound = MathHelper2.D2OfCount(_chartParams.MaxCount, RangeFactors)
				_d3Value = MathHelper2.D3Factor(_chartParams.MaxCount, CountFactors)
				Spread = MathHelper2.C4OfCount(_chartParams.MaxCount)
				_chartParams.FirstMeanConstant = MathHelper2.F1Factor(_chartParams.MaxCount, Spread)
			Else
				Bound = MathHelper2.D2OfCount(2, RangeFactors)
				_d3Value = MathHelper2.D3Factor(2, CountFactors)
				Spread = MathHelper2.C4OfCount(2)
				_chartParams.FirstMeanConstant = MathHelper2.F1Factor(2, Spread)
			End If

			' _cellWidths is the per-segment sum of squared deviations over summed (n-1): two
			' subgroups of three with sums 8 and 2 give 10/4 = 2.5. The else branch writes
			' _rightMatrix even when it was not reallocated.
			If _upperSeries(Index) > 1 Then
				_cellWidths(Index) = _meanSeries(Index) / _upperSeries(Index)
				If _iterationLimit = 1 Then _rightMatrix(Index, 1) = Sqrt(_lowerSeries(Index) / _deviationSeries(Index))
			Else
				_cellWidths(Index) = 0
				_rightMatrix(Index, 1) = 0
			End If

			' With only single values, the range becomes the moving range between consecutive
			' points. For xbar 5, 8, 6 the ranges are -LGHT, 3 and 2, and _averageMovingRange is 2.5.
			' Points whose xbar is -LGHT are skipped and do not reset the previous value.
			If _chartParams.MaxCount = 1 Then
				' The range chart option is forced off for single values. This pass sits inside
				' the segment loop, so it runs once per segment over all points, and each run
				' gives the same shared _averageMovingRange.
				_chartParams.RangeChart = 0
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(133))
				_movingRangeCount = 0
				_movingRangeSum = 0
				_previousXbar = -LGHT
				For _pointIndex = 1 To _chartParams.obscount
					If _pointIndex Mod 1000 = 0 Then
						AppHelpers.Tick()
						RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
					End If
					_currentXbar = RuleFlags(_pointIndex).xbar
					If Not (_previousXbar = -LGHT) And Not (_currentXbar = -LGHT) Then
						_movingRangeCount = _movingRangeCount + 1
						RuleFlags(_pointIndex).Range = Abs(_previousXbar - _currentXbar)
						MathHelper.MinMax(RuleFlags(_pointIndex).Range, MinLower, MaxUpper)
						_movingRangeSum = _movingRangeSum + RuleFlags(_pointIndex).Range
					Else
						RuleFlags(_pointIndex).Range = -LGHT
					End If
					If _currentXbar <> -LGHT Then _previousXbar = _currentXbar
				Next
				AppHelpers.Tick()
				If _movingRangeCount > 0 Then
					_averageMovingRange = _movingRangeSum / _movingRangeCount
				Else
					_averageMovingRange = 0
				End If
			End If

			' The summed subgroup means are divided by the number of values in the segment and
			' copied to columns 1 to 3. For single values this is the plain mean, e.g. 5, 8, 6
			' give 19/3.
			If _cellOrder(Index) > 0 Then
				_matrixD(Index, 1) = ReferenceCenters(Index, 1) / _cellOrder(Index)
				_matrixD(Index, 2) = _matrixD(Index, 1)
				_matrixD(Index, 3) = _matrixD(Index, 1)
			End If

			' With subgroups, columns 1 to 3 of _matrixB get the average range; columns 2 and 3 of
			' _transformMatrix get the average SD and column 1 the pooled SD.
			If _chartParams.Count(Index) > 0 Then
				If _chartParams.MaxCount > 1 Then
					_matrixB(Index, 2) = _coefficients(Index) / _chartParams.Count(Index)
					_matrixB(Index, 3) = _matrixB(Index, 2)
					_matrixB(Index, 1) = _matrixB(Index, 2)
					_transformMatrix(Index, 3) = _baselineSeries(Index) / _chartParams.Count(Index)
					_transformMatrix(Index, 2) = _transformMatrix(Index, 3)
					_transformMatrix(Index, 1) = _rightMatrix(Index, 1)
				Else
					' For single values, all range columns use the average moving range. The SD is
					' (Σx² − n·mean²)/(n−1), clamped at 0 against rounding: 5, 8, 6 give (125 −
					' 3·40.11)/2 ≈ 2.33 and SD ≈ 1.53, which is then divided by C4OfCount(n).
					_matrixB(Index, 2) = _averageMovingRange
					_matrixB(Index, 3) = _averageMovingRange
					_matrixB(Index, 1) = _averageMovingRange
					_transformMatrix(Index, 3) = 0
					_transformMatrix(Index, 2) = 0
					If _bufferX(Index) > 1 Then
						_bufferZ(Index) = _bufferZ(Index) / _bufferX(Index)
						_transformMatrix(Index, 1) = (_bufferY(Index) - _bufferZ(Index) * _bufferZ(Index) * _bufferX(Index)) / (_bufferX(Index) - 1)
						If _transformMatrix(Index, 1) < 0 Then _transformMatrix(Index, 1) = 0
						_transformMatrix(Index, 1) = Sqrt(_transformMatrix(Index, 1))
						_lowerBound = MathHelper2.C4OfCount(_bufferX(Index))
						_rightMatrix(Index, 1) = _transformMatrix(Index, 1) / _lowerBound
					End If
				End If
			End If

			' ColumnIndex picks which sigma column becomes the working sigma after the loop. It
			' keeps its last assignment, and a _reportMode outside 0 to 3 leaves it unchanged.
			Select Case _reportMode
				Case 0
					If _chartParams.RangeChart = 0 Then
						ColumnIndex = 2
					Else
						ColumnIndex = 3
					End If
				Case 1
					ColumnIndex = 1
				Case 2, 3
					ColumnIndex = 0
			End Select

			LastMean = Spread
			_chartParams.ThirdMeanConstant = _d3Value
			FixedMean = Bound

			' Fixed sigma in column 0 is 0 when _highlightIndex is 0, FixedSigma when StageType is
			' 0, and otherwise the segment's _weightsY entry. Segments past _frameHeight reuse the
			' last entry.
			If _iterationLimit = 1 Then
				If _highlightIndex = 0 Then
					_rightMatrix(Index, 0) = 0
				ElseIf _chartParams.StageType = 0 Then
					_rightMatrix(Index, 0) = _chartParams.FixedSigma
				ElseIf Index <= _frameHeight Then
					_rightMatrix(Index, 0) = _weightsY(Index)
				Else
					_rightMatrix(Index, 0) = _weightsY(_frameHeight)
				End If
			End If

			' Column 0 derives its range constant from the fixed sigma times Bound, and its SD
			' mean from the fixed sigma times Spread, unless _fontSize is 1.
			_matrixB(Index, 0) = _rightMatrix(Index, 0) * FixedMean

			If _fontSize = 1 Then
				_transformMatrix(Index, 0) = _rightMatrix(Index, 0)
			Else
				_transformMatrix(Index, 0) = _rightMatrix(Index, 0) * LastMean
			End If

			' The fixed mean in column 0 follows the same scheme, using FixedMeanInt, fixedxbar,
			' and _weightsX bounded by _frameWidth.
			If _iterationLimit = 1 Then
				If _chartParams.FixedMeanInt = 0 Then
					_matrixD(Index, 0) = 0
				ElseIf _chartParams.StageType = 0 Then
					_matrixD(Index, 0) = _chartParams.fixedxbar
				ElseIf Index <= _frameWidth Then
					_matrixD(Index, 0) = _weightsX(Index)
				Else
					_matrixD(Index, 0) = _weightsX(_frameWidth)
				End If
			End If

			AppHelpers.Tick()
			Sigmas(Index, 0) = _rightMatrix(Index, 0)
			Constants(Index, 0) = _matrixB(Index, 0)
			Means(Index, 0) = _transformMatrix(Index, 0)
			ReferenceCenters(Index, 0) = _matrixD(Index, 0)
			' Range-based sigma is the average range over Bound and SD-based sigma is the average
			' SD over Spread. For single values, column 1 keeps the individuals value divided by
			' C4OfCount set earlier.
			_rightMatrix(Index, 2) = _matrixB(Index, 2) / FixedMean
			_rightMatrix(Index, 3) = _transformMatrix(Index, 3) / LastMean
			If _chartParams.MaxCount > 1 Then _rightMatrix(Index, 1) = _transformMatrix(Index, 1)

			For _runIndex = 1 To 3
				Sigmas(Index, _runIndex) = _rightMatrix(Index, _runIndex)
				Means(Index, _runIndex) = _transformMatrix(Index, _runIndex)
				ReferenceCenters(Index, _runIndex) = _matrixD(Index, _runIndex)
				Constants(Index, _runIndex) = _matrixB(Index, _runIndex)
			Next _runIndex

		Next Index

		' Column 0 becomes the sigma from the chosen ColumnIndex, and the center becomes the
		' calculated mean unless a fixed mean is in use.
		If _iterationLimit = 1 Then
			For Index = 1 To SampleCount
				_rightMatrix(Index, 0) = Sigmas(Index, ColumnIndex)
				If _chartParams.FixedMeanInt = 0 Then
					_matrixD(Index, 0) = ReferenceCenters(Index, 1)
				Else
					_matrixD(Index, 0) = ReferenceCenters(Index, 0)
				End If
			Next
		End If

		' On the second pass the observation number that ends each segment is appended to _label.
		' A negative segment number also counts as a change.
		If _iterationLimit = 2 Then
			If SampleCount > 1 Then
				CurSeg = 1
				For ObsNo = 1 To _chartParams.obscount
					If RuleFlags(ObsNo).Segment <> CurSeg Then
						PrevObs = ObsNo - 1
						_label = _label & StringTable2.GetText(50052) & PrevObs.ToString() & StringTable2.GetText(820160)
						CurSeg = RuleFlags(ObsNo).Segment
					End If
				Next
			Else
				_label = ""
			End If
		End If

		' The MA and EWMA extremes are reset to sentinels before the limit routines fill them.
		_chartParams.MAmin = LGHT
		_chartParams.MAmax = -LGHT
		_chartParams.xewmamin = LGHT
		_chartParams.xewmamax = -LGHT
		_chartParams.REWMAmin = LGHT
		_chartParams.REWMAmax = -LGHT
		_rulerCount2 = 1

		' ChartType is 1 for the xbar limits and their run check, then 0 for the range limits and
		' their run check. Each CountRunExceptions call runs with the ChartType set just before
		' it, and ComputeControlLimits2 runs last.
		_chartParams.ChartType = 1
		ComputeXbarBounds()
		CountRunExceptions()
		_chartParams.ChartType = 0
		ComputeRangeLimits()
		CountRunExceptions()
		ComputeControlLimits2()
	End Sub
End Class
End Namespace
