' Records the selected block of a sheet for undo and pastes the recorded contents back over it on
' undo. SaveUndoState fixes the range once, takes a snapshot of its cells and resets the selection
' to exactly that range. Undo builds a clipboard data object from the snapshot and pastes it with
' the range's top-left cell active.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
Friend NotInheritable Class SelectionUndoAction3
    Inherits UndoAction

    Private sheet As SheetView
    Private range As CellRange
    Private rowInfo As RowClipInfoRange
    Private columnInfo As ColumnClipInfoRange
    Private cellInfo As CellInfoRange

    ''' <summary>Keeps the selection of sheet (or its active cell) so that the change to it can be undone.</summary>
    Friend Sub New(ByVal sheet As SheetView)
        Me.sheet = sheet
    End Sub

    Protected Overrides Function SaveUndoState() As Boolean
        If sheet IsNot Nothing Then
            ' The range is fixed on the first call only, so later calls take a new snapshot of the
            ' same block; with no selection, the active cell alone is used.
            If range Is Nothing Then
                range = sheet.GetSelection(0)
                If range Is Nothing Then
                    range = New CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1)
                End If
                SpreadHelpers.NormalizeCellRange(sheet, range, True)
            End If
            If range IsNot Nothing Then
                If range.IsValidRange(sheet, False) Then
                    cellInfo = CellInfoRange.FromCellRange(sheet, range, rowInfo, columnInfo)
                    sheet.SetActiveCell(range.Row, range.Column)
                    sheet.Models.Selection.ClearSelection()
                    sheet.Models.Selection.SetSelection(range.Row, range.Column, range.RowCount, range.ColumnCount)
                End If
            End If
        End If
        ' Reports success only when a cell snapshot exists.
        Return Not (cellInfo Is Nothing)
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Dim spread As SpreadView = Nothing
        If TypeOf sender Is SpreadView Then
            spread = DirectCast(sender, SpreadView)
        Else
            ' Only a SpreadView sender can be restored.
            Return False
        End If
        If range.IsValidRange(sheet, False) AndAlso cellInfo IsNot Nothing Then
            Dim data As New DataObject()
            data.SetData(cellInfo)
            If columnInfo IsNot Nothing Then
                data.SetData(columnInfo)
            End If
            If rowInfo IsNot Nothing Then
                data.SetData(rowInfo)
            End If
            ' The active cell is moved to the range's top-left corner so that the paste covers the
            ' recorded block.
            If Not (sheet.ActiveRowIndex = range.Row) Or Not (sheet.ActiveColumnIndex = range.Column) Then
                sheet.SetActiveCell(range.Row, range.Column)
            End If
            sheet.ClipboardPaste(ClipboardPasteOptions.All, data)
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
