Namespace Charting
Partial Module RankUtilities
    ''' <summary>
    ''' Ranks of values(1..N) in the order OrderObjectValues sorts them: Ranks(i) is the position of
    ''' values(i) in that order (values "b", "a", "c" give 2, 1, 3). The values are not moved.
    ''' </summary>
    Public Sub RankValues(ByVal N As Integer, ByVal values() As Object, ByRef Ranks() As Long)
        Dim order() As Integer
        OrderObjectValues(1, N, CType(values.Clone(), Object()), order)
        ReDim Ranks(N)
        For K As Integer = 1 To N
            Ranks(order(K)) = K
        Next K
    End Sub
End Module
End Namespace
