' Builds the entries of one setup dialog for a chosen procedure number and stores each built entry
' in a numbered slot of a string array, so an entry is found by its slot rather than by its
' position in the build order. A single Select Case holds one branch per supported procedure. Each
' branch sets the title and array size, then drives the panel state c through a fixed sequence of
' calls: new groups, headings, ranges, buttons and check boxes. c is the one object every call
' goes through, so the order of the calls is the order in which it sees them. Midway through,
' LoadEntryValues and AddStandardRow or AddRowWithOptions receive both fv and c. Branches 6 and 8,
' branches 7 and 9, and branches 10, 11 and 322 are near copies that differ in ids, lookups and a
' few slots.
Imports PASS_15.Enums

''' <summary>
''' A Module's members are shared, so PopulateLayoutStage is called without an instance and keeps
''' nothing of its own between calls. Everything it produces leaves through its ByRef parameters.
''' </summary>
Module LayoutTexts
    ''' <summary>
    ''' Fills the dialog for procedureId. It writes the window title into title, the highest slot
    ''' index into lastIndex, and one built entry into each slot of fv that the procedure uses. Only
    ''' procedureId values 6 to 11 and 322 write title, lastIndex or fv. Any other procedureId leaves
    ''' all three as the caller passed them and adds nothing to c. procedureId itself is never
    ''' changed, even though it is passed ByRef.
    ''' </summary>
    Public Sub PopulateLayoutStage(ByRef procedureId%, ByRef title$, ByRef lastIndex%, ByRef fv$(), ByRef c As LabelLayout.PanelState)


        ' Scratch strings used only by branches 10, 11 and 322 to join several looked-up pieces
        ' into one text. Each branch assigns every part it reads before joining, so no value
        ' carries over from an earlier branch or call.
        Dim joined$, part1$, part2$, part3$, part4$, part5$

        ' Every branch takes its title from the same lookup, 596287, so the branches differ only
        ' in array size and in the entries they build. Because the sibling branches keep parallel
        ' slot numbers and call order, a change to one branch usually needs checking against its
        ' siblings.
        Select Case procedureId
            Case 6
                title = ResourceStrings.Lookup(596287)
                ' lastIndex is ByRef, so the caller gets back the same value the ReDim below uses.
                ' That keeps the caller's idea of the highest slot equal to the real upper bound
                ' of fv.
                lastIndex = 315
                ' ReDim without Preserve throws away whatever fv held and gives slots 0 to lastIndex,
                ' here 0 to 315. The highest slot written in this case is 314, so lastIndex must not drop below
                ' that. Slot 0 and every slot not assigned below stay Nothing.
                ReDim fv(lastIndex)
                ' This is the first call on c in the branch, made before any entry is built. The
                ' third argument True appears only on each branch's first Add and on the Add that
                ' opens branch 10's last group.
                c.Add(273, 270, True)
                ' fv(1) is filled by BuildRow in every branch. NormalizeSelection runs first,
                ' because it is an argument. The first argument is 2 in branches 6 to 9 and 1 in
                ' branches 10, 11 and 322. Branches 8 and 9 pass an extra 220, and branches 10, 11
                ' and 322 pass 270.
                fv(1) = c.BuildRow(2, 1501, c.NormalizeSelection(ResourceStrings.Lookup(722488), ""))
                ' Slot numbers do not follow build order, and the same entry can land in different
                ' slots across branches. This heading with lookup 722523 is fv(302) here and in
                ' branch 8, but fv(304) in branches 7 and 9.
                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722523))
                ' The list box built here is fv(312) in branches 6 and 8 and fv(306) in branches 7
                ' and 9. Branch 10 uses fv(312) for a combo box near its end, so a slot number
                ' alone does not say what kind of entry it holds.
                fv(312) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 130)
                fv(313) = c.BuildHeading(ResourceStrings.Lookup(722638))
                fv(4) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(658014), ResourceStrings.Lookup(658049), 130)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(722659))
                ' Each AddRange call passes a range type, a label, a value text and two numbers.
                ' The first number follows the type: every CL range passes 518, every NGroup range
                ' 1794, Ratio_Alloc 1795 and Percent 1877. The second number changes per branch,
                ' for example 2910 here, 2920 in branches 8 to 11 and 3451 in branch 322.
                fv(3) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2910)
                fv(307) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(722767), ResourceStrings.Lookup(559404), 518, 2911)
                fv(293) = c.BuildHeading(ResourceStrings.Lookup(315051))
                fv(5) = c.AddRange(_RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(696333), 309, 1027)
                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))
                fv(2) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(722812), ResourceStrings.Lookup(20279), 519, 2912) 'GT0
                fv(305) = c.BuildHeading(ResourceStrings.Lookup(549505))
                ' In branches 6 to 9 the StdDev tool button sits in fv(8). In branches 10 and 11
                ' it sits in fv(123), while fv(8) holds the CL range, and branch 322 puts an
                ' OddsRatio tool button in fv(123).
                fv(8) = c.AddToolButton(_ToolButton.StdDev)
                fv(306) = c.Add_Button(_ButtonType.List_42, ResourceStrings.Lookup(722875), ResourceStrings.Lookup(722898))
                ' Only the sub-heading fv(311) and the range fv(310) are built between this
                ' PushState and its PopState. The sub-heading fv(304) and range fv(6) after it are
                ' built with c as it was before the push. Every PushState in this procedure is
                ' followed by exactly one PopState before the next PushState, with no nesting, so
                ' keep them paired when inserting lines.
                c.PushState()
                fv(311) = c.BuildSubHeading(ResourceStrings.Lookup(722997))
                fv(310) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 519, 2914)
                c.PopState()
                fv(304) = c.BuildSubHeading(ResourceStrings.Lookup(723056))
                fv(6) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(723135), ResourceStrings.Lookup(20279), 519, 2916)
                fv(308) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723216), ResourceStrings.Lookup(723241), 130)

                ' Every branch opens its check-box group with the same Add(185, 60) call.
                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                ' AddCheckBox takes either a looked-up string or a number as its fourth argument:
                ' the first and last check boxes of the group pass text, the middle two pass
                ' c.Indent + 20.
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                ' c.Indent is read just before each call, so this check box and the next each use
                ' c's Indent as it stands after the previous AddCheckBox returns, plus 20. For
                ' example, with Indent at 10 both would pass 30, unless the call in between
                ' changes Indent.
                fv(162) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                ' This check box, with lookup 563712 and id 1483, is fv(314) here and in branch 8,
                ' fv(307) in branches 7 and 9, and fv(28) in branches 10, 11 and 322.
                fv(314) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                ' Each Deactivate in this procedure is matched by an Activate with exactly one
                ' entry built in between. Here that entry is the combo box with an empty value
                ' text and the trailing 205.
                c.Deactivate()
                ' That combo box is fv(112) in branches 6 to 9 and fv(144) in branches 10, 11 and
                ' 322, because those branches use fv(112) for a range instead.
                fv(112) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                ' LoadEntryValues receives the whole fv after the ReDim and after every slot
                ' assigned so far. Branches 6 to 9 pass ScreenIds and branches 10, 11 and 322 pass
                ' GroupScreens. If it writes a slot that this branch assigns later, such as fv(90)
                ' or fv(300), the later assignment here overwrites it.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, fv, c)
                ' fv(90) is filled by the argument-free AddDefaultCheckBox in every branch, always
                ' right after LoadEntryValues.
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                ' The bounds set here apply to the list boxes that follow. The first value is 220
                ' in branches 6, 8 and 9 and 230 in branch 7.
                c.SetBounds(220, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(723304))
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(723377))
                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                ' The TextBox2 entry passes 510, 0, 80 in branches 6 to 11. Branch 322 builds the
                ' same slot with Add_Input_Button instead.
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' In branches 6 to 9 the row id is one more than the id given to BuildRow for
                ' fv(1): 1501 then 1502 here, 1512 then 1513, 1514 then 1515, and 1520 then 1521.
                ' The last argument, 160, matches the second argument of the c.Add that follows.
                LabelLayout.AddStandardRow(1502, fv, c, 160)


                ' The second argument, 160, is the same value just passed to AddStandardRow.
                ' Branches 7 and 9 use 170 in both places.
                c.Add(170, 160)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                c.SetBounds(220, 60)
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(723304))
                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                ' The first three combo boxes are built under SetBounds(120, 140) inside the push.
                ' After PopState the remaining ones are built under the SetRange values, so
                ' SetRange is applied to c as it was at the push, not on top of the 120, 140
                ' bounds.
                c.PushState()
                c.SetBounds(120, 140)
                fv(150) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723446), ResourceStrings.Lookup(717603))
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723493), ResourceStrings.Lookup(255454))
                fv(152) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))

                c.PopState()
                ' Branch 8 uses 330 here and SetBounds(135, 150) above. Those are the only layout
                ' numbers in this block that differ between branches 6 and 8.
                c.SetRange(325, 150, 140)
                fv(151) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723516), ResourceStrings.Lookup(723565))
                fv(154) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723602), ResourceStrings.Lookup(658192))
                ' fv(309) is built only in branches 6 and 8. Branches 7 and 9 stop this block at
                ' fv(154).
                fv(309) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723625), ResourceStrings.Lookup(722767))
            Case 7
                title = ResourceStrings.Lookup(596287)
                lastIndex = 309
                ' lastIndex is 309 but the highest slot written is 307, so slots 308 and 309 stay Nothing.
                ReDim fv(lastIndex)
                ' Branch 7 follows branch 6 with three differences: it leaves out the Prop01 range
                ' and the List_42 sub-heading block, it uses a single SD range plus a check box,
                ' and it moves several entries to lower slots, which is why lastIndex is only 309.
                c.Add(199, 270, True)
                fv(1) = c.BuildRow(2, 1512, c.NormalizeSelection(ResourceStrings.Lookup(723666), ""))

                fv(304) = c.BuildHeading(ResourceStrings.Lookup(722523))
                fv(306) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 120)
                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722638))
                fv(4) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(658014), ResourceStrings.Lookup(658049), 120)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(717370))

                fv(3) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2910)
                fv(293) = c.BuildHeading(ResourceStrings.Lookup(315051))
                fv(5) = c.AddRange(_RangeType.AtLeastOne, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(696333), 309, 1027)
                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))
                fv(2) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(722812), ResourceStrings.Lookup(20279), 519, 2912) 'GT0
                fv(305) = c.BuildHeading(ResourceStrings.Lookup(549505))
                fv(8) = c.AddToolButton(_ToolButton.StdDev)
                ' This is branch 7's only SD range, with id 2918, where branch 6 builds two SD
                ' ranges, fv(310) and fv(6), under separate sub-headings.
                fv(6) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 519, 2918)
                ' This check box passes 0 as its second argument and has no fourth argument. The
                ' check boxes in the later group all pass 1. Branch 9 builds the same entry with
                ' id 2930.
                fv(7) = c.AddCheckBox(ResourceStrings.Lookup(696470), 0, 2919)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                fv(162) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(307) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                c.Deactivate()
                fv(112) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                c.SetBounds(230, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507))
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(723377))
                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' The row id 1513 is one more than this branch's BuildRow id 1512, and 170 matches
                ' the c.Add below.
                LabelLayout.AddStandardRow(1513, fv, c, 170)

                c.Add(170, 170)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                ' Branch 7 narrows the bounds to 125, 60 at this point, where branches 6 and 8 use
                ' 220, 60. Branch 9 matches branch 7.
                c.SetBounds(125, 60)
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(717507))
                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                c.SetBounds(120, 140)
                fv(150) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723446), ResourceStrings.Lookup(717603))
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723493), ResourceStrings.Lookup(255454))
                fv(152) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))

                c.PopState()
                c.SetRange(325, 150, 140)
                fv(151) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723516), ResourceStrings.Lookup(723565))
                fv(154) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723602), ResourceStrings.Lookup(658192))
            Case 8
                title = ResourceStrings.Lookup(596287)
                lastIndex = 315
                ReDim fv(lastIndex)
                ' Branch 8 has the same shape as branch 6 and the same slots, so lastIndex is
                ' again 315. Only the first Add argument, the ids and several lookups differ.
                c.Add(285, 270, True)
                fv(1) = c.BuildRow(2, 1514, c.NormalizeSelection(ResourceStrings.Lookup(722488), ""), 220)
                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722523))
                fv(312) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 130)
                fv(313) = c.BuildHeading(ResourceStrings.Lookup(722638))
                ' Same slot and value text as in branch 6, but the label lookup is 723701 instead
                ' of 658014. Branch 9 shares this label.
                fv(4) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723701), ResourceStrings.Lookup(658049), 130)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(722659))
                fv(3) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2920)
                fv(307) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(722767), ResourceStrings.Lookup(559404), 518, 2921)
                fv(293) = c.BuildHeading(ResourceStrings.Lookup(723736))
                ' Branch 8 builds this slot as an N_GE2 range with id 2924, where branch 6 has an
                ' AtLeastOne range with id 1027. Both pass 309 as the first number.
                fv(5) = c.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(723795), ResourceStrings.Lookup(615785), 309, 2924)
                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))
                fv(2) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(723866), ResourceStrings.Lookup(20279), 519, 2922) 'GT0
                fv(305) = c.BuildHeading(ResourceStrings.Lookup(723951))
                fv(8) = c.AddToolButton(_ToolButton.StdDev)
                fv(306) = c.Add_Button(_ButtonType.List_42, ResourceStrings.Lookup(724032), ResourceStrings.Lookup(722898))
                c.PushState()
                fv(311) = c.BuildSubHeading(ResourceStrings.Lookup(722997))
                fv(310) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 519, 2925)
                c.PopState()
                fv(304) = c.BuildSubHeading(ResourceStrings.Lookup(723056))
                fv(6) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(723135), ResourceStrings.Lookup(20279), 519, 2926)
                fv(308) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724055), ResourceStrings.Lookup(724080), 130)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                fv(162) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(314) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                c.Deactivate()
                fv(112) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                c.SetBounds(220, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(723304))
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(723377))
                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                LabelLayout.AddStandardRow(1515, fv, c, 160)


                c.Add(170, 160)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                c.SetBounds(220, 60)
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(723304))
                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                ' Branch 8's three pushed combo boxes use 135, 150, where branches 6, 7 and 9 use
                ' 120, 140.
                c.SetBounds(135, 150)
                fv(150) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724169), ResourceStrings.Lookup(717603))
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724234), ResourceStrings.Lookup(713185))
                fv(152) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))

                c.PopState()
                c.SetRange(330, 150, 140)
                fv(151) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724257), ResourceStrings.Lookup(723565))
                fv(154) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724306), ResourceStrings.Lookup(658192))
                fv(309) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723625), ResourceStrings.Lookup(722767))
            Case 9
                title = ResourceStrings.Lookup(596287)
                lastIndex = 308
                ' The highest slot written here is 307, one below lastIndex.
                ReDim fv(lastIndex)
                ' Branch 9 stands to branch 7 as branch 8 stands to branch 6. It keeps branch 7's
                ' slots and layout but takes branch 8's N_GE2 range and several of its lookups,
                ' and it passes the extra 220 to BuildRow.
                c.Add(260, 270, True)
                fv(1) = c.BuildRow(2, 1520, c.NormalizeSelection(ResourceStrings.Lookup(723666), ""), 220)
                fv(304) = c.BuildHeading(ResourceStrings.Lookup(722523))
                fv(306) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 120)
                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722638))
                fv(4) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723701), ResourceStrings.Lookup(658049), 120)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(717370))
                fv(3) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2920)
                fv(293) = c.BuildHeading(ResourceStrings.Lookup(723736))
                fv(5) = c.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(723795), ResourceStrings.Lookup(615785), 309, 2924)
                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))
                fv(2) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(723866), ResourceStrings.Lookup(20279), 519, 2922) 'GT0
                fv(305) = c.BuildHeading(ResourceStrings.Lookup(723951))
                fv(8) = c.AddToolButton(_ToolButton.StdDev)
                ' The ids 2929 for this range and 2930 for the check box below are the only values
                ' that separate these two entries from branch 7's.
                fv(6) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 519, 2929)
                fv(7) = c.AddCheckBox(ResourceStrings.Lookup(696470), 0, 2930)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                fv(162) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(307) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))


                c.Deactivate()
                fv(112) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                c.SetBounds(220, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507))
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(723377))
                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                LabelLayout.AddStandardRow(1521, fv, c, 170)


                c.Add(170, 170)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                c.SetBounds(125, 60)
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(717507))
                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                c.SetBounds(120, 140)
                fv(150) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724169), ResourceStrings.Lookup(717603))
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724234), ResourceStrings.Lookup(255454))
                fv(152) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))

                c.PopState()
                c.SetRange(325, 150, 140)
                fv(151) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724257), ResourceStrings.Lookup(723565))
                fv(154) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724306), ResourceStrings.Lookup(658192))
            Case 10
                title = ResourceStrings.Lookup(596287)
                ' fv(346) is assigned further down, so any lastIndex below 346 raises an
                ' index-out-of-range exception at that assignment.
                lastIndex = 346
                ReDim fv(lastIndex)
                ' Branches 10, 11 and 322 share one shape. They build two sample-size groups of
                ' ranges, each introduced by a list box whose text is joined from several lookups,
                ' and they use three-column result and option blocks. This is why their slots
                ' reach into the 340s.
                c.Add(273, 270, True)
                ' Three parts are joined with the separator lookup 34324 between each pair, so the
                ' text is part1, separator, part2, separator, part3: two separators for three
                ' parts. The separator is looked up again each time it appears.
                part1 = ResourceStrings.Lookup(724329)
                part2 = ResourceStrings.Lookup(291845)
                part3 = ResourceStrings.Lookup(724348)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3
                ' The width 270 matches the second argument of this branch's opening Add. The id
                ' 1964 is not tied to the row id passed to AddRowWithOptions later.
                fv(1) = c.BuildRow(1, 1964, c.NormalizeSelection(joined, ""), 270)

                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722523))
                fv(7) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 130)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(722659))

                ' In branches 10, 11 and 322 the CL range sits in fv(8), which branches 6 to 9 use
                ' for the StdDev tool button.
                fv(8) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2920)

                fv(307) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(722767), ResourceStrings.Lookup(559404), 518, 2943)

                fv(293) = c.BuildHeading(ResourceStrings.Lookup(315051))

                ' part1 to part4 are overwritten here, so the earlier three-part text is gone.
                ' part5 keeps whatever it held until the five-part join below assigns it.
                part1 = ResourceStrings.Lookup(630386)
                part2 = ResourceStrings.Lookup(644130)
                part3 = ResourceStrings.Lookup(644165)
                part4 = ResourceStrings.Lookup(644202)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4

                ' The list text is Lookup(559614) with the four-part join appended directly, with
                ' no separator between them. Branch 322 passes the joined text alone.
                fv(313) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)


                ' All four entries of this first sample-size group take their value text from a
                ' lookup: 2002 for NGroup, 37089 for Ratio_Alloc and 1997 for Percent.
                fv(6) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                fv(317) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                fv(117) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                fv(118) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)


                ' The N_GE3 range fv(329) has no counterpart in the second group below. Branch 322
                ' builds this slot as N_GE4.
                fv(329) = c.AddRange(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                fv(330) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                ' Five parts give four separators, and part5 is used only in this join.
                part1 = ResourceStrings.Lookup(630554)
                part2 = ResourceStrings.Lookup(630593)
                part3 = ResourceStrings.Lookup(630622)
                part4 = ResourceStrings.Lookup(630651)
                part5 = ResourceStrings.Lookup(630680)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
                fv(323) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & joined, 325)

                ' The second group repeats the labels of fv(317), fv(117), fv(118) and fv(330).
                ' The ids 1064 and 3284 are the same as in the first group, while the others
                ' differ: 3285 instead of 3283, and 3287 instead of 3289.
                fv(320) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                fv(321) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                fv(322) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)

                fv(328) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))

                ' In branches 10 and 11 the GT0 range sits in fv(9) with id 2931, and fv(2) is
                ' left Nothing.
                fv(9) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(723866), ResourceStrings.Lookup(20279), 519, 2931) 'GT0

                fv(305) = c.BuildHeading(ResourceStrings.Lookup(724363))

                fv(123) = c.AddToolButton(_ToolButton.StdDev)
                fv(308) = c.Add_Button(_ButtonType.List_42, ResourceStrings.Lookup(724414), ResourceStrings.Lookup(724437))
                c.PushState()
                fv(310) = c.BuildSubHeading(ResourceStrings.Lookup(722997))
                ' The SD ranges in branches 10 and 11 pass 308 as their first number, where
                ' branches 6 to 9 pass 519.
                fv(4) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(658192), ResourceStrings.Lookup(20279), 308, 2945)
                c.PopState()
                fv(311) = c.BuildSubHeading(ResourceStrings.Lookup(723056))
                ' fv(112) holds an SD range here, which is why this branch places its deactivated
                ' combo box in fv(144).
                fv(112) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(723135), ResourceStrings.Lookup(20279), 308, 2946)
                fv(309) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724536), ResourceStrings.Lookup(724561), 120)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                ' The fourth argument is lookup 611309 in branches 10, 11 and 322, against 632092
                ' in branches 6 to 9. The next check box goes to fv(161) instead of fv(162).
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                fv(161) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(28) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))

                c.Deactivate()
                fv(144) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                ' GroupScreens is passed here, as in branches 11 and 322. Branches 6 to 9 pass
                ' ScreenIds.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.GroupScreens, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))


                ' The 220, 60 bounds are set before the PushState, so they belong to the state
                ' being pushed. The four list boxes below are built under 160, 60.
                c.SetBounds(220, 60)
                c.PushState()
                c.SetBounds(160, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507)) 'alt
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(656983)) 'equals
                fv(145) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724636)) 'means_reverse
                fv(343) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724673)) 'Ndecreases_N

                ' StoreState is called while the first column's state is current, then PopState
                ' returns c to the pushed state for the second column, and RestoreStored after the
                ' second column hands back what StoreState captured. Swapping StoreState and
                ' PopState would capture the popped state instead.
                c.StoreState()
                c.PopState()
                c.SetRange(300, 190, 60)
                fv(46) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724722)) 'means
                fv(342) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724781)) 'Ndecreases
                fv(331) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                ' After this call, the heading fv(301) and the lines below continue from the state
                ' stored after the first column, not from the second column's.
                c.RestoreStored()

                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' AddRowWithOptions takes the same fv and c as AddStandardRow plus a label style.
                ' Its id 1530 is not derived from the BuildRow id, unlike the rows in branches 6
                ' to 9.
                LabelLayout.AddRowWithOptions(1530, fv, c, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                ' Of the group-opening Add calls after the first in any branch, this is the only
                ' one that passes True.
                c.Add(170, 160, True)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                c.PushState()
                c.SetBounds(150, 60)
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(717507))

                fv(344) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(255415)) 'N Ratio
                fv(345) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(724816)) 'Powers
                fv(346) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(722767)) 'Ns

                c.StoreState()
                c.PopState()
                ' The Power_1 and Power_2 list boxes form the second column of this block and are
                ' built under SetRange(290, 120, 60). RestoreStored then returns c to the state
                ' stored after fv(346).
                c.SetRange(290, 120, 60)
                fv(339) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499)) 'Power_1
                fv(340) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555)) 'Power_2
                c.RestoreStored()

                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                ' The five combo boxes in this first column are built under 70, 140. The four
                ' after PopState use SetRange(290, 140, 140). Branch 11 uses 120 as the middle
                ' value there.
                c.SetBounds(70, 140)
                fv(336) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) ' Ratio
                fv(157) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724837), ResourceStrings.Lookup(559696))
                fv(158) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724862), ResourceStrings.Lookup(559703))
                fv(337) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                fv(338) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'CV

                c.PopState()
                c.SetRange(290, 140, 140)
                ' fv(312) is a combo box in this branch, though branches 6 and 8 use the same slot
                ' for a list box near their top.
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724887), ResourceStrings.Lookup(724912))
                fv(312) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(723625), ResourceStrings.Lookup(722767))
                fv(155) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                fv(159) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724257), ResourceStrings.Lookup(723565))

            Case 11
                title = ResourceStrings.Lookup(596287)
                ' fv(342) is the highest slot written in this case, so lastIndex = 342 leaves no spare
                ' slot.
                lastIndex = 342
                ReDim fv(lastIndex)
                ' Branch 11 follows branch 10 with these changes: a two-part title row, no Prop01
                ' range, an SD_S1 range and a list box in the effect block instead of the
                ' sub-headings, and a results group built without any push.
                c.Add(260, 270, True)
                part1 = ResourceStrings.Lookup(724329)
                part2 = ResourceStrings.Lookup(291845)
                ' Two parts give a single separator. part1 and part2 are the same lookups as the
                ' first two parts in branch 10.
                joined = part1 & ResourceStrings.Lookup(34324) & part2
                fv(1) = c.BuildRow(1, 1699, c.NormalizeSelection(joined, ""), 270)


                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722523))
                fv(7) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(722586), ResourceStrings.Lookup(722609), 120)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(717370))

                fv(8) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2920)

                fv(293) = c.BuildHeading(ResourceStrings.Lookup(315051))

                part1 = ResourceStrings.Lookup(630386)
                part2 = ResourceStrings.Lookup(644130)
                part3 = ResourceStrings.Lookup(644165)
                part4 = ResourceStrings.Lookup(644202)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4
                fv(313) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & joined, 325)


                fv(6) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                fv(317) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                fv(117) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                fv(118) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                fv(329) = c.AddRange(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                fv(330) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)


                part1 = ResourceStrings.Lookup(630554)
                part2 = ResourceStrings.Lookup(630593)
                part3 = ResourceStrings.Lookup(630622)
                part4 = ResourceStrings.Lookup(630651)
                part5 = ResourceStrings.Lookup(630680)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
                fv(323) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & joined, 325)
                fv(320) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                fv(321) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                fv(322) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                fv(328) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)


                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))

                fv(9) = c.AddRange(_RangeType.GT0, ResourceStrings.Lookup(723866), ResourceStrings.Lookup(20279), 519, 2931) 'GT0

                fv(305) = c.BuildHeading(ResourceStrings.Lookup(656753))

                fv(123) = c.AddToolButton(_ToolButton.StdDev)

                ' fv(4) and fv(112) are consecutive plain ranges here, with no sub-headings or
                ' PushState around them, unlike branch 10.
                fv(4) = c.AddRange(_RangeType.SD, ResourceStrings.Lookup(647310), ResourceStrings.Lookup(20279), 308, 2932)
                ' SD_S1 is the only range type here that passes 575 as its first number.
                fv(112) = c.AddRange(_RangeType.SD_S1, ResourceStrings.Lookup(647375), ResourceStrings.Lookup(323875), 575, 2933)

                ' fv(306) is a list box here, with 220 as its last argument.
                fv(306) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(724947), ResourceStrings.Lookup(724970), 220)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                fv(161) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(28) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))

                c.Deactivate()
                fv(144) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                c.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.GroupScreens, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                ' Unlike branch 10, no SetBounds comes before this PushState, so the pushed state
                ' is whatever the heading fv(300) left.
                c.PushState()
                c.SetBounds(140, 60)
                fv(20) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595582), ResourceStrings.Lookup(717507)) 'alt
                fv(22) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(656983)) 'equals
                fv(145) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724636)) 'means_reverse
                c.StoreState()
                c.PopState()
                ' Branch 11 starts the second column at 280, where branch 10 uses 300.
                c.SetRange(280, 190, 60)
                fv(46) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724722)) 'means
                fv(342) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(724781)) 'Ndecreases
                fv(331) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                c.RestoreStored()

                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                fv(13) = c.Add_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' The row id 1524 and the 160 are both passed here, but the next Add uses 140, 60,
                ' so in this branch the two values do not match.
                LabelLayout.AddRowWithOptions(1524, fv, c, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                ' The results list boxes are built in a single run, with no PushState or
                ' StoreState, and fv(310) and fv(311) are list boxes here, although branch 10 uses
                ' those slots for sub-headings.
                c.Add(140, 60)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                fv(21) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(717507))
                fv(310) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(656983))
                fv(311) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(724816))
                fv(339) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                fv(340) = c.Add_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                c.SetBounds(70, 140)
                fv(336) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) ' Ratio
                fv(157) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724837), ResourceStrings.Lookup(559696))
                fv(158) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724862), ResourceStrings.Lookup(559703))
                fv(337) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                fv(338) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'CV
                c.PopState()
                c.SetRange(290, 120, 140)
                ' Branch 11 uses its own label and value lookups for fv(153) and fv(154).
                fv(153) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(725049), ResourceStrings.Lookup(595939))
                fv(154) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(725074), ResourceStrings.Lookup(596067))
                fv(155) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                fv(159) = c.Add_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(724257), ResourceStrings.Lookup(723565))

            Case 322
                title = ResourceStrings.Lookup(596287)
                ' fv(342) is the highest slot written in this case, so lastIndex cannot shrink.
                lastIndex = 342
                ReDim fv(lastIndex)
                ' Branch 322 keeps branch 11's slot plan and lastIndex, but builds many entries
                ' with Add_Option_Button, Add_Linked_Button and Add_Input_Button, and passes fixed
                ' numeric text where branches 10 and 11 pass looked-up values.
                c.Add(180, 270, True)
                part1 = ResourceStrings.Lookup(725099)
                part2 = ResourceStrings.Lookup(291845)
                joined = part1 & ResourceStrings.Lookup(34324) & part2
                fv(1) = c.BuildRow(1, 1997, c.NormalizeSelection(joined, ""), 270)

                fv(302) = c.BuildHeading(ResourceStrings.Lookup(722523))
                ' Add_Option_Button passes a type, a text, a small number, two ids, a second text
                ' and a width. For this slot the small number is 0 and the width is 140.
                fv(7) = c.Add_Option_Button(_ButtonType.List_42, ResourceStrings.Lookup(722609), 0, 2036, 2948, ResourceStrings.Lookup(725126), 140)
                fv(292) = c.BuildHeading(ResourceStrings.Lookup(717370))

                ' CStr on a Double follows the current culture, so the text is 0.95 in a culture
                ' with a period decimal separator and 0,95 in one with a comma separator.
                fv(8) = c.AddRange(_RangeType.CL, ResourceStrings.Lookup(722708), CStr(0.95), 518, 3451)

                fv(293) = c.BuildHeading(ResourceStrings.Lookup(315051))

                part1 = ResourceStrings.Lookup(630386)
                part2 = ResourceStrings.Lookup(644130)
                part3 = ResourceStrings.Lookup(644165)
                part4 = ResourceStrings.Lookup(644202)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4
                ' Here the joined text is passed without the Lookup(559614) prefix used in
                ' branches 10 and 11. The ids 2059 and 3261 pair with 2058 and 3262 for the second
                ' group.
                fv(313) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 2059, 3261, joined, 320)

                ' CStr(100) gives 100 in every culture, because whole numbers carry no decimal
                ' separator.
                fv(6) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), CStr(100), 1794, 3282)
                fv(317) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(725147), CStr(100), 1794, 1064)
                fv(117) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(725204), CStr(100), 1794, 3284)
                ' CStr(1.0) gives 1, not 1.0, because a whole-valued Double is converted without a
                ' fractional part.
                fv(118) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(725261), CStr(1.0), 1795, 3283)
                ' N_GE4 here, where branches 10 and 11 use N_GE3 for fv(329).
                fv(329) = c.AddRange(_RangeType.N_GE4, ResourceStrings.Lookup(559715), CStr(100), 1794, 3288)
                fv(330) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), CStr(50), 1877, 3289)

                part1 = ResourceStrings.Lookup(630554)
                part2 = ResourceStrings.Lookup(630593)
                part3 = ResourceStrings.Lookup(630622)
                part4 = ResourceStrings.Lookup(630651)
                part5 = ResourceStrings.Lookup(630680)
                joined = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
                fv(323) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 2058, 3262, joined, 320)
                fv(320) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(725147), CStr(100), 1794, 1064)
                fv(321) = c.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(725204), CStr(100), 1794, 3284)
                fv(322) = c.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(725261), CStr(1.0), 1795, 3285)
                fv(328) = c.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), CStr(50), 1877, 3287)

                fv(294) = c.BuildHeading(ResourceStrings.Lookup(676221))
                ' The effect block holds two Prop01 ranges, each passing 1563 as its first number.
                ' Their values 0.2 and 0.1 are converted with CStr, so they follow the culture's
                ' decimal separator in the same way.
                fv(9) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(725312), CStr(0.2), 1563, 2977)
                ' This is branch 322's extra Deactivate bracket, and it holds only the fv(307)
                ' range. The second bracket below holds the fv(144) linked button.
                c.Deactivate()
                fv(307) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(725365), CStr(0.1), 1563, 3452)
                c.Activate()

                fv(305) = c.BuildHeading(ResourceStrings.Lookup(725420))
                fv(123) = c.AddToolButton(_ToolButton.OddsRatio)
                ' The value text comes from lookup 37082, not from CStr, even though the nearby
                ' Prop01 ranges use CStr.
                fv(4) = c.AddRange(_RangeType.Prop01, ResourceStrings.Lookup(725461), ResourceStrings.Lookup(37082), 1563, 3453)

                c.Add(185, 60)
                fv(296) = c.BuildHeading(ResourceStrings.Lookup(563484))
                fv(11) = c.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                fv(161) = c.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, c.Indent + 20)
                fv(47) = c.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, c.Indent + 20)
                fv(28) = c.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))

                c.Deactivate()
                ' The deactivated entry is a linked button here, passing empty strings for its
                ' first text and its later text argument, and it keeps the trailing 205 that the
                ' deactivated combo boxes use in the other branches.
                fv(144) = c.Add_Linked_Button(_ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)

                c.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.GroupScreens, fv, c)
                fv(90) = c.AddDefaultCheckBox()
                fv(300) = c.BuildHeading(ResourceStrings.Lookup(563854))

                c.SetBounds(150, 60)
                ' All five option buttons pass 234 and 1040. The third argument is 3 for the first
                ' four and 0 for fv(342).
                fv(20) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(717507), 3, 234, 1040)
                fv(22) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(725508), 3, 234, 1040)
                fv(145) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(724636), 3, 234, 1040)
                fv(46) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(659180), 3, 234, 1040)
                fv(342) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(725551), 0, 234, 1040)

                fv(301) = c.BuildHeading(ResourceStrings.Lookup(564143))
                ' The input button uses the heading's own lookup, 564143, as its label, where the
                ' other branches use 564164, and it adds 1034 before the shared 510, 0, 80.
                fv(13) = c.Add_Input_Button(_ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)

                ' Branch 322 uses row id 2060 and 150. The next Add passes 170, 180.
                LabelLayout.AddRowWithOptions(2060, fv, c, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                c.Add(170, 180)
                fv(18) = c.BuildHeading(ResourceStrings.Lookup(564322))
                c.PushState()
                c.SetBounds(150, 60)
                ' The results option buttons all pass 2, 234 and 1041, so they share the 234 with
                ' the earlier option group but not the third argument or the last id.
                fv(21) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(717507), 2, 234, 1041)
                fv(310) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(725576), 2, 234, 1041)
                fv(311) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(725508), 2, 234, 1041)
                c.StoreState()
                c.PopState()
                ' The second column here uses 117 as its middle value, where branch 11 uses 120
                ' for its results second column.
                c.SetRange(290, 117, 60)
                fv(339) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564499), 2, 234, 1041)
                fv(340) = c.Add_Option_Button(_ButtonType.ListBox, ResourceStrings.Lookup(564844), 2, 234, 1041)
                c.RestoreStored()

                fv(19) = c.BuildHeading(ResourceStrings.Lookup(564588))
                c.PushState()
                c.SetBounds(70, 140)
                ' Each of the nine linked combo boxes in this block passes 1132 as its last id.
                ' Only the texts and the first id change between them.
                fv(336) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 1853, 1132)
                fv(157) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(323636), 1525, 1132)
                fv(158) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(652195), 1526, 1132)
                fv(337) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(296439), 1856, 1132)
                fv(338) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(564844), ResourceStrings.Lookup(725589), 1857, 1132)
                c.PopState()
                c.SetRange(290, 120, 140)
                ' After PopState, the last four linked buttons are built under SetRange(290, 120,
                ' 140), the same values branch 11 uses for this block.
                fv(153) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(659180), ResourceStrings.Lookup(725604), 1572, 1132)
                fv(154) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(725611), ResourceStrings.Lookup(725630), 2061, 1132)
                fv(155) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(558305), 1507, 1132)
                fv(159) = c.Add_Linked_Button(_ButtonType.ComboBox2, ResourceStrings.Lookup(65129), ResourceStrings.Lookup(80044), 1574, 1132)
        End Select

    End Sub


End Module
