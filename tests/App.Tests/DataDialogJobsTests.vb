Imports System.Linq
Imports Charting

' The data window's dialogs, each through its own methods on the main window's sheets.
Public Class DataDialogJobsTests
    ' A new workbook with the names typed into the variable sheet's name row.
    Friend Shared Function NewWorkbookNamed(ParamArray names() As String) As BRAVATRO.GridForm
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        For i = 0 To names.Length - 1 : grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, i, names(i)) : Next
        grid.GrdFrmLoadedFlag = False
        Return grid
    End Function

    Private Shared Sub Press(ByVal dialog As Object, ByVal handler As String, ParamArray args() As Object)
        dialog.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, If(args.Length = 0, Nothing, args))
    End Sub

    <Fact>
    Public Sub ReplaceChangesTheActiveMatchAndMovesToTheNext()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim sheet = grid.DataSheet
        ExportHelpers.SetCellValueSafe(sheet, 1, 1, "red")
        ExportHelpers.SetCellValueSafe(sheet, 2, 1, "blue")
        ExportHelpers.SetCellValueSafe(sheet, 3, 1, "Red sky")
        sheet.SetActiveCell(0, 0)
        Dim dialog As BRAVATRO.SpreadFindReplaceFrm = AppContext.ChartFormFactory.GetVarInfoEditForm()
        dialog.Show()
        dialog.ParmComboBox.Text = "red"
        dialog.ComboBox_Replace.Text = "green"
        dialog.ChkBox_MatchCase.Checked = False
        dialog.ChkBox_MatchContents.Checked = False
        dialog.FindReplace(1)
        dialog.Close()
        Assert.Equal("green", CStr(ExportHelpers.GetCellValue(sheet, 1, 1)))
        ' Without Match Case the next match is "Red sky", three rows down; it is found, not changed.
        Assert.Equal("Red sky", CStr(ExportHelpers.GetCellValue(sheet, 3, 1)))
        Assert.Equal(2, sheet.ActiveRowIndex)
    End Sub

    <Fact>
    Public Sub StackingTwoColumnsByColumnsWritesOneBelowTheOtherAndUndoes()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim sheet = grid.DataSheet
        ReportSettings.SortColumnIndex = sheet.ColumnCount
        ReportSettings.SessionFolder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName & IO.Path.DirectorySeparatorChar
        ExportHelpers.SetCellValueSafe(sheet, 1, 6, 1.0) : ExportHelpers.SetCellValueSafe(sheet, 2, 6, 2.0)
        ExportHelpers.SetCellValueSafe(sheet, 1, 7, 3.0) : ExportHelpers.SetCellValueSafe(sheet, 2, 7, 4.0)
        Dim dialog As BRAVATRO.SpreadStackDataFrm = AppContext.ChartFormFactory.GetSpreadStackForm()
        dialog.RB_StackCol.Checked = True
        dialog.TextBox_StackColumns.Text = "6 7"
        dialog.TextBox_LabelColumns.Text = ""
        dialog.CheckBox_StoreColNamesAsLabels.Checked = False
        dialog.TextBox_FirstResultVar.Text = "9"
        dialog.ComboBox_LabelOrderType.SelectedIndex = 1
        dialog.SpinBox_NumReplicates.Value = 1
        Press(dialog, "Btn_Apply_Click")
        Assert.Equal(New Object() {1.0, 2.0, 3.0, 4.0}, Enumerable.Range(1, 4).Select(Function(r) ExportHelpers.GetCellValue(sheet, r, 9)).ToArray())
        grid.FpSpread1.UndoManager.Undo()
        Assert.Null(ExportHelpers.GetCellValue(sheet, 1, 9))
    End Sub

    <Fact>
    Public Sub StackingByNamesTakesTheNamedColumns()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        Try
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 0, "Height")
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 1, "Weight")
        Finally
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
        ExportHelpers.SetCellValueSafe(grid.DataSheet, 1, 1, 1.0) : ExportHelpers.SetCellValueSafe(grid.DataSheet, 1, 2, 2.0)
        Dim dialog As BRAVATRO.SpreadStackDataFrm = AppContext.ChartFormFactory.GetSpreadStackForm()
        dialog.RB_StackCol.Checked = True
        dialog.TextBox_StackColumns.Text = "Height Weight"
        dialog.TextBox_LabelColumns.Text = ""
        dialog.CheckBox_StoreColNamesAsLabels.Checked = False
        dialog.TextBox_FirstResultVar.Text = "9"
        dialog.ComboBox_LabelOrderType.SelectedIndex = 1
        dialog.SpinBox_NumReplicates.Value = 1
        Press(dialog, "Btn_Apply_Click")
        Assert.Equal(New Object() {1.0, 2.0}, Enumerable.Range(1, 2).Select(Function(r) ExportHelpers.GetCellValue(grid.DataSheet, r, 9)).ToArray())
        grid.ResetWorkbook()
    End Sub

    <Fact>
    Public Sub TheFormulaEditorOpensWithItsFunctionCategories()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        Dim categories As Integer = -1
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim editor = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.TransformEditFrm)().FirstOrDefault(Function(f) f.Visible)
                               If editor Is Nothing Then Return
                               t.Stop()
                               categories = editor.FunctionCatBox.Items.Count
                               editor.DialogResult = Windows.Forms.DialogResult.Cancel
                           End Sub
        t.Start()
        Try
            ' Data > VariableInfo > Transformation on the first column.
            grid.EditTransform(1, 0)
        Finally
            t.Dispose()
        End Try
        Assert.Equal(9, categories)
    End Sub

    <Fact>
    Public Sub ValueLabelsTypedOnTheDialogGridGoToTheActiveColumn()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        ReportSettings.SessionFolder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName & IO.Path.DirectorySeparatorChar
        ReDim ReportSettings.ReportLayout.Name(10)
        grid.DataSheet.SetActiveCell(0, 2)
        Dim dialog As New BRAVATRO.ValueLabelFrm()
        ExportHelpers.SetCellValueSafe(dialog.SpreadSheet, 1, 1, "1") : ExportHelpers.SetCellValueSafe(dialog.SpreadSheet, 1, 2, "Low")
        ExportHelpers.SetCellValueSafe(dialog.SpreadSheet, 2, 1, "2") : ExportHelpers.SetCellValueSafe(dialog.SpreadSheet, 2, 2, "High")
        Press(dialog, "OnOkClick", Nothing, EventArgs.Empty)
        Dim info As ImportSettings.VarInfoType
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, 3, info)
        Dim pair As String = StringTable2.GetText(180058)
        Assert.Equal("1" & pair & "Low" & ValueModule.DefaultCode & "2" & pair & "High", info.ValueLabel)
    End Sub

    <Fact>
    Public Sub InsertValuesOnAListBeingEditedLoadsTheVariableChosenByName()
        Dim grid = NewWorkbookNamed("Height", "Weight")
        For r = 1 To 4 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 1, {160.0, 172.0, 181.0, 155.0}(r - 1)) : Next
        For r = 1 To 3 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 2, r * 10.0 + 50) : Next
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The variable picker: Height, OK.
                               Dim picker = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.VarSelFrm)().FirstOrDefault(Function(f) f.Visible)
                               If picker Is Nothing Then Return
                               Dim names = DirectCast(GetField(picker, "_VarsListBox"), Windows.Forms.ListBox)
                               If names.Items.Count = 0 Then Return
                               names.SelectedIndex = names.FindStringExact("Height") : picker.btnOK.PerformClick()
                           End Sub
        ' A saved list edited on its own (mode 1), opened from the second column.
        Dim dialog As New BRAVATRO.ValueLabelFrm(2, New ImportSettings.ValueLabelListType With {.Name = "List1"}, grid)
        t.Start()
        Try
            Press(dialog, "OnApplyClick", Nothing, EventArgs.Empty)
            Assert.Equal(New Object() {155.0, 160.0, 172.0, 181.0}, Enumerable.Range(1, 4).Select(Function(r) ExportHelpers.GetCellValue(dialog.SpreadSheet, r, 1)).ToArray())
        Finally
            t.Dispose()
            dialog.Dispose()
            grid.ResetWorkbook()
        End Try
    End Sub

    <Fact>
    Public Sub TheVariablePickerListsTheNamesTypedInTheVariableSheet()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        Try
            ' Typed into the name row of the variable sheet: the sheet's change handler checks each name.
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 0, "Height")
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 1, "Weight")
            ' The picker as the transformation commands open it (VarSelFrm.PromptForVariable).
            Using picker As New BRAVATRO.VarSelFrm("0", False, True, "", "", grid, True, ImportSettings.VariableField.Header2)
                Assert.Contains("Height", picker.ItemValues(1))
                Assert.Contains("Weight", picker.ItemValues(2))
            End Using
        Finally
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub APickerOpenedAtANumberPastTheVariablesSelectsNone()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        Try
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 0, "Height")
            ' The single-selection picker parses the index it was opened at when it is shown.
            Using picker As New BRAVATRO.VarSelFrm("0", False, True, "", "", grid, True, ImportSettings.VariableField.Header2)
                picker.EnteredValue = CStr(CInt(GetField(picker, "_variableCount")) + 1)
                RunStep(picker, "ParseExpression")
                Assert.Equal("", CStr(GetField(picker, "_searchText")))
            End Using
        Finally
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub APickerItemDrawnSelectedWithoutFocusKeepsItsGridColumn()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        Try
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 0, "Height")
            Using picker As New BRAVATRO.VarSelFrm("0", True, True, "", "", grid, True, ImportSettings.VariableField.Header2)
                picker.SetVarListBoxViewState(False, False, False, False)
                Dim names = DirectCast(GetField(picker, "_VarsListBox"), Windows.Forms.ListBox)
                Dim index As Integer = names.FindString("Height")
                picker.fpunit_Sheet2.Models.Selection.AddSelection(-1, 0, -1, 1)
                ' Selected alone, without Focus: a selected item while the list has no focus.
                Using g = names.CreateGraphics()
                    Press(picker, "DrawFirstListItem", names, New Windows.Forms.DrawItemEventArgs(g, names.Font, names.GetItemRectangle(index), index, Windows.Forms.DrawItemState.Selected))
                End Using
                Assert.True(picker.fpunit_Sheet2.Models.Selection.IsSelected(0, 0))
            End Using
        Finally
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub ANameDialogRenameMadeUniqueShowsInTheVariableSheet()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = True
        Try
            grid.VarInfoSheet.SetValue(ImportSettings.VariableField.Column2, 1, "Weight")
            ' Data > VariableInfo > Name on column C, named as B is.
            grid.DataSheet.SetActiveCell(0, 2)
            Using dialog As New BRAVATRO.NameLabelFrm(0, True)
                dialog.ValueTextBox.Text = "Weight"
                Press(dialog, "OnOKClick", Nothing, EventArgs.Empty)
            End Using
            Assert.Equal("Weight_2", ReportSettings.VarNames(3))
            Assert.Equal("Weight_2", CStr(grid.VarInfoSheetVertical.GetValue(2, ImportSettings.VariableField.Column2)))
        Finally
            grid.GrdFrmLoadedFlag = False
            ReportSettings.DataEntryMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub ColumnsAddedAfterTheLastAreNamedAndJoinTheNameLists()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        grid.ResetWorkbook()
        grid.GrdFrmLoadedFlag = False
        Dim count As Integer = ReportSettings.SortColumnIndex
        Try
            ' As Data > Add rows/columns adds two columns after the last one.
            grid.AddSpreadColumns(count + 1, 2)
            Assert.Equal(count + 2, UBound(ReportSettings.VarNames))
            Assert.NotEqual("", ReportSettings.VarNames(count + 2))
        Finally
            grid.ResetWorkbook()
        End Try
    End Sub

    <Fact>
    Public Sub AListConditionListsTheValuesOfItsColumnToTick()
        Dim grid = NewWorkbookNamed("Colour")
        ReportSettings.DataEntryMode = 0
        ' A text column, as a text file's import marks it.
        ExportHelpers.ApplyCellChange(ValueModule.DataKind.Text2, ImportSettings.VariableField.ColumnSpan, 1)
        ExportHelpers.SetCellValueSafe(grid.DataSheet, 1, 1, "red") : ExportHelpers.SetCellValueSafe(grid.DataSheet, 2, 1, "blue") : ExportHelpers.SetCellValueSafe(grid.DataSheet, 3, 1, "red")
        Dim result = ListConditionOfTheFirstColumn(grid)
        Assert.Equal(New String() {"blue", "red"}, result.Values)
        Assert.StartsWith("Colour", result.Text)
    End Sub

    <Fact>
    Public Sub AListConditionListsTheValuesOfATypedNumericColumn()
        Dim grid = NewWorkbookNamed("Height")
        ReportSettings.DataEntryMode = 0
        ' Typed into the grid, never formatted: the type cell stays empty, which reads as the numeric kind.
        Dim heights = {160.0, 172.0, 181.0, 155.0}
        For r = 1 To 4 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 1, heights(r - 1)) : Next
        ' A longer second column leaves the fifth height missing, listed after the values.
        For r = 1 To 5 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 2, r) : Next
        Assert.Null(ExportHelpers.GetFieldValue(ImportSettings.VariableField.ColumnSpan, 1))
        Assert.Equal(New String() {"155", "160", "172", "181", StringTable2.GetText(175844)}, ListConditionOfTheFirstColumn(grid).Values)
    End Sub

    <Fact>
    Public Sub OkOnAListConditionWritesTheColumnsFilter()
        Dim grid = NewWorkbookNamed("Weight")
        For r = 1 To 3 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 1, r * 10.0 + 50) : Next
        Dim filter = ListConditionOfTheFirstColumn(grid, "70").Filter
        Assert.Contains("70", filter)
        Assert.DoesNotContain("60", filter)
    End Sub

    <Fact>
    Public Sub DeleteOnTheSelectedConditionThenOkKeepsTheOtherAndEmptiesItsFilter()
        Dim grid = NewWorkbookNamed("Height", "Weight")
        For r = 1 To 3 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 1, r * 10.0 + 150) : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 2, r * 10.0 + 50) : Next
        ' Height's list condition (160 ticked) and Weight's (70 ticked), in their filter fields as an earlier OK wrote them.
        For Each c In {("Height", "160"), ("Weight", "70")}
            ConditionChecker.AddCondition(grid.Context.Filter, ImportSettings.ConditionKind.List, c.Item1)
            grid.Context.Filter.Conditions(grid.Context.Filter.NumConditions).ListValues = c.Item2
            grid.Context.Filter.Conditions(grid.Context.Filter.NumConditions).ConditionComplete = True
        Next
        ConditionChecker.BuildVariableFilters(grid.Context.Filter)
        Dim lines As String() = Nothing
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The editor, once its layout has listed Height's values to tick.
                               Dim editor = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.FilterEditFrmNew)().FirstOrDefault(Function(f) f.Visible)
                               If editor Is Nothing OrElse editor.CheckedListBox1.Items.Count = 0 OrElse lines IsNot Nothing Then Return
                               ' Weight's line, Delete, then OK.
                               editor.ListBox_FilterConditions.SelectedIndex = 1
                               editor.Btn_DeleteCondition.PerformClick()
                               lines = editor.ListBox_FilterConditions.Items.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray()
                               editor.Btn_OK.PerformClick()
                           End Sub
        t.Start()
        Try
            ' Data > Filter.
            grid.FilterSubs(3)
            Assert.StartsWith("Height", Assert.Single(lines))
            Assert.Contains("160", CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Filter2, 1)))
            Assert.Null(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Filter2, 2))
        Finally
            t.Dispose()
            grid.Context.Filter.NumConditions = 0
            grid.ResetWorkbook()
        End Try
    End Sub

    <Fact>
    Public Sub CancellingTheFilterEditorIsNotAnAcceptedEdit()
        Dim grid = NewWorkbookNamed("Weight")
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim editor = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.FilterEditFrmNew)().FirstOrDefault(Function(f) f.Visible)
                               If editor IsNot Nothing Then editor.DialogResult = Windows.Forms.DialogResult.Cancel
                           End Sub
        t.Start()
        Try
            Assert.False(AppContext.ChartFormFactory.FilterOpt.EditFilter(grid.Context.Filter, 0))
        Finally
            t.Dispose()
            grid.ResetWorkbook()
        End Try
    End Sub

    <Fact>
    Public Sub ClearingTheFiltersEmptiesTheColumnsFilter()
        Dim grid = NewWorkbookNamed("Weight")
        For r = 1 To 3 : ExportHelpers.SetCellValueSafe(grid.DataSheet, r, 1, r * 10.0 + 50) : Next
        ' Data > VariableInfo > Formats after the OK.
        Assert.Null(ListConditionOfTheFirstColumn(grid, "70", 2).Filter)
    End Sub

    ' Data > Filter, a new list condition on the first variable: the values its panel lists to tick and its line;
    ' with a value to tick, OK, and the column's filter that OK writes (or that FilterSubs(thenSubNo) leaves after it).
    Private Shared Function ListConditionOfTheFirstColumn(ByVal grid As BRAVATRO.GridForm, Optional ByVal tick As String = Nothing, Optional ByVal thenSubNo As Integer = 0) As (Values As String(), Text As String, Filter As String)
        Dim values As String() = Nothing, conditionText As String = "", filter As String = Nothing
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The variable picker that the list condition's button opens: its first name, OK.
                               Dim picker = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.VarSelFrm)().FirstOrDefault(Function(f) f.Visible)
                               If picker IsNot Nothing Then
                                   Dim names = DirectCast(GetField(picker, "_VarsListBox"), Windows.Forms.ListBox)
                                   If names.Items.Count > 0 Then names.SelectedIndex = 0 : picker.btnOK.PerformClick()
                                   Return
                               End If
                               Dim editor = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.FilterEditFrmNew)().FirstOrDefault(Function(f) f.Visible)
                               If editor Is Nothing OrElse values IsNot Nothing Then Return
                               values = {}
                               ' The click waits for the picker, so it runs after this tick.
                               editor.BeginInvoke(Sub()
                                                      Try
                                                          editor.Btn_NewListCondition.PerformClick()
                                                          values = editor.CheckedListBox1.Items.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray()
                                                          conditionText = CStr(editor.ListBox_FilterConditions.Items(0))
                                                          If tick IsNot Nothing Then
                                                              editor.CheckedListBox1.SetItemChecked(Array.IndexOf(values, tick), True)
                                                              editor.Btn_OK.PerformClick()
                                                              Return
                                                          End If
                                                      Catch ex As Exception
                                                          values = {ex.GetType().Name}
                                                      End Try
                                                      editor.DialogResult = Windows.Forms.DialogResult.Cancel
                                                  End Sub)
                           End Sub
        t.Start()
        Try
            ' Data > Filter.
            grid.FilterSubs(3)
            If thenSubNo <> 0 Then grid.FilterSubs(thenSubNo)
            filter = CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Filter2, 1))
        Finally
            t.Dispose()
            grid.Context.Filter.NumConditions = 0
            grid.ResetWorkbook()
        End Try
        Return (values, conditionText, filter)
    End Function

    <Fact>
    Public Sub EachChoiceOfTheVariablesFilterAddsAListConditionWithThatLogic()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        For Each notEqual In {False, True}
            NewWorkbookNamed("Colour")
            ExportHelpers.ApplyCellChange(ValueModule.DataKind.Text2, ImportSettings.VariableField.ColumnSpan, 1)
            ExportHelpers.SetCellValueSafe(grid.DataSheet, 1, 1, "red") : ExportHelpers.SetCellValueSafe(grid.DataSheet, 2, 1, "blue")
            Dim values As String() = Nothing, conditionText As String = "", logicShown As Boolean, ticks As Integer
            Dim t As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim chooser = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.ChoiceFrm)().FirstOrDefault(Function(f) f.Visible)
                                   If chooser IsNot Nothing Then
                                       chooser.RadioButtonNotEqual.Checked = notEqual : chooser.RadioButtonEqual.Checked = Not notEqual
                                       chooser.OKButton.PerformClick()
                                       Return
                                   End If
                                   Dim editor = Windows.Forms.Application.OpenForms.OfType(Of BRAVATRO.FilterEditFrmNew)().FirstOrDefault(Function(f) f.Visible)
                                   ticks += 1
                                   If editor Is Nothing OrElse (Not editor.Panel_ListCondition.Visible AndAlso ticks < 40) Then Return
                                   values = editor.CheckedListBox1.Items.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray()
                                   conditionText = CStr(editor.ListBox_FilterConditions.Items(0))
                                   logicShown = If(notEqual, editor.RB_ListNotEq, editor.RB_ListEq).Checked
                                   editor.DialogResult = Windows.Forms.DialogResult.Cancel
                               End Sub
            t.Start()
            Try
                ' Data > VariableInfo > Filter on the first column.
                grid.FilterSubs(5)
            Finally
                t.Dispose()
                grid.Context.Filter.NumConditions = 0
                grid.ResetWorkbook()
            End Try
            Assert.Equal(New String() {"blue", "red"}, values)
            Assert.StartsWith("Colour", conditionText)
            Assert.True(logicShown)
        Next
    End Sub

    <Fact>
    Public Sub InsertValuesAddsTheColumnsUnlistedValuesAfterTheSavedOrder()
        Dim grid = NewWorkbookNamed("Height")
        For row = 1 To 4 : ExportHelpers.SetCellValueSafe(grid.DataSheet, row, 1, {160, 172, 181, 155}(row - 1)) : Next
        ' A custom order saved without 155.
        ExportHelpers.ApplyCellChange("160" & ValueModule.DefaultCode & "172" & ValueModule.DefaultCode & "181", ImportSettings.VariableField.Footer, 1)
        Dim frm As New BRAVATRO.ValueOrderFrm()
        Try
            ' What the dialog's activation runs, then Custom and Insert Values.
            Press(frm, "ShowControlValues")
            frm.RB_Custom.Checked = True
            Press(frm, "Btn_InsertValues_Click", frm, EventArgs.Empty)
            Assert.Equal(New String() {"160", "172", "181", "155"}, frm.ListBox_ValueOrder.Items.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray())
        Finally
            frm.Dispose()
            grid.ResetWorkbook()
        End Try
    End Sub

    <Fact>
    Public Sub ASecondActivationOfTheValueOrderKeepsAnUnsavedMove()
        Dim grid = NewWorkbookNamed("Height")
        For row = 1 To 4 : ExportHelpers.SetCellValueSafe(grid.DataSheet, row, 1, {160, 172, 181, 155}(row - 1)) : Next
        Dim frm As New BRAVATRO.ValueOrderFrm()
        Dim listed = Function() frm.ListBox_ValueOrder.Items.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray()
        Try
            ' Custom and Down on 155 (first alphabetically), then a second activation, as after a
            ' message box closes.
            Press(frm, "ValueOrderFrm_Activated", frm, EventArgs.Empty)
            frm.RB_Custom.Checked = True
            frm.ListBox_ValueOrder.SelectedIndex = Array.IndexOf(listed(), "155")
            Press(frm, "Btn_ValDown_Click", frm, EventArgs.Empty)
            Press(frm, "ValueOrderFrm_Activated", frm, EventArgs.Empty)
            Dim moved = New String() {"160", "155", "172", "181"}
            Assert.Equal(moved, listed())
            Assert.True(frm.RB_Custom.Checked)
            Press(frm, "Btn_OK_Click", frm, EventArgs.Empty)
            Dim info As ImportSettings.VarInfoType
            ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, 1, info)
            Assert.Equal(String.Join(ValueModule.DefaultCode, moved), info.ValueOrder)
        Finally
            frm.Dispose()
            grid.ResetWorkbook()
        End Try
    End Sub
End Class
