' Builds the settings layout for one screen, picked by the Table number, and returns it through
' the caller's variables: a Tag caption, the top index Structure_Size, the Structure_List array of
' built entries and the shared Custom_Structure object. Each Case resizes Structure_List to its
' own top index, then calls the builder methods of Custom_Structure in a fixed order and stores
' each returned value at a chosen slot. The slot number identifies the entry, while the call order
' sets the build sequence. Calls whose results are not stored, such as Add, SetBounds, SetRange,
' SetStart, Activate, Deactivate, PushState and PopState, go to the same object between the
' builders, so moving one of them changes every builder call after it. Three cases also pass the
' array and object to LabelLayout helpers partway through.
Imports PASS_15.Enums

''' <summary>
''' Holds only LoadStageData and declares no fields, so nothing is kept between calls apart from
''' what the caller passes back in.
''' </summary>
Module StageDataLoader
    ''' <summary>
    ''' All five parameters are ByRef, but Table is only read. The other four are replaced or
    ''' changed for a matched table. Every case calls members on Custom_Structure straight away, so
    ''' the caller must hand in a ready PanelState.
    ''' </summary>
    Public Sub LoadStageData(ByRef Table As Integer, ByRef Tag As String, _
                          ByRef Structure_Size As Integer, ByRef Structure_List() As String, _
                           ByRef Custom_Structure As LabelLayout.PanelState)

        ' There is no Case Else. For a Table value other than 365, 135, 134, 133 or 132, the
        ' caller gets its Tag, Structure_Size, Structure_List and Custom_Structure back untouched.
        ' Each case is self-contained, and nothing runs before or after the Select.
        Select Case Table

            ' This is the largest layout. It has two item-list blocks built from alternating
            ' Activate and Deactivate spans, and it calls both LabelLayout helpers.
            Case 365
                Tag = ResourceStrings.Lookup(596287)
                ' Structure_Size is the top index, not the count. ReDim Structure_List(306) gives
                ' slots 0 to 306, and this case writes up to slot 306 with its second blank
                ' sub-heading. Slot 0 is not written directly in any case.
                Structure_Size = 306
                ' ReDim without Preserve throws away the array the caller passed in. Any slot not
                ' assigned below, or by the LabelLayout helpers, is Nothing afterwards.
                ReDim Structure_List(Structure_Size)
                ' Every case begins with an Add call before any builder runs. Only here does it
                ' take four arguments; cases 135, 133 and 132 pass three and case 134 passes two.
                Custom_Structure.Add(210, 270, -2, True)
                ' BuildRow gets its text through NormalizeSelection on a looked-up string. Its
                ' first number changes per case: 1 here, then 2, 3 and 0 in cases 135, 133 and
                ' 132. Case 134 has no BuildRow.
                Structure_List(1) = Custom_Structure.BuildRow(1, 2346, Custom_Structure.NormalizeSelection(ResourceStrings.Lookup(712968), ""), 160)
                ' Slot numbers do not follow call order. Here 303 is filled before 30, 162 and 2,
                ' so walking the array by index gives a different order from the build sequence.
                Structure_List(303) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(653334))
                Structure_List(30) = Custom_Structure.AddButtonList(_ButtonType.ListBox, ResourceStrings.Lookup(653369), 0, 2310, 3196, ResourceStrings.Lookup(713059), 180)
                Structure_List(162) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713072), ResourceStrings.Lookup(713101), 110)
                Structure_List(295) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(229646))
                Structure_List(2) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(713164), ResourceStrings.Lookup(596462), 110)
                Structure_List(38) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559349))
                Structure_List(39) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(301646))
                Structure_List(292) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559360))
                ' The Power entry keeps 1286 as its fourth argument in every case that has one,
                ' but its last number is 2751 in case 133 and 2747 elsewhere. The Alpha entry
                ' below is identical, 311 and 1029, in cases 365, 135, 133 and 132.
                Structure_List(5) = Custom_Structure.AddButtonText(_RangeType.Power, ResourceStrings.Lookup(559391), _
                           ResourceStrings.Lookup(629089), 1286, 2747)
                Structure_List(4) = Custom_Structure.AddButtonText(_RangeType.Alpha, ResourceStrings.Lookup(559413), _
                          ResourceStrings.Lookup(559426), 311, 1029)
                Structure_List(293) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(315051))
                Structure_List(3) = Custom_Structure.AddButtonText(_RangeType.N_GE2, ResourceStrings.Lookup(713185), ResourceStrings.Lookup(628903), 309, 1321)
                Structure_List(294) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559948))
                Structure_List(31) = Custom_Structure.AddButtonList(_ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2345, 161, ResourceStrings.Lookup(713226), 110)
                Structure_List(161) = Custom_Structure.AddButtonText(_RangeType.PDiff_Full_LEP5_NE0, ResourceStrings.Lookup(713279), ResourceStrings.Lookup(37068), 493, 2053)
                Structure_List(14) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(713322), ResourceStrings.Lookup(713279), 110)
                ' No Deactivate comes before this Activate in this case, and a second Activate
                ' follows two entries later. These toggles are ordered against the entries around
                ' them, so keep them beside the same rows when moving code.
                Custom_Structure.Activate()
                Structure_List(10) = Custom_Structure.AddButtonText(_RangeType.Ratio_NE1, ResourceStrings.Lookup(713343), ResourceStrings.Lookup(9032), 492, 2052)
                Structure_List(16) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(713386), ResourceStrings.Lookup(713343), 110)
                Custom_Structure.Activate()
                Structure_List(9) = Custom_Structure.AddButtonText(_RangeType.Prop01, ResourceStrings.Lookup(713407), ResourceStrings.Lookup(647975), 491, 2054)
                ' Slot 304 opens the item-list area. From here to the Add call further down, each
                ' Deactivate is followed only by AddLabel calls until the next Activate.
                Structure_List(304) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(709219))
                Structure_List(6) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709240), 165)
                Structure_List(8) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709267), 165)
                ' Labels built between Deactivate and the next Activate take 205, 255, 165 or 325
                ' as their second argument. Labels built while active take 165, 125 or 40.
                Custom_Structure.Deactivate()
                Structure_List(165) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709284), 205)
                Structure_List(166) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709299), 255)
                Custom_Structure.Activate()
                ' The sequence BuildItemList(-22), blank sub-heading, BuildItemList(-13) is
                ' repeated exactly for slots 114, 306 and 115 further down. Item lists 112 and 113
                ' take -17 and -15 instead.
                Structure_List(110) = Custom_Structure.BuildItemList(-22)

                Structure_List(305) = Custom_Structure.BuildSubHeading("", 130, 165)

                Structure_List(111) = Custom_Structure.BuildItemList(-13)
                ' This reuses the text of slot 8 with 125 in place of 165. Slots 168 and 169 below
                ' likewise reuse the texts of slots 165 and 166 with 125.
                Structure_List(167) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709267), 125)
                Custom_Structure.Deactivate()

                Structure_List(171) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709320), 165)
                Structure_List(173) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709337), 205)
                Structure_List(175) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709354), 255)
                Custom_Structure.Activate()

                Structure_List(112) = Custom_Structure.BuildItemList(-17)
                Structure_List(7) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709369), 40)
                Custom_Structure.Deactivate()
                ' Both labels in this span share the second argument 325, unlike the stepped 165,
                ' 205 and 255 of the other spans.
                Structure_List(180) = Custom_Structure.AddLabel(ResourceStrings.Lookup(713472), 325)
                Structure_List(181) = Custom_Structure.AddLabel(ResourceStrings.Lookup(713583), 325)

                Custom_Structure.Activate()

                Structure_List(113) = Custom_Structure.BuildItemList(-15)

                Structure_List(168) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709284), 125)

                Custom_Structure.Deactivate()

                Structure_List(172) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709572), 165)
                Structure_List(174) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709589), 205)
                Structure_List(176) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709606), 255)

                Custom_Structure.Activate()

                Structure_List(114) = Custom_Structure.BuildItemList(-22)

                Structure_List(306) = Custom_Structure.BuildSubHeading("", 130, 165)
                Structure_List(115) = Custom_Structure.BuildItemList(-13)

                Structure_List(169) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709299), 125)
                Custom_Structure.Deactivate()

                Structure_List(177) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709625), 165)
                Structure_List(178) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709640), 205)
                Structure_List(179) = Custom_Structure.AddLabel(ResourceStrings.Lookup(709659), 255)
                ' This Activate closes the last label span, so the Add call that follows starts
                ' from the same toggle state as the other cases reach before their options
                ' heading.
                Custom_Structure.Activate()

                ' Every case makes an Add call with 60 as its second number just before heading
                ' 563484. The first number is 90 here and in cases 135 and 134, 185 in case 133
                ' and 110 in case 132.
                Custom_Structure.Add(90, 60)
                Structure_List(296) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563484))

                ' The next four check boxes use the numbers 1032, 2104, 1450 and 1483 in this
                ' order in every case. For the middle two, the fourth argument is Indent + 20
                ' instead of a looked-up string.
                Structure_List(11) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(709672))
                Structure_List(184) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Custom_Structure.Indent + 20)
                Structure_List(47) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Custom_Structure.Indent + 20)
                Structure_List(28) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                ' AddButton2 is wrapped in Deactivate and Activate with the same arguments in
                ' cases 365, 135, 133 and 132. It goes to slot 112 in case 133 and slot 46
                ' elsewhere. Case 134 wraps an AddButtonFrame at this point.
                Custom_Structure.Deactivate()
                Structure_List(46) = Custom_Structure.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                Custom_Structure.Activate()

                ' LoadEntryValues receives the resized array and the layout object after the
                ' options block and before the default check box. Only cases 365, 133 and 132 call
                ' it. If it were moved above the ReDim, anything it wrote would land in the
                ' caller's old array, which the ReDim then discards.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, Structure_List, Custom_Structure)
                ' AddDefaultCheckBox takes no arguments and goes to slot 90 in every case except
                ' 134, which uses slot 30.
                Structure_List(90) = Custom_Structure.AddDefaultCheckBox()
                Structure_List(300) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563854))
                ' Slots 20, 40, 22 and 163 carry the same second texts, in the same order, as
                ' slots 21, 41, 42 and 43 under heading 18. Keep the two groups in step when
                ' adding or removing a line.
                Structure_List(20) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(559391))
                Structure_List(40) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(559413))
                Structure_List(22) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(615465))
                Structure_List(163) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(698413))
                Structure_List(301) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564143))
                ' This text box uses the arguments 510, 0 and 80 here and in cases 135, 133 and
                ' 132. Case 134 builds it with AddTextBoxFrame, adding 1034 before the same three
                ' numbers.
                Structure_List(13) = Custom_Structure.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddStandardRow works on the array and object directly, like LoadEntryValues. Its
                ' first number differs per case (2347, 544, 535), and its last is 150 here and in
                ' case 133, but 160 in case 132.
                LabelLayout.AddStandardRow(2347, Structure_List, Custom_Structure, 150)

                Custom_Structure.Add(170, 170)
                Structure_List(18) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564322))

                ' Every case calls SetBounds(90, 60) right after heading 18, before the ListBox
                ' button or buttons that follow it.
                Custom_Structure.SetBounds(90, 60)
                Structure_List(21) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(559391))
                Structure_List(41) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(559413))
                Structure_List(42) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(615465))
                Structure_List(43) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(698413))
                Structure_List(19) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564588))

                ' In cases 365, 135, 133 and 132, PushState and PopState surround exactly one
                ' SetBounds call and four combo boxes. SetRange follows the pop at once, with 325
                ' first and 140 last. Keep each push matched by one pop so that later calls see
                ' the same state.
                Custom_Structure.PushState()

                ' The first SetBounds number in this block is 95 here and in case 132, 145 in case
                ' 135 and 115 in case 133. The second is always 140.
                Custom_Structure.SetBounds(95, 140)
                Structure_List(150) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713638), ResourceStrings.Lookup(564702))
                Structure_List(153) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629217), ResourceStrings.Lookup(652484))
                Structure_List(154) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Structure_List(156) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                Custom_Structure.PopState()
                ' After the pop, this case adds three combo boxes; cases 135 and 133 add four and
                ' case 132 adds five.
                Custom_Structure.SetRange(325, 115, 140)
                Structure_List(159) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713681), ResourceStrings.Lookup(713710))
                Structure_List(157) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713733), ResourceStrings.Lookup(645482))
                Structure_List(158) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713756), ResourceStrings.Lookup(648233))
            ' This follows the outline of case 365 but calls no LabelLayout helper. It adds a
            ' fifth options check box, a ScatterPlotButton block under heading 298 and a labelled
            ' pair of list buttons under heading 290.
            Case 135
                Tag = ResourceStrings.Lookup(702353)
                ' The top index is 307 because sub-headings go to slots 306 and 307. Slot 123
                ' holds a tool button rather than a heading or field.
                Structure_Size = 307
                ReDim Structure_List(Structure_Size)
                Custom_Structure.Add(235, 270, True)

                Structure_List(1) = Custom_Structure.BuildRow(2, 559, Custom_Structure.NormalizeSelection(ResourceStrings.Lookup(713783), ""), 150)
                ' These two labels differ only in their text and third argument, -3 versus 17,
                ' which are twenty apart. They share 550, 0 and 1.
                Structure_List(42) = Custom_Structure.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
                Structure_List(43) = Custom_Structure.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)
                Structure_List(302) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(229646))
                ' The check box passes 1343, the same number as slot 123's check box in case 132,
                ' with three arguments only.
                Structure_List(5) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(713874), 1, 1343)
                Structure_List(38) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559349))
                Structure_List(39) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(301646))
                Structure_List(292) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559360))
                Structure_List(9) = Custom_Structure.AddButtonText(_RangeType.Power, ResourceStrings.Lookup(559391), _
                           ResourceStrings.Lookup(559404), 1286, 2747)
                Structure_List(4) = Custom_Structure.AddButtonText(_RangeType.Alpha, ResourceStrings.Lookup(559413), _
                          ResourceStrings.Lookup(559426), 311, 1029)
                Structure_List(293) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(315051))
                Structure_List(306) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(702540))
                ' This keeps 309 from case 365's N_GE2 entry, but the last number is 1107 instead
                ' of 1321.
                Structure_List(6) = Custom_Structure.AddButtonText(_RangeType.N_GE2, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(702575), 309, 1107)
                Structure_List(307) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(713903))
                Structure_List(7) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713940), ResourceStrings.Lookup(702623), 120)
                Structure_List(8) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(713965), ResourceStrings.Lookup(713986), 120)
                Structure_List(294) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559948))
                ' AddToolButton takes only an enum value. Case 134 calls it with OddsRatio into
                ' slot 18.
                Structure_List(123) = Custom_Structure.AddToolButton(_ToolButton.Survival)
                ' These two Prop01 entries share 346 and have consecutive last numbers, 1374 and
                ' 1375.
                Structure_List(2) = Custom_Structure.AddButtonText(_RangeType.Prop01, ResourceStrings.Lookup(714053), ResourceStrings.Lookup(598268), 346, 1374)
                Structure_List(3) = Custom_Structure.AddButtonText(_RangeType.Prop01, ResourceStrings.Lookup(714128), ResourceStrings.Lookup(598320), 346, 1375)
                Custom_Structure.Add(90, 60)

                Structure_List(296) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563484))
                Structure_List(11) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(608995))
                Structure_List(161) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Custom_Structure.Indent + 20)
                Structure_List(47) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Custom_Structure.Indent + 20)
                ' The fifth check box reuses 1032 from slot 11 and passes no fourth argument.
                Structure_List(10) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(714203), 1, 1032)
                Structure_List(28) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                Custom_Structure.Deactivate()
                Structure_List(46) = Custom_Structure.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                Custom_Structure.Activate()
                Structure_List(90) = Custom_Structure.AddDefaultCheckBox()
                Structure_List(300) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563854))
                Structure_List(20) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(595603))
                Structure_List(22) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(595685))
                Structure_List(301) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564143))
                Structure_List(13) = Custom_Structure.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' This Add call comes without the AddStandardRow call that precedes the matching
                ' Add(170, ...) in cases 365, 133 and 132.
                Custom_Structure.Add(170, 150)
                Structure_List(298) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(34281))

                Structure_List(12) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(605932), 1, 1033)
                Structure_List(17) = Custom_Structure.ScatterPlotButton()
                Custom_Structure.Deactivate()
                ' This is the only options check box whose second argument is 0 rather than 1. It
                ' is built while deactivated, with 166 as its fourth argument.
                Structure_List(25) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                Custom_Structure.Activate()
                Structure_List(290) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(321322))
                Structure_List(15) = Custom_Structure.AddLabel(ResourceStrings.Lookup(605984))
                Custom_Structure.Deactivate()
                ' The label's position is Indent + Margin - 3. With Indent 20 and Margin 100, for
                ' example, this gives 117.
                Structure_List(27) = Custom_Structure.AddLabel(ResourceStrings.Lookup(606033), Custom_Structure.Indent + Custom_Structure.Margin - 3)
                Custom_Structure.Activate()
                Structure_List(23) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(714240), ResourceStrings.Lookup(606099))
                Structure_List(24) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(714261), ResourceStrings.Lookup(606175))
                Structure_List(26) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(703322), 1, 1046)

                Structure_List(18) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564322))

                Custom_Structure.SetBounds(90, 60)

                Structure_List(21) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                Structure_List(19) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564588))

                Custom_Structure.PushState()

                Custom_Structure.SetBounds(145, 140)
                ' Four combo boxes go inside the push/pop pair and four after SetRange(325, 160,
                ' 140), giving slots 150 to 157 in full.
                Structure_List(150) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(714282), ResourceStrings.Lookup(564702))
                Structure_List(151) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(703383), ResourceStrings.Lookup(714327))
                Structure_List(152) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(703441), ResourceStrings.Lookup(714374))
                Structure_List(157) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                Custom_Structure.PopState()
                Custom_Structure.SetRange(325, 160, 140)
                Structure_List(153) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(615740))
                Structure_List(154) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(586910), ResourceStrings.Lookup(714421))
                Structure_List(155) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Structure_List(156) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(602429), ResourceStrings.Lookup(600531))
            ' This is the smallest layout. It uses the frame-style builders AddButtonFrame,
            ' AddButtonCombo and AddTextBoxFrame, and it calls no LabelLayout helper, PushState or
            ' PopState.
            Case 134

                Tag = ResourceStrings.Lookup(666535)
                ' The top index is 45, but the highest slot written here is 44.
                Structure_Size = 45
                ReDim Structure_List(Structure_Size)

                ' Only this case opens with a two-number Add call, and it has no BuildRow entry.
                Custom_Structure.Add(125, 90)
                Structure_List(40) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(667266))

                ' AddButtonList passes 2, which is 0 in case 365's calls, and a blank last text
                ' before the width 320.
                Structure_List(1) = Custom_Structure.AddButtonList(_ButtonType.ListBox, ResourceStrings.Lookup(667302), 2, 551, 1357, "", 320)

                Structure_List(38) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559360))

                Structure_List(5) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(585577), 1286, 2753)
                Structure_List(4) = Custom_Structure.AddButtonCombo(_ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 689, 1360)
                Structure_List(39) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559948))

                Structure_List(18) = Custom_Structure.AddToolButton(_ToolButton.OddsRatio)

                Structure_List(2) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(667395), ResourceStrings.Lookup(559426), 336, 1358)
                Structure_List(3) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(667443), ResourceStrings.Lookup(666976), 336, 1359)
                Structure_List(41) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(667464))

                ' SetStart sets a start value of 220 before the three column offsets are computed.
                ' They are read from Indent, Margin and DefaultWidth right after this call.
                Custom_Structure.SetStart(220)
                ' These are three column positions, each 15 plus DefaultWidth to the right of the
                ' one before. With Indent 20, Margin 100 and DefaultWidth 60, PI_2_Box is 127,
                ' PI_3_Box is 202 and PI_4_Box is 277.
                Dim PI_2_Box As Int32 = Custom_Structure.Indent + Custom_Structure.Margin + 7
                Dim PI_3_Box As Int32 = PI_2_Box + Custom_Structure.DefaultWidth + 15
                Dim PI_4_Box As Int32 = PI_3_Box + Custom_Structure.DefaultWidth + 15
                ' The first title is built while active. The other two are built while
                ' deactivated, at the second and third offsets.
                Structure_List(42) = Custom_Structure.AddLabelTitle(ResourceStrings.Lookup(36743), PI_2_Box)
                Custom_Structure.Deactivate()
                Structure_List(43) = Custom_Structure.AddLabelTitle(ResourceStrings.Lookup(36771), PI_3_Box)
                Structure_List(44) = Custom_Structure.AddLabelTitle(ResourceStrings.Lookup(667499), PI_4_Box)
                Custom_Structure.Activate()
                ' Four rows follow the same shape. One frame is built while active with default
                ' placement, then two are built while deactivated at PI_3_Box and PI_4_Box with 3
                ' as the last argument. Every third-column frame reuses 554, 1364 and the same
                ' second text.
                Structure_List(6) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(667535), ResourceStrings.Lookup(1979), 552, 1362)
                Custom_Structure.Deactivate()
                Structure_List(7) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(667687), ResourceStrings.Lookup(714474), 553, 1363, "", 0, PI_3_Box, 3)
                Structure_List(8) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(667779), ResourceStrings.Lookup(20279), 554, 1364, "", 0, PI_4_Box, 3)
                Custom_Structure.Activate()
                Structure_List(9) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714487), ResourceStrings.Lookup(1976), 555, 1365)
                Custom_Structure.Deactivate()
                Structure_List(10) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714592), ResourceStrings.Lookup(714655), 556, 1366, "", 0, PI_3_Box, 3)
                Structure_List(11) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714666), ResourceStrings.Lookup(20279), 554, 1364, "", 0, PI_4_Box, 3)
                Custom_Structure.Activate()
                ' This row's first frame passes 2535 and 1367 instead of numbers in the 550s, but
                ' it keeps the same four-row shape.
                Structure_List(12) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714731), ResourceStrings.Lookup(20279), 2535, 1367)
                Custom_Structure.Deactivate()
                Structure_List(13) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714869), ResourceStrings.Lookup(714948), 556, 1368, "", 0, PI_3_Box, 3)
                Structure_List(14) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(714959), ResourceStrings.Lookup(20279), 554, 1364, "", 0, PI_4_Box, 3)
                Custom_Structure.Activate()
                Structure_List(15) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(715040), ResourceStrings.Lookup(1976), 555, 1369)
                Custom_Structure.Deactivate()
                Structure_List(16) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(715198), ResourceStrings.Lookup(715287), 556, 1370, "", 0, PI_3_Box, 3)
                Structure_List(17) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(715298), ResourceStrings.Lookup(20279), 554, 1364, "", 0, PI_4_Box, 3)
                Custom_Structure.Activate()
                Custom_Structure.Add(90, 60)
                Structure_List(34) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563484))
                Structure_List(21) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(667240))
                Structure_List(33) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Custom_Structure.Indent + 20)
                Structure_List(22) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Custom_Structure.Indent + 20)
                Structure_List(28) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(667255))
                Custom_Structure.Deactivate()
                ' The frame passes a blank first text and a fixed position of 235, not one of the
                ' computed column offsets.
                Structure_List(23) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                Custom_Structure.Activate()
                Structure_List(30) = Custom_Structure.AddDefaultCheckBox()
                Structure_List(35) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563854))
                Structure_List(20) = Custom_Structure.AddButtonFrame(_ButtonType.ComboBox2, ResourceStrings.Lookup(232208), ResourceStrings.Lookup(9035), 234, 1040)
                Structure_List(36) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564143))
                ' The same looked-up string serves as both the heading in slot 36 and the text box
                ' label.
                Structure_List(24) = Custom_Structure.AddTextBoxFrame(_ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)
            ' This case uses the same Tag string as case 365. It also calls both LabelLayout
            ' helpers.
            Case 133
                Tag = ResourceStrings.Lookup(596287)
                Structure_Size = 307
                ReDim Structure_List(Structure_Size)
                ' The three-argument opening Add call differs from case 135's only in its first
                ' number: 247 versus 235.
                Custom_Structure.Add(247, 270, True)

                Structure_List(1) = Custom_Structure.BuildRow(3, 543, Custom_Structure.NormalizeSelection(ResourceStrings.Lookup(715389), ""), 150)
                Structure_List(303) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(229646))
                Structure_List(164) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(710849), ResourceStrings.Lookup(596462), 120)
                Structure_List(38) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559349))
                Structure_List(39) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(301646))
                Structure_List(292) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559360))
                Structure_List(4) = Custom_Structure.AddButtonText(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(585577), 1286, 2751)

                Structure_List(3) = Custom_Structure.AddButtonText(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Structure_List(293) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(315051))
                ' N_GE3 keeps 309, as the N_GE2 entries in cases 365 and 135 do, with 1027 as the
                ' last number.
                Structure_List(2) = Custom_Structure.AddButtonText(_RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(715512), 309, 1027)
                Structure_List(294) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559948))
                Structure_List(306) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(715539))
                Structure_List(162) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(715550), ResourceStrings.Lookup(715575), 120)
                ' Slots 5, 6, 8 and 163 all pass 545. Slots 6, 8 and 163 are SD entries that share
                ' the second text 20279.
                Structure_List(5) = Custom_Structure.AddButtonText(_RangeType.GT0, ResourceStrings.Lookup(715604), ResourceStrings.Lookup(37082), 545, 1352)
                Structure_List(307) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(715633))
                Structure_List(6) = Custom_Structure.AddButtonText(_RangeType.SD, ResourceStrings.Lookup(715684), ResourceStrings.Lookup(20279), 545, 1353)
                Structure_List(302) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(715747))
                Structure_List(7) = Custom_Structure.AddButton(_ButtonType.List_42, ResourceStrings.Lookup(715806), ResourceStrings.Lookup(715827))
                ' The last two arguments move Indent up by 10 and Margin down by 10, so their sum
                ' stays the same. With Indent 20 and Margin 100, they become 30 and 90, and 30 +
                ' 90 still equals 120.
                Structure_List(8) = Custom_Structure.AddButtonText(_RangeType.SD, ResourceStrings.Lookup(715922), ResourceStrings.Lookup(20279), 545, 1354, "", 0, Custom_Structure.Indent + 10, Custom_Structure.Margin - 10)
                ' The next two entries use the same shifted offsets as slot 8 but are built while
                ' deactivated.
                Custom_Structure.Deactivate()
                Structure_List(9) = Custom_Structure.AddButtonText(_RangeType.Corr_GT0_LT1, ResourceStrings.Lookup(622394), ResourceStrings.Lookup(37082), 385, 1356, "", 0, Custom_Structure.Indent + 10, Custom_Structure.Margin - 10)
                Structure_List(163) = Custom_Structure.AddButtonText(_RangeType.SD, ResourceStrings.Lookup(715981), ResourceStrings.Lookup(20279), 545, 2110, "", 0, Custom_Structure.Indent + 10, Custom_Structure.Margin - 10)
                Custom_Structure.Activate()
                Custom_Structure.Add(185, 60)
                Structure_List(296) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563484))
                Structure_List(11) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                Structure_List(161) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Custom_Structure.Indent + 20)
                Structure_List(47) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Custom_Structure.Indent + 20)
                Structure_List(28) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                Custom_Structure.Deactivate()
                ' AddButton2 goes to slot 112 here, not slot 46 as in the other cases, so readers
                ' of the array must look up this slot per table.
                Structure_List(112) = Custom_Structure.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                Custom_Structure.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, Structure_List, Custom_Structure)
                Structure_List(90) = Custom_Structure.AddDefaultCheckBox()
                Structure_List(300) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563854))
                ' SetStart(245) comes after heading 300 and before its two ListBox buttons. Case
                ' 134 instead calls SetStart before its column offsets.
                Custom_Structure.SetStart(245)
                Structure_List(20) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                Structure_List(22) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(716054))
                Structure_List(301) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564143))
                Structure_List(13) = Custom_Structure.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddStandardRow runs with 544 and 150 before the Add(170, 150) that opens heading
                ' 18.
                LabelLayout.AddStandardRow(544, Structure_List, Custom_Structure, 150)
                Custom_Structure.Add(170, 150)
                Structure_List(18) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564322))

                Custom_Structure.SetBounds(90, 60)
                Structure_List(21) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                Structure_List(19) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564588))

                Custom_Structure.PushState()

                Custom_Structure.SetBounds(115, 140)
                Structure_List(150) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(616198), ResourceStrings.Lookup(564702))
                Structure_List(154) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                Structure_List(155) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Structure_List(157) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                Custom_Structure.PopState()
                Custom_Structure.SetRange(325, 110, 140)
                Structure_List(151) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716131), ResourceStrings.Lookup(716152))
                Structure_List(152) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716173), ResourceStrings.Lookup(716196))
                Structure_List(153) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716223), ResourceStrings.Lookup(716246))
                Structure_List(158) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716273), ResourceStrings.Lookup(622394))
            ' Slot 1 here holds a List_42 button, so BuildRow moves to slot 2.
            Case 132
                Tag = ResourceStrings.Lookup(608139)
                Structure_Size = 306
                ReDim Structure_List(Structure_Size)
                Custom_Structure.Add(218, 270, True)

                Structure_List(2) = Custom_Structure.BuildRow(0, 534, Custom_Structure.NormalizeSelection(ResourceStrings.Lookup(716294), ""), 150)
                Structure_List(302) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(716399))
                ' The button's second text joins a looked-up string with the NormalizeSelection
                ' result, in that order.
                Structure_List(1) = Custom_Structure.AddButton(_ButtonType.List_42, ResourceStrings.Lookup(716412), ResourceStrings.Lookup(716433) & Custom_Structure.NormalizeSelection(ResourceStrings.Lookup(716460), ""), 280)
                Structure_List(294) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(229646))

                Structure_List(123) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(716529), 1, 1343)
                Structure_List(38) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559349))
                Structure_List(39) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(301646))
                Structure_List(292) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559360))
                Structure_List(9) = Custom_Structure.AddButtonText(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Structure_List(8) = Custom_Structure.AddButtonText(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Structure_List(293) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(315051))
                ' Heading text 315051 is built twice, once into slot 293 while active and once
                ' into slot 40 while deactivated.
                Custom_Structure.Deactivate()
                Structure_List(40) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(315051))
                Custom_Structure.Activate()
                Structure_List(6) = Custom_Structure.AddButtonText(_RangeType.N_GE2, ResourceStrings.Lookup(716548), ResourceStrings.Lookup(716575), 541, 1340)
                Structure_List(7) = Custom_Structure.AddButtonText(_RangeType.AtLeastOne, ResourceStrings.Lookup(698517), ResourceStrings.Lookup(222935), 542, 1341)
                Structure_List(303) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(559948))
                Structure_List(305) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(716612))
                Structure_List(3) = Custom_Structure.AddButtonText(_RangeType.Prop01, ResourceStrings.Lookup(716643), ResourceStrings.Lookup(716706), 531, 1337)
                Structure_List(4) = Custom_Structure.AddButtonText(_RangeType.Prop01, ResourceStrings.Lookup(716717), ResourceStrings.Lookup(716778), 532, 1338)
                Structure_List(306) = Custom_Structure.BuildSubHeading(ResourceStrings.Lookup(716789))
                Structure_List(5) = Custom_Structure.AddButtonText(_RangeType.Int_1to100, ResourceStrings.Lookup(716812), ResourceStrings.Lookup(222935), 533, 1339)
                ' An extra section, Add(125, 150) with heading 301 and one combo box, sits before
                ' the usual Add(110, 60) options section.
                Custom_Structure.Add(125, 150)
                Structure_List(301) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(676221))
                Structure_List(10) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716865), ResourceStrings.Lookup(716898))
                Custom_Structure.Add(110, 60)
                Structure_List(295) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563484))
                Structure_List(11) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                Structure_List(161) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Custom_Structure.Indent + 20)
                Structure_List(47) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Custom_Structure.Indent + 20)
                Structure_List(28) = Custom_Structure.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                Custom_Structure.Deactivate()
                Structure_List(46) = Custom_Structure.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                Custom_Structure.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, Structure_List, Custom_Structure)
                Structure_List(90) = Custom_Structure.AddDefaultCheckBox()
                Structure_List(299) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(563854))
                Structure_List(20) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                Structure_List(22) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(716939))
                Structure_List(300) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564143))
                Structure_List(13) = Custom_Structure.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddStandardRow passes 160 as its last number here, and the following Add call
                ' also uses 160.
                LabelLayout.AddStandardRow(535, Structure_List, Custom_Structure, 160)
                Custom_Structure.Add(170, 160)
                Structure_List(18) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564322))

                Custom_Structure.SetBounds(90, 60)
                Structure_List(21) = Custom_Structure.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                Structure_List(19) = Custom_Structure.BuildHeading(ResourceStrings.Lookup(564588))

                Custom_Structure.PushState()

                ' Four combo boxes go inside the push/pop pair. Five follow SetRange(325, 130,
                ' 140), filling slots 150 to 155 and 157 to 159.
                Custom_Structure.SetBounds(95, 140)
                Structure_List(153) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(698438), ResourceStrings.Lookup(716548))
                Structure_List(154) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(698496), ResourceStrings.Lookup(716972))
                Structure_List(155) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Structure_List(157) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                Custom_Structure.PopState()
                Custom_Structure.SetRange(325, 130, 140)
                Structure_List(151) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(716999), ResourceStrings.Lookup(588680))
                Structure_List(152) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(717022), ResourceStrings.Lookup(632109))
                Structure_List(158) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(717043), ResourceStrings.Lookup(717064))
                Structure_List(150) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(717069), ResourceStrings.Lookup(717100))
                Structure_List(159) = Custom_Structure.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(717127), ResourceStrings.Lookup(717152))
        End Select

    End Sub
End Module
