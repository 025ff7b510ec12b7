' Undoes a row insert by deleting the rows that were selected when the insert was recorded.
' SaveUndoState stores the last data row, the active cell and the normalized selection. Undo first
' restores the active cell and the selection, then removes RowCount rows from the selection's
' start through DeleteSpreadRows, and commits the affected rows only when the saved active cell
' lay inside the data.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo
Namespace Charting
''' <summary>
''' InsertRow UndoAction
''' </summary>
Partial Friend NotInheritable Class InsertRowsUndoAction
    Inherits UndoAction
#Region "Private Variables"
    'Private Variables
    Private iStartRow, iRowCount As Integer 'Starting and ending rows for which row defsheaders has inserted
    Private bUndo As Boolean 'Flag to check the Undo 
    Private rngCurrentSelection As CellRange
    Private cUndoCell As cell 'Active cell for undo
    Private iDepth As Integer
#End Region

#Region "UndoSaveState"
    'UndoSaveState
    Protected Overrides Function SaveUndoState() As Boolean
        If Not bUndo Then
            iDepth = ExportHelpers.GetLastDataRow()
            cUndoCell = AppContext.ActiveForm.ActiveForm().DataSheet.ActiveCell
            rngCurrentSelection = SpreadHelpers.GetSelectionRange(AppContext.ActiveForm.ActiveForm().DataSheet, 0)
            SpreadHelpers.NormalizeCellRange(AppContext.ActiveForm.ActiveForm().DataSheet, rngCurrentSelection, False)
            ' No selection means nothing can be undone, so the save fails.
            If (rngCurrentSelection Is Nothing) Then
                Return False
            End If
        End If
        Return True
    End Function
#End Region

#Region "Undo"
    'Undo
    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Dim rCurrentSelection As CellRange
        rCurrentSelection = rngCurrentSelection
        AppContext.ActiveForm.ActiveForm().DataSheet.SetActiveCell(cUndoCell.Row.Index, cUndoCell.Column.Index)
        AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.ClearSelection()
        AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.AddSelection(rCurrentSelection.Row, rCurrentSelection.Column, rCurrentSelection.RowCount, rCurrentSelection.ColumnCount)
        ' The active cell and selection are already changed when this check fails, and they stay
        ' changed while Undo returns False.
        If rCurrentSelection.IsValidRange(AppContext.ActiveForm.ActiveForm().DataSheet, False) Then
            ' The 0-based start row is passed directly, unlike the +1 given to AddSpreadRows in
            ' the row-delete undo.
            AppContext.ActiveForm.ActiveForm().DeleteSpreadRows(rCurrentSelection.Row, rCurrentSelection.RowCount)
        Else
            Return False
        End If
        ' With iDepth 12, an active cell on rows 0 to 11 triggers the commit; bounds are passed
        ' 1-based and inclusive.
        If cUndoCell.Row.Index <= iDepth - 1 Then
            Dim bVal As Boolean = ConditionChecker.TryCommitRow(rCurrentSelection.Row + 1, rCurrentSelection.Row + rCurrentSelection.RowCount, rCurrentSelection.Column + 1, rCurrentSelection.Column + rCurrentSelection.ColumnCount, False, True)
        End If
        Return True
    End Function
#End Region

End Class
End Namespace
