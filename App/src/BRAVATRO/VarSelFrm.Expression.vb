' Converts between the form's entered text and its two list boxes. ParseExpression reads
' EnteredValue into SelectedVarsListBox, or into a single selection in VarsListBox, and
' RebuildExpression writes the list contents back into EnteredValue through FormatHelpers. The two
' share ConditionCount, ConditionIndexes and ConditionOperators: ParseExpression fills them and
' RebuildExpression reads them, so conditions reach the rebuilt text only after a parse has stored
' them. Items are taken from ColumnNames at 1-based positions, and RebuildExpression turns them
' back into 0-based positions by subtracting one from Array.IndexOf. The remaining methods keep
' the list boxes, buttons and preview grid in step after a selection change, a removal or a clear.
Imports RENLEVO1
Imports Charting
Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits Form

    ''' <summary>
    ''' Fills SelectedVarsListBox, or in single-selection mode selects one entry of VarsListBox, from EnteredValue.
    ''' Entries are 1-based positions into ColumnNames, given as numbers or names. IsUpdating stays
    ''' True while the lists change and is reset on every exit path.
    ''' </summary>
    Private Sub ParseExpression()
        ' Load the variable list into the list boxes.
        Dim ExprList(0) As String
        ' ExprList and ValList start with one element and are filled by LineParser calls; they are
        ' read from index 1 up to the count each call returns.
        Dim ValList(0) As String
        Dim num As Integer
        Dim I As Integer
        '
        IsUpdating = True
        ' The wait cursor stays up for the whole parse and is set back to the default at cleanup.
        Cursor.Current = Cursors.WaitCursor
        '
        ' Check that we have an expression.
        Dim VarName As String = Trim(EnteredValue)
        ' Empty or blank input skips all parsing, so the list boxes keep their current contents.
        If VarName = "" Then
        Else
            ' Text that both begins and ends with these two StringTable2 texts is not parsed at
            ' all and goes straight to cleanup.
            If Microsoft.VisualBasic.Left(VarName, 1) = StringTable2.GetText(268981) And Microsoft.VisualBasic.Right(VarName, 1) = StringTable2.GetText(177008) Then GoTo cleanup
            '
            Dim hpos As Integer
            Dim LB As Integer, UB As Integer
            Dim LeftS As String
            Dim I0 As Integer
            '
            ' Get the array of variables from the textbox
            If InStr(VarName, StringTable2.GetText(37187)) > 0 Then
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(118599), StringTable2.GetText(50052))
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(49368), StringTable2.GetText(37187))
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(328400), StringTable2.GetText(318739))
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(279486), StringTable2.GetText(318739))
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(328405), StringTable2.GetText(171998))
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(328410), StringTable2.GetText(171998))
                VarName = LineParser.RemoveOutside(VarName, StringTable2.GetText(50052), StringTable2.GetText(37187), StringTable2.GetText(36886))
                VarName = LineParser.ReplaceOutside(VarName, StringTable2.GetText(37146), StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
                VarName = LineParser.ReplaceOutside(VarName, StringTable2.GetText(76844), StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
                VarName = LineParser.ReplaceOutside(VarName, ValueModule.Separator, StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
                VarName = LineParser.ReplaceOutside(VarName, ValueModule.DefaultCode, StringTable2.GetText(328415), StringTable2.GetText(37187), StringTable2.GetText(36886))
                VarName = Replace(VarName, StringTable2.GetText(37146), ValueModule.DefaultCode)
                VarName = Replace(VarName, StringTable2.GetText(76844), ValueModule.DefaultCode)
                VarName = FormatHelpers.ReplaceText(VarName, StringTable2.GetText(328415), ValueModule.Separator)
                ' If DefaultCode is still present, the text is split on it; otherwise SplitWords
                ' splits it.
                If InStr(VarName, ValueModule.DefaultCode) > 0 Then
                    num = LineParser.GetColumnCount(VarName, ValueModule.DefaultCode, ExprList)
                Else
                    num = LineParser.SplitWords(VarName, ExprList)
                End If
                '
                ReDim ConditionIndexes(num)
                ReDim ConditionOperators(num)
                ConditionCount = 0
                '
                ' Split off the condition of each item.
                For I = 1 To num
                    ' The text before the marker is the variable reference, and the marker plus
                    ' the text after it is kept as the operator. For example, with an item 8
                    ' characters long and hpos = 3, LeftS is the first 2 characters and Right
                    ' takes 8 - 3 + 1 = 6 characters, beginning at the marker.
                    hpos = InStr(ExprList(I), StringTable2.GetText(37187))
                    If hpos > 0 Then
                        LeftS = Microsoft.VisualBasic.Left(ExprList(I), hpos - 1)
                        ConditionCount += 1
                        If IsNumeric(LeftS) Then
                            ConditionIndexes(ConditionCount) = CInt(LeftS)
                        Else
                            ' LookupName starts from _variableCount, and the +1 moves the result
                            ' to 1-based. If the value is left at that starting point, the result
                            ' is _variableCount + 1, which lies outside the range the list-box
                            ' step accepts.
                            ConditionIndexes(ConditionCount) = _variableCount
                            LineParser.LookupName(UniqueNames, ConditionIndexes(ConditionCount), UCase(LeftS))
                            ConditionIndexes(ConditionCount) += 1
                        End If
                        ConditionOperators(ConditionCount) = Microsoft.VisualBasic.Right(ExprList(I), ExprList(I).Length - hpos + 1)
                        ExprList(I) = LeftS
                    End If
                Next I
            Else
                ' Without a condition marker, both delimiter texts become DefaultCode before
                ' splitting. ConditionCount is reset so that RebuildExpression uses the plain
                ' range builder.
                VarName = Replace(VarName, StringTable2.GetText(37146), ValueModule.DefaultCode)
                VarName = Replace(VarName, StringTable2.GetText(76844), ValueModule.DefaultCode)
                num = LineParser.SplitWords(VarName, ExprList)
                ConditionCount = 0
            End If
            '
            ' Finally, set the variable list box
            Dim ii As Integer
            ' Updates stay suspended while items are added. The Exit For in single-selection mode
            ' leaves only the loop, so EndUpdate still runs for both boxes.
            SelectedVarsListBox.BeginUpdate()
            VarsListBox.BeginUpdate()
            For I = 1 To num
                VarName = Trim(ExprList(I))
                If VarName = "" Then GoTo jump
                ' Each item is split on the range text. One part is a single variable with UB = 0,
                ' two parts are a range, and any other count sets both bounds to 0, which adds
                ' nothing because LB fails the range check.
                ii = LineParser.GetColumnCount(VarName, StringTable2.GetText(328418), ValList)
                Select Case ii
                    Case 1
                        If IsNumeric(ValList(1)) Then
                            LB = CInt(ValList(1))
                        Else
                            LB = _variableCount
                            LineParser.LookupName(UniqueNames, LB, UCase(ValList(1)))
                            LB += 1
                        End If
                        UB = 0
                    Case 2
                        If IsNumeric(ValList(1)) Then
                            LB = CInt(ValList(1))
                        Else
                            LB = _variableCount
                            LineParser.LookupName(UniqueNames, LB, UCase(ValList(1)))
                            LB += 1
                        End If
                        If IsNumeric(ValList(2)) Then
                            UB = CInt(ValList(2))
                        Else
                            UB = _variableCount
                            LineParser.LookupName(UniqueNames, UB, UCase(ValList(2)))
                            UB += 1
                        End If
                    Case Else
                        LB = 0
                        UB = 0
                End Select
                '
                If LB = UB Then UB = 0
                If UseItemListBox Then
                    Dim lb1 As ListBoxNC
                    lb1 = Me.SelectedVarsListBox
                    ' With _variableCount = 10, the range 2 to 4 adds ColumnNames(2), (3) and (4).
                    ' A reversed range such as 5 to 3, or an upper bound above 10, adds only
                    ' ColumnNames(LB).
                    If LB >= 1 And LB <= _variableCount Then
                        If LB < UB And UB <= _variableCount Then
                            For I0 = LB To UB
                                lb1.Items.Add(ColumnNames(I0))
                            Next I0
                        Else
                            lb1.Items.Add(ColumnNames(LB))
                        End If
                    End If
                    lb1 = Nothing
                Else
                    ' In single-selection mode only the first non-empty item is used, and any
                    ' upper bound is ignored. _searchText keeps the chosen name for
                    ' RebuildExpression and is cleared when the position is out of range.
                    Dim lb1 As ListBoxNC
                    lb1 = Me.VarsListBox
                    If LB > 0 And LB <= _variableCount Then
                        _searchText = ColumnNames(LB)
                        lb1.SelectedItems.Add(_searchText)
                    Else
                        _searchText = ""
                    End If
                    Exit For
                End If
' Empty items jump here and are skipped.
jump:
            Next I
            Me.SelectedVarsListBox.EndUpdate()
            Me.VarsListBox.EndUpdate()
        End If
        '
cleanup:
        Cursor.Current = Cursors.Default
        IsUpdating = False
    End Sub
    '
    '
    Private Sub RebuildExpression()
        ' The entered value is set to the names of
        ' the selected variables.
        IsUpdating = True
        ' Every rebuild marks the form dirty while filters are active.
        If HasFilters Then IsDirty = True
        Dim I, n As Integer
        Dim sellist(0) As Integer
        Dim nitem As String
        '
        If UseItemListBox Then
            n = Me.SelectedVarsListBox.Items.Count
            ReDim sellist(n)
            For Each nitem In Me.SelectedVarsListBox.Items
                ' sellist holds 0-based positions. An item that is not found in ColumnNames gives
                ' -1 - 1 = -2.
                sellist(I) = Array.IndexOf(ColumnNames, nitem) - 1
                I = I + 1
            Next
        ElseIf _searchText <> "" Then
            ' In single-selection mode sellist has one entry at index 0. When neither branch runs,
            ' n stays 0.
            n = 1
            ReDim sellist(n)
            sellist(0) = Array.IndexOf(ColumnNames, _searchText) - 1
        End If

        ' The presence of stored conditions decides which builder is used. Abbreviation needs both
        ' the setting and n <= 1000, so 1500 selected items are never abbreviated.
        If ConditionCount = 0 Then
            EnteredValue = FormatHelpers.BuildRangeString(n, ItemValues, sellist, IncludeAll, n <= 1000 AndAlso ReportSettings.AbbreviateRanges)
        Else
            EnteredValue = FormatHelpers.BuildRangeStringWithExclusions(n, ItemValues, sellist, IncludeAll, ConditionCount, ConditionIndexes, ConditionOperators, n <= 1000 AndAlso ReportSettings.AbbreviateRanges)
        End If

        IsUpdating = False
    End Sub


    Private Function GetVariableText(ByVal indx As Integer) As String
        ' Returns the text shown for a variable in the current mode.
        Select Case CurrentFilterMode
            Case ImportSettings.VariableField.ColumnHeader2
                Return ExportHelpers.GetVariableLabel(indx)
            Case ImportSettings.VariableField.Header2
                Dim s As String
                ' Header text is cut to 30 characters and gets a prefix only when it is not empty.
                s = AppHelpers.TruncateText(CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Header2, indx)), 30)
                If s <> "" Then s = StringTable2.GetText(328423) & s
                Return s
            Case ImportSettings.VariableField.Filter2
                Dim s As String = ""
                If HasFilters Then
                    ' Every active condition whose variable resolves to indx is formatted raw and
                    ' appended after a Separator.
                    For i As Integer = 1 To ActiveFilter.NumConditions
                        With ActiveFilter.Conditions(i)
                            If .ConditionType <> ImportSettings.ConditionKind.None2 Then
                                If ExportHelpers.FindVariableIndex(.VarName) = indx Then
                                    Dim t As String = ConditionChecker.BuildFilterCondition(ActiveFilter.Conditions(i), ImportSettings.ConditionFormat.Raw)
                                    If t <> "" Then
                                        s = s & ValueModule.Separator & t
                                    End If
                                End If
                            End If
                        End With
                    Next
                    If s <> "" Then
                        ' The leading character put in front of the first condition is dropped,
                        ' and the truncation to 30 characters applies to the whole joined text.
                        s = s.Remove(0, 1)
                        s = AppHelpers.TruncateText(s, 30)
                    End If
                End If
                Return s
            Case ImportSettings.VariableField.ColumnSpan, ImportSettings.VariableField.Row2, ImportSettings.VariableField.Footer, ImportSettings.VariableField.Label3
                Return ""
            Case Else
                Return ""
        End Select
    End Function


    Private Sub ScrollToSelection()
        ' The selection is synced before paging and painting, so both show the new selection.
        SyncListSelection(SelectMode.Variables)
        If IsPreviewEnabled Then RefreshPaging(False)
        Me.VarsListBox.Refresh()
        With Me.SelectedVarsListBox
            ' Brings the selected item to the top of the list box.
            .TopIndex = .SelectedIndex
            ' Brings up the list to be edited.
            System.Windows.Forms.Application.DoEvents()
            .Focus()
            .Refresh()
            If .SelectedItems.Count > 0 Then
                ' The preview column is the 0-based position of the first selected item. A single
                ' selection is centred in the grid, and a multiple selection is aligned to the
                ' left.
                Dim I0 As Integer = Array.IndexOf(ColumnNames, .SelectedItems(0)) - 1
                If .SelectedItems.Count = 1 Then
                    ShowPreviewColumn(I0, FarPoint.Win.Spread.HorizontalPosition.Center)
                Else
                    ShowPreviewColumn(I0, FarPoint.Win.Spread.HorizontalPosition.Left)
                End If
            End If
        End With
    End Sub

    Private Sub RemoveSelectedItems()
        ' Removes selected variables from the list
        Dim i, Index As Integer
        '
        _isUpdating = True
        Me.Cursor = Cursors.WaitCursor
        Me.SelectedVarsListBox.BeginUpdate()
        With Me.SelectedVarsListBox
            ' Index keeps the first selected position so that the selection can be restored after
            ' the removal.
            If .SelectedItems.Count > 0 Then Index = .SelectedIndices(0)
            ' The first selected item is removed repeatedly, because each removal changes
            ' SelectedItems.
            Do While .SelectedItems.Count > 0
                .Items.Remove(.SelectedItems(0))
            Loop
        End With

        If IsPreviewEnabled Then
            ' The scroll position of VarsListBox is saved and restored around the reload.
            i = Me.VarsListBox.TopIndex
            SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            Me.VarsListBox.TopIndex = i
        End If
        _isUpdating = False

        '
        ' Update the rest of the form.
        Me.Cursor = Cursors.WaitCursor
        If Not IsReadOnly Then
            ' With an empty list the edit buttons are disabled and the focus goes to VarsListBox. In
            ' read-only mode the buttons are left as they are.
            If Me.SelectedVarsListBox.Items.Count = 0 Then
                Me.cmdSelDelete.Enabled = False
                Me.cmdSelTop.Enabled = False
                Me.cmdSelUp.Enabled = False
                Me.cmdSelDown.Enabled = False
                Me.cmdSelRemoveAll.Enabled = False
                Me.VarsListBox.Focus()
            Else
                ' The selection stays at the same position, or moves to the last item if that
                ' position no longer exists. For example, removing indices 3 and 4 from 5 items
                ' sets Index to 3, which exceeds the new last index 2, so index 2 is selected.
                If Index <= Me.SelectedVarsListBox.Items.Count - 1 Then
                    Me.SelectedVarsListBox.SelectedIndex = Index
                Else
                    Me.SelectedVarsListBox.SelectedIndex = Me.SelectedVarsListBox.Items.Count - 1
                End If
                Me.cmdSelDelete.Enabled = True
            End If
        End If
        Me.SelectedVarsListBox.EndUpdate()
        '
        Call ApplyFilters(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
        If IsPreviewEnabled Then Call RefreshPaging(False)
        Call UpdateButtonState()
        Call UpdateButtonStates()

        Me.VarsListBox.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ClearItemList()
        ' Removes all variables from the list
        With Me.SelectedVarsListBox
            .Items.Clear()
        End With
        '
        If Not IsReadOnly Then
            If IsPreviewEnabled Then Call SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            Call UpdateButtonState()
            Call UpdateButtonStates()
            With Me.VarsListBox
                .Refresh()
                ' With an empty VarsListBox the grid is pointed at index 0.
                If .Items.Count > 0 Then
                    ShowPreviewColumn(.TopIndex, FarPoint.Win.Spread.HorizontalPosition.Left)
                Else
                    ShowPreviewColumn(0, FarPoint.Win.Spread.HorizontalPosition.Left)
                End If
            End With
        End If
    End Sub
End Class
End Namespace
