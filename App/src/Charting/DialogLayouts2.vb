' Builds the contents of one dialog for a given procedure code and hands the results back through
' by-reference arguments. The Select Case picks the block for _ProcCode. Each populated block sets
' _ProcTitle from a resource string, sets _ProcNum, and reallocates _ProcVars to hold slots 0
' through _ProcNum. It then makes a long run of builder calls on the ButtonFactory.LayoutState it
' was given, storing each returned string at the slot named by the Index assignment just before
' it. The calls run in written order against that one shared state, so their sequence matters,
' while a result's slot depends only on Index. Codes 157 to 160, and any code without a Case,
' leave every argument as it came in.
Imports BRAVATRO.Enums

Namespace Charting
''' <summary>
''' As a VB Module, its one routine is shared and is called without creating an instance. The module
''' keeps no fields, so everything BuildDialogLayout reads or changes arrives through its arguments.
''' </summary>
Module DialogLayouts2
	''' <summary>
	''' Every parameter is ByRef. _ProcCode is only read. _ProcTitle, _ProcNum and _ProcVars are the
	''' outputs, and only a populated Case writes them. P is ByRef too. If ButtonFactory.LayoutState
	''' is a structure, the method calls and Position assignments made here change the caller's own
	''' copy. If it is a class, the caller shares the same object either way.
	''' </summary>
	Public Sub BuildDialogLayout(ByRef _ProcCode As Integer, ByRef _ProcTitle As String, ByRef _ProcNum As Integer, ByRef _ProcVars() As String, ByRef P As ButtonFactory.LayoutState)
		' A single slot variable reused for the whole routine. Each assignment chooses the array
		' position that the very next builder result is stored in. If a new call is added without
		' its own Index line, its result overwrites whatever slot the previous call used.
		Dim Index As Integer

		' There is no Case Else, so a code matching none of the listed values falls out of the
		' Select and the routine returns with nothing changed.
		Select Case _ProcCode

			' Its slot count is 211, and slot 211 itself is used by a subheading further down.
			' Headings and subheadings here take slots 160 and above, while input controls and
			' plots take 124 or below, so the two kinds never collide within this dialog.
			Case 151
				_ProcTitle = ResourceStrings.GetString(544885)
				_ProcNum = 211
				' ReDim without Preserve makes a fresh array and drops the caller's old contents.
				' Because the parameter is ByRef, the caller's variable now points to that new
				' array. With _ProcNum at 211 the array has 212 strings, indices 0 to 211, all
				' starting as Nothing. Slot 0 and every number not named by an Index line below
				' stay Nothing.
				ReDim _ProcVars(_ProcNum)

				' Every Push in this routine is immediately followed by a BuildHeading. The
				' numbers passed differ from group to group: 166, 200 here, and 110, 110 before
				' the option and plot groups.
				P.Push(166, 200)
				' Slot numbers are not in display order: this heading is built first but stored at
				' 160, and the first input control goes into slot 1.
				Index = 160
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(582560), 0, 0, 0)
				Index = 1
				' Each ResourceStrings.GetString argument is evaluated before the builder runs.
				' The builder therefore gets resolved text, and the slot keeps only the builder's
				' return value, never the resource number.
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(581579), ResourceStrings.GetString(539774), 1543, 0, 0, 0, "", 0, 0, 0)
				Index = 11
				' Combo boxes pass a second resource text in the third position. List boxes put a
				' number there instead (0 in most list boxes, with 1, 3, 4 or 5 in others); both
				' builders take twelve arguments.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(599330), ResourceStrings.GetString(582292), 248, 1546, 320, 0, 0, "", 0, 0, 0)
				Index = 163
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(542204), 0, 0, 0)
				Index = 8
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(542257), ResourceStrings.GetString(539869), 1491, 0, 0, 0, "", 0, 0, 0)
				Index = 161
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(581665), 0, 0, 0)
				Index = 3
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(581696), ResourceStrings.GetString(539869), 1544, 0, 0, 0, "", 0, 0, 0)
				Index = 4
				' Slots 4 and 5 share the numbers 264 and 110 and differ only in their texts and
				' the fifth argument.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(582630), ResourceStrings.GetString(28068), 264, 1545, 110, 0, 0, "", 0, 0, 0)
				Index = 5
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(592596), ResourceStrings.GetString(5584), 264, 1532, 110, 0, 0, "", 0, 0, 0)
				Index = 6
				' This list box has the same 110 in the sixth position as the two combos before
				' it, and so do the list boxes at slots 69 and 70 below.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(592615), 0, 633, 1529, 110, 0, 0, "", 0, 0, 0)
				Index = 162
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(565842), 0, 0, 0)
				Index = 7
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(576110), ResourceStrings.GetString(539869), 1267, 0, 0, 0, "", 0, 0, 0)
				Index = 164
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(46964), 0, 0, 0)
				Index = 69
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(592850), 0, 638, 1547, 110, 0, 0, "", 0, 0, 0)
				Index = 70
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(592887), 0, 639, 1542, 110, 0, 0, "", 0, 0, 0)
				' The option block runs in this order: BeginColumns, four check boxes, EndRow,
				' NextColumn, SetColumnWidth(260), four more check boxes, EndColumns. A new box
				' joins the first group if placed before EndRow and the second if placed after
				' SetColumnWidth; putting it between those calls changes which state it is built
				' under.
				P.Push(110, 110)
				Index = 165
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
				P.BeginColumns()
				Index = 66
				' Check boxes take seven arguments: a text, a second number that is 0 or 1 across
				' this file, a third number that is 226 for most boxes, a fourth that is 0 except
				' at two boxes in case 153, then a string and two zeros.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599381), 1, 226, 0, "", 0, 0)
				Index = 60
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599406), 1, 226, 0, "", 0, 0)
				Index = 62
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599441), 1, 226, 0, "", 0, 0)
				Index = 59
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(336635), 1, 226, 0, "", 0, 0)
				' EndRow comes before NextColumn here, as it does at the first column switch of
				' most blocks; several later blocks switch columns without it.
				P.EndRow()
				P.NextColumn()
				P.SetColumnWidth(260)
				Index = 33
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(412045), 1, 226, 0, "", 0, 0)
				Index = 68
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(351425), 1, 226, 0, "", 0, 0)
				Index = 87
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599478), 1, 226, 0, "", 0, 0)
				Index = 61
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599537), 1, 226, 0, "", 0, 0)
				' This block closes with EndColumns. Other column runs in this routine end without
				' it, going straight on to the next Push or to the end of their case.
				P.EndColumns()
				' This is the highest slot the ReDim allowed (211), so this subheading fills the
				' last position of the array.
				Index = 211
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(540407), 0, 0, 0, 0)
				Index = 84
				' The second text and the numbers 9, 142 match the combos at slot 8 in case 153
				' and slot 207 in case 156, while the first text differs.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(550586), ResourceStrings.GetString(542504), 9, 142, 0, 0, 0, "", 0, 0, 0)
				Index = 166
				' The group that follows (this heading, the three list boxes with numbers 3/207,
				' 5/278 and 4/285, and the subheading 544322) recurs in every populated case, but
				' at different slots. Here they are 19, 16 and 20; case 153 uses 69 and 61, case
				' 154 uses 5, 3 and 4, case 156 uses 211 and 210. Code that reads a slot must
				' therefore know which case filled the array.
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
				Index = 19
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
				Index = 16
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
				Index = 20
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
				Index = 167
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544322), 0, 0, 0, 0)
				Index = 18
				' Slots 35 and 85 pass the same 72, 954 pair, while slot 18 passes 953.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(584103), ResourceStrings.GetString(28068), 72, 953, 0, 0, 0, "", 0, 0, 0)
				Index = 35
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(584114), ResourceStrings.GetString(20303), 72, 954, 0, 0, 0, "", 0, 0, 0)
				Index = 85
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(121030), ResourceStrings.GetString(28068), 72, 954, 0, 0, 0, "", 0, 0, 0)
				' The plot group alternates check boxes with BuildKMPlot calls inside a column run
				' like the one above, here with SetColumnWidth(328) for the second column.
				P.Push(110, 110)
				Index = 168
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541470), 0, 0, 0)
				P.BeginColumns()
				Index = 64
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(584182), 1, 226, 0, "", 0, 0)
				Index = 45
				' The plot builder gets a second slot number, 46, and the very array being filled.
				' At the time of the call, every slot assigned earlier in this case is already
				' set. Its return value goes into slot 45 only after it returns, replacing
				' anything the call itself left there. No Index line in this case uses 46, 50 or
				' 54, the second numbers of the three plots.
				_ProcVars(Index) = P.BuildKMPlot(KMPlotHelpers.PlotKind.LegendNumberFit, 46, _ProcVars, 0)
				Index = 65
				' This check box passes 0 where the first box of the group passes 1; the paired
				' plot below is built the same way as the one above.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(582416), 0, 226, 0, "", 0, 0)
				Index = 49
				_ProcVars(Index) = P.BuildKMPlot(KMPlotHelpers.PlotKind.LegendNumberFitCI, 50, _ProcVars, 0)
				P.EndRow()
				P.NextColumn()
				P.SetColumnWidth(328)
				Index = 21
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(584233), 0, 226, 0, "", 0, 0)
				Index = 53
				_ProcVars(Index) = P.BuildKMPlot(KMPlotHelpers.PlotKind.LegendNumberFitRef, 54, _ProcVars, 0)
				P.EndColumns()
				Index = 171
				' The three check boxes around this subheading pass 956, 957 and 958 where most
				' boxes pass 226.
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(584266), 0, 0, 0, 0)
				Index = 24
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(584297), 1, 956, 0, "", 0, 0)
				Index = 25
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(584420), 1, 957, 0, "", 0, 0)
				Index = 169
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(553982), 0, 0, 0)
				Index = 170
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(584447), 0, 0, 0, 0)
				Index = 26
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(584480), 0, 958, 0, "", 0, 0)
				' The closing group repeats near the end of cases 153 and 156. It starts with
				' heading 544617, then a list box whose initial text comes from FormatRange, an
				' output text box, subheading 544769, and a column run of check boxes that all
				' pass 1510. Case 156 opens it with Push(125, 220) instead of (125, 200).
				P.Push(125, 200)
				Index = 204
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(544617), 0, 0, 0)
				' A Dim inside a Case block is scoped to that block, so this resultName is
				' separate from the ones declared in cases 153 and 156. Each case can declare its
				' own without a clash.
				Dim resultName As String = ResourceStrings.GetString(599588)
				Index = 77
				' This is the one list box in the group whose ninth argument is not an empty
				' literal: it receives what FormatRange returns for resultName. That name comes
				' from a resource that differs in each case.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544697), 0, 631, 1511, 0, 0, 0, P.FormatRange(resultName, ""), 0, 0, 0)
				Index = 78
				' Uses TextBoxSingleVarOutput_49, while the other single text boxes in this
				' routine use TextBoxSingleVar_5.
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVarOutput_49, ResourceStrings.GetString(544728), ResourceStrings.GetString(539869), 1509, 0, 0, 0, "", 0, 0, 0)
				Index = 205
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544769), 0, 0, 0, 0)
				' The run has three columns. Column switches here are NextColumn plus
				' SetColumnWidth (223, then 440) with no EndRow, and the case ends after the last
				' box in the third column with no further call on the state.
				P.BeginColumns()
				Index = 111
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(111116), 0, 1510, 0, "", 0, 0)
				Index = 112
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(171937), 0, 1510, 0, "", 0, 0)
				Index = 113
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(593722), 0, 1510, 0, "", 0, 0)
				Index = 114
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(593751), 0, 1510, 0, "", 0, 0)
				Index = 115
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(593778), 0, 1510, 0, "", 0, 0)
				Index = 116
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(593803), 0, 1510, 0, "", 0, 0)
				P.NextColumn()
				P.SetColumnWidth(223)
				Index = 117
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599748), 0, 1510, 0, "", 0, 0)
				Index = 118
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599783), 0, 1510, 0, "", 0, 0)
				Index = 119
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599816), 0, 1510, 0, "", 0, 0)
				Index = 120
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599847), 0, 1510, 0, "", 0, 0)
				Index = 121
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(594074), 0, 1510, 0, "", 0, 0)
				Index = 122
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(594109), 0, 1510, 0, "", 0, 0)
				Index = 123
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(594142), 0, 1510, 0, "", 0, 0)
				Index = 124
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(594173), 0, 1510, 0, "", 0, 0)
				P.NextColumn()
				P.SetColumnWidth(440)
				' The third column takes slots 97 to 100, below the 111 to 124 used by the first
				' two columns, so slot order and display order differ inside this run as well.
				Index = 97
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599878), 0, 1510, 0, "", 0, 0)
				Index = 98
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599913), 0, 1510, 0, "", 0, 0)
				Index = 99
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599946), 0, 1510, 0, "", 0, 0)
				Index = 100
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599977), 0, 1510, 0, "", 0, 0)
			' Its slot count is 159. The highest Index assigned is 158, and 159 reaches the array
			' only as the second slot number of the last histogram. Unlike case 151, headings here
			' take low slots too, with 10 to 13 for the first headings.
			Case 153
				_ProcTitle = ResourceStrings.GetString(600008)
				_ProcNum = 159
				ReDim _ProcVars(_ProcNum)

				P.Push(170, 110)
				Index = 10
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(527551), 0, 0, 0)
				Index = 1
				' Multi-line boxes take eleven arguments, one fewer than single text boxes. Case
				' 156 builds a box with these same texts and 222 at its slot 204, but with 0
				' instead of 390.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(600123), ResourceStrings.GetString(539593), 222, 0, 390, 0, 0, "", 0, 0)
				Index = 2
				' The three text boxes in this heading group all pass 200 as the fifth argument,
				' where the text boxes of case 151 pass 0.
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(600174), ResourceStrings.GetString(539774), 1565, 200, 0, 0, "", 0, 0, 0)
				Index = 3
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(542257), ResourceStrings.GetString(539869), 140, 200, 0, 0, "", 0, 0, 0)
				Index = 4
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(570929), ResourceStrings.GetString(539869), 224, 200, 0, 0, "", 0, 0, 0)
				Index = 11
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541909), 0, 0, 0)
				Index = 5
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(573120), 0, 225, 0, "", 0, 0)
				Index = 12
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(592646), 0, 0, 0)
				Index = 6
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600223), 0, 1566, 0, "", 0, 0)
				Index = 7
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(592725), 0, 1577, 0, "", 0, 0)
				Index = 13
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(588595), 0, 0, 0)
				Index = 8
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(600276), ResourceStrings.GetString(542504), 9, 142, 0, 0, 0, "", 0, 0, 0)
				Index = 9
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(600331), ResourceStrings.GetString(543783), 9, 1552, 0, 0, 0, "", 0, 0, 0)
				' After this list box come the only calls to LineBreak and ResetColumn in the
				' routine. The two check boxes around LineBreak are also the only ones passing a
				' nonzero fourth number: 259 and 370.
				P.Push(110, 110)
				Index = 49
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(600376), 0, 0, 0)
				Index = 27
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(600429), 0, 657, 1591, 360, 0, 224, "", 0, 0, 0)
				Index = 14
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600502), 1, 1553, 259, "", 0, 0)
				P.LineBreak()
				Index = 15
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600523), 1, 1594, 370, "", 0, 0)
				' ResetColumn sits between the last check box and the next heading, not after a
				' Push as in the other groups.
				P.ResetColumn()
				Index = 50
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
				P.BeginColumns()
				Index = 52
				' Every subheading in this column run passes 290 as its width-position argument;
				' case 156 keeps the same value in its headingWidth variable.
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(594971), 290, 0, 0, 0)
				Index = 16
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(529888), 1, 226, 0, "", 0, 0)
				Index = 17
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600550), 1, 226, 0, "", 0, 0)
				Index = 18
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(530324), 1, 226, 0, "", 0, 0)
				Index = 19
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600579), 0, 226, 0, "", 0, 0)
				Index = 20
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600630), 0, 226, 0, "", 0, 0)
				Index = 53
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(11506), 290, 0, 0, 0)
				Index = 21
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600663), 1, 226, 0, "", 0, 0)
				Index = 54
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(336224), 290, 0, 0, 0)
				Index = 22
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(336224), 1, 226, 0, "", 0, 0)
				Index = 55
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(549691), 290, 0, 0, 0)
				Index = 23
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(549691), 1, 226, 0, "", 0, 0)
				Index = 24
				' P.Position is read when this argument is evaluated, so it reflects the state
				' after the check box at slot 23 was built. If Position stood at 100 then, 123
				' would be passed. Other calls pass 0 in this seventh position.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(600706), 0, 640, 1551, 80, P.Position + 23, 103, "", 0, 0, 0)
				Index = 25
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595292), 0, 226, 0, "", 0, 0)
				Index = 26
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600735), 0, 226, 0, "", 0, 0)
				P.EndRow()
				P.NextColumn()
				' After EndRow and NextColumn, this second column uses the number 330.
				P.SetColumnWidth(330)
				Index = 56
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(600746), 290, 0, 0, 0)
				Index = 57
				_ProcVars(Index) = P.BuildLabelTitle(ResourceStrings.GetString(600767), 0, 0, 0, 0)
				Index = 91
				' The combo passes empty strings for both texts. It comes right after the label
				' title built into slot 57.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, "", "", 648, 1564, 275, 0, 3, "", 0, 0, 0)
				Index = 89
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600824), 1, 226, 0, "", 0, 0)
				Index = 28
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600861), 1, 226, 0, "", 0, 0)
				Index = 58
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(595774), 290, 0, 0, 0)
				Index = 29
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600898), 0, 226, 0, "", 0, 0)
				Index = 30
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600925), 0, 226, 0, "", 0, 0)
				Index = 31
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600960), 0, 226, 0, "", 0, 0)
				Index = 32
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601007), 0, 226, 0, "", 0, 0)
				Index = 33
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601044), 0, 226, 0, "", 0, 0)
				Index = 34
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601079), 0, 226, 0, "", 0, 0)
				Index = 59
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(595925), 290, 0, 0, 0)
				Index = 35
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(13672), 0, 226, 0, "", 0, 0)
				Index = 36
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601126), 0, 226, 0, "", 0, 0)
				Index = 37
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601167), 0, 226, 0, "", 0, 0)
				Index = 38
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601202), 0, 226, 0, "", 0, 0)
				Index = 39
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601249), 0, 226, 0, "", 0, 0)
				Index = 40
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601300), 0, 226, 0, "", 0, 0)
				' A new group opens with Push(137, 110). The repeated heading 541366 and its two
				' list boxes land at slots 99, 69 and 61 in this case.
				P.Push(137, 110)
				Index = 99
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
				Index = 69
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
				Index = 61
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
				Index = 100
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544322), 0, 0, 0, 0)
				P.BeginColumns()
				Index = 77
				' These list boxes all pass 132, 1568. Their third number is 5 for the first eight
				' and 0 for the last two, so any change to one should be checked against the
				' matching box in cases 154 to 156, which pass 1518.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(584114), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 78
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(580931), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 79
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(588697), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 80
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(588704), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 81
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601347), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 82
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(36978), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				P.EndRow()
				P.NextColumn()
				' The only SetColumnLayout call in the routine, with three numbers. Every other
				' column switch uses SetColumnWidth with one number or sets Position directly.
				P.SetColumnLayout(340, 105, 110)
				Index = 83
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(36973), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 84
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(558959), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 85
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601354), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 86
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601383), 0, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				Index = 87
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601408), 0, 132, 1568, 0, 0, 0, "", 0, 0, 0)
				P.Push(135, 110)
				Index = 51
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541470), 0, 0, 0)
				P.BeginColumns()
				Index = 41
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(588731), 1, 226, 0, "", 0, 0)
				Index = 71
				' Scatter plots take seven arguments. This one passes 0, 0, 0, 0 at the end, the
				' remaining ones in this case pass 0, 0, 1, 0, and all of case 156's pass 0, 0, 1,
				' 1.
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.OneGroupTrendLine, 72, _ProcVars, 0, 0, 0, 0)
				Index = 42
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552421), 1, 226, 0, "", 0, 0)
				Index = 75
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 76, _ProcVars, 0, 0, 1, 0)
				Index = 43
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(601423), 0, 226, 0, "", 0, 0)
				Index = 64
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.AbsResidvsX, 65, _ProcVars, 0, 0, 1, 0)
				P.EndRow()
				P.NextColumn()
				P.SetColumnWidth(250)
				Index = 44
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(596841), 0, 226, 0, "", 0, 0)
				Index = 68
				' Unlike its neighbours, whose second slot is one above their own (71 with 72, 75
				' with 76), this plot at 68 is paired with 111. No Index line in case 153 assigns
				' 111.
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.RStudentvsX, 111, _ProcVars, 0, 0, 1, 0)
				Index = 45
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552353), 0, 226, 0, "", 0, 0)
				Index = 114
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsRow, 115, _ProcVars, 0, 0, 1, 0)
				Index = 46
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(596694), 0, 226, 0, "", 0, 0)
				Index = 118
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.SerialCorr, 119, _ProcVars, 0, 0, 1, 0)
				' No EndRow precedes this NextColumn, unlike the first switch of this run.
				P.NextColumn()
				P.SetColumnWidth(450)
				Index = 47
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(39110), 1, 226, 0, "", 0, 0)
				Index = 122
				_ProcVars(Index) = P.BuildHistogram(_HistoPlotSubType.Regular, 123, _ProcVars, 0)
				Index = 48
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(426899), 1, 226, 0, "", 0, 0)
				Index = 126
				_ProcVars(Index) = P.BuildProbabilityPlot(_ProbPlotSubType.ManyGroups, 127, _ProcVars, 0, 0)
				Index = 157
				_ProcVars(Index) = P.BuildLabelTitle(ResourceStrings.GetString(601456), 0, 0, 0, 0)
				Index = 158
				' The second slot passed here, 159, equals _ProcNum, the highest index the ReDim
				' made. A further plot using a higher number would need _ProcNum raised with it.
				_ProcVars(Index) = P.BuildHistogram(_HistoPlotSubType.Regular, 159, _ProcVars, 0)
				P.EndColumns()
				Index = 101
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(553982), 0, 0, 0)
				Index = 88
				' Both list boxes pass 27, 635 and differ only in text and in the third number, 1
				' versus 0.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601497), 1, 27, 635, 0, 0, 0, "", 0, 0, 0)
				Index = 90
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601532), 0, 27, 635, 0, 0, 0, "", 0, 0, 0)
				' The group under heading 601575 repeats in case 156 after Push(225, 100), with
				' its combos and list boxes at slots 158 to 160, 137 and 138 instead of 102 to 106
				' here.
				P.Push(215, 120)
				Index = 107
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(601575), 0, 0, 0)
				Index = 108
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(601634), 0, 0, 0, 0)
				Index = 102
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(548860), ResourceStrings.GetString(548885), 645, 1560, 0, 0, 0, "", 0, 0, 0)
				Index = 103
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(601651), 0, 644, 1559, 0, 0, 0, "", 0, 0, 0)
				Index = 104
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(548919), ResourceStrings.GetString(5600), 69, 1561, 0, 0, 0, "", 0, 0, 0)
				Index = 109
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(11506), 0, 0, 0, 0)
				Index = 97
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(548936), 0, 89, 141, 0, 0, 0, "", 0, 0, 0)
				Index = 98
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(548894), 1, 647, 1563, 0, 0, 0, "", 0, 0, 0)
				Index = 105
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(601684), ResourceStrings.GetString(601753), 646, 1562, 330, 0, 0, "", 0, 0, 0)
				Index = 110
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(601782), 0, 0, 0)
				Index = 106
				' Same texts and numbers (651, 1576) as the combo at slot 24 in cases 154 and 155.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(549557), ResourceStrings.GetString(5977), 651, 1576, 0, 0, 0, "", 0, 0, 0)
				' Opens this case's copy of the closing group described in case 151, with slots
				' 129 to 156 in place of 77 to 124.
				P.Push(125, 200)
				Index = 131
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(544617), 0, 0, 0)
				' Declared again because case 151's resultName is out of scope here. The resource
				' it reads differs, so FormatRange gets a different name.
				Dim resultName As String = ResourceStrings.GetString(601835)
				Index = 129
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544697), 0, 631, 1511, 0, 0, 0, P.FormatRange(resultName, ""), 0, 0, 0)
				Index = 130
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVarOutput_49, ResourceStrings.GetString(544728), ResourceStrings.GetString(539869), 1509, 0, 0, 0, "", 0, 0, 0)
				Index = 146
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544769), 0, 0, 0, 0)
				P.BeginColumns()
				Index = 132
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597151), 0, 1510, 0, "", 0, 0)
				Index = 133
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602051), 0, 1510, 0, "", 0, 0)
				Index = 134
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602100), 0, 1510, 0, "", 0, 0)
				Index = 135
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602135), 0, 1510, 0, "", 0, 0)
				Index = 136
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602170), 0, 1510, 0, "", 0, 0)
				Index = 137
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602231), 0, 1510, 0, "", 0, 0)
				Index = 138
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602278), 0, 1510, 0, "", 0, 0)
				Index = 139
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602325), 0, 1510, 0, "", 0, 0)
				Index = 140
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602348), 0, 1510, 0, "", 0, 0)
				Index = 141
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602389), 0, 1510, 0, "", 0, 0)
				Index = 142
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602430), 0, 1510, 0, "", 0, 0)
				Index = 143
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602483), 0, 1510, 0, "", 0, 0)
				' The second column of check boxes starts with NextColumn and SetColumnWidth(285)
				' and no EndRow.
				P.NextColumn()
				P.SetColumnWidth(285)
				Index = 144
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(13672), 0, 1510, 0, "", 0, 0)
				Index = 145
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602536), 0, 1510, 0, "", 0, 0)
				Index = 147
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597499), 0, 1510, 0, "", 0, 0)
				Index = 148
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597526), 0, 1510, 0, "", 0, 0)
				Index = 149
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602553), 0, 1510, 0, "", 0, 0)
				Index = 150
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595970), 0, 1510, 0, "", 0, 0)
				Index = 151
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597556), 0, 1510, 0, "", 0, 0)
				Index = 152
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597569), 0, 1510, 0, "", 0, 0)
				Index = 153
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602566), 0, 1510, 0, "", 0, 0)
				Index = 154
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602601), 0, 1510, 0, "", 0, 0)
				Index = 155
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602642), 0, 1510, 0, "", 0, 0)
				Index = 156
				' This is the one check box of the group that passes a resource string in the
				' fifth position instead of an empty literal.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602683), 0, 1510, 0, ResourceStrings.GetString(602708), 0, 0)
				Index = 92
				' Each of these three controls reads P.Position + 23 at its own call. If a builder
				' moves Position, the second and third get different values than the first. All
				' three also share 100 and 155.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(11250), ResourceStrings.GetString(91450), 641, 231, 100, P.Position + 23, 155, "", 0, 0, 0)
				Index = 93
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(11310), 1, 642, 230, 100, P.Position + 23, 155, "", 0, 0, 0)
				Index = 94
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(11110), 0, 643, 254, 100, P.Position + 23, 155, "", 0, 0, 0)
			' Cases 154 and 155 share this title and the count 32. Matching controls keep the same
			' slot numbers in both, such as 24 for the 549557 combo and 25 for the 592725 check
			' box.
			Case 154
				_ProcTitle = ResourceStrings.GetString(542134)
				_ProcNum = 32
				' ReDim with 32 gives 33 slots, indices 0 to 32. Slot 32 holds the subheading
				' further down, and slots 0 and 13 are never assigned in this case.
				ReDim _ProcVars(_ProcNum)

				P.Push(147, 110)
				Index = 27
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(539513), 0, 0, 0)
				Index = 2
				' Text 542842 is a multi-line box at slot 2 here, while case 155 puts the same
				' text at slot 1 and a different multi-line box at slot 2. Slot 1 here is a single
				' text box.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(542842), ResourceStrings.GetString(539593), 1579, 3, 420, 0, 0, "", 0, 0)
				Index = 28
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(565842), 0, 0, 0)
				Index = 1
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(576110), ResourceStrings.GetString(539774), 1578, 200, 0, 0, "", 0, 0, 0)
				Index = 30
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(592646), 0, 0, 0)
				Index = 25
				' This check box and its twin in case 155 pass resource text 540172 in the fifth
				' position.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(592725), 0, 1577, 0, ResourceStrings.GetString(540172), 0, 0)
				Index = 24
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(549557), ResourceStrings.GetString(5977), 651, 1576, 0, 0, 0, "", 0, 0, 0)
				P.Push(145, 110)
				Index = 29
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
				' Five boxes, EndRow, NextColumn, SetColumnWidth(300), five boxes, EndColumns: the
				' same sequence as the option block of case 151.
				P.BeginColumns()
				Index = 6
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602735), 1, 226, 0, "", 0, 0)
				Index = 14
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602786), 1, 226, 0, "", 0, 0)
				Index = 15
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602829), 1, 226, 0, "", 0, 0)
				Index = 26
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602884), 1, 226, 0, "", 0, 0)
				Index = 11
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602931), 1, 226, 0, "", 0, 0)
				P.EndRow()
				P.NextColumn()
				P.SetColumnWidth(300)
				Index = 7
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552530), 1, 226, 0, "", 0, 0)
				Index = 8
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(567557), 0, 226, 0, "", 0, 0)
				Index = 9
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(567628), 0, 226, 0, "", 0, 0)
				Index = 10
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(567673), 0, 226, 0, "", 0, 0)
				Index = 12
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602990), 0, 226, 0, "", 0, 0)
				P.EndColumns()
				Index = 31
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
				Index = 23
				' The 579468 combo occupies slot 23 in both this case and case 155, ahead of the
				' shared list boxes.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(579468), ResourceStrings.GetString(579515), 649, 1575, 0, 0, 0, "", 0, 0, 0)
				Index = 3
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
				Index = 4
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
				Index = 5
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
				Index = 32
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544322), 0, 0, 0, 0)
				Index = 16
				' These seven list boxes pass 132, 1518, with third numbers 4, then 5, 5, 5, then
				' 0, 0, then 5.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603021), 4, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 17
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(584114), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 18
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603028), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 19
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(596495), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 20
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603053), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 21
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(557007), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 22
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603060), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
			' Against case 154, this case has a second multi-line box, no column calls in the
			' option group, and fewer list boxes. Slots 4, 9 to 13, 18 and 19 stay Nothing here,
			' though slot 32 is still filled.
			Case 155
				_ProcTitle = ResourceStrings.GetString(542134)
				_ProcNum = 32
				ReDim _ProcVars(_ProcNum)

				P.Push(147, 110)
				Index = 27
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(539513), 0, 0, 0)
				Index = 1
				' Passes 1580 where case 154's box with this text passes 1579, and takes slot 1
				' instead of 2.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(542842), ResourceStrings.GetString(539593), 1580, 3, 420, 0, 0, "", 0, 0)
				Index = 28
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(603085), 0, 0, 0)
				Index = 2
				' The second multi-line box uses text 603118 and number 1581 and fills slot 2.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(603118), ResourceStrings.GetString(558068), 1581, 3, 420, 0, 0, "", 0, 0)
				Index = 30
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(592646), 0, 0, 0)
				Index = 25
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(592725), 0, 1577, 0, ResourceStrings.GetString(540172), 0, 0)
				Index = 24
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(549557), ResourceStrings.GetString(5977), 651, 1576, 0, 0, 0, "", 0, 0, 0)
				P.Push(145, 110)
				Index = 29
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
				' Without BeginColumns, these six check boxes are built one after another under
				' the heading, not split into columns as in case 154.
				Index = 6
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602735), 1, 226, 0, "", 0, 0)
				Index = 14
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602786), 1, 226, 0, "", 0, 0)
				Index = 15
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602829), 1, 226, 0, "", 0, 0)
				Index = 26
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(602884), 1, 226, 0, "", 0, 0)
				Index = 7
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552530), 1, 226, 0, "", 0, 0)
				Index = 8
				' Slot 8 uses text 603153 here, where case 154 uses 567557 at the same slot.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(603153), 0, 226, 0, "", 0, 0)
				Index = 31
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
				Index = 23
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(579468), ResourceStrings.GetString(579515), 649, 1575, 0, 0, 0, "", 0, 0, 0)
				Index = 3
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
				Index = 5
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
				Index = 32
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544322), 0, 0, 0, 0)
				Index = 16
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603021), 4, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 17
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(584114), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 20
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603053), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 21
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(557007), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 22
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603060), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
			' The largest layout: count 405, slots 0 to 405. The highest Index assigned is 403,
			' and 404 reaches the array only as a histogram's second slot number.
			Case 156
				_ProcTitle = ResourceStrings.GetString(603198)
				_ProcNum = 405
				ReDim _ProcVars(_ProcNum)

				P.Push(243, 330)
				Index = 316
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(572737), 0, 0, 0)
				Index = 204
				' Passes 0 where case 153's box with these texts passes 390.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(600123), ResourceStrings.GetString(539593), 222, 0, 0, 0, 0, "", 0, 0)
				Index = 317
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(570898), 0, 0, 0)
				Index = 206
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(570929), ResourceStrings.GetString(539869), 224, 220, 0, 0, "", 0, 0, 0)
				Index = 318
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(603340), 0, 0, 0)
				Index = 205
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(603399), ResourceStrings.GetString(603470), 1515, 3, 0, 0, 0, "", 0, 0)
				Index = 319
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(603569), 0, 0, 0)
				Index = 247
				' The multi-line box at 247 and the list boxes at 314 and 315 pass 2154, 2155 and
				' 2156 respectively as their fifth argument.
				_ProcVars(Index) = P.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(603636), ResourceStrings.GetString(603715), 2154, 3, 0, 0, 0, "", 0, 0)
				Index = 314
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(594585), 0, 1135, 2155, 200, 0, 0, "", 0, 0, 0)
				Index = 315
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603822), 0, 1136, 2156, 200, 0, 0, "", 0, 0, 0)
				Index = 320
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(603867), 0, 0, 0)
				Index = 203
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(603904), 0, 1583, 0, "", 0, 0)
				Index = 346
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(603955), 0, 0, 0)
				Index = 201
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(600223), 0, 1592, 0, "", 0, 0)
				Index = 347
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(588595), 0, 0, 0)
				Index = 207
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(600276), ResourceStrings.GetString(542504), 9, 142, 110, 0, 0, "", 0, 0, 0)
				Index = 100
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(600331), ResourceStrings.GetString(543783), 9, 1552, 110, 0, 0, "", 0, 0, 0)
				' The only Push with four arguments; the one further down passes three. Every
				' other Push in the routine passes two numbers.
				P.Push(140, 300, 0, True)
				Index = 321
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(599241), 0, 0, 0)
				Index = 111
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603976), 0, 622, 1483, 140, 0, 0, "", 0, 0, 0)
				Index = 112
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(604011), ResourceStrings.GetString(28071), 236, 1512, 140, 0, 0, "", 0, 0, 0)
				Index = 322
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541909), 0, 0, 0)
				Index = 243
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541948), 1, 161, 1517, 140, 0, 0, "", 0, 0, 0)
				Index = 208
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(573120), 0, 225, 0, "", 0, 0)
				Index = 246
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(587977), 0, 267, 0, "", 0, 0)
				Index = 324
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(604052), 0, 0, 0, 0)
				Index = 244
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(586883), ResourceStrings.GetString(20294), 290, 1523, 135, 0, 0, "", 0, 0, 0)
				Index = 245
				' The only scroll text box, taking fourteen arguments with 15 and 450 after its
				' number 1498.
				_ProcVars(Index) = P.BuildScrollTextBox(_ButtonType.TextBoxScroll_33, ResourceStrings.GetString(541985), ResourceStrings.GetString(604190), 1498, 15, 450, 0, 0, "", 0, 0, 0, 0)
				P.Push(224, 300, -2)
				Index = 325
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(600376), 0, 0, 0)
				Index = 240
				' This list box passes 3 as its third number and 370 in the sixth position.
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(600429), 3, 656, 1591, 370, 0, 0, "", 0, 0, 0)
				Index = 326
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
				' These locals stay scoped to this Case block. resultName is only assigned in the
				' closing group. optionStyle holds the 226 that other cases write inline, and
				' headingWidth carries the subheading argument that changes between columns.
				Dim resultName As String
				Dim headingWidth As Integer
				Dim optionStyle As Integer = 226
				headingWidth = 290
				' Here the column run is steered by assigning Position directly: 35 before
				' BeginColumns and 355 before NextColumn, with no SetColumnWidth call. Changing
				' one value without the other shifts one column against the other.
				P.Position = 35
				P.BeginColumns()
				Index = 348
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(594971), headingWidth, 0, 0, 0)
				Index = 257
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(529888), 1, optionStyle, 0, "", 0, 0)
				Index = 212
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(530324), 0, optionStyle, 0, "", 0, 0)
				Index = 213
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(580600), 0, optionStyle, 0, "", 0, 0)
				Index = 349
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(599241), headingWidth, 0, 0, 0)
				Index = 198
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599274), 0, optionStyle, 0, "", 0, 0)
				Index = 199
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(599303), 0, optionStyle, 0, "", 0, 0)
				Index = 350
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(11506), headingWidth, 0, 0, 0)
				Index = 214
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604201), 0, optionStyle, 0, "", 0, 0)
				Index = 242
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(558758), 0, optionStyle, 0, "", 0, 0)
				Index = 215
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(566644), 0, optionStyle, 0, "", 0, 0)
				Index = 116
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604218), 0, optionStyle, 0, "", 0, 0)
				Index = 119
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604257), 0, optionStyle, 0, "", 0, 0)
				Index = 351
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(336224), headingWidth, 0, 0, 0)
				Index = 216
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595207), 0, optionStyle, 0, "", 0, 0)
				Index = 288
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595234), 0, optionStyle, 0, "", 0, 0)
				Index = 352
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(549691), headingWidth, 0, 0, 0)
				Index = 258
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595259), 0, optionStyle, 0, "", 0, 0)
				Index = 255
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(555885), 0, optionStyle, 0, "", 0, 0)
				Index = 256
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595292), 0, optionStyle, 0, "", 0, 0)
				P.Position = 355
				' Only subheadings built after this line get 270. The five above (slots 348 to
				' 352) were built with 290, and 353 to 355 below use 270.
				headingWidth = 270
				P.NextColumn()
				Index = 353
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(604294), headingWidth, 0, 0, 0)
				Index = 217
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(527532), 0, optionStyle, 0, "", 0, 0)
				Index = 218
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595346), 0, optionStyle, 0, "", 0, 0)
				Index = 219
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595381), 0, optionStyle, 0, "", 0, 0)
				Index = 220
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595410), 0, optionStyle, 0, "", 0, 0)
				Index = 225
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(580625), 0, optionStyle, 0, "", 0, 0)
				Index = 354
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(604323), headingWidth, 0, 0, 0)
				Index = 226
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604380), 0, optionStyle, 0, "", 0, 0)
				Index = 227
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604451), 0, optionStyle, 0, "", 0, 0)
				Index = 228
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604524), 0, optionStyle, 0, "", 0, 0)
				Index = 229
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604599), 0, optionStyle, 0, "", 0, 0)
				Index = 355
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(595774), headingWidth, 0, 0, 0)
				Index = 106
				' This box passes 1 and 1594 instead of 0 and optionStyle, the same pair as the
				' box at slot 15 in case 153.
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604676), 1, 1594, 0, "", 0, 0)
				' Raises Position by 23 from wherever the previous check box left it, for example
				' from 400 to 423, before the next box is built.
				P.Position = P.Position + 23
				Index = 113
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(598658), 0, optionStyle, 0, "", 0, 0)
				Index = 221
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595807), 0, optionStyle, 0, "", 0, 0)
				Index = 222
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595860), 0, optionStyle, 0, "", 0, 0)
				Index = 223
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(13672), 0, optionStyle, 0, "", 0, 0)
				Index = 224
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595925), 0, optionStyle, 0, "", 0, 0)
				Index = 230
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595970), 0, optionStyle, 0, "", 0, 0)
				P.Push(137, 110)
				Index = 330
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
				Index = 211
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
				Index = 210
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
				Index = 248
				' Adds a combo after the two repeated list boxes, placed ahead of the subheading
				' 544322 group.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(604725), ResourceStrings.GetString(91440), 627, 1504, 0, 0, 0, "", 0, 0, 0)
				Index = 331
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544322), 0, 0, 0, 0)
				Index = 253
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(584114), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 251
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(580931), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 250
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(603060), 5, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 252
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(588704), 4, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 249
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(36978), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 259
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(36973), 4, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				Index = 254
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(604758), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
				P.Push(137, 110)
				Index = 327
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(541470), 0, 0, 0)
				' The plot run pairs each check box with a builder whose second slot is one above
				' its own (84 with 85, 273 with 274, and so on). No Index line in this case
				' assigns any of those second numbers.
				P.BeginColumns()
				Index = 232
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(39110), 0, 226, 0, "", 0, 0)
				Index = 84
				_ProcVars(Index) = P.BuildHistogram(_HistoPlotSubType.Regular, 85, _ProcVars, 0)
				Index = 231
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(426899), 0, 226, 0, "", 0, 0)
				Index = 88
				_ProcVars(Index) = P.BuildProbabilityPlot(_ProbPlotSubType.ManyGroups, 89, _ProcVars, 0, 0)
				Index = 157
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(588731), 0, 226, 0, "", 0, 0)
				Index = 273
				' All scatter plots in this case end with 0, 0, 1, 1, and most use ResidvsX; only
				' slots 273 and 24 use OneGroup.
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.OneGroup, 274, _ProcVars, 0, 0, 1, 1)
				Index = 239
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(596694), 0, 226, 0, "", 0, 0)
				Index = 284
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 285, _ProcVars, 0, 0, 1, 1)
				' Columns here switch with NextColumn and SetColumnWidth (230, then 440) and no
				' EndRow.
				P.NextColumn()
				P.SetColumnWidth(230)
				Index = 235
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552353), 0, 226, 0, "", 0, 0)
				Index = 341
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 342, _ProcVars, 0, 0, 1, 1)
				Index = 236
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(596758), 0, 226, 0, "", 0, 0)
				Index = 295
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 296, _ProcVars, 0, 0, 1, 1)
				Index = 233
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552386), 0, 226, 0, "", 0, 0)
				Index = 303
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 304, _ProcVars, 0, 0, 1, 1)
				Index = 234
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(552421), 0, 226, 0, "", 0, 0)
				Index = 108
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 109, _ProcVars, 0, 0, 1, 1)
				P.NextColumn()
				P.SetColumnWidth(440)
				Index = 237
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(596841), 0, 226, 0, "", 0, 0)
				Index = 357
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.ResidvsX, 358, _ProcVars, 0, 0, 1, 1)
				Index = 238
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(604783), 0, 226, 0, "", 0, 0)
				' A low slot in a dialog whose headings sit above 300. Slot 24 is assigned only
				' here in this case, with 25 as its second number.
				Index = 24
				_ProcVars(Index) = P.BuildScatterPlot(_PlotSubType.OneGroup, 25, _ProcVars, 0, 0, 1, 1)
				Index = 402
				_ProcVars(Index) = P.BuildLabelTitle(ResourceStrings.GetString(604828), 0, 0, 0, 0)
				Index = 403
				' 404 is the highest slot number any call in this case passes.
				_ProcVars(Index) = P.BuildHistogram(_HistoPlotSubType.Regular, 404, _ProcVars, 0)
				' Heading 597740 starts a group of a list box, three combos sharing 655, and two
				' more subheaded combo sets.
				P.Push(180, 220)
				Index = 332
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(597740), 0, 0, 0)
				Index = 43
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(604867), 1, 654, 1585, 160, 0, 0, "", 0, 0, 0)
				Index = 333
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(604896), 0, 0, 0, 0)
				Index = 44
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(604951), ResourceStrings.GetString(604998), 655, 1586, 0, 0, 0, "", 0, 0, 0)
				Index = 48
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(605009), ResourceStrings.GetString(597935), 655, 1587, 0, 0, 0, "", 0, 0, 0)
				Index = 50
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(605044), ResourceStrings.GetString(597995), 655, 1588, 0, 0, 0, "", 0, 0, 0)
				Index = 334
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(560971), 0, 0, 0, 0)
				Index = 45
				' Only these two combos use the low numbers 55, 15 and 40, 16; the second also
				' passes 100.
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(605097), ResourceStrings.GetString(117383), 55, 15, 0, 0, 0, "", 0, 0, 0)
				Index = 46
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(547659), ResourceStrings.GetString(20309), 40, 16, 100, 0, 0, "", 0, 0, 0)
				Index = 52
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(605142), ResourceStrings.GetString(598066), 658, 1593, 0, 0, 0, "", 0, 0, 0)
				Index = 335
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(605169), 0, 0, 0, 0)
				Index = 51
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(605204), ResourceStrings.GetString(100862), 653, 1584, 0, 0, 0, "", 0, 0, 0)
				' Repeats case 153's 601575 group with slightly different numbers: 130 widths on
				' the two list boxes and no 651 combo.
				P.Push(225, 100)
				Index = 336
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(601575), 0, 0, 0)
				Index = 337
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(601634), 0, 0, 0, 0)
				Index = 158
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(548860), ResourceStrings.GetString(548885), 645, 1560, 0, 0, 0, "", 0, 0, 0)
				Index = 159
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(548919), ResourceStrings.GetString(5600), 69, 1561, 0, 0, 0, "", 0, 0, 0)
				Index = 338
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(11506), 0, 0, 0, 0)
				Index = 137
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(548936), 0, 89, 141, 130, 0, 0, "", 0, 0, 0)
				Index = 138
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(548894), 1, 647, 1563, 130, 0, 0, "", 0, 0, 0)
				Index = 160
				_ProcVars(Index) = P.BuildComboBox(_ButtonType.Combo_4, ResourceStrings.GetString(601684), ResourceStrings.GetString(601753), 646, 1562, 330, 0, 0, "", 0, 0, 0)
				' Opens the closing group with Push(125, 220). resultName receives its value here,
				' then FormatRange formats it for slot 260.
				P.Push(125, 220)
				Index = 371
				_ProcVars(Index) = P.BuildHeading(ResourceStrings.GetString(544617), 0, 0, 0)
				resultName = ResourceStrings.GetString(605255)
				Index = 260
				_ProcVars(Index) = P.BuildListBox(_ButtonType.List_1, ResourceStrings.GetString(544697), 0, 631, 1511, 0, 0, 0, P.FormatRange(resultName, ""), 0, 0, 0)
				Index = 261
				_ProcVars(Index) = P.BuildTextBox(_ButtonType.TextBoxSingleVarOutput_49, ResourceStrings.GetString(544728), ResourceStrings.GetString(539869), 1509, 0, 0, 0, "", 0, 0, 0)
				Index = 372
				_ProcVars(Index) = P.BuildSubHeading(ResourceStrings.GetString(544769), 0, 0, 0, 0)
				P.BeginColumns()
				Index = 182
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597151), 0, 1510, 0, "", 0, 0)
				Index = 183
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(13672), 0, 1510, 0, "", 0, 0)
				Index = 184
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597174), 0, 1510, 0, "", 0, 0)
				Index = 185
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597219), 0, 1510, 0, "", 0, 0)
				Index = 186
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597250), 0, 1510, 0, "", 0, 0)
				Index = 187
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597281), 0, 1510, 0, "", 0, 0)
				Index = 188
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597338), 0, 1510, 0, "", 0, 0)
				Index = 189
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597381), 0, 1510, 0, "", 0, 0)
				Index = 197
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597424), 0, 1510, 0, "", 0, 0)
				Index = 120
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597447), 0, 1510, 0, "", 0, 0)
				' Position is set to 288 before NextColumn. The second column has no
				' SetColumnWidth call, as in the earlier run that set Position directly.
				P.Position = 288
				P.NextColumn()
				Index = 190
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597482), 0, 1510, 0, "", 0, 0)
				Index = 191
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597499), 0, 1510, 0, "", 0, 0)
				Index = 192
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597526), 0, 1510, 0, "", 0, 0)
				Index = 193
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597543), 0, 1510, 0, "", 0, 0)
				Index = 194
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597556), 0, 1510, 0, "", 0, 0)
				Index = 195
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597569), 0, 1510, 0, "", 0, 0)
				Index = 241
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(595970), 0, 1510, 0, "", 0, 0)
				Index = 196
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(598913), 0, 1510, 0, "", 0, 0)
				' The last box goes into slot 49, among low-numbered slots. The case then ends
				' with no further call on the state.
				Index = 49
				_ProcVars(Index) = P.BuildCheckBox(ResourceStrings.GetString(597586), 0, 1510, 0, "", 0, 0)
			' Codes 157 to 160 are matched but do nothing. _ProcTitle, _ProcNum and _ProcVars keep
			' whatever the caller passed, and the state object receives no calls.
			Case 157

			Case 158

			Case 159

			Case 160

		End Select
	End Sub
End Module
End Namespace
