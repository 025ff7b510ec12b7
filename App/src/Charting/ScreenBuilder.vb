' Builds the item strings for a set of chart option screens, choosing the layout by procedure
' number. BuildScreen sets the title and item count, reallocates the caller's string array, and
' then fills chosen slots with the results of ButtonFactory.LayoutState builder calls. Every
' builder call goes through the shared oLayout. Many later arguments are computed from its
' Position and Adjustment at the moment of the call, so the order of the calls matters as well as
' their arguments. AddTableRow turns one row of cell texts into consecutive label items with
' cumulative left offsets, and advances a slot index held by the caller. Only procedures 164, 165
' and 166 produce content; the other listed cases leave every argument as it was.
Namespace Charting
Partial Module ScreenBuilder

    ''' <summary>
    ''' All five parameters are ByRef. A matching case overwrites sTitle, nItemCount and asItems,
    ''' while nProcedure is only read and passed on to BuildLayoutCode. oLayout is ByRef, so the
    ''' changes the builder calls make to it reach the caller even if LayoutState is a structure.
    ''' Each case assigns array slots by explicit index, so a slot can be rearranged without
    ''' touching the others, as long as the index stays within the case's item count.
    ''' </summary>
    Public Sub BuildScreen(ByRef nProcedure As Integer, ByRef sTitle As String, ByRef nItemCount As Integer, ByRef asItems() As String, ByRef oLayout As ButtonFactory.LayoutState)

        ' There is no Case Else. A procedure number outside the listed cases returns without
        ' changing the title, the count, the array or the layout state.
        Select Case nProcedure

            ' Cases 161, 162 and 163 have empty bodies, so for these numbers the caller gets its
            ' arguments back unchanged, including any array it passed in.
            Case 161

            Case 162

            Case 163

            Case 164
                ' This is the base value for the Push calls in this case. Later groups push 135 +
                ' 23 = 158 and 135 + 30 = 165, and one group returns to 135 itself. Changing the
                ' constant therefore moves all of those groups together.
                Const nFirstTextBox As Integer = 135
                Dim nTemp, nTemp2 As Integer
                ' n3 and n4 are set once, further down, and hold the left edges used by every
                ' two-column check box group in this case.
                Dim n3, n4, nTemp4, nTemp5 As Integer
                Dim nactivetextnumeric, nmax As Integer
                ' sTable starts out as Nothing. VB string concatenation treats a Nothing operand
                ' as an empty string, so the first append in the triangle loop below yields just
                ' the appended text.
                Dim sTable As String
                Dim nRow, nCol As Integer

                sTitle = ResourceStrings.GetString(610274)
                ' nItemCount is the highest slot index, not the number of elements. ReDim
                ' asItems(151) creates slots 0 through 151, and 151 is the largest index this case
                ' writes. A new item must use an index in that range, or the count must be raised,
                ' otherwise the assignment throws IndexOutOfRangeException.
                nItemCount = 151
                ' ReDim without Preserve throws away whatever the caller's array held. Every slot
                ' this case does not assign is Nothing on return, and callers see only this
                ' screen's items.
                ReDim asItems(nItemCount)
                ' Opens the first group with the base constant. This three-argument form with True
                ' is used again for later groups; other groups use two- or four-argument forms, so
                ' several Push signatures are involved.
                oLayout.Push(nFirstTextBox, 420, True)

                ' The label is formatted once through FormatRange and passed into the plot command
                ' below as its sLabel argument.
                Dim sLabel As String = oLayout.FormatRange(ResourceStrings.GetString(610381), "")

                ' Items are built in the sequence of these calls but stored in scattered slots,
                ' for example 110, 111, 146, 147, 148 and 124. The index and the call order are
                ' independent: moving a call changes the layout state it sees even if its slot
                ' stays the same.
                asItems(110) = oLayout.BuildPlotCommand(ResourceStrings.GetString(571469), 0, 1531, 2300, sLabel, 143, 185)
                asItems(111) = oLayout.BuildHeading(ResourceStrings.GetString(610529), 0, 0, 0)
                ' nTemp and nTemp2 feed two places. They become the default texts of the two combo
                ' boxes ("2" and "2"), and they are passed to BuildLayoutCode for slot 112. The
                ' preselected combo values and the layout code therefore start from the same
                ' numbers, and changing one value changes both uses. Case 166 uses 3 and 1
                ' instead.
                nTemp = 2
                nTemp2 = 2
                ' The second argument of BuildLabelTitle is the left offset; AddTableRow passes
                ' its cumulative lefts in the same position. Here it is a fixed 82, and the title
                ' in the row that follows uses 186.
                asItems(146) = oLayout.BuildLabelTitle(ResourceStrings.GetString(121035), 82, 0, 0, 0)
                oLayout.BeginRow()
                asItems(147) = oLayout.BuildLabelTitle(ResourceStrings.GetString(121240), 186, 0, 0, 0)
                oLayout.EndRow()
                asItems(148) = oLayout.BuildLabel(ResourceStrings.GetString(64366), 0, 0, 0, 0)
                oLayout.BeginRow()
                asItems(124) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, "", CStr(nTemp), 1538, 2329, 68, 80, 5, "", 0, 0, 0)
                oLayout.BeginRow()
                asItems(149) = oLayout.BuildLabelTitle(ResourceStrings.GetString(610556), 163, 0, 0, 0)
                asItems(125) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, "", CStr(nTemp2), 1538, 2330, 68, 184, 5, "", 0, 0, 0)
                oLayout.EndRow()

                ' A spacer of 10 is stored as its own item in slot 126, like every
                ' FormatVertSpacer result in this method, so spacers take array slots just as
                ' controls do.
                asItems(126) = oLayout.FormatVertSpacer(10)

                asItems(150) = oLayout.BuildLabelTitle(ResourceStrings.GetString(610559), 0, 0, 0, 0)
                oLayout.BeginRow()
                asItems(151) = oLayout.BuildLabelTitle(ResourceStrings.GetString(610618), 320, 0, 0, 0)
                oLayout.EndRow()

                ' Slot 112 is built from a layout code that depends on this procedure number and
                ' on nTemp and nTemp2 (164, 2, 2 here). The other values passed are fixed numbers.
                asItems(112) = oLayout.ToRowString("", ButtonFactory.BuildLayoutCode(nProcedure, nTemp, nTemp2), 2299, "", 600, 0, 3, 435, 0, 0)
                asItems(127) = oLayout.BuildHeading(ResourceStrings.GetString(610750), 0, 0, 0)

                ' This block and the one that starts with slot 1 below build the same sequence.
                ' Each has a variables box, a check box, a title, a second variables box, a title,
                ' a list, a combo, a row of two text boxes and a final text box. They differ in
                ' resource strings, in slots (6/92/95/7/12/93/10/122/123/8 here and
                ' 1/90/94/2/11/91/5/120/121/3 below) and in a few numbers (154, 157, 153 here;
                ' 156, 158, 159 there).
                asItems(6) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(610805), ResourceStrings.GetString(539593), 154, 2, 0, 0, 0, "", 0, 0)
                ' The left argument is Position + Adjustment, read from the layout state right
                ' after the variables box has been built. Moving this line to a different place
                ' changes the number passed.
                asItems(92) = oLayout.BuildCheckBox(ResourceStrings.GetString(610838), 0, 157, oLayout.Position + oLayout.Adjustment, ResourceStrings.GetString(610927), 0, 0)
                ' The titles and combos that follow a control in these groups take Position +
                ' Adjustment - 3. The check box just above uses the same sum without the -3.
                asItems(95) = oLayout.BuildLabelTitle(ResourceStrings.GetString(610960), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(7) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, "", ResourceStrings.GetString(558068), 153, 2, 0, 0, 0, "", 0, 0)
                asItems(12) = oLayout.BuildLabelTitle(ResourceStrings.GetString(611073), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                ' The list box passes Position + 10 and Adjustment - 10 as two separate arguments
                ' instead of their sum. Both are read at the time of the call.
                asItems(93) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1502, 152, 330, oLayout.Position + 10, oLayout.Adjustment - 10, ResourceStrings.GetString(611156), 0, 0, 0)
                asItems(10) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(101058), ResourceStrings.GetString(20303), 154, 845, 50, oLayout.Position + oLayout.Adjustment - 3, 60, "", 0, 0, 0)

                oLayout.BeginRow()
                ' The two text boxes in this row take fixed values (291 and 471) where the text
                ' box after the row computes its value from Position and Adjustment. As a result,
                ' the row stays at those values wherever the layout state stands. The mirrored
                ' group below repeats 291 and 471 exactly.
                asItems(122) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(74401), "", 843, 0, 100, 291, 67, "", 0, 0, 0, 0)
                asItems(123) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(40685), "", 842, 0, 100, 471, 48, "", 0, 0, 0, 0)
                oLayout.EndRow()
                asItems(8) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(491459), ResourceStrings.GetString(611191), 288, 0, 414, oLayout.Position + oLayout.Adjustment - 3, 36, "", 0, 0, 0, 0)

                ' A spacer of 15 separates the two mirrored groups and occupies slot 96.
                asItems(96) = oLayout.FormatVertSpacer(15)

                ' This is the second of the two mirrored groups; it follows the same call order as
                ' the first, so changes to one layout usually need the same change here.
                asItems(1) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(611198), ResourceStrings.GetString(539593), 156, 2, 0, 0, 0, "", 0, 0)
                asItems(90) = oLayout.BuildCheckBox(ResourceStrings.GetString(611237), 0, 158, oLayout.Position + oLayout.Adjustment, ResourceStrings.GetString(611332), 0, 0)
                asItems(94) = oLayout.BuildLabelTitle(ResourceStrings.GetString(611365), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(2) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, "", ResourceStrings.GetString(558068), 159, 2, 0, 0, 0, "", 0, 0)
                asItems(11) = oLayout.BuildLabelTitle(ResourceStrings.GetString(611073), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)

                asItems(91) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1502, 152, 330, oLayout.Position + 10, oLayout.Adjustment - 10, ResourceStrings.GetString(611484), 0, 0, 0)
                asItems(5) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(101058), ResourceStrings.GetString(20303), 154, 845, 50, oLayout.Position + oLayout.Adjustment - 3, 60, "", 0, 0, 0)

                oLayout.BeginRow()
                asItems(120) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(74401), "", 843, 0, 100, 291, 67, "", 0, 0, 0, 0)
                asItems(121) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(40685), "", 842, 0, 100, 471, 48, "", 0, 0, 0, 0)
                oLayout.EndRow()
                asItems(3) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(491459), ResourceStrings.GetString(611191), 288, 0, 414, oLayout.Position + oLayout.Adjustment - 3, 36, "", 0, 0, 0, 0)

                asItems(132) = oLayout.BuildHeading(ResourceStrings.GetString(542204), 0, 0, 0)
                ' The single variable box passes 140 and 200 as fixed numbers. The eight boxes
                ' built later in this case pass 180 and 0 instead.
                asItems(22) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(542257), ResourceStrings.GetString(539869), 140, 200, 0, 0, "", 0, 0, 0)
                asItems(133) = oLayout.BuildHeading(ResourceStrings.GetString(611517), 0, 0, 0)

                ' Builds a triangular list text from the numbers 14 to 21. The outer loop runs
                ' nRow from 7 down to 0, and the inner loop walks nCol from 7 down to 7 - nRow.
                ' The first group is 21, 20, ..., 14 (eight entries), the next is 21 to 15
                ' (seven), and the last is 21 alone. That gives 36 entries in 8 groups. These
                ' numbers equal the slot indices 14 to 21 of the eight single variable boxes built
                ' below.
                Dim aTestNames As String() = {CStr(14), CStr(15), CStr(16), CStr(17), CStr(18), CStr(19), CStr(20), CStr(21)}
                For nRow = 7 To 0 Step -1
                    For nCol = 7 To 7 - nRow Step -1
                        ' Each entry is followed by one resource separator string. The group
                        ' separator is appended after the inner loop finishes, so every group,
                        ' including the one-entry group, ends with it.
                        sTable = sTable & aTestNames(nCol) & ResourceStrings.GetString(50052)
                    Next nCol
                    sTable = sTable & ResourceStrings.GetString(37146)
                Next nRow
                ' Concatenating the Integer 0 converts it to the text "0", which is appended after
                ' the last group separator and ends the list text.
                sTable = sTable & 0

                ' The triangular text goes through FormatRange before being passed as the list box
                ' content. The second-to-last positional argument is Adjustment + 60, read at this
                ' moment. Cases 165 and 166 rebuild the same text with the same loop.
                asItems(9) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(611570), 0, 1506, 179, 50, 0, oLayout.Adjustment + 60, oLayout.FormatRange(sTable, ""), 0, 0, 0)

                asItems(13) = oLayout.FormatVertSpacer(10)
                ' SetMargins receives the current Adjustment as its first argument, so the margin
                ' is taken from the state as it stands after the spacer in slot 13. Moving the
                ' spacer would change the value passed.
                oLayout.SetMargins(oLayout.Adjustment, 200)

                ' Eight single variable boxes fill slots 14 to 21 in order. All pass the same
                ' resource and 180, and differ only in their label strings. Cases 165 and 166
                ' build the identical block in the same slots.
                asItems(14) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611629), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(15) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611670), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(16) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611711), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(17) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611752), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(18) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611793), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(19) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611834), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(20) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611875), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(21) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611916), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)

                ' Starts the next group at 135 + 23 = 158 with the two-argument Push, without the
                ' True flag used for other groups.
                oLayout.Push(nFirstTextBox + 23, 140)

                asItems(134) = oLayout.BuildHeading(ResourceStrings.GetString(611957), 0, 0, 0)
                ' The third argument is a resource string converted with CInt. If that string is
                ' not numeric, CInt throws InvalidCastException and no screen is produced. This is
                ' the only place in the method that converts a resource string to a number.
                asItems(23) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(612000), CInt(ResourceStrings.GetString(5584)), 170, 280, 140, 0, 0, "", 0, 0, 0)
                asItems(75) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(612049), ResourceStrings.GetString(175844), 632, 1526, 0, 0, 0, "", 0, 0, 0)
                asItems(100) = oLayout.BuildSubHeading(ResourceStrings.GetString(612100), 0, 0, 0, 0)

                ' Five text boxes fill slots 24 to 28. They differ only in their label resources;
                ' all pass 282 and zeros for the remaining numbers.
                asItems(24) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612177), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(25) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612210), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(26) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612243), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(27) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612276), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(28) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612309), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                ' This Push uses the four-argument form with -3 and True. Case 165 calls Push(120,
                ' 110, True) at the same point, without the -3.
                oLayout.Push(120, 110, -3, True)

                asItems(138) = oLayout.BuildHeading(ResourceStrings.GetString(599381), 0, 0, 0)
                asItems(61) = oLayout.BuildCheckBox(ResourceStrings.GetString(581994), 0, 160, 0, "", 0, 0)
                asItems(145) = oLayout.BuildHeading(ResourceStrings.GetString(612342), 0, 0, 0)

                ' nmax is the height passed to the spacers before each of the three two-column
                ' check box groups (slots 101, 102 and 103). Changing it changes all three gaps
                ' together.
                nmax = 5
                nactivetextnumeric = 23
                asItems(74) = oLayout.BuildCheckBox(ResourceStrings.GetString(612379), 1, 161, 0, oLayout.FormatRange(ResourceStrings.GetString(612424), ""), 0, 0)

                ' n3 is taken once, from Position right after the check box in slot 74, plus 27.
                ' It is reused for every later group, including groups built after further Push
                ' calls, so all of them share this left edge even when Position has moved on. For
                ' example, with Position 100, n3 = 127 and n4 = 127 + 180 = 307.
                n3 = oLayout.Position + 27
                n4 = n3 + 180

                nTemp4 = n4 + 135

                nTemp5 = nTemp4 + 150

                asItems(101) = oLayout.FormatVertSpacer(nmax)

                ' Two-column group. The first four check boxes pass n3 as their left argument.
                ' After MarkColumnTop and NextColumn, SetLeft(n4) moves the left edge and the next
                ' four pass 0. EndColumns closes the group. The two later groups of this kind
                ' repeat this exact call sequence.
                oLayout.BeginColumns()

                ' The first check box passes 1 as its second argument and the other three pass 0.
                ' All eight in this group share 162.
                asItems(52) = oLayout.BuildCheckBox(ResourceStrings.GetString(471900), 1, 162, n3, "", 0, 0)
                asItems(53) = oLayout.BuildCheckBox(ResourceStrings.GetString(612491), 0, 162, n3, "", 0, 0)
                asItems(54) = oLayout.BuildCheckBox(ResourceStrings.GetString(612526), 0, 162, n3, "", 0, 0)
                asItems(55) = oLayout.BuildCheckBox(ResourceStrings.GetString(612557), 0, 162, n3, "", 0, 0)

                oLayout.MarkColumnTop()
                oLayout.NextColumn()
                oLayout.SetLeft(n4)

                asItems(56) = oLayout.BuildCheckBox(ResourceStrings.GetString(612594), 0, 162, 0, "", 0, 0)
                asItems(57) = oLayout.BuildCheckBox(ResourceStrings.GetString(612669), 0, 162, 0, "", 0, 0)
                asItems(58) = oLayout.BuildCheckBox(ResourceStrings.GetString(612718), 0, 162, 0, "", 0, 0)
                asItems(59) = oLayout.BuildCheckBox(ResourceStrings.GetString(612775), 0, 162, 0, "", 0, 0)

                oLayout.EndColumns()
                ' ResetIndent follows only this first column group; the spacer of 10 in slot 104
                ' comes after it.
                oLayout.ResetIndent()
                asItems(104) = oLayout.FormatVertSpacer(10)

                asItems(64) = oLayout.BuildCheckBox(ResourceStrings.GetString(612820), 0, 163, 0, oLayout.FormatRange(ResourceStrings.GetString(612859), ""), 0, 0)

                asItems(102) = oLayout.FormatVertSpacer(nmax)

                oLayout.BeginColumns()

                ' Same two-column layout as the first group, with 174 on all eight check boxes.
                ' Here all four boxes in the left column pass 1, and the right column passes 0.
                asItems(66) = oLayout.BuildCheckBox(ResourceStrings.GetString(471900), 1, 174, n3, "", 0, 0)
                asItems(67) = oLayout.BuildCheckBox(ResourceStrings.GetString(612491), 1, 174, n3, "", 0, 0)
                asItems(68) = oLayout.BuildCheckBox(ResourceStrings.GetString(612526), 1, 174, n3, "", 0, 0)
                asItems(69) = oLayout.BuildCheckBox(ResourceStrings.GetString(612557), 1, 174, n3, "", 0, 0)

                oLayout.MarkColumnTop()
                oLayout.NextColumn()
                oLayout.SetLeft(n4)

                asItems(70) = oLayout.BuildCheckBox(ResourceStrings.GetString(612594), 0, 174, 0, "", 0, 0)
                asItems(71) = oLayout.BuildCheckBox(ResourceStrings.GetString(612669), 0, 174, 0, "", 0, 0)
                asItems(72) = oLayout.BuildCheckBox(ResourceStrings.GetString(612718), 0, 174, 0, "", 0, 0)
                asItems(73) = oLayout.BuildCheckBox(ResourceStrings.GetString(612775), 0, 174, 0, "", 0, 0)

                oLayout.EndColumns()
                asItems(144) = oLayout.BuildHeading(ResourceStrings.GetString(612918), 0, 0, 0)

                ' This run of check boxes mixes left arguments. Those passing n3 reuse the column
                ' edge computed earlier, and those passing 0 leave the left to the layout state.
                ' Three of them (slots 60, 63 and 89) also carry a resource string in their fifth
                ' argument.
                asItems(60) = oLayout.BuildCheckBox(ResourceStrings.GetString(612971), 1, 164, 0, ResourceStrings.GetString(613117), 0, 0)
                asItems(37) = oLayout.BuildCheckBox(ResourceStrings.GetString(613152), 1, 165, n3, "", 0, 0)
                asItems(40) = oLayout.BuildCheckBox(ResourceStrings.GetString(613203), 1, 166, n3, "", 0, 0)
                asItems(65) = oLayout.BuildCheckBox(ResourceStrings.GetString(613316), 1, 168, n3, "", 0, 0)
                asItems(62) = oLayout.BuildCheckBox(ResourceStrings.GetString(613359), 1, 169, n3, "", 0, 0)
                asItems(63) = oLayout.BuildCheckBox(ResourceStrings.GetString(613424), 0, 191, 0, ResourceStrings.GetString(613549), 0, 0)

                asItems(97) = oLayout.BuildCheckBox(ResourceStrings.GetString(613576), 1, 192, n3, "", 0, 0)

                asItems(98) = oLayout.BuildCheckBox(ResourceStrings.GetString(613619), 0, 193, n3, "", 0, 0)
                asItems(99) = oLayout.BuildCheckBox(ResourceStrings.GetString(613716), 0, 170, n3, "", 0, 0)
                asItems(36) = oLayout.BuildCheckBox(ResourceStrings.GetString(613777), 0, 171, 0, "", 0, 0)
                asItems(89) = oLayout.BuildCheckBox(ResourceStrings.GetString(613828), 0, 172, 0, ResourceStrings.GetString(613968), 0, 0)

                ' The combo's left is Position + 23, read after the check box run. The label in
                ' the row right after it uses a fixed 238.
                asItems(32) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(548435), ResourceStrings.GetString(5746), 1602, 182, 60, oLayout.Position + 23, 118, "", 0, 0, 0)
                oLayout.BeginRow()

                asItems(42) = oLayout.BuildLabel(ResourceStrings.GetString(29083), 238, 0, 0, 0)

                oLayout.EndRow()
                asItems(41) = oLayout.BuildCheckBox(ResourceStrings.GetString(613987), 0, 173, 0, ResourceStrings.GetString(614064), 0, 0)

                ' A negative value (-10) is passed to FormatVertSpacer, as it is elsewhere with
                ' -15 and -6. The result still occupies a slot (106).
                asItems(106) = oLayout.FormatVertSpacer(-10)

                ' Column group of six titles. The first three take Position + 23, evaluated on
                ' each call. The second column is moved with SetLeft(300), a fixed value, not n4.
                oLayout.BeginColumns()
                asItems(116) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614137), oLayout.Position + 23, 0, 0, 0)
                asItems(128) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614178), oLayout.Position + 23, 0, 0, 0)
                asItems(129) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614249), oLayout.Position + 23, 0, 0, 0)

                oLayout.MarkColumnTop()
                oLayout.NextColumn()
                oLayout.SetLeft(300)

                asItems(130) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614280), 0, 0, 0, 0)
                asItems(131) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614297), 0, 0, 0, 0)
                asItems(141) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614328), 0, 0, 0, 0)

                oLayout.EndColumns()
                asItems(105) = oLayout.BuildSubHeading(ResourceStrings.GetString(614343), 0, 0, 0, 0)

                asItems(4) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(13119), ResourceStrings.GetString(540441), 51, 52, 90, 0, 50, "", 0, 0, 0)

                ' Returns to the base constant with the three-argument Push, like the first group
                ' of this case.
                oLayout.Push(nFirstTextBox, 120, True)

                asItems(135) = oLayout.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
                asItems(30) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                asItems(31) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)

                asItems(136) = oLayout.BuildHeading(ResourceStrings.GetString(614374), 0, 0, 0)
                asItems(33) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                ' This list box and its title, combo and check box (slots 33, 34, 38, 39 and 35)
                ' are built with the same numbers in all three cases (91, 175; 1504, 176, 225;
                ' 1505, 177, 300; 178). Only the resource strings and slots differ.
                asItems(34) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614450), 1, 1504, 176, 225, 0, 0, ResourceStrings.GetString(614479), 0, 0, 0)
                asItems(38) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614514), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(39) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, "", ResourceStrings.GetString(28068), 1505, 177, 300, 0, 0, "", 0, 0, 0)
                asItems(35) = oLayout.BuildCheckBox(ResourceStrings.GetString(614589), 1, 178, 0, "", 0, 0)
                asItems(137) = oLayout.BuildHeading(ResourceStrings.GetString(544322), 0, 0, 0)
                ' SetIndent(200) is applied just before BeginColumns. The list boxes that follow
                ' all pass 1607 and 190 and differ in label and in their third argument (2, 4, 3,
                ' 6, 6, 7, 0).
                oLayout.SetIndent(200)
                oLayout.BeginColumns()

                asItems(44) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(579588), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(45) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(596229), 4, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                oLayout.BeginRow()
                ' The check box sits in its own row between the list boxes, with a fixed left of
                ' 370.
                asItems(43) = oLayout.BuildCheckBox(ResourceStrings.GetString(614660), 0, 483, 370, "", 0, 0)
                oLayout.EndRow()

                asItems(46) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614731), 3, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(47) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614764), 6, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(48) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614823), 6, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(49) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(544457), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(50) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614888), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                ' Last group of the case, at 135 + 30 = 165.
                oLayout.Push(nFirstTextBox + 30, 80, True)

                asItems(88) = oLayout.BuildHeading(ResourceStrings.GetString(541470), 0, 0, 0)
                ' The third two-column check box group follows, using 184 throughout. It reuses n3
                ' and n4 from the earlier section, not values computed from the current Position.
                asItems(29) = oLayout.BuildCheckBox(ResourceStrings.GetString(614929), 0, 183, 0, oLayout.FormatRange(ResourceStrings.GetString(614950), ""), 0, 0)
                asItems(103) = oLayout.FormatVertSpacer(nmax)
                oLayout.BeginColumns()

                asItems(76) = oLayout.BuildCheckBox(ResourceStrings.GetString(471900), 1, 184, n3, "", 0, 0)
                asItems(77) = oLayout.BuildCheckBox(ResourceStrings.GetString(612491), 0, 184, n3, "", 0, 0)
                asItems(78) = oLayout.BuildCheckBox(ResourceStrings.GetString(612526), 0, 184, n3, "", 0, 0)
                asItems(79) = oLayout.BuildCheckBox(ResourceStrings.GetString(612557), 0, 184, n3, "", 0, 0)

                oLayout.MarkColumnTop()
                oLayout.NextColumn()
                oLayout.SetLeft(n4)

                asItems(80) = oLayout.BuildCheckBox(ResourceStrings.GetString(612594), 0, 184, 0, "", 0, 0)
                asItems(81) = oLayout.BuildCheckBox(ResourceStrings.GetString(612669), 0, 184, 0, "", 0, 0)
                asItems(82) = oLayout.BuildCheckBox(ResourceStrings.GetString(612718), 0, 184, 0, "", 0, 0)
                asItems(83) = oLayout.BuildCheckBox(ResourceStrings.GetString(612775), 0, 184, 0, "", 0, 0)

                oLayout.EndColumns()
                asItems(86) = oLayout.BuildSubHeading(ResourceStrings.GetString(554056), 0, 0, 0, 0)

                ' FormatButtonLine receives the array itself, as filled up to this point. Slots 87
                ' and 118 are assigned after this call and are still Nothing when the array is
                ' passed; its result is stored in slot 84.
                asItems(84) = oLayout.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 85, asItems, 0, 0, 0, 1, 1, 0, 0, 0)

                asItems(87) = oLayout.FormatVertSpacer(-15)

                ' The final check box passes Position + 11 as its left, read after the spacer of
                ' -15 in slot 87.
                asItems(118) = oLayout.BuildCheckBox(ResourceStrings.GetString(615009), 1, 297, oLayout.Position + 11, "", 0, 0)

            Case 165
                ' In VB each Case body is its own block scope. This case can therefore declare
                ' nFirstTextBox, n3, n4, nRow, nCol, sTable and aTestNames again, independently of
                ' case 164.
                Const nFirstTextBox As Integer = 135
                Dim n3, n4 As Integer
                Dim nRow, nCol As Integer

                sTitle = ResourceStrings.GetString(615048)
                ' Slots 0 to 447 are created. The 56 table rows below write 5 slots each starting
                ' at 132, filling 132 to 411, and the other items use lower slot numbers. Nothing
                ' reaches 447.
                nItemCount = 447
                ReDim asItems(nItemCount)
                ' This Push passes -1 before True, a four-argument form that differs from the
                ' first Push of cases 164 and 166.
                oLayout.Push(nFirstTextBox, 420, -1, True)
                asItems(32) = oLayout.BuildHeading(ResourceStrings.GetString(615139), 0, 0, 0)

                ' Nine column spacer strings, at lefts 132, 167, ..., 412: each is 35 further than
                ' the one before, and 35 wide.
                Dim sA1 = BuildColumnSpacer(132, 35, False)
                Dim sA2 = BuildColumnSpacer(167, 35, False)
                Dim sA3 = BuildColumnSpacer(202, 35, False)
                Dim sA4 = BuildColumnSpacer(237, 35, False)
                Dim sA5 = BuildColumnSpacer(272, 35, False)
                Dim sA6 = BuildColumnSpacer(307, 35, False)
                Dim sA7 = BuildColumnSpacer(342, 35, False)
                Dim sA8 = BuildColumnSpacer(377, 35, False)
                Dim sA9 = BuildColumnSpacer(412, 35, False)

                Dim s2 = ResourceStrings.GetString(615164)
                Dim s1 = ResourceStrings.GetString(615181)

                ' Each of the nine row texts leaves out exactly one spacer: row 0 omits sA1, row 1
                ' omits sA2, and so on down to row 8, which omits sA9. This gives a diagonal
                ' pattern. Rows 0 to 4 and row 8 also start with s1 or s2 (row 0 with an extra
                ' resource string first), while rows 5, 6 and 7 start directly with spacers.
                Dim sObjectHA0text = ResourceStrings.GetString(615198) & s2 & s1 & sA2 & sA3 & sA4 & sA5 & sA6 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA1text = s1 & sA1 & sA3 & sA4 & sA5 & sA6 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA2text = s2 & sA1 & sA2 & sA4 & sA5 & sA6 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA3text = s1 & sA1 & sA2 & sA3 & sA5 & sA6 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA4text = s2 & sA1 & sA2 & sA3 & sA4 & sA6 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA5text = sA1 & sA2 & sA3 & sA4 & sA5 & sA7 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA6text = sA1 & sA2 & sA3 & sA4 & sA5 & sA6 & sA8 & sA9 & ResourceStrings.GetString(37146)
                Dim sObjectHA7text = sA1 & sA2 & sA3 & sA4 & sA5 & sA6 & sA7 & sA9 & ResourceStrings.GetString(37146)
                ' The last row has no trailing row separator, unlike the other eight, so the
                ' joined text does not end in one.
                Dim sObjectHA8text = s1 & sA1 & sA2 & sA3 & sA4 & sA5 & sA6 & sA7 & sA8

                ' The nine rows are concatenated in order, 0 to 8, into the content of the list
                ' box in slot 51.
                Dim strObjectHAtext = sObjectHA0text & sObjectHA1text & sObjectHA2text & sObjectHA3text & sObjectHA4text & sObjectHA5text & sObjectHA6text & sObjectHA7text & sObjectHA8text

                asItems(51) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(615209), 0, 1392, 294, 550, 0, 60, strObjectHAtext, 0, 0, 0)
                asItems(124) = oLayout.FormatVertSpacer(-6)

                ' The first entry of anWidths is not a column width but the left offset of the
                ' first cell: AddTableRow starts its running total with it. These values give
                ' lefts 202, 294, 369, 444 and 519.
                Dim nWidths As Integer = 202
                Dim anWidths(4) As Integer
                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                ' nHead is passed ByRef and advanced by AddTableRow, so each row continues where
                ' the previous one stopped. The first row writes 132 to 136 and leaves nHead at
                ' 137; after eight blocks of seven rows, the last cell sits in slot 411.
                Dim nHead As Integer = 132

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(403367), ResourceStrings.GetString(527147), ResourceStrings.GetString(339307), ResourceStrings.GetString(11431), ResourceStrings.GetString(615224)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615239), ResourceStrings.GetString(18068), ResourceStrings.GetString(615244), ResourceStrings.GetString(93576), ResourceStrings.GetString(615255)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615266), ResourceStrings.GetString(18601), ResourceStrings.GetString(615271), ResourceStrings.GetString(90434), ResourceStrings.GetString(615282)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615293), ResourceStrings.GetString(24025), ResourceStrings.GetString(615298), ResourceStrings.GetString(93090), ResourceStrings.GetString(615309)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615320), ResourceStrings.GetString(23797), ResourceStrings.GetString(615325), ResourceStrings.GetString(2819), ResourceStrings.GetString(615336)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615347), ResourceStrings.GetString(20150), ResourceStrings.GetString(615352), ResourceStrings.GetString(97662), ResourceStrings.GetString(615363)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615374), ResourceStrings.GetString(23451), ResourceStrings.GetString(615379), ResourceStrings.GetString(96902), ResourceStrings.GetString(615390)}, oLayout, asItems)

                ' The widths are reassigned before each block of seven rows. Most blocks restate
                ' the same five values. The block before slot 401's code sets the third entry to
                ' 92, and the last block uses 85, 85, 92 and 75, so each block's lefts can be
                ' changed on their own.
                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                ' Empty strings still produce a label. AddTableRow appends its suffix to every
                ' cell, so each row always takes five slots whatever its content.
                AddTableRow(nHead, anWidths, {"", "", ResourceStrings.GetString(403367), "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615401), "", ResourceStrings.GetString(615239), ResourceStrings.GetString(615266), ResourceStrings.GetString(615293)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615426), ResourceStrings.GetString(339307), ResourceStrings.GetString(615439), ResourceStrings.GetString(615450), ResourceStrings.GetString(615461)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(615472), ResourceStrings.GetString(615483), ResourceStrings.GetString(615494)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615505), ResourceStrings.GetString(339307), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(615551), ResourceStrings.GetString(615562), ResourceStrings.GetString(615573)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615584), ResourceStrings.GetString(339307), ResourceStrings.GetString(615597), ResourceStrings.GetString(615608), ResourceStrings.GetString(615619)}, oLayout, asItems)

                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {"", "", ResourceStrings.GetString(615630), "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(403367), "", ResourceStrings.GetString(615426), ResourceStrings.GetString(615505), ResourceStrings.GetString(615584)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615239), ResourceStrings.GetString(339307), ResourceStrings.GetString(615439), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(615672), ResourceStrings.GetString(615683), ResourceStrings.GetString(615694)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615266), ResourceStrings.GetString(339307), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(615705), ResourceStrings.GetString(615716), ResourceStrings.GetString(615727)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615293), ResourceStrings.GetString(339307), ResourceStrings.GetString(615597), ResourceStrings.GetString(615608), ResourceStrings.GetString(615619)}, oLayout, asItems)

                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615738), "", "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(403367), "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615401), ResourceStrings.GetString(615239), ResourceStrings.GetString(615266), ResourceStrings.GetString(615293), ResourceStrings.GetString(615320)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615426), ResourceStrings.GetString(615439), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661), ResourceStrings.GetString(615767)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615505), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540), ResourceStrings.GetString(615778)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615584), ResourceStrings.GetString(615672), ResourceStrings.GetString(615597), ResourceStrings.GetString(615608), ResourceStrings.GetString(615619)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615789), ResourceStrings.GetString(615802), ResourceStrings.GetString(615813), ResourceStrings.GetString(615824), ResourceStrings.GetString(615835)}, oLayout, asItems)

                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615738), "", "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615630), "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(403367), ResourceStrings.GetString(615426), ResourceStrings.GetString(615505), ResourceStrings.GetString(615584), ResourceStrings.GetString(615789)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615239), ResourceStrings.GetString(615439), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661), ResourceStrings.GetString(615846)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615266), ResourceStrings.GetString(615857), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540), ResourceStrings.GetString(615868)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615293), ResourceStrings.GetString(615879), ResourceStrings.GetString(615890), ResourceStrings.GetString(615901), ResourceStrings.GetString(615912)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615320), ResourceStrings.GetString(615923), ResourceStrings.GetString(615934), ResourceStrings.GetString(615945), ResourceStrings.GetString(615956)}, oLayout, asItems)

                ' With the third width raised to 92, this block's lefts are 202, 294, 386, 461 and
                ' 536. The following block restores 75.
                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 92
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615738), "", "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", "", ResourceStrings.GetString(615630), "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615401), ResourceStrings.GetString(403367), ResourceStrings.GetString(615426), ResourceStrings.GetString(615505), ResourceStrings.GetString(615584)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615967), ResourceStrings.GetString(615239), ResourceStrings.GetString(615980), ResourceStrings.GetString(615991), ResourceStrings.GetString(616002)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615266), ResourceStrings.GetString(616013), ResourceStrings.GetString(616024), ResourceStrings.GetString(616035)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616046), ResourceStrings.GetString(615239), ResourceStrings.GetString(616059), ResourceStrings.GetString(616070), ResourceStrings.GetString(616081)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615266), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540)}, oLayout, asItems)

                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616092), "", "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", "", ResourceStrings.GetString(615630), "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615401), "", ResourceStrings.GetString(615426), ResourceStrings.GetString(615505), ResourceStrings.GetString(615584)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615967), ResourceStrings.GetString(339307), ResourceStrings.GetString(615439), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(615672), ResourceStrings.GetString(616121), ResourceStrings.GetString(616132)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616046), ResourceStrings.GetString(339307), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615224), ResourceStrings.GetString(616143), ResourceStrings.GetString(616154), ResourceStrings.GetString(616165)}, oLayout, asItems)

                anWidths(0) = nWidths
                anWidths(1) = 92
                anWidths(2) = 75
                anWidths(3) = 75
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616176), "", "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {"", ResourceStrings.GetString(615630), "", "", ""}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615401), ResourceStrings.GetString(615426), ResourceStrings.GetString(615505), ResourceStrings.GetString(615584), ResourceStrings.GetString(615789)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(615967), ResourceStrings.GetString(615439), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661), ResourceStrings.GetString(615661)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616046), ResourceStrings.GetString(615518), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540), ResourceStrings.GetString(616121)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616199), ResourceStrings.GetString(616143), ResourceStrings.GetString(616154), ResourceStrings.GetString(616165), ResourceStrings.GetString(615540)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616212), ResourceStrings.GetString(616225), ResourceStrings.GetString(616236), ResourceStrings.GetString(616247), ResourceStrings.GetString(616165)}, oLayout, asItems)

                ' The last block's lefts are 202, 287, 372, 464 and 539.
                anWidths(0) = nWidths
                anWidths(1) = 85
                anWidths(2) = 85
                anWidths(3) = 92
                anWidths(4) = 75

                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616258), ResourceStrings.GetString(616279), ResourceStrings.GetString(615401), ResourceStrings.GetString(339307), ResourceStrings.GetString(616300)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616313), ResourceStrings.GetString(616324), ResourceStrings.GetString(615426), ResourceStrings.GetString(615271), ResourceStrings.GetString(615661)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616313), ResourceStrings.GetString(616324), ResourceStrings.GetString(615505), ResourceStrings.GetString(615529), ResourceStrings.GetString(615540)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616313), ResourceStrings.GetString(616335), ResourceStrings.GetString(615426), ResourceStrings.GetString(616059), ResourceStrings.GetString(616346)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616313), ResourceStrings.GetString(616335), ResourceStrings.GetString(615505), ResourceStrings.GetString(615540), ResourceStrings.GetString(616357)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616368), ResourceStrings.GetString(616335), ResourceStrings.GetString(615426), ResourceStrings.GetString(616379), ResourceStrings.GetString(616390)}, oLayout, asItems)
                AddTableRow(nHead, anWidths, {ResourceStrings.GetString(616368), ResourceStrings.GetString(616335), ResourceStrings.GetString(615505), ResourceStrings.GetString(616401), ResourceStrings.GetString(616412)}, oLayout, asItems)

                ' ResetIndent follows the table. The spacer of -10 goes into slot 29, which the
                ' table range 132 to 411 does not touch.
                oLayout.ResetIndent()
                asItems(29) = oLayout.FormatVertSpacer(-10)
                asItems(33) = oLayout.BuildHeading(ResourceStrings.GetString(616423), 0, 0, 0)
                asItems(75) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(573239), ResourceStrings.GetString(539593), 293, 1, 0, 0, 110, "", 0, 0)
                asItems(102) = oLayout.BuildSubHeading(ResourceStrings.GetString(616468), 0, 0, 0, 0)

                ' Six-column check box group. n3 is Position + 7, read right after BeginColumns,
                ' and n4 = 95 is the step between columns. Column k (counting the first as 0) is
                ' moved to n3 + k × 95 by SetLeft. With Position 100 the moved columns start at
                ' 202, 297, 392, 487 and 582. MarkColumnTop is called only before the first
                ' NextColumn.
                oLayout.BeginColumns()
                n3 = oLayout.Position + 7
                n4 = 95
                ' The check boxes pass 1 or 0 as their second argument, one per box. Each box has
                ' its own third argument from 410 to 475, unlike the shared values of case 164's
                ' groups.
                asItems(53) = oLayout.BuildCheckBox(ResourceStrings.GetString(527147), 1, 410, 0, "", 0, 0)
                asItems(52) = oLayout.BuildCheckBox(ResourceStrings.GetString(175844), 0, 455, 0, "", 0, 0)
                asItems(57) = oLayout.BuildCheckBox(ResourceStrings.GetString(616501), 0, 456, 0, "", 0, 0)
                oLayout.MarkColumnTop()
                oLayout.NextColumn()
                oLayout.SetLeft(n3 + n4)
                asItems(54) = oLayout.BuildCheckBox(ResourceStrings.GetString(339307), 1, 457, 0, "", 0, 0)
                asItems(55) = oLayout.BuildCheckBox(ResourceStrings.GetString(11431), 0, 458, 0, "", 0, 0)
                asItems(56) = oLayout.BuildCheckBox(ResourceStrings.GetString(615224), 1, 459, 0, "", 0, 0)
                oLayout.NextColumn()
                oLayout.SetLeft(n3 + 2 * n4)
                asItems(126) = oLayout.BuildCheckBox(ResourceStrings.GetString(527351), 0, 460, 0, "", 0, 0)
                asItems(58) = oLayout.BuildCheckBox(ResourceStrings.GetString(474007), 0, 461, 0, "", 0, 0)
                asItems(59) = oLayout.BuildCheckBox(ResourceStrings.GetString(579034), 0, 463, 0, "", 0, 0)
                oLayout.NextColumn()
                oLayout.SetLeft(n3 + 3 * n4)
                asItems(60) = oLayout.BuildCheckBox(ResourceStrings.GetString(81886), 1, 464, 0, "", 0, 0)
                asItems(62) = oLayout.BuildCheckBox(ResourceStrings.GetString(81901), 1, 467, 0, "", 0, 0)
                asItems(70) = oLayout.BuildCheckBox(ResourceStrings.GetString(179036), 0, 468, 0, "", 0, 0)
                oLayout.NextColumn()
                oLayout.SetLeft(n3 + 4 * n4)
                asItems(73) = oLayout.BuildCheckBox(ResourceStrings.GetString(616508), 0, 469, 0, "", 0, 0)
                asItems(76) = oLayout.BuildCheckBox(ResourceStrings.GetString(616531), 0, 470, 0, "", 0, 0)
                asItems(71) = oLayout.BuildCheckBox(ResourceStrings.GetString(616554), 0, 475, 0, "", 0, 0)
                oLayout.NextColumn()
                oLayout.SetLeft(n3 + 5 * n4)
                asItems(72) = oLayout.BuildCheckBox(ResourceStrings.GetString(616561), 0, 473, 0, "", 0, 0)
                asItems(77) = oLayout.BuildCheckBox(ResourceStrings.GetString(616584), 0, 474, 0, "", 0, 0)
                oLayout.EndColumns()

                asItems(34) = oLayout.BuildHeading(ResourceStrings.GetString(616607), 0, 0, 0)
                ' The two mirrored variables groups of case 164 appear again, with slots
                ' 1/92/95/4/12/93/5/120/121/3 and 6/90/94/9/11/91/10/122/123/8. The second
                ' variables box in each group passes 539869 and 0 where case 164 passes 558068 and
                ' 2.
                oLayout.BeginColumns()

                asItems(1) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(616650), ResourceStrings.GetString(539593), 502, 2, 0, 0, 0, "", 0, 0)
                asItems(92) = oLayout.BuildCheckBox(ResourceStrings.GetString(610838), 0, 491, oLayout.Position + oLayout.Adjustment, ResourceStrings.GetString(616679), 0, 0)
                asItems(95) = oLayout.BuildLabelTitle(ResourceStrings.GetString(616712), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(4) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, "", ResourceStrings.GetString(539869), 292, 0, 0, 0, 0, "", 0, 0)
                asItems(12) = oLayout.BuildLabelTitle(ResourceStrings.GetString(611073), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(93) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1502, 152, 330, oLayout.Position + 10, oLayout.Adjustment - 10, ResourceStrings.GetString(611484), 0, 0, 0)
                asItems(5) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(101058), ResourceStrings.GetString(20303), 154, 844, 50, oLayout.Position + oLayout.Adjustment - 3, 60, "", 0, 0, 0)
                oLayout.BeginRow()
                asItems(120) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(74401), "", 843, 0, 100, 291, 67, "", 0, 0, 0, 0)
                asItems(121) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(40685), "", 842, 0, 100, 471, 48, "", 0, 0, 0, 0)
                oLayout.EndRow()
                asItems(3) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(491459), ResourceStrings.GetString(296688), 288, 0, 414, oLayout.Position + oLayout.Adjustment - 3, 36, "", 0, 0, 0, 0)

                asItems(6) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(616821), ResourceStrings.GetString(539593), 503, 2, 0, 0, 0, "", 0, 0)
                asItems(90) = oLayout.BuildCheckBox(ResourceStrings.GetString(611237), 0, 492, oLayout.Position + oLayout.Adjustment, ResourceStrings.GetString(616856), 0, 0)
                asItems(94) = oLayout.BuildLabelTitle(ResourceStrings.GetString(616889), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(9) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, "", ResourceStrings.GetString(539869), 292, 0, 0, 0, 0, "", 0, 0)
                asItems(11) = oLayout.BuildLabelTitle(ResourceStrings.GetString(611073), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(91) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1502, 152, 330, oLayout.Position + 10, oLayout.Adjustment - 10, ResourceStrings.GetString(611156), 0, 0, 0)
                asItems(10) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(101058), ResourceStrings.GetString(20303), 154, 844, 50, oLayout.Position + oLayout.Adjustment - 3, 60, "", 0, 0, 0)
                oLayout.BeginRow()
                asItems(122) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(74401), "", 843, 0, 100, 291, 67, "", 0, 0, 0, 0)
                asItems(123) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(40685), "", 842, 0, 100, 471, 48, "", 0, 0, 0, 0)
                oLayout.EndRow()
                asItems(8) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(491459), ResourceStrings.GetString(296688), 288, 0, 414, oLayout.Position + oLayout.Adjustment - 3, 36, "", 0, 0, 0, 0)

                ' sTable is initialized to an empty string here, and the same triangular text as
                ' in case 164 is rebuilt from it.
                Dim sTable As String = ""
                Dim aTestNames As String() = {CStr(14), CStr(15), CStr(16), CStr(17), CStr(18), CStr(19), CStr(20), CStr(21)}
                For nRow = 7 To 0 Step -1
                    For nCol = 7 To 7 - nRow Step -1
                        sTable = sTable & aTestNames(nCol) & ResourceStrings.GetString(50052)
                    Next nCol
                    sTable = sTable & ResourceStrings.GetString(37146)
                Next nRow
                sTable = sTable & 0

                asItems(37) = oLayout.BuildHeading(ResourceStrings.GetString(617004), 0, 0, 0)
                asItems(87) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(611570), 0, 1506, 179, 50, 0, oLayout.Adjustment + 60, oLayout.FormatRange(sTable, ""), 0, 0, 0)
                oLayout.BeginRow()
                ' The single variable box is built inside a row of its own and passes 140, 150 and
                ' 310, where case 164 passes 140 and 200 without a row.
                asItems(22) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(542257), ResourceStrings.GetString(584581), 140, 150, 310, 0, "", 0, 0, 0)
                oLayout.EndRow()

                asItems(13) = oLayout.FormatVertSpacer(10)
                oLayout.SetMargins(oLayout.Adjustment, 200)
                asItems(14) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611629), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(15) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611670), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(16) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611711), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(17) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611752), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(18) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611793), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(19) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611834), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(20) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611875), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(21) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611916), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)

                ' Next group at 135 + 23 = 158, the same value as case 164, but with 180 as the
                ' second argument.
                oLayout.Push(nFirstTextBox + 23, 180)

                asItems(38) = oLayout.BuildHeading(ResourceStrings.GetString(611957), 0, 0, 0)
                asItems(23) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(612000), 0, 1393, 487, 0, 0, 0, "", 0, 0, 0)
                asItems(100) = oLayout.BuildSubHeading(ResourceStrings.GetString(612100), 0, 0, 0, 0)
                asItems(24) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612177), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(25) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612210), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(26) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612243), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(27) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612276), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(28) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(612309), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)

                ' In this section SetMargins is called three times (120/150, 135/110, 100/120).
                ' Each call comes before the items it is meant to affect, so moving a heading
                ' across one of these calls changes the margins it is built with.
                oLayout.Push(120, 110, True)
                asItems(39) = oLayout.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
                oLayout.SetMargins(120, 150)
                asItems(30) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                asItems(31) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                asItems(61) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617103), 1, 280, 295, 150, 0, 0, "", 0, 0, 0)

                asItems(40) = oLayout.BuildHeading(ResourceStrings.GetString(614374), 0, 0, 0)
                oLayout.SetMargins(135, 110)
                asItems(66) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                asItems(67) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614450), 1, 1504, 176, 225, 0, 0, ResourceStrings.GetString(617126), 0, 0, 0)
                asItems(68) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614514), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(69) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, "", ResourceStrings.GetString(28068), 1505, 177, 300, 0, 0, "", 0, 0, 0)
                asItems(35) = oLayout.BuildCheckBox(ResourceStrings.GetString(614589), 1, 178, 0, "", 0, 0)

                asItems(63) = oLayout.BuildCheckBox(ResourceStrings.GetString(617161), 0, 481, 0, "", 0, 0)

                asItems(41) = oLayout.BuildHeading(ResourceStrings.GetString(544322), 0, 0, 0)

                oLayout.SetMargins(100, 120)
                oLayout.BeginColumns()

                asItems(42) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(121240), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(43) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(121035), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(44) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(572670), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(45) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617238), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(46) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617259), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                ' NextColumn followed by SetColumnWidths(350, 80, 120) moves to the second column
                ' of list boxes. There is no SetLeft here, unlike the check box groups.
                oLayout.NextColumn()
                oLayout.SetColumnWidths(350, 80, 120)

                asItems(47) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617274), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(48) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617283), 5, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(49) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(117422), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(50) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(617292), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                ' Final group at 135 + 30 = 165 with True, the same Push as the last group of case
                ' 164.
                oLayout.Push(nFirstTextBox + 30, 80, True)
                asItems(101) = oLayout.BuildHeading(ResourceStrings.GetString(413461), 0, 0, 0)
                asItems(103) = oLayout.BuildCheckBox(ResourceStrings.GetString(617307), 1, 482, 0, "", 0, 0)

                asItems(86) = oLayout.BuildHeading(ResourceStrings.GetString(554056), 0, 0, 0)
                ' FormatButtonLine is given the array as filled so far. Slots 83 and 118 are
                ' assigned only after it, so they are still Nothing at that moment.
                asItems(84) = oLayout.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 85, asItems, 0, 0, 0, 1, 1, 0, 0, 0)
                asItems(83) = oLayout.FormatVertSpacer(-15)
                asItems(118) = oLayout.BuildCheckBox(ResourceStrings.GetString(615009), 1, 297, 0, "", 0, 0)

            Case 166
                ' Case 166 uses 145 as its base value, so its offsets land on familiar values: 145
                ' + 13 = 158 and 145 - 10 = 135 match groups of case 164, and 145 + 20 = 165
                ' matches 135 + 30.
                Const nFirstTextBox As Integer = 145
                Dim nTemp, nTemp2 As Integer
                Dim nRow, nCol As Integer

                sTitle = ResourceStrings.GetString(610274)
                ' Slots 0 to 144 are created; the heading stored in slot 144 is the highest index
                ' written.
                nItemCount = 144
                ReDim asItems(nItemCount)
                oLayout.Push(nFirstTextBox, 420, True)
                Dim sLabel As String = oLayout.FormatRange(ResourceStrings.GetString(617422), "")
                asItems(102) = oLayout.BuildPlotCommand(ResourceStrings.GetString(571469), 0, 1539, 2332, sLabel, 153, 190)
                asItems(103) = oLayout.BuildHeading(ResourceStrings.GetString(617543), 0, 0, 0)
                ' The combo defaults become "3" and "1", and the same pair goes into
                ' BuildLayoutCode for slot 104. The two uses stay in step as long as both read
                ' these variables.
                nTemp = 3
                nTemp2 = 1
                asItems(105) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(617574), CStr(nTemp), 1540, 2333, 68, 0, 0, "", 0, 0, 0)
                asItems(106) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(617611), CStr(nTemp2), 1540, 2335, 68, 0, 0, "", 0, 0, 0)
                asItems(107) = oLayout.FormatVertSpacer(10)
                asItems(108) = oLayout.BuildLabelTitle(ResourceStrings.GetString(617652), 0, 0, 0, 0)
                oLayout.BeginRow()
                asItems(109) = oLayout.BuildLabelTitle(ResourceStrings.GetString(610618), 320, 0, 0, 0)
                oLayout.EndRow()
                asItems(104) = oLayout.ToRowString("", ButtonFactory.BuildLayoutCode(nProcedure, nTemp, nTemp2), 2334, "", 600, 0, 3, 430, 0, 0)
                asItems(122) = oLayout.BuildHeading(ResourceStrings.GetString(617695), 0, 0, 0)
                asItems(1) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, ResourceStrings.GetString(617746), ResourceStrings.GetString(539593), 485, 2, 0, 0, 0, "", 0, 0)
                asItems(92) = oLayout.BuildCheckBox(ResourceStrings.GetString(617791), 0, 484, oLayout.Position + oLayout.Adjustment, ResourceStrings.GetString(616679), 0, 0)
                asItems(95) = oLayout.BuildLabelTitle(ResourceStrings.GetString(617896), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(4) = oLayout.BuildVariablesBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, "", ResourceStrings.GetString(558068), 292, 2, 0, 0, 0, "", 0, 0)
                asItems(12) = oLayout.BuildLabelTitle(ResourceStrings.GetString(617987), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(93) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1502, 152, 330, oLayout.Position + 10, oLayout.Adjustment - 10, ResourceStrings.GetString(611484), 0, 0, 0)
                asItems(5) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(101058), ResourceStrings.GetString(20303), 154, 844, 50, oLayout.Position + oLayout.Adjustment - 3, 60, "", 0, 0, 0)
                oLayout.BeginRow()
                ' This case's text box row uses 300 and 480, nine more than the 291 and 471 used
                ' in cases 164 and 165. The text box after it passes 320 instead of 414.
                asItems(120) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(74401), "", 843, 0, 100, 300, 67, "", 0, 0, 0, 0)
                asItems(121) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(40685), "", 842, 0, 100, 480, 48, "", 0, 0, 0, 0)
                oLayout.EndRow()
                asItems(3) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(491459), ResourceStrings.GetString(296688), 288, 0, 320, oLayout.Position + oLayout.Adjustment - 3, 36, "", 0, 0, 0, 0)
                asItems(144) = oLayout.BuildHeading(ResourceStrings.GetString(542204), 0, 0, 0)
                asItems(22) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(542257), ResourceStrings.GetString(539869), 140, 200, 0, 0, "", 0, 0, 0)

                ' The same triangular list text as in cases 164 and 165 is rebuilt here for slot
                ' 9.
                Dim sTable As String = ""
                Dim aTestNames As String() = {CStr(14), CStr(15), CStr(16), CStr(17), CStr(18), CStr(19), CStr(20), CStr(21)}
                For nRow = 7 To 0 Step -1
                    For nCol = 7 To 7 - nRow Step -1
                        sTable = sTable & aTestNames(nCol) & ResourceStrings.GetString(50052)
                    Next nCol
                    sTable = sTable & ResourceStrings.GetString(37146)
                Next nRow
                sTable = sTable & 0

                asItems(125) = oLayout.BuildHeading(ResourceStrings.GetString(611517), 0, 0, 0)
                asItems(9) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(611570), 0, 1506, 179, 50, 0, oLayout.Adjustment + 60, oLayout.FormatRange(sTable, ""), 0, 0, 0)
                asItems(13) = oLayout.FormatVertSpacer(10)
                oLayout.SetMargins(oLayout.Adjustment, 200)
                asItems(14) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611629), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(15) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611670), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(16) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611711), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(17) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611752), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(18) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611793), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(19) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611834), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(20) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611875), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                asItems(21) = oLayout.BuildSingleVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, ResourceStrings.GetString(611916), ResourceStrings.GetString(539869), 180, 0, 0, 0, "", 0, 0, 0)
                ' Pushes 145 + 13 = 158 with the two-argument form, the same group value case 164
                ' reaches with 135 + 23.
                oLayout.Push(nFirstTextBox + 13, 140)
                asItems(126) = oLayout.BuildHeading(ResourceStrings.GetString(611957), 0, 0, 0)
                asItems(23) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(612000), 0, 170, 280, 0, 0, 0, "", 0, 0, 0)
                asItems(74) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, ResourceStrings.GetString(612049), ResourceStrings.GetString(175844), 632, 1526, 0, 0, 0, "", 0, 0, 0)
                asItems(100) = oLayout.BuildSubHeading(ResourceStrings.GetString(612100), 0, 0, 0, 0)
                ' All five text boxes in slots 24 to 28 use the same label resource, unlike cases
                ' 164 and 165, which give each its own.
                asItems(24) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618038), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(25) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618038), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(26) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618038), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(27) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618038), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                asItems(28) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618038), "", 282, 0, 0, 0, 0, "", 0, 0, 0, 0)
                oLayout.Push(120, 110, True)
                asItems(130) = oLayout.BuildHeading(ResourceStrings.GetString(540276), 0, 0, 0)
                ' The check boxes in this section pass 274 or 273 as their third argument. They
                ' have no n3 or n4 left arguments and no column groups, so they are laid out by
                ' the state alone.
                asItems(48) = oLayout.BuildCheckBox(ResourceStrings.GetString(618067), 1, 274, 0, "", 0, 0)
                asItems(57) = oLayout.BuildCheckBox(ResourceStrings.GetString(618112), 0, 274, 0, ResourceStrings.GetString(618159), 0, 0)
                asItems(123) = oLayout.BuildSubHeading(ResourceStrings.GetString(618186), 0, 0, 0, 0)
                asItems(58) = oLayout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, ResourceStrings.GetString(618267), "", 281, 0, 420, 0, 0, "", 0, 0, 0, 0)
                asItems(6) = oLayout.BuildLabel(ResourceStrings.GetString(618300), 0, 0, 0, 0)
                asItems(135) = oLayout.BuildHeading(ResourceStrings.GetString(618500), 0, 0, 0)
                asItems(49) = oLayout.BuildCheckBox(ResourceStrings.GetString(618535), 0, 274, 0, "", 0, 0)
                asItems(50) = oLayout.BuildCheckBox(ResourceStrings.GetString(618560), 0, 274, 0, "", 0, 0)
                asItems(51) = oLayout.BuildCheckBox(ResourceStrings.GetString(618603), 0, 274, 0, "", 0, 0)
                asItems(52) = oLayout.BuildCheckBox(ResourceStrings.GetString(618652), 0, 274, 0, "", 0, 0)
                asItems(132) = oLayout.BuildHeading(ResourceStrings.GetString(618699), 0, 0, 0)
                asItems(64) = oLayout.BuildCheckBox(ResourceStrings.GetString(612820), 0, 274, 0, ResourceStrings.GetString(618728), 0, 0)
                asItems(133) = oLayout.BuildSubHeading(ResourceStrings.GetString(618773), 0, 0, 0, 0)
                asItems(66) = oLayout.BuildCheckBox(ResourceStrings.GetString(471900), 1, 273, 0, "", 0, 0)
                asItems(67) = oLayout.BuildCheckBox(ResourceStrings.GetString(612526), 0, 273, 0, "", 0, 0)
                asItems(68) = oLayout.BuildCheckBox(ResourceStrings.GetString(612557), 0, 273, 0, "", 0, 0)
                asItems(69) = oLayout.BuildCheckBox(ResourceStrings.GetString(612491), 0, 273, 0, "", 0, 0)

                ' Pushes 145 - 10 = 135 with 120 and True, the same call case 164 uses for its
                ' matching group.
                oLayout.Push(nFirstTextBox - 10, 120, True)
                asItems(127) = oLayout.BuildHeading(ResourceStrings.GetString(541366), 0, 0, 0)
                asItems(30) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                asItems(31) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)

                asItems(128) = oLayout.BuildHeading(ResourceStrings.GetString(614374), 0, 0, 0)
                asItems(76) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                asItems(77) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(614450), 1, 1504, 176, 225, 0, 0, ResourceStrings.GetString(618802), 0, 0, 0)
                asItems(78) = oLayout.BuildLabelTitle(ResourceStrings.GetString(614514), oLayout.Position + oLayout.Adjustment - 3, 0, 0, 0)
                asItems(79) = oLayout.BuildComboBox(BRAVATRO.Enums._ButtonType.Combo_4, "", ResourceStrings.GetString(28068), 1505, 177, 300, 0, 0, "", 0, 0, 0)
                asItems(35) = oLayout.BuildCheckBox(ResourceStrings.GetString(614589), 1, 178, 0, "", 0, 0)
                asItems(129) = oLayout.BuildHeading(ResourceStrings.GetString(544322), 0, 0, 0)

                asItems(42) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(618837), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(44) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(579588), 2, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                asItems(45) = oLayout.BuildListBox(BRAVATRO.Enums._ButtonType.List_1, ResourceStrings.GetString(596229), 3, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                oLayout.BeginRow()
                ' A single check box in its own row, with a fixed left of 310 (case 164 uses 370).
                asItems(32) = oLayout.BuildCheckBox(ResourceStrings.GetString(614660), 0, 483, 310, "", 0, 0)
                oLayout.EndRow()

                ' Pushes 145 + 20 = 165 with 80, without the True flag that cases 164 and 165 pass
                ' for this group.
                oLayout.Push(nFirstTextBox + 20, 80)
                asItems(131) = oLayout.BuildHeading(ResourceStrings.GetString(541470), 0, 0, 0)
                asItems(53) = oLayout.BuildCheckBox(ResourceStrings.GetString(618860), 0, 274, 0, "", 0, 0)
                asItems(54) = oLayout.BuildCheckBox(ResourceStrings.GetString(618883), 0, 274, 0, "", 0, 0)
                asItems(55) = oLayout.BuildCheckBox(ResourceStrings.GetString(618924), 0, 274, 0, "", 0, 0)
                asItems(56) = oLayout.BuildCheckBox(ResourceStrings.GetString(618971), 0, 274, 0, "", 0, 0)

                ' The array is passed to FormatButtonLine before slots 83 and 118 are assigned,
                ' the same order as in the other two cases.
                asItems(84) = oLayout.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 85, asItems, 0, 0, 0, 1, 1, 0, 0, 0)
                asItems(83) = oLayout.FormatVertSpacer(-15)
                asItems(118) = oLayout.BuildCheckBox(ResourceStrings.GetString(615009), 1, 297, 0, "", 0, 0)

            ' Cases 167, 168 and 169 have empty bodies and return the caller's arguments
            ' unchanged.
            Case 167

            Case 168

            Case 169

        End Select

    End Sub

    ''' <summary>
    ''' Builds one table row as consecutive label items starting at slot nIndex, and leaves nIndex
    ''' on the slot after the last cell, so successive calls fill a contiguous range. anWidths must
    ''' have at least as many entries as asCells, because a left offset is read for every cell. With
    ''' five cells starting at 132, slots 132 to 136 are written and nIndex becomes 137.
    ''' </summary>
    Private Sub AddTableRow(ByRef nIndex As Integer, ByVal anWidths() As Integer, ByVal asCells() As String, ByRef oLayout As ButtonFactory.LayoutState, ByRef asItems() As String)
        ' The suffix is appended to every cell's text, including empty cells. This is why a row of
        ' blanks still produces five labels.
        Dim sSuffix As String = ResourceStrings.GetString(619016)
        Dim nItem As Integer
        Dim anLefts() As Integer
        Dim nCount As Integer = asCells.Length
        nItem = 0
        ReDim anLefts(nCount)
        ' The lefts are cumulative: the first width is the left of cell 0 itself, and each later
        ' width is added to the previous left. For example, 202, 92, 75, 75, 75 gives 202, 294,
        ' 369, 444, 519.
        anLefts(0) = anWidths(0)
        Dim nCol, nCell As Integer
        For nCol = 1 To nCount - 1
            anLefts(nCol) = anLefts(nCol - 1) + anWidths(nCol)
        Next nCol
        ' Cell 0 is built before BeginRow and the remaining cells inside the row; EndRow closes it
        ' after the loop. Each cell goes to slot nIndex + its position, so cell order and slot
        ' order match.
        For nCell = 0 To nCount - 1
            nItem = nIndex + nCell
            If nCell = 1 Then
                oLayout.BeginRow()
            End If
            asItems(nItem) = oLayout.BuildLabelTitle(asCells(nCell) & sSuffix, anLefts(nCell), 0, 0, 0)
        Next nCell
        oLayout.EndRow()
        ' nItem holds the slot of the last cell built, so adding 1 gives the next free slot. The
        ' ByRef nIndex then hands this back to the caller's counter for the next row.
        nIndex = nItem + 1
    End Sub

End Module
End Namespace
