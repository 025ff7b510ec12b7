' Builds the control set for one of nine analysis layouts, chosen by analysisId, and hands it back
' through the ByRef parameters. Each Case sets the title text, sizes the items array and fills
' fixed slots of it with the values returned by the panel's Build, Add and layout helpers. The
' panel object carries layout state from one call to the next, so the order of calls inside a case
' is significant. The four ANOVA cases and the five regression cases each follow one outline:
' opening layout, choice controls, operator-ignore checkboxes, style entries, assumptions, summary
' heading, tools, a standard row, then the trailing sections. Slot numbers are assigned per case,
' and the same slot can hold a different kind of control in a different case.
Imports PASS_15
Imports PASS_15.modVariableType
Imports PASS_15.modStartupParameters
Imports PASS_15.modAnalysisSpec
Imports VB = Microsoft.VisualBasic
Imports System.Math


Partial Module DialogFactory

    ''' <summary>
    ''' Every output leaves through a ByRef parameter: title, maxItem, the resized items array and
    ''' the panel whose state the calls advance. analysisId is only read. There is no Case Else, so
    ''' an analysisId that matches none of the nine cases returns title, maxItem, items and panel
    ''' exactly as the caller passed them. Callers must not assume that items was resized in that
    ''' case.
    ''' </summary>
    Public Sub BuildControls(ByRef analysisId As Integer, ByRef title As String, ByRef maxItem As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' choiceList holds text that is passed through NormalizeSelection or appended to a button
        ' label. Each case that reads it assigns it earlier in the same section, so a value from
        ' one section or one call never reaches a later control.
        Dim choiceList As String
        ' part1 to part7 are scratch pieces that are concatenated into choiceList. The ANOVA cases
        ' fill only part2 to part6. The first regression case refills part1 to part7, then part1
        ' to part4, then part1 to part5, each time just before it joins them. A case never reads a
        ' part it has not filled.
        Dim part1 As String
        Dim part2 As String
        Dim part3 As String
        Dim part4 As String
        Dim part5 As String
        Dim part6 As String
        Dim part7 As String
        ' Each of the four ANOVA cases uses its own ControlIds value. Only Slot54 and Slot55 are
        ' assigned before the value is passed to AddStandardRow. The regression cases call an
        ' AddStandardRow overload that takes no ControlIds.
        Dim rowIds1 As LabelLayout.ControlIds
        Dim rowIds2 As LabelLayout.ControlIds
        Dim rowIds3 As LabelLayout.ControlIds
        Dim rowIds4 As LabelLayout.ControlIds
        ' The branches share no code. Each case repeats its whole control sequence. A change to a
        ' common section, such as the Tools buttons or the Power and Alpha boxes, therefore has to
        ' be made in every case that carries it, or the layouts drift apart.
        Select Case analysisId

            ' The one-way tests case. It differs from the other three ANOVA cases in these ways:
            ' its choice row uses a raw string, its items(31) list has flag 0, it builds a
            ' combined PDiff range box and four extra choice lists, it uses slot 176 for a
            ' checkbox, and its standard row is built with id 2318 and width 160.
            Case _listOfChoices.BasicAnovaWithOneWayTests
                ' All four ANOVA cases use the same title string id, 633188, so the title cannot
                ' tell these layouts apart.
                title = StringTable.Lookup(633188)
                ' ReDim items(292) gives 293 elements, indices 0 to 292. The highest slot written
                ' in any ANOVA case is 225, so there is headroom up to 292. A slot above 292 would
                ' throw IndexOutOfRangeException at the assignment.
                maxItem = 292
                ' ReDim without Preserve discards the array the caller passed in. Every element
                ' starts as Nothing, and any slot not written here or by a helper that receives
                ' items, such as items(0) or items(4), stays Nothing.
                ReDim items(maxItem)

                'Layout
                panel.Add(200, 270, True)

                'Choices
                items(1) = panel.BuildRow(_boxType.Choice_1, 2312, panel.NormalizeSelection(StringTable.Lookup(653202), ""), 230)
                ' Headings in the ANOVA cases take slots 215 to 225. This keeps them apart from
                ' the lower slots used for input controls and lets code read each heading by its
                ' fixed index.
                items(218) = panel.BuildHeading(StringTable.Lookup(653334))
                ' AddChoiceList takes a button type, a label, a 0 or 1 flag, two numeric ids, a
                ' second text and a width. The widths used in this method are 205 and 110. This
                ' call is identical in all four ANOVA cases.
                items(30) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653369), 1, 2310, 3077, StringTable.Lookup(653420), 205)
                ' The choice button at slot 160 is built with the same arguments in all four ANOVA
                ' cases, and it comes right after the list at slot 30.
                items(160) = panel.AddChoiceButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653433), StringTable.Lookup(301236), 2325, 3082, 110)
                items(219) = panel.BuildHeading(StringTable.Lookup(229646))
                ' Here items(7) is a choice list with flag 1 and ids 446 and 3083. The Tukey and
                ' CI-with-CGE cases put a different list in the same slot (flag 0, ids 1219 and
                ' 282). The CI-differences case puts a range box there. Code reading items(7) must
                ' not assume one kind of control.
                items(7) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(596462), 1, 446, 3083, "", 110)
                ' items(5) is the same choice list in the first two ANOVA cases and the fourth. In
                ' the CI-differences case it passes an empty second text instead of the lookup
                ' shown here.
                items(5) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(559172), 0, 2317, 3088, StringTable.Lookup(653496), 205)
                ' items(161) is an AddButton with an explicit width of 110, the same width as the
                ' neighbouring lists. The CI-differences case omits this slot.
                items(161) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653549), StringTable.Lookup(653584), 110)
                ' Three headings in a row, at slots 38, 39 and 215, with no control between them.
                ' Every case builds 38 and 39 in this order, so their relative position is shared.
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(215) = panel.BuildHeading(StringTable.Lookup(559360))
                ' Every case in this method builds the Power range box with the numeric pair 1286
                ' and 2747. Changing the pair in one case alone would make that layout behave
                ' differently from the others.
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                ' The Alpha range box likewise uses 311 and 1029 in every case. Its second label
                ' varies: it is 559426 in the ANOVA cases, in the predictor case and in the
                ' tolerance case, but 601709 in the other three regression cases.
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(216) = panel.BuildHeading(StringTable.Lookup(315051))
                ' In the ANOVA cases, items(6) is an AtLeastOne range box with ids 309 and 1452.
                ' The regression cases reuse slot 6 with 309 paired with 2071 or 1027, or with
                ' NGroup and 1794 in the first regression case.
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(648833), 309, 1452)
                items(217) = panel.BuildHeading(StringTable.Lookup(559948))
                ' In this case items(31) is built with flag 0 and a fixed second text. The other
                ' three ANOVA cases pass flag 1 and a choiceList normalized through
                ' NormalizeSelection, and each uses a different second id (3090, 3167, 3165).
                items(31) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(585584), 0, 2326, 3089, StringTable.Lookup(653625), 110)
                ' The two Prop01 range boxes share their range type but differ in first ids (748
                ' and 835) and second ids (1896 and 1897).
                items(2) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(653829), StringTable.Lookup(598268), 748, 1896)
                items(3) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(653872), StringTable.Lookup(649049), 835, 1897)
                ' The range type PDiff_Full_LEP5_NE0 appears only in this case. The other ANOVA
                ' cases split it into a PDiff_Full_NE0 box at slot 176 and a PDiff_Full_LEP5 box
                ' at slot 170.
                items(170) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_LEP5_NE0, StringTable.Lookup(653929), StringTable.Lookup(653992), 493, 3079)
                ' The two Ratio_NE1 boxes share first id 444 and differ only in labels and second
                ' id (3080 and 3081). This is why they need separate slots, 171 and 172.
                items(171) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(654021), StringTable.Lookup(602211), 444, 3080)
                items(172) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(654074), StringTable.Lookup(654137), 444, 3081)
                ' The lists at slots 32 to 35 reuse the labels of the boxes at slots 3, 170, 171
                ' and 172. Each passes an empty second text and width 110. Slots 34 and 35 also
                ' share first id 2316.
                items(32) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653872), 1, 2314, 3084, "", 110)
                items(33) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653929), 1, 2315, 3085, "", 110)
                items(34) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(654021), 1, 2316, 3086, "", 110)
                items(35) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(654074), 1, 2316, 3087, "", 110)

                'Operator Ignore
                panel.Add(90, 60)
                ' The operator-ignore heading is at slot 221 in the ANOVA cases and at slot 296 in
                ' the regression cases.
                items(221) = panel.BuildHeading(StringTable.Lookup(563484))
                ' This AddCheckBox call passes a string as its fourth argument, while the two that
                ' follow pass a number computed from panel.Indent. The argument type decides which
                ' overload runs.
                items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(654160))
                ' panel.Indent is read at each call, so the two following checkboxes sit 20 units
                ' past whatever Indent is at that moment. In this case the slot is 176. The other
                ' ANOVA cases use 183, because 176 holds a range box there.
                items(176) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' These two checkboxes take no fourth argument and pass 0 where the ones above
                ' pass 1. They share id 1032 with items(11).
                items(14) = panel.AddCheckBox(StringTable.Lookup(654177), 0, 1032)
                items(167) = panel.AddCheckBox(StringTable.Lookup(616880), 0, 1032)
                ' items(28) comes last among the checkboxes. Both MLR cases build the same kind of
                ' checkbox (label 563712, flag 1, id 1483) at slot 313 or 314 instead of 28.
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                ' Deactivate and Activate bracket exactly one control, the AddButton2 at slot 46.
                ' Controls added before Deactivate and after Activate fall outside the pair, so
                ' moving a line across it changes which state that control is built under.
                panel.Deactivate()
                ' AddButton2 receives an empty second text and 0 before its width of 205. The
                ' regression cases build the same call, but at slot 144 or 112.
                items(46) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(225) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                panel.SetStart(120)
                ' The four Tools buttons reuse the Power and Alpha label ids (559391 and 559413)
                ' as their second text, which ties them to the range boxes at slots 9 and 8.
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                items(40) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559413))
                ' items(41) and items(22) share the first label 565343 and differ only in the
                ' second text.
                items(41) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654226))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654263))
                items(224) = panel.BuildHeading(StringTable.Lookup(564143))
                ' The TextBox2 button at slot 13 is built with 510, 0 and 80 in every case of the
                ' method.
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Slot54 and Slot55 receive 56 and 57 in all four ANOVA cases. Only the first
                ' argument and the width of the AddStandardRow call differ: here 2318 and 160;
                ' elsewhere 2327, 2329 or 2328 with 205.
                rowIds1.Slot54 = 56
                rowIds1.Slot55 = 57
                LabelLayout.AddStandardRow(2318, rowIds1, items, panel, 160)

                'Covariates
                panel.Add(170, 190)
                ' The covariates block is identical in all four ANOVA cases: a heading, a checkbox
                ' with id 1033, the scatter plot button and a bracketed checkbox.
                items(16) = panel.BuildHeading(StringTable.Lookup(617222))
                items(10) = panel.AddCheckBox(StringTable.Lookup(654284), 0, 1033)
                ' ScatterPlotButton takes no arguments. Its result goes to slot 54, the slot right
                ' before the bracketed checkbox at 55.
                items(54) = panel.ScatterPlotButton()
                ' As with slot 46, Deactivate and Activate bracket only the checkbox at slot 55.
                ' That checkbox takes the number 166 as its fourth argument rather than an
                ' Indent-based value.
                panel.Deactivate()
                items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                ' panel.Add(170, 150) starts the next block. It receives no third argument, unlike
                ' the opening Add(…, 270, True).
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                ' SetBounds(120, 60) comes before the four ListBox buttons at slots 21, 42, 43 and
                ' 44. These reuse the second texts of the Tools buttons at slots 20, 40, 41 and
                ' 22.
                panel.SetBounds(120, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(609147), StringTable.Lookup(559391))
                items(42) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(559413))
                items(43) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654226))
                items(44) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654263))

                ' The heading comes first, then PushState. The eight-button column is built
                ' between PushState and PopState under SetBounds(100, 140). The controls after
                ' PopState are built under SetRange instead.
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(100, 140)
                ' In this case the first column fills slots 156, 154, 153, 151, 152, 173, 174 and
                ' 175, in that order. The other ANOVA cases insert 190, 192, 194 and 196 between
                ' these slots.
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(652484))
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654329), StringTable.Lookup(654352))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(586910), StringTable.Lookup(94125))
                items(173) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654359), StringTable.Lookup(654388))
                items(174) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654401), StringTable.Lookup(654430))
                items(175) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654443), StringTable.Lookup(654466))

                ' PopState closes the bracket opened at PushState. SetRange then sets three values
                ' (325, 120, 140) for the second column. The same three values are used in all
                ' four ANOVA cases.
                panel.PopState()
                panel.SetRange(325, 120, 140)

                ' The second column fills slots 150 and 162 to 165 with the same label pairs in
                ' all four ANOVA cases.
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654489), StringTable.Lookup(654530))
                items(162) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654553), StringTable.Lookup(654598))
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654625), StringTable.Lookup(654680))
                items(164) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654717), StringTable.Lookup(654760))
                items(165) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654785), StringTable.Lookup(654838))
            ' The Tukey case follows the one-way outline. It differs in these ways: it builds the
            ' choiceList from five parts, it makes items(31) a normalized list with flag 1, it
            ' lays out nine range boxes including slots 176 to 180, it moves the indented checkbox
            ' to slot 183, it adds buttons 190, 192, 194 and 196, and its standard row uses 2327
            ' with width 205.
            Case _listOfChoices.BasicAnovaWithTukey
                ' The title and array size are the same as in the one-way case, so slots up to 292
                ' are again valid.
                title = StringTable.Lookup(633188)
                maxItem = 292
                ReDim items(maxItem)

                'Layout
                panel.Add(200, 270, True)

                'Choices
                choiceList = StringTable.Lookup(654873)
                ' The choice row text comes from Lookup(654873) through choiceList, the same
                ' string the CI cases use. The one-way case passes 653202 directly.
                items(1) = panel.BuildRow(_boxType.Choice_1, 2312, panel.NormalizeSelection(choiceList, ""), 230)
                items(218) = panel.BuildHeading(StringTable.Lookup(653334))
                items(30) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653369), 1, 2310, 3077, StringTable.Lookup(653420), 205)
                items(160) = panel.AddChoiceButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653433), StringTable.Lookup(301236), 2325, 3082, 110)
                items(219) = panel.BuildHeading(StringTable.Lookup(229646))
                ' Here items(7) is built with flag 0 and ids 1219 and 282, the same as in the
                ' CI-with-CGE case.
                items(7) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(619707), 0, 1219, 282, "", 110)
                items(5) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(559172), 0, 2317, 3088, StringTable.Lookup(653496), 205)
                items(161) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653549), StringTable.Lookup(653584), 110)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(215) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(216) = panel.BuildHeading(StringTable.Lookup(315051))
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(648833), 309, 1452)
                items(217) = panel.BuildHeading(StringTable.Lookup(559948))
                ' part2 to part6 are filled before the concatenation below. part1 and part7 are
                ' left untouched in this case.
                part2 = StringTable.Lookup(655003)
                part3 = StringTable.Lookup(655016)
                part4 = StringTable.Lookup(655033)
                part5 = StringTable.Lookup(655050)
                part6 = StringTable.Lookup(655067)
                ' With S standing for Lookup(34324), the result is p3 p4 p5 p6 S p2 p4 p5 S p2 p3
                ' p5 S p2 p3 p4 S. That gives four groups, each followed by S, so the string ends
                ' with S. part6 appears only in the first group, and each later group drops one of
                ' part3, part4 or part5.
                choiceList = part3 + part4 + part5 + part6 + StringTable.Lookup(34324) + part2 + part4 + part5 + StringTable.Lookup(34324) + part2 + part3 + part5 + StringTable.Lookup(34324) + part2 + part3 + part4 + StringTable.Lookup(34324)
                ' The flag is 1 and the list is normalized here. The second id 3090 is specific to
                ' this case.
                items(31) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(585584), 1, 2326, 3090, panel.NormalizeSelection(choiceList, ""), 110)
                ' The nine range boxes use second ids 3000, 280, 281, 285, 286, 289, 290, 293 and
                ' 294. Slot 180 comes between slots 2 and 3, and slots 176 to 178 hold PDiff and
                ' ratio boxes that the one-way case does not have.
                items(2) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655072), StringTable.Lookup(598268), 748, 3000)
                items(180) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655123), StringTable.Lookup(597967), 817, 280)
                items(3) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655188), StringTable.Lookup(37082), 835, 281)
                ' Slot 176 holds a PDiff_Full_NE0 range box in this case. That is why the indented
                ' checkbox below moves to slot 183.
                items(176) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_NE0, StringTable.Lookup(655235), StringTable.Lookup(655300), 816, 285)
                items(170) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(655323), StringTable.Lookup(1976), 249, 286)
                items(177) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(655370), StringTable.Lookup(323296), 817, 289)
                ' The Ratio_GT0 boxes at slots 171 and 172 use first id 252. The CI-differences
                ' case uses 444 for the same slots.
                items(171) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655425), StringTable.Lookup(20279), 252, 290)
                items(178) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(655462), StringTable.Lookup(323296), 817, 293)
                items(172) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655527), StringTable.Lookup(20279), 252, 294)

                'Operator Ignore
                panel.Add(90, 60)
                items(221) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(655574))
                ' The slot is 183 rather than 176 because 176 is already taken by a range box in
                ' this case.
                items(183) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(14) = panel.AddCheckBox(StringTable.Lookup(654177), 0, 1032)
                items(167) = panel.AddCheckBox(StringTable.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()
                items(46) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(225) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                panel.SetStart(120)

                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                items(40) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559413))
                items(41) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654226))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654263))
                items(224) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                rowIds2.Slot54 = 56
                rowIds2.Slot55 = 57
                ' The standard row uses first argument 2327 and width 205, compared with 2318 and
                ' 160 in the one-way case.
                LabelLayout.AddStandardRow(2327, rowIds2, items, panel, 205)

                'Covariates
                panel.Add(170, 190)
                items(16) = panel.BuildHeading(StringTable.Lookup(617222))
                items(10) = panel.AddCheckBox(StringTable.Lookup(654284), 0, 1033)
                items(54) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(120, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(609147), StringTable.Lookup(559391))
                items(42) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(559413))
                items(43) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654226))
                items(44) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654263))

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(100, 140)
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(652484))
                ' The first column fills slots 156, 154, 153, 151, 152, 190, 173, 192, 174, 194,
                ' 175 and 196. Slots 190 to 196 alternate with 173 to 175, and the second text of
                ' each button matches the range box it follows.
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655591), StringTable.Lookup(654352))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655614), StringTable.Lookup(94125))
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655637), StringTable.Lookup(655662))
                items(173) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655669), StringTable.Lookup(655694))
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655701), StringTable.Lookup(655726))
                items(174) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655733), StringTable.Lookup(655758))
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655765), StringTable.Lookup(655790))
                items(175) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655797), StringTable.Lookup(655822))
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655829), StringTable.Lookup(655852))

                panel.PopState()
                ' The second column after PopState is identical to the one-way case.
                panel.SetRange(325, 120, 140)

                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654489), StringTable.Lookup(654530))
                items(162) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654553), StringTable.Lookup(654598))
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654625), StringTable.Lookup(654680))
                items(164) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654717), StringTable.Lookup(654760))
                items(165) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654785), StringTable.Lookup(654838))
            ' The CI-differences case opens with Add(225, 270, True) instead of 200. Its choice
            ' row uses 2330 with width 150. It leaves out the items(7) list and the items(161)
            ' button, and it places a Prop01 range box at slot 7.
            Case _listOfChoices.BasicAnovaWithConfidenceIntervalsForDifferences
                title = StringTable.Lookup(633188)
                maxItem = 292
                ReDim items(maxItem)
                'Layout
                panel.Add(225, 270, True)


                'Choices
                choiceList = StringTable.Lookup(654873)
                ' BuildRow takes id 2330 and width 150 here. The other three ANOVA cases use 2312
                ' and 230.
                items(1) = panel.BuildRow(_boxType.Choice_1, 2330, panel.NormalizeSelection(choiceList, ""), 150)
                items(218) = panel.BuildHeading(StringTable.Lookup(653334))
                items(30) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653369), 1, 2310, 3077, StringTable.Lookup(653420), 205)
                items(160) = panel.AddChoiceButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653433), StringTable.Lookup(301236), 2325, 3082, 110)
                items(219) = panel.BuildHeading(StringTable.Lookup(229646))
                ' items(5) passes an empty second text in this case only.
                items(5) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(559172), 0, 2317, 3088, "", 205)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(215) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(216) = panel.BuildHeading(StringTable.Lookup(315051))
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(648833), 309, 1452)
                items(217) = panel.BuildHeading(StringTable.Lookup(559948))
                ' part2 comes from 655859 here, not 655003. That is the only difference from the
                ' Tukey concatenation below it, so choiceList changes only in the groups that
                ' contain part2.
                part2 = StringTable.Lookup(655859)
                part3 = StringTable.Lookup(655016)
                part4 = StringTable.Lookup(655033)
                part5 = StringTable.Lookup(655050)
                part6 = StringTable.Lookup(655067)
                choiceList = part3 + part4 + part5 + part6 + StringTable.Lookup(34324) + part2 + part4 + part5 + StringTable.Lookup(34324) + part2 + part3 + part5 + StringTable.Lookup(34324) + part2 + part3 + part4 + StringTable.Lookup(34324)
                ' The second id 3167 is unique to this case.
                items(31) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(585584), 1, 2326, 3167, panel.NormalizeSelection(choiceList, ""), 110)
                items(2) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655072), StringTable.Lookup(598268), 748, 1915)
                ' Slots 180 and 7 receive the same pair, 817 and 1938, with different labels, and
                ' both use the Prop01 type.
                items(180) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655876), StringTable.Lookup(587577), 817, 1938)
                items(7) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655947), StringTable.Lookup(589286), 817, 1938)
                items(3) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655188), StringTable.Lookup(598268), 835, 1916)
                ' The second ids in this case fall between 1915 and 1941. Slots 176, 177 and 178
                ' use first id 816 or 817, and slots 170 to 172 use 493 or 444.
                items(176) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_NE0, StringTable.Lookup(656018), StringTable.Lookup(559426), 816, 1939)
                items(170) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(655323), StringTable.Lookup(1976), 493, 1917)
                items(177) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(656075), StringTable.Lookup(589403), 817, 1940)
                items(171) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655425), StringTable.Lookup(20279), 444, 1918)
                items(178) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(656122), StringTable.Lookup(586055), 817, 1941)
                items(172) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655527), StringTable.Lookup(20279), 444, 1919)

                'Operator Ignore
                panel.Add(90, 60)
                items(221) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(655574))
                items(183) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(14) = panel.AddCheckBox(StringTable.Lookup(654177), 0, 1032)
                items(167) = panel.AddCheckBox(StringTable.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()
                items(46) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(225) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                panel.SetStart(120)

                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                items(40) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559413))
                items(41) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654226))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654263))
                items(224) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                rowIds3.Slot54 = 56
                rowIds3.Slot55 = 57
                ' The standard row uses 2329 with width 205.
                LabelLayout.AddStandardRow(2329, rowIds3, items, panel, 205)

                'Covariates
                panel.Add(170, 190)
                items(16) = panel.BuildHeading(StringTable.Lookup(617222))
                items(10) = panel.AddCheckBox(StringTable.Lookup(654284), 0, 1033)
                items(54) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(120, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(609147), StringTable.Lookup(559391))
                items(42) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(559413))
                items(43) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654226))
                items(44) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654263))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))

                panel.PushState()
                panel.SetBounds(100, 140)
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(652484))
                ' In this case the first column places slot 179 right after slot 151. The other
                ' ANOVA cases do not use slot 179.
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(656179), StringTable.Lookup(656206))
                items(179) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(656215), StringTable.Lookup(656242))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655614), StringTable.Lookup(94125))
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655637), StringTable.Lookup(655662))
                items(173) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655669), StringTable.Lookup(655694))
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655701), StringTable.Lookup(655726))
                items(174) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655733), StringTable.Lookup(655758))
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655765), StringTable.Lookup(655790))
                items(175) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655797), StringTable.Lookup(655822))
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655829), StringTable.Lookup(655852))

                panel.PopState()
                panel.SetRange(325, 120, 140)

                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654489), StringTable.Lookup(654530))
                items(162) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654553), StringTable.Lookup(654598))
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654625), StringTable.Lookup(654680))
                items(164) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654717), StringTable.Lookup(654760))
                items(165) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654785), StringTable.Lookup(654838))
            ' The CI-with-CGE case matches the Tukey case in most calls. It differs in the second
            ' ids of items(31) and the range boxes (3165, 3166 and 296 to 306), in several labels,
            ' and in the standard row id 2328.
            Case _listOfChoices.BasicAnovaWith_CI_and_CGE
                title = StringTable.Lookup(633188)
                maxItem = 292
                ReDim items(maxItem)

                'Layout
                panel.Add(200, 270, True)

                'Choices
                choiceList = StringTable.Lookup(654873)
                items(1) = panel.BuildRow(_boxType.Choice_1, 2312, panel.NormalizeSelection(choiceList, ""), 230)
                items(218) = panel.BuildHeading(StringTable.Lookup(653334))
                items(30) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(653369), 1, 2310, 3077, StringTable.Lookup(653420), 205)
                items(160) = panel.AddChoiceButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653433), StringTable.Lookup(301236), 2325, 3082, 110)
                items(219) = panel.BuildHeading(StringTable.Lookup(229646))
                items(7) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(619707), 0, 1219, 282, "", 110)
                items(5) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(559172), 0, 2317, 3088, StringTable.Lookup(653496), 205)
                items(161) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(653549), StringTable.Lookup(653584), 110)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(215) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(216) = panel.BuildHeading(StringTable.Lookup(315051))
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(600791), StringTable.Lookup(648833), 309, 1452)
                items(217) = panel.BuildHeading(StringTable.Lookup(559948))
                part2 = StringTable.Lookup(655003)
                part3 = StringTable.Lookup(655016)
                part4 = StringTable.Lookup(655033)
                part5 = StringTable.Lookup(655050)
                part6 = StringTable.Lookup(655067)
                choiceList = part3 + part4 + part5 + part6 + StringTable.Lookup(34324) + part2 + part4 + part5 + StringTable.Lookup(34324) + part2 + part3 + part5 + StringTable.Lookup(34324) + part2 + part3 + part4 + StringTable.Lookup(34324)
                ' The second id 3165 differs from 3090 in the Tukey case, even though the
                ' concatenated choiceList is built from the same parts.
                items(31) = panel.AddChoiceList(Enums._ButtonType.ListBox, StringTable.Lookup(585584), 1, 2326, 3165, panel.NormalizeSelection(choiceList, ""), 110)
                items(2) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655072), StringTable.Lookup(598268), 748, 3166)
                ' The range boxes here use second ids 296 to 306. Slots 171 and 172 take label
                ' 589520 as their second text, where the Tukey case uses 20279.
                items(180) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(656251), StringTable.Lookup(597967), 817, 296)
                items(3) = panel.AddRangeBox(Enums._RangeType.Prop01, StringTable.Lookup(655188), StringTable.Lookup(598268), 835, 297)
                items(176) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_NE0, StringTable.Lookup(656308), StringTable.Lookup(656365), 816, 299)
                items(170) = panel.AddRangeBox(Enums._RangeType.PDiff_Full_LEP5, StringTable.Lookup(655323), StringTable.Lookup(37075), 249, 300)
                items(177) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(656384), StringTable.Lookup(656431), 817, 302)
                items(171) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655425), StringTable.Lookup(589520), 252, 303)
                items(178) = panel.AddRangeBox(Enums._RangeType.Ratio_NE1, StringTable.Lookup(656450), StringTable.Lookup(656431), 817, 305)
                items(172) = panel.AddRangeBox(Enums._RangeType.Ratio_GT0, StringTable.Lookup(655527), StringTable.Lookup(589520), 252, 306)

                'Operator Ignore
                panel.Add(90, 60)
                items(221) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(563541), 1, 1032, StringTable.Lookup(655574))
                ' The same slot 183 as in the Tukey case, because slot 176 again holds a range
                ' box.
                items(183) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)

                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(14) = panel.AddCheckBox(StringTable.Lookup(654177), 0, 1032)
                items(167) = panel.AddCheckBox(StringTable.Lookup(616880), 0, 1032)
                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(599391))

                panel.Deactivate()
                items(46) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(225) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                panel.SetStart(120)

                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                items(40) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(559413))
                items(41) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654226))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(565343), StringTable.Lookup(654263))
                items(224) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                rowIds4.Slot54 = 56
                rowIds4.Slot55 = 57
                ' The standard row uses 2328 with width 205. Slot54 and Slot55 get the same values
                ' as in the other ANOVA cases.
                LabelLayout.AddStandardRow(2328, rowIds4, items, panel, 205)

                'Covariates
                panel.Add(170, 190)
                items(16) = panel.BuildHeading(StringTable.Lookup(617222))
                items(10) = panel.AddCheckBox(StringTable.Lookup(654284), 0, 1033)
                items(54) = panel.ScatterPlotButton()
                panel.Deactivate()
                items(55) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, 166)
                panel.Activate()

                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))

                panel.SetBounds(120, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(609147), StringTable.Lookup(559391))
                items(42) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595582), StringTable.Lookup(559413))
                items(43) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654226))
                items(44) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(654263))

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(100, 140)
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(649365), StringTable.Lookup(652484))
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655591), StringTable.Lookup(654352))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655614), StringTable.Lookup(94125))
                items(190) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655637), StringTable.Lookup(655662))
                items(173) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655669), StringTable.Lookup(655694))
                items(192) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655701), StringTable.Lookup(655726))
                items(174) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655733), StringTable.Lookup(655758))
                items(194) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655765), StringTable.Lookup(655790))
                items(175) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655797), StringTable.Lookup(655822))
                items(196) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(655829), StringTable.Lookup(655852))

                panel.PopState()
                panel.SetRange(325, 120, 140)

                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654489), StringTable.Lookup(654530))
                items(162) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654553), StringTable.Lookup(654598))
                items(163) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654625), StringTable.Lookup(654680))
                items(164) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654717), StringTable.Lookup(654760))
                items(165) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(654785), StringTable.Lookup(654838))

            ' This case handles simple linear regression tests and confidence intervals. It is the
            ' largest case: items grows to 344, it builds three choiceLists, it includes paired
            ' group-size boxes, and it is the only case that loads style entries with
            ' SectionKind.Highlight. Its Tools area is built in three columns through StoreState
            ' and RestoreStored, and its row comes from AddRowWithOptions.
            Case _listOfChoices.SlrWith_Tests_and_CIs
                ' All five regression cases share title id 596287.
                title = StringTable.Lookup(596287)
                ' ReDim items(344) gives indices 0 to 344. Slots 343 and 344 are both written
                ' below, so the top slot equals maxItem. Any new slot needs maxItem raised first.
                maxItem = 344
                ReDim items(maxItem)

                'Layout
                panel.Add(285, 270, True)

                'Choices
                part1 = StringTable.Lookup(656507)
                ' All seven parts are filled fresh here, and the earlier ANOVA values of the parts
                ' play no part.
                part2 = StringTable.Lookup(656530)
                part3 = StringTable.Lookup(630155)
                part4 = StringTable.Lookup(656553)
                part5 = StringTable.Lookup(656580)
                part6 = StringTable.Lookup(656605)
                part7 = StringTable.Lookup(656630)
                ' With S standing for Lookup(34324), the result is p1 S p2 S p3 S p4 S p5 S p6 S
                ' p7. S appears only between pieces, unlike the ANOVA lists, which also end with
                ' S.
                choiceList = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5 + StringTable.Lookup(34324) + part6 + StringTable.Lookup(34324) + part7
                ' BuildRow gets a literal 6 and no width argument here. The other regression cases
                ' pass 5 or 7, and the ANOVA cases pass _boxType.Choice_1 and a width.
                items(1) = panel.BuildRow(6, 1965, panel.NormalizeSelection(choiceList, ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(229646))
                ' Two ListBox buttons with widths 100 and 150 replace the ANOVA choice lists. The
                ' MLR cases repeat this pair at slots 7 and 10.
                items(7) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(656649), StringTable.Lookup(564938), 100)
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(646989), StringTable.Lookup(647010), 150)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                ' In the regression cases the headings move to slots 292 to 307. Slot 292 is still
                ' free for a heading, because none of these layouts stores a control there.
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))

                ' A second choiceList is built from four parts, p1 S p2 S p3 S p4. It is then
                ' prefixed with Lookup(559614) and used as the second text of the button at slot
                ' 313, which has width 325.
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                choiceList = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4
                items(313) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) + choiceList, 325)

                ' Slots 6, 317 and 117 are NGroup boxes that share first id 1794. Slot 118 is a
                ' Ratio_Alloc box with 1795. These four boxes are linked by their ids, so they
                ' should be edited together.
                items(6) = panel.AddRangeBox(Enums._RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(317) = panel.AddRangeBox(Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(117) = panel.AddRangeBox(Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(118) = panel.AddRangeBox(Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)

                ' Slot 329 takes an N_GE3 box and slot 330 a Percent box with 1877. The second ids
                ' 3288 and 3289 continue the range that 3282 to 3285 began above.
                items(329) = panel.AddRangeBox(Enums._RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(330) = panel.AddRangeBox(Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                ' A third choiceList is built from five fresh parts, p1 S p2 S p3 S p4 S p5. It is
                ' prefixed the same way for the button at slot 323.
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                choiceList = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                items(323) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) + choiceList, 325)

                ' Slots 320 to 322 repeat the labels and first ids of slots 317, 117 and 118 as a
                ' second group. The second ids are the same for 320 and 321, and 3285 for 322 (118
                ' uses 3283). Slot 328 adds a Percent box with 3287.
                items(320) = panel.AddRangeBox(Enums._RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(321) = panel.AddRangeBox(Enums._RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(322) = panel.AddRangeBox(Enums._RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(328) = panel.AddRangeBox(Enums._RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))

                ' BuildSubHeading gives a lower-level heading inside the section that begins at
                ' slot 294.
                items(306) = panel.BuildSubHeading(StringTable.Lookup(631770))
                items(2) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(565105), StringTable.Lookup(20279), 162, 270)
                items(3) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(656670), StringTable.Lookup(1976), 160, 271)

                items(307) = panel.BuildSubHeading(StringTable.Lookup(656753))
                ' The standard-deviation tool button sits at slot 123 here and at slot 162 in the
                ' other regression cases. It is built before the SD range box it precedes.
                items(123) = panel.AddToolButton(Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(Enums._RangeType.SD, StringTable.Lookup(656792), StringTable.Lookup(20279), 161, 1062)
                ' The SD_S1 box at slot 112 uses ids 174 and 1063. This is the only place where
                ' slot 112 is not the AddButton2 built between Deactivate and Activate.
                items(112) = panel.AddRangeBox(Enums._RangeType.SD_S1, StringTable.Lookup(656879), StringTable.Lookup(323875), 174, 1063)

                'Operator Ignore
                panel.Add(255, 60)
                ' The operator-ignore block opens with Add(255, 60) in this case and in the other
                ' two SLR-named cases and both MLR cases, against Add(90, 60) in the ANOVA cases
                ' and the tolerance case.
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(656966))
                ' The indented checkbox uses slot 170 here, another slot whose meaning changes
                ' from case to case.
                items(170) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(647440))
                panel.Deactivate()
                ' The bracketed AddButton2 lands in slot 144 here. Slot 112 already holds the
                ' SD_S1 range box.
                items(144) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Highlight, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                panel.PushState()
                ' After PushState, the first Tools column is built under SetBounds(60, 60) with
                ' slots 20, 308 and 22.
                panel.SetBounds(60, 60)
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(619080), StringTable.Lookup(559391))
                items(308) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(633172))

                ' StoreState records the state after the first column. PopState and SetRange(190,
                ' 135, 60) then set up the second column, slots 343, 309 and 145. RestoreStored
                ' below reapplies the recorded state before the heading at slot 301.
                panel.StoreState()
                panel.PopState()
                panel.SetRange(190, 135, 60)

                items(343) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(563965))
                items(309) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(656983))
                items(145) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))

                ' A further PopState and SetRange(432, 120, 60) place the third column, slots 331
                ' and 342. It is built before RestoreStored.
                panel.PopState()
                panel.SetRange(432, 120, 60)
                items(331) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                items(342) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))

                ' RestoreStored must come after all three columns. The heading and TextBox2 that
                ' follow are built from the state recorded at StoreState, not from the third
                ' column's range.
                panel.RestoreStored()
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' Only this case uses AddRowWithOptions, passing 917, width 150 and
                ' LabelStyle.Setup. The other cases call AddStandardRow. The next Add receives
                ' True as its third argument, which no other trailing Add in the method does.
                LabelLayout.AddRowWithOptions(917, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                panel.Add(170, 150, True)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' The same StoreState, PopState and RestoreStored pattern lays out two columns:
                ' SetBounds(90, 60) for slots 21, 310, 311 and 344, then SetRange(250, 140, 60)
                ' for 312, 339 and 340.
                panel.PushState()
                panel.SetBounds(90, 60)

                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564405), StringTable.Lookup(559391))
                items(310) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                items(311) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(633172))
                items(344) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(563965))
                panel.StoreState()
                panel.PopState()
                panel.SetRange(250, 140, 60)
                items(312) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(656983))
                items(339) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(657024))
                items(340) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                panel.RestoreStored()

                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' PushState, SetBounds(70, 140) and PopState frame the six-button column at slots
                ' 336, 157, 158, 337, 338 and 155. SetRange(310, 60, 140) then places slots 159
                ' and 151 to 154.
                panel.PushState()
                panel.SetBounds(70, 140)
                items(336) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564748), StringTable.Lookup(559696))
                items(158) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564771), StringTable.Lookup(559703))
                items(337) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                items(338) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                items(155) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                panel.PopState()
                panel.SetRange(310, 60, 140)
                items(159) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616229), StringTable.Lookup(633172))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657037), StringTable.Lookup(632109))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657058), StringTable.Lookup(595939))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657081), StringTable.Lookup(596067))

            ' The SLR predictor case uses a single choice row, an N_GE3 sample box, and a ListBox
            ' at slot 5 before the SD box. Its standard row comes from the overload without
            ' ControlIds.
            Case _listOfChoices.SlrWith_Predictor_Tests_and_CIs
                title = StringTable.Lookup(596287)
                ' ReDim items(307) gives indices 0 to 307. items(307) is written as a subheading,
                ' so the array has no spare slot at the top.
                maxItem = 307
                ReDim items(maxItem)

                'Layout
                panel.Add(272, 270, True)

                'Choices
                items(1) = panel.BuildRow(5, 181, panel.NormalizeSelection(StringTable.Lookup(657104), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(229646))
                ' There is only one ListBox button here, at slot 7. Slot 10 is left out, unlike
                ' the SLR tests case and both MLR cases.
                items(7) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(656649), StringTable.Lookup(564938), 100)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                ' The N_GE3 box with 309 and 2071 replaces the AtLeastOne box of the ANOVA cases.
                ' The tolerance case repeats it unchanged.
                items(6) = panel.AddRangeBox(Enums._RangeType.N_GE3, StringTable.Lookup(615740), StringTable.Lookup(615785), 309, 2071)
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                items(306) = panel.BuildSubHeading(StringTable.Lookup(631770))
                items(2) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(565105), StringTable.Lookup(20279), 162, 270)
                items(3) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(656670), StringTable.Lookup(1976), 160, 271)
                items(307) = panel.BuildSubHeading(StringTable.Lookup(549505))
                ' The StdDev tool button uses slot 162, followed by the ListBox at slot 5 and the
                ' SD box with 958 and 2843. The tolerance case repeats the same three calls.
                items(162) = panel.AddToolButton(Enums._ToolButton.StdDev)
                items(5) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(629751), StringTable.Lookup(657219))
                items(4) = panel.AddRangeBox(Enums._RangeType.SD, StringTable.Lookup(629849), StringTable.Lookup(20279), 958, 2843)

                'Operator Ignore
                panel.Add(255, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(616089))
                ' The indented checkbox uses slot 173 in this case and in both MLR cases.
                items(173) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                ' The bracketed AddButton2 goes to slot 112 in this case, in both MLR cases and in
                ' the tolerance case.
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                ' Tools here has only two ListBox buttons, at slots 20 and 22, and no SetStart or
                ' SetBounds call before them.
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(657298))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The overload without ControlIds takes 2008 and width 180. The MLR cases pass 915
                ' or 2004 with 150, and the tolerance case passes 923 with 180.
                LabelLayout.AddStandardRow(2008, items, panel, 180)
                panel.Add(170, 150)
                ' The heading at slot 298, text 34281, appears only in this case. It is built
                ' immediately before the heading at slot 18.
                items(298) = panel.BuildHeading(StringTable.Lookup(34281))
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The column of slots 150, 156, 154 and 157 is built between PushState and
                ' PopState under SetBounds(115, 140). SetRange(325, 145, 140) then places slots
                ' 151 to 153.
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                panel.PopState()
                panel.SetRange(325, 145, 140)
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616229), StringTable.Lookup(616256))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657037), StringTable.Lookup(629710))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657379), StringTable.Lookup(630128))

            ' The MLR predictors case closely matches the missing-data case that follows. The two
            ' differ in the choice row id, a few labels and ids, the slot of the last checkbox
            ' (313 against 314), the standard row id and the second-column range.
            Case _listOfChoices.MlrWith_Predictors_Tests_and_CIs
                title = StringTable.Lookup(596287)
                ' ReDim items(313) gives indices 0 to 313. The checkbox at slot 313 uses the top
                ' slot.
                maxItem = 313
                ReDim items(maxItem)

                'Layout
                panel.Add(206, 270, True)

                'Choices
                items(1) = panel.BuildRow(5, 1398, panel.NormalizeSelection(StringTable.Lookup(657828), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(229646))
                items(7) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(656649), StringTable.Lookup(564938), 100)
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(646989), StringTable.Lookup(657951), 150)
                ' The ComboBox2 button at slot 161 with width 100 appears only in the two MLR
                ' cases among the regression layouts.
                items(161) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(658014), StringTable.Lookup(658049), 100)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                ' AtLeastOne here uses 309 with 1027, and the first label is 255454 instead of the
                ' ANOVA label.
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(658082), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                items(304) = panel.BuildSubHeading(StringTable.Lookup(658107))
                ' The intercept and slope boxes use second ids 224 and 225. The missing-data case
                ' uses 267 and 268.
                items(2) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(565105), StringTable.Lookup(20279), 162, 224)
                items(3) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(629710), StringTable.Lookup(1976), 160, 225)
                items(305) = panel.BuildSubHeading(StringTable.Lookup(549505))
                items(162) = panel.AddToolButton(Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(Enums._RangeType.SD, StringTable.Lookup(658192), StringTable.Lookup(20279), 161, 1025)

                'Operator Ignore
                panel.Add(255, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(616089))
                items(173) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                ' This checkbox takes slot 313 rather than 28, so any code that reads slot 28
                ' finds nothing in this case.
                items(313) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(657298))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The standard row uses 915 with width 150.
                LabelLayout.AddStandardRow(915, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                panel.PopState()
                ' SetRange(325, 145, 140) matches the SLR predictor case. The missing-data case
                ' uses 315 and 160 instead.
                panel.SetRange(325, 145, 140)
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616229), StringTable.Lookup(616256))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657037), StringTable.Lookup(629710))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(631018), StringTable.Lookup(631039))

            ' ReDim items(314) gives indices 0 to 314. The checkbox at slot 314 uses the top slot.
            Case _listOfChoices.MlrWith_Missing_Tests_and_CIs
                title = StringTable.Lookup(596287)
                maxItem = 314
                ReDim items(maxItem)

                'Layout
                panel.Add(206, 270, True)

                'Choices
                items(1) = panel.BuildRow(5, 1397, panel.NormalizeSelection(StringTable.Lookup(657828), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(229646))
                ' The first ListBox label is 658239 here rather than 656649.
                items(7) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(658239), StringTable.Lookup(564938), 100)
                items(10) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(646989), StringTable.Lookup(657951), 150)
                items(161) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(658014), StringTable.Lookup(658049), 100)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(601709), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(6) = panel.AddRangeBox(Enums._RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(658082), 309, 1027)
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                items(304) = panel.BuildSubHeading(StringTable.Lookup(631770))
                ' The first range box's label and second id differ here (632403, 267). The second
                ' box uses first id 163 and label 9032 as its second text, instead of 160 and
                ' 1976.
                items(2) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(632403), StringTable.Lookup(20279), 162, 267)
                items(3) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(629710), StringTable.Lookup(9032), 163, 268)
                items(305) = panel.BuildSubHeading(StringTable.Lookup(549505))
                items(162) = panel.AddToolButton(Enums._ToolButton.StdDev)
                items(4) = panel.AddRangeBox(Enums._RangeType.SD, StringTable.Lookup(658192), StringTable.Lookup(20279), 161, 1025)

                'Operator Ignore
                panel.Add(255, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(616089))
                items(173) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                ' The checkbox moves to slot 314, one past the predictors case's 313, and is again
                ' the top slot.
                items(314) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(657298))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The standard row uses 2004 with width 150.
                LabelLayout.AddStandardRow(2004, items, panel, 150)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(616177), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                panel.PopState()
                ' SetRange(315, 160, 140) differs from the 325 and 145 used by the other
                ' regression cases. The first button after it is labelled 658260 and takes the
                ' label of the first range box as its second text.
                panel.SetRange(315, 160, 140)
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(658260), StringTable.Lookup(632403))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657037), StringTable.Lookup(629710))
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(631018), StringTable.Lookup(631039))

            ' The SLR tolerance-bound case uses choice row 7 with id 919. It opens the
            ' operator-ignore block with Add(90, 60), has three Tools ListBox buttons including
            ' slot 46, and builds its standard row with 923.
            Case _listOfChoices.SlrWith_Tolerance_Bounds_Tests_and_CIs
                title = StringTable.Lookup(596287)
                ' ReDim items(307) gives indices 0 to 307. The subheading at slot 307 fills the
                ' top slot.
                maxItem = 307
                ReDim items(maxItem)


                'Layout
                panel.Add(255, 270, True)

                'Choices
                items(1) = panel.BuildRow(7, 919, panel.NormalizeSelection(StringTable.Lookup(657404), ""))
                items(302) = panel.BuildHeading(StringTable.Lookup(229646))
                ' A single ListBox with width 150 and second text 596462 stands in for the choice
                ' controls.
                items(7) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(657552), StringTable.Lookup(596462), 150)
                items(38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(9) = panel.AddRangeBox(Enums._RangeType.Power, StringTable.Lookup(559391), StringTable.Lookup(559404), 1286, 2747)
                items(8) = panel.AddRangeBox(Enums._RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(6) = panel.AddRangeBox(Enums._RangeType.N_GE3, StringTable.Lookup(615740), StringTable.Lookup(615785), 309, 2071)
                items(294) = panel.BuildHeading(StringTable.Lookup(559948))
                items(306) = panel.BuildSubHeading(StringTable.Lookup(657573))
                ' The two Unbounded boxes use ids 307 with 2039 and 308 with 2040, and label 1976
                ' comes before 20279, the reverse of the other SLR cases.
                items(2) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(657606), StringTable.Lookup(1976), 307, 2039)
                items(3) = panel.AddRangeBox(Enums._RangeType.Unbounded, StringTable.Lookup(657661), StringTable.Lookup(20279), 308, 2040)
                items(307) = panel.BuildSubHeading(StringTable.Lookup(549505))
                items(162) = panel.AddToolButton(Enums._ToolButton.StdDev)
                items(5) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(629751), StringTable.Lookup(657219))
                items(4) = panel.AddRangeBox(Enums._RangeType.SD, StringTable.Lookup(629849), StringTable.Lookup(20279), 958, 2843)

                'Operator Ignore
                panel.Add(90, 60)
                items(296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(632596))
                ' The indented checkbox uses slot 163 here.
                items(163) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)

                items(28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(112) = panel.AddButton2(Enums._ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()

                'Style
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Standard, items, panel)

                'Assumptions
                items(90) = panel.AddDefaultCheckBox()

                'Summary & Stopping Rules
                items(300) = panel.BuildHeading(StringTable.Lookup(563854))

                'Tools
                items(20) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(605911), StringTable.Lookup(595603))
                items(22) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(255522))
                ' In this case slot 46 is a third Tools ListBox, while the ANOVA cases put the
                ' bracketed AddButton2 there. Code that reads items(46) must check which case
                ' built it.
                items(46) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(646604))
                items(301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(13) = panel.AddButton(Enums._ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)

                ' The standard row uses 923 with width 180, matching the SLR predictor case's
                ' width.
                LabelLayout.AddStandardRow(923, items, panel, 180)
                panel.Add(170, 150)
                items(18) = panel.BuildHeading(StringTable.Lookup(564322))
                panel.SetBounds(90, 60)
                ' The ListBox at slot 21 uses label 595758 here. The other regression cases with
                ' this button use 616177.
                items(21) = panel.AddButton(Enums._ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(19) = panel.BuildHeading(StringTable.Lookup(564588))
                panel.PushState()
                panel.SetBounds(115, 140)
                items(150) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(616198), StringTable.Lookup(564702))
                items(156) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                items(154) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(157) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                panel.PopState()
                ' SetRange(325, 105, 140) places slots 151 to 153. The 105 differs from the 145 of
                ' the SLR predictor case.
                panel.SetRange(325, 105, 140)

                'Choices
                items(151) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657716), StringTable.Lookup(657739))
                items(152) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657772), StringTable.Lookup(657795))
                ' Slot 153 reuses the label pair 657379 and 630128 from the SLR predictor case.
                items(153) = panel.AddButton(Enums._ButtonType.ComboBox2, StringTable.Lookup(657379), StringTable.Lookup(630128))
        End Select

    End Sub

End Module
