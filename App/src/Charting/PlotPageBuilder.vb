' Builds the control descriptions for one wizard page, chosen by wizard number, and hands them
' back through the ByRef parameters. For a number from 300 to 309, BuildPageControls sets the
' title text and slot count, reallocates the string array, and fills chosen slots with strings
' returned by builder calls on the shared ButtonFactory.LayoutState. Every caption and hint is
' fetched from StringTable2.GetText by integer id. The only literal strings are empty ones. Push,
' BeginRow/EndRow, NewTable, NewSpine, NewPage, BeginPanel, SetIndent and SetColumnWidths calls on
' tempVar are interleaved with the Build calls, so where a control falls among those groupings
' depends on the order of the lines, not on its slot number.
Imports BRAVATRO

Namespace Charting
''' <summary>
''' The module keeps no fields. Each call works only from its parameters, so the same wizard number
''' and an equal starting layout state lead to the same sequence of calls on tempVar.
''' </summary>
Module PlotPageBuilder
#Region "Code"

    ''' <summary>Define the wizard to be used.</summary>
    ''' <param name="showWizardNumber"> The number indicating which wizard is to be generated.</param>
    ''' <param name="titleOfWizard"> The title that appears on the top bar of the wizard menu.</param>
    ''' <param name="numberOfButtons"> The maximum number of buttons on the wizard menu.</param>
    ''' <param name="theButtons"> The array of properties for each button.</param>
    ''' <param name="tempVar"> The layout state used to build the buttons.</param>
    Public Sub BuildPageControls(ByRef showWizardNumber As Integer, ByRef titleOfWizard As String, ByRef numberOfButtons As Integer, ByRef theButtons As String(), ByRef tempVar As ButtonFactory.LayoutState)
        ' Per-case offsets, each derived from the one before by a fixed step. Case 300 uses
        ' columnA and columnB (step 80). Case 301 uses columnB and columnC (step 80). Case 302
        ' uses columnB and columnC (step 60). Changing a base value therefore also moves every
        ' control that uses the derived value.
        Dim columnA, columnB, columnC As Integer
        ' Holds text built by FormatRange or fetched by GetText just before it is passed to a
        ' Build call. Cases 304 and 308 reuse it, so each use assigns it first rather than relying
        ' on an earlier value.
        Dim str As String
        ' There is no Case Else. For any other number, titleOfWizard, numberOfButtons and
        ' theButtons keep whatever the caller passed, theButtons is not reallocated, and tempVar
        ' receives no calls. showWizardNumber is ByRef but is only read.
        Select Case showWizardNumber
            ' Cases 300, 301 and 302 build the same run of headings, combos, lists, check boxes
            ' and plots into mostly the same slots. They differ in the input controls at the top,
            ' the column values, a few string ids and some numeric arguments. A change to the
            ' common part has to be repeated in each branch to keep them alike.
            Case 300
                titleOfWizard = StringTable2.GetText(643829)
                numberOfButtons = 80
                ' ReDim without Preserve replaces the caller's array, because the parameter is
                ' ByRef, with a new one indexed 0 to 80 whose elements all start as Nothing. The
                ' highest slot this case assigns directly is 68, so any slot not written here or
                ' by the plot builders that receive the array stays Nothing.
                ReDim theButtons(numberOfButtons)

                columnA = 135
                ' 135 + 80 = 215 is passed as the column argument of the three combos in slots 15,
                ' 16 and 14. columnA itself goes to the Push below, to combo 20, and, plus 200, to
                ' the two combos placed inside BeginRow/EndRow.
                columnB = columnA + 80

                ' The first argument is columnA, so this Push and the offsets derived from columnA
                ' move together when columnA changes.
                tempVar.Push(columnA, 150, True)
                ' The index is the slot the caller reads back, and the call order decides
                ' placement. Slot 10 is filled first here even though slots 1 to 9 come later.
                ' Reordering lines changes the layout without changing which slot holds which
                ' control.
                theButtons(10) = tempVar.BuildHeading(StringTable2.GetText(555556), 0, 0, 0)
                ' Slot 1 (multi-line box) and slot 5 (list) are where this case differs most from
                ' the other two. Case 301 fills slots 71, 72, 73, 5 and 7 with input boxes
                ' instead. Case 302 puts a multi-line box in slot 1 and a single-variable box in
                ' slot 5.
                theButtons(1) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(643932), StringTable2.GetText(539593), 1623, 3, 400, 0, 0, "", 0, 0)
                theButtons(5) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643957), 0, 1399, 1624, 300, 0, 0, "", 0, 0, 0)
                theButtons(17) = tempVar.BuildSubHeading(StringTable2.GetText(643996), 0, 0, 0, 0)
                theButtons(18) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644075), 2, 1404, 1737, 400, 0, 0, StringTable2.GetText(644098), 0, 0, 0)
                theButtons(19) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644125), StringTable2.GetText(28068), 1405, 1637, 0, 0, 0, "", 0, 0, 0)
                theButtons(13) = tempVar.BuildHeading(StringTable2.GetText(644146), 0, 0, 0)
                ' Combo 20 passes columnA, which is 135, as its column argument. The combo in the
                ' row right after it is offset from the same base by 200.
                theButtons(20) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644215), StringTable2.GetText(547988), 1406, 1630, 0, 0, columnA, "", 0, 0, 0)
                ' Here each BeginRow is followed by one control and then a EndRow. Keep
                ' these three together when moving or removing a control.
                tempVar.BeginRow()
                ' columnA + 200 = 135 + 200 = 335. The same expression built from columnB gives
                ' 345 in case 301 (145 + 200) and 365 in case 302 (165 + 200).
                theButtons(21) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20303), 1407, 1631, 0, columnA + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(55) = tempVar.BuildSubHeading(StringTable2.GetText(644252), 0, 0, 0, 0)
                ' Combos 15 and 16 share the first numeric id 1403 and the same second text id,
                ' and both use columnB. They differ only in the label text id and the second
                ' numeric id (1628 against 1629).
                theButtons(15) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644323), StringTable2.GetText(550403), 1403, 1628, 0, 0, columnB, "", 0, 0, 0)
                theButtons(16) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644380), StringTable2.GetText(550403), 1403, 1629, 0, 0, columnB, "", 0, 0, 0)
                theButtons(14) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644443), StringTable2.GetText(5600), 1402, 1627, 0, 0, columnB, "", 0, 0, 0)
                theButtons(6) = tempVar.BuildHeading(StringTable2.GetText(644512), 0, 0, 0)
                theButtons(9) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644595), 1, 1400, 1625, 150, 0, 0, StringTable2.GetText(644622), 0, 0, 0)
                theButtons(11) = tempVar.BuildSubHeading(StringTable2.GetText(644661), 0, 0, 0, 0)
                theButtons(12) = tempVar.BuildSubHeading(StringTable2.GetText(644696), 0, 0, 0, 0)
                theButtons(8) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(491459), StringTable2.GetText(644729), 1401, 1626, 400, 0, 0, "", 0, 0, 0)
                theButtons(2) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644778), StringTable2.GetText(552791), 1396, 1620, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' Slot 3 uses the same columnA + 200 = 335 as slot 21, so the two row combos share
                ' one offset. Editing only one of the expressions would put them at different
                ' offsets.
                theButtons(3) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20294), 1397, 1621, 0, columnA + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(4) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(492597), StringTable2.GetText(100855), 1398, 1622, 0, 0, 0, "", 0, 0, 0)

                ' Here Push is called with two arguments. Case 302 passes True as a third argument
                ' at the same point, and cases 300 and 301 leave it out.
                tempVar.Push(110, 110)
                theButtons(38) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                theButtons(37) = tempVar.BuildCheckBox(StringTable2.GetText(529888), 1, 1633, 0, "", 0, 0)
                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(644815), 1, 1634, 0, "", 0, 0)
                theButtons(23) = tempVar.BuildCheckBox(StringTable2.GetText(644878), 1, 1635, 0, "", 0, 0)
                theButtons(36) = tempVar.BuildHeading(StringTable2.GetText(552530), 0, 0, 0)
                ' Combo 40 passes 60 and 118. The label in the row below uses the literal 215,
                ' which equals columnB in this case but is not computed from it, so changing
                ' columnA moves the columnB combos but not this label.
                theButtons(40) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 1636, 60, 0, 118, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(39) = tempVar.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)
                tempVar.EndRow()
                tempVar.Push(140, 110)
                theButtons(45) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(46) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(30) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' Lists 31, 50, 35, 32, 33 and 34 share the numeric arguments 1607, 76 and 120 and
                ' differ in label id. Their third argument is 6, except list 50, which passes 0.
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644903), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(50) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644912), 0, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(35) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(557007), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(32) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643083), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(33) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644921), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(34) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                tempVar.Push(115, 110)
                ' NextLine sits between this Push and heading 44. Cases 301 and 302 repeat the
                ' same pair at the same point.
                tempVar.NextLine()
                theButtons(44) = tempVar.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                ' After NewTable, three check boxes share the id 108. The first two pass 1 and the
                ' last passes 0. The histogram built next is the first control after them in the
                ' same table.
                tempVar.NewTable()
                theButtons(47) = tempVar.BuildCheckBox(StringTable2.GetText(644946), 1, 108, 0, "", 0, 0)
                theButtons(51) = tempVar.BuildCheckBox(StringTable2.GetText(644999), 1, 108, 0, "", 0, 0)
                theButtons(52) = tempVar.BuildCheckBox(StringTable2.GetText(645052), 0, 108, 0, "", 0, 0)
                ' BuildHistogram receives the whole array and the companion index 25, and its
                ' result goes to slot 24. No assignment in this case writes slot 25 (nor 29 or 42
                ' for the later plots), so those slots are left to the builders or stay Nothing.
                theButtons(24) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, theButtons, 0)
                ' NewPage followed by BeginPanel(330) opens the next part of the plot block. The
                ' later BeginPanel(35) opens another panel without a NewPage before it.
                tempVar.NewPage()
                tempVar.BeginPanel(330)
                theButtons(48) = tempVar.BuildCheckBox(StringTable2.GetText(645111), 1, 108, 0, "", 0, 0)
                theButtons(53) = tempVar.BuildCheckBox(StringTable2.GetText(645178), 1, 108, 0, "", 0, 0)
                theButtons(54) = tempVar.BuildCheckBox(StringTable2.GetText(645245), 0, 108, 0, "", 0, 0)
                ' Same pattern as the histogram: slot 28 takes the builder's result and index 29
                ' is passed as its companion together with the array.
                theButtons(28) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, theButtons, 0, 0)

                tempVar.BeginPanel(35)
                theButtons(49) = tempVar.BuildCheckBox(StringTable2.GetText(645316), 1, 108, 0, "", 0, 0)

                ' The scatter builder gets companion index 42 and ends with the arguments 1, 1.
                ' The trend-line scatter plot in case 303 passes 0, 0 in the same positions.
                theButtons(41) = tempVar.BuildScatterPlot(Enums._PlotSubType.BoxCoxLambda, 42, theButtons, 0, 0, 1, 1)

                ' Both lists below pass 170 as their column argument. That literal equals this
                ' Push's first argument but is not tied to it, so the two must be changed together
                ' by hand.
                tempVar.Push(170, 250, True)
                theButtons(43) = tempVar.BuildHeading(StringTable2.GetText(645341), 0, 0, 0)
                theButtons(57) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645424), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(58) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645471), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(56) = tempVar.BuildHeading(StringTable2.GetText(645518), 0, 0, 0)
                ' Nine combos, slots 59 to 68 except 60, all share the second id 1632. Only the
                ' first id and text ids vary. Case 301 uses 1420, 1418 and 1419 for slots 59, 66
                ' and 67. Case 302 also moves slot 68 to 1421.
                theButtons(59) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645571), StringTable2.GetText(645624), 1410, 1632, 400, 0, 0, "", 0, 0, 0)
                theButtons(68) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645681), StringTable2.GetText(645734), 1417, 1632, 400, 0, 0, "", 0, 0, 0)
                theButtons(61) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645773), StringTable2.GetText(645800), 1409, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(66) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645825), StringTable2.GetText(645870), 1415, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(67) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645925), StringTable2.GetText(645970), 1416, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(62) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646037), StringTable2.GetText(539256), 1411, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(63) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646072), StringTable2.GetText(539210), 1412, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(64) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646109), StringTable2.GetText(539227), 1413, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(65) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646158), StringTable2.GetText(127550), 1414, 1632, 0, 0, 0, "", 0, 0, 0)
            ' Case 301 opens with a plot command in slot 70, before the heading in slot 10. It
            ' replaces the top input controls with boxes in slots 71, 72, 73, 5 and 7, and uses
            ' columnB = 145 and columnC = 225 where case 300 uses columnA and columnB.
            Case 301
                titleOfWizard = StringTable2.GetText(643829)
                numberOfButtons = 80
                ' The array again has 81 elements (0 to 80). The highest slot filled directly here
                ' is 73, from the third input box.
                ReDim theButtons(numberOfButtons)

                columnB = 145
                ' 145 + 80 = 225. This value goes to combos 15, 16 and 14, and columnB itself goes
                ' to the Push, combo 20 and the row offsets.
                columnC = columnB + 80
                tempVar.Push(columnB, 150, True)
                ' The plot command takes the numeric ids 1395 and 1616, a second text id, and the
                ' numbers 95 and 420. It is the only control built before the first heading in
                ' this case.
                theButtons(70) = tempVar.BuildPlotCommand(StringTable2.GetText(543325), 0, 1395, 1616, StringTable2.GetText(646195), 95, 420)
                theButtons(10) = tempVar.BuildHeading(StringTable2.GetText(555556), 0, 0, 0)
                ' Slots 71 and 73 are multi-line boxes and slots 72, 5 and 7 are single-variable
                ' boxes. Slots 5 and 7 pass the small ids 8 and 9, while the others use ids in the
                ' 1600s.
                theButtons(71) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 1618, 3, 420, 0, 0, "", 0, 0)
                theButtons(72) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(539697), StringTable2.GetText(539774), 1619, 200, 0, 0, "", 0, 0, 0)
                theButtons(73) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(543369), 1617, 3, 420, 0, 0, "", 0, 0)
                theButtons(5) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(548270), StringTable2.GetText(539774), 8, 200, 0, 0, "", 0, 0, 0)
                theButtons(7) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(548305), StringTable2.GetText(539774), 9, 200, 0, 0, "", 0, 0, 0)
                theButtons(17) = tempVar.BuildSubHeading(StringTable2.GetText(643996), 0, 0, 0, 0)
                theButtons(18) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644075), 2, 1404, 1737, 400, 0, 0, StringTable2.GetText(644098), 0, 0, 0)
                theButtons(19) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644125), StringTable2.GetText(28068), 1405, 1637, 0, 0, 0, "", 0, 0, 0)
                theButtons(13) = tempVar.BuildHeading(StringTable2.GetText(644146), 0, 0, 0)
                theButtons(20) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644215), StringTable2.GetText(547988), 1406, 1630, 0, 0, columnB, "", 0, 0, 0)
                tempVar.BeginRow()
                ' columnB + 200 = 145 + 200 = 345 places this row combo. Slot 3 below uses the
                ' same expression.
                theButtons(21) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20303), 1407, 1631, 0, columnB + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(55) = tempVar.BuildSubHeading(StringTable2.GetText(644252), 0, 0, 0, 0)
                ' columnC = 225 is used by these three combos. In case 302 columnC comes out at
                ' the same 225, but through 165 + 60.
                theButtons(15) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644323), StringTable2.GetText(550403), 1403, 1628, 0, 0, columnC, "", 0, 0, 0)
                theButtons(16) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644380), StringTable2.GetText(550403), 1403, 1629, 0, 0, columnC, "", 0, 0, 0)
                theButtons(14) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644443), StringTable2.GetText(5600), 1402, 1627, 0, 0, columnC, "", 0, 0, 0)
                theButtons(6) = tempVar.BuildHeading(StringTable2.GetText(644512), 0, 0, 0)
                theButtons(9) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644595), 1, 1400, 1625, 150, 0, 0, StringTable2.GetText(644622), 0, 0, 0)
                theButtons(11) = tempVar.BuildSubHeading(StringTable2.GetText(644661), 0, 0, 0, 0)
                theButtons(12) = tempVar.BuildSubHeading(StringTable2.GetText(644696), 0, 0, 0, 0)
                theButtons(8) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(491459), StringTable2.GetText(644729), 1401, 1626, 400, 0, 0, "", 0, 0, 0)
                theButtons(2) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644778), StringTable2.GetText(552791), 1396, 1620, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(3) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20294), 1397, 1621, 0, columnB + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(4) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(492597), StringTable2.GetText(100855), 1398, 1622, 0, 0, 0, "", 0, 0, 0)

                ' This Push has no third argument, matching case 300 and not case 302.
                tempVar.Push(110, 110)
                theButtons(38) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                theButtons(37) = tempVar.BuildCheckBox(StringTable2.GetText(529888), 1, 1633, 0, "", 0, 0)
                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(644815), 1, 1634, 0, "", 0, 0)
                theButtons(23) = tempVar.BuildCheckBox(StringTable2.GetText(644878), 1, 1635, 0, "", 0, 0)
                theButtons(36) = tempVar.BuildHeading(StringTable2.GetText(552530), 0, 0, 0)
                theButtons(40) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 1636, 60, 0, 118, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(39) = tempVar.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)
                tempVar.EndRow()
                tempVar.Push(140, 110)
                theButtons(45) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(46) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(30) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644903), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(50) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644912), 0, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(35) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(557007), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(32) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643083), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(33) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644921), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(34) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                tempVar.Push(115, 110)
                tempVar.NextLine()
                theButtons(44) = tempVar.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                ' From NewTable through the scatter plot, the controls, slot numbers and numeric
                ' arguments match case 300 exactly.
                tempVar.NewTable()
                theButtons(47) = tempVar.BuildCheckBox(StringTable2.GetText(644946), 1, 108, 0, "", 0, 0)
                theButtons(51) = tempVar.BuildCheckBox(StringTable2.GetText(644999), 1, 108, 0, "", 0, 0)
                theButtons(52) = tempVar.BuildCheckBox(StringTable2.GetText(645052), 0, 108, 0, "", 0, 0)
                theButtons(24) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, theButtons, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(330)
                theButtons(48) = tempVar.BuildCheckBox(StringTable2.GetText(645111), 1, 108, 0, "", 0, 0)
                theButtons(53) = tempVar.BuildCheckBox(StringTable2.GetText(645178), 1, 108, 0, "", 0, 0)
                theButtons(54) = tempVar.BuildCheckBox(StringTable2.GetText(645245), 0, 108, 0, "", 0, 0)
                theButtons(28) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, theButtons, 0, 0)

                tempVar.BeginPanel(35)
                theButtons(49) = tempVar.BuildCheckBox(StringTable2.GetText(645316), 1, 108, 0, "", 0, 0)

                theButtons(41) = tempVar.BuildScatterPlot(Enums._PlotSubType.BoxCoxLambda, 42, theButtons, 0, 0, 1, 1)

                tempVar.Push(170, 250, True)
                theButtons(43) = tempVar.BuildHeading(StringTable2.GetText(645341), 0, 0, 0)
                theButtons(57) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645424), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(58) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645471), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(56) = tempVar.BuildHeading(StringTable2.GetText(645518), 0, 0, 0)
                ' These combo ids differ from case 300: slot 59 uses 1420 with new text ids, and
                ' slots 66 and 67 use 1418 and 1419. Slot 68 keeps 1417 but takes a new label id.
                theButtons(59) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646268), StringTable2.GetText(646321), 1420, 1632, 400, 0, 0, "", 0, 0, 0)
                theButtons(68) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646370), StringTable2.GetText(645734), 1417, 1632, 400, 0, 0, "", 0, 0, 0)
                theButtons(61) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645773), StringTable2.GetText(645800), 1409, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(66) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646423), StringTable2.GetText(646468), 1418, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(67) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646515), StringTable2.GetText(646560), 1419, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(62) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646037), StringTable2.GetText(539256), 1411, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(63) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646072), StringTable2.GetText(539210), 1412, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(64) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646109), StringTable2.GetText(539227), 1413, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(65) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646158), StringTable2.GetText(127550), 1414, 1632, 0, 0, 0, "", 0, 0, 0)
            ' Case 302 follows case 301's column scheme without the plot command. It puts a
            ' multi-line box in slot 1 and a single-variable box in slot 5, with columnB = 165 and
            ' columnC = 225.
            Case 302
                titleOfWizard = StringTable2.GetText(643829)
                numberOfButtons = 80
                ReDim theButtons(numberOfButtons)

                columnB = 165
                ' 165 + 60 = 225. The step here is 60, not the 80 used in case 301.
                columnC = columnB + 60
                tempVar.Push(columnB, 150, True)
                theButtons(10) = tempVar.BuildHeading(StringTable2.GetText(555556), 0, 0, 0)
                ' This multi-line box passes 222, 0 and 390, where case 300 passes 1623, 3 and 400
                ' in the same positions.
                theButtons(1) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(600123), StringTable2.GetText(539593), 222, 0, 390, 0, 0, "", 0, 0)
                theButtons(5) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(600174), StringTable2.GetText(539774), 1567, 200, 0, 0, "", 0, 0, 0)
                theButtons(17) = tempVar.BuildSubHeading(StringTable2.GetText(643996), 0, 0, 0, 0)
                theButtons(18) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644075), 2, 1404, 1737, 400, 0, 0, StringTable2.GetText(644098), 0, 0, 0)
                theButtons(19) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644125), StringTable2.GetText(28068), 1405, 1637, 0, 0, 0, "", 0, 0, 0)
                theButtons(13) = tempVar.BuildHeading(StringTable2.GetText(644146), 0, 0, 0)
                theButtons(20) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644215), StringTable2.GetText(547988), 1406, 1630, 0, 0, columnB, "", 0, 0, 0)
                tempVar.BeginRow()
                ' columnB + 200 = 165 + 200 = 365 for this row combo and for slot 3 below.
                theButtons(21) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20303), 1407, 1631, 0, columnB + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(55) = tempVar.BuildSubHeading(StringTable2.GetText(644252), 0, 0, 0, 0)
                theButtons(15) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644323), StringTable2.GetText(550403), 1403, 1628, 0, 0, columnC, "", 0, 0, 0)
                theButtons(16) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644380), StringTable2.GetText(550403), 1403, 1629, 0, 0, columnC, "", 0, 0, 0)
                theButtons(14) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644443), StringTable2.GetText(5600), 1402, 1627, 0, 0, columnC, "", 0, 0, 0)
                theButtons(6) = tempVar.BuildHeading(StringTable2.GetText(644512), 0, 0, 0)
                theButtons(9) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644595), 1, 1400, 1625, 150, 0, 0, StringTable2.GetText(644622), 0, 0, 0)
                theButtons(11) = tempVar.BuildSubHeading(StringTable2.GetText(644661), 0, 0, 0, 0)
                theButtons(12) = tempVar.BuildSubHeading(StringTable2.GetText(644696), 0, 0, 0, 0)
                theButtons(8) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(491459), StringTable2.GetText(644729), 1401, 1626, 400, 0, 0, "", 0, 0, 0)
                theButtons(2) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(644778), StringTable2.GetText(552791), 1396, 1620, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(3) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(295723), StringTable2.GetText(20294), 1397, 1621, 0, columnB + 200, 30, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(4) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(492597), StringTable2.GetText(100855), 1398, 1622, 0, 0, 0, "", 0, 0, 0)

                ' Unlike cases 300 and 301, this Push passes True as its third argument.
                tempVar.Push(110, 110, True)
                theButtons(38) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                theButtons(37) = tempVar.BuildCheckBox(StringTable2.GetText(529888), 1, 1633, 0, "", 0, 0)
                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(644815), 1, 1634, 0, "", 0, 0)
                theButtons(23) = tempVar.BuildCheckBox(StringTable2.GetText(644878), 1, 1635, 0, "", 0, 0)
                theButtons(36) = tempVar.BuildHeading(StringTable2.GetText(552530), 0, 0, 0)
                theButtons(40) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 1636, 60, 0, 118, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(39) = tempVar.BuildLabel(StringTable2.GetText(29083), 215, 0, 0, 0)
                tempVar.EndRow()
                tempVar.Push(140, 110)
                theButtons(45) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(46) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(30) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644903), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(50) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644912), 0, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(35) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(557007), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(32) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643083), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(33) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644921), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(34) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                tempVar.Push(115, 110)
                tempVar.NextLine()
                theButtons(44) = tempVar.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)

                tempVar.NewTable()
                theButtons(47) = tempVar.BuildCheckBox(StringTable2.GetText(644946), 1, 108, 0, "", 0, 0)
                theButtons(51) = tempVar.BuildCheckBox(StringTable2.GetText(644999), 1, 108, 0, "", 0, 0)
                theButtons(52) = tempVar.BuildCheckBox(StringTable2.GetText(645052), 0, 108, 0, "", 0, 0)
                theButtons(24) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, theButtons, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(330)
                theButtons(48) = tempVar.BuildCheckBox(StringTable2.GetText(645111), 1, 108, 0, "", 0, 0)
                theButtons(53) = tempVar.BuildCheckBox(StringTable2.GetText(645178), 1, 108, 0, "", 0, 0)
                theButtons(54) = tempVar.BuildCheckBox(StringTable2.GetText(645245), 0, 108, 0, "", 0, 0)
                theButtons(28) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, theButtons, 0, 0)

                tempVar.BeginPanel(35)
                ' Check box 49 uses its own label id here. Cases 300 and 301 share a different
                ' one.
                theButtons(49) = tempVar.BuildCheckBox(StringTable2.GetText(646619), 1, 108, 0, "", 0, 0)

                theButtons(41) = tempVar.BuildScatterPlot(Enums._PlotSubType.BoxCoxLambda, 42, theButtons, 0, 0, 1, 1)

                tempVar.Push(170, 250, True)
                theButtons(43) = tempVar.BuildHeading(StringTable2.GetText(645341), 0, 0, 0)
                theButtons(57) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645424), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(58) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(645471), 4, 1607, 76, 120, 0, 170, "", 0, 0, 0)
                theButtons(56) = tempVar.BuildHeading(StringTable2.GetText(645518), 0, 0, 0)
                theButtons(59) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646268), StringTable2.GetText(646321), 1420, 1632, 400, 0, 0, "", 0, 0, 0)
                ' Slot 68 uses 1421 here, against 1417 in cases 300 and 301, and gets its own
                ' second text id.
                theButtons(68) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646370), StringTable2.GetText(646644), 1421, 1632, 400, 0, 0, "", 0, 0, 0)
                theButtons(61) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(645773), StringTable2.GetText(645800), 1409, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(66) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646423), StringTable2.GetText(646703), 1418, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(67) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646515), StringTable2.GetText(646764), 1419, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(62) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646037), StringTable2.GetText(539256), 1411, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(63) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646072), StringTable2.GetText(539210), 1412, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(64) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646109), StringTable2.GetText(539227), 1413, 1632, 0, 0, 0, "", 0, 0, 0)
                theButtons(65) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(646158), StringTable2.GetText(127550), 1414, 1632, 0, 0, 0, "", 0, 0, 0)
            ' Case 303 has a different shape: a plot command and five input boxes, a block of
            ' check boxes and combos, lists, then a trend-line scatter plot, a histogram, a
            ' probability plot and a box plot line.
            Case 303
                titleOfWizard = StringTable2.GetText(548061)
                numberOfButtons = 156
                ' 156 slots give indices 0 to 156. Slot 156, the upper bound, is filled by a list
                ' in the block below.
                ReDim theButtons(numberOfButtons)

                tempVar.Push(150, 220, True)
                ' The plot command goes to slot 122, before the heading in slot 81. It passes 95
                ' and 400 where case 301 passes 95 and 420.
                theButtons(122) = tempVar.BuildPlotCommand(StringTable2.GetText(543325), 0, 1423, 1638, StringTable2.GetText(548138), 95, 400)
                theButtons(81) = tempVar.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' The multi-line box in slot 63 passes 2 where the other multi-line boxes in cases
                ' 300 to 302 pass 3 or 0. Boxes 123 and 124 pass 190 as column, and the multi-line
                ' box in slot 125 passes 140.
                theButtons(63) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(646829), StringTable2.GetText(539593), 1642, 2, 320, 0, 0, "", 0, 0)
                theButtons(126) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(646876), StringTable2.GetText(539774), 1643, 0, 0, 0, "", 0, 0, 0)
                theButtons(123) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(646909), StringTable2.GetText(539774), 1640, 0, 0, 190, "", 0, 0, 0)
                theButtons(124) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(646968), StringTable2.GetText(539774), 1641, 0, 0, 190, "", 0, 0, 0)
                theButtons(125) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(647027), StringTable2.GetText(543369), 1639, 3, 320, 0, 140, "", 0, 0)

                tempVar.Push(115, 110, True)
                theButtons(82) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' Check boxes 128, 127 and 131 share id 1644. Slots 128 and 131 pass an extra text
                ' id in the string position, and 127 passes an empty string there.
                theButtons(128) = tempVar.BuildCheckBox(StringTable2.GetText(647070), 1, 1644, 0, StringTable2.GetText(647151), 0, 0)
                theButtons(127) = tempVar.BuildCheckBox(StringTable2.GetText(647162), 1, 1644, 0, "", 0, 0)
                theButtons(131) = tempVar.BuildCheckBox(StringTable2.GetText(647285), 1, 1644, 0, StringTable2.GetText(549755), 0, 0)
                theButtons(134) = tempVar.BuildHeading(StringTable2.GetText(647384), 0, 0, 0)
                ' Combo 142 and the label in the row after it (at 257) form a pair, as combo 40
                ' and its label at 215 do in cases 300 to 302. Here the combo passes 90 and 130.
                theButtons(142) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 1645, 90, 0, 130, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(143) = tempVar.BuildLabel(StringTable2.GetText(29083), 257, 0, 0, 0)
                tempVar.EndRow()
                ' Combos 70 and 149 share the first id 9 and the same second text id. They differ
                ' in label and in the second numeric id (1646 against 54).
                theButtons(70) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(540418), StringTable2.GetText(540441), 9, 1646, 90, 0, 130, "", 0, 0, 0)
                theButtons(149) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(549768), StringTable2.GetText(540441), 9, 54, 90, 0, 130, "", 0, 0, 0)
                tempVar.Push(150, 110)
                theButtons(84) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(72) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(73) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                theButtons(150) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' The six lists share 1607, 76 and 120. Their third arguments are 6, 0, 0, 6, 6
                ' and 5 in call order, so each list carries its own value.
                theButtons(155) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(647439), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(151) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(647466), 0, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(152) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(643083), 0, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(156) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(644921), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(153) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(572645), 6, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                theButtons(154) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 5, 1607, 76, 120, 0, 0, "", 0, 0, 0)
                tempVar.Push(115, 110)
                theButtons(83) = tempVar.BuildHeading(StringTable2.GetText(647511), 0, 0, 0)

                ' Check box 136 uses id 226, unlike the 108 used by the other plot check boxes in
                ' this case. The scatter plot after it passes 0 in all four trailing positions.
                theButtons(136) = tempVar.BuildCheckBox(StringTable2.GetText(588731), 1, 226, 0, "", 0, 0)
                theButtons(137) = tempVar.BuildScatterPlot(Enums._PlotSubType.OneGroupTrendLine, 138, theButtons, 0, 0, 0, 0)
                theButtons(139) = tempVar.BuildHeading(StringTable2.GetText(647550), 0, 0, 0)
                ' The NewTable here starts the histogram, probability plot and box plot run. Each
                ' later part opens with NewPage and a BeginPanel whose argument grows, 230 then
                ' 440.
                tempVar.NewTable()
                theButtons(76) = tempVar.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                theButtons(24) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, theButtons, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(230)
                theButtons(77) = tempVar.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                ' This probability plot uses the ManyGroups subtype, where cases 300 to 302 use
                ' FromProcedure. Its companion index is 29.
                theButtons(28) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.ManyGroups, 29, theButtons, 0, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(440)
                theButtons(78) = tempVar.BuildCheckBox(StringTable2.GetText(38951), 1, 108, 0, "", 0, 0)
                ' FormatButtonLine writes its result to slot 35 and receives companion index 36
                ' and the array, plus seven trailing numbers.
                theButtons(35) = tempVar.FormatButtonLine(Enums._ButtonType.ButtonBoxPlot1_61, 36, theButtons, 0, 0, 0, 1, 1, 0, 0, 0)

            ' Case 304 is the only case here with no plot builders. It fills an 81-slot page with
            ' lists, combos, a table of eight combo pairs, output boxes and a free text box.
            Case 304
                titleOfWizard = StringTable2.GetText(647603)
                numberOfButtons = 81
                ' 81 slots give indices 0 to 81. The highest slot written directly is 63.
                ReDim theButtons(numberOfButtons)

                tempVar.Push(166, 130, True)
                theButtons(56) = tempVar.BuildHeading(StringTable2.GetText(647654), 0, 0, 0)
                ' FormatRange wraps a looked-up text together with an empty second argument, and
                ' the result is passed as the string argument of list 21. str is reassigned before
                ' list 1 and check box 19, so each control receives its own formatted text.
                str = tempVar.FormatRange(StringTable2.GetText(647701), "")
                theButtons(21) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(647863), 3, 1507, 2217, 380, 0, 0, str, 0, 0, 0)
                theButtons(57) = tempVar.BuildSubHeading(StringTable2.GetText(647912), 0, 0, 0, 0)
                ' These five combos use consecutive first ids 1508 to 1512 and second ids 2218 to
                ' 2222. Their last numeric arguments are 75, 205, 120, 60 and 60.
                theButtons(27) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(647953), StringTable2.GetText(647974), 1508, 2218, 0, 0, 75, "", 0, 0, 0)
                theButtons(23) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(647983), StringTable2.GetText(648044), 1509, 2219, 0, 0, 205, "", 0, 0, 0)
                theButtons(26) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(648051), StringTable2.GetText(20303), 1510, 2220, 0, 0, 120, "", 0, 0, 0)
                theButtons(24) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(648086), StringTable2.GetText(5584), 1511, 2221, 0, 0, 60, "", 0, 0, 0)
                theButtons(25) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(648103), StringTable2.GetText(28068), 1512, 2222, 0, 0, 60, "", 0, 0, 0)
                theButtons(44) = tempVar.BuildSubHeading(StringTable2.GetText(407860), 0, 0, 0, 0)

                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(648120), 1, 2301, 0, "", 0, 0)
                theButtons(28) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(648320), StringTable2.GetText(5977), 1513, 2223, 0, 0, 195, "", 0, 0, 0)
                theButtons(54) = tempVar.BuildHeading(StringTable2.GetText(648379), 0, 0, 0)
                str = tempVar.FormatRange(StringTable2.GetText(648416), "")
                theButtons(1) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(43238), 0, 1514, 2224, 60, 0, 125, str, 0, 0, 0)
                theButtons(55) = tempVar.BuildSubHeading(StringTable2.GetText(648664), 0, 0, 0, 0)
                str = tempVar.FormatRange(StringTable2.GetText(648735), "")
                ' Check box 19 takes the third formatted text. The combo in the row after it
                ' passes 100, 265 and 115.
                theButtons(19) = tempVar.BuildCheckBox(StringTable2.GetText(648788), 1, 2225, 0, str, 0, 0)
                tempVar.BeginRow()
                theButtons(20) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(648841), StringTable2.GetText(20309), 1515, 2226, 100, 265, 115, "", 0, 0, 0)
                tempVar.EndRow()
                ' Label title 40 stands alone. The next row holds two label titles at 100 and 320,
                ' built right before SetColumnWidths and the eight combo pairs.
                theButtons(40) = tempVar.BuildLabelTitle(StringTable2.GetText(648876), 0, 0, 0, 0)
                tempVar.BeginRow()
                theButtons(41) = tempVar.BuildLabelTitle(StringTable2.GetText(31435), 100, 0, 0, 0)
                theButtons(42) = tempVar.BuildLabelTitle(StringTable2.GetText(64366), 320, 0, 0, 0)
                tempVar.EndRow()
                ' SetColumnWidths(58, 200) comes before the first pair, so all eight pairs are
                ' built after these widths are set.
                tempVar.SetColumnWidths(58, 200)
                ' Slots 3 to 18 form eight rows. Each odd slot is a labelled combo with ids 1516
                ' and 2227. The following even slot is an unlabelled combo with ids 1517 and 2228,
                ' placed between BeginRow and EndRow. Adding a row means taking two
                ' consecutive slots.
                theButtons(3) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(28068), StringTable2.GetText(2624), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' All eight unlabelled combos pass the same text id and the same 100, 322, 1.
                ' Changing the placement of one row means editing all eight to keep them aligned.
                theButtons(4) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(5) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(20294), StringTable2.GetText(2604), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(6) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(7) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(20300), StringTable2.GetText(2584), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(8) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(9) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(28071), StringTable2.GetText(2547), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(10) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(11) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(20303), StringTable2.GetText(276859), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(12) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(13) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(28074), StringTable2.GetText(171800), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(14) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(15) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(28077), StringTable2.GetText(171794), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(16) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(17) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(20306), StringTable2.GetText(513505), 1516, 2227, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(18) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(20309), 1517, 2228, 100, 322, 1, "", 0, 0, 0)
                tempVar.EndRow()
                ' This Push follows the last EndRow, so the table of pairs is closed
                ' before the output block starts.
                tempVar.Push(186, 200)
                theButtons(62) = tempVar.BuildHeading(StringTable2.GetText(559492), 0, 0, 0)
                ' Check box 34 passes 0 and an extra text id. The two output boxes that follow use
                ' TextBoxSingleVarOutput_49 with consecutive ids 2230 and 2231.
                theButtons(34) = tempVar.BuildCheckBox(StringTable2.GetText(648885), 0, 2229, 0, StringTable2.GetText(648934), 0, 0)
                theButtons(35) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(648953), StringTable2.GetText(539774), 2230, 0, 0, 0, "", 0, 0, 0)
                theButtons(36) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(648998), StringTable2.GetText(539774), 2231, 0, 0, 0, "", 0, 0, 0)
                ' Push(120, 120) starts the last block. Its three check boxes use consecutive ids
                ' 2232, 2233 and 2234.
                tempVar.Push(120, 120)
                theButtons(58) = tempVar.BuildHeading(StringTable2.GetText(649053), 0, 0, 0)
                theButtons(29) = tempVar.BuildCheckBox(StringTable2.GetText(649110), 1, 2232, 0, "", 0, 0)
                theButtons(63) = tempVar.BuildCheckBox(StringTable2.GetText(649135), 1, 2233, 0, "", 0, 0)
                theButtons(30) = tempVar.BuildCheckBox(StringTable2.GetText(649166), 1, 2234, 0, "", 0, 0)
                theButtons(59) = tempVar.BuildHeading(StringTable2.GetText(649213), 0, 0, 0)
                theButtons(32) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(649252), "", 1518, 2235, 160, 0, 0, "", 0, 0, 0)
                theButtons(60) = tempVar.BuildHeading(StringTable2.GetText(649289), 0, 0, 0)
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(649358), 1, 234, 1518, 60, 0, 0, "", 0, 0, 0)
                theButtons(61) = tempVar.BuildHeading(StringTable2.GetText(649383), 0, 0, 0)
                ' BuildTextBox takes one more trailing argument than BuildCombo. Here it passes an
                ' empty hint and 420.
                theButtons(33) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(591832), "", 1034, 0, 420, 0, 0, "", 0, 0, 0, 0)

            ' Case 305 builds a plot command and input boxes, three groups of four indented check
            ' boxes placed with column2, lists, and a bar chart line.
            Case 305
                titleOfWizard = StringTable2.GetText(548061)
                numberOfButtons = 151
                ' 151 slots give indices 0 to 151. The highest slot written directly is 145.
                ReDim theButtons(numberOfButtons)

                ' The plot command in slot 92 comes before the heading in slot 127. It passes 95
                ' and 420, like case 301.
                tempVar.Push(150, 200, True)
                theButtons(92) = tempVar.BuildPlotCommand(StringTable2.GetText(543325), 0, 1520, 2236, StringTable2.GetText(649408), 95, 420)
                theButtons(127) = tempVar.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                theButtons(95) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(542842), StringTable2.GetText(543369), 2237, 3, 390, 0, 180, "", 0, 0)
                theButtons(22) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553884), StringTable2.GetText(539869), 140, 200, 0, 180, "", 0, 0, 0)
                theButtons(6) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(539550), StringTable2.GetText(539593), 2238, 3, 390, 0, 0, "", 0, 0)
                theButtons(7) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(574060), StringTable2.GetText(539774), 2239, 180, 0, 0, "", 0, 0, 0)
                theButtons(1) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(587786), StringTable2.GetText(539774), 2240, 180, 0, 0, "", 0, 0, 0)

                tempVar.Push(120, 110, True)
                theButtons(138) = tempVar.BuildHeading(StringTable2.GetText(599381), 0, 0, 0)
                theButtons(61) = tempVar.BuildCheckBox(StringTable2.GetText(581994), 1, 2241, 0, "", 0, 0)
                theButtons(145) = tempVar.BuildHeading(StringTable2.GetText(649443), 0, 0, 0)
                ' space sets the gap for the three spacers placed before each group of four check
                ' boxes. The spacer before check box 74 uses a literal 10 instead.
                Dim space As Integer = 5
                ' The FormatRange text is built inline as the string argument of check box 64.
                theButtons(64) = tempVar.BuildCheckBox(StringTable2.GetText(612820), 1, 2242, 0, tempVar.FormatRange(StringTable2.GetText(649498), ""), 0, 0)
                ' column2 reads tempVar.Position at this point, after the Push with 120 and check
                ' box 64. With a Position of 120, column2 would be 147. It is computed once and
                ' reused by all three groups of four check boxes, so later Push calls do not
                ' change it.
                Dim column2 As Integer = tempVar.Position + 27
                Dim column3 As Integer = column2 + 180
                Dim column4 As Integer = column3 + 135
                Dim column5 As Integer = column4 + 150
                ' Spacers take slots of their own: 101, 102 and 103 hold the results of
                ' FormatVertSpacer(space).
                theButtons(101) = tempVar.FormatVertSpacer(space)
                ' The four check boxes share id 174 and column2. The first two pass 1 and the last
                ' two pass 0. The next two groups reuse the same four label ids with ids 162 and
                ' 184.
                theButtons(66) = tempVar.BuildCheckBox(StringTable2.GetText(471900), 1, 174, column2, "", 0, 0)
                theButtons(67) = tempVar.BuildCheckBox(StringTable2.GetText(649565), 1, 174, column2, "", 0, 0)
                theButtons(68) = tempVar.BuildCheckBox(StringTable2.GetText(649616), 0, 174, column2, "", 0, 0)
                theButtons(69) = tempVar.BuildCheckBox(StringTable2.GetText(649673), 0, 174, column2, "", 0, 0)

                theButtons(104) = tempVar.FormatVertSpacer(10)
                theButtons(74) = tempVar.BuildCheckBox(StringTable2.GetText(612379), 0, 2243, 0, tempVar.FormatRange(StringTable2.GetText(649724), ""), 0, 0)
                theButtons(102) = tempVar.FormatVertSpacer(space)
                ' Second group of four, same labels and column2, id 162. Its heading check box 74
                ' passes 0, where check box 64 passes 1.
                theButtons(52) = tempVar.BuildCheckBox(StringTable2.GetText(471900), 1, 162, column2, "", 0, 0)
                theButtons(53) = tempVar.BuildCheckBox(StringTable2.GetText(649565), 1, 162, column2, "", 0, 0)
                theButtons(54) = tempVar.BuildCheckBox(StringTable2.GetText(649616), 0, 162, column2, "", 0, 0)
                theButtons(55) = tempVar.BuildCheckBox(StringTable2.GetText(649673), 0, 162, column2, "", 0, 0)

                theButtons(144) = tempVar.BuildHeading(StringTable2.GetText(549133), 0, 0, 0)
                theButtons(63) = tempVar.BuildCheckBox(StringTable2.GetText(409363), 1, 2244, 0, "", 0, 0)
                theButtons(62) = tempVar.BuildCheckBox(StringTable2.GetText(649783), 1, 2245, 0, "", 0, 0)
                theButtons(65) = tempVar.BuildCheckBox(StringTable2.GetText(649910), 1, 2246, 0, "", 0, 0)
                theButtons(105) = tempVar.BuildSubHeading(StringTable2.GetText(649997), 0, 0, 0, 0)

                ' Combo 4 passes 51 and 52 as ids with 90 and 50.
                theButtons(4) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 51, 52, 90, 0, 50, "", 0, 0, 0)
                ' This Push with True starts the lists section. The label title 38 below reads
                ' tempVar.Position and tempVar.Adjustment after it.
                tempVar.Push(135, 120, True)
                theButtons(135) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(30) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                theButtons(136) = tempVar.BuildHeading(StringTable2.GetText(614374), 0, 0, 0)
                theButtons(33) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(614407), 1, 91, 175, 0, 0, 0, "", 0, 0, 0)
                theButtons(34) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(614450), 1, 1504, 176, 225, 0, 0, StringTable2.GetText(614479), 0, 0, 0)
                ' The label is placed at Position + Adjustment - 3. For example, Position 135 and
                ' Adjustment 120 would give 135 + 120 - 3 = 252. The unlabelled combo 39 follows
                ' it.
                theButtons(38) = tempVar.BuildLabelTitle(StringTable2.GetText(614514), tempVar.Position + tempVar.Adjustment - 3, 0, 0, 0)
                theButtons(39) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(28068), 1505, 177, 300, 0, 0, "", 0, 0, 0)
                theButtons(35) = tempVar.BuildCheckBox(StringTable2.GetText(614589), 1, 178, 0, "", 0, 0)
                theButtons(137) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' NewTable starts the table that holds list 45, the row check box 43, and lists 47
                ' and 49.
                tempVar.NewTable()
                theButtons(45) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(596229), 4, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' The check box passes 300 as its column, between the BeginRow and
                ' EndRow around it.
                theButtons(43) = tempVar.BuildCheckBox(StringTable2.GetText(614660), 1, 483, 300, "", 0, 0)
                tempVar.EndRow()
                ' Lists 47 and 49 share 1607 and 190, with third arguments 6 and 7.
                theButtons(47) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 6, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(49) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544457), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                ' Push(165, 80, True) does not update column2, which was fixed earlier from the
                ' Position read at that time.
                tempVar.Push(165, 80, True)
                theButtons(88) = tempVar.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                theButtons(29) = tempVar.BuildCheckBox(StringTable2.GetText(614929), 1, 2247, 0, tempVar.FormatRange(StringTable2.GetText(650076), ""), 0, 0)
                theButtons(103) = tempVar.FormatVertSpacer(space)
                tempVar.NewTable()
                ' Third group of four, id 184. These check boxes still use column2 from before the
                ' last two Push calls, so all three groups line up on the same column.
                theButtons(76) = tempVar.BuildCheckBox(StringTable2.GetText(471900), 1, 184, column2, "", 0, 0)
                theButtons(77) = tempVar.BuildCheckBox(StringTable2.GetText(649565), 1, 184, column2, "", 0, 0)
                theButtons(78) = tempVar.BuildCheckBox(StringTable2.GetText(649616), 0, 184, column2, "", 0, 0)
                theButtons(79) = tempVar.BuildCheckBox(StringTable2.GetText(649673), 0, 184, column2, "", 0, 0)

                theButtons(86) = tempVar.BuildSubHeading(StringTable2.GetText(554056), 0, 0, 0, 0)
                ' The bar chart line goes to slot 84 with companion index 85. The subheading 86
                ' before it is not the companion.
                theButtons(84) = tempVar.FormatButtonLine(Enums._ButtonType.ButtonBarChart2_72, 85, theButtons, 0, 0, 0, 1, 1, 0, 0, 0)
            ' Case 306 builds two variable boxes, each followed by a list in a row, a table of two
            ' identical combo-and-list rows, options split across two pages, lists, plots, and
            ' four output boxes.
            Case 306
                titleOfWizard = StringTable2.GetText(623327)
                numberOfButtons = 158
                ' 158 slots give indices 0 to 158. Slot 158, the upper bound, is filled by the
                ' last combo of the second table row.
                ReDim theButtons(numberOfButtons)

                tempVar.Push(175, 200, True)
                ' wid = 474 is passed to label title 149 and to both row lists as their column.
                ' hgt = 110 goes to the same lists. Both are reassigned before the table below.
                Dim wid As Integer = 474
                Dim hgt As Integer = 110
                theButtons(109) = tempVar.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                theButtons(149) = tempVar.BuildLabelTitle(StringTable2.GetText(550160), wid, 0, 0, 0)
                theButtons(1) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650111), StringTable2.GetText(539774), 1898, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' Each row list passes hgt and wid as 110 and 474, with 2 after them. The list in
                ' slot 4 repeats this call with the same arguments.
                theButtons(2) = tempVar.BuildList(Enums._ButtonType.List_1, "", 5, 143, 538, hgt, wid, 2, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(3) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650148), StringTable2.GetText(539774), 1899, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(4) = tempVar.BuildList(Enums._ButtonType.List_1, "", 5, 143, 538, hgt, wid, 2, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(95) = tempVar.FormatVertSpacer(10)
                theButtons(91) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(542257), StringTable2.GetText(539869), 140, 0, 0, 0, "", 0, 0, 0)
                theButtons(92) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(576110), StringTable2.GetText(539869), 1808, 0, 0, 0, "", 0, 0, 0)
                theButtons(107) = tempVar.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)
                theButtons(96) = tempVar.BuildLabelTitle(StringTable2.GetText(650203), 0, 0, 0, 0)
                theButtons(6) = tempVar.BuildCheckBox(StringTable2.GetText(550357), 0, 543, 0, "", 0, 0)
                theButtons(110) = tempVar.BuildHeading(StringTable2.GetText(552070), 0, 0, 0)
                tempVar.NewTable()
                Dim column1 As Integer = 125
                ' hgt becomes 70 and is passed as the second argument of SetColumnWidths, giving
                ' SetColumnWidths(2, 70).
                hgt = 70
                wid = 160
                tempVar.SetColumnWidths(2, hgt)
                theButtons(32) = tempVar.BuildLabelTitle(StringTable2.GetText(172198), 0, 0, 0, 0)
                tempVar.BeginRow()
                ' row1 = 90 is passed by every control in both table rows.
                Dim row1 As Integer = 90
                Dim column2 As Integer = 115
                ' column2 = 115, column3 = 115 + 105 = 220, column4 = 220 + 138 = 358, column5 =
                ' 358 + 145 = 503. Label title 31 is placed at column2 = 115.
                Dim column3 As Integer = column2 + 105
                Dim column4 As Integer = column3 + 138
                Dim column5 As Integer = column4 + 145
                theButtons(31) = tempVar.BuildLabelTitle(StringTable2.GetText(552124), column2, 0, 0, 0)
                tempVar.EndRow()
                ' Combo 112 labels its row. The list and three combos after it sit at 115, 220,
                ' 358 and 503.
                theButtons(112) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(650284), 1427, 1647, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(151) = tempVar.BuildList(Enums._ButtonType.List_1, "", 0, 1429, 1655, row1, column2, 2, StringTable2.GetText(650293), 0, 0, 0)
                theButtons(152) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(19281), StringTable2.GetText(650326), 1430, 1650, row1, column3, 40, "", 0, 0, 0)
                theButtons(153) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(416660), StringTable2.GetText(269294), 1432, 1651, row1, column4, 45, "", 0, 0, 0)
                theButtons(154) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(19339), StringTable2.GetText(650335), 1431, 1652, row1, column5, 40, "", 0, 0, 0)
                tempVar.EndRow()
                ' The second row repeats the first with the same ids. Only combo 114's text id and
                ' the list's formatted text differ, so an edit to one row usually belongs in both.
                theButtons(114) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", StringTable2.GetText(650342), 1428, 1648, 0, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(155) = tempVar.BuildList(Enums._ButtonType.List_1, "", 0, 1429, 1655, row1, column2, 2, StringTable2.GetText(650347), 0, 0, 0)
                theButtons(156) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(19281), StringTable2.GetText(650326), 1430, 1650, row1, column3, 40, "", 0, 0, 0)
                theButtons(157) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(416660), StringTable2.GetText(269294), 1432, 1651, row1, column4, 45, "", 0, 0, 0)
                theButtons(158) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(19339), StringTable2.GetText(650335), 1431, 1652, row1, column5, 40, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(111) = tempVar.BuildHeading(StringTable2.GetText(603955), 0, 0, 0)
                theButtons(69) = tempVar.BuildCheckBox(StringTable2.GetText(548682), 0, 1566, 0, "", 0, 0)
                theButtons(45) = tempVar.BuildCheckBox(StringTable2.GetText(623489), 0, 1577, 0, "", 0, 0)
                ' Push(105, 110) starts a block of one combo, three text boxes with consecutive
                ' ids 531, 529 and 530, and two more combos.
                tempVar.Push(105, 110)
                theButtons(41) = tempVar.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)
                theButtons(11) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(550403), 131, 528, 0, 0, 0, "", 0, 0, 0)
                theButtons(14) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550416), StringTable2.GetText(28068), 531, 0, 0, 0, 0, "", 0, 0, 0, 0)
                theButtons(12) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550435), StringTable2.GetText(20309), 529, 0, 0, 0, 0, "", 0, 0, 0, 0)
                theButtons(13) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, StringTable2.GetText(550460), StringTable2.GetText(28071), 530, 0, 0, 0, 0, "", 0, 0, 0, 0)
                theButtons(15) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5977), 129, 532, 0, 0, 0, "", 0, 0, 0)
                theButtons(16) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(168514), StringTable2.GetText(550485), 140, 542, 0, 0, 0, "", 0, 0, 0)
                tempVar.Push(110, 110)
                theButtons(42) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' These check boxes share id 226. The first passes 1 and the next three pass 0.
                tempVar.NewTable()
                theButtons(7) = tempVar.BuildCheckBox(StringTable2.GetText(623550), 1, 226, 0, "", 0, 0)
                theButtons(78) = tempVar.BuildCheckBox(StringTable2.GetText(623597), 0, 226, 0, "", 0, 0)
                theButtons(8) = tempVar.BuildCheckBox(StringTable2.GetText(547778), 0, 226, 0, "", 0, 0)
                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(547350), 0, 226, 0, "", 0, 0)

                theButtons(5) = tempVar.BuildCheckBox(StringTable2.GetText(650380), 1, 226, 0, "", 0, 0)
                ' NewSpine, NewPage and BeginPanel(320) open a second page for five more check
                ' boxes. EndSpine closes this bracket before heading 44.
                tempVar.NewSpine()
                tempVar.NewPage()
                tempVar.BeginPanel(320)
                theButtons(9) = tempVar.BuildCheckBox(StringTable2.GetText(650453), 1, 226, 0, "", 0, 0)
                theButtons(10) = tempVar.BuildCheckBox(StringTable2.GetText(623691), 0, 226, 0, "", 0, 0)
                theButtons(23) = tempVar.BuildCheckBox(StringTable2.GetText(550496), 0, 226, 0, "", 0, 0)
                theButtons(77) = tempVar.BuildCheckBox(StringTable2.GetText(623746), 1, 226, 0, "", 0, 0)
                theButtons(24) = tempVar.BuildCheckBox(StringTable2.GetText(550555), 0, 226, 0, "", 0, 0)
                tempVar.EndSpine()
                theButtons(44) = tempVar.BuildHeading(StringTable2.GetText(606066), 0, 0, 0)
                ' Combo 61 passes an empty second text, 400 and 180.
                theButtons(61) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(623793), "", 648, 1807, 400, 0, 180, "", 0, 0, 0)
                theButtons(49) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(20) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(550586), StringTable2.GetText(540441), 9, 142, 0, 0, 0, "", 0, 0, 0)
                theButtons(19) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                theButtons(18) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(81) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                theButtons(80) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(604725), StringTable2.GetText(20309), 627, 1504, 0, 0, 0, "", 0, 0, 0)
                theButtons(40) = tempVar.BuildSubHeading(StringTable2.GetText(621853), 0, 0, 0, 0)
                ' Five lists share 6, 244 and 901 and differ only in label id.
                theButtons(68) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(558223), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                theButtons(67) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(623850), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                theButtons(66) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(36978), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                theButtons(65) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(36973), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                theButtons(64) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(623861), 6, 244, 901, 0, 0, 0, "", 0, 0, 0)
                tempVar.Push(110, 110)
                theButtons(50) = tempVar.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                tempVar.NewTable()
                theButtons(79) = tempVar.BuildCheckBox(StringTable2.GetText(623880), 1, 226, 0, "", 0, 0)
                theButtons(25) = tempVar.BuildCheckBox(StringTable2.GetText(623931), 0, 226, 0, "", 0, 0)
                ' The MichaelisMenten scatter plot is called with six arguments, while the
                ' ResidvsX plot after it is called with seven, ending 1, 1.
                theButtons(34) = tempVar.BuildScatterPlot(Enums._PlotSubType.MichaelisMenten, 35, theButtons, 0, 0, 0)
                theButtons(27) = tempVar.BuildCheckBox(StringTable2.GetText(623988), 1, 226, 0, "", 0, 0)
                theButtons(38) = tempVar.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 39, theButtons, 0, 0, 1, 1)
                theButtons(29) = tempVar.BuildCheckBox(StringTable2.GetText(624021), 0, 226, 0, "", 0, 0)
                ' Probability plot 132 uses WithDataLabels with companion 133. The histogram in
                ' slot 51 uses companion 52.
                theButtons(132) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.WithDataLabels, 133, theButtons, 0, 0)
                theButtons(135) = tempVar.BuildLabelTitle(StringTable2.GetText(601456), 0, 0, 0, 0)
                theButtons(51) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 52, theButtons, 0)
                tempVar.NewPage()
                ' The second page repeats the plot set without a histogram. Scatter 146 uses
                ' companion 147, scatter 137 uses 139, and probability plot 142 uses 143.
                tempVar.BeginPanel(328)
                theButtons(62) = tempVar.BuildCheckBox(StringTable2.GetText(624060), 0, 226, 0, "", 0, 0)
                theButtons(26) = tempVar.BuildCheckBox(StringTable2.GetText(624125), 0, 226, 0, "", 0, 0)
                theButtons(146) = tempVar.BuildScatterPlot(Enums._PlotSubType.MichaelisMenten, 147, theButtons, 0, 0, 0)
                theButtons(28) = tempVar.BuildCheckBox(StringTable2.GetText(624194), 0, 226, 0, "", 0, 0)
                theButtons(137) = tempVar.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 139, theButtons, 0, 0, 1, 1)
                theButtons(30) = tempVar.BuildCheckBox(StringTable2.GetText(624241), 0, 226, 0, "", 0, 0)
                theButtons(142) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.WithDataLabels, 143, theButtons, 0, 0)
                ' Push(215, 110) starts a block of combos and lists under three headings.
                tempVar.Push(215, 110)
                theButtons(101) = tempVar.BuildHeading(StringTable2.GetText(595985), 0, 0, 0)
                theButtons(102) = tempVar.BuildSubHeading(StringTable2.GetText(601634), 0, 0, 0, 0)
                theButtons(76) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548860), StringTable2.GetText(548885), 645, 1560, 0, 0, 0, "", 0, 0, 0)
                theButtons(74) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548919), StringTable2.GetText(5600), 69, 1561, 0, 0, 0, "", 0, 0, 0)
                theButtons(103) = tempVar.BuildSubHeading(StringTable2.GetText(11506), 0, 0, 0, 0)
                theButtons(71) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(548936), 0, 89, 141, 0, 0, 0, "", 0, 0, 0)
                theButtons(72) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(548894), 1, 647, 1563, 0, 0, 0, "", 0, 0, 0)
                theButtons(70) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(601684), StringTable2.GetText(601753), 646, 1562, 300, 0, 0, "", 0, 0, 0)
                theButtons(105) = tempVar.BuildHeading(StringTable2.GetText(601782), 0, 0, 0)
                theButtons(17) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(549557), StringTable2.GetText(5977), 651, 1576, 0, 0, 0, "", 0, 0, 0)
                theButtons(73) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(624294), StringTable2.GetText(20309), 806, 1809, 0, 0, 0, "", 0, 0, 0)
                theButtons(106) = tempVar.BuildHeading(StringTable2.GetText(624333), 0, 0, 0)
                theButtons(63) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(624370), StringTable2.GetText(619632), 784, 1747, 160, 0, 0, "", 0, 0, 0)
                ' The four output boxes below share id 227 and differ only in label id.
                tempVar.Push(205, 200)
                theButtons(47) = tempVar.BuildHeading(StringTable2.GetText(546415), 0, 0, 0)
                theButtons(83) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550894), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                theButtons(85) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(550947), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                theButtons(86) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551014), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
                theButtons(84) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(551081), StringTable2.GetText(539869), 227, 0, 0, 0, "", 0, 0, 0)
            ' Case 307 builds a plot command with a composite text, indented inputs, option check
            ' boxes, lists, and a run of scatter, histogram and probability plots across growing
            ' panels.
            Case 307
                titleOfWizard = StringTable2.GetText(548061)
                numberOfButtons = 80
                ReDim theButtons(numberOfButtons)

                Dim row1 As Integer = 60
                Dim column1 As Integer = 145
                ' Push(116, 200, True) comes before the plot command, and SetIndent(145) comes
                ' after the first three headings.
                tempVar.Push(116, 200, True)
                Dim rowLimit As String = StringTable2.GetText(650530)
                Dim rowLabel As String = StringTable2.GetText(650599)
                Dim colLimit As String = StringTable2.GetText(650686)
                ' colLabel joins rowLimit, the separator text, rowLabel, the same separator, and
                ' colLimit in that order. It is passed as the text argument of the plot command.
                Dim colLabel As String = rowLimit & StringTable2.GetText(280137) & rowLabel & StringTable2.GetText(280137) & colLimit
                ' The plot command passes 130 and 470, where cases 301 and 305 pass 95 and 420.
                theButtons(14) = tempVar.BuildPlotCommand(StringTable2.GetText(574974), 0, 1436, 762, colLabel, 130, 470)
                theButtons(1) = tempVar.BuildHeading(StringTable2.GetText(650753), 0, 0, 0)
                theButtons(19) = tempVar.BuildHeading(StringTable2.GetText(650786), 0, 0, 0)
                theButtons(15) = tempVar.BuildHeading(StringTable2.GetText(650861), 0, 0, 0)
                tempVar.SetIndent(145)
                theButtons(16) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650950), StringTable2.GetText(539774), 763, 0, 0, 0, "", 0, 0, 0)
                theButtons(17) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650987), StringTable2.GetText(539774), 764, 0, 0, 0, "", 0, 0, 0)
                theButtons(2) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(651024), StringTable2.GetText(543369), 768, 2, 350, 0, 0, "", 0, 0)
                theButtons(3) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(651063), StringTable2.GetText(543369), 769, 2, 350, 0, 0, "", 0, 0)
                theButtons(18) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(587786), StringTable2.GetText(539774), 767, 0, 0, 0, "", 0, 0, 0)
                theButtons(26) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650950), StringTable2.GetText(539774), 765, 0, 0, 0, "", 0, 0, 0)
                theButtons(27) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(650987), StringTable2.GetText(539774), 766, 0, 0, 0, "", 0, 0, 0)
                ' offset = 252. The label in the row below is placed at offset + 136 = 252 + 136 =
                ' 388.
                Dim offset As Integer = 252
                theButtons(44) = tempVar.BuildHeading(StringTable2.GetText(651102), 0, 0, 0)
                ' SetIndent(262) comes after heading 44 and before the two combos and the label
                ' row.
                tempVar.SetIndent(262)
                theButtons(51) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(651141), StringTable2.GetText(651218), 1435, 770, 90, 0, 0, "", 0, 0, 0)
                theButtons(53) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(651227), StringTable2.GetText(5746), 1602, 771, 90, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                theButtons(54) = tempVar.BuildLabel(StringTable2.GetText(29083), offset + 136, 0, 0, 0)
                tempVar.EndRow()
                theButtons(30) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(651310), 0, 1438, 773, 270, 0, 0, "", 0, 0, 0)
                theButtons(31) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(651379), 0, 1439, 772, 270, 0, 0, "", 0, 0, 0)
                ' Push(110, 110, True) starts the check box block. Check boxes 22 and 32 share id
                ' 1302.
                tempVar.Push(110, 110, True)
                theButtons(20) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                theButtons(34) = tempVar.BuildSubHeading(StringTable2.GetText(651460), 0, 0, 0, 0)
                theButtons(21) = tempVar.BuildCheckBox(StringTable2.GetText(530324), 1, 1301, 0, "", 0, 0)
                theButtons(33) = tempVar.BuildSubHeading(StringTable2.GetText(651519), 0, 0, 0, 0)
                theButtons(22) = tempVar.BuildCheckBox(StringTable2.GetText(651560), 1, 1302, 0, "", 0, 0)
                theButtons(32) = tempVar.BuildCheckBox(StringTable2.GetText(651619), 1, 1302, 0, "", 0, 0)
                theButtons(42) = tempVar.BuildSubHeading(StringTable2.GetText(651698), 0, 0, 0, 0)
                theButtons(40) = tempVar.BuildCheckBox(StringTable2.GetText(651747), 1, 1308, 0, StringTable2.GetText(651804), 0, 0)
                ' Combo 41 passes 90, 70 and 127.
                theButtons(41) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(543748), StringTable2.GetText(540441), 9, 1309, 90, 70, 127, "", 0, 0, 0)
                tempVar.Push(115, 110, True)
                theButtons(5) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                theButtons(4) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(6) = tempVar.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                ' The four lists pass 260 as column. Their third arguments are 0, 0, 6 and 5.
                theButtons(7) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549805), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                theButtons(8) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549878), 0, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                theButtons(9) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(549959), 6, 1607, 76, 120, 0, 260, "", 0, 0, 0)
                theButtons(10) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 5, 1607, 76, 120, 0, 260, "", 0, 0, 0)

                tempVar.Push(110, 110)
                theButtons(11) = tempVar.BuildHeading(StringTable2.GetText(651815), 0, 0, 0)
                ' NewTable, then BeginPanel(35) for the first scatter plot. Each later part opens
                ' with NewPage and a BeginPanel of 200, 355, then 510, so each step adds 155.
                tempVar.NewTable()
                tempVar.BeginPanel(35)
                theButtons(12) = tempVar.BuildCheckBox(StringTable2.GetText(62897), 1, 108, 0, "", 0, 0)
                theButtons(60) = tempVar.BuildScatterPlot(Enums._PlotSubType.OneGroup, 61, theButtons, 0, 0, 1, 1)
                tempVar.NewPage()
                tempVar.BeginPanel(200)
                theButtons(63) = tempVar.BuildCheckBox(StringTable2.GetText(39110), 1, 108, 0, "", 0, 0)
                theButtons(24) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 25, theButtons, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(355)
                theButtons(64) = tempVar.BuildCheckBox(StringTable2.GetText(426899), 1, 108, 0, "", 0, 0)
                theButtons(28) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 29, theButtons, 0, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(510)
                theButtons(65) = tempVar.BuildCheckBox(StringTable2.GetText(81228), 1, 108, 0, "", 0, 0)
                theButtons(35) = tempVar.BuildScatterPlot(Enums._PlotSubType.DiagonalLine, 36, theButtons, 0, 0, 1, 1)
                ' After the diagonal-line plot, each heading is followed by BeginPanel(35) without
                ' NewPage, a check box with id 108, and a ManyGroups scatter plot with companions
                ' 68 and 71.
                theButtons(73) = tempVar.BuildHeading(StringTable2.GetText(651884), 0, 0, 0)
                tempVar.BeginPanel(35)
                theButtons(66) = tempVar.BuildCheckBox(StringTable2.GetText(62897), 1, 108, 0, "", 0, 0)
                theButtons(67) = tempVar.BuildScatterPlot(Enums._PlotSubType.ManyGroups, 68, theButtons, 0, 0, 1, 1)
                theButtons(72) = tempVar.BuildHeading(StringTable2.GetText(651953), 0, 0, 0)
                tempVar.BeginPanel(35)
                theButtons(69) = tempVar.BuildCheckBox(StringTable2.GetText(62897), 1, 108, 0, "", 0, 0)
                theButtons(70) = tempVar.BuildScatterPlot(Enums._PlotSubType.ManyGroups, 71, theButtons, 0, 0, 1, 1)

            ' Case 308 is the largest page: 250 slots, two mirrored input groups, option check
            ' boxes across pages, two tables of lists, plots, and a final block of check boxes.
            Case 308
                titleOfWizard = StringTable2.GetText(544885)
                numberOfButtons = 250
                ' Indices 0 to 250. The highest slot written directly is 246, from the last
                ' heading.
                ReDim theButtons(numberOfButtons)
                tempVar.Push(152, 225, True)
                theButtons(200) = tempVar.BuildHeading(StringTable2.GetText(652022), 0, 0, 0)
                theButtons(1) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652043), 0, 1527, 2248, 320, 0, 0, StringTable2.GetText(652084), 0, 0, 0)

                ' The list reads Position and Adjustment from tempVar at this point. With Position
                ' 152 and Adjustment 225, it would get 163 and 214. Its twin in slot 14 passes 0
                ' and 0 in those positions.
                theButtons(4) = tempVar.BuildList(Enums._ButtonType.List_1, "", 0, 1522, 2249, 208, tempVar.Position + 11, tempVar.Adjustment - 11, StringTable2.GetText(652111), 0, 0, 0)
                tempVar.BeginRow()

                ' The label sits at 398. The three text boxes in the same row each pass 90 and
                ' 265, and the first two share one text id.
                theButtons(201) = tempVar.BuildLabel(StringTable2.GetText(180058), 398, 0, 0, 0)
                theButtons(5) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(28068), 2250, 0, 90, 265, 0, "", 0, 0, 0, 0)
                theButtons(6) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(28068), 2251, 0, 90, 265, 0, "", 0, 0, 0, 0)
                theButtons(7) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(100841), 2252, 0, 90, 265, 0, "", 0, 0, 0, 0)
                tempVar.EndRow()
                ' The spacer in slot 190 separates the first group from its multi-line box. The
                ' second group uses slot 191 for the same role.
                theButtons(190) = tempVar.FormatVertSpacer(10)
                theButtons(2) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(564461), StringTable2.GetText(543369), 2253, 2, 320, 0, 0, "", 0, 0)
                theButtons(3) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562285), StringTable2.GetText(539774), 2255, 200, 0, 0, "", 0, 0, 0)
                theButtons(202) = tempVar.BuildHeading(StringTable2.GetText(652146), 0, 0, 0)
                theButtons(11) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652167), 0, 1527, 2248, 320, 0, 0, StringTable2.GetText(652208), 0, 0, 0)

                ' The second group repeats the first with slot numbers 10 higher. Its ids are the
                ' same, except its multi-line box and single box use 2254 and 2256 instead of 2253
                ' and 2255.
                theButtons(14) = tempVar.BuildList(Enums._ButtonType.List_1, "", 0, 1522, 2249, 208, 0, 0, StringTable2.GetText(652241), 0, 0, 0)
                tempVar.BeginRow()

                theButtons(203) = tempVar.BuildLabel(StringTable2.GetText(180058), 398, 0, 0, 0)

                theButtons(15) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(28068), 2250, 0, 90, 265, 0, "", 0, 0, 0, 0)
                theButtons(16) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(28068), 2251, 0, 90, 265, 0, "", 0, 0, 0, 0)
                theButtons(17) = tempVar.BuildTextBox(Enums._ButtonType.TextBox_3, "", StringTable2.GetText(100841), 2252, 0, 90, 265, 0, "", 0, 0, 0, 0)
                tempVar.EndRow()
                theButtons(191) = tempVar.FormatVertSpacer(10)
                theButtons(12) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(564486), StringTable2.GetText(543369), 2254, 2, 320, 0, 0, "", 0, 0)
                theButtons(13) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562308), StringTable2.GetText(539774), 2256, 200, 0, 0, "", 0, 0, 0)

                theButtons(204) = tempVar.BuildHeading(StringTable2.GetText(636232), 0, 0, 0)
                theButtons(20) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(574060), StringTable2.GetText(539869), 2257, 200, 0, 0, "", 0, 0, 0)

                theButtons(205) = tempVar.BuildHeading(StringTable2.GetText(11506), 0, 0, 0)
                ' SetIndent(207) comes before list 30 and remains in effect through the label rows
                ' and combos that follow.
                tempVar.SetIndent(207)
                theButtons(30) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652288), 0, 1526, 2258, 90, 0, 0, StringTable2.GetText(652335), 0, 0, 0)

                ' Label 206 is not in a row, and label 207 at 242 is in the next row.
                theButtons(206) = tempVar.BuildLabel(StringTable2.GetText(652354), 0, 0, 0, 0)
                tempVar.BeginRow()
                theButtons(207) = tempVar.BuildLabel(StringTable2.GetText(652417), 242, 0, 0, 0)
                tempVar.EndRow()
                theButtons(32) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652436), 1, 1525, 2259, 90, 0, 0, "", 0, 0, 0)
                theButtons(43) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(548435), StringTable2.GetText(5746), 1602, 2260, 90, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' The label at 335 sits in a row after combo 43, following the combo-then-label
                ' pattern also used in cases 300 to 303 and 307.
                theButtons(223) = tempVar.BuildLabel(StringTable2.GetText(29083), 335, 0, 0, 0)
                tempVar.EndRow()
                theButtons(34) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5766), 129, 2261, 90, 0, 0, "", 0, 0, 0)
                theButtons(35) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(605745), StringTable2.GetText(576620), 140, 2262, 90, 0, 0, "", 0, 0, 0)
                tempVar.Push(115, 110)
                theButtons(220) = tempVar.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                tempVar.NewTable()
                ' Subheadings 221 and 222 pass 290 as their second argument, unlike the 0 used by
                ' most subheadings here.
                theButtons(221) = tempVar.BuildSubHeading(StringTable2.GetText(594971), 290, 0, 0, 0)
                theButtons(40) = tempVar.BuildCheckBox(StringTable2.GetText(529888), 1, 226, 0, "", 0, 0)
                theButtons(41) = tempVar.BuildCheckBox(StringTable2.GetText(530324), 1, 226, 0, "", 0, 0)
                theButtons(222) = tempVar.BuildSubHeading(StringTable2.GetText(11506), 290, 0, 0, 0)
                theButtons(42) = tempVar.BuildCheckBox(StringTable2.GetText(652495), 1, 226, 0, "", 0, 0)
                theButtons(44) = tempVar.BuildCheckBox(StringTable2.GetText(652562), 1, 226, 0, StringTable2.GetText(652611), 0, 0)
                ' The negative spacers (-5 here, -15 later) are the only negative FormatVertSpacer
                ' arguments on these pages.
                theButtons(226) = tempVar.FormatVertSpacer(-5)
                ' Combo 45 reads tempVar.Position again. With a Position of 115, it would sit at
                ' 138. It passes 75 and 139.
                theButtons(45) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, StringTable2.GetText(652620), StringTable2.GetText(652665), 9, 2263, 75, tempVar.Position + 23, 139, "", 0, 0, 0)
                ' NewSpine, NewPage and BeginPanel(330) move the next subheading and check boxes
                ' onto a second page. EndSpine comes after combo 49.
                tempVar.NewSpine()
                tempVar.NewPage()
                tempVar.BeginPanel(330)
                theButtons(224) = tempVar.BuildSubHeading(StringTable2.GetText(595774), 290, 0, 0, 0)
                theButtons(46) = tempVar.BuildCheckBox(StringTable2.GetText(652676), 0, 226, 0, "", 0, 0)
                theButtons(50) = tempVar.BuildCheckBox(StringTable2.GetText(13672), 0, 226, 0, "", 0, 0)
                theButtons(47) = tempVar.BuildCheckBox(StringTable2.GetText(652695), 0, 226, 0, "", 0, 0)
                theButtons(48) = tempVar.BuildCheckBox(StringTable2.GetText(652746), 0, 226, 0, StringTable2.GetText(652805), 0, 0)
                theButtons(225) = tempVar.FormatVertSpacer(-5)
                theButtons(49) = tempVar.BuildCombo(Enums._ButtonType.Combo_4, "", "", 648, 2264, 275, 0, 25, "", 0, 0, 0)
                tempVar.EndSpine()
                theButtons(230) = tempVar.BuildHeading(StringTable2.GetText(541366), 0, 0, 0)
                ' SetIndent(115) applies to the two lists and the subheading that follow.
                tempVar.SetIndent(115)
                theButtons(70) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(71) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                theButtons(231) = tempVar.BuildSubHeading(StringTable2.GetText(544322), 0, 0, 0, 0)
                ' SetColumnWidths(160, 135) is set before the NewTable that holds lists 80 to 84,
                ' which all pass 7, 1607 and 190.
                tempVar.SetColumnWidths(160, 135)

                tempVar.NewTable()
                theButtons(80) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652814), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(81) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652857), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(82) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652902), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(83) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544476), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(84) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544457), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                tempVar.NewSpine()
                tempVar.NewPage()
                tempVar.BeginPanel(370)
                ' On the new page the first width drops to 115 with the second kept at 135, and it
                ' applies to lists 85 to 88.
                tempVar.SetColumnWidths(115, 135)
                theButtons(85) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(652927), 0, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(86) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(558924), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(87) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(558959), 7, 1607, 190, 0, 0, 0, "", 0, 0, 0)
                theButtons(88) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(594634), 9, 1607, 190, 0, 0, 0, "", 0, 0, 0)

                tempVar.Push(115, 110)
                theButtons(240) = tempVar.BuildHeading(StringTable2.GetText(652960), 0, 0, 0)
                tempVar.NewTable()
                theButtons(100) = tempVar.BuildCheckBox(StringTable2.GetText(653007), 1, 226, 0, "", 0, 0)
                theButtons(101) = tempVar.BuildScatterPlot(Enums._PlotSubType.ManyGroups, 102, theButtons, 0, 0, 0, 0)
                ' Between the ManyGroups scatter plot and check box 106, a -15 spacer is stored in
                ' slot 116.
                theButtons(116) = tempVar.FormatVertSpacer(-15)
                theButtons(106) = tempVar.BuildCheckBox(StringTable2.GetText(653068), 1, 2266, 0, "", 0, 0)
                tempVar.NewSpine()
                tempVar.NewPage()
                tempVar.BeginPanel(300)
                theButtons(103) = tempVar.BuildCheckBox(StringTable2.GetText(653167), 1, 226, 0, "", 0, 0)
                theButtons(104) = tempVar.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 105, theButtons, 0, 0, 0, 0)
                tempVar.EndSpine()
                theButtons(241) = tempVar.BuildHeading(StringTable2.GetText(653222), 0, 0, 0)
                tempVar.NewTable()
                ' NextLine comes right after NewTable and before check box 107, which passes an
                ' extra text id.
                tempVar.NextLine()
                theButtons(107) = tempVar.BuildCheckBox(StringTable2.GetText(81228), 1, 226, 0, StringTable2.GetText(653273), 0, 0)
                theButtons(108) = tempVar.BuildScatterPlot(Enums._PlotSubType.ResidvsX, 109, theButtons, 0, 0, 1, 0)
                tempVar.NewSpine()
                tempVar.NewPage()
                ' The histogram and probability plot each get their own page, with panels of 242
                ' and then 450. EndSpine follows the probability plot.
                tempVar.BeginPanel(242)
                theButtons(110) = tempVar.BuildCheckBox(StringTable2.GetText(39110), 1, 226, 0, "", 0, 0)
                theButtons(111) = tempVar.BuildHistogram(Enums._HistoPlotSubType.Regular, 112, theButtons, 0)
                tempVar.NewPage()
                tempVar.BeginPanel(450)
                theButtons(113) = tempVar.BuildCheckBox(StringTable2.GetText(653346), 1, 226, 0, "", 0, 0)
                theButtons(114) = tempVar.BuildProbabilityPlot(Enums._ProbPlotSubType.FromProcedure, 115, theButtons, 0, 0)
                tempVar.EndSpine()
                theButtons(243) = tempVar.BuildSubHeading(StringTable2.GetText(653393), 0, 0, 0, 0)
                theButtons(120) = tempVar.BuildCheckBox(StringTable2.GetText(653551), 1, 226, 0, "", 0, 0)
                theButtons(121) = tempVar.BuildCheckBox(StringTable2.GetText(653590), 0, 226, 0, "", 0, 0)
                theButtons(122) = tempVar.BuildCheckBox(StringTable2.GetText(653631), 0, 226, 0, "", 0, 0)
                theButtons(123) = tempVar.BuildCheckBox(StringTable2.GetText(653684), 0, 226, 0, "", 0, 0)
                theButtons(245) = tempVar.BuildSubHeading(StringTable2.GetText(653725), 0, 0, 0, 0)

                tempVar.NewTable()
                ' The three check boxes after this NewTable share id 226. Only the first passes 1.
                theButtons(124) = tempVar.BuildCheckBox(StringTable2.GetText(653818), 1, 226, 0, "", 0, 0)
                theButtons(125) = tempVar.BuildCheckBox(StringTable2.GetText(653899), 0, 226, 0, "", 0, 0)
                theButtons(126) = tempVar.BuildCheckBox(StringTable2.GetText(653956), 0, 226, 0, "", 0, 0)
                tempVar.NewSpine()
                tempVar.NewPage()
                tempVar.BeginPanel(350)
                theButtons(127) = tempVar.BuildCheckBox(StringTable2.GetText(413411), 0, 226, 0, "", 0, 0)
                theButtons(128) = tempVar.BuildCheckBox(StringTable2.GetText(653993), 0, 226, 0, "", 0, 0)
                theButtons(129) = tempVar.BuildCheckBox(StringTable2.GetText(413408), 0, 226, 0, "", 0, 0)
                ' Push(125, 200) starts the last block, with a heading, a list with formatted
                ' text, an output box and eleven check boxes.
                tempVar.Push(125, 200)

                theButtons(246) = tempVar.BuildHeading(StringTable2.GetText(544617), 0, 0, 0)
                ' str is fetched and then passed through FormatRange inline in the list call, the
                ' same result the other cases get in two steps.
                str = StringTable2.GetText(654030)
                theButtons(140) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544697), 0, 631, 1511, 0, 0, 0, tempVar.FormatRange(str, ""), 0, 0, 0)
                theButtons(141) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(544728), StringTable2.GetText(539869), 1509, 0, 0, 0, "", 0, 0, 0)
                theButtons(142) = tempVar.BuildSubHeading(StringTable2.GetText(544769), 0, 0, 0, 0)
                tempVar.NewTable()
                ' All eleven check boxes share id 2265 and pass 0. Slots 149 to 152 reuse the
                ' label ids of check boxes 123, 121, 122 and 120 from the block above.
                theButtons(143) = tempVar.BuildCheckBox(StringTable2.GetText(654141), 0, 2265, 0, "", 0, 0)
                theButtons(144) = tempVar.BuildCheckBox(StringTable2.GetText(654186), 0, 2265, 0, "", 0, 0)
                theButtons(145) = tempVar.BuildCheckBox(StringTable2.GetText(654297), 0, 2265, 0, "", 0, 0)
                theButtons(146) = tempVar.BuildCheckBox(StringTable2.GetText(654358), 0, 2265, 0, "", 0, 0)
                theButtons(147) = tempVar.BuildCheckBox(StringTable2.GetText(654419), 0, 2265, 0, "", 0, 0)
                theButtons(148) = tempVar.BuildCheckBox(StringTable2.GetText(654472), 0, 2265, 0, "", 0, 0)
                theButtons(149) = tempVar.BuildCheckBox(StringTable2.GetText(653684), 0, 2265, 0, "", 0, 0)
                theButtons(150) = tempVar.BuildCheckBox(StringTable2.GetText(653590), 0, 2265, 0, "", 0, 0)
                theButtons(151) = tempVar.BuildCheckBox(StringTable2.GetText(653631), 0, 2265, 0, "", 0, 0)
                theButtons(152) = tempVar.BuildCheckBox(StringTable2.GetText(653551), 0, 2265, 0, "", 0, 0)
                theButtons(153) = tempVar.BuildCheckBox(StringTable2.GetText(627212), 0, 2265, 0, "", 0, 0)
            ' Case 309 is the smallest page: 10 slots, a multi-line box, a single-variable box
            ' with a row list, a list, and a 3D bar chart line.
            Case 309
                titleOfWizard = StringTable2.GetText(527551)
                numberOfButtons = 10
                ' Indices 0 to 10. Slot 5 is not written directly in this case.
                ReDim theButtons(numberOfButtons)

                tempVar.Push(115, 110)
                theButtons(8) = tempVar.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

                ' The multi-line box passes 3 and 435, and the single-variable box passes 200.
                theButtons(1) = tempVar.BuildMultiLineBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(573239), StringTable2.GetText(539593), 1226, 3, 435, 0, 0, "", 0, 0)
                theButtons(2) = tempVar.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(545668), StringTable2.GetText(539869), 704, 200, 0, 0, "", 0, 0, 0)
                tempVar.BeginRow()
                ' The list passes 390 as its column, between the BeginRow and EndRow
                ' around it.
                theButtons(3) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(578233), 1, 73, 705, 0, 390, 0, "", 0, 0, 0)
                tempVar.EndRow()
                theButtons(9) = tempVar.BuildHeading(StringTable2.GetText(578268), 0, 0, 0)
                theButtons(4) = tempVar.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                theButtons(10) = tempVar.BuildHeading(StringTable2.GetText(578297), 0, 0, 0)
                ' FormatButtonLine writes slot 6 and receives companion index 7 and the array. No
                ' other assignment here writes slot 7.
                theButtons(6) = tempVar.FormatButtonLine(Enums._ButtonType.Button3DBarChart1_56, 7, theButtons, 0, 0, 0, 1, 1, 0, 0, 0)

        End Select
    End Sub


#End Region

End Module
End Namespace
