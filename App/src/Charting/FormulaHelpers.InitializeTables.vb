Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Readies the formula language before the first formula or filter statement is read: the
        ''' operator and function tables (LoadFunctions, once). ParseMode 1 then says they are there.
        ''' </summary>
        Sub InitializeTables()
            If Tolerances.NumFunctions = 0 Then LoadFunctions()
            ReportSettings.ParseMode = 1
        End Sub

    End Module
End Namespace
