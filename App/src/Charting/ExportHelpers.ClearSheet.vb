Namespace Charting
Partial Module ExportHelpers

    ''' <summary>Empties every cell of the sheet (values and formatting) before it is refilled.</summary>
    Public Sub ClearSheet(ByVal sheet As FarPoint.Win.Spread.SheetView)
        sheet.ClearRange(0, 0, sheet.RowCount, sheet.ColumnCount, False)
    End Sub

End Module
End Namespace
