Imports PASS_15.Enums

Friend Module ScreenLayouts3

    ''' <summary>
    ''' Fills title, the highest control index vsLast and the control array v for the screen
    ''' picked by screenId. Only screenId = 396 is handled. Any other value returns with title,
    ''' vsLast and v left as the caller passed them.
    ''' </summary>
    Public Sub BuildFieldList(ByRef screenId As Integer, ByRef title As String, ByRef vsLast As Integer, ByRef v() As String, ByRef p As LabelLayout.PanelState)

        Dim ss As String
        Dim s1 As String
        Dim s2 As String
        Dim s3 As String
        Dim s4 As String
        Dim s5 As String
        Dim tablerow As LabelLayout.ControlIds

        Select Case screenId
            Case 396
                title = ResourceStrings.Lookup(608139)
                vsLast = 450
                ' ReDim without Preserve replaces the caller's array, so any earlier entries are
                ' lost. The slots used below run from 1 to 430, all within 0..450. A new control
                ' needs an index of at most 450, or vsLast must be raised first.
                ReDim v(vsLast)

                ' The third argument evaluates to -5.
                p.Add(243, 270, 1 - 6, True)

                s1 = ResourceStrings.Lookup(718961)
                s2 = ResourceStrings.Lookup(719008)
                s3 = ResourceStrings.Lookup(719057)
                ' Lookup(34324) goes only between items, so three strings give s1, sep, s2, sep,
                ' s3 with no separator at either end.
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3
                v(1) = p.BuildRow(0, 2376, p.NormalizeSelection(ss, ""))

                v(40) = p.AddLabel(ResourceStrings.Lookup(590057), 550, -3, 0, 1)
                v(41) = p.AddLabel(ResourceStrings.Lookup(590080), 550, 17, 0, 1)

                v(303) = p.BuildHeading(ResourceStrings.Lookup(229646))

                v(7) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719102), ResourceStrings.Lookup(596462), 110)
                v(38) = p.BuildHeading(ResourceStrings.Lookup(559349))
                v(292) = p.BuildHeading(ResourceStrings.Lookup(559360))

                v(9) = p.AddRange(_RangeType.Power, ResourceStrings.Lookup(559391), ResourceStrings.Lookup(559404), 1286, 2747)
                v(8) = p.AddRange(_RangeType.Alpha, ResourceStrings.Lookup(559413), ResourceStrings.Lookup(559426), 311, 1029)

                v(293) = p.BuildHeading(ResourceStrings.Lookup(315051))

                s1 = ResourceStrings.Lookup(596509)
                s2 = ResourceStrings.Lookup(596558)
                s3 = ResourceStrings.Lookup(596597)
                s4 = ResourceStrings.Lookup(596638)
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3 & ResourceStrings.Lookup(34324) & s4
                ' The prefix Lookup(559614) is joined straight onto the first item, with no
                ' separator between them.
                v(400) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(559591), ResourceStrings.Lookup(559614) & ss, 325)
                v(406) = p.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559651), ResourceStrings.Lookup(2002), 1794, 3282)
                v(417) = p.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559696), ResourceStrings.Lookup(2002), 1794, 1064)
                v(397) = p.AddRange(_RangeType.NGroup, ResourceStrings.Lookup(559703), ResourceStrings.Lookup(2002), 1794, 3284)
                v(398) = p.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3283)

                v(429) = p.AddRange(_RangeType.N_GE3, ResourceStrings.Lookup(559715), ResourceStrings.Lookup(2002), 1794, 3288)
                v(430) = p.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3289)

                s1 = ResourceStrings.Lookup(596762)
                s2 = ResourceStrings.Lookup(596781)
                s3 = ResourceStrings.Lookup(596790)
                ss = s1 & ResourceStrings.Lookup(34324) & s2 & ResourceStrings.Lookup(34324) & s3
                v(401) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(590597), ResourceStrings.Lookup(559614) & ss, 325)
                ' Same caption as v(398), but the last argument differs (3285 against 3283), so
                ' the two controls stay distinct. v(428) and v(430) differ the same way.
                v(422) = p.AddRange(_RangeType.Ratio_Alloc, ResourceStrings.Lookup(559710), ResourceStrings.Lookup(37089), 1795, 3285)
                v(428) = p.AddRange(_RangeType.Percent, ResourceStrings.Lookup(559760), ResourceStrings.Lookup(1997), 1877, 3287)

                v(294) = p.BuildHeading(ResourceStrings.Lookup(559948))

                v(142) = p.AddToolButton(_ToolButton.Survival, 583)
                v(337) = p.AddToolButton(_ToolButton.InputSpreadsheet, 0, 2909)

                s2 = ResourceStrings.Lookup(719125)
                s3 = ResourceStrings.Lookup(719206)
                s4 = ResourceStrings.Lookup(719297)
                s5 = ResourceStrings.Lookup(719398)
                ' Each of the four items leaves out one of s2..s5: s3s4s5, s2s4s5, s2s3s5, s2s3s4.
                ' Lookup(719519) follows the last item only.
                ss = s3 & s4 & s5 & ResourceStrings.Lookup(34324) & s2 & s4 & s5 & ResourceStrings.Lookup(34324) & s2 & s3 & s5 & ResourceStrings.Lookup(34324) & s2 & s3 & s4 & ResourceStrings.Lookup(719519)

                v(31) = p.AddFormulaButton(_ButtonType.ListBox, ResourceStrings.Lookup(585584), 0, 2374, 611, ss, 160)

                v(200) = p.BuildItemList(10)

                v(2) = p.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719538), ResourceStrings.Lookup(591080))
                v(115) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719563), ResourceStrings.Lookup(719586))
                v(3) = p.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719655), ResourceStrings.Lookup(591264))
                ' Each Deactivate is matched by an Activate; here only v(304) is added between
                ' them. Keep the pair closed before the next group so the following controls are
                ' added after Activate.
                p.Deactivate()
                v(304) = p.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719682), ResourceStrings.Lookup(591366))
                p.Activate()

                v(35) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(591366), 110)

                ' This group repeats the shape of the one above: header, list, header, a header
                ' added between Deactivate and Activate, then a list. The groups starting at
                ' v(180) and v(190) follow the same order.
                v(170) = p.AddRangeHeader(_RangeType.Times, ResourceStrings.Lookup(719732), ResourceStrings.Lookup(719757))
                v(171) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719830), ResourceStrings.Lookup(719853))
                v(172) = p.AddRangeHeader(_RangeType.Times, ResourceStrings.Lookup(719926), ResourceStrings.Lookup(719953))
                p.Deactivate()
                v(173) = p.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(720030), ResourceStrings.Lookup(591740))
                p.Activate()

                v(174) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(720059), 110)
                v(180) = p.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720112), ResourceStrings.Lookup(720139))
                v(181) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720212), ResourceStrings.Lookup(720235))
                v(182) = p.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720308), ResourceStrings.Lookup(720335))
                p.Deactivate()

                v(183) = p.AddRangeHeader(_RangeType.HR, ResourceStrings.Lookup(719682), ResourceStrings.Lookup(591366))
                p.Activate()

                v(184) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(719711), ResourceStrings.Lookup(691731), 110)
                ' Unlike the earlier groups, this one and the v(190) group end with an extra
                ' ComboBox2 after the list.
                v(185) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720412), ResourceStrings.Lookup(720429), 110)

                v(190) = p.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720468), ResourceStrings.Lookup(720493))
                v(191) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720544), ResourceStrings.Lookup(720567))
                v(192) = p.AddRangeHeader(_RangeType.Prop01, ResourceStrings.Lookup(720640), ResourceStrings.Lookup(720667))
                p.Deactivate()

                v(193) = p.AddRangeHeader(_RangeType.Ratio_GT0, ResourceStrings.Lookup(720722), ResourceStrings.Lookup(720749))
                p.Activate()

                v(194) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(720776), ResourceStrings.Lookup(720749), 110)
                v(195) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720797), ResourceStrings.Lookup(720429), 110)

                v(302) = p.BuildHeading(ResourceStrings.Lookup(596887))

                v(344) = p.AddToolButton(_ToolButton.InputSpreadsheet, 0, 2909)

                v(4) = p.AddRange(_RangeType.GE0_Accrual_Int, ResourceStrings.Lookup(595205), ResourceStrings.Lookup(20279), 339, 2765)
                v(44) = p.AddFormulaButton(_ButtonType.ListBox, ResourceStrings.Lookup(595264), 0, 2151, 2856, ResourceStrings.Lookup(608427), 230)
                v(5) = p.AddVariableButton(_ButtonType.Combo_VarSel_N_81, ResourceStrings.Lookup(595330), ResourceStrings.Lookup(595383), 2152, 2857)
                v(112) = p.AddRange(_RangeType.Times_Total_Int, ResourceStrings.Lookup(595390), ResourceStrings.Lookup(9032), 339, 2766)

                v(145) = p.BuildHeading(ResourceStrings.Lookup(608436))

                v(10) = p.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(608563), ResourceStrings.Lookup(592924))

                v(118) = p.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(608563), ResourceStrings.Lookup(592976))
                v(123) = p.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(720814), ResourceStrings.Lookup(720839))
                v(128) = p.AddPropInput(_RangeType.Prop_GE0_LT1, ResourceStrings.Lookup(720900), ResourceStrings.Lookup(720925))

                p.Add(255, 100)

                v(295) = p.BuildHeading(ResourceStrings.Lookup(608797))

                v(144) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(608816), ResourceStrings.Lookup(608845))
                p.Add(90, 60)

                v(296) = p.BuildHeading(ResourceStrings.Lookup(563484))

                v(11) = p.AddCheckBox(ResourceStrings.Lookup(608928), 1, 1032, ResourceStrings.Lookup(608995))

                ' Both boxes sit 20 past p.Indent, below v(11).
                v(161) = p.AddCheckBox(ResourceStrings.Lookup(563607), 1, 2104, p.Indent + 20)
                v(47) = p.AddCheckBox(ResourceStrings.Lookup(563638), 1, 1450, p.Indent + 20)

                v(335) = p.AddCheckBox(ResourceStrings.Lookup(609012), 1, 1032)
                v(334) = p.AddCheckBox(ResourceStrings.Lookup(609069), 0, 1032)

                v(28) = p.AddCheckBox(ResourceStrings.Lookup(563712), 1, 1483, ResourceStrings.Lookup(599391))

                p.Deactivate()

                v(46) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(599402), "", 0, 205)
                p.Activate()

                v(90) = p.AddDefaultCheckBox()

                v(300) = p.BuildHeading(ResourceStrings.Lookup(563854))
                v(20) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(605911), ResourceStrings.Lookup(609124))
                v(336) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(609147), ResourceStrings.Lookup(609168))
                v(341) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(609191), ResourceStrings.Lookup(599593))
                v(338) = p.BuildHeading(ResourceStrings.Lookup(609212))

                v(305) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609251), ResourceStrings.Lookup(609280), 120, 0, 140)

                v(301) = p.BuildHeading(ResourceStrings.Lookup(564143))

                v(13) = p.AddListButton(_ButtonType.TextBox2, ResourceStrings.Lookup(564164), ResourceStrings.Lookup(564175), 510, 0, 80)

                ' Only Slot100 and Slot101 are set; 86 + 14 = 100.
                tablerow.Slot100 = 86
                tablerow.Slot101 = 14
                LabelLayout.AddWideRow(2375, tablerow, v, p, 200)

                p.Add(110, 160, -2)

                v(18) = p.BuildHeading(ResourceStrings.Lookup(564322))
                ' Same pair as p.Add(90, 60) above. The later SetBounds(110, 160) matches
                ' p.Add(110, 160, -2).
                p.SetBounds(90, 60)

                v(21) = p.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(595758), ResourceStrings.Lookup(609321))
                v(290) = p.BuildHeading(ResourceStrings.Lookup(609346))

                ' This PushState pairs with the PopState after StoreState. StoreState keeps a copy
                ' that RestoreStored brings back once the SetRange block is done, so the heading
                ' v(333) is built from that stored state.
                p.PushState()
                p.SetBounds(110, 160)

                v(150) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609395), ResourceStrings.Lookup(564702))
                v(151) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(720986), ResourceStrings.Lookup(609465))

                p.Deactivate()

                ' Deactivated combos take indices 201, 211, 221 and then 202, 212, 222, a step of
                ' 10 for each row. The indices 345/355/365 and 346/356/366 below follow the same
                ' scheme. Keep the spacing when adding a row.
                v(201) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721011), ResourceStrings.Lookup(721036))
                v(211) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721063), ResourceStrings.Lookup(721088))
                v(221) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721117), ResourceStrings.Lookup(721142))

                p.Activate()

                v(152) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721167), ResourceStrings.Lookup(721192))

                p.Deactivate()

                v(202) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721221), ResourceStrings.Lookup(721246))
                v(212) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721273), ResourceStrings.Lookup(721298))
                v(222) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721327), ResourceStrings.Lookup(721352))

                p.Activate()

                v(153) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609540), ResourceStrings.Lookup(600323))
                v(154) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609565), ResourceStrings.Lookup(609588))
                v(155) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609611), ResourceStrings.Lookup(13452))
                v(156) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609634), ResourceStrings.Lookup(595829))
                v(157) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609661), ResourceStrings.Lookup(559413))
                v(158) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609682), ResourceStrings.Lookup(559391))
                v(159) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609707), ResourceStrings.Lookup(595264))

                ' StoreState must come before PopState so that the copy taken is the state built
                ' inside this push.
                p.StoreState()
                p.PopState()

                ' The first number matches the width given to v(400) and v(401). The later block
                ' uses 130 in place of 100.
                p.SetRange(325, 100, 160)

                v(306) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721377), ResourceStrings.Lookup(609755))
                v(307) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721402), ResourceStrings.Lookup(721427))
                v(308) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721458), ResourceStrings.Lookup(721483))
                v(309) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609882), ResourceStrings.Lookup(609907))
                v(310) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721504), ResourceStrings.Lookup(600275))

                p.Deactivate()

                v(330) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721529), ResourceStrings.Lookup(721554))

                p.Activate()

                v(311) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721587), ResourceStrings.Lookup(721612))
                v(312) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721633), ResourceStrings.Lookup(721658))
                v(313) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(609982), ResourceStrings.Lookup(599593))
                v(314) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610007), ResourceStrings.Lookup(610030))

                p.RestoreStored()

                v(333) = p.BuildHeading(ResourceStrings.Lookup(610047))

                ' A second PushState, paired with the PopState before SetRange(325, 130, 160).
                ' Keep pushes and pops balanced so that each SetRange starts from the state saved
                ' here.
                p.PushState()
                p.SetBounds(110, 160)

                ' Caption 609465 is the one on v(151), and the captions from 600323 through 559391
                ' below repeat those on v(153)..v(158). This block mirrors the one above, with
                ' indices 315..322 in place of 151..158.
                v(315) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721679), ResourceStrings.Lookup(609465))

                p.Deactivate()

                v(345) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721742), ResourceStrings.Lookup(595907))
                v(355) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721803), ResourceStrings.Lookup(595939))

                v(365) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721860), ResourceStrings.Lookup(595971))

                p.Activate()

                v(316) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721919), ResourceStrings.Lookup(721192))

                p.Deactivate()

                v(346) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(721986), ResourceStrings.Lookup(596035))
                v(356) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722045), ResourceStrings.Lookup(596067))
                v(366) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722106), ResourceStrings.Lookup(596099))

                p.Activate()

                v(317) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610263), ResourceStrings.Lookup(600323))
                v(318) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610308), ResourceStrings.Lookup(609588))
                v(319) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610349), ResourceStrings.Lookup(13452))
                v(320) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610384), ResourceStrings.Lookup(595829))
                v(321) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610411), ResourceStrings.Lookup(559413))
                v(322) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610440), ResourceStrings.Lookup(559391))

                p.PopState()
                p.SetRange(325, 130, 160)

                ' Caption 595264 is the one on v(44) and v(159).
                v(323) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610469), ResourceStrings.Lookup(595264))

                v(324) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722169), ResourceStrings.Lookup(609755))
                v(325) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722228), ResourceStrings.Lookup(722283))
                v(326) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722320), ResourceStrings.Lookup(722365))

                v(327) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610718), ResourceStrings.Lookup(610767))

                v(328) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722392), ResourceStrings.Lookup(600275))

                p.Deactivate()

                v(329) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(722437), ResourceStrings.Lookup(721554))

                p.Activate()

                v(331) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610867), ResourceStrings.Lookup(599593))
                v(332) = p.AddListButton(_ButtonType.ComboBox2, ResourceStrings.Lookup(610912), ResourceStrings.Lookup(610030))

        End Select

    End Sub

End Module
