Namespace Charting
Partial Module HeuristicSearch

    ''' <summary>
    ''' Roulette pick: the first index i in 1..count whose cumulative probability cumulative(i)
    ''' reaches draw (cumulative(0) is the base 0). A draw beyond the last entry gives count.
    ''' </summary>
    Public Function SelectIndex(ByVal draw As Double, ByVal count As Integer, ByRef cumulative() As Double) As Integer
        Dim i As Integer
        For i = 1 To count
            If draw <= cumulative(i) Then Return i
        Next i
        Return count
    End Function

End Module
End Namespace
