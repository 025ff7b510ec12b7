''' <summary>
''' Builds the controls of one of two form designs, picked by procedureId, on the panel passed in,
''' and stores what each builder call returns in a numbered entries slot. Title, itemCount and the
''' rebuilt array go back to the caller through the ByRef parameters. Each case is one straight run
''' of calls on panel, with no loops or branches. Section starts (Add), SetBounds, SetRange,
''' SetStart, SetTextOffset and PushState/PopState change panel settings that later calls pick up,
''' so moving a line can change everything after it even when its slot number stays the same. Some
''' controls are added between a Deactivate and its matching Activate. Outside panel, the code calls
''' StringTable.Lookup for every text, and in the 289 case it also calls LabelLayout.LoadEntryValues
''' and LabelLayout.AddStandardRow, which receive the array partway through the build.
''' </summary>
Module FormLayoutModule
    ''' <summary>
    ''' Fills title, itemCount and entries for the design chosen by procedureId and hands them back
    ''' through the ByRef parameters. Only 289 and 288 are handled; any other id leaves all three as
    ''' they were. Each entries slot number is fixed, not a position on the form, so a slot number
    ''' may be written only once within a case.
    ''' </summary>
    Public Sub BuildLayout(ByRef procedureId As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef entries As String(), ByRef panel As LabelLayout.PanelState)
        ' rowIds is used only in the 289 case, where two of its fields are set before it is passed
        ' to LabelLayout.AddStandardRow. The 288 case leaves it as declared.
        Dim rowIds As LabelLayout.ControlIds
        ' levelText is scratch text that is reassigned many times in the 288 case. Each value has
        ' to be used by the very next control call, because the next NormalizeSelection replaces
        ' it. The 289 case never uses it.
        Dim levelText As String
        ' All of these locals are assigned and read only in the 288 case, so in the 289 case they
        ' keep the Integer default of 0. They are passed as numeric arguments to many calls, so
        ' changing one affects every control that receives it.
        Dim levelOffset, varOffset, meanWidth, varWidth, columnShift, groupLeft, levelLeft, rowLeft, spareLeft, levelWidth, listWidth, comboWidth, varLeft As Integer
        ' procedureId is ByRef but only read here, so the caller gets its own value back
        ' unchanged.
        Select Case procedureId
            Case 289 : title = StringTable.Lookup(633188)
                ' Because itemCount also drives the ReDim below, the caller receives the upper
                ' bound rather than a length. The array it gets back has 323 slots (0 to 322), and
                ' most of them are left empty.
                itemCount = 322
                ' ReDim without Preserve discards the array the caller passed in and creates
                ' indices 0 to itemCount. entries(322) is the highest slot written in this case,
                ' so lowering itemCount below 322 raises IndexOutOfRangeException. Slot 0 and
                ' every slot not assigned below stay Nothing.
                ReDim entries(itemCount)
                'Time variable
                panel.Add(135, 270, True)
                ' The lookup text goes through NormalizeSelection with an empty second argument
                ' before BuildRow uses it. The 288 case uses the same call to prepare the text it
                ' appends to captions.
                entries(1) = panel.BuildRow(1, 890, panel.NormalizeSelection(StringTable.Lookup(616494), ""), 150)
                ' The slot numbers jump (1, 307, 10, 163, 38 and so on) and do not follow the
                ' order of the calls.
                entries(307) = panel.BuildHeading(StringTable.Lookup(559110))
                ' AddInputControl takes the control type, two lookup texts and optional trailing
                ' numbers. entries(4) below passes no number, so it gets whatever defaults the
                ' method supplies.
                entries(10) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(633303), StringTable.Lookup(633322), 170)
                entries(163) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616565), StringTable.Lookup(559324), 110)
                entries(38) = panel.BuildHeading(StringTable.Lookup(559349))
                entries(292) = panel.BuildHeading(StringTable.Lookup(559360))
                ' The two trailing numbers differ for each range input. The label lookups used for
                ' entries(8) come back in the 288 case with 369 and 1112 in place of 311 and 1029.
                entries(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                entries(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                entries(293) = panel.BuildHeading(StringTable.Lookup(315051))
                entries(6) = panel.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(323384), 309, 2015)
                entries(294) = panel.BuildHeading(StringTable.Lookup(559948))
                entries(4) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(633361), StringTable.Lookup(633410))
                entries(305) = panel.BuildSubHeading(StringTable.Lookup(560498))
                ' The state pushed here is restored by the PopState after the two within-subject
                ' range inputs. The 95/200 bounds therefore apply only to the label titles and
                ' those two inputs.
                panel.PushState()
                panel.SetBounds(95, 200)
                ' This label title uses the same lookup as entries(311) in group 2, and
                ' entries(321) shares its lookup with entries(322), so both groups show the same
                ' pair of column titles.
                entries(306) = panel.AddLabelTitle(StringTable.Lookup(560545))
                ' Every Deactivate in this routine is followed by a matching Activate before the
                ' next ordinary control is added. Keep the pairs balanced when adding controls
                ' inside or between them.
                panel.Deactivate()
                ' This label title is added under Deactivate and passes an explicit 128, where
                ' entries(306) passes no number.
                entries(321) = panel.AddLabelTitle(StringTable.Lookup(560566), 128)
                panel.Activate()

                'Repeated Measures Analysis: Assumptions
                'Group 1 - Within Subject Effects
                entries(161) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(633447), StringTable.Lookup(1976), 308, 233)
                ' Both within-subject inputs pass 308 as the fourth argument and differ only in
                ' the fifth (233 and 234). They are the first two ids in the AddRow list further
                ' down.
                entries(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(633508), StringTable.Lookup(20279), 308, 234)
                ' Moving this PopState earlier would take the 95/200 bounds away from the two
                ' inputs above. Moving it later would carry those bounds into group 2.
                panel.PopState()
                'Group 2 - Lower-level Between Subject Factors
                panel.SetRange(3, 346, 60)
                entries(311) = panel.AddLabelTitle(StringTable.Lookup(560545), 343)
                panel.Deactivate()
                entries(322) = panel.AddLabelTitle(StringTable.Lookup(560566), 415)
                panel.Activate()
                ' Group 2 alternates an active list box with a range input added under Deactivate,
                ' in the pairs 168/162, 169/164, 170/165 and 171/166. The fourth argument of the
                ' range inputs runs 307, 308, 307, 308, and apart from the lookups their other
                ' arguments are identical.
                entries(168) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(633569), StringTable.Lookup(560810))
                panel.Deactivate()
                ' The trailing 415 is the same value passed for the entries(322) label title. All
                ' four range inputs in this group use it.
                entries(162) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 236, "", 200, 3, 415)
                panel.Activate()
                entries(169) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(633590), StringTable.Lookup(560935))
                panel.Deactivate()
                entries(164) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 236, "", 200, 3, 415)
                panel.Activate()
                entries(170) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(633609), StringTable.Lookup(561060))
                panel.Deactivate()
                entries(165) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 236, "", 200, 3, 415)
                panel.Activate()
                entries(171) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(633628), StringTable.Lookup(604758))
                panel.Deactivate()
                entries(166) = panel.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 308, 236, "", 200, 3, 415)
                panel.Activate()
                ' These ids are the entries slots filled just above, in the order they were added.
                ' If any of those slots is renumbered, this list has to change with it.
                panel.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165, 171, 166})
                'Group 3 Repeated Measures Error Matrix
                panel.Add(125, 60, True)
                ' A new section opens with panel.Add(125, 60, True) just above. Its heading uses
                ' the same lookup as entries(67) in the 288 case.
                entries(296) = panel.BuildHeading(StringTable.Lookup(563484))
                ' This call passes a lookup text as the fourth argument of AddCheckBox. The next
                ' two calls pass an integer computed from panel.Indent, and entries(178) passes
                ' both.
                entries(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(605624))
                ' panel.Indent is read when the call is made, so these two check boxes sit 20 in
                ' from the current indent rather than at a fixed column.
                entries(179) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                entries(173) = panel.AddCheckBox(StringTable.Lookup(627259), 1, 1032, StringTable.Lookup(563794))
                entries(178) = panel.AddCheckBox(StringTable.Lookup(633647), 1, 237, StringTable.Lookup(633740), panel.Indent + 20)
                ' BuildItemList gets -5 here, while the 288 case passes 30 for entries(41).
                entries(40) = panel.BuildItemList(-5)
                ' panel.Indent + 40 is 20 more than the Indent + 20 passed to the check boxes
                ' above. The same first lookup and the leading 100 come back in the 288 case for
                ' entries(22).
                entries(7) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(633753), StringTable.Lookup(633774), 100, panel.Indent + 40, 80)
                entries(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                ' This combo box is added under Deactivate with an empty caption and the numbers 0
                ' and 205.
                entries(112) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' LoadEntryValues gets the array as it stands at this point. Slots assigned after
                ' this call, from the default check box onward, are still Nothing while it runs.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, entries, panel)
                entries(90) = panel.AddDefaultCheckBox()

                entries(300) = panel.BuildHeading(StringTable.Lookup(563854))
                entries(20) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))
                entries(22) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(633797))
                entries(301) = panel.BuildHeading(StringTable.Lookup(564143))
                entries(13) = panel.AddInputControl(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' Slots 56 and 57 are not assigned anywhere else in this case. Only these two
                ' fields of rowIds are set before the row is built.
                rowIds.Slot54 = 56
                rowIds.Slot55 = 57
                ' AddStandardRow receives the code 891, rowIds, the whole array and panel. The
                ' BuildRow call for entries(1) received 890 and the same trailing 150.
                LabelLayout.AddStandardRow(891, rowIds, entries, panel, 150)

                ' Two sections in this case open with panel.Add(170, 150) and no third argument:
                ' this one, and the one before entries(18).
                panel.Add(170, 150)
                entries(16) = panel.BuildHeading(StringTable.Lookup(617222))
                entries(174) = panel.AddCheckBox(StringTable.Lookup(617257), 1, 1032)
                ' ScatterPlotButton takes no argument here, while the 288 case passes panel.Indent
                ' + 10.
                entries(54) = panel.ScatterPlotButton()
                panel.Deactivate()
                ' This check box is added under Deactivate and passes 0 as its second argument and
                ' the integer 166 as its fourth.
                entries(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()
                panel.Add(170, 150)
                entries(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' The 90/60 bounds set here cover entries(21) and the heading entries(19), and
                ' they are the values PushState saves just below.
                panel.SetBounds(90, 60)
                entries(21) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The three combo boxes below come after SetBounds(115, 140), and their slots are
                ' filled in the order 156, 154, 157 rather than in ascending order.
                panel.PushState()
                panel.SetBounds(115, 140)
                entries(156) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                entries(154) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                entries(157) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))


            Case 288 : title = StringTable.Lookup(633832)
                ' columnShift is set on the same line as itemCount and is read only to derive
                ' levelOffset and varOffset below.
                itemCount = 393 : columnShift = 42
                ' Indices here run 0 to 393, and entries(393), the first tool button, is the top
                ' slot, so itemCount cannot drop below 393. The array is rebuilt for each case, so
                ' slot numbers in this case do not clash with the same numbers in the other case.
                ReDim entries(itemCount)

                panel.Add(155, 240, True)
                entries(218) = panel.BuildHeading(StringTable.Lookup(633978))
                entries(393) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet)
                ' AddGroupSizeInput is called only here. It takes the NGroup range type and two
                ' lookups, with no numbers.
                entries(1) = panel.AddGroupSizeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(634049), StringTable.Lookup(634076))
                panel.Deactivate()
                entries(2) = panel.AddCheckBox(StringTable.Lookup(634123), 1, 1680, 470)
                panel.Activate()
                ' This call uses the same label lookups as entries(8) in the 289 case, but passes
                ' 369 and 1112 as the numeric arguments.
                entries(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 369, 1112)

                ' The second lookup and the trailing 110 are the same as for entries(163) in the
                ' 289 case.
                entries(4) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(634134), StringTable.Lookup(559324), 110)
                entries(123) = panel.BuildHeading(StringTable.Lookup(559948))
                ' This is a second InputSpreadsheet tool button after entries(393). The same kind
                ' is added again for entries(10), entries(168) and entries(215).
                entries(157) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet)
                ' The two lookups are joined before NormalizeSelection, so the combined text is
                ' normalized once as a single string.
                levelText = StringTable.Lookup(634159)
                levelText = levelText & StringTable.Lookup(634423)
                ' Only the joined level text goes through NormalizeSelection. The leading lookup
                ' of the caption is concatenated as it is.
                entries(56) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(634504), StringTable.Lookup(634521) & panel.NormalizeSelection(levelText, ""), 0, 140)

                ' These four positions are set once. Of them, only groupLeft is reassigned later,
                ' for group 3.
                groupLeft = 65
                levelLeft = 135
                rowLeft = 265
                spareLeft = 405
                ' Worked values: levelOffset = 65 - 42 = 23 and varOffset = 135 - 42 = 93. They
                ' are computed once here, so reassigning groupLeft later for group 3 does not
                ' change them. Changing columnShift moves both offsets together, while the label
                ' titles keep groupLeft and levelLeft as given.
                levelOffset = groupLeft - columnShift
                varOffset = levelLeft - columnShift
                ' The six values from here stay fixed for the rest of the case. Level combo boxes
                ' get levelWidth, 0 and levelOffset, and list boxes get listWidth, 0 and
                ' varOffset. Mean combo boxes get comboWidth, rowLeft and meanWidth, with
                ' groupLeft in place of rowLeft in group 3. Each Combo_VarSel_N_81 gets varLeft,
                ' rowLeft and varWidth.
                meanWidth = 140
                varWidth = 3
                levelWidth = 60
                listWidth = 120
                comboWidth = 120
                varLeft = 333

                entries(155) = panel.BuildSubHeading(StringTable.Lookup(634568))

                'Set up for group 1
                entries(391) = panel.AddLabelTitle(StringTable.Lookup(634667), groupLeft)
                panel.Deactivate()

                entries(325) = panel.AddLabelTitle(StringTable.Lookup(634682), levelLeft)
                entries(323) = panel.AddLabelTitle(StringTable.Lookup(634682), levelLeft)
                panel.Activate()

                ' Each row normalizes its own lookup just before the level combo box that appends
                ' the result to its caption.
                levelText = panel.NormalizeSelection(StringTable.Lookup(634715), "")
                ' Each row of groups 1 and 2 uses four slots at base, base + 1, base + 3 and base
                ' + 4, and the base steps by 6: 300, 306, 312, 318. Combo boxes take levelOffset
                ' and list boxes take varOffset as their last argument.
                entries(300) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(634893), StringTable.Lookup(634914) & levelText, levelWidth, 0, levelOffset)


                ' This Deactivate covers three controls: the list box, the mean combo box and the
                ' Combo_VarSel_N_81. So in every row of groups 1 and 2, only the level combo box
                ' is added while the panel is active.
                panel.Deactivate()
                ' levelText is replaced only after the combo box above has used the previous text,
                ' so the list box gets its own normalized text.
                levelText = panel.NormalizeSelection(StringTable.Lookup(634979), "")


                entries(301) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(635066), StringTable.Lookup(635081) & levelText, listWidth, 0, varOffset)
                ' Slot base + 2 (302, 308, 314 and 320) is never filled in this case.
                entries(303) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(635181), comboWidth, rowLeft, meanWidth)
                ' varLeft (333) takes the position where mean combo boxes pass comboWidth, and
                ' varWidth (3) takes the position where they pass meanWidth.
                entries(304) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(635317), StringTable.Lookup(635340), varLeft, rowLeft, varWidth)

                panel.Activate()

                ' Rows 1 and 3 share lookup 634893 for the level combo box and 635317 for the
                ' variable combo box, and rows 2 and 4 share 635593 and 635981. Every list box
                ' uses 635066 and every mean combo box uses 635162.
                levelText = panel.NormalizeSelection(StringTable.Lookup(635415), "")
                entries(306) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635593), StringTable.Lookup(635612) & levelText, levelWidth, 0, levelOffset)
                panel.Deactivate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(635677), "")
                entries(307) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(635066), StringTable.Lookup(635764) & levelText, listWidth, 0, varOffset)
                entries(309) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(635845), comboWidth, rowLeft, meanWidth)
                entries(310) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(635981), StringTable.Lookup(635998), varLeft, rowLeft, varWidth)
                panel.Activate()

                'Set up for group 2
                entries(156) = panel.BuildSubHeading(StringTable.Lookup(636073))
                entries(392) = panel.AddLabelTitle(StringTable.Lookup(634667), groupLeft)
                panel.Deactivate()

                entries(324) = panel.AddLabelTitle(StringTable.Lookup(634682), levelLeft)
                entries(298) = panel.AddLabelTitle(StringTable.Lookup(634682), levelLeft)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(636182), "")
                entries(312) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(634893), StringTable.Lookup(636360) & levelText, levelWidth, 0, levelOffset)
                panel.Deactivate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(636423), "")
                entries(313) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(635066), StringTable.Lookup(636510) & levelText, listWidth, 0, varOffset)
                entries(315) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(636589), comboWidth, rowLeft, meanWidth)
                entries(316) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(635317), StringTable.Lookup(636723), varLeft, rowLeft, varWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(636796), "")
                entries(318) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635593), StringTable.Lookup(636974) & levelText, levelWidth, 0, levelOffset)
                panel.Deactivate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(637037), "")
                entries(319) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(635066), StringTable.Lookup(637124) & levelText, listWidth, 0, varOffset)
                entries(321) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(637203), comboWidth, rowLeft, meanWidth)
                entries(322) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(635981), StringTable.Lookup(637337), varLeft, rowLeft, varWidth)

                panel.Activate()

                'Set up group 3
                entries(327) = panel.BuildSubHeading(StringTable.Lookup(637410))

                panel.Deactivate()

                ' These five sub-headings repeat the text of entries(327) and fill slots 328 to
                ' 332. Only entries(327) is added while the panel is active.
                entries(328) = panel.BuildSubHeading(StringTable.Lookup(637410))
                entries(329) = panel.BuildSubHeading(StringTable.Lookup(637410))
                entries(330) = panel.BuildSubHeading(StringTable.Lookup(637410))
                entries(331) = panel.BuildSubHeading(StringTable.Lookup(637410))
                entries(332) = panel.BuildSubHeading(StringTable.Lookup(637410))
                panel.Activate()

                levelText = ""

                ' groupLeft is reused here as the left position for the combo boxes in group 3.
                ' levelOffset still holds the value derived from the first groupLeft.
                groupLeft = panel.Indent + 80
                ' Each check box in group 3 takes the freshly normalized levelText as its fourth
                ' argument. Its paired combo box does not use it.
                levelText = panel.NormalizeSelection(StringTable.Lookup(637435), "")

                ' Each check box in this block is paired with a combo box three slots higher:
                ' 341/344, 347/350, 352/355 and so on up to 387/390. The combo box is always added
                ' while the panel is deactivated. Keep both the pairing and the +3 step when
                ' inserting rows.
                entries(341) = panel.AddCheckBox(StringTable.Lookup(637494), 0, 193, levelText)
                panel.Deactivate()

                ' The left position of every combo box in group 3 is groupLeft, computed once from
                ' panel.Indent. A later change to Indent does not move these combo boxes.
                entries(344) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(637539), comboWidth, groupLeft, meanWidth)
                panel.Activate()
                levelText = panel.NormalizeSelection(StringTable.Lookup(637671), "")
                ' This is the only one of the eleven check boxes in group 3 that passes 1 as its
                ' second argument; the others pass 0.
                entries(347) = panel.AddCheckBox(StringTable.Lookup(637730), 1, 193, levelText)
                panel.Deactivate()
                entries(350) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(637775), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(637907), "")
                ' The gap between check-box slots is not constant. It is 6 from 341 to 347, then 5
                ' up to 367, then 4 up to 387, while each combo box stays at its check box + 3.
                entries(352) = panel.AddCheckBox(StringTable.Lookup(637966), 0, 193, levelText)
                panel.Deactivate()
                entries(355) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(638011), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(638143), "")

                entries(357) = panel.AddCheckBox(StringTable.Lookup(638202), 0, 193, levelText)
                panel.Deactivate()

                entries(360) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(638247), comboWidth, groupLeft, meanWidth)
                panel.Activate()
                levelText = panel.NormalizeSelection(StringTable.Lookup(638379), "")
                entries(362) = panel.AddCheckBox(StringTable.Lookup(638438), 0, 193, levelText)
                panel.Deactivate()
                entries(365) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(638483), comboWidth, groupLeft, meanWidth)
                panel.Activate()
                levelText = panel.NormalizeSelection(StringTable.Lookup(638615), "")
                entries(367) = panel.AddCheckBox(StringTable.Lookup(638674), 0, 193, levelText)
                panel.Deactivate()
                entries(370) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(638719), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(638851), "")
                entries(371) = panel.AddCheckBox(StringTable.Lookup(638878), 0, 193, levelText)
                panel.Deactivate()
                entries(374) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(638927), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(639061), "")
                entries(375) = panel.AddCheckBox(StringTable.Lookup(639088), 0, 193, levelText)
                panel.Deactivate()
                entries(378) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(639137), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(639271), "")
                entries(379) = panel.AddCheckBox(StringTable.Lookup(639298), 0, 193, levelText)
                panel.Deactivate()
                entries(382) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(639347), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(639481), "")
                entries(383) = panel.AddCheckBox(StringTable.Lookup(639508), 0, 193, levelText)
                panel.Deactivate()

                entries(386) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(639557), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                levelText = panel.NormalizeSelection(StringTable.Lookup(639691), "")
                entries(387) = panel.AddCheckBox(StringTable.Lookup(639702), 0, 193, levelText)
                panel.Deactivate()

                entries(390) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(635162), StringTable.Lookup(639755), comboWidth, groupLeft, meanWidth)
                panel.Activate()

                ' SetStart(110) comes right after this sub-heading and before the combo box for
                ' entries(7), which passes 150.
                entries(40) = panel.BuildSubHeading(StringTable.Lookup(639891))
                panel.SetStart(110)
                entries(7) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(639918), StringTable.Lookup(639937), 150)
                entries(38) = panel.BuildSubHeading(StringTable.Lookup(639966))
                ' The 203/240 bounds are set before the multi-line text box entries(118) and the
                ' item list entries(41).
                panel.SetBounds(203, 240)
                entries(118) = panel.AddInputControl(PASS_15.Enums._ButtonType.MultiLineTextBox, StringTable.Lookup(640005), StringTable.Lookup(640014))
                entries(41) = panel.BuildItemList(30)
                ' This is the only AddLabel call in this case that passes a position (panel.Indent
                ' + 7); the others pass only text.
                entries(217) = panel.AddLabel(StringTable.Lookup(640073), panel.Indent + 7)

                panel.Add(117, 190, True)
                entries(164) = panel.BuildHeading(StringTable.Lookup(640271))

                entries(178) = panel.AddLabel(StringTable.Lookup(640288))
                entries(166) = panel.BuildHeading(StringTable.Lookup(640466))
                entries(245) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(640491), StringTable.Lookup(640508), 100)
                entries(209) = panel.BuildHeading(StringTable.Lookup(640541))
                levelText = panel.NormalizeSelection(StringTable.Lookup(640606), "")
                ' This check box passes 194, where the check boxes in group 3 pass 193.
                entries(159) = panel.AddCheckBox(StringTable.Lookup(640635), 1, 194, levelText)
                entries(9) = panel.BuildSubHeading(StringTable.Lookup(640654))
                ' A StdDev tool button with 573 is followed by an InputSpreadsheet tool button.
                ' The same pair comes back for entries(169) and entries(168).
                entries(216) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev, 573)
                entries(10) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet)
                entries(161) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, StringTable.Lookup(640723), StringTable.Lookup(640748))

                entries(128) = panel.BuildHeading(StringTable.Lookup(640779))

                levelText = panel.NormalizeSelection(StringTable.Lookup(640834), "")
                ' This list box passes 210, while entries(223) below passes 290.
                entries(222) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641042), StringTable.Lookup(641059) & levelText, 210)

                entries(290) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(641094), StringTable.Lookup(595685))
                entries(160) = panel.BuildSubHeading(StringTable.Lookup(641129))
                entries(169) = panel.AddToolButton(PASS_15.Enums._ToolButton.StdDev, 573)
                entries(168) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet)
                levelText = panel.NormalizeSelection(StringTable.Lookup(641198), "")

                entries(223) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641237), StringTable.Lookup(641254) & levelText, 290)
                ' panel.Indent + 10 and panel.Margin - 10 are read at each call. So this control,
                ' entries(292), entries(295) and entries(296) follow whatever values those
                ' properties hold at that moment.
                entries(224) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, StringTable.Lookup(641273), StringTable.Lookup(641294), panel.Indent + 10, panel.Margin - 10)
                panel.Deactivate()
                ' Under Deactivate, this call passes the fixed numbers 190, 385 and 32 instead of
                ' values taken from panel.
                entries(246) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, StringTable.Lookup(641313), StringTable.Lookup(223899), 190, 385, 32)
                panel.Activate()
                entries(295) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, StringTable.Lookup(641334), StringTable.Lookup(641355), panel.Indent + 10, panel.Margin - 10)
                entries(211) = panel.BuildSubHeading(StringTable.Lookup(641372))
                levelText = panel.NormalizeSelection(StringTable.Lookup(641463), "")
                entries(291) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641502), StringTable.Lookup(641254) & levelText)
                entries(292) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(641519), StringTable.Lookup(601495), 120, panel.Indent + 10, panel.Margin - 10)
                panel.Deactivate()
                ' The two combo boxes under this Deactivate use fixed numbers (65, 290, 66 and 90,
                ' 439, 65), and their slots are filled as 294 and then 293.
                entries(294) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(641542), StringTable.Lookup(641565), 65, 290, 66)
                entries(293) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(641584), StringTable.Lookup(641603), 90, 439, 65)
                panel.Activate()
                entries(296) = panel.AddInputControl(PASS_15.Enums._ButtonType.Combo_VarSel_1_82, StringTable.Lookup(641620), StringTable.Lookup(641659), panel.Indent + 10, panel.Margin - 10)
                entries(212) = panel.BuildSubHeading(StringTable.Lookup(641674))
                entries(215) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet)
                entries(297) = panel.AddInputControl(PASS_15.Enums._ButtonType.MultiLineTextBox, StringTable.Lookup(641707), StringTable.Lookup(13662))

                panel.Add(115, 270, True)
                entries(184) = panel.BuildHeading(StringTable.Lookup(641716))
                entries(20) = panel.BuildSubHeading(StringTable.Lookup(641751))
                levelText = panel.NormalizeSelection(StringTable.Lookup(641808), "")
                entries(185) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641827), StringTable.Lookup(641844) & levelText)
                panel.Deactivate()

                ' This call and the one for entries(208) are identical in type, lookups and
                ' numbers (100, 450, 60). Each is added under Deactivate right after an active
                ' list box.
                entries(186) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641873), StringTable.Lookup(641890), 100, 450, 60)
                panel.Activate()
                entries(213) = panel.BuildSubHeading(StringTable.Lookup(641907))
                entries(207) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641952), StringTable.Lookup(641975))

                panel.Deactivate()

                entries(208) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(641873), StringTable.Lookup(641890), 100, 450, 60)
                panel.Activate()

                entries(225) = panel.AddCheckBox(StringTable.Lookup(642002), 0, 2682)
                entries(158) = panel.BuildHeading(StringTable.Lookup(642055))
                ' SetTextOffset(200) is called before the two list boxes entries(5) and
                ' entries(6).
                panel.SetTextOffset(200)
                entries(5) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(642088), StringTable.Lookup(642111))

                levelText = panel.NormalizeSelection(StringTable.Lookup(642144), "")
                entries(6) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(642360), StringTable.Lookup(642379) & levelText)
                entries(112) = panel.BuildSubHeading(StringTable.Lookup(642414))
                ' SetBounds(160, 100) comes before eight combo boxes whose slots are filled in the
                ' order 142, 144, 143, 145, 151, 153, 152, 154. entries(153) and entries(152)
                ' share their first lookup.
                panel.SetBounds(160, 100)
                entries(142) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642493), StringTable.Lookup(642512))
                entries(144) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642557), StringTable.Lookup(642580))
                entries(143) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642595), StringTable.Lookup(642616))
                entries(145) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642661), StringTable.Lookup(642690))
                entries(151) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642735), StringTable.Lookup(642762))
                entries(153) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642795), StringTable.Lookup(642820))
                entries(152) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642795), StringTable.Lookup(642855))
                entries(154) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642884), StringTable.Lookup(642905))
                entries(117) = panel.BuildSubHeading(StringTable.Lookup(642930))
                ' The same 160/100 bounds are set again after the sub-heading, before five more
                ' combo boxes filled in the order 146, 150, 149, 147, 148.
                panel.SetBounds(160, 100)
                entries(146) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(642991), StringTable.Lookup(643016))
                entries(150) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643047), StringTable.Lookup(643068))
                entries(149) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643091), StringTable.Lookup(643112))
                entries(147) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643147), StringTable.Lookup(643172))
                entries(148) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643201), StringTable.Lookup(643230))

                ' This section opens with panel.Add(120, 60) and no third argument.
                panel.Add(120, 60)
                entries(67) = panel.BuildHeading(StringTable.Lookup(563484))
                entries(68) = panel.AddLabel(StringTable.Lookup(643271))
                entries(69) = panel.BuildHeading(StringTable.Lookup(643427))
                entries(22) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(633753), StringTable.Lookup(643456), 100)
                entries(8) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(643491), StringTable.Lookup(643508), 100)
                entries(26) = panel.AddCheckBox(StringTable.Lookup(643529), 1, 1553)
                ' This heading uses the same lookup as entries(300) in the 289 case, and the
                ' headings for entries(30) and entries(19) below reuse the 289 lookups for
                ' entries(18) and entries(19).
                entries(70) = panel.BuildHeading(StringTable.Lookup(563854))
                entries(45) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(643550), StringTable.Lookup(563965))
                entries(46) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(643569), StringTable.Lookup(595603))
                entries(66) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(643550), StringTable.Lookup(643588))

                panel.Add(145, 140)
                entries(18) = panel.BuildHeading(StringTable.Lookup(34281))
                entries(31) = panel.AddLabel(StringTable.Lookup(643609))
                ' Unlike in the 289 case, ScatterPlotButton gets a position here, read from
                ' panel.Indent at the time of the call.
                entries(17) = panel.ScatterPlotButton(panel.Indent + 10)
                panel.Deactivate()
                panel.Activate()
                entries(30) = panel.BuildHeading(StringTable.Lookup(564322))
                ' The 60/60 bounds cover only the list box below. The next SetBounds restores the
                ' 145/140 pair given to panel.Add for this section, so the combo boxes after it
                ' use that pair.
                panel.SetBounds(60, 60)
                entries(165) = panel.AddInputControl(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(643550), StringTable.Lookup(559413))
                panel.SetBounds(145, 140)
                entries(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The seven combo boxes from here fill slots 170 to 176 in the same order as the
                ' calls.
                entries(170) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643761), StringTable.Lookup(643788))
                entries(171) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643799), StringTable.Lookup(643840))
                entries(172) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643865), StringTable.Lookup(615740))
                entries(173) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643886), StringTable.Lookup(559413))
                entries(174) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643915), StringTable.Lookup(559391))
                entries(175) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643944), StringTable.Lookup(643963))
                entries(176) = panel.AddInputControl(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(643974), StringTable.Lookup(644001))


        End Select

    End Sub
End Module
