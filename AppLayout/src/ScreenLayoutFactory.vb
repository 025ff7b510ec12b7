''' <summary>
''' Builds one of two input screens on a shared PanelState by running a long fixed sequence of panel
''' calls and storing each returned string in an items slot whose index names the control. Screen
''' 397 runs the full sequence. Screen 410 repeats most of it in the same order with a few changed
''' arguments and leaves out several blocks, so those indices stay unset for it. Captions come from
''' StringTable.Lookup; some are joined from parts with the 34324 separator and passed through
''' panel.NormalizeSelection first. LabelLayout.AddStandardRow and, for 397 only, two
''' ButtonLabelTable calls receive the same items array and panel in the middle of the sequence.
''' </summary>
Module ScreenLayoutFactory
    ''' <summary>
    ''' Fills title, lastIndex and items for the screen chosen by screenId, and adds
    ''' that screen's controls to panel in on-screen order. Each items index holds what the panel
    ''' call returned for one control, so an index must keep meaning the same control. Moving a call
    ''' changes where its control is placed, because every call follows the one before it.
    ''' </summary>
    Public Sub BuildScreen(ByRef screenId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' Scratch values reused throughout both cases. T_Text is assigned right before the call
        ' that reads it, and T_Part1 to T_Part5 are reloaded for each caption they build, so
        ' nothing carries from one section to the next. In VB.NET the single As String applies to
        ' all six names on this line.
        Dim T_Text, T_Part1, T_Part2, T_Part3, T_Part4, T_Part5 As String
        ' Base value for the second GsScatterPlotButton group in case 397. Its controls add 20, 22
        ' and 129 to it, giving 270, 272 and 379.
        Dim T_Top_out1 As Integer
        ' Id sets handed to LabelLayout.AddStandardRow, one per case. Both get the same five slot
        ' values.
        Dim T_Ids1, T_Ids2 As LabelLayout.ControlIds

        ' Only 397 and 410 are handled. For any other value nothing runs, and title,
        ' lastIndex, items and panel keep whatever the caller passed in.
        Select Case screenId
            ' Full layout. Case 410 repeats most of these calls in the same order, so a change to
            ' a control that appears in both cases must be made in each to keep them alike.
            Case 397

                ' Before layout starts, the title is the only value that differs between the two
                ' cases; lastIndex and the first panel.Add are the same in both.
                title = StringTable.Lookup(589588)
                ' lastIndex must be set before the ReDim below, which takes the array size from
                ' it.
                lastIndex = 650

                ' The upper bound is 650, so the valid indices are 0 to 650 (651 slots); the
                ' highest index written here is 630. Writing to any index above lastIndex throws
                ' IndexOutOfRangeException. Because there is no Preserve, the caller's array is
                ' replaced by a new one, and any index not assigned below stays Nothing.
                ReDim items(lastIndex)

                ' Opens the first block with 244, 270 and True. Later blocks open with their own
                ' panel.Add calls (280/260, 235/130, 140/235, 250/100, 115/60, 170/150), each
                ' placed right before the heading or row that starts that block.
                panel.Add(244, 270, True)

                ' Builds the caption for row 1 from three parts joined by the lookup-34324
                ' separator. With parts A, B, C and separator S the result is A S B S C. Case 410
                ' uses only the first two parts, giving A S B.
                T_Part1 = StringTable.Lookup(589780)
                T_Part2 = StringTable.Lookup(589903)
                T_Part3 = StringTable.Lookup(590020)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                ' The joined caption goes through NormalizeSelection before BuildRow sees it. The
                ' same step is applied to every T_Text that feeds a control, except the texts for
                ' list boxes 600, 601 and 31, which are used as joined.
                T_Text = panel.NormalizeSelection(T_Text, "")

                ' Row 1 passes 1 and 1149 with 260 as its last argument. Case 410 passes 1160 and
                ' 120 with its two-part caption.
                items(1) = panel.BuildRow(1, 1149, T_Text, 260)

                ' Labels 42 and 43 share 550 and the trailing 0, 1. Only the third argument
                ' changes: -3 here and 17 next, a step of 20.
                items(42) = panel.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)

                items(43) = panel.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)

                items(303) = panel.BuildHeading(StringTable.Lookup(559110))

                ' Text for button 10: lookup 590107 is normalized, then appended to the prefix
                ' from lookup 590292 in the call below.
                T_Text = panel.NormalizeSelection(StringTable.Lookup(590107), "")

                items(10) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590271), StringTable.Lookup(590292) + T_Text, 216)

                ' Only combos 179 and 180 sit between this Deactivate and the next Activate. Every
                ' Deactivate in this method is followed by an Activate a few calls later, so
                ' moving a control across either call changes which side of the pair it lands on.
                panel.Deactivate()

                ' Combos 179 and 180 pass the same 50 and 20 and differ only in the middle value,
                ' 500 and 575, which are 75 apart.
                items(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590315), StringTable.Lookup(590338), 50, 500, 20)

                items(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590343), StringTable.Lookup(590366), 50, 575, 20)

                panel.Activate()

                ' Button 7 passes the same List_42 type and 216 as button 10.
                items(7) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590371), StringTable.Lookup(559214), 216)

                ' Combo 163 passes 120, the same value later passed by combos 225 and 235.
                items(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 120)

                items(38) = panel.BuildHeading(StringTable.Lookup(559349))

                items(292) = panel.BuildHeading(StringTable.Lookup(559360))

                ' Range boxes 9 and 8 pass 239 and 241 as their last argument. Case 410 passes
                ' 3715 and 3716 instead, which is the only change in this group.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(585577), 1286, 239)

                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 241)

                items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                ' Four parts joined by three separators (A S B S C S D). The result is appended
                ' without normalizing to prefix 559614 for list box 600.
                T_Part1 = StringTable.Lookup(590392)
                T_Part2 = StringTable.Lookup(590441)
                T_Part3 = StringTable.Lookup(590480)
                T_Part4 = StringTable.Lookup(590521)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3 + StringTable.Lookup(34324) + T_Part4

                items(600) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + T_Text, 325)

                ' Boxes 606, 617 and 597 share the NGroup type, label 2002 and 1794, and differ
                ' only in caption and last argument (3282, 1064, 3284). The Ratio_Alloc, N_GE3 and
                ' Percent boxes after them pass 1795 or 1877 with 3283, 3288 and 3289.
                items(606) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)

                items(617) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                items(597) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)

                items(598) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                items(629) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                items(630) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                ' The second list box of this group reuses prefix 559614 and 325, with a
                ' three-part caption A S B S C.
                T_Part1 = StringTable.Lookup(590560)
                T_Part2 = StringTable.Lookup(590579)
                T_Part3 = StringTable.Lookup(590588)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                items(601) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) + T_Text, 325)

                ' Boxes 622 and 628 repeat the caption, label and middle value of 598 and 630 but
                ' pass 3285 and 3287. Each pair is told apart only by that last argument and its
                ' items index.
                items(622) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)

                items(628) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)

                items(294) = panel.BuildHeading(StringTable.Lookup(559948))

                ' Tool button 168 passes 583 alone. The InputSpreadsheet buttons (534 here, then
                ' 535, 536 and 537 under later headings) all pass 0 and 2909 and differ only in
                ' their items index.
                items(168) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)

                items(534) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                ' Each of the four segments leaves out one part, and the segments are joined by
                ' separator S and closed with lookup 591044. With parts B, C, D, E the text reads
                ' CDE S BDE S BCE S BCD, then the closing text. T_Part1 is not read here, so its
                ' earlier value has no effect.
                T_Part2 = StringTable.Lookup(590620)
                T_Part3 = StringTable.Lookup(590709)
                T_Part4 = StringTable.Lookup(590810)
                T_Part5 = StringTable.Lookup(590921)
                T_Text = T_Part3 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part4 + StringTable.Lookup(591044)

                ' Sized list box 31 takes the text just built, with 0, 2374 and 611 before it and
                ' 160 after it.
                items(31) = panel.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2374, 611, T_Text, 160)

                ' BuildItemList is called with 10 here and with 20 for item 40 after the fourth
                ' input group.
                items(200) = panel.BuildItemList(10)

                ' Four groups follow. Each has a range input, a list button, a second range input,
                ' and a third input placed between Deactivate and Activate: 161, 2, 3, 4; then 211
                ' to 214; then 221 to 224; then 231 to 234. The last two groups end with a combo,
                ' 225 and 235, which passes 120.
                items(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591053), StringTable.Lookup(591080))

                items(2) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591149), StringTable.Lookup(591172))

                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591237), StringTable.Lookup(591264))

                panel.Deactivate()

                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591337), StringTable.Lookup(591366))

                panel.Activate()

                items(211) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591419), StringTable.Lookup(591446))

                items(212) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591517), StringTable.Lookup(591540))

                items(213) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591613), StringTable.Lookup(591636))

                panel.Deactivate()

                ' Unlike 211 and 213, which use Times, this third input uses HR like the first
                ' group.
                items(214) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591711), StringTable.Lookup(591740))

                panel.Activate()

                ' The third group switches to Prop01 inputs. Its third input, 224, goes back to HR
                ' and reuses item 4's label lookup 591366.
                items(221) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(591809), StringTable.Lookup(591836))

                items(222) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591907), StringTable.Lookup(591930))

                items(223) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592003), StringTable.Lookup(592030))

                panel.Deactivate()

                items(224) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(592105), StringTable.Lookup(591366))

                panel.Activate()

                items(225) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592134), StringTable.Lookup(592161), 120)

                items(231) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592224), StringTable.Lookup(592251))

                items(232) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(592316), StringTable.Lookup(592339))

                items(233) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592412), StringTable.Lookup(592439))

                panel.Deactivate()

                ' The fourth group's third input uses Ratio_GT0 instead of the Prop01 type of its
                ' neighbours.
                items(234) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(592508), StringTable.Lookup(592537))

                panel.Activate()

                items(235) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592596), StringTable.Lookup(592623), 120)

                items(40) = panel.BuildItemList(20)

                ' Label 533 closes the block. The next panel.Add starts the block under heading
                ' 306.
                items(533) = panel.AddLabel(StringTable.Lookup(592664))

                panel.Add(280, 260, True)

                items(306) = panel.BuildHeading(StringTable.Lookup(592834))

                items(535) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                ' All four AddRangeProp calls in this method (167, 162, and later 312 and 313) use
                ' type Prop_GE0_LT1.
                items(167) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592901), StringTable.Lookup(592924))

                items(162) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592953), StringTable.Lookup(592976))

                ' Button 528 passes 200 with no offsets, unlike the indented buttons in the next
                ' group.
                items(528) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593009), StringTable.Lookup(593032), 200)

                items(310) = panel.BuildHeading(StringTable.Lookup(593101))

                items(536) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(312) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(593164), StringTable.Lookup(593187))

                ' The inputs in this group pass panel.Indent + 10 and panel.Margin - 10. Their offsets
                ' are taken from the current Indent and Margin at the time of the call, so they
                ' follow any change to those values.
                items(323) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H2, StringTable.Lookup(593258), StringTable.Lookup(593285), panel.Indent + 10, panel.Margin - 10)

                ' Each AddMultiValue input is followed by its button with the same two offsets.
                ' The pairing runs H2, T2, S2, M2, then repeats for H1, T1, S1, M1 after 313.
                items(530) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593360), StringTable.Lookup(593383), 200, panel.Indent + 10, panel.Margin - 10)

                items(215) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T2, StringTable.Lookup(593464), StringTable.Lookup(593491), panel.Indent + 10, panel.Margin - 10)

                items(216) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593566), StringTable.Lookup(593589), 200, panel.Indent + 10, panel.Margin - 10)

                items(226) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S2, StringTable.Lookup(593670), StringTable.Lookup(593697), panel.Indent + 10, panel.Margin - 10)

                items(227) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593782), StringTable.Lookup(593805), 200, panel.Indent + 10, panel.Margin - 10)

                items(236) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M2, StringTable.Lookup(593886), StringTable.Lookup(593913), panel.Indent + 10, panel.Margin - 10)

                ' Button 237 goes through AddButton2 and has no 200 argument, unlike the other
                ' buttons of this group. It keeps the same two offsets.
                items(237) = panel.AddButton2(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593994), StringTable.Lookup(594017), panel.Indent + 10, panel.Margin - 10)

                ' Range prop 313 starts the second set of four input pairs. That set mirrors the
                ' one before it, with H1, T1, S1 and M1 in place of H2, T2, S2 and M2.
                items(313) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(594098), StringTable.Lookup(594121))

                items(324) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H1, StringTable.Lookup(594196), StringTable.Lookup(594223), panel.Indent + 10, panel.Margin - 10)

                items(531) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594302), StringTable.Lookup(594325), 200, panel.Indent + 10, panel.Margin - 10)

                items(217) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T1, StringTable.Lookup(594406), StringTable.Lookup(594433), panel.Indent + 10, panel.Margin - 10)

                items(218) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594512), StringTable.Lookup(594535), 200, panel.Indent + 10, panel.Margin - 10)

                items(228) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S1, StringTable.Lookup(594616), StringTable.Lookup(594643), panel.Indent + 10, panel.Margin - 10)

                items(229) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594720), StringTable.Lookup(594743), 200, panel.Indent + 10, panel.Margin - 10)

                items(238) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M1, StringTable.Lookup(594824), StringTable.Lookup(594851), panel.Indent + 10, panel.Margin - 10)

                items(239) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594936), StringTable.Lookup(594959), 200, panel.Indent + 10, panel.Margin - 10)

                ' Button 529 follows 239 with the same offsets and closes the indented group
                ' without a paired input.
                items(529) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(595040), StringTable.Lookup(595063), 200, panel.Indent + 10, panel.Margin - 10)

                items(305) = panel.BuildHeading(StringTable.Lookup(595138))

                items(537) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                ' Boxes 164 and 165 pass 339 with 2629 and 2631. Between them, sized list box 44
                ' passes 2153/2855 and combo 169 passes 2152/2857.
                items(164) = panel.AddRangeBox(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(595205), StringTable.Lookup(20279), 339, 2629)

                items(44) = panel.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595264), 0, 2153, 2855, StringTable.Lookup(595297), 260)

                items(169) = panel.AddVarSelCombo(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(595330), StringTable.Lookup(595383), 2152, 2857)

                items(165) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times_Total_Int, StringTable.Lookup(595390), StringTable.Lookup(9032), 339, 2631)

                ' This is the only panel.Add here with four arguments (235, 130, 0, True). The
                ' block it opens, up to the PopulateButtonLabels call, exists only in case 397.
                panel.Add(235, 130, 0, True)

                items(343) = panel.BuildHeading(StringTable.Lookup(561164))

                ' Text for button 326: lookup 561205 is normalized, then appended to prefix
                ' 561394.
                T_Text = panel.NormalizeSelection(StringTable.Lookup(561205), "")

                items(326) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561373), StringTable.Lookup(561394) + T_Text)

                ' Matched by the PopState after combo 340, so subheading 345 and controls 325 to
                ' 340 are added between the two.
                panel.PushState()

                items(345) = panel.BuildSubHeading(StringTable.Lookup(561473))

                ' Two parallel runs follow: combo 325, list 332, inactive combo 333; then combo
                ' 328, list 339, inactive combo 340. List 336, passing 150, sits between them.
                items(325) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561514), StringTable.Lookup(561533), 60)

                items(332) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561596), StringTable.Lookup(561617), 170)

                panel.Deactivate()

                ' Combos 333 and 340 both pass 75, 455, 25 and share label lookup 561745.
                items(333) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561724), StringTable.Lookup(561745), 75, 455, 25)

                panel.Activate()

                items(336) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561750), StringTable.Lookup(561771), 150)

                items(328) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(561852), StringTable.Lookup(561873), 60)

                items(339) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561940), StringTable.Lookup(561961), 170)

                panel.Deactivate()

                items(340) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(562066), StringTable.Lookup(561745), 75, 455, 25)

                panel.Activate()

                panel.PopState()

                items(346) = panel.BuildSubHeading(StringTable.Lookup(562087))

                ' This part is for the first analysis. The second, starting at heading 431, has
                ' the same caption and prefix but uses the secondary labels, index 432, and width 230
                ' instead of 240 for its check box. Both pass 60, 0, 115.
                items(349) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + panel.NormalizeSelection(ButtonLayout.BuildPrimaryLabel(), ""), 60, 0, 115)

                panel.Deactivate()

                T_Text = panel.NormalizeSelection(StringTable.Lookup(562182), "")

                ' Check box 330 is the only control in this part added while inactive. Its 1 and
                ' 256 match check box 433 of the second part.
                items(330) = panel.AddCheckBox(StringTable.Lookup(562362), 1, 256, T_Text, 240)

                panel.Activate()

                T_Text = panel.NormalizeSelection(StringTable.Lookup(562391), "")

                ' Button 331 passes 170, 0, 170, while its counterpart 435 in the second part
                ' passes no extra values.
                items(331) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562575), StringTable.Lookup(562596) + T_Text, 170, 0, 170)

                ' Receives items only after indices 326 to 331 of this section are
                ' assigned. Controls added to the section belong above this call.
                ButtonLabelTable.PopulateButtons(2, items, panel)

                panel.Add(140, 235)
                ' Lowers CurrentIndex by one after the Add above and before heading 431, so that
                ' heading and the controls after it start from the reduced value. For example, 5
                ' becomes 4.
                panel.CurrentIndex -= 1

                items(431) = panel.BuildHeading(StringTable.Lookup(561164))

                items(432) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(562128), StringTable.Lookup(562149) + panel.NormalizeSelection(ButtonLayout.BuildSecondaryLabel(), ""), 60, 0, 115)

                panel.Deactivate()

                ' The text for check box 433 comes from lookup 562651, where check box 330 used
                ' 562182.
                T_Text = panel.NormalizeSelection(StringTable.Lookup(562651), "")

                items(433) = panel.AddCheckBox(StringTable.Lookup(562362), 1, 256, T_Text, 230)

                panel.Activate()

                T_Text = panel.NormalizeSelection(StringTable.Lookup(562831), "")

                ' Button 435 takes normalized lookup 562831 appended to prefix 563024.
                items(435) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563003), StringTable.Lookup(563024) + T_Text)

                ' Runs after 432, 433 and 435 are set, so they are already in items when it is
                ' called. It passes the same 2 as PopulateButtons.
                ButtonLabelTable.PopulateButtonLabels(2, items, panel)

                ' This block and the ones after it are shared with case 410, which opens it with
                ' the same panel.Add(250, 100).
                panel.Add(250, 100)

                items(295) = panel.BuildHeading(StringTable.Lookup(563067))

                items(45) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))

                items(304) = panel.BuildHeading(StringTable.Lookup(563228))

                items(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))

                ' Heading 521 and combo 335 exist only in case 397.
                items(521) = panel.BuildHeading(StringTable.Lookup(563343))

                items(335) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563410), StringTable.Lookup(563439))

                panel.Add(115, 60)

                items(296) = panel.BuildHeading(StringTable.Lookup(563484))

                ' Sub-options 181, 47, 538 and 524 pass panel.Indent + 20, so they sit relative to
                ' the current indent under check box 11.
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(595445))

                items(181) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(538) = panel.AddCheckBox(StringTable.Lookup(595478), 1, 1032, panel.Indent + 20)

                items(524) = panel.AddCheckBox(StringTable.Lookup(595515), 1, 1032, panel.Indent + 20)

                ' Check box 112 passes no indent offset, unlike the sub-options before it.
                items(112) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483)

                ' Check box 307 passes a fourth text argument, as 11 does, and 178 below is
                ' indented under it with panel.Indent + 20. Case 410 has neither 307 nor 178.
                items(307) = panel.AddCheckBox(StringTable.Lookup(563759), 1, 1450, StringTable.Lookup(563794))

                items(178) = panel.AddCheckBox(StringTable.Lookup(563805), 1, 1032, panel.Indent + 20)

                ' AddDefaultCheckBox takes no arguments. Item 90 is the last control before
                ' heading 300.
                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                ' List buttons 20 and 22 each pass a caption and a list text. The list text of 20,
                ' lookup 595603, is reused by button 21 further down.
                items(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))

                items(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(595653))

                ' Buttons 523, 525, 526 and 527 share caption lookup 563944 and differ only in
                ' their second lookup.
                items(523) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595666))

                items(525) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595685))

                items(526) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595698))

                items(527) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595727))

                items(301) = panel.BuildHeading(StringTable.Lookup(564143))

                ' Text box 13 passes 510, 0, 80, the same values in both cases.
                items(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Five slots get fixed values before the row is built; case 410 sets the same
                ' values on T_Ids2. AddStandardRow also gets items, and because an array is a
                ' reference type, any element it assigns is visible in the caller's items.
                T_Ids1.Slot50 = 56
                T_Ids1.Slot51 = 57
                T_Ids1.Slot53 = 65
                T_Ids1.Slot54 = 66
                T_Ids1.Slot55 = 67
                LabelLayout.AddStandardRow(2378, T_Ids1, items, panel, 200)

                ' Opens the block with heading 298 and two label, button and check-box groups.
                ' Only case 397 has this block.
                panel.Add(170, 150)

                items(298) = panel.BuildHeading(StringTable.Lookup(564198))

                items(522) = panel.AddCheckBox(StringTable.Lookup(564227), 1, 1033)

                T_Top_out1 = 250

                ' Matched by the PopState after check box 51, so label 49, button 50 and check box
                ' 51 are added between the two.
                panel.PushState()

                ' The first group uses literal values: 58 for label 49 and 166 for check box 51,
                ' while button 50 takes no value.
                items(49) = panel.AddLabelTitle(StringTable.Lookup(564266), 58)

                items(50) = panel.GsScatterPlotButton()

                panel.Deactivate()

                items(51) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)

                panel.Activate()

                panel.PopState()

                ' The second group derives its values from T_Top_out1: 250 + 20 = 270 for label
                ' 53, 250 + 22 = 272 for button 54 and 250 + 129 = 379 for check box 55. Changing
                ' this one value moves all three together.
                T_Top_out1 = 250

                items(53) = panel.AddLabelTitle(StringTable.Lookup(564295), T_Top_out1 + 20)

                items(54) = panel.GsScatterPlotButton(T_Top_out1 + 22)

                panel.Deactivate()

                ' Check boxes 51 and 55 share caption 321303 and pass 0 and 1045. Both are added
                ' while the panel is deactivated.
                items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, T_Top_out1 + 129)

                panel.Activate()

                ' The SetBounds below repeats the 115 and 60 given to this Add. The next SetBounds
                ' changes the second value to 140 after PushState.
                panel.Add(115, 60)

                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(115, 60)

                items(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))

                panel.PushState()

                panel.SetBounds(115, 140)

                ' Combos 150, 156, 154, 157, 158 and 159 are added active. Three runs follow, each
                ' an active combo and then inactive ones: 159 then 259, 269, 279; 160 then 260,
                ' 270, 280; 285 then 286. In the first two runs the inactive indices are the
                ' active one plus 100, 110 and 120.
                items(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595779), StringTable.Lookup(564702))
                items(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(255454))

                items(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))

                items(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                items(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(595829))

                items(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595850), StringTable.Lookup(595875))

                panel.Deactivate()

                items(259) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595882), StringTable.Lookup(595907))

                items(269) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595914), StringTable.Lookup(595939))

                items(279) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595946), StringTable.Lookup(595971))

                panel.Activate()

                items(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595978), StringTable.Lookup(596003))

                panel.Deactivate()

                items(260) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596010), StringTable.Lookup(596035))

                items(270) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596042), StringTable.Lookup(596067))

                items(280) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596074), StringTable.Lookup(596099))

                panel.Activate()

                items(285) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596106), StringTable.Lookup(596131))

                panel.Deactivate()

                items(286) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596138), StringTable.Lookup(596163))

                panel.Activate()

            ' Reduced screen. It leaves out the 343 to 435 block, heading 521 with combo 335,
            ' check boxes 307 and 178, and the 298 block with items 49 to 55.
            Case 410
                title = StringTable.Lookup(596170)
                lastIndex = 650

                ' Indices that only case 397 fills remain Nothing after this ReDim, so after a 410
                ' build items holds Nothing at those positions.
                ReDim items(lastIndex)

                panel.Add(244, 270, True)

                ' Only two parts are joined here (A S B); case 397 adds a third part.
                T_Part1 = StringTable.Lookup(589780)
                T_Part2 = StringTable.Lookup(589903)

                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2

                T_Text = panel.NormalizeSelection(T_Text, "")

                ' Row 1 passes 1160 and 120, where case 397 passes 1149 and 260.
                items(1) = panel.BuildRow(1, 1160, T_Text, 120)

                items(42) = panel.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)

                items(43) = panel.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)

                items(303) = panel.BuildHeading(StringTable.Lookup(559110))

                T_Text = panel.NormalizeSelection(StringTable.Lookup(590107), "")

                items(10) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590271), StringTable.Lookup(590292) + T_Text, 216)

                panel.Deactivate()

                items(179) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590315), StringTable.Lookup(590338), 50, 500, 20)

                items(180) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(590343), StringTable.Lookup(590366), 50, 575, 20)

                panel.Activate()

                items(7) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(590371), StringTable.Lookup(559214), 216)

                items(163) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(559299), StringTable.Lookup(559324), 120)

                items(38) = panel.BuildHeading(StringTable.Lookup(559349))

                items(292) = panel.BuildHeading(StringTable.Lookup(559360))

                ' 3715 and 3716 replace the 239 and 241 that case 397 passes to boxes 9 and 8.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(585577), 1286, 3715)

                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 908, 3716)

                items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                T_Part1 = StringTable.Lookup(590392)
                T_Part2 = StringTable.Lookup(590441)
                T_Part3 = StringTable.Lookup(590480)
                T_Part4 = StringTable.Lookup(590521)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3 + StringTable.Lookup(34324) + T_Part4

                items(600) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + T_Text, 325)

                items(606) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)

                items(617) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)

                items(597) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)

                items(598) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                items(629) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)

                items(630) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                T_Part1 = StringTable.Lookup(590560)
                T_Part2 = StringTable.Lookup(590579)
                T_Part3 = StringTable.Lookup(590588)
                T_Text = T_Part1 + StringTable.Lookup(34324) + T_Part2 + StringTable.Lookup(34324) + T_Part3

                items(601) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) + T_Text, 325)

                items(622) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)

                items(628) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)

                items(294) = panel.BuildHeading(StringTable.Lookup(559948))

                items(168) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)

                items(534) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                T_Part2 = StringTable.Lookup(590620)
                T_Part3 = StringTable.Lookup(590709)
                T_Part4 = StringTable.Lookup(590810)
                T_Part5 = StringTable.Lookup(590921)
                ' Same four-segment text as in case 397, built from the same lookups.
                T_Text = T_Part3 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part4 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part5 + StringTable.Lookup(34324) + T_Part2 + T_Part3 + T_Part4 + StringTable.Lookup(591044)

                items(31) = panel.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2374, 611, T_Text, 160)

                items(200) = panel.BuildItemList(10)

                items(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591053), StringTable.Lookup(591080))

                items(2) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591149), StringTable.Lookup(591172))

                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591237), StringTable.Lookup(591264))

                panel.Deactivate()

                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591337), StringTable.Lookup(591366))

                panel.Activate()

                items(211) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591419), StringTable.Lookup(591446))

                items(212) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591517), StringTable.Lookup(591540))

                items(213) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times, StringTable.Lookup(591613), StringTable.Lookup(591636))

                panel.Deactivate()

                items(214) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(591711), StringTable.Lookup(591740))

                panel.Activate()

                items(221) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(591809), StringTable.Lookup(591836))

                items(222) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(591907), StringTable.Lookup(591930))

                items(223) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592003), StringTable.Lookup(592030))

                panel.Deactivate()

                items(224) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(592105), StringTable.Lookup(591366))

                panel.Activate()

                items(225) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592134), StringTable.Lookup(592161), 120)

                items(231) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592224), StringTable.Lookup(592251))

                items(232) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(592316), StringTable.Lookup(592339))

                items(233) = panel.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(592412), StringTable.Lookup(592439))

                panel.Deactivate()

                items(234) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(592508), StringTable.Lookup(592537))

                panel.Activate()

                items(235) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(592596), StringTable.Lookup(592623), 120)

                items(40) = panel.BuildItemList(20)

                items(533) = panel.AddLabel(StringTable.Lookup(592664))

                panel.Add(280, 260, True)

                items(306) = panel.BuildHeading(StringTable.Lookup(592834))

                items(535) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(167) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592901), StringTable.Lookup(592924))

                items(162) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(592953), StringTable.Lookup(592976))

                items(528) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593009), StringTable.Lookup(593032), 200)

                items(310) = panel.BuildHeading(StringTable.Lookup(593101))

                items(536) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(312) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(593164), StringTable.Lookup(593187))

                items(323) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H2, StringTable.Lookup(593258), StringTable.Lookup(593285), panel.Indent + 10, panel.Margin - 10)

                items(530) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593360), StringTable.Lookup(593383), 200, panel.Indent + 10, panel.Margin - 10)

                items(215) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T2, StringTable.Lookup(593464), StringTable.Lookup(593491), panel.Indent + 10, panel.Margin - 10)

                items(216) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593566), StringTable.Lookup(593589), 200, panel.Indent + 10, panel.Margin - 10)

                items(226) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S2, StringTable.Lookup(593670), StringTable.Lookup(593697), panel.Indent + 10, panel.Margin - 10)

                items(227) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593782), StringTable.Lookup(593805), 200, panel.Indent + 10, panel.Margin - 10)

                items(236) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M2, StringTable.Lookup(593886), StringTable.Lookup(593913), panel.Indent + 10, panel.Margin - 10)

                items(237) = panel.AddButton2(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(593994), StringTable.Lookup(594017), panel.Indent + 10, panel.Margin - 10)

                items(313) = panel.AddRangeProp(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(594098), StringTable.Lookup(594121))

                items(324) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_H1, StringTable.Lookup(594196), StringTable.Lookup(594223), panel.Indent + 10, panel.Margin - 10)

                items(531) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594302), StringTable.Lookup(594325), 200, panel.Indent + 10, panel.Margin - 10)

                items(217) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_T1, StringTable.Lookup(594406), StringTable.Lookup(594433), panel.Indent + 10, panel.Margin - 10)

                items(218) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594512), StringTable.Lookup(594535), 200, panel.Indent + 10, panel.Margin - 10)

                items(228) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_S1, StringTable.Lookup(594616), StringTable.Lookup(594643), panel.Indent + 10, panel.Margin - 10)

                items(229) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594720), StringTable.Lookup(594743), 200, panel.Indent + 10, panel.Margin - 10)

                items(238) = panel.AddMultiValue(PASS_15.Enums._RangeType.NCHaz_M1, StringTable.Lookup(594824), StringTable.Lookup(594851), panel.Indent + 10, panel.Margin - 10)

                items(239) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(594936), StringTable.Lookup(594959), 200, panel.Indent + 10, panel.Margin - 10)

                items(529) = panel.AddButton(PASS_15.Enums._ButtonType.List_42, StringTable.Lookup(595040), StringTable.Lookup(595063), 200, panel.Indent + 10, panel.Margin - 10)

                items(305) = panel.BuildHeading(StringTable.Lookup(595138))

                items(537) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(164) = panel.AddRangeBox(PASS_15.Enums._RangeType.GE0_Accrual, StringTable.Lookup(595205), StringTable.Lookup(20279), 339, 2629)

                items(44) = panel.AddSizedButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595264), 0, 2153, 2855, StringTable.Lookup(595297), 260)

                items(169) = panel.AddVarSelCombo(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(595330), StringTable.Lookup(595383), 2152, 2857)

                items(165) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times_Total_Int, StringTable.Lookup(595390), StringTable.Lookup(9032), 339, 2631)

                ' Goes straight from box 165 to the block under heading 295. The 343 to 435 block
                ' of case 397 and its two ButtonLabelTable calls are not part of this case.
                panel.Add(250, 100)

                items(295) = panel.BuildHeading(StringTable.Lookup(563067))

                items(45) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563124), StringTable.Lookup(563153))

                items(304) = panel.BuildHeading(StringTable.Lookup(563228))

                items(153) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(563257), StringTable.Lookup(563294))

                ' Heading 521 and combo 335 are absent here, so this panel.Add follows combo 153
                ' directly.
                panel.Add(115, 60)

                items(296) = panel.BuildHeading(StringTable.Lookup(563484))

                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(595445))

                items(181) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(538) = panel.AddCheckBox(StringTable.Lookup(595478), 1, 1032, panel.Indent + 20)

                items(524) = panel.AddCheckBox(StringTable.Lookup(595515), 1, 1032, panel.Indent + 20)

                items(112) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483)

                ' Check boxes 307 and 178 of case 397 are absent, so 90 follows 112 directly.
                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                items(20) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))

                items(22) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(595653))

                items(523) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595666))

                items(525) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595685))

                items(526) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595698))

                items(527) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(595727))

                items(301) = panel.BuildHeading(StringTable.Lookup(564143))

                items(13) = panel.AddButton(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Same slot values and row arguments as T_Ids1 in case 397.
                T_Ids2.Slot50 = 56
                T_Ids2.Slot51 = 57
                T_Ids2.Slot53 = 65
                T_Ids2.Slot54 = 66
                T_Ids2.Slot55 = 67
                LabelLayout.AddStandardRow(2378, T_Ids2, items, panel, 200)

                ' Case 397 puts the 298 block with items 49 to 55 before this Add. Here the Add
                ' follows the standard row directly.
                panel.Add(115, 60)

                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(115, 60)

                items(21) = panel.AddButton(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))

                ' From here to the end the calls match case 397 control for control, including the
                ' active and inactive combo runs.
                panel.PushState()

                panel.SetBounds(115, 140)

                items(150) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595779), StringTable.Lookup(564702))
                items(156) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(255454))

                items(154) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))

                items(157) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))

                items(158) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(595829))

                items(159) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595850), StringTable.Lookup(595875))

                panel.Deactivate()

                items(259) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595882), StringTable.Lookup(595907))

                items(269) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595914), StringTable.Lookup(595939))

                items(279) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595946), StringTable.Lookup(595971))

                panel.Activate()

                items(160) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(595978), StringTable.Lookup(596003))

                panel.Deactivate()

                items(260) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596010), StringTable.Lookup(596035))

                items(270) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596042), StringTable.Lookup(596067))

                items(280) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596074), StringTable.Lookup(596099))

                panel.Activate()

                items(285) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596106), StringTable.Lookup(596131))

                panel.Deactivate()

                items(286) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(596138), StringTable.Lookup(596163))

                panel.Activate()
        End Select

    End Sub

End Module
