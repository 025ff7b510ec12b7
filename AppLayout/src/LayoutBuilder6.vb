''' <summary>
''' Builds the layout for one sheet chosen by number. Only sheetId 5 is handled; any other value
''' returns with every ByRef argument left as passed. For sheet 5 it sets the title and item count
''' and resizes the caller's items array. It then adds rows to panel from top to bottom, storing
''' each returned row in a fixed slot of items, so the slot number identifies the control. All
''' labels come from StringTable.Lookup, and multi-part texts are joined with one repeated separator
''' lookup. Panel positioning depends on the order of calls to Add, SetBounds, PushState, PopState,
''' StoreState, RestoreStored and SetRange, so moving a row also moves every row after it.
''' </summary>
Module LayoutBuilder6
    ''' <summary>
    ''' Every parameter is ByRef, so the new title, itemCount, the reallocated items array and all
    ''' changes made through panel reach the caller.
    ''' </summary>
    Public Sub BuildSheet(ByRef sheetId As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        Dim text, part1, part2, part3, part4 As String
        ' Only Slot100 and Slot101 are assigned before ids is passed to AddWideRow; any other
        ' fields keep their default values.
        Dim ids As LabelLayout.ControlIds

        Select Case sheetId
            Case 5
                title = StringTable.Lookup(608139)
                itemCount = 450
                ' ReDim without Preserve discards the caller's old contents. A bound of 450 gives
                ' 451 slots, 0 through 450. The highest slot filled below is 430, and any slot not
                ' assigned here stays Nothing.
                ReDim items(itemCount)
                ' Only this first Add call passes a third argument, True; the later Add calls pass
                ' two numbers.
                panel.Add(238, 270, True)

                part1 = StringTable.Lookup(608234)
                part2 = StringTable.Lookup(596364)
                ' Lookup(34324) serves as the separator wherever parts are joined in this method:
                ' two parts here, four at the next join and three at the last.
                text = part1 + StringTable.Lookup(34324) + part2
                ' The joined text goes through NormalizeSelection before BuildRow uses it, so
                ' BuildRow gets the normalized form rather than the raw concatenation.
                items(1) = panel.BuildRow(0, 1234, panel.NormalizeSelection(text, ""), 150)
                items(40) = panel.AddLabel(StringTable.Lookup(590057), 550, -3, 0, 1)
                items(41) = panel.AddLabel(StringTable.Lookup(590080), 550, 17, 0, 1)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))

                items(292) = panel.BuildHeading(StringTable.Lookup(559360))

                ' Each AddRangeInput call takes a range type, two looked-up labels and two
                ' numbers. Rows of the same type can still differ in those numbers.
                items(9) = panel.AddRangeInput(PASS_15.Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeInput(PASS_15.Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)

                items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                part1 = StringTable.Lookup(596509)
                part2 = StringTable.Lookup(596558)
                part3 = StringTable.Lookup(596597)
                part4 = StringTable.Lookup(596638)
                ' Four parts with three separators between them. The result is appended to the
                ' Lookup(559614) prefix for the selector in slot 400.
                text = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4

                ' The selectors in slots 400 and 401 both use the same prefix and the same width
                ' of 325, and differ only in label and joined text.
                items(400) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + text, 325)
                ' Slots 406, 417 and 397 share the NGroup type, the unit label Lookup(2002) and
                ' the first number 1794. Only their labels and their second numbers (3282, 1064,
                ' 3284) differ.
                items(406) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(417) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(397) = panel.AddRangeInput(PASS_15.Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(398) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                items(429) = panel.AddRangeInput(PASS_15.Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(430) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)

                part1 = StringTable.Lookup(596762)
                part2 = StringTable.Lookup(596781)
                part3 = StringTable.Lookup(596790)
                text = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3

                items(401) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(590597), StringTable.Lookup(559614) + text, 325)
                ' Slots 422 and 428 repeat the labels and types of slots 398 and 430 but end in
                ' 3285 and 3287 instead of 3283 and 3289. The group under the second selector
                ' therefore mirrors the ratio and percent rows of the first while keeping separate
                ' slots and numbers.
                items(422) = panel.AddRangeInput(PASS_15.Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(428) = panel.AddRangeInput(PASS_15.Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)

                items(294) = panel.BuildHeading(StringTable.Lookup(559948))

                items(142) = panel.AddToolButton(PASS_15.Enums._ToolButton.Survival, 583)
                ' The InputSpreadsheet button with arguments 0 and 2909 is added three times, here
                ' and in slots 342 and 343, one under each of three headings.
                items(337) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(3) = panel.AddRangeInput(PASS_15.Enums._RangeType.HR, StringTable.Lookup(608251), StringTable.Lookup(608320), 1235, 2786)
                ' The caption for slot 2 uses the same HR range type as the input just added in
                ' slot 3.
                items(2) = panel.AddRangeCaption(PASS_15.Enums._RangeType.HR, StringTable.Lookup(608329), StringTable.Lookup(608354))

                items(302) = panel.BuildHeading(StringTable.Lookup(596887))

                items(342) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                items(4) = panel.AddRangeInput(PASS_15.Enums._RangeType.GE0_Accrual_Int, StringTable.Lookup(595205), StringTable.Lookup(20279), 339, 2765)
                items(44) = panel.AddListSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595264), 0, 2151, 2856, StringTable.Lookup(608427), 230)
                items(5) = panel.AddVariableSelector(PASS_15.Enums._ButtonType.Combo_VarSel_N_81, StringTable.Lookup(595330), StringTable.Lookup(595383), 2152, 2857)
                items(112) = panel.AddRangeInput(PASS_15.Enums._RangeType.Times_Total_Int, StringTable.Lookup(595390), StringTable.Lookup(9032), 339, 2766)

                items(145) = panel.BuildHeading(StringTable.Lookup(608436))

                items(343) = panel.AddToolButton(PASS_15.Enums._ToolButton.InputSpreadsheet, 0, 2909)

                ' All four rows use Prop_GE0_LT1. Slots 10 and 118 share the first label
                ' Lookup(608563) and differ only in the second.
                items(10) = panel.AddRangeRow(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(608563), StringTable.Lookup(608588))
                items(123) = panel.AddRangeRow(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(608621), StringTable.Lookup(608646))
                items(118) = panel.AddRangeRow(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(608563), StringTable.Lookup(592976))
                items(128) = panel.AddRangeRow(PASS_15.Enums._RangeType.Prop_GE0_LT1, StringTable.Lookup(608709), StringTable.Lookup(608734))

                panel.Add(260, 100)

                items(295) = panel.BuildHeading(StringTable.Lookup(608797))

                items(144) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(608816), StringTable.Lookup(608845))

                ' The same pair, 90 and 60, is passed to SetBounds before the selector in slot 21.
                panel.Add(90, 60)

                items(296) = panel.BuildHeading(StringTable.Lookup(563484))

                items(11) = panel.AddCheckBox(StringTable.Lookup(608928), 1, 1032, StringTable.Lookup(608995))
                ' These two checkboxes pass panel.Indent + 20 as the fourth argument, while their
                ' neighbours pass a looked-up string or nothing. The offset is 20 beyond whatever
                ' panel.Indent holds at this point.
                items(161) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(335) = panel.AddCheckBox(StringTable.Lookup(609012), 1, 1032)
                items(334) = panel.AddCheckBox(StringTable.Lookup(609069), 0, 1032)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                ' Deactivate and Activate enclose only the slot 46 control. The default checkbox
                ' in slot 90 is added after Activate.
                panel.Deactivate()

                items(46) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)

                panel.Activate()

                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                items(20) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(609124))

                items(336) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(609147), StringTable.Lookup(609168))

                items(341) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(609191), StringTable.Lookup(599593))

                items(338) = panel.BuildHeading(StringTable.Lookup(609212))

                items(305) = panel.AddButton2(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609251), StringTable.Lookup(609280), 120, 0, 140)
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton2(PASS_15.Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Unlike the other rows, AddWideRow returns nothing to a slot here. It receives
                ' the whole items array and panel as arguments, together with ids and the numbers
                ' 1428 and 200.
                ids.Slot100 = 86
                ids.Slot101 = 14
                LabelLayout.AddWideRow(1428, ids, items, panel, 200)

                ' The pair 130 and 170 is later passed to SetBounds, once inside each PushState
                ' group.
                panel.Add(130, 170)

                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(90, 60)

                items(21) = panel.AddSelector(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(609321))

                items(290) = panel.BuildHeading(StringTable.Lookup(609346))

                ' The first group runs in this order: PushState, SetBounds(130, 170), nine
                ' ComboBox2 selectors (slots 150 to 158), StoreState, PopState, SetRange(335, 110,
                ' 180), eight more selectors, then RestoreStored. StoreState comes before
                ' PopState, so it records the state left by the first nine selectors.
                panel.PushState()

                panel.SetBounds(130, 170)

                items(150) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609395), StringTable.Lookup(564702))

                items(151) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609440), StringTable.Lookup(609465))

                items(152) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609494), StringTable.Lookup(609519))

                items(153) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609540), StringTable.Lookup(600323))

                items(154) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609565), StringTable.Lookup(609588))

                items(155) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609611), StringTable.Lookup(13452))

                items(156) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609634), StringTable.Lookup(595829))

                items(157) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609661), StringTable.Lookup(559413))

                items(158) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609682), StringTable.Lookup(559391))

                panel.StoreState()

                panel.PopState()

                ' The selectors in slots 159 and 306 to 312 are added under this SetRange, after
                ' the state pushed at the start of the group has been popped.
                panel.SetRange(335, 110, 180)

                items(159) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609707), StringTable.Lookup(595264))

                items(306) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609730), StringTable.Lookup(609755))

                items(307) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609784), StringTable.Lookup(609809))

                items(308) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609838), StringTable.Lookup(609863))

                items(309) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609882), StringTable.Lookup(609907))

                items(310) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609926), StringTable.Lookup(609953))

                items(311) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(609982), StringTable.Lookup(599593))

                items(312) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610007), StringTable.Lookup(610030))

                ' RestoreStored goes back to the state that StoreState recorded, so the heading in
                ' slot 333 is placed from there.
                panel.RestoreStored()

                items(333) = panel.BuildHeading(StringTable.Lookup(610047))

                ' The second group repeats the first pattern with slots 313 to 320, but with eight
                ' selectors instead of nine. Its second labels start at Lookup(609465), the same
                ' label used by slot 151, and no StoreState or RestoreStored call surrounds it.
                panel.PushState()

                panel.SetBounds(130, 170)

                items(313) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610096), StringTable.Lookup(609465))

                items(314) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610163), StringTable.Lookup(610222))

                items(315) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610263), StringTable.Lookup(600323))

                items(316) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610308), StringTable.Lookup(609588))

                items(317) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610349), StringTable.Lookup(13452))

                items(318) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610384), StringTable.Lookup(595829))

                items(319) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610411), StringTable.Lookup(559413))

                items(320) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610440), StringTable.Lookup(559391))

                panel.PopState()

                ' Slots 321 to 328 reuse several second labels from slots 159 and 306 to 312, such
                ' as 595264, 609755, 609809, 599593 and 610030, with their own first labels.
                panel.SetRange(335, 110, 180)

                items(321) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610469), StringTable.Lookup(595264))

                items(322) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610520), StringTable.Lookup(609755))

                items(323) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610579), StringTable.Lookup(609809))

                items(324) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610638), StringTable.Lookup(610687))

                items(325) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610718), StringTable.Lookup(610767))

                items(326) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610798), StringTable.Lookup(600275))

                items(327) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610867), StringTable.Lookup(599593))

                ' This is the last row. The Select then ends, so panel stays as the SetRange call
                ' in this group and the rows after it left it.
                items(328) = panel.AddSelector(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(610912), StringTable.Lookup(610030))

        End Select
    End Sub
End Module
