' Searches the grid's data sheet for text and replaces it, using Find and Replace tabs that share
' one panel of controls. Each button click first moves the typed text to the top of the recent
' lists kept in GridForm.Preferences. FindReplace then sets the search bounds through
' GetSelectionInfo and hands off to find next, single replace or replace all. Every cell is tested
' by CheckCell against the Preferences values, which Settings_Changed keeps in step with the
' controls. Bounds and the resume position are 1-based form fields that GetSelectionInfo sets
' before each search. Replacements go through the spread's UndoManager.
Imports FarPoint.Win
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class SpreadFindReplaceFrm
    '==================================================================================================
    '= Code to find and replace 
    '==================================================================================================

    Dim BFrmLoaded As Boolean
    ''' <summary>
    ''' True when the searched text equals the top recent entry, meaning an unchanged search;
    ''' GetSelectionInfo then starts one row lower so a repeated Find Next does not land on the cell
    ''' it just found.
    ''' </summary>
    Dim StartNewList As Boolean
    ''' <summary>
    ''' The user's selection (0-based) before the search; it is restored after each match and handed
    ''' to the replace-all undo action.
    ''' </summary>
    Dim SelRange As FarPoint.Win.Spread.Model.CellRange

    Dim FindType As Integer   'Finding option: Next, contains, replace
    ''' <summary>
    ''' Srow, Scol, Erow and Ecol are 1-based inclusive bounds converted from the 0-based selection;
    ''' a selection at row 4 with 3 rows gives Srow 5 and Erow 7.
    ''' </summary>
    Dim Srow As Integer
    Dim Scol As Integer
    Dim Erow As Integer
    Dim Ecol As Integer
    ''' <summary>
    ''' 1-based cell where the next search begins; FindNextMatch moves it to each match.
    ''' </summary>
    Dim SACol As Integer
    Dim SARow As Integer

    Private Sub FindReplaceFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        StartNewList = True
        ' Stays False while the controls are filled so that each TextChanged raised below is
        ' ignored by Settings_Changed, which would otherwise copy half-filled controls (such as a
        ' still-empty replace box) back into Preferences.
        BFrmLoaded = False

        Dim Str As String
        Dim Str2 As String
        With GridForm
            ' The command that opened the window chose the tab: 0 Find, 1 Replace.
            TabControl1.SelectedIndex = .Preferences.EditKind
            ComboBox_Find.SelectedIndex = .Preferences.FindSCol

            ' Len of Nothing is 0, so an unset preference also gives an empty box.
            If Len(.Preferences.FindWhat) > 0 Then
                ParmComboBox.Text = .Preferences.FindWhat
            Else
                ParmComboBox.Text = ""
            End If
            If Len(.Preferences.ReplaceWith) > 0 Then
                ComboBox_Replace.Text = .Preferences.ReplaceWith
            Else
                ComboBox_Replace.Text = ""
            End If
            ChkBox_MatchCase.CheckState = .Preferences.MatchCase
            ChkBox_MatchContents.CheckState = .Preferences.MatchEntireCell

            ' A missing list becomes a one-element array holding an empty string, so
            ' UpdateFindRepList can always read Items(0).
            If Not .Preferences.FindCboLst Is Nothing Then
                For Each Str In .Preferences.FindCboLst
                    ParmComboBox.Items.Add(Str)
                Next
            Else
                ReDim .Preferences.FindCboLst(0)
                .Preferences.FindCboLst(0) = ""
                ParmComboBox.Items.Add("")
            End If

            If Not .Preferences.RepCboLst Is Nothing Then
                For Each Str2 In .Preferences.RepCboLst
                    ComboBox_Replace.Items.Add(Str2)
                Next
            Else
                ReDim .Preferences.RepCboLst(0)
                .Preferences.RepCboLst(0) = ""
                ComboBox_Replace.Items.Add("")
            End If

            ' Panel_Main can have only one parent, so it is removed from the other tab page and
            ' added to the selected one.
            If TabControl1.SelectedIndex = 0 Then
                TabControl1.TabPages.Item(1).Controls.Clear()
                Button_Replace.Visible = False
                Button_ReplaceAll.Visible = False
                Label_Replace.Visible = False
                ComboBox_Replace.Visible = False
            Else
                TabControl1.TabPages.Item(0).Controls.Clear()
                Button_Replace.Visible = True
                Button_ReplaceAll.Visible = True
                Label_Replace.Visible = True
                ComboBox_Replace.Visible = True
            End If

            TabControl1.TabPages.Item(TabControl1.SelectedIndex).Controls.Add(Panel_Main)
            SetInputFocus()

            ' Scaling and positioning run after the panel is placed so they measure the final
            ' layout.
            DpiScaler.ScaleForm(Me, False)
            AppHelpers.PositionForm(AppHelpers.FormPosition.NextToGrid, GridForm, Me)
            TopMost = True
            BFrmLoaded = True
            .Preferences.FrmLoaded = True
            Me.Refresh()
            BFrmLoaded = True
        End With

    End Sub

    ''' <summary>
    ''' Repeats the panel move from Load whenever the tab changes and records the chosen tab in
    ''' FindTabIndex.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If TabControl1.SelectedIndex = 0 Then
            Button_Replace.Visible = False
            Button_ReplaceAll.Visible = False
            Label_Replace.Visible = False
            ComboBox_Replace.Visible = False

            ' Lets the visibility changes repaint before the panel is moved.
            System.Windows.Forms.Application.DoEvents()
            TabControl1.TabPages.Item(1).Controls.Clear()
            TabControl1.TabPages.Item(TabControl1.SelectedIndex).Controls.Add(Panel_Main)
        Else
            Button_Replace.Visible = True
            Button_ReplaceAll.Visible = True
            Label_Replace.Visible = True
            ComboBox_Replace.Visible = True

            System.Windows.Forms.Application.DoEvents()
            TabControl1.TabPages.Item(0).Controls.Clear()
            TabControl1.TabPages.Item(TabControl1.SelectedIndex).Controls.Add(Panel_Main)
        End If

        SetInputFocus()
        GridForm.Preferences.FindTabIndex = TabControl1.SelectedIndex
        Me.Refresh()
    End Sub


    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles Button_FindNext.Click, Button_ReplaceAll.Click, _
                Button_Replace.Click, Button_Close.Click

        ' Each button's Tag selects the action: 0 close, 1 find next, 2 replace, 3 replace all;
        ' Replace and Replace all also record the replace text.
        Select Case CType(sender, System.Windows.Forms.Button).Tag
            Case 0 'close button pressed
                Me.Close()
            Case 1 'Find next button pressed
                'update combo list
                UpdateFindRepList(ParmComboBox)
                FindReplace(0)
            Case 2 'Replace button pressed
                UpdateFindRepList(ParmComboBox)
                'update combo list
                UpdateFindRepList(ComboBox_Replace)
                FindReplace(1)
            Case 3 'Replace all button pressed
                'update combo lists
                UpdateFindRepList(ParmComboBox)
                UpdateFindRepList(ComboBox_Replace)
                FindReplace(2)
        End Select

    End Sub

    ''' <summary>
    ''' Keeps a most-recent-first list in the combo box and mirrors it into Preferences. If the text
    ''' equals the top item nothing changes; otherwise any older copy is removed and the text is
    ''' inserted at the top. For example, items b, a, c with text a become a, b, c, and FindCboLst
    ''' is resized to three entries.
    ''' </summary>
    Public Sub UpdateFindRepList(ByVal CB As ComboBox)
        Dim NewCboStr As String
        Dim ii As Integer

        NewCboStr = CB.Text
        'check for change
        If NewCboStr = CStr(CB.Items.Item(0)) Then
            StartNewList = True
        Else
            StartNewList = False
        End If
        If Not StartNewList Then
            'check for old match
            For Each CboItem As Object In CB.Items
                If NewCboStr = CStr(CboItem) Then
                    CB.Items.Remove(CboItem)
                    Exit For
                End If
            Next CboItem
            'add the new one to top of list
            CB.Items.Insert(0, NewCboStr)
            'select new first item
            With CB
                .SelectedIndex = 0
                ' Puts the caret at the end of the text.
                .SelectionStart = NewCboStr.Length
            End With
            'save in mem array
            Dim NumObjs As Integer = CB.Items.Count - 1
            If CB Is ParmComboBox Then 'if find cbo lst
                ReDim GridForm.Preferences.FindCboLst(NumObjs)
                'save items
                For Each Item As Object In CB.Items
                    GridForm.Preferences.FindCboLst(ii) = CStr(Item)
                    ii += 1
                Next
            ElseIf CB Is ComboBox_Replace Then 'else if replace cbo list
                ReDim GridForm.Preferences.RepCboLst(NumObjs)
                'save items
                For Each Item As Object In CB.Items
                    GridForm.Preferences.RepCboLst(ii) = CStr(Item)
                    ii += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets BMatch for the 1-based cell R, C. The value is turned into text first: numbers and
    ''' dates through CStr, strings as they are, and the numeric value -1.7E+308 or any other type
    ''' as empty text. An empty FindWhat matches only empty cells. Otherwise the test is substring
    ''' or whole-cell, case-insensitive through UCase when Match case is unchecked. With FindWhat
    ''' "ab" and cell "xAbY", InStr("XABY","AB") is 2 so it matches, but with Match entire cell
    ''' checked "XABY" differs from "AB" and it does not.
    ''' </summary>
    Private Sub CheckCell(ByRef BMatch As Boolean, ByRef R As Integer, ByRef C As Integer)
        Dim StrCellVal As String
        Dim MeetsCritaria As Integer

        Dim CVal As Object = ExportHelpers.GetCellValue(GridForm.DataSheet, R, C)
        Select Case VarType(CVal)
            Case VariantType.Integer, VariantType.Long, VariantType.Single, VariantType.Double, VariantType.Currency
                If CVal = -1.7E+308 Then
                    MeetsCritaria = 3           '(empty)
                    StrCellVal = ""
                Else
                    MeetsCritaria = 1           'Numbers 
                    StrCellVal = CStr(CVal)
                End If
            Case VariantType.Date
                MeetsCritaria = 4           'Date Type
                StrCellVal = CStr(CVal)
            Case VariantType.String 'String 2
                MeetsCritaria = 2           'Any Alpha Character
                StrCellVal = CStr(CVal)
            Case Else   'Everything else (empty)
                MeetsCritaria = 3           '(empty)
                StrCellVal = ""
        End Select

        BMatch = False
        With GridForm.Preferences
            If MeetsCritaria = 0 Or MeetsCritaria = MeetsCritaria Then
                If Len(.FindWhat) = 0 Then
                    If Len(StrCellVal) = 0 Then
                        BMatch = True
                    End If
                Else
                    If .MatchEntireCell = CheckState.Unchecked Then
                        If .MatchCase = CheckState.Unchecked Then
                            If InStr(UCase(StrCellVal), UCase(.FindWhat)) > 0 Then
                                BMatch = True
                            End If
                        Else
                            If InStr(StrCellVal, .FindWhat) > 0 Then
                                BMatch = True
                            End If
                        End If
                    Else
                        If .MatchCase = CheckState.Unchecked Then
                            If UCase(StrCellVal) = UCase(.FindWhat) Then
                                BMatch = True
                            End If
                        Else
                            If StrCellVal = .FindWhat Then
                                BMatch = True
                            End If
                        End If
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Single replace on the 1-based cell R, C. If the cell matches, every occurrence of FindWhat
    ''' in its text is replaced, case-insensitively through CompareMethod.Text whatever Match case
    ''' says, so "Cat cat" with "cat" to "dog" becomes "dog dog". The change goes in as an undoable
    ''' action. The search then continues, and NeedToChangeCell selects the Replace wording if
    ''' nothing more is found.
    ''' </summary>
    Private Sub FindIt(ByVal BMatch As Boolean, ByVal R As Integer, ByVal C As Integer)
        CheckCell(BMatch, R, C)
        If BMatch Then
            Dim StrCellVal As String = CStr(ExportHelpers.GetCellValue(GridForm.DataSheet, R, C))
            StrCellVal = Replace(StrCellVal, GridForm.Preferences.FindWhat, GridForm.Preferences.ReplaceWith, 1, -1, CompareMethod.Text)
            Dim act As New CellValueUndoAction(R, C, StrCellVal)
            GridForm.FpSpread1.UndoManager.PerformUndoAction(act)
            ' The next search starts from SARow and SACol as set in GetSelectionInfo, not from R and C.
            ' The BMatch passed in is overwritten by CheckCell.
            FindNextMatch(BMatch, SARow, SACol, True)
        Else
            FindNextMatch(BMatch, SARow, SACol, False)
        End If

    End Sub

    ''' <summary>
    ''' CArray starts with one unused slot because GetReplaceCells fills entries 1 to numcnt. All
    ''' found cells are changed in a single undo action. The flag that GetReplaceCells returns adds
    ''' the closing note and suppresses the not-found text.
    ''' </summary>
    Private Sub ReplaceAll(ByVal BMatch As Boolean)
        Dim numcnt As Integer

        Dim CArray(0) As ImportSettings.CellSnapshot
        Dim BCommaReplace As Boolean
        Dim StrMsg As String
        GetReplaceCells(numcnt, CArray, BCommaReplace)
        StrMsg = "Find next, found " & CStr(numcnt) & " cells that need replacement."
        ' With numcnt 0 and the flag False the message becomes the not-found text; with numcnt 0
        ' and the flag True the count message stays and the note is appended.
        If numcnt > 0 Then
            Dim act As New SelectionUndoAction2(numcnt, CArray, SelRange)
            GridForm.FpSpread1.UndoManager.PerformUndoAction(act)
        ElseIf Not BCommaReplace Then
            StrMsg = "Find next, couldn't find """ _
            & FormatHelpers.StringReplaceComma(GridForm.Preferences.FindWhat, False) & """."
        End If

        If BCommaReplace Then
            StrMsg &= vbCrLf & vbCrLf
            StrMsg &= "When what to replace contains a comma (,) all but the first thing preceeding the comma is"
            StrMsg &= vbCrLf & "considered the desired replacement text and placed in the """"Replace With"""" area of the dialog"
            StrMsg &= vbCrLf & "box."
            StrMsg &= vbCrLf & "Use the GRP(,,) operation to replace multiple items at once."
        End If
        MessageBox.Show(StrMsg, "Replace All", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Scans column by column, rows within a column, from R, C to Erow, Ecol. If that finds nothing
    ''' and the start was not the top-left bound, it wraps to Srow, Scol for a second pass that
    ''' stops just before the start cell. With rows 1-5, columns 1-3 and a start at row 3, column 2,
    ''' the first pass covers column 2 rows 3-5 and column 3 rows 1-5, and the second pass covers
    ''' column 1 rows 1-5 and column 2 rows 1-2.
    ''' </summary>
    Private Sub FindNextMatch(ByRef BMatch As Boolean, ByVal R As Integer, ByVal C As Integer, _
    ByVal NeedToChangeCell As Boolean)
        Dim CellEndReached As Boolean
        Dim StartCol As Integer = C
        Dim StartRow As Integer = R
        Dim EndCol As Integer = Ecol
        Dim EndRow As Integer = Erow

        Do
            Dim NotFromStart As Boolean
            ' A search starting at the top-left bound has already covered the whole range in one
            ' pass, so it must not wrap.
            If StartCol = Scol And StartRow = Srow Then
                NotFromStart = False
            Else
                NotFromStart = True
            End If
            ' On the second pass the scan ends at the start column, and in that column only rows
            ' above the start row are checked.
            If CellEndReached Then
                EndCol = C
            End If
            For I As Integer = StartCol To EndCol
                BMatch = False
                If CellEndReached And I = EndCol Then
                    EndRow = R - 1
                End If
                If IsColumnSearchable(I) Then
                    ExportHelpers.ShowStatus("Looking in row " & CStr(I), True, True)
                    For J As Integer = StartRow To EndRow
                        ' Updates the status text only every 10000 rows.
                        If J Mod 10000 = 0 Then
                            ExportHelpers.ShowStatus("Looking in row " & CStr(I) & " of " & CStr(J), True, True)
                        End If
                        CheckCell(BMatch, J, I)
                        If BMatch Then
                            SARow = J
                            SACol = I
                            ' The active cell is 0-based, hence the minus one on each index.
                            GridForm.DataSheet.SetActiveCell(J - 1, I - 1)
                            GridForm.FpSpread1.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)
                            GridForm.UpdateStatusLabels()
                            ' Moves the dialog if it now covers the found cell.
                            PosFormToSpread()
                            GridForm.DataSheet.ClearSelection()
                            ' Puts back the range captured in GetSelectionInfo so the next search covers
                            ' the same cells.
                            If SelRange IsNot Nothing Then
                                GridForm.DataSheet.AddSelection(SelRange.Row, SelRange.Column, SelRange.RowCount, SelRange.ColumnCount)
                            End If
                            Exit Sub
                        End If
                    Next
                End If
                ' Only the first column scanned starts partway down; every later column starts at
                ' Srow.
                StartRow = Srow
            Next
            If Not BMatch And NotFromStart Then
                StartCol = Scol
                StartRow = Srow
                CellEndReached = True
            Else
                Exit Do
            End If
        Loop

        ' NeedToChangeCell only chooses the wording of the not-found message.
        If Not BMatch And Not NeedToChangeCell Then
            MessageBox.Show("Find next, couldn't find """ _
            & FormatHelpers.StringReplaceComma(GridForm.Preferences.FindWhat, False) & """.", "Find Next", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Not BMatch And NeedToChangeCell Then
            MessageBox.Show("Replace, couldn't find """ _
            & FormatHelpers.StringReplaceComma(GridForm.Preferences.FindWhat, False) & """.", "Replace", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Collects every matching cell in the bounds, in the same column-major order, skipping hidden
    ''' columns. Matches in locked columns are not collected; they set BEmpty instead. numcells is
    ''' added to, not reset, and cdata grows by one slot per match, so entry k holds the k-th match.
    ''' </summary>
    Private Sub GetReplaceCells(ByRef numcells As Integer, ByRef cdata() As ImportSettings.CellSnapshot, _
    ByRef BEmpty As Boolean)
        Dim Tscol As Integer = Scol
        Dim BMatch As Boolean
        Dim I As Integer
        Dim J As Integer
        For J = Tscol To Ecol
            If IsColumnSearchable(J) Then
                ExportHelpers.ShowStatus("Looking in row " & CStr(J), True, True)
                For I = Srow To Erow
                    If I Mod 10000 = 0 Then
                        ExportHelpers.ShowStatus("Looking in row " & CStr(J) & " of " & CStr(I), True, True)
                    End If
                    CheckCell(BMatch, I, J)
                    If BMatch Then
                        If Not GridForm.DataSheet.Columns(J - 1).Locked Then
                            numcells += 1
                            ReDim Preserve cdata(numcells)
                            With cdata(numcells)
                                .erow = I
                                .ecol = J
                                .orig = ExportHelpers.GetCellValue(GridForm.DataSheet, I, J)
                                ' Replace with an empty search string would return the text
                                ' unchanged, so when empty cells are being matched the whole
                                ' ReplaceWith becomes the new value.
                                If GridForm.Preferences.FindWhat = "" Then
                                    .Rep = GridForm.Preferences.ReplaceWith
                                Else
                                    ' CompareMethod.Text makes this replacement case-insensitive
                                    ' even when Match case is checked.
                                    .Rep = Replace(CStr(.orig), GridForm.Preferences.FindWhat, _
                                    GridForm.Preferences.ReplaceWith, 1, -1, CompareMethod.Text)
                                End If
                            End With
                        Else
                            BEmpty = True 'Something found in locked column
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns the selection into 1-based bounds. A single selected cell means search the whole
    ''' non-empty area; a larger selection is clipped to that area. For example, a selection from
    ''' row 2 with 100 rows on a sheet with 50 non-empty rows is cut to 48 rows, giving Srow 3 and
    ''' Erow 50.
    ''' </summary>
    Private Sub GetSelectionInfo()
        'Get selection info
        With GridForm.DataSheet 'selected cell or range
            Dim Rows As Integer = .NonEmptyRowCount
            Dim Cols As Integer = .NonEmptyColumnCount
            Dim Sel As FarPoint.Win.Spread.Model.CellRange = SpreadHelpers.GetSelectionRange(GridForm.DataSheet, 0)
            ' With no selection range, the active cell is used as a one-cell selection.
            If Sel Is Nothing Then
                Sel = New FarPoint.Win.Spread.Model.CellRange(.ActiveRowIndex, .ActiveColumnIndex, 1, 1)
            End If
            SelRange = Sel
            If Sel.RowCount = 1 And Sel.ColumnCount = 1 Then
                Sel = New FarPoint.Win.Spread.Model.CellRange(0, 0, .NonEmptyRowCount, .NonEmptyColumnCount)
            Else
                'if not - expand range
                With GridForm
                    'set to mix grd size selection range (no more than # rows and columns sheet)
                    SpreadHelpers.NormalizeCellRange(.DataSheet, Sel, False)
                    If Sel.Row + Sel.RowCount > Rows Then
                        Sel = New FarPoint.Win.Spread.Model.CellRange(Sel.Row, Sel.Column, Rows - Sel.Row, Sel.ColumnCount)
                    End If
                    If Sel.Column + Sel.ColumnCount > Cols Then
                        Sel = New FarPoint.Win.Spread.Model.CellRange(Sel.Row, Sel.Column, Sel.RowCount, Cols - Sel.Column)
                    End If
                End With
            End If
            Srow = Sel.Row + 1
            Erow = Sel.Row + Sel.RowCount
            Scol = Sel.Column + 1
            Ecol = Sel.Column + Sel.ColumnCount
            ' The resume position is the active cell in 1-based terms; active row index 4 gives
            ' SARow 5, or 6 when StartNewList is set.
            SARow = GridForm.DataSheet.ActiveRowIndex + 1
            SACol = GridForm.DataSheet.ActiveColumnIndex + 1
            If StartNewList Then
                SARow += 1
            End If
        End With
    End Sub

    ''' <summary>
    ''' If any corner of the active cell, in screen coordinates, falls inside the dialog, the dialog
    ''' moves to the nearest of four spots: just above, below, right of or left of the cell, keeping
    ''' its other coordinate. The distance of each move is compared and the smallest wins. With the
    ''' dialog top at 300 and height 200, and the cell top at 320 with height 20, above costs 182
    ''' and below costs 41, so the dialog moves down to 341.
    ''' </summary>
    Private Sub PosFormToSpread()
        Dim B As Boolean
        Dim DX As Integer
        Dim DY As Integer

        With GridForm.FpSpread1
            Dim CellR As Rectangle = _
            .GetCellRectangle(.GetActiveRowViewportIndex, .GetActiveColumnViewportIndex, _
            GridForm.DataSheet.ActiveRowIndex, GridForm.DataSheet.ActiveColumnIndex)
            Dim CellScr As Rectangle = Me.Bounds
            If CellScr.Contains(.PointToScreen(CellR.Location)) _
            OrElse CellScr.Contains(.PointToScreen(New System.Drawing.Point(CellR.Left, CellR.Bottom))) _
            OrElse CellScr.Contains(.PointToScreen(New System.Drawing.Point(CellR.Right, CellR.Bottom))) _
            OrElse CellScr.Contains(.PointToScreen(New System.Drawing.Point(CellR.Right, CellR.Top))) Then
                B = True
            End If

            If B Then
                Dim BestY As Integer
                Dim DP As Integer
                Dim BestP As Point

                ' The 2-pixel gap above and the 1-pixel gap below keep the dialog's edge off the
                ' cell's border.
                DP = CellScr.Top - (.PointToScreen(CellR.Location).Y - Me.Height - 2)
                BestY = DP
                BestP = New Point(CellScr.Left, .PointToScreen(CellR.Location).Y - Me.Height - 2)

                DX = .PointToScreen(CellR.Location).Y + CellR.Height + 1 - CellScr.Top
                If DX < BestY Then
                    BestY = DX
                    BestP = New Point(CellScr.Left, .PointToScreen(CellR.Location).Y + CellR.Height + 1)
                End If

                DY = .PointToScreen(CellR.Location).X + CellR.Width + 1 - CellScr.Left
                If DY < BestY Then
                    BestY = DY
                    BestP = New Point(.PointToScreen(CellR.Location).X + CellR.Width + 1, CellScr.Top)
                End If

                DY = CellScr.Left - (.PointToScreen(CellR.Location).X - Me.Width - 2)
                If DY < BestY Then
                    BestY = DY
                    BestP = New Point(.PointToScreen(CellR.Location).X - Me.Width - 2, CellScr.Top)
                End If
                Me.Location = BestP
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every action recalculates the bounds first, since the selection or active cell may have
    ''' changed since the last search; the wait cursor shows during the scan.
    ''' </summary>
    Public Sub FindReplace(ByRef ftype As Integer)
        FindType = ftype
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim BMatch As Boolean
        Select Case FindType
            Case 0 'find next
                GetSelectionInfo()
                FindNextMatch(BMatch, SARow, SACol, False)
            Case 1 'replace
                GetSelectionInfo()
                ' Replace works on the active cell, converted to 1-based indices.
                FindIt(False, GridForm.DataSheet.ActiveRowIndex + 1, GridForm.DataSheet.ActiveColumnIndex + 1)
            Case 2 'replace all
                GetSelectionInfo()
                ReplaceAll(False)
        End Select
    End Sub

    ''' <summary>The Find What box takes the focus, its text selected.</summary>
    Private Sub SetInputFocus()
        ParmComboBox.Focus()
        ParmComboBox.SelectAll()
    End Sub

    ''' <summary>Hidden columns (1-based col) are not searched.</summary>
    Private Function IsColumnSearchable(ByVal col As Integer) As Boolean
        ' Column indexes here are 1-based, so one is subtracted for the sheet's Columns
        ' collection.
        Return GridForm.DataSheet.Columns(col - 1).Visible
    End Function

    ' The settings that CheckCell and the replace read are kept from the controls once the form is loaded.
    Private Sub Settings_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParmComboBox.TextChanged, ComboBox_Replace.TextChanged, ChkBox_MatchCase.CheckedChanged, ChkBox_MatchContents.CheckedChanged, ComboBox_Find.SelectedIndexChanged
        ' Ignores the events raised while Load fills the controls.
        If Not BFrmLoaded Then Exit Sub
        With GridForm.Preferences
            .FindWhat = ParmComboBox.Text
            .ReplaceWith = ComboBox_Replace.Text
            .MatchCase = ChkBox_MatchCase.CheckState
            .MatchEntireCell = ChkBox_MatchContents.CheckState
            .FindSCol = ComboBox_Find.SelectedIndex
        End With
    End Sub
End Class
End Namespace
