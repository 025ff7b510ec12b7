Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Whether any of Count columns from FirstColumn (variable numbers, 1-based) is filled by a
        ''' valid transformation: its cells are computed (ApplyCellStyle locks them), so a paste or
        ''' an edit there is refused.
        ''' </summary>
        Function HasComputedColumn(ByVal FirstColumn As Integer, ByVal Count As Integer) As Boolean
            Dim frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            For col As Integer = FirstColumn To FirstColumn + Count - 1
                Dim rowIndex As Integer = FindRowIndex(col)
                If rowIndex > 0 AndAlso frm.TransformTable.Items(rowIndex).Format = ImportSettings.ValueFormat.Valid Then Return True
            Next col
            Return False
        End Function

    End Module
End Namespace
