' Handles mouse and input events for a tabbed panel form: switching the active tab and its layout
' panel, and copying edits from text boxes, date pickers and combo boxes into the matching entries
' of Records. Each input handler finds the control's position in its control array with
' Array.IndexOf and uses that same index for Records, Label1 and the other arrays, so those arrays
' run in parallel. The validating, validated and leave handlers store the value and then pass it
' on to FrameNavigator.DispatchEntryAction when the record has rows and the control is enabled.
' Most handlers then run refreshes picked by ProcIdNum, but only in Mode 0. Three handlers keep a
' Static pending flag, so a call nested inside their own text update skips the cleanup.
Imports Charting
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    Public Sub TabButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Only the left button switches tabs, and any other button returns before DoEvents as
        ' well.
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        ' Tabs are numbered from 1, as the loop below shows, so this index also picks the entries
        ' in TabButtonPanel1, the spacer arrays and LayoutPanel1.
        Dim button As Integer = Array.IndexOf(TabButton1, sender)

        LayoutFlag = False
        ' Clicking the tab that is already active skips all restyling and goes straight to
        ' DoEvents.
        If button <> ActiveTabIndex Then

            ' An ActiveTabIndex of 0 means no tab is active yet, so there is no old tab to
            ' restyle.
            If ActiveTabIndex > 0 Then
                TabButton1(ActiveTabIndex).TabStop = False
                TabButton1(ActiveTabIndex).Font = TabFont(FontStyle.Regular)
                TabButtonPanel1(ActiveTabIndex).BackColor = Color.Transparent
                TabButtonPanel1(ActiveTabIndex).BackColor2 = Color.Transparent
                TabButtonPanel1(ActiveTabIndex).BorderStyle = BorderStyle.None
                ' The deselected tab's inner spacer takes the procedure form's back colour to
                ' blend with the background, while the selected tab's spacer below turns white to
                ' join the tab to its white panel.
                TabSpacerSilverInside1(ActiveTabIndex).BackColor = FindProcForm().BackColor
                TabSpacerSilverInside1(ActiveTabIndex).Refresh()
                TabSpacerWhite1(ActiveTabIndex).Refresh()
                TabSpacerSilver1(ActiveTabIndex).Visible = False
                TabSpacerWhite1(ActiveTabIndex).Visible = False
                TabButtonPanel1(ActiveTabIndex).Refresh()
            End If

            TabButton1(button).TabStop = True
            TabButton1(button).Font = TabFont(FontStyle.Bold)
            TabButtonPanel1(button).BackColor = Color.White
            TabButtonPanel1(button).BackColor2 = Color.White
            TabButtonPanel1(button).BorderStyle = BorderStyle.FixedSingle
            TabSpacerSilverInside1(button).BackColor = Color.White
            TabSpacerSilverInside1(button).Refresh()
            TabSpacerWhite1(button).Refresh()
            TabSpacerSilver1(button).Visible = True
            TabSpacerWhite1(button).Visible = True
            TabButtonPanel1(button).Refresh()


            ' ActiveTabIndex must be updated here so that the next switch restyles this tab as the
            ' old one, and DefaultButton follows it.
            ActiveTabIndex = button
            DefaultButton = TabButton1(button)
            LayoutPanel1(button).Enabled = True
            LayoutPanel1(button).BringToFront()
            LayoutPanel1(button).Focus()
            GetTitleLabel().Text = TabButton1(button).Text

            ' Every other layout panel is disabled, so only the front panel takes input. For
            ' example, switching from tab 2 to tab 3 with NumTabs = 4 leaves panels 1, 2 and 4
            ' disabled.
            For ctr As Integer = 1 To NumTabs
                If ctr <> button Then
                    LayoutPanel1(ctr).Enabled = False
                End If
            Next
        End If
        ' This runs on every left click, even one on the active tab, and lets the queued repaints
        ' from the refreshes above be processed.
        Application.DoEvents()

    End Sub

    ' The regular and bold tab fonts, made once and shared by every switch.
    Private ReadOnly TabFonts(1) As Drawing.Font

    Private Function TabFont(ByVal style As FontStyle) As Drawing.Font
        ' Slot 1 holds bold and slot 0 any other style. This file asks only for Regular and Bold,
        ' so here slot 0 is the regular font.
        Dim i As Integer = If(style = FontStyle.Bold, 1, 0)
        ' Each font is built on first request from the main form's font and then reused, so later
        ' tab switches create no new fonts.
        If TabFonts(i) Is Nothing Then TabFonts(i) = New Drawing.Font(GetMainForm().Font, style)
        Return TabFonts(i)
    End Function

    Private Sub OnTextBoxValidating(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Static keeps the flag between calls. It is 1 only while the text is being rewritten, so
        ' a nested call raised by that rewrite skips the cleanup and the dispatch.
        Static PendingStep As Integer
        Dim TextBoxId As Integer = Array.IndexOf(Textbox1, sender)

        If PendingStep = 0 Then
            PendingStep = 1
            Dim tempstring As String = Textbox1(TextBoxId).Text
            ' Single-line boxes lose every carriage return (13) and line feed (10), while
            ' multi-line boxes keep their text as typed.
            If Not Textbox1(TextBoxId).AcceptsReturn Then
                Dim AddString As String = System.Char.ConvertFromUtf32(13)
                FormatHelpers.RemoveSubstring(tempstring, AddString)
                AddString = System.Char.ConvertFromUtf32(10)
                FormatHelpers.RemoveSubstring(tempstring, AddString)
            End If

            Textbox1(TextBoxId).Text = tempstring
            PendingStep = 0

            ' The value is stored untrimmed here, whereas the leave and validated handlers Trim it
            ' before storing.
            Records(TextBoxId).VarValue(0) = Textbox1(TextBoxId).Text

            If Records(TextBoxId).NumRows > 0 Then
                If Textbox1(TextBoxId).Enabled Then
                    ' Each handler passes its own action number: 4 here, 19 for the date picker, 5
                    ' on leave and 2 on validated.
                    FrameNavigator.DispatchEntryAction(4, TextBoxId, Records, Me)
                End If
            End If
        End If

        ' This refresh runs on every validation, including calls that the pending flag skipped
        ' above. The procedures below are this program's own (Mode 0): a panel whose records come
        ' from the caller (AppLayout's, whose procedure numbers overlap these) runs none of them.
        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            Case Is = 332, 335, 336, 337, 338
                RefreshResults()
            Case Is = 339, 349, 350, 351
                AlgControlSub_KaplanMeier()
        End Select

    End Sub


    Private Sub OnDatePickerValidating(ByVal sender As Object, ByVal e As System.EventArgs)

        ' This is the same re-entry guard as in the text-box validating handler.
        Static PendingPhase As Integer
        Dim TextBoxId As Integer = Array.IndexOf(DateTime1, sender)

        If PendingPhase = 0 Then
            PendingPhase = 1
            Dim tempstring As String = DateTime1(TextBoxId).Text
            DateTime1(TextBoxId).Text = tempstring
            PendingPhase = 0

            ' The record holds the picked date as an OLE Automation number rather than text. For
            ' example, noon on 1 January 1900 is stored as 2.5.
            Records(TextBoxId).VarValue(0) = DateTime1(TextBoxId).Value.ToOADate
            If Records(TextBoxId).NumRows > 0 Then
                If DateTime1(TextBoxId).Enabled Then
                    FrameNavigator.DispatchEntryAction(19, TextBoxId, Records, Me)
                End If
            End If
        End If

    End Sub


    Private Sub OnTextBoxBrowse(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TextBoxId As Integer = Array.IndexOf(Textbox1, sender)
        Dim MacroRoot As String

        ' Only procedures 260 and 397 react here, and for any other ProcIdNum nothing happens.
        Select Case ProcIdNum
            Case Is = 260
                ' For procedure 260, boxes 1 and 3 use the open dialog and box 5 the save dialog,
                ' each starting from the path already held in its record.
                Select Case TextBoxId
                    Case 1
                        MacroRoot = Records(1).VarValue(0)
                        ' The box's text is replaced only on OK, so cancelling leaves it
                        ' unchanged. The record is not written here; the leave and validated
                        ' handlers copy the box's text into Records when they run.
                        If ExportHelpers.ShowOpenDialog(MacroRoot, 0, ValueModule._FileList.RENLEVO_8) = DialogResult.OK Then
                            Textbox1(TextBoxId).Text = MacroRoot
                        End If
                    Case 3
                        MacroRoot = Records(3).VarValue(0)
                        If ExportHelpers.ShowOpenDialog(MacroRoot, 0, ValueModule._FileList.RENLEVO_8) = DialogResult.OK Then
                            Textbox1(TextBoxId).Text = MacroRoot
                        End If
                    Case 5
                        MacroRoot = Records(5).VarValue(0)
                        If ExportHelpers.ShowSaveDialog(MacroRoot, 0, ValueModule._FileList.RENLEVO_8) = DialogResult.OK Then
                            Textbox1(TextBoxId).Text = MacroRoot
                        End If
                    Case Else
                        MacroRoot = ""
                End Select
            Case Is = 397
                ' Procedure 397 reacts only for box 6, again through the save dialog.
                Select Case TextBoxId
                    Case 6
                        MacroRoot = Records(6).VarValue(0)
                        If ExportHelpers.ShowSaveDialog(MacroRoot, 0, ValueModule._FileList.RENLEVO_8) = DialogResult.OK Then
                            Textbox1(TextBoxId).Text = MacroRoot
                        End If
                    Case Else
                        MacroRoot = ""
                End Select
        End Select

    End Sub

    Private Sub OnTextBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TextBoxId As Integer = Array.IndexOf(Textbox1, sender)

        ' Leading and trailing spaces are dropped before storing, so "  12 " is stored as "12".
        Records(TextBoxId).VarValue(0) = Trim(Textbox1(TextBoxId).Text)

        If Records(TextBoxId).NumRows > 0 Then
            If Textbox1(TextBoxId).Enabled Then
                FrameNavigator.DispatchEntryAction(5, TextBoxId, Records, Me)
            End If
        End If

        ' SetTextBoxValue is skipped while ResizeFlag is set. Here and in the validated handler it
        ' gets False as its fifth argument, while the click and combo handlers pass True.
        If Not ResizeFlag Then
            ButtonFactory.SetTextBoxValue(Textbox1(TextBoxId), TextBoxId, Records, ProcIdNum, False, "")
        End If

        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            Case Is = 201, 202, 203
                Select Case TextBoxId
                    ' Only these box numbers reload cell values, but the cursor is reset to the
                    ' default for every box in procedures 201 to 203.
                    Case 60, 130, 148, 149, 150, 151, 152, 203, 205, 211, 216, 220
                        LoadCellValues()
                End Select
                System.Windows.Forms.Cursor.Current = Cursors.Default
        End Select
    End Sub


    Private Sub OnTextBoxClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tempstring As String

        Dim TextBoxId As Integer = Array.IndexOf(Textbox1, sender)

        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            Case Is = 260
                Select Case TextBoxId
                    ' For procedure 260, the even boxes 6 to 14 take the path held in Records(1)
                    ' and the odd boxes 7 to 15 the one in Records(3). Any other box gets an empty
                    ' string.
                    Case 6, 8, 10, 12, 14
                        tempstring = Records(1).VarValue(0)
                    Case 7, 9, 11, 13, 15
                        tempstring = Records(3).VarValue(0)
                    Case Else
                        tempstring = ""

                End Select
                VariableButtonClick(TextBoxId, tempstring)
            Case Else
                ' Every subtype takes the Case Else path. The third argument to VarSelFrm.Start is
                ' True only for subtype 49.
                Select Case Records(TextBoxId).SubType
                    Case Else
                        VarSelFrm.Start(Textbox1(TextBoxId).Text, False, _
                        Records(TextBoxId).SubType = 49, _
                        Label1(TextBoxId).Text, tempstring, Me)
                        ButtonFactory.SetTextBoxValue(Textbox1(TextBoxId), TextBoxId, Records, _
                        ProcIdNum, True, "")
                End Select
        End Select

    End Sub

    Private Sub OnTextBoxValidated(ByVal sender As Object, ByVal e As System.EventArgs)

        ' This is the same re-entry guard, but here the Mode check and the refreshes sit inside
        ' it, so a nested call does none of them.
        Static PendingLevel As Integer
        Dim TextBoxId As Integer = Array.IndexOf(Textbox1, sender)
        If PendingLevel = 0 Then
            PendingLevel = 1
            Dim Tempstring As String = Textbox1(TextBoxId).Text

            ' Unlike the validating handler, this one strips CR and LF whether or not the box
            ' accepts returns.
            FormatHelpers.RemoveSubstring(Tempstring, System.Char.ConvertFromUtf32(13))
            FormatHelpers.RemoveSubstring(Tempstring, System.Char.ConvertFromUtf32(10))

            Textbox1(TextBoxId).Text = Tempstring
            PendingLevel = 0


            ' Trimmed as in the leave handler, so both store the same form of the text.
            Records(TextBoxId).VarValue(0) = Trim(Textbox1(TextBoxId).Text)

            If Records(TextBoxId).NumRows > 0 Then
                If Textbox1(TextBoxId).Enabled Then
                    FrameNavigator.DispatchEntryAction(2, TextBoxId, Records, Me)
                End If
            End If

            If Not ResizeFlag Then
                ButtonFactory.SetTextBoxValue(Textbox1(TextBoxId), TextBoxId, Records, ProcIdNum, False, "")
            End If


            If ReportSettings.Mode <> 0 Then Exit Sub
            Select Case ProcIdNum
                ' Each procedure group reloads cell values only for its listed boxes, then resets
                ' the cursor. For example, in procedure 386 box 3 reloads all cell values, box 70
                ' a single cell, and any other box only resets the cursor.
                Case Is = 157, 158, 159, 373
                    Select Case TextBoxId
                        Case Is = 205, 247
                            LoadCellValues()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Case Is = 160, 383, 384
                    Select Case TextBoxId
                        Case Is = 3, 98
                            LoadCellValues()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Case Is = 386, 389
                    Select Case TextBoxId
                        Case Is = 3, 98
                            LoadCellValues()
                        Case Is = 70, 71
                            LoadSingleCell()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Case Is = 161
                    Select Case TextBoxId
                        Case Is = 3, 21
                            LoadCellValues()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Case Is = 162, 381
                    Select Case TextBoxId
                        Case Is = 9, 10
                            LoadCellValues()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Case Is = 201, 202, 203
                    Select Case TextBoxId
                        Case 60, 130, 148, 149, 150, 151, 152, 203, 205, 211, 216, 220
                            LoadCellValues()
                    End Select
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                ' Procedure 393 updates the display for box 75 and, alone among these groups,
                ' leaves the cursor as it is.
                Case Is = 393
                    Select Case TextBoxId
                        Case Is = 75
                            UpdateDisplay()
                    End Select
            End Select

        End If
    End Sub


    Private Sub OnInputValidated(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TextBoxId As Integer
        Dim tempstring As String

        ' A combo box and a text box share one index space: the combo's position in Combobox1 also
        ' picks its Records, Label1 and Textbox1 entries.
        If TypeOf sender Is ComboBox Then
            TextBoxId = Array.IndexOf(Combobox1, sender)
        Else
            TextBoxId = Array.IndexOf(Textbox1, sender)
        End If

        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            ' As in the click handler, boxes 2 and 4 of procedure 260 take the paths in Records(1)
            ' and Records(3).
            Case Is = 260
                Select Case TextBoxId
                    Case 2
                        tempstring = Records(1).VarValue(0)
                    Case 4
                        tempstring = Records(3).VarValue(0)
                    Case Else
                        tempstring = ""
                End Select
                VariableComboButtonClick(TextBoxId, tempstring)
            Case Else
                Select Case Records(TextBoxId).SubType
                    ' Subtype 43 lets the selection form accept a custom entry, and subtype 44
                    ' does not.
                    Case 43, 44
                        Dim AllowCustom As Boolean
                        Select Case Records(TextBoxId).SubType
                            Case 43
                                AllowCustom = True
                            Case Else
                                AllowCustom = False
                        End Select
                        Dim Tempstring2 As String = Trim(Combobox1(TextBoxId).Text)
                        ' Text carrying the marker character (code point 187) has the marker
                        ' removed and is offered as the current choice. Unmarked text is cleared
                        ' instead, so the selection form starts empty.
                        If Len(Tempstring2) > 0 Then
                            If InStr(Tempstring2, System.Char.ConvertFromUtf32(187)) > 0 Then
                                FormatHelpers.RemoveSubstring(Tempstring2, System.Char.ConvertFromUtf32(187))
                                Combobox1(TextBoxId).Text = Tempstring2
                            Else
                                Combobox1(TextBoxId).Text = ""
                            End If
                        End If

                        VarSelFrm.Start(Combobox1(TextBoxId).Text, AllowCustom, False, _
                         Label1(TextBoxId).Text, tempstring, Me)

                        ' The record is refreshed through Textbox1 at this same index, even though
                        ' the edited control here is the combo box.
                        ButtonFactory.SetTextBoxValue(Textbox1(TextBoxId), TextBoxId, Records, _
                        ProcIdNum, True, "")

                        ' A non-empty result gets the marker put back, and an empty one brings
                        ' back the earlier text. For example, the marker followed by Age goes in
                        ' as Age and, if it stays Age, returns with the marker; plain Age goes in
                        ' empty and, if nothing is chosen, is restored as Age.
                        Dim Tempstring3 As String = Trim(Combobox1(TextBoxId).Text)
                        If Len(Tempstring3) > 0 Then
                            Combobox1(TextBoxId).Text = System.Char.ConvertFromUtf32(187) & Tempstring3
                        Else
                            Combobox1(TextBoxId).Text = Tempstring2
                        End If

                    Case Else
                        ' Other subtypes always allow custom entries, set the third flag only for
                        ' subtype 99, and pass an empty string in place of a path.
                        VarSelFrm.Start(Textbox1(TextBoxId).Text, True, Records(TextBoxId).SubType = 99, _
                        Label1(TextBoxId).Text, "", Me)
                        ButtonFactory.SetTextBoxValue(Textbox1(TextBoxId), TextBoxId, Records, _
                        ProcIdNum, True, "")
                End Select
        End Select

    End Sub

    ''' <summary>The program's main window (the data grid), whose font the tab buttons take.</summary>
    Private Function GetMainForm() As GridForm
        ' The form is looked up on each call rather than stored; TabFont calls this only when a
        ' font slot is first filled.
        Return Charting.AppContext.ChartFormFactory.GetMainForm()
    End Function

End Class
End Namespace
