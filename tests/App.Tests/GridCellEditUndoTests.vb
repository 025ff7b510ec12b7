Imports Charting

Public Class GridCellEditUndoTests
    <Fact>
    Public Sub UndoOfACellEditPutsTheOldValueBack()
        Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        Dim sheet = grid.DataSheet
        ExportHelpers.SetCellValueSafe(sheet, 1, 4, 3.0)
        grid.FpSpread1.UndoManager.PerformUndoAction(New CellValueUndoAction(1, 4, 9.0))
        Assert.Equal(9.0, CDbl(ExportHelpers.GetCellValue(sheet, 1, 4)))
        grid.FpSpread1.UndoManager.Undo()
        Assert.Equal(3.0, CDbl(ExportHelpers.GetCellValue(sheet, 1, 4)))
    End Sub

    <Fact>
    Public Sub SheetNameFromATextWithoutSeparatorsDoesNotThrow()
        Assert.Null(Record.Exception(Sub() SheetExportHelpers.ExtractSheetName("2024")))
    End Sub
End Class
