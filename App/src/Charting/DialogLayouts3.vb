' Builds the content of a set of option dialogs, choosing by a numeric dialog id which strings and
' controls to create. BuildLayout sets the dialog title and the highest control slot, reallocates
' the items array to that size, and stores in chosen slots the values returned by the builder
' methods of a ButtonFactory.LayoutState, with every label and default text fetched from
' StringTable2 by number. One layout variable is shared by every call of a branch, and the calls
' depend on their order: Push opens each block of headings, BeginRow and EndRow bracket rows, and
' MarkTop, ReturnToTop, SetLeft or SetColumnOffsets and EndColumns split a block into two groups.
' Ids 171 to 180 are handled, and id 176 is handed on whole to PlotButtonLayouts.BuildPlotButtons.
Imports BRAVATRO.Enums

Namespace Charting

''' <summary>
''' Holds a single routine and no fields, so all the state it works on arrives through the ByRef
''' arguments, above all the layout variable that every builder call shares.
''' </summary>
Module DialogLayouts3

    ''' <summary>
    ''' Returns everything through its ByRef parameters: title and maxIndex are overwritten, items
    ''' is replaced by a new array with slots 0 through maxIndex, and layout collects every builder
    ''' call in order. Slot numbers are fixed per dialog. In every branch built here, the highest
    ''' slot written equals maxIndex and slot 0 is never written, so after the ReDim slot 0 holds
    ''' Nothing, as do any unlisted slots in between.
    ''' </summary>
    Public Sub BuildLayout(ByRef dialogId As Integer, ByRef title As String, ByRef maxIndex As Integer, ByRef items() As String, ByRef layout As ButtonFactory.LayoutState)
        ' An id outside 171 to 180 matches no branch, so nothing is assigned: title, maxIndex and
        ' items keep whatever the caller passed in, and layout is left untouched.
        Select Case dialogId

            ' Largest branch: a repeating four-control grid fills slots 2 through 345, and the
            ' blocks after it use slots 346 to 431, with gaps such as 351, 360 and 417 to 422 left
            ' as Nothing.
            Case 171
                title = StringTable2.GetText(619027)
                ' 431 is exactly the highest slot written in this branch, the last grid header
                ' label. Writing a slot above it would raise IndexOutOfRangeException, so a new
                ' control with a higher number needs maxIndex raised with it.
                maxIndex = 431
                ' ReDim without Preserve throws away the caller's array and creates an empty one
                ' of maxIndex + 1 slots. It has to come after maxIndex is set and before the first
                ' slot assignment of the branch.
                ReDim items(maxIndex)

                ' Each block of this dialog opens with its own Push pair (230/200 here, then
                ' 110/110, 148/110 and 218/200 further down), so changing one block's values
                ' leaves the others as they are.
                layout.Push(230, 200)
                items(414) = layout.BuildHeading(StringTable2.GetText(619094), 0, 0, 0)
                items(409) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(565908), 0, 779, 1741, 320, 0, 0, "", 0, 0, 0)
                items(412) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619143), StringTable2.GetText(5672), 782, 1744, 110, 0, 0, "", 0, 0, 0)
                items(415) = layout.BuildHeading(StringTable2.GetText(619174), 0, 0, 0)
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(619239), StringTable2.GetText(539774), 569, 200, 0, 0, "", 0, 0, 0)
                items(416) = layout.BuildHeading(StringTable2.GetText(619314), 0, 0, 0)

                Dim nFirst As Integer = 0
                ' The start values are passed both to the grid header labels and to the controls
                ' of every grid row, and the widths only to the row controls, so one edit here
                ' changes the header and all 86 rows together.
                Dim nStartTextBox1 As Integer = 130
                Dim nStartTitle1 As Integer = 375
                Dim nStartCovariate1 As Integer = 453
                Dim widthTitle As Integer = 80
                Dim widthVar As Integer = 200
                Dim widthExponent As Integer = 60
                Dim widthCovariate As Integer = 170

                ' Called only once in this branch, just before the grid header and the grid
                ' itself.
                layout.SetColumnCount(2)
                items(428) = layout.BuildLabelTitle(StringTable2.GetText(619359), 0, 0, 0, 0)
                ' The three header labels in this row receive 130, 375 and 453. These are the same
                ' values the multi-line text box, the exponent list and the combo of every grid
                ' row receive below, which keeps the header and the rows in step.
                layout.BeginRow()
                items(429) = layout.BuildLabelTitle(StringTable2.GetText(526893), nStartTextBox1, 0, 0, 0)
                items(430) = layout.BuildLabelTitle(StringTable2.GetText(64490), nStartTitle1, 0, 0, 0)
                items(431) = layout.BuildLabelTitle(StringTable2.GetText(552124), nStartCovariate1, 0, 0, 0)
                layout.EndRow()

                ' Each pass writes four consecutive slots, i0 to i0 + 3: a list button placed
                ' before BeginRow, then a multi-line text box, a second list button and a combo
                ' inside one row. From 2 to 6 with Step 4, the passes are i0 = 2 and 6, which fill
                ' slots 2 through 9.
                For i0 As Integer = 2 To 6 Step 4
                    ' The third argument is 0 in this loop, 1, 2 and 3 in the next three. Together
                    ' with the exponent rule, it is the only thing that differs between the four
                    ' loops, which otherwise build identical rows.
                    items(i0) = layout.BuildListButton(_ButtonType.List_1, "", 0, 774, 1735, widthTitle, 0, 0, "", 0, 0, 0)
                    layout.BeginRow()
                    items(i0 + 1) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539869), 1746, 1, widthVar, nStartTextBox1, 0, "", 0, 0)
                    ' In this loop the exponent list button gets 2 as its third argument in both
                    ' rows.
                    items(i0 + 2) = layout.BuildListButton(_ButtonType.List_1, "", 2, 773, 1736, widthExponent, nStartTitle1, 0, "", 0, 0, 0)
                    items(i0 + 3) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(619374), 785, 1756, widthCovariate, nStartCovariate1, 0, "", 0, 0, 0)
                    layout.EndRow()
                Next

                ' The passes are i0 = 10, 14 and 18, three rows filling slots 10 through 21. They
                ' carry on directly from slot 9 of the loop above.
                For i0 As Integer = 10 To 18 Step 4
                    items(i0) = layout.BuildListButton(_ButtonType.List_1, "", 1, 774, 1735, widthTitle, 0, 0, "", 0, 0, 0)
                    layout.BeginRow()
                    items(i0 + 1) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539869), 1746, 1, widthVar, nStartTextBox1, 0, "", 0, 0)
                    ' The exponent value is 2 except on the last pass: i0 = 10 gives 2, 14 gives
                    ' 2, and 18 gives 0.
                    items(i0 + 2) = layout.BuildListButton(_ButtonType.List_1, "", If(i0 <> 18, 2, 0), 773, 1736, widthExponent, nStartTitle1, 0, "", 0, 0, 0)
                    items(i0 + 3) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(619374), 785, 1756, widthCovariate, nStartCovariate1, 0, "", 0, 0, 0)
                    layout.EndRow()
                Next

                ' The passes are i0 = 22, 26, 30 and 34, four rows filling slots 22 through 37.
                For i0 As Integer = 22 To 34 Step 4
                    items(i0) = layout.BuildListButton(_ButtonType.List_1, "", 2, 774, 1735, widthTitle, 0, 0, "", 0, 0, 0)
                    layout.BeginRow()
                    items(i0 + 1) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539869), 1746, 1, widthVar, nStartTextBox1, 0, "", 0, 0)
                    ' The switch here falls at 30: i0 = 22 and 26 give 2, while i0 = 30 and 34
                    ' give 0. That makes three grid rows in all, slots 18, 30 and 34, whose
                    ' exponent list gets 0.
                    items(i0 + 2) = layout.BuildListButton(_ButtonType.List_1, "", If(i0 >= 30, 0, 2), 773, 1736, widthExponent, nStartTitle1, 0, "", 0, 0, 0)
                    items(i0 + 3) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(619374), 785, 1756, widthCovariate, nStartCovariate1, 0, "", 0, 0, 0)
                    layout.EndRow()
                Next

                ' This loop makes (342 - 38) / 4 + 1 = 77 passes and fills slots 38 through 345.
                ' The four loops together make 2 + 3 + 4 + 77 = 86 rows covering slots 2 to 345
                ' with no gap or overlap. Raising the bound to 346 would make the loop write slots
                ' 346 to 349, which the block below then assigns again.
                For i0 As Integer = 38 To 342 Step 4
                    ' All 77 rows of this loop use 3 for the leading list button, and the exponent
                    ' list keeps 2 throughout.
                    items(i0) = layout.BuildListButton(_ButtonType.List_1, "", 3, 774, 1735, widthTitle, 0, 0, "", 0, 0, 0)
                    layout.BeginRow()
                    items(i0 + 1) = layout.BuildMultiLineTextBox(_ButtonType.TextBoxVarsMultiLine_0, "", StringTable2.GetText(539869), 1746, 1, widthVar, nStartTextBox1, 0, "", 0, 0)
                    items(i0 + 2) = layout.BuildListButton(_ButtonType.List_1, "", 2, 773, 1736, widthExponent, nStartTitle1, 0, "", 0, 0, 0)
                    items(i0 + 3) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(619374), 785, 1756, widthCovariate, nStartCovariate1, 0, "", 0, 0, 0)
                    layout.EndRow()
                Next

                ' A new block follows the grid, and slot numbers resume at 346, right after the
                ' grid's last slot.
                layout.Push(110, 110)
                items(401) = layout.BuildHeading(StringTable2.GetText(619391), 0, 0, 0)
                layout.BeginGroup()
                ' The 110 margin set here comes back as the last value of SetColumnOffsets below.
                layout.SetMargins(110, 110)

                ' These six calls, with 131/528, 531, 529, 530 and 129/532, are repeated by dialog
                ' 177 in its slots 11 to 15. Only the sixth control, with 133/1758 here, differs
                ' there.
                items(346) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)
                items(349) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(347) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                ' MarkTop is followed at once by ReturnToTop. The three controls built before this
                ' pair and the three built after SetColumnOffsets fall on either side of it, and
                ' EndColumns closes them before the next heading.
                layout.MarkTop()
                layout.ReturnToTop()

                ' The third value, 110, repeats the margin from SetMargins(110, 110). The
                ' checkbox-free section further down pairs SetMargins(40, 120) with
                ' SetColumnOffsets(250, 47, 120) in the same way.
                layout.SetColumnOffsets(335, 107, 110)
                items(348) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(350) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                items(369) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619448), StringTable2.GetText(28074), 133, 1758, 0, 0, 0, "", 0, 0, 0)
                layout.EndColumns()

                items(402) = layout.BuildHeading(StringTable2.GetText(619479), 0, 0, 0)
                ' After EndColumns, the margins are set again to the same 110, 110 used before the
                ' split block.
                layout.SetMargins(110, 110)
                ' The five combos in this section take 69, 69, 266, 267 and 268 as fourth argument
                ' and 950, 949, 946, 947 and 948 as fifth. These number pairs belong to each
                ' control and do not follow slot order.
                items(403) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619540), StringTable2.GetText(5766), 69, 950, 0, 0, 0, "", 0, 0, 0)
                items(404) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(582992), StringTable2.GetText(91445), 69, 949, 0, 0, 0, "", 0, 0, 0)
                items(405) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(583017), StringTable2.GetText(583042), 266, 946, 0, 0, 0, "", 0, 0, 0)
                items(406) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(583051), StringTable2.GetText(563358), 267, 947, 0, 0, 0, "", 0, 0, 0)
                items(407) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(583080), StringTable2.GetText(28071), 268, 948, 0, 0, 0, "", 0, 0, 0)

                items(410) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619573), StringTable2.GetText(91440), 780, 1742, 0, 0, 0, "", 0, 0, 0)
                items(411) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619598), StringTable2.GetText(20303), 781, 1743, 0, 0, 0, "", 0, 0, 0)

                ' This combo passes 150 where its neighbours pass 0. Dialog 177 reuses the same
                ' 784/1747 pair and default text in its slot 63, there with 160.
                items(381) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619621), StringTable2.GetText(619632), 784, 1747, 150, 0, 0, "", 0, 0, 0)

                items(408) = layout.BuildHeading(StringTable2.GetText(619655), 0, 0, 0)
                ' The wider margins apply to the three combos below. All three share 784… no, they
                ' share 786 and 1757 and differ only in their label and default text.
                layout.SetMargins(285, 250)
                items(366) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619718), StringTable2.GetText(619809), 786, 1757, 0, 0, 0, "", 0, 0, 0)
                items(367) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619828), StringTable2.GetText(619921), 786, 1757, 0, 0, 0, "", 0, 0, 0)
                items(368) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(619932), StringTable2.GetText(620017), 786, 1757, 0, 0, 0, "", 0, 0, 0)

                ' This check-box block has five boxes, then MarkTop, ReturnToTop and SetLeft(340),
                ' then four more, closed by EndColumns before the next heading.
                layout.Push(148, 110)
                items(423) = layout.BuildHeading(StringTable2.GetText(577252), 0, 0, 0)
                layout.BeginGroup()
                ' Every box in this block passes 226 as its third argument. The second argument is
                ' 1 for all of them except slot 362, which gets 0.
                items(355) = layout.BuildCheckBox(StringTable2.GetText(620030), 1, 226, 0, "", 0, 0)
                items(356) = layout.BuildCheckBox(StringTable2.GetText(620067), 1, 226, 0, "", 0, 0)
                items(357) = layout.BuildCheckBox(StringTable2.GetText(620142), 1, 226, 0, "", 0, 0)
                items(358) = layout.BuildCheckBox(StringTable2.GetText(542737), 1, 226, 0, "", 0, 0)
                items(359) = layout.BuildCheckBox(StringTable2.GetText(620221), 1, 226, 0, "", 0, 0)

                layout.MarkTop()
                layout.ReturnToTop()
                layout.SetLeft(340)

                items(361) = layout.BuildCheckBox(StringTable2.GetText(620266), 1, 226, 0, "", 0, 0)
                items(362) = layout.BuildCheckBox(StringTable2.GetText(620313), 0, 226, 0, "", 0, 0)
                items(363) = layout.BuildCheckBox(StringTable2.GetText(620388), 1, 226, 0, "", 0, 0)
                items(364) = layout.BuildCheckBox(StringTable2.GetText(620447), 1, 226, 0, "", 0, 0)
                layout.EndColumns()
                ' Dialogs 175, 177, 178, 179 and 180 repeat the list button with 3/207 and label
                ' string 541395 that follows.
                items(424) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(365) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620480), StringTable2.GetText(5600), 783, 1745, 0, 0, 0, "", 0, 0, 0)
                items(353) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                ' Slots 352 and 354 share 132/1518 and differ only in label and in the third
                ' argument, 3 and 2.
                items(352) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(620523), 3, 132, 1518, 0, 0, 0, "", 0, 0, 0)
                items(354) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(620566), 2, 132, 1518, 0, 0, 0, "", 0, 0, 0)
                ' This section opens with BeginGroup and SetMargins(40, 120), both called again
                ' before the combos that follow.
                items(426) = layout.BuildHeading(StringTable2.GetText(620609), 0, 0, 0)
                layout.BeginGroup()
                layout.SetMargins(40, 120)
                ' All fifteen combos in this section pass 778 and 2573 and differ only in their
                ' strings. Eight sit in slots 386 to 393, before ReturnToTop, and seven in slots
                ' 394 to 400, after it.
                items(386) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620636), StringTable2.GetText(620643), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(387) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620658), StringTable2.GetText(620665), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(388) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620674), StringTable2.GetText(620681), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(389) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620698), StringTable2.GetText(620705), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(390) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620716), StringTable2.GetText(620723), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(391) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620734), StringTable2.GetText(620741), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(392) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620752), StringTable2.GetText(620759), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(393) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620770), StringTable2.GetText(620777), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                layout.ReturnToTop()
                ' Moves the next seven combos to the second group. Its last value, 120, repeats
                ' the right margin from SetMargins(40, 120).
                layout.SetColumnOffsets(250, 47, 120)
                items(394) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620788), StringTable2.GetText(620795), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(395) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620806), StringTable2.GetText(620813), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(396) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620824), StringTable2.GetText(620831), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(397) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620842), StringTable2.GetText(620851), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(398) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620864), StringTable2.GetText(620869), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(399) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620882), StringTable2.GetText(620887), 778, 2573, 0, 0, 0, "", 0, 0, 0)
                items(400) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(620896), StringTable2.GetText(620901), 778, 2573, 0, 0, 0, "", 0, 0, 0)

                ' The final block has three output text boxes, all passing 753, after their own
                ' Push(218, 200).
                layout.Push(218, 200)
                items(427) = layout.BuildHeading(StringTable2.GetText(550863), 0, 0, 0)
                ' These use TextBoxSingleVarOutput_49, while the single-variable box in slot 1 at
                ' the top of this dialog uses TextBoxSingleVar_5.
                items(382) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(620910), StringTable2.GetText(539869), 753, 0, 0, 0, "", 0, 0, 0)
                items(383) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(620977), StringTable2.GetText(539869), 753, 0, 0, 0, "", 0, 0, 0)
                items(384) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(621030), StringTable2.GetText(539869), 753, 0, 0, 0, "", 0, 0, 0)

            ' The title string 173078 is shared with dialogs 173 and 174. This dialog uses slots 1
            ' to 46, and slot 46 is the last one written.
            Case 172
                title = StringTable2.GetText(173078)
                maxIndex = 46
                ReDim items(maxIndex)

                ' Push gets a third argument, True, here and in dialog 177. Every other Push call
                ' in this routine passes only two values.
                layout.Push(170, 110, True)

                Dim nStartTextBox2 As Integer = 140
                Dim nStartTitle2 As Integer = 270
                items(6) = layout.BuildHeading(StringTable2.GetText(82077), 0, 0, 0)
                items(17) = layout.BuildLabelTitle(StringTable2.GetText(621077), nStartTextBox2, 0, 0, 0)
                ' This header sequence is a label title and a line command at 140, a label title
                ' at 0, a row of two label titles, a line command of 90 at 0, and a row holding a
                ' line command. It recurs in dialog 173, with 220 as the first value, in 174 with
                ' 240, and in 179 with 400 and its own offsets.
                items(27) = layout.FormatLineCommand(240, nStartTextBox2, 0, 0)
                items(14) = layout.BuildLabelTitle(StringTable2.GetText(621122), 0, 0, 0, 0)
                layout.BeginRow()
                items(8) = layout.BuildLabelTitle(StringTable2.GetText(621151), nStartTextBox2, 0, 0, 0)
                items(9) = layout.BuildLabelTitle(StringTable2.GetText(621178), nStartTitle2, 0, 0, 0)
                layout.EndRow()
                ' This FormatLineCommand, with 90 at offset 0, sits between the two bracketed
                ' rows. Dialog 179's matching call passes 140.
                items(29) = layout.FormatLineCommand(90, 0, 0, 0)
                layout.BeginRow()
                items(28) = layout.FormatLineCommand(240, nStartTextBox2, 0, 0)
                layout.EndRow()
                ' After SetColumnCount(2), each label is followed by a row of two text boxes at
                ' 140 and 270. These are the same values the header row labels received above.
                layout.SetColumnCount(2)
                items(10) = layout.BuildLabel(StringTable2.GetText(621151), 0, 0, 0, 0)
                layout.BeginRow()
                ' The four text boxes pass 3051, 3052, 3053 and 3054. Slots 1 and 3 make the first
                ' row and slots 2 and 4 the second, so slot order differs from row order.
                items(1) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(90925), 3051, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(3) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(28074), 3052, 0, 0, nStartTitle2, 0, "", 0, 0, 0, 0)
                layout.EndRow()
                items(11) = layout.BuildLabel(StringTable2.GetText(621178), 0, 0, 0, 0)
                layout.BeginRow()
                items(2) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(20303), 3053, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(4) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(91437), 3054, 0, 0, nStartTitle2, 0, "", 0, 0, 0, 0)
                layout.EndRow()

                items(12) = layout.BuildHeading(StringTable2.GetText(375654), 0, 0, 0)
                ' The check boxes in slots 34 to 37, 39 and 41 each pass their own number, 3180 to
                ' 3185. Slot 38 is a label written further down in its own row, and slot 40 is a
                ' sub-heading.
                items(34) = layout.BuildCheckBox(StringTable2.GetText(471900), 1, 3180, 0, "", 0, 0)
                items(35) = layout.BuildCheckBox(StringTable2.GetText(621205), 1, 3181, 0, "", 0, 0)
                items(36) = layout.BuildCheckBox(StringTable2.GetText(621240), 1, 3182, 0, "", 0, 0)
                items(37) = layout.BuildCheckBox(StringTable2.GetText(621271), 1, 3183, 0, "", 0, 0)
                ' This box and the next are the only ones in the branch that pass a non-empty
                ' fifth string.
                items(39) = layout.BuildCheckBox(StringTable2.GetText(621308), 1, 3184, 0, StringTable2.GetText(621369), 0, 0)
                ' This box passes 0 as its second argument and 62 as its fourth. The combo after
                ' it passes 82 and 220 in positions that most combos leave at 0.
                items(41) = layout.BuildCheckBox(StringTable2.GetText(621378), 0, 3185, 62, StringTable2.GetText(621526), 0, 0)
                items(42) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(621535), StringTable2.GetText(545465), 1810, 3186, 0, 82, 220, "", 0, 0, 0)
                items(40) = layout.BuildSubHeading(StringTable2.GetText(552530), 0, 0, 0, 0)
                ' This combo likewise passes 75 and 120 where most combos pass 0. The label in
                ' slot 38 then follows alone in a row at 250.
                items(5) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1806, 3187, 75, 0, 120, "", 0, 0, 0)
                layout.BeginRow()
                items(38) = layout.BuildLabel(StringTable2.GetText(29083), 250, 0, 0, 0)
                layout.EndRow()

                ' The three list buttons share 240 and 270 and take 1807 to 1809 and 3188 to 3190
                ' in call order. Only the middle one has 3 as its third argument.
                items(43) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(621602), 0, 1807, 3188, 240, 0, 270, "", 0, 0, 0)
                items(44) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(621689), 3, 1808, 3189, 240, 0, 270, "", 0, 0, 0)
                items(45) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(621766), 0, 1809, 3190, 240, 0, 270, "", 0, 0, 0)
                items(46) = layout.BuildSubHeading(StringTable2.GetText(621853), 0, 0, 0, 0)

                ' Slot 7 is written last even though its number is low. This list button passes 6
                ' as its third argument, with 120 and 70.
                items(7) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(413634), 6, 1607, 2514, 120, 0, 70, "", 0, 0, 0)

            ' This dialog has the same title and the same maxIndex, 46, as 172, but a different
            ' arrangement: two blocks of header labels and text boxes side by side.
            Case 173
                title = StringTable2.GetText(173078)
                maxIndex = 46
                ReDim items(maxIndex)

                layout.Push(180, 100)

                ' There are four offsets. 140 and 260 are the left block's two columns, 400 is
                ' both the argument to SetLeft and the first label title of the right block, and
                ' 520 is the right block's second column.
                Dim nStartTextBox2 As Integer = 140
                Dim nStartTextBox3 As Integer = 260
                Dim nStartTextBox4 As Integer = 400
                Dim nStartTextBox5 As Integer = 520
                items(30) = layout.BuildHeading(StringTable2.GetText(82077), 0, 0, 0)
                layout.BeginGroup()
                items(23) = layout.BuildLabelTitle(StringTable2.GetText(621870), nStartTextBox2, 0, 0, 0)
                items(34) = layout.FormatLineCommand(220, nStartTextBox2, 0, 0)
                items(19) = layout.BuildLabelTitle(StringTable2.GetText(621122), 0, 0, 0, 0)
                layout.BeginRow()
                items(13) = layout.BuildLabelTitle(StringTable2.GetText(621151), nStartTextBox2, 0, 0, 0)
                items(14) = layout.BuildLabelTitle(StringTable2.GetText(621178), nStartTextBox3, 0, 0, 0)
                layout.EndRow()
                items(35) = layout.FormatLineCommand(90, 0, 0, 0)
                layout.BeginRow()
                items(38) = layout.FormatLineCommand(220, nStartTextBox2, 0, 0)
                layout.EndRow()
                layout.SetColumnCount(2)
                items(39) = layout.BuildLabelTitle(StringTable2.GetText(621895), nStartTextBox2, 0, 0, 0)
                layout.BeginRow()
                items(41) = layout.BuildLabelTitle(StringTable2.GetText(621904), nStartTextBox3, 0, 0, 0)
                layout.EndRow()
                items(15) = layout.BuildLabel(StringTable2.GetText(621913), 0, 0, 0, 0)
                layout.BeginRow()
                ' The left block's text boxes pass 1752 to 1755. The right block reuses the same
                ' four numbers: slot 5 with 1752, 7 with 1754, 6 with 1753 and 8 with 1755.
                items(1) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(90925), 1752, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(3) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(28074), 1754, 0, 0, nStartTextBox3, 0, "", 0, 0, 0, 0)
                layout.EndRow()
                items(40) = layout.BuildLabelTitle(StringTable2.GetText(621952), nStartTextBox2, 0, 0, 0)
                layout.BeginRow()
                items(42) = layout.BuildLabelTitle(StringTable2.GetText(621961), nStartTextBox3, 0, 0, 0)
                layout.EndRow()
                items(16) = layout.BuildLabel(StringTable2.GetText(621970), 0, 0, 0, 0)
                layout.BeginRow()
                items(2) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(20303), 1753, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(4) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(91437), 1755, 0, 0, nStartTextBox3, 0, "", 0, 0, 0, 0)
                layout.EndRow()

                ' MarkTop, ReturnToTop and SetLeft(400) start the right-hand block. EndColumns
                ' after slot 8 closes it before the next heading.
                layout.MarkTop()
                layout.ReturnToTop()
                layout.SetLeft(nStartTextBox4)

                items(24) = layout.BuildLabelTitle(StringTable2.GetText(622009), nStartTextBox4, 0, 0, 0)
                ' The right block's line commands pass 0 as their second value, whereas its first
                ' label title passes 400 explicitly.
                items(36) = layout.FormatLineCommand(220, 0, 0, 0)
                items(17) = layout.BuildLabelTitle(StringTable2.GetText(621151), 0, 0, 0, 0)
                layout.BeginRow()
                items(18) = layout.BuildLabelTitle(StringTable2.GetText(621178), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                items(37) = layout.FormatLineCommand(220, 0, 0, 0)
                items(43) = layout.BuildLabelTitle(StringTable2.GetText(622044), 0, 0, 0, 0)
                layout.BeginRow()
                items(45) = layout.BuildLabelTitle(StringTable2.GetText(622053), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                ' In each row of the right block, the first text box passes 0 as its offset and
                ' only the second one passes 520.
                items(5) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(90925), 1752, 0, 0, 0, 0, "", 0, 0, 0, 0)
                layout.BeginRow()
                items(7) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(28077), 1754, 0, 0, nStartTextBox5, 0, "", 0, 0, 0, 0)
                layout.EndRow()
                items(44) = layout.BuildLabelTitle(StringTable2.GetText(622062), 0, 0, 0, 0)
                layout.BeginRow()
                items(46) = layout.BuildLabelTitle(StringTable2.GetText(622071), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                items(6) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(28071), 1753, 0, 0, 0, 0, "", 0, 0, 0, 0)
                layout.BeginRow()
                items(8) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(20306), 1755, 0, 0, nStartTextBox5, 0, "", 0, 0, 0, 0)
                layout.EndRow()
                layout.EndColumns()
                items(31) = layout.BuildHeading(StringTable2.GetText(622080), 0, 0, 0)
                ' SetLabelWidth is called with 230 for the two list buttons of this section, and
                ' with 110 before each of the two later sections.
                layout.SetLabelWidth(230)
                items(22) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622133), 0, 787, 1759, 0, 0, 0, "", 0, 0, 0)
                items(27) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622180), 0, 788, 1760, 0, 0, 0, "", 0, 0, 0)

                items(32) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                layout.SetLabelWidth(110)
                ' Slots 9 and 10 share 51 with 1733 and 1734, and slots 11 and 12 share 6, 50 and
                ' 1169. The same four calls appear in dialog 174 as slots 8 to 11, and the two
                ' combos again in 175 as slots 8 and 9 with other labels.
                items(9) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622217), StringTable2.GetText(540441), 51, 1733, 0, 0, 0, "", 0, 0, 0)
                items(10) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622248), StringTable2.GetText(540441), 51, 1734, 0, 0, 0, "", 0, 0, 0)
                items(11) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622277), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(12) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622318), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)

                items(33) = layout.BuildHeading(StringTable2.GetText(622361), 0, 0, 0)
                layout.SetLabelWidth(110)

                ' The combos 789/1731 and 790/1732 recur in dialog 174 as slots 12 and 13, and
                ' 789/1731 in 175 as slot 18. The default text here is string 100841, while those
                ' dialogs use 100848.
                items(25) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622440), StringTable2.GetText(100841), 789, 1731, 0, 0, 0, "", 0, 0, 0)
                items(26) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622495), StringTable2.GetText(622540), 790, 1732, 0, 0, 0, "", 0, 0, 0)

            ' This dialog shares the title and has maxIndex 30. It keeps a version of 173's left
            ' block, with its text boxes passing 2558 to 2561, but leaves out the right block.
            Case 174
                title = StringTable2.GetText(173078)
                maxIndex = 30
                ReDim items(maxIndex)

                layout.Push(180, 110)
                ' nStartTextBox5 is 270 here and is passed where dialog 173 passes nStartTextBox3
                ' (260). In 173, the variable of this name is 520.
                Dim nStartTextBox2 As Integer = 140
                Dim nStartTextBox5 As Integer = 270
                items(21) = layout.BuildHeading(StringTable2.GetText(82077), 0, 0, 0)
                items(19) = layout.BuildLabelTitle(StringTable2.GetText(622009), nStartTextBox2, 0, 0, 0)
                items(24) = layout.FormatLineCommand(240, nStartTextBox2, 0, 0)
                items(18) = layout.BuildLabelTitle(StringTable2.GetText(621870), 0, 0, 0, 0)
                layout.BeginRow()
                items(14) = layout.BuildLabelTitle(StringTable2.GetText(621151), nStartTextBox2, 0, 0, 0)
                items(15) = layout.BuildLabelTitle(StringTable2.GetText(621178), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                items(26) = layout.FormatLineCommand(90, 0, 0, 0)
                layout.BeginRow()
                items(25) = layout.FormatLineCommand(240, nStartTextBox2, 0, 0)
                layout.EndRow()
                layout.SetColumnCount(2)
                items(27) = layout.BuildLabelTitle(StringTable2.GetText(622547), nStartTextBox2, 0, 0, 0)
                layout.BeginRow()
                items(29) = layout.BuildLabelTitle(StringTable2.GetText(622568), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                items(16) = layout.BuildLabel(StringTable2.GetText(621151), 0, 0, 0, 0)
                layout.BeginRow()
                items(1) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(90925), 2558, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(3) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(28074), 2559, 0, 0, nStartTextBox5, 0, "", 0, 0, 0, 0)
                layout.EndRow()
                items(28) = layout.BuildLabelTitle(StringTable2.GetText(622589), nStartTextBox2, 0, 0, 0)
                layout.BeginRow()
                items(30) = layout.BuildLabelTitle(StringTable2.GetText(622610), nStartTextBox5, 0, 0, 0)
                layout.EndRow()
                items(17) = layout.BuildLabel(StringTable2.GetText(621178), 0, 0, 0, 0)
                layout.BeginRow()
                items(2) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(20303), 2560, 0, 0, nStartTextBox2, 0, "", 0, 0, 0, 0)
                items(4) = layout.BuildTextBox(_ButtonType.TextBox_3, "", StringTable2.GetText(91437), 2561, 0, 0, nStartTextBox5, 0, "", 0, 0, 0, 0)
                layout.EndRow()

                items(22) = layout.BuildHeading(StringTable2.GetText(622080), 0, 0, 0)
                ' These two list buttons pass 791 and 792 with 200 in the sixth position. Dialog
                ' 173's matching calls pass 787 and 788 with 0, after SetLabelWidth(230).
                items(6) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622133), 0, 791, 1759, 200, 0, 0, "", 0, 0, 0)
                items(7) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622180), 0, 792, 1760, 200, 0, 0, "", 0, 0, 0)

                items(23) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(8) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622217), StringTable2.GetText(540441), 51, 1733, 0, 0, 0, "", 0, 0, 0)
                items(9) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622248), StringTable2.GetText(540441), 51, 1734, 0, 0, 0, "", 0, 0, 0)
                items(10) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622277), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(11) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622318), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(20) = layout.BuildHeading(StringTable2.GetText(622361), 0, 0, 0)
                items(12) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622440), StringTable2.GetText(100848), 789, 1731, 0, 0, 0, "", 0, 0, 0)
                items(13) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622495), StringTable2.GetText(622631), 790, 1732, 0, 0, 0, "", 0, 0, 0)

            ' Uses slots up to 27. The first block pairs headings with single-variable inputs and
            ' combos, and a second Push opens the check box and list section.
            Case 175
                title = StringTable2.GetText(542134)
                maxIndex = 27
                ReDim items(maxIndex)

                layout.Push(185, 200)
                items(19) = layout.BuildHeading(StringTable2.GetText(622640), 0, 0, 0)
                ' The single-variable text boxes pass 1766, 1767, 1762, 1768 and 1765 in call
                ' order, while their slots are 1, 7, 2, 3 and 5.
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(622673), StringTable2.GetText(539774), 1766, 0, 0, 0, "", 0, 0, 0)
                items(20) = layout.BuildHeading(StringTable2.GetText(542204), 0, 0, 0)
                items(7) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539774), 1767, 0, 0, 0, "", 0, 0, 0)
                items(21) = layout.BuildHeading(StringTable2.GetText(622724), 0, 0, 0)
                items(2) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(622747), StringTable2.GetText(539774), 1762, 0, 0, 0, "", 0, 0, 0)
                items(22) = layout.BuildHeading(StringTable2.GetText(622804), 0, 0, 0)
                ' Every combo in the first block passes 110 in its sixth position. Slots 4 and 6
                ' share 794 but take 1763 and 1764.
                items(18) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622440), StringTable2.GetText(100848), 789, 1731, 110, 0, 0, "", 0, 0, 0)
                items(23) = layout.BuildHeading(StringTable2.GetText(622835), 0, 0, 0)
                items(3) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(622886), StringTable2.GetText(539774), 1768, 0, 0, 0, "", 0, 0, 0)
                items(4) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(622929), StringTable2.GetText(28068), 794, 1763, 110, 0, 0, "", 0, 0, 0)
                items(24) = layout.BuildHeading(StringTable2.GetText(622974), 0, 0, 0)
                items(5) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(623021), StringTable2.GetText(539774), 1765, 0, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(623074), StringTable2.GetText(28068), 794, 1764, 110, 0, 0, "", 0, 0, 0)

                items(25) = layout.BuildHeading(StringTable2.GetText(540407), 0, 0, 0)
                items(8) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(623117), StringTable2.GetText(540441), 51, 1733, 110, 0, 0, "", 0, 0, 0)
                items(9) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(623176), StringTable2.GetText(540441), 51, 1734, 110, 0, 0, "", 0, 0, 0)

                ' The second block holds one check box and then list buttons with 3/207, 5/278,
                ' 4/285 and 50/1169 twice, plus a combo with 627/1504. Dialog 177 repeats the
                ' first three list buttons and that combo with the same label strings.
                layout.Push(140, 110)
                items(26) = layout.BuildHeading(StringTable2.GetText(623227), 0, 0, 0)
                items(17) = layout.BuildCheckBox(StringTable2.GetText(623272), 1, 226, 0, "", 0, 0)
                items(27) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(13) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                items(11) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(12) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                items(15) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622277), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(16) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(622318), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(14) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(604725), StringTable2.GetText(20309), 627, 1504, 0, 0, 0, "", 0, 0, 0)

            Case 176
                ' All five arguments are passed straight through. This branch sets no title or
                ' maxIndex and does no ReDim itself.
                PlotButtonLayouts.BuildPlotButtons(dialogId, title, maxIndex, items, layout)

            ' This dialog uses slots up to 149. Slot 149 is the first label title written, right
            ' after the opening heading.
            Case 177
                title = StringTable2.GetText(623327)
                maxIndex = 149
                ReDim items(maxIndex)

                layout.Push(135, 200, True)
                ' sBlank is given its real content further down. nStart begins at 434 and is later
                ' reassigned to 350, and nStartCovariate gets a value only when the covariate
                ' section starts.
                Dim sBlank As String = ""
                Dim nStart As Integer = 434
                Dim nStartCovariate As Integer
                Dim nStartCovariate1 As Integer = 110
                items(109) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' nStart (434) goes to this label title and to the list buttons in slots 2 and 4,
                ' so all three share one value. Both buttons also pass nStartCovariate1 (110).
                items(149) = layout.BuildLabelTitle(StringTable2.GetText(550160), nStart, 0, 0, 0)
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562285), StringTable2.GetText(539774), 1805, 0, 0, 0, "", 0, 0, 0)

                layout.BeginRow()
                ' The list buttons in slots 2 and 4 each stand alone in a row after a
                ' single-variable text box, slots 1 and 3. Their arguments are identical: 5, 143,
                ' 538, 110, 434 and 2.
                items(2) = layout.BuildListButton(_ButtonType.List_1, "", 5, 143, 538, nStartCovariate1, nStart, 2, "", 0, 0, 0)
                layout.EndRow()
                items(3) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562308), StringTable2.GetText(539774), 1806, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(4) = layout.BuildListButton(_ButtonType.List_1, "", 5, 143, 538, nStartCovariate1, nStart, 2, "", 0, 0, 0)
                layout.EndRow()

                ' Spacers also take slots: this one, with 10, uses slot 95, and a later one with 5
                ' uses slot 96.
                items(95) = layout.FormatVertSpacer(10)
                items(91) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, 0, 0, 0, "", 0, 0, 0)
                items(92) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539869), 1808, 0, 0, 0, "", 0, 0, 0)
                items(107) = layout.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)
                ' sBlank starts as string 5584, and the loop appends string 623428 once per pass.
                ' With passes 1 to 39, the result is the first string followed by 39 copies of the
                ' second, so changing the loop bounds changes its length directly.
                sBlank = StringTable2.GetText(5584)

                Dim i0 As Integer

                For i0 = 1 To 39
                    sBlank = sBlank & StringTable2.GetText(623428)
                Next
                ' FormatRange gets sBlank with an empty second argument. Its result goes into the
                ' string position that other list buttons leave empty. The 450 passed here is also
                ' the value the scroll text box after it receives.
                items(5) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(623441), 1, 803, 1804, 450, 0, 0, layout.FormatRange(sBlank, ""), 0, 0, 0)
                ' Position + 10 and Adjustment - 10 are read from layout at the moment of this
                ' call, so they reflect every call made before it. With a Position of 120, for
                ' example, the box would get 130. Moving this line earlier or later changes both
                ' values.
                items(93) = layout.BuildTextBox(_ButtonType.TextBoxScroll_33, StringTable2.GetText(541985), StringTable2.GetText(552059), 1801, 2, 450, layout.Position + 10, layout.Adjustment - 10, "", 0, 0, 0, 0)
                items(96) = layout.FormatVertSpacer(5)

                items(6) = layout.BuildCheckBox(StringTable2.GetText(550357), 0, 543, 0, "", 0, 0)

                items(110) = layout.BuildHeading(StringTable2.GetText(552070), 0, 0, 0)
                layout.BeginGroup()
                ' The covariate section sets nStartCovariate to 155 and nStartCovariate2 to 160.
                ' nStartCovariate1 is set again to 110, the value it was declared with, and is
                ' then used as the second margin.
                nStartCovariate = 155
                nStartCovariate1 = 110
                Dim nStartCovariate2 As Integer = 160
                layout.SetMargins(2, nStartCovariate1)
                items(32) = layout.BuildLabelTitle(StringTable2.GetText(552103), 0, 0, 0, 0)

                layout.BeginRow()
                items(31) = layout.BuildLabelTitle(StringTable2.GetText(552124), nStartCovariate, 0, 0, 0)

                layout.EndRow()
                ' The first group has five pairs: a combo with 804/1802, then a row combo with
                ' 805/1803, 160 and nStartCovariate (155). The pairs fill slots 112 to 121, with
                ' the even slot first in each pair.
                items(112) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(2624), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(113) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(114) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(2604), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(115) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(116) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(2584), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(117) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(118) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(2547), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(119) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(120) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(276859), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(121) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                ' After MarkTop and ReturnToTop, nStart and nStartCovariate are reassigned to 350
                ' and 470, and SetLeft(350) starts the second group. Its five pairs match the
                ' first group except for the offset and labels, and they fill slots 122 to 131.
                layout.MarkTop()
                layout.ReturnToTop()
                nStart = 350
                nStartCovariate = 470
                layout.SetLeft(nStart)
                items(53) = layout.BuildLabelTitle(StringTable2.GetText(552103), 0, 0, 0, 0)
                layout.BeginRow()
                items(21) = layout.BuildLabelTitle(StringTable2.GetText(552124), nStartCovariate, 0, 0, 0)

                layout.EndRow()
                items(122) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(171800), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(123) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(124) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(171794), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(125) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(126) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(513505), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(127) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(128) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(268750), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(129) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(130) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(513508), 804, 1802, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                items(131) = layout.BuildComboButton(_ButtonType.Combo_4, "", StringTable2.GetText(623468), 805, 1803, nStartCovariate2, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()

                items(111) = layout.BuildHeading(StringTable2.GetText(603955), 0, 0, 0)
                ' These two boxes pass 1566 and 1577 in place of the 226 that the check-box grid
                ' below uses.
                items(69) = layout.BuildCheckBox(StringTable2.GetText(548682), 0, 1566, 0, "", 0, 0)
                items(45) = layout.BuildCheckBox(StringTable2.GetText(623489), 0, 1577, 0, "", 0, 0)

                layout.Push(105, 110)
                items(41) = layout.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)
                ' The six calls in slots 11 to 16 repeat dialog 171's block of 131/528, 531, 529,
                ' 530 and 129/532. The sixth here passes 140/542, where 171 uses 133/1758.
                items(11) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)
                items(14) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(12) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(13) = layout.BuildTextBox(_ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                items(15) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                items(16) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)

                ' In this check-box grid, five boxes take slots 7, 78, 8, 22 and 9, then MarkTop,
                ' ReturnToTop and SetLeft(320) place four more in slots 10, 23, 77 and 24.
                ' EndColumns closes the grid, and every box passes 226.
                layout.Push(110, 110)
                items(42) = layout.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                layout.BeginGroup()
                items(7) = layout.BuildCheckBox(StringTable2.GetText(623550), 1, 226, 0, "", 0, 0)
                items(78) = layout.BuildCheckBox(StringTable2.GetText(623597), 0, 226, 0, "", 0, 0)
                items(8) = layout.BuildCheckBox(StringTable2.GetText(547778), 0, 226, 0, "", 0, 0)
                items(22) = layout.BuildCheckBox(StringTable2.GetText(547350), 0, 226, 0, "", 0, 0)
                items(9) = layout.BuildCheckBox(StringTable2.GetText(623644), 1, 226, 0, "", 0, 0)
                layout.MarkTop()
                layout.ReturnToTop()
                layout.SetLeft(320)
                items(10) = layout.BuildCheckBox(StringTable2.GetText(623691), 0, 226, 0, "", 0, 0)
                items(23) = layout.BuildCheckBox(StringTable2.GetText(550496), 0, 226, 0, "", 0, 0)
                items(77) = layout.BuildCheckBox(StringTable2.GetText(623746), 1, 226, 0, "", 0, 0)
                items(24) = layout.BuildCheckBox(StringTable2.GetText(550555), 0, 226, 0, "", 0, 0)

                layout.EndColumns()
                items(44) = layout.BuildHeading(StringTable2.GetText(606066), 0, 0, 0)
                ' This is the only combo in the routine whose default text is empty. It passes
                ' 648/1807, with 400 and 180.
                items(61) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(623793), "", 648, 1807, 400, 0, 180, "", 0, 0, 0)

                items(49) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(20) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)

                items(19) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                items(18) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(81) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                items(80) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(604725), StringTable2.GetText(20309), 627, 1504, 0, 0, 0, "", 0, 0, 0)
                ' After this sub-heading, five list buttons are written downward from slot 68 to
                ' 64. All of them pass 6, 244 and 901 and differ only in label.
                items(40) = layout.BuildSubHeading(StringTable2.GetText(621853), 0, 0, 0, 0)
                items(68) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(558223), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                items(67) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(623850), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                items(66) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(36978), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                items(65) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(36973), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                items(64) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(623861), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)

                ' In the plot block, check boxes alternate with plot builders. Each plot builder
                ' receives the items array itself and a second slot number. The numbers passed
                ' (35, 39, 133 and 52 in the left group, 147, 139 and 143 in the right) are
                ' written by no other line in this branch.
                layout.Push(110, 110)
                items(50) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.BeginGroup()
                items(79) = layout.BuildCheckBox(StringTable2.GetText(623880), 1, 226, 0, "", 0, 0)
                items(25) = layout.BuildCheckBox(StringTable2.GetText(623931), 0, 226, 0, "", 0, 0)

                items(34) = layout.BuildScatterPlot(_PlotSubType.CurveFitManyGroups, 35, items, 0, 0, 0)

                items(27) = layout.BuildCheckBox(StringTable2.GetText(623988), 1, 226, 0, "", 0, 0)

                ' The residual plot call adds two trailing 1 values that the curve-fit call leaves
                ' out. The right-hand group repeats the same difference.
                items(38) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 39, items, 0, 0, 1, 1)

                items(29) = layout.BuildCheckBox(StringTable2.GetText(624021), 0, 226, 0, "", 0, 0)
                items(132) = layout.BuildProbabilityPlot(_ProbPlotSubType.WithDataLabels, 133, items, 0, 0)
                items(135) = layout.BuildLabelTitle(StringTable2.GetText(601456), 0, 0, 0, 0)
                items(51) = layout.BuildHistogram(_HistoPlotSubType.Regular, 52, items, 0)
                ' ReturnToTop and SetLeft(328) start the right-hand plot group. Dialogs 178, 179
                ' and 180 use the same 328.
                layout.ReturnToTop()
                layout.SetLeft(328)
                items(62) = layout.BuildCheckBox(StringTable2.GetText(624060), 0, 226, 0, "", 0, 0)
                items(26) = layout.BuildCheckBox(StringTable2.GetText(624125), 0, 226, 0, "", 0, 0)

                items(146) = layout.BuildScatterPlot(_PlotSubType.CurveFitManyGroups, 147, items, 0, 0, 0)

                items(28) = layout.BuildCheckBox(StringTable2.GetText(624194), 0, 226, 0, "", 0, 0)

                items(137) = layout.BuildScatterPlot(_PlotSubType.ResidvsX, 139, items, 0, 0, 1, 1)

                items(30) = layout.BuildCheckBox(StringTable2.GetText(624241), 0, 226, 0, "", 0, 0)
                items(142) = layout.BuildProbabilityPlot(_ProbPlotSubType.WithDataLabels, 143, items, 0, 0)
                ' Slots 101 to 106 hold the headings and sub-headings here, interleaved with
                ' controls in slots 70 to 76, 17, 73 and 63.
                layout.Push(215, 110)
                items(101) = layout.BuildHeading(StringTable2.GetText(595985), 0, 0, 0)
                items(102) = layout.BuildSubHeading(StringTable2.GetText(601634), 0, 0, 0, 0)
                items(76) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(548860), StringTable2.GetText(548885), 645, 1560, 0, 0, 0, "", 0, 0, 0)
                items(74) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, 0, 0, 0, "", 0, 0, 0)
                items(103) = layout.BuildSubHeading(StringTable2.GetText(11506), 0, 0, 0, 0)
                items(71) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, 0, 0, 0, "", 0, 0, 0)
                items(72) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, 0, 0, 0, "", 0, 0, 0)
                items(70) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(601684), StringTable2.GetText(601753), 646, 1562, 300, 0, 0, "", 0, 0, 0)
                items(105) = layout.BuildHeading(StringTable2.GetText(601782), 0, 0, 0)
                items(17) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(549557), StringTable2.GetText(5977), 651, 1576, 0, 0, 0, "", 0, 0, 0)
                items(73) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(624294), StringTable2.GetText(20309), 806, 1809, 0, 0, 0, "", 0, 0, 0)
                items(106) = layout.BuildHeading(StringTable2.GetText(624333), 0, 0, 0)
                items(63) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(624370), StringTable2.GetText(619632), 784, 1747, 160, 0, 0, "", 0, 0, 0)

                ' The output block has four TextBoxSingleVarOutput_49 boxes that all pass 227,
                ' written in slot order 83, 85, 86, 84.
                layout.Push(205, 200)
                items(47) = layout.BuildHeading(StringTable2.GetText(546415), 0, 0, 0)
                items(83) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(85) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(86) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                items(84) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)

            ' Dialogs 178, 179 and 180 share title 544885 and many slot assignments, for example
            ' 5, 6, 87, 88, 89 and the 110 range. They differ mainly in the top input section, the
            ' forest plot subtypes and the final check boxes.
            Case 178
                title = StringTable2.GetText(544885)
                maxIndex = 156
                ReDim items(maxIndex)

                layout.Push(215, 200)
                items(128) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' The four single-variable inputs take slots 1, 3, 2 and 4 and pass 1812, 1813,
                ' 1814 and 1815 in call order.
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(624409), StringTable2.GetText(539774), 1812, 0, 0, 0, "", 0, 0, 0)
                items(3) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(624468), StringTable2.GetText(539774), 1813, 0, 0, 0, "", 0, 0, 0)
                items(2) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(624523), StringTable2.GetText(539774), 1814, 0, 0, 0, "", 0, 0, 0)
                items(4) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(624588), StringTable2.GetText(539774), 1815, 0, 0, 0, "", 0, 0, 0)

                items(129) = layout.BuildSubHeading(StringTable2.GetText(624649), 0, 0, 0, 0)

                items(5) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 1816, 0, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539869), 1817, 0, 0, 0, "", 0, 0, 0)
                items(130) = layout.BuildHeading(StringTable2.GetText(624686), 0, 0, 0)
                ' The list button with 809/1820 and 180 recurs unchanged in dialogs 179 and 180.
                items(87) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(624731), 1, 809, 1820, 180, 0, 0, "", 0, 0, 0)
                items(131) = layout.BuildHeading(StringTable2.GetText(624776), 0, 0, 0)
                items(7) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(624799), StringTable2.GetText(100855), 7, 1819, 110, 0, 0, "", 0, 0, 0)

                layout.Push(130, 110)
                items(132) = layout.BuildHeading(StringTable2.GetText(375654), 0, 0, 0)
                ' These three boxes share 1821. Only the first passes 1 as its second argument.
                items(18) = layout.BuildCheckBox(StringTable2.GetText(624860), 1, 1821, 0, "", 0, 0)
                items(19) = layout.BuildCheckBox(StringTable2.GetText(624919), 0, 1821, 0, "", 0, 0)
                items(20) = layout.BuildCheckBox(StringTable2.GetText(624978), 0, 1821, 0, "", 0, 0)

                ' Slots 16, 13 and 17, each passing 1 and 226, are repeated as they are in dialogs
                ' 179 and 180.
                items(16) = layout.BuildCheckBox(StringTable2.GetText(546386), 1, 226, 0, "", 0, 0)
                items(13) = layout.BuildCheckBox(StringTable2.GetText(625047), 1, 226, 0, "", 0, 0)
                items(17) = layout.BuildCheckBox(StringTable2.GetText(625086), 1, 226, 0, "", 0, 0)
                items(133) = layout.BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)
                items(12) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(542504), 9, 142, 0, 0, 0, "", 0, 0, 0)
                items(134) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                ' This box, with 1553, takes slot 127 here and in 179, but slot 20 in dialog 180.
                items(127) = layout.BuildCheckBox(StringTable2.GetText(600502), 1, 1553, 0, "", 0, 0)
                items(22) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                items(21) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(135) = layout.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)

                items(84) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625131), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(85) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625170), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(86) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625207), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)

                ' In the forest block, a label title comes before each forest builder. Each
                ' builder receives the array and the next slot number (72, 152 and 154), and none
                ' of those slots is written by any other line in this branch.
                layout.Push(110, 110)
                items(150) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.BeginGroup()
                items(9) = layout.BuildCheckBox(StringTable2.GetText(165809), 0, 226, 0, "", 0, 0)

                items(70) = layout.BuildLabelTitle(StringTable2.GetText(625234), 0, 0, 0, 0)
                items(71) = layout.BuildForestPlotButtons(_ForestSubType.PropsOR, 72, items, 0)
                items(155) = layout.BuildLabelTitle(StringTable2.GetText(625285), 0, 0, 0, 0)

                items(151) = layout.BuildForestPlotButtons(_ForestSubType.PropsRR, 152, items, 0)
                items(156) = layout.BuildLabelTitle(StringTable2.GetText(625336), 0, 0, 0, 0)

                items(153) = layout.BuildForestPlotButtons(_ForestSubType.PropsRD, 154, items, 0)
                ' The right-hand group puts a Radial scatter plot (slot 76) after box 44 and an
                ' L_Abbe plot (slot 65) after box 83. L_Abbe passes 0, 1, 1, 1, while Radial
                ' passes 0, 0, 1, 1.
                layout.ReturnToTop()
                layout.SetLeft(328)
                items(44) = layout.BuildCheckBox(StringTable2.GetText(625397), 1, 226, 0, "", 0, 0)
                items(75) = layout.BuildScatterPlot(_PlotSubType.Radial, 76, items, 0, 0, 1, 1)
                items(83) = layout.BuildCheckBox(StringTable2.GetText(625420), 1, 226, 0, "", 0, 0)
                items(64) = layout.BuildScatterPlot(_PlotSubType.L_Abbe, 65, items, 0, 1, 1, 1)

                layout.Push(125, 200)
                items(149) = layout.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)
                ' The string 625443 goes through FormatRange into the list button's string
                ' position, as sBlank does in dialog 177. Dialogs 179 and 180 use 626809 and
                ' 627142 at this point.
                Dim ssCmd As String = StringTable2.GetText(625443)
                items(89) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, layout.FormatRange(ssCmd, ""), 0, 0, 0)
                items(88) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                items(148) = layout.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                ' Ten boxes in slots 110 to 119 share 1510. ReturnToTop and SetLeft(285) then
                ' start seven more in slots 120 to 126. Every box passes 0 as its second argument.
                layout.BeginGroup()
                items(110) = layout.BuildCheckBox(StringTable2.GetText(625601), 0, 1510, 0, "", 0, 0)
                items(111) = layout.BuildCheckBox(StringTable2.GetText(625606), 0, 1510, 0, "", 0, 0)
                items(112) = layout.BuildCheckBox(StringTable2.GetText(625611), 0, 1510, 0, "", 0, 0)
                items(113) = layout.BuildCheckBox(StringTable2.GetText(625644), 0, 1510, 0, "", 0, 0)
                items(114) = layout.BuildCheckBox(StringTable2.GetText(625675), 0, 1510, 0, "", 0, 0)
                items(115) = layout.BuildCheckBox(StringTable2.GetText(625718), 0, 1510, 0, "", 0, 0)
                items(116) = layout.BuildCheckBox(StringTable2.GetText(625761), 0, 1510, 0, "", 0, 0)
                items(117) = layout.BuildCheckBox(StringTable2.GetText(625794), 0, 1510, 0, "", 0, 0)
                items(118) = layout.BuildCheckBox(StringTable2.GetText(625825), 0, 1510, 0, "", 0, 0)
                items(119) = layout.BuildCheckBox(StringTable2.GetText(625868), 0, 1510, 0, "", 0, 0)
                layout.ReturnToTop()
                layout.SetLeft(285)
                items(120) = layout.BuildCheckBox(StringTable2.GetText(625911), 0, 1510, 0, "", 0, 0)
                items(121) = layout.BuildCheckBox(StringTable2.GetText(625944), 0, 1510, 0, "", 0, 0)
                items(122) = layout.BuildCheckBox(StringTable2.GetText(625975), 0, 1510, 0, "", 0, 0)
                items(123) = layout.BuildCheckBox(StringTable2.GetText(626018), 0, 1510, 0, "", 0, 0)
                items(124) = layout.BuildCheckBox(StringTable2.GetText(626061), 0, 1510, 0, "", 0, 0)
                items(125) = layout.BuildCheckBox(StringTable2.GetText(626098), 0, 1510, 0, "", 0, 0)
                items(126) = layout.BuildCheckBox(StringTable2.GetText(626135), 0, 1510, 0, "", 0, 0)

            ' This dialog uses slots up to 176. It differs from 178 in its top section, a labelled
            ' two-by-two grid of single-variable inputs, and in moving the forest label and
            ' builder slots from 155/151/156/153 to 175/171/176/173.
            Case 179
                title = StringTable2.GetText(544885)
                maxIndex = 176
                ReDim items(maxIndex)

                layout.Push(152, 160)
                Dim ssCmd As String
                Dim nStartTitle As Integer = 190
                Dim nStartCovariate As Integer = 400
                ' nStartextRegScroll (160) is the fifth argument of the four grid text boxes, and
                ' textRegScrollWidth (200) goes to slots 5 and 6. Dialog 180 passes a literal 200
                ' for those two slots and 0 in its grid.
                Dim nStartextRegScroll As Integer = 160
                Dim textRegScrollWidth As Integer = 200
                items(137) = layout.BuildHeading(StringTable2.GetText(626172), 0, 0, 0)

                items(132) = layout.BuildLabelTitle(StringTable2.GetText(626209), nStartTitle, 0, 0, 0)
                items(160) = layout.FormatLineCommand(400, nStartTitle, 0, 0)
                ' IntegerDigits + 8 is read from layout when this call runs, so it depends on the
                ' state left by the calls before it.
                items(133) = layout.BuildLabelTitle(StringTable2.GetText(626288), 0, layout.IntegerDigits + 8, 0, 0)
                items(135) = layout.BuildLabelTitle(StringTable2.GetText(626321), 0, 0, 0, 0)

                layout.BeginRow()
                items(128) = layout.BuildLabelTitle(StringTable2.GetText(626362), nStartTitle, 0, 0, 0)
                items(129) = layout.BuildLabelTitle(StringTable2.GetText(626379), nStartCovariate, 0, 0, 0)
                layout.EndRow()
                items(159) = layout.FormatLineCommand(140, 0, 0, 0)
                layout.BeginRow()
                items(161) = layout.FormatLineCommand(400, nStartTitle, 0, 0)
                layout.EndRow()
                layout.SetColumnCount(2)
                items(162) = layout.BuildLabelTitle(StringTable2.GetText(626394), nStartTitle, 0, 0, 0)
                layout.BeginRow()
                items(164) = layout.BuildLabelTitle(StringTable2.GetText(626441), nStartCovariate, 0, 0, 0)
                layout.EndRow()
                items(130) = layout.BuildLabel(StringTable2.GetText(626488), 0, 0, 0, 0)
                layout.BeginRow()
                ' The grid rows take slots 1 and 2, then 3 and 4, passing 1825 to 1828 at 190 and
                ' 400. These are the values the header labels above receive.
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1825, nStartextRegScroll, nStartTitle, 0, "", 0, 0, 0)
                items(2) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1826, nStartextRegScroll, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()
                items(163) = layout.BuildLabelTitle(StringTable2.GetText(626525), nStartTitle, 0, 0, 0)
                layout.BeginRow()
                items(165) = layout.BuildLabelTitle(StringTable2.GetText(626572), nStartCovariate, 0, 0, 0)
                layout.EndRow()
                items(131) = layout.BuildLabel(StringTable2.GetText(626619), 0, 0, 0, 0)
                layout.BeginRow()
                items(3) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1827, nStartextRegScroll, nStartTitle, 0, "", 0, 0, 0)
                items(4) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1828, nStartextRegScroll, nStartCovariate, 0, "", 0, 0, 0)
                layout.EndRow()

                items(138) = layout.BuildSubHeading(StringTable2.GetText(624649), 0, 0, 0, 0)
                items(5) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 1816, textRegScrollWidth, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539869), 1817, textRegScrollWidth, 0, 0, "", 0, 0, 0)
                items(139) = layout.BuildHeading(StringTable2.GetText(624686), 0, 0, 0)
                items(87) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(624731), 1, 809, 1820, 180, 0, 0, "", 0, 0, 0)
                items(140) = layout.BuildHeading(StringTable2.GetText(624776), 0, 0, 0)
                ' This combo passes 200 in a position where dialog 178's matching call passes 0.
                items(7) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(624799), StringTable2.GetText(100855), 7, 1819, 110, 0, 200, "", 0, 0, 0)

                layout.Push(130, 110)
                items(141) = layout.BuildHeading(StringTable2.GetText(375654), 0, 0, 0)
                ' The label strings differ from dialog 178 (626652 onward here, 624860 onward
                ' there), while every number matches.
                items(18) = layout.BuildCheckBox(StringTable2.GetText(626652), 1, 1821, 0, "", 0, 0)
                items(19) = layout.BuildCheckBox(StringTable2.GetText(626701), 0, 1821, 0, "", 0, 0)
                items(20) = layout.BuildCheckBox(StringTable2.GetText(626750), 0, 1821, 0, "", 0, 0)

                items(16) = layout.BuildCheckBox(StringTable2.GetText(546386), 1, 226, 0, "", 0, 0)
                items(13) = layout.BuildCheckBox(StringTable2.GetText(625047), 1, 226, 0, "", 0, 0)
                items(17) = layout.BuildCheckBox(StringTable2.GetText(625086), 1, 226, 0, "", 0, 0)
                items(142) = layout.BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)

                items(12) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(542504), 9, 142, 0, 0, 0, "", 0, 0, 0)
                items(143) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(127) = layout.BuildCheckBox(StringTable2.GetText(600502), 1, 1553, 0, "", 0, 0)
                items(22) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                items(21) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(144) = layout.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)

                items(84) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625131), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(85) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625170), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(86) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625207), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)

                layout.Push(110, 110)
                items(166) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.BeginGroup()
                items(9) = layout.BuildCheckBox(StringTable2.GetText(165809), 0, 226, 0, "", 0, 0)

                items(70) = layout.BuildLabelTitle(StringTable2.GetText(625234), 0, 0, 0, 0)
                ' The forest subtypes are the same as in dialog 178, but the builders receive 72,
                ' 172 and 174. Slots 172 and 174 are not written by any other line here.
                items(71) = layout.BuildForestPlotButtons(_ForestSubType.PropsOR, 72, items, 0)
                items(175) = layout.BuildLabelTitle(StringTable2.GetText(625285), 0, 0, 0, 0)

                items(171) = layout.BuildForestPlotButtons(_ForestSubType.PropsRR, 172, items, 0)
                items(176) = layout.BuildLabelTitle(StringTable2.GetText(625336), 0, 0, 0, 0)

                items(173) = layout.BuildForestPlotButtons(_ForestSubType.PropsRD, 174, items, 0)
                layout.ReturnToTop()
                layout.SetLeft(328)
                items(44) = layout.BuildCheckBox(StringTable2.GetText(625397), 1, 226, 0, "", 0, 0)
                items(75) = layout.BuildScatterPlot(_PlotSubType.Radial, 76, items, 0, 0, 1, 1)
                items(83) = layout.BuildCheckBox(StringTable2.GetText(625420), 1, 226, 0, "", 0, 0)
                items(64) = layout.BuildScatterPlot(_PlotSubType.L_Abbe, 65, items, 0, 1, 1, 1)

                layout.Push(125, 200)
                items(158) = layout.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)
                ' ssCmd is declared without a value and is assigned only here, just before its
                ' use.
                ssCmd = StringTable2.GetText(626809)
                items(89) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, layout.FormatRange(ssCmd, ""), 0, 0, 0)
                items(88) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                items(157) = layout.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                layout.BeginGroup()
                items(110) = layout.BuildCheckBox(StringTable2.GetText(625601), 0, 1510, 0, "", 0, 0)
                items(111) = layout.BuildCheckBox(StringTable2.GetText(625606), 0, 1510, 0, "", 0, 0)
                items(112) = layout.BuildCheckBox(StringTable2.GetText(625611), 0, 1510, 0, "", 0, 0)
                items(113) = layout.BuildCheckBox(StringTable2.GetText(625644), 0, 1510, 0, "", 0, 0)
                items(114) = layout.BuildCheckBox(StringTable2.GetText(625675), 0, 1510, 0, "", 0, 0)
                items(115) = layout.BuildCheckBox(StringTable2.GetText(625718), 0, 1510, 0, "", 0, 0)
                items(116) = layout.BuildCheckBox(StringTable2.GetText(625761), 0, 1510, 0, "", 0, 0)
                items(117) = layout.BuildCheckBox(StringTable2.GetText(625794), 0, 1510, 0, "", 0, 0)
                items(118) = layout.BuildCheckBox(StringTable2.GetText(625825), 0, 1510, 0, "", 0, 0)
                items(119) = layout.BuildCheckBox(StringTable2.GetText(625868), 0, 1510, 0, "", 0, 0)
                ' As in dialog 178, the seven boxes after SetLeft(285) take slots 120 to 126 with
                ' 1510.
                layout.ReturnToTop()
                layout.SetLeft(285)
                items(120) = layout.BuildCheckBox(StringTable2.GetText(625911), 0, 1510, 0, "", 0, 0)
                items(121) = layout.BuildCheckBox(StringTable2.GetText(625944), 0, 1510, 0, "", 0, 0)
                items(122) = layout.BuildCheckBox(StringTable2.GetText(625975), 0, 1510, 0, "", 0, 0)
                items(123) = layout.BuildCheckBox(StringTable2.GetText(626018), 0, 1510, 0, "", 0, 0)
                items(124) = layout.BuildCheckBox(StringTable2.GetText(626061), 0, 1510, 0, "", 0, 0)
                items(125) = layout.BuildCheckBox(StringTable2.GetText(626098), 0, 1510, 0, "", 0, 0)
                items(126) = layout.BuildCheckBox(StringTable2.GetText(626135), 0, 1510, 0, "", 0, 0)

            ' This dialog uses slots up to 141. It has a three-column input grid, a single Means
            ' forest plot and five result check boxes.
            Case 180
                title = StringTable2.GetText(544885)
                maxIndex = 141
                ReDim items(maxIndex)

                layout.Push(155, 130)
                Dim ssCmd As String
                Dim nStartLeftTitle As Integer = 125
                Dim nStartReportOutput As Integer = 300
                Dim nStartRightTitle As Integer = 475
                items(117) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' The three header label titles get 125, 300 and 475, the same values passed to
                ' the two rows of three text boxes below.
                layout.SetColumnCount(2)
                items(139) = layout.BuildLabelTitle(StringTable2.GetText(626967), nStartLeftTitle, 0, 0, 0)
                layout.BeginRow()
                items(140) = layout.BuildLabelTitle(StringTable2.GetText(626992), nStartReportOutput, 0, 0, 0)
                items(141) = layout.BuildLabelTitle(StringTable2.GetText(627023), nStartRightTitle, 0, 0, 0)
                layout.EndRow()
                items(116) = layout.BuildLabel(StringTable2.GetText(627054), 0, 0, 0, 0)

                layout.BeginRow()
                ' The rows take slots 1, 2 and 3, then 4, 18 and 19, passing 1829 to 1834 in call
                ' order. Slots 5 and 6 go to the text boxes below.
                items(1) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1829, 0, nStartLeftTitle, 0, "", 0, 0, 0)
                items(2) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1830, 0, nStartReportOutput, 0, "", 0, 0, 0)
                items(3) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1831, 0, nStartRightTitle, 0, "", 0, 0, 0)
                layout.EndRow()
                items(115) = layout.BuildLabel(StringTable2.GetText(627073), 0, 0, 0, 0)

                layout.BeginRow()
                items(4) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1832, 0, nStartLeftTitle, 0, "", 0, 0, 0)
                items(18) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1833, 0, nStartReportOutput, 0, "", 0, 0, 0)
                items(19) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 1834, 0, nStartRightTitle, 0, "", 0, 0, 0)
                layout.EndRow()

                items(119) = layout.BuildSubHeading(StringTable2.GetText(624649), 0, 0, 0, 0)

                items(5) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 1816, 200, 0, 0, "", 0, 0, 0)
                items(6) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539869), 1817, 200, 0, 0, "", 0, 0, 0)
                items(118) = layout.BuildHeading(StringTable2.GetText(624686), 0, 0, 0)
                items(87) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(624731), 1, 809, 1820, 180, 0, 0, "", 0, 0, 0)

                layout.Push(130, 110)

                items(120) = layout.BuildHeading(StringTable2.GetText(375654), 0, 0, 0)
                items(16) = layout.BuildCheckBox(StringTable2.GetText(546386), 1, 226, 0, "", 0, 0)
                items(13) = layout.BuildCheckBox(StringTable2.GetText(625047), 1, 226, 0, "", 0, 0)
                items(17) = layout.BuildCheckBox(StringTable2.GetText(625086), 1, 226, 0, "", 0, 0)
                items(121) = layout.BuildSubHeading(StringTable2.GetText(540407), 0, 0, 0, 0)

                items(12) = layout.BuildComboButton(_ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(542504), 9, 142, 0, 0, 0, "", 0, 0, 0)
                items(122) = layout.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                items(20) = layout.BuildCheckBox(StringTable2.GetText(600502), 1, 1553, 0, "", 0, 0)
                items(22) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                items(21) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(123) = layout.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)

                items(84) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(625131), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                ' The last two list buttons use label strings 627088 and 627123, where dialogs 178
                ' and 179 use 625170 and 625207.
                items(85) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(627088), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)
                items(86) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(627123), 6, 50, 1169, 0, 0, 0, "", 0, 0, 0)

                layout.Push(110, 110)
                items(138) = layout.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                layout.BeginGroup()
                items(9) = layout.BuildCheckBox(StringTable2.GetText(165809), 0, 226, 0, "", 0, 0)
                ' A single Means forest builder receives slot 72. The Radial plot (75/76) stays in
                ' the left group here, and only box 83 and the L_Abbe plot (64/65) follow
                ' ReturnToTop and SetLeft(328).
                items(71) = layout.BuildForestPlotButtons(_ForestSubType.Means, 72, items, 0)
                items(44) = layout.BuildCheckBox(StringTable2.GetText(625397), 1, 226, 0, "", 0, 0)
                items(75) = layout.BuildScatterPlot(_PlotSubType.Radial, 76, items, 0, 0, 1, 1)
                layout.ReturnToTop()
                layout.SetLeft(328)
                items(83) = layout.BuildCheckBox(StringTable2.GetText(625420), 1, 226, 0, "", 0, 0)
                items(64) = layout.BuildScatterPlot(_PlotSubType.L_Abbe, 65, items, 0, 1, 1, 1)

                layout.Push(125, 200)
                ' Here ssCmd is assigned before the heading, whereas in 178 and 179 it is assigned
                ' after the heading.
                ssCmd = StringTable2.GetText(627142)
                items(137) = layout.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)
                items(89) = layout.BuildListButton(_ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, layout.FormatRange(ssCmd, ""), 0, 0, 0)

                items(88) = layout.BuildSingleVarTextBox(_ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                items(136) = layout.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                ' The five boxes share 1510 and are written in slot order 110, 111, 114, 112, 113,
                ' with no BeginGroup and no second group.
                items(110) = layout.BuildCheckBox(StringTable2.GetText(8914), 0, 1510, 0, "", 0, 0)
                items(111) = layout.BuildCheckBox(StringTable2.GetText(627203), 0, 1510, 0, "", 0, 0)
                items(114) = layout.BuildCheckBox(StringTable2.GetText(627212), 0, 1510, 0, "", 0, 0)
                items(112) = layout.BuildCheckBox(StringTable2.GetText(627227), 0, 1510, 0, "", 0, 0)
                items(113) = layout.BuildCheckBox(StringTable2.GetText(627258), 0, 1510, 0, "", 0, 0)

        End Select

    End Sub

End Module

End Namespace
