' Builds the layout of one input screen from a numeric procedure code, using seven If/ElseIf
' branches, the fifth of which covers codes 415, 416 and 417. Each branch sets the title from
' Lookup and resizes the caller's array i. It then makes a long, fixed run of calls on the
' PanelState j and stores most of the returned strings in chosen slots of i. Slot numbers work as
' keys, not positions: calls reach j in source order while slots are filled out of order, and the
' same slot can hold a different item in another branch. The LabelLayout helpers receive i and j
' partway through that run.
Imports PASS_15.Enums

Module LayoutBuilder4
    ''' <summary>
    ''' Fills one input screen for procedure code procedureId. It sets title and the highest slot
    ''' index lastIndex, reallocates i to hold slots 0 to lastIndex, and adds each item to j while
    ''' storing what it returns in its own slot of i. If procedureId matches no branch, title,
    ''' lastIndex, i and j are left exactly as passed in.
    ''' </summary>
    Public Sub BuildLayout(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef i() As String, ByRef j As LabelLayout.PanelState)
        ' k, m, o, r, x and y are used only in the procedureId 169 branch, where m, o, r, x and y
        ' hold Lookup results that are joined into k.
        Dim k As String, m As String, o As String, r As String, x As String, y As String
        ' scope is filled and passed only in the 157 branch; every other LoadEntryValues call uses
        ' the form without an EntryScope argument.
        Dim scope As LabelLayout.EntryScope
        ' Each ControlIds variable is filled in exactly one branch: rowIds1 in 169, rowIds2 in 297
        ' and rowIds3 in 255.
        Dim rowIds1 As LabelLayout.ControlIds, rowIds2 As LabelLayout.ControlIds, rowIds3 As LabelLayout.ControlIds
        ' At most one branch runs per call, and the handled codes are 157, 169, 297, 366, 415 to
        ' 417, 254 and 255.
        If procedureId = 157 Then

            ' The title key is shared by several branches: 157 and 415 to 417 use Lookup(608139),
            ' 169 and 297 use Lookup(676536), and 366, 254 and 255 use Lookup(596287).
            title = Lookup(608139)
            ' lastIndex is the highest slot index, not a count. ReDim i(307) gives 308 slots (0 to 307),
            ' and slot 0 is never filled in any branch.
            lastIndex = 307
            ' ReDim without Preserve replaces whatever array the caller passed with a new one
            ' whose elements are all Nothing. Any slot this branch leaves unassigned therefore
            ' reaches the caller as Nothing, never as a value left over from an earlier call.
            ReDim i(lastIndex)

            ' Every branch starts with a j.Add call before its first row; branches 366 and 415 to
            ' 417 pass an extra integer before True.
            j.Add(222, 270, True)
            ' NormalizeSelection runs first and its result becomes the last argument of BuildRow,
            ' so j receives the NormalizeSelection call before the BuildRow call.
            i(1) = j.BuildRow(1, 662, j.NormalizeSelection(Lookup(675277), ""))

            ' Slot order does not follow call order: slot 295 is filled here, before slot 4. Code
            ' that reads i must go by slot number, not by the order in which items were added to
            ' j.
            i(295) = j.BuildHeading(Lookup(229646)) 'Means and Exposure

            i(4) = j.AddControl(_ButtonType.ListBox, Lookup(675316), Lookup(675337), 200)

            i(38) = j.BuildHeading(Lookup(559349))

            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            ' The same Power and Alpha pair of range inputs appears in every branch, but the slots
            ' and the last integer vary. Power is slot 8 here, slot 7 in branches 169, 297 and
            ' 254, and slot 9 in 366 and 415 to 417.
            i(8) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(585577), 1286, 2749) 'Power

            i(7) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 311, 1605) 'Alpha

            i(293) = j.BuildHeading(Lookup(315051)) 'Sample Size

            i(5) = j.AddRangeInput(_RangeType.AtLeastOne, Lookup(255454), Lookup(323363), 351, 1447) 'N

            ' Slot 307 is the last one that ReDim i(307) allows. Any slot above lastIndex here would throw
            ' IndexOutOfRangeException.
            i(307) = j.BuildHeading(Lookup(54308)) 'N per group

            ' This input sits after the slot 307 heading, so its position in j comes after that
            ' heading even though its slot number is much lower.
            i(2) = j.AddRangeInput(_RangeType.N_GE2, Lookup(614566), Lookup(9035), 875, 1989)

            i(6) = j.AddControl(_ButtonType.ComboBox2, Lookup(614609), Lookup(614638))

            i(294) = j.BuildHeading(Lookup(559948)) 'Study Information

            ' AddToolButton takes only a _ToolButton value and returns the string stored in its
            ' slot, like the other builder calls.
            i(10) = j.AddToolButton(_ToolButton.StdDev)

            i(3) = j.AddRangeInput(_RangeType.GT0, Lookup(675394), Lookup(20279), 661, 1603) 'Mean

            i(9) = j.AddRangeInput(_RangeType.SD, Lookup(675455), Lookup(20279), 349, 1082) 'sd

            i(200) = j.BuildHeading(Lookup(675526))

            i(201) = j.AddLabel(Lookup(675599))

            ' BuildItemList is called with -13 twice here, for slots 202 and 204; the other
            ' branches pass positive values such as 20, 10 and 5.
            i(202) = j.BuildItemList(-13)

            i(203) = j.AddLabel(Lookup(675821))
            i(204) = j.BuildItemList(-13)

            i(205) = j.AddLabel(Lookup(676027))

            ' This j.Add and the one after slot 128 store nothing in i; they are calls on j placed
            ' between the items around them.
            j.Add(116, 120)

            i(303) = j.BuildHeading(Lookup(676221))
            i(128) = j.AddControl(_ButtonType.ComboBox2, Lookup(676240), Lookup(676275))
            j.Add(90, 60)
            i(296) = j.BuildHeading(Lookup(563484)) 'Text Outputs
            ' The last AddCheckBox argument comes in two forms: a Lookup string, as here, or an
            ' integer, as in the next two calls. Those integers are read from j.Indent at the
            ' moment of each call, so they reflect whatever earlier calls did to j.
            i(11) = j.AddCheckBox(Lookup(563541), 1, 1032, Lookup(608995))
            i(161) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(47) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle 
            i(112) = j.AddCheckBox(Lookup(602234), 1, 1449)
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(599391))
            ' The Report Precision combo box is the only item added between Deactivate and
            ' Activate here. Every branch wraps its Report Precision control the same way, so any
            ' item inserted between these two calls would also be added while j is deactivated.
            j.Deactivate()
            i(46) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            ' Slot102, Slot104 and Slot107 get 105, 106 and 107 before scope is handed to
            ' LoadEntryValues, so these assignments must stay ahead of that call.
            With scope ' dropdown list defs
                .Slot102 = 105 'min
                .Slot104 = 106 'max
                .Slot107 = 107 'def
            End With 'dropdown list defs 

            ' LoadEntryValues is called after the Report Precision item and before the slot 90
            ' check box. Branches 169, 297, 254 and 255 call it at the same point, while 366 and
            ' 415 to 417 do not call it.
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, scope, i, j)

            ' AddDefaultCheckBox takes no arguments, and its result goes to slot 90 in every
            ' branch.
            i(90) = j.AddDefaultCheckBox() 'Plot Options 
            i(300) = j.BuildHeading(Lookup(563854)) 'Label Edits 
            i(20) = j.AddControl(_ButtonType.ListBox, Lookup(605911), Lookup(595603)) 'Show Graph Title 
            i(22) = j.AddControl(_ButtonType.ListBox, Lookup(586836), Lookup(565440)) 'Show Subtitle 

            i(301) = j.BuildHeading(Lookup(564143))
            ' A TextBox2 call with 510, 0 and 80 comes just before the LabelLayout row helper in
            ' every branch.
            i(13) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' Branch 169 calls the AddRowWithOptions form that also takes a ControlIds and passes
            ' LabelStyle.Setup. Branches 297, 366, 415 to 417, 254 and 255 call AddStandardRow
            ' instead.
            LabelLayout.AddRowWithOptions(663, i, j, 150, LabelLayout.ControlIds.LabelStyle.Finish)
            ' j.Add(170, 150) follows the row helper and comes before the slot 18 heading in every
            ' branch.
            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            ' SetBounds comes between the slot 18 heading and slot 21 in every branch. Its second
            ' argument is always 60, while the first varies: 90 here, 120 in 169 and 180 in 366.
            j.SetBounds(90, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(595758), Lookup(595603)) 'Show Graph Title 
            i(19) = j.BuildHeading(Lookup(564588))
            ' PushState and PopState enclose the first group of four combo boxes, set up with
            ' SetBounds(145, 140). The SetRange after PopState also ends in 140.
            j.PushState()
            j.SetBounds(145, 140)
            i(150) = j.AddControl(_ButtonType.ComboBox2, Lookup(676310), Lookup(564702))
            i(102) = j.AddControl(_ButtonType.ComboBox2, Lookup(595806), Lookup(615740))
            i(154) = j.AddControl(_ButtonType.ComboBox2, Lookup(602336), Lookup(676343))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(676388), Lookup(676409))
            j.PopState()
            ' The four combo boxes after SetRange are the last items this branch adds to j.
            j.SetRange(325, 90, 140)
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(564861), Lookup(559413))
            i(157) = j.AddControl(_ButtonType.ComboBox2, Lookup(564890), Lookup(559391))
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(676442), Lookup(676463))
            i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(676490), Lookup(676511))

        ElseIf procedureId = 169 Then

            title = Lookup(676536)
            ' lastIndex = 444 because this branch uses slots up to 442 (for example 413, 429, 430, 442).
            lastIndex = 444
            ReDim i(lastIndex)

            ' Like branch 297, this branch opens with j.Add(274, 270, True), but its first row is
            ' built from a joined string rather than a single Lookup.
            j.Add(274, 270, True)
            m = Lookup(676637)
            o = Lookup(676656)
            ' k joins two Lookup results with Lookup(34324) between them. That joined text, not a
            ' single Lookup, goes through NormalizeSelection into the first row.
            k = m & Lookup(34324) & o
            i(1) = j.BuildRow(1, 2074, j.NormalizeSelection(k, ""), 150)

            i(38) = j.BuildHeading(Lookup(559349))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(7) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(585577), 1286, 2755) 'Power 
            i(6) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 369, 1112) 'Alpha

            i(39) = j.BuildHeading(Lookup(315051))
            m = Lookup(676673)
            o = Lookup(676722)
            r = Lookup(676761)
            x = Lookup(676802)
            ' k is rebuilt from four Lookup results with Lookup(34324) between each pair.
            ' Overwriting k means the first-row text from above is no longer held in any local.
            k = m & Lookup(34324) & o & Lookup(34324) & r & Lookup(34324) & x
            ' The ListBox's second string is Lookup(559614) with k appended directly, with no
            ' separator between them.
            i(413) = j.AddControl(_ButtonType.ListBox, Lookup(559591), Lookup(559614) & k, 325)

            ' Slot 417 and slot 420 below get identical arguments, and so do slots 317 and 421.
            ' Slot 318 and slot 422 differ only in their last integer, 3283 versus 3285, so the
            ' two sections carry matching inputs in different slots.
            i(406) = j.AddRangeInput(_RangeType.NGroup, Lookup(559651), Lookup(2002), 1794, 3282)
            i(417) = j.AddRangeInput(_RangeType.NGroup, Lookup(559696), Lookup(2002), 1794, 1064)
            i(317) = j.AddRangeInput(_RangeType.NGroup, Lookup(559703), Lookup(2002), 1794, 3284)
            i(318) = j.AddRangeInput(_RangeType.Ratio_Alloc, Lookup(559710), Lookup(37089), 1795, 3283)

            i(429) = j.AddRangeInput(_RangeType.N_GE3, Lookup(559715), Lookup(2002), 1794, 3288)

            i(430) = j.AddRangeInput(_RangeType.Percent, Lookup(559760), Lookup(1997), 1877, 3289)

            'Between versus Within Subject Allocation Ratio

            m = Lookup(620630)
            ' This third k reuses m, r and x with new Lookup results and adds y. o keeps its
            ' earlier value but is left out of this join.
            r = Lookup(620669)
            x = Lookup(620698)
            y = Lookup(620727)
            k = m & Lookup(34324) & r & Lookup(34324) & x & Lookup(34324) & y

            ' Slot 423 follows the slot 413 pattern: the Lookup(559614) prefix with the newest k
            ' appended, and 325 as the last argument.
            i(423) = j.AddControl(_ButtonType.ListBox, Lookup(559925), Lookup(559614) & k, 325)

            i(420) = j.AddRangeInput(_RangeType.NGroup, Lookup(559696), Lookup(2002), 1794, 1064)
            i(421) = j.AddRangeInput(_RangeType.NGroup, Lookup(559703), Lookup(2002), 1794, 3284)
            i(422) = j.AddRangeInput(_RangeType.Ratio_Alloc, Lookup(559710), Lookup(37089), 1795, 3285)

            i(428) = j.AddRangeInput(_RangeType.Percent, Lookup(559760), Lookup(1997), 1877, 3287)

            i(295) = j.BuildHeading(Lookup(559948)) 'Study Information
            i(311) = j.BuildSubHeading(Lookup(676841))

            i(3) = j.AddControl(_ButtonType.ComboBox2, Lookup(676878), Lookup(671212), 60) 'sided
            i(313) = j.BuildSubHeading(Lookup(657573))
            ' The InputSpreadsheet tool button is added twice in this branch, to slots 303 and
            ' 307, and each call stores its own returned string.
            i(303) = j.AddToolButton(_ToolButton.InputSpreadsheet)
            i(4) = j.AddControl(_ButtonType.ComboBox2, Lookup(676899), Lookup(676932))

            i(11) = j.AddControl(_ButtonType.MultiLineTextBox, Lookup(677013), Lookup(677024))

            i(312) = j.BuildSubHeading(Lookup(677109))

            i(5) = j.AddRangeInput(_RangeType.GEP5_LE2, Lookup(677142), Lookup(677187), 736, 1710)
            i(40) = j.BuildItemList(20)
            i(304) = j.AddLabel(Lookup(677202), 120)
            j.Add(225, 100)
            i(305) = j.BuildHeading(Lookup(677366))

            i(166) = j.AddControl(_ButtonType.List_42, Lookup(677429), Lookup(677450), 275, 0, 332)

            ' This PushState pairs with the PopState after slot 192, so slots 309, 23, 164, 310,
            ' 172 and 192 are added between the two calls. Slot 314 and everything after it come
            ' once the pair is closed.
            j.PushState()
            i(309) = j.BuildSubHeading(Lookup(549505))
            i(23) = j.AddToolButton(_ToolButton.StdDev)
            i(164) = j.AddControl(_ButtonType.ComboBox2, Lookup(677644), Lookup(677669))
            i(310) = j.BuildSubHeading(Lookup(232574))

            i(172) = j.AddControl(_ButtonType.ComboBox2, Lookup(677732), Lookup(622394))
            i(192) = j.AddControl(_ButtonType.ListBox, Lookup(677757), Lookup(677778), 185)

            j.PopState()
            i(314) = j.BuildSubHeading(Lookup(677835))
            i(307) = j.AddToolButton(_ToolButton.InputSpreadsheet)
            i(178) = j.AddControl(_ButtonType.MultiLineTextBox, Lookup(677886), Lookup(677897), 185, 0, 332)

            ' Before Text Outputs this branch calls j.Add(120, 60), where branch 297 calls
            ' j.Add(90, 60).
            j.Add(120, 60)

            i(296) = j.BuildHeading(Lookup(563484)) 'Text Outputs
            i(182) = j.AddCheckBox(Lookup(563541), 1, 226, Lookup(678004))
            i(299) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(180) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle 
            ' Slots 193 and 183 pass 0 as the second argument, where the other check boxes in this
            ' group pass 1.
            i(193) = j.AddCheckBox(Lookup(678023), 0, 226)
            i(183) = j.AddCheckBox(Lookup(678058), 0, 226)
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(678103))
            j.Deactivate()
            i(175) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()
            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, i, j)

            i(90) = j.AddDefaultCheckBox() 'Plot Options 
            i(300) = j.BuildHeading(Lookup(563854)) 'Label Edits 
            i(320) = j.AddControl(_ButtonType.ListBox, Lookup(619080), Lookup(559391))
            i(408) = j.AddControl(_ButtonType.ListBox, Lookup(563923), Lookup(559413))
            i(162) = j.AddControl(_ButtonType.ListBox, Lookup(586836), Lookup(678116))

            i(176) = j.AddControl(_ButtonType.ListBox, Lookup(565343), Lookup(605377)) 'Show sided

            i(345) = j.AddControl(_ButtonType.ListBox, Lookup(630876), Lookup(564499))

            i(431) = j.AddControl(_ButtonType.ListBox, Lookup(563990), Lookup(630897))
            i(442) = j.AddControl(_ButtonType.ListBox, Lookup(630876), Lookup(630930))

            i(301) = j.BuildHeading(Lookup(564143))
            i(163) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' Only Slot12 and Slot23 are set, to 184 and 308, and both must be set before
            ' AddRowWithOptions receives rowIds1.
            With rowIds1
                .Slot12 = 184
                .Slot23 = 308
            End With
            LabelLayout.AddRowWithOptions(2073, rowIds1, i, j, 150, LabelLayout.ControlIds.LabelStyle.Setup)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            j.SetBounds(120, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(559391))

            ' Slots 21, 410, 411, 439 and 440 all fall between SetBounds(120, 60) and the slot 19
            ' heading.
            i(410) = j.AddControl(_ButtonType.ListBox, Lookup(564426), Lookup(559413))
            i(411) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(605377))
            i(439) = j.AddControl(_ButtonType.ListBox, Lookup(564447), Lookup(564499))
            i(440) = j.AddControl(_ButtonType.ListBox, Lookup(564534), Lookup(564555))

            i(19) = j.BuildHeading(Lookup(564588))
            j.PushState()
            ' The four combo boxes between this PushState and PopState use SetBounds(50, 140), and
            ' the four after SetRange(290, 135, 140) end the branch.
            j.SetBounds(50, 140)

            i(336) = j.AddControl(_ButtonType.ComboBox2, Lookup(564725), Lookup(13452))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(564748), Lookup(559696))
            i(154) = j.AddControl(_ButtonType.ComboBox2, Lookup(564771), Lookup(559703))
            i(337) = j.AddControl(_ButtonType.ComboBox2, Lookup(564794), Lookup(559710))
            j.PopState()

            j.SetRange(290, 135, 140)
            i(338) = j.AddControl(_ButtonType.ComboBox2, Lookup(564817), Lookup(564844))
            i(150) = j.AddControl(_ButtonType.ComboBox2, Lookup(678133), Lookup(678154))
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(678197), Lookup(559413))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(564890), Lookup(559391))

        ElseIf procedureId = 297 Then

            title = Lookup(676536)
            lastIndex = 314
            ' lastIndex = 314 because slot 314 (the sub-heading after PopState) is the highest used.
            ReDim i(lastIndex)

            j.Add(274, 270, True)

            ' This branch and 169 both pass 1, 2074 and 150 to BuildRow; only the text passed
            ' through NormalizeSelection differs.
            i(1) = j.BuildRow(1, 2074, j.NormalizeSelection(Lookup(678226), ""), 150)
            i(38) = j.BuildHeading(Lookup(559349))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(7) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(585577), 1286, 2755) 'Power 
            i(6) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 369, 1112) 'Alpha
            i(39) = j.BuildHeading(Lookup(315051))
            ' Where branch 169 has two sections of NGroup inputs, this branch has a single N_GE3
            ' input in slot 8 under the sample-size heading.
            i(8) = j.AddRangeInput(_RangeType.N_GE3, Lookup(652484), Lookup(678253), 309, 3477)
            i(295) = j.BuildHeading(Lookup(559948)) 'Study Information
            i(311) = j.BuildSubHeading(Lookup(676841))
            i(3) = j.AddControl(_ButtonType.ComboBox2, Lookup(676878), Lookup(671212), 60) 'sided
            i(313) = j.BuildSubHeading(Lookup(657573))
            i(303) = j.AddToolButton(_ToolButton.InputSpreadsheet)
            i(4) = j.AddControl(_ButtonType.ComboBox2, Lookup(676899), Lookup(676932))

            i(11) = j.AddControl(_ButtonType.MultiLineTextBox, Lookup(677013), Lookup(677024))

            i(312) = j.BuildSubHeading(Lookup(677109))

            i(5) = j.AddRangeInput(_RangeType.GEP5_LE2, Lookup(677142), Lookup(677187), 736, 1710)
            i(40) = j.BuildItemList(20)
            i(304) = j.AddLabel(Lookup(677202), 120)
            j.Add(225, 100)
            i(305) = j.BuildHeading(Lookup(677366))

            i(166) = j.AddControl(_ButtonType.List_42, Lookup(677429), Lookup(677450), 275, 0, 332)

            ' PushState here pairs with the PopState after slot 192, enclosing the same slots as
            ' in branch 169.
            j.PushState()
            i(309) = j.BuildSubHeading(Lookup(549505))
            i(23) = j.AddToolButton(_ToolButton.StdDev)
            i(164) = j.AddControl(_ButtonType.ComboBox2, Lookup(677644), Lookup(677669))
            i(310) = j.BuildSubHeading(Lookup(232574))

            i(172) = j.AddControl(_ButtonType.ComboBox2, Lookup(677732), Lookup(622394))
            i(192) = j.AddControl(_ButtonType.ListBox, Lookup(677757), Lookup(677778), 185)

            j.PopState()
            i(314) = j.BuildSubHeading(Lookup(677835))

            i(307) = j.AddToolButton(_ToolButton.InputSpreadsheet)
            i(178) = j.AddControl(_ButtonType.MultiLineTextBox, Lookup(677886), Lookup(677897), 185, 0, 332)

            j.Add(90, 60)

            i(296) = j.BuildHeading(Lookup(563484)) 'Text Outputs
            i(182) = j.AddCheckBox(Lookup(563541), 1, 226, Lookup(678004))
            i(299) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(180) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle 
            i(193) = j.AddCheckBox(Lookup(678023), 0, 226)
            i(183) = j.AddCheckBox(Lookup(678058), 0, 226)
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(678103))
            j.Deactivate()
            i(175) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, j)

            i(90) = j.AddDefaultCheckBox() 'Plot Options 
            i(300) = j.BuildHeading(Lookup(563854)) 'Label Edits 
            i(161) = j.AddControl(_ButtonType.ListBox, Lookup(605911), Lookup(595603)) 'Show Graph Title 
            i(162) = j.AddControl(_ButtonType.ListBox, Lookup(586836), Lookup(678116))

            i(176) = j.AddControl(_ButtonType.ListBox, Lookup(565343), Lookup(605377)) 'Show sided

            i(301) = j.BuildHeading(Lookup(564143))
            i(163) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' rowIds2 gets the same values as rowIds1 in branch 169, 184 and 308, but is passed to
            ' AddStandardRow with 2123 instead of to AddRowWithOptions.
            With rowIds2
                .Slot12 = 184
                .Slot23 = 308
            End With

            LabelLayout.AddStandardRow(2123, rowIds2, i, j, 150)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            j.SetBounds(90, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(595758), Lookup(595603)) 'Show Graph Title 
            i(19) = j.BuildHeading(Lookup(564588))
            ' Slots 153, 150, 151 and 155, added after this PushState and SetBounds(135, 140), are
            ' the last items this branch adds to j.
            j.PushState()
            j.SetBounds(135, 140)
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(678286), Lookup(13452))
            i(150) = j.AddControl(_ButtonType.ComboBox2, Lookup(678133), Lookup(678154))
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(678197), Lookup(559413))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(564890), Lookup(559391))

        ElseIf procedureId = 366 Then

            title = Lookup(596287)
            lastIndex = 310
            ReDim i(lastIndex)

            ' j.Add here takes four arguments, with -2 before True; branches 415 to 417 use the
            ' same form with -5.
            j.Add(225, 270, -2, True)
            i(1) = j.BuildRow(1, 2356, j.NormalizeSelection(Lookup(678309), ""), 190)

            ' The two labels differ only in their Lookup text and their third argument, -3 versus
            ' 17; both pass 550, 0 and 1 otherwise.
            i(88) = j.AddLabel(Lookup(585487), 550, -3, 0, 1)
            i(89) = j.AddLabel(Lookup(585514), 550, 17, 0, 1)

            i(294) = j.BuildHeading(Lookup(229646)) ' Means and Exposure

            i(7) = j.AddDropDown(_ButtonType.ListBox, Lookup(596462), 2, 2361, 166, Lookup(678485), 175) 'Single Dropdown on two lines
            i(143) = j.AddControl(_ButtonType.ListBox, Lookup(678548), Lookup(559172), 175)

            i(38) = j.BuildHeading(Lookup(559349))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(9) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(559404), 1286, 2747) 'Power 
            i(8) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 311, 1029) 'Alpha

            i(293) = j.BuildHeading(Lookup(315051)) 'Sample Size

            i(305) = j.BuildSubHeading(Lookup(587469))
            i(117) = j.AddRangeInput(_RangeType.Int_2to500, Lookup(617689), Lookup(1982), 513, 1994) ' iK

            i(4) = j.AddRangeInput(_RangeType.Int_2to500, Lookup(617740), Lookup(2002), 514, 1995) ' iM

            i(306) = j.BuildSubHeading(Lookup(678569))
            ' BuildPowerLabel ends in 0 for both calls here; branch 255 passes 1 to its two calls
            ' and 2 to a third.
            i(163) = j.BuildPowerLabel(_RangeType.Int_2to500_K1, Lookup(617809), Lookup(617832), Lookup(330300), 0)
            i(128) = j.BuildPowerLabel(_RangeType.Int_2to500_M1, Lookup(617883), Lookup(617906), Lookup(230664), 0)

            'Study Information
            i(296) = j.BuildHeading(Lookup(559948))

            'Odds Ratio
            i(164) = j.AddToolButton(_ToolButton.OddsRatio)
            i(31) = j.AddDropDown(_ButtonType.ListBox, Lookup(585584), 0, 2355, 169, Lookup(678604), 115)
            ' Slots 3, 118 and 123 each hold a range input followed by a ListBox in slot 240, 241
            ' or 242. Each ListBox's second Lookup repeats the first Lookup of its input, for
            ' example Lookup(585829) for slots 3 and 240.
            i(3) = j.AddRangeInput(_RangeType.Prop01, Lookup(585829), Lookup(611095), 835, 3174)
            i(240) = j.AddControl(_ButtonType.ListBox, Lookup(618666), Lookup(585829), 115)

            j.Activate()

            i(118) = j.AddRangeInput(_RangeType.PDiff_Full_LEP5_NE0, Lookup(585891), Lookup(37068), 938, 1958)
            i(241) = j.AddControl(_ButtonType.ListBox, Lookup(618362), Lookup(585891), 115)

            j.Activate()

            i(123) = j.AddRangeInput(_RangeType.Ratio_NE1, Lookup(585946), Lookup(589520), 444, 1959)
            i(242) = j.AddControl(_ButtonType.ListBox, Lookup(618917), Lookup(585946), 115)

            j.Activate()

            i(2) = j.AddRangeInput(_RangeType.Prop01, Lookup(586062), Lookup(37082), 336, 3179)
            ' BuildItemList(5) comes just before the three label titles in slots 190 to 192.
            i(40) = j.BuildItemList(5)
            i(190) = j.AddLabelTitle(Lookup(586111))
            i(191) = j.AddLabelTitle(Lookup(586212))
            i(192) = j.AddLabelTitle(Lookup(586303))

            i(309) = j.BuildSubHeading(Lookup(618940))

            i(6) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(618989), Lookup(619052), 510, 1991) 'Correlation 

            ' j.Add(180, 60) before Text Outputs matches the value used in branches 415 to 417.
            j.Add(180, 60)
            i(297) = j.BuildHeading(Lookup(563484)) 'Text Outputs
            i(11) = j.AddCheckBox(Lookup(563541), 1, 1032, Lookup(605624))
            i(179) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(47) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(605755))
            j.Deactivate()
            i(112) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            'Plot Options 
            i(90) = j.AddDefaultCheckBox()

            i(301) = j.BuildHeading(Lookup(563854)) 'Label Edits 

            i(20) = j.AddControl(_ButtonType.ListBox, Lookup(619080), Lookup(559391))
            i(100) = j.AddControl(_ButtonType.ListBox, Lookup(563923), Lookup(559413))
            i(22) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(619122))
            i(46) = j.AddControl(_ButtonType.ListBox, Lookup(563923), Lookup(619179))

            i(101) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(619194))
            i(302) = j.BuildHeading(Lookup(564143))
            i(13) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' AddStandardRow is called here without a ControlIds argument, using 2357 and 150.
            LabelLayout.AddStandardRow(2357, i, j, 150)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            ' Five ListBoxes, slots 21 and 105 to 108, are added after SetBounds(180, 60) and
            ' before the slot 19 heading.
            j.SetBounds(180, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(559391))
            i(105) = j.AddControl(_ButtonType.ListBox, Lookup(564426), Lookup(559413))
            i(106) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(619122))
            i(107) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(619179))
            i(108) = j.AddControl(_ButtonType.ListBox, Lookup(564426), Lookup(619194))
            i(19) = j.BuildHeading(Lookup(564588))
            j.PushState()
            j.SetBounds(110, 140)
            i(157) = j.AddControl(_ButtonType.ComboBox2, Lookup(619203), Lookup(559391))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(619228), Lookup(559413))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(619249), Lookup(619270))
            i(154) = j.AddControl(_ButtonType.ComboBox2, Lookup(619301), Lookup(619322))

            j.PopState()
            ' After SetRange(325, 45, 140), five combo boxes follow, ending with slot 178.
            j.SetRange(325, 45, 140)
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(586910), Lookup(94125))
            i(156) = j.AddControl(_ButtonType.ComboBox2, Lookup(586933), Lookup(586958))
            i(158) = j.AddControl(_ButtonType.ComboBox2, Lookup(586965), Lookup(586990))
            i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(587033), Lookup(94132))
            i(178) = j.AddControl(_ButtonType.ComboBox2, Lookup(619525), Lookup(619194))

        ElseIf procedureId = 415 Or procedureId = 416 Or procedureId = 417 Then
            title = Lookup(608139)
            lastIndex = 310
            ReDim i(lastIndex)
            j.Add(290, 275, -5, True)
            ' procedureId can only be 415, 416 or 417 here, so exactly one case runs and i(1) is always set.
            Select Case procedureId
                Case 415
                    ' All three codes pass 0 and 260 to BuildRow; only the second integer (2389,
                    ' 2397 or 2401) and the Lookup key change.
                    i(1) = j.BuildRow(0, 2389, j.NormalizeSelection(Lookup(678776), ""), 260)
                Case 416
                    i(1) = j.BuildRow(0, 2397, j.NormalizeSelection(Lookup(678988), ""), 260)
                Case 417
                    i(1) = j.BuildRow(0, 2401, j.NormalizeSelection(Lookup(679144), ""), 260)
            End Select

            i(294) = j.BuildHeading(Lookup(229646))
            ' Slot 7 is always a dropdown here, with the integer pair 2301 and 3747, 2472 and
            ' 3748, or 2473 and 3749 depending on the code.
            Select Case procedureId
                Case 415
                    i(7) = j.AddDropDown(_ButtonType.ListBox, Lookup(596462), 2, 2301, 3747, Lookup(679338), 175)
                Case 416
                    i(7) = j.AddDropDown(_ButtonType.ListBox, Lookup(596462), 2, 2472, 3748, Lookup(620091), 175)
                Case 417
                    i(7) = j.AddDropDown(_ButtonType.ListBox, Lookup(596462), 2, 2473, 3749, Lookup(678485), 175)
            End Select
            i(38) = j.BuildHeading(Lookup(559349))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(9) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(559404), 1286, 2747) 'Power 
            i(8) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 311, 1029) 'Alpha

            i(293) = j.BuildHeading(Lookup(679417)) 'SAMPLE SIZE
            ' The sample-size block is the same for all three codes: a tool button, five
            ' dropdowns, four integer inputs, a multi-line text box, a further integer input and
            ' an item list.
            i(37) = j.AddToolButton(_ToolButton.InputSpreadsheet)
            i(26) = j.AddDropDown(_ButtonType.ListBox, Lookup(631745), 0, 2390, 3750, Lookup(679506), 160)
            i(35) = j.AddDropDown(_ButtonType.ListBox, Lookup(679587), 0, 2391, 3751, Lookup(679644))
            i(30) = j.AddDropDown(_ButtonType.ListBox, Lookup(679780), 0, 2392, 3752, Lookup(679839))
            i(45) = j.AddDropDown(_ButtonType.ListBox, Lookup(679587), 2, 2393, 3753, Lookup(679926))
            i(40) = j.AddDropDown(_ButtonType.ListBox, Lookup(679780), 0, 2394, 3754, Lookup(680051))

            i(129) = j.AddRangeInput(_RangeType.Int_2to100, Lookup(680176), Lookup(1982), 513, 3755)
            i(119) = j.AddRangeInput(_RangeType.Int_1to100, Lookup(680223), Lookup(1982), 513, 3756)
            i(117) = j.AddRangeInput(_RangeType.Int_2to100, Lookup(680264), Lookup(1982), 513, 3757)
            i(128) = j.AddRangeInput(_RangeType.Int_1to100, Lookup(680357), Lookup(20279), 513, 3758)

            i(130) = j.AddControl(_ButtonType.MultiLineTextBox, Lookup(680450), Lookup(680467))
            i(131) = j.AddRangeInput(_RangeType.Int_1to100, Lookup(680528), Lookup(20279), 513, 3760)
            i(29) = j.BuildItemList(10)

            i(36) = j.AddDropDown(_ButtonType.ListBox, Lookup(680609), 1, 2383, 3761, Lookup(680658))
            i(34) = j.AddRangeInput(_RangeType.Int_2to500, Lookup(680671), Lookup(2002), 514, 3762)
            i(4) = j.AddRangeInput(_RangeType.Int_2to500, Lookup(680752), Lookup(1982), 514, 3763)

            i(296) = j.BuildHeading(Lookup(559948))
            ' This block differs most between the codes. 415 fills slots 3, 118, 123, 32 and 2 and
            ' titles 190 to 193; 416 fills slots 3, 118 and 2 and titles 190 and 191; 417 fills
            ' slots 3, 118, 123 and 2 and titles 190 to 192.
            Select Case procedureId
                Case 415
                    i(164) = j.AddToolButton(_ToolButton.OddsRatio)
                    i(31) = j.AddDropDown(_ButtonType.ListBox, Lookup(585584), 0, 2326, 3764, Lookup(680845), 110)
                    i(3) = j.AddRangeInput(_RangeType.Prop01, Lookup(681181), Lookup(611095), 835, 3767)
                    ' In case 415 each ListBox after a range input is added between Deactivate and
                    ' Activate. Its second Lookup repeats that input's first Lookup, for example
                    ' Lookup(681181) for slots 3 and 240.
                    j.Deactivate()
                    i(240) = j.AddControl(_ButtonType.ListBox, Lookup(681234), Lookup(681181), 110)
                    j.Activate()
                    i(118) = j.AddRangeInput(_RangeType.PDiff_Full_LEP5_NE0, Lookup(681257), Lookup(37068), 938, 3771)
                    j.Deactivate()
                    i(241) = j.AddControl(_ButtonType.ListBox, Lookup(681310), Lookup(681257), 110)
                    j.Activate()
                    i(123) = j.AddRangeInput(_RangeType.Ratio_NE1, Lookup(681333), Lookup(589520), 444, 3772)
                    j.Deactivate()
                    i(242) = j.AddControl(_ButtonType.ListBox, Lookup(681372), Lookup(681333), 110)
                    j.Activate()
                    i(32) = j.AddRangeInput(_RangeType.Ratio_NE1, Lookup(681395), Lookup(586055), 444, 3773)
                    j.Deactivate()
                    i(33) = j.AddControl(_ButtonType.ListBox, Lookup(681446), Lookup(681395), 110)
                    j.Activate()
                    i(2) = j.AddRangeInput(_RangeType.Prop01, Lookup(681469), Lookup(37082), 336, 3768)
                    i(190) = j.AddLabelTitle(Lookup(681518))
                    i(191) = j.AddLabelTitle(Lookup(681619))
                    i(192) = j.AddLabelTitle(Lookup(681726))
                    i(193) = j.AddLabelTitle(Lookup(681833))
                Case 416
                    i(164) = j.AddToolButton(_ToolButton.StdDev)
                    i(31) = j.AddDropDown(_ButtonType.ListBox, Lookup(585584), 0, 2474, 3765, Lookup(681995), 110)
                    ' For 416 the three main inputs use _RangeType.Unbounded, and only slots 240
                    ' and 241 get matching ListBoxes.
                    i(3) = j.AddRangeInput(_RangeType.Unbounded, Lookup(682050), Lookup(9032), 1772, 3774)
                    j.Deactivate()
                    i(240) = j.AddControl(_ButtonType.ListBox, Lookup(682091), Lookup(682050), 110)
                    j.Activate()

                    i(118) = j.AddRangeInput(_RangeType.Unbounded, Lookup(682112), Lookup(20279), 1793, 3776)
                    j.Deactivate()
                    i(241) = j.AddControl(_ButtonType.ListBox, Lookup(682165), Lookup(682112), 110)
                    j.Activate()

                    i(2) = j.AddRangeInput(_RangeType.Unbounded, Lookup(682188), Lookup(20279), 1773, 3775)
                    i(190) = j.AddLabelTitle(Lookup(682225))
                    i(191) = j.AddLabelTitle(Lookup(682346))
                Case 417
                    i(31) = j.AddDropDown(_ButtonType.ListBox, Lookup(585584), 0, 2437, 3766, Lookup(678604), 110)

                    ' For 417 the inputs use HR, RateDiff, RateRatio and HR, and no tool button is
                    ' added, so slot 164 stays Nothing for this code.
                    i(3) = j.AddRangeInput(_RangeType.HR, Lookup(682447), Lookup(589520), 938, 3777)
                    j.Deactivate()

                    i(240) = j.AddControl(_ButtonType.ListBox, Lookup(682500), Lookup(682447), 110)
                    j.Activate()
                    i(118) = j.AddRangeInput(_RangeType.RateDiff, Lookup(682523), Lookup(37075), 938, 3779)

                    i(241) = j.AddControl(_ButtonType.ListBox, Lookup(682165), Lookup(682523), 110)
                    j.Activate()
                    i(123) = j.AddRangeInput(_RangeType.RateRatio, Lookup(682576), Lookup(589520), 938, 3731)

                    i(242) = j.AddControl(_ButtonType.ListBox, Lookup(682627), Lookup(682576), 110)
                    j.Activate()

                    i(2) = j.AddRangeInput(_RangeType.HR, Lookup(682650), Lookup(20279), 938, 3778)
                    i(190) = j.AddLabelTitle(Lookup(682699))
                    i(191) = j.AddLabelTitle(Lookup(682800))
                    i(192) = j.AddLabelTitle(Lookup(682907))
            End Select

            i(303) = j.BuildSubHeading(Lookup(683016))

            Select Case procedureId
                Case 415
                    ' In this block slot 44 is filled for all three codes, slot 43 only for 415
                    ' and 417, and slot 32 only for 416.
                    i(43) = j.AddDropDown(_ButtonType.ListBox, Lookup(683055), 0, 2386, 1394)
                    i(44) = j.AddDropDown(_ButtonType.ListBox, Lookup(683114), 0, 2385, 1395)
                Case 416
                    i(32) = j.AddRangeInput(_RangeType.SD, Lookup(631544), Lookup(20279), 1773, 1396)
                    i(44) = j.AddDropDown(_ButtonType.ListBox, Lookup(683169), 0, 2388, 1397)
                Case 417
                    i(43) = j.AddDropDown(_ButtonType.ListBox, Lookup(683055), 2, 2387, 1398)
                    i(44) = j.AddDropDown(_ButtonType.ListBox, Lookup(683114), 0, 2385, 1399)
            End Select

            ' Slot 309, filled here, is the highest slot this branch uses, one below lastIndex
            ' 310.
            i(309) = j.BuildItemList(5)

            ' lst has slots 0 to 3, and slot 0 is never set. Slots 1 to 3 supply the last integer
            ' for the Variance dropdown, the correlation input and the COV input; for 416, lst(2)
            ' = 1410 reaches the correlation's AddRangeInput.
            Dim lst() As Integer
            ReDim lst(3)
            Select Case procedureId
                Case 415
                    lst(1) = 1400
                    lst(2) = 1401
                    lst(3) = 1402
                Case 416
                    lst(1) = 1409
                    lst(2) = 1410
                    lst(3) = 1411
                Case 417
                    lst(1) = 1412
                    lst(2) = 1413
                    lst(3) = 1414
            End Select

            i(41) = j.AddDropDown(_ButtonType.ListBox, Lookup(683230), 0, 2384, lst(1), Lookup(683309), 110) ' Variance
            i(6) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(683322), Lookup(683409), 510, lst(2)) 'correlation
            i(42) = j.AddRangeInput(_RangeType.COV, Lookup(683418), Lookup(647975), 962, lst(3))
            ' j.Add(380, 110) comes after the Variance, correlation and COV items and before the
            ' slot 298 heading.
            j.Add(380, 110)

            i(298) = j.BuildHeading(Lookup(683505))
            ' This dropdown passes an empty string as its last text argument.
            i(48) = j.AddDropDown(_ButtonType.ListBox, Lookup(683618), 0, 2395, 662, "")

            i(49) = j.AddControl(_ButtonType.ComboBox2, Lookup(683719), Lookup(683746))
            j.Add(180, 60)
            i(297) = j.BuildHeading(Lookup(563484)) 'Text Outputs
            i(11) = j.AddCheckBox(Lookup(563541), 1, 1032, Lookup(605624))
            i(179) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(47) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(605755))
            j.Deactivate()
            i(112) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            ' Of all the branches, only this one adds check boxes, slots 91 and 92, between the
            ' Report Precision item and the slot 90 check box.
            i(91) = j.AddCheckBox(Lookup(683863), 1, 664, Lookup(683914)) ' Xmin
            i(92) = j.AddCheckBox(Lookup(683923), 1, 665, j.Indent + 20) ' Xmax

            i(90) = j.AddDefaultCheckBox() 'Plot Options 
            i(301) = j.BuildHeading(Lookup(563854)) 'Label Edits 
            i(20) = j.AddControl(_ButtonType.ListBox, Lookup(619080), Lookup(559391))
            i(100) = j.AddControl(_ButtonType.ListBox, Lookup(563923), Lookup(559413))
            Select Case procedureId
                Case 415
                    i(22) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(619122))
                    i(46) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(664821))
                Case 416
                    i(22) = j.AddControl(_ButtonType.ListBox, Lookup(630876), Lookup(565555))
                    i(46) = j.AddControl(_ButtonType.ListBox, Lookup(630876), Lookup(255415))
                Case 417
                    i(22) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(683976))
                    i(46) = j.AddControl(_ButtonType.ListBox, Lookup(619101), Lookup(619179))
            End Select
            i(101) = j.AddControl(_ButtonType.ListBox, Lookup(563923), Lookup(684021))
            i(102) = j.AddControl(_ButtonType.ListBox, Lookup(684070), Lookup(684091))

            i(302) = j.BuildHeading(Lookup(564143))
            i(13) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' procedureId is limited to 415, 416 or 417 by the enclosing ElseIf, so lw1 is always set before
            ' AddStandardRow uses it.
            Dim lw1 As Integer
            Select Case procedureId
                Case 415
                    lw1 = 2402
                Case 416
                    lw1 = 2403
                Case 417
                    lw1 = 2404
            End Select
            ' The row helper's first argument comes from lw1; for example, procedureId 416 gives
            ' lw1 = 2403.
            LabelLayout.AddStandardRow(lw1, i, j, 150)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            ' Codes 416 and 417 share SetBounds(160, 60), while 415 uses SetBounds(180, 60).
            Select Case procedureId
                Case 415
                    j.SetBounds(180, 60)
                Case 416
                    j.SetBounds(160, 60)
                Case 417
                    j.SetBounds(160, 60)
            End Select
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(559391))
            i(105) = j.AddControl(_ButtonType.ListBox, Lookup(564426), Lookup(559413))
            ' For each code, the second Lookup of slots 106 and 107 matches that of slots 22 and
            ' 46; for 416 both pairs use Lookup(565555) and Lookup(255415).
            Select Case procedureId
                Case 415
                    i(106) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(619122))
                    i(107) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(664821))
                Case 416
                    i(106) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(565555))
                    i(107) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(255415))
                Case 417
                    i(106) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(683976))
                    i(107) = j.AddControl(_ButtonType.ListBox, Lookup(564405), Lookup(619179))

            End Select
            i(108) = j.AddControl(_ButtonType.ListBox, Lookup(564426), Lookup(684116))
            i(109) = j.AddControl(_ButtonType.ListBox, Lookup(564534), Lookup(684091))

            i(19) = j.BuildHeading(Lookup(564588))
            ' Nine combo boxes are added between this PushState and the PopState below, after
            ' SetBounds(130, 140).
            j.PushState()
            j.SetBounds(130, 140)
            i(157) = j.AddControl(_ButtonType.ComboBox2, Lookup(564890), Lookup(559391))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(600489), Lookup(559413))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(684141), Lookup(684164))
            i(165) = j.AddControl(_ButtonType.ComboBox2, Lookup(684183), Lookup(684206))

            i(160) = j.AddControl(_ButtonType.ComboBox2, Lookup(684219), Lookup(684242))
            i(161) = j.AddControl(_ButtonType.ComboBox2, Lookup(684269), Lookup(684292))
            ' Slot 166 is the only combo box in this group added between Deactivate and Activate.
            j.Deactivate()
            i(166) = j.AddControl(_ButtonType.ComboBox2, Lookup(684329), Lookup(684352))
            j.Activate()

            i(154) = j.AddControl(_ButtonType.ComboBox2, Lookup(684389), Lookup(684412))
            i(163) = j.AddControl(_ButtonType.ComboBox2, Lookup(684417), Lookup(684440))
            j.PopState()

            ' After SetRange(350, 45, 140), code 415 adds five combo boxes and 416 and 417 add
            ' four each, so slot 159 is filled only for 415.
            j.SetRange(350, 45, 140)
            Select Case procedureId
                Case 415
                    i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(586910), Lookup(94125))
                    i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(587033), Lookup(94132))
                    i(156) = j.AddControl(_ButtonType.ComboBox2, Lookup(684445), Lookup(586958))
                    i(158) = j.AddControl(_ButtonType.ComboBox2, Lookup(684470), Lookup(586990))
                    i(159) = j.AddControl(_ButtonType.ComboBox2, Lookup(684495), Lookup(587024))

                Case 416
                    i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(684522), Lookup(684545))
                    i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(684552), Lookup(684575))
                    i(156) = j.AddControl(_ButtonType.ComboBox2, Lookup(684582), Lookup(586958))
                    i(158) = j.AddControl(_ButtonType.ComboBox2, Lookup(684607), Lookup(631309))
                Case 417
                    i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(684630), Lookup(652231))
                    i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(684655), Lookup(653175))
                    i(156) = j.AddControl(_ButtonType.ComboBox2, Lookup(684680), Lookup(586958))
                    i(158) = j.AddControl(_ButtonType.ComboBox2, Lookup(684705), Lookup(684732))
            End Select
            ' Slots 178 and 162 are added last for all three codes, after the per-code combo
            ' boxes.
            i(178) = j.AddControl(_ButtonType.ComboBox2, Lookup(619525), Lookup(619194))


            i(162) = j.AddControl(_ButtonType.ComboBox2, Lookup(616326), Lookup(616351))


        ElseIf procedureId = 254 Then

            ' This branch uses lastIndex = 303 because slot 302 is its highest.
            title = Lookup(596287)
            lastIndex = 303
            ReDim i(lastIndex)

            ' The first row here uses BuildRow(6, 990, ..., 160) after j.Add(198, 270, True).
            j.Add(198, 270, True)
            i(1) = j.BuildRow(6, 990, j.NormalizeSelection(Lookup(684741), ""), 160)

            i(302) = j.BuildHeading(Lookup(229646))

            i(5) = j.AddControl(_ButtonType.ListBox, Lookup(684856), Lookup(596462), 150)

            i(38) = j.BuildHeading(Lookup(559349))
            ' Two headings, slots 38 and 39, are added back to back; branch 255 does the same with
            ' the same two Lookup keys.
            i(39) = j.BuildHeading(Lookup(301646))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(7) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(585577), 1286, 2751) 'Power 

            i(6) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 311, 1029) 'Alpha

            i(293) = j.BuildHeading(Lookup(315051)) 'Sample Size

            i(4) = j.AddRangeInput(_RangeType.N_GE2, Lookup(255454), Lookup(327082), 993, 1027)

            i(8) = j.AddRangeInput(_RangeType.N_GE2, Lookup(684877), Lookup(1982), 992, 2091)

            i(294) = j.BuildHeading(Lookup(559948)) 'Study Information

            ' Slots 2 and 3 share _RangeType.Corr_GTNeg1_LT1 and the integer 341, and differ in
            ' their Lookup keys and their last integer.
            i(2) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(684938), Lookup(1976), 341, 2089)

            i(3) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(684997), Lookup(647975), 341, 2090)
            j.Add(90, 60)
            i(296) = j.BuildHeading(Lookup(563484)) 'Text Outputs

            ' Branches 254 and 255 use Lookup(565304) for their first Text Outputs check box,
            ' where the other branches use Lookup(563541).
            i(11) = j.AddCheckBox(Lookup(565304), 1, 1032, Lookup(611309))
            i(161) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(47) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(599391))
            j.Deactivate()
            i(46) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, i, j)

            'Plot Options 
            i(90) = j.AddDefaultCheckBox()

            i(300) = j.BuildHeading(Lookup(563854)) 'Label Edits 

            i(20) = j.AddControl(_ButtonType.ListBox, Lookup(602259), Lookup(595603)) 'Show Graph Title 
            i(22) = j.AddControl(_ButtonType.ListBox, Lookup(564089), Lookup(685056)) 'Show Subtitle 

            i(301) = j.BuildHeading(Lookup(564143))
            i(13) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' AddStandardRow gets 991 and no ControlIds in this branch.
            LabelLayout.AddStandardRow(991, i, j, 150)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            j.SetBounds(90, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(595758), Lookup(595603)) 'Show Graph Title 
            i(19) = j.BuildHeading(Lookup(564588))
            j.PushState()

            ' The four combo boxes between PushState and PopState use SetBounds(110, 140); the
            ' three after SetRange(325, 115, 140) end the branch.
            j.SetBounds(110, 140)
            i(150) = j.AddControl(_ButtonType.ComboBox2, Lookup(685081), Lookup(564702))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(600408), Lookup(255454))
            i(156) = j.AddControl(_ButtonType.ComboBox2, Lookup(685112), Lookup(685133))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(619228), Lookup(559413))
            j.PopState()

            j.SetRange(325, 115, 140)
            i(157) = j.AddControl(_ButtonType.ComboBox2, Lookup(564890), Lookup(559391))
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(685158), Lookup(685183))
            i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(685218), Lookup(685243))

        ElseIf procedureId = 255 Then
            ' lastIndex = 309 because slot 309, the last sub-heading, is the highest used.
            title = Lookup(596287)
            lastIndex = 309
            ReDim i(lastIndex)

            j.Add(229, 270, True)
            ' The first row here uses BuildRow(4, 999, ..., 170) after j.Add(229, 270, True).
            i(1) = j.BuildRow(4, 999, j.NormalizeSelection(Lookup(685278), ""), 170)

            i(302) = j.BuildHeading(Lookup(229646))

            i(7) = j.AddControl(_ButtonType.ListBox, Lookup(685363), Lookup(685384), 150)

            i(38) = j.BuildHeading(Lookup(559349))
            i(39) = j.BuildHeading(Lookup(301646))
            i(292) = j.BuildHeading(Lookup(559360)) 'Events

            i(10) = j.AddRangeInput(_RangeType.Power, Lookup(559391), Lookup(559404), 1286, 2747) 'Power 

            i(9) = j.AddRangeInput(_RangeType.Alpha, Lookup(559413), Lookup(559426), 311, 1029) 'Alpha

            i(293) = j.BuildHeading(Lookup(315051)) 'Sample Size
            i(305) = j.BuildSubHeading(Lookup(685441))

            i(6) = j.AddRangeInput(_RangeType.NGroup2, Lookup(685452), Lookup(2002), 1003, 2097)

            i(5) = j.AddRangeInput(_RangeType.N_GE2, Lookup(685505), Lookup(1982), 992, 2096)

            i(306) = j.BuildSubHeading(Lookup(685558))

            ' These two BuildPowerLabel calls fill slots 12 and 11, so those slot numbers are
            ' already taken before Text Outputs.
            i(12) = j.BuildPowerLabel(_RangeType.N_GE2_N1, Lookup(685569), Lookup(685594), Lookup(319997), 1)

            i(11) = j.BuildPowerLabel(_RangeType.N_GE2_K1, Lookup(685647), Lookup(685672), Lookup(330300), 1)

            i(294) = j.BuildHeading(Lookup(559948)) 'Study Information

            i(307) = j.BuildSubHeading(Lookup(685725))

            i(2) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(685772), Lookup(1976), 1000, 2093)

            i(308) = j.BuildSubHeading(Lookup(685833))

            ' This BuildPowerLabel call passes 2 as its last argument and fills slot 3, between
            ' the slot 308 sub-heading and the slot 4 input.
            i(3) = j.BuildPowerLabel(_RangeType.Corr_GTNeg1_LT1_CA1, Lookup(685880), Lookup(685907), Lookup(2766), 2)
            i(4) = j.AddRangeInput(_RangeType.Corr_GTNeg1_LT1, Lookup(685976), Lookup(647975), 1002, 2094)

            i(309) = j.BuildSubHeading(Lookup(232574))

            i(8) = j.AddRangeInput(_RangeType.Corr_LT_P5, Lookup(686045), Lookup(1976), 1006, 2098)

            j.Add(120, 60)

            i(296) = j.BuildHeading(Lookup(563484)) 'Text Outputs

            ' Slot 11 already holds a power label from above, so the first Text Outputs check box
            ' goes to slot 115; storing it in slot 11 would overwrite that label.
            i(115) = j.AddCheckBox(Lookup(565304), 1, 1032, Lookup(605624))
            i(179) = j.AddCheckBox(Lookup(563607), 1, 2104, j.Indent + 20) 'Edit Title 
            i(47) = j.AddCheckBox(Lookup(563638), 1, 1450, j.Indent + 20) 'Edit Subtitle
            i(28) = j.AddCheckBox(Lookup(563712), 1, 1483, Lookup(605755))
            j.Deactivate()
            i(112) = j.AddControl(_ButtonType.ComboBox2, Lookup(599402), "", 0, 205) ' Report Precision
            j.Activate()

            LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, i, j)

            'Plot Options 
            i(90) = j.AddDefaultCheckBox()

            i(300) = j.BuildHeading(Lookup(563854)) 'Label Edits 

            i(20) = j.AddControl(_ButtonType.ListBox, Lookup(605911), Lookup(595603)) 'Show Graph Title 
            i(22) = j.AddControl(_ButtonType.ListBox, Lookup(565343), Lookup(686108))

            i(301) = j.BuildHeading(Lookup(564143))
            i(13) = j.AddControl(_ButtonType.TextBox2, Lookup(564164), Lookup(564175), 510, 0, 80)

            ' Only Slot12 is set on rowIds3, to 118, before it is passed with 1007 to
            ' AddStandardRow.
            With rowIds3
                .Slot12 = 118
            End With
            LabelLayout.AddStandardRow(1007, rowIds3, i, j, 150)

            j.Add(170, 150)
            i(18) = j.BuildHeading(Lookup(564322))
            j.SetBounds(90, 60)
            i(21) = j.AddControl(_ButtonType.ListBox, Lookup(595758), Lookup(595603)) 'Show Graph Title 
            i(19) = j.BuildHeading(Lookup(564588))
            j.PushState()

            ' The four combo boxes between PushState and PopState use SetBounds(100, 140), and
            ' after SetRange(325, 50, 140) four more follow, ending with slot 123.
            j.SetBounds(100, 140)
            i(154) = j.AddControl(_ButtonType.ComboBox2, Lookup(686145), Lookup(686166))
            i(153) = j.AddControl(_ButtonType.ComboBox2, Lookup(619249), Lookup(686195))
            i(155) = j.AddControl(_ButtonType.ComboBox2, Lookup(619228), Lookup(559413))
            i(157) = j.AddControl(_ButtonType.ComboBox2, Lookup(619203), Lookup(559391))
            j.PopState()

            j.SetRange(325, 50, 140)
            i(150) = j.AddControl(_ButtonType.ComboBox2, Lookup(686224), Lookup(686251))
            i(151) = j.AddControl(_ButtonType.ComboBox2, Lookup(686260), Lookup(686289))
            i(152) = j.AddControl(_ButtonType.ComboBox2, Lookup(686300), Lookup(686329))

            i(123) = j.AddControl(_ButtonType.ComboBox2, Lookup(686340), Lookup(686367))

        End If

    End Sub
End Module
