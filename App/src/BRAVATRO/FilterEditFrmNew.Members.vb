Imports Charting
Imports Charting.ImportSettings
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OK stays usable while the filter has conditions, or had some when the dialog opened, so
    ''' that removing every condition can still be confirmed.
    ''' </summary>
    Private Sub UpdateOKButton()
        Btn_OK.Enabled = _currentFilter.NumConditions > 0 OrElse _savedFilter.NumConditions > 0
    End Sub

    ''' <summary>
    ''' Takes the edited filter over into the data window: the condition on screen is saved, the
    ''' conditions are joined as the All/Any buttons say, and the filter is applied when it differs
    ''' from the one the dialog started with.
    ''' </summary>
    Private Sub UpdateFilterFromGUI()
        If _currentFilter.NumConditions >= 1 AndAlso ListBox_FilterConditions.SelectedIndex >= 0 Then
            SaveCurrentCondition()
        End If
        If RB_Any.Checked Then
            _currentFilter.ConditionCombineType = CombineType.OrType
        Else
            _currentFilter.ConditionCombineType = CombineType.AndType
        End If
        ConditionChecker.RebuildStatement(_currentFilter)
        If ConditionChecker.IsFilterDifferent(_savedFilter, _currentFilter) Then
            AppContext.ChartFormFactory.GetMainForm().Context.Filter = _currentFilter
            ConditionChecker.BuildVariableFilters(_currentFilter)
        End If
    End Sub

    ''' <summary>
    ''' Marks the value lists for a rebuild; the next refresh fills the range pickers and the
    ''' checked value list from the condition's column.
    ''' </summary>
    Private Sub FillComboBoxes()
        _valueListsDirty = True
        _comboBoxesFilled = True
    End Sub

    ''' <summary>A listed value as text: trimmed, and without the quotes that NormalizeValue adds.</summary>
    Private Function CleanListValue(ByVal value As String) As String
        Return FormatHelpers.StripQuotes(Trim(value), False)
    End Function

    ''' <summary>Spreads the loaded values over the number of columns that SpinBox_NumVarCols shows.</summary>
    Private Sub ArrangeListColumns(ByVal list As ListBoxNC)
        Dim cols As Integer = Math.Max(CInt(SpinBox_NumVarCols.Value), 1)
        list.MultiColumn = cols > 1
        If list.MultiColumn Then list.ColumnWidth = Math.Max(list.ClientSize.Width \ cols, 1)
    End Sub

    ''' <summary>Swaps upper and lower case in text (the selection of the expression box).</summary>
    Private Sub SwapCase(ByRef text As String)
        Dim chars() As Char = text.ToCharArray()
        For i As Integer = 0 To chars.Length - 1
            If Char.IsUpper(chars(i)) Then
                chars(i) = Char.ToLower(chars(i))
            ElseIf Char.IsLower(chars(i)) Then
                chars(i) = Char.ToUpper(chars(i))
            End If
        Next
        text = New String(chars)
    End Sub

End Class
End Namespace
