' Fills in the contents of one settings page chosen by an integer id. FillPage writes the page
' title, the item count and a newly sized string array back to the caller through ByRef
' parameters. Each recognised id drives the same panel through a fixed sequence of layout calls,
' and between them come builders whose returned strings are stored at fixed slots of items. The
' slot number decides only where a result lands in the array, while the call order decides what
' panel state each builder meets, so both orders matter. Ids other than the four handled leave
' every argument as the caller passed it.
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore
''' <summary>
''' Holds no fields of its own, so everything FillPage produces goes out through its arguments and
''' through calls on panel.
''' </summary>
Module PageDefinitions

    ''' <summary>
    ''' Every parameter is ByRef. pageTitle, itemCount and items are assigned here and the new
    ''' values reach the caller, and a replaced panel (or, if PanelState is a structure, its
    ''' changes) also flows back. pageId is only read. With no Case Else, an unmatched id assigns
    ''' nothing at all.
    ''' </summary>
    Public Sub FillPage(ByRef pageId As Integer, ByRef pageTitle As String, ByRef itemCount As Integer, ByRef items As String(), ByRef panel As LabelLayout.PanelState)

        ' Each branch repeats the whole sequence on its own, with no shared helper, so a change
        ' meant for all four pages must be made in every branch.
        Select Case pageId

            ' This is the shortest branch of the four, and the other branches add to it. Here
            ' items(2) and items(307) use the GT0 range type, and the range type is the main thing
            ' the branches vary, along with the numbers given to BuildRow and AddStandardRow.
            Case 327 'Oxygraphy-RLr-single-substrate
                ' All four branches look up the same title resource, so the pages differ only in
                ' their items.
                pageTitle = ResourceStrings.Lookup(596287)
                itemCount = 309
                ' ReDim items(309) gives indices 0 through 309, which is 310 slots. Without
                ' Preserve it throws away whatever array the caller passed in. The highest slot
                ' written is 307, so a new slot above 309 would throw IndexOutOfRangeException.
                ' Slots that neither this branch nor AddStandardRow writes stay Nothing, for
                ' example items(8).
                ReDim items(itemCount)


                ' Opens the first block. Only this first Add in each branch passes True; the later
                ' Add(185, 60) and Add(170, 160) calls leave it out.
                panel.Add(185, 270, True)

                ' NormalizeSelection runs first, on the looked-up string with 0, and BuildRow
                ' receives its result. The second argument, 2106 here, is the value that changes
                ' per branch: 2116, 2118 and 2148 in the others.
                items(1) = panel.BuildRow(2, 2106, panel.NormalizeSelection(ResourceStrings.Lookup(750378), 0), 250)
                ' items(304) is filled before items(3), so the array index does not follow the
                ' call order. When inserting a control, place the call by position in the sequence
                ' and pick any free slot.
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(306) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 2948, ResourceStrings.Lookup(725682), 140)
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2899)
                items(295) = panel.BuildHeading(ResourceStrings.Lookup(750437))
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(750456))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(750517), ResourceStrings.Lookup(750560), 2119, 2889)
                items(4) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(750591), ResourceStrings.Lookup(1987), 2107, 2893, 120)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' Both range boxes in this group use GT0 here. The matching lines elsewhere use
                ' Times, Corr_GT0_LT1 or HR with different trailing numbers, so compare the
                ' branches before copying one.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.GT0, ResourceStrings.Lookup(730956), ResourceStrings.Lookup(37068), 1562, 2892)
                items(307) = panel.AddRangeBox(PASS_15.Enums._RangeType.GT0, ResourceStrings.Lookup(750626), ResourceStrings.Lookup(559426), 1562, 2891)
                items(305) = panel.BuildHeading(ResourceStrings.Lookup(750677))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(750746), ResourceStrings.Lookup(325673), 518, 2890)

                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' The fourth argument is a string for items(11) and items(28) but an integer for
                ' items(162) and items(47), so the argument type picks a different AddCheckBox
                ' overload.
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                ' panel.Indent is read at call time and 20 is added to it. If Indent were 40, this
                ' call would receive 60, so anything that changes Indent earlier shifts both
                ' indented boxes.
                items(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))


                ' In every branch, Deactivate and Activate surround exactly one builder,
                ' items(112). Anything added between them is built under the same condition.
                panel.Deactivate()


                ' This is the longest AddSelector form used here, with a third resource string and
                ' two zeros before the final 205. It is identical in all four branches.
                items(112) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564049), ResourceStrings.Lookup(20279), 371, 1121, ResourceStrings.Lookup(17373), 0, 0, 205)

                panel.Activate()

                ' Takes no arguments, so its result can depend only on panel's current state, and
                ' that state is set by the calls before it.
                items(90) = panel.AddDefaultCheckBox()


                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))


                ' Applied before each group of option lists. The same call is repeated before the
                ' second group because the Add and BuildHeading calls in between come first.
                panel.SetBounds(145, 60)


                ' The third argument is 3 for the lists in this group and 2 for the matching lists
                ' after the second Add. The branches that follow vary it further.
                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 3, 234, 1040)
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 3, 234, 1040)
                items(26) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(650951), 3, 234, 1040)


                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))


                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), 0, 1034, 510, 0, 80)


                ' Shared on LabelLayout, and it receives both items and panel. It can therefore
                ' write array slots and act on panel between the surrounding calls. The first
                ' argument is branch-specific (2109 here, then 2117, 2094 and 2150), while 160 is
                ' the same in all four.
                LabelLayout.AddStandardRow(2109, items, panel, 160)


                panel.Add(170, 160)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))


                panel.SetBounds(145, 60)


                ' items(21) passes 1041 while its neighbours pass 1040, and this is the same in
                ' every branch.
                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 2, 234, 1041)
                items(29) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 2, 234, 1040)
                items(30) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(650951), 2, 234, 1040)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))


                ' Must stay paired with the PopState after the three selectors below. The
                ' SetBounds(120, 140) between them belongs to those selectors only.
                panel.PushState()


                panel.SetBounds(120, 140)


                items(150) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717603), ResourceStrings.Lookup(750783), 2110, 1132)
                items(153) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(691578), ResourceStrings.Lookup(304859), 2111, 1132)
                items(152) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(558305), 1507, 1132)


                panel.PopState()
                ' Follows PopState, so it acts on the state restored by that pair before the last
                ' selectors are built.
                panel.SetRange(305, 165, 140)
                ' In this branch and in the Cd branch, items(151) comes before items(154) with no
                ' width argument. The pH and decane branches reverse the order and pass 170.
                items(151) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726028), ResourceStrings.Lookup(80044), 1603, 1132)
                items(154) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(650951), ResourceStrings.Lookup(750796), 2112, 1132)


            ' Compared with the single-substrate page, this branch passes 195 to the first Add. It
            ' uses Times for items(2) and items(307) with other trailing numbers, and adds a
            ' heading plus a Percent range at items(303) and items(7). It also adds two option
            ' lists to each group and a third trailing selector, items(156).
            Case 328 'Oxygraphy-RLr-pH
                pageTitle = ResourceStrings.Lookup(596287)
                itemCount = 309
                ReDim items(itemCount)


                ' 195 here, while the other three branches use 185.
                panel.Add(195, 270, True)

                items(1) = panel.BuildRow(2, 2116, panel.NormalizeSelection(ResourceStrings.Lookup(750378), 0), 250)
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(306) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 2948, ResourceStrings.Lookup(725682), 140)
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2899)
                items(295) = panel.BuildHeading(ResourceStrings.Lookup(750437))
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(750456))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(750517), ResourceStrings.Lookup(750560), 2119, 2889)
                items(4) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(750591), ResourceStrings.Lookup(1987), 2107, 2893, 120)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' The lookup is the same as in the baseline, but the range type and the last
                ' number change to Times and 2886.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(730956), ResourceStrings.Lookup(37068), 1562, 2886)
                items(307) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(750799), ResourceStrings.Lookup(559426), 1562, 2887)
                items(305) = panel.BuildHeading(ResourceStrings.Lookup(750677))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(750746), ResourceStrings.Lookup(20279), 518, 2890)
                ' Only the pH and decane pages fill items(303) and items(7), and only the pH page
                ' uses Percent for items(7).
                items(303) = panel.BuildHeading(ResourceStrings.Lookup(750852))
                items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(750939), ResourceStrings.Lookup(751000), 2113, 2888)


                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                items(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                panel.Deactivate()

                items(112) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564049), ResourceStrings.Lookup(20279), 371, 1121, ResourceStrings.Lookup(17373), 0, 0, 205)

                panel.Activate()

                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))


                panel.SetBounds(145, 60)


                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 3, 234, 1040)
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 3, 234, 1040)
                items(26) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(650951), 3, 234, 1040)

                ' These lists exist only in the pH and decane branches. items(31) passes 1 where
                ' its neighbours pass 3.
                items(33) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751017), 3, 234, 1040)
                items(31) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725551), 1, 234, 1040)

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))


                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), 0, 1034, 510, 0, 80)

                ' 2117 is the branch-specific value for this shared row builder.
                LabelLayout.AddStandardRow(2117, items, panel, 160)

                panel.Add(170, 160)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                panel.SetBounds(145, 60)

                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 2, 234, 1041)
                items(29) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 2, 234, 1040)
                items(30) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(650951), 2, 234, 1040)

                items(34) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751017), 2, 234, 1040)
                ' items(32) passes 0 and appears only in the pH branch; the decane branch fills
                ' items(34) but not items(32).
                items(32) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725551), 0, 234, 1040)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                panel.PushState()

                panel.SetBounds(120, 140)

                items(150) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717603), ResourceStrings.Lookup(750783), 2110, 1132)
                ' The second lookup is 320977, where the single-substrate branch uses 304859.
                items(153) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(691578), ResourceStrings.Lookup(320977), 2111, 1132)
                items(152) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(558305), 1507, 1132)

                panel.PopState()

                panel.SetRange(305, 165, 140)

                ' Every selector after SetRange in this branch passes 170 as a trailing argument,
                ' and items(154) is built first.
                items(154) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(650951), ResourceStrings.Lookup(750796), 2112, 1132, 170)
                items(151) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726028), ResourceStrings.Lookup(80044), 1603, 1132, 170)
                ' items(156) exists only on the pH page.
                items(156) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(751038), ResourceStrings.Lookup(751083), 2115, 1132, 170)


            ' Uses Corr_GT0_LT1 for items(2) and items(307), and Times rather than Percent for
            ' items(7). Its option-list counts are 3, 4, 3, 2 and 4, and it ends with items(155)
            ' instead of items(156).
            Case 329 'Oxygraphy-RLr-decane
                pageTitle = ResourceStrings.Lookup(596287)
                itemCount = 309
                ReDim items(itemCount)


                panel.Add(185, 270, True)

                items(1) = panel.BuildRow(2, 2118, panel.NormalizeSelection(ResourceStrings.Lookup(750378), 0), 250)
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(306) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 2948, ResourceStrings.Lookup(725682), 140)
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2899)
                items(295) = panel.BuildHeading(ResourceStrings.Lookup(750437))
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(750456))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(750517), ResourceStrings.Lookup(750560), 2119, 2889)
                items(4) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(750591), ResourceStrings.Lookup(1987), 2107, 2893, 120)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' In this branch both the range type and the final number (2885) differ from the
                ' others.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GT0_LT1, ResourceStrings.Lookup(730956), ResourceStrings.Lookup(37068), 1562, 2885)


                items(307) = panel.AddRangeBox(PASS_15.Enums._RangeType.Corr_GT0_LT1, ResourceStrings.Lookup(751126), ResourceStrings.Lookup(559426), 1562, 2884)
                items(305) = panel.BuildHeading(ResourceStrings.Lookup(750677))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(750746), ResourceStrings.Lookup(20279), 518, 2890)
                items(303) = panel.BuildHeading(ResourceStrings.Lookup(751183))
                ' Same slot as the pH page's Percent box, but here it is a Times range with its
                ' own lookups and 2883.
                items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.Times, ResourceStrings.Lookup(751274), ResourceStrings.Lookup(222935), 2113, 2883)

                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                items(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                panel.Deactivate()


                items(112) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564049), ResourceStrings.Lookup(20279), 371, 1121, ResourceStrings.Lookup(17373), 0, 0, 205)

                panel.Activate()

                items(90) = panel.AddDefaultCheckBox()


                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                panel.SetBounds(145, 60)

                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 3, 234, 1040)
                ' Passes 4 where the other branches pass 3 for the same slot.
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 4, 234, 1040)
                items(26) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751303), 3, 234, 1040)

                items(33) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751017), 2, 234, 1040)
                items(31) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751322), 4, 234, 1040)

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))


                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), 0, 1034, 510, 0, 80)

                ' 2094 is the branch-specific value here.
                LabelLayout.AddStandardRow(2094, items, panel, 160)


                panel.Add(170, 160)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                panel.SetBounds(145, 60)

                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 2, 234, 1041)
                items(29) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 2, 234, 1040)
                items(30) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751303), 2, 234, 1040)

                ' Only items(34) is added to the second group here, with no items(32).
                items(34) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751017), 2, 234, 1040)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                panel.PushState()

                panel.SetBounds(120, 140)

                items(150) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717603), ResourceStrings.Lookup(750783), 2110, 1132)
                items(153) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(691578), ResourceStrings.Lookup(320977), 2111, 1132)
                items(152) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(558305), 1507, 1132)

                panel.PopState()

                panel.SetRange(305, 165, 140)

                ' The first lookup here is 751303, matching the label that items(26) and items(30)
                ' use in this branch.
                items(154) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(751303), ResourceStrings.Lookup(750796), 2112, 1132, 170)
                items(151) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726028), ResourceStrings.Lookup(80044), 1603, 1132, 170)
                ' items(155) is specific to the decane page, with its own lookups and 2120.
                items(155) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(751017), ResourceStrings.Lookup(751351), 2120, 1132, 170)


            ' Uses the HR range type with 2149 for items(2) and items(307), and a different
            ' heading lookup before items(6). It has no items(303) or items(7), and it changes the
            ' numbers passed to items(150) and items(154).
            Case 330 'Oxygraphy-RLr-single-substrate Cd
                pageTitle = ResourceStrings.Lookup(596287)
                itemCount = 309
                ReDim items(itemCount)


                panel.Add(185, 270, True)

                ' 2148 is this branch's BuildRow value.
                items(1) = panel.BuildRow(2, 2148, panel.NormalizeSelection(ResourceStrings.Lookup(750378), 0), 250)
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(306) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 2948, ResourceStrings.Lookup(725682), 140)
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 2899)
                items(295) = panel.BuildHeading(ResourceStrings.Lookup(750437))
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(750456))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(750517), ResourceStrings.Lookup(750560), 2119, 2889)
                items(4) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(750591), ResourceStrings.Lookup(1987), 2107, 2893, 120)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(730956), ResourceStrings.Lookup(37068), 2149, 2882)
                ' Unlike the other branches, the second lookup is 37082 rather than 559426.
                items(307) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(751370), ResourceStrings.Lookup(37082), 2149, 2881)
                items(305) = panel.BuildHeading(ResourceStrings.Lookup(751421))
                ' HR with 2859, where the other three branches use Times with 2890.
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.HR, ResourceStrings.Lookup(751486), ResourceStrings.Lookup(325673), 518, 2859)

                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(632092))
                items(162) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))


                panel.Deactivate()


                items(112) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564049), ResourceStrings.Lookup(20279), 371, 1121, ResourceStrings.Lookup(17373), 0, 0, 205)

                panel.Activate()

                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))


                panel.SetBounds(145, 60)


                items(20) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 3, 234, 1040)
                items(22) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 3, 234, 1040)
                ' Passes 4 and its own label lookup, 751519. That same lookup reappears for
                ' items(154) at the end of this branch.
                items(26) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751519), 4, 234, 1040)


                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))


                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), 0, 1034, 510, 0, 80)


                ' 2150 is this branch's value for the shared row builder.
                LabelLayout.AddStandardRow(2150, items, panel, 160)


                panel.Add(170, 160)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))


                panel.SetBounds(145, 60)


                items(21) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(717507), 2, 234, 1041)
                items(29) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(725508), 2, 234, 1040)
                ' Passes 3 in a group where the others pass 2, and uses its own label lookup.
                items(30) = panel.AddOptionList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(751554), 3, 234, 1040)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))


                panel.PushState()


                panel.SetBounds(120, 140)


                ' 2147 replaces the 2110 used by the other three branches for items(150).
                items(150) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717603), ResourceStrings.Lookup(751587), 2147, 1132)
                items(153) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(691578), ResourceStrings.Lookup(320977), 2111, 1132)
                items(152) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717391), ResourceStrings.Lookup(558305), 1507, 1132)


                panel.PopState()
                panel.SetRange(305, 165, 140)
                items(151) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(726028), ResourceStrings.Lookup(80044), 1603, 1132)
                ' 2121 replaces the 2112 passed for items(154) in the other branches.
                items(154) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(751519), ResourceStrings.Lookup(751600), 2121, 1132)

        End Select

    End Sub

End Module
