' Reads survival-style records from the current data rows, groups them, and runs group comparison
' tests on them. LoadWeibullRows filters and codes raw rows into a row table sorted by time and a
' list of distinct group values. BuildWeibullGroups must then run on that table: it fills
' per-group summaries, merges duplicate rows and writes one block per distinct time within each
' group, replacing the row table with the merged rows. FillCurvePlot turns those blocks into a
' step plot once their estimate arrays have been filled by other code. The three public tests read
' the merged rows, blocks and group summaries and write a statistic, degrees of freedom and
' p-value into an EstimateResult, or set ErrorState when an exception occurs.
Option Strict Off
Option Explicit On

Namespace Charting

	Partial Module WeibullFunctions2

		''' <summary>
		''' A data row, up to the last data row, is used only if it passes
		''' ConditionChecker.TryAdvance. It is then accepted only if it has a positive time after
		''' the zero substitution, a censor-column text that matches an event label or a censored
		''' label, and, when a count column is set, a count of at least 1. Accepted rows are packed
		''' from index 1 of rows in source order, so rows holds RowCount valid entries even though
		''' it is sized for every data row. With fewer than three accepted rows, errorMessage is set
		''' and the method returns before groupText is built or rows are sorted.
		''' </summary>
		Public Sub LoadWeibullRows(ByRef settings As StatisticalRecords.ChartSettings, ByRef factors As StatisticalTypes.FactorType(), ByRef rowTypes As ValueModule.ValueType(), ByRef groupText As String(), ByRef groupValues As Object(), ByRef rows() As StatisticalRecords.WeibullRowType, ByRef rowData As Object(), ByRef errorMessage As String, ByRef panel As BRAVATRO.PanelFrm)
			' GroupCount becomes the running number of distinct group values, RowCount the number
			' of accepted rows, and LargestTime the largest accepted time.
			settings.GroupCount = 0
			errorMessage = ""
			Dim count As Double
			Dim groupString As String
			Dim formatObject As Object
			Dim found As Integer
			Dim groupUpper As Integer
			Dim badRow As Integer
			Dim numObs As Integer
			Dim tMax As Double
			Dim response As Double
			Dim matched As Integer
			Dim rw As Integer, grp As Integer, n As Integer, g As Integer, gg As Integer

			'Put up status message
			With panel
				RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(713487))
			End With

			numObs = ExportHelpers.GetLastDataRow()
			ArrayHelper2.DimWeibullTable(numObs, rows)
			groupUpper = 10
			ReDim groupValues(groupUpper)
			settings.LargestTime = 0
			settings.RowCount = 0

			' The progress note and status tick fire on every 50th source row, counting all rows
			' rather than accepted ones.
			For rw = 1 To numObs
				If rw Mod 50 = 0 Then
					With panel
						RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(819517) & CStr(rw))
					End With
					AppHelpers.Tick() 'update status bar
				End If

				If ConditionChecker.TryAdvance(rw) Then
					ExportHelpers.ApplyRowValues(rw, settings.VariableCount, rowTypes, rowData, badRow)

					' badRow is cleared after ApplyRowValues, so whether the row is rejected
					' depends only on the checks that follow.
					badRow = 0
					'check for errors
					If Not rowTypes(1).IsMissing Then
						response = CDbl(rowData(rowTypes(1).VarNo))
						' A zero time takes ZeroTimeValue and is still rejected unless ZeroTimeValue is
						' positive.
						If response = 0 Then
							response = settings.ZeroTimeValue
						End If
						If response <= 0 Then badRow = 1
					Else
						badRow = 1
					End If

					' Labels are compared after trimming the censor-column text. Event labels are
					' searched first, so a text listed both as an event label and as a censored
					' label becomes the event code. Example with RowLabels(1)="F",
					' RowLabels(2)="M" and ColumnLabels(1)="S": "M" gives Censor 2, "S" gives
					' Censor 0, and any other text rejects the row.
					groupString = Trim(CStr(rowData(settings.CensorColumn)))
					matched = -1
					If settings.EventCodeCount > 0 Then
						For grp = 1 To settings.EventCodeCount
							If groupString = settings.RowLabels(grp) Then
								matched = grp
								Exit For
							End If
						Next grp
					End If
					If settings.CensoredLabelCount > 0 And matched = -1 Then
						For n = 1 To settings.CensoredLabelCount
							If groupString = settings.ColumnLabels(n) Then
								matched = 0
								Exit For
							End If
						Next n
					End If
					If matched = -1 Then badRow = 1

					' With no count column each row weighs 1. Otherwise the count is read from the
					' row and any value below 1 rejects it; fractional counts of at least 1 are
					' kept as they are.
					If settings.CountColumn = 0 Then
						count = 1
					Else
						count = CDbl(rowData(settings.CountColumn))
						If count < 1 Then badRow = 1
					End If

					If badRow = 0 Then
						settings.RowCount = settings.RowCount + 1

						With rows(settings.RowCount)
							.Row = rw
							.Censor = matched
							.Count = count
							.Time = response
						End With
						If settings.LargestTime < response Then settings.LargestTime = response
						If settings.LargestTime < tMax Then settings.LargestTime = tMax

						' Group values are kept in first-seen order in groupValues(1..GroupCount).
						' A linear search with AreVariantsEqual, under the factor's data type,
						' finds them, so each distinct value is stored once. Capacity grows 10
						' slots at a time: the 11th distinct value raises groupUpper from 10 to
						' 20.
						If settings.GroupFactorIndex > 0 Then
							'find out what the value is for this group-insert into the group values as appropriate
							rows(settings.RowCount).Group = rowData(rowTypes(settings.GroupFactorIndex).VarNo)
							found = 0
							For g = 1 To settings.GroupCount
								If StatisticsFunctions.AreVariantsEqual(factors(settings.GroupFactorIndex).Var.DataType, rowData(rowTypes(settings.GroupFactorIndex).VarNo), groupValues(g)) Then
									found = -1
									Exit For
								End If
							Next g
							If found = 0 Then
								settings.GroupCount = settings.GroupCount + 1
								If settings.GroupCount > groupUpper Then
									groupUpper = groupUpper + 10
									ReDim Preserve groupValues(groupUpper)
								End If
								groupValues(settings.GroupCount) = rows(settings.RowCount).Group
							End If
						Else
							' Without a group factor every row belongs to group 1, and the group
							' list holds the single value 1.
							rows(settings.RowCount).Group = 1
							settings.GroupCount = 1
							groupValues(1) = 1
						End If
					End If
				End If
			Next rw

			AppHelpers.Tick()
			If settings.RowCount < 3 Then 'must be 3 obs
				errorMessage = StringTable2.GetText(755732) 'Insufficient number of unique values
				Exit Sub
			End If

			' Group values are sorted only after all of them are collected, and their display
			' texts are built in that sorted order, so groupText(g) matches groupValues(g).
			' BuildWeibullGroups later numbers each row's group by its position in this sorted
			' list.
			If settings.GroupFactorIndex > 0 Then
				StorageHelper.SortGroupValues(factors(settings.GroupFactorIndex).Var.VarNo, settings.GroupCount, groupValues)

				ReDim groupText(settings.GroupCount)
				For gg = 1 To settings.GroupCount
					groupText(gg) = ExportHelpers.FormatValue(groupValues(gg), factors(settings.GroupFactorIndex), settings.GroupLabelMode, 0, "", formatObject)
				Next gg
			Else
				ReDim groupText(1)
			End If

			' The merge step in BuildWeibullGroups needs this time order, because it looks back
			' only over rows that share the same time.
			WeibullFunctions.SortRowsByTime(settings.RowCount, rows)
		End Sub

		''' <summary>
		''' Needs the time-sorted rows and the group values from LoadWeibullRows. It fills
		''' Groups(1..GroupCount) with per-code row counts, summed counts and time ranges, merges
		''' rows that share time, group and code, and writes one block per distinct time within each
		''' group. On success, rows is replaced by the merged rows sorted by time again, and
		''' RowCount equals BlockCount.
		''' </summary>
		Public Sub BuildWeibullGroups(ByRef settings As StatisticalRecords.ChartSettings, ByRef factors As StatisticalTypes.FactorType(), ByRef groupValues As Object(), ByRef blocks As StatisticalRecords.NumericBlock(), ByRef rows() As StatisticalRecords.WeibullRowType, ByRef errorMessage As String)
			errorMessage = ""
			' Drops the unused tail of the table sized by LoadWeibullRows, so loops up to
			' rows.GetUpperBound(0) see only accepted rows.
			ReDim Preserve rows(settings.RowCount)
			settings.AssignedRowCount = 0
			AppHelpers.Tick()
			' Groups(0) is initialised once and cloned into each group, so every group starts from
			' the same zeroed parameter state.
			ReDim settings.Groups(settings.GroupCount)
			ArrayHelper2.InitParms(settings.Groups(0).wPP)
			ArrayHelper2.InitParms(settings.Groups(0).wMLE)

			Dim censor As Integer
			Dim count As Double, total As Double
			Dim groupNum As Integer, k As Integer, q As Integer
			Dim lastTime As Double
			Dim same As Integer
			Dim merged() As StatisticalRecords.WeibullRowType
			Dim time As Double
			Dim timeMatch As Integer
			Dim g As Integer, c As Integer, r As Integer

			For g = 1 To settings.GroupCount
				settings.Groups(g) = CType(settings.Groups(0).Clone, StatisticalRecords.WeibullGroupType) 'assign 0's and null strings
			Next g

			For g = 1 To settings.GroupCount
				With settings.Groups(g)
					' These arrays are indexed by code: 0 is censored, and 1 to EventCodeCount are the
					' event codes matched in LoadWeibullRows.
					ReDim .NumRows(settings.EventCodeCount)
					ReDim .SumCount(settings.EventCodeCount)
					ReDim .TMn(settings.EventCodeCount)
					ReDim .TMx(settings.EventCodeCount)
					' The per-code and overall time extremes start at opposite sentinels near the
					' Double limit, so the first time seen replaces both.
					For c = 0 To settings.EventCodeCount
						.TMn(c) = 1.7E+308
						.TMx(c) = -1.7E+308
					Next c
					.TMin = 1.7E+308
					.TMax = -1.7E+308
				End With
			Next g

			For r = 1 To settings.RowCount
				With rows(r)
					' Each row gets its group number from its position in the sorted groupValues
					' list. The merge step, the block builder and the tests all read that GroupNum
					' afterwards.
					If settings.GroupFactorIndex > 0 Then
						For c = 1 To settings.GroupCount
							If StatisticsFunctions.AreVariantsEqual(factors(settings.GroupFactorIndex).Var.DataType, .Group, groupValues(c)) Then
								groupNum = c
								Exit For
							End If
						Next c
					Else
						groupNum = 1
					End If
					.GroupNum = groupNum
					censor = .Censor
					count = .Count
					time = rows(r).Time
					settings.AssignedRowCount = settings.AssignedRowCount + 1

					' TMin and TMax cover every row of the group. The per-code arrays and TCount
					' only take rows with a code of 0 or more, and TCount sums counts, not rows.
					With settings.Groups(groupNum)
						If .TMax < time Then .TMax = time
						If .TMin > time Then .TMin = time
						If censor >= 0 Then
							.NumRows(censor) = .NumRows(censor) + 1
							.SumCount(censor) = .SumCount(censor) + count
							.TCount = .TCount + count
							If .TMx(censor) < time Then .TMx(censor) = time
							If .TMn(censor) > time Then .TMn(censor) = time
						End If
					End With
				End With
			Next r

			' A code with no rows has its TMn reset from the high sentinel to -1.7E+308, matching
			' its untouched TMx, so both ends of an empty code read -1.7E+308. CompareTwoGroups
			' skips that value.
			For g = 1 To settings.GroupCount
				With settings.Groups(g)
					For c = 0 To settings.EventCodeCount
						If .TMn(c) = 1.7E+308 Then .TMn(c) = -1.7E+308
					Next c
					If .TMin = 1.7E+308 Then .TMin = -1.7E+308
				End With
			Next g

			' Rows are merged into merged(1..k). Because rows are sorted by time, each new row is
			' compared backwards only with merged rows at the same time. The scan stops at the
			' first match, at a different time, or at index 0. CInt of a True comparison is -1, so
			' any nonzero timeMatch means the times are equal.
			ArrayHelper2.DimWeibullTable(settings.RowCount, merged)
			For r = 1 To settings.RowCount 'merge rows
				If r = 1 Then
					k = r
					merged(k) = rows(r)
				Else
					same = 0
					q = k
					time = rows(r).Time
					Do
						timeMatch = CInt(merged(q).Time = time)
						If timeMatch <> 0 Then
							groupNum = rows(r).GroupNum
							If groupNum = merged(q).GroupNum Then
								censor = rows(r).Censor
								If censor = merged(q).Censor Then
									same = 1
								End If
							End If
						End If
						If same <> 1 Then q = q - 1
					Loop Until q = 0 Or timeMatch = 0 Or same = 1
					If same = 0 Then
						k = k + 1
						merged(k) = rows(r)
					Else
						' A match adds the row's count to the merged row and takes one off NumRows
						' for that code, so NumRows ends as the number of merged rows per code
						' while SumCount keeps the full count. Example: sorted rows (time 5, group
						' 1, code 1, count 2), (5, group 2, code 1) and (5, group 1, code 1, count
						' 3) merge the third into the first, giving count 5 and leaving two merged
						' rows.
						merged(q).Count = merged(q).Count + rows(r).Count
						settings.Groups(groupNum).NumRows(censor) = settings.Groups(groupNum).NumRows(censor) - 1
					End If
				End If
			Next r

			settings.BlockCount = k
			' There is one block per distinct time within a group, so k can end below BlockCount.
			' Trailing blocks keep BlockIndex 0 and no BlockValues, and the loops over blocks here
			' skip them by filtering on BlockIndex.
			ReDim blocks(settings.BlockCount)
			k = 0

			' Blocks are laid out group by group in ascending group number, and in time order
			' within a group because merged is sorted by time. lastTime starts at -1, below any
			' accepted time, so the first row of each group opens a block.
			For g = 1 To settings.GroupCount
				lastTime = -1
				total = 0
				For r = 1 To settings.BlockCount
					If merged(r).GroupNum = g Then
						If merged(r).Time <> lastTime Then
							k = k + 1
							lastTime = merged(r).Time
							' Per block, BlockWeight is the time, BlockCount the source row number
							' of the first merged row, and BlockMinimum the group count not used
							' by earlier blocks, i.e. the number entering this time. BlockMean is
							' the total count at the time and BlockVariance the count with a code
							' above 0. Example: TCount 10 and a first block with one event and one
							' censored row give BlockMinimum 10, BlockMean 2 and BlockVariance 1,
							' and the next block starts at BlockMinimum 8.
							blocks(k).BlockWeight = lastTime
							blocks(k).BlockIndex = g
							blocks(k).BlockCount = merged(r).Row
							blocks(k).BlockMinimum = settings.Groups(g).TCount - total
							ReDim blocks(k).BlockValues(settings.EventCodeCount)
						End If
						censor = merged(r).Censor
						If censor >= 0 Then
							count = merged(r).Count
							blocks(k).BlockValues(censor) = blocks(k).BlockValues(censor) + count
							blocks(k).BlockMean = blocks(k).BlockMean + count
							total = total + count
							If censor > 0 Then
								blocks(k).BlockVariance = blocks(k).BlockVariance + count
							End If
						End If
					End If
				Next r
			Next g

			If settings.BlockCount < 1 Then
				errorMessage = StringTable2.GetText(755732) 'Insufficient number of unique observations
				Exit Sub
			End If

			' From here on RowCount is the number of merged rows, which is also the length of
			' blocks.
			settings.RowCount = settings.BlockCount
			AppHelpers.Tick()
			ReDim rows(settings.RowCount)
			' The merged rows are cloned into a freshly sized rows array, so later callers see
			' exactly BlockCount entries.
			For r = 1 To settings.RowCount
				rows(r) = CType(merged(r).Clone, StatisticalRecords.WeibullRowType)
			Next r
			merged = Nothing

			WeibullFunctions.SortRowsByTime(settings.RowCount, rows)
		End Sub

		''' <summary>
		''' Builds the step curve for one group and one code column from blocks whose BlockLower,
		''' BlockEstimates and BlockErrors arrays are already filled. LegendPercentRef starts at 1
		''' and plots one minus the stored values; LegendPercentBand starts at 0 and plots them
		''' directly; any other kind leaves the estimate and limits at 0. Points go through
		''' KMPlotHelpers.AddDataPoint with flag 0 for curve points and 1 for censor marks.
		''' </summary>
		Public Sub FillCurvePlot(ByVal kind As KMPlotHelpers.PlotKind, ByVal column As Integer, ByVal group As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef blocks As StatisticalRecords.NumericBlock(), ByRef plot As ChartStructures.LinePlotDataType)
			If settings.RowCount < 1 Then Exit Sub

			plot.XMinMax.Min = settings.MinTime
			plot.XMinMax.Max = settings.MaxTime
			ReDim Preserve plot.XYData(0)

			Dim lowerLimit As Double, upperLimit As Double, startTime As Double, estimate As Double
			Select Case kind
				Case KMPlotHelpers.PlotKind.LegendPercentRef
					estimate = 1
					upperLimit = 1
					lowerLimit = 1
				Case KMPlotHelpers.PlotKind.LegendPercentBand
					estimate = 0
					upperLimit = 0
					lowerLimit = 0
			End Select
			startTime = 0
			KMPlotHelpers.AddDataPoint(startTime, estimate, lowerLimit, upperLimit, 0, plot)

			Dim lastTime As Double = startTime
			Dim lastValue As Double = estimate
			Dim maxCensorTime As Double = 0
			Dim maxEventTime As Double = 0
			Dim b As Integer

			' Blocks are scanned over 1..RowCount, which equals BlockCount after
			' BuildWeibullGroups, and only blocks of the requested group are drawn.
			For b = 1 To settings.RowCount
				With blocks(b)
					If .BlockIndex = group Then
						If .BlockValues(column) > 0 Then
							' Each event block adds two points at its time, first the old value
							' and then the new one, which forms the vertical step. lastValue keeps
							' the value from before the step, so a censor mark at the same time is
							' drawn at the upper end. Example in LegendPercentRef: an estimate of
							' 1 followed by a BlockLower of 0.2 gives points (t, 1) and (t, 0.8).
							If lastTime <> .BlockWeight Then
								lastTime = .BlockWeight
								lastValue = estimate
							End If
							KMPlotHelpers.AddDataPoint(.BlockWeight, estimate, lowerLimit, upperLimit, 0, plot)
							Select Case kind
								Case KMPlotHelpers.PlotKind.LegendPercentBand
									estimate = .BlockLower(column)
									upperLimit = .BlockEstimates(column)
									lowerLimit = .BlockErrors(column)
								Case KMPlotHelpers.PlotKind.LegendPercentRef
									estimate = 1 - .BlockLower(column)
									upperLimit = 1 - .BlockEstimates(column)
									lowerLimit = 1 - .BlockErrors(column)
							End Select
							KMPlotHelpers.AddDataPoint(.BlockWeight, estimate, lowerLimit, upperLimit, 0, plot)
							If .BlockWeight > maxEventTime Then maxEventTime = .BlockWeight
						End If
						' Censor marks carry zero limits. At a time that also had events in this
						' column the mark uses the value from before the drop; otherwise it uses
						' the current estimate.
						If .BlockValues(0) > 0 Then
							If .BlockWeight = lastTime Then
								KMPlotHelpers.AddDataPoint(.BlockWeight, lastValue, 0, 0, 1, plot)
							Else
								KMPlotHelpers.AddDataPoint(.BlockWeight, estimate, 0, 0, 1, plot)
							End If
							If .BlockWeight > maxCensorTime Then maxCensorTime = .BlockWeight
						End If
					End If
				End With
			Next b

			' When the last censored time lies beyond the last event time, the curve is carried
			' flat to it. This happens only if at least one point besides the starting point
			' exists.
			If maxEventTime < maxCensorTime AndAlso plot.NumDataPoints > 1 Then
				KMPlotHelpers.AddDataPoint(maxCensorTime, estimate, lowerLimit, upperLimit, 0, plot)
			End If
			' Trims XYData to the number of points actually added.
			ReDim Preserve plot.XYData(plot.NumDataPoints)
		End Sub

		''' <summary>
		''' Expands every row into Count unit observations, with CInt rounding any fractional count.
		''' Each observation is coded 1 when its code equals censorValue, 0 when censored and 2 for
		''' any other code. All observations go into stratum 1, and the expansion keeps row order,
		''' so the time order from SortRowsByTime carries into ComputeStratumScores. With fewer than
		''' two groups the result keeps its -1.7E+308 sentinels.
		''' </summary>
		Public Sub EstimateWeibullParameters(ByVal censorValue As Integer, ByRef result As EstimateResult, ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType, ByVal power As Double)
			result.Cabs = -1.7E+308
			result.Chi = -1.7E+308
			result.PValue = -1.7E+308
			If settings.GroupCount <= 1 Then Exit Sub 'need at least 2 groups

			Dim C() As Integer, Grp() As Integer
			Dim NumRows As Integer, NumStrata As Integer, k As Integer
			Dim Pbar() As Integer
			Dim ParallelS() As Double
			Dim i As Integer, j As Integer

			Try
				k = 0
				NumRows = settings.RowCount
				ReDim ParallelS(NumRows)
				ReDim C(NumRows)
				ReDim Grp(NumRows)
				ReDim Pbar(NumRows)
				NumStrata = 1

				' The arrays start at RowCount entries and grow by 100 whenever the expansion runs
				' past that size. They are then trimmed to the k observations actually written.
				For i = 1 To rows.GetUpperBound(0)
					With rows(i)
						For j = 1 To CInt(.Count)
							k = k + 1
							If k > NumRows Then
								NumRows = NumRows + 100
								ReDim Preserve ParallelS(NumRows)
								ReDim Preserve C(NumRows)
								ReDim Preserve Grp(NumRows)
								ReDim Preserve Pbar(NumRows)
							End If
							ParallelS(k) = .Time
							If .Censor = censorValue Then
								C(k) = 1
							ElseIf .Censor = 0 Then
								C(k) = 0
							Else
								C(k) = 2
							End If
							Grp(k) = .GroupNum
							Pbar(k) = 1
						Next j
					End With
				Next i
				ReDim Preserve ParallelS(k)
				ReDim Preserve C(k)
				ReDim Preserve Grp(k)
				ReDim Preserve Pbar(k)

				ComputeStrataTest(ParallelS, C, Grp, Pbar, k, power, NumStrata, settings.GroupCount, result)
			Catch ex As Exception
				result.ErrorState = True
			End Try
		End Sub

		''' <summary>
		''' Adds up, over strata, each stratum's scores for the first numGroups-1 groups and their
		''' variance. It then forms the quadratic form of the scores with the variance matrix and
		''' sets PValue to one minus MathHelper2.Evaluate at that value and df. The variance is kept
		''' as a packed lower triangle: for 3 groups df is 2, triSize is 3, and the entries run
		''' (1,1), (2,1), (2,2).
		''' </summary>
		Private Sub ComputeStrataTest(ByRef times() As Double, ByRef status() As Integer, ByRef groups() As Integer, ByRef strata() As Integer, ByRef n As Integer, ByRef power As Double, ByRef numStrata As Integer, ByRef numGroups As Integer, ByRef result As EstimateResult)
			If numGroups <= 1 Then Exit Sub

			Dim stratumGroups() As Integer
			Dim idx As Integer
			Dim stratumStatus() As Integer
			Dim stratumCount As Integer
			Dim df As Integer = numGroups - 1
			Dim triSize As Integer = CInt(numGroups * df / 2)
			Dim scores() As Double, observed() As Double, varianceTri() As Double
			Dim variance(,) As Double
			Dim stratumVar() As Double
			Dim stratumTimes(n) As Double
			Dim a As Integer, b As Integer, s As Integer

			ReDim stratumStatus(n)
			ReDim stratumGroups(n)
			ReDim scores(df)
			ReDim varianceTri(triSize)
			ReDim observed(df)
			ReDim stratumVar(triSize)
			ReDim variance(df, df)

			idx = 0
			For a = 1 To df
				scores(a) = 0
				For b = 1 To a
					idx = idx + 1
					varianceTri(idx) = 0
				Next b
			Next a

			' Observations of each stratum are copied, in their original order, into the front of
			' the stratum buffers before scoring.
			For s = 1 To numStrata
				stratumCount = 0
				For a = 1 To n
					If strata(a) = s Then
						stratumCount = stratumCount + 1
						stratumTimes(stratumCount) = times(a)
						stratumStatus(stratumCount) = status(a)
						stratumGroups(stratumCount) = groups(a)
					End If
				Next a
				ComputeStratumScores(stratumTimes, stratumStatus, stratumGroups, stratumCount, numGroups, power, observed, stratumVar, df, triSize)
				idx = 0
				For a = 1 To df
					scores(a) = scores(a) + observed(a)
					For b = 1 To a
						idx = idx + 1
						varianceTri(idx) = varianceTri(idx) + stratumVar(idx)
					Next b
				Next a
			Next s

			' The packed triangle is unpacked into a full symmetric matrix for
			' QuadraticFormVector.
			idx = 0
			For a = 1 To df
				For b = 1 To a
					idx = idx + 1
					variance(a, b) = varianceTri(idx)
					variance(b, a) = variance(a, b)
				Next b
			Next a

			MatrixRoutines.QuadraticFormVector(df, scores, variance, result.Chi)
			result.Cabs = df
			result.PValue = 1 - MathHelper2.Evaluate(result.Chi, result.Cabs)
		End Sub

		''' <summary>
		''' Requires times sorted ascending, because it walks runs of equal times and treats each
		''' run as one step. Status 1 is the event of interest, 2 a competing event and 0 censored;
		''' censored observations only leave the risk sets after their time. Per group it updates
		''' newSurv, which drops for both event types, and newF, which accumulates prevSurv times
		''' the status-1 share of the risk set. It also adds weight × (observed − expected) status-1
		''' events to observed for the first df groups. The weight is (1 − prevHazard) raised to
		''' power, so power 0 weights every time equally.
		''' </summary>
		Private Sub ComputeStratumScores(ByRef times() As Double, ByRef status() As Integer, ByRef groups() As Integer, ByRef count As Integer, ByRef numGroups As Integer, ByRef power As Double, ByRef observed() As Double, ByRef variance() As Double, ByRef df As Integer, ByRef triSize As Integer)
			ReDim Preserve times(count)

			Dim rowVar(,) As Double, cumVar(,) As Double
			Dim tally(,) As Integer
			Dim atEnd As Boolean
			Dim hazard As Double
			Dim newF() As Double
			Dim prevF(numGroups) As Double
			ReDim newF(numGroups)
			Dim weight As Double, prevHazard As Double
			Dim a As Integer, b As Integer, c As Integer, idx As Integer
			Dim first As Integer, last As Integer, deaths As Integer, others As Integer
			Dim atRisk() As Integer
			Dim newSurv() As Double
			Dim prevSurv(numGroups) As Double
			ReDim newSurv(numGroups)
			ReDim cumVar(numGroups, numGroups)
			ReDim rowVar(numGroups, numGroups)
			Dim t1 As Double, t2 As Double, t3 As Double, f1 As Double, f2 As Double
			Dim removed As Double, sumAdj As Double, sumRisk As Double
			Dim cross(df, numGroups) As Object
			Dim extraVar(numGroups) As Double
			ReDim atRisk(numGroups)
			ReDim tally(2, numGroups)

			' atRisk starts at the number of observations of each group in the stratum and is
			' reduced after each run of tied times.
			For a = 1 To numGroups
				atRisk(a) = 0
			Next a
			For a = 1 To count
				b = groups(a)
				atRisk(b) = atRisk(b) + 1
			Next a

			idx = 0
			For a = 1 To df
				observed(a) = 0
				For b = 1 To a
					idx = idx + 1
					variance(idx) = 0
				Next b
			Next a

			For a = 1 To numGroups
				prevF(a) = 0
				newF(a) = 0
				prevSurv(a) = 1
				newSurv(a) = 1
				extraVar(a) = 0
				For b = 1 To df
					cross(b, a) = 0
				Next b
				For b = 1 To numGroups
					cumVar(a, b) = 0
				Next b
			Next a

			prevHazard = 0
			hazard = 0
			first = 1
			last = first
			' last is pushed forward until it passes the end or reaches a larger time, then
			' stepped back, so first..last is the run of observations tied at times(first).
			Do
				last = last + 1
				If last > count Then
					atEnd = True
				ElseIf times(last) > times(first) Then
					atEnd = True
				Else
					atEnd = False
				End If

				If atEnd Then
					last = last - 1
					deaths = 0
					others = 0
					For a = 1 To numGroups
						tally(0, a) = 0
						tally(1, a) = 0
						tally(2, a) = 0
					Next a
					For a = first To last
						b = groups(a)
						c = status(a)
						tally(c, b) = tally(c, b) + 1
					Next a
					For a = 1 To numGroups
						deaths = deaths + tally(1, a)
						others = others + tally(2, a)
					Next a

					' A run with only censored observations adds nothing here and only shrinks the
					' risk sets.
					If deaths > 0 Or others > 0 Then
						sumRisk = 0
						sumAdj = 0
						' sumRisk and sumAdj weight each group's risk set by 1/prevSurv. Expected
						' status-1 events for group a are deaths × atRisk(a)(1 −
						' prevF(a))/prevSurv(a), divided by sumAdj. Example: with two groups at
						' prevSurv 1 and prevF 0, atRisk 6 and 4, and 2 deaths, sumAdj is 10 and
						' group 1 expects 1.2.
						For a = 1 To numGroups
							If atRisk(a) > 0 Then
								removed = tally(1, a) + tally(2, a)
								newSurv(a) = prevSurv(a) * (atRisk(a) - removed) / atRisk(a)
								newF(a) = prevF(a) + prevSurv(a) * tally(1, a) / atRisk(a)
								sumRisk = sumRisk + atRisk(a) / prevSurv(a)
								sumAdj = sumAdj + atRisk(a) * (1 - prevF(a)) / prevSurv(a)
							End If
						Next a
						hazard = prevHazard + deaths / sumRisk
						weight = (1 - prevHazard) ^ power

						' rowVar is this step's weight matrix between groups. cumVar adds it up,
						' scaled by deaths/(sumRisk(1 − prevHazard)). Both are filled on and above
						' the diagonal and then mirrored below it.
						For a = 1 To numGroups
							For b = a To numGroups
								rowVar(a, b) = 0
							Next b
							If atRisk(a) > 0 Then
								t1 = atRisk(a) / prevSurv(a)
								rowVar(a, a) = weight * t1 * (1 - t1 / sumRisk)
								cumVar(a, a) = cumVar(a, a) + rowVar(a, a) * deaths / (sumRisk * (1 - prevHazard))
								c = a + 1
								If c <= numGroups Then
									For b = c To numGroups
										If atRisk(b) > 0 Then
											rowVar(a, b) = -weight * t1 * atRisk(b) / (prevSurv(b) * sumRisk)
											cumVar(a, b) = cumVar(a, b) + rowVar(a, b) * deaths / (sumRisk * (1 - prevHazard))
										End If
									Next b
								End If
							End If
						Next a

						For a = 2 To numGroups
							c = a - 1
							For b = 1 To c
								rowVar(a, b) = rowVar(b, a)
								cumVar(a, b) = cumVar(b, a)
							Next b
						Next a

						For a = 1 To df
							If atRisk(a) > 0 Then
								observed(a) = observed(a) + weight * (tally(1, a) - deaths * atRisk(a) * (1 - prevF(a)) / (prevSurv(a) * sumAdj))
							End If
						Next a

						' Variance terms from status-1 events and from competing events are added
						' separately. f2 shrinks a term for ties and stays 1 when only one such
						' observation occurs at the time. The packed index a(a−1)/2 + b puts (2,1)
						' at 2 and (2,2) at 3.
						If deaths > 0 Then
							For c = 1 To numGroups
								If atRisk(c) > 0 Then
									f1 = 1
									If newSurv(c) > 0 Then
										f1 = 1 - (1 - hazard) / newSurv(c)
									End If
									f2 = 1
									If deaths > 1 Then
										f2 = 1 - (deaths - 1) / (sumRisk * prevSurv(c) - 1)
									End If
									t3 = f2 * prevSurv(c) * deaths / (sumRisk * atRisk(c))
									extraVar(c) = extraVar(c) + f1 * f1 * t3
									For a = 1 To df
										t1 = rowVar(a, c) - f1 * cumVar(a, c)
										cross(a, c) = cross(a, c) + t1 * f1 * t3
										For b = 1 To a
											idx = CInt(a * (a - 1) / 2 + b)
											t2 = rowVar(b, c) - f1 * cumVar(b, c)
											variance(idx) = variance(idx) + t1 * t2 * t3
										Next b
									Next a
								End If
							Next c
						End If

						If others > 0 Then
							For c = 1 To numGroups
								If newSurv(c) > 0 And tally(2, c) > 0 Then
									f1 = (1 - hazard) / newSurv(c)
									f2 = 1
									If tally(2, c) > 1 Then
										f2 = 1 - (tally(2, c) - 1.0) / (atRisk(c) - 1.0)
									End If
									t3 = f2 * (prevSurv(c) ^ 2 * tally(2, c)) / atRisk(c) ^ 2
									extraVar(c) = extraVar(c) + f1 * f1 * t3
									For a = 1 To df
										t1 = f1 * cumVar(a, c)
										cross(a, c) = cross(a, c) - t1 * f1 * t3
										For b = 1 To a
											idx = CInt(a * (a - 1) / 2 + b)
											t2 = f1 * cumVar(b, c)
											variance(idx) = variance(idx) + t1 * t2 * t3
										Next b
									Next a
								End If
							Next c
						End If
					End If

					' The loop ends after the run that reaches the last observation, so the risk
					' sets are never reduced past that point.
					If last >= count Then Exit Do

					For a = first To last
						b = groups(a)
						atRisk(b) = atRisk(b) - 1
					Next a
					prevHazard = hazard
					For a = 1 To numGroups
						prevF(a) = newF(a)
						prevSurv(a) = newSurv(a)
					Next a
					first = last + 1
					last = first
				End If
			Loop

			' After all steps, the cumulative matrices are combined with extraVar and cross for
			' each group to finish the packed variance.
			idx = 0
			For a = 1 To df
				For b = 1 To a
					idx = idx + 1
					For c = 1 To numGroups
						variance(idx) = variance(idx) + cumVar(a, c) * cumVar(b, c) * extraVar(c)
						variance(idx) = variance(idx) + cumVar(a, c) * cross(b, c)
						variance(idx) = variance(idx) + cumVar(b, c) * cross(a, c)
					Next c
				Next b
			Next a
		End Sub

		''' <summary>
		''' Copies the rows so the caller's codes stay untouched. Each copy is recoded to 1 when its
		''' code equals Censor and to 0 otherwise, so every other event code counts as censored in
		''' ComputeHazardTest. With fewer than two groups the result keeps its -1.7E+308 sentinels;
		''' an exception sets ErrorState.
		''' </summary>
		Public Sub EstimateReversedWeibull(ByVal Censor As Integer, ByRef NR As EstimateResult, ByRef settings As StatisticalRecords.ChartSettings, ByRef RowsIn() As StatisticalRecords.WeibullRowType)
			NR.Cabs = -1.7E+308
			NR.Chi = -1.7E+308
			NR.PValue = -1.7E+308
			If settings.GroupCount <= 1 Then Exit Sub

			Dim xMax As Integer
			Dim Rows() As StatisticalRecords.WeibullRowType
			Dim i As Integer

			Try
				xMax = RowsIn.GetUpperBound(0)
				ReDim Rows(RowsIn.GetUpperBound(0))
				For i = 1 To RowsIn.GetUpperBound(0)
					Rows(i) = CType(RowsIn(i).Clone, StatisticalRecords.WeibullRowType)
					'Reconfigure for NoFailures
					With Rows(i)
						If .Censor = Censor Then
							.Censor = 1
						Else
							.Censor = 0
						End If
					End With
				Next

				ComputeHazardTest(settings, Rows, NR)
			Catch ex As Exception
				NR.ErrorState = True
			End Try
		End Sub

		''' <summary>
		''' At every distinct time that has a code-1 row, it forms risk sets and event totals per
		''' group and for all groups together. It then adds observed-minus-expected scores and their
		''' covariance over all those times. The statistic is the quadratic form of the scores with
		''' that covariance at numGroups−1 degrees of freedom.
		''' </summary>
		Private Sub ComputeHazardTest(ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType, ByRef result As EstimateResult)
			If settings.GroupCount <= 1 Then Exit Sub

			Dim found As Integer
			Dim delta As Double
			Dim events(0) As Double
			Dim eventTotals() As Double
			Dim expA As Double, expB As Double, varFactor As Double, share As Double, diff As Double, cell As Double
			Dim grp As Integer
			Dim hazards(,) As ChartDataModule.HazRatType
			Dim riskA As Double
			Dim numRows As Integer
			Dim riskB As Double
			Dim numGroups As Integer, df As Integer, numTimes As Integer
			Dim eventsAB As Double
			Dim atRisk(0) As Double
			numRows = settings.RowCount
			numGroups = settings.GroupCount
			df = numGroups - 1
			Dim riskTotals() As Double
			Dim timeRows() As Integer
			Dim survAB As Double
			Dim eventTimes(numRows) As Double
			ReDim timeRows(numRows)
			Dim totalAB As Double, time As Double, vAB As Double
			Dim scores() As Double
			Dim scoreRows(numRows, numGroups) As Double
			Dim varSum(,) As Double
			Dim varRows(numRows, numGroups, numGroups) As Double
			ReDim scores(numGroups)
			ReDim varSum(numGroups, numGroups)
			ReDim hazards(numGroups, numGroups)
			ReDim eventTotals(numRows)
			ReDim riskTotals(numRows)
			ReDim timeRows(numRows)
			numTimes = 0

			Dim r As Integer, t As Integer, q As Integer, g As Integer, a As Integer, b As Integer
			Dim scale As Double
			Dim order() As Integer
			Dim rowIndex As Integer

			For r = 1 To numRows
				With rows(r)
					If .Censor = 1 Then
						time = .Time
						found = 0
						' Event times are found by a linear search, so each distinct time is
						' scored once, keyed by the first row that has it. scoreRows and varRows
						' are stored at that row's index.
						For t = 1 To numTimes
							If time = eventTimes(t) Then
								found = 1
								Exit For
							End If
						Next t
						If found = 0 Then
							numTimes = numTimes + 1
							eventTimes(numTimes) = time
							timeRows(numTimes) = r
							ReDim events(numGroups)
							ReDim atRisk(numGroups)
							For q = 1 To numRows
								With rows(q)
									' A row is at risk when its Time is at or after the event time
									' and its Time0 is before it, and its whole count is added.
									' Events count only code-1 rows at exactly that time. Index 0
									' collects the totals over all groups.
									If time <= .Time AndAlso time > .Time0 Then
										grp = .GroupNum
										atRisk(grp) = atRisk(grp) + .Count
										If .Censor = 1 And time = .Time Then
											events(grp) = events(grp) + .Count
										End If
									End If
								End With
							Next q
							For g = 1 To numGroups
								atRisk(0) = atRisk(0) + atRisk(g)
								events(0) = events(0) + events(g)
							Next g
							riskTotals(r) = atRisk(0)
							eventTotals(r) = events(0)

							' varFactor is D(N − D)/(N − 1), with N at risk and D events over all
							' groups, which corrects for ties. When N is 1 it is just D.
							If atRisk(0) > 0 Then
								If atRisk(0) > 1 Then
									varFactor = (atRisk(0) - events(0)) / (atRisk(0) - 1) * events(0)
								Else
									varFactor = events(0)
								End If

								For a = 1 To numGroups
									For b = 1 To numGroups
										If a <> b Then
											eventsAB = events(a) + events(b)
											survAB = atRisk(a) - events(a) + atRisk(b) - events(b)
											riskA = atRisk(a)
											riskB = atRisk(b)
											totalAB = eventsAB + survAB
											If totalAB > 0 Then
												expA = eventsAB * riskA / totalAB
												expB = eventsAB * riskB / totalAB
												With hazards(a, b)
													.ObservedA = .ObservedA + events(a)
													.ObservedB = .ObservedB + events(b)
													.ExpectedA = .ExpectedA + expA
													.ExpectedB = .ExpectedB + expB
													If totalAB > 1 Then
														vAB = riskA * riskB / totalAB / totalAB * eventsAB * survAB / (totalAB - 1)
														.Variance = .Variance + vAB
													End If
												End With
											End If
										End If
									Next b
								Next a

								' The score for group a is atRisk(a)(events(a)/atRisk(a) − D/N),
								' which is its events minus its expected events. Example: with N
								' 10 and D 2, a group with 4 at risk and 2 events scores 1.2;
								' varFactor is 16/9, and its diagonal cell is 16/9 × 0.4 × 0.6 ≈
								' 0.427.
								For a = 1 To numGroups
									If atRisk(a) > 0 Then
										share = atRisk(a) * (events(a) / atRisk(a) - events(0) / atRisk(0))
										scoreRows(r, a) = share
										share = atRisk(a) / atRisk(0)
										For b = 1 To numGroups
											If a = b Then
												delta = 1
											Else
												delta = 0
											End If
											If atRisk(b) > 0 Then
												diff = delta - atRisk(b) / atRisk(0)
												cell = varFactor * share * diff
												varRows(r, a, b) = cell
											End If
										Next b
									End If
								Next a
							End If
						End If
					End If
				End With
			Next r

			' The stored per-time terms are summed in ascending time order, using the index sort
			' of the event times.
			If numTimes > 0 Then
				ReDim order(0)
				RankUtilities.SortIndices2(numTimes, eventTimes, order)
				scale = 1
				For t = 1 To numTimes
					rowIndex = timeRows(order(t))
					With rows(rowIndex)
						For a = 1 To numGroups
							scores(a) = scores(a) + scoreRows(rowIndex, a)
							For b = 1 To numGroups
								varSum(a, b) = varSum(a, b) + varRows(rowIndex, a, b)
							Next b
						Next a
					End With
				Next t
			End If

			MatrixRoutines.QuadraticFormVector(df, scores, varSum, result.Chi)
			result.Cabs = df
			result.PValue = 1 - MathHelper2.Evaluate(result.Chi, result.Cabs)
		End Sub

		''' <summary>
		''' Runs only when there are exactly two groups. It collects the distinct block times
		''' between the earliest and latest time of any code. It then rebuilds two recoded copies of
		''' the rows through BuildWeibullGroups and CalcSurvivalTable: in one the target code
		''' becomes censored and all others become events; in the other the target stays code 1 and
		''' other event codes become 2. From these it reads step values at each distinct time and
		''' forms a weighted integral of the difference between the two groups' target-code curves.
		''' The square of that integral divided by a variance estimate gives a statistic on 1 degree
		''' of freedom.
		''' </summary>
		Public Sub CompareTwoGroups(ByVal censorValue As Integer, ByRef result As EstimateResult, ByRef settings As StatisticalRecords.ChartSettings, ByRef factors As StatisticalTypes.FactorType(), ByRef groupValues As Object(), ByRef blocks As StatisticalRecords.NumericBlock(), ByRef rows() As StatisticalRecords.WeibullRowType)
			Dim numCommon As Integer, numAll As Integer, numUnique As Integer
			Dim blocksA() As StatisticalRecords.NumericBlock, blocksB() As StatisticalRecords.NumericBlock

			result.Cabs = -1.7E+308
			result.Chi = -1.7E+308
			result.PValue = -1.7E+308
			If settings.GroupCount <> 2 Then Exit Sub

			Dim survA(,) As Double, deathsB(,) As Double
			Dim gaps() As Double
			Dim eventsB(,) As Double, curveB(,) As Double, curveC(,) As Double
			Dim message As String
			Dim maxTime As Double, commonMax As Double, minTime As Double
			Dim atRiskB(,) As Double
			Dim riskCount As Double, stat As Double
			Dim rowsA() As StatisticalRecords.WeibullRowType, rowsB() As StatisticalRecords.WeibullRowType
			Dim uniqueTimes() As Double, allTimes() As Double
			Dim sumA(,) As Double, sumW(,) As Double, sumB(,) As Double
			Dim term1 As Double, term2 As Double, denom As Double, ratio As Double
			Dim varParts() As Double
			Dim variance As Double
			Dim weights() As Double
			Dim settingsA As StatisticalRecords.ChartSettings, settingsB As StatisticalRecords.ChartSettings
			Dim countA() As Integer
			Dim groupBlocksA(,) As StatisticalRecords.NumericBlock
			Dim countB() As Integer, countC() As Integer
			Dim groupBlocksB(,) As StatisticalRecords.NumericBlock, groupBlocks(,) As StatisticalRecords.NumericBlock
			Dim g As Integer, c As Integer, b As Integer, t As Integer, r As Integer, u As Integer

			Try
				ReDim allTimes(settings.RowCount)
				minTime = 1.7E+308
				maxTime = -1.7E+308
				message = ""

				' The sentinel -1.7E+308 marks codes with no rows, so those codes are left out of
				' the time range.
				For g = 1 To settings.GroupCount
					With settings.Groups(g)
						For c = 0 To settings.EventCodeCount
							If .TMn(c) <> -1.7E+308 AndAlso .TMn(c) < minTime Then
								minTime = .TMn(c)
							End If
							If .TMx(c) <> -1.7E+308 AndAlso .TMx(c) > maxTime Then
								maxTime = .TMx(c)
							End If
						Next c
					End With
				Next g

				For b = 1 To settings.RowCount
					If blocks(b).BlockWeight >= minTime And blocks(b).BlockWeight <= maxTime Then
						numAll = numAll + 1
						allTimes(numAll) = blocks(b).BlockWeight
					End If
				Next b
				RankUtilities.SortValues2(numAll, allTimes)

				' uniqueTimes(0) stays 0 and serves only as the first comparison value; accepted
				' times are positive, so the first sorted time always counts. numCommon counts
				' distinct times up to the smaller group maximum and is then reduced by one,
				' because each gap needs the following time.
				ReDim uniqueTimes(settings.RowCount)
				commonMax = Math.Min(settings.Groups(1).TMax, settings.Groups(2).TMax)
				For t = 1 To numAll
					If allTimes(t) <> uniqueTimes(numUnique) Then
						numUnique = numUnique + 1
						If allTimes(t) <= commonMax Then
							numCommon = numCommon + 1
						End If
						uniqueTimes(numUnique) = allTimes(t)
					End If
				Next t
				numCommon = numCommon - 1

				ReDim gaps(numUnique)
				For t = 1 To numUnique - 1
					gaps(t) = uniqueTimes(t + 1) - uniqueTimes(t)
				Next t
				ReDim Preserve uniqueTimes(numUnique)

				settingsA = CType(settings.Clone, StatisticalRecords.ChartSettings)
				settingsA.RowCount = rows.GetUpperBound(0)
				ReDim rowsA(settingsA.RowCount)
				For r = 1 To settingsA.RowCount
					rowsA(r) = CType(rows(r).Clone, StatisticalRecords.WeibullRowType)
					With rowsA(r)
						If .Censor = censorValue Then
							.Censor = 0
						Else
							.Censor = 1
						End If
					End With
				Next r
				' BuildWeibullGroups works on the clone with its own rows and blocks arrays. Each
				' group's survival table is then computed with CurrentGroup set to that group.
				BuildWeibullGroups(settingsA, factors, groupValues, blocksA, rowsA, message)
				If Len(message) > 0 Then GoTo ErrorHandler
				For g = 1 To settingsA.GroupCount
					settingsA.CurrentGroup = g
					ArrayHelper2.CalcSurvivalTable(settingsA, blocksA)
					AppHelpers.Tick()
				Next g

				settingsB = CType(settings.Clone, StatisticalRecords.ChartSettings)
				settingsB.RowCount = rows.GetUpperBound(0)
				ReDim rowsB(settingsB.RowCount)
				For r = 1 To settingsB.RowCount
					rowsB(r) = CType(rows(r).Clone, StatisticalRecords.WeibullRowType)
					With rowsB(r)
						If .Censor = censorValue Then
							.Censor = 1
						ElseIf .Censor <> 0 Then
							.Censor = 2
						End If
					End With
				Next r
				BuildWeibullGroups(settingsB, factors, groupValues, blocksB, rowsB, message)
				If Len(message) > 0 Then GoTo ErrorHandler
				For g = 1 To settingsB.GroupCount
					settingsB.CurrentGroup = g
					ArrayHelper2.CalcSurvivalTable(settingsB, blocksB)
					AppHelpers.Tick()
				Next g

				ReDim survA(2, settingsA.RowCount)
				ReDim groupBlocksA(2, settingsA.RowCount)
				ReDim countA(2)
				For g = 1 To 2
					countA(g) = 0
					For b = 1 To settingsA.RowCount
						If blocksA(b).BlockIndex = g Then
							countA(g) = countA(g) + 1
							groupBlocksA(g, countA(g)) = CType(blocksA(b).Clone, StatisticalRecords.NumericBlock)
						End If
					Next b
				Next g

				' For each group and distinct time, survA holds the BlockMaximum of the last block
				' at or before that time, 1 before the first block, and 1 at index 0. Index 0 of
				' groupBlocksA is never filled, so its BlockWeight is 0 and the first block's
				' interval covers every time before it. A time at or after the group's last block
				' matches no interval and keeps 0.
				survA(1, 0) = 1
				survA(2, 0) = 1
				For g = 1 To 2
					For t = 1 To numUnique
						For b = 1 To countA(g)
							If uniqueTimes(t) < groupBlocksA(g, b).BlockWeight And uniqueTimes(t) >= groupBlocksA(g, b - 1).BlockWeight Then
								If b - 1 > 0 Then
									survA(g, t) = groupBlocksA(g, b - 1).BlockMaximum
								Else
									survA(g, t) = 1
								End If
								Exit For
							End If
						Next b
					Next t
				Next g

				ReDim weights(settingsA.RowCount)
				' The weight uses both groups' values just before the time: (n1 + n2)S1S2/(n1S1 +
				' n2S2), with n the group TCount. Example: n1 = n2 = 10, S1 0.8 and S2 0.5 give 20
				' × 0.4 / 13 ≈ 0.615. The weight is 0 where either group's value at the time is 0.
				For t = 1 To numCommon
					If survA(1, t) > 0 And survA(2, t) > 0 Then
						weights(t) = (settings.Groups(1).TCount + settings.Groups(2).TCount) * survA(1, t - 1) * survA(2, t - 1) / (settings.Groups(1).TCount * survA(1, t - 1) + settings.Groups(2).TCount * survA(2, t - 1))
					Else
						weights(t) = 0
					End If
				Next t

				ReDim curveB(2, settings.RowCount)
				ReDim groupBlocks(2, settings.RowCount)
				ReDim countB(2)
				ReDim atRiskB(2, settings.RowCount)
				ReDim deathsB(2, settings.RowCount)
				ReDim eventsB(2, settings.RowCount)
				For g = 1 To 2
					countB(g) = 0
					For b = 1 To settings.RowCount
						If blocks(b).BlockIndex = g Then
							countB(g) = countB(g) + 1
							groupBlocks(g, countB(g)) = CType(blocks(b).Clone, StatisticalRecords.NumericBlock)
						End If
					Next b
				Next g

				' For each time, curveB takes BlockLower at the target code from the block at or
				' before it, and atRiskB the count still at risk entering it. deathsB and eventsB
				' are the counts of all events and of target events in a block exactly at that
				' time, or 0 when the group has none there. riskCount advances only when a
				' covering block is found, to that block's BlockMinimum minus BlockMean.
				For g = 1 To 2
					riskCount = settings.Groups(g).TCount
					For t = 1 To numUnique
						For b = 1 To countB(g)
							atRiskB(g, t) = riskCount
							If uniqueTimes(t) < groupBlocks(g, b).BlockWeight And uniqueTimes(t) >= groupBlocks(g, b - 1).BlockWeight Then
								If b - 1 > 0 Then
									curveB(g, t) = groupBlocks(g, b - 1).BlockLower(censorValue)
									riskCount = groupBlocks(g, b - 1).BlockMinimum - groupBlocks(g, b - 1).BlockMean
								Else
									curveB(g, t) = 0
								End If
								Exit For
							End If
							If uniqueTimes(t) = groupBlocks(g, b).BlockWeight Then
								deathsB(g, t) = groupBlocks(g, b).BlockVariance
								eventsB(g, t) = groupBlocks(g, b).BlockValues(censorValue)
							Else
								deathsB(g, t) = 0
								eventsB(g, t) = 0
							End If
						Next b
					Next t
				Next g

				ReDim curveC(2, settingsB.RowCount)
				ReDim groupBlocksB(2, settingsB.RowCount)
				ReDim countC(2)
				For g = 1 To 2
					countC(g) = 0
					For b = 1 To settingsB.RowCount
						If blocksB(b).BlockIndex = g Then
							countC(g) = countC(g) + 1
							groupBlocksB(g, countC(g)) = CType(blocksB(b).Clone, StatisticalRecords.NumericBlock)
						End If
					Next b
				Next g

				' curveC reads column 2 of the second recoded copy, the column holding the other
				' event codes.
				For g = 1 To 2
					For t = 1 To numUnique
						For b = 1 To countC(g)
							If uniqueTimes(t) < groupBlocksB(g, b).BlockWeight And uniqueTimes(t) >= groupBlocksB(g, b - 1).BlockWeight Then
								If b - 1 > 0 Then
									curveC(g, t) = groupBlocksB(g, b - 1).BlockLower(2)
								Else
									curveC(g, t) = 0
								End If
								Exit For
							End If
						Next b
					Next t
				Next g

				' The statistic sums weight × curve difference × gap over the common times and is
				' scaled by sqrt(n1n2/(n1 + n2)).
				stat = 0
				For t = 1 To numCommon
					stat = stat + weights(t) * (curveB(1, t) - curveB(2, t)) * gaps(t)
				Next t
				stat = stat * Math.Sqrt(settings.Groups(1).TCount * settings.Groups(2).TCount / (settings.Groups(1).TCount + settings.Groups(2).TCount))

				ReDim varParts(2)
				ReDim sumA(2, numCommon)
				ReDim sumW(2, numCommon)
				ReDim sumB(2, numCommon)
				' Each group's variance part sums, over times, the target events times the squared
				' tail-sum term plus the squared tail sum times the other events, divided by n(n −
				' 1) with n at risk. Times with fewer than two at risk are skipped. Tail sums run
				' from the current time to the last common time, so the inner loop makes this
				' quadratic in numCommon.
				For g = 1 To 2
					For t = 1 To numCommon
						For u = t To numCommon
							sumA(g, t) = sumA(g, t) + weights(u) * gaps(u) * (1 - curveB(g, u))
							sumW(g, t) = sumW(g, t) + weights(u) * gaps(u)
							sumB(g, t) = sumB(g, t) + weights(u) * gaps(u) * curveB(g, u)
						Next u
						term1 = eventsB(g, t) * (sumA(g, t) - curveC(g, t) * sumW(g, t)) ^ 2
						term2 = sumB(g, t) ^ 2 * (deathsB(g, t) - eventsB(g, t))
						denom = atRiskB(g, t) * (atRiskB(g, t) - 1)
						If denom > 0 Then
							ratio = (term1 + term2) / denom
							varParts(g) = varParts(g) + ratio
						End If
					Next t
				Next g

				' The parts are scaled by n1n2/(n1 + n2) to match the scaling of stat, and Chi is
				' stat squared over that variance.
				variance = settings.Groups(1).TCount * settings.Groups(2).TCount * (varParts(1) + varParts(2)) / (settings.Groups(1).TCount + settings.Groups(2).TCount)
				result.Cabs = 1
				result.Chi = stat ^ 2 / variance
				result.PValue = 1 - MathHelper2.Evaluate(result.Chi, result.Cabs)
			Catch ex As Exception
				' An exception and a message from BuildWeibullGroups reach the same handler, which
				' only sets ErrorState.
				GoTo ErrorHandler
			End Try
			Exit Sub

ErrorHandler:
			result.ErrorState = True
		End Sub
	End Module
End Namespace
