Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' Writes a title or axis label that runs across the page (side 2 top, 3 bottom) with its top at
    ''' y = location, aligned as its layout says within the axis span left..right, or within the whole
    ''' page plotLeft..plotRight when it is wider than the axis span.
    ''' </summary>
    Public Sub PlaceTitle(ByVal left As Integer, ByVal right As Integer, ByVal plotLeft As Integer, ByVal plotRight As Integer, ByVal location As Integer, ByVal side As Integer, ByVal textLine As ChartStructures.TextLineStructure, ByRef g As Graphics)
        Dim width, height As Single
        If String.IsNullOrEmpty(textLine.Text) Then Exit Sub
        TextMeasurer.MeasureText(textLine, width, height, g)
        If width > right - left Then
            left = plotLeft
            right = plotRight
        End If
        AxisRangeCalculator.DrawText(textLine, right - left, height, left, location, 1, g)
    End Sub

    ''' <summary>
    ''' Writes a title or axis label that stands beside the page (side 0 left, reading upwards; 1
    ''' right, reading downwards), its left at x = location, centered between top and bottom.
    ''' </summary>
    Public Sub DrawTitle(ByVal location As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal side As Integer, ByVal textLine As ChartStructures.TextLineStructure, ByRef g As Graphics)
        Dim width, height As Single
        If String.IsNullOrEmpty(textLine.Text) Then Exit Sub
        TextMeasurer.MeasureText(textLine, width, height, g)
        Dim turned As ChartStructures.TextLineStructure = textLine
        ReDim turned.Rotation(Math.Max(0, turned.LayType))
        turned.Rotation(turned.LayType) = If(side = 1, -90, 90)
        AxisRangeCalculator.DrawText(turned, width, height, location + height / 2, CSng((top + bottom) / 2), 4, g)
    End Sub

End Module
End Namespace
