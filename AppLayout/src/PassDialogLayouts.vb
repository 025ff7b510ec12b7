''' <summary>
''' Builds the item table for one dialog layout chosen by a numeric identifier. A single Select Case
''' picks the layout, sets the title key and the table's upper bound, and reallocates the caller's
''' array. It then makes a fixed sequence of builder calls on one shared panel, storing each
''' returned value in a slot chosen for that layout. Everything in a case runs against the same
''' panel, so the order of the calls and the Deactivate/Activate and PushState/PopState pairs decide
''' what state each entry is built in. Partway through, LabelLayout helpers receive the same array
''' and panel. An identifier with no matching Case leaves every output untouched.
''' </summary>
Module PassDialogLayouts
    ''' <summary>
    ''' All results come back through the ByRef parameters: titleKey and lastIndex are overwritten,
    ''' and items is replaced by a newly sized array. The caller only sees that new array because
    ''' the parameter is ByRef. dialogId is read but never assigned. Slot numbers are picked per
    ''' layout, not by call order, so the same entry can land at different indices. For example, the
    ''' heading built from "DDA1304D_2F7F_472e_873E_2E7616591" is slot 139 in cases 100 to 106, 138
    ''' in case 108 and 296 in cases 107, 109, 155 and 175. Readers of the array must use the
    ''' mapping of the case that filled it.
    ''' </summary>
    Public Sub FillDialogItems(ByRef dialogId As Integer, ByRef titleKey As String, ByRef lastIndex As Integer, ByRef items As String(), ByRef panel As LabelLayout.PanelState)
        ' These scratch strings build comma-separated key lists. Only cases 108 and 175 assign
        ' them, and keyList is fully reassigned before each use, so its text reflects only the
        ' keys joined on that assignment.
        Dim keyList As String
        Dim key1 As String
        Dim key2 As String
        Dim key3 As String
        Dim key4 As String
        Dim key5 As String
        ' Only case 107 reads this, passing it to the LoadEntryValues overload that takes a scope
        ' after setting three of its slots. No other case touches it.
        Dim scope As LabelLayout.EntryScope
        ' There is no Case Else. An identifier such as 0 or 110 falls through without assigning
        ' titleKey, lastIndex, items or panel, so the caller keeps whatever it passed in. Unless
        ' the caller seeds those variables with a sentinel value first, the outputs alone do not
        ' show that no layout ran.
        Select Case dialogId
            ' Cases 100 to 106 share one skeleton: a 164-slot table, a first section of headings
            ' and range boxes, a check-box section, a list-box group, a text box with a standard
            ' row, and a final section with two combo-box groups. They differ in section
            ' arguments, in which range-box kinds appear, and in the literal strings and trailing
            ' integers. A change meant for the whole family therefore has to be repeated in each
            ' of these cases.
            Case 100
                ' Every case except 175 assigns this same literal title key; case 175 alone
                ' fetches its title from StringTable at run time.
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                ' lastIndex is an upper bound, not a count. With 163, the ReDim below gives 164
                ' slots, indices 0 to 163, and the check box stored at items(163) is the highest
                ' one written in this case. Storing at an index above this bound would raise
                ' IndexOutOfRangeException, so a new slot number must stay at or below it, or the
                ' bound must be raised too.
                lastIndex = 163
                ' ReDim without Preserve drops whatever array the caller passed and starts every
                ' element at Nothing. Slots this case never assigns, including index 0 (which no
                ' case writes), reach the caller as Nothing.
                ReDim items(lastIndex)
                ' This opens the first section. The first argument varies across the family (216
                ' here and in cases 101, 105 and 106; 190 in case 102; 206 in case 103; 226 in
                ' case 104), while the second is 270 in every layout.
                panel.Add(216, 270)
                ' Only case 100 starts with this heading and the two labels in slots 42, 40 and
                ' 41. The other cases in this family begin directly with the heading in slot 137,
                ' so those three slots stay Nothing there.
                items(42) = panel.BuildHeading("D51B2808_2FC6_4678_8C9C_98BE200AF")
                items(40) = panel.AddLabel("D618AAC1_B69D_46a3_9925_8D4CBE4E4")
                items(41) = panel.AddLabel("D618AAFA_B69D_46a3_9925_8D4CBE4E4")
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                ' Each AddControl call takes a kind from the _ButtonType enum and two strings,
                ' with optional trailing integers. This slot-7 list box passes 190 in every case
                ' of the family, while the larger layouts pass 170, 150, 200 or 110 for their
                ' slot-7 list box.
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "160C0743_580F_4299_A8EC_E878F7E1E", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                ' This Alpha range box keeps the same strings and integers 311 and 1029 in every
                ' layout except case 175, which passes 908 in place of 311. It sits in slot 8
                ' everywhere except case 107, where the Alpha box is slot 7.
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D42DB655_E80A_44e0_BD12_5C2F81E7A")
                ' Every AddRangeBox call passes a _RangeType kind, two strings and two integers.
                ' The last integer often differs even when kind and strings match: this AtLeastOne
                ' box ends with 3158, the same box ends with 3129 in cases 102, 104 and 106 and
                ' with 3151 in case 103. Copying a line between cases copies that number too, so
                ' check it against the target case.
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "D15DE5FE_DE5C_4ad3_B774_1A0DED080", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3158)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "D9316DDF_1696_4e48_979C_C5746A610", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3159)
                ' Case 100 puts its Prop01 box in slot 9 under this heading. Cases 101 and 102
                ' instead place their Prop01 boxes in slots 2, 4 and 10 under the later heading.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, "D46669F2_066C_4865_843A_1B37D7130", "C86B9782_938C_468e_9F37_88544FF96", 346, 3161)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                ' Only case 100 uses the HR range kind, stored in slot 2. Slot 5, just below,
                ' holds the same Unbounded box with the same strings and 1655 in every case from
                ' 100 to 106.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, "E876FA22_859A_44b4_9827_ADB0F1429", "C86B9782_938C_468e_9F37_88544FF96", 1721, 3162)
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3160)
                ' This starts the check-box section. The first argument is 90 here and ranges over
                ' 90, 100, 130, 135 and 170 across all layouts, and the second argument is 60 in
                ' all of them.
                panel.Add(90, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                ' The fourth argument is a string here but an Integer on the next two calls, so
                ' overload resolution picks different AddCheckBox signatures by argument type. The
                ' second argument is 1 for every check box in this section across the module; only
                ' slot 5 in cases 109 and 155 passes 0.
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                ' panel.Indent is read at the moment of this call, so the value passed depends on
                ' the panel's state after the previous calls. If the indent were 15, for example,
                ' the argument would be 35. Moving this line to another point in the sequence can
                ' change the value it receives.
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                ' In every layout, Deactivate and Activate bracket one call: the ComboBox2 with an
                ' empty second string and the integers 0 and 205. Any call inserted between the
                ' pair is built in the same deactivated state, and any call moved out of the pair
                ' is not.
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                ' Every layout stores this default check box in slot 90. It follows directly after
                ' Activate in cases 100 to 106 and after LoadEntryValues in the larger cases, so
                ' it is always built after the bracketed combo box.
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                ' Three list boxes follow this heading. Slots 20 and 46 use identical strings in
                ' every case from 100 to 106, while slot 22's second string changes between cases
                ' (cases 103 and 104 share one), so slot 22 is the usual point of variation here.
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "DD558E73_82AA_4097_AC95_B3B4CBE7C")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                ' This TextBox2, with the same two strings and the integers 510, 0 and 80, is slot
                ' 13 in every layout in the module, so an edit to it has to be made in every case.
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                ' The helper receives the items array itself. Arrays are reference types, so any
                ' slot it assigns is visible to the caller alongside those set here, and its
                ' writes come after every slot assigned above. Its first argument is specific to
                ' each layout (1725 here; 1695, 1688, 1686, 1674 and 1682 in the other cases of
                ' this family; 314 in cases 109 and 155), while 150 is common.
                LabelLayout.AddStandardRow(1725, items, panel, 150)
                ' This opens the final section. Cases 100 and 106 pass 190 here and the rest of
                ' the family pass 170; the second argument is 150 in every layout except case 107.
                panel.Add(190, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                ' This call precedes the single list box of slot 21 in this family, so that box
                ' and the heading after it are built under these settings rather than those left
                ' by the row helper.
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                ' PushState pairs with the PopState below. Only the combo boxes between them are
                ' built under the SetBounds that follows. The first argument of that SetBounds
                ' varies across the family: 85 here, 125 in cases 101 and 105, and 115 in cases
                ' 102, 103, 104 and 106.
                panel.PushState()
                panel.SetBounds(85, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "C0DFE612_F26C_4652_A74A_E18C14FC7", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DE122BBC_5C30_4c8e_8BC8_0D971A802", "DE122C9B_5C30_4c8e_8BC8_0D971A802")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                ' After PopState, SetRange receives three integers before the second combo-box
                ' group. The triples in this family are 305, 130, 140 here; 320, 165, 140 in case
                ' 101; and 315, 165, 140 in the other cases. The third value, 140, matches the
                ' second argument of the preceding SetBounds in every case of the family.
                panel.SetRange(305, 130, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "F0EC309E_6210_4aab_8E08_435277BEF", "F0EC3108_6210_4aab_8E08_435277BEF")
                ' This call takes its first string from StringTable instead of a literal, so the
                ' text depends on that table's entry at run time. It is the only lookup in case
                ' 100.
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(691768), "DDA131AB_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131B4_2F7F_472e_873E_2E7616591", "DDA131C9_2F7F_472e_873E_2E7616591")
            ' Compared with case 100, this layout drops the leading labels, builds five range
            ' boxes under heading 132 (one with extra trailing arguments) and splits the block
            ' under heading 133 with two sub-headings. Between its two combo groups it fills every
            ' slot from 150 to 159.
            Case 101
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                panel.Add(216, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131DC_2F7F_472e_873E_2E7616591", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "DDA131F5_2F7F_472e_873E_2E7616591", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3135)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_UseR, "DDA13206_2F7F_472e_873E_2E7616591", "DDA1320D_2F7F_472e_873E_2E7616591", 1666, 3136)
                ' This is the longest AddRangeBox form: after the two integers come an empty
                ' string, 0, and two values taken from the panel's current Indent and Margin. With
                ' an Indent of 15 and a Margin of 40, for instance, the last two arguments would
                ' be 25 and 30. Both are read at call time, so any earlier call that changes
                ' indent or margin changes them as well. Case 105 repeats this line unchanged.
                items(14) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "DDA13215_2F7F_472e_873E_2E7616591", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1667, 1123, "", 0, panel.Indent + 10, panel.Margin - 10)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DDA13220_2F7F_472e_873E_2E7616591", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3137)
                items(26) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n2k, "DDA13250_2F7F_472e_873E_2E7616591", "DDA13255_2F7F_472e_873E_2E7616591", 1676, 3142)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                ' Sub-headings 134 and 136 divide the block under heading 133. A range box is
                ' preceded by whichever sub-heading comes before it in this sequence, so moving
                ' one across a sub-heading changes the group it follows.
                items(134) = panel.BuildSubHeading("DDA13284_2F7F_472e_873E_2E7616591")
                ' Slots 2 and 4 both use the Prop01 kind and 1692, but with different strings and
                ' last integers (3153 and 3154). The heading-133 block of case 102 follows the
                ' same pattern with slots 2 and 10 ending in 1896 and 1897.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, "DDA1328E_2F7F_472e_873E_2E7616591", "C86B9782_938C_468e_9F37_88544FF96", 1692, 3153)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, "DE1229B3_5C30_4c8e_8BC8_0D971A802", "DDA13297_2F7F_472e_873E_2E7616591", 1692, 3154)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3155)
                panel.Add(90, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "DDA132A1_2F7F_472e_873E_2E7616591")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1695, items, panel, 150)
                ' The row helper and this section opener use 1695 and 170 here, against 1725 and
                ' 190 in case 100. The row helper runs after the check-box and list-box slots are
                ' filled, and before anything below is built.
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                ' The first combo group of case 101 has five entries instead of four, and its
                ' SetBounds starts at 125 instead of 85. The first strings of slots 150, 153 and
                ' 154 are specific to this case and are shared with case 105.
                panel.SetBounds(125, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132A2_2F7F_472e_873E_2E7616591", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132C3_2F7F_472e_873E_2E7616591", "DDA132CC_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132E1_2F7F_472e_873E_2E7616591", "DDA132EA_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                ' The second group uses 320 and 165, the only layout with this pair. Slots 151,
                ' 157, 158, 155 and 156 follow, completing the range 150 to 159.
                panel.SetRange(320, 165, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13233_2F7F_472e_873E_2E7616591", "DDA13238_2F7F_472e_873E_2E7616591")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13241_2F7F_472e_873E_2E7616591", "DDA13246_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13299_2F7F_472e_873E_2E7616591", "DDA1329E_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1328F_2F7F_472e_873E_2E7616591", "B6F8B06E_5CC2_408c_B9DE_EB8FE64193D2")
            ' This layout follows the case 101 outline without the NGroup boxes: only AtLeastOne
            ' and NGroup_n1k sit under heading 132. The Prop01 boxes under heading 133 end in 1896
            ' and 1897, not the 31xx integers used by the neighbouring boxes.
            Case 102
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                ' Case 102 passes 190 as the first argument of its opening section, the smallest
                ' value in this family.
                panel.Add(190, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DE162687_5C30_4c8e_8BC8_0D971A802", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DE162703_5C30_4c8e_8BC8_0D971A802", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3129)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DE162729_5C30_4c8e_8BC8_0D971A802", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3130)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA13284_2F7F_472e_873E_2E7616591")
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, "DE162785_5C30_4c8e_8BC8_0D971A802", "C86B9782_938C_468e_9F37_88544FF96", 1692, 1896)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, "DE1627D8_5C30_4c8e_8BC8_0D971A802", "DE1627F2_5C30_4c8e_8BC8_0D971A802", 1692, 1897)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3133)
                panel.Add(90, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                ' Slot 22 in case 102 takes its first string from StringTable, while the other
                ' cases in this family pass a literal there.
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), "DE122783_5C30_4c8e_8BC8_0D971A802")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1688, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132A2_2F7F_472e_873E_2E7616591", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13470_2F7F_472e_873E_2E7616591", "DDA13475_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                ' Case 102's second group has four combo boxes: 151, 155, 156 and 154. Slot 155
                ' reuses, as its second string, the same literal that is the first string of slot
                ' 2 in this case.
                panel.SetRange(315, 165, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13497_2F7F_472e_873E_2E7616591", "DE162785_5C30_4c8e_8BC8_0D971A802")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA134A0_2F7F_472e_873E_2E7616591", "DDA134A5_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA134BC_2F7F_472e_873E_2E7616591", "DDA134C1_2F7F_472e_873E_2E7616591")
            ' Cases 103 and 104 are near copies. They differ in the opening argument (206 against
            ' 226), the last integers of slots 6 and 3 (3151, 3152 against 3129, 3130), slot 2's
            ' integers (1678, 3147 against 1655, 3144), slot 4's first string and last integer
            ' (3149 against 3143), and slot 157's first string. An edit to one usually has to be
            ' mirrored in the other.
            Case 103
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                panel.Add(206, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA134D0_2F7F_472e_873E_2E7616591", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DE162703_5C30_4c8e_8BC8_0D971A802", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3151)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DDA134E7_2F7F_472e_873E_2E7616591", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3152)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                ' Two Unbounded boxes take the place of the Prop01 pair used in cases 101 and 102.
                ' The second string of slot 10 is also the second string of the SD box below.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA134FE_2F7F_472e_873E_2E7616591", "D39A650A_6B25_40d9_AFA1_34175C084F24", 1678, 3147)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA13535_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1679, 3148)
                items(135) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                ' A StdDev tool button is added just before the SD range box that follows this
                ' sub-heading. In this family and in cases 109 and 155 it is slot 162, while case
                ' 107 puts it in slot 10 and case 108 in slot 123.
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "DDA1354C_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1656, 3149)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3133)
                ' Cases 103 and 104 open their check-box section with 100, while the other cases
                ' in this family use 90.
                panel.Add(100, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "DDA13555_2F7F_472e_873E_2E7616591")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1686, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(115, 140)
                ' The first string of slot 150 here is shared by cases 104, 105, 106, 109 and 155.
                ' The first combo group again has four entries, ending with slot 158 instead of
                ' 157.
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13470_2F7F_472e_873E_2E7616591", "DDA13475_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                panel.SetRange(315, 165, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135A0_2F7F_472e_873E_2E7616591", "DDA135A9_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135C0_2F7F_472e_873E_2E7616591", "DDA135C9_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA134BC_2F7F_472e_873E_2E7616591", "DDA134C1_2F7F_472e_873E_2E7616591")
                ' Case 103's second group adds slot 157 with a first string found only here. Case
                ' 104 has the same call with a different first string.
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13750_2F7F_472e_873E_2E7616591", "DDA135D7_2F7F_472e_873E_2E7616591")
            ' See case 103 for the full list of differences between the two. The rest of this case
            ' matches case 103 call for call, including the StdDev button, the four-entry first
            ' group and the five-entry second group.
            Case 104
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                panel.Add(226, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA134D0_2F7F_472e_873E_2E7616591", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DE162703_5C30_4c8e_8BC8_0D971A802", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3129)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DDA134E7_2F7F_472e_873E_2E7616591", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3130)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                ' Unlike case 103, this Unbounded box passes 1655 and ends with 3144.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA134FE_2F7F_472e_873E_2E7616591", "D39A650A_6B25_40d9_AFA1_34175C084F24", 1655, 3144)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA13535_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1679, 3148)
                items(135) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                ' The SD box uses a different first string from case 103's and ends in 3143. The
                ' tool button added just before it is unchanged.
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "DDA13518_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1656, 3143)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3133)
                panel.Add(100, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "DDA13555_2F7F_472e_873E_2E7616591")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1686, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13470_2F7F_472e_873E_2E7616591", "DDA13475_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                panel.SetRange(315, 165, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135A0_2F7F_472e_873E_2E7616591", "DDA135A9_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135C0_2F7F_472e_873E_2E7616591", "DDA135C9_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA134BC_2F7F_472e_873E_2E7616591", "DDA134C1_2F7F_472e_873E_2E7616591")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135D0_2F7F_472e_873E_2E7616591", "DDA135D7_2F7F_472e_873E_2E7616591")
            ' This is the largest layout in the 100 to 106 family. It combines case 101's NGroup
            ' boxes with two Unbounded boxes, the StdDev button and both the SD and SD_Sigma1
            ' kinds. It is also the only case in this family to write slot 1.
            Case 105
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                panel.Add(216, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA135F7_2F7F_472e_873E_2E7616591", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "DDA1360E_2F7F_472e_873E_2E7616591", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3135)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_UseR, "DDA13647_2F7F_472e_873E_2E7616591", "DDA1320D_2F7F_472e_873E_2E7616591", 1666, 3136)
                items(14) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "DDA13215_2F7F_472e_873E_2E7616591", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1667, 1123, "", 0, panel.Indent + 10, panel.Margin - 10)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DDA1368C_2F7F_472e_873E_2E7616591", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3137)
                items(26) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n2k, "DDA136CF_2F7F_472e_873E_2E7616591", "DDA13255_2F7F_472e_873E_2E7616591", 1676, 3142)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA136FA_2F7F_472e_873E_2E7616591")
                ' Slots 1 and 2 are Unbounded boxes that both pass 1655, with last integers 3139
                ' and 3157.
                items(1) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA1371E_2F7F_472e_873E_2E7616591", "D39A650A_6B25_40d9_AFA1_34175C084F24", 1655, 3139)
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA13739_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1655, 3157)
                items(135) = panel.BuildSubHeading("DDA139E1_2F7F_472e_873E_2E7616591")
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "DDA1373C_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1656, 3140)
                ' SD_Sigma1 appears only in this case, in slot 9, after the SD box in slot 4.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD_Sigma1, "DDA1373B_2F7F_472e_873E_2E7616591", "DDA1374C_2F7F_472e_873E_2E7616591", 1665, 3141)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3133)
                panel.Add(90, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "DDA13756_2F7F_472e_873E_2E7616591")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1674, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(125, 140)
                ' The first group here holds six combo boxes (150, 153, 154, 157, 158, 152), the
                ' most in this family. Its SetBounds uses 125, as in case 101.
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132C3_2F7F_472e_873E_2E7616591", "DDA132CC_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA132E1_2F7F_472e_873E_2E7616591", "DDA132EA_2F7F_472e_873E_2E7616591")
                ' Both strings of slots 157 and 158 come from StringTable, so building these two
                ' combo boxes makes four table lookups.
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(694087), StringTable.Lookup(694112))
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(694145), StringTable.Lookup(694170))
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                panel.PopState()
                panel.SetRange(315, 165, 140)
                ' The second group also has six entries (151, 155, 156, 159, 160, 161), so case
                ' 105 fills every slot from 150 to 161.
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13299_2F7F_472e_873E_2E7616591", "DDA1329E_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1328F_2F7F_472e_873E_2E7616591", "B6F8B06E_5CC2_408c_B9DE_EB8FE64193D2")
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13787_2F7F_472e_873E_2E7616591", "DDA1378C_2F7F_472e_873E_2E7616591")
                items(160) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1379B_2F7F_472e_873E_2E7616591", "DDA137A0_2F7F_472e_873E_2E7616591")
                items(161) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
            ' This is structurally the same as case 104. It differs in all three section openers
            ' (216, 90, 190 against 226, 100, 170), in the AddStandardRow number (1682 against
            ' 1686), and in the strings or integers of slots 2, 3, 4, 7, 10, 22, 155 and 156.
            Case 106
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 163
                ReDim items(lastIndex)
                panel.Add(216, 270)
                items(137) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA1381B_2F7F_472e_873E_2E7616591", "1017F0F5_B494_4da2_AC67_64EC7FB65", 190)
                items(131) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DE162703_5C30_4c8e_8BC8_0D971A802", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 309, 3129)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_n1k, "DDA13862_2F7F_472e_873E_2E7616591", "C77D0E8C_5EAB_40e9_B654_07013BC00", 1654, 3130)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA13881_2F7F_472e_873E_2E7616591", "D39A650A_6B25_40d9_AFA1_34175C084F24", 1678, 3131)
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "DDA138C0_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1679, 3146)
                items(135) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "DDA13788_2F7F_472e_873E_2E7616591", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1656, 3132)
                items(136) = panel.BuildSubHeading("DDA1329C_2F7F_472e_873E_2E7616591")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "F160BE9E_D9BC_4ff6_A678_B1D467AC7", "C783A485_75E3_46be_B43A_6A3FDAC55", 1655, 3133)
                panel.Add(90, 60)
                items(139) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                items(90) = panel.AddDefaultCheckBox()
                items(142) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "EAF8A9C4_2504_4efa_A2B3_14B0E46A7AF8")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "161FE5E3_CE28_428e_840F_57AADCE04")
                items(143) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(1682, items, panel, 150)
                panel.Add(190, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13470_2F7F_472e_873E_2E7616591", "DDA13475_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "E5866D55_A8A3_41a2_9C77_D970F178B", "161FE5E3_CE28_428e_840F_57AADCE04")
                panel.PopState()
                panel.SetRange(315, 165, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319F_2F7F_472e_873E_2E7616591", "DDA1322B_2F7F_472e_873E_2E7616591")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13925_2F7F_472e_873E_2E7616591", "DDA1392A_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13939_2F7F_472e_873E_2E7616591", "DDA1393E_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA134BC_2F7F_472e_873E_2E7616591", "DDA134C1_2F7F_472e_873E_2E7616591")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA135D0_2F7F_472e_873E_2E7616591", "DDA135D7_2F7F_472e_873E_2E7616591")
            ' Cases 107, 108, 109, 155 and 175 form a second family. Each opens with panel.Add
            ' carrying a third argument True, stores a BuildRow result in slot 1, uses a table of
            ' more than 300 slots, and calls LabelLayout.LoadEntryValues between the check-box
            ' section and the default check box.
            Case 107
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                ' 310 gives 311 slots, and the highest index written is 310, the heading built
                ' just before the check-box section opens.
                lastIndex = 310
                ReDim items(lastIndex)
                panel.Add(228, 270, True)
                ' NormalizeSelection receives a single key and an empty second string here; cases
                ' 108 and 175 pass it a comma-separated keyList. Its result is passed straight
                ' into BuildRow, whose leading integers differ in every layout.
                items(1) = panel.BuildRow(2, 382, panel.NormalizeSelection("E96DF92_E515_42d7_B3E4_CC4DF55D6E", ""))
                items(292) = panel.BuildHeading("D6591687_B29C_4951_BBF4_D40E5D6B5")
                ' Slots 302 and 303 take the same two heading strings that appear as 130 and 131
                ' in case 108, 306 and 292 in case 109, 295 and 292 in case 155, and 291 and 292
                ' in case 175.
                items(302) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(303) = panel.BuildHeading("D2B125F3_3203_405b_8433_3292AAB7B")
                ' This Power box, with 1286 and 2747, is identical in all five large layouts and
                ' always comes just before the Alpha box. Here the pair is slots 8 and 7, while
                ' cases 108, 109, 155 and 175 use slots 9 and 8.
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, "D2B125FB_3203_405b_8433_3292AAB7B", "D2B12600_3203_405b_8433_3292AAB7B", 1286, 2747)
                items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(293) = panel.BuildHeading("EADFE939_7697_4339_B417_F7E5A106C4CC")
                ' The first string of this ComboBox2 comes from StringTable, and 100 is passed as
                ' the trailing integer. Its second string is reused later as the second string of
                ' combo slot 153.
                items(2) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(694742), "EAF8AD37_2504_4efa_A2B3_14B0E46A7AF8", 100)
                items(6) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8ADD1_2504_4efa_A2B3_14B0E46A7AF8", "EF7947B_2ED0_42bc_BAD8_C8CF0E30CCDC")
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "279092D3_99E6_4f63_ADE4_EAAF67143A", "B83A6A2E_C511_4625_A3C5_45ACEB13F8A", 351, 1447)
                items(294) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(306) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                items(3) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF79451_2ED0_42bc_BAD8_C8CF0E30CCDC", "EF794591_2ED0_42bc_BAD8_C8CF0E30CCDC")
                items(307) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                items(10) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "EAF8AE10_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 349, 1082)
                items(308) = panel.BuildSubHeading("EAF8AE75_2504_4efa_A2B3_14B0E46A7AF8")
                ' Slot 115 is a ComboBox2 with a trailing 50. The R2_GE0 range box that follows,
                ' in slot 117, appears only in this case and ends with 21.
                items(115) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8AE3A_2504_4efa_A2B3_14B0E46A7AF8", "EAF8AE4D_2504_4efa_A2B3_14B0E46A7AF8", 50)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.R2_GE0, "EAF8AE68_2504_4efa_A2B3_14B0E46A7AF8", "C6D41866_758C_40d4_A638_6D48F56434AA", 1437, 21)
                items(310) = panel.BuildHeading("EAF8AE7F_2504_4efa_A2B3_14B0E46A7AF8")
                items(4) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8AEBC_2504_4efa_A2B3_14B0E46A7AF8", "EAF8AEE7_2504_4efa_A2B3_14B0E46A7AF8")
                panel.Add(170, 60)
                items(296) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                ' The check-box section starts with the same first check box as the other layouts,
                ' but its trailing string is the one that case 108 also uses.
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "80A2C735_C7F0_4dbc_93BA_5618E4E90")
                items(161) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                ' Case 107 adds a three-argument check box in slot 112. The bracketed combo box
                ' that other layouts keep in slot 112 moves to slot 46 just below.
                items(112) = panel.AddCheckBox("EAF8A6EA_2504_4efa_A2B3_14B0E46A7AF8", 1, 1449)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "EAF8A897_2504_4efa_A2B3_14B0E46A7AF8")
                panel.Deactivate()
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                ' The three EntryScope slots have to be set before LoadEntryValues is called for
                ' that call to receive them; this is the only place they are assigned.
                scope.Slot102 = 105
                scope.Slot104 = 106
                scope.Slot107 = 107
                ' This is the only call to the overload that takes scope. The other large layouts
                ' pass just the section kind, items and panel. The helper gets the array
                ' reference, so any slot it writes becomes part of this layout and can overwrite a
                ' slot set above.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, scope, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "3B29EBCC_5BBA_4c7b_8BB1_2522F7F2A", StringTable.Lookup(695228))
                items(301) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                ' Cases 107, 108 and 175 call AddRowWithOptions instead of AddStandardRow, passing
                ' a LabelStyle value: Finish here, Setup in cases 108 and 175. Cases 109 and 155
                ' stay with AddStandardRow and the number 314.
                LabelLayout.AddRowWithOptions(1439, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Finish)
                ' This is the only final section whose second argument is 180; every other layout
                ' passes 150.
                panel.Add(170, 180)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                ' The first combo group is built under SetBounds with 145, the highest first value
                ' used for a group of this kind. Slot 102 sits inside this group, well below the
                ' 150s used by its neighbours.
                panel.PushState()
                panel.SetBounds(145, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(695279), "DDA1319B_2F7F_472e_873E_2E7616591")
                items(102) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "92B7B11E_A214_4cde_9C17_5C9E817E101D", "0D2A3025_C3B0_46f8_BAAB_E0BEA2C83A01")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "012792F7_6C0F_4cb7_AF07_3AC7E27787F9", "09B1C6DF_1F83_4293_A0C7_EB8A11086989")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "090E9BB3_3660_4a16_9843_E29F20AFE8F8", "EAF8AD37_2504_4efa_A2B3_14B0E46A7AF8")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                panel.PopState()
                ' SetRange uses 340 and 125 here. Slot 159 heads the second group and reuses the
                ' Power box's first string as its second string, as case 109 does for slot 157.
                panel.SetRange(340, 125, 140)
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131AE_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8AD86_2504_4efa_A2B3_14B0E46A7AF8", "EAF8ADA9_2504_4efa_A2B3_14B0E46A7AF8")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "0D2AFF1B_5234_410d_9178_CB31DEFD1336", "EAF8ADC8_2504_4efa_A2B3_14B0E46A7AF8")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8ADE7_2504_4efa_A2B3_14B0E46A7AF8", "EAF8ADFA_2504_4efa_A2B3_14B0E46A7AF8")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8ADFD_2504_4efa_A2B3_14B0E46A7AF8", "EAF8AE12_2504_4efa_A2B3_14B0E46A7AF8")
            ' Case 108's 345 slots make it the second-largest table. It adds two blocks of range
            ' boxes, each introduced by a list box whose option string is built from keyList with
            ' one more key in front.
            Case 108
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 344
                ReDim items(lastIndex)
                panel.Add(290, 270, True)
                key1 = "EAF8A8A6_2504_4efa_A2B3_14B0E46A7AF8"
                key2 = "EAF8A86F_2504_4efa_A2B3_14B0E46A7AF8"
                key3 = "EAF8A8B1_2504_4efa_A2B3_14B0E46A7AF8"
                ' The ampersand joins the three keys with a comma and a space between each, giving
                ' text shaped like "A, B, C", which NormalizeSelection receives together with an
                ' empty string.
                keyList = key1 & ", " & key2 & ", " & key3
                items(1) = panel.BuildRow(2, 1647, panel.NormalizeSelection(keyList, ""), 150)
                items(136) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                ' The second string of slot 5 comes from StringTable, and 80 is passed as the
                ' trailing integer; slot 7 below passes 170.
                items(5) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF8A0BE_2504_4efa_A2B3_14B0E46A7AF8", StringTable.Lookup(559172), 80)
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF8A0CE_2504_4efa_A2B3_14B0E46A7AF8", "1017F0F5_B494_4da2_AC67_64EC7FB65", 170)
                items(130) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(131) = panel.BuildHeading("D2B125F3_3203_405b_8433_3292AAB7B")
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, "D2B125FB_3203_405b_8433_3292AAB7B", "D2B12600_3203_405b_8433_3292AAB7B", 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(132) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                key1 = "D2B1260C_3203_405b_8433_3292AAB7B"
                key2 = "D2B12662_3203_405b_8433_3292AAB7B"
                key3 = "D2B12690_3203_405b_8433_3292AAB7B"
                key4 = "D2B126B2_3203_405b_8433_3292AAB7B"
                ' keyList now holds four keys. The AddControl below prefixes one more literal key
                ' and ", ", so the list box receives five comma-separated entries in the form "P,
                ' A, B, C, D".
                keyList = key1 & ", " & key2 & ", " & key3 & ", " & key4
                items(313) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), "D2B12600_3203_405b_8433_3292AAB7B, " & keyList, 320)
                ' Six range boxes follow the first list box. Case 175 repeats this block with
                ' slots 6, 117 and 118 unchanged, while slots 317, 329 and 330 move to 417, 429
                ' and 430.
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B126E3_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3282)
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12710_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 1064)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12717_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3284)
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "D2B1271E_3203_405b_8433_3292AAB7B", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1795, 3283)
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, "D2B12723_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3288)
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, "D2B12750_3203_405b_8433_3292AAB7B", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 1877, 3289)
                key1 = "EC2C96FA_06FE_4918_9EAC_B7AEDCF06BE"
                key3 = "EC2C9736_06FE_4918_9EAC_B7AEDCF06BE"
                key4 = "EC2C9753_06FE_4918_9EAC_B7AEDCF06BE"
                key5 = "EC2C9770_06FE_4918_9EAC_B7AEDCF06BE"
                ' The second list joins key1, key3, key4 and key5, so it again has four entries,
                ' and five once the prefix is added below.
                keyList = key1 & ", " & key3 & ", " & key4 & ", " & key5
                items(323) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "F018A3FD_F217_46ab_A4D7_3B4F3099AE9E", "D2B12600_3203_405b_8433_3292AAB7B, " & keyList, 320)
                ' This second block mirrors the first with the same kinds and strings, but it has
                ' no N_GE3 box, and its last integers are 3285 and 3287 where the first block has
                ' 3283 and 3289.
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12710_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 1064)
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12717_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3284)
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "D2B1271E_3203_405b_8433_3292AAB7B", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1795, 3285)
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, "D2B12750_3203_405b_8433_3292AAB7B", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 1877, 3287)
                items(133) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(134) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EB32FA04_5D1D_47e9_8F96_56F99EA3A", "C783A485_75E3_46be_B43A_6A3FDAC55", 307, 3122)
                items(135) = panel.BuildSubHeading("DDA139E1_2F7F_472e_873E_2E7616591")
                items(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "EB32FA69_5D1D_47e9_8F96_56F99EA3A", "DE12286F_5C30_4c8e_8BC8_0D971A802", 1645, 3123)
                ' Slot 112 holds an SD_SigmaT range box in this case, so the bracketed combo box
                ' that other layouts keep in slot 112 moves to slot 144.
                items(112) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD_SigmaT, "EB32FAB4_5D1D_47e9_8F96_56F99EA3A", "D33AD99C_C48B_45f7_ABD7_78C2631FA8", 1644, 3124)
                items(129) = panel.BuildSubHeading("E3716CBE_9B59_4a3e_ACDB_C11C830C5A")
                ' The Corr_GTNeg1_LT1 kind appears only here, and its second string comes from
                ' StringTable.
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, "EB32FADF_5D1D_47e9_8F96_56F99EA3A", StringTable.Lookup(37075), 1646, 3125)
                panel.Add(135, 60)
                items(138) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "80A2C735_C7F0_4dbc_93BA_5618E4E90")
                items(161) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "DA0EA2CD_04A7_4426_A5C2_BE37662E1")
                panel.Deactivate()
                items(144) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                ' Case 108 calls LoadEntryValues with the Highlight section kind, as case 175
                ' does; cases 109 and 155 use Standard.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(141) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                ' This heading opens eight list boxes. Slots 145 and 46 share their first string,
                ' and so do slots 344 and 342; only the second strings tell them apart.
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "D2B125FB_3203_405b_8433_3292AAB7B")
                items(308) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), "D2B1264D_3203_405b_8433_3292AAB7B")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "EB32FA7C_5D1D_47e9_8F96_56F99EA3A")
                items(145) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "EB32FA95_5D1D_47e9_8F96_56F99EA3A")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "E3716C5F_9B59_4a3e_ACDB_C11C830C5A")
                items(344) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "CD46D5FC_478C_46c0_B82D_F08EE1B61F2C", "A87DEDCD_F208_4dcd_89A8_E1728E300EFE")
                items(331) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "F0182CE6_399D_4083_891F_DC1330E5E912", "B72EC1DE_74A3_4c96_8C1B_7BFD9901A11C")
                items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "CD46D5FC_478C_46c0_B82D_F08EE1B61F2C", "8DCCCD44_7007_41f9_B4B4_4519E7ADAFB9")
                items(142) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddRowWithOptions(1648, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                ' Three pairs of list boxes follow, each built after its own call: SetBounds(60,
                ' 60) after the push, then SetRange(185, 135, 60), then SetRange(425, 117, 60). A
                ' box moved from one pair to another is built under the setting of the pair it
                ' joins. Slots 311, 343 and 339 share one first string.
                panel.PushState()
                panel.SetBounds(60, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131AD_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                items(310) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E4_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                panel.PopState()
                panel.SetRange(185, 135, 60)
                items(311) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", "EB32FA7C_5D1D_47e9_8F96_56F99EA3A")
                items(343) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", "EB32FA95_5D1D_47e9_8F96_56F99EA3A")
                panel.PopState()
                panel.SetRange(425, 117, 60)
                items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", "A87DEDCD_F208_4dcd_89A8_E1728E300EFE")
                items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EB32FACA_5D1D_47e9_8F96_56F99EA3A", "EB32FAD3_5D1D_47e9_8F96_56F99EA3A")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                ' The first combo group has six entries built under SetBounds(70, 140). Slots 336,
                ' 153, 154, 337 and 338 match the five combo boxes that case 175 stores in slots
                ' 436, 357, 358, 437 and 438.
                panel.SetBounds(70, 140)
                items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131FD_2F7F_472e_873E_2E7616591", "390D7701_9E29_4282_A8C8_A5B4E74C9B518")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1320C_2F7F_472e_873E_2E7616591", "D2B12710_3203_405b_8433_3292AAB7B")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13223_2F7F_472e_873E_2E7616591", "D2B12717_3203_405b_8433_3292AAB7B")
                items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13232_2F7F_472e_873E_2E7616591", "D2B1271E_3203_405b_8433_3292AAB7B")
                items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1323F_2F7F_472e_873E_2E7616591", "DDA1324C_2F7F_472e_873E_2E7616591")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                panel.PopState()
                ' The second group uses SetRange(280, 60, 140) and five combo boxes. Slot 158's
                ' second string repeats the second string of list slot 145 above.
                panel.SetRange(280, 60, 140)
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131AE_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "0CB2A60D_7DE8_4f21_A33F_0DEB6A1CB9B", "591EE2D9_A523_4959_A746_F0CA1AA08AE9")
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "098A39DA_075A_4a2e_AFD1_8D9C7E4DB92E", "EB32FA95_5D1D_47e9_8F96_56F99EA3A")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "32EF5866_8D60_4c36_B8ED_0F6ABC36447F", "6EF14BD2_2282_4a4c_AB91_4EDC640C47DC")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "03033E40_6E78_4b16_A104_F2D855D78BDA", "22BA1D66_0F23_4b98_8657_EE14EF46BB1C")
            ' Cases 109 and 155 are near copies. Case 155 differs in its opening argument (260
            ' against 206), BuildRow's leading integers and its added 240, the trailing integers
            ' of slots 7 and 10 (200 against 150), the slot of the
            ' "D2B125E7_3203_405b_8433_3292AAB7B" heading (295 against 306), the missing Unbounded
            ' box in slot 2, the last integers of slots 3 and 4, the last check box's slot, and
            ' the second strings of slots 151 and 152.
            Case 109
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                ' 311 gives 312 slots, but the highest index written in this case is 306, so slots
                ' 307 to 311 stay Nothing.
                lastIndex = 311
                ReDim items(lastIndex)
                panel.Add(206, 270, True)
                items(1) = panel.BuildRow(7, 306, panel.NormalizeSelection("EAF8A0E8_2504_4efa_A2B3_14B0E46A7AF8", ""))
                items(302) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF8A288_2504_4efa_A2B3_14B0E46A7AF8", "1017F0F5_B494_4da2_AC67_64EC7FB65", 150)
                ' Slots 10 and 161 reuse, with identical strings, the list box and combo box of
                ' case 155; only the trailing integer of slot 10 differs (150 here, 200 there).
                items(10) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "2824E375_8A69_4c68_B85C_DDE44FD451D1", "CB8B9283_1E1F_4590_95BD_18C3B7916E22", 150)
                items(161) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "F5D53985_DB9F_47cd_B428_AB51A337BCF0", "41819EE4_BBF2_4449_91DE_95038A2C134D", 150)
                items(291) = panel.BuildHeading("D6591687_B29C_4951_BBF4_D40E5D6B5")
                items(306) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(292) = panel.BuildHeading("D2B125F3_3203_405b_8433_3292AAB7B")
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, "D2B125FB_3203_405b_8433_3292AAB7B", "D2B12600_3203_405b_8433_3292AAB7B", 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(293) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                ' The last integers in this section run from 1023 to 1027 across slots 2, 3, 4, 5
                ' and 6, in the order 2, 3, 4, 5 (the check box) and 6 (this AtLeastOne box).
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DDA13475_2F7F_472e_873E_2E7616591", "EAF8A2EC_2504_4efa_A2B3_14B0E46A7AF8", 309, 1027)
                items(294) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(304) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF8A31A_2504_4efa_A2B3_14B0E46A7AF8", "D39A650A_6B25_40d9_AFA1_34175C084F24", 307, 1023)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF8A35A_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 1024)
                items(305) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "EAF8A424_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 1025)
                ' The check box in slot 5 passes 0 as its second argument, while every other check
                ' box in the module passes 1 in that position; its first string comes from
                ' StringTable.
                items(5) = panel.AddCheckBox(StringTable.Lookup(696470), 0, 1026)
                panel.Add(90, 60)
                items(296) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                ' Case 109 calls LoadEntryValues with the Standard section kind. It runs after the
                ' bracketed combo box and before the default check box, so any slot the helper
                ' writes is assigned before slot 90.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "EAF8A9C4_2504_4efa_A2B3_14B0E46A7AF8")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "EAF8A563_2504_4efa_A2B3_14B0E46A7AF8")
                items(301) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(314, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                ' This first group of four combo boxes is also used unchanged in case 155. Slot
                ' 157 reuses the Power box's first string as its second string.
                panel.SetBounds(115, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A698_2504_4efa_A2B3_14B0E46A7AF8", "DDA13475_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131AE_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                panel.PopState()
                ' SetRange(325, 135, 140) is shared with case 155. Slots 151, 152 and 153 follow,
                ' and slot 152 reuses the second string of the Unbounded box in slot 3.
                panel.SetRange(325, 135, 140)
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A6C1_2504_4efa_A2B3_14B0E46A7AF8", "EAF8A6DC_2504_4efa_A2B3_14B0E46A7AF8")
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A6DF_2504_4efa_A2B3_14B0E46A7AF8", "EAF8A35A_2504_4efa_A2B3_14B0E46A7AF8")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A72E_2504_4efa_A2B3_14B0E46A7AF8", "EAF8A75F_2504_4efa_A2B3_14B0E46A7AF8")
            ' See case 109 for the differences between the two layouts; everything not listed
            ' there matches call for call.
            Case 155
                titleKey = "D35D2139_BBDE_46c1_9AC9_BD697DF"
                lastIndex = 306
                ReDim items(lastIndex)
                panel.Add(260, 270, True)
                ' BuildRow receives 5 and 171 as its leading integers and an added trailing 240,
                ' where case 109 passes 7 and 306 with no trailing integer.
                items(1) = panel.BuildRow(5, 171, panel.NormalizeSelection("EAF8A76C_2504_4efa_A2B3_14B0E46A7AF8", ""), 240)
                items(302) = panel.BuildHeading("D745A671_2CD2_477b_875F_D024D400A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF8A804_2504_4efa_A2B3_14B0E46A7AF8", "1017F0F5_B494_4da2_AC67_64EC7FB65", 200)
                items(10) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "2824E375_8A69_4c68_B85C_DDE44FD451D1", "CB8B9283_1E1F_4590_95BD_18C3B7916E22", 200)
                items(161) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "F5D53985_DB9F_47cd_B428_AB51A337BCF0", "41819EE4_BBF2_4449_91DE_95038A2C134D", 150)
                items(291) = panel.BuildHeading("D6591687_B29C_4951_BBF4_D40E5D6B5")
                items(295) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(292) = panel.BuildHeading("D2B125F3_3203_405b_8433_3292AAB7B")
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, "D2B125FB_3203_405b_8433_3292AAB7B", "D2B12600_3203_405b_8433_3292AAB7B", 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 311, 1029)
                items(293) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, "DDA13475_2F7F_472e_873E_2E7616591", "EAF8A2EC_2504_4efa_A2B3_14B0E46A7AF8", 309, 1027)
                items(294) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                items(304) = panel.BuildSubHeading("DDA134F8_2F7F_472e_873E_2E7616591")
                ' With no Unbounded box in slot 2, slot 2 stays Nothing in this case. Slots 3 and
                ' 4 end with 222 and 223, not 1024 and 1025.
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF8A849_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 222)
                items(305) = panel.BuildSubHeading("DDA13540_2F7F_472e_873E_2E7616591")
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, "EAF8A874_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 223)
                items(5) = panel.AddCheckBox(StringTable.Lookup(696470), 0, 1026)
                panel.Add(90, 60)
                items(296) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, "5B5D6891_AE31_4e98_94AB_204ADC2FA")
                items(163) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                ' The table's last index is 306, and this check box takes that slot. Slot 28,
                ' which holds this same check box in the other layouts, stays Nothing here.
                items(306) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "A04ED666_A771_431a_BCEF_10AE6E71E", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", "EAF8A9C4_2504_4efa_A2B3_14B0E46A7AF8")
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "C23ABA21_0909_4c0b_B20E_8C27CFDBB", "EAF8A563_2504_4efa_A2B3_14B0E46A7AF8")
                items(301) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddStandardRow(314, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                panel.SetBounds(90, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA13180_2F7F_472e_873E_2E7616591", "C0FD3DF6_0C64_4da8_911F_C872098B9")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EF7943F_2ED0_42bc_BAD8_C8CF0E30CCDC", "DDA1319B_2F7F_472e_873E_2E7616591")
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A698_2504_4efa_A2B3_14B0E46A7AF8", "DDA13475_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131AE_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                panel.PopState()
                panel.SetRange(325, 135, 140)
                ' The second string of slot 151 comes from StringTable here, while case 109 passes
                ' a literal.
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A6C1_2504_4efa_A2B3_14B0E46A7AF8", StringTable.Lookup(696919))
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A6DF_2504_4efa_A2B3_14B0E46A7AF8", "EAF8A8A4_2504_4efa_A2B3_14B0E46A7AF8")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A72E_2504_4efa_A2B3_14B0E46A7AF8", "EAF8A75F_2504_4efa_A2B3_14B0E46A7AF8")
            ' This is the largest layout, at 444 slots, and the only one whose title comes from
            ' StringTable. Its first section adds paired label titles, combo boxes, list boxes and
            ' range boxes that alternate between the active and deactivated states, followed by
            ' panel.AddRow listing the slots involved.
            Case 175
                titleKey = StringTable.Lookup(608139)
                lastIndex = 443
                ReDim items(lastIndex)
                panel.Add(173, 270, True)
                key1 = "EAF9950C_07C3_4bab_91CC_EA6ADC1ED31C"
                key2 = "EAF8A827_2504_4efa_A2B3_14B0E46A7AF8"
                keyList = key1 & ", " & key2
                ' This BuildRow overload takes three leading integers (1, 1860, 2003) before the
                ' normalized selection and the trailing 150. keyList joins two keys here, giving
                ' text shaped like "A, B".
                items(1) = panel.BuildRow(1, 1860, 2003, panel.NormalizeSelection(keyList, ""), 150)
                items(303) = panel.BuildHeading("D200463B_2074_42bf_8960_2D0AF34E6A")
                items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAFDDDA7_6D9F_4766_8B6C_9FBFB09CF", "1017F0F5_B494_4da2_AC67_64EC7FB65", 110)
                items(163) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EAF8A9A3_2504_4efa_A2B3_14B0E46A7AF8", "D167C104_2049_48d3_1B6C_8D21A352D", 110)
                items(291) = panel.BuildHeading("D2B125E7_3203_405b_8433_3292AAB7B")
                items(292) = panel.BuildHeading("D2B125F3_3203_405b_8433_3292AAB7B")
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, "D2B125FB_3203_405b_8433_3292AAB7B", "D2B12600_3203_405b_8433_3292AAB7B", 1286, 2747)
                ' This is the one Alpha box passing 908 instead of 311; every other argument
                ' matches the Alpha box of the other layouts.
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, "D2B1264D_3203_405b_8433_3292AAB7B", "D2B12672_3203_405b_8433_3292AAB7B", 908, 1029)
                items(293) = panel.BuildHeading("D4EECADB_1731_4792_AAFB_FA7BA06A8")
                key1 = "EAF8A9D4_2504_4efa_A2B3_14B0E46A7AF8"
                key2 = "EAF8AA03_2504_4efa_A2B3_14B0E46A7AF8"
                key3 = "EAF8AA2E_2504_4efa_A2B3_14B0E46A7AF8"
                key4 = "EAF8AA53_2504_4efa_A2B3_14B0E46A7AF8"
                keyList = key1 & ", " & key2 & ", " & key3 & ", " & key4
                ' This mirrors case 108's first keyed block, with the list box in slot 413 and a
                ' trailing 325 instead of 320. The five-entry option string is built in the same
                ' way.
                items(413) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), "D2B12600_3203_405b_8433_3292AAB7B, " & keyList, 325)
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B126E3_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3282)
                items(417) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12710_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 1064)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12717_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3284)
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "D2B1271E_3203_405b_8433_3292AAB7B", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1795, 3283)
                items(429) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, "D2B12723_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3288)
                items(430) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, "D2B12750_3203_405b_8433_3292AAB7B", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 1877, 3289)
                key1 = "EAF8AAAB_2504_4efa_A2B3_14B0E46A7AF8"
                key3 = "EAF8AAF0_2504_4efa_A2B3_14B0E46A7AF8"
                key4 = "EAF8AB20_2504_4efa_A2B3_14B0E46A7AF8"
                key5 = "EAF8AB47_2504_4efa_A2B3_14B0E46A7AF8"
                keyList = key1 & ", " & key3 & ", " & key4 & ", " & key5
                ' The second block again mirrors case 108, moved into the 400s. Its four range
                ' boxes keep the same kinds, strings and last integers as the matching boxes
                ' there.
                items(423) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "F018A3FD_F217_46ab_A4D7_3B4F3099AE9E", "D2B12600_3203_405b_8433_3292AAB7B, " & keyList, 325)
                items(420) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12710_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 1064)
                items(421) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, "D2B12717_3203_405b_8433_3292AAB7B", "CF4B950C_0028_4af0_8EC0_84C365DBC892", 1794, 3284)
                items(422) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, "D2B1271E_3203_405b_8433_3292AAB7B", "D0D8B1D1_9663_4c51_ACAD_5779C3CE6", 1795, 3285)
                items(428) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, "D2B12750_3203_405b_8433_3292AAB7B", "D052CF19_8648_4775_B5FD_6A5F1C1E3", 1877, 3287)
                items(294) = panel.BuildHeading("DB971D43_1346_41da_99DA_149C72A43")
                ' Label titles come in pairs: the first is built while the panel is active and the
                ' second inside a Deactivate/Activate bracket. The integers 100 and 360 here are
                ' followed by pairs 306/321 (nothing and 138) and 311/322 (353 and 425) further
                ' down.
                items(323) = panel.AddLabelTitle("EB2BAAEB_E23F_4094_AF04_30862F2EB113", 100)
                panel.Deactivate()
                items(324) = panel.AddLabelTitle("EB2BAB14_E23F_4094_AF04_30862F2EB113", 360)
                panel.Activate()
                ' SetBounds(68, 245) is applied before the four combo boxes that follow. Slots 2
                ' and 179 are built active and share their first string. Slots 4 and 180 are built
                ' deactivated and both end with 265, 0 and 328.
                panel.SetBounds(68, 245)
                items(2) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EB2BAB45_E23F_4094_AF04_30862F2EB113", StringTable.Lookup(620799))
                panel.Deactivate()
                items(4) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EB2BAC04_E23F_4094_AF04_30862F2EB113", "EAF997F8_07C3_4bab_91CC_EA6ADC1ED31C", 265, 0, 328)
                panel.Activate()
                items(179) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EB2BAB45_E23F_4094_AF04_30862F2EB113", "EB2BABC2_E23F_4094_AF04_30862F2EB113")
                panel.Deactivate()
                items(180) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EB2BAD42_E23F_4094_AF04_30862F2EB113", StringTable.Lookup(621139), 265, 0, 328)
                panel.Activate()
                ' The sub-heading's text comes from StringTable. The PushState that follows saves
                ' the panel before SetBounds(105, 200), and the matching PopState comes right
                ' after range boxes 161 and 3.
                items(305) = panel.BuildSubHeading(StringTable.Lookup(560498))
                panel.PushState()
                panel.SetBounds(105, 200)
                items(306) = panel.AddLabelTitle("EB2BAD7E_E23F_4094_AF04_30862F2EB113")
                panel.Deactivate()
                items(321) = panel.AddLabelTitle("EB2BAE2C_E23F_4094_AF04_30862F2EB113", 138)
                panel.Activate()
                ' Slots 161 and 3 are Unbounded boxes passing 308, with last integers 2009 and
                ' 2010. Both are later listed in the AddRow array.
                items(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF98642_2504_4efa_A2B3_14B0E46A7AF8", "D39A650A_6B25_40d9_AFA1_34175C084F24", 308, 2009)
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF986AE_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 2010)
                panel.PopState()
                ' The SetRange triple 3, 356, 60 comes just before the second label-title pair,
                ' whose deactivated title passes 425, the same value that closes the three
                ' deactivated range boxes below.
                panel.SetRange(3, 356, 60)
                items(311) = panel.AddLabelTitle("EB2BAD7E_E23F_4094_AF04_30862F2EB113", 353)
                panel.Deactivate()
                items(322) = panel.AddLabelTitle("EB2BAE2C_E23F_4094_AF04_30862F2EB113", 425)
                panel.Activate()
                ' Three list boxes (168, 169, 170) are each followed by a deactivated Unbounded
                ' range box (162, 164, 165). The range boxes share the last integer 2012 and the
                ' extra arguments "", 200, 3 and 425, and pass 307, 308 and 307 in turn as their
                ' first integer.
                items(168) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF98783_2504_4efa_A2B3_14B0E46A7AF8", "EAF987AA_2504_4efa_A2B3_14B0E46A7AF8")
                panel.Deactivate()
                items(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF987DB_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 307, 2012, "", 200, 3, 425)
                panel.Activate()
                items(169) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF9888A_2504_4efa_A2B3_14B0E46A7AF8", "EAF988AF_2504_4efa_A2B3_14B0E46A7AF8")
                panel.Deactivate()
                items(164) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF988E8_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 308, 2012, "", 200, 3, 425)
                panel.Activate()
                items(170) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EAF98919_2504_4efa_A2B3_14B0E46A7AF8", "EAF98950_2504_4efa_A2B3_14B0E46A7AF8")
                panel.Deactivate()
                items(165) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, "EAF98974_2504_4efa_A2B3_14B0E46A7AF8", "DE12286F_5C30_4c8e_8BC8_0D971A802", 307, 2012, "", 200, 3, 425)
                panel.Activate()
                ' The integer array repeats, in order, the eight slots just filled: 161 and 3 from
                ' the pushed block, then each list box followed by its range box. If any of those
                ' slots is renumbered, this array must be edited too, or the two will disagree.
                panel.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165})
                ' This extra section appears only in case 175. It has 120 as its second argument
                ' and holds one heading and the combo box in slot 153.
                panel.Add(170, 120)
                items(304) = panel.BuildHeading("D22002DF_94F2_43d2_A12C_F802597997")
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "EB2BABCA_E23F_4094_AF04_30862F2EB113", "EB2BABE6_E23F_4094_AF04_30862F2EB113")
                panel.Add(130, 60)
                items(296) = panel.BuildHeading("DDA1304D_2F7F_472e_873E_2E7616591")
                ' The first check box takes its trailing string from StringTable. Slot 178, next,
                ' takes its first string from StringTable and repeats slot 11's integers 1 and
                ' 1032, with an Indent-based offset.
                items(11) = panel.AddCheckBox("21C4577C_B11C_4019_B744_2AD6C15B0", 1, 1032, StringTable.Lookup(621309))
                items(178) = panel.AddCheckBox(StringTable.Lookup(616831), 1, 1032, panel.Indent + 20)
                items(181) = panel.AddCheckBox("3E84FD5C_A122_4DE1_9B86_D5B90BF92", 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox("C7D0C71A_C898_4133_86C41_E65CF86AADC2", 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox("DD5DFE77_5D06_4d1a_BCEBD96EFFB5038C3", 1, 1483, "B8BBD3E1_5A9C_4083_96D3_F3D9936B5")
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "16467D53_99AF_4111_8F4A_89AA8BDF4", "", 0, 205)
                panel.Activate()
                ' Case 175 uses the Highlight section kind, as case 108 does, so the two largest
                ' layouts pass the same kind to LoadEntryValues.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading("DDA1309F_2F7F_472e_873E_2E7616591")
                ' Slots 20 and 408 share the same looked-up first string and differ only in their
                ' second literal. The second strings of slots 22 and 443 also come from
                ' StringTable, so this group makes six table lookups.
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), "D2B125FB_3203_405b_8433_3292AAB7B")
                items(408) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), "D2B1264D_3203_405b_8433_3292AAB7B")
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA130FB_2F7F_472e_873E_2E7616591", StringTable.Lookup(563965))
                items(443) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "F0182CE6_399D_4083_891F_DC1330E5E912", StringTable.Lookup(564011))
                items(301) = panel.BuildHeading("DDA13140_2F7F_472e_873E_2E7616591")
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, "DDA13153_2F7F_472e_873E_2E7616591", "DDA1315A_2F7F_472e_873E_2E7616591", 510, 0, 80)
                LabelLayout.AddRowWithOptions(1859, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading("DA05E20C_DA1C_4e09_8C5C_054A03B01")
                ' Unlike case 108, there is no SetBounds(90, 60) between the heading and
                ' PushState. The first pair of list boxes (21, 410) therefore starts from the
                ' state the row helper and section opener left, changed only by SetBounds(60, 60).
                panel.PushState()
                panel.SetBounds(60, 60)
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131AD_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
                items(410) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E4_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                panel.PopState()
                ' SetRange(190, 130, 60) precedes slots 411 and 412, whose second strings come
                ' from StringTable. The next SetRange(425, 115, 60) precedes slots 439 and 440,
                ' which repeat the strings of case 108's slots 339 and 340.
                panel.SetRange(190, 130, 60)
                items(411) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", StringTable.Lookup(564468))
                items(412) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", StringTable.Lookup(255415))
                panel.PopState()
                panel.SetRange(425, 115, 60)
                items(439) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "DDA131E7_2F7F_472e_873E_2E7616591", "A87DEDCD_F208_4dcd_89A8_E1728E300EFE")
                items(440) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, "EB32FACA_5D1D_47e9_8F96_56F99EA3A", "EB32FAD3_5D1D_47e9_8F96_56F99EA3A")
                items(19) = panel.BuildHeading("DDA1318D_2F7F_472e_873E_2E7616591")
                panel.PushState()
                ' The first combo group is built under SetBounds(80, 140) and starts with a
                ' StringTable first string in slot 150. The entries in slots 357 and 358 are the
                ' ones case 108 keeps in 153 and 154, so their slot numbers here are 204 higher,
                ' while 436, 437 and 438 are exactly 100 above case 108's 336, 337 and 338.
                panel.SetBounds(80, 140)
                items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), "DDA1319B_2F7F_472e_873E_2E7616591")
                items(436) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131FD_2F7F_472e_873E_2E7616591", "390D7701_9E29_4282_A8C8_A5B4E74C9B518")
                items(357) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1320C_2F7F_472e_873E_2E7616591", "D2B12710_3203_405b_8433_3292AAB7B")
                items(358) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13223_2F7F_472e_873E_2E7616591", "D2B12717_3203_405b_8433_3292AAB7B")
                panel.PopState()
                ' SetRange(315, 70, 140) precedes the last four combo boxes. Slots 154 and 157
                ' reuse the Alpha and Power first strings as their second strings, as cases 109
                ' and 155 do for slots 154 and 157.
                panel.SetRange(315, 70, 140)
                items(437) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA13232_2F7F_472e_873E_2E7616591", "D2B1271E_3203_405b_8433_3292AAB7B")
                items(438) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1323F_2F7F_472e_873E_2E7616591", "DDA1324C_2F7F_472e_873E_2E7616591")
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA1319E_2F7F_472e_873E_2E7616591", "D2B1264D_3203_405b_8433_3292AAB7B")
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, "DDA131AE_2F7F_472e_873E_2E7616591", "D2B125FB_3203_405b_8433_3292AAB7B")
        End Select
    End Sub
End Module
