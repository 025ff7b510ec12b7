' Lays table cells out into a print grid and provides dense linear algebra on 1-based Double
' arrays: matrix and vector products, sandwich and Kronecker products, Gauss-Jordan inversion, row
' sorting and a symmetric eigen solver. PrepareRows calls FillCellRows once per block. Block 1
' must come first, because only that call sizes the grid and writes the headings. The algebra
' routines either ReDim the array they produce or update a ByRef argument in place. EigenDecompose
' runs TridiagonalReduce and then RunQlIteration, and sorts the resulting pairs. Long loops call
' AppHelpers.Tick from time to time.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting
Partial Module MatrixPrinter

	'Purpose: Put the cells of each block of a table into the print array.
	Friend Sub PrepareRows(ByVal table As MatrixTable, ByRef output(,) As Object, ByRef printInfo As MatPrintType)
		Dim blockIndex As Integer

		' Blocks run from 1, so FillCellRows sizes output and writes the headings on its first
		' call. With BlockCount 0 the loop does not run and output is left as it was.
		For blockIndex = 1 To table.BlockCount
			FillCellRows(blockIndex, table.RowCount, table.ColumnCount, table.Blocks(blockIndex).Cells, table.ShowTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, table.Blocks(blockIndex).GrandTotal, table.ColumnHeading2, table.RowLabelValues, table.CornerLabel, table.HeaderValues, output, printInfo)
		Next blockIndex
	End Sub

	''' <summary>
	''' Writes one block of a table into output. Each table row gets RowsPerCell lines: the row
	''' label and block 1 share the first line, and block b sits b - 1 lines below it. Rows 0 and 1
	''' hold the headings and column 0 the labels. With showTotal, an extra column and a final group
	''' of lines hold the totals. The arguments arrive by position from PrepareRows, so rowTitle
	''' carries ColumnHeading2 and columnHeading carries CornerLabel.
	''' </summary>
	Friend Sub FillCellRows(ByVal cellIndex As Integer, ByVal rowCount As Integer, ByVal colCount As Integer, ByVal cells As Object(,), ByVal showTotal As Boolean, ByVal rowTotals As Object(), ByVal colTotals As Object(), ByVal grandTotal As Object, ByVal rowTitle As String, ByVal rowLabels As Object(), ByVal columnHeading As String, ByVal headers As Object(), ByRef output(,) As Object, ByRef printInfo As MatPrintType)
		' Table rows, plus one heading row, plus an optional total row. For example, rowCount 2
		' with totals gives 4; with RowsPerCell 3, outputRows is 12 and output spans rows 0 to 12.
		Dim totalRows As Integer = rowCount + 1 + If(showTotal = False, 0, 1)
		Dim totalCols As Integer
		totalCols = colCount + If(showTotal, 1, 0)
		Dim outputRows As Integer = printInfo.RowsPerCell * totalRows

		Dim header As Object
		Dim upper As Object
		Dim lower As Object
		Dim titleText As Object
		Dim titleUpper As Object
		Dim titleLower As Object
		Dim col, col2, labelRow, row, dataCol, totalRow, totalCol As Integer

		'Do the heading row if needed for this variable.
		If cellIndex = 1 Then
			' Only block 1 sizes the grid. ReDim discards anything already in output, so later
			' blocks must not reach this branch.
			ReDim output(outputRows, totalCols)
			printInfo.ColumnHeading = columnHeading

			If printInfo.NumHeaders = 2 Then
				For col = 1 To colCount
					header = headers(col)
					' The piece returned in upper goes to row 1, which PrintMatrix reads as
					' headers2. The piece in lower goes to row 0, which it reads as headers1 and
					' prints first.
					FormatHelpers.SplitTextIntoHalves(header, upper, lower)

					output(1, col) = upper
					output(0, col) = lower
				Next col
			Else
				For col2 = 1 To colCount
					output(1, col2) = headers(col2)
				Next col2
			End If
			If showTotal Then
				'The Total heading.
				output(1, colCount + 1) = ResourceStrings.GetString(505461)
			End If

			'The row title.
			If printInfo.NumHeaders = 2 Then
				titleText = rowTitle
				FormatHelpers.SplitTextIntoHalves(titleText, titleUpper, titleLower)
				output(1, 0) = titleUpper
				output(0, 0) = titleLower
			Else
				output(1, 0) = rowTitle
			End If
			For labelRow = 1 To rowCount
				' Label r goes on the first line of its group. With RowsPerCell 3, labels 1, 2 and
				' 3 land on rows 2, 5 and 8.
				output(labelRow + 1 + (printInfo.RowsPerCell - 1) * (labelRow - 1), 0) = rowLabels(labelRow)
			Next labelRow
			If showTotal Then
				' The total label sits on the first line after the last group, row rowCount *
				' RowsPerCell + 2. With rowCount 3 and RowsPerCell 3 that is row 11.
				output(rowCount * printInfo.RowsPerCell + 1 + 1, 0) = ResourceStrings.GetString(505461)
			End If
		End If

		For row = 1 To rowCount
			For dataCol = 1 To colCount
				' Uses the same group arithmetic as the labels, shifted by cellIndex - 1. With
				' RowsPerCell 3, row 2 of block 1 lands on row 5 and row 2 of block 2 on row 6, so
				' the blocks stack under each label.
				output(row + cellIndex + (printInfo.RowsPerCell - 1) * (row - 1), dataCol) = cells(row, dataCol)
			Next dataCol
		Next row
		'Add row and column totals.
		If showTotal Then
			For totalRow = 1 To rowCount
				output(totalRow + cellIndex + (printInfo.RowsPerCell - 1) * (totalRow - 1), colCount + 1) = rowTotals(totalRow)
			Next totalRow
			For totalCol = 1 To colCount
				' Column totals of block b go to row rowCount * RowsPerCell + b + 1. The blocks'
				' total lines stack below the total label in the same way the data lines stack.
				output(rowCount * printInfo.RowsPerCell + cellIndex + 1, totalCol) = colTotals(totalCol)
			Next totalCol
			output(rowCount * printInfo.RowsPerCell + cellIndex + 1, colCount + 1) = grandTotal
		End If
	End Sub

	'Purpose: Multiply two matrices, the first optionally transposed.
	'Inputs:
	' transposed--0, the first matrix is not transposed. 1, it is transposed.
	' left()--The multiplying matrix.
	' right()--The matrix being (pre)multiplied.
	'Outputs:
	' product()--The product.
	Public Sub MultiplyMatrices(ByRef transposed As Integer, ByRef rows As Integer, ByRef inner As Integer, ByRef cols As Integer, ByRef left As Double(,), ByRef right As Double(,), ByRef product As Double(,))
		Dim row, col, k, row2, col2, k2 As Integer

		' With transposed 0, left is rows x inner and right is inner x cols, giving a rows x cols
		' product. With any other value, the product is the transpose of left (rows x inner) times
		' right (rows x cols), which is inner x cols. ReDim zeroes product, and the running sums
		' depend on that.
		If transposed = 0 Then
			ReDim product(rows, cols)
			For row = 1 To rows
				For col = 1 To cols
					For k = 1 To inner
						' For example, with rows 2, inner 3 and cols 1, product(2,1) =
						' left(2,1)*right(1,1) + left(2,2)*right(2,1) + left(2,3)*right(3,1).
						product(row, col) = product(row, col) + left(row, k) * right(k, col)
					Next k
				Next col
			Next row
		Else
			ReDim product(inner, cols)
			For row2 = 1 To inner
				For col2 = 1 To cols
					For k2 = 1 To rows
						' left keeps its rows x inner shape and is read down column row2, so
						' left(k2, row2) is the entry of its transpose.
						product(row2, col2) = product(row2, col2) + left(k2, row2) * right(k2, col2)
					Next k2
				Next col2
			Next row2
		End If
	End Sub

	'Purpose: Multiply two matrices, the first optionally transposed, summing in a local.
	Public Sub MultiplyMatricesTransposed(ByRef transposed As Integer, ByRef rows As Integer, ByRef inner As Integer, ByRef cols As Integer, ByRef left As Double(,), ByRef right As Double(,), ByRef product As Double(,))
		Dim sum As Double
		Dim col, row, k, col2, row2, k2 As Integer

		' Computes the same products as MultiplyMatrices. Here each entry is summed in a local
		' variable and stored once, and the outer loop runs over columns.
		If transposed = 0 Then
			ReDim product(rows, cols)
			For col = 1 To cols
				For row = 1 To rows
					sum = 0.0#
					For k = 1 To inner
						sum = sum + left(row, k) * right(k, col)
					Next k
					product(row, col) = sum
				Next row
			Next col
		Else
			ReDim product(inner, cols)
			For col2 = 1 To cols
				For row2 = 1 To inner
					sum = 0.0#
					For k2 = 1 To rows
						sum = sum + left(k2, row2) * right(k2, col2)
					Next k2
					product(row2, col2) = sum
				Next row2
			Next col2
		End If
	End Sub

	'Purpose: Compute the symmetric product M' D M, negated when sign = -1.
	Public Sub SandwichProduct(ByRef sign As Integer, ByRef size As Integer, ByRef cols As Integer, ByRef m As Double(,), ByRef d As Double(,), ByRef result As Double(,))
		' result(row, col) is the sum over k and l of m(k,row) * d(l,k) * m(l,col), where m is
		' size x cols and d is size x size. Because d is read as d(l, k), this equals M' D M when
		' d is symmetric. Only col >= row is computed and then mirrored, so result is symmetric
		' whatever d holds.
		ReDim result(cols, cols)
		Dim factor, sum As Double
		Dim row, col, k, l As Integer

		For row = 1 To cols
			For col = row To cols
				sum = 0.0#
				For k = 1 To size
					factor = m(k, row)
					' A zero m(k, row) skips a whole inner loop of size terms, which saves work
					' when m is sparse.
					If factor <> 0.0# Then
						For l = 1 To size
							sum = sum + factor * m(l, col) * d(l, k)
						Next l
					End If
				Next k

				' Any sign other than -1 leaves the sum unchanged.
				If sign = -1 Then
					result(row, col) = -sum
				Else
					result(row, col) = sum
				End If
				result(col, row) = result(row, col)
			Next col
		Next row
	End Sub

	'Purpose: Compute the symmetric product M' D M with progress ticks.
	Public Sub SandwichProductPanel(ByRef sign As Integer, ByRef size As Integer, ByRef cols As Integer, ByRef m As Double(,), ByRef d As Double(,), ByRef result As Double(,), ByRef panel As BRAVATRO.PanelFrm)
		ReDim result(cols, cols)
		Dim factor, sum As Double
		Dim row, col, k, l As Integer

		For row = 1 To cols
			' Ticks once per outer row, and only when there are more than 10 columns, so small
			' products make no progress calls. The arithmetic matches SandwichProduct.
			If cols > 10 Then
				AppHelpers.Tick()
			End If
			For col = row To cols
				sum = 0.0#
				For k = 1 To size
					factor = m(k, row)
					If factor <> 0.0# Then
						For l = 1 To size
							sum = sum + factor * m(l, col) * d(l, k)
						Next l
					End If
				Next k

				If sign = -1 Then
					result(row, col) = -sum
				Else
					result(row, col) = sum
				End If
				result(col, row) = result(row, col)
			Next col
		Next row
	End Sub

	'Purpose: Compute M D M'.
	Public Sub SandwichTransposed(ByRef rows As Integer, ByRef size As Integer, ByRef m As Double(,), ByRef d As Double(,), ByRef result As Double(,))
		' Here m is rows x size and is not transposed. result(row, col) is the sum of m(row,k) *
		' d(k,l) * m(col,l), which is (M D M')(row, col). Every entry is computed, so result is
		' not forced to be symmetric.
		ReDim result(rows, rows)
		Dim factor, sum As Double
		Dim row, col, k, l As Integer

		For row = 1 To rows
			For col = 1 To rows
				sum = 0.0#
				For k = 1 To size
					factor = m(row, k)
					For l = 1 To size
						sum = sum + factor * m(col, l) * d(k, l)
					Next l
				Next k
				result(row, col) = sum
			Next col
		Next row
	End Sub

	'Purpose: Compute M D M', skipping zero elements of M.
	Public Sub SandwichSkipZeros(ByRef rows As Integer, ByRef size As Integer, ByRef m As Double(,), ByRef d As Double(,), ByRef result As Double(,))
		ReDim result(rows, rows)
		Dim factor, sum As Double
		Dim row, col, k, l As Integer

		For row = 1 To rows
			For col = 1 To rows
				sum = 0.0#
				For k = 1 To size
					factor = m(row, k)
					' Gives the same sum as SandwichTransposed but skips the inner loop when
					' m(row, k) is zero.
					If factor <> 0.0# Then
						For l = 1 To size
							sum = sum + factor * m(col, l) * d(k, l)
						Next l
					End If
				Next k
				result(row, col) = sum
			Next col
		Next row
	End Sub

	'Purpose: Compute M' M.
	Public Sub CrossProductTransposed(ByRef rows As Integer, ByRef cols As Integer, ByRef m As Double(,), ByRef result As Double(,))
		' m is rows x cols, and entry (row, col) is the dot product of columns row and col of m.
		' Each pair is computed once, for col >= row, and stored in both triangles.
		ReDim result(cols, cols)
		Dim sum As Double
		Dim row, col, k As Integer

		For row = 1 To cols
			For col = row To cols
				sum = 0.0#
				For k = 1 To rows
					sum = sum + m(k, col) * m(k, row)
				Next k
				result(col, row) = sum
				result(row, col) = sum
			Next col
		Next row
	End Sub

	'Purpose: Matrix and vector products using only the nonzero vector elements.
	'Inputs:
	' opType--0 then M x V, 1 then V x M, 2 then V' M V.
	Public Sub MultiplyVectorSparse(ByRef opType As Integer, ByRef rows As Integer, ByRef cols As Integer, ByRef matrix As Double(,), ByRef vector As Double(), ByRef result As Double())
		Dim quad As Double
		Dim outIndex, k As Integer
		Dim nonZero() As Integer
		Dim colIndex, a, idx, n, nonZeroCount As Integer
		Dim sum As Double

		' Each case first lists the indices of the nonzero vector entries in
		' nonZero(1..nonZeroCount), then sums only over those. For example, vector (0, 3, 0) gives
		' nonZero(1) = 2 and a count of 1. An opType other than 0, 1 or 2 leaves result untouched.
		Select Case opType
			Case 0
				'Matrix times a vector gives a vector.
				ReDim result(rows)
				' For M x V, matrix is rows x cols, vector has cols entries and result has rows
				' entries.
				ReDim nonZero(cols)
				nonZeroCount = 0
				For idx = 1 To cols
					If vector(idx) <> 0.0# Then
						nonZeroCount = nonZeroCount + 1
						nonZero(nonZeroCount) = idx
					End If
				Next idx
				For outIndex = 1 To rows
					sum = 0.0#
					For n = 1 To nonZeroCount
						idx = nonZero(n)
						sum = sum + matrix(outIndex, idx) * vector(idx)
					Next n
					result(outIndex) = sum
				Next outIndex
			Case 1
				'Vector times matrix gives a vector.
				ReDim result(cols)
				' For V x M, vector has rows entries and result(col) is the sum of vector(i) *
				' matrix(i, col).
				ReDim nonZero(rows)
				nonZeroCount = 0
				For idx = 1 To rows
					If vector(idx) <> 0.0# Then
						nonZeroCount = nonZeroCount + 1
						nonZero(nonZeroCount) = idx
					End If
				Next idx
				For outIndex = 1 To cols
					sum = 0.0#
					For n = 1 To nonZeroCount
						idx = nonZero(n)
						sum = sum + matrix(idx, outIndex) * vector(idx)
					Next n
					result(outIndex) = sum
				Next outIndex
			Case 2
				'Quadratic form V' M V.
				ReDim result(1)
				' For the quadratic form, matrix must be rows x rows and the single value goes in
				' result(1). An all-zero vector gives 0.
				ReDim nonZero(rows)
				nonZeroCount = 0
				For idx = 1 To rows
					If vector(idx) <> 0.0# Then
						nonZeroCount = nonZeroCount + 1
						nonZero(nonZeroCount) = idx
					End If
				Next idx
				quad = 0.0#
				For k = 1 To nonZeroCount
					outIndex = nonZero(k)
					For a = 1 To nonZeroCount
						colIndex = nonZero(a)
						quad = quad + vector(outIndex) * vector(colIndex) * matrix(outIndex, colIndex)
					Next a
				Next k
				result(1) = quad
		End Select
	End Sub

	'Purpose: Compute the quadratic form V' M V using the nonzero elements of V.
	Public Sub QuadraticFormSparse(ByRef size As Integer, ByRef vector() As Double, ByRef matrix(,) As Double, ByRef result As Double)
		result = 0.0#
		' A size below 1 returns 0 without reading vector or matrix.
		If size < 1 Then
			result = 0.0#
			Exit Sub
		End If

		Dim idx, a As Integer
		Dim nonZero(size) As Integer
		Dim other, b As Integer
		Dim nonZeroCount As Integer = 0
		For idx = 1 To size
			If vector(idx) <> 0.0# Then
				nonZeroCount = nonZeroCount + 1
				nonZero(nonZeroCount) = idx
			End If
		Next idx

		' The double loop runs over nonzero indices only, so k nonzero entries cost k * k
		' products. For example, vector (2, 0, 1) adds 4*m(1,1) + 2*m(1,3) + 2*m(3,1) + m(3,3).
		For a = 1 To nonZeroCount
			idx = nonZero(a)
			For b = 1 To nonZeroCount
				other = nonZero(b)
				result = result + vector(idx) * vector(other) * matrix(idx, other)
			Next b
		Next a
	End Sub

	'Purpose: Compute the quadratic form V' inverse(M) V.
	Public Sub QuadraticFormInverse(ByRef size As Integer, ByRef vector() As Double, ByRef matrix(,) As Double, ByRef result As Double)
		result = 0.0#
		If size < 1 Then
			result = 0.0#
			Exit Sub
		End If
		' Works on a copy so that matrix is left as given, because InvertGaussJordan overwrites
		' its argument.
		Dim inverse(size, size) As Double
		Dim determinant As Double
		Dim row, col As Integer
		For row = 1 To size
			For col = 1 To size
				inverse(row, col) = matrix(row, col)
			Next col
		Next row

		' Rows and columns whose pivot fails in InvertGaussJordan come back as zero, so those
		' entries of vector add nothing to the result.
		InvertGaussJordan(inverse, size, determinant, Tolerances.MinimumWeight)

		For row = 1 To size
			For col = 1 To size
				result = result + vector(row) * vector(col) * inverse(row, col)
			Next col
		Next row
	End Sub

	'Purpose: Compute the Kronecker (tensor) product of two matrices.
	Public Sub KroneckerProduct(ByRef rowsA As Integer, ByRef colsA As Integer, ByRef matrixA(,) As Double, ByRef rowsB As Integer, ByRef colsB As Integer, ByRef matrixB(,) As Double, ByRef rowsOut As Integer, ByRef colsOut As Integer, ByRef result(,) As Double)
		rowsOut = rowsA * rowsB
		colsOut = colsA * colsB
		ReDim result(rowsOut, colsOut)

		Dim outCol As Integer
		Dim outRow As Integer = 0
		Dim rowB, rowA, colB, colA As Integer

		' The outer loops run over matrixB, so block (rowB, colB) of the result is matrixB(rowB,
		' colB) times all of matrixA; in the usual block layout this is the Kronecker product of B
		' with A. For example, with matrixA 2 x 2, the entry for rowB 1, rowA 2, colB 2, colA 1
		' lands on result(2, 3).
		For rowB = 1 To rowsB
			For rowA = 1 To rowsA
				outRow = outRow + 1
				outCol = 0
				For colB = 1 To colsB
					For colA = 1 To colsA
						outCol = outCol + 1
						result(outRow, outCol) = matrixA(rowA, colA) * matrixB(rowB, colB)
					Next colA
				Next colB
			Next rowA
		Next rowB
	End Sub

	'Purpose: Compute the Kronecker (tensor) product, skipping zero elements of the second matrix.
	Public Sub KroneckerProductSparse(ByRef rowsA As Integer, ByRef colsA As Integer, ByRef matrixA(,) As Double, ByRef rowsB As Integer, ByRef colsB As Integer, ByRef matrixB(,) As Double, ByRef rowsOut As Integer, ByRef colsOut As Integer, ByRef result(,) As Double)
		rowsOut = rowsA * rowsB
		colsOut = colsA * colsB
		ReDim result(rowsOut, colsOut)

		Dim factor As Double
		Dim outCol As Integer
		Dim outRow As Integer = 0
		Dim rowB, rowA, colB, colA As Integer

		For rowB = 1 To rowsB
			For rowA = 1 To rowsA
				outRow = outRow + 1
				outCol = 0
				For colB = 1 To colsB
					factor = matrixB(rowB, colB)
					' A zero factor leaves its colsA result entries at the zero that ReDim gave
					' them. outCol still advances by colsA, so later blocks keep their columns.
					If factor <> 0.0# Then
						For colA = 1 To colsA
							outCol = outCol + 1
							result(outRow, outCol) = matrixA(rowA, colA) * factor
						Next colA
					Else
						outCol = outCol + colsA
					End If
				Next colB
			Next rowA
		Next rowB
	End Sub

	'Purpose: Invert a matrix in place by Gauss-Jordan elimination.
	Public Sub InvertGaussJordan(ByRef matrix(,) As Double, ByRef size As Integer, ByRef determinant As Double, ByRef tolerance As Double)
		' Inverts in place without row swaps. Row r is divided by its pivot and then removed from
		' every other row. Setting the diagonal to 1 before dividing, and the eliminated entry to
		' 0 before subtracting, makes those cells end up holding inverse entries. For the 1 x 1
		' matrix [4], determinant becomes 4 and matrix(1,1) becomes 0.25.
		determinant = 1.0#
		Dim pivot, ratio As Double
		Dim row, col, other, k, zeroIndex As Integer
		For row = 1 To size
			If row Mod 20 = 0 Then
				AppHelpers.Tick()
			End If
			pivot = matrix(row, row)
			' The pivot is compared with Tolerances.MinimumWeight without Abs, so a zero or
			' negative pivot takes the Else branch.
			If pivot > Tolerances.MinimumWeight Then
				determinant = determinant * pivot
				matrix(row, row) = 1.0#
				For col = 1 To size
					matrix(row, col) = matrix(row, col) / pivot
				Next col

				For other = 1 To size
					If other <> row Then
						ratio = matrix(other, row)
						matrix(other, row) = 0.0#
						For k = 1 To size
							matrix(other, k) = matrix(other, k) - matrix(row, k) * ratio
						Next k
					End If
				Next other
			Else
				' A failed pivot sets determinant to 0 for the rest of the run and zeroes row and
				' column r. Later eliminations then read zeros there, so row and column r take no
				' part in the rest of the inverse.
				determinant = 0.0#
				For zeroIndex = 1 To size
					matrix(row, zeroIndex) = 0.0#
					matrix(zeroIndex, row) = 0.0#
				Next zeroIndex
			End If
		Next row
	End Sub

	'Purpose: Invert a matrix, counting the pivots that were too small.
	'Outputs:
	' smallPivots--The number of pivots below the tolerance.
	' determinant--The determinant.
	Public Sub InvertWithRank(ByRef diagonalOnly As Integer, ByRef source(,) As Double, ByRef inverse(,) As Double, ByRef size As Integer, ByRef determinant As Double, ByRef smallPivots As Integer, ByRef unused As Double)
		ReDim inverse(size, size)
		Dim reference, pivot, factor As Double
		Dim row, col, other, k, zeroIndex, diag As Integer

		' Copying with cleanSmall 0 leaves source unchanged, so each pivot can be compared with
		' its original diagonal.
		CopySubmatrix(1, size, 1, size, source, inverse, 0)

		smallPivots = 0
		determinant = 1
		If diagonalOnly = 0 Then
			For row = 1 To size
				If row Mod 100 = 0 Then
					AppHelpers.Tick()
				End If
				pivot = inverse(row, row)

				' The threshold is relative: MinimumWeight times the original diagonal, or
				' MinimumWeight alone when that diagonal is below MinimumWeight. A pivot that
				' earlier eliminations have shrunk to a tiny fraction of its original diagonal is
				' treated as dependent and counted in smallPivots.
				If source(row, row) < Tolerances.MinimumWeight Then
					reference = Tolerances.MinimumWeight
				Else
					reference = Tolerances.MinimumWeight * source(row, row)
				End If

				' Unlike InvertGaussJordan, this test takes Abs, so negative pivots are accepted
				' and the determinant can come out negative. A factor of 0 skips an elimination
				' that would subtract nothing.
				If Abs(pivot) > reference Then
					determinant = determinant * pivot
					inverse(row, row) = 1.0#
					For col = 1 To size
						inverse(row, col) = inverse(row, col) / pivot
					Next col
					For other = 1 To size
						If other <> row Then
							factor = inverse(other, row)
							If factor <> 0.0# Then
								inverse(other, row) = 0.0#
								For k = 1 To size
									inverse(other, k) = inverse(other, k) - inverse(row, k) * factor
								Next k
							End If
						End If
					Next other
				Else
					' Here the determinant keeps the product of the accepted pivots only;
					' InvertGaussJordan instead sets it to 0.
					smallPivots = smallPivots + 1
					For zeroIndex = 1 To size
						inverse(row, zeroIndex) = 0.0#
						inverse(zeroIndex, row) = 0.0#
					Next zeroIndex
				End If
			Next row
		Else
			'Diagonal matrix.
			For diag = 1 To size
				' With diagonalOnly nonzero, only the diagonal is read and inverted. Off-diagonal
				' cells keep the values CopySubmatrix copied.
				pivot = inverse(diag, diag)
				If source(diag, diag) < Tolerances.MinimumWeight Then
					reference = Tolerances.MinimumWeight
				Else
					reference = Tolerances.MinimumWeight * source(diag, diag)
				End If

				If Abs(pivot) > reference Then
					determinant = determinant * pivot
					inverse(diag, diag) = 1.0# / inverse(diag, diag)
				Else
					smallPivots = smallPivots + 1
					inverse(diag, diag) = 0.0#
				End If
			Next diag
		End If
	End Sub

	'Purpose: Sort the values of each row (rows 1 to count) from lowest to highest.
	Public Sub SortRowsAscending(ByRef count As Integer, ByRef lengths() As Integer, ByRef matrix(,) As Double)
		Dim maxLength As Integer = lengths(1)
		Dim length As Integer
		Dim values() As Double
		Dim idx, row, col, col2 As Integer

		For idx = 2 To count
			If maxLength < lengths(idx) Then
				maxLength = lengths(idx)
			End If
		Next idx

		' The first lengths(row) values of each row are copied into a 1-based buffer, sorted by
		' RankUtilities.SortValues2 and written back. Columns past that length keep their values,
		' and a length of 0 leaves the row unchanged.
		For row = 1 To count
			length = lengths(row)
			ReDim values(length)
			For col = 1 To length
				values(col) = matrix(row, col)
			Next col
			RankUtilities.SortValues2(length, values)

			For col2 = 1 To length
				matrix(row, col2) = values(col2)
			Next col2
		Next row
	End Sub

	'Purpose: Sort the values of each row (rows 0 to count) from lowest to highest.
	Public Sub SortRowsFromZero(ByRef count As Integer, ByRef lengths() As Integer, ByRef matrix(,) As Double)
		Dim maxLength As Integer = lengths(0)
		Dim length As Integer
		Dim values() As Double
		Dim idx, row, col, col2 As Integer

		For idx = 1 To count
			If maxLength < lengths(idx) Then
				maxLength = lengths(idx)
			End If
		Next idx

		' Works like SortRowsAscending but rows run from 0 to count, so lengths and matrix must
		' both have a row 0.
		For row = 0 To count
			length = lengths(row)
			ReDim values(length)
			For col = 1 To length
				values(col) = matrix(row, col)
			Next col
			RankUtilities.SortValues2(length, values)

			For col2 = 1 To length
				matrix(row, col2) = values(col2)
			Next col2
		Next row
	End Sub

	'Purpose: Add a scaled matrix to another: target = target + scale * source.
	Public Sub AddScaledMatrix(ByRef rows As Integer, ByRef cols As Integer, ByRef scale As Double, ByRef source(,) As Double, ByRef target(,) As Double)
		Dim row, col, row2, col2, row3, col3 As Integer
		' Scales of 1 and -1 skip the multiplication. All three branches give target(i,j) + scale
		' * source(i,j) over rows 1..rows and cols 1..cols, changing target in place.
		If scale = 1.0# Then
			For row = 1 To rows
				For col = 1 To cols
					target(row, col) = target(row, col) + source(row, col)
				Next col
			Next row
		ElseIf scale = -1.0# Then
			For row2 = 1 To rows
				For col2 = 1 To cols
					target(row2, col2) = target(row2, col2) - source(row2, col2)
				Next col2
			Next row2
		Else
			For row3 = 1 To rows
				For col3 = 1 To cols
					target(row3, col3) = target(row3, col3) + scale * source(row3, col3)
				Next col3
			Next row3
		End If
	End Sub

	'Purpose: Find the eigenvalues and eigenvectors of a real symmetric matrix,
	' sorted from largest to smallest eigenvalue.
	Public Sub EigenDecompose(ByRef size As Integer, ByRef packed As Integer, ByRef matrix(,) As Double, ByRef values() As Double, ByRef vectors(,) As Double)
		' work receives the off-diagonal elements from TridiagonalReduce and is consumed by
		' RunQlIteration.
		Dim work(size) As Double
		Dim cellCol As Integer
		Dim cellRow As Integer
		Dim best As Integer
		'Set the max number of iterations.
		Dim maxIterations As Integer = 200
		AppHelpers.Tick()
		Dim largest As Double
		Dim row, col, row2, col2, a, b, k As Integer

		' With packed 0, matrix is read as a packed symmetric matrix through ComputeBlockPosition,
		' from row 1 with one slot per lower-triangle pair; values and vectors must then already
		' be sized by the caller. Any other value copies a full size x size matrix and sizes the
		' outputs here.
		If packed = 0 Then
			For row = 1 To size
				work(row) = 0.0#
				For col = 1 To size
					ComputeBlockPosition(row, col, cellRow, cellCol)
					vectors(row, col) = matrix(cellRow, cellCol)
				Next col
			Next row
		Else
			ReDim vectors(size, size)
			ReDim values(size)
			For row2 = 1 To size
				work(row2) = 0.0#
				For col2 = 1 To size
					vectors(row2, col2) = matrix(row2, col2)
				Next col2
			Next row2
		End If

		'Reduce to tridiagonal form, then apply the QL algorithm.
		TridiagonalReduce(size, values, vectors, work)
		' If an eigenvalue does not settle within 200 iterations, RunQlIteration returns early,
		' and the sort below runs on whatever it left.
		RunQlIteration(size, maxIterations, values, vectors, work)
		AppHelpers.Tick()

		For a = 1 To size - 1
			If a Mod 4 = 0 Then
				AppHelpers.Tick()
			End If

			' A selection sort, largest first. Because of >=, the last of several equal values
			' wins, and each swap of values moves the matching eigenvector column with it. For
			' example, values (1, 3, 2) become (3, 1, 2) after a = 1 and (3, 2, 1) after a = 2.
			best = a
			largest = values(a)
			For b = a + 1 To size
				If values(b) >= largest Then
					best = b
					largest = values(b)
				End If
			Next b

			If best <> a Then
				values(best) = values(a)
				values(a) = largest
				For k = 1 To size
					MathHelper.Swap(vectors(k, a), vectors(k, best))
				Next k
			End If
		Next a
	End Sub

	'Purpose: Find the eigenvalues and eigenvectors of a symmetric tridiagonal
	' matrix by the QL method.
	'Inputs:
	' diag()--The diagonal elements; returns the eigenvalues.
	' vectors()--The transformation matrix; returns the eigenvectors.
	' offDiag()--The off-diagonal elements; destroyed.
	Public Sub RunQlIteration(ByRef size As Integer, ByRef maxIterations As Integer, ByRef diag() As Double, ByRef vectors(,) As Double, ByRef offDiag() As Double)
		' A matrix of size 1 is already diagonal, so nothing is done.
		If size > 1 Then
			Dim b, c, dd, f, g, sgn As Double
			Dim a, nextIndex, iteration, k, l, more, found, m As Integer
			Dim p, r, s As Double

			' offDiag arrives with the coupling of rows a-1 and a stored in offDiag(a). Shifting
			' down moves it to offDiag(a-1), so that offDiag(m) couples diag(m) and diag(m+1).
			For a = 2 To size
				offDiag(a - 1) = offDiag(a)
			Next a
			offDiag(size) = 0.0#

			For l = 1 To size
				If l Mod 4 = 0 Then
					AppHelpers.Tick()
				End If

				iteration = 0
				Do
					found = -1
					' Looks for the first m from l where offDiag(m) is negligible, meaning that
					' adding it to |diag(m)| + |diag(m+1)| does not change the sum in floating
					' point. If none is found, m becomes size, the end of the matrix.
					For m = l To size - 1
						dd = Abs(diag(m)) + Abs(diag(m + 1))
						If Abs(offDiag(m)) + dd = dd Then
							found = 0
							Exit For
						End If
					Next m
					If found <> 0 Then
						m = size
					End If

					' When m = l, diag(l) has converged and the loop moves on to the next l.
					' Otherwise one shifted QL step is applied to the block l..m.
					If m <> l Then
						' Reaching maxIterations leaves the whole routine, not just this
						' eigenvalue, so later diagonal entries stay unconverged.
						If iteration = maxIterations Then Exit Sub
						iteration = iteration + 1
						' The shift comes from the leading 2 x 2 block. A Sign(g) of 0 is replaced
						' by 1; since |r| > |g|, the denominator g + |r| * sgn always has size at
						' least 1.
						g = (diag(l + 1) - diag(l)) / (2 * offDiag(l))
						r = Sqrt(g * g + 1.0#)
						sgn = Sign(g)
						If sgn = 0.0# Then
							sgn = 1.0#
						End If
						g = diag(m) - diag(l) + offDiag(l) / (g + Abs(r) * sgn)
						s = 1.0#
						c = 1.0#
						p = 0.0#
						For a = m - 1 To l Step -1
							nextIndex = a + 1
							f = s * offDiag(a)
							b = c * offDiag(a)
							' Each plane rotation is built from whichever of f and g has the
							' larger magnitude. This keeps the ratio c or s at most 1 in size, so
							' Sqrt(x*x + 1) stays between 1 and the square root of 2.
							If Abs(f) >= Abs(g) Then
								c = g / f
								r = Sqrt(c * c + 1.0#)
								offDiag(nextIndex) = f * r
								s = 1.0# / r
								c = c * s
							Else
								s = f / g
								r = Sqrt(s * s + 1.0#)
								offDiag(nextIndex) = g * r
								c = 1.0# / r
								s = s * c
							End If
							g = diag(nextIndex) - p
							r = (diag(a) - g) * s + 2.0# * c * b
							p = s * r
							diag(nextIndex) = g + p
							g = c * r - b
							' The same rotation is applied to columns a and a + 1 of vectors,
							' which accumulates the eigenvectors.
							For k = 1 To size
								f = vectors(k, nextIndex)
								vectors(k, nextIndex) = s * vectors(k, a) + c * f
								vectors(k, a) = c * vectors(k, a) - s * f
							Next k
						Next a
						' offDiag(m) is set to 0, and more = -1 repeats the search for this l
						' until it converges.
						diag(l) = diag(l) - p
						offDiag(l) = g
						offDiag(m) = 0.0#
						more = -1
					Else
						more = 0
					End If
				Loop While more <> 0
			Next l
		End If
	End Sub

	'Purpose: Reduce a real symmetric matrix to tridiagonal form by Householder
	' transformations and accumulate the orthogonal transformation.
	'Inputs:
	' matrix()--Real symmetric matrix; replaced by the transformation matrix.
	'Outputs:
	' diag()--The diagonal elements.
	' offDiag()--The off-diagonal elements.
	Public Sub TridiagonalReduce(ByRef size As Integer, ByRef diag() As Double, ByRef matrix(,) As Double, ByRef offDiag() As Double)
		Dim f, g, sgn, h, hh As Double
		Dim row, col, k, l As Integer
		Dim scale As Double

		' Householder steps run from the last row upward, and each uses only the lower triangle of
		' matrix, up to column row - 1. diag(row) holds h for now; the second loop uses it to tell
		' whether that row had a transformation.
		If size > 1 Then
			For row = size To 2 Step -1
				If row Mod 4 = 0 Then
					AppHelpers.Tick()
				End If

				l = row - 1
				h = 0.0#
				scale = 0.0#
				' For row 2 (l = 1) there is nothing to reduce, so the subdiagonal element is
				' taken as it is and h stays 0.
				If l > 1 Then
					For k = 1 To l
						scale = scale + Abs(matrix(row, k))
					Next k

					' A row whose magnitudes sum to less than MinimumWeight is skipped the same
					' way. Dividing by the sum of magnitudes keeps the squares in h from
					' overflowing or underflowing.
					If Abs(scale) < Tolerances.MinimumWeight Then
						offDiag(row) = matrix(row, l)
					Else
						For k = 1 To l
							matrix(row, k) = matrix(row, k) / scale
							h = h + matrix(row, k) * matrix(row, k)
						Next k

						f = matrix(row, l)
						sgn = Sign(f)
						If sgn = 0.0# Then
							sgn = 1.0#
						End If
						' g takes the sign opposite to f, so f - g adds magnitudes instead of
						' cancelling. For example, scaled entries (0.5, 0.5) give h = 0.5, f =
						' 0.5, g ≈ -0.7071, new h ≈ 0.8536 and matrix(row, l) ≈ 1.2071.
						g = -Sqrt(h) * sgn

						offDiag(row) = scale * g
						h = h - f * g
						matrix(row, l) = f - g

						f = 0.0#
						If h <> 0.0# Then
							For col = 1 To l
								' u / h is stored in the upper triangle at (col, row), where the
								' accumulation pass finds it. offDiag(1..l) serves as scratch
								' here; since rows run downward, those slots are rewritten when
								' their own rows are processed later.
								matrix(col, row) = matrix(row, col) / h
								g = 0.0#
								For k = 1 To col
									g = g + matrix(col, k) * matrix(row, k)
								Next k

								If l > col Then
									For k = col + 1 To l
										g = g + matrix(k, col) * matrix(row, k)
									Next k
								End If

								offDiag(col) = g / h
								f = f + offDiag(col) * matrix(row, col)
							Next col

							' hh = u'p / 2h. The update below subtracts u q' + q u' from the lower
							' triangle, where q = p - hh u is stored back in offDiag.
							hh = f / (h + h)

							For col = 1 To l
								f = matrix(row, col)
								g = offDiag(col) - hh * f
								offDiag(col) = g

								For k = 1 To col
									matrix(col, k) = matrix(col, k) - f * offDiag(k) - g * matrix(row, k)
								Next k
							Next col
						End If
					End If
				Else
					offDiag(row) = matrix(row, l)
				End If

				diag(row) = h
			Next row
		End If

		' Row 1 had no transformation, so diag(1) is cleared to keep it out of the accumulation.
		' offDiag(1) has no subdiagonal partner and is set to 0.
		diag(1) = 0.0#
		offDiag(1) = 0.0#
		' Builds the orthogonal matrix in place, growing it from the top-left corner one row at a
		' time. A row whose h (held in diag) is nonzero applies its stored Householder vector to
		' the block above and left of it. Then diag(row) takes the final diagonal value, and row
		' and column row are reset to those of the identity.
		For row = 1 To size
			l = row - 1

			'Accumulate the transformation.
			If diag(row) <> 0.0# Then
				For col = 1 To l
					g = 0.0#
					For k = 1 To l
						g = g + matrix(row, k) * matrix(k, col)
					Next k

					For k = 1 To l
						matrix(k, col) = matrix(k, col) - g * matrix(k, row)
					Next k
				Next col
			End If

			diag(row) = matrix(row, row)
			matrix(row, row) = 1.0#
			If l >= 1 Then
				For col = 1 To l
					matrix(row, col) = 0.0#
					matrix(col, row) = 0.0#
				Next col
			End If
		Next row
		AppHelpers.Tick()
	End Sub

End Module
End Namespace
