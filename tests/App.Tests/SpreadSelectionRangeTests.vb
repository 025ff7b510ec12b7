Imports FarPoint.Win.Spread

Public Class SpreadSelectionRangeTests
    <Fact>
    Public Sub SelectionRangeIsTheSelectedBlock()
        Dim sheet As New SheetView()
        sheet.SetActiveCell(3, 4)
        sheet.AddSelection(2, 1, 3, 2)
        Dim range = Charting.SpreadHelpers.GetSelectionRange(sheet, 0)
        Assert.Equal({2, 1, 3, 2}, {range.Row, range.Column, range.RowCount, range.ColumnCount})
    End Sub
End Class
