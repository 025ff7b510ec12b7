Namespace Charting
Partial Module ChartSymbolHelper

    ''' <summary>
    ''' Places the label of pie slice group and its connecting line. The pie is centred on (centerX,
    ''' centerY), the pixels of the point (50, 50), and fills the 0 to 100 square of its axes, so its
    ''' radius is half the smaller side of that square. The slice runs from startAngle through
    ''' sweepAngle degrees (clockwise, as Graphics.FillPie takes them). The line starts on the slice's
    ''' edge in the middle of its arc and ends extraRadius pixels further out; the label box
    ''' (textWidth by textHeight, its top left returned in labelX, labelY) lies beyond that end: with a
    ''' rotation type other than 0 the text is turned to the slice, so the box is centred on the ray;
    ''' else the box touches the end with its side that faces the pie.
    ''' </summary>
    Friend Sub PlacePieLabel(ByVal pie As ChartStructures.PieChartType, ByVal group As Integer, ByVal centerX As Single, ByVal centerY As Single,
                             ByVal startAngle As Single, ByVal sweepAngle As Single, ByRef g As Graphics,
                             ByRef labelX As Integer, ByRef labelY As Integer, ByVal textWidth As Single, ByVal textHeight As Single,
                             ByVal extraRadius As Integer, ByVal rotationType As Integer,
                             ByRef lineStartX As Single, ByRef lineStartY As Single, ByRef lineEndX As Single, ByRef lineEndY As Single,
                             ByVal lineStartType As BRAVATRO.Enums._LineStartType)
        Dim width As Double = Math.Abs(AxisGeometry.ToPixel(100, 100, pie.Axis(2).Intercept, pie.Axis(2).Slope) - AxisGeometry.ToPixel(0, 0, pie.Axis(2).Intercept, pie.Axis(2).Slope))
        Dim height As Double = Math.Abs(AxisGeometry.ToPixel(100, 100, pie.Axis(0).Intercept, pie.Axis(0).Slope) - AxisGeometry.ToPixel(0, 0, pie.Axis(0).Intercept, pie.Axis(0).Slope))
        Dim radius As Double = Math.Min(width, height) / 2
        Dim middle As Double = (startAngle + sweepAngle / 2) * Math.PI / 180
        Dim ux As Double = Math.Cos(middle)
        Dim uy As Double = Math.Sin(middle)
        Dim boxX As Double
        Dim boxY As Double

        lineStartX = CSng(centerX + radius * ux)
        lineStartY = CSng(centerY + radius * uy)
        lineEndX = CSng(centerX + (radius + extraRadius) * ux)
        lineEndY = CSng(centerY + (radius + extraRadius) * uy)

        If rotationType <> 0 Then
            boxX = lineEndX + ux * textWidth / 2
            boxY = lineEndY + uy * textWidth / 2
        Else
            boxX = lineEndX + ux * textWidth / 2
            boxY = lineEndY + uy * textHeight / 2
        End If
        labelX = CInt(boxX - textWidth / 2)
        labelY = CInt(boxY - textHeight / 2)
    End Sub

End Module
End Namespace
