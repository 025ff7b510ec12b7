Namespace Charting
Partial Module StorageHelper

    ''' <summary>
    ''' The group of data row row: the row k of table (table(k, j) holds the value of grouping
    ''' variable factors(j), j = 1 to breakParms.NumVars) whose values all equal the row's values of
    ''' those variables (compared with each variable's data type). 0 when a value is missing or no
    ''' row of the table matches, so the row joins no group.
    ''' </summary>
    Public Function GetGroupCode(ByVal row As Integer, ByRef breakParms As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef table(,) As Object) As Integer
        Dim j, k As Integer
        Dim values(breakParms.NumVars) As Object
        For j = 1 To breakParms.NumVars
            factors(j).Var.Row = row
            values(j) = ExportHelpers.GetRowValue(factors(j).Var)
            If factors(j).Var.IsMissing Then Return 0
        Next j
        For k = 1 To table.GetUpperBound(0)
            For j = 1 To breakParms.NumVars
                If Not StatisticsFunctions.AreVariantsEqual(factors(j).Var.DataType, values(j), table(k, j)) Then Exit For
            Next j
            If j > breakParms.NumVars Then Return k
        Next k
        Return 0
    End Function

    ''' <summary>
    ''' The label of group code (row code of table, as GetGroupCode numbers them): for each grouping
    ''' variable its display name (nameMode, as GetVariableDisplayName) and its value in that group
    ''' (valueMode: 0 the formatted value, 1 the value label, else both, as ExportHelpers.FormatValue),
    ''' "name=value", the variables joined by ", ".
    ''' </summary>
    Public Function GetGroupLabel(ByVal code As Integer, ByRef breakParms As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef table(,) As Object, ByVal nameMode As Integer, ByVal valueMode As Integer) As String
        Dim j As Integer
        Dim label As String = ""
        Dim numLabel As Object = ""
        For j = 1 To breakParms.NumVars
            If j > 1 Then label = label & ", "
            label = label & GetVariableDisplayName(factors(j), nameMode, 0) & "=" & _
                ExportHelpers.FormatValue(table(code, j), factors(j), valueMode, 0, "", numLabel)
        Next j
        Return label
    End Function

End Module
End Namespace
