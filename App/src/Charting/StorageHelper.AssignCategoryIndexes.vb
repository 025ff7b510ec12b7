Namespace Charting
Partial Module StorageHelper

    ''' <summary>
    ''' The order of the category values (sortIndex: the value at each sorted position; rankIndex:
    ''' the sorted position of each value) and the reference category: without a reference given
    ''' (refFlag 0) it is the last value in that order.
    ''' </summary>
    Public Sub AssignCategoryIndexes(ByRef count As Integer, ByRef values() As Object, ByRef refFlag As Integer, ByRef reference As Object, ByRef sortIndex() As Integer, ByRef rankIndex() As Integer)
        RankUtilities.OrderObjectValues(1, count, values, sortIndex)
        ReDim rankIndex(count)
        For position As Integer = 1 To count
            rankIndex(sortIndex(position)) = position
        Next position
        If refFlag <> 1 AndAlso count > 0 Then reference = values(sortIndex(count))
    End Sub

End Module
End Namespace
