' Builds the layout for one of five screens, chosen by screenId 12 through 16. It sets a title,
' sizes the entries array, then makes a fixed sequence of builder calls on the shared panel and
' stores each returned string at a fixed slot of entries. Every call goes to the same panel object
' in order, so the order of calls is part of the layout. Moving a call moves it relative to every
' Add, SetBounds, SetRange, PushState/PopState and Deactivate/Activate around it. Labels come from
' ResourceStrings.Lookup by numeric key, and cases 14 and 15 join several lookups into one string
' before use.
Imports PASS_15

Module ScreenLayouts2
    ''' <summary>
    ''' All five arguments are ByRef. screenId is only read; title, upperBound and entries are
    ''' assigned and so become visible to the caller, and panel changes only through its own
    ''' methods. Slots that a case never assigns, including slot 0 in every case, stay Nothing after
    ''' the ReDim.
    ''' </summary>
    Public Sub BuildScreenLayout(ByRef screenId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef entries() As String, ByRef panel As LabelLayout.PanelState)
        ' These are scratch strings used only by cases 14 and 15. first to fifth hold single
        ' lookups, parts holds them interleaved with the Lookup(34324) string, and joined holds
        ' the result. Each is overwritten before it is read again, so no value carries from one
        ' built label to the next.
        Dim joined, first, second, third, fourth, fifth As String, parts() As String
        ' Only 12 through 16 are handled and there is no Case Else. Any other id returns with
        ' title, upperBound, entries and panel exactly as passed in, and entries is not resized.
        Select Case screenId
            ' Case 12 is the outline that cases 13 and 16 vary. It runs headings with their
            ' fields, then the checkbox block, list boxes, a text box, a standard row and two runs
            ' of combo boxes.
            Case 12
                title = ResourceStrings.Lookup(596287)
                ' upperBound must be at least the largest slot this case writes, or an assignment
                ' throws IndexOutOfRangeException. Here the largest is entries(307), so 307 is the
                ' tightest value, giving 308 slots, 0 through 307.
                upperBound = 307
                ' ReDim without Preserve replaces the caller's array with a new one whose elements
                ' are all Nothing. Slots skipped here therefore read back as Nothing, never as
                ' leftovers from a previously built screen.
                ReDim entries(upperBound)
                ' The opening Add of each case is the only Add call that passes True as a third
                ' argument; every later Add passes two values.
                panel.Add(247, 270, True)
                ' BuildRow receives the label after NormalizeSelection has processed it. The row
                ' goes to slot 1, the lowest slot any case assigns.
                entries(1) = panel.BuildRow(2, 1533, panel.NormalizeSelection(ResourceStrings.Lookup(725639), ""), 250)
                ' Slot numbers do not follow call order: 304 is written before 292, and 292 before
                ' 3. The index shows where a caller finds an entry, not when it was built.
                entries(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                entries(306) = panel.AddLabeledButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 1532, 2948, ResourceStrings.Lookup(725682), 120)
                entries(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                entries(3) = panel.AddRangeField(Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2952)
                entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                entries(5) = panel.AddRangeField(Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(696333), 309, 1027)
                entries(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                entries(2) = panel.AddRangeField(Enums._RangeType.GT0, ResourceStrings.Lookup(725703), ResourceStrings.Lookup(20279), 519, 2949)
                ' Deactivate and Activate bracket exactly one call, the second GT0 field at slot
                ' 307. That field alone is built while the panel is deactivated, and any call
                ' added inside the bracket would be built in the same state.
                panel.Deactivate()
                entries(307) = panel.AddRangeField(Enums._RangeType.GT0, ResourceStrings.Lookup(725780), ResourceStrings.Lookup(20279), 519, 2950)
                panel.Activate()
                entries(305) = panel.BuildHeading(ResourceStrings.Lookup(549505))
                ' The tool button is built before the SD field yet stored at slot 8, above the
                ' field's slot 6.
                entries(8) = panel.AddToolButton(Enums._ToolButton.StdDev)
                entries(6) = panel.AddRangeField(Enums._RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 519, 2951)
                ' From the heading below through AddDefaultCheckBox, all five cases repeat the
                ' same checkbox block. Per case, the second checkbox's slot changes (162 here, 161
                ' in cases 14 and 15), and so do the text keys passed to the first and fourth
                ' boxes.
                panel.Add(185, 60)
                entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                ' panel.Indent is read when this argument is evaluated, after the checkbox on the
                ' previous line has been added. The offset therefore builds on whatever indent
                ' that call leaves; for example, an Indent of 15 passes 35.
                entries(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()
                ' This is the same one-call Deactivate/Activate bracket, here around a ComboBox2
                ' stored at slot 112. Cases 14, 15 and 16 store the matching combo box at slot 144
                ' instead.
                entries(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' LoadEntryValues gets the array after slots 11, 162, 47, 28 and 112 are filled
                ' and before slot 90 and everything below it. Anything it reads from entries sees
                ' only that earlier part. Cases 12, 13 and 16 pass MasterPeriodID; cases 14 and 15
                ' pass MasterITPeriodID.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.MasterPeriodID, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' Each screen passes its own first value here: 275, 125, 185, 125 and 220 in cases
                ' 12 to 16, always with 60 as the second.
                panel.SetBounds(275, 60)
                entries(20) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507))
                entries(22) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(725857))
                entries(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' The TextBox2 field under heading 301 takes the same arguments and slot 13 in
                ' every case.
                entries(13) = panel.AddButton(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddStandardRow receives the whole entries array and the panel. Its id and last
                ' argument differ per screen: 1536 and 170 here, 1538 and 150 in case 13, 1564 and
                ' 170 in case 16. Cases 14 and 15 call AddRowWithOptions instead.
                LabelLayout.AddStandardRow(1536, entries, panel, 170)
                panel.Add(170, 180)
                entries(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(120, 60)
                entries(21) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(717507))
                entries(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' The combo boxes form two runs. The first sits between PushState and PopState
                ' with SetBounds(115, 140); the second follows PopState with SetRange(305, 165,
                ' 140). Moving a combo box across PopState moves it into the other run.
                panel.PushState()
                panel.SetBounds(115, 140)
                entries(150) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(725944), ResourceStrings.Lookup(717603))
                entries(153) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(723493), ResourceStrings.Lookup(255454))
                entries(152) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                panel.PopState()
                panel.SetRange(305, 165, 140)
                entries(151) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(725987), ResourceStrings.Lookup(726028))
                entries(154) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(723602), ResourceStrings.Lookup(658192))
            ' Case 13 follows case 12 but uses a List_42 button at slot 306, puts CL at slot 2 and
            ' an RE field at slot 3, and has no Deactivate-bracketed second field, no tool button
            ' and no SD field.
            Case 13
                title = ResourceStrings.Lookup(596287)
                ' upperBound stays 307 although the highest slot written here is 306, so slot 307
                ' remains Nothing.
                upperBound = 307
                ReDim entries(upperBound)
                panel.Add(185, 270, True)
                entries(1) = panel.BuildRow(2, 1537, panel.NormalizeSelection(ResourceStrings.Lookup(726083), ""), 150)
                entries(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                entries(306) = panel.AddButton(Enums._ButtonType.List_42, ResourceStrings.Lookup(726118), ResourceStrings.Lookup(722609), 120)
                entries(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                entries(2) = panel.AddRangeField(Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2936)
                entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                entries(5) = panel.AddRangeField(Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(726141), 309, 1027)
                entries(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                entries(3) = panel.AddRangeField(Enums._RangeType.RE, ResourceStrings.Lookup(726168), ResourceStrings.Lookup(37068), 1541, 2938)
                panel.Add(185, 60)
                entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                entries(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()
                entries(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.MasterPeriodID, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                panel.SetBounds(125, 60)
                entries(20) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(726199), ResourceStrings.Lookup(726220))
                entries(22) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(717507))
                entries(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                entries(13) = panel.AddButton(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1538, entries, panel, 150)
                panel.Add(170, 150)
                entries(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(110, 60)
                entries(21) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(726253), ResourceStrings.Lookup(726220))
                entries(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                panel.SetBounds(115, 140)
                entries(150) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726274), ResourceStrings.Lookup(717603))
                entries(153) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(723493), ResourceStrings.Lookup(255454))
                panel.PopState()
                ' This second run holds slots 152 and 151, whereas case 12 builds slot 152 in its
                ' first run. A slot number does not fix which run its combo box falls in.
                panel.SetRange(325, 115, 140)
                entries(152) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726317), ResourceStrings.Lookup(726168))
                entries(151) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
            ' Case 14 is the larger variant. It adds two groups of range fields under list boxes
            ' at 313 and 323, more list boxes under heading 300, and five combo boxes in the first
            ' run.
            Case 14
                title = ResourceStrings.Lookup(596287)
                ' The highest slot written is 342, the last list box under heading 300, so 342 is
                ' the smallest upperBound that avoids an out-of-range write.
                upperBound = 342
                ReDim entries(upperBound)
                panel.Add(255, 270, True)
                first = ResourceStrings.Lookup(725099)
                second = ResourceStrings.Lookup(291845)
                ' This joins two lookups with & rather than String.Concat. With first = A and
                ' second = B, joined is A, then the Lookup(34324) string, then B.
                joined = first & ResourceStrings.Lookup(34324) & second
                entries(1) = panel.BuildRow(1, 2085, panel.NormalizeSelection(joined, ""), 270)
                entries(302) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                entries(7) = panel.AddButton(Enums._ButtonType.List_42, ResourceStrings.Lookup(726346), ResourceStrings.Lookup(726369), 140)
                entries(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                entries(8) = panel.AddRangeField(Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2964)
                entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                first = ResourceStrings.Lookup(630386)
                second = ResourceStrings.Lookup(644130)
                third = ResourceStrings.Lookup(644165)
                fourth = ResourceStrings.Lookup(644202)
                ' parts interleaves four lookups with three copies of the Lookup(34324) string,
                ' seven elements in all. String.Concat joins them with nothing added, and joined
                ' is then appended to Lookup(559614) as the list box's second argument.
                parts = New String() {first, ResourceStrings.Lookup(34324), second, ResourceStrings.Lookup(34324), third, ResourceStrings.Lookup(34324), fourth}
                joined = String.Concat(parts)
                entries(313) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)
                ' Six range fields follow the list box at 313. Three are NGroup with id 1794 and
                ' key 2002, differing in their last ids (3282, 1064, 3284), two of which the
                ' second group reuses.
                entries(6) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                entries(317) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                entries(117) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                entries(118) = panel.AddRangeField(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                entries(329) = panel.AddRangeField(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                entries(330) = panel.AddRangeField(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                first = ResourceStrings.Lookup(630554)
                second = ResourceStrings.Lookup(630593)
                third = ResourceStrings.Lookup(630622)
                fourth = ResourceStrings.Lookup(630651)
                fifth = ResourceStrings.Lookup(630680)
                ' The same interleaving with five lookups gives nine elements, with four copies of
                ' the Lookup(34324) string.
                parts = New String() {first, ResourceStrings.Lookup(34324), second, ResourceStrings.Lookup(34324), third, ResourceStrings.Lookup(34324), fourth, ResourceStrings.Lookup(34324), fifth}
                joined = String.Concat(parts)
                entries(323) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & joined, 325)
                ' The second group drops the first NGroup and the N_GE3 field. Slots 320 and 321
                ' repeat the labels and last ids of 317 and 117, while 322 and 328 reuse the
                ' Ratio_Alloc and Percent labels with last ids 3285 and 3287.
                entries(320) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                entries(321) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                entries(322) = panel.AddRangeField(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                entries(328) = panel.AddRangeField(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                entries(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                entries(9) = panel.AddRangeField(Enums._RangeType.GT0, ResourceStrings.Lookup(725703), ResourceStrings.Lookup(20279), 519, 2965)
                ' This is the same single-field Deactivate/Activate bracket as in case 12, with
                ' its own label key and id 2966.
                panel.Deactivate()
                entries(307) = panel.AddRangeField(Enums._RangeType.GT0, ResourceStrings.Lookup(726420), ResourceStrings.Lookup(20279), 519, 2966)
                panel.Activate()
                entries(305) = panel.BuildHeading(ResourceStrings.Lookup(726503))
                entries(4) = panel.AddRangeField(Enums._RangeType.SD, ResourceStrings.Lookup(726576), ResourceStrings.Lookup(20279), 308, 2967)
                ' This SD_V1 field occupies slot 112, and the deactivated ComboBox2 below goes to
                ' slot 144. In cases 12 and 13 that combo box uses slot 112.
                entries(112) = panel.AddRangeField(Enums._RangeType.SD_V1, ResourceStrings.Lookup(726621), ResourceStrings.Lookup(323896), 1558, 2968)
                panel.Add(185, 60)
                entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                entries(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                entries(144) = panel.AddButton2(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.MasterITPeriodID, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                panel.SetBounds(185, 60)
                entries(20) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507))
                ' Six list boxes follow, three of them (slots 145, 46 and 342) sharing the
                ' Lookup(595632) label and differing only in their second key.
                entries(22) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(726666))
                entries(145) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724636))
                entries(46) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(726709))
                entries(342) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724781))
                entries(331) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                entries(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                entries(13) = panel.AddButton(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddRowWithOptions stands where cases 12, 13 and 16 call AddStandardRow, adding
                ' the LabelStyle.Setup option. Id 1554 and 160 are this screen's values.
                LabelLayout.AddRowWithOptions(1554, entries, panel, 160, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 190)
                entries(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' Unlike cases 12, 13 and 16, no SetBounds call sits between heading 18 and these
                ' list boxes. Slots 310 and 311 share the Lookup(564426) label.
                entries(21) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(717507))
                entries(310) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(643588))
                entries(311) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(724816))
                entries(339) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                entries(340) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                entries(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                ' The first run holds five combo boxes under SetBounds(70, 140); the run after
                ' PopState holds four.
                panel.SetBounds(70, 140)
                entries(336) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                entries(157) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(724837), ResourceStrings.Lookup(559696))
                entries(158) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(724862), ResourceStrings.Lookup(559703))
                entries(337) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                entries(338) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()
                panel.SetRange(290, 170, 140)
                entries(153) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726770), ResourceStrings.Lookup(726795))
                entries(154) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726828), ResourceStrings.Lookup(726853))
                entries(155) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                entries(159) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726886), ResourceStrings.Lookup(726028))
            ' Case 15 shares case 14's outline but uses a single RE field at slot 8 in place of
            ' the GT0 pair and the SD and SD_V1 fields. It also has fewer list boxes, its own row
            ' id 2086, and CL at slot 9.
            Case 15
                title = ResourceStrings.Lookup(596287)
                ' upperBound is 342 although the highest slot written is 340, so slots 341 and 342
                ' stay Nothing.
                upperBound = 342
                ReDim entries(upperBound)
                panel.Add(190, 270, True)
                first = ResourceStrings.Lookup(664893)
                second = ResourceStrings.Lookup(291845)
                third = ResourceStrings.Lookup(726927)
                ' Three lookups interleaved with two copies of the Lookup(34324) string make five
                ' elements.
                parts = New String() {first, ResourceStrings.Lookup(34324), second, ResourceStrings.Lookup(34324), third}
                joined = String.Concat(parts)
                entries(1) = panel.BuildRow(1, 2086, panel.NormalizeSelection(joined, ""), 150)
                entries(302) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                entries(7) = panel.AddButton(Enums._ButtonType.List_42, ResourceStrings.Lookup(726346), ResourceStrings.Lookup(722609), 140)
                entries(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                entries(9) = panel.AddRangeField(Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2970)
                entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' From here through slot 328, the calls match case 14's block exactly, including
                ' slots and ids, so both screens hold these fields at the same indices.
                first = ResourceStrings.Lookup(630386)
                second = ResourceStrings.Lookup(644130)
                third = ResourceStrings.Lookup(644165)
                fourth = ResourceStrings.Lookup(644202)
                parts = New String() {first, ResourceStrings.Lookup(34324), second, ResourceStrings.Lookup(34324), third, ResourceStrings.Lookup(34324), fourth}
                joined = String.Concat(parts)
                entries(313) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)
                entries(6) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                entries(317) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                entries(117) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                entries(118) = panel.AddRangeField(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                entries(329) = panel.AddRangeField(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                entries(330) = panel.AddRangeField(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                first = ResourceStrings.Lookup(630554)
                second = ResourceStrings.Lookup(630593)
                third = ResourceStrings.Lookup(630622)
                fourth = ResourceStrings.Lookup(630651)
                fifth = ResourceStrings.Lookup(630680)
                parts = New String() {first, ResourceStrings.Lookup(34324), second, ResourceStrings.Lookup(34324), third, ResourceStrings.Lookup(34324), fourth, ResourceStrings.Lookup(34324), fifth}
                joined = String.Concat(parts)
                entries(323) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & joined, 325)
                entries(320) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                entries(321) = panel.AddRangeField(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                entries(322) = panel.AddRangeField(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                entries(328) = panel.AddRangeField(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                entries(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' Slot 8 holds the CL field in case 14 but this RE field here; the CL field sits
                ' at slot 9 in this case.
                entries(8) = panel.AddRangeField(Enums._RangeType.RE, ResourceStrings.Lookup(726168), ResourceStrings.Lookup(37068), 1541, 2969)
                panel.Add(185, 60)
                entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                entries(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                entries(144) = panel.AddButton2(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.MasterITPeriodID, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                panel.SetBounds(125, 60)
                entries(20) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(726220))
                entries(145) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724636))
                entries(46) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(717507))
                entries(331) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                entries(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                entries(13) = panel.AddButton(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddRowWithOptions(1560, entries, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 150)
                entries(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                entries(21) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(717507))
                entries(310) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(726220))
                entries(339) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                entries(340) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                entries(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                ' The first run holds four combo boxes under SetBounds(40, 140). Slot 338, which
                ' case 14 builds in its first run, comes after PopState here.
                panel.SetBounds(40, 140)
                entries(336) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                entries(157) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(724837), ResourceStrings.Lookup(559696))
                entries(158) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(724862), ResourceStrings.Lookup(559703))
                entries(337) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                panel.PopState()
                panel.SetRange(270, 120, 140)
                entries(338) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                entries(155) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726317), ResourceStrings.Lookup(726168))
                entries(159) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
            ' Case 16 follows case 12's outline with an extra heading and list box at slots 308
            ' and 309. It uses Prop01 fields where case 12 uses GT0, and a Prop_GE0_LE1 field
            ' where case 12 has the tool button and SD field.
            Case 16
                title = ResourceStrings.Lookup(596287)
                ' Slot 309 is the highest written, so upperBound rises to 309 from the 307 used by
                ' case 12.
                upperBound = 309
                ReDim entries(upperBound)
                panel.Add(248, 270, True)
                entries(1) = panel.BuildRow(2, 1561, panel.NormalizeSelection(ResourceStrings.Lookup(725639), ""), 250)
                entries(308) = panel.BuildHeading(ResourceStrings.Lookup(726946))
                entries(309) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(726999), ResourceStrings.Lookup(727022))
                entries(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                entries(306) = panel.AddButton(Enums._ButtonType.List_42, ResourceStrings.Lookup(726346), ResourceStrings.Lookup(727079), 140)
                entries(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                entries(3) = panel.AddRangeField(Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2971)
                entries(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                entries(5) = panel.AddRangeField(Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(696333), 309, 1027)
                entries(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                entries(2) = panel.AddRangeField(Enums._RangeType.Prop01, ResourceStrings.Lookup(725703), ResourceStrings.Lookup(37068), 1562, 2972)
                ' Only the second Prop01 field, at slot 307, is built while the panel is
                ' deactivated.
                panel.Deactivate()
                entries(307) = panel.AddRangeField(Enums._RangeType.Prop01, ResourceStrings.Lookup(727130), ResourceStrings.Lookup(559426), 1562, 2973)
                panel.Activate()
                entries(305) = panel.BuildHeading(ResourceStrings.Lookup(717251))
                entries(6) = panel.AddRangeField(Enums._RangeType.Prop_GE0_LE1, ResourceStrings.Lookup(615573), ResourceStrings.Lookup(37082), 1563, 2974)
                panel.Add(185, 60)
                entries(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                entries(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                entries(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                entries(144) = panel.AddButton2(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.MasterPeriodID, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()
                entries(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                panel.SetBounds(220, 60)
                entries(20) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507))
                entries(22) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(727205))
                entries(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                entries(13) = panel.AddButton(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1564, entries, panel, 170)
                panel.Add(170, 170)
                entries(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(125, 60)
                entries(21) = panel.AddButton(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(717507))
                entries(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()
                ' The second SetBounds value is 145 here, where the other cases pass 140 at this
                ' point.
                panel.SetBounds(115, 145)
                entries(150) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717544), ResourceStrings.Lookup(717603))
                entries(153) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(723493), ResourceStrings.Lookup(255454))
                entries(152) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                panel.PopState()
                panel.SetRange(310, 165, 140)
                entries(151) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(727276), ResourceStrings.Lookup(726028))
                entries(154) = panel.AddButton(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717763), ResourceStrings.Lookup(615573))
        End Select
    End Sub
End Module
