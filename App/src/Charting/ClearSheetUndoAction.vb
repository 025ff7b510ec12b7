' Saves the data sheet's used block as CSV text before a clear and writes it back on undo.
' SaveUndoState exports the block from row 0, column 0 across NonEmptyRowCount rows and
' NonEmptyColumnCount columns, unless the constructor's undone flag is True. Undo relies on that
' saved range and text: it reselects the block, imports the text over it and then calls
' ConditionChecker.TryCommitRow on the same rows and columns.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
''' <summary>
''' ClipSelection UndoAction
''' </summary>
Partial Friend NotInheritable Class ClearSheetUndoAction
    Inherits UndoAction
#Region "Private Variables"

    'Private Variables
    Private iStartRow, iStartCol As Integer 'Starting row and column for which ClipSelection is proceeded
    ''' <summary>
    ''' Filled by SaveUndoState with the exported CSV; an empty export makes the save fail.
    ''' </summary>
    Private strProcessMessage As String 'It is used while saving the Action
    Private rngSelection As CellRange
    Private clrRowinfo As RowClipInfoRange
    Private clrColumninfo As ColumnClipInfoRange
    Private clrCell As CellInfoRange
    Private arrRowheight() As Integer
    Private arrColumnwidth() As Boolean
    Private bUndo As Boolean 'Flag to check Undo
    Private bRedo As Boolean
    Private sortColumns() As Integer 'Sort keys 1 to 3 as chosen in the sort dialog
    Private sortAscending() As Boolean
#End Region

    ''' <summary>
    ''' The sort keys and directions are only stored here; passing undone as True makes
    ''' SaveUndoState skip the capture.
    ''' </summary>
    Friend Sub New(ByVal columns() As Integer, ByVal ascending() As Boolean, ByVal undone As Boolean)
        sortColumns = columns
        sortAscending = ascending
        bUndo = undone
    End Sub

#Region "UndoSaveState"

    'UndoSaveState

    Protected Overrides Function SaveUndoState() As Boolean
        If Not bUndo Then
            ' With 10 used rows and 4 used columns this gives rows 0 to 9 and columns 0 to 3.
            rngSelection = New CellRange(0, 0, AppContext.ActiveForm.ActiveForm().DataSheet.NonEmptyRowCount, AppContext.ActiveForm.ActiveForm().DataSheet.NonEmptyColumnCount)
            strProcessMessage = SheetExportHelpers.ExportRangeToCsv(AppContext.ActiveForm.ActiveForm().DataSheet, rngSelection, ResourceStrings.GetString(1236555))
            ' Returning False reports that no state was saved.
            If strProcessMessage = "" Then
                Return False
            End If
        End If
        Return True
    End Function

#End Region

#Region "Undo"

    'Undo

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        ' The restore runs only while the saved range still fits the sheet; otherwise Undo returns
        ' False and changes nothing.
        If rngSelection.IsValidRange(AppContext.ActiveForm.ActiveForm().DataSheet, False) Then
            Dim rInfo As CellRange
            rInfo = rngSelection
            ' Set for the whole restore and cleared again before returning True.
            AppContext.ActiveForm.ActiveForm().SkipRangeRefresh = True
            AppContext.ActiveForm.ActiveForm().DataSheet.SetActiveCell(0, 0)
            AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.ClearSelection()
            AppContext.ActiveForm.ActiveForm().DataSheet.Models.Selection.SetSelection(rInfo.Row, rInfo.Column, rInfo.RowCount, rInfo.ColumnCount)
            SheetExportHelpers.ImportRangeFromCsv(AppContext.ActiveForm.ActiveForm().DataSheet, rngSelection, strProcessMessage, True)
            ' Bounds are passed 1-based and inclusive, so a range at row 0 with 10 rows gives rows
            ' 1 to 10; the result is not used.
            Dim bVal As Boolean = ConditionChecker.TryCommitRow(rInfo.Row + 1, rInfo.Row + rInfo.RowCount, rInfo.Column + 1, rInfo.Column + rInfo.ColumnCount, True, True)
            AppContext.ActiveForm.ActiveForm().SkipRangeRefresh = False
            rInfo = Nothing
            Return True
        End If
        Return False
    End Function

#End Region

End Class
End Namespace
