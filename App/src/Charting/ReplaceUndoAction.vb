' Records a variable rename so that it can be undone and redone, covering both filter conditions
' and transformation header cells. The constructor finds out whether any filter condition or
' transformation refers to the column and collects the header cells it will affect. SaveUndoState
' takes snapshots of the whole filter as text and of each header cell as CSV; Undo imports those
' snapshots and reapplies the filter. Redo rewrites the old name to the new one in conditions and
' headers, then rebuilds the filter statement. The constructor has to run first, and SaveUndoState
' has to run before Redo alters the data.
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
Friend NotInheritable Class ReplaceUndoAction
    Inherits UndoAction

    Dim mvarOldVarName, mvarNewVarName, mvarColText As String
    Dim mvarCol As Integer
    Dim mvarRanges() As FarPoint.Win.Spread.Model.CellRange
    Dim mvarValue() As String
    Dim mvarNotInSelectionText As String
    ''' <summary>
    ''' Set once a header cell has been captured, so later SaveUndoState calls skip the whole
    ''' snapshot.
    ''' </summary>
    Dim mvarFilterModified As Boolean
    Friend FiltersChanged, RowsChanged As Boolean

    ''' <summary>
    ''' Rename of variable itemIndex (1-based column) from oldValue to newValue. FiltersChanged says
    ''' whether a filter condition refers to the old name; RowsChanged whether a transformation reads
    ''' the column. mvarRanges(1..mvarCol) are the header cells (sheet row 7) of the non-formula
    ''' transformations that Redo rewrites, kept for the snapshot.
    ''' </summary>
    Friend Sub New(ByVal itemIndex As Integer, ByVal oldValue As String, ByVal newValue As String)
        Dim text As String
        mvarColText = CStr(itemIndex)
        mvarOldVarName = oldValue
        mvarNewVarName = newValue
        mvarCol = 0
        ' Index 0 is never used; ranges are stored from 1 to mvarCol.
        ReDim mvarRanges(0)
        With AppContext.ChartFormFactory.ActiveForm()
            For i As Integer = 1 To .Context.Filter.NumConditions
                ' The texts are copied, so the check leaves the conditions as they are.
                If .Context.Filter.Conditions(i).ConditionType = ImportSettings.ConditionKind.None2 Then
                    text = .Context.Filter.Conditions(i).AdvancedString
                    If ConditionChecker.ReplaceWholeWordReference(oldValue, newValue, text) Then FiltersChanged = True
                Else
                    ' Compares the condition's own variable name without regard to case.
                    If UCase(.Context.Filter.Conditions(i).VarName) = UCase(oldValue) Then FiltersChanged = True
                    text = .Context.Filter.Conditions(i).RangeValue1
                    If ConditionChecker.ReplaceWholeWordReference(oldValue, newValue, text) Then FiltersChanged = True
                    text = .Context.Filter.Conditions(i).RangeValue2
                    If ConditionChecker.ReplaceWholeWordReference(oldValue, newValue, text) Then FiltersChanged = True
                End If
            Next i
            For row As Integer = 1 To .TransformTable.NumColumns
                For col As Integer = 1 To .TransformTable.Items(row).InputCount
                    ' Exit For stops at the first matching input, so a transformation that reads
                    ' the column twice adds only one range.
                    If .TransformTable.Items(row).InputList(col) = itemIndex Then
                        RowsChanged = True
                        If .TransformTable.Items(row).Format <> ImportSettings.ValueFormat.Formula Then
                            mvarCol = mvarCol + 1
                            ReDim Preserve mvarRanges(mvarCol)
                            ' Zero-based sheet coordinates of the item's header cell; for example,
                            ' VarCount 5 gives row 6, column 4, the same cell Redo selects after
                            ' editing it.
                            mvarRanges(mvarCol) = New FarPoint.Win.Spread.Model.CellRange(6, .TransformTable.Items(row).VarCount - 1, 1, 1)
                        End If
                        Exit For
                    End If
                Next col
            Next row
        End With
    End Sub

    Protected Overrides Function SaveUndoState() As Boolean
        If Not mvarFilterModified Then

            If FiltersChanged Then

                ' Turns the whole filter into text, which Undo later passes to
                ' ImportFilterCondition.
                mvarNotInSelectionText = SheetExportHelpers.ExportFilterCondition(AppContext.ChartFormFactory.ActiveForm().Context.Filter, StringTable2.GetText(1239905))

            End If
            If RowsChanged Then
                ' mvarValue runs parallel to mvarRanges, again from 1; index 0 stays unused.
                ReDim mvarValue(mvarCol)
                Dim i As Integer
                For i = 1 To mvarCol
                    Dim dr As FarPoint.Win.Spread.Model.CellRange
                    dr = mvarRanges(i)
                    If Not mvarRanges(i) Is Nothing Then

                        If dr.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then

                            ' Exports the single header cell with a label that ends in its column
                            ' number; for column 4, "4" is appended.
                            mvarValue(i) = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, mvarRanges(i), StringTable2.GetText(1239926) & CStr(dr.Column))
                            ' An empty export makes the whole save fail.
                            If mvarValue(i) = "" Then
                                Return False
                            End If

                            mvarFilterModified = True
                        End If
                    End If
                    dr = Nothing
                Next
            End If
        End If
        ' Returns True even when there was nothing to capture.
        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        If FiltersChanged Then

            ' Restores the saved filter text, then reapplies the filter to the sheet rows.
            SheetExportHelpers.ImportFilterCondition(mvarNotInSelectionText)

            SheetExportHelpers.ApplyFilterSelection(AppContext.ChartFormFactory.ActiveForm().DataSheet, AppContext.ChartFormFactory.ActiveForm().Context.Filter, False)

        End If

        If RowsChanged Then

            Dim i As Integer
            For i = 1 To mvarCol
                ' When a range no longer fits the sheet, the remaining restores stop and Undo
                ' returns False; ranges handled before it are already restored.
                If mvarRanges(i).IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False) Then
                    ' Entries that were never exported compare equal to "" and are skipped.
                    If mvarValue(i) <> "" Then
                        SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, mvarRanges(i), mvarValue(i), False)
                        ' Adds each restored cell to the selection so that it appears highlighted.
                        AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.AddSelection(mvarRanges(i).Row, mvarRanges(i).Column, mvarRanges(i).RowCount, mvarRanges(i).ColumnCount)
                    End If
                Else
                    Return False
                End If
            Next
        End If

    End Function

    Private Sub Redo()

        ' Loads the function list when it is empty, before any condition is rebuilt.
        If Tolerances.NumFunctions = 0 Then
            FormulaHelpers.LoadFunctions()
        End If

        Dim changed As Boolean
        Dim i As Integer
        Dim text As String
        Dim row, col As Integer

        If FiltersChanged Then

            With AppContext.ChartFormFactory.ActiveForm()
                If .Context.Filter.NumConditions > 0 Then
                    For i = 1 To .Context.Filter.NumConditions
                        If .Context.Filter.Conditions(i).ConditionType = ImportSettings.ConditionKind.None2 Then
                            ' changed records only rewritten reference text; renaming VarName
                            ' alone does not set it, so the filter is not reapplied in that case.
                            If ConditionChecker.ReplaceWholeWordReference(mvarOldVarName, mvarNewVarName, .Context.Filter.Conditions(i).AdvancedString) Then
                                changed = True
                            End If
                        Else
                            If ConditionChecker.ReplaceWholeWordReference(mvarOldVarName, mvarNewVarName, .Context.Filter.Conditions(i).RangeValue1) Then
                                changed = True
                            End If
                            If ConditionChecker.ReplaceWholeWordReference(mvarOldVarName, mvarNewVarName, .Context.Filter.Conditions(i).RangeValue2) Then
                                changed = True
                            End If
                            If UCase(.Context.Filter.Conditions(i).VarName) = UCase(mvarOldVarName) Then
                                .Context.Filter.Conditions(i).VarName = mvarNewVarName
                            End If
                        End If
                        ' Every condition's string is rebuilt, including unchanged ones; an error
                        ' sets the form-level flag, and nothing here clears it.
                        .Context.Filter.Conditions(i).ConditionString = ConditionChecker.BuildFilterCondition(.Context.Filter.Conditions(i), ImportSettings.ConditionFormat.Filter)
                        If .Context.Filter.Conditions(i).HasError Then
                            AppContext.ChartFormFactory.ActiveForm().Context.FilterHasError = True
                        End If
                    Next
                    ' The statement and per-variable filters are rebuilt once, after every
                    ' condition has been updated.
                    ConditionChecker.RebuildStatement(AppContext.ChartFormFactory.ActiveForm().Context.Filter)
                    ConditionChecker.BuildVariableFilters(AppContext.ChartFormFactory.ActiveForm().Context.Filter)
                End If
            End With

            If changed Then
                SheetExportHelpers.ApplyFilterSelection(AppContext.ChartFormFactory.ActiveForm().DataSheet, AppContext.ChartFormFactory.ActiveForm().Context.Filter, False)
            End If

        End If

        If RowsChanged Then

            With AppContext.ChartFormFactory.ActiveForm()
                If .TransformTable.NumColumns > 0 Then
                    For row = 1 To .TransformTable.NumColumns
                        If .TransformTable.Items(row).Format <> ImportSettings.ValueFormat.Formula Then
                            For col = 1 To .TransformTable.Items(row).InputCount
                                ' Converts the saved column number back so it can be compared with
                                ' InputList.
                                If .TransformTable.Items(row).InputList(col) = CDbl(mvarColText) Then
                                    ' Reads the header at row 7, column VarCount, renames it in a
                                    ' local copy and writes it back; the replace result is
                                    ' ignored, so the header is written even when nothing matched.
                                    text = CStr(ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().DataSheet, 7, .TransformTable.Items(row).VarCount))
                                    ConditionChecker.ReplaceWholeWordReference(mvarOldVarName, mvarNewVarName, text)
                                    ExportHelpers.ApplyCellChange(text, ImportSettings.VariableField.Header2, .TransformTable.Items(row).VarCount)
                                    AppContext.ChartFormFactory.ActiveForm().DataSheet.Models.Selection.AddSelection(6, .TransformTable.Items(row).VarCount - 1, 1, 1)
                                    Exit For
                                End If
                            Next
                        Else
                            ' Every formula transformation, whether or not it reads this column,
                            ' is marked Invalid and the table is flagged for refresh instead of
                            ' being rewritten.
                            .TransformTable.Modified = True
                            AppContext.ChartFormFactory.ActiveForm().TransformTable.NeedsRefresh = True
                            .TransformTable.Items(row).Format = ImportSettings.ValueFormat.Invalid
                        End If
                    Next
                End If
            End With
        End If
    End Sub
End Class
End Namespace
