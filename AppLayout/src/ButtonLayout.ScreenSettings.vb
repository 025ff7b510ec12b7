' Builds the controls of one settings screen, chosen by a numeric screen id. The same routine
' serves nine screens, 380 to 386, 388 and 389. Each case sets the title, resizes the values array
' and then builds controls on the layout object, storing each result in a fixed slot of values.
' The slot numbers link this code to whatever reads values later. Most cases take the same path:
' an opening Add and top row, headings and range boxes, a checkbox section, LoadEntryValues, a
' default checkbox, two list blocks around a row helper, and two drop-down groups split by
' PushState and PopState. Case 383 has a shorter sequence of its own.
Partial Module ButtonLayout

    ''' <summary>
    ''' All five parameters are ByRef, so the caller gets the new title, lastIndex and array back,
    ''' and layout is filled in place. If screenId matches none of the nine cases, nothing is
    ''' assigned. For example, with 387, title, lastIndex and values keep whatever the caller passed
    ''' in, and layout is left untouched.
    ''' </summary>
    Public Sub BuildScreenSettings(ByRef screenId As Integer,
ByRef title As String,
ByRef lastIndex As Integer,
ByRef values As String(),
ByRef layout As LabelLayout.PanelState)

        ' Scratch text for the joined captions and, in case 383, for the generated range lists.
        ' Every case that reads one of these assigns it first within that case, so no text carries
        ' over from one screen to another.
        Dim caption, part1, part2, part3, part4, part5, part6, part7, secondaryLabel, clusterText, matrixText, rangeT, rangeN, rangeA, rangeB As String
        ' The widths, positions and loop counters are used by case 383 (leftWidth, comboWidth,
        ' listWidth, comboLeft, index1 to index4 and rowNumber) and by case 384 (labelLeftA and
        ' fieldLeft). Each is set just before it is first read.
        Dim leftWidth, gap, comboLeft, comboWidth, listWidth, index1, index2, index3, index4, rowNumber, labelLeftA, fieldLeft As Integer
        ' Only case 385 fills scope. It sets its three Slot fields and then passes it to the
        ' LoadEntryValues overload that takes a scope argument. The other cases call the shorter
        ' overload and never touch scope.
        Dim scope As LabelLayout.EntryScope
        ' labelLeftB serves case 385 and labelLeftC serves case 386. Both start at 400, and both
        ' screens add the same 85 and 190 offsets, so the label positions of the two screens match
        ' exactly.
        Dim labelLeftB, labelLeftC As Integer

        ' Each case opens the same way: title from the string table, then lastIndex, then ReDim
        ' values(lastIndex). ReDim without Preserve drops the array the caller passed and gives
        ' lastIndex + 1 slots, all Nothing. Every later values(n) in that case needs n <=
        ' lastIndex, or an IndexOutOfRangeException stops the build part way through.
        Select Case screenId
            Case 380

                ' lastIndex = 307 is exactly the highest slot this case writes, values(307) at the
                ' second sub-heading. A control placed in a higher slot needs lastIndex raised
                ' first. Inside the With block, each leading-dot call acts on the ByRef layout, so
                ' the caller sees every addition.
                title = StringTable.Lookup(596287) : lastIndex = 307 : ReDim values(lastIndex) : With layout
                    ' The first Add of each case runs before any control is built and ends with
                    ' True. Later Adds in the same case mostly leave that flag off.
                    .Add(200, 270, True)
                    ' values(1) holds the top row. Its arguments are a leading number, an id, a
                    ' normalized caption and a width. The leading number is 1 here, 3 in case 381
                    ' and 5 in case 382. The width is 240 here and in case 381, 230 in 388 and
                    ' 389, and 150 or 160 elsewhere.
                    values(1) = .BuildRow(1, 2262, .NormalizeSelection(StringTable.Lookup(765303), ""), 240)
                    ' The same heading text goes to different slots on different screens: 302
                    ' here, 99 in case 384, 100 in 385 and 66 in 386. Code that reads a heading
                    ' back must use the slot for the screen at hand.
                    values(302) = .BuildHeading(StringTable.Lookup(229646))
                    ' The option list takes a button type, a label, a small integer (3 here), two
                    ' ids, a default text and a width (380). The matching line in case 381 passes
                    ' 1 in place of 3 and is otherwise the same.
                    values(6) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631745), 3, 1008, 2101, "", 380)
                    values(3) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1510, 3585, "", 100)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(292) = .BuildHeading(StringTable.Lookup(559360))
                    ' The Power box with ids 1286 and 2747 recurs on every screen except 383. The
                    ' Alpha box keeps id 311, but its second id is 1130 in cases 380 and 381, 1029
                    ' in most later cases, and 3641 in 383.
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1130)
                    values(293) = .BuildHeading(StringTable.Lookup(315051))
                    ' The N_GE2 range type appears only on screens 380 and 381. The later screens
                    ' use N_GE3 or NGroup boxes at this point.
                    values(7) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(615740), StringTable.Lookup(327082), 309, 2102)
                    values(294) = .BuildHeading(StringTable.Lookup(559948))
                    ' Sub-headings 306 and 307 bracket the Unbounded box in slot 4. Case 381 keeps
                    ' the same two slots, puts a Ratio_NE1 box between them and a COV box after.
                    values(306) = .BuildSubHeading(StringTable.Lookup(631770))
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(765392), StringTable.Lookup(325997), 163, 3586)
                    values(307) = .BuildSubHeading(StringTable.Lookup(549505))
                    ' The tool button's result is stored like any control, in slot 10 here. Cases
                    ' 388 and 389 store the same StdDev button in slot 123.
                    values(10) = .AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                    ' The default text of this list goes through NormalizeSelection with an empty
                    ' second argument, the same as the top-row caption in values(1).
                    values(66) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631903), 0, 2261, 3587, .NormalizeSelection(StringTable.Lookup(631960), ""), 320)
                    ' Slots 5 and 67 both use the SD range type, with different labels and ids
                    ' (958/3588 and 349/3589). Slot 68 then adds a Corr_GE0_LT1 box with id 3590,
                    ' so ids 3585 to 3590 run in order across this screen.
                    values(5) = .AddRangeBox(PASS_15.Enums._RangeType.SD, StringTable.Lookup(631975), StringTable.Lookup(222935), 958, 3588)
                    values(67) = .AddRangeBox(PASS_15.Enums._RangeType.SD, StringTable.Lookup(632016), StringTable.Lookup(20279), 349, 3589)
                    values(68) = .AddRangeBox(PASS_15.Enums._RangeType.Corr_GE0_LT1, StringTable.Lookup(632059), StringTable.Lookup(37075), 461, 3590)

                    ' Add(250, 60) opens the checkbox section. The first number varies by screen
                    ' (80, 120, 70, 90, 75, 90, 185, 185 for cases 381 to 389). The second number
                    ' is 60 on every screen.
                    .Add(250, 60)
                    values(296) = .BuildHeading(StringTable.Lookup(563484))
                    ' The first and last checkboxes take a text as their fourth argument. The two
                    ' between take .Indent + 20, which is read from the layout at each call, so
                    ' each uses the indent in effect at that moment.
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                    ' This checkbox's slot is 162 here, 163 in case 381, 33 in 383 and 161 on
                    ' every other screen. Code that reads it back has to pick the index by screen.
                    values(162) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                    ' Deactivate and Activate enclose exactly one control. In this method, every
                    ' Deactivate is closed by Activate before the next control is built. A control
                    ' inserted between them would be built in the same deactivated state.
                    .Deactivate()
                    ' This combo box has an empty default text and the numbers 0 and 205. Cases
                    ' 382, 388 and 389 build the same call into slot 144. Cases 384 to 386 build a
                    ' different drop-down into slot 46.
                    values(46) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                    .Activate()

                    ' LoadEntryValues receives the whole values array along with layout. It runs
                    ' after the checkbox section has filled its slots and before
                    ' AddDefaultCheckBox, so moving it changes which slots are already set when it
                    ' runs. Cases 382, 388 and 389 pass SectionKind.Highlight, the others pass
                    ' Standard, and case 383 never calls it.
                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, values, layout)
                    ' The default checkbox goes to slot 94 here and in case 381, 92 in 384, 75 in
                    ' 383, and 90 on the remaining screens.
                    values(94) = .AddDefaultCheckBox()

                    values(300) = .BuildHeading(StringTable.Lookup(563854))
                    ' SetBounds(90, 60) runs before this screen's five option lists. Case 381 has
                    ' no such call at this point, so its lists are built under whatever settings
                    ' its Add(80, 60) left.
                    .SetBounds(90, 60)

                    ' The five lists share ids 234 and 1040. They differ only in label and in the
                    ' small integer (4, 3, 3, 4, 4). The second list block below repeats the
                    ' labels with id 1041.
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                    values(90) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765413), 3, 234, 1040)
                    values(91) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765430), 4, 234, 1040)
                    values(92) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601495), 4, 234, 1040)

                    values(301) = .BuildHeading(StringTable.Lookup(564143))
                    ' This TextBox2 input passes 510, 0 and 80. Cases 381, 382 and 389 use the
                    ' same call. Cases 384 to 386 and 388 use AddEditBox with id 1034 for slot 13,
                    ' and case 383 uses it for slot 24.
                    values(13) = .AddInput(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                    ' AddStandardRow is given the values array as well as layout. Its id is
                    ' different on every screen that calls it (2263, 2281, 2547, 2548, 2559). The
                    ' 150 matches the second number of the Add(170, 150) that follows.
                    LabelLayout.AddStandardRow(2263, values, layout, 150)

                    ' Add(170, 150) opens the last section. Screens 382, 388 and 389, which call
                    ' AddRowWithOptions just before, pass an extra True here.
                    .Add(170, 150)
                    values(18) = .BuildHeading(StringTable.Lookup(564322))
                    ' This SetBounds uses 88 where the first list block used 90, and the drop-down
                    ' group below also starts at 88, with 140. Case 381 uses 90 at all three
                    ' points.
                    .SetBounds(88, 60)

                    ' These lists reuse the earlier labels with id 1041, their own small integers
                    ' (2, 3, 1, 1, 2), and slots 21 and 95 to 98.
                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                    values(95) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                    values(96) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765413), 1, 234, 1041)
                    values(97) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765430), 1, 234, 1041)
                    values(98) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601495), 2, 234, 1041)

                    values(19) = .BuildHeading(StringTable.Lookup(564588))

                    ' PushState is paired with the PopState below. The SetBounds between them
                    ' comes before the first drop-down group, and SetRange follows PopState for
                    ' the second group. Every case that calls PushState keeps this order: push,
                    ' set bounds, build, pop, set range.
                    .PushState()

                    .SetBounds(88, 140)
                    ' Each drop-down takes a type, a label, a second text and two ids. All of this
                    ' screen's drop-downs end with 1132. The first id runs 485, 395, 397, then
                    ' 2264 to 2267, then 2268 to 2273 in the second group.
                    values(156) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 485, 1132)
                    values(158) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                    values(160) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)

                    values(152) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(765413), StringTable.Lookup(765451), 2264, 1132)
                    values(153) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632141), StringTable.Lookup(632148), 2265, 1132)
                    values(154) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632153), StringTable.Lookup(632160), 2266, 1132)
                    values(155) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601495), StringTable.Lookup(632165), 2267, 1132)

                    ' After PopState, SetRange(325, 47, 140) comes before the six drop-downs in
                    ' slots 140 to 145. Case 381 passes 300 as the first number.
                    .PopState()
                    .SetRange(325, 47, 140)
                    ' These six calls in slots 140 to 145, with ids 2268 to 2273, are repeated
                    ' unchanged in case 381.
                    values(140) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631314), StringTable.Lookup(632168), 2268, 1132)
                    values(141) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632183), StringTable.Lookup(632192), 2269, 1132)
                    values(142) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632199), StringTable.Lookup(632208), 2270, 1132)
                    values(143) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632215), StringTable.Lookup(632224), 2271, 1132)
                    values(144) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632231), StringTable.Lookup(632240), 2272, 1132)
                    values(145) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632247), StringTable.Lookup(632256), 2273, 1132)

                End With
            Case 381

                ' Case 381 keeps the title and lastIndex 307 of case 380 and opens the layout on
                ' the same line as ReDim. Its first Add width (203) and its top-row number and id
                ' (3, 2280) differ from 380.
                title = StringTable.Lookup(596287) : lastIndex = 307 : ReDim values(lastIndex) : With layout : .Add(203, 270, True)
                    values(1) = .BuildRow(3, 2280, .NormalizeSelection(StringTable.Lookup(765303), ""), 240)
                    values(302) = .BuildHeading(StringTable.Lookup(229646))
                    ' This option list passes 1 where case 380 passes 3. Every other argument
                    ' matches.
                    values(6) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(631745), 1, 1008, 2101, "", 380)
                    values(3) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 1510, 3585, "", 100)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(292) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1130)
                    values(293) = .BuildHeading(StringTable.Lookup(315051))
                    values(7) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(615740), StringTable.Lookup(327082), 309, 2102)
                    values(294) = .BuildHeading(StringTable.Lookup(559948))
                    values(306) = .BuildSubHeading(StringTable.Lookup(633050))
                    ' Slot 4 holds a Ratio_NE1 box here, not the Unbounded box of case 380. Slot 5
                    ' holds a COV box, not SD. No tool button is built and slots 10 and 66 to 68
                    ' are never assigned, so they stay Nothing.
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, StringTable.Lookup(765466), StringTable.Lookup(586055), 191, 3597)
                    values(307) = .BuildSubHeading(StringTable.Lookup(632503))
                    values(5) = .AddRangeBox(PASS_15.Enums._RangeType.COV, StringTable.Lookup(616026), StringTable.Lookup(598268), 962, 3594)

                    ' The checkbox section opens with Add(80, 60), much narrower than the 250 of
                    ' case 380.
                    .Add(80, 60)
                    values(296) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632596))
                    ' This checkbox goes to slot 163; the matching line in case 380 writes 162.
                    values(163) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                    .Deactivate()
                    values(46) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                    .Activate()

                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, values, layout)
                    values(94) = .AddDefaultCheckBox()

                    values(300) = .BuildHeading(StringTable.Lookup(563854))

                    ' This block has only four lists, in slots 20, 22, 90 and 91. Slot 92, filled
                    ' in case 380, stays Nothing here. Two labels also change, to Lookup(586990)
                    ' and Lookup(616351).
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                    values(90) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586990), 3, 234, 1040)
                    values(91) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616351), 4, 234, 1040)

                    values(301) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddInput(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                    ' This screen's row id is 2281. The rest of the call matches case 380.
                    LabelLayout.AddStandardRow(2281, values, layout, 150)

                    .Add(170, 150)
                    values(18) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(90, 60)

                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                    values(95) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
                    values(96) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586990), 2, 234, 1041)
                    values(97) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616351), 2, 234, 1041)

                    values(19) = .BuildHeading(StringTable.Lookup(564588))

                    .PushState()

                    .SetBounds(90, 140)
                    ' The first group's slots differ from case 380 for matching labels: the second
                    ' drop-down goes to 154 here but 158 there, and the third to 157 but 160
                    ' there. Only five drop-downs are built before PopState.
                    values(156) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 401, 1132)
                    values(154) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                    values(157) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
                    values(152) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(586990), StringTable.Lookup(632613), 964, 1132)
                    values(153) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616351), StringTable.Lookup(258200), 965, 1132)

                    .PopState()
                    ' SetRange starts at 300 here, not 325. The six drop-downs that follow are
                    ' identical to those of case 380.
                    .SetRange(300, 47, 140)
                    values(140) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(631314), StringTable.Lookup(632168), 2268, 1132)
                    values(141) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632183), StringTable.Lookup(632192), 2269, 1132)
                    values(142) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632199), StringTable.Lookup(632208), 2270, 1132)
                    values(143) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632215), StringTable.Lookup(632224), 2271, 1132)
                    values(144) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632231), StringTable.Lookup(632240), 2272, 1132)
                    values(145) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(632247), StringTable.Lookup(632256), 2273, 1132)

                End With
            Case 382
                ' lastIndex 342 matches the highest slot this case writes, values(342) in the
                ' first list block, so this screen needs the larger array.
                title = StringTable.Lookup(596287) : lastIndex = 342 : ReDim values(lastIndex) : With layout : .Add(201, 270, True)
                    part1 = StringTable.Lookup(658285)
                    part2 = StringTable.Lookup(658316)
                    part3 = StringTable.Lookup(686506)
                    part4 = StringTable.Lookup(686553)
                    part5 = StringTable.Lookup(686594)
                    part6 = StringTable.Lookup(674895)
                    ' The caption is six pieces joined by the separator text Lookup(34324), giving
                    ' part1, separator, part2, and so on up to part6, with five separators. The
                    ' order of the & terms is the display order.
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5 & StringTable.Lookup(34324) & part6
                    ' The top row passes 5 and a width of 150, and takes the joined six-piece
                    ' caption through NormalizeSelection.
                    values(1) = .BuildRow(5, 2282, .NormalizeSelection(caption, ""), 150)
                    values(302) = .BuildHeading(StringTable.Lookup(686635))
                    ' An AddInput of ListBox type with a single trailing number (200) sits where
                    ' cases 380 and 381 put an option list in slot 6. Slot 6 is given to an NGroup
                    ' range box further down.
                    values(7) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765493), StringTable.Lookup(596462), 200)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(292) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(293) = .BuildHeading(StringTable.Lookup(315051))
                    ' part1 to part4 are reassigned and joined with three separators into a new
                    ' caption. part5 and part6 still hold their earlier text but are not part of
                    ' this join.
                    part1 = StringTable.Lookup(630386)
                    part2 = StringTable.Lookup(644130)
                    part3 = StringTable.Lookup(644165)
                    part4 = StringTable.Lookup(644202)
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                    ' The joined caption is appended straight after Lookup(559614), so the input's
                    ' second text is that prefix followed by the four pieces. Slot 323 below uses
                    ' the same prefix.
                    values(313) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & caption, 325)
                    ' The group of six range boxes in slots 6, 317, 117, 118, 329 and 330 is
                    ' repeated with the same slots, types and ids in cases 388 and 389.
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                    values(317) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(117) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(118) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                    values(329) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                    values(330) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                    ' This caption joins part1, part3, part4 and part5: four pieces with three
                    ' separators. Cases 388 and 389 also reassign part2 and join five pieces.
                    part1 = StringTable.Lookup(630554)
                    part3 = StringTable.Lookup(630622)
                    part4 = StringTable.Lookup(630651)
                    part5 = StringTable.Lookup(630680)
                    caption = part1 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                    ' Slot 323 heads the second group and takes its label from Lookup(559925).
                    ' Cases 388 and 389 use Lookup(630709) here.
                    values(323) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559925), StringTable.Lookup(559614) & caption, 325)
                    ' The second group repeats the first without its leading NGroup box and its
                    ' N_GE3 box. Its Ratio_Alloc and Percent boxes use ids 3285 and 3287 instead
                    ' of 3283 and 3289.
                    values(320) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(321) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(322) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                    values(328) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                    values(306) = .BuildHeading(StringTable.Lookup(765516))
                    ' Each FC box is followed by a ListBox input built while deactivated, in slots
                    ' 326 and 327. Each input's second text is the same lookup as the preceding
                    ' box's label (765541, then 765611).
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.FC0, StringTable.Lookup(765541), StringTable.Lookup(663586), 973, 3600)
                    .Deactivate()
                    values(326) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765588), StringTable.Lookup(765541), 120)
                    .Activate()
                    values(3) = .AddRangeBox(PASS_15.Enums._RangeType.FC1, StringTable.Lookup(765611), StringTable.Lookup(608320), 974, 3599)
                    .Deactivate()
                    values(327) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(765658), StringTable.Lookup(765611), 120)
                    .Activate()
                    ' BuildItemList is called only here in this method. Its result goes to slot
                    ' 40, the slot cases 380 and 381 leave unused.
                    values(40) = .BuildItemList(10)
                    ' Here AddLabel takes only a text. Cases 384 to 386 use the five-argument form
                    ' with a left position and offsets.
                    values(305) = .AddLabel(StringTable.Lookup(765681))
                    values(307) = .BuildHeading(StringTable.Lookup(615977))
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.COV, StringTable.Lookup(616026), StringTable.Lookup(598268), 962, 3595)
                    ' Add(120, 60) opens the checkbox section of this screen.
                    .Add(120, 60)
                    values(296) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                    .Deactivate()
                    values(144) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                    .Activate()
                    ' This screen passes SectionKind.Highlight, as do cases 388 and 389.
                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, values, layout)
                    values(90) = .AddDefaultCheckBox()
                    values(300) = .BuildHeading(StringTable.Lookup(563854))
                    ' SetBounds(120, 60) runs before eight ListBox inputs that take a label and a
                    ' second text but no width. They go to slots 20, 342, 308, 22, 309, 46, 145
                    ' and 331. Slot 46 is used here for a list, not for a combo box as on the
                    ' Standard screens.
                    .SetBounds(120, 60)
                    values(20) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559391))
                    values(342) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))
                    values(308) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                    values(22) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(765772))
                    values(309) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(616351))
                    values(46) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(646604))
                    values(145) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))
                    values(331) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))

                    values(301) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddInput(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                    ' AddRowWithOptions takes the place of AddStandardRow on this screen and adds
                    ' LabelStyle.Setup. It is given id 2283 and the same 150.
                    LabelLayout.AddRowWithOptions(2283, values, layout, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                    ' This Add passes True, as cases 388 and 389 do after their AddRowWithOptions
                    ' calls. The Standard screens call Add(170, 150) without it.
                    .Add(170, 150, True)

                    values(18) = .BuildHeading(StringTable.Lookup(564322))

                    .SetBounds(120, 60)
                    ' Six ListBox inputs fill slots 21, 310 to 312, 339 and 340. Three of them
                    ' share the label Lookup(564447) and differ only in their second text.
                    values(21) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                    values(310) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                    values(311) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(765772))
                    values(312) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(616351))
                    values(339) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                    values(340) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                    values(19) = .BuildHeading(StringTable.Lookup(564588))
                    .PushState()
                    ' Inside the push bracket, SetBounds(120, 140) runs before six ComboBox2
                    ' inputs in slots 150, 336, 157, 158, 337 and 338.
                    .SetBounds(120, 140)
                    values(150) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                    values(336) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(663254))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(663283))
                    values(337) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                    values(338) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                    .PopState()
                    ' SetRange(325, 60, 140) passes 60 as the second number, where cases 380 and
                    ' 381 pass 47.
                    .SetRange(325, 60, 140)
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(765791), StringTable.Lookup(765818))
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(765827), StringTable.Lookup(765854))
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616326), StringTable.Lookup(616351))

                End With
            Case 383

                ' Only this case uses title Lookup(666535). lastIndex 160 is well above the
                ' highest slot written directly here, which is 75. The twenty FillButtonRow calls
                ' below also receive values, and any slot they write has to stay within 160.
                title = StringTable.Lookup(666535) : lastIndex = 160 : ReDim values(lastIndex) : With layout

                    ' leftWidth drives the first Add, the last argument of several lists and range
                    ' boxes, and comboLeft, so changing it moves all of them together.
                    leftWidth = 180
                    .Add(leftWidth, 270, True)
                    ' This BuildRow overload takes five arguments, and its caption is passed as it
                    ' is, without NormalizeSelection.
                    values(1) = .BuildRow(0, 2541, 3655, StringTable.Lookup(765863), 150)

                    values(7) = .BuildHeading(StringTable.Lookup(559349))

                    values(38) = .BuildHeading(StringTable.Lookup(559360))

                    ' Power and Alpha use their own second ids here (3598 and 3641), not the 2747
                    ' and 1029/1130 of the other screens.
                    values(5) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(630930), StringTable.Lookup(629089), 1286, 3598)
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(765902), StringTable.Lookup(559426), 311, 3641)
                    values(39) = .BuildHeading(StringTable.Lookup(765929))

                    ' Two Prop01 boxes share id 336 and differ in label, second text and second id
                    ' (3642 and 3643).
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(766000), StringTable.Lookup(559426), 336, 3642)
                    values(3) = .AddRangeBox(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(766041), StringTable.Lookup(766082), 336, 3643)
                    ' rangeA starts from its own lookup text. The finished string is that text
                    ' followed by the loop's entries; rangeB, rangeN and rangeT follow the same
                    ' pattern with other starting texts.
                    rangeA = StringTable.Lookup(766091)
                    ' Each of these four loops appends twenty negated numbers, each wrapped on
                    ' both sides by the separator text from Lookup(78786). The integer is negated
                    ' and goes to text. For index1 = 111 the
                    ' appended piece is separator & "-111" & separator. The whole loop runs -111
                    ' through -130. The other loops cover -141 to -160, -51 to -70 and -81 to
                    ' -100. Changing a loop bound changes how many entries each list holds.
                    For index1 = 111 To 130 : rangeA = rangeA & StringTable.Lookup(78786) & CStr(-index1) & StringTable.Lookup(78786) : Next
                    rangeB = StringTable.Lookup(766104)
                    For index2 = 141 To 160 : rangeB = rangeB & StringTable.Lookup(78786) & CStr(-index2) & StringTable.Lookup(78786) : Next
                    rangeN = StringTable.Lookup(766117)
                    For index3 = 51 To 70 : rangeN = rangeN & StringTable.Lookup(78786) & CStr(-index3) & StringTable.Lookup(78786) : Next
                    rangeT = StringTable.Lookup(766128)
                    For index4 = 81 To 100 : rangeT = rangeT & StringTable.Lookup(78786) & CStr(-index4) & StringTable.Lookup(78786) : Next
                    ' clusterText is five sections, each a lookup followed by a mix of the lists:
                    ' N, T, A; N, T; N, T, A; N, A; T, A. At twenty entries per list, the first
                    ' section carries 60 entries and the whole string 3+2+3+2+2 = 12 lists, or 240
                    ' entries. rangeB is not part of it.
                    clusterText = StringTable.Lookup(766139) & rangeN & rangeT & rangeA &
                        StringTable.Lookup(766158) & rangeN & rangeT &
                        StringTable.Lookup(766175) & rangeN & rangeT & rangeA &
                        StringTable.Lookup(766200) & rangeN & rangeA &
                        StringTable.Lookup(766217) & rangeT & rangeA
                    ' BuildSecondaryLabel takes no arguments. Its text becomes the default text of
                    ' the option list in slot 26.
                    secondaryLabel = BuildSecondaryLabel()
                    ' matrixText wraps only rangeB between two lookups. It feeds the option list
                    ' in slot 6 and shares none of its entries with clusterText.
                    matrixText = StringTable.Lookup(766242) & rangeB & StringTable.Lookup(766251)
                    values(40) = .BuildHeading(StringTable.Lookup(766258))
                    ' comboWidth applies to the three drop-downs in slots 9 to 11, and listWidth
                    ' to the option lists in slots 8 and 6. The cluster list in slot 31 uses its
                    ' own width of 400.
                    comboWidth = 80 : listWidth = 335
                    values(26) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766271), 1, 2536, 3644, secondaryLabel, 60, 0, leftWidth)
                    values(25) = .BuildHeading(StringTable.Lookup(315051))
                    values(8) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766306), 0, 2543, 3651, StringTable.Lookup(766359), listWidth, 0, leftWidth)
                    ' comboLeft reads .Indent at this moment and adds leftWidth. If Indent were
                    ' 20, the first two drop-downs would be placed at 200 and the third at 340
                    ' (comboLeft + 140).
                    gap = 15 : comboLeft = .Indent + leftWidth
                    values(9) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684412), StringTable.Lookup(1982), 2544, 3654, "", comboWidth, comboLeft, 35)
                    values(10) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559696), StringTable.Lookup(8390), 2545, 3652, "", comboWidth, comboLeft, 35)
                    .Deactivate()

                    ' The third drop-down is the only one built while deactivated. It is placed
                    ' 140 past the other two and uses the same width and final 35.
                    values(11) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559703), StringTable.Lookup(23894), 2546, 3653, "", comboWidth, comboLeft + 140, 35)
                    .Activate()
                    ' Both option lists take a generated string as their default text and
                    ' leftWidth as their last argument. The matrix list is listWidth (335) wide
                    ' and the cluster list 400.
                    values(6) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766402), 0, 2542, 3656, matrixText, listWidth, 0, leftWidth)
                    values(31) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766453), 0, 2537, 3645, clusterText, 400, 0, leftWidth)
                    ' These range boxes use the long argument form: an empty text, two zeros, then
                    ' leftWidth in the same last position as the lists above.
                    values(45) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(766502), StringTable.Lookup(1982), 351, 3646, "", 0, 0, leftWidth)
                    values(47) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(615740), StringTable.Lookup(1997), 1936, 3647, "", 0, 0, leftWidth)

                    ' FillButtonRow runs for rows 1 through 20 in order, each call with the same
                    ' values and layout. All twenty rows are added after the range boxes and
                    ' before the next Add.
                    For rowNumber = 1 To 20
                        FillButtonRow(rowNumber, values, layout)
                    Next

                    ' This checkbox section opens with Add(70, 60) and holds five checkboxes. None
                    ' of them passes .Indent + 20, and only the last passes a fourth text.
                    .Add(70, 60)
                    values(34) = .BuildHeading(StringTable.Lookup(563484))
                    values(21) = .AddCheckBox(StringTable.Lookup(766549), 1, 1032)

                    values(19) = .AddCheckBox(StringTable.Lookup(766602), 1, 1032)

                    values(33) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                    values(22) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(667255))
                    .Deactivate()
                    ' The deactivated drop-down has an empty label and the numbers 0, 235 and 3.
                    ' Cases 384 to 386 build the same call into slot 46.
                    values(23) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 235, 3)
                    .Activate()

                    ' No LoadEntryValues call comes before the default checkbox on this screen;
                    ' the checkbox goes to slot 75.
                    values(75) = .AddDefaultCheckBox()
                    values(35) = .BuildHeading(StringTable.Lookup(563854))

                    ' Five lists with id 1040 fill slots 20, 18, 17, 16 and 15, descending, with
                    ' small integers 4, 4, 3, 1, 1.
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(18) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)

                    values(17) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766651), 3, 234, 1040)
                    values(16) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 1, 234, 1040)
                    values(15) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766666), 1, 234, 1040)

                    values(36) = .BuildHeading(StringTable.Lookup(564143))
                    ' The AddEditBox in slot 24 is the last control of this case. No row helper,
                    ' second list block or drop-down group follows, unlike the other eight
                    ' screens.
                    values(24) = .AddEditBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)

                End With
            Case 384
                ' lastIndex 306 gives 307 slots, while the highest slot written here is 166, so
                ' most upper slots stay Nothing.
                title = StringTable.Lookup(596287) : lastIndex = 306 : ReDim values(lastIndex) : With layout

                    .Add(160, 270, True)

                    ' The top row passes 2 and a width of 160. Cases 385 and 386 also pass 2 but
                    ' use 150.
                    values(1) = .BuildRow(2, 2561, .NormalizeSelection(StringTable.Lookup(766675), ""), 160)
                    ' labelLeftA is the base for two label positions, 485 and 580 (485 + 95). At
                    ' each position the first label sits at offset -3 and the second at 17, 20
                    ' apart. Changing labelLeftA moves both pairs together.
                    labelLeftA = 485
                    values(31) = .AddLabel(StringTable.Lookup(766772), labelLeftA, -3, 0, 1)
                    values(32) = .AddLabel(StringTable.Lookup(762143), labelLeftA, 17, 0, 1)
                    values(34) = .AddLabel(StringTable.Lookup(766795), labelLeftA + 95, -3, 0, 1)
                    values(35) = .AddLabel(StringTable.Lookup(766810), labelLeftA + 95, 17, 0, 1)
                    values(99) = .BuildHeading(StringTable.Lookup(229646))
                    ' From here to the N_GE3 box the layout matches cases 385 and 386, except for
                    ' the heading slots: 99, 90 and 91 here, against 100, 102 and 103 in case 385.
                    values(7) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 1135, "", 110)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(90) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(91) = .BuildHeading(StringTable.Lookup(315051))
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(327082), 309, 1027)

                    ' This heading passes an extra 570, the same number the sub-headings of cases
                    ' 385 and 386 pass.
                    values(94) = .BuildHeading(StringTable.Lookup(704389), 570)
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(766823), StringTable.Lookup(559426), 346, 3657)
                    ' fieldLeft keeps .Indent + 10 as it is now, and values(143) uses this stored
                    ' number later. values(3) and values(10) read .Indent + 10 at their own calls,
                    ' so all three agree only while Indent stays the same in between.
                    fieldLeft = .Indent + 10

                    values(93) = .BuildHeading(StringTable.Lookup(766870))
                    ' The OddsRatio tool button goes to slot 144. A List_42 input follows, the
                    ' only use of that type in this method.
                    values(144) = .AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                    values(5) = .AddInput(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(766905), StringTable.Lookup(766928), 110)
                    values(3) = .AddRangeBox(PASS_15.Enums._RangeType.R2_GE0, StringTable.Lookup(766973), StringTable.Lookup(704703), 346, 3658, "", 0, .Indent + 10, .Margin - 10)

                    .Deactivate()
                    ' This deactivated Ratio_GT0 box uses the same id 444, label and second id
                    ' 3659 as slot 10 in case 385, where it is built active.
                    values(10) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767020), StringTable.Lookup(586055), 444, 3659, "", 0, .Indent + 10, .Margin - 10)

                    .Activate()

                    values(95) = .BuildHeading(StringTable.Lookup(767065))
                    ' This Percent box takes the stored fieldLeft and a freshly read .Margin - 10
                    ' as its position arguments.
                    values(143) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(767096), StringTable.Lookup(1997), 2563, 3660, "", 0, fieldLeft, .Margin - 10)

                    ' Add(90, 60) opens the checkbox section of this screen.
                    .Add(90, 60)

                    values(96) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                    .Deactivate()
                    ' Same deactivated drop-down as slot 23 of case 383, here stored in slot 46.
                    values(46) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 235, 3)
                    .Activate()

                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, values, layout)
                    values(92) = .AddDefaultCheckBox()

                    values(97) = .BuildHeading(StringTable.Lookup(563854))

                    ' Five lists with id 1040 go to slots 20, 160, 22, 162 and 163. Cases 385 and
                    ' 386 use the same slots for their first list block.
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                    values(160) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(698413), 3, 234, 1040)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766651), 3, 234, 1040)
                    values(162) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(163) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 1, 234, 1040)

                    values(98) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddEditBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)

                    ' Row id 2547 belongs to this screen alone.
                    LabelLayout.AddStandardRow(2547, values, layout, 150)

                    .Add(170, 150)
                    values(18) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(90, 60)

                    ' The second list block uses slots 149, 164 to 166 and 21 with id 1041. The
                    ' list in slot 166 passes 0 as its small integer.
                    values(149) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1041)

                    values(164) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(698413), 2, 234, 1041)
                    values(165) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(766651), 2, 234, 1041)
                    values(166) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 0, 234, 1041)

                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                    values(19) = .BuildHeading(StringTable.Lookup(564588))
                    .PushState()
                    ' Inside the bracket, SetBounds(115, 140) runs before four inputs. Cases 385
                    ' and 386 use the same bounds but build five and six inputs there.
                    .SetBounds(115, 140)
                    values(150) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(704985), StringTable.Lookup(564702))
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                    .PopState()
                    ' SetRange(325, 110, 140) passes 110 here, against 90 in cases 385 and 386.
                    .SetRange(325, 110, 140)

                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(654329), StringTable.Lookup(705024))
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(586910), StringTable.Lookup(705055))
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767135), StringTable.Lookup(767164))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767175), StringTable.Lookup(767200))

                End With

            Case 385
                ' lastIndex 170 gives room above the highest slot this case writes, 166.
                title = StringTable.Lookup(596287) : lastIndex = 170 : ReDim values(lastIndex) : With layout

                    .Add(190, 270, True)
                    values(1) = .BuildRow(2, 2556, .NormalizeSelection(StringTable.Lookup(767223), ""), 150)
                    ' labelLeftB places labels at 400, 485 and 590. The 485 and 590 positions each
                    ' hold a pair at offsets -3 and 17. The 400 position holds one label at -3.
                    labelLeftB = 400
                    values(31) = .AddLabel(StringTable.Lookup(766772), labelLeftB, -3, 0, 1)
                    values(32) = .AddLabel(StringTable.Lookup(762143), labelLeftB + 85, -3, 0, 1)
                    values(33) = .AddLabel(StringTable.Lookup(767334), labelLeftB + 85, 17, 0, 1)
                    values(34) = .AddLabel(StringTable.Lookup(766795), labelLeftB + 190, -3, 0, 1)
                    values(35) = .AddLabel(StringTable.Lookup(766810), labelLeftB + 190, 17, 0, 1)
                    values(100) = .BuildHeading(StringTable.Lookup(229646))

                    values(7) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 1135, "", 110)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(102) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(103) = .BuildHeading(StringTable.Lookup(315051))
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(327082), 309, 1027)

                    values(67) = .BuildHeading(StringTable.Lookup(704389))
                    ' This Prop01 box uses label 767363 and id 3664. Case 386 repeats it exactly,
                    ' while case 384 uses other values.
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(767363), StringTable.Lookup(559426), 346, 3664)

                    values(104) = .BuildHeading(StringTable.Lookup(588021))
                    values(144) = .AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                    ' Each Ratio_GT0 box has its own sub-heading passing 570. All three boxes
                    ' share id 444 and differ in second id (3659, 3661, 3662).
                    values(101) = .BuildSubHeading(StringTable.Lookup(767424), 570)
                    values(10) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767020), StringTable.Lookup(586055), 444, 3659)
                    values(105) = .BuildSubHeading(StringTable.Lookup(767447), 570)
                    values(29) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767516), StringTable.Lookup(589520), 444, 3661)
                    values(106) = .BuildSubHeading(StringTable.Lookup(767561), 570)
                    values(30) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767606), StringTable.Lookup(589520), 444, 3662)

                    values(107) = .BuildHeading(StringTable.Lookup(767651))
                    ' Two Percent boxes share id 2563 and take second ids 3660 and 3663.
                    values(143) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(767096), StringTable.Lookup(1997), 2563, 3660)
                    values(142) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(767674), StringTable.Lookup(1997), 2563, 3663)

                    ' Add(75, 60) opens the checkbox section of this screen.
                    .Add(75, 60)

                    values(77) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                    .Deactivate()
                    values(46) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 235, 3)
                    .Activate()

                    ' The three Slot fields are set to 85, 86 and 87 on the same line, before the
                    ' scope overload of LoadEntryValues runs. Only values set before the call can
                    ' reach it.
                    scope.Slot102 = 85 : scope.Slot104 = 86 : scope.Slot107 = 87 : LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, scope, values, layout)
                    values(90) = .AddDefaultCheckBox()
                    values(78) = .BuildHeading(StringTable.Lookup(563854))
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                    values(160) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(767164), 3, 234, 1040)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(654352), 3, 234, 1040)
                    values(162) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(163) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 1, 234, 1040)
                    values(79) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddEditBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)

                    LabelLayout.AddStandardRow(2548, values, layout, 150)

                    .Add(170, 150)
                    values(18) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(75, 60)

                    values(149) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1041)
                    values(164) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(767164), 2, 234, 1041)
                    values(165) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(654352), 2, 234, 1041)
                    values(166) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 0, 234, 1041)
                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                    values(19) = .BuildHeading(StringTable.Lookup(564588))

                    .PushState()
                    .SetBounds(115, 140)
                    ' Five inputs are built between push and pop on this screen, one more than in
                    ' case 384. Slot 151 is built here rather than after SetRange.
                    values(150) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767713), StringTable.Lookup(564702))
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767766), StringTable.Lookup(705024))
                    .PopState()
                    ' SetRange(325, 90, 140), the same as case 386.
                    .SetRange(325, 90, 140)
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767135), StringTable.Lookup(767164))
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767791), StringTable.Lookup(767820))
                    values(154) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767831), StringTable.Lookup(767860))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767175), StringTable.Lookup(767200))
                    ' Slot 156 is the last drop-down of this screen. Case 386 ends its group with
                    ' the same call.
                    values(156) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767871), StringTable.Lookup(767896))

                End With

            Case 386
                title = StringTable.Lookup(596287) : lastIndex = 170 : ReDim values(lastIndex) : With layout

                    ' This Add passes four arguments, with -1 before True. It is the only
                    ' four-argument Add in this method.
                    .Add(231, 270, -1, True)
                    values(1) = .BuildRow(2, 2557, .NormalizeSelection(StringTable.Lookup(767919), ""), 150)
                    labelLeftC = 400
                    values(31) = .AddLabel(StringTable.Lookup(766772), labelLeftC, -3, 0, 1)
                    values(32) = .AddLabel(StringTable.Lookup(762143), labelLeftC + 85, -3, 0, 1)
                    values(33) = .AddLabel(StringTable.Lookup(767334), labelLeftC + 85, 17, 0, 1)
                    values(34) = .AddLabel(StringTable.Lookup(766795), labelLeftC + 190, -3, 0, 1)
                    values(35) = .AddLabel(StringTable.Lookup(766810), labelLeftC + 190, 17, 0, 1)

                    values(66) = .BuildHeading(StringTable.Lookup(229646))

                    values(7) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 1135, "", 110)
                    values(38) = .BuildHeading(StringTable.Lookup(559349))
                    values(39) = .BuildHeading(StringTable.Lookup(301646))
                    values(67) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(68) = .BuildHeading(StringTable.Lookup(315051))
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(327082), 309, 1027)

                    values(69) = .BuildHeading(StringTable.Lookup(704389))
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(767363), StringTable.Lookup(559426), 346, 3664)

                    values(65) = .BuildHeading(StringTable.Lookup(588021))
                    values(144) = .AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                    ' Sub-headings 48, 49 and 106 split the Ratio_GT0 boxes into one, two and one.
                    ' Slot 36 is a box of its own with id 3665.
                    values(48) = .BuildSubHeading(StringTable.Lookup(768020), 570)

                    values(36) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(768087), StringTable.Lookup(586055), 444, 3665)
                    values(49) = .BuildSubHeading(StringTable.Lookup(768158), 570)

                    ' From slot 10 on, the boxes use the long form with an empty text and three
                    ' zeros. Slot 10 here has second id 3666, where cases 384 and 385 use 3659.
                    values(10) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767020), StringTable.Lookup(586055), 444, 3666, "", 0, 0, 0)
                    values(29) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767516), StringTable.Lookup(589520), 444, 3661, "", 0, 0, 0)
                    values(106) = .BuildSubHeading(StringTable.Lookup(768229), 570)

                    values(30) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(767606), StringTable.Lookup(589520), 444, 3662, "", 0, 0, 0)
                    values(56) = .BuildHeading(StringTable.Lookup(767651))
                    ' The Percent boxes match case 385 apart from the long form's trailing zeros.
                    values(143) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(767096), StringTable.Lookup(1997), 2563, 3660, "", 0, 0, 0)
                    values(142) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(767674), StringTable.Lookup(1997), 2563, 3663, "", 0, 0, 0)

                    ' Add(90, 60) opens the checkbox section of this screen.
                    .Add(90, 60)


                    values(59) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                    .Deactivate()
                    values(46) = .AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 235, 3)
                    .Activate()


                    ' This screen calls LoadEntryValues without a scope, unlike case 385.
                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, values, layout)
                    values(90) = .AddDefaultCheckBox()
                    values(58) = .BuildHeading(StringTable.Lookup(563854))
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
                    values(160) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(698413), 3, 234, 1040)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(654352), 3, 234, 1040)
                    values(162) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                    values(163) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 1, 234, 1040)
                    values(57) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddEditBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)

                    ' Row id 2559 belongs to this screen alone.
                    LabelLayout.AddStandardRow(2559, values, layout, 150)

                    .Add(170, 150)
                    values(18) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(90, 60)
                    values(149) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1041)
                    values(164) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(698413), 2, 234, 1041)
                    values(165) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(654352), 2, 234, 1041)
                    values(166) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595666), 0, 234, 1041)
                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
                    values(19) = .BuildHeading(StringTable.Lookup(564588))
                    .PushState()
                    .SetBounds(115, 140)
                    values(150) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767713), StringTable.Lookup(564702))
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767766), StringTable.Lookup(705024))
                    ' Slot 167 is the extra drop-down this screen adds to the group of case 385.
                    ' It is also the highest slot written here, within lastIndex 170.
                    values(167) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(768296), StringTable.Lookup(768327))

                    .PopState()
                    .SetRange(325, 90, 140)
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767135), StringTable.Lookup(767164))
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767791), StringTable.Lookup(767820))
                    values(154) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767831), StringTable.Lookup(767860))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767175), StringTable.Lookup(767200))
                    values(156) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(767871), StringTable.Lookup(767896))

                End With

            Case 388

                ' lastIndex 342 matches the highest slot written, values(342), as in cases 382 and
                ' 389.
                title = StringTable.Lookup(596287) : lastIndex = 342 : ReDim values(lastIndex) : With layout : .Add(160, 270, True)
                    part1 = StringTable.Lookup(768340) : part4 = StringTable.Lookup(768371)
                    part5 = StringTable.Lookup(768414) : part6 = StringTable.Lookup(768457)
                    ' The caption joins part5, part6, part1 and part4 in that order, four pieces
                    ' with three separators. The variable numbers do not follow the display order.
                    caption = part5 & StringTable.Lookup(34324) & part6 & StringTable.Lookup(34324) & part1 & StringTable.Lookup(34324) & part4
                    ' The top row passes 1, id 2373 and width 230, all shared with case 389.
                    values(1) = .BuildRow(1, 2373, .NormalizeSelection(caption, ""), 230)
                    values(302) = .BuildHeading(StringTable.Lookup(686635))
                    ' This option list uses id 218 here and in case 389, where cases 384 to 386
                    ' use 1135.
                    values(7) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 218, "", 110)
                    values(303) = .BuildHeading(StringTable.Lookup(301646))
                    values(304) = .BuildHeading(StringTable.Lookup(559349))
                    values(292) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(293) = .BuildHeading(StringTable.Lookup(315051))
                    part1 = StringTable.Lookup(630386)
                    part2 = StringTable.Lookup(644130)
                    part3 = StringTable.Lookup(644165)
                    part4 = StringTable.Lookup(644202)
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                    values(313) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & caption, 325)
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                    values(317) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(117) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(118) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                    values(329) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                    values(330) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                    part1 = StringTable.Lookup(630554)
                    part2 = StringTable.Lookup(630593)
                    part3 = StringTable.Lookup(630622)
                    part4 = StringTable.Lookup(630651)
                    part5 = StringTable.Lookup(630680)
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                    values(323) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & caption, 325)
                    values(320) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(321) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(322) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                    values(328) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                    values(294) = .BuildHeading(StringTable.Lookup(559948))
                    ' The slot 31 option list uses id 609 here and 610 in case 389, each with its
                    ' own default text.
                    values(31) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2372, 609, StringTable.Lookup(768496), 110)
                    values(295) = .BuildSubHeading(StringTable.Lookup(88284))
                    ' The Unbounded boxes in slots 2 and 5 are each followed by a deactivated
                    ' ListBox input (slots 326 and 325). Each input's second text is the same
                    ' lookup as the box label. Slot 3 has no such input.
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(684545), StringTable.Lookup(20279), 1772, 2156)
                    .Deactivate()
                    values(326) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(682091), StringTable.Lookup(684545), 110)
                    .Activate()
                    values(3) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(684575), StringTable.Lookup(1976), 1773, 2157)
                    values(297) = .BuildSubHeading(StringTable.Lookup(768583))
                    values(5) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(631304), StringTable.Lookup(20279), 1793, 2155)
                    .Deactivate()
                    values(325) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(768622), StringTable.Lookup(631304), 110)
                    .Activate()
                    values(305) = .BuildSubHeading(StringTable.Lookup(549505))
                    ' The StdDev tool button goes to slot 123, followed by the SD box in slot 4
                    ' with id 3274.
                    values(123) = .AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.SD, StringTable.Lookup(631309), StringTable.Lookup(20279), 1773, 3274)
                    ' Add(185, 60) opens the checkbox section, as in case 389.
                    .Add(185, 60)
                    values(296) = .BuildHeading(StringTable.Lookup(563484))
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(768643))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                    .Deactivate()
                    values(144) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                    .Activate()
                    ' Highlight is passed here, as in cases 382 and 389.
                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, values, layout)
                    values(90) = .AddDefaultCheckBox()
                    values(300) = .BuildHeading(StringTable.Lookup(563854))
                    ' Seven option lists with id 3275 fill slots 342, 20, 308, 22, 309, 145 and
                    ' 331. Case 389 builds these slots with AddInput instead.
                    .SetBounds(135, 60)
                    values(342) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630930), 2, 234, 3275)
                    values(20) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 5, 234, 3275)
                    values(308) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
                    values(22) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(768668), 1, 234, 3275)
                    values(309) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(255415), 1, 234, 3275)
                    values(145) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564499), 2, 234, 3275)
                    values(331) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564555), 1, 234, 3275)
                    values(301) = .BuildHeading(StringTable.Lookup(564143))
                    values(13) = .AddEditBox(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)
                    ' Row id 1822 with LabelStyle.Setup; case 389 uses 1851.
                    LabelLayout.AddRowWithOptions(1822, values, layout, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                    .Add(170, 150, True)
                    values(290) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(135, 60)
                    ' Six lists with id 3276. The last one passes 0 as its small integer.
                    values(21) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
                    values(310) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
                    values(311) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(768668), 1, 234, 3276)
                    values(312) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(255415), 1, 234, 3276)
                    values(339) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564499), 1, 234, 3276)
                    values(340) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564555), 0, 234, 3276)
                    values(19) = .BuildHeading(StringTable.Lookup(564588))
                    .PushState()
                    ' SetBounds(70, 140) here is narrower than the 120 used inside the bracket in
                    ' case 382.
                    .SetBounds(70, 140)
                    values(336) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                    values(337) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                    values(338) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                    .PopState()
                    ' SetRange(300, 60, 140), the same as case 389.
                    .SetRange(300, 60, 140)
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                    ' The second texts of slots 153 and 160 are the labels of the SD box (slot 4)
                    ' and the Unbounded box (slot 5).
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684607), StringTable.Lookup(631309))
                    values(160) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(768705), StringTable.Lookup(631304))
                    .Deactivate()
                    ' Slot 151 takes as its second text the label of the slot 2 box. It is the
                    ' only deactivated control in this group.
                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684522), StringTable.Lookup(684545))
                    .Activate()
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684552), StringTable.Lookup(684575))
                End With

            Case 389

                title = StringTable.Lookup(596287) : lastIndex = 342 : ReDim values(lastIndex) : With layout : .Add(160, 270, True)
                    part1 = StringTable.Lookup(768728) : part5 = StringTable.Lookup(768759)
                    part6 = StringTable.Lookup(768802) : part7 = StringTable.Lookup(768845)
                    ' The caption joins part6, part7, part1 and part5. part7 is used only in this
                    ' case.
                    caption = part6 & StringTable.Lookup(34324) & part7 & StringTable.Lookup(34324) & part1 & StringTable.Lookup(34324) & part5
                    values(1) = .BuildRow(1, 2373, .NormalizeSelection(caption, ""), 230)
                    values(302) = .BuildHeading(StringTable.Lookup(686635))
                    values(7) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 218, "", 110)
                    values(291) = .BuildHeading(StringTable.Lookup(301646))
                    values(295) = .BuildHeading(StringTable.Lookup(559349))
                    values(292) = .BuildHeading(StringTable.Lookup(559360))
                    values(9) = .AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                    values(8) = .AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                    values(293) = .BuildHeading(StringTable.Lookup(315051))
                    part1 = StringTable.Lookup(630386)
                    part2 = StringTable.Lookup(644130)
                    part3 = StringTable.Lookup(644165)
                    part4 = StringTable.Lookup(644202)
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                    values(313) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & caption, 325)
                    values(6) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                    values(317) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(117) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(118) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                    values(329) = .AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                    values(330) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                    part1 = StringTable.Lookup(630554)
                    part2 = StringTable.Lookup(630593)
                    part3 = StringTable.Lookup(630622)
                    part4 = StringTable.Lookup(630651)
                    part5 = StringTable.Lookup(630680)
                    caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                    ' The second group's label is Lookup(630709), as in case 388.
                    values(323) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & caption, 325)
                    values(320) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                    values(321) = .AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                    values(322) = .AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                    values(328) = .AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                    values(294) = .BuildHeading(StringTable.Lookup(559948))
                    values(31) = .AddOptionList(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2372, 610, StringTable.Lookup(768884), 110)
                    values(298) = .BuildSubHeading(StringTable.Lookup(88284))
                    values(2) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(684545), StringTable.Lookup(20279), 1772, 2156)
                    .Deactivate()
                    ' This deactivated input passes 105, where case 388 passes 110.
                    values(326) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(682091), StringTable.Lookup(684545), 105)
                    .Activate()
                    values(3) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(684575), StringTable.Lookup(1976), 1773, 2157)
                    values(297) = .BuildSubHeading(StringTable.Lookup(768583))
                    values(5) = .AddRangeBox(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(631304), StringTable.Lookup(20279), 1793, 2155)
                    .Deactivate()
                    values(325) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(768622), StringTable.Lookup(631304), 110)
                    .Activate()
                    ' The sub-heading text here is Lookup(656753), not the 549505 of case 388. Two
                    ' SD boxes, in slots 4 and 112, follow the StdDev button with ids 3278 and
                    ' 3279.
                    values(305) = .BuildSubHeading(StringTable.Lookup(656753))
                    values(123) = .AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                    values(4) = .AddRangeBox(PASS_15.Enums._RangeType.SD, StringTable.Lookup(768971), StringTable.Lookup(20279), 1773, 3278)
                    values(112) = .AddRangeBox(PASS_15.Enums._RangeType.SD, StringTable.Lookup(768978), StringTable.Lookup(20279), 1773, 3279)
                    .Add(185, 60)
                    values(296) = .BuildHeading(StringTable.Lookup(563484))
                    ' The first checkbox's fourth text is Lookup(611309); case 388 uses 768643.
                    values(11) = .AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                    values(161) = .AddCheckBox(StringTable.Lookup(563607), 1, 2104, .Indent + 20)
                    values(47) = .AddCheckBox(StringTable.Lookup(563638), 1, 1450, .Indent + 20)
                    values(28) = .AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                    .Deactivate()
                    values(144) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                    .Activate()
                    LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, values, layout)
                    values(90) = .AddDefaultCheckBox()
                    values(300) = .BuildHeading(StringTable.Lookup(563854))
                    .SetBounds(135, 60)
                    ' These slots get AddInput calls with separate labels, where case 388 builds
                    ' option lists with id 3275.
                    values(342) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))
                    values(20) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))
                    values(308) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                    values(22) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(768668))
                    values(309) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(656983))
                    values(145) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))
                    values(331) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                    values(301) = .BuildHeading(StringTable.Lookup(564143))
                    ' The TextBox2 input here takes the AddInput form, while case 388 uses
                    ' AddEditBox for slot 13.
                    values(13) = .AddInput(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                    ' Row id 1851 with LabelStyle.Setup.
                    LabelLayout.AddRowWithOptions(1851, values, layout, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                    .Add(170, 150, True)
                    values(290) = .BuildHeading(StringTable.Lookup(564322))
                    .SetBounds(135, 60)
                    values(21) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(768985), StringTable.Lookup(559391))
                    values(310) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                    values(311) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(768668))
                    values(312) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(656983))
                    values(339) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                    values(340) = .AddInput(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                    values(19) = .BuildHeading(StringTable.Lookup(564588))
                    ' Six inputs are built between push and pop. Slot 155 is built before PopState
                    ' here, while case 388 builds it after SetRange.
                    .PushState()
                    .SetBounds(70, 140)
                    values(336) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                    values(157) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                    values(158) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                    values(337) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                    values(338) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                    values(155) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                    .PopState()
                    .SetRange(300, 60, 140)
                    values(159) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                    ' Drop-downs 153 and 154 take as second text the labels of the SD boxes in
                    ' slots 4 and 112 (768971 and 768978).
                    values(153) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(769006), StringTable.Lookup(768971))
                    values(154) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(769029), StringTable.Lookup(768978))
                    values(160) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(768705), StringTable.Lookup(631304))
                    .Deactivate()
                    ' Slot 151 is again the only deactivated control in this group. Its second
                    ' text matches the label of the slot 2 box.
                    values(151) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684522), StringTable.Lookup(684545))
                    .Activate()
                    values(152) = .AddInput(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(684552), StringTable.Lookup(684575))
                End With
        End Select

    End Sub

End Module
