Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' After the data kind of variable column (1-based) changed, its width is fitted again to its
    ''' values as the new kind shows them (AutoFitColumnWidth).
    ''' </summary>
    Public Sub ResetColumnAdjustment(ByVal column As Integer)
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm().DataSheet
        sheet.Columns(column - 1).Width = AutoFitColumnWidth(sheet, column)
    End Sub

End Module
End Namespace
