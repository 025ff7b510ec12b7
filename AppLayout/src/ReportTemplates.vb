Imports PASS_15

''' <summary>
''' The module holds no fields. LoadFormLayout keeps all of its working values in locals and ByRef
''' arguments, so one call does not affect the next through module state.
''' </summary>
Module ReportTemplates

    ''' <summary>
    ''' Fills the layout for one procedure id. Cntl is ByRef because the ReDim in each case replaces
    ''' the array object; if it were passed ByVal, the caller would keep its old array. PageName and
    ''' CntlCount are outputs as well. Panel is ByRef so its changes reach the caller whether
    ''' PanelState is a class or a structure. There is no Case Else, so an id other than 128, 141,
    ''' 140, 139 or 324 leaves PageName, CntlCount, Cntl and Panel as the caller passed them.
    ''' </summary>
    Public Sub LoadFormLayout(ByRef id As Integer, ByRef PageName As String, ByRef CntlCount As Integer, ByRef Cntl() As String, ByRef Panel As LabelLayout.PanelState)
        ' Text is assigned only in cases 140 and 139 and is read only there. In cases 128, 141 and
        ' 324 it stays Nothing and nothing reads it.
        Dim Text As String
        ' In VB.NET the trailing As String applies to every name in the list, so all five Parts
        ' are Strings. Each assignment overwrites the previous value.
        Dim Part1, Part2, Part3, Part4, Part5 As String

        ' id is ByRef, yet no branch assigns it, so the caller gets its value back unchanged. Each
        ' Case runs its own ReDim, so entries from two layouts are never mixed within one call.
        Select Case id
            Case 128
                ' The page name is a plain resource lookup. Unlike the row text in Cntl(1), it is
                ' not passed through NormalizeSelection.
                PageName = ResourceStrings.Lookup(596287)

                ' CntlCount goes back to the caller as the array's upper bound, not as the number
                ' of filled slots. Indices that this method does not assign stay Nothing unless
                ' LoadEntryValues or AddStandardRow, which both receive Cntl, fill them.
                CntlCount = 303

                ' ReDim without Preserve drops any earlier contents and creates indices 0 through
                ' CntlCount, so 303 gives 304 slots. Every Cntl(n) assigned in this case must have
                ' n <= CntlCount, or the assignment throws IndexOutOfRangeException; the highest
                ' index used here is 301. Slots never assigned, including 0, stay Nothing.
                ReDim Cntl(CntlCount)

                ' Panel.Add is the first Panel call in every branch. Cases 128 and 324 pass three
                ' arguments ending in True. Cases 141, 140 and 139 insert a negative third
                ' argument (-1, -3 and -2), so Add accepts both forms.
                Panel.Add(218, 270, True)
                ' Cntl indices do not follow the order of placement: 3 is set before 2, and
                ' headings sit at 292 and up. Some indices mean the same item in every case, such
                ' as headings 38, 39, 292 and 293 and the default check box at 90. Others do not:
                ' the Power range is Cntl(3) here and in case 324 but Cntl(9) in cases 141, 140
                ' and 139, and Cntl(164) is a check box here but a combo box in case 141. Check
                ' the index against this case before reusing it.
                Cntl(1) = Panel.BuildRow(3, 2041, Panel.NormalizeSelection(ResourceStrings.Lookup(710096), ""), 215)

                Cntl(38) = Panel.BuildHeading(ResourceStrings.Lookup(559349))
                Cntl(39) = Panel.BuildHeading(ResourceStrings.Lookup(301646))
                Cntl(292) = Panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' The Power and Alpha ranges pass the same labels and the same numbers, 1286, 2747
                ' and 311, 1029, in all five cases. Only the index changes: 3 and 2 here and in
                ' case 324, 9 and 8 in the other three.
                Cntl(3) = Panel.AddRange(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Cntl(2) = Panel.AddRange(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Cntl(293) = Panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' Cntl(6) is an AtLeastOne range here, an NGroup range in cases 140 and 139, and a
                ' Corr_GE0 range in case 324. Code that reads Cntl(6) must know which id built the
                ' array.
                Cntl(6) = Panel.AddRange(Enums._RangeType.AtLeastOne, ResourceStrings.Lookup(647676), ResourceStrings.Lookup(710195), 309, 1027)
                ' This Int_1to100 range is found only in this case. Cntl(7) is a list box in cases
                ' 141, 140 and 139 and an SD range in case 324.
                Cntl(7) = Panel.AddRange(Enums._RangeType.Int_1to100, ResourceStrings.Lookup(710228), ResourceStrings.Lookup(710287), 2037, 3393)
                Cntl(294) = Panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' The two Corr_GE0 ranges share 494 and differ only in their last number, 1323
                ' then 1324. Case 141 follows the same pattern with 1374 and 1375 for its two
                ' Prop01 ranges.
                Cntl(4) = Panel.AddRange(Enums._RangeType.Corr_GE0, ResourceStrings.Lookup(710310), ResourceStrings.Lookup(37075), 494, 1323)
                Cntl(5) = Panel.AddRange(Enums._RangeType.Corr_GE0, ResourceStrings.Lookup(710371), ResourceStrings.Lookup(647975), 494, 1324)

                ' Panel.Add(90, 60) comes before heading 296 here and in cases 141 and 324. Cases
                ' 140 and 139 use 120 and 130 as the first number, with the same 60.
                Panel.Add(90, 60)
                Cntl(296) = Panel.BuildHeading(ResourceStrings.Lookup(563484))

                ' These four check boxes pass the same labels and numbers as case 324, at the same
                ' indices. The fourth argument is a looked-up string on the first and last boxes
                ' and the number Panel.Indent + 20 on the middle two, so AddCheckBox takes either
                ' form in that position.
                Cntl(11) = Panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(674563))
                ' Panel.Indent is read when this line runs, so it reflects every Panel call made
                ' before it in the branch. The next line repeats the same expression and reads the
                ' property again.
                Cntl(164) = Panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Panel.Indent + 20)
                Cntl(47) = Panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Panel.Indent + 20)
                Cntl(28) = Panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                ' The combo box between this call and the Activate two lines down is the only
                ' control added in that state. Keep the three lines together.
                Panel.Deactivate()
                ' Cases 141, 140 and 139 add this same combo box, with the empty third argument
                ' and 0, 205, at Cntl(179). Case 324 puts a linked combo box at Cntl(46) instead,
                ' whose last argument is also 205.
                Cntl(46) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                Panel.Activate()

                ' LoadEntryValues gets Cntl as it is filled so far. Entries assigned after this
                ' call (90 onwards) are still Nothing when it runs, so moving an assignment across
                ' this line changes what it sees.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, Cntl, Panel)

                ' In every case Cntl(90) is filled by AddDefaultCheckBox just before heading 300
                ' is built.
                Cntl(90) = Panel.AddDefaultCheckBox()
                Cntl(300) = Panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' Cntl(20) is a list box here, a check box in cases 141, 140 and 139, and a list
                ' control in case 324. Cntl(22) is a text box in those three shared-page cases.
                Cntl(20) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(602259), ResourceStrings.Lookup(595603))
                Cntl(22) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(685056))

                Cntl(301) = Panel.BuildHeading(ResourceStrings.Lookup(564143))
                ' The text box with 510, 0, 80 sits at Cntl(13) here and in case 324, where
                ' AddTextControl inserts 1034 before those numbers. It sits at Cntl(22) in cases
                ' 141, 140 and 139.
                Cntl(13) = Panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' AddStandardRow receives the whole Cntl array together with Panel, after every
                ' entry above has been assigned. Its first number follows BuildRow's second: 2041
                ' for Cntl(1), then 2042 here. Case 324 does the same with 2096 and 2097.
                LabelLayout.AddStandardRow(2042, Cntl, Panel, 160)

                ' Case 141 makes this same Add(170, 160) call twice: once before heading 298 and
                ' again before heading 18.
                Panel.Add(170, 160)

                Cntl(18) = Panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' This SetBounds is not inside a PushState and PopState pair. Case 141 repeats it
                ' in the same place. Cases 140 and 139 go from heading 18 straight to their list
                ' boxes without one.
                Panel.SetBounds(90, 60)

                ' Case 141 uses the same label and text, 595758 with 595603, for its list box at
                ' Cntl(47) instead of Cntl(21).
                Cntl(21) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                Cntl(19) = Panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' This PushState is matched by the PopState before SetRange. The combo boxes
                ' between them are added after SetBounds(115, 140). Adding a Push or Pop on only
                ' one side unbalances the pair.
                Panel.PushState()

                Panel.SetBounds(115, 140)

                ' Cntl(150) is the first of the four combo boxes inside the state pair. The two
                ' linked ones after it pass 1132 last. Every AddLinkedControl in the file passes
                ' 1132 in that position except the Cntl(46) call in case 324, which passes 1121.
                Cntl(150) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(710442), ResourceStrings.Lookup(564702))

                ' The two linked combo boxes differ in the number before 1132: 1506 and 2032 here,
                ' and 1951 and 1950 for Cntl(151) and Cntl(152) after SetRange.
                Cntl(153) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(710473), ResourceStrings.Lookup(319997), 1506, 1132)
                Cntl(154) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(710500), ResourceStrings.Lookup(330300), 2032, 1132)
                ' Label 564861 with text 559413 moves between indices: it is Cntl(155) here and in
                ' case 139, and Cntl(153) in cases 141 and 140.
                Cntl(155) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))

                Panel.PopState()
                ' Case 141 passes 325, 80 here and cases 140 and 139 pass 300, 80. A change to one
                ' case does not reach the others.
                Panel.SetRange(325, 110, 140)

                ' Label 564890 with text 559391 moves the same way: Cntl(157) here and in case
                ' 140, Cntl(156) in case 141, Cntl(159) in case 139.
                Cntl(157) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

                ' These two linked combo boxes are added after PopState and SetRange, so they sit
                ' outside the pair.
                Cntl(151) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(710533), ResourceStrings.Lookup(601623), 1951, 1132)
                Cntl(152) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(710566), ResourceStrings.Lookup(601635), 1950, 1132)

            ' Cases 141, 140 and 139 share the page name 710599. Cases 128 and 324 share 596287.
            Case 141
                PageName = ResourceStrings.Lookup(710599)

                ' The highest index assigned in this case is Cntl(310), equal to CntlCount, so a
                ' new control needs a larger count or a free index below 310.
                CntlCount = 310

                ReDim Cntl(CntlCount)

                ' The first number of the opening Add differs in every case: 218, 179, 190, 150
                ' and 210. The 270 and the trailing True repeat throughout.
                Panel.Add(179, 270, -1, True)

                ' BuildRow's first two numbers change per case: 3 and 2041, 6 and 579, 4 and 2000,
                ' 4 and 1852, and 1 and 2096. Here the row text is a single resource entry passed
                ' through NormalizeSelection. Cases 140 and 139 pass a joined Text instead.
                Cntl(1) = Panel.BuildRow(6, 579, Panel.NormalizeSelection(ResourceStrings.Lookup(710726), ""), 150)

                ' These two labels are added only in this case. They share 550, and their next
                ' numbers, -3 and 17, differ by 20, so moving one without the other changes that
                ' gap.
                Cntl(42) = Panel.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
                Cntl(43) = Panel.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)

                Cntl(295) = Panel.BuildHeading(ResourceStrings.Lookup(229646))

                ' Cases 141, 140 and 139 all place this list box at Cntl(7) with fourth argument
                ' 100. Cntl(10) as a list box is found only here: case 140 uses Cntl(10) for a
                ' check box and case 139 uses it for an SD range.
                Cntl(7) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(710849), ResourceStrings.Lookup(596462), 100)
                Cntl(10) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(710870), ResourceStrings.Lookup(710891), 155)

                Cntl(38) = Panel.BuildHeading(ResourceStrings.Lookup(559349))
                Cntl(39) = Panel.BuildHeading(ResourceStrings.Lookup(301646))
                Cntl(292) = Panel.BuildHeading(ResourceStrings.Lookup(559360))
                Cntl(9) = Panel.AddRange(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Cntl(8) = Panel.AddRange(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Cntl(293) = Panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' The N_GE4 range sits at Cntl(4) here. Case 324 also adds an N_GE4 range, at
                ' Cntl(9), with its own labels and the numbers 2098 and 2141.
                Cntl(4) = Panel.AddRange(Enums._RangeType.N_GE4, ResourceStrings.Lookup(615740), ResourceStrings.Lookup(710942), 309, 1440)

                Cntl(294) = Panel.BuildHeading(ResourceStrings.Lookup(559948))
                ' The tool button's index and kind change per case: Survival at Cntl(173) here,
                ' OddsRatio at Cntl(173) in case 140, StdDev at Cntl(13) in case 139, and StdDev
                ' at Cntl(10) in case 324.
                Cntl(173) = Panel.AddToolButton(Enums._ToolButton.Survival)

                ' Both Prop01 ranges share 346, and their last numbers are consecutive, 1374 and
                ' 1375.
                Cntl(2) = Panel.AddRange(Enums._RangeType.Prop01, ResourceStrings.Lookup(710977), ResourceStrings.Lookup(37082), 346, 1374)
                Cntl(3) = Panel.AddRange(Enums._RangeType.Prop01, ResourceStrings.Lookup(711034), ResourceStrings.Lookup(585884), 346, 1375)

                ' From this heading through Cntl(165), the block is identical in cases 141, 140
                ' and 139. Editing one copy does not change the others.
                Cntl(310) = Panel.BuildHeading(ResourceStrings.Lookup(711091))

                Cntl(162) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711116), ResourceStrings.Lookup(562149), 100)
                ' The same concatenated list text is built again in cases 140 and 139.
                Cntl(163) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(711137), ResourceStrings.Lookup(711158) & Panel.NormalizeSelection(ResourceStrings.Lookup(711197), ""), 155)

                ' The six combo boxes at 169, 168, 170, 171, 178 and 177 repeat with identical
                ' arguments, in this same order, in cases 140 and 139. The order is not numeric,
                ' so sorting them changes placement.
                Cntl(169) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711280), ResourceStrings.Lookup(711307), 100)
                Cntl(168) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711348), ResourceStrings.Lookup(711369), 100)
                Cntl(170) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711388), ResourceStrings.Lookup(595685))

                Cntl(171) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711435), ResourceStrings.Lookup(711454))
                Cntl(178) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711481), ResourceStrings.Lookup(711500))
                Cntl(177) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711535), ResourceStrings.Lookup(711554))

                ' Panel.Add(275, 100) comes before heading 302 in all three shared-page cases.
                Panel.Add(275, 100)

                Cntl(302) = Panel.BuildHeading(ResourceStrings.Lookup(711589))

                Cntl(172) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711626), ResourceStrings.Lookup(711651))
                Cntl(303) = Panel.BuildHeading(ResourceStrings.Lookup(711736))

                ' SetBounds(142, 200) comes just before the combo boxes 161, 164 and 165. No
                ' PushState precedes it, and the next Panel call is Add(90, 60) before heading
                ' 296.
                Panel.SetBounds(142, 200)

                Cntl(161) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711755), ResourceStrings.Lookup(711800))
                Cntl(164) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711845), ResourceStrings.Lookup(711882))
                Cntl(165) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711915), ResourceStrings.Lookup(711946))

                Panel.Add(90, 60)
                Cntl(296) = Panel.BuildHeading(ResourceStrings.Lookup(563484))
                ' This differs from case 128's first check box: label 563541 instead of 565304,
                ' and index 180 instead of 11. Its fourth string is 711979 here and 712313 in
                ' cases 140 and 139.
                Cntl(180) = Panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(711979))
                Cntl(196) = Panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Panel.Indent + 20)
                Cntl(20) = Panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Panel.Indent + 20)
                ' Cntl(181) passes no fourth argument, unlike its neighbours. Cases 140 and 139
                ' add it the same way.
                Cntl(181) = Panel.AddCheckBox(ResourceStrings.Lookup(602234), 1, 1449)
                Cntl(28) = Panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(711996))

                ' Same bracket as case 128: Deactivate, one combo box, Activate.
                Panel.Deactivate()

                Cntl(179) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                Panel.Activate()

                Cntl(90) = Panel.AddDefaultCheckBox()
                Cntl(300) = Panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' The list boxes at 166 and 174 share label 565343 and differ only in text. Case
                ' 140 keeps that pairing with label 586836. Cntl(187) is found only in this case.
                Cntl(46) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712009), ResourceStrings.Lookup(595603))
                Cntl(166) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(615465))
                Cntl(174) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(565343), ResourceStrings.Lookup(595685))
                Cntl(175) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(599572), ResourceStrings.Lookup(711454))
                Cntl(176) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(712030))
                Cntl(187) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563944), ResourceStrings.Lookup(599593))

                Cntl(301) = Panel.BuildHeading(ResourceStrings.Lookup(564143))

                Cntl(22) = Panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' A Dim inside a Case block is scoped to that block, which is why cases 140 and
                ' 139 can declare Cntl_Ids again. Only Slot12, Slot50 and Slot51 are set. None of
                ' the numbers 21, 13 or 14 is used as a Cntl index elsewhere in this case.
                Dim Cntl_Ids As LabelLayout.ControlIds
                Cntl_Ids.Slot12 = 21
                Cntl_Ids.Slot50 = 13
                Cntl_Ids.Slot51 = 14

                ' AddWideRow is used only here. Cases 140 and 139 call AddRowWithOptions with
                ' their ControlIds at the same point. Like AddStandardRow, it receives Cntl and
                ' Panel after every entry above has been assigned.
                LabelLayout.AddWideRow(580, Cntl_Ids, Cntl, Panel, 170)

                Panel.Add(170, 160)

                Cntl(298) = Panel.BuildHeading(ResourceStrings.Lookup(564198))

                ' The Cntl(195) check box passes 1 and 1033 and no fourth argument. The same line
                ' recurs in cases 140 and 139, just before the scatter plot button at Cntl(50).
                Cntl(195) = Panel.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)

                Cntl(50) = Panel.GsScatterPlotButton()

                ' Only Cntl(51) is added between Deactivate and Activate. The same three lines
                ' appear in cases 140 and 139.
                Panel.Deactivate()
                Cntl(51) = Panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                Panel.Activate()

                Panel.Add(170, 160)

                ' Heading 18 follows the second Add(170, 160) and is followed by SetBounds(90,
                ' 60). This matches case 128's order.
                Cntl(18) = Panel.BuildHeading(ResourceStrings.Lookup(564322))

                Panel.SetBounds(90, 60)

                ' Here Cntl(47) is a list box. In cases 128 and 324, Cntl(47) is a check box.
                Cntl(47) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(595603))

                Cntl(19) = Panel.BuildHeading(ResourceStrings.Lookup(564588))
                ' Paired with the PopState before SetRange(325, 80, 140); keep both ends around
                ' the four combo boxes.
                Panel.PushState()

                Panel.SetBounds(115, 140)

                ' Inside the pair this case adds four plain combo boxes with AddControl. Case 128
                ' uses two linked ones among its four.
                Cntl(155) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712053), ResourceStrings.Lookup(255454))
                Cntl(157) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(600429), ResourceStrings.Lookup(599593))
                Cntl(153) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Cntl(156) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

                Panel.PopState()
                ' Within this heading's group, only the three combo boxes 150 to 152 are added
                ' after the pair.
                Panel.SetRange(325, 80, 140)

                Cntl(150) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712074), ResourceStrings.Lookup(564702))
                Cntl(151) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(703383), ResourceStrings.Lookup(712111))
                Cntl(152) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(703441), ResourceStrings.Lookup(712134))

            Case 140
                PageName = ResourceStrings.Lookup(710599)

                ' The highest index assigned in this case is Cntl(343), equal to CntlCount, so
                ' there is no spare slot above it.
                CntlCount = 343

                ' The bound 343 matches case 139, so the two cases that build joined row text both
                ' produce arrays of 344 slots.
                ReDim Cntl(CntlCount)

                Panel.Add(190, 270, -3, True)

                ' These five Parts are assigned in the same order, from the same entries, in case
                ' 139, so both cases build the same first Text.
                Part1 = ResourceStrings.Lookup(658285)
                Part2 = ResourceStrings.Lookup(658316)
                Part3 = ResourceStrings.Lookup(658347)
                Part4 = ResourceStrings.Lookup(658388)
                Part5 = ResourceStrings.Lookup(674895)
                ' Text is Part1 & S & Part2 & S & Part3 & S & Part4 & S & Part5, where S is the
                ' entry at 34324, so five parts give four separators. It is used once, on the
                ' BuildRow line below.
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4 & ResourceStrings.Lookup(34324) & Part5

                ' This call passes 150 as a fourth argument and 2000 as the second. Case 139 uses
                ' 1852 and leaves out the fourth argument.
                Cntl(1) = Panel.BuildRow(4, 2000, Panel.NormalizeSelection(Text, ""), 150)

                Cntl(295) = Panel.BuildHeading(ResourceStrings.Lookup(229646))

                Cntl(7) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(710849), ResourceStrings.Lookup(596462), 100)

                ' The Cntl(10) check box gets its own Deactivate and Activate pair and is the only
                ' control between them.
                Panel.Deactivate()
                Cntl(10) = Panel.AddCheckBox(ResourceStrings.Lookup(686923), 1, 1124, 350)
                Panel.Activate()

                Cntl(38) = Panel.BuildHeading(ResourceStrings.Lookup(559349))
                Cntl(39) = Panel.BuildHeading(ResourceStrings.Lookup(301646))
                Cntl(292) = Panel.BuildHeading(ResourceStrings.Lookup(559360))
                Cntl(9) = Panel.AddRange(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Cntl(8) = Panel.AddRange(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Cntl(293) = Panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' Part5 is not reassigned here. It keeps entry 674895 from above, but the
                ' four-part expression does not read it.
                Part1 = ResourceStrings.Lookup(630386)
                Part2 = ResourceStrings.Lookup(644130)
                Part3 = ResourceStrings.Lookup(644165)
                Part4 = ResourceStrings.Lookup(644202)
                ' With four parts the expression inserts three separators, giving Part1, S, Part2,
                ' S, Part3, S, Part4, where S is entry 34324.
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4

                ' The entry at 559614 is joined directly to Text, with no separator between them.
                Cntl(313) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & Text, 325)

                ' Cntl(6), Cntl(317) and Cntl(117) are NGroup ranges sharing 1794 and text entry
                ' 2002. They differ in label and last number: 3282, 1064 and 3284. The Ratio_Alloc
                ' range uses 1795, and the N_GE3 range goes back to 1794.
                Cntl(6) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                Cntl(317) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                Cntl(117) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                Cntl(118) = Panel.AddRange(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                Cntl(329) = Panel.AddRange(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                Cntl(330) = Panel.AddRange(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                ' All five Parts are overwritten with a second set of entries. The earlier Text
                ' has already been used by Cntl(313), so losing it here changes nothing.
                Part1 = ResourceStrings.Lookup(630554)
                Part2 = ResourceStrings.Lookup(630593)
                Part3 = ResourceStrings.Lookup(630622)
                Part4 = ResourceStrings.Lookup(630651)
                Part5 = ResourceStrings.Lookup(630680)
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4 & ResourceStrings.Lookup(34324) & Part5

                ' Cntl(323) opens a second group that mirrors the first: a joined list text, then
                ' NGroup, Ratio_Alloc and Percent ranges.
                Cntl(323) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & Text, 325)

                ' Cntl(320) and Cntl(321) pass exactly the same arguments as Cntl(317) and
                ' Cntl(117); only the index differs. Cntl(322) changes the Ratio_Alloc last number
                ' from 3283 to 3285.
                Cntl(320) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                Cntl(321) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                Cntl(322) = Panel.AddRange(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)

                ' This Percent range ends in 3287, where Cntl(330) ends in 3289. The second group
                ' has no N_GE3 range.
                Cntl(328) = Panel.AddRange(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                Cntl(294) = Panel.BuildHeading(ResourceStrings.Lookup(559948))

                Cntl(173) = Panel.AddToolButton(Enums._ToolButton.OddsRatio)

                ' The two Prop01 ranges pass identical numbers, 336 and 1068. Each list box after
                ' a range uses that range's label entry as its text: 712157 for Cntl(326) and
                ' 712235 for Cntl(327).
                Cntl(2) = Panel.AddRange(Enums._RangeType.Prop01, ResourceStrings.Lookup(712157), ResourceStrings.Lookup(37082), 336, 1068)

                Cntl(326) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712212), ResourceStrings.Lookup(712157), 135)

                Panel.Activate()

                Cntl(3) = Panel.AddRange(Enums._RangeType.Prop01, ResourceStrings.Lookup(712235), ResourceStrings.Lookup(611095), 336, 1068)

                Cntl(327) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712290), ResourceStrings.Lookup(712235), 135)

                Panel.Activate()

                Cntl(310) = Panel.BuildHeading(ResourceStrings.Lookup(711091))

                Cntl(162) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711116), ResourceStrings.Lookup(562149), 100)
                ' The list text is the entry at 711158 followed directly by the NormalizeSelection
                ' result. The same expression appears in cases 141 and 139.
                Cntl(163) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(711137), ResourceStrings.Lookup(711158) & Panel.NormalizeSelection(ResourceStrings.Lookup(711197), ""), 155)

                Cntl(169) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711280), ResourceStrings.Lookup(711307), 100)
                Cntl(168) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711348), ResourceStrings.Lookup(711369), 100)
                Cntl(170) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711388), ResourceStrings.Lookup(595685))
                Cntl(171) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711435), ResourceStrings.Lookup(711454))
                Cntl(178) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711481), ResourceStrings.Lookup(711500))
                Cntl(177) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711535), ResourceStrings.Lookup(711554))

                Panel.Add(275, 100)

                Cntl(302) = Panel.BuildHeading(ResourceStrings.Lookup(711589))

                Cntl(172) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711626), ResourceStrings.Lookup(711651))
                Cntl(303) = Panel.BuildHeading(ResourceStrings.Lookup(711736))

                Panel.SetBounds(142, 200)

                Cntl(161) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711755), ResourceStrings.Lookup(711800))
                Cntl(164) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711845), ResourceStrings.Lookup(711882))
                Cntl(165) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711915), ResourceStrings.Lookup(711946))

                ' Panel.Add(120, 60) precedes heading 296 here. Case 139 uses 130, and cases 128,
                ' 141 and 324 use 90.
                Panel.Add(120, 60)
                Cntl(296) = Panel.BuildHeading(ResourceStrings.Lookup(563484))

                Cntl(180) = Panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(712313))
                Cntl(196) = Panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Panel.Indent + 20)
                Cntl(20) = Panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Panel.Indent + 20)
                Cntl(181) = Panel.AddCheckBox(ResourceStrings.Lookup(602234), 1, 1449)
                Cntl(28) = Panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(711996))

                Panel.Deactivate()

                Cntl(179) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                Panel.Activate()

                Cntl(90) = Panel.AddDefaultCheckBox()
                Cntl(300) = Panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' The list boxes at 46 and 308 take as text the entries 559391 and 559413, the
                ' same entries that label the Power and Alpha ranges. Case 139 repeats both lines
                ' unchanged.
                Cntl(46) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                Cntl(308) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                Cntl(166) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(615465))
                Cntl(174) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(595685))
                Cntl(175) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(599572), ResourceStrings.Lookup(711454))
                Cntl(176) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(712030))

                ' Cntl(145) and Cntl(342) share label 630876. The list boxes at 145, 331 and 342
                ' recur with the same arguments in case 139.
                Cntl(145) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                Cntl(331) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                Cntl(342) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))

                Cntl(301) = Panel.BuildHeading(ResourceStrings.Lookup(564143))

                Cntl(22) = Panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Only Slot50 and Slot51 are set here; the numbers 56 and 57 are not used as Cntl
                ' indices elsewhere in this case.
                Dim Cntl_Ids As LabelLayout.ControlIds
                Cntl_Ids.Slot50 = 56
                Cntl_Ids.Slot51 = 57

                ' Case 139 makes the same call with 1858 in place of 578 and the same slots, width
                ' and style.
                LabelLayout.AddRowWithOptions(578, Cntl_Ids, Cntl, Panel, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                Panel.Add(170, 160)

                Cntl(298) = Panel.BuildHeading(ResourceStrings.Lookup(564198))

                Cntl(195) = Panel.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)
                Cntl(50) = Panel.GsScatterPlotButton()

                Panel.Deactivate()
                Cntl(51) = Panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                Panel.Activate()

                ' Before heading 18, this Panel.Add(115, 60) takes the place of case 141's
                ' Add(170, 160) followed by SetBounds(90, 60).
                Panel.Add(115, 60)

                Cntl(18) = Panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' Cntl(47) and Cntl(311) share label 564405. Cntl(343) is the highest index here,
                ' so it fills the last slot the ReDim created.
                Cntl(47) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                Cntl(343) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                Cntl(311) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(615465))
                Cntl(339) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                Cntl(340) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))

                Cntl(19) = Panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' Paired with the PopState before SetRange(300, 80, 140). Here the bounds are 70
                ' and 140, not the 115 and 140 used in cases 128 and 141.
                Panel.PushState()
                Panel.SetBounds(70, 140)

                ' Five combo boxes sit inside this pair, against four in cases 128 and 141. The
                ' indices 336, 337 and 338 appear only in cases 140 and 139.
                Cntl(336) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                Cntl(155) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                Cntl(156) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                Cntl(337) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                Cntl(338) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))

                Panel.PopState()
                Panel.SetRange(300, 80, 140)

                ' Combo boxes 153 and 157 are added after the pair here. Case 139 moves the 153
                ' content to Cntl(155) inside its pair and the 157 content to Cntl(159).
                Cntl(153) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))
                Cntl(157) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

                Cntl(150) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712330), ResourceStrings.Lookup(564702))
                Cntl(151) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(586910), ResourceStrings.Lookup(94125))
                Cntl(152) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(587033), ResourceStrings.Lookup(94132))

            Case 139
                PageName = ResourceStrings.Lookup(710599)

                ' As in case 140, the highest index assigned is Cntl(343), equal to CntlCount.
                CntlCount = 343

                ReDim Cntl(CntlCount)

                ' Add(150, 270, -2, True) uses the smallest first number of the five opening Add
                ' calls.
                Panel.Add(150, 270, -2, True)

                Part1 = ResourceStrings.Lookup(658285)
                Part2 = ResourceStrings.Lookup(658316)
                Part3 = ResourceStrings.Lookup(658347)
                Part4 = ResourceStrings.Lookup(658388)
                Part5 = ResourceStrings.Lookup(674895)
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4 & ResourceStrings.Lookup(34324) & Part5

                ' Unlike the other cases, this BuildRow call has no fourth argument.
                Cntl(1) = Panel.BuildRow(4, 1852, Panel.NormalizeSelection(Text, ""))

                Cntl(295) = Panel.BuildHeading(ResourceStrings.Lookup(229646))

                ' No check box follows this list box here. Case 140 adds one at Cntl(10) in this
                ' position, while this case uses Cntl(10) for an SD range further down.
                Cntl(7) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(710849), ResourceStrings.Lookup(596462), 100)

                Cntl(38) = Panel.BuildHeading(ResourceStrings.Lookup(559349))
                Cntl(39) = Panel.BuildHeading(ResourceStrings.Lookup(301646))
                Cntl(292) = Panel.BuildHeading(ResourceStrings.Lookup(559360))
                ' From heading 38 through Cntl(328), this block repeats case 140 entry for entry.
                Cntl(9) = Panel.AddRange(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Cntl(8) = Panel.AddRange(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Cntl(293) = Panel.BuildHeading(ResourceStrings.Lookup(315051))

                Part1 = ResourceStrings.Lookup(630386)
                Part2 = ResourceStrings.Lookup(644130)
                Part3 = ResourceStrings.Lookup(644165)
                Part4 = ResourceStrings.Lookup(644202)
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4

                Cntl(313) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & Text, 325)

                Cntl(6) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                Cntl(317) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                Cntl(117) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                Cntl(118) = Panel.AddRange(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)
                Cntl(329) = Panel.AddRange(Enums._RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                Cntl(330) = Panel.AddRange(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                Part1 = ResourceStrings.Lookup(630554)
                Part2 = ResourceStrings.Lookup(630593)
                Part3 = ResourceStrings.Lookup(630622)
                Part4 = ResourceStrings.Lookup(630651)
                Part5 = ResourceStrings.Lookup(630680)
                Text = Part1 & ResourceStrings.Lookup(34324) & Part2 & ResourceStrings.Lookup(34324) & Part3 & ResourceStrings.Lookup(34324) & Part4 & ResourceStrings.Lookup(34324) & Part5

                Cntl(323) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630709), ResourceStrings.Lookup(559614) & Text, 325)

                Cntl(320) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                Cntl(321) = Panel.AddRange(Enums._RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                Cntl(322) = Panel.AddRange(Enums._RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)

                Cntl(328) = Panel.AddRange(Enums._RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                Cntl(294) = Panel.BuildHeading(ResourceStrings.Lookup(559948))

                ' The StdDev tool button passes a single argument and fills Cntl(13). Cntl(13) is
                ' a text box in cases 128 and 324.
                Cntl(13) = Panel.AddToolButton(Enums._ToolButton.StdDev)

                ' The two Unbounded ranges share 1061 but use 307 and 308. The SD range after them
                ' also uses 308, with 1062.
                Cntl(2) = Panel.AddRange(Enums._RangeType.Unbounded, ResourceStrings.Lookup(565625), ResourceStrings.Lookup(37082), 307, 1061)

                ' Each of the two list boxes that follow an Unbounded range gets its own
                ' Deactivate and Activate pair.
                Panel.Deactivate()
                ' This list box's text repeats range label 565625. Combo box Cntl(151) near the
                ' end uses the same entry as its text. Likewise, 565663 links Cntl(3), Cntl(327)
                ' and Cntl(152).
                Cntl(326) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712367), ResourceStrings.Lookup(565625), 135)
                Panel.Activate()

                Cntl(3) = Panel.AddRange(Enums._RangeType.Unbounded, ResourceStrings.Lookup(565663), ResourceStrings.Lookup(26057), 308, 1061)

                Panel.Deactivate()
                Cntl(327) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712390), ResourceStrings.Lookup(565663), 135)
                Panel.Activate()

                Cntl(10) = Panel.AddRange(Enums._RangeType.SD, ResourceStrings.Lookup(595939), ResourceStrings.Lookup(20279), 308, 1062)
                ' SD_S1 passes 575 and 15, unlike the 307 and 308 with 1061 or 1062 used by the
                ' other ranges in this group.
                Cntl(11) = Panel.AddRange(Enums._RangeType.SD_S1, ResourceStrings.Lookup(596067), ResourceStrings.Lookup(323875), 575, 15)

                Cntl(310) = Panel.BuildHeading(ResourceStrings.Lookup(711091))

                Cntl(162) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711116), ResourceStrings.Lookup(562149), 100)
                Cntl(163) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(711137), ResourceStrings.Lookup(711158) & Panel.NormalizeSelection(ResourceStrings.Lookup(711197), ""), 155)

                Cntl(169) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711280), ResourceStrings.Lookup(711307), 100)
                Cntl(168) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711348), ResourceStrings.Lookup(711369), 100)
                Cntl(170) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711388), ResourceStrings.Lookup(595685))
                Cntl(171) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711435), ResourceStrings.Lookup(711454))
                Cntl(178) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711481), ResourceStrings.Lookup(711500))
                Cntl(177) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711535), ResourceStrings.Lookup(711554))

                Panel.Add(275, 100)

                Cntl(302) = Panel.BuildHeading(ResourceStrings.Lookup(711589))

                Cntl(172) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711626), ResourceStrings.Lookup(711651))
                Cntl(303) = Panel.BuildHeading(ResourceStrings.Lookup(711736))

                Panel.SetBounds(142, 200)

                Cntl(161) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711755), ResourceStrings.Lookup(711800))
                Cntl(164) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711845), ResourceStrings.Lookup(711882))
                Cntl(165) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(711915), ResourceStrings.Lookup(711946))

                ' Panel.Add(130, 60) appears twice in this case, before heading 296 and again
                ' before heading 18.
                Panel.Add(130, 60)
                Cntl(296) = Panel.BuildHeading(ResourceStrings.Lookup(563484))

                Cntl(180) = Panel.AddCheckBox(ResourceStrings.Lookup(563541), 1, 1032, ResourceStrings.Lookup(712313))
                Cntl(196) = Panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Panel.Indent + 20)
                Cntl(20) = Panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Panel.Indent + 20)
                Cntl(181) = Panel.AddCheckBox(ResourceStrings.Lookup(602234), 1, 1449)
                Cntl(28) = Panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(711996))

                Panel.Deactivate()

                Cntl(179) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)

                Panel.Activate()

                Cntl(90) = Panel.AddDefaultCheckBox()
                Cntl(300) = Panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' The texts 565440 and 255415 on Cntl(166) and Cntl(309) reappear on Cntl(311) and
                ' Cntl(312) under heading 18. Case 140 uses 615465 for Cntl(166) and has no
                ' Cntl(309) or Cntl(312).
                Cntl(46) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(619080), ResourceStrings.Lookup(559391))
                Cntl(308) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563923), ResourceStrings.Lookup(559413))
                Cntl(166) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(565440))
                Cntl(309) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(255415))

                Cntl(174) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(586836), ResourceStrings.Lookup(595685))
                Cntl(175) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(599572), ResourceStrings.Lookup(711454))
                Cntl(176) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564089), ResourceStrings.Lookup(712030))

                Cntl(145) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(564499))
                Cntl(331) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(563990), ResourceStrings.Lookup(630897))
                Cntl(342) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(630876), ResourceStrings.Lookup(630930))

                Cntl(301) = Panel.BuildHeading(ResourceStrings.Lookup(564143))

                Cntl(22) = Panel.AddControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Same slot values as case 140; 56 and 57 are not used as Cntl indices elsewhere
                ' in this case.
                Dim Cntl_Ids As LabelLayout.ControlIds
                Cntl_Ids.Slot50 = 56
                Cntl_Ids.Slot51 = 57

                LabelLayout.AddRowWithOptions(1858, Cntl_Ids, Cntl, Panel, 160, LabelLayout.ControlIds.LabelStyle.Setup)

                Panel.Add(170, 160)

                Cntl(298) = Panel.BuildHeading(ResourceStrings.Lookup(564198))

                Cntl(195) = Panel.AddCheckBox(ResourceStrings.Lookup(564227), 1, 1033)
                Cntl(50) = Panel.GsScatterPlotButton()

                Panel.Deactivate()
                Cntl(51) = Panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
                Panel.Activate()

                Panel.Add(130, 60)

                Cntl(18) = Panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' Cntl(311), Cntl(312) and Cntl(339) share label 564447 here. Case 140 gives
                ' Cntl(311) label 564405 instead.
                Cntl(47) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564405), ResourceStrings.Lookup(559391))
                Cntl(343) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564426), ResourceStrings.Lookup(559413))
                Cntl(311) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(565440))
                Cntl(312) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(255415))
                Cntl(339) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564447), ResourceStrings.Lookup(564499))
                Cntl(340) = Panel.AddControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(564534), ResourceStrings.Lookup(564555))

                Cntl(19) = Panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' Same pairing and bounds as case 140. Here Cntl(155) is inside the pair, whereas
                ' case 140 places it among the other combo boxes.
                Panel.PushState()
                Panel.SetBounds(70, 140)

                ' Six combo boxes sit inside this pair, including Cntl(158), which appears only
                ' here. Cntl(157) holds 564748 with 559696 here, but 564890 with 559391 in case
                ' 140.
                Cntl(336) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564725), ResourceStrings.Lookup(13452))
                Cntl(157) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564748), ResourceStrings.Lookup(559696))
                Cntl(158) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564771), ResourceStrings.Lookup(559703))
                Cntl(337) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564794), ResourceStrings.Lookup(559710))
                Cntl(338) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564817), ResourceStrings.Lookup(564844))
                Cntl(155) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564861), ResourceStrings.Lookup(559413))

                Panel.PopState()
                Panel.SetRange(300, 80, 140)

                Cntl(159) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(564890), ResourceStrings.Lookup(559391))

                ' After the pair, 150 to 154 are plain combo boxes. The texts of 151 and 152 are
                ' the Unbounded range labels 565625 and 565663.
                Cntl(150) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712413), ResourceStrings.Lookup(564702))
                Cntl(151) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712450), ResourceStrings.Lookup(565625))
                Cntl(152) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712473), ResourceStrings.Lookup(565663))
                ' Cntl(153) and Cntl(154) use labels 657058 and 657081, which appear only in this
                ' case.
                Cntl(153) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(657058), ResourceStrings.Lookup(647565))
                Cntl(154) = Panel.AddControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(657081), ResourceStrings.Lookup(647601))

            Case 324
                PageName = ResourceStrings.Lookup(596287)

                ' The highest index assigned in this case is Cntl(308), equal to CntlCount.
                CntlCount = 308

                ReDim Cntl(CntlCount)

                ' This is the three-argument Add form, as in case 128.
                Panel.Add(210, 270, True)

                ' BuildRow's 2096 starts a run of consecutive numbers: AddStandardRow passes 2097
                ' and the N_GE4 range passes 2098. Case 128 pairs 2041 with 2042 in the same way.
                Cntl(1) = Panel.BuildRow(1, 2096, Panel.NormalizeSelection(ResourceStrings.Lookup(712496), ""), 130)
                Cntl(38) = Panel.BuildHeading(ResourceStrings.Lookup(559349))
                Cntl(39) = Panel.BuildHeading(ResourceStrings.Lookup(301646))
                Cntl(292) = Panel.BuildHeading(ResourceStrings.Lookup(559360))
                Cntl(3) = Panel.AddRange(Enums._RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                Cntl(2) = Panel.AddRange(Enums._RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)
                Cntl(293) = Panel.BuildHeading(ResourceStrings.Lookup(315051))
                ' The last numbers of the four ranges after the Alpha range run 2141, 2142, 2143
                ' and 2144 in order: N_GE4, GT0, SD and Corr_GE0.
                Cntl(9) = Panel.AddRange(Enums._RangeType.N_GE4, ResourceStrings.Lookup(712565), ResourceStrings.Lookup(712624), 2098, 2141)
                ' Cntl(306) and Cntl(308) are headings here. Cases 140 and 139 use Cntl(308) for a
                ' list box. Cntl(308) is also this case's top index, so it fills the last slot.
                Cntl(306) = Panel.BuildHeading(ResourceStrings.Lookup(631770))

                Cntl(5) = Panel.AddRange(Enums._RangeType.GT0, ResourceStrings.Lookup(712647), ResourceStrings.Lookup(324019), 511, 2142)
                Cntl(308) = Panel.BuildHeading(ResourceStrings.Lookup(712700))

                ' Case 139 calls AddToolButton with StdDev alone; this call passes four zeros as
                ' well.
                Cntl(10) = Panel.AddToolButton(Enums._ToolButton.StdDev, 0, 0, 0, 0)

                Cntl(7) = Panel.AddRange(Enums._RangeType.SD, ResourceStrings.Lookup(712791), ResourceStrings.Lookup(37089), 512, 2143)
                Cntl(6) = Panel.AddRange(Enums._RangeType.Corr_GE0, ResourceStrings.Lookup(712856), ResourceStrings.Lookup(619809), 510, 2144)

                Panel.Add(90, 60)
                Cntl(296) = Panel.BuildHeading(ResourceStrings.Lookup(563484))

                ' These four check boxes repeat case 128's with identical arguments at the same
                ' indices: 11, 164, 47 and 28.
                Cntl(11) = Panel.AddCheckBox(ResourceStrings.Lookup(565304), 1, 1032, ResourceStrings.Lookup(674563))
                Cntl(164) = Panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, Panel.Indent + 20)
                Cntl(47) = Panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, Panel.Indent + 20)
                Cntl(28) = Panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                Panel.Deactivate()

                ' This linked combo box passes an empty label, 1121 rather than 1132, and ends
                ' with "", 0, 0, 205. Case 128's combo box at the same index is added with
                ' AddControl and ends in "", 0, 205.
                Cntl(46) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, "", ResourceStrings.Lookup(20279), 371, 1121, "", 0, 0, 205)

                Panel.Activate()

                ' As in case 128, only the entries assigned above this call are filled when
                ' LoadEntryValues runs.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, Cntl, Panel)

                Cntl(90) = Panel.AddDefaultCheckBox()
                Cntl(300) = Panel.BuildHeading(ResourceStrings.Lookup(563854))

                ' The first list control passes 4 where the other four pass 3. All five share 234,
                ' and 1040 or 1042 follows.
                Cntl(20) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 4, 234, 1040)
                Cntl(29) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 3, 234, 1040)
                Cntl(22) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(601495), 3, 234, 1042)
                Cntl(30) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712921), 3, 234, 1042)
                Cntl(31) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 3, 234, 1042)

                Cntl(301) = Panel.BuildHeading(ResourceStrings.Lookup(564143))

                ' AddTextControl uses label 564143, the same entry as heading Cntl(301) just
                ' above. It passes an empty third argument and 1034 before 510, 0, 80.
                Cntl(13) = Panel.AddTextControl(Enums._ButtonType.TextBox2, ResourceStrings.Lookup(564143), "", 1034, 510, 0, 80)

                LabelLayout.AddStandardRow(2097, Cntl, Panel, 150)

                ' Before heading 18, Panel.Add(66, 50) replaces the Add(170, 160) used in cases
                ' 128 and 141.
                Panel.Add(66, 50)

                Cntl(18) = Panel.BuildHeading(ResourceStrings.Lookup(564322))

                ' All five list controls in this group pass 2, 234 and 1041.
                Cntl(21) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559391), 2, 234, 1041)
                Cntl(33) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(601495), 2, 234, 1041)
                Cntl(34) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(712921), 2, 234, 1041)
                Cntl(35) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(631309), 2, 234, 1041)
                ' Cntl(32) is added last here, although its label, 559413, came second in the
                ' previous group, at Cntl(29).
                Cntl(32) = Panel.AddListControl(Enums._ButtonType.ListBox, ResourceStrings.Lookup(559413), 2, 234, 1041)

                ' Unlike the other cases, this SetBounds has no PushState or PopState around it.
                ' Nothing after it in this case sets the bounds again.
                Panel.SetBounds(0, 120)

                Cntl(19) = Panel.BuildHeading(ResourceStrings.Lookup(564588))

                ' Each linked combo box here passes 1132 as its last argument, with a different
                ' preceding number for each.
                Cntl(150) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712938), ResourceStrings.Lookup(697572), 509, 1132)
                Cntl(151) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(13452), ResourceStrings.Lookup(319997), 508, 1132)
                ' The numbers before 1132 are 509, 508, 397, 504, 505, 506 and 395. The five
                ' labels shared with the list groups take 397, 504, 505, 506 and 395, in that
                ' order.
                Cntl(152) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(301646), 397, 1132)
                Cntl(153) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(601495), ResourceStrings.Lookup(632165), 504, 1132)
                Cntl(154) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(712921), ResourceStrings.Lookup(712953), 505, 1132)
                Cntl(155) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(631309), ResourceStrings.Lookup(631375), 506, 1132)
                Cntl(156) = Panel.AddLinkedControl(Enums._ButtonType.ComboBox2, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559349), 395, 1132)

        End Select
    End Sub

End Module
