' Resizes the form's current spreadsheet to row and column counts held in records, and fills blank
' header cells with default text for the two procedure modes 164 and 166. RefreshRows and
' RefreshColumns read a count from a mode-specific record, add the header rows or columns, store
' the result in Grid and pass it to SetRowCount or SetColumnCount. Those resize the sheet,
' optionally reload its data, write numbered labels and then call the matching Validate routine.
' The Validate routines copy any header cells they fill into Grid.CellCache through FillCellCache.
' Each routine sets ModeFlagA to True while it works and puts the saved value back at the end.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " 4-Cell Specific "

	''' <summary>
	''' Row labels skip the header rows. In mode 164 with newCount 5, rows 2, 3 and 4 get the labels
	''' 1, 2 and 3. In mode 166 with newCount 4, rows 1 to 3 get the labels 1 to 3.
	''' </summary>
	Private Sub SetRowCount(ByVal newCount As Integer, ByVal reload As Boolean)
		Dim savedFlag As Boolean = ModeFlagA
		' The nested Validate call saves this True value and restores it, so the caller's value
		' comes back only at the end of this method.
		ModeFlagA = True
		Dim i As Integer
		Dim j As Integer

		With Spreadsheet(_sheetIndex)
			.SuspendLayout()
			.Sheets(0).RowCount = newCount
			' The reload comes after the resize and before the labels, so the loaded data meets
			' the new row count.
			If reload Then
				LoadData(_sheetIndex, CStr(Records(_sheetIndex).Values(0)), False)
			End If
			Select Case ProcIdNum
				Case 164
					For i = 3 To newCount
						.Sheets(0).SetRowLabel(i - 1, 0, CStr(i - 2))
					Next
					ValidateRowHeaders(.Sheets(0))
				Case 166
					For j = 2 To newCount
						.Sheets(0).SetRowLabel(j - 1, 0, CStr(j - 1))
					Next
					ValidateRowHeaders(.Sheets(0))
			End Select
			.ResumeLayout()
		End With
		ModeFlagA = savedFlag
	End Sub

	''' <summary>
	''' In mode 164 the title cell (0,1) spans every data column. The columns are numbered 1 to
	''' newCount-1, and the title is centred only while newCount is 7 or less. Mode 166 puts a text
	''' prefix before each number.
	''' </summary>
	Private Sub SetColumnCount(ByVal newCount As Integer, ByVal reload As Boolean)
		Dim savedFlag As Boolean = ModeFlagA
		ModeFlagA = True
		Dim i As Integer
		Dim j As Integer

		With Spreadsheet(_sheetIndex)
			.SuspendLayout()
			.Sheets(0).ColumnCount = newCount
			If reload Then
				LoadData(_sheetIndex, CStr(Records(_sheetIndex).Values(0)), False)
			End If
			Select Case ProcIdNum
				Case 164
					.Sheets(0).Cells(0, 1).ColumnSpan = newCount - 1
					For i = 2 To newCount
						.Sheets(0).SetColumnLabel(0, i - 1, CStr(i - 1))
					Next
					If newCount <= 7 Then
						.Sheets(0).Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
					Else
						.Sheets(0).Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
					End If
					ValidateColumnHeaders(.Sheets(0))
				Case 166
					For j = 2 To newCount
						.Sheets(0).SetColumnLabel(0, j - 1, StringTable2.GetText(402307) & CStr(j - 1))
					Next
					ValidateColumnHeaders(.Sheets(0))
			End Select
			.ResumeLayout()
		End With
		ModeFlagA = savedFlag
	End Sub

	''' <summary>
	''' For any other mode recordIndex stays 0, so the sheet is resized to the existing
	''' Grid.RowCount.
	''' </summary>
	Private Sub RefreshRows(ByVal reload As Boolean)
		Dim offset As Integer
		Dim recordIndex As Integer

		Select Case ProcIdNum
			Case 164
				offset = 2
				recordIndex = 124
			Case 166
				offset = 1
				recordIndex = 105
		End Select
		Dim count As Integer
		If recordIndex > 0 Then
			' Example in mode 164: a record value of "5" gives 5 + 2 header rows = 7. A parsed 0
			' leaves Grid.RowCount at 0 and sizes the sheet to MaxRows. The Validate routines then
			' read that 0 as a sign to count non-empty rows instead.
			Grid.RowCount = ButtonFactory.ParseBoundedInteger(CStr(Records(recordIndex).Values(0)), Grid.MinRows - offset, Grid.MaxRows - offset)
			If Grid.RowCount = 0 Then
				count = Grid.MaxRows
			Else
				Grid.RowCount = Grid.RowCount + offset
				count = Grid.RowCount
			End If
		Else
			count = Grid.RowCount
		End If
		SetRowCount(count, reload)
	End Sub

	Private Sub RefreshColumns(ByVal reload As Boolean)
		Dim offset As Integer
		Dim recordIndex As Integer

		Select Case ProcIdNum
			Case 164
				offset = 1
				recordIndex = 125
			Case 166
				offset = 1
				recordIndex = 106
		End Select
		Dim count As Integer
		If recordIndex > 0 Then
			' Both modes use a header offset of 1, so the literal 1 here matches offset. In mode
			' 166 a record value of "3" gives 4 columns.
			Grid.ColumnCount = ButtonFactory.ParseBoundedInteger(CStr(Records(recordIndex).Values(0)), Grid.MinColumns - 1, Grid.MaxColumns - 1)
			If Grid.ColumnCount = 0 Then
				count = Grid.MaxColumns
			Else
				Grid.ColumnCount = Grid.ColumnCount + 1
				count = Grid.ColumnCount
			End If
		Else
			count = Grid.ColumnCount
		End If
		SetColumnCount(count, reload)
	End Sub

	Private Sub ValidateColumnHeaders(ByRef sheet As FarPoint.Win.Spread.SheetView)
		Dim changed As Boolean
		Dim savedFlag As Boolean = ModeFlagA
		ModeFlagA = True
		Dim count As Integer

		changed = False
		Select Case ProcIdNum
			Case 164
				' Blank cells are filled and existing text is kept, so entries the user has typed
				' survive a resize.
				If ExportHelpers.GetCellValue(sheet, 1, 2) = Nothing Then
					ExportHelpers.SetCellValueSafe(sheet, 1, 2, StringTable2.GetText(402326))
					changed = True
				End If
				count = Grid.ColumnCount
				' When Grid.ColumnCount is 0, the count comes from the non-empty columns. A result
				' of 2 means only the header columns hold data, so the whole sheet width is used
				' instead.
				If Grid.ColumnCount = 0 Then
					count = sheet.NonEmptyColumnCount
					If count = 2 Then
						count = sheet.ColumnCount
					End If
				End If
				If count > sheet.ColumnCount Then
					count = sheet.ColumnCount
				End If
				Dim col As Integer
				For col = 2 To count
					If ExportHelpers.GetCellValue(sheet, 2, col) = Nothing Then
						ExportHelpers.SetCellValueSafe(sheet, 2, col, StringTable2.GetText(402355) & CStr(col - 1) & StringTable2.GetText(177008))
						changed = True
					End If
				Next
				If changed Then
					' This caches rows 1 to 2 and columns 2 to count, which are exactly the cells
					' this case may have written.
					FillCellCache(1, 2, 2, count - 1, sheet)
				End If

			Case 166
				count = Grid.ColumnCount
				If Grid.ColumnCount = 0 Then
					count = sheet.NonEmptyColumnCount
					If count = 2 Then
						count = sheet.ColumnCount
					End If
				End If
				If count > sheet.ColumnCount Then
					count = sheet.ColumnCount
				End If
				Dim col As Integer
				For col = 2 To count
					If ExportHelpers.GetCellValue(sheet, 1, col) = Nothing Then
						ExportHelpers.SetCellValueSafe(sheet, 1, col, StringTable2.GetText(402370) & CStr(col - 1) & StringTable2.GetText(177008))
						changed = True
					End If
				Next
				If changed Then
					FillCellCache(1, 2, 2, count - 1, sheet)
				End If

		End Select
		ModeFlagA = savedFlag
	End Sub

	Private Sub ValidateRowHeaders(ByRef sheet As FarPoint.Win.Spread.SheetView)
		Dim changed As Boolean
		Dim savedFlag As Boolean = ModeFlagA
		ModeFlagA = True
		Dim count As Integer

		changed = False
		Select Case ProcIdNum
			Case 164
				'Label column
				If ExportHelpers.GetCellValue(sheet, 2, 1) = Nothing Then
					ExportHelpers.SetCellValueSafe(sheet, 2, 1, StringTable2.GetText(402383))
					changed = True
				End If
				count = Grid.RowCount
				If Grid.RowCount = 0 Then
					count = sheet.NonEmptyRowCount
					' Mode 164 has two header rows, so 2 non-empty rows means no data. Mode 166
					' below uses 1 for its single header row.
					If count = 2 Then
						count = sheet.RowCount
					End If
				End If
				If count > sheet.RowCount Then
					count = sheet.RowCount
				End If
				Dim row As Integer
				For row = 3 To count
					If ExportHelpers.GetCellValue(sheet, row, 1) = Nothing Then
						ExportHelpers.SetCellValueSafe(sheet, row, 1, StringTable2.GetText(402355) & CStr(row - 2) & StringTable2.GetText(177008))
						changed = True
					End If
				Next
				If changed Then
					' This caches rows 3 to count in column 1. For example, count 6 gives firstRow
					' 3 and rowTotal 4.
					FillCellCache(3, count - 2, 1, 1, sheet)
				End If

			Case 166
				count = Grid.RowCount
				If Grid.RowCount = 0 Then
					count = sheet.NonEmptyRowCount
					If count = 1 Then
						count = sheet.RowCount
					End If
				End If
				If count > sheet.RowCount Then
					count = sheet.RowCount
				End If
				Dim row As Integer
				For row = 2 To count
					If ExportHelpers.GetCellValue(sheet, row, 1) = Nothing Then
						ExportHelpers.SetCellValueSafe(sheet, row, 1, StringTable2.GetText(402406) & CStr(row - 1) & StringTable2.GetText(177008))
						changed = True
					End If
				Next
				If changed Then
					FillCellCache(2, count - 1, 1, 1, sheet)
				End If

		End Select
		ModeFlagA = savedFlag
	End Sub

	''' <summary>
	''' The cache is grown before writing to it. For example, firstRow 3 with rowTotal 4 needs a row
	''' bound of 6.
	''' </summary>
	Private Sub FillCellCache(ByVal firstRow As Integer, ByVal rowTotal As Integer, ByVal firstColumn As Integer, ByVal columnTotal As Integer, ByRef sheet As FarPoint.Win.Spread.SheetView)
		Dim newCache(,) As String
		Dim row As Integer
		Dim col As Integer
		Dim r As Integer
		Dim c As Integer

		' ReDim Preserve can change only the last dimension of an array. Growing the row bound
		' therefore needs a new array with the old cells copied into it by hand.
		If Grid.CacheRowBound < firstRow + rowTotal - 1 Then
			Grid.CacheRowBound = firstRow + rowTotal - 1
			ReDim newCache(Grid.CacheRowBound, Grid.CacheColumnBound)
			For row = 0 To Grid.CellCache.GetUpperBound(0)
				For col = 0 To Grid.CellCache.GetUpperBound(1)
					newCache(row, col) = Grid.CellCache(row, col)
				Next
			Next
			Grid.CellCache = DirectCast(newCache.Clone(), String(,))
		End If
		If Grid.CacheColumnBound < firstColumn + columnTotal - 1 Then
			Grid.CacheColumnBound = firstColumn + columnTotal - 1
		End If
		' This widens the column dimension when needed, or just keeps the current shape.
		ReDim Preserve Grid.CellCache(Grid.CacheRowBound, Grid.CacheColumnBound)

		For r = 1 To rowTotal
			For c = 1 To columnTotal
				' Cells are stored as strings through CStr, so the cache holds text rather than
				' the sheet's raw values.
				Grid.CellCache(firstRow + r - 1, firstColumn + c - 1) = CStr(ExportHelpers.GetCellValue(sheet, firstRow + r - 1, firstColumn + c - 1))
			Next
		Next
	End Sub

#End Region

End Class
End Namespace
