''' <summary>
''' Builds one input page on a shared layout panel, chosen by pageId, and returns the page title,
''' the highest key index and an array of key strings through ByRef parameters. Each handled case
''' runs in the same order: set title, set upperBound, ReDim keys to that bound, then add controls
''' to panel in layout order and store each builder's returned string at a fixed slot. Text comes
''' from StringTable by number, and layout numbers go straight to PanelState methods. Between
''' sections the panel position is moved with Add, SetBounds, SetRange and the PushState, PopState,
''' StoreState and RestoreStored calls, so the call order inside a case is the on-screen order. The
''' LabelLayout helpers get the same keys array and panel and add shared rows partway through a
''' page.
''' </summary>
Module PageBuilder
    ''' <summary>
    ''' pageId is only read. For a handled id, title, upperBound and keys are replaced, and controls
    ''' are added on top of whatever panel already holds, because nothing here clears it. All four
    ''' outputs are ByRef, so the caller must pass variables, not expressions, to see the results.
    ''' </summary>
    Public Sub BuildPage(ByRef pageId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef keys() As String, ByRef panel As LabelLayout.PanelState)

        ' There is no Case Else. A pageId not listed here returns with title, upperBound and
        ' keys exactly as the caller passed them, and nothing is added to panel.
        Select Case pageId

            ' Page 360 is one layout column of inputs, then a check box section, a list of
            ' entries, a shared row from AddRowWithOptions, and a button grid. Slot numbers are
            ' local to each case: slot 90 holds a list entry here but the default check box in
            ' cases 361 and 362.
            Case 360
                ' Only Slot102, Slot104 and Slot107 are set below before the scope goes to
                ' LoadEntryValues; any other fields it has keep their default values.
                Dim entryScope As LabelLayout.EntryScope

                ' Every case in this method uses the same title entry, 596287, so the title does
                ' not tell the pages apart.
                title = StringTable.Lookup(596287)
                ' The highest slot this case writes is 309, which fits under 310. A new slot above
                ' 310 needs this bound raised first, or the assignment throws
                ' IndexOutOfRangeException.
                upperBound = 310
                ' ReDim without Preserve throws away the caller's array and makes a new one with
                ' indices 0 to 310, 311 slots, all Nothing. Slot 0 and any slot not assigned below
                ' stay Nothing unless a LabelLayout helper that gets the array fills them.
                ReDim keys(upperBound)

                ' The first Add passes True as a third argument. The later section starts in this
                ' case, Add(170, 60) and Add(170, 170), pass only two arguments.
                panel.Add(170, 270, True)
                ' The row's selection text is one table string passed through NormalizeSelection
                ' with an empty second argument. Other cases join several strings before
                ' normalizing.
                keys(1) = panel.BuildRow(0, 2297, panel.NormalizeSelection(StringTable.Lookup(760892), ""), 180)
                ' Three headings in a row, slots 38, 39 and 292, come before the first range
                ' input. Their order here is their on-screen order.
                keys(38) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(39) = panel.BuildHeading(StringTable.Lookup(301646))
                keys(292) = panel.BuildHeading(StringTable.Lookup(559360))
                ' The Power and Alpha inputs use label entries 559391 and 559413. The same entries
                ' label list entries 20 and 22 and buttons 157 and 155 further down, so changing
                ' either table entry changes all of those controls.
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                keys(7) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(293) = panel.BuildHeading(StringTable.Lookup(614404))
                ' AddComboBox and AddButton both receive _ButtonType.ComboBox2 here. The combo box
                ' call takes one more trailing number, 100, than the AddButton calls that follow.
                keys(2) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(651056), StringTable.Lookup(9035), 350, 3606, 100)
                keys(6) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(694763), StringTable.Lookup(697133), 600, 3607)
                keys(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(697144), StringTable.Lookup(323363), 351, 3605)
                keys(294) = panel.BuildHeading(StringTable.Lookup(559948))
                ' BuildSubHeading is used for slots 308 and 309 under heading 294, rather than
                ' BuildHeading.
                keys(308) = panel.BuildSubHeading(StringTable.Lookup(760943))
                keys(3) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(697395), StringTable.Lookup(222935), 470, 3610)
                keys(14) = panel.AddRangeInput(PASS_15.Enums._RangeType.GEP5_LE2, StringTable.Lookup(678154), StringTable.Lookup(20279), 736, 3553)
                keys(4) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(695183), StringTable.Lookup(758799), 601, 3611)
                keys(309) = panel.BuildSubHeading(StringTable.Lookup(697446))
                ' The StdDev tool button is added just before the SD range input in slot 9, so
                ' they sit next to each other in the layout.
                keys(10) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(697515), StringTable.Lookup(325673), 349, 3603)

                ' A two-argument Add starts the check box section. Every case adds the same four
                ' check box slots after it: 11, 161, 47 and 28.
                panel.Add(170, 60)
                keys(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' The first and last check boxes take a table string as their fourth argument. The
                ' two in between take a number computed from panel.Indent.
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                ' panel.Indent + 20 is worked out when this call is made. If the panel's Indent is
                ' 10 at that moment, this check box gets 30, and the next line reads Indent again
                ' for its own value.
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' Slot 112 is only a check box in this case. It passes 0 as its second argument
                ' where its neighbours pass 1. In cases 361 and 362 slot 112 is an SD range input.
                keys(112) = panel.AddCheckBox(StringTable.Lookup(602234), 0, 1449)
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                ' Deactivate and Activate wrap exactly one control, slot 46. Keeping the pair
                ' together with nothing else between them means only that control is added in that
                ' state.
                panel.Deactivate()
                keys(46) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' The three slot values must be set before the call below, because LoadEntryValues
                ' receives entryScope as an argument and only this case passes one.
                entryScope.Slot102 = 105
                entryScope.Slot104 = 106
                entryScope.Slot107 = 107
                ' LoadEntryValues gets the keys array and panel, so the controls it adds follow
                ' the check box section in layout order. Any slot it writes must be within the
                ' bound of 310 set above.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, entryScope, keys, panel)
                ' The default check box goes in slot 30 here, slot 90 in cases 361 and 362, slot
                ' 75 in case 363 and slot 98 in cases 367 and 368.
                keys(30) = panel.AddDefaultCheckBox()
                keys(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' SetBounds is called without a PushState first, so the position it sets carries
                ' on into the list entries and the row helper that follow.
                panel.SetBounds(85, 60)
                ' Every list entry in this block passes 234 and then 1040, except slot 103, which
                ' passes 1041. The third argument varies: 4 for the first three entries and 2 for
                ' the rest.
                keys(20) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                keys(22) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)
                keys(90) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(646604), 4, 234, 1040)
                keys(91) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565440), 2, 234, 1040)
                keys(92) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605377), 2, 234, 1040)
                keys(93) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(760980), 2, 234, 1040)
                keys(94) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 2, 234, 1040)
                keys(103) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601611), 2, 234, 1041)
                keys(301) = panel.BuildHeading(StringTable.Lookup(564143))
                ' Slot 13 gets the same text box in each of the six cases, with entries 564164 and
                ' 564175 and the numbers 510, 0 and 80.
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' AddRowWithOptions gets the keys array and the panel, so it adds its row at the
                ' current position and can store into keys. This case passes 170 and the Finish
                ' style, while cases 361 and 362 pass 150 and Setup.
                Call LabelLayout.AddRowWithOptions(2298, keys, panel, 170, LabelLayout.ControlIds.LabelStyle.Finish)

                ' Add(170, 170) starts a new section after the shared row. The heading in slot 18
                ' is the first control placed in it.
                panel.Add(170, 170)
                keys(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' The second list uses SetBounds(75, 60), ten less than the 85 used for the first
                ' list. All of its entries pass 1041.
                panel.SetBounds(75, 60)
                keys(21) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                keys(95) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                keys(96) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605377), 2, 234, 1041)
                keys(97) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(760980), 2, 234, 1041)
                keys(98) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 2, 234, 1041)
                keys(99) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601611), 2, 234, 1041)
                keys(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' SetBounds(75, 140) places the button grid. All nine buttons pass 1132 as their
                ' last argument, so a button added to this grid would normally follow the same
                ' pattern.
                panel.SetBounds(75, 140)
                keys(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(697567), StringTable.Lookup(697572), 427, 1132)
                keys(102) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1370, 1132)
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601611), StringTable.Lookup(315302), 429, 1132)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(697585), StringTable.Lookup(296433), 2294, 1132)
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605377), StringTable.Lookup(330300), 737, 1132)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                keys(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(760980), StringTable.Lookup(760987), 2296, 1132)
                keys(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 2291, 1132)

            ' Page 361 uses a larger key array and a two-column button grid. Case 362 repeats this
            ' layout almost line for line, with extra slots 303, 304, 306, 315, 316, 150 and 152,
            ' different unit entries for the NGroup inputs, and a different row id for
            ' AddRowWithOptions.
            Case 361
                Dim part1 As String
                Dim part2 As String
                Dim part3 As String
                Dim part4 As String
                Dim part5 As String
                Dim part6 As String
                Dim joined As String

                title = StringTable.Lookup(596287)
                ' 342 is exactly the highest slot written in this case, by the list entry in slot
                ' 342, so no slot above 342 can be added without raising this value.
                upperBound = 342
                ReDim keys(upperBound)

                ' Case 362 uses 195 as the first Add argument where this case uses 180. Otherwise
                ' the two calls match.
                panel.Add(180, 270, True)
                ' part2 and part3 are looked up here, but the join below uses only part1, part4,
                ' part5 and part6.
                part1 = StringTable.Lookup(760992)
                part2 = StringTable.Lookup(761019)
                part3 = StringTable.Lookup(761054)
                part4 = StringTable.Lookup(761093)
                part5 = StringTable.Lookup(761128)
                part6 = StringTable.Lookup(761163)
                ' The joined text is part1, part4, part5 and part6 with entry 34324 inserted
                ' between each pair. So with four parts, entry 34324 appears three times and never
                ' at either end.
                joined = part1 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5 + StringTable.Lookup(34324) + part6
                ' This BuildRow overload takes five arguments, with 1022 before the selection
                ' text. Case 360 and case 363 use four-argument forms.
                keys(1) = panel.BuildRow(2, 2299, 1022, panel.NormalizeSelection(joined, ""), 160)
                keys(302) = panel.BuildHeading(StringTable.Lookup(686635))

                ' The empty string and 100 at the end of this AddListEntry call are the same
                ' trailing arguments used for slot 7 in cases 362, 363, 367 and 368, except for
                ' the last number.
                keys(7) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1780, 3612, "", 100)
                keys(291) = panel.BuildHeading(StringTable.Lookup(301646))
                keys(295) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(292) = panel.BuildHeading(StringTable.Lookup(559360))
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(293) = panel.BuildHeading(StringTable.Lookup(315051))
                ' The part variables are reused for a second, unrelated set of four strings. Their
                ' values from the first join no longer matter here because joined was already
                ' passed to BuildRow.
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4
                ' Entry 559614 is put directly in front of the joined list with no separator. Then
                ' come four parts, separated as before, for the ListBox input in slot 313.
                keys(313) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + joined, 325)
                ' The three NGroup inputs in slots 6, 317 and 117 share unit entry 8390. Case 362
                ' uses 2002 for the same slots, which is one of the differences between the two
                ' pages.
                keys(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(8390), 1794, 3282)
                keys(317) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(8390), 1794, 1064)
                keys(117) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(8390), 1794, 3284)
                ' Slot 118 uses Ratio_Alloc and ends with 3283, while its mirror in the second
                ' group, slot 322, ends with 3285.
                keys(118) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                keys(329) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(23856), 1794, 3288)
                keys(330) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                ' This join has five parts, so the separator entry 34324 appears four times,
                ' between part1 and part2, part2 and part3, part3 and part4, and part4 and part5.
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                ' Slot 323 and the four range inputs after it mirror the group that starts at slot
                ' 313. They reuse label entries 559696, 559703, 559710 and 559760 in new slots
                ' 320, 321, 322 and 328.
                keys(323) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) + joined, 325)
                keys(320) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(8390), 1794, 1064)
                keys(321) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(8390), 1794, 3284)
                keys(322) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                keys(328) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                keys(294) = panel.BuildHeading(StringTable.Lookup(761194))
                ' The Unbounded input and the input in slot 326 both use entry 761245: one as its
                ' label, the other as its third argument. Changing that entry affects both.
                keys(2) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(761245), StringTable.Lookup(20279), 1793, 3613)
                ' As with slot 46 in case 360, the Deactivate/Activate pair wraps a single
                ' control, here slot 326.
                panel.Deactivate()
                keys(326) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761302), StringTable.Lookup(761245), 105)
                panel.Activate()

                keys(305) = panel.BuildHeading(StringTable.Lookup(761325))
                ' The StdDev tool button uses slot 123 here and in case 362, but slot 10 in case
                ' 360.
                keys(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                keys(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761402), StringTable.Lookup(325946), 1773, 3616)
                ' Slots 4 and 112 share unit entry 9032 and the numbers 1773 and 3615. Only their
                ' label entries differ.
                keys(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761443), StringTable.Lookup(9032), 1773, 3615)
                keys(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761494), StringTable.Lookup(9032), 1773, 3615)

                ' The check box section starts at first argument 185 here, where case 360 used
                ' 170.
                panel.Add(185, 60)
                keys(296) = panel.BuildHeading(StringTable.Lookup(563484))
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' The last check box takes entry 647440 as its fourth argument, where cases 360,
                ' 363, 367 and 368 use 599391.
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                panel.Deactivate()
                ' This input goes in slot 144, where case 360 put the same control, same entry
                ' 599402 and same numbers, in slot 46.
                keys(144) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' This call passes no entry scope, unlike case 360, and uses the Highlight section
                ' kind.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, keys, panel)
                keys(90) = panel.AddDefaultCheckBox()
                keys(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' PushState saves the panel state before SetBounds(102, 60) moves the position for
                ' the first list.
                panel.PushState()
                panel.SetBounds(102, 60)
                ' The first list's entries all pass 234 and 3275. Slot 20 passes 5 as its third
                ' argument here and 4 in case 362.
                keys(20) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 5, 234, 3275)
                keys(308) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
                keys(22) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631304), 3, 234, 3275)
                keys(309) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 3, 234, 3275)
                keys(307) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761545), 3, 234, 3275)
                keys(145) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559710), 3, 234, 3275)
                keys(331) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761564), 1, 234, 3275)
                keys(342) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630930), 4, 234, 3275)
                keys(301) = panel.BuildHeading(StringTable.Lookup(564143))
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Row id 2246 and width 150 with the Setup style. Case 362 calls the same helper
                ' with 2508.
                Call LabelLayout.AddRowWithOptions(2246, keys, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                ' Add(170, 150, True) starts a new section, and heading 290 is placed first in it.
                panel.Add(170, 150, True)
                keys(290) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(80, 60)
                ' The second list uses SetBounds(80, 60) and passes 3276, where the first list
                ' passed 3275.
                keys(21) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
                keys(310) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
                keys(311) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631304), 1, 234, 3276)
                keys(312) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 1, 234, 3276)
                keys(314) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761545), 0, 234, 3276)
                keys(339) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559710), 1, 234, 3276)
                keys(340) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761564), 0, 234, 3276)
                keys(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' PushState saves the state at the top of the button grid before SetBounds(80,
                ' 120) places the first column, so the PopState below can go back to it.
                panel.PushState()
                panel.SetBounds(80, 120)
                ' Each button in this grid passes 1132 as its last argument, as in case 360.
                keys(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643963), StringTable.Lookup(228567), 2511, 1132)
                keys(336) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1853, 1132)
                keys(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559696), StringTable.Lookup(323636), 2504, 1132)
                keys(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559703), StringTable.Lookup(652195), 2505, 1132)
                keys(337) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559710), StringTable.Lookup(296439), 1856, 1132)
                keys(338) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761564), StringTable.Lookup(652200), 1857, 1132)

                ' PopState returns to the state saved just before SetBounds(80, 120).
                ' SetRange(300, 70, 120) then starts a second column with the same 120 as the
                ' first, so both columns begin level.
                panel.PopState()
                panel.SetRange(300, 70, 120)
                ' Slot 159 is in the second column here. In case 362 it moves into the first
                ' column, just before PopState.
                keys(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631304), StringTable.Lookup(631372), 2506, 1132)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761573), StringTable.Lookup(761582), 2501, 1132)
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761589), StringTable.Lookup(761598), 2502, 1132)
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 2503, 1132)

            ' Page 362 follows case 361 step by step. Trace the two together when editing one of
            ' them, because matching slots mostly hold matching controls.
            Case 362
                Dim part1 As String
                Dim part2 As String
                Dim part3 As String
                Dim part4 As String
                Dim part5 As String
                Dim part6 As String
                Dim joined As String

                title = StringTable.Lookup(596287)
                ' As in case 361, 342 is also the highest slot written, by slot 342 in the first
                ' list, so the array has no spare slots above it.
                upperBound = 342
                ReDim keys(upperBound)

                ' The first Add uses 195, where case 361 uses 180.
                panel.Add(195, 270, True)
                part1 = StringTable.Lookup(760992)
                part2 = StringTable.Lookup(761019)
                part3 = StringTable.Lookup(761054)
                part4 = StringTable.Lookup(761093)
                part5 = StringTable.Lookup(761128)
                part6 = StringTable.Lookup(761163)
                ' Same join as case 361: part1, part4, part5 and part6 with entry 34324 between
                ' each pair. part2 and part3 are looked up but not used in this string.
                joined = part1 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5 + StringTable.Lookup(34324) + part6
                keys(1) = panel.BuildRow(2, 2299, 1022, panel.NormalizeSelection(joined, ""), 160)
                keys(302) = panel.BuildHeading(StringTable.Lookup(686635))

                keys(7) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1780, 3612, "", 100)
                keys(291) = panel.BuildHeading(StringTable.Lookup(301646))
                keys(295) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(292) = panel.BuildHeading(StringTable.Lookup(559360))
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(293) = panel.BuildHeading(StringTable.Lookup(315051))
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4
                keys(313) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + joined, 325)
                ' All NGroup inputs in this case use unit entry 2002, where case 361 uses 8390.
                keys(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                keys(317) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                keys(117) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                keys(118) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                ' Slot 329 uses unit entry 2009, where case 361 uses 23856 for the same N_GE3
                ' input.
                keys(329) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2009), 1794, 3288)
                keys(330) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                keys(323) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) + joined, 325)
                keys(320) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                keys(321) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                keys(322) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                keys(328) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                keys(294) = panel.BuildHeading(StringTable.Lookup(761605))
                ' Entry 761664 is both this input's label and the third argument of the
                ' deactivated input in slot 326 below. Slot 2 ends with 3618 here and 3613 in case
                ' 361.
                keys(2) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(761664), StringTable.Lookup(20279), 1793, 3618)
                panel.Deactivate()
                keys(326) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761302), StringTable.Lookup(761664), 105)
                panel.Activate()
                ' Heading 306 and the two Unbounded inputs in slots 303 and 304 appear only in
                ' this case. Both inputs share 1772 and 3617.
                keys(306) = panel.BuildHeading(StringTable.Lookup(761729))
                keys(303) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(761750), StringTable.Lookup(20279), 1772, 3617)
                keys(304) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(761805), StringTable.Lookup(20279), 1772, 3617)
                ' Heading 305 comes after the extra group, so the StdDev tool button and SD inputs
                ' keep the same slots as in case 361.
                keys(305) = panel.BuildHeading(StringTable.Lookup(761325))

                keys(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                keys(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761402), StringTable.Lookup(325946), 1773, 3616)
                keys(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761443), StringTable.Lookup(9032), 1773, 3615)
                keys(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(761494), StringTable.Lookup(9032), 1773, 3615)

                ' From here to the default check box, the code matches case 361 apart from
                ' blank-line spacing.
                panel.Add(185, 60)
                keys(296) = panel.BuildHeading(StringTable.Lookup(563484))
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))

                panel.Deactivate()
                keys(144) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' Same Highlight call as case 361, with no entry scope.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, keys, panel)

                keys(90) = panel.AddDefaultCheckBox()
                keys(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' PushState and SetBounds(102, 60) match case 361. Only the first entry's third
                ' argument, 4 here against 5, and the added slot 315 differ.
                panel.PushState()
                panel.SetBounds(102, 60)
                keys(20) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 3275)
                keys(308) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
                keys(22) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631304), 3, 234, 3275)
                ' Slot 315 uses entry 761860 and appears only in this case. Its partner in the
                ' second list is slot 316.
                keys(315) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761860), 3, 234, 3275)
                keys(309) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 3, 234, 3275)
                keys(307) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761545), 3, 234, 3275)
                keys(145) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559710), 3, 234, 3275)
                keys(331) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761564), 1, 234, 3275)
                keys(342) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630930), 4, 234, 3275)
                keys(301) = panel.BuildHeading(StringTable.Lookup(564143))
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Row id 2508 is passed here, where case 361 passes 2246. Width and style match.
                Call LabelLayout.AddRowWithOptions(2508, keys, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                panel.Add(170, 150, True)
                keys(290) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(80, 60)
                keys(21) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
                ' Slot 310 passes 2 here and 3 in case 361.
                keys(310) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 3276)
                keys(311) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631304), 1, 234, 3276)
                keys(312) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631309), 1, 234, 3276)
                keys(314) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761545), 0, 234, 3276)
                ' Slot 316 is the second-list partner of slot 315 and uses the same label entry,
                ' 761860.
                keys(316) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761860), 0, 234, 3276)
                keys(339) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559710), 1, 234, 3276)
                keys(340) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(761564), 0, 234, 3276)
                keys(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' The first button column now holds seven buttons, because slot 159 is added here
                ' before PopState rather than in the second column as in case 361.
                panel.PushState()
                panel.SetBounds(80, 120)
                keys(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643963), StringTable.Lookup(228567), 2511, 1132)
                keys(336) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1853, 1132)
                keys(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559696), StringTable.Lookup(323636), 2504, 1132)
                keys(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559703), StringTable.Lookup(652195), 2505, 1132)
                keys(337) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559710), StringTable.Lookup(296439), 1856, 1132)
                keys(338) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761564), StringTable.Lookup(652200), 1857, 1132)
                keys(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 1132)

                ' After PopState, SetRange(300, 70, 120) starts the second column level with the
                ' first, as in case 361.
                panel.PopState()
                panel.SetRange(300, 70, 120)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 1132)
                ' Slot 151 ends in 2507 here, where case 361 uses 2506 for the same label entries.
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631304), StringTable.Lookup(631372), 2507, 1132)
                ' Slots 150 and 152 are buttons only in this case, with ids 2509 and 2510.
                keys(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761879), StringTable.Lookup(761888), 2509, 1132)
                keys(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761895), StringTable.Lookup(761904), 2510, 1132)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761573), StringTable.Lookup(761582), 2501, 1132)
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(761589), StringTable.Lookup(761598), 2502, 1132)
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631309), StringTable.Lookup(631375), 2503, 1132)

            ' Page 363 has a 200-slot key array and a single input column with several grouped
            ' range inputs. It then builds three-column lists and two three-column button grids,
            ' using push, store, pop and restore to line up columns.
            Case 363
                Dim width As Integer
                Dim part1 As String
                Dim part2 As String
                Dim part3 As String
                Dim joined As String
                Dim item1 As String
                Dim item2 As String
                Dim item3 As String
                Dim item4 As String
                Dim item5 As String
                Dim item6 As String
                ' Only Slot100 and Slot101 are set before controlIds goes to AddCompactRow.
                Dim controlIds As LabelLayout.ControlIds
                Dim top1 As Integer
                Dim top2 As Integer
                Dim left1 As Integer
                Dim width3 As Integer
                Dim width2 As Integer
                Dim left2 As Integer
                Dim left3 As Integer

                title = StringTable.Lookup(596287)
                ' The highest slot written here is 186, so bound 200 leaves slots 187 to 200 free.
                upperBound = 200
                ReDim keys(upperBound)

                ' width is used twice: as the panel width at Add and as a trailing argument to the
                ' list entry in slot 6. Changing it changes both.
                width = 290
                ' This Add overload takes four arguments, with 0 before True.
                panel.Add(235, width, 0, True)
                part1 = StringTable.Lookup(752909)
                part2 = StringTable.Lookup(752946)
                part3 = StringTable.Lookup(752981)
                ' The parts are joined in the order part2, part1, part3, not the order they were
                ' looked up in, with entry 34324 between each pair.
                joined = part2 + StringTable.Lookup(34324) + part1 + StringTable.Lookup(34324) + part3
                keys(1) = panel.BuildRow(1, 2369, panel.NormalizeSelection(joined, ""), 150)
                ' The two labels share 500 and differ in the third argument, -1 and 19. Case 367
                ' uses the same gap: 19 minus -1 is 20, and 17 minus -3 is also 20.
                keys(40) = panel.AddLabel(StringTable.Lookup(753004), 500, -1, 0, 1)
                keys(41) = panel.AddLabel(StringTable.Lookup(753045), 500, 19, 0, 1)
                keys(120) = panel.BuildHeading(StringTable.Lookup(229646))
                keys(7) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1224, 3621, "", 150)
                keys(122) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(121) = panel.BuildHeading(StringTable.Lookup(559360))
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(123) = panel.BuildHeading(StringTable.Lookup(315051))
                ' Slot 10 is an N_GE2 input with unit entry 2002, then a subheading in slot 124
                ' starts the next group.
                keys(10) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(255454), StringTable.Lookup(2002), 1794, 3533)
                keys(124) = panel.BuildSubHeading(StringTable.Lookup(596887))
                ' Slots 4 and 112 share 339 but differ in range type, GE0_Accrual and
                ' Times_FollowUp, and in unit entry.
                keys(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(753086), StringTable.Lookup(20279), 339, 3530)
                keys(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times_FollowUp, StringTable.Lookup(753123), StringTable.Lookup(9032), 339, 3531)
                keys(125) = panel.BuildHeading(StringTable.Lookup(559948))
                keys(19) = panel.BuildSubHeading(StringTable.Lookup(761911))
                ' Both inputs under subheading 19 use Prop_GE0_LE1 and 346 and differ only in
                ' entries and in their last number, 3619 and 3620.
                keys(20) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(761932), StringTable.Lookup(761997), 346, 3619)
                keys(21) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(762006), StringTable.Lookup(762063), 346, 3620)
                keys(110) = panel.BuildSubHeading(StringTable.Lookup(284833))
                ' This AddToolButton call passes an extra 605, which the StdDev calls in cases 360
                ' to 362 do not.
                keys(102) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 605)

                ' The six item strings are joined directly below, with no separator entry between
                ' them, unlike the other joins in this method.
                item1 = StringTable.Lookup(753164)
                item2 = StringTable.Lookup(753219)
                item3 = StringTable.Lookup(753274)
                item4 = StringTable.Lookup(753329)
                item5 = StringTable.Lookup(753384)
                item6 = StringTable.Lookup(753433)
                ' The normalized item text is stored back in joined and passed to the list entry
                ' below as its sixth argument, where other AddListEntry calls pass an empty
                ' string.
                joined = panel.NormalizeSelection(item1 + item2 + item3 + item4 + item5 + item6, "")
                ' This AddListEntry call takes nine arguments, ending with width, 0 and 0, so the
                ' list entry matches the 290 panel width set at Add.
                keys(6) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 2, 2207, 3534, joined, width, 0, 0)

                ' Each group here pairs one or two range inputs with a list entry. Slot 35 reuses
                ' label entry 753535 from slot 31, so the list entry and the second HR input show
                ' the same text.
                keys(30) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(753480), StringTable.Lookup(20279), 938, 3535)
                keys(31) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(753535), StringTable.Lookup(622847), 938, 3536)
                keys(35) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(753535), 0, 2209, 3537, "", 120)

                ' The Times group follows the HR pattern. Slot 39 reuses entry 753645 from slot
                ' 33, and all three pass 120 or 938 as shown.
                keys(32) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(753582), StringTable.Lookup(20279), 938, 3540)
                keys(33) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(753645), StringTable.Lookup(589520), 938, 3541)
                keys(39) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(753645), 0, 2211, 3542, "", 120)

                ' The Prop01 pair also follows that pattern, with slot 37 reusing entry 753773
                ' from slot 3.
                keys(2) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(753700), StringTable.Lookup(598268), 346, 3543)
                keys(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(753773), StringTable.Lookup(753838), 346, 3544)
                keys(37) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(753773), 0, 2212, 3545, "", 120)

                ' RateRatio has a single input, slot 34, and its list entry, slot 36, uses the
                ' same label entry 753847.
                keys(34) = panel.AddRangeInput(PASS_15.Enums._RangeType.RateRatio, StringTable.Lookup(753847), StringTable.Lookup(598268), 1225, 3538)
                keys(36) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(753847), 0, 2210, 3539, "", 120)

                ' Slot 45 is a combo box with width-like trailing 120, added before the WeibullK
                ' subheading and input.
                keys(45) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(753900), StringTable.Lookup(20279), 339, 3546, 120)
                keys(111) = panel.BuildSubHeading(StringTable.Lookup(753947))
                keys(42) = panel.AddRangeInput(PASS_15.Enums._RangeType.WeibullK, StringTable.Lookup(754044), StringTable.Lookup(20279), 2213, 3547)

                ' Add(90, 60) starts the check box section. Cases 367 and 368 use the same values.
                panel.Add(90, 60)
                keys(126) = panel.BuildHeading(StringTable.Lookup(563484))
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(608995))
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                panel.Deactivate()
                ' The deactivated control here is an AddButton with an empty label and empty sixth
                ' argument, not the AddInputControl used in cases 360 to 362.
                keys(46) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                panel.Activate()

                ' The default check box goes in slot 75, with no LoadEntryValues call before it in
                ' this case.
                keys(75) = panel.AddDefaultCheckBox()
                keys(127) = panel.BuildHeading(StringTable.Lookup(563854))

                ' PushState saves the starting point of the two-column list before SetBounds(86,
                ' 60) places the first column.
                panel.PushState()
                panel.SetBounds(86, 60)
                keys(131) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                keys(132) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                keys(133) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(599593), 0, 234, 1040)
                keys(134) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754101), 3, 234, 1040)
                keys(135) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596131), 3, 234, 1040)

                ' StoreState records where the first column ended. PopState returns to the saved
                ' start, so the second column set by SetRange(235, 86, 60) begins at the same 60
                ' as the first.
                panel.StoreState()
                panel.PopState()
                panel.SetRange(235, 86, 60)
                keys(136) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754116), 2, 234, 1040)
                keys(137) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754131), 3, 234, 1040)
                keys(140) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762072), 2, 234, 1040)
                keys(138) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754146), 2, 234, 1040)
                keys(139) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754151), 1, 234, 1040)

                ' RestoreStored moves back to the position recorded by StoreState, so the heading
                ' in slot 129 follows the first column rather than the second.
                panel.RestoreStored()
                keys(129) = panel.BuildHeading(StringTable.Lookup(564143))
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The two slot values must be set before AddCompactRow, which receives controlIds
                ' along with the keys array and the panel.
                controlIds.Slot100 = 86
                controlIds.Slot101 = 14
                ' Row id 2512 and 200 go to AddCompactRow. Cases 360 to 362 use AddRowWithOptions
                ' and cases 367 and 368 use AddStandardRow at this point.
                Call LabelLayout.AddCompactRow(2512, controlIds, keys, panel, 200)
                ' Add(110, 160, 0) starts the last section, which holds the three-column lists and
                ' the button grids.
                panel.Add(110, 160, 0)
                ' These values are shared by every column below. top1 is used for the list, top2
                ' for both button grids, and left1, left2 and left3 with width2 and width3 set the
                ' three columns.
                top1 = 60
                top2 = 130
                left1 = 62
                width3 = 70
                width2 = 44
                left2 = 235
                left3 = 430

                keys(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' PushState saves the start of the three-column list before SetBounds(left1,
                ' top1), which works out to (62, 60), places the first column.
                panel.PushState()
                panel.SetBounds(left1, top1)
                keys(91) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                keys(92) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                keys(93) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(599593), 0, 234, 1041)
                keys(90) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762072), 2, 234, 1041)
                ' StoreState records where the first column ends, before the later columns move
                ' the position.
                panel.StoreState()
                ' SetRange(left2 - 20, width2 + 20, top1) works out to (215, 64, 60). So the
                ' middle list column starts 20 left of the middle button column, at 235, and is 20
                ' wider than its 44.
                panel.PopState()
                panel.SetRange(left2 - 20, width2 + 20, top1)
                keys(94) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754101), 2, 234, 1041)
                keys(95) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754116), 1, 234, 1041)
                keys(96) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754131), 2, 234, 1041)
                ' The third column uses SetRange(left3, width3, top1), that is (430, 70, 60),
                ' level with the other two columns.
                panel.PopState()
                panel.SetRange(left3, width3, top1)
                keys(97) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(754146), 1, 234, 1041)
                keys(98) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595685), 1, 234, 1041)
                keys(99) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596131), 2, 234, 1041)
                ' RestoreStored goes back to the end of the first column, so heading 130 is placed
                ' after it.
                panel.RestoreStored()
                keys(130) = panel.BuildHeading(StringTable.Lookup(609346))
                ' PushState and SetBounds(left1, top2), that is (62, 130), start the first button
                ' grid. Every button in both grids passes 2774 as its last argument.
                panel.PushState()
                panel.SetBounds(left1, top2)
                keys(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631314), StringTable.Lookup(521218), 1401, 2774)
                keys(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 2774)
                keys(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 2774)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2225, 2774)
                keys(166) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599593), StringTable.Lookup(304859), 1848, 2774)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754168), StringTable.Lookup(754175), 2216, 2774)
                keys(149) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762087), StringTable.Lookup(762094), 2370, 2774)
                ' StoreState and PopState end the first column. SetRange(left2, width2, top2) is
                ' (235, 44, 130), so the second column begins at the same 130.
                panel.StoreState()
                panel.PopState()
                panel.SetRange(left2, width2, top2)
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754180), StringTable.Lookup(754187), 2217, 2774)
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596131), StringTable.Lookup(754192), 2218, 2774)
                keys(165) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754146), StringTable.Lookup(754197), 2224, 2774)
                keys(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(652534), StringTable.Lookup(754200), 2219, 2774)
                keys(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(652231), StringTable.Lookup(652238), 2220, 2774)
                keys(162) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754205), StringTable.Lookup(754212), 2221, 2774)
                keys(148) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762099), StringTable.Lookup(762106), 2371, 2774)
                ' The third column uses (430, 70, 130), level with the other two.
                panel.PopState()
                panel.SetRange(left3, width3, top2)
                keys(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595971), StringTable.Lookup(327203), 2222, 2774)
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754217), StringTable.Lookup(754224), 2215, 2774)
                keys(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595939), StringTable.Lookup(323875), 2214, 2774)
                keys(164) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754151), StringTable.Lookup(754229), 2223, 2774)
                keys(167) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754234), StringTable.Lookup(754251), 1414, 2774)
                keys(168) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754256), StringTable.Lookup(754273), 1415, 2774)
                ' RestoreStored goes back to the end of the first button column, and heading 169
                ' starts a second grid below it.
                panel.RestoreStored()
                keys(169) = panel.BuildHeading(StringTable.Lookup(610047))
                ' The second grid reuses many label entries and ids from the first, such as 559391
                ' with 397, but stores them in slots 171 to 186, 146 and 147, so both grids keep
                ' separate keys.
                panel.PushState()
                panel.SetBounds(left1, top2)
                keys(178) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 2774)
                keys(177) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 2774)
                keys(175) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2225, 2774)
                keys(186) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599593), StringTable.Lookup(754278), 1848, 2774)
                keys(173) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754168), StringTable.Lookup(754175), 2216, 2774)
                keys(147) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762087), StringTable.Lookup(762094), 2370, 2774)
                panel.StoreState()
                panel.PopState()
                panel.SetRange(left2, width2, top2)
                keys(174) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754180), StringTable.Lookup(754187), 2217, 2774)
                ' Slot 176 uses label entry 754283, where its first-grid counterpart, slot 156,
                ' uses 596131. The id 2218 and second entry 754192 are the same.
                keys(176) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754283), StringTable.Lookup(754192), 2218, 2774)
                keys(185) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754146), StringTable.Lookup(754197), 2224, 2774)
                keys(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(652534), StringTable.Lookup(754200), 2219, 2774)
                keys(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(652231), StringTable.Lookup(652238), 2220, 2774)
                keys(146) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762099), StringTable.Lookup(762106), 2371, 2774)
                panel.PopState()
                panel.SetRange(left3, width3, top2)
                ' The third column of this grid starts with slot 182, id 2221, which in the first
                ' grid was the last button of the second column.
                keys(182) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754205), StringTable.Lookup(754212), 2221, 2774)
                keys(183) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595971), StringTable.Lookup(327203), 2222, 2774)
                keys(171) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754217), StringTable.Lookup(754224), 2215, 2774)
                keys(172) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595939), StringTable.Lookup(323875), 2214, 2774)
                keys(184) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(754151), StringTable.Lookup(754229), 2223, 2774)

            ' Page 367 is a shorter single-column form with three labels, several GT0 inputs, a
            ' check box section, one list and one button grid. There is no column pushing;
            ' SetBounds alone moves between sections.
            Case 367
                Dim width As Integer
                Dim suffix As String
                Dim prefix As String
                Dim joined As String
                Dim left1 As Integer
                Dim top1 As Integer
                Dim top2 As Integer

                title = StringTable.Lookup(596287)
                upperBound = 200
                ReDim keys(upperBound)

                width = 290
                ' The first Add uses 160 here and 235 in case 368. Everything else in the call
                ' matches.
                panel.Add(160, width, 0, True)
                suffix = StringTable.Lookup(762111)
                prefix = StringTable.Lookup(762132)
                ' Two strings joined as prefix, then entry 34324, then suffix. The lookup order,
                ' suffix before prefix, does not affect the result.
                joined = prefix + StringTable.Lookup(34324) + suffix

                keys(1) = panel.BuildRow(1, 2369, panel.NormalizeSelection(joined, ""), 150)
                ' The three labels pair up by their second argument: two at 360, with third
                ' arguments -3 and 17, and one at 470 with -3.
                keys(40) = panel.AddLabel(StringTable.Lookup(762143), 360, -3, 0, 1)
                keys(41) = panel.AddLabel(StringTable.Lookup(762168), 360, 17, 0, 1)
                keys(42) = panel.AddLabel(StringTable.Lookup(762191), 470, -3, 0, 1)
                keys(120) = panel.BuildHeading(StringTable.Lookup(229646))

                keys(7) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1224, 3629, "", 110)
                keys(122) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(121) = panel.BuildHeading(StringTable.Lookup(559360))
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(629089), 1286, 2747)
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(123) = panel.BuildHeading(StringTable.Lookup(315051))
                ' Slot 10 uses unit entry 762238 here and 301236 in case 368. The range type and
                ' numbers match.
                keys(10) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE4_1000s, StringTable.Lookup(255454), StringTable.Lookup(762238), 1794, 3630)
                keys(125) = panel.BuildHeading(StringTable.Lookup(559948))
                keys(19) = panel.BuildSubHeading(StringTable.Lookup(762249))
                ' Slots 20 and 21 are GT0 inputs with 346, and slots 31 and 32 below are GT0 with
                ' 938. The range type is shared, but the two pairs differ in those numbers.
                keys(20) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT0, StringTable.Lookup(762296), StringTable.Lookup(762341), 346, 3622)
                keys(21) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT0, StringTable.Lookup(762382), StringTable.Lookup(762421), 346, 3623)
                keys(110) = panel.BuildSubHeading(StringTable.Lookup(762430))
                ' Slot 30 uses Prop_GE0_LT1 and label entry 762435. The same entry labels list
                ' entries 135 and 94 and button 156 further down.
                keys(30) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(762435), StringTable.Lookup(756802), 346, 3624)
                keys(111) = panel.BuildSubHeading(StringTable.Lookup(656753))
                keys(31) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT0, StringTable.Lookup(762450), StringTable.Lookup(20279), 938, 3625)
                keys(32) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT0, StringTable.Lookup(762461), StringTable.Lookup(1982), 938, 3626)

                panel.Add(90, 60)
                keys(126) = panel.BuildHeading(StringTable.Lookup(563484))
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(608995))
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                panel.Deactivate()
                keys(46) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                panel.Activate()

                ' The Standard section kind is used here and in case 368.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, keys, panel)
                ' Slot 98 holds the default check box in this case and in case 368.
                keys(98) = panel.AddDefaultCheckBox()
                keys(127) = panel.BuildHeading(StringTable.Lookup(563854))

                ' PushState is called before SetBounds(86, 60). This case has no matching
                ' PopState, so later positions follow directly from the SetBounds calls.
                panel.PushState()
                panel.SetBounds(86, 60)
                ' The seven list entries in slots 131 to 137 reuse the label entries of the inputs
                ' above, such as 762435, 762450 and 762461 from slots 30, 31 and 32.
                keys(131) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                keys(132) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)
                keys(133) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762472), 4, 234, 1040)
                keys(134) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762479), 4, 234, 1040)
                keys(135) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762435), 4, 234, 1040)
                keys(136) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762450), 4, 234, 1040)
                keys(137) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762461), 4, 234, 1040)
                keys(129) = panel.BuildHeading(StringTable.Lookup(564143))
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Row id 2513 and 150 go to AddStandardRow along with the keys array and panel.
                Call LabelLayout.AddStandardRow(2513, keys, panel, 150)
                ' Add(110, 160, 0) matches the last-section start used in case 363.
                panel.Add(110, 160, 0)
                top1 = 60
                top2 = 130
                left1 = 77

                keys(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' A single column at left1 = 77 is used for the list, in place of the three-column
                ' split of case 363.
                panel.SetBounds(left1, top1)
                keys(90) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                keys(91) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                keys(92) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762472), 2, 234, 1041)
                keys(93) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762479), 2, 234, 1041)
                keys(94) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762435), 2, 234, 1041)
                keys(95) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762450), 2, 234, 1041)
                keys(96) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762461), 2, 234, 1041)
                keys(130) = panel.BuildHeading(StringTable.Lookup(762486))
                ' SetBounds(left1, top2), that is (77, 130), places the button grid. All nine
                ' buttons pass 2774.
                panel.SetBounds(left1, top2)
                keys(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631314), StringTable.Lookup(762555), 2521, 2774)
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 2774)
                keys(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 2774)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2225, 2774)
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762570), StringTable.Lookup(762589), 2514, 2774)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762594), StringTable.Lookup(762611), 2515, 2774)
                ' Slot 156 uses entry 762430 as its second argument, the same entry used for
                ' subheading 110 above.
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762435), StringTable.Lookup(762430), 2516, 2774)
                keys(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762450), StringTable.Lookup(762616), 2517, 2774)
                keys(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762461), StringTable.Lookup(762625), 2518, 2774)

            ' Page 368 repeats the shape of case 367 with fewer inputs: one Prop01 input, one GT0
            ' input and one Prop_GE0_LT1 input, with lists and buttons to match.
            Case 368
                Dim width As Integer
                Dim suffix As String
                Dim prefix As String
                Dim joined As String
                Dim left1 As Integer
                Dim top1 As Integer
                Dim top2 As Integer

                title = StringTable.Lookup(596287)
                upperBound = 200
                ReDim keys(upperBound)

                width = 290
                ' The first Add uses 235, where case 367 uses 160.
                panel.Add(235, width, 0, True)
                suffix = StringTable.Lookup(762111)
                prefix = StringTable.Lookup(762132)
                joined = prefix + StringTable.Lookup(34324) + suffix

                keys(1) = panel.BuildRow(1, 2369, panel.NormalizeSelection(joined, ""), 150)
                keys(40) = panel.AddLabel(StringTable.Lookup(762143), 360, -3, 0, 1)
                keys(41) = panel.AddLabel(StringTable.Lookup(762168), 360, 17, 0, 1)
                keys(42) = panel.AddLabel(StringTable.Lookup(762191), 470, -3, 0, 1)
                keys(120) = panel.BuildHeading(StringTable.Lookup(229646))

                keys(7) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1224, 3629, "", 110)
                keys(122) = panel.BuildHeading(StringTable.Lookup(559349))
                keys(121) = panel.BuildHeading(StringTable.Lookup(559360))
                keys(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(629089), 1286, 2747)
                keys(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                keys(123) = panel.BuildHeading(StringTable.Lookup(315051))
                ' Slot 10 uses unit entry 301236 here. The rest of the call matches case 367.
                keys(10) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE4_1000s, StringTable.Lookup(255454), StringTable.Lookup(301236), 1794, 3630)

                ' Slot 21 is added before heading 125, so it appears under heading 123. In case
                ' 367, slot 21 comes after heading 125.
                keys(21) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(762634), StringTable.Lookup(598268), 346, 3627)
                keys(125) = panel.BuildHeading(StringTable.Lookup(559948))
                keys(20) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT0, StringTable.Lookup(762685), StringTable.Lookup(762760), 346, 3628)
                ' Slot 30 uses the same range type, label entry and numbers as in case 367, but a
                ' different unit entry, 762783.
                keys(30) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(762435), StringTable.Lookup(762783), 346, 3624)

                panel.Add(90, 60)
                keys(126) = panel.BuildHeading(StringTable.Lookup(563484))
                keys(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(608995))
                keys(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                keys(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                keys(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                panel.Deactivate()
                keys(46) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                panel.Activate()

                ' Same Standard call as case 367.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, keys, panel)
                keys(98) = panel.AddDefaultCheckBox()
                keys(127) = panel.BuildHeading(StringTable.Lookup(563854))

                panel.PushState()
                panel.SetBounds(86, 60)
                keys(131) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                keys(132) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)
                ' Label entries 762802 and 762809 label list entries 133 and 134 here, and also
                ' list entries 92 and 93 and buttons 154 and 155 below.
                keys(133) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762802), 4, 234, 1040)
                keys(134) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762809), 3, 234, 1040)
                keys(135) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762435), 4, 234, 1040)
                keys(129) = panel.BuildHeading(StringTable.Lookup(564143))
                keys(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Row id 2523 is passed here, where case 367 passes 2513. Width 150 matches.
                Call LabelLayout.AddStandardRow(2523, keys, panel, 150)
                panel.Add(110, 160, 0)
                top1 = 60
                top2 = 130
                left1 = 77

                keys(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' As in case 367, the list column starts at left1 = 77 and top1 = 60 with no push.
                panel.SetBounds(left1, top1)
                keys(90) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                keys(91) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                keys(92) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762802), 2, 234, 1041)
                keys(93) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762809), 2, 234, 1041)
                keys(94) = panel.AddListEntry(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(762435), 2, 234, 1041)
                keys(130) = panel.BuildHeading(StringTable.Lookup(762486))
                ' The button grid starts at (77, 130). Slot 150 uses id 1401, as in case 363,
                ' rather than the 2521 of case 367.
                panel.SetBounds(left1, top2)
                keys(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631314), StringTable.Lookup(762816), 1401, 2774)
                keys(151) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(754158), 397, 2774)
                keys(152) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(754165), 395, 2774)
                keys(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 2225, 2774)
                ' Slots 154 and 155 use ids 2520 and 2519 here, where case 367 uses 2514 and 2515
                ' for its own label entries.
                keys(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762802), StringTable.Lookup(218203), 2520, 2774)
                keys(155) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762809), StringTable.Lookup(762831), 2519, 2774)
                keys(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(762435), StringTable.Lookup(762430), 2516, 2774)

        End Select
    End Sub
End Module
