Imports FarPoint.Win.Spread

Namespace Charting
    Partial Friend NotInheritable Class CellEditUndoAction2

        ''' <summary>
        ''' The edit of cell (row, column) of sheet from oldValue to newValue; description names the
        ''' edit for the caller (the undo list shows ToString).
        ''' </summary>
        Friend Sub New(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByVal newValue As Object, ByVal oldValue As Object, ByVal description As String)
            Me.spreadsheet = sheet
            Me.editedCell = sheet.Cells(row, column)
            Me.newValue = newValue
            Me.oldValue = oldValue
        End Sub

    End Class
End Namespace
