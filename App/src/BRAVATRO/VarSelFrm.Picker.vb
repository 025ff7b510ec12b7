Imports FarPoint.Win.Spread
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm

    ''' <summary>
    ''' The picker for a filter: the list shows each variable's conditions of the given filter.
    ''' </summary>
    Friend Sub New(ByRef helpSection As String, ByVal filter As ImportSettings.FilterType, ByVal multiSelect As Boolean, ByVal showLabels As Boolean, ByVal title As String, ByVal ownerForm As Object)
        Me.New(helpSection, multiSelect, showLabels, title, "", ownerForm, True, ImportSettings.VariableField.Filter2)
        ActiveFilter = filter
        HasFilters = True
        ' The labels were built before the filter was known.
        For k As Integer = 1 To _variableCount
            _itemLabels(k) = GetVariableText(k)
        Next
    End Sub

    ''' <summary>
    ''' Shows the picker with VarText as the starting selection. On OK, VarText gets the chosen
    ''' variables and the result is True; otherwise VarText is left as passed.
    ''' </summary>
    Friend Shared Function SelectVariable(ByRef VarText As String, ByVal multiSelect As Boolean, ByVal showLabels As Boolean, ByVal title As String, ByVal varFile As String, ByVal ownerForm As Object) As Boolean
        Dim picked As Boolean = False
        Dim VSFrm As New VarSelFrm(VarText, multiSelect, showLabels, title, varFile, ownerForm)
        If VSFrm._variableCount > 0 Then
            If VSFrm.ShowDialog = DialogResult.OK Then
                VarText = VSFrm.EnteredValue
                picked = True
            End If
        End If
        VSFrm.Dispose()
        Return picked
    End Function

    Friend Shared Sub Start(ByRef VarText As String, ByVal multiSelect As Boolean, ByVal showLabels As Boolean, ByVal title As String, ByVal varFile As String, ByVal ownerForm As Object)
        SelectVariable(VarText, multiSelect, showLabels, title, varFile, ownerForm)
    End Sub

    ''' <summary>Scrolls the preview grid to the given 0-based column.</summary>
    Private Sub ShowPreviewColumn(ByVal column As Integer, ByVal position As HorizontalPosition)
        fpUnit.ShowColumn(0, column, position)
    End Sub

    ''' <summary>The 0-based grid column of the list's first selected item, else of its first item.</summary>
    Private Function GetPreviewColumn(ByVal list As ListBox) As Integer
        If list.SelectedItems.Count > 0 Then
            Return Array.IndexOf(ColumnNames, list.SelectedItems(0)) - 1
        End If
        Return Array.IndexOf(ColumnNames, list.Items(0)) - 1
    End Function

    ''' <summary>The 0-based grid column of the list's top visible item.</summary>
    Private Function PreviousSearchIndex(ByVal list As ListBox) As Integer
        If list.Items.Count = 0 Then Return 0
        Return Array.IndexOf(ColumnNames, list.Items(list.TopIndex)) - 1
    End Function

    ''' <summary>Selects in the preview grid the columns of the variables in the selected list.</summary>
    Private Sub LoadItemPreview()
        fpunit_Sheet2.Models.Selection.ClearSelection()
        For Each item As Object In SelectedVarsListBox.Items
            Dim vnum As Integer = Array.IndexOf(ColumnNames, item) - 1
            If vnum >= 0 Then fpunit_Sheet2.Models.Selection.AddSelection(-1, vnum, -1, 1)
        Next
    End Sub

    ''' <summary>Selects every item of the selected list without the draw handlers touching the grid.</summary>
    Private Sub PrepareSelection()
        _isUpdating = True
        SelectedVarsListBox.BeginUpdate()
        For i As Integer = 0 To SelectedVarsListBox.Items.Count - 1
            SelectedVarsListBox.SetSelected(i, True)
        Next
        SelectedVarsListBox.EndUpdate()
        _isUpdating = False
    End Sub

    ''' <summary>Opens or closes the data preview under the lists; the state is saved on closing.</summary>
    Private Sub ShowLabelPanel(ByVal show As Boolean)
        _isLoadingData = show
        splVarSelTopMid.Panel2Collapsed = Not show
        OpenPreviewButton.Visible = show
        ClosedPreviewButton.Visible = Not show
    End Sub

    ''' <summary>Fills names and labels (1-based) in the order of the variables read from a file.</summary>
    Private Sub FillVariableLists(ByRef names() As String, ByRef labels() As String, ByVal order() As String)
        ReDim names(_variableCount)
        ReDim labels(_variableCount)
        For k As Integer = 1 To _variableCount
            names(k) = order(k)
            labels(k) = _itemLabels(k)
        Next
    End Sub

    Private Sub SizeThisSheet(ByVal sheet As SheetView)
        sheet.RowCount = DefaultRowCount
        sheet.ColumnCount = _variableCount
    End Sub

    Private Sub lstContinuous_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarsListBox.SelectedIndexChanged
        If IsUpdating Then Exit Sub
        IsDirty = True
        ' In single selection the chosen name is the whole selection (see RebuildExpression).
        If Not UseItemListBox AndAlso VarsListBox.SelectedItems.Count > 0 Then
            _searchText = CStr(VarsListBox.SelectedItems(0))
        End If
        UpdateButtonState()
    End Sub

    Private Sub ListBoxVariablesSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedVarsListBox.SelectedIndexChanged
        If IsUpdating Then Exit Sub
        IsDirty = True
        UpdateButtonStates()
    End Sub

    Private Sub OnSelectClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelSelect.Click
        ScrollToSelection()
    End Sub

    Private Sub OnDeselectClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelDelete.Click
        RemoveSelectedItems()
    End Sub

    Private Sub OnPreviewButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenPreviewButton.Click, ClosedPreviewButton.Click
        ShowLabelPanel(sender Is ClosedPreviewButton)
    End Sub

End Class
End Namespace
