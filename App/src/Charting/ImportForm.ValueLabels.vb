' Part of the import dialog that turns spreadsheet and native-file metadata into value-label
' lists, transform text and variable-info cells. BuildValueLabels reads label names from the
' variable-info sheet and fills the workbook's label lists from pairs of data columns.
' CollectTransforms finds transforms with a given prefix and has ParseTransform rewrite each one
' into a value-label expression built from three referenced columns. WriteVarInfo copies a native
' variable record into one row of the sheet. LoadFileContents opens the input file through the
' native library, lists its readable tables or sheets in lstSheets, and always closes whatever it
' opened.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
	Inherits Form

	''' <summary>
	''' For each column, a row-5 cell containing the marker text is rewritten with one wrapper. Any
	''' other non-empty cell is rewritten with a second wrapper, and if it matches a column name,
	''' that column becomes a value-label source whose next column supplies the labels.
	''' </summary>
	Private Sub BuildValueLabels()
		Dim foundCount, rowIndex As Integer
		Dim cellText As String
		' Slot 0 is never written and stays 0, so it acts as a sentinel for the repeat check at
		' the first sorted entry, because every stored column index is at least 1.
		Dim labelColumns(ReportSettings.SortColumnIndex) As Integer
		Dim columnIndex, listIndex, labelCount, labelRowCount As Integer

		'Make a list of the unique value labels.  Mark the value label
		'row (row 5) of the spreadsheet on the import dialog for each
		'column, then load each value label list from its columns.

		For columnIndex = 1 To ReportSettings.SortColumnIndex
			cellText = CStr(ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, 5, columnIndex))
			If cellText <> "" Then
				If InStr(cellText, StringTable2.GetText(172067)) Then
					AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.SetValue(4, columnIndex - 1, StringTable2.GetText(280113) & cellText & StringTable2.GetText(36886))
				Else 'store the unique value labels

					For listIndex = 1 To ReportSettings.SortColumnIndex
						If UCase(cellText) = Tolerances.UpperColumnLabels(listIndex) Then
							foundCount = foundCount + 1
							labelColumns(foundCount) = listIndex
							Exit For
						End If
					Next
					AppContext.ChartFormFactory.ActiveForm().VarInfoSheet.SetValue(4, columnIndex - 1, StringTable2.GetText(175446) & cellText & StringTable2.GetText(36886))
				End If
			End If
		Next

		If foundCount > 0 Then
			' Each sheet column adds at most one entry, so foundCount never exceeds the original
			' bound; Preserve keeps slot 0 at 0.
			ReDim Preserve labelColumns(foundCount)
			' Sorting indexes 1..foundCount leaves the sentinel out and makes duplicates adjacent.
			' For example, references to columns 7, 3 and 7 sort to 3, 7, 7, so lists are built
			' only for 3 and 7.
			System.Array.Sort(Of Integer)(labelColumns, 1, foundCount)
			For listIndex = 1 To foundCount

				'look for repeats
				If labelColumns(listIndex) <> labelColumns(listIndex - 1) Then
					'Set up the value labels
					LabelHelpers.AddValueLabelList(ReportSettings.ColumnLabels(labelColumns(listIndex)))
					Dim dataRowCount As Integer = AppContext.ChartFormFactory.ActiveForm().DataSheet.NonEmptyRowCount
					' The list length is the shorter of the value column and the label column
					' beside it. For example, last filled rows of 10 and 8 give 8 entries.
					labelCount = ExportHelpers.FindLastFilledRow(labelColumns(listIndex), dataRowCount)
					Dim labelColumn As Integer = labelColumns(listIndex) + 1
					Dim labelDataRowCount As Integer = AppContext.ChartFormFactory.ActiveForm().DataSheet.NonEmptyRowCount
					labelRowCount = ExportHelpers.FindLastFilledRow(labelColumn, labelDataRowCount)
					labelCount = MathHelper.Min(labelCount, labelRowCount)
					' Fills the LabelLists entry indexed by LabelCount as it reads after
					' AddValueLabelList has run.
					With AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount)
						.NumValueLabels = labelCount
						' The arrays are sized labelCount + 1 and only indexes 1..labelCount are
						' filled; when labelCount is 0, the loop below does nothing.
						ReDim .Values(labelCount)
						ReDim .Labels(labelCount)
						For rowIndex = 1 To labelCount
							.Values(rowIndex) = CStr(ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().DataSheet, rowIndex, labelColumns(listIndex)))
							.Labels(rowIndex) = CStr(ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().DataSheet, rowIndex, labelColumns(listIndex) + 1))
						Next
					End With
				End If

			Next
		End If

	End Sub

	''' <summary>
	''' Column numbers whose transform was rewritten are appended to _delimiterText with a separator
	''' text between them. A transform whose parse yields an empty result is left unchanged and not
	''' recorded.
	''' </summary>
	Private Sub CollectTransforms()
		Dim columnIndex As Integer
		Dim newTransform As String
		Dim upperTransform As String
		Dim varInfo As ImportSettings.VarInfoType

		For columnIndex = 1 To ReportSettings.SortColumnIndex
			ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, columnIndex, varInfo)

			If varInfo.Transform <> "" Then
				' The refresh runs for every column with a transform, before the prefix test,
				' whether or not the transform is rewritten.
				AppContext.ChartFormFactory.ActiveForm().RefreshIfLoaded()
				upperTransform = UCase(varInfo.Transform)
				If Strings.Left(upperTransform, 6) = StringTable2.GetText(280124) Then
					newTransform = ""
					ParseTransform(varInfo.Transform, newTransform)
					If newTransform = "" Then Continue For
					ExportHelpers.ApplyCellChange(newTransform, ImportSettings.VariableField.Header2, columnIndex)
					If _delimiterText = "" Then
						_delimiterText = CStr(columnIndex)
					Else
						_delimiterText = _delimiterText & StringTable2.GetText(280137) & CStr(columnIndex)
					End If
				End If
			End If

		Next
	End Sub

	''' <summary>
	''' result is assigned only on full success; every early exit leaves the caller's value, which
	''' CollectTransforms sets to "" beforehand.
	''' </summary>
	Private Sub ParseTransform(ByVal transformText As String, ByRef result As String)
		Dim tail As String
		Dim factor As Double
		Dim separatorCount As Integer
		Dim errorText As String
		Dim hasLabels As Boolean
		Dim mappedValues() As ValueModule.ValueType
		Dim variableCount, tokenCount, firstRowCount, rowCount, lastRow3, position, rowIndex, rowOffset As Integer
		Dim maxColumns As Integer = ReportSettings.SortColumnIndex
		Dim tokens() As ValueModule.ValueType
		Dim entries() As ImportSettings.RecordEntry
		Dim rowValues() As Object

		variableCount = ExportHelpers.GetLastDataColumn()

		If Len(transformText) <= 12 Then Exit Sub
		' Drops the first seven characters and the last one. For example, a 20-character text
		' keeps characters 8 to 19 before trimming.
		transformText = Trim(Mid(transformText, 8, Len(transformText) - 8))

		separatorCount = 0
		factor = -1.0#

		' The first and last characters are never tested, so a separator there is not counted; the
		' third separator splits off the trailing factor.
		For position = 2 To Len(transformText) - 1
			If Mid(transformText, position, 1) = StringTable2.GetText(37146) Then
				separatorCount = separatorCount + 1
				If separatorCount = 3 Then
					tail = Strings.Right(transformText, Len(transformText) - position)
					If CBool(IsNumeric(tail)) Then
						factor = MathHelper.ParseIntegerPart(tail)
					End If
					transformText = Strings.Left(transformText, position - 1)
					Exit For
				End If
			End If
		Next

		If factor <> 1.0# And factor <> 0.0# Then Exit Sub

		If separatorCount = 3 Then

			ReDim tokens(1)

			FormulaHelpers.ParseFormulaTokens(transformText, tokenCount, tokens, maxColumns, errorText)
			If errorText > "" Then Exit Sub
			' Exactly three tokens are required: the target variable, the tag column and the label
			' column.
			If tokenCount <> 3 Then Exit Sub
			tokens(1).InternalType = BRAVATRO.Enums._InternalType.Text
			tokens(2).InternalType = BRAVATRO.Enums._InternalType.Text
			tokens(3).InternalType = BRAVATRO.Enums._InternalType.Text
			ReDim mappedValues(2)
			mappedValues(1) = tokens(2)
			mappedValues(2) = tokens(3)

			firstRowCount = ExportHelpers.FindLastFilledRow(tokens(1).VarNo, variableCount)
			rowCount = ExportHelpers.FindLastFilledRow(tokens(2).VarNo, variableCount)
			lastRow3 = ExportHelpers.FindLastFilledRow(tokens(3).VarNo, variableCount)
			' Rows are read up to the shorter of the tag and label columns. For example, 12 and 9
			' give 9 rows.
			If lastRow3 < rowCount Then rowCount = lastRow3

			ReDim entries(rowCount)
			ReDim rowValues(maxColumns)

			For rowIndex = 1 To rowCount
				' rowValues is indexed by variable number, so each mapped column's value is read
				' back through its VarNo.
				ExportHelpers.ApplyRowValues(rowIndex, 2, mappedValues, rowValues, rowOffset)
				With entries(rowIndex)
					.Tags = CStr(rowValues(mappedValues(1).VarNo))
					.Labels = CStr(rowValues(mappedValues(2).VarNo))
				End With
			Next
			' Opens the expression with the target column's label and the separator. Each row with
			' a tag adds the tag, a joining text, then the label, or a fixed text when the label
			' is empty.
			result = StringTable2.GetText(280142) & ReportSettings.ColumnLabels(tokens(1).VarNo) & ValueModule.Separator & StringTable2.GetText(50052)
			For rowIndex = 1 To rowCount
				If entries(rowIndex).Tags <> "" Then
					hasLabels = True
					' Numeric tags and labels are written bare; anything else goes through
					' QuoteString.
					If CBool(IsNumeric(entries(rowIndex).Tags)) Then
						result = result & entries(rowIndex).Tags
					Else
						result = result & FormatHelpers.QuoteString(entries(rowIndex).Tags, False)
					End If
					result = result & StringTable2.GetText(180058)
					If entries(rowIndex).Labels <> "" Then
						If CBool(IsNumeric(entries(rowIndex).Labels)) Then
							result = result & entries(rowIndex).Labels
						Else
							result = result & FormatHelpers.QuoteString(entries(rowIndex).Labels, False)
						End If
					Else
						result = result & StringTable2.GetText(175844)
					End If
				End If
				' The row divider is added after every row but the last, including rows skipped
				' for an empty tag.
				If rowIndex < rowCount Then result = result & ValueModule.DefaultCode & StringTable2.GetText(50052)
			Next
			' A final divider is added only when at least one row had a tag; closing texts follow
			' in either case.
			result = result & If(hasLabels, ValueModule.DefaultCode & StringTable2.GetText(50052), "") & StringTable2.GetText(280157)
			result = result & StringTable2.GetText(36886)

		End If

	End Sub

	''' <summary>
	''' Scans from the end for the last marker character and keeps the text before it as the root.
	''' It is empty when no marker exists or the marker is the first character. names gets lastIndex
	''' + 1 entries, each the root, a fixed text and its index 0..lastIndex.
	''' </summary>
	Sub BuildNumberedNames(ByVal baseName As String, ByVal lastIndex As Integer, ByRef names() As String)
		Dim rootName As String
		Dim position, nameIndex As Integer

		rootName = ""

		'Strip off all but root. If no root, an empty string is returned
		For position = Len(baseName) To 1 Step -1
			If Mid(baseName, position, 1) = StringTable2.GetText(172067) Then
				If position > 1 Then
					rootName = Strings.Left(baseName, position - 1)
				Else
					rootName = ""
				End If
				Exit For
			End If
		Next

		ReDim names(lastIndex)
		For nameIndex = 0 To lastIndex
			names(nameIndex) = rootName & StringTable2.GetText(280182) & CStr(nameIndex)
		Next
		rootName = ""

	End Sub

	''' <summary>
	''' With nameFromDictionary set, only the name is written. Otherwise label, format, type, value
	''' label and transform are written in order. Any exception is swallowed, so a failure mid-way
	''' leaves the earlier cells written and the later ones unchanged.
	''' </summary>
	Sub WriteVarInfo(ByVal rowOfInfo As Integer, ByRef varInfo As StatTransferNative.NDBVarInfoType, ByVal nameFromDictionary As Boolean)

		'nameFromDictionary=TRUE when the NAME can come from a dictionary file, as is the case with
		'a text file name line

		'Move the values in struct into the appropriate column of the
		'spreadsheet.

		Try

			If nameFromDictionary Then
				'************************************** Step 1 **************************************

				'Return the dictionary names.
				ExportHelpers.ApplyCellChange(varInfo.Name, ImportSettings.VariableField.Column2, rowOfInfo)
				Exit Sub
			End If

			'************************************** Step 2 **************************************

			'Return the dictionary labels.
			ExportHelpers.ApplyCellChange(varInfo.Label, ImportSettings.VariableField.ColumnHeader2, rowOfInfo)

			'If the variable is declared as date, remove the date symbol from the
			'format so no date code will occur.
			If varInfo.DataType = 2 Then
				' varInfo is ByRef, so the replaced format is also seen by the caller.
				varInfo.Format = Replace(varInfo.Format, StringTable2.GetText(280187), StringTable2.GetText(280190))
			End If
			ExportHelpers.ApplyCellChange(varInfo.Format, ImportSettings.VariableField.Format2, rowOfInfo)

			'************************************** Step 3 **************************************

			ExportHelpers.ApplyCellChange(varInfo.DataType, ImportSettings.VariableField.ColumnSpan, rowOfInfo)

			'************************************** Step 4 **************************************

			If varInfo.DataType = 0 Then ExportHelpers.ApplyColumnCellType(rowOfInfo)

			'************************************** Step 5 **************************************

			'Return the Value Label.
			ExportHelpers.ApplyCellChange(varInfo.ValueLabel, ImportSettings.VariableField.Row2, rowOfInfo)

			'************************************** Step 6 **************************************

			'Return the Transform.
			ExportHelpers.ApplyCellChange(varInfo.Transform, ImportSettings.VariableField.Header2, rowOfInfo)

		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' filesOpen and environmentOpen record what was opened, so the cleanup at Exit_Sub closes only
	''' those, on success, on error and on exception alike.
	''' </summary>
	Private Sub LoadFileContents()

		Dim messageText As String
		Dim listCount As Integer
		Dim envHandle As Integer
		Dim environmentOpen As Integer
		Dim itemIndex As Integer
		Dim rowCount As Integer
		Dim filesOpen As Integer
		Dim loadError As System.Exception

		Try

			filesOpen = 0

			environmentOpen = 0
			envHandle = StatTransferNative.OpenEnvironment()
			environmentOpen = 1
			'----------------------------------------------------------------
			'1. OPEN DATABASE
			'----------------------------------------------------------------

			filesOpen = 0
			'Open the database
			If StatTransferNative.OpenInputFile(envHandle, ImportInfo.Type, StatTransferNative.ToCString(CStr(_filePath))) = -1 Then
				' The native call writes into a preallocated 255-character buffer; Trim removes
				' the leftover padding.
				messageText = Space(255)
				StatTransferNative.CopyErrorMsg(envHandle, messageText)
				messageText = Trim(messageText)
				System.Windows.Forms.Cursor.Current = Cursors.Default

				If Len(messageText) > 0 Then

					MsgBox(messageText)

				Else

					MsgBox(StringTable2.GetText(280193))

				End If
				HasError = True
				GoTo Exit_Sub
			End If
			filesOpen = 1
			' A default of 1 gives a file with neither members nor sheets a single pass through
			' the reading loop.
			listCount = 1
			_columnCount = 0

			'----------------------------------------------------------------
			'MAKE LIST OF SHEETS
			'----------------------------------------------------------------

			If StatTransferNative.FormatHasMembers(envHandle) Then

				'Build list of SQL TABLEs
				_tableCount = StatTransferNative.ReadMembers(envHandle)
				If _tableCount > 0 Then
					ReDim _tableNames(_tableCount - 1)
					For itemIndex = 0 To _tableCount - 1
						messageText = Space(256)
						StatTransferNative.GetMemberName(envHandle, itemIndex, messageText)
						_tableNames(itemIndex) = LineParser.CleanText(messageText)
					Next
					lstSheets.SelectionMode = SelectionMode.One
					listCount = _tableCount
				Else
					ImportInfo.HasTables = False
				End If
			End If
			If ImportInfo.HasSheets Then

				'Build list of SHEETs
				_selectedColumnIndex = StatTransferNative.GetWksNPages(envHandle)
				If _selectedColumnIndex > 0 Then
					ReDim _tableNames(_selectedColumnIndex - 1)
					For itemIndex = 0 To _selectedColumnIndex - 1
						messageText = Space(256)
						StatTransferNative.GetWksPageName(envHandle, itemIndex, messageText)
						_tableNames(itemIndex) = LineParser.CleanText(messageText)
					Next
					lstSheets.SelectionMode = SelectionMode.MultiExtended
					listCount = _selectedColumnIndex
				Else
					ImportInfo.HasSheets = False
				End If
			End If

			'*****************************************************************
			' THIS CODE LOOPS OVER SHEETS FOR THE PURPOSE OF FINDING WHICH
			' SHEETS/TABLES CAN BE COMPLETELY READ 
			'*****************************************************************
			ReDim _importColumnIndexes(listCount)
			_lookupCount = 0
			For itemIndex = 1 To listCount
				'Select the next sheet/table
				If ImportInfo.HasSheets Then
					StatTransferNative.SetWksPage(envHandle, itemIndex - 1)
				ElseIf _tableCount > 1 Then
					StatTransferNative.SetMember(envHandle, _tableNames(itemIndex - 1))
				End If
				'Get the rows in the sheet or table
				rowCount = StatTransferNative.ReadDict(envHandle)
				' Only items whose dictionary read returns rows are listed.
				' _importColumnIndexes(k) holds the 1-based item number shown at list position k -
				' 1.
				If rowCount > 0 Then

					_lookupCount = _lookupCount + 1
					_importColumnIndexes(_lookupCount) = itemIndex
					lstSheets.Items.Add(_tableNames(itemIndex - 1))
				End If

			Next

			If _lookupCount < 1 Then

				MsgBox(StringTable2.GetText(280258))
				HasError = True
				GoTo Exit_Sub
			End If

		Catch loadError
			' Any exception, including a failure to load the native library, is reported and then
			' falls through to the same cleanup.
			ReportMissingLibrary(loadError)
			HasError = True
			GoTo Exit_Sub
		End Try

Exit_Sub:
		'Bring down the database
		If filesOpen = 1 Then
			' A failed close sets HasError even when loading itself succeeded.
			If StatTransferNative.CloseFiles(envHandle) = -1 Then
				HasError = True
				System.Windows.Forms.Cursor.Current = Cursors.Default
				MsgBox(ReportSettings.Messages(485))
			End If
		End If
		If environmentOpen = 1 Then
			StatTransferNative.CloseEnvironment(envHandle)
			environmentOpen = 0
		End If
	End Sub

End Class
End Namespace
