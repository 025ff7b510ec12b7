' Builds the per-subgroup and per-segment statistics behind the Xbar, R and S charts, then derives
' center lines and sigma estimates and hands off to the limit routines. It first sets the row span
' to cover both the calculation rows and the chart rows, then resizes every working array to the
' segment count. Subgroups are read either from the result grid (InputType 0) or row by row from
' the source data. Each kept subgroup gets its segment, labels, raw values, mean, range and
' standard deviation, and these are added into running sums for its segment. Each segment then
' turns its sums into means, average ranges and pooled sigmas before ComputeSpecBounds,
' ComputeXbarLimits, ComputeControlLimits and CountRunExceptions run in a fixed order.
#Region " Imports "

Imports System.Math
#End Region ' Imports

Namespace Charting
Partial Friend NotInheritable Class ChartParameters
	'Xbar, S, R Chart data
	Private Sub BuildChartData()
		' row walks the grid subgroups in the InputType 0 path; currentSegment, obsIndex and
		' lastObs are used only when building the segment-boundary text for DegreesOfFreedom 2
		' near the end.
		Dim row As Integer
		Dim currentSegment As Integer
		Dim obsIndex As Integer
		Dim lastObs As Integer

		' First and Last become the union of the calculation span and the chart span. Example:
		' CalcRows 10..50 and ChartRows 5..40 give First 5 and Last 50.
		ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
		ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)
		_chartParams.First = _chartParams.CalcRows.First
		_chartParams.Last = _chartParams.CalcRows.Last
		If _chartParams.ChartRows.Last > _chartParams.Last Then
			_chartParams.Last = _chartParams.ChartRows.Last
		End If
		If _chartParams.ChartRows.First < _chartParams.First Then
			_chartParams.First = _chartParams.ChartRows.First
		End If
		' A span with at most one row sets an error Title and returns before any array below is
		' resized, so they keep their earlier contents.
		If _chartParams.Last <= _chartParams.First Then
			Title = _messages(116)
			Exit Sub
		End If

		' For grid input the subgroup sizes and result grid are filled first, and NumVars is set
		' to SubgroupSize so the per-value loops below walk every subgroup column.
		If _chartParams.InputType = 0 Then
			CalculateSubgroupSizes()
			FillResultGrid()
			_chartParams.NumVars = _chartParams.SubgroupSize
		End If

		' Arrays are sized by the segment count, so indexes 1..BinCount are segments. Where a
		' second dimension of 0..3 exists, column 0 receives a fixed or staged value and columns
		' 1..3 receive computed estimates. ReDim clears every element to zero, and the per-segment
		' sums below rely on that.
		BinCount = _chartParams.CalcRows.NumSegments
		ReDim ZValues(BinCount)
		ReDim XValues(BinCount)
		ReDim YValues(BinCount)
		ReDim Permutation(BinCount)
		ReDim CenterLine(BinCount)
		ReDim CovarianceMatrix(BinCount, 3)
		ReDim CorrelationMatrix(BinCount, 3)
		ReDim DesignMatrix(BinCount, 3)
		ReDim BoundValues(BinCount)
		ReDim _altMeanTable(BinCount, 3)
		ReDim SmoothingMatrix(BinCount, 3)
		ReDim TransitionMatrix(BinCount, 3)
		ReDim _sigmaTable(BinCount, 3)
		ReDim ScatterOffsets(BinCount, 3)
		ReDim Probabilities(BinCount)
		ReDim TopValues(BinCount)
		ReDim BottomValues(BinCount)
		' ScatterWeights and ProbabilityMatrix are resized only when DegreesOfFreedom is 1.
		' Otherwise they keep whatever size and values they already had.
		If DegreesOfFreedom = 1 Then
			ReDim ScatterWeights(BinCount, 3)
			ReDim ProbabilityMatrix(BinCount, 3)
		End If
		ReDim RightValues(BinCount)
		ReDim LeftValues(BinCount)
		ReDim ResidualMatrix(BinCount, 3)
		ReDim WeightMatrix(BinCount, 3)
		ReDim FrequencyCounts(BinCount)
		ReDim CumulativeCounts(BinCount)
		ReDim GroupVariances(_chartParams.NumVars)
		ReDim _chartParams.mincount(BinCount)
		ReDim _chartParams.XCenter(BinCount)
		ReDim _chartParams.XSigma(BinCount)
		ReDim _chartParams.arbar(BinCount)
		ReDim _chartParams.axbar(BinCount)
		ReDim _chartParams.brbar(BinCount)
		ReDim _chartParams.bxbar(BinCount)
		ReDim _chartParams.rcenter(BinCount)
		ReDim _chartParams.rsigma(BinCount)
		ReDim _chartParams.Mean(BinCount)
		ReDim _chartParams.Sigma(BinCount)
		ReDim _chartParams.capcount(BinCount)
		ReDim _chartParams.cl3Lower(BinCount)
		ReDim _chartParams.cl3upper(BinCount)
		ReDim _chartParams.cl4lower(BinCount)
		ReDim _chartParams.cl4upper(BinCount)
		ReDim _chartParams.PrcntUs(BinCount)
		ReDim _chartParams.PrcntLs(BinCount)
		ReDim _chartParams.bin(BinCount, 7)
		ReDim _chartParams.bincount(BinCount, 7)
		ReDim _chartParams.cpk1(BinCount)
		ReDim _chartParams.cpk2(BinCount)
		ReDim _chartParams.cpk(BinCount)
		ReDim _chartParams.CpValues(BinCount)
		ReDim _chartParams.ztarget(BinCount)
		ReDim _chartParams.zlower(BinCount)
		ReDim _chartParams.zupper(BinCount)
		ReDim _chartParams.cpLower(BinCount)
		ReDim _chartParams.cpUpper(BinCount)
		ReDim _chartParams.cpkLower(BinCount)
		ReDim _chartParams.cpkUpper(BinCount)
		ReDim _chartParams.Freq(BinCount, 10)
		ReDim _chartParams.xbarLow(BinCount)
		ReDim _chartParams.xbarUp(BinCount)
		ReDim _chartParams.sbarLow(BinCount)
		ReDim _chartParams.sbarUp(BinCount)
		ReDim _chartParams.rbarLow(BinCount)
		ReDim _chartParams.rbarUp(BinCount)
		ReDim _chartParams.Count(BinCount)
		ReDim BinIndices(BinCount)
		ReDim RankIndices(BinCount)
		ReDim PermutationIndices(BinCount)

		' ObservationValues gets PrintWidth + 1 slots.
		PrintWidth = 1000
		RenderQuality = 0
		ReDim ObservationValues(PrintWidth)

		'global values for finding range
		LowerControlLimit = 1.7E+308
		UpperControlLimit = -1.7E+308
		'global values for finding Xbar limits
		AxisLength = LowerControlLimit
		AxisOrigin = UpperControlLimit
		'global values for finding SD limits
		KernelWidth = 1.7E+308
		SpanValue = -1.7E+308

		'Set count for each segment
		For SegmentIndex = 1 To BinCount
			_chartParams.mincount(SegmentIndex) = _chartParams.NumVars
		Next SegmentIndex

		' Shift and Scale receive the minimum and maximum of every individual value kept, across
		' all subgroups.
		_chartParams.MaxCount = 0
		Scale = -1.7E+308
		Shift = 1.7E+308

		''''Message for Notes Window
		With _panel
			RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(34))
		End With
		'''''''''''

		If _chartParams.InputType = 0 Then
			' obscount counts only kept subgroups, so XbarCharts, GroupNames and VariableNames
			' fill densely from index 1 even when rows are skipped.
			ReDim ExtraValues(_chartParams.SubgroupSize)
			_chartParams.obscount = 0
			ReDim XbarCharts(GroupCount)
			ReDim GroupNames(GroupCount)
			ReDim VariableNames(GroupCount)

			For row = 1 To GroupCount
				ReDim IsMissing(_chartParams.SubgroupSize)

				' Every 1000 rows the UI is ticked and a progress note with the row number is
				' appended.
				If row Mod 1000 = 0 Then
					AppHelpers.Tick()
					With _panel
						RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(874208) & row)
					End With
				End If

				' After this call, IsMissing and ExtraValues hold the row's flags and values by
				' column, and PrintDigits is used as the count of missing entries.
				ExportHelpers.CollectMissingFlags(row, _chartParams.SubgroupSize, CellGrid, IsMissing, ExtraValues, PrintDigits)

				' A missing label cell is taken off the missing count, so only data columns decide
				' whether the row is kept. A row is kept when fewer than SubgroupSize values are
				' missing; for example, with size 5, a row with all 5 missing is skipped.
				If PrintDigits <> 0 Then
					If _chartParams.LabelVar > 0 AndAlso ValueEntries(ReplicationIndex).IsMissing Then PrintDigits -= 1
				End If
				If PrintDigits < _chartParams.SubgroupSize Then
					_chartParams.obscount += 1
					SubgroupIndex = _chartParams.obscount
					XbarCharts(_chartParams.obscount).Row = row
					XbarCharts(_chartParams.obscount).Segment = -1
					' The segment ends up as the last segment whose rFirst is at or before the
					' row. It is positive if the row is inside that segment, negative if the row
					' is past its end, and -1 if the row precedes every segment. Example: with
					' segments 1..10 and 21..30, row 15 gives -1, row 25 gives 2 and row 5 gives
					' 1. Only positive segments feed the per-segment sums.
					For SortKey = 1 To _chartParams.CalcRows.NumSegments
						If _chartParams.CalcRows.rFirst(SortKey) <= row Then
							If row <= _chartParams.CalcRows.RLast(SortKey) Then
								XbarCharts(_chartParams.obscount).Segment = SortKey
							Else
								XbarCharts(_chartParams.obscount).Segment = -SortKey
							End If
						End If
					Next SortKey
					SegmentIndex = XbarCharts(_chartParams.obscount).Segment
					XbarCharts(_chartParams.obscount).Missing = PrintDigits
					' The group label comes from the column after the data columns when that cell
					' is non-empty, otherwise from the row number as text. The point label comes
					' from the column after that, otherwise it is empty.
					If _chartParams.LabelVar > 0 Then
						FileName = CStr(CellGrid(row, _chartParams.SubgroupSize + 1))
						If FileName > "" Then
							GroupNames(_chartParams.obscount) = FileName
						Else
							GroupNames(_chartParams.obscount) = Format(row, "")
						End If
					Else
						GroupNames(_chartParams.obscount) = Format(row, "")
					End If

					If _chartParams.PointLabelVar > 0 Then
						FileName = CStr(CellGrid(row, _chartParams.SubgroupSize + 2))
						If FileName > "" Then
							VariableNames(_chartParams.obscount) = FileName
						Else
							VariableNames(_chartParams.obscount) = ""
						End If
					Else
						VariableNames(_chartParams.obscount) = ""
					End If

					' LastRow counts the present values, [Step] sums them and then becomes their
					' mean, and FloorValue/PeakValue give the subgroup range. RawData is sized for
					' every column and then trimmed to LastRow, so it holds only present values in
					' column order. GroupVariances keeps this subgroup's values by column for the
					' deviation pass below.
					LastRow = 0
					[Step] = 0
					FloorValue = 1.7E+308
					PeakValue = -1.7E+308
					ReDim Preserve XbarCharts(SubgroupIndex).RawData(_chartParams.NumVars)
					For SortKey = 1 To _chartParams.NumVars
						If Not IsMissing(SortKey) Then
							DefaultValue = CDbl(ExtraValues(SortKey))
							GroupVariances(SortKey) = DefaultValue
							'Store the minimum and maximum for the first level SubGroup
							MathHelper.UpdateRange(DefaultValue, Shift, Scale)
							MathHelper.UpdateRange(DefaultValue, FloorValue, PeakValue)
							[Step] += GroupVariances(SortKey)
							LastRow += 1
							XbarCharts(SubgroupIndex).RawData(LastRow) = DefaultValue
						End If
					Next SortKey

					XbarCharts(SubgroupIndex).NumRawData = LastRow
					ReDim Preserve XbarCharts(SubgroupIndex).RawData(LastRow)
					XbarCharts(SubgroupIndex).Range = PeakValue - FloorValue

					' Per segment, Count counts subgroups and Permutation counts values.
					' ResidualMatrix column 1 sums the values and CenterLine sums the ranges;
					' these are divided into means after the loop.
					If SegmentIndex > 0 Then
						'compute number of values used to compute Xbar-bar for Seg
						_chartParams.Count(SegmentIndex) += 1
						Permutation(SegmentIndex) += LastRow
						'Sum Xbar's for each segment
						ResidualMatrix(SegmentIndex, 1) += [Step]
						'Sum ranges for each segment
						CenterLine(SegmentIndex) += XbarCharts(SubgroupIndex).Range
					End If
					XbarCharts(SubgroupIndex).Count = LastRow
					[Step] /= LastRow
					XbarCharts(SubgroupIndex).xbar = [Step]
					' ShowMA and ShowEwmaXbar both reset the same Ewmaxbar and ExLimits fields to
					' the sentinel. ShowEwmaR resets the range-side fields.
					If _chartParams.ShowMA = 1 Then
						XbarCharts(SubgroupIndex).Ewmaxbar = -1.7E+308
						XbarCharts(SubgroupIndex).ExLimits.Upper = -1.7E+308
						XbarCharts(SubgroupIndex).ExLimits.Lower = -1.7E+308
					End If
					If _chartParams.ShowEwmaXbar = 1 Then
						XbarCharts(SubgroupIndex).Ewmaxbar = -1.7E+308
						XbarCharts(SubgroupIndex).ExLimits.Upper = -1.7E+308
						XbarCharts(SubgroupIndex).ExLimits.Lower = -1.7E+308
					End If
					If _chartParams.ShowEwmaR = 1 Then
						XbarCharts(SubgroupIndex).EwmaRbar = -1.7E+308
						XbarCharts(SubgroupIndex).ErLimits.Upper = -1.7E+308
						XbarCharts(SubgroupIndex).ErLimits.Lower = -1.7E+308
					End If
					'Store the minimum and maximum range values for the selected data
					MathHelper.UpdateRange(XbarCharts(SubgroupIndex).Range, LowerControlLimit, UpperControlLimit)
					'Store the minimum and maximum averages for the selected data
					MathHelper.UpdateRange(XbarCharts(SubgroupIndex).xbar, AxisLength, AxisOrigin)
					' mincount keeps the smallest positive value count in the segment, starting
					' from NumVars.
					If (LastRow > 0 And SegmentIndex > 0) AndAlso LastRow < _chartParams.mincount(SegmentIndex) Then
						_chartParams.mincount(SegmentIndex) = LastRow
					End If

					'Keep track of the largest number of values used to compute subgroup xbar.
					If LastRow > _chartParams.MaxCount Then
						_chartParams.MaxCount = LastRow
					End If

					'Keep track of the largest number of values used to compute subgroup xbar in each segment.
					If SegmentIndex > 0 AndAlso LastRow > BinIndices(SegmentIndex) Then
						BinIndices(SegmentIndex) = LastRow
					End If
					If SegmentIndex > 0 Then CumulativeCounts(SegmentIndex) += 1

					' For two or more values this computes the sample standard deviation with
					' divisor n-1. SeriesCount makes SsTotalCount and BottomValues count every
					' value after the first, that is n-1. Example: values 2, 4, 6 give mean 4,
					' squared deviations 4, 0 and 4 summing to 8, and s = sqrt(8/2) = 2. TopValues
					' gains 8, BottomValues gains 2, LeftValues gains 8 and RightValues gains 2.
					If LastRow > 1 Then
						If SegmentIndex > 0 Then FrequencyCounts(SegmentIndex) += 1
						SeriesCount = 0
						XbarCharts(SubgroupIndex).StandardDeviation = 0
						For SortKey = 1 To _chartParams.NumVars
							If Not IsMissing(SortKey) Then
								LowerBound = GroupVariances(SortKey) - [Step]
								LowerBound *= LowerBound
								XbarCharts(SubgroupIndex).SSTotal += LowerBound
								If SegmentIndex > 0 Then TopValues(SegmentIndex) += LowerBound
								XbarCharts(SubgroupIndex).StandardDeviation += LowerBound
								If SeriesCount = 1 Then
									XbarCharts(SubgroupIndex).SsTotalCount += 1
									If SegmentIndex > 0 Then BottomValues(SegmentIndex) += 1
								End If
								SeriesCount = 1
							End If
						Next SortKey
						' A subgroup whose values are all equal has zero spread. It still counts
						' in TopValues, BottomValues and Count, but is left out of LeftValues,
						' RightValues, BoundValues and the standard-deviation range.
						If XbarCharts(SubgroupIndex).StandardDeviation > 0 Then
							XbarCharts(SubgroupIndex).StandardDeviation = Sqrt(XbarCharts(SubgroupIndex).StandardDeviation / (LastRow - 1))
							If SegmentIndex > 0 Then
								LeftValues(SegmentIndex) += XbarCharts(SubgroupIndex).StandardDeviation * XbarCharts(SubgroupIndex).StandardDeviation * (LastRow - 1)
								RightValues(SegmentIndex) += LastRow - 1
							End If
							MathHelper.UpdateRange(XbarCharts(SubgroupIndex).StandardDeviation, KernelWidth, SpanValue)
							If SegmentIndex > 0 Then BoundValues(SegmentIndex) += XbarCharts(SubgroupIndex).StandardDeviation
						End If
					ElseIf Not IsMissing(1) AndAlso SegmentIndex > 0 Then
						XValues(SegmentIndex) += 1
						ZValues(SegmentIndex) += GroupVariances(1)
						YValues(SegmentIndex) += GroupVariances(1) * GroupVariances(1)
					End If
				End If
			Next row
		Else 'input is count
			' Count input scans rows First..Last directly. The arrays are sized Last because
			' obscount can never exceed the number of rows scanned.
			ReDim ExtraValues(PivotIndex)
			_chartParams.obscount = 0
			ReDim XbarCharts(_chartParams.Last)
			ReDim GroupNames(_chartParams.Last)
			ReDim VariableNames(_chartParams.Last)

			For CurrentRow = _chartParams.First To _chartParams.Last
				If CurrentRow Mod 1000 = 0 Then
					AppHelpers.Tick()
					With _panel
						RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentRow)
					End With
				End If
				' A row is used only if TryAdvance and RowInUse both accept it. ApplyRowValues
				' then fills ExtraValues by source variable and ValueEntries by data column, with
				' PrintDigits as the missing count.
				If ConditionChecker.TryAdvance(CurrentRow) Then
					IsAutoScale = ControlChartHelpers.RowInUse(CurrentRow, _chartParams)
					If IsAutoScale Then	'get data for this row
						ExportHelpers.ApplyRowValues(CurrentRow, ReplicationIndex, ValueEntries, ExtraValues, PrintDigits)
						If PrintDigits <> 0 Then
							' Missing label and point-label entries are taken off the missing
							' count. The row is kept when fewer than NumVars data values are
							' missing.
							If _chartParams.LabelVar > 0 AndAlso ValueEntries(LastError).IsMissing Then PrintDigits -= 1
							If _chartParams.PointLabelVar > 0 AndAlso ValueEntries(StatusCode).IsMissing Then PrintDigits -= 1
						End If
						If PrintDigits < _chartParams.NumVars Then
							_chartParams.obscount += 1
							SubgroupIndex = _chartParams.obscount
							XbarCharts(_chartParams.obscount).Row = CurrentRow
							XbarCharts(_chartParams.obscount).Segment = -1
							' Same segment rule as the grid path: last matching segment, negative
							' past its end, -1 before all segments.
							For SortKey = 1 To _chartParams.CalcRows.NumSegments
								If _chartParams.CalcRows.rFirst(SortKey) <= CurrentRow Then
									If CurrentRow <= _chartParams.CalcRows.RLast(SortKey) Then
										XbarCharts(_chartParams.obscount).Segment = SortKey
									Else
										XbarCharts(_chartParams.obscount).Segment = -SortKey
									End If
								End If
							Next SortKey
							SegmentIndex = XbarCharts(_chartParams.obscount).Segment
							XbarCharts(_chartParams.obscount).Missing = PrintDigits
							' Labels here are read from the source variable numbered LabelVar or
							' PointLabelVar instead of fixed columns after the data.
							If _chartParams.LabelVar > 0 Then
								FileName = CStr(ExtraValues(_chartParams.LabelVar))
								If FileName > "" Then
									GroupNames(_chartParams.obscount) = FileName
								Else
									GroupNames(_chartParams.obscount) = Format(CurrentRow, "")
								End If
							Else
								GroupNames(_chartParams.obscount) = Format(CurrentRow, "")
							End If

							If _chartParams.PointLabelVar > 0 Then
								FileName = CStr(ExtraValues(_chartParams.PointLabelVar))
								If FileName > "" Then
									VariableNames(_chartParams.obscount) = FileName
								Else
									VariableNames(_chartParams.obscount) = ""
								End If
							Else
								VariableNames(_chartParams.obscount) = ""
							End If
							LastRow = 0
							[Step] = 0
							FloorValue = 1.7E+308
							PeakValue = -1.7E+308
							ReDim Preserve XbarCharts(SubgroupIndex).RawData(_chartParams.NumVars)

							' Values are fetched through each column's VarNo, so data columns may
							' map to any source variable. The statistics that follow mirror the
							' grid path step for step.
							For SortKey = 1 To _chartParams.NumVars
								If Not ValueEntries(SortKey).IsMissing Then
									DefaultValue = CDbl(ExtraValues(ValueEntries(SortKey).VarNo))
									GroupVariances(SortKey) = DefaultValue
									'Store the minimum and maximum for the first level SubGroup
									MathHelper.UpdateRange(DefaultValue, Shift, Scale)
									MathHelper.UpdateRange(DefaultValue, FloorValue, PeakValue)
									[Step] += GroupVariances(SortKey)
									LastRow += 1
									XbarCharts(SubgroupIndex).RawData(LastRow) = DefaultValue
								End If
							Next SortKey

							XbarCharts(SubgroupIndex).NumRawData = LastRow
							ReDim Preserve XbarCharts(SubgroupIndex).RawData(LastRow)
							XbarCharts(SubgroupIndex).Range = PeakValue - FloorValue

							If SegmentIndex > 0 Then
								'compute number of values used to compute Xbar-bar for Seg
								_chartParams.Count(SegmentIndex) += 1
								Permutation(SegmentIndex) += LastRow
								'Sum Xbar's for each segment
								ResidualMatrix(SegmentIndex, 1) += [Step]
								'Sum ranges for each segment
								CenterLine(SegmentIndex) += XbarCharts(SubgroupIndex).Range
							End If
							XbarCharts(SubgroupIndex).Count = LastRow
							[Step] /= LastRow
							XbarCharts(SubgroupIndex).xbar = [Step]
							If _chartParams.ShowMA = 1 Then
								XbarCharts(SubgroupIndex).Ewmaxbar = -1.7E+308
								XbarCharts(SubgroupIndex).ExLimits.Upper = -1.7E+308
								XbarCharts(SubgroupIndex).ExLimits.Lower = -1.7E+308
							End If
							If _chartParams.ShowEwmaXbar = 1 Then
								XbarCharts(SubgroupIndex).Ewmaxbar = -1.7E+308
								XbarCharts(SubgroupIndex).ExLimits.Upper = -1.7E+308
								XbarCharts(SubgroupIndex).ExLimits.Lower = -1.7E+308
							End If
							If _chartParams.ShowEwmaR = 1 Then
								XbarCharts(SubgroupIndex).EwmaRbar = -1.7E+308
								XbarCharts(SubgroupIndex).ErLimits.Upper = -1.7E+308
								XbarCharts(SubgroupIndex).ErLimits.Lower = -1.7E+308
							End If
							'Store the minimum and maximum range values for the selected data
							MathHelper.UpdateRange(XbarCharts(SubgroupIndex).Range, LowerControlLimit, UpperControlLimit)
							'Store the minimum and maximum averages for the selected data
							MathHelper.UpdateRange(XbarCharts(SubgroupIndex).xbar, AxisLength, AxisOrigin)
							If (LastRow > 0 And SegmentIndex > 0) AndAlso LastRow < _chartParams.mincount(SegmentIndex) Then
								_chartParams.mincount(SegmentIndex) = LastRow
							End If

							'Keep track of the largest number of values used to compute subgroup xbar.
							If LastRow > _chartParams.MaxCount Then
								_chartParams.MaxCount = LastRow
							End If

							'Keep track of the largest number of values used to compute subgroup xbar in each segment.
							If SegmentIndex > 0 AndAlso LastRow > BinIndices(SegmentIndex) Then
								BinIndices(SegmentIndex) = LastRow
							End If
							If SegmentIndex > 0 Then CumulativeCounts(SegmentIndex) += 1

							If LastRow > 1 Then
								If SegmentIndex > 0 Then FrequencyCounts(SegmentIndex) += 1
								SeriesCount = 0
								XbarCharts(SubgroupIndex).StandardDeviation = 0
								For SortKey = 1 To _chartParams.NumVars
									If Not ValueEntries(SortKey).IsMissing Then
										LowerBound = GroupVariances(SortKey) - [Step]
										LowerBound *= LowerBound
										XbarCharts(SubgroupIndex).SSTotal += LowerBound
										If SegmentIndex > 0 Then TopValues(SegmentIndex) += LowerBound
										XbarCharts(SubgroupIndex).StandardDeviation += LowerBound
										If SeriesCount = 1 Then
											XbarCharts(SubgroupIndex).SsTotalCount += 1
											If SegmentIndex > 0 Then BottomValues(SegmentIndex) += 1
										End If
										SeriesCount = 1
									End If
								Next SortKey
								If XbarCharts(SubgroupIndex).StandardDeviation > 0 Then
									XbarCharts(SubgroupIndex).StandardDeviation = Sqrt(XbarCharts(SubgroupIndex).StandardDeviation / (LastRow - 1))
									If SegmentIndex > 0 Then
										LeftValues(SegmentIndex) += XbarCharts(SubgroupIndex).StandardDeviation * XbarCharts(SubgroupIndex).StandardDeviation * (LastRow - 1)
										RightValues(SegmentIndex) += LastRow - 1
									End If
									MathHelper.UpdateRange(XbarCharts(SubgroupIndex).StandardDeviation, KernelWidth, SpanValue)
									If SegmentIndex > 0 Then BoundValues(SegmentIndex) += XbarCharts(SubgroupIndex).StandardDeviation
								End If
							ElseIf Not ValueEntries(1).IsMissing AndAlso SegmentIndex > 0 Then
								XValues(SegmentIndex) += 1
								ZValues(SegmentIndex) += GroupVariances(1)
								YValues(SegmentIndex) += GroupVariances(1) * GroupVariances(1)
							End If
						End If
					End If
				End If
			Next CurrentRow

			' When every subgroup has a single value, the method is 1 or 3, and a row exists
			' before First, the column 1 value of row First-1 is stored. This lets the first
			' subgroup's moving range have a predecessor; a missing value there stores the
			' sentinel.
			If _chartParams.MaxCount = 1 AndAlso ((_chartParams.CalcRows.Method = 1) Or (_chartParams.CalcRows.Method = 3)) AndAlso _chartParams.First > 1 Then
				ReDim DisplayValues(1)
				ExportHelpers.ApplyRowValues(_chartParams.First - 1, ReplicationIndex, ValueEntries, DisplayValues, PrintDigits)
				If Not ValueEntries(1).IsMissing Then
					XbarBeforeFirst = CDbl(DisplayValues(ValueEntries(1).VarNo))
				Else
					XbarBeforeFirst = -1.7E+308
				End If
			End If
		End If

		'Set minimum and maximum row numbers for each segment
		If ColumnSpan <> 0 Then
			ReDim ColumnOrder(BinCount)
			For SegmentIndex = 1 To BinCount
				ColumnOrder(SegmentIndex) = _chartParams.Last
			Next SegmentIndex
			ReDim RowOrder(BinCount)
			For SubgroupIndex = 1 To _chartParams.obscount
				SegmentIndex = Abs(XbarCharts(SubgroupIndex).Segment)
				If SegmentIndex > 0 Then
					CurrentRow = XbarCharts(SubgroupIndex).Row
					If CurrentRow > RowOrder(SegmentIndex) Then
						RowOrder(SegmentIndex) = CurrentRow
					End If
					If CurrentRow < ColumnOrder(SegmentIndex) Then
						ColumnOrder(SegmentIndex) = CurrentRow
					End If
				End If
			Next SubgroupIndex
		End If

		AppHelpers.Tick()
		'Check if there are any data to plot
		If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
			Title = _messages(117)
			Exit Sub
		End If

		'Redimension array to remove holes when there were missing values.
		ReDim Preserve XbarCharts(_chartParams.obscount)

		' The chart constants depend only on MaxCount, with a floor of 2, so every segment gets
		' the same values on each pass. MarginRight holds the ComputeC4 result, which also feeds
		' FirstMeanConstant.
		For SegmentIndex = 1 To BinCount
			If _chartParams.MaxCount > 1 Then
				Residual = MathHelper2.ComputeD2(_chartParams.MaxCount, SampleValues)
				Target = MathHelper2.ComputeD3(_chartParams.MaxCount, FittedValues)
				MarginRight = MathHelper2.ComputeC4(_chartParams.MaxCount)
				_chartParams.FirstMeanConstant = MathHelper2.ComputeF1(_chartParams.MaxCount, MarginRight)
			Else
				Residual = MathHelper2.ComputeD2(2, SampleValues)
				Target = MathHelper2.ComputeD3(2, FittedValues)
				MarginRight = MathHelper2.ComputeC4(2)
				_chartParams.FirstMeanConstant = MathHelper2.ComputeF1(2, MarginRight)
			End If

			' Probabilities becomes the pooled variance, sum of squared deviations over sum of
			' n-1, and ScatterWeights column 1 becomes the pooled standard deviation from
			' non-zero-spread subgroups. Example: two subgroups of 3 with squared deviation sums 8
			' and 2 give 10/4 = 2.5 and sqrt(2.5) ≈ 1.58. A segment with BottomValues of 1 or less
			' gets 0.
			If BottomValues(SegmentIndex) > 1 Then
				Probabilities(SegmentIndex) = TopValues(SegmentIndex) / BottomValues(SegmentIndex)
				If DegreesOfFreedom = 1 Then
					ScatterWeights(SegmentIndex, 1) = If(RightValues(SegmentIndex) > 0, Sqrt(LeftValues(SegmentIndex) / RightValues(SegmentIndex)), 0)
				End If
			Else
				Probabilities(SegmentIndex) = 0
				ScatterWeights(SegmentIndex, 1) = 0
			End If

			' With one value per subgroup the range chart is turned off. Each subgroup's Range is
			' replaced by its moving range, which also widens the range minimum and maximum.
			If _chartParams.MaxCount = 1 Then
				_chartParams.RangeChart = 0
				'Message for Notes Window
				With _panel
					RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(133))
				End With
				'Compute Rbar for one obs samples
				MovingRangeCount = 0
				MovingRangeSum = 0
				If _chartParams.CalcRows.Method = 1 Or _chartParams.CalcRows.Method = 3 Then
					If _chartParams.First > 1 Then
						PreviousXbar = XbarBeforeFirst
					Else
						PreviousXbar = -1.7E+308
					End If
				Else
					PreviousXbar = -1.7E+308
				End If
				' This runs once per segment but walks every subgroup, so AverageMovingRange pools moving
				' ranges from all segments. Each range is the absolute change from the previous
				' mean that is not a sentinel. With no seed, the first range is the sentinel.
				' Example: means 5, 8, 6 give ranges sentinel, 3, 2, so AverageMovingRange is 2.5.
				For SubgroupIndex = 1 To _chartParams.obscount
					If SubgroupIndex Mod 1000 = 0 Then
						AppHelpers.Tick()
						With _panel
							RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
						End With
					End If
					CurrentXbar = XbarCharts(SubgroupIndex).xbar
					If PreviousXbar <> -1.7E+308 And CurrentXbar <> -1.7E+308 Then
						MovingRangeCount += 1
						XbarCharts(SubgroupIndex).Range = Abs(PreviousXbar - CurrentXbar)
						MathHelper.UpdateRange(XbarCharts(SubgroupIndex).Range, LowerControlLimit, UpperControlLimit)
						MovingRangeSum += XbarCharts(SubgroupIndex).Range
					Else
						XbarCharts(SubgroupIndex).Range = -1.7E+308
					End If

					If CurrentXbar <> -1.7E+308 Then
						PreviousXbar = CurrentXbar
					End If
				Next SubgroupIndex

				AppHelpers.Tick()
				If MovingRangeCount > 0 Then
					AverageMovingRange = MovingRangeSum / MovingRangeCount
				Else
					AverageMovingRange = 0
				End If
			End If

			' The segment grand mean is weighted by value count, not by subgroup. Example:
			' subgroups with sums 12 over 3 values and 10 over 2 values give 22/5 = 4.4. It is
			' copied to columns 1..3.
			If Permutation(SegmentIndex) > 0 Then
				ProbabilityMatrix(SegmentIndex, 1) = ResidualMatrix(SegmentIndex, 1) / Permutation(SegmentIndex)
				ProbabilityMatrix(SegmentIndex, 2) = ProbabilityMatrix(SegmentIndex, 1)
				ProbabilityMatrix(SegmentIndex, 3) = ProbabilityMatrix(SegmentIndex, 1)
			End If

			' For multi-value subgroups, columns 1..3 of CorrelationMatrix hold the average range
			' and columns 2..3 of SmoothingMatrix hold the average standard deviation.
			' SmoothingMatrix column 1 holds the pooled standard deviation. The divisor Count also
			' includes single-value and zero-spread subgroups.
			If _chartParams.Count(SegmentIndex) > 0 Then
				If _chartParams.MaxCount > 1 Then
					CorrelationMatrix(SegmentIndex, 2) = CenterLine(SegmentIndex) / _chartParams.Count(SegmentIndex)
					CorrelationMatrix(SegmentIndex, 3) = CorrelationMatrix(SegmentIndex, 2)
					CorrelationMatrix(SegmentIndex, 1) = CorrelationMatrix(SegmentIndex, 2)
					SmoothingMatrix(SegmentIndex, 3) = BoundValues(SegmentIndex) / _chartParams.Count(SegmentIndex)
					SmoothingMatrix(SegmentIndex, 2) = SmoothingMatrix(SegmentIndex, 3)
					SmoothingMatrix(SegmentIndex, 1) = ScatterWeights(SegmentIndex, 1)
				Else
					CorrelationMatrix(SegmentIndex, 2) = AverageMovingRange
					CorrelationMatrix(SegmentIndex, 3) = AverageMovingRange
					CorrelationMatrix(SegmentIndex, 1) = AverageMovingRange
					SmoothingMatrix(SegmentIndex, 3) = 0
					SmoothingMatrix(SegmentIndex, 2) = 0

					If XValues(SegmentIndex) > 1 Then
						ZValues(SegmentIndex) = ZValues(SegmentIndex) / XValues(SegmentIndex)
						SmoothingMatrix(SegmentIndex, 1) = (YValues(SegmentIndex) - ZValues(SegmentIndex) * ZValues(SegmentIndex) * XValues(SegmentIndex)) / (XValues(SegmentIndex) - 1)
						If SmoothingMatrix(SegmentIndex, 1) < 0 Then
							SmoothingMatrix(SegmentIndex, 1) = 0
						End If
						SmoothingMatrix(SegmentIndex, 1) = Sqrt(SmoothingMatrix(SegmentIndex, 1))
						LowerLimit = MathHelper2.ComputeC4(XValues(SegmentIndex))
						ScatterWeights(SegmentIndex, 1) = SmoothingMatrix(SegmentIndex, 1) / LowerLimit
					End If
				End If
			End If

			'Choose std dev approach
			Select Case ReferenceGroup
				Case 0 'Bina & Keats & Charm
					If _chartParams.RangeChart = 0 Then
						ReferenceCount = 2
					Else
						ReferenceCount = 3
					End If
				Case 1 ' This one put in for debugging to match Montgomery problem 6.31
					ReferenceCount = 1
				Case 2, 3
					ReferenceCount = 0
			End Select

			' AxisStep holds the ComputeC4 result, Correlation the ComputeD2 result and
			' ThirdMeanConstant the ComputeD3 result. These convert between sigma and average
			' range or standard deviation below.
			AxisStep = MarginRight
			_chartParams.ThirdMeanConstant = Target
			Correlation = Residual

			' Column 0 sigma is 0 when DecimalPlaces is 0, FixedSigma for StageType 0, and
			' otherwise a per-segment Errors entry. Segments past ParameterCount fall back to
			' Errors(TermCount).
			If DegreesOfFreedom = 1 Then
				If DecimalPlaces = 0 Then
					ScatterWeights(SegmentIndex, 0) = 0
				ElseIf _chartParams.StageType = 0 Then
					ScatterWeights(SegmentIndex, 0) = _chartParams.FixedSigma
				ElseIf SegmentIndex <= ParameterCount Then
					ScatterWeights(SegmentIndex, 0) = Errors(SegmentIndex)
				Else
					ScatterWeights(SegmentIndex, 0) = Errors(TermCount)
				End If
			End If

			' The range center for column 0 is sigma times the ComputeD2 result. The
			' standard-deviation center is sigma itself when MissingCount is 1, otherwise sigma
			' times the ComputeC4 result.
			CorrelationMatrix(SegmentIndex, 0) = ScatterWeights(SegmentIndex, 0) * Correlation
			If MissingCount = 1 Then
				SmoothingMatrix(SegmentIndex, 0) = ScatterWeights(SegmentIndex, 0)
			Else
				SmoothingMatrix(SegmentIndex, 0) = ScatterWeights(SegmentIndex, 0) * AxisStep
			End If

			' Column 0 mean is 0 without a fixed mean, fixedxbar for StageType 0, and otherwise a
			' per-segment Predictions entry, with TermCount as the fallback index.
			If DegreesOfFreedom = 1 Then
				If _chartParams.FixedMeanInt = 0 Then
					ProbabilityMatrix(SegmentIndex, 0) = 0
				ElseIf _chartParams.StageType = 0 Then
					ProbabilityMatrix(SegmentIndex, 0) = _chartParams.fixedxbar
				ElseIf SegmentIndex <= TermCount Then
					ProbabilityMatrix(SegmentIndex, 0) = Predictions(SegmentIndex)
				Else
					ProbabilityMatrix(SegmentIndex, 0) = Predictions(TermCount)
				End If
			End If

			AppHelpers.Tick()
			' Columns 2 and 3 of ScatterWeights become sigma estimates: average range over the
			' ComputeD2 result and average standard deviation over the ComputeC4 result. For
			' example, an average range of 4 with a result of 2 gives 2. The copy loop overwrites
			' ResidualMatrix column 1, which held the segment value sum, with the grand mean.
			_sigmaTable(SegmentIndex, 0) = ScatterWeights(SegmentIndex, 0)
			CovarianceMatrix(SegmentIndex, 0) = CorrelationMatrix(SegmentIndex, 0)
			_altMeanTable(SegmentIndex, 0) = SmoothingMatrix(SegmentIndex, 0)
			ResidualMatrix(SegmentIndex, 0) = ProbabilityMatrix(SegmentIndex, 0)
			ScatterWeights(SegmentIndex, 2) = CorrelationMatrix(SegmentIndex, 2) / Correlation
			ScatterWeights(SegmentIndex, 3) = SmoothingMatrix(SegmentIndex, 3) / AxisStep
			If _chartParams.MaxCount > 1 Then ScatterWeights(SegmentIndex, 1) = SmoothingMatrix(SegmentIndex, 1)
			For SortKey = 1 To 3
				_sigmaTable(SegmentIndex, SortKey) = ScatterWeights(SegmentIndex, SortKey)
				_altMeanTable(SegmentIndex, SortKey) = SmoothingMatrix(SegmentIndex, SortKey)
				ResidualMatrix(SegmentIndex, SortKey) = ProbabilityMatrix(SegmentIndex, SortKey)
				CovarianceMatrix(SegmentIndex, SortKey) = CorrelationMatrix(SegmentIndex, SortKey)
			Next SortKey
		Next SegmentIndex

		' Column 0 sigma is replaced by the column chosen through ReferenceCount. The mean becomes
		' the computed grand mean when no fixed mean is set, otherwise the column 0 fixed or
		' staged value.
		If DegreesOfFreedom = 1 Then
			For SegmentIndex = 1 To BinCount
				ScatterWeights(SegmentIndex, 0) = _sigmaTable(SegmentIndex, ReferenceCount)
				If _chartParams.FixedMeanInt = 0 Then
					ProbabilityMatrix(SegmentIndex, 0) = ResidualMatrix(SegmentIndex, 1)
				Else
					ProbabilityMatrix(SegmentIndex, 0) = ResidualMatrix(SegmentIndex, 0)
				End If
			Next SegmentIndex
		End If

		' For DegreesOfFreedom 2 with several segments, SaveFileName gains one text piece each
		' time the subgroup segment changes, naming the index of the last subgroup before the
		' change. A move to a negative segment also counts as a change, and tracking starts from
		' segment 1.
		If DegreesOfFreedom = 2 Then
			If BinCount > 1 Then
				currentSegment = 1
				For obsIndex = 1 To _chartParams.obscount
					If XbarCharts(obsIndex).Segment <> currentSegment Then
						lastObs = obsIndex - 1
						SaveFileName = SaveFileName & StringTable2.GetText(50052) & lastObs.ToString() & StringTable2.GetText(820160)
						currentSegment = XbarCharts(obsIndex).Segment
					End If
				Next obsIndex
			Else
				SaveFileName = ""
			End If
		End If

		' The moving-average and EWMA minimum/maximum pairs are seeded like the ranges above.
		' CountRunExceptions runs once after ComputeSpecBounds with ChartType 1, then again after
		' ComputeXbarLimits with ChartType 0, before ComputeControlLimits.
		_chartParams.MAmin = 1.7E+308
		_chartParams.MAmax = -1.7E+308
		_chartParams.xewmamin = 1.7E+308
		_chartParams.xewmamax = -1.7E+308
		_chartParams.REWMAmin = 1.7E+308
		_chartParams.REWMAmax = -1.7E+308
		RulerCount = 1
		_chartParams.ChartType = 1
		ComputeSpecBounds()
		CountRunExceptions()
		_chartParams.ChartType = 0
		ComputeXbarLimits()
		CountRunExceptions()
		ComputeControlLimits()
	End Sub
End Class
End Namespace
