' Code for the variable picker form that rebuilds the available-variables list from filter
' options, sorts the selected-variables list, sizes the available list's columns, and styles a
' collapsible panel header. SetVarListBoxViewState saves the current selection, calls ApplyFilters
' to fill _filteredVariables and _filteredCount, refills VarsListBox from them, restores the
' selection and then calls RefreshPaging. It sets _isPreviewLoaded first, so RefreshPaging does
' nothing while the list is rebuilt. Name arrays are 1-based: slot 0 is never filled, and counts
' are upper bounds.
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits System.Windows.Forms.Form


    '--------------------------------------------------------------------------------------------
    '                          "WORKING AND OUTPUT" VARIABLES
    '--------------------------------------------------------------------------------------------

    Private Sub UpdateButtonStates()
        If Not (UseItemListBox) Then
            Exit Sub
        End If

        ' _isUpdating makes a nested call return at once if a handler fired by the Enabled or
        ' focus changes below calls back into this method.
        If (_isUpdating) Then
            Exit Sub
        End If

        _isUpdating = True
        Dim DVList As ListBoxNC = SelectedVarsListBox
        ' Add depends only on the selected list having items, not on any selection.
        cmdSelAdd.Enabled = (DVList.Items.Count <> 0)
        If (DVList.Items.Count = 0) Or (DVList.SelectedItems.Count = 0) Then
            cmdSelTop.Enabled = False
            cmdSelUp.Enabled = False
            cmdSelDown.Enabled = False
            cmdSelRemoveAll.Enabled = False
            cmdSelDelete.Enabled = False
        Else
            ' Top and Up are disabled when the first selected item is at index 0 or when every
            ' item is selected. With 4 items and indexes 1 and 2 selected, they stay enabled.
            Dim EnableLeft As Boolean = (DVList.SelectedIndex <> 0) And (DVList.SelectedItems.Count <> DVList.Items.Count)
            ' Down and RemoveAll follow the same rule at the other end: the last selected item is
            ' compared by value with the last item in the list.
            Dim EnableRight As Boolean = (Not (DVList.SelectedItems(DVList.SelectedItems.Count - 1) = DVList.Items(DVList.Items.Count - 1))) And (DVList.SelectedItems.Count <> DVList.Items.Count)
            Dim ReturnLeft As Boolean = False
            Dim ReturnRight As Boolean = False
            ' Focus is checked before Enabled changes below, so it still shows which button the
            ' user was on.
            If (Not (EnableLeft)) Then
                If (cmdSelTop.Focused) Or (cmdSelUp.Focused) Then
                    ReturnLeft = True
                End If
            End If

            If (Not (EnableRight)) Then
                If (cmdSelDown.Focused) Or (cmdSelRemoveAll.Focused) Then
                    ReturnRight = True
                End If
            End If

            cmdSelTop.Enabled = EnableLeft
            cmdSelUp.Enabled = EnableLeft
            cmdSelDown.Enabled = EnableRight
            cmdSelRemoveAll.Enabled = EnableRight
            cmdSelDelete.Enabled = True
            ' When both flags are set, ReturnLeft wins and focus goes to cmdSelDown.
            If (ReturnLeft) Then
                cmdSelDown.Focus()
            ElseIf (ReturnRight) Then
                cmdSelTop.Focus()
            End If
        End If

        DVList = Nothing
        _isUpdating = False
    End Sub

    ''' <summary>
    ''' Rebuilds VarsListBox from the filter options and keeps whatever was selected before, as far
    ''' as those items come back.
    ''' </summary>
    Public Sub SetVarListBoxViewState(ByVal Sorted As Boolean, ByVal HideEmpty As Boolean, ByVal HideData As Boolean, ByVal HideSelected As Boolean)
        ' While this flag is set, RefreshPaging exits at once, so column layout is not recomputed
        ' for each change during the rebuild.
        _isPreviewLoaded = True
        Dim i As Integer
        Dim NumSels As Integer = VarsListBox.SelectedItems.Count
        ' Sized NumSels+1 and filled from index 1. Slot 0 stays Nothing and is skipped by the
        ' check when reselecting.
        Dim SelList(NumSels) As Object
        i = 1
        Dim Obj, SelObj As Object
        For Each Obj In VarsListBox.SelectedItems
            SelList(i) = Obj
            i = i + 1
        Next Obj
        VarsListBox.Items.Clear()
        ApplyFilters(Sorted, HideEmpty, HideData, HideSelected)
        VarsListBox.BeginUpdate()
        Charting.AppHelpers.AddDataToDataVarListBoxReal(VarsListBox, _filteredVariables, 1, _filteredCount)
        If (NumSels > 0) Then
            For Each SelObj In SelList
                If SelObj IsNot Nothing Then
                    VarsListBox.SelectedItems.Add(SelObj)
                End If
            Next SelObj
        End If
        VarsListBox.EndUpdate()
        ' The flag is cleared before RefreshPaging, which would otherwise return without doing
        ' anything.
        _isPreviewLoaded = False
        RefreshPaging(False)
    End Sub

    ''' <summary>
    ''' Builds _filteredVariables(1.._filteredCount) from ColumnLabels or ColumnNames, each read
    ''' over indexes 1.._variableCount.
    ''' </summary>
    Private Sub ApplyFilters(ByVal Sorted As Boolean, ByVal HideEmpty As Boolean, ByVal HideData As Boolean, ByVal HideSelected As Boolean)
        Dim i, j As Integer
        Dim SourceNames() As String

        If (Sorted) Then
            SourceNames = ColumnLabels.Clone
        Else
            SourceNames = ColumnNames.Clone
        End If

        Dim KeptNames() As String

        ' HideEmpty takes precedence over HideData. A name matching _searchText is always kept.
        ' With _variableCount 5 and two names containing the marker text, HideEmpty keeps j = 3
        ' and HideData keeps j = 2.
        If (HideEmpty) Then
            j = 0
            ReDim KeptNames(_variableCount)
            For i = 1 To _variableCount
                If (InStr(SourceNames(i), Charting.StringTable2.GetText(181313)) <= 0) Or (SourceNames(i) = _searchText) Then
                    j = j + 1
                    KeptNames(j) = SourceNames(i)
                End If
            Next i
            ReDim Preserve KeptNames(j)
        ElseIf (HideData) Then
            j = 0
            ReDim KeptNames(_variableCount)
            For i = 1 To _variableCount
                If (InStr(SourceNames(i), Charting.StringTable2.GetText(181313)) > 0) Or (SourceNames(i) = _searchText) Then
                    j = j + 1
                    KeptNames(j) = SourceNames(i)
                End If
            Next i
            ReDim Preserve KeptNames(j)
        Else
            ' No text filter applies, so all _variableCount names pass on to the selection filter.
            KeptNames = SourceNames.Clone
            j = _variableCount
        End If

        If (HideSelected) Then
            _filteredCount = 0
            ' Names already in SelectedVarsListBox are left out. _filteredCount is the last slot
            ' filled and is later passed as the upper bound for the refill.
            ReDim _filteredVariables(_variableCount)
            For i = 1 To j
                If Not (SelectedVarsListBox.Items.Contains(KeptNames(i))) Then
                    _filteredCount = _filteredCount + 1
                    _filteredVariables(_filteredCount) = KeptNames(i)
                End If
            Next i
            ReDim Preserve _filteredVariables(_filteredCount)
        Else
            _filteredVariables = KeptNames.Clone
            _filteredCount = j
        End If

        ' These are set from the full variable count, not from _filteredCount.
        _previewWidth = _variableCount
        _displayedCount = _variableCount
        Using G As System.Drawing.Graphics = CreateGraphics()
            ' Width in pixels of the prefix text plus the count, measured in the list's font. It
            ' becomes both the first offset and the last width.
            _firstTextOffset = G.MeasureString(Charting.StringTable2.GetText(50052) + CStr(_previewWidth), VarsListBox.Font).Width
        End Using
        _lastTextWidth = _firstTextOffset
    End Sub

    ''' <summary>
    ''' Rebuilds SelectedVarsListBox in alphabetical order, or, when Sort is False, in the order the
    ''' names appear in ColumnNames. The selection is kept.
    ''' </summary>
    Private Sub SortListBoxItems(ByVal Sort As Boolean)
        Dim NumberOfItems, NumberOfSelections As Integer
        Dim StoredDVListStringArray() As String
        Dim Index As Integer = 0
        Dim StoredSelectionListStringArray() As String
        Dim StoredDVListSortArray() As Integer
        Dim ItemText As String
        Dim j As Integer
        With SelectedVarsListBox
            .BeginUpdate()
            NumberOfItems = .Items.Count
            ' Arrays are filled from index 1, so slot 0 holds Nothing (or 0 in the integer array).
            ReDim StoredDVListStringArray(NumberOfItems)
            Index = 0
            For Each ItemText In .Items
                Index = Index + 1
                StoredDVListStringArray(Index) = ItemText
            Next ItemText

            NumberOfSelections = .SelectedItems.Count
            ReDim StoredSelectionListStringArray(NumberOfSelections)
            Index = 0
            For Each ItemText In .SelectedItems
                Index = Index + 1
                StoredSelectionListStringArray(Index) = ItemText
            Next ItemText
            .Items.Clear()

            If (Sort) Then
                ' Array.Sort puts Nothing before any string, so slot 0 stays empty and the sorted
                ' names remain in 1..NumberOfItems.
                System.Array.Sort(StoredDVListStringArray)
                For j = 1 To NumberOfItems
                    .Items.Add(StoredDVListStringArray(j))
                Next j
            Else
                Index = 0
                ReDim StoredDVListSortArray(NumberOfItems)
                ' Each name is replaced by its index in ColumnNames, and those indexes are sorted.
                ' Items "C" and "A" at indexes 3 and 1 give {0,3,1}, which sorts to {0,1,3}, so
                ' ColumnNames(1) is added first, then ColumnNames(3).
                For j = 1 To NumberOfItems
                    Index = Index + 1
                    StoredDVListSortArray(Index) = Array.IndexOf(ColumnNames, StoredDVListStringArray(Index))
                Next j

                System.Array.Sort(StoredDVListSortArray)

                For j = 1 To NumberOfItems
                    .Items.Add(ColumnNames(StoredDVListSortArray(j)))
                Next j
            End If

            ' Items were cleared and re-added, so the saved selected strings are selected again by
            ' value.
            If (NumberOfSelections > 0) Then
                For Each ItemText In StoredSelectionListStringArray
                    If ItemText IsNot Nothing Then
                        .SelectedItems.Add(ItemText)
                    End If
                Next ItemText
            End If

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Sets how many columns VarsListBox shows, capped by _currentPage, and enables the zoom
    ''' buttons. _isPreviewLoaded blocks re-entry and also blocks calls made during
    ''' SetVarListBoxViewState.
    ''' </summary>
    Private Sub RefreshPaging(ByVal SetValues As Boolean)
        If (_isPreviewLoaded) Then
            Exit Sub
        End If
        _isPreviewLoaded = True
        Dim DataPerColumn, VisibleItems, VisibleRows As Integer
        Dim DVListBox As ListBoxNC = VarsListBox
        Dim TotalSize As Integer = DVListBox.Items.Count
        With DVListBox
            Dim ListBoxHeight As Integer = DVListBox.DisplayRectangle.Height

            Dim ItemHeight As Integer = DVListBox.ItemHeight
            ' Rows that fit in one column, at least 1. A 200-pixel height with 16-pixel items
            ' gives 12. With 50 items that needs ceil(50/12) = 5 columns, and _currentPage 3 shows
            ' 3 of them.
            DataPerColumn = Math.Max(1, Math.Floor(ListBoxHeight / ItemHeight))
            VisibleRows = Math.Ceiling(TotalSize / DataPerColumn)
            VisibleItems = Math.Min(_currentPage, VisibleRows)
            Charting.AppHelpers.SetListBoxColumns(VarsListBox, VisibleItems)
            ' Zoom-in needs more than one column in use. Zoom-max needs _currentPage below 15 and
            ' fewer columns shown than the items need.
            DataVar_ZoomIn_ButtonNC.Enabled = ((_currentPage > 1) And (VisibleRows > 1))
            DataVar_ZoomMax_ButtonNC.Enabled = ((_currentPage < 15) And (VisibleItems < VisibleRows))
            ZoomIn_DataVarNumber_ButtonNC.Enabled = ((_currentPage > 1) And (VisibleRows > 1))
            ZoomMax_DataVarNumber_ButtonNC.Enabled = ((_currentPage < 15) And (VisibleItems < VisibleRows))
            ' With SetValues, _currentPage is lowered to the number of columns actually shown,
            ' never raised.
            If (SetValues) Then
                If (_currentPage > VisibleItems) Then
                    _currentPage = VisibleItems
                End If
            End If
        End With

        DVListBox = Nothing
        _isPreviewLoaded = False
    End Sub

    ''' <summary>
    ''' Gives the header white text on dark gray with light icons when its button has focus, and
    ''' dark blue text on light gray with dark icons otherwise.
    ''' </summary>
    Private Sub StylePanelHeader(ByRef CollapseExpand_ButtonNC As RENLEVO1.ButtonNC, ByRef CollapseExpand_PanelExtended As RENLEVO1.PanelCurvedNC, ByVal BtnHasFocus As Boolean)
        With CollapseExpand_ButtonNC
            If (BtnHasFocus) Then
                .ForeColor = Color.White
                CollapseExpand_PanelExtended.BackColor = Color.DarkGray
                CollapseExpand_PanelExtended.BackColor2 = Color.DarkGray
                ' _isLoadingData chooses the expand icon. Otherwise the collapse icon is shown, in
                ' the variant that matches the focus colors.
                If (_isLoadingData) Then
                    .Image = Charting.DpiScaler.ResizeImage(Charting.ImageResources.Panel_Expand_Light, 1.0, True)
                Else
                    .Image = Charting.DpiScaler.ResizeImage(Charting.ImageResources.Panel_Collapse_Light, 1.0, True)
                End If
            Else
                .ForeColor = Color.FromArgb(48, 82, 124)
                CollapseExpand_PanelExtended.BackColor = Color.FromArgb(235, 235, 235)
                CollapseExpand_PanelExtended.BackColor2 = Color.FromArgb(235, 235, 235)
                If (_isLoadingData) Then
                    .Image = Charting.DpiScaler.ResizeImage(Charting.ImageResources.Panel_Expand_Dark, 1.0, True)
                Else
                    .Image = Charting.DpiScaler.ResizeImage(Charting.ImageResources.Panel_Collapse_Dark, 1.0, True)
                End If
            End If
        End With
    End Sub

End Class
End Namespace
