Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Calculates one row of the transformation table again, as ApplyRowRange does for each
        ''' marked row: a Valid formula, read back from its Header2 field, fills its column over
        ''' every row. The row's recalculation mark is then set to Selected (MarkSelection, repainted
        ''' with Restyle).
        ''' </summary>
        Sub RecalcTransform(ByVal Selected As Boolean, ByRef Selection As ImportSettings.VariableSelection, ByVal Restyle As Boolean)
            Dim errorCount As Integer
            Dim info As ImportSettings.VarInfoType
            If Selection.Format = ImportSettings.ValueFormat.Valid Then
                Dim parser As New ExpressionParser()
                ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Header2, Selection.VarCount, info)
                parser.LoadVariables(Selection.VarCount, info.Transform, 0, 0, errorCount, False, False)
                AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
            End If
            MarkSelection(Selected, Selection, Restyle)
        End Sub

    End Module
End Namespace
