' Builds the layout strings and title for one of three hard-coded procedure layouts (167, 164 and
' 165), chosen by a single Select Case on procedureId. Each branch resizes the caller's items
' array and records its upper bound in lastIndex. It then makes a long, ordered series of calls on
' the shared panel object and stores each returned string in a fixed slot. Slots are filled out of
' numeric order, so a control's entry is identified by its index, not by where its call sits. The
' panel is the only state carried from call to call, so the order of calls is part of each layout.
Option Explicit On
Imports PASS_15.Enums

''' <summary>
''' Holds one routine and no module-level fields; every result reaches the caller through the ByRef
''' parameters of BuildStringTable.
''' </summary>
Module ResourceTableBuilder
    ''' <summary>
    ''' All five parameters are ByRef. The ReDim in each branch replaces the caller's array, and
    ''' title and lastIndex are written back. For a procedureId matching no Case, nothing is
    ''' assigned and every argument keeps the value the caller passed in.
    ''' </summary>
    Public Sub BuildStringTable(ByRef procedureId As Integer, ByRef title As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        ' These are declared at procedure scope but assigned only in the 165 branch. There they
        ' are reassigned between uses, so each joined value is built from the parts set just
        ' before it.
        Dim joined, part1, part2, part3, part4, part5 As String
        ' There is no Case Else. An unlisted id falls through silently rather than failing, and
        ' the caller's existing items array is kept as is.
        Select Case procedureId
            Case 167
                title = StringTable.Lookup(670685)
                ' lastIndex must stay equal to the ReDim bound on the next line. ReDim items(110)
                ' creates 111 slots, 0 to 110. Any slot that no call below assigns keeps the
                ' String default, Nothing.
                lastIndex = 110
                ReDim items(110)
                ' Variables declared inside a Case block are scoped to that block, so these layout
                ' numbers cannot leak into the 164 or 165 branches.
                Dim plotOffset, col1Width, col2Width, col3Width, labelWidth As Integer
                Dim listItems, rowTitle, methodItems As String
                Dim rowIndent, firstColumn, secondColumn, col1Left, col2Left, col3Left, comboLeft, checkOffset, listHelpId As Integer
                Dim baseIndent As Integer
                ' baseIndent (196) seeds rowIndent. It is also passed directly as the last
                ' argument of the two combo boxes at slots 48 and 10.
                baseIndent = 196
                rowIndent = baseIndent
                Dim listControlId As Integer
                Dim comboWidth As Integer
                ' comboWidth (60) is shared by the combo and list boxes in slots 12, 4, 2, 75 and
                ' 74. Changing it resizes all five together.
                comboWidth = 60
                rowTitle = StringTable.Lookup(670815)
                ' This is the first call on panel in this branch and uses the four-argument Add
                ' overload. Later calls use the two- and three-argument forms.
                panel.Add(210, 270, 0, True)
                ' Every index is written as 0 plus an offset, so the slot is simply the offset.
                ' Here the row string goes to slot 14.
                items(0 + 14) = panel.BuildRow(1, 1819, 3371, rowTitle, 110)
                ' PushState here is paired with PopState below. The two labels and two list boxes
                ' between them (slots 76, 3, 96 and 6) are the only calls inside this bracket.
                panel.PushState()
                items(0 + 76) = panel.AddLabel(StringTable.Lookup(670904), 235, 7, 0, 220)
                items(0 + 3) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(670923), 0, 1886, 3311, "", 130, 310, 1, 0, 6, 0)
                items(0 + 96) = panel.AddLabel(StringTable.Lookup(643788), 455, 7, 0, 220)
                items(0 + 6) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(670954), 1, 1902, 3359, "", 90, 505, 1, 0, 6, 0)
                panel.PopState()
                items(0 + 36) = panel.BuildHeading(StringTable.Lookup(604862))
                ' The three check boxes share the trailing 1672. Only the first passes 1 as its
                ' second argument; slots 72 and 73 pass 0.
                items(0 + 71) = panel.AddCheckBox(StringTable.Lookup(670977), 1, 1672)
                items(0 + 72) = panel.AddCheckBox(StringTable.Lookup(671006), 0, 1672)
                items(0 + 73) = panel.AddCheckBox(StringTable.Lookup(671039), 0, 1672)
                items(0 + 50) = panel.BuildHeading(StringTable.Lookup(559360))
                items(0 + 56) = panel.BuildHeading(StringTable.Lookup(559349))
                items(0 + 48) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671074), StringTable.Lookup(559404), 1286, 3318, "", 100, 0, baseIndent)
                items(0 + 10) = panel.AddLinkedComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671103), StringTable.Lookup(559426), 908, 3319, "", 100, 0, baseIndent)
                items(0 + 38) = panel.BuildHeading(StringTable.Lookup(671144))
                items(0 + 20) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                ' listItems is reassigned twice more, from lookups 671693 and 671793. Each value
                ' is consumed only by the list box that immediately follows its assignment.
                listItems = StringTable.Lookup(671181)
                items(0 + 12) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671212), StringTable.Lookup(9032), 741, 1690, "", comboWidth, 0, rowIndent)
                items(0 + 4) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(671271), 0, 1901, 3354, listItems, comboWidth, 0, rowIndent)
                items(0 + 11) = panel.AddLabel(StringTable.Lookup(671308))
                ' comboLeft = rowIndent + 0 = 196. The three combo boxes at slots 2, 75 and 74 all
                ' receive this same value.
                comboLeft = rowIndent + 0
                ' Only the slot 2 combo sits between Deactivate and Activate. Slots 75 and 74 pass
                ' identical numeric arguments (366, 1110, comboLeft, 35) but are added after
                ' Activate.
                panel.Deactivate()
                items(0 + 2) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671361), StringTable.Lookup(9032), 366, 1110, "", comboWidth, comboLeft, 35)
                panel.Activate()
                items(0 + 75) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671436), StringTable.Lookup(9032), 366, 1110, "", comboWidth, comboLeft, 35)
                items(0 + 74) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671511), StringTable.Lookup(9032), 366, 1110, "", comboWidth, comboLeft, 35)
                items(0 + 1) = panel.AddVariableTextBox(_ButtonType.MultiLineTextBox, StringTable.Lookup(671586), StringTable.Lookup(671645), 3373, 270, 0, rowIndent)
                items(0 + 69) = panel.AddRangeInput(_RangeType.GEP5_LE2, StringTable.Lookup(671656), StringTable.Lookup(37089), 736, 3321, "", 270, 0, rowIndent)
                items(0 + 15) = panel.BuildHeading(StringTable.Lookup(315051))
                listItems = StringTable.Lookup(671693)
                items(0 + 100) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(652750), 0, 1895, 3356, listItems, 270, 0, rowIndent)
                items(0 + 5) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671704), StringTable.Lookup(671743), 1898, 3375, "", 270, 0, rowIndent)
                items(0 + 9) = panel.AddRangeInput(_RangeType.NGroup_GT1, StringTable.Lookup(671754), StringTable.Lookup(9038), 1897, 3328, "", 270, 0, rowIndent)
                listItems = StringTable.Lookup(671793)
                items(0 + 7) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(652750), 0, 1896, 3357, listItems, 150, 0, rowIndent)
                items(0 + 8) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(671802), StringTable.Lookup(671841), 1899, 3374, "", 270, 0, rowIndent)
                ' BuildItemList takes 6 here. Later calls at slots 40 and 44 pass -20.
                items(0 + 54) = panel.BuildItemList(6)
                items(0 + 53) = panel.AddLabel(StringTable.Lookup(671852))
                ' The three-argument Add starts the next block of the layout. Subsequent list and
                ' combo boxes pass their own explicit position numbers (for example 85, 155, 240)
                ' instead of rowIndent.
                panel.Add(225, 100, True)
                items(0 + 66) = panel.BuildHeading(StringTable.Lookup(671982))
                methodItems = StringTable.Lookup(672035)
                items(0 + 90) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(585584), 0, 803, 28, methodItems, 290, 0, 85)
                items(0 + 61) = panel.BuildSubHeading(StringTable.Lookup(549505))
                items(0 + 23) = panel.AddToolButton(_ToolButton.StdDev)
                items(0 + 99) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(631544), StringTable.Lookup(37089), 367, 23, "", 120, 0, 155)
                items(0 + 60) = panel.BuildSubHeading(StringTable.Lookup(232574))
                items(0 + 82) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(672227), 0, 1400, 157, "", 120, 0, 155)
                items(0 + 89) = panel.AddComboBox(_ButtonType.ComboBox2, StringTable.Lookup(672268), StringTable.Lookup(37082), 461, 25, "", 120, 0, 155)
                items(0 + 58) = panel.BuildSubHeading(StringTable.Lookup(672309))
                items(0 + 59) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                items(0 + 84) = panel.AddVariableTextBox(_ButtonType.MultiLineTextBox, StringTable.Lookup(672392), StringTable.Lookup(672467), 158, 270, 40, 240)
                items(0 + 18) = panel.BuildSubHeading(StringTable.Lookup(672480))
                items(0 + 27) = panel.AddToolButton(_ToolButton.InputSpreadsheet)
                items(0 + 19) = panel.AddVariableTextBox(_ButtonType.MultiLineTextBox, StringTable.Lookup(672559), StringTable.Lookup(672467), 3376, 270, 40, 225)
                panel.Add(185, 60)
                items(0 + 13) = panel.BuildHeading(StringTable.Lookup(672630))
                ' This PushState has no PopState before the branch moves on to the Deactivate and
                ' Activate pairs and the grid below.
                panel.PushState()
                items(0 + 86) = panel.AddCheckBox(StringTable.Lookup(672657), 1, 226)
                items(0 + 70) = panel.AddCheckBox(StringTable.Lookup(672704), 0, 226)
                items(0 + 63) = panel.AddCheckBox(StringTable.Lookup(34292), 1, 2104, 62)
                items(0 + 64) = panel.AddCheckBox(StringTable.Lookup(308068), 1, 1450, 62)
                items(0 + 81) = panel.AddCheckBox(StringTable.Lookup(672755), 0, 226)
                ' Slot 16's check box reuses lookup 671982, the same text used for the heading in
                ' slot 66.
                items(0 + 16) = panel.AddCheckBox(StringTable.Lookup(671982), 0, 226)
                items(0 + 85) = panel.AddCheckBox(StringTable.Lookup(672780), 0, 226)
                items(0 + 28) = panel.AddCheckBox(StringTable.Lookup(672817), 0, 1483, StringTable.Lookup(672854))
                ' The combo at slot 88 and the list box at slot 24 are the only controls bracketed
                ' here. They are added after the eight check boxes above.
                panel.Deactivate()
                items(0 + 88) = panel.AddComboBox(_ButtonType.ComboBox2, "", StringTable.Lookup(20279), 371, 1121, "", 60, 205, 1)
                items(0 + 24) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(651474), 0, 1886, 1673, "", 200, 290, 95)
                panel.Activate()
                ' LoadEntryValues receives the whole items array and the panel. It runs after the
                ' Activate above and before the default check box in slot 101, so it sees the
                ' panel as those calls left it.
                LabelLayout.LoadEntryValues(LayoutConstants.SectionKind.Warning, items, panel)
                items(0 + 101) = panel.AddDefaultCheckBox()
                items(0 + 31) = panel.BuildHeading(StringTable.Lookup(643427))
                items(0 + 68) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(672873), 2, 733, 1674, "", 60, 0, 240)
                items(0 + 32) = panel.BuildSubHeading(StringTable.Lookup(563854))
                ' These columns form a three-column grid. col2Left = 35 + 180 = 215 and col3Left =
                ' 215 + 140 = 355, so moving col1Left shifts all three columns.
                col1Left = 35
                col2Left = col1Left + 180
                col3Left = col2Left + 140
                col1Width = 80
                col2Width = 45
                col3Width = 95
                ' listControlId (1042) and listHelpId (234) are shared by every grid list box. The
                ' exception is the first one, at slot 97, which passes 3363 in place of
                ' listControlId.
                listControlId = 1042
                labelWidth = 60
                listHelpId = 234
                ' The grid has three rows. In every row the first-column control is added while
                ' active, and the second- and third-column controls are wrapped in Deactivate and
                ' Activate. The third row, at slots 62 and 55, has no third-column control.
                items(0 + 97) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(559391), 4, listHelpId, 3363, "", labelWidth, col1Left, col1Width)
                panel.Deactivate()
                items(0 + 87) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(601611), 0, listHelpId, listControlId, "", labelWidth, col2Left, col2Width)
                items(0 + 77) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(559413), 2, listHelpId, listControlId, "", labelWidth, col3Left, col3Width)
                panel.Activate()
                ' Second row: slot 78 at col1Left 35, then slots 79 and 83 at 215 and 355, inside
                ' the bracket.
                items(0 + 78) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(565440), 2, listHelpId, listControlId, "", labelWidth, col1Left, col1Width)
                panel.Deactivate()
                items(0 + 79) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(672942), 3, listHelpId, listControlId, "", labelWidth, col2Left, col2Width)
                items(0 + 83) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(651474), 3, listHelpId, listControlId, "", labelWidth, col3Left, col3Width)
                panel.Activate()
                ' Third row: slot 62 at 35 and slot 55 at 215. Activate follows at once, so the
                ' heading at slot 33 is added active.
                items(0 + 62) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(672953), 2, listHelpId, listControlId, "", labelWidth, col1Left, col1Width)
                panel.Deactivate()
                items(0 + 55) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(605377), 1, listHelpId, listControlId, "", labelWidth, col2Left, col2Width)
                panel.Activate()
                items(0 + 33) = panel.BuildHeading(StringTable.Lookup(564143))
                items(0 + 98) = panel.AddControl(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' The two-argument Add starts the next block. It is followed by two list boxes
                ' sharing the 215 last argument and a check box in slot 49.
                panel.Add(140, 80)
                items(0 + 29) = panel.BuildHeading(StringTable.Lookup(672978))
                items(0 + 80) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(673003), 2, 1901, 1675, "", 60, 0, 215)
                items(0 + 67) = panel.AddListBox(_ButtonType.ListBox, StringTable.Lookup(673066), 0, 1886, 1676, "", 140, 0, 215)
                items(0 + 49) = panel.AddCheckBox(StringTable.Lookup(320833), 0, 3063)
                items(0 + 57) = panel.BuildHeading(StringTable.Lookup(321233))
                panel.PushState()
                ' These numbers give the plot layout for two side-by-side groups. They yield
                ' firstColumn + plotOffset = 62, firstColumn + checkOffset = 166, secondColumn +
                ' plotOffset = 332 and secondColumn + checkOffset = 436.
                firstColumn = 40
                secondColumn = 310
                plotOffset = 22
                checkOffset = 126
                items(0 + 51) = panel.AddCheckBox(StringTable.Lookup(673109), 1, 1033, StringTable.Lookup(673166))
                ' The left group's list box is placed at panel.Indent + 23, read at call time. The
                ' right group's matching control at slot 34 uses the fixed secondColumn + 19 = 329
                ' instead.
                items(0 + 30) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(673175), StringTable.Lookup(321292), 135, panel.Indent + 23, 47)
                ' The scatter-plot button in slot 17 goes at 62. The check box in slot 25 is added
                ' at 166 inside a Deactivate/Activate pair.
                items(0 + 17) = panel.ScatterPlotButton(firstColumn + plotOffset)
                panel.Deactivate()
                items(0 + 25) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, firstColumn + checkOffset)
                panel.Activate()
                ' PopState closes the PushState opened before the first plot group. The right
                ' group that follows passes secondColumn-based positions explicitly.
                panel.PopState()
                items(0 + 65) = panel.AddCheckBox(StringTable.Lookup(673198), 1, 1033, StringTable.Lookup(673247), secondColumn)
                items(0 + 34) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(673256), StringTable.Lookup(321292), 135, secondColumn + 19, 47)
                ' The slot 37 button goes at 332. The check box in slot 39 goes at 436 and is
                ' bracketed the same way as its left-group counterpart.
                items(0 + 37) = panel.ScatterPlotButton(secondColumn + plotOffset)
                panel.Deactivate()
                items(0 + 39) = panel.AddCheckBox(StringTable.Lookup(321303), 0, 1045, secondColumn + checkOffset)
                panel.Activate()
                items(0 + 40) = panel.BuildItemList(-20)
                ' The two captions sit at firstColumn + 20 = 60 and secondColumn + 20 = 330. Only
                ' the second, in slot 22, is wrapped in Deactivate and Activate.
                items(0 + 21) = panel.AddLabel(StringTable.Lookup(673279), firstColumn + 20)
                panel.Deactivate()
                items(0 + 22) = panel.AddLabel(StringTable.Lookup(673338), secondColumn + 20)
                panel.Activate()
                items(0 + 26) = panel.BuildHeading(StringTable.Lookup(321541))
                items(0 + 35) = panel.AddCheckBox(StringTable.Lookup(673403), 1, 1033, StringTable.Lookup(673454))
                ' The third group repeats the left-group pattern with panel.Indent + 23. It uses
                ' the 3D plot button, also at 62.
                items(0 + 41) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(673463), StringTable.Lookup(321292), 135, panel.Indent + 23, 47)
                items(0 + 42) = panel.ScatterPlot3DButton(firstColumn + plotOffset, PlotEnums.PlotSubTypes.Standard)
                panel.Deactivate()
                ' The literal 166 equals firstColumn + checkOffset. It must be kept in step by
                ' hand if either of those values changes.
                items(0 + 43) = panel.AddCheckBox(StringTable.Lookup(321604), 0, 3045, 166)
                panel.Activate()
                items(0 + 44) = panel.BuildItemList(-20)
                items(0 + 46) = panel.AddLabel(StringTable.Lookup(673338), firstColumn + 20)
                ' The final block adds five combo boxes that pass only a type and two strings,
                ' leaving every position argument to the method's other overloads.
                panel.Add(140, 140)
                items(0 + 45) = panel.BuildHeading(StringTable.Lookup(673486))
                items(0 + 93) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(673599), StringTable.Lookup(673628))
                items(0 + 91) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(673641), StringTable.Lookup(673662))
                items(0 + 52) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(595806), StringTable.Lookup(615740))
                items(0 + 92) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(673693), StringTable.Lookup(673714))
                items(0 + 95) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
            Case 164
                ' Branches 164 and 165 share the same title lookup, the same opening Add(263, 270,
                ' True), and many slot numbers (for example 302, 38, 292, 296, 90, 300, 301, 18
                ' and 19) for corresponding controls.
                title = StringTable.Lookup(596287)
                ' lastIndex 304 matches ReDim items(304), giving 305 slots. The highest slot
                ' written in this branch is 303.
                lastIndex = 304
                ReDim items(304)
                panel.Add(263, 270, True)
                ' The row text first passes through panel.NormalizeSelection with an empty second
                ' argument. Its result, not the raw lookup, goes to BuildRow.
                items(0 + 1) = panel.BuildRow(7, 707, panel.NormalizeSelection(StringTable.Lookup(673755), ""))
                items(0 + 302) = panel.BuildHeading(StringTable.Lookup(229646))
                items(0 + 7) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(673931), StringTable.Lookup(596462), 200)
                items(0 + 303) = panel.BuildHeading(StringTable.Lookup(673952))
                items(0 + 10) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(673979), StringTable.Lookup(674000), 200)
                items(0 + 161) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(674039), StringTable.Lookup(674060), 200)
                ' panel.Indent + 10 and panel.Margin - 10 are read when each call is made. Any
                ' earlier call that changes these properties moves both range inputs.
                items(0 + 5) = panel.AddRangeInput(_RangeType.GE0, StringTable.Lookup(674149), StringTable.Lookup(20279), 711, 1648, "", 0, panel.Indent + 10, panel.Margin - 10)
                items(0 + 4) = panel.AddRangeInput(_RangeType.Times, StringTable.Lookup(674196), StringTable.Lookup(20279), 710, 1647, "", 0, panel.Indent + 10, panel.Margin - 10)
                items(0 + 162) = panel.AddCheckBox(StringTable.Lookup(674245), 1, 1643, panel.Indent + 13)
                items(0 + 38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(0 + 39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(0 + 292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(0 + 9) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(674288), StringTable.Lookup(559404), 1286, 2903)
                items(0 + 8) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(674371), StringTable.Lookup(559426), 311, 1029)
                items(0 + 293) = panel.BuildHeading(StringTable.Lookup(315051))
                items(0 + 6) = panel.AddRangeInput(_RangeType.AtLeastOne, StringTable.Lookup(255454), StringTable.Lookup(674420), 309, 1646)
                items(0 + 294) = panel.BuildHeading(StringTable.Lookup(559948))
                items(0 + 2) = panel.AddRangeInput(_RangeType.Times, StringTable.Lookup(674443), StringTable.Lookup(9032), 709, 1644)
                items(0 + 3) = panel.AddRangeInput(_RangeType.Times, StringTable.Lookup(674500), StringTable.Lookup(20279), 710, 1645)
                panel.Add(90, 60)
                items(0 + 296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(0 + 11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(674563))
                ' Both indented check boxes compute panel.Indent + 20 at call time. Slots 164 and
                ' 47 therefore line up only if nothing between them changes Indent.
                items(0 + 164) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(0 + 47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                items(0 + 28) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                ' Only the combo in slot 112 is bracketed here. Its empty third string and
                ' trailing 0 and 205 are passed as is.
                panel.Deactivate()
                items(0 + 112) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                items(0 + 90) = panel.AddDefaultCheckBox()
                items(0 + 300) = panel.BuildHeading(StringTable.Lookup(563854))
                items(0 + 20) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(595603))
                items(0 + 22) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(674580))
                items(0 + 46) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(674601))
                items(0 + 301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(0 + 13) = panel.AddControl(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddStandardRow receives the items array and panel, with 712 and 150. It runs
                ' between the text box in slot 13 and the Add(170, 150) that follows.
                LabelLayout.AddStandardRow(712, items, panel, 150)
                panel.Add(170, 150)
                items(0 + 18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' SetBounds(90, 60) comes before the single list box in slot 21. The next block
                ' then brackets its own SetBounds inside PushState and PopState.
                panel.SetBounds(90, 60)
                items(0 + 21) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(595603))
                items(0 + 19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' Two columns of four combo boxes. The first is laid out after SetBounds(115,
                ' 140). PopState then precedes SetRange(325, 95, 140) for the second. The heights
                ' match: 140 in both calls.
                panel.PushState()
                panel.SetBounds(115, 140)
                items(0 + 150) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674612), StringTable.Lookup(564702))
                items(0 + 156) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(600408), StringTable.Lookup(255454))
                items(0 + 154) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(0 + 158) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                panel.PopState()
                panel.SetRange(325, 95, 140)
                items(0 + 151) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674643), StringTable.Lookup(674668))
                items(0 + 152) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674683), StringTable.Lookup(674708))
                items(0 + 153) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674723), StringTable.Lookup(674746))
                items(0 + 157) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674763), StringTable.Lookup(674784))
            Case 165
                title = StringTable.Lookup(596287)
                ' lastIndex 342 matches ReDim items(342), giving 343 slots. Slot 342 is written
                ' near the end, in the three-column block.
                lastIndex = 342
                ReDim items(342)
                panel.Add(263, 270, True)
                part1 = StringTable.Lookup(658285)
                part2 = StringTable.Lookup(658316)
                part3 = StringTable.Lookup(674813)
                part4 = StringTable.Lookup(674854)
                part5 = StringTable.Lookup(674895)
                ' Five parts are joined with the lookup 34324 string between each pair, giving
                ' four separators. part1 to part5 are overwritten later in this branch before
                ' being joined again.
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                items(0 + 1) = panel.BuildRow(4, 1871, panel.NormalizeSelection(joined, ""), 150)
                items(0 + 302) = panel.BuildHeading(StringTable.Lookup(229646))
                items(0 + 7) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(674930), StringTable.Lookup(596462), 170)
                items(0 + 38) = panel.BuildHeading(StringTable.Lookup(559349))
                items(0 + 39) = panel.BuildHeading(StringTable.Lookup(301646))
                items(0 + 292) = panel.BuildHeading(StringTable.Lookup(559360))
                items(0 + 5) = panel.AddRangeInput(_RangeType.Power, StringTable.Lookup(674288), StringTable.Lookup(559404), 1286, 2903)
                items(0 + 4) = panel.AddRangeInput(_RangeType.Alpha, StringTable.Lookup(559413), StringTable.Lookup(559426), 311, 1029)
                items(0 + 293) = panel.BuildHeading(StringTable.Lookup(315051))
                part1 = StringTable.Lookup(630386)
                part2 = StringTable.Lookup(644130)
                part3 = StringTable.Lookup(644165)
                part4 = StringTable.Lookup(644202)
                ' Only four parts are joined here, with three separators. part5 still holds the
                ' value from the earlier join but is not included.
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4
                ' Lookup 559614 is prepended with & before joined. The list box in slot 313 gets
                ' that combined string, while panel.NormalizeSelection is used only for the row at
                ' slot 1.
                items(0 + 313) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(559591), StringTable.Lookup(559614) & joined, 325)
                ' The range inputs after slot 313 and after slot 323 reuse the same label lookups
                ' (559696, 559703, 559710, 559760). They differ only in their final numeric
                ' argument and target slot.
                items(0 + 6) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559651), StringTable.Lookup(2002), 1794, 3282)
                items(0 + 317) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(0 + 117) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(0 + 118) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3283)
                items(0 + 329) = panel.AddRangeInput(_RangeType.N_GE3, StringTable.Lookup(559715), StringTable.Lookup(2002), 1794, 3288)
                items(0 + 330) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3289)
                part1 = StringTable.Lookup(630554)
                part2 = StringTable.Lookup(630593)
                part3 = StringTable.Lookup(630622)
                part4 = StringTable.Lookup(630651)
                part5 = StringTable.Lookup(630680)
                joined = part1 + StringTable.Lookup(34324) + part2 + StringTable.Lookup(34324) + part3 + StringTable.Lookup(34324) + part4 + StringTable.Lookup(34324) + part5
                items(0 + 323) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(630709), StringTable.Lookup(559614) & joined, 325)
                items(0 + 320) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559696), StringTable.Lookup(2002), 1794, 1064)
                items(0 + 321) = panel.AddRangeInput(_RangeType.NGroup, StringTable.Lookup(559703), StringTable.Lookup(2002), 1794, 3284)
                items(0 + 322) = panel.AddRangeInput(_RangeType.Ratio_Alloc, StringTable.Lookup(559710), StringTable.Lookup(37089), 1795, 3285)
                items(0 + 328) = panel.AddRangeInput(_RangeType.Percent, StringTable.Lookup(559760), StringTable.Lookup(1997), 1877, 3287)
                items(0 + 294) = panel.BuildHeading(StringTable.Lookup(88284))
                ' Each Times input is followed by a bracketed list box whose second string is that
                ' input's own label lookup: 674951 here, 675029 for slot 3.
                items(0 + 2) = panel.AddRangeInput(_RangeType.Times, StringTable.Lookup(674951), StringTable.Lookup(586055), 726, 1652)
                panel.Deactivate()
                items(0 + 326) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(675006), StringTable.Lookup(674951), 105)
                panel.Activate()
                items(0 + 3) = panel.AddRangeInput(_RangeType.Times, StringTable.Lookup(675029), StringTable.Lookup(37089), 726, 1653)
                panel.Deactivate()
                items(0 + 327) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(675084), StringTable.Lookup(675029), 105)
                panel.Activate()
                panel.Add(90, 60)
                items(0 + 296) = panel.BuildHeading(StringTable.Lookup(563484))
                items(0 + 11) = panel.AddCheckBox(StringTable.Lookup(565304), 1, 1032, StringTable.Lookup(674563))
                items(0 + 164) = panel.AddCheckBox(StringTable.Lookup(563607), 1, 2104, panel.Indent + 20)
                items(0 + 47) = panel.AddCheckBox(StringTable.Lookup(563638), 1, 1450, panel.Indent + 20)
                ' This check box uses the same lookup as case 164's slot 28 but stores into slot
                ' 305. Code reading these arrays must use the per-branch slot.
                items(0 + 305) = panel.AddCheckBox(StringTable.Lookup(563712), 1, 1483, StringTable.Lookup(605755))
                panel.Deactivate()
                items(0 + 112) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(599402), "", 0, 205)
                panel.Activate()
                items(0 + 90) = panel.AddDefaultCheckBox()
                items(0 + 300) = panel.BuildHeading(StringTable.Lookup(563854))
                ' Three-column block: SetBounds(65, 60) for three list boxes, then StoreState.
                ' Then PopState with SetRange(190, 122, 60) for three more, and PopState with
                ' SetRange(415, 103, 60) for the last, in slot 342. RestoreStored ends the block.
                panel.PushState()
                panel.SetBounds(65, 60)
                items(0 + 20) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(602259), StringTable.Lookup(559391))
                items(0 + 308) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(563923), StringTable.Lookup(559413))
                items(0 + 22) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(563944), StringTable.Lookup(675107))
                ' StoreState is called after the first column. Its counterpart RestoreStored is
                ' called only after the third column, before the heading in slot 301.
                panel.StoreState()
                panel.PopState()
                panel.SetRange(190, 122, 60)
                items(0 + 46) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(595632), StringTable.Lookup(675122))
                items(0 + 145) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(564499))
                items(0 + 331) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(563990), StringTable.Lookup(630897))
                ' This second PopState follows a single PushState. Both the second and third
                ' columns are set up after a PopState, so reordering these calls changes what the
                ' panel receives before each column.
                panel.PopState()
                panel.SetRange(415, 103, 60)
                items(0 + 342) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(630876), StringTable.Lookup(630930))
                panel.RestoreStored()
                items(0 + 301) = panel.BuildHeading(StringTable.Lookup(564143))
                items(0 + 13) = panel.AddControl(_ButtonType.TextBox2, StringTable.Lookup(564164), StringTable.Lookup(564175), 510, 0, 80)
                ' AddRowWithOptions takes the items array and panel with 1874, 150 and the Setup
                ' label style. It stands where case 164 calls AddStandardRow.
                LabelLayout.AddRowWithOptions(1874, items, panel, 150, LabelLayout.ControlIds.LabelStyle.Setup)
                ' Unlike case 164's Add(170, 150), this call passes a third argument, True.
                panel.Add(170, 150, True)
                items(0 + 18) = panel.BuildHeading(StringTable.Lookup(564322))
                ' Same three-column pattern as above: SetBounds(60, 60), StoreState, then
                ' SetRange(200, 60, 60) and SetRange(370, 117, 60), each after a PopState, closed
                ' by RestoreStored.
                panel.PushState()
                panel.SetBounds(60, 60)
                items(0 + 21) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(595758), StringTable.Lookup(559391))
                items(0 + 310) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(564426), StringTable.Lookup(559413))
                panel.StoreState()
                panel.PopState()
                panel.SetRange(200, 60, 60)
                ' Slots 311 and 339 share label lookup 564447 but differ in their second string,
                ' 675147 and 657024.
                items(0 + 311) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(675147))
                items(0 + 339) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(564447), StringTable.Lookup(657024))
                panel.PopState()
                panel.SetRange(370, 117, 60)
                items(0 + 340) = panel.AddControl(_ButtonType.ListBox, StringTable.Lookup(564534), StringTable.Lookup(564555))
                panel.RestoreStored()
                items(0 + 19) = panel.BuildHeading(StringTable.Lookup(564588))
                ' The final two-column block has no StoreState or RestoreStored. It opens with
                ' PushState and SetBounds(80, 140), and its second column follows PopState with
                ' SetRange(300, 72, 140).
                panel.PushState()
                panel.SetBounds(80, 140)
                items(0 + 150) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(675160), StringTable.Lookup(564702))
                items(0 + 336) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564725), StringTable.Lookup(13452))
                items(0 + 155) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(675191), StringTable.Lookup(559696))
                items(0 + 156) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(675214), StringTable.Lookup(559703))
                items(0 + 337) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564794), StringTable.Lookup(559710))
                panel.PopState()
                panel.SetRange(300, 72, 140)
                ' These five combos complete the branch. Slots 153, 157, 151 and 152 reuse lookup
                ' pairs seen in case 164, but some are paired with different slots there.
                items(0 + 338) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564817), StringTable.Lookup(564844))
                items(0 + 153) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564861), StringTable.Lookup(559413))
                items(0 + 157) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(564890), StringTable.Lookup(559391))
                items(0 + 151) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(674683), StringTable.Lookup(674708))
                items(0 + 152) = panel.AddControl(_ButtonType.ComboBox2, StringTable.Lookup(675237), StringTable.Lookup(675262))
        End Select
    End Sub
End Module
