''' <summary>
''' Builds the slot array and the panel state for one of several layout designs chosen by an integer
''' id. Each Case sets title from StringTable, replaces i with a new array sized by lastIndex, then
''' calls methods on j in a fixed sequence and stores most of their results in numbered slots of i.
''' Three Cases each serve two ids and re-test designId in nested Select Case blocks wherever those
''' two designs differ. Calls on j whose result is not stored (Add, SetBounds, SetRange, PushState,
''' PopState, Deactivate, Activate) run only for their effect on j, so their place in the sequence
''' shapes every later call. LabelLayout.LoadEntryValues and LabelLayout.AddStandardRow receive i
''' and j together partway through, so they see the array only as filled up to that point.
''' </summary>
Friend Module LayoutBuilder2
    ''' <summary>
    ''' designId picks the design. On return lastIndex holds the highest slot index and i is a
    ''' fresh array of lastIndex + 1 slots, 0 through lastIndex. Slot 0 is never written, and any
    ''' slot a design skips stays Nothing. A designId with no matching Case leaves title, lastIndex
    ''' and i as the caller passed them and adds nothing to j.
    ''' </summary>
    Public Sub BuildLayout(ByRef designId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef i As String(), ByRef j As LabelLayout.PanelState)
        ' Three of the Cases below list two ids and share one body. Each nested Select Case inside
        ' them names exactly the two ids of its enclosing Case and has no Case Else, so exactly
        ' one inner arm runs every time. Slot numbers are reused across Cases for different kinds
        ' of entries. For example, slot 179 is a checkbox in designs 198, 231, 232, 146 and 147
        ' but a range input in design 233, so a slot's meaning depends on designId.
        Select Case designId

            Case 248
                ' Design 248 and all three paired bodies take their title from entry 596287;
                ' design 198 alone uses a different entry.
                title = StringTable.Lookup(596287)
                ' lastIndex must be at least the largest slot written in this case, which is 312 from
                ' i(312) below. ReDim i(312) gives 313 slots, 0 to 312. A smaller lastIndex would make
                ' that assignment throw IndexOutOfRangeException.
                lastIndex = 312
                ReDim i(lastIndex)
                ' Every Case makes an Add call whose last argument is True before slot 1 is built.
                ' Designs 248 and 198 use this three-argument form, while the paired designs
                ' insert a negative third value (-5, -4 or -3) before True.
                j.Add(203, 270, True)
                ' NormalizeSelection runs first and its result becomes BuildRow's text argument.
                ' Each group calls a different BuildRow form: three arguments here, five in design
                ' 198 and four in the paired designs.
                i(1) = j.BuildRow(5, 182, j.NormalizeSelection(StringTable.Lookup(615604), ""))
                i(302) = j.AddCodeLine(StringTable.Lookup(229646))
                ' AddChoice is called with three to six arguments in this method. The trailing
                ' integers, 100 here, appear only on some calls; calls that omit them get whatever
                ' AddChoice does without them.
                i(7) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(615719), StringTable.Lookup(564938), 100)
                i(38) = j.AddCodeLine(StringTable.Lookup(559349))
                i(39) = j.AddCodeLine(StringTable.Lookup(301646))
                i(292) = j.AddCodeLine(StringTable.Lookup(559360))
                ' The Power and Alpha range inputs in slots 9 and 8 are built with the same range
                ' types and integers in every Case. Only the Alpha input's second text entry
                ' changes: it is 601709 in designs 231, 232, 146 and 147, and 559426 elsewhere.
                i(9) = j.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(8) = j.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                i(293) = j.AddCodeLine(StringTable.Lookup(315051))
                ' Slot 6 uses a different range type in each group: N_GE3 here, AtLeastOne in
                ' design 198 and Corr_GTNeg1_LT1 in the paired designs.
                i(6) = j.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(615740), StringTable.Lookup(615785), 309, 2071)
                i(294) = j.AddCodeLine(StringTable.Lookup(559948))
                i(311) = j.BuildSubHeading(StringTable.Lookup(283216))
                i(2) = j.AddRangeInput(PASS_15.Enums._RangeType.GT0_NIM, StringTable.Lookup(565105), StringTable.Lookup(37075), 1016, 272)
                i(3) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(615810), StringTable.Lookup(37089), 959, 273)
                ' BuildItemList takes only the integer 10 and no text; this Case is the only one
                ' that fills slot 40.
                i(40) = j.BuildItemList(10)
                i(304) = j.AddLabel(StringTable.Lookup(615843))
                i(312) = j.BuildSubHeading(StringTable.Lookup(615977))
                i(5) = j.AddRangeInput(PASS_15.Enums._RangeType.COV, StringTable.Lookup(616026), StringTable.Lookup(598268), 962, 2076)
                ' This Add fills no slot, and its values differ per Case: 220, 60 here; 90, 60 in
                ' design 198; 180 or 90 with 60 in the paired designs. In every Case it comes just
                ' before the code line read from entry 563484, which opens the checkbox group.
                j.Add(220, 60)
                i(296) = j.AddCodeLine(StringTable.Lookup(563484))
                ' AddCheckBox appears with three trailing forms in this method: a String lookup as
                ' here, an Integer such as j.Indent + 20 on the next two calls, or no trailing
                ' argument at all (design 198, slot 173).
                i(11) = j.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(616089))
                ' j.Indent is read when this line runs, after the slot 11 checkbox has been added.
                ' The offset is therefore 20 more than whatever Indent holds at that moment, and
                ' adding or moving calls above can change it.
                i(173) = j.AddCheckBox(StringTable.Lookup(563607), 1, 2104, j.Indent + 20)
                i(47) = j.AddCheckBox(StringTable.Lookup(563638), 1, 1450, j.Indent + 20)
                i(28) = j.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                ' Deactivate and Activate enclose exactly one call here, the ComboBox2 choice for
                ' slot 112. Every Case wraps that same call, with the same arguments, in this
                ' pair. Any call moved inside the pair would run under j's deactivated state.
                j.Deactivate()
                i(112) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                j.Activate()
                ' Only designs 248 and 198 call LoadEntryValues. It receives the array holding the
                ' slots assigned above. Slots this Case fills below, starting with slot 90, are
                ' still as ReDim left them when the call starts.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, j)
                ' AddDefaultCheckBox takes no arguments and fills slot 90 in every Case, always
                ' right after the slot 112 bracket or the LoadEntryValues call.
                i(90) = j.AddDefaultCheckBox()
                i(300) = j.AddCodeLine(StringTable.Lookup(563854))
                i(20) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(595603))
                i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(616106))
                i(301) = j.AddCodeLine(StringTable.Lookup(564143))
                ' The TextBox2 choice in slot 13 has the same text entries and the same 510, 0 and
                ' 80 in every Case, and in every Case the next step leads into an AddStandardRow
                ' call.
                i(13) = j.AddChoice(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddStandardRow receives both the array and j, with 150 as its last argument in
                ' every Case. The leading integer is fixed at 2011 here and 891 in design 198, and
                ' is picked per design in the paired bodies; design 198 also passes a ControlIds
                ' value.
                LabelLayout.AddStandardRow(2011, i, j, 150)
                ' The other Cases call j.Add(170, 150) at this same step; only this Case passes
                ' 170 twice.
                j.Add(170, 170)
                i(18) = j.AddCodeLine(StringTable.Lookup(564322))
                ' Design 198 passes the same 90, 60 at this step. The paired designs pass 180 or
                ' 90 with 60, matching the first value of their earlier Add before the checkbox
                ' group.
                j.SetBounds(90, 60)
                i(21) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
                i(19) = j.AddCodeLine(StringTable.Lookup(564588))
                ' PushState and PopState enclose a SetBounds call and four ComboBox2 choices, here
                ' slots 150, 156, 154 and 157. Every Case uses this bracket, so both ends must
                ' stay when choices inside are added or removed.
                j.PushState()
                j.SetBounds(115, 140)
                i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                i(156) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                i(154) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                i(157) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                j.PopState()
                ' After PopState, SetRange takes three integers before the remaining ComboBox2
                ' choices. Its middle value is 145 here, 60 in designs 233 and 234, and 45 in
                ' designs 231, 232, 146 and 147. Design 198 makes no SetRange call at this point.
                j.SetRange(325, 145, 140)
                i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616229), StringTable.Lookup(616256))
                i(152) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616303), StringTable.Lookup(615810))
                i(153) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616326), StringTable.Lookup(616351))

            ' Design 198 is the only Case that uses AddLabelTitle, AddRow, ScatterPlotButton or a
            ' ControlIds value, and it has the largest array.
            Case 198
                title = StringTable.Lookup(616360)
                ' Slot 329, the last checkbox in the group below, is the highest slot written
                ' here, so this lastIndex leaves no spare slot at the end.
                lastIndex = 329
                ReDim i(lastIndex)
                j.Add(150, 270, True)
                i(1) = j.BuildRow(1, 890, 2003, j.NormalizeSelection(StringTable.Lookup(616494), ""), 150)
                i(303) = j.AddCodeLine(StringTable.Lookup(559110))
                ' The choices in slots 7, 10 and 163 all end with 110, where design 248 passes 100
                ' for its slot 7 choice.
                i(7) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616523), StringTable.Lookup(596462), 110)
                i(10) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616544), StringTable.Lookup(559172), 110)
                i(163) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616565), StringTable.Lookup(559324), 110)
                i(38) = j.AddCodeLine(StringTable.Lookup(559349))
                i(292) = j.AddCodeLine(StringTable.Lookup(559360))
                i(9) = j.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(8) = j.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                i(293) = j.AddCodeLine(StringTable.Lookup(315051))
                i(6) = j.AddRangeInput(PASS_15.Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(602147), 309, 2015)
                i(294) = j.AddCodeLine(StringTable.Lookup(559948))
                ' Slots 2 and 4 are ComboBox2 choices here. Design 248 and the paired designs
                ' build slot 2 as a range input, and the paired designs build slot 4 as an
                ' Int_2to500 input.
                i(2) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616590), StringTable.Lookup(559971))
                i(4) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616633), StringTable.Lookup(560004))
                i(305) = j.BuildSubHeading(StringTable.Lookup(560498))
                ' This bracket encloses SetBounds(105, 200), the label titles in slots 306 and
                ' 321, and the Unbounded inputs in slots 161 and 3. Of these, only the slot 321
                ' title is added under Deactivate.
                j.PushState()
                j.SetBounds(105, 200)
                i(306) = j.AddLabelTitle(StringTable.Lookup(560545))
                j.Deactivate()
                ' AddLabelTitle is used with and without a trailing integer: 138 here, 353 and 425
                ' below, none for slot 306.
                i(321) = j.AddLabelTitle(StringTable.Lookup(560566), 138)
                j.Activate()
                i(161) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560585), StringTable.Lookup(1976), 308, 2009)
                i(3) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560686), StringTable.Lookup(20279), 308, 2010)
                j.PopState()
                ' The titles in slots 311 and 322 below reuse the text entries of slots 306 and
                ' 321, each with an explicit integer, 353 and 425.
                j.SetRange(3, 356, 60)
                i(311) = j.AddLabelTitle(StringTable.Lookup(560545), 353)
                j.Deactivate()
                i(322) = j.AddLabelTitle(StringTable.Lookup(560566), 425)
                j.Activate()
                ' Four pairs follow. In each, a ListBox choice is built while active, then a range
                ' input is built between Deactivate and Activate: 168 with 162, 169 with 164, 170
                ' with 165, and 171 with 166. Every range input passes "", 200, 3 and 425 at the
                ' end, and its fourth argument alternates between 307 and 308.
                i(168) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(560787), StringTable.Lookup(560810))
                j.Deactivate()
                i(162) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560859), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                j.Activate()
                i(169) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(560914), StringTable.Lookup(560935))
                j.Deactivate()
                i(164) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(560984), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)
                j.Activate()
                i(170) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(561039), StringTable.Lookup(561060))
                j.Deactivate()
                i(165) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(561109), StringTable.Lookup(20279), 307, 2012, "", 200, 3, 425)
                j.Activate()
                i(171) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(616676), StringTable.Lookup(604758))
                j.Deactivate()
                i(166) = j.AddRangeInput(PASS_15.Enums._RangeType.Unbounded, StringTable.Lookup(604807), StringTable.Lookup(20279), 308, 2012, "", 200, 3, 425)
                j.Activate()
                ' The ten integers are the numbers of the slots filled since the PushState above,
                ' in build order: 161 and 3 first, then each ListBox slot followed by its paired
                ' range input. They are literals, so renumbering any of those slots does not
                ' update them.
                j.AddRow(New Integer() {161, 3, 168, 162, 169, 164, 170, 165, 171, 166})
                ' This Add fills no slot; it sits between the row group and the ComboBox2 choice
                ' in slot 172.
                j.Add(140, 100)
                i(304) = j.AddCodeLine(StringTable.Lookup(616697))
                i(172) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(616738), StringTable.Lookup(616763))
                j.Add(90, 60)
                i(296) = j.AddCodeLine(StringTable.Lookup(563484))
                ' The group fills six slots. Slots 11 and 329 end with a text entry; slots 178,
                ' 179 and 47 end with j.Indent + 20; slot 173 has no trailing argument and passes
                ' 0 where the others pass 1.
                i(11) = j.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(616806))
                i(178) = j.AddCheckBox(StringTable.Lookup(616831), 1, 1032, j.Indent + 20)
                i(179) = j.AddCheckBox(StringTable.Lookup(563607), 1, 2104, j.Indent + 20)
                i(47) = j.AddCheckBox(StringTable.Lookup(563638), 1, 1450, j.Indent + 20)
                i(173) = j.AddCheckBox(StringTable.Lookup(616880), 0, 1032)
                i(329) = j.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                j.Deactivate()
                i(112) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                j.Activate()
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, j)
                i(90) = j.AddDefaultCheckBox()
                ' After this code line come two checkboxes built while active (slots 46 and 175),
                ' each followed by one built between Deactivate and Activate (slots 176 and 177).
                ' All four pass 2014. The deactivated two also add 275 and pass 0 instead of 1.
                i(308) = j.AddCodeLine(StringTable.Lookup(616929))
                i(46) = j.AddCheckBox(StringTable.Lookup(616992), 1, 2014)
                j.Deactivate()
                i(176) = j.AddCheckBox(StringTable.Lookup(617037), 0, 2014, 275)
                j.Activate()
                i(175) = j.AddCheckBox(StringTable.Lookup(617098), 1, 2014)
                j.Deactivate()
                i(177) = j.AddCheckBox(StringTable.Lookup(617157), 0, 2014, 275)
                j.Activate()
                i(300) = j.AddCodeLine(StringTable.Lookup(563854))
                i(20) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(595603))
                i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(255522))
                i(301) = j.AddCodeLine(StringTable.Lookup(564143))
                i(13) = j.AddChoice(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' Only Slot54 and Slot55 of k are set, to 56 and 57, before k goes to
                ' AddStandardRow. This Case assigns i(54) and i(55) only after that call, through
                ' ScatterPlotButton and a deactivated checkbox.
                Dim k As LabelLayout.ControlIds
                k.Slot54 = 56
                k.Slot55 = 57
                LabelLayout.AddStandardRow(891, k, i, j, 150)
                ' This Case calls j.Add(170, 150) twice: once before the code line in slot 16 and
                ' again before the one in slot 18.
                j.Add(170, 150)
                i(16) = j.AddCodeLine(StringTable.Lookup(617222))
                i(174) = j.AddCheckBox(StringTable.Lookup(617257), 0, 1032)
                i(54) = j.ScatterPlotButton()
                j.Deactivate()
                i(55) = j.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                j.Activate()
                j.Add(170, 150)
                i(18) = j.AddCodeLine(StringTable.Lookup(564322))
                j.SetBounds(90, 60)
                i(21) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                i(19) = j.AddCodeLine(StringTable.Lookup(564588))
                j.PushState()
                j.SetBounds(115, 140)
                i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564677), StringTable.Lookup(564702))
                i(156) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                i(154) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                i(157) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                j.PopState()

            ' Designs 233 and 234 differ from the other two paired bodies in several fixed values
            ' outside the nested selects. These include the slot 11 text entry, slot 181 for an
            ' indented checkbox, the AddStandardRow integers, the SetRange middle value and the
            ' final ComboBox2 entries. An edit to the shared steps of one paired body does not
            ' carry over to the others.
            Case 233, 234
                title = StringTable.Lookup(596287)
                ' lastIndex is 310, but the highest slot either design writes is 309, so slot 310 always
                ' stays Nothing.
                lastIndex = 310
                ReDim i(lastIndex)
                Select Case designId
                    Case 233
                        ' Across all three pairs, the first design of each pair passes 2364 and
                        ' 190 to BuildRow and the second passes 2365 and 180. The Add's third
                        ' value is -5 and -4 here, but -4 and -3 in the other pairs.
                        j.Add(240, 270, -5, True)
                        i(1) = j.BuildRow(1, 2364, j.NormalizeSelection(StringTable.Lookup(617352), ""), 190)
                    Case 234
                        j.Add(225, 270, -4, True)
                        i(1) = j.BuildRow(1, 2365, j.NormalizeSelection(StringTable.Lookup(617488), ""), 180)
                End Select
                ' The labels in slots 88 and 89 use the same text entries and integers in all
                ' three paired bodies; they differ from each other only in the third argument, -3
                ' versus 17.
                i(88) = j.AddLabel(StringTable.Lookup(585487), 550, -3, 0, 1)
                i(89) = j.AddLabel(StringTable.Lookup(587056), 550, 17, 0, 1)
                ' In all three paired bodies, entry 229646 goes to slot 294, a slot design 248
                ' uses for the entry 559948 code line. As a result, that code line moves to slot
                ' 296, and the entry 563484 code line moves from 296 to 297.
                i(294) = j.AddCodeLine(StringTable.Lookup(229646))
                Select Case designId
                    Case 233
                        ' Design 233 fills slot 143 with a ListBox choice. Design 234 instead
                        ' fills slots 170 and 171 with labels, the second built under Deactivate
                        ' at j.Indent + j.Margin - 2. Slot 143 therefore stays Nothing for 234,
                        ' and slots 170 and 171 stay Nothing for 233.
                        i(143) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(617587), StringTable.Lookup(559172), 230)
                    Case 234
                        i(170) = j.AddLabel(StringTable.Lookup(559172))
                        j.Deactivate()
                        i(171) = j.AddLabel(StringTable.Lookup(617608), j.Indent + j.Margin - 2)
                        j.Activate()
                End Select
                i(38) = j.AddCodeLine(StringTable.Lookup(559349))
                i(292) = j.AddCodeLine(StringTable.Lookup(559360))
                i(9) = j.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(8) = j.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                i(293) = j.AddCodeLine(StringTable.Lookup(315051))
                i(305) = j.BuildSubHeading(StringTable.Lookup(587469))
                ' Both Int_2to500 inputs and the two BuildPowerLabel calls below are identical in
                ' all three paired bodies. BuildPowerLabel takes a range type, three text entries
                ' and 0.
                i(117) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617689), StringTable.Lookup(1982), 513, 1994)
                i(4) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617740), StringTable.Lookup(2002), 514, 1995)
                i(306) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(163) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_K1, StringTable.Lookup(617809), StringTable.Lookup(617832), StringTable.Lookup(330300), 0)
                i(128) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_M1, StringTable.Lookup(617883), StringTable.Lookup(617906), StringTable.Lookup(230664), 0)
                i(296) = j.AddCodeLine(StringTable.Lookup(559948))
                i(164) = j.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' This block gives the two designs different slot sets. Design 233 fills 31, 271,
                ' 161, 7, 272, 118, 241, 270, 145, 179, 273, 3 and 240, while 234 fills only 270,
                ' 162, 180, 271, 123 and 240. Slots 270, 271 and 240 are filled by both designs
                ' but from different entries.
                Select Case designId
                    Case 233
                        ' AddLinkedChoice takes a button type, a text entry, 0, two integers, a
                        ' second text entry and a width-like trailing value. For slot 31, the
                        ' first integer is 2333 in designs 233, 231 and 146, and the second is
                        ' 3194 here, 173 in design 231 and 171 in design 146.
                        i(31) = j.AddLinkedChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2333, 3194, StringTable.Lookup(617975), 115)
                        i(271) = j.BuildSubHeading(StringTable.Lookup(618086))
                        i(161) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(618157), StringTable.Lookup(37068), 867, 1985)
                        i(7) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Neg_D0U, StringTable.Lookup(618230), StringTable.Lookup(325523), 868, 1985)
                        i(272) = j.BuildSubHeading(StringTable.Lookup(618303))
                        i(118) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(587422), StringTable.Lookup(1976), 493, 1969)
                        i(241) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618362), StringTable.Lookup(587422), 115)
                        j.Activate()
                        i(270) = j.BuildSubHeading(StringTable.Lookup(618385))
                        i(145) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(618452), StringTable.Lookup(618527), 835, 1986)
                        i(179) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(618536), StringTable.Lookup(587577), 835, 1986)
                        i(273) = j.BuildSubHeading(StringTable.Lookup(618611))
                        i(3) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(587586), StringTable.Lookup(589286), 835, 1979)
                        i(240) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618666), StringTable.Lookup(587586), 115)
                        j.Activate()
                    Case 234
                        ' The two-argument BuildSubHeading with 570 opens the block of the second
                        ' design in each pair: 234 here, then 232 and 147.
                        i(270) = j.BuildSubHeading(StringTable.Lookup(618689), 570)
                        i(162) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT1, StringTable.Lookup(618746), StringTable.Lookup(589520), 869, 1987)
                        i(180) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_LT1_R0U, StringTable.Lookup(618809), StringTable.Lookup(325897), 870, 1987)
                        i(271) = j.BuildSubHeading(StringTable.Lookup(618872))
                        i(123) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(587842), StringTable.Lookup(37089), 444, 1981)
                        ' The slot 240 ListBox reuses the first text entry of the range input just
                        ' above it: 587842 for slot 123 here, and 587586 for slot 3 in design 233.
                        i(240) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618917), StringTable.Lookup(587842), 115)
                        j.Activate()
                End Select
                i(308) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(2) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(586062), StringTable.Lookup(37082), 336, 3187)
                i(309) = j.BuildSubHeading(StringTable.Lookup(618940))
                i(6) = j.AddRangeInput(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(618989), StringTable.Lookup(619052), 510, 1991)
                ' The first design of each pair passes 180 here and the second passes 90. The
                ' SetBounds call below repeats the same split.
                Select Case designId
                    Case 233
                        j.Add(180, 60)
                    Case 234
                        j.Add(90, 60)
                End Select
                i(297) = j.AddCodeLine(StringTable.Lookup(563484))
                i(11) = j.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(619063))
                ' Design 233 has already placed a range input in slot 179 above, so this checkbox
                ' goes to slot 181. Writing to 179 would overwrite that input. The 231/232 and
                ' 146/147 bodies, where 179 is free, use slot 179 for this checkbox.
                i(181) = j.AddCheckBox(StringTable.Lookup(563607), 1, 2104, j.Indent + 20)
                i(47) = j.AddCheckBox(StringTable.Lookup(563638), 1, 1450, j.Indent + 20)
                i(28) = j.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                j.Deactivate()
                i(112) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                j.Activate()
                i(90) = j.AddDefaultCheckBox()
                i(301) = j.AddCodeLine(StringTable.Lookup(563854))
                ' Both designs fill slots 20, 100 and 101. Slot 22 takes entry 619122 for design
                ' 233 and 615465 for design 234, and only 234 fills slot 46.
                i(20) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))
                i(100) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                Select Case designId
                    Case 233
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619122))
                    Case 234
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(615465))
                        i(46) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(619179))
                End Select
                i(101) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619194))
                i(302) = j.AddCodeLine(StringTable.Lookup(564143))
                i(13) = j.AddChoice(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' m becomes AddStandardRow's first argument: 2368 for design 233 and 1120 for
                ' design 234. The matching variables in the other two paired bodies take 2367 and
                ' 1118. No value is set outside the two Cases, but the enclosing Case admits only
                ' 233 and 234, so m is always assigned.
                Dim m As Integer
                Select Case designId
                    Case 233
                        m = 2368
                    Case 234
                        m = 1120
                End Select
                LabelLayout.AddStandardRow(m, i, j, 150)
                j.Add(170, 150)
                i(18) = j.AddCodeLine(StringTable.Lookup(564322))
                Select Case designId
                    Case 233
                        j.SetBounds(180, 60)
                    Case 234
                        j.SetBounds(90, 60)
                End Select
                ' Slots 21, 105, 106, 107 and 108 mirror slots 20, 100, 22, 46 and 101 above,
                ' reusing their second text entries: 559391, 559413, 619122 or 615465, 619179 and
                ' 619194. Slot 107, like slot 46, is filled only for design 234.
                i(21) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                i(105) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                Select Case designId
                    Case 233
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619122))
                    Case 234
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(615465))
                        i(107) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619179))
                End Select
                i(108) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(619194))
                i(19) = j.AddCodeLine(StringTable.Lookup(564588))
                ' The paired bodies use SetBounds(110, 140) in this bracket and fill slots 157,
                ' 155, 153 and 154. Designs 248 and 198 use 115 and fill slots 150, 156, 154 and
                ' 157.
                j.PushState()
                j.SetBounds(110, 140)
                i(157) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619203), StringTable.Lookup(559391))
                i(155) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619228), StringTable.Lookup(559413))
                i(153) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619249), StringTable.Lookup(619270))
                i(154) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619301), StringTable.Lookup(619322))
                j.PopState()
                j.SetRange(325, 60, 140)
                ' Design 233 fills 150, 151, 156 and 158, while 234 fills only 150 and 151. Both
                ' then fill 152 and 178 with the same entries, and 178 reuses entry 619194 from
                ' slots 101 and 108.
                Select Case designId
                    Case 233
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619351), StringTable.Lookup(619380))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619391), StringTable.Lookup(586958))
                        i(156) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619416), StringTable.Lookup(619447))
                        i(158) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588617), StringTable.Lookup(588644))
                    Case 234
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619460), StringTable.Lookup(619489))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619500), StringTable.Lookup(586990))
                End Select
                i(152) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(587033), StringTable.Lookup(94132))
                i(178) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619525), StringTable.Lookup(619194))

            ' From the slot 308 subheading to the end, this body is the same, call for call, as
            ' the 146/147 body. Keeping them identical means changing both.
            Case 231, 232
                title = StringTable.Lookup(596287)
                ' Slot 309, the subheading further down, is the highest written here, so this
                ' array is one slot shorter than the 233/234 one and has no spare slot.
                lastIndex = 309
                ReDim i(lastIndex)
                Select Case designId
                    Case 231
                        j.Add(225, 270, -4, True)
                        i(1) = j.BuildRow(1, 2364, j.NormalizeSelection(StringTable.Lookup(619550), ""), 190)
                    Case 232
                        j.Add(225, 270, -3, True)
                        i(1) = j.BuildRow(1, 2365, j.NormalizeSelection(StringTable.Lookup(619621), ""), 180)
                End Select
                i(88) = j.AddLabel(StringTable.Lookup(585487), 550, -3, 0, 1)
                i(89) = j.AddLabel(StringTable.Lookup(587056), 550, 17, 0, 1)
                i(294) = j.AddCodeLine(StringTable.Lookup(229646))
                ' Unlike 233 and 234, both designs here fill slot 7, with a ListBox choice, before
                ' the per-design block.
                i(7) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619688), StringTable.Lookup(619707), 100)
                Select Case designId
                    Case 231
                        i(143) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(617587), StringTable.Lookup(559172), 230)
                    Case 232
                        i(170) = j.AddLabel(StringTable.Lookup(559172))
                        j.Deactivate()
                        i(171) = j.AddLabel(StringTable.Lookup(617608), j.Indent + j.Margin - 2)
                        j.Activate()
                End Select
                i(38) = j.AddCodeLine(StringTable.Lookup(559349))
                i(292) = j.AddCodeLine(StringTable.Lookup(559360))
                i(9) = j.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(8) = j.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
                i(293) = j.AddCodeLine(StringTable.Lookup(315051))
                i(305) = j.BuildSubHeading(StringTable.Lookup(587469))
                i(117) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617689), StringTable.Lookup(1982), 513, 1994)
                i(4) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617740), StringTable.Lookup(2002), 514, 1995)
                i(306) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(163) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_K1, StringTable.Lookup(617809), StringTable.Lookup(617832), StringTable.Lookup(330300), 0)
                i(128) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_M1, StringTable.Lookup(617883), StringTable.Lookup(617906), StringTable.Lookup(230664), 0)
                i(296) = j.AddCodeLine(StringTable.Lookup(559948))
                i(164) = j.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Design 231 fills 31, 271, 161, 118, 270, 145 and 3; design 232 fills 270, 162
                ' and 123. Neither fills 179 in this block, so the indented checkbox below can use
                ' slot 179.
                Select Case designId
                    Case 231
                        i(31) = j.AddLinkedChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2333, 173, StringTable.Lookup(619754), 115)
                        i(271) = j.BuildSubHeading(StringTable.Lookup(587303))
                        i(161) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(587346), StringTable.Lookup(587411), 493, 311)
                        i(118) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(587422), StringTable.Lookup(619809), 493, 1976)
                        i(270) = j.BuildSubHeading(StringTable.Lookup(587469))
                        i(145) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(587508), StringTable.Lookup(587577), 835, 307)
                        i(3) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(587586), StringTable.Lookup(37082), 835, 308)
                    Case 232
                        i(270) = j.BuildSubHeading(StringTable.Lookup(619818), 570)
                        i(162) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(587787), StringTable.Lookup(619847), 444, 312)
                        ' This slot 123 input passes 252 as its fourth argument, where designs 234
                        ' and 147 pass 444 for slot 123.
                        i(123) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(587842), StringTable.Lookup(37089), 252, 1981)
                End Select
                i(308) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(2) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(586062), StringTable.Lookup(37082), 336, 3187)
                i(309) = j.BuildSubHeading(StringTable.Lookup(618940))
                i(6) = j.AddRangeInput(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(618989), StringTable.Lookup(619052), 510, 1991)
                Select Case designId
                    Case 231
                        j.Add(180, 60)
                    Case 232
                        j.Add(90, 60)
                End Select
                i(297) = j.AddCodeLine(StringTable.Lookup(563484))
                ' Slot 11 takes entry 605624 here and in 146/147. It takes 619063 in 233/234,
                ' 616089 in design 248 and 616806 in design 198.
                i(11) = j.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(605624))
                i(179) = j.AddCheckBox(StringTable.Lookup(563607), 1, 2104, j.Indent + 20)
                i(47) = j.AddCheckBox(StringTable.Lookup(563638), 1, 1450, j.Indent + 20)
                i(28) = j.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                j.Deactivate()
                i(112) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                j.Activate()
                i(90) = j.AddDefaultCheckBox()
                i(301) = j.AddCodeLine(StringTable.Lookup(563854))
                i(20) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))
                i(100) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                Select Case designId
                    Case 231
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619122))
                    Case 232
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(615465))
                        i(46) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(619179))
                End Select
                i(101) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619194))
                i(302) = j.AddCodeLine(StringTable.Lookup(564143))
                i(13) = j.AddChoice(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' o takes the same two values as r in the 146/147 body, 2367 and 1118, and the
                ' enclosing Case guarantees it is assigned.
                Dim o As Integer
                Select Case designId
                    Case 231
                        o = 2367
                    Case 232
                        o = 1118
                End Select
                LabelLayout.AddStandardRow(o, i, j, 150)
                j.Add(170, 150)
                i(18) = j.AddCodeLine(StringTable.Lookup(564322))
                Select Case designId
                    Case 231
                        j.SetBounds(180, 60)
                    Case 232
                        j.SetBounds(90, 60)
                End Select
                i(21) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                i(105) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                Select Case designId
                    Case 231
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619122))
                    Case 232
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(615465))
                        i(107) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619179))
                End Select
                i(108) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(619194))
                i(19) = j.AddCodeLine(StringTable.Lookup(564588))
                j.PushState()
                j.SetBounds(110, 140)
                i(157) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619203), StringTable.Lookup(559391))
                i(155) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619228), StringTable.Lookup(559413))
                i(153) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619249), StringTable.Lookup(619270))
                i(154) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619301), StringTable.Lookup(619322))
                j.PopState()
                j.SetRange(325, 45, 140)
                ' Design 231 fills 150, 151, 156 and 158, while 232 fills only 150 and 151. Slot
                ' 158 uses the same entries as in design 233.
                Select Case designId
                    Case 231
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588522), StringTable.Lookup(588547))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588554), StringTable.Lookup(586958))
                        i(156) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588579), StringTable.Lookup(588606))
                        i(158) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588617), StringTable.Lookup(588644))
                    Case 232
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588655), StringTable.Lookup(588680))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588687), StringTable.Lookup(586990))
                End Select
                i(152) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(587033), StringTable.Lookup(94132))
                i(178) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619525), StringTable.Lookup(619194))

            ' Designs 146 and 147 follow the same sequence as 231 and 232 up to the per-design
            ' block, except that slot 7 is built here as a per-design linked choice.
            Case 146, 147
                title = StringTable.Lookup(596287)
                lastIndex = 309
                ReDim i(lastIndex)
                Select Case designId
                    Case 146
                        j.Add(225, 270, -4, True)
                        i(1) = j.BuildRow(1, 2364, j.NormalizeSelection(StringTable.Lookup(619856), ""), 190)
                    Case 147
                        j.Add(225, 270, -3, True)
                        i(1) = j.BuildRow(1, 2365, j.NormalizeSelection(StringTable.Lookup(619992), ""), 180)
                End Select
                i(88) = j.AddLabel(StringTable.Lookup(585487), 550, -3, 0, 1)
                i(89) = j.AddLabel(StringTable.Lookup(587056), 550, 17, 0, 1)
                i(294) = j.AddCodeLine(StringTable.Lookup(229646))
                ' Slot 7 is a linked choice for both designs. Design 146 uses 2363, 170 and entry
                ' 620091, and design 147 uses 2366, 172 and entry 620134. As in the other pairs,
                ' 146 then fills slot 143 and 147 fills slots 170 and 171.
                Select Case designId
                    Case 146
                        i(7) = j.AddLinkedChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 2363, 170, StringTable.Lookup(620091), 230)
                        i(143) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(617587), StringTable.Lookup(559172), 230)
                    Case 147
                        i(7) = j.AddLinkedChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(596462), 0, 2366, 172, StringTable.Lookup(620134), 230)
                        i(170) = j.AddLabel(StringTable.Lookup(559172))
                        j.Deactivate()
                        i(171) = j.AddLabel(StringTable.Lookup(617608), j.Indent + j.Margin - 2)
                        j.Activate()
                End Select
                i(38) = j.AddCodeLine(StringTable.Lookup(559349))
                i(292) = j.AddCodeLine(StringTable.Lookup(559360))
                i(9) = j.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                i(8) = j.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
                i(293) = j.AddCodeLine(StringTable.Lookup(315051))
                i(305) = j.BuildSubHeading(StringTable.Lookup(587469))
                i(117) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617689), StringTable.Lookup(1982), 513, 1994)
                i(4) = j.AddRangeInput(PASS_15.Enums._RangeType.Int_2to500, StringTable.Lookup(617740), StringTable.Lookup(2002), 514, 1995)
                i(306) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(163) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_K1, StringTable.Lookup(617809), StringTable.Lookup(617832), StringTable.Lookup(330300), 0)
                i(128) = j.BuildPowerLabel(PASS_15.Enums._RangeType.Int_2to500_M1, StringTable.Lookup(617883), StringTable.Lookup(617906), StringTable.Lookup(230664), 0)
                i(296) = j.AddCodeLine(StringTable.Lookup(559948))
                i(164) = j.AddToolButton(PASS_15.Enums._ToolButton.OddsRatio)
                ' Design 146 fills 31, 271, 161, 118, 241, 270, 145, 3 and 240; design 147 fills
                ' 270, 162, 123 and 240. In both, the slot 240 ListBox reuses the first text entry
                ' of the range input just above it: 589295 for 146 and 589410 for 147.
                Select Case designId
                    Case 146
                        i(31) = j.AddLinkedChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2333, 171, StringTable.Lookup(620157), 115)
                        i(271) = j.BuildSubHeading(StringTable.Lookup(620232))
                        ' This is the only place the PDiff_Full_LEP5_NE0 range type is used.
                        i(161) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5_NE0, StringTable.Lookup(589092), StringTable.Lookup(559426), 493, 1966)
                        i(118) = j.AddRangeInput(PASS_15.Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(620255), StringTable.Lookup(619809), 493, 1969)
                        i(241) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618362), StringTable.Lookup(589155), 115)
                        j.Activate()
                        i(270) = j.BuildSubHeading(StringTable.Lookup(587469))
                        i(145) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(589227), StringTable.Lookup(589286), 902, 3189)
                        i(3) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(589295), StringTable.Lookup(611095), 835, 3190)
                        i(240) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618666), StringTable.Lookup(589295), 115)
                        j.Activate()
                    Case 147
                        i(270) = j.BuildSubHeading(StringTable.Lookup(283216), 570)
                        i(162) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(589354), StringTable.Lookup(589403), 444, 1967)
                        i(123) = j.AddRangeInput(PASS_15.Enums._RangeType.Ratio_GT0, StringTable.Lookup(589410), StringTable.Lookup(589520), 444, 1970)
                        i(240) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(618917), StringTable.Lookup(589410), 115)
                        j.Activate()
                End Select
                i(308) = j.BuildSubHeading(StringTable.Lookup(588386))
                i(2) = j.AddRangeInput(PASS_15.Enums._RangeType.Prop01, StringTable.Lookup(586062), StringTable.Lookup(37082), 336, 3187)
                i(309) = j.BuildSubHeading(StringTable.Lookup(618940))
                i(6) = j.AddRangeInput(PASS_15.Enums._RangeType.Corr_GTNeg1_LT1, StringTable.Lookup(618989), StringTable.Lookup(619052), 510, 1991)
                Select Case designId
                    Case 146
                        j.Add(180, 60)
                    Case 147
                        j.Add(90, 60)
                End Select
                i(297) = j.AddCodeLine(StringTable.Lookup(563484))
                i(11) = j.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(605624))
                i(179) = j.AddCheckBox(StringTable.Lookup(563607), 1, 2104, j.Indent + 20)
                i(47) = j.AddCheckBox(StringTable.Lookup(563638), 1, 1450, j.Indent + 20)
                i(28) = j.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                j.Deactivate()
                i(112) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                j.Activate()
                i(90) = j.AddDefaultCheckBox()
                i(301) = j.AddCodeLine(StringTable.Lookup(563854))
                i(20) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))
                i(100) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                Select Case designId
                    Case 146
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619122))
                    Case 147
                        i(22) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(615465))
                        i(46) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(619179))
                End Select
                i(101) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(619194))
                i(302) = j.AddCodeLine(StringTable.Lookup(564143))
                i(13) = j.AddChoice(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' r feeds AddStandardRow's first argument, 2367 for design 146 and 1118 for design
                ' 147, the same values as o in the 231/232 body.
                Dim r As Integer
                Select Case designId
                    Case 146
                        r = 2367
                    Case 147
                        r = 1118
                End Select
                LabelLayout.AddStandardRow(r, i, j, 150)
                j.Add(170, 150)
                i(18) = j.AddCodeLine(StringTable.Lookup(564322))
                Select Case designId
                    Case 146
                        j.SetBounds(180, 60)
                    Case 147
                        j.SetBounds(90, 60)
                End Select
                i(21) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                i(105) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                Select Case designId
                    Case 146
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619122))
                    Case 147
                        i(106) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(615465))
                        i(107) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(619179))
                End Select
                i(108) = j.AddChoice(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(619194))
                i(19) = j.AddCodeLine(StringTable.Lookup(564588))
                j.PushState()
                j.SetBounds(110, 140)
                i(157) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619203), StringTable.Lookup(559391))
                i(155) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619228), StringTable.Lookup(559413))
                i(153) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619249), StringTable.Lookup(619270))
                i(154) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619301), StringTable.Lookup(619322))
                j.PopState()
                ' The middle value 45 matches the 231/232 body; the 233/234 body passes 60 here.
                j.SetRange(325, 45, 140)
                Select Case designId
                    Case 146
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588522), StringTable.Lookup(588547))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588554), StringTable.Lookup(586958))
                        i(156) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588579), StringTable.Lookup(588606))
                        i(158) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588617), StringTable.Lookup(588644))
                    Case 147
                        i(150) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588655), StringTable.Lookup(588680))
                        i(151) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(588687), StringTable.Lookup(586990))
                End Select
                i(152) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(587033), StringTable.Lookup(94132))
                i(178) = j.AddChoice(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(619525), StringTable.Lookup(619194))
        End Select
    End Sub
End Module
