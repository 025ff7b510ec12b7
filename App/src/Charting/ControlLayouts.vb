' Fills in the control layout for one of ten dialogs, chosen by an IDCheck value from 11 to 20.
' Each case sets the help text and the highest slot index, then resizes Buttons_Txt to match. It
' then stores into numbered slots the strings returned by a long run of Build and Format calls on
' the shared Buttons object, with most captions taken from StringTable2. Interleaved Push,
' NextLine, NextColumn, SetColumn, SetLeft, SetTop and group calls change the state that later
' Build calls run against, so each case has to be read and edited top to bottom. Results reach the
' caller only through the ByRef parameters.
Imports BRAVATRO.Enums

Namespace Charting
''' <summary>
''' The module declares no fields, so BuildDialogControls keeps nothing between calls. All layout
''' state it touches lives in the Buttons argument, and all text it produces goes into the ByRef
''' parameters.
''' </summary>
Module ControlLayouts
    ''' <summary>
    ''' Helpfile, Number_Buttons and Buttons_Txt are reassigned here. IDCheck is only read, even
    ''' though it is ByRef. Buttons is passed ByRef, so whether LayoutState is a structure or a
    ''' class, the caller sees the state changes made by the Push, NextLine and Build calls below.
    ''' Each matching case runs ReDim without Preserve on Buttons_Txt, so whatever array the caller
    ''' passed in is replaced.
    ''' </summary>
    Public Sub BuildDialogControls(ByRef IDCheck As Integer, ByRef Helpfile As String, ByRef Number_Buttons As Integer, ByRef Buttons_Txt() As String, ByRef Buttons As ButtonFactory.LayoutState)

        ' There is no Case Else. Any IDCheck outside 11 to 20, including 0 or a negative number,
        ' runs no code. Helpfile, Number_Buttons, Buttons_Txt and Buttons then come back exactly
        ' as the caller passed them, so the caller cannot tell "no such dialog" from a value it
        ' set itself.
        Select Case IDCheck

            Case 11
                ' Every case assigns Helpfile first. The help text comes straight from
                ' StringTable2 and does not depend on Buttons, so its position within the case has
                ' no effect on the layout.
                Helpfile = StringTable2.GetText(527420)
                ' Number_Buttons is the highest slot index, not a count of controls. Here it is 9,
                ' but no line in this case assigns slot 0, 6 or 9. Only slots 1 to 5, 7 and 8
                ' receive results directly, and 6 is only handed to BuildKMPlot as an index.
                Number_Buttons = 9
                ' ReDim without Preserve creates a fresh array with indices 0 to Number_Buttons:
                ' 10 elements here, all Nothing until assigned. Every index used below must stay
                ' at or under Number_Buttons, or the assignment throws IndexOutOfRangeException. A
                ' control placed in a new, higher slot therefore needs Number_Buttons raised
                ' first.
                ReDim Buttons_Txt(Number_Buttons)

                ' The calls between Build calls (Push, NextLine, NextColumn, SetColumn, MoveToY and
                ' the group calls) are Subs on the same Buttons object. Moving a Build call across
                ' one of them changes the state it runs against, so line order is part of the
                ' layout.
                Call Buttons.Push(140, 110)
                ' The two headings take slots 7 and 8, numbered after the input controls even
                ' though one is built before them. The slot a result lands in comes only from the
                ' index on the left of the assignment. Placement comes from the order of the
                ' calls, so renumbering a slot and moving a line are separate changes.
                Buttons_Txt(7) = Buttons.BuildHeading(StringTable2.GetText(355623), 0, 0, 0)

                ' The three combo boxes that follow pass the same 40 in their fourth position and
                ' differ in their captions and their fifth numbers: 545, 1156 and 1157. The text
                ' box before them is the only control in this case that passes a non-zero sixth
                ' number, 420.
                Buttons_Txt(1) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547888), StringTable2.GetText(547905), 554, 0, 420, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(2) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(547918), StringTable2.GetText(5877), 40, 545, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(3) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(547961), StringTable2.GetText(547988), 40, 1156, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(4) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(547993), StringTable2.GetText(20303), 40, 1157, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(8) = Buttons.BuildHeading(StringTable2.GetText(548020), 0, 0, 0)

                ' BuildKMPlot gets the whole Buttons_Txt array along with index 6, one past slot 5
                ' where its own result is stored. Arrays are reference types, so the call is able
                ' to write into Buttons_Txt itself. Check what it does with slot 6 and later
                ' before reusing those slots for other controls.
                Buttons_Txt(5) = Buttons.BuildKMPlot(KMPlotHelpers.PlotKind.SingleGroupPlain, 6, Buttons_Txt, 0)

            Case 12
                Helpfile = StringTable2.GetText(548061)
                ' 156 is also the highest slot this case writes to: a check box in the second
                ' block. The array is exactly large enough, and a control given slot 157 or higher
                ' would need this number raised.
                Number_Buttons = 156
                ReDim Buttons_Txt(Number_Buttons)

                ' Push gets a third argument, True, here. The same three-argument form opens the
                ' second and third blocks of this case. The final plot block opens with a
                ' two-argument Push.
                Call Buttons.Push(152, 220, True)
                ' This is the first Build after Push, so it runs against the freshly pushed state,
                ' ahead of the heading in slot 81. It is the only BuildPlotCommand call in the
                ' file.
                Buttons_Txt(122) = Buttons.BuildPlotCommand(StringTable2.GetText(543325), 0, 1601, 63, StringTable2.GetText(548138), 95, 400)

                Buttons_Txt(81) = Buttons.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

                ' Slots 63, 126, 123, 124 and 125 are filled in on-screen order, so here the slot
                ' numbers do not follow the layout. Any code that walked Buttons_Txt by index
                ' would meet these controls in a different order than they are built.
                Buttons_Txt(63) = Buttons.BuildVariablesBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 5, 2, 320, 0, 0, "", 0, 0)
                Buttons_Txt(126) = Buttons.BuildVariablesBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(548233), StringTable2.GetText(539593), 6, 2, 320, 0, 0, "", 0, 0)
                Buttons_Txt(123) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(548270), StringTable2.GetText(539774), 8, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(124) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(548305), StringTable2.GetText(539774), 9, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(125) = Buttons.BuildVariablesBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(543369), 10, 3, 320, 0, 0, "", 0, 0)

                ' Second block of this dialog. From here on, rows are built with NextColumn and
                ' NextLine pairs: the control before NextColumn sits on the left, the one after it
                ' on the right of the same row.
                Call Buttons.Push(115, 110, True)
                ' This heading is the first call after the second Push. Every row below it in this
                ' block depends on the column state that this Push leaves behind.
                Buttons_Txt(82) = Buttons.BuildHeading(StringTable2.GetText(548340), 0, 0, 0)

                ' The combo in slot 142 and the label in slot 143 after NextColumn make up one
                ' row. Case 16 builds the same pair with the same caption texts, but with 1606
                ' instead of 1602 in the combo and 225 instead of 215 in the label.
                Buttons_Txt(142) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 50, 60, 0, 118, "", 0, 0, 0)

                Call Buttons.NextColumn()

                Buttons_Txt(143) = Buttons.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)

                Call Buttons.NextLine()
                ' Both check boxes are built before NextColumn, so both run against the
                ' left-column state of the same row. Check box 128 passes a non-empty fifth
                ' argument, where 127 and most check boxes in this file pass an empty string.
                Buttons_Txt(127) = Buttons.BuildCheckBox(StringTable2.GetText(548470), 1, 11, 0, "", 0, 0)
                Buttons_Txt(128) = Buttons.BuildCheckBox(StringTable2.GetText(548593), 1, 14, 0, StringTable2.GetText(548654), 0, 0)

                Call Buttons.NextColumn()

                ' Case 16 builds a list box with the same caption and the same five numbers (1604,
                ' 36, 140, 270, 55). A change meant for both dialogs has to be made in both
                ' places.
                Buttons_Txt(146) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(548667), 0, 1604, 36, 140, 270, 55, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(102) = Buttons.BuildCheckBox(StringTable2.GetText(548682), 0, 18, 0, StringTable2.GetText(548743), 0, 0)

                Call Buttons.NextColumn()

                ' The trailing label in slot 147 belongs to this row. It is built after the combo
                ' box without a NextLine in between.
                Buttons_Txt(110) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(548806), StringTable2.GetText(548843), 1605, 51, 123, 271, 124, "", 0, 0, 0)

                Buttons_Txt(147) = Buttons.BuildLabel(StringTable2.GetText(29083), 520, 0, 0, 0)

                Call Buttons.NextLine()
                ' The next two rows have the same shape. Each has a combo on the left passing 90,
                ' 58 and 95, then, after NextColumn, a list box passing 120, 271 and 124. Apart
                ' from their captions, the rows differ only in the first numbers of each call.
                Buttons_Txt(105) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(548860), StringTable2.GetText(548885), 645, 1560, 90, 58, 95, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(109) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, 120, 271, 124, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(107) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, 90, 58, 95, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(108) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, 120, 271, 124, "", 0, 0, 0)

                Call Buttons.NextLine()
                ' These two check boxes, with the same captions and the numbers 67 and 68, also
                ' appear in case 16 at slots 32 and 33.
                Buttons_Txt(155) = Buttons.BuildCheckBox(StringTable2.GetText(548969), 0, 67, 0, "", 0, 0)
                Buttons_Txt(156) = Buttons.BuildCheckBox(StringTable2.GetText(549076), 0, 68, 0, "", 0, 0)

                Buttons_Txt(134) = Buttons.BuildHeading(StringTable2.GetText(549133), 0, 0, 0)

                ' The combo in slot 70 and the text box in slot 69 are both built before
                ' NextColumn, so they stack on the left side of this row. Case 16 builds the same
                ' pair of captions as two combo boxes, passing 51 where this combo passes 9.
                Buttons_Txt(70) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 52, 90, 0, 92, "", 0, 0, 0)
                Buttons_Txt(69) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(549144), StringTable2.GetText(117383), 1203, 0, 90, 0, 92, "", 0, 0, 0, 0)

                Call Buttons.NextColumn()
                ' Case 16 builds this list box with the same caption and numbers, except for a
                ' second number of 70 instead of 35.
                Buttons_Txt(145) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549171), 0, 1603, 35, 215, 235, 35, "", 0, 0, 0)

                Call Buttons.NextLine()
                ' In the rows that follow, the right-hand check boxes (137, 138) pass 300 in their
                ' fourth position, and the left-hand ones pass 0. Case 16 repeats this split, with
                ' 300 on its right-hand boxes 38 and 40.
                Buttons_Txt(118) = Buttons.BuildSubHeading(StringTable2.GetText(549178), 0, 0, 0, 0)
                Buttons_Txt(129) = Buttons.BuildCheckBox(StringTable2.GetText(549199), 1, 19, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(137) = Buttons.BuildCheckBox(StringTable2.GetText(549242), 0, 29, 300, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(130) = Buttons.BuildCheckBox(StringTable2.GetText(549319), 1, 21, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(138) = Buttons.BuildCheckBox(StringTable2.GetText(549366), 0, 30, 300, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(139) = Buttons.BuildCheckBox(StringTable2.GetText(549447), 0, 32, 0, StringTable2.GetText(549460), 0, 0)

                Call Buttons.NextColumn()
                ' The two text boxes on the right of this row share 90 and 30 and the same second
                ' caption. Apart from their first captions, they differ only in their seventh
                ' number, 125 and 260.
                Buttons_Txt(140) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(549493), StringTable2.GetText(100862), 33, 0, 90, 125, 30, "", 0, 0, 0, 0)
                Buttons_Txt(141) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(549500), StringTable2.GetText(100862), 34, 0, 90, 260, 30, "", 0, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(144) = Buttons.BuildSubHeading(StringTable2.GetText(409008), 0, 0, 0, 0)
                Buttons_Txt(103) = Buttons.BuildCheckBox(StringTable2.GetText(549507), 0, 23, 0, StringTable2.GetText(549544), 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(104) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(549557), StringTable2.GetText(549598), 651, 37, 0, 240, 146, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(75) = Buttons.BuildCheckBox(StringTable2.GetText(549609), 1, 24, 0, "", 0, 0)
                Buttons_Txt(132) = Buttons.BuildCheckBox(StringTable2.GetText(549644), 1, 25, 0, "", 0, 0)

                Buttons_Txt(135) = Buttons.BuildHeading(StringTable2.GetText(549691), 0, 0, 0)

                Buttons_Txt(131) = Buttons.BuildCheckBox(StringTable2.GetText(549714), 1, 26, 0, StringTable2.GetText(549755), 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(149) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(540441), 9, 54, 90, 240, 130, "", 0, 0, 0)

                ' NextLine closes the open row before Push starts the third block, so the pushed
                ' state does not begin in the middle of a two-column row.
                Call Buttons.NextLine()

                Call Buttons.Push(115, 110, True)
                Buttons_Txt(84) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

                ' This pair of list boxes, with the same captions and the numbers 5/278 and 4/285,
                ' appears again in case 19. The first of them alone recurs in cases 13, 15, 17, 18
                ' and 20.
                Buttons_Txt(72) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(73) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(150) = Buttons.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' All four list boxes pass 1607, 76, 120, 0 and 260 and differ only in caption and
                ' in their second number (0, 0, 7, 6). Case 16 builds the same four with 65 in
                ' place of 76.
                Buttons_Txt(151) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(152) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(153) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549959), 7, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(154) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)

                ' This Push has no third argument, unlike the three earlier ones in this case. The
                ' plot options below are built against that state.
                Call Buttons.Push(115, 110)
                Buttons_Txt(83) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                Call Buttons.BeginGroup()

                ' Each plot build in this block comes after a check box that passes 108 as its
                ' third number. The plot call stores its result in one slot and receives the next
                ' index together with the array: 24 and 25 here, 28 and 29, 35 and 36, 44 and 45.
                Buttons_Txt(76) = Buttons.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                Buttons_Txt(24) = Buttons.BuildHistogram(_HistoPlotSubType.Regular, 25, Buttons_Txt, 0)

                Call Buttons.EndGroup()
                ' SetTop is called with 230, then 440, then 35. Each check box and plot pair is
                ' built after a different SetTop value, so moving a pair without its SetTop call
                ' changes the value it runs against.
                Call Buttons.SetTop(230)

                Buttons_Txt(77) = Buttons.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                Buttons_Txt(28) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.ManyGroups, 29, Buttons_Txt, 0, 0)

                Call Buttons.EndGroup()
                Call Buttons.SetTop(440)

                Buttons_Txt(78) = Buttons.BuildCheckBox(StringTable2.GetText(38951), 1, 108, 0, "", 0, 0)
                ' Slot 35 is filled by FormatButtonLine rather than a Build method. It still
                ' follows the pattern of passing the result slot plus one, 36, along with the
                ' array.
                Buttons_Txt(35) = Buttons.FormatButtonLine(_ButtonType.ButtonBoxPlot1_61, 36, Buttons_Txt, 0, 0, 0, 1, 1, 0, 0, 0)

                Call Buttons.SetTop(35)

                ' This subheading uses the same caption text as check box 102 in the second block
                ' of this case.
                Buttons_Txt(136) = Buttons.BuildSubHeading(StringTable2.GetText(548682), 0, 0, 0, 0)

                Buttons_Txt(43) = Buttons.BuildCheckBox(StringTable2.GetText(550000), 1, 108, 0, "", 0, 0)
                Buttons_Txt(44) = Buttons.BuildHistogram(_HistoPlotSubType.Regular, 45, Buttons_Txt, 0)

            Case 13
                Helpfile = StringTable2.GetText(550081)
                ' 111 matches the highest slot this case writes to: the label title in slot 111 in
                ' the second header row.
                Number_Buttons = 111
                ReDim Buttons_Txt(Number_Buttons)

                ' Case 14 opens with the same Push(40, 200) and the same heading and subheading
                ' texts, stored in slots 101 and 117 instead of 91 and 109.
                Call Buttons.Push(40, 200)
                Buttons_Txt(91) = Buttons.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                Buttons_Txt(109) = Buttons.BuildSubHeading(StringTable2.GetText(526489), 0, 0, 0, 0)

                ' The label title on the left passes 73, and the one after NextColumn passes 319.
                ' The second header row below repeats this pair exactly in slots 21 and 111.
                Buttons_Txt(20) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 73, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(108) = Buttons.BuildLabelTitle(StringTable2.GetText(550160), 319, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(36973), StringTable2.GetText(539774), 563, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.NextColumn()
                ' The five list boxes Plot1Columns to Plot5Columns pass identical numbers (5, 143,
                ' 538, 110, 292) and differ only in their literal names. Those names are string
                ' literals, not StringTable2 lookups, so the text table has no effect on them.
                Buttons_Txt(2) = Buttons.BuildListBox(_ButtonType.List_1, "Plot1Columns", 5, 143, 538, 110, 292, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(110) = Buttons.BuildSubHeading(StringTable2.GetText(550191), 0, 0, 0, 0)

                Buttons_Txt(21) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 73, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(111) = Buttons.BuildLabelTitle(StringTable2.GetText(550160), 319, 0, 0, 0)

                Call Buttons.NextLine()
                ' This box and the three below it pass 1238 and a non-empty eighth argument, where
                ' the first variable box in slot 1 passes 563 and an empty string. Case 14 builds
                ' variable boxes with the same four captions and 1238.
                Buttons_Txt(3) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550238), StringTable2.GetText(539774), 1238, 0, 0, 0, StringTable2.GetText(550243), 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(4) = Buttons.BuildListBox(_ButtonType.List_1, "Plot2Columns", 5, 143, 538, 110, 292, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(5) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550252), StringTable2.GetText(539869), 1238, 0, 0, 0, StringTable2.GetText(539932), 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(6) = Buttons.BuildListBox(_ButtonType.List_1, "Plot3Columns", 5, 143, 538, 110, 292, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(7) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550257), StringTable2.GetText(539869), 1238, 0, 0, 0, StringTable2.GetText(550262), 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(8) = Buttons.BuildListBox(_ButtonType.List_1, "Plot4Columns", 5, 143, 538, 110, 292, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(9) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(36978), StringTable2.GetText(539869), 1238, 0, 0, 0, StringTable2.GetText(550271), 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(10) = Buttons.BuildListBox(_ButtonType.List_1, "Plot5Columns", 5, 143, 538, 110, 292, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(92) = Buttons.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)

                ' SetColumn(140, 420) comes right after a heading and before any Build in this
                ' block, so the two combos and the check box that follow all run against it.
                Call Buttons.SetColumn(140, 420)
                Buttons_Txt(13) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550282), StringTable2.GetText(550315), 151, 565, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(14) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550320), StringTable2.GetText(550315), 151, 565, 0, 0, 0, "", 0, 0, 0)
                ' The check box in slot 11, with caption 550357 and 543, is also built in case 17
                ' (slot 5) and case 20 (slot 4), each time right after a heading.
                Buttons_Txt(11) = Buttons.BuildCheckBox(StringTable2.GetText(550357), 0, 543, 0, "", 0, 0)

                ' Push(105, 120) opens a block that is repeated nearly call for call in cases 15,
                ' 17 and 20. One combo passing 131/528, three text boxes passing 531, 529 and 530,
                ' then combos passing 129/532 and 140/542.
                Call Buttons.Push(105, 120)
                Buttons_Txt(93) = Buttons.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)

                Buttons_Txt(46) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)
                ' The slots are filled as 46, 49, 47, 48, 50, 51: slot 49 is built before 47 and
                ' 48. Cases 17 and 20 use the same numbering, and case 15 uses 63, 66, 64, 65, 67,
                ' 68 in the same build order.
                Buttons_Txt(49) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(47) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(48) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(50) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(51) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(94) = Buttons.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

                ' Check boxes here and in the plot block below all pass 226 as their third number.
                ' Only the first two of these three pass 1 as their second number.
                Buttons_Txt(56) = Buttons.BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)
                Buttons_Txt(57) = Buttons.BuildCheckBox(StringTable2.GetText(550496), 1, 226, 0, "", 0, 0)
                Buttons_Txt(58) = Buttons.BuildCheckBox(StringTable2.GetText(550555), 0, 226, 0, "", 0, 0)

                Buttons_Txt(96) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

                ' Slots 54, 53 and 52 are again filled in descending order. Cases 17 and 20 repeat
                ' this exact combo and list box sequence with the same slots.
                Buttons_Txt(54) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(53) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(52) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(95) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                ' BeginGroup is followed by two check box and plot pairs, then EndGroup and
                ' SetTop(328), then two more pairs. The same shape, with 328, appears in cases 15,
                ' 17, 18 and 20.
                Call Buttons.BeginGroup()
                Buttons_Txt(87) = Buttons.BuildCheckBox(StringTable2.GetText(550611), 1, 226, 0, "", 0, 0)
                ' In this file, ResidvsX and ResidvsRow scatter plots pass 0, 0, 1, 1 after the
                ' array. Most OneGroup plots pass 0, 0, 0, and case 19 passes 0, 0, 1, 1 with
                ' OneGroup. The plot result goes into slot 71, and the next index, 72, is passed
                ' with the array.
                Buttons_Txt(71) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 72, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(89) = Buttons.BuildCheckBox(StringTable2.GetText(550666), 1, 226, 0, "", 0, 0)
                Buttons_Txt(73) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 74, Buttons_Txt, 0, 0)
                Call Buttons.EndGroup()
                Call Buttons.SetTop(328)

                Buttons_Txt(88) = Buttons.BuildCheckBox(StringTable2.GetText(550727), 1, 226, 0, "", 0, 0)
                Buttons_Txt(101) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 102, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(90) = Buttons.BuildCheckBox(StringTable2.GetText(550792), 1, 226, 0, "", 0, 0)
                Buttons_Txt(105) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 106, Buttons_Txt, 0, 0)

                ' Push(205, 200) opens an output block of four TextBoxSingleVarOutput_49 boxes,
                ' each passing 227. The slots are filled as 83, 85, 86, 84, the same in cases 17
                ' and 20. Case 15 uses 122, 124, 125, 123.
                Call Buttons.Push(205, 200)
                Buttons_Txt(97) = Buttons.BuildHeading(StringTable2.GetText(550863), 0, 0, 0)

                Buttons_Txt(83) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(85) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(86) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(84) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)

            Case 14
                Helpfile = StringTable2.GetText(551120)
                ' 117 matches the subheading built in slot 117, the highest slot written here.
                Number_Buttons = 117
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(40, 200)
                Buttons_Txt(101) = Buttons.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                Buttons_Txt(117) = Buttons.BuildSubHeading(StringTable2.GetText(526489), 0, 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(109) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 73, 0, 0, 0)
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(36973), StringTable2.GetText(539774), 1239, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()

                ' sp holds the range text for the next FormatRange call. It is assigned just
                ' before each of the four variable boxes that use it. FormatRange(sp, "") is
                ' evaluated as an argument before BuildSingleVarBox runs, so moving an sp
                ' assignment below its box would pass the previous group's text instead.
                Dim sp As String
                ' yp, t and zp are the fourth numbers given to the check boxes in all five grids
                ' below. yp goes to each left-column box, t to the first box after NextColumn, and
                ' zp to the second box after NextColumn on a grid's first row. Changing one of
                ' them changes all five grids at once.
                Dim yp As Integer = 335
                Dim t As Integer = 455
                Dim zp As Integer = 565

                ' The label title gets yp - 3, which is 332 with yp at 335, so it always stays 3
                ' below the value the left-column check boxes receive. The second label title uses
                ' the same expression.
                Buttons_Txt(103) = Buttons.BuildLabelTitle(StringTable2.GetText(551179), yp - 3, 0, 0, 0)

                ' Spacer results are stored in slots like controls: 97 and 98 with -2, 87, 88 and
                ' 89 with 10, 99, 100 and 111 with 8, and 90 and 91 with 15. They count against
                ' Number_Buttons like any control.
                Buttons_Txt(97) = Buttons.FormatVertSpacer(-2)

                ' The grid is built across rows but numbered down columns: the left column is 6,
                ' 7, 8, the middle 9, 10, 11, and the lone box on the far right is 12. The later
                ' grids shift this pattern by seven: 13 to 19, 20 to 26, 27 to 33 and 34 to 40.
                Buttons_Txt(6) = Buttons.BuildCheckBox(StringTable2.GetText(551212), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(9) = Buttons.BuildCheckBox(StringTable2.GetText(551223), 0, 549, t, "", 0, 0)
                Buttons_Txt(12) = Buttons.BuildCheckBox(StringTable2.GetText(551234), 0, 549, zp, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(7) = Buttons.BuildCheckBox(StringTable2.GetText(551241), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(10) = Buttons.BuildCheckBox(StringTable2.GetText(551248), 0, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(8) = Buttons.BuildCheckBox(StringTable2.GetText(551263), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                ' Each of the five grids has exactly one box that passes 1 as its second number:
                ' the last middle one (11, 18, 25, 32, 39). Every other grid box passes 0, and all
                ' of them pass 549.
                Buttons_Txt(11) = Buttons.BuildCheckBox(StringTable2.GetText(413411), 1, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(102) = Buttons.BuildSubHeading(StringTable2.GetText(547477), 0, 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(110) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 73, 0, 0, 0)

                sp = StringTable2.GetText(551282)

                ' This is the first read of sp, and the assignment just above comes before it. The
                ' variable box passes 1238, like the ones in the later groups.
                Buttons_Txt(2) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550238), StringTable2.GetText(539774), 1238, 0, 0, 0, Buttons.FormatRange(sp, ""), 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(108) = Buttons.BuildLabelTitle(StringTable2.GetText(551179), yp - 3, 0, 0, 0)

                Buttons_Txt(98) = Buttons.FormatVertSpacer(-2)

                Buttons_Txt(13) = Buttons.BuildCheckBox(StringTable2.GetText(551327), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(16) = Buttons.BuildCheckBox(StringTable2.GetText(551338), 0, 549, t, "", 0, 0)
                Buttons_Txt(19) = Buttons.BuildCheckBox(StringTable2.GetText(551349), 0, 549, zp, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(14) = Buttons.BuildCheckBox(StringTable2.GetText(551356), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(17) = Buttons.BuildCheckBox(StringTable2.GetText(551363), 0, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(15) = Buttons.BuildCheckBox(StringTable2.GetText(551378), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(18) = Buttons.BuildCheckBox(StringTable2.GetText(42258), 1, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                ' The groups for slots 3, 4 and 5 follow the same sequence: spacer 10, BeginGroup,
                ' sp reassigned, a variable box with FormatRange(sp, ""), EndGroup, spacer 8, then
                ' a grid. Copying one group to add another means copying all of those steps in
                ' that order.
                Buttons_Txt(87) = Buttons.FormatVertSpacer(10)

                Call Buttons.BeginGroup()
                sp = StringTable2.GetText(551397)

                Buttons_Txt(3) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550252), StringTable2.GetText(539869), 1238, 0, 0, 0, Buttons.FormatRange(sp, ""), 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(99) = Buttons.FormatVertSpacer(8)

                Buttons_Txt(20) = Buttons.BuildCheckBox(StringTable2.GetText(551442), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(23) = Buttons.BuildCheckBox(StringTable2.GetText(551453), 0, 549, t, "", 0, 0)
                Buttons_Txt(26) = Buttons.BuildCheckBox(StringTable2.GetText(551464), 0, 549, zp, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(21) = Buttons.BuildCheckBox(StringTable2.GetText(551471), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(24) = Buttons.BuildCheckBox(StringTable2.GetText(551478), 0, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(22) = Buttons.BuildCheckBox(StringTable2.GetText(551493), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(25) = Buttons.BuildCheckBox(StringTable2.GetText(413405), 1, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(88) = Buttons.FormatVertSpacer(10)

                Call Buttons.BeginGroup()
                sp = StringTable2.GetText(551512)

                Buttons_Txt(4) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(550257), StringTable2.GetText(539869), 1238, 0, 0, 0, Buttons.FormatRange(sp, ""), 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(100) = Buttons.FormatVertSpacer(8)

                Buttons_Txt(27) = Buttons.BuildCheckBox(StringTable2.GetText(551557), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(30) = Buttons.BuildCheckBox(StringTable2.GetText(551568), 0, 549, t, "", 0, 0)
                Buttons_Txt(33) = Buttons.BuildCheckBox(StringTable2.GetText(551579), 0, 549, zp, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(28) = Buttons.BuildCheckBox(StringTable2.GetText(551586), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(31) = Buttons.BuildCheckBox(StringTable2.GetText(551593), 0, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(29) = Buttons.BuildCheckBox(StringTable2.GetText(551608), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(32) = Buttons.BuildCheckBox(StringTable2.GetText(506202), 1, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(89) = Buttons.FormatVertSpacer(10)

                Call Buttons.BeginGroup()
                sp = StringTable2.GetText(551627)

                Buttons_Txt(5) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(36978), StringTable2.GetText(539869), 1238, 0, 0, 0, Buttons.FormatRange(sp, ""), 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(111) = Buttons.FormatVertSpacer(8)

                Buttons_Txt(34) = Buttons.BuildCheckBox(StringTable2.GetText(551672), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(37) = Buttons.BuildCheckBox(StringTable2.GetText(551683), 0, 549, t, "", 0, 0)
                Buttons_Txt(40) = Buttons.BuildCheckBox(StringTable2.GetText(551694), 0, 549, zp, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(35) = Buttons.BuildCheckBox(StringTable2.GetText(551701), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(38) = Buttons.BuildCheckBox(StringTable2.GetText(551708), 0, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(36) = Buttons.BuildCheckBox(StringTable2.GetText(551723), 0, 549, yp, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(39) = Buttons.BuildCheckBox(StringTable2.GetText(413408), 1, 549, t, "", 0, 0)

                Call Buttons.NextLine()
                Call Buttons.EndGroup()
                ' Push(68, 140) starts the lower block after the last grid. Its first row is a
                ' heading and a left label title passing 0.
                Call Buttons.Push(68, 140)

                Buttons_Txt(104) = Buttons.BuildHeading(StringTable2.GetText(541909), 0, 0, 0)
                Buttons_Txt(105) = Buttons.BuildLabelTitle(StringTable2.GetText(12379), 0, 0, 0, 0)

                Call Buttons.NextColumn()
                ' The three column titles pass 100, 270 and 440, stepping by 170. The two list box
                ' columns below start at SetLeft(238) and SetLeft(408), also 170 apart. Each
                ' SetLeft value is 32 below its column title's number, so changing one without the
                ' other breaks that offset.
                Buttons_Txt(112) = Buttons.BuildLabelTitle(StringTable2.GetText(551742), 100, 0, 0, 0)
                Buttons_Txt(113) = Buttons.BuildLabelTitle(StringTable2.GetText(551775), 270, 0, 0, 0)
                Buttons_Txt(114) = Buttons.BuildLabelTitle(StringTable2.GetText(551802), 440, 0, 0, 0)

                Call Buttons.NextLine()
                Call Buttons.BeginGroup()
                ' The first column's five list boxes all pass 152 and 1240. The first three pass 5
                ' as their second number; the Values and Labels columns pass 5 only for their
                ' first two rows.
                Buttons_Txt(42) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(28068), 5, 152, 1240, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(43) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(20294), 5, 152, 1240, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(44) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(20300), 5, 152, 1240, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(45) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(28071), 0, 152, 1240, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(46) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(20303), 0, 152, 1240, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                ' StartColumns comes after EndGroup and before the first SetLeft. The Values and
                ' Labels columns are built between it and EndColumns.
                Call Buttons.StartColumns()

                Call Buttons.SetLeft(238)

                ' Plot1Values to Plot5Values are literal names passing 1241. The Labels column
                ' repeats the shape with 1242, so a row's slot in each column is its first-column
                ' slot plus 5 or plus 10 (for example 43, 48, 53).
                Buttons_Txt(47) = Buttons.BuildListBox(_ButtonType.List_1, "Plot1Values", 5, 152, 1241, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(48) = Buttons.BuildListBox(_ButtonType.List_1, "Plot2Values", 5, 152, 1241, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(49) = Buttons.BuildListBox(_ButtonType.List_1, "Plot3Values", 0, 152, 1241, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(50) = Buttons.BuildListBox(_ButtonType.List_1, "Plot4Values", 0, 152, 1241, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(51) = Buttons.BuildListBox(_ButtonType.List_1, "Plot5Values", 0, 152, 1241, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Call Buttons.SetLeft(408)

                Buttons_Txt(52) = Buttons.BuildListBox(_ButtonType.List_1, "Plot1Labels", 5, 152, 1242, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(53) = Buttons.BuildListBox(_ButtonType.List_1, "Plot2Labels", 5, 152, 1242, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(54) = Buttons.BuildListBox(_ButtonType.List_1, "Plot3Labels", 0, 152, 1242, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(55) = Buttons.BuildListBox(_ButtonType.List_1, "Plot4Labels", 0, 152, 1242, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(56) = Buttons.BuildListBox(_ButtonType.List_1, "Plot5Labels", 0, 152, 1242, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndColumns()
                Buttons_Txt(90) = Buttons.FormatVertSpacer(15)
                ' After EndColumns, SetLeft(120) positions the three list boxes below. The first
                ' two pass 1243 and the third passes 1244.
                Call Buttons.SetLeft(120)

                Buttons_Txt(57) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(551823), 5, 152, 1243, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(58) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(551844), 5, 152, 1243, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(59) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(551865), 0, 152, 1244, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(91) = Buttons.FormatVertSpacer(15)
                Buttons_Txt(65) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(551892), StringTable2.GetText(91445), 69, 552, 70, 0, 0, "", 0, 0, 0)
                ' Slot 66 repeats the combo built in cases 13, 15, 17 and 20 with the same
                ' captions and 140/542. Case 18 builds it with 120 in the sixth position.
                Buttons_Txt(66) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(68, 250)

                Buttons_Txt(107) = Buttons.BuildHeading(StringTable2.GetText(551925), 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(106) = Buttons.BuildLabelTitle(StringTable2.GetText(542332), 0, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(115) = Buttons.BuildLabelTitle(StringTable2.GetText(550282), 100, 0, 0, 0)

                Call Buttons.NextLine()
                ' Left-column title combos take odd slots and right-column ones even slots: plot k
                ' uses slot 65 + 2k on the left and 66 + 2k on the right. So plot 4 uses 73 and
                ' 74, and plot 10 uses 85 and 86. Each left combo has a literal "Plot N Title"
                ' second caption.
                Buttons_Txt(67) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(28068), "Plot 1 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(69) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(20294), "Plot 2 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(71) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(20300), "Plot 3 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(73) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(28071), "Plot 4 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(75) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(20303), "Plot 5 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(77) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(28074), "Plot 6 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(79) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(28077), "Plot 7 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(81) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(20306), "Plot 8 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(83) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(91437), "Plot 9 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(85) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(20309), "Plot 10 Title", 151, 567, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                ' SetLeft(348) sits 32 below the 380 passed to the label title in slot 116, the
                ' same 32 offset the upper columns use.
                Call Buttons.SetLeft(348)

                Buttons_Txt(116) = Buttons.BuildLabelTitle(StringTable2.GetText(550320), 380, 0, 0, 0)

                ' These ten combos pass empty strings for both captions but the same 151 and 567
                ' as the left-column combos. They are built in the same order as the left column,
                ' plot 1 to plot 10.
                Buttons_Txt(68) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(70) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(72) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(74) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(76) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(78) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(80) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(82) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(84) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(86) = Buttons.BuildComboBox(_ButtonType.Combo_4, "", "", 151, 567, 0, 0, 0, "", 0, 0, 0)

            Case 15
                Helpfile = StringTable2.GetText(551952)
                ' 165 leaves room above 163, the highest slot written directly here, and above
                ' 164, the index passed to the last scatter plot.
                Number_Buttons = 165
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(150, 110)
                Buttons_Txt(130) = Buttons.BuildHeading(StringTable2.GetText(526489), 0, 0, 0)

                ' The line continuation is only layout of the source. This is the only
                ' BuildSingleVarBox call in the file with a non-zero fifth number, 200.
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(547432), StringTable2.GetText(539774), 1236, _
                        200, 0, 0, "", 0, 0, 0)
                Buttons_Txt(131) = Buttons.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)
                Buttons_Txt(92) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(132) = Buttons.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)
                ' This is the only control in the file built with TextBoxScroll_33. It passes
                ' 1202, 4 and 420.
                Buttons_Txt(2) = Buttons.BuildTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(542332), StringTable2.GetText(552059), 1202, 4, 420, 0, 0, "", 0, 0, 0, 0)

                Buttons_Txt(133) = Buttons.BuildHeading(StringTable2.GetText(552070), 0, 0, 0)
                Call Buttons.BeginGroup()
                Buttons_Txt(134) = Buttons.BuildLabelTitle(StringTable2.GetText(552103), 0, 0, 0, 0)
                ' In each row and column section, row combos take odd slots and column combos even
                ' ones: item i uses slot 2i + 1 for its row and 2i + 2 for its column. Here Title,
                ' the third item, is slots 7 and 8. The next section continues at 17 and 18.
                Call Buttons.SetColumn(3, 110)

                Buttons_Txt(3) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelRow", StringTable2.GetText(2624), 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(5) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionRow", StringTable2.GetText(2604), 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(7) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleRow", "Title Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(9) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal1", "Treatment Value 1", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(11) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal2", "Treatment Value 2", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(13) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal3", "Treatment Value 3", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(15) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal4", "Treatment Value 4", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Call Buttons.EndGroup()
                Buttons_Txt(135) = Buttons.BuildLabelTitle(StringTable2.GetText(552124), 155, 0, 0, 0)
                ' The right-hand pair of sections repeats the left-hand pair with 315 added to
                ' each SetColumn first number (3 to 318, 123 to 438). The second numbers stay at
                ' 110 for row combos and 170 for column combos.
                Call Buttons.SetColumn(123, 170)

                Buttons_Txt(4) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(6) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(8) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(10) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol1", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(12) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol2", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(14) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol3", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(16) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol4", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(136) = Buttons.BuildLabelTitle(StringTable2.GetText(552103), 350, 0, 0, 0)

                Call Buttons.SetColumn(318, 110)

                ' These row combos use literal names and literal captions. The matching combos at
                ' slots 3 and 5 in the first section take their captions from StringTable2.
                Buttons_Txt(17) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelRow", "Variable Label Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(19) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionRow", "Caption Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(21) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleRow", "Title Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(23) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal1", "Treatment Value 1", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(25) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal2", "Treatment Value 2", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(27) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal3", "Treatment Value 3", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(29) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal4", "Treatment Value 4", 145, 533, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(137) = Buttons.BuildLabelTitle(StringTable2.GetText(552124), 470, 0, 0, 0)

                Call Buttons.SetColumn(438, 170)

                Buttons_Txt(18) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(20) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(22) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(24) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol1", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(26) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol2", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(28) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol3", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(30) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol4", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)

                ' The second heading repeats the row and column sections with an eighth item,
                ' TreatmentVal5. The numbering therefore steps by 16 instead of 14: 31 to 46 on
                ' the left, 47 to 62 on the right.
                Call Buttons.Push(150, 110)
                Buttons_Txt(138) = Buttons.BuildHeading(StringTable2.GetText(552174), 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(139) = Buttons.BuildLabelTitle(StringTable2.GetText(552103), 0, 0, 0, 0)
                Call Buttons.SetColumn(3, 110)

                Buttons_Txt(31) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelRow", "Variable Label Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(33) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionRow", "Caption Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(35) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleRow", "Title Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(37) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal1", "Treatment Value 1", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(39) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal2", "Treatment Value 2", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(41) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal3", "Treatment Value 3", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(43) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal4", "Treatment Value 4", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(45) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal5", "Treatment Value 5", 145, 533, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(140) = Buttons.BuildLabelTitle(StringTable2.GetText(552124), 155, 0, 0, 0)

                Call Buttons.SetColumn(123, 170)

                Buttons_Txt(32) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(34) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(36) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(38) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol1", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(40) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol2", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(42) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol3", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(44) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol4", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(46) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol5", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(141) = Buttons.BuildLabelTitle(StringTable2.GetText(552103), 350, 0, 0, 0)

                Call Buttons.SetColumn(318, 110)

                Buttons_Txt(47) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelRow", "Variable Label Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(49) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionRow", "Caption Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(51) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleRow", "Title Row", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(53) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal1", "Treatment Value 1", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(55) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal2", "Treatment Value 2", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(57) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal3", "Treatment Value 3", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(59) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal4", "Treatment Value 4", 145, 533, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(61) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentVal5", "Treatment Value 5", 145, 533, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.EndGroup()
                Buttons_Txt(142) = Buttons.BuildLabelTitle(StringTable2.GetText(552124), 470, 0, 0, 0)

                Call Buttons.SetColumn(438, 170)

                Buttons_Txt(48) = Buttons.BuildComboBox(_ButtonType.Combo_4, "VariableLabelCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(50) = Buttons.BuildComboBox(_ButtonType.Combo_4, "CaptionCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(52) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TitleCol", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(54) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol1", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(56) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol2", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(58) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol3", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(60) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol4", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(62) = Buttons.BuildComboBox(_ButtonType.Combo_4, "TreatmentValCol5", StringTable2.GetText(552153), 146, 534, 0, 0, 0, "", 0, 0, 0)

                ' Same Push(105, 120) block as in cases 13, 17 and 20, with slots 63 to 68 instead
                ' of 46 to 51, filled in the order 63, 66, 64, 65, 67, 68.
                Call Buttons.Push(105, 120)
                Buttons_Txt(143) = Buttons.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)

                Buttons_Txt(63) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(66) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(64) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(65) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(67) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(68) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                ' This block's heading and its third check box use different caption texts than
                ' the matching block in cases 13, 17 and 20. The numbers 1 and 226 are unchanged.
                Buttons_Txt(144) = Buttons.BuildHeading(StringTable2.GetText(552231), 0, 0, 0)

                Buttons_Txt(93) = Buttons.BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)
                Buttons_Txt(94) = Buttons.BuildCheckBox(StringTable2.GetText(550496), 1, 226, 0, "", 0, 0)
                Buttons_Txt(95) = Buttons.BuildCheckBox(StringTable2.GetText(552282), 0, 226, 0, "", 0, 0)
                Buttons_Txt(146) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

                Buttons_Txt(70) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(69) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(145) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(99) = Buttons.BuildCheckBox(StringTable2.GetText(426899), 1, 226, 0, "", 0, 0)
                Buttons_Txt(151) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 152, Buttons_Txt, 0, 0)
                Buttons_Txt(98) = Buttons.BuildCheckBox(StringTable2.GetText(552353), 1, 226, 0, "", 0, 0)
                ' This is the only ResidvsRow scatter plot in the file. It stores into slot 155
                ' and receives index 156 with the array.
                Buttons_Txt(155) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsRow, 156, Buttons_Txt, 0, 0, 1, 1)

                Call Buttons.EndGroup()
                Call Buttons.SetTop(328)

                Buttons_Txt(97) = Buttons.BuildCheckBox(StringTable2.GetText(552386), 1, 226, 0, "", 0, 0)
                Buttons_Txt(159) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 160, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(96) = Buttons.BuildCheckBox(StringTable2.GetText(552421), 1, 226, 0, "", 0, 0)
                Buttons_Txt(163) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 164, Buttons_Txt, 0, 0, 1, 1)

                Call Buttons.Push(205, 200)
                Buttons_Txt(147) = Buttons.BuildHeading(StringTable2.GetText(550863), 0, 0, 0)

                ' The four output boxes fill slots 122, 124, 125, 123, matching the 83, 85, 86, 84
                ' order used by the same block in the other cases.
                Buttons_Txt(122) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(124) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(125) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(123) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)

            Case 16
                Helpfile = StringTable2.GetText(552450)
                ' 44 matches the list box in slot 44 near the end of this case, the highest slot
                ' written here.
                Number_Buttons = 44
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(135, 140)
                Buttons_Txt(22) = Buttons.BuildHeading(StringTable2.GetText(552475), 0, 0, 0)
                ' The two labels pass 210 and 383. The right-column text boxes below pass the same
                ' 210 in their seventh position.
                Buttons_Txt(15) = Buttons.BuildLabel(StringTable2.GetText(118774), 210, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(16) = Buttons.BuildLabel(StringTable2.GetText(118789), 383, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(1) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(166126), StringTable2.GetText(20309), 55, 0, 0, 0, 0, "", 0, 0, 0, 0)

                Call Buttons.NextColumn()
                ' Right-column text boxes use literal names instead of StringTable2 lookups for
                ' their first caption. The boxes in slots 5 and 7 both pass "TitleRight".
                Buttons_Txt(5) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "TitleRight", StringTable2.GetText(20309), 56, 0, 0, 210, 0, "", 0, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(2) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(471434), StringTable2.GetText(20294), 57, 0, 0, 0, 0, "", 0, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(6) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "CaptionRight", StringTable2.GetText(20300), 57, 0, 0, 210, 0, "", 0, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(3) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(471327), StringTable2.GetText(552516), 64, 0, 0, 0, 0, "", 0, 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(7) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "TitleRight", StringTable2.GetText(552523), 64, 0, 0, 210, 0, "", 0, 0, 0, 0)

                Call Buttons.NextLine()
                ' NextLine ends the last text box row before this three-argument Push, which
                ' matches the form used for the second block of case 12.
                Call Buttons.Push(130, 110, True)
                Buttons_Txt(25) = Buttons.BuildHeading(StringTable2.GetText(552530), 0, 0, 0)

                Buttons_Txt(20) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1606, 69, 65, 0, 120, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(28) = Buttons.BuildLabel(StringTable2.GetText(29083), 225, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(29) = Buttons.BuildCheckBox(StringTable2.GetText(552571), 1, 66, 0, "", 0, 0)
                Buttons_Txt(30) = Buttons.BuildCheckBox(StringTable2.GetText(548593), 1, 14, 0, StringTable2.GetText(552650), 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(31) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(548667), 0, 1604, 36, 140, 270, 55, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(32) = Buttons.BuildCheckBox(StringTable2.GetText(548969), 0, 67, 0, "", 0, 0)
                Buttons_Txt(33) = Buttons.BuildCheckBox(StringTable2.GetText(549076), 0, 68, 0, "", 0, 0)
                Buttons_Txt(34) = Buttons.BuildHeading(StringTable2.GetText(549133), 0, 0, 0)

                Buttons_Txt(21) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 51, 52, 90, 0, 92, "", 0, 0, 0)
                ' Slot 9 is built as a combo box, where case 12 builds its control with the same
                ' caption (slot 69) as a text box.
                Buttons_Txt(9) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(549144), StringTable2.GetText(117383), 816, 1203, 90, 0, 92, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(36) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549171), 0, 1603, 70, 215, 235, 35, "", 0, 0, 0)

                Call Buttons.NextLine()
                ' These rows repeat the check box rows of case 12 with different third numbers,
                ' including 300 on the right-hand boxes. Here the NextColumn and NextLine calls
                ' have no blank lines between them.
                Buttons_Txt(37) = Buttons.BuildCheckBox(StringTable2.GetText(549199), 1, 19, 0, "", 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(38) = Buttons.BuildCheckBox(StringTable2.GetText(549242), 0, 71, 300, "", 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(39) = Buttons.BuildCheckBox(StringTable2.GetText(549319), 1, 21, 0, "", 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(40) = Buttons.BuildCheckBox(StringTable2.GetText(549366), 0, 72, 300, "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(41) = Buttons.BuildCheckBox(StringTable2.GetText(549447), 0, 73, 0, "", 0, 0)
                Buttons_Txt(42) = Buttons.BuildCheckBox(StringTable2.GetText(552661), 0, 74, 0, StringTable2.GetText(552694), 0, 0)

                Buttons_Txt(10) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(552713), StringTable2.GetText(20294), 1608, 1893, 0, 58, 0, "", 0, 0, 0)
                ' The two combos pass 1608/1893 and 1609/1894 with 58 in the sixth position. No
                ' other case builds controls with these numbers.
                Buttons_Txt(11) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(552752), StringTable2.GetText(552791), 1609, 1894, 0, 58, 0, "", 0, 0, 0)
                Buttons_Txt(43) = Buttons.BuildCheckBox(StringTable2.GetText(552796), 0, 75, 0, "", 0, 0)

                Buttons_Txt(26) = Buttons.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' These are the same four list boxes as case 12's final section, passing 65
                ' instead of 76, in slots 17, 44, 18, 19.
                Buttons_Txt(17) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 65, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(44) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 65, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(18) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(549959), 7, 1607, 65, 120, 0, 260, "", 0, 0, 0)
                Buttons_Txt(19) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 65, 120, 0, 260, "", 0, 0, 0)

            Case 17
                Helpfile = StringTable2.GetText(550081)
                ' 91 matches the label title in slot 91, the highest slot written here. This case
                ' uses the same help text as cases 13 and 20.
                Number_Buttons = 91
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(120, 200)
                Buttons_Txt(20) = Buttons.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

                Buttons_Txt(7) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 153, 0, 0, 0)

                Call Buttons.NextColumn()
                ' Label titles pass 153 and 400, as in case 20. The list boxes below pass 283
                ' where case 13's matching boxes pass 292.
                Buttons_Txt(91) = Buttons.BuildLabelTitle(StringTable2.GetText(550160), 400, 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(552835), StringTable2.GetText(539774), 537, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(2) = Buttons.BuildListBox(_ButtonType.List_1, "Plot1Columns", 5, 143, 538, 110, 283, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(3) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(552864), StringTable2.GetText(539774), 539, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(4) = Buttons.BuildListBox(_ButtonType.List_1, "Plot2Columns", 5, 143, 538, 110, 283, 0, "", 0, 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(21) = Buttons.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)

                Buttons_Txt(5) = Buttons.BuildCheckBox(StringTable2.GetText(550357), 0, 543, 0, "", 0, 0)
                Buttons_Txt(22) = Buttons.BuildSubHeading(StringTable2.GetText(552897), 0, 0, 0, 0)

                ' The two check box groups (8 to 12 and 13 to 17) all pass 548. In each group,
                ' only the first two pass 1 as their second number.
                Buttons_Txt(8) = Buttons.BuildCheckBox(StringTable2.GetText(552928), 1, 548, 0, "", 0, 0)
                Buttons_Txt(9) = Buttons.BuildCheckBox(StringTable2.GetText(552941), 1, 548, 0, "", 0, 0)
                Buttons_Txt(10) = Buttons.BuildCheckBox(StringTable2.GetText(552954), 0, 548, 0, "", 0, 0)
                Buttons_Txt(11) = Buttons.BuildCheckBox(StringTable2.GetText(552967), 0, 548, 0, "", 0, 0)
                Buttons_Txt(12) = Buttons.BuildCheckBox(StringTable2.GetText(552980), 0, 548, 0, "", 0, 0)
                Buttons_Txt(6) = Buttons.BuildSubHeading(StringTable2.GetText(552993), 0, 0, 0, 0)

                Buttons_Txt(13) = Buttons.BuildCheckBox(StringTable2.GetText(553028), 1, 548, 0, "", 0, 0)
                Buttons_Txt(14) = Buttons.BuildCheckBox(StringTable2.GetText(553041), 1, 548, 0, "", 0, 0)
                Buttons_Txt(15) = Buttons.BuildCheckBox(StringTable2.GetText(553054), 0, 548, 0, "", 0, 0)
                Buttons_Txt(16) = Buttons.BuildCheckBox(StringTable2.GetText(553067), 0, 548, 0, "", 0, 0)
                Buttons_Txt(17) = Buttons.BuildCheckBox(StringTable2.GetText(553080), 0, 548, 0, "", 0, 0)

                Call Buttons.Push(105, 120)
                Buttons_Txt(23) = Buttons.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)

                Buttons_Txt(46) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(49) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(47) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(48) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)

                Buttons_Txt(50) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(51) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(24) = Buttons.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

                Buttons_Txt(56) = Buttons.BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)
                Buttons_Txt(57) = Buttons.BuildCheckBox(StringTable2.GetText(550496), 1, 226, 0, "", 0, 0)
                Buttons_Txt(58) = Buttons.BuildCheckBox(StringTable2.GetText(550555), 0, 226, 0, "", 0, 0)

                Buttons_Txt(26) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

                Buttons_Txt(54) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(53) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(52) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(25) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                ' The first group holds three check box and plot pairs: OneGroup into 34 with
                ' index 35, ResidvsX into 38 with 39, and a probability plot into 64 with 65.
                ' After SetTop(328), the second group repeats them at 68/69, 72/73 and 76/77.
                Call Buttons.BeginGroup()
                Buttons_Txt(59) = Buttons.BuildCheckBox(StringTable2.GetText(553093), 1, 226, 0, "", 0, 0)
                Buttons_Txt(34) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 35, Buttons_Txt, 0, 0, 0)
                Buttons_Txt(87) = Buttons.BuildCheckBox(StringTable2.GetText(550611), 1, 226, 0, "", 0, 0)
                Buttons_Txt(38) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 39, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(89) = Buttons.BuildCheckBox(StringTable2.GetText(550666), 1, 226, 0, "", 0, 0)
                Buttons_Txt(64) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 65, Buttons_Txt, 0, 0)

                Call Buttons.EndGroup()
                Call Buttons.SetTop(328)

                Buttons_Txt(60) = Buttons.BuildCheckBox(StringTable2.GetText(553148), 1, 226, 0, "", 0, 0)
                Buttons_Txt(68) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 69, Buttons_Txt, 0, 0, 0)
                Buttons_Txt(88) = Buttons.BuildCheckBox(StringTable2.GetText(550727), 1, 226, 0, "", 0, 0)
                Buttons_Txt(72) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 73, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(90) = Buttons.BuildCheckBox(StringTable2.GetText(550792), 1, 226, 0, "", 0, 0)
                Buttons_Txt(76) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 77, Buttons_Txt, 0, 0)

                Call Buttons.Push(205, 200)
                ' This output block uses the same heading text as case 20, where case 13 uses
                ' another. The four boxes and slots match case 13.
                Buttons_Txt(55) = Buttons.BuildHeading(StringTable2.GetText(546415), 0, 0, 0)

                Buttons_Txt(83) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(85) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(86) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(84) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)

            Case 18
                Helpfile = StringTable2.GetText(539466)
                ' 37 matches the heading slot 37, the highest slot written here.
                Number_Buttons = 37
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(70, 200)
                Buttons_Txt(30) = Buttons.BuildHeading(StringTable2.GetText(553213), 0, 0, 0)
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(526893), StringTable2.GetText(539774), 537, 0, 0, 0, "", 0, 0, 0)
                ' store and storeb are declared As Object, so 165 and 285 are held as boxed
                ' Integers, and each use converts back with CInt. Each Case block has its own
                ' scope, which is why case 19 can declare variables with the same names.
                Dim store As Object = 165
                Dim storeb As Object = 285
                Buttons_Txt(31) = Buttons.BuildSubHeading(StringTable2.GetText(553258), 0, 0, 0, 0)

                ' Left-column check boxes here pass 0 as their fourth number. The middle boxes
                ' pass store (165), and the single far-right box passes storeb (285). Slots run
                ' down columns as in case 14: 3, 4, 5 on the left, 6, 7, 8 in the middle, 9 on the
                ' right.
                Buttons_Txt(3) = Buttons.BuildCheckBox(StringTable2.GetText(551212), 0, 549, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(6) = Buttons.BuildCheckBox(StringTable2.GetText(553307), 1, 549, CInt(store), "", 0, 0)
                Buttons_Txt(9) = Buttons.BuildCheckBox(StringTable2.GetText(551234), 0, 549, CInt(storeb), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(4) = Buttons.BuildCheckBox(StringTable2.GetText(551241), 0, 549, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(7) = Buttons.BuildCheckBox(StringTable2.GetText(553318), 0, 549, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(5) = Buttons.BuildCheckBox(StringTable2.GetText(553333), 0, 549, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(8) = Buttons.BuildCheckBox(StringTable2.GetText(553352), 1, 549, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(32) = Buttons.BuildHeading(StringTable2.GetText(553369), 0, 0, 0)
                Buttons_Txt(2) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(526893), StringTable2.GetText(539774), 539, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(33) = Buttons.BuildSubHeading(StringTable2.GetText(553418), 0, 0, 0, 0)

                ' The second grid repeats the first with slots 10 to 16 and 550 in place of 549.
                ' The same boxes (13 and 15) pass 1 as their second number.
                Buttons_Txt(10) = Buttons.BuildCheckBox(StringTable2.GetText(551672), 0, 550, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(13) = Buttons.BuildCheckBox(StringTable2.GetText(553467), 1, 550, CInt(store), "", 0, 0)
                Buttons_Txt(16) = Buttons.BuildCheckBox(StringTable2.GetText(551694), 0, 550, CInt(storeb), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(11) = Buttons.BuildCheckBox(StringTable2.GetText(551701), 0, 550, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(14) = Buttons.BuildCheckBox(StringTable2.GetText(553478), 0, 550, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(12) = Buttons.BuildCheckBox(StringTable2.GetText(553493), 0, 550, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(15) = Buttons.BuildCheckBox(StringTable2.GetText(553512), 1, 550, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(34) = Buttons.BuildHeading(StringTable2.GetText(553529), 0, 0, 0)
                ' This is the combo built in several other cases, but here it passes 120 in its
                ' sixth position instead of 0.
                Buttons_Txt(17) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 120, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(145, 110)
                Buttons_Txt(35) = Buttons.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                Buttons_Txt(19) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(553552), StringTable2.GetText(91445), 69, 552, 80, 0, 0, "", 0, 0, 0)
                Buttons_Txt(36) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                Buttons_Txt(23) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(22) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)

                ' Push(130, 80) opens the plot block. One combo comes first, then a single check
                ' box and plot pair on each side of EndGroup and SetTop(328).
                Call Buttons.Push(130, 80)
                Buttons_Txt(37) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                Buttons_Txt(20) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(553595), StringTable2.GetText(20300), 135, 553, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(24) = Buttons.BuildCheckBox(StringTable2.GetText(553093), 1, 226, 0, "", 0, 0)
                Buttons_Txt(26) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 27, Buttons_Txt, 0, 0, 0)

                Call Buttons.EndGroup()
                Call Buttons.SetTop(328)

                Buttons_Txt(25) = Buttons.BuildCheckBox(StringTable2.GetText(553148), 1, 226, 0, "", 0, 0)
                Buttons_Txt(18) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 21, Buttons_Txt, 0, 0, 0)

            Case 19
                Helpfile = StringTable2.GetText(553636)
                ' 43 matches the list box in slot 43, the highest slot written here.
                Number_Buttons = 43
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(70, 200)
                Buttons_Txt(20) = Buttons.BuildHeading(StringTable2.GetText(553667), 0, 0, 0)
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(526893), StringTable2.GetText(539774), 2615, 0, 0, 0, "", 0, 0, 0)
                Dim store As Object = 165
                Dim storeb As Object = 285
                Buttons_Txt(21) = Buttons.BuildSubHeading(StringTable2.GetText(553258), 0, 0, 0, 0)

                ' The grids mirror case 18 slot for slot but pass 560 and 561 instead of 549 and
                ' 550. Slots 4, 7, 11 and 14 pass 1 here in addition to 6, 8, 13 and 15, which
                ' case 18 also sets.
                Buttons_Txt(3) = Buttons.BuildCheckBox(StringTable2.GetText(551212), 0, 560, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(6) = Buttons.BuildCheckBox(StringTable2.GetText(553307), 1, 560, CInt(store), "", 0, 0)
                Buttons_Txt(9) = Buttons.BuildCheckBox(StringTable2.GetText(551234), 0, 560, CInt(storeb), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(4) = Buttons.BuildCheckBox(StringTable2.GetText(551241), 1, 560, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(7) = Buttons.BuildCheckBox(StringTable2.GetText(553318), 1, 560, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(5) = Buttons.BuildCheckBox(StringTable2.GetText(553333), 0, 560, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(8) = Buttons.BuildCheckBox(StringTable2.GetText(553352), 1, 560, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(22) = Buttons.BuildHeading(StringTable2.GetText(553710), 0, 0, 0)
                Buttons_Txt(2) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(526893), StringTable2.GetText(539774), 2616, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(23) = Buttons.BuildSubHeading(StringTable2.GetText(553418), 0, 0, 0, 0)

                Buttons_Txt(10) = Buttons.BuildCheckBox(StringTable2.GetText(551672), 0, 561, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(13) = Buttons.BuildCheckBox(StringTable2.GetText(553467), 1, 561, CInt(store), "", 0, 0)
                Buttons_Txt(16) = Buttons.BuildCheckBox(StringTable2.GetText(551694), 0, 561, CInt(storeb), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(11) = Buttons.BuildCheckBox(StringTable2.GetText(551701), 1, 561, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(14) = Buttons.BuildCheckBox(StringTable2.GetText(553478), 1, 561, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(12) = Buttons.BuildCheckBox(StringTable2.GetText(553493), 0, 561, 0, "", 0, 0)

                Call Buttons.NextColumn()
                Buttons_Txt(15) = Buttons.BuildCheckBox(StringTable2.GetText(553512), 1, 561, CInt(store), "", 0, 0)

                Call Buttons.NextLine()
                Buttons_Txt(24) = Buttons.BuildHeading(StringTable2.GetText(553757), 0, 0, 0)

                ' SetLeft(180) comes right after the heading, so the four variable boxes and two
                ' list boxes below run against it. Slot 38 is the only box in the file using
                ' TextBoxSingleVar_13. The two list boxes pass 110 in their sixth position, unlike
                ' case 12's pair.
                Call Buttons.SetLeft(180)

                Buttons_Txt(33) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553788), StringTable2.GetText(539869), 167, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(38) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_13, StringTable2.GetText(553843), StringTable2.GetText(539869), 1154, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(36) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553884), StringTable2.GetText(539869), 140, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(35) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553939), StringTable2.GetText(539869), 472, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(42) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 110, 0, 0, "", 0, 0, 0)
                Buttons_Txt(43) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 110, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(165, 80)
                Buttons_Txt(26) = Buttons.BuildHeading(StringTable2.GetText(553982), 0, 0, 0)
                ' Push(165, 80) opens a block whose list box passes 2, 1353 and 562. The scatter
                ' plot after the subheading receives 0 as its index.
                Buttons_Txt(17) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(554007), 2, 1353, 562, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(18) = Buttons.BuildSubHeading(StringTable2.GetText(554056), 0, 0, 0, 0)
                Buttons_Txt(19) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 0, Buttons_Txt, 0, 0, 1, 1)

            Case 20
                Helpfile = StringTable2.GetText(550081)
                ' 166 matches the label title in slot 166, the highest slot written here.
                Number_Buttons = 166
                ReDim Buttons_Txt(Number_Buttons)

                Call Buttons.Push(120, 200)
                Buttons_Txt(143) = Buttons.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

                Buttons_Txt(158) = Buttons.BuildLabelTitle(StringTable2.GetText(526893), 153, 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(166) = Buttons.BuildLabelTitle(StringTable2.GetText(550160), 400, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(1) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(552835), StringTable2.GetText(539774), 537, 0, 0, 0, "", 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(2) = Buttons.BuildListBox(_ButtonType.List_1, "Plot1Columns", 5, 143, 538, 110, 283, 0, "", 0, 0, 0)
                Call Buttons.NextLine()
                ' Unlike case 17, the second variable box is not followed by NextColumn and a list
                ' box. The heading comes straight after it with no NextLine.
                Buttons_Txt(3) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(552864), StringTable2.GetText(539774), 539, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(144) = Buttons.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)

                Buttons_Txt(4) = Buttons.BuildCheckBox(StringTable2.GetText(550357), 0, 543, 0, "", 0, 0)
                ' ystore (210) and storer (380) are plain Integers, unlike the Object variables of
                ' cases 18 and 19. Each is passed both to a header label title and to the seventh
                ' position of every width text box in both tables, so editing either variable
                ' changes the headers and the boxes together.
                Dim ystore As Integer = 210
                Dim storer As Integer = 380
                Buttons_Txt(5) = Buttons.BuildSubHeading(StringTable2.GetText(552897), 0, 0, 0, 0)
                Buttons_Txt(160) = Buttons.BuildLabelTitle(StringTable2.GetText(185242), 0, 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(161) = Buttons.BuildLabelTitle(StringTable2.GetText(554079), ystore, 0, 0, 0)
                Buttons_Txt(162) = Buttons.BuildLabelTitle(StringTable2.GetText(554096), storer, 0, 0, 0)
                Call Buttons.NextLine()
                Call Buttons.SetColumn(2, 150)
                ' Each table row is a list box, then after NextColumn two width text boxes. In the
                ' first table, row r uses slots 3r + 4, 3r + 5 and 3r + 6, so row 3 is 13, 14, 15;
                ' the second table adds 15, starting at 22. Only this first list box passes 6 as
                ' its second number.
                Buttons_Txt(7) = Buttons.BuildListBox(_ButtonType.List_1, "Table1-Var", 6, 147, 555, 0, 0, 0, StringTable2.GetText(554123), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(8) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(9) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(10) = Buttons.BuildListBox(_ButtonType.List_1, "Table2-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554206), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(11) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(12) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(13) = Buttons.BuildListBox(_ButtonType.List_1, "Table3-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554293), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(14) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(15) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(16) = Buttons.BuildListBox(_ButtonType.List_1, "Table4-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554380), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(17) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(18) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(19) = Buttons.BuildListBox(_ButtonType.List_1, "Table5-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554467), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(20) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(21) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(6) = Buttons.BuildSubHeading(StringTable2.GetText(552993), 0, 0, 0, 0)
                Buttons_Txt(163) = Buttons.BuildLabelTitle(StringTable2.GetText(185242), 0, 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(164) = Buttons.BuildLabelTitle(StringTable2.GetText(554079), ystore, 0, 0, 0)
                Buttons_Txt(165) = Buttons.BuildLabelTitle(StringTable2.GetText(554096), storer, 0, 0, 0)
                Call Buttons.NextLine()
                ' SetColumn(2, 150) is repeated before the second table, after the header label
                ' row, as it is before the first table.
                Call Buttons.SetColumn(2, 150)
                Buttons_Txt(22) = Buttons.BuildListBox(_ButtonType.List_1, "Table1-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554554), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(23) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(24) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(25) = Buttons.BuildListBox(_ButtonType.List_1, "Table2-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554641), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(26) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(27) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(28) = Buttons.BuildListBox(_ButtonType.List_1, "Table3-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554728), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(29) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(30) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(31) = Buttons.BuildListBox(_ButtonType.List_1, "Table4-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554815), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(32) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(33) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()
                Buttons_Txt(34) = Buttons.BuildListBox(_ButtonType.List_1, "Table5-Var", 0, 147, 555, 0, 0, 0, StringTable2.GetText(554902), 0, 0, 0)
                Call Buttons.NextColumn()
                Buttons_Txt(35) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column1Width", StringTable2.GetText(5584), 556, 0, 0, ystore, 0, "", 0, 0, 0, 0)
                Buttons_Txt(36) = Buttons.BuildTextBox(_ButtonType.TextBox_3, "Column2Width", StringTable2.GetText(28068), 557, 0, 0, storer, 0, "", 0, 0, 0, 0)
                Call Buttons.NextLine()

                ' The remaining blocks repeat case 17 with identical slots, except the first
                ' group's plots. Those go to 124/125, 128/129 and 94/95, while the headings use
                ' slots 146 to 149 and 159.
                Call Buttons.Push(105, 120)
                Buttons_Txt(146) = Buttons.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)

                Buttons_Txt(46) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(49) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(47) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                Buttons_Txt(48) = Buttons.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)

                Buttons_Txt(50) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(51) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(147) = Buttons.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

                Buttons_Txt(56) = Buttons.BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)

                Buttons_Txt(57) = Buttons.BuildCheckBox(StringTable2.GetText(550496), 1, 226, 0, "", 0, 0)
                Buttons_Txt(58) = Buttons.BuildCheckBox(StringTable2.GetText(550555), 0, 226, 0, "", 0, 0)

                Buttons_Txt(149) = Buttons.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)

                Buttons_Txt(54) = Buttons.BuildComboBox(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(53) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)

                Buttons_Txt(52) = Buttons.BuildListBox(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)

                Call Buttons.Push(110, 110)
                Buttons_Txt(148) = Buttons.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                Call Buttons.BeginGroup()
                Buttons_Txt(59) = Buttons.BuildCheckBox(StringTable2.GetText(553093), 1, 226, 0, "", 0, 0)
                Buttons_Txt(124) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 125, Buttons_Txt, 0, 0, 0)
                Buttons_Txt(87) = Buttons.BuildCheckBox(StringTable2.GetText(550611), 1, 226, 0, "", 0, 0)
                Buttons_Txt(128) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 129, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(89) = Buttons.BuildCheckBox(StringTable2.GetText(550666), 1, 226, 0, "", 0, 0)
                Buttons_Txt(94) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 95, Buttons_Txt, 0, 0)

                Call Buttons.EndGroup()
                Call Buttons.SetTop(328)

                Buttons_Txt(60) = Buttons.BuildCheckBox(StringTable2.GetText(553148), 1, 226, 0, "", 0, 0)
                Buttons_Txt(68) = Buttons.BuildScatterPlot(_PlotSubType.OneGroup, 69, Buttons_Txt, 0, 0, 0)
                Buttons_Txt(88) = Buttons.BuildCheckBox(StringTable2.GetText(550727), 1, 226, 0, "", 0, 0)
                Buttons_Txt(72) = Buttons.BuildScatterPlot(_PlotSubType.ResidvsX, 73, Buttons_Txt, 0, 0, 1, 1)
                Buttons_Txt(90) = Buttons.BuildCheckBox(StringTable2.GetText(550792), 1, 226, 0, "", 0, 0)
                Buttons_Txt(76) = Buttons.BuildProbabilityPlot(_ProbPlotSubType.FromProcedure, 77, Buttons_Txt, 0, 0)

                ' This output block uses the same heading text and slots 83, 85, 86, 84 as case
                ' 17.
                Call Buttons.Push(205, 200)
                Buttons_Txt(159) = Buttons.BuildHeading(StringTable2.GetText(546415), 0, 0, 0)

                Buttons_Txt(83) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(85) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(86) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                Buttons_Txt(84) = Buttons.BuildSingleVarBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)

        End Select

    End Sub

End Module
End Namespace
