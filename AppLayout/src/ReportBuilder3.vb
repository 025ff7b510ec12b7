' Builds the layout of one report page by calling a LabelLayout.PanelState builder in a fixed
' order and storing each returned string in a numbered slot of an entries array. BuildReport
' handles pageId 166 only. It adds headings, labels, check boxes and list, combo, text and range
' fields, and hands repeated rows to AddDefaultRow (six rows), AddEstimateRow (nineteen) and
' AddStatisticsRow (three). Several list fields get item strings made of numbers equal to the
' entries slots those helpers fill; BuildGroupCodes, BuildExcludedCodes and BuildDesignScript
' build these strings, so slot numbering in the helpers and the arithmetic in the builders must
' change together. The panel carries state between calls (PushState/PopState, CurrentLevel,
' SetBounds, SetControlOffset, Deactivate/Activate), so the order of calls matters.
#Region "Imports"

Imports PASS_15
Imports StringTable

#End Region


Module ReportBuilder3


    ''' <summary>
    ''' Every parameter is ByRef. pageId is only read; title, entryCount and entries are replaced,
    ''' and panel receives the controls. Any pageId other than 166 falls through the Select Case and
    ''' leaves all of them unchanged.
    ''' </summary>
    Public Sub BuildReport(ByRef pageId As Integer, _
                           ByRef title As String, _
                           ByRef entryCount As Integer, _
                           ByRef entries As String(), _
                           ByRef panel As LabelLayout.PanelState)

        Dim margin As Integer
        Dim scatterOffset As Integer
        Dim tableWidth As Integer
        Dim width1 As Integer
        Dim width2 As Integer
        Dim width3 As Integer
        Dim listHeight As Integer

        Dim scope As LabelLayout.EntryScope
        Dim listWidth As Integer

        Dim rangeItems As String
        Dim listHeader As String
        Dim listCodes As String
        Dim anovaItems As String
        Dim selectItems As String
        Dim listItems As String

        Dim boxHeight As Integer
        Dim itemHeight As Integer
        Dim paramWidth As Integer
        Dim selectionWidth As Integer

        Dim rowCodes As String

        Dim col1 As Integer
        Dim col2 As Integer
        Dim col3 As Integer
        Dim col4 As Integer
        Dim left1 As Integer
        Dim left2 As Integer
        Dim left3 As Integer
        Dim checkOffset As Integer
        Dim listId As Integer
        Dim colWidth As Integer

        'GR Range
        Dim rep1 As String
        Dim rep2 As String
        Dim rep3 As String
        Dim groupCodes As String
        Dim groupLabel As String

        Dim fieldId As Integer
        Dim comboWidth As Integer
        Dim savedLevel As Integer
        Dim factorIndex As Integer
        Dim rowIndex As Integer
        Dim columnBase As Integer
        Dim termIndex As Integer
        Dim estimateIndex As Integer
        ' Only page 166 has a layout; there is no Case Else.
        Select Case pageId


            Case 166


                title = Lookup(739958)
                ' ReDim entries(379) gives slots 0 to 379, which is 380 slots. The highest slot
                ' written is 379 (360 + 19, from AddEstimateRow's last row). ReDim without
                ' Preserve drops earlier contents, so any slot not assigned below stays Nothing.
                entryCount = 379
                ReDim entries(entryCount)

                '------------------------------------------------------------------------
                'DESIGN 
                '------------------------------------------------------------------------
                panel.Add(155, 270, -4, True)
                rowCodes = Lookup(740100)
                entries(186) = panel.BuildRow(0, 1819, 3312, rowCodes, CStr(110), CStr(0), CStr(0))
                ' The PushState/PopState pair wraps the two label/list pairs, so the panel state
                ' after the pop matches the state before them. The second pair is placed by its
                ' explicit positions 485 and 535 rather than 242 and 313.
                panel.PushState()
                entries(3) = panel.AddLabel(Lookup(670904), 242, 7, 0, 220)
                entries(2) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(670923), 1, 1881, 3311, "", 155, 313, 1, 0, 6, 0)
                entries(10) = panel.AddLabel(Lookup(643788), 485, 7, 0, 220)
                entries(11) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(670954), 0, 1900, 3359, "", 90, 535, 1, 0, 6, 0)
                panel.PopState()


                '------------------------------------------------------------------------
                '									CONDITIONAL 
                '------------------------------------------------------------------------

                colWidth = 130
                entries(36) = panel.BuildHeading(Lookup(604862))

                'Horizontal
                col1 = 35
                ' With colWidth 130 this row uses col1 = 35, col2 = 165 and col3 = 245.
                col2 = col1 + colWidth
                col3 = col2 + 80

                'Heading
                entries(195) = panel.AddLabel(Lookup(740197), col1)
                ' The label goes in while the panel is active; the check boxes after it sit
                ' between Deactivate and Activate at explicit columns. This pairing recurs
                ' throughout the page, and each Deactivate is closed by an Activate.
                panel.Deactivate()
                entries(246) = panel.AddCheckBox(Lookup(697572), 0, 3313, col2)
                entries(218) = panel.AddCheckBox(Lookup(740220), 1, 3314, col3)
                panel.Activate()

                'Horizontal
                col1 = 35
                ' The second heading row widens its gaps: col2 = 165, col3 = 290, col4 = 405.
                col2 = col1 + colWidth
                col3 = col2 + 125
                col4 = col3 + 115

                'Heading
                entries(35) = panel.AddLabel(Lookup(740257), col1)
                panel.Deactivate()
                entries(219) = panel.AddCheckBox(Lookup(670977), 0, 3315, col2)
                entries(220) = panel.AddCheckBox(Lookup(671006), 0, 3316, col3)
                entries(221) = panel.AddCheckBox(Lookup(671039), 0, 3317, col4)
                panel.Activate()

                'Parameters
                paramWidth = 135

                'Data File
                entries(139) = panel.BuildHeading(Lookup(559360))

                'Designs - Use Factorial over Nested's data window, for same of design N
                entries(165) = panel.BuildHeading(Lookup(559349))
                entries(31) = panel.AddInputField(Lookup(740284), Lookup(559404), 1286, 3318, "", 100, 0, colWidth)
                entries(32) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(671103), Lookup(559426), 908, 3319, "", 100, 0, colWidth)

                'Default Parameters
                entries(160) = panel.BuildHeading(Lookup(671144))

                'Screen Shots
                entries(111) = panel.AddToolButton(Enums._ToolButton.InputSpreadsheet, 582, 3353)


                'Vars for Display and Factorial Command
                entries(112) = panel.AddToolButton(Enums._ToolButton.SDMeans, 0, 1425)
                listHeader = Lookup(740349)
                listCodes = Lookup(740376)
                ' Adds 41–46, 51–56 and 61–66, interleaved per factor (41, 51, 61, 42, 52, 62, …).
                ' These match the slots 40+r, 50+r and 60+r that AddDefaultRow fills for rows 1 to
                ' 6. Each number is preceded by Lookup(740447).
                For factorIndex = 1 To 6
                    listCodes = listCodes & Lookup(740447) & (40 + factorIndex).ToString
                    listCodes = listCodes & Lookup(740447) & (50 + factorIndex).ToString
                    listCodes = listCodes & Lookup(740447) & (60 + factorIndex).ToString
                Next

                ' For each row r this adds 300+r, 320+r, 340+r and 360+r, for example 301, 321,
                ' 341, 361 when r = 1. That is 76 numbers matching the list and combo slots
                ' AddEstimateRow fills for rows 1 to 19.
                For rowIndex = 1 To 19
                    For columnBase = 300 To 360 Step 20
                        listCodes = listCodes & Lookup(740447) & (columnBase + rowIndex).ToString
                    Next
                Next
                ' Adds 261 to 279, the label slots of AddEstimateRow, bringing listCodes to 18 +
                ' 76 + 19 = 113 numbers.
                For termIndex = 1 To 19
                    listCodes = listCodes & Lookup(740447) & (260 + termIndex).ToString
                Next
                panel.SetStart(142)
                ' BuildDesignScript is called once here; its result is the whole item string of
                ' the list field in entries(4).
                listItems = BuildDesignScript()
                entries(4) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(671271), 4, 1831, 3354, listItems, 190, 0, colWidth)
                ' The header and the code list are joined by Lookup(34324), the same joiner
                ' AddEstimateRow uses between its code list and selected code.
                entries(120) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(740452), 0, 1811, 3320, listHeader & Lookup(34324) & listCodes, 190, 0, colWidth)
                entries(123) = panel.BuildSubHeading(Lookup(740485))


                'Hide Test Box Codes for Sub Groups
                entries(33) = panel.BuildItemList(-6)


                'Screen Shots
                entries(229) = panel.AddLabelTitle(Lookup(634667), colWidth + 30)
                panel.Deactivate()
                entries(113) = panel.AddLabelTitle(Lookup(565440), colWidth + 84)
                panel.Activate()
                entries(159) = panel.AddLabel(Lookup(740518))

                '------------------------------------------------------------------------
                '									DEFAULTS 
                '------------------------------------------------------------------------
                panel.Deactivate()
                ' The Deactivate just above applies to row 1's label. AddDefaultRow ends with
                ' panel.Activate, so rows 2 and 3 add their labels while active. Rows 1–3 fill
                ' slots 41–43, 51–53, 61–63, 71–73 and 81–83, with colWidth (130) as their left
                ' margin.
                AddDefaultRow(1, panel, entries, colWidth)
                AddDefaultRow(2, panel, entries, colWidth)
                AddDefaultRow(3, panel, entries, colWidth)
                entries(121) = panel.BuildItemList(10)


                '------------------------------------------------------------------------
                '									SUBSTITUTES 
                '------------------------------------------------------------------------
                entries(129) = panel.AddLabel(Lookup(740535))
                panel.Deactivate()
                ' Rows 4–6 follow the same pattern after the Deactivate above and fill slots
                ' 44–46, 54–56, 64–66, 74–76 and 84–86.
                AddDefaultRow(4, panel, entries, colWidth)
                AddDefaultRow(5, panel, entries, colWidth)
                AddDefaultRow(6, panel, entries, colWidth)
                entries(181) = panel.BuildItemList(6)

                'Interaction File Name
                entries(1) = panel.AddTextField(Enums._ButtonType.MultiLineTextBox, Lookup(671586), _
                                                Lookup(671645), 3322, 200, 0, 200)


                'Screen Shots
                entries(116) = panel.BuildSubHeading(Lookup(740550))
                ' The range field gets colWidth - 10 = 120 as its last argument.
                entries(122) = panel.AddRangeField(Enums._RangeType.GEP5_LE2, Lookup(671656), Lookup(37089), 736, 3321, "", 0, 0, colWidth - 10)

                'Sub Substitutes for Simulation
                entries(177) = panel.BuildItemList(6)

                '------------------------------------------------------------------------
                '								OTHER OPTIONS
                '------------------------------------------------------------------------
                entries(29) = panel.BuildItemList(-5)
                entries(30) = panel.BuildHeading(Lookup(315051))

                'Selection 1
                listItems = Lookup(671693)
                selectionWidth = 175
                ' listItems is reused: it now holds the first selection's items, no longer the
                ' design script.
                entries(128) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                  Lookup(652750), _
                                                  0, 1895, 3356, listItems, 270, 0, colWidth)
                entries(5) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                 Lookup(671704), _
                                                 Lookup(671743), 1898, 3329, "", 270, 0, colWidth)
                entries(9) = panel.AddRangeField(Enums._RangeType.NGroup_GT1, Lookup(671754), _
                                                 Lookup(9038), _
                                                 1897, 3328, "", 270, 0, colWidth)


                'Selection 2
                listItems = Lookup(671793)
                selectionWidth = 130
                entries(7) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                Lookup(652750), _
                                                0, 1896, 3357, listItems, 150, 0, colWidth)
                entries(8) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                 Lookup(671802), _
                                                 Lookup(671841), 1899, 3358, "", 270, 0, colWidth)


                entries(27) = panel.BuildItemList(10)

                'Source/Destin
                entries(192) = panel.AddLabel(Lookup(740587), 25)
                entries(174) = panel.BuildItemList(-3)

                'Variable Vector
                entries(114) = panel.AddLabel(Lookup(740712), 25)
                panel.Add(170, 270, True)


                entries(100) = panel.BuildHeading(Lookup(740827))

                'Screen Shots
                entries(135) = panel.AddToolButton(Enums._ToolButton.SDMeans, 0, 1425)
                entries(127) = panel.AddLabel(Lookup(740884), 105)

                'Parameter for Subgroup
                entries(196) = panel.BuildItemList(-6)

                ' Row 1 is added before the label in entries(126); rows 2 to 19 come after it. Row
                ' i fills slots 260+i, 300+i, 320+i, 340+i and 360+i.
                AddEstimateRow(1, panel, entries)
                entries(126) = panel.AddLabel(Lookup(740917))
                For estimateIndex = 2 To 19
                    AddEstimateRow(estimateIndex, panel, entries)
                Next

                entries(179) = panel.BuildItemList(6)
                entries(190) = panel.AddLabel(Lookup(740712), 40)

                panel.Add(150, 275, True)
                entries(124) = panel.BuildHeading(Lookup(671982))

                'Screen Shots
                entries(23) = panel.AddToolButton(Enums._ToolButton.StdDev, 0, 1424)
                entries(164) = panel.AddToolButton(Enums._ToolButton.InputSpreadsheet, 582, 3353)

                'GROUP RANGES
                rep1 = Lookup(741044)
                rep2 = Lookup(741077)
                rep3 = Lookup(741186)
                groupLabel = Lookup(741211)
                ' Offsets 4, 5 and 6 yield the slot numbers of statistics tables 1, 2 and 3,
                ' twelve numbers each: 57 … 287, then 58 … 288, then 59 … 289.
                groupCodes = BuildGroupCodes(4) & BuildGroupCodes(5) & BuildGroupCodes(6)

                ' Four segments are joined by Lookup(293716). Segment one is rep2, rep3, label and
                ' codes. Segment two is rep1, rep3 and label, with no codes. Segment three is
                ' rep1, rep2, label and codes. Segment four is rep1, rep2, rep3 and codes, with no
                ' label.
                rangeItems = rep2 & rep3 & groupLabel & groupCodes & Lookup(293716) & _
                             rep1 & rep3 & groupLabel & Lookup(293716) & _
                             rep1 & rep2 & groupLabel & groupCodes & Lookup(293716) & _
                             rep1 & rep2 & rep3 & groupCodes

                entries(166) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                  Lookup(741234), _
                                                  0, 1820, 3335, rangeItems, 300, 0, 110)

                'Storage Directory
                savedLevel = panel.CurrentLevel

                entries(205) = panel.BuildSubHeading(Lookup(741345))
                entries(138) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(631544), _
                                                   Lookup(37089), 367, 3336, "", 120, 0, 155)
                entries(204) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(672268), _
                                                   Lookup(37075), 1885, 3337, "", 120, 0, 155)
                ' Restores the level after the two combos so the next subheading starts from the
                ' saved level.
                panel.CurrentLevel = savedLevel

                entries(136) = panel.BuildSubHeading(Lookup(741378))

                ' ''' ''---------------------------------------------------------------------
                ' ''' ''                         ANOVA Table
                ' ''' ''---------------------------------------------------------------------


                tableWidth = 260
                comboWidth = 100
                listWidth = 160
                boxHeight = 100
                margin = 10
                itemHeight = boxHeight
                anovaItems = Lookup(741435)
                entries(22) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(741571), 0, 1810, 1665, anovaItems, tableWidth, 0, boxHeight)
                ' col3 = Indent + 100 + 160 + 5 = Indent + 265, where the 265-wide combo in
                ' entries(223) and the variable selector in entries(232) are placed.
                col1 = panel.Indent
                col2 = col1
                col3 = col2 + boxHeight + listWidth + 5
                col4 = col3 + comboWidth + 15
                entries(222) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(631309), _
                                                   Lookup(20279), 367, 1666, "", comboWidth, col2, itemHeight)
                ' The list and the two combos after entries(222) are placed between Deactivate and
                ' Activate.
                panel.Deactivate()
                selectItems = Lookup(741654)
                entries(231) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(741675), _
                                                  0, 1891, 3340, selectItems, listWidth, col2, itemHeight)
                entries(223) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(741684), _
                                                   Lookup(741715), 1889, 3341, "", 265, col3, 1)
                entries(232) = panel.AddComboField(Enums._ButtonType.Combo_VarSel_1_82, Lookup(741726), _
                                                   Lookup(595383), 1887, 3342, "", 100, col3, 1)

                ' col3 is recomputed as Indent + 100 + 100 + 5 = Indent + 205, and col4 as col3 +
                ' 155 + 5 = Indent + 365.
                listWidth = 155
                comboWidth = 100
                col1 = panel.Indent
                col2 = col1
                col3 = col2 + itemHeight + comboWidth + 5
                col4 = col3 + listWidth + 5
                selectItems = Lookup(741785)
                entries(234) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(741806), _
                                                  0, 1892, 3355, selectItems, listWidth, col3, 1)
                entries(228) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(741903), _
                                                   Lookup(741960), 1888, 3344, "", 220, col4, 1)
                ' entries(232) and entries(233) share id 1887 and default Lookup(595383) but use
                ' field ids 3342 and 3345.
                entries(233) = panel.AddComboField(Enums._ButtonType.Combo_VarSel_1_82, Lookup(741983), _
                                                   Lookup(595383), 1887, 3345, "", 100, col4, 1)

                panel.Activate()
                entries(230) = panel.BuildSubHeading(Lookup(742044))

                'Statistics Table
                AddStatisticsRow(1, panel, entries)
                ' Each table fills twelve slots. Table 2 here fills 58, 68, 78, 88, 98, 168, 188,
                ' 198, 208, 238, 258 and 288, exactly the numbers BuildGroupCodes(5) lists.
                AddStatisticsRow(2, panel, entries)
                AddStatisticsRow(3, panel, entries)


                ' ''' ''---------------------------------------------------------------------
                ' ''' ''                         Head over Left Column Variables
                ' ''' ''---------------------------------------------------------------------
                panel.CurrentLevel = savedLevel
                ' CurrentLevel was set back to savedLevel just before this subheading.
                entries(107) = panel.BuildSubHeading(Lookup(672309))


                ' ''' ''---------------------------------------------------------------------
                ' ''' ''                         Head over Top Row Variables
                ' ''' ''---------------------------------------------------------------------
                entries(178) = panel.AddTextField(Enums._ButtonType.MultiLineTextBox, _
                                                  Lookup(742095), _
                                                  Lookup(742178), 3338, 170, 40, 265)
                ' Restores the level again so the second text-box subheading matches the first.
                panel.CurrentLevel = savedLevel
                entries(201) = panel.BuildSubHeading(Lookup(672480))
                entries(203) = panel.AddTextField(Enums._ButtonType.MultiLineTextBox, _
                                                  Lookup(672559), _
                                                  Lookup(742178), 3339, 170, 40, 225)
                panel.Add(150, 285, -3)

                ' ''' ''---------------------------------------------------------------------
                ' ''' ''                         Table
                ' ''' ''---------------------------------------------------------------------
                entries(185) = panel.BuildHeading(Lookup(563484))
                entries(182) = panel.AddCheckBox(Lookup(742189), 0, 226)
                entries(251) = panel.AddCheckBox(Lookup(742236), 1, 226)

                ' Slots 299 and 300 lie just below 301, where AddEstimateRow's list slots begin.
                ' Slot 298 is filled further down.
                entries(299) = panel.AddCheckBox(Lookup(34292), 1, 2104, 62)
                entries(300) = panel.AddCheckBox(Lookup(308068), 1, 1450, 62)

                entries(180) = panel.AddCheckBox(Lookup(742287), 0, 226)
                entries(193) = panel.AddCheckBox(Lookup(672755), 0, 226)
                entries(183) = panel.AddCheckBox(Lookup(671982), 0, 226)
                entries(12) = panel.AddCheckBox(Lookup(742352), 0, 226)

                entries(28) = panel.AddCheckBox(Lookup(672817), _
                                                0, 1483, Lookup(742411))


                ' ''' ''---------------------------------------------------------------------
                ' ''' ''                         Other Inputs
                ' ''' ''---------------------------------------------------------------------
                panel.Deactivate()

                ' Incomming Column of Effects (used for Extension of SS Table)
                entries(175) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                        "", _
                        Lookup(20279), _
                        371, 1121, "", 60, 205, 1)

                ' QM Options
                entries(24) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                 Lookup(651474), _
                                                 1, 1881, 1673, "", 200, 290, 95)
                ' Closes the Deactivate that bracketed the two inputs above.
                panel.Activate()


                ' The three scope slots are set before scope is passed, with entries and panel, to
                ' LoadEntryValues.
                scope.Slot102 = 92
                scope.Slot104 = 93
                scope.Slot107 = 94
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, scope, entries, panel)

                ' Slot 90 sits between the statistics slots 87–89 and 97–99.
                entries(90) = panel.AddDefaultCheckBox()

                'Screen Shots
                entries(115) = panel.BuildSubHeading(Lookup(643427))

                'Alpha
                entries(248) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                  Lookup(672873), _
                                                  1, 733, 1674, "", 50, 0, 240)

                'Size Vs. Variability Message
                entries(191) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                Lookup(742432), Lookup(9041), 627, 1504, "", 50, 0, 150)


                panel.Deactivate()
                entries(34) = panel.AddLabel(Lookup(742479), 255)
                panel.Activate()

                'Set Dimensions
                left1 = 35
                ' The grid columns are left1 = 35, left2 = 195 and left3 = 335, with widths 60, 40
                ' and 90.
                left2 = left1 + 160
                left3 = left2 + 140
                width1 = 60
                width2 = 40
                width3 = 90
                fieldId = 1042
                listHeight = 60
                listId = 234
                entries(140) = panel.BuildHeading(Lookup(563854))
                ' Three grid rows: 161/14/15, 13/162/16 and 176/18/19. In each row the first field
                ' is added while active at left1, and the other two sit inside Deactivate/Activate
                ' at left2 and left3. The first and last fields use field ids 3363 and 3362; the
                ' rest share 1042.
                entries(161) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(559391), 4, listId, 3363, "", listHeight, left1, width1)
                panel.Deactivate()
                entries(14) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(697560), 2, listId, fieldId, "", listHeight, left2, width2)
                entries(15) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(703846), 4, listId, fieldId, "", listHeight, left3, width3)
                panel.Activate()
                entries(13) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(559413), 2, listId, fieldId, "", listHeight, left1, width1)
                panel.Deactivate()
                entries(162) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(631309), 2, listId, fieldId, "", listHeight, left2, width2)
                entries(16) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(646604), 3, listId, fieldId, "", listHeight, left3, width3)
                panel.Activate()
                entries(176) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(565440), 1, listId, fieldId, "", listHeight, left1, width1)
                panel.Deactivate()
                entries(18) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(605377), 1, listId, fieldId, "", listHeight, left2, width2)
                entries(19) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(742534), 2, listId, 3362, "", listHeight, left3, width3)
                panel.Activate()

                'Set Info Data
                entries(110) = panel.BuildHeading(Lookup(742553))

                ' Bounds are set before PushState so that the first three combos use them.
                panel.SetBounds(40, 60)
                panel.PushState()

                ' The default values of these six combos (entries 141 to 146) are the same six
                ' strings AddDefaultRow uses as its row names 1 to 6.
                entries(141) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742580), Lookup(742587), _
                   1832, 1657)
                entries(142) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742592), Lookup(742599), _
                   1832, 1657)
                entries(143) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742604), Lookup(742611), _
                   1832, 1657)
                ' PopState returns to the state pushed before the first three combos, so the next
                ' block starts from there.
                panel.PopState()

                panel.SetControlOffset(180)
                ' SetBounds is reapplied after the pop, together with the 180 offset that places
                ' the second three combos.
                panel.SetBounds(40, 60)
                entries(144) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742616), Lookup(742623), _
                   1832, 1657)
                entries(145) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742628), Lookup(742635), _
                   1832, 1657)
                entries(146) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                   Lookup(742640), Lookup(742647), _
                   1832, 1657)
                ' Sets the offset back to 0 before the headings that follow.
                panel.SetControlOffset(0)

                'Default Any Parameters
                entries(147) = panel.BuildHeading(Lookup(564143))
                ' col1 still holds panel.Indent from the ANOVA section, so this text field starts
                ' at the indent.
                entries(163) = panel.AddTextField(Enums._ButtonType.TextBox2, _
                                                  Lookup(564143), "", 1034, 510, col1, 80)
                panel.Add(140, 80)

                'Vars for Numerator
                entries(108) = panel.BuildHeading(Lookup(672978))

                entries(194) = panel.AddListField(Enums._ButtonType.ListBox, _
                Lookup(673003), 1, 733, 1675, "", _
                60, 0, 215)


                'Vars for Denomenator
                entries(247) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                  Lookup(673066), 1, 1881, 1676, "", 200, 0, 215)


                'Numerical Parameters
                entries(103) = panel.AddCheckBox(Lookup(320833), 0, 3063)

                'Existing User Variables Screen Shot
                entries(137) = panel.BuildHeading(Lookup(321233))

                ' Pushes the state so the right column, after PopState, starts from the same state
                ' as the left column.
                panel.PushState()

                col1 = 40
                col2 = 310
                scatterOffset = 22
                checkOffset = 126

                ' Left column: the report option is at Indent + 23, the scatter button at 40 + 22
                ' = 62 and the check box at a fixed 166.
                entries(184) = panel.AddCheckBox(Lookup(673109), _
                1, 1033, Lookup(742652))

                'Print Report if Set
                entries(60) = panel.AddReportOption(Enums._ButtonType.ListBox, Lookup(673175), Lookup(321292), 135, _
                                                    panel.Indent + 23, 47)
                entries(17) = panel.ScatterPlotButton(col1 + scatterOffset)
                panel.Deactivate()
                entries(25) = panel.AddCheckBox(Lookup(321303), 0, 1045, 166)
                panel.Activate()

                ' Right column, using col2 = 310: the report option is at 329, the scatter button
                ' at 332 and the check box at 310 + 126 = 436.
                panel.PopState()
                entries(298) = panel.AddCheckBox(Lookup(673198), _
                1, 1033, Lookup(742661), col2)

                'Print Report if Set
                entries(70) = panel.AddReportOption(Enums._ButtonType.ListBox, Lookup(673256), Lookup(321292), 135, _
                                                    col2 + 19, 47)
                entries(37) = panel.ScatterPlotButton(col2 + scatterOffset)
                panel.Deactivate()
                entries(39) = panel.AddCheckBox(Lookup(321303), 0, 1045, col2 + checkOffset)
                panel.Activate()
                entries(40) = panel.BuildItemList(-20)


                ' The labels under the two columns sit at 60 and 330, each 20 past its column.
                entries(20) = panel.AddLabel(Lookup(673279), col1 + 20)
                'Header
                panel.Deactivate()
                entries(38) = panel.AddLabel(Lookup(673338), col2 + 20)
                panel.Activate()


                'Report File
                entries(148) = panel.BuildHeading(Lookup(321541))

                entries(47) = panel.AddCheckBox(Lookup(673403), _
                1, 1033, Lookup(742670))

                entries(50) = panel.AddReportOption(Enums._ButtonType.ListBox, Lookup(673463), Lookup(321292), 135, _
                                                    panel.Indent + 23, 47)
                ' The report-file block repeats the left-column pattern with a 3D scatter button
                ' at 62 and a check box at 166.
                entries(48) = panel.ScatterPlot3DButton(col1 + scatterOffset, PlotEnums.PlotSubTypes.Standard)
                panel.Deactivate()
                entries(49) = panel.AddCheckBox(Lookup(321604), 0, 3045, 166)
                panel.Activate()
                entries(101) = panel.BuildItemList(-20)
                entries(102) = panel.AddLabel(Lookup(673338), col1 + 20)


                'Point Estimate of Res Var
                panel.Add(150, 140)
                entries(109) = panel.BuildHeading(Lookup(673486))
                ' All five combos in this block share id 1132.
                entries(152) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(673628), _
                                                   Lookup(742679), 1818, 1132)
                entries(150) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(678154), _
                                                   Lookup(330300), 737, 1132)
                entries(104) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                   Lookup(615740), _
                                                   Lookup(319997), 1370, 1132)
                entries(151) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(673714), _
                                                   Lookup(315302), 738, 1132)
                entries(154) = panel.AddComboField(Enums._ButtonType.ComboBox2, Lookup(559391), _
                                                   Lookup(301646), 397, 1132)

        End Select

    End Sub

    ''' <summary>
    ''' Returns twelve numbers, each preceded by Lookup(740447): bases(1) through bases(12) plus
    ''' groupOffset + 3. bases(0) is never read, because the first number comes from bases(1) and
    ''' the loop starts at index 2. With offset 6 the result is 59, 69, 79, 89, 99, 169, 189, 199,
    ''' 209, 239, 259, 289.
    ''' </summary>
    Private Function BuildGroupCodes(ByVal groupOffset As Integer) As String
        Dim bases As Integer()
        Dim codes As String
        Dim index As Integer

        bases = New Integer() {0, 50, 60, 70, 80, 90, 160, 180, 190, 200, 230, 250, 280}
        codes = Lookup(740447) & (bases(1) + groupOffset + 3).ToString

        'Var 2-#
        For index = 2 To (bases.Count - 1)
            codes = codes & Lookup(740447) & (bases(index) + groupOffset + 3).ToString
        Next

        Return codes
    End Function
    ''' <summary>
    ''' Lists, for each estimate row 1 to 19 not named in excluded, that row's five slot numbers
    ''' 260+c, 300+c, 320+c, 340+c and 360+c, closing each row with Lookup(78786). For example, row
    ''' 1 gives 261, 301, 321, 341, 361.
    ''' </summary>
    Private Function BuildExcludedCodes(ByVal excluded() As Integer) As String
        Dim lastIndex As Integer
        Dim code As Integer
        Dim codes As String = ""

        ' excluded(0) is never compared; only elements 1 to lastIndex are.
        lastIndex = excluded.Count - 1
        ' Only arrays of length 2, 5, 9 or 14 are handled. Any other length matches no Case and
        ' returns the empty codes string.
        Select Case lastIndex


            ' A value outside 1 to 19, such as the 0 in {0, 0}, excludes nothing, so all 19 rows
            ' are listed.
            Case 1

                For code = 1 To 19
                    If code <> excluded(1) Then
                        codes = codes & Lookup(740447) & (260 + code).ToString & Lookup(740447) & (300 + code).ToString & Lookup(740447) & (320 + code).ToString & Lookup(740447) & (340 + code).ToString & Lookup(740447) & (360 + code).ToString & Lookup(78786)
                    End If
                Next


            ' {0, 13, 14, 15, 16} lists rows 1–12 and 17–19.
            Case 4
                For code = 1 To 19
                    If code <> excluded(1) AndAlso code <> excluded(2) AndAlso code <> excluded(3) AndAlso code <> excluded(4) Then
                        codes = codes & Lookup(740447) & (260 + code).ToString & Lookup(740447) & (300 + code).ToString & Lookup(740447) & (320 + code).ToString & Lookup(740447) & (340 + code).ToString & Lookup(740447) & (360 + code).ToString & Lookup(78786)
                    End If
                Next

            ' Eight excluded rows leave eleven rows listed.
            Case 8
                For code = 1 To 19
                    If code <> excluded(1) AndAlso code <> excluded(2) AndAlso code <> excluded(3) AndAlso code <> excluded(4) AndAlso code <> excluded(5) AndAlso code <> excluded(6) AndAlso code <> excluded(7) AndAlso code <> excluded(8) Then
                        codes = codes & Lookup(740447) & (260 + code).ToString & Lookup(740447) & (300 + code).ToString & Lookup(740447) & (320 + code).ToString & Lookup(740447) & (340 + code).ToString & Lookup(740447) & (360 + code).ToString & Lookup(78786)
                    End If
                Next

            ' Thirteen excluded rows leave six. For example, {0, 1, 3, 4, 5, 7, 8, 9, 13, 14, 15,
            ' 16, 17, 18} keeps only rows 2, 6, 10, 11, 12 and 19.
            Case 13
                For code = 1 To 19
                    If code <> excluded(1) AndAlso code <> excluded(2) AndAlso code <> excluded(3) AndAlso code <> excluded(4) AndAlso code <> excluded(5) AndAlso code <> excluded(6) AndAlso code <> excluded(7) AndAlso code <> excluded(8) AndAlso code <> excluded(9) AndAlso code <> excluded(10) AndAlso code <> excluded(11) AndAlso code <> excluded(12) AndAlso code <> excluded(13) Then
                        codes = codes & Lookup(740447) & (260 + code).ToString & Lookup(740447) & (300 + code).ToString & Lookup(740447) & (320 + code).ToString & Lookup(740447) & (340 + code).ToString & Lookup(740447) & (360 + code).ToString & Lookup(78786)
                    End If
                Next

        End Select

        Return codes
    End Function

    ''' <summary>
    ''' Builds fourteen segments, each ending with Lookup(293716), then appends a closing text. Each
    ''' segment combines estimate-row codes from BuildExcludedCodes, statistics-table codes in
    ''' factorCodes, default-row codes in termCodes, and marker texts.
    ''' </summary>
    Private Function BuildDesignScript() As String
        Dim designText As String
        Dim commandText As String = Lookup(742690)
        Dim script As String
        Dim dataFileCodes As String
        Dim termCodes() As String
        Dim factorCodes(3) As String
        Dim anovaText As String
        Dim dataFile As Integer()
        Dim conditional As Integer()
        Dim fourthSet As Integer()
        Dim meansSet As Integer()
        Dim anovaSet As Integer()
        Dim anovaDetailSet As Integer()
        Dim groupRange As Integer()
        Dim gepSet As Integer()
        Dim h0Set As Integer()
        Dim h1Set As Integer()
        Dim firstSet As Integer()
        Dim secondSet As Integer()
        Dim thirdSet As Integer()
        Dim meansText As String
        Dim factorText As String

        Dim factorIndex As Integer
        Dim termIndex As Integer

        For factorIndex = 1 To 3

            ' factorCodes(f) holds statistics table f's slots, as BuildGroupCodes gives them. For
            ' f = 1 that is 57, 67, 77, 87, 97, 167, 187, 197, 207, 237, 257 and 287. Index 0 stays
            ' empty.
            factorCodes(factorIndex) = BuildGroupCodes(factorIndex + 3) & Lookup(78786)
        Next

        ' termCodes(t) lists 40+t, 50+t, 60+t, 70+t and 80+t, the five slots AddDefaultRow fills
        ' for row t. For t = 2 that is 42, 52, 62, 72, 82. Index 0 stays unset.
        factorText = Lookup(742703)
        ReDim termCodes(6)
        For termIndex = 1 To 6
            termCodes(termIndex) = Lookup(740447) & (40 + termIndex).ToString & Lookup(740447) & (50 + termIndex).ToString & Lookup(740447) & (60 + termIndex).ToString & Lookup(740447) & (70 + termIndex).ToString & Lookup(740447) & (80 + termIndex).ToString & Lookup(78786)
        Next

        '------------------------------------------------------------------------------
        '									DESIGN 
        '------------------------------------------------------------------------------

        script = ""
        ' The segments form four runs (Data File/Conditional/GR Range, GEP through H1, first to
        ' fourth set, Means/ANOVA). Within each run, every later segment excludes a superset of
        ' estimate rows and carries fewer factorCodes and termCodes. For example, the first run
        ' drops termCodes(5), then termCodes(6).
        designText = Lookup(742716)
        meansText = Lookup(742729)
        anovaText = Lookup(742742)

        'Data File
        dataFile = New Integer() {0, 0}
        dataFileCodes = BuildExcludedCodes(dataFile)
        ' A second BuildExcludedCodes call builds the same all-rows list as dataFileCodes, because
        ' {0, 0} excludes nothing.
        script = script & BuildExcludedCodes(dataFile) & factorCodes(2) & factorCodes(3) & anovaText & commandText & designText & _
        termCodes(1) & termCodes(2) & termCodes(3) & termCodes(5) & termCodes(6) & Lookup(293716)

        '------------------------------------------------------------------------------
        '									Conditional 
        '------------------------------------------------------------------------------

        conditional = New Integer() {0, 13}
        ' Excludes estimate row 13 and keeps statistics table 3 with default rows 1, 2, 3 and 6.
        script = script & BuildExcludedCodes(conditional) & factorCodes(3) & commandText & designText & _
        termCodes(1) & termCodes(2) & termCodes(3) & termCodes(6) & Lookup(293716)

        'GR Range
        groupRange = New Integer() {0, 13, 14, 15, 16}
        ' Excludes rows 13–16 and carries no statistics tables, only default rows 1 to 3.
        script = script & BuildExcludedCodes(groupRange) & _
        designText & commandText & termCodes(1) & termCodes(2) & termCodes(3) & Lookup(293716)

        'GEP
        script = script & BuildExcludedCodes(dataFile) & _
        anovaText & factorText & commandText & factorCodes(1) & factorCodes(2) & factorCodes(3) & meansText & _
        termCodes(2) & termCodes(3) & termCodes(4) & termCodes(5) & termCodes(6) & Lookup(293716)

        gepSet = New Integer() {0, 3}
        ' Excludes row 3, the first exclusion of this run, and keeps tables 2 and 3.
        script = script & BuildExcludedCodes(gepSet) & commandText & factorCodes(2) & factorCodes(3) & termCodes(2) & _
        termCodes(3) & termCodes(5) & termCodes(6) & Lookup(293716)

        'H0
        'Must Substitute Numbers because of Sub Groups
        h0Set = New Integer() {0, 3, 4, 13, 16}
        ' Five elements go to Case 4, excluding rows 3, 4, 13 and 16.
        script = script & BuildExcludedCodes(h0Set) & factorCodes(3) & termCodes(2) & termCodes(3) & termCodes(6) & Lookup(293716)

        'H1
        h1Set = New Integer() {0, 3, 4, 5, 13, 14, 15, 16, 17}
        ' Nine elements go to Case 8, excluding rows 3, 4, 5, 13, 14, 15, 16 and 17; only default
        ' rows 2 and 3 remain.
        script = script & BuildExcludedCodes(h1Set) & termCodes(2) & termCodes(3) & Lookup(293716)

        firstSet = New Integer() {0, 1}
        ' Excludes row 1 and carries all three tables with default rows 3 to 6.
        script = script & BuildExcludedCodes(firstSet) & factorText & commandText & factorCodes(1) & factorCodes(2) & factorCodes(3) & meansText & termCodes(3) & termCodes(4) & termCodes(5) & termCodes(6) & Lookup(293716)

        secondSet = New Integer() {0, 1, 3, 7, 16}
        ' Excludes rows 1, 3, 7 and 16.
        script = script & BuildExcludedCodes(secondSet) & factorCodes(2) & factorCodes(3) & termCodes(3) & termCodes(5) & termCodes(6) & Lookup(293716)

        thirdSet = New Integer() {0, 1, 3, 4, 7, 8, 13, 16, 17}
        ' Excludes rows 1, 3, 4, 7, 8, 13, 16 and 17.
        script = script & BuildExcludedCodes(thirdSet) & factorCodes(3) & termCodes(3) & termCodes(6) & Lookup(293716)

        fourthSet = New Integer() {0, 1, 3, 4, 5, 7, 8, 9, 13, 14, 15, 16, 17, 18}
        ' Fourteen elements go to Case 13, leaving estimate rows 2, 6, 10, 11, 12 and 19 with
        ' default row 3 alone.
        script = script & BuildExcludedCodes(fourthSet) & termCodes(3) & Lookup(293716)

        'Means
        meansSet = New Integer() {0, 1, 2, 6, 16}
        ' Excludes rows 1, 2, 6 and 16, with all three tables and default rows 4 to 6.
        script = script & BuildExcludedCodes(meansSet) & factorText & commandText & _
        meansText & factorCodes(1) & factorCodes(2) & factorCodes(3) & termCodes(4) & termCodes(5) & termCodes(6) & Lookup(293716)


        'ANOVA Table
        anovaSet = New Integer() {0, 1, 2, 3, 6, 7, 10, 16, 17}
        ' Excludes rows 1, 2, 3, 6, 7, 10, 16 and 17.
        script = script & BuildExcludedCodes(anovaSet) & factorCodes(2) & factorCodes(3) & termCodes(5) & termCodes(6) & Lookup(293716)


        anovaDetailSet = New Integer() {0, 1, 2, 3, 4, 6, 7, 8, 10, 11, 13, 16, 17, 18}
        ' Keeps estimate rows 5, 9, 12, 14, 15 and 19, table 3 and default row 6.
        script = script & BuildExcludedCodes(anovaDetailSet) & factorCodes(3) & termCodes(6) & Lookup(293716)

        'Ending
        script = script & Lookup(742773)


        ' The whole string becomes the item list of the list field in entries(4).
        Return script
    End Function

    ''' <summary>
    ''' Adds one default row: a label, then four fields placed between Deactivate and Activate. It
    ''' writes slots 80+r, 70+r, 50+r, 60+r and 40+r, the numbers termCodes(r) lists in
    ''' BuildDesignScript. Because it ends with Activate, the caller's following controls are added
    ''' while active.
    ''' </summary>
    Private Sub AddDefaultRow(ByVal rowIndex As Integer, _
    ByRef panel As LabelLayout.PanelState, _
    ByRef entries() As String, ByVal leftMargin As Integer)
        Dim listCodes As String
        Dim nameLeft As Integer
        Dim checkLeft As Integer
        Dim listLeft As Integer
        Dim comboLeft As Integer
        Dim rightEdge As Integer

        Dim names() As String

        Dim listWidth As Integer

        ' Index 0 is a filler so rowIndex 1 to 6 can index names directly; any other rowIndex
        ' raises an index error.
        names = New String() _
        {"", Lookup(742587), _
          Lookup(742599), _
          Lookup(742611), _
          Lookup(742623), _
          Lookup(742635), _
          Lookup(742647)}

        ' With leftMargin 130 the positions are nameLeft 130, checkLeft 160, listLeft 212 and
        ' comboLeft 212 + 110 + 7 = 329.
        nameLeft = leftMargin
        checkLeft = nameLeft + 30
        listLeft = checkLeft + 52
        listWidth = 110
        comboLeft = listLeft + listWidth + 7
        rightEdge = comboLeft + 110

        'Fill in the Name
        entries(80 + rowIndex) = panel.AddLabel(names(rowIndex), nameLeft)
        panel.Deactivate()

        ' Each prompt is Lookup(742778), then the row name, then a suffix that differs per field.
        entries(70 + rowIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                     Lookup(742778) & names(rowIndex) & _
                                                     Lookup(742799), _
                                                     Lookup(9032), 1817, 3323, "", 45, checkLeft, 3)
        ' The list's items name this row's own combos. For row 3 that is 63, joined by
        ' Lookup(742822) to 43.
        listCodes = Lookup(740447) & (60 + rowIndex).ToString & Lookup(742822) & (40 + rowIndex).ToString
        entries(50 + rowIndex) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(742778) & names(rowIndex) & Lookup(742829), 1, 1812, 3324, listCodes, listWidth, listLeft, 3)
        entries(60 + rowIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                     Lookup(742778) & names(rowIndex) & Lookup(742850), _
                                                     Lookup(325673), 1813, 3330, "", 270, comboLeft, 3)
        ' The combos in slots 40+r and 60+r are both placed at comboLeft.
        entries(40 + rowIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                     Lookup(742778) & names(rowIndex) & Lookup(742887), _
                                                     Lookup(20279), 735, 3325, "", 100, comboLeft, 3)

        panel.Activate()

    End Sub

    ''' <summary>
    ''' Adds statistics table 1, 2 or 3 and writes twelve slots, 56+t through 286+t. These are
    ''' exactly the numbers BuildGroupCodes(t + 3) lists, so the two must change together.
    ''' </summary>
    Private Sub AddStatisticsRow(ByVal tableIndex As Integer, _
    ByRef panel As LabelLayout.PanelState, _
    ByRef entries() As String)

        Dim listWidth As Integer
        Dim termText As String
        Dim secondItems, firstItems As String
        Dim listHeight As Integer
        Dim listLeft As Integer
        Dim column2 As Integer
        Dim column3 As Integer
        Dim column4 As Integer
        Dim statName As String

        Dim parts() As String

        ' Only table indexes 1 to 3 assign the strings; the three names reuse AddDefaultRow's row
        ' names 4 to 6.
        Select Case tableIndex


            Case 1
                statName = Lookup(742623)
                termText = Lookup(742930)
                secondItems = Lookup(742993)
                ' The first list's items are four termText-and-suffix pairs joined in order by
                ' String.Concat.
                parts = New String() {termText, Lookup(743153), _
                                      termText, Lookup(743186), _
                                      termText, Lookup(743241), _
                                      termText, Lookup(743274)}
                firstItems = String.Concat(parts)

            Case 2
                statName = Lookup(742635)
                termText = Lookup(743305)
                secondItems = Lookup(743368)
                parts = New String() {termText, Lookup(743526), _
                                      termText, Lookup(743559), _
                                      termText, Lookup(743614), _
                                      termText, Lookup(743647)}
                firstItems = String.Concat(parts)

            Case 3
                statName = Lookup(742647)
                termText = Lookup(743676)
                secondItems = Lookup(743739)
                parts = New String() {termText, Lookup(743897), _
                                      termText, Lookup(743930), _
                                      termText, Lookup(743985), _
                                      termText, Lookup(744018)}
                firstItems = String.Concat(parts)

        End Select

        panel.PushState()

        ' Positions: column2 = 45 + 130 + 100 + 15 = 290 and column3 = 430.
        listLeft = 45
        listHeight = 100
        listWidth = 130
        column2 = listLeft + listWidth + listHeight + 15
        column3 = column2 + 140
        column4 = column3 + 20

        entries(166 + tableIndex) = panel.AddListField(Enums._ButtonType.ListBox, Lookup(742778) & statName & Lookup(744047) & statName & Lookup(332088), 0, 730, 1668, firstItems, listWidth, listLeft, listHeight)
        ' All four fields after the first list sit between Deactivate and Activate at column2 or
        ' column3.
        panel.Deactivate()
        entries(186 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                        Lookup(742778) & statName & Lookup(744122), _
                                                        Lookup(37082), 461, 3346, "", 100, column2, 30)

        entries(196 + tableIndex) = panel.AddTextField(Enums._ButtonType.MultiLineTextBox, _
                                                       Lookup(744139) & statName & Lookup(744210), _
                                                       Lookup(671645), 3348, 150, column2, 70)
        entries(286 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                        Lookup(742778) & statName & Lookup(744235), _
                                                        Lookup(647975), 1893, 1671, "", 90, column3, 25)

        entries(256 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                        Lookup(742778) & statName & Lookup(744252), _
                                                        Lookup(744277), _
                                                        1890, 3347, "", 265, column2, 30)
        panel.Activate()

        ' The second list starts at (45 + 100) - 3 = 142, ahead of column2.
        entries(56 + tableIndex) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                      Lookup(742778) & statName & Lookup(744308), 0, 1809, 3349, secondItems, 73, (listLeft + listHeight) - 3, 60)
        ' The label and the five combos after the second list form the second Deactivate/Activate
        ' group.
        panel.Deactivate()
        entries(206 + tableIndex) = panel.AddLabel(Lookup(744363), column2)
        entries(66 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                       Lookup(742778) & statName & Lookup(744402), _
                                                       Lookup(1976), 1827, 3333, "", 80, column2, 50)
        entries(76 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                       Lookup(742778) & statName & Lookup(744445), _
                                                       Lookup(20279), 1828, 3334, "", 70, column3, 45)
        entries(86 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                       Lookup(742778) & statName & Lookup(744484), _
                                                       Lookup(1976), 455, 3350, "", 90, column2, 40)
        entries(96 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                       Lookup(742778) & statName & Lookup(744519), _
                                                       Lookup(1982), 455, 3351, "", 70, column3, 45)
        entries(236 + tableIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                        Lookup(742778) & statName & Lookup(744554), _
                                                        Lookup(326682), 1894, 3352, "", 265, column2, 40)
        panel.Activate()

    End Sub

    ''' <summary>
    ''' Adds estimate row i (1 to 19, the range of names) and writes slots 260+i, 300+i, 320+i,
    ''' 340+i and 360+i. These are the numbers BuildExcludedCodes and BuildReport's list codes refer
    ''' to.
    ''' </summary>
    Private Sub AddEstimateRow(ByVal estimateIndex As Integer, _
    ByRef panel As LabelLayout.PanelState, _
             ByRef entries() As String)

        Dim listCodes As String
        Dim selectedCode As String
        Dim names() As String
        Dim labelLeft As Integer
        Dim listLeft As Integer
        Dim comboLeft As Integer
        Dim column2 As Integer
        Dim rangeLeft As Integer
        Dim savedLevel, listWidth, codeValue As Integer

        ' Index 0 is a filler so estimateIndex maps straight to a name.
        names = New String() _
        {"", Lookup(744595), _
         Lookup(744606), _
         Lookup(744617), _
         Lookup(744628), _
         Lookup(744639), _
         Lookup(744650), _
         Lookup(744661), _
         Lookup(744672), _
         Lookup(744683), _
         Lookup(744694), _
         Lookup(744705), _
         Lookup(744716), _
         Lookup(744727), _
         Lookup(744738), _
         Lookup(744749), _
         Lookup(744760), _
         Lookup(744771), _
         Lookup(744782), _
         Lookup(744793)}

        'Pt Estimate
        savedLevel = panel.CurrentLevel
        ' The codes are this row's own slot numbers negated. For i = 5, listCodes is -345, then
        ' Lookup(78786), then -365, and selectedCode is -325.
        codeValue = -340 - estimateIndex
        listCodes = codeValue.ToString & Lookup(78786) & (-360 - estimateIndex).ToString
        codeValue = -320 - estimateIndex
        selectedCode = codeValue.ToString
        ' Positions: labelLeft 45, listLeft 105, comboLeft 105 + 185 + 14 = 304, column2 374 and
        ' rangeLeft 411.
        labelLeft = 45
        listLeft = labelLeft + 60
        listWidth = 185
        comboLeft = listLeft + listWidth + 14
        column2 = comboLeft + 70
        rangeLeft = column2 + 37

        'Heading
        entries(260 + estimateIndex) = panel.AddLabel(names(estimateIndex), labelLeft)
        panel.Deactivate()
        ' The list's items are the code list and the selected code joined by Lookup(34324).
        entries(300 + estimateIndex) = panel.AddListField(Enums._ButtonType.ListBox, _
                                  Lookup(320103) & names(estimateIndex) & Lookup(744804), 1, 1816, 3332, listCodes & Lookup(34324) & selectedCode, listWidth, listLeft, 3)
        entries(320 + estimateIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                           Lookup(320103) & names(estimateIndex) & Lookup(744869), _
                                                           Lookup(20279), 739, 3325, "", 100, comboLeft, 1)
        ' The combos in slots 320+i and 340+i are both placed at comboLeft.
        entries(340 + estimateIndex) = panel.AddComboField(Enums._ButtonType.ComboBox2, _
                                                           Lookup(320103) & names(estimateIndex) & Lookup(744940), _
                                                           Lookup(37089), 1815, 3326, "", 100, comboLeft, 1)
        ' The last list, in slot 360+i, sits at rangeLeft, and Activate below closes this row's
        ' Deactivate.
        entries(360 + estimateIndex) = panel.AddListField(Enums._ButtonType.ListBox, _
                                                          Lookup(320103) & names(estimateIndex) & Lookup(744995), 3, 1814, 3327, "", 85, rangeLeft, 20)
        panel.Activate()


    End Sub


End Module
