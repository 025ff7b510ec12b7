Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' The data window's Recalc items (menu and context menu), which calculate the current
        ''' column's transformation again, are enabled only when that column holds a Valid one.
        ''' </summary>
        Sub UpdateRecalcItems()
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            Dim rowIndex As Integer = FindRowIndex(ExportHelpers.GetActiveIndex())
            Dim enabled As Boolean = rowIndex > 0 AndAlso frm.TransformTable.Items(rowIndex).Format = ImportSettings.ValueFormat.Valid
            frm.Menu_Data_Transformations_Recalc.Enabled = enabled
            frm.Context_Edit_Transformations_Recalc.Enabled = enabled
        End Sub

    End Module
End Namespace
