Namespace Charting
Partial Module RankStatistics

    ''' <summary>
    ''' The cell of a table of factorCount factors for the levels current(1..factorCount), a level
    ''' of 0 marking a factor that is not in the term: current(1) plus current(i)·weights(i) for
    ''' the others, weights(i) being the product of (levels + 1) of the factors before i. Levels
    ''' 2 and 3 give weight 3 for factor 2, so levels (2, 1) are cell 2 + 3 = 5.
    ''' </summary>
    Public Sub GetCellIndex(ByVal factorCount As Integer, ByRef current() As Integer, ByRef weights() As Integer, ByRef cell As Integer)
        Dim i As Integer
        cell = current(1)
        For i = 2 To factorCount
            cell += current(i) * weights(i)
        Next i
    End Sub

    ''' <summary>
    ''' Steps the levels of the factors in the term (flags(i) nonzero) to the next combination,
    ''' the first factor fastest: its level rises by one, and past levels(i) it returns to 1 and
    ''' the next factor of the term rises. After the last combination all return to 1.
    ''' </summary>
    Public Sub NextLevel(ByVal factorCount As Integer, ByRef levels() As Integer, ByRef current() As Integer, ByRef flags() As Integer)
        Dim i As Integer
        For i = 1 To factorCount
            If flags(i) <> 0 Then
                current(i) += 1
                If current(i) <= levels(i) Then Exit Sub
                current(i) = 1
            End If
        Next i
    End Sub

End Module
End Namespace
