' Writes report text and matrix tables into the TX Text Control editor held by
' ReportSettings.EditorHost. The row writers format each array element with FormatValue and pass
' the text to AppendFormattedText, InsertSectionField or WriteNewLineColor. AppendFormattedText
' applies bold, color, font name and size to the current selection, then inserts the text. It
' caches the last applied attributes in Tolerances so that it changes only those that differ.
' BuildMatrixTable fills a new table from a two-dimensional array, fits its columns through
' AutoFitColumns, styles its headers and borders, splits it, and resets Tolerances.LastBold to
' keep that cache in step.
Option Strict Off
Option Explicit On
Imports TXTextControl
Namespace Charting
Partial Module ReportPrinter

	''' <summary>
	''' Row 0 is written only when the array's upper bound is 0; otherwise rows 1 through the upper
	''' bound are written, each with its own entry in Color and Decimals, so both arrays must reach
	''' DataItem's upper bound.
	''' </summary>
	Public Sub WriteRowsWithColors(ByVal DataItem() As Object, ByVal Decimals() As Integer, ByVal Color() As System.Drawing.Color, ByVal AttributeType As PlotData.HeType)
		' Writes array of character values to output

		Dim Attr As PlotData.Cell3
		Dim NumRows, RowNum As Integer
		Dim OutputLine As String

		Attr.Font.Bold = AttributeType.Bold
		Attr.Font.FontName = Tolerances.DefaultFont.Font.FontName
		Attr.Font.Size = Tolerances.DefaultFont.Font.Size

		NumRows = DataItem.GetUpperBound(0)
		' Every row but the last ends with a line break plus a space and is appended with NewLine
		' False, so LineCount rises once per call. Example: upper bound 3 writes rows 1 and 2 here
		' and row 3 below.
		For RowNum = 1 To NumRows - 1
			Attr.Color = Color(RowNum)
			OutputLine = FormatValue(DataItem(RowNum), Decimals(RowNum)) & vbCrLf & " "
			AppendFormattedText(OutputLine, Attr, False)
		Next RowNum
		' The last row gets no trailing space and is the only append that counts as a new line.
		Attr.Color = Color(NumRows)
		OutputLine = FormatValue(DataItem(NumRows), Decimals(NumRows)) & vbCrLf
		AppendFormattedText(OutputLine, Attr, True)

	End Sub

	''' <summary>
	''' Works like WriteRowsWithColors, but each row's entry in Bold sets its weight; the bold taken
	''' from AttributeType is replaced before any text is written.
	''' </summary>
	Public Sub WriteRowsWithBoldFlags(ByVal DataItem() As Object, ByVal Decimals() As Integer, ByVal Bold() As Integer, ByVal AttributeType As PlotData.HeType)
		' Writes array of character values to output

		Dim Attr As PlotData.Cell3
		Dim NumRows, RowNum As Integer
		Dim OutputLine As String

		Attr.Font.Bold = AttributeType.Bold
		Attr.Font.FontName = Tolerances.DefaultFont.Font.FontName
		Attr.Font.Size = Tolerances.DefaultFont.Font.Size

		NumRows = DataItem.GetUpperBound(0)
		For RowNum = 1 To NumRows - 1
			Attr.Font.Bold = Bold(RowNum)
			OutputLine = FormatValue(DataItem(RowNum), Decimals(RowNum)) & vbCrLf & " "
			AppendFormattedText(OutputLine, Attr, False)
		Next RowNum
		Attr.Font.Bold = Bold(NumRows)
		OutputLine = FormatValue(DataItem(NumRows), Decimals(NumRows)) & vbCrLf
		AppendFormattedText(OutputLine, Attr, True)

	End Sub

	Public Sub WriteRowsInRed(ByVal DataItem() As Object, ByVal Decimals() As Integer, ByVal AttributeType As PlotData.HeType)
		' Writes array of character values to output

		Dim Attr As PlotData.Cell3
		Dim NumRows, RowNum As Integer
		Dim OutputLine As String

		Attr.Font.Bold = AttributeType.Bold
		Attr.Font.FontName = Tolerances.DefaultFont.Font.FontName
		Attr.Font.Size = Tolerances.DefaultFont.Font.Size

		Attr.Color = System.Drawing.Color.Red
		NumRows = DataItem.GetUpperBound(0)
		' All rows are joined into one string and appended with a single call, so the block is one
		' red run and adds one to LineCount.
		For RowNum = 1 To NumRows - 1
			OutputLine = OutputLine & FormatValue(DataItem(RowNum), Decimals(RowNum)) & vbCrLf
		Next RowNum
		OutputLine = OutputLine & FormatValue(DataItem(NumRows), Decimals(NumRows)) & vbCrLf

		AppendFormattedText(OutputLine, Attr, True)

	End Sub

	Public Sub WriteRowsInNamedColor(ByVal DataItem() As Object, ByVal Sfx As String, ByVal Attrib() As Integer, ByVal report As PlotData.HeType)
		' Writes array of character values to output

		Dim Attr As PlotData.Cell3
		Dim NumRows, RowNum As Integer
		Dim OutputLine As String

		Attr.Font.Bold = report.Bold
		Attr.Font.FontName = Tolerances.DefaultFont.Font.FontName
		Attr.Font.Size = Tolerances.DefaultFont.Font.Size
		' The color comes from the name held in TextColorName; Attrib supplies each row's
		' decimals.
		Attr.Color = System.Drawing.Color.FromName(TextColorName)
		NumRows = DataItem.GetUpperBound(0)
		For RowNum = 1 To NumRows - 1
			OutputLine = OutputLine & FormatValue(DataItem(RowNum), Attrib(RowNum)) & vbCrLf
		Next RowNum
		OutputLine = OutputLine & FormatValue(DataItem(NumRows), Attrib(NumRows)) & vbCrLf
		' With an empty Sfx, the joined rows are passed as both text arguments of
		' InsertSectionField; otherwise Sfx takes the second place.
		If Sfx = "" Then
			InsertSectionField(13, OutputLine, OutputLine, Attr, report)
		Else
			InsertSectionField(13, OutputLine, Sfx, Attr, report)
		End If
	End Sub

	''' <summary>
	''' Seven label and spec pairs are written in order as separate lines, each formatted with its
	''' spec's Decimals and drawn with that spec's Color and Bold; t6, t8 and t10 are specs and the
	''' odd-numbered t parameters are labels.
	''' </summary>
	Public Sub WriteLabeledCellGroup(ByVal t1 As String, ByVal a1 As CellSpec, ByVal t2 As String, ByVal e1 As CellSpec, ByVal t3 As String, ByVal A3 As CellSpec, ByVal t4 As String, ByVal a4 As CellSpec, ByVal t5 As String, ByVal t6 As CellSpec, ByVal t7 As String, ByVal t8 As CellSpec, ByVal t9 As String, ByVal t10 As CellSpec)
		Dim MyStr As String

		MyStr = FormatValue(t1, CInt(a1.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, a1.Color, a1.Bold)
		MyStr = FormatValue(t2, CInt(e1.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, e1.Color, e1.Bold)
		MyStr = FormatValue(t3, CInt(A3.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, A3.Color, A3.Bold)
		MyStr = FormatValue(t4, CInt(a4.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, a4.Color, a4.Bold)
		MyStr = FormatValue(t5, CInt(t6.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, t6.Color, t6.Bold)
		MyStr = FormatValue(t7, CInt(t8.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, t8.Color, t8.Bold)
		MyStr = FormatValue(t9, CInt(t10.Decimals)) & vbCrLf
		ReportSettings.EditorHost.WriteNewLineColor(13, MyStr, t10.Color, t10.Bold)

	End Sub

	Private Sub MeasureColumnWidths()

		Dim c As TXTextControl.TableCell
		Dim ColWidth(ReportSettings.EditorHost.textControl1.Tables.GetItem().Columns.Count - 1) As Integer
		Dim CellWidth As Integer
		Dim LineNum As Integer
		' For each cell of the table that Tables.GetItem() returns without an index, this takes
		' the widest TextBounds among the lines fetched for the cell's positions and keeps the
		' largest width per column, at index column minus one.
		For Each c In ReportSettings.EditorHost.textControl1.Tables.GetItem().Cells
			CellWidth = 0
			For LineNum = c.Start To c.Start + c.Length - 1
				If ReportSettings.EditorHost.textControl1.Lines.GetItem(LineNum).TextBounds.Width > CellWidth Then
					CellWidth = ReportSettings.EditorHost.textControl1.Lines.GetItem(LineNum).TextBounds.Width
				End If
			Next LineNum
			If CellWidth > ColWidth.GetValue(c.Column - 1) Then ColWidth.SetValue(CellWidth, c.Column - 1)
		Next c

	End Sub

	Private Sub AutoFitColumns(ByRef tbl As Table, Optional ByVal MinWidth As Integer = 0)

		Dim ColWidth(tbl.Columns.Count - 1) As Integer
		Dim WidthIdx As Integer
		Dim c As TXTextControl.TableCell
		Dim CellWidth As Integer
		Dim LineNum As Integer
		Dim CellIdx As Integer
		For Each c In tbl.Cells
			CellWidth = 0
			For LineNum = c.Start To c.Start + c.Length - 1
				If ReportSettings.EditorHost.textControl1.Lines.GetItem(LineNum).TextBounds.Width > CellWidth Then
					CellWidth = ReportSettings.EditorHost.textControl1.Lines.GetItem(LineNum).TextBounds.Width
				End If
			Next LineNum
			If CellWidth > ColWidth.GetValue(c.Column - 1) Then ColWidth.SetValue(CellWidth, c.Column - 1)
		Next c

		' A column whose widest line is 0 keeps its width. Any other column gets its measured
		' width plus 300 when MinWidth is 0 or the measured width is at most MinWidth. Example:
		' 1200 with MinWidth 0 becomes 1500; with MinWidth 1000 it stays. WidthIdx starts at 0,
		' one behind CellIdx.
		For CellIdx = 1 To tbl.Columns.Count
			If ColWidth.GetValue(WidthIdx) = 0 Then
			ElseIf ColWidth.GetValue(WidthIdx) <= MinWidth Or MinWidth = 0 Then
				tbl.Columns.GetItem(CellIdx).Width = ColWidth.GetValue(WidthIdx) + 300
			End If
			WidthIdx = WidthIdx + 1
		Next CellIdx

	End Sub

	''' <summary>
	''' NumTbls is the new table's identifier and is used to fetch it back; ValAry must hold rows 1
	''' to NumRows + 2 and columns 0 to NumColumns + 1.
	''' </summary>
	Public Sub BuildMatrixTable(ByVal NumTbls As Integer, ByRef MatPrint As MatrixPrinter.MatPrintType, ByRef ValAry(,) As Object, ByRef Attr As PlotData.HeType)
		'Creates a table in a text-control spreadsheet
		Dim tbl As Table
		Dim RowIdx, ColIdx As Integer

		With ReportSettings.EditorHost.textControl1

			' Row 1 holds the heading and rows 2 onward hold ValAry; the last column is never
			' filled and is later set to width 0.
			.Tables.Add(MatPrint.NumRows + 3, MatPrint.NumColumns + 3, NumTbls)
			.Tables.GridLines = False
			' Only table 10 adds a page header: the current date, the resource string, then a page
			' number field starting at 1, with the header's first paragraph centered.
			If NumTbls = 10 Then
				.HeadersAndFooters.Add(TXTextControl.HeaderFooterType.Header)
				Dim PageNumberField As New TXTextControl.PageNumberField
				PageNumberField.NumberFormat = TXTextControl.NumberFormat.ArabicNumbers
				PageNumberField.StartNumber = 1
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).Selection.Text = Date.Now()
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Right
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).Selection.Text = ResourceStrings.GetString(509337)
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Center
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).PageNumberFields.Add(PageNumberField)
				.HeadersAndFooters.GetItem(TXTextControl.HeaderFooterType.Header).Paragraphs.GetItem(1).Format.Alignment = TXTextControl.HorizontalAlignment.Center
			End If
		End With
		tbl = ReportSettings.EditorHost.textControl1.Tables.GetItem(NumTbls)

		'Spreadsheet column headings (text lines up against right side of col)
		With tbl
			' Selecting the whole table and clearing bold starts every cell unbolded; the
			' selection is then collapsed before cell text is set.
			.Select()
			ReportSettings.EditorHost.textControl1.Selection.Bold = False
			ReportSettings.EditorHost.textControl1.Selection.Length = 0
			.Cells.GetItem(1, 2).Text = MatPrint.ColumnHeading

			'Columnheadings for this part:
			For RowIdx = 1 To MatPrint.NumRows + 2
				' RowIdx + 1 maps ValAry row 1 to table row 2, and column ColIdx takes ValAry
				' column ColIdx - 1. Example: NumRows 2 and NumColumns 3 fill rows 2 to 4 and
				' columns 1 to 5 from ValAry(1..3, 0..4).
				.Rows.GetItem(RowIdx + 1).CellFormat.VerticalAlignment = TXTextControl.VerticalAlignment.Center
				.Rows.GetItem(RowIdx + 1).MinimumHeight = 400
				.Rows.GetItem(RowIdx + 1).CellFormat.BottomBorderWidth = 1
				.Rows.GetItem(RowIdx + 1).CellFormat.BottomBorderColor = System.Drawing.Color.Black
				.Rows.GetItem(RowIdx + 1).CellFormat.TopBorderWidth = 1
				.Rows.GetItem(RowIdx + 1).CellFormat.TopBorderColor = System.Drawing.Color.Black
				.Rows.GetItem(RowIdx + 1).Select()
				ReportSettings.EditorHost.textControl1.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Right

				For ColIdx = 1 To MatPrint.NumColumns + 2
					.Cells.GetItem(RowIdx + 1, ColIdx).Text = ValAry(RowIdx, ColIdx - 1)
				Next ColIdx
			Next RowIdx
		End With

		' Widths are fitted after the text is in, because the measurement reads laid-out lines;
		' MinWidth 0 resizes every column that has text.
		AutoFitColumns(tbl, 0)

		tbl.Columns.GetItem(MatPrint.NumColumns + 3).Width = 0

		With ReportSettings.EditorHost.textControl1
			tbl.Rows.GetItem(1).IsHeader = True
			tbl.Rows.GetItem(1).MinimumHeight = 400
			tbl.Rows.GetItem(1).CellFormat.BackColor = System.Drawing.Color.WhiteSmoke
			tbl.Rows.GetItem(1).CellFormat.VerticalAlignment = TXTextControl.VerticalAlignment.Center

			' Cell Start is one-based and Selection.Start zero-based, hence the minus one. The
			' extra NumColumns + 1 positions carry the selection into the rest of row 1, so
			' MergeCells joins the heading cells into one centered, bold cell.
			.Selection.Start = tbl.Cells.GetItem(1, 2).Start - 1
			.Selection.Length = tbl.Cells.GetItem(1, 2).Length + MatPrint.NumColumns + 1
			.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Center
			.Selection.Bold = True
			tbl.MergeCells()
			' Row headers for first two rows
			tbl.Rows.GetItem(2).IsHeader = True
			tbl.Rows.GetItem(2).MinimumHeight = 400
			tbl.Rows.GetItem(2).CellFormat.BackColor = System.Drawing.Color.LightYellow
			tbl.Rows.GetItem(2).CellFormat.VerticalAlignment = TXTextControl.VerticalAlignment.Bottom
			tbl.Rows.GetItem(2).Select()
			.Selection.Bold = True

			'Column headings for first column
			tbl.Columns.GetItem(1).CellFormat.BackColor = System.Drawing.Color.LightYellow
			tbl.Columns.GetItem(1).Select()
			.Selection.Bold = True

			tbl.Cells.GetItem(2, 1).CellFormat.BackColor = System.Drawing.Color.WhiteSmoke
			tbl.Cells.GetItem(2, 1).CellFormat.VerticalAlignment = TXTextControl.VerticalAlignment.Center
			.Selection.Start = tbl.Cells.GetItem(2, 1).Start - 1
			.Selection.Length = tbl.Cells.GetItem(2, 1).Length
			.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Center

			' Transparent borders on the two outer cells of row 1 keep the corner and the end of
			' the heading from showing lines.
			tbl.Cells.GetItem(1, 1).CellFormat.BackColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, 1).CellFormat.LeftBorderWidth = 1
			tbl.Cells.GetItem(1, 1).CellFormat.LeftBorderColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, 1).CellFormat.RightBorderWidth = 1
			tbl.Cells.GetItem(1, 1).CellFormat.RightBorderColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, 1).CellFormat.TopBorderWidth = 1
			tbl.Cells.GetItem(1, 1).CellFormat.TopBorderColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, MatPrint.NumColumns + 2).CellFormat.BackColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, MatPrint.NumColumns + 2).CellFormat.RightBorderWidth = 1
			tbl.Cells.GetItem(1, MatPrint.NumColumns + 2).CellFormat.RightBorderColor = System.Drawing.Color.Transparent
			tbl.Cells.GetItem(1, MatPrint.NumColumns + 2).CellFormat.TopBorderWidth = 1
			tbl.Cells.GetItem(1, MatPrint.NumColumns + 2).CellFormat.TopBorderColor = System.Drawing.Color.Transparent

			' The last row and first column get borders of width 40, much heavier than the width-1
			' borders on the data rows.
			tbl.Rows.GetItem(MatPrint.NumRows + 3).CellFormat.TopBorderWidth = 40
			tbl.Rows.GetItem(MatPrint.NumRows + 3).CellFormat.BottomBorderWidth = 40
			tbl.Columns.GetItem(1).CellFormat.LeftBorderWidth = 40
			tbl.Columns.GetItem(1).CellFormat.RightBorderWidth = 40

			' The caret is placed at the start of the last row's first cell, and Split works from
			' that position.
			.Selection.Start = tbl.Cells.GetItem(MatPrint.NumRows + 3, 1).Start - 1
			.Selection.Length = 0

			tbl.Split(TXTextControl.TableAddPosition.After)

			' Bold is turned off directly on the selection, so LastBold is reset to 0. Without
			' this, a later bold write could match a stale cached 1 and leave its text unbolded.
			.Selection.Bold = False
			Tolerances.LastBold = 0
			.Selection.ParagraphFormat.Alignment = TXTextControl.HorizontalAlignment.Left
			.Selection.Length = 0
		End With
	End Sub

	''' <summary>
	''' When HasStarted is False, all four attributes are applied and recorded. Later calls set only
	''' the attributes that differ from the Tolerances cache, so any other code that changes
	''' selection formatting must update the cache too.
	''' </summary>
	Public Sub AppendFormattedText(ByVal Linestr As String, ByVal sSfx As PlotData.Cell3, Optional ByVal NewLine As Boolean = True)
		' Writes the character string at the position of the cursor.
		If Tolerances.HasStarted Then
			With ReportSettings.EditorHost.textControl1.Selection
				If sSfx.Font.Bold <> Tolerances.LastBold Then
					.Bold = (sSfx.Font.Bold <> 0)
					Tolerances.LastBold = sSfx.Font.Bold
				End If
				If sSfx.Color <> Tolerances.LastColor Then
					.ForeColor = sSfx.Color
					Tolerances.LastColor = sSfx.Color
				End If
				If sSfx.Font.FontName <> Tolerances.LastFontName Then
					.FontName = sSfx.Font.FontName
					Tolerances.LastFontName = sSfx.Font.FontName
				End If
				If sSfx.Font.Size <> Tolerances.LastFontSize Then
					' Size is held in points and the control takes twips, 20 per point: size 10
					' becomes 200.
					.FontSize = sSfx.Font.Size * 20
					Tolerances.LastFontSize = sSfx.Font.Size
				End If

				.Text = Linestr
			End With
		Else
			With ReportSettings.EditorHost.textControl1.Selection
				.Bold = (sSfx.Font.Bold <> 0)
				Tolerances.LastBold = sSfx.Font.Bold
				.ForeColor = sSfx.Color
				Tolerances.LastColor = sSfx.Color
				.FontName = sSfx.Font.FontName
				Tolerances.LastFontName = sSfx.Font.FontName
				.FontSize = sSfx.Font.Size * 20
				Tolerances.LastFontSize = sSfx.Font.Size
				.Text = Linestr
			End With
			Tolerances.HasStarted = True
		End If

		' Only calls with NewLine True count toward LineCount, however many line breaks Linestr
		' holds.
		If NewLine Then
			Tolerances.PageLayout.LineCount = Tolerances.PageLayout.LineCount + 1
		End If
	End Sub

End Module
End Namespace
