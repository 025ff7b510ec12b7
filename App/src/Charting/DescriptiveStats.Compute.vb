' Derives runs-test statistics for the current item and pushes them into the selected result
' items. Compute runs first. It sets degrees of freedom, the maximum possible runs and the
' expected runs for the two-category or many-category case, then fills the runs table.
' AccumulateSums copies either that runs table or the two-column pair table into caller arrays
' with margins. UpdateNodes then copies the shared `_currentItem` results into each selected
' primary and secondary item, then picks an exact or approximate probability routine for each.
Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats

	Private Sub Compute()
		Dim sumOfSquares As Double
		' With no rows, nothing is derived and the runs table is not rebuilt, so earlier values
		' stay.
		If _currentItem.RowCount > 0 Then
			Select Case _currentItem.Mode

				Case ProbabilityCalculator.ComputeMode.Labelled, ProbabilityCalculator.ComputeMode.Detailed
					_currentItem.DegreesOfFreedom = 2
					' Worked example: counts 3 and 5 over 8 rows give MaxRuns 2*3+1 = 7 and
					' ExpectedRuns 2*3*5/8+1 = 4.75. Equal counts let the runs alternate through
					' every row.
					If _currentItem.Counts(1) = _currentItem.Counts(2) Then
						_currentItem.MaxRuns = _currentItem.RowCount
					Else
						_currentItem.MaxRuns = 2 * Math.Min(_currentItem.Counts(1), _currentItem.Counts(2)) + 1
					End If
					_currentItem.ExpectedRuns = (2 * _currentItem.Counts(1) * _currentItem.Counts(2)) / _currentItem.RowCount + 1

				Case ProbabilityCalculator.ComputeMode.Ratios
					_currentItem.DegreesOfFreedom = _currentItem.CategoryCount
					Dim smallest As Double
					' Arrays are 1-based, so element 0 is unused.
					Dim sortedCounts(_currentItem.CategoryCount) As Double
					For index As Integer = 1 To _currentItem.CategoryCount
						sortedCounts(index) = _currentItem.Counts(index)
					Next index
					RankUtilities.SortValues2(_currentItem.CategoryCount, sortedCounts)
					' Each pass takes the value at `position`, adds it times the number of
					' categories from there to the end, then subtracts it from every count. For
					' counts in the order 2,3,5 this adds 6 and then 2, and the leftover 2 adds
					' one more run, for 9. The total adds onto whatever MaxRuns already holds.
					For position As Integer = 1 To _currentItem.CategoryCount - 1
						smallest = sortedCounts(position)
						_currentItem.MaxRuns = _currentItem.MaxRuns + (_currentItem.CategoryCount - position + 1) * smallest
						For other As Integer = 1 To _currentItem.CategoryCount
							sortedCounts(other) = sortedCounts(other) - smallest
						Next other
					Next position
					If sortedCounts(_currentItem.CategoryCount) > 0.0 Then
						_currentItem.MaxRuns = _currentItem.MaxRuns + 1
					End If
					sumOfSquares = 0.0
					For category As Integer = 1 To _currentItem.CategoryCount
						sumOfSquares = sumOfSquares + Math.Pow(_currentItem.Counts(category), 2)
					Next category
					' Worked example: counts 2,3,5 over 10 rows give (10*11 - 38)/10 = 7.2.
					_currentItem.ExpectedRuns = (_currentItem.RowCount * (_currentItem.RowCount + 1) - sumOfSquares) / _currentItem.RowCount
			End Select
			ProbabilityCalculator.BuildRunsTable(_currentItem.RowCount, _currentItem.CategoryCount, _currentItem.Sequence, _currentItem.RunCount, _currentItem.RunLengths, _currentItem.RunCategories, _currentItem.LongestRun, _currentItem.TableRows, _currentItem.RunsTable, _currentItem.RunTotals)
		End If

	End Sub

	''' <summary>
	''' Mode 0 copies the runs table (TableRows by CategoryCount), and any other mode copies the
	''' two-column pair table. Both build row sums, column sums and a grand total. ReDim leaves the
	''' Object elements as Nothing, which late-bound addition treats as zero. Call it only after
	''' Compute has filled the source tables.
	''' </summary>
	Private Sub AccumulateSums(ByVal mode As Integer, ByRef table As Object(,), ByRef total As Object, ByRef rowSums As Object(), ByRef columnSums As Object())
		Dim pairRow As Integer
		Dim pairColumn As Integer
		Dim row As Integer
		If mode = 0 Then
			total = 0
			ReDim table(_currentItem.TableRows, _currentItem.CategoryCount)
			ReDim rowSums(_currentItem.TableRows)
			ReDim columnSums(_currentItem.CategoryCount)
			For row = 1 To _currentItem.TableRows
				For column As Integer = 1 To _currentItem.CategoryCount
					table(row, column) = _currentItem.RunsTable(row, column)
					rowSums(row) += table(row, column)
					columnSums(column) += table(row, column)
				Next column
				total += rowSums(row)
			Next row
		Else
			total = 0
			ReDim table(_currentItem.PairRowCount, 2)
			ReDim rowSums(_currentItem.PairRowCount)
			ReDim columnSums(2)
			For pairRow = 1 To _currentItem.PairRowCount
				For pairColumn = 1 To 2
					table(pairRow, pairColumn) = _currentItem.PairTable(pairRow, pairColumn)
					rowSums(pairRow) += table(pairRow, pairColumn)
					columnSums(pairColumn) += table(pairRow, pairColumn)
				Next pairColumn
				total += rowSums(pairRow)
			Next pairRow
		End If
	End Sub

	Private Sub UpdateNodes()
		Dim phase As ProbabilityCalculator.NodePhase
		For phase = ProbabilityCalculator.NodePhase.PrimaryExact To ProbabilityCalculator.NodePhase.PrimaryCorrected
			' Unselected items keep their old values.
			If _items(phase).Selected Then
				_items(phase).TotalCount = _currentItem.RowCount
				_items(phase).Counts = _currentItem.Counts.Clone
				_items(phase).Runs = _currentItem.RunCount
				_items(phase).MeanRuns = _currentItem.ExpectedRuns
				_items(phase).DegreesOfFreedom = _currentItem.DegreesOfFreedom
				_items(phase).MaxRuns = _currentItem.MaxRuns
				_items(phase).GroupCount = _currentItem.CategoryCount

				Select Case _currentItem.Mode

					Case ProbabilityCalculator.ComputeMode.Labelled, ProbabilityCalculator.ComputeMode.Detailed
						Select Case phase
							Case ProbabilityCalculator.NodePhase.PrimaryExact
								' The exact routine runs only while the row count stays within
								' `_maxValue`. Otherwise the exact item gets the copied fields but
								' no probabilities.
								If _items(phase).TotalCount <= _maxValue Then
									ProbabilityCalculator.ComputeExactRunsProbabilities(_items(1))
								End If
							Case ProbabilityCalculator.NodePhase.PrimaryApproximate
								ProbabilityCalculator.ComputeRunsNormalApproximation(_items(2), False)
							Case ProbabilityCalculator.NodePhase.PrimaryCorrected
								' True requests the corrected form of the normal approximation,
								' and False the plain one.
								ProbabilityCalculator.ComputeRunsNormalApproximation(_items(3), True)
						End Select
						Continue For

					' Ratios falls through to the multi-group approximations below. Its exact
					' phase reaches Case Else, so no exact probabilities are computed for many
					' categories.
					Case ProbabilityCalculator.ComputeMode.Ratios

					Case Else
						Continue For
				End Select

				Select Case phase
					Case ProbabilityCalculator.NodePhase.PrimaryApproximate
						ProbabilityCalculator.ComputeMultiGroupRunsApproximation(_items(2), False)
					Case ProbabilityCalculator.NodePhase.PrimaryCorrected
						ProbabilityCalculator.ComputeMultiGroupRunsApproximation(_items(3), True)
					Case Else
						Continue For
				End Select
			End If
		Next phase

		For secondaryPhase As ProbabilityCalculator.NodePhase = ProbabilityCalculator.NodePhase.SecondaryExact To ProbabilityCalculator.NodePhase.SecondaryCorrected
			' Secondary items copy the Secondary* fields and not Counts or GroupCount, then use
			' the same size limit for their exact branch.
			If _items(secondaryPhase).Selected Then
				_items(secondaryPhase).TotalCount = _currentItem.SecondaryRowCount
				_items(secondaryPhase).MeanRuns = _currentItem.SecondaryExpectedRuns
				_items(secondaryPhase).DegreesOfFreedom = _currentItem.SecondaryDegreesOfFreedom
				_items(secondaryPhase).MaxRuns = _currentItem.SecondaryMaxRuns
				_items(secondaryPhase).Runs = _currentItem.SecondaryRunCount
				Select Case secondaryPhase
					Case ProbabilityCalculator.NodePhase.SecondaryExact
						If _items(secondaryPhase).TotalCount <= _maxValue Then
							ProbabilityCalculator.ComputeExactRunsUpDownProbabilities(_items(4))
						End If
					Case ProbabilityCalculator.NodePhase.SecondaryApproximate
						ProbabilityCalculator.ComputeRunsUpDownApproximation(_items(5), False)
					Case ProbabilityCalculator.NodePhase.SecondaryCorrected
						ProbabilityCalculator.ComputeRunsUpDownApproximation(_items(6), True)
					Case Else
						Continue For
				End Select
			End If
		Next secondaryPhase
	End Sub

End Class
End Namespace
