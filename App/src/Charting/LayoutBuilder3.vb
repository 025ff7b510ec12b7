' Fills the item array for one of two dialog pages, chosen by an integer page id. Each control's
' string comes from a single LayoutState object and is stored at a fixed slot. BuildPage sets the
' title, resizes items and then walks the page from top to bottom. The order of Push,
' BeginRow/EndRow and BeginColumns/NextColumn/EndColumns calls matters, because every Build call
' runs against whatever state the earlier calls left, and Position is read partway through to
' derive coordinates. BuildLabelRow lays out a row of suffixed labels at running offsets through
' the same state object, and all results return through ByRef parameters.
Imports BRAVATRO.Enums

Namespace Charting
Module LayoutBuilder3

    ''' <summary>
    ''' Only ids 393 and 397 are handled. For any other id nothing in the Select matches, so title,
    ''' itemCount and items come back exactly as passed. Because items is ByRef, the ReDim in each
    ''' case replaces the caller's array variable instead of filling the array the caller passed in.
    ''' </summary>
    Public Sub BuildPage(ByRef id As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef items As String(), ByRef state As ButtonFactory.LayoutState)
        Select Case id
            Case 393
                title = StringTable2.GetText(706443)
                itemCount = 220
                ' ReDim without Preserve creates a fresh array of itemCount + 1 slots (0 to 220),
                ' all Nothing. Slots this case never assigns stay Nothing. The highest slot
                ' written here is 196, which comes from the grid loop further down.
                ReDim items(itemCount)
                state.Push(135, 420, -3, True)
                ' These fixed numbers recur through the whole case. With offset 140 and gap 3, the
                ' second header label sits at Position + 137. listLeft 548 and listWidth 90 place
                ' every right-hand list, and boxWidth 335 sizes the left-hand boxes.
                Dim cellLeft, offset, gap, index, startItem, labelX As Integer
                Dim listLeft As Integer = 548
                gap = 3
                startItem = 145
                Dim colCount, rowCount, boxWidth, colsWidth As Integer
                Dim listWidth As Integer = 90
                boxWidth = 335
                offset = 140
                items(105) = state.BuildHeading(StringTable2.GetText(706575), 0, 0, 0)
                items(113) = state.BuildLabelTitle(StringTable2.GetText(706642), 0, 0, 0, 0)
                ' The first title is built before BeginRow and the next two inside it. Every row
                ' on this page, and BuildLabelRow, uses this same order: first item outside the
                ' row, the rest inside, then EndRow. Keep that order when adding labels to a row.
                state.BeginRow()
                ' Position is read at the moment of the call, so this X depends on everything
                ' built before it. With offset 140 and gap 3, the label lands at Position + 137.
                items(114) = state.BuildLabelTitle(StringTable2.GetText(706661), state.Position + offset - gap, 0, 0, 0)
                items(115) = state.BuildLabelTitle(StringTable2.GetText(706690), listLeft, 0, 0, 0)
                state.EndRow()
                ' Two-column block: the box fills the first column, and EndColumn plus NextColumn
                ' move to the second column, which gets a -1 spacer and then a list at listLeft.
                ' The same framing wraps each of the four box/list pairs on this page.
                state.BeginColumns()
                items(75) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(574025), StringTable2.GetText(539593), 2340, _
                    3, boxWidth, 0, offset, "", 0, 0)
                state.EndColumn()
                state.NextColumn()
                items(131) = state.FormatVertSpacer(-1)
                ' Unlike most captions on the page, the list names here and in the other
                ' right-hand lists are literal strings rather than StringTable2 lookups.
                items(106) = state.BuildList(_ButtonType.List_1, "Var Type", 0, 1707, _
                    2342, listWidth, listLeft, gap, "", 0, 0, 0)
                state.EndColumns()
                items(32) = state.FormatVertSpacer(8)
                state.BeginColumns()
                items(129) = state.BuildCheckedList(_ButtonType.CheckedListBox_102, StringTable2.GetText(706717), StringTable2.GetText(706740), 1544, 2341, _
                    8, boxWidth, 0, offset, "", 0, 0)
                state.EndColumn()
                state.NextColumn()
                items(128) = state.FormatVertSpacer(-1)
                items(107) = state.BuildList(_ButtonType.List_1, "Control Group", 0, 1707, _
                    2343, listWidth, listLeft, gap, "", 0, 0, 0)
                state.EndColumns()
                items(140) = state.FormatVertSpacer(8)
                items(141) = state.FormatVertSpacer(-4)
                ' labelX is captured once as Position + 140, before the first of the two matching
                ' blocks, and both blocks use it. Their checkboxes, labels and fields therefore
                ' line up at the same X even though Position moves. Fields at labelX - 3 sit at
                ' Position + 137, level with the second header label.
                labelX = state.Position + offset
                state.BeginColumns()
                items(2) = state.BuildCheckBox(StringTable2.GetText(403078), 0, 2350, 0, _
                    state.FormatRange(StringTable2.GetText(706807), ""), 0, 0)
                state.BeginRow()
                ' Inside the row, the start is shifted 33 to the right and the value passed in
                ' offset's place drops from 140 to 107. The start plus that value still totals
                ' Position + 140.
                items(1) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539593), 2352, _
                    2, boxWidth, state.Position + 33, offset - 33, "", 0, 0)
                state.EndRow()
                state.EndColumn()
                state.NextColumn()
                items(125) = state.FormatVertSpacer(-1)
                items(109) = state.BuildList(_ButtonType.List_1, "Missing Values", 0, 1708, _
                    2344, listWidth, listLeft, gap, "", 0, 0, 0)
                state.EndColumns()
                items(133) = state.FormatVertSpacer(-5)
                ' This checkbox and the one at items(90) in the second block share the number 2354
                ' and the same caption. They differ only in their last text argument.
                items(92) = state.BuildCheckBox(StringTable2.GetText(706848), 0, 2354, labelX, _
                    StringTable2.GetText(706941), 0, 0)
                items(95) = state.BuildLabelTitle(StringTable2.GetText(706984), labelX - 3, 0, 0, 0)
                items(4) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539593), 292, _
                    1, boxWidth, 0, offset, "", 0, 0)
                items(12) = state.BuildLabelTitle(StringTable2.GetText(611073), labelX - 3, 0, 0, 0)
                items(93) = state.BuildList(_ButtonType.List_1, "", 0, 1502, 152, _
                    boxWidth, labelX - 3, gap, StringTable2.GetText(611484), 0, 0, 0)
                items(5) = state.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(101058), StringTable2.GetText(20303), 154, _
                    844, 50, labelX - 3, 60, "", 0, 0, 0)
                state.BeginRow()
                colsWidth = 50
                ' The two small text boxes sit at labelX + 118 and labelX + 225. colsWidth (50) is
                ' passed only to the second one; the first passes 35 directly in that position.
                items(120) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(19281), "", 843, 0, 60, labelX + 118, 35, "", 0, 0, 0, 0)
                items(121) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(40685), "", 842, 0, 60, labelX + 225, _
                    colsWidth, "", 0, 0, 0, 0)
                ' The width argument here is boxWidth - 33 = 302.
                items(3) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(491459), StringTable2.GetText(296688), 288, 0, boxWidth - 33, _
                    labelX - 3, 36, "", 0, 0, 0, 0)
                state.EndRow()
                items(134) = state.FormatVertSpacer(5)
                items(143) = state.FormatVertSpacer(5)
                items(142) = state.FormatVertSpacer(-4)
                ' The second block repeats the first with its own numbers (2351, 2353, 2345) and
                ' writes into different slots. Pairs such as items(95)/items(94) and
                ' items(12)/items(11) reuse the same captions.
                state.BeginColumns()
                items(7) = state.BuildCheckBox(StringTable2.GetText(403156), 0, 2351, _
                    0, state.FormatRange(StringTable2.GetText(707049), ""), 0, 0)
                state.BeginRow()
                items(6) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539593), 2353, _
                    2, boxWidth, state.Position + 33, offset - 33, "", 0, 0)
                state.EndRow()
                state.EndColumn()
                state.NextColumn()
                items(119) = state.FormatVertSpacer(-1)
                items(111) = state.BuildList(_ButtonType.List_1, "Missing Values", 0, 1708, _
                    2345, listWidth, listLeft, gap, "", 0, 0, 0)
                state.EndColumns()
                items(135) = state.FormatVertSpacer(-5)
                items(90) = state.BuildCheckBox(StringTable2.GetText(706848), 0, 2354, _
                    labelX, StringTable2.GetText(616856), 0, 0)
                items(94) = state.BuildLabelTitle(StringTable2.GetText(706984), labelX - 3, 0, 0, 0)
                items(9) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539593), 292, _
                    1, boxWidth, 0, offset, "", 0, 0)
                items(11) = state.BuildLabelTitle(StringTable2.GetText(611073), labelX - 3, 0, 0, 0)
                items(91) = state.BuildList(_ButtonType.List_1, "", 0, 1502, 152, _
                    boxWidth, labelX - 3, gap, StringTable2.GetText(611156), 0, 0, 0)
                items(10) = state.BuildCombo(_ButtonType.Combo_4, StringTable2.GetText(101058), StringTable2.GetText(20303), 154, _
                    844, 50, labelX - 3, 60, "", 0, 0, 0)
                state.BeginRow()
                items(122) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(19281), "", 843, 0, 60, labelX + 118, _
                    35, "", 0, 0, 0, 0)
                items(123) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(40685), "", 842, 0, 60, labelX + 225, colsWidth, "", 0, 0, 0, 0)
                items(8) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(491459), StringTable2.GetText(296688), 288, 0, boxWidth - 33, _
                    labelX - 3, 36, "", 0, 0, 0, 0)
                state.EndRow()
                items(149) = state.BuildHeading(StringTable2.GetText(707090), 0, 0, 0)
                ' cellLeft is Position + 10, so the summary labels below are indented 10 from
                ' wherever the heading left Position.
                cellLeft = state.Position + 10
                rowCount = 6
                colCount = 6
                items(147) = state.BuildLabelTitle(StringTable2.GetText(707165), cellLeft, 0, 0, 0)
                state.BeginRow()
                items(150) = state.BuildLabelTitle(StringTable2.GetText(707190), cellLeft, 0, 0, 0)
                state.EndRow()
                items(148) = state.BuildLabelTitle(StringTable2.GetText(707223), cellLeft, 0, 0, 0)
                state.BeginRow()
                ' Three labels with one shared caption sit at cellLeft + 250, + 310 and + 350,
                ' forming a single row after the label at items(148).
                items(151) = state.BuildLabelTitle(StringTable2.GetText(707248), cellLeft + 250, 0, 0, 0)
                items(152) = state.BuildLabelTitle(StringTable2.GetText(707248), cellLeft + 310, 0, 0, 0)
                items(153) = state.BuildLabelTitle(StringTable2.GetText(707248), cellLeft + 350, 0, 0, 0)
                state.EndRow()
                items(154) = state.BuildLabelTitle(StringTable2.GetText(707283), cellLeft, 0, 0, 0)
                ' The grid writes 6 × 6 = 36 labels into consecutive slots 161 to 196, row by row.
                ' index advances once per cell and starts just above the hand-placed slots, which
                ' end at 158. Enlarging rowCount or colCount pushes index toward the array's upper
                ' bound of 220.
                index = 161
                Dim row, col As Integer
                For row = 1 To rowCount
                    cellLeft = state.Position
                    ' Column X: column 1 starts at Position, column 2 adds 120, and each later
                    ' column adds 100. Across the six columns this gives Position, +120, +220,
                    ' +320, +420 and +520.
                    For col = 1 To colCount
                        If col = 1 Then
                            cellLeft = state.Position
                        ElseIf col = 2 Then
                            cellLeft = cellLeft + 120
                        Else
                            cellLeft = cellLeft + 100
                        End If
                        ' Row 1 is the header: an empty corner cell, then five copies of one
                        ' caption. Each later row starts with a row caption, and its other five
                        ' cells use a different caption.
                        If row = 1 Then
                            If col = 1 Then
                                items(index) = state.BuildLabelTitle("", cellLeft, 0, 0, 0)
                            Else
                                items(index) = state.BuildLabelTitle(StringTable2.GetText(707248), cellLeft, 0, 0, 0)
                            End If
                        ElseIf col = 1 Then
                            items(index) = state.BuildLabelTitle(StringTable2.GetText(707283), cellLeft, 0, 0, 0)
                        Else
                            items(index) = state.BuildLabelTitle(StringTable2.GetText(707312), cellLeft, 0, 0, 0)
                        End If
                        ' Each row is opened after its first cell is built and closed after the
                        ' cell where col equals colCount. This keeps the first-outside pattern
                        ' used above, and EndRow fires wherever colCount says the row ends.
                        If col = 1 Then
                            state.BeginRow()
                        End If
                        If col = colCount Then
                            state.EndRow()
                        End If
                        index = index + 1
                    Next
                Next
                items(116) = state.FormatVertSpacer(15)
                items(117) = state.BuildLabel(StringTable2.GetText(707333), 0, 0, 0, 0)
                ' Push is called again with new numbers before each following heading-led section.
                ' The sections from items(23) onward are repeated call for call in case 397 at the
                ' same slots. The exceptions are the items(63) checkbox and the button line.
                state.Push(135, 400)
                items(37) = state.BuildHeading(StringTable2.GetText(707553), 0, 0, 0)
                items(14) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(572293), StringTable2.GetText(558068), 2339, _
                    2, 400, 0, 0, "", 0, 0)
                items(132) = state.BuildHeading(StringTable2.GetText(542204), 0, 0, 0)
                items(22) = state.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, _
                    200, 0, 0, "", 0, 0, 0)
                ' This Push uses two numbers, like the one before it, while the next two pass True
                ' as a third argument.
                state.Push(158, 180)
                items(38) = state.BuildHeading(StringTable2.GetText(611957), 0, 0, 0)
                items(23) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(612000), 0, _
                    1393, 487, 120, 0, 0, "", 0, 0, 0)
                items(100) = state.BuildSubHeading(StringTable2.GetText(612100), 0, 0, 0, 0)
                ' The five text boxes share the number 282 and zero geometry, and differ only in
                ' caption.
                items(24) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612177), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(25) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612210), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(26) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612243), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(27) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612276), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(28) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612309), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                state.Push(165, 120, True)
                items(54) = state.BuildHeading(StringTable2.GetText(707626), 0, 0, 0)
                items(61) = state.BuildCheckBox(StringTable2.GetText(707687), 1, 2355, 0, "", 0, 0)
                items(39) = state.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(30) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, _
                    278, 0, 0, 0, "", 0, 0, 0)
                items(31) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, _
                    285, 0, 0, 0, "", 0, 0, 0)
                items(40) = state.BuildHeading(StringTable2.GetText(707808), 0, 0, 0)
                items(66) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                items(67) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(614450), 1, 1504, _
                    176, 225, 0, 0, StringTable2.GetText(617126), 0, 0, 0)
                ' The X is Position + Adjustment - 3, both read at call time, so this label
                ' follows wherever the preceding lists left the state.
                items(68) = state.BuildLabelTitle(StringTable2.GetText(614514), state.Position + state.Adjustment - 3, 0, 0, 0)
                items(69) = state.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(28068), 1505, _
                    177, 300, 0, 0, "", 0, 0, 0)
                items(35) = state.BuildCheckBox(StringTable2.GetText(614589), 1, 178, 0, "", 0, 0)
                items(63) = state.BuildCheckBox(StringTable2.GetText(707857), 0, 2360, 0, "", 0, 0)
                items(41) = state.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' The first list in this group passes 2 as its third argument and the following
                ' eight pass 0. All nine share 1607 and 190.
                items(44) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(579588), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(45) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(707954), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(46) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(707997), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(49) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708044), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(50) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708097), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(47) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(617274), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(48) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(617283), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(55) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708120), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(56) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708139), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                state.Push(165, 80, True)
                items(101) = state.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                items(102) = state.BuildCheckBox(StringTable2.GetText(708158), 1, 2356, 0, "", 0, 0)
                ' FormatButtonLine receives the items array itself along with 85, so every slot
                ' stored before this call is already present in the array it is given. The second
                ' call uses 87 and runs after items(103) exists.
                items(84) = state.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 85, items, 0, 0, 0, 1, 1, 0, 0, 0)
                items(103) = state.BuildCheckBox(StringTable2.GetText(708263), 0, 2357, 0, "", 0, 0)
                items(86) = state.FormatButtonLine(_ButtonType.ButtonBarChart2_72, 87, items, 0, 0, 0, 1, 1, 0, 0, 0)
                ' The -15 spacer comes before the three closing labels, the same arrangement case
                ' 397 uses at its end.
                items(158) = state.FormatVertSpacer(-15)
                items(155) = state.BuildLabelTitle(StringTable2.GetText(708334), 0, 0, 0, 0)
                items(156) = state.BuildLabelTitle(StringTable2.GetText(708544), 0, 0, 0, 0)
                items(157) = state.BuildLabelTitle(StringTable2.GetText(708766), 0, 0, 0, 0)
                items(104) = state.BuildHeading(StringTable2.GetText(553982), 0, 0, 0)
                items(118) = state.BuildCheckBox(StringTable2.GetText(708952), 1, 2358, 0, "", 0, 0)
                items(52) = state.BuildCheckBox(StringTable2.GetText(709065), 0, 2359, 0, "", 0, 0)
            ' A smaller page of 151 slots (0 to 150). Its fixed slots are filled in a single flow
            ' with no BeginRow or BeginColumns framing, and it reuses many of case 393's captions
            ' and numbers.
            Case 397
                title = StringTable2.GetText(615048)
                itemCount = 150
                ReDim items(itemCount)
                ' Unlike case 393's first Push, this one passes only two numbers.
                state.Push(140, 410)
                items(100) = state.BuildHeading(StringTable2.GetText(709168), 0, 0, 0)
                items(1) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(574025), StringTable2.GetText(539593), 2340, _
                    3, 0, 0, 0, "", 0, 0)
                items(101) = state.BuildHeading(StringTable2.GetText(709239), 0, 0, 0)
                items(2) = state.BuildVarsTextBox(_ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(548233), StringTable2.GetText(558068), 2361, _
                    2, 0, 0, 0, "", 0, 0)
                items(102) = state.BuildHeading(StringTable2.GetText(542204), 0, 0, 0)
                items(3) = state.BuildSingleVarBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, _
                    200, 0, 0, "", 0, 0, 0)
                items(103) = state.BuildHeading(StringTable2.GetText(683617), 0, 0, 0)
                ' This is the same checked list as case 393's items(129), except that it passes 6
                ' instead of 8 and uses zero geometry.
                items(4) = state.BuildCheckedList(_ButtonType.CheckedListBox_102, StringTable2.GetText(706717), StringTable2.GetText(706740), 1544, 2341, _
                    6, 0, 0, 0, "", 0, 0)
                items(104) = state.BuildHeading(StringTable2.GetText(709294), 0, 0, 0)
                items(5) = state.BuildCheckBox(StringTable2.GetText(709335), 0, 2362, 0, _
                    StringTable2.GetText(709487), 0, 0)
                items(6) = state.BuildOption(StringTable2.GetText(709528), StringTable2.GetText(635565), 2363, 0, _
                    0, 0, "", 0, 0, 0)
                items(105) = state.FormatVertSpacer(5)
                items(106) = state.BuildSubHeading(StringTable2.GetText(587129), 0, 0, 0, 0)
                items(7) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(573239), 0, 1546, _
                    2364, 150, 0, 0, "", 0, 0, 0)
                items(8) = state.BuildCheckBox(StringTable2.GetText(709563), 1, 2366, 0, "", 0, 0)
                state.Push(158, 180)
                items(107) = state.BuildHeading(StringTable2.GetText(611957), 0, 0, 0)
                items(23) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(612000), 0, _
                    1393, 487, 120, 0, 0, "", 0, 0, 0)
                items(108) = state.BuildSubHeading(StringTable2.GetText(612100), 0, 0, 0, 0)
                items(24) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612177), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(25) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612210), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(26) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612243), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(27) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612276), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(28) = state.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(612309), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                state.Push(165, 120, True)
                items(109) = state.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(30) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, _
                    278, 0, 0, 0, "", 0, 0, 0)
                items(31) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, _
                    285, 0, 0, 0, "", 0, 0, 0)
                items(110) = state.BuildHeading(StringTable2.GetText(707808), 0, 0, 0)
                items(66) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                items(67) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(614450), 1, 1504, _
                    176, 225, 0, 0, StringTable2.GetText(617126), 0, 0, 0)
                items(68) = state.BuildLabelTitle(StringTable2.GetText(614514), state.Position + state.Adjustment - 3, 0, 0, 0)
                items(69) = state.BuildCombo(_ButtonType.Combo_4, "", StringTable2.GetText(28068), 1505, _
                    177, 300, 0, 0, "", 0, 0, 0)
                items(35) = state.BuildCheckBox(StringTable2.GetText(614589), 1, 178, 0, "", 0, 0)
                ' This matches case 393's items(63) except for the second argument, which is 1
                ' here and 0 there.
                items(63) = state.BuildCheckBox(StringTable2.GetText(707857), 1, 2360, 0, "", 0, 0)
                items(112) = state.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                items(44) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(579588), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(45) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(707954), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(46) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(707997), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(49) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708044), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(50) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708097), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(47) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(617274), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(48) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(617283), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(55) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708120), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                items(56) = state.BuildList(_ButtonType.List_1, StringTable2.GetText(708139), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                state.Push(165, 80, True)
                items(113) = state.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                items(10) = state.BuildCheckBox(StringTable2.GetText(709715), 1, 2365, 0, "", 0, 0)
                ' This uses ButtonBarChart1_71 where case 393 uses ButtonBarChart2_72, and it is
                ' the only button line on this page.
                items(84) = state.FormatButtonLine(_ButtonType.ButtonBarChart1_71, 85, items, 0, 0, 0, 1, 1, 0, 0, 0)
                items(114) = state.FormatVertSpacer(-15)
                items(115) = state.BuildLabelTitle(StringTable2.GetText(709756), 0, 0, 0, 0)
                items(116) = state.BuildLabelTitle(StringTable2.GetText(708544), 0, 0, 0, 0)
                items(117) = state.BuildLabelTitle(StringTable2.GetText(708766), 0, 0, 0, 0)
        End Select

    End Sub

    ''' <summary>
    ''' Places one row of labels, appending the same StringTable2 suffix to each caption and storing
    ''' them at consecutive slots from startIndex. widths needs at least as many entries as labels,
    ''' because each label reads the width at its own position.
    ''' </summary>
    Private Sub BuildLabelRow(ByRef startIndex As Integer, ByVal widths() As Integer, ByVal labels() As String, ByRef state As ButtonFactory.LayoutState, ByRef items() As String)
        Dim suffix As String = StringTable2.GetText(619016)
        Dim index As Integer
        Dim lefts() As Integer
        Dim count As Integer
        count = labels.Length
        index = 0
        ' Each left is a running total that includes the label's own width, so the first label
        ' starts at widths(0), not at 0. For example, widths {100, 60, 80} give lefts {100, 160,
        ' 240}.
        ReDim lefts(count)
        lefts(0) = widths(0)
        Dim i As Integer
        For i = 1 To count - 1
            lefts(i) = lefts(i - 1) + widths(i)
        Next i
        Dim j As Integer
        For j = 0 To count - 1
            index = startIndex + j
            ' The first label is built before BeginRow and the rest inside the row, with EndRow
            ' after the loop. This is the same order BuildPage uses for its rows.
            If j = 1 Then
                state.BeginRow()
            End If
            items(index) = state.BuildLabelTitle(labels(j) & suffix, lefts(j), 0, 0, 0)
        Next j
        state.EndRow()
        ' index holds the last slot written, so startIndex becomes startIndex + count and the next
        ' call can continue from there. With startIndex 10 and three labels, the method returns
        ' 13.
        startIndex = index + 1
    End Sub
End Module
End Namespace
