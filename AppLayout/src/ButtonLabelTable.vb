' Fills in a panel description for panel ids 43, 44 and 45. Each case sets the caption, picks an
' upper bound for the items array and reallocates it. It then drives one shared state object
' through a long, fixed sequence of layout calls and stores each returned string at a fixed slot
' of items. The three cases share one outline and differ in a few sizes and labels, and in the
' middle block of controls. Because every call works on the same state, the order of calls is part
' of the result. PushState/PopState and Deactivate/Activate always appear as matched pairs, and
' the helpers PopulateButtons, PopulateButtonLabels and AddRowWithOptions receive the same items
' and state. Any other panel id leaves every output untouched.
Partial Module ButtonLabelTable

    ''' <summary>
    ''' Every parameter is ByRef, so the caller gets back the caption, itemCount and the reallocated
    ''' items array; panelId is only read. For an id other than 43, 44 or 45 no branch runs. In that
    ''' case caption, itemCount and items keep whatever the caller passed in, and state receives no
    ''' calls at all.
    ''' </summary>
    Public Sub FillPanelItems(ByRef panelId As Integer, ByRef caption As String, ByRef itemCount As Integer, ByRef items() As String, ByRef state As LabelLayout.PanelState)
        ' These are scratch strings reused within a case. The part variables hold looked-up pieces
        ' that are joined with the separator from StringTable.Lookup(34324). combined is
        ' overwritten several times per case, so its value only means something right after it is
        ' assigned.
        Dim combined, part1, part2, part3, part4, part5 As String
        ' This offset is used only by the second chart row. It is set to 250 in every case, which
        ' gives the arguments 270, 272 and 379 (250 + 20, 250 + 22, 250 + 129) for that row's
        ' three calls.
        Dim chartLeft As Integer
        Select Case panelId

            ' Panel 43 is the only case whose middle block lays out titled columns of Unbounded
            ' ranges and then registers them through state.AddRow. It is also the only case that
            ' opens with 173 and passes 175 to the three top buttons.
            Case 43
                caption = StringTable.Lookup(558659)
                ' itemCount is an upper bound, not a length. ReDim items(659) gives 660 slots,
                ' indices 0 through 659, and 659 is the highest slot this case writes.
                itemCount = 659
                ' ReDim without Preserve discards whatever the caller's array held. Slots that no
                ' line here assigns, index 0 among them, stay Nothing unless the helper calls
                ' below fill them, so readers of items must expect gaps.
                ReDim items(itemCount)

                ' The first argument is the only part of this call that varies: 173 for panel 43,
                ' 245 for panel 44 and 280 for panel 45. The 270 and True are the same in all
                ' three cases.
                state.Add(173, 270, True)

                ' Three pieces are joined with the separator between each pair. For pieces A, B, C
                ' and separator S the result is A S B S C. That joined string goes through
                ' NormalizeSelection with an empty second argument before BuildRow receives it.
                part1 = StringTable.Lookup(558829)
                part2 = StringTable.Lookup(558952)
                part3 = StringTable.Lookup(559073)
                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3
                combined = state.NormalizeSelection(combined, "")
                ' The BuildRow string goes to slot 1. Everything from the caption up to here is
                ' identical in all three cases apart from the first Add.
                items(1) = state.BuildRow(1, 1149, combined, 250)

                ' Slot indices do not follow call order (303, then 10, 7, 163). The index decides
                ' where each string is stored, while the position of the call decides which state
                ' it sees, so moving a line changes the state seen by the calls after it.
                items(303) = state.BuildHeading(StringTable.Lookup(559110))

                ' All three top buttons take 175 as their trailing argument. Case 44 passes 140 to
                ' the same calls, and case 45 repeats 175.
                items(10) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559151), StringTable.Lookup(559172), 175)
                ' Slot 7 is a List_42 button here and in case 45. In case 44 it is a ListBox with
                ' different labels.
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(559193), StringTable.Lookup(559214), 175)
                items(163) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 175)

                items(38) = state.BuildHeading(StringTable.Lookup(559349))

                items(292) = state.BuildHeading(StringTable.Lookup(559360))
                ' These two ranges have the same arguments in every case. Their labels 559391 and
                ' 559413 come back later as the second label of buttons 20, 608, 21, 610, 154 and
                ' 157.
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 239)
                items(8) = state.AddRange(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 241)

                items(293) = state.BuildHeading(StringTable.Lookup(315051))

                part1 = StringTable.Lookup(559435)
                part2 = StringTable.Lookup(559484)
                part3 = StringTable.Lookup(559519)
                part4 = StringTable.Lookup(559556)

                ' Four pieces give three separators: A S B S C S D.
                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4

                ' Unlike the join feeding BuildRow, this one is not passed through
                ' NormalizeSelection. Lookup 559614 is prefixed to it directly, and the same
                ' prefix and the same 325 are used for button 623 below.
                items(613) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + combined, 325)

                ' These ranges belong to the first list button. Slots 617, 117, 118 and 630 are
                ' mirrored for the second list button at 620, 621, 622 and 628 with the same
                ' labels. Slots 6 and 629 have no mirror, and the trailing numbers of the ratio
                ' and percent rows differ: 3283 against 3285, and 3289 against 3287.
                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(617) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(629) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                items(630) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                ' part2 is neither reassigned nor used in this join. The second list button's text
                ' is therefore four pieces: part1, part3, part4 and part5, with a separator
                ' between each.
                part1 = StringTable.Lookup(559799)
                part3 = StringTable.Lookup(559838)

                part4 = StringTable.Lookup(559867)
                part5 = StringTable.Lookup(559896)


                combined = part1 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                ' This is the twin of button 613. It has the same prefix and 325, but a different
                ' first label and a different joined list.
                items(623) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559925), StringTable.Lookup(559614) + combined, 325)

                items(620) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(621) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(622) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(628) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)


                ' From this heading on, the middle block is specific to panel 43. It is a pair of
                ' titles, two pairs of combos, then two titled columns of Unbounded ranges that
                ' AddRow ties together.
                items(294) = state.BuildHeading(StringTable.Lookup(559948))
                ' Title 323 is placed at 120. Title 324 at 380 is made while the state is
                ' deactivated.
                items(323) = state.AddLabelTitle(StringTable.Lookup(559971), 120)

                ' Every Deactivate in this method is followed by Activate after a single control,
                ' counting the NormalizeSelection that sometimes feeds it. When editing, keep each
                ' control that belongs inside a pair between its Deactivate and Activate, and add
                ' new controls outside the pair.
                state.Deactivate()

                items(324) = state.AddLabelTitle(StringTable.Lookup(560004), 380)

                state.Activate()

                ' SetBounds(88, 245) precedes two button pairs. Each pair is an active ComboBox2
                ' with default trailing arguments, then a deactivated AddButton2 with 0 and 348.
                ' Buttons 2 and 179 share the first label 560037 and differ only in their second
                ' label.
                state.SetBounds(88, 245)
                items(2) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(560037), StringTable.Lookup(560080))
                state.Deactivate()
                items(4) = state.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(560179), StringTable.Lookup(560222), 0, 348)
                state.Activate()

                items(179) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(560037), StringTable.Lookup(560295))
                state.Deactivate()
                items(180) = state.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(560386), StringTable.Lookup(560429), 0, 348)
                state.Activate()

                ' This subheading precedes the first column of ranges, which is built under its
                ' own PushState/PopState.
                items(305) = state.BuildSubHeading(StringTable.Lookup(560498))

                ' This PushState is matched by the PopState after range 3. SetBounds(105, 200) is
                ' issued inside that bracket, and SetRange(3, 356, 60) right after it, before the
                ' second column of titles.
                state.PushState()
                state.SetBounds(105, 200)

                ' AddLabelTitle without a position argument is used only here; title 321 in the
                ' same group is given 138.
                items(306) = state.AddLabelTitle(StringTable.Lookup(560545))


                state.Deactivate()
                items(321) = state.AddLabelTitle(StringTable.Lookup(560566), 138)
                state.Activate()


                ' Ranges 161 and 3 are the first two slot numbers handed to AddRow below, so they
                ' form the head of the row list.
                items(161) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560585), StringTable.Lookup(1976), 308, 2009)


                items(3) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560686), StringTable.Lookup(20279), 308, 2010)

                state.PopState()
                ' The title after this call reuses the label 560545 of title 306, now at 353. The
                ' deactivated title 322 reuses the label of 321, now at 425.
                state.SetRange(3, 356, 60)
                items(311) = state.AddLabelTitle(StringTable.Lookup(560545), 353)


                state.Deactivate()
                items(322) = state.AddLabelTitle(StringTable.Lookup(560566), 425)
                state.Activate()

                ' Three button/range pairs follow. Each has an active ListBox button (slots 168,
                ' 169, 170) and a deactivated Unbounded range (slots 162, 164, 165). The ranges
                ' all take the extra arguments "", 200, 3, 425, and their fourth argument
                ' alternates 307, 308, 307.
                items(168) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(560787), StringTable.Lookup(560810))


                state.Deactivate()

                items(162) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)

                state.Activate()


                items(169) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(560914), StringTable.Lookup(560935))

                state.Deactivate()

                items(164) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)

                state.Activate()


                items(170) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561039), StringTable.Lookup(561060))

                state.Deactivate()

                items(165) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)

                state.Activate()

                ' AddRow takes slot numbers, not strings: 161 and 3 from the first column, then
                ' the pairs 168/162, 169/164 and 170/165 in the order they were built. Renumbering
                ' any of those slots above means changing this call as well.
                state.AddRow(161, 3, 168, 162, 169, 164, 170, 165)

                ' From this Add(235, 130, 0, True) through the PopulateButtonLabels call, the
                ' block is identical in all three cases.
                state.Add(235, 130, 0, True)
                items(343) = state.BuildHeading(StringTable.Lookup(561164))

                ' NormalizeSelection is applied to the single lookup first, and the result is then
                ' appended to the button's own prefix 561394.
                combined = state.NormalizeSelection(StringTable.Lookup(561205), "")
                items(326) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561373), StringTable.Lookup(561394) + combined)

                ' This PushState is matched by the PopState before subheading 346. Between them
                ' are two groups. The first is ComboBox2 325 (60), ListBox 332 (170) and a
                ' deactivated ComboBox2 333. The second is ListBox 336 (150), ComboBox2 328 (60),
                ' ListBox 339 (170) and a deactivated ComboBox2 340.
                state.PushState()
                items(345) = state.BuildSubHeading(StringTable.Lookup(561473))
                items(325) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561514), StringTable.Lookup(561533), 60)


                items(332) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561596), StringTable.Lookup(561617), 170)

                state.Deactivate()

                ' Both deactivated combos, 333 and 340, use the same second label 561745 and the
                ' same 75, 455, 25; only their first labels differ.
                items(333) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561724), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()


                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561750), StringTable.Lookup(561771), 150)

                items(328) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561852), StringTable.Lookup(561873), 60)

                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561940), StringTable.Lookup(561961), 170)

                state.Deactivate()

                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(562066), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()

                state.PopState()
                items(346) = state.BuildSubHeading(StringTable.Lookup(562087))

                ' Slot 349 and its twin 432 are built the same way from different sources. Each is
                ' prefix 562149 plus a normalized label, from BuildPrimaryLabel here and
                ' BuildSecondaryLabel for 432. Both pass 60, 0, 115.
                items(349) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                ' The label is normalized after Deactivate and fed straight into the checkbox.
                ' This checkbox passes 240, and its twin 433 passes 230; both take 1 and 256.
                combined = state.NormalizeSelection(StringTable.Lookup(562182), "")
                items(330) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 240)

                state.Activate()

                combined = state.NormalizeSelection(StringTable.Lookup(562391), "")

                ' Button 331 is the last control before PopulateButtons and takes 170 both as its
                ' fourth and its sixth argument.
                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562575), StringTable.Lookup(562596) + combined, 170, 0, 170)

                ' PopulateButtons receives the same items array and state, so it runs against the
                ' state left by every call above and can write into items. Keep it after the
                ' controls it follows, or it will see a different state.
                PopulateButtons(1, items, state)

                ' CurrentIndex is lowered by one right after Add, so the heading and controls that
                ' follow run with the index one below what Add left. For example, if Add left it
                ' at 8, the following calls see 7.
                state.Add(140, 235)
                state.CurrentIndex -= 1
                ' This heading uses the same lookup 561164 as heading 343 above. It starts the
                ' second button group, which mirrors the first with 432, 433 and 435.
                items(431) = state.BuildHeading(StringTable.Lookup(561164))
                items(432) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                combined = state.NormalizeSelection(StringTable.Lookup(562651), "")
                items(433) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 230)

                state.Activate()


                combined = state.NormalizeSelection(StringTable.Lookup(562831), "")
                items(435) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563003), StringTable.Lookup(563024) + combined)

                ' PopulateButtonLabels is called like PopulateButtons, with 1, items and state,
                ' once the second group is complete. It too sees the state left by the calls
                ' before it.
                PopulateButtonLabels(1, items, state)

                ' Three headings follow, each with one ComboBox2 using default trailing arguments.
                ' This block is the same in every case.
                state.Add(250, 100)
                items(295) = state.BuildHeading(StringTable.Lookup(563067))

                items(45) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))
                items(304) = state.BuildHeading(StringTable.Lookup(563228))

                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                items(521) = state.BuildHeading(StringTable.Lookup(563343))
                items(335) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563410), StringTable.Lookup(563439))

                ' The first argument is 145 here, 168 in case 44 and 155 in case 45. The 60 is
                ' shared.
                state.Add(145, 60)
                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                ' The fourth argument of AddCheckBox is a looked-up string here. The next three
                ' pass a number instead, state.Indent + 20, so with an indent of 15 they get 35.
                items(11) = state.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(563582))

                items(181) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(524) = state.AddCheckBox(StringTable.Lookup(563671), 1, 1032, state.Indent + 20)

                ' Checkbox 112 passes only three arguments. Checkbox 307 again takes a looked-up
                ' string as its fourth argument, and 178 takes the indent plus 20.
                items(112) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483)
                items(307) = state.AddCheckBox(StringTable.Lookup(563759), 1, 1450, StringTable.Lookup(563794))
                items(178) = state.AddCheckBox(StringTable.Lookup(563805), 1, 1032, state.Indent + 20)

                items(90) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                ' Buttons 20 and 608 share the first label 563923 and take the Power and Alpha
                ' range labels, 559391 and 559413, as their second label.
                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559391))

                items(608) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(563965))
                ' Slot 643 with labels 563990 and 564011 is specific to this case. Case 44 fills
                ' slot 527 instead, and case 45 keeps 643 but with second label 255415.
                items(643) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(564011))
                items(523) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(564046))
                items(659) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564089), StringTable.Lookup(564110))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))


                ' The TextBox2 at slot 13 with 510, 0, 80 is the same in all three cases.
                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' slots is declared inside the Case block, so each Case has its own variable of
                ' that name. Only Slot50, Slot51, Slot53, Slot54 and Slot55 are set (to 56, 57,
                ' 65, 66, 67); Slot52 is not assigned here.
                Dim slots As LabelLayout.ControlIds
                slots.Slot50 = 56
                slots.Slot51 = 57
                slots.Slot53 = 65
                slots.Slot54 = 66
                slots.Slot55 = 67
                ' AddRowWithOptions gets items and state together with slots, so it works on the
                ' same array and state as the calls around it. Its first argument is 1859 in cases
                ' 43 and 44 and 1875 in case 45.
                LabelLayout.AddRowWithOptions(1859, slots, items, state, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                state.Add(170, 150)

                items(298) = state.BuildHeading(StringTable.Lookup(564198))
                items(522) = state.AddCheckBox(StringTable.Lookup(564227), 1, 1033)

                ' PushState/PopState bracket the first chart row: a title at 58,
                ' GsScatterPlotButton with no argument, and a deactivated checkbox at 166. The
                ' second row after PopState repeats the same three calls with chartLeft-based
                ' arguments.
                state.PushState()

                items(49) = state.AddLabelTitle(StringTable.Lookup(564266), 58)
                items(50) = state.GsScatterPlotButton()

                state.Deactivate()
                ' Both chart rows use checkbox label 321303 with 0 and 1045, whereas the other
                ' checkboxes in this method pass 1 as their second argument.
                items(51) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                state.Activate()


                state.PopState()

                chartLeft = 250
                ' With chartLeft = 250 the second row passes 270 to the title, 272 to
                ' GsScatterPlotButton and 379 to the deactivated checkbox.
                items(53) = state.AddLabelTitle(StringTable.Lookup(564295), chartLeft + 20)
                items(54) = state.GsScatterPlotButton(chartLeft + 22)

                state.Deactivate()
                items(55) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, chartLeft + 129)
                state.Activate()


                ' Add(130, 60) opens the last group in every case.
                state.Add(130, 60)
                items(18) = state.BuildHeading(StringTable.Lookup(564322))

                ' Buttons 21 and 610 reuse the Power and Alpha labels. Buttons 611, 612 and 639
                ' share the first label 564447 and differ in their second.
                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))

                items(610) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                items(611) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564468))
                items(612) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(255415))
                items(639) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(640) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))

                items(19) = state.BuildHeading(StringTable.Lookup(564588))
                ' This PushState is matched by the PopState after combo 658. SetBounds(80, 140) is
                ' issued inside the bracket for four combos, and SetRange follows the pop for the
                ' rest.
                state.PushState()

                state.SetBounds(80, 140)
                items(150) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                items(636) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(657) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                items(658) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                state.PopState()
                ' In Visual Basic, 140 * 2.25 and 140 / 2 are Double expressions evaluating to 315
                ' and 70, so the call is SetRange(315, 70, 140). Both values are whole numbers, so
                ' no rounding occurs if the parameters are integers.
                state.SetRange(140 * 2.25, 140 / 2, 140)
                items(637) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(638) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                ' Combos 154 and 157 reuse the Alpha and Power labels, in that order, as their
                ' second label.
                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))


            ' Panel 44 follows panel 43's outline. It differs in the first Add (245), the top
            ' buttons (140), slot 7 (ListBox), a middle block with a StdDev tool button and an SD
            ' range instead of the titled columns and AddRow, 168 in the checkbox block, and slot
            ' 527 plus a few different labels in the later buttons.
            Case 44
                caption = StringTable.Lookup(558659)
                ' This case has the same upper bound as case 43, and 659 is again the highest slot
                ' written.
                itemCount = 659
                ReDim items(itemCount)

                ' Only the first argument differs from case 43: 245 here against 173.
                state.Add(245, 270, True)

                part1 = StringTable.Lookup(558829)
                part2 = StringTable.Lookup(558952)
                part3 = StringTable.Lookup(559073)
                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3
                combined = state.NormalizeSelection(combined, "")
                items(1) = state.BuildRow(1, 1149, combined, 250)

                items(303) = state.BuildHeading(StringTable.Lookup(559110))

                ' Here the three top buttons take 140 instead of the 175 used in cases 43 and 45.
                items(10) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559151), StringTable.Lookup(559172), 140)
                ' Slot 7 is a ListBox with labels 564919 and 564938, instead of the List_42 used
                ' in the other two cases.
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564919), StringTable.Lookup(564938), 140)
                items(163) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 140)

                items(38) = state.BuildHeading(StringTable.Lookup(559349))

                items(292) = state.BuildHeading(StringTable.Lookup(559360))
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 239)
                items(8) = state.AddRange(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 241)

                items(293) = state.BuildHeading(StringTable.Lookup(315051))

                part1 = StringTable.Lookup(559435)
                part2 = StringTable.Lookup(559484)
                part3 = StringTable.Lookup(559519)
                part4 = StringTable.Lookup(559556)

                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4

                items(613) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + combined, 325)

                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(617) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(629) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                items(630) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                ' As in case 43, part2 is left out of this join, so the text is part1, part3,
                ' part4 and part5.
                part1 = StringTable.Lookup(559799)
                part3 = StringTable.Lookup(559838)

                part4 = StringTable.Lookup(559867)
                part5 = StringTable.Lookup(559896)


                combined = part1 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                items(623) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559925), StringTable.Lookup(559614) + combined, 325)

                items(620) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(621) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(622) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(628) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)


                ' The middle block of panel 44 is a subheading, ranges 161 and 525, a deactivated
                ' checkbox 526, range 3, then the StdDev group. It has no AddRow call, unlike case
                ' 43.
                items(294) = state.BuildHeading(StringTable.Lookup(559948))
                items(306) = state.BuildSubHeading(StringTable.Lookup(564973))


                ' Ranges 161 and 3 share the label 9044 and take 1237/212 and 1238/213. Range 525
                ' between them uses 20279 with 1239/334.
                items(161) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(565038), StringTable.Lookup(9044), 1237, 212)

                items(525) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(565105), StringTable.Lookup(20279), 1239, 334)

                ' Deactivate and Activate bracket only checkbox 526, which takes 0, 340, 555.
                state.Deactivate()
                items(526) = state.AddCheckBox(StringTable.Lookup(565164), 0, 340, 555)

                state.Activate()

                items(3) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(565233), StringTable.Lookup(9044), 1238, 213)


                ' Subheading 305, the StdDev tool button at slot 168 and the SD range at slot 162
                ' fill the slots that case 43 used for a ListBox button and an Unbounded range.
                ' Case 45 repeats this group unchanged.
                items(305) = state.BuildSubHeading(StringTable.Lookup(549505))
                items(168) = state.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(162) = state.AddRange(PASS_15.Enums._RangeType.SD, StringTable.Lookup(255415), StringTable.Lookup(20279), 1158, 214)

                ' From here through the PopulateButtonLabels call the code matches case 43's
                ' block, including the drop of CurrentIndex after Add(140, 235).
                state.Add(235, 130, 0, True)
                items(343) = state.BuildHeading(StringTable.Lookup(561164))

                combined = state.NormalizeSelection(StringTable.Lookup(561205), "")
                items(326) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561373), StringTable.Lookup(561394) + combined)

                state.PushState()
                items(345) = state.BuildSubHeading(StringTable.Lookup(561473))
                items(325) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561514), StringTable.Lookup(561533), 60)


                items(332) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561596), StringTable.Lookup(561617), 170)

                state.Deactivate()

                items(333) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561724), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()


                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561750), StringTable.Lookup(561771), 150)

                items(328) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561852), StringTable.Lookup(561873), 60)

                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561940), StringTable.Lookup(561961), 170)

                state.Deactivate()

                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(562066), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()

                state.PopState()
                items(346) = state.BuildSubHeading(StringTable.Lookup(562087))

                items(349) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                combined = state.NormalizeSelection(StringTable.Lookup(562182), "")
                items(330) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 240)

                state.Activate()

                combined = state.NormalizeSelection(StringTable.Lookup(562391), "")

                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562575), StringTable.Lookup(562596) + combined, 170, 0, 170)

                PopulateButtons(1, items, state)

                state.Add(140, 235)
                state.CurrentIndex -= 1
                items(431) = state.BuildHeading(StringTable.Lookup(561164))
                items(432) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                combined = state.NormalizeSelection(StringTable.Lookup(562651), "")
                items(433) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 230)

                state.Activate()


                combined = state.NormalizeSelection(StringTable.Lookup(562831), "")
                items(435) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563003), StringTable.Lookup(563024) + combined)

                PopulateButtonLabels(1, items, state)

                state.Add(250, 100)
                items(295) = state.BuildHeading(StringTable.Lookup(563067))

                items(45) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))
                items(304) = state.BuildHeading(StringTable.Lookup(563228))

                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                items(521) = state.BuildHeading(StringTable.Lookup(563343))
                items(335) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563410), StringTable.Lookup(563439))

                ' The first argument is 168 here, against 145 in case 43 and 155 in case 45.
                state.Add(168, 60)
                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                ' Checkbox 11 uses label 565304 instead of case 43's 563541; case 45 uses 565304
                ' too.
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(563582))

                items(181) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(524) = state.AddCheckBox(StringTable.Lookup(563671), 1, 1032, state.Indent + 20)

                items(112) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483)
                items(307) = state.AddCheckBox(StringTable.Lookup(563759), 1, 1450, StringTable.Lookup(563794))
                items(178) = state.AddCheckBox(StringTable.Lookup(563805), 1, 1032, state.Indent + 20)

                items(90) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559391))

                items(608) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                ' Slot 22 uses labels 565343 and 565364 here. Slot 527 takes the place that slot
                ' 643 has in the other cases.
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(565364))
                items(527) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(565413))
                items(523) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(564046))
                items(659) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564089), StringTable.Lookup(564110))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))


                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                Dim slots As LabelLayout.ControlIds
                slots.Slot50 = 56
                slots.Slot51 = 57
                slots.Slot53 = 65
                slots.Slot54 = 66
                slots.Slot55 = 67
                ' The first argument 1859 is the same as in case 43.
                LabelLayout.AddRowWithOptions(1859, slots, items, state, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                state.Add(170, 150)

                items(298) = state.BuildHeading(StringTable.Lookup(564198))
                items(522) = state.AddCheckBox(StringTable.Lookup(564227), 1, 1033)

                ' chartLeft is set to 250 here before PushState and set to 250 again before the
                ' second chart row, so the value those calls see is 250 either way.
                chartLeft = 250
                state.PushState()

                items(49) = state.AddLabelTitle(StringTable.Lookup(564266), 58)
                items(50) = state.GsScatterPlotButton()

                state.Deactivate()
                items(51) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                state.Activate()


                state.PopState()

                chartLeft = 250
                ' The arguments are the same as in case 43: 270, 272 and 379.
                items(53) = state.AddLabelTitle(StringTable.Lookup(564295), chartLeft + 20)
                items(54) = state.GsScatterPlotButton(chartLeft + 22)

                state.Deactivate()
                items(55) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, chartLeft + 129)
                state.Activate()


                state.Add(130, 60)
                items(18) = state.BuildHeading(StringTable.Lookup(564322))

                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))

                items(610) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                ' Button 611 takes second label 565440 instead of case 43's 564468, and case 45
                ' does the same.
                items(611) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(565440))
                items(612) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(255415))
                items(639) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(640) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))

                items(19) = state.BuildHeading(StringTable.Lookup(564588))
                state.PushState()

                state.SetBounds(80, 140)
                items(150) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                items(636) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(657) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                items(658) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                state.PopState()
                ' This is the same SetRange(315, 70, 140) as in case 43, and it precedes combos
                ' 637, 638, 154 and 157.
                state.SetRange(140 * 2.25, 140 / 2, 140)
                items(637) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(638) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))


            ' Panel 45 has the largest array. It opens with 280, keeps List_42 for slot 7 with its
            ' own label, and has a middle block like case 44 without slots 525 and 526. It uses
            ' 155 in the checkbox block and 1875 for AddRowWithOptions. Its last PushState bracket
            ' holds six combos, and it adds three more at slots 660 to 662.
            Case 45
                caption = StringTable.Lookup(558659)
                ' The upper bound 662 makes room for slots 660, 661 and 662, which only this case
                ' writes. ReDim gives 663 slots.
                itemCount = 662
                ReDim items(itemCount)

                ' The first argument is 280, against 173 and 245 in the other cases.
                state.Add(280, 270, True)

                part1 = StringTable.Lookup(558829)
                part2 = StringTable.Lookup(558952)
                part3 = StringTable.Lookup(559073)
                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3
                combined = state.NormalizeSelection(combined, "")
                items(1) = state.BuildRow(1, 1149, combined, 250)

                items(303) = state.BuildHeading(StringTable.Lookup(559110))

                items(10) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559151), StringTable.Lookup(559172), 175)
                ' Slot 7 keeps List_42, as in case 43, but with first label 565453.
                items(7) = state.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(565453), StringTable.Lookup(559214), 175)
                items(163) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 175)

                items(38) = state.BuildHeading(StringTable.Lookup(559349))

                items(292) = state.BuildHeading(StringTable.Lookup(559360))
                items(9) = state.AddRange(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 239)
                items(8) = state.AddRange(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 241)

                items(293) = state.BuildHeading(StringTable.Lookup(315051))

                part1 = StringTable.Lookup(559435)
                part2 = StringTable.Lookup(559484)
                part3 = StringTable.Lookup(559519)
                part4 = StringTable.Lookup(559556)

                combined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4

                items(613) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + combined, 325)

                items(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(617) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)


                items(117) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(629) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                items(630) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)


                part1 = StringTable.Lookup(559799)
                part3 = StringTable.Lookup(559838)

                part4 = StringTable.Lookup(559867)
                part5 = StringTable.Lookup(559896)


                combined = part1 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                items(623) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559925), StringTable.Lookup(559614) + combined, 325)

                items(620) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(621) = state.AddRange(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(622) = state.AddRange(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(628) = state.AddRange(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)


                items(294) = state.BuildHeading(StringTable.Lookup(559948))
                ' This middle block has subheading 88284 and two ranges. Range 161 uses 565038,
                ' 1976, 1157 and 212; range 3 uses 565474, 20279, 308 and 213. There is no
                ' checkbox and no range 525.
                items(306) = state.BuildSubHeading(StringTable.Lookup(88284))

                items(161) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(565038), StringTable.Lookup(1976), 1157, 212)

                items(3) = state.AddRange(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(565474), StringTable.Lookup(20279), 308, 213)

                items(305) = state.BuildSubHeading(StringTable.Lookup(549505))
                items(168) = state.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(162) = state.AddRange(PASS_15.Enums._RangeType.SD, StringTable.Lookup(255415), StringTable.Lookup(20279), 1158, 214)

                state.Add(235, 130, 0, True)
                items(343) = state.BuildHeading(StringTable.Lookup(561164))

                combined = state.NormalizeSelection(StringTable.Lookup(561205), "")
                items(326) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561373), StringTable.Lookup(561394) + combined)

                state.PushState()
                items(345) = state.BuildSubHeading(StringTable.Lookup(561473))
                items(325) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561514), StringTable.Lookup(561533), 60)


                items(332) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561596), StringTable.Lookup(561617), 170)

                state.Deactivate()

                items(333) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561724), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()


                items(336) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561750), StringTable.Lookup(561771), 150)

                items(328) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561852), StringTable.Lookup(561873), 60)

                items(339) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561940), StringTable.Lookup(561961), 170)

                state.Deactivate()

                items(340) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(562066), StringTable.Lookup(561745), 75, 455, 25)

                state.Activate()

                state.PopState()
                items(346) = state.BuildSubHeading(StringTable.Lookup(562087))

                items(349) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                combined = state.NormalizeSelection(StringTable.Lookup(562182), "")
                items(330) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 240)

                state.Activate()

                combined = state.NormalizeSelection(StringTable.Lookup(562391), "")

                items(331) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562575), StringTable.Lookup(562596) + combined, 170, 0, 170)

                PopulateButtons(1, items, state)

                state.Add(140, 235)
                state.CurrentIndex -= 1
                items(431) = state.BuildHeading(StringTable.Lookup(561164))
                items(432) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + state.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)

                state.Deactivate()

                combined = state.NormalizeSelection(StringTable.Lookup(562651), "")
                items(433) = state.AddCheckBox(StringTable.Lookup(562362), 1, 256, combined, 230)

                state.Activate()


                combined = state.NormalizeSelection(StringTable.Lookup(562831), "")
                items(435) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563003), StringTable.Lookup(563024) + combined)

                PopulateButtonLabels(1, items, state)

                state.Add(250, 100)
                items(295) = state.BuildHeading(StringTable.Lookup(563067))

                items(45) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))
                items(304) = state.BuildHeading(StringTable.Lookup(563228))

                items(153) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))
                items(521) = state.BuildHeading(StringTable.Lookup(563343))
                items(335) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563410), StringTable.Lookup(563439))

                ' The first argument is 155 here, between case 43's 145 and case 44's 168.
                state.Add(155, 60)
                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(563582))

                items(181) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(524) = state.AddCheckBox(StringTable.Lookup(563671), 1, 1032, state.Indent + 20)

                items(112) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483)
                items(307) = state.AddCheckBox(StringTable.Lookup(563759), 1, 1450, StringTable.Lookup(563794))
                items(178) = state.AddCheckBox(StringTable.Lookup(563805), 1, 1032, state.Indent + 20)

                items(90) = state.AddDefaultCheckBox()

                items(300) = state.BuildHeading(StringTable.Lookup(563854))

                items(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559391))

                items(608) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                ' Slot 22 takes second label 565555, and slot 643 takes 255415, instead of case
                ' 43's 563965 and 564011.
                items(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(565555))
                items(643) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(255415))
                items(523) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(564046))
                items(659) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564089), StringTable.Lookup(564110))
                items(301) = state.BuildHeading(StringTable.Lookup(564143))


                items(13) = state.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                Dim slots As LabelLayout.ControlIds
                slots.Slot50 = 56
                slots.Slot51 = 57
                slots.Slot53 = 65
                slots.Slot54 = 66
                slots.Slot55 = 67
                ' The first argument is 1875 here, where cases 43 and 44 pass 1859; the slots and
                ' the remaining arguments are unchanged.
                LabelLayout.AddRowWithOptions(1875, slots, items, state, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                state.Add(170, 150)

                items(298) = state.BuildHeading(StringTable.Lookup(564198))
                items(522) = state.AddCheckBox(StringTable.Lookup(564227), 1, 1033)

                chartLeft = 250
                state.PushState()

                items(49) = state.AddLabelTitle(StringTable.Lookup(564266), 58)
                items(50) = state.GsScatterPlotButton()

                state.Deactivate()
                items(51) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                state.Activate()


                state.PopState()

                chartLeft = 250
                items(53) = state.AddLabelTitle(StringTable.Lookup(564295), chartLeft + 20)
                items(54) = state.GsScatterPlotButton(chartLeft + 22)

                state.Deactivate()
                items(55) = state.AddCheckBox(StringTable.Lookup(321303), 0, 1045, chartLeft + 129)
                state.Activate()


                state.Add(130, 60)
                items(18) = state.BuildHeading(StringTable.Lookup(564322))

                items(21) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))

                items(610) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                items(611) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(565440))
                items(612) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(255415))
                items(639) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                items(640) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))

                items(19) = state.BuildHeading(StringTable.Lookup(564588))
                ' Here the PushState bracket covers six combos, including 637 and 638, which cases
                ' 43 and 44 place after SetRange instead.
                state.PushState()

                state.SetBounds(80, 140)
                items(150) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                items(636) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(657) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                items(658) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                items(637) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(638) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                state.PopState()
                ' SetRange(315, 70, 140) follows the pop and precedes combos 154, 157 and the
                ' three extra combos 660 to 662.
                state.SetRange(140 * 2.25, 140 / 2, 140)

                items(154) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                ' Slots 660, 661 and 662 exist only in this case, and they are why itemCount is
                ' 662 here rather than 659.
                items(660) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(565600), StringTable.Lookup(565625))
                items(661) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(565638), StringTable.Lookup(565663))
                items(662) = state.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(565676), StringTable.Lookup(565701))

        End Select

    End Sub

End Module
