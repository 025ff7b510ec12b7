' Fills in a dialog description for a chart or plot layout id. Each builder picks a case by id,
' sets the title from StringTable2, resizes items with ReDim to upperBound, and stores the strings
' returned by the ButtonFactory.LayoutState builders into chosen slots. All five arguments are
' ByRef, so the caller gets back the new title, bound and array. The same state object is passed
' through every builder call in order. Bar chart ids 111 to 117 go to PlotButtonLayouts, 118 and
' 119 are built here, 120 is built by the mosaic module and 121 by the plot module.
Namespace Charting
Module BarChartLayouts
    ''' <summary>
    ''' Ids 111 to 117 pass every argument on to PlotButtonLayouts.BuildPlotButtons, which can
    ''' therefore reset title, upperBound and items itself. Id 120 and any id not listed return with
    ''' the arguments as they were passed.
    ''' </summary>
    Public Sub BuildBarChartLayout(ByRef layoutId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef items() As String, ByRef state As ButtonFactory.LayoutState)
        Select Case layoutId
            Case 111
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 112
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 113
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 114
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 115
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 116
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            Case 117
                Call PlotButtonLayouts.BuildPlotButtons(layoutId, title, upperBound, items, state)
            ' Cases 118 and 119 differ in only two places: the third argument to the first
            ' BuildList (1 here, 0 in 119) and the button type given to FormatButtonLine.
            Case 118
                title = StringTable2.GetText(527551)
                upperBound = 10
                ' ReDim without Preserve discards the incoming array and makes indices 0 to 10,
                ' eleven slots. This case fills 1, 2, 3, 4, 6, 8, 9 and 10, so 0, 5 and 7 stay
                ' Nothing.
                ReDim items(upperBound)
                state.Push(115, 110)
                items(8) = state.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1) = state.BuildVariablesTextBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                items(2) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 704, 200, 0, 0, "", 0, 0, 0)
                ' The list in slot 3 is the only build between BeginRow and EndRow. Moving a build
                ' across either call changes the row state it is built under.
                state.BeginRow()
                items(3) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(578233), 1, 73, 705, 0, 390, 0, "", 0, 0, 0)
                state.EndRow()
                items(9) = state.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                items(4) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(10) = state.BuildHeading(StringTable2.GetText(588266), 0, 0, 0)
                ' FormatButtonLine is called last and receives the items array itself, so every
                ' slot assigned above is already set when it runs. The string it returns goes into
                ' slot 6.
                items(6) = state.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart1_71, 7, items, 2, 0, 0, 1, 1, 0, 0, 0)
            Case 119
                title = StringTable2.GetText(527551)
                upperBound = 10
                ReDim items(upperBound)
                state.Push(115, 110)
                items(8) = state.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1) = state.BuildVariablesTextBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                items(2) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 704, 200, 0, 0, "", 0, 0, 0)
                state.BeginRow()
                items(3) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(578233), 0, 73, 705, 0, 390, 0, "", 0, 0, 0)
                state.EndRow()
                items(9) = state.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                items(4) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(10) = state.BuildHeading(StringTable2.GetText(588266), 0, 0, 0)
                items(6) = state.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 7, items, 2, 0, 0, 1, 1, 0, 0, 0)
            ' Id 120 matches here but does nothing. The layout for 120 is built by
            ' BuildMosaicPlotLayout.
            Case 120
        End Select
    End Sub
End Module
Module MosaicPlotLayouts
    Public Sub BuildMosaicPlotLayout(ByRef layoutId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef items() As String, ByRef state As ButtonFactory.LayoutState)
        ' One width value is passed to all five single-variable text boxes, so changing it here
        ' resizes them together.
        Dim width As Integer
        Select Case layoutId
            Case 120
                title = StringTable2.GetText(527551)
                upperBound = 19
                ' Twenty slots, 0 to 19. Slots 0, 7, 18 and 19 are not assigned in this case.
                ReDim items(upperBound)
                state.Push(90, 110)
                width = 200
                items(13) = state.BuildHeading(StringTable2.GetText(588301), 0, 0, 0)
                items(1) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588316), StringTable2.GetText(539774), 1610, width, 0, 0, "", 0, 0, 0)
                items(2) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588339), StringTable2.GetText(539774), 1610, width, 0, 0, "", 0, 0, 0)
                items(3) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588362), StringTable2.GetText(539869), 1610, width, 0, 0, "", 0, 0, 0)
                items(4) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588385), StringTable2.GetText(539869), 1610, width, 0, 0, "", 0, 0, 0)
                items(8) = state.BuildHeading(StringTable2.GetText(542204), 0, 0, 0)
                items(5) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588408), StringTable2.GetText(539869), 140, width, 0, 0, "", 0, 0, 0)
                items(9) = state.BuildHeading(StringTable2.GetText(7885), 0, 0, 0)
                items(10) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588433), 0, 5, 278, 120, 0, 0, "", 0, 0, 0)
                items(12) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(556992), 0, 4, 285, 120, 0, 0, "", 0, 0, 0)
                items(14) = state.BuildHeading(StringTable2.GetText(506324), 0, 0, 0)
                items(11) = state.BuildCheckBox(StringTable2.GetText(581994), 0, 1609, 0, "", 0, 0)
                items(16) = state.BuildHeading(StringTable2.GetText(413461), 0, 0, 0)
                items(17) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588446), 0, 1394, 1608, 330, 0, 0, "", 0, 0, 0)
                ' The subheading is built after the list in slot 17 even though its index is
                ' lower. The state receives calls in code order, not slot order.
                items(15) = state.BuildSubHeading(StringTable2.GetText(554056), 0, 0, 0, 0)
                ' Unlike both bar chart cases, the fourth argument here is 0 instead of 2.
                items(6) = state.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonMosaicPlot_86, 7, items, 0, 0, 0, 1, 1, 0, 0, 0)
        End Select
    End Sub
End Module
Module PlotLayouts
    ''' <summary>
    ''' Only id 121 builds anything. Ids 122 to 130 match empty cases and, like any other id, return
    ''' with title, upperBound and items unchanged.
    ''' </summary>
    Public Sub BuildPlotLayout(ByRef layoutId As Integer, ByRef title As String, ByRef upperBound As Integer, ByRef items() As String, ByRef state As ButtonFactory.LayoutState)
        Select Case layoutId
            Case 121
                title = StringTable2.GetText(542134)
                upperBound = 88
                ' This gives 89 slots, 0 to 88, of which this case assigns 25 scattered across the
                ' range, so most stay Nothing. The bound must be at least 88 because slot 88 is
                ' written last.
                ReDim items(upperBound)
                state.Push(220, 110)
                items(10) = state.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                items(1) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588471), StringTable2.GetText(539774), 1611, 200, 0, 0, "", 0, 0, 0)
                items(2) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(588532), StringTable2.GetText(539774), 1612, 200, 0, 0, "", 0, 0, 0)
                items(3) = state.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, 200, 0, 0, "", 0, 0, 0)
                items(13) = state.BuildHeading(StringTable2.GetText(588595), 0, 0, 0)
                items(8) = state.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(588620), StringTable2.GetText(542504), 9, 1613, 0, 0, 110, "", 0, 0, 0)
                ' A second Push, with 140 where the first had 220, comes before the checkbox
                ' block. Moving it past the builds below changes the state they are built under.
                state.Push(140, 110)
                items(22) = state.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                state.StartSection()
                ' Four checkboxes share id 1614 and flag 1. NextLine, NextColumn and SetWidth(200)
                ' split them into two groups of two.
                items(16) = state.BuildCheckBox(StringTable2.GetText(529888), 1, 1614, 0, "", 0, 0)
                items(19) = state.BuildCheckBox(StringTable2.GetText(588655), 1, 1614, 0, "", 0, 0)
                state.NextLine()
                state.NextColumn()
                state.SetWidth(200)
                items(18) = state.BuildCheckBox(StringTable2.GetText(530324), 1, 1614, 0, "", 0, 0)
                items(21) = state.BuildCheckBox(StringTable2.GetText(13337), 1, 1614, 0, "", 0, 0)
                items(23) = state.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                state.Indent(115)
                items(61) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                items(69) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                ' SetColumnWidths is called here before the subheading and again before each of
                ' the list groups below, with a different triple each time. Moving a list across
                ' one of these calls changes the widths in effect when it is built.
                state.SetColumnWidths(45, 80, 80)
                items(24) = state.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)
                state.StartSection()
                state.SetColumnWidths(45, 95, 60)
                items(77) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(584114), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                items(78) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588674), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                state.NextLine()
                state.NextColumn()
                state.SetColumnWidths(240, 40, 60)
                items(79) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588697), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                items(80) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588704), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                state.NextColumn()
                state.SetColumnWidths(390, 50, 60)
                items(81) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588709), 5, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                ' Slot 86 differs from the five lists just above it only in passing 0 instead of 5
                ' as the third argument.
                items(86) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(588722), 0, 132, 1568, 0, 0, 0, "", 0, 0, 0)
                state.EndSection()
                items(51) = state.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                items(41) = state.BuildCheckBox(StringTable2.GetText(588731), 1, 1615, 0, "", 0, 0)
                ' BuildScatterPlot receives the items array and 72, and its result goes to slot
                ' 71. Every slot assigned above is set by then, and only slot 88 is assigned after
                ' it.
                items(71) = state.BuildScatterPlot(BRAVATRO.Enums._PlotSubType.L_Abbe, 72, items, 0, 0, 0, 0)
                items(88) = state.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(564948), 1, 27, 635, 80, 0, 80, "", 0, 0, 0)
            ' Ids 122 to 130 are matched but have no statements.
            Case 122
            Case 123
            Case 124
            Case 125
            Case 126
            Case 127
            Case 128
            Case 129
            Case 130
        End Select
    End Sub
End Module
End Namespace
