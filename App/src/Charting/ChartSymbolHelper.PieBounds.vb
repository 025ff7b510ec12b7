Namespace Charting
Partial Module ChartSymbolHelper
    ''' <summary>
    ''' The bounds of a pie slice of the circle in the square at (left, top) of the diameter, from
    ''' startAngle over sweepAngle (degrees clockwise from the right, as GDI+ pies run): the center, the
    ''' two ends of the arc and every quarter point the arc passes.
    ''' </summary>
    Private Function PieSliceBounds(ByVal left As Single, ByVal top As Single, ByVal diameter As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As RectangleF
        Dim r As Single = diameter / 2.0F
        Dim cx As Single = left + r, cy As Single = top + r
        Dim x0 As Single = cx, x1 As Single = cx, y0 As Single = cy, y1 As Single = cy
        Dim a0 As Single = Math.Min(startAngle, startAngle + sweepAngle)
        Dim a1 As Single = Math.Max(startAngle, startAngle + sweepAngle)
        Dim angles As New List(Of Double) From {a0, a1}
        For q As Double = Math.Ceiling(a0 / 90.0) * 90.0 To a1 Step 90.0
            angles.Add(q)
        Next q
        For Each a As Double In angles
            Dim x As Single = CSng(cx + r * Math.Cos(a * Math.PI / 180.0))
            Dim y As Single = CSng(cy + r * Math.Sin(a * Math.PI / 180.0))
            x0 = Math.Min(x0, x) : x1 = Math.Max(x1, x) : y0 = Math.Min(y0, y) : y1 = Math.Max(y1, y)
        Next a
        Return RectangleF.FromLTRB(x0, y0, x1, y1)
    End Function

    Public Function PieBoundsLeft(ByVal left As Single, ByVal top As Single, ByVal diameter As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As Single
        Return PieSliceBounds(left, top, diameter, startAngle, sweepAngle).Left
    End Function

    Public Function PieBoundsRight(ByVal left As Single, ByVal top As Single, ByVal diameter As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As Single
        Return PieSliceBounds(left, top, diameter, startAngle, sweepAngle).Right
    End Function

    Public Function PieBoundsTop(ByVal left As Single, ByVal top As Single, ByVal diameter As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As Single
        Return PieSliceBounds(left, top, diameter, startAngle, sweepAngle).Top
    End Function

    Public Function PieBoundsBottom(ByVal left As Single, ByVal top As Single, ByVal diameter As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As Single
        Return PieSliceBounds(left, top, diameter, startAngle, sweepAngle).Bottom
    End Function
End Module
End Namespace
