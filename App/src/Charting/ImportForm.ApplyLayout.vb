' Fills the import preview grid from a file and lays it out in one of two modes. LoadFile picks a
' reader by ImportInfo.Type and sizes the cell buffer _cellData. It then clears every column Tag,
' and after a failure it sets up a one-column placeholder. ApplyLayout with showPreview False
' builds column labels, guesses a kind for each untagged column and writes it into the Tag. With
' True it shows the flag and kind header rows and calls ConfigureColumn for each column with
' values parsed back from that Tag. Grid data always starts at sheet row 2, below those two header
' rows.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ImportForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads the file named by ImportInfo into _cellData. Exceptions from any reader are caught,
	''' reported in a message box and turned into HasError, which the end of this method consumes
	''' and resets.
	''' </summary>
	Private Sub LoadFile()
		Dim tableIdx As Integer
		Dim colIdx As Integer

		Try
			Cursor.Current = Cursors.WaitCursor
			_columnCount = 0
			ExportHelpers.ShowStatus(StringTable2.GetText(276795), False, True)
			Select Case ImportInfo.Type
				Case ValueModule._FileList.ASCII_Fixed
					LoadFixedWidthFile()
					' The fixed-width reader reports failure through HasError rather than by
					' throwing, so ImportData is skipped and the placeholder setup below runs.
					If HasError Then Exit Try
					ImportData(True)
				Case ValueModule._FileList.ASCII_Delimited, ValueModule._FileList.ASCII_CSV
					LoadFileData()
					ReadInputRows(True)
				Case ValueModule._FileList.Standard, ValueModule._FileList.Compressed
					' Calls the Boolean overload of LoadFile, not this method.
					LoadFile(True)
				Case Else
					If ImportInfo.HasTables Or ImportInfo.HasSheets Then
						' Sheet contents are read and the first sheet is selected only on the
						' first call; clearing _isInitialized makes later calls skip this step.
						If _isInitialized Then
							LoadFileContents()
							If HasError Then Exit Try
							lstSheets.SetSelected(0, True)
							_isInitialized = False
						End If
						' With one table, its index comes from _importColumnIndexes(1) and the
						' sheet panel is hidden. Otherwise BuildTableList fills TablesImported,
						' which is zero-based while the loops below count from 1.
						If _lookupCount = 1 Then
							ImportInfo.NumTablesImported = 1
							ReDim ImportInfo.TablesImported(0)
							ImportInfo.TablesImported(0) = _importColumnIndexes(1)
							LoadSheet(ImportInfo.TablesImported(0))
							' LoadSheet runs before this ReDim, so _cellData is sized by the
							' _columnCount it leaves; the count is then zeroed before ImportData
							' runs.
							ReDim _cellData(MaxPreviewRows, _columnCount)
							_columnCount = 0
							ImportData(ImportInfo.TablesImported(0), True)
							pnlSheets.Visible = False
						Else
							BuildTableList()
							For tableIdx = 1 To ImportInfo.NumTablesImported
								LoadSheet(ImportInfo.TablesImported(tableIdx - 1))
							Next tableIdx
							' As in the single-table branch, all sheets are loaded first so the
							' buffer is sized once, before any ImportData call.
							ReDim _cellData(MaxPreviewRows, _columnCount)
							_columnCount = 0
							For tableIdx = 1 To ImportInfo.NumTablesImported
								ImportData(ImportInfo.TablesImported(tableIdx - 1), True)
							Next tableIdx
						End If
					Else
						LoadSheet(1)
						ReDim _cellData(MaxPreviewRows, _columnCount)
						_columnCount = 0
						ImportData(1, True)
					End If
					lblEncodingWarning.Visible = ImportInfo.NumEncodingErrors > 0
			End Select
		Catch ex As Exception
			Cursor.Current = Cursors.Default
			MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & StringTable2.GetText(50052) & ErrorToString(Err.Number), MsgBoxStyle.OkOnly)
			HasError = True
		End Try

		' Clearing every Tag makes the non-preview pass of ApplyLayout treat each column as new,
		' so its kind is detected again and default header values are written.
		For colIdx = 1 To PreviewSheet.ColumnCount
			PreviewSheet.Columns(colIdx - 1).Tag = Nothing
		Next colIdx

		' Fallback after any failure: one column, one data row, an empty buffer and a single
		' variable with a fixed name, so the grid still has a column to show.
		If HasError Then
			HasError = False
			_columnCount = 1
			_dataRows = 1
			ReDim _cellData(MaxPreviewRows, _columnCount)
			ReDim _variables(1)
			_variables(1).Name = StringTable2.GetText(276854)
		End If
		_hasPendingChanges = False
	End Sub

	''' <summary>
	''' showPreview True shows the import-flag and kind rows and configures each column from its
	''' Tag. False hides those rows and rebuilds labels, kinds and values from _variables and
	''' _cellData. FrameNavigator is refreshed either way.
	''' </summary>
	Private Sub ApplyLayout(ByVal showPreview As Boolean)
		Dim col As Integer
		Dim row As Integer
		Dim isDate As Boolean
		Dim isText As Boolean
		Dim dateCount As Integer
		Dim longNumberCount As Integer
		Dim valueCount As Integer
		Dim cellText As String
		Dim defaultColor As System.Drawing.Color = System.Drawing.Color.Empty

		Try
			With PreviewSheet
				If showPreview Then
					.Rows(2).Locked = True
					'Reset properties to defaults
					PreviewSpread.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Rows
					.Rows(0, 1).Visible = True
					.RowHeader.Columns(0).Width = 100
					'Clear the preview data range
					.ClearRange(2, 0, .RowCount, .ColumnCount, False)
					'Select Cell A1
					PreviewSheet.SetActiveCell(0, 0)
					PreviewSheet.Models.Selection.AddSelection(-1, 0, -1, 1)
					PreviewSpread.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

					For col = 1 To .ColumnCount
						' Flag and kind are parsed back from the Tag; changeWidth is False because
						' this loop writes the values and sets the width itself.
						Me.ConfigureColumn(col, ExportHelpers.IsColumnSelected(CStr(.Columns(col - 1).Tag)), ExportHelpers.FileColumnStringTypes(CStr(.Columns(col - 1).Tag)), False)

						For row = 1 To MaxPreviewRows
							If _cellData(row, col) IsNot Nothing Then
								' Data row r goes to sheet row r+1, so _cellData(1, col) lands in
								' sheet row 2, under the flag and kind rows.
								.SetValue(row + 2 - 1, col - 1, SpreadHelpers.ConvertValueByKind(_cellData(row, col), ExportHelpers.FileColumnStringTypes(CStr(.Columns(col - 1).Tag))))
							End If
						Next row

						.Columns(col - 1).Width = ExportHelpers.AutoFitColumnWidth(PreviewSheet, col, False, True, WidthPadding) + 15
					Next col
					ShowColumnInfo(0)
					SelectColumnType(0)
				Else
					PreviewSpread.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None
					.ClearSelection()
					.ColumnCount = _columnCount
					' _variables is 1-based, so this gives one entry per grid column while keeping
					' existing names and types.
					ReDim Preserve _variables(_columnCount)
					.Rows(0, 1).Visible = False
					.RowHeader.Columns(0).Width = 40
					.ClearRange(2, 0, .RowCount, .ColumnCount, False)
					PreviewSheet.SetActiveCell(2, 0)
					PreviewSpread.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

					For col = 1 To .ColumnCount
						.Columns(col - 1).Visible = True
						If _variables(col).Name = "" Then
							' Blank names get a fixed prefix plus the 1-based column number.
							_variables(col).Name = StringTable2.GetText(2584) & CStr(col)
						End If
						.Columns(col - 1).Label = Trim(_variables(col).Name)
						.Columns(col - 1).Label = Replace(.Columns(col - 1).Label, StringTable2.GetText(171779), StringTable2.GetText(276737))
						.Columns(col - 1).BackColor = defaultColor
						.Columns(col - 1).ForeColor = defaultColor

						dateCount = 0
						valueCount = 0
						longNumberCount = 0
						isDate = False
						isText = False
						For row = 1 To MaxPreviewRows
							If _cellData(row, col) IsNot Nothing Then
								Try
									cellText = UCase(_cellData(row, col).ToString())
								Catch readEx As Exception
									cellText = ""
								End Try
								If cellText <> "" Then
									valueCount = valueCount + 1
									If IsNumeric(_cellData(row, col)) Then
										' Only numbers that contain neither the separator nor the
										' text looked up here are tested for length.
										If InStr(cellText, ReportSettings.Separator) = 0 Then
											If InStr(cellText, StringTable2.GetText(276859)) = 0 Then
												FormatHelpers.RemoveChars(cellText, StringTable2.GetText(171998))
												' More than 16 characters marks a long number. A
												' Double holds only about 15 to 17 significant
												' digits, so the CDbl path below could change such a
												' value.
												If cellText.ToString().Length > 16 Then
													longNumberCount = longNumberCount + 1
												End If
											End If
										End If
									ElseIf ExportHelpers.IsDateText(_cellData(row, col)) Then
										dateCount = dateCount + 1
									End If
								End If
							End If
						Next row

						' Any long number forces text. Otherwise dates must exceed 80% of
						' non-empty cells: 9 of 10 gives 0.9 and a date column, while 8 of 10
						' gives exactly 0.8 and does not. Requiring dateCount > 0 also keeps
						' valueCount from being zero in the division.
						If longNumberCount > 0 Then
							isText = True
						ElseIf dateCount > 0 AndAlso dateCount / valueCount > 0.8 Then
							isDate = True
						End If

						.Columns(col - 1).CellType = _cellType
						' Only untagged columns get default header values and a detected kind, so
						' a Tag already set by ConfigureColumn survives later calls.
						If .Columns(col - 1).Tag = Nothing Then
							.Columns(col - 1).Tag = StringTable2.GetText(276862)
							.SetValue(0, col - 1, True)
							.SetValue(1, col - 1, ValueModule.DataKind.Ascending2)
							If isDate Then
								.Columns(col - 1).Tag &= ValueModule.DataKind.Date2
							ElseIf isText Then
								.Columns(col - 1).Tag &= ValueModule.DataKind.Text2
							Else
								.Columns(col - 1).Tag &= FileColumnTypes(CInt(_variables(col).DataType))
							End If
						End If

						If isText Then
							For row = 1 To MaxPreviewRows
								If _cellData(row, col) IsNot Nothing Then
									.SetValue(row + 2 - 1, col - 1, _cellData(row, col))
								End If
							Next row
						ElseIf isDate Then
							For row = 1 To MaxPreviewRows
								If _cellData(row, col) IsNot Nothing Then
									.SetValue(row + 2 - 1, col - 1, _cellData(row, col))
								End If
							Next row
						Else
							' Neither text nor date: cells that IsNumeric accepts are stored as
							' Double, and the rest are stored unchanged.
							For row = 1 To MaxPreviewRows
								If _cellData(row, col) IsNot Nothing Then
									If IsNumeric(_cellData(row, col)) Then
										.SetValue(row + 2 - 1, col - 1, CDbl(_cellData(row, col)))
									Else
										.SetValue(row + 2 - 1, col - 1, _cellData(row, col))
									End If
								End If
							Next row
						End If

						.Columns(col - 1).Width = ExportHelpers.AutoFitColumnWidth(PreviewSheet, col, False, False, WidthPadding) + 6
					Next col
				End If
			End With
		Catch ex As Exception
			Cursor.Current = Cursors.Default
			MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & StringTable2.GetText(50052) & ErrorToString(Err.Number), MsgBoxStyle.OkOnly)
		End Try
		' Runs whether or not the layout raised an error.
		FrameNavigator.UpdateDisplay()
	End Sub

	''' <summary>
	''' Applies one column's import flag and kind, with idx 1-based. It writes the Tag as flag,
	''' separator and kind number, puts the flag in row 0 and the kind in row 1, then sets the
	''' colours, visibility and cell type.
	''' </summary>
	Private Sub ConfigureColumn(ByVal idx As Integer, ByVal importflag As Boolean, ByVal per As ValueModule.DataKind, ByVal changeWidth As Boolean)
		Dim row As Integer

		With PreviewSheet
			.Columns(idx - 1).Tag = CStr(importflag) & StringTable2.GetText(272517) & CStr(CInt(per))
			.SetValue(0, idx - 1, importflag)

			If importflag = True Then
				.Columns(idx - 1).BackColor = System.Drawing.Color.Empty
				.Columns(idx - 1).ForeColor = System.Drawing.Color.Empty
				.Columns(idx - 1).Visible = True
			Else
				'Set cell to gray if not to be imported
				.Columns(idx - 1).Visible = Not Me.cbShowAllCol.Checked
				.Columns(idx - 1).BackColor = System.Drawing.Color.WhiteSmoke
				.Columns(idx - 1).ForeColor = System.Drawing.Color.Gray
			End If

			.SetValue(1, idx - 1, per)

			'Set cell type to value in variable per
			Select Case per
				Case ValueModule.DataKind.Ascending2
					Dim comboType As New ValueModule.ComboCellType(StringTable2.GetText(267715), 0)
					.Columns(idx - 1).CellType = comboType
				Case ValueModule.DataKind.Text2
					.Columns(idx - 1).CellType = _importState
				Case ValueModule.DataKind.Date2
					Dim checkType As New ImportSettings.CheckCellType(StringTable2.GetText(24269), 0)
					.Columns(idx - 1).CellType = checkType
				Case Else
					.Columns(idx - 1).CellType = _importState
			End Select

			' With changeWidth set, the values are reconverted to the new kind and the width is
			' refitted, as in ApplyLayout's preview pass.
			If changeWidth = True Then
				For row = 1 To MaxPreviewRows
					If _cellData(row, idx) IsNot Nothing Then
						.SetValue(row + 2 - 1, idx - 1, SpreadHelpers.ConvertValueByKind(_cellData(row, idx), per))
					End If
				Next row
				.Columns(idx - 1).Width = ExportHelpers.AutoFitColumnWidth(PreviewSheet, idx, False, True, WidthPadding) + 15
			End If
		End With
	End Sub

End Class
End Namespace
