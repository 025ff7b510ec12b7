' Builds the control list for one screen by taking captions from ResourceStrings.Lookup, passing
' them to builder methods on a LabelLayout.PanelState, and storing each returned string in items
' at an index fixed in the code. Call order and index order differ, so slots are filled out of
' sequence and many stay unset. The same panel object, passed ByRef, runs through every call. The
' code also brackets groups of calls in balanced Deactivate/Activate pairs and in
' PushState/PopState pairs, with StoreState and RestoreStored around the first pushed block. A new
' control must go on the intended side of these bracket calls, because they run on that same panel
' between controls.
Imports PASS_15.Enums

Friend Module ScreenLayouts3

    ''' <summary>
    ''' Fills title, the highest control index lastIndex and the control array items for the screen
    ''' picked by screenId. Only screenId = 396 is handled. Any other value returns with title,
    ''' lastIndex and items left as the caller passed them.
    ''' </summary>
    Public Sub BuildFieldList(ByRef screenId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)

        ' The scratch strings ss and s1 to s5 are reused through the whole Case. ss is rebuilt
        ' just before each of its uses, so a new use must build its own value rather than rely on
        ' what the last block left.
        Dim ss As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        ' Only Slot100 and Slot101 of tablerow are assigned in this method, just before it goes to
        ' LabelLayout.AddWideRow. No other field is written here.
        Dim tablerow As LabelLayout.ControlIds

        ' screenId is read but never assigned, though it is ByRef. With no Case Else, any other
        ' value skips every panel call as well as the items resize.
        Select Case screenId
            Case 396
                title = ResourceStrings.Lookup(608139)
                lastIndex = 450
                ' ReDim without Preserve replaces the caller's array, so any earlier entries are
                ' lost. The slots used below run from 1 to 430, all within 0..450. A new control
                ' needs an index of at most 450, or lastIndex must be raised first.
                ReDim items(lastIndex)

                ' The third argument 1 - 6 evaluates to -5 before the call. This Add runs before
                ' any control is built on the panel.
                panel.Add(243, 270, 1 - 6, True)

                ' The three captions are joined with the string from Lookup(34324) between each
                ' pair, giving s1, separator, s2, separator, s3. NormalizeSelection gets that
                ' string and an empty second argument, and BuildRow's result goes to slot 1.
                s1 = ResourceStrings.Lookup(718961)
                s2 = ResourceStrings.Lookup(719008)
                s3 = ResourceStrings.Lookup(719057)
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3
                items(1) = panel.BuildRow(0, 2376, panel.NormalizeSelection(ss, ""))

                ' items(40) and items(41) share the caption width 550 and the trailing 0, 1. They
                ' differ only in the third argument, -3 against 17.
                items(40) = panel.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
                items(41) = panel.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)

                items(303) = panel.BuildHeading(ResourceStrings.Lookup(229646))

                ' Slots are chosen by index, not by position: items(7) is built only after
                ' items(1), items(40), items(41) and items(303), and items(9) is built before
                ' items(8).
                items(7) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719102), ResourceStrings.Lookup(596462), 110)
                items(38) = panel.BuildHeading(ResourceStrings.Lookup(559349))
                items(292) = panel.BuildHeading(ResourceStrings.Lookup(559360))

                items(9) = panel.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)

                items(293) = panel.BuildHeading(ResourceStrings.Lookup(315051))

                ' Four captions are joined with the Lookup(34324) separator, and the call below
                ' prefixes the result with Lookup(559614). items(401) builds its list the same way
                ' from three captions, and both calls pass 325.
                s1 = ResourceStrings.Lookup(596509)
                s2 = ResourceStrings.Lookup(596558)
                s3 = ResourceStrings.Lookup(596597)
                s4 = ResourceStrings.Lookup(596638)
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3 & ResourceStrings.Lookup(34324) & s4
                items(400) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & ss, 325)
                ' The three NGroup ranges share the unit caption Lookup(2002) and the argument
                ' 1794. They differ only in caption and final number (3282, 1064, 3284), and
                ' items(429) also uses 2002 and 1794, with 3288.
                items(406) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                items(417) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                items(397) = panel.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                items(398) = panel.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)

                items(429) = panel.AddRange(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                items(430) = panel.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                s1 = ResourceStrings.Lookup(596762)
                s2 = ResourceStrings.Lookup(596781)
                s3 = ResourceStrings.Lookup(596790)
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3
                items(401) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(590597), ResourceStrings.Lookup(559614) & ss, 325)
                ' Same caption as items(398), but the last argument differs (3285 against 3283), so
                ' the two controls stay distinct. items(428) and items(430) differ the same way.
                items(422) = panel.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                items(428) = panel.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                items(294) = panel.BuildHeading(ResourceStrings.Lookup(559948))

                items(142) = panel.AddToolButton(_ToolButton.Survival, 583)
                items(337) = panel.AddToolButton(_ToolButton.InputSpreadsheet, 0, 2909)

                ' s1 is not reassigned here and does not appear in ss. ss is four groups joined by
                ' the separator, each leaving out one of s2 to s5: s3 s4 s5, then s2 s4 s5, then
                ' s2 s3 s5, then s2 s3 s4. Lookup(719519) is appended after the last group with no
                ' separator. A new caption would need to be added to every group except its own.
                s2 = ResourceStrings.Lookup(719125)
                s3 = ResourceStrings.Lookup(719206)
                s4 = ResourceStrings.Lookup(719297)
                s5 = ResourceStrings.Lookup(719398)
                ss = s3 & s4 & s5 & ResourceStrings.Lookup(34324) & s2 & s4 & s5 & ResourceStrings.Lookup(34324) & s2 & s3 & s5 & ResourceStrings.Lookup(34324) & s2 & s3 & s4 & ResourceStrings.Lookup(719519)

                ' The ss built above goes in as the sixth argument. items(44) calls the same
                ' method later with a single Lookup string in that position.
                items(31) = panel.AddFormulaButton(_ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2374, 611, ss, 160)

                ' Index 200 is used again as the last argument of the LabelLayout.AddWideRow call
                ' further down.
                items(200) = panel.BuildItemList(10)

                ' items(2), items(3) and the bracketed items(304) all use _RangeType.HR. The
                ' groups that follow swap in Times or Prop01 for the outer headers.
                items(2) = panel.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719538), ResourceStrings.Lookup(591080))
                items(115) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719563), ResourceStrings.Lookup(719586))
                items(3) = panel.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719655), ResourceStrings.Lookup(591264))
                ' Each Deactivate is matched by an Activate; here only items(304) is added between
                ' them. Keep the pair closed before the next group so the following controls are
                ' added after Activate.
                panel.Deactivate()
                items(304) = panel.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719682), ResourceStrings.Lookup(591366))
                panel.Activate()

                items(35) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(591366), 110)

                ' This group repeats the shape of the one above: header, list, header, a header
                ' added between Deactivate and Activate, then a list. The groups starting at
                ' items(180) and items(190) follow the same order.
                items(170) = panel.AddRangeHeader(_RangeType.Times, ResourceStrings.Lookup(719732), ResourceStrings.Lookup(719757))
                items(171) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719830), ResourceStrings.Lookup(719853))
                items(172) = panel.AddRangeHeader(_RangeType.Times, ResourceStrings.Lookup(719926), ResourceStrings.Lookup(719953))
                panel.Deactivate()
                items(173) = panel.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(720030), ResourceStrings.Lookup(591740))
                panel.Activate()

                items(174) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(720059), 110)
                items(180) = panel.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720112), ResourceStrings.Lookup(720139))
                items(181) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720212), ResourceStrings.Lookup(720235))
                items(182) = panel.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720308), ResourceStrings.Lookup(720335))
                panel.Deactivate()

                ' items(183) repeats the two captions of items(304) exactly. items(35), items(174)
                ' and items(184) share the first caption 719711 and the width 110, differing only
                ' in the second caption.
                items(183) = panel.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719682), ResourceStrings.Lookup(591366))
                panel.Activate()

                items(184) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(691731), 110)
                ' Unlike the earlier groups, this one and the items(190) group end with an extra
                ' ComboBox2 after the list.
                items(185) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720412), ResourceStrings.Lookup(720429), 110)

                items(190) = panel.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720468), ResourceStrings.Lookup(720493))
                items(191) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720544), ResourceStrings.Lookup(720567))
                items(192) = panel.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720640), ResourceStrings.Lookup(720667))
                panel.Deactivate()

                ' This is the only one of the four bracketed headers that is not HR: it uses
                ' _RangeType.Ratio_GT0. Its second caption 720749 is reused by items(194) just
                ' below.
                items(193) = panel.AddRangeHeader(_RangeType.Ratio_GT0, ResourceStrings.Lookup(720722), ResourceStrings.Lookup(720749))
                panel.Activate()

                items(194) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720776), ResourceStrings.Lookup(720749), 110)
                ' items(195) and items(185) share the second caption Lookup(720429) and the width
                ' 110.
                items(195) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720797), ResourceStrings.Lookup(720429), 110)

                items(302) = panel.BuildHeading(ResourceStrings.Lookup(596887))

                ' This call is identical to the one for items(337): InputSpreadsheet with 0 and
                ' 2909.
                items(344) = panel.AddToolButton(_ToolButton.InputSpreadsheet, 0, 2909)

                ' items(4) and items(112) both pass 339, with final numbers 2765 and 2766. Between
                ' them, items(44) and items(5) pass the pairs 2151/2856 and 2152/2857.
                items(4) = panel.AddRange(_RangeType.GE0_Accrual_Int, ResourceStrings.Lookup(595205), ResourceStrings.Lookup(20279), 339, 2765)
                items(44) = panel.AddFormulaButton(_ButtonType.ListBox, ResourceStrings.Lookup(595264), 0, 2151, 2856, ResourceStrings.Lookup(608427), 230)
                items(5) = panel.AddVariableButton(_ButtonType.Combo_VarSel_N_81, ResourceStrings.Lookup(595330), ResourceStrings.Lookup(595383), 2152, 2857)
                items(112) = panel.AddRange(_RangeType.Times_Total_Int, ResourceStrings.Lookup(595390), ResourceStrings.Lookup(9032), 339, 2766)

                items(145) = panel.BuildHeading(ResourceStrings.Lookup(608436))

                ' All four inputs use Prop_GE0_LT1. items(10) and items(118) share the first
                ' caption 608563 and differ only in the second.
                items(10) = panel.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(608563), ResourceStrings.Lookup(592924))

                items(118) = panel.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(608563), ResourceStrings.Lookup(592976))
                items(123) = panel.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(720814), ResourceStrings.Lookup(720839))
                items(128) = panel.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(720900), ResourceStrings.Lookup(720925))

                ' This Add takes two arguments, against four at the start of the Case and three in
                ' the later Add(110, 160, -2).
                panel.Add(255, 100)

                items(295) = panel.BuildHeading(ResourceStrings.Lookup(608797))

                items(144) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(608816), ResourceStrings.Lookup(608845))
                panel.Add(90, 60)

                items(296) = panel.BuildHeading(ResourceStrings.Lookup(563484))

                ' AddCheckBox gets a string, a numeric expression or nothing as its fourth
                ' argument. The second argument is 1 everywhere except items(334), which passes 0,
                ' and items(11), items(335) and items(334) share 1032.
                items(11) = panel.AddCheckBox(ResourceStrings.Lookup(608928), 1, 1032, ResourceStrings.Lookup(608995))

                ' Both boxes sit 20 past panel.Indent, below items(11).
                items(161) = panel.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(335) = panel.AddCheckBox(ResourceStrings.Lookup(609012), 1, 1032)
                items(334) = panel.AddCheckBox(ResourceStrings.Lookup(609069), 0, 1032)

                items(28) = panel.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                ' items(46) is the only control inside this pair. Its second caption is an empty
                ' string, followed by 0 and 205.
                panel.Deactivate()

                items(46) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                panel.Activate()

                items(90) = panel.AddDefaultCheckBox()

                items(300) = panel.BuildHeading(ResourceStrings.Lookup(563854))
                items(20) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(609124))
                items(336) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(609147), ResourceStrings.Lookup(609168))
                items(341) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(609191), ResourceStrings.Lookup(599593))
                items(338) = panel.BuildHeading(ResourceStrings.Lookup(609212))

                ' items(305) passes three trailing numbers, 120, 0, 140, the same shape as
                ' items(13) below with 510, 0, 80.
                items(305) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609251), ResourceStrings.Lookup(609280), 120, 0, 140)

                items(301) = panel.BuildHeading(ResourceStrings.Lookup(564143))

                items(13) = panel.AddListButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' The values 86 and 14 go unchanged into tablerow, which is passed with 2375,
                ' items, panel and 200. The whole items array is handed over, so any slot
                ' AddWideRow writes must also lie within 0..450.
                tablerow.Slot100 = 86
                tablerow.Slot101 = 14
                LabelLayout.AddWideRow(2375, tablerow, items, panel, 200)

                panel.Add(110, 160, -2)

                items(18) = panel.BuildHeading(ResourceStrings.Lookup(564322))
                ' Same pair as panel.Add(90, 60) above. The later SetBounds(110, 160) matches
                ' panel.Add(110, 160, -2).
                panel.SetBounds(90, 60)

                items(21) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(609321))
                items(290) = panel.BuildHeading(ResourceStrings.Lookup(609346))

                ' This PushState pairs with the PopState after StoreState. StoreState keeps a copy
                ' that RestoreStored brings back once the SetRange block is done, so the heading
                ' items(333) is built from that stored state.
                panel.PushState()
                panel.SetBounds(110, 160)

                ' items(150) and items(151) are built after PushState and SetBounds(110, 160),
                ' before the first Deactivate of this block.
                items(150) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609395), ResourceStrings.Lookup(564702))
                items(151) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720986), ResourceStrings.Lookup(609465))

                panel.Deactivate()

                ' Inside each Deactivate pair the indices step by 10: 201, 211, 221 here and 202,
                ' 212, 222 next. The mirrored block later uses 345, 355, 365 and 346, 356, 366.
                items(201) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721011), ResourceStrings.Lookup(721036))
                items(211) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721063), ResourceStrings.Lookup(721088))
                items(221) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721117), ResourceStrings.Lookup(721142))

                panel.Activate()

                items(152) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721167), ResourceStrings.Lookup(721192))

                panel.Deactivate()

                items(202) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721221), ResourceStrings.Lookup(721246))
                items(212) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721273), ResourceStrings.Lookup(721298))
                items(222) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721327), ResourceStrings.Lookup(721352))

                panel.Activate()

                items(153) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609540), ResourceStrings.Lookup(600323))
                items(154) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609565), ResourceStrings.Lookup(609588))
                items(155) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609611), ResourceStrings.Lookup(13452))
                items(156) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609634), ResourceStrings.Lookup(595829))
                ' The second captions of items(157), items(158) and items(159) reuse
                ' Lookup(559413), Lookup(559391) and Lookup(595264), the captions of items(8),
                ' items(9) and items(44).
                items(157) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609661), ResourceStrings.Lookup(559413))
                items(158) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609682), ResourceStrings.Lookup(559391))
                items(159) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609707), ResourceStrings.Lookup(595264))

                ' StoreState is called before PopState, still inside the PushState bracket.
                ' Swapping the two calls would move it outside.
                panel.StoreState()
                panel.PopState()

                ' The first number matches the width given to items(400) and items(401). The later block
                ' uses 130 in place of 100.
                panel.SetRange(325, 100, 160)

                ' items(306) to items(314) are mirrored by items(324) to items(332) after the
                ' second SetRange. The second captions 609755, 600275, 721554, 599593 and 610030
                ' line up between the two groups.
                items(306) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721377), ResourceStrings.Lookup(609755))
                items(307) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721402), ResourceStrings.Lookup(721427))
                items(308) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721458), ResourceStrings.Lookup(721483))
                items(309) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609882), ResourceStrings.Lookup(609907))
                items(310) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721504), ResourceStrings.Lookup(600275))

                panel.Deactivate()

                items(330) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721529), ResourceStrings.Lookup(721554))

                panel.Activate()

                items(311) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721587), ResourceStrings.Lookup(721612))
                items(312) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721633), ResourceStrings.Lookup(721658))
                items(313) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609982), ResourceStrings.Lookup(599593))
                items(314) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610007), ResourceStrings.Lookup(610030))

                ' This is the only RestoreStored call, and it closes the first SetRange block. No
                ' restore follows the second block.
                panel.RestoreStored()

                items(333) = panel.BuildHeading(ResourceStrings.Lookup(610047))

                panel.PushState()
                panel.SetBounds(110, 160)

                ' Caption 609465 is the one on items(151), and the captions from 600323 through 559391
                ' below repeat those on items(153)..v(158). This block mirrors the one above, with
                ' indices 315..322 in place of 151..158.
                items(315) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721679), ResourceStrings.Lookup(609465))

                panel.Deactivate()

                items(345) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721742), ResourceStrings.Lookup(595907))
                items(355) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721803), ResourceStrings.Lookup(595939))

                items(365) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721860), ResourceStrings.Lookup(595971))

                panel.Activate()

                items(316) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721919), ResourceStrings.Lookup(721192))

                panel.Deactivate()

                items(346) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721986), ResourceStrings.Lookup(596035))
                items(356) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722045), ResourceStrings.Lookup(596067))
                items(366) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722106), ResourceStrings.Lookup(596099))

                panel.Activate()

                items(317) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610263), ResourceStrings.Lookup(600323))
                items(318) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610308), ResourceStrings.Lookup(609588))
                items(319) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610349), ResourceStrings.Lookup(13452))
                items(320) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610384), ResourceStrings.Lookup(595829))
                items(321) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610411), ResourceStrings.Lookup(559413))
                items(322) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610440), ResourceStrings.Lookup(559391))

                ' This PopState closes the PushState made after items(333). Unlike the first
                ' pushed block, no StoreState or RestoreStored surrounds it.
                panel.PopState()
                panel.SetRange(325, 130, 160)

                ' Caption 595264 is the one on items(44) and items(159).
                items(323) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610469), ResourceStrings.Lookup(595264))

                items(324) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722169), ResourceStrings.Lookup(609755))
                items(325) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722228), ResourceStrings.Lookup(722283))
                items(326) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722320), ResourceStrings.Lookup(722365))

                items(327) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610718), ResourceStrings.Lookup(610767))

                items(328) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722392), ResourceStrings.Lookup(600275))

                panel.Deactivate()

                ' The bracketed slot here is 329, while the earlier block used 330. This block
                ' never uses index 330, so the two never write the same slot.
                items(329) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722437), ResourceStrings.Lookup(721554))

                panel.Activate()

                ' These two are the last controls added. After items(332) the Select ends with no
                ' further panel call, so nothing follows the SetRange(325, 130, 160) call on the
                ' panel.
                items(331) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610867), ResourceStrings.Lookup(599593))
                items(332) = panel.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610912), ResourceStrings.Lookup(610030))

        End Select

    End Sub

End Module
