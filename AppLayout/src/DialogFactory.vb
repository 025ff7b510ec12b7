Imports PASS_15.Enums

Partial Module DialogFactory
    ''' <summary>
    ''' Fills the title, the control array and the panel for one procedure id. All four outputs are
    ''' ByRef, so the caller sees the new title, the resized items array and any change made to
    ''' panel through these calls.
    ''' </summary>
    Public Sub BuildPanel(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' In Visual Basic each Case section is its own block scope. That is why part1, joined,
        ' scope, ids and pageIds can be declared with Dim again in several cases without a clash.
        ' No Case Else exists, so an unlisted procedureId leaves title, lastIndex, items and panel
        ' as the caller passed them.
        Select Case procedureId
            ' Each case runs the same broad order: set title, size items with ReDim, open the
            ' first section with panel.Add, build the top row with BuildRow, add headings and
            ' inputs, add the option check boxes, call LoadEntryValues, add the default check box
            ' and the report list boxes, call a LabelLayout row helper, and finish with the combo
            ' box columns. Case 182 uses BuildPage where the other cases use AddStandardRow or
            ' AddRowWithOptions.
            Case 181
            ' Title entry 608139 is shared with case 183. Because title is ByRef, a plain variable
            ' passed by the caller takes this text at once. If a later call in this case throws,
            ' the caller keeps the new title and, once the ReDim has run, a partly filled items
            ' array.
            title = StringTable.Lookup(608139)
            ' lastIndex is the upper bound, not the count. ReDim items(99) makes 100 slots,
            ' numbered 0 to 99. Every items(n) written in this case must be at or under it, or the
            ' write raises IndexOutOfRangeException. The highest written here is 98.
            lastIndex = 99
            ' ReDim without Preserve throws away whatever array the caller passed in. Any slot
            ' this case does not assign, including slot 0, which no case here writes, comes back
            ' as Nothing.
            ReDim items(lastIndex)
            ' The first Add of every case passes 270 as its second value and True as its third.
            ' Only the first value changes from case to case: 170 here and in case 187. Later Add
            ' calls pass no third value, apart from the later True calls in cases 186 and 346.
            panel.Add(170, 270, True)
            ' BuildRow takes five values here, with 2126 between 1616 and the text. Every other
            ' case calls the four-value form. The leading number runs from 1 to 4 across cases. In
            ' this case 1616 and 2126, the row helper's 1617 and the range inputs' 2127 to 2130
            ' each continue one consecutive run.
            items(1) = panel.BuildRow(3, 1616, 2126, panel.NormalizeSelection(StringTable.Lookup(647612), ""), 160)
            ' Headings are stored in slots just like inputs, so each heading also needs a slot
            ' under lastIndex. The 229646 heading sits in slot 71 here, 93 in case 182, 84 in 183,
            ' 48 in 184, and 34 in 186, 187 and 346. Case 185 has no such heading.
            items(71) = panel.BuildHeading(StringTable.Lookup(229646))
            ' The trailing 100 on this list box stands where the first list box of other cases
            ' passes 110, 120 or 170.
            items(2) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(647655), StringTable.Lookup(596462), 100)
            ' The 559349 heading is followed by the 559360 heading in every case. Slot 38 holds it
            ' here and in cases 182 and 183. Case 184 uses slot 34, and cases 185, 186, 187 and
            ' 346 use slot 31.
            items(38) = panel.BuildHeading(StringTable.Lookup(559349))
            items(73) = panel.BuildHeading(StringTable.Lookup(559360))
            ' Every case's Power row passes 1286 and 2747. Only this case gives 629089 as the
            ' second text. The others pass 559404.
            items(5) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(629089), 1286, 2747)
            ' Each case that has an Alpha row passes 311 and 1029, except case 184. Case 185 has
            ' no Alpha row and puts an AddChoiceInput in slot 3 with the same 559413 label. Case
            ' 187 changes the second text to 601709.
            items(4) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
            items(74) = panel.BuildHeading(StringTable.Lookup(315051))
            ' This AtLeastOne row pairs 309 with 2127. Cases 182 and 187 pair 309 with 1452, and
            ' case 185 passes 309 to an NGroup row instead.
            items(3) = panel.AddRangeInput(_RangeType.AtLeastOne, StringTable.Lookup(647676), StringTable.Lookup(647723), 309, 2127)
            ' The same Prop01 row, with 1485 and 2426, appears unchanged in cases 182 and 183. It
            ' goes in slot 14 here and in case 183, and in slot 4 in case 182.
            items(14) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647760), StringTable.Lookup(37068), 1485, 2426)
            ' A 559948 heading opens the last input block in every case. It goes in slot 70 here,
            ' 80 in case 182, 83 in case 183, and 50 in all the others.
            items(70) = panel.BuildHeading(StringTable.Lookup(559948))
            ' The OddsRatio tool button goes in slot 35 here and in case 183. In cases 184 to 187
            ' and 346, slot 35 holds the options heading instead.
            items(35) = panel.AddToolButton(_ToolButton.OddsRatio)
            ' The three Prop01 rows pass 835, 336 and 491 with consecutive last values 2128 to
            ' 2130. Case 183 also uses 835 and 336, in the same order, for its Prop01 pair, ending
            ' in 2187 and 2189.
            items(64) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647791), StringTable.Lookup(622847), 835, 2128)
            items(10) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647848), StringTable.Lookup(647905), 336, 2129)
            items(9) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647922), StringTable.Lookup(647975), 491, 2130)
            ' Add(265, 100) opens a second section inside this case. Its heading and single combo
            ' box come before the options section.
            panel.Add(265, 100)
            items(93) = panel.BuildHeading(StringTable.Lookup(647982))
            ' This combo box takes only a label and a text, with no trailing numbers, like the
            ' two-column combo boxes further down.
            items(62) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648011), StringTable.Lookup(648038))
            ' Add(90, 60) comes before the options heading here and in cases 182, 185, 186, 187
            ' and 346. Cases 183 and 184 use Add(120, 60).
            panel.Add(90, 60)
            ' The options heading 563484 appears in every case. It goes in slot 94 here and in
            ' case 182, in slot 88 in case 183, and in slot 35 elsewhere.
            items(94) = panel.BuildHeading(StringTable.Lookup(563484))
            ' Every case opens its option area with this same four-box group, using the values
            ' 1032, 2104, 1450 and 1483. Across cases, only three things vary: the slot of the
            ' 2104 box (60 here) and the last text argument of the first and fourth boxes.
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(648125))
            ' This box and the next take panel.Indent + 20 as their last argument instead of a
            ' string, so both sit at an offset of 20 from the current indent. The value is read at
            ' call time, so it depends on any indent change made before this line.
            items(60) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            ' This fourth box's text is 599391 in every case but 183, which uses 650381. The first
            ' box's text is 648125 here, 649257 in case 182, 650366 in case 183, and 650895 in
            ' cases 184 to 187 and 346.
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            ' In this method, Deactivate and Activate always bracket exactly one control. Keep
            ' them as a pair around that control when moving it, so no other control ends up added
            ' between them.
            panel.Deactivate()
            ' This combo box takes an empty text and 0, 205 as its trailing values. Cases 186 and
            ' 346 use AddKeyedInput here instead, still ending in 205.
            items(46) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            ' None of the three slots set on scope (85, 86 and 87) is written directly as items(n)
            ' in this case. All three are below lastIndex 99.
            Dim scope As New LabelLayout.EntryScope
            ' Slot102, Slot104 and Slot107 receive the consecutive values 85, 86 and 87. Cases 185
            ' and 187 assign the same three values. Cases 186 and 346 set only Slot106.
            scope.Slot102 = 85
            scope.Slot104 = 86
            scope.Slot107 = 87
            ' In every case, LoadEntryValues runs after the option check boxes and before
            ' AddDefaultCheckBox. Cases 183 and 184 call the overload that takes no EntryScope.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, scope, items, panel)
            ' The default check box goes in slot 90 here and in cases 183 to 187. Case 182 uses
            ' slot 30 and case 346 uses slot 94.
            items(90) = panel.AddDefaultCheckBox()
            ' The report heading 563854 sits in slot 97 here and in case 182, in slot 91 in case
            ' 183, and in slot 38 in the other cases.
            items(97) = panel.BuildHeading(StringTable.Lookup(563854))
            ' These two list boxes pair text 595603 with slot 20 and text 615465 with slot 22. The
            ' 564322 section below repeats both texts, in slots 21 and 61.
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
            items(22) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(615465))
            items(98) = panel.BuildHeading(StringTable.Lookup(564143))
            ' Every case adds a TextBox2 with 510, 0 and 80 as its trailing values. Case 186 uses
            ' AddKeyedTextInput instead and passes 1034 before those three.
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            ' Every number given to ids is below lastIndex 99. None of them (41 to 45, 65 to 68,
            ' 75 and 76) is written directly as items(n) in this case.
            Dim ids As New LabelLayout.ControlIds
            ' The property names and the numbers they hold do not match: Slot51 holds 41 here.
            ' Other cases put other numbers in the same property, for example 65 in case 183.
            ids.Slot51 = 41
            ids.Slot52 = 42
            ids.Slot53 = 43
            ids.Slot54 = 44
            ids.Slot55 = 45
            ' Slot60, Slot61, Slot62, Slot64, Slot70 and Slot71 are set only in this case. The
            ' other cases assign only Slot50 to Slot55, Slot81 to Slot83, or Slot100 and Slot101.
            ids.Slot60 = 65
            ids.Slot61 = 66
            ids.Slot62 = 67
            ids.Slot64 = 68
            ids.Slot70 = 75
            ids.Slot71 = 76
            ' AddStandardRow receives 1617, one above the 1616 that BuildRow received. Case 187,
            ' the only other caller, pairs 1443 with 1444 in the same way. All the row helpers and
            ' BuildPage pass 150 in the same position after panel.
            LabelLayout.AddStandardRow(1617, ids, items, panel, 150)
            ' Add(170, 170) starts the last section here. Cases 182, 185 and 187 use Add(170,
            ' 150), cases 183 and 184 use Add(117, 60), and cases 186 and 346 use Add(170, 150,
            ' True).
            panel.Add(170, 170)
            ' Every case puts the 564322 heading in slot 18.
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            ' This SetBounds has no PushState around it. The two list boxes that follow use it,
            ' and it stays in effect until the PushState further down.
            panel.SetBounds(90, 60)
            ' Both list boxes share label 616177 and differ only in their text. Cases 185 and 187
            ' keep only the first of the pair.
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
            items(61) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(615465))
            ' Every case puts the 564588 heading, which opens the two combo box columns, in slot
            ' 19.
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            ' PushState comes before the first column's SetBounds, and PopState comes after that
            ' column's last combo box. SetRange for the second column is only called after
            ' PopState. Keep that order when adding controls to either column.
            panel.PushState()
            ' The first column's SetBounds value varies by case: 115 here, 125 in case 182, 70 in
            ' cases 183, 186 and 346, 40 in case 184, 130 in case 185, and 100 in case 187. The
            ' second value is 140 in each of them.
            panel.SetBounds(115, 140)
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648140), StringTable.Lookup(648167))
            items(52) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648176), StringTable.Lookup(648203))
            items(53) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648212), StringTable.Lookup(648233))
            items(54) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(13452))
            panel.PopState()
            ' The 140 here matches the second argument of the SetBounds above, so both combo box
            ' columns share that value. The same match holds in every case that uses this
            ' two-column pattern.
            panel.SetRange(325, 60, 140)
            ' A slot number is only an array index and is separate from the order of the panel
            ' calls. In this column, slots 55, 58 and 57 are filled in that order.
            items(55) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(600489), StringTable.Lookup(559413))
            items(58) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            ' This is the last control of case 181. No call after it closes the panel, and
            ' execution leaves the Select Case with lastIndex still 99.
            items(57) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648266), StringTable.Lookup(648289))
            ' Case 182 follows the outline of case 181, but it fills a PageControlIds object and
            ' calls BuildPage where case 181 fills ControlIds and calls AddStandardRow.
            Case 182
            ' Title entry 648302 is used only by this case.
            title = StringTable.Lookup(648302)
            ' lastIndex is 125 even though the largest items(n) written directly in this case is
            ' 98. The value matches the largest number handed to pageIds below (DefaultSetting43 =
            ' 125).
            lastIndex = 125
            ReDim items(lastIndex)
            panel.Add(202, 270, True)
            ' BuildRow gets 4 and 1498 here. BuildPage below receives 1488, not the next number
            ' after 1498.
            items(1) = panel.BuildRow(4, 1498, panel.NormalizeSelection(StringTable.Lookup(648405), ""), 180)
            items(93) = panel.BuildHeading(StringTable.Lookup(229646))
            ' Two label titles are built here, each with one trailing number, 235 and 378. The
            ' second one sits between Deactivate and Activate.
            items(61) = panel.AddLabelTitle(StringTable.Lookup(648478), 235)
            panel.Deactivate()
            items(67) = panel.AddLabelTitle(StringTable.Lookup(648503), 378)
            panel.Activate()
            items(7) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(648528), StringTable.Lookup(648551), 120)
            panel.Deactivate()
            ' This deactivated list box repeats the trailing 120 of the active list box before it
            ' and adds 370 and 10.
            items(5) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(648709), StringTable.Lookup(648732), 120, 370, 10)
            panel.Activate()
            items(38) = panel.BuildHeading(StringTable.Lookup(559349))
            items(91) = panel.BuildHeading(StringTable.Lookup(559360))
            items(9) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            items(8) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
            items(92) = panel.BuildHeading(StringTable.Lookup(315051))
            ' This row matches case 187's AtLeastOne row in label 600791 and in 309 and 1452. Only
            ' the second text differs: 648833 here and 652347 in case 187.
            items(6) = panel.AddRangeInput(_RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(648833), 309, 1452)
            items(4) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647760), StringTable.Lookup(37068), 1485, 2426)
            items(80) = panel.BuildHeading(StringTable.Lookup(559948))
            ' Each of the two subheadings heads a pair of Prop01 inputs that reuse the values 748
            ' and 835. Their last arguments run consecutively from 2427 to 2430, so a new pair
            ' would continue from 2431 only if that sequence is meant to continue.
            items(81) = panel.BuildSubHeading(StringTable.Lookup(648878))
            items(2) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(648941), StringTable.Lookup(598268), 748, 2427)
            items(3) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(648988), StringTable.Lookup(649049), 835, 2428)
            items(84) = panel.BuildSubHeading(StringTable.Lookup(649078))
            ' Slots 85 and 86 hold these rows in this case. The scope below uses 105 to 107 and
            ' pageIds uses 87, so none of these sets overlap.
            items(85) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(649149), StringTable.Lookup(598268), 748, 2429)
            items(86) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(649196), StringTable.Lookup(649049), 835, 2430)
            panel.Add(90, 60)
            items(94) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(649257))
            ' Here the 2104 box goes in slot 76. Case 181 uses slot 60, case 183 slot 33, and the
            ' remaining cases slot 10.
            items(76) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            items(46) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            Dim scope As New LabelLayout.EntryScope
            ' scope here uses slots 105, 106 and 107 instead of the 85 to 87 used in cases 181,
            ' 185 and 187. These slots fit under this case's lastIndex of 125 and are not written
            ' directly here.
            scope.Slot102 = 105
            scope.Slot104 = 106
            scope.Slot107 = 107
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, scope, items, panel)
            ' In this case the default check box goes in slot 30, not the slot 90 used by most
            ' other cases.
            items(30) = panel.AddDefaultCheckBox()
            items(97) = panel.BuildHeading(StringTable.Lookup(563854))
            ' Label 605911 is also used by the first report list box in cases 184, 185 and 187.
            ' Cases 181 and 183 use 602259.
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(595603))
            items(98) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            ' Every number assigned to pageIds lies between 10 and 125, inside the array bounds
            ' set above. None of them is also written directly as items(n) anywhere in this case.
            Dim pageIds As New LabelLayout.PageControlIds
            ' The fields are not set in the numeric order of their names, and no field is set
            ' twice. No two fields share a value: DefaultSetting38 to DefaultSetting43 get the
            ' consecutive 120 to 125, and DefaultSetting34 to DefaultSetting37 get 42 to 45.
            pageIds.DefaultSetting01 = 87
            pageIds.DefaultSetting05 = 101
            pageIds.DefaultSetting06 = 103
            pageIds.DefaultSetting04 = 95
            pageIds.DefaultSetting07 = 96
            pageIds.DefaultSetting08 = 99
            pageIds.DefaultSetting09 = 102
            pageIds.DefaultSetting10 = 104
            pageIds.DefaultSetting14 = 65
            pageIds.DefaultSetting16 = 40
            pageIds.DefaultSetting17 = 41
            pageIds.DefaultSetting18 = 10
            pageIds.DefaultSetting19 = 110
            pageIds.DefaultSetting20 = 111
            pageIds.DefaultSetting21 = 75
            pageIds.DefaultSetting24 = 112
            pageIds.DefaultSetting25 = 113
            pageIds.DefaultSetting26 = 114
            pageIds.DefaultSetting34 = 42
            pageIds.DefaultSetting35 = 43
            pageIds.DefaultSetting36 = 44
            pageIds.DefaultSetting37 = 45
            pageIds.DefaultSetting38 = 120
            pageIds.DefaultSetting39 = 121
            pageIds.DefaultSetting40 = 122
            pageIds.DefaultSetting41 = 123
            pageIds.DefaultSetting42 = 124
            pageIds.DefaultSetting43 = 125
            ' BuildPage is called after the report text box and before the next Add, so its rows
            ' come between these two sections.
            LabelLayout.BuildPage(StringTable.Lookup(649272), StringTable.Lookup(649295), 1488, pageIds, items, panel, 150, 0)
            panel.Add(170, 150)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            ' This SetBounds(90, 60) with no PushState around it matches cases 181, 185 and 187.
            ' It applies to the single list box that follows.
            panel.SetBounds(90, 60)
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            panel.SetBounds(125, 140)
            ' Here the first column holds five combo boxes, against four in case 181. Its second
            ' value, 140, is repeated by the SetRange below.
            items(59) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649318), StringTable.Lookup(564702))
            items(53) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(601611))
            items(54) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
            items(56) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649386), StringTable.Lookup(649441))
            items(50) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649478), StringTable.Lookup(649533))
            panel.PopState()
            ' The first value, 325, is the same as in case 181. The middle value is 55 here and 60
            ' there.
            panel.SetRange(325, 55, 140)
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649570), StringTable.Lookup(649597))
            items(52) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649606), StringTable.Lookup(648167))
            items(66) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649633), StringTable.Lookup(649660))
            items(70) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649669), StringTable.Lookup(649696))
            ' Label 648266 also labels the last combo box of cases 181 and 183.
            items(74) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648266), StringTable.Lookup(649705))
            ' Case 183 shares its title with case 181. It builds two joined list rows, each
            ' followed by a group of range rows, and calls LoadEntryValues with the Highlight kind
            ' and no scope.
            Case 183
            title = StringTable.Lookup(608139)
            ' lastIndex 342 is exactly the highest slot written in this case (items(342) below).
            ' Adding a control at a higher index requires raising this first.
            lastIndex = 342
            ReDim items(lastIndex)
            ' Add(233, 270, True) opens the first section of this case.
            panel.Add(233, 270, True)
            ' Each part is looked up once into a local. Separator entry 34324 is looked up again
            ' at each place it appears in the join.
            Dim part1 As String = StringTable.Lookup(649716)
            Dim part2 As String = StringTable.Lookup(649733)
            Dim part3 As String = StringTable.Lookup(649758)
            ' The parts are joined with entry 34324 between each pair, so three parts give two
            ' separators. The later joins follow the same rule: four parts take three separators
            ' and five parts take four.
            Dim joined As String = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3
            ' As in every case, the text passes through NormalizeSelection with an empty second
            ' argument before it reaches BuildRow. Here BuildRow gets 2 and 1610, and
            ' AddRowWithOptions later gets 1611.
            items(1) = panel.BuildRow(2, 1610, panel.NormalizeSelection(joined, ""), 160)
            items(84) = panel.BuildHeading(StringTable.Lookup(229646))
            ' The two list boxes end in 120 and 170 respectively.
            items(7) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(649779), StringTable.Lookup(614347), 120)
            items(34) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(649802), StringTable.Lookup(559172), 170)
            items(38) = panel.BuildHeading(StringTable.Lookup(559349))
            items(81) = panel.BuildHeading(StringTable.Lookup(559360))
            items(9) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            items(8) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
            items(82) = panel.BuildHeading(StringTable.Lookup(315051))
            ' Reassigning part1 to part3 and joined does not change the text already used for
            ' items(1). That call has finished, and String values are immutable. part4 is new in
            ' this case and is declared here rather than reused.
            part1 = StringTable.Lookup(649825)
            part2 = StringTable.Lookup(649870)
            part3 = StringTable.Lookup(644165)
            Dim part4 As String = StringTable.Lookup(649901)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            ' The list text is entry 559614 followed directly by the joined parts, with no
            ' separator between them.
            items(313) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & joined, 325)
            ' The rows from here down to items(328) repeat in cases 184, 186 and 346. Labels,
            ' range types and the 1794, 1795 and 1877 values are the same in each. Slots 317, 117,
            ' 329, 330, 320, 321, 322 and 328 are the same everywhere. Only the first NGroup row's
            ' slot (6, 116 or 106) and the first Ratio_Alloc row's slot (4 or 118) differ. Change
            ' all four cases together to keep them in step.
            items(6) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
            ' The 317 row passes 1064 where the rows around it pass values from 3282 to 3289. The
            ' same 1064 row appears again in the second group, in slot 320.
            items(317) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(117) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            ' This Ratio_Alloc row goes in slot 4 here. Cases 184, 186 and 346 put the matching
            ' row in slot 118.
            items(4) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
            ' The N_GE3 row appears only in this first group. The second group has no matching
            ' row.
            items(329) = panel.AddRangeInput(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
            items(330) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
            ' part1 to part4 are reassigned and part5 is declared new. Entries 630554 to 630680
            ' feed this five-part join in cases 183, 184, 186 and 346.
            part1 = StringTable.Lookup(630554)
            part2 = StringTable.Lookup(630593)
            part3 = StringTable.Lookup(630622)
            part4 = StringTable.Lookup(630651)
            Dim part5 As String = StringTable.Lookup(630680)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
            ' This list uses label 630709 where the first list uses 559591. Both lists pass 325 as
            ' their last value.
            items(323) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & joined, 325)
            ' This second group mirrors the first group's 317, 117, 4 and 330 rows in the same
            ' order. It has no 559651 NGroup row and no N_GE3 row. Its Ratio_Alloc and Percent
            ' rows end in 3285 and 3287 where the first group's end in 3283 and 3289.
            items(320) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(321) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(322) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
            items(328) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
            ' Here the Prop01 row with 1485 and 2426 comes after both groups. In cases 181 and 182
            ' it follows the AtLeastOne row.
            items(14) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(647760), StringTable.Lookup(37068), 1485, 2426)
            items(83) = panel.BuildHeading(StringTable.Lookup(559948))
            ' This row and the next pass 835 and 336, ending in 2187 and 2189.
            items(2) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(649932), StringTable.Lookup(622847), 835, 2187)
            ' The deactivated list box below reuses entry 650005, the label of this row, as its
            ' own text argument.
            items(3) = panel.AddRangeInput(_RangeType.Prop01, StringTable.Lookup(650005), StringTable.Lookup(37082), 336, 2189)
            panel.Deactivate()
            ' The deactivated list box ends in 115 and has no further numbers.
            items(326) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(650064), StringTable.Lookup(650005), 115)
            panel.Activate()
            items(35) = panel.AddToolButton(_ToolButton.OddsRatio)
            ' Add(300, 100) opens a section of this case that holds two headings, 650087 and
            ' 650221, and three inputs.
            panel.Add(300, 100)
            items(86) = panel.BuildHeading(StringTable.Lookup(650087))
            ' This list box passes 170, 0 and 200. The combo box after it passes 0 and 200, and
            ' the one after the next heading passes 0 and 260.
            items(31) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(650110), StringTable.Lookup(650131), 170, 0, 200)
            items(32) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650190), StringTable.Lookup(586779), 0, 200)
            items(87) = panel.BuildHeading(StringTable.Lookup(650221))
            items(30) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650258), StringTable.Lookup(650285), 0, 260)
            panel.Add(120, 60)
            items(88) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650366))
            items(33) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(650381))
            panel.Deactivate()
            ' Slot 35 already holds the OddsRatio tool button built above. This assignment
            ' replaces that reference in the array with the combo box.
            items(35) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            ' The Highlight kind is passed without an EntryScope, so no slot numbers are handed
            ' over in this case.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, items, panel)
            ' The default check box fills slot 90, and the report and summary headings that follow
            ' take slots 91 and 92.
            items(90) = panel.AddDefaultCheckBox()
            items(91) = panel.BuildHeading(StringTable.Lookup(563854))
            ' Seven list boxes follow. Label 630876 is used twice, in slots 145 and 342, and
            ' 565343 twice, in slots 22 and 46, each time with a different text. Slots 145, 331
            ' and 342 carry the same labels and texts in case 184.
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
            items(308) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(619101), StringTable.Lookup(559413))
            items(22) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(650392))
            items(46) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(650415))
            items(145) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))
            items(331) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
            items(342) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))
            items(92) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            Dim ids As New LabelLayout.ControlIds
            ' Slot51 to Slot55 receive 65 to 69, and Slot81 to Slot83 receive 73 to 75. Slot81 to
            ' Slot83 are set only in this case.
            ids.Slot51 = 65
            ids.Slot52 = 66
            ids.Slot53 = 67
            ids.Slot54 = 68
            ids.Slot55 = 69
            ids.Slot81 = 73
            ids.Slot82 = 74
            ids.Slot83 = 75
            ' The cases that call AddRowWithOptions choose between LabelStyle.Setup and
            ' LabelStyle.Finish. Case 185 is the only one that uses Finish.
            LabelLayout.AddRowWithOptions(1611, ids, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
            panel.Add(117, 60)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            ' Slots 311 and 312 share label 650444, with texts 650392 and 650415. Those two texts
            ' are the same ones paired with slots 22 and 46 above.
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
            items(310) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
            items(311) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(650444), StringTable.Lookup(650392))
            items(312) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(650444), StringTable.Lookup(650415))
            ' Slots 339 and 340 carry the same labels and texts as in case 184.
            items(339) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
            items(340) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            ' Combo boxes 336, 337 and 338 use the labels 564725, 564794 and 564817 and the texts
            ' 13452, 559710 and 564844. Case 184 repeats them exactly.
            panel.SetBounds(70, 140)
            items(336) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
            items(53) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
            items(54) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
            items(337) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
            items(338) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
            panel.PopState()
            ' SetRange(300, 85, 140) starts the second column with five combo boxes.
            panel.SetRange(300, 85, 140)
            ' Slots 51 and 52 repeat the labels and texts that case 181 uses for the same two
            ' slots.
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648140), StringTable.Lookup(648167))
            items(52) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648176), StringTable.Lookup(648203))
            items(55) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(600489), StringTable.Lookup(559413))
            items(57) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            items(58) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(648266), StringTable.Lookup(650392))
            ' Case 184 follows the shape of case 183: two joined list rows with their groups,
            ' LoadEntryValues with Highlight and no scope, and AddRowWithOptions with the Setup
            ' style.
            Case 184
            ' Title entry 596287 is shared by cases 184, 185, 186, 187 and 346.
            title = StringTable.Lookup(596287)
            ' lastIndex 345 is exactly the highest slot written in this case, items(345) in the
            ' summary list group.
            lastIndex = 345
            ReDim items(lastIndex)
            panel.Add(245, 270, True)
            Dim part1 As String = StringTable.Lookup(650465)
            Dim part2 As String = StringTable.Lookup(650482)
            Dim part3 As String = StringTable.Lookup(650495)
            Dim joined As String = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3
            ' BuildRow gets 1 and 1476 here, and AddRowWithOptions later receives 1479.
            items(1) = panel.BuildRow(1, 1476, panel.NormalizeSelection(joined, ""), 160)
            items(48) = panel.BuildHeading(StringTable.Lookup(229646))
            ' List_42 is passed as the button type only here. The other cases' first list box uses
            ' ListBox.
            items(9) = panel.AddInput(_ButtonType.List_42, StringTable.Lookup(650512), StringTable.Lookup(650535), 120)
            items(34) = panel.BuildHeading(StringTable.Lookup(559349))
            items(32) = panel.BuildHeading(StringTable.Lookup(559360))
            items(2) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            ' The Alpha row here ends in 1407, where the other cases pass 1029.
            items(3) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1407)
            items(33) = panel.BuildHeading(StringTable.Lookup(315051))
            ' part1 entry 630386 is also the first part of the four-part join in cases 186 and
            ' 346. The other three parts differ: 650568, 650607 and 650648 here, against 630435,
            ' 630474 and 630515 there.
            part1 = StringTable.Lookup(630386)
            part2 = StringTable.Lookup(650568)
            part3 = StringTable.Lookup(650607)
            Dim part4 As String = StringTable.Lookup(650648)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            items(313) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & joined, 325)
            ' The first NGroup row goes in slot 116 here, and the Ratio_Alloc row below goes in
            ' slot 118.
            items(116) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
            items(317) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(117) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(118) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
            items(329) = panel.AddRangeInput(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
            items(330) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
            part1 = StringTable.Lookup(630554)
            part2 = StringTable.Lookup(630593)
            part3 = StringTable.Lookup(630622)
            part4 = StringTable.Lookup(630651)
            Dim part5 As String = StringTable.Lookup(630680)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
            items(323) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & joined, 325)
            items(320) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(321) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(322) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
            items(328) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
            items(50) = panel.BuildHeading(StringTable.Lookup(559948))
            ' The combo box passes only a label and a text. The Ratio_GT0 row after it passes 1478
            ' and 1406.
            items(5) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650687), StringTable.Lookup(650724))
            items(6) = panel.AddRangeInput(_RangeType.Ratio_GT0, StringTable.Lookup(650795), StringTable.Lookup(650872), 1478, 1406)
            panel.Add(120, 60)
            items(35) = panel.BuildHeading(StringTable.Lookup(563484))
            ' The first box's text 650895 is shared by cases 184, 185, 186, 187 and 346.
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650895))
            items(10) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            items(46) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, items, panel)
            items(90) = panel.AddDefaultCheckBox()
            ' The report heading takes slot 38, which in cases 181 to 183 holds the 559349
            ' heading.
            items(38) = panel.BuildHeading(StringTable.Lookup(563854))
            ' Eight list boxes follow. Label 565343 appears twice, in slots 22 and 345, with texts
            ' 650910 and 615465.
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559391))
            items(308) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
            items(22) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(650910))
            items(45) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(599572), StringTable.Lookup(650919))
            items(345) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(615465))
            items(145) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))
            items(331) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
            items(342) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))
            items(39) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            Dim ids As New LabelLayout.ControlIds
            ' Only two slots are set on ids in this case: 65 and 66, both below lastIndex. Neither
            ' is written directly here.
            ids.Slot50 = 65
            ids.Slot51 = 66
            ' AddRowWithOptions receives 1479 and the Setup style.
            LabelLayout.AddRowWithOptions(1479, ids, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
            panel.Add(117, 60)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
            items(310) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
            ' Slots 343, 344 and 339 share label 564447, with texts 650910, 650919 and 564499
            ' respectively.
            items(343) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(650910))
            items(344) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(650919))
            items(339) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(564499))
            items(340) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            ' SetBounds(40, 140) gives a first column of four combo boxes. SetRange(250, 70, 140)
            ' below gives a second column of four more.
            panel.SetBounds(40, 140)
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650928), StringTable.Lookup(650951))
            items(336) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
            ' Texts 559696 and 559703 are the same entries used as labels on this case's NGroup
            ' rows.
            items(41) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650956), StringTable.Lookup(559696))
            items(42) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(650981), StringTable.Lookup(559703))
            panel.PopState()
            panel.SetRange(250, 70, 140)
            items(337) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
            items(338) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
            items(56) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
            items(58) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            ' Case 185 builds no joined lists. It passes the Warning kind to LoadEntryValues and
            ' the Finish style to AddRowWithOptions.
            Case 185
            title = StringTable.Lookup(596287)
            ' lastIndex 90 equals the slot of the default check box below, the highest index
            ' written in this case.
            lastIndex = 90
            ReDim items(lastIndex)
            panel.Add(220, 270, True)
            ' BuildRow gets 1 and 1468. AddChoiceInput below gets 1469, and AddRowWithOptions gets
            ' 1475.
            items(1) = panel.BuildRow(1, 1468, panel.NormalizeSelection(StringTable.Lookup(651006), ""), 150)
            ' This case has no 229646 heading. Its first heading after BuildRow is 559349, in slot
            ' 31.
            items(31) = panel.BuildHeading(StringTable.Lookup(559349))
            items(32) = panel.BuildHeading(StringTable.Lookup(559360))
            items(2) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            ' CInt raises InvalidCastException when the text returned for entry 1976 is not
            ' numeric. That entry must therefore always hold a number for this dialog to build.
            items(3) = panel.AddChoiceInput(_ButtonType.ListBox, StringTable.Lookup(559413), CInt(StringTable.Lookup(1976)), 1469, 167, "", 70)
            items(33) = panel.BuildHeading(StringTable.Lookup(315051))
            ' This list box ends in 70, the same last value as the AddChoiceInput above it.
            items(6) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(651035), StringTable.Lookup(651056), 70)
            ' The NGroup row passes 309, the value that the AtLeastOne rows of other cases pass in
            ' this position.
            items(4) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(651099), StringTable.Lookup(651152), 309, 2425)
            items(50) = panel.BuildHeading(StringTable.Lookup(559948))
            ' The StdDev tool button goes in slot 34. The GT0 and SD rows after it share text
            ' 20279 and 1441, and end in 634 and 635.
            items(34) = panel.AddToolButton(_ToolButton.StdDev)
            items(5) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651185), StringTable.Lookup(20279), 1441, 634)
            items(7) = panel.AddRangeInput(_RangeType.SD, StringTable.Lookup(631544), StringTable.Lookup(20279), 1441, 635)
            panel.Add(90, 60)
            items(35) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650895))
            items(10) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            items(46) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            Dim scope As New LabelLayout.EntryScope
            scope.Slot102 = 85
            scope.Slot104 = 86
            scope.Slot107 = 87
            ' This case passes the Warning kind, where the others pass Standard or Highlight. It
            ' uses the same 85 to 87 scope slots as case 181.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, scope, items, panel)
            items(90) = panel.AddDefaultCheckBox()
            items(38) = panel.BuildHeading(StringTable.Lookup(563854))
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(595603))
            ' Label 586836 is also used in case 187, where it is paired with text 565440 instead
            ' of 651254.
            items(22) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(651254))
            items(39) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            ' Slots 40 to 45, 75 and 76 given to ids are not written directly in this case and
            ' stay under lastIndex 90.
            Dim ids As New LabelLayout.ControlIds
            ' Slot50 to Slot55 get 40 to 45, as in case 187. Slot100 and Slot101, set to 75 and
            ' 76, are used only in this case.
            ids.Slot50 = 40
            ids.Slot51 = 41
            ids.Slot52 = 42
            ids.Slot53 = 43
            ids.Slot54 = 44
            ids.Slot55 = 45
            ids.Slot100 = 75
            ids.Slot101 = 76
            LabelLayout.AddRowWithOptions(1475, ids, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Finish)
            panel.Add(170, 150)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            panel.SetBounds(90, 60)
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            ' SetBounds(130, 140) gives a first column of four combo boxes. SetRange(330, 80, 140)
            ' gives a second column of three.
            panel.SetBounds(130, 140)
            ' Slot 77 is filled only in this case.
            items(77) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(627799))
            items(54) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(627857))
            items(55) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
            items(57) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            panel.PopState()
            panel.SetRange(330, 80, 140)
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(651271), StringTable.Lookup(651294))
            items(52) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(651299), StringTable.Lookup(631309))
            items(53) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(651322), StringTable.Lookup(651345))
            ' Case 186 uses AddIndexedInput and AddKeyedInput in many places where other cases use
            ' AddInput. It has two StoreState and RestoreStored blocks and calls Add with True a
            ' second time.
            Case 186
            title = StringTable.Lookup(596287)
            ' lastIndex 344 leaves room above the highest slot written here, which is 343.
            lastIndex = 344
            ReDim items(lastIndex)
            panel.Add(235, 270, True)
            Dim part1 As String = StringTable.Lookup(651368)
            Dim part2 As String = StringTable.Lookup(651391)
            Dim part3 As String = StringTable.Lookup(651426)
            Dim part4 As String = StringTable.Lookup(651455)
            Dim joined As String = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            ' BuildRow gets 1, 1878 and a last value of 255. AddRowWithOptions later receives
            ' 1448.
            items(1) = panel.BuildRow(1, 1878, panel.NormalizeSelection(joined, ""), 255)
            ' The two labels share every argument except the third, which is -3 for the first and
            ' 17 for the second, a difference of 20. Case 346 repeats the pair with the same
            ' values.
            items(88) = panel.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)
            items(89) = panel.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)
            items(34) = panel.BuildHeading(StringTable.Lookup(229646))
            ' AddIndexedInput takes a type, a label, an index, two numbers, a text and a last
            ' number. The index here is 0 and the next call's is 4. Case 346 repeats the 1196 of
            ' this call with its own index and last values.
            items(7) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(596462), 0, 1196, 3073, "", 110)
            items(48) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(651474), 4, 1467, 629, "", 180)
            items(31) = panel.BuildHeading(StringTable.Lookup(559349))
            items(32) = panel.BuildHeading(StringTable.Lookup(559360))
            items(2) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            items(3) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
            items(33) = panel.BuildHeading(StringTable.Lookup(315051))
            ' The two GT0 rows share text 20279 and 1454, and end in 337 and 338.
            items(4) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651505), StringTable.Lookup(20279), 1454, 337)
            items(14) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651566), StringTable.Lookup(20279), 1454, 338)
            part1 = StringTable.Lookup(630386)
            part2 = StringTable.Lookup(630435)
            part3 = StringTable.Lookup(630474)
            part4 = StringTable.Lookup(630515)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            items(313) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & joined, 325)
            ' The first NGroup row goes in slot 106, as in case 346.
            items(106) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
            items(317) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(117) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(118) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
            items(329) = panel.AddRangeInput(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
            items(330) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
            part1 = StringTable.Lookup(630554)
            part2 = StringTable.Lookup(630593)
            part3 = StringTable.Lookup(630622)
            part4 = StringTable.Lookup(630651)
            Dim part5 As String = StringTable.Lookup(630680)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
            items(323) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & joined, 325)
            items(320) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(321) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(322) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
            items(328) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
            items(50) = panel.BuildHeading(StringTable.Lookup(559948))
            ' This GT0 row shares its label, text and 1441 with case 346's slot 5 row. That row
            ' ends in 3067 where this one ends in 633.
            items(5) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651627), StringTable.Lookup(20279), 1441, 633)
            items(6) = panel.AddRangeInput(_RangeType.Ratio_GT0, StringTable.Lookup(651682), StringTable.Lookup(20279), 1455, 324)
            ' This indexed input passes text 651816 and ends in 250. Case 346 makes the matching
            ' call in slot 14, with 2025, 3069 and a last value of 185.
            items(26) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(651755), 1, 2304, 3075, StringTable.Lookup(651816), 250)
            items(8) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651827), StringTable.Lookup(586055), 1441, 3074)
            ' The Ratio_NE1 row and the indexed input after it share label 651902.
            items(9) = panel.AddRangeInput(_RangeType.Ratio_NE1, StringTable.Lookup(651902), StringTable.Lookup(586055), 1456, 323)
            items(16) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(651902), 1, 2303, 3076, "", 110)
            ' BuildItemList(10) fills slot 40, and a one-argument AddLabel fills slot 305. Case
            ' 346 repeats both with the same slots.
            items(40) = panel.BuildItemList(10)
            items(305) = panel.AddLabel(StringTable.Lookup(651975))
            panel.Add(90, 60)
            items(35) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650895))
            items(10) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            ' AddKeyedInput is passed an empty label, text 20279, 371, 1121, another empty string,
            ' 0, 0 and 205. Case 346 makes the identical call.
            items(46) = panel.AddKeyedInput(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
            panel.Activate()
            Dim scope As New LabelLayout.EntryScope
            ' Only Slot106 is set here. Slot 110 is not written directly in this case and lies
            ' under lastIndex 344.
            scope.Slot106 = 110
            ' This case passes a scope with only Slot106 set, together with the Highlight kind.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, scope, items, panel)
            items(90) = panel.AddDefaultCheckBox()
            items(38) = panel.BuildHeading(StringTable.Lookup(563854))
            ' The sequence here is: PushState, the first indexed group, StoreState, PopState, the
            ' second group starting at SetRange, then RestoreStored. RestoreStored is only ever
            ' called after a StoreState in the same block, and the heading below is built after
            ' it.
            panel.PushState()
            ' SetBounds(125, 60) applies to the first indexed column. Both later indexed blocks in
            ' this case and in case 346 repeat it.
            panel.SetBounds(125, 60)
            ' The four indexed inputs share 234 and 1040 and differ only in the index argument (5,
            ' 3, 2 and 1). Case 346 uses the same values for its first group.
            items(20) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559391), 5, 234, 1040)
            items(308) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
            items(145) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(564499), 2, 234, 1040)
            items(331) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559760), 1, 234, 1040)
            ' StoreState runs while this block's PushState is still open, before PopState.
            panel.StoreState()
            panel.PopState()
            ' SetRange(255, 120, 60) starts the second indexed column, whose index arguments run
            ' 1, 2 and 3.
            panel.SetRange(255, 120, 60)
            items(44) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652102), 1, 234, 1040)
            items(22) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652133), 2, 234, 1040)
            items(43) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652158), 3, 234, 1040)
            panel.RestoreStored()
            items(39) = panel.BuildHeading(StringTable.Lookup(564143))
            ' The text input's label 564143 is the same entry as the heading just above it, and
            ' the input passes 1034 before 510, 0 and 80.
            items(13) = panel.AddKeyedTextInput(_ButtonType.TextBox2, StringTable.Lookup(564143), "", 1034, 510, 0, 80)
            Dim ids As New LabelLayout.ControlIds
            ' Slot50 gets 59 and Slot51 to Slot55 get 65 to 69. Case 346 assigns the same values.
            ids.Slot50 = 59
            ids.Slot51 = 65
            ids.Slot52 = 66
            ids.Slot53 = 67
            ids.Slot54 = 68
            ids.Slot55 = 69
            LabelLayout.AddRowWithOptions(1448, ids, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
            ' Unlike the other cases, this one passes True to Add a second time, at the start of
            ' this later section.
            panel.Add(170, 150, True)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            panel.PushState()
            panel.SetBounds(125, 60)
            ' This group repeats the shape of the group above with 3276 in place of 1040. The
            ' index arguments run 2, 3, 1 and 0.
            items(21) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
            items(310) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
            items(339) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(564499), 1, 234, 3276)
            items(340) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559760), 0, 234, 3276)
            panel.StoreState()
            panel.PopState()
            ' SetRange(250, 120, 60) differs from the first block's SetRange only in its first
            ' value. All three inputs that follow pass index 1.
            panel.SetRange(250, 120, 60)
            items(343) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652102), 1, 234, 3276)
            items(311) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652133), 1, 234, 3276)
            items(312) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652158), 1, 234, 3276)
            panel.RestoreStored()
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            ' This third block has no StoreState or RestoreStored. It ends with PopState followed
            ' by SetRange, like the combo box columns of the other cases.
            panel.PushState()
            panel.SetBounds(70, 140)
            ' Every keyed combo box in both columns passes 1132 as its last argument. Only the
            ' label, text and the number before 1132 vary.
            items(58) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
            items(56) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
            ' Label 13452 is the entry that cases 183 and 184 use as the text of their slot 336
            ' combo box.
            items(336) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1853, 1132)
            items(41) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559696), StringTable.Lookup(323636), 1457, 1132)
            items(42) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559703), StringTable.Lookup(652195), 1458, 1132)
            items(337) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559710), StringTable.Lookup(296439), 1856, 1132)
            items(338) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(564844), StringTable.Lookup(652200), 1857, 1132)
            panel.PopState()
            ' SetRange(300, 40, 140) starts a second column of six keyed combo boxes.
            panel.SetRange(300, 40, 140)
            ' Each of the keys 1452, 1453 and 2305 to 2308 appears once in this column. 2308 is
            ' passed before 2307.
            items(54) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652207), StringTable.Lookup(652214), 1452, 1132)
            items(55) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652219), StringTable.Lookup(652226), 1453, 1132)
            items(51) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652231), StringTable.Lookup(652238), 2305, 1132)
            items(57) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652243), StringTable.Lookup(652252), 2306, 1132)
            items(53) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652259), StringTable.Lookup(652268), 2308, 1132)
            items(52) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652275), StringTable.Lookup(652284), 2307, 1132)
            ' Case 187 matches case 185 in its lastIndex of 90 and its Slot50 to Slot55 values. It
            ' passes the Standard kind with scope values 85 to 87 and calls AddStandardRow.
            Case 187
            title = StringTable.Lookup(596287)
            ' lastIndex 90 equals the slot of the default check box below, the highest index
            ' written in this case.
            lastIndex = 90
            ReDim items(lastIndex)
            panel.Add(170, 270, True)
            ' BuildRow gets 1443, and AddStandardRow below gets 1444.
            items(1) = panel.BuildRow(1, 1443, panel.NormalizeSelection(StringTable.Lookup(652291), ""), 150)
            items(34) = panel.BuildHeading(StringTable.Lookup(229646))
            ' This list box uses text 596462, the same entry case 181 passes as its first list
            ' box's text.
            items(7) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(652326), StringTable.Lookup(596462), 110)
            items(31) = panel.BuildHeading(StringTable.Lookup(559349))
            items(32) = panel.BuildHeading(StringTable.Lookup(559360))
            items(2) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            items(3) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
            items(33) = panel.BuildHeading(StringTable.Lookup(315051))
            items(4) = panel.AddRangeInput(_RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(652347), 309, 1452)
            items(50) = panel.BuildHeading(StringTable.Lookup(559948))
            ' Both GT0 rows pass 1441 and end in 632 and then 631.
            items(5) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(652384), StringTable.Lookup(37089), 1441, 632)
            items(6) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(652439), StringTable.Lookup(602211), 1441, 631)
            panel.Add(90, 60)
            items(35) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650895))
            items(10) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            items(46) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
            panel.Activate()
            Dim scope As New LabelLayout.EntryScope
            scope.Slot102 = 85
            scope.Slot104 = 86
            scope.Slot107 = 87
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, scope, items, panel)
            items(90) = panel.AddDefaultCheckBox()
            items(38) = panel.BuildHeading(StringTable.Lookup(563854))
            items(20) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(595603))
            items(22) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(586836), StringTable.Lookup(565440))
            items(39) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            Dim ids As New LabelLayout.ControlIds
            ' These six assignments match case 185's. This case sets no Slot100 or Slot101.
            ids.Slot50 = 40
            ids.Slot51 = 41
            ids.Slot52 = 42
            ids.Slot53 = 43
            ids.Slot54 = 44
            ids.Slot55 = 45
            LabelLayout.AddStandardRow(1444, ids, items, panel, 150)
            panel.Add(170, 150)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            panel.SetBounds(90, 60)
            items(21) = panel.AddInput(_ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            ' SetBounds(100, 140) gives three combo boxes, and SetRange(310, 60, 140) gives two.
            panel.SetBounds(100, 140)
            items(56) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            items(54) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
            items(53) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(652484))
            panel.PopState()
            panel.SetRange(310, 60, 140)
            items(51) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(652509), StringTable.Lookup(652534))
            items(52) = panel.AddInput(_ButtonType.ComboBox2, StringTable.Lookup(652541), StringTable.Lookup(652231))
            ' Case 346 closely follows case 186: indexed inputs, keyed combo boxes, two StoreState
            ' and RestoreStored blocks, and a second Add with True.
            Case 346
            title = StringTable.Lookup(596287)
            ' lastIndex 344 is exactly the highest slot written in this case, items(344) in the
            ' second indexed group.
            lastIndex = 344
            ReDim items(lastIndex)
            panel.Add(240, 270, True)
            ' part1 and part2 are the same entries as in case 186. part3 and part4 differ.
            Dim part1 As String = StringTable.Lookup(651368)
            Dim part2 As String = StringTable.Lookup(651391)
            Dim part3 As String = StringTable.Lookup(652566)
            Dim part4 As String = StringTable.Lookup(652589)
            Dim joined As String = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            ' BuildRow gets 1, 2026 and a last value of 210. AddRowWithOptions later gets 2027.
            items(1) = panel.BuildRow(1, 2026, panel.NormalizeSelection(joined, ""), 210)
            items(88) = panel.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)
            items(89) = panel.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)
            items(34) = panel.BuildHeading(StringTable.Lookup(229646))
            ' Across this case, the values 3064 to 3072 each end exactly one input. Case 186 uses
            ' 3073 to 3076 for its own indexed and GT0 rows.
            items(7) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(596462), 1, 1196, 3064, "", 110)
            items(48) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652608), 2, 2024, 3065, "", 250)
            items(31) = panel.BuildHeading(StringTable.Lookup(559349))
            items(32) = panel.BuildHeading(StringTable.Lookup(559360))
            items(2) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
            items(3) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
            items(33) = panel.BuildHeading(StringTable.Lookup(315051))
            ' The GT0 row passes 1454, like case 186's GT0 pair, but ends in 3066.
            items(4) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(652675), StringTable.Lookup(20279), 1454, 3066)
            part1 = StringTable.Lookup(630386)
            part2 = StringTable.Lookup(630435)
            part3 = StringTable.Lookup(630474)
            part4 = StringTable.Lookup(630515)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4
            ' Here the joined list goes in as its own argument to AddIndexedInput. The 559614
            ' prefix used in cases 183, 184 and 186 is not added.
            items(313) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652750), 0, 1781, 3261, joined, 325)
            items(106) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
            items(317) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(117) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(118) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
            items(329) = panel.AddRangeInput(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
            items(330) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
            part1 = StringTable.Lookup(630554)
            part2 = StringTable.Lookup(630593)
            part3 = StringTable.Lookup(630622)
            part4 = StringTable.Lookup(630651)
            Dim part5 As String = StringTable.Lookup(630680)
            joined = part1 & StringTable.Lookup(34324) & part2 & StringTable.Lookup(34324) & part3 & StringTable.Lookup(34324) & part4 & StringTable.Lookup(34324) & part5
            ' The second joined list passes 1785 and 3262, where the first passed 1781 and 3261.
            items(323) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652750), 0, 1785, 3262, joined, 325)
            items(320) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
            items(321) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
            items(322) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
            items(328) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
            items(50) = panel.BuildHeading(StringTable.Lookup(559948))
            ' Slot 90 holds this subheading in this case, so the default check box below goes in
            ' slot 94 instead of 90.
            items(90) = panel.BuildSubHeading(StringTable.Lookup(652785))
            items(5) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(651627), StringTable.Lookup(20279), 1441, 3067)
            ' This indexed input ends in 185, where case 186's matching call ends in 250.
            items(14) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(651755), 1, 2025, 3069, StringTable.Lookup(651816), 185)
            items(8) = panel.AddRangeInput(_RangeType.GT0, StringTable.Lookup(652832), StringTable.Lookup(9032), 1441, 3068)
            items(9) = panel.AddRangeInput(_RangeType.Ratio_NE1, StringTable.Lookup(652887), StringTable.Lookup(586055), 1456, 3070)
            items(16) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652887), 1, 2028, 3072, "", 110)
            items(40) = panel.BuildItemList(10)
            items(305) = panel.AddLabel(StringTable.Lookup(651975))
            ' A second subheading, in slot 91, heads the GE0 row that follows, which passes 1455
            ' and 3071.
            items(91) = panel.BuildSubHeading(StringTable.Lookup(652940))
            items(6) = panel.AddRangeInput(_RangeType.GE0, StringTable.Lookup(653001), StringTable.Lookup(20279), 1455, 3071)
            panel.Add(90, 60)
            items(35) = panel.BuildHeading(StringTable.Lookup(563484))
            items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(650895))
            items(10) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
            items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
            items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
            panel.Deactivate()
            items(46) = panel.AddKeyedInput(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 0, 0, 205)
            panel.Activate()
            Dim scope As New LabelLayout.EntryScope
            scope.Slot106 = 110
            ' As in case 186, only Slot106 is set, here to 110, which is not written directly in
            ' this case.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, scope, items, panel)
            items(94) = panel.AddDefaultCheckBox()
            items(38) = panel.BuildHeading(StringTable.Lookup(563854))
            panel.PushState()
            panel.SetBounds(125, 60)
            items(20) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559391), 5, 234, 1040)
            items(308) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
            items(145) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(564499), 2, 234, 1040)
            items(331) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559760), 1, 234, 1040)
            panel.StoreState()
            panel.PopState()
            ' Both SetRange calls in this case use 255 and 115. Case 186 uses 120 for both and 250
            ' for the second call.
            panel.SetRange(255, 115, 60)
            ' The second column holds four inputs here, with index arguments 2, 2, 4 and 1. Case
            ' 186's second column holds three.
            items(44) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653068), 2, 234, 1040)
            items(22) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652133), 2, 234, 1040)
            items(43) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653097), 4, 234, 1040)
            items(45) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653132), 1, 234, 1040)
            panel.RestoreStored()
            items(39) = panel.BuildHeading(StringTable.Lookup(564143))
            items(13) = panel.AddInput(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
            Dim ids As New LabelLayout.ControlIds
            ids.Slot50 = 59
            ids.Slot51 = 65
            ids.Slot52 = 66
            ids.Slot53 = 67
            ids.Slot54 = 68
            ids.Slot55 = 69
            LabelLayout.AddRowWithOptions(2027, ids, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
            panel.Add(170, 150, True)
            items(18) = panel.BuildHeading(StringTable.Lookup(564322))
            panel.PushState()
            panel.SetBounds(125, 60)
            items(21) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
            items(310) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
            items(339) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(564499), 1, 234, 3276)
            items(340) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(559760), 0, 234, 3276)
            panel.StoreState()
            panel.PopState()
            panel.SetRange(255, 115, 60)
            ' All four inputs pass index 1. Slot 344, the last one, matches lastIndex.
            items(343) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653068), 1, 234, 3276)
            items(311) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(652133), 1, 234, 3276)
            items(312) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653097), 1, 234, 3276)
            items(344) = panel.AddIndexedInput(_ButtonType.ListBox, StringTable.Lookup(653132), 1, 234, 3276)
            panel.RestoreStored()
            items(19) = panel.BuildHeading(StringTable.Lookup(564588))
            panel.PushState()
            panel.SetBounds(70, 140)
            ' Slots 56 and 58 are swapped relative to case 186, which puts label 559391 in slot 58
            ' and 559413 in slot 56.
            items(56) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
            items(58) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
            items(336) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1853, 1132)
            items(41) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559696), StringTable.Lookup(323636), 1457, 1132)
            items(42) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559703), StringTable.Lookup(652195), 1458, 1132)
            items(337) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(559710), StringTable.Lookup(296439), 1856, 1132)
            items(338) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(564844), StringTable.Lookup(652200), 1857, 1132)
            panel.PopState()
            panel.SetRange(300, 40, 140)
            ' The second column holds five keyed combo boxes with keys 2001, 2029, 2030, 2031 and
            ' 2302. Each ends in 1132.
            items(55) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(653155), StringTable.Lookup(653166), 2001, 1132)
            items(51) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(652231), StringTable.Lookup(652238), 2029, 1132)
            items(52) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(653175), StringTable.Lookup(653182), 2030, 1132)
            items(53) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(653187), StringTable.Lookup(653194), 2031, 1132)
            ' This is the last control of case 346. After End Select the method returns, with
            ' every ByRef output as this case left it.
            items(54) = panel.AddKeyedInput(_ButtonType.ComboBox2, StringTable.Lookup(78439), StringTable.Lookup(653199), 2302, 1132)
        End Select
    End Sub
End Module
