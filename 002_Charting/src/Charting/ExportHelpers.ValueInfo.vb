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
