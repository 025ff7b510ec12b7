''' <summary>
''' Builds one of several near-identical input layouts, chosen by procedureId. It calls the panel's
''' builder methods in a fixed order and stores each returned entry in a fixed slot of items. The
''' outer Select has four groups: 359 alone, then 223 to 225, 220 to 222 and 226 to 228. Each group
''' sets title and lastIndex, re-creates items at that size, and then walks the same sections, with
''' nested Selects on procedureId supplying the per-variant controls and ids. Two shared routines,
''' LabelLayout.LoadEntryValues and LabelLayout.AddRowWithOptions, get the partly filled items array
''' and the same panel partway through each group, so any slot they may read must be assigned before
''' them. The panel also carries state from call to call: Indent is read when an argument is
''' evaluated, Deactivate and Activate are paired around single controls, and PushState and PopState
''' bracket the second-page combos.
''' </summary>
Module LayoutBuilder8
    ''' <summary>
    ''' Builds the layout for the procedure variant in procedureId. It returns the title in title,
    ''' the highest slot index in lastIndex and the entries in items, and it adds the controls through
    ''' panel. The items array is indexed by fixed slot numbers. Most slots hold the same kind of entry in
    ''' every variant, but slot 7, slots 179 to 182 and slots 343 to 345 change role between
    ''' branches, so check every branch before reusing a slot.
    ''' </summary>
    Public Sub BuildLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items As String(), ByRef panel As LabelLayout.PanelState)
        ' little template for Single Comparison of 2 Proportions

        Dim TextBox, t1, t2, t3, t4, t5 As String

        ' There is no Case Else. For any other procedureId, no branch runs: title, lastIndex
        ' and items come back exactly as the caller passed them, and nothing is added to panel.
        Select Case procedureId
            ' This is the only single-variant group, and it has no nested Select. Compared with
            ' the other groups, it tops out at slot 342. It keeps label titles in slots 173, 180,
            ' 181 and 183 and a plain label in 182. It puts the Indent-based options checkbox in
            ' slot 176 instead of 179 and adds a seventh checkbox in slot 5. procedureId is passed
            ' ByRef, but this routine only reads it.
            Case 359
                ' Every branch sets title to the same looked-up text. Only lastIndex and the
                ' controls differ between variants.
                title = ResourceStrings.Lookup(633188)
                ' 1/1/05
                lastIndex = 342

                ' ReDim items(342) gives 343 entries, indexes 0 to 342. The highest slot written
                ' in this branch is 342, the last list in the data-at-end block, so it fits with
                ' nothing to spare. A new slot above 342 needs lastIndex raised first, or the
                ' assignment throws IndexOutOfRangeException. Without Preserve, ReDim drops
                ' whatever array the caller passed and every slot starts as Nothing. Because items
                ' is ByRef, the caller receives the new array.
                ReDim items(lastIndex)

                ' This is the first call on panel in this branch, made before any entry is
                ' created. The four-argument form with a negative third value appears here and in
                ' variant 226. The other variants use the three-argument form.
                panel.Add(195, 270, -1, True)

                ' The three pieces are looked up into t2, t5 and t4 and joined in that order, not
                ' in the numeric order of the variable names. With pieces A, B and C, and the key
                ' 34324 text written S, TextBox becomes A S B S C.
                t2 = ResourceStrings.Lookup(663966)
                t5 = ResourceStrings.Lookup(664017)
                t4 = ResourceStrings.Lookup(664062)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4

                ' NormalizeSelection receives the joined text and an empty second argument, and
                ' its result becomes the third argument of BuildRow. The ids 2335 and 205 belong
                ' to 359 only. The other groups pass 1976, 1980 or 1981 and then 180 or 150 in the
                ' same positions.
                items(1) = panel.BuildRow(1, 2335, panel.NormalizeSelection(TextBox, ""), 205)

                '  tText, textno, x_pos, y_pos, lcase?
                items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                ' Slots 88 and 89 come from identical calls except for the text and the third
                ' argument: -3 for slot 88 and 17 for slot 89. Only this branch labels slot 89
                ' with key 585514; every other group uses 587056.
                items(89) = panel.AddLabel(ResourceStrings.Lookup(585514), 550, 17, 0, 1)

                '  tText  ID#, x_gap, y_gap
                items(218) = panel.BuildHeading(ResourceStrings.Lookup(653334))

                ' Slot 30 is built with the same arguments in every group except the last one.
                ' That argument is 180 here and in 223 to 228, but 190 in 220 to 222.
                items(30) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653369), 1, 2310, 3169, ResourceStrings.Lookup(664103), 180)
                ' Sub-heading 304 comes before the three controls in slots 170, 174 and 175, which
                ' all end with the same trailing pair, 0 and 280.
                items(304) = panel.BuildSubHeading(ResourceStrings.Lookup(664146))
                ' AddComboControl takes two numeric ids and an empty text before its trailing
                ' numbers, unlike the AddControl calls on the next two lines. The argument lists
                ' of the two methods do not line up position for position.
                items(170) = panel.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664203), ResourceStrings.Lookup(2041), 2325, 3170, "", 110, 0, 280)
                items(174) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664288), ResourceStrings.Lookup(650131), 170, 0, 280)
                items(175) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664311), ResourceStrings.Lookup(586779), 110, 0, 280)

                ' Heading 294 opens the block whose slot 7 varies most between groups. Slot 7 is a
                ' bound list here, a plain list in 223 to 225, and a bound list with per-variant
                ' ids in 220 to 222. In 226 to 228 it is not set in this block at all.
                items(294) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                '
                ' INPUT_FM.F1
                '
                ' text for continuous var List1
                items(7) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 3168, "", 110)

                ' Slot 143 ends with 180 here. Every other group passes 230 in that position and
                ' picks the first text per variant.
                items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664342), ResourceStrings.Lookup(559172), 180)  'LABEL_1
                ' Headings 38 and 292 are assigned before the power and alpha range boxes. Slot 9
                ' is written after slot 292 even though it has a lower index, because slots are
                ' fixed positions, not creation order.
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360)) 'BOX_12
                ' Slot 9 is identical in all groups. Slot 8 passes key 559426 as its second text
                ' here and in 226 to 228, but 601709 in 220 to 225.
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747) 'Text16
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029) 'Text9
                ' Heading 293 heads the first list and the range boxes that follow it, slots 313
                ' through 330 below.
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' t2 to t5 are reused here, so the TextBox built for slot 1 is overwritten. Slot 1
                ' has already consumed it by this point.
                t2 = ResourceStrings.Lookup(649825)
                t5 = ResourceStrings.Lookup(649870)
                t4 = ResourceStrings.Lookup(644165)
                t3 = ResourceStrings.Lookup(649901)
                ' This join uses four pieces, t2, t5, t4 and t3 in that order, with the key 34324
                ' text inserted between each pair: three insertions in all.
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3
                ' Slot 313's second text is key 559614 placed directly in front of the joined
                ' TextBox, with nothing added between them.
                items(313) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text9

                ' Slots 6, 317, 117, 4, 329 and 330 follow the first list. Slots 317 and 117
                ' reappear below as 320 and 321 with identical arguments. The allocation and
                ' percent boxes change only their last id: 3283 becomes 3285 and 3289 becomes
                ' 3287.
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282) 'Carr_Box 1
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283) 'Ratio_Alloc
                ' Slot 329 is the only N_GE3 range box. Neither it nor slot 6 has a counterpart
                ' after the second list.
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288) 'NA0_GE3 for FOBs
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289) 'Percent

                ' text for continuous var 2 List2
                t2 = ResourceStrings.Lookup(630554)
                ' Five pieces go into the second list's text: t2, t5, t4, t3 and t1, in that
                ' order. t1 is set only for this join.
                t5 = ResourceStrings.Lookup(630593)
                t4 = ResourceStrings.Lookup(630622)
                t3 = ResourceStrings.Lookup(630651)
                t1 = ResourceStrings.Lookup(630680)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3 & ResourceStrings.Lookup(34324) & t1

                ' Slot 323 follows the slot 313 pattern: key 559614 placed in front of the joined
                ' text, with 325 as the last argument.
                items(323) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text10
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285) 'Ratio_Alloc
                ' Percent box 328 uses id 3287, two below slot 330's 3289. It closes the range
                ' boxes that follow the second list.
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287) 'Percent

                '  Text Box:  T,A,B
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(559948))

                '
                ' Tools
                '
                items(164) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio) ' Set to odds ratio

                ' Slot 31 is a bound list whose third argument is 0, where slots 30 and 7 pass 1.
                ' The ids 2326 and 3173 belong to 359 only. Variants 223, 220 and 226 use 2333
                ' with 3183, 3188 or 3194.
                items(31) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2326, 3173, ResourceStrings.Lookup(664363), 110)
                ' Slot 3 is a Prop01 range box. Its label text, key 585829, is reused as the
                ' second text of the list in slot 326 just below.
                items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(585829), ResourceStrings.Lookup(622847), 835, 3174)
                '
                ' IF ..:
                '
                panel.Deactivate()
                ' Each Deactivate, AddControl, Activate triple in this section follows one range
                ' box and takes that box's label text as its own second text. The pairs are 3 with
                ' 326, 118 with 327, 123 with 332 and 128 with 333. A new range box of this kind
                ' needs its matching list inside a new pair.
                items(326) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618666), ResourceStrings.Lookup(585829), 110)

                ' Activate follows the single control directly, so slot 326 is the only entry
                ' created between this Deactivate and Activate.
                panel.Activate()

                ' 1/3/2005
                items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5_NE0, ResourceStrings.Lookup(585891), ResourceStrings.Lookup(559426), 493, 1958)
                panel.Deactivate()
                ' Second text key 585891 is the same text used as slot 118's label, which ties
                ' this list to the range box above it.
                items(327) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618362), ResourceStrings.Lookup(585891), 110)
                panel.Activate()

                '
                ' 1/18/05
                items(123) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(585946), ResourceStrings.Lookup(589403), 444, 1959)
                panel.Deactivate()
                ' The same pairing holds for slot 123: its label key 585946 becomes this list's
                ' second text.
                items(332) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618917), ResourceStrings.Lookup(585946), 110)
                panel.Activate()

                ' 1/19/2005 duplicated
                items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(585998), ResourceStrings.Lookup(589520), 444, 1960)
                panel.Deactivate()
                ' Slot 128 has the same Ratio_NE1 kind and first id 444 as slot 123, but a
                ' different label. Slot 333 pairs with it through key 585998.
                items(333) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664741), ResourceStrings.Lookup(585998), 110)
                panel.Activate()

                ' Slot 2 ends with id 3179 here. All other groups build it after sub-heading 343
                ' (344 in 226 to 228) with id 3187.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 336, 3179)

                ' BuildItemList receives 5 here, as in variant 225. Variants 220 to 224 pass 10,
                ' and 226 to 228 do not call it, so slot 40 stays Nothing there.
                items(40) = panel.BuildItemList(5)

                '  tText:  ID#, x_pos, y_pos, textlength, length index to use this text
                items(180) = panel.AddLabelTitle(ResourceStrings.Lookup(586111))
                ' Slot 180 holds a label title only in this branch; variant 227 stores a range box
                ' in the same slot. The order here writes 180 before 173.
                items(173) = panel.AddLabelTitle(ResourceStrings.Lookup(586212))
                ' Slot 181 is a label title here but a range box in variant 228.
                items(181) = panel.AddLabelTitle(ResourceStrings.Lookup(586303))
                ' Only this branch writes slot 183. Slot 182, set next, is a plain label here and
                ' an options checkbox in 226 to 228.
                items(183) = panel.AddLabelTitle(ResourceStrings.Lookup(586394))

                '  tText, textno, x_gap, y_gap, lcase?
                items(182) = panel.AddLabel(ResourceStrings.Lookup(586540))

                ' Options line
                panel.Add(180, 60, True)

                ' Heading 297 starts the options checkboxes. AddCheckBox is called in three forms:
                ' with a looked-up fourth argument, with panel.Indent + 20, or with no fourth
                ' argument.
                items(297) = panel.BuildHeading(ResourceStrings.Lookup(563484)) ' OPTIONS
                ' Slot 11's fourth argument is key 654160 here. Groups 220 to 225 use 605624, and
                ' 226 to 228 use 666396.
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(654160))
                ' Indent is read when this call is made, so the value passed is whatever the
                ' preceding calls left in Indent plus 20. For example, if Indent stood at 40 the
                ' argument would be 60. Moving this line before or after another call on panel
                ' can change the result.
                items(176) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                ' Indent is read again here, after the slot 176 checkbox has been added. If that
                ' call changes Indent, the two arguments differ.
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' Slots 14 and 142 pass 0 as the second argument, where the surrounding checkboxes
                ' pass 1.
                items(14) = panel.AddCheckBox(ResourceStrings.Lookup(654177), 0, 1032)
                ' Only this branch gives slot 142 a fourth argument, key 608427. The other groups
                ' call the three-argument form.
                items(142) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 0, 1032, ResourceStrings.Lookup(608427))
                ' Slot 5 exists only in this branch, as an extra Indent-based checkbox. Every
                ' other group leaves slot 5 unwritten, so it stays Nothing.
                items(5) = panel.AddCheckBox(ResourceStrings.Lookup(664764), 1, 1961, panel.Indent + 20)
                ' Slot 28 ends the checkbox run and has the same arguments in every group.
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                ' Slot 112 is the one combo created between Deactivate and Activate in the options
                ' section. Its text is empty and its trailing pair is 0 and 205 in every group.
                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' This reads the items array as filled so far. Slot 90 and every slot set after
                ' this line are still Nothing when it runs, so anything it needs must be assigned
                ' above it.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                'Text Options
                items(90) = panel.AddDefaultCheckBox()

                ' Heading 301 starts the data-at-end lists. The second texts of slots 20 and 308
                ' keep the same keys in every group. Slot 22's second text is 619122 except in 226
                ' to 228, and the first texts vary by group.
                items(301) = panel.BuildHeading(ResourceStrings.Lookup(563854)) 'BOXA18 -- Data At End:
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391)) 'POWER
                ' Slots 308 and 22 share first text key 619101 in this branch only.
                items(308) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619101), ResourceStrings.Lookup(559413)) 'ALPHA
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619101), ResourceStrings.Lookup(619122)) 'ADJ_ALPHA
                '46 -- Comparisons:
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(664821)) '144 ' Adjust_Box
                ' In this branch slot 145 is a data-at-end list. In variants 223, 220 and 226 the
                ' same slot is a Prop01 range box, and those groups keep this list, with the same
                ' keys, in slot 344 (345 in 226 to 228).
                items(145) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499)) '187 -- PROP01_LIST
                ' 48 -- Average:
                items(331) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897)) '347
                ' Slot 342 is the highest index in this branch and is written with the same
                ' arguments in every group.
                items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930)) '242 ' %DIFF_ll 1 ?

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(564143))   ' text BOX A22 in INPUT_FM.F1 --- B4 Proportions
                ' Text box 13 ends with 510, 0 and 80 in every group, and its two text keys are
                ' shared as well.
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80) 'B4TEXT1

                ' A new ControlIds is created on each call, with Slot54 set to 56 and Slot55 to
                ' 57. Every group passes these same values to AddRowWithOptions.
                Dim aaz As New LabelLayout.ControlIds
                aaz.Slot54 = 56
                aaz.Slot55 = 57
                ' The items array is passed after slot 13 is set, so that entry and everything above it are
                ' already in place when this runs.
                LabelLayout.AddRowWithOptions(2334,
                    aaz, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                ' Add(170, 150) follows the row call in every group, before heading 299.
                panel.Add(170, 150)
                items(299) = panel.BuildHeading(ResourceStrings.Lookup(617222))   ' text BOXA23 in INPUT_FM.F1

                ' Slot 10 is a three-argument checkbox with 0 and 1033, the same in all groups.
                items(10) = panel.AddCheckBox(ResourceStrings.Lookup(654284), 0, 1033)

                ' ScatterPlotButton takes no arguments. Its result goes to slot 54 just before the
                ' checkbox in slot 55.
                items(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                ' Slot 55 is the only checkbox wrapped in Deactivate and Activate, and the only
                ' one whose fourth argument is the literal 166.
                items(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166) ' Text plots
                panel.Activate()

                ' Data At:
                ' 5/14/2004 decide to drop tool button
                panel.Add(117, 60)

                ' RESULTS line
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322)) 'BOXB00   Data At:
                ' The results block reuses the power and alpha second texts of the data-at-end
                ' block, keys 559391 and 559413. It stores them in slots 21 and 310 instead of 20
                ' and 308.
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391)) 'RES_POWER
                items(310) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413)) 'RES_ALPHA1
                items(311) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(615465)) 'RES_ADJ_ALPHA
                ' Slot 312 reuses first text key 564405, which it shares with slots 21 and 311.
                items(312) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(664868))

                ' Slot 339's second text, key 564499, is the same text as the data-at-end list in
                ' slot 145 here, and in slot 344 or 345 in the other groups.
                items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499)) 'RES_PROP01_LIST
                items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555)) 'RES_AVG
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))  ' text BOXB03 in INPUT_FM.F1
                ' PushState and PopState bracket SetBounds and the seven combos in slots 157, 155,
                ' 336, 153, 154, 337 and 338. A new combo for this section belongs between them,
                ' and each PushState needs its PopState.
                panel.PushState() ' Input form

                ' SetBounds gets 75 and 140 here; the other three groups pass 70 and 140.
                panel.SetBounds(75, 140) ' HAS tOPTIONS ON FIRST
                ' Five of these seven combos take as their second text the label keys of range
                ' boxes 9, 8, 317, 117 and 4 (559391, 559413, 559696, 559703, 559710). Slots 336
                ' and 338 use their own keys.
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391)) 'PROP_DIFF_Page2_POWER   Data At:
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413)) 'PROP_DIFF_Page2_alpha1
                items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) 'PROP_DIFF_Page2_col
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696)) 'PROP_DIFF_Page2_n1
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703)) 'PROP_DIFF_Page2_nl2
                items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710)) 'PROP_DIFF_Page2_r
                items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'PROP_DIFF_Page2_se

                ' PopState comes right after slot 338 and before SetRange, so SetRange is called
                ' only after the bracketed section is closed.
                panel.PopState() ' for twofb form

                ' SetRange gets 300, 45 and 140 here. Groups 220 to 225 pass 310, 60 and 140, and
                ' 226 to 228 pass 325, 60 and 140.
                panel.SetRange(300, 45, 140)

                ' This branch fills slots 151, 156, 158, 159 and 152. Only 359 writes slot 156;
                ' the other groups start this run with slot 150.
                items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586910), ResourceStrings.Lookup(94125)) 'RES_PROP01_1
                items(156) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586933), ResourceStrings.Lookup(586958))
                items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586965), ResourceStrings.Lookup(586990)) 'RES_PROP01_6
                items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586997), ResourceStrings.Lookup(587024)) 'RES_PROP01_7
                ' Slot 152 closes every group with the same arguments, keys 587033 and 94132.
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132)) 'AVERAGE_1

            ' Variants 223, 224 and 225 share one layout and differ only inside the nested Selects
            ' on procedureId. Any step placed outside those Selects runs for all three.
            Case 223, 224, 225
                title = ResourceStrings.Lookup(633188)
                lastIndex = 350
                ' ReDim items(350) gives 351 entries, indexes 0 to 350. The highest slot written
                ' in this branch is 344, so slots 345 to 350 stay Nothing unless a called routine
                ' fills them. The old contents of the caller's array are discarded.
                ReDim items(lastIndex)

                ' Unlike 220 to 222 and 226 to 228, this group makes one three-argument Add call
                ' outside the nested Select. All three variants start with 220, 270 and True.
                panel.Add(220, 270, True)

                ' None of these nested Selects has a Case Else. A code added to the outer Case
                ' list but not here would leave items(1) as Nothing. The same applies to each
                ' later Select on procedureId in this branch, and every one of them needs the new code.
                Select Case procedureId
                    ' All three variants join t2 (key 664893) and t5 (key 664912) with a
                    ' per-variant t3: 664941, 664966 or 664987. The BuildRow ids also follow the
                    ' variant: 1976, 1980 or 1981, with 180 for 223 and 150 for the other two.
                    Case 223
                        t2 = ResourceStrings.Lookup(664893)
                        t5 = ResourceStrings.Lookup(664912)
                        t3 = ResourceStrings.Lookup(664941)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1976, panel.NormalizeSelection(TextBox, ""), 180)
                    Case 224
                        t2 = ResourceStrings.Lookup(664893)
                        t5 = ResourceStrings.Lookup(664912)
                        t3 = ResourceStrings.Lookup(664966)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1980, panel.NormalizeSelection(TextBox, ""), 150)
                    Case 225
                        t2 = ResourceStrings.Lookup(664893)
                        t5 = ResourceStrings.Lookup(664912)
                        t3 = ResourceStrings.Lookup(664987)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1981, panel.NormalizeSelection(TextBox, ""), 150)
                End Select

                '  tText, textno, x_pos, y_pos, lcase?
                items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                ' Slot 89's label key 587056 is shared by every variant from 220 to 228.
                items(89) = panel.AddLabel(ResourceStrings.Lookup(587056), 550, 17, 0, 1)

                '  tText  ID#, x_gap, y_gap
                items(218) = panel.BuildHeading(ResourceStrings.Lookup(653334))

                ' Slots 30, 304, 170, 174 and 175 are built exactly as in the 359 branch.
                items(30) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653369), 1, 2310, 3169, ResourceStrings.Lookup(664103), 180)
                items(304) = panel.BuildSubHeading(ResourceStrings.Lookup(664146))
                items(170) = panel.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664203), ResourceStrings.Lookup(2041), 2325, 3170, "", 110, 0, 280)
                items(174) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664288), ResourceStrings.Lookup(650131), 170, 0, 280)
                items(175) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664311), ResourceStrings.Lookup(586779), 110, 0, 280)

                items(294) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                '
                ' INPUT_FM.F1
                '
                Select Case procedureId
                    ' Slot 7 is a plain AddControl list here, with second text key 619707 and last
                    ' argument 100. Slot 143 uses 230. Only the first text of each changes with
                    ' the variant.
                    Case 223
                        items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665008), ResourceStrings.Lookup(619707), 100)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665029), ResourceStrings.Lookup(559172), 230)
                    Case 224
                        items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665050), ResourceStrings.Lookup(619707), 100)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665071), ResourceStrings.Lookup(559172), 230)
                    Case 225
                        items(7) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665090), ResourceStrings.Lookup(619707), 100)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665111), ResourceStrings.Lookup(559172), 230)
                End Select
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(601709), 311, 1029)

                ' From heading 293 through heading 296, every call matches the 359 branch argument
                ' for argument. Slots 313 to 330 and 320 to 328 read the same in all four groups.
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' TextBox and t2 to t5 are overwritten here, after the per-variant TextBox has
                ' already gone into slot 1.
                t2 = ResourceStrings.Lookup(649825)
                t5 = ResourceStrings.Lookup(649870)
                t4 = ResourceStrings.Lookup(644165)
                t3 = ResourceStrings.Lookup(649901)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3
                items(313) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text9
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282) 'Carr_Box 1
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283) 'Ratio_Alloc
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288) 'NA0_GE3 for FOBs
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289) 'Percent

                ' text for continuous var 2 List2
                t2 = ResourceStrings.Lookup(630554)
                t5 = ResourceStrings.Lookup(630593)
                t4 = ResourceStrings.Lookup(630622)
                t3 = ResourceStrings.Lookup(630651)
                t1 = ResourceStrings.Lookup(630680)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3 & ResourceStrings.Lookup(34324) & t1

                items(323) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text10
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285) 'Ratio_Alloc
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287) 'Percent

                '  Text Box:  T,A,B
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(559948))

                '
                ' Tools
                '
                items(164) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio) ' Set to odds ratio

                ' This Select holds the main per-variant difference in the group. Only 223 writes
                ' slots 31, 306, 161, 118, 145 and 3. Only 224 writes 162 and 123, and only 225
                ' writes 163, 128 and 172. Any slot a variant skips is still Nothing when
                ' LoadEntryValues and AddRowWithOptions receive items.
                Select Case procedureId
                    Case 223
                        ' Slot 31 is bound here with ids 2333 and 3183. Variants 224 and 225
                        ' create no slot 31.
                        items(31) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2333, 3183, ResourceStrings.Lookup(665130), 110)
                        items(306) = panel.BuildSubHeading(ResourceStrings.Lookup(587303))
                        ' Slot 161 and, on the next line, slot 118 are PDiff_Full_LEP5 boxes. Slot
                        ' 118 is PDiff_Full_LEP5_NE0 in the 359 branch, with different ids (493
                        ' and 1958 there, against 249 and 1976 here).
                        items(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(587346), ResourceStrings.Lookup(587411), 493, 311)
                        items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(587422), ResourceStrings.Lookup(1976), 249, 1976)
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
                        ' Slot 145 is a Prop01 range box in this variant, while 359 uses slot 145
                        ' for a data-at-end list. Slot 3 follows with ids 835 and 308.
                        items(145) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(587508), ResourceStrings.Lookup(587577), 835, 307)
                        items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(587586), ResourceStrings.Lookup(37082), 835, 308)
                        ' Variant 223 passes 10 to BuildItemList and gives slot 173 a plain label.
                        items(40) = panel.BuildItemList(10)
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(587637))
                    Case 224
                        ' For 224 and 225, sub-heading 307 gets a second argument, 570, which 223
                        ' omits.
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(283216), 570)
                        ' Slot 162 is Ratio_NE1 and slot 123 is Ratio_GT0 here. In 220 to 222 the
                        ' same two slots swap those kinds: 162 is Ratio_GT0 and 123 is Ratio_NE1.
                        items(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(587787), ResourceStrings.Lookup(619847), 444, 312)
                        items(123) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(587842), ResourceStrings.Lookup(37089), 252, 1981)
                        items(40) = panel.BuildItemList(10)
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(587879))
                    Case 225
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(588021), 570)
                        items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(588044), ResourceStrings.Lookup(619847), 444, 314)
                        items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(588111), ResourceStrings.Lookup(37089), 252, 1983)
                        ' Only 225 passes 5 to BuildItemList in this group, and it adds a label
                        ' title in slot 172 before the label in 173.
                        items(40) = panel.BuildItemList(5)
                        items(172) = panel.AddLabelTitle(ResourceStrings.Lookup(588160))
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(588273))
                End Select
                ' Sub-heading 343 and range box 2 are shared by all three variants and come after
                ' the per-variant boxes, so slot 2 is the last range box built in this group.
                items(343) = panel.BuildSubHeading(ResourceStrings.Lookup(588386))
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 336, 3187)

                ' Options line
                panel.Add(180, 60)

                items(297) = panel.BuildHeading(ResourceStrings.Lookup(563484)) ' OPTIONS
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
                ' In 220 to 225 this checkbox sits in slot 179, where 359 uses 176 and 226 to 228
                ' use 182. As in the 359 branch, Indent + 20 is evaluated at this call.
                items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(14) = panel.AddCheckBox(ResourceStrings.Lookup(654177), 0, 1032)
                ' Slot 142 has no fourth argument in this group.
                items(142) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' This LoadEntryValues call comes at the same point as in 359. Here slot 179 and
                ' the per-variant slots above are already set, while slot 90 and the data-at-end
                ' lists are not.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                'Text Options
                items(90) = panel.AddDefaultCheckBox()

                ' The data-at-end first texts differ from 359: slot 20 uses 602259, 308 uses
                ' 563923, 22 uses 565343 and 46 uses 595632.
                items(301) = panel.BuildHeading(ResourceStrings.Lookup(563854)) 'BOXA18 -- Data At End:
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(559391)) 'POWER
                items(308) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413)) 'ALPHA
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(619122)) 'ADJ_ALPHA
                '46 -- Comparisons:
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(664821)) '144 ' Adjust_Box
                '48 -- Average:
                items(344) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499)) '347
                ' Slot 344, just above, holds the same list that 359 keeps in slot 145. Slots 331
                ' and 342 keep their 359 arguments.
                items(331) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897)) '347
                items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930)) '242 ' %DIFF_ll 1 ?

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(564143))   ' text BOX A22 in INPUT_FM.F1 --- B4 Proportions
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80) 'B4TEXT1

                ' rowIds is a new ControlIds with the same 56 and 57 as in 359. Only the row id
                ' passed next changes with the variant.
                Dim rowIds As New LabelLayout.ControlIds
                rowIds.Slot54 = 56
                rowIds.Slot55 = 57
                Select Case procedureId
                    Case 223
                        ' A Dim inside a Case block is scoped to that block in VB.NET. So the
                        ' three branches can each declare rowId without a name clash, and no value
                        ' from one branch is visible in another.
                        Dim rowId As Integer = 2341
                        ' AddRowWithOptions receives the whole items array, the panel, 150 and the
                        ' Setup style. Slot 13 and every slot written earlier in this Case are
                        ' set, but heading 299 and the results block below are not yet written.
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 224
                        Dim rowId As Integer = 1990
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 225
                        Dim rowId As Integer = 1991
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                End Select
                panel.Add(170, 150)
                items(299) = panel.BuildHeading(ResourceStrings.Lookup(617222))   ' text BOXA23 in INPUT_FM.F1

                items(10) = panel.AddCheckBox(ResourceStrings.Lookup(654284), 0, 1033)

                items(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                items(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166) ' Text plots
                panel.Activate()

                ' Data At:
                ' 5/14/2004 decide to drop tool button
                panel.Add(117, 60)

                ' RESULTS line
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322)) 'BOXB00   Data At:
                ' Results slots 21, 310, 311, 312, 339 and 340 and heading 19 match the 359 branch
                ' exactly.
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391)) 'RES_POWER
                items(310) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413)) 'RES_ALPHA1
                items(311) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(615465)) 'RES_ADJ_ALPHA
                items(312) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(664868))

                items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499)) 'RES_PROP01_LIST
                items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555)) 'RES_AVG
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))  ' text BOXB03 in INPUT_FM.F1
                ' This PushState brackets the same seven combos as in 359. Only the first
                ' SetBounds value changes, from 75 to 70.
                panel.PushState() ' Input form

                panel.SetBounds(70, 140) ' HAS tOPTIONS ON FIRST
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391)) 'PROP_DIFF_Page2_POWER   Data At:
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413)) 'PROP_DIFF_Page2_alpha1
                items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) 'PROP_DIFF_Page2_col
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696)) 'PROP_DIFF_Page2_n1
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703)) 'PROP_DIFF_Page2_nl2
                items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710)) 'PROP_DIFF_Page2_r
                items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'PROP_DIFF_Page2_se

                panel.PopState() ' for twofb form

                ' SetRange gets 310, 60 and 140 in this group.
                panel.SetRange(310, 60, 140)

                ' Per-variant result combos: 223 writes 150, 151, 158 and 159, while 224 and 225
                ' write only 150 and 151. For those two, slots 158 and 159 stay Nothing.
                Select Case procedureId
                    Case 223
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588522), ResourceStrings.Lookup(588547)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588554), ResourceStrings.Lookup(586958))
                        items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588579), ResourceStrings.Lookup(588606)) 'RES_PROP01_6
                        items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588617), ResourceStrings.Lookup(588644)) 'RES_PROP01_7
                    Case 224
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588655), ResourceStrings.Lookup(588680)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588687), ResourceStrings.Lookup(586990)) 'RES_PROP01_2 ' PROP01N2 is now handled through the List 187 -- PROP01_LIST
                    ' Variant 225 gives slot 151 the second text key 587024, the key 359 uses for
                    ' slot 159.
                    Case 225
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588712), ResourceStrings.Lookup(588739)) 'PROP_DIFF_Page2_a1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588748), ResourceStrings.Lookup(587024)) 'PROP_DIFF_Page2_a2
                End Select
                ' Slot 152 is written outside the Select, so all three variants end with it.
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132)) 'AVERAGE_1


            ' This group mirrors 223 to 225 slot for slot, except for the first panel call, the
            ' bound slot 7 control and the per-variant range boxes. A slot change in one group
            ' usually needs the same change in the others.
            Case 220, 221, 222
                title = ResourceStrings.Lookup(633188)
                lastIndex = 350
                ReDim items(lastIndex)


                ' The first call on panel has a different first argument per variant, so it sits
                ' inside this Select. All three codes have a branch, so the call always runs
                ' exactly once before the labels below.
                Select Case procedureId
                    ' Each variant opens with its own Add call, with 215, 205 or 219 as the first
                    ' value, followed by the shared 270 and True.
                    Case 220
                        panel.Add(215, 270, True)
                        ' Variant 220 joins keys 665185 and 665220 with t4, while 221 and 222
                        ' share 665265 and 665292. The third pieces, 664941, 664966 and 664987,
                        ' are the same ones variants 223, 224 and 225 use.
                        t2 = ResourceStrings.Lookup(665185)
                        t5 = ResourceStrings.Lookup(665220)
                        t4 = ResourceStrings.Lookup(664941)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4
                        items(1) = panel.BuildRow(1, 1976, panel.NormalizeSelection(TextBox, ""), 180)
                    Case 221
                        panel.Add(205, 270, True)
                        t2 = ResourceStrings.Lookup(665265)
                        t5 = ResourceStrings.Lookup(665292)
                        t4 = ResourceStrings.Lookup(664966)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4
                        items(1) = panel.BuildRow(1, 1980, panel.NormalizeSelection(TextBox, ""), 150)
                    Case 222
                        panel.Add(219, 270, True)
                        t2 = ResourceStrings.Lookup(665265)
                        t5 = ResourceStrings.Lookup(665292)
                        t4 = ResourceStrings.Lookup(664987)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4
                        items(1) = panel.BuildRow(1, 1981, panel.NormalizeSelection(TextBox, ""), 150)
                End Select

                '  tText, textno, x_pos, y_pos, lcase?
                items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                items(89) = panel.AddLabel(ResourceStrings.Lookup(587056), 550, 17, 0, 1)

                '  tText  ID#, x_gap, y_gap
                items(218) = panel.BuildHeading(ResourceStrings.Lookup(653334))

                ' Slot 30 is the only entry in the shared top section that differs from the other
                ' groups: its last argument is 190 instead of 180.
                items(30) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653369), 1, 2310, 3169, ResourceStrings.Lookup(664103), 190)
                items(304) = panel.BuildSubHeading(ResourceStrings.Lookup(664146))
                items(170) = panel.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664203), ResourceStrings.Lookup(2041), 2325, 3170, "", 110, 0, 280)
                items(174) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664288), ResourceStrings.Lookup(650131), 170, 0, 280)
                items(175) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664311), ResourceStrings.Lookup(586779), 110, 0, 280)

                items(294) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                '
                ' INPUT_FM.F1
                '
                Select Case procedureId
                    ' Slot 7 is a bound list in this group, with per-variant ids 857 and 3191, 930
                    ' and 3192, or 931 and 3193. Its text key is 620091 for 220 and 620134 for 221
                    ' and 222. Slot 143 uses the same per-variant first texts as 223 to 225.
                    Case 220
                        items(7) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 857, 3191, ResourceStrings.Lookup(620091), 230)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665029), ResourceStrings.Lookup(559172), 230)
                    Case 221
                        items(7) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 930, 3192, ResourceStrings.Lookup(620134), 230)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665071), ResourceStrings.Lookup(559172), 230)
                    Case 222
                        items(7) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 931, 3193, ResourceStrings.Lookup(620134), 230)
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665111), ResourceStrings.Lookup(559172), 230)
                End Select
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(601709), 311, 1029)
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                t2 = ResourceStrings.Lookup(649825)
                t5 = ResourceStrings.Lookup(649870)
                t4 = ResourceStrings.Lookup(644165)
                t3 = ResourceStrings.Lookup(649901)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3
                items(313) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text9
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282) 'Carr_Box 1
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283) 'Ratio_Alloc
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288) 'NA0_GE3 for FOBs
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289) 'Percent

                ' text for continuous var 2 List2
                t2 = ResourceStrings.Lookup(630554)
                t5 = ResourceStrings.Lookup(630593)
                t4 = ResourceStrings.Lookup(630622)
                t3 = ResourceStrings.Lookup(630651)
                t1 = ResourceStrings.Lookup(630680)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3 & ResourceStrings.Lookup(34324) & t1

                items(323) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text10
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285) 'Ratio_Alloc
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287) 'Percent

                '  Text Box:  T,A,B
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(559948))

                '
                ' Tools
                '
                items(164) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio) ' Set to odds ratio

                ' This is the per-variant section. 220 writes slots 31, 306, 161, 118, 241, 307,
                ' 145, 3, 240, 40, 172 and 173. 221 writes 307, 162, 123, 240, 40 and 173, and 222
                ' writes 307, 163, 128, 240, 40 and 173. Slot 240 is filled in all three, slot 241
                ' only in 220.
                Select Case procedureId
                    Case 220
                        ' Slot 31's ids here are 2333 and 3188, with text key 665329.
                        items(31) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2333, 3188, ResourceStrings.Lookup(665329), 110)
                        items(306) = panel.BuildSubHeading(ResourceStrings.Lookup(587303))
                        items(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(589092), ResourceStrings.Lookup(559426), 493, 1966) ' 1/18/2005
                        ' Slot 118 is a PDiff_Full_LEP5 box with ids 493 and 1969. Its label key
                        ' 589155 is reused as slot 241's second text on the next line.
                        items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(589155), ResourceStrings.Lookup(619809), 493, 1969)
                        items(241) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618362), ResourceStrings.Lookup(589155), 115) '1/3/2005
                        panel.Activate()

                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(587469))
                        ' Slot 145 uses ids 902 and 3189 here. Slot 3 follows with 835 and 3190,
                        ' and its label key 589295 becomes slot 240's second text.
                        items(145) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(589227), ResourceStrings.Lookup(589286), 902, 3189) 'PROP01N2
                        items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(589295), ResourceStrings.Lookup(622847), 835, 3190)
                        items(240) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618666), ResourceStrings.Lookup(589295), 115)
                        panel.Activate()
                        ' Variant 220 passes 10 to BuildItemList and writes both slot 172 and slot
                        ' 173 as plain labels, whereas 225 makes 172 a label title.
                        items(40) = panel.BuildItemList(10)
                        items(172) = panel.AddLabel(ResourceStrings.Lookup(587637))
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(665424))
                        ' end %DIFF_Full_LEP5

                    Case 221
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(283216), 570)
                        ' Slot 162 is Ratio_GT0 and 123 is Ratio_NE1 here. Slot 123's label key
                        ' 589410 becomes slot 240's second text.
                        items(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589354), ResourceStrings.Lookup(589403), 444, 1967) '1/19/2005
                        items(123) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(589410), ResourceStrings.Lookup(589520), 444, 1970)
                        items(240) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(618917), ResourceStrings.Lookup(589410), 115) '1/3/2005
                        panel.Activate()
                        items(40) = panel.BuildItemList(10)
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(665545))
                    Case 222
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(588021), 570)
                        ' Variant 222 mirrors 221 using slots 163 and 128. Slot 128's label key
                        ' 589527 goes to slot 240.
                        items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(589459), ResourceStrings.Lookup(589403), 444, 1968) '1/19/2005
                        items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_NE1, ResourceStrings.Lookup(589527), ResourceStrings.Lookup(589520), 444, 1971)
                        items(240) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664741), ResourceStrings.Lookup(589527), 115)
                        panel.Activate()
                        items(40) = panel.BuildItemList(10)
                        items(173) = panel.AddLabel(ResourceStrings.Lookup(665666))
                End Select
                ' Sub-heading 343 and range box 2 are written after the Select, exactly as in 223
                ' to 225.
                items(343) = panel.BuildSubHeading(ResourceStrings.Lookup(588386))
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 336, 3187)

                ' Options line
                panel.Add(180, 60)

                items(297) = panel.BuildHeading(ResourceStrings.Lookup(563484)) ' OPTIONS
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(605624))
                items(179) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(14) = panel.AddCheckBox(ResourceStrings.Lookup(654177), 0, 1032)
                items(142) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' LoadEntryValues sees the per-variant slots written above, including slot 240
                ' and, for 220 only, slot 241.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                'Text Options
                items(90) = panel.AddDefaultCheckBox()

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(563854)) 'BOXA18 -- Data At End:
                ' The data-at-end first texts here are 602259 for slot 20, 619101 for 308 and
                ' 565343 for 22, a mix of the keys used by 359 and by 223 to 225.
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(559391)) 'POWER
                items(308) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619101), ResourceStrings.Lookup(559413)) 'ALPHA
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(619122)) 'ADJ_ALPHA
                '46 -- Comparisons:
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(664821)) '144 ' Adjust_Box
                ' 48 -- Average:
                items(344) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499)) '347
                items(331) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897)) '347
                items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930)) '242 ' %DIFF_ll 1 ?

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(564143))   ' text BOX A22 in INPUT_FM.F1 --- B4 Proportions
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80) 'B4TEXT1

                Dim rowIds As New LabelLayout.ControlIds
                rowIds.Slot54 = 56
                rowIds.Slot55 = 57
                Select Case procedureId
                    Case 220
                        ' rowId is local to this Case block. Each branch declares its own copy with
                        ' its own id: 2341, 1990 or 1991.
                        Dim rowId As Integer = 2341
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 221
                        Dim rowId As Integer = 1990
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 222
                        Dim rowId As Integer = 1991
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                End Select
                panel.Add(170, 150)
                items(299) = panel.BuildHeading(ResourceStrings.Lookup(617222))   ' text BOXA23 in INPUT_FM.F1

                items(10) = panel.AddCheckBox(ResourceStrings.Lookup(654284), 0, 1033)

                items(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                items(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166) ' Text plots
                panel.Activate()

                ' Data At:
                ' 5/14/2004 decide to drop tool button
                panel.Add(117, 60)

                ' RESULTS line
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322)) 'BOXB00   Data At:
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391)) 'RES_POWER
                items(310) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413)) 'RES_ALPHA1
                items(311) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(615465)) 'RES_ADJ_ALPHA
                items(312) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(664868))

                items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499)) 'RES_PROP01_LIST
                items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555)) 'RES_AVG
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))  ' text BOXB03 in INPUT_FM.F1
                ' The bracketed page-two combos and the SetBounds(70, 140) call are identical to
                ' those in 223 to 225.
                panel.PushState() ' Input form

                panel.SetBounds(70, 140) ' HAS tOPTIONS ON FIRST
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391)) 'PROP_DIFF_Page2_POWER   Data At:
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413)) 'PROP_DIFF_Page2_alpha1
                items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) 'PROP_DIFF_Page2_col
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696)) 'PROP_DIFF_Page2_n1
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703)) 'PROP_DIFF_Page2_nl2
                items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710)) 'PROP_DIFF_Page2_r
                items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'PROP_DIFF_Page2_se

                panel.PopState() ' for twofb form

                ' SetRange matches 223 to 225: 310, 60 and 140.
                panel.SetRange(310, 60, 140)

                ' Slots 150, 151, 158 and 159 use the same text keys as in the matching variant
                ' 223, 224 or 225. So 221 and 222 also leave slots 158 and 159 unwritten.
                Select Case procedureId
                    Case 220
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588522), ResourceStrings.Lookup(588547)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588554), ResourceStrings.Lookup(586958))
                        items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588579), ResourceStrings.Lookup(588606)) 'RES_PROP01_6
                        items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588617), ResourceStrings.Lookup(588644)) 'RES_PROP01_7
                    Case 221
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588655), ResourceStrings.Lookup(588680)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588687), ResourceStrings.Lookup(586990)) 'RES_PROP01_2 ' PROP01N2 is now handled through the List 187 -- PROP01_LIST
                    Case 222
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588712), ResourceStrings.Lookup(588739)) 'PROP_DIFF_Page2_a1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588748), ResourceStrings.Lookup(587024)) 'PROP_DIFF_Page2_a2
                End Select
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132)) 'AVERAGE_1

            ' This group differs most from the others. It makes no BuildItemList call, sets slot 7
            ' only in variant 226 and only as a range box, and builds a second range box per
            ' variant in slot 7, 180 or 181. It also moves the shared sub-heading and the last
            ' list to slots 344 and 345.
            Case 226, 227, 228
                title = ResourceStrings.Lookup(633188)
                ' ReDim items(345) gives 346 entries, indexes 0 to 345. The last list in the
                ' data-at-end block takes slot 345, so the top index is used exactly, and any
                ' higher slot needs lastIndex raised first.
                lastIndex = 345
                ReDim items(lastIndex)


                ' Each variant opens with its own Add call. Variant 226 uses the four-argument
                ' form with -2, the only one besides 359's -1. Variants 227 and 228 use the
                ' three-argument form with 220 and 254.
                Select Case procedureId
                    Case 226
                        panel.Add(240, 270, -2, True)
                        ' All three variants share t2 key 665840. t5 is 664912 except in 228,
                        ' which uses 665867. t3 is the same per-variant piece used in the other
                        ' two three-variant groups.
                        t2 = ResourceStrings.Lookup(665840)
                        t5 = ResourceStrings.Lookup(664912)
                        t3 = ResourceStrings.Lookup(664941)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1976, panel.NormalizeSelection(TextBox, ""), 180)
                    Case 227
                        panel.Add(220, 270, True)
                        t2 = ResourceStrings.Lookup(665840)
                        t5 = ResourceStrings.Lookup(664912)
                        t3 = ResourceStrings.Lookup(664966)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1980, panel.NormalizeSelection(TextBox, ""), 150)
                    Case 228
                        panel.Add(254, 270, True)
                        t2 = ResourceStrings.Lookup(665840)
                        t5 = ResourceStrings.Lookup(665867)
                        t3 = ResourceStrings.Lookup(664987)
                        TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t3
                        items(1) = panel.BuildRow(1, 1981, panel.NormalizeSelection(TextBox, ""), 150)
                End Select

                '  tText, textno, x_pos, y_pos, lcase?
                items(88) = panel.AddLabel(ResourceStrings.Lookup(585487), 550, -3, 0, 1)
                items(89) = panel.AddLabel(ResourceStrings.Lookup(587056), 550, 17, 0, 1)

                '  tText  ID#, x_gap, y_gap
                items(218) = panel.BuildHeading(ResourceStrings.Lookup(653334))

                items(30) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(653369), 1, 2310, 3169, ResourceStrings.Lookup(664103), 180)
                items(304) = panel.BuildSubHeading(ResourceStrings.Lookup(664146))
                items(170) = panel.AddComboControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664203), ResourceStrings.Lookup(2041), 2325, 3170, "", 110, 0, 280)
                items(174) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(664288), ResourceStrings.Lookup(650131), 170, 0, 280)
                items(175) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(664311), ResourceStrings.Lookup(586779), 110, 0, 280)

                items(294) = panel.BuildHeading(ResourceStrings.Lookup(229646))
                '
                ' INPUT_FM.F1
                '
                Select Case procedureId
                    ' Only slot 143 is written in this block. No variant creates a list in slot 7
                    ' here, so for 227 and 228 slot 7 is never written and stays Nothing.
                    Case 226
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665029), ResourceStrings.Lookup(559172), 230)
                    Case 227
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665071), ResourceStrings.Lookup(559172), 230)
                    Case 228
                        items(143) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(665111), ResourceStrings.Lookup(559172), 230)
                End Select
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                items(9) = panel.AddRangeBox(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                t2 = ResourceStrings.Lookup(649825)
                t5 = ResourceStrings.Lookup(649870)
                t4 = ResourceStrings.Lookup(644165)
                t3 = ResourceStrings.Lookup(649901)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3
                items(313) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text9
                items(6) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282) 'Carr_Box 1
                items(317) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(117) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(4) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283) 'Ratio_Alloc
                items(329) = panel.AddRangeBox(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288) 'NA0_GE3 for FOBs
                items(330) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289) 'Percent

                ' text for continuous var 2 List2
                t2 = ResourceStrings.Lookup(630554)
                t5 = ResourceStrings.Lookup(630593)
                t4 = ResourceStrings.Lookup(630622)
                t3 = ResourceStrings.Lookup(630651)
                t1 = ResourceStrings.Lookup(630680)
                TextBox = t2 & ResourceStrings.Lookup(34324) & t5 & ResourceStrings.Lookup(34324) & t4 & ResourceStrings.Lookup(34324) & t3 & ResourceStrings.Lookup(34324) & t1

                items(323) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & TextBox, 325) 'Text10
                items(320) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064) 'Carr_Box 2
                items(321) = panel.AddRangeBox(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284) 'Carr_Xover
                items(322) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285) 'Ratio_Alloc
                items(328) = panel.AddRangeBox(PASS_15.Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287) 'Percent

                '  Text Box:  T,A,B
                items(296) = panel.BuildHeading(ResourceStrings.Lookup(559948))

                '
                ' Tools
                '
                items(164) = panel.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio) ' Set to odds ratio

                ' This is the per-variant section. 226 writes 31, 306, 161, 7, 343, 118, 326, 307,
                ' 145, 179, 341, 3 and 327. 227 writes 307, 162, 180, 343, 123 and 326, and 228
                ' writes 307, 163, 181, 343, 128 and 326.
                Select Case procedureId
                    Case 226
                        items(31) = panel.AddBoundControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2333, 3194, ResourceStrings.Lookup(665904), 110)
                        items(306) = panel.BuildSubHeading(ResourceStrings.Lookup(618086))
                        ' Slots 161 and 7 form a pair that shares second id 1985. One is a
                        ' PDiff_Pos_LTEP5 box and the other a PDiff_Neg_D0U box, with first ids
                        ' 867 and 868.
                        items(161) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Pos_LTEP5, ResourceStrings.Lookup(618157), ResourceStrings.Lookup(666015), 867, 1985) '2/9/05
                        items(7) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Neg_D0U, ResourceStrings.Lookup(618230), ResourceStrings.Lookup(325523), 868, 1985) '2/9/05
                        items(343) = panel.BuildSubHeading(ResourceStrings.Lookup(618303))
                        ' Slot 118 follows sub-heading 343 with ids 493 and 1976. Its label key
                        ' 587422 reappears as slot 326's second text.
                        items(118) = panel.AddRangeBox(PASS_15.Enums._RangeType.PDiff_Full_LEP5, ResourceStrings.Lookup(587422), ResourceStrings.Lookup(1976), 493, 1976)
                        ' begin %DIFF_Full_LEP5
                        panel.Deactivate()
                        ' This list ends with 105, where the slot 326 lists of variants 227 and
                        ' 228 end with 110.
                        items(326) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(666032), ResourceStrings.Lookup(587422), 105)
                        panel.Activate()
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(618385))
                        ' Slots 145 and 179 are both Prop01 boxes with ids 835 and 1986. Slot 179
                        ' is a checkbox in 220 to 225 but a range box here, and the checkbox moves
                        ' to slot 182 below.
                        items(145) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(618452), ResourceStrings.Lookup(618527), 835, 1986)
                        items(179) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(618536), ResourceStrings.Lookup(587577), 835, 1986)
                        ' Only variant 226 writes sub-heading 341. It comes before range box 3,
                        ' whose label key 587586 goes to slot 327.
                        items(341) = panel.BuildSubHeading(ResourceStrings.Lookup(618611))
                        items(3) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(587586), ResourceStrings.Lookup(589286), 835, 1979)
                        panel.Deactivate()
                        items(327) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(666055), ResourceStrings.Lookup(587586), 110)
                        panel.Activate()
                    Case 227
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(618689), 570)
                        ' Slots 162 and 180 share second id 1987, with first ids 869 and 870. Slot
                        ' 180 is a label title in the 359 branch.
                        items(162) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT1, ResourceStrings.Lookup(618746), ResourceStrings.Lookup(589520), 869, 1987) '2/9/05
                        items(180) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_LT1_R0U, ResourceStrings.Lookup(618809), ResourceStrings.Lookup(325897), 870, 1987) '2/9/05
                        items(343) = panel.BuildSubHeading(ResourceStrings.Lookup(618872))
                        ' Slot 123 uses ids 444 and 1981 here, where 224 uses 252 and 1981 for the
                        ' same label key 587842.
                        items(123) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(587842), ResourceStrings.Lookup(37089), 444, 1981)
                        panel.Deactivate()
                        items(326) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(666078), ResourceStrings.Lookup(587842), 110)
                        panel.Activate()
                    Case 228
                        items(307) = panel.BuildSubHeading(ResourceStrings.Lookup(666101), 570)
                        ' Variant 228 mirrors 227 using slots 163 and 181, both with second id
                        ' 1988. Slot 181's kind is Ratio_LT1_OR0U, where 227's slot 180 is
                        ' Ratio_LT1_R0U.
                        items(163) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT1, ResourceStrings.Lookup(666168), ResourceStrings.Lookup(589520), 869, 1988) '2/9/05
                        items(181) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_LT1_OR0U, ResourceStrings.Lookup(666243), ResourceStrings.Lookup(325910), 871, 1988) '2/9/05
                        items(343) = panel.BuildSubHeading(ResourceStrings.Lookup(666318))
                        ' Slot 128's label key 588111 is reused as slot 326's second text.
                        items(128) = panel.AddRangeBox(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(588111), ResourceStrings.Lookup(37089), 444, 1983)
                        panel.Deactivate()
                        items(326) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(666373), ResourceStrings.Lookup(588111), 110)
                        panel.Activate()
                End Select
                ' In this group, slot 343 already holds a sub-heading inside every variant branch
                ' above. So the shared sub-heading for the last proportion moves to slot 344, and
                ' the list that uses slot 344 in the other groups moves to 345. That shift is why
                ' lastIndex is 345 here.
                items(344) = panel.BuildSubHeading(ResourceStrings.Lookup(588386))
                ' Slot 2 follows sub-heading 344 and has the same arguments as in 220 to 225.
                items(2) = panel.AddRangeBox(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(586062), ResourceStrings.Lookup(37082), 336, 3187)

                ' Options line
                panel.Add(160, 60)

                ' The options block opens after Add(160, 60), where the other groups pass 180 as
                ' the first value.
                items(297) = panel.BuildHeading(ResourceStrings.Lookup(563484)) ' OPTIONS
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(666396))
                ' The checkbox held in slot 176 by 359 and in slot 179 by 220 to 225 lives in slot
                ' 182 here, because variant 226 has already stored a range box in slot 179.
                items(182) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(14) = panel.AddCheckBox(ResourceStrings.Lookup(654177), 0, 1032)
                items(142) = panel.AddCheckBox(ResourceStrings.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(605755))

                panel.Deactivate()
                items(112) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' LoadEntryValues runs here with slot 40 unwritten, since this group makes no
                ' BuildItemList call, and with slot 7 unwritten for 227 and 228.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, items, panel)

                ' As in every group, slot 90 is set only after LoadEntryValues has run.
                items(90) = panel.AddDefaultCheckBox()

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(563854)) 'BOXA18 -- Data At End:
                ' Key 605911, the first text of slot 20 here, is used only in this group. On the
                ' next lines, slot 22 uses 595632 with second text 666413 instead of 619122.
                items(20) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559391)) 'POWER

                items(308) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(619101), ResourceStrings.Lookup(559413)) 'ALPHA
                items(22) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(666413)) 'ADJ_ALPHA
                items(46) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595632), ResourceStrings.Lookup(664821)) '144 ' Adjust_Box

                ' Slot 345 receives the list that 220 to 225 store in slot 344 and that 359 stores
                ' in slot 145. Slots 331 and 342 keep their usual arguments.
                items(345) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499)) '347
                items(331) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897)) '347
                items(342) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930)) '242 ' %DIFF_ll 1 ?

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(564143))   ' text BOX A22 in INPUT_FM.F1 --- B4 Proportions
                items(13) = panel.AddControl(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80) 'B4TEXT1

                ' rowIds carries the same 56 and 57 as in every other group.
                Dim rowIds As New LabelLayout.ControlIds
                rowIds.Slot54 = 56
                rowIds.Slot55 = 57
                Select Case procedureId
                    Case 226
                        ' rowId is local to this Case block. The three branches pass 2342, 1995 and
                        ' 1996.
                        Dim rowId As Integer = 2342
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 227
                        Dim rowId As Integer = 1995
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                    Case 228
                        Dim rowId As Integer = 1996
                        LabelLayout.AddRowWithOptions(rowId,
                            rowIds, items, panel,
                            150, LabelLayout.ControlIds.LabelStyle.Setup)
                End Select
                panel.Add(170, 150)
                items(299) = panel.BuildHeading(ResourceStrings.Lookup(617222))   ' text BOXA23 in INPUT_FM.F1

                items(10) = panel.AddCheckBox(ResourceStrings.Lookup(654284), 0, 1033)

                items(54) = panel.ScatterPlotButton()

                panel.Deactivate()
                items(55) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166) ' Text plots
                panel.Activate()

                ' Data At:
                ' 5/14/2004 decide to drop tool button
                panel.Add(117, 60)

                ' RESULTS line
                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322)) 'BOXB00   Data At:
                items(21) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391)) 'RES_POWER
                items(310) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413)) 'RES_ALPHA1
                items(311) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(615465)) 'RES_ADJ_ALPHA
                items(312) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(664868))

                items(339) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499)) 'RES_PROP01_LIST
                items(340) = panel.AddControl(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555)) 'RES_AVG
                items(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))  ' text BOXB03 in INPUT_FM.F1
                ' PushState, SetBounds(70, 140), the seven combos and PopState match 220 to 225
                ' exactly.
                panel.PushState() ' Input form

                panel.SetBounds(70, 140) ' HAS tOPTIONS ON FIRST
                items(157) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391)) 'PROP_DIFF_Page2_POWER   Data At:
                items(155) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413)) 'PROP_DIFF_Page2_alpha1
                items(336) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452)) 'PROP_DIFF_Page2_col
                items(153) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696)) 'PROP_DIFF_Page2_n1
                items(154) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703)) 'PROP_DIFF_Page2_nl2
                items(337) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710)) 'PROP_DIFF_Page2_r
                items(338) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844)) 'PROP_DIFF_Page2_se

                panel.PopState() ' for twofb form

                ' SetRange's first value is 325 here, the largest of the four groups.
                panel.SetRange(325, 60, 140)

                ' Variant 226 writes 150, 151, 158 and 159, and the other two variants write only
                ' 150 and 151, with text keys of their own. 226's slot 159 reuses keys 588617 and
                ' 588644 from variants 223 and 220.
                Select Case procedureId
                    Case 226
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619351), ResourceStrings.Lookup(619380)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619391), ResourceStrings.Lookup(586958))
                        items(158) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619416), ResourceStrings.Lookup(619447)) 'RES_PROP01_6
                        items(159) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(588617), ResourceStrings.Lookup(588644)) 'RES_PROP01_7
                    Case 227
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619460), ResourceStrings.Lookup(619489)) 'RES_PROP01_1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(619500), ResourceStrings.Lookup(586990)) 'RES_PROP01_2 ' PROP01N2 is now handled through the List 187 -- PROP01_LIST
                    Case 228
                        items(150) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(666464), ResourceStrings.Lookup(666495)) 'PROP_DIFF_Page2_a1
                        items(151) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(666508), ResourceStrings.Lookup(587024)) 'PROP_DIFF_Page2_a2
                End Select
                ' Slot 152 is the last entry written in every group, so the slot map is complete
                ' only once this line has run.
                items(152) = panel.AddControl(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132)) 'AVERAGE_1

        End Select
    End Sub

End Module
