' Builds the layout for one of ten screens and hands it back through ByRef parameters. BuildScreen
' picks a branch by CurSub, sets Title and NumButtons, resizes DS and fills chosen slots with the
' strings returned by builder methods on the layout state J; every visible text is fetched from
' StringTable2 by number. Between builder calls, J also receives grouping calls (Push,
' BeginRow/EndRow, the column and panel calls), so the sequence of statements is what J sees. The
' DS index is never passed to a builder and only decides where each result is stored. Several
' branches repeat the same blocks with small differences, so an edit to one branch does not carry
' over to the others.
Imports BRAVATRO.Enums

Namespace Charting
    ''' <summary>
    ''' As a VB Module, its single member BuildScreen is shared and can be called without an
    ''' instance.
    ''' </summary>
    Module ScreenLayouts
        ''' <summary>
        ''' CurSub picks the branch and is only read. The other four parameters carry results back.
        ''' DS must stay ByRef because each branch ReDims it, which creates a new array; with ByVal
        ''' the caller would keep its old array. After a matching branch, DS has slots 0 through
        ''' NumButtons. Slot 0 and every index a branch does not assign hold Nothing. J keeps
        ''' whatever state the branch's Push, row, column and panel calls leave in it, so the caller
        ''' sees J changed as well as DS.
        ''' </summary>
        Public Sub BuildScreen(ByRef CurSub As Integer, ByRef Title As String, ByRef NumButtons As Integer, ByRef DS() As String, ByRef J As ButtonFactory.LayoutState)
            ' Scratch string shared by the branches that build repeated choice text. Each use sets
            ' it to "" before its loop, so text from one group never leaks into the next group's
            ' list.
            Dim s As String
            ' There is no Case Else. A CurSub outside 1 to 10 assigns nothing, so Title,
            ' NumButtons, DS and J come back exactly as the caller passed them.
            Select Case CurSub
                Case 1
                    ' Cases 1, 2 and 4 fetch the same title entry, so the three layouts share one
                    ' window title.
                    Title = StringTable2.GetText(539466)
                    ' NumButtons is the upper bound for ReDim, so any index written below must be
                    ' no more than 173; the highest slot this branch writes is 170. Adding a
                    ' control with a larger slot means raising this number first, otherwise the
                    ' assignment throws IndexOutOfRangeException.
                    NumButtons = 173
                    ' ReDim without Preserve discards anything the caller passed in DS and creates
                    ' 174 entries (0 to 173), all Nothing until assigned below.
                    ReDim DS(NumButtons)
                    With J
                        ' This is the first call on J in this branch. Case 2 makes the same call,
                        ' while case 4 passes the same two numbers without the third argument.
                        .Push(28, 200, True)
                        ' These locals are declared inside the With block, so their scope ends at
                        ' End With. That is why case 2 can declare the same names again without a
                        ' conflict.
                        Dim TStart, lStart, AStart, ALen, YLoc1, YLoc2 As Integer
                        lStart = 60
                        AStart = 300
                        ALen = 410
                        ' Worked numbers: YLoc1 = 300 - 2 = 298 and YLoc2 = 410 - 2 = 408. YLoc1
                        ' places the middle column label, and YLoc2 places the right label and is
                        ' passed to every combo in the grid below. Changing AStart or ALen
                        ' therefore moves those labels and combos together with the lists that use
                        ' them.
                        YLoc1 = AStart - 2
                        YLoc2 = ALen - 2
                        TStart = 100
                        Dim LSTOff As Integer = 217
                        ' Worked number: boxWidth = 217 - 17 = 200. It is passed to all thirty
                        ' combos below, and LSTOff itself positions the second list in each row.
                        Dim boxWidth As Integer = LSTOff - 17
                        Dim i As Integer
                        ' Slots are not filled in call order: the heading goes into DS(142) before
                        ' DS(1) is built. Renumbering a slot changes only where the string is
                        ' stored, not the order in which J sees the call.
                        DS(142) = .BuildHeading(StringTable2.GetText(539513), 0, 0, 0)
                        ' The same text-box kind appears in case 2 with 1148 and 420, but with 0
                        ' instead of 3 in the fifth argument. Case 4 uses 1149 with the same 3 and
                        ' 420.
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 1148, 3, 420, 0, 145, "", 0, 0)
                        DS(143) = .BuildHeading(StringTable2.GetText(539656), 0, 0, 0)
                        ' This label is built outside the row. The two labels after it are
                        ' bracketed by BeginRow/EndRow and take explicit positions YLoc1 (298) and
                        ' YLoc2 (408), while this one takes lStart (60).
                        DS(168) = .BuildLabelTitle(StringTable2.GetText(539697), lStart, 0, 0, 0)
                        ' Each BeginRow here is matched by an EndRow a few statements later, and
                        ' no builder call sits between a group's rows other than the ones meant to
                        ' share the row.
                        .BeginRow()
                        DS(169) = .BuildLabelTitle(StringTable2.GetText(64490), YLoc1, 0, 0, 0)
                        DS(170) = .BuildLabelTitle(StringTable2.GetText(539730), YLoc2, 0, 0, 0)
                        .EndRow()
                        ' Cleared so the loop below starts from nothing. Without the reset, the
                        ' nine copies appended for the previous group would be prefixed to this
                        ' group's text.
                        s = ""
                        ' Appends nine copies of one table entry. The result is passed through
                        ' FormatRange into the second list of the row below. Each of the ten
                        ' groups uses its own entry, so the ten second lists can carry different
                        ' choice text.
                        For i = 1 To 9
                            s &= StringTable2.GetText(539755)
                        Next
                        ' This is the first of ten identical groups (k = 0 to 9). Each group has a
                        ' variable box in DS(2+3k), two lists in DS(3+3k) and DS(4+3k), and three
                        ' combos in DS(34+4k), DS(35+4k) and DS(36+4k). For k = 9 that gives 29,
                        ' 30, 31 and 70, 71, 72. Slot 37+4k is never assigned, so 37, 41, ..., 69
                        ' stay Nothing. Only this first group uses hint entry 539774; the other
                        ' nine use 539869.
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28068), StringTable2.GetText(539774), 256, 0, 0, 0, StringTable2.GetText(539815), 0, 0, 0)
                        .BeginRow()
                        ' Both lists of a row sit inside the same BeginRow/EndRow. The first takes
                        ' TStart (100) and AStart (300) with 160/257. The second takes LSTOff
                        ' (217) and ALen (410) with 159/262. Every group repeats these values, so
                        ' changing them here alone would make the first row differ from the other
                        ' nine.
                        DS(3) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(539824), 0, 0, 0)
                        ' FormatRange receives the nine-copy string built just above, so this
                        ' list's choices come from that repetition and not from a single entry
                        ' like the first list's.
                        DS(4) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        ' The three combos of a group share 158, 263, boxWidth (200), YLoc2 (408)
                        ' and 20. Only the first passes a hint string; the other two pass "" and
                        ' differ only in their label entry.
                        DS(34) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(35) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(36) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539850)
                        Next
                        ' Second group: the variable box slot advances by 3 (2 to 5) and the combo
                        ' slots by 4 (34 to 38). From here on the hint is entry 539869.
                        DS(5) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20294), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(539932), 0, 0, 0)
                        .BeginRow()
                        DS(6) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(539941), 0, 0, 0)
                        DS(7) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(38) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(39) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(40) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539950)
                        Next
                        ' Third group, k = 2: the variable box is DS(8), the lists are DS(9) and
                        ' DS(10), and the combos are DS(42) to DS(44).
                        DS(8) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20300), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(539969), 0, 0, 0)
                        .BeginRow()
                        DS(9) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(539978), 0, 0, 0)
                        DS(10) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(42) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(43) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(44) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539989)
                        Next
                        DS(11) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28071), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540008), 0, 0, 0)
                        .BeginRow()
                        DS(12) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540019), 0, 0, 0)
                        DS(13) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(46) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(47) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(48) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540030)
                        Next
                        ' Fifth group, k = 4: slots 14, 15, 16 and combos 50 to 52. The label
                        ' entry here is 20303, while the second group used 20294; the combos of
                        ' every group keep labels 28068, 20294 and 20300 regardless.
                        DS(14) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20303), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540049), 0, 0, 0)
                        .BeginRow()
                        DS(15) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540060), 0, 0, 0)
                        DS(16) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(50) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(51) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(52) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540071)
                        Next
                        DS(17) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28074), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540090), 0, 0, 0)
                        .BeginRow()
                        DS(18) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540101), 0, 0, 0)
                        DS(19) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(54) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(55) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(56) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540112)
                        Next
                        ' Seventh group, k = 6: slots 20 to 22 and combos 58 to 60.
                        DS(20) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28077), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540131), 0, 0, 0)
                        .BeginRow()
                        DS(21) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540142), 0, 0, 0)
                        DS(22) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(58) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(59) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(60) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540153)
                        Next
                        DS(23) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20306), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540172), 0, 0, 0)
                        .BeginRow()
                        DS(24) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540183), 0, 0, 0)
                        DS(25) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(62) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(63) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(64) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540194)
                        Next
                        DS(26) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(91437), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540213), 0, 0, 0)
                        .BeginRow()
                        DS(27) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540224), 0, 0, 0)
                        DS(28) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(66) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(67) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(68) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540235)
                        Next
                        ' Last group, k = 9: slots 29 to 31 and combos 70 to 72. This is the
                        ' highest slot the grid writes, so the next free pair after it is DS(73)
                        ' and up, which the next section uses.
                        DS(29) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20309), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540254), 0, 0, 0)
                        .BeginRow()
                        DS(30) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, TStart, AStart, 1, StringTable2.GetText(540265), 0, 0, 0)
                        DS(31) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(70) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(71) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(72) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        ' A new Push starts the next section after the ten-group grid; cases 2 and
                        ' 4 make the same call at the matching point.
                        .Push(110, 110)
                        DS(155) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        ' These four check boxes differ only in their text entry; all pass 1 and
                        ' 226. Case 2 builds the same set but leaves out the third one (DS(79)).
                        DS(77) = .BuildCheckBox(StringTable2.GetText(540305), 1, 226, 0, "", 0, 0)
                        DS(78) = .BuildCheckBox(StringTable2.GetText(540326), 1, 226, 0, "", 0, 0)
                        DS(79) = .BuildCheckBox(StringTable2.GetText(540351), 1, 226, 0, "", 0, 0)
                        DS(80) = .BuildCheckBox(StringTable2.GetText(540382), 1, 226, 0, "", 0, 0)
                        DS(156) = .BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)
                        ' The eighth argument is 90 here, where the matching combo in case 2 and
                        ' DS(26) in case 4 pass 0. This is the only difference between those
                        ' calls.
                        DS(73) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(540418), StringTable2.GetText(540441), 9, 1017, 0, 0, 90, "", 0, 0, 0)
                        DS(158) = .BuildHeading(StringTable2.GetText(540450), 0, 0, 0)
                        ' Column sequence for this screen: seven boxes, then NextColumn,
                        ' NewColumnBlock and SetColumnWidth(320), then seven more, closed by
                        ' EndColumns. Case 2 repeats the sequence exactly; cases 4 and 5 use it
                        ' with EndGroup before NextColumn.
                        .BeginColumns()
                        ' Unlike the 226 boxes above, each box in this block passes its own number
                        ' (1344 to 1346, 1596 to 1599 on the left and 1347, 1349 to 1351, 1600,
                        ' 1601 and 28 on the right). Each number recurs with the same text entry
                        ' in case 2, and case 5 reuses most of them.
                        DS(82) = .BuildCheckBox(StringTable2.GetText(540551), 0, 1344, 0, "", 0, 0)
                        DS(83) = .BuildCheckBox(StringTable2.GetText(540606), 0, 1345, 0, "", 0, 0)
                        DS(84) = .BuildCheckBox(StringTable2.GetText(540671), 0, 1346, 0, "", 0, 0)
                        DS(135) = .BuildCheckBox(StringTable2.GetText(540698), 0, 1596, 0, "", 0, 0)
                        DS(136) = .BuildCheckBox(StringTable2.GetText(540759), 0, 1597, 0, "", 0, 0)
                        DS(137) = .BuildCheckBox(StringTable2.GetText(540832), 0, 1598, 0, "", 0, 0)
                        DS(138) = .BuildCheckBox(StringTable2.GetText(540905), 0, 1599, 0, "", 0, 0)
                        .NextColumn()
                        .NewColumnBlock()
                        .SetColumnWidth(320)
                        DS(85) = .BuildCheckBox(StringTable2.GetText(540966), 0, 1347, 0, "", 0, 0)
                        DS(140) = .BuildCheckBox(StringTable2.GetText(541001), 0, 1600, 0, "", 0, 0)
                        DS(86) = .BuildCheckBox(StringTable2.GetText(541042), 0, 1349, 0, "", 0, 0)
                        DS(87) = .BuildCheckBox(StringTable2.GetText(541077), 0, 1350, 0, "", 0, 0)
                        DS(88) = .BuildCheckBox(StringTable2.GetText(541106), 0, 1351, 0, "", 0, 0)
                        DS(141) = .BuildCheckBox(StringTable2.GetText(541141), 0, 1601, 0, "", 0, 0)
                        ' This box takes slot 130. In case 2 that slot holds a text box, so the
                        ' same box (entry 541234, argument 28) is stored in DS(134) there.
                        DS(130) = .BuildCheckBox(StringTable2.GetText(541234), 0, 28, 0, "", 0, 0)
                        .EndColumns()
                        DS(159) = .BuildSubHeading(StringTable2.GetText(541301), 0, 0, 0, 0)
                        ' Same pattern as DS(73) above, with 1018 instead of 1017 and 0 instead of
                        ' 90.
                        DS(89) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(541322), StringTable2.GetText(540441), 9, 1018, 0, 0, 0, "", 0, 0, 0)
                        DS(139) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541341), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
                        DS(157) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        ' This trio of lists (3/207, 5/278, 4/285) recurs in cases 2, 3 and 4.
                        ' Cases 6 to 10 keep the first two, and case 5 keeps the last two with a
                        ' different label for 5/278.
                        DS(74) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(75) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        DS(76) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                        ' Final section. Push is called with the same pair (100, 120) in cases 2,
                        ' 4, 5 and 6 before their closing headings.
                        .Push(100, 120)
                        DS(96) = .BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                        DS(81) = .BuildCheckBox(StringTable2.GetText(541495), 1, 226, 0, "", 0, 0)
                        DS(104) = .BuildLabelTitle(StringTable2.GetText(541522), 0, 0, 0, 0)
                        .BeginRow()
                        DS(105) = .BuildLabelTitle(StringTable2.GetText(541563), 207, 0, 0, 0)
                        .EndRow()
                        ' In every FormatButtonLine and BuildScatterPlot call in this method, the
                        ' second argument is one more than the slot the result goes to (94/95,
                        ' 102/103 and so on). The DS array itself is passed too, so the helper
                        ' works on the same array being filled here, including slots assigned
                        ' earlier.
                        DS(94) = .FormatButtonLine(_ButtonType.ButtonBarChart1_71, 95, DS, 2, 0, 0, 1, 1, 0, 0, 0)
                        .BeginRow()
                        ' This second line is placed inside its own row, with 210 in the fifth
                        ' argument where the first line passes 0.
                        DS(102) = .FormatButtonLine(_ButtonType.ButtonBarChart2_72, 103, DS, 2, 210, 0, 1, 1, 0, 0, 0)
                        .EndRow()
                        ' The fourth argument is 1 here, while the other lists in this branch pass
                        ' 0.
                        DS(93) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541604), 1, 141, 259, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 2
                    ' Case 2 follows case 1 closely. It adds a second text box near the top, uses
                    ' different first lists in the grid, and adds an indented section after the
                    ' grid. Because some slots are taken by the additions, several headings and
                    ' labels move to higher slots.
                    Title = StringTable2.GetText(539466)
                    ' Three more slots than case 1. The highest written is 173, for the last
                    ' column label.
                    NumButtons = 176
                    ReDim DS(NumButtons)
                    With J
                        .Push(28, 200, True)
                        Dim TStart, lStart, AStart, ALen, YLoc1, YLoc2 As Integer
                        lStart = 60
                        AStart = 300
                        ALen = 410
                        YLoc1 = AStart - 2
                        YLoc2 = ALen - 2
                        TStart = 100
                        Dim LSTOff As Integer = 217
                        Dim boxWidth As Integer = LSTOff - 17
                        Dim i As Integer
                        DS(142) = .BuildHeading(StringTable2.GetText(539513), 0, 0, 0)
                        ' Identical to case 1's DS(1) except the fifth argument is 0 instead of 3.
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 1148, 0, 420, 0, 145, "", 0, 0)
                        DS(144) = .BuildHeading(StringTable2.GetText(541635), 0, 0, 0)
                        ' This extra text box takes DS(130), which case 1 uses for a check box.
                        ' That check box is stored in DS(134) later in this branch.
                        DS(130) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(541682), StringTable2.GetText(539869), 1299, 0, 420, 0, 145, "", 0, 0)
                        DS(143) = .BuildHeading(StringTable2.GetText(539656), 0, 0, 0)
                        ' The three column labels sit in 171 to 173, three slots above case 1's
                        ' 168 to 170, with the same positions lStart (60), YLoc1 (298) and YLoc2
                        ' (408).
                        DS(171) = .BuildLabelTitle(StringTable2.GetText(539697), lStart, 0, 0, 0)
                        .BeginRow()
                        DS(172) = .BuildLabelTitle(StringTable2.GetText(64490), YLoc1, 0, 0, 0)
                        DS(173) = .BuildLabelTitle(StringTable2.GetText(539730), YLoc2, 0, 0, 0)
                        .EndRow()
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539755)
                        Next
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28068), StringTable2.GetText(539774), 256, 0, 0, 0, StringTable2.GetText(539815), 0, 0, 0)
                        .BeginRow()
                        ' The first list of each row here passes 162/965 and its own choice entry
                        ' per group, where case 1 passes 160/257. The second list and the three
                        ' combos are the same as case 1.
                        DS(3) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541727), 0, 0, 0)
                        DS(4) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(34) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(35) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(36) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539850)
                        Next
                        DS(5) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20294), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(539932), 0, 0, 0)
                        .BeginRow()
                        DS(6) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541742), 0, 0, 0)
                        DS(7) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(38) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(39) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(40) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539950)
                        Next
                        DS(8) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20300), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(539969), 0, 0, 0)
                        .BeginRow()
                        DS(9) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541757), 0, 0, 0)
                        DS(10) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(42) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(43) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(44) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(539989)
                        Next
                        DS(11) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28071), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540008), 0, 0, 0)
                        .BeginRow()
                        DS(12) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541776), 0, 0, 0)
                        DS(13) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(46) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(47) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(48) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540030)
                        Next
                        DS(14) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20303), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540049), 0, 0, 0)
                        .BeginRow()
                        DS(15) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541795), 0, 0, 0)
                        DS(16) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(50) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(51) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(52) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540071)
                        Next
                        DS(17) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28074), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540090), 0, 0, 0)
                        .BeginRow()
                        DS(18) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541814), 0, 0, 0)
                        DS(19) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(54) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(55) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(56) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540112)
                        Next
                        DS(20) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28077), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540131), 0, 0, 0)
                        .BeginRow()
                        DS(21) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541833), 0, 0, 0)
                        DS(22) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(58) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(59) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(60) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540153)
                        Next
                        DS(23) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20306), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540172), 0, 0, 0)
                        .BeginRow()
                        DS(24) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541852), 0, 0, 0)
                        DS(25) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(62) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(63) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(64) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540194)
                        Next
                        DS(26) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(91437), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540213), 0, 0, 0)
                        .BeginRow()
                        DS(27) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541871), 0, 0, 0)
                        DS(28) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(66) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(67) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(68) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        s = ""
                        For i = 1 To 9
                            s &= StringTable2.GetText(540235)
                        Next
                        DS(29) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20309), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540254), 0, 0, 0)
                        .BeginRow()
                        DS(30) = .BuildList(_ButtonType.List_1, "", 0, 162, 965, TStart, AStart, 1, StringTable2.GetText(541890), 0, 0, 0)
                        DS(31) = .BuildList(_ButtonType.List_1, "", 0, 159, 262, LSTOff, ALen, 1, .FormatRange(s, ""), 0, 0, 0)
                        .EndRow()
                        DS(70) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(71) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        DS(72) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, boxWidth, YLoc2, 20, "", 0, 0, 0)
                        ' Section absent from case 1: heading, SetIndent(145), then a list, a
                        ' scrolling text box and a check box in slots 131 to 133. Case 4 builds
                        ' the same section into slots 23 to 25.
                        DS(145) = .BuildHeading(StringTable2.GetText(541909), 0, 0, 0)
                        .SetIndent(145)
                        DS(131) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541948), 0, 161, 265, 120, 0, 0, "", 0, 0, 0)
                        ' Fourteen arguments, unlike the other builders. The pattern 2, 420 after
                        ' the number matches the scrolling text boxes in cases 3 and 4.
                        DS(132) = .BuildTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(541985), StringTable2.GetText(542012), 266, 2, 420, 0, 0, "", 0, 0, 0, 0)
                        DS(133) = .BuildCheckBox(StringTable2.GetText(542019), 0, 267, 0, "", 0, 0)
                        .Push(110, 110)
                        ' Headings in this part use 158, 159, 161, 162 and 160, two to three above
                        ' case 1's 155 to 159, so they do not collide with slots taken by the
                        ' additions.
                        DS(158) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(77) = .BuildCheckBox(StringTable2.GetText(540305), 1, 226, 0, "", 0, 0)
                        DS(78) = .BuildCheckBox(StringTable2.GetText(540326), 1, 226, 0, "", 0, 0)
                        DS(80) = .BuildCheckBox(StringTable2.GetText(540382), 1, 226, 0, "", 0, 0)
                        DS(159) = .BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)
                        ' The eighth argument is 0 here, where case 1 passes 90 for the same
                        ' combo.
                        DS(73) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(540418), StringTable2.GetText(540441), 9, 1017, 0, 0, 0, "", 0, 0, 0)
                        DS(161) = .BuildHeading(StringTable2.GetText(540450), 0, 0, 0)
                        .BeginColumns()
                        DS(82) = .BuildCheckBox(StringTable2.GetText(540551), 0, 1344, 0, "", 0, 0)
                        DS(83) = .BuildCheckBox(StringTable2.GetText(540606), 0, 1345, 0, "", 0, 0)
                        DS(84) = .BuildCheckBox(StringTable2.GetText(540671), 0, 1346, 0, "", 0, 0)
                        DS(135) = .BuildCheckBox(StringTable2.GetText(540698), 0, 1596, 0, "", 0, 0)
                        DS(136) = .BuildCheckBox(StringTable2.GetText(540759), 0, 1597, 0, "", 0, 0)
                        DS(137) = .BuildCheckBox(StringTable2.GetText(540832), 0, 1598, 0, "", 0, 0)
                        DS(138) = .BuildCheckBox(StringTable2.GetText(540905), 0, 1599, 0, "", 0, 0)
                        .NextColumn()
                        .NewColumnBlock()
                        .SetColumnWidth(320)
                        DS(85) = .BuildCheckBox(StringTable2.GetText(540966), 0, 1347, 0, "", 0, 0)
                        DS(140) = .BuildCheckBox(StringTable2.GetText(541001), 0, 1600, 0, "", 0, 0)
                        DS(86) = .BuildCheckBox(StringTable2.GetText(541042), 0, 1349, 0, "", 0, 0)
                        DS(87) = .BuildCheckBox(StringTable2.GetText(541077), 0, 1350, 0, "", 0, 0)
                        DS(88) = .BuildCheckBox(StringTable2.GetText(541106), 0, 1351, 0, "", 0, 0)
                        DS(141) = .BuildCheckBox(StringTable2.GetText(541141), 0, 1601, 0, "", 0, 0)
                        ' Same text entry and number 28 as case 1's DS(130), stored in 134 because
                        ' 130 already holds the text box.
                        DS(134) = .BuildCheckBox(StringTable2.GetText(541234), 0, 28, 0, "", 0, 0)
                        .EndColumns()
                        DS(162) = .BuildSubHeading(StringTable2.GetText(541301), 0, 0, 0, 0)
                        DS(89) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(541322), StringTable2.GetText(540441), 9, 1018, 0, 0, 0, "", 0, 0, 0)
                        DS(139) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541341), 0, 132, 1518, 0, 0, 0, "", 0, 0, 0)
                        DS(160) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(74) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(75) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        DS(76) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                        .Push(100, 120)
                        DS(96) = .BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                        DS(81) = .BuildCheckBox(StringTable2.GetText(541495), 1, 226, 0, "", 0, 0)
                        DS(104) = .BuildLabelTitle(StringTable2.GetText(541522), 0, 0, 0, 0)
                        .BeginRow()
                        DS(105) = .BuildLabelTitle(StringTable2.GetText(541563), 207, 0, 0, 0)
                        .EndRow()
                        DS(94) = .FormatButtonLine(_ButtonType.ButtonBarChart1_71, 95, DS, 2, 0, 0, 1, 1, 0, 0, 0)
                        .BeginRow()
                        DS(102) = .FormatButtonLine(_ButtonType.ButtonBarChart2_72, 103, DS, 2, 210, 0, 1, 1, 0, 0, 0)
                        .EndRow()
                        DS(93) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541604), 1, 141, 259, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 3
                    ' Colons put three statements on one line. The highest slot written below is
                    ' 46, equal to NumButtons, which is still inside the ReDim range 0 to 46.
                    Title = StringTable2.GetText(542134) : NumButtons = 46 : ReDim DS(NumButtons)
                    With J
                        ' Unlike cases 1 and 2, this screen has no grid and starts with a
                        ' different Push pair.
                        .Push(133, 120)
                        DS(40) = .BuildHeading(StringTable2.GetText(539656), 0, 0, 0)
                        .BeginColumns()
                        ' A panel opens inside the columns just begun. The left column holds a
                        ' label and four variable boxes at odd slots 3 to 9, and EndGroup closes
                        ' it.
                        .BeginPanel(23, 220)
                        DS(20) = .BuildLabelTitle(StringTable2.GetText(542169), 55, 0, 0, 0)
                        ' All seven variable boxes in the two columns pass 1260. Only the first
                        ' uses hint entry 539774; the rest use 539869, as in case 1's grid.
                        DS(3) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(2624), StringTable2.GetText(539774), 1260, 0, 0, 0, "", 0, 0, 0)
                        DS(5) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(2604), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        DS(7) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(2584), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        DS(9) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(2547), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        .EndGroup()
                        ' Here SetColumnWidth(330) comes before NextColumn. In cases 1, 2, 4 and 5
                        ' the width is set after NextColumn and NewColumnBlock.
                        .SetColumnWidth(330)
                        .NextColumn()
                        ' Same label entry as DS(20) but positioned at 360 instead of 55, heading
                        ' the second column's boxes in slots 11, 13 and 15.
                        DS(46) = .BuildLabelTitle(StringTable2.GetText(542169), 360, 0, 0, 0)
                        DS(11) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(276859), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        DS(13) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(171800), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        DS(15) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(171794), StringTable2.GetText(539869), 1260, 0, 0, 0, "", 0, 0, 0)
                        ' Closes the panel opened by BeginPanel above. The headings and controls
                        ' that follow are built after it.
                        .EndPanel()
                        DS(41) = .BuildHeading(StringTable2.GetText(542204), 0, 0, 0)
                        ' DS(1) is built after slots 3 to 15, and its fifth argument is 220 where
                        ' the boxes above pass 0.
                        DS(1) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, 220, 0, 0, "", 0, 0, 0)
                        ' Called between DS(1) and the next heading, so J sees it before the
                        ' combo, lists and text box that follow.
                        .SetLabelWidth(120)
                        DS(42) = .BuildHeading(StringTable2.GetText(542296), 0, 0, 0)
                        DS(17) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542307), StringTable2.GetText(117383), 7, 644, 0, 0, 0, "", 0, 0, 0)
                        DS(43) = .BuildHeading(StringTable2.GetText(541909), 0, 0, 0)
                        DS(16) = .BuildList(_ButtonType.List_1, StringTable2.GetText(542332), 0, 6, 1261, 0, 0, 0, "", 0, 0, 0)
                        ' Follows the same pattern as the scrolling text boxes of cases 2 and 4
                        ' (2, 420), with its own number 643 and hint entry.
                        DS(18) = .BuildTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(541985), StringTable2.GetText(542345), 643, 2, 420, 0, 0, "", 0, 0, 0, 0)
                        DS(24) = .BuildHeading(StringTable2.GetText(542352), 0, 0, 0)
                        ' This check box passes 648 instead of 226, unlike the six check boxes in
                        ' the options section further down.
                        DS(29) = .BuildCheckBox(StringTable2.GetText(542401), 1, 648, 0, "", 0, 0)
                        DS(26) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542450), StringTable2.GetText(6025), 453, 646, 0, 0, 0, "", 0, 0, 0)
                        DS(28) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542473), StringTable2.GetText(542504), 9, 647, 0, 0, 0, "", 0, 0, 0)
                        DS(19) = .BuildHeading(StringTable2.GetText(542515), 0, 0, 0)
                        DS(21) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(90390), 238, 1262, 0, 0, 0, "", 0, 0, 0)
                        DS(23) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542599), StringTable2.GetText(296672), 8, 645, 0, 0, 0, "", 0, 0, 0)
                        ' Options section: six check boxes in slots 34 to 39, all passing 1 and
                        ' 226.
                        .Push(110, 110)
                        DS(44) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(34) = .BuildCheckBox(StringTable2.GetText(542630), 1, 226, 0, "", 0, 0)
                        DS(35) = .BuildCheckBox(StringTable2.GetText(542665), 1, 226, 0, "", 0, 0)
                        DS(36) = .BuildCheckBox(StringTable2.GetText(542702), 1, 226, 0, "", 0, 0)
                        DS(37) = .BuildCheckBox(StringTable2.GetText(542737), 1, 226, 0, "", 0, 0)
                        DS(38) = .BuildCheckBox(StringTable2.GetText(542762), 1, 226, 0, "", 0, 0)
                        DS(39) = .BuildCheckBox(StringTable2.GetText(542817), 1, 226, 0, "", 0, 0)
                        DS(45) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        ' The shared list trio (3/207, 5/278, 4/285), stored here in 33, 31, 32,
                        ' so build order and slot order differ.
                        DS(33) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(31) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        DS(32) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 4
                    ' The highest slot written is 125, the second column label, so NumButtons
                    ' cannot shrink without moving that label.
                    Title = StringTable2.GetText(539466) : NumButtons = 125 : ReDim DS(NumButtons)
                    With J
                        ' Same pair as cases 1 and 2 but without the third argument.
                        .Push(28, 200)
                        DS(98) = .BuildHeading(StringTable2.GetText(539513), 0, 0, 0)
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(539593), 1149, 3, 420, 0, 145, "", 0, 0)
                        DS(99) = .BuildHeading(StringTable2.GetText(539656), 0, 0, 0)
                        ' The literals 60 and 300 match lStart and AStart in case 1. Only one
                        ' label sits in the row here, because each grid row has a single list.
                        DS(124) = .BuildLabelTitle(StringTable2.GetText(539697), 60, 0, 0, 0)
                        .BeginRow()
                        DS(125) = .BuildLabelTitle(StringTable2.GetText(64490), 300, 0, 0, 0)
                        .EndRow()
                        ' Ten pairs (k = 0 to 9): a variable box in DS(2+2k) and a list in
                        ' DS(3+2k), with no combos. The last pair is DS(20)/DS(21). Hint entries
                        ' after the first are 539869, as in case 1.
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28068), StringTable2.GetText(539774), 256, 0, 0, 0, StringTable2.GetText(539815), 0, 0, 0)
                        .BeginRow()
                        ' Each grid list passes 160/257 with literals 100, 0 and 268 and no choice
                        ' text. Changing one row's numbers alone would make it differ from the
                        ' other nine.
                        DS(3) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(4) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20294), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542881), 0, 0, 0)
                        .BeginRow()
                        DS(5) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(6) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20300), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542890), 0, 0, 0)
                        .BeginRow()
                        DS(7) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(8) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28071), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(539969), 0, 0, 0)
                        .BeginRow()
                        DS(9) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(10) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20303), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542899), 0, 0, 0)
                        .BeginRow()
                        DS(11) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(12) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28074), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542910), 0, 0, 0)
                        .BeginRow()
                        DS(13) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(14) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(28077), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540049), 0, 0, 0)
                        .BeginRow()
                        DS(15) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(16) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20306), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542921), 0, 0, 0)
                        .BeginRow()
                        DS(17) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(18) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(91437), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(542932), 0, 0, 0)
                        .BeginRow()
                        DS(19) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        DS(20) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(20309), StringTable2.GetText(539869), 256, 0, 0, 0, StringTable2.GetText(540131), 0, 0, 0)
                        .BeginRow()
                        DS(21) = .BuildList(_ButtonType.List_1, "", 0, 160, 257, 100, 0, 268, "", 0, 0, 0)
                        .EndRow()
                        ' Same indented section as case 2, stored in slots 23 to 25 instead of 131
                        ' to 133.
                        DS(101) = .BuildHeading(StringTable2.GetText(541909), 0, 0, 0)
                        .SetIndent(145)
                        DS(23) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541948), 0, 161, 265, 120, 0, 0, "", 0, 0, 0)
                        DS(24) = .BuildTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(541985), StringTable2.GetText(542012), 266, 2, 420, 0, 0, "", 0, 0, 0, 0)
                        DS(25) = .BuildCheckBox(StringTable2.GetText(542019), 0, 267, 0, "", 0, 0)
                        ' Column sequence: six check boxes on the left (30 to 32, 34 to 36),
                        ' EndGroup, then NextColumn, NewColumnBlock and SetColumnWidth(320), five
                        ' on the right (37 to 41), then EndColumns followed by EndPanel. Slot 33
                        ' is skipped here and filled by the check box in the final section.
                        .Push(110, 110)
                        DS(113) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        .BeginColumns()
                        DS(30) = .BuildCheckBox(StringTable2.GetText(540305), 1, 226, 0, "", 0, 0)
                        DS(31) = .BuildCheckBox(StringTable2.GetText(542943), 1, 226, 0, "", 0, 0)
                        DS(32) = .BuildCheckBox(StringTable2.GetText(540382), 1, 226, 0, "", 0, 0)
                        DS(34) = .BuildCheckBox(StringTable2.GetText(542972), 1, 226, 0, "", 0, 0)
                        DS(35) = .BuildCheckBox(StringTable2.GetText(543027), 1, 226, 0, "", 0, 0)
                        DS(36) = .BuildCheckBox(StringTable2.GetText(543064), 1, 226, 0, "", 0, 0)
                        .EndGroup()
                        .NextColumn()
                        .NewColumnBlock()
                        .SetColumnWidth(320)
                        DS(37) = .BuildCheckBox(StringTable2.GetText(543091), 1, 226, 0, "", 0, 0)
                        DS(38) = .BuildCheckBox(StringTable2.GetText(543118), 1, 226, 0, "", 0, 0)
                        DS(39) = .BuildCheckBox(StringTable2.GetText(543153), 1, 226, 0, "", 0, 0)
                        DS(40) = .BuildCheckBox(StringTable2.GetText(543182), 1, 226, 0, "", 0, 0)
                        DS(41) = .BuildCheckBox(StringTable2.GetText(543203), 1, 226, 0, "", 0, 0)
                        .EndColumns()
                        .EndPanel()
                        DS(53) = .BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)
                        ' Same arguments as case 2's DS(73) combo: 9, 1017 and 0 in the eighth
                        ' argument.
                        DS(26) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(540418), StringTable2.GetText(540441), 9, 1017, 0, 0, 0, "", 0, 0, 0)
                        DS(115) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(27) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(28) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        DS(29) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                        .Push(100, 120)
                        DS(114) = .BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                        DS(33) = .BuildCheckBox(StringTable2.GetText(541495), 1, 226, 0, "", 0, 0)
                        DS(116) = .BuildLabelTitle(StringTable2.GetText(541522), 0, 0, 0, 0)
                        .BeginRow()
                        DS(117) = .BuildLabelTitle(StringTable2.GetText(541563), 207, 0, 0, 0)
                        .EndRow()
                        ' Button lines follow the slot/next-slot pattern: 54/55 and 62/63.
                        DS(54) = .FormatButtonLine(_ButtonType.ButtonBarChart1_71, 55, DS, 2, 0, 0, 1, 1, 0, 0, 0)
                        .BeginRow()
                        DS(62) = .FormatButtonLine(_ButtonType.ButtonBarChart2_72, 63, DS, 2, 210, 0, 1, 1, 0, 0, 0)
                        .EndRow()
                        DS(71) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541604), 1, 141, 259, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 5
                    ' The last statement of this branch writes DS(135), the top slot of the 0 to
                    ' 135 range.
                    Title = StringTable2.GetText(543232) : NumButtons = 135 : ReDim DS(NumButtons)
                    With J
                        ' Starts with a different Push pair than cases 1 to 4 and passes the third
                        ' argument True.
                        .Push(150, 200, True)
                        ' The first control on this screen is a plot command built from two table
                        ' entries and numbers 1422, 186, 95 and 420.
                        DS(48) = .BuildPlotCommand(StringTable2.GetText(543325), 0, 1422, 186, StringTable2.GetText(543348), 95, 420)
                        DS(47) = .BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                        ' Three controls in a row pass 1618, 1619 and 1617; they are built in that
                        ' order into slots 1, 2 and 50.
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 1618, 3, 420, 0, 0, "", 0, 0)
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(539697), StringTable2.GetText(539774), 1619, 180, 0, 0, "", 0, 0, 0)
                        DS(50) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(543369), 1617, 3, 420, 0, 0, "", 0, 0)
                        DS(89) = .BuildHeading(StringTable2.GetText(543432), 0, 0, 0)
                        ' Cleared before the nine-copy loop. choices and CollTop are declared
                        ' here, inside the With block, so they exist only in this branch.
                        s = ""
                        Dim choices As String
                        Dim CollTop As Integer
                        ' The loop variable t is declared by the For statement, unlike the shared
                        ' i in cases 1 and 2. It appends nine copies of one entry for the list
                        ' below.
                        For t As Integer = 1 To 9
                            s &= StringTable2.GetText(543455)
                        Next
                        ' A single list (no row pair) takes the nine-copy text through
                        ' FormatRange. The three combos pass 250, 182, 20 as literals instead of
                        ' the boxWidth/YLoc2 pair used in cases 1 and 2.
                        DS(4) = .BuildList(_ButtonType.List_1, StringTable2.GetText(543468), 0, 159, 262, 150, 0, 0, .FormatRange(s, ""), 0, 0, 0)
                        DS(5) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(539833), 158, 263, 250, 182, 20, "", 0, 0, 0)
                        DS(6) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20294), "", 158, 263, 250, 182, 20, "", 0, 0, 0)
                        DS(7) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(20300), "", 158, 263, 250, 182, 20, "", 0, 0, 0)
                        .Push(135, 110)
                        DS(91) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        ' Six check boxes passing 1/226. DS(127) is built between DS(14) and
                        ' DS(15), so it appears fourth in call order despite its slot number.
                        DS(12) = .BuildCheckBox(StringTable2.GetText(543509), 1, 226, 0, "", 0, 0)
                        DS(13) = .BuildCheckBox(StringTable2.GetText(540305), 1, 226, 0, "", 0, 0)
                        DS(14) = .BuildCheckBox(StringTable2.GetText(540326), 1, 226, 0, "", 0, 0)
                        DS(127) = .BuildCheckBox(StringTable2.GetText(543610), 1, 226, 0, "", 0, 0)
                        DS(15) = .BuildCheckBox(StringTable2.GetText(543635), 1, 226, 0, "", 0, 0)
                        DS(16) = .BuildCheckBox(StringTable2.GetText(540382), 1, 226, 0, "", 0, 0)
                        DS(92) = .BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)
                        ' Two combos passing 1020 and 1019, each with its own label and hint
                        ' entries.
                        DS(8) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(540418), StringTable2.GetText(540441), 9, 1020, 0, 0, 0, "", 0, 0, 0)
                        DS(121) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(543748), StringTable2.GetText(543783), 9, 1019, 0, 0, 0, "", 0, 0, 0)
                        DS(94) = .BuildHeading(StringTable2.GetText(543792), 0, 0, 0)
                        ' Column sequence: eight boxes on the left (including 1352 in DS(88)),
                        ' EndGroup, then NextColumn, NewColumnBlock and SetColumnWidth(320), seven
                        ' on the right (including 1348 in DS(23)). After that comes EndPanel and
                        ' then EndColumns, the reverse of case 4's closing order.
                        .BeginColumns()
                        DS(19) = .BuildCheckBox(StringTable2.GetText(540551), 0, 1344, 0, "", 0, 0)
                        DS(20) = .BuildCheckBox(StringTable2.GetText(540606), 0, 1345, 0, "", 0, 0)
                        DS(88) = .BuildCheckBox(StringTable2.GetText(543843), 0, 1352, 0, "", 0, 0)
                        DS(21) = .BuildCheckBox(StringTable2.GetText(540671), 0, 1346, 0, "", 0, 0)
                        DS(81) = .BuildCheckBox(StringTable2.GetText(543912), 0, 1596, 0, "", 0, 0)
                        DS(82) = .BuildCheckBox(StringTable2.GetText(543981), 0, 1597, 0, "", 0, 0)
                        DS(83) = .BuildCheckBox(StringTable2.GetText(544062), 0, 1598, 0, "", 0, 0)
                        DS(84) = .BuildCheckBox(StringTable2.GetText(540905), 0, 1599, 0, "", 0, 0)
                        .EndGroup()
                        .NextColumn()
                        .NewColumnBlock()
                        .SetColumnWidth(320)
                        DS(22) = .BuildCheckBox(StringTable2.GetText(540966), 0, 1347, 0, "", 0, 0)
                        DS(86) = .BuildCheckBox(StringTable2.GetText(541001), 0, 1600, 0, "", 0, 0)
                        DS(23) = .BuildCheckBox(StringTable2.GetText(544143), 0, 1348, 0, "", 0, 0)
                        DS(24) = .BuildCheckBox(StringTable2.GetText(541042), 0, 1349, 0, "", 0, 0)
                        DS(25) = .BuildCheckBox(StringTable2.GetText(541077), 0, 1350, 0, "", 0, 0)
                        DS(26) = .BuildCheckBox(StringTable2.GetText(541106), 0, 1351, 0, "", 0, 0)
                        DS(87) = .BuildCheckBox(StringTable2.GetText(541141), 0, 1601, 0, "", 0, 0)
                        .EndPanel()
                        .EndColumns()
                        DS(95) = .BuildSubHeading(StringTable2.GetText(544214), 0, 0, 0, 0)
                        ' The sixth argument is 110 here, where the matching combo and list in
                        ' cases 1 and 2 pass 0.
                        DS(27) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(541322), StringTable2.GetText(540441), 9, 1018, 110, 0, 0, "", 0, 0, 0)
                        DS(85) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541341), 0, 132, 1518, 110, 0, 0, "", 0, 0, 0)
                        ' A new Push with True starts the list section, holding two of the shared
                        ' lists (5/278 and 4/285) in slots 10 and 11.
                        .Push(115, 110, True)
                        DS(96) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(10) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        DS(11) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                        DS(97) = .BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                        ' One value shared by the seven lists below, so changing it here moves all
                        ' of them together.
                        CollTop = 200
                        ' Seven lists share 1607, 76, 120 and CollTop (200). Their third arguments
                        ' are 0, 0, 7, 6, 4, 4 and 4. Slot 127 is skipped because it holds a check
                        ' box built earlier.
                        DS(122) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544351), 0, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(123) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544396), 0, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(124) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544457), 7, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(125) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(126) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544509), 4, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(128) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544542), 4, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        DS(129) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544571), 4, 1607, 76, 120, 0, CollTop, "", 0, 0, 0)
                        ' Two columns, each holding a check box followed by a button line: a chart
                        ' line in 34/35, then after NextColumn and SetColumnWidth(250) a box-plot
                        ' line in 43/44. NewColumnBlock is not called here, unlike the column
                        ' block above.
                        .Push(100, 120)
                        DS(45) = .BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                        .BeginColumns()
                        DS(17) = .BuildCheckBox(StringTable2.GetText(544596), 1, 226, 0, "", 0, 0)
                        DS(34) = .FormatButtonLine(_ButtonType.ButtonBarChart1_71, 35, DS, 2, 0, 0, 1, 1, 0, 0, 0)
                        .NextColumn()
                        .SetColumnWidth(250)
                        DS(18) = .BuildCheckBox(StringTable2.GetText(38951), 1, 226, 0, "", 0, 0)
                        ' The fourth argument is 0 here, where the bar-chart lines in this method
                        ' pass 2.
                        DS(43) = .FormatButtonLine(_ButtonType.ButtonBoxPlot1_61, 44, DS, 0, 0, 0, 1, 1, 0, 0, 0)
                        ' Final section built after a new Push. choices is formed from a single
                        ' table entry instead of a repeated string.
                        .Push(130, 220)
                        DS(130) = .BuildHeading(StringTable2.GetText(544617), 0, 0, 0)
                        choices = .FormatRange(StringTable2.GetText(544658), "")
                        DS(131) = .BuildList(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1516, 0, 0, 0, choices, 0, 0, 0)
                        ' Uses the output variant of the variable box, like the closing boxes of
                        ' cases 6 to 10.
                        DS(132) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                        DS(133) = .BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                        ' Both check boxes pass 1507 and 0, differing only in their text entry.
                        DS(134) = .BuildCheckBox(StringTable2.GetText(544846), 0, 1507, 0, "", 0, 0)
                        DS(135) = .BuildCheckBox(StringTable2.GetText(13672), 0, 1507, 0, "", 0, 0)
                    End With
                Case 6
                    ' Shares its title entry with case 8. The highest slot written is 52, below
                    ' NumButtons, so 53 to 58 stay Nothing.
                    Title = StringTable2.GetText(544885) : NumButtons = 58 : ReDim DS(NumButtons)
                    With J
                        ' The same pair is pushed in cases 7 and 9; this branch and case 9 pass
                        ' True, case 7 does not.
                        .Push(185, 375, True)
                        DS(44) = .BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                        ' Six text boxes with numbers 652 to 657 share hint entry 544987 and
                        ' zeros. They are built in slot order 1, 6, 2, 3, 4, 5, so DS(6) (657) is
                        ' second in call order. Cases 7 and 9 repeat this exact block.
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(544948), StringTable2.GetText(544987), 652, 0, 0, 0, 0, "", 0, 0)
                        DS(6) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545106), StringTable2.GetText(544987), 657, 0, 0, 0, 0, "", 0, 0)
                        DS(2) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545139), StringTable2.GetText(544987), 653, 0, 0, 0, 0, "", 0, 0)
                        DS(3) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545176), StringTable2.GetText(544987), 654, 0, 0, 0, 0, "", 0, 0)
                        DS(4) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545213), StringTable2.GetText(544987), 655, 0, 0, 0, 0, "", 0, 0)
                        DS(5) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545268), StringTable2.GetText(544987), 656, 0, 0, 0, 0, "", 0, 0)
                        DS(46) = .BuildHeading(StringTable2.GetText(545325), 0, 0, 0)
                        ' Cleared before a loop that appends seven copies, not nine as in the
                        ' other grids.
                        s = ""
                        For t As Integer = 1 To 7
                            s &= StringTable2.GetText(545356)
                        Next
                        ' The seven-copy text feeds this list through FormatRange, with 3, 163,
                        ' 675 and 290.
                        DS(10) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545381), 3, 163, 675, 290, 0, 0, .FormatRange(s, ""), 0, 0, 0)
                        DS(48) = .BuildSubHeading(StringTable2.GetText(545408), 0, 0, 0, 0)
                        ' Three combos sharing 164 and 110, with numbers 672, 673 and 674.
                        DS(11) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(545465), 164, 672, 110, 0, 0, "", 0, 0, 0)
                        DS(12) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(545474), StringTable2.GetText(545465), 164, 673, 110, 0, 0, "", 0, 0, 0)
                        DS(13) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(545485), StringTable2.GetText(545498), 164, 674, 110, 0, 0, "", 0, 0, 0)
                        DS(47) = .BuildHeading(StringTable2.GetText(545507), 0, 0, 0)
                        DS(14) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545544), 0, 11, 658, 110, 0, 0, "", 0, 0, 0)
                        DS(15) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545577), 0, 12, 659, 180, 0, 0, "", 0, 0, 0)
                        ' Plain text box with number 676 and 110 in its sixth argument, built
                        ' between the two lists above and the next heading.
                        DS(16) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(545608), StringTable2.GetText(100862), 676, 0, 110, 0, 0, "", 0, 0, 0, 0)
                        DS(45) = .BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
                        ' The variable box 59/200 and list 10/650 pair recurs in cases 7 and 9.
                        ' Case 10 keeps only the variable box.
                        DS(7) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 59, 200, 0, 0, "", 0, 0, 0)
                        DS(8) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545699), 0, 10, 650, 180, 0, 0, "", 0, 0, 0)
                        ' Options section: the first two check boxes pass 1 and 226, DS(40) passes
                        ' 0 and 226.
                        .Push(135, 110)
                        DS(50) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(19) = .BuildCheckBox(StringTable2.GetText(545726), 1, 226, 0, "", 0, 0)
                        DS(20) = .BuildCheckBox(StringTable2.GetText(545755), 1, 226, 0, "", 0, 0)
                        DS(40) = .BuildCheckBox(StringTable2.GetText(545784), 0, 226, 0, "", 0, 0)
                        DS(51) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(18) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(17) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        ' Combo with 829 and 1900, placed after the two shared lists 3/207 and
                        ' 5/278.
                        DS(43) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(545815), StringTable2.GetText(167707), 829, 1900, 0, 0, 0, "", 0, 0, 0)
                        ' Check box followed by a dendrogram button line, with slot 35 and next
                        ' slot 36 following the same slot/next-slot pattern.
                        .Push(100, 120)
                        DS(37) = .BuildHeading(StringTable2.GetText(147077), 0, 0, 0)
                        DS(41) = .BuildCheckBox(StringTable2.GetText(147579), 1, 226, 0, "", 0, 0)
                        DS(35) = .FormatButtonLine(_ButtonType.ButtonDendrogram_83, 36, DS, 0, 0, 0, 1, 1, 0, 0, 0)
                        ' Closing section: an output variable box with 324. Cases 7 to 10 end with
                        ' the same box.
                        .Push(185, 200)
                        DS(52) = .BuildHeading(StringTable2.GetText(545854), 0, 0, 0)
                        DS(42) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(545887), StringTable2.GetText(539869), 324, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 7
                    ' The top slot written is 33, equal to NumButtons.
                    Title = StringTable2.GetText(545946) : NumButtons = 33 : ReDim DS(NumButtons)
                    With J
                        ' Same Push pair as cases 6 and 9, but without the True argument.
                        .Push(185, 375)
                        DS(27) = .BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(544948), StringTable2.GetText(544987), 652, 0, 0, 0, 0, "", 0, 0)
                        DS(6) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545106), StringTable2.GetText(544987), 657, 0, 0, 0, 0, "", 0, 0)
                        DS(2) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545139), StringTable2.GetText(544987), 653, 0, 0, 0, 0, "", 0, 0)
                        DS(3) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545176), StringTable2.GetText(544987), 654, 0, 0, 0, 0, "", 0, 0)
                        DS(4) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545213), StringTable2.GetText(544987), 655, 0, 0, 0, 0, "", 0, 0)
                        DS(5) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545268), StringTable2.GetText(544987), 656, 0, 0, 0, 0, "", 0, 0)
                        DS(28) = .BuildHeading(StringTable2.GetText(545507), 0, 0, 0)
                        ' Set before the first list in this section, so J has it before every
                        ' control below.
                        .SetLabelWidth(110)
                        DS(10) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545544), 0, 11, 658, 0, 0, 0, "", 0, 0, 0)
                        DS(11) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545577), 0, 12, 659, 180, 0, 0, "", 0, 0, 0)
                        ' Number 16 with hint entry 91440 also appears in case 9's DS(16). Case
                        ' 10's DS(7) passes 16 with a different hint.
                        DS(12) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(542568), StringTable2.GetText(91440), 16, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(13) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(545997), StringTable2.GetText(100869), 13, 671, 0, 0, 0, "", 0, 0, 0)
                        DS(14) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546036), StringTable2.GetText(546067), 14, 670, 0, 0, 0, "", 0, 0, 0)
                        ' Combo with 645 and 2109, built after the two combos with 671 and 670.
                        DS(26) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546086), StringTable2.GetText(5977), 645, 2109, 0, 0, 0, "", 0, 0, 0)
                        DS(29) = .BuildSubHeading(StringTable2.GetText(546113), 0, 0, 0, 0)
                        ' Text boxes with 660, 661 and 320, built into slots 15, 17 and 16. Cases
                        ' 9 and 10 repeat these three numbers and hint entries in their own slots.
                        DS(15) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546152), StringTable2.GetText(20294), 660, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(17) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546187), StringTable2.GetText(20303), 661, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(16) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546222), StringTable2.GetText(20300), 320, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(32) = .BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
                        DS(7) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 59, 200, 0, 0, "", 0, 0, 0)
                        DS(8) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545699), 0, 10, 650, 180, 0, 0, "", 0, 0, 0)
                        ' Options section: four check boxes in slots 20 to 23, all passing 1 and
                        ' 226.
                        .Push(110, 110)
                        DS(30) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(20) = .BuildCheckBox(StringTable2.GetText(546259), 1, 226, 0, "", 0, 0)
                        DS(21) = .BuildCheckBox(StringTable2.GetText(546294), 1, 226, 0, "", 0, 0)
                        DS(22) = .BuildCheckBox(StringTable2.GetText(546343), 1, 226, 0, "", 0, 0)
                        DS(23) = .BuildCheckBox(StringTable2.GetText(546386), 1, 226, 0, "", 0, 0)
                        DS(31) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(19) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(18) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        ' Closing section with two output boxes: 324, as in the other closing
                        ' sections, and 667.
                        .Push(220, 200)
                        DS(33) = .BuildHeading(StringTable2.GetText(546415), 0, 0, 0)
                        DS(24) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(545887), StringTable2.GetText(539869), 324, 0, 0, 0, "", 0, 0, 0)
                        DS(25) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(546450), StringTable2.GetText(539869), 667, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 8
                    ' Shares its title entry with case 6. The highest slot written is 65, so slots
                    ' 66 to 73 stay Nothing.
                    Title = StringTable2.GetText(544885) : NumButtons = 73 : ReDim DS(NumButtons)
                    With J
                        .Push(130, 110)
                        DS(61) = .BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                        ' Text box with 527 and 7 in its fifth argument, then a variable box with
                        ' 353/200.
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(546517), StringTable2.GetText(539593), 527, 7, 420, 0, 0, "", 0, 0)
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 353, 200, 0, 0, "", 0, 0, 0)
                        DS(62) = .BuildHeading(StringTable2.GetText(546554), 0, 0, 0)
                        ' Three combos sharing 166. Two pass 1245 and one passes 320. They are
                        ' built into slots 3, 5, 4 with the same label and hint entries as the
                        ' text boxes of cases 7, 9 and 10.
                        DS(3) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546152), StringTable2.GetText(20294), 166, 1245, 0, 0, 0, "", 0, 0, 0)
                        DS(5) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546187), StringTable2.GetText(20303), 166, 1245, 0, 0, 0, "", 0, 0, 0)
                        DS(4) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546222), StringTable2.GetText(20300), 166, 320, 0, 0, 0, "", 0, 0, 0)
                        DS(63) = .BuildHeading(StringTable2.GetText(546585), 0, 0, 0)
                        ' Three combos with 167/321, 40/322 and 167/323.
                        DS(6) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546612), StringTable2.GetText(20300), 167, 321, 0, 0, 0, "", 0, 0, 0)
                        DS(7) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(90390), 40, 322, 0, 0, 0, "", 0, 0, 0)
                        DS(8) = .BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(546641), StringTable2.GetText(5600), 167, 323, 0, 0, 0, "", 0, 0, 0)
                        .Push(110, 110)
                        DS(64) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(12) = .BuildCheckBox(StringTable2.GetText(546674), 1, 226, 0, "", 0, 0)
                        DS(13) = .BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)
                        DS(14) = .BuildCheckBox(StringTable2.GetText(546756), 1, 226, 0, "", 0, 0)
                        DS(15) = .BuildCheckBox(StringTable2.GetText(546797), 1, 226, 0, "", 0, 0)
                        DS(16) = .BuildCheckBox(StringTable2.GetText(546866), 1, 226, 0, "", 0, 0)
                        DS(17) = .BuildCheckBox(StringTable2.GetText(545784), 1, 226, 0, "", 0, 0)
                        ' The last box in this group passes 0 where the six before it pass 1.
                        DS(18) = .BuildCheckBox(StringTable2.GetText(546895), 0, 226, 0, "", 0, 0)
                        DS(65) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(11) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(10) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        ' A second Push with the same pair (110, 110) starts the plot section
                        ' after the shared lists.
                        .Push(110, 110)
                        DS(47) = .BuildHeading(StringTable2.GetText(546948), 0, 0, 0)
                        DS(20) = .BuildCheckBox(StringTable2.GetText(546991), 0, 226, 0, "", 0, 0)
                        ' Scatter-plot builder receiving DS and 46, one past its slot 45. The enum
                        ' is written fully qualified, although the Imports at the top would also
                        ' allow the short form.
                        DS(45) = .BuildScatterPlot(BRAVATRO.Enums._PlotSubType.ManyGroups, 46, DS, 0, 0, 1, 1)
                        ' Two check boxes passing 326 and 1654, built after the plot.
                        DS(41) = .BuildCheckBox(StringTable2.GetText(547022), 1, 326, 0, "", 0, 0)
                        DS(42) = .BuildCheckBox(StringTable2.GetText(547055), 1, 1654, 0, "", 0, 0)
                        ' Closing section with the shared output box (324).
                        .Push(185, 200)
                        DS(31) = .BuildHeading(StringTable2.GetText(545854), 0, 0, 0)
                        DS(43) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(545887), StringTable2.GetText(539869), 324, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 9
                    ' Shares its title entry with cases 7 and 10. The highest slot written is 34,
                    ' equal to NumButtons.
                    Title = StringTable2.GetText(545946) : NumButtons = 34 : ReDim DS(NumButtons)
                    With J
                        ' Same Push as case 6, with True.
                        .Push(185, 375, True)
                        DS(33) = .BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                        DS(1) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(544948), StringTable2.GetText(544987), 652, 0, 0, 0, 0, "", 0, 0)
                        DS(6) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545106), StringTable2.GetText(544987), 657, 0, 0, 0, 0, "", 0, 0)
                        DS(2) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545139), StringTable2.GetText(544987), 653, 0, 0, 0, 0, "", 0, 0)
                        DS(3) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545176), StringTable2.GetText(544987), 654, 0, 0, 0, 0, "", 0, 0)
                        DS(4) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545213), StringTable2.GetText(544987), 655, 0, 0, 0, 0, "", 0, 0)
                        DS(5) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(545268), StringTable2.GetText(544987), 656, 0, 0, 0, 0, "", 0, 0)
                        DS(28) = .BuildHeading(StringTable2.GetText(545507), 0, 0, 0)
                        ' Set to 180 before the first list of this section and changed to 120 at
                        ' the next subheading, so the first four controls see a different value
                        ' than the rest.
                        .SetLabelWidth(180)
                        ' List with 15 and 663 whose choice text is one table entry passed
                        ' directly, not a repeated string.
                        DS(10) = .BuildList(_ButtonType.List_1, StringTable2.GetText(146558), 0, 15, 663, 0, 0, 0, StringTable2.GetText(547086), 0, 0, 0)
                        DS(11) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545544), 0, 11, 658, 120, 0, 0, "", 0, 0, 0)
                        DS(15) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545577), 0, 12, 659, 0, 0, 0, "", 0, 0, 0)
                        DS(16) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(542568), StringTable2.GetText(91440), 16, 0, 120, 0, 0, "", 0, 0, 0, 0)
                        DS(17) = .BuildSubHeading(StringTable2.GetText(547121), 0, 0, 0, 0)
                        .SetLabelWidth(120)
                        DS(18) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547178), StringTable2.GetText(20309), 664, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        ' The fourth argument is 1 here, while the other lists in this branch pass
                        ' 0.
                        DS(19) = .BuildList(_ButtonType.List_1, StringTable2.GetText(547221), 1, 16, 665, 0, 0, 0, "", 0, 0, 0)
                        DS(20) = .BuildList(_ButtonType.List_1, StringTable2.GetText(547278), 0, 17, 662, 0, 0, 0, "", 0, 0, 0)
                        DS(29) = .BuildSubHeading(StringTable2.GetText(547313), 0, 0, 0, 0)
                        ' Three text boxes with 660, 661 and 320 share 60 in the sixth argument
                        ' and 120 in the eighth. Their seventh arguments are 0, 240 and 440. Only
                        ' the second and third sit inside BeginRow/EndRow.
                        DS(12) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546152), StringTable2.GetText(20294), 660, 0, 60, 0, 120, "", 0, 0, 0, 0)
                        .BeginRow()
                        DS(14) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546187), StringTable2.GetText(20303), 661, 0, 60, 240, 120, "", 0, 0, 0, 0)
                        DS(13) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546222), StringTable2.GetText(20300), 320, 0, 60, 440, 120, "", 0, 0, 0, 0)
                        .EndRow()
                        DS(32) = .BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
                        DS(7) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 59, 200, 0, 0, "", 0, 0, 0)
                        DS(8) = .BuildList(_ButtonType.List_1, StringTable2.GetText(545699), 0, 10, 650, 180, 0, 0, "", 0, 0, 0)
                        ' Four check boxes passing 1 and 226, built into slots 24, 23, 25 and 26
                        ' in that order.
                        .Push(110, 110)
                        DS(30) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(24) = .BuildCheckBox(StringTable2.GetText(546723), 1, 226, 0, "", 0, 0)
                        DS(23) = .BuildCheckBox(StringTable2.GetText(547350), 1, 226, 0, "", 0, 0)
                        DS(25) = .BuildCheckBox(StringTable2.GetText(546343), 1, 226, 0, "", 0, 0)
                        DS(26) = .BuildCheckBox(StringTable2.GetText(547397), 1, 226, 0, "", 0, 0)
                        DS(31) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(22) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(21) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        ' Closing section with the shared output box (324).
                        .Push(185, 200)
                        DS(34) = .BuildHeading(StringTable2.GetText(545854), 0, 0, 0)
                        DS(27) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(545887), StringTable2.GetText(539869), 324, 0, 0, 0, "", 0, 0, 0)
                    End With
                Case 10
                    ' Shares its title entry with cases 7 and 9. The highest slot written is 27,
                    ' equal to NumButtons.
                    Title = StringTable2.GetText(545946) : NumButtons = 27 : ReDim DS(NumButtons)
                    With J
                        ' Starts with its own Push pair and True.
                        .Push(175, 100, True)
                        DS(20) = .BuildHeading(StringTable2.GetText(526489), 0, 0, 0)
                        ' First control: a variable box with 563 and 200 and hint entry 539774.
                        DS(1) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(547432), StringTable2.GetText(539774), 563, 200, 0, 0, "", 0, 0, 0)
                        DS(21) = .BuildHeading(StringTable2.GetText(547477), 0, 0, 0)
                        ' Text box with 223, 6 and 400, followed by a check box with 1492.
                        DS(3) = .BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(547520), StringTable2.GetText(539593), 223, 6, 400, 0, 0, "", 0, 0)
                        DS(4) = .BuildCheckBox(StringTable2.GetText(547575), 1, 1492, 0, "", 0, 0)
                        DS(22) = .BuildHeading(StringTable2.GetText(545507), 0, 0, 0)
                        ' Four text boxes built into slots 6, 7, 8, 5 with numbers 679, 16, 680
                        ' and 758.
                        DS(6) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547610), StringTable2.GetText(90390), 679, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(7) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547659), StringTable2.GetText(90390), 16, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(8) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547698), StringTable2.GetText(28068), 680, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(5) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(547749), StringTable2.GetText(20314), 758, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(23) = .BuildSubHeading(StringTable2.GetText(547313), 0, 0, 0, 0)
                        ' The same 660/661/320 text boxes as cases 7 and 9, stored in 9, 11 and
                        ' 10.
                        DS(9) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546152), StringTable2.GetText(20294), 660, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(11) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546187), StringTable2.GetText(20303), 661, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(10) = .BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(546222), StringTable2.GetText(20300), 320, 0, 0, 0, 0, "", 0, 0, 0, 0)
                        DS(24) = .BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
                        ' The variable box 59/200 appears here without the list 10/650 that
                        ' follows it in cases 6, 7 and 9.
                        DS(2) = .BuildVariableBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 59, 200, 0, 0, "", 0, 0, 0)
                        ' Options section: four check boxes passing 1 and 226, then two of the
                        ' shared lists.
                        .Push(110, 110)
                        DS(25) = .BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                        DS(15) = .BuildCheckBox(StringTable2.GetText(547350), 1, 226, 0, "", 0, 0)
                        DS(16) = .BuildCheckBox(StringTable2.GetText(547778), 1, 226, 0, "", 0, 0)
                        DS(17) = .BuildCheckBox(StringTable2.GetText(547827), 1, 226, 0, "", 0, 0)
                        DS(18) = .BuildCheckBox(StringTable2.GetText(545726), 1, 226, 0, "", 0, 0)
                        DS(26) = .BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                        DS(14) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                        DS(13) = .BuildList(_ButtonType.List_1, StringTable2.GetText(541416), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                        ' Closing section with the shared output box (324) in slot 19.
                        .Push(185, 200)
                        DS(27) = .BuildHeading(StringTable2.GetText(545854), 0, 0, 0)
                        DS(19) = .BuildVariableBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(545887), StringTable2.GetText(539869), 324, 0, 0, 0, "", 0, 0, 0)
                    End With
            End Select
        End Sub
    End Module
End Namespace
