' Fills a dialog description for a macro number: a title, a control count and a string array whose
' slots are filled by LayoutState builder calls in a fixed order. All parameters are ByRef, so the
' caller sees the new title, count and array, and the layout state is threaded through every
' builder call. Rows are built by bracketing a call between BeginRow and EndRow. Only macro 260
' has a body.
Namespace Charting
Module ControlSetup
    Sub ConfigureControls(ByRef macroNumber As Integer, ByRef title As String, ByRef controlCount As Integer, ByRef controls As String(), ByRef layout As ButtonFactory.LayoutState)
        ' Visual Basic cases do not fall through, so macro numbers 251 to 259 match here but leave
        ' every argument unchanged, and any other number does the same.
        Select Case macroNumber

            Case 251
            Case 252
            Case 253
            Case 254
            Case 255
            Case 256
            Case 257
            Case 258
            Case 259
            Case 260
                title = StringTable2.GetText(635421)
                controlCount = 33
                ' ReDim without Preserve drops the caller's array and makes indices 0 to 33, so 34
                ' slots. Slots are filled out of order, and 0, 16, 17, 18, 28, 31 and 33 stay
                ' Nothing.
                ReDim controls(controlCount)
                layout.Push(80, 460)
                controls(25) = layout.BuildHeading(StringTable2.GetText(635432), 0, 0, 0)
                controls(1) = layout.BuildOption(StringTable2.GetText(635449), StringTable2.GetText(635470), 2116, 0, 0, 0, "", 0, 0, 0)
                controls(3) = layout.BuildOption(StringTable2.GetText(635529), StringTable2.GetText(635470), 2117, 0, 0, 0, "", 0, 0, 0)
                controls(5) = layout.BuildOption(StringTable2.GetText(635548), StringTable2.GetText(635565), 2115, 0, 0, 0, "", 0, 0, 0)
                controls(32) = layout.BuildHeading(StringTable2.GetText(635668), 0, 0, 0)
                ' Passed as the offset argument only to the second item of each row pair, while
                ' the first item gets 0.
                Dim offset = 305
                ' Takes effect before the two label titles and the ten variable boxes below, which
                ' do not change it.
                layout.SetSize(2, 200)
                controls(29) = layout.BuildLabelTitle(StringTable2.GetText(635781), 0, 0, 0, 0)
                ' The second label goes between BeginRow and EndRow, so it is built in row mode
                ' with offset 305.
                layout.BeginRow()
                controls(30) = layout.BuildLabelTitle(StringTable2.GetText(635848), offset, 0, 0, 0)
                layout.EndRow()
                ' The five pairs below repeat one pattern: an even slot with id 2120 and offset 0,
                ' then an odd slot with id 2121 inside BeginRow/EndRow with offset 305. Slots 6
                ' and 7 through 14 and 15 all reuse these two ids.
                controls(6) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2120, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                controls(7) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2121, 0, offset, 0, "", 0, 0, 0)
                layout.EndRow()
                controls(8) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2120, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                controls(9) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2121, 0, offset, 0, "", 0, 0, 0)
                layout.EndRow()
                controls(10) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2120, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                controls(11) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2121, 0, offset, 0, "", 0, 0, 0)
                layout.EndRow()
                controls(12) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2120, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                controls(13) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2121, 0, offset, 0, "", 0, 0, 0)
                layout.EndRow()
                controls(14) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2120, 0, 0, 0, "", 0, 0, 0)
                layout.BeginRow()
                controls(15) = layout.BuildVariableBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_31, "", StringTable2.GetText(539869), 2121, 0, offset, 0, "", 0, 0, 0)
                layout.EndRow()
                controls(26) = layout.BuildHeading(StringTable2.GetText(635913), 0, 0, 0)
                ' The size is set again before the second list, so both variable lists are built
                ' after the same SetSize(185, 140) call.
                layout.SetSize(185, 140)
                ' Only the list slot and id differ between this group and the matching one under
                ' heading 27: list 2118 into slot 2 here, list 2119 into slot 4 there.
                controls(2) = layout.BuildVariableList(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_30, StringTable2.GetText(635956), StringTable2.GetText(558068), 2118, 1, 360, 0, 0, "", 0, 0)
                controls(21) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(636009), "", 2123, 0, 0, 0, 0, "", 0, 0, 0, 0)
                controls(22) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(636044), "", 2124, 0, 0, 0, 0, "", 0, 0, 0, 0)
                controls(19) = layout.BuildCheckBox(StringTable2.GetText(636077), 1, 2122, 0, "", 0, 0)
                controls(27) = layout.BuildHeading(StringTable2.GetText(636136), 0, 0, 0)
                layout.SetSize(185, 140)
                controls(4) = layout.BuildVariableList(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_30, StringTable2.GetText(636179), StringTable2.GetText(558068), 2119, 1, 360, 0, 0, "", 0, 0)
                ' Ids 2123, 2124 and 2122 are reused from the first group. Only the array slots
                ' 23, 24 and 20 tell these controls apart from slots 21, 22 and 19.
                controls(23) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(636009), "", 2123, 0, 0, 0, 0, "", 0, 0, 0, 0)
                controls(24) = layout.BuildTextBox(BRAVATRO.Enums._ButtonType.TextBox_3, StringTable2.GetText(636044), "", 2124, 0, 0, 0, 0, "", 0, 0, 0, 0)
                controls(20) = layout.BuildCheckBox(StringTable2.GetText(636077), 1, 2122, 0, "", 0, 0)
        End Select
    End Sub
End Module
End Namespace
