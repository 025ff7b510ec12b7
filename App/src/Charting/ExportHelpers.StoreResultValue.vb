Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Stores one result of a procedure in the data sheet: result kind kind (1, 2 ...) has
    ''' counts(kind) storage columns, positions(kind, item) is the sheet column of its item-th
    ''' value. The value goes into row row of that column; an item beyond the count or without a
    ''' column is not stored.
    ''' </summary>
    Public Sub StoreResultValue(ByVal value As Double, ByVal kind As Integer, ByVal item As Integer, ByVal row As Integer, _
                                ByRef counts() As Integer, ByRef positions(,) As Integer)
        If item > counts(kind) Then Exit Sub
        If positions(kind, item) <= 0 Then Exit Sub
        SetCellValue(value, row, positions(kind, item))
    End Sub

End Module
End Namespace
