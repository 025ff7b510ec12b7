' Fills the Cells grid of a report table, with a text label in column 0 of each data row and one
' value column for each ColumnMap entry. Layout picks both where each label comes from and how
' each cell is worked out, whether from MatrixA and MatrixB entries found through
' MatrixPrinter.ComputeBlockPosition, from Factors, from the lookup tables or from counts. Buffer
' picks the source variable for each row. Some layouts store raw Doubles and others store strings
' formatted through FormatHelpers.FormatNumber.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class GridBuilder
	''' <summary>
	''' Scratch state for FillGrid. These fields are overwritten for every cell, so no value in them
	''' carries over between cells.
	''' </summary>
	Dim NormB As Double
	Dim ColumnLabels() As String
	Dim _cellText As String
	Dim Offset As Double
	Dim NormX As Double
	Dim _pairJ As Integer
	Dim _pairI As Integer
	Dim _pairL As Integer
	Dim _pairK As Integer
	Dim _idxB As Integer
	Dim _idxA As Integer
	''' <summary>
	''' Read only in layout 11, indexed as (column variable, row variable), with column index 0 used
	''' for the last value column.
	''' </summary>
	Dim LookupB(,) As Double
	Dim _term As Double
	Dim _normalized As Double
	Dim _valueSquared As Double
	''' <summary>
	''' Data rows go to Cells rows 2 to ColumnCount+1, so ColumnCursor 1 lands in row 2.
	''' </summary>
	Private Sub FillGrid()
		' ReDim without Preserve clears the grid, so it must run before FillTableAndFooter writes
		' into it. Values use columns 1 to ColumnCount2.
		ReDim Cells(ColumnCount + 1, ColumnCount2 + 1 - 1)
		FillTableAndFooter()
		For ColumnCursor = 1 To ColumnCount
			Select Case Layout
				' In these layouts row n is labelled by Buffer(n), which matches the rows the
				' values are read from.
				Case 1, 2, 4, 5, 9
					_cellText = RowNames(Buffer(ColumnCursor))
				Case 6, 11
					' In layouts 6 and 11 the last row is a summary row labelled from
					' SectionTitles and filled from GroupCounts instead of the table.
					If ColumnCursor < ColumnCount Then
						_cellText = RowNames(Buffer(ColumnCursor))
					Else
						_cellText = SectionTitles(44)
					End If
				' These layouts shift rows down by one. Row 1 gets the title SectionTitles(3), and
				' the cells read Buffer or Factors at index ColumnCursor-1.
				Case 3, 7, 8
					If ColumnCursor > 1 Then
						_cellText = RowNames(Buffer(ColumnCursor - 1))
					Else
						_cellText = SectionTitles(3)
					End If
				' Layouts 10 and 12 take labels straight from ColumnLabels by position instead of
				' through Buffer.
				Case 10
					_cellText = ColumnLabels(ColumnCursor)
				Case 12
					If ColumnCursor < ColumnCount Then
						_cellText = ColumnLabels(ColumnCursor)
					Else
						_cellText = SectionTitles(4)
					End If
			End Select
			Cells(ColumnCursor + 1, 0) = _cellText
			For ColumnIndex = 1 To ColumnCount2
				Select Case Layout
					Case 1, 2
						' On and above the diagonal the cell holds the scaled raw entry as a
						' Double. For example, in layout 1 with Offset 11, an entry of 50 gives 5.
						If ColumnIndex >= ColumnCursor Then
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), ColumnMap(ColumnIndex), _idxA, _idxB)
							If Layout = 1 Then
								_rowAccumulator = MatrixA(_idxA, _idxB)
								_rowAccumulator = _rowAccumulator / (Offset - 1.0#)
							Else
								_rowAccumulator = MatrixB(_idxA, _idxB) / ScaleB
							End If
							Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
						Else
							' Below the diagonal the entry is normalised by the square roots of
							' both diagonal entries. For example, 6 with diagonals 4 and 9 gives
							' 6/2/3 = 1.
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), ColumnMap(ColumnIndex), _idxA, _idxB)
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), Buffer(ColumnCursor), _pairI, _pairJ)
							MatrixPrinter.ComputeBlockPosition(ColumnMap(ColumnIndex), ColumnMap(ColumnIndex), _pairK, _pairL)
							If Layout = 1 Then
								_rowAccumulator = MatrixA(_idxA, _idxB)
								NormX = Math.Sqrt(MatrixA(_pairI, _pairJ))
								NormB = Math.Sqrt(MatrixA(_pairK, _pairL))
							Else
								_rowAccumulator = MatrixB(_idxA, _idxB)
								NormX = Math.Sqrt(MatrixB(_pairI, _pairJ))
								NormB = Math.Sqrt(MatrixB(_pairK, _pairL))
							End If
							' If either root is at or below ReportSettings.Tolerance, the cell is
							' set to 0 and no division is done.
							If NormX > ReportSettings.Tolerance And NormB > ReportSettings.Tolerance Then
								_rowAccumulator = _rowAccumulator / NormX / NormB
							Else
								_rowAccumulator = 0.0#
							End If
							Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = FormatHelpers.FormatNumber(_rowAccumulator, StringTable2.GetText(802553))
						End If
					Case 3
						' Because rows are shifted, grid row 2 shows Factors row 0.
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = FormatHelpers.FormatNumber(Factors(ColumnCursor - 1, ColumnIndex), StringTable2.GetText(802553))
					Case 4
						MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), Buffer(ColumnCursor), _idxA, _idxB)
						' Each factor is multiplied by the row variable's square root of diagonal
						' over ScaleB. For example, 0.5 with diagonal 16 and ScaleB 4 gives 1.
						_rowAccumulator = Factors(ColumnCursor, ColumnIndex) * Math.Sqrt(MatrixB(_idxA, _idxB) / ScaleB)
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = FormatHelpers.FormatNumber(_rowAccumulator, StringTable2.GetText(802553))
					Case 5
						_cellAccumulator = 0.0#
						For PivotIndex = 1 To EnteredCount
							MatrixPrinter.ComputeBlockPosition(Buffer(PivotIndex), Buffer(PivotIndex), _idxA, _idxB)
							_valueSquared = MatrixB(_idxA, _idxB)
							NormB = MatrixB(_idxA, _idxB)
							' The cross entry between the row variable and the pivot is divided by
							' the square root of the product of both diagonals, which is the same
							' normalisation used in layouts 1 and 2.
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), Buffer(PivotIndex), _idxA, _idxB)
							_rowAccumulator = MatrixB(_idxA, _idxB)
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), Buffer(ColumnCursor), _idxA, _idxB)
							NormX = MatrixB(_idxA, _idxB)
							' Each pivot's scaled factor is weighted by its correlation with the
							' row variable and summed over the first EnteredCount variables.
							_term = Factors(PivotIndex, ColumnIndex) * Math.Sqrt(_valueSquared / ScaleB)
							_normalized = _rowAccumulator / Math.Sqrt(NormX * NormB)
							_cellAccumulator = _cellAccumulator + _term * _normalized
						Next PivotIndex
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = FormatHelpers.FormatNumber(_cellAccumulator, StringTable2.GetText(802553))
					Case 6
						' The last value column reads index 0 of LookupTable or GroupCounts
						' instead of a ColumnMap entry.
						If ColumnIndex < ColumnCount2 Then
							If ColumnCursor < ColumnCount Then
								_rowAccumulator = LookupTable(ColumnMap(ColumnIndex), Buffer(ColumnCursor))
							Else
								_rowAccumulator = GroupCounts(ColumnMap(ColumnIndex))
							End If
						Else
							If ColumnCursor < ColumnCount Then
								_rowAccumulator = LookupTable(0, Buffer(ColumnCursor))
							Else
								_rowAccumulator = GroupCounts(0)
							End If
						End If
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
					Case 7
						' The row index is ColumnCursor-1 to match the shifted labels. The table
						' is indexed as (column variable, row variable).
						_rowAccumulator = Weights(ColumnMap(ColumnIndex), Buffer(ColumnCursor - 1))
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
					Case 8
						_rowAccumulator = MatrixC(ColumnMap(ColumnIndex), Buffer(ColumnCursor - 1))
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
					Case 9
						If ColumnIndex >= ColumnCursor Then
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), ColumnMap(ColumnIndex), _idxA, _idxB)
							' Layout 9 works on the difference MatrixA minus MatrixB. The upper
							' triangle is divided by ScaleA, and the lower triangle is normalised
							' by the square roots of the differenced diagonals.
							_rowAccumulator = MatrixA(_idxA, _idxB) - MatrixB(_idxA, _idxB)
							_rowAccumulator = _rowAccumulator / ScaleA
							Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
						Else
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), ColumnMap(ColumnIndex), _idxA, _idxB)
							MatrixPrinter.ComputeBlockPosition(Buffer(ColumnCursor), Buffer(ColumnCursor), _pairI, _pairJ)
							MatrixPrinter.ComputeBlockPosition(ColumnMap(ColumnIndex), ColumnMap(ColumnIndex), _pairK, _pairL)
							_rowAccumulator = MatrixA(_idxA, _idxB) - MatrixB(_idxA, _idxB)
							NormX = Math.Sqrt(MatrixA(_pairI, _pairJ) - MatrixB(_pairI, _pairJ))
							NormB = Math.Sqrt(MatrixA(_pairK, _pairL) - MatrixB(_pairK, _pairL))
							If NormX > ReportSettings.Tolerance And NormB > ReportSettings.Tolerance Then
								_rowAccumulator = _rowAccumulator / NormX / NormB
							Else
								_rowAccumulator = 0.0#
							End If
							Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = FormatHelpers.FormatNumber(_rowAccumulator, StringTable2.GetText(802553))
						End If
					Case 10
						' Factors row 0 is the constant term; rows 1 to EnteredCount multiply the
						' lookup values taken in InputOrder.
						_rowAccumulator = Factors(0, ColumnIndex)
						For PivotIndex = 1 To EnteredCount
							_rowAccumulator = _rowAccumulator + LookupTable(Buffer(ColumnCursor), InputOrder(PivotIndex)) * Factors(PivotIndex, ColumnIndex)
						Next PivotIndex
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
					Case 11
						If ColumnIndex < ColumnCount2 Then
							If ColumnCursor < ColumnCount Then
								' This mirrors layout 6 but reads LookupB in place of LookupTable,
								' while the summary row still comes from GroupCounts.
								_rowAccumulator = LookupB(ColumnMap(ColumnIndex), Buffer(ColumnCursor))
							Else
								_rowAccumulator = GroupCounts(ColumnMap(ColumnIndex))
							End If
						Else
							If ColumnCursor < ColumnCount Then
								_rowAccumulator = LookupB(0, Buffer(ColumnCursor))
							Else
								_rowAccumulator = GroupCounts(0)
							End If
						End If
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = _rowAccumulator
					Case 12
						' Even on the last row, labelled SectionTitles(4), the values still come
						' from ClassificationCounts through Buffer.
						Cells(ColumnCursor + 1, ColumnIndex + 1 - 1) = ClassificationCounts(Buffer(ColumnCursor), ColumnMap(ColumnIndex))
				End Select
			Next ColumnIndex
		Next ColumnCursor
	End Sub
End Class
End Namespace
