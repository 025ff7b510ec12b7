Imports BRAVATRO

Namespace Charting
''' <summary>
''' Builds the controls for one dialog page, picked by procedure id through a Select Case with one
''' branch for each id from 310 to 319. Each branch sets the title text and lastIndex, then sizes
''' items to lastIndex with ReDim. It then makes a run of calls on the one layout value and stores
''' each builder's return value in a fixed slot of items. Calls on layout happen in source order, so
''' moving a line changes which calls layout has already had when the next builder runs, even if
''' every slot number stays the same. The plot and button-line builders are also handed items, so
''' they receive it after every slot the same branch filled before them.
''' </summary>
Module DialogLayouts

    ''' <summary>
    ''' Fills the page for one procedure id. title, lastIndex, items and layout are all ByRef
    ''' outputs. There is no Case Else, so an id without a Case leaves all four exactly as the
    ''' caller passed them. Because layout is ByRef, changes reach the caller even if LayoutState is
    ''' a structure.
    ''' </summary>
    Public Sub BuildPage( _
        ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, _
        ByRef items As String(), ByRef layout As ButtonFactory.LayoutState _
    )
        ' Rules every Case keeps. lastIndex is the upper bound of items, not its length, so
        ' lastIndex = 10 gives eleven slots, 0 to 10. Every slot written must be at most
        ' lastIndex, or the assignment throws IndexOutOfRangeException. Slot numbers do not follow
        ' build order: case 310 fills items(8) first. Lines can therefore be reordered without
        ' renumbering slots. No case assigns slot 0 directly.
        Select Case procedureId
            ' Cases 310, 314 and 315 build the same page, with these differences. Case 314 passes
            ' 1 instead of 0 to the items(3) list. It also uses heading text 588266, and
            ' Button3DBarChart1_56 with a fourth argument of 2. Case 315 keeps 310's list argument
            ' and button type but takes 314's heading text and the 2.
            Case 310
                ' The title and the items(8) heading read the same text id, 527551. That id also
                ' titles cases 314 and 315 and heads a section in cases 316 to 318.
                title = StringTable2.GetText(527551)
                ' Ten is the highest slot this case writes, the items(10) heading, so the array
                ' has no spare room. Slots 0 and 5 are not assigned by any line of this case.
                lastIndex = 10
                ' ReDim without Preserve drops whatever the caller's array held. Slots this case
                ' never assigns stay Nothing.
                ReDim items(lastIndex)
                ' This Push passes no third argument, the same two-argument form that opens cases
                ' 314, 315 and 318. Cases 311 to 313, 316, 317 and 319 open with a third argument
                ' of True.
                layout.Push(95 + 20, 110)
                items(8) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' This multiline box passes 1226, 3 and 435. Cases 314 and 315 pass the identical
                ' argument list, so an edit here has to be copied to both to keep the three pages
                ' matching.
                items(1) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                ' 600 + 104 is 704, the same value used in cases 314 and 315.
                items(2) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 600 + 104, 200, 0, 0, "", 0, 0, 0)
                ' Only the items(3) list sits between this BeginGroup and its EndGroup. Across the
                ' method every BeginGroup is closed by an EndGroup before any other BeginGroup, so
                ' groups never nest. Keep that pairing when adding controls to a group.
                layout.BeginGroup()
                items(3) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(578233), 0, 73, 705, 0, 390, 0, "", 0, 0, 0)
                layout.EndGroup()
                ' With this heading in slot 9 and the next in slot 10, the three headings of this
                ' case take the top slots 8 to 10, while the controls sit in slots 1 to 6.
                items(9) = layout.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                ' The list with text 544291 and arguments 0, 5 and 278 appears in every case of
                ' this method. Only case 318 changes it, passing optionsLeft where the others pass
                ' 0. Keep the copies matching when editing one.
                items(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(10) = layout.BuildHeading(StringTable2.GetText(578297), 0, 0, 0)
                ' Builders that take the items array are given an index one past the slot their
                ' own result goes into: 7 here, with the result in items(6). This case never
                ' assigns slot 7 directly. Every call in this method that receives items keeps
                ' this one-past pairing.
                items(6) = layout.FormatButtonLine(Enums._ButtonType.Button3DBarChart2_57, 7, items, 0, 0, 0, 1, 1, 0, 0, 0)
            Case 311
                ' Title text 548061 is shared by cases 311, 312, 313, 316 and 317, so the title
                ' alone does not tell these pages apart.
                title = StringTable2.GetText(548061)
                lastIndex = 50
                ReDim items(lastIndex)
                ' noX is read only by the Push on the next line.
                Dim noX As Integer = 135
                layout.Push(noX, 150, True)
                ' The highest slot used here is 48, within lastIndex 50.
                items(1) = layout.BuildPlotCommand(StringTable2.GetText(574974), 0, 1361, 774, StringTable2.GetText(654525), 130, 340)
                ' Slots 6, 8 and 9 lie below this slot 10 heading, and no line of this case
                ' assigns them.
                items(10) = layout.BuildHeading(StringTable2.GetText(654620), 0, 0, 0)
                ' The five boxes built from here take 775 to 779, rising by one per call, while
                ' their slots run 5, 7, 4, 3 and 2. The boxes passing 775 and 776 share caption
                ' 557173, and those passing 778 and 779 share 542842.
                items(5) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(557173), StringTable2.GetText(539774), 775, 200, 0, 0, "", 0, 0, 0)
                items(7) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(557173), StringTable2.GetText(539774), 776, 200, 0, 0, "", 0, 0, 0)
                items(4) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539774), 777, 200, 0, 0, "", 0, 0, 0)
                items(3) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(539593), 778, 3, 420, 0, 0, "", 0, 0)
                items(2) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(539593), 779, 3, 420, 0, 0, "", 0, 0)

                items(17) = layout.BuildHeading(StringTable2.GetText(654643), 0, 0, 0)
                ' The 1360 passed here sits beside the 1361 of the plot command and the 1362 and
                ' 1363 of the two combos below, so these four calls use a run of four consecutive
                ' values.
                items(18) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(654684), 0, 1360, 780, 160, 0, 0, "", 0, 0, 0)
                items(14) = layout.BuildHeading(StringTable2.GetText(654717), 0, 0, 0)
                items(15) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(654828), StringTable2.GetText(20309), 1362, 696, 60, 0, 0, "", 0, 0, 0)
                ' The label in slot 11 is built between the combos of slots 15 and 16, so build
                ' order and slot order disagree here. Its group holds just this label, which
                ' passes 233.
                layout.BeginGroup()
                items(11) = layout.BuildLabel(StringTable2.GetText(29083), 233, 0, 0, 0)
                layout.EndGroup()
                items(16) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(572670), StringTable2.GetText(20303), 1363, 697, 60, 0, 0, "", 0, 0, 0)
                layout.Push(110, 110, True)
                items(38) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' The 530324 check box passes 1649 here. The same caption passes 1301 in cases 312
                ' and 313 and 11 in cases 316 and 317, so its third argument differs per page.
                items(37) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 1649, 0, "", 0, 0)
                items(22) = layout.BuildCheckBox(StringTable2.GetText(654861), 1, 698, 0, "", 0, 0)
                items(36) = layout.BuildHeading(StringTable2.GetText(654972), 0, 0, 0)
                ' Combo 13119 passes 1440 and 734, then 80 and a later 55. In cases 312 and 313
                ' the same caption passes 9, then 1304 or 1311, then 120 followed by zeros.
                items(40) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 1440, 734, 80, 0, 55, "", 0, 0, 0)
                layout.Push(140, 120, True)
                items(45) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(46) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(30) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' The four lists from here share 6, 1607 and 76 and differ only in caption text.
                ' They fill slots 35, 32, 34 and 33, so walking items by slot gives a different
                ' order from the build order.
                items(35) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(655037), 6, 1607, 76, 0, 0, 0, "", 0, 0, 0)
                items(32) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643083), 6, 1607, 76, 0, 0, 0, "", 0, 0, 0)
                items(34) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(655068), 6, 1607, 76, 0, 0, 0, "", 0, 0, 0)
                items(33) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644921), 6, 1607, 76, 0, 0, 0, "", 0, 0, 0)

                ' Unlike the three Push calls above it, this one passes no True. ResetColumn,
                ' called in this method only here and in case 319, comes between it and the
                ' heading.
                layout.Push(115, 110)
                layout.ResetColumn()
                items(44) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                ' The 426899 check box passes 108 and is built straight before a probability plot
                ' in each of cases 311, 312, 313, 316 and 317.
                items(48) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                ' Index 29 is one past items(28). Slot 29 is not assigned in this case.
                items(28) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, items, 0, 0)
            Case 312
                ' Cases 312 and 313 share one layout from the variables heading on. Case 313 adds
                ' a heading, a list and two grouped labels at the top. It also uses different text
                ' and control ids for the two variable boxes, the two combos and the second check
                ' box.
                title = StringTable2.GetText(548061)
                lastIndex = 80
                ReDim items(lastIndex)
                ' Each Case block is its own scope in Visual Basic, so noY and textBarHisto can be
                ' declared again in later cases.
                Dim noY As Integer
                ' Here noY is 85 and is read only by the Push below. In case 313 it is 138 and
                ' also feeds a list.
                noY = 85
                layout.Push(noY, 200, True)
                ' The slots built from here, 13, 16, 17, 33, 45 and 46, match case 313's slots for
                ' the same controls, so the two cases keep one slot map from this heading on.
                items(13) = layout.BuildHeading(StringTable2.GetText(655077), 0, 0, 0)
                ' These boxes pass 763 and 764, where case 313 passes 751 and 752 for its pair.
                ' Both cases pass 0 in the place where case 311's boxes pass 200.
                items(16) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588316), StringTable2.GetText(539774), 763, 0, 0, 0, "", 0, 0, 0)
                items(17) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588339), StringTable2.GetText(539774), 764, 0, 0, 0, "", 0, 0, 0)
                items(33) = layout.BuildHeading(StringTable2.GetText(655124), 0, 0, 0)
                ' The combos here pass 112 with 1306 and 9 with 1304. Case 313 passes 112 with
                ' 1312 and 9 with 1311. Cases 316 and 317 use the same 1312 and 1311 pair, with 1
                ' + 1443 in place of 112.
                items(45) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(655249), StringTable2.GetText(20303), 112, 1306, 120, 0, 0, "", 0, 0, 0)
                items(46) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 1304, 120, 0, 0, "", 0, 0, 0)
                layout.Push(110, 110, True)
                items(20) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' BuildSubHeading is called only in cases 312 and 313, twice each, filling slots
                ' 34 and 42 in both.
                items(34) = layout.BuildSubHeading(StringTable2.GetText(651460), 0, 0, 0, 0)
                ' Both check boxes pass 1301 as their third argument, with different caption text.
                items(21) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 1301, 0, "", 0, 0)
                items(22) = layout.BuildCheckBox(StringTable2.GetText(655264), 1, 1301, 0, "", 0, 0)
                ' A 5746 combo passing 1602 appears here and in cases 313 and 316 to 318, each
                ' time followed by a grouped 29083 label. That label passes 388 here and in case
                ' 313, 215 in cases 316 and 317, and 265 in case 318.
                items(53) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(651227), StringTable2.GetText(5746), 1602, 771, 90, 0, 252, "", 0, 0, 0)
                layout.BeginGroup()
                items(54) = layout.BuildLabel(StringTable2.GetText(29083), 388, 0, 0, 0)
                layout.EndGroup()
                items(42) = layout.BuildSubHeading(StringTable2.GetText(651698), 0, 0, 0, 0)

                ' The highest slot in this case is 64, within lastIndex 80.
                items(40) = layout.BuildCheckBox(StringTable2.GetText(651747), 1, 1308, 0, StringTable2.GetText(651804), 0, 0)
                ' This combo passes 9 and 1309, then 90, 70 and 127. The check box above passes
                ' 1308. Case 313 uses the same pair unchanged.
                items(41) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(543748), StringTable2.GetText(540441), 9, 1309, 90, 70, 127, "", 0, 0, 0)
                layout.Push(115, 110, True)
                items(5) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' The four lists from here pass third arguments 0, 0, 6 and 5. Cases 316 and 317
                ' build the same four captions with 0, 0, 7 and 6.
                items(7) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(8) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(9) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549959), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(10) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 5, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                layout.Push(110, 110)
                items(11) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                ' SetLeft(35) comes after NextLine and before the first check box, and case 313
                ' repeats it. Cases 316 and 317 build their matching check box without a SetLeft.
                layout.SetLeft(35)
                items(63) = layout.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                ' Index 25 pairs with items(24) and index 29 with items(28). Neither 25 nor 29 is
                ' assigned directly in this case.
                items(24) = layout.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, items, 0)
                ' The second column starts at 200 here and in case 313. Cases 316 and 317 use 230
                ' and add a third column at 440, and case 318 starts its second plot column at
                ' 328.
                layout.NewColumn()
                layout.SetLeft(200)
                items(64) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                items(28) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, items, 0, 0)
            Case 313
                title = StringTable2.GetText(548061)
                lastIndex = 80
                ReDim items(lastIndex)
                Dim noY As Integer
                ' 95 + 43 is 138. noY feeds both this Push and the list on the items(2) line, so
                ' changing it moves both.
                noY = 95 + 43
                ' This width is passed to both labels. Case 316 uses 290 for the same pair.
                Dim textBarHisto As Integer = 280
                layout.Push(noY, 200, True)
                items(1) = layout.BuildHeading(StringTable2.GetText(655329), 0, 0, 0)
                ' noY is passed here as well as to the Push above, so both depend on the same 138.
                items(2) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(655368), 0, 1441, 1310, 90, 0, noY, StringTable2.GetText(655405), 0, 0, 0)
                layout.BeginGroup()
                items(18) = layout.BuildLabel(StringTable2.GetText(655424), textBarHisto, 0, 0, 0)
                items(19) = layout.BuildLabel(StringTable2.GetText(655509), textBarHisto, 0, 0, 0)
                layout.EndGroup()
                items(13) = layout.BuildHeading(StringTable2.GetText(655077), 0, 0, 0)
                items(16) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655594), StringTable2.GetText(539774), 751, 0, 0, 0, "", 0, 0, 0)
                items(17) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655633), StringTable2.GetText(539774), 752, 0, 0, 0, "", 0, 0, 0)
                items(33) = layout.BuildHeading(StringTable2.GetText(655668), 0, 0, 0)
                ' This combo passes second caption 28068 and 1312, against 20303 and 1306 in case
                ' 312. The next combo's 1311 likewise replaces 1304.
                items(45) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(655249), StringTable2.GetText(28068), 112, 1312, 120, 0, 0, "", 0, 0, 0)
                items(46) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 1311, 120, 0, 0, "", 0, 0, 0)
                layout.Push(110, 110, True)
                items(20) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                items(34) = layout.BuildSubHeading(StringTable2.GetText(651460), 0, 0, 0, 0)
                items(21) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 1301, 0, "", 0, 0)
                ' Caption 655715 replaces case 312's 655264, and both check boxes still pass 1301.
                items(22) = layout.BuildCheckBox(StringTable2.GetText(655715), 1, 1301, 0, "", 0, 0)
                items(53) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(651227), StringTable2.GetText(5746), 1602, 771, 90, 0, 252, "", 0, 0, 0)
                layout.BeginGroup()
                items(54) = layout.BuildLabel(StringTable2.GetText(29083), 388, 0, 0, 0)
                layout.EndGroup()
                items(42) = layout.BuildSubHeading(StringTable2.GetText(651698), 0, 0, 0, 0)
                items(40) = layout.BuildCheckBox(StringTable2.GetText(651747), 1, 1308, 0, StringTable2.GetText(651804), 0, 0)
                items(41) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(543748), StringTable2.GetText(540441), 9, 1309, 90, 70, 127, "", 0, 0, 0)
                layout.Push(115, 110, True)
                items(5) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                items(7) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(8) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(9) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549959), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(10) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 5, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                layout.Push(110, 110)
                items(11) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                layout.SetLeft(35)
                items(63) = layout.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                ' The same pairing as case 312 applies: 25 with items(24) and 29 with items(28).
                items(24) = layout.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, items, 0)
                layout.NewColumn()
                layout.SetLeft(200)
                items(64) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                items(28) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, items, 0, 0)
            Case 314
                title = StringTable2.GetText(527551)
                lastIndex = 10
                ReDim items(lastIndex)
                ' 95 + 20 is 115, matching case 310.
                layout.Push(95 + 20, 110)
                items(8) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                items(2) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 600 + 104, 200, 0, 0, "", 0, 0, 0)
                layout.BeginGroup()
                items(3) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(578233), 1, 73, 705, 0, 390, 0, "", 0, 0, 0)
                layout.EndGroup()
                items(9) = layout.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                items(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(10) = layout.BuildHeading(StringTable2.GetText(588266), 0, 0, 0)
                items(6) = layout.FormatButtonLine(Enums._ButtonType.Button3DBarChart1_56, 7, items, 2, 0, 0, 1, 1, 0, 0, 0)
            Case 315
                title = StringTable2.GetText(527551)
                lastIndex = 10
                ReDim items(lastIndex)
                layout.Push(95 + 20, 110)
                items(8) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                items(2) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 600 + 104, 200, 0, 0, "", 0, 0, 0)
                layout.BeginGroup()
                items(3) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(578233), 0, 73, 705, 0, 390, 0, "", 0, 0, 0)
                layout.EndGroup()
                items(9) = layout.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                items(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(10) = layout.BuildHeading(StringTable2.GetText(588266), 0, 0, 0)
                items(6) = layout.FormatButtonLine(Enums._ButtonType.Button3DBarChart2_57, 7, items, 2, 0, 0, 1, 1, 0, 0, 0)
            Case 316
                ' Case 317 differs from 316 in three ways. It has no heading, list and label block
                ' filling slots 1, 2, 18 and 19. It uses heading text 656213 in place of 655668
                ' for slot 134. It uses different text for the check boxes in slots 129, 130 and
                ' 75.
                title = StringTable2.GetText(548061)
                ' The highest slot here is 1 + 153 = 154, within 156. Many indices are written as
                ' 1 + n. items(1 + 122) is slot 123, a different slot from items(122) on the plot
                ' command line. Read the sum, not the literal, before reusing a slot.
                lastIndex = 156
                ReDim items(lastIndex)
                ' 95 + 20 + 20 is 135, the same value case 311 holds in noX.
                layout.Push(95 + 20 + 20, 220, True)
                ' 1 + 1442 is 1443. The combo at items(1 + 68) takes 1 + 1443, which is 1444.
                items(122) = layout.BuildPlotCommand(StringTable2.GetText(574974), 1, 1 + 1442, 1897, StringTable2.GetText(655788), 130, 350)
                ' 1 + 78 is slot 79, not the check box slot 78 further down.
                items(1 + 78) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' 1 + 62 is slot 63 and 1 + 125 is slot 126. 1894 + 1 is 1895 and 1895 + 1 is
                ' 1896, so these two boxes take consecutive values. The next two pass 1901 and
                ' 1902, written out directly.
                items(1 + 62) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(557173), StringTable2.GetText(539774), 1894 + 1, 0, 0, 0, "", 0, 0, 0)
                items(1 + 125) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539774), 1895 + 1, 0, 0, 0, "", 0, 0, 0)
                items(1 + 122) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655594), StringTable2.GetText(539774), 1901, 0, 0, 0, "", 0, 0, 0)
                items(124) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655633), StringTable2.GetText(539774), 1902, 0, 0, 0, "", 0, 0, 0)
                ' 1 + 0 and 1 + 1 are slots 1 and 2, the start of the block case 317 leaves out.
                ' The list passes 0 in the place where case 313's matching list passes noY, 138.
                items(1 + 0) = layout.BuildHeading(StringTable2.GetText(655329), 0, 0, 0)
                items(1 + 1) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(655368), 0, 1441, 1310, 90, 0, 0, StringTable2.GetText(655405), 0, 0, 0)
                layout.BeginGroup()
                ' The same label pair as case 313, with a width of 290 instead of 280.
                Dim textBarHisto As Integer = 290
                items(1 + 17) = layout.BuildLabel(StringTable2.GetText(655424), textBarHisto, 0, 0, 0)
                items(1 + 18) = layout.BuildLabel(StringTable2.GetText(655509), textBarHisto, 0, 0, 0)
                layout.EndGroup()
                items(1 + 133) = layout.BuildHeading(StringTable2.GetText(655668), 0, 0, 0)
                ' This combo is slot 69 and the next is slot 70. 1 + 1443 is 1444.
                items(1 + 68) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(655249), StringTable2.GetText(28068), 1 + 1443, 1312, 120, 0, 0, "", 0, 0, 0)
                items(1 + 69) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 1311, 120, 0, 0, "", 0, 0, 0)
                layout.Push(115, 110, True)
                items(1 + 81) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' 1 + 141 is slot 142, and its grouped label at 1 + 142 is slot 143. The combo
                ' passes 1602 and 50 with 118, against 1602 and 771 with 252 in cases 312 and 313.
                items(1 + 141) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 50, 90, 0, 118, "", 0, 0, 0)
                layout.BeginGroup()
                items(1 + 142) = layout.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)
                layout.EndGroup()
                ' 1 + 126 is slot 127, next to the 1 + 125 box in slot 126. The check boxes in
                ' slots 127, 129, 130 and 75 pass 11, 19, 21 and 24, and the one in slot 131
                ' passes 26.
                items(1 + 126) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 11, 0, "", 0, 0)
                ' items(129) and items(1 + 129) are adjacent slots 129 and 130, not the same one.
                items(129) = layout.BuildCheckBox(StringTable2.GetText(655827), 1, 19, 0, "", 0, 0)
                items(1 + 129) = layout.BuildCheckBox(StringTable2.GetText(655942), 1, 21, 0, "", 0, 0)
                items(1 + 74) = layout.BuildCheckBox(StringTable2.GetText(656061), 1, 24, 0, StringTable2.GetText(539815), 0, 0)
                ' 1 + 2 is slot 3, right after slots 1 and 2 of the block above, though it is
                ' built among the check boxes. It passes 1445 and 1313, then 390, 60 and 162.
                items(1 + 2) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656158), 1, 1445, 1313, 390, 60, 162, "", 0, 0, 0)
                items(1 + 134) = layout.BuildHeading(StringTable2.GetText(549691), 0, 0, 0)
                items(1 + 130) = layout.BuildCheckBox(StringTable2.GetText(549714), 1, 26, 0, StringTable2.GetText(549755), 0, 0)
                layout.BeginGroup()
                ' This combo is 1 + 148, slot 149, and is the only control in its group. The
                ' heading at 1 + 149 is slot 150, and the four lists after it take slots 151 to
                ' 154 in build order.
                items(1 + 148) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(540441), 9, 54, 90, 240, 130, "", 0, 0, 0)

                layout.EndGroup()
                ' 110 + 5 is 115, the same value the Push before this case's previous section
                ' passes.
                layout.Push(110 + 5, 110, True)
                ' 1 + 83 is slot 84, and the two lists take 1 + 71 and 1 + 72, slots 72 and 73.
                ' Case 319 builds the same two lists in the opposite order, 541443 first.
                items(1 + 83) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(1 + 71) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(1 + 72) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                items(1 + 149) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                items(1 + 150) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 151) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 152) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549959), 7, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 153) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                layout.Push(115, 110)
                ' 1 + 82 is slot 83, one below the slot 84 heading built earlier in this case.
                items(1 + 82) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                items(1 + 75) = layout.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                ' Slots 25, 29 and 36 are left free for the histogram, probability plot and box
                ' plot builders. Their check boxes sit at 76, 77 and 78, not next to them.
                items(24) = layout.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, items, 0)
                layout.NewColumn()
                ' The second and third columns start at 230 and 440, which are 210 apart. Each is
                ' set right after NewColumn and before its check box.
                layout.SetLeft(230)
                items(77) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                ' This uses the ManyGroups subtype, where cases 311 to 313 use FromProcedure.
                items(28) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.ManyGroups, 29, items, 0, 0)
                layout.NewColumn()
                layout.SetLeft(440)
                items(78) = layout.BuildCheckBox(StringTable2.GetText(38951), 1, 108, 0, "", 0, 0)
                ' Index 36 pairs with items(35). Slot 36 is not assigned in this case.
                items(35) = layout.FormatButtonLine(Enums._ButtonType.ButtonBoxPlot1_61, 36, items, 0, 0, 0, 1, 1, 0, 0, 0)
            Case 317
                title = StringTable2.GetText(548061)
                ' lastIndex stays 156 though this case writes fewer slots than case 316. Its
                ' highest slot is still 1 + 153, which is 154.
                lastIndex = 156
                ReDim items(lastIndex)
                layout.Push(95 + 20 + 20, 220, True)
                ' The same plot command setup as case 316: 1 + 1442 is 1443.
                items(122) = layout.BuildPlotCommand(StringTable2.GetText(574974), 1, 1 + 1442, 1897, StringTable2.GetText(655788), 130, 350)
                items(1 + 78) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1 + 62) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(557173), StringTable2.GetText(539774), 1894 + 1, 0, 0, 0, "", 0, 0, 0)
                items(1 + 125) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539774), 1895 + 1, 0, 0, 0, "", 0, 0, 0)
                items(1 + 122) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655594), StringTable2.GetText(539774), 1901, 0, 0, 0, "", 0, 0, 0)
                items(124) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(655633), StringTable2.GetText(539774), 1902, 0, 0, 0, "", 0, 0, 0)
                items(1 + 133) = layout.BuildHeading(StringTable2.GetText(656213), 0, 0, 0)
                items(1 + 68) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(655249), StringTable2.GetText(28068), 1 + 1443, 1312, 120, 0, 0, "", 0, 0, 0)
                items(1 + 69) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 1311, 120, 0, 0, "", 0, 0, 0)
                layout.Push(115, 110, True)
                items(1 + 81) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                items(1 + 141) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 50, 90, 0, 118, "", 0, 0, 0)
                layout.BeginGroup()
                items(1 + 142) = layout.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)
                layout.EndGroup()
                items(1 + 126) = layout.BuildCheckBox(StringTable2.GetText(530324), 1, 11, 0, "", 0, 0)
                items(129) = layout.BuildCheckBox(StringTable2.GetText(656252), 1, 19, 0, "", 0, 0)
                items(1 + 129) = layout.BuildCheckBox(StringTable2.GetText(656359), 1, 21, 0, "", 0, 0)
                items(1 + 74) = layout.BuildCheckBox(StringTable2.GetText(656470), 1, 24, 0, StringTable2.GetText(539815), 0, 0)
                ' 1 + 2 is slot 3. This case fills it even though slots 1 and 2 are never assigned
                ' here, so a filled slot 3 does not mean slots 1 and 2 are filled.
                items(1 + 2) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656158), 1, 1445, 1313, 390, 60, 162, "", 0, 0, 0)
                items(1 + 134) = layout.BuildHeading(StringTable2.GetText(549691), 0, 0, 0)
                items(1 + 130) = layout.BuildCheckBox(StringTable2.GetText(549714), 1, 26, 0, StringTable2.GetText(549755), 0, 0)
                layout.BeginGroup()
                items(1 + 148) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(540441), 9, 54, 90, 240, 130, "", 0, 0, 0)

                layout.EndGroup()
                layout.Push(110 + 5, 110, True)
                items(1 + 83) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(1 + 71) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(1 + 72) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                items(1 + 149) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                items(1 + 150) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 151) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 152) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549959), 7, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                items(1 + 153) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                layout.Push(115, 110)
                items(1 + 82) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                ' 1 + 75 is slot 76, the same check box slot as in case 316.
                items(1 + 75) = layout.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                items(24) = layout.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, items, 0)
                layout.NewColumn()
                layout.SetLeft(230)
                items(77) = layout.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                ' The same pairing as case 316: 25/24, 29/28 and 36/35.
                items(28) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.ManyGroups, 29, items, 0, 0)
                layout.NewColumn()
                layout.SetLeft(440)
                items(78) = layout.BuildCheckBox(StringTable2.GetText(38951), 1, 108, 0, "", 0, 0)
                items(35) = layout.FormatButtonLine(Enums._ButtonType.ButtonBoxPlot1_61, 36, items, 0, 0, 0, 1, 1, 0, 0, 0)
            Case 318
                title = StringTable2.GetText(550081)
                ' The highest slot is 1 + 165 = 166, exactly lastIndex. Lowering lastIndex below
                ' 166 makes the items(1 + 165) label line throw.
                lastIndex = 166
                ReDim items(lastIndex)
                ' Of the five Push calls in this case, only the third passes True. Their first
                ' arguments are 120, 105, 110, 110 and 205, in that order.
                layout.Push(120, 200)
                ' 1 + 142 is slot 143. The upper headings of this case take slots 143, 144, 146,
                ' 147, 148, 149 and 159, so slot 145 is never written. The 544322 heading goes
                ' low, to slot 10.
                items(1 + 142) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' Label titles fill slots 158 and 166. The second is wrapped in its own group.
                items(1 + 157) = layout.BuildLabelTitle(StringTable2.GetText(526893), 153, 0, 0, 0)
                layout.BeginGroup()
                items(1 + 165) = layout.BuildLabelTitle(StringTable2.GetText(550160), 400, 0, 0, 0)
                layout.EndGroup()
                ' 538 - 1 is 537, while the list below passes 538.
                items(1) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(552835), StringTable2.GetText(539774), 538 - 1, 0, 0, 0, "", 0, 0, 0)
                layout.BeginGroup()
                ' The caption is an empty string, a carriage return (vbCr) and another empty
                ' string joined together.
                items(2) = layout.BuildList(Enums._ButtonType.List_1, "" & vbCr & "", 5, 143, 538, 110, 283, 0, "", 0, 0, 0)
                layout.EndGroup()
                ' The 1314 here starts a run: the slot 40 check box passes 1315, and the combos in
                ' slots 41, 45 and 4 pass 1316, 1317 and 1318, in build order.
                items(3) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(656559), StringTable2.GetText(539774), 1314, 0, 0, 0, "", 0, 0, 0)
                items(1 + 143) = layout.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)
                items(1 + 39) = layout.BuildCheckBox(StringTable2.GetText(656578), 1, 1315, 0, "", 0, 0)
                ' 1446 + 1 is 1447 and 450 + 0 is 450. The checkbox above is slot 40 and this
                ' combo is slot 41.
                items(1 + 40) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(656607), StringTable2.GetText(656632), 1446 + 1, 1316, 450 + 0, 0, 0, "", 0, 0, 0)
                layout.Push(105, 120)
                items(146) = layout.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)
                ' 1 + 45 is slot 46, distinct from items(146) on the heading above. 130 + 1 is 131
                ' and 527 + 1 is 528.
                items(1 + 45) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 130 + 1, 527 + 1, 0, 0, 0, "", 0, 0, 0)
                ' 1 + 48 is slot 49, and two lines down items(48) is a separate slot. The three
                ' text boxes take 531, 529 and 530 in that order.
                items(1 + 48) = layout.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 530 + 1, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(1 + 46) = layout.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 528 + 1, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(48) = layout.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                ' The combos in slots 50 and 51 pass 129 and 140, with 532 and 542. 532 follows
                ' the 528 to 531 used by the combo and text boxes above.
                items(50) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                items(51) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)
                layout.Push(110, 110, True)
                items(147) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                layout.NextLine()
                ' 1 + 55, 1 + 54 and 1 + 52 are slots 56, 55 and 53. Every check box from here to
                ' the end of the case passes 226, while the one in slot 40 passes 1315.
                items(1 + 55) = layout.BuildCheckBox(StringTable2.GetText(529888), 1, 226, 0, "", 0, 0)
                items(1 + 54) = layout.BuildCheckBox(StringTable2.GetText(566644), 1, 226, 0, "", 0, 0)
                items(1 + 52) = layout.BuildCheckBox(StringTable2.GetText(656647), 1, 226, 0, "", 0, 0)
                layout.NewColumn()
                ' optionsLeft stays 0 until it is set to 120, just before its first use. groupTop
                ' (330) is shared by the three check boxes below and by the six lists after the
                ' next NewColumn, so one change moves both groups.
                Dim optionsLeft As Integer
                Dim groupTop As Integer = 330
                ' These three pass 0 as second argument and groupTop as fourth, where the other
                ' check boxes in this case pass 1 and 0. They fill slots 61, 57 and 58, in that
                ' order.
                items(61) = layout.BuildCheckBox(StringTable2.GetText(656682), 0, 226, groupTop, "", 0, 0)
                items(57) = layout.BuildCheckBox(StringTable2.GetText(656735), 0, 226, groupTop, "", 0, 0)
                items(58) = layout.BuildCheckBox(StringTable2.GetText(529725), 0, 226, groupTop, "", 0, 0)
                ' The slot 44 check box is followed by the slot 45 combo. The combo passes 1448
                ' and 1317, then 450, 55 and 95. Its 450 matches the 450 + 0 of the slot 41 combo.
                items(44) = layout.BuildCheckBox(StringTable2.GetText(656780), 1, 226, 0, StringTable2.GetText(656849), 0, 0)
                items(45) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(656860), StringTable2.GetText(656885), 1448, 1317, 450, 55, 95, "", 0, 0, 0)
                items(149) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                optionsLeft = 120
                items(4) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 1318, 0, 0, optionsLeft, "", 0, 0, 0)
                layout.BeginGroup()
                ' This grouped label passes 265 and follows the 1602 combo in slot 4.
                items(5) = layout.BuildLabel(StringTable2.GetText(29083), 265, 0, 0, 0)
                layout.EndGroup()
                ' This list is slot 52. The check box written as 1 + 52 is slot 53, a separate
                ' slot.
                items(52) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, optionsLeft, "", 0, 0, 0)
                items(10) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                layout.NextLine()
                ' Six lists fill slots 11 to 16 in order, with third arguments 0, 0, 7, 7, 4 and
                ' 6. Each passes 120 and optionsLeft, which is also 120.
                items(11) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(36973), 0, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                items(12) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(588704), 0, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                items(13) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(588674), 7, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                items(14) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656904), 7, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                items(15) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656925), 4, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                items(16) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(121182), 6, 1607, 76, 120, 0, optionsLeft, "", 0, 0, 0)
                layout.NewColumn()
                ' These lists pass groupTop, where the lists before NewColumn pass 0.
                items(17) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(606359), 6, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                items(18) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(13119), 2, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                items(19) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656956), 3, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                ' Slot 22 is built before slots 20 and 21, so slots 17 to 22 are not filled in
                ' rising order.
                items(22) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(656981), 6, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                items(20) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(657002), 6, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                items(21) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(557511), 6, 1607, 76, 120, groupTop, optionsLeft, "", 0, 0, 0)
                layout.Push(110, 110)
                items(148) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.NextLine()
                ' In the first column, check boxes 59, 87 and 89 each come just before the plots
                ' in slots 124, 128 and 94.
                items(59) = layout.BuildCheckBox(StringTable2.GetText(553093), 1, 226, 0, "", 0, 0)
                ' The plot builders in this section are paired 125/124, 129/128 and 95/94, and in
                ' the second column 69/68, 73/72 and 77/76. This case never assigns any of the
                ' passed indices directly.
                items(124) = layout.BuildScatterPlot(Enums._PlotSubType.OneGroup, 125, items, 0, 0, 0)
                items(87) = layout.BuildCheckBox(StringTable2.GetText(550611), 1, 226, 0, "", 0, 0)
                ' The ResidvsX calls pass 0, 0, 1 and 1 after items, one argument more than the
                ' OneGroup calls, which pass 0, 0 and 0.
                items(128) = layout.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 129, items, 0, 0, 1, 1)
                items(89) = layout.BuildCheckBox(StringTable2.GetText(550666), 1, 226, 0, "", 0, 0)
                items(94) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 95, items, 0, 0)
                layout.NewColumn()
                ' The second plot column starts at 328. Its three plots follow the first column's
                ' OneGroup, ResidvsX and FromProcedure order, with check boxes 60, 88 and 90
                ' against 59, 87 and 89.
                layout.SetLeft(328)
                items(60) = layout.BuildCheckBox(StringTable2.GetText(553148), 1, 226, 0, "", 0, 0)
                ' 129 - 60 is 69, one past items(68), which keeps the pairing rule.
                items(68) = layout.BuildScatterPlot(Enums._PlotSubType.OneGroup, 129 - 60, items, 0, 0, 0)
                items(88) = layout.BuildCheckBox(StringTable2.GetText(550727), 1, 226, 0, "", 0, 0)
                items(72) = layout.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 73, items, 0, 0, 1, 1)
                items(90) = layout.BuildCheckBox(StringTable2.GetText(550792), 1, 226, 0, "", 0, 0)
                items(76) = layout.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 77, items, 0, 0)
                ' 205 is the largest first argument passed to Push in this method. This last
                ' section holds only the heading in slot 159 and the four output boxes.
                layout.Push(205, 200)
                items(1 + 158) = layout.BuildHeading(StringTable2.GetText(546415), 0, 0, 0)
                ' The four output boxes fill slots 83, 85, 86 and 84, in that build order. All
                ' four take 227.
                items(1 + 82) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(1 + 84) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(1 + 85) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(1 + 83) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
            Case 319
                ' The highest slot is 34, within lastIndex 35. items(1 + 0) is slot 1 and items(14
                ' + 6) is slot 20.
                title = StringTable2.GetText(657033)
                lastIndex = 35
                ReDim items(lastIndex)
                ' 60 + 120 is 180.
                layout.Push(60 + 120, 200, True)
                ' 1 + 29 is slot 30.
                items(1 + 29) = layout.BuildHeading(StringTable2.GetText(173078), 0, 0, 0)
                ' 1657 + 1 is 1658 and 380 + 10 is 390.
                items(1 + 0) = layout.BuildMultiLineTextBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(574025), StringTable2.GetText(539593), 1657 + 1, 2, 380 + 10, 0, 0, "", 0, 0)
                items(9) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553884), StringTable2.GetText(539869), 140, 0, 0, 0, "", 0, 0, 0)
                items(32) = layout.BuildHeading(StringTable2.GetText(572262), 0, 0, 0)
                ' 138 + 1 is 139, and all five boxes take 139. Only the first passes caption text;
                ' the other four pass "".
                items(4) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(657082), StringTable2.GetText(539869), 138 + 1, 0, 0, 0, "", 0, 0, 0)
                items(5) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 138 + 1, 0, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 138 + 1, 0, 0, 0, "", 0, 0, 0)
                items(7) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 138 + 1, 0, 0, 0, "", 0, 0, 0)
                items(8) = layout.BuildVariableTextBox(Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539869), 138 + 1, 0, 0, 0, "", 0, 0, 0)
                items(14 + 6) = layout.BuildHeading(StringTable2.GetText(657115), 0, 0, 0)
                layout.NextLine()
                layout.ResetColumn()
                ' 120 + 25 is 145.
                layout.SetMargins(0, 120 + 25, 120)
                ' The four controls from here pass 1659 to 1662 as fifth argument, in build order,
                ' while their slots run 24, 21, 23 and 25.
                items(24) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(657158), StringTable2.GetText(578546), 1454, 1659, 0, 0, 0, "", 0, 0, 0)
                items(21) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(657193), StringTable2.GetText(28059), 1426, 1660, 0, 0, 0, "", 0, 0, 0)
                items(23) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(657236), 0, 1453, 1661, 0, 0, 0, "", 0, 0, 0)
                items(25) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(657273), StringTable2.GetText(5654), 1455, 1662, 0, 0, 0, "", 0, 0, 0)
                ' CloseSection and SetMargins are each called once in this method, both in this
                ' case.
                layout.CloseSection()
                layout.NewColumn()
                ' 60 + 300 is 360 and 60 + 50 is 110. Both are set after NewColumn and before the
                ' lists below.
                layout.SetLeft(60 + 300)
                layout.SetTop(60 + 50)
                ' The two lists and two combos from here pass 1663, 1664, 1665 and 1670. The check
                ' boxes below pass 1666 to 1669, so 1670 is built ahead of the four values below
                ' it.
                items(22) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(657314), 0, 1456, 1663, 0, 0, 0, "", 0, 0, 0)
                items(26) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(134883), 1, 1457, 1664, 0, 0, 0, "", 0, 0, 0)
                items(27) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(657341), StringTable2.GetText(272517), 1458, 1665, 0, 0, 0, "", 0, 0, 0)
                items(11) = layout.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(657364), StringTable2.GetText(175841), 1459, 1670, 0, 0, 0, "", 0, 0, 0)
                layout.SaveOrigin()
                layout.RestoreOrigin()
                ' Of these four check boxes, only slot 3 passes 0 as its second argument. Slots 2,
                ' 12 and 15 pass 1.
                items(2) = layout.BuildCheckBox(StringTable2.GetText(657395), 1, 1666, 0, "", 0, 0)
                items(3) = layout.BuildCheckBox(StringTable2.GetText(657418), 0, 1667, 0, "", 0, 0)
                items(12) = layout.BuildCheckBox(StringTable2.GetText(657453), 1, 1668, 0, "", 0, 0)
                items(15) = layout.BuildCheckBox(StringTable2.GetText(657480), 1, 1669, 0, "", 0, 0)
                ' 60 + 50 + 25 is 135, the same value cases 316 and 317 write as 95 + 20 + 20.
                layout.Push(60 + 50 + 25, 120)
                items(34) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                ' Slots 14 and 13 take the same two lists as case 316's slots 73 and 72, built
                ' here in reverse order.
                items(14) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                items(13) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(17) = layout.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' Like case 311's four 1607 lists, this one passes 0 after 76, where cases 312 to
                ' 318 pass 120.
                items(18) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(657529), 0, 1607, 76, 0, 0, 0, "", 0, 0, 0)
        End Select

    End Sub


End Module
End Namespace
