Namespace Charting
Partial Module RosePlotRenderer

    ''' <summary>
    ''' Pixels per axis unit of the rose: the axes run 0 to 100 across the data area, the rose stands at
    ''' (50, 50), and its radii are in axis units of the shorter side.
    ''' </summary>
    Public Function GetPlotScale(ByVal dataWidth As Integer, ByVal dataHeight As Integer) As Single
        Return CSng(Math.Min(dataWidth, dataHeight) / 100.0)
    End Function

    ''' <summary>Folds an angle into 0 to 360 degrees (360 becomes 0, -30 becomes 330).</summary>
    Public Sub NormalizeAngle(ByRef angle As Single)
        angle = angle Mod 360.0F
        If angle < 0 Then angle += 360.0F
    End Sub

    ''' <summary>
    ''' The value a reference circle label shows for an angle of a numeric data type: the angle in
    ''' degrees (the named types 3, 5 and 6 are labelled by GetCompassLabel).
    ''' </summary>
    Public Function ConvertAngle(ByVal dataType As Integer, ByVal angle As Single) As Single
        Return angle
    End Function

    ''' <summary>The layer drawn at each place of the rose's layer order: place k draws layer k (0 titles to 15 minor ticks).</summary>
    Public Sub BuildDrawOrder(ByRef count As Integer, ByRef order() As Integer)
        count = 15
        ReDim order(count)
        For k As Integer = 0 To count
            order(k) = k
        Next k
    End Sub

    ''' <summary>
    ''' The outline of a histogram bar of the rose: the ring sector between baseRadius and radius from
    ''' startAngle over sweepAngle (degrees clockwise from the right, as GDI+ pies run), outer arc first.
    ''' </summary>
    Public Sub BuildHistogramPolygon(ByVal startAngle As Single, ByVal sweepAngle As Single, ByVal radius As Single, ByVal baseRadius As Single, ByVal centerX As Single, ByVal centerY As Single, ByRef points() As PointF)
        Dim steps As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Abs(sweepAngle) / 2.0)))
        ReDim points(2 * steps + 1)
        For k As Integer = 0 To steps
            Dim a As Double = (startAngle + sweepAngle * k / steps) * Math.PI / 180.0
            points(k) = New PointF(CSng(centerX + radius * Math.Cos(a)), CSng(centerY + radius * Math.Sin(a)))
            Dim b As Double = (startAngle + sweepAngle * (steps - k) / steps) * Math.PI / 180.0
            points(steps + 1 + k) = New PointF(CSng(centerX + baseRadius * Math.Cos(b)), CSng(centerY + baseRadius * Math.Sin(b)))
        Next k
    End Sub

    ' ---- The layers of RenderRosePlot that stand around the rose's center, (50, 50) in axis units.

    Private Sub RoseCenter(ByVal plot As ChartStructures.RosePlotType, ByRef centerX As Single, ByRef centerY As Single)
        centerX = AxisGeometry.ToPixel(50.0F, 50.0F, plot.Axis(2).Intercept, plot.Axis(2).Slope)
        centerY = AxisGeometry.ToPixel(50.0F, 50.0F, plot.Axis(0).Intercept, plot.Axis(0).Slope)
    End Sub

    Public Sub DrawReferenceCircleLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawReferenceCircle(plot, centerX, centerY, canvas)
    End Sub

    Public Sub DrawMajorTickmarksLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawMajorTickmarks(plot, centerX, centerY, canvas)
    End Sub

    Public Sub DrawMinorTickmarksLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawMinorTickmarks(plot, centerX, centerY, canvas)
    End Sub

    Public Sub DrawReferenceCircleLabelsLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawReferenceCircleLabels(plot, centerX, centerY, canvas)
    End Sub

    Public Sub DrawMagnitudeCirclesLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawMagnitudeCircles(plot, centerX, centerY, canvas)
    End Sub

    Public Sub DrawRadialAxesLayer(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim centerX, centerY As Single
        RoseCenter(plot, centerX, centerY)
        DrawRadialAxes(plot, centerX, centerY, canvas)
    End Sub

End Module
End Namespace
