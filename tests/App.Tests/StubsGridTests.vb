Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.UndoRedo

Public Class StubsGridTests
    ' Inserts rows the way the program's own undo actions are written: state kept in SaveUndoState,
    ' the change in PerformUndoAction, and Undo putting the sheet back.
    Private Class InsertRowsAction
        Inherits UndoAction
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _row As Integer
        Private _rowCount As Integer
        Public Sub New(sheet As SheetView, row As Integer)
            _sheet = sheet
            _row = row
        End Sub
        Protected Overrides Function SaveUndoState() As Boolean
            _rowCount = _sheet.RowCount
            Return True
        End Function
        Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean
            _sheet.AddRows(_row, 2)
            Return True
        End Function
        Public Overrides Function Undo(ByVal sender As Object) As Boolean
            _sheet.RemoveRows(_row, 2)
            Return _sheet.RowCount = _rowCount
        End Function
    End Class

    <Fact>
    Public Sub CellValuesAreStoredAndUndoRestoresThem()
        Dim spread As New FpSpread()
        Dim sheet As New SheetView()
        spread.Sheets.Add(sheet)
        sheet.Cells(2, 3).Text = "12.5"
        sheet.Cells(0, 0).Value = "name"
        Assert.Equal(12.5, CDbl(sheet.GetValue(2, 3)))
        Assert.Equal("name", sheet.GetText(0, 0))
        Assert.Equal(3, sheet.NonEmptyRowCount)

        Assert.True(spread.UndoManager.PerformUndoAction(New CellEditUndoAction(sheet, 2, 3, "7")))
        Assert.Equal(7.0, CDbl(sheet.Cells(2, 3).Value))
        Assert.True(spread.UndoManager.PerformUndoAction(New InsertRowsAction(sheet, 1)))
        Assert.Equal(7.0, CDbl(sheet.GetValue(4, 3)))

        Assert.True(spread.UndoManager.Undo())
        Assert.Equal(7.0, CDbl(sheet.GetValue(2, 3)))
        Assert.True(spread.UndoManager.Undo())
        Assert.Equal(12.5, CDbl(sheet.GetValue(2, 3)))
        Assert.False(spread.UndoManager.CanUndo)
        Assert.True(spread.UndoManager.Redo())
        Assert.Equal(7.0, CDbl(sheet.GetValue(2, 3)))
    End Sub
End Class
