''' <summary>
''' Builds the caption and the array of label strings for one of three form pages, chosen by pageId,
''' and hands them back through ByRef parameters. Each case sizes the array, then makes a fixed
''' sequence of calls on the shared PanelState and stores each returned string in a fixed slot of
''' labels, with the text taken from StringTable.Lookup by numeric key. The calls on state mix
''' sizing steps (Add, SetBounds, SetRange), Deactivate/Activate toggles and one PushState/PopState
''' pair, so the order of calls, not the slot numbers, sets the sequence state receives. Cases 420
''' and 421 differ only in lookup keys and numeric ids, while case 422 adds extra slots and
''' controls.
''' </summary>
Friend Module FormLayoutBuilder
    ''' <summary>
    ''' caption, upperBound and labels are outputs written by each case; pageId is only read. state
    ''' is ByRef, so its changes reach the caller's variable even if PanelState is a value type.
    ''' </summary>
    Public Sub FillFormLayout(ByRef pageId As Integer, ByRef caption As String, ByRef upperBound As Integer, ByRef labels() As String, ByRef state As LabelLayout.PanelState)
        ' A pageId other than 420, 421 or 422 matches no case, so caption, upperBound and labels
        ' keep whatever the caller passed in and state is not touched.
        Select Case pageId
            Case 420
                caption = StringTable.Lookup(596287)
                ' upperBound is returned so the caller knows the highest valid slot; it must be at
                ' least the largest index written below (311 here).
                upperBound = 311
                ' ReDim without Preserve discards any earlier array, giving slots 0 to 311 (312
                ' elements). Slots not assigned below stay Nothing unless LoadEntryValues or
                ' AddStandardRow fill them; slot 0 is never written directly.
                ReDim labels(upperBound)
                ' The three-argument form with True is used only as the first state call of each
                ' case; later Add calls pass two values (185, 60 and 170, 170).
                state.Add(280, 270, True)
                ' NormalizeSelection runs on the looked-up text with an empty second argument
                ' before its result is passed to BuildRow. In 420 and 421 the first two BuildRow
                ' arguments are 2 and 2127/2128 with a final 300, while 422 passes 1, 2139 and
                ' 200.
                labels(1) = state.BuildRow(2, 2127, state.NormalizeSelection(StringTable.Lookup(725639), ""), 300)
                ' Slot numbers do not follow call order: 308 and 309 are filled before 304, and 1
                ' is filled first, so the array index cannot be used to work out the order in
                ' which state was called.
                labels(308) = state.BuildHeading(StringTable.Lookup(726946))
                labels(309) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(726999), StringTable.Lookup(727022))
                labels(304) = state.BuildHeading(StringTable.Lookup(722523))
                labels(306) = state.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(777039), StringTable.Lookup(727079), 140)
                labels(292) = state.BuildHeading(StringTable.Lookup(717370))
                ' The last two numbers of each AddRangeField are per-field ids; the final one is
                ' the value that changes between cases, for example 2195 here, 2196 in 421 and
                ' 2204 in 422.
                labels(3) = state.AddRangeField(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2195)
                labels(293) = state.BuildHeading(StringTable.Lookup(315051))
                labels(5) = state.AddRangeField(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                labels(294) = state.BuildHeading(StringTable.Lookup(676221))
                labels(2) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(725703), StringTable.Lookup(37068), 1562, 2972)
                ' Deactivate and Activate wrap exactly one call (slot 307 here, slot 144 further
                ' down), so only that control is created between the two toggles; moving another
                ' call inside the pair changes which controls are added in that state.
                state.Deactivate()
                labels(307) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(777062), StringTable.Lookup(559426), 1562, 2197)
                state.Activate()
                labels(305) = state.BuildHeading(StringTable.Lookup(649272))
                labels(6) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(648478), StringTable.Lookup(622847), 1563, 2199)
                labels(310) = state.BuildHeading(StringTable.Lookup(769604))
                labels(311) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(650392), StringTable.Lookup(647975), 1563, 2201)
                ' Starts the next block; from here the checkbox section builds slots 296, 11, 162,
                ' 47 and 28 in that order.
                state.Add(185, 60)
                labels(296) = state.BuildHeading(StringTable.Lookup(563484))
                labels(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                ' This AddCheckBox overload takes a number instead of a looked-up hint;
                ' state.Indent is read before the call, so the value passed is the indent current
                ' at that point plus 20.
                labels(162) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                state.Deactivate()
                ' Passes an empty hint string and 0, 205 as extra arguments, unlike the other
                ' ComboBox2 calls, which pass two looked-up strings.
                labels(144) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                state.Activate()
                ' The whole labels array and state are handed over, so LoadEntryValues may both
                ' write slots and change state; the AddDefaultCheckBox call that follows runs
                ' against whatever state it leaves.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, labels, state)
                labels(90) = state.AddDefaultCheckBox()
                labels(300) = state.BuildHeading(StringTable.Lookup(563854))
                ' SetBounds is called before each group of list or combo controls: 295, 60 here,
                ' then 125, 60 and 115, 145 further down.
                state.SetBounds(295, 60)
                labels(20) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                labels(22) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(777157))
                labels(301) = state.BuildHeading(StringTable.Lookup(564143))
                ' TextBox2 is the only control type here that takes three trailing numbers (510,
                ' 0, 80).
                labels(13) = state.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddStandardRow, like LoadEntryValues, receives the array and state and may fill
                ' slots itself; its first argument is the per-case id (2129 here, 2130 in 421,
                ' 2138 in 422).
                LabelLayout.AddStandardRow(2129, labels, state, 200)
                state.Add(170, 170)
                labels(18) = state.BuildHeading(StringTable.Lookup(564322))
                state.SetBounds(125, 60)
                labels(21) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                labels(19) = state.BuildHeading(StringTable.Lookup(564588))
                ' PushState and PopState must stay paired inside each case; the SetBounds(115,
                ' 145) and the three combos between them sit inside the pair.
                state.PushState()
                state.SetBounds(115, 145)
                labels(150) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777252), StringTable.Lookup(717603))
                labels(153) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                labels(152) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                state.PopState()
                ' After PopState, SetRange(310, 165, 150) sets up the second column of combos
                ' (slots 151, 154, 155).
                state.SetRange(310, 165, 150)
                labels(151) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777305), StringTable.Lookup(726028))
                labels(154) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777346), StringTable.Lookup(648478))
                labels(155) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777371), StringTable.Lookup(650392))
            ' Same call sequence as case 420, line for line, with only lookup keys and ids
            ' shifted, such as 2128 for 2127, 2196 for 2195 and 2130 for 2129; an edit to one of
            ' these two cases usually needs the same edit in the other.
            Case 421
                caption = StringTable.Lookup(596287)
                upperBound = 311
                ' Same size as case 420: indices 0 to 311.
                ReDim labels(upperBound)
                state.Add(280, 270, True)
                labels(1) = state.BuildRow(2, 2128, state.NormalizeSelection(StringTable.Lookup(725639), ""), 300)
                labels(308) = state.BuildHeading(StringTable.Lookup(726946))
                labels(309) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(726999), StringTable.Lookup(727022))
                labels(304) = state.BuildHeading(StringTable.Lookup(722523))
                labels(306) = state.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(777400), StringTable.Lookup(727079), 140)
                labels(292) = state.BuildHeading(StringTable.Lookup(717370))
                labels(3) = state.AddRangeField(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2196)
                labels(293) = state.BuildHeading(StringTable.Lookup(315051))
                labels(5) = state.AddRangeField(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                labels(294) = state.BuildHeading(StringTable.Lookup(676221))
                labels(2) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(725703), StringTable.Lookup(37068), 1562, 2972)
                state.Deactivate()
                labels(307) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(777423), StringTable.Lookup(559426), 1562, 2198)
                state.Activate()
                labels(305) = state.BuildHeading(StringTable.Lookup(649295))
                labels(6) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(648503), StringTable.Lookup(622847), 1563, 2200)
                labels(310) = state.BuildHeading(StringTable.Lookup(769604))
                labels(311) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(650392), StringTable.Lookup(647975), 1563, 2202)
                state.Add(185, 60)
                labels(296) = state.BuildHeading(StringTable.Lookup(563484))
                labels(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                labels(162) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                state.Deactivate()
                labels(144) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                state.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, labels, state)
                labels(90) = state.AddDefaultCheckBox()
                labels(300) = state.BuildHeading(StringTable.Lookup(563854))
                state.SetBounds(295, 60)
                labels(20) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                labels(22) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(777518))
                labels(301) = state.BuildHeading(StringTable.Lookup(564143))
                labels(13) = state.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(2130, labels, state, 200)
                state.Add(170, 170)
                labels(18) = state.BuildHeading(StringTable.Lookup(564322))
                state.SetBounds(125, 60)
                labels(21) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                labels(19) = state.BuildHeading(StringTable.Lookup(564588))
                state.PushState()
                state.SetBounds(115, 145)
                labels(150) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777613), StringTable.Lookup(717603))
                labels(153) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                labels(152) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                state.PopState()
                state.SetRange(310, 165, 150)
                labels(151) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777666), StringTable.Lookup(726028))
                labels(154) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777707), StringTable.Lookup(648503))
                labels(155) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777732), StringTable.Lookup(650392))
            ' Extends the 420/421 sequence: it adds slot 7 next to slot 6, slots 312 and 313 after
            ' the standard row, and slot 156 inside the pushed combo group.
            Case 422
                caption = StringTable.Lookup(596287)
                ' Raised to 313 because this case writes slots 312 and 313; keep upperBound in
                ' step with the largest index used, or those assignments fail at run time.
                upperBound = 313
                ReDim labels(upperBound)
                ' The first Add uses 250 where 420 and 421 use 280.
                state.Add(250, 270, True)
                labels(1) = state.BuildRow(1, 2139, state.NormalizeSelection(StringTable.Lookup(777761), ""), 200)
                labels(308) = state.BuildHeading(StringTable.Lookup(726946))
                labels(309) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(726999), StringTable.Lookup(727022))
                labels(304) = state.BuildHeading(StringTable.Lookup(722523))
                labels(306) = state.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(777808), StringTable.Lookup(727079), 140)
                labels(292) = state.BuildHeading(StringTable.Lookup(717370))
                labels(3) = state.AddRangeField(PASS_15.Enums._RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2204)
                labels(293) = state.BuildHeading(StringTable.Lookup(315051))
                labels(5) = state.AddRangeField(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                labels(294) = state.BuildHeading(StringTable.Lookup(676221))
                labels(2) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(725703), StringTable.Lookup(37068), 1562, 2972)
                state.Deactivate()
                labels(307) = state.AddRangeField(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(777831), StringTable.Lookup(559426), 1562, 2205)
                state.Activate()
                labels(305) = state.BuildHeading(StringTable.Lookup(549450))
                labels(6) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(648478), StringTable.Lookup(622847), 1563, 2199)
                ' Slot 7 reuses the hint key 622847 and the 1563 id of slot 6, but with its own
                ' text key and last id 2200.
                labels(7) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(648503), StringTable.Lookup(622847), 1563, 2200)
                labels(310) = state.BuildHeading(StringTable.Lookup(769604))
                labels(311) = state.AddRangeField(PASS_15.Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(650392), StringTable.Lookup(647975), 1563, 2206)
                state.Add(185, 60)
                labels(296) = state.BuildHeading(StringTable.Lookup(563484))
                labels(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                labels(162) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                state.Deactivate()
                labels(144) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                state.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, labels, state)
                labels(90) = state.AddDefaultCheckBox()
                labels(300) = state.BuildHeading(StringTable.Lookup(563854))
                state.SetBounds(295, 60)
                labels(20) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                labels(22) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(777892))
                labels(301) = state.BuildHeading(StringTable.Lookup(564143))
                labels(13) = state.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(2138, labels, state, 200)
                ' Slots 312 and 313 exist only on this page and are added before the Add(170, 170)
                ' block, so they belong to the same block as the standard row above.
                labels(312) = state.BuildHeading(StringTable.Lookup(777989))
                ' This ListBox passes three trailing numbers (270, 35, 160), unlike the other
                ' ListBox calls here, which pass none.
                labels(313) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(778038), StringTable.Lookup(778061), 270, 35, 160)
                state.Add(170, 170)
                labels(18) = state.BuildHeading(StringTable.Lookup(564322))
                state.SetBounds(125, 60)
                labels(21) = state.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                labels(19) = state.BuildHeading(StringTable.Lookup(564588))
                state.PushState()
                state.SetBounds(115, 145)
                labels(150) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(778112), StringTable.Lookup(717603))
                labels(153) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                ' Slot 156 takes the 777371/650392 pair that case 420 uses for slot 155; it is
                ' placed before slot 152, inside the Push/Pop pair.
                labels(156) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777371), StringTable.Lookup(650392))
                labels(152) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                state.PopState()
                state.SetRange(310, 165, 150)
                labels(151) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(778173), StringTable.Lookup(726028))
                labels(154) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777346), StringTable.Lookup(648478))
                ' Slot 155 takes the 777707/648503 pair that case 421 uses for slot 154, so this
                ' case's second column differs from both earlier cases.
                labels(155) = state.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(777707), StringTable.Lookup(648503))
        End Select
    End Sub
End Module
