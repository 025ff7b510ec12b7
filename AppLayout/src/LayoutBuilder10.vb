' Fills one settings page for a numeric procedure id: it sets the page title, sizes the slot array
' and stores each built control, heading or check box at a fixed slot number. Every entry is
' produced by a method on the passed PanelState, with text taken from ResourceStrings.Lookup by
' numeric key, so the panel and the array are filled side by side in one call sequence. Only ids
' 291 and 296 are handled; each case runs top to bottom with no branches, and each case uses its
' own slot map. The panel calls are ordered, with Push/Pop and Activate/Deactivate pairs
' surrounding some groups of controls.
Imports System.Windows.Forms
Imports PASS_15

Friend Module LayoutBuilder10
    ''' <summary>
    ''' procedureId is only read. title, lastIndex and items are written only inside a matching
    ''' Case, so for any id other than 291 or 296 the caller gets back exactly the values it passed
    ''' in.
    ''' </summary>
    Public Sub BuildPageLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items As String(), ByRef panel As LabelLayout.PanelState)
        ' Scratch strings used to build delimited option lists. They are reassigned before every
        ' join and keep nothing between calls.
        Dim strJoined As String
        Dim str1 As String
        Dim str2 As String
        Dim str3 As String
        Dim str4 As String
        Dim str5 As String

        ' Both cases write many of the same slot numbers, but a slot does not always hold the same
        ' kind of entry: slot 161 is a list box in 291 and a heading in 296, and slot 167 is a
        ' heading in 291 and a list box in 296. Code that reads items must check which procedure
        ' id built it.
        Select Case procedureId
            Case 291
                title = ResourceStrings.Lookup(596287)
                lastIndex = 342

                ' A VB ReDim with an upper bound of 342 gives slots 0 to 342. The highest slot
                ' written below is 342, so that bound and lastIndex must grow together.
                ' ReDim without Preserve also discards whatever array the caller passed in. Slots
                ' that are never assigned, including 0 and most of the low numbers, stay Nothing,
                ' so readers of the array must allow for empty slots.
                ReDim items(lastIndex)

                ' This Add call comes before any Build or Add call that returns an entry for
                ' items, so every entry below is created after it.
                panel.Add(267, 270, True)
                str1 = ResourceStrings.Lookup(644046)
                str2 = ResourceStrings.Lookup(644065)
                str3 = ResourceStrings.Lookup(644082)
                ' The join places resource entry 34324 between consecutive parts: three parts give
                ' str1, separator, str2, separator, str3, which is two separators. The four-part
                ' join further down gives three.
                strJoined = str1 & ResourceStrings.Lookup(34324) & str2 & ResourceStrings.Lookup(34324) & str3
                ' The joined list is passed through NormalizeSelection with an empty second
                ' argument, and the result goes into BuildRow for slot 1.
                items(1) = panel.BuildRow(1, 1185, panel.NormalizeSelection(strJoined, ""), 150)
                ' Slots are written out of numeric order. The sequence of panel calls, not the
                ' slot number, sets the order in which the builders run, so moving a line changes
                ' that order even if its slot stays the same.
                items(189) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                items(7) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(644107), ResourceStrings.Lookup(596462), 100)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(167) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' AddRangeInput takes a range type, two looked-up strings and two integers. In
                ' both cases, calls with the same range type reuse the same first integer: 1794
                ' for NGroup and N_GE3, 1795 for Ratio_Alloc, 1877 for Percent.
                items(9) = panel.AddRangeInput(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeInput(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 1203, 1029)
                items(169) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                str1 = ResourceStrings.Lookup(630386)
                str2 = ResourceStrings.Lookup(644130)
                str3 = ResourceStrings.Lookup(644165)
                str4 = ResourceStrings.Lookup(644202)
                strJoined = str1 & ResourceStrings.Lookup(34324) & str2 & ResourceStrings.Lookup(34324) & str3 & ResourceStrings.Lookup(34324) & str4
                ' The list box text is resource 559614 followed directly by the four-part joined
                ' list, with no separator between them.
                items(313) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & strJoined, 325)
                items(6) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeInput(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeInput(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeInput(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                str1 = ResourceStrings.Lookup(630554)
                str3 = ResourceStrings.Lookup(630622)
                str4 = ResourceStrings.Lookup(630651)
                str5 = ResourceStrings.Lookup(630680)
                ' This list joins str1, str3, str4 and str5. str2 is not part of it, so its
                ' earlier value does not reach slot 323.
                strJoined = str1 & ResourceStrings.Lookup(34324) & str3 & ResourceStrings.Lookup(34324) & str4 & ResourceStrings.Lookup(34324) & str5
                items(323) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & strJoined, 325)
                ' Slots 320, 321, 322 and 328 reuse the label keys of slots 317, 117, 118 and 330
                ' from the group above. Only the last integer differs for the Ratio_Alloc entry
                ' (3285 against 3283) and the Percent entry (3287 against 3289).
                items(320) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeInput(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeInput(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                items(168) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                items(170) = panel.BuildSubHeading(ResourceStrings.Lookup(644237))
                ' In case 296, slots 3 and 4 hold Prop01 range inputs with different keys, so
                ' matching slot numbers do not mean matching inputs between the two cases.
                items(3) = panel.AddRangeInput(Enums._RangeType.NotEq0, ResourceStrings.Lookup(644278), ResourceStrings.Lookup(20279), 308, 2599)
                items(211) = panel.BuildSubHeading(ResourceStrings.Lookup(644317))
                items(2) = panel.AddRangeInput(Enums._RangeType.Int_1to100, ResourceStrings.Lookup(644360), ResourceStrings.Lookup(9032), 1193, 2598)
                items(171) = panel.BuildSubHeading(ResourceStrings.Lookup(644413))
                items(165) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(644454), ResourceStrings.Lookup(644477), 200)
                items(4) = panel.AddRangeInput(Enums._RangeType.SD, ResourceStrings.Lookup(644528), ResourceStrings.Lookup(20279), 308, 2601)
                items(5) = panel.AddRangeInput(Enums._RangeType.Corr_LT_AbsP5, ResourceStrings.Lookup(644609), ResourceStrings.Lookup(37075), 1192, 2600)
                ' The numbers 120 and 60 are also passed to SetBounds for the results list boxes
                ' further down.
                panel.Add(120, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' The fourth argument here is a looked-up string. Slots 163 and 47 pass a number
                ' in that position, so AddCheckBox is used with two argument forms.
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632596))
                ' These two check boxes pass panel.Indent + 20 instead of a resource string.
                ' That places them 20 beyond the current indent, under the check box in slot 11.
                items(163) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                ' Slot 112 is the only entry in this case added between Deactivate and Activate.
                ' It also passes an empty string as its third argument, with 0 and 205 after it.
                panel.Deactivate()
                items(112) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' LoadEntryValues receives the items array while it is still partly filled. Slots
                ' assigned after this line, such as 90, 300 and later, are still Nothing when it
                ' runs.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)
                ' AddDefaultCheckBox takes no arguments. Its result goes to slot 90 in both cases.
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' These list boxes omit the trailing number that earlier AddControl calls pass,
                ' for example 100, 200 or 325.
                items(20) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(599444))
                items(46) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(644654))
                items(162) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(644687))
                items(145) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                items(331) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                ' Slot 342 is the highest index written in this case and matches lastIndex.
                items(342) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' TextBox2 is called with three numbers (510, 0, 80), the longest AddControl
                ' argument list in this case.
                items(13) = panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' AddRowWithOptions gets the whole items array, so like LoadEntryValues it can see
                ' only the slots filled so far. Case 296 passes 2344 and 150 here instead of 1186
                ' and 170.
                LabelLayout.AddRowWithOptions(1186, items, panel, 170, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 170)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' Keep these calls in this order. SetBounds(120, 60) is in effect for slots 21, 22
                ' and 161, and StoreState runs before PopState. SetRange then applies to slots 339
                ' and 340, and RestoreStored comes only after both have been added.
                panel.PushState()
                panel.SetBounds(120, 60)
                items(21) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559391))
                items(22) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(644654))
                items(161) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(644687))
                panel.StoreState()
                panel.PopState()
                ' SetRange uses 270, the same number given as the second argument of the first
                ' panel.Add call in this case.
                panel.SetRange(270, 117, 60)
                items(339) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                items(340) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                panel.RestoreStored()
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' This Push/Pop pair surrounds six combo boxes under SetBounds(90, 140). Unlike
                ' the group above, nothing is stored or restored. After PopState, SetRange repeats
                ' 140 as its last argument.
                panel.PushState()
                panel.SetBounds(90, 140)
                items(150) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644716), ResourceStrings.Lookup(644743))
                items(336) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(152) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(153) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()
                panel.SetRange(310, 115, 140)
                items(158) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                items(159) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                ' Slots 155, 154, 156 and 157 here use keys partly different from the same slots
                ' in case 296. Case 296 also adds slot 160, which this case leaves Nothing.
                items(155) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644770), ResourceStrings.Lookup(644795))
                items(154) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644822), ResourceStrings.Lookup(644845))
                items(156) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644878), ResourceStrings.Lookup(644909))
                items(157) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644942), ResourceStrings.Lookup(644969))

            ' Uses the same title key and the same lastIndex as 291, so both cases produce arrays
            ' of 343 slots.
            Case 296
                title = ResourceStrings.Lookup(596287)
                lastIndex = 342

                ' In this case the highest slot written is also 342, at slot 342 below, so the
                ' shared bound still holds.
                ReDim items(lastIndex)

                ' This first Add call takes four arguments, including -2, while case 291 passes
                ' three.
                panel.Add(228, 270, -2, True)
                str1 = ResourceStrings.Lookup(645000)
                str2 = ResourceStrings.Lookup(645035)
                str3 = ResourceStrings.Lookup(645068)
                strJoined = str1 & ResourceStrings.Lookup(34324) & str2 & ResourceStrings.Lookup(34324) & str3
                items(1) = panel.BuildRow(1, 1208, panel.NormalizeSelection(strJoined, ""), 150)
                ' Slot 161 is a heading here, while in case 291 it is a results list box.
                items(161) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                items(10) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(645091), ResourceStrings.Lookup(645114), 200)
                items(7) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(644107), ResourceStrings.Lookup(596462), 100)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(200) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeInput(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeInput(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 1203, 1029)
                items(169) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                str1 = ResourceStrings.Lookup(630386)
                str2 = ResourceStrings.Lookup(644130)
                str3 = ResourceStrings.Lookup(644165)
                str4 = ResourceStrings.Lookup(644202)
                strJoined = str1 & ResourceStrings.Lookup(34324) & str2 & ResourceStrings.Lookup(34324) & str3 & ResourceStrings.Lookup(34324) & str4
                items(313) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & strJoined, 325)
                items(6) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeInput(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeInput(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeInput(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                str1 = ResourceStrings.Lookup(630554)
                str3 = ResourceStrings.Lookup(630622)
                str4 = ResourceStrings.Lookup(630651)
                str5 = ResourceStrings.Lookup(630680)
                strJoined = str1 & ResourceStrings.Lookup(34324) & str3 & ResourceStrings.Lookup(34324) & str4 & ResourceStrings.Lookup(34324) & str5
                items(323) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & strJoined, 325)
                items(320) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeInput(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeInput(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeInput(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                items(168) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' The tool button and the linked list box in slots 162 and 31 appear only in this
                ' case. AddLinkedControl takes a type, a string, three numbers, a second string
                ' and 110.
                items(162) = panel.AddToolButton(Enums._ToolButton.OddsRatio)
                items(31) = panel.AddLinkedControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2343, 3195, ResourceStrings.Lookup(645163), 110)
                items(170) = panel.BuildSubHeading(ResourceStrings.Lookup(549288))
                items(3) = panel.AddRangeInput(Enums._RangeType.Prop01, ResourceStrings.Lookup(585829), ResourceStrings.Lookup(622847), 444, 2606)
                items(326) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(645226), ResourceStrings.Lookup(585829), 130)
                panel.Activate()
                items(172) = panel.BuildSubHeading(ResourceStrings.Lookup(645249))
                items(14) = panel.AddRangeInput(Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(585998), ResourceStrings.Lookup(37096), 444, 2604)
                ' Slot 327 is added between Deactivate and Activate, the same pattern used for
                ' slot 112 further down.
                panel.Deactivate()
                items(327) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(645290), ResourceStrings.Lookup(645313), 130)
                panel.Activate()
                items(211) = panel.BuildSubHeading(ResourceStrings.Lookup(645354))
                items(4) = panel.AddRangeInput(Enums._RangeType.Prop01, ResourceStrings.Lookup(645411), ResourceStrings.Lookup(37082), 491, 2607)
                items(212) = panel.BuildSubHeading(ResourceStrings.Lookup(644317))
                items(2) = panel.AddRangeInput(Enums._RangeType.Int_1to100, ResourceStrings.Lookup(644360), ResourceStrings.Lookup(9032), 1193, 2598)
                items(171) = panel.BuildSubHeading(ResourceStrings.Lookup(644413))
                items(165) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(644454), ResourceStrings.Lookup(644477), 200)
                ' Same range type and numbers as slot 5 in case 291, but the second string key is
                ' 37082 instead of 37075.
                items(5) = panel.AddRangeInput(Enums._RangeType.Corr_LT_AbsP5, ResourceStrings.Lookup(644609), ResourceStrings.Lookup(37082), 1192, 2600)
                panel.Add(130, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632596))
                items(163) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' As in case 291, LoadEntryValues runs before slots 90, 300 and later are filled.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                items(20) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(599444))
                items(46) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(615465))
                ' Slots 164 and 167 are results list boxes only in this case. Slot 162, which is a
                ' list box in case 291, holds the tool button here.
                items(164) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(645482))
                items(167) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(644687))
                items(145) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                items(331) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                items(342) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                items(13) = panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddRowWithOptions(2344, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                ' Same arguments as the earlier Add(130, 60) in this case, placed before the
                ' results heading.
                panel.Add(130, 60)
                ' No Push/Pop or StoreState surrounds these six list boxes, unlike case 291, so
                ' they are added directly after the Add call above.
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                items(21) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559391))
                items(22) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(615465))
                items(26) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(645482))
                items(166) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(616177), ResourceStrings.Lookup(644687))
                items(339) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                items(340) = panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' PushState and PopState surround the six combo boxes added under SetBounds(90,
                ' 140). SetRange is called only after PopState.
                panel.PushState()
                panel.SetBounds(90, 140)
                items(150) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(645505), ResourceStrings.Lookup(644743))
                items(336) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(152) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(153) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()
                ' The first argument is 325 here and 310 in case 291. The other two numbers are
                ' the same in both cases.
                panel.SetRange(325, 115, 140)
                items(158) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                items(159) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                items(155) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(645532), ResourceStrings.Lookup(645557))
                items(156) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(645590), ResourceStrings.Lookup(645615))
                ' Slot 160 is written only in this case and stays Nothing when procedure id 291
                ' builds the page.
                items(160) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(645648), ResourceStrings.Lookup(645673))
                items(154) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644822), ResourceStrings.Lookup(644845))
                items(157) = panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(644942), ResourceStrings.Lookup(644969))

        End Select
    End Sub


End Module
