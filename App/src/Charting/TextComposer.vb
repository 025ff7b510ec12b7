' Builds the control layout for one screen type and hands the pieces back through ByRef arguments.
' For type 201, PopulateScreen sets the caption text and the highest item slot, resizes the
' caller's items array, then calls builder methods on the shared LayoutState one after another,
' storing each returned string in a fixed slot. ComposeText and several inline concatenations join
' string-table texts into multi-segment strings that feed the list builders, mostly through
' Forms.FormatRange. All builders work on the one Forms object, and Forms.Position is read partway
' through, so the order of calls matters as much as their arguments. Push, BeginGroup/EndGroup,
' BeginColumn/NewColumn and StartSection/EndSection bracket runs of builds, and any other type
' value leaves every ByRef argument as it was.
Namespace Charting
Module TextComposer
    ''' <summary>
    ''' Returns a fixed eight-part concatenation: c12 four times, then c1, then c12 twice, then c2.
    ''' With val0 = "A", val1 = "B", S for GetText(50052) and E for GetText(37146), the result is
    ''' BSAE BSAE BSAE BSAE AE BSAE BSAE B, written without spaces. Only the last piece, c2, is not
    ''' followed by E.
    ''' </summary>
    Function ComposeText(ByVal val0 As String, ByVal val1 As String) As String
        Dim c1 As String        'first piece
        Dim c2 As String        'second piece
        Dim c12 As String       'total value
        Dim i As Integer        'loop variable
        '-------------------------------------------------------------------------------------------------------------------
        c1 = val0 & StringTable2.GetText(37146)
        c2 = val1
        ' c12 is built from both inputs, val1 first and val0 second, with the 50052 text between
        ' them. c1 repeats only the val0 half, so the fifth segment differs from the others.
        c12 = val1 & StringTable2.GetText(50052) & val0 & StringTable2.GetText(37146)
        ' ComposeText starts as Nothing, and VB's & treats Nothing as an empty string, so the
        ' first pass yields c12 alone with no leading text. The Select fixes which piece goes in
        ' each of the eight positions; changing the loop bounds changes the segment count.
        For i = 1 To 8
            Select Case i
                Case 1
                    ComposeText = ComposeText & c12
                Case 2
                    ComposeText = ComposeText & c12
                Case 3
                    ComposeText = ComposeText & c12
                Case 4
                    ComposeText = ComposeText & c12
                Case 5
                    ComposeText = ComposeText & c1
                Case 6
                    ComposeText = ComposeText & c12
                Case 7
                    ComposeText = ComposeText & c12
                Case 8
                    ComposeText = ComposeText & c2
                Case Else
                    ComposeText = ComposeText & c12
            End Select
        Next i
    End Function
    ''' <summary>
    ''' Every parameter is ByRef, so the caller receives Label, lastIndex, the resized items array
    ''' and every change made to Forms. [type] is bracketed because Type is a reserved word in VB.
    ''' </summary>
    Sub PopulateScreen(ByRef [type] As Integer, ByRef Label As String, ByRef lastIndex As Integer, ByRef items() As String, ByRef Forms As ButtonFactory.LayoutState)
        '=============================================================================================================
        Dim rowS As Integer
        Dim heightB As Integer
        Dim heightC As Integer
        Dim width1 As Integer
        Dim col1 As Integer
        Dim rowE As Integer
        Dim heightS As Integer
        Dim heightL As Integer
        Dim mA As Integer
        Dim mB As Integer
        Dim mG As Integer
        Dim maG As Integer
        Dim sdG As Integer
        Dim seG As Integer
        Dim btnCols As Integer
        Dim listCols As Integer
        Dim boxHeight As Integer
        Dim tc As Integer
        Dim lc As Integer
        Dim hc As Integer
        '-------------------------------------------------------------------------------------------------------------
        Dim q1 As String
        Dim q2 As String
        Dim q3 As String
        Dim q4 As String
        Dim q5 As String
        Dim q6 As String
        Dim q7 As String
        Dim q8 As String
        Dim qs As String
        Dim text As String
        Dim text1 As String
        Dim text2 As String
        Dim tLabel As String
        Dim tLabel2 As String
        '-------------------------------------------------------------------------------------------------------------
        Select Case [type]
            Case 201
                Label = StringTable2.GetText(632035)
                ' 258 is the highest slot written below: the last heading goes into items(258). A
                ' new control stored above 258 needs this value raised first, or the assignment
                ' throws IndexOutOfRangeException.
                lastIndex = 258

                heightC = 120
                heightB = 150
                width1 = 176
                rowS = 125
                heightL = 350
                mA = 3
                mG = 3
                col1 = 140
                heightS = 95
                ' The offsets chain from one another: rowE = 95 + 140 + 40 = 275, mB = 276, maG =
                ' 276 + 25 = 301, and sdG = 301 + 125 + 5 = 431. Changing heightS or col1
                ' therefore moves rowE, mB, maG and sdG together.
                rowE = heightS + col1 + 40
                mB = rowE + 1
                maG = mB + 25
                sdG = maG + rowS + 5
                seG = 130
                ' ReDim without Preserve replaces the caller's array with a new one of 259 slots
                ' (0 to 258). Earlier contents are dropped, and any slot this method never assigns
                ' stays Nothing.
                ReDim items(lastIndex)
                Forms.Push(125, 200, True)
                items(229) = Forms.BuildHeading(StringTable2.GetText(557138), 0, 0, 0)
                ' heightB + 50 evaluates to 200 here, since heightB was set to 150 above.
                items(1) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(558814), StringTable2.GetText(539774), 427, heightB + 50, 0, 80, "", 0, 0, 0)
                q1 = StringTable2.GetText(632108)
                q2 = StringTable2.GetText(632149)
                q3 = StringTable2.GetText(632186)
                q4 = StringTable2.GetText(632227)
                q5 = StringTable2.GetText(632268)
                q6 = StringTable2.GetText(632309)
                ' q7 holds six segments joined by the 37146 text. The first is q6..q1 followed by
                ' the 632350 text. Each later segment drops the last q piece of the one before, so
                ' the fifth is q6 q5. The sixth is q6 followed by the 512244 text.
                q7 = q6 & q5 & q4 & q3 & q2 & q1 & StringTable2.GetText(632350)
                q7 = q7 & StringTable2.GetText(37146) & q6 & q5 & q4 & q3 & q2
                q7 = q7 & StringTable2.GetText(37146) & q6 & q5 & q4 & q3
                q7 = q7 & StringTable2.GetText(37146) & q6 & q5 & q4
                q7 = q7 & StringTable2.GetText(37146) & q6 & q5
                q7 = q7 & StringTable2.GetText(37146) & q6 & StringTable2.GetText(512244)
                ' q1 to q6 are reused for a second, different set of six texts. q7 is already
                ' complete, so overwriting them does not change it, and q8 is built below in the
                ' same triangular shape.
                q1 = StringTable2.GetText(632375)
                q2 = StringTable2.GetText(632392)
                q3 = StringTable2.GetText(632409)
                q4 = StringTable2.GetText(632426)
                q5 = StringTable2.GetText(632443)
                q6 = StringTable2.GetText(632460)
                q8 = q6 & q5 & q4 & q3 & q2 & q1 & StringTable2.GetText(632477)
                q8 = q8 & StringTable2.GetText(37146) & q6 & q5 & q4 & q3 & q2
                q8 = q8 & StringTable2.GetText(37146) & q6 & q5 & q4 & q3
                q8 = q8 & StringTable2.GetText(37146) & q6 & q5 & q4
                q8 = q8 & StringTable2.GetText(37146) & q6 & q5
                q8 = q8 & StringTable2.GetText(37146) & q6 & StringTable2.GetText(512244)
                ' btnCols, listCols, boxHeight, tc, lc and hc are set once here and read by all
                ' six variable blocks that follow. A different value for one variable needs its
                ' own local.
                btnCols = 3
                listCols = 1
                boxHeight = 65
                heightC = 120
                tc = 140
                lc = 110
                hc = 230
                items(243) = Forms.BuildHeading(StringTable2.GetText(632494), 0, 0, 0)
                items(68) = Forms.FormatVertSpacer(-6)
                items(61) = Forms.BuildLabelTitle(StringTable2.GetText(132565), 0, 0, 0, 0)
                Forms.BeginGroup()
                ' The three column titles get heightS, mB - 6 and maG - 3 (95, 270 and 298). The
                ' per-variable controls below receive heightS, mB and maG, so changing one set
                ' without the other makes them diverge.
                items(230) = Forms.BuildLabelTitle(StringTable2.GetText(403011), heightS, 0, 0, 0)
                items(160) = Forms.BuildLabelTitle(StringTable2.GetText(632553), mB - 6, 0, 0, 0)
                items(231) = Forms.BuildLabelTitle(StringTable2.GetText(632560), maG - 3, 0, 0, 0)
                Forms.EndGroup()
                ' The header list takes the q7 text through FormatRange with identifiers 1385 and
                ' 424. The matching list for q8 further down uses 1385 and 425.
                items(27) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 1, 1385, 424, 42, 0, 4, Forms.FormatRange(q7, ""), 0, 0, 0)
                ' Each variable block gets its own ComposeText result from a different pair of
                ' string-table texts. qs is overwritten before each block, so it must be built
                ' immediately ahead of the BuildList that reads it.
                qs = ComposeText(StringTable2.GetText(632581), StringTable2.GetText(632592))
                Forms.BeginGroup()
                ' All six variable blocks pass the same identifiers and offsets (428, 426, 1219,
                ' 2697, 2698, 1222, 2699 with col1, heightS, mB, maG, seG, sdG). They differ only
                ' in slot numbers and texts. A new block must use slots not taken elsewhere in
                ' this method and no higher than lastIndex.
                items(130) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632599), 0, 0, 0)
                items(161) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(4) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                ' The text box gets seG = 130 and sdG = 431. The two combos in this block also get
                ' sdG, and width1 = 176 as their other size argument.
                items(144) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(34) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                ' This combo repeats the identifiers 1222 and 2699 from the one above but uses the
                ' 157756 text and an empty second text. It is built after EndGroup, outside the
                ' group.
                items(35) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'Variable 2
                qs = ComposeText(StringTable2.GetText(632627), StringTable2.GetText(92551))
                ' In this block and the four that follow, the single-variable box is built before
                ' BeginGroup. In the first block it is inside the group.
                items(60) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632638), 0, 0, 0)
                Forms.BeginGroup()
                items(162) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(7) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(36) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(38) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                items(39) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'Variable 3
                qs = ComposeText(StringTable2.GetText(632657), StringTable2.GetText(91450))
                items(149) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632668), 0, 0, 0)
                Forms.BeginGroup()
                items(163) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(10) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(40) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(42) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                items(43) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'Variable 4
                qs = ComposeText(StringTable2.GetText(632689), StringTable2.GetText(93534))
                items(150) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632700), 0, 0, 0)
                Forms.BeginGroup()
                items(164) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(16) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(44) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(50) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                items(51) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'Variable 5
                qs = ComposeText(StringTable2.GetText(632721), StringTable2.GetText(97878))
                items(151) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632732), 0, 0, 0)
                Forms.BeginGroup()
                items(165) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(19) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(52) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(54) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                items(55) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'Variable 6
                qs = ComposeText(StringTable2.GetText(632753), StringTable2.GetText(106412))
                items(152) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 428, col1, heightS, btnCols, StringTable2.GetText(632764), 0, 0, 0)
                Forms.BeginGroup()
                items(166) = Forms.BuildCheckBox("", 0, 426, mB, "", 0, 0)
                items(22) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 0, 1219, 2697, rowS, maG, listCols, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(56) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(587623), "", 2698, 0, seG, sdG, boxHeight, "", 0, 0, 0, 0)
                items(58) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157822), StringTable2.GetText(632618), 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                Forms.EndGroup()
                items(59) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(157756), "", 1222, 2699, width1, sdG, 20, "", 0, 0, 0)
                '-----------------------------------------------------------------------------------------------------------------------------------------------------
                'End Variables
                items(244) = Forms.BuildHeading(StringTable2.GetText(558006), 0, 0, 0)
                items(69) = Forms.FormatVertSpacer(-6)
                items(62) = Forms.BuildLabelTitle(StringTable2.GetText(132565), 0, 0, 0, 0)
                Forms.BeginGroup()
                items(256) = Forms.BuildLabelTitle(StringTable2.GetText(403011), heightS, 0, 0, 0)
                ' This second title row uses rowE = 275, the same value the combos below receive
                ' as an offset.
                items(257) = Forms.BuildLabelTitle(StringTable2.GetText(632785), rowE, 0, 0, 0)
                Forms.EndGroup()
                items(28) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, "", 1, 1385, 425, 42, 0, 4, Forms.FormatRange(q8, ""), 0, 0, 0)
                Forms.BeginGroup()
                ' Six box-and-combo pairs follow. Each box uses 429 with col1, heightS and mG = 3,
                ' and each combo uses 1220 and 430 with heightL = 350, rowE and mA = 3. In the
                ' first pair both controls sit inside the group; in the other five only the combo
                ' does.
                items(148) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632846), 0, 0, 0)
                items(180) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(203) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632861), 0, 0, 0)
                Forms.BeginGroup()
                items(204) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(205) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632874), 0, 0, 0)
                Forms.BeginGroup()
                items(206) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(211) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632887), 0, 0, 0)
                Forms.BeginGroup()
                items(212) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(216) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632900), 0, 0, 0)
                Forms.BeginGroup()
                items(217) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(220) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, "", StringTable2.GetText(539774), 429, col1, heightS, mG, StringTable2.GetText(632913), 0, 0, 0)
                Forms.BeginGroup()
                items(221) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, "", StringTable2.GetText(339307), 1220, 430, heightL, rowE, mA, "", 0, 0, 0)
                Forms.EndGroup()
                items(235) = Forms.BuildHeading(StringTable2.GetText(527420), 0, 0, 0)
                tLabel = StringTable2.GetText(632926)
                ' tLabel2 is the 632945 text, then tLabel four times, then the 632956 text. Unlike
                ' the other list contents, it is passed straight to BuildList without going
                ' through FormatRange.
                tLabel2 = StringTable2.GetText(632945) & tLabel & tLabel & tLabel & tLabel & StringTable2.GetText(632956)
                items(167) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(594736), 0, 1371, 431, 150, 0, 60, tLabel2, 0, 0, 0)
                Forms.BeginGroup()
                ' Forms.Position is read at this point in the sequence, plus 320 here and 240 in
                ' the next call. Moving these lines relative to earlier builder calls can change
                ' the value passed.
                items(169) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(594749), StringTable2.GetText(20294), 1373, 1523, 50, Forms.Position + 320, 220, "", 0, 0, 0)
                items(100) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633023), 0, 1387, 1519, 42, Forms.Position + 240, 212, "", 0, 0, 0)
                ' Only the caption depends on ReportSettings.OutputMode: 0 selects the 132502 text
                ' and any other value selects 28138. The remaining arguments are the same, and
                ' slot 170 is written in both branches.
                If ReportSettings.OutputMode = 0 Then
                    items(170) = Forms.FormatActionCommand(StringTable2.GetText(132502), 409, 567, 0, 60, 0, 0)
                Else
                    items(170) = Forms.FormatActionCommand(StringTable2.GetText(28138), 409, 567, 0, 60, 0, 0)
                End If
                Forms.EndGroup()
                ' These two scroll text boxes share the same size arguments (10, 530,
                ' Forms.Position, 60). They differ in the identifiers 432 and 408 and in the
                ' second-to-last argument, 0 versus 1.
                items(8) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxScroll_33, StringTable2.GetText(89021), "", 432, 10, 530, Forms.Position, 60, "", 0, 0, 0, 1)
                items(168) = Forms.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBoxScroll_33, StringTable2.GetText(317775), "", 408, 10, 530, Forms.Position, 60, "", 0, 0, 1, 1)
                items(17) = Forms.BuildCheckBox(StringTable2.GetText(447695), 1, 2552, 95, "", 0, 0)
                Forms.BeginGroup()
                items(171) = Forms.FormatActionCommand(StringTable2.GetText(594810), 200, 362, 0, 0, 0, 0)
                Forms.EndGroup()
                ' A second Push with 130 instead of 125 comes before the next heading. Everything
                ' from here on is built after this call, so it must stay ahead of them.
                Forms.Push(130, 200, True)
                items(258) = Forms.BuildHeading(StringTable2.GetText(46964), 0, 0, 0)
                qs = ""
                text = StringTable2.GetText(633086)
                text1 = StringTable2.GetText(633125)
                text2 = StringTable2.GetText(633164)
                ' qs has five segments joined by the 37146 text. The first three are text1 text2,
                ' the fourth is text & text2, and the fifth is text & text1. The empty assignment
                ' just above is overwritten here before qs is read.
                qs = text1 & text2 & StringTable2.GetText(37146) & text1 & text2 & StringTable2.GetText(37146) & text1 & text2 & StringTable2.GetText(37146) & text & text2 & StringTable2.GetText(37146) & text & text1
                ' Slot 12 gets an empty content string, while slot 13 gets the qs built above
                ' through FormatRange.
                items(12) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633169), 1, 1184, 2595, 0, 0, 0, "", 0, 0, 0)
                items(13) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(633202), 0, 1217, 2685, 0, 0, 0, Forms.FormatRange(qs, ""), 0, 0, 0)
                items(6) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(633235), StringTable2.GetText(539774), 2692, 0, 0, 0, "", 0, 0, 0)
                items(5) = Forms.BuildSingleVarBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVarOutput_49, StringTable2.GetText(633274), StringTable2.GetText(539869), 2691, 0, 0, 0, "", 0, 0, 0)
                items(132) = Forms.BuildSubHeading(StringTable2.GetText(633311), 0, 0, 0, 0)
                ' SetColumnWidths(205, 110) is called again before each run of combos (here, after
                ' the next sub-heading, and after the next heading). Removing one of these calls
                ' leaves the run after it with whatever widths the preceding builders leave on
                ' Forms.
                Forms.SetColumnWidths(205, 110)
                items(49) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633390), StringTable2.GetText(20303), 69, 2722, 0, 0, 0, "", 0, 0, 0)
                items(200) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633451), StringTable2.GetText(91450), 69, 2723, 0, 0, 0, "", 0, 0, 0)
                items(198) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(550388), StringTable2.GetText(28068), 1218, 2684, 0, 0, 0, "", 0, 0, 0)
                items(228) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633512), StringTable2.GetText(605780), 1182, 2681, 0, 0, 0, "", 0, 0, 0)
                items(133) = Forms.BuildSubHeading(StringTable2.GetText(619479), 0, 0, 0, 0)
                Forms.SetColumnWidths(205, 110)
                items(47) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633557), StringTable2.GetText(564113), 266, 2724, 0, 0, 0, "", 0, 0, 0)
                items(48) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(583051), StringTable2.GetText(564113), 267, 2679, 0, 0, 0, "", 0, 0, 0)
                items(53) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(581945), StringTable2.GetText(633588), 1182, 2593, 0, 0, 0, "", 0, 0, 0)
                items(46) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633597), StringTable2.GetText(91445), 69, 2680, 0, 0, 0, "", 0, 0, 0)
                items(45) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(542568), StringTable2.GetText(5837), 69, 950, 0, 0, 0, "", 0, 0, 0)
                items(242) = Forms.BuildHeading(StringTable2.GetText(546585), 0, 0, 0)
                Forms.SetColumnWidths(205, 110)
                ' Slots 201, 253 and 254 share the identifiers 140 and 542. Slots 253 and 254 also
                ' share the 576620 text, and their labels differ.
                items(201) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633638), StringTable2.GetText(633691), 140, 542, 0, 0, 0, "", 0, 0, 0)
                items(253) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633702), StringTable2.GetText(576620), 140, 542, 0, 0, 0, "", 0, 0, 0)
                items(254) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633731), StringTable2.GetText(576620), 140, 542, 0, 0, 0, "", 0, 0, 0)
                items(199) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(633766), StringTable2.GetText(20309), 69, 2721, 0, 0, 0, "", 0, 0, 0)
                ' This Push passes two arguments instead of the three used earlier, so any default
                ' for the third comes from the LayoutState method, not from here.
                Forms.Push(110, 110)
                items(156) = Forms.BuildHeading(StringTable2.GetText(540407), 0, 0, 0)
                items(73) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(13119), StringTable2.GetText(540441), 9, 2720, 0, 0, 58, "", 0, 0, 0)
                items(155) = Forms.BuildHeading(StringTable2.GetText(540276), 0, 0, 0)
                ' BeginColumn opens a run of checkboxes. Slots 25, 135 and 136 pass 0 as their
                ' second argument and Forms.Position + 22 as their offset, so each one reads the
                ' position left by the builds before it.
                Forms.BeginColumn()
                items(77) = Forms.BuildCheckBox(StringTable2.GetText(529888), 1, 433, 0, "", 0, 0)
                items(78) = Forms.BuildCheckBox(StringTable2.GetText(633791), 1, 434, 0, "", 0, 0)
                items(23) = Forms.BuildCheckBox(StringTable2.GetText(591413), 1, 435, 0, "", 0, 0)
                items(25) = Forms.BuildCheckBox(StringTable2.GetText(633828), 0, 436, Forms.Position + 22, "", 0, 0)
                items(57) = Forms.BuildCheckBox(StringTable2.GetText(633865), 1, 437, 0, "", 0, 0)
                items(86) = Forms.BuildCheckBox(StringTable2.GetText(633928), 1, 438, 0, "", 0, 0)
                items(135) = Forms.BuildCheckBox(StringTable2.GetText(634009), 0, 439, Forms.Position + 22, "", 0, 0)
                ' spacer receives a vertical spacer string that is never stored in items. Calling
                ' FormatVertSpacer can still act on Forms, so removing the call may change later
                ' positions.
                Dim spacer As String = Forms.FormatVertSpacer(10)
                items(252) = Forms.BuildCheckBox(StringTable2.GetText(634058), 1, 1554, 0, "", 0, 0)
                Forms.StartSection()
                Forms.NewColumn()
                ' After StartSection and NewColumn, SetTop(360) is applied before the second
                ' column's checkboxes. Those six builds must stay between this call and
                ' EndSection.
                Forms.SetTop(360)
                items(88) = Forms.BuildCheckBox(StringTable2.GetText(634105), 1, 440, 0, "", 0, 0)
                items(26) = Forms.BuildCheckBox(StringTable2.GetText(634156), 1, 441, 0, "", 0, 0)
                items(136) = Forms.BuildCheckBox(StringTable2.GetText(634225), 0, 442, Forms.Position + 22, "", 0, 0)
                items(24) = Forms.BuildCheckBox(StringTable2.GetText(634268), 0, 443, 0, "", 0, 0)
                items(18) = Forms.BuildCheckBox(StringTable2.GetText(634313), 0, 444, 0, "", 0, 0)
                items(21) = Forms.BuildCheckBox(StringTable2.GetText(634354), 0, 445, 0, "", 0, 0)
                Forms.EndSection()
                items(157) = Forms.BuildHeading(StringTable2.GetText(596037), 0, 0, 0)
                items(248) = Forms.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(596068), StringTable2.GetText(91440), 627, 413, 50, 0, 260, "", 0, 0, 0)
                items(241) = Forms.BuildHeading(StringTable2.GetText(544322), 0, 0, 0)
                items(74) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(541395), 0, 3, 207, 0, 0, 0, "", 0, 0, 0)
                Forms.BeginColumn()
                ' SetListHeight(70) applies before the first column's five lists. After NewColumn,
                ' SetListLayout(250, 120, 70) passes the same 70 along with two further values for
                ' the second column's lists.
                Forms.SetListHeight(70)
                items(80) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634383), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(81) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(557020), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(82) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(557007), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(83) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634412), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(84) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(577559), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                Forms.NewColumn()
                Forms.SetListLayout(250, 120, 70)
                ' In the second column, the third argument varies by list (3, 5, 5, 1, 2) while
                ' 132 and 38 stay fixed. The first column uses 5 for all five lists.
                items(85) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634443), 3, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(87) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634468), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(72) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634493), 5, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(89) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634516), 1, 132, 38, 0, 0, 0, "", 0, 0, 0)
                items(90) = Forms.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(634543), 2, 132, 38, 0, 0, 0, "", 0, 0, 0)
                ' The final Push with 100 and 120 comes before the last heading, checkbox and
                ' label titles.
                Forms.Push(100, 120)
                items(96) = Forms.BuildHeading(StringTable2.GetText(541470), 0, 0, 0)
                items(75) = Forms.BuildCheckBox(StringTable2.GetText(541495), 1, 226, 0, "", 0, 0)
                items(102) = Forms.BuildLabelTitle(StringTable2.GetText(541522), 0, 0, 0, 0)
                Forms.BeginGroup()
                items(103) = Forms.BuildLabelTitle(StringTable2.GetText(541563), 207, 0, 0, 0)
                Forms.EndGroup()
                '======================================================
                'Place Charts:
                '-------------------------------------------------------------------------
                items(31) = Forms.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart1_71, 32, items, 2, 0, 0, 1, 1, 0, 0, 0)
                Forms.BeginGroup()
                items(64) = Forms.FormatButtonLine(BRAVATRO.Enums._ButtonType.ButtonBarChart2_72, 65, items, 2, 210, 0, 1, 1, 0, 0, 0)
                Forms.EndGroup()
        End Select

    End Sub
End Module
End Namespace
