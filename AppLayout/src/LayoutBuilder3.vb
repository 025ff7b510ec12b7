''' <summary>
''' Fills in a panel description for layout ids 22, 23 or 24 and hands back a caption, an upper
''' bound and an array of built items through ByRef parameters. Each case resizes the items array,
''' then calls builder methods on the shared PanelState in a fixed order and stores each result at a
''' fixed slot index. All display text comes from StringTable.Lookup. The three cases run the same
''' sequence of sections and differ only in some lookup ids, numeric arguments and range types, so
''' an edit to one case usually has to be repeated in the other two. Every call goes through the
''' same state object, so moving, dropping or reordering a call can change what later calls receive;
''' the Deactivate/Activate and PushState/PopState pairs each enclose particular items.
''' </summary>
Module LayoutBuilder3

    ''' <summary>
    ''' A layoutId other than 22, 23 or 24 matches no Case, and there is no Case Else, so the Sub
    ''' returns with caption, upperBound, items and state left as the caller passed them. All five
    ''' parameters are ByRef: the caller's caption and bound variables are overwritten, and the
    ''' array created by ReDim replaces the caller's array reference.
    ''' </summary>
    Public Sub BuildLayout(ByRef layoutId As Integer, ByRef caption As String, ByRef upperBound As Integer, ByRef items As String(), ByRef state As LabelLayout.PanelState)
        ' Scratch strings for the joined texts. part1 to part4 are reused by every join and part5
        ' only by the five-part join, so each join must assign every part it uses before it
        ' concatenates, or it picks up a value left by an earlier join.
        Dim text, part1, part2, part3, part4, part5 As String
        Select Case layoutId
            Case 22
                ' All three cases use the same caption lookup; only the item set differs.
                caption = StringTable.Lookup(596287)
                ' A bound of 342 makes ReDim create 343 slots, indices 0 to 342. The highest slot
                ' written below is 342, so the bound cannot be lowered without moving that item.
                upperBound = 342
                ' ReDim without Preserve discards whatever the caller's array held. Slots that are
                ' never assigned, such as index 0, stay Nothing unless a called helper fills them.
                ReDim items(upperBound)

                ' The first argument is 263 here and 247 in cases 23 and 24; the other two
                ' arguments are the same in all three cases.
                state.Add(263, 270, True)
                part1 = StringTable.Lookup(725099)
                part2 = StringTable.Lookup(291845)
                ' Lookup(34324) goes between each pair of parts. With two parts the result is
                ' part1, separator, part2, so there is one separator.
                text = part1 & StringTable.Lookup(34324) & part2
                ' The joined text passes through NormalizeSelection before BuildRow receives it.
                ' BuildRow's second argument is 1997 here, 1998 in case 23 and 1999 in case 24;
                ' nothing else in this call changes between cases.
                items(1) = state.BuildRow(1, 1997, state.NormalizeSelection(text, ""), 270)
                ' Each BuildHeading call comes directly before the items of its section, so a
                ' heading and its items have to be moved together to stay in sequence.
                items(309) = state.BuildHeading(StringTable.Lookup(726946))
                items(308) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(728120), StringTable.Lookup(727022), 240)
                items(302) = state.BuildHeading(StringTable.Lookup(722523))
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(726369), 120)
                items(292) = state.BuildHeading(StringTable.Lookup(717370))
                ' The last argument is 2976 here, 2984 in case 23 and 2988 in case 24; the range
                ' type, lookups and 518 are shared.
                items(8) = state.AddRange(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2976)
                items(293) = state.BuildHeading(StringTable.Lookup(315051))
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                ' Four parts give three separators: part1, sep, part2, sep, part3, sep, part4. The
                ' next call puts Lookup(559614) in front of this joined text.
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                items(313) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & text, 325)
                ' Six ranges follow the slot 313 button: slots 6, 317, 117, 118, 329 and 330. Slot
                ' 329 is the only N_GE3 range, and it has no counterpart in the second group
                ' below.
                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(317) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(329) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(330) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                ' Five parts give four separators, one between each neighbouring pair, in the same
                ' way as the four-part join above.
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                ' This button has the same type, the same Lookup(559614) prefix and the same final
                ' 325 as the slot 313 button; only its label lookup and joined text differ.
                items(323) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & text, 325)
                ' The ranges in slots 320 and 321 repeat the arguments of slots 317 and 117
                ' exactly. Slot 322 differs from slot 118 only in its last argument (3285 against
                ' 3283), and slot 328 differs from slot 330 only in 3287 against 3289.
                items(320) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(321) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(322) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(328) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                items(294) = state.BuildHeading(StringTable.Lookup(676221))
                ' Here slot 9 is a Prop01 range with 1563 and 2977; cases 23 and 24 use Ratio_Diff
                ' with 1581 and 2985.
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(725703), StringTable.Lookup(37075), 1563, 2977)

                ' Slot 307 is the only item built between Deactivate and the following Activate. A
                ' new item added here is built under the same condition, so place it outside the
                ' pair unless that is intended.
                state.Deactivate()

                ' In case 22 this range is Prop01 with 1563 and 2978, in line with slot 9 above;
                ' the other cases switch both slots to Ratio_Diff.
                items(307) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(728143), StringTable.Lookup(37068), 1563, 2978)

                state.Activate()

                items(305) = state.BuildHeading(StringTable.Lookup(728224))
                items(310) = state.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' The numeric pair is 2333 and 3180 here, 2339 and 3181 in case 23, and 2340 and
                ' 3182 in case 24. The label lookups and the 0 and 110 arguments are shared.
                items(31) = state.AddChoiceButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2333, 3180, StringTable.Lookup(728293), 110)
                ' The range type for slot 4 differs in each case: PDiff_Full_LEP5 here, Ratio_Diff
                ' in case 23 and Ratio_GT0 in case 24, each with its own lookups and ids.
                items(4) = state.AddRange(PASS_15.Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(728304), StringTable.Lookup(1976), 1577, 2982)
                items(5) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692222), StringTable.Lookup(37082), 1563, 2979)
                items(112) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692271), StringTable.Lookup(37082), 1576, 2980)

                ' state.Add(185, 60) is identical in all three cases and always comes just before
                ' the checkbox section's heading.
                state.Add(185, 60)

                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                ' AddCheckBox is called in two forms. Slots 11 and 28 pass a looked-up string
                ' last, while slots 161 and 47 pass an integer.
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                ' state.Indent is read when this call is made, after every earlier call on state
                ' has run, so adding a call before this one can change the value passed.
                items(161) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))

                ' Slot 144 is the only item between this second Deactivate/Activate pair. Its
                ' AddButton2 call passes an empty text argument and 0 where other buttons pass
                ' lookups.
                state.Deactivate()

                items(144) = state.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)

                state.Activate()

                ' LoadEntryValues receives the array and state as they stand at this point. The
                ' items from slot 90 onward are not yet assigned when it runs, so moving this call
                ' later changes what it sees.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, state)
                ' AddDefaultCheckBox takes no arguments, so what it builds depends only on the
                ' state left by the calls before it.
                items(90) = state.AddDefaultCheckBox()
                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                ' SetBounds(230, 60) is used here and in case 24; case 23 uses 200 as the first
                ' argument.
                state.SetBounds(230, 60)

                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(728391))
                ' Slots 145, 46 and 342 share label lookup 595632 and differ only in the second
                ' lookup.
                items(145) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724636))
                items(46) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(726709))
                items(342) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724781))
                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))
                ' This is the only TextBox2 button, and it takes three trailing numbers, 510, 0
                ' and 80, which the ListBox buttons above do not pass.
                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The id is 1578 here, 1582 in case 23 and 1587 in case 24. The helper receives
                ' the shared items array and state together with 160 and the Setup label style.
                Call LabelLayout.AddRowWithOptions(1578, items, state, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                ' The first argument is 125 here, 150 in case 23 and 140 in case 24.
                state.Add(125, 60)

                items(18) = state.BuildHeading(StringTable.Lookup(564322))
                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(717507))
                items(310) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(615465))
                items(311) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(724816))
                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                items(19) = state.BuildHeading(StringTable.Lookup(564588))

                ' PushState and PopState enclose SetBounds(70, 120) and five combo buttons. These
                ' five are the only items built after that SetBounds call and before PopState.
                state.PushState()

                state.SetBounds(70, 120)

                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                ' The second lookups 559696, 559703 and 559710 reuse the label ids of the ranges
                ' in slots 317, 117 and 118 in the same order.
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724837), StringTable.Lookup(559696))
                items(158) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724862), StringTable.Lookup(559703))
                items(337) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(338) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                ' Whatever PopState restores is in effect when SetRange runs next, so the SetRange
                ' call must stay after PopState.
                state.PopState()

                ' The last SetRange argument matches the second SetBounds argument inside the
                ' Push/Pop pair in each case: 120 here and in case 23, 140 in case 24. The first
                ' argument is 240 here and 300 in the other two cases.
                state.SetRange(240, 170, 120)

                ' The slots are written in the order 152, 154, 153, 155, 159. The slot index
                ' identifies the item, while the call order is what state sees, so reordering
                ' these calls may change what state gives them without moving any slot.
                items(152) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692543), StringTable.Lookup(728466))
                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692603), StringTable.Lookup(728503))
                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(728540), StringTable.Lookup(728575))
                items(155) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                items(159) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(728628), StringTable.Lookup(726028))
                Exit Select

            Case 23
                caption = StringTable.Lookup(596287)
                upperBound = 342
                ReDim items(upperBound)

                ' Case 23 runs the case 22 sequence step by step. Its own values are 247 here,
                ' 1998 in BuildRow, Ratio_Diff ranges for slots 9, 307 and 4, and different layout
                ' numbers further down.
                state.Add(247, 270, True)
                part1 = StringTable.Lookup(725099)
                part2 = StringTable.Lookup(291845)
                text = part1 & StringTable.Lookup(34324) & part2
                items(1) = state.BuildRow(1, 1998, state.NormalizeSelection(text, ""), 270)
                items(309) = state.BuildHeading(StringTable.Lookup(726946))
                items(308) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(728669), StringTable.Lookup(727022), 240)
                items(302) = state.BuildHeading(StringTable.Lookup(722523))
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(726369), 120)
                items(292) = state.BuildHeading(StringTable.Lookup(717370))
                items(8) = state.AddRange(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2984)
                items(293) = state.BuildHeading(StringTable.Lookup(315051))
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                items(313) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & text, 325)
                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(317) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(329) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(330) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                items(323) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & text, 325)
                items(320) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(321) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(322) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(328) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                items(294) = state.BuildHeading(StringTable.Lookup(676221))
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Diff, StringTable.Lookup(725703), StringTable.Lookup(37075), 1581, 2985)

                state.Deactivate()

                ' Unlike case 22, slot 307 uses Ratio_Diff with label 726420 and 1581, 2986; it is
                ' still the only item between Deactivate and Activate.
                items(307) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Diff, StringTable.Lookup(726420), StringTable.Lookup(37068), 1581, 2986)

                state.Activate()

                items(305) = state.BuildHeading(StringTable.Lookup(728692))
                items(310) = state.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                items(31) = state.AddChoiceButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2339, 3181, StringTable.Lookup(728293), 110)
                ' Slot 4 is Ratio_Diff with lookup 20279 and ids 1580 and 2983.
                items(4) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Diff, StringTable.Lookup(728747), StringTable.Lookup(20279), 1580, 2983)
                items(5) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692222), StringTable.Lookup(37082), 1563, 2979)
                items(112) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692271), StringTable.Lookup(37082), 1576, 2980)

                state.Add(185, 60)

                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                items(161) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))

                state.Deactivate()

                items(144) = state.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)

                state.Activate()

                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, state)
                items(90) = state.AddDefaultCheckBox()
                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                ' Case 23 uses 200 as the first SetBounds argument, where the other two cases use
                ' 230.
                state.SetBounds(200, 60)

                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(728820))
                items(145) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724636))
                items(46) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(726709))
                items(342) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724781))
                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))
                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                Call LabelLayout.AddRowWithOptions(1582, items, state, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                ' state.Add(150, 60) here, compared with 125 in case 22 and 140 in case 24.
                state.Add(150, 60)

                items(18) = state.BuildHeading(StringTable.Lookup(564322))
                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(717507))
                items(310) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(728885))
                items(311) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(724816))
                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                items(19) = state.BuildHeading(StringTable.Lookup(564588))

                state.PushState()

                state.SetBounds(70, 120)

                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724837), StringTable.Lookup(559696))
                items(158) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724862), StringTable.Lookup(559703))
                items(337) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(338) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                state.PopState()

                ' The first argument is 300, against 240 in case 22; the 170 and 120 match case
                ' 22.
                state.SetRange(300, 170, 120)

                items(152) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692543), StringTable.Lookup(728466))
                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692603), StringTable.Lookup(728503))
                ' Slot 153 uses its own label and value lookups (728932, 728963), and slot 159 its
                ' own label 726886, while slots 152, 154 and 155 reuse the case 22 lookups.
                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(728932), StringTable.Lookup(728963))
                items(155) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                items(159) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(726886), StringTable.Lookup(726028))
                Exit Select

            Case 24
                caption = StringTable.Lookup(596287)
                upperBound = 342
                ReDim items(upperBound)

                ' Case 24 follows the same sequence, with 247 here as in case 23, 1999 in
                ' BuildRow, and 2988 for slot 8.
                state.Add(247, 270, True)
                part1 = StringTable.Lookup(725099)
                part2 = StringTable.Lookup(291845)
                text = part1 & StringTable.Lookup(34324) & part2
                items(1) = state.BuildRow(1, 1999, state.NormalizeSelection(text, ""), 270)
                items(309) = state.BuildHeading(StringTable.Lookup(726946))
                items(308) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(729014), StringTable.Lookup(727022), 240)
                items(302) = state.BuildHeading(StringTable.Lookup(722523))
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(726369), 120)
                items(292) = state.BuildHeading(StringTable.Lookup(717370))
                items(8) = state.AddRange(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2988)
                items(293) = state.BuildHeading(StringTable.Lookup(315051))
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                items(313) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & text, 325)
                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(317) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(329) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(330) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                text = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                items(323) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & text, 325)
                items(320) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(321) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(322) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(328) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                items(294) = state.BuildHeading(StringTable.Lookup(676221))
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Diff, StringTable.Lookup(725703), StringTable.Lookup(37075), 1581, 2985)

                state.Deactivate()

                ' Slot 307 is Ratio_Diff with label 729037 and id 2989, and it keeps 1581 from
                ' slot 9.
                items(307) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Diff, StringTable.Lookup(729037), StringTable.Lookup(37068), 1581, 2989)

                state.Activate()

                items(305) = state.BuildHeading(StringTable.Lookup(729114))
                items(310) = state.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                items(31) = state.AddChoiceButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2340, 3182, StringTable.Lookup(728293), 110)
                ' Slot 4 is Ratio_GT0 here, with ids 1580 and 2990. Slot 153 later reuses lookup
                ' 729179 from this call's label as its second lookup.
                items(4) = state.AddRange(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(729179), StringTable.Lookup(20279), 1580, 2990)
                items(5) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692222), StringTable.Lookup(37082), 1563, 2979)
                items(112) = state.AddRange(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(692271), StringTable.Lookup(37082), 1576, 2980)

                state.Add(185, 60)

                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
                items(161) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))

                state.Deactivate()

                items(144) = state.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)

                state.Activate()

                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, state)
                items(90) = state.AddDefaultCheckBox()
                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                state.SetBounds(230, 60)

                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(729218))
                items(145) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724636))
                items(46) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(726709))
                items(342) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(724781))
                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))
                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                Call LabelLayout.AddRowWithOptions(1587, items, state, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                ' state.Add(140, 60) sits between the 125 of case 22 and the 150 of case 23.
                state.Add(140, 60)

                items(18) = state.BuildHeading(StringTable.Lookup(564322))
                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(717507))
                items(310) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(729293))
                items(311) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(724816))
                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                items(19) = state.BuildHeading(StringTable.Lookup(564588))

                state.PushState()

                ' Only case 24 passes 140 as the second SetBounds argument, and the SetRange below
                ' repeats 140 as its last argument.
                state.SetBounds(70, 140)

                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724837), StringTable.Lookup(559696))
                items(158) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(724862), StringTable.Lookup(559703))
                items(337) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(338) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                state.PopState()

                ' SetRange(300, 170, 140) shares its first two values with case 23 and takes 140
                ' from the SetBounds call inside the Push/Pop pair above.
                state.SetRange(300, 170, 140)

                items(152) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692543), StringTable.Lookup(728466))
                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(692603), StringTable.Lookup(728503))
                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(729334), StringTable.Lookup(729179))
                items(155) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                items(159) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(729359), StringTable.Lookup(726028))
                Exit Select

        End Select
    End Sub

End Module
