' Builds one of four layouts on a shared panel, chosen by an integer procedure number. It does
' this by replacing the caller's title, slot array and upper bound, then issuing an ordered series
' of calls on the panel object. Each branch sizes items with ReDim and stores each returned entry
' in a fixed slot number, so a slot means the same thing only where the branches agree. Add,
' SetBounds, SetRange, PushState/PopState and Deactivate/Activate are interleaved with entry
' creation on the same panel. LabelLayout.LoadEntryValues and LabelLayout.AddStandardRow receive
' items and panel midway, so call order matters throughout. StringTable.Lookup supplies the text
' arguments by numeric key.
Imports PASS_15.Enums

''' <summary>
''' Holds only PopulateLayout; being a Module, its member is implicitly Shared and can be called
''' without an instance.
''' </summary>
Module LayoutModule

    ''' <summary>
    ''' Fills the panel state, entry-slot array, toolbar text and array size for the procedure
    ''' chosen by procedureId. All arguments are ByRef, so the caller's variables are replaced, not copies.
    ''' Cases 18 to 21 each rebuild items from scratch.
    ''' </summary>
    Public Sub PopulateLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' There is no Case Else. Any procedureId outside 18 to 21 returns with title, lastIndex, items and
        ' panel exactly as the caller passed them.
        Select Case procedureId


            ' Case 18 is the widest layout. It fills slots up to 313, including the pushed block
            ' at 310 and 311 and the combo at 308, which cases 19 and 20 do not create.
            Case 18

                ' All four cases set title from key 596287, so the toolbar text is the same for
                ' every procedure and only the layout differs.
                title = StringTable.Lookup(596287)
                ' lastIndex must be at least the highest slot written below, here 313 (slots 312 and
                ' 313). A larger slot index throws IndexOutOfRangeException after the ReDim.
                lastIndex = 313
                ' ReDim without Preserve discards earlier contents. ReDim items(313) gives 314
                ' elements, 0 to 313, all Nothing until assigned.
                ReDim items(lastIndex)

                ' Each case opens with an Add whose first argument differs (273 here, 247, 185 and
                ' 277 in cases 19 to 21), while 270 and True are shared.
                panel.Add(273, 270, True)
                ' The 1542 passed here pairs with 1543 in the AddStandardRow call later in this
                ' case. Cases 19, 20 and 21 use 1544/1545, 1537/1538 and 1550/1552, so keep both
                ' numbers in step when copying a case.
                items(1) = panel.BuildRow(2, 1542, panel.NormalizeSelection(StringTable.Lookup(727317), ""), 250)
                ' Panel placement follows the order of calls on panel, not the slot index. Slot
                ' 302 is assigned before slot 3, so renumbering a slot does not move its control,
                ' and reordering lines does.
                items(302) = panel.BuildHeading(StringTable.Lookup(722523))
                ' In cases 18 and 21, slot 312 holds the first List_42 button and slot 306 the
                ' second. Cases 19 and 20 put the first one in 306, so code reading a slot must
                ' know which procedure filled it.
                items(312) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727383), 120)
                items(292) = panel.BuildHeading(StringTable.Lookup(722659))
                ' Slot 3 holds the CL range field here and in cases 19 and 21, but case 20 puts
                ' its CL field in slot 2 and an RE field in slot 3.
                items(3) = panel.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2952)
                ' The Prop01 field exists only in cases 18 and 21, both at slot 307. Case 19 uses
                ' slot 307 for its deactivated GT0 field instead.
                items(307) = panel.AddRangeField(_RangeType.Prop01, StringTable.Lookup(722767), StringTable.Lookup(559404), 518, 2941)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(676221))
                ' Case 18 uses _RangeType.SD for slot 2 and its deactivated partner, with keys
                ' 2949 and 2950. Cases 19 and 21 use GT0 for the same pair with keys 2953 and
                ' 2954.
                items(2) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2949)
                ' In every case each Deactivate is followed by exactly one assignment and then
                ' Activate. Any line inserted between them falls inside the pair.
                panel.Deactivate()
                items(313) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(725780), StringTable.Lookup(20279), 519, 2950)
                panel.Activate()
                items(305) = panel.BuildHeading(StringTable.Lookup(549505))
                ' Slot 8 gets the StdDev tool button in cases 18, 19 and 21; case 20 assigns no
                ' slot 8.
                items(8) = panel.AddToolButton(_ToolButton.StdDev)
                ' No fourth argument is passed here, whereas the List_42 call for slot 312 passes
                ' 120.
                items(306) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(722875), StringTable.Lookup(722898))
                ' PushState and PopState enclose only slots 311 and 310. Each case pairs every
                ' PushState with one PopState, so the two calls must stay together when editing.
                panel.PushState()
                items(311) = panel.BuildSubHeading(StringTable.Lookup(722997))
                items(310) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(658192), StringTable.Lookup(20279), 519, 2914)
                panel.PopState()
                ' Slot 304 is a subheading here and in case 21, while cases 19 and 20 use it for a
                ' plain heading near the start.
                items(304) = panel.BuildSubHeading(StringTable.Lookup(723056))
                items(6) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(723135), StringTable.Lookup(20279), 519, 2916)
                ' The last argument is 130 here and 110 for the same slot in case 21.
                items(308) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723216), StringTable.Lookup(723241), 130)
                ' The second Add passes 185, 60 here and in cases 20 and 21; case 19 passes 210.
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' Cases 18 to 20 assign slot 11. No line of case 21 does, so slot 11 there is
                ' Nothing unless a called helper fills it.
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                ' Passing panel.Indent + 20 instead of a string offsets these two boxes 20 past
                ' the current indent. Case 21 omits the argument for the same slots.
                items(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                ' The slot 112 call is identical in all four cases, including the trailing 0 and
                ' 205.
                items(112) = panel.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' Runs after the slots above are assigned and before slot 90 onward. Moving it
                ' changes which entries of items are already filled when it receives the array
                ' and panel.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, panel)
                ' Slot 90 is assigned after LoadEntryValues in every case. Anything that helper
                ' writes to slot 90 is therefore replaced here.
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                ' The width passed here varies by case: 275 here, 125 in case 20 and 225 in case
                ' 21. Case 19 makes no SetBounds call at this point.
                panel.SetBounds(275, 60)
                items(20) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(723304))
                items(22) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(725857))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' The 180 passed here matches the second argument of the panel.Add on the next
                ' line. Cases 19 to 21 use 150 for both, so change the two together.
                LabelLayout.AddStandardRow(1543, items, panel, 180)

                panel.Add(170, 180)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' This SetBounds width is 220 here, 120 in case 19, 105 in case 20 and 225 in case
                ' 21.
                panel.SetBounds(220, 60)
                items(21) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(723304))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()

                ' Every case calls SetBounds(115, 140) just after PushState. The later SetRange
                ' always ends with 140, matching the second argument here.
                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(725944), StringTable.Lookup(717603))
                items(153) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                ' Case 20 omits this combo from the pushed block and creates slot 152 after
                ' SetRange instead, with different text.
                items(152) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                panel.PopState()
                ' SetRange runs after PopState. Its first two arguments differ per case (315, 150
                ' here; 305, 165; 325, 115; 325, 140), while the third is always 140.
                panel.SetRange(315, 150, 140)
                items(151) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(725987), StringTable.Lookup(723565))
                items(154) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723602), StringTable.Lookup(658192))
                ' Slot 309 reuses key 722767, the label of the Prop01 field in slot 307. It
                ' appears only in cases 18 and 21, the two cases that have that field.
                items(309) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723625), StringTable.Lookup(722767))



            ' Case 19 drops the Prop01 field, the pushed block and the 308 combo of case 18, so
            ' its deactivated field takes slot 307 rather than 313.
            Case 19

                title = StringTable.Lookup(596287)
                ' The highest slot written in this case is 307, the deactivated field, so lastIndex
                ' cannot drop below 307.
                lastIndex = 307
                ' ReDim items(307) yields 308 elements, 0 to 307, and replaces any array the
                ' caller passed in.
                ReDim items(lastIndex)

                panel.Add(247, 270, True)
                ' The width argument is 270 here and in case 21, 250 in case 18 and 150 in case
                ' 20.
                items(1) = panel.BuildRow(2, 1544, panel.NormalizeSelection(StringTable.Lookup(725639), ""), 270)
                items(304) = panel.BuildHeading(StringTable.Lookup(722523))
                items(306) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727079), 120)
                items(292) = panel.BuildHeading(StringTable.Lookup(717370))
                items(3) = panel.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2942)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(676221))
                items(2) = panel.AddRangeField(_RangeType.GT0, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2953)
                panel.Deactivate()
                items(307) = panel.AddRangeField(_RangeType.GT0, StringTable.Lookup(727434), StringTable.Lookup(20279), 519, 2954)
                panel.Activate()
                items(305) = panel.BuildHeading(StringTable.Lookup(727513))
                items(8) = panel.AddToolButton(_ToolButton.StdDev)
                ' Slot 6 follows the tool button directly. There is no second List_42 button or
                ' pushed block before it, unlike cases 18 and 21.
                items(6) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(718777), StringTable.Lookup(20279), 519, 2955)
                panel.Add(210, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                items(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                ' The second arguments for slots 20 and 21 use key 717507 here; cases 18 and 21
                ' use 723304.
                items(20) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                items(22) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(727530))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' 1545 pairs with 1544 in the BuildRow call for slot 1, and 150 matches the Add on
                ' the next line.
                LabelLayout.AddStandardRow(1545, items, panel, 150)

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(120, 60)
                items(21) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()

                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727597), StringTable.Lookup(717603))
                items(153) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                items(152) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                panel.PopState()
                ' SetRange(305, 165, 140) here, unlike the other cases.
                panel.SetRange(305, 165, 140)
                items(151) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727652), StringTable.Lookup(726028))
                ' Case 19 ends at slot 154 and creates no slot 309 combo.
                items(154) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727693), StringTable.Lookup(718777))


            ' Case 20 assigns no slot 6, 8 or 154 and makes no Deactivate call. Its highest
            ' directly written slot is 306, so slot 307 is not assigned by these lines.
            Case 20

                title = StringTable.Lookup(596287)
                lastIndex = 307
                ' As in case 19, this produces 308 elements, all Nothing until assigned.
                ReDim items(lastIndex)

                panel.Add(185, 270, True)
                items(1) = panel.BuildRow(2, 1537, panel.NormalizeSelection(StringTable.Lookup(726083), ""), 150)
                items(304) = panel.BuildHeading(StringTable.Lookup(722523))
                items(306) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(726118), StringTable.Lookup(722609), 120)
                items(292) = panel.BuildHeading(StringTable.Lookup(717370))
                ' Here the CL field goes into slot 2, the reverse of the other cases.
                items(2) = panel.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2957)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(726141), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(676221))
                ' The RE field uses 1541 and 2958, where the other range fields pass 518, 519 or
                ' 309 as the fourth argument.
                items(3) = panel.AddRangeField(_RangeType.RE, StringTable.Lookup(726168), StringTable.Lookup(37068), 1541, 2958)
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                items(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                ' SetBounds(125, 60) here; case 18 uses 275 and case 21 uses 225 at this point.
                panel.SetBounds(125, 60)
                items(20) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(726199), StringTable.Lookup(726220))
                items(22) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(717507))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' 1538 pairs with 1537 in the BuildRow call for slot 1, and 150 matches the
                ' following Add.
                LabelLayout.AddStandardRow(1538, items, panel, 150)

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(105, 60)
                items(21) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(726253), StringTable.Lookup(726220))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()

                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727730), StringTable.Lookup(717603))
                items(153) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                ' Only two combos sit inside the pushed block in this case.
                panel.PopState()
                ' SetRange(325, 115, 140) continues after PopState.
                panel.SetRange(325, 115, 140)
                items(152) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(726317), StringTable.Lookup(726168))
                ' Slot 151 here gets keys 717659 and 717391, which the other cases give to slot
                ' 152.
                items(151) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))

            ' Case 21 follows case 18 slot for slot, but uses GT0 instead of SD for slots 2 and
            ' 313, different keys and widths, and no slot 11 checkbox.
            Case 21

                title = StringTable.Lookup(596287)
                ' Slots 312 and 313 are written below, so lastIndex stays 313 as in case 18.
                lastIndex = 313
                ReDim items(lastIndex)

                ' The first Add passes 277 here.
                panel.Add(277, 270, True)
                items(1) = panel.BuildRow(2, 1550, panel.NormalizeSelection(StringTable.Lookup(727317), ""), 270)
                items(302) = panel.BuildHeading(StringTable.Lookup(722523))
                items(312) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727383), 120)
                items(292) = panel.BuildHeading(StringTable.Lookup(722659))
                items(3) = panel.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2942)
                items(307) = panel.AddRangeField(_RangeType.Prop01, StringTable.Lookup(722767), StringTable.Lookup(559404), 518, 2959)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(5) = panel.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(676221))
                items(2) = panel.AddRangeField(_RangeType.GT0, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2953)
                panel.Deactivate()
                items(313) = panel.AddRangeField(_RangeType.GT0, StringTable.Lookup(727434), StringTable.Lookup(20279), 519, 2954)
                panel.Activate()
                items(305) = panel.BuildHeading(StringTable.Lookup(727513))
                items(8) = panel.AddToolButton(_ToolButton.StdDev)
                items(306) = panel.AddButton(_ButtonType.List_42, StringTable.Lookup(727785), StringTable.Lookup(727808))
                panel.PushState()
                items(311) = panel.BuildSubHeading(StringTable.Lookup(727887))
                items(310) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(727926), StringTable.Lookup(20279), 519, 2961)
                panel.PopState()
                items(304) = panel.BuildSubHeading(StringTable.Lookup(727953))
                items(6) = panel.AddRangeField(_RangeType.SD, StringTable.Lookup(728012), StringTable.Lookup(20279), 519, 2962)
                ' The width is 110 here against 130 in case 18.
                items(308) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(728095), StringTable.Lookup(723241), 110)
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' No slot 11 checkbox precedes slot 162 in this case.
                items(162) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))
                ' Both SetBounds calls in this case pass 225, 60.
                panel.SetBounds(225, 60)
                items(20) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(723304))
                items(22) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(727530))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' 1552 pairs with 1550 in the BuildRow call for slot 1, and 150 matches the
                ' following Add.
                LabelLayout.AddStandardRow(1552, items, panel, 150)

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(225, 60)
                items(21) = panel.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(723304))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()

                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727597), StringTable.Lookup(717603))
                items(153) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                items(152) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                panel.PopState()
                ' SetRange(325, 140, 140) here.
                panel.SetRange(325, 140, 140)
                items(151) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727652), StringTable.Lookup(723565))
                items(154) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727693), StringTable.Lookup(718777))
                ' As in case 18, slot 309 closes the layout with key 722767.
                items(309) = panel.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723625), StringTable.Lookup(722767))


        End Select

    End Sub

End Module
