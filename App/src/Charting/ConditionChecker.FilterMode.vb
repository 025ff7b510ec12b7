' Manages row filtering on the active chart form's data sheet. It clears row marks and styles,
' switches filter mode on or off, keeps the active cell on a visible row, tests one row's value
' against a value list or numeric range, and decides whether a row passes the sheet's row-filter
' settings. ResetRowStyles sets every row's Tag to False, and SetFilterMode hides rows whose Tag
' is True, so rows must be marked between those two calls. Filter definitions are loaded or saved
' through a file dialog that hands an open DataFile to ReadFilterFromStore or WriteFilterToStore.
' Those two methods use the same field order, so they must change together.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Module ConditionChecker

	''' <summary>
	''' Makes all SpdMax rows visible and reapplies column renderers. Then, for rows 1 to varNoMax,
	''' it restores the default back colour, clears the Tag mark, sets a regular header font and
	''' assigns oldColor, a Color left at its default value.
	''' </summary>
	Public Sub ResetRowStyles()
		Dim i As Integer

		'reset the visible property
		ExportHelpers.ShowStatus(StringTable2.GetText(519522), True, True)
		AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
		' Loop counters are 1-based while Rows is 0-based, hence i - 1.
		For i = 1 To ReportSettings.SpdMax
			AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).Visible = True
		Next i
		ApplyColumnRenderers()
		' Only rows up to varNoMax of the first evaluation context are restyled; later rows keep
		' their colours and Tag.
		Dim nv As Integer = AppContext.ChartFormFactory.ActiveForm().Context.EvalContexts(0).varNoMax

		Dim oldColor As System.Drawing.Color
		For i = 1 To nv
			' Status updates appear only on multiples of 1000, so a 2500-row pass reports at 1000
			' and 2000.
			If i Mod 1000 = 0 Then ExportHelpers.ShowStatus(StringTable2.GetText(519569) & CStr(i), False, False)
			AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).ResetBackColor()
			' Clearing Tag removes the mark that SetFilterMode uses to choose rows to hide.
			AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).Tag = False
			AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(i - 1).Font = New Font(AppContext.ChartFormFactory.ActiveForm().FpSpread1().Font, FontStyle.Regular)
			AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(i - 1).ForeColor = oldColor
			AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).ForeColor = oldColor
		Next i

	End Sub

	''' <summary>
	''' Quiet only suppresses the AppHelpers.Tick call; the rest of the work is the same either way.
	''' </summary>
	Public Sub SetFilterMode(ByVal filterOn As Boolean, Optional ByVal Quiet As Boolean = False)

		Dim saveLoadedFlag As Boolean = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag

		Dim i%, j%
		With AppContext.ChartFormFactory.ActiveForm()

			If Not Quiet Then
				AppHelpers.Tick()
			End If
			AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
			'Show an hour glass
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			If filterOn Then
				.Context.RowFilterOn = True
				' Hides rows 1 to rowNoMax whose Tag is True. Rows already hidden stay hidden, and
				' no row is made visible here.
				For i = 1 To .Context.EvalContexts(0).rowNoMax
					If AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).Tag = True Then
						AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(i - 1).Visible = False
					End If
				Next i
				' Hiding rows may leave the active cell on an invisible row, so it is moved
				' forward.
				EnsureActiveRowVisible()

				AppContext.ChartFormFactory.ActiveForm().FilterMenuItem().Checked = True
				CType(AppContext.ChartFormFactory.ActiveForm().FilterCheckBox(), System.Windows.Forms.CheckBox).Checked = True

				' The flag is set False and then put back to the value saved on entry, so it ends
				' unchanged.
				AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False
				AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = saveLoadedFlag
			Else
				.Context.RowFilterOn = False
				' Turning filtering off unhides all SpdMax rows, not just those up to rowNoMax.
				For j = 1 To ReportSettings.SpdMax
					AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(j - 1).Visible = True
				Next j

				AppContext.ChartFormFactory.ActiveForm().FilterMenuItem().Checked = False
				CType(AppContext.ChartFormFactory.ActiveForm().FilterCheckBox(), System.Windows.Forms.CheckBox).Checked = False

				AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False
				AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = saveLoadedFlag

			End If
			' FilterChanged is set only when the saved loaded flag is True; otherwise it keeps its
			' previous value.
			If AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = True Then
				.Context.FilterChanged = True
			End If
		End With
		AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
		' Remove the hour glass
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' If filtering is on and the active row is hidden, the method scans forward to the first
	''' visible row and activates it in the same column. If no visible row follows, the active cell
	''' stays where it is.
	''' </summary>
	Public Sub EnsureActiveRowVisible()

		With AppContext.ChartFormFactory.ActiveForm().DataSheet()

			' Is row filtering on?
			If AppContext.ChartFormFactory.ActiveForm().Context.RowFilterOn And .Rows(.ActiveRowIndex).Visible = False Then
				' Since the active row is invisible, let's make the first subsequent visible row active
				For vr = .ActiveRowIndex To ReportSettings.SpdMax - 1
					If .Rows(vr).Visible = True Then
						.SetActiveCell(vr, .ActiveColumnIndex)
						AppContext.ChartFormFactory.ActiveForm().UpdateStatusLabels()
						Exit For
					End If
				Next vr
			End If

		End With

	End Sub

	''' <summary>
	''' v is ByRef, so setting v.Row changes the caller's value. The row value passes through a
	''' late-bound Strings call before it is compared with s(1) to s(n); s(0) is ignored. For
	''' example, with s = {"", "A", "B"}, n = 2 and value "B", the result is True. With n &lt;= 0
	''' the result is never assigned, so it stays False. A missing value gives False, and VarNo
	''' &lt;= 0 gives True.
	''' </summary>
	Public Function MatchesValueList(ByRef i As Integer, ByRef v As ValueModule.ValueType, ByRef n As Integer, ByRef s() As String) As Boolean
		' Returns true if the variable is not defined yet,
		' or var i has an element in the string array s
		Dim saveValue As Object
		If v.VarNo > 0 Then
			v.Row = i
			saveValue = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {ExportHelpers.GetRowValue(v)}, Nothing, Nothing, Nothing)
			If v.IsMissing = False Then
				If n > 0 Then
					MatchesValueList = False
					For ii = 1 To n
						If [s](ii) = saveValue Then
							MatchesValueList = True
							Exit For
						End If
					Next ii
				End If
			Else
				MatchesValueList = False
			End If
		Else
			MatchesValueList = True
		End If
	End Function

	''' <summary>
	''' Each bound applies only when its flag equals 1, and both bounds are inclusive. With MinV =
	''' 2, MaxV = 5 and both flags 1, the value 5 passes and 5.1 fails. A missing value passes,
	''' unlike in MatchesValueList. The comparisons are late-bound on Object.
	''' </summary>
	Public Function MatchesRange(ByRef i As Integer, ByRef v As ValueModule.ValueType, ByRef MinV As Double, ByRef MinB As Integer, ByRef MaxV As Double, ByRef MaxB As Integer) As Boolean
		' Returns true if the variable is not defined yet,
		' or var i's value is in the MinV...MaxV range.
		Dim saveValue As Object
		MatchesRange = True
		If v.VarNo > 0 Then
			v.Row = i
			saveValue = ExportHelpers.GetRowValue(v)
			If v.IsMissing = False Then
				If MinB = 1 Then
					If saveValue < MinV Then MatchesRange = False
				End If
				If MaxB = 1 Then
					If saveValue > MaxV Then MatchesRange = False
				End If
			Else
				MatchesRange = True
			End If
		Else
			MatchesRange = True
		End If
	End Function

	''' <summary>
	''' Only IncludeRows can reject a row directly. Row i passes if it lies in any inclusive
	''' start–end range. With ranges 3–5 and 10–12, row 7 is rejected and row 11 passes. Zero ranges
	''' let every row through. ColumnFilteredRows defers to TryAdvance only when
	''' IncludeColumnFilters is set.
	''' </summary>
	Public Function PassesFilter(ByVal i%) As Boolean
		' Determines if a row should be excluded based upon row filters.
		' Returns True if the row should be included.
		Dim j%
		If ReportSettings.SheetState.FilterByRowActive Then
			Select Case ReportSettings.SheetState.FilterByRowType
			Case ImportSettings.ExportOption.ActiveCellsOnlyInRows
				Return True
			Case ImportSettings.ExportOption.ColumnFilteredRows
				If AppContext.ChartFormFactory.ActiveForm().Context.IncludeColumnFilters Then
					' Column filters are included with row filters
					Return TryAdvance(i)
				End If
				Return True
			Case ImportSettings.ExportOption.IncludeRows
				If ReportSettings.SheetState.FilterByRowIncludeNRanges > 0 Then
					For j = 1 To ReportSettings.SheetState.FilterByRowIncludeNRanges
						If i >= ReportSettings.SheetState.FilterByRowIncludeRowStart(j) And i <= ReportSettings.SheetState.FilterByRowIncludeRowEnd(j) Then
							Return True
						End If
					Next j
					Return False
				Else
					Return True
				End If
			Case Else
				Return True
			End Select
		End If
		Return True
	End Function

	''' <summary>
	''' On OK, the method opens the chosen file for input and reads the filter into k. Any exception
	''' shows an error naming only the file. In that case k may already hold the fields read before
	''' the failure.
	''' </summary>
	Public Sub LoadFilterFromFile(ByRef k As ImportSettings.FilterType)
		'Displays a dialog form and also reads the filters from a file.

		Dim d = New System.Windows.Forms.OpenFileDialog
		Dim ff As New DataFile
		Dim ex As System.Exception

		With d
			.InitialDirectory = ""
			.Title = StringTable2.GetText(519805)
			.Filter = StringTable2.GetText(519862)
			.DereferenceLinks = True
			.AddExtension = True
			.CheckFileExists = True
			.AutoUpgradeEnabled = True
			.FileName = ""


			If d.ShowDialog = System.Windows.Forms.DialogResult.OK Then
				Try
					Dim b As Boolean = ff.Open(FileHelpers.StorageFormat.Input, d.FileName, False)
					ReadFilterFromStore(k, ff)
				Catch ex
					MessageBox.Show(StringTable2.GetText(519951) & FormatHelpers.FileNameOnly(d.FileName, False), StringTable2.GetText(520008), MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			End If
		End With
		' Closing only when the file is open avoids closing after a cancelled dialog or a failed
		' open.
		If ff._isOpen Then
			Dim ioStat As Boolean = ff.Close()
		End If
	End Sub

	Public Sub SaveFilterToFile(ByRef k As ImportSettings.FilterType)
		'Displays a dialog form and then saves the filters to a file.

		Dim d = New System.Windows.Forms.SaveFileDialog
		Dim ff = New DataFile
		Dim ex As Exception

		With d
			.InitialDirectory = ""
			.Title = StringTable2.GetText(520045)
			.Filter = StringTable2.GetText(519862)
			.DereferenceLinks = True
			.AddExtension = True
			.AutoUpgradeEnabled = True
			.OverwritePrompt = True


			.FileName = ""

			If d.ShowDialog = System.Windows.Forms.DialogResult.OK Then
				Try
					' A False result from Open shows an error without writing. The success message
					' appears only after every field is written.
					If ff.Open(FileHelpers.StorageFormat.Output, d.FileName, False) Then
						WriteFilterToStore(k, ff)
						MessageBox.Show(StringTable2.GetText(520084) & FormatHelpers.FileNameOnly(d.FileName, False), StringTable2.GetText(520145), MessageBoxButtons.OK, MessageBoxIcon.Information)
					Else
						MessageBox.Show(StringTable2.GetText(520170) & FormatHelpers.FileNameOnly(d.FileName, False) & StringTable2.GetText(520233), StringTable2.GetText(520294), MessageBoxButtons.OK, MessageBoxIcon.Error)
					End If
				Catch ex
					MessageBox.Show(StringTable2.GetText(520170) & FormatHelpers.FileNameOnly(d.FileName, False), StringTable2.GetText(520294), MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			End If
			Dim ioStat As Boolean = ff.Close()
		End With
	End Sub

	''' <summary>
	''' The fields are read in exactly the order WriteFilterToStore writes them. Reading stops at
	''' NumConditions, so the count must come before the conditions.
	''' </summary>
	Public Sub ReadFilterFromStore(ByRef f As ImportSettings.FilterType, ByVal ff As DataFile)
		' Read file for filter definition
		f.ConditionCombineType = ff.ReadInteger()
		f.Statement = ff.ReadText()
		f.NumConditions = ff.ReadInteger()
		' ReDim to NumConditions gives indices 0 to N. Conditions use 1 to N, and slot 0 stays
		' unused.
		ReDim f.Conditions(f.NumConditions)
		For i = 1 To f.NumConditions
			With f.Conditions(i)
				.VarName = ff.ReadText()
				.ConditionType = ff.ReadInteger()
				.ListLogic = ff.ReadInteger()
				' Reads pass False as the second ReplaceDelimiters argument, and writes pass True.
				' ListValues alone passes True as the third argument, on both sides.
				.ListValues = ExportHelpers.ReplaceDelimiters(ff.ReadText(), False, True)
				.RangeLogic1 = ff.ReadInteger()
				.RangeLogic2 = ff.ReadInteger()
				.RangeValue1 = ExportHelpers.ReplaceDelimiters(ff.ReadText(), False, False)
				.RangeValue2 = ExportHelpers.ReplaceDelimiters(ff.ReadText(), False, False)
				.RangeCombineType = ff.ReadInteger()
				.AdvancedString = ExportHelpers.ReplaceDelimiters(ff.ReadText(), False, False)
				.ConditionString = ExportHelpers.ReplaceDelimiters(ff.ReadText(), False, False)
				.ConditionComplete = ff.ReadBoolean()
			End With
		Next
	End Sub

	''' <summary>
	''' Enum fields are written as integers so that ReadFilterFromStore can restore them with
	''' ReadInteger.
	''' </summary>
	Public Sub WriteFilterToStore(ByRef f As ImportSettings.FilterType, ByVal ff As DataFile)
		ff.WriteValue(CInt(f.ConditionCombineType))
		ff.WriteValue(f.Statement)
		ff.WriteValue(f.NumConditions)
		For i = 1 To f.NumConditions
			With f.Conditions(i)
				ff.WriteValue(.VarName)
				ff.WriteValue(CInt(.ConditionType))
				ff.WriteValue(CInt(.ListLogic))
				ff.WriteValue(ExportHelpers.ReplaceDelimiters(.ListValues, True, True))
				ff.WriteValue(CInt(.RangeLogic1))
				ff.WriteValue(CInt(.RangeLogic2))
				ff.WriteValue(ExportHelpers.ReplaceDelimiters(.RangeValue1, True, False))
				ff.WriteValue(ExportHelpers.ReplaceDelimiters(.RangeValue2, True, False))
				ff.WriteValue(CInt(.RangeCombineType))
				ff.WriteValue(ExportHelpers.ReplaceDelimiters(.AdvancedString, True, False))
				ff.WriteValue(ExportHelpers.ReplaceDelimiters(.ConditionString, True, False))
				ff.WriteValue(.ConditionComplete)
			End With
		Next
	End Sub

End Module
End Namespace
