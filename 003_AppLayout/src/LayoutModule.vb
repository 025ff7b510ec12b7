Imports PASS_15.Enums

Module LayoutModule

    ''' <summary>
    ''' Fills the panel state, entry-slot array, toolbar text and array size for the procedure
    ''' chosen by procedureId. All arguments are ByRef, so the caller's variables are replaced, not copies.
    ''' Cases 18 to 21 each rebuild LstTxt from scratch.
    ''' </summary>
    Public Sub PopulateLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef LstTxt() As String, ByRef cMale As LabelLayout.PanelState)

        ' There is no Case Else. Any procedureId outside 18 to 21 returns with title, lastIndex, LstTxt and
        ' cMale exactly as the caller passed them.
        Select Case procedureId


            Case 18

                ' All four cases set the same toolbar string, so the procedures differ only in
                ' their entry layout.
                title = StringTable.Lookup(596287)
                ' lastIndex must be at least the highest slot written below, here 313 (slots 312 and
                ' 313). A larger slot index throws IndexOutOfRangeException after the ReDim.
                lastIndex = 313
                ' ReDim without Preserve discards earlier contents. ReDim LstTxt(313) gives 314
                ' elements, 0 to 313, all Nothing until assigned.
                ReDim LstTxt(lastIndex)

                cMale.Add(273, 270, True)
                LstTxt(1) = cMale.BuildRow(2, 1542, cMale.NormalizeSelection(StringTable.Lookup(727317), ""), 250)
                ' Panel placement follows the order of calls on cMale, not the slot index. Slot
                ' 302 is assigned before slot 3, so renumbering a slot does not move its control,
                ' and reordering lines does.
                LstTxt(302) = cMale.BuildHeading(StringTable.Lookup(722523))
                LstTxt(312) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727383), 120)
                LstTxt(292) = cMale.BuildHeading(StringTable.Lookup(722659))
                LstTxt(3) = cMale.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2952)
                LstTxt(307) = cMale.AddRangeField(_RangeType.Prop01, StringTable.Lookup(722767), StringTable.Lookup(559404), 518, 2941)
                LstTxt(293) = cMale.BuildHeading(StringTable.Lookup(315051))
                LstTxt(5) = cMale.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                LstTxt(294) = cMale.BuildHeading(StringTable.Lookup(676221))
                LstTxt(2) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2949)
                ' The Deactivate/Activate pair wraps exactly one field, slot 313. Every field
                ' added after Activate is back in the normal state.
                cMale.Deactivate()
                LstTxt(313) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(725780), StringTable.Lookup(20279), 519, 2950)
                cMale.Activate()
                LstTxt(305) = cMale.BuildHeading(StringTable.Lookup(549505))
                LstTxt(8) = cMale.AddToolButton(_ToolButton.StdDev)
                LstTxt(306) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(722875), StringTable.Lookup(722898))
                ' The sub-heading and field between PushState and PopState (slots 311 and 310) are
                ' built under a state that PopState then discards. Slots 304 and 6 are built under
                ' the state from before the push.
                cMale.PushState()
                LstTxt(311) = cMale.BuildSubHeading(StringTable.Lookup(722997))
                LstTxt(310) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(658192), StringTable.Lookup(20279), 519, 2914)
                cMale.PopState()
                LstTxt(304) = cMale.BuildSubHeading(StringTable.Lookup(723056))
                LstTxt(6) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(723135), StringTable.Lookup(20279), 519, 2916)
                LstTxt(308) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723216), StringTable.Lookup(723241), 130)
                cMale.Add(185, 60)
                LstTxt(296) = cMale.BuildHeading(StringTable.Lookup(563484))
                LstTxt(11) = cMale.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                ' Passing cMale.Indent + 20 instead of a string offsets these two boxes 20 past
                ' the current indent. Case 21 omits the argument for the same slots.
                LstTxt(162) = cMale.AddCheckBox(StringTable.Lookup(563607), 1, 2104, cMale.Indent + 20)
                LstTxt(47) = cMale.AddCheckBox(StringTable.Lookup(563638), 1, 1450, cMale.Indent + 20)
                LstTxt(28) = cMale.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                cMale.Deactivate()
                LstTxt(112) = cMale.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                cMale.Activate()
                ' Runs after the slots above are assigned and before slot 90 onward. Moving it
                ' changes which entries of LstTxt are already filled when it receives the array
                ' and cMale.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, LstTxt, cMale)
                LstTxt(90) = cMale.AddDefaultCheckBox()
                LstTxt(300) = cMale.BuildHeading(StringTable.Lookup(563854))
                cMale.SetBounds(275, 60)
                LstTxt(20) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(723304))
                LstTxt(22) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(725857))
                LstTxt(301) = cMale.BuildHeading(StringTable.Lookup(564143))
                LstTxt(13) = cMale.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1543, LstTxt, cMale, 180)

                ' In every case, the second argument here equals the last argument of the
                ' AddStandardRow call just above: 180 here, 150 in cases 19 to 21.
                cMale.Add(170, 180)
                LstTxt(18) = cMale.BuildHeading(StringTable.Lookup(564322))
                cMale.SetBounds(220, 60)
                LstTxt(21) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(723304))
                LstTxt(19) = cMale.BuildHeading(StringTable.Lookup(564588))
                cMale.PushState()

                ' These bounds fall between PushState and PopState, so they cover only slots 150,
                ' 153 and 152. SetRange after PopState sets the layout for the remaining combo
                ' boxes.
                cMale.SetBounds(115, 140)
                LstTxt(150) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(725944), StringTable.Lookup(717603))
                LstTxt(153) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                LstTxt(152) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                cMale.PopState()
                cMale.SetRange(315, 150, 140)
                LstTxt(151) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(725987), StringTable.Lookup(723565))
                LstTxt(154) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723602), StringTable.Lookup(658192))
                LstTxt(309) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723625), StringTable.Lookup(722767))



            Case 19

                title = StringTable.Lookup(596287)
                ' The highest slot written in this case is 307, the deactivated field, so lastIndex
                ' cannot drop below 307.
                lastIndex = 307
                ReDim LstTxt(lastIndex)

                cMale.Add(247, 270, True)
                LstTxt(1) = cMale.BuildRow(2, 1544, cMale.NormalizeSelection(StringTable.Lookup(725639), ""), 270)
                LstTxt(304) = cMale.BuildHeading(StringTable.Lookup(722523))
                LstTxt(306) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727079), 120)
                LstTxt(292) = cMale.BuildHeading(StringTable.Lookup(717370))
                LstTxt(3) = cMale.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2942)
                LstTxt(293) = cMale.BuildHeading(StringTable.Lookup(315051))
                LstTxt(5) = cMale.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                LstTxt(294) = cMale.BuildHeading(StringTable.Lookup(676221))
                ' This case uses the GT0 range for slots 2 and 307, where case 18 uses SD for
                ' slots 2 and 313.
                LstTxt(2) = cMale.AddRangeField(_RangeType.GT0, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2953)
                cMale.Deactivate()
                LstTxt(307) = cMale.AddRangeField(_RangeType.GT0, StringTable.Lookup(727434), StringTable.Lookup(20279), 519, 2954)
                cMale.Activate()
                LstTxt(305) = cMale.BuildHeading(StringTable.Lookup(727513))
                LstTxt(8) = cMale.AddToolButton(_ToolButton.StdDev)
                LstTxt(6) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(718777), StringTable.Lookup(20279), 519, 2955)
                cMale.Add(210, 60)
                LstTxt(296) = cMale.BuildHeading(StringTable.Lookup(563484))
                LstTxt(11) = cMale.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                LstTxt(162) = cMale.AddCheckBox(StringTable.Lookup(563607), 1, 2104, cMale.Indent + 20)
                LstTxt(47) = cMale.AddCheckBox(StringTable.Lookup(563638), 1, 1450, cMale.Indent + 20)
                LstTxt(28) = cMale.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                cMale.Deactivate()
                LstTxt(112) = cMale.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                cMale.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, LstTxt, cMale)
                LstTxt(90) = cMale.AddDefaultCheckBox()
                LstTxt(300) = cMale.BuildHeading(StringTable.Lookup(563854))
                LstTxt(20) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(717507))
                LstTxt(22) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(727530))
                LstTxt(301) = cMale.BuildHeading(StringTable.Lookup(564143))
                LstTxt(13) = cMale.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1545, LstTxt, cMale, 150)

                cMale.Add(170, 150)
                LstTxt(18) = cMale.BuildHeading(StringTable.Lookup(564322))
                cMale.SetBounds(120, 60)
                LstTxt(21) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(717507))
                LstTxt(19) = cMale.BuildHeading(StringTable.Lookup(564588))
                cMale.PushState()

                cMale.SetBounds(115, 140)
                LstTxt(150) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727597), StringTable.Lookup(717603))
                LstTxt(153) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                LstTxt(152) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                cMale.PopState()
                cMale.SetRange(305, 165, 140)
                LstTxt(151) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727652), StringTable.Lookup(726028))
                LstTxt(154) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727693), StringTable.Lookup(718777))


            Case 20

                title = StringTable.Lookup(596287)
                ' The highest slot this code writes here is 306. Slot 307 is still allocated but
                ' not assigned below.
                lastIndex = 307
                ReDim LstTxt(lastIndex)

                cMale.Add(185, 270, True)
                LstTxt(1) = cMale.BuildRow(2, 1537, cMale.NormalizeSelection(StringTable.Lookup(726083), ""), 150)
                LstTxt(304) = cMale.BuildHeading(StringTable.Lookup(722523))
                LstTxt(306) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(726118), StringTable.Lookup(722609), 120)
                LstTxt(292) = cMale.BuildHeading(StringTable.Lookup(717370))
                ' Here slot 2 holds the CL field and slot 3 the RE field. Cases 18, 19 and 21 put
                ' CL in slot 3 and use slot 2 for an SD or GT0 field, so a slot index does not
                ' mean the same entry across cases.
                LstTxt(2) = cMale.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2957)
                LstTxt(293) = cMale.BuildHeading(StringTable.Lookup(315051))
                LstTxt(5) = cMale.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(726141), 309, 1027)
                LstTxt(294) = cMale.BuildHeading(StringTable.Lookup(676221))
                LstTxt(3) = cMale.AddRangeField(_RangeType.RE, StringTable.Lookup(726168), StringTable.Lookup(37068), 1541, 2958)
                cMale.Add(185, 60)
                LstTxt(296) = cMale.BuildHeading(StringTable.Lookup(563484))
                LstTxt(11) = cMale.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                LstTxt(162) = cMale.AddCheckBox(StringTable.Lookup(563607), 1, 2104, cMale.Indent + 20)
                LstTxt(47) = cMale.AddCheckBox(StringTable.Lookup(563638), 1, 1450, cMale.Indent + 20)
                LstTxt(28) = cMale.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                cMale.Deactivate()
                LstTxt(112) = cMale.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                cMale.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, LstTxt, cMale)
                LstTxt(90) = cMale.AddDefaultCheckBox()
                LstTxt(300) = cMale.BuildHeading(StringTable.Lookup(563854))
                cMale.SetBounds(125, 60)
                LstTxt(20) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(726199), StringTable.Lookup(726220))
                LstTxt(22) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(717507))
                LstTxt(301) = cMale.BuildHeading(StringTable.Lookup(564143))
                LstTxt(13) = cMale.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1538, LstTxt, cMale, 150)

                cMale.Add(170, 150)
                LstTxt(18) = cMale.BuildHeading(StringTable.Lookup(564322))
                cMale.SetBounds(105, 60)
                LstTxt(21) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(726253), StringTable.Lookup(726220))
                LstTxt(19) = cMale.BuildHeading(StringTable.Lookup(564588))
                cMale.PushState()

                cMale.SetBounds(115, 140)
                LstTxt(150) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727730), StringTable.Lookup(717603))
                LstTxt(153) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                ' Only two combo boxes sit inside the pushed state here. Slots 152 and 151 are
                ' placed after PopState under SetRange, unlike the other cases.
                cMale.PopState()
                cMale.SetRange(325, 115, 140)
                LstTxt(152) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(726317), StringTable.Lookup(726168))
                LstTxt(151) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))

            Case 21

                title = StringTable.Lookup(596287)
                ' Slots 312 and 313 are written below, so lastIndex stays 313 as in case 18.
                lastIndex = 313
                ReDim LstTxt(lastIndex)

                cMale.Add(277, 270, True)
                LstTxt(1) = cMale.BuildRow(2, 1550, cMale.NormalizeSelection(StringTable.Lookup(727317), ""), 270)
                LstTxt(302) = cMale.BuildHeading(StringTable.Lookup(722523))
                LstTxt(312) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(727360), StringTable.Lookup(727383), 120)
                LstTxt(292) = cMale.BuildHeading(StringTable.Lookup(722659))
                LstTxt(3) = cMale.AddRangeField(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2942)
                LstTxt(307) = cMale.AddRangeField(_RangeType.Prop01, StringTable.Lookup(722767), StringTable.Lookup(559404), 518, 2959)
                LstTxt(293) = cMale.BuildHeading(StringTable.Lookup(315051))
                LstTxt(5) = cMale.AddRangeField(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(696333), 309, 1027)
                LstTxt(294) = cMale.BuildHeading(StringTable.Lookup(676221))
                LstTxt(2) = cMale.AddRangeField(_RangeType.GT0, StringTable.Lookup(725703), StringTable.Lookup(20279), 519, 2953)
                cMale.Deactivate()
                ' As in case 19, the deactivated field uses GT0 and the same lookups, but it goes
                ' in slot 313 instead of 307.
                LstTxt(313) = cMale.AddRangeField(_RangeType.GT0, StringTable.Lookup(727434), StringTable.Lookup(20279), 519, 2954)
                cMale.Activate()
                LstTxt(305) = cMale.BuildHeading(StringTable.Lookup(727513))
                LstTxt(8) = cMale.AddToolButton(_ToolButton.StdDev)
                LstTxt(306) = cMale.AddButton(_ButtonType.List_42, StringTable.Lookup(727785), StringTable.Lookup(727808))
                cMale.PushState()
                LstTxt(311) = cMale.BuildSubHeading(StringTable.Lookup(727887))
                LstTxt(310) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(727926), StringTable.Lookup(20279), 519, 2961)
                cMale.PopState()
                LstTxt(304) = cMale.BuildSubHeading(StringTable.Lookup(727953))
                LstTxt(6) = cMale.AddRangeField(_RangeType.SD, StringTable.Lookup(728012), StringTable.Lookup(20279), 519, 2962)
                LstTxt(308) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(728095), StringTable.Lookup(723241), 110)
                cMale.Add(185, 60)
                LstTxt(296) = cMale.BuildHeading(StringTable.Lookup(563484))
                ' Unlike cases 18 to 20, this case writes no check box to slot 11, and these two
                ' boxes get no extra indent argument.
                LstTxt(162) = cMale.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
                LstTxt(47) = cMale.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
                LstTxt(28) = cMale.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                cMale.Deactivate()
                LstTxt(112) = cMale.AddButton2(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                cMale.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, LstTxt, cMale)
                LstTxt(90) = cMale.AddDefaultCheckBox()
                LstTxt(300) = cMale.BuildHeading(StringTable.Lookup(563854))
                cMale.SetBounds(225, 60)
                LstTxt(20) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(723304))
                LstTxt(22) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(727530))
                LstTxt(301) = cMale.BuildHeading(StringTable.Lookup(564143))
                LstTxt(13) = cMale.AddButton(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(1552, LstTxt, cMale, 150)

                cMale.Add(170, 150)
                LstTxt(18) = cMale.BuildHeading(StringTable.Lookup(564322))
                cMale.SetBounds(225, 60)
                LstTxt(21) = cMale.AddButton(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(723304))
                LstTxt(19) = cMale.BuildHeading(StringTable.Lookup(564588))
                cMale.PushState()

                cMale.SetBounds(115, 140)
                LstTxt(150) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727597), StringTable.Lookup(717603))
                LstTxt(153) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723493), StringTable.Lookup(255454))
                LstTxt(152) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(717659), StringTable.Lookup(717391))
                cMale.PopState()
                cMale.SetRange(325, 140, 140)
                LstTxt(151) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727652), StringTable.Lookup(723565))
                LstTxt(154) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(727693), StringTable.Lookup(718777))
                LstTxt(309) = cMale.AddButton(_ButtonType.ComboBox2, StringTable.Lookup(723625), StringTable.Lookup(722767))


        End Select

    End Sub

End Module
