Namespace Charting
Partial Module ExportHelpers

    ''' <summary>Fills the record of variable VarInfo.VarNo with the variable's kind and its value order.</summary>
    Public Sub FillValueInfo(ByRef VarInfo As ValueModule.ValueType)
        VarInfo.DataType = GetVarType(VarInfo.VarNo)
        ParseValueOrder(VarInfo)
        ReadValueInfo(VarInfo)
    End Sub

    ''' <summary>
    ''' Turns the value order read as text (ParseValueOrder) into values of the variable's kind,
    ''' so they compare with the variable's values.
    ''' </summary>
    Public Sub ReadValueInfo(ByRef VarInfo As ValueModule.ValueType)
        If VarInfo.ValOrder Is Nothing Then Exit Sub
        For i As Integer = 1 To UBound(VarInfo.ValOrder)
            VarInfo.ValOrder(i) = SpreadHelpers.ConvertValueByKind(VarInfo.ValOrder(i), VarInfo.DataType)
        Next i
    End Sub

End Module
End Namespace
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Writes row (1-based) of the variables values(1 To count) from rowData, indexed by variable
    ''' number, into the data sheet; the missing-value marker -1.7E+308 leaves the cell empty. The
    ''' reverse of ApplyRowValues.
    ''' </summary>
    Public Sub WriteRowValues(ByVal row As Integer, ByVal count As Integer, ByRef values() As ValueModule.ValueType, ByRef rowData() As Object)
        For index As Integer = 1 To count
            Dim varNo As Integer = values(index).VarNo
            If varNo > 0 Then
                Dim value As Object = rowData(varNo)
                If IsNumeric(value) AndAlso Not TypeOf value Is String AndAlso CDbl(value) = -1.7E+308 Then value = Nothing
                SetCellValue(value, row, varNo)
            End If
        Next index
    End Sub

End Module
End Namespace
