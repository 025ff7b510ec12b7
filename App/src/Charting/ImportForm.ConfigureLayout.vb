' Sets up and runs an import dialog that previews a data file before it is loaded. On load,
' ConfigureLayout hides every optional panel, builds the preview grid and then shows the panels
' that fit ImportInfo.Type, growing the form to make room. Text imports reset their options and
' run ReadPreviewLines, which fills the raw-text preview and guesses a delimiter, before LoadFile.
' Other types call LoadFile and then ApplyLayout. On close, the fixed-width format and the
' encoding choice are written back to ReportSettings and saved. _firstDataRow, _activePane,
' _linesRead and _dataRows carry state between these steps.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Charting
	Partial Friend NotInheritable Class ImportForm
		Inherits System.Windows.Forms.Form
#Region "Form-level variables"

#End Region

		Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

			' ConfigureLayout runs first because it fixes the pane sizes, _firstDataRow and
			' _activePane before any file data is read.
			ConfigureLayout()

			Select Case ImportInfo.Type
				' For the three text types the options are reset: no row of variable names (0),
				' one line per observation, the default delimiter and the last saved fixed format.
				' ReadPreviewLines may then replace Delimiter for delimited files before LoadFile
				' runs.
				Case ValueModule._FileList.ASCII_CSV, ValueModule._FileList.ASCII_Fixed, ValueModule._FileList.ASCII_Delimited
					'Import options
					ImportInfo.VarNamesRow = 0
					ImportInfo.LinesPerObs = 1
					ImportInfo.Delimiter = ValueModule.DefaultCode
					ImportInfo.FixedTextFileFormat = ReportSettings.FixedTextFileFormat

					ReadPreviewLines()
					LoadFile()
				Case Else
					LoadFile()
					ApplyLayout(False)
			End Select

			DpiScaler.ScaleForm(Me, False)
			AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOwner, AppContext.ChartFormFactory.ActiveForm, Me)

			' This flag turns True only at the very end of load, after the grid has been filled.
			_isGridEditable = True

		End Sub

		''' <summary>
		''' Runs on any close, finished or cancelled. The fixed format is saved only for fixed-width
		''' imports. The encoding index is saved only when the encoding panel was in use.
		''' </summary>
		Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
			If ImportInfo.Type = ValueModule._FileList.ASCII_Fixed Then
				ReportSettings.FixedTextFileFormat = ImportInfo.FixedTextFileFormat
				DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(175044), StringTable2.GetText(275661), ReportSettings.FixedTextFileFormat, True)
			End If
			If ImportInfo.NeedsEncoding Then
				ReportSettings.EncodingIndex = EncodingComboBox.SelectedIndex
				DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(175044), StringTable2.GetText(275696), CStr(ReportSettings.EncodingIndex), True)
			End If
		End Sub

		Private Sub ConfigureLayout()

			' The base size is 900 wide by 350 plus the Cancel button height. Each import-type
			' branch below adds height for the panels it shows.
			Me.Height = 350 + btnCancel.Height
			Me.Width = 900

			OptionsFrame.Visible = False
			OptionsPicture.Visible = False
			pnlFieldWidths.Visible = False
			pnlDelimiter.Visible = False
			pnlSheets.Visible = False
			BrowsePanel.Visible = False
			pnlEncoding.Visible = False
			FileFormatFrame.Visible = False
			pnlFirstLine.Visible = False
			FixedByPositionFrame.Visible = False

			pnlFirstLine.Dock = System.Windows.Forms.DockStyle.Fill

			ImportSpreadPanel.Enabled = False

			_rowHeaderRenderer = AppContext.ChartFormFactory.ActiveForm.ECRHR2

			Dim checkBoxType As CheckBoxCellType
			Dim comboType As ComboBoxCellType
			Dim i As Integer

			With _rowHeaderRenderer
				' Setting the selected colours to the normal ones means a selected header cell
				' looks the same as an unselected one.
				.SelectedActiveBackgroundColor = .NormalBackgroundColor
				.SelectedBackgroundColor = .NormalBackgroundColor
				.SelectedGridLineColor = .NormalGridLineColor
			End With

			checkBoxType = New CheckBoxCellType
			With checkBoxType
				.FocusRectangle = CType(2, FarPoint.Win.FocusRectangle)
				.TextAlign = CType(3, FarPoint.Win.ButtonTextAlign)
				.TextTrue = StringTable2.GetText(275725)
				.TextFalse = StringTable2.GetText(275732)
				' Pictures 0 and 2 show the not-accepted image and 1 and 3 the accepted image,
				' each scaled to 40 percent.
				.Picture(0) = DpiScaler.ResizeImage(ImageResources.License_NotAccepted, 0.4, True)
				.Picture(1) = DpiScaler.ResizeImage(ImageResources.License_Accepted, 0.4, True)
				.Picture(2) = DpiScaler.ResizeImage(ImageResources.License_NotAccepted, 0.4, True)
				.Picture(3) = DpiScaler.ResizeImage(ImageResources.License_Accepted, 0.4, True)
			End With

			comboType = New ComboBoxCellType
			With comboType
				.Items = New String() {StringTable2.GetText(24269), StringTable2.GetText(45174), StringTable2.GetText(275737)}
			End With

			PreviewSpread.Skin = AppContext.ChartFormFactory.ActiveForm.FpSpread1.Skin

			With PreviewSheet
				.DefaultStyle.Font = PreviewSpread.Font
				.ColumnHeader.DefaultStyle.Renderer = _rowHeaderRenderer
				.RowHeader.DefaultStyle.Renderer = _rowHeaderRenderer
				.DefaultStyle.CellType = AppContext.ChartFormFactory.ActiveForm.ColumnCell
				.Rows.Default.Height = DpiScaler.ScaleHeight(22)
				.ColumnHeader.Rows(0).Font = New System.Drawing.Font(PreviewSpread.Font, System.Drawing.FontStyle.Bold)
				' Rows 0 and 1 are the frozen, editable option rows. Rows 2 to 51 are locked
				' preview rows labelled 1 to 50. For example, i = 3 labels row 2 as "1", and i =
				' 52 labels row 51 as "50".
				.RowCount = 52

				.FrozenRowCount = 2

				For i = 3 To .RowCount
					.Rows(i - 1).Label = CStr(i - 2)
					.Rows(i - 1).Locked = True
				Next i

				.Rows(0).CellType = checkBoxType
				.Rows(0).HorizontalAlignment = CellHorizontalAlignment.Center
				.Rows(0).BackColor = System.Drawing.Color.LightYellow
				.Rows(0).ForeColor = System.Drawing.Color.Black
				.RowHeader.Cells(0, 0).Font = New System.Drawing.Font(PreviewSpread.Font, _
																System.Drawing.FontStyle.Bold)
				.RowHeader.Cells(0, 0).ForeColor = System.Drawing.Color.DarkGreen

				.Rows(1).CellType = comboType
				' With EditorValue set to Index, the combo cells hold the chosen item's position
				' (0 to 2) rather than its text.
				comboType.EditorValue = EditorValue.Index
				.Rows(1).BackColor = System.Drawing.Color.LightYellow
				.Rows(1).HorizontalAlignment = CellHorizontalAlignment.Center
				.RowHeader.Cells(1, 0).Font = New System.Drawing.Font(PreviewSpread.Font, _
																System.Drawing.FontStyle.Bold)
				.RowHeader.Cells(1, 0).ForeColor = System.Drawing.Color.DarkGreen
			End With

			' These are the defaults. Both text-file branches below lower _firstDataRow to 1.
			_firstDataRow = 2
			_columnCount2 = 3

			Me.Text = StringTable2.GetText(275754) & ImportInfo.Name(3) & StringTable2.GetText(177008)

			FileFormatFrame.LabelText = StringTable2.GetText(275789) & FormatHelpers.FormatFileName(ImportInfo.Name(6), False) & StringTable2.GetText(275812)

			pnlFirstLine.LabelText = StringTable2.GetText(275789) & FormatHelpers.FormatFileName(ImportInfo.Name(6), False) & StringTable2.GetText(275845)

			Select Case ImportInfo.Type
				Case ValueModule._FileList.ASCII_Fixed, ValueModule._FileList.ASCII_Delimited
					FileTypeFrame.LabelText = StringTable2.GetText(275880)
					pnlFieldWidths.Visible = True
					pnlDelimiter.Visible = True
					pnlFirstLine.Visible = True

					pnlDelimiter.LabelText = StringTable2.GetText(275925)

					FixedFormatTextBox.Text = ReportSettings.FixedTextFileFormat
					FixedFormatNoteLabel.Text = StringTable2.GetText(275976)
					btnRefresh.Enabled = False

					' Fixed and delimited files show both the field-width and delimiter panels, so
					' both heights plus 200 scaled pixels are added.
					Me.Height += DpiScaler.ScaleHeight(200) + pnlFieldWidths.Height + pnlDelimiter.Height

					Me.AcceptButton = btnNext

					_firstDataRow = 1
				Case ValueModule._FileList.ASCII_CSV
					FileTypeFrame.LabelText = StringTable2.GetText(276434)

					pnlDelimiter.Visible = True
					pnlFirstLine.Visible = True

					pnlDelimiter.LabelText = StringTable2.GetText(276497)
					Me.Height += DpiScaler.ScaleHeight(200) + pnlDelimiter.Height
					Me.AcceptButton = btnNext
					_firstDataRow = 1

				Case Else
					FileFormatFrame.Visible = True
					pnlEncoding.Visible = False
					NoteFrame.Visible = False

					FileTypeFrame.LabelText = StringTable2.GetText(276534)

					' Files with tables or sheets show a list to pick from. Finish stays disabled
					' and Enter triggers View Data instead.
					If ImportInfo.HasTables Or ImportInfo.HasSheets Then
						pnlSheets.Visible = True
						btnFinish.Enabled = False ' until a table or sheet is available

						Me.AcceptButton = btnViewData
						lstSheets.ColumnWidth = CInt(lstSheets.ClientSize.Width / 4)
						If ImportInfo.HasTables Then
							TableListLabel.Text = StringTable2.GetText(276595)
							SheetCountBox.Visible = False
							GraphsBox.Visible = False

							' The table list hides two boxes, so the panel shrinks by 35 and the
							' form grows by twice the reduced height. A sheet list instead adds
							' 1.6 times the height; for example, a 200-pixel panel adds 320.
							pnlSheets.Height -= 35
							Me.Height += 2 * pnlSheets.Height
						Else
							TableListLabel.Text = StringTable2.GetText(276662)
							SheetCountBox.Visible = True
							GraphsBox.Visible = True
							Me.Height = CInt(Me.Height + 1.6 * pnlSheets.Height)
						End If

					Else
						'if not tables or sheets
						Me.Height += BrowsePanel.Height + 230
					End If
			End Select

			' This runs after the Select, so it can re-show the encoding panel that the Case Else
			' branch hid.
			If ImportInfo.NeedsEncoding Then
				LoadComboItems()
				pnlEncoding.Visible = True
			End If

			_activePane = _firstDataRow

		End Sub

		''' <summary>
		''' Reads up to 200 lines into a 1-based array, leaving index 0 unused, and replaces one
		''' text with another in each line. Any error is reported to the user and sets HasError.
		''' </summary>
		Private Sub ReadPreviewLines()

			Dim lines() As String
			Dim zline As String
			Dim i As Integer
			Dim j As Integer

			Try
				_dataReader.Open(FileHelpers.StorageFormat.PlainText, _filePath, False)

				zline = ""
				ReDim lines(200)

				' For an empty file the loop is skipped. The padding below then raises _linesRead
				' to at least 2, so the joins and the delimiter test always have a line to use.
				If Not _dataReader.EndOfFile() Then
					For i = 1 To 200
						_dataReader.ReadLine(zline)
						zline = Replace(zline, StringTable2.GetText(171779), StringTable2.GetText(276737))
						lines(i) = zline
						_linesRead = i
						_lastLineIndex = i

						If _dataReader.EndOfFile() Then
							Exit For
						End If
					Next i
				End If
				While _linesRead < 2
					lines(_linesRead + 1) = StringTable2.GetText(175687)
					_linesRead = _linesRead + 1
				End While

				' The grid preview is capped at MaxPreviewRows, even though up to 200 lines are
				' read.
				_dataRows = MathHelper.Min(_linesRead, MaxPreviewRows)

				For j = 1 To _linesRead - 1
					DataFileTextBox.Text &= lines(j) & StringTable2.GetText(175687)
				Next j
				DataFileTextBox.Text &= lines(_linesRead)

				' The delimiter is guessed from the last line read only, and the first match wins.
				' The order is: the replacement text (which marks where the original text was),
				' the default code, then 37146, 50052 and 76844. If none match, Delim2 is checked
				' and the delimiter is left empty.
				If ImportInfo.Type = ValueModule._FileList.ASCII_Delimited Then
					If InStr(lines(_linesRead), StringTable2.GetText(276737)) <> 0 Then
						Delim3.Checked = True
						ImportInfo.Delimiter = StringTable2.GetText(171779)
					ElseIf InStr(lines(_linesRead), ValueModule.DefaultCode) <> 0 Then
						' The default code shares Delim1 with text 76844 when the two are equal;
						' otherwise it uses Delim0.
						If ValueModule.DefaultCode = StringTable2.GetText(76844) Then
							Delim1.Checked = True
						Else
							Delim0.Checked = True
						End If
						ImportInfo.Delimiter = ValueModule.DefaultCode
					ElseIf InStr(lines(_linesRead), StringTable2.GetText(37146)) <> 0 Then
						Delim0.Checked = True
						ImportInfo.Delimiter = StringTable2.GetText(37146)
					ElseIf InStr(lines(_linesRead), StringTable2.GetText(50052)) <> 0 Then
						Delim4.Checked = True
						ImportInfo.Delimiter = StringTable2.GetText(50052)
					ElseIf InStr(lines(_linesRead), StringTable2.GetText(76844)) <> 0 Then
						Delim1.Checked = True
						ImportInfo.Delimiter = StringTable2.GetText(76844)
					Else
						Delim2.Checked = True
						ImportInfo.Delimiter = ""
					End If
				End If

			Catch ex As Exception
				' The preview text is replaced and the cursor is reset before the message shows
				' the error number and its description.
				DataFileTextBox.Text = StringTable2.GetText(276740)
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & StringTable2.GetText(50052) & ErrorToString(Err.Number), MsgBoxStyle.OkOnly)
				HasError = True
			End Try

			' This sits after the Try block, so the reader is closed on both the normal path and
			' the caught-error path.
			_dataReader.Close()
		End Sub
	End Class
End Namespace
