Partial Module LayoutBuilder9

#Region "Setup Control Variables"

    ''' <summary>
    ''' Fills caption, upperIndex and items for one of layouts 390, 391, 392, 393, 394, 395 and
    ''' 399. Each case sets caption, then upperIndex, then ReDims items to that bound without
    ''' Preserve. Whatever array the caller passed in is replaced and its old contents are
    ''' dropped. Every call on panel adds to the layout in the order it is made, so moving a
    ''' line moves its control.
    ''' </summary>
    Public Sub BuildLayout(ByRef layoutId As Integer, ByRef caption As String, ByRef upperIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' scope is created on every call, but only layout 390 fills it and passes it to
        ' LoadEntryValues. The other cases call the overloads without it.
        Dim scope As New LabelLayout.EntryScope

        ' There is no Case Else. An unknown layoutId returns without error and leaves caption,
        ' upperIndex and items exactly as the caller passed them. A caller must not assume the
        ' array was rebuilt when the id is outside the listed cases.
        Select Case layoutId

            ' Case Is = 390 matches exactly the value 390, the same as Case 390.
            Case Is = 390

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard1 As String
                ' These Integer locals start at 0 and the String locals at Nothing, as VB
                ' initializes them. They are ordinary locals, so nothing carries over from an
                ' earlier call. Several are reassigned partway through the case, such as
                ' hWizard39, hWizard47, hWizard62, hWizard90, hWizard103 and hWizard109. A control
                ' therefore reads the value current at its own call, not the first one assigned.
                Dim hWizard3 As Integer
                Dim hWizard9 As Integer
                Dim hWizard16 As Integer
                Dim hWizard17 As Integer
                Dim hWizard18 As Integer
                Dim hWizard19 As Integer
                Dim hWizard20 As Integer
                Dim hWizard21 As Integer
                Dim hWizard24 As Integer
                Dim hWizard25 As Integer
                Dim hWizard26 As Integer
                Dim hWizard27 As Integer
                Dim hWizard28 As Integer
                Dim hWizard29 As Integer
                Dim hWizard30 As Integer
                Dim hWizard33 As Integer
                Dim hWizard35 As Integer
                Dim hWizard39 As Integer
                Dim hWizard41 As Integer
                Dim hWizard47 As Integer
                Dim hWizard62 As Integer
                Dim hWizard68 As Integer
                Dim hWizard70 As Integer
                Dim hWizard89 As Integer
                Dim hWizard90 As Integer
                ' hWizard94 is set twice below, once just before the table list and once just
                ' before the power values list. Each of those lists reads its own text.
                Dim hWizard94 As String
                Dim hWizard95 As Integer
                Dim hWizard96 As Integer
                Dim hWizard97 As Integer
                ' hWizard98 is built twice. The first time it comes from Lookup(740349) for the
                ' list in slot 120. It is later rebuilt from the four-segment join for the list in
                ' slot 166. The rebuild overwrites the first value, so slot 120 has to be added
                ' before it.
                Dim hWizard98 As String
                ' After its first assignment hWizard99 only grows by concatenation. It is read
                ' once, as the tail of the list text for slot 120.
                Dim hWizard99 As String
                ' hWizard100 to hWizard103 hold the four texts that the four-segment join mixes.
                ' Before that join, hWizard103 also serves as list text three times: the
                ' BuildMenuScript result, then Lookup(671693), then Lookup(671793). After the join
                ' it serves once more, as Lookup(741435).
                Dim hWizard100 As String
                Dim hWizard101 As String
                Dim hWizard102 As String
                Dim hWizard103 As String
                Dim hWizard104 As String
                ' hWizard105 is assigned once, from panel.CurrentLevel, and is written back into
                ' CurrentLevel three times. Nothing else assigns it.
                Dim hWizard105 As Integer
                Dim hWizard109 As Integer

                ' This caption comes from Lookup(739958). The six other layouts in this method all
                ' take theirs from Lookup(596287).
                caption = ResourceStrings.Lookup(739958)
                upperIndex = 379
                ' The ReDim has to come before the first items(...) assignment. An earlier
                ' write would go into the caller's old array, or fail if that array is
                ' Nothing. With upperIndex = 379 the array has 380 slots, 0 to 379. The
                ' highest slot written directly in this case is 300, and the helpers below
                ' that receive items can also write into it. Every slot they use must stay at
                ' or below 379 and must not clash with a slot assigned here.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(155, 270, -4, True)    'FormSize() = 155, 270

                'Section Variables Definition
                '---------------------------------------------------------------------------
                hWizard1 = ResourceStrings.Lookup(740100)

                'Build items
                '---------------------------------------------------------------------------
                items(186) = panel.BuildRow(0, 1819, 3312, (hWizard1), 110, 0, 0)
                ' The two label and list pairs sit inside a PushState and PopState pair. Every
                ' PushState in this method is closed by a PopState within the same case, and
                ' edits should keep that pairing.
                panel.PushState()
                ' The two labels share the arguments 7, 0 and 220. They differ only in text and in
                ' 242 versus 485. Each list is added directly after its own label, so the pairs
                ' stay adjacent inside PushState and PopState.
                items(3) = panel.AddLabel(ResourceStrings.Lookup(670904), 242, 7, 0, 220)
                ' These two AddList calls pass twelve arguments, more than any other AddList in
                ' this method. Both end in 1, 0, 6, 0. Besides the ids and the third argument,
                ' they differ only in 155 and 313 against 90 and 535. Id 1881 is passed again
                ' later by the list in slot 24.
                items(2) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(670923), 1, 1881, 3311, "", 155, 313, 1, 0, 6, 0)
                items(10) = panel.AddLabel(ResourceStrings.Lookup(643788), 485, 7, 0, 220)
                items(11) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(670954), 0, 1900, 3359, "", 90, 535, 1, 0, 6, 0)
                ' PopState closes the pair opened before the first label, so the heading that
                ' follows is added outside it.
                panel.PopState()

                'Defaults
                hWizard3 = 130
                ' hWizard3 is assigned 130 once and then feeds many later calls. It is the last
                ' argument of several lists, combo boxes and a range box. It gives 160 and 214 to
                ' the two label titles, 120 to the Help range box, and 165 to hWizard47. Changing
                ' it moves all of these together.
                items(36) = panel.BuildHeading(ResourceStrings.Lookup(604862))
                hWizard39 = 35
                ' hWizard47 = 35 + 130 = 165 and hWizard62 = 165 + 80 = 245. The four check
                ' boxes below receive 165, 245, 405 and 521, so the last two keep fixed gaps
                ' of 160 and 276 from the second. Changing hWizard3 or hWizard39 moves all
                ' four, while the 160 and 276 stay fixed.
                hWizard47 = hWizard39 + hWizard3
                hWizard62 = hWizard47 + 80
                items(195) = panel.AddLabel(ResourceStrings.Lookup(740197), hWizard39)
                ' The row label is added before this Deactivate. That leaves only the check boxes
                ' between Deactivate and the Activate that ends the row. The second row uses the
                ' same bracket.
                panel.Deactivate()

                'Add Variable rows.
                items(246) = panel.AddCheckBox(ResourceStrings.Lookup(697572), 0, 3313, hWizard47)
                ' The first check box of this row passes 0 as its second argument and the other
                ' three pass 1. Ids 3313 and 3314 are followed by 656 and 657 for the two boxes
                ' placed at fixed gaps.
                items(218) = panel.AddCheckBox(ResourceStrings.Lookup(740220), 1, 3314, hWizard62)
                items(217) = panel.AddCheckBox(ResourceStrings.Lookup(769052), 1, 656, (hWizard62 + 160))
                items(216) = panel.AddCheckBox(ResourceStrings.Lookup(769075), 1, 657, (hWizard62 + 276))
                ' Activate closes the bracket opened after the row label. The next row's label is
                ' added after it, so neither row label falls inside a bracket.
                panel.Activate()

                'Defaults
                hWizard39 = 35
                ' The same names are recomputed for the second row with a wider second step:
                ' hWizard47 = 165, hWizard62 = 165 + 125 = 290 and hWizard68 = 290 + 115 =
                ' 405. The label and three check boxes of this row receive 35, 165, 290 and
                ' 405.
                hWizard47 = hWizard39 + hWizard3
                hWizard62 = hWizard47 + 125
                hWizard68 = hWizard62 + 115
                items(35) = panel.AddLabel(ResourceStrings.Lookup(740257), hWizard39)
                panel.Deactivate()

                ' Variable Selection.
                items(219) = panel.AddCheckBox(ResourceStrings.Lookup(670977), 0, 3315, hWizard47)
                ' All three check boxes of this row pass 0 as their second argument. In the first
                ' row only the first one does. Their ids 3315 to 3317 continue from the first
                ' row's 3313 and 3314.
                items(220) = panel.AddCheckBox(ResourceStrings.Lookup(671006), 0, 3316, hWizard62)
                items(221) = panel.AddCheckBox(ResourceStrings.Lookup(671039), 0, 3317, hWizard68)
                panel.Activate()

                'Defaults
                hWizard9 = 135
                ' These two headings are added back to back with no control between them. Layouts
                ' 394, 395 and 399 also add headings with Lookup(559360) and Lookup(559349), but
                ' in the reverse order.
                items(139) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(165) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                ' The combo box and the drop-down pass the same ComboBox2 type and the same
                ' trailing 100, 0 and hWizard3 (130). Only their texts and ids differ. Their
                ' second texts, Lookup(559404) and Lookup(559426), reappear as second texts of
                ' range boxes in layouts 391 to 393.
                items(31) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(671074), ResourceStrings.Lookup(559404), 1286, 3318, "", 100, 0, hWizard3)
                items(32) = panel.AddDropDown(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(671103), ResourceStrings.Lookup(559426), 908, 3319, "", 100, 0, hWizard3)
                items(160) = panel.BuildHeading(ResourceStrings.Lookup(671144))

                ' A second InputSpreadsheet button with 582 and 3353 is added later into slot 164.
                ' A second SDMeans button with 0 and 1425 goes into slot 135. Each copy is stored
                ' in its own slot.
                items(111) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 582, 3353)
                items(112) = panel.AddToolButton(PASS_15.Enums._ToolButton.SDMeans, 0, 1425)

                'Set variables
                hWizard98 = ResourceStrings.Lookup(740349)
                ' Every later step appends to hWizard99, so this assignment has to stay first.
                ' Moving it after the loops would discard all 113 appended numbers.
                hWizard99 = ResourceStrings.Lookup(740376)

                ' hWizard99 grows by one Lookup(740447) separator plus one number per step,
                ' and the append order is the entry order. This loop adds 18 numbers: 41, 51,
                ' 61, then 42, 52, 62, and so on up to 46, 56, 66.
                For entryIndex As Integer = 1 To 6
                    ' Lookup(740447) is called again for every separator instead of being stored
                    ' once. Building this string therefore makes 113 separator lookups.
                    hWizard99 = hWizard99 & ResourceStrings.Lookup(740447) & (40 + entryIndex).ToString
                    hWizard99 = hWizard99 & ResourceStrings.Lookup(740447) & (50 + entryIndex).ToString
                    hWizard99 = hWizard99 & ResourceStrings.Lookup(740447) & (60 + entryIndex).ToString
                Next
                ' This loop adds 19 × 4 = 76 numbers, with the inner offset changing fastest:
                ' 301, 321, 341, 361, 302, 322, and so on, ending 319, 339, 359, 379.
                For rowIndex As Integer = 1 To 19
                    ' The inner loop runs for 300, 320, 340 and 360, four values, because Step 20
                    ' stops once the next value would pass 360. rowIndex is added to each of them.
                    For columnOffset As Integer = 300 To 360 Step 20
                        hWizard99 = hWizard99 & ResourceStrings.Lookup(740447) & (columnOffset + rowIndex).ToString
                    Next
                Next
                ' This loop adds 19 more numbers, 261 to 279. After the text from
                ' Lookup(740376), hWizard99 then carries 18 + 76 + 19 = 113 appended entries.
                For pageIndex As Integer = 1 To 19
                    ' The later page loop declares its own pageIndex in its For statement, so the
                    ' two loops do not share a value.
                    hWizard99 = hWizard99 & ResourceStrings.Lookup(740447) & (260 + pageIndex).ToString
                Next

                ' SetStart(142) is called after hWizard99 is complete. The lists in slots 4 and
                ' 120 are the first controls added after it.
                panel.SetStart(142)

                'Defaults
                hWizard103 = BuildMenuScript()
                ' The parentheses around hWizard103 make VB pass a copy of the value even where
                ' the parameter is ByRef, so AddList cannot change the variable. hWizard103 holds
                ' the BuildMenuScript result here. It is reassigned three more times before the
                ' four-segment join, each time just before the list that reads it.
                items(4) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(671271), 4, 1831, 3354, (hWizard103), 190, 0, hWizard3)
                ' The list text is hWizard98, then Lookup(34324), then the whole of hWizard99.
                ' Lookup(34324) is the same joiner used between entries in layouts 394, 395
                ' and 399.
                items(120) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(740452), 0, 1811, 3320, (hWizard98 & ResourceStrings.Lookup(34324) & hWizard99), 190, 0, hWizard3)

                ' BuildItemList gets both negative and positive literals in this case: -6, 10, 6,
                ' -5, -3 and -20. None of these is derived from a variable.
                items(123) = panel.BuildSubHeading(ResourceStrings.Lookup(740485))
                items(33) = panel.BuildItemList(-6)

                ' With hWizard3 = 130 this title receives 160, and the next title receives 160 +
                ' 54 = 214. This title follows an Activate. The next one sits between Deactivate
                ' and Activate.
                items(229) = panel.AddLabelTitle(ResourceStrings.Lookup(634667), hWizard3 + 30)
                panel.Deactivate()

                'Options Listview
                items(113) = panel.AddLabelTitle(ResourceStrings.Lookup(565440), hWizard3 + 30 + 54)
                panel.Activate()
                items(159) = panel.AddLabel(ResourceStrings.Lookup(740518))

                ' No Activate is called between this Deactivate and the one after the power values
                ' row. The Deactivate calls in between come without an Activate of their own.
                panel.Deactivate()
                'Add Label boxes and lists
                FillMenuEntries(1, panel, items, hWizard3)
                ' FillMenuEntries receives the entry number, the same panel, the items array and
                ' hWizard3. Arrays are reference types, so any element it stores lands in this
                ' layout's 380-slot array. Entries 1 to 3 come before BuildItemList(10) and
                ' entries 4 to 6 after it. Keeping the numbers in this order keeps each group in
                ' its place.
                FillMenuEntries(2, panel, items, hWizard3)
                FillMenuEntries(3, panel, items, hWizard3)
                ' BuildItemList(10) separates the first three menu entries from the label in slot
                ' 129 and the last three entries.
                items(121) = panel.BuildItemList(10)

                'Define labels
                items(129) = panel.AddLabel(ResourceStrings.Lookup(740535))
                panel.Deactivate()
                'Add Label boxes and lists
                FillMenuEntries(4, panel, items, hWizard3)
                FillMenuEntries(5, panel, items, hWizard3)
                FillMenuEntries(6, panel, items, hWizard3)
                ' BuildItemList(6) closes the second group of three entries. Slots 177 and 179
                ' also receive BuildItemList(6) further down.
                items(181) = panel.BuildItemList(6)

                ' This multi-line text box passes 3322 and 200, 0, 200. The other two multi-line
                ' text boxes in this case pass 170 and 40 instead.
                items(1) = panel.AddTextBox(PASS_15.Enums._ButtonType.MultiLineTextBox, ResourceStrings.Lookup(671586), ResourceStrings.Lookup(671645), 3322, 200, 0, 200)
                items(116) = panel.BuildSubHeading(ResourceStrings.Lookup(740550))

                'Help
                items(122) = panel.AddRangeBox(PASS_15.Enums._RangeType.GEP5_LE2, ResourceStrings.Lookup(671656), ResourceStrings.Lookup(37089), 736, 3321, "", 0, 0, hWizard3 - 10)
                ' The Help range box above receives hWizard3 - 10 = 120. It is the only place in
                ' this case where hWizard3 is reduced.
                items(177) = panel.BuildItemList(6)

                items(29) = panel.BuildItemList(-5)
                'Defaults
                items(30) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' hWizard103 holds Lookup(671693) for the list in slot 128. It is replaced by
                ' Lookup(671793) before the list in slot 7, so each list reads the text set just
                ' before it.
                hWizard103 = ResourceStrings.Lookup(671693)
                hWizard109 = 175
                ' This list and the two controls after it pass 270 and 0 ahead of hWizard3 (130).
                ' The next group's list passes 150 there instead, while its combo box keeps 270.
                ' Both lists share the label text Lookup(652750) and differ in their ids, 1895
                ' with 3356 and 1896 with 3357.
                items(128) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1895, 3356, (hWizard103), 270, 0, hWizard3)
                items(5) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(671704), ResourceStrings.Lookup(671743), 1898, 3329, "", 270, 0, hWizard3)
                ' The range box uses the NGroup_GT1 type with Lookup(9038) as its second text and
                ' ids 1897 and 3328. The combo box before it uses 1898 and 3329.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup_GT1, ResourceStrings.Lookup(671754), ResourceStrings.Lookup(9038), 1897, 3328, "", 270, 0, hWizard3)

                'Defaults
                hWizard103 = ResourceStrings.Lookup(671793)
                hWizard109 = 130
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1896, 3357, (hWizard103), 150, 0, hWizard3)
                items(8) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(671802), ResourceStrings.Lookup(671841), 1899, 3358, "", 270, 0, hWizard3)

                ' After the second group come BuildItemList(10), a label at 25 and
                ' BuildItemList(-3). The label in slot 114 follows them and also passes 25.
                items(27) = panel.BuildItemList(10)
                items(192) = panel.AddLabel(ResourceStrings.Lookup(740587), 25)
                items(174) = panel.BuildItemList(-3)

                ' Lookup(740712) is added as a label twice: here at 25 into slot 114, and later at
                ' 40 into slot 190.
                items(114) = panel.AddLabel(ResourceStrings.Lookup(740712), 25)

                ' Each panel.Add in this case carries the same numbers as its FormSize
                ' comment. Keep the two in step when resizing.
                panel.Add(170, 270, True)   'FormSize() = 170, 270

                ' This heading and the SDMeans button are the first controls after panel.Add(170,
                ' 270, True).
                items(100) = panel.BuildHeading(ResourceStrings.Lookup(740827))
                items(135) = panel.AddToolButton(PASS_15.Enums._ToolButton.SDMeans, 0, 1425)

                items(127) = panel.AddLabel(ResourceStrings.Lookup(740884), 105)
                items(196) = panel.BuildItemList(-6)

                ' Page 1 is built before the label in slot 126, and pages 2 to 19 after it. That
                ' is why the loop starts at 2: starting at 1 would build page 1 twice. Nineteen
                ' pages are built in all, the same count as the rowIndex and pageIndex loops that
                ' built hWizard99.
                BuildListPage(1, panel, items)

                items(126) = panel.AddLabel(ResourceStrings.Lookup(740917))
                For pageIndex As Integer = 2 To 19
                    BuildListPage(pageIndex, panel, items)
                Next
                ' BuildItemList(6) and the label in slot 190 are the last controls before the next
                ' panel.Add.
                items(179) = panel.BuildItemList(6)
                items(190) = panel.AddLabel(ResourceStrings.Lookup(740712), 40)

                ' This panel.Add takes 150 and 275 with True. The previous one took 170 and 270.
                panel.Add(150, 275, True)   'FormSize() = 150, 275
                items(124) = panel.BuildHeading(ResourceStrings.Lookup(671982))
                ' The StdDev button passes 0 and 1424, one below the 1425 that both SDMeans
                ' buttons pass.
                items(23) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev, 0, 1424)

                items(164) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 582, 3353)

                'Set variables
                hWizard100 = ResourceStrings.Lookup(741044)
                ' hWizard100 to hWizard103 are all set before hWizard104 and the four segments,
                ' because every segment reads at least three of them.
                hWizard101 = ResourceStrings.Lookup(741077)
                hWizard102 = ResourceStrings.Lookup(741186)
                hWizard103 = ResourceStrings.Lookup(741211)

                ' hWizard104 is the codes for 4, 5 and 6 run together in that order with no
                ' separator between them. Three of the four segments below reuse this one
                ' string.
                hWizard104 = BuildOffsetCode(4) & BuildOffsetCode(5) & BuildOffsetCode(6)
                ' The four segments each leave out one of the four texts in turn. The first omits
                ' hWizard100, the second hWizard101, the third hWizard102 and the fourth
                ' hWizard103. Lookup(293716) follows only the first three segments, so there are
                ' three separators and none at the end. The second segment is the one without
                ' hWizard104.
                hWizard98 = hWizard101 & hWizard102 & hWizard103 & hWizard104 & ResourceStrings.Lookup(293716)
                hWizard98 = hWizard98 & hWizard100 & hWizard102 & hWizard103 & ResourceStrings.Lookup(293716)
                hWizard98 = hWizard98 & hWizard100 & hWizard101 & hWizard103 & hWizard104 & ResourceStrings.Lookup(293716)
                ' The last segment ends with hWizard104 and has no Lookup(293716) after it. A
                ' fifth segment would need a separator appended here first.
                hWizard98 = hWizard98 & hWizard100 & hWizard101 & hWizard102 & hWizard104

                ' This list passes 300, 0 and 110 as its last three arguments. It is the only
                ' AddList in this case that ends in 110.
                items(166) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 1820, 3335, (hWizard98), 300, 0, 110)
                ' CurrentLevel is read right after this list is added and before any subheading.
                ' The saved number is written back after the two combo boxes, after the three
                ' section pages, and again before the subheading in slot 201. CurrentLevel holds
                ' this same number again at each of those points.
                hWizard105 = panel.CurrentLevel
                items(205) = panel.BuildSubHeading(ResourceStrings.Lookup(741345))

                ' Both combo boxes pass 120, 0 and 155. Their second texts are Lookup(37089) and
                ' Lookup(37075), and Lookup(37089) is also the Help range box's second text.
                items(138) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(37089), 367, 3336, "", 120, 0, 155)
                items(204) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(672268), ResourceStrings.Lookup(37075), 1885, 3337, "", 120, 0, 155)
                ' Restoring CurrentLevel here replaces whatever the subheading in slot 205 and the
                ' two combo boxes left in it, before the subheading in slot 136 is added.
                panel.CurrentLevel = hWizard105
                items(136) = panel.BuildSubHeading(ResourceStrings.Lookup(741378))

                'Tables
                'Tables title and setup
                hWizard89 = 260
                hWizard90 = 100
                hWizard109 = 160
                hWizard95 = 100
                hWizard96 = 10
                hWizard97 = hWizard95
                ' hWizard103 takes its last value, Lookup(741435), for the table list. By this
                ' point the list in slot 166 has already read hWizard98.
                hWizard103 = ResourceStrings.Lookup(741435)
                ' This list passes hWizard89 (260), 0 and hWizard95 (100). panel.Indent is read
                ' only after this list is added, so the column values below start from whatever
                ' Indent reports once it is in place.
                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(79540), 0, 1810, 1665, (hWizard103), hWizard89, 0, hWizard95)
                hWizard24 = panel.Indent
                hWizard28 = hWizard24
                ' With hWizard95 = 100 and hWizard109 = 160, hWizard29 = Indent + 100 + 160 + 5 =
                ' Indent + 265. If Indent were 20, hWizard28 would be 20 and hWizard29 would be
                ' 285. The combo box placed at hWizard29 also passes 265 just before that offset.
                hWizard29 = hWizard28 + hWizard95 + hWizard109 + 5
                hWizard30 = hWizard29 + hWizard90 + 15
                ' This combo box and the list after it are both placed at hWizard28, with
                ' hWizard97 (100) as the last argument. Before the offset, the combo box passes
                ' hWizard90 (100) and the list passes hWizard109 (160).
                items(222) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(20279), 367, 1666, "", hWizard90, hWizard28, hWizard97)
                ' This Deactivate precedes the rest of the table row and the whole power values
                ' row. The first Activate after it comes at the end of the power values row.
                panel.Deactivate()

                hWizard94 = ResourceStrings.Lookup(741654)
                ' hWizard94 is set just before this list and again before the power values list,
                ' so each list reads its own text.
                items(231) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(741675), 0, 1891, 3340, (hWizard94), hWizard109, hWizard28, hWizard97)
                items(223) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(741684), ResourceStrings.Lookup(741715), 1889, 3341, "", 265, hWizard29, 1)
                ' Both Combo_VarSel_1_82 combo boxes, here and in the power values row, pass 1887,
                ' Lookup(595383), 100 and 1. They differ in their id, 3342 versus 3345, and in
                ' their offset.
                items(232) = panel.AddComboBox(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, ResourceStrings.Lookup(741726), ResourceStrings.Lookup(595383), 1887, 3342, "", 100, hWizard29, 1)

                'Power values
                hWizard109 = 155
                hWizard90 = 100
                ' panel.Indent is read again here instead of reusing the table row's value, so any
                ' change that row made to it is picked up. hWizard24 keeps this second reading,
                ' and the text box in slot 163 receives it later.
                hWizard24 = panel.Indent
                hWizard28 = hWizard24
                ' hWizard29 = Indent + hWizard97 (100) + hWizard90 (100) + 5 = Indent + 205, and
                ' hWizard30 = hWizard29 + 155 + 5 = Indent + 365. With an Indent of 20 these are
                ' 225 and 385. Unlike the table row, the list here sits at hWizard29 and both
                ' combo boxes at hWizard30.
                hWizard29 = hWizard28 + hWizard97 + hWizard90 + 5
                hWizard30 = hWizard29 + hWizard109 + 5
                hWizard94 = ResourceStrings.Lookup(741785)
                items(234) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(741806), 0, 1892, 3355, (hWizard94), hWizard109, hWizard29, 1)
                items(228) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(741903), ResourceStrings.Lookup(741960), 1888, 3344, "", 220, hWizard30, 1)
                items(233) = panel.AddComboBox(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, ResourceStrings.Lookup(741983), ResourceStrings.Lookup(595383), 1887, 3345, "", 100, hWizard30, 1)
                ' This Activate ends the run of Deactivate calls that began after the label in
                ' slot 159. Every control from the first menu entries through the power values row
                ' is added with no Activate in between.
                panel.Activate()

                items(230) = panel.BuildSubHeading(ResourceStrings.Lookup(742044))

                'Row 1
                BuildSectionPage(1, panel, items)
                ' BuildSectionPage is called for sections 1, 2 and 3 in that order, with the same
                ' panel and items. CurrentLevel is restored right after the third call, so any
                ' change these calls make to it does not reach the subheading in slot 107.
                BuildSectionPage(2, panel, items)
                BuildSectionPage(3, panel, items)
                panel.CurrentLevel = hWizard105

                items(107) = panel.BuildSubHeading(ResourceStrings.Lookup(672309))
                items(178) = panel.AddTextBox(PASS_15.Enums._ButtonType.MultiLineTextBox, ResourceStrings.Lookup(742095), ResourceStrings.Lookup(742178), 3338, 170, 40, 265)

                ' CurrentLevel is restored a second time, after only a subheading and a text box.
                ' This resets anything those two changed before the subheading in slot 201.
                panel.CurrentLevel = hWizard105
                items(201) = panel.BuildSubHeading(ResourceStrings.Lookup(672480))

                ' Both multi-line text boxes in this part pass Lookup(742178) as their second
                ' text, then 170 and 40. They differ in their ids, 3338 and 3339, and in their
                ' last value, 265 versus 225.
                items(203) = panel.AddTextBox(PASS_15.Enums._ButtonType.MultiLineTextBox, ResourceStrings.Lookup(672559), ResourceStrings.Lookup(742178), 3339, 170, 40, 225)

                ' This panel.Add passes -3 as its third argument, where the opening call passed -4
                ' and True. The other panel.Add calls in this case pass True or only two numbers.
                panel.Add(150, 285, -3)   'FormSize() = 150, 285

                items(185) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' Six check boxes in this group pass 226 as their id, with 0 or 1 as the second
                ' argument. They differ only in text and in that flag. The two placed among them
                ' pass 2104 and 1450 with a fixed 62. Layouts 391 to 399 give those same ids to
                ' slots 161 and 47, with panel.Indent + 20 instead of 62.
                items(182) = panel.AddCheckBox(ResourceStrings.Lookup(742189), 0, 226)
                items(251) = panel.AddCheckBox(ResourceStrings.Lookup(742236), 1, 226)
                items(299) = panel.AddCheckBox(ResourceStrings.Lookup(34292), 1, 2104, 62)
                items(300) = panel.AddCheckBox(ResourceStrings.Lookup(308068), 1, 1450, 62)
                items(180) = panel.AddCheckBox(ResourceStrings.Lookup(742287), 0, 226)
                items(193) = panel.AddCheckBox(ResourceStrings.Lookup(672755), 0, 226)
                items(183) = panel.AddCheckBox(ResourceStrings.Lookup(671982), 0, 226)
                items(12) = panel.AddCheckBox(ResourceStrings.Lookup(742352), 0, 226)
                ' Slot 28 gets id 1483 and a lookup as its fourth argument, as it does in every
                ' other layout here. Only the two lookups change from layout to layout.
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(672817), 0, 1483, ResourceStrings.Lookup(742411))
                panel.Deactivate()
                ' This combo box passes 371 and 1121, as the combo box of layouts 391 to 393 does.
                ' It goes into slot 175 with 60, 205 and 1, where they use slot 46 with 0, 235 and
                ' 3.
                items(175) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(20279), ResourceStrings.Lookup(20279), 371, 1121, "", 60, 205, 1)

                ' This list reuses id 1881 from the list in slot 2 near the top, with 1673 and
                ' then 200, 290 and 95.
                items(24) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(651474), 1, 1881, 1673, "", 200, 290, 95)

                panel.Activate()

                ' These three slot numbers must be stored in scope before LoadEntryValues
                ' reads it. They are the only values put into scope anywhere in this method.
                scope.Slot102 = 92
                scope.Slot104 = 93
                scope.Slot107 = 94
                ' In every layout, LoadEntryValues is followed directly by AddDefaultCheckBox
                ' into slot 90. Layout 390 uses the Warning page kind with scope, layouts 391
                ' to 393 use ScreenIds, and layouts 394, 395 and 399 use Header.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Warning, scope, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(115) = panel.BuildSubHeading(ResourceStrings.Lookup(643427))

                ' The list and the combo box both pass 50 and 0, and end in 240 and 150.
                items(248) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(672873), 1, 733, 1674, "", 50, 0, 240)
                items(191) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742432), ResourceStrings.Lookup(9041), 627, 1504, "", 50, 0, 150)

                ' Only the label in slot 34, at 255, is added between this Deactivate and the next
                ' Activate.
                panel.Deactivate()
                'Miscellaneous
                items(34) = panel.AddLabel(ResourceStrings.Lookup(742479), 255)

                panel.Activate()

                'Other Tables
                'Defaults
                hWizard25 = 35
                ' These three offsets define the columns of the lists below: hWizard25 = 35,
                ' hWizard26 = 35 + 160 = 195 and hWizard27 = 195 + 140 = 335. Each list passes
                ' its column's offset with a matching last argument of 60, 40 or 90
                ' (hWizard16, hWizard17, hWizard18). In every row the first list is added
                ' while active, the second and third follow a Deactivate, and Activate comes
                ' before the next row.
                hWizard26 = hWizard25 + 160
                hWizard27 = hWizard26 + 140
                hWizard16 = 60
                hWizard17 = 40
                hWizard18 = 90
                ' hWizard19 = 1042 fills the fifth AddList argument for the lists in the
                ' middle of the block. The first list passes 3363 in that position and the
                ' last passes 3362.
                hWizard19 = 1042
                ' hWizard20 = 60 is the seventh argument of all nine lists in the block below, so
                ' changing it here changes it for all of them.
                hWizard20 = 60
                ' hWizard33 = 234 is the same value the other layouts pass literally in the
                ' fourth AddList argument.
                hWizard33 = 234

                ' The third AddList argument differs from list to list in this block: 4, 2, 4, 2,
                ' 2, 3, 1, 1, 2 in call order. The other arguments follow the shared column
                ' variables.
                items(140) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                ' This is the only list of the block added directly after the heading in slot 140,
                ' before the first Deactivate. It opens the first row at hWizard25 (35) with
                ' hWizard16 (60).
                items(161) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, hWizard33, 3363, "", hWizard20, hWizard25, hWizard16)
                panel.Deactivate()

                'Defaults
                items(14) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(697560), 2, hWizard33, hWizard19, "", hWizard20, hWizard26, hWizard17)
                items(15) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(703846), 4, hWizard33, hWizard19, "", hWizard20, hWizard27, hWizard18)
                panel.Activate()

                'Defaults
                items(13) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, hWizard33, hWizard19, "", hWizard20, hWizard25, hWizard16)
                panel.Deactivate()

                items(162) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, hWizard33, hWizard19, "", hWizard20, hWizard26, hWizard17)
                items(16) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646604), 3, hWizard33, hWizard19, "", hWizard20, hWizard27, hWizard18)
                panel.Activate()

                'Defaults
                items(176) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565440), 1, hWizard33, hWizard19, "", hWizard20, hWizard25, hWizard16)
                panel.Deactivate()

                items(18) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605377), 1, hWizard33, hWizard19, "", hWizard20, hWizard26, hWizard17)
                items(19) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(742534), 2, hWizard33, 3362, "", hWizard20, hWizard27, hWizard18)
                panel.Activate()

                items(110) = panel.BuildHeading(ResourceStrings.Lookup(742553))
                ' Two groups of three combo boxes share the trailing arguments 1832 and 1657.
                ' The first group sits inside PushState and PopState. The second group is
                ' added after SetControlOffset(180) with the same SetBounds values.
                panel.SetBounds(40, 60)

                ' SetBounds(40, 60) is called before this PushState. It is called again after
                ' PopState and SetControlOffset(180), so both groups of combo boxes follow a
                ' SetBounds call with the same values.
                panel.PushState()

                'Defaults
                items(141) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742580), ResourceStrings.Lookup(742587), 1832, 1657)
                items(142) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742592), ResourceStrings.Lookup(742599), 1832, 1657)
                items(143) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742604), ResourceStrings.Lookup(742611), 1832, 1657)
                panel.PopState()

                ' SetControlOffset(180) is called after PopState, between the two groups. Only the
                ' second group is added while the offset is 180.
                panel.SetControlOffset(180)

                panel.SetBounds(40, 60)
                'Defaults
                items(144) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742616), ResourceStrings.Lookup(742623), 1832, 1657)
                items(145) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742628), ResourceStrings.Lookup(742635), 1832, 1657)
                items(146) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(742640), ResourceStrings.Lookup(742647), 1832, 1657)

                ' The offset is set back to 0 before the heading and text box that follow.
                ' Leaving it at 180 would apply it to them as well.
                panel.SetControlOffset(0)

                items(147) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' This text box receives hWizard24, which still holds the Indent read for the
                ' power values row. Indent is not read again here, so moving this line does not
                ' change the number it gets.
                items(163) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, hWizard24, 80)

                'Advanced
                panel.Add(140, 80)
                ' This section starts after panel.Add(140, 80), one of two panel.Add calls in this
                ' case that pass only two numbers.
                items(108) = panel.BuildHeading(ResourceStrings.Lookup(672978))
                ' Both lists pass 215 last. The first passes 733 and 60, the second 2534 and 155.
                ' Id 733 also appears in the list in slot 248.
                items(194) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(673003), 1, 733, 1675, "", 60, 0, 215)
                items(247) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(673066), 1, 2534, 1676, "", 155, 0, 215)

                'Defaults
                items(103) = panel.AddCheckBox(ResourceStrings.Lookup(320833), 0, 3063)
                ' PushState opens after the heading in slot 137. Its PopState follows the first
                ' row's trailing check box and Activate, so only the first grid row is inside it.
                items(137) = panel.BuildHeading(ResourceStrings.Lookup(321233))
                panel.PushState()

                'CONSTRUCT A UNIFORM GRID BORDER
                hWizard70 = 40
                ' hWizard35 = 310 positions the second row. Its check box passes 310, its option
                ' 310 + 19 = 329, its scatter button 310 + 22 = 332 and its trailing check box 310
                ' + 126 = 436. The label in slot 38 gets 310 + 20 = 330.
                hWizard35 = 310
                hWizard21 = 22
                ' hWizard41 - hWizard21 = 126 - 22 = 104. This matches the gap between the first
                ' row's button at 62 and its fixed check box at 166, so in both rows the button
                ' and the trailing check box are 104 apart.
                hWizard41 = 126
                ' The first row's check box passes no offset. The second row's check box passes
                ' hWizard35.
                items(184) = panel.AddCheckBox(ResourceStrings.Lookup(673109), 1, 1033, ResourceStrings.Lookup(742652))
                ' This option's offset is panel.Indent, read at this call, plus 23. The second
                ' row's option uses the fixed 310 + 19 instead.
                items(60) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(673175), ResourceStrings.Lookup(321292), 135, panel.Indent + 23, 47)
                ' hWizard70 + hWizard21 = 40 + 22 = 62. Changing hWizard70 moves this button and
                ' the third row's 3D button. It also moves the labels in slots 20 and 102, which
                ' receive hWizard70 + 20 = 60.
                items(17) = panel.ScatterPlotButton(hWizard70 + hWizard21)
                panel.Deactivate()
                ' This check box and the second row's share Lookup(321303) and id 1045. This one
                ' uses the fixed 166, the other hWizard35 + hWizard41.
                items(25) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)

                panel.Activate()
                ' PopState closes the PushState opened before the first row. The second row
                ' follows with no PushState of its own.
                panel.PopState()

                'Defaults
                items(298) = panel.AddCheckBox(ResourceStrings.Lookup(673198), 1, 1033, ResourceStrings.Lookup(742661), hWizard35)
                items(70) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(673256), ResourceStrings.Lookup(321292), 135, hWizard35 + 19, 47)
                items(37) = panel.ScatterPlotButton(hWizard35 + hWizard21)
                panel.Deactivate()
                items(39) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, hWizard35 + hWizard41)

                panel.Activate()
                ' BuildItemList(-20) separates the two grid rows from the two labels below. The
                ' same call follows the third row, just before its label.
                items(40) = panel.BuildItemList(-20)

                items(20) = panel.AddLabel(ResourceStrings.Lookup(673279), hWizard70 + 20)
                ' The second label is added between Deactivate and Activate, the same bracket each
                ' grid row uses for its trailing check box.
                panel.Deactivate()

                items(38) = panel.AddLabel(ResourceStrings.Lookup(673338), hWizard35 + 20)
                panel.Activate()

                'Start column #3
                items(148) = panel.BuildHeading(ResourceStrings.Lookup(321541))
                'Defaults
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(673403), 1, 1033, ResourceStrings.Lookup(742670))
                ' The third row repeats the first row's 62 and 60 but uses ScatterPlot3DButton
                ' with the Standard subtype. Its option again receives panel.Indent + 23, with
                ' Indent read at this call.
                items(50) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(673463), ResourceStrings.Lookup(321292), 135, panel.Indent + 23, 47)
                items(48) = panel.ScatterPlot3DButton(hWizard70 + hWizard21, PlotEnums.PlotSubTypes.Standard)
                panel.Deactivate()
                ' This row's trailing check box uses Lookup(321604) and id 3045 instead of the
                ' first two rows' Lookup(321303) and 1045. It keeps the fixed 166.
                items(49) = panel.AddCheckBox(ResourceStrings.Lookup(321604), 0, 3045, 166)
                panel.Activate()

                items(101) = panel.BuildItemList(-20)
                ' This label repeats Lookup(673338) from the label in slot 38, but at hWizard70 +
                ' 20 = 60, the first row's position.
                items(102) = panel.AddLabel(ResourceStrings.Lookup(673338), hWizard70 + 20)

                'Defaults
                panel.Add(150, 140)   'FormSize() = 150, 140
                ' The heading in slot 109 is the first control after panel.Add(150, 140). It opens
                ' the five combo boxes that end this case.
                items(109) = panel.BuildHeading(ResourceStrings.Lookup(673486))

                'Defaults
                items(152) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(673628), ResourceStrings.Lookup(742679), 1818, 1132)
                ' All five combo boxes pass 1132 as their last argument. Each has its own id
                ' (1818, 737, 1370, 738 and 397) and its own text pair. None of them sits between
                ' Deactivate and Activate.
                items(150) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(678154), ResourceStrings.Lookup(330300), 737, 1132)
                items(104) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(319997), 1370, 1132)
                items(151) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(673714), ResourceStrings.Lookup(315302), 738, 1132)
                items(154) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)

            ' Layouts 393, 392 and 391 follow the same sequence and slot numbers. They differ
            ' in the first panel.Add call, the label columns, some lookups and ids, the
            ' AddStandardRow id, and the options added at the end. An edit to one should be
            ' checked against the other two.
            Case Is = 393

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard3 As Integer

                ' Layouts 391 to 399 all take their caption from Lookup(596287), so they share one
                ' caption text.
                caption = ResourceStrings.Lookup(596287)
                upperIndex = 170
                ' With upperIndex = 170 there are 171 slots, 0 to 170. The highest slot
                ' written in this case is 167, so only 168, 169 and 170 remain free above it.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(230, 270, -2, True)   'FormSize() = 230, 270

                ' The row text is three lookups with Lookup(734595) between each pair. Layouts
                ' 392 and 391 build the identical text.
                items(1) = panel.BuildRow(2, 2564, ResourceStrings.Lookup(769082) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769105) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769122), 170)

                ' With hWizard3 = 400 the labels receive 400, then 400 + 85 = 485 twice (at -3
                ' and 17), then 400 + 190 = 590 twice.
                hWizard3 = 400
                items(31) = panel.AddLabel(ResourceStrings.Lookup(766772), hWizard3, -3, 0, 1)
                items(32) = panel.AddLabel(ResourceStrings.Lookup(762143), hWizard3 + 85, -3, 0, 1)
                items(33) = panel.AddLabel(ResourceStrings.Lookup(767334), hWizard3 + 85, 17, 0, 1)
                items(34) = panel.AddLabel(ResourceStrings.Lookup(766795), hWizard3 + 190, -3, 0, 1)
                items(35) = panel.AddLabel(ResourceStrings.Lookup(766810), hWizard3 + 190, 17, 0, 1)

                items(99) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                ' This list passes Lookup(769139) as its list text with 140, where many other
                ' lists here pass "" as the list text.
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 3454, ResourceStrings.Lookup(769139), 140)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                ' The CL range box uses ids 518 and 3455 in all three of layouts 391 to 393. The
                ' same holds for the N_GE3 range box in slot 6, with 309 and 1027.
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 3455)
                items(91) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)
                items(39) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' The two Ratio_GT0 range boxes in slots 4 and 9 use ids 3459 and 3458 here.
                ' Layouts 392 and 391 use 3457 and 3456 there, with different first texts.
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769193), ResourceStrings.Lookup(559404), 1286, 3459)
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769252), ResourceStrings.Lookup(559404), 1286, 3458)
                items(67) = panel.BuildHeading(ResourceStrings.Lookup(704389))
                ' The Prop01 range box uses Lookup(767363) and 3664 here and in layout 392. Layout
                ' 391 passes Lookup(766823) and 3657.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(767363), ResourceStrings.Lookup(559426), 346, 3664)
                items(92) = panel.BuildHeading(ResourceStrings.Lookup(588021))
                ' The OddsRatio tool button takes no argument besides its kind. Slot 144 holds it
                ' in layouts 391 to 393, while layouts 394 to 399 put an option in slot 144.
                items(144) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' The subheadings in slots 101, 105 and 106 pass 570 as a second argument. The
                ' subheadings of layout 390 take only one.
                items(101) = panel.BuildSubHeading(ResourceStrings.Lookup(769323), 570)

                'Variable Selection
                items(36) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(768087), ResourceStrings.Lookup(20279), 444, 3669)
                ' This layout adds a range box in slot 36, id 3669, between the first two
                ' subheadings. Layout 392 has no slot 36, and its second subheading uses
                ' Lookup(767447) instead of Lookup(768158).
                items(105) = panel.BuildSubHeading(ResourceStrings.Lookup(768158), 570)

                ' The Ratio_GT0 range boxes in slots 10, 29 and 30 share 444, with ids 3668, 3661
                ' and 3662, and here pass Lookup(20279) as their second text.
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767020), ResourceStrings.Lookup(20279), 444, 3668)
                items(29) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767516), ResourceStrings.Lookup(20279), 444, 3661)
                items(106) = panel.BuildSubHeading(ResourceStrings.Lookup(767561), 570)

                items(30) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767606), ResourceStrings.Lookup(20279), 444, 3662)
                items(110) = panel.BuildHeading(ResourceStrings.Lookup(767651))
                ' Both Percent range boxes pass 2563 and Lookup(1997) and differ in their id, 3660
                ' and 3663. Layout 391 keeps only the one in slot 143.
                items(143) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(767096), ResourceStrings.Lookup(1997), 2563, 3660)
                items(142) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(767674), ResourceStrings.Lookup(1997), 2563, 3663)

                ' panel.Add(90, 60) is called at this point in layouts 391 to 393. Layouts 394 to
                ' 399 use 185 and 60 here.
                panel.Add(90, 60)   'FormSize() = 90, 60
                items(96) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' Slot 11, like slot 28 below, passes id 1032 and a lookup rather than a number as
                ' its fourth argument. Slots 161 and 47 pass a computed number in that position.
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                ' Checks 161 and 47 receive panel.Indent + 20, read at each call. The same
                ' pair appears with these slots in all six smaller layouts.
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()
                ' This combo box passes Lookup(20279) as both of its texts. It is the only control
                ' between this Deactivate and the Activate.
                items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(20279), ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(97) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' These five lists share 234 and 1040 and differ in text and in their third
                ' argument: 3, 3, 3, 4 and 1. After the next panel.Add the same five texts are
                ' added again with 1041, with third arguments 2, 2, 2, 0 and 2.
                items(20) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 3, 234, 1040)
                items(160) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 3, 234, 1040)
                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 3, 234, 1040)
                items(162) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 4, 234, 1040)
                items(163) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 1, 234, 1040)

                items(98) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' This text box passes TextBox2, an empty second text, 1034, 510, 0 and 80. Layout
                ' 390's text box in slot 163 passes the same 1034 and 510, with hWizard24 in place
                ' of 0.
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                'Setup List Controls
                LabelLayout.AddStandardRow(2569, items, panel, 150)

                ' The AddStandardRow call before this line passes 2569 here, 2568 in layout 392
                ' and 2566 in layout 391, with 150 in all three. This panel.Add(170, 150) then
                ' begins the next part.
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' SetBounds(90, 60) is called before the five lists. In layouts 394 to 399 the
                ' matching call passes 135 or 120, with 60.
                panel.SetBounds(90, 60)

                items(149) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 2, 234, 1041)
                items(164) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 2, 234, 1041)
                items(165) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 2, 234, 1041)
                items(166) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 0, 234, 1041)
                items(21) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 2, 234, 1041)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                'Defaults
                panel.PushState()

                ' SetBounds(115, 140) is called after PushState, so it sits inside the pushed
                ' section with the options that follow. PopState closes that section before
                ' SetRange is called.
                panel.SetBounds(115, 140)
                ' Each option passes ComboBox2 and two lookups only. This layout adds six options
                ' inside PushState, including slots 151 and 167. Layout 392 adds four there and
                ' moves slot 151 below SetRange. Slot 167 appears only in this layout.
                items(150) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(704985), ResourceStrings.Lookup(564702))
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769372), ResourceStrings.Lookup(65129))
                items(151) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(654329), ResourceStrings.Lookup(705024))
                items(167) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(768296), ResourceStrings.Lookup(768327))

                ' After PopState the remaining options follow SetRange(325, 90, 140). Layouts 392
                ' and 391 pass 110 as the middle value instead.
                panel.PopState()

                'Defaults
                panel.SetRange(325, 90, 140)

                ' Five options follow SetRange here, in slots 159, 152, 154, 157 and 156. Layout
                ' 391 adds only 151, 159 and 157 after its SetRange.
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767135), ResourceStrings.Lookup(767164))
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767791), ResourceStrings.Lookup(767820))
                items(154) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767831), ResourceStrings.Lookup(767860))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767175), ResourceStrings.Lookup(767200))
                items(156) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767871), ResourceStrings.Lookup(767896))

            Case Is = 392

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard3 As Integer

                caption = ResourceStrings.Lookup(596287)
                upperIndex = 170
                ' Same 170 bound as layout 393. The highest slot written here is 166.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(220, 270, True) 'Modal(220,270)

                items(1) = panel.BuildRow(2, 2564, ResourceStrings.Lookup(769082) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769105) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769122), 170)

                hWizard3 = 400
                items(31) = panel.AddLabel(ResourceStrings.Lookup(766772), hWizard3, -3, 0, 1)
                items(32) = panel.AddLabel(ResourceStrings.Lookup(762143), hWizard3 + 85, -3, 0, 1)
                items(33) = panel.AddLabel(ResourceStrings.Lookup(767334), hWizard3 + 85, 17, 0, 1)
                items(34) = panel.AddLabel(ResourceStrings.Lookup(766795), hWizard3 + 190, -3, 0, 1)
                items(35) = panel.AddLabel(ResourceStrings.Lookup(766810), hWizard3 + 190, 17, 0, 1)

                items(99) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 3454, ResourceStrings.Lookup(769139), 140)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 3455)
                items(91) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)
                items(39) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                ' This layout's Ratio_GT0 range boxes in slots 4 and 9 pass Lookup(769403) and
                ' Lookup(769460) with ids 3457 and 3456. Layout 391 uses the same values.
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769403), ResourceStrings.Lookup(559404), 1286, 3457)
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769460), ResourceStrings.Lookup(559404), 1286, 3456)
                items(67) = panel.BuildHeading(ResourceStrings.Lookup(704389))
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(767363), ResourceStrings.Lookup(559426), 346, 3664)
                items(92) = panel.BuildHeading(ResourceStrings.Lookup(588021))
                items(144) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                items(101) = panel.BuildSubHeading(ResourceStrings.Lookup(769323), 570)

                ' Here the range box in slot 10 follows the subheading in slot 101 directly.
                ' Layout 393 adds slot 36 and a second subheading first. This one also passes
                ' Lookup(586055) as its second text, not Lookup(20279).
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767020), ResourceStrings.Lookup(586055), 444, 3668)
                ' The subheading in slot 105 comes after slot 10 here and uses Lookup(767447).
                items(105) = panel.BuildSubHeading(ResourceStrings.Lookup(767447), 570)
                items(29) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767516), ResourceStrings.Lookup(20279), 444, 3661)
                items(106) = panel.BuildSubHeading(ResourceStrings.Lookup(767561), 570)
                items(30) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767606), ResourceStrings.Lookup(20279), 444, 3662)
                items(110) = panel.BuildHeading(ResourceStrings.Lookup(767651))
                items(143) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(767096), ResourceStrings.Lookup(1997), 2563, 3660)
                items(142) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(767674), ResourceStrings.Lookup(1997), 2563, 3663)

                panel.Add(90, 60)
                items(96) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()
                items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(20279), ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(97) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                items(20) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 3, 234, 1040)
                items(160) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 3, 234, 1040)
                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 3, 234, 1040)
                items(162) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 4, 234, 1040)
                items(163) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 1, 234, 1040)

                items(98) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                'Setup List Controls
                LabelLayout.AddStandardRow(2568, items, panel, 150)

                panel.Add(170, 150) 'Modal(170,150)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(90, 60)

                items(149) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 2, 234, 1041)
                items(164) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 2, 234, 1041)
                items(165) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 2, 234, 1041)
                items(166) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 0, 234, 1041)
                items(21) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 2, 234, 1041)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                'Defaults
                panel.PushState()

                ' Four options are added inside PushState here, two fewer than layout 393, because
                ' slot 151 moves below SetRange and slot 167 is not added.
                panel.SetBounds(115, 140) 'Modal(115,140)
                items(150) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(704985), ResourceStrings.Lookup(564702))
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769372), ResourceStrings.Lookup(65129))

                panel.PopState()

                'Defaults
                panel.SetRange(325, 110, 140)

                ' Six options follow SetRange(325, 110, 140), starting with slot 151.
                items(151) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(654329), ResourceStrings.Lookup(705024))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767135), ResourceStrings.Lookup(767164))
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767791), ResourceStrings.Lookup(767820))
                items(154) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767831), ResourceStrings.Lookup(767860))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767175), ResourceStrings.Lookup(767200))
                items(156) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767871), ResourceStrings.Lookup(767896))

            Case Is = 391

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard3 As Integer

                caption = ResourceStrings.Lookup(596287)
                upperIndex = 170
                ' Same 170 bound. The highest slot written here is 166, and slot 33 is left
                ' unset in this layout.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(220, 270, True) 'Modal(220,270)

                items(1) = panel.BuildRow(2, 2564, ResourceStrings.Lookup(769082) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769105) & ResourceStrings.Lookup(734595) & ResourceStrings.Lookup(769122), 170)

                ' Here hWizard3 = 485 with a single step of 95. The labels receive 485 and 485
                ' + 95 = 580, each column with a -3 and a 17 entry, and slot 33 is not filled.
                hWizard3 = 485
                items(31) = panel.AddLabel(ResourceStrings.Lookup(766772), hWizard3, -3, 0, 1)
                items(32) = panel.AddLabel(ResourceStrings.Lookup(762143), hWizard3, 17, 0, 1)
                items(34) = panel.AddLabel(ResourceStrings.Lookup(766795), hWizard3 + 95, -3, 0, 1)
                items(35) = panel.AddLabel(ResourceStrings.Lookup(766810), hWizard3 + 95, 17, 0, 1)

                items(99) = panel.BuildHeading(ResourceStrings.Lookup(722523))
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2036, 3454, ResourceStrings.Lookup(769139), 140)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(717370))
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(722708), ResourceStrings.Lookup(619847), 518, 3455)
                items(91) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)
                items(39) = panel.BuildHeading(ResourceStrings.Lookup(676221))
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769403), ResourceStrings.Lookup(559404), 1286, 3457)
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(769460), ResourceStrings.Lookup(559404), 1286, 3456)
                items(67) = panel.BuildHeading(ResourceStrings.Lookup(704389))
                ' This Prop01 range box passes Lookup(766823) and id 3657. Layouts 393 and 392
                ' pass Lookup(767363) and 3664.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(766823), ResourceStrings.Lookup(559426), 346, 3657)
                ' The heading in slot 92 uses Lookup(769529) instead of Lookup(588021). No
                ' subheading in slot 101, 105 or 106 follows it in this layout.
                items(92) = panel.BuildHeading(ResourceStrings.Lookup(769529))
                items(144) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)

                ' Only one Ratio_GT0 range box, in slot 10, follows the OddsRatio button. Slots
                ' 29, 30 and 36 stay unset.
                items(10) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(767020), ResourceStrings.Lookup(20279), 444, 3668)
                ' The heading in slot 110 uses Lookup(769604) and comes before a single Percent
                ' range box in slot 143. Slot 142 stays unset.
                items(110) = panel.BuildHeading(ResourceStrings.Lookup(769604))
                items(143) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(767096), ResourceStrings.Lookup(1997), 2563, 3660)

                panel.Add(90, 60)
                items(96) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()
                items(46) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(20279), ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.ScreenIds, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(97) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                items(20) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 3, 234, 1040)
                items(160) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 3, 234, 1040)
                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 3, 234, 1040)
                items(162) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 4, 234, 1040)
                items(163) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 1, 234, 1040)

                items(98) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                'Setup List Controls
                LabelLayout.AddStandardRow(2566, items, panel, 150)

                panel.Add(170, 150) 'Modal(170,150)
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(90, 60)

                items(149) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 2, 234, 1041)
                items(164) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(698413), 2, 234, 1041)
                items(165) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(654352), 2, 234, 1041)
                items(166) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595666), 0, 234, 1041)
                items(21) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(65129), 2, 234, 1041)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                'Defaults
                panel.PushState()

                ' The same four options as in layout 392 are added inside PushState, with the same
                ' SetBounds values.
                panel.SetBounds(115, 140) 'Modal(115,140)
                items(150) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(704985), ResourceStrings.Lookup(564702))
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769372), ResourceStrings.Lookup(65129))

                panel.PopState()

                'Defaults
                panel.SetRange(325, 110, 140)

                ' Three options follow SetRange(325, 110, 140) here. Slots 152, 154 and 156 are
                ' not added in this layout.
                items(151) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(654329), ResourceStrings.Lookup(705024))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767135), ResourceStrings.Lookup(767164))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(767175), ResourceStrings.Lookup(767200))

            Case Is = 394

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard35 As String
                ' These String locals only hold texts for the String.Concat joins. hWizard36 is
                ' reassigned before the second and the third join, and hWizard38, hWizard43 and
                ' hWizard47 before the third. hWizard37 is read only by the first join.
                Dim hWizard36 As String
                Dim hWizard37 As String
                Dim hWizard38 As String
                Dim hWizard43 As String
                Dim hWizard47 As String
                Dim hWizard103 As String
                Dim hWizard106 As String
                ' parts receives a new array for each join: seven elements for the first two joins
                ' and nine for the third. No element of an earlier join carries over into a later
                ' one.
                Dim parts() As String

                caption = ResourceStrings.Lookup(596287)
                upperIndex = 342
                ' With upperIndex = 342 the array has 343 slots, 0 to 342, and items(342) is
                ' written further down. The bound has no spare room, so a new slot above 342
                ' needs upperIndex raised with it or it raises IndexOutOfRangeException.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(160, 270, True)

                ' hWizard106 first holds Lookup(768340) and goes into the array as its fifth
                ' element. The String.Concat that follows overwrites hWizard106 with the joined
                ' text. The array already holds the earlier value, so the overwrite does not
                ' change the join.
                hWizard106 = ResourceStrings.Lookup(768340)
                hWizard35 = ResourceStrings.Lookup(768371)
                hWizard36 = ResourceStrings.Lookup(768414)
                hWizard37 = ResourceStrings.Lookup(768457)
                ' The four texts are joined in the order hWizard36, hWizard37, hWizard106,
                ' hWizard35. That is not the order in which they were assigned, and it is the join
                ' order that decides the row text.
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard37, ResourceStrings.Lookup(34324), hWizard106, ResourceStrings.Lookup(34324), hWizard35}
                ' String.Concat joins the seven array elements with nothing added between
                ' them, so the only separators in the result are the three joiners placed in
                ' the array.
                hWizard106 = String.Concat(parts)
                ' NormalizeSelection receives the joined text and an empty second argument.
                ' Its result, not the raw join, becomes the row content.
                items(1) = panel.BuildRow(1, 2373, panel.NormalizeSelection((hWizard106), ""), 230)

                ' Most headings in this case go into slots 290 to 305. The heading in slot 19
                ' further down is the exception.
                items(302) = panel.BuildHeading(ResourceStrings.Lookup(686635))
                ' This list passes "" and 110 with ids 446 and 218. Layout 399 keeps 446 but
                ' passes 3670.
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 218, "", 110)
                items(303) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' The Power and Alpha range boxes pass 1286 with 2747 and 311 with 1029,
                ' identically in layouts 394, 395 and 399.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' The second join keeps hWizard36 as its first text, with new values for it,
                ' hWizard38, hWizard43 and hWizard47. That makes four texts and three joiners.
                hWizard36 = ResourceStrings.Lookup(630386)
                hWizard38 = ResourceStrings.Lookup(644130)
                hWizard43 = ResourceStrings.Lookup(644165)
                hWizard47 = ResourceStrings.Lookup(644202)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47}
                hWizard106 = String.Concat(parts)
                ' Lookup(559614) is placed directly in front of the joined text with no joiner in
                ' between. The option text starts with that lookup and runs straight into the
                ' first joined text.
                items(313) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & (hWizard106), 325)
                ' The six range boxes after this option pass 1794 for the NGroup and N_GE3 boxes,
                ' 1795 for the allocation ratio and 1877 for the percent.
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                ' The second group below repeats this box's Lookup(559696) and 1064 and the next
                ' box's Lookup(559703) and 3284. Its allocation ratio takes 3285 instead of 3283,
                ' and its percent 3287 instead of 3289.
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                ' The third join uses five texts and four joiners, so parts has nine elements.
                ' hWizard103 is the fifth text.
                hWizard36 = ResourceStrings.Lookup(630554)
                hWizard38 = ResourceStrings.Lookup(630593)
                hWizard43 = ResourceStrings.Lookup(630622)
                hWizard47 = ResourceStrings.Lookup(630651)
                hWizard103 = ResourceStrings.Lookup(630680)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47, ResourceStrings.Lookup(34324), hWizard103}
                hWizard106 = String.Concat(parts)
                ' Like slot 313, slot 323 gets Lookup(559614) directly in front of its joined
                ' text, with 325 last.
                items(323) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & (hWizard106), 325)
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' This list passes 2372 and 609, with Lookup(768496) as its list text. Layout 395
                ' passes 610 and Lookup(768884) in the same slot.
                items(31) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2372, 609, ResourceStrings.Lookup(768496), 110)
                items(295) = panel.BuildSubHeading(ResourceStrings.Lookup(88284))
                ' Slots 2 and 5 are each followed by an option between Deactivate and Activate.
                ' That option's second text repeats the range box's first text, Lookup(684545) and
                ' Lookup(631304). Slot 3 has no such option.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(684545), ResourceStrings.Lookup(20279), 1772, 2156)
                panel.Deactivate()
                items(326) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(682091), ResourceStrings.Lookup(684545), 110)
                panel.Activate()
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(684575), ResourceStrings.Lookup(1976), 1773, 2157)
                items(297) = panel.BuildSubHeading(ResourceStrings.Lookup(768583))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(20279), 1793, 2155)
                panel.Deactivate()
                items(325) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(768622), ResourceStrings.Lookup(631304), 110)
                panel.Activate()
                ' The subheading in slot 305 uses Lookup(549505). Layout 395 uses Lookup(656753)
                ' and follows it with two SD range boxes instead of one.
                items(305) = panel.BuildSubHeading(ResourceStrings.Lookup(549505))
                items(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                ' This SD range box passes 1773 and 3274. The same 1773 is passed by the Unbounded
                ' range box in slot 3.
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(20279), 1773, 3274)

                ' panel.Add(185, 60) begins the check box part. Layouts 391 to 393 pass 90 and 60
                ' at this point.
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' Slot 28's fourth argument is Lookup(647440) in layouts 394, 395 and 399. Layouts
                ' 391 to 393 pass Lookup(599391).
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                ' Slot 144 holds an option with Lookup(599402), "", 0 and 205. It sits in the same
                ' Deactivate and Activate bracket that layouts 391 to 393 use for their combo box
                ' in slot 46.
                items(144) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                ' This overload takes the Header page kind and no scope.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                'Attributes To Skip
                panel.SetBounds(135, 60)
                ' The seven options each pair a first text with a second text. Lookup(630876) and
                ' Lookup(563990) repeat as first texts, so the slot and the second text tell those
                ' options apart. Slot 342 is the highest index in the array for this case.
                items(342) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                items(20) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                items(308) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                items(22) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(768668))
                items(309) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(255415))
                items(145) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                items(331) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(564555))

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' Here slot 13 is an AddOption with TextBox2, 510, 0 and 80. Layouts 391 to 393
                ' and 399 fill slot 13 with AddTextBox, an empty text and 1034.
                items(13) = panel.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' AddRowWithOptions passes 1822 here, 1851 in layout 395 and 2571 in layout 399,
                ' each time with 150 and the Setup label style.
                LabelLayout.AddRowWithOptions(1822, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                ' This panel.Add(170, 150) passes True. Layouts 391 to 393 call panel.Add(170,
                ' 150) without it.
                panel.Add(170, 150, True)
                items(290) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' SetBounds(135, 60) is called again after panel.Add, with the same values as the
                ' call before slot 342.
                panel.SetBounds(135, 60)
                items(21) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(768985), ResourceStrings.Lookup(559391))
                items(310) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                items(311) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(768668))
                items(312) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(255415))
                items(339) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                items(340) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' Five options are added inside PushState and PopState with SetBounds(70,
                ' 140). The rest follow SetRange(300, 60, 140).
                panel.PushState()
                panel.SetBounds(70, 140)
                items(336) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()

                ' After PopState the remaining options follow SetRange(300, 60, 140). Slot 151 is
                ' the only one added between Deactivate and Activate.
                panel.SetRange(300, 60, 140)
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                ' The second texts of slots 153 and 160 are Lookup(631309) and Lookup(631304).
                ' These are the first texts of the SD range box in slot 4 and of the Unbounded
                ' range box in slot 5.
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684607), ResourceStrings.Lookup(631309))
                items(160) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(768705), ResourceStrings.Lookup(631304))
                panel.Deactivate()
                ' Slots 151 and 152 take Lookup(684545) and Lookup(684575) as their second texts.
                ' These are the first texts of the Unbounded range boxes in slots 2 and 3.
                items(151) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684522), ResourceStrings.Lookup(684545))
                panel.Activate()
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684552), ResourceStrings.Lookup(684575))

            Case Is = 395

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard35 As String
                Dim hWizard36 As String
                Dim hWizard37 As String
                Dim hWizard38 As String
                Dim hWizard43 As String
                Dim hWizard47 As String
                Dim hWizard103 As String
                Dim hWizard106 As String
                Dim parts() As String

                caption = ResourceStrings.Lookup(596287)
                upperIndex = 342
                ' Same bound as layout 394. items(342) is again the top slot used, so there is
                ' no headroom.
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(160, 270, True)

                ' The first join uses Lookup(768728) to Lookup(768845) instead of layout 394's
                ' texts, in the same order: hWizard36, hWizard37, hWizard106, hWizard35.
                hWizard106 = ResourceStrings.Lookup(768728)
                hWizard35 = ResourceStrings.Lookup(768759)
                hWizard36 = ResourceStrings.Lookup(768802)
                hWizard37 = ResourceStrings.Lookup(768845)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard37, ResourceStrings.Lookup(34324), hWizard106, ResourceStrings.Lookup(34324), hWizard35}
                hWizard106 = String.Concat(parts)
                items(1) = panel.BuildRow(1, 2373, panel.NormalizeSelection((hWizard106), ""), 230)

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(686635))
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 218, "", 110)
                ' These two headings go into slots 291 and 295, where layout 394 uses 303 and 304.
                ' Because 295 is taken, the Lookup(88284) subheading that layout 394 stores in 295
                ' goes into slot 298 here.
                items(291) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                items(295) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' From here to the percent range box in slot 328, the second and third joins and
                ' the range boxes are the same as in layout 394.
                hWizard36 = ResourceStrings.Lookup(630386)
                hWizard38 = ResourceStrings.Lookup(644130)
                hWizard43 = ResourceStrings.Lookup(644165)
                hWizard47 = ResourceStrings.Lookup(644202)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47}
                hWizard106 = String.Concat(parts)
                items(313) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & (hWizard106), 325)
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                hWizard36 = ResourceStrings.Lookup(630554)
                hWizard38 = ResourceStrings.Lookup(630593)
                hWizard43 = ResourceStrings.Lookup(630622)
                hWizard47 = ResourceStrings.Lookup(630651)
                hWizard103 = ResourceStrings.Lookup(630680)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47, ResourceStrings.Lookup(34324), hWizard103}
                hWizard106 = String.Concat(parts)
                items(323) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & (hWizard106), 325)
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' This list passes 610 and Lookup(768884). Layout 394 passes 609 and
                ' Lookup(768496) in slot 31.
                items(31) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2372, 610, ResourceStrings.Lookup(768884), 110)
                items(298) = panel.BuildSubHeading(ResourceStrings.Lookup(88284))
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(684545), ResourceStrings.Lookup(20279), 1772, 2156)
                panel.Deactivate()
                ' This option passes 105 where the same call in layout 394 passes 110.
                items(326) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(682091), ResourceStrings.Lookup(684545), 105)
                panel.Activate()
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(684575), ResourceStrings.Lookup(1976), 1773, 2157)
                items(297) = panel.BuildSubHeading(ResourceStrings.Lookup(768583))
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.Unbounded, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(20279), 1793, 2155)
                panel.Deactivate()
                items(325) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(768622), ResourceStrings.Lookup(631304), 110)
                panel.Activate()
                ' The subheading uses Lookup(656753). It is followed by two SD range boxes, in
                ' slots 4 and 112, with Lookup(768971) and Lookup(768978) and ids 3278 and 3279.
                ' Layout 394 has a single one with 3274.
                items(305) = panel.BuildSubHeading(ResourceStrings.Lookup(656753))
                items(123) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(768971), ResourceStrings.Lookup(20279), 1773, 3278)
                ' Lookup(768971) and Lookup(768978) reappear as the second texts of the options in
                ' slots 153 and 154 after SetRange.
                items(112) = panel.AddRangeBox(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(768978), ResourceStrings.Lookup(20279), 1773, 3279)

                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                items(144) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                'Attributes To Skip
                panel.SetBounds(135, 60)
                items(342) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))
                items(20) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                items(308) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                items(22) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(768668))
                ' Slots 309 and 331 take Lookup(656983) and Lookup(630897) as their second texts,
                ' where layout 394 uses Lookup(255415) and Lookup(564555). Slot 312 in the next
                ' group uses Lookup(656983) as well.
                items(309) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(656983))
                items(145) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                items(331) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                items(13) = panel.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                LabelLayout.AddRowWithOptions(1851, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                panel.Add(170, 150, True)
                items(290) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(135, 60)
                items(21) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(768985), ResourceStrings.Lookup(559391))
                items(310) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                items(311) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(768668))
                items(312) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(656983))
                items(339) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                items(340) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' Six options are added inside PushState here, one more than in layout 394,
                ' because slot 155 is added before PopState instead of after SetRange.
                panel.PushState()
                panel.SetBounds(70, 140)
                items(336) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                panel.PopState()

                panel.SetRange(300, 60, 140)
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                ' These two options carry the SD range box texts as their second texts. Among
                ' layouts 394, 395 and 399, slot 154 is filled only in this one.
                items(153) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769006), ResourceStrings.Lookup(768971))
                items(154) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769029), ResourceStrings.Lookup(768978))
                items(160) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(768705), ResourceStrings.Lookup(631304))
                panel.Deactivate()
                items(151) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684522), ResourceStrings.Lookup(684545))
                panel.Activate()
                items(152) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(684552), ResourceStrings.Lookup(684575))

            Case Is = 399

                'Local-variable declarations
                '---------------------------------------------------------------------------
                Dim hWizard35 As String
                Dim hWizard36 As String
                Dim hWizard37 As String
                Dim hWizard38 As String
                Dim hWizard43 As String
                Dim hWizard47 As String
                Dim hWizard103 As String
                Dim hWizard106 As String
                Dim parts() As String

                caption = ResourceStrings.Lookup(596287)
                ' Layout 399 keeps the 342 bound. Its highest slot, 342, is filled again, this
                ' time by a list rather than an option.
                upperIndex = 342
                ReDim items(upperIndex)

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(155, 270, True)    '(155, 270)

                hWizard106 = ResourceStrings.Lookup(769625)
                hWizard35 = ResourceStrings.Lookup(769652)
                hWizard36 = ResourceStrings.Lookup(769687)
                hWizard37 = ResourceStrings.Lookup(769722)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard37, ResourceStrings.Lookup(34324), hWizard106, ResourceStrings.Lookup(34324), hWizard35}
                hWizard106 = String.Concat(parts)
                ' BuildRow passes 2570 and 120. Layouts 394 and 395 pass 2373 and 230.
                items(1) = panel.BuildRow(1, 2570, panel.NormalizeSelection((hWizard106), ""), 120)

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(686635))
                ' This list passes id 3670 where layouts 394 and 395 pass 218.
                items(7) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 3670, "", 110)
                items(303) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                items(304) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                hWizard36 = ResourceStrings.Lookup(630386)
                hWizard38 = ResourceStrings.Lookup(644130)
                hWizard43 = ResourceStrings.Lookup(644165)
                hWizard47 = ResourceStrings.Lookup(644202)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47}
                hWizard106 = String.Concat(parts)
                ' Here slot 313 is an AddList with 1781 and 3261, and the joined text is its list
                ' text without the Lookup(559614) prefix. Layouts 394 and 395 add that prefix to
                ' their option in slot 313. Slot 323 below keeps the prefix.
                items(313) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(652750), 0, 1781, 3261, hWizard106, 325)
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)
                hWizard36 = ResourceStrings.Lookup(630554)
                hWizard38 = ResourceStrings.Lookup(630593)
                hWizard43 = ResourceStrings.Lookup(630622)
                hWizard47 = ResourceStrings.Lookup(630651)
                hWizard103 = ResourceStrings.Lookup(630680)
                parts = New String() {hWizard36, ResourceStrings.Lookup(34324), hWizard38, ResourceStrings.Lookup(34324), hWizard43, ResourceStrings.Lookup(34324), hWizard47, ResourceStrings.Lookup(34324), hWizard103}
                hWizard106 = String.Concat(parts)
                items(323) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & (hWizard106), 325)
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' A CohenD range box in slot 5 appears where layouts 394 and 395 have the list in
                ' slot 31, the Unbounded range boxes and the SD group. Its first text,
                ' Lookup(769753), is repeated as the second text of the option in slot 325 and of
                ' the option in slot 160 after SetRange.
                items(5) = panel.AddRangeBox(PASS_15.Enums._RangeType.CohenD, ResourceStrings.Lookup(769753), ResourceStrings.Lookup(323996), 1793, 3671)
                panel.Deactivate()
                items(325) = panel.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(769758), ResourceStrings.Lookup(769753), 110)
                panel.Activate()
                ' The label in slot 32 is added after Activate and before the next panel.Add.
                ' Layouts 391 to 393 also use slot 32 for a label.
                items(32) = panel.AddLabel(ResourceStrings.Lookup(769779))

                'Modal Variables
                '---------------------------------------------------------------------------
                panel.Add(185, 60)
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' Slot 11 passes Lookup(768643) here, where layouts 391 to 395 pass
                ' Lookup(611309).
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(768643))
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(647440))
                panel.Deactivate()
                items(144) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                items(90) = panel.AddDefaultCheckBox()
                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                'Attributes To Skip
                panel.SetBounds(120, 60)
                ' Six AddList calls with 234 and 3275 stand where layout 394 adds seven options.
                ' Their texts match those options' second texts, except that slot 22 uses
                ' Lookup(646604) and slot 309 is not added.
                items(342) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630930), 2, 234, 3275)
                items(20) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 3275)
                items(308) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 3275)
                items(22) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646604), 2, 234, 3275)
                items(145) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564499), 2, 234, 3275)
                items(331) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564555), 1, 234, 3275)

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' Slot 13 is an AddTextBox here, as in layouts 391 to 393, not the AddOption of
                ' layouts 394 and 395.
                items(13) = panel.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)

                LabelLayout.AddRowWithOptions(2571, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)

                panel.Add(170, 150, True)
                items(290) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                panel.SetBounds(120, 60)
                ' Five lists with 234 and 3276 follow. Slot 312 is not added in this layout.
                items(21) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 3276)
                items(310) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 3276)
                items(311) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(646604), 2, 234, 3276)
                items(339) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564499), 1, 234, 3276)
                items(340) = panel.AddList(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564555), 0, 234, 3276)

                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' The five options inside PushState and their SetBounds(70, 140) match layout 394.
                panel.PushState()
                panel.SetBounds(70, 140)
                items(336) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                items(157) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                items(158) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                items(337) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                items(338) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()

                ' Three options follow SetRange(300, 60, 140). Slots 151, 152, 153 and 154 are not
                ' added here, and slot 160 takes Lookup(769824) with the CohenD text
                ' Lookup(769753).
                panel.SetRange(300, 60, 140)
                items(155) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                items(159) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                items(160) = panel.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(769824), ResourceStrings.Lookup(769753))

        End Select
    End Sub

#End Region

End Module
