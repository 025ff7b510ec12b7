Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The levels of a factor: the distinct non-missing values of its variable (factor.Var.VarNo,
    ''' read with its type and missing codes) in the rows the data filter passes, first in the
    ''' variable's value order (ParseValueOrder) and then sorted, as factor.Codes(1 To NumCs).
    ''' </summary>
    Public Sub LoadFactorLevels(ByRef factor As StatisticalTypes.FactorType)
        Dim cell As ValueModule.ValueType = factor.Var
        Dim numRows As Integer = GetLastDataRow()
        Dim values(numRows) As Object
        Dim count, row As Integer
        Dim value As Object
        For row = 1 To numRows
            If ConditionChecker.TryAdvance(row) Then
                cell.Row = row
                value = GetRowValue(cell)
                If Not cell.IsMissing Then
                    count += 1
                    values(count) = value
                End If
            End If
        Next row
        ReDim Preserve values(count)
        Dim codes(count) As Object
        StorageHelper.BuildUniqueValues(count, values, factor.Var.DataType, factor.Var.ValOrder, factor.NumCs, codes)
        factor.Codes = codes
        factor.NumLevels = factor.NumCs
    End Sub

End Module
End Namespace
