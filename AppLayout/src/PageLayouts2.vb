' Fills a caller-supplied row array with the labels and controls for one of five screens, chosen
' by an integer screen id. Every case follows one sequence: set the title, size the array, then
' make an ordered run of builder calls on the shared panel object and store each result in a fixed
' slot of rows. The panel is passed by reference and its Add, SetBounds, SetStart, SetRange,
' PushState, PopState, StoreState, RestoreStored, Deactivate and Activate calls come between the
' row calls, so the written call order matters for the rows that follow. The array index of each
' result is a slot number the caller reads, not a display order.
Imports PASS_15.Enums

Module PageLayouts2

    ''' <summary>
    ''' All four parameters are ByRef, so title, lastIndex and rows are outputs, and the changes
    ''' made to panel stay with the caller. A screenId that matches no Case falls through the Select
    ''' without a Case Else: title, lastIndex and rows keep whatever the caller passed in, and panel
    ''' is not touched.
    ''' </summary>
    Public Sub PopulateRowLabels(ByRef screenId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef rows() As String, ByRef panel As LabelLayout.PanelState)
        ' Only Case 245 uses this. It is declared at method scope so each of the three note
        ' strings built there can reuse the same variable.
        Dim noteText As String

        ' Five screen ids are handled. Cases 364 and 369 are nearly identical, and 247 and 246
        ' share most of their rows. Case 245 is the largest and uses a wider array.
        Select Case screenId

            ' Compared with Case 246, this case uses the Ratio and COV range types for rows 6, 8,
            ' 4 and 112 and has no StdDev tool button or rows(5). It also adds a fifth left-column
            ' combo in rows(159) and passes 110 rather than 105 to the second SetRange.
            Case 247
                ' All five cases look up the title with the same key. Only the rows that follow
                ' differ.
                title = ResourceStrings.Lookup(596287)
                ' 308 is the highest slot this case writes (rows(308)). The array must reach at
                ' least that far, or the assignment to rows(308) would throw
                ' IndexOutOfRangeException.
                lastIndex = 308
                ' ReDim without Preserve throws away the caller's previous contents and creates
                ' 309 elements, indices 0 through 308, all Nothing. Slots this case never assigns,
                ' such as rows(0), rows(2) and rows(3), stay Nothing for the caller.
                ReDim rows(lastIndex)

                ' This first Add opens the page section with True as its third argument. Its first
                ' argument differs per case: 203 here, 255 in 246, 220 in 245 and 225 in 364 and
                ' 369.
                panel.Add(203, 270, True)

                ' rows(1) is the one BuildRow call in each case. The first argument is 5 here and
                ' in 246, 4 in 245 and 2 in 364 and 369. The second argument is different in every
                ' case, and NormalizeSelection always gets "" as its second argument.
                rows(1) = panel.BuildRow(5, 963, panel.NormalizeSelection(ResourceStrings.Lookup(628729), ""), 150)
                ' Headings 38, 39 and 292 and the Power and Alpha ranges in rows(10) and rows(9)
                ' have the same arguments in all five cases. A change meant for every screen must
                ' be repeated in each case.
                rows(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                rows(39) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                rows(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' Slots are filled out of numeric order (10 before 9, 118, 6, 8, 4). The index
                ' fixes where the caller finds the row, while the call order decides the sequence
                ' in which panel receives them.
                rows(10) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                rows(9) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                rows(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' The second label key here (628903) differs from the 327082 used for rows(118) in
                ' 246, 364 and 369. The last argument 2071 matches 246, while 364 and 369 use
                ' 3635.
                rows(118) = panel.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(628903), 309, 2071)
                rows(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                rows(306) = panel.BuildSubHeading(ResourceStrings.Lookup(628934))
                ' Only this case uses Ratio_GT1_RU, Ratio_LT1_RL and Ratio_GT0 for slots 6, 8 and
                ' 4. The other cases fill the same slots with Unbounded and Unbounded_LL ranges.
                rows(6) = panel.AddRange(_RangeType.Ratio_GT1_RU, ResourceStrings.Lookup(628971), ResourceStrings.Lookup(325957), 960, 2074)
                rows(8) = panel.AddRange(_RangeType.Ratio_LT1_RL, ResourceStrings.Lookup(629030), ResourceStrings.Lookup(629089), 961, 2075)
                rows(307) = panel.BuildSubHeading(ResourceStrings.Lookup(629098))
                rows(4) = panel.AddRange(_RangeType.Ratio_GT0, ResourceStrings.Lookup(615810), ResourceStrings.Lookup(37089), 959, 2077)
                rows(308) = panel.BuildSubHeading(ResourceStrings.Lookup(615977))
                ' The COV range takes slot 112, which the other cases fill with an SD range after
                ' a StdDev tool button.
                rows(112) = panel.AddRange(_RangeType.COV, ResourceStrings.Lookup(616026), ResourceStrings.Lookup(598268), 962, 2076)
                ' Every case makes this same Add(185, 60) call just before the checkbox heading in
                ' rows(296).
                panel.Add(185, 60)
                rows(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' The four-checkbox block in slots 11, 161, 47 and 28 is identical in every case.
                ' The first and last pass a second looked-up string as the fourth argument. The
                ' middle two pass an integer offset instead.
                rows(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                ' panel.Indent is read at the moment of each call, so both nested checkboxes get
                ' the indent value current after the previous row plus 20. For example, an Indent
                ' of 40 gives 60.
                rows(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                rows(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                rows(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                ' Deactivate and the Activate after rows(46) always come as a pair around a single
                ' AddButton2 call. Any row added before Activate is built while panel is in the
                ' deactivated condition, so new rows belong after Activate.
                panel.Deactivate()

                ' AddButton2 receives an empty second label and 0 and 205 as its numeric
                ' arguments. This call is the same in every case.
                rows(46) = panel.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' The rows array and panel are handed to LoadEntryValues, so it can write slots
                ' and move panel between this call and the next row. Here it gets Footer and no
                ' scope, whereas Case 245 uses the overload that takes Header and an EntryScope.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, rows, panel)
                ' This assignment runs after LoadEntryValues, so if that call wrote slot 90 the
                ' default checkbox replaces it. Cases 364 and 369 store the default checkbox in
                ' rows(98) instead, because their slot 90 holds a list item.
                rows(90) = panel.AddDefaultCheckBox()
                rows(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' Slots 20 and 22 are ListBox buttons with a label and a second looked-up string.
                ' Slot 22's strings differ between 247 and 246.
                rows(20) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(595603))
                rows(22) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(629119))

                rows(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' The TextBox2 row in slot 13 passes 510, 0 and 80 in every case.
                rows(13) = panel.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' The id passed to the shared row helper differs per case: 1011 here, 1012 in 246,
                ' and 2525 in both 364 and 369. Case 245 calls AddRowWithOptions with 1974 and a
                ' Compact style instead.
                LabelLayout.AddStandardRow(1011, rows, panel, 150)

                panel.Add(170, 150)
                rows(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' The ListBox in slot 21 is built after this SetBounds. The same values are used
                ' in 246, 364 and 369, while 245 uses SetBounds(60, 60) inside a
                ' PushState/PopState block.
                panel.SetBounds(90, 60)
                rows(21) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                rows(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' PushState here and PopState after the left-column combos enclose SetBounds(115,
                ' 140) and the combos built under it. The following SetRange acts on whatever
                ' panel holds after PopState, so it must stay below PopState.
                panel.PushState()

                panel.SetBounds(115, 140)
                ' The left column fills slots 150, 156, 158, 159 and 160. Case 246 uses the same
                ' sequence without slot 159.
                rows(150) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629178), ResourceStrings.Lookup(564702))
                rows(156) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629217), ResourceStrings.Lookup(255454))
                rows(158) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(619228), ResourceStrings.Lookup(559413))
                rows(159) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629238), ResourceStrings.Lookup(600531))
                rows(160) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                panel.PopState()
                ' The third argument, 140, repeats the second value given to SetBounds for the
                ' left column. Only the middle value differs between 247 (110) and 246 (105).
                panel.SetRange(325, 110, 140)

                ' The right column fills slots 154, 155, 152 and 153 in that order. They keep the
                ' same slot numbers in 246, 364 and 369.
                rows(154) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629259), ResourceStrings.Lookup(629282))
                rows(155) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629313), ResourceStrings.Lookup(629336))
                rows(152) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(616303), ResourceStrings.Lookup(615810))
                rows(153) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(616326), ResourceStrings.Lookup(616351))

            ' Shares the section order of Case 247 but opens with Add(255, ...), and uses
            ' Unbounded ranges in slots 6, 8 and 4. It adds the StdDev tool button with a ListBox
            ' in slot 5, and calls SetStart(240) before the ListBox pair.
            Case 246
                title = ResourceStrings.Lookup(596287)
                lastIndex = 308
                ReDim rows(lastIndex)

                panel.Add(255, 270, True)

                rows(1) = panel.BuildRow(5, 956, panel.NormalizeSelection(ResourceStrings.Lookup(629367), ""), 150)
                rows(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                rows(39) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                rows(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                rows(10) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                rows(9) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                rows(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                rows(118) = panel.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(327082), 309, 2071)
                rows(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                rows(306) = panel.BuildSubHeading(ResourceStrings.Lookup(628934))
                ' The Unbounded and Unbounded_LL ranges replace the Ratio ranges of Case 247.
                ' Slots 6 and 8 both pass 2070 as the last argument here.
                rows(6) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(629541), ResourceStrings.Lookup(20279), 361, 2070)
                rows(8) = panel.AddRange(_RangeType.Unbounded_LL, ResourceStrings.Lookup(629604), ResourceStrings.Lookup(323048), 611, 2070)
                rows(307) = panel.BuildSubHeading(ResourceStrings.Lookup(629669))
                rows(4) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(629710), ResourceStrings.Lookup(1976), 360, 2069)
                rows(308) = panel.BuildSubHeading(ResourceStrings.Lookup(549505))
                ' The tool button goes into slot 115 before the SD range in slot 112, the same
                ' order used in 245, 364 and 369.
                rows(115) = panel.AddToolButton(_ToolButton.StdDev)
                ' rows(5) is written only in this case, so in the other screens slot 5 stays
                ' Nothing.
                rows(5) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(629751), ResourceStrings.Lookup(629772))

                ' The last argument 2843 is specific to this case. Case 364 uses 3634 and Case 369
                ' uses 3639 in the same call.
                rows(112) = panel.AddRange(_RangeType.SD, ResourceStrings.Lookup(629849), ResourceStrings.Lookup(20279), 958, 2843)
                panel.Add(185, 60)
                rows(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                rows(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                rows(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                rows(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                rows(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()

                rows(46) = panel.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, rows, panel)
                rows(90) = panel.AddDefaultCheckBox()
                rows(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' SetStart is called before the ListBox pair only here (240) and in 364 and 369
                ' (80). Case 247 goes straight from the heading to slot 20.
                panel.SetStart(240)

                rows(20) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(595603))
                rows(22) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(629926))

                rows(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                rows(13) = panel.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Same helper as Case 247 but with id 1012.
                LabelLayout.AddStandardRow(1012, rows, panel, 150)

                panel.Add(170, 150)
                rows(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                panel.SetBounds(90, 60)
                rows(21) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))
                rows(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()

                panel.SetBounds(115, 140)
                rows(150) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629178), ResourceStrings.Lookup(564702))
                rows(156) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629217), ResourceStrings.Lookup(255454))
                rows(158) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                rows(160) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                panel.PopState()
                ' Same as Case 247's SetRange except the middle value is 105.
                panel.SetRange(325, 105, 140)

                ' The right-column labels here use their own lookup keys, while the second strings
                ' for slots 154 and 155 match Case 247.
                rows(154) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630005), ResourceStrings.Lookup(629282))
                rows(155) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630028), ResourceStrings.Lookup(629336))
                rows(152) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630051), ResourceStrings.Lookup(630072))
                rows(153) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630103), ResourceStrings.Lookup(630128))

            ' This case uses the most slots and builds three notes from joined string parts. It
            ' fills two parallel groups of range rows and lays the control-limit and chart
            ' sections out in three columns using saved panel state.
            Case 245
                title = ResourceStrings.Lookup(596287)
                ' The highest slot written here is rows(345), in the second three-column block.
                ' That is why lastIndex is 345 instead of 308, which gives 346 elements.
                lastIndex = 345
                ReDim rows(lastIndex)

                panel.Add(220, 270, True)

                ' The seven parts are looked up in a fixed order and joined below. Parts 1 to 5
                ' are reused for the later notes.
                Dim part1 As String = ResourceStrings.Lookup(630155)
                Dim part2 As String = ResourceStrings.Lookup(630178)
                Dim part3 As String = ResourceStrings.Lookup(630229)
                Dim part4 As String = ResourceStrings.Lookup(630260)
                Dim part5 As String = ResourceStrings.Lookup(630291)
                Dim part6 As String = ResourceStrings.Lookup(630318)
                Dim part7 As String = ResourceStrings.Lookup(630351)
                ' Each part is joined to the next with the string under key 34324, so seven parts
                ' give six separators: part1, sep, part2, sep and so on to part7. Changing the
                ' number of parts changes the number of separators by the same amount.
                noteText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5 & ResourceStrings.Lookup(34324) & part6 & ResourceStrings.Lookup(34324) & part7

                ' The joined note goes through NormalizeSelection before BuildRow, just as the
                ' single looked-up string does in the other cases. The first argument, 4, is
                ' unique to this case.
                rows(1) = panel.BuildRow(4, 1972, panel.NormalizeSelection(noteText, ""), 150)

                rows(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                rows(39) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                rows(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                rows(10) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                rows(9) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                rows(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' Only part1 to part4 are reassigned, and only those four are joined here. part5
                ' to part7 still hold the earlier values but do not appear in this note.
                part1 = ResourceStrings.Lookup(630386)
                part2 = ResourceStrings.Lookup(630435)
                part3 = ResourceStrings.Lookup(630474)
                part4 = ResourceStrings.Lookup(630515)
                noteText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4
                ' The ListBox label is the string under 559614 with the four-part note appended,
                ' so the note follows that prefix directly. The trailing 325 is passed only to
                ' this button and to slot 323.
                rows(313) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & noteText, 325)
                ' Slots 106, 317 and 117 are NGroup ranges that all pass 1794. They differ in
                ' label and in the last argument (3282, 1064, 3284).
                rows(106) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                rows(317) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                rows(117) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                ' The allocation ratio in slot 118 takes the slot that the other cases use for
                ' their N_GE2 range.
                rows(118) = panel.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                rows(329) = panel.AddRange(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                rows(330) = panel.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                ' The second note reuses part1 to part5, so five parts give four separators. part6
                ' and part7 are ignored.
                part1 = ResourceStrings.Lookup(630554)
                part2 = ResourceStrings.Lookup(630593)
                part3 = ResourceStrings.Lookup(630622)
                part4 = ResourceStrings.Lookup(630651)
                part5 = ResourceStrings.Lookup(630680)
                noteText = part1 & ResourceStrings.Lookup(34324) & part2 & ResourceStrings.Lookup(34324) & part3 & ResourceStrings.Lookup(34324) & part4 & ResourceStrings.Lookup(34324) & part5
                ' This second group mirrors the first: slots 320, 321, 322 and 328 repeat the
                ' labels of 317, 117, 118 and 330. Slots 320 and 317 pass identical arguments.
                ' Slots 322 and 118 differ only in the last value (3285 versus 3283), and slots
                ' 328 and 330 differ only in theirs (3287 versus 3289).
                rows(323) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & noteText, 325)
                rows(320) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                rows(321) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                rows(322) = panel.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                rows(328) = panel.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                rows(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                rows(306) = panel.BuildSubHeading(ResourceStrings.Lookup(628934))
                ' Same range types and slots as Cases 246, 364 and 369, but slot 6's second label
                ' uses key 1979 instead of 20279.
                rows(6) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(629541), ResourceStrings.Lookup(1979), 361, 2070)
                rows(8) = panel.AddRange(_RangeType.Unbounded_LL, ResourceStrings.Lookup(629604), ResourceStrings.Lookup(323048), 611, 2070)
                rows(307) = panel.BuildSubHeading(ResourceStrings.Lookup(629669))
                rows(4) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(629710), ResourceStrings.Lookup(1976), 360, 2069)
                ' A second Deactivate/Activate pair, used only in this case, encloses the ListBox
                ' in slot 326 in the same way the pair around slot 46 does.
                panel.Deactivate()

                rows(326) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(630732), ResourceStrings.Lookup(629710), 105)
                panel.Activate()

                rows(308) = panel.BuildSubHeading(ResourceStrings.Lookup(549505))
                rows(115) = panel.AddToolButton(_ToolButton.StdDev)

                ' The SD range here passes 360 and 1096, unlike the 958 used in the other three SD
                ' ranges.
                rows(112) = panel.AddRange(_RangeType.SD, ResourceStrings.Lookup(630755), ResourceStrings.Lookup(1982), 360, 1096)
                panel.Add(185, 60)
                rows(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                rows(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                rows(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                rows(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                rows(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()

                rows(46) = panel.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()
                ' Only Slot106 is set before the scope goes to LoadEntryValues. Every other member
                ' of scope keeps its default value.
                Dim scope As LabelLayout.EntryScope
                scope.Slot106 = 110

                ' This overload takes Header and the scope, while every other case passes Footer
                ' without a scope. The default checkbox still follows in slot 90, so it replaces
                ' anything this call leaves there.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Header, scope, rows, panel)
                rows(90) = panel.AddDefaultCheckBox()

                rows(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' The next block lays out three columns. PushState and StoreState are taken after
                ' the first column, two PopState calls each come before the next SetRange, and
                ' RestoreStored ends the block. Moving any of these calls changes the panel values
                ' the following rows start from.
                panel.PushState()
                panel.SetBounds(127, 60)

                ' First column: slots 20, 343 and 22 under SetBounds(127, 60).
                rows(20) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                rows(343) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                rows(22) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630804))
                panel.StoreState()
                panel.PopState()

                ' The second column starts at 238 and the third at 455, both with the same third
                ' value of 60 used for the first column.
                panel.SetRange(238, 130, 60)

                ' Slots 344 and 309 share a label with slot 22 and differ only in their second
                ' string.
                rows(344) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630843))
                rows(309) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(255415))
                rows(145) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                panel.PopState()

                panel.SetRange(455, 115, 60)
                rows(331) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                rows(342) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))

                ' RestoreStored comes before the heading in slot 301, so that heading starts from
                ' the panel values kept by StoreState rather than from the third column's
                ' SetRange.
                panel.RestoreStored()

                rows(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))
                rows(13) = panel.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' This is the only case that uses AddRowWithOptions and passes an explicit Compact
                ' label style. The others use AddStandardRow.
                LabelLayout.AddRowWithOptions(1974, rows, panel, 150, LabelLayout.ControlIds.LabelStyle.Compact)
                ' Only this case passes True to this Add(170, 150) call, as every case does for
                ' its first Add.
                panel.Add(170, 150, True)
                rows(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' Same three-column pattern as above, starting with SetBounds(60, 60) and then
                ' SetRange at 190 and 410. It fills slots 21, 310 and 311, then 345 and 312, then
                ' 339 and 340.
                panel.PushState()
                panel.SetBounds(60, 60)

                rows(21) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                rows(310) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                rows(311) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(630957))
                panel.StoreState()
                panel.PopState()

                panel.SetRange(190, 130, 60)

                rows(345) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(630843))
                rows(312) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(255415))
                panel.PopState()

                panel.SetRange(410, 115, 60)
                rows(339) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                rows(340) = panel.AddButton(_ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))

                ' As in the earlier block, RestoreStored brings the panel back to the stored
                ' values before the heading in slot 19.
                panel.RestoreStored()

                rows(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.PushState()

                ' Six left-column combos fill slots 150, 336, 157, 158, 337 and 338 between
                ' PushState and PopState.
                panel.SetBounds(80, 140)
                rows(150) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(629178), ResourceStrings.Lookup(564702))
                rows(336) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                rows(157) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                rows(158) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                rows(337) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                rows(338) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                panel.PopState()
                ' Six right-column combos follow, filling slots 155, 159, 153, 154, 151 and 152.
                ' Slot 159 is on the right here, while Case 247 builds it on the left.
                panel.SetRange(320, 108, 140)
                rows(155) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                rows(159) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))
                rows(153) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630972), ResourceStrings.Lookup(629282))
                rows(154) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630995), ResourceStrings.Lookup(629336))
                ' Reuses the label and second string of Case 246's slot 152, but stores the result
                ' in slot 151.
                rows(151) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(630051), ResourceStrings.Lookup(630072))
                rows(152) = panel.AddButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(631018), ResourceStrings.Lookup(631039))

            ' Shares its structure with Case 369. It builds the lists with AddListItem and
            ' AddComboItem instead of AddButton, and uses no PushState or PopState.
            Case 364
                title = ResourceStrings.Lookup(596287)
                lastIndex = 308
                ReDim rows(lastIndex)

                panel.Add(225, 270, True)

                rows(1) = panel.BuildRow(2, 2524, panel.NormalizeSelection(ResourceStrings.Lookup(631066), ""), 150)
                rows(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                rows(39) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                rows(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                rows(10) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                rows(9) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                rows(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' From here on, every range and combo takes its own id number. The differences
                ' from Case 369 are in those numbers and in a few label keys.
                rows(118) = panel.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(327082), 309, 3635)
                rows(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                rows(306) = panel.BuildSubHeading(ResourceStrings.Lookup(628934))
                rows(6) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(629541), ResourceStrings.Lookup(20279), 361, 3631)
                rows(8) = panel.AddRange(_RangeType.Unbounded_LL, ResourceStrings.Lookup(629604), ResourceStrings.Lookup(323048), 611, 3632)
                rows(307) = panel.BuildSubHeading(ResourceStrings.Lookup(629669))
                rows(4) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(631179), ResourceStrings.Lookup(1976), 360, 3633)
                rows(308) = panel.BuildSubHeading(ResourceStrings.Lookup(549505))
                rows(115) = panel.AddToolButton(_ToolButton.StdDev)
                rows(112) = panel.AddRange(_RangeType.SD, ResourceStrings.Lookup(631220), ResourceStrings.Lookup(20279), 958, 3634)
                panel.Add(185, 60)
                rows(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                rows(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                rows(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                rows(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                rows(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()

                rows(46) = panel.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, rows, panel)
                ' The default checkbox goes into slot 98 because slot 90 is filled below by the
                ' third list item.
                rows(98) = panel.AddDefaultCheckBox()

                rows(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' SetStart(80) sets up the first list group. Case 246 uses 240 for its ListBox
                ' pair.
                panel.SetStart(80)

                ' The first group of five list items shares 234 and 1040. The first item passes 4
                ' and the remaining four pass 3.
                rows(20) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)
                rows(22) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
                rows(90) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631289), 3, 234, 1040)
                rows(91) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631304), 3, 234, 1040)
                rows(92) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 3, 234, 1040)

                rows(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                rows(13) = panel.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                ' The shared row id 2525 is the same in both 364 and 369.
                LabelLayout.AddStandardRow(2525, rows, panel, 150)
                panel.Add(170, 150)
                rows(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' The second list group, in slots 21 and 93 to 96, repeats the first group's five
                ' labels with 2 and 1041 in place of the first group's values.
                panel.SetBounds(90, 60)

                rows(21) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
                rows(93) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
                rows(94) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631289), 2, 234, 1041)
                rows(95) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631304), 2, 234, 1041)
                rows(96) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1041)

                rows(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' The combo section uses SetBounds(90, 140) directly without PushState or
                ' PopState, so the combos run in one sequence rather than two columns with their
                ' own settings.
                panel.SetBounds(90, 140)

                ' Every AddComboItem passes 1132 as its last argument. The id before it is
                ' specific to each slot: 388, 397, 395 and 485 here, then 2526 to 2529 for the
                ' last four in this case.
                rows(150) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631314), ResourceStrings.Lookup(631327), 388, 1132)
                rows(160) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)
                rows(158) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)
                rows(156) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 485, 1132)

                rows(154) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631348), ResourceStrings.Lookup(631355), 2528, 1132)
                rows(155) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631360), ResourceStrings.Lookup(631367), 2529, 1132)
                rows(152) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631304), ResourceStrings.Lookup(631372), 2526, 1132)
                rows(153) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 2527, 1132)

            ' Matches Case 364 except for the BuildRow values (2532 and 190), the labels and ids
            ' of ranges 6, 8, 4 and 112 (3636 to 3639), the fourth list label (631591), and slot
            ' 152 and 153's combo ids (2530 and 2531).
            Case 369
                title = ResourceStrings.Lookup(596287)
                lastIndex = 308
                ReDim rows(lastIndex)

                panel.Add(225, 270, True)

                ' The final argument is 190 here, while every other case passes 150.
                rows(1) = panel.BuildRow(2, 2532, panel.NormalizeSelection(ResourceStrings.Lookup(631066), ""), 190)
                rows(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                rows(39) = panel.BuildHeading(ResourceStrings.Lookup(301646))
                rows(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))
                rows(10) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                rows(9) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1130)
                rows(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                rows(118) = panel.AddRange(_RangeType.N_GE2, ResourceStrings.Lookup(255454), ResourceStrings.Lookup(327082), 309, 3635)
                rows(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))
                rows(306) = panel.BuildSubHeading(ResourceStrings.Lookup(628934))
                ' The range ids run 3636 to 3639, where Case 364 uses 3631 to 3634. Slot 118's
                ' 3635 is shared by both.
                rows(6) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(631378), ResourceStrings.Lookup(20279), 361, 3636)
                rows(8) = panel.AddRange(_RangeType.Unbounded_LL, ResourceStrings.Lookup(631437), ResourceStrings.Lookup(330324), 611, 3637)
                rows(307) = panel.BuildSubHeading(ResourceStrings.Lookup(631496))
                rows(4) = panel.AddRange(_RangeType.Unbounded, ResourceStrings.Lookup(631515), ResourceStrings.Lookup(1976), 360, 3638)

                rows(308) = panel.BuildSubHeading(ResourceStrings.Lookup(549505))

                rows(115) = panel.AddToolButton(_ToolButton.StdDev)

                rows(112) = panel.AddRange(_RangeType.SD, ResourceStrings.Lookup(631544), ResourceStrings.Lookup(20279), 958, 3639)
                panel.Add(185, 60)
                rows(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))
                rows(11) = panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(611309))
                rows(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                rows(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)
                rows(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))
                panel.Deactivate()

                rows(46) = panel.AddButton2(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, rows, panel)
                rows(98) = panel.AddDefaultCheckBox()

                rows(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))

                panel.SetStart(80)

                rows(20) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)
                rows(22) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
                rows(90) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631289), 3, 234, 1040)
                ' This label key replaces the 631304 that Case 364 uses for slots 91 and 95. Slot
                ' 152 picks it up as well.
                rows(91) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631591), 3, 234, 1040)
                rows(92) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 3, 234, 1040)

                rows(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                rows(13) = panel.AddButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)
                LabelLayout.AddStandardRow(2525, rows, panel, 150)
                panel.Add(170, 150)
                rows(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))

                panel.SetBounds(90, 60)

                rows(21) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
                rows(93) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)
                rows(94) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631289), 2, 234, 1041)
                rows(95) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631591), 2, 234, 1041)
                rows(96) = panel.AddListItem(_ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1041)

                rows(19) = panel.BuildHeading(ResourceStrings.Lookup(564588))
                panel.SetBounds(90, 140)

                rows(150) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631314), ResourceStrings.Lookup(631327), 388, 1132)
                rows(160) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)
                rows(158) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)
                rows(156) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 485, 1132)

                rows(154) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631348), ResourceStrings.Lookup(631355), 2528, 1132)
                rows(155) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631360), ResourceStrings.Lookup(631367), 2529, 1132)
                ' These two combos use ids 2530 and 2531, where Case 364 uses 2526 and 2527. Slot
                ' 152 also takes a different second string.
                rows(152) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631591), ResourceStrings.Lookup(631596), 2530, 1132)
                rows(153) = panel.AddComboItem(_ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 2531, 1132)
        End Select
    End Sub
End Module
