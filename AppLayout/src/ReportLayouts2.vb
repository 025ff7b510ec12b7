''' <summary>
''' Builds the label layout for a set of report forms: given a form number, LoadLayoutStrings sets a
''' caption, sizes the labels array and fills chosen slots with entries returned by methods of a
''' shared LabelLayout.PanelState. Calls that build entries are interleaved with calls that adjust
''' the state (Add, SetBounds, Deactivate, Activate, PushState), so the order of lines inside a case
''' is part of the layout and not just the slot numbers. Cases 411 to 414 share one sequence with
''' 171 slots and PageKinds.Body. Cases 418 and 419 share a second sequence with 302 slots and
''' PageKinds.Footer. Display text comes from ResourceStrings.Lookup by number, apart from a few
''' empty strings.
''' </summary>
Module ReportLayouts2
    ''' <summary>
    ''' All five parameters are ByRef, but only caption, upperBound, labels and state are changed;
    ''' formId is only read. There is no Case Else, so an unmatched formId leaves caption,
    ''' upperBound and labels exactly as the caller passed them. Every matched case starts with
    ''' state.Add on whatever state it receives, so the result depends on that incoming state as
    ''' well as on formId.
    ''' </summary>
    Public Sub LoadLayoutStrings(ByRef formId As Integer, ByRef caption As String, ByRef upperBound As Integer, ByRef labels As String(), ByRef state As LabelLayout.PanelState)

        ' Each case writes out its full sequence instead of sharing code with the others. A change
        ' to a section used by several forms, such as the heading order under slot 97, must be
        ' repeated in every case that contains it.
        Select Case formId

            Case 411
                ' All six cases use the same caption key, so the caption alone does not tell these
                ' forms apart.
                caption = ResourceStrings.Lookup(596287)
                upperBound = 170
                ' ReDim without Preserve discards whatever labels held and gives 171 slots, 0 to
                ' 170, all Nothing for a String array. The highest slot written in 411 is 167,
                ' which is inside the bound. Unassigned indices such as 3, 4 and 5 stay Nothing
                ' unless LoadEntryValues or AddStandardRow fill them.
                ReDim labels(upperBound)

                ' The three-argument Add with True opens every case. Later Add calls in the same
                ' case pass only two numbers.
                state.Add(275, 270, True)
                ' Slot 1 is the only BuildRow call in this case. 411, 413 and 414 pass 620 here,
                ' while 412 passes 624.
                labels(1) = state.BuildRow(0, 2594, 620, ResourceStrings.Lookup(774424), 170)

                ' Heading slots (99, 91, 39, 38, 96, 97, 98, 18, 19) are kept apart from the
                ' low-numbered control slots. Each heading line runs just before the controls
                ' listed under it.
                labels(99) = state.BuildHeading(ResourceStrings.Lookup(774461))
                ' The empty string fills the text position that 412 fills with a looked-up string
                ' at slot 32. This form leaves it blank and passes 220 as the last value.
                labels(7) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2610, 604, "", 220)

                labels(91) = state.BuildHeading(ResourceStrings.Lookup(315051))
                ' Each AddRange call pairs a PASS_15 range type with two looked-up keys and two
                ' numbers. Slots 6, 9, 8, 10 and 2 are built with identical arguments in all four
                ' cases 411 to 414.
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)

                labels(39) = state.BuildHeading(ResourceStrings.Lookup(774536))
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(774601), ResourceStrings.Lookup(559404), 1286, 623)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(774648), ResourceStrings.Lookup(774699), 518, 614)

                labels(38) = state.BuildHeading(ResourceStrings.Lookup(774718))
                labels(10) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT0_LTP5, ResourceStrings.Lookup(774777), ResourceStrings.Lookup(774860), 1286, 615)
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.CoverageProb, ResourceStrings.Lookup(774891), ResourceStrings.Lookup(559426), 518, 616)

                ' The second Add call is the one place this section varies: 411, 413 and 414 pass
                ' 50, while 412 passes 90, the same value 418 and 419 use. The 60 is the same in
                ' all of them.
                state.Add(50, 60)
                labels(96) = state.BuildHeading(ResourceStrings.Lookup(563484))
                ' Slots 11 and 28 pass a looked-up string as the fourth argument, while 161 and 47
                ' pass state.Indent + 20. With Indent at 30, for example, those two would receive
                ' 50. Indent is read as each line runs, so if building slot 161 moves it, slot 47
                ' gets the new value.
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                ' Deactivate and Activate bracket only the combo in slot 46. Whatever Deactivate
                ' changes in state applies to that single call. Moving another entry inside the
                ' pair would put it under the same setting.
                state.Deactivate()
                ' This AddCombo passes nine arguments with a blank first text. Slot 33 in 412 and
                ' 414 uses a six-argument form instead.
                labels(46) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                state.Activate()

                ' LoadEntryValues receives the same labels array and state. Any slots it fills,
                ' and any state it moves, take effect between slot 46 and the default check box in
                ' slot 90. 411 to 414 pass PageKinds.Body here, where 418 and 419 pass Footer.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Body, labels, state)
                ' AddDefaultCheckBox takes no arguments, so its result depends only on the state
                ' left by the calls above.
                labels(90) = state.AddDefaultCheckBox()

                labels(97) = state.BuildHeading(ResourceStrings.Lookup(563854))
                ' The five list buttons under heading 97 share 234 and 1040 and differ in the
                ' third argument. That argument alternates 4, 3, 4, 3, 4 in 411, 413 and 414,
                ' while 412 uses 3 for the first four and 4 only for the last.
                labels(160) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 4, 234, 1040)
                labels(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 3, 234, 1040)
                labels(163) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 4, 234, 1040)
                labels(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 3, 234, 1040)
                labels(162) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754146), 4, 234, 1040)

                labels(98) = state.BuildHeading(ResourceStrings.Lookup(564143))
                ' Slot 13 is the only AddTextBox call in this group. Its blank third argument and
                ' trailing 0 and 80 are the same in all four Body cases.
                labels(13) = state.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)
                ' AddStandardRow writes into labels itself. It takes 2599 in 411 to 414, 2625 in
                ' 418 and 2633 in 419, with the last argument at 150 in every case.
                LabelLayout.AddStandardRow(2599, labels, state, 150)

                ' Add(170, 150) is identical in all six cases and starts the last two sections.
                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                ' SetBounds runs after heading 18 is built, so the heading is laid out under the
                ' earlier bounds and only the four buttons below use (50, 60). 412 passes 220 as
                ' the first value here instead of 50.
                state.SetBounds(50, 60)
                ' In 411, 413 and 414 these four buttons reuse the text keys of slots 160, 20, 163
                ' and 22. They pass a fixed 2 and 1041 where the earlier set used varying values
                ' and 1040.
                labels(164) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 2, 234, 1041)
                labels(149) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 2, 234, 1041)
                labels(167) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 2, 234, 1041)
                labels(166) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 2, 234, 1041)

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                ' The option rows get their own bounds: 150 here, 220 in 412 and 165 in 413 and
                ' 414, always with 300 as the second value.
                state.SetBounds(150, 300)
                ' Each AddOption pairs a label key with a second key. In 411 the second keys of
                ' slots 159, 153, 151 and 158 are the same keys the list buttons at slots 160, 20,
                ' 163 and 22 use for their text.
                labels(150) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(774955), ResourceStrings.Lookup(775042))
                ' Option slots are written out of numeric order (150, 152, 155, 159, 153, 151,
                ' 158). The call order, not the slot number, decides the sequence in which state
                ' sees them.
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775087), ResourceStrings.Lookup(775168))
                ' The second key here, 255454, is the same key slot 6 uses as its range label. 414
                ' passes 13452 in this position instead.
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                labels(159) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775207), ResourceStrings.Lookup(774930))
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(774935))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775230), ResourceStrings.Lookup(631304))
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775253), ResourceStrings.Lookup(774948))

            ' 412 follows 411's sequence but adds slots 30, 32 and 33 before heading 99. It also
            ' changes the Add and SetBounds values and several text keys further down.
            Case 412
                caption = ResourceStrings.Lookup(596287)
                upperBound = 170
                ReDim labels(upperBound)

                state.Add(275, 270, True)
                ' This BuildRow passes 624 where the other Body cases pass 620.
                labels(1) = state.BuildRow(0, 2594, 624, ResourceStrings.Lookup(774424), 170)

                labels(30) = state.BuildHeading(ResourceStrings.Lookup(775278))
                ' Slot 32 is the only AddButton in 411 to 414 that fills the text position left
                ' blank at slot 7, here with key 775376.
                labels(32) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775361), 0, 2310, 618, ResourceStrings.Lookup(775376), 220)
                ' Slot 33 uses the shorter six-argument AddCombo form. 414 builds the same slot
                ' with different keys and 2600, 622.
                labels(33) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(713101), ResourceStrings.Lookup(775387), 2605, 619, 110)

                labels(99) = state.BuildHeading(ResourceStrings.Lookup(774461))
                labels(7) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722609), 0, 2610, 604, "", 220)

                labels(91) = state.BuildHeading(ResourceStrings.Lookup(315051))
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)

                labels(39) = state.BuildHeading(ResourceStrings.Lookup(774536))
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(774601), ResourceStrings.Lookup(559404), 1286, 623)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(774648), ResourceStrings.Lookup(774699), 518, 614)

                labels(38) = state.BuildHeading(ResourceStrings.Lookup(774718))
                labels(10) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT0_LTP5, ResourceStrings.Lookup(774777), ResourceStrings.Lookup(774860), 1286, 615)
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.CoverageProb, ResourceStrings.Lookup(774891), ResourceStrings.Lookup(559426), 518, 616)

                ' 90 replaces the 50 that 411, 413 and 414 pass here.
                state.Add(90, 60)
                labels(96) = state.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                state.Deactivate()
                labels(46) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                state.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Body, labels, state)
                labels(90) = state.AddDefaultCheckBox()

                labels(97) = state.BuildHeading(ResourceStrings.Lookup(563854))
                ' In 412 the third argument is 3 for slots 160, 20, 163 and 22 and 4 only for slot
                ' 162. Slots 20, 22 and 162 also take keys different from 411.
                labels(160) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 3, 234, 1040)
                labels(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(733694), 3, 234, 1040)
                labels(163) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 3, 234, 1040)
                labels(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775400), 3, 234, 1040)
                labels(162) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605377), 4, 234, 1040)

                labels(98) = state.BuildHeading(ResourceStrings.Lookup(564143))
                labels(13) = state.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)
                LabelLayout.AddStandardRow(2599, labels, state, 150)

                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                ' 220 replaces the 50 used by the other Body cases, so these four buttons get
                ' different bounds.
                state.SetBounds(220, 60)
                ' These four buttons use their own keys rather than repeating slots 160, 20 and
                ' 163. Slot 166 still repeats key 775400 from slot 22.
                labels(164) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775415), 2, 234, 1041)
                labels(149) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(722708), 2, 234, 1041)
                labels(167) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775442), 2, 234, 1041)
                labels(166) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775400), 2, 234, 1041)

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                ' 220 here as well, where 411 uses 150 and 413 and 414 use 165.
                state.SetBounds(220, 300)
                ' Slots 150 and 152 use keys found only in 412. Slots 155, 159 and 151 keep the
                ' same key pairs as 411.
                labels(150) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775505), ResourceStrings.Lookup(775606))
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775671), ResourceStrings.Lookup(775766))
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                labels(159) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775207), ResourceStrings.Lookup(774930))
                ' The second key 717391 replaces the 774935 that 411 pairs with 717659, because
                ' 412 no longer uses 774935 for slot 20.
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(717391))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775230), ResourceStrings.Lookup(631304))
                ' The second key 775400 matches the text key of slots 22 and 166 in this case.
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775831), ResourceStrings.Lookup(775400))

            ' 413 keeps 411's sequence except for the section under heading 99 and the option
            ' block, which omits slot 150.
            Case 413
                caption = ResourceStrings.Lookup(596287)
                upperBound = 170
                ReDim labels(upperBound)

                state.Add(275, 270, True)
                labels(1) = state.BuildRow(0, 2594, 620, ResourceStrings.Lookup(774424), 170)

                ' 413 and 414 share this heading key and a button that passes 1 instead of 0, with
                ' 2609, 621 and a width value of 180 instead of 220.
                labels(99) = state.BuildHeading(ResourceStrings.Lookup(775864))
                labels(7) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775925), 1, 2609, 621, "", 180)

                labels(91) = state.BuildHeading(ResourceStrings.Lookup(315051))
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)

                labels(39) = state.BuildHeading(ResourceStrings.Lookup(774536))
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(774601), ResourceStrings.Lookup(559404), 1286, 623)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(774648), ResourceStrings.Lookup(774699), 518, 614)

                labels(38) = state.BuildHeading(ResourceStrings.Lookup(774718))
                labels(10) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT0_LTP5, ResourceStrings.Lookup(774777), ResourceStrings.Lookup(774860), 1286, 615)
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.CoverageProb, ResourceStrings.Lookup(774891), ResourceStrings.Lookup(559426), 518, 616)

                state.Add(50, 60)
                labels(96) = state.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                state.Deactivate()
                labels(46) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                state.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Body, labels, state)
                labels(90) = state.AddDefaultCheckBox()

                labels(97) = state.BuildHeading(ResourceStrings.Lookup(563854))
                labels(160) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 4, 234, 1040)
                labels(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 3, 234, 1040)
                labels(163) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 4, 234, 1040)
                labels(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 3, 234, 1040)
                labels(162) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754146), 4, 234, 1040)

                labels(98) = state.BuildHeading(ResourceStrings.Lookup(564143))
                labels(13) = state.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)
                LabelLayout.AddStandardRow(2599, labels, state, 150)

                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                state.SetBounds(50, 60)
                labels(164) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 2, 234, 1041)
                labels(149) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 2, 234, 1041)
                labels(167) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 2, 234, 1041)
                labels(166) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 2, 234, 1041)

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                ' The options here start at slot 152 and use 165 as the first bound. Slot 150 is
                ' never written in 413, so it stays Nothing.
                state.SetBounds(165, 300)
                ' Slot 152 gets key 775948 here, while 414 uses 776152 with the same second key
                ' 776039.
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775948), ResourceStrings.Lookup(776039))
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(255454))
                labels(159) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775207), ResourceStrings.Lookup(774930))
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(774935))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775230), ResourceStrings.Lookup(631304))
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775253), ResourceStrings.Lookup(774948))

            ' 414 is 413's sequence with a heading and combo added at slots 30 and 33, plus two
            ' changed keys in the option block.
            Case 414
                caption = ResourceStrings.Lookup(596287)
                upperBound = 170
                ReDim labels(upperBound)

                state.Add(275, 270, True)
                labels(1) = state.BuildRow(0, 2594, 620, ResourceStrings.Lookup(774424), 170)

                labels(30) = state.BuildHeading(ResourceStrings.Lookup(776088))
                ' The combo follows the same six-argument form as slot 33 in 412, with its own
                ' keys and 2600, 622, 110.
                labels(33) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776119), ResourceStrings.Lookup(1979), 2600, 622, 110)

                labels(99) = state.BuildHeading(ResourceStrings.Lookup(775864))
                labels(7) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(775925), 1, 2609, 621, "", 180)

                labels(91) = state.BuildHeading(ResourceStrings.Lookup(315051))
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.N_GE3, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(769156), 309, 1027)

                labels(39) = state.BuildHeading(ResourceStrings.Lookup(774536))
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT_P5, ResourceStrings.Lookup(774601), ResourceStrings.Lookup(559404), 1286, 623)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.CL, ResourceStrings.Lookup(774648), ResourceStrings.Lookup(774699), 518, 614)

                labels(38) = state.BuildHeading(ResourceStrings.Lookup(774718))
                labels(10) = state.AddRange(PASS_15.Enums._RangeType.Corr_GT0_LTP5, ResourceStrings.Lookup(774777), ResourceStrings.Lookup(774860), 1286, 615)
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.CoverageProb, ResourceStrings.Lookup(774891), ResourceStrings.Lookup(559426), 518, 616)

                state.Add(50, 60)
                labels(96) = state.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                state.Deactivate()
                labels(46) = state.AddCombo(PASS_15.Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 235, 3)
                state.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Body, labels, state)
                labels(90) = state.AddDefaultCheckBox()

                labels(97) = state.BuildHeading(ResourceStrings.Lookup(563854))
                labels(160) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 4, 234, 1040)
                labels(20) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 3, 234, 1040)
                labels(163) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 4, 234, 1040)
                labels(22) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 3, 234, 1040)
                labels(162) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(754146), 4, 234, 1040)

                labels(98) = state.BuildHeading(ResourceStrings.Lookup(564143))
                labels(13) = state.AddTextBox(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564175), "", 1034, 510, 0, 80)
                LabelLayout.AddStandardRow(2599, labels, state, 150)

                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                state.SetBounds(50, 60)
                labels(164) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774930), 2, 234, 1041)
                labels(149) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774935), 2, 234, 1041)
                labels(167) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(631304), 2, 234, 1041)
                labels(166) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(774948), 2, 234, 1041)

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                state.SetBounds(165, 300)
                ' The first key, 776152, is the only change from 413's slot 152.
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776152), ResourceStrings.Lookup(776039))
                ' 13452 replaces 255454 as the second key of slot 155. It is the same key that
                ' slot 154 uses in 418 and 419.
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600408), ResourceStrings.Lookup(13452))
                labels(159) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775207), ResourceStrings.Lookup(774930))
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(717659), ResourceStrings.Lookup(774935))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775230), ResourceStrings.Lookup(631304))
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(775253), ResourceStrings.Lookup(774948))

            ' 418 and 419 use a second sequence. Headings move to slots 14, 38, 39 and 292 to 301,
            ' several controls are built with AddOption instead of AddButton or AddTextBox,
            ' LoadEntryValues gets PageKinds.Footer, and PushState precedes the last section.
            Case 418
                caption = ResourceStrings.Lookup(596287)
                upperBound = 301
                ' ReDim labels(301) gives 302 slots, 0 to 301. Headings at 300 and 301 are the
                ' highest writes, so any smaller bound would raise IndexOutOfRangeException on
                ' those lines.
                ReDim labels(upperBound)

                ' 214 is the only value that differs from 419's opening Add, which passes 235.
                state.Add(214, 270, True)
                ' Unlike the Body cases, BuildRow takes four arguments here. Its third argument is
                ' produced by state.NormalizeSelection from a looked-up key and an empty string,
                ' and 150 replaces 170 as the last value.
                labels(1) = state.BuildRow(0, 2624, state.NormalizeSelection(ResourceStrings.Lookup(776231), ""), 150)

                labels(14) = state.BuildHeading(ResourceStrings.Lookup(229646))
                labels(10) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 3640, "", 110)

                ' Slots 38, 39 and 292 are three headings in a row with no entries between them.
                ' The two range rows that follow are built after all three.
                labels(38) = state.BuildHeading(ResourceStrings.Lookup(559349))
                labels(39) = state.BuildHeading(ResourceStrings.Lookup(301646))
                labels(292) = state.BuildHeading(ResourceStrings.Lookup(559360))
                ' Power and Alpha range types appear only in 418 and 419. Their first keys, 559391
                ' and 559413, come back later as second keys of the list options.
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1527)

                labels(293) = state.BuildHeading(ResourceStrings.Lookup(315051))
                ' Slots 7 and 6 share RangeType.NGroup_Controls and differ only in their keys and
                ' in 1528 versus 1529.
                labels(5) = state.AddRange(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(776298), ResourceStrings.Lookup(698112), 354, 1530)
                labels(7) = state.AddRange(PASS_15.Enums._RangeType.NGroup_Controls, ResourceStrings.Lookup(776357), ResourceStrings.Lookup(20279), 339, 1528)
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup_Controls, ResourceStrings.Lookup(776416), ResourceStrings.Lookup(222935), 339, 1529)

                labels(294) = state.BuildHeading(ResourceStrings.Lookup(559948))
                ' AddToolButton takes only a tool kind. Its result goes into slot 123 before the
                ' three range rows under heading 294.
                labels(123) = state.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(698293), ResourceStrings.Lookup(586055), 353, 1085)
                ' 418 builds slot 3 as Prop01 with its own keys, where 419 uses an SD range.
                labels(3) = state.AddRange(PASS_15.Enums._RangeType.Prop01, ResourceStrings.Lookup(776481), ResourceStrings.Lookup(37082), 346, 647)
                labels(4) = state.AddRange(PASS_15.Enums._RangeType.R2_GE0, ResourceStrings.Lookup(776540), ResourceStrings.Lookup(26057), 341, 1536)

                ' Add(90, 60) is the same in both cases of this group.
                state.Add(90, 60)
                ' Heading 296 takes the role slot 96 has in the Body cases. The four check boxes
                ' below keep the same slots and arguments.
                labels(296) = state.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                state.Deactivate()
                ' Slot 46 is built with AddOption here instead of AddCombo, still inside the
                ' Deactivate/Activate pair, so only this entry is affected by Deactivate.
                labels(46) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                state.Activate()

                ' Footer replaces the Body kind used by 411 to 414 at this point in the sequence.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, labels, state)
                labels(90) = state.AddDefaultCheckBox()

                labels(300) = state.BuildHeading(ResourceStrings.Lookup(563854))
                ' SetBounds runs after heading 300 is built, so only the seven list options below
                ' use (65, 60).
                state.SetBounds(65, 60)
                ' Each AddOption here pairs a prefix key (605911, or 776599 for slots 31 and 32)
                ' with a second key. 559391 and 559413 are the labels of the Power and Alpha
                ' ranges in slots 9 and 8.
                labels(20) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559391))
                labels(22) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559413))
                labels(30) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(762802))
                labels(31) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776599), ResourceStrings.Lookup(776620))
                labels(32) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776599), ResourceStrings.Lookup(776627))
                labels(33) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(776634))
                labels(34) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(772232))

                labels(301) = state.BuildHeading(ResourceStrings.Lookup(564143))
                ' Slot 13 uses AddOption with TextBox2 here, whereas 411 to 414 call AddTextBox
                ' for the same slot.
                labels(13) = state.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' 2625 is passed here; 419 passes 2633 and the Body cases 2599.
                LabelLayout.AddStandardRow(2625, labels, state, 150)

                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                ' These bounds repeat the (65, 60) set before the previous block, so both list
                ' blocks use the same values.
                state.SetBounds(65, 60)
                ' This block mirrors slots 20 to 34, with prefix keys 595758 and 776641 in place
                ' of 605911 and 776599. It keeps the same second keys in the same order.
                labels(21) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559391))
                labels(35) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559413))
                labels(36) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(762802))
                labels(37) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776641), ResourceStrings.Lookup(776620))
                labels(40) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776641), ResourceStrings.Lookup(776627))
                labels(41) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(776634))
                labels(42) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(772232))

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                ' PushState is called on the state as the sections above left it. Then
                ' SetBounds(65, 140) applies to the nine combo options that follow.
                state.PushState()
                state.SetBounds(65, 140)
                ' All nine slots from 150 to 158 are written here, though in mixed order. Seven of
                ' their second keys repeat the second keys of the list options above, while 643963
                ' and 13452 appear only in this block.
                labels(150) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776662), ResourceStrings.Lookup(643963))
                labels(154) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776705), ResourceStrings.Lookup(13452))
                labels(157) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776728), ResourceStrings.Lookup(776620))
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776753), ResourceStrings.Lookup(776627))
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776778), ResourceStrings.Lookup(762802))
                labels(156) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776803), ResourceStrings.Lookup(776634))
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776828), ResourceStrings.Lookup(772232))

            ' 419 repeats 418 with these differences: 235 in the opening Add, new keys and a
            ' changed number for slot 2, an SD range in slot 3, a new key for slot 4, 2633 for
            ' AddStandardRow, and key 777032 in place of 776634 in slots 33, 41 and 152.
            Case 419
                caption = ResourceStrings.Lookup(596287)
                upperBound = 301
                ReDim labels(upperBound)

                ' 235 here, against 214 in 418.
                state.Add(235, 270, True)
                labels(1) = state.BuildRow(0, 2624, state.NormalizeSelection(ResourceStrings.Lookup(776231), ""), 150)

                labels(14) = state.BuildHeading(ResourceStrings.Lookup(229646))
                labels(10) = state.AddButton(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(596462), 1, 446, 3640, "", 110)

                labels(38) = state.BuildHeading(ResourceStrings.Lookup(559349))
                labels(39) = state.BuildHeading(ResourceStrings.Lookup(301646))
                labels(292) = state.BuildHeading(ResourceStrings.Lookup(559360))
                labels(9) = state.AddRange(PASS_15.Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                labels(8) = state.AddRange(PASS_15.Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1527)

                labels(293) = state.BuildHeading(ResourceStrings.Lookup(315051))
                labels(5) = state.AddRange(PASS_15.Enums._RangeType.NGroup, ResourceStrings.Lookup(776298), ResourceStrings.Lookup(698112), 354, 1530)
                labels(7) = state.AddRange(PASS_15.Enums._RangeType.NGroup_Controls, ResourceStrings.Lookup(776357), ResourceStrings.Lookup(20279), 339, 1528)
                labels(6) = state.AddRange(PASS_15.Enums._RangeType.NGroup_Controls, ResourceStrings.Lookup(776416), ResourceStrings.Lookup(222935), 339, 1529)

                labels(294) = state.BuildHeading(ResourceStrings.Lookup(559948))
                labels(123) = state.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Slot 2 keeps RangeType.Ratio_GT0 but uses key 776853 and 1297, where 418 uses
                ' 698293 and 1085.
                labels(2) = state.AddRange(PASS_15.Enums._RangeType.Ratio_GT0, ResourceStrings.Lookup(776853), ResourceStrings.Lookup(586055), 353, 1297)
                ' Slot 3 becomes an SD range whose second key, 586055, is the same as slot 2's,
                ' with 681 and 650.
                labels(3) = state.AddRange(PASS_15.Enums._RangeType.SD, ResourceStrings.Lookup(776928), ResourceStrings.Lookup(586055), 681, 650)
                ' Only the first key, 776987, differs from 418's slot 4.
                labels(4) = state.AddRange(PASS_15.Enums._RangeType.R2_GE0, ResourceStrings.Lookup(776987), ResourceStrings.Lookup(26057), 341, 1536)

                state.Add(90, 60)
                labels(296) = state.BuildHeading(ResourceStrings.Lookup(563484))
                labels(11) = state.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                labels(161) = state.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, state.Indent + 20)
                labels(47) = state.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, state.Indent + 20)
                labels(28) = state.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                state.Deactivate()
                labels(46) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                state.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, labels, state)
                labels(90) = state.AddDefaultCheckBox()

                labels(300) = state.BuildHeading(ResourceStrings.Lookup(563854))
                state.SetBounds(65, 60)
                labels(20) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559391))
                labels(22) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(559413))
                labels(30) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(762802))
                labels(31) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776599), ResourceStrings.Lookup(776620))
                labels(32) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776599), ResourceStrings.Lookup(776627))
                ' 777032 replaces the 776634 that 418 uses in this position; slots 41 and 152
                ' change the same way.
                labels(33) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(777032))
                labels(34) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(772232))

                labels(301) = state.BuildHeading(ResourceStrings.Lookup(564143))
                labels(13) = state.AddOption(PASS_15.Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' 2633 is the one argument that differs from 418's AddStandardRow call.
                LabelLayout.AddStandardRow(2633, labels, state, 150)

                state.Add(170, 150)
                labels(18) = state.BuildHeading(ResourceStrings.Lookup(564322))
                state.SetBounds(65, 60)
                labels(21) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559391))
                labels(35) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(559413))
                labels(36) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(762802))
                labels(37) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776641), ResourceStrings.Lookup(776620))
                labels(40) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(776641), ResourceStrings.Lookup(776627))
                ' Same substitution of 777032 as in slot 33.
                labels(41) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(777032))
                labels(42) = state.AddOption(PASS_15.Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(772232))

                labels(19) = state.BuildHeading(ResourceStrings.Lookup(564588))
                state.PushState()
                state.SetBounds(65, 140)
                labels(150) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776662), ResourceStrings.Lookup(643963))
                labels(154) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776705), ResourceStrings.Lookup(13452))
                labels(157) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776728), ResourceStrings.Lookup(776620))
                labels(155) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776753), ResourceStrings.Lookup(776627))
                labels(158) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                labels(151) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776778), ResourceStrings.Lookup(762802))
                labels(156) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                ' Slot 152 takes 777032 as its second key, matching slots 33 and 41 in this case.
                labels(152) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776803), ResourceStrings.Lookup(777032))
                labels(153) = state.AddOption(PASS_15.Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(776828), ResourceStrings.Lookup(772232))

        End Select

    End Sub
End Module
