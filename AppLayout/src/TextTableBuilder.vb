' Fills a page's title, item count and string item array for page ids 326 and 325 by running one
' fixed sequence of calls on the caller's PanelState object. Each builder call returns a string
' that is stored at a fixed slot of the items array, so the slot index and the call order are
' independent of each other. State-changing calls such as Add, SetBounds, SetRange, Deactivate and
' PushState sit between the builders, so moving a builder across them changes the state it is
' built under. The two pages run the same sequence and differ only in some lookup keys and numeric
' arguments.
Imports PASS_15.Enums

Module TextTableBuilder
    ''' <summary>
    ''' title, itemCount and items are outputs written through ByRef. Any pageId other than 326 or
    ''' 325 matches no Case, so all of them keep whatever the caller passed in.
    ''' </summary>
    Public Sub FillTextTable(ByRef pageId As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef items() As String, ByRef state As LabelLayout.PanelState)
        Select Case pageId
            ' Keep this branch in step with the 325 branch below. They match call for call, so a
            ' layout change made to one page usually has to be repeated in the other.
            Case 326
                title = StringTable.Lookup(596287)
                ' itemCount is the upper bound used for ReDim, not the number of filled slots.
                ' With 309, the array has slots 0 through 309, which is 310 entries, and every
                ' index used below must stay at or under 309.
                itemCount = 309
                ' ReDim without Preserve throws away any array the caller passed in. Every slot no
                ' builder or helper writes stays Nothing, and slot 0 is never assigned directly
                ' here.
                ReDim items(itemCount)
                ' This Add call is the only one in the branch that passes a third argument, True.
                ' The later Add calls pass just two values.
                state.Add(185, 270, True)
                ' The selection text is passed through NormalizeSelection with an empty second
                ' argument before BuildRow receives it.
                items(1) = state.BuildRow(2, 2103, state.NormalizeSelection(StringTable.Lookup(725639), ""), 250)
                items(304) = state.BuildHeading(StringTable.Lookup(722523))
                items(306) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(722609), 0, 2036, 2948, StringTable.Lookup(725682), 140)
                items(292) = state.BuildHeading(StringTable.Lookup(717370))
                items(3) = state.AddRangeCheck(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2899)
                items(293) = state.BuildHeading(StringTable.Lookup(315051))
                items(5) = state.AddRangeCheck(_RangeType.N_GE4, StringTable.Lookup(255454), StringTable.Lookup(750075), 309, 1027)
                items(294) = state.BuildHeading(StringTable.Lookup(676221))
                items(2) = state.AddRangeCheck(_RangeType.Corr_GT0_LT2, StringTable.Lookup(730956), StringTable.Lookup(37068), 1562, 2898)
                items(307) = state.AddRangeCheck(_RangeType.Corr_GT0_LT1, StringTable.Lookup(750114), StringTable.Lookup(559426), 1562, 2895)
                items(305) = state.BuildHeading(StringTable.Lookup(750169))
                items(6) = state.AddRangeCheck(_RangeType.GE1_LE3, StringTable.Lookup(750218), StringTable.Lookup(325673), 518, 2894)
                ' This Add comes after the range checks and before the check-box heading, so it
                ' affects only the builders that follow it.
                state.Add(185, 60)
                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                ' Slots 11 and 28 pass a looked-up string as the fourth argument. Slots 162 and 47
                ' pass state.Indent + 20 instead, so they call a different AddCheckBox overload.
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                items(162) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                ' Deactivate and Activate bracket only the combo in slot 112. Any builder moved
                ' inside the pair would also be built while the state is deactivated.
                state.Deactivate()
                ' This combo has an empty label and an empty later string argument. It is the only
                ' call that passes the trailing zeros and the value 205.
                items(112) = state.AddComboControl(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                state.Activate()
                ' LoadEntryValues receives the whole items array and the state, so it can fill
                ' further slots. Writes made before this call that land on the same slots may be
                ' overwritten, and later writes here overwrite its results.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, state)
                items(90) = state.AddDefaultCheckBox()
                items(300) = state.BuildHeading(StringTable.Lookup(563854))
                ' The same SetBounds values are applied again before the second group of three
                ' list boxes, which comes after the Add(170, 160) call.
                state.SetBounds(145, 60)
                items(20) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(717507), 3, 234, 1040)
                items(22) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(725508), 3, 234, 1040)
                items(26) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(750218), 3, 234, 1040)
                items(301) = state.BuildHeading(StringTable.Lookup(564143))
                items(13) = state.AddTextControl(_ButtonType.TextBox2, StringTable.Lookup(564143), "", 1034, 510, 0, 80)
                ' AddStandardRow also writes into items directly instead of returning a value. The
                ' first argument is the per-page value: 2108 here and 2100 for page 325.
                LabelLayout.AddStandardRow(2108, items, state, 160)
                state.Add(170, 160)
                items(18) = state.BuildHeading(StringTable.Lookup(564322))
                state.SetBounds(145, 60)
                ' This list box passes 1041 where its two siblings pass 1040. The same difference
                ' appears in page 325.
                items(21) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(717507), 2, 234, 1041)
                items(29) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(725508), 2, 234, 1040)
                items(30) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(750218), 2, 234, 1040)
                items(19) = state.BuildHeading(StringTable.Lookup(564588))
                ' PushState saves the state before SetBounds narrows it for three combos. PopState
                ' then restores it, so the SetBounds values do not carry past that group.
                state.PushState()
                state.SetBounds(120, 140)
                items(150) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(717603), StringTable.Lookup(750227), 2105, 1132)
                items(153) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(255454), StringTable.Lookup(319997), 1506, 1132)
                items(152) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(717391), StringTable.Lookup(558305), 1507, 1132)
                state.PopState()
                ' After the restore, SetRange sets up the last two combos. Removing the Push/Pop
                ' pair would leave the earlier SetBounds in effect underneath this call.
                state.SetRange(305, 165, 140)
                items(151) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(726028), StringTable.Lookup(80044), 1603, 1132)
                items(154) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(750218), StringTable.Lookup(750244), 2104, 1132)
            ' Page 325 differs from page 326 only in some lookup keys and these numbers: 2099 for
            ' 2103, 2897 for 2895, 2896 for 2894, 2100 for 2108, 2102 for 2105 and 2101 for 2104.
            Case 325
                title = StringTable.Lookup(596287)
                itemCount = 309
                ReDim items(itemCount)
                state.Add(185, 270, True)
                items(1) = state.BuildRow(2, 2099, state.NormalizeSelection(StringTable.Lookup(725639), ""), 250)
                items(304) = state.BuildHeading(StringTable.Lookup(722523))
                items(306) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(722609), 0, 2036, 2948, StringTable.Lookup(725682), 140)
                items(292) = state.BuildHeading(StringTable.Lookup(717370))
                items(3) = state.AddRangeCheck(_RangeType.CL, StringTable.Lookup(722708), StringTable.Lookup(619847), 518, 2899)
                items(293) = state.BuildHeading(StringTable.Lookup(315051))
                items(5) = state.AddRangeCheck(_RangeType.N_GE4, StringTable.Lookup(255454), StringTable.Lookup(750075), 309, 1027)
                items(294) = state.BuildHeading(StringTable.Lookup(676221))
                items(2) = state.AddRangeCheck(_RangeType.Corr_GT0_LT2, StringTable.Lookup(730956), StringTable.Lookup(37068), 1562, 2898)
                items(307) = state.AddRangeCheck(_RangeType.Corr_GT0_LT1, StringTable.Lookup(750251), StringTable.Lookup(559426), 1562, 2897)
                items(305) = state.BuildHeading(StringTable.Lookup(750304))
                items(6) = state.AddRangeCheck(_RangeType.GE1_LE3, StringTable.Lookup(750351), StringTable.Lookup(325673), 518, 2896)
                state.Add(185, 60)
                items(296) = state.BuildHeading(StringTable.Lookup(563484))
                items(11) = state.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632092))
                ' The value 2104 here is the same in both pages. In page 326 it also appears on
                ' the final combo, which page 325 changes to 2101.
                items(162) = state.AddCheckBox(StringTable.Lookup(563607), 1, 2104, state.Indent + 20)
                items(47) = state.AddCheckBox(StringTable.Lookup(563638), 1, 1450, state.Indent + 20)
                items(28) = state.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                state.Deactivate()
                items(112) = state.AddComboControl(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
                state.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.ScreenIds, items, state)
                items(90) = state.AddDefaultCheckBox()
                items(300) = state.BuildHeading(StringTable.Lookup(563854))
                state.SetBounds(145, 60)
                items(20) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(717507), 3, 234, 1040)
                items(22) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(725508), 3, 234, 1040)
                ' Slots 26 and 30 and the final combo reuse the page's own label key, the one also
                ' used at slot 6. In page 326 that key is 750218.
                items(26) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(750351), 3, 234, 1040)
                items(301) = state.BuildHeading(StringTable.Lookup(564143))
                items(13) = state.AddTextControl(_ButtonType.TextBox2, StringTable.Lookup(564143), "", 1034, 510, 0, 80)
                LabelLayout.AddStandardRow(2100, items, state, 160)
                state.Add(170, 160)
                items(18) = state.BuildHeading(StringTable.Lookup(564322))
                state.SetBounds(145, 60)
                items(21) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(717507), 2, 234, 1041)
                items(29) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(725508), 2, 234, 1040)
                items(30) = state.AddListControl(_ButtonType.ListBox, StringTable.Lookup(750351), 2, 234, 1040)
                items(19) = state.BuildHeading(StringTable.Lookup(564588))
                state.PushState()
                state.SetBounds(120, 140)
                items(150) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(717603), StringTable.Lookup(750358), 2102, 1132)
                items(153) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(255454), StringTable.Lookup(319997), 1506, 1132)
                items(152) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(717391), StringTable.Lookup(558305), 1507, 1132)
                state.PopState()
                ' This repeats the Push, SetBounds, Pop and SetRange order from page 326. Both
                ' pages need the same sequence for their last two combos to be built under
                ' matching state.
                state.SetRange(305, 165, 140)
                items(151) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(726028), StringTable.Lookup(80044), 1603, 1132)
                ' This is the last write for page 325. No slot above 307 is written, so slots 308
                ' and 309 stay Nothing unless a helper fills them.
                items(154) = state.AddComboControl(_ButtonType.ComboBox2, StringTable.Lookup(750351), StringTable.Lookup(750373), 2101, 1132)
        End Select
    End Sub
End Module
