' Turns table data into printed report sections. ConfigurePrint takes a MatrixTable, which callers
' build directly or through CreatePrintTable from a plain cell array. It fills a MatPrintType and
' a MatPrintExtraType, lays the cells into a grid through PrepareRows, and hands the grid to
' PrintWithExtras; from there PrintMatrix calls MatPrintType.WriteObjectTable. PrintMatrixTable
' prints a Double matrix, full or packed, in page chunks of MaxRows by MaxColumns. The ruler
' helpers measure columns and place tab stops in twips within MaxRulerPosition, while
' ComputeBlockPosition and CopySubmatrix serve the matrix routines.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Reflection

Namespace Charting
Partial Module MatrixPrinter

	''' <summary>
	''' Everything ConfigurePrint needs for one table. After Resize the arrays are used from index
	''' 1, and Blocks holds one MatrixBlock per block. Row labels left as Nothing are filled in by
	''' ConfigurePrint.
	''' </summary>
	Public Structure MatrixTable
		'Number of cells per column
		Public BlockCount As Integer
		'Number of rows in the matrix
		Public RowCount As Integer
		'Number of columns in the matrix
		Public ColumnCount As Integer
		Public CornerLabel As String
		'Column labels
		Public HeaderValues() As Object
		Public BoldColumnLabels2 As Boolean
		Public ColumnHeading2 As String
		'Row labels
		Public RowLabelValues() As Object
		Public ShowLabels As Boolean
		Public RowLabels2() As String
		Public BoldRowLabels2 As Boolean
		'True if a total row or column is to be added.
		Public ShowTotal As Boolean
		Public Blocks() As MatrixBlock
		Public BoldHeaders2 As Boolean
		Public UnderlineHeaders2 As Boolean
		Public DoubleSpace2 As Boolean
		''' <summary>
		''' Any nonzero value makes ConfigurePrint use two heading rows. CreatePrintTable stores
		''' CInt of a Boolean here, which is -1 for True.
		''' </summary>
		Public NumHeaders2 As Integer
		''' <summary>
		''' Copied to printInfo.HideColumnHeaders. CreatePrintTable sets it to 1 when no headers are
		''' given.
		''' </summary>
		Public HideColumnHeaders2 As Integer
		Public IgnoreColumnWidths As Integer
		''' <summary>
		''' Consulted only when NumHeaders2 is 0: a value of 0 or 1 gives one heading row, and any
		''' other value gives two.
		''' </summary>
		Public HeaderStyle As Integer
		Public ColumnJustify As Integer
		Public WidthMode As ColumnWidthMode
		Public CustomWidthsText As String
		'Section title
		Public SectionTitle2 As String
		'String added to the section title in the table of contents
		Public SectionTreeTitleAdd2 As String
		''' <summary>
		''' CornerTexts and Footers are read from index 1 only up to these counts (at most 5 and 4),
		''' so each array needs at least that many entries.
		''' </summary>
		Public CornerTextCount As Integer
		Public CornerTexts() As String
		Public FooterCount As Integer
		Public Footers() As String

		''' <summary>
		''' Sets the counts and allocates fresh 1-based arrays for labels, headers and each block's
		''' cells and totals, replacing any previous contents. Resize(0, 0, 0) leaves only an empty
		''' Blocks(0).
		''' </summary>
		Public Sub Resize(ByVal numBlocks As Integer, ByVal numRows As Integer, ByVal numColumns As Integer)
			BlockCount = numBlocks
			RowCount = numRows
			ColumnCount = numColumns
			ReDim RowLabelValues(RowCount)
			ReDim HeaderValues(ColumnCount)
			ReDim Blocks(BlockCount)

			Dim blockIndex As Integer
			For blockIndex = 1 To BlockCount
				ReDim Blocks(blockIndex).Cells(RowCount, ColumnCount)
				ReDim Blocks(blockIndex).RowTotals(RowCount)
				ReDim Blocks(blockIndex).ColumnTotals(ColumnCount)
			Next blockIndex
		End Sub
	End Structure

	''' <summary>
	''' Maps (row, col) of a symmetric matrix to one packed lower-triangle index, so (r, c) and (c,
	''' r) share a slot. For example, row 3, col 2 gives (9 - 3) \ 2 + 2 = 5. Every index goes to
	''' block 1: index 31999 gives block 1, position 32000.
	''' </summary>
	Public Sub ComputeBlockPosition(ByRef row As Integer, ByRef col As Integer, ByRef block As Integer, ByRef position As Integer)
		' Any exception in the index arithmetic becomes error 32002, with Tolerances.ErrorText set
		' from a resource string first.
		Try
			Dim index As Integer

			If row >= col Then
				index = (row * row - row) \ 2 + col
			Else
				index = (col * col - col) \ 2 + row
			End If

			' One block holds every entry, so the size taken from (n, n) covers every cell.
			block = 1
			position = index + 1

		Catch ex As Exception

			Tolerances.ErrorText = ResourceStrings.GetString(505304)
			Err.Raise(32002)

		End Try
	End Sub

	'Copies a block of a matrix, optionally zeroing values below the tolerance.
	Public Sub CopySubmatrix(ByRef firstRow As Integer, ByRef lastRow As Integer, ByRef firstCol As Integer, ByRef lastCol As Integer, ByRef source As Double(,), ByRef target As Double(,), ByRef cleanSmall As Integer)
		Dim row As Integer
		Dim col As Integer
		Dim row2 As Integer
		Dim col2 As Integer

		' Copies only rows firstRow..lastRow and columns firstCol..lastCol, so target must already
		' be at least that large. It ticks every 500 rows.
		If cleanSmall = 0 Then
			For row = firstRow To lastRow
				If row Mod 500 = 0 Then
					AppHelpers.Tick()
				End If

				For col = firstCol To lastCol
					target(row, col) = source(row, col)
				Next col
			Next row
		Else

			For row2 = firstRow To lastRow
				If row2 Mod 500 = 0 Then
					AppHelpers.Tick()
				End If

				For col2 = firstCol To lastCol
					' Small values are zeroed in source itself before being copied, so with
					' cleanSmall nonzero both arrays lose them.
					If Abs(source(row2, col2)) < Tolerances.MinimumWeight Then
						source(row2, col2) = 0.0#
					End If
					target(row2, col2) = source(row2, col2)
				Next col2
			Next row2
		End If
	End Sub

	'Purpose: This subroutine prints a matrix.
	Public Sub PrintMatrixTable(ByRef valueType As Integer, ByRef printInfo As MatPrintType, ByRef matrix As Double(,), ByRef rowLabels As String(), ByRef headers1 As String(), ByRef headers2 As String(), ByRef he As PlotData.HeType)
		Dim colIndex As Integer
		Dim col As Integer
		Dim lastCol As Integer
		Dim lastRow As Integer
		Dim firstCol As Integer
		Dim firstRow As Integer
		Dim kind As ReportPrinter.SegmentKind
		Dim cellCol, cellRow, row As Integer
		Dim ruler As PlotData.RulerType
		Dim value As Object
		Dim absValue As Object
		Dim text As String = ""

		ReDim ruler.TB(13)
		ReDim ruler.Style(13)
		ruler.NumItems = 2
		ruler.TB(1) = 3300 : ruler.Style(1) = 2
		ruler.TB(2) = 5555 : ruler.Style(2) = 1

		' The output is split into chunks of MaxRows rows by MaxColumns columns, and each chunk is
		' printed as its own section with title, headings, rows and footers. For example, NumRows
		' 25 with MaxRows 10 gives row chunks 1-10, 11-20 and 21-25. NumColumns 30 with MaxColumns
		' 12 gives column chunks 1-12, 13-24 and 25-30, so nine sections are printed.
		he.FirstSectionTitle = 1

		For firstRow = 1 To printInfo.NumRows Step printInfo.MaxRows
			If firstRow Mod 10 = 0 Then
				AppHelpers.Tick()
			End If
			lastRow = firstRow + printInfo.MaxRows - 1
			If lastRow > printInfo.NumRows Then
				lastRow = printInfo.NumRows
			End If

			For firstCol = 1 To printInfo.NumColumns Step printInfo.MaxColumns
				lastCol = firstCol + printInfo.MaxColumns - 1
				If lastCol > printInfo.NumColumns Then
					lastCol = printInfo.NumColumns
				End If

				he.TitleRuler = printInfo.LabelRuler
				he.PageTitle = printInfo.Page
				' Each chunk starts a new report on he, with the label ruler as its title ruler.
				ReportPrinter.PrintReport(he)
				ReportPrinter.ApplyTabsToSelection(printInfo.LabelRuler, he)

				ReportPrinter.SetPosition(he, 1, 1)
				ReportPrinter.Commit(he)

				'Title.
				ReportPrinter.WriteTitledLine(printInfo.SectionTitle, printInfo.SectionTreeTitleAdd, 0, he)

				' A nonzero SkipBlankLineAfterTitle drops the extra Commit after the title.
				If printInfo.SkipBlankLineAfterTitle = 0 Then ReportPrinter.Commit(he)
				ReportPrinter.SetPosition(he, 0, 0)

				ReportPrinter.ApplyTabsToSelection(printInfo.LabelRuler, he)
				'Corner label and header labels.

				If printInfo.NumHeaders = 1 Then
					he.Underline = printInfo.UnderlineHeaders
					he.Bold = printInfo.BoldHeaders
					ReportPrinter.AppendSegment(1, text, printInfo.CornerText1, 0, he)
					If printInfo.FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, printInfo.FixedColumnLabel1, 0, he)

					' Both in the headings and in the data rows, the last column of the chunk gets
					' SegmentKind.Heading and the others get Plain.
					For col = firstCol To lastCol
						If col = lastCol Then
							kind = ReportPrinter.SegmentKind.Heading
						Else
							kind = ReportPrinter.SegmentKind.Plain
						End If
						ReportPrinter.AppendSegment(kind, text, headers1(col), 0, he)
					Next col

					he.Underline = 0
					he.Bold = 0

				ElseIf printInfo.NumHeaders = 2 Then
					he.Underline = 0
					he.Bold = printInfo.BoldHeaders
					ReportPrinter.AppendSegment(1, text, printInfo.CornerText1, 0, he)
					If printInfo.FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, printInfo.FixedColumnLabel1, 0, he)

					For col = firstCol To lastCol
						If col = lastCol Then
							kind = ReportPrinter.SegmentKind.Heading
						Else
							kind = ReportPrinter.SegmentKind.Plain
						End If
						ReportPrinter.AppendSegment(kind, text, headers1(col), 0, he)
					Next col

					' In the two-row form only the second heading row is underlined, while bold
					' applies to both.
					he.Underline = printInfo.UnderlineHeaders
					ReportPrinter.AppendSegment(1, text, printInfo.CornerText2, 0, he)
					If printInfo.FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, printInfo.FixedColumnLabel2, 0, he)

					For col = firstCol To lastCol
						If col = lastCol Then
							kind = ReportPrinter.SegmentKind.Heading
						Else
							kind = ReportPrinter.SegmentKind.Plain
						End If
						ReportPrinter.AppendSegment(kind, text, headers2(col), 0, he)
					Next col

					he.Underline = 0
					he.Bold = 0
				End If

				ReportPrinter.ApplyTabsToSelection(printInfo.DataRuler, he)

				For row = firstRow To lastRow
					If row Mod 10 = 0 Then
						AppHelpers.Tick()
					End If
					' The row label is written in every column chunk, so each printed section
					' carries its own labels.
					colIndex = 0
					'Title is on each page and each line.
					ReportPrinter.AppendSegment(1, text, rowLabels(row), 0, he)
					If printInfo.FixedColumn <> 0 Then
						' MatFormat 0 reads matrix as packed storage. ComputeBlockPosition returns
						' block 1 and a position, so values come from matrix(1, position), and (r,
						' c) and (c, r) read the same cell. Any other MatFormat reads matrix(row,
						' col) directly.
						If printInfo.MatFormat = 0 Then
							ComputeBlockPosition(row, 1, cellRow, cellCol)
						Else
							cellRow = row
							cellCol = 1
						End If
						value = matrix(cellRow, cellCol)
						' The value -1.7E+308 is replaced by DBNull.Value, so that cell reaches
						' FormatNumber and AppendSegment without a number.
						If value = -1.7E+308 Then value = DBNull.Value
						If printInfo.FixedColumnFormat > "" Then
							ReportPrinter.AppendSegment(1, text, FormatHelpers.FormatNumber(value, printInfo.FixedColumnFormat), printInfo.Dbl, he)
						Else
							ReportPrinter.AppendSegment(ReportPrinter.SegmentKind.Plain, text, value, printInfo.Dbl, he)
						End If
					End If

					' Data columns are shifted right by FixedColumn, so with a fixed column, chunk
					' column 1 reads matrix column 2. colIndex counts from 1 within the chunk and
					' selects the ColFormat entry.
					For col = firstCol To lastCol
						colIndex = colIndex + 1
						If printInfo.MatFormat = 0 Then
							ComputeBlockPosition(row, col + printInfo.FixedColumn, cellRow, cellCol)
						Else
							cellRow = row
							cellCol = col + printInfo.FixedColumn
						End If
						If col = lastCol Then
							kind = ReportPrinter.SegmentKind.Heading
						Else
							kind = ReportPrinter.SegmentKind.Plain
						End If
						value = matrix(cellRow, cellCol)
						If value = -1.7E+308 Then value = DBNull.Value
						Select Case valueType
							'0 denotes text and 1 denotes number.
							Case 0
								If printInfo.ColFormat(colIndex) > "" Then
									ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(value, printInfo.ColFormat(colIndex)), printInfo.Dbl, he)
								Else
									ReportPrinter.AppendSegment(kind, text, value, printInfo.Dbl, he)
								End If
							Case 1
								' For valueType 1, values at or above 0 and the missing marker
								' print normally. A negative value gets a suffix from a resource
								' string. When a column format is set, the value is first passed
								' through a public static Math method whose name comes from
								' another resource string.
								If matrix(cellRow, cellCol) = -1.7E+308 Or matrix(cellRow, cellCol) >= 0.0# Then
									If printInfo.ColFormat(colIndex) > "" Then
										ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(value, printInfo.ColFormat(colIndex)), printInfo.Dbl, he)
									Else
										ReportPrinter.AppendSegment(kind, text, value, printInfo.Dbl, he)
									End If
								Else
									If printInfo.ColFormat(colIndex) > "" Then
										absValue = GetType(Math).InvokeMember(ResourceStrings.GetString(166521), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {value})
										ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(absValue, printInfo.ColFormat(colIndex)) & ResourceStrings.GetString(181313), printInfo.Dbl, he)
									Else
										ReportPrinter.AppendSegment(kind, text, value & ResourceStrings.GetString(181313), printInfo.Dbl, he)
									End If
								End If
						End Select
					Next col
				Next row

				' Up to four footers follow each chunk; empty or Nothing footers are skipped.
				If printInfo.Footer1 > "" Then
					ReportPrinter.WriteCell(printInfo.Footer1, 0, he)
				End If
				If printInfo.Footer2 > "" Then
					ReportPrinter.WriteCell(printInfo.Footer2, 0, he)
				End If
				If printInfo.Footer3 > "" Then
					ReportPrinter.WriteCell(printInfo.Footer3, 0, he)
				End If
				If printInfo.Footer4 > "" Then
					ReportPrinter.WriteCell(printInfo.Footer4, 0, he)
				End If

			Next firstCol
		Next firstRow
	End Sub

	'Purpose: Estimates column widths for a table of values.
	'Inputs:
	' data()--Two dimension array holding the data.
	' labels()--Labels inserted as an extra column when labelCount > 0.
	Public Sub MeasureColumnWidths(ByRef widths As Single(), ByRef data As Object(,), ByRef labelCount As Integer, ByRef labels As String(), ByRef title0 As String, ByRef title1 As String, Optional ByVal boldRowLabels As Boolean = True, Optional ByVal boldHeaders As Boolean = True, Optional ByVal boldCorner As Boolean = True, Optional ByVal skipHeaders As Boolean = False)
		Dim width As Single
		Dim regularFont As System.Drawing.Font
		Dim graphicsOut As System.Drawing.Graphics
		Dim boldFont As System.Drawing.Font
		Dim numCols As Integer
		' The upper bounds give the last row and column index. The grid is 0-based, with rows 0
		' and 1 as headings and column 0 as labels.
		Dim numRows As Integer = data.GetUpperBound(0)
		numCols = data.GetUpperBound(1)
		Dim holdData(numRows, numCols) As Object

		' Text is measured with the editor's Graphics in the default font, either bold or regular.
		' The Graphics object and both fonts are disposed at the end.
		graphicsOut = ReportSettings.EditorHost.CreateGraphics
		boldFont = New System.Drawing.Font(Tolerances.DefaultFont.Font.FontName, CSng(Tolerances.DefaultFont.Font.Size), System.Drawing.FontStyle.Bold)
		regularFont = New System.Drawing.Font(Tolerances.DefaultFont.Font.FontName, CSng(Tolerances.DefaultFont.Font.Size), System.Drawing.FontStyle.Regular)

		Dim colTest, rowTest, labelIndex, rowCopy, colCopy, rowCopy2, colMeasure, rowMeasure As Integer

		' A label column is inserted at index 1. Data columns 1 and up move one place right,
		' column 0 stays, label i goes to row i + 1 (the first data row is 2), and the two titles
		' go to rows 0 and 1. For example, data columns 0 to 3 become holdData columns 0 to 4.
		If labelCount > 0 Then
			'Insert the label column.
			numCols = numCols + 1
			ReDim holdData(numRows, numCols)
			For colTest = numCols - 1 To 1 Step -1
				For rowTest = 0 To numRows
					holdData(rowTest, colTest + 1) = data(rowTest, colTest)
				Next rowTest
			Next colTest
			For rowCopy = 0 To numRows
				holdData(rowCopy, 0) = data(rowCopy, 0)
			Next rowCopy
			For labelIndex = 1 To labelCount
				holdData(labelIndex + 1, 1) = labels(labelIndex)
			Next labelIndex
			holdData(0, 1) = title0
			holdData(1, 1) = title1

		Else
			For colCopy = 0 To numCols
				For rowCopy2 = 0 To numRows
					holdData(rowCopy2, colCopy) = data(rowCopy2, colCopy)
				Next rowCopy2
			Next colCopy
		End If

		' widths gets one entry per holdData column. Each entry is the widest MeasureString result
		' in pixels, converted to twips and rounded once its column has been measured.
		ReDim widths(numCols)
		For colMeasure = 0 To numCols
			For rowMeasure = 0 To numRows
				' Nothing cells are skipped, so a column with no text keeps width 0.
				If holdData(rowMeasure, colMeasure) IsNot Nothing Then
					width = 0
					' Rows 0 and 1 of column 0 use the corner boldness. Rows 0 and 1 elsewhere are
					' headings, column 0 below them holds row labels, and everything else is data
					' in the regular font. skipHeaders leaves heading widths at 0, so headings do
					' not widen a column.
					If (rowMeasure = 0 Or rowMeasure = 1) And colMeasure = 0 Then
						If Not skipHeaders Then
							If boldCorner Then
								width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), boldFont).Width
							Else
								width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), regularFont).Width
							End If
						End If
					ElseIf rowMeasure = 0 Or rowMeasure = 1 Then
						If Not skipHeaders Then
							'Headings.
							If boldHeaders Then
								width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), boldFont).Width
							Else
								width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), regularFont).Width
							End If
						End If
					ElseIf colMeasure = 0 Then
						'Row labels.
						If boldRowLabels Then
							width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), boldFont).Width
						Else
							width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), regularFont).Width
						End If
					Else
						'Data items.
						width = graphicsOut.MeasureString(CStr(holdData(rowMeasure, colMeasure)), regularFont).Width
					End If
					If width > widths(colMeasure) Then widths(colMeasure) = width
				End If
			Next rowMeasure
			'Make the column width a multiple of the space width.
			widths(colMeasure) = CSng(AppHelpers.RoundToSpaceWidth(AppHelpers.ToTwips(CInt(widths(colMeasure)))))
		Next colMeasure
		graphicsOut.Dispose()
		boldFont.Dispose()
		regularFont.Dispose()
		ReDim holdData(0, 0)
	End Sub

	'Purpose:  Advance the ruler by one item, left hand side.
	Public Sub AdvanceRuler(ByRef index As Integer, ByRef widthIndex As Integer, ByRef nextWidthIndex As Integer, ByRef position As Single, ByRef lastStyle As Single, ByRef widths As Single(), ByRef ruler As PlotData.RulerType)
		' Places tab stop index after the previous one, based on this item's style and lastStyle.
		' A left or right item adds the width at widthIndex after a justified item, and nothing
		' after a centered one. A centered item adds the current and next widths after a justified
		' item, or just the next width after a centered one. A 250-twip gap is then added, and
		' position, lastStyle, index and widthIndex advance for the next call. For example,
		' position 1000, width 800, both justified: TB = 2050.
		Select Case ruler.Style(index)
			Case 0, 1 'Left or right justify.
				Select Case lastStyle
					Case 0, 1
						ruler.TB(index) = position + widths(widthIndex)
						widthIndex = nextWidthIndex
					Case 2
						'In the upper row the items were centered
						ruler.TB(index) = position
						widthIndex = nextWidthIndex
				End Select
			Case 2 'Centered.
				Select Case lastStyle
					Case 0, 1
						ruler.TB(index) = position + widths(widthIndex) + widths(nextWidthIndex)
						widthIndex = nextWidthIndex
					Case 2
						ruler.TB(index) = position + widths(nextWidthIndex)
						widthIndex = nextWidthIndex
				End Select
		End Select

		ruler.TB(index) = ruler.TB(index) + 250
		position = ruler.TB(index)
		lastStyle = ruler.Style(index)
		index = index + 1
	End Sub

	'Purpose:  Advance the ruler by one item, right hand side.
	Public Sub AdvanceRulerValue(ByRef index As Integer, ByRef widthIndex As Integer, ByRef unused1 As Single, ByRef unused2 As Single, ByVal position As Single, ByVal lastStyle As Single, ByRef widths() As Single, ByRef ruler As PlotData.RulerType)
		' Places the tab like AdvanceRuler, with three differences. position and lastStyle are
		' ByVal, so the caller's copies do not advance. widthIndex stays where it is. widthIndex +
		' 1 stands in for the next width. Only index moves on.
		Dim gap As Single = 250

		Select Case ruler.Style(index)
			Case 0, 1
				Select Case lastStyle
					Case 0, 1
						ruler.TB(index) = position + widths(widthIndex)
					Case 2
						ruler.TB(index) = position
				End Select
			Case 2
				Select Case lastStyle
					Case 0, 1
						ruler.TB(index) = position + widths(widthIndex) + widths(widthIndex + 1)
					Case 2
						ruler.TB(index) = position + widths(widthIndex + 1)
				End Select
		End Select

		ruler.TB(index) = ruler.TB(index) + gap
		position = ruler.TB(index)
		lastStyle = ruler.Style(index)
		index = index + 1
	End Sub

	'Purpose:  Put the label ruler at the midpoint of the used columns.
	Public Sub SetMidpointRuler(ByVal firstCol As Integer, ByVal lastCol As Integer, ByVal widths As Single(), ByRef hasLabels As Integer, ByRef source As PlotData.RulerType, ByRef target As PlotData.RulerType, ByRef printInfo As MatPrintType)
		target.NumItems = 2
		ReDim target.TB(2)
		ReDim target.Style(2)

		Dim rightEdge As Single
		Dim startItem, startWidth, endItem, endWidth As Integer
		' With row labels, item 0 and width 0 belong to the label column, so the used columns
		' start at item 1 and width firstCol + 1. Without labels, item 0 is the first used column.
		If hasLabels > 0 Then
			startItem = 1
			endItem = startItem + lastCol - firstCol
			startWidth = firstCol + 1
			endWidth = lastCol + 1
		Else
			startItem = 0
			endItem = startItem + lastCol - firstCol
			startWidth = firstCol
			endWidth = lastCol
		End If

		Dim leftEdge As Single
		' For a justified item the tab is taken as its left edge, and for a centered one the tab
		' minus the column width. On the right, the edge is the tab plus the width for a justified
		' item, and the tab itself for a centered one.
		Select Case source.Style(startItem)
			Case 0, 1 'Left or right justified
				leftEdge = source.TB(startItem)
			Case 2 'Centered.
				leftEdge = source.TB(startItem) - widths(startWidth)
		End Select

		Select Case source.Style(endItem)
			Case 0, 1 'Left or right justified
				rightEdge = source.TB(endItem) + widths(endWidth)
			Case 2 'Centered.
				rightEdge = source.TB(endItem)
		End Select

		' Style 3 goes at the midpoint; for example, edges 1000 and 5000 give a tab at 3000. TB(1)
		' and TB(2) stay 0.
		target.TB(0) = (leftEdge + rightEdge) / 2
		target.Style(0) = 3
	End Sub

	'Purpose: Merge the row label information with the column header information.
	Public Sub LayoutRuler(ByRef firstCol As Integer, ByRef lastCol As Integer, ByRef widths As Single(), ByRef ruler As PlotData.RulerType, ByRef result As PlotData.RulerType, ByRef printInfo As MatPrintType, ByRef data As Object(,), ByRef fixedColumn As Integer, ByRef labels As String())
		Dim widthIndex, offset As Integer
		' limit comes from MaxRulerPosition and is reduced when item NumItems - 2 (or item 0) is
		' centered.
		Dim maxItem As Integer = System.Math.Max(0, ruler.NumItems - 2)
		Dim position As Single
		Dim lastStyle, lastItem As Integer
		Dim limit As Single = MaxRulerPosition(ruler.Style(maxItem) = 2)

		'Number of widths needed by the label column, the fixed column and the total column.
		Dim numWidths As Integer = 0
		' One width each for the labels, the fixed column and the total column, then one for each
		' used column.
		numWidths = numWidths + 1
		If fixedColumn > 0 Then numWidths = numWidths + 1
		If printInfo.SkipTotal = 0 Then numWidths = numWidths + 1
		'Widths needed by the output columns.
		numWidths = numWidths + (lastCol - firstCol + 1)
		lastItem = numWidths - 2
		' The ruler arrays reach index 13, so at most 14 items are laid out, and lastCol is cut
		' back to match. For example, 20 columns from firstCol 1 with fixed and total columns give
		' numWidths 23, which becomes 15, and lastCol becomes 12.
		If lastItem > 13 Then
			lastItem = 13
			numWidths = lastItem + 2
			lastCol = firstCol + numWidths - 1
			lastCol = lastCol - 1
			If fixedColumn > 0 Then lastCol = lastCol - 1
			If printInfo.SkipTotal = 0 Then lastCol = lastCol - 1
		End If

		Dim gap As Single
		Dim item As Integer
		Dim newWidths(numWidths) As Single
		item = 0
		widthIndex = 0
		lastStyle = 1
		position = 0
		gap = 250

		widthIndex = widthIndex + 1
		newWidths(widthIndex) = widths(0)

		' widths holds the label column, then the optional fixed column, the data columns in
		' order, and the total column last. The fixed column's width is padded by half a gap, and
		' ruler item 0 is forced to style 1.
		If fixedColumn > 0 Then
			widthIndex = widthIndex + 1
			newWidths(widthIndex) = widths(1) + gap / 2
			offset = 2
			ruler.Style(0) = 1
		Else
			offset = 1
		End If

		Dim col As Integer
		For col = firstCol To lastCol
			widthIndex = widthIndex + 1
			newWidths(widthIndex) = widths(col + offset - 1)
		Next col

		If printInfo.SkipTotal = 0 Then
			widthIndex = widthIndex + 1
			' The total column's width is always the last entry of widths, whatever lastCol is.
			newWidths(widthIndex) = widths(widths.GetUpperBound(0))
		End If

RestartLayout:
		item = 0
		widthIndex = 0
		position = 0
		lastStyle = 1
		' Uses the same placement rules as AdvanceRuler with a 250-twip gap; a centered item after
		' a justified one uses two widths. For example, position 1450 with widths 800 and 900
		' gives TB = 1450 + 800 + 250 + 900 = 3400.
		Do While item <= lastItem
			widthIndex = widthIndex + 1
			Select Case lastStyle
				Case 0, 1
					Select Case ruler.Style(item)
						Case 0, 1 'Left or right justified
							ruler.TB(item) = position + newWidths(widthIndex) + gap
						Case 2 'Centered.
							ruler.TB(item) = position + newWidths(widthIndex) + gap
							widthIndex = widthIndex + 1
							ruler.TB(item) = ruler.TB(item) + newWidths(widthIndex)
					End Select
				Case 2
					Select Case ruler.Style(item)
						Case 0, 1 'Left or right justified
							ruler.TB(item) = position + gap
						Case 2 'Centered.
							ruler.TB(item) = position + newWidths(widthIndex) + gap
					End Select
			End Select

			If item = lastItem Then
				' The last item gets one more gap when a total column is shown.
				If printInfo.SkipTotal = 0 Then ruler.TB(item) = ruler.TB(item) + gap
			End If
			position = ruler.TB(item)
			lastStyle = ruler.Style(item)
			' Past the page limit with more than one column, the last data column is dropped, its
			' slot is taken by the total width if there is one, and layout starts over. lastCol is
			' ByRef, so the caller learns how many columns fit. A single column is kept even when
			' it is too wide.
			If position > limit Then
				If lastCol <> firstCol Then
					If printInfo.SkipTotal = 0 Then newWidths(numWidths - 1) = newWidths(numWidths)
					ReDim Preserve newWidths(numWidths)
					'Drop the last column and start over.
					numWidths = numWidths - 1
					lastCol = lastCol - 1
					lastItem = lastItem - 1
					GoTo RestartLayout
				End If
			End If
			item = item + 1
		Loop

		' result receives a clone, but ruler itself has also been changed in place.
		result = CType(ruler.Clone(), PlotData.RulerType)
	End Sub

	'Purpose:  Break a string at spaces so that no piece is longer than maxLength.
	Private Function WrapText(ByVal text As String, ByVal maxLength As Integer) As String
		' Returns text unchanged when it fits. Otherwise it searches back from each limit for the
		' character given by one resource string and replaces it with another. Each pass, with or
		' without a replacement, moves the limit maxLength further on. Position 0 is never checked.
		If text.Length <= maxLength Then
			Return text
		End If

		Dim pos As Long
		Dim limit As Long
		Dim ch As String
		Dim wrapped As String = text
		limit = maxLength

		' While Length > limit, Chars(limit) is in range, so each pass can search from limit back
		' to 1. For example, with maxLength 10, a 25-character text whose length stays 25 gets
		' passes at limits 10 and 20 and stops at 30.
		Do While wrapped.Length > limit
			For pos = limit To 1 Step -1
				ch = CStr(wrapped.Chars(CInt(pos)))
				If ch = ResourceStrings.GetString(50052) Then
					wrapped = wrapped.Remove(CInt(pos), 1)
					wrapped = wrapped.Insert(CInt(pos), ResourceStrings.GetString(175687))
					Exit For
				End If
			Next pos
			limit = limit + maxLength
		Loop
		Return wrapped
	End Function

	'Purpose: Transfer a matrix table to the print structures and print it.
	Public Sub ConfigurePrint(ByVal table As MatrixTable, ByRef he As PlotData.HeType)
		Dim extra As MatPrintExtraType
		Dim printInfo As MatPrintType
		Dim widthTexts() As String
		Dim cells(0, 0) As Object
		InitPrinter(printInfo)
		' BlockCount is raised to at least 1 by MaxInt, so RowsPerCell is at least 1 and
		' PrepareRows always sizes the grid. Double spacing adds one blank line per row group.
		table.BlockCount = MathHelper.MaxInt(1, table.BlockCount)
		printInfo.RowsPerCell = table.BlockCount
		If table.DoubleSpace2 Then
			printInfo.RowsPerCell = printInfo.RowsPerCell + 1
		End If
		printInfo.DoubleSpace = Abs(CInt(table.DoubleSpace2))
		If table.ShowTotal Then
			printInfo.SkipTotal = 0
		Else
			printInfo.SkipTotal = 1
		End If
		printInfo.HideColumnHeaders = table.HideColumnHeaders2
		' A nonzero NumHeaders2 forces two heading rows. Otherwise HeaderStyle 0 or 1 gives one
		' heading row and any other value gives two.
		If table.NumHeaders2 = 0 Then
			Select Case table.HeaderStyle
				Case 0, 1
					printInfo.NumHeaders = 1
				Case Else
					printInfo.NumHeaders = 2
			End Select
		Else
			printInfo.NumHeaders = 2
		End If

		Dim row, shiftRow, shiftCol, headerCol, labelRow, labelIndex, widthCount, widthIndex, itemIndex As Integer
		' Without row labels, a single-block table takes column 1 as its labels and column
		' heading, shifts the remaining cells and headers one place left and drops a column. A
		' multi-block table instead numbers its rows 1 to RowCount under a heading from a resource
		' string. table is a ByVal copy, but its arrays are shared with the caller's, so the shift
		' also changes the caller's Cells and HeaderValues arrays.
		If table.RowLabelValues Is Nothing Then
			ReDim table.RowLabelValues(table.RowCount)
			If table.BlockCount = 1 Then
				If table.ColumnCount > 0 Then
					'Use the first column as the row labels.
					table.ColumnHeading2 = CStr(table.HeaderValues(1))
					For row = 1 To table.RowCount
						table.RowLabelValues(row) = table.Blocks(1).Cells(row, 1)
					Next row
					For shiftRow = 1 To table.RowCount
						For shiftCol = 1 To table.ColumnCount - 1
							table.Blocks(1).Cells(shiftRow, shiftCol) = table.Blocks(1).Cells(shiftRow, shiftCol + 1)
						Next shiftCol
					Next shiftRow
					For headerCol = 1 To table.ColumnCount - 1
						table.HeaderValues(headerCol) = table.HeaderValues(headerCol + 1)
					Next headerCol
					' The last column keeps its old values but now falls outside the reduced
					' ColumnCount.
					table.ColumnCount = table.ColumnCount - 1
				End If
			Else
				table.ColumnHeading2 = ResourceStrings.GetString(505454)
				For labelRow = 1 To table.RowCount
					table.RowLabelValues(labelRow) = labelRow
				Next labelRow
			End If
		End If

		' cells comes back as the full print grid laid out by FillCellRows.
		PrepareRows(table, cells, printInfo)

		' RowLabels2 supplies one label per block, so it needs BlockCount entries from index 1.
		If table.RowLabels2 IsNot Nothing Then
			extra.NumRowLabels = table.BlockCount
			ReDim extra.RowLabels(extra.NumRowLabels)
			For labelIndex = 1 To extra.NumRowLabels
				extra.RowLabels(labelIndex) = table.RowLabels2(labelIndex)
			Next labelIndex
		Else
			extra.NumRowLabels = 0
			ReDim extra.RowLabels(extra.NumRowLabels)
		End If

		printInfo.NumRows = table.RowCount
		printInfo.NumColumns = table.ColumnCount
		printInfo.BoldHeaders = CInt(table.BoldHeaders2)
		printInfo.UnderlineHeaders = CInt(table.UnderlineHeaders2)
		printInfo.BoldColumnLabels = CInt(table.BoldColumnLabels2)
		printInfo.BoldRowLabels = CInt(table.BoldRowLabels2)
		printInfo.UnderlineNextToLast = 1
		' The grid from PrepareRows is a full grid, so MatFormat 1 reads it directly.
		printInfo.MatFormat = 1
		printInfo.Dbl = 1
		printInfo.SectionTitle = table.SectionTitle2
		printInfo.SectionTreeTitleAdd = table.SectionTreeTitleAdd2
		If table.CornerTextCount >= 1 Then
			printInfo.CornerText1 = table.CornerTexts(1)
		End If
		If table.CornerTextCount >= 2 Then
			printInfo.CornerText2 = table.CornerTexts(2)
		End If
		If table.CornerTextCount >= 3 Then
			printInfo.CornerText3 = table.CornerTexts(3)
		End If
		If table.CornerTextCount >= 4 Then
			printInfo.CornerText4 = table.CornerTexts(4)
		End If
		If table.CornerTextCount >= 5 Then
			printInfo.CornerText5 = table.CornerTexts(5)
		End If
		If table.FooterCount >= 1 Then
			printInfo.Footer1 = table.Footers(1)
		End If
		If table.FooterCount >= 2 Then
			printInfo.Footer2 = table.Footers(2)
		End If
		If table.FooterCount >= 3 Then
			printInfo.Footer3 = table.Footers(3)
		End If
		If table.FooterCount >= 4 Then
			printInfo.Footer4 = table.Footers(4)
		End If
		' ColumnJustify is shifted by 1 and used as the ruler style of every column; for example,
		' 0 becomes 1.
		extra.ColumnJustifyType = table.ColumnJustify + 1
		extra.ColumnWidthType = CInt(table.WidthMode)
		printInfo.IgnoreColumnHeaderWidths = table.IgnoreColumnWidths
		If table.WidthMode = ColumnWidthMode.Custom Then
			' The custom widths text is split into words. Each word is read as a number, made
			' positive and rounded by AppHelpers.RoundToSpaceWidth, and extra.CustomColumnWidths
			' is filled from index 1.
			widthCount = LineParser.SplitWords(table.CustomWidthsText, widthTexts)
			ReDim extra.CustomColumnWidths(widthCount)
			For widthIndex = 1 To widthCount
				extra.CustomColumnWidths(widthIndex) = CSng(AppHelpers.RoundToSpaceWidth(Abs(MathHelper.ReadDouble(widthTexts(widthIndex)))))
			Next widthIndex
		End If

		' One ruler item per column, plus one for row labels and one for a total column, capped at
		' 13. For example, 5 columns with labels and a total give 7 items.
		printInfo.LabelRuler.NumItems = MathHelper.MinInt(13, printInfo.NumColumns + If(extra.NumRowLabels > 0, 1, 0) + If(printInfo.SkipTotal <> 0, 0, 1))
		ReDim printInfo.LabelRuler.TB(printInfo.LabelRuler.NumItems)
		ReDim printInfo.LabelRuler.Style(printInfo.LabelRuler.NumItems)
		If extra.NumRowLabels = 0 Then
			printInfo.LabelRuler.Style(0) = extra.ColumnJustifyType
		Else
			printInfo.LabelRuler.Style(0) = 1
		End If
		For itemIndex = 1 To printInfo.LabelRuler.NumItems
			printInfo.LabelRuler.Style(itemIndex) = extra.ColumnJustifyType
		Next itemIndex
		printInfo.Page = he.PageTitle
		' PrintWithExtras rebuilds LabelRuler from extra by the same rule before printing.
		PrintWithExtras(printInfo, extra, cells, he)
	End Sub

	'Purpose: Build a table from a matrix of values and print it.
	Public Sub CreatePrintTable(ByVal sectionTitle As String, ByVal rowLabels As Object(), ByVal headers As Object(), ByVal cells As Object(,), ByRef he As PlotData.HeType, Optional ByVal treeTitleAdd As String = "", Optional ByVal twoHeaderRows As Boolean = False, Optional ByVal justify As JustifyKind = JustifyKind.Left, Optional ByVal widthMode As ColumnWidthMode = ColumnWidthMode.Automatic, Optional ByVal customWidths As String = "", Optional ByVal ignoreWidths As Boolean = False)
		Dim table As MatrixTable
		Dim colCount As Integer
		' cells is a 0-based grid used from index 1, and its upper bounds become RowCount and
		' ColumnCount.
		Dim rowCount As Integer = cells.GetUpperBound(0)
		colCount = cells.GetUpperBound(1)
		table.SectionTitle2 = sectionTitle
		table.SectionTreeTitleAdd2 = treeTitleAdd
		table.ColumnJustify = CInt(justify)
		table.WidthMode = widthMode
		table.BoldColumnLabels2 = True
		table.IgnoreColumnWidths = CInt(ignoreWidths)
		' CInt(True) is -1, so twoHeaderRows True gives a nonzero NumHeaders2 and two heading
		' rows. False leaves 0, and the default HeaderStyle 0 then gives one heading row.
		table.NumHeaders2 = CInt(twoHeaderRows)
		If table.WidthMode = ColumnWidthMode.Custom Then
			table.CustomWidthsText = customWidths
		End If
		table.Resize(1, rowCount, colCount)
		' Labels are cloned, so the caller's array keeps its slots. Nothing labels make
		' ConfigurePrint derive them.
		If rowLabels IsNot Nothing Then
			table.RowLabelValues = CType(rowLabels.Clone(), Object())
		Else
			table.RowLabelValues = Nothing
		End If
		' Missing or empty headers hide the column headings and keep the blank header array from
		' Resize.
		If headers IsNot Nothing Then
			If headers.Length > 0 Then
				table.HideColumnHeaders2 = 0
				table.HeaderValues = CType(headers.Clone(), Object())
			Else
				table.HideColumnHeaders2 = 1
			End If
		Else
			table.HideColumnHeaders2 = 1
		End If
		' The cells are cloned too, because ConfigurePrint may shift them left when it takes
		' column 1 as the labels.
		table.Blocks(1).Cells = CType(cells.Clone(), Object(,))
		ConfigurePrint(table, he)
		' Releases the arrays once printing is done.
		table.Resize(0, 0, 0)
	End Sub

	''' <summary>Starts a print description: every setting cleared, empty rulers and room for the column formats and headings.</summary>
	Public Sub InitPrinter(ByRef printInfo As MatPrintType)
		printInfo = New MatPrintType
		ReportPrinter.ClearRuler(printInfo.DataRuler)
		ReportPrinter.ClearRuler(printInfo.LabelRuler)
		' ColFormat is indexed by a column's position within a page chunk, from 1 to MaxColumns,
		' so 20 slots cover the 12 columns set below.
		ReDim printInfo.ColFormat(20)
		ReDim printInfo.ColHead(20)
		printInfo.RowsPerCell = 1
		' Rows per chunk come from the layout settings, while columns per chunk are fixed at 12.
		printInfo.MaxRows = ReportSettings.LayoutSettings.MaxCount
		printInfo.MaxColumns = 12
	End Sub

	''' <summary>
	''' The last tab position (twips) a column may take on the page: the width between the margins,
	''' less half an inch (725) when the column is centered on its tab.
	''' </summary>
	Public Function MaxRulerPosition(ByVal centered As Boolean) As Single
		' For example, a text width of 6 gives 8700, or 7975 for a centered column.
		Dim limit As Single = CSng(ReportPrinter.GetPageTextWidth() * 1450)
		If centered Then limit -= 725
		Return limit
	End Function

	''' <summary>
	''' Prints a table laid out by FillCellRows with the label ruler of extra (see PrintMatrix).
	''' </summary>
	Public Sub PrintWithExtras(ByRef printInfo As MatPrintType, ByRef extra As MatPrintExtraType, ByRef output(,) As Object, ByRef he As PlotData.HeType)
		printInfo.SetLabelRulerFromExtra(extra)
		PrintMatrix(printInfo, output, he)
	End Sub

	''' <summary>
	''' Prints a table laid out as FillCellRows lays it out: rows 0 and 1 hold the two heading rows,
	''' column 0 the row labels, the rows from 2 the values; the rulers are the ones printInfo has.
	''' </summary>
	Public Sub PrintMatrix(ByRef printInfo As MatPrintType, ByRef output(,) As Object, ByRef he As PlotData.HeType)
		Dim lastRow As Integer = output.GetUpperBound(0)
		Dim lastCol As Integer = output.GetUpperBound(1)
		' rowLabels and cells are 1-based, and grid row r + 1 becomes printed row r because grid
		' rows 0 and 1 are headings. For example, a grid with rows 0 to 4 prints 3 rows, taken
		' from grid rows 2 to 4.
		Dim rowLabels(lastRow - 1) As String
		Dim headers1(lastCol) As String
		Dim headers2(lastCol) As String
		Dim cells(lastRow - 1, lastCol) As Object
		Dim row, col As Integer
		For col = 0 To lastCol
			' Nothing heading cells become empty strings.
			headers1(col) = CStr(If(output(0, col), ""))
			headers2(col) = CStr(If(output(1, col), ""))
		Next col
		For row = 1 To lastRow - 1
			rowLabels(row) = CStr(If(output(row + 1, 0), ""))
			For col = 1 To lastCol
				cells(row, col) = output(row + 1, col)
			Next col
		Next row
		printInfo.NumRows = lastRow - 1
		printInfo.NumColumns = lastCol
		' The values are a full grid, not a packed symmetric matrix.
		printInfo.MatFormat = 1
		' With valueType 0, each value prints as it is, formatted through ColFormat when a format
		' is set.
		printInfo.WriteObjectTable(0, cells, rowLabels, headers1, headers2, he)
	End Sub

End Module
End Namespace
