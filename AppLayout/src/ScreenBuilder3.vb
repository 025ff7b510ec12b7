' Builds the field list for one of three numbered input screens: it sets a title, sizes a string
' array, and fills chosen slots of that array with the strings returned by calls on a layout state
' object. Only one Select Case arm runs. Each arm makes a fixed sequence of layout calls (Add,
' SetBounds, PushState/PopState, SetRange, Deactivate/Activate) mixed with control-building calls.
' It also hands the same array and state object to shared LabelLayout helpers, so slot numbers and
' call order carry meaning across those helpers. The caller reads back the title, the array bound
' and the array through the ByRef parameters.
Imports PASS_15

Module ScreenBuilder3
    ''' <summary>
    ''' pNumber selects the screen and is only read here. pTitle, pDetail and pVar are outputs. p is
    ''' passed ByRef, so the changes made through its methods and the helpers are visible to the
    ''' caller. A pNumber other than 131, 142 or 143 matches no Case, so all three outputs and p
    ''' stay exactly as the caller passed them.
    ''' </summary>
    Public Sub BuildFormFields(ByRef pNumber As Integer, ByRef pTitle As String, ByRef pDetail As Integer, ByRef pVar() As String, ByRef p As LabelLayout.PanelState)
        ' These locals are used only by case 143, which joins several looked-up pieces into one
        ' caption.
        Dim caption, part1, part2, part3, part4, part5 As String
        ' Each arm follows the same pattern: set the title, set the bound, ReDim the array, then
        ' fill its slots. An arm that writes to pVar before its ReDim would lose those writes.
        Select Case pNumber
            Case 131

                ' All three arms use the same title lookup; only the fields differ.
                pTitle = StringTable.Lookup(596287)
                ' pDetail is the upper bound of pVar, and every index written below must be at or
                ' under it. In this arm the largest index is 90 (the default check box slot), so
                ' 90 fits exactly.
                pDetail = 90
                ' ReDim without Preserve throws away whatever array the caller passed and creates
                ' slots 0 to pDetail, 91 here. Slot 0 and every slot no call writes to stay
                ' Nothing.
                ReDim pVar(pDetail)
                p.Add(165, 270, True)

                ' The text passed to BuildRow first goes through NormalizeSelection with an empty
                ' second argument. The same row-then-heading start opens all three arms.
                pVar(1) = p.BuildRow(2, 1909, _
                                p.NormalizeSelection(StringTable.Lookup(717191), ""), 150)
                pVar(37) = p.BuildHeading(StringTable.Lookup(717220))
                pVar(4) = p.CBO(Enums._ButtonType.ComboBox2, StringTable.Lookup(653584), StringTable.Lookup(301236), 1910, 1453, 110)
                pVar(32) = p.BuildHeading(StringTable.Lookup(315051))
                pVar(5) = p.RAN(Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(615785), 309, 3380)
                pVar(34) = p.BuildHeading(StringTable.Lookup(717251))
                pVar(6) = p.RAN(Enums._RangeType.Prop_GE0_LE1, StringTable.Lookup(717272), StringTable.Lookup(37082), 1563, 3377)
                pVar(31) = p.BuildHeading(StringTable.Lookup(676221))
                pVar(2) = p.RAN(Enums._RangeType.Prop01, StringTable.Lookup(717317), StringTable.Lookup(559426), 1562, 3379)
                pVar(33) = p.BuildHeading(StringTable.Lookup(717370))
                pVar(3) = p.RAN(Enums._RangeType.CL, StringTable.Lookup(717391), StringTable.Lookup(619847), 518, 2971)

                p.Add(155, 60, True)
                pVar(30) = p.BuildHeading(StringTable.Lookup(563484))
                pVar(11) = p.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(717426))
                pVar(16) = p.AddCheckBox(StringTable.Lookup(563607), 1, 2104, p.Indent + 20)
                pVar(10) = p.AddCheckBox(StringTable.Lookup(563638), 1, 1450, p.Indent + 20)
                pVar(28) = p.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(717445))
                ' Deactivate and Activate bracket exactly one control, so only slot 14 is built in
                ' the deactivated state. Dropping Activate would leave every later control in this
                ' arm in that state too.
                p.Deactivate()
                pVar(14) = p.CBO(Enums._ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                p.Activate()

                ' EntryScope is used as a value type: its fields are set right after Dim, without
                ' New. Slots 85, 86 and 87 lie inside the 0 to 90 bounds of pVar and are not
                ' written by any other line in this arm.
                Dim entryScope As LabelLayout.EntryScope
                entryScope.Slot102 = 85
                entryScope.Slot104 = 86
                entryScope.Slot107 = 87
                ' Only this arm passes an EntryScope. Arms 142 and 143 call the shorter form with
                ' a different SectionKind.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, entryScope, pVar, p)

                ' Slot 90 holds the default check box in all three arms, which is why every
                ' pDetail is at least 90.
                pVar(90) = p.AddDefaultCheckBox()
                pVar(29) = p.BuildHeading(StringTable.Lookup(563854))

                p.SetBounds(165, 60)
                pVar(20) = p.CBO(Enums._ButtonType.ComboBox2, StringTable.Lookup(717391), CStr(3), 234, 1040)
                pVar(22) = p.CBO(Enums._ButtonType.ComboBox2, StringTable.Lookup(717456), CStr(4), 234, 1040)

                pVar(26) = p.BuildHeading(StringTable.Lookup(564143))
                pVar(13) = p.TXT(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' AddStandardRow receives the whole array and the state, so any slots it fills
                ' must also fall within the bound set above.
                Call LabelLayout.AddStandardRow(1913, pVar, p, 150)
                p.Add(170, 170, True)
                pVar(18) = p.BuildHeading(StringTable.Lookup(564322))
                p.SetBounds(125, 60)
                pVar(21) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                pVar(19) = p.BuildHeading(StringTable.Lookup(564588))
                ' PushState and PopState bracket the SetBounds(115, 140) used for slots 38, 41 and
                ' 40. After PopState, SetRange sets different values for the last three combo
                ' boxes (39, 7 and 42). Moving a control across PopState puts it under the other
                ' settings.
                p.PushState()

                p.SetBounds(115, 140)
                pVar(38) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717544), StringTable.Lookup(717603))
                pVar(41) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717636), StringTable.Lookup(600791))
                pVar(40) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))

                p.PopState()

                p.SetRange(310, 105, 140)
                pVar(39) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717688), StringTable.Lookup(643508))
                pVar(7) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717711), StringTable.Lookup(717734))
                pVar(42) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(717763), StringTable.Lookup(615573))

            Case 142

                pTitle = StringTable.Lookup(596287)
                ' This arm's highest written slot is 302 (the first heading), and pDetail is one
                ' above it, giving slots 0 to 303.
                pDetail = 303
                ReDim pVar(pDetail)
                p.Add(170, 270, True)

                pVar(1) = p.BuildRow(6, 586, _
                                p.NormalizeSelection(StringTable.Lookup(717786), ""), 150)

                ' Headings here are stored in high slots (292 to 302) and data fields in low ones.
                ' The two groups never share an index.
                pVar(302) = p.BuildHeading(StringTable.Lookup(229646))
                pVar(7) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(717909), StringTable.Lookup(596462), 150)
                pVar(5) = p.AddCheckBox(StringTable.Lookup(717930), 0, 1443)
                pVar(38) = p.BuildHeading(StringTable.Lookup(559349))
                pVar(39) = p.BuildHeading(StringTable.Lookup(301646))

                pVar(292) = p.BuildHeading(StringTable.Lookup(559360))

                pVar(9) = p.RAN(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(585577), 1286, 2751)

                pVar(8) = p.RAN(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                pVar(293) = p.BuildHeading(StringTable.Lookup(315051))
                pVar(4) = p.RAN(Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(717951), 309, 1027)

                pVar(294) = p.BuildHeading(StringTable.Lookup(559948))

                pVar(6) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(718002), StringTable.Lookup(43642), 150)

                ' Both SD ranges share the same two numeric arguments, 591 and 1441 or 1442, and
                ' differ only in their text and final number.
                pVar(2) = p.RAN(Enums._RangeType.SD, StringTable.Lookup(718023), StringTable.Lookup(20279), 591, 1441)
                pVar(3) = p.RAN(Enums._RangeType.SD, StringTable.Lookup(718070), StringTable.Lookup(9032), 591, 1442)

                p.Add(185, 60)
                pVar(296) = p.BuildHeading(StringTable.Lookup(563484))

                pVar(11) = p.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                pVar(162) = p.AddCheckBox(StringTable.Lookup(563607), 1, 2104, p.Indent + 20)

                pVar(47) = p.AddCheckBox(StringTable.Lookup(563638), 1, 1450, p.Indent + 20)
                pVar(28) = p.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                ' As in case 131, one control (slot 46) is built between Deactivate and Activate.
                ' This one uses TXT with an empty default and a width-like last argument of 205.
                p.Deactivate()
                pVar(46) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                p.Activate()

                ' SectionKind.Standard is passed without an EntryScope, unlike the ScreenIds call
                ' in case 131.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, pVar, p)

                pVar(90) = p.AddDefaultCheckBox()
                pVar(300) = p.BuildHeading(StringTable.Lookup(563854))

                pVar(20) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                pVar(22) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(718123))

                pVar(301) = p.BuildHeading(StringTable.Lookup(564143))
                pVar(13) = p.TXT(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The row helper gets a different first number than in case 131 (587 against
                ' 1913), while the last argument of 150 is the same.
                Call LabelLayout.AddStandardRow(587, pVar, p, 150)
                p.Add(170, 150)
                pVar(18) = p.BuildHeading(StringTable.Lookup(564322))
                p.SetBounds(90, 60)
                pVar(21) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                pVar(19) = p.BuildHeading(StringTable.Lookup(564588))
                ' The saved state is restored at PopState, and SetRange(325, 105, 140) then places
                ' slots 151, 152, 157 and 158. Case 131 uses 310 there, which is the only
                ' difference in that call.
                p.PushState()

                p.SetBounds(115, 140)
                pVar(150) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718182), StringTable.Lookup(564702))
                pVar(155) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                pVar(153) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                pVar(156) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                p.PopState()

                p.SetRange(325, 105, 140)
                pVar(151) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718215), StringTable.Lookup(718238))
                pVar(152) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718267), StringTable.Lookup(718290))
                pVar(157) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718319), StringTable.Lookup(718342))
                pVar(158) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718369), StringTable.Lookup(718392))

            Case 143

                pTitle = StringTable.Lookup(596287)
                pDetail = 342
                ReDim pVar(pDetail)
                p.Add(170, 270, True)

                part1 = StringTable.Lookup(658285)
                part2 = StringTable.Lookup(658316)
                part3 = StringTable.Lookup(718419)
                part4 = StringTable.Lookup(718460)
                part5 = StringTable.Lookup(658429)
                ' The pieces are joined with the same separator lookup between each pair. Five
                ' parts give four separators, for example A, sep, B, sep, C, sep, D, sep, E, with
                ' no separator at either end.
                caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
                pVar(1) = p.BuildRow(4, 2084, _
                                p.NormalizeSelection(caption, ""), 150)

                pVar(302) = p.BuildHeading(StringTable.Lookup(229646))
                pVar(7) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(718501), StringTable.Lookup(596462), 150)

                pVar(38) = p.BuildHeading(StringTable.Lookup(559349))
                pVar(39) = p.BuildHeading(StringTable.Lookup(301646))

                pVar(292) = p.BuildHeading(StringTable.Lookup(559360))

                pVar(5) = p.RAN(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)

                pVar(4) = p.RAN(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)

                pVar(293) = p.BuildHeading(StringTable.Lookup(315051))

                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(718522)
                part3 = StringTable.Lookup(718557)
                part4 = StringTable.Lookup(718594)
                caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4

                ' The caption joins four parts with three separators and is appended after a fixed
                ' prefix lookup, so the prefix comes first and is not followed by a separator.
                pVar(313) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & caption, 325)

                ' Slots 8, 317 and 117 are three NGroup ranges with the same type text and the
                ' same 1794 argument. They differ only in their label and final number.
                pVar(8) = p.RAN(Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                pVar(317) = p.RAN(Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                pVar(117) = p.RAN(Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)

                pVar(118) = p.RAN(Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                pVar(329) = p.RAN(Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                pVar(330) = p.RAN(Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                caption = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5

                ' This second list repeats the structure of slot 313: the same prefix, then five
                ' joined parts. It starts a group (320 to 328) that reuses the labels of the first
                ' group.
                pVar(323) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & caption, 325)

                ' The labels and first numbers match slots 317 and 117 above, and only the slot
                ' and final number differ. Editing one group does not update the other.
                pVar(320) = p.RAN(Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                pVar(321) = p.RAN(Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                pVar(322) = p.RAN(Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                pVar(328) = p.RAN(Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                pVar(294) = p.BuildHeading(StringTable.Lookup(559948))

                pVar(6) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(718002), StringTable.Lookup(43642), 150)

                pVar(2) = p.RAN(Enums._RangeType.SD, StringTable.Lookup(718629), StringTable.Lookup(20279), 591, 1445)

                ' Each SD range is followed by one deactivated list box (slot 326 after slot 2,
                ' slot 327 after slot 3). Its default text is the same lookup as that SD range's
                ' label.
                p.Deactivate()
                pVar(326) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(718680), StringTable.Lookup(718629), 105)
                p.Activate()

                pVar(3) = p.RAN(Enums._RangeType.SD, StringTable.Lookup(718703), StringTable.Lookup(9032), 591, 1445)

                p.Deactivate()
                pVar(327) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(718754), StringTable.Lookup(718703), 105)
                p.Activate()

                p.Add(190, 60)

                pVar(296) = p.BuildHeading(StringTable.Lookup(563484))

                pVar(11) = p.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))

                pVar(162) = p.AddCheckBox(StringTable.Lookup(563607), 1, 2104, p.Indent + 20)

                pVar(47) = p.AddCheckBox(StringTable.Lookup(563638), 1, 1450, p.Indent + 20)

                pVar(28) = p.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
                p.Deactivate()

                pVar(46) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                p.Activate()

                ' SectionKind.Highlight is used here in place of Standard or ScreenIds. The call
                ' still comes after the check box group and before the default check box, in the
                ' same order as the other arms.
                Call LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, pVar, p)

                pVar(90) = p.AddDefaultCheckBox()
                pVar(300) = p.BuildHeading(StringTable.Lookup(563854))

                pVar(20) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))

                pVar(308) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))

                pVar(22) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(718123))

                pVar(145) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))

                pVar(331) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))

                pVar(342) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))

                pVar(301) = p.BuildHeading(StringTable.Lookup(564143))
                pVar(13) = p.TXT(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Only this arm uses AddRowWithOptions and passes a label style. The other arms
                ' call AddStandardRow with the same trailing 150.
                Call LabelLayout.AddRowWithOptions(596, pVar, p, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                p.Add(170, 150)
                pVar(18) = p.BuildHeading(StringTable.Lookup(564322))
                p.SetBounds(120, 60)

                pVar(21) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                pVar(310) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                pVar(311) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(718777))
                pVar(339) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
                pVar(340) = p.TXT(Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                pVar(19) = p.BuildHeading(StringTable.Lookup(564588))
                ' The six combo boxes from 150 to 338 share SetBounds(80, 140). After PopState,
                ' SetRange(325, 85, 140) sets the next six, down to slot 159, which is the last
                ' control this arm builds.
                p.PushState()

                p.SetBounds(80, 140)
                pVar(150) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718796), StringTable.Lookup(564702))
                pVar(336) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                pVar(155) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                pVar(156) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                pVar(337) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                pVar(338) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))

                p.PopState()

                p.SetRange(325, 85, 140)
                pVar(153) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                pVar(157) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                pVar(151) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718267), StringTable.Lookup(718827))
                pVar(152) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718850), StringTable.Lookup(718873))
                pVar(158) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718369), StringTable.Lookup(718896))
                pVar(159) = p.TXT(Enums._ButtonType.ComboBox2, StringTable.Lookup(718917), StringTable.Lookup(718940))

        End Select
    End Sub

End Module
