' Builds arrays of script strings that describe dialog controls for chart programs, picked by a
' numeric program code. BuildLayoutForCode fills codes 75 and 78 itself and passes 74, 76 and 79
' to BuildPlotButtons, which derives a button type, a help text and three flags from the code and
' then fills a shared template. Both routines return their results through ByRef parameters: the
' program name, the highest script index, and the array, which ReDim recreates so that earlier
' contents are dropped. Every control string comes from the same layout object, starting from a
' Push call. Slots are filled out of index order, some stay Nothing, and the plot or button-line
' call that receives the array comes last.
Imports BRAVATRO

Namespace Charting
Module PlotButtonLayouts

    ''' <summary>
    ''' Codes that match no case, and code 72, whose case has no statements, leave all four ByRef
    ''' outputs as the caller passed them. VB does not fall through, so 72 does not run the 74
    ''' branch.
    ''' </summary>
    Public Sub BuildLayoutForCode(ByRef intProgram As Int32, ByRef strProgramName As String, ByRef intScripts As Int32, ByRef strScript() As String, ByRef layout As ButtonFactory.LayoutState)

        Select Case intProgram
            Case Is = 72
            Case Is = 74

                ' The ByRef intProgram goes into BuildPlotButtons' ByVal parameter, so the callee
                ' cannot change the caller's code.
                Call BuildPlotButtons(intProgram, strProgramName, intScripts, strScript, layout)

            Case Is = 75
                strProgramName = StringTable2.GetText(527551)

                ' intScripts holds the highest index, not the count. ReDim strScript(9) creates
                ' ten elements, 0 to 9, all Nothing. Slots 0 and 7 are never assigned here.
                intScripts = 9
                ReDim strScript(intScripts)

                ' The builder calls below run on the shared layout object in the order written,
                ' which differs from the index order. For example, slot 8 gets the heading first
                ' and slot 4 gets the list after the spacer in slot 5.
                layout.Push(110, 200)
                strScript(8) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                strScript(1) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562308), StringTable2.GetText(539774), 1286, 0, 0, 0, "", 0, 0, 0)
                strScript(2) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(562285), StringTable2.GetText(539774), 1287, 0, 0, 0, "", 0, 0, 0)
                strScript(3) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(574002), StringTable2.GetText(539774), 1288, 0, 0, 0, "", 0, 0, 0)
                strScript(5) = layout.FormatVertSpacer(10)
                strScript(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 110, 0, 0, "", 0, 0, 0)
                strScript(9) = layout.BuildHeading(StringTable2.GetText(139230), 0, 0, 0)
                ' This runs after every other slot has been assigned, so the array it receives
                ' already holds the heading, boxes, spacer and list. The 7 and the trailing 0 are
                ' passed unchanged.
                strScript(6) = layout.BuildContourPlot(Enums._ContourSubType.Plot, 7, strScript, 0)

            Case Is = 76

                Call BuildPlotButtons(intProgram, strProgramName, intScripts, strScript, layout)

            Case Is = 78

                strProgramName = StringTable2.GetText(527551)

                ' ReDim strScript(12) gives indices 0 to 12. Slots 0, 5, 6 and 7 stay Nothing in
                ' this layout.
                intScripts = 12
                ReDim strScript(intScripts)

                layout.Push(125, 110)
                strScript(8) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)
                ' The multi-line box type takes its arguments in another arrangement than the
                ' single-variable calls: the "" sits one position later. Keep each call's argument
                ' pattern matched to its button type.
                strScript(1) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(574025), StringTable2.GetText(539593), 1166, 3, 420, 0, 0, "", 0, 0)
                strScript(2) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(574060), StringTable2.GetText(539869), 797, 200, 0, 0, "", 0, 0, 0)
                strScript(3) = layout.BuildCheckBox(StringTable2.GetText(574097), 0, 796, 0, "", 0, 0)
                strScript(9) = layout.BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
                strScript(4) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
                strScript(11) = layout.BuildList(Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
                strScript(12) = layout.BuildHeading(StringTable2.GetText(338204), 0, 0, 0)
                ' The histogram call comes last so that it receives the array with slots 1 to 4,
                ' 8, 9, 11 and 12 already set.
                strScript(10) = layout.BuildHistogram(Enums._HistoPlotSubType.Regular, 7, strScript, 0)

            Case Is = 79

                Call BuildPlotButtons(intProgram, strProgramName, intScripts, strScript, layout)

        End Select

    End Sub

    ''' <summary>
    ''' Codes come in pairs, such as 74/110 and 76/112. The second code of each pair (and 392) sets
    ''' bHasX, which adds slot 3. If the code matches no case, _ButtonType keeps its enum default
    ''' and strHelpFile stays "".
    ''' </summary>
    Friend Sub BuildPlotButtons(ByVal intProgram As Int32, ByRef strProgramName As String, ByRef intScripts As Int32, ByRef strScript() As String, ByRef layout As ButtonFactory.LayoutState)

        ' blnOneVar is set only by 391 and 392. blnHasY is set only by 74, 110, 116 and 117.
        Dim blnOneVar As Boolean = False, blnHasY As Boolean = False
        Dim bHasX As Boolean = False

        Dim strHelpFile As String = ""

        Dim _ButtonType As Enums._ButtonType

        Select Case intProgram
            Case Is = 74 'box plot
                _ButtonType = Enums._ButtonType.ButtonBoxPlot1_61
                strHelpFile = StringTable2.GetText(38951)
                blnHasY = True
            Case Is = 110 'box plot
                _ButtonType = Enums._ButtonType.ButtonBoxPlot2_62
                strHelpFile = StringTable2.GetText(38951)
                bHasX = True
                blnHasY = True
            Case Is = 76
                _ButtonType = Enums._ButtonType.ButtonDotPlot1_65
                strHelpFile = StringTable2.GetText(39093)
            Case Is = 112
                _ButtonType = Enums._ButtonType.ButtonDotPlot2_66
                strHelpFile = StringTable2.GetText(39093)
                bHasX = True
            Case Is = 79
                _ButtonType = Enums._ButtonType.ButtonPercentilePlot1_69
                strHelpFile = StringTable2.GetText(94537)
            Case Is = 113
                _ButtonType = Enums._ButtonType.ButtonPercentilePlot2_70
                strHelpFile = StringTable2.GetText(94537)
                bHasX = True
            Case Is = 82
                _ButtonType = Enums._ButtonType.ButtonDensityPlot1_63
                strHelpFile = StringTable2.GetText(94599)
            Case Is = 114
                _ButtonType = Enums._ButtonType.ButtonDensityPlot2_64
                strHelpFile = StringTable2.GetText(94599)
                bHasX = True
            Case Is = 88
                _ButtonType = Enums._ButtonType.ButtonErrorBarPlot1_67
                strHelpFile = StringTable2.GetText(94568)
            Case Is = 111
                _ButtonType = Enums._ButtonType.ButtonErrorBarPlot2_68
                strHelpFile = StringTable2.GetText(94568)
                bHasX = True
            ' Codes 391 and 392 reuse the error-bar button types of 88 and 111 and differ only in
            ' setting blnOneVar, which switches to the one-variable layout below.
            Case Is = 391
                _ButtonType = Enums._ButtonType.ButtonErrorBarPlot1_67
                strHelpFile = StringTable2.GetText(94568)
                blnOneVar = True
            Case Is = 392
                _ButtonType = Enums._ButtonType.ButtonErrorBarPlot2_68
                strHelpFile = StringTable2.GetText(94568)
                bHasX = True
                blnOneVar = True
            Case Is = 176
                _ButtonType = Enums._ButtonType.ButtonHistogram1_81
                strHelpFile = StringTable2.GetText(39110)
            Case Is = 115
                _ButtonType = Enums._ButtonType.ButtonHistogram2_82
                strHelpFile = StringTable2.GetText(39110)
                bHasX = True
            Case Is = 116
                _ButtonType = Enums._ButtonType.ButtonComboPlot1_95
                strHelpFile = StringTable2.GetText(532523)
                blnHasY = True
            Case Is = 117
                _ButtonType = Enums._ButtonType.ButtonComboPlot2_96
                bHasX = True
                strHelpFile = StringTable2.GetText(532523)
                blnHasY = True
        End Select


        strProgramName = StringTable2.GetText(527551)
        intScripts = 33
        ' intScripts is 33, so the array runs from 0 to 33. Slots 0, 5, 12 to 14, 17 to 20 and 22
        ' to 24 are never assigned on any path.
        ReDim strScript(intScripts)

        If blnOneVar Then
            ' This Push passes a third argument, True, which the two-argument Push in the other
            ' branch does not. Slots 25 to 29 are filled only on this path.
            layout.Push(180, 200, True)
            strScript(30) = layout.BuildHeading((StringTable2.GetText(527551)), 0, 0, 0)
            strScript(1) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574176)), (StringTable2.GetText(539774)), 2324, 0, 0, 0, "", 0, 0, 0)
            strScript(25) = layout.BuildList(Enums._ButtonType.List_1, (StringTable2.GetText(574205)), 1, 1537, 2325, 330, 0, 0, (StringTable2.GetText(574240)), 0, 0, 0)
            strScript(26) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574295)), (StringTable2.GetText(539869)), 2326, 0, 0, 0, "", 0, 0, 0)
            strScript(27) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574334)), (StringTable2.GetText(539869)), 2328, 0, 0, 0, "", 0, 0, 0)
            strScript(28) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574389)), (StringTable2.GetText(539869)), 2327, 0, 0, 0, "", 0, 0, 0)
            strScript(29) = layout.FormatVertSpacer(10)
            ' Slots 4 and 6 are skipped on this path, so blnHasY has no effect here.
            strScript(2) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574444)), (StringTable2.GetText(539869)), 1161, 0, 0, 0, "", 0, 0, 0)
            If bHasX Then
                strScript(3) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574501)), (StringTable2.GetText(539869)), 1285, 0, 0, 0, "", 0, 0, 0)
            End If
        Else
            layout.Push(180, 200)
            strScript(30) = layout.BuildHeading((StringTable2.GetText(527551)), 0, 0, 0)
            ' Worked example: code 110 gives blnOneVar False, bHasX True and blnHasY True, so this
            ' branch fills slots 1, 2, 3, 4 and 6. Code 76 sets neither flag and fills only 1, 2
            ' and 4.
            strScript(1) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxVarsMultiLine_0, (StringTable2.GetText(574025)), (StringTable2.GetText(539593)), 1164, 3, 390, 0, 0, "", 0, 0)
            strScript(2) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574444)), (StringTable2.GetText(539869)), 1161, 0, 0, 0, "", 0, 0, 0)
            If bHasX Then
                strScript(3) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574501)), (StringTable2.GetText(539869)), 1285, 0, 0, 0, "", 0, 0, 0)
            End If
            strScript(4) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(542257)), (StringTable2.GetText(539869)), 140, 0, 0, 0, "", 0, 0, 0)
            If blnHasY Then
                strScript(6) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(553843)), (StringTable2.GetText(539869)), 1154, 0, 0, 0, "", 0, 0, 0)
            End If
        End If
        ' Everything from here runs for both layouts. The five boxes that follow differ only in
        ' their label text and all pass the same number, 139.
        strScript(31) = layout.BuildSubHeading((StringTable2.GetText(574556)), 0, 0, 0, 0)
        strScript(7) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574627)), (StringTable2.GetText(539869)), 139, 0, 0, 0, "", 0, 0, 0)
        strScript(8) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574662)), (StringTable2.GetText(539869)), 139, 0, 0, 0, "", 0, 0, 0)
        strScript(9) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574697)), (StringTable2.GetText(539869)), 139, 0, 0, 0, "", 0, 0, 0)
        strScript(10) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574732)), (StringTable2.GetText(539869)), 139, 0, 0, 0, "", 0, 0, 0)
        strScript(11) = layout.BuildSingleVarBox(Enums._ButtonType.TextBoxSingleVar_5, (StringTable2.GetText(574767)), (StringTable2.GetText(539869)), 139, 0, 0, 0, "", 0, 0, 0)
        strScript(32) = layout.BuildHeading((StringTable2.GetText(545639)), 0, 0, 0)
        ' SetIndent runs on the layout before the two lists are built. The list calls in case 78
        ' have no such call before them.
        Call layout.SetIndent(110, 110)
        strScript(15) = layout.BuildList(Enums._ButtonType.List_1, (StringTable2.GetText(544291)), 0, 5, 278, 0, 0, 0, "", 0, 0, 0)
        strScript(16) = layout.BuildList(Enums._ButtonType.List_1, (StringTable2.GetText(541443)), 0, 4, 285, 0, 0, 0, "", 0, 0, 0)
        ' This heading joins the help text chosen by the code with a fixed string. An unmatched
        ' code would leave only the fixed part.
        strScript(33) = layout.BuildHeading((strHelpFile & StringTable2.GetText(54768)), 0, 0, 0)
        ' The button line is built last, so the array it receives already holds every slot this
        ' routine assigns. _ButtonType carries the per-code choice made at the top.
        strScript(21) = layout.FormatButtonLine(_ButtonType, 22, strScript, 0, 0, 0, 1, 1, 0, 0, 0)

    End Sub

End Module
End Namespace
