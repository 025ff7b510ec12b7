Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm

    ''' <summary>
    ''' Shows a value label list on the grid: values in the first column, labels in the second, one
    ''' pair a row from the top (the reverse of ReadSheetIntoLabelList).
    ''' </summary>
    Private Sub PutListOnSheet(ByVal VList As ImportSettings.ValueLabelListType)
        SpreadSheet.ClearRange(0, 0, SpreadSheet.RowCount, SpreadSheet.ColumnCount, True)
        For I As Integer = 1 To VList.NumValueLabels
            If I > SpreadSheet.RowCount Then SpreadSheet.RowCount += 500
            ExportHelpers.SetCellValueSafe(SpreadSheet, I, 1, VList.Values(I))
            ExportHelpers.SetCellValueSafe(SpreadSheet, I, 2, VList.Labels(I))
        Next
    End Sub

End Class
End Namespace
