Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' A cell value of variable column (1-based) in the text the column shows it as: formatted by
    ''' the variable's data kind and format (FormatHelpers.FormatByDataType). An empty cell stays
    ''' Nothing.
    ''' </summary>
    Public Sub FormatCell(ByVal column As Integer, ByRef value As Object)
        If value Is Nothing Then Exit Sub
        value = FormatHelpers.FormatByDataType(value, GetVarType(column), GetVariableFormat(column))
    End Sub

End Module
End Namespace
