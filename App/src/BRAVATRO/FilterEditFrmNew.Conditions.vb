' Runs a modal dialog that edits a filter made of numbered conditions, each a value-list
' comparison, a two-bound range or a free-text expression, joined by all (AND) or any (OR).
' EditFilter and EditStatement set up the working copy and show the dialog. On load,
' HandleFormLayout scales the form and calls LoadConditionList, which fills the list and picks the
' condition to show. Selecting, adding and deleting conditions all go through
' _selectedConditionIndex, which is one-based while the list box index is zero-based. _isDirty is
' False only while the form loads and _isEditing blocks re-entry, and both gate
' HandleConditionSelected.
Imports Charting
Imports Charting.ImportSettings
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the dialog over the main form and returns True only when the user confirms with OK.
    ''' The form is disposed either way, so each instance can be used for one edit only.
    ''' </summary>
    Friend Function EditFilter(ByVal Filter As FilterType, ByVal ColNum As Integer) As Boolean

        AppHelpers.PositionForm(AppHelpers.FormPosition.CenterParent, AppContext.ChartFormFactory.GetMainForm(), Me)

        ' ColNum chooses which condition is shown first in LoadConditionList: a positive value
        ' selects the first condition on that variable, and -1 selects the first free-text
        ' condition.
        _conditionCount = ColNum
        ' The dialog edits a clone, so a cancelled edit leaves the caller's filter untouched.
        ' UpdateFilterFromGUI runs only on OK.
        _currentFilter = Filter.Clone
        _savedFilter = Filter.Clone
        Dim DRes As DialogResult = Me.ShowDialog
        If DRes = System.Windows.Forms.DialogResult.OK Then
            UpdateFilterFromGUI()
        End If
        Me.Dispose()
        Return DRes = System.Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Reuses the dialog to edit a whole filter written as one expression string. It returns the
    ''' trimmed edited statement on OK, and the unchanged input on cancel.
    ''' </summary>
    Friend Function EditStatement(ByRef pForm As Form, ByVal FStatement As String) As String
        AppHelpers.PositionForm(AppHelpers.FormPosition.CenterParent, pForm, Me)

        Me.Text = "Filter Cases Using Advanced Expression"
        Me.Label_FilterHeading.Text = "Enter a simple logical expression for filtering cases. The expression should be written using plain boolean algebra."
        Me.LabelNC3.Text = ""
        Me.RB_All.Text = "AND"
        Me.RB_Any.Text = "OR"
        ' The All/Any buttons are relabelled AND/OR and lined up in one column, 25 pixels to the
        ' right of LabelNC3.
        Me.RB_All.Tag = 652
        Me.RB_Any.Tag = 652
        Me.RB_All.Left = LabelNC3.Right + 25
        Me.RB_Any.Left = RB_All.Left
        Me.LabelNC9.Text = "Select The Comparison"
        Me.ListBox_FilterConditions.Tag = 654
        _editorTag = "Note that you can use unary negation, !, on a variable that indicates all missing values."
        Me.Heading_AdvancedCondition.LabelText = "Advanced Filter Expression"
        Me.LabelNC1.Text = "Use Currently Defined Constants"
        Me.Panel_AdvancedCondition.Visible = False

        ' The incoming statement is parsed into _currentFilter before the form loads, because the
        ' Load handler builds the condition list from that filter.
        ConditionChecker.ParseFilterString(FStatement, _currentFilter)

        Dim DRes As DialogResult = Me.ShowDialog
        Dim Result As String
        If DRes = System.Windows.Forms.DialogResult.OK Then
            Result = Trim(_currentFilter.Statement)
        Else
            Result = FStatement
        End If
        Me.Dispose()
        Return Result
    End Function

    Private Sub HandleFormLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' _isDirty stays False for the whole load. LoadConditionList reads it to move the editor
        ' controls once, and HandleConditionSelected ignores selection changes that the load
        ' itself causes.
        _isDirty = False

        ' Both range-value buttons share one image shrunk to 70 percent. On high-DPI screens they
        ' are then sized square to match the height of the value combo box.
        Btn_RangeValFunction1.Image = DpiScaler.ResizeImage(Btn_RangeValFunction1.Image, 0.7, True)
        Btn_RangeValFunction2.Image = Btn_RangeValFunction1.Image
        If ReportSettings.PlatformFlags.IsHighDpi Then
            DpiScaler.ScaleForm(Me, False)
            SplitContainer1.SplitterDistance = DpiScaler.ScaleByDpi(SplitContainer1.SplitterDistance)
            Btn_function.Image = DpiScaler.ResizeImage(Btn_function.Image, 1.0, True)
            Btn_InsertVariable.Image = DpiScaler.ResizeImage(Btn_InsertVariable.Image, 1.0, True)
            Btn_Help.Image = DpiScaler.ResizeImage(Btn_Help.Image, 1.0, True)
            Btn_Video.Image = DpiScaler.ResizeImage(Btn_Video.Image, 1.0, True)
            Btn_RangeValFunction1.Height = ComboBox_RangeVal1.Height + 2
            Btn_RangeValFunction2.Height = Btn_RangeValFunction1.Height
            Btn_RangeValFunction1.Width = Btn_RangeValFunction1.Height
            Btn_RangeValFunction2.Width = Btn_RangeValFunction1.Width
        End If

        ' Runs after scaling, so the editor controls are already at their final size when they are
        ' moved into the panel.
        Me.LoadConditionList()

        RichTextHelper.DisableBorderStyles(Me, RichTextHelper.AnchorMode.Default)
        ToolTipHelper.SetTooltipsForm(Me.ToolTipNC1, Me)
        ' From here on, selection changes in the condition list are treated as user actions.
        _isDirty = True

    End Sub

    ''' <summary>
    ''' Fills the condition list from _currentFilter, sets the All/Any buttons from its combine type
    ''' and selects one condition to show. HandleFormLayout calls it once on load and
    ''' HandleDeleteConditionClick calls it again after each delete.
    ''' </summary>
    Private Sub LoadConditionList()
        If _isDirty = False Then

            Dim TPage As System.Windows.Forms.TabPage
            Dim TControl As Control
            For Each TPage In TabControlNC1.Controls
                ' The controls are copied into a new ArrayList first. Adding a control to the
                ' panel removes it from the tab page, which would change the collection being
                ' looped over.
                For Each TControl In New System.Collections.ArrayList(TPage.Controls)
                    Panel_ConditionEditor.Controls.Add(TControl)
                Next
            Next

        End If

        ' Set radio buttons
        Select Case _currentFilter.ConditionCombineType
            Case CombineType.AndType
                Me.RB_All.Checked = True
            Case CombineType.OrType
                Me.RB_Any.Checked = True
        End Select

        ListBox_FilterConditions.Items.Clear()

        If _currentFilter.NumConditions >= 1 Then
            Dim OneGotIt As Boolean
            ' Without a match, the first condition is shown. For example, with three conditions,
            ' ColNum 5 and only condition 2 on the variable in UpperVarNames(5), condition 2 is
            ' selected and the list index becomes 1. OneGotIt keeps the first match.
            _selectedConditionIndex = 1 ' Default
            For VAR = 1 To _currentFilter.NumConditions
                Dim ItemNum As Integer = ListBox_FilterConditions.Items.Add(ConditionChecker.BuildFilterCondition(_currentFilter.Conditions(VAR), ConditionFormat.AsOneList))
                If _conditionCount > 0 And OneGotIt = False Then
                    If UCase(_currentFilter.Conditions(VAR).VarName) = ReportSettings.UpperVarNames(_conditionCount) Then
                        _selectedConditionIndex = VAR
                        OneGotIt = True
                    End If
                ElseIf _conditionCount = -1 And OneGotIt = False Then
                    If _currentFilter.Conditions(VAR).ConditionType = ConditionKind.None2 Then
                        _selectedConditionIndex = VAR
                        OneGotIt = True
                    End If
                End If
            Next VAR

            ' _selectedConditionIndex is set before SelectedIndex. The SelectedIndexChanged that
            ' follows therefore finds them equal and does nothing, and the controls are refreshed
            ' once, right after.
            ListBox_FilterConditions.SelectedIndex = _selectedConditionIndex - 1
            RefreshConditionControls()
        End If
        UpdateOKButton()
    End Sub

    Private Sub HandleConditionSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_FilterConditions.SelectedIndexChanged

        ' Reacts only to selection changes after loading has finished and while no code-driven
        ' list change is in progress.
        If _isDirty And Not _isEditing Then

            If _currentFilter.NumConditions >= 1 Then

                If _selectedConditionIndex <> ListBox_FilterConditions.SelectedIndex + 1 Then

                    _isEditing = True

                    ' The list index is zero-based and conditions are one-based. Picking the third
                    ' row (index 2) selects condition 3, and no selection (-1) gives 0, which is
                    ' raised to 1.
                    _selectedConditionIndex = ListBox_FilterConditions.SelectedIndex + 1

                    If _selectedConditionIndex <= 0 Then
                        _selectedConditionIndex = 1
                    End If

                    ' Tells RefreshConditionControls that the newly selected condition needs its
                    ' value lists rebuilt.
                    _valueListsDirty = True

                    RefreshConditionControls()
                    _isEditing = False

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The same handler serves both copies of each add button. Cancelling the variable prompt for a
    ''' list or range condition exits before anything is added.
    ''' </summary>
    Private Sub HandleConditionButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_NewListCondition.Click, Btn_NewListCondition2.Click, Btn_NewRangeCondition.Click, Btn_NewRangeCondition2.Click, Btn_NewAdvancedCondition.Click, Btn_NewAdvancedCondition2.Click
        Dim MenuText As String

        ' The sender's Name tells which add button was clicked.
        MenuText = sender.Name

        Select Case MenuText
            Case Btn_NewListCondition.Name, Btn_NewListCondition2.Name
                Dim Index As Integer
                Select Case VarSelFrm.PromptForFilteredVariable(Index, _currentFilter, Me)
                    Case System.Windows.Forms.DialogResult.OK
                        ConditionChecker.AddCondition(_currentFilter, ConditionKind.Compare, ReportSettings.VarNames(Index))
                    Case Else
                        Exit Sub
                End Select
            Case Btn_NewRangeCondition.Name, Btn_NewRangeCondition2.Name
                Dim Index As Integer
                Select Case VarSelFrm.PromptForFilteredVariable(Index, _currentFilter, Me)
                    Case System.Windows.Forms.DialogResult.OK
                        ConditionChecker.AddCondition(_currentFilter, ConditionKind.Range, ReportSettings.VarNames(Index))
                    Case Else
                        Exit Sub
                End Select
            Case Btn_NewAdvancedCondition.Name, Btn_NewAdvancedCondition2.Name
                ' A free-text condition has no variable, so it is added with an empty name.
                ConditionChecker.AddCondition(_currentFilter, ConditionKind.None2, "")
        End Select

        Dim ActiveLb As ListBoxNC = ListBox_FilterConditions
        Dim I As Integer
        ' Clears every check in the value list, so the new condition starts with no values chosen.
        For I = 1 To Me.CheckedListBox1.Items.Count
            CheckedListBox1.SetItemChecked(I - 1, False)
        Next

        ' Enter the one at the end.  It's the current one.
        Dim ItemNum As Integer = ActiveLb.Items.Add(_currentFilter.Conditions(_currentFilter.NumConditions).ConditionString)
        ' Selecting the new last row raises SelectedIndexChanged. HandleConditionSelected then
        ' points _selectedConditionIndex at the new condition and loads its controls before they
        ' are saved back.
        ActiveLb.SelectedIndex = ActiveLb.Items.Count - 1

        ' Writes the controls' current state into the new condition. The row text is then replaced
        ' with the list-format string if it differs from the ConditionString added above.
        SaveCurrentCondition()
        UpdateOKButton()

        Select Case MenuText
            ' Focus moves only for the first button of each pair; the second copies leave focus
            ' unchanged.
            Case Me.Btn_NewListCondition.Name
                Me.CheckedListBox1.Focus()
            Case Me.Btn_NewRangeCondition.Name
                ComboBox_RangeVal1.Focus()
            Case Me.Btn_NewAdvancedCondition.Name
                TextBox_AdvancedFilter.Focus()
        End Select


        Exit Sub

    End Sub

    Private Sub HandleDeleteConditionClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_DeleteCondition.Click
        ' An empty list has no selected condition, and then nothing is deleted.
        If ListBox_FilterConditions.SelectedIndex < 0 Then Exit Sub
        ConditionChecker.DeleteCondition(ListBox_FilterConditions.SelectedIndex + 1, _currentFilter)
        ' The list is filled again from what remains. The All/Any choice is kept, and the condition
        ' it selects counts as newly selected, so its value lists are rebuilt.
        _currentFilter.ConditionCombineType = If(RB_Any.Checked, CombineType.OrType, CombineType.AndType)
        ' If clearing the list raises SelectedIndexChanged with index -1, this 0 matches it and
        ' HandleConditionSelected skips the refresh. With no conditions left, the index stays 0.
        _selectedConditionIndex = 0
        _valueListsDirty = True
        LoadConditionList()
    End Sub

    ''' <summary>
    ''' Copies the editor controls into the selected condition, marks it complete or not and updates
    ''' its row in the list. It expects _selectedConditionIndex and the list's SelectedIndex to
    ''' point at the same condition.
    ''' </summary>
    Private Sub SaveCurrentCondition()
        Dim FilterString As String
        With _currentFilter.Conditions(_selectedConditionIndex)
            Select Case .ConditionType
                Case ConditionKind.Compare
                    ' When neither list button is checked, the condition keeps its earlier
                    ' ListLogic.
                    If Me.RB_ListNotEq.Checked = True Then
                        .ListLogic = LogicRule.And
                    ElseIf Me.RB_ListEq.Checked Then
                        .ListLogic = LogicRule.Or
                    End If
                    .ListValues = BuildFilterString()
                    If .ListValues = "" Then
                        .ConditionComplete = False
                    Else
                        .ConditionComplete = True
                    End If

                Case ConditionKind.Range
                    .RangeLogic1 = ComboBox_RangeLogic1.SelectedIndex
                    .RangeValue1 = Me.ComboBox_RangeVal1.Text
                    .RangeLogic2 = ComboBox_RangeLogic2.SelectedIndex
                    .RangeValue2 = Me.ComboBox_RangeVal2.Text
                    If Me.RB_RangeAnd.Checked = True Then
                        .RangeCombineType = CombineType.And
                    ElseIf Me.RB_RangeOr.Checked Then
                        .RangeCombineType = CombineType.Or
                    Else
                        .RangeCombineType = CombineType.Not
                    End If
                    ' A range counts as complete when at least one of its two bounds is filled in.
                    If .RangeValue1 = "" And .RangeValue2 = "" Then
                        .ConditionComplete = False
                    Else
                        .ConditionComplete = True
                    End If
                    UpdateOKButton()
                Case ConditionKind.None2
                    .AdvancedString = Trim(TextBox_AdvancedFilter.Text)
                    If .AdvancedString = "" Then
                        .ConditionComplete = False
                    Else
                        .ConditionComplete = True
                    End If
            End Select

            ' Set the string for displaying
            .ConditionString = ConditionChecker.BuildFilterCondition(_currentFilter.Conditions(_selectedConditionIndex), ConditionFormat.AsNumberTwo)

            ' Now update the filter string in the list box
            FilterString = ConditionChecker.BuildFilterCondition(_currentFilter.Conditions(_selectedConditionIndex), ConditionFormat.AsOneList)
            ' While selection code is in control, the row text is left alone. When the text is
            ' changed here, _isEditing stops any event this raises from re-entering the selection
            ' handler.
            If _isEditing = False Then

                With ListBox_FilterConditions
                    If .Items(.SelectedIndex) <> FilterString Then
                        _isEditing = True
                        .Items(.SelectedIndex) = FilterString
                        _isEditing = False
                    End If
                End With
            End If
        End With

    End Sub

End Class
End Namespace
