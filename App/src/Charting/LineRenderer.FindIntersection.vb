Namespace Charting
Partial Module LineRenderer
    ''' <summary>
    ''' True when the segment (x1, y1)-(x2, y2) meets the edge (ex1, ey1)-(ex2, ey2); the meeting point is then
    ''' put in point. Parallel segments do not meet.
    ''' </summary>
    Friend Function FindIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal ex1 As Double, ByVal ey1 As Double, ByVal ex2 As Double, ByVal ey2 As Double, ByRef point As PointF) As Boolean
        Dim dx As Double = x2 - x1, dy As Double = y2 - y1
        Dim ex As Double = ex2 - ex1, ey As Double = ey2 - ey1
        Dim denominator As Double = dx * ey - dy * ex
        If denominator = 0 Then Return False
        ' t runs along the segment and u along the edge; both must lie in 0..1.
        Dim t As Double = ((ex1 - x1) * ey - (ey1 - y1) * ex) / denominator
        Dim u As Double = ((ex1 - x1) * dy - (ey1 - y1) * dx) / denominator
        If t < 0 Or t > 1 Or u < 0 Or u > 1 Then Return False
        point = New PointF(CSng(x1 + t * dx), CSng(y1 + t * dy))
        Return True
    End Function
End Module
End Namespace
