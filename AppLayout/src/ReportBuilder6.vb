''' <summary>
''' Builds, for one numbered design, an ordered run of controls on a LabelLayout.PanelState and a
''' string array whose fixed slots keep what each builder call returns. The design number picks one
''' of three branches: 46 has its own straight sequence, while 51 to 53 and 55 to 57 each share one
''' sequence and switch per-design labels, sizes, item counts and help ids through nested Select
''' blocks. Add, PushState/PopState, Deactivate/Activate, SetBounds/SetRange and CurrentIndex calls
''' sit between the control calls, so the position of each call matters, while slot numbers only fix
''' where a result lands. ButtonLabelTable and LabelLayout helpers receive the same array and panel
''' partway through.
''' </summary>
Module ReportBuilder6
    ''' <summary>
    ''' Fills title, lastIndex and c_Control for the design number in designId, and adds the same
    ''' controls to m_eCBX in call order. Only 46, 51 to 53 and 55 to 57 have a Case. For any other
    ''' number nothing matches, so the three ByRef outputs keep whatever the caller passed in and
    ''' nothing is added to m_eCBX. designId is only read here, never assigned. A slot that a
    ''' design does not assign stays Nothing after the ReDim.
    ''' </summary>
    Sub BuildReport(ByRef designId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef c_Control() As String, ByRef m_eCBX As LabelLayout.PanelState)
        ' sText and sPart1 to sPart5 are scratch strings reused for unrelated texts within one
        ' branch. Each reuse must set every part that the next concatenation reads, because a part
        ' left over from an earlier group still holds its old text and would be joined in without
        ' any error.
        Dim sText As String
        Dim sPart1 As String
        Dim sPart2 As String
        Dim sPart3 As String
        Dim sPart4 As String
        Dim sPart5 As String
        Dim iLeft As Integer
        ' iHelpId is the first argument to LabelLayout.AddRowWithOptions. Design 46 sets it to the
        ' literal 1358. The other branches choose 1363, 1364 or 1365 in an inner Select, so 51 and
        ' 55 get the same value, as do 52 and 56, and 53 and 57.
        Dim iHelpId As Integer
        ' Only the five fields Slot50, Slot51, Slot53, Slot54 and Slot55 are assigned before uIds
        ' goes to AddRowWithOptions. Every branch gives them the same values, 56, 57, 65, 66 and
        ' 67, so a change to one of these values must be made in all three branches.
        Dim uIds As LabelLayout.ControlIds

        Select Case designId
            ' Design 46 runs one straight sequence with no inner Select. It is the only design
            ' that writes slots 2, 5 and 544. It leaves slots 530, 531 and 532 unwritten, and it
            ' is the only one that uses help id 1358.
            Case 46
                ' Every branch sets title from resource 558659, so the title does not tell designs
                ' apart. title and lastIndex are written before any control is built, so if a
                ' later call throws, a caller that passed plain variables already sees the new
                ' values in them.
                title = ResourceStrings.Lookup(558659)
                ' lastIndex is the upper bound of c_Control, not a count. ReDim c_Control(659)
                ' gives indices 0 to 659, which is 660 entries. 659 is also the highest slot
                ' written below, at c_Control(659). A new slot above 659 needs this number raised
                ' first, or the assignment throws IndexOutOfRangeException.
                lastIndex = 659
                ' ReDim without Preserve gives c_Control a new array and drops whatever the caller
                ' passed in, so no entries survive from an earlier call. Because the parameter is
                ' ByRef, the caller's variable refers to this new array after the call.
                ReDim c_Control(lastIndex)
                ' This is the first call on m_eCBX in the branch, made before any control. In the
                ' other branches the first argument varies per design: 220, 180 and 220 for 51 to
                ' 53, and 215, 180 and 225 for 55 to 57. The 270 and True stay the same
                ' everywhere.
                m_eCBX.Add(195, 270, True)
                sPart1 = ResourceStrings.Lookup(558829)
                sPart2 = ResourceStrings.Lookup(558952)
                sPart3 = ResourceStrings.Lookup(559073)
                ' The three parts are joined with the text of resource 34324 between each
                ' neighbouring pair, giving part1, separator, part2, separator, part3, which is
                ' two separators for three parts. The same kind of join, with four parts and three
                ' separators, builds the choice texts of slots 613 and 623 further down.
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3
                ' NormalizeSelection's result replaces sText before BuildRow uses it, so slot 1
                ' receives the normalized text and not the raw join. Every NormalizeSelection call
                ' in this file passes an empty string as its second argument.
                sText = m_eCBX.NormalizeSelection(sText, "")
                ' BuildRow's return fills slot 1. The literal arguments 1, 1149 and 260 and the
                ' joined resources are identical in all three branches.
                c_Control(1) = m_eCBX.BuildRow(1, 1149, sText, 260)
                ' Slots 88 and 89 are two labels built with the same 550, and with third arguments
                ' of -3 and 17, which are 20 apart. Design 46 uses resources 585487 and 585514.
                ' Designs 51 to 53 keep 585487 but use 587056 for slot 89. Designs 55 to 57 write
                ' neither slot, so both stay Nothing there.
                c_Control(88) = m_eCBX.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                c_Control(89) = m_eCBX.AddLabel(ResourceStrings.Lookup(585514), 550, 17, 0, 1)
                c_Control(303) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559110))
                ' Slot numbers are fixed positions in c_Control and do not follow creation order:
                ' slot 10 is built before slot 7, and slot 163 comes right after. Reordering these
                ' lines changes the order in which m_eCBX receives the controls, while each result
                ' still lands in the same slot. Renumbering a slot changes only where the result
                ' is stored.
                c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585537), ResourceStrings.Lookup(559172), 210)
                c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(585558), ResourceStrings.Lookup(559214), 165)
                c_Control(163) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559299), ResourceStrings.Lookup(559324), 120)
                c_Control(38) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559349))
                c_Control(292) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559360))
                ' Slots 9 and 8 are built with the same range type, resources and trailing numbers
                ' in every branch: 1286 and 239, then 908 and 241. Their label resources 559391
                ' and 559413 are used again as the choice texts of slots 20, 608, 21, 610, 157 and
                ' 154 further on.
                c_Control(9) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(585577), 1286, 239)
                c_Control(8) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 241)
                c_Control(293) = m_eCBX.BuildHeading(ResourceStrings.Lookup(315051))
                sPart1 = ResourceStrings.Lookup(559435)
                sPart2 = ResourceStrings.Lookup(559484)
                sPart3 = ResourceStrings.Lookup(559519)
                sPart4 = ResourceStrings.Lookup(559556)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4
                c_Control(613) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & sText, 325)
                ' This first group of six range inputs fills slots 6, 617, 117, 118, 629 and 630.
                ' In this file the fourth argument follows the range type: 1794 for NGroup and
                ' N_GE3, 1795 for Ratio_Alloc, and 1877 for Percent. The same six calls, with the
                ' same arguments, appear in every branch.
                c_Control(6) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                c_Control(617) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(117) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(118) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                c_Control(629) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                c_Control(630) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                ' Only sPart1, sPart3, sPart4 and sPart5 are reassigned here. sPart2 still holds
                ' resource 559484 from the earlier group, but the join that follows does not read
                ' it, so the text for slot 623 has four parts.
                sPart1 = ResourceStrings.Lookup(559799)
                sPart3 = ResourceStrings.Lookup(559838)
                sPart4 = ResourceStrings.Lookup(559867)
                sPart5 = ResourceStrings.Lookup(559896)
                ' With parts A, C, D and E and separator S, sText becomes A S C S D S E. The next
                ' call puts resource 559614 in front of it. Unlike slot 1, this text is not passed
                ' through NormalizeSelection.
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4 & ResourceStrings.Lookup(34324) & sPart5
                c_Control(623) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & sText, 325)
                ' Slots 620, 621 and 622 repeat the labels and the first numbers of slots 617, 117
                ' and 118 from the first group. Slots 620 and 621 also repeat the last numbers
                ' 1064 and 3284, while 622 ends in 3285 instead of 3283. Slot 628 mirrors slot 630
                ' but ends in 3287 instead of 3289.
                c_Control(620) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(621) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(622) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                c_Control(628) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                c_Control(294) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559948))
                ' Slot 527 gets the OddsRatio tool button in every branch, right after heading 294
                ' and before the per-design inputs.
                c_Control(527) = m_eCBX.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Slot 31 is written only for designs 46, 51 and 55. Design 46 passes 2326, 3173
                ' and resource 585607. Design 51 passes 2333, 3183 and 587252. Design 55 passes
                ' 2333, 3188 and 587252. In 52, 53, 56 and 57 slot 31 stays Nothing.
                c_Control(31) = m_eCBX.AddChoiceControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2326, 3173, ResourceStrings.Lookup(585607), 110)
                ' These five range inputs belong to design 46 alone: no other branch writes slots
                ' 2 or 5. Slot 161, which every branch writes, ends in 523 here but in 533 for 51
                ' to 57. Slots 4 and 5 share Ratio_NE1 and 1243 and differ in their resources and
                ' last number.
                c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(585829), ResourceStrings.Lookup(585884), 1240, 524)
                c_Control(2) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5_NE0, ResourceStrings.Lookup(585891), ResourceStrings.Lookup(37075), 1241, 528)
                c_Control(4) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(585946), ResourceStrings.Lookup(585991), 1243, 529)
                c_Control(5) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(585998), ResourceStrings.Lookup(586055), 1243, 530)
                c_Control(161) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 1240, 523)
                ' BuildItemList's argument differs by design: 5 for 46 and 53, and 10 for 51, 52
                ' and 55 to 57. In every design its result goes to slot 40.
                c_Control(40) = m_eCBX.BuildItemList(5)
                ' Slots 540 to 543 are label titles here and slot 544 is a plain label, all built
                ' in that order. In 51 to 57, slots 540 to 543 hold subheadings, labels or
                ' nothing, depending on the design.
                c_Control(540) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(586111))
                c_Control(541) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(586212))
                c_Control(542) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(586303))
                c_Control(543) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(586394))
                c_Control(544) = m_eCBX.AddLabel(ResourceStrings.Lookup(586540))
                ' This Add comes after the slot-40 item list and its labels and before heading
                ' 343. Designs 55 to 57 make the same three-argument call. Designs 51 to 53 pass
                ' an extra 0 before True.
                m_eCBX.Add(235, 130, True)
                c_Control(343) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                ' sText is reused: it now holds the normalized text of resource 561205, which is
                ' appended to resource 561394 to form the choice text of slot 326.
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(561205), "")
                c_Control(326) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561373), ResourceStrings.Lookup(561394) & sText)
                ' This PushState is matched by the PopState after slot 340, and slots 345 through
                ' 340 are built between the two. The same pairing encloses slots 49 to 51 and
                ' slots 150 to 638. Each PushState has exactly one PopState in the same branch, so
                ' a new call has to be placed deliberately inside or outside a pair.
                m_eCBX.PushState()
                c_Control(345) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(561473))
                c_Control(325) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561514), ResourceStrings.Lookup(561533), 60)
                c_Control(332) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561596), ResourceStrings.Lookup(561617), 170)
                ' Deactivate and Activate here bracket one control call, slot 333. Every such
                ' bracket in this file encloses a single control call, in two cases together with
                ' the NormalizeSelection that prepares its text. Each bracket closes with Activate
                ' before the next control, so a call added between them runs while deactivated.
                m_eCBX.Deactivate()
                ' Slots 333 and 340 share resource 561745 as their second text and the trailing
                ' numbers 75, 455 and 25. They are the only AddControl calls with those trailing
                ' arguments.
                c_Control(333) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561724), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                c_Control(336) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561750), ResourceStrings.Lookup(561771), 150)
                c_Control(328) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561852), ResourceStrings.Lookup(561873), 60)
                c_Control(339) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561940), ResourceStrings.Lookup(561961), 170)
                m_eCBX.Deactivate()
                c_Control(340) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(562066), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                ' After this PopState, subheading 346 and the controls that follow are built
                ' outside the pair opened before slot 345.
                m_eCBX.PopState()
                c_Control(346) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(562087))
                ' The choice text of slot 349 is resource 562149 followed by ButtonLayout's
                ' primary labels after NormalizeSelection. Slot 432 further down does the same
                ' with the secondary labels.
                c_Control(349) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562182), "")
                ' The fourth argument is the normalized resource 562182, computed inside the
                ' Deactivate bracket. Slot 433 further down repeats this form with resource 562651
                ' and 230 in place of 240.
                c_Control(330) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 240)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562391), "")
                c_Control(331) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562575), ResourceStrings.Lookup(562596) & sText, 170, 0, 170)
                ' PopulateButtons runs once slots 325 to 331 are filled. Arrays are reference
                ' types, so any element writes the helper makes appear in the caller's c_Control,
                ' and m_eCBX continues from whatever state the helper leaves.
                ButtonLabelTable.PopulateButtons(1, c_Control, m_eCBX)
                ' Add(140, 235) is identical in every branch, and the CurrentIndex decrement must
                ' follow it directly.
                m_eCBX.Add(140, 235)
                ' The current index of m_eCBX is lowered by one before heading 431 is built, so a
                ' value of 7 becomes 6. Moving this line, or the Add before it, changes the index
                ' that is in effect when slot 431 is built.
                m_eCBX.CurrentIndex = m_eCBX.CurrentIndex - 1
                c_Control(431) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                c_Control(432) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562651), "")
                c_Control(433) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 230)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562831), "")
                c_Control(435) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563003), ResourceStrings.Lookup(563024) & sText)
                ' PopulateButtonLabels follows slots 431 to 435, in the same way that
                ' PopulateButtons follows slots 325 to 331. Both calls receive 1 as their first
                ' argument in every branch.
                ButtonLabelTable.PopulateButtonLabels(1, c_Control, m_eCBX)
                ' Add(250, 100) is identical in all branches and opens the group of headings 295,
                ' 521 and 529.
                m_eCBX.Add(250, 100)
                c_Control(295) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563067))
                c_Control(45) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563124), ResourceStrings.Lookup(563153))
                c_Control(521) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563343))
                c_Control(335) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563410), ResourceStrings.Lookup(563439))
                c_Control(529) = m_eCBX.BuildHeading(ResourceStrings.Lookup(586613))
                c_Control(525) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(586656), ResourceStrings.Lookup(586677), 160)
                c_Control(526) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586754), ResourceStrings.Lookup(586779), 160)
                ' The second argument, 60, is the same in every branch. The first is 160 for
                ' design 46 and 145 for 51 to 57.
                m_eCBX.Add(160, 60)
                c_Control(296) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563484))
                ' Slots 11 and 307 pass a resource string as the fourth argument, slots 181, 47,
                ' 524 and 178 pass m_eCBX.Indent + 20, and slot 112 passes only three arguments.
                ' The argument types and count therefore pick different AddCheckBox forms.
                c_Control(11) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(563582))
                ' Indent is read at each call, so any change that a preceding call makes to it
                ' carries into this argument. For example, with Indent at 10 the value passed is
                ' 30.
                c_Control(181) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, m_eCBX.Indent + 20)
                c_Control(47) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, m_eCBX.Indent + 20)
                c_Control(524) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563671), 1, 1032, m_eCBX.Indent + 20)
                c_Control(112) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483)
                c_Control(307) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563759), 1, 1450, ResourceStrings.Lookup(563794))
                c_Control(178) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563805), 1, 1032, m_eCBX.Indent + 20)
                ' AddDefaultCheckBox takes no arguments. Its result fills slot 90 in every branch,
                ' after the seven checkboxes above.
                c_Control(90) = m_eCBX.AddDefaultCheckBox()
                c_Control(300) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563854))
                ' Slots 20 and 608 share label resource 563923 and differ only in their choice
                ' text, which reuses the labels of range inputs 9 and 8. In the other branches,
                ' slot 22 is the one entry in this group whose choice text changes per design, to
                ' 588425, 588458 or 588493.
                c_Control(20) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559391))
                c_Control(608) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(586857))
                c_Control(523) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(564046))
                c_Control(659) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(564110))
                c_Control(301) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564143))
                ' Slot 13 is the only TextBox2 slot. Every branch builds it with 510, 0 and 80,
                ' just before the row that AddRowWithOptions adds.
                c_Control(13) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' The five ControlIds values are set just before AddRowWithOptions reads them, and
                ' they are the same in every branch.
                uIds.Slot50 = 56
                uIds.Slot51 = 57
                uIds.Slot53 = 65
                uIds.Slot54 = 66
                uIds.Slot55 = 67
                iHelpId = 1358
                ' AddRowWithOptions receives the help id, uIds, the same array and panel, 150, and
                ' LabelStyle.Setup. Only the help id varies between branches, and the call always
                ' sits between slot 13 and Add(170, 150).
                LabelLayout.AddRowWithOptions(iHelpId, uIds, c_Control, m_eCBX, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                m_eCBX.Add(170, 150)
                c_Control(298) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564198))
                c_Control(522) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)
                ' iLeft is set to 250 here but is not read until after the PopState below, where
                ' it produces positions 270, 272 and 379 for slots 53, 54 and 55.
                iLeft = 250
                m_eCBX.PushState()
                ' Slots 49 to 51 use the literal positions 58 and 166 inside a PushState/PopState
                ' pair, whereas the matching slots 53 to 55 after it use offsets from iLeft. Slot
                ' 52 is not written in any branch.
                c_Control(49) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564266), 58)
                c_Control(50) = m_eCBX.GsScatterPlotButton()
                m_eCBX.Deactivate()
                ' Slots 51 and 55 are the only checkboxes built with 0 as the second argument. All
                ' others in this file pass 1.
                c_Control(51) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                m_eCBX.Activate()
                m_eCBX.PopState()
                iLeft = 250
                ' With iLeft at 250, the title is placed at 270, the scatter-plot button at 272
                ' and the checkbox at 379, which keeps the button 2 and the checkbox 109 to the
                ' right of the title. Changing iLeft moves all three together.
                c_Control(53) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564295), iLeft + 20)
                c_Control(54) = m_eCBX.GsScatterPlotButton(iLeft + 22)
                m_eCBX.Deactivate()
                c_Control(55) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, iLeft + 129)
                m_eCBX.Activate()
                ' This Add passes 160 and 60 for design 46, whereas 51 to 57 pass 115 and 60 at
                ' the same point.
                m_eCBX.Add(160, 60)
                c_Control(18) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564322))
                c_Control(21) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                c_Control(610) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(586857))
                c_Control(639) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                c_Control(640) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                c_Control(19) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564588))
                m_eCBX.PushState()
                ' SetBounds(80, 140) is called after PushState, so the eight combo boxes 150 to
                ' 638 are built under it, and PopState follows them.
                m_eCBX.SetBounds(80, 140)
                ' Several choice texts reuse earlier labels: slots 157 and 154 use resources
                ' 559391 and 559413 from range inputs 9 and 8, and slots 657, 658 and 637 use
                ' 559696, 559703 and 559710 from range inputs 617, 117 and 118.
                c_Control(150) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))
                c_Control(157) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                c_Control(154) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                c_Control(636) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                c_Control(657) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                c_Control(658) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                c_Control(637) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                c_Control(638) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                m_eCBX.PopState()
                ' SetRange is called after PopState and comes before slots 641 to 645. Designs 46
                ' and 51 to 53 pass 305, 45 and 140, while designs 55 to 57 pass 315, 70 and 140.
                m_eCBX.SetRange(305, 45, 140)
                ' Design 46 writes all five slots from 641 to 645. Designs 51 and 55 write 641 to
                ' 644 in their inner Select, and 52, 53, 56 and 57 write only 641 and 642, which
                ' leaves 643 and 644 Nothing for them. Every design writes slot 645.
                c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586910), ResourceStrings.Lookup(94125))
                c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586933), ResourceStrings.Lookup(586958))
                c_Control(643) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586965), ResourceStrings.Lookup(586990))
                c_Control(644) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586997), ResourceStrings.Lookup(587024))
                c_Control(645) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132))

            ' Designs 51, 52 and 53 share this branch. The nested Select Case blocks on
            ' designId pick the values that differ per design. The outer Case admits only these
            ' three numbers, and each inner Select lists all three, so exactly one arm of every
            ' inner block always runs. In particular, iHelpId is always set before
            ' AddRowWithOptions. A fourth number added to the outer Case also needs an arm in
            ' every inner Select. Without one, iHelpId stays at the Integer default of 0 and the
            ' slots written only in those arms stay Nothing.
            Case 51, 52, 53
                title = ResourceStrings.Lookup(558659)
                lastIndex = 659
                ReDim c_Control(lastIndex)
                ' The first m_eCBX call varies only in its first argument: 220 for 51 and 53, and
                ' 180 for 52.
                Select Case designId
                    Case 51
                        m_eCBX.Add(220, 270, True)
                    Case 52
                        m_eCBX.Add(180, 270, True)
                    Case 53
                        m_eCBX.Add(220, 270, True)
                End Select
                sPart1 = ResourceStrings.Lookup(558829)
                sPart2 = ResourceStrings.Lookup(558952)
                sPart3 = ResourceStrings.Lookup(559073)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3
                sText = m_eCBX.NormalizeSelection(sText, "")
                c_Control(1) = m_eCBX.BuildRow(1, 1149, sText, 260)
                c_Control(88) = m_eCBX.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                ' The label for slot 89 uses resource 587056 here, whereas design 46 uses 585514.
                ' Slot 88 is the same in both.
                c_Control(89) = m_eCBX.AddLabel(ResourceStrings.Lookup(587056), 550, 17, 0, 1)
                c_Control(303) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559110))
                Select Case designId
                    Case 51
                        ' Only the label resources of slots 10 and 7 change per design. The choice
                        ' resources 559172 and 587121 and the numbers 220 and 120 are shared by 51
                        ' to 53. Design 46 uses 585537 and 585558, choice 559214 for slot 7, and
                        ' the numbers 210 and 165.
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587083), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(587102), ResourceStrings.Lookup(587121), 120)
                    Case 52
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587176), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(587195), ResourceStrings.Lookup(587121), 120)
                    Case 53
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587214), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(587233), ResourceStrings.Lookup(587121), 120)
                End Select
                c_Control(163) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559299), ResourceStrings.Lookup(559324), 120)
                c_Control(38) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559349))
                c_Control(292) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559360))
                c_Control(9) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(585577), 1286, 239)
                c_Control(8) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 241)
                c_Control(293) = m_eCBX.BuildHeading(ResourceStrings.Lookup(315051))
                sPart1 = ResourceStrings.Lookup(559435)
                sPart2 = ResourceStrings.Lookup(559484)
                sPart3 = ResourceStrings.Lookup(559519)
                sPart4 = ResourceStrings.Lookup(559556)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4
                c_Control(613) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & sText, 325)
                c_Control(6) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                c_Control(617) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(117) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(118) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                c_Control(629) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                c_Control(630) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                sPart1 = ResourceStrings.Lookup(559799)
                sPart3 = ResourceStrings.Lookup(559838)
                sPart4 = ResourceStrings.Lookup(559867)
                sPart5 = ResourceStrings.Lookup(559896)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4 & ResourceStrings.Lookup(34324) & sPart5
                c_Control(623) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & sText, 325)
                c_Control(620) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(621) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(622) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                c_Control(628) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                c_Control(294) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559948))
                c_Control(527) = m_eCBX.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Design 51 writes slots 31, 540, 530, 3, 541, 531, 4, 40 and 542 using
                ' PDiff_Full_LEP5 and Prop01 inputs. Designs 52 and 53 skip slots 31, 540, 541 and
                ' 4, begin with a subheading in slot 531 and use Ratio_GT0 inputs. Only 53 writes
                ' slot 543.
                Select Case designId
                    Case 51
                        c_Control(31) = m_eCBX.AddChoiceControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2333, 3183, ResourceStrings.Lookup(587252), 110)
                        c_Control(540) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(587303))
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(587346), ResourceStrings.Lookup(587411), 1241, 537)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(587422), ResourceStrings.Lookup(1976), 1242, 538)
                        c_Control(541) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(587469))
                        c_Control(531) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(587508), ResourceStrings.Lookup(587577), 1240, 531)
                        c_Control(4) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(587586), ResourceStrings.Lookup(37082), 1240, 532)
                        c_Control(40) = m_eCBX.BuildItemList(10)
                        c_Control(542) = m_eCBX.AddLabel(ResourceStrings.Lookup(587637))
                    Case 52
                        ' Slot 531 holds a subheading for 52 and 53 but a Prop01 range input for
                        ' 51, so the kind of control in this slot depends on the design. The
                        ' second argument, 570, is passed to every subheading in slot 531.
                        c_Control(531) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(283216), 570)
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(587787), ResourceStrings.Lookup(585577), 1243, 546)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(587842), ResourceStrings.Lookup(37089), 1244, 547)
                        c_Control(40) = m_eCBX.BuildItemList(10)
                        c_Control(542) = m_eCBX.AddLabel(ResourceStrings.Lookup(587879))
                    Case 53
                        c_Control(531) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(588021), 570)
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(588044), ResourceStrings.Lookup(585577), 1243, 550)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(588111), ResourceStrings.Lookup(37089), 1244, 551)
                        c_Control(40) = m_eCBX.BuildItemList(5)
                        c_Control(542) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(588160))
                        c_Control(543) = m_eCBX.AddLabel(ResourceStrings.Lookup(588273))
                End Select
                ' Slot 532 is a subheading built only in 51 to 57; design 46 leaves it Nothing.
                ' Slot 161 then ends in 533 here, compared with 523 in design 46.
                c_Control(532) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(588386))
                c_Control(161) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 1240, 533)
                ' Unlike the matching calls for 46 and 55 to 57, this Add passes 0 before True.
                m_eCBX.Add(235, 130, 0, True)
                c_Control(343) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(561205), "")
                c_Control(326) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561373), ResourceStrings.Lookup(561394) & sText)
                m_eCBX.PushState()
                c_Control(345) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(561473))
                c_Control(325) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561514), ResourceStrings.Lookup(561533), 60)
                c_Control(332) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561596), ResourceStrings.Lookup(561617), 170)
                m_eCBX.Deactivate()
                c_Control(333) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561724), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                c_Control(336) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561750), ResourceStrings.Lookup(561771), 150)
                c_Control(328) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561852), ResourceStrings.Lookup(561873), 60)
                c_Control(339) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561940), ResourceStrings.Lookup(561961), 170)
                m_eCBX.Deactivate()
                c_Control(340) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(562066), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                m_eCBX.PopState()
                c_Control(346) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(562087))
                c_Control(349) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562182), "")
                c_Control(330) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 240)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562391), "")
                c_Control(331) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562575), ResourceStrings.Lookup(562596) & sText, 170, 0, 170)
                ButtonLabelTable.PopulateButtons(1, c_Control, m_eCBX)
                m_eCBX.Add(140, 235)
                m_eCBX.CurrentIndex = m_eCBX.CurrentIndex - 1
                c_Control(431) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                c_Control(432) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562651), "")
                c_Control(433) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 230)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562831), "")
                c_Control(435) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563003), ResourceStrings.Lookup(563024) & sText)
                ButtonLabelTable.PopulateButtonLabels(1, c_Control, m_eCBX)
                m_eCBX.Add(250, 100)
                c_Control(295) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563067))
                c_Control(45) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563124), ResourceStrings.Lookup(563153))
                c_Control(521) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563343))
                c_Control(335) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563410), ResourceStrings.Lookup(563439))
                c_Control(529) = m_eCBX.BuildHeading(ResourceStrings.Lookup(586613))
                c_Control(525) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(586656), ResourceStrings.Lookup(586677), 160)
                c_Control(526) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586754), ResourceStrings.Lookup(586779), 160)
                ' The first argument is 145 here and in 55 to 57, but 160 in design 46.
                m_eCBX.Add(145, 60)
                c_Control(296) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563484))
                c_Control(11) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(563582))
                c_Control(181) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, m_eCBX.Indent + 20)
                c_Control(47) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, m_eCBX.Indent + 20)
                c_Control(524) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563671), 1, 1032, m_eCBX.Indent + 20)
                c_Control(112) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483)
                c_Control(307) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563759), 1, 1450, ResourceStrings.Lookup(563794))
                c_Control(178) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563805), 1, 1032, m_eCBX.Indent + 20)
                c_Control(90) = m_eCBX.AddDefaultCheckBox()
                c_Control(300) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563854))
                c_Control(20) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559391))
                c_Control(608) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                ' Slot 22 is the one entry in this group that changes per design, and slot 611
                ' below uses the same three choice resources, so a new design needs a matching arm
                ' in both places.
                Select Case designId
                    Case 51
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588425))
                    Case 52
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588458))
                    Case 53
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588493))
                End Select
                c_Control(523) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(564046))
                c_Control(659) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(564110))
                c_Control(301) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564143))
                c_Control(13) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                uIds.Slot50 = 56
                uIds.Slot51 = 57
                uIds.Slot53 = 65
                uIds.Slot54 = 66
                uIds.Slot55 = 67
                Select Case designId
                    Case 51
                        iHelpId = 1363
                    Case 52
                        iHelpId = 1364
                    Case 53
                        iHelpId = 1365
                End Select
                LabelLayout.AddRowWithOptions(iHelpId, uIds, c_Control, m_eCBX, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                m_eCBX.Add(170, 150)
                c_Control(298) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564198))
                c_Control(522) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)
                iLeft = 250
                m_eCBX.PushState()
                c_Control(49) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564266), 58)
                c_Control(50) = m_eCBX.GsScatterPlotButton()
                m_eCBX.Deactivate()
                c_Control(51) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                m_eCBX.Activate()
                m_eCBX.PopState()
                iLeft = 250
                c_Control(53) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564295), iLeft + 20)
                c_Control(54) = m_eCBX.GsScatterPlotButton(iLeft + 22)
                m_eCBX.Deactivate()
                c_Control(55) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, iLeft + 129)
                m_eCBX.Activate()
                ' The first argument is 115 here and in 55 to 57, but 160 in design 46.
                m_eCBX.Add(115, 60)
                c_Control(18) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564322))
                c_Control(21) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                c_Control(610) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                Select Case designId
                    Case 51
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588425))
                    Case 52
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588458))
                    Case 53
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588493))
                End Select
                c_Control(639) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                c_Control(640) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                c_Control(19) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564588))
                m_eCBX.PushState()
                m_eCBX.SetBounds(80, 140)
                c_Control(150) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))
                c_Control(157) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                c_Control(154) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                c_Control(636) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                c_Control(657) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                c_Control(658) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                c_Control(637) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                c_Control(638) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                m_eCBX.PopState()
                m_eCBX.SetRange(305, 45, 140)
                ' Only design 51 writes slots 643 and 644. Designs 52 and 53 stop at 642, so those
                ' two slots stay Nothing for them. Slot 645 is written after the Select for all
                ' three designs.
                Select Case designId
                    Case 51
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588522), ResourceStrings.Lookup(588547))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588554), ResourceStrings.Lookup(586958))
                        c_Control(643) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588579), ResourceStrings.Lookup(588606))
                        c_Control(644) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588617), ResourceStrings.Lookup(588644))
                    Case 52
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588655), ResourceStrings.Lookup(588680))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588687), ResourceStrings.Lookup(586990))
                    Case 53
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588712), ResourceStrings.Lookup(588739))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588748), ResourceStrings.Lookup(587024))
                End Select
                c_Control(645) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132))

            ' Designs 55 to 57 follow the same sequence as 51 to 53, with these differences: no
            ' labels in slots 88 and 89, first Add widths of 215, 180 and 225, slot 31 ending in
            ' 3188, different range resources and numbers between 553 and 563, an item list of 10
            ' for all three, and SetRange(315, 70, 140). Every inner Select lists 55, 56 and 57,
            ' so exactly one arm runs and iHelpId is always set.
            Case 55, 56, 57
                title = ResourceStrings.Lookup(558659)
                lastIndex = 659
                ReDim c_Control(lastIndex)
                ' The first argument is 215 for 55, 180 for 56 and 225 for 57, with 270 and True
                ' unchanged.
                Select Case designId
                    Case 55
                        m_eCBX.Add(215, 270, True)
                    Case 56
                        m_eCBX.Add(180, 270, True)
                    Case 57
                        m_eCBX.Add(225, 270, True)
                End Select
                sText = ResourceStrings.Lookup(588775)
                sPart1 = ResourceStrings.Lookup(558829)
                sPart2 = ResourceStrings.Lookup(558952)
                sPart3 = ResourceStrings.Lookup(559073)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3
                sText = m_eCBX.NormalizeSelection(sText, "")
                ' The sText passed here is the normalized join built just above, so it matches
                ' slot 1 in the other branches.
                c_Control(1) = m_eCBX.BuildRow(1, 1149, sText, 260)
                c_Control(303) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559110))
                ' Slot 10 uses the same per-design label resources as 51 to 53, namely 587083,
                ' 587176 and 587214. Slot 7 uses its own resources, 589035, 589054 and 589073.
                Select Case designId
                    Case 55
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587083), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(589035), ResourceStrings.Lookup(587121), 120)
                    Case 56
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587176), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(589054), ResourceStrings.Lookup(587121), 120)
                    Case 57
                        c_Control(10) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(587214), ResourceStrings.Lookup(559172), 220)
                        c_Control(7) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(589073), ResourceStrings.Lookup(587121), 120)
                End Select
                c_Control(163) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559299), ResourceStrings.Lookup(559324), 120)
                c_Control(38) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559349))
                c_Control(292) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559360))
                c_Control(9) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(585577), 1286, 239)
                c_Control(8) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 908, 241)
                c_Control(293) = m_eCBX.BuildHeading(ResourceStrings.Lookup(315051))
                sPart1 = ResourceStrings.Lookup(559435)
                sPart2 = ResourceStrings.Lookup(559484)
                sPart3 = ResourceStrings.Lookup(559519)
                sPart4 = ResourceStrings.Lookup(559556)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart2 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4
                c_Control(613) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & sText, 325)
                c_Control(6) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                c_Control(617) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(117) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(118) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                c_Control(629) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                c_Control(630) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                sPart1 = ResourceStrings.Lookup(559799)
                sPart3 = ResourceStrings.Lookup(559838)
                sPart4 = ResourceStrings.Lookup(559867)
                sPart5 = ResourceStrings.Lookup(559896)
                sText = sPart1 & ResourceStrings.Lookup(34324) & sPart3 & ResourceStrings.Lookup(34324) & sPart4 & ResourceStrings.Lookup(34324) & sPart5
                c_Control(623) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559925), ResourceStrings.Lookup(559614) & sText, 325)
                c_Control(620) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                c_Control(621) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                c_Control(622) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                c_Control(628) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                c_Control(294) = m_eCBX.BuildHeading(ResourceStrings.Lookup(559948))
                c_Control(527) = m_eCBX.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Design 55 writes the same slots as 51, and 56 and 57 write the same slots as 52
                ' and 53, but most resource ids and the last range numbers differ. Slot 31 here
                ' ends in 3188 rather than 3183.
                Select Case designId
                    Case 55
                        c_Control(31) = m_eCBX.AddChoiceControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2333, 3188, ResourceStrings.Lookup(587252), 110)
                        c_Control(540) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(587303))
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(589092), ResourceStrings.Lookup(559426), 1241, 556)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(589155), ResourceStrings.Lookup(589218), 1242, 557)
                        ' Design 55 passes 570 to this subheading, whereas design 51 builds slot
                        ' 541 from the text alone.
                        c_Control(541) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(587469), 570)
                        c_Control(531) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(589227), ResourceStrings.Lookup(589286), 1240, 553)
                        c_Control(4) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(589295), ResourceStrings.Lookup(585884), 1240, 554)
                        c_Control(40) = m_eCBX.BuildItemList(10)
                        c_Control(542) = m_eCBX.AddLabel(ResourceStrings.Lookup(587637))
                    Case 56
                        c_Control(531) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(283216), 570)
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589354), ResourceStrings.Lookup(589403), 1243, 559)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589410), ResourceStrings.Lookup(586055), 1244, 560)
                        c_Control(40) = m_eCBX.BuildItemList(10)
                        c_Control(542) = m_eCBX.AddLabel(ResourceStrings.Lookup(587879))
                    Case 57
                        c_Control(531) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(588021), 570)
                        c_Control(530) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589459), ResourceStrings.Lookup(589520), 1243, 562)
                        c_Control(3) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589527), ResourceStrings.Lookup(37096), 1244, 563)
                        ' Design 57 builds an item list of 10, where design 53 builds one of 5.
                        c_Control(40) = m_eCBX.BuildItemList(10)
                        c_Control(542) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(588160))
                        c_Control(543) = m_eCBX.AddLabel(ResourceStrings.Lookup(588273))
                End Select
                c_Control(532) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(588386))
                c_Control(161) = m_eCBX.AddRangeInput(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 1240, 533)
                ' This Add uses the three-argument form, like design 46, and has no extra 0.
                m_eCBX.Add(235, 130, True)
                c_Control(343) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(561205), "")
                c_Control(326) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561373), ResourceStrings.Lookup(561394) & sText)
                m_eCBX.PushState()
                c_Control(345) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(561473))
                c_Control(325) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561514), ResourceStrings.Lookup(561533), 60)
                c_Control(332) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561596), ResourceStrings.Lookup(561617), 170)
                m_eCBX.Deactivate()
                c_Control(333) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561724), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                c_Control(336) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561750), ResourceStrings.Lookup(561771), 150)
                c_Control(328) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(561852), ResourceStrings.Lookup(561873), 60)
                c_Control(339) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(561940), ResourceStrings.Lookup(561961), 170)
                m_eCBX.Deactivate()
                c_Control(340) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(562066), ResourceStrings.Lookup(561745), 75, 455, 25)
                m_eCBX.Activate()
                m_eCBX.PopState()
                c_Control(346) = m_eCBX.BuildSubHeading(ResourceStrings.Lookup(562087))
                c_Control(349) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562182), "")
                c_Control(330) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 240)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562391), "")
                c_Control(331) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562575), ResourceStrings.Lookup(562596) & sText, 170, 0, 170)
                ButtonLabelTable.PopulateButtons(1, c_Control, m_eCBX)
                m_eCBX.Add(140, 235)
                m_eCBX.CurrentIndex = m_eCBX.CurrentIndex - 1
                c_Control(431) = m_eCBX.BuildHeading(ResourceStrings.Lookup(561164))
                c_Control(432) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(562128), ResourceStrings.Lookup(562149) & m_eCBX.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)
                m_eCBX.Deactivate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562651), "")
                c_Control(433) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(562362), 1, 256, sText, 230)
                m_eCBX.Activate()
                sText = m_eCBX.NormalizeSelection(ResourceStrings.Lookup(562831), "")
                c_Control(435) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563003), ResourceStrings.Lookup(563024) & sText)
                ButtonLabelTable.PopulateButtonLabels(1, c_Control, m_eCBX)
                m_eCBX.Add(250, 100)
                c_Control(295) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563067))
                c_Control(45) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563124), ResourceStrings.Lookup(563153))
                c_Control(521) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563343))
                c_Control(335) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(563410), ResourceStrings.Lookup(563439))
                c_Control(529) = m_eCBX.BuildHeading(ResourceStrings.Lookup(586613))
                c_Control(525) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(586656), ResourceStrings.Lookup(586677), 160)
                c_Control(526) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586754), ResourceStrings.Lookup(586779), 160)
                m_eCBX.Add(145, 60)
                c_Control(296) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563484))
                c_Control(11) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(563582))
                c_Control(181) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, m_eCBX.Indent + 20)
                c_Control(47) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, m_eCBX.Indent + 20)
                c_Control(524) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563671), 1, 1032, m_eCBX.Indent + 20)
                c_Control(112) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483)
                c_Control(307) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563759), 1, 1450, ResourceStrings.Lookup(563794))
                c_Control(178) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(563805), 1, 1032, m_eCBX.Indent + 20)
                c_Control(90) = m_eCBX.AddDefaultCheckBox()
                c_Control(300) = m_eCBX.BuildHeading(ResourceStrings.Lookup(563854))
                c_Control(20) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559391))
                c_Control(608) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                Select Case designId
                    Case 55
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588425))
                    Case 56
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588458))
                    Case 57
                        c_Control(22) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(588493))
                End Select
                c_Control(523) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(564046))
                c_Control(659) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(564110))
                c_Control(301) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564143))
                c_Control(13) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                uIds.Slot50 = 56
                uIds.Slot51 = 57
                uIds.Slot53 = 65
                uIds.Slot54 = 66
                uIds.Slot55 = 67
                ' These help ids are the same as those of 51 to 53, so each of 55, 56 and 57
                ' shares its AddRowWithOptions help id with the design four lower.
                Select Case designId
                    Case 55
                        iHelpId = 1363
                    Case 56
                        iHelpId = 1364
                    Case 57
                        iHelpId = 1365
                End Select
                LabelLayout.AddRowWithOptions(iHelpId, uIds, c_Control, m_eCBX, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                m_eCBX.Add(170, 150)
                c_Control(298) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564198))
                c_Control(522) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)
                iLeft = 250
                m_eCBX.PushState()
                c_Control(49) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564266), 58)
                c_Control(50) = m_eCBX.GsScatterPlotButton()
                m_eCBX.Deactivate()
                c_Control(51) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                m_eCBX.Activate()
                m_eCBX.PopState()
                iLeft = 250
                c_Control(53) = m_eCBX.AddLabelTitle(ResourceStrings.Lookup(564295), iLeft + 20)
                c_Control(54) = m_eCBX.GsScatterPlotButton(iLeft + 22)
                m_eCBX.Deactivate()
                c_Control(55) = m_eCBX.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, iLeft + 129)
                m_eCBX.Activate()
                ' Add(115, 60), as in 51 to 53.
                m_eCBX.Add(115, 60)
                c_Control(18) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564322))
                c_Control(21) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                c_Control(610) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                Select Case designId
                    Case 55
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588425))
                    Case 56
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588458))
                    Case 57
                        c_Control(611) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(588493))
                End Select
                c_Control(639) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                c_Control(640) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                c_Control(19) = m_eCBX.BuildHeading(ResourceStrings.Lookup(564588))
                m_eCBX.PushState()
                m_eCBX.SetBounds(80, 140)
                c_Control(150) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564677), ResourceStrings.Lookup(564702))
                c_Control(157) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                c_Control(154) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                c_Control(636) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                c_Control(657) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                c_Control(658) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                c_Control(637) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                c_Control(638) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                m_eCBX.PopState()
                ' SetRange passes 315, 70 and 140 here, whereas the other branches pass 305, 45
                ' and 140. It affects slots 641 to 645 in the same order.
                m_eCBX.SetRange(315, 70, 140)
                ' As in 51 to 53, only design 55 writes slots 643 and 644, and the resource ids
                ' match those of 51, 52 and 53 respectively.
                Select Case designId
                    Case 55
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588522), ResourceStrings.Lookup(588547))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588554), ResourceStrings.Lookup(586958))
                        c_Control(643) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588579), ResourceStrings.Lookup(588606))
                        c_Control(644) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588617), ResourceStrings.Lookup(588644))
                    Case 56
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588655), ResourceStrings.Lookup(588680))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588687), ResourceStrings.Lookup(586990))
                    Case 57
                        c_Control(641) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588712), ResourceStrings.Lookup(588739))
                        c_Control(642) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588748), ResourceStrings.Lookup(587024))
                End Select
                ' Slot 645 is the last control built in every branch, using the same resources as
                ' design 46.
                c_Control(645) = m_eCBX.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132))

        End Select

    End Sub

End Module
