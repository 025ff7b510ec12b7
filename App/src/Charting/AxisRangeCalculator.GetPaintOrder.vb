Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' The paint list of a plot kind: the item code painted at each place of the list that a plot's
    ''' PaintListBoxOrder orders, places 0 to count. For the scatter plot (kind 1) each place is its own
    ''' item code, 0 (titles) to 51.
    ''' </summary>
    Public Sub GetPaintOrder(ByVal plotKind As Integer, ByRef count As Integer, ByRef order() As Integer)
        Dim i As Integer
        count = 51
        ReDim order(count)
        For i = 0 To count
            order(i) = i
        Next i
    End Sub

End Module
End Namespace
