' Builds the control list for one charting dialog. For procedure 157 it sets the title and resizes
' the controls array, then fills numbered slots with the results of ButtonFactory.LayoutState
' builder calls, whose captions come from StringTable2 by numeric id. Every builder call runs
' against the same layout object, which keeps a running Position. The method itself saves,
' restores and overwrites that Position, so the order of the calls decides placement, while the
' slot number only decides where the result is stored. Any other procedure id returns with all
' four ByRef arguments untouched.
Imports BRAVATRO.Enums

Namespace Charting
Module FormLayout2
    ''' <summary>
    ''' All five parameters are ByRef. The title, the upper bound, the newly dimensioned array and
    ''' every change made to the layout state are therefore visible to the caller after the call.
    ''' </summary>
    Public Sub BuildControls(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef controls As String(), ByRef layout As ButtonFactory.LayoutState)
        ' Only 157 has a branch and there is no Case Else. For any other id the caller's title,
        ' lastIndex and controls keep whatever values they had before the call.
        Select Case procedureId
            Case 157
                title = StringTable2.GetText(594204)
                lastIndex = 360
                ' ReDim with upper bound 360 creates 361 slots, numbered 0 to 360. Slots that are
                ' never assigned stay Nothing, for example 196. The highest slot referenced is
                ' 358, which is handed to the scatter builder further down, so lastIndex must not
                ' drop below that.
                ReDim controls(lastIndex)
                layout.Push(105, 460, True)
                ' Slots are filled out of numeric order. What the shared layout state sees is the
                ' order of the calls, so moving a line changes the layout context it runs in but
                ' not the slot it fills.
                controls(6) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                controls(204) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(36973), StringTable2.GetText(539593), 221, 0, 460, 0, 0, "", 0, 0)
                controls(205) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(594311), StringTable2.GetText(585529), 220, 3, 0, 0, 0, "", 0, 0)
                controls(247) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(594336), StringTable2.GetText(594369), 219, 3, 0, 0, 0, StringTable2.GetText(594496), 0, 0)

                Dim listLeft As Integer

                listLeft = 140

                Dim listTop As Integer

                listTop = 168

                Dim separator As String
                separator = StringTable2.GetText(594525)

                Dim methodOptions As String

                ' The result holds the two texts with one separator between them, followed by
                ' eleven trailing separators. That is twelve separator occurrences in all, and
                ' only this first list receives it.
                methodOptions = StringTable2.GetText(5584) & separator & StringTable2.GetText(512244) & separator & separator & separator & separator & separator & separator & separator & separator & separator & separator & separator

                ' Both lists share left 140 and top 168. They differ in id, in width (250 against
                ' 160) and in whether they get the options string.
                controls(315) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(594536), 0, 1376, 214, 250, listLeft, listTop, methodOptions, 0, 0, 0)
                controls(314) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(594585), 0, 1377, 213, 160, listLeft, listTop, "", 0, 0, 0)

                controls(206) = layout.BuildVariableTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(594634), StringTable2.GetText(539869), 224, 240, 0, 0, "", 0, 0, 0)

                controls(7) = layout.FormatVertSpacer(3)

                controls(322) = layout.BuildHeading(StringTable2.GetText(594651), 0, 0, 0)

                Dim groupHeight As Integer, referenceOptions As String

                groupHeight = 60

                ' The same text is concatenated five times and then followed by a different text,
                ' with no separator between any of them.
                referenceOptions = StringTable2.GetText(594684) & StringTable2.GetText(594684) & StringTable2.GetText(594684) & StringTable2.GetText(594684) & StringTable2.GetText(594684) & StringTable2.GetText(594707)

                Dim groupWidth As Integer

                groupWidth = 150
                controls(243) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(594736), 0, 1371, 203, groupWidth, 0, groupHeight, referenceOptions, 0, 0, 0)

                ' SavePosition here and RestorePosition below bracket the combo and the action
                ' command. The scroll text boxes that follow are therefore built from the position
                ' saved at this point, not from where the combo and the command left it.
                layout.SavePosition()

                ' The left argument evaluates to Position + 60 + 150 + 110 = Position + 320; for
                ' example, a Position of 40 gives 360. Changing groupHeight or groupWidth also
                ' moves this combo.
                controls(244) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(594749), StringTable2.GetText(20294), 1373, 1523, 50, (layout.Position + groupHeight + groupWidth + 110), 220, "", 0, 0, 0)

                ' A ProgramMode of 0 selects caption 132502 and any other value selects 28138.
                ' Slot 33 gets the same command id and the same geometry either way.
                If ReportSettings.ProgramMode = 0 Then

                    controls(33) = layout.FormatActionCommand(StringTable2.GetText(132502), 409, 567, 0, 60, 0, 0)

                Else

                    controls(33) = layout.FormatActionCommand(StringTable2.GetText(28138), 409, 567, 0, 60, 0, 0)

                End If

                layout.RestorePosition()

                ' Both scroll boxes read layout.Position at the moment of their call and use
                ' groupHeight, 60. They differ in id and in the second-to-last argument, 0 against
                ' 1.
                controls(245) = layout.BuildScrollTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(89021), "", 1498, 10, 530, layout.Position, groupHeight, "", 0, 0, 0, 1)

                controls(30) = layout.BuildScrollTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(317775), "", 408, 10, 530, layout.Position, groupHeight, "", 0, 0, 1, 1)

                controls(208) = layout.BuildCheckBox(StringTable2.GetText(573120), 0, 218, 0, "", 0, 0)

                ' The action command in slot 246 is bracketed the same way, so the layout carries
                ' on from the checkbox above it.
                layout.SavePosition()

                controls(246) = layout.FormatActionCommand(StringTable2.GetText(594810), 200, 340, 0, 0, 0, 0)

                layout.RestorePosition()
                layout.Push(224, 300, -2)

                controls(347) = layout.BuildHeading(StringTable2.GetText(594889), 0, 0, 0)

                ' These widths are shared by the three combos and by the label in slot 29. The
                ' label's left is Position + 90 + 130 + 2 = Position + 222, so resizing either
                ' constant moves the label as well.
                Const labelWidth As Integer = 90
                Const boxWidth As Integer = 130

                controls(207) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(594946), StringTable2.GetText(542504), 9, 411, labelWidth, 0, boxWidth, "", 0, 0, 0)
                controls(100) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(543783), 9, 1552, labelWidth, 0, boxWidth, "", 0, 0, 0)
                controls(28) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 412, labelWidth, 0, boxWidth, "", 0, 0, 0)

                layout.SavePosition()

                controls(29) = layout.BuildLabel(StringTable2.GetText(29083), layout.Position + labelWidth + boxWidth + 2, 0, 0, 0)

                layout.RestorePosition()
                controls(325) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)

                ' The three subheadings of this group all pass 160. The next group passes
                ' plotHeadingTop, 180, and the group after that passes influenceHeadingTop, 212.
                Const CheckboxTop As Integer = 160

                Dim pickButtonWidth As Integer
                pickButtonWidth = 140
                Dim columnWidth As Integer
                columnWidth = 143

                Dim column1Left As Integer
                Dim column2Left As Integer
                Dim column3Left As Integer
                column1Left = layout.Position + columnWidth + 13
                column2Left = column1Left + columnWidth
                column3Left = column2Left + columnWidth

                layout.StartToolBarRow()

                controls(348) = layout.BuildSubHeading(StringTable2.GetText(594971), CheckboxTop, 0, 0, 0)

                Dim savedPosition As Integer
                ' The position is captured after the first subheading and increased by 10. It is
                ' written back before slot 336, so that heading starts from this point rather than
                ' from wherever the checkbox and button groups leave Position.
                savedPosition = layout.Position + 10

                controls(257) = layout.BuildCheckBox(StringTable2.GetText(529888), 1, 370, 0, "", 0, 0)
                controls(212) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 371, 0, "", 0, 0)
                controls(213) = layout.BuildCheckBox(StringTable2.GetText(580600), 0, 372, 0, "", 0, 0)
                controls(350) = layout.BuildSubHeading(StringTable2.GetText(566644), CheckboxTop, 0, 0, 0)

                controls(214) = layout.BuildCheckBox(StringTable2.GetText(594990), 1, 373, 0, "", 0, 0)
                controls(215) = layout.BuildCheckBox(StringTable2.GetText(595029), 1, 375, 0, "", 0, 0)
                controls(242) = layout.BuildCheckBox(StringTable2.GetText(595064), 1, 422, 0, "", 0, 0)

                controls(201) = layout.BuildCheckBox(StringTable2.GetText(595101), 0, 1592, 0, StringTable2.GetText(595134), 0, 0)
                controls(351) = layout.BuildSubHeading(StringTable2.GetText(336224), CheckboxTop, 0, 0, 0)

                controls(216) = layout.BuildCheckBox(StringTable2.GetText(595207), 1, 376, 0, "", 0, 0)
                controls(288) = layout.BuildCheckBox(StringTable2.GetText(595234), 1, 377, 0, "", 0, 0)

                ' The group ends with ExtendToolBar and then ResetToolMargin. The second group
                ' does the same with +180, while the line-style group further down calls them in
                ' the reverse order with +260.
                layout.ExtendToolBar(layout.Position + 170)
                layout.ResetToolMargin()

                Const plotHeadingTop As Integer = 180

                controls(352) = layout.BuildSubHeading(StringTable2.GetText(549691), plotHeadingTop, 0, 0, 0)


                controls(258) = layout.BuildCheckBox(StringTable2.GetText(595259), 0, 378, 0, "", 0, 0)
                controls(255) = layout.BuildCheckBox(StringTable2.GetText(555885), 1, 379, 0, "", 0, 0)
                controls(256) = layout.BuildCheckBox(StringTable2.GetText(595292), 0, 380, 0, "", 0, 0)

                controls(353) = layout.BuildSubHeading(StringTable2.GetText(595319), plotHeadingTop, 0, 0, 0)

                controls(217) = layout.BuildCheckBox(StringTable2.GetText(530627), 0, 383, 0, "", 0, 0)
                controls(218) = layout.BuildCheckBox(StringTable2.GetText(595346), 0, 385, 0, "", 0, 0)
                controls(219) = layout.BuildCheckBox(StringTable2.GetText(595381), 0, 386, 0, "", 0, 0)
                controls(220) = layout.BuildCheckBox(StringTable2.GetText(595410), 0, 387, 0, "", 0, 0)
                ' This caption id is reused for the action command in slot 18 and again for slot
                ' 27.
                controls(225) = layout.BuildCheckBox(StringTable2.GetText(580625), 0, 388, 0, "", 0, 0)
                controls(354) = layout.BuildSubHeading(StringTable2.GetText(580660), plotHeadingTop, 0, 0, 0)

                controls(226) = layout.BuildCheckBox(StringTable2.GetText(595445), 0, 389, 0, "", 0, 0)
                controls(227) = layout.BuildCheckBox(StringTable2.GetText(595490), 0, 391, 0, "", 0, 0)
                controls(228) = layout.BuildCheckBox(StringTable2.GetText(595537), 0, 390, 0, "", 0, 0)
                controls(229) = layout.BuildCheckBox(StringTable2.GetText(595586), 0, 392, 0, "", 0, 0)

                layout.EndToolBarGroup()

                layout.ExtendToolBar(layout.Position + 180)
                Const influenceHeadingTop As Integer = 212

                layout.ResetToolMargin()

                controls(53) = layout.BuildSubHeading(StringTable2.GetText(595637), influenceHeadingTop, 0, 0, 0)

                ' These five commands, with ids 204, 205, 206, 209 and 211 and width 140, are
                ' repeated with the same captions and ids in slots 11, 14, 21, 23 and 27, where
                ' they also get row4Top. Editing one set without the other makes the two sets
                ' disagree.
                controls(10) = layout.FormatActionCommand(StringTable2.GetText(595676), 204, 0, 0, pickButtonWidth, 0, 0)
                controls(13) = layout.FormatActionCommand(StringTable2.GetText(595699), 205, 0, 0, pickButtonWidth, 0, 0)
                controls(12) = layout.FormatActionCommand(StringTable2.GetText(595718), 206, 0, 0, pickButtonWidth, 0, 0)
                controls(16) = layout.FormatActionCommand(StringTable2.GetText(595739), 209, 0, 0, pickButtonWidth, 0, 0)
                controls(18) = layout.FormatActionCommand(StringTable2.GetText(580625), 211, 0, 0, pickButtonWidth, 0, 0)
                controls(61) = layout.FormatVertSpacer(7)

                controls(355) = layout.BuildSubHeading(StringTable2.GetText(595774), influenceHeadingTop, 0, 0, 0)
                controls(106) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(512249), 1, 1381, 414, 150, 0, 50, "", 0, 0, 0)

                controls(221) = layout.BuildCheckBox(StringTable2.GetText(595807), 0, 393, 0, "", 0, 0)
                controls(222) = layout.BuildCheckBox(StringTable2.GetText(595860), 1, 394, 0, "", 0, 0)
                controls(223) = layout.BuildCheckBox(StringTable2.GetText(13672), 0, 395, 0, "", 0, 0)
                controls(224) = layout.BuildCheckBox(StringTable2.GetText(595925), 0, 396, 0, "", 0, 0)
                controls(230) = layout.BuildCheckBox(StringTable2.GetText(595970), 0, 397, 0, "", 0, 0)

                layout.EndPickButtonGroup()

                ' Position is set directly from the value captured earlier, not through
                ' RestorePosition.
                layout.Position = savedPosition
                controls(336) = layout.BuildHeading(StringTable2.GetText(595985), 0, 0, 0)
                ' The combo is followed by a label at the fixed left 480, bracketed by save and
                ' restore. That label reuses the caption of slot 29, so both combo rows end in the
                ' same label text.
                controls(160) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548806), StringTable2.GetText(548843), 646, 423, 319, 0, 125, "", 0, 0, 0)
                layout.SavePosition()
                controls(31) = layout.BuildLabel(StringTable2.GetText(29083), 480, 0, 0, 0)
                layout.RestorePosition()
                layout.StartToolBarRow()

                Const decimalsWidth As Integer = 75

                Const decimalsLabelWidth As Integer = 90

                ' Both combos use a label width of 90 and a box width of 75. They differ in ids,
                ' caption and default text.
                controls(158) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(596020), StringTable2.GetText(548885), 645, 1560, decimalsLabelWidth, 0, decimalsWidth, "", 0, 0, 0)
                controls(159) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, decimalsLabelWidth, 0, decimalsWidth, "", 0, 0, 0)
                layout.ResetToolMargin()

                Const digitListLeft As Integer = 240
                Const digitListWidth As Integer = 130
                Const digitListTop As Integer = 110

                ' Both lists share left 240, width 130 and top 110. They differ in the third
                ' argument and in their ids.
                controls(137) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, digitListWidth, digitListLeft, digitListTop, "", 0, 0, 0)
                controls(138) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, digitListWidth, digitListLeft, digitListTop, "", 0, 0, 0)
                ' This Push call passes two arguments. The calls in slots 12, 80 and 248 also pass
                ' a third one (True, -2 and -4).
                layout.Push(115, 100)

                controls(330) = layout.BuildHeading(StringTable2.GetText(596037), 0, 0, 0)

                controls(210) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 90, 0, 120, "", 0, 0, 0)

                controls(248) = layout.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(596068), StringTable2.GetText(91440), 627, 413, 50, 0, 260, "", 0, 0, 0)

                controls(331) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' TextTop, 125, is shared by slot 211 and the seven lists of the next row. The
                ' second row of seven uses TextTop2, 240.
                Const TextTop As Integer = 125
                controls(211) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 90, 0, TextTop, "", 0, 0, 0)

                layout.StartToolBarRow()
                ' StartLineGroup opens the row and EndToolBarGroup closes it. All seven lists pass
                ' the same ids 132 and 38 and width 70, and they differ only in caption, slot and
                ' third argument.
                layout.StartLineGroup()

                Const lineListWidth As Integer = 70

                controls(251) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596159), 0, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(60) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596194), 0, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(252) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(544476), 4, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(253) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(557020), 5, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(57) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596229), 4, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(249) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(557007), 0, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)
                controls(56) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596254), 0, 132, 38, lineListWidth, 0, TextTop, "", 0, 0, 0)


                layout.EndToolBarGroup()

                layout.ResetToolMargin()
                layout.ExtendToolBar(layout.Position + 260)

                Const TextTop2 As Integer = 240
                ' This second row repeats the 132, 38 and 70 arguments of the first row at top
                ' 240. Changing the shared width constant affects both rows.
                controls(250) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596285), 5, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(254) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596362), 0, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(259) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596421), 0, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(58) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596464), 0, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(54) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596495), 5, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(55) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596520), 5, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                controls(59) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(596547), 0, 132, 38, lineListWidth, 0, TextTop2, "", 0, 0, 0)
                layout.Push(137, 110, -4)
                controls(20) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)


                ' The rows sit at 45, 195, 345 and 495, each 150 below the previous one. The
                ' subheadings for rows three and four pass 335 and 485, which keeps them 10 above
                ' their rows, the same gap as between heading 35 and row 45.
                Const headingTop As Integer = 35
                Const row1Top As Integer = headingTop + 10
                Const row2Top As Integer = row1Top + 150
                Const row3Top As Integer = row2Top + 150
                Const row4Top As Integer = row3Top + 150

                layout.StartToolBarRow()
                ' This subheading passes 270, while the subheadings in slots 39 and 40 pass 600.
                ' Each StartToolBarRow below begins another set of checkbox and plot pairs aligned
                ' on these row tops.
                controls(37) = layout.BuildSubHeading(StringTable2.GetText(596596), 270, headingTop, 0, 0)
                layout.ResetToolMargin()
                controls(41) = layout.BuildSubHeading(StringTable2.GetText(588731), 120, (row3Top - 10), 0, 0)
                layout.ResetToolMargin()

                controls(38) = layout.BuildSubHeading(StringTable2.GetText(595637), 150, (row4Top - 10), 0, 0)
                layout.StartToolBarRow()

                controls(232) = layout.BuildCheckBox(StringTable2.GetText(39110), 1, 39, row1Top, "", 0, 0)
                ' Each plot builder receives the controls array and the slot just after its own:
                ' 84 with 85, 88 with 89, 273 with 274, and so on. When renumbering, keep each
                ' pair adjacent and inside the array bound.
                controls(84) = layout.BuildHistogram(_HistoPlotSubType.Regular, 85, controls, row1Top)
                layout.ResetToolMargin()
                controls(231) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 40, row2Top, "", 0, 0)
                controls(88) = layout.BuildProbabilityPlot(_ProbPlotSubType.ManyGroups, 89, controls, row2Top, 0)
                layout.EndToolBarGroup()
                layout.ResetToolMargin()

                controls(157) = layout.BuildCheckBox(StringTable2.GetText(588731), 0, 41, (row3Top), "", 0, 0)
                controls(273) = layout.BuildScatterPlot(_PlotSubType.OneGroup, 274, controls, row3Top, 0, 1, 1)

                layout.ResetToolMargin()

                ' These repeat the earlier command set with row4Top as their top. Each one runs
                ' against the layout state left by the scatter plot above it.
                controls(11) = layout.FormatActionCommand(StringTable2.GetText(595676), 204, row4Top, 0, pickButtonWidth, 0, 0)
                controls(14) = layout.FormatActionCommand(StringTable2.GetText(595699), 205, row4Top, 0, pickButtonWidth, 0, 0)
                controls(21) = layout.FormatActionCommand(StringTable2.GetText(595718), 206, row4Top, 0, pickButtonWidth, 0, 0)
                controls(23) = layout.FormatActionCommand(StringTable2.GetText(595739), 209, row4Top, 0, pickButtonWidth, 0, 0)
                controls(27) = layout.FormatActionCommand(StringTable2.GetText(580625), 211, row4Top, 0, pickButtonWidth, 0, 0)
                controls(36) = layout.FormatVertSpacer(11)
                controls(39) = layout.BuildSubHeading(StringTable2.GetText(596647), 600, headingTop, 0, 0)

                layout.StartToolBarRow()
                controls(239) = layout.BuildCheckBox(StringTable2.GetText(596694), 0, 42, row1Top, "", 0, 0)
                controls(284) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 285, controls, row1Top, 0, 1, 1)
                layout.ResetToolMargin()
                controls(235) = layout.BuildCheckBox(StringTable2.GetText(596731), 0, 43, row2Top, "", 0, 0)
                controls(341) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 342, controls, row2Top, 0, 1, 1)
                layout.ResetToolMargin()
                controls(236) = layout.BuildCheckBox(StringTable2.GetText(596758), 0, 44, (row3Top), "", 0, 0)
                controls(295) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 296, controls, row3Top, 0, 1, 1)
                layout.ResetToolMargin()
                controls(233) = layout.BuildCheckBox(StringTable2.GetText(596789), 0, 45, row4Top, "", 0, 0)
                controls(303) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 304, controls, row4Top, 0, 1, 1)
                ' The spacers in slots 300 and 312 pass -6, unlike the positive values 3, 7 and 11
                ' used elsewhere.
                controls(32) = layout.FormatVertSpacer(-6)

                layout.StartToolBarRow()
                ' This set starts with checkbox state 1 and uses ResidvsX plots for its first two
                ' rows. Its third row switches to a OneGroup plot in slots 24 and 25.
                controls(234) = layout.BuildCheckBox(StringTable2.GetText(596818), 1, 46, row1Top, "", 0, 0)
                controls(108) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 109, controls, row1Top, 0, 1, 1)
                layout.ResetToolMargin()
                controls(237) = layout.BuildCheckBox(StringTable2.GetText(596841), 0, 47, row2Top, "", 0, 0)
                controls(357) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 358, controls, row2Top, 0, 1, 1)
                layout.ResetToolMargin()
                controls(238) = layout.BuildCheckBox(StringTable2.GetText(596868), 0, 48, (row3Top), "", 0, 0)
                controls(24) = layout.BuildScatterPlot(_PlotSubType.OneGroup, 25, controls, row3Top, 0, 1, 1)

                controls(35) = layout.FormatVertSpacer(-6)

                layout.StartToolBarRow()
                controls(40) = layout.BuildSubHeading(StringTable2.GetText(596907), 600, headingTop, 0, 0)

                controls(3) = layout.BuildCheckBox(StringTable2.GetText(596948), 1, 49, row1Top, "", 0, 0)
                ' The final histogram takes slot 270 and passes 271, following the same pairing
                ' rule as the other plots.
                controls(270) = layout.BuildHistogram(_HistoPlotSubType.Regular, 271, controls, row1Top)

                layout.Push(130, 220)
                controls(262) = layout.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)

                Dim rangeText As String
                rangeText = StringTable2.GetText(596985)
                ' The list's contents are the result of FormatRange applied to text 596985 and an
                ' empty string, rather than a literal options string.
                controls(260) = layout.BuildList(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, layout.FormatRange(rangeText, ""), 0, 0, 0)
                ' This text box uses the output variant of the single-variable type and has the
                ' same second text as slot 206. Its own id is 1509, next to the 1510 used by the
                ' checkboxes below.
                controls(261) = layout.BuildVariableTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                controls(263) = layout.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                layout.StartToolBarRow()
                ' Every report checkbox from here down uses id 1510, so they are distinguished
                ' only by their slot.
                controls(182) = layout.BuildCheckBox(StringTable2.GetText(597151), 0, 1510, 0, "", 0, 0)
                controls(183) = layout.BuildCheckBox(StringTable2.GetText(13672), 0, 1510, 0, "", 0, 0)
                controls(184) = layout.BuildCheckBox(StringTable2.GetText(597174), 0, 1510, 0, "", 0, 0)
                controls(185) = layout.BuildCheckBox(StringTable2.GetText(597219), 0, 1510, 0, "", 0, 0)
                controls(186) = layout.BuildCheckBox(StringTable2.GetText(597250), 0, 1510, 0, "", 0, 0)
                controls(187) = layout.BuildCheckBox(StringTable2.GetText(597281), 0, 1510, 0, "", 0, 0)
                controls(188) = layout.BuildCheckBox(StringTable2.GetText(597338), 0, 1510, 0, "", 0, 0)
                controls(189) = layout.BuildCheckBox(StringTable2.GetText(597381), 0, 1510, 0, "", 0, 0)
                controls(197) = layout.BuildCheckBox(StringTable2.GetText(597424), 0, 1510, 0, "", 0, 0)
                ' Position is set to the absolute value 288 here, not to a saved value. The
                ' checkboxes that follow therefore start from the same place however many were
                ' built above.
                layout.Position = 288

                layout.ResetToolMargin()

                ' After 120, the next six slots continue the 182–195 run. Slots 241 and 49 fall
                ' outside that run, and slot 196 is never filled.
                controls(120) = layout.BuildCheckBox(StringTable2.GetText(597447), 0, 1510, 0, "", 0, 0)
                controls(190) = layout.BuildCheckBox(StringTable2.GetText(597482), 0, 1510, 0, "", 0, 0)
                controls(191) = layout.BuildCheckBox(StringTable2.GetText(597499), 0, 1510, 0, "", 0, 0)
                controls(192) = layout.BuildCheckBox(StringTable2.GetText(597526), 0, 1510, 0, "", 0, 0)
                controls(193) = layout.BuildCheckBox(StringTable2.GetText(597543), 0, 1510, 0, "", 0, 0)
                controls(194) = layout.BuildCheckBox(StringTable2.GetText(597556), 0, 1510, 0, "", 0, 0)
                controls(195) = layout.BuildCheckBox(StringTable2.GetText(597569), 0, 1510, 0, "", 0, 0)

                ' This caption is also used by the checkbox in slot 230, so two checkboxes show
                ' the same text while carrying ids 397 and 1510.
                controls(241) = layout.BuildCheckBox(StringTable2.GetText(595970), 0, 1510, 0, "", 0, 0)


                ' This is the last control built. The layout state is returned to the caller
                ' exactly as this call leaves it.
                controls(49) = layout.BuildCheckBox(StringTable2.GetText(597586), 0, 1510, 0, "", 0, 0)

        End Select

    End Sub

End Module
End Namespace
