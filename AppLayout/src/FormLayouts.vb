' Builds the control layout for one of five related forms, chosen by layoutId 311 to 315. It does
' this by filling the caller's items array with the values returned from the panel's Build, Add
' and Set calls, and by setting the caller's title and upperBound. Every control is stored at a
' fixed index, so code that later reads items by position depends on these slots. Labels come from
' StringTable.Lookup by numeric key, and the panel carries its state from one call to the next:
' Add opens a section, PushState, PopState and SaveStart save and restore that state, and
' Deactivate/Activate pairs bracket a control that follows another, most with an explicit offset
' argument. Layouts 311 to 314 share one branch and vary through nested Select Case blocks, while
' 315 has its own sequence.
Option Explicit On

Imports PASS_15.Enums
Module FormLayouts

    ''' <summary>
    ''' All five parameters are ByRef. title, upperBound and items are outputs, and ReDim without
    ''' Preserve gives items a new array, so nothing passed in survives. panel is the builder whose
    ''' state each call advances. A layoutId outside 311 to 315 matches no Case, so the sub returns
    ''' leaving title, upperBound, items and panel as they were.
    ''' </summary>
    Public Sub BuildFormLayout(ByRef layoutId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        Dim firstListId, firstListHelpId, firstListIndent As Integer
        Dim rangeSize, rightTitleOffset, rangeIndent As Integer
        Dim listEntries As String
        Dim controlWidth, optionSize, leftOffset, rightOffset, optionIndent, comboIndent As Integer
        Dim firstComboOffset As Integer
        ' Only the 311 to 313 path fills ids, setting sixteen of its slots before handing it to
        ' LabelLayout.AddStandardRow.
        Dim ids As LabelLayout.ControlIds

        Select Case layoutId
            Case 311, 312, 313, 314
                ' Layout 314 gets its own title key, while 311, 312 and 313 share one.
                Select Case layoutId
                    Case 314
                        title = StringTable.Lookup(746050)
                    Case Else
                        title = StringTable.Lookup(746177)
                End Select
                ' 181 - 1 + 1 evaluates to 181, so ReDim allocates indices 0 through 181, which
                ' covers items(181), the highest slot set in this branch.
                upperBound = 181 - 1 + 1
                ReDim items(upperBound)
                controlWidth = 150
                ' This Add call opens the first section; the later Add calls each open a further
                ' section with their own pair of sizes.
                panel.Add(150, 270, True)

                ' Only 311, 312 and 313 fill items(1); for 314 the empty Case leaves that element
                ' as Nothing, the default for a String array element.
                Select Case layoutId
                    Case 311, 312, 313
                        items(1) = panel.BuildRow(1, 890, 2003, panel.NormalizeSelection(StringTable.Lookup(751603), ""), 150)
                    Case 314
                End Select

                items(41) = panel.BuildHeading(StringTable.Lookup(751628))

                ' The first list and the combo box after it vary by layout: each id gets its own
                ' list id and help id, and 314 uses a larger indent (200 instead of 80) and a
                ' larger combo offset (450 instead of 350).
                Select Case layoutId
                    Case 311
                        firstListId = 1949
                        firstListHelpId = 3410
                        firstListIndent = 80
                        firstComboOffset = 350
                    Case 312
                        firstListId = 1953
                        firstListHelpId = 3423
                        firstListIndent = 80
                        firstComboOffset = 350
                    Case 313
                        firstListId = 1954
                        firstListHelpId = 3424
                        firstListIndent = 80
                        firstComboOffset = 350
                    Case 314
                        firstListId = 1955
                        firstListHelpId = 3425
                        firstListIndent = 200
                        firstComboOffset = 450
                End Select

                items(7) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, firstListId, firstListHelpId, "", firstListIndent, 0, controlWidth)
                panel.Deactivate()
                ' This combo box sits between Deactivate and Activate and takes firstComboOffset
                ' as its offset; the same bracket recurs below for every control placed after
                ' another.
                items(163) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559324), StringTable.Lookup(2041), 888, 2004, "", 100, firstComboOffset, 86)
                panel.Activate()

                ' Layouts 311, 312 and 313 build the same controls in the same order. They differ
                ' in items(14), which is added only for 311, and in the help id passed for
                ' items(5): 3412, 3420 and 3421.
                Select Case layoutId
                    Case 311
                        items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                        items(39) = panel.BuildHeading(StringTable.Lookup(559360))
                        items(9) = panel.AddSelector(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747, "", 0, 0, controlWidth)
                        items(8) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029, "", 0, 0, controlWidth)
                        items(40) = panel.BuildHeading(StringTable.Lookup(315051))
                        items(6) = panel.AddRangeEntry(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(602147), 309, 2015, "", 0, 0, controlWidth)
                        items(149) = panel.BuildHeading(StringTable.Lookup(659542))
                        If layoutId = 311 Then
                            items(14) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751681), StringTable.Lookup(26057), 898, 3411, "", 0, 0, controlWidth)
                        End If
                        items(5) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751722), StringTable.Lookup(597967), 898, 3412, "", 0, 0, controlWidth)

                    Case 312
                        items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                        items(39) = panel.BuildHeading(StringTable.Lookup(559360))
                        items(9) = panel.AddSelector(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747, "", 0, 0, controlWidth)
                        items(8) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029, "", 0, 0, controlWidth)
                        items(40) = panel.BuildHeading(StringTable.Lookup(315051))
                        items(6) = panel.AddRangeEntry(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(602147), 309, 2015, "", 0, 0, controlWidth)
                        items(149) = panel.BuildHeading(StringTable.Lookup(659542))
                        If layoutId = 311 Then
                            items(14) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751681), StringTable.Lookup(26057), 898, 3411, "", 0, 0, controlWidth)
                        End If
                        items(5) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751722), StringTable.Lookup(597967), 898, 3420, "", 0, 0, controlWidth)

                    Case 313
                        items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                        items(39) = panel.BuildHeading(StringTable.Lookup(559360))
                        items(9) = panel.AddSelector(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747, "", 0, 0, controlWidth)
                        items(8) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029, "", 0, 0, controlWidth)
                        items(40) = panel.BuildHeading(StringTable.Lookup(315051))
                        items(6) = panel.AddRangeEntry(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(602147), 309, 2015, "", 0, 0, controlWidth)
                        items(149) = panel.BuildHeading(StringTable.Lookup(659542))
                        If layoutId = 311 Then
                            items(14) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751681), StringTable.Lookup(26057), 898, 3411, "", 0, 0, controlWidth)
                        End If
                        items(5) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751722), StringTable.Lookup(597967), 898, 3421, "", 0, 0, controlWidth)

                    ' Layout 314 keeps headings 38, 40 and 149 and range entries 8, 6 and 5, but
                    ' has no items(39), no selector at items(9) and no items(14). Its items(5)
                    ' help id is 3422.
                    Case 314
                        items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                        items(8) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029, "", 0, 0, controlWidth)
                        items(40) = panel.BuildHeading(StringTable.Lookup(315051))
                        items(6) = panel.AddRangeEntry(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(602147), 309, 2015, "", 0, 0, controlWidth)
                        items(149) = panel.BuildHeading(StringTable.Lookup(659542))
                        items(5) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751722), StringTable.Lookup(597967), 898, 3422, "", 0, 0, controlWidth)
                End Select

                ' With comboIndent at 265, the left combo boxes get an indent of 265 and the ones
                ' at offset 356 get 265 - 5 = 260.
                comboIndent = 265
                items(44) = panel.BuildHeading(StringTable.Lookup(751763))
                ' listEntries is the only non-empty entry string passed in this branch; every
                ' other control gets "".
                listEntries = StringTable.Lookup(751818)
                items(43) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(745067), 0, 1947, 3413, listEntries, 150, 0, controlWidth)
                items(42) = panel.BuildSubHeading(StringTable.Lookup(752008), 296, 0)
                panel.Deactivate()
                ' The second subheading is bracketed and given offset 356, the same offset the
                ' right-hand combo boxes below use.
                items(53) = panel.BuildSubHeading(StringTable.Lookup(752059), 285, 356)
                panel.Activate()
                ' The four combo boxes make two pairs. items(4) and items(180) take help id 3414
                ' with no offset; items(2) and items(179) take help id 3415 at offset 356.
                ' items(4) uses list id 892 and the other three use 893.
                items(4) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752112), StringTable.Lookup(752185), 892, 3414, "", comboIndent, 0, 25)
                panel.Deactivate()
                items(2) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752208), StringTable.Lookup(752185), 893, 3415, "", comboIndent - 5, 356, 25)
                panel.Activate()
                items(180) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752281), StringTable.Lookup(752185), 893, 3414, "", comboIndent, 0, 25)
                panel.Deactivate()
                items(179) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752354), StringTable.Lookup(752185), 893, 3415, "", comboIndent - 5, 356, 25)
                panel.Activate()
                items(45) = panel.BuildSubHeading(StringTable.Lookup(752427), 604)
                ' PushState saves the panel state before the left column's titles, so that
                ' PopState can return to it for the right column.
                panel.PushState()
                items(35) = panel.AddLabelTitle(StringTable.Lookup(288925))
                panel.Deactivate()
                items(36) = panel.AddLabelTitle(StringTable.Lookup(560566), 98)
                panel.Activate()

                ' With leftOffset at 45, each left range entry is given indent rangeIndent - 5 =
                ' 230 and offset 45 + 35 = 80, and follows its option list inside a
                ' Deactivate/Activate bracket.
                optionIndent = 45
                optionSize = 3
                rangeSize = 25
                rangeIndent = 235
                leftOffset = 45
                ' The three left option lists share list id 1946 and help id 3416 and differ in
                ' label and third argument (12, 18 and 0). Each is followed by a range entry with
                ' help id 3417.
                items(145) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747541), 12, 1946, 3416, "", optionIndent, leftOffset, optionSize)
                panel.Deactivate()
                items(161) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 308, 3417, "", rangeIndent - 5, leftOffset + 35, rangeSize)
                panel.Activate()
                items(146) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747588), 18, 1946, 3416, "", optionIndent, leftOffset, optionSize)
                panel.Deactivate()
                items(3) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(9032), 308, 3417, "", rangeIndent - 5, leftOffset + 35, rangeSize)
                panel.Activate()
                items(168) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747635), 0, 1946, 3416, "", optionIndent, leftOffset, optionSize)
                panel.Deactivate()
                items(162) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 3417, "", rangeIndent - 5, leftOffset + 35, rangeSize)
                panel.Activate()

                rightOffset = 353
                rightTitleOffset = 410
                ' SaveStart runs while the left column's state is still current. PopState then
                ' restores the state pushed before the left titles, and SetRange(3, 356, 50) is
                ' applied before the right-hand titles go in at offsets 353 and 410.
                panel.SaveStart()
                panel.PopState()
                panel.SetRange(3, 356, 50)
                items(34) = panel.AddLabelTitle(StringTable.Lookup(288925), rightOffset)
                panel.Deactivate()
                items(33) = panel.AddLabelTitle(StringTable.Lookup(560566), rightTitleOffset)
                panel.Activate()
                ' The right column repeats the option list and range entry pattern with two pairs
                ' instead of three, passing rightOffset to the lists and third arguments of 1 and
                ' 2.
                items(169) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747682), 1, 1946, 3416, "", optionIndent, rightOffset, optionSize)
                panel.Deactivate()
                items(164) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 308, 3417, "", rangeIndent - 5, 3, rightTitleOffset)
                panel.Activate()
                items(170) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(747729), 2, 1946, 3416, "", optionIndent, rightOffset, optionSize)
                panel.Deactivate()
                items(165) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(747776), StringTable.Lookup(20279), 307, 3417, "", rangeIndent - 5, 3, rightTitleOffset)
                panel.Activate()
                ' These 14 indices are exactly the slots filled from items(4) to items(165) above.
                ' The combo boxes come first, left pair then right pair (4, 180, 2, 179), followed
                ' by each option list and its range entry. Renumbering any of those slots means
                ' updating this array too.
                panel.AddRow(New Integer() {4, 180, 2, 179, 145, 161, 146, 3, 168, 162, 169, 164, 170, 165})

                ' This section holds three combo boxes under two headings, all called without the
                ' optional indent, offset and size arguments.
                panel.Add(175, 120)
                items(30) = panel.BuildHeading(StringTable.Lookup(563228))
                items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563294), StringTable.Lookup(749752), 1017, 2105)
                items(31) = panel.BuildHeading(StringTable.Lookup(232574))
                items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(622264), StringTable.Lookup(752512), 900, 3418)
                items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(622328), StringTable.Lookup(716706), 899, 3419)

                panel.Add(90, 60)
                items(28) = panel.BuildHeading(StringTable.Lookup(563484))
                ' Layouts 311 to 313 get five check boxes and a combo box with an empty label.
                ' Layout 314 gets three: items(181) and items(47) are the same calls as for the
                ' others, and items(173) takes the place of items(11) and items(178).
                Select Case layoutId
                    Case 311, 312, 313
                        items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(621309))
                        items(178) = panel.AddCheckBox(StringTable.Lookup(749835), 1, 1032, 0)
                        items(181) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, 0)
                        items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, 0)
                        items(37) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                        panel.Deactivate()
                        ' The combo box is bracketed by Deactivate and Activate so that it follows
                        ' the items(37) check box.
                        items(112) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                        panel.Activate()
                    Case 314
                        items(173) = panel.AddCheckBox(StringTable.Lookup(616880), 1, 1032, StringTable.Lookup(619063))
                        items(181) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, 0)
                        items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, 0)
                End Select

                ' LoadEntryValues receives items and panel once the check boxes are in place. The
                ' default check box and every control after it are added only after it returns.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(48) = panel.BuildHeading(StringTable.Lookup(563854))
                ' All four option lists share list id 234. items(20) uses help id 1040 and the
                ' other three use 1042, and items(57) passes 1 as its third argument where the
                ' others pass 3.
                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 3, 234, 1040, "", 0, 0, 120)
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1042, "", 0, 0, 120)
                items(56) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(703846), 3, 234, 1042, "", 0, 0, 120)
                items(57) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(752527), 1, 234, 1042, "", 0, 0, 120)
                items(50) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564143), "", 1034, 510, 0, 80)

                ' For 311 to 313, the shared block is built by LabelLayout.AddStandardRow with
                ' list id 1952 and sixteen slot indices, none of them filled elsewhere in this
                ' branch. The run from 108 to 122 skips 112, the index of the combo box set
                ' earlier. Layout 314 instead builds its own section with 195 as the second size
                ' and uses 1952 as the list id of items(23) and items(24).
                Select Case layoutId
                    Case 311, 312, 313
                        ids.Slot50 = 58
                        ids.Slot52 = 59
                        ids.Slot53 = 108
                        ids.Slot55 = 109
                        ids.Slot60 = 110
                        ids.Slot61 = 111
                        ids.Slot62 = 113
                        ids.Slot63 = 114
                        ids.Slot64 = 115
                        ids.Slot70 = 116
                        ids.Slot71 = 117
                        ids.Slot72 = 118
                        ids.Slot80 = 119
                        ids.Slot81 = 120
                        ids.Slot82 = 121
                        ids.Slot83 = 122
                        LabelLayout.AddStandardRow(1952, ids, items, panel, 195)
                    Case 314
                        panel.Add(170, 195)
                        items(51) = panel.BuildHeading(StringTable.Lookup(617222))
                        panel.PushState()
                        items(174) = panel.AddCheckBox(StringTable.Lookup(654284), 1, 1032)
                        items(54) = panel.ScatterPlotButton()
                        panel.Deactivate()
                        items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                        panel.Activate()
                        items(52) = panel.BuildHeading(StringTable.Lookup(321322))
                        items(15) = panel.AddLabel(StringTable.Lookup(605984))
                        panel.Deactivate()
                        ' The second label's offset is derived from the panel's current Indent and
                        ' Margin: 3 less than their sum.
                        items(27) = panel.AddLabel(StringTable.Lookup(606033), panel.Indent + panel.Margin - 3)
                        panel.Activate()
                        items(23) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606099), 0, 1952, 1043)
                        items(24) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606175), 0, 1952, 1044)
                End Select

                ' The final section is built the same way for all of 311 to 314. SetBounds(90, 60)
                ' is called before the four option lists, then PushState and SetBounds(135, 140)
                ' before the five combo boxes.
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                ' These four lists all share list id 234 and help id 1041, and differ only in
                ' label and third argument.
                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                items(60) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1041)
                items(61) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(685056), 2, 234, 1041)
                items(62) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(749998), 1, 234, 1041)
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(135, 140)
                ' Every combo box in this group uses help id 1132. items(158) and items(155) reuse
                ' the label keys of the items(5) and items(14) range entries, with list ids 1950
                ' and 1951.
                items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(255454), StringTable.Lookup(319997), 401, 1132)
                items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
                items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                items(158) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(751722), StringTable.Lookup(601635), 1950, 1132)
                items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(751681), StringTable.Lookup(601623), 1951, 1132)

            ' Layout 315 has its own sequence. It calls the four-argument BuildRow, and it uses
            ' the N_GE4 and Prop01 range types, which the other layouts do not.
            Case 315
                title = StringTable.Lookup(596287)
                ' An upper bound of 170 covers the highest slot set in this branch, items(161).
                upperBound = 170
                ReDim items(upperBound)
                panel.Add(150, 270, True)
                items(1) = panel.BuildRow(2, 1956, panel.NormalizeSelection(StringTable.Lookup(752562), ""), 150)
                items(40) = panel.BuildHeading(StringTable.Lookup(752609))
                ' items(41) is the only control here with a non-empty entry string. Like items(7)
                ' and items(10), it passes 0 as its last argument, where layouts 311 to 314 pass
                ' controlWidth.
                items(41) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(752660), 0, 1958, 3426, StringTable.Lookup(752691), 80, 0, 0)
                items(34) = panel.BuildHeading(StringTable.Lookup(686635))
                items(7) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1949, 3410, "", 80, 0, 0)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(33) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddSelector(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(32) = panel.BuildHeading(StringTable.Lookup(315051))
                ' The N_GE4 entry uses ids 340 and 3427 in place of the 309 and 2015 of the
                ' AtLeastOne entry in layouts 311 to 314.
                items(6) = panel.AddRangeEntry(PASS_15.Enums._RangeType.N_GE4, StringTable.Lookup(255454), StringTable.Lookup(602147), 340, 3427)
                items(35) = panel.BuildHeading(StringTable.Lookup(752708))
                ' These Corr_GTNeg1_LT1 entries keep the label keys of items(14) and items(5) from
                ' layout 311, but here they sit at items(2) and items(3) with list id 341.
                items(2) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751681), StringTable.Lookup(26057), 341, 3411)
                items(3) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(751722), StringTable.Lookup(597967), 341, 3428)
                items(10) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601628), 0, 1957, 1040, "", 120, 0, 0)
                items(36) = panel.BuildHeading(StringTable.Lookup(752763))
                items(4) = panel.AddRangeEntry(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(752812), StringTable.Lookup(37082), 341, 3429)

                panel.Add(95, 60)
                items(29) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                ' These two check boxes pass panel.Indent + 20 where layouts 311 to 313 pass 0, so
                ' the value follows the panel's indent at the moment of the call.
                items(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                panel.Deactivate()
                items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                panel.Activate()

                ' As in the other branch, LoadEntryValues runs after the check boxes and before
                ' the default check box.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(30) = panel.BuildHeading(StringTable.Lookup(563854))
                ' Each of these four lists passes 4 as its third argument and 100 as its last
                ' argument; items(22) alone uses help id 1042.
                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040, "", 0, 0, 100)
                items(140) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040, "", 0, 0, 100)
                items(141) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(607983), 4, 234, 1040, "", 0, 0, 100)
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(703846), 4, 234, 1042, "", 0, 0, 100)
                items(31) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564143), "", 1034, 510, 0, 80)
                ' Here AddStandardRow gets list id 1924, no ControlIds, and 150 as its last
                ' argument instead of 195.
                LabelLayout.AddStandardRow(1924, items, panel, 150)

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                ' Unlike items(21), these three lists pass help id 1040 or 1042 and a last
                ' argument of 90.
                items(143) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1040, "", 0, 0, 90)
                items(144) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(607983), 2, 234, 1040, "", 0, 0, 90)
                items(145) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(703846), 2, 234, 1042, "", 0, 0, 90)
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The PushState before SetBounds(115, 140) is matched by the PopState below. That
                ' returns the panel to the saved state for the second group of combo boxes, which
                ' then gets SetRange(325, 110, 140) instead of new bounds.
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564702), StringTable.Lookup(703873), 436, 1132)
                items(155) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(255454), StringTable.Lookup(319997), 401, 1132)
                items(153) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                items(157) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
                panel.PopState()
                panel.SetRange(325, 110, 140)
                ' items(151) and items(152) use the same list ids and value keys as items(155) and
                ' items(158) in layouts 311 to 314 (1951 with 601623, 1950 with 601635), but with
                ' different labels.
                items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752857), StringTable.Lookup(601623), 1951, 1132)
                items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(752884), StringTable.Lookup(601635), 1950, 1132)
                items(156) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(731781), StringTable.Lookup(33429), 1880, 1132)
        End Select

    End Sub

End Module
