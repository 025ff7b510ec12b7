' Defines the two print descriptions that the matrix printing code passes around, plus the
' routines that print from them. MatPrintType carries everything about one printed table: heading
' rows and styles, corner texts, footers, rulers, chunk sizes and how values are addressed.
' MatPrintExtraType carries justification, the column-width choice and row labels, and
' SetLabelRulerFromExtra turns it into the label ruler. WriteStringTable and WriteObjectTable
' print a 1-based value grid with its labels and headings in chunks of MaxRows by MaxColumns, each
' chunk as its own section. Both structures can be copied with Clone.
Option Strict Off
Option Explicit On

Imports System.Reflection

Namespace Charting
Partial Module MatrixPrinter

	''' <summary>
	''' Extra print settings. ConfigurePrint fills them, and SetLabelRulerFromExtra reads
	''' ColumnJustifyType and NumRowLabels.
	''' </summary>
	<System.Serializable()> _
	Public Structure MatPrintExtraType
		Implements ICloneable
		''' <summary>
		''' Used as the ruler style of each column; ConfigurePrint sets it to ColumnJustify + 1.
		''' </summary>
		Dim ColumnJustifyType As Integer
		Dim ColumnWidthType As Integer
		Dim CustomColumnWidths() As Single
		Dim RowLabelPrintFlag As Integer
		''' <summary>
		''' The number of entries in RowLabels from index 1. A value of 0 means no row labels, and
		''' then ruler item 0 takes ColumnJustifyType instead of 1.
		''' </summary>
		Dim NumRowLabels As Integer
		Dim Procedure As Integer
		Dim RowLabels() As String
		Dim RowLabelsTitle1 As String
		Dim RowLabelsTitle0 As String

		''' <summary>
		''' Value fields are copied directly and arrays through Array.Clone, so the copy's arrays
		''' can be changed without touching the original. A Nothing array stays Nothing.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			'Returns a copy of this structure.
			Dim copy As MatPrintExtraType
			copy.ColumnJustifyType = ColumnJustifyType
			copy.ColumnWidthType = ColumnWidthType
			copy.NumRowLabels = NumRowLabels
			copy.Procedure = Procedure
			copy.RowLabelPrintFlag = RowLabelPrintFlag

			'Can clone only single and double dimension arrays of value type.
			If Not Me.CustomColumnWidths Is Nothing Then
				copy.CustomColumnWidths = DirectCast(Me.CustomColumnWidths.Clone, Single())
			End If
			If Not Me.RowLabels Is Nothing Then
				copy.RowLabels = DirectCast(Me.RowLabels.Clone, String())
			End If
			copy.RowLabelsTitle1 = Me.RowLabelsTitle1
			copy.RowLabelsTitle0 = Me.RowLabelsTitle0
			Return copy
		End Function

	End Structure

	''' <summary>
	''' Describes one printed table. InitPrinter sets its starting values, and ConfigurePrint and
	''' PrintMatrix fill in the rest.
	''' </summary>
	<System.Serializable()> _
	Public Structure MatPrintType
		Implements ICloneable
		Dim BoldHeaders As Integer
		Dim BoldRowLabels As Integer
		Dim BoldColumnLabels As Integer
		Dim CFlag As Integer
		''' <summary>
		''' One format per column, indexed by the column's position within the current chunk from 1.
		''' An empty entry prints the value unformatted.
		''' </summary>
		Dim ColFormat() As String
		Dim ColHead() As String
		Dim ColumnHeading As String
		Dim CornerText1 As String
		Dim CornerText2 As String
		Dim CornerText3 As String
		Dim CornerText4 As String
		Dim CornerText5 As String
		Dim DataRuler As PlotData.RulerType
		Dim Dbl As Integer
		Dim DoubleSpace As Integer
		''' <summary>
		''' A nonzero value adds a leading column read from value column 1 and shifts every data
		''' column right by FixedColumn.
		''' </summary>
		Dim FixedColumn As Integer
		''' <summary>
		''' When non-empty, the fixed column's value is formatted with it through
		''' FormatHelpers.FormatNumber.
		''' </summary>
		Dim FixedColumnFormat As String
		Dim FixedColumnLabel1 As String
		Dim FixedColumnLabel2 As String
		Dim Footer1 As String
		Dim Footer2 As String
		Dim Footer3 As String
		Dim Footer4 As String
		Dim LabelRuler As PlotData.RulerType
		''' <summary>
		''' 0 reads values as a packed symmetric matrix through ComputeBlockPosition; any other
		''' value reads cells(row, col) directly.
		''' </summary>
		Dim MatFormat As Integer
		''' <summary>
		''' Columns and rows per printed chunk. InitPrinter sets 12 columns and takes the row count
		''' from the layout settings.
		''' </summary>
		Dim MaxColumns As Integer
		Dim MaxRows As Integer
		Dim NumColumns As Integer
		''' <summary>
		''' 1 prints one heading row from headers1. 2 prints headers1 and then headers2, underlining
		''' only the second.
		''' </summary>
		Dim NumHeaders As Integer
		Dim NumRows As Integer
		Dim Page As PlotData.PageTitleType
		Dim PrintedTitle As Integer
		''' <summary>
		''' The number of printed lines per table row in the grid from FillCellRows: the block
		''' count, plus 1 when double spaced.
		''' </summary>
		Dim RowsPerCell As Integer
		Dim SectionTitle As String
		Dim SectionTreeTitleAdd As String
		''' <summary>
		''' 0 means a total column is present, and the ruler helpers count an extra item for it.
		''' </summary>
		Dim SkipTotal As Integer
		Dim SkipRowTotal As Integer
		Dim SkipColumnTotal As Integer
		''' <summary>
		''' A nonzero value skips the blank line after the title in PrintMatrixTable; the two Write
		''' routines below always write it.
		''' </summary>
		Dim SkipBlankLineAfterTitle As Integer
		Dim SwitchRC As Integer
		Dim UnderlineHeaders As Integer
		Dim UnderlineNextToLast As Integer
		Dim HideColumnHeaders As Integer
		Dim IgnoreColumnHeaderWidths As Integer

		''' <summary>
		''' Copies each field. Arrays are cloned, and the rulers and page title go through their own
		''' Clone, so the copy's arrays do not share storage with this one.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim copy As MatPrintType
			copy.BoldHeaders = Me.BoldHeaders
			copy.BoldRowLabels = Me.BoldRowLabels
			copy.BoldColumnLabels = Me.BoldColumnLabels
			copy.CFlag = Me.CFlag
			'Can clone only single and double dimension arrays of value type.
			If Not Me.ColFormat Is Nothing Then
				copy.ColFormat = DirectCast(Me.ColFormat.Clone, String())
			End If
			If Not Me.ColHead Is Nothing Then
				copy.ColHead = DirectCast(Me.ColHead.Clone, String())
			End If
			copy.ColumnHeading = Me.ColumnHeading
			copy.CornerText1 = Me.CornerText1
			copy.CornerText2 = Me.CornerText2
			copy.CornerText3 = Me.CornerText3
			copy.CornerText4 = Me.CornerText4
			copy.CornerText5 = Me.CornerText5

			copy.DataRuler = CType(Me.DataRuler.Clone, PlotData.RulerType)
			copy.Dbl = Me.Dbl
			copy.DoubleSpace = Me.DoubleSpace
			copy.FixedColumn = Me.FixedColumn
			copy.FixedColumnFormat = Me.FixedColumnFormat
			copy.FixedColumnLabel1 = Me.FixedColumnLabel1
			copy.FixedColumnLabel2 = Me.FixedColumnLabel2
			copy.Footer1 = Me.Footer1
			copy.Footer2 = Me.Footer2
			copy.Footer3 = Me.Footer3
			copy.Footer4 = Me.Footer4

			copy.LabelRuler = CType(Me.LabelRuler.Clone, PlotData.RulerType)
			copy.MatFormat = Me.MatFormat
			copy.MaxColumns = Me.MaxColumns
			copy.MaxRows = Me.MaxRows
			copy.NumColumns = Me.NumColumns
			copy.NumHeaders = Me.NumHeaders
			copy.NumRows = Me.NumRows
			copy.Page = CType(Me.Page.Clone, PlotData.PageTitleType)
			copy.PrintedTitle = Me.PrintedTitle
			copy.RowsPerCell = Me.RowsPerCell
			copy.SectionTitle = Me.SectionTitle
			copy.SectionTreeTitleAdd = Me.SectionTreeTitleAdd
			copy.SkipBlankLineAfterTitle = Me.SkipBlankLineAfterTitle
			copy.SkipTotal = Me.SkipTotal
			copy.SkipRowTotal = Me.SkipRowTotal
			copy.SkipColumnTotal = Me.SkipColumnTotal
			copy.SwitchRC = Me.SwitchRC
			copy.UnderlineHeaders = Me.UnderlineHeaders
			copy.UnderlineNextToLast = Me.UnderlineNextToLast
			copy.HideColumnHeaders = Me.HideColumnHeaders
			copy.IgnoreColumnHeaderWidths = Me.IgnoreColumnHeaderWidths
			Return copy
		End Function

		'Outputs the information from a string matrix to a table.
		Friend Sub WriteStringTable(ByRef valueType As Integer, ByRef cells(,) As String, ByRef rowLabels() As String, ByRef headers1() As String, ByRef headers2() As String, ByRef he As PlotData.HeType)
			Dim colIndex As Integer
			Dim col, lastCol, lastRow, firstCol, firstRow As Integer
			Dim kind As Integer
			Dim cellCol, cellRow, row As Integer
			Dim ruler As PlotData.RulerType
			Dim value As Object
			ruler.NumItems = 2
			ReDim ruler.TB(20)
			ReDim ruler.Style(20)

			ruler.TB(1) = 3300 : ruler.Style(1) = 2
			ruler.TB(2) = 5555 : ruler.Style(2) = 1

			he.FirstSectionTitle = 1

			' Prints the same chunked layout as WriteObjectTable, but through BuildSectionText
			' with kind 0 for labels, 1 for a column and 2 for the last column of a chunk. The
			' string cells print as they are, with no missing-value marker and no sign handling.
			For firstRow = 1 To NumRows Step MaxRows
				If firstRow Mod 10 = 0 Then
					AppHelpers.Tick()
				End If
				lastRow = firstRow + MaxRows - 1
				If lastRow > NumRows Then
					lastRow = NumRows
				End If
				For firstCol = 1 To NumColumns Step MaxColumns
					lastCol = firstCol + MaxColumns - 1
					If lastCol > NumColumns Then
						lastCol = NumColumns
					End If
					he.TitleRuler = LabelRuler
					he.PageTitle = Page
					ReportPrinter.PrintReport(he)
					ReportPrinter.ApplyTabsToSelection(LabelRuler, he)
					ReportPrinter.SetPosition(he, 1, 1)
					'Title
					ReportPrinter.WriteTitle(SectionTitle, 0, he)
					' The title is written by WriteTitle and always followed by a Commit;
					' WriteObjectTable uses WriteTitledLine with the tree title instead.
					ReportPrinter.Commit(he)
					ReportPrinter.SetPosition(he, 0, 0)
					ReportPrinter.ApplyTabsToSelection(LabelRuler, he)
					If NumHeaders = 1 Then
						'Corner label and header labels.
						he.Underline = UnderlineHeaders
						he.Bold = BoldHeaders
						ReportPrinter.BuildSectionText(0, CornerText1, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.BuildSectionText(1, FixedColumnLabel1, 0, he)
						For col = firstCol To lastCol
							If col = lastCol Then
								kind = 2
							Else
								kind = 1
							End If
							ReportPrinter.BuildSectionText(kind, headers1(col), 0, he)
						Next col
						he.Underline = 0
						he.Bold = 0
					ElseIf NumHeaders = 2 Then
						he.Underline = 0
						he.Bold = BoldHeaders
						ReportPrinter.BuildSectionText(0, CornerText1, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.BuildSectionText(1, FixedColumnLabel1, 0, he)
						For col = firstCol To lastCol
							If col = lastCol Then
								kind = 2
							Else
								kind = 1
							End If
							ReportPrinter.BuildSectionText(kind, headers1(col), 0, he)
						Next col
						he.Underline = UnderlineHeaders
						ReportPrinter.BuildSectionText(0, CornerText2, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.BuildSectionText(1, FixedColumnLabel2, 0, he)
						For col = firstCol To lastCol
							If col = lastCol Then
								kind = 2
							Else
								kind = 1
							End If
							ReportPrinter.BuildSectionText(kind, headers2(col), 0, he)
						Next col
						he.Underline = 0
						he.Bold = 0
					End If
					'Data area
					ReportPrinter.ApplyTabsToSelection(DataRuler, he)
					For row = firstRow To lastRow
						If row Mod 10 = 0 Then
							AppHelpers.Tick()
						End If
						colIndex = 0
						ReportPrinter.BuildSectionText(0, rowLabels(row), 0, he)
						If FixedColumn <> 0 Then
							' MatFormat 0 reads the packed form through ComputeBlockPosition, so
							' cells(1, position) must exist; any other value reads cells(row,
							' col).
							If MatFormat = 0 Then
								ComputeBlockPosition(row, 1, cellRow, cellCol)
							Else
								cellRow = row
								cellCol = 1
							End If
							value = cells(cellRow, cellCol)
							ReportPrinter.BuildSectionText(1, value, 0, he)
						End If
						For col = firstCol To lastCol
							colIndex = colIndex + 1
							If MatFormat = 0 Then
								ComputeBlockPosition(row, col + FixedColumn, cellRow, cellCol)
							Else
								cellRow = row
								cellCol = col + FixedColumn
							End If
							If col = lastCol Then
								kind = 2
							Else
								kind = 1
							End If
							value = cells(cellRow, cellCol)
							ReportPrinter.BuildSectionText(kind, value, 0, he)
						Next col
					Next row
					If Footer1 > "" Then
						ReportPrinter.WriteCell(Footer1, 0, he)
					End If
					If Footer2 > "" Then
						ReportPrinter.WriteCell(Footer2, 0, he)
					End If
					If Footer3 > "" Then
						ReportPrinter.WriteCell(Footer3, 0, he)
					End If
					If Footer4 > "" Then
						ReportPrinter.WriteCell(Footer4, 0, he)
					End If
					' EndTable closes a chunk only when both its first row and its first column
					' are below the totals. For example, with NumColumns 1, firstCol 1 is never
					' below 1, so EndTable is never called. With NumRows 25 and MaxRows 10, the
					' chunks starting at 1, 11 and 21 all pass the row test.
					If firstRow < NumRows And firstCol < NumColumns Then
						ReportPrinter.EndTable(he)
					End If
				Next firstCol
			Next firstRow
		End Sub

		'Outputs the information from an object matrix to a table.
		Friend Sub WriteObjectTable(ByRef valueType As Integer, ByRef cells(,) As Object, ByRef rowLabels() As String, ByRef headers1() As String, ByRef headers2() As String, ByRef he As PlotData.HeType)
			Dim colIndex, col, lastCol, lastRow, firstCol, firstRow As Integer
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

			he.FirstSectionTitle = 1

			' Each chunk of MaxRows rows by MaxColumns columns starts its own report on he. It
			' prints the title, one or two heading rows, the rows and then up to four footers.
			' PrintMatrix calls this with valueType 0.
			For firstRow = 1 To NumRows Step MaxRows
				If firstRow Mod 10 = 0 Then
					AppHelpers.Tick()
				End If
				lastRow = firstRow + MaxRows - 1
				If lastRow > NumRows Then
					lastRow = NumRows
				End If
				For firstCol = 1 To NumColumns Step MaxColumns
					lastCol = firstCol + MaxColumns - 1
					If lastCol > NumColumns Then
						lastCol = NumColumns
					End If
					he.TitleRuler = LabelRuler
					he.PageTitle = Page
					ReportPrinter.PrintReport(he)
					ReportPrinter.ApplyTabsToSelection(LabelRuler, he)
					ReportPrinter.SetPosition(he, 1, 1)
					ReportPrinter.Commit(he)
					'Title.
					ReportPrinter.WriteTitledLine(SectionTitle, SectionTreeTitleAdd, 0, he)
					' The blank line after the title is always written here.
					ReportPrinter.Commit(he)
					ReportPrinter.SetPosition(he, 0, 0)
					ReportPrinter.ApplyTabsToSelection(LabelRuler, he)
					If NumHeaders = 1 Then
						'Corner label and header labels.
						he.Underline = UnderlineHeaders
						he.Bold = BoldHeaders
						ReportPrinter.AppendSegment(1, text, CornerText1, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, FixedColumnLabel1, 0, he)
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
					ElseIf NumHeaders = 2 Then
						he.Underline = 0
						he.Bold = BoldHeaders
						ReportPrinter.AppendSegment(1, text, CornerText1, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, FixedColumnLabel1, 0, he)
						For col = firstCol To lastCol
							If col = lastCol Then
								kind = ReportPrinter.SegmentKind.Heading
							Else
								kind = ReportPrinter.SegmentKind.Plain
							End If
							ReportPrinter.AppendSegment(kind, text, headers1(col), 0, he)
						Next col
						he.Underline = UnderlineHeaders
						ReportPrinter.AppendSegment(1, text, CornerText2, 0, he)
						If FixedColumn <> 0 Then ReportPrinter.AppendSegment(1, text, FixedColumnLabel2, 0, he)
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
					'Data area
					ReportPrinter.ApplyTabsToSelection(DataRuler, he)

					For row = firstRow To lastRow
						If row Mod 10 = 0 Then
							AppHelpers.Tick()
						End If
						colIndex = 0
						' The row label is written at the start of every row in every column
						' chunk.
						ReportPrinter.AppendSegment(1, text, rowLabels(row), 0, he)
						If FixedColumn <> 0 Then
							If MatFormat = 0 Then
								ComputeBlockPosition(row, 1, cellRow, cellCol)
							Else
								cellRow = row
								cellCol = 1
							End If
							value = cells(cellRow, cellCol)
							' -1.7E+308 marks a missing value and is printed as DBNull; a text cell is
							' printed as it is.
							If IsNumeric(value) AndAlso value = -1.7E+308 Then value = DBNull.Value
							If FixedColumnFormat > "" Then
								ReportPrinter.AppendSegment(1, text, FormatHelpers.FormatNumber(value, FixedColumnFormat), Dbl, he)
							Else
								ReportPrinter.AppendSegment(ReportPrinter.SegmentKind.Plain, text, value, Dbl, he)
							End If
						End If

						' Data columns are shifted right by FixedColumn, and colIndex counts from
						' 1 within the chunk to select the ColFormat entry.
						For col = firstCol To lastCol
							colIndex = colIndex + 1
							If MatFormat = 0 Then
								ComputeBlockPosition(row, col + FixedColumn, cellRow, cellCol)
							Else
								cellRow = row
								cellCol = col + FixedColumn
							End If
							If col = lastCol Then
								kind = ReportPrinter.SegmentKind.Heading
							Else
								kind = ReportPrinter.SegmentKind.Plain
							End If
							value = cells(cellRow, cellCol)
							If IsNumeric(value) AndAlso value = -1.7E+308 Then value = DBNull.Value
							Select Case valueType
								Case 0
									If ColFormat(colIndex) > "" Then
										ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(value, ColFormat(colIndex)), Dbl, he)
									Else
										ReportPrinter.AppendSegment(kind, text, value, Dbl, he)
									End If
								Case 1
									' For valueType 1, a value at or above 0, or the missing
									' marker, prints normally. A negative value gets a suffix from
									' a resource string. With a format set, the value is first
									' passed through a public static Math method whose name comes
									' from another resource string.
									If cells(cellRow, cellCol) = -1.7E+308 Or cells(cellRow, cellCol) >= 0 Then
										If ColFormat(colIndex) > "" Then
											ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(value, ColFormat(colIndex)), Dbl, he)
										Else
											ReportPrinter.AppendSegment(kind, text, value, Dbl, he)
										End If
									Else
										If ColFormat(colIndex) > "" Then
											absValue = GetType(Math).InvokeMember(ResourceStrings.GetString(166521), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {value})
											ReportPrinter.AppendSegment(kind, text, FormatHelpers.FormatNumber(absValue, ColFormat(colIndex)) & ResourceStrings.GetString(181313), Dbl, he)
										Else
											ReportPrinter.AppendSegment(kind, text, value & ResourceStrings.GetString(181313), Dbl, he)
										End If
									End If
							End Select
						Next col

					Next row
					' Empty or Nothing footers are skipped, and unlike WriteStringTable, no
					' EndTable follows a chunk.
					If Footer1 > "" Then
						ReportPrinter.WriteCell(Footer1, 0, he)
					End If
					If Footer2 > "" Then
						ReportPrinter.WriteCell(Footer2, 0, he)
					End If
					If Footer3 > "" Then
						ReportPrinter.WriteCell(Footer3, 0, he)
					End If
					If Footer4 > "" Then
						ReportPrinter.WriteCell(Footer4, 0, he)
					End If
				Next firstCol
			Next firstRow
		End Sub

		''' <summary>
		''' Sizes LabelRuler to one item per column, plus one for row labels and one for a total
		''' column, capped at 13. Item 0 gets style 1 when there are row labels, and every other
		''' item gets ColumnJustifyType. For example, NumColumns 5 with no labels and a total shown
		''' gives 6 items, all ColumnJustifyType.
		''' </summary>
		Friend Sub SetLabelRulerFromExtra(ByVal extra As MatPrintExtraType)
			Dim itemIndex As Integer
			'Make labels go down a column.
			LabelRuler.NumItems = MathHelper.MinInt(13, NumColumns + If(extra.NumRowLabels <= 0, 0, 1) + If(SkipTotal <> 0, 0, 1))
			ReDim LabelRuler.TB(LabelRuler.NumItems)
			ReDim LabelRuler.Style(LabelRuler.NumItems)
			If extra.NumRowLabels = 0 Then
				LabelRuler.Style(0) = extra.ColumnJustifyType
			Else
				LabelRuler.Style(0) = 1
			End If
			For itemIndex = 1 To LabelRuler.NumItems
				LabelRuler.Style(itemIndex) = extra.ColumnJustifyType
			Next itemIndex
		End Sub

	End Structure
End Module
End Namespace
