' Records one cell edit for the spreadsheet undo stack. Redoing writes newValue into editedCell.
' Undoing writes oldValue back and makes that cell active. ToString builds the entry's display
' text from the new value and the cell's row and column labels.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
    Partial Friend NotInheritable Class CellEditUndoAction2
        Inherits UndoAction
        ' Fields
        Private oldValue As Object
        Private newValue As Object
        Private spreadsheet As SheetView
        Private handleInsert As Boolean
        Private editedCell As Cell

        ' Methods
        Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean
            Me.editedCell.Value = Me.newValue
            Return True
        End Function

        Public Overrides Function Undo(ByVal sender As Object) As Boolean
            Me.editedCell.Value = Me.oldValue
            ' Moves the active cell to the restored cell so the reverted value is in view after
            ' undo.
            Me.spreadsheet.SetActiveCell(Me.editedCell.Row.Index, Me.editedCell.Column.Index)
            Return True
        End Function

        Public Overrides Function ToString() As String
            Dim str2 As String = StringTable2.GetText(&H12E9E7) & Me.spreadsheet.Rows(Me.editedCell.Row.Index).Label & StringTable2.GetText(&H12E9FA) & Me.spreadsheet.Columns(Me.editedCell.Column.Index).Label
            Return SheetExportHelpers.ExtractSheetName(StringTable2.GetText(&H2AEFB) & CStr(Me.newValue) & StringTable2.GetText(&H2AEFB)) & str2
        End Function
    End Class
End Namespace
