Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The settings every grid sheet of the program shares with the data window's sheets: its
    ''' header renderers, left-aligned column headers, several selections at once, black text,
    ''' and cells that keep the values entered (no formulas, no automatic notes).
    ''' </summary>
    Friend Sub ApplySheetDefaults(ByVal sheet As FarPoint.Win.Spread.SheetView)
        With sheet
            .ColumnHeader.DefaultStyle.Renderer = AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .RowHeader.DefaultStyle.Renderer = AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
            .DefaultStyle.ForeColor = System.Drawing.Color.Black
            .AutoCalculation = False
            .AutoUpdateNotes = False
        End With
    End Sub

End Module
End Namespace
