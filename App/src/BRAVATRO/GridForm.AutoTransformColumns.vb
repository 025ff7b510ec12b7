Namespace BRAVATRO
Partial Public NotInheritable Class GridForm

    ''' <summary>
    ''' Calculates the transformations again after their source columns changed. Col 0 means every
    ''' column: all transformations are reapplied, also while a filter is applied.
    ''' </summary>
    Friend Sub AutoTransformColumns(ByVal Col As Integer)
        If Col = 0 Then
            Charting.FormulaHelpers.RecalculateGrid(True)
        Else
            For e As Integer = 1 To TransformTable.Count
                If TransformTable.Items(e).VarCount = Col Then
                    ' As RecalculateGrid does for each row of the table.
                    Charting.FormulaHelpers.TryApplyFormula(Col, CStr(Charting.ExportHelpers.GetFieldValue(Charting.ImportSettings.VariableField.Header2, Col)), TransformTable.Items(e).Format = Charting.ImportSettings.ValueFormat.Valid, TransformTable.Items(e).IsMarked)
                End If
            Next e
        End If
    End Sub

End Class
End Namespace
