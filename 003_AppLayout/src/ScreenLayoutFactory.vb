''' <summary>
''' Builds the control lists for the Cox regression sample-size input screens; BuildScreen is its
''' only member.
''' </summary>
Module ScreenLayoutFactory
    ''' <summary>
    ''' Fills title, lastIndex and U_Name_Array for the screen chosen by screenId, and adds
    ''' that screen's controls to U_S in on-screen order. Each U_Name_Array index holds what the U_S
    ''' call returned for one control, so an index must keep meaning the same control. Moving a call
    ''' changes where its control is placed, because every call follows the one before it.
    ''' </summary>
    Public Sub BuildScreen(ByRef screenId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef U_Name_Array() As String, ByRef U_S As LabelLayout.PanelState)

        Dim T_Text, T_Part1, T_Part2, T_Part3, T_Part4, T_Part5 As String
        Dim T_Top_out1 As Integer
        Dim T_Ids1, T_Ids2 As LabelLayout.ControlIds

        ' Only 397 and 410 are handled. For any other value nothing runs, and title,
        ' lastIndex, U_Name_Array and U_S keep whatever the caller passed in.
        Select Case screenId
            ' The full screen. Case 410 builds the same screen without some sections, so a shared
            ' control changed here usually needs the same change there.
            Case 397

                title = StringTable.Lookup(589588)
                ' lastIndex must be set before the ReDim below, which takes the array size from
                ' it.
                lastIndex = 650

                ' The upper bound is 650, so the valid indices are 0 to 650 (651 slots); the
                ' highest index written here is 630. Writing to any index above lastIndex throws
                ' IndexOutOfRangeException. Because there is no Preserve, the caller's array is
                ' replaced by a new one, and any index not assigned below stays Nothing.
                ReDim U_Name_Array(lastIndex)

                U_S.Add(244, 270, True)

                T_Part1 = StringTable.Lookup(589780)
                T_Part2 = StringTable.Lookup(589903)
                T_Part3 = StringTable.Lookup(590020)
                ' StringTable.Lookup(34324) goes between each pair of parts, so the three parts
                ' become three items with two separators: Part1, sep, Part2, sep, Part3. The same
                ' separator joins every multi-part list in this routine.
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                T_Text = U_S.NormalizeSelection(T_Text, "")

                ' The screen's first row. Case 410 passes 1160 and width 120 here and joins only
                ' the first two parts.
                U_Name_Array(1) = U_S.BuildRow(1, 1149, T_Text, 260)

                ' These two labels share 550 and the trailing 0, 1. They differ only in the third
                ' argument, -3 against 17.
                U_Name_Array(42) = U_S.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)

                U_Name_Array(43) = U_S.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)

                U_Name_Array(303) = U_S.BuildHeading(StringTable.Lookup(559110))

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(590107), "")

                U_Name_Array(10) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590271), StringTable.Lookup(590292) + T_Text, 216)

                ' Only controls 179 and 180 are added between this Deactivate and the Activate
                ' below. Every Deactivate in this routine is closed by an Activate before the next
                ' ordinary control is added, so a new control belongs outside such a pair unless
                ' it is part of that group.
                U_S.Deactivate()

                ' The two combos differ only in the fourth argument (500 against 575). Their
                ' captions come from separate lookups.
                U_Name_Array(179) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590315), StringTable.Lookup(590338), 50, 500, 20)

                U_Name_Array(180) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590343), StringTable.Lookup(590366), 50, 575, 20)

                U_S.Activate()

                U_Name_Array(7) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590371), StringTable.Lookup(559214), 216)

                U_Name_Array(163) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 120)

                U_Name_Array(38) = U_S.BuildHeading(StringTable.Lookup(559349))

                U_Name_Array(292) = U_S.BuildHeading(StringTable.Lookup(559360))

                ' The last two numbers are 1286 and 239 for power, and 908 and 241 for alpha. Case
                ' 410 keeps 1286 and 908 but passes 3715 and 3716.
                U_Name_Array(9) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(585577), 1286, 239)

                U_Name_Array(8) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 241)

                U_Name_Array(293) = U_S.BuildHeading(StringTable.Lookup(315051))

                T_Part1 = StringTable.Lookup(590392)
                T_Part2 = StringTable.Lookup(590441)
                T_Part3 = StringTable.Lookup(590480)
                T_Part4 = StringTable.Lookup(590521)
                ' Four items joined with the same separator: Part1, sep, Part2, sep, Part3, sep,
                ' Part4. The joined text is appended to the prefix from 559614.
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3 + StringTable.Lookup(34324) + T_Part4

                U_Name_Array(600) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + T_Text, 325)

                ' The three NGroup boxes (606, 617, 597) share type, unit lookup 2002 and 1794.
                ' They differ only in their label and the last number (3282, 1064, 3284).
                U_Name_Array(606) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)

                U_Name_Array(617) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                U_Name_Array(597) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)

                U_Name_Array(598) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                U_Name_Array(629) = U_S.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                U_Name_Array(630) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                T_Part1 = StringTable.Lookup(590560)
                T_Part2 = StringTable.Lookup(590579)
                T_Part3 = StringTable.Lookup(590588)
                ' The parts are read again from new lookups, so nothing from the list above
                ' carries into this one.
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                ' The second list box reuses prefix 559614. The two boxes after it reuse the
                ' caption lookups of 598 and 630, but take 3285 and 3287 in place of 3283 and
                ' 3289, so the two sets keep separate last arguments.
                U_Name_Array(601) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) + T_Text, 325)

                U_Name_Array(622) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)

                U_Name_Array(628) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)

                U_Name_Array(294) = U_S.BuildHeading(StringTable.Lookup(559948))

                U_Name_Array(168) = U_S.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)

                ' The InputSpreadsheet tool button is added with 0 and 2909 at the top of several
                ' sections (534, 535, 536, 537), each under its own index.
                U_Name_Array(534) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                T_Part2 = StringTable.Lookup(590620)
                T_Part3 = StringTable.Lookup(590709)
                T_Part4 = StringTable.Lookup(590810)
                T_Part5 = StringTable.Lookup(590921)
                ' Builds four items, each leaving out one of Part2 to Part5 in turn, then appends
                ' Lookup(591044) after the last item. With parts B, C, D, E and separator "|", the
                ' text is "CDE|BDE|BCE|BCD" followed by the tail. T_Part1 is not read here.
                T_Text = T_Part3 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part4 + StringTable.Lookup(591044)

                U_Name_Array(31) = U_S.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2374, 611, T_Text, 160)

                ' BuildItemList is called with 10 here and with 20 before index 533. The two
                ' results are kept at 200 and 40.
                U_Name_Array(200) = U_S.BuildItemList(10)

                ' From here the inputs come in blocks of four: a value, a list box, a second
                ' value, and one input added between Deactivate and Activate. The later blocks use
                ' consecutive indices 211–214, 221–224 and 231–234; the first uses 161, 2, 3, 4.
                U_Name_Array(161) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591053), StringTable.Lookup(591080))

                U_Name_Array(2) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591149), StringTable.Lookup(591172))

                U_Name_Array(3) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591237), StringTable.Lookup(591264))

                U_S.Deactivate()

                U_Name_Array(4) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591337), StringTable.Lookup(591366))

                U_S.Activate()

                U_Name_Array(211) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591419), StringTable.Lookup(591446))

                U_Name_Array(212) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591517), StringTable.Lookup(591540))

                U_Name_Array(213) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591613), StringTable.Lookup(591636))

                U_S.Deactivate()

                U_Name_Array(214) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591711), StringTable.Lookup(591740))

                U_S.Activate()

                U_Name_Array(221) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(591809), StringTable.Lookup(591836))

                U_Name_Array(222) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591907), StringTable.Lookup(591930))

                U_Name_Array(223) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592003), StringTable.Lookup(592030))

                U_S.Deactivate()

                ' 224 reuses second lookup 591366 from control 4, so changing that string changes
                ' both captions.
                U_Name_Array(224) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(592105), StringTable.Lookup(591366))

                U_S.Activate()

                ' Combos 225 and 235 come after the third and fourth blocks only, each with width
                ' 120.
                U_Name_Array(225) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592134), StringTable.Lookup(592161), 120)

                U_Name_Array(231) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592224), StringTable.Lookup(592251))

                U_Name_Array(232) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(592316), StringTable.Lookup(592339))

                U_Name_Array(233) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592412), StringTable.Lookup(592439))

                U_S.Deactivate()

                U_Name_Array(234) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(592508), StringTable.Lookup(592537))

                U_S.Activate()

                U_Name_Array(235) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592596), StringTable.Lookup(592623), 120)

                U_Name_Array(40) = U_S.BuildItemList(20)

                U_Name_Array(533) = U_S.AddLabel(StringTable.Lookup(592664))

                ' Starts the next block with 280 and 260. The first block used 244 and 270.
                U_S.Add(280, 260, True)

                U_Name_Array(306) = U_S.BuildHeading(StringTable.Lookup(592834))

                U_Name_Array(535) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                U_Name_Array(167) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592901), StringTable.Lookup(592924))

                U_Name_Array(162) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592953), StringTable.Lookup(592976))

                U_Name_Array(528) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593009), StringTable.Lookup(593032), 200)

                U_Name_Array(310) = U_S.BuildHeading(StringTable.Lookup(593101))

                U_Name_Array(536) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                U_Name_Array(312) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(593164), StringTable.Lookup(593187))

                ' The inputs in this group pass U_S.Indent + 10 and U_S.Margin - 10. Their offsets
                ' are taken from the current Indent and Margin at the time of the call, so they
                ' follow any change to those values.
                U_Name_Array(323) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H2, StringTable.Lookup(593258), StringTable.Lookup(593285), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(530) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593360), StringTable.Lookup(593383), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(215) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T2, StringTable.Lookup(593464), StringTable.Lookup(593491), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(216) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593566), StringTable.Lookup(593589), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(226) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S2, StringTable.Lookup(593670), StringTable.Lookup(593697), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(227) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593782), StringTable.Lookup(593805), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(236) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M2, StringTable.Lookup(593886), StringTable.Lookup(593913), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(237) = U_S.AddButton2(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593994), StringTable.Lookup(594017), U_S.Indent + 10, U_S.Margin - 10)

                ' 313 opens the group-1 rows, just as 312 opens the group-2 rows above.
                U_Name_Array(313) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(594098), StringTable.Lookup(594121))

                U_Name_Array(324) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H1, StringTable.Lookup(594196), StringTable.Lookup(594223), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(531) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594302), StringTable.Lookup(594325), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(217) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T1, StringTable.Lookup(594406), StringTable.Lookup(594433), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(218) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594512), StringTable.Lookup(594535), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(228) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S1, StringTable.Lookup(594616), StringTable.Lookup(594643), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(229) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594720), StringTable.Lookup(594743), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(238) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M1, StringTable.Lookup(594824), StringTable.Lookup(594851), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(239) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594936), StringTable.Lookup(594959), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(529) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(595040), StringTable.Lookup(595063), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(305) = U_S.BuildHeading(StringTable.Lookup(595138))

                U_Name_Array(537) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                ' Both GE0_Accrual and Times_Total_Int boxes pass 339, with last numbers 2629 and
                ' 2631.
                U_Name_Array(164) = U_S.AddRangeBox(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(595205), StringTable.Lookup(20279), 339, 2629)

                U_Name_Array(44) = U_S.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595264), 0, 2153, 2855, StringTable.Lookup(595297), 260)

                ' 169 passes 2152 and 2857, next to 2153 and 2855 used by list box 44 just above.
                U_Name_Array(169) = U_S.AddVarSelCombo(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(595330), StringTable.Lookup(595383), 2152, 2857)

                U_Name_Array(165) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Times_Total_Int, StringTable.Lookup(595390), StringTable.Lookup(9032), 339, 2631)

                ' This Add takes four arguments, unlike the three-argument calls elsewhere.
                ' Everything from here to PopulateButtonLabels is built only in case 397.
                U_S.Add(235, 130, 0, True)

                U_Name_Array(343) = U_S.BuildHeading(StringTable.Lookup(561164))

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(561205), "")

                U_Name_Array(326) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561373), StringTable.Lookup(561394) + T_Text)

                ' The PushState here is matched by the PopState below. Keep the two paired around
                ' sub-heading 345 and its six controls.
                U_S.PushState()

                U_Name_Array(345) = U_S.BuildSubHeading(StringTable.Lookup(561473))

                ' Two runs of three: a combo, a list box, and a combo added between Deactivate and
                ' Activate (325/332/333 and 328/339/340). Both combos 333 and 340 use lookup
                ' 561745 and the numbers 75, 455, 25.
                U_Name_Array(325) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561514), StringTable.Lookup(561533), 60)

                U_Name_Array(332) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561596), StringTable.Lookup(561617), 170)

                U_S.Deactivate()

                U_Name_Array(333) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561724), StringTable.Lookup(561745), 75, 455, 25)

                U_S.Activate()

                U_Name_Array(336) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561750), StringTable.Lookup(561771), 150)

                U_Name_Array(328) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561852), StringTable.Lookup(561873), 60)

                U_Name_Array(339) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561940), StringTable.Lookup(561961), 170)

                U_S.Deactivate()

                U_Name_Array(340) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(562066), StringTable.Lookup(561745), 75, 455, 25)

                U_S.Activate()

                U_S.PopState()

                U_Name_Array(346) = U_S.BuildSubHeading(StringTable.Lookup(562087))

                ' This part is for the first analysis. The second, starting at heading 431, has
                ' the same caption and prefix but uses the secondary labels, index 432, and width 230
                ' instead of 240 for its check box. Both pass 60, 0, 115.
                U_Name_Array(349) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + U_S.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)

                U_S.Deactivate()

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(562182), "")

                ' Check box 330 is the only control added between this Deactivate and Activate.
                ' Its text is normalized just before.
                U_Name_Array(330) = U_S.AddCheckBox(StringTable.Lookup(562362), 1, 256, T_Text, 240)

                U_S.Activate()

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(562391), "")

                U_Name_Array(331) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562575), StringTable.Lookup(562596) + T_Text, 170, 0, 170)

                ' Receives U_Name_Array only after indices 326 to 331 of this section are
                ' assigned. Controls added to the section belong above this call.
                ButtonLabelTable.PopulateButtons(2, U_Name_Array, U_S)

                ' CurrentIndex is lowered by one right after this Add, a step no other Add in this
                ' routine has. Keep the two lines together.
                U_S.Add(140, 235)
                U_S.CurrentIndex -= 1

                ' Uses the same heading lookup 561164 as heading 343.
                U_Name_Array(431) = U_S.BuildHeading(StringTable.Lookup(561164))

                U_Name_Array(432) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + U_S.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)

                U_S.Deactivate()

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(562651), "")

                U_Name_Array(433) = U_S.AddCheckBox(StringTable.Lookup(562362), 1, 256, T_Text, 230)

                U_S.Activate()

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(562831), "")

                U_Name_Array(435) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563003), StringTable.Lookup(563024) + T_Text)

                ' The second section calls PopulateButtonLabels, where the first called
                ' PopulateButtons. Both pass 2 and run after their section's controls are
                ' assigned.
                ButtonLabelTable.PopulateButtonLabels(2, U_Name_Array, U_S)

                U_S.Add(250, 100)

                U_Name_Array(295) = U_S.BuildHeading(StringTable.Lookup(563067))

                U_Name_Array(45) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))

                U_Name_Array(304) = U_S.BuildHeading(StringTable.Lookup(563228))

                U_Name_Array(153) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))

                ' Heading 521 and combo 335 exist only in case 397.
                U_Name_Array(521) = U_S.BuildHeading(StringTable.Lookup(563343))

                U_Name_Array(335) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563410), StringTable.Lookup(563439))

                U_S.Add(115, 60)

                U_Name_Array(296) = U_S.BuildHeading(StringTable.Lookup(563484))

                ' Sub-options 181, 47, 538 and 524 pass U_S.Indent + 20, so they sit relative to
                ' the current indent under check box 11.
                U_Name_Array(11) = U_S.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(595445))

                U_Name_Array(181) = U_S.AddCheckBox(StringTable.Lookup(563607), 1, 2104, U_S.Indent + 20)

                U_Name_Array(47) = U_S.AddCheckBox(StringTable.Lookup(563638), 1, 1450, U_S.Indent + 20)

                U_Name_Array(538) = U_S.AddCheckBox(StringTable.Lookup(595478), 1, 1032, U_S.Indent + 20)

                U_Name_Array(524) = U_S.AddCheckBox(StringTable.Lookup(595515), 1, 1032, U_S.Indent + 20)

                U_Name_Array(112) = U_S.AddCheckBox(StringTable.Lookup(563712), 1, 1483)

                ' Check boxes 307 and 178 are added only in case 397; the rest of this group
                ' appears in both cases.
                U_Name_Array(307) = U_S.AddCheckBox(StringTable.Lookup(563759), 1, 1450, StringTable.Lookup(563794))

                U_Name_Array(178) = U_S.AddCheckBox(StringTable.Lookup(563805), 1, 1032, U_S.Indent + 20)

                U_Name_Array(90) = U_S.AddDefaultCheckBox()

                U_Name_Array(300) = U_S.BuildHeading(StringTable.Lookup(563854))

                ' 20 and 21 (under heading 18) share second lookup 595603. The four list boxes 523
                ' to 527 share first lookup 563944.
                U_Name_Array(20) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))

                U_Name_Array(22) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(595653))

                U_Name_Array(523) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595666))

                U_Name_Array(525) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595685))

                U_Name_Array(526) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595698))

                U_Name_Array(527) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595727))

                U_Name_Array(301) = U_S.BuildHeading(StringTable.Lookup(564143))

                U_Name_Array(13) = U_S.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Both cases set the same five values on these fields, then pass them to
                ' AddStandardRow with 2378 and 200.
                T_Ids1.Slot50 = 56
                T_Ids1.Slot51 = 57
                T_Ids1.Slot53 = 65
                T_Ids1.Slot54 = 66
                T_Ids1.Slot55 = 67
                LabelLayout.AddStandardRow(2378, T_Ids1, U_Name_Array, U_S, 200)

                ' This block, heading 298, check box 522 and controls 49 to 55, is built only in
                ' case 397.
                U_S.Add(170, 150)

                U_Name_Array(298) = U_S.BuildHeading(StringTable.Lookup(564198))

                U_Name_Array(522) = U_S.AddCheckBox(StringTable.Lookup(564227), 1, 1033)

                T_Top_out1 = 250

                ' Keep PushState and PopState paired around controls 49 to 51.
                U_S.PushState()

                ' The first label/plot/check-box group passes 58 and 166 directly. The second
                ' group takes its values from T_Top_out1.
                U_Name_Array(49) = U_S.AddLabelTitle(StringTable.Lookup(564266), 58)

                U_Name_Array(50) = U_S.GsScatterPlotButton()

                U_S.Deactivate()

                U_Name_Array(51) = U_S.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)

                U_S.Activate()

                U_S.PopState()

                T_Top_out1 = 250

                ' With T_Top_out1 = 250, label 53 gets 270, plot button 54 gets 272, and check box
                ' 55 gets 379. Changing T_Top_out1 moves all three together.
                U_Name_Array(53) = U_S.AddLabelTitle(StringTable.Lookup(564295), T_Top_out1 + 20)

                U_Name_Array(54) = U_S.GsScatterPlotButton(T_Top_out1 + 22)

                U_S.Deactivate()

                ' 51 and 55 share lookup 321303 and the arguments 0 and 1045.
                U_Name_Array(55) = U_S.AddCheckBox(StringTable.Lookup(321303), 0, 1045, T_Top_out1 + 129)

                U_S.Activate()

                U_S.Add(115, 60)

                U_Name_Array(18) = U_S.BuildHeading(StringTable.Lookup(564322))

                U_S.SetBounds(115, 60)

                U_Name_Array(21) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))

                U_Name_Array(19) = U_S.BuildHeading(StringTable.Lookup(564588))

                ' SetBounds(115, 140) below is the only SetBounds here with a second value other
                ' than 60.
                U_S.PushState()

                U_S.SetBounds(115, 140)

                U_Name_Array(150) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595779), StringTable.Lookup(564702))
                U_Name_Array(156) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(255454))

                ' The second lookups of 154 and 157 are the strings the Alpha and Power boxes (8
                ' and 9) use as their captions.
                U_Name_Array(154) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))

                U_Name_Array(157) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                U_Name_Array(158) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(595829))

                U_Name_Array(159) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595850), StringTable.Lookup(595875))

                ' Each group between Deactivate and Activate takes indices 100, 110 and 120 above
                ' the combo before it. For example, 159 is followed by 259, 269 and 279, and 160
                ' by 260, 270 and 280. The last group (285 and 286) holds a single combo.
                U_S.Deactivate()

                U_Name_Array(259) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595882), StringTable.Lookup(595907))

                U_Name_Array(269) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595914), StringTable.Lookup(595939))

                U_Name_Array(279) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595946), StringTable.Lookup(595971))

                U_S.Activate()

                U_Name_Array(160) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595978), StringTable.Lookup(596003))

                U_S.Deactivate()

                U_Name_Array(260) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596010), StringTable.Lookup(596035))

                U_Name_Array(270) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596042), StringTable.Lookup(596067))

                U_Name_Array(280) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596074), StringTable.Lookup(596099))

                U_S.Activate()

                U_Name_Array(285) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596106), StringTable.Lookup(596131))

                U_S.Deactivate()

                U_Name_Array(286) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596138), StringTable.Lookup(596163))

                U_S.Activate()

            ' A shorter form of case 397. It has its own title and joins only two parts for the
            ' first row (1160, width 120). It uses 3715 and 3716 for power and alpha. It leaves
            ' out the analysis sections from the four-argument Add to PopulateButtonLabels,
            ' heading 521 and combo 335, check boxes 307 and 178, and the block from heading 298
            ' to control 55. Those indices stay Nothing in the array returned from this case.
            Case 410
                title = StringTable.Lookup(596170)
                ' The array keeps the same upper bound, 650, as case 397, even though fewer
                ' indices are filled.
                lastIndex = 650

                ReDim U_Name_Array(lastIndex)

                U_S.Add(244, 270, True)

                T_Part1 = StringTable.Lookup(589780)
                T_Part2 = StringTable.Lookup(589903)

                ' Two items with one separator, where case 397 uses three.
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2

                T_Text = U_S.NormalizeSelection(T_Text, "")

                U_Name_Array(1) = U_S.BuildRow(1, 1160, T_Text, 120)

                U_Name_Array(42) = U_S.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)

                U_Name_Array(43) = U_S.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)

                U_Name_Array(303) = U_S.BuildHeading(StringTable.Lookup(559110))

                T_Text = U_S.NormalizeSelection(StringTable.Lookup(590107), "")

                U_Name_Array(10) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590271), StringTable.Lookup(590292) + T_Text, 216)

                U_S.Deactivate()

                U_Name_Array(179) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590315), StringTable.Lookup(590338), 50, 500, 20)

                U_Name_Array(180) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590343), StringTable.Lookup(590366), 50, 575, 20)

                U_S.Activate()

                U_Name_Array(7) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590371), StringTable.Lookup(559214), 216)

                U_Name_Array(163) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 120)

                U_Name_Array(38) = U_S.BuildHeading(StringTable.Lookup(559349))

                U_Name_Array(292) = U_S.BuildHeading(StringTable.Lookup(559360))

                ' 3715 and 3716 replace the 239 and 241 passed in case 397; 1286 and 908 stay the
                ' same.
                U_Name_Array(9) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(585577), 1286, 3715)

                U_Name_Array(8) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 3716)

                U_Name_Array(293) = U_S.BuildHeading(StringTable.Lookup(315051))

                T_Part1 = StringTable.Lookup(590392)
                T_Part2 = StringTable.Lookup(590441)
                T_Part3 = StringTable.Lookup(590480)
                T_Part4 = StringTable.Lookup(590521)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3 + StringTable.Lookup(34324) + T_Part4

                U_Name_Array(600) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + T_Text, 325)

                U_Name_Array(606) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)

                U_Name_Array(617) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                U_Name_Array(597) = U_S.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)

                U_Name_Array(598) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                U_Name_Array(629) = U_S.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                U_Name_Array(630) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                T_Part1 = StringTable.Lookup(590560)
                T_Part2 = StringTable.Lookup(590579)
                T_Part3 = StringTable.Lookup(590588)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                U_Name_Array(601) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) + T_Text, 325)

                U_Name_Array(622) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)

                U_Name_Array(628) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)

                U_Name_Array(294) = U_S.BuildHeading(StringTable.Lookup(559948))

                U_Name_Array(168) = U_S.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)

                U_Name_Array(534) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                T_Part2 = StringTable.Lookup(590620)
                T_Part3 = StringTable.Lookup(590709)
                T_Part4 = StringTable.Lookup(590810)
                T_Part5 = StringTable.Lookup(590921)
                T_Text = T_Part3 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part4 + StringTable.Lookup(591044)

                U_Name_Array(31) = U_S.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2374, 611, T_Text, 160)

                U_Name_Array(200) = U_S.BuildItemList(10)

                U_Name_Array(161) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591053), StringTable.Lookup(591080))

                U_Name_Array(2) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591149), StringTable.Lookup(591172))

                U_Name_Array(3) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591237), StringTable.Lookup(591264))

                U_S.Deactivate()

                U_Name_Array(4) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591337), StringTable.Lookup(591366))

                U_S.Activate()

                U_Name_Array(211) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591419), StringTable.Lookup(591446))

                U_Name_Array(212) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591517), StringTable.Lookup(591540))

                U_Name_Array(213) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591613), StringTable.Lookup(591636))

                U_S.Deactivate()

                U_Name_Array(214) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591711), StringTable.Lookup(591740))

                U_S.Activate()

                U_Name_Array(221) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(591809), StringTable.Lookup(591836))

                U_Name_Array(222) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591907), StringTable.Lookup(591930))

                U_Name_Array(223) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592003), StringTable.Lookup(592030))

                U_S.Deactivate()

                U_Name_Array(224) = U_S.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(592105), StringTable.Lookup(591366))

                U_S.Activate()

                U_Name_Array(225) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592134), StringTable.Lookup(592161), 120)

                U_Name_Array(231) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592224), StringTable.Lookup(592251))

                U_Name_Array(232) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(592316), StringTable.Lookup(592339))

                U_Name_Array(233) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592412), StringTable.Lookup(592439))

                U_S.Deactivate()

                U_Name_Array(234) = U_S.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(592508), StringTable.Lookup(592537))

                U_S.Activate()

                U_Name_Array(235) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592596), StringTable.Lookup(592623), 120)

                U_Name_Array(40) = U_S.BuildItemList(20)

                U_Name_Array(533) = U_S.AddLabel(StringTable.Lookup(592664))

                U_S.Add(280, 260, True)

                U_Name_Array(306) = U_S.BuildHeading(StringTable.Lookup(592834))

                U_Name_Array(535) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                U_Name_Array(167) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592901), StringTable.Lookup(592924))

                U_Name_Array(162) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592953), StringTable.Lookup(592976))

                U_Name_Array(528) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593009), StringTable.Lookup(593032), 200)

                U_Name_Array(310) = U_S.BuildHeading(StringTable.Lookup(593101))

                U_Name_Array(536) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                U_Name_Array(312) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(593164), StringTable.Lookup(593187))

                U_Name_Array(323) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H2, StringTable.Lookup(593258), StringTable.Lookup(593285), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(530) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593360), StringTable.Lookup(593383), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(215) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T2, StringTable.Lookup(593464), StringTable.Lookup(593491), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(216) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593566), StringTable.Lookup(593589), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(226) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S2, StringTable.Lookup(593670), StringTable.Lookup(593697), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(227) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593782), StringTable.Lookup(593805), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(236) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M2, StringTable.Lookup(593886), StringTable.Lookup(593913), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(237) = U_S.AddButton2(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593994), StringTable.Lookup(594017), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(313) = U_S.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(594098), StringTable.Lookup(594121))

                U_Name_Array(324) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H1, StringTable.Lookup(594196), StringTable.Lookup(594223), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(531) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594302), StringTable.Lookup(594325), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(217) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T1, StringTable.Lookup(594406), StringTable.Lookup(594433), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(218) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594512), StringTable.Lookup(594535), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(228) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S1, StringTable.Lookup(594616), StringTable.Lookup(594643), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(229) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594720), StringTable.Lookup(594743), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(238) = U_S.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M1, StringTable.Lookup(594824), StringTable.Lookup(594851), U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(239) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594936), StringTable.Lookup(594959), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(529) = U_S.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(595040), StringTable.Lookup(595063), 200, U_S.Indent + 10, U_S.Margin - 10)

                U_Name_Array(305) = U_S.BuildHeading(StringTable.Lookup(595138))

                U_Name_Array(537) = U_S.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                U_Name_Array(164) = U_S.AddRangeBox(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(595205), StringTable.Lookup(20279), 339, 2629)

                U_Name_Array(44) = U_S.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595264), 0, 2153, 2855, StringTable.Lookup(595297), 260)

                U_Name_Array(169) = U_S.AddVarSelCombo(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(595330), StringTable.Lookup(595383), 2152, 2857)

                U_Name_Array(165) = U_S.AddRangeBox(PASS_15.Enums._RangeType.Times_Total_Int, StringTable.Lookup(595390), StringTable.Lookup(9032), 339, 2631)

                ' Follows 165 directly with the Add(250, 100) block. The analysis sections of case
                ' 397 are not built here.
                U_S.Add(250, 100)

                U_Name_Array(295) = U_S.BuildHeading(StringTable.Lookup(563067))

                U_Name_Array(45) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))

                U_Name_Array(304) = U_S.BuildHeading(StringTable.Lookup(563228))

                U_Name_Array(153) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))

                ' Comes directly after combo 153 because heading 521 and combo 335 are missing in
                ' this case.
                U_S.Add(115, 60)

                U_Name_Array(296) = U_S.BuildHeading(StringTable.Lookup(563484))

                U_Name_Array(11) = U_S.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(595445))

                U_Name_Array(181) = U_S.AddCheckBox(StringTable.Lookup(563607), 1, 2104, U_S.Indent + 20)

                U_Name_Array(47) = U_S.AddCheckBox(StringTable.Lookup(563638), 1, 1450, U_S.Indent + 20)

                U_Name_Array(538) = U_S.AddCheckBox(StringTable.Lookup(595478), 1, 1032, U_S.Indent + 20)

                U_Name_Array(524) = U_S.AddCheckBox(StringTable.Lookup(595515), 1, 1032, U_S.Indent + 20)

                U_Name_Array(112) = U_S.AddCheckBox(StringTable.Lookup(563712), 1, 1483)

                ' The check box list ends after 112, without 307 and 178.
                U_Name_Array(90) = U_S.AddDefaultCheckBox()

                U_Name_Array(300) = U_S.BuildHeading(StringTable.Lookup(563854))

                U_Name_Array(20) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))

                U_Name_Array(22) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(595653))

                U_Name_Array(523) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595666))

                U_Name_Array(525) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595685))

                U_Name_Array(526) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595698))

                U_Name_Array(527) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595727))

                U_Name_Array(301) = U_S.BuildHeading(StringTable.Lookup(564143))

                U_Name_Array(13) = U_S.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                T_Ids2.Slot50 = 56
                T_Ids2.Slot51 = 57
                T_Ids2.Slot53 = 65
                T_Ids2.Slot54 = 66
                T_Ids2.Slot55 = 67
                LabelLayout.AddStandardRow(2378, T_Ids2, U_Name_Array, U_S, 200)

                ' Goes straight to heading 18 after AddStandardRow, with none of the controls 522
                ' and 49 to 55 that case 397 adds here.
                U_S.Add(115, 60)

                U_Name_Array(18) = U_S.BuildHeading(StringTable.Lookup(564322))

                U_S.SetBounds(115, 60)

                U_Name_Array(21) = U_S.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))

                U_Name_Array(19) = U_S.BuildHeading(StringTable.Lookup(564588))

                U_S.PushState()

                U_S.SetBounds(115, 140)

                U_Name_Array(150) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595779), StringTable.Lookup(564702))
                U_Name_Array(156) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(255454))

                U_Name_Array(154) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))

                U_Name_Array(157) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                U_Name_Array(158) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(595829))

                U_Name_Array(159) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595850), StringTable.Lookup(595875))

                U_S.Deactivate()

                U_Name_Array(259) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595882), StringTable.Lookup(595907))

                U_Name_Array(269) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595914), StringTable.Lookup(595939))

                U_Name_Array(279) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595946), StringTable.Lookup(595971))

                U_S.Activate()

                U_Name_Array(160) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595978), StringTable.Lookup(596003))

                U_S.Deactivate()

                U_Name_Array(260) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596010), StringTable.Lookup(596035))

                U_Name_Array(270) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596042), StringTable.Lookup(596067))

                U_Name_Array(280) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596074), StringTable.Lookup(596099))

                U_S.Activate()

                U_Name_Array(285) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596106), StringTable.Lookup(596131))

                U_S.Deactivate()

                U_Name_Array(286) = U_S.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596138), StringTable.Lookup(596163))

                U_S.Activate()
        End Select

    End Sub

End Module
