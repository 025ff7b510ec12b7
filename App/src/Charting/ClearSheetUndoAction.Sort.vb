Imports FarPoint.Win.Spread

Namespace Charting
Partial Friend NotInheritable Class ClearSheetUndoAction

    ''' <summary>
    ''' Sorts the filled rows of the data sheet by the sort variables 1 to 3 (0 means none), each
    ''' ascending or descending. Numbers sort before text, empty cells last; equal rows keep their order.
    ''' </summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim sheet As SheetView = AppContext.ChartFormFactory.ActiveForm().DataSheet
        Dim rowCount As Integer = sheet.NonEmptyRowCount
        Dim colCount As Integer = sheet.NonEmptyColumnCount
        If rowCount < 2 Then Exit Sub
        Dim values(rowCount - 1)() As Object
        For r As Integer = 0 To rowCount - 1
            values(r) = New Object(colCount - 1) {}
            For c As Integer = 0 To colCount - 1
                values(r)(c) = sheet.GetValue(r, c)
            Next c
        Next r
        Dim order As New List(Of Integer)
        For r As Integer = 0 To rowCount - 1
            order.Add(r)
        Next r
        Dim sorted As List(Of Integer) = order
        Dim comparison As Comparison(Of Integer) =
            Function(a As Integer, b As Integer) As Integer
                For k As Integer = 1 To UBound(sortColumns)
                    Dim col As Integer = sortColumns(k) - 1
                    If col < 0 OrElse col >= colCount Then Continue For
                    Dim result As Integer = CompareCells(values(a)(col), values(b)(col))
                    If result <> 0 Then Return If(sortAscending(k), result, -result)
                Next k
                Return a.CompareTo(b)
            End Function
        sorted.Sort(comparison)
        For r As Integer = 0 To rowCount - 1
            For c As Integer = 0 To colCount - 1
                sheet.SetValue(r, c, values(sorted(r))(c))
            Next c
        Next r
    End Sub

    ' Numbers before text, text without case, empty cells after both.
    Private Shared Function CompareCells(ByVal x As Object, ByVal y As Object) As Integer
        Dim xEmpty As Boolean = x Is Nothing OrElse CStr(x) = ""
        Dim yEmpty As Boolean = y Is Nothing OrElse CStr(y) = ""
        If xEmpty OrElse yEmpty Then Return xEmpty.CompareTo(yEmpty)
        Dim xNum As Boolean = IsNumeric(x), yNum As Boolean = IsNumeric(y)
        If xNum AndAlso yNum Then Return CDbl(x).CompareTo(CDbl(y))
        If xNum <> yNum Then Return If(xNum, -1, 1)
        Return String.Compare(CStr(x), CStr(y), StringComparison.OrdinalIgnoreCase)
    End Function

End Class
End Namespace
