Imports FarPoint.Win.Spread
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm

    ''' <summary>
    ''' The preview spread's row header and its default column width follow the data window's
    ''' data sheet, so the preview lines up with what the user sees there.
    ''' </summary>
    Private Sub SetSomeWidths(ByVal spread As FpSpread)
        Dim main As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
        For Each sheet As SheetView In spread.Sheets
            sheet.RowHeader.Columns(0).Width = CSng(main.FindRowLabelWidth())
            CType(sheet.Columns.Default, Column).Width = CType(main.DataSheet.Columns.Default, Column).Width
        Next
    End Sub

End Class
End Namespace
