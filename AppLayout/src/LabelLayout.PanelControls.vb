' Helpers for a layout panel and the item array behind it. UpdatePanelControls copies each item's
' first value into the matching textbox, combobox, checkbox or radio control, chosen by the item's
' Type code, and can reload the results view. UpdateTrialDisable sets an item's TrialDisable flag
' from the procedure's range kind. ApplyTrialDefault then reads that flag to store a default level
' in SharedState, and SetRowState greys out or enables the row to match it. Other routines rewrite
' formula and token strings, either complementing proportions or swapping numbered delimiters for
' SharedState.SourceFileName.
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module LabelLayout

#Region "Communication with PASS_GUI"


	''' <summary>
	''' Items and controls are indexed from 1 to count with the same index, so items(itemNo) fills
	''' the controls at itemNo. IsFilling stays True for the whole fill and is reset only at the
	''' end.
	''' </summary>
	Public Sub UpdatePanelControls(ByRef items() As SharedTypes.PanelObjType, ByRef count As Integer, ByRef panel As BRAVATRO.PanelFrm)
		Dim tabNo, itemNo, otherTab As Integer
		With panel
			.IsFilling = True
			' Every tab is enabled while filling, and the loop near the end disables all tabs
			' except the active one again.
			For tabNo = 1 To .NumTabs
				.LayoutPanel1(tabNo).Enabled = True 'We want to be able to write to all Text/Combo/Radio/Checkboxes on the Panel
			Next tabNo

			For itemNo = 1 To count 'fill panel display with values currently in memory
				' On Error Resume Next is inside the loop, so a failed conversion or a missing
				' control skips only that statement, and the fill goes on with the next one.
				On Error Resume Next
				Select Case items(itemNo).Type
					Case 0, 30
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					Case 1, 40, 42, 70
						.Combobox1(itemNo).SelectedIndex = CType(items(itemNo).V(0), Integer)
					Case 2
						.Checkbox1(itemNo).Checked = CType(items(itemNo).V(0), Boolean)
						' The cycle runs only before the panel has started and only when the
						' stored value is False. Setting an unchecked box to False again changes
						' nothing and so raises no change event.
						If (Not panel.IsStarted) Then
							If .Checkbox1(itemNo).Checked = False Then
								.Checkbox1(itemNo).Checked = True
								.Checkbox1(itemNo).Checked = False 'cycle the checked value so that the checkbox's change handling runs
							End If
						End If
					Case 3, 8, 9, 10, 11, 12, 32, 43, 44, 45, 80, 83
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					Case 33
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					Case 4, 41, 81, 82
						If Len(items(itemNo).V(0)) = 0 Then
							'if the stored combobox string is empty, clear the combobox text
							.Combobox1(itemNo).Text = ResourceStrings.Lookup(78786)
							.Combobox1(itemNo).Text = ""
						Else
							.Combobox1(itemNo).Text = CType(items(itemNo).V(0), String)
						End If
					Case 5, 13, 31, 49
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					' These types and 16, 18, 19, 20, 23, 34, 35 and 36 match a case but do
					' nothing, so their controls keep whatever they already show.
					Case 6, 36, 37, 72
					Case 7
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					Case 14, 21
						.Checkbox1(itemNo).Checked = CType(items(itemNo).V(0), Boolean)
					Case 15
						.Textbox1(itemNo).Text = CType(items(itemNo).V(0), String)
					Case 16
					Case 18, 19, 23, 35
					Case 20, 34
					Case 38
						.Checkbox1(itemNo).Checked = CType(items(itemNo).V(0), Boolean)
					Case 25
						' A stored 0 clears the radio button, and any other value checks it.
						Select Case items(itemNo).V(0)
							Case 0
								.RadioButton1(itemNo).Checked = False
							Case Else
								.RadioButton1(itemNo).Checked = True
						End Select
					Case 39
						ConversionHelper.FillRadioColumn(itemNo, items(itemNo), panel)
					Case 48
						' Type 48 writes no control. It only flags that the results view should be
						' loaded after the loop.
						.ShowResults = True
				End Select

			Next itemNo


			'Set results up
			If .IsStarted And .ShowResults Then
				.ResultsView.Reset(True)
				' The document path is read from the item at panel.OutputIndex, resolved through
				' ScreenSettings, and loaded after the view is reset.
				.ResultsView.DocumentPath = ScreenSettings.ResolveFileName(CType(items(.OutputIndex).V(0), String))
				.ResultsView.LoadDocument()
			End If

			ColorizeFields(PanelTarget.Off, panel.ProcIdNum)

			For otherTab = 1 To .NumTabs
				If otherTab <> .ActiveTabIndex Then
					.LayoutPanel1(otherTab).Enabled = False
				End If
			Next otherTab

			.IsFilling = False
		End With 'panel
	End Sub
#End Region

	''' <summary>
	''' With a single token, the whole text is parsed into first and second is set to 0. Otherwise
	''' tokens 1 and 2 are used, and any later tokens are ignored.
	''' </summary>
	Sub ParseRangePair(ByRef text As String, ByRef first As Integer, ByRef second As Integer)
		Dim partCount As Integer
		Dim parts() As String

		partCount = ColumnParser.Tokenize(text, parts)
		If partCount = 1 Then
			first = CInt(NumericConverter.ParseDouble(text))
			second = 0
			Exit Sub
		End If
		first = CInt(NumericConverter.ParseDouble(parts(1)))
		second = CInt(NumericConverter.ParseDouble(parts(2)))
	End Sub

	Sub ComplementFormula(ByRef formula As String)
		'Replaces the proportions in the string by their complements
		Dim firstFound As Integer
		Dim valueNo, parseError, firstError, secondError, otherError As Integer
		Dim secondValue, firstValue As Double
		Dim tokenCount As Integer
		Dim values() As Double
		Dim parts() As String

		' The formula is upper-cased and trimmed before the search, so the separator lookups only
		' match upper-case text.
		Dim text As String = VB.Trim(VB.UCase(formula))
		If Len(text) = 0 Then Exit Sub

		firstFound = InStr(text, ResourceStrings.Lookup(225141), CompareMethod.Binary)
		Dim secondFound As Integer = InStr(text, ResourceStrings.Lookup(225136), CompareMethod.Binary)
		' CInt(True) is -1 in VB, so Abs gives 1 when the separator is present and 0 when it is
		' absent. The sum below therefore counts how many of the two separators appear.
		firstFound = Abs(CInt(firstFound > 0)) 'force a number, 1 or 0, based on the presence of each separator
		secondFound = Abs(CInt(secondFound > 0))

		Select Case firstFound + secondFound
			Case 1
				' When exactly one of the two separators is present, the formula is left
				' unchanged.
				Exit Sub
			Case 2
				tokenCount = ColumnParser.Tokenize(text, parts)
				' Parts are indexed from 1. The form must be value, separator, value, separator,
				' tail, with the separators at parts 2 and 4.
				If tokenCount <> 5 Then Exit Sub

				If VB.Trim(parts(2)) = ResourceStrings.Lookup(225136) _
						And VB.Trim(parts(4)) = ResourceStrings.Lookup(225141) Then

					NumericConverter.TryParseValue(parts(1), firstValue, firstError)
					NumericConverter.TryParseValue(parts(3), secondValue, secondError)

					If (firstError + secondError + otherError) > 0 Then Exit Sub
					' Both values must lie strictly between 0 and 1, or the formula is left
					' unchanged.
					If 0 >= firstValue Or firstValue >= 1 Then Exit Sub
					If 0 >= secondValue Or secondValue >= 1 Then Exit Sub

					' The two proportions swap places as they are complemented. For example, 0.2
					' and 0.3 become 0.7 then 0.8, and the tail in parts(5) is kept.
					parts(1) = CType(1 - secondValue, String)
					parts(3) = CType(1 - firstValue, String)
					formula = parts(1) & ResourceStrings.Lookup(320117) & parts(3) & ResourceStrings.Lookup(320126) & parts(5)
				End If

			Case Else
				tokenCount = ColumnParser.SplitValues(text, parts)
				If tokenCount < 1 Then Exit Sub

				' Values are indexed from 1, and the caller's formula stays untouched until every
				' token has parsed.
				ReDim values(tokenCount)
				For valueNo = 1 To tokenCount
					NumericConverter.TryParseValue(parts(valueNo), values(valueNo), parseError)
					If parseError = 1 Then Exit Sub
				Next valueNo

				formula = ""
				' The values are written in reverse order, each one complemented and followed by a
				' separator. For example, 0.1 and 0.4 give 0.6 then 0.9. Trim then removes the
				' surrounding spaces.
				For valueNo = tokenCount To 1 Step -1
					formula = formula & (1 - values(valueNo)) & ResourceStrings.Lookup(78786)
				Next valueNo
				formula = VB.Trim(formula)
		End Select
	End Sub


	Public Function ReplaceSeparator(ByVal text As String) As String
		' The token is replaced only when SourceFileName differs from it. Otherwise the text is
		' returned unchanged.
		If SharedState.SourceFileName <> ResourceStrings.Lookup(34051) Then _
			Return Replace(text, ResourceStrings.Lookup(34051), SharedState.SourceFileName)
		Return text
	End Function

	Public Sub ReplaceIndexedTokens(ByVal count As Integer, ByRef items() As SharedTypes.PanelObjType)
		Dim pattern, replacement, marker, delimiter As String

		' Item 0 is not a panel row. Its V(3) holds the marker and V(2) holds the delimiter used
		' for every item below.
		marker = items(0).V(3)
		delimiter = items(0).V(2)

		Dim itemNo, valueNo, suffix As Integer
		For itemNo = 1 To count
			Select Case items(itemNo).Type
				Case 46, 47, 48, 50, 61
					' Each value from 0 to Nd is rewritten. The delimiter followed by a digit 0 to
					' 9 becomes SourceFileName followed by the same digit, so delimiter-then-2
					' becomes SourceFileName & "2". The loop stops early once no delimiter
					' remains.
					For valueNo = 0 To items(itemNo).Nd
						If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) Then
							suffix = 0
							Do
								pattern = delimiter & suffix
								replacement = SharedState.SourceFileName & suffix
								items(itemNo).V(valueNo) = Replace(items(itemNo).V(valueNo), pattern, replacement)
								If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) = 0 Then
									Exit Do
								End If
								suffix = suffix + 1
							Loop While (suffix <= 9)
						End If
					Next valueNo
				Case 60
					For valueNo = 0 To items(itemNo).Nd
						If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) Then
							suffix = 0
							Do
								pattern = delimiter & suffix
								replacement = SharedState.SourceFileName & suffix
								items(itemNo).V(valueNo) = Replace(items(itemNo).V(valueNo), pattern, replacement)
								If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) = 0 Then
									Exit Do
								End If
								suffix = suffix + 1
							Loop While (suffix <= 9)
						End If
					Next valueNo

				Case Else
					For valueNo = 0 To items(itemNo).Nd
						' Only string values are rewritten in this branch. The other branches
						' apply the replacement to every value without checking its type.
						If VarType(items(itemNo).V(valueNo)) = VariantType.String Then
							If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) Then
								' The marker from items(0).V(3) is swapped for a placeholder
								' before numbering. It comes back as Markers.ListSeparator, not as the
								' original marker.
								items(itemNo).V(valueNo) = Replace(items(itemNo).V(valueNo), marker, ResourceStrings.Lookup(320135), 1, -1, CompareMethod.Binary)
								suffix = 0
								Do
									pattern = delimiter & suffix
									replacement = SharedState.SourceFileName & suffix
									items(itemNo).V(valueNo) = Replace(items(itemNo).V(valueNo), pattern, replacement)
									If InStr(items(itemNo).V(valueNo), delimiter, CompareMethod.Binary) = 0 Then
										Exit Do
									End If
									suffix = suffix + 1
								Loop While (suffix <= 9)
								items(itemNo).V(valueNo) = Replace(items(itemNo).V(valueNo), ResourceStrings.Lookup(320135), Markers.ListSeparator, 1, -1, CompareMethod.Binary)
							End If
						End If
					Next valueNo
			End Select
		Next itemNo
	End Sub

	Public Function GetColorForCode(ByVal code As Integer) As System.Drawing.Color
		' A code not listed below returns Black. Most colors are shared by a 1xx code and the 2xx
		' code with the same last two digits, while 115, 215 and 216 are handled one by one.
		Dim result As System.Drawing.Color = Color.Black

		Select Case code
			Case 101, 201
				result = Color.Brown
			Case 109, 209
				result = Color.Blue
			Case 110, 210
				result = Color.Green
			Case 111, 211
				result = Color.Purple
			Case 112, 212
				result = Color.Red
			Case 113, 213
				result = Color.Orange
			Case 114, 214
				result = Color.LightGray
			Case 117, 217
				result = Color.DarkGreen
			Case 118, 218
				result = Color.Gray
			Case 115
				result = Color.DarkRed
			Case 215
				result = Color.FromArgb(38, 89, 158) 'Dark Blue
			Case 216
				result = Color.DarkRed
		End Select

		Return result
	End Function

	Public Sub ApplyTrialDefault(ByRef item As SharedTypes.PanelObjType, ByVal procedure As PASS_15.Enums.ProcedureId)
		'Sets the default value of a disabled alpha or confidence level item
		If (item.TrialDisable) Then
			Select Case item.RangeType
				' Alpha levels depend on the procedure. Williams test takes its item value from
				' DefaultValues but stores 0.005 in SharedState.DefaultAlpha, and the other
				' branches store the item value itself.
				Case PASS_15.Enums._RangeType.Alpha, PASS_15.Enums._RangeType.Alpha_LTE1
					Select Case procedure
						Case PASS_15.Enums.ProcedureId.P185_WilliamsTest
							item.V(0) = DefaultValues.Alpha.WilliamsTest
							SharedState.DefaultAlpha = 0.005
						Case PASS_15.Enums.ProcedureId.P157_MultComp
							item.V(0) = 0.075
							SharedState.DefaultAlpha = item.V(0)

						Case Else
							item.V(0) = 0.15
							SharedState.DefaultAlpha = item.V(0)
					End Select
				Case PASS_15.Enums._RangeType.CL
					item.V(0) = 0.85
					SharedState.DefaultAlpha = item.V(0)
				' This range type holds the level as a percentage, so 85 is stored here instead of
				' 0.85.
				Case PASS_15.Enums._RangeType.CL_GT0_LT100_Large
					item.V(0) = 85.0#
					SharedState.DefaultAlpha = item.V(0)
			End Select
			' RangeType is recorded for every disabled item, even when its range type matched no
			' case above and V(0) was left as it was.
			SharedState.RangeType = item.RangeType
		End If
	End Sub

#Region "Enable/Disable Sub"
	Public Sub UpdateTrialDisable(ByRef item As SharedTypes.PanelObjType, ByVal procedure As PASS_15.Enums.ProcedureId)
		' Only the Alternate range kind can disable an item, and then only for alpha and
		' confidence-level range types. The Default and Custom kinds always leave the item
		' enabled.
		Select Case CalendarState.GetRangeKind(procedure)
			Case CalendarState.Kind.[Default]
				item.TrialDisable = False
			Case CalendarState.Kind.Alternate
				Select Case item.RangeType
					Case PASS_15.Enums._RangeType.Alpha, PASS_15.Enums._RangeType.Alpha_LTE1, PASS_15.Enums._RangeType.CL, PASS_15.Enums._RangeType.CL_GT0_LT100_Large
						item.TrialDisable = True
					Case Else
						item.TrialDisable = False
				End Select
			Case CalendarState.Kind.Custom
				item.TrialDisable = False
		End Select
	End Sub
#End Region

#Region "Set Objects"
	Sub SetRowState(ByVal index As Integer, ByRef item As SharedTypes.PanelObjType, ByRef panel As BRAVATRO.PanelFrm)
		'Sets the TrialDisable flag and enables or disables the row's controls

		With panel
			.TrialDisabled = item.TrialDisable
		End With

		Dim controlKind, state As Integer
		' CInt(Not True) is 0 and CInt(Not False) is -1, so Abs(state) gives index 0 for disabled
		' and 1 for enabled in the color arrays.
		state = CInt(Not item.TrialDisable) 'flag: 0 if disabling, -1 if enabling

		' Index 0 of each array holds the OLE color used for a disabled row, and index 1 the color
		' for an enabled row.
		Dim foreColors(1), backColors(1) As Integer
		backColors(0) = -2147483633
		foreColors(0) = -2147483631
		backColors(1) = -2147483643
		foreColors(1) = -2147483630

		' ControlType(1) picks the row's control. Kind 0 is a combobox set by index, kind 1 a
		' combobox set by text, and kind 19 a textbox with two buttons. Any other kind updates
		' only the label.
		controlKind = item.ControlType(1)
		Select Case controlKind
			Case 0
				If Not item.V(0) Is Nothing Then _
					panel.Combobox1(index).SelectedIndex = item.V(0)

				panel.Combobox1(index).Enabled = CBool(state)
				panel.Combobox1(index).BackColor = ColorTranslator.FromOle(backColors(Abs(state)))
			Case 1
				If Not item.V(0) Is Nothing Then _
					panel.Combobox1(index).Text = item.V(0)

				panel.Combobox1(index).Enabled = CBool(state)
				panel.Combobox1(index).BackColor = ColorTranslator.FromOle(backColors(Abs(state)))
			Case 19
				If Not item.V(0) Is Nothing Then _
					panel.Textbox1(index).Text = item.V(0)

				panel.Textbox1(index).Enabled = CBool(state)
				panel.Textbox1(index).BackColor = ColorTranslator.FromOle(backColors(Abs(state)))

				panel.ButtonMV1(index).Enabled = CBool(state)
				panel.ButtonMV2(index).Enabled = CBool(state)

		End Select

		' The label is enabled or disabled for every control kind.
		panel.Label1(index).Enabled = CBool(state)
		panel.Label1(index).ForeColor = ColorTranslator.FromOle(foreColors(Abs(state)))
	End Sub
#End Region

	Public Function FormatWithSuffix(ByVal value As Integer, ByVal suffix As Integer) As String
		' A suffix of 0 returns the bare number. For example, value 12 with suffix 3 gives "12", a
		' separator, then "3".
		Select Case suffix
			Case 0
				Return value.ToString
			Case Else
				Return value.ToString & ResourceStrings.Lookup(78786) & suffix.ToString
		End Select
	End Function

	Public Sub NoOpUpdate(ByRef code As Integer, ByRef firstName As String, ByRef secondName As String, ByRef panel As BRAVATRO.PanelFrm)
	End Sub
End Module
