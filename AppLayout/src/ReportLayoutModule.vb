''' <summary>
''' Builds the entry rows for one of two program screens, picked by a numeric id, and hands back a
''' program name, an item-table size and the table itself through ByRef parameters. The single
''' routine switches on the id, resizes the caller's items array, then calls PanelState methods in a
''' fixed sequence and stores each string result at a chosen index. The panel object carries state
''' from call to call, so the source order of the Add, SetBounds, SetRange, PushState/PopState and
''' Deactivate/Activate calls can change what later calls return. Ids other than 292 and 293 match
''' no case, leaving every argument as the caller passed it.
''' </summary>
Module ReportLayoutModule

    ''' <summary>
    ''' Every output travels back through ByRef: programName, itemCount and the newly allocated
    ''' items array. panel is also ByRef, so if PanelState is a structure, the changes made by its
    ''' method calls still reach the caller. panel must already be usable, because both cases call
    ''' its methods at once. Slots a case never assigns, index 0 included, stay Nothing, so callers
    ''' get a sparse table rather than a dense list.
    ''' </summary>
    Public Sub FillLayoutItems(ByRef moduleId As Integer, ByRef programName As String, ByRef itemCount As Integer, _
                     ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' Only case 293 reads this variable; there it holds several lookup strings joined by a
        ' separator before being passed on to BuildRow or AddOption.
        Dim labelText As String

        ' There is no Case Else, so for an unknown id the outputs are not cleared and the panel
        ' receives no calls.
        Select Case (moduleId)

            Case 292

                programName = ResourceStrings.Lookup(608139)         'Program name (Displayed at top left of program window)
                ' This is an upper bound, not a count: the highest slot this case writes is
                ' items(302), one below it.
                itemCount = 303
                ' ReDim without Preserve throws away whatever the caller's array held; ReDim
                ' items(303) yields 304 slots, indices 0 through 303.
                ReDim items(itemCount)

                'Instantiate the Variable Dictionary.  Resets the array each time the program is run
                panel.Add(292, 270, True)

                ' The label text goes through NormalizeSelection before BuildRow sees it; this
                ' case passes a trailing 150 that case 293 leaves off.
                items(1) = panel.BuildRow(2, 1253, panel.NormalizeSelection(ResourceStrings.Lookup(645698), ""), 150)
                ' The index only decides where a result is stored. The panel sees the calls in
                ' source order, so moving a line changes the call sequence even if its index stays
                ' the same.
                items(177) = panel.AddLabel(ResourceStrings.Lookup(229646))

                'Timepoint / Response Parameters
                items(5) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(645737), ResourceStrings.Lookup(559172), 100)
                items(7) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(645760), ResourceStrings.Lookup(596462), 100)
                items(38) = panel.AddLabel(ResourceStrings.Lookup(559349))

                items(173) = panel.AddLabel(ResourceStrings.Lookup(559360))
                ' The range type, both lookups and the numbers 1286 and 2905 are the same as for
                ' items(9) in case 293, so both screens build this row with identical arguments.
                items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(645783), ResourceStrings.Lookup(585577), 1286, 2905)
                items(179) = panel.AddOption(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(645824), ResourceStrings.Lookup(645847), 240)
                items(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha_LTE1, ResourceStrings.Lookup(645924), ResourceStrings.Lookup(559426), 311, 2654)
                items(174) = panel.AddLabel(ResourceStrings.Lookup(315051))
                items(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(645961), ResourceStrings.Lookup(646004), 1256, 2651)
                items(175) = panel.AddLabel(ResourceStrings.Lookup(559948))
                ' The same call is stored at items(123) in case 293. Slot numbers are chosen per
                ' case and do not mark the same row across screens; items(112), for example, is a
                ' ComboBox2 option here but an SD_S1 range input in case 293.
                items(162) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(646029), ResourceStrings.Lookup(20279), 1255, 2659)
                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(646104), ResourceStrings.Lookup(20279), 1257, 2660)
                items(165) = panel.AddLabel(ResourceStrings.Lookup(646201))
                items(166) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646232), ResourceStrings.Lookup(646263), 150)
                items(167) = panel.AddRangeInput(PASS_15.Enums._RangeType.Int_1to100, ResourceStrings.Lookup(646296), ResourceStrings.Lookup(1997), 1259, 2658)
                ' This two-argument Add sits between the range inputs and the next label group;
                ' unlike the calls at the top of each case, it passes no third True.
                panel.Add(165, 150)
                items(291) = panel.AddLabel(ResourceStrings.Lookup(646375))
                items(181) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646414), ResourceStrings.Lookup(646459))

                panel.Add(125, 60)
                items(296) = panel.AddLabel(ResourceStrings.Lookup(563484))

                '<DESIGN>
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(632596))
                ' panel.Indent is read when the call runs, so the offset of 20 is relative to
                ' whatever Indent the earlier calls left on the panel.
                items(163) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(182) = panel.AddCheckBox(ResourceStrings.Lookup(646504), 0, 1032)
                items(302) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                ' Deactivate and Activate wrap exactly one AddOption, whose second text is empty
                ' and which passes 0 and 205. Any call added between the pair would also run while
                ' the panel is deactivated.
                panel.Deactivate()
                items(112) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' Arrays are reference types, so LoadEntryValues works on the same array this
                ' routine returns. Slots assigned above already hold their strings; those assigned
                ' below are still Nothing at this point. This case passes Footer, and case 293
                ' passes Header.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.AddLabel(ResourceStrings.Lookup(563854))

                items(20) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                items(22) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(646569))
                items(46) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(646604))
                items(170) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(646629))
                items(169) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646654), ResourceStrings.Lookup(646675))
                items(301) = panel.AddLabel(ResourceStrings.Lookup(564143))

                ' The empty position between 510 and 80 leaves that optional parameter at its
                ' declared default.
                items(13) = panel.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, , 80)

                ' AddStandardRow is handed the items array itself, so any slots it sets land in
                ' the same table. Case 293 calls AddRowWithOptions here instead.
                LabelLayout.AddStandardRow(1264, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.AddLabel(ResourceStrings.Lookup(564322))

                ' This SetBounds call is not wrapped in a PushState/PopState pair, so it is made
                ' outside any bracket and before the bracketed block below.
                panel.SetBounds(90, 60)

                items(21) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                items(19) = panel.AddLabel(ResourceStrings.Lookup(564588))

                ' Each PushState in this routine is matched by a PopState later in the same case,
                ' and the pairs are never nested; here the pair encloses SetBounds(145, 140) and
                ' four ComboBox2 options.
                panel.PushState()
                panel.SetBounds(145, 140)
                items(150) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646712), ResourceStrings.Lookup(564702))
                items(156) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646745), ResourceStrings.Lookup(645961))
                items(154) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646768), ResourceStrings.Lookup(646795))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646804), ResourceStrings.Lookup(646833))
                panel.PopState()

                ' SetRange is called outside any bracket, so it comes after the PopState and ahead
                ' of the last four options in this case.
                panel.SetRange(345, 130, 140)

                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646844), ResourceStrings.Lookup(630843))
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646867), ResourceStrings.Lookup(255415))
                items(183) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646890), ResourceStrings.Lookup(605377))

            Case 293

                programName = ResourceStrings.Lookup(608139)         'Program name (Displayed at top left of program window)
                ' 342 equals the highest index this case writes, items(342), so ReDim gives 343
                ' slots with the last one used. Lowering the bound below 342 would throw
                ' IndexOutOfRangeException at that assignment.
                itemCount = 342
                ReDim items(itemCount)

                'Instantiate the Variable Dictionary.  Resets the array each time the program is run
                panel.Add(255, 270, True)
                ' The three parts are joined with the separator from Lookup(34324) to form the
                ' BuildRow label, instead of the single lookup used in case 292.
                Dim part1 As String = ResourceStrings.Lookup(646913)
                Dim part2 As String = ResourceStrings.Lookup(646930)
                Dim part3 As String = ResourceStrings.Lookup(646949)
                ' part4 and part5 are declared without values and are each assigned before any
                ' line reads them.
                Dim part4, part5 As String
                ' With three parts the result is part1, separator, part2, separator, part3: two
                ' separators in all.
                labelText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3
                items(1) = panel.BuildRow(2, 1270, panel.NormalizeSelection(labelText, ""))
                items(165) = panel.AddLabel(ResourceStrings.Lookup(229646))

                'Timepoint / Response Parameters
                items(5) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646966), ResourceStrings.Lookup(559172), 100)
                items(10) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646989), ResourceStrings.Lookup(647010), 150)
                items(7) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(647061), ResourceStrings.Lookup(596462), 100)
                items(38) = panel.AddLabel(ResourceStrings.Lookup(559349))
                items(163) = panel.AddLabel(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(645783), ResourceStrings.Lookup(585577), 1286, 2905)
                items(171) = panel.AddOption(PASS_15.Enums._ButtonType.List_42, ResourceStrings.Lookup(647084), ResourceStrings.Lookup(647107), 240)
                items(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha_LTE1, ResourceStrings.Lookup(645924), ResourceStrings.Lookup(559426), 311, 2654)
                items(164) = panel.AddLabel(ResourceStrings.Lookup(315051))

                part1 = ResourceStrings.Lookup(630386)
                part2 = ResourceStrings.Lookup(644130)
                part3 = ResourceStrings.Lookup(644165)
                part4 = ResourceStrings.Lookup(644202)
                ' Four parts give three separators. The joined string is then placed after
                ' Lookup(559614) in the second text of the next option.
                labelText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4
                items(313) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & labelText, 325)
                ' This group of range inputs follows the selector option above it. items(317) and
                ' items(320) get exactly the same arguments (647184, 2002, 1794, 1064), as do
                ' items(117) and items(321). The Ratio_Alloc pair differs only in the last number,
                ' 3283 versus 3285, and the Percent pair only in 3289 versus 3287.
                items(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(647184), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(647247), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                part1 = ResourceStrings.Lookup(630554)
                part2 = ResourceStrings.Lookup(630593)
                part3 = ResourceStrings.Lookup(630622)
                part4 = ResourceStrings.Lookup(630651)
                part5 = ResourceStrings.Lookup(630680)
                ' Five parts give four separators, and the result again follows Lookup(559614) in
                ' the option that comes next.
                labelText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
                items(323) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & labelText, 325)
                ' This group repeats the row types of the group above without an N_GE3 row, and it
                ' follows the second selector option.
                items(320) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(647184), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(647247), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                items(166) = panel.AddLabel(ResourceStrings.Lookup(559948))
                items(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(646029), ResourceStrings.Lookup(20279), 1255, 2665)
                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(647310), ResourceStrings.Lookup(20279), 1257, 2666)
                ' This SD_S1 range input appears only in this case; case 292 has no matching row.
                items(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.SD_S1, ResourceStrings.Lookup(647375), ResourceStrings.Lookup(323875), 1272, 1063)
                items(168) = panel.AddLabel(ResourceStrings.Lookup(646201))
                items(172) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646232), ResourceStrings.Lookup(646263), 150)
                items(173) = panel.AddRangeInput(PASS_15.Enums._RangeType.Int_1to100, ResourceStrings.Lookup(646296), ResourceStrings.Lookup(1997), 1259, 2658)
                panel.Add(165, 150)
                items(291) = panel.AddLabel(ResourceStrings.Lookup(646375))
                items(175) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646414), ResourceStrings.Lookup(646459))

                ' The arguments here are 135 and 60, where case 292 uses 125 and 60 at the same
                ' point in the sequence.
                panel.Add(135, 60)
                items(296) = panel.AddLabel(ResourceStrings.Lookup(563484))

                '<DESIGN>
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(611309))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))

                panel.Deactivate()
                items(144) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' This is the same call as in case 292 but with Header in place of Footer, and it
                ' again sees only the slots assigned above it.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)
                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.AddLabel(ResourceStrings.Lookup(563854))

                items(20) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(559391))
                ' items(308) and items(309) share the title lookup 563923 but differ in their
                ' second text.
                items(308) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(647453))
                items(22) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(647496))
                items(309) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(565701))
                items(179) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(646629))
                items(178) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646654), ResourceStrings.Lookup(646675))
                items(145) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                items(331) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                items(342) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                items(301) = panel.AddLabel(ResourceStrings.Lookup(564143))

                items(13) = panel.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, , 80)

                ' Compared with AddStandardRow in case 292, this takes an extra LabelStyle.Setup
                ' argument, and the Add that follows passes True where case 292 does not.
                LabelLayout.AddRowWithOptions(1271, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 150, True)
                items(18) = panel.AddLabel(ResourceStrings.Lookup(564322))

                panel.SetBounds(90, 60)

                ' This case has three separate PushState/PopState pairs, one after another; none
                ' is nested inside another.
                panel.PushState()
                panel.SetBounds(60, 60)
                items(21) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                items(310) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                panel.PopState()

                panel.PushState()
                panel.SetRange(200, 40, 60)
                items(311) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(632109))
                items(312) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(565701))
                panel.PopState()

                ' This SetRange is made outside any bracket, before the last two ListBox options
                ' and the label that follows them.
                panel.SetRange(355, 117, 60)
                items(339) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                items(340) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))
                items(19) = panel.AddLabel(ResourceStrings.Lookup(564588))

                panel.PushState()
                ' Six ComboBox2 options are built between this SetBounds and the matching
                ' PopState.
                panel.SetBounds(100, 140)
                items(336) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                panel.PopState()

                ' This is the last layout call in the case; the six options after it close the
                ' case. Their slots 152, 153 and 154 carry different lookups from the same slots
                ' in case 292.
                panel.SetRange(325, 80, 140)

                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646768), ResourceStrings.Lookup(646795))
                items(160) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646804), ResourceStrings.Lookup(646833))
                items(180) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646890), ResourceStrings.Lookup(605377))
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(646844), ResourceStrings.Lookup(647517))
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(647540), ResourceStrings.Lookup(647565))
                ' After this assignment control leaves the Select Case. The outputs are complete,
                ' apart from any slots the LabelLayout helpers set above.
                items(154) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(647576), ResourceStrings.Lookup(647601))
        End Select

    End Sub

End Module
