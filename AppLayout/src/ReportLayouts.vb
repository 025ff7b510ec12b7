' Fills a caller's slot array with the controls and headings of one parameter layout, chosen by an
' integer layout id. BuildLayout returns everything through ByRef arguments: a name, the highest
' slot index, the resized array and the panel whose state the calls advance. Each case is a fixed
' sequence of panel calls, and the order matters because later calls read values the earlier ones
' leave, such as panel.Indent and panel.Margin. Slot indices are chosen per layout and do not
' follow call order. Callers must therefore read each slot by that layout's own indices.
Imports System.Reflection
Imports PASS_15.Enums

Module ReportLayouts
    ''' <summary>
    ''' An id that matches no case leaves layoutName, upperBound, entries and panel exactly as the
    ''' caller passed them, because there is no Case Else.
    ''' </summary>
    Public Sub BuildLayout(ByRef layoutId As Integer, ByRef layoutName As String, ByRef upperBound As Integer, ByRef entries As String(), ByRef panel As LabelLayout.PanelState)
        ' Only case 160 fills this scope and passes it on; the other cases call the
        ' LoadEntryValues overload that takes no scope.
        Dim scope As New LabelLayout.EntryScope

        Select Case layoutId

            Case 160 'param_DBTT_Mage()
                layoutName = "Mage"
                upperBound = 39
                ' ReDim without Preserve drops any earlier contents and creates upperBound + 1
                ' slots, here 0 through 39. Slot 39 is the highest one written below, so a smaller
                ' upperBound would make entries(39) throw IndexOutOfRangeException.
                ReDim entries(upperBound)
                ' Every case starts its first group with panel.Add before any heading or control
                ' is built, and starts later groups with further Add calls.
                panel.Add(324, 230)
                entries(38) = panel.BuildHeading("1")
                entries(5) = panel.AddRangeEntry(_RangeType.Power, "1.0", "10.0", 1286, 2900)
                entries(4) = panel.AddRangeEntry(_RangeType.Alpha, "0.0005", "0.05", 311, 1360)
                entries(39) = panel.BuildHeading("Power/Sample Size")
                entries(18) = panel.AddToolButton(_ToolButton.OddsRatio)
                entries(2) = panel.AddRangeEntry(_RangeType.Prop01, "0", "0.05", 336, 1625)
                entries(3) = panel.AddRangeEntry(_RangeType.Prop01, "0", "1", 336, 1626)
                entries(8) = panel.BuildItemList(15)
                entries(6) = panel.AddLabelTitle(".")
                entries(7) = panel.AddLabel(",")

                ' Cases 160 and 162 share this second group call for call: the same Add(90, 60),
                ' the same check boxes and the same blank combo. Only the slot given to the
                ' default check box that follows differs.
                panel.Add(90, 60)
                entries(34) = panel.BuildHeading("Sample")
                entries(21) = panel.AddCheckBox("Size", 1, 1032, "N")
                entries(33) = panel.AddCheckBox("1", 1, 2104, panel.Indent + 20)
                entries(22) = panel.AddCheckBox("2", 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox("ratio", 1, 1483, "gp1/gp2")
                ' The blank combo is added between Deactivate and Activate. Every later control is
                ' therefore built after the panel's active state is restored.
                panel.Deactivate()

                entries(23) = panel.AddControl(_ButtonType.ComboBox2, "combo_event_blank", "", 0, 205)

                panel.Activate()



                ' These slots must be set before LoadEntryValues reads the scope on the next call.
                scope.Slot102 = 12
                scope.Slot104 = 13
                scope.Slot107 = 14

                ' This runs after the sample-size group and before the default check box, so
                ' anything it adds to panel falls at that point in the sequence.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, scope, entries, panel)

                ' This layout puts the default check box in slot 10, case 162 uses slot 30 and
                ' cases 161 and 163 use slot 90.
                entries(10) = panel.AddDefaultCheckBox()

                entries(35) = panel.BuildHeading("Variance Estimate Method")
                entries(20) = panel.AddControl(_ButtonType.ListBox, "Variance_List", "Variance_List2")
                entries(36) = panel.BuildHeading("Alternative Hypothesis")
                entries(24) = panel.AddControl(_ButtonType.TextBox2, "AlternativeUserValue", "AlternativeUserValue", 510, 0, 80)

            ' This case reports the same layoutName as case 160 but needs the larger upperBound of
            ' 46. It also places its failure-rate controls in slots that case 160 fills
            ' differently.
            Case 162 'param_DBTT_Fisher()
                layoutName = "Mage"
                upperBound = 46
                ReDim entries(upperBound)
                panel.Add(125, 90)
                entries(40) = panel.BuildHeading("Baseline Failure Rate")
                entries(1) = panel.AddControl(_ButtonType.ListBox, "Pi2Cat_List", "Pi2Cat_List2", 320)
                entries(38) = panel.BuildHeading("1")
                entries(5) = panel.AddControl(_ButtonType.ComboBox2, "Pre_Treat_Power_Combo", "0.6")


                entries(4) = panel.AddRangedControl(_ButtonType.ComboBox2, "0.0005", "0.05", 689, 1360)
                entries(39) = panel.BuildHeading("Power/Sample Size")
                entries(18) = panel.AddToolButton(_ToolButton.OddsRatio)
                entries(2) = panel.AddControl(_ButtonType.ComboBox2, "Pi1_Pre_Treat_Sel", "Pi1_Pre_Treat__Event_String")
                entries(3) = panel.AddControl(_ButtonType.ComboBox2, "Pi1_Post_Treat_Event_Sel", "Pi1_Post_Treat_Event_String")
                entries(41) = panel.BuildHeading("Experimental Failure Rate")

                ' SetStart has to come before the three column offsets are read, because they are
                ' built from panel.Indent and panel.Margin as they stand after it.
                panel.SetStart(220)

                ' These are three column x-positions, each one DefaultWidth + 15 to the right of
                ' the last. For example, Indent 10, Margin 5 and DefaultWidth 80 would give 22,
                ' 117 and 212.
                Dim JM_Previous As Integer = panel.Indent + panel.Margin + 7
                Dim JP_Previous As Integer = JM_Previous + panel.DefaultWidth + 15
                Dim JR_Previous As Integer = JP_Previous + panel.DefaultWidth + 15

                ' The first title is added while the panel is active. Titles 43 and 44 follow
                ' under Deactivate at the explicit JP and JR positions.
                entries(42) = panel.AddLabelTitle("d.p.s.b.", JM_Previous)
                panel.Deactivate()
                entries(43) = panel.AddLabelTitle("t.o.s.", JP_Previous)
                entries(44) = panel.AddLabelTitle("r.t.f.", JR_Previous)
                panel.Activate()


                entries(6) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Sel", "Post_Treat_Z_Combo")


                panel.Deactivate()

                ' Each row has the same shape. Its first combo (slots 6, 10, 12) is added active,
                ' and its follow-on combos (7 and 8, 11, 13) are added deactivated at the JP or JR
                ' column with offset 3.
                entries(7) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Type_Sel", "Post_Treat_Z_Type_Combo", JP_Previous, 3)
                entries(8) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Low_Sel", "Post_Treat_Z_Low_Combo", JR_Previous, 3)
                panel.Activate()

                ' The offset subtracts panel.Indent from the third column. With the example
                ' numbers 212 + 3 − 10 this gives 205.
                entries(9) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Low_Sel", "Post_Treat_Z_High_Combo", 0, JR_Previous + 3 - panel.Indent)

                entries(10) = panel.AddControl(_ButtonType.ComboBox2, "Pre_Treat_Z_Low_Sel", "Pre_Treat_Z_Low_Combo")

                panel.Deactivate()

                entries(11) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Low_Sel", "Pre_Treat_Z_High_Combo", JR_Previous, 3)
                panel.Activate()

                entries(12) = panel.AddControl(_ButtonType.ComboBox2, "Pre_Treat_Type_Low_Sel", "Pre_Treat_Type_Low_Combo")

                panel.Deactivate()

                entries(13) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_Low_Sel", "Post_Treat_Z_High_Combo", JR_Previous, 3)
                panel.Activate()

                entries(14) = panel.AddControl(_ButtonType.ComboBox2, "Post_Treat_Z_High_Sel", "Pre_Treat_Z_High_Combo")

                panel.Add(90, 60)
                entries(34) = panel.BuildHeading("Sample")
                entries(21) = panel.AddCheckBox("Size", 1, 1032, "N")
                entries(33) = panel.AddCheckBox("1", 1, 2104, panel.Indent + 20)
                entries(22) = panel.AddCheckBox("2", 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox("ratio", 1, 1483, "gp1/gp2")
                panel.Deactivate()

                entries(23) = panel.AddControl(_ButtonType.ComboBox2, "combo_event_blank", "", 0, 205)

                panel.Activate()
                entries(30) = panel.AddDefaultCheckBox()

                entries(35) = panel.BuildHeading("Variance Estimate Method")
                entries(20) = panel.AddControl(_ButtonType.ListBox, "Variance_List", "Variance_List2")
                entries(36) = panel.BuildHeading("Alternative Hypothesis")
                entries(24) = panel.AddControl(_ButtonType.TextBox2, "AlternativeUserValue", "AlternativeUserValue", 510, 0, 80)


            ' Cases 161 and 163 both report the name "DBTT_Pilot'" and the upperBound 306. They
            ' differ in group sizes, range ids and which slots get the tolerance controls.
            Case 161 'param_DBTT_Pilot()
                layoutName = "DBTT_Pilot'"
                upperBound = 306
                ' The highest slot written here is 306, so upperBound cannot shrink without an
                ' index error.
                ReDim entries(upperBound)
                panel.Add(214, 270, True)
                ' The row label is the value NormalizeSelection returns for its two arguments,
                ' worked out at build time.
                entries(1) = panel.BuildRow(2, 683, panel.NormalizeSelection("Deterministic Data Table", ""), 150)
                entries(304) = panel.BuildHeading("Tolerance Limit")
                entries(6) = panel.AddControl(_ButtonType.ListBox, "TL_Span_List", "TL_Span_List2", 100)

                entries(38) = panel.BuildHeading("0")
                entries(39) = panel.BuildHeading("Design")
                entries(292) = panel.BuildHeading("1")
                entries(9) = panel.AddRangeEntry(_RangeType.Power, "0.6", "0.99", 1286, 2747)
                entries(8) = panel.AddRangeEntry(_RangeType.Alpha, "0.0005", "0.05", 311, 1029)
                entries(293) = panel.BuildHeading("Tolerance Interval")
                entries(7) = panel.AddRangeEntry(_RangeType.N_GE3, "3", "_Nmax_", 309, 1630)
                entries(5) = panel.AddRangeEntry(_RangeType.Prop_GT0_LE1, "0.005", "0.995", 667, 1629)
                entries(294) = panel.BuildHeading("Power/Sample Size")
                entries(306) = panel.BuildSubHeading("Data Table")
                ' Both range bounds go to AddRangeEntry as strings. The lower bound is the
                ' expression text "Minimum(50,_Nmax_)" and is passed through unchanged here.
                entries(2) = panel.AddRangeEntry(_RangeType.LogHaz, "Minimum(50,_Nmax_)", "50", 680, 1627)
                entries(303) = panel.BuildSubHeading("Log10 Scale")
                entries(10) = panel.AddToolButton(_ToolButton.StdDev)
                entries(4) = panel.AddRangeEntry(_RangeType.Prop_GE0_LT1, "0.005", "0.995", 169, 1080)
                entries(3) = panel.AddRangeEntry(_RangeType.SD, "1.0", "20", 681, 1628)


                panel.Add(110, 60)
                entries(296) = panel.BuildHeading("Sample")
                entries(11) = panel.AddCheckBox("Size", 1, 1032, "Num Pilot Sites")
                entries(161) = panel.AddCheckBox("1", 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox("2", 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox("ratio", 1, 1483, "gp1/gp2")
                panel.Deactivate()
                entries(46) = panel.AddControl(_ButtonType.ComboBox2, "combo_event_blank", "", 0, 205)
                panel.Activate()


                ' Unlike case 160, this call passes no EntryScope.
                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()

                entries(300) = panel.BuildHeading("Variance Estimate Method")
                entries(20) = panel.AddControl(_ButtonType.ListBox, "Variance_List", "Variance_List2")
                entries(22) = panel.AddControl(_ButtonType.ListBox, "Tolerance_List", "Tolerance_List2")
                entries(160) = panel.AddControl(_ButtonType.ListBox, "Tolerance_List", "Tolerance_List3")

                entries(301) = panel.BuildHeading("Alternative Hypothesis")
                entries(13) = panel.AddControl(_ButtonType.TextBox2, "AlternativeUserValue", "AlternativeUserValue", 510, 0, 80)

                ' AddStandardRow works on the whole entries array and the panel rather than
                ' returning one slot. It therefore runs after the earlier slots are filled and
                ' before the "Display Power" group.
                LabelLayout.AddStandardRow(684, entries, panel, 150)

                ' A new group starts here. SetBounds(90, 60) then applies to the list and heading
                ' that follow.
                panel.Add(170, 150)
                entries(18) = panel.BuildHeading("Display Power for Each Design ")
                panel.SetBounds(90, 60)
                entries(21) = panel.AddControl(_ButtonType.ListBox, "Sample_Size_List", "Variance_List2")
                entries(19) = panel.BuildHeading("Sample Size")
                ' The state saved here is the one the second column of combos starts from after
                ' PopState.
                panel.PushState()

                ' These bounds apply only to the first column of four combos and are discarded by
                ' PopState.
                panel.SetBounds(115, 140)
                entries(150) = panel.AddControl(_ButtonType.ComboBox2, "N_Combo", "Nmax")
                entries(155) = panel.AddControl(_ButtonType.ComboBox2, "TL_Span_Combo", "3")
                entries(159) = panel.AddControl(_ButtonType.ComboBox2, "TL_Type_Combo", "TL_Loc_Combo")
                entries(153) = panel.AddControl(_ButtonType.ComboBox2, "Power_Combo", "0.0005")

                panel.PopState()

                ' The second column restarts from the restored state. SetRange repeats the 115/140
                ' bounds with the 325 argument, and case 163 passes 120 in place of 115.
                panel.SetRange(325, 115, 140)

                entries(158) = panel.AddControl(_ButtonType.ComboBox2, "Alpha_Combo", "0.6")
                entries(151) = panel.AddControl(_ButtonType.ComboBox2, "TL_Prop02_Combo", "0.99")
                entries(156) = panel.AddControl(_ButtonType.ComboBox2, "TL_Axis_Combo", "n_ge3")
                entries(152) = panel.AddControl(_ButtonType.ComboBox2, "TL_SD_Combo", "1.0")

            ' This is laid out like case 161, but the first group starts at Add(260, 270, True)
            ' and the tolerance block adds extra pilot combos in slots 142–144 and 161–165.
            Case 163 'param_DBTT_Binomial()
                layoutName = "DBTT_Pilot'"
                upperBound = 306
                ReDim entries(upperBound)
                panel.Add(260, 270, True)
                entries(1) = panel.BuildRow(2, 691, panel.NormalizeSelection("Deterministic Data Table", ""), 150)
                entries(304) = panel.BuildHeading("Tolerance Limit")
                entries(6) = panel.AddControl(_ButtonType.ListBox, "TL_Span_List", "TL_Span_List2", 100)

                entries(38) = panel.BuildHeading("0")
                entries(39) = panel.BuildHeading("Design")
                entries(292) = panel.BuildHeading("1")
                entries(9) = panel.AddRangeEntry(_RangeType.Power, "0.6", "0.99", 1286, 2747)
                entries(8) = panel.AddRangeEntry(_RangeType.Alpha, "0.0005", "0.05", 311, 1029)
                entries(293) = panel.BuildHeading("Tolerance Interval")
                entries(7) = panel.AddRangeEntry(_RangeType.N_GE3, "3", "Nmax", 309, 1027)
                entries(294) = panel.BuildHeading("Power/Sample Size")
                entries(305) = panel.BuildSubHeading("Data Table")
                ' Range ids GT0 and Ratio_GT0 replace the Prop and SD ranges used in case 161. The
                ' id values 692/1632 and 693/1631 are passed as given.
                entries(5) = panel.AddRangeEntry(_RangeType.GT0, "1", "0.995", 692, 1632)
                entries(2) = panel.AddRangeEntry(_RangeType.Ratio_GT0, "0.0001", "9999", 693, 1631)
                entries(306) = panel.BuildSubHeading("Log10 Scale")
                entries(142) = panel.AddControl(_ButtonType.ComboBox2, "TL_ProbType_Combo", "0.99", 100)
                entries(163) = panel.AddControl(_ButtonType.ComboBox2, "TL_Alpha_Combo", "0.05", 100)
                entries(303) = panel.BuildSubHeading("Log10 Scale")
                entries(4) = panel.AddRangeEntry(_RangeType.Prop_GE0_LT1, "0.005", "0.995", 169, 1080)
                ' The second text is a resource lookup joined with NormalizeSelection("Fail", "").
                ' It is built once at layout time.
                entries(10) = panel.AddControl(_ButtonType.List_42, ResourceStrings.Lookup(669846), ResourceStrings.Lookup(669867) & panel.NormalizeSelection("Fail", ""), 140)

                ' The state is pushed twice so that it can be restored twice. The first restore
                ' comes after the narrowed pair in slots 3 and 143, and the second after slots 161
                ' and 164.
                panel.PushState()
                panel.PushState()

                ' The narrowed range is relative to the current Indent and Margin: 10 further in,
                ' 10 less margin, with 100 as the third argument.
                panel.SetRange(panel.Indent + 10, panel.Margin - 10, 100)

                entries(3) = panel.AddControl(_ButtonType.ComboBox2, "TL_Pilot_Fail_rate_Combo", "0.05")
                entries(143) = panel.AddControl(_ButtonType.ComboBox2, "TL_Pilot_Alpha_Combo", "0.05")
                ' This pops the inner push and undoes the SetRange above for slots 161 and 164.
                panel.PopState()
                entries(161) = panel.AddControl(_ButtonType.ComboBox2, "TL_Fail_Rate_change_Combo", "0.95")
                entries(164) = panel.AddControl(_ButtonType.ComboBox2, "TL_Alpha2_Combo", "0.05")
                ' This pops the outer push before the power combo in slot 144 is added.
                panel.PopState()
                entries(144) = panel.AddControl(_ButtonType.ComboBox2, "TL_Power_Combo", "0.9")
                ' Only the sign combo in slot 162 is built while the panel is deactivated.
                panel.Deactivate()
                entries(162) = panel.AddControl(_ButtonType.ComboBox2, "TL_Sign_Combo", ResourceStrings.Lookup(670311))
                panel.Activate()

                panel.Add(145, 60)
                entries(296) = panel.BuildHeading("Sample")
                entries(11) = panel.AddCheckBox("Size", 1, 1032, "Num Pilot Sites")
                entries(165) = panel.AddCheckBox("1", 1, 2104, panel.Indent + 20)
                entries(47) = panel.AddCheckBox("2", 1, 1450, panel.Indent + 20)
                entries(28) = panel.AddCheckBox("ratio", 1, 1483, "gp1/gp2")
                panel.Deactivate()
                entries(46) = panel.AddControl(_ButtonType.ComboBox2, "combo_event_blank", "", 0, 205)
                panel.Activate()

                LabelLayout.LoadEntryValues(Layouts.PageKinds.Footer, entries, panel)

                entries(90) = panel.AddDefaultCheckBox()

                entries(300) = panel.BuildHeading("Variance Estimate Method")
                entries(20) = panel.AddControl(_ButtonType.ListBox, "Variance_List", "Variance_List2")
                entries(160) = panel.AddControl(_ButtonType.ListBox, "Tolerance_List", "Tolerance_List2")
                entries(22) = panel.AddControl(_ButtonType.ListBox, "Tolerance_List", "Tolerance_List3")
                entries(301) = panel.BuildHeading("Alternative Hypothesis")
                entries(13) = panel.AddControl(_ButtonType.TextBox2, "AlternativeUserValue", "AlternativeUserValue", 510, 0, 80)


                ' The same step as case 161 is used, but with id 699 in place of 684.
                LabelLayout.AddStandardRow(699, entries, panel, 150)

                panel.Add(170, 150)
                entries(18) = panel.BuildHeading("Display Power for Each Design ")
                panel.SetBounds(90, 60)
                entries(21) = panel.AddControl(_ButtonType.ListBox, "Sample_Size_List", "Variance_List2")
                entries(19) = panel.BuildHeading("Sample Size")
                panel.PushState()

                panel.SetBounds(115, 140)
                entries(150) = panel.AddControl(_ButtonType.ComboBox2, "N_Combo", "Nmax")

                entries(155) = panel.AddControl(_ButtonType.ComboBox2, "TL_Span_Combo", "3")
                entries(153) = panel.AddControl(_ButtonType.ComboBox2, "Power_Combo", "0.0005")
                entries(158) = panel.AddControl(_ButtonType.ComboBox2, "Alpha_Combo", "0.6")

                ' As in case 161, the second column starts from the state pushed before the first
                ' column. Its SetRange uses 120 rather than 115.
                panel.PopState()
                panel.SetRange(325, 120, 140)

                entries(152) = panel.AddControl(_ButtonType.ComboBox2, "TL_SD_Combo", "1.0")
                entries(151) = panel.AddControl(_ButtonType.ComboBox2, "TL_Prop02_Combo", "0.99")
                entries(159) = panel.AddControl(_ButtonType.ComboBox2, "TL_Type_Combo", "TL_Loc_Combo")
                entries(157) = panel.AddControl(_ButtonType.ComboBox2, "TL_Prop01_Combo", "0.95")
                entries(156) = panel.AddControl(_ButtonType.ComboBox2, "TL_Axis_Combo", "n_ge3")

        End Select



    End Sub


End Module
