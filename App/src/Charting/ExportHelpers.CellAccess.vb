Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The value of one cell. Row and column are 1-based, as in SetCellValueSafe, and are moved to
    ''' the sheet's 0-based cells. An empty cell gives Nothing.
    ''' </summary>
    Public Function GetCellValue(ByVal sheet As FarPoint.Win.Spread.SheetView, _
                                 ByVal row As Integer, _
                                 ByVal column As Integer) As Object
        Return sheet.GetValue(row - 1, column - 1)
    End Function

    ''' <summary>True when the text reads as a date (or a time).</summary>
    Public Function IsDateText(ByVal text As Object) As Boolean
        Return IsDate(text)
    End Function

End Module
End Namespace
