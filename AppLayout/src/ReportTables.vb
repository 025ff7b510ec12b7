Imports PASS_15.Enums

''' <summary>
''' Builds the list of controls for one of five screens, chosen by the form number passed to
''' BuildRows: 350, 355, 356, 357 or 358. Each case sets form_name from the same StringTable key,
''' fixes item_count, reallocates i, and then makes a fixed run of calls on the PanelState c,
''' storing each returned string in a slot of i that the case chooses. One c serves the whole run,
''' so the order of calls on it matters: Add, SetBounds, SetControlOffset and the
''' Deactivate/Activate pairs come before the calls they precede, and cases 350, 355 and 358 read
''' c.Indent and c.Margin back from it. Partway through every case, LabelLayout.LoadEntryValues and
''' then LabelLayout.AddStandardRow are handed both i and c. Each case picks its own slot numbers,
''' so one slot can hold different kinds of control on different screens.
''' </summary>
Module ReportTables
    ''' <summary>
    ''' Fills i with the controls for one screen, chosen by form, and sets form_name and item_count.
    ''' i is ByRef because each case replaces it with ReDim, and a ByVal array parameter would leave
    ''' the caller's array unchanged. A form value with no matching Case assigns nothing, so
    ''' form_name, item_count and i keep whatever the caller passed in.
    ''' </summary>
    Public Sub BuildRows(ByRef form As Integer, ByRef form_name As String, ByRef item_count As Integer, ByRef i As String(), ByRef c As LabelLayout.PanelState)
        ' Slot numbers do not follow the order on screen. The calls run in the order written, and
        ' c carries state between them (Indent and Margin are read back part way through), so
        ' moving a call can change what follows it even when its slot number stays the same.
        Select Case form
            ' The case has no branches, so every slot listed under it is assigned on each call
            ' with form 350, in the order written.
            Case 350 'rows per page
                ' All five cases read form_name from StringTable key 596287, so form_name alone
                ' does not tell the caller which screen was built.
                form_name = StringTable.Lookup(596287)
                ' The highest slot this case fills is 131, so slots 132 to 140 stay Nothing after
                ' the call.
                item_count = 140
                ' ReDim without Preserve makes a new array with item_count + 1 entries, 0 through
                ' 140, and drops anything from an earlier call. Slot 0 is never set here, and
                ' every slot not assigned below stays Nothing. A slot number above item_count
                ' throws IndexOutOfRangeException.
                ReDim i(item_count)

                ' WIDTH feeds the first c.Add and the offset values of both combo runs, so
                ' changing it moves both. For example, 200 would turn WIDTH + 142 into 342 and
                ' WIDTH + 300 into 500.
                Dim WIDTH As Integer = 192
                ' row_height goes to BuildRow and to the list buttons at i(33) and i(45). The
                ' other list buttons here pass TOP, TOP + 30 or literal values.
                Dim row_height As Integer = 110

                ' This Add runs before any control is built, so every heading and Add call below
                ' starts from the state it leaves in c.
                c.Add(WIDTH, 270, True)

                ' The third value is the looked-up string passed through NormalizeSelection with
                ' an empty second value. The list buttons at i(73), i(45), i(121) and i(123) use
                ' the same pattern.
                i(1) = c.BuildRow(1, 2227, c.NormalizeSelection(StringTable.Lookup(758111), ""), row_height)
                ' A heading takes only a label but still occupies a slot in i, so that slot number
                ' is not available for a control.
                i(32) = c.BuildHeading(StringTable.Lookup(758136))
                i(33) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758165), 0, 2235, 3558, "", row_height)
                ' i(38) and i(92) are consecutive headings with no control between them. The two
                ' range boxes after them follow the second one.
                i(38) = c.BuildHeading(StringTable.Lookup(559349))
                i(92) = c.BuildHeading(StringTable.Lookup(559360))
                ' This short AddRangeBox form takes a range type, two looked-up strings and two
                ' numbers. The longer form at i(6) adds an empty string, 0 and two layout values.
                i(8) = c.AddRangeBox(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                ' Case 358 repeats these Power and Alpha range boxes with the same keys and
                ' numbers in slots 8 and 7. Cases 356 and 357 place them in slots 31 and 32.
                i(7) = c.AddRangeBox(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 3549)
                ' A heading with key 315051 is built in all five cases, right before the NGroup
                ' range box.
                i(93) = c.BuildHeading(StringTable.Lookup(315051))
                ' Case 355 repeats this call exactly. Cases 356 and 357 use _RangeType.NGroup_GT1
                ' with 1897 and a different second key.
                i(5) = c.AddRangeBox(_RangeType.NGroup, StringTable.Lookup(710473), StringTable.Lookup(602147), 351, 3550)
                i(97) = c.BuildHeading(StringTable.Lookup(559948))
                i(36) = c.BuildSubHeading(StringTable.Lookup(758206))

                ' TOP is the last value of the combo box at i(2) and of the list buttons at i(73)
                ' and i(123). i(31) gets TOP + 30 = 125.
                Dim TOP As Integer = 95
                ' Both combo runs pass WIDTH2 as their seventh value, either as 100 or as 100 + 2
                ' = 102.
                Dim WIDTH2 As Integer = 100

                ' This short AddComboBox form ends with TOP. The long form used inside a
                ' Deactivate run instead ends with an empty string and three layout values.
                i(2) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758273), StringTable.Lookup(9035), 350, 3551, TOP)

                ' The list button takes the NormalizeSelection result as its sixth value and TOP
                ' as its seventh. The combo run for i(74) to i(77) follows it.
                i(73) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758363), 1, 2237, 3560, c.NormalizeSelection(StringTable.Lookup(758308), ""), TOP)

                ' Only combo boxes are added between Deactivate and Activate. Each one passes its
                ' layout values explicitly, and Activate comes back before the next range box.
                c.Deactivate()

                ' With WIDTH = 192, i(3) gets 299 and 192 + 142 = 334. i(74) to i(77) then
                ' alternate between 102 at 331 and 100 at 492.
                i(3) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758424), StringTable.Lookup(222935), 470, 3552, "", 299, WIDTH + 142, 1)
                ' All four combos in this run pass 2238 and 44. They differ only in their labels,
                ' the numbers 3561 to 3564 and the alternating pair of offsets.
                i(74) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758459), StringTable.Lookup(20279), 2238, 3561, "", WIDTH2 + 2, WIDTH + 139, 44)
                ' i(75) and i(76) take key 1979 as their second value, while i(74) and i(77) take
                ' 20279. The offset pairs alternate on a different pattern.
                i(75) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758520), StringTable.Lookup(1979), 2238, 3562, "", WIDTH2, WIDTH + 300, 44)
                i(76) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758577), StringTable.Lookup(1979), 2238, 3563, "", WIDTH2 + 2, WIDTH + 139, 44)
                i(77) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758644), StringTable.Lookup(20279), 2238, 3564, "", WIDTH2, WIDTH + 300, 44)

                ' This is the first of four Deactivate and Activate pairs in this case. Each
                ' Deactivate is closed by an Activate before the next Deactivate.
                c.Activate()
                ' c.Indent and c.Margin are read at this point, so they reflect every call made on
                ' c before it. Moving this line or the calls above it changes the values it
                ' receives.
                i(6) = c.AddRangeBox(_RangeType.GT0, StringTable.Lookup(678154), StringTable.Lookup(20279), 736, 3553, "", 0, c.Indent + 15, c.Margin - 15)

                ' This passes row_height (110) last, where i(73) and i(123) pass TOP (95).
                i(45) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(695183), 1, 2236, 3559, c.NormalizeSelection(StringTable.Lookup(758707), ""), row_height)

                ' The second pair brackets a single combo box, i(4).
                c.Deactivate()
                ' With WIDTH = 192 this passes 289 and 192 + 152 = 344, while i(3) above passes
                ' 299 and 334.
                i(4) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758732), StringTable.Lookup(758799), 2234, 3554, "", 289, WIDTH + 152, 1)

                c.Activate()
                ' The subheading comes before the tool button and the list and range boxes that
                ' follow it.
                i(91) = c.BuildSubHeading(StringTable.Lookup(758812))
                ' The tool button gets only the enum value here. Cases 356 and 357 pass 0 and 1424
                ' as well.
                i(10) = c.AddToolButton(_ToolButton.StdDev)

                ' This list button and the range box at i(122) end with three zeros, not a single
                ' value or c-derived offsets.
                i(121) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758888), 0, 2247, 3570, c.NormalizeSelection(StringTable.Lookup(758857), ""), 0, 0, 0)
                ' The SD range box with key 631544, 349 and 3556 appears with the same values in
                ' all five cases.
                i(122) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 349, 3556, "", 0, 0, 0)

                ' This passes TOP = 95. Case 355 passes WIDTH1, which is also 95, so both screens
                ' give this list button the same number.
                i(123) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759022), 0, 2251, 3571, c.NormalizeSelection(StringTable.Lookup(758943), ""), TOP)
                ' The third pair opens here and brackets the five combos i(124) to i(128).
                c.Deactivate()
                ' These offsets are one larger than the run at i(74) to i(77). i(124) gets 299 and
                ' 334, i(125) and i(127) get 102 at 332, and i(126) and i(128) get 100 at 493.
                i(124) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759069), StringTable.Lookup(222935), 470, 3572, "", 299, WIDTH + 142, 1)
                i(125) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759100), StringTable.Lookup(20279), 2238, 3573, "", WIDTH2 + 2, WIDTH + 140, 44)
                i(126) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759159), StringTable.Lookup(1979), 2238, 3574, "", WIDTH2, WIDTH + 301, 44)
                i(127) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759214), StringTable.Lookup(1979), 2238, 3575, "", WIDTH2 + 2, WIDTH + 140, 44)
                i(128) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759279), StringTable.Lookup(20279), 2238, 3576, "", WIDTH2, WIDTH + 301, 44)
                ' With the third pair closed, the item list and the range box below run outside a
                ' Deactivate bracket.
                c.Activate()

                ' BuildItemList gets 1 and its result goes to i(129), right before the range box
                ' that reads c.Indent and c.Margin again.
                i(129) = c.BuildItemList(1)
                ' This uses the same offsets as i(6), but they are read here, after every call
                ' since then. If c.Indent were 40 and c.Margin 300 at this point, it would pass 55
                ' and 285.
                i(130) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(759340), StringTable.Lookup(20279), 736, 3577, "", 0, c.Indent + 15, c.Margin - 15)

                i(131) = c.BuildSubHeading(StringTable.Lookup(759377))
                ' TOP + 30 evaluates to 125 here.
                i(31) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759450), 0, 2250, 3578, "", TOP + 30, 0, 0)
                ' This passes _RangeType.Corr_GTNeg1_LT1 with key 37075 and 3557. Cases 356 and
                ' 357 pass Corr_GE0_LT1, key 37082 and 3579, followed by three zeros.
                i(30) = c.AddRangeBox(_RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(632059), StringTable.Lookup(37075), 461, 3557)
                ' The check box and list sections after this start from the state this Add sets,
                ' not from the WIDTH and 270 given at the start.
                c.Add(80, 60)
                i(94) = c.BuildHeading(StringTable.Lookup(563484))
                ' The fourth value of AddCheckBox is a looked-up string for i(11) and i(28), and
                ' c.Indent + 20 for i(113) and i(47).
                i(11) = c.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(759505))
                ' c.Indent + 20 is evaluated at each call. i(113) and i(47) receive the same
                ' number only if the call for i(113) leaves c.Indent unchanged.
                i(113) = c.AddCheckBox(StringTable.Lookup(563607), 1, 2104, c.Indent + 20)
                i(47) = c.AddCheckBox(StringTable.Lookup(563638), 1, 1450, c.Indent + 20)
                i(28) = c.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                c.Deactivate()
                ' The combo has an empty label and passes 0, 0 and 205 as its layout values. The
                ' matching combo in cases 356 and 357 passes 60, 205 and 1.
                i(46) = c.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                c.Activate()

                ' The three slot values are set before the call that receives c3. Slots 85, 86 and
                ' 87 are not assigned anywhere else in this case, so a control placed in one of
                ' them would share a slot number with what c3 names.
                Dim c3 As New LabelLayout.EntryScope
                c3.Slot102 = 85
                c3.Slot104 = 86
                c3.Slot107 = 87
                ' LoadEntryValues runs after the fourth pair has closed, so c is back in its
                ' active state when it receives c.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, c3, i, c)

                ' In every case the default check box is added right after LoadEntryValues. Its
                ' slot is 90 here and in cases 356, 357 and 358, but 92 in case 355.
                i(90) = c.AddDefaultCheckBox()
                ' This heading opens a section of eight list buttons, ending at i(44).
                i(95) = c.BuildHeading(StringTable.Lookup(563854))
                ' The first two list buttons pass 1040 and the rest pass 1042. The lower list
                ' after SetBounds(80, 60) repeats the same split.
                i(20) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                i(40) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                ' Every button in this section passes 234 as its fourth value. Only the label, the
                ' third value (2, 3 or 4) and 1040 or 1042 change.
                i(22) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 2, 234, 1042)
                i(41) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759522), 3, 234, 1042)
                i(42) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 3, 234, 1042)
                ' The slots run 20, 40, 22, 41, 42, 100, 43 and 44 in screen order, so i(100) sits
                ' among the twenties and forties.
                i(100) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 2, 234, 1042)
                i(43) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 3, 234, 1042)
                i(44) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(651294), 3, 234, 1042)
                i(96) = c.BuildHeading(StringTable.Lookup(564143))
                ' AddTextBox receives two keys, 510, 0 and 80. Cases 356 and 357 call
                ' AddValueTextBox at this point instead, with 1034 and WIDTH3 = 80.
                i(13) = c.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddStandardRow receives both i and c. It gets 2233 here and in case 358, 2245 in
                ' case 355, and 2259 in cases 356 and 357.
                LabelLayout.AddStandardRow(2233, i, c, 170)

                ' The 170, 170 given to Add here matches the 170 passed last to AddStandardRow
                ' just before it.
                c.Add(170, 170)
                i(18) = c.BuildHeading(StringTable.Lookup(564322))

                ' This lower list is set up by SetBounds(80, 60). The same two numbers went to
                ' c.Add earlier, but through a different call.
                c.SetBounds(80, 60)
                ' These six buttons reuse the keys of the list above: 559391, 559413, 605377,
                ' 631309, 759531 and 601495. Their third values are the same or smaller, for
                ' example 3 for i(21) against 4 for i(20).
                i(21) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 3, 234, 1040)
                i(56) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                i(57) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, 234, 1042)
                i(58) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, 234, 1042)
                i(112) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 1, 234, 1042)
                i(59) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 2, 234, 1042)
                ' The heading i(19) comes before the second SetBounds, which gives the combo list
                ' below its own bounds.
                i(19) = c.BuildHeading(StringTable.Lookup(564588))

                ' SetBounds keeps the first value at 80 and raises the second from 60 to 140 for
                ' the combo list.
                c.SetBounds(80, 140)
                ' All ten combos in this run use the short form with 1132 and sit outside any
                ' Deactivate pair, so none of them passes explicit layout values.
                i(102) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(712938), StringTable.Lookup(697572), 2229, 1132)
                i(114) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759536), StringTable.Lookup(759553), 2260, 1132)
                ' i(108) and i(107) reuse labels 559391 and 559413, which the two list sections
                ' above also use.
                i(108) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)
                i(107) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                i(104) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2230, 1132)
                i(105) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(684440), StringTable.Lookup(230664), 2231, 1132)
                i(106) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(605377), StringTable.Lookup(330300), 2232, 1132)
                i(109) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 426, 1132)
                i(111) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759531), StringTable.Lookup(759568), 2254, 1132)
                ' This is the last call for form 350. Nothing runs after End Select, so i,
                ' form_name and item_count go back to the caller as they stand here.
                i(110) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 1650, 1132)


            ' This case follows case 350 but uses WIDTH4 = 220 and different slots. i(90) is a
            ' heading and the default check box goes to i(92), the reverse of case 350. i(114) is
            ' a subheading here, not a combo box.
            Case 355 'rows per page -> parameters
                form_name = StringTable.Lookup(596287)
                ' The highest slot filled in this case is 131, the same as in case 350, so slots
                ' 132 to 140 stay Nothing.
                item_count = 140
                ReDim i(item_count)

                Dim MULTIPLIER As Integer = 35

                Dim WIDTH4 As Integer = 220
                ' BuildRow gets a literal 230 in this case. ROW_HEIGHT goes only to the list
                ' buttons at i(33), i(8) and i(45).
                Dim ROW_HEIGHT As Integer = 110

                ' WIDTH4 is 220 here, against 192 in cases 350 and 358. Every offset built from it
                ' below shifts by the difference.
                c.Add(WIDTH4, 270, True)

                i(1) = c.BuildRow(1, 2239, c.NormalizeSelection(StringTable.Lookup(759571), ""), 230)
                i(32) = c.BuildHeading(StringTable.Lookup(759584))
                ' This matches i(33) in case 350 except that it passes 3565 instead of 3558.
                i(33) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759641), 0, 2235, 3565, "", ROW_HEIGHT)
                ' Slot 8 holds a list button here, where case 350 puts the Power range box. A slot
                ' number does not name the same control from one case to another.
                i(8) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(722609), 0, 1510, 2917, "", ROW_HEIGHT)
                i(38) = c.BuildHeading(StringTable.Lookup(717370))
                ' _RangeType.CL, with 518 and 2910, takes slot 7, which holds the Alpha range box
                ' in case 350.
                i(7) = c.AddRangeBox(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2910)

                i(93) = c.BuildHeading(StringTable.Lookup(315051))
                ' This call is identical to i(5) in case 350.
                i(5) = c.AddRangeBox(_RangeType.NGroup, StringTable.Lookup(710473), StringTable.Lookup(602147), 351, 3550)

                ' WIDTH3 feeds i(2) and the seventh values of the second combo run, where it gives
                ' 80 and 80 + 2 = 82.
                Dim WIDTH3 As Integer = 80
                i(90) = c.BuildHeading(StringTable.Lookup(759672))

                ' This passes WIDTH3 (80) in the position where case 350 passes TOP (95).
                i(2) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758273), StringTable.Lookup(9035), 350, 3566, WIDTH3)

                ' i(45) follows i(2) directly. This case has no i(73) list button and no first
                ' four-combo run, so it has two Deactivate pairs before the check boxes instead of
                ' three.
                i(45) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(695183), 1, 2236, 3559, c.NormalizeSelection(StringTable.Lookup(758707), ""), ROW_HEIGHT)

                c.Deactivate()
                ' With WIDTH4 = 220 this passes 250 and 220 + 157 = 377.
                i(4) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758732), StringTable.Lookup(759747), 2234, 3554, "", 250, WIDTH4 + 157, 1)

                c.Activate()
                ' Slot 3 is a range box here but a combo box in case 350. This call uses the short
                ' form, with no c.Indent or c.Margin values.
                i(3) = c.AddRangeBox(_RangeType.GT0, StringTable.Lookup(759764), StringTable.Lookup(222935), 470, 3567)

                ' i(91) is a heading here, where case 350 builds a subheading in slot 91.
                i(91) = c.BuildHeading(StringTable.Lookup(759837))
                i(114) = c.BuildSubHeading(StringTable.Lookup(758812))

                ' Case 350 makes the same one-value tool button call.
                i(10) = c.AddToolButton(_ToolButton.StdDev)
                ' WIDTH1 is passed last to i(123) and, as WIDTH1 + 30 = 125, to i(31). These are
                ' the numbers case 350 gets from TOP.
                Dim WIDTH1 As Integer = 95

                ' These two calls match i(121) and i(122) in case 350 key for key.
                i(121) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758888), 0, 2247, 3570, c.NormalizeSelection(StringTable.Lookup(758857), ""), 0, 0, 0)
                i(122) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 349, 3556, "", 0, 0, 0)

                i(123) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759022), 0, 2251, 3571, c.NormalizeSelection(StringTable.Lookup(758943), ""), WIDTH1)

                c.Deactivate()
                ' With WIDTH4 = 220, i(124) gets 250 and 362. i(125) and i(127) get 82 at 360, and
                ' i(126) and i(128) get 80 at 501.
                i(124) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759906), StringTable.Lookup(222935), 470, 3572, "", 250, WIDTH4 + 142, 1)
                i(125) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759100), StringTable.Lookup(20279), 2238, 3573, "", WIDTH3 + 2, WIDTH4 + 140, 44)
                ' WIDTH4 + 281 gives 501 here. Case 350 adds 301 to a smaller width and gets 493
                ' for the same slots.
                i(126) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759159), StringTable.Lookup(1979), 2238, 3574, "", WIDTH3, WIDTH4 + 281, 44)
                i(127) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759214), StringTable.Lookup(1979), 2238, 3575, "", WIDTH3 + 2, WIDTH4 + 140, 44)
                i(128) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759279), StringTable.Lookup(20279), 2238, 3576, "", WIDTH3, WIDTH4 + 281, 44)
                c.Activate()

                i(129) = c.BuildItemList(1)
                ' As in case 350, the offsets are read from c at this call, after all the calls
                ' before it.
                i(130) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(759340), StringTable.Lookup(20279), 736, 3577, "", 0, c.Indent + 15, c.Margin - 15)

                i(131) = c.BuildSubHeading(StringTable.Lookup(759377))
                i(31) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759450), 0, 2250, 3578, "", WIDTH1 + 30, 0, 0)
                i(30) = c.AddRangeBox(_RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(632059), StringTable.Lookup(37075), 461, 3557)
                ' From this Add through i(46), every call matches case 350 with the same keys,
                ' numbers and slots.
                c.Add(80, 60)
                i(94) = c.BuildHeading(StringTable.Lookup(563484))
                i(11) = c.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(759505))
                i(113) = c.AddCheckBox(StringTable.Lookup(563607), 1, 2104, c.Indent + 20)
                i(47) = c.AddCheckBox(StringTable.Lookup(563638), 1, 1450, c.Indent + 20)
                i(28) = c.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                c.Deactivate()
                i(46) = c.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                c.Activate()

                Dim c3 As New LabelLayout.EntryScope
                c3.Slot102 = 85
                c3.Slot104 = 86
                c3.Slot107 = 87
                ' This passes SectionKind.ScreenIds where cases 350 and 358 pass Standard. It uses
                ' the same c3 slots, 85 to 87, which are not assigned elsewhere in this case.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, c3, i, c)

                ' Slot 92 holds the default check box in this case, and slot 90 holds the heading
                ' added earlier.
                i(92) = c.AddDefaultCheckBox()

                i(95) = c.BuildHeading(StringTable.Lookup(563854))
                ' This list has six buttons, not eight. There is no i(22) or i(41), and i(20),
                ' i(40) and i(44) use keys different from case 350.
                i(20) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(632109), 4, 234, 1040)
                i(40) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759939), 3, 234, 1040)
                i(42) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 3, 234, 1042)
                i(100) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 2, 234, 1042)
                i(43) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 3, 234, 1042)
                i(44) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759946), 3, 234, 1042)
                i(96) = c.BuildHeading(StringTable.Lookup(564143))
                ' This text box call is identical to i(13) in cases 350 and 358.
                i(13) = c.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(2245, i, c, 170)

                ' The lower list is prepared the same way as in case 350, with Add(170, 170) and
                ' then SetBounds(80, 60).
                c.Add(170, 170)
                i(18) = c.BuildHeading(StringTable.Lookup(564322))

                c.SetBounds(80, 60)
                ' Five buttons here against six in case 350, since there is no i(57). i(21) also
                ' passes 2 where case 350 passes 3.
                i(21) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(632109), 2, 234, 1040)
                i(56) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759939), 3, 234, 1040)
                i(58) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, 234, 1042)
                i(112) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 1, 234, 1042)
                i(59) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 2, 234, 1042)
                i(19) = c.BuildHeading(StringTable.Lookup(564588))

                ' Eight combos here against ten in case 350. Slot 114 already holds the subheading
                ' built earlier, and no i(106) is built.
                c.SetBounds(80, 140)
                i(102) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759963), StringTable.Lookup(759986), 2240, 1132)
                i(104) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2230, 1132)
                i(105) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(684440), StringTable.Lookup(230664), 2231, 1132)
                ' i(107) and i(108) take new keys and the numbers 2241 and 2242 in place of 395
                ' and 397.
                i(107) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759939), StringTable.Lookup(758038), 2241, 1132)
                i(108) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(725611), StringTable.Lookup(2729), 2242, 1132)
                i(109) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 426, 1132)
                i(111) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759531), StringTable.Lookup(759568), 2254, 1132)
                ' The last call for form 355. i, form_name and item_count return to the caller as
                ' they stand.
                i(110) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 1650, 1132)


            Case 356 'GEP
                form_name = StringTable.Lookup(596287)
                item_count = 200
                ' item_count is 200 here because slots in this case run up to 186. The numbering
                ' is this case's own: i(1) is a list button near the end and i(186) holds the row,
                ' unlike cases 350, 355 and 358.
                ReDim i(item_count)

                ' This is the only form of c.Add in this file that takes four values at the start
                ' of a case. Cases 350, 355 and 358 pass three.
                c.Add(185, 270, 0, True)
                ' BuildRow stores its result in i(186) and passes a literal 110, not a local
                ' variable.
                i(186) = c.BuildRow(1, 2227, c.NormalizeSelection(StringTable.Lookup(759999), ""), 110)

                Dim row_height As Integer = 130
                i(76) = c.BuildHeading(StringTable.Lookup(604862))
                ' This list button passes 300, 0 and 0 as its last three values. No other list
                ' button in this file passes 300.
                i(77) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(651474), 1, 2252, 3568, "", 300, 0, 0)

                Dim HEIGHT As Integer = 135
                ' These two headings use keys 559360 and then 559349, the reverse of case 350,
                ' where 559349 comes first.
                i(139) = c.BuildHeading(StringTable.Lookup(559360))
                i(165) = c.BuildHeading(StringTable.Lookup(559349))

                i(31) = c.AddRangeBox(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(32) = c.AddRangeBox(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 3549)
                i(30) = c.BuildHeading(StringTable.Lookup(315051))
                ' NGroup_GT1 uses 1897 and key 9038 where cases 350 and 355 use NGroup, 351 and
                ' 602147.
                i(9) = c.AddRangeBox(_RangeType.NGroup_GT1, StringTable.Lookup(710473), StringTable.Lookup(9038), 1897, 3550)
                i(160) = c.BuildHeading(StringTable.Lookup(559948))

                i(123) = c.BuildSubHeading(StringTable.Lookup(760040))

                Dim WIDTH2 As Integer = 100
                Dim TOP As Integer = 95
                ' This passes 3569 where the combo with the same labels in case 350 (i(2)) passes
                ' 3551.
                i(74) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758273), StringTable.Lookup(9035), 350, 3569, TOP)
                ' This extra subheading sits between the combo and the list button. Case 350
                ' builds nothing at that point.
                i(116) = c.BuildSubHeading(StringTable.Lookup(88284))
                ' WIDTH (160) feeds only the offsets of the two combo runs. The first c.Add here
                ' takes a literal 185.
                Dim WIDTH As Integer = 160

                ' This list button takes the same 2237 and 3560 as i(73) in case 350, but
                ' different label keys.
                i(2) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(760158), 0, 2237, 3560, c.NormalizeSelection(StringTable.Lookup(760103), ""), TOP)

                c.Deactivate()
                ' With WIDTH = 160, i(6) gets 280 and 160 + 167 = 327. i(65) to i(68) then
                ' alternate between 102 at 329 and 100 at 490.
                i(6) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760205), StringTable.Lookup(222935), 470, 3552, "", 280, WIDTH + 167, 1)

                i(65) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760238), StringTable.Lookup(20279), 2238, 3561, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(66) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760297), StringTable.Lookup(1979), 2238, 3562, "", WIDTH2, WIDTH + 330, 44)
                i(67) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760352), StringTable.Lookup(1979), 2238, 3563, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(68) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760417), StringTable.Lookup(20279), 2238, 3564, "", WIDTH2, WIDTH + 330, 44)
                c.Activate()
                ' BuildItemList gets 6 here. The later list at i(4) and the lists in cases 350,
                ' 355 and 358 pass 1.
                i(177) = c.BuildItemList(6)
                ' The GEP5_LE2 range box passes 0, 0 and 0. No call in this case reads c.Indent or
                ' c.Margin, unlike cases 350, 355 and 358.
                i(122) = c.AddRangeBox(_RangeType.GEP5_LE2, StringTable.Lookup(678154), StringTable.Lookup(20279), 736, 3553, "", 0, 0, 0)
                i(41) = c.BuildSubHeading(StringTable.Lookup(758812))
                ' The extra 0 and 1424 make this the only three-value tool button form besides
                ' case 357.
                i(42) = c.AddToolButton(_ToolButton.StdDev, 0, 1424)

                i(43) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758888), 0, 2247, 3570, c.NormalizeSelection(StringTable.Lookup(760478), ""), 0, 0, 0)
                i(44) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 349, 3556, "", 0, 0, 0)

                ' This list button passes TOP = 95 last, the same value as in cases 350 and 355.
                i(45) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759022), 0, 2251, 3571, c.NormalizeSelection(StringTable.Lookup(760497), ""), TOP)
                c.Deactivate()

                ' These values match the run at i(6) and i(65) to i(68): 280 at 327, then 102 at
                ' 329 and 100 at 490.
                i(3) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759069), StringTable.Lookup(222935), 470, 3572, "", 280, WIDTH + 167, 1)

                i(56) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759100), StringTable.Lookup(20279), 2238, 3573, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(57) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759159), StringTable.Lookup(1979), 2238, 3574, "", WIDTH2, WIDTH + 330, 44)
                i(58) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759214), StringTable.Lookup(1979), 2238, 3575, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(59) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759279), StringTable.Lookup(20279), 2238, 3576, "", WIDTH2, WIDTH + 330, 44)
                c.Activate()

                i(4) = c.BuildItemList(1)
                ' This SD range box passes 0, 0 and 0. The matching i(130) in case 350 passes
                ' c.Indent + 15 and c.Margin - 15.
                i(5) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(759340), StringTable.Lookup(20279), 736, 3577, "", 0, 0, 0)

                i(78) = c.BuildSubHeading(StringTable.Lookup(759377))
                ' TOP + 30 gives 125, as for i(31) in case 350.
                i(79) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759450), 0, 2250, 3578, "", TOP + 30, 0, 0)
                i(7) = c.AddRangeBox(_RangeType.Corr_GE0_LT1, StringTable.Lookup(632059), StringTable.Lookup(37082), 461, 3579, "", 0, 0, 0)

                ' c.Add takes three numbers here, one of them negative. At the same point case 350
                ' calls c.Add(80, 60).
                c.Add(150, 285, -3)
                i(185) = c.BuildHeading(StringTable.Lookup(563484))

                ' i(182) passes three values. Every other AddCheckBox call in this case passes
                ' four.
                i(182) = c.AddCheckBox(StringTable.Lookup(760552), 1, 226)
                ' These check boxes pass a fixed 62 where case 350 passes c.Indent + 20, so they
                ' do not follow changes to c.Indent.
                i(180) = c.AddCheckBox(StringTable.Lookup(34292), 1, 2104, 62)

                i(181) = c.AddCheckBox(StringTable.Lookup(308068), 1, 1450, 62)
                ' i(28) passes 0 as its second value where the other check boxes pass 1. Its last
                ' value also goes through NormalizeSelection.
                i(28) = c.AddCheckBox(StringTable.Lookup(672817), 0, 1483, c.NormalizeSelection(StringTable.Lookup(760583), ""))

                c.Deactivate()
                i(175) = c.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 205, 1)
                c.Activate()

                ' There is no scope object here. Slots 85 and 86 are assigned later in this case
                ' to list buttons, so this case does not keep 85 to 87 free the way cases 350, 355
                ' and 358 do.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, c)
                ' The default check box goes into slot 90, which is free because the headings in
                ' this case use other slots.
                i(90) = c.AddDefaultCheckBox()

                Dim WIDTH3 As Integer = 80

                ' These locals serve only the two list sections below. Every button here passes
                ' LIST_WIDTH = 1042, so none gets the 1040 that case 350 gives its first two
                ' buttons.
                Dim LIST_WIDTH As Integer = 1042
                ' LIST_ROW_HEIGHT (60) is the seventh value of all fourteen list buttons in the
                ' two sections below.
                Dim LIST_ROW_HEIGHT As Integer = 60
                Dim MARGIN_LEFT As Integer = 234

                i(140) = c.BuildHeading(StringTable.Lookup(563854))
                ' All eight list buttons end with WIDTH3 = 80. The list under the later heading
                ' passes 0 there.
                i(11) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 4, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(13) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(18) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(19) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(16) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 3, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(1) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 4, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(14) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(697560), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(10) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(565440), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                ' SetControlOffset(0) follows the eight buttons that end with WIDTH3 and comes
                ' before the value text box, which also ends with WIDTH3. Only cases 356 and 357
                ' call it.
                c.SetControlOffset(0)

                i(147) = c.BuildHeading(StringTable.Lookup(564143))
                ' AddValueTextBox passes key 564175 and an empty string, then 1034, 510, 0 and
                ' WIDTH3 = 80.
                i(163) = c.AddValueTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, WIDTH3)
                LabelLayout.AddStandardRow(2259, i, c, 170)

                ' c.Add(75, 120) prepares the lower list in one call. Case 350 uses c.Add(170,
                ' 170) followed by SetBounds(80, 60).
                c.Add(75, 120)
                i(89) = c.BuildHeading(StringTable.Lookup(564322))
                ' All six lower-list buttons pass 0 last, where the eight upper buttons pass
                ' WIDTH3.
                i(8) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(21) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(88) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(20) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(86) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(85) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)

                ' No SetBounds comes before this combo run. Case 350 calls SetBounds(80, 140) at
                ' this point.
                i(109) = c.BuildHeading(StringTable.Lookup(673486))
                ' Thirteen combos follow, each in the short form with 1132.
                i(152) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(697567), StringTable.Lookup(697572), 2229, 1132)
                i(166) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760594), StringTable.Lookup(760601), 2255, 1132)
                i(167) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760606), StringTable.Lookup(760613), 2256, 1132)
                i(168) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(655852), StringTable.Lookup(760618), 2257, 1132)
                i(169) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760623), StringTable.Lookup(760630), 2258, 1132)
                i(154) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)
                i(162) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                ' This passes 1370 where the combo with the same labels in cases 350 and 358
                ' passes 2230.
                i(155) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1370, 1132)
                i(156) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(684440), StringTable.Lookup(230664), 2231, 1132)
                ' i(157) passes key 330300 as both its label and its second value.
                i(157) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(330300), StringTable.Lookup(330300), 737, 1132)
                i(158) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 426, 1132)
                i(161) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759531), StringTable.Lookup(759568), 2254, 1132)
                ' The last call for form 356. i, form_name and item_count return to the caller as
                ' they stand.
                i(159) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 1650, 1132)

            ' This case matches case 356 except that i(123) uses 760635, i(74) uses 760700 and
            ' 3580 instead of 758273 and 3569, and i(43) passes 3584 instead of 3570. A change to
            ' one of these two cases is not carried over to the other.
            Case 357 'GEP - rows
                form_name = StringTable.Lookup(596287)
                item_count = 200
                ' As in case 356, slots up to 186 are used, so the array needs more than the 140
                ' entries of cases 350, 355 and 358.
                ReDim i(item_count)

                ' This uses the same four-value Add as case 356, so the layout starts from the
                ' same state.
                c.Add(185, 270, 0, True)
                i(186) = c.BuildRow(1, 2227, c.NormalizeSelection(StringTable.Lookup(759999), ""), 110)

                Dim ROW_HEIGHT As Integer = 130
                i(76) = c.BuildHeading(StringTable.Lookup(604862))
                i(77) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(651474), 1, 2252, 3568, "", 300, 0, 0)

                Dim HEIGHT As Integer = 135
                i(139) = c.BuildHeading(StringTable.Lookup(559360))
                i(165) = c.BuildHeading(StringTable.Lookup(559349))

                i(31) = c.AddRangeBox(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(32) = c.AddRangeBox(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 3549)
                i(30) = c.BuildHeading(StringTable.Lookup(315051))
                i(9) = c.AddRangeBox(_RangeType.NGroup_GT1, StringTable.Lookup(710473), StringTable.Lookup(9038), 1897, 3550)
                i(160) = c.BuildHeading(StringTable.Lookup(559948))

                i(123) = c.BuildSubHeading(StringTable.Lookup(760635))

                ' WIDTH2 = 100 and TOP = 95 match case 356, so both combo runs below receive the
                ' same numbers as in that case.
                Dim WIDTH2 As Integer = 100
                Dim TOP As Integer = 95
                i(74) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760700), StringTable.Lookup(9035), 350, 3580, TOP)
                i(116) = c.BuildSubHeading(StringTable.Lookup(88284))
                Dim WIDTH As Integer = 160

                i(2) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(760158), 0, 2237, 3560, c.NormalizeSelection(StringTable.Lookup(760103), ""), TOP)

                c.Deactivate()
                ' With WIDTH = 160 this gives 280 and 327, the same as i(6) in case 356.
                i(6) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760205), StringTable.Lookup(222935), 470, 3552, "", 280, WIDTH + 167, 1)

                i(65) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760238), StringTable.Lookup(20279), 2238, 3561, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(66) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760297), StringTable.Lookup(1979), 2238, 3562, "", WIDTH2, WIDTH + 330, 44)
                i(67) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760352), StringTable.Lookup(1979), 2238, 3563, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(68) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760417), StringTable.Lookup(20279), 2238, 3564, "", WIDTH2, WIDTH + 330, 44)
                c.Activate()
                ' As in case 356, BuildItemList gets 6 for i(177) and later 1 for i(4).
                i(177) = c.BuildItemList(6)
                i(122) = c.AddRangeBox(_RangeType.GEP5_LE2, StringTable.Lookup(678154), StringTable.Lookup(20279), 736, 3553, "", 0, 0, 0)
                i(41) = c.BuildSubHeading(StringTable.Lookup(758812))
                i(42) = c.AddToolButton(_ToolButton.StdDev, 0, 1424)

                i(43) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758888), 0, 2247, 3584, c.NormalizeSelection(StringTable.Lookup(760478), ""), 0, 0, 0)
                i(44) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 349, 3556, "", 0, 0, 0)

                ' This list button passes TOP = 95 last.
                i(45) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759022), 0, 2251, 3571, c.NormalizeSelection(StringTable.Lookup(760497), ""), TOP)
                c.Deactivate()

                i(3) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759069), StringTable.Lookup(222935), 470, 3572, "", 280, WIDTH + 167, 1)

                i(56) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759100), StringTable.Lookup(20279), 2238, 3573, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(57) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759159), StringTable.Lookup(1979), 2238, 3574, "", WIDTH2, WIDTH + 330, 44)
                i(58) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759214), StringTable.Lookup(1979), 2238, 3575, "", WIDTH2 + 2, WIDTH + 169, 44)
                i(59) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759279), StringTable.Lookup(20279), 2238, 3576, "", WIDTH2, WIDTH + 330, 44)
                c.Activate()

                i(4) = c.BuildItemList(1)
                i(5) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(759340), StringTable.Lookup(20279), 736, 3577, "", 0, 0, 0)

                i(78) = c.BuildSubHeading(StringTable.Lookup(759377))
                i(79) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759450), 0, 2250, 3578, "", TOP + 30, 0, 0)
                i(7) = c.AddRangeBox(_RangeType.Corr_GE0_LT1, StringTable.Lookup(632059), StringTable.Lookup(37082), 461, 3579, "", 0, 0, 0)

                ' Same three-number Add as case 356, including the -3.
                c.Add(150, 285, -3)
                i(185) = c.BuildHeading(StringTable.Lookup(563484))

                i(182) = c.AddCheckBox(StringTable.Lookup(760552), 1, 226)
                i(180) = c.AddCheckBox(StringTable.Lookup(34292), 1, 2104, 62)

                i(181) = c.AddCheckBox(StringTable.Lookup(308068), 1, 1450, 62)
                i(28) = c.AddCheckBox(StringTable.Lookup(672817), 0, 1483, c.NormalizeSelection(StringTable.Lookup(760583), ""))

                c.Deactivate()
                i(175) = c.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 205, 1)
                c.Activate()

                ' As in case 356, no scope object is passed, and slots 85 and 86 are filled later
                ' by list buttons.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, c)
                i(90) = c.AddDefaultCheckBox()

                Dim WIDTH3 As Integer = 80

                Dim LIST_WIDTH As Integer = 1042
                Dim LIST_ROW_HEIGHT As Integer = 60
                Dim MARGIN_LEFT As Integer = 234

                i(140) = c.BuildHeading(StringTable.Lookup(563854))
                ' The same eight buttons as case 356, each ending with WIDTH3 = 80.
                i(11) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 4, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(13) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(18) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(19) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(16) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 3, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(1) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 4, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(14) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(697560), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                i(10) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(565440), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, WIDTH3)
                ' SetControlOffset(0) comes at the same point as in case 356.
                c.SetControlOffset(0)

                i(147) = c.BuildHeading(StringTable.Lookup(564143))
                i(163) = c.AddValueTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, WIDTH3)
                LabelLayout.AddStandardRow(2259, i, c, 170)

                ' The lower list is prepared by c.Add(75, 120), as in case 356.
                c.Add(75, 120)
                i(89) = c.BuildHeading(StringTable.Lookup(564322))
                i(8) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(21) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(88) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(20) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(86) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 1, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)
                i(85) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 2, MARGIN_LEFT, LIST_WIDTH, "", LIST_ROW_HEIGHT, 0, 0)

                i(109) = c.BuildHeading(StringTable.Lookup(673486))
                ' The same thirteen short-form combos as case 356, all with 1132.
                i(152) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(697567), StringTable.Lookup(697572), 2229, 1132)
                i(166) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760594), StringTable.Lookup(760601), 2255, 1132)
                i(167) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760606), StringTable.Lookup(760613), 2256, 1132)
                i(168) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(655852), StringTable.Lookup(760618), 2257, 1132)
                i(169) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760623), StringTable.Lookup(760630), 2258, 1132)
                i(154) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)
                i(162) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                i(155) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1370, 1132)
                i(156) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(684440), StringTable.Lookup(230664), 2231, 1132)
                i(157) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(330300), StringTable.Lookup(330300), 737, 1132)
                i(158) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 426, 1132)
                i(161) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759531), StringTable.Lookup(759568), 2254, 1132)
                ' The last call for form 357. i, form_name and item_count return to the caller as
                ' they stand.
                i(159) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 1650, 1132)



            ' This case matches case 350 in most places. The differences are i(36) and i(131),
            ' which use 760749 and 760831. i(2), i(3) and i(4) pass 3581, 3582 and 3583. i(73) and
            ' i(45) pass 0 where case 350 passes 1. i(121) passes 3584. Several list buttons pass
            ' row_height instead of TOP, and the combo runs use 275 and WIDTH1 = 84.
            Case 358 'rows
                form_name = StringTable.Lookup(596287)
                ' The highest slot filled here is 131, so slots 132 to 140 stay Nothing, as in
                ' case 350.
                item_count = 140
                ReDim i(item_count)

                ' WIDTH4 is 192, the same value as WIDTH in case 350, so this first c.Add receives
                ' the same numbers.
                Dim WIDTH4 As Integer = 192
                ' row_height (110) goes to BuildRow, i(2) and most list buttons in this case,
                ' including i(31), where case 350 passes TOP + 30.
                Dim row_height As Integer = 110

                c.Add(WIDTH4, 270, True)

                ' This BuildRow call is identical to the one in case 350.
                i(1) = c.BuildRow(1, 2227, c.NormalizeSelection(StringTable.Lookup(758111), ""), row_height)
                i(32) = c.BuildHeading(StringTable.Lookup(758136))
                i(33) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758165), 0, 2235, 3558, "", row_height)
                i(38) = c.BuildHeading(StringTable.Lookup(559349))
                i(92) = c.BuildHeading(StringTable.Lookup(559360))
                i(8) = c.AddRangeBox(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(7) = c.AddRangeBox(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 3549)
                i(93) = c.BuildHeading(StringTable.Lookup(315051))
                i(5) = c.AddRangeBox(_RangeType.NGroup, StringTable.Lookup(710473), StringTable.Lookup(602147), 351, 3550)
                i(97) = c.BuildHeading(StringTable.Lookup(559948))
                i(36) = c.BuildSubHeading(StringTable.Lookup(760749))

                ' WIDTH1 = 84 replaces WIDTH2 = 100, so the combo runs get 84 and 86 instead of
                ' 100 and 102.
                Dim WIDTH1 As Integer = 84
                Dim TOP As Integer = 95
                ' This passes row_height (110) where case 350 passes TOP (95). TOP is declared in
                ' this case but the shown calls do not pass it.
                i(2) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(760806), StringTable.Lookup(9035), 350, 3581, row_height)

                i(73) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758363), 0, 2237, 3560, c.NormalizeSelection(StringTable.Lookup(758308), ""), row_height)

                c.Deactivate()
                ' With WIDTH4 = 192 and WIDTH1 = 84, i(3) gets 275 and 192 + 152 = 344. i(74) and
                ' i(76) get 86 at 347, and i(75) and i(77) get 84 at 492.
                i(3) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758424), StringTable.Lookup(222935), 470, 3582, "", 275, WIDTH4 + 152, 1)
                ' WIDTH4 + 155 gives 347. The first run in case 350 gives WIDTH + 139 = 331 at
                ' this position.
                i(74) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758459), StringTable.Lookup(20279), 2238, 3561, "", WIDTH1 + 2, WIDTH4 + 155, 44)
                i(75) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758520), StringTable.Lookup(1979), 2238, 3562, "", WIDTH1, WIDTH4 + 300, 44)
                i(76) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758577), StringTable.Lookup(1979), 2238, 3563, "", WIDTH1 + 2, WIDTH4 + 155, 44)
                i(77) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758644), StringTable.Lookup(20279), 2238, 3564, "", WIDTH1, WIDTH4 + 300, 44)
                c.Activate()

                ' As in case 350, c.Indent and c.Margin are read at this call, after every call
                ' above it.
                i(6) = c.AddRangeBox(_RangeType.GT0, StringTable.Lookup(678154), StringTable.Lookup(20279), 736, 3553, "", 0, c.Indent + 15, c.Margin - 15)
                ' This passes row_height (110) last, the same as i(45) in case 350.
                i(45) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(695183), 0, 2236, 3559, c.NormalizeSelection(StringTable.Lookup(758707), ""), row_height)

                c.Deactivate()
                ' This passes 275 and 344, the same values as i(3), where case 350 passes 289 for
                ' this combo.
                i(4) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(758732), StringTable.Lookup(758799), 2234, 3583, "", 275, WIDTH4 + 152, 1)

                c.Activate()

                i(91) = c.BuildSubHeading(StringTable.Lookup(758812))
                ' The tool button takes only the enum value, as in case 350.
                i(10) = c.AddToolButton(_ToolButton.StdDev)

                i(121) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(758888), 0, 2247, 3584, c.NormalizeSelection(StringTable.Lookup(758857), ""), 0, 0, 0)
                i(122) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 349, 3556, "", 0, 0, 0)

                i(123) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759022), 0, 2251, 3571, c.NormalizeSelection(StringTable.Lookup(758943), ""), row_height)

                c.Deactivate()
                ' This run repeats the values of i(3) and i(74) to i(77): 275 at 344, then 86 at
                ' 347 and 84 at 492.
                i(124) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759069), StringTable.Lookup(222935), 470, 3572, "", 275, WIDTH4 + 152, 1)
                ' The offsets 86 at 347 and 84 at 492 repeat the first combo run exactly.
                i(125) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759100), StringTable.Lookup(20279), 2238, 3573, "", WIDTH1 + 2, WIDTH4 + 155, 44)
                i(126) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759159), StringTable.Lookup(1979), 2238, 3574, "", WIDTH1, WIDTH4 + 300, 44)
                i(127) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759214), StringTable.Lookup(1979), 2238, 3575, "", WIDTH1 + 2, WIDTH4 + 155, 44)
                i(128) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759279), StringTable.Lookup(20279), 2238, 3576, "", WIDTH1, WIDTH4 + 300, 44)
                c.Activate()

                i(129) = c.BuildItemList(1)
                ' This reads c.Indent and c.Margin again, after the second run has closed.
                i(130) = c.AddRangeBox(_RangeType.SD, StringTable.Lookup(759340), StringTable.Lookup(20279), 736, 3577, "", 0, c.Indent + 15, c.Margin - 15)

                i(131) = c.BuildSubHeading(StringTable.Lookup(760831))
                ' This passes row_height (110) where case 350 passes TOP + 30 (125).
                i(31) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759450), 0, 2250, 3578, "", row_height, 0, 0)
                i(30) = c.AddRangeBox(_RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(632059), StringTable.Lookup(37075), 461, 3557)
                ' From this Add to the end of the case, every call repeats case 350 with the same
                ' keys, numbers and slots.
                c.Add(80, 60)
                i(94) = c.BuildHeading(StringTable.Lookup(563484))
                i(11) = c.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(759505))
                i(113) = c.AddCheckBox(StringTable.Lookup(563607), 1, 2104, c.Indent + 20)
                i(47) = c.AddCheckBox(StringTable.Lookup(563638), 1, 1450, c.Indent + 20)
                i(28) = c.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                c.Deactivate()
                i(46) = c.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                c.Activate()

                Dim c3 As New LabelLayout.EntryScope
                c3.Slot102 = 85
                c3.Slot104 = 86
                c3.Slot107 = 87
                ' SectionKind.Standard and c3 slots 85 to 87 are the same as in case 350. Case 355
                ' passes ScreenIds.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, c3, i, c)

                ' The default check box goes into slot 90, as in cases 350, 356 and 357.
                i(90) = c.AddDefaultCheckBox()
                i(95) = c.BuildHeading(StringTable.Lookup(563854))
                i(20) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                i(40) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                i(22) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 2, 234, 1042)
                i(41) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759522), 3, 234, 1042)
                i(42) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 3, 234, 1042)
                i(100) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 2, 234, 1042)
                i(43) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 3, 234, 1042)
                i(44) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(651294), 3, 234, 1042)
                i(96) = c.BuildHeading(StringTable.Lookup(564143))
                i(13) = c.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddStandardRow gets 2233 and 170, the same as case 350.
                LabelLayout.AddStandardRow(2233, i, c, 170)

                c.Add(170, 170)
                i(18) = c.BuildHeading(StringTable.Lookup(564322))

                c.SetBounds(80, 60)
                i(21) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559391), 3, 234, 1040)
                i(56) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                i(57) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(605377), 1, 234, 1042)
                i(58) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(631309), 2, 234, 1042)
                i(112) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(759531), 1, 234, 1042)
                i(59) = c.AddListButton(_ButtonType.ListBox, StringTable.Lookup(601495), 2, 234, 1042)
                i(19) = c.BuildHeading(StringTable.Lookup(564588))

                ' As in case 350, the combo list gets SetBounds(80, 140).
                c.SetBounds(80, 140)
                i(102) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(712938), StringTable.Lookup(697572), 2229, 1132)
                i(114) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759536), StringTable.Lookup(759553), 2260, 1132)
                i(108) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)
                i(107) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                i(104) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2230, 1132)
                i(105) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(684440), StringTable.Lookup(230664), 2231, 1132)
                i(106) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(605377), StringTable.Lookup(330300), 2232, 1132)
                i(109) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 426, 1132)
                i(111) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(759531), StringTable.Lookup(759568), 2254, 1132)
                ' The last call for form 358. i, form_name and item_count return to the caller as
                ' they stand.
                i(110) = c.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 1650, 1132)

        End Select
    End Sub

End Module
