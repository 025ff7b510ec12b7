Namespace Charting

Partial Friend NotInheritable Class ImportForm
	Inherits Form

	'Variable holding header information

	'File reading variables

	'Indicates a fatal error


	Private Sub ImportTable(ByVal fileName As String, ByRef blockNumber As Integer, ByVal pass As Integer, ByVal preview As Boolean)
		Dim handle As Integer
		Dim envOpen As Integer
		Dim columnIndex As Integer
		Dim fileOpen As Integer
		Dim varIndex As Integer
		Dim readStatus, varNum, numVars As Integer
		Dim dateMode As Integer
		Dim cellText As String
		Dim openResult As Integer

		Try

			'Set up a file reader structure
			envOpen = 0
			handle = StatTransferNative.OpenEnvironment()
			StatTransferNative.UseGFormat(handle, 1)
			StatTransferNative.SetWksReadMode(handle, 2)


			StatTransferNative.SetWksNameRow(handle, 1, 0)
			envOpen = 1

			fileOpen = 0

			openResult = StatTransferNative.OpenInputFile(handle, 7, StatTransferNative.ToCString(fileName))
			If openResult <> 0 Then
				System.Windows.Forms.Cursor.Current = Cursors.Default
				If preview = True Then
					MsgBox(StringTable2.GetText(280750) & FormatHelpers.ShortFileName(fileName, False) & StringTable2.GetText(280779), MsgBoxStyle.OkOnly, StringTable2.GetText(280834))
				End If
				If pass = 0 Then
					HasError = True
				End If
				Exit Try
			End If
			fileOpen = 1
			StatTransferNative.SetWksUseNullCol(handle, 1)
			StatTransferNative.SetWksMinStrWidth(handle, 255)

			numVars = StatTransferNative.ReadDict(handle)
			If numVars <= 0 Then
				System.Windows.Forms.Cursor.Current = Cursors.Default
				MsgBox(StringTable2.GetText(280859))
				HasError = True
				Exit Try
			End If


			For varNum = 1 To numVars
				varIndex = varNum - 1

				StatTransferNative.SetVarSelect(handle, varIndex, 1)
			Next


			StatTransferNative.SetWksRetNullRows(handle, 1)

			For varNum = 1 To numVars
				varIndex = varNum - 1
				StatTransferNative.SetDictVarToString(handle, varIndex, 255)
			Next

			_rowCount = StatTransferNative.GetWksStartRow(handle) - 1

			StatTransferNative.InitReadOnly(handle)

			If CDate(StringTable2.GetText(280484)).ToOADate = 36436 Then
				dateMode = 1
			Else
				dateMode = 0
			End If

			If pass = 0 Then
				numVars = 6
			End If
			If preview = False Then
				If pass = 1 Then
					AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
				End If
				Do
					' Get new line, if any
					readStatus = StatTransferNative.ReadRecord(handle)

					If readStatus = 0 Then
						_rowCount = _rowCount + 1 ' Count the n observations
						If (_rowCount Mod 100) = 0 And pass = 1 Then
							ShowStatus(_statusPrefix & StringTable2.GetText(280944) & CStr(blockNumber) & StringTable2.GetText(280973) & CStr(_rowCount))
						End If
						If pass = 0 And _rowCount = 1 Then
							cellText = ReadCell(handle, 10)
							_blockCount = CInt(cellText)
							If ImportInfo.NumVarsToImport = 0 Then
								ImportInfo.NumVarsToImport = _blockCount * 256
								ReDim ImportInfo.ImportVar(ImportInfo.NumVarsToImport)
								For varNum = 1 To ImportInfo.NumVarsToImport
									ImportInfo.ImportVar(varNum) = varNum
								Next
							End If
							AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(ImportInfo.NumVarsToImport, 256)
						ElseIf pass = 0 AndAlso _rowCount > _blockCount * 256 Then
							Exit Do
						End If
						If pass = 1 Then
							AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(_rowCount, 1000)
						Else
							columnIndex = Array.IndexOf(ImportInfo.ImportVar, _rowCount)
						End If
						'Go through observations
						If ImportInfo.ImportVar.Contains(_rowCount) = True Or pass = 1 Then
							For varNum = 1 To numVars
								'Go through variables
								If ImportInfo.ImportVar.Contains(((blockNumber - 1) * 256) + varNum) = True Or pass = 0 Then
									varIndex = varNum - 1
									cellText = ReadCell(handle, varIndex, dateMode)
									If pass = 0 Then
										'Header information
										If varNum = 1 Then
											ExportHelpers.ApplyCellChange(cellText, ImportSettings.VariableField.Column2, columnIndex)

										ElseIf varNum = 2 Then
											ExportHelpers.ApplyCellChange(cellText, ImportSettings.VariableField.ColumnHeader2, columnIndex)

										ElseIf varNum = 3 Then
											ExportHelpers.ApplyCellChange(cellText, ImportSettings.VariableField.Header2, columnIndex)

										ElseIf varNum = 4 Then

											If GetColumnKind(columnIndex) = ValueModule.DataKind.Date2 Then
												cellText = Replace(cellText, StringTable2.GetText(280187), StringTable2.GetText(280190), 1, -1, CompareMethod.Binary)
											End If

											ExportHelpers.ApplyCellChange(cellText, ImportSettings.VariableField.Format2, columnIndex)

										ElseIf varNum = 5 Then
											ExportHelpers.ApplyCellChange(GetColumnKind(columnIndex), ImportSettings.VariableField.ColumnSpan, columnIndex)
											If GetColumnKind(columnIndex) = ValueModule.DataKind.Ascending2 Then ExportHelpers.ApplyColumnCellType(columnIndex)

										ElseIf varNum = 6 Then
											ExportHelpers.ApplyCellChange(cellText, ImportSettings.VariableField.Row2, columnIndex)
										End If
									Else
										'Import actual data

										If cellText <> "" Then
											columnIndex = Array.IndexOf(ImportInfo.ImportVar, ((blockNumber - 1) * 256) + varNum)
											ExportHelpers.SetCellValue(cellText, _rowCount, columnIndex)
										End If
									End If
								End If
							Next
						End If
					End If
				Loop While readStatus = 0 ' While not done
				ShowStatus(_statusPrefix & StringTable2.GetText(280944) & CStr(blockNumber) & StringTable2.GetText(280986))
			Else
				Do
					readStatus = StatTransferNative.ReadRecord(handle)

					If readStatus = 0 Then
						_rowCount = _rowCount + 1 ' count the number of observations
						If pass = 0 And _rowCount = 1 Then
							cellText = ReadCell(handle, 10)
							_blockCount = CInt(cellText)
							ReDim _variables(_blockCount * 256)
						ElseIf pass = 0 AndAlso _rowCount > _blockCount * 256 Then
							Exit Do
						End If
							For varNum = 1 To numVars
								'Go through variables
								varIndex = varNum - 1
								cellText = ReadCell(handle, varIndex, dateMode)

								If cellText <> "" Then
								If pass = 0 Then
									'Header information
									If varIndex = 0 Then
										_variables(_rowCount).Name = cellText
										varNum = 4
									ElseIf varIndex = 4 Then
										If IsNumeric(cellText) Then _variables(_rowCount).DataType = CType(CInt(cellText) + 10, ValueModule.ColumnType)
										Exit For
									End If
								Else
									'Import actual data
									If IsNumeric(cellText) Then
										_cellData(_rowCount, ((blockNumber - 1) * 256) + varNum) = cellText
									Else
										_cellData(_rowCount, ((blockNumber - 1) * 256) + varNum) = cellText
									End If
									End If
								End If
							Next
						End If
					Loop While readStatus = 0 And (pass = 0 OrElse _rowCount < MaxPreviewRows)

					If pass = 0 Then
						_columnCount = _variables.GetUpperBound(0)

					Else
						_dataRows = MathHelper.MinOf(MaxPreviewRows, _rowCount)
					End If
				End If

		Catch ex As Exception
			ReportMissingLibrary(ex)
			HasError = True
		End Try

		'Clean-up
		If fileOpen = 1 Then
			'Must close it
			If StatTransferNative.CloseFiles(handle) = -1 Then
				HasError = True
				System.Windows.Forms.Cursor.Current = Cursors.Default
				MsgBox(ReportSettings.Messages(485))
			End If
		End If

		If envOpen = 1 Then
			StatTransferNative.CloseEnvironment(handle)
			envOpen = 0
		End If


	End Sub


	Friend Function ReadCell(ByVal handle As Integer, ByVal varIndex As Integer, Optional ByVal dateMode As Integer = 0) As String 'Extract a value from a read buffer
		Dim length As Integer
		Dim text As String

		Dim buffer(32000) As Byte

		length = StatTransferNative.CopyVarDataStr(handle, varIndex, buffer)

		ReDim Preserve buffer(length - 1)
		If length > 0 Then
			text = StatTransferNative.FromCString(buffer)
			text = LineParser.CleanText(text)
			If dateMode = 1 Then
				If IsNumeric(text) Then
				Else
					Dim parts(1) As String
					Dim partCount As Integer
					partCount = LineParser.GetColumnCount(text, StringTable2.GetText(175667), parts)
					If partCount = 3 Then
						Dim swapped As String
						swapped = Trim(parts(2)) & StringTable2.GetText(175667) & Trim(parts(1)) & StringTable2.GetText(175667) & Trim(parts(3))
						If ExportHelpers.IsDateText(swapped) Then
							text = swapped
						End If
					End If
				End If
			End If

		Else
			text = ""
		End If
		ReadCell = text


	End Function


	Private Sub BuildTableList()


		If ImportInfo.NumTablesImported > 0 Then
			Dim tableCount As Integer
			tableCount = ImportInfo.NumTablesImported
			ReDim ImportInfo.TablesImported(tableCount - 1)
			ImportInfo.NumTablesImported = 0
			For tableNum = 1 To tableCount
				'If is a numeric then do nothing
				If IsNumeric(ImportInfo.TablesImportedName(tableNum - 1)) Then
					'Check if num value is a valid table
					If CInt(ImportInfo.TablesImportedName(tableNum - 1)) <= _importColumnIndexes(_lookupCount) Then
						ImportInfo.TablesImported(ImportInfo.NumTablesImported) = CInt(ImportInfo.TablesImportedName(tableNum - 1))
						ImportInfo.NumTablesImported = ImportInfo.NumTablesImported + 1
					End If
				Else
					For lookupNum = 1 To _lookupCount
						If UCase(_tableNames(_importColumnIndexes(lookupNum) - 1)) = UCase(ImportInfo.TablesImportedName(tableNum - 1)) Then
							ImportInfo.TablesImported(ImportInfo.NumTablesImported) = lookupNum
							ImportInfo.NumTablesImported = ImportInfo.NumTablesImported + 1
						End If
					Next
				End If
			Next

			If ImportInfo.NumTablesImported = 0 Then
				ImportInfo.NumTablesImported = ImportInfo.NumTablesImported + 1
				ImportInfo.TablesImported(0) = 1
			End If

			ReDim Preserve ImportInfo.TablesImported(ImportInfo.NumTablesImported - 1)
		End If
	End Sub


	Private Sub OnEncodingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EncodingComboBox.SelectedIndexChanged

		If ImportInfo.NeedsEncoding = True Then
			Dim selected As String
			selected = EncodingComboBox.SelectedItem.ToString
			ImportInfo.UseCustomEncoding = InStr(selected, StringTable2.GetText(63750)) = 0
			ImportInfo.CustomEncoding = ""
			If ImportInfo.UseCustomEncoding = True Then
				ImportInfo.CustomEncoding = StatTransferNative.GetEncodingName(selected)
			End If

			If _isGridEditable = True Then
				LoadFile()
				ApplyLayout(False)
				_hasPendingChanges = False
			End If
		End If
	End Sub


End Class
End Namespace
