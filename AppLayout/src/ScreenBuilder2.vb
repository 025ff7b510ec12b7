''' <summary>
''' Builds one of five input screens, chosen by screenId (69, 68, 67, 63 or 64), and returns its
''' caption, its highest slot index and an array of built items. Every piece of text comes from
''' StringTable.Lookup by numeric key. Every control comes from a PanelState method whose result is
''' stored at a fixed slot of items, so a control's slot, not its position in the call sequence,
''' identifies it. The panel carries layout state from call to call. Add, SetBounds, SetRange,
''' SetStart, PushState/PopState, SaveStart/RestoreStart, StoreState/RestoreStored and
''' Deactivate/Activate all change how later controls are added, so moving a call within a case
''' changes the result. LabelLayout.AddWideRow, AddStandardRow and LoadEntryValues take the items
''' array and the panel together with a record of slot values, and add their part at the point where
''' they are called.
''' </summary>
Module ScreenBuilder2
    ''' <summary>
    ''' All four parameters are ByRef. For a recognised id, the caller's caption, lastIndex and
    ''' items are replaced, and the caller sees the panel's state after every call, whether
    ''' PanelState is a class or a structure. ReDim without Preserve gives a fresh array of
    ''' lastIndex + 1 slots (0 to lastIndex) each time, so anything the caller passed in items is
    ''' discarded. Slots a case never assigns stay Nothing, and slot 0 is never assigned by any
    ''' case. An id outside the five handled ones leaves every argument exactly as passed.
    ''' </summary>
    Public Sub BuildScreen(ByRef screenId As Integer, ByRef caption As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' Only 69 and 68 are tested at this level; every other id drops to Case Else and the
        ' nested Select there. Each Case body is its own block scope. That is why ids, joined and
        ' plotRowBase can be declared again in later cases, and why none of them carries over from one
        ' screen to another.
        Select Case screenId

            ' Uses 451 slots (lastIndex 450, indices 0 to 450). The highest slot written is 430,
            ' so slots 431 to 450 are always Nothing for this screen.
            Case 69
                ' Cases 69, 68 and 67 all take their caption from key 596287, while 63 and 64 each
                ' use a key of their own.
                caption = StringTable.Lookup(596287) : lastIndex = 450 : ReDim items(lastIndex)
                Dim joined As String
                ' This is the only four-argument Add in the module. Later Add calls in this case,
                ' (185, 60) and (170, 290), mark where the following groups of controls begin in
                ' the call sequence.
                panel.Add(235, 310, -2, True)

                ' The four parts are declared once and reassigned twice below for other joined
                ' lists. Their values therefore carry from one list to the next unless
                ' overwritten.
                Dim part1 As String = StringTable.Lookup(596364) : Dim part2 As String = StringTable.Lookup(596383) : Dim part3 As String = StringTable.Lookup(596398) : Dim part4 As String = StringTable.Lookup(596398)
                ' The separator from key 34324 goes between each neighbouring pair, so four parts
                ' give three separators: part1, sep, part2, sep, part3, sep, part4.
                joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                ' The joined text is passed through NormalizeSelection before BuildRow receives
                ' it, with 1 and 1701 leading and 230 trailing.
                items(1) = panel.BuildRow(1, 1701, panel.NormalizeSelection(joined, ""), 230)
                items(303) = panel.BuildHeading(StringTable.Lookup(229646))
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596441), StringTable.Lookup(596462), 120)
                items(295) = panel.BuildHeading(StringTable.Lookup(559349))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                ' The Power input uses the same label, text and numbers (559391, 559404, 1286,
                ' 2747) as case 67. The Alpha input after it ends in 1029, where cases 68 and 67
                ' use 3109.
                items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                ' All four parts are reassigned here, so the second joined list keeps no piece of
                ' the first.
                part1 = StringTable.Lookup(596509) : part2 = StringTable.Lookup(596558) : part3 = StringTable.Lookup(596597) : part4 = StringTable.Lookup(596638)
                joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
                ' The joined list is appended to the text from key 559614. The same prefix and
                ' width 325 are used again for items(401).
                items(400) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & joined, 325)
                ' These three NGroup inputs share text key 2002 and the number 1794. They differ
                ' only in label and last argument (3282, 1064, 3284).
                items(406) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(417) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(596677), StringTable.Lookup(2002), 1794, 1064)
                items(397) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(596698), StringTable.Lookup(2002), 1794, 3284)
                items(398) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(429) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(430) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(596717), StringTable.Lookup(1997), 1877, 3289)
                ' Only three parts are reassigned and joined, giving two separators. part4 still
                ' holds its earlier value, but the join below does not read it.
                part1 = StringTable.Lookup(596762) : part2 = StringTable.Lookup(596781) : part3 = StringTable.Lookup(596790)
                joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3
                ' This builds the second list-plus-inputs group, parallel to items(400). The
                ' Ratio_Alloc and Percent inputs reuse the label and text keys of items(398) and
                ' items(430), but end in 3285 and 3287 rather than 3283 and 3289.
                items(401) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) & joined, 325)
                items(422) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(428) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(596717), StringTable.Lookup(1997), 1877, 3287)
                items(10) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596799), StringTable.Lookup(596820), 120)
                items(302) = panel.BuildSubHeading(StringTable.Lookup(596887))
                ' The two inputs under this sub-heading share text key 20279 and the number 339,
                ' and end in 2873 and 2874.
                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(596904), StringTable.Lookup(20279), 339, 2873)
                items(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times_FollowUp, StringTable.Lookup(596939), StringTable.Lookup(20279), 339, 2874)

                items(294) = panel.BuildHeading(StringTable.Lookup(287509))

                items(142) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival)
                ' joined is reused a third way: here it holds one normalized lookup, which is
                ' appended to the text of key 597495 for the List_42 control.
                joined = panel.NormalizeSelection(StringTable.Lookup(596982), "")
                items(33) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(597472), StringTable.Lookup(597495) & joined)

                items(115) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(597560), StringTable.Lookup(597581), 120)

                ' Four sub-heading pairs follow (100/106, 101/107, 102/108, 103/109). In each pair
                ' the first heading is added active and the second deactivated, followed by two
                ' active Prop range inputs. The first and third groups sit inside a
                ' PushState/PopState bracket; the second and fourth do not.
                panel.PushState()
                items(100) = panel.BuildSubHeading(StringTable.Lookup(597626))
                panel.Deactivate()
                items(106) = panel.BuildSubHeading(StringTable.Lookup(597731))
                panel.Activate()
                ' Both inputs in this group end in 346, 2867. The next groups use 2870, 2868 and
                ' 2871 in turn, with 346 kept throughout.
                items(2) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(597885), StringTable.Lookup(37082), 346, 2867)
                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(597924), StringTable.Lookup(597967), 346, 2867)
                panel.PopState()
                items(101) = panel.BuildSubHeading(StringTable.Lookup(597974))
                panel.Deactivate()
                items(107) = panel.BuildSubHeading(StringTable.Lookup(598077))
                panel.Activate()
                items(54) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(598229), StringTable.Lookup(598268), 346, 2870)
                items(55) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(598277), StringTable.Lookup(598320), 346, 2870)
                ' items(35) is the only HR_No1 input. It is added deactivated, between the second
                ' group's inputs and the next PushState.
                panel.Deactivate()
                items(35) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR_No1, StringTable.Lookup(598329), StringTable.Lookup(598268), 346, 2869)
                panel.Activate()
                panel.PushState()
                items(102) = panel.BuildSubHeading(StringTable.Lookup(598394))
                panel.Deactivate()
                items(108) = panel.BuildSubHeading(StringTable.Lookup(598495))
                panel.Activate()
                items(50) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(598610), StringTable.Lookup(37075), 346, 2868)
                items(51) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(598649), StringTable.Lookup(37075), 346, 2868)
                ' items(104) and items(105) are the deactivated labels closing the third and
                ' fourth groups; the second group ends with items(35) instead.
                panel.Deactivate()
                items(104) = panel.AddLabel(StringTable.Lookup(598692))
                panel.Activate()
                panel.PopState()
                items(103) = panel.BuildSubHeading(StringTable.Lookup(598888))
                panel.Deactivate()
                items(109) = panel.BuildSubHeading(StringTable.Lookup(598987))
                panel.Activate()
                items(56) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GT0_LE1, StringTable.Lookup(599100), StringTable.Lookup(37075), 346, 2871)
                items(57) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop_GT0_LE1, StringTable.Lookup(599139), StringTable.Lookup(37075), 346, 2871)
                panel.Deactivate()
                items(105) = panel.AddLabel(StringTable.Lookup(599182))
                panel.Activate()

                ' This begins the check-box block that every one of the five screens builds with
                ' the same keys (565304, 563607, 563638, 563712) and third arguments (1032, 2104,
                ' 1450, 1483). Only the slot numbers change between screens.
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' AddCheckBox is called with a lookup text as its fourth argument here and in
                ' items(28), and with a position, panel.Indent + 20, for items(5) and items(47).
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(599378))
                items(5) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()
                ' Every screen adds this deactivated ComboBox2 (key 599402, empty text, 0, 205).
                ' It goes to items(46) in cases 69, 68 and 67 and to items(112) in 63 and 64,
                ' where items(46) is a check box instead.
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' items(90) holds the default check box in all five cases. This is why no case
                ' uses a lastIndex below 90.
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' The bounds set here apply to the ListBox controls that follow. Cases 63 and 64
                ' use (255, 60) and (190, 60) at this point, and cases 68 and 67 set none.
                panel.SetBounds(300, 60)
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(599423), StringTable.Lookup(599444))
                items(31) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(559413))
                items(14) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(599475))


                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(599572), StringTable.Lookup(595685))
                items(32) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(599593))
                items(29) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(599608))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                ' The same TextBox2 call (564164, 564175, 510, 0, 80) appears in every screen, at
                ' items(13) in 69, 63 and 64 and at items(32) in 68 and 67.
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Six slots are set. The values 120, 121 and 73 to 76 are slot numbers not written
                ' by any other line in this case. Fields left unset keep the defaults of a new
                ' ControlIds.
                Dim ids As New LabelLayout.ControlIds
                ids.Slot100 = 120
                ids.Slot101 = 121
                ids.Slot50 = 73
                ids.Slot51 = 74
                ids.Slot54 = 75
                ids.Slot55 = 76
                ' AddWideRow receives the items array and the panel as they stand after items(13).
                ' Its row is therefore added after the text box and before the next Add.
                LabelLayout.AddWideRow(1703, ids, items, panel, 190)

                panel.Add(170, 290)

                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' SetBounds(60, 60) comes between the heading and the single ListBox items(21).
                ' Every screen has this heading, bounds and ListBox sequence, with bounds (90, 60)
                ' in the other four.
                panel.SetBounds(60, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(599661), StringTable.Lookup(559391))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' Up to SetRange, this stretch issues one PushState, SaveStart, a PopState,
                ' RestoreStart and a second PopState, in that order. Keep the sequence intact when
                ' adding combos to either group.
                panel.PushState()


                panel.SetBounds(145, 140)
                ' SetBounds(145, 140) is applied before SaveStart, so the start recorded there
                ' follows those bounds. Four combos, slots 151 to 154, are built before
                ' RestoreStart.
                panel.SaveStart()
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599682), StringTable.Lookup(599711))
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599758), StringTable.Lookup(599787))
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599832), StringTable.Lookup(599861))
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599902), StringTable.Lookup(599931))

                ' PopState is called before RestoreStart. Cases 63 and 64 keep the same order
                ' around their SaveStart pair.
                panel.PopState()
                panel.RestoreStart()

                ' Seven combos are added here: slots 162 to 166, then 155 and 156. Slot numbers
                ' are not in call order, so the array index says nothing about where a control
                ' sits.
                items(162) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599970), StringTable.Lookup(599999))
                items(163) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600044), StringTable.Lookup(600073))
                items(164) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600116), StringTable.Lookup(600145))
                items(165) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600184), StringTable.Lookup(600213))
                items(166) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600250), StringTable.Lookup(600275))

                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600302), StringTable.Lookup(600323))
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600350), StringTable.Lookup(600377))
                panel.PopState()
                ' The three SetRange values differ per screen: (335, 110, 140) here, (310, 60,
                ' 140) in 68, (340, 125, 140) in 67 and (350, 167, 115) in 63 and 64.
                panel.SetRange(335, 110, 140)

                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(13452))
                ' items(167) is added between items(157) and items(158), another case where slot
                ' order and call order part.
                items(167) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600429), StringTable.Lookup(599593))
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(600474))
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600489), StringTable.Lookup(559413))
                items(160) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600510), StringTable.Lookup(600531))
                items(161) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

            ' lastIndex 90 gives 91 slots. items(90) is the highest written, so the array is
            ' exactly large enough.
            Case 68
                caption = StringTable.Lookup(596287) : lastIndex = 90 : ReDim items(lastIndex)

                panel.Add(160, 270, True)
                ' This is the only BuildRow call whose first argument is 0. Its selection comes
                ' from a single normalized lookup, not a joined list.
                items(2) = panel.BuildRow(0, 1635, panel.NormalizeSelection(StringTable.Lookup(600542), ""), 110, 56)

                ' Only one PushState opens this stretch, yet PopState is called twice: once after
                ' the two 460-wide labels and once after items(1). items(13) and items(1) are
                ' built between the two.
                panel.PushState()

                items(36) = panel.AddLabel(StringTable.Lookup(600563), 460, -1, 0, 1)
                items(39) = panel.AddLabel(StringTable.Lookup(600616), 460, 19, 0, 1)
                panel.PopState()
                items(13) = panel.AddLabel(StringTable.Lookup(600649), 240, 10, 0, 220)
                Dim listText As String = StringTable.Lookup(600662)
                ' AddListControl takes twelve arguments here, with the normalized listText as the
                ' sixth. The later AddListControl calls in this case take five.
                items(1) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(600733), 0, 1916, 3383, panel.NormalizeSelection(listText, ""), 130, 292, 1, 0, 9, 0)

                panel.PopState()

                items(37) = panel.BuildHeading(StringTable.Lookup(559349))
                items(3) = panel.BuildHeading(StringTable.Lookup(559360))
                ' Power is built through AddPowerRange with its own label key. The text key and
                ' numbers (559404, 1286, 2747) are the same as the Power inputs of cases 69 and
                ' 67.
                items(4) = panel.AddPowerRange(StringTable.Lookup(600758), StringTable.Lookup(559404), 1286, 2747)
                items(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 3109)
                items(6) = panel.BuildHeading(StringTable.Lookup(315051))
                items(7) = panel.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(8390), 351, 3121)
                items(8) = panel.BuildHeading(StringTable.Lookup(600824))
                ' Four Corr_GT_P5 inputs share 1631 and end in 3117, 3118, 3384 and 3385. Slots 10
                ' and 18 are filled before 9 and 16.
                items(10) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_GT_P5, StringTable.Lookup(600907), StringTable.Lookup(600952), 1631, 3117)
                items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_GT_P5, StringTable.Lookup(600961), StringTable.Lookup(601004), 1631, 3118)
                items(33) = panel.BuildHeading(StringTable.Lookup(601013))
                items(18) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_GT_P5, StringTable.Lookup(601080), StringTable.Lookup(601121), 1631, 3384)
                items(16) = panel.AddRangeInput(PASS_15.Enums._RangeType.Corr_GT_P5, StringTable.Lookup(601130), StringTable.Lookup(601004), 1631, 3385)
                items(34) = panel.BuildHeading(StringTable.Lookup(601165))
                ' The GE0_LE1000 pair shares 1633 and text key 1976. The GEP5_LE2 pair below
                ' shares 1634 and key 20279.
                items(14) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0_LE1000, StringTable.Lookup(601258), StringTable.Lookup(1976), 1633, 3119)
                items(11) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0_LE1000, StringTable.Lookup(601299), StringTable.Lookup(1976), 1633, 3120)
                items(35) = panel.BuildHeading(StringTable.Lookup(601334))
                items(15) = panel.AddRangeInput(PASS_15.Enums._RangeType.GEP5_LE2, StringTable.Lookup(601395), StringTable.Lookup(20279), 1634, 3386)
                items(12) = panel.AddRangeInput(PASS_15.Enums._RangeType.GEP5_LE2, StringTable.Lookup(601436), StringTable.Lookup(20279), 1634, 3387)

                ' Cases 68 and 67 start their check-box block with Add(90, 60); cases 69, 63 and
                ' 64 use Add(185, 60).
                panel.Add(90, 60)
                items(38) = panel.BuildHeading(StringTable.Lookup(563484))
                items(30) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(601471))
                items(44) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' Only this screen calls LoadEntryValues. It sets three scope slots, 85 to 87,
                ' none of which is written elsewhere in this case. The call sits after the
                ' deactivated combo and before items(90), so its entries land between them.
                Dim scope As New LabelLayout.EntryScope
                scope.Slot102 = 85
                scope.Slot104 = 86
                scope.Slot107 = 87
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, scope, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(41) = panel.BuildHeading(StringTable.Lookup(563854))

                ' The five list controls share 234 and 1040 and differ in label and second
                ' argument (4, 2, 3, 3, 3).
                items(20) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
                items(27) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559413), 2, 234, 1040)
                items(29) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601486), 3, 234, 1040)
                items(19) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601495), 3, 234, 1040)
                items(22) = panel.AddListControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601500), 3, 234, 1040)

                items(42) = panel.BuildHeading(StringTable.Lookup(564143))
                items(32) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' These twelve slot values match case 67's, which adds Slot63 as well. None of 31,
                ' 66 to 69 or 73 to 79 is written directly in this case.
                Dim ids As New LabelLayout.ControlIds
                ids.Slot12 = 31
                ids.Slot15 = 66
                ids.Slot27 = 67
                ids.Slot50 = 68
                ids.Slot51 = 69
                ids.Slot52 = 73
                ids.Slot53 = 74
                ids.Slot54 = 75
                ids.Slot55 = 76
                ids.Slot60 = 77
                ids.Slot61 = 78
                ids.Slot62 = 79

                ' Case 67 calls AddStandardRow with 1630 and 170 where this case uses 1641 and
                ' 150.
                LabelLayout.AddStandardRow(1641, ids, items, panel, 150)

                ' This Add passes True as a third argument; case 67's matching Add(170, 170) does
                ' not.
                panel.Add(170, 170, True)
                items(45) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(48) = panel.BuildHeading(StringTable.Lookup(564588))

                ' The seven linked combos inside this PushState/PopState bracket all end in 1132
                ' and use SetBounds(78, 140). The six after SetRange share 1132 too.
                panel.PushState()
                panel.SetBounds(78, 140)
                items(50) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564702), StringTable.Lookup(601511), 1640, 1132)
                items(51) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601528), StringTable.Lookup(601539), 1636, 1132)
                items(52) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601548), StringTable.Lookup(601559), 1637, 1132)
                items(53) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601568), StringTable.Lookup(601575), 1638, 1132)
                items(54) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601580), StringTable.Lookup(601587), 1917, 1132)
                items(55) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601592), StringTable.Lookup(601599), 1639, 1132)
                items(56) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601604), StringTable.Lookup(327362), 1918, 1132)
                panel.PopState()

                panel.SetRange(310, 60, 140)

                items(57) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601611), StringTable.Lookup(315302), 1915, 1132)
                ' These three combos use the numbers 395, 396 and 397. Every other linked combo
                ' here uses a number in the 1600s or 1900s.
                items(58) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
                items(59) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600531), StringTable.Lookup(232473), 396, 1132)
                items(60) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
                items(61) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601616), StringTable.Lookup(601623), 1919, 1132)
                items(62) = panel.AddLinkedControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(601628), StringTable.Lookup(601635), 1920, 1132)

            ' Ids other than 69 and 68 reach this nested Select. It has no Case Else, so any id
            ' other than 67, 63 or 64 falls through with caption, lastIndex, items and panel
            ' untouched.
            Case Else

                Select Case screenId
                    'SURVIVAL
                    'Disease Progression/Overall Survival
                    Case 67
                        ' 91 slots; items(90) is the highest written for this screen.
                        caption = StringTable.Lookup(596287) : lastIndex = 90 : ReDim items(lastIndex)


                        panel.Add(210, 270, True)
                        ' BuildRow is called here with three arguments, and no width follows the
                        ' normalized selection.
                        items(2) = panel.BuildRow(1, 1620, panel.NormalizeSelection(StringTable.Lookup(601640), ""))
                        items(18) = panel.BuildHeading(StringTable.Lookup(229646))
                        items(16) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(601673), StringTable.Lookup(601696), 120)
                        items(37) = panel.BuildHeading(StringTable.Lookup(559349))
                        items(3) = panel.BuildHeading(StringTable.Lookup(559360))
                        items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                        items(5) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 3109)
                        items(6) = panel.BuildHeading(StringTable.Lookup(315051))
                        items(7) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(601720), StringTable.Lookup(601781), 351, 3110)
                        items(8) = panel.BuildHeading(StringTable.Lookup(559948))
                        items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(601806), StringTable.Lookup(601863), 1621, 3111)

                        ' The two radio buttons share group number 3115 and are added deactivated
                        ' after an active label. Their second arguments are 1 and 0, and their
                        ' last arguments 245 and 325.
                        items(33) = panel.AddLabel(StringTable.Lookup(601914))
                        panel.Deactivate()
                        items(34) = panel.AddRadioButton(StringTable.Lookup(601949), 1, 3115, StringTable.Lookup(602006), 245)
                        items(35) = panel.AddRadioButton(StringTable.Lookup(602017), 0, 3115, StringTable.Lookup(602076), 325)
                        panel.Activate()

                        items(11) = panel.AddRangeInput(PASS_15.Enums._RangeType.DoseSet, StringTable.Lookup(602087), StringTable.Lookup(326682), 1622, 3112)

                        panel.Deactivate()
                        ' items(12) is the one Unbounded input on this screen. It is bracketed by
                        ' Deactivate and Activate, so only it is added in that state.
                        items(12) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(602132), StringTable.Lookup(602147), 1629, 3116)
                        panel.Activate()

                        items(14) = panel.AddRangeInput(PASS_15.Enums._RangeType.GT1, StringTable.Lookup(602164), StringTable.Lookup(602211), 1623, 3113)

                        panel.Add(90, 60)
                        items(38) = panel.BuildHeading(StringTable.Lookup(563484))
                        items(30) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(601471))
                        items(44) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                        items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                        ' items(48) is a check box only this screen adds. It takes three
                        ' arguments, with no label text or position.
                        items(48) = panel.AddCheckBox(StringTable.Lookup(602234), 1, 1449)

                        items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                        panel.Deactivate()
                        items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                        panel.Activate()

                        items(90) = panel.AddDefaultCheckBox()
                        items(41) = panel.BuildHeading(StringTable.Lookup(563854))
                        items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                        items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(602280))
                        items(42) = panel.BuildHeading(StringTable.Lookup(564143))
                        items(32) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                        ' Slot names are not item indices here. items(62) and items(63) are
                        ' headings in this case, while Slot62 and Slot63 hold 79 and 84.
                        Dim ids As New LabelLayout.ControlIds

                        ids.Slot12 = 31
                        ids.Slot15 = 66
                        ids.Slot27 = 67
                        ids.Slot50 = 68
                        ids.Slot51 = 69
                        ids.Slot52 = 73
                        ids.Slot53 = 74
                        ids.Slot54 = 75
                        ids.Slot55 = 76
                        ids.Slot60 = 77
                        ids.Slot61 = 78
                        ids.Slot62 = 79
                        ids.Slot63 = 84
                        LabelLayout.AddStandardRow(1630, ids, items, panel, 170)

                        panel.Add(170, 170)

                        items(62) = panel.BuildHeading(StringTable.Lookup(564322))
                        panel.SetBounds(90, 60)
                        items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                        items(63) = panel.BuildHeading(StringTable.Lookup(564588))

                        ' After SetBounds(135, 140), four combos are added in the bracket (slots
                        ' 50, 53, 52, 54). Three more follow SetRange (55, 56, 51).
                        panel.PushState()
                        panel.SetBounds(135, 140)
                        items(50) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602303), StringTable.Lookup(564702))
                        items(53) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602336), StringTable.Lookup(602357))
                        items(52) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602398), StringTable.Lookup(602132))
                        items(54) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                        panel.PopState()
                        panel.SetRange(340, 125, 140)

                        items(55) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602429), StringTable.Lookup(600531))
                        items(56) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                        items(51) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602456), StringTable.Lookup(602483))

                    ' 365 slots. items(364) is written in the plot block at the end, so 364 is the
                    ' exact top. Any new slot above it needs lastIndex raised first, or the
                    ' assignment throws IndexOutOfRangeException.
                    Case 63
                        'Disease Free Survival
                        caption = StringTable.Lookup(602522) : lastIndex = 364 : ReDim items(lastIndex)

                        panel.Add(159, 270, True)
                        ' BuildRow takes four arguments here, with 2804 before the normalized
                        ' selection. Case 64 repeats this call unchanged.
                        items(1) = panel.BuildRow(1, 1330, 2804, panel.NormalizeSelection(StringTable.Lookup(602639), ""))
                        items(307) = panel.BuildHeading(StringTable.Lookup(602674))
                        items(163) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602697), StringTable.Lookup(559324), 120)
                        items(334) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602724), StringTable.Lookup(602753), 120)
                        items(292) = panel.BuildHeading(StringTable.Lookup(602792))

                        ' The same PushState, SaveStart, PopState, RestoreStart sequence as in
                        ' case 69 brackets the two 200-wide combos. items(8) then follows with
                        ' width 200 too.
                        panel.PushState()
                        panel.SaveStart()
                        items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602813), StringTable.Lookup(602882), 200)
                        items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602925), StringTable.Lookup(602992), 200)
                        panel.PopState()
                        panel.RestoreStart()
                        items(8) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(603035), StringTable.Lookup(603104), 200)
                        items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0, StringTable.Lookup(603149), StringTable.Lookup(1982), 1346, 2811)
                        items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                        items(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup_Small, StringTable.Lookup(603172), StringTable.Lookup(1979), 1332, 2808)

                        ' BuildItemList is given 20, and its result is kept at items(40), the same
                        ' slot case 64 uses.
                        items(40) = panel.BuildItemList(20)

                        ' The label sits at panel.Indent + 30. With an Indent of 15 that is 45.
                        items(350) = panel.AddLabel(StringTable.Lookup(603203), panel.Indent + 30)
                        panel.Add(250, 270, True)

                        items(294) = panel.BuildHeading(StringTable.Lookup(603399))
                        items(325) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(603486), StringTable.Lookup(603509))

                        ' Two inputs, 327 and 328, are built inside this bracket. Case 64 keeps
                        ' only the SD input 328 here, so items(327) stays Nothing on that screen.
                        panel.PushState()

                        items(324) = panel.BuildSubHeading(StringTable.Lookup(603663))

                        items(327) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(603782), StringTable.Lookup(1976), 1340, 2813)
                        items(328) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(603843), StringTable.Lookup(37068), 1341, 2814)

                        panel.PopState()

                        items(326) = panel.BuildSubHeading(StringTable.Lookup(603904))

                        items(2) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(604023), StringTable.Lookup(604066))
                        items(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604115), StringTable.Lookup(1976), 1340, 2816)

                        items(323) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(604158), StringTable.Lookup(23856), 1332, 2817)

                        items(332) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(604219), StringTable.Lookup(604242), 150)
                        items(333) = panel.BuildSubHeading(StringTable.Lookup(604317))

                        items(4) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(604408), StringTable.Lookup(604451))

                        items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604508), StringTable.Lookup(37068), 1340, 2820)


                        ' After the active sub-heading and label, items(321) is added deactivated
                        ' with a single position argument, 122.
                        items(305) = panel.BuildSubHeading(StringTable.Lookup(604559))
                        items(306) = panel.AddLabel(StringTable.Lookup(560545))
                        panel.Deactivate()

                        items(321) = panel.AddLabel(StringTable.Lookup(560566), 122)
                        panel.Activate()

                        ' Four pairs follow. Each pairs an active ListBox (65, 8, 40) with a
                        ' deactivated Unbounded range input that shares 2822 and the trailing "",
                        ' 205, 8, 116. Only the first input uses 1341 and key 37068; the other
                        ' three use 1347 and 20279.
                        items(168) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(604672), StringTable.Lookup(560810), 65, 8, 40)
                        panel.Deactivate()
                        items(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(37068), 1341, 2822, "", 205, 8, 116)
                        panel.Activate()
                        items(169) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(604695), StringTable.Lookup(560935), 65, 8, 40)
                        panel.Deactivate()
                        items(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 1347, 2822, "", 205, 8, 116)
                        panel.Activate()
                        items(170) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(604716), StringTable.Lookup(561060), 65, 8, 40)
                        panel.Deactivate()
                        items(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 1347, 2822, "", 205, 8, 116)
                        panel.Activate()
                        items(171) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(604737), StringTable.Lookup(604758), 65, 8, 40)
                        panel.Deactivate()
                        items(166) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 1347, 2822, "", 205, 8, 116)
                        panel.Activate()
                        panel.Add(205, 270)
                        items(303) = panel.BuildHeading(StringTable.Lookup(604862))

                        ' Three check-box groups follow, all with third argument 2823. The first
                        ' group passes no position, the second passes 210 and the third 420.
                        ' StoreState is taken after the first group, before the first PopState,
                        ' and RestoreStored is called only after the third group.
                        panel.PushState()
                        items(46) = panel.AddCheckBox(StringTable.Lookup(604873), 1, 2823)
                        items(175) = panel.AddCheckBox(StringTable.Lookup(604904), 1, 2823)
                        items(176) = panel.AddCheckBox(StringTable.Lookup(604915), 0, 2823)
                        panel.StoreState()
                        panel.PopState()


                        items(177) = panel.AddCheckBox(StringTable.Lookup(604948), 0, 2823, 210)
                        items(344) = panel.AddCheckBox(StringTable.Lookup(604967), 0, 2823, 210)
                        panel.PopState()

                        items(345) = panel.AddCheckBox(StringTable.Lookup(605008), 0, 2823, 420)
                        items(346) = panel.AddCheckBox(StringTable.Lookup(605017), 0, 2823, 420)
                        panel.RestoreStored()

                        items(347) = panel.BuildSubHeading(StringTable.Lookup(605048))
                        items(329) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(605095), StringTable.Lookup(605118), 170)
                        ' Both inputs are placed with panel.Indent + 10 and panel.Margin - 10.
                        ' Only the second is added deactivated.
                        items(330) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0, StringTable.Lookup(605203), StringTable.Lookup(605230), 1336, 2825, "", 0, panel.Indent + 10, panel.Margin - 10)
                        panel.Deactivate()
                        items(331) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(605237), StringTable.Lookup(605282), 1337, 2826, "", 0, panel.Indent + 10, panel.Margin - 10)

                        panel.Activate()

                        items(348) = panel.BuildSubHeading(StringTable.Lookup(605295))


                        ' The last two arguments place the three combos at 0, 175 and 310 with
                        ' widths 30, 30 and 40. Only the first is active; the next sub-heading
                        ' repeats the pattern with two combos.
                        items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605350), StringTable.Lookup(605377), 80, 0, 30)
                        panel.Deactivate()
                        items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605382), StringTable.Lookup(605405), 80, 175, 30)
                        items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605410), StringTable.Lookup(605433), 80, 310, 40)
                        panel.Activate()


                        items(349) = panel.BuildSubHeading(StringTable.Lookup(605442))

                        items(341) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605467), StringTable.Lookup(559710), 80, 0, 30)
                        panel.Deactivate()
                        items(343) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605496), StringTable.Lookup(605519), 80, 175, 30)
                        panel.Activate()
                        ' Add(250, 100) starts a short block of one heading and one combo,
                        ' items(45). Case 64 repeats it identically.
                        panel.Add(250, 100)
                        items(295) = panel.BuildHeading(StringTable.Lookup(563067))

                        items(45) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605524), StringTable.Lookup(605551))

                        panel.Add(185, 60)
                        items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                        items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(605624))
                        items(179) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                        items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                        ' items(173) is added with 0 as its second argument here, and with 1 in
                        ' case 64. items(351) follows at panel.Indent + 20.
                        items(173) = panel.AddCheckBox(StringTable.Lookup(605641), 0, 1032)
                        items(351) = panel.AddCheckBox(StringTable.Lookup(605704), 1, 1032, panel.Indent + 20)
                        items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                        panel.Deactivate()
                        items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                        panel.Activate()

                        items(90) = panel.AddDefaultCheckBox()
                        items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                        panel.SetBounds(255, 60)
                        items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(605768))
                        items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(605823))
                        items(335) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(605906))
                        items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(605237))
                        items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                        items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                        ' Case 64 opens this plot block with Add(170, 200), where this case uses
                        ' Add(170, 330).
                        panel.Add(170, 330)

                        items(298) = panel.BuildHeading(StringTable.Lookup(34281))
                        ' The first plot row is bracketed by PushState and PopState, with its
                        ' deactivated check box at a fixed 166. The second row, positioned from
                        ' plotRowBase, is built after the bracket closes.
                        panel.PushState()
                        items(12) = panel.AddCheckBox(StringTable.Lookup(605932), 1, 1033)
                        items(17) = panel.ScatterPlotButton()
                        panel.Deactivate()
                        items(25) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                        panel.Activate()
                        panel.PopState()
                        ' plotRowBase is the base offset for the second plot row. The check box gets 300 +
                        ' 20 = 320, the histogram button 300 + 43 = 343, and the deactivated box
                        ' 300 + 149 = 449. Changing plotRowBase moves all three together. The first row
                        ' uses a fixed 166 instead.
                        Dim plotRowBase As Integer = 300

                        items(178) = panel.AddCheckBox(StringTable.Lookup(605953), 1, 1033, plotRowBase + 20)
                        items(363) = panel.HistogramButton(plotRowBase + 43)
                        panel.Deactivate()
                        items(364) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, plotRowBase + 149)
                        panel.Activate()
                        items(290) = panel.BuildHeading(StringTable.Lookup(321322))

                        items(15) = panel.AddLabel(StringTable.Lookup(605984))
                        panel.Deactivate()
                        ' The deactivated label sits at panel.Indent + panel.Margin - 3. With
                        ' Indent 20 and Margin 40 that is 57.
                        items(27) = panel.AddLabel(StringTable.Lookup(606033), panel.Indent + panel.Margin - 3)
                        panel.Activate()
                        items(23) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606076), StringTable.Lookup(606099))
                        items(24) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(606152), StringTable.Lookup(606175))
                        items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                        panel.SetBounds(90, 60)
                        items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                        items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                        ' Six combos are built inside this bracket under SetBounds(195, 120), and
                        ' six more after SetRange(350, 167, 115).
                        panel.PushState()
                        panel.SetBounds(195, 120)
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                        items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606210), StringTable.Lookup(255454))
                        items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606233), StringTable.Lookup(606274))
                        items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606337), StringTable.Lookup(602882))
                        items(358) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606382), StringTable.Lookup(602992))
                        items(352) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606427), StringTable.Lookup(604115))
                        panel.PopState()
                        panel.SetRange(350, 167, 115)

                        items(353) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606452), StringTable.Lookup(604508))
                        items(354) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606477), StringTable.Lookup(605203))
                        items(357) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606500), StringTable.Lookup(605237))
                        items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606543), StringTable.Lookup(606584))
                        items(355) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606629), StringTable.Lookup(606666))
                        items(356) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606707), StringTable.Lookup(606748))

                    ' Follows case 63's layout with its own caption key and the same lastIndex of
                    ' 364. The shown differences are in the middle blocks: Add(270, 270, True),
                    ' fewer inputs, SetStart in place of the check-box state calls, and different
                    ' uses of slots 162, 164 and 352.
                    Case 64
                        'Disease Recurrence
                        caption = StringTable.Lookup(606799) : lastIndex = 364 : ReDim items(lastIndex)

                        panel.Add(159, 270, True)
                        items(1) = panel.BuildRow(1, 1330, 2804, panel.NormalizeSelection(StringTable.Lookup(602639), ""))
                        items(307) = panel.BuildHeading(StringTable.Lookup(602674))
                        items(163) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602697), StringTable.Lookup(559324), 120)
                        items(334) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602724), StringTable.Lookup(602753), 120)
                        items(292) = panel.BuildHeading(StringTable.Lookup(602792))

                        panel.PushState()
                        panel.SaveStart()
                        items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602813), StringTable.Lookup(602882), 200)
                        items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(602925), StringTable.Lookup(602992), 200)
                        panel.PopState()
                        panel.RestoreStart()
                        items(8) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(603035), StringTable.Lookup(603104), 200)
                        items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0, StringTable.Lookup(603149), StringTable.Lookup(1982), 1346, 2811)
                        items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                        items(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup_Small, StringTable.Lookup(603172), StringTable.Lookup(1979), 1332, 2808)

                        items(40) = panel.BuildItemList(20)

                        items(350) = panel.AddLabel(StringTable.Lookup(606916), panel.Indent + 30)
                        panel.Add(270, 270, True)

                        items(294) = panel.BuildHeading(StringTable.Lookup(603399))
                        ' This List_42 control takes a width of 230. Case 63's matching call takes
                        ' no width.
                        items(325) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(607100), StringTable.Lookup(607123), 230)

                        panel.PushState()

                        items(324) = panel.BuildSubHeading(StringTable.Lookup(607250))

                        items(328) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(603843), StringTable.Lookup(37068), 1341, 2814)

                        panel.PopState()

                        items(326) = panel.BuildSubHeading(StringTable.Lookup(607321))

                        ' Slots 162 and 164 hold active SD inputs on this screen. In case 63 the
                        ' same slots hold deactivated Unbounded inputs, so a slot number does not
                        ' mean the same control across screens.
                        items(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(607471), StringTable.Lookup(37068), 1341, 2833)

                        items(323) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE2, StringTable.Lookup(604158), StringTable.Lookup(23856), 1332, 2834)

                        items(333) = panel.BuildSubHeading(StringTable.Lookup(607558))
                        items(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, StringTable.Lookup(607625), StringTable.Lookup(607694), 1341, 2835)

                        items(303) = panel.BuildHeading(StringTable.Lookup(604862))

                        ' SetStart(200) replaces case 63's PushState/StoreState sequence. The
                        ' three check boxes all take 1 as their second argument and distinct third
                        ' arguments, 2836 to 2838.
                        panel.SetStart(200)
                        items(46) = panel.AddCheckBox(StringTable.Lookup(296439), 1, 2836)
                        items(175) = panel.AddCheckBox(StringTable.Lookup(327631), 1, 2837)
                        items(176) = panel.AddCheckBox(StringTable.Lookup(607703), 1, 2838)

                        ' items(352) is a List_42 control on this screen. This is why the last
                        ' combo column below has no slot 352, unlike case 63.
                        items(352) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(607754), StringTable.Lookup(607777), 130)

                        items(347) = panel.BuildSubHeading(StringTable.Lookup(607838))
                        ' SetStart(200) is called again after the sub-heading, before items(329).
                        panel.SetStart(200)

                        items(329) = panel.AddControl(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(607887), StringTable.Lookup(607910), 130)
                        items(330) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0, StringTable.Lookup(605203), StringTable.Lookup(605230), 1336, 2841)
                        items(331) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(607983), StringTable.Lookup(608008), 1337, 2842)

                        panel.Add(250, 100)
                        items(295) = panel.BuildHeading(StringTable.Lookup(563067))

                        items(45) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(605524), StringTable.Lookup(605551))

                        panel.Add(185, 60)
                        items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                        items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(605624))
                        items(179) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                        items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                        ' Second argument 1 here, where case 63 passes 0 for items(173).
                        items(173) = panel.AddCheckBox(StringTable.Lookup(605641), 1, 1032)
                        items(351) = panel.AddCheckBox(StringTable.Lookup(605704), 1, 1032, panel.Indent + 20)
                        items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))

                        panel.Deactivate()

                        items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                        panel.Activate()
                        items(90) = panel.AddDefaultCheckBox()
                        items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                        ' SetBounds(190, 60), and items(22) takes keys 565343 and 255415. Case 63
                        ' uses (255, 60) and keys 586836 and 605823.
                        panel.SetBounds(190, 60)
                        items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(605768))
                        items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(255415))
                        items(335) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(605906))
                        items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                        items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                        items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                        panel.Add(170, 200)

                        items(298) = panel.BuildHeading(StringTable.Lookup(34281))
                        panel.PushState()
                        items(12) = panel.AddCheckBox(StringTable.Lookup(605932), 1, 1033)
                        items(17) = panel.ScatterPlotButton()
                        panel.Deactivate()
                        items(25) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                        panel.Activate()
                        panel.PopState()
                        ' This value is independent of case 63's plotRowBase. Change both if the
                        ' two screens should keep the same plot-row offsets.
                        Dim plotRowBase As Integer = 300

                        items(178) = panel.AddCheckBox(StringTable.Lookup(605953), 1, 1033, plotRowBase + 20)
                        items(363) = panel.HistogramButton(plotRowBase + 43)
                        panel.Deactivate()
                        items(364) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, plotRowBase + 149)
                        panel.Activate()
                        items(290) = panel.BuildHeading(StringTable.Lookup(321322))

                        items(15) = panel.AddLabel(StringTable.Lookup(605984))
                        panel.Deactivate()
                        items(27) = panel.AddLabel(StringTable.Lookup(606033), panel.Indent + panel.Margin - 3)
                        panel.Activate()
                        items(23) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(608023), StringTable.Lookup(606099))
                        items(24) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(608046), StringTable.Lookup(606175))
                        items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                        panel.SetBounds(90, 60)
                        items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                        items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                        ' Five combos are built inside this bracket, with no items(352). After
                        ' SetRange, five more follow in the slot order 354, 357, 355, 353, 356.
                        panel.PushState()
                        panel.SetBounds(195, 120)
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                        items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606210), StringTable.Lookup(255454))
                        items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606233), StringTable.Lookup(606274))
                        items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606337), StringTable.Lookup(602882))
                        items(358) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606382), StringTable.Lookup(602992))
                        panel.PopState()
                        panel.SetRange(350, 167, 115)

                        items(354) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606477), StringTable.Lookup(605203))
                        items(357) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606500), StringTable.Lookup(605237))
                        items(355) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606629), StringTable.Lookup(606666))
                        items(353) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(608069), StringTable.Lookup(608102))
                        items(356) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(606707), StringTable.Lookup(606748))

                End Select
        End Select
    End Sub
End Module
