Namespace Charting
''' <summary>
''' Placing chart items: from axis values to pixels through the axis's slope and intercept.
''' </summary>
Partial Module AxisGeometry

    ''' <summary>
    ''' The pixel of a value on the axis scale: value * slope + intercept. Every caller passes the value in
    ''' both of the first two places.
    ''' </summary>
    Public Function ToPixel(ByVal value As Double, ByVal sameValue As Double, ByVal intercept As Double, ByVal slope As Double) As Double
        Return value * slope + intercept
    End Function


    ''' <summary>
    ''' Sets a plot point from its position along the category (x) and value (y) axes, swapped on rotated
    ''' (inverted) charts, and widens bounds to hold it (bounds still all zero count as empty).
    ''' </summary>
    Public Sub SetPoint(ByRef point As Point, ByVal inverted As Boolean, ByVal x As Integer, ByVal y As Integer, ByRef bounds As ChartStructures.XYMinMaxType)
        If inverted Then
            point = New Point(y, x)
        Else
            point = New Point(x, y)
        End If
        If bounds.XMin = 0 And bounds.XMax = 0 And bounds.YMin = 0 And bounds.YMax = 0 Then
            bounds.XMin = point.X : bounds.XMax = point.X : bounds.YMin = point.Y : bounds.YMax = point.Y
        Else
            bounds.XMin = Math.Min(bounds.XMin, point.X) : bounds.XMax = Math.Max(bounds.XMax, point.X)
            bounds.YMin = Math.Min(bounds.YMin, point.Y) : bounds.YMax = Math.Max(bounds.YMax, point.Y)
        End If
    End Sub
End Module
End Namespace
