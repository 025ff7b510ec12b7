' Fills a form's control array for one procedure id. Only id 136 builds anything: it sets the
' title, sizes the array, and asks the shared layout object for each heading, label, text box,
' combo, list and check box from top to bottom. Each builder returns a String stored at a fixed
' slot, so slot numbers identify controls rather than screen positions. The order of calls on
' layout sets the arrangement, with column rows, panels and groups each opened and closed by
' paired calls.
Namespace Charting
Module FormLayout
	''' <summary>
	''' Title, maxIndex and controls are outputs; for any id other than 136 they come back as they
	''' were passed.
	''' </summary>
	Public Sub InitializeControls(ByRef procedureId As Integer, ByRef title As String, ByRef maxIndex As Integer, ByRef controls As String(), ByRef layout As ButtonFactory.LayoutState)
		Select Case procedureId
			' VB cases never fall through, so the empty cases 131 to 135 do nothing and only 136
			' reaches the building code.
			Case 131
			Case 132
			Case 133
			Case 134
			Case 135
			Case 136
				title = StringTable2.GetText(588744)
				maxIndex = 118
				' ReDim without Preserve replaces any earlier array with slots 0 to 118; slots no
				' builder fills, such as 107 to 109, stay Nothing.
				ReDim controls(maxIndex)
				layout.Push(123, 200)
				controls(101) = layout.BuildHeading(StringTable2.GetText(588801), 0, 0, 0)
				controls(1) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588838), StringTable2.GetText(539774), 1379, 0, 0, 0, "", 0, 0, 0)
				controls(102) = layout.BuildHeading(StringTable2.GetText(588877), 0, 0, 0)
				controls(81) = layout.BuildMultiLineTextBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(588918), StringTable2.GetText(558068), 1383, 2, 420, 0, 0, "", 0, 0)
				controls(82) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 1384, 0, 0, 0, "", 0, 0, 0)
				controls(103) = layout.BuildHeading(StringTable2.GetText(588953), 0, 0, 0)
				Dim rowIndex As Integer

				Dim columnCount As Integer = 3
				Dim secondColumnLeft As Integer = 280
				Dim thirdColumnLeft As Integer
				Dim panelWidth As Integer = 200
				Dim secondColumnWidth As Integer = 220
				' The header row puts its first label at left 0 and its second at secondColumnLeft
				' 280, the same left the loop's combos use.
				layout.BeginColumns(columnCount)
				controls(114) = layout.BuildLabelTitle(StringTable2.GetText(589014), 0, 0, 0, 0)
				layout.NextColumn()
				controls(115) = layout.BuildLabelTitle(StringTable2.GetText(589053), secondColumnLeft, 0, 0, 0)
				layout.EndColumns()
				Dim pairIndex As Integer

				' Nine rows, pairIndex 2, 4 ... 18: the text box takes the even slot and its combo
				' the next odd one, filling slots 2 to 19; EndColumns closes each row.
				For pairIndex = 2 To 18 Step 2
					controls(pairIndex) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1377, 0, 0, 0, "", 0, 0, 0)
					layout.NextColumn()
					controls(pairIndex + 1) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", "", 561, 1378, secondColumnWidth, secondColumnLeft, 0, "", 0, 0, 0)
					layout.EndColumns()
				Next
				' The second column shrinks to 130 wide so a third one fits at left 425, 140 wide.
				columnCount = 3
				secondColumnLeft = 280
				thirdColumnLeft = 425
				panelWidth = 200
				secondColumnWidth = 130
				Dim thirdColumnWidth As Integer = 140
				layout.Push(columnCount, panelWidth, -3)
				controls(104) = layout.BuildHeading(StringTable2.GetText(589086), 0, 0, 0)
				controls(117) = layout.BuildLabelTitle(StringTable2.GetText(589135), 0, 0, 0, 0)
				layout.NextColumn()
				controls(116) = layout.BuildLabelTitle(StringTable2.GetText(589176), secondColumnLeft, 0, 0, 0)
				controls(118) = layout.BuildLabelTitle(StringTable2.GetText(589209), thirdColumnLeft, 0, 0, 0)
				layout.EndColumns()
				' Seventeen rows, rowIndex 25, 28 ... 73, each filling three slots, so the last
				' row uses 73, 74 and 75; only the first row's text box takes string 539774
				' instead of 539869.
				For rowIndex = 25 To 73 Step 3
					If rowIndex = 25 Then
						controls(rowIndex) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1380, 0, 0, 0, "", 0, 0, 0)
						layout.NextColumn()
					Else
						controls(rowIndex) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1380, 0, 0, 0, "", 0, 0, 0)
						layout.NextColumn()
					End If
					controls(rowIndex + 1) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(28068), 562, 1381, secondColumnWidth, secondColumnLeft, 0, "", 0, 0, 0)
					controls(rowIndex + 2) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", "", 563, 1382, thirdColumnWidth, thirdColumnLeft, 0, "", 0, 0, 0)
					layout.EndColumns()
				Next
				controls(105) = layout.BuildHeading(StringTable2.GetText(171928), 0, 0, 0)
				layout.SetIndent(135, 200)
				' Slots 20 and 21 are bracketed in a panel under the indent just set, and EndPanel
				' closes it before the group opens.
				layout.BeginPanel()
				controls(20) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(579889), StringTable2.GetText(539774), 1386, 171, 0, 0, "", 0, 0, 0)
				controls(21) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(579928), 0, 239, 1392, 0, 0, 0, "", 0, 0, 0)
				layout.EndPanel()
				' The group holds slots 22 and 24, while slot 23 is built later under its own
				' heading, so slot order does not follow screen order.
				layout.BeginGroup()
				layout.SetGroupSize(400, 118, 120)
				controls(22) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589242), StringTable2.GetText(558471), 564, 863, 0, 0, 0, "", 0, 0, 0)
				controls(24) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589275), StringTable2.GetText(580133), 565, 864, 0, 0, 0, "", 0, 0, 0)
				layout.EndGroup()
				controls(106) = layout.BuildHeading(StringTable2.GetText(589302), 0, 0, 0)
				layout.SetIndent(135, 171)
				controls(23) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(589325), StringTable2.GetText(539774), 1385, 0, 0, 0, "", 0, 0, 0)
				' For the options section, check boxes 87 to 89 and 96 pass 1 as their second
				' argument, and 94 and 95 pass 0.
				layout.Push(170, 110)
				controls(110) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
				controls(87) = layout.BuildCheckBox(StringTable2.GetText(545784), 1, 226, 0, "", 0, 0)
				controls(88) = layout.BuildCheckBox(StringTable2.GetText(589368), 1, 226, 0, "", 0, 0)
				controls(89) = layout.BuildCheckBox(StringTable2.GetText(589405), 1, 226, 0, "", 0, 0)
				controls(94) = layout.BuildCheckBox(StringTable2.GetText(589436), 0, 1389, 0, "", 0, 0)
				controls(95) = layout.BuildCheckBox(StringTable2.GetText(589471), 0, 1390, 0, "", 0, 0)
				controls(96) = layout.BuildCheckBox(StringTable2.GetText(589516), 1, 1390, 0, "", 0, 0)
				controls(111) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
				controls(97) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(565908), 3, 566, 1393, 150, 0, 0, "", 0, 0, 0)
				controls(112) = layout.BuildSubHeading(StringTable2.GetText(589567), 0, 0, 0, 0)
				controls(83) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589624), StringTable2.GetText(20309), 111, 1387, 0, 0, 0, "", 0, 0, 0)
				controls(84) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589665), StringTable2.GetText(20306), 111, 1387, 0, 0, 0, "", 0, 0, 0)
				controls(85) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589712), StringTable2.GetText(28071), 554, 1388, 0, 0, 0, "", 0, 0, 0)
				controls(86) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(589731), StringTable2.GetText(20303), 111, 1391, 0, 0, 0, "", 0, 0, 0)
				controls(113) = layout.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)
				' The four lists share 72 and 284 and differ only in their label and the 3 passed
				' for slot 91.
				controls(90) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(589766), 0, 72, 284, 0, 0, 0, "", 0, 0, 0)
				controls(91) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(589783), 3, 72, 284, 0, 0, 0, "", 0, 0, 0)
				controls(92) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(577519), 0, 72, 284, 0, 0, 0, "", 0, 0, 0)
				controls(93) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(557007), 0, 72, 284, 0, 0, 0, "", 0, 0, 0)
			' Like 131 to 135, ids 137 to 140 have no body and leave every argument as passed.
			Case 137
			Case 138
			Case 139
			Case 140
		End Select
	End Sub
End Module
End Namespace
