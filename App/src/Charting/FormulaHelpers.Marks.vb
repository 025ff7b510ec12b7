Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Marks (Selected True) or unmarks a row of the transformation table for recalculation: the
        ''' mark is the row's IsMarked flag, which CollectSelectedIndices and ApplyCellStyle
        ''' read. With Restyle the row's cells are repainted for the new state at once.
        ''' </summary>
        Sub MarkSelection(ByVal Selected As Boolean, ByRef Selection As ImportSettings.VariableSelection, ByVal Restyle As Boolean)
            Selection.IsMarked = Selected
            If Restyle Then ApplyCellStyle(Selection)
        End Sub

    End Module
End Namespace
Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>The number of the variable named Name among the first VarTotal variables; 0 when there is none.</summary>
        Function LookupVariable(ByVal Name As String, ByVal VarTotal As Integer) As Integer
            Dim VarNo As Integer = ExportHelpers.FindVariableIndex(Name)
            If VarNo > VarTotal Then VarNo = 0
            Return VarNo
        End Function

    End Module
End Namespace
