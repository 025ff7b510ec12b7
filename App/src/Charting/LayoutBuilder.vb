Imports BRAVATRO.Enums

Namespace Charting
    ''' <summary>
    ''' Fills the control-definition array for one dialog. Every entry goes through hf, which keeps
    ''' running layout state (its Position is read between calls). The order of the calls therefore
    ''' decides placement, while the md slot number only decides where the definition is stored.
    ''' </summary>
    Friend Module LayoutBuilder

        '-----------------------------------------------------------------------------------------
        ' Creates a series of interactive controls that are used to modify
        ' options on the Dialog Window.
        '-----------------------------------------------------------------------------------------
        Public Sub BuildControls(ByRef proc_num As Integer, ByRef man_table As String, ByRef man_data_steps As Integer, ByRef md() As String, ByRef hf As ButtonFactory.LayoutState)
            ' Only procedures 332 and 335 to 338 are handled. For any other proc_num nothing runs,
            ' so md is not resized and man_table, man_data_steps and hf keep whatever the caller
            ' passed in.
            Select Case proc_num
                ' The five procedures share one layout. The nested Select blocks further down add
                ' the sections that differ between them.
                Case 332, 335, 336, 337, 338
                    ' Each procedure has its own branch, so one of them can be given a different
                    ' table text without touching the rest.
                    Select Case proc_num
                        ' The inner Select only chooses man_table. Since proc_num has already
                        ' matched the outer Case, exactly one of these five branches runs. The
                        ' value reaches the caller through the ByRef parameter.
                        Case 332
                            man_table = StringTable2.GetText(665095)
                        Case 335
                            man_table = StringTable2.GetText(665095)
                        Case 336
                            man_table = StringTable2.GetText(665095)
                        Case 337
                            man_table = StringTable2.GetText(665095)
                        Case 338
                            man_table = StringTable2.GetText(665095)
                    End Select
                    ' man_data_steps is ByRef, so the caller also receives 500 and can use it as
                    ' the upper bound of md. The ReDim that follows reads this variable, so the
                    ' array size follows whatever value is set here.
                    man_data_steps = 500
                    ' ReDim without Preserve replaces the caller's array with 501 empty slots
                    ' (indices 0 to 500). The highest slot written below is 473, so man_data_steps
                    ' must stay at 473 or above. Slots that no statement reaches stay Nothing,
                    ' including the slots of the procedures not selected.
                    ReDim md(man_data_steps)
                    ' These locals are declared inside the Case block, so each call starts them
                    ' fresh. The String ones hold Nothing and the Integer ones 0 until they are
                    ' assigned below.
                    Dim factorA, factorB, factorList, factorAItem, factorBItem, interactionItem, suffix As String
                    ' col1 to col4 are reused for several column sets in turn: the top combo grid,
                    ' two interval tables, the nested checkbox groups and the result sections. At
                    ' any use, read the most recent assignment above it, not the first one.
                    Dim varBoxLeft, comboLeft, comboIndent, col1, col2, col3, col4 As Integer
                    Dim headingText As String
                    ' subHeadWidth, rightColumn, indentWidth, listWidth and listHeight get values
                    ' only just before the first result section. chartBase and chartCol1 to
                    ' chartCol4 get values only before the final chart rows.
                    Dim chartBase, chartCol1, chartCol2, chartCol3, chartCol4, rightColumn, listHeight, spareWidth, indentWidth, subHeadWidth, listWidth, singleVarWidth, labelWidth, comboWidth As Integer
                    ' lineWidth is set here at declaration and never reassigned. The four
                    ' full-width dividers, at slots 173, 161, 79 and 142, therefore all pass 605.
                    Dim lineWidth As Integer = 605
                    ' Push is called again before each later group of headings, with 180, 88, 170,
                    ' 160 and 165 as its first argument.
                    hf.Push(110, 110, True)
                    ' varBoxLeft 135 goes into the same argument position of the two
                    ' multi-variable boxes and the six single-variable boxes, so all eight share
                    ' one left value.
                    varBoxLeft = 135
                    ' singleVarWidth 210 is passed to the box stored at md(442) and to the five
                    ' boxes stored at md(434) to md(438).
                    singleVarWidth = 210
                    ' Each of the three texts passes through hf.FormatRange with an empty second
                    ' argument before it is combined. The factor items are therefore built from
                    ' the formatted results, not from the raw table text.
                    factorA = hf.FormatRange(StringTable2.GetText(665321), "")
                    factorB = hf.FormatRange(StringTable2.GetText(665637), "")
                    suffix = hf.FormatRange(StringTable2.GetText(665987), "")
                    ' suffix is fetched once, so factorAItem and factorBItem both end in the same
                    ' formatted suffix text.
                    factorAItem = factorA & suffix
                    factorBItem = factorB & suffix
                    ' The interaction entry joins the two factor texts directly and does not get
                    ' the suffix that the two single-factor entries carry.
                    interactionItem = factorA & factorB
                    ' meanItem, extraItem1 and extraItem2 are assigned only in the 332 branch of
                    ' the first result Select. rowPos1 to rowPos3 are assigned only in the 335
                    ' branches.
                    Dim extraItem1, meanItem, extraItem2 As String
                    Dim rowPos1, rowPos2, rowPos3 As Integer
                    ' Dim parts(4) gives five elements, indices 0 to 4, one for each of the five
                    ' assignments below. String.Concat then joins them in index order.
                    Dim parts(4) As String
                    parts(0) = factorAItem
                    ' Slots 1 and 3 hold the same separator text, so it divides the three items
                    ' twice. The 332 list in the first result section uses this separator again
                    ' when it joins its own text.
                    parts(1) = StringTable2.GetText(37146)
                    parts(2) = factorBItem
                    parts(3) = StringTable2.GetText(37146)
                    parts(4) = interactionItem
                    ' The five parts give three entries with the text of 37146 between each pair:
                    ' the factor A item, the factor B item, then the interaction item.
                    factorList = String.Concat(parts)
                    ' factorList supplies the choices for this plot command, so adding or dropping
                    ' a factor entry only needs the parts array above changed.
                    md(108) = hf.BuildPlotCommand(StringTable2.GetText(571469), 1, 1460, 1690, factorList, 150, 450)
                    ' headingText keeps this lookup so that the second combo block can pass the
                    ' same string at md(60).
                    headingText = StringTable2.GetText(666086)
                    ' This heading and the one stored at md(60) are built from the same text with
                    ' the same three zero arguments.
                    md(41) = hf.BuildHeading(headingText, 0, 0, 0)
                    labelWidth = 80
                    comboWidth = 140
                    ' comboLeft 80 is passed to the left-column combos (md(48), md(83) and their
                    ' copies). In the argument before it, these pass 0 where the right-column
                    ' combos pass col2 or col3.
                    comboLeft = 80
                    ' comboIndent 3 fills, for the combos at col2 and col3, the same argument
                    ' position that comboLeft fills for the left-column combos.
                    comboIndent = 3
                    col1 = 125
                    ' With comboWidth 140 and col1 125, col2 = 125 + 140 + 20 = 285 and col3 = 285
                    ' + 140 + 15 = 440. A combo at col2 ends at 425, so col3 starts 15 past it.
                    col2 = col1 + comboWidth + 20
                    col3 = col2 + comboWidth + 15
                    ' The column titles sit 11 left of col1 and 1 right of col2 and col3.
                    md(42) = hf.BuildLabelTitle(StringTable2.GetText(666125), col1 - 11, 0, 0, 0)
                    ' The col1 title is added on its own before BeginRow. The col2 and col3 titles
                    ' then go between BeginRow and EndRow. The combo rows below follow the same
                    ' shape: one left combo, then a bracketed pair.
                    hf.BeginRow()
                    md(45) = hf.BuildLabelTitle(StringTable2.GetText(666142), col2 + 1, 0, 0, 0)
                    md(47) = hf.BuildLabelTitle(StringTable2.GetText(666181), col3 + 1, 0, 0, 0)
                    hf.EndRow()
                    ' These combos and the ones in the repeated block further down pass the same
                    ' numbers (1477 to 1482 with 1676 to 1681). Keep both blocks in step when
                    ' changing one.
                    md(48) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(584626), StringTable2.GetText(111116), 1477, 1676, comboWidth, 0, comboLeft, "", 0, 0, 0)
                    ' Each left combo, 1477 and then 1478, is followed by a bracketed pair at col2
                    ' (285) and col3 (440). 1479 and 1480 follow 1477, and 1481 and 1482 follow
                    ' 1478.
                    hf.BeginRow()
                    ' The right-column combos pass an empty caption. Only the two left-column
                    ' combos pass caption texts, 584626 and 666230.
                    md(59) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(666220), 1479, 1678, comboWidth, col2, comboIndent, "", 0, 0, 0)
                    md(82) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(666225), 1480, 1679, comboWidth, col3, comboIndent, "", 0, 0, 0)
                    hf.EndRow()
                    ' md(83) comes after md(82) in call order although its slot number is
                    ' unrelated. Since call order decides placement, this combo starts the second
                    ' combo row.
                    md(83) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(666230), StringTable2.GetText(666247), 1478, 1677, comboWidth, 0, comboLeft, "", 0, 0, 0)
                    hf.BeginRow()
                    md(85) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(615239), 1481, 1680, comboWidth, col2, comboIndent, "", 0, 0, 0)
                    md(86) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(615266), 1482, 1681, comboWidth, col3, comboIndent, "", 0, 0, 0)
                    hf.EndRow()
                    ' This spacer of 10 before the interval heading has a twin at md(29), before
                    ' the second interval heading.
                    md(32) = hf.FormatVertSpacer(10)
                    md(87) = hf.BuildHeading(StringTable2.GetText(666262), 0, 0, 0)
                    ' The interval table uses a 124 step: col1 160, col2 284, col3 408, and col4 =
                    ' 408 + 119 = 527.
                    col1 = 160
                    col2 = col1 + 124
                    col3 = col2 + 124
                    col4 = col3 + 119
                    ' ResetColumns runs once the four column values are ready and before the first
                    ' title of the table. It runs again at the same point in the second table and
                    ' before the chart rows.
                    hf.ResetColumns()
                    ' Only in this table is this title placed at col2 (284). In the second table
                    ' the same text sits at col1 (164) as md(14).
                    md(109) = hf.BuildLabelTitle(StringTable2.GetText(666365), col2, 0, 0, 0)
                    ' 223 is one column step plus one 100-wide line, less one. From col2 at 284 it
                    ' ends at 507, one short of the col3 line end at 408 + 100 = 508, so this line
                    ' spans those two columns.
                    md(110) = hf.FormatLineCommand(223, col2, 0, 0)
                    ' md(111) passes x 0, so it comes before the bracketed row that holds the four
                    ' column titles.
                    md(111) = hf.BuildLabelTitle(StringTable2.GetText(666392), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The titles land at 160, 284, 408 and 527. The second table uses the same
                    ' texts in a different order: 666413 moves from col1 to col3, and 666434 and
                    ' 666463 each shift one column left.
                    md(112) = hf.BuildLabelTitle(StringTable2.GetText(666413), col1, 0, 0, 0)
                    md(113) = hf.BuildLabelTitle(StringTable2.GetText(666434), col2, 0, 0, 0)
                    md(132) = hf.BuildLabelTitle(StringTable2.GetText(666463), col3, 0, 0, 0)
                    md(133) = hf.BuildLabelTitle(StringTable2.GetText(666500), col4, 0, 0, 0)
                    hf.EndRow()
                    ' The line pattern mirrors the title pattern: a 100-wide line at 0, then a
                    ' bracketed row of lines starting at each column. The last line is 104 wide,
                    ' so it runs from 527 to 631.
                    md(114) = hf.FormatLineCommand(100, 0, 0, 0)
                    hf.BeginRow()
                    md(115) = hf.FormatLineCommand(100, col1, 0, 0)
                    md(116) = hf.FormatLineCommand(100, col2, 0, 0)
                    md(134) = hf.FormatLineCommand(100, col3, 0, 0)
                    md(135) = hf.FormatLineCommand(104, col4, 0, 0)
                    hf.EndRow()
                    ' Set before the text-box rows; each of these rows holds two text boxes, at
                    ' col1 and col2.
                    hf.SetColumnCount(2)
                    ' labelWidth (100 here) goes to each text box in the two rows below.
                    labelWidth = 100
                    ' Each text-box row opens with a label at x 0. A bracketed row follows with
                    ' two text boxes at col1 (160) and col2 (284) and two labels at col3 (408) and
                    ' col4 (527).
                    md(118) = hf.BuildLabel(StringTable2.GetText(666531), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The first table's text boxes pass 1688 and 1686 in this row and 1689 and
                    ' 1687 in the next. The second table uses 1682 to 1685, so the two tables
                    ' never share a text-box number.
                    md(119) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(97878), 1688, 0, labelWidth, col1, 0, "", 0, 0, 0, 0)
                    md(120) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(93576), 1686, 0, labelWidth, col2, 0, "", 0, 0, 0, 0)
                    md(121) = hf.BuildLabel(StringTable2.GetText(666544), col3, 0, 0, 0)
                    md(138) = hf.BuildLabel(StringTable2.GetText(666561), col4, 0, 0, 0)
                    hf.EndRow()
                    ' Both tables use the same row label texts: 666531 for the first text-box row
                    ' (md(118) and md(10)) and 666576 for the second (md(124) and md(11)).
                    md(124) = hf.BuildLabel(StringTable2.GetText(666576), 0, 0, 0, 0)
                    hf.BeginRow()
                    md(125) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(106841), 1689, 0, labelWidth, col1, 0, "", 0, 0, 0, 0)
                    md(126) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(93983), 1687, 0, labelWidth, col2, 0, "", 0, 0, 0, 0)
                    md(127) = hf.BuildLabel(StringTable2.GetText(666589), col3, 0, 0, 0)
                    md(139) = hf.BuildLabel(StringTable2.GetText(666606), col4, 0, 0, 0)
                    hf.EndRow()
                    ' The -5 spacers on both sides of this divider match the pair around the
                    ' divider in the second block.
                    md(117) = hf.FormatVertSpacer(-5)
                    ' lineWidth of 605 is shared by every full-width divider in both interval
                    ' blocks.
                    md(173) = hf.FormatLineCommand(lineWidth, 0, 0, 0)
                    ' This second -5 spacer follows the divider, so the divider sits between the
                    ' last text-box row and the title stored at md(146).
                    md(123) = hf.FormatVertSpacer(-5)
                    ' md(146) uses the 666413 text that also heads col1 in this table (md(112)).
                    md(146) = hf.BuildLabelTitle(StringTable2.GetText(666413), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The +5 offsets put these three labels at 165, 289 and 413. The matching
                    ' labels of the second table land at 169, 293 and 417.
                    md(73) = hf.BuildLabel(StringTable2.GetText(666621), col1 + 5, 0, 0, 0)
                    md(74) = hf.BuildLabel(StringTable2.GetText(666636), col2 + 5, 0, 0, 0)
                    md(81) = hf.BuildLabel(StringTable2.GetText(666651), col3 + 5, 0, 0, 0)
                    hf.EndRow()
                    ' This divider is wrapped in spacers of 2 and 0, not in the -5 pair used
                    ' above. The second table repeats both pairs in the same order.
                    md(145) = hf.FormatVertSpacer(2)
                    md(161) = hf.FormatLineCommand(lineWidth, 0, 0, 0)
                    md(147) = hf.FormatVertSpacer(0)
                    ' A label at 0 is followed by a bracketed row holding the two fixed-x labels.
                    ' The second table repeats this with md(128), md(223) and md(224).
                    md(144) = hf.BuildLabel(StringTable2.GetText(666666), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' These two labels use fixed x values of 250 and 420, so they stay put when
                    ' col1 to col4 change.
                    md(225) = hf.BuildLabel(StringTable2.GetText(666719), 250, 0, 0, 0)
                    md(226) = hf.BuildLabel(StringTable2.GetText(666758), 420, 0, 0, 0)
                    hf.EndRow()
                    ' Same heading text as the first block, reused from headingText rather than
                    ' fetched again.
                    md(60) = hf.BuildHeading(headingText, 0, 0, 0)
                    ' col1 to col3 were overwritten for the interval table, so the combo layout
                    ' values are set again before the repeated combo block.
                    labelWidth = 80
                    comboWidth = 140
                    comboLeft = 80
                    comboIndent = 3
                    ' Recomputing gives the same col2 = 285 and col3 = 440 as the first block, so
                    ' both combo grids line up column for column.
                    col1 = 125
                    col2 = col1 + comboWidth + 20
                    col3 = col2 + comboWidth + 15
                    ' The second block reuses the first block's title and combo texts but stores
                    ' them in slots 70 to 72 and 64 to 69. Both copies can therefore exist in md
                    ' at once.
                    md(70) = hf.BuildLabelTitle(StringTable2.GetText(666125), col1 - 11, 0, 0, 0)
                    hf.BeginRow()
                    md(71) = hf.BuildLabelTitle(StringTable2.GetText(666142), col2 + 1, 0, 0, 0)
                    md(72) = hf.BuildLabelTitle(StringTable2.GetText(666181), col3 + 1, 0, 0, 0)
                    hf.EndRow()
                    ' Slot mapping against the first block: md(48) becomes md(65), md(59) becomes
                    ' md(68), md(82) becomes md(69), md(83) becomes md(64), md(85) becomes md(66)
                    ' and md(86) becomes md(67).
                    md(65) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(584626), StringTable2.GetText(111116), 1477, 1676, comboWidth, 0, comboLeft, "", 0, 0, 0)
                    hf.BeginRow()
                    md(68) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(666220), 1479, 1678, comboWidth, col2, comboIndent, "", 0, 0, 0)
                    md(69) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(666225), 1480, 1679, comboWidth, col3, comboIndent, "", 0, 0, 0)
                    hf.EndRow()
                    md(64) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(666230), StringTable2.GetText(666247), 1478, 1677, comboWidth, 0, comboLeft, "", 0, 0, 0)
                    hf.BeginRow()
                    md(66) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(615239), 1481, 1680, comboWidth, col2, comboIndent, "", 0, 0, 0)
                    md(67) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(615266), 1482, 1681, comboWidth, col3, comboIndent, "", 0, 0, 0)
                    hf.EndRow()
                    md(29) = hf.FormatVertSpacer(10)
                    ' md(75) takes its own heading text 666807. The combo heading at md(60)
                    ' instead repeats headingText.
                    md(75) = hf.BuildHeading(StringTable2.GetText(666807), 0, 0, 0)
                    ' Second interval table: col1 164, col2 288, col3 412, and col4 only 70
                    ' further at 482, narrower than the 119 gap in the first table.
                    col1 = 164
                    col2 = col1 + 124
                    col3 = col2 + 124
                    col4 = col3 + 70
                    ' As in the first table, ResetColumns comes after the new column values and
                    ' before the table's first title.
                    hf.ResetColumns()
                    md(14) = hf.BuildLabelTitle(StringTable2.GetText(666365), col1, 0, 0, 0)
                    ' Here the 223 line starts at col1 (164) and ends at 387, one short of the
                    ' col2 line end at 288 + 100 = 388.
                    md(93) = hf.FormatLineCommand(223, col1, 0, 0)
                    ' md(16) passes x 0 and comes before the bracketed row of column titles, like
                    ' md(111) in the first table.
                    md(16) = hf.BuildLabelTitle(StringTable2.GetText(666392), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The column titles here land at 164, 288, 412 and 482.
                    md(8) = hf.BuildLabelTitle(StringTable2.GetText(666434), col1, 0, 0, 0)
                    md(9) = hf.BuildLabelTitle(StringTable2.GetText(666463), col2, 0, 0, 0)
                    md(130) = hf.BuildLabelTitle(StringTable2.GetText(666413), col3, 0, 0, 0)
                    md(131) = hf.BuildLabelTitle(StringTable2.GetText(666500), col4, 0, 0, 0)
                    hf.EndRow()
                    ' As in the first table, a 100-wide line at 0 comes first, then a bracketed
                    ' row of lines starting at each column.
                    md(76) = hf.FormatLineCommand(100, 0, 0, 0)
                    hf.BeginRow()
                    md(49) = hf.FormatLineCommand(100, col1, 0, 0)
                    md(94) = hf.FormatLineCommand(100, col2, 0, 0)
                    ' The 50-wide line under col3 fits inside the 70 gap before col4.
                    md(136) = hf.FormatLineCommand(50, col3, 0, 0)
                    ' The last line starts at col4 (482) and is 156 wide, so it ends at 638. The
                    ' first table's last line ends at 527 + 104 = 631.
                    md(137) = hf.FormatLineCommand(156, col4, 0, 0)
                    hf.EndRow()
                    ' SetColumnCount(2) is called again after the ResetColumns above, in the same
                    ' order the first table uses.
                    hf.SetColumnCount(2)
                    labelWidth = 100
                    md(10) = hf.BuildLabel(StringTable2.GetText(666531), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The two text boxes in this row pass 1682 and 1683. Their texts 93576 and
                    ' 91450 differ from the first table's 97878 and 93576.
                    md(1) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(93576), 1682, 0, labelWidth, col1, 0, "", 0, 0, 0, 0)
                    md(2) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(91450), 1683, 0, labelWidth, col2, 0, "", 0, 0, 0, 0)
                    ' col3 + 4 puts these labels at 416, while the col4 labels stay at 482. The
                    ' first table placed its col3 labels at col3 with no offset.
                    md(12) = hf.BuildLabel(StringTable2.GetText(666878), col3 + 4, 0, 0, 0)
                    md(140) = hf.BuildLabel(StringTable2.GetText(666893), col4, 0, 0, 0)
                    hf.EndRow()
                    md(11) = hf.BuildLabel(StringTable2.GetText(666576), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' Text 93983 matches the first table's col2 box md(126), but here it sits at
                    ' col1 and passes 1684.
                    md(3) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(93983), 1684, 0, labelWidth, col1, 0, "", 0, 0, 0, 0)
                    md(4) = hf.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(90925), 1685, 0, labelWidth, col2, 0, "", 0, 0, 0, 0)
                    md(13) = hf.BuildLabel(StringTable2.GetText(666930), col3 + 4, 0, 0, 0)
                    md(141) = hf.BuildLabel(StringTable2.GetText(666945), col4, 0, 0, 0)
                    hf.EndRow()
                    ' This is the same -5, divider, -5 sequence as md(117), md(173) and md(123) in
                    ' the first table.
                    md(78) = hf.FormatVertSpacer(-5)
                    md(79) = hf.FormatLineCommand(lineWidth, 0, 0, 0)
                    md(80) = hf.FormatVertSpacer(-5)
                    md(17) = hf.BuildLabelTitle(StringTable2.GetText(666413), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' The texts 666636 and 666651 appeared at col2 and col3 in the first table.
                    ' Here they move one column left, and 666982 fills col3.
                    md(27) = hf.BuildLabel(StringTable2.GetText(666636), col1 + 5, 0, 0, 0)
                    md(37) = hf.BuildLabel(StringTable2.GetText(666651), col2 + 5, 0, 0, 0)
                    md(38) = hf.BuildLabel(StringTable2.GetText(666982), col3 + 5, 0, 0, 0)
                    hf.EndRow()
                    ' These are the same 2, divider, 0 spacers as md(145), md(161) and md(147).
                    md(143) = hf.FormatVertSpacer(2)
                    md(142) = hf.FormatLineCommand(lineWidth, 0, 0, 0)
                    md(129) = hf.FormatVertSpacer(0)
                    md(128) = hf.BuildLabel(StringTable2.GetText(666666), 0, 0, 0, 0)
                    hf.BeginRow()
                    ' These are the same fixed x values, 250 and 420, as md(225) and md(226), with
                    ' the same two texts.
                    md(223) = hf.BuildLabel(StringTable2.GetText(666719), 250, 0, 0, 0)
                    md(224) = hf.BuildLabel(StringTable2.GetText(666758), 420, 0, 0, 0)
                    hf.EndRow()
                    md(107) = hf.BuildHeading(StringTable2.GetText(571888), 0, 0, 0)
                    ' The sub-headings at md(448), md(447) and md(446) each open one group of
                    ' variable boxes. All three pass 0 for their four number arguments.
                    md(448) = hf.BuildSubHeading(StringTable2.GetText(666995), 0, 0, 0, 0)
                    ' Both multi-variable boxes use the same text (539593) and width 400. Only
                    ' their captions and the numbers 1691 and 1692 differ.
                    md(426) = hf.BuildMultiVarBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(548233), StringTable2.GetText(539593), 1691, 2, 400, 0, varBoxLeft, "", 0, 0)
                    ' The second multi-variable box uses 1692. Both multi-variable boxes pass 2
                    ' right after their number.
                    md(421) = hf.BuildMultiVarBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(572012), StringTable2.GetText(539593), 1692, 2, 400, 0, varBoxLeft, "", 0, 0)
                    md(447) = hf.BuildSubHeading(StringTable2.GetText(542204), 0, 0, 0, 0)
                    ' This single-variable box is the only one that uses 1491. It is the whole
                    ' group under the md(447) sub-heading.
                    md(442) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 1491, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    md(446) = hf.BuildSubHeading(StringTable2.GetText(572262), 0, 0, 0, 0)
                    ' The five boxes from here on share the number 1693. Only the first has a
                    ' caption; the other four pass an empty one.
                    md(434) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(657082), StringTable2.GetText(539869), 1693, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    ' Slots 434 to 438 are filled in ascending order, so for this group the slot
                    ' order and the call order agree.
                    md(435) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1693, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    md(436) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1693, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    md(437) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1693, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    md(438) = hf.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 1693, singleVarWidth, 0, varBoxLeft, "", 0, 0, 0)
                    md(432) = hf.BuildHeading(StringTable2.GetText(667070), 0, 0, 0)
                    ' md(91) passes a second text (667202) where most checkboxes pass an empty
                    ' string. md(422) and md(430) are the other checkboxes that do this.
                    md(91) = hf.BuildCheckBox(StringTable2.GetText(667113), 0, 131, 0, StringTable2.GetText(667202), 0, 0)
                    ' The list and the combo after it both pass 68 and 200 in the two positions
                    ' after 190 (list) and 0 (combo).
                    md(43) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(667221), 0, 1612, 132, 190, 68, 200, "", 0, 0, 0)
                    md(44) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(667280), StringTable2.GetText(117383), 814, 133, 0, 68, 200, "", 0, 0, 0)
                    hf.Push(180, 110, True)
                    md(222) = hf.BuildHeading(StringTable2.GetText(667337), 0, 0, 0)
                    ' Of the five controls in this group only md(35) passes a non-zero value (120)
                    ' in the sixth position. 645 and 647 pair with 1560 and 1563. 69 appears again
                    ' at md(219), paired with 137 instead of 1561.
                    md(23) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(667412), StringTable2.GetText(549598), 645, 1560, 0, 0, 0, "", 0, 0, 0)
                    md(25) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, 0, 0, 0, "", 0, 0, 0)
                    md(24) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, 0, 0, 0, "", 0, 0, 0)
                    md(26) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, 0, 0, 0, "", 0, 0, 0)
                    md(35) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(624370), StringTable2.GetText(619632), 784, 1747, 120, 0, 0, "", 0, 0, 0)
                    md(217) = hf.BuildHeading(StringTable2.GetText(667449), 0, 0, 0)
                    ' Both combos in this group pass 60 where the earlier group passed 0. Choice
                    ' text 5600 also appears at md(24).
                    md(218) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(667546), StringTable2.GetText(5600), 813, 135, 60, 0, 0, "", 0, 0, 0)
                    md(219) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(667567), StringTable2.GetText(91450), 69, 137, 60, 0, 0, "", 0, 0, 0)
                    hf.Push(88, 110, True)
                    md(84) = hf.BuildHeading(StringTable2.GetText(667622), 0, 0, 0)
                    ' Both combos pass 90 and 118. md(6) uses choice text 540441, which the 338
                    ' combo md(53) uses too.
                    md(6) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(667685), StringTable2.GetText(540441), 51, 134, 90, 0, 118, "", 0, 0, 0)
                    md(5) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1606, 147, 90, 0, 118, "", 0, 0, 0)
                    hf.BeginRow()
                    ' This label's x of 247 is a literal, so it does not move when col1 to col4
                    ' change.
                    md(221) = hf.BuildLabel(StringTable2.GetText(29083), 247, 0, 0, 0)
                    hf.EndRow()
                    md(77) = hf.BuildHeading(StringTable2.GetText(667718), 0, 0, 0)
                    ' The three top-level checkboxes use 1325 to 1327. Only md(207) is passed 1,
                    ' and only md(422) carries a second text.
                    md(207) = hf.BuildCheckBox(StringTable2.GetText(667759), 1, 1325, 0, "", 0, 0)
                    md(220) = hf.BuildCheckBox(StringTable2.GetText(667804), 0, 1326, 0, "", 0, 0)
                    md(422) = hf.BuildCheckBox(StringTable2.GetText(612379), 0, 1327, 0, StringTable2.GetText(667845), 0, 0)
                    ' Read straight after the checkbox above, so the nested checkboxes below start
                    ' 27 past that point. col1 is not changed again until after the second nested
                    ' group, so both groups line up at the same x.
                    col1 = hf.Position + 27
                    ' This spacer of 5, the 10 after the first nested group and the 5 after
                    ' md(430) frame the two nested groups.
                    md(423) = hf.FormatVertSpacer(5)
                    ' The four checkboxes in this group share 162, and only the first is passed 1.
                    ' In the group under md(430) all four share 174 and are all passed 1.
                    md(425) = hf.BuildCheckBox(StringTable2.GetText(471900), 1, 162, col1, "", 0, 0)
                    md(428) = hf.BuildCheckBox(StringTable2.GetText(612526), 0, 162, col1, "", 0, 0)
                    md(429) = hf.BuildCheckBox(StringTable2.GetText(612557), 0, 162, col1, "", 0, 0)
                    md(427) = hf.BuildCheckBox(StringTable2.GetText(612491), 0, 162, col1, "", 0, 0)
                    md(424) = hf.FormatVertSpacer(10)
                    ' md(430) repeats the md(422) pattern with 1328 and its own second text. Its
                    ' nested group reuses the same four texts and col1.
                    md(430) = hf.BuildCheckBox(StringTable2.GetText(612820), 0, 1328, 0, StringTable2.GetText(667896), 0, 0)
                    md(431) = hf.FormatVertSpacer(5)
                    ' The slots go 433, 440, 441, 439, yet call order still decides placement, so
                    ' md(439) is the last of the four added.
                    md(433) = hf.BuildCheckBox(StringTable2.GetText(471900), 1, 174, col1, "", 0, 0)
                    md(440) = hf.BuildCheckBox(StringTable2.GetText(612526), 1, 174, col1, "", 0, 0)
                    md(441) = hf.BuildCheckBox(StringTable2.GetText(612557), 1, 174, col1, "", 0, 0)
                    md(439) = hf.BuildCheckBox(StringTable2.GetText(612491), 1, 174, col1, "", 0, 0)
                    ' From here on the widths for the result sections are set. subHeadWidth,
                    ' rightColumn, indentWidth, listWidth and listHeight are the values those
                    ' sections read.
                    col1 = 260
                    col2 = 480
                    col3 = 490
                    spareWidth = 420
                    indentWidth = 160
                    ' listHeight 150 is the base for the 335 and 336 lists: 150 in 335's first
                    ' list, 160 in 336's first list, 150 in both second-section lists and 115 in
                    ' both third-section lists.
                    listHeight = 150
                    subHeadWidth = 290
                    ' listWidth 400 goes only to the lists in the 335 and 336 branches. The 332
                    ' lists pass the literals 330 and 350.
                    listWidth = 400
                    ' rightColumn 350 is passed unchanged to the right sub-headings and as
                    ' rightColumn + 10 = 360 to the right checkboxes.
                    rightColumn = 350
                    ' Unlike the other Push calls, the three result-section Pushes pass two
                    ' arguments instead of three.
                    hf.Push(170, 110)
                    md(95) = hf.BuildHeading(StringTable2.GetText(667939), 0, 0, 0)
                    ' The left sub-heading passes subHeadWidth 290 with 0 after it. Its bracketed
                    ' right partner passes the same width with 350.
                    md(150) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                    hf.BeginRow()
                    ' The branches below write 290, 350 and 360 as literals. These equal
                    ' subHeadWidth, rightColumn and rightColumn + 10, so changing the variables
                    ' does not move the rows in those branches.
                    md(151) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                    hf.EndRow()
                    ' This checkbox and the one stored at md(158) share 1694 and differ only in
                    ' text and in the value passed (0 and 1).
                    md(159) = hf.BuildCheckBox(StringTable2.GetText(668072), 0, 1694, 0, "", 0, 0)
                    hf.BeginRow()
                    ' This right checkbox is at 360. In the shared sections, the right checkboxes
                    ' pass 149 or 1870 (2499 also appears in the third section), while the left
                    ' ones pass 148, 1694 or 1695.
                    md(22) = hf.BuildCheckBox(StringTable2.GetText(668061), 0, 149, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    md(158) = hf.BuildCheckBox(StringTable2.GetText(668085), 1, 1694, 0, "", 0, 0)
                    hf.BeginRow()
                    md(160) = hf.BuildCheckBox(StringTable2.GetText(668152), 0, 149, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    ' md(153) has no right checkbox. Its bracketed row holds the indented
                    ' sub-heading md(152) instead.
                    md(153) = hf.BuildCheckBox(StringTable2.GetText(572474), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    ' This sub-heading passes indentWidth 160 and 350 with a last argument of 2,
                    ' where the column sub-headings pass subHeadWidth and end in 0.
                    md(152) = hf.BuildSubHeading(StringTable2.GetText(668189), indentWidth, rightColumn, 0, 2)
                    hf.EndRow()
                    ' Apart from md(158), md(154) is the only checkbox in this section that is
                    ' passed 1. Its right partner md(21) uses 1870.
                    md(154) = hf.BuildCheckBox(StringTable2.GetText(668208), 1, 1695, 0, "", 0, 0)
                    hf.BeginRow()
                    md(21) = hf.BuildCheckBox(StringTable2.GetText(668189), 0, 1870, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    ' The last three left checkboxes have no right partners and all pass 148.
                    md(155) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 148, 0, "", 0, 0)
                    md(156) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 148, 0, "", 0, 0)
                    md(157) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 148, 0, "", 0, 0)
                    ' Exactly one branch runs, so each procedure's slots are filled only when that
                    ' procedure is selected. Slot numbers used in a branch must not collide with
                    ' the shared entries, or the later write replaces the earlier definition.
                    Select Case proc_num
                        Case 332
                            ' meanItem appears twice in the list text below. extraItem1 and
                            ' extraItem2 are given empty strings.
                            meanItem = StringTable2.GetText(668414)
                            extraItem1 = ""
                            extraItem2 = ""
                            md(412) = hf.BuildHeading(StringTable2.GetText(668465), 0, 0, 0)
                            ' The last argument is built from the text of 668554 followed by
                            ' meanItem twice, with the same separator used for factorList between
                            ' them.
                            md(413) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(627963), 0, 1461, 2537, 330, 0, 105, StringTable2.GetText(668554) & meanItem & StringTable2.GetText(37146) & meanItem, 0, 0, 0)
                            ' The 332 branch passes subHeadWidth and rightColumn here, whereas the
                            ' other four branches pass the literals 290 and 350.
                            md(163) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                            hf.BeginRow()
                            md(164) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                            hf.EndRow()
                            ' 332 pairs six left checkboxes (2503) with six right ones (2500, and
                            ' 2504 for the last). Only md(167) is passed 1.
                            md(167) = hf.BuildCheckBox(StringTable2.GetText(668072), 1, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(174) = hf.BuildCheckBox(StringTable2.GetText(668565), 0, 2500, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                            md(168) = hf.BuildCheckBox(StringTable2.GetText(668085), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(175) = hf.BuildCheckBox(StringTable2.GetText(668594), 0, 2500, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                            md(169) = hf.BuildCheckBox(StringTable2.GetText(668643), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(176) = hf.BuildCheckBox(StringTable2.GetText(668674), 0, 2500, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                            md(170) = hf.BuildCheckBox(StringTable2.GetText(668725), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(177) = hf.BuildCheckBox(StringTable2.GetText(668810), 0, 2500, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                            md(171) = hf.BuildCheckBox(StringTable2.GetText(668879), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(184) = hf.BuildCheckBox(StringTable2.GetText(668910), 0, 2500, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                            md(172) = hf.BuildCheckBox(StringTable2.GetText(668965), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(178) = hf.BuildCheckBox(StringTable2.GetText(668998), 0, 2504, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                        Case 335
                            md(414) = hf.BuildHeading(StringTable2.GetText(669057), 0, 0, 0)
                            ' listWidth 400 and listHeight 150 come from the values set before the
                            ' first result section.
                            md(415) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(669156), 1, 1465, 1696, listWidth, 0, listHeight, StringTable2.GetText(669201), 0, 0, 0)
                            ' Position is taken right after the list is added and passed to the
                            ' combo below. The same pattern repeats with rowPos2 and rowPos3 in
                            ' the later sections.
                            rowPos1 = hf.Position
                            ' rowPos1 goes in the position where the top combo grid passes col2 or
                            ' col3, with 180 after it. Both combos of the pair receive identical
                            ' values in those two positions.
                            md(341) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669226), StringTable2.GetText(100848), 1471, 1704, 0, rowPos1, 180, "", 0, 0, 0)
                            hf.BeginRow()
                            ' The numbers here are 1471/1704 and 1472/1702. 336's combos md(302)
                            ' and md(339) use 1472/1703 and 1471/1705, in the opposite order.
                            md(369) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669226), StringTable2.GetText(669285), 1472, 1702, 0, rowPos1, 180, "", 0, 0, 0)
                            hf.EndRow()
                            md(342) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(343) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            ' Each procedure branch uses its own pair of numbers for the left and
                            ' right checkboxes: 2508/2509 for 335 and 336, 2506/2507 for 337, and
                            ' 2512/2513 for 338. 332 uses 2503 with 2500 or 2504.
                            md(344) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(347) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(345) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(348) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            ' In the first section, the third left checkbox is passed 1 for 335,
                            ' 336, 337 and 338. In the second section the same checkbox is passed
                            ' 0 for all four.
                            md(346) = hf.BuildCheckBox(StringTable2.GetText(668385), 1, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(349) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 336
                            md(416) = hf.BuildHeading(StringTable2.GetText(669421), 0, 0, 0)
                            ' listHeight + 10 gives 160, and the same value is passed to both
                            ' combos below.
                            md(417) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(669156), 1, 1468, 1697, listWidth, 0, listHeight + 10, StringTable2.GetText(669512), 0, 0, 0)
                            ' Both combos pass 0 where 335 passes rowPos1, and listHeight + 10 =
                            ' 160 where 335 passes 180.
                            md(302) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669531), StringTable2.GetText(669285), 1472, 1703, 0, 0, listHeight + 10, "", 0, 0, 0)
                            hf.BeginRow()
                            md(339) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669531), StringTable2.GetText(100848), 1471, 1705, 0, 0, listHeight + 10, "", 0, 0, 0)
                            hf.EndRow()
                            md(101) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(100) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            ' 336 uses the same 2508/2509 numbers as 335 but stores its checkboxes
                            ' in slots 196 to 201.
                            md(196) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(199) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(197) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(200) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(198) = hf.BuildCheckBox(StringTable2.GetText(668385), 1, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(201) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 337
                            md(99) = hf.BuildHeading(StringTable2.GetText(669580), 0, 0, 0)
                            ' 337 builds a single combo (1476/1715, with 157) with no bracketed
                            ' partner and no list.
                            md(28) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669724), StringTable2.GetText(100848), 1476, 1715, 0, 0, 157, "", 0, 0, 0)
                            md(33) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(40) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            ' The left checkboxes go to slots 193 to 195 and the right ones to 61
                            ' to 63. These slots are written only when proc_num is 337.
                            md(193) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(61) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                            md(194) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(62) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                            md(195) = hf.BuildCheckBox(StringTable2.GetText(668385), 1, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(63) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                        Case 338
                            md(208) = hf.BuildHeading(StringTable2.GetText(669771), 0, 0, 0)
                            ' 338's two combos are not bracketed by BeginRow and EndRow, unlike
                            ' the pairs in 335 and 336. Both pass 170.
                            md(53) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669854), StringTable2.GetText(540441), 1471, 2511, 0, 0, 170, "", 0, 0, 0)
                            md(56) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669903), StringTable2.GetText(669952), 1472, 2510, 0, 0, 170, "", 0, 0, 0)
                            md(209) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(213) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(210) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(214) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                            md(211) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(215) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                            md(212) = hf.BuildCheckBox(StringTable2.GetText(668385), 1, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(216) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                    End Select
                    ' Each result section opens with Push(170, 110) followed by the same
                    ' sub-heading and left/right checkbox pattern.
                    hf.Push(170, 110)
                    md(227) = hf.BuildHeading(StringTable2.GetText(669963), 0, 0, 0)
                    ' This section follows the layout of the first shared section, but every left
                    ' checkbox passes 148 and the section has its own slots, 227 to 239.
                    md(228) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                    hf.BeginRow()
                    md(229) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                    hf.EndRow()
                    md(230) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    md(236) = hf.BuildCheckBox(StringTable2.GetText(668061), 0, 149, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    md(231) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    md(237) = hf.BuildCheckBox(StringTable2.GetText(668152), 0, 149, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    md(232) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    ' The indented sub-heading again takes indentWidth 160, 350 and a last
                    ' argument of 2, in the bracketed row beside md(232).
                    md(239) = hf.BuildSubHeading(StringTable2.GetText(668189), indentWidth, rightColumn, 0, 2)
                    hf.EndRow()
                    md(233) = hf.BuildCheckBox(StringTable2.GetText(670046), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    md(238) = hf.BuildCheckBox(StringTable2.GetText(668189), 0, 1870, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    ' md(234) and md(235) have no right partners.
                    md(234) = hf.BuildCheckBox(StringTable2.GetText(670075), 0, 148, 0, "", 0, 0)
                    md(235) = hf.BuildCheckBox(StringTable2.GetText(670122), 0, 148, 0, "", 0, 0)
                    ' Same procedure split as above; each branch again fills only slots of its
                    ' own.
                    Select Case proc_num
                        Case 332
                            ' 332's list here is 350 wide with an empty text. The first-section
                            ' list was 330 wide and carried the mean text.
                            md(96) = hf.BuildHeading(StringTable2.GetText(670135), 0, 0, 0)
                            md(98) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(627963), 0, 1462, 2537, 350, 0, 105, "", 0, 0, 0)
                            md(254) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                            hf.BeginRow()
                            md(255) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                            hf.EndRow()
                            ' This section has one pair only: left 2503 and right 2504, at
                            ' rightColumn + 10 = 360.
                            md(256) = hf.BuildCheckBox(StringTable2.GetText(668072), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(257) = hf.BuildCheckBox(StringTable2.GetText(670210), 0, 2504, rightColumn + 10, "", 0, 0)
                            hf.EndRow()
                        Case 335
                            md(460) = hf.BuildHeading(StringTable2.GetText(670237), 0, 0, 0)
                            ' The list passes 1466/1698 with options text 670322. rowPos2 is read
                            ' from Position right after it, as rowPos1 was.
                            md(461) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(669156), 1, 1466, 1698, listWidth, 0, listHeight, StringTable2.GetText(670322), 0, 0, 0)
                            rowPos2 = hf.Position
                            ' Both combos pass rowPos2 and 170. Their numbers are 1474/1707 and
                            ' 1473/1706.
                            md(464) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(670347), StringTable2.GetText(622631), 1474, 1707, 0, rowPos2, 170, "", 0, 0, 0)
                            hf.BeginRow()
                            md(379) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(670347), StringTable2.GetText(670404), 1473, 1706, 0, rowPos2, 170, "", 0, 0, 0)
                            hf.EndRow()
                            md(465) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(466) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(354) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(357) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(355) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(358) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(356) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(359) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 336
                            md(303) = hf.BuildHeading(StringTable2.GetText(670411), 0, 0, 0)
                            md(467) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(669156), 1, 1469, 1699, listWidth, 0, listHeight, StringTable2.GetText(670488), 0, 0, 0)
                            ' 336's combos pass 148 here and 190 in the third section.
                            md(304) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(670507), StringTable2.GetText(670554), 1473, 1709, 0, 0, 148, "", 0, 0, 0)
                            hf.BeginRow()
                            md(322) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(670507), StringTable2.GetText(622631), 1474, 1708, 0, 0, 148, "", 0, 0, 0)
                            hf.EndRow()
                            md(305) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(306) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(307) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(310) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(308) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(311) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(309) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(312) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 337
                            md(286) = hf.BuildHeading(StringTable2.GetText(670563), 0, 0, 0)
                            ' 337 again has a single combo, this time 1475/1714 with 120.
                            md(30) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(670707), StringTable2.GetText(622631), 1475, 1714, 0, 0, 120, "", 0, 0, 0)
                            md(287) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(288) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(289) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(292) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                            md(290) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(293) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                            md(291) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(294) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                        Case 338
                            md(396) = hf.BuildHeading(StringTable2.GetText(670742), 0, 0, 0)
                            md(54) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669854), StringTable2.GetText(670815), 1474, 1724, 0, 0, 170, "", 0, 0, 0)
                            ' md(57) passes an empty string where md(54) passes 670815. Both pass
                            ' 170.
                            md(57) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669903), "", 1473, 1723, 0, 0, 170, "", 0, 0, 0)
                            md(408) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(409) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(398) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(401) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                            md(399) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(402) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                            md(400) = hf.BuildCheckBox(StringTable2.GetText(668385), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(403) = hf.BuildCheckBox(StringTable2.GetText(669392), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                    End Select
                    hf.Push(170, 110)
                    ' The third shared section keeps the heading, sub-heading pair and left/right
                    ' checkbox pattern, with slots 240 to 252 plus 420.
                    md(240) = hf.BuildHeading(StringTable2.GetText(670822), 0, 0, 0)
                    md(241) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                    hf.BeginRow()
                    md(242) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                    hf.EndRow()
                    md(243) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    ' This right checkbox uses 2499, which appears nowhere else. The other right
                    ' checkboxes in the shared sections use 149 or 1870.
                    md(250) = hf.BuildCheckBox(StringTable2.GetText(670915), 0, 2499, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    md(244) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    md(252) = hf.BuildSubHeading(StringTable2.GetText(668189), indentWidth, rightColumn, 0, 2)
                    hf.EndRow()
                    md(245) = hf.BuildCheckBox(StringTable2.GetText(670950), 0, 148, 0, "", 0, 0)
                    hf.BeginRow()
                    md(251) = hf.BuildCheckBox(StringTable2.GetText(668189), 0, 1870, rightColumn + 10, "", 0, 0)
                    hf.EndRow()
                    ' md(420) is outside the 243 to 249 run of slot numbers, but call order places
                    ' it after md(245)'s row and before md(246).
                    md(420) = hf.BuildCheckBox(StringTable2.GetText(670985), 0, 148, 0, "", 0, 0)
                    md(246) = hf.BuildCheckBox(StringTable2.GetText(671008), 0, 148, 0, "", 0, 0)
                    md(247) = hf.BuildCheckBox(StringTable2.GetText(668879), 0, 148, 0, "", 0, 0)
                    md(248) = hf.BuildCheckBox(StringTable2.GetText(671043), 0, 148, 0, "", 0, 0)
                    md(249) = hf.BuildCheckBox(StringTable2.GetText(671056), 0, 148, 0, "", 0, 0)
                    ' This is the third procedure split. Each branch again writes slots that
                    ' differ from its two earlier branches.
                    Select Case proc_num
                        Case 332
                            md(102) = hf.BuildHeading(StringTable2.GetText(671081), 0, 0, 0)
                            ' This list has the same 350 width and 105 as md(98), with 1463 in
                            ' place of 1462.
                            md(103) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(627963), 0, 1463, 2537, 350, 0, 105, "", 0, 0, 0)
                            md(259) = hf.BuildSubHeading(StringTable2.GetText(668036), subHeadWidth, 0, 0, 0)
                            hf.BeginRow()
                            md(260) = hf.BuildSubHeading(StringTable2.GetText(668061), subHeadWidth, rightColumn, 0, 0)
                            hf.EndRow()
                            md(261) = hf.BuildCheckBox(StringTable2.GetText(671166), 0, 2503, 0, "", 0, 0)
                            hf.BeginRow()
                            md(263) = hf.BuildCheckBox(StringTable2.GetText(668061), 0, 2500, rightColumn + 10, "", 0, 0)
                            ' md(262) ends the 332 branch and has no right partner.
                            hf.EndRow()
                            md(262) = hf.BuildCheckBox(StringTable2.GetText(668879), 0, 2503, 0, "", 0, 0)
                        Case 335
                            md(470) = hf.BuildHeading(StringTable2.GetText(671207), 0, 0, 0)
                            ' listHeight - 35 gives 115, a shorter list than the 150 used for this
                            ' procedure in the earlier section.
                            md(471) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(671302), 1, 1467, 1700, listWidth, 0, listHeight - 35, StringTable2.GetText(671333), 0, 0, 0)
                            ' rowPos3 is read right after the 115-high list and passed with 215 to
                            ' both combos.
                            rowPos3 = hf.Position
                            md(361) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(671360), StringTable2.GetText(622631), 1474, 1713, 0, rowPos3, 215, "", 0, 0, 0)
                            hf.BeginRow()
                            md(389) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(671360), StringTable2.GetText(670404), 1473, 1712, 0, rowPos3, 215, "", 0, 0, 0)
                            hf.EndRow()
                            md(362) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(363) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            ' In this section the 335, 336, 337 and 338 branches each build two
                            ' checkbox pairs, against three pairs in the two earlier sections.
                            md(364) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(366) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(365) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(367) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 336
                            md(313) = hf.BuildHeading(StringTable2.GetText(671427), 0, 0, 0)
                            md(473) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(671302), 1, 1470, 1701, listWidth, 0, listHeight - 35, StringTable2.GetText(671514), 0, 0, 0)
                            ' 336's combos pass 190 in this section, with 1473/1710 and 1474/1711.
                            md(314) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(671533), StringTable2.GetText(670554), 1473, 1710, 0, 0, 190, "", 0, 0, 0)
                            hf.BeginRow()
                            md(332) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(671533), StringTable2.GetText(622631), 1474, 1711, 0, 0, 190, "", 0, 0, 0)
                            hf.EndRow()
                            md(315) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(316) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(317) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(319) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                            md(318) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2508, 0, "", 0, 0)
                            hf.BeginRow()
                            md(320) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2509, 360, "", 0, 0)
                            hf.EndRow()
                        Case 337
                            md(295) = hf.BuildHeading(StringTable2.GetText(671592), 0, 0, 0)
                            ' 337's third combo uses 1475/1722 with 162 and is paired with the
                            ' same left 2506 and right 2507 numbers.
                            md(31) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(671740), StringTable2.GetText(622631), 1475, 1722, 0, 0, 162, "", 0, 0, 0)
                            md(296) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(297) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(298) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(300) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                            md(299) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2506, 0, "", 0, 0)
                            hf.BeginRow()
                            md(301) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2507, 360, "", 0, 0)
                            hf.EndRow()
                        Case 338
                            md(397) = hf.BuildHeading(StringTable2.GetText(671787), 0, 0, 0)
                            ' 338 uses 1474/1430 and 1473/1429 here, keeping the 1474-first order
                            ' of its second section.
                            md(55) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669854), StringTable2.GetText(670815), 1474, 1430, 0, 0, 170, "", 0, 0, 0)
                            md(58) = hf.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(669903), "", 1473, 1429, 0, 0, 170, "", 0, 0, 0)
                            md(410) = hf.BuildSubHeading(StringTable2.GetText(668036), 290, 0, 0, 0)
                            hf.BeginRow()
                            md(411) = hf.BuildSubHeading(StringTable2.GetText(668061), 290, 350, 0, 0)
                            hf.EndRow()
                            md(404) = hf.BuildCheckBox(StringTable2.GetText(668287), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(406) = hf.BuildCheckBox(StringTable2.GetText(669294), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                            md(405) = hf.BuildCheckBox(StringTable2.GetText(668336), 0, 2512, 0, "", 0, 0)
                            hf.BeginRow()
                            md(407) = hf.BuildCheckBox(StringTable2.GetText(669343), 0, 2513, 360, "", 0, 0)
                            hf.EndRow()
                    End Select
                    hf.Push(160, 115, True)
                    md(443) = hf.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                    ' These two lists pass no text and 0 for every trailing number. Their number
                    ' pairs are 5/278 and 4/285.
                    md(450) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                    md(451) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                    md(92) = hf.BuildHeading(StringTable2.GetText(572602), 0, 0, 0)
                    ' These six lists share 1607 and 2514 and differ only in caption and in the
                    ' third argument (2, 6, 6, 4, 5, 3).
                    md(457) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(579588), 2, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    md(7) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(572645), 6, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    md(19) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(671870), 6, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    md(15) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(671909), 4, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    md(20) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(634443), 5, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    md(456) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(596229), 3, 1607, 2514, 0, 0, 0, "", 0, 0, 0)
                    hf.BeginRow()
                    ' md(88) is the only control in its bracketed row, at the literal x 330.
                    md(88) = hf.BuildCheckBox(StringTable2.GetText(614660), 0, 483, 330, "", 0, 0)
                    hf.EndRow()
                    md(444) = hf.BuildHeading(StringTable2.GetText(614374), 0, 0, 0)
                    ' md(453) and md(454) both pass 1 after their caption. Only md(454) passes 225
                    ' and a choices text.
                    md(453) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                    md(454) = hf.BuildList(_ButtonType.List_1, StringTable2.GetText(614450), 1, 1504, 176, 225, 0, 0, StringTable2.GetText(671956), 0, 0, 0)
                    ' The title is placed from hf's current Position plus its Adjustment, less 3,
                    ' so it follows wherever the list above ended.
                    md(458) = hf.BuildLabelTitle(StringTable2.GetText(614514), hf.Position + hf.Adjustment - 3, 0, 0, 0)
                    ' The combo has no caption and comes after the title placed from Position. It
                    ' passes 300 in the position where the top-grid combos pass comboWidth.
                    md(459) = hf.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(28068), 1505, 177, 300, 0, 0, "", 0, 0, 0)
                    hf.Push(165, 80, True)
                    md(265) = hf.BuildHeading(StringTable2.GetText(671999), 0, 0, 0)
                    ' chartCol1 = 35 + 10 = 45, chartCol2 = 195, chartCol3 = 345, and chartCol4 =
                    ' 345 + 160 = 505. The last step is 10 wider than the others.
                    chartBase = 35
                    chartCol1 = chartBase + 10
                    chartCol2 = chartCol1 + 150
                    chartCol3 = chartCol2 + 150
                    chartCol4 = chartCol3 + 160
                    ' Columns are reset before the chart pairs read chartCol1 to chartCol4.
                    hf.ResetColumns()
                    ' Each chart pair is a checkbox with 184 at one chartCol, followed by a button
                    ' line at the same x. The first two checkboxes are passed 1 and the last two
                    ' 0.
                    md(268) = hf.BuildCheckBox(StringTable2.GetText(471900), 1, 184, chartCol1, "", 0, 0)
                    ' md is passed along with the slot one above the one being assigned (274 for
                    ' 273, 278 for 277, 280 for 279, 282 for 281). None of those slots is assigned
                    ' anywhere else here, so keep them free.
                    md(273) = hf.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 274, md, 0, chartCol1, 0, 1, 1, 0, 0, 0)
                    ' NextLine separates each checkbox-and-button pair from the next.
                    hf.NextLine()
                    md(269) = hf.BuildCheckBox(StringTable2.GetText(612526), 1, 184, chartCol2, "", 0, 0)
                    ' The second pair sits at chartCol2 = 195. Every FormatButtonLine passes the
                    ' same type and the same trailing 0, 1, 1, 0, 0, 0.
                    md(277) = hf.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 278, md, 0, chartCol2, 0, 1, 1, 0, 0, 0)
                    hf.NextLine()
                    ' The third pair sits at chartCol3 = 345.
                    md(270) = hf.BuildCheckBox(StringTable2.GetText(612557), 0, 184, chartCol3, "", 0, 0)
                    md(279) = hf.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 280, md, 0, chartCol3, 0, 1, 1, 0, 0, 0)
                    hf.NextLine()
                    ' The fourth pair at chartCol4 = 505 is not followed by NextLine. The -15
                    ' spacer comes next instead.
                    md(271) = hf.BuildCheckBox(StringTable2.GetText(612491), 0, 184, chartCol4, "", 0, 0)
                    md(281) = hf.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 282, md, 0, chartCol4, 0, 1, 1, 0, 0, 0)
                    ' The -15 spacer and the Position + 11 offset place this last checkbox
                    ' relative to where the chart button rows left hf.
                    md(275) = hf.FormatVertSpacer(-15)
                    ' Position is read after that spacer, so this checkbox sits 11 past wherever
                    ' hf stands at that point. It uses 297 and is passed 1.
                    md(276) = hf.BuildCheckBox(StringTable2.GetText(615009), 1, 297, hf.Position + 11, "", 0, 0)
            End Select
        End Sub

    End Module
End Namespace
