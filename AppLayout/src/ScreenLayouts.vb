' Builds one of eight entry screens into boxHead and stores what each builder call returns at a
' fixed slot of designPanelName. Captions are fetched with StringTable.Lookup by numeric id. Each
' case sets the title and sizes the array, then fills a first panel with headings, ranges and
' lists. Next comes a report-options panel closed by LoadEntryValues and AddDefaultCheckBox, then
' output lists; every case but 405 adds a last panel of options. Order matters, because Deactivate
' and Activate, PushState and PopState, SetBounds and SetRange change boxHead's state for every
' call after them.
Imports PASS_15.Enums

Module ScreenLayouts

	''' <summary>
	''' Builds the entry screen chosen by screenId and hands back its title, highest entry
	''' index and panel entries through the ByRef arguments, while boxHead collects the layout.
	''' A code outside 400 to 407 matches no case, so title, lastIndex and designPanelName
	''' come back exactly as passed and nothing is added to boxHead. Every matching case
	''' replaces the caller's array, so no entry from an earlier screen survives.
	''' </summary>
	Public Sub BuildScreen(ByRef screenId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef designPanelName() As String, ByRef boxHead As LabelLayout.PanelState)

		'-------------------------------------------------------------------- Declarations --------------------------------------------------------------------
		Dim listText, listItemA, listItemB, listItemC, listItemD, listItemE, listItemF As String
		' Handed to the LoadEntryValues overload that takes a scope; only case 404 fills it,
		' setting Slot102, Slot104 and Slot107 just before that call.
		Dim slotScope As LabelLayout.EntryScope
		' Same role as slotScope, filled only by case 405, with 34, 45 and 51.
		Dim slotScope2 As LabelLayout.EntryScope
		' Set only in case 405: task1 is the caption given to its BuildRow, and the option strings
		' build the items of its slot 55 list.
		Dim task1, optionBase, optionFull, optionExtra, optionList As String
		' Integer layout values set and read only inside case 405; being ordinary locals, they
		' start from zero on every call.
		Dim m_leftCol1, m_leftCol2, pnlWidth, m_lblWidth1, m_left_1, m_left_2, m_left_3, m_descWidth As Integer
		' Set only in case 405 to the values its paired output lists share, so each list differs
		' only in caption, count and which column pair it receives.
		Dim listCode, listBoxWidth, leftCol1, leftCol2, labelWidth1, labelWidth2 As Integer
		'-----------------------------------------------------------------------------------------------------------------------------------------------------

		Select Case screenId
			' Cases 400, 401 and 403 build the same three panels with the same slots. They differ
			' only in the range at slot 5, the entry at slot 325, the label text at slot 32 and,
			' for 403, option 160. A change to a shared slot belongs in all three.
			Case 400
				title = StringTable.Lookup(596287)
				lastIndex = 342
				' ReDim without Preserve gives 343 elements (0 to 342), all Nothing. Every slot
				' written below is at most 342, so a higher slot needs lastIndex raised first, or
				' the write throws IndexOutOfRangeException. Slots this procedure never writes,
				' slot 0 among them, stay Nothing unless a called helper fills them.
				ReDim designPanelName(lastIndex)

				' The first number is 150 here and in 401 and 403, 155 in 402, 160 in 404 and 205
				' in 406 and 407; 270 is the same in every case.
				boxHead.Add(150, 270, True)
				listItemA = StringTable.Lookup(769847)
				listItemD = StringTable.Lookup(769866)
				listItemE = StringTable.Lookup(769893)
				listItemF = StringTable.Lookup(769920)
				' The four lookups are joined in the order E, F, A, D, with the text of lookup
				' 34324 between each pair, giving one four-item string for NormalizeSelection.
				listText = listItemE & StringTable.Lookup(34324) & listItemF & StringTable.Lookup(34324) & listItemA & StringTable.Lookup(34324) & listItemD
				' Slot 1 holds the top row in 400 to 404; 406 and 407 store their top row at slot
				' 10 instead.
				designPanelName(1) = boxHead.BuildRow(1, 2570, boxHead.NormalizeSelection(listText, ""), 120)
				' Headings go to slots in the 290s and 300s while the controls under them take low
				' slots, so slot number and call order are unrelated.
				designPanelName(302) = boxHead.BuildHeading(StringTable.Lookup(686635))
				designPanelName(7) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3670, "", 110)
				designPanelName(303) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(304) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				' Power and Alpha sit at slots 9 and 8 in 400 to 403, 406 and 407; 404 puts them
				' at 8 and 7.
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				designPanelName(6) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(255454), StringTable.Lookup(2002), 1794, 3427)
				designPanelName(294) = boxHead.BuildHeading(StringTable.Lookup(559948))
				' 3672 is the only difference in this call from case 401, which passes 3673.
				designPanelName(5) = boxHead.AddRange(_RangeType.CohenD, StringTable.Lookup(769753), StringTable.Lookup(323996), 1793, 3672)
				' Deactivate and Activate wrap only the slot 325 entry, so the slot 32 label and
				' everything after it are added after Activate. Keep each such pair together.
				boxHead.Deactivate()
				' Here slot 325 is an option built from two lookups; 401, 402 and 403 put a list
				' there instead.
				designPanelName(325) = boxHead.AddOption(_ButtonType.ListBox, StringTable.Lookup(769758), StringTable.Lookup(769753), 110)
				boxHead.Activate()
				' The label text is 769955 here, 769779 in 401, 769998 in 402 and 770155 in 403.
				designPanelName(32) = boxHead.AddLabel(StringTable.Lookup(769955))

				' Report options
				boxHead.Add(185, 60)
				' From this heading through AddDefaultCheckBox the calls match in cases 400 to
				' 403, except that 402 passes SectionKind.Highlight to LoadEntryValues.
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				' The fourth argument is a lookup text here but the integer Indent + 20 on the
				' next two calls, so AddCheckBox is called in two argument forms.
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(768643))
				' Indent is read at the moment of each call, so the offset follows whatever state
				' the earlier calls left in boxHead.
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
				boxHead.Deactivate()
				' This combo has an empty second text and ends with 0 and 205; 404 stores the same
				' call at slot 46, and 406 and 407 store it at 112.
				designPanelName(144) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				' Runs after the report checkboxes and the slot 144 combo are in place and before
				' AddDefaultCheckBox, with the array and boxHead in that state.
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, designPanelName, boxHead)
				' The default checkbox sits at slot 90 in 400 to 403, at 94 in 404, 406 and 407,
				' and at 70 in 405. In 404, slot 90 holds an output list instead.
				designPanelName(90) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				' SetBounds(100, 60) applies to the lists after it. 402 uses (120, 60), 404 uses
				' (60, 60), and 406 and 407 call no SetBounds here.
				boxHead.SetBounds(100, 60)
				' Slot 342 is the highest slot any case writes and equals lastIndex. The four
				' lists share 234 and 3275 and differ in caption and count (2, 4, 3, 2).
				designPanelName(342) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(630930), 2, 234, 3275)
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 3275)
				designPanelName(308) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3275)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				' Cases 400 to 403 use AddTextBox for slot 13; 404 to 407 use AddOption, with
				' lookup 564164 in front of the same caption 564175.
				designPanelName(13) = boxHead.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)
				' 2573 here and in 401 and 403; 406 passes 2584 and 407 passes 2591. 402 and 404
				' call AddRowWithOptions instead, and 405 calls neither.
				LabelLayout.AddStandardRow(2573, designPanelName, boxHead, 150)

				' This Add passes True, as in 400 to 403; 404, 406 and 407 open their last panel
				' without it.
				boxHead.Add(170, 150, True)
				designPanelName(290) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(85, 60)
				' These lists repeat captions from the output section but pass 3276 instead of
				' 3275 and go to slots 21, 310 and 311.
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
				designPanelName(310) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
				designPanelName(311) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3276)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				boxHead.PushState()
				' PushState has kept boxHead's state from before this SetBounds(60, 140), which
				' applies to the four options that follow.
				boxHead.SetBounds(60, 140)
				designPanelName(336) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(159) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				' Option 160 pairs 769824 with 769753, the caption of this case's slot 5 range.
				' 402 and 403 pair 770132 with 759531, the caption of their own slot 5 range.
				designPanelName(160) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(769824), StringTable.Lookup(769753))

			' Same as case 400 except for the last number of the slot 5 range, slot 325 and the
			' slot 32 label text.
			Case 401
				title = StringTable.Lookup(596287)
				lastIndex = 342
				ReDim designPanelName(lastIndex)

				boxHead.Add(150, 270, True)
				listItemA = StringTable.Lookup(769847)
				listItemD = StringTable.Lookup(769866)
				listItemE = StringTable.Lookup(769893)
				listItemF = StringTable.Lookup(769920)
				listText = listItemE & StringTable.Lookup(34324) & listItemF & StringTable.Lookup(34324) & listItemA & StringTable.Lookup(34324) & listItemD
				designPanelName(1) = boxHead.BuildRow(1, 2570, boxHead.NormalizeSelection(listText, ""), 120)
				designPanelName(302) = boxHead.BuildHeading(StringTable.Lookup(686635))
				designPanelName(7) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3670, "", 110)
				designPanelName(303) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(304) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				designPanelName(6) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(255454), StringTable.Lookup(2002), 1794, 3427)
				designPanelName(294) = boxHead.BuildHeading(StringTable.Lookup(559948))
				designPanelName(5) = boxHead.AddRange(_RangeType.CohenD, StringTable.Lookup(769753), StringTable.Lookup(323996), 1793, 3673)
				boxHead.Deactivate()
				' Slot 325 is a list here, with 1789 and 571, where 400 adds an option.
				designPanelName(325) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(769753), 1, 1789, 571, "", 110)
				boxHead.Activate()
				designPanelName(32) = boxHead.AddLabel(StringTable.Lookup(769779))

				' Report options
				boxHead.Add(185, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(768643))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
				boxHead.Deactivate()
				designPanelName(144) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, designPanelName, boxHead)
				designPanelName(90) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				boxHead.SetBounds(100, 60)
				designPanelName(342) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(630930), 2, 234, 3275)
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 3275)
				designPanelName(308) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3275)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(13) = boxHead.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)
				LabelLayout.AddStandardRow(2573, designPanelName, boxHead, 150)

				boxHead.Add(170, 150, True)
				designPanelName(290) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(85, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
				designPanelName(310) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
				designPanelName(311) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3276)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				boxHead.PushState()
				boxHead.SetBounds(60, 140)
				designPanelName(336) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(159) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				designPanelName(160) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(769824), StringTable.Lookup(769753))

			' Case 402 extends the 400 layout in several ways. It adds a list at slot 313 followed
			' by two sets of NGroup, Ratio_Alloc and Percent ranges. It uses the Highlight section
			' kind and two more output lists per section. Its eight final options come in two
			' groups split by PopState.
			Case 402
				title = StringTable.Lookup(596287)
				lastIndex = 342
				ReDim designPanelName(lastIndex)

				boxHead.Add(155, 270, True)
				' Four other item lookups, still joined in the E, F, A, D order, so slot 1 lists
				' different entries from 400.
				listItemA = StringTable.Lookup(769625)
				listItemD = StringTable.Lookup(769652)
				listItemE = StringTable.Lookup(769687)
				listItemF = StringTable.Lookup(769722)
				listText = listItemE & StringTable.Lookup(34324) & listItemF & StringTable.Lookup(34324) & listItemA & StringTable.Lookup(34324) & listItemD
				designPanelName(1) = boxHead.BuildRow(1, 2570, boxHead.NormalizeSelection(listText, ""), 120)
				designPanelName(302) = boxHead.BuildHeading(StringTable.Lookup(686635))
				designPanelName(7) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3675, "", 110)
				designPanelName(303) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(304) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				' listText is rebuilt here for the slot 313 list, so the slot 1 row must stay
				' above this point or it would receive the new text.
				listItemA = StringTable.Lookup(630386)
				listItemB = StringTable.Lookup(644130)
				listItemC = StringTable.Lookup(644165)
				listItemD = StringTable.Lookup(644202)
				listText = listItemA & StringTable.Lookup(34324) & listItemB & StringTable.Lookup(34324) & listItemC & StringTable.Lookup(34324) & listItemD
				' Unlike most AddList calls, this one passes 0 as its count, the joined text as
				' its items and 325 as its last value.
				designPanelName(313) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(652750), 0, 1781, 3261, listText, 325)
				' Slots 320, 321, 322 and 328 below repeat 317, 117, 118 and 330 with the same
				' captions. The last numbers match for 317/320 and 117/321 but differ for 118/322
				' (3283 vs 3285) and 330/328 (3289 vs 3287).
				designPanelName(6) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
				designPanelName(317) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
				designPanelName(117) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
				designPanelName(118) = boxHead.AddRange(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
				designPanelName(329) = boxHead.AddRange(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
				designPanelName(330) = boxHead.AddRange(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
				listItemA = StringTable.Lookup(630554)
				listItemB = StringTable.Lookup(630593)
				listItemC = StringTable.Lookup(630622)
				listItemD = StringTable.Lookup(630651)
				listItemE = StringTable.Lookup(630680)
				' Third use of listText: five items, A to E in order, joined the same way.
				listText = listItemA & StringTable.Lookup(34324) & listItemB & StringTable.Lookup(34324) & listItemC & StringTable.Lookup(34324) & listItemD & StringTable.Lookup(34324) & listItemE
				' The second text is lookup 559614 followed directly by the joined list, with no
				' joining text between them.
				designPanelName(323) = boxHead.AddOption(_ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & listText, 325)
				designPanelName(320) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
				designPanelName(321) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
				designPanelName(322) = boxHead.AddRange(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
				designPanelName(328) = boxHead.AddRange(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
				designPanelName(294) = boxHead.BuildHeading(StringTable.Lookup(559948))
				' 402 and 403 use a CohenH range captioned 759531 at slot 5 and a 759531 list at
				' slot 325, where 400 and 401 use CohenD.
				designPanelName(5) = boxHead.AddRange(_RangeType.CohenH, StringTable.Lookup(759531), StringTable.Lookup(323996), 1793, 3674)
				boxHead.Deactivate()
				designPanelName(325) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(759531), 1, 1789, 603, "", 110)
				boxHead.Activate()
				designPanelName(32) = boxHead.AddLabel(StringTable.Lookup(769998))

				' Report options
				boxHead.Add(185, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(768643))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
				boxHead.Deactivate()
				designPanelName(144) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				' Only this case passes Highlight; the others pass Standard, or Warning together
				' with a scope.
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, designPanelName, boxHead)
				designPanelName(90) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				boxHead.SetBounds(120, 60)
				designPanelName(342) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(630930), 2, 234, 3275)
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 3275)
				designPanelName(308) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3275)
				' Slots 145 and 331 are output lists added only in this case; 339 and 340 below
				' use the same captions in the last panel.
				designPanelName(145) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(564499), 2, 234, 3275)
				designPanelName(331) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(564555), 1, 234, 3275)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(13) = boxHead.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)
				' AddRowWithOptions with LabelStyle.Setup takes the place of AddStandardRow; 404
				' is the other caller, with LabelStyle.Finish.
				LabelLayout.AddRowWithOptions(2575, designPanelName, boxHead, 150, LabelLayout.ControlIds.LabelStyle.Setup)

				boxHead.Add(170, 150, True)
				designPanelName(290) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(120, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
				designPanelName(310) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
				designPanelName(311) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3276)
				designPanelName(339) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(564499), 1, 234, 3276)
				designPanelName(340) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(564555), 0, 234, 3276)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				' PushState records boxHead's state before SetBounds(70, 140) applies to the first
				' five options.
				boxHead.PushState()
				boxHead.SetBounds(70, 140)
				designPanelName(336) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
				designPanelName(157) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
				designPanelName(158) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
				designPanelName(337) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
				designPanelName(338) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
				' PopState returns to that saved state, so SetRange(300, 60, 140) sets up the last
				' three options from it rather than from what the first five left.
				boxHead.PopState()
				boxHead.SetRange(300, 60, 140)
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(159) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				' The same 770132 and 759531 pair that case 403 uses for option 160.
				designPanelName(160) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(770132), StringTable.Lookup(759531))

			' Repeats 400 slot for slot, but takes 402's CohenH range (last number 3676) and slot
			' 325 list, label text 770155, and 402's option 160.
			Case 403
				title = StringTable.Lookup(596287)
				lastIndex = 342
				ReDim designPanelName(lastIndex)

				boxHead.Add(150, 270, True)
				listItemA = StringTable.Lookup(769847)
				listItemD = StringTable.Lookup(769866)
				listItemE = StringTable.Lookup(769893)
				listItemF = StringTable.Lookup(769920)
				listText = listItemE & StringTable.Lookup(34324) & listItemF & StringTable.Lookup(34324) & listItemA & StringTable.Lookup(34324) & listItemD
				designPanelName(1) = boxHead.BuildRow(1, 2570, boxHead.NormalizeSelection(listText, ""), 120)
				designPanelName(302) = boxHead.BuildHeading(StringTable.Lookup(686635))
				designPanelName(7) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3670, "", 110)
				designPanelName(303) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(304) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				designPanelName(6) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(255454), StringTable.Lookup(2002), 1794, 3427)
				designPanelName(294) = boxHead.BuildHeading(StringTable.Lookup(559948))
				designPanelName(5) = boxHead.AddRange(_RangeType.CohenH, StringTable.Lookup(759531), StringTable.Lookup(323996), 1793, 3676)
				boxHead.Deactivate()
				designPanelName(325) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(759531), 1, 1789, 603, "", 110)
				boxHead.Activate()
				designPanelName(32) = boxHead.AddLabel(StringTable.Lookup(770155))

				' Report options
				boxHead.Add(185, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(768643))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
				boxHead.Deactivate()
				designPanelName(144) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, designPanelName, boxHead)
				designPanelName(90) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				boxHead.SetBounds(100, 60)
				designPanelName(342) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(630930), 2, 234, 3275)
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 3275)
				designPanelName(308) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3275)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3275)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(13) = boxHead.AddTextBox(_ButtonType.TextBox2, StringTable.Lookup(564175), "", 1034, 510, 0, 80)
				LabelLayout.AddStandardRow(2573, designPanelName, boxHead, 150)

				boxHead.Add(170, 150, True)
				designPanelName(290) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(85, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 3276)
				designPanelName(310) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 3276)
				designPanelName(311) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 2, 234, 3276)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				boxHead.PushState()
				boxHead.SetBounds(60, 140)
				designPanelName(336) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(159) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				designPanelName(160) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(770132), StringTable.Lookup(759531))

			' Case 404 uses its own slot map. lastIndex is 310 while the highest slot written
			' below is 301. Its report checkboxes reuse 11, 161, 47 and 28 and add 112.
			Case 404
				title = StringTable.Lookup(596287)
				lastIndex = 310
				ReDim designPanelName(lastIndex)

				boxHead.Add(160, 270, True)
				' The row text is a single lookup rather than a joined list, still passed through
				' NormalizeSelection, and 160 replaces the 120 of cases 400 to 403.
				designPanelName(1) = boxHead.BuildRow(1, 2577, boxHead.NormalizeSelection(StringTable.Lookup(770289), ""), 160)
				designPanelName(38) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(39) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(8) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(7) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(614404))
				' Slots 2 and 6 are AddEntry combos, not ranges; slot 5 is the NGroup range in
				' this case.
				designPanelName(2) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(651056), StringTable.Lookup(9035), 350, 3678, 100)
				designPanelName(6) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(694763), StringTable.Lookup(697133), 600, 3607)
				designPanelName(5) = boxHead.AddRange(_RangeType.NGroup, StringTable.Lookup(697144), StringTable.Lookup(323363), 351, 3605)
				designPanelName(294) = boxHead.BuildHeading(StringTable.Lookup(559948))
				' This AddList passes a lookup as its items and ends with three zeros.
				designPanelName(30) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770362), 0, 2576, 3677, StringTable.Lookup(770397), 0, 0, 0)
				designPanelName(31) = boxHead.AddRange(_RangeType.CohenF, StringTable.Lookup(770410), StringTable.Lookup(324162), 735, 3679)
				designPanelName(3) = boxHead.AddRange(_RangeType.CohenE, StringTable.Lookup(770433), StringTable.Lookup(324319), 735, 3680)

				' Report options
				boxHead.Add(170, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				' The fourth text is 611309 here and in 406 and 407, against 768643 in 400 to 403.
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				' Slot 112 is a checkbox only in this case; it passes 0 where the other checkboxes
				' pass 1, and it has no fourth argument.
				designPanelName(112) = boxHead.AddCheckBox(StringTable.Lookup(602234), 0, 1449)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))
				boxHead.Deactivate()
				designPanelName(46) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				' The three scope slots must be set before LoadEntryValues receives slotScope.
				slotScope.Slot102 = 105
				slotScope.Slot104 = 106
				slotScope.Slot107 = 107
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, slotScope, designPanelName, boxHead)
				designPanelName(94) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				' These output lists use 1040, and the last panel's lists use 1041, instead of
				' 3275 and 3276.
				boxHead.SetBounds(60, 60)
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, 234, 1040)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 4, 234, 1040)
				designPanelName(90) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770478), 4, 234, 1040)
				designPanelName(91) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770483), 4, 234, 1040)
				designPanelName(103) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(601611), 2, 234, 1041)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				' AddOption with a TextBox2 type stands in for the AddTextBox of cases 400 to 403.
				designPanelName(13) = boxHead.AddOption(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
				LabelLayout.AddRowWithOptions(2578, designPanelName, boxHead, 170, LabelLayout.ControlIds.LabelStyle.Finish)

				' Both numbers are 170 and no True is passed.
				boxHead.Add(170, 170)
				designPanelName(18) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(60, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
				designPanelName(95) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
				designPanelName(97) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770478), 2, 234, 1041)
				designPanelName(98) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770483), 2, 234, 1041)
				designPanelName(99) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(601611), 2, 234, 1041)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				' SetBounds(60, 140) applies to all eight entries below with no PushState first;
				' each entry ends with 1132.
				boxHead.SetBounds(60, 140)
				designPanelName(150) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(697567), StringTable.Lookup(697572), 427, 1132)
				designPanelName(102) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(13452), StringTable.Lookup(319997), 1370, 1132)
				designPanelName(154) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(601611), StringTable.Lookup(315302), 429, 1132)
				designPanelName(153) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(697585), StringTable.Lookup(296433), 2294, 1132)
				designPanelName(155) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(559413), StringTable.Lookup(559349), 395, 1132)
				designPanelName(157) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(559391), StringTable.Lookup(301646), 397, 1132)
				designPanelName(151) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770478), StringTable.Lookup(770490), 2579, 1132)
				designPanelName(152) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770483), StringTable.Lookup(770493), 2580, 1132)

			' Case 405 has its own title lookup, an 80-element array (0 to 79) and no last panel.
			' It passes explicit column values, set just below, to its row calls.
			Case 405
				title = StringTable.Lookup(666535)
				' Slot 79, written by the last paired output list, is the highest slot used, so
				' lastIndex leaves no spare room.
				lastIndex = 79
				ReDim designPanelName(lastIndex)

				' This Add call takes four arguments, with 0 before True, where other cases pass
				' two or three.
				boxHead.Add(75, 270, 0, True)

				'-------------------------------------------------------------------- Set Constants -------------------------------------------------------------------
				m_leftCol1 = 110
				m_leftCol2 = 45
				pnlWidth = 270
				m_lblWidth1 = 70
				' Derived: 70 + 45 + 5 = 120, and m_left_2 and m_left_3 copy it, so every label
				' title and entry using them moves if m_lblWidth1 or m_leftCol2 changes.
				m_left_1 = m_lblWidth1 + m_leftCol2 + 5
				m_left_2 = m_left_1
				m_left_3 = m_left_1
				m_descWidth = 135

				task1 = StringTable.Lookup(705366)
				' The trailing values go in as strings through CStr, so BuildRow receives "120",
				' "0" and "0", along with 1819 and 3371 instead of a NormalizeSelection result.
				designPanelName(19) = boxHead.BuildRow(1, 1819, 3371, task1, CStr(120), CStr(0), CStr(0))

				' Solve For
				boxHead.PushState()
				designPanelName(27) = boxHead.AddLabel(StringTable.Lookup(770498), 257, 7, 0, 230)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(770527), 0, 1902, 3359, "", 70, 365, 1, 0, 6, 0)
				boxHead.PopState()

				designPanelName(50) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(56) = boxHead.BuildHeading(StringTable.Lookup(559349))
				' m_descWidth (135) is the last value for slots 48, 18, 55 and 25, so changing it
				' moves all four together.
				designPanelName(48) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(671074), StringTable.Lookup(559404), 1286, 3318, "", 100, 0, m_descWidth)
				' AddLinkedEntry is called only here, right after the slot 48 entry.
				designPanelName(18) = boxHead.AddLinkedEntry(_ButtonType.ComboBox2, StringTable.Lookup(671103), StringTable.Lookup(559426), 908, 3319, "", 100, 0, m_descWidth)
				designPanelName(41) = boxHead.BuildHeading(StringTable.Lookup(671144))
				optionBase = StringTable.Lookup(770568)
				optionFull = optionBase & StringTable.Lookup(770665)
				optionExtra = StringTable.Lookup(1976)
				optionList = optionFull & StringTable.Lookup(34324) & optionBase & StringTable.Lookup(34324) & optionExtra
				' optionList holds the full text, the base text and lookup 1976, in that order.
				designPanelName(55) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(671271), 1, 1901, 3365, optionList, 60, 0, m_descWidth)
				designPanelName(42) = boxHead.BuildSubHeading(StringTable.Lookup(705679))
				' Label titles use m_lblWidth1 (70) and m_left_1 (120); the second title is added
				' while deactivated.
				designPanelName(46) = boxHead.AddLabelTitle(StringTable.Lookup(634667), m_lblWidth1)
				boxHead.Deactivate()
				designPanelName(47) = boxHead.AddLabelTitle(StringTable.Lookup(770478), m_left_1)
				boxHead.Activate()

				' Each of the three rows is a label followed by two entries inside one
				' Deactivate/Activate pair. The first entry gets m_leftCol2 and m_lblWidth1 (45,
				' 70), the second m_leftCol1 and m_left_2 (110, 120). Labels take slots 1 to 3 and
				' entries 8 to 10 and 61 to 63.
				designPanelName(1) = boxHead.AddLabel(StringTable.Lookup(2806), 0)
				boxHead.Deactivate()
				designPanelName(8) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(705704), StringTable.Lookup(9032), 366, 1110, "", m_leftCol2, m_lblWidth1, 3)
				' Slot 61's caption is 770748, while slots 62 and 63 both use 770807.
				designPanelName(61) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770748), StringTable.Lookup(666976), 2581, 3681, "", m_leftCol1, m_left_2, 3)
				boxHead.Activate()

				designPanelName(2) = boxHead.AddLabel(StringTable.Lookup(2786), 0)
				boxHead.Deactivate()
				designPanelName(9) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(705931), StringTable.Lookup(9032), 366, 1110, "", m_leftCol2, m_lblWidth1, 3)
				designPanelName(62) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770807), StringTable.Lookup(666976), 2581, 3681, "", m_leftCol1, m_left_2, 3)
				boxHead.Activate()

				designPanelName(3) = boxHead.AddLabel(StringTable.Lookup(2766), 0)
				boxHead.Deactivate()
				designPanelName(10) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(706158), StringTable.Lookup(9032), 366, 1110, "", m_leftCol2, m_lblWidth1, 3)
				designPanelName(63) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770807), StringTable.Lookup(666976), 2581, 3681, "", m_leftCol1, m_left_2, 3)
				boxHead.Activate()

				designPanelName(43) = boxHead.BuildSubHeading(StringTable.Lookup(637410))
				designPanelName(49) = boxHead.AddLabelTitle(StringTable.Lookup(770478), m_left_1)

				' Four checkbox rows follow, at slots 4 to 7. Each has one entry (14 to 17)
				' between Deactivate and Activate. Every checkbox passes 3367, and every entry
				' passes 3682, m_leftCol1 and m_left_3.
				designPanelName(4) = boxHead.AddCheckBox(StringTable.Lookup(706402), 1, 3367, StringTable.Lookup(770866))
				boxHead.Deactivate()
				designPanelName(14) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770883), StringTable.Lookup(666976), 2581, 3682, "", m_leftCol1, m_left_3, 3)
				boxHead.Activate()

				designPanelName(5) = boxHead.AddCheckBox(StringTable.Lookup(706797), 1, 3367, StringTable.Lookup(770956))
				boxHead.Deactivate()
				designPanelName(15) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(770973), StringTable.Lookup(666976), 2581, 3682, "", m_leftCol1, m_left_3, 3)
				boxHead.Activate()

				designPanelName(6) = boxHead.AddCheckBox(StringTable.Lookup(707192), 1, 3367, StringTable.Lookup(771046))
				boxHead.Deactivate()
				designPanelName(16) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(771063), StringTable.Lookup(666976), 2581, 3682, "", m_leftCol1, m_left_3, 3)
				boxHead.Activate()

				designPanelName(7) = boxHead.AddCheckBox(StringTable.Lookup(707587), 1, 3367, StringTable.Lookup(771136))
				boxHead.Deactivate()
				designPanelName(17) = boxHead.AddEntry(_ButtonType.ComboBox2, StringTable.Lookup(771147), StringTable.Lookup(666976), 2581, 3682, "", m_leftCol1, m_left_3, 3)
				boxHead.Activate()

				designPanelName(40) = boxHead.BuildHeading(StringTable.Lookup(315051))
				' NGroup_GT0 is used only here, and pnlWidth (270) is passed where the entries
				' above pass 100 or 60.
				designPanelName(25) = boxHead.AddRange(_RangeType.NGroup_GT0, StringTable.Lookup(671754), StringTable.Lookup(708049), 368, 3364, "", pnlWidth, 0, m_descWidth)

				' Report options
				boxHead.Add(185, 60)
				designPanelName(37) = boxHead.BuildHeading(StringTable.Lookup(563484))
				' These checkboxes pass no fourth argument, and this case has no 565304 checkbox.
				designPanelName(36) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104)
				designPanelName(35) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450)
				designPanelName(52) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(708066))
				boxHead.Deactivate()
				' The slot 31 entry has an empty caption and is added while deactivated, where
				' other cases add the slot 144, 46 or 112 combo.
				designPanelName(31) = boxHead.AddEntry(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 0, 205)
				boxHead.Activate()
				slotScope2.Slot102 = 34
				slotScope2.Slot104 = 45
				slotScope2.Slot107 = 51
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, slotScope2, designPanelName, boxHead)
				' Default checkbox at slot 70 in this case.
				designPanelName(70) = boxHead.AddDefaultCheckBox()

				listCode = 234
				listBoxWidth = 60
				leftCol1 = 35
				' 35 + 160 = 195, so second-column lists get 195 where first-column ones get 35.
				leftCol2 = leftCol1 + 160
				labelWidth1 = 60
				labelWidth2 = 85
				designPanelName(38) = boxHead.BuildHeading(StringTable.Lookup(563854))
				' First-column lists (35, 60) are added normally and each second-column list (195,
				' 85) while deactivated, giving pairs 28/32, 22/79 and 23/29; slot 24 stands
				' alone.
				designPanelName(28) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 4, listCode, 364, "", listBoxWidth, leftCol1, labelWidth1)
				boxHead.Deactivate()
				designPanelName(32) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(646604), 3, listCode, 364, "", listBoxWidth, leftCol2, labelWidth2)
				boxHead.Activate()
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 2, listCode, 364, "", listBoxWidth, leftCol1, labelWidth1)
				boxHead.Deactivate()
				designPanelName(79) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(697560), 3, listCode, 364, "", listBoxWidth, leftCol2, labelWidth2)
				boxHead.Activate()
				designPanelName(23) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(600531), 2, listCode, 364, "", listBoxWidth, leftCol1, labelWidth1)
				boxHead.Deactivate()
				designPanelName(29) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(631309), 3, listCode, 364, "", listBoxWidth, leftCol2, labelWidth2)
				boxHead.Activate()
				designPanelName(24) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(601611), 0, listCode, 364, "", listBoxWidth, leftCol1, labelWidth1)
				designPanelName(39) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(30) = boxHead.AddOption(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

			' Cases 406 and 407 share a frame. The top row is at slot 10, slot 7 is an N_GE3 range
			' and the sub-headings are at 294 and 6. The report panel opens with 95 here and 100
			' in 407.
			Case 406
				title = StringTable.Lookup(596287)
				lastIndex = 303
				ReDim designPanelName(lastIndex)

				boxHead.Add(205, 270, True)
				designPanelName(10) = boxHead.BuildRow(1, 2582, boxHead.NormalizeSelection(StringTable.Lookup(771224), ""), 150)
				designPanelName(38) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(39) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				designPanelName(7) = boxHead.AddRange(_RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(327082), 309, 1705)
				designPanelName(5) = boxHead.BuildHeading(StringTable.Lookup(559948))
				' 406 passes an empty string as this list's items; 407 passes lookup 771956.
				designPanelName(166) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771299), 0, 2590, 3688, "", 220, 0, 0)
				designPanelName(294) = boxHead.BuildSubHeading(StringTable.Lookup(771344))
				designPanelName(3) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771427), StringTable.Lookup(771448), 120)
				designPanelName(6) = boxHead.BuildSubHeading(StringTable.Lookup(771511))
				designPanelName(1) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771586), StringTable.Lookup(771607), 120)
				' A CohenF2 range at slot 2 closes the first panel in this case.
				designPanelName(2) = boxHead.AddRange(_RangeType.CohenF2, StringTable.Lookup(771660), StringTable.Lookup(324521), 2582, 3683)

				' Report options
				boxHead.Add(95, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
				boxHead.Deactivate()
				designPanelName(112) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, designPanelName, boxHead)
				designPanelName(94) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				' No SetBounds precedes these output lists in 406 or 407, so they are added in
				' whatever state the report panel left.
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771667), 4, 234, 1040)
				designPanelName(90) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771660), 3, 234, 1040)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(13) = boxHead.AddOption(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
				LabelLayout.AddStandardRow(2584, designPanelName, boxHead, 150)

				boxHead.Add(170, 150)
				designPanelName(18) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(60, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
				designPanelName(95) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
				designPanelName(97) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771660), 2, 234, 1041)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				' PushState saves the state before SetBounds(130, 140) applies to the six options;
				' 407 sets (125, 140) without saving.
				boxHead.PushState()
				boxHead.SetBounds(130, 140)
				designPanelName(158) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771692), StringTable.Lookup(771727))
				designPanelName(150) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771764), StringTable.Lookup(771795))
				designPanelName(152) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
				designPanelName(153) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				designPanelName(154) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771830), StringTable.Lookup(771660))

			' Repeats 406 with several additions. It adds R2 and Rho2 ranges at 200, 201, 2 and 4
			' and a list at slot 30. It has a fourth output list per section (32 and 98) and ten
			' final options.
			Case 407
				title = StringTable.Lookup(596287)
				lastIndex = 303
				ReDim designPanelName(lastIndex)

				boxHead.Add(205, 270, True)
				' This BuildRow call has no fourth value, unlike the 150 passed in 406.
				designPanelName(10) = boxHead.BuildRow(1, 2585, boxHead.NormalizeSelection(StringTable.Lookup(771855), ""))
				designPanelName(38) = boxHead.BuildHeading(StringTable.Lookup(559349))
				designPanelName(39) = boxHead.BuildHeading(StringTable.Lookup(301646))
				designPanelName(292) = boxHead.BuildHeading(StringTable.Lookup(559360))
				designPanelName(9) = boxHead.AddRange(_RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
				designPanelName(8) = boxHead.AddRange(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
				designPanelName(293) = boxHead.BuildHeading(StringTable.Lookup(315051))
				designPanelName(7) = boxHead.AddRange(_RangeType.N_GE3, StringTable.Lookup(255454), StringTable.Lookup(327082), 309, 1705)
				designPanelName(5) = boxHead.BuildHeading(StringTable.Lookup(559948))
				designPanelName(166) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771299), 0, 2590, 3688, StringTable.Lookup(771956), 220, 0, 0)
				designPanelName(294) = boxHead.BuildSubHeading(StringTable.Lookup(771344))
				designPanelName(3) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771427), StringTable.Lookup(771995), 120)
				' Slot 200 comes under the first sub-heading; slots 201, 2 and 4 come under the
				' second.
				designPanelName(200) = boxHead.AddRange(_RangeType.R2_GE0, StringTable.Lookup(772076), StringTable.Lookup(647975), 370, 1120)
				designPanelName(6) = boxHead.BuildSubHeading(StringTable.Lookup(771511))
				designPanelName(1) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771586), StringTable.Lookup(771607), 120)
				designPanelName(201) = boxHead.AddRange(_RangeType.R2_GT0, StringTable.Lookup(772089), StringTable.Lookup(37068), 385, 1126)
				designPanelName(2) = boxHead.AddRange(_RangeType.Rho2_GE0, StringTable.Lookup(772106), StringTable.Lookup(37075), 385, 3686)
				designPanelName(4) = boxHead.AddRange(_RangeType.Rho2_GT0, StringTable.Lookup(772129), StringTable.Lookup(326476), 370, 3687)
				designPanelName(30) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(772166), 0, 2586, 3256, "", 120)

				' Report options
				boxHead.Add(100, 60)
				designPanelName(296) = boxHead.BuildHeading(StringTable.Lookup(563484))
				designPanelName(11) = boxHead.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(611309))
				designPanelName(161) = boxHead.AddCheckBox(StringTable.Lookup(563607), 1, 2104, boxHead.Indent + 20)
				designPanelName(47) = boxHead.AddCheckBox(StringTable.Lookup(563638), 1, 1450, boxHead.Indent + 20)
				designPanelName(28) = boxHead.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
				boxHead.Deactivate()
				designPanelName(112) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
				boxHead.Activate()
				LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, designPanelName, boxHead)
				designPanelName(94) = boxHead.AddDefaultCheckBox()

				designPanelName(300) = boxHead.BuildHeading(StringTable.Lookup(563854))
				designPanelName(20) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(771667), 4, 234, 1040)
				designPanelName(90) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1040)
				designPanelName(22) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(772225), 3, 234, 1040)
				designPanelName(32) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(772232), 3, 234, 1040)
				designPanelName(301) = boxHead.BuildHeading(StringTable.Lookup(564143))
				designPanelName(13) = boxHead.AddOption(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
				LabelLayout.AddStandardRow(2591, designPanelName, boxHead, 150)

				boxHead.Add(170, 150)
				designPanelName(18) = boxHead.BuildHeading(StringTable.Lookup(564322))
				boxHead.SetBounds(60, 60)
				designPanelName(21) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559391), 2, 234, 1041)
				designPanelName(95) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(559413), 3, 234, 1041)
				designPanelName(97) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(772225), 2, 234, 1041)
				designPanelName(98) = boxHead.AddList(_ButtonType.ListBox, StringTable.Lookup(772232), 2, 234, 1041)
				designPanelName(19) = boxHead.BuildHeading(StringTable.Lookup(564588))
				boxHead.SetBounds(125, 140)
				designPanelName(150) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771692), StringTable.Lookup(771727))
				designPanelName(158) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(771764), StringTable.Lookup(771795))
				designPanelName(152) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
				designPanelName(153) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
				designPanelName(155) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
				designPanelName(154) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(772239), StringTable.Lookup(772266))
				designPanelName(151) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(772275), StringTable.Lookup(772302))
				designPanelName(156) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(772311), StringTable.Lookup(772089))
				designPanelName(159) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(772344), StringTable.Lookup(772369))
				' Option 157's second text 772076 is the caption of the slot 200 range, as option
				' 156 reuses 772089 from slot 201.
				designPanelName(157) = boxHead.AddOption(_ButtonType.ComboBox2, StringTable.Lookup(772390), StringTable.Lookup(772076))
		End Select
	End Sub

End Module
