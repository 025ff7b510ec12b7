Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Clips the segment (x1, y1)-(x2, y2) to the box left..right, top..bottom. result is 0 when the segment lies
    ''' inside, 1 when one end was moved to the box's edge, 2 when both were, and -1 when nothing of it is inside;
    ''' the clipped ends are put in cx1, cy1, cx2, cy2.
    ''' </summary>
    Public Sub ClipSegmentToBounds(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByRef result As Integer, ByRef cx1 As Integer, ByRef cy1 As Integer, ByRef cx2 As Integer, ByRef cy2 As Integer)
        Dim tStart As Double = 0, tEnd As Double = 1
        Dim dx As Double = x2 - x1, dy As Double = y2 - y1
        ' Each edge limits the part of the segment, t from 0 to 1, that lies on its inner side.
        Dim p() As Double = {-dx, dx, -dy, dy}
        Dim q() As Double = {x1 - left, right - x1, y1 - top, bottom - y1}
        For k As Integer = 0 To 3
            If p(k) = 0 Then
                If q(k) < 0 Then
                    result = -1
                    Exit Sub
                End If
            Else
                Dim t As Double = q(k) / p(k)
                If p(k) < 0 Then
                    If t > tStart Then tStart = t
                Else
                    If t < tEnd Then tEnd = t
                End If
            End If
        Next
        If tStart > tEnd Then
            result = -1
            Exit Sub
        End If
        cx1 = CInt(x1 + tStart * dx) : cy1 = CInt(y1 + tStart * dy)
        cx2 = CInt(x1 + tEnd * dx) : cy2 = CInt(y1 + tEnd * dy)
        result = If(tStart > 0, 1, 0) + If(tEnd < 1, 1, 0)
    End Sub
End Module
End Namespace
