' Draws bracket-shaped bars, three-sided brackets, lengthened straight lines and regression lines
' onto a System.Drawing.Graphics canvas. The shape routines share one sequence: build a bounding
' box, call DrawStyledLine to get a pen from the line's style, restore the saved width, turn on
' antialiasing, compute four corner points, draw them with DrawPolyline or DrawMetaPolyline, and
' dispose the pen. The regression routines work in data units instead. They evaluate the line at
' the x axis limits, clip both ends to the y axis range, map the result to pixels through the
' plot's Meta slope and intercept, and pass it to DrawPlotLine with the style chosen by lineKind.
Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Draws a three-segment bar: a leg at x1 from leftY to topY, a crossbar along topY to x2, and
    ''' a leg at x2 from topY to rightY. When swapAxes is True, each point's two coordinates are
    ''' exchanged, so the same shape lies sideways.
    ''' </summary>
    Friend Sub DrawBar(ByVal swapAxes As Boolean, ByVal x1 As Integer, ByVal x2 As Integer, ByVal topY As Integer, ByVal leftY As Integer, ByVal rightY As Integer, ByRef line As ChartStructures.LineStructure, ByRef canvas As System.Drawing.Graphics) 'UP, RIGHT, and DOWN NON-ZERO
        Dim height As Integer, box As ChartStructures.LinePointsStructure, left As Integer, top As Integer, linePen As System.Drawing.Pen = Nothing, length As Integer


        ' The height passed through MathHelper.Larger comes from the two leg lengths measured from
        ' topY, so the box covers the longer leg.
        height = MathHelper.Larger(Math.Abs(leftY - topY), Math.Abs(rightY - topY)) 'arrow height
        length = Math.Abs(x2 - x1) 'length
        left = MathHelper.GetMinimum(x1, x2) 'get x position according to increment
        ' Left and top fix one corner of the box. The opposite corner is (left + length, top +
        ' height).
        top = MathHelper.GetMinimum(topY, leftY, rightY) 'get y position according to increment

        'begin BOX
        box.BX1 = left
        box.BY1 = top
        box.BX2 = left + length
        box.BY2 = top + height
        ' The X/Y fields repeat the BX/BY bounds, so both sets describe the same rectangle when
        ' the box reaches DrawStyledLine.
        box.X1 = box.BX1
        box.X2 = box.BX2
        box.Y1 = box.BY1
        box.Y2 = box.BY2
        ' A zero or negative width returns before any pen exists, so nothing is drawn and there is
        ' no pen to dispose.
        If line.Style.Width <= 0 Then Exit Sub
        'draw arrow
        Dim halfWidth As Single, savedWidth As Integer
        ' The width is saved before DrawStyledLine and written back after it. Whatever that call
        ' does to line.Style.Width, the caller's ByRef line keeps its original width.
        savedWidth = line.Style.Width
        ' linePen is Nothing up to here. DrawPolyline and the Dispose at the end both rely on this
        ' call having supplied a pen.
        DrawStyledLine(5, line, box, linePen)
        If line.Style.EndArrow = 0 And line.Style.BeginArrow = 0 Then
            halfWidth = line.Style.Width / 2
        Else
            halfWidth = 0
        End If

        ' Antialiasing is set on the caller's canvas and is still on after this method returns.
        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        line.Style.Width = savedWidth
        Dim sX1 As Single = x1, sX2 As Single = x2, sTopY As Single = topY, sLeft As Single = leftY, sRight As Single = rightY, pathA() As Point, pathB() As Point, pt1 As Point, pt2 As Point, pt3 As Point, pt4 As Point, corners() As Point
        ' Example: x1 = 10, x2 = 50, topY = 20, leftY = 60, rightY = 40 gives corners (10, 60),
        ' (10, 20), (50, 20), (50, 40). With swapAxes True the corners become (60, 10), (20, 10),
        ' (20, 50), (40, 50).
        If swapAxes = False Then
            ReDim corners(3)
            corners(0) = New Point(sX1, sLeft)
            corners(1) = New Point(sX1, sTopY)
            corners(2) = New Point(sX2, sTopY)
            corners(3) = New Point(sX2, sRight)
            pathA = corners
            DrawPolyline(3, pathA, linePen, canvas)
        Else
            ReDim corners(3)
            corners(0) = New Point(sLeft, sX1)
            corners(1) = New Point(sTopY, sX1)
            corners(2) = New Point(sTopY, sX2)
            corners(3) = New Point(sRight, sX2)
            pathB = corners
            DrawPolyline(3, pathB, linePen, canvas)
        End If
        ' The pen supplied by DrawStyledLine is released here after the single polyline is drawn.
        linePen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a three-sided bracket inside the box spanned by the two points, open on the side
    ''' chosen by direction. 0 is open toward larger x, 1 toward smaller x, 2 toward larger y and 3
    ''' toward smaller y. Any other value draws nothing, though the pen is still created and
    ''' disposed.
    ''' </summary>
    Friend Sub DrawBracket(ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal direction As Integer, ByRef line As ChartStructures.LineStructure, ByRef canvas As System.Drawing.Graphics) 'LEFT, RIGHT, and UP NON-ZERO
        Dim box As ChartStructures.LinePointsStructure, height As Integer, left As Integer, top As Integer, linePen As System.Drawing.Pen = Nothing

        height = Math.Abs(y2 - y1) 'arrow height
        Dim length As Integer = Math.Abs(x2 - x1) 'length
        left = MathHelper.GetMinimum(x1, x2) 'get x position according to increment
        top = MathHelper.GetMinimum(y1, y2) 'get y position according to increment


        ' These Single copies hold the box edges; sRight and sBottom are the far corner. For
        ' example, x1 = 30, x2 = 10, y1 = 5, y2 = 25 gives length 20 and height 20, so with left =
        ' 10 and top = 5 the edges are 10, 30, 5 and 25.
        Dim sLeft As Single = CType(left, Single), sRight As Single = CType(left + length, Single), sBottom As Single = CType(top + height, Single), sTopY As Single = CType(top, Single)
        'begin BOX
        box.BX1 = left
        box.BY1 = top
        box.BX2 = left + length
        box.BY2 = top + height
        box.X1 = box.BX1
        box.X2 = box.BX2
        box.Y1 = box.BY1
        box.Y2 = box.BY2
        ' As in DrawBar, a zero or negative width ends the call before a pen is made.
        If line.Style.Width <= 0 Then
            Exit Sub
        End If
        'draw arrow
        Dim halfWidth As Single, savedWidth As Integer
        savedWidth = line.Style.Width
        ' The pen used by every case below comes from this call; linePen stays Nothing until then.
        DrawStyledLine(5, line, box, linePen)
        If line.Style.EndArrow = 0 And line.Style.BeginArrow = 0 Then
            halfWidth = line.Style.Width / 2
        Else : halfWidth = 0
        End If

        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Writing the saved width back keeps the caller's line width unchanged after
        ' DrawStyledLine.
        line.Style.Width = savedWidth
        Dim pathA() As Point, pathB() As Point, pathC() As Point, pathD() As Point, pt1 As Point, pt2 As Point, pt3 As Point, pt4 As Point, corners() As Point
        Select Case direction
            Case 2
                ' Brackets that open up or down need a non-zero height. When y1 = y2 this case
                ' draws nothing but still reaches the pen disposal.
                If sBottom <> sTopY Then
                    ReDim corners(3)
                    ' The path goes from (left, bottom) to top, across to right, and back to
                    ' bottom, which leaves the larger-y side open.
                    corners(0) = New Point(sLeft, sBottom)
                    corners(1) = New Point(sLeft, sTopY)
                    corners(2) = New Point(sRight, sTopY)
                    corners(3) = New Point(sRight, sBottom)
                    pathA = corners
                    DrawPolyline(3, pathA, linePen, canvas)
                End If
            Case 1
                ' Brackets that open sideways need a non-zero width. When x1 = x2 this case draws
                ' nothing.
                If sLeft <> sRight Then
                    ReDim corners(3)
                    ' The path traces the bottom, right and top edges, which leaves the left side
                    ' open.
                    corners(0) = New Point(sLeft, sBottom)
                    corners(1) = New Point(sRight, sBottom)
                    corners(2) = New Point(sRight, sTopY)
                    corners(3) = New Point(sLeft, sTopY)
                    pathB = corners
                    DrawPolyline(3, pathB, linePen, canvas)
                End If
            Case 0
                If sLeft <> sRight Then
                    ReDim corners(3)
                    ' The path traces the bottom, left and top edges, which leaves the right side
                    ' open.
                    corners(0) = New Point(sRight, sBottom)
                    corners(1) = New Point(sLeft, sBottom)
                    corners(2) = New Point(sLeft, sTopY)
                    corners(3) = New Point(sRight, sTopY)
                    pathC = corners
                    DrawPolyline(3, pathC, linePen, canvas)
                End If
            Case 3
                If sBottom <> sTopY Then
                    ReDim corners(3)
                    ' The path traces the left, bottom and right edges, which leaves the top side
                    ' open.
                    corners(0) = New Point(sLeft, sTopY)
                    corners(1) = New Point(sLeft, sBottom)
                    corners(2) = New Point(sRight, sBottom)
                    corners(3) = New Point(sRight, sTopY)
                    pathD = corners
                    DrawPolyline(3, pathD, linePen, canvas)
                End If
        End Select
        ' The pen is disposed whichever case ran, including when no case matched or a zero-extent
        ' guard skipped drawing.
        linePen.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the same four-corner paths as DrawBracket for each direction value, with the same
    ''' zero-extent guards. The paths go to DrawMetaPolyline together with meta, which is passed
    ''' ByRef through to that call.
    ''' </summary>
    Friend Sub DrawMetaBracket(ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal direction As Integer, ByRef line As ChartStructures.LineStructure, ByRef meta As ChartStructures.MetaType, ByRef canvas As System.Drawing.Graphics)
        Dim box As ChartStructures.LinePointsStructure, height As Integer, left As Integer, top As Integer, linePen As System.Drawing.Pen = Nothing
        height = Math.Abs(y2 - y1) 'arrow height
        Dim length As Integer = Math.Abs(x2 - x1) 'length
        left = MathHelper.GetMinimum(x1, x2) 'get x position according to increment
        top = MathHelper.GetMinimum(y1, y2) 'get y position according to increment

        Dim sLeft As Single, sRight As Single, sBottom As Single, sTopY As Single
        sLeft = left
        sRight = left + length
        sBottom = top + height
        sTopY = top
        'begin BOX
        box.BX1 = left
        box.BY1 = top
        box.BX2 = left + length
        box.BY2 = top + height
        box.X1 = box.BX1
        box.X2 = box.BX2
        box.Y1 = box.BY1
        box.Y2 = box.BY2
        ' A zero or negative width returns before DrawStyledLine, so nothing reaches
        ' DrawMetaPolyline.
        If line.Style.Width <= 0 Then
            Exit Sub
        End If
        'draw arrow
        Dim halfWidth As Single, savedWidth As Integer
        savedWidth = line.Style.Width
        ' As in DrawBracket, this call must supply linePen before any path is drawn and before the
        ' disposal at the end.
        DrawStyledLine(5, line, box, linePen)
        If line.Style.EndArrow = 0 And line.Style.BeginArrow = 0 Then
            halfWidth = line.Style.Width / 2
        Else : halfWidth = 0
        End If

        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        line.Style.Width = savedWidth
        Dim pathA() As Point, pathB() As Point, pathC() As Point, pathD() As Point, pt1 As Point, pt2 As Point, pt3 As Point, pt4 As Point, corners() As Point
        Select Case direction
            Case 2
                ' Cases 2 and 3 need non-zero height, and cases 0 and 1 need non-zero width,
                ' exactly as in DrawBracket.
                If sBottom <> sTopY Then
                    ReDim corners(3)
                    corners(0) = New Point(sLeft, sBottom)
                    corners(1) = New Point(sLeft, sTopY)
                    corners(2) = New Point(sRight, sTopY)
                    corners(3) = New Point(sRight, sBottom)
                    pathA = corners
                    DrawMetaPolyline(3, pathA, linePen, meta, canvas)
                End If
            Case 1
                If sLeft <> sRight Then
                    ReDim corners(3)
                    corners(0) = New Point(sLeft, sBottom)
                    corners(1) = New Point(sRight, sBottom)
                    corners(2) = New Point(sRight, sTopY)
                    corners(3) = New Point(sLeft, sTopY)
                    pathB = corners
                    DrawMetaPolyline(3, pathB, linePen, meta, canvas)
                End If
            Case 0
                If sLeft <> sRight Then
                    ReDim corners(3)
                    corners(0) = New Point(sRight, sBottom)
                    corners(1) = New Point(sLeft, sBottom)
                    corners(2) = New Point(sLeft, sTopY)
                    corners(3) = New Point(sRight, sTopY)
                    pathC = corners
                    DrawMetaPolyline(3, pathC, linePen, meta, canvas)
                End If
            Case 3
                If sBottom <> sTopY Then
                    ReDim corners(3)
                    corners(0) = New Point(sLeft, sTopY)
                    corners(1) = New Point(sLeft, sBottom)
                    corners(2) = New Point(sRight, sBottom)
                    corners(3) = New Point(sRight, sTopY)
                    pathD = corners
                    DrawMetaPolyline(3, pathD, linePen, meta, canvas)
                End If
        End Select
        ' The pen is released on every route through the Select, including when nothing was drawn.
        linePen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one straight line between two points and lengthens it by addEnds only when it is
    ''' exactly vertical or horizontal. Diagonal lines keep their given endpoints. line is taken
    ''' ByVal, so style changes made while drawing stay local.
    ''' </summary>
    Friend Sub DrawExtendedLine(ByVal styleIndex As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal line As ChartStructures.LineStructure, ByVal addEnds As ChartStructures.LineAddEndsType, ByRef canvas As System.Drawing.Graphics) '**************************************EXTENDER**********************************"
        ' A black pen one unit wide is created up front and handed to DrawStyledLine with
        ' styleIndex before it draws. It is disposed on both ways out of the method.
        Dim box As ChartStructures.LinePointsStructure, linePen As New System.Drawing.Pen(System.Drawing.Color.Black, 1), startX As Single, endX As Single, startY As Single, endY As Single
        Dim dx As Single = Math.Abs(x1 - x2), dy As Single = Math.Abs(y1 - y2)
        startX = x1
        endX = x2
        startY = y1
        endY = y2
        ' For a vertical line, start is always the larger-y end, pushed outward by AddToStart, and
        ' end is the smaller-y end, pushed outward by AddToEnd. Example: x1 = x2 = 5, y1 = 10, y2
        ' = 40, AddToStart 3, AddToEnd 2 takes the Else branch and gives startY 43 and endY 8.
        If x1 = x2 Then 'vertical
            If y1 > y2 Then
                startY = y1 + addEnds.AddToStart
                endY = y2 - addEnds.AddToEnd
            Else
                startY = y2 + addEnds.AddToStart
                endY = y1 - addEnds.AddToEnd
            End If

        ElseIf y1 = y2 Then 'horizontal
            ' For a horizontal line, start is always the smaller x, moved down by AddToStart, and
            ' end is the larger x, moved up by AddToEnd. So x1 = 50, x2 = 20 gives startX = 20 -
            ' AddToStart.
            If x1 < x2 Then
                startX = x1 - addEnds.AddToStart
                endX = x2 + addEnds.AddToEnd
            Else
                startX = x2 - addEnds.AddToStart
                endX = x1 + addEnds.AddToEnd
            End If
        End If

        ' Any endpoint pushed below zero cancels the whole line instead of clipping it. For
        ' example, y values 1 and 30 with AddToEnd 2 give endY = -1, so nothing is drawn.
        If startX < 0 Or endX < 0 Or startY < 0 Or endY < 0 Then
            linePen.Dispose()
            Exit Sub
        End If
        'begin BOX
        box.BX1 = startX
        box.BY1 = startY
        box.BX2 = endX
        box.BY2 = endY
        ' Both bound sets get the extended endpoints as given. The box therefore follows the
        ' line's direction and is not reordered into a top-left and bottom-right rectangle.
        box.X1 = startX
        box.X2 = endX
        box.Y1 = startY
        box.Y2 = endY
        'draw line
        DrawStyledLine(styleIndex, line, box, linePen)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The line is drawn with the pen after DrawStyledLine has handled it, using the extended
        ' endpoints.
        canvas.DrawLine(linePen, startX, startY, endX, endY)
        linePen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws y = Intercept + Slope * x across the x axis range, clipped to the y axis range, then
    ''' maps it to pixels. Every lineKind uses regression.Intercept and regression.Slope; lineKind
    ''' only picks the drawing style.
    ''' </summary>
    Friend Sub DrawScatterRegressionLine(ByVal lineKind As Integer, ByVal seriesIndex As Integer, ByVal regression As ChartStructures.RegressionData, ByRef plot As ChartStructures.ScatterPlotType, ByRef canvas As System.Drawing.Graphics)
        Dim x1 As Integer, x2 As Integer
        Dim startX As Double, endX As Double
        ' Axis(2) supplies the x range and Axis(0) the y range, both in data units.
        Dim xMin As Double = plot.Axis(2).Ref.Minimum, xMax As Double = plot.Axis(2).Ref.Maximum, y1 As Integer, y2 As Integer, startY As Double, endY As Double
        Dim yMin As Double = plot.Axis(0).Ref.Minimum, yMax As Double = plot.Axis(0).Ref.Maximum

        ' Both ends are first evaluated at the x axis limits, so before clipping the line spans
        ' the full x range.
        endY = CType(regression.Intercept + regression.Slope * xMax, Double)
        startY = CType(regression.Intercept + regression.Slope * xMin, Double)
        startX = xMin
        endX = xMax
        ' If both ends lie above yMax or both lie below yMin, the line misses the range and is
        ' skipped. A zero slope bypasses this test, so a flat line outside the range is clamped
        ' onto the nearest y limit instead.
        If regression.Slope <> 0 AndAlso ((startY > yMax AndAlso endY > yMax) OrElse (startY < yMin AndAlso endY < yMin)) Then Exit Sub
        ' Each end outside the y range is pulled onto the limit, with x solved from x = (y -
        ' Intercept) / Slope. For example, Intercept 0, Slope 2, x and y ranges 0..10 give endY
        ' 20, which becomes 10 with endX 5.
        If endY > yMax Then
            endY = yMax
            If regression.Slope <> 0 Then
                endX = (endY - regression.Intercept) / regression.Slope
            End If
        End If
        If startY < yMin Then
            startY = yMin
            If regression.Slope <> 0 Then
                startX = (startY - regression.Intercept) / regression.Slope
            End If
        End If
        ' These two checks handle a falling line. Intercept 12, Slope -2 on the same ranges gives
        ' startY 12, clamped to 10 with startX 1, and endY -8, clamped to 0 with endX 6.
        If startY > yMax Then
            startY = yMax
            If regression.Slope <> 0 Then
                startX = (startY - regression.Intercept) / regression.Slope
            End If
        End If
        If endY < yMin Then
            endY = yMin
            If regression.Slope <> 0 Then
                endX = (endY - regression.Intercept) / regression.Slope
            End If
        End If

        'assign values to start/end xy pts
        x1 = CType(startX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        ' Each data coordinate becomes a pixel as value * Meta.Slope + Meta.Intercept, using index
        ' iX for x and iY for y. CType to Integer rounds, so 5 * 40 + 12.6 = 212.6 becomes 213.
        x2 = CType(endX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        y1 = CType(startY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)
        y2 = CType(endY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)

        ' Kinds 0, 1 and 2 pick the RegLine, LinRegXY and OrthReg styles. Other values draw
        ' nothing, and every kind is drawn as a diagonal.
        Select Case lineKind
            Case 0
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RegLine.Line, plot.Symbols, canvas)
            Case 1
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.LinRegXY.Line, plot.Symbols, canvas)
            Case 2
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.OrthReg.Line, plot.Symbols, canvas)
        End Select

    End Sub
    ''' <summary>
    ''' Uses the same clipping and pixel mapping as DrawScatterRegressionLine, but here lineKind
    ''' also chooses which coefficient pair from regression is drawn, and which of five styles is
    ''' used.
    ''' </summary>
    Friend Sub DrawRegressionLines(ByVal lineKind As Integer, ByVal seriesIndex As Integer, ByVal regression As ChartStructures.RegressionData, ByRef plot As ChartStructures.ScatterPlotType, ByRef canvas As System.Drawing.Graphics)
        ' A regression built from fewer than two points draws no line.
        If regression.Count <= 1 Then Exit Sub
        Dim intercept As Double, slope As Double
        ' A lineKind that matches none of these cases leaves intercept and slope at zero, and the
        ' final Select then draws nothing for it.
        Select Case lineKind
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineX_1
                intercept = regression.Intercept
                slope = regression.Slope
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineYX_1
                intercept = regression.InverseIntercept
                slope = regression.InverseSlope
            Case ChartStructures.MultipleRegressionDataEnum.OrthoRegLine
                intercept = regression.OrthoIntercept
                slope = regression.OrthoSlope
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegM
                intercept = regression.InterceptRobustM
                slope = regression.SlopeRobustM
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegQ
                intercept = regression.InterceptRobustQ
                slope = regression.SlopeRobustQ
        End Select
        Dim xMin As Double = plot.Axis(2).Ref.Minimum, xMax As Double = plot.Axis(2).Ref.Maximum, x1 As Integer, x2 As Integer, y1 As Integer, y2 As Integer, startY As Double, endY As Double
        Dim yMin As Double = plot.Axis(0).Ref.Minimum, yMax As Double = plot.Axis(0).Ref.Maximum
        Dim startX As Double, endX As Double
        endY = CType(intercept + slope * xMax, Double)
        startY = CType(intercept + slope * xMin, Double)
        startX = xMin
        endX = xMax
        ' As above, a line whose ends both fall on the same side outside the y range is skipped
        ' unless the slope is zero.
        If slope <> 0 AndAlso ((startY > yMax AndAlso endY > yMax) OrElse (startY < yMin AndAlso endY < yMin)) Then Exit Sub
        If endY > yMax Then
            endY = yMax
            If slope <> 0 Then
                endX = (endY - intercept) / slope
            End If
        End If
        If startY < yMin Then
            startY = yMin
            If slope <> 0 Then
                startX = (startY - intercept) / slope
            End If
        End If
        If startY > yMax Then
            startY = yMax
            If slope <> 0 Then
                startX = (startY - intercept) / slope
            End If
        End If
        If endY < yMin Then
            endY = yMin
            If slope <> 0 Then
                endX = (endY - intercept) / slope
            End If
        End If

        'assign values to start/end xy pts

        x1 = CType(startX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        ' Pixel mapping uses the plot's Meta scale for x (iX) and y (iY), with rounding to
        ' Integer.
        x2 = CType(endX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        y1 = CType(startY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)
        y2 = CType(endY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)

        ' Each coefficient pair is drawn with its own style from the plot: RegLine, LinRegXY,
        ' OrthReg, RobRegM or RobRegQ.
        Select Case lineKind
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineX_1
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RegLine.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineYX_1
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.LinRegXY.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.OrthoRegLine
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.OrthReg.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegM
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RobRegM.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegQ
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RobRegQ.Line, plot.Symbols, canvas)
        End Select


    End Sub

    ''' <summary>
    ''' Runs the same coefficient choice, clipping and pixel mapping as DrawRegressionLines on a
    ''' Bland-Altman plot. Four extra style cases cover the difference and agreement lines.
    ''' </summary>
    Friend Sub DrawBlandAltmanLines(ByVal lineKind As Integer, ByVal seriesIndex As Integer, ByVal regression As ChartStructures.RegressionData, ByVal plot As BarAreaPlots.BAPlotType, ByRef canvas As System.Drawing.Graphics)
        ' Fewer than two points means nothing is drawn.
        If regression.Count <= 1 Then Exit Sub
        Dim intercept As Double, slope As Double
        ' Coefficients come only from the regression kinds listed here. A Bland-Altman kind whose
        ' value matches none of these cases is drawn from a zero intercept and zero slope.
        Select Case lineKind
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineX_1
                intercept = regression.Intercept
                slope = regression.Slope
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineYX_1
                intercept = regression.InverseIntercept
                slope = regression.InverseSlope
            Case ChartStructures.MultipleRegressionDataEnum.OrthoRegLine
                intercept = regression.OrthoIntercept
                slope = regression.OrthoSlope
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegM
                intercept = regression.InterceptRobustM
                slope = regression.SlopeRobustM
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegQ
                intercept = regression.InterceptRobustQ
                slope = regression.SlopeRobustQ
        End Select
        Dim xMin As Double = plot.Axis(2).Ref.Minimum, xMax As Double = plot.Axis(2).Ref.Maximum, x1 As Integer, x2 As Integer, y1 As Integer, y2 As Integer, startY As Double, endY As Double
        Dim yMin As Double = plot.Axis(0).Ref.Minimum, yMax As Double = plot.Axis(0).Ref.Maximum
        Dim startX As Double, endX As Double
        endY = CType(intercept + slope * xMax, Double)
        startY = CType(intercept + slope * xMin, Double)
        startX = xMin
        endX = xMax
        ' A line lying wholly above or wholly below the y range is skipped when its slope is
        ' non-zero.
        If slope <> 0 AndAlso ((startY > yMax AndAlso endY > yMax) OrElse (startY < yMin AndAlso endY < yMin)) Then Exit Sub
        If endY > yMax Then
            endY = yMax
            If slope <> 0 Then
                endX = (endY - intercept) / slope
            End If
        End If
        If startY < yMin Then
            startY = yMin
            If slope <> 0 Then
                startX = (startY - intercept) / slope
            End If
        End If
        If startY > yMax Then
            startY = yMax
            If slope <> 0 Then
                startX = (startY - intercept) / slope
            End If
        End If
        If endY < yMin Then
            endY = yMin
            If slope <> 0 Then
                endX = (endY - intercept) / slope
            End If
        End If

        'assign values to start/end xy pts

        x1 = CType(startX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        ' The x end maps through Meta index iX, and both y ends map through iY, exactly as for x1.
        x2 = CType(endX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX), Integer)
        y1 = CType(startY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)
        y2 = CType(endY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY), Integer)

        ' Select Case takes the first matching case. If a Bland-Altman value equals a regression
        ' value, the Bland-Altman style listed earlier is the one used.
        Select Case lineKind
            Case ChartStructures.BlandAltmanDataEnum.Difference
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.DiffLine.Line, plot.Symbols, canvas)
            Case ChartStructures.BlandAltmanDataEnum.LogLimitAgreement
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.LowerLine.Line, plot.Symbols, canvas)
            Case ChartStructures.BlandAltmanDataEnum.UpperLimitAgreement
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.UpperLine.Line, plot.Symbols, canvas)
            Case ChartStructures.BlandAltmanDataEnum.CofDifference
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.DiffCILine.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineX_1
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RegLine.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.LinearRegLineYX_1
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.LinRegXY.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.OrthoRegLine
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.OrthReg.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegM
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RobRegM.Line, plot.Symbols, canvas)
            Case ChartStructures.MultipleRegressionDataEnum.RobustRegQ
                DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1, y1, x2, y2, seriesIndex, plot.RobRegQ.Line, plot.Symbols, canvas)
        End Select

    End Sub

End Module
End Namespace
