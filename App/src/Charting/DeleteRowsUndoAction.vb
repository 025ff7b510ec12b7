' Saves the rows chosen for deletion so undo can put them back: their CSV text across every used
' column and each row's height. SaveUndoState records the last data row, the normalized selection
' and the active cell before building a full-width copy of the selected rows. Undo reselects the
' old selection, inserts as many rows as were saved through AddSpreadRows, sets their heights
' while GrdFrmLoadedFlag is off, imports the text, and commits the rows only when the saved active
' cell lay inside the data.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo
Namespace Charting
''' <summary>
''' DeleteRow UndoAction
''' </summary>
Partial Friend NotInheritable Class DeleteRowsUndoAction
    Inherits UndoAction
#Region "Private Variables"
    'Private Variables
    Private cUndoCell As cell 'Active cell for undo
    ''' <summary>
    ''' Normalized selection taken before the delete; Undo reselects it and places the active cell
    ''' at its top-left corner.
    ''' </summary>
    Private rngCurrentSelection As CellRange
    ''' <summary>
    ''' Same rows as the selection but starting at column 0 and spanning all used columns.
    ''' </summary>
    Private rngNewSelection As CellRange 'Cell Range for selected rows
    Private strCellText As String 'Cell Text of Selected Row
    ''' <summary>
    ''' Indexed from 1 to the row count; slot 0 is never used.
    ''' </summary>
    Private arrHeight() As Integer 'height of each row for the Selected Rows
    Private bUndo As Boolean 'Flag to check the Undo 
    ''' <summary>
    ''' Last data row at save time, compared with the saved active cell's row in Undo.
    ''' </summary>
    Private iDepth As Integer
#End Region

#Region "UndoSaveState"
    'UndoSaveState
    Protected Overrides Function SaveUndoState() As Boolean
        If Not bUndo Then
            iDepth = ExportHelpers.GetLastDataRow()
            rngCurrentSelection = SpreadHelpers.GetSelectionRange(AppContext.ActiveForm.ActiveForm().DataSheet, 0)
            SpreadHelpers.NormalizeCellRange(AppContext.ActiveForm.ActiveForm().DataSheet, rngCurrentSelection, False)
            cUndoCell = AppContext.ActiveForm.ActiveForm().DataSheet.ActiveCell
            ' A selection at row 5 covering 3 rows, with 6 used columns, gives row 5, column 0, 3
            ' rows by 6 columns.
            rngNewSelection = New CellRange(rngCurrentSelection.Row, 0, rngCurrentSelection.RowCount, AppContext.ActiveForm.ActiveForm().DataSheet.NonEmptyColumnCount)
            If Not rngNewSelection Is Nothing Then
                If rngNewSelection.IsValidRange(AppContext.ActiveForm.ActiveForm().DataSheet, False) Then
                    strCellText = SheetExportHelpers.ExportRangeToCsv(AppContext.ActiveForm.ActiveForm().DataSheet, rngNewSelection, ResourceStrings.GetString(1236191))
                    If strCellText = "" Then
                        Return False
                    End If
                    ' The upper bound equals RowCount so indexes 1 to RowCount fit; slot k holds
                    ' the height of sheet row Row + k - 1.
                    ReDim arrHeight(rngNewSelection.RowCount)
                    For iIncrem As Integer = 1 To rngNewSelection.RowCount
                        arrHeight(iIncrem) = AppContext.ActiveForm.ActiveForm().DataSheet.Rows(rngNewSelection.Row + iIncrem - 1).Height
                    Next
                End If
            End If
        End If
        Return True
    End Function
#End Region

#Region "Undo"
    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        AppContext.ActiveForm.ActiveForm().SkipRangeRefresh = True
        AppContext.ActiveForm.ActiveForm().DataSheet.SetActiveCell(rngCurrentSelection.Row, rngCurrentSelection.Column)
        AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.ClearSelection()
        AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.AddSelection(rngCurrentSelection.Row, rngCurrentSelection.Column, rngCurrentSelection.RowCount, rngCurrentSelection.ColumnCount)
        Dim bFlag As Boolean
        ' The flag is kept so it can be restored once the heights are set.
        bFlag = AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag
        ' AddSpreadRows is given a 1-based start row, hence the +1 on the 0-based range row.
        AppContext.ActiveForm.ActiveForm().AddSpreadRows(rngNewSelection.Row + 1, rngNewSelection.RowCount)
        AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag = False
        ' Heights are kept only for a valid range, so there may be none.
        If arrHeight IsNot Nothing Then
            For iIncrem As Integer = 1 To rngNewSelection.RowCount
                AppContext.ActiveForm.ActiveForm().DataSheet.SetRowHeight(rngNewSelection.Row + iIncrem - 1, arrHeight(iIncrem))
            Next
        End If
        AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag = bFlag
        ' If the range no longer fits, the refresh flag is cleared and Undo returns False after
        ' the rows have already been added, without importing text.
        If rngNewSelection.IsValidRange(AppContext.ActiveForm.ActiveForm().DataSheet, False) Then
            If (strCellText <> "") Then
                SheetExportHelpers.ImportRangeFromCsv(AppContext.ActiveForm.ActiveForm().DataSheet, rngNewSelection, strCellText, False)
            End If
        Else
            'Record Locked so not allowed to remove rows
            AppContext.ActiveForm.ActiveForm().SkipRangeRefresh = False
            Return False
        End If
        ' With iDepth 12, an active cell on rows 0 to 11 triggers the commit; rows past the data
        ' are left uncommitted.
        If (cUndoCell.Row.Index <= iDepth - 1) Then
            ' Bounds are 1-based and inclusive; the result is not used.
            Dim bVal As Boolean = ConditionChecker.TryCommitRow(rngNewSelection.Row + 1, rngNewSelection.Row + rngNewSelection.RowCount, rngNewSelection.Column + 1, rngNewSelection.Column + rngNewSelection.ColumnCount, False, True)
        End If
        AppContext.ActiveForm.ActiveForm().SkipRangeRefresh = False
        Return True
    End Function
#End Region

End Class
End Namespace
