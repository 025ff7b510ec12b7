' Turns the form's list and toolbar choices into filter text. BuildFilterString joins the checked
' entries of CheckedListBox1, passing each through NormalizeValue, which quotes it according to
' _conditionKind. ApplyConditionText appends split values to the selected condition of
' _currentFilter, rebuilds its condition string and sets _valueListsDirty. OnToolbarClick maps
' each button to an action code for InsertSnippet, which edits TextBox_AdvancedFilter at the
' caret. InitializeDefaults fills ListBox_Variables from _listValues or _defaultValues and sets
' _advancedInitialized.
Imports RENLEVO1
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits Form

#Region "Field Declarations"

#End Region


#Region "Private Functions"

    ''' <summary>
    ''' Quotes a value only when it is not numeric and is not _filterExpression. For Date2, text
    ''' that ExportHelpers.IsDateText accepts also stays unquoted. Other kinds come back unchanged,
    ''' and so does "42" for any kind.
    ''' </summary>
    Private Function NormalizeValue(ByVal sValue As String) As String
        Select Case Me._conditionKind
            Case ValueModule.DataKind.Ascending2, ValueModule.DataKind.Text2
                If Not IsNumeric(sValue) Then
                    If sValue <> _filterExpression Then
                        sValue = FormatHelpers.QuoteString(sValue, False)
                    End If
                End If
            Case ValueModule.DataKind.Date2
                If Not (IsNumeric(sValue)) And Not (ExportHelpers.IsDateText((sValue))) Then
                    If sValue <> _filterExpression Then
                        sValue = FormatHelpers.QuoteString(sValue, False)
                    End If
                End If
        End Select

        NormalizeValue = sValue
    End Function

    Private Function BuildFilterString() As String
        Dim strTemp As String
        Dim strBuilder As String
        Dim clbTemp As CheckedListBox
        Dim ilngCounter As Integer

        ' The starting text is removed by the second Replace below, so it does not survive into
        ' the result.
        strBuilder = StringTable2.GetText(180058)
        strTemp = ""

        clbTemp = CheckedListBox1

        ' The counter runs from 1 to Count, so each use subtracts one to get the list's zero-based
        ' index.
        For ilngCounter = 1 To clbTemp.Items.Count
            If clbTemp.GetItemChecked(ilngCounter - 1) Then

                strTemp = clbTemp.Items(ilngCounter - 1)

                ' Drops one trailing marker character from the entry before it is normalized.
                If Strings.Right(strTemp, 1) = StringTable2.GetText(181313) Then
                    strTemp = Strings.Left(strTemp, strTemp.Length - 1)
                End If

                strTemp = NormalizeValue(strTemp)
                ' Each checked entry adds a separator plus its value, so two checked entries give
                ' two separators and two values before the cleanup below.
                strBuilder = strBuilder & StringTable2.GetText(185261) & strTemp
            End If

        Next
        clbTemp = Nothing

        ' The first Replace turns one text into the starting text, and the second then deletes
        ' every occurrence of the starting text, including the prefix.
        strBuilder = Replace(strBuilder, StringTable2.GetText(185279), StringTable2.GetText(180058), 1, -1, CompareMethod.Binary)
        strBuilder = Replace(strBuilder, StringTable2.GetText(180058), "", 1, -1, CompareMethod.Binary)

        ' Any entry equal to _filterExpression was left unquoted by NormalizeValue and is swapped
        ' for a fixed text here.
        strBuilder = Replace(strBuilder, _filterExpression, StringTable2.GetText(175844), 1, -1, CompareMethod.Binary)
        If Len(strBuilder) = 0 Then
            strBuilder = ""
        End If

        BuildFilterString = strBuilder
    End Function

    Private Function ApplyConditionText(ByVal strCriteria As String) As Object
        Dim udTemp As ImportSettings.LogicRule
        Dim strArguementValues As String
        Dim strText As String
        Dim strValues As String

        strText = strCriteria

        strArguementValues = ""

        ' strValues is used as SplitCondition leaves it, and only that part of the split is kept.
        Call ConditionChecker.SplitCondition(strText, strArguementValues, udTemp, strValues)

        With _currentFilter.Conditions(_selectedConditionIndex)
            ' Appends to any values the condition already holds, behind a separator, so earlier
            ' list values are kept.
            .ListValues = .ListValues & StringTable2.GetText(185261) & strValues
        End With

        With _currentFilter.Conditions(_selectedConditionIndex)
            ' The condition string is rebuilt in List format from the updated ListValues, so it
            ' has to come after the append.
            .ConditionString = ConditionChecker.BuildFilterCondition(_currentFilter.Conditions(_selectedConditionIndex), ImportSettings.ConditionFormat.List)
        End With

        ' Marks the value lists as changed before the controls are refreshed.
        _valueListsDirty = True

        Call RefreshConditionControls()
    End Function

    Private Sub OnToolbarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_eq.Click, Btn_ne.Click, Btn_gt.Click, Btn_gte.Click, Btn_lt.Click, Btn_lte.Click, Btn_parenth.Click, Btn_quotes.Click, Btn_AND1.Click, Btn_OR1.Click, Btn_Clear.Click, Btn_plus.Click, Btn_minus.Click, Btn_mult.Click, Btn_div.Click, Btn_pwr.Click, Btn_AND2.Click, Btn_OR2.Click, Btn_AND3.Click, Btn_OR3.Click
        ' Buttons are told apart by control name, so renaming a button in the designer changes
        ' which branch it takes.
        Dim strButtonName As String = CType(sender, Button).Name
        If strButtonName = Btn_eq.Name Then
            ' The Equal button needs an item selected in ListBox_Variables.
            InsertSnippet(0, ListBox_Variables.SelectedItem.ToString)
        ElseIf strButtonName = Btn_ne.Name Then
            InsertSnippet(1)
        ElseIf strButtonName = Btn_gt.Name Then
            InsertSnippet(2)
        ElseIf strButtonName = Btn_gte.Name Then
            InsertSnippet(3)
        ElseIf strButtonName = Btn_lt.Name Then
            InsertSnippet(4)
        ElseIf strButtonName = Btn_lte.Name Then
            InsertSnippet(5)
        ElseIf strButtonName = Btn_parenth.Name Then
            InsertSnippet(6)
        ElseIf strButtonName = Btn_quotes.Name Then
            InsertSnippet(7)
        ElseIf strButtonName = Btn_AND1.Name Then
            InsertSnippet(8)
        ElseIf strButtonName = Btn_OR1.Name Then
            InsertSnippet(9)
        ElseIf strButtonName = Btn_Clear.Name Then
            InsertSnippet(10)
        Else
            ' Every other handled button inserts its own caption at the caret through action 11.
            InsertSnippet(11, CType(sender, Button).Text)
        End If
    End Sub

    Private Sub InitializeDefaults()
        Dim lstTemp As ListBox
        Dim iCounter As Integer

        ' Five columns, as set here, is passed to CreateUniqueNumericArray and shapes the list
        ' before it is cleared.
        SpinBox_NumVarCols.Value = 5

        lstTemp = ListBox_Variables
        Call AppHelpers.CreateUniqueNumericArray(lstTemp, CInt(SpinBox_NumVarCols.Value))
        Call ArrangeListColumns(CType(lstTemp, ListBoxNC))
        ListBox_Variables.Items.Clear()
        Call ExportHelpers.AppendVariableLines(_defaultValues, _listValues, True, ImportSettings.VariableField.Column2)

        CB_Sorted.Checked = ReportSettings.IsAscending

        ' The sort flag chooses the source, _listValues when ascending and _defaultValues
        ' otherwise, with the same start counter and sort column in both branches.
        If ReportSettings.IsAscending Then
            lstTemp = ListBox_Variables
            iCounter = 1
            Call AppHelpers.LoadSortedValues(lstTemp, _listValues, iCounter, ReportSettings.SortColumnIndex)
            Call ArrangeListColumns(CType(lstTemp, ListBoxNC))
        Else
            lstTemp = ListBox_Variables
            iCounter = 1
            Call AppHelpers.LoadSortedValues(lstTemp, _defaultValues, iCounter, ReportSettings.SortColumnIndex)
            Call ArrangeListColumns(CType(lstTemp, ListBoxNC))
        End If

        ' Selecting index 0 expects the load above to leave at least one item in the list.
        ListBox_Variables.SelectedIndex = 0


        _advancedInitialized = True
    End Sub

    ''' <summary>
    ''' This just adds text to the filter textbox.
    ''' </summary>
    ''' <param name="eState">The action to apply to the filter text.</param>
    ''' <param name="strText">The text to insert when inserting a value or pasting.</param>
    Private Sub InsertSnippet(ByVal eState As Integer, Optional ByVal strText As String = "")
        ' The caret position is saved before any edit, because most actions place the new caret
        ' relative to this start.
        Dim lngSelStartValue As Integer
        Dim txtTarget As RichTextBox

        txtTarget = TextBox_AdvancedFilter

        lngSelStartValue = txtTarget.SelectionStart
        ' A selection ending in this character gives it up, so the character stays in the text
        ' after the replacement.
        If Strings.Right(txtTarget.SelectedText, 1) = StringTable2.GetText(50052) Then
            txtTarget.SelectionLength = txtTarget.SelectionLength - 1
        End If


        Select Case eState
            Case 0
                ' Marker characters are stripped and the text is trimmed. The caret then lands
                ' right after the inserted text with nothing selected.
                strText = Trim(Replace(strText, StringTable2.GetText(181313), "", 1, -1, CompareMethod.Binary))
                txtTarget.SelectedText = strText

                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0

            Case 1
                ' Wraps the whole trimmed text rather than the selection. With a 40-character
                ' result, the selection starts at 28 and spans 11 characters, stopping one before
                ' the end.
                txtTarget.Text = StringTable2.GetText(37187) & Trim(txtTarget.Text) & StringTable2.GetText(185284)
                txtTarget.SelectionStart = Len(txtTarget.Text) - 12
                txtTarget.SelectionLength = 11

            Case 2
                txtTarget.SelectedText = StringTable2.GetText(185323)
                ' Selects 11 characters starting 6 past the old caret, which falls inside the text
                ' just inserted.
                txtTarget.SelectionStart = lngSelStartValue + 6
                txtTarget.SelectionLength = 11

            Case 3
                txtTarget.Text = StringTable2.GetText(37187) & Trim(txtTarget.Text) & StringTable2.GetText(185360)
                txtTarget.SelectionStart = Len(txtTarget.Text) - 12
                txtTarget.SelectionLength = 11

            Case 4
                txtTarget.SelectedText = StringTable2.GetText(185397)
                ' Same as action 2, but the 11-character selection starts 5 past the old caret.
                txtTarget.SelectionStart = lngSelStartValue + 5
                txtTarget.SelectionLength = 11

            Case 5
                ' Replaces the selection with its quoted form and places the caret after it.
                strText = FormatHelpers.QuoteString(txtTarget.SelectedText, False)
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0


            Case 6
                ' Surrounds the current selection, which may be empty, with an opening and a
                ' closing text.
                strText = StringTable2.GetText(37187) & txtTarget.SelectedText & StringTable2.GetText(36886)
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0


            Case 7
                ' Only the selected string is handed to SwapCase. This branch does not assign
                ' anything back to the box or move the caret.
                Call SwapCase(txtTarget.SelectedText)

            Case 8
                strText = StringTable2.GetText(185432)
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0


            Case 9
                strText = StringTable2.GetText(185437)
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0

            Case 10
                strText = StringTable2.GetText(185442)
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0

            Case 11
                txtTarget.SelectedText = strText
                txtTarget.SelectionStart = lngSelStartValue + Len(strText)
                txtTarget.SelectionLength = 0
        End Select

        ' Focus returns to the text box so the user can keep typing after clicking a toolbar
        ' button.
        Call txtTarget.Focus()

        txtTarget.ScrollToCaret()
        txtTarget = Nothing
    End Sub

#End Region

End Class
End Namespace
