Namespace Charting
Partial Module RankStatistics

    ''' <summary>
    ''' The position (1..count) of value among values(row, 1..count), or 0 when it is not there.
    ''' Values of a date column compare as dates, two numbers compare as numbers, and anything else
    ''' compares as text.
    ''' </summary>
    Public Function FindValueIndex(ByVal value As Object, ByVal count As Integer, ByVal row As Integer, ByVal dataType As Integer, ByRef values(,) As Object) As Integer
        Dim i As Integer
        Dim item As Object
        For i = 1 To count
            item = values(row, i)
            If dataType = ValueModule.DataKind.Date2 AndAlso IsDate(value) AndAlso IsDate(item) Then
                If CDate(value) = CDate(item) Then Return i
            ElseIf IsNumeric(value) AndAlso IsNumeric(item) Then
                If CDbl(value) = CDbl(item) Then Return i
            ElseIf CStr(If(IsDBNull(value), "", value)) = CStr(If(IsDBNull(item), "", item)) Then
                Return i
            End If
        Next i
        Return 0
    End Function

End Module
End Namespace
