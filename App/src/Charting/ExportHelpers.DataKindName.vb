Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The name a data kind is shown under (the texts of the data type dialog's choices), from the
    ''' kind or the number the variable sheet stores for it; "" for a kind without a name.
    ''' </summary>
    Public Function DataKindName(ByVal kind As Object) As String
        If kind Is Nothing OrElse Not IsNumeric(kind) Then Return ""
        Select Case CType(CInt(kind), ValueModule.DataKind)
            Case ValueModule.DataKind.Ascending2
                Return StringTable2.GetText(170516)
            Case ValueModule.DataKind.Text2
                Return StringTable2.GetText(45174)
            Case ValueModule.DataKind.Date2
                Return StringTable2.GetText(170337)
        End Select
        Return ""
    End Function

End Module
End Namespace
