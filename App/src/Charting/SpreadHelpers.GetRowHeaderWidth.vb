Namespace Charting
    Partial Friend Module SpreadHelpers
        ''' <summary>
        ''' The width the row header of sheet needs: its highest row number measured in the
        ''' spread's font, with 4 pixels of padding (as the data window sizes its row labels).
        ''' </summary>
        Public Function GetRowHeaderWidth(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal spread As FarPoint.Win.Spread.FpSpread) As Integer
            Dim text As String = CStr(sheet.RowCount)
            Return CInt(System.Windows.Forms.TextRenderer.MeasureText(text, spread.Font).Width + 4)
        End Function
    End Module
End Namespace
