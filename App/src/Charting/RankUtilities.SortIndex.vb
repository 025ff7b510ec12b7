Namespace Charting
Partial Module RankUtilities
    ''' <summary>SortIndices2 for Single values: Index(1..N) lists the positions of v(1..N) in ascending order.</summary>
    Public Sub SortIndex(ByVal N As Integer, ByVal v() As Single, ByRef Index() As Integer)
        Dim values(N) As Double
        For I As Integer = 1 To N
            values(I) = v(I)
        Next I
        SortIndices2(N, values, Index)
    End Sub
End Module
End Namespace
