Namespace Charting
Partial Module RankUtilities
    ''' <summary>Puts v(1..N) in ascending text order (slot 0 is not used), so equal texts end up side by side.</summary>
    Public Sub Resize(ByVal N As Integer, ByRef v() As String)
        If v Is Nothing OrElse N < 2 Then Exit Sub
        System.Array.Sort(v, 1, N, System.StringComparer.Ordinal)
    End Sub
End Module
End Namespace
