' Draws straight lines over a chart: fitted regression lines, mean reference lines, lines at a
' fixed value, user-defined segments and extra axis-parallel lines. Each routine turns data values
' into pixels with the same linear map, value times meta.Slope(index) plus meta.Intercept(index),
' using iX for the horizontal axis and iY for the vertical one. Each then hands the pixel
' coordinates to DrawPlotLine, DrawLine, DrawSimpleLine or DrawPolyline. Line arrays are read from
' index 1 to their count. Extra-line arrays are paired by index with a parallel array of end
' extensions.
Namespace Charting
    Partial Module LineRenderer
        ''' <summary>
        ''' Draws one fitted straight line for a group, clipped to the current x and y axis ranges.
        ''' The fit code selects both the intercept/slope pair read from regData and the line style
        ''' taken from plot.
        ''' </summary>
        Friend Sub DrawRegressionLine(ByVal fitType As Integer, ByVal groupIndex As Integer, ByVal regData As ChartStructures.RegressionData, ByVal plot As DoseResponsePlots.DRPlotType, ByRef gr As Graphics)
            ' With zero or one point there is no line to draw, so nothing is drawn.
            If regData.Count <= 1 Then Exit Sub

            Dim intercept As Double, slope As Double

            ' Codes 28, 31, 32, 29, 30 and 52 each read a different intercept/slope pair. Any
            ' other code leaves both at zero, and the second Select below then draws nothing for
            ' it.
            Select Case fitType
                Case 28
                    intercept = regData.Intercept
                    slope = regData.Slope
                Case 31
                    intercept = regData.InverseIntercept
                    slope = regData.InverseSlope
                Case 32
                    intercept = regData.OrthoIntercept
                    slope = regData.OrthoSlope
                Case 29
                    intercept = regData.InterceptRobustM
                    slope = regData.SlopeRobustM
                Case 30
                    intercept = regData.InterceptRobustQ
                    slope = regData.SlopeRobustQ
                Case 52
                    intercept = regData.DemingIntercept
                    slope = regData.DemingSlope
            End Select

            Dim x1Pixel As Integer, x2Pixel As Integer
            Dim xMax As Double, x2 As Double
            ' The x range comes from Axis(2) and the y range from Axis(0). The line starts at the
            ' left and right ends of the x range.
            Dim xMin As Double = plot.Axis(2).Ref.Minimum
            xMax = plot.Axis(2).Ref.Maximum
            Dim x1 As Double
            Dim y1Pixel As Integer, y2Pixel As Integer
            Dim yMax As Double, y2 As Double
            Dim yMin As Double = plot.Axis(0).Ref.Minimum
            yMax = plot.Axis(0).Ref.Maximum
            ' Evaluates y = intercept + slope·x at both x limits before any clipping.
            Dim y1 As Double = intercept + slope * xMin
            y2 = intercept + slope * xMax
            x1 = xMin
            x2 = xMax

            ' Each out-of-range end is pinned to the y limit it crossed, and its x is solved back
            ' from the line. Example: intercept 0, slope 2, x range 0–10, y range 0–10 gives y2 =
            ' 20. That becomes y2 = 10 and x2 = 10 / 2 = 5, so the line runs from (0,0) to (5,10).
            If y2 > yMax Then
                y2 = yMax
                ' Division by a zero slope is avoided. A flat line outside the range keeps its x
                ' ends and only has its y moved to the limit.
                If slope <> 0 Then
                    x2 = (y2 - intercept) / slope
                End If
            End If

            ' The four checks cover the low and high limit for each end separately. This handles
            ' rising and falling slopes alike.
            If y1 < yMin Then
                y1 = yMin
                If slope <> 0 Then
                    x1 = (y1 - intercept) / slope
                End If
            End If

            If y1 > yMax Then
                y1 = yMax
                If slope <> 0 Then
                    x1 = (y1 - intercept) / slope
                End If
            End If

            If y2 < yMin Then
                y2 = yMin
                If slope <> 0 Then
                    x2 = (y2 - intercept) / slope
                End If
            End If

            ' Clipping is done in data units first. Only the final endpoints are converted to
            ' pixels.
            x1Pixel = CInt(x1 * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX))
            x2Pixel = CInt(x2 * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX))
            y1Pixel = CInt(y1 * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY))
            y2Pixel = CInt(y2 * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY))

            ' Each code draws with its own line settings from plot. All six use the diagonal
            ' direction, since the line can have any slope.
            Select Case fitType
                Case 52
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.DemingRegLine.Line, plot.Symbols, gr)
                Case 28
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.RegLine.Line, plot.Symbols, gr)
                Case 31
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.LinRegXY.Line, plot.Symbols, gr)
                Case 32
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.OrthReg.Line, plot.Symbols, gr)
                Case 29
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.RobRegM.Line, plot.Symbols, gr)
                Case 30
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Diagonal, x1Pixel, y1Pixel, x2Pixel, y2Pixel, groupIndex, plot.RobRegQ.Line, plot.Symbols, gr)
            End Select
        End Sub

        ''' <summary>
        ''' Draws a line through the group mean. Direction 1 gives a vertical line at mean X across
        ''' the axis range, and direction 0 gives a horizontal line at mean Y. Any other direction
        ''' draws nothing.
        ''' </summary>
        Friend Sub DrawReferenceLine(ByVal direction As Integer, ByVal groupIndex As Integer, ByVal regData As ChartStructures.RegressionData, ByVal lineInfo As ChartStructures.LineType, ByVal meta As ChartStructures.MetaType, ByVal axis As ChartStructures.AxisParmsType, ByVal symbols As ChartStructures.SymbolGroupsStructure, ByRef gr As Graphics)
            Select Case direction
                Case 1
                    Dim xPixel As Integer
                    Dim meanX As Double
                    ' An empty group uses 0 as its mean instead of dividing by zero. Example: SumX
                    ' 30 over Count 4 puts the line at x = 7.5.
                    If regData.Count > 0 Then
                        meanX = regData.SumX / regData.Count
                    Else
                        meanX = 0
                    End If
                    xPixel = CInt(meanX * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                    ' The vertical span runs from the minimum to the maximum of the passed axis,
                    ' mapped through the y transform.
                    Dim yStart As Integer = CInt(axis.Ref.Minimum * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                    Dim yEnd As Integer = CInt(axis.Ref.Maximum * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                    ' The start end gains, and the far end loses, the meta extension (iExtend 2
                    ' and 3) plus the line's own AddToStart/AddToEnd. Whether this lengthens or
                    ' shortens the line on screen depends on the sign of the y mapping.
                    yStart = yStart + (meta.iExtend(2) + lineInfo.LineAddEnds.AddToStart)
                    yEnd = yEnd - (meta.iExtend(3) + lineInfo.LineAddEnds.AddToEnd)
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Vertical, xPixel, yStart, xPixel, yEnd, groupIndex, lineInfo.Line, symbols, gr)
                Case 0
                    Dim xStart As Integer, xEnd As Integer, yPixel As Integer
                    Dim meanY As Double
                    If regData.Count > 0 Then
                        meanY = regData.SumY / regData.Count
                    Else
                        meanY = 0
                    End If
                    xStart = CInt(axis.Ref.Minimum * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                    xEnd = CInt(axis.Ref.Maximum * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                    yPixel = CInt(meanY * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                    ' For the horizontal case the extensions are iExtend 0 and 1. Subtracting at
                    ' the start and adding at the end stretches the line outward on both sides
                    ' when x pixels grow with value.
                    xStart = xStart - (meta.iExtend(0) + lineInfo.LineAddEnds.AddToStart)
                    xEnd = xEnd + (meta.iExtend(1) + lineInfo.LineAddEnds.AddToEnd)
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Horizontal, xStart, yPixel, xEnd, yPixel, groupIndex, lineInfo.Line, symbols, gr)
            End Select
        End Sub

        ''' <summary>
        ''' Draws a horizontal line at a given y value, spanning the passed axis range with the same
        ''' end extensions as the mean line.
        ''' </summary>
        Friend Sub DrawHorizontalLine(ByVal direction As Integer, ByVal groupIndex As Integer, ByVal value As Double, ByVal lineInfo As ChartStructures.LineType, ByVal meta As ChartStructures.MetaType, ByVal axis As ChartStructures.AxisParmsType, ByVal symbols As ChartStructures.SymbolGroupsStructure, ByRef gr As Graphics)
            Dim xStart As Integer, xEnd As Integer, yPixel As Integer
            Dim yValue As Double
            ' Only direction 0 is handled. Any other direction returns without drawing.
            Select Case direction
                Case 0
                    yValue = value
                    xStart = CInt(axis.Ref.Minimum * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                    xEnd = CInt(axis.Ref.Maximum * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                    yPixel = CInt(yValue * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                    xStart = xStart - (meta.iExtend(0) + lineInfo.LineAddEnds.AddToStart)
                    xEnd = xEnd + (meta.iExtend(1) + lineInfo.LineAddEnds.AddToEnd)
                    DrawPlotLine(BRAVATRO.Enums._LineDirection.Horizontal, xStart, yPixel, xEnd, yPixel, groupIndex, lineInfo.Line, symbols, gr)
            End Select
        End Sub

        ''' <summary>
        ''' Draws the active user-defined segments, each given by two data points, confined to the
        ''' plot rectangle. It swaps the axes when the chart is rotated.
        ''' </summary>
        Friend Sub DrawActiveLines(ByVal rotated As Boolean, ByVal lineCount As Integer, ByVal lines() As ChartStructures.ActiveLineStructure, ByVal meta As ChartStructures.MetaType, ByVal yAxis As ChartStructures.AxisParmsType, ByVal xAxis As ChartStructures.AxisParmsType, ByRef gr As Graphics)
            Dim plotArea As RectangleF
            Dim clipResult As Integer
            ' The caller's clip is saved so it can be put back at the end. Otherwise every later
            ' drawing call would stay limited to the plot area.
            Dim oldClip As RectangleF = gr.ClipBounds
            Dim plotHeight As Single, plotWidth As Single
            ' AxisLoc 0 and 1 bound the horizontal extent and AxisLoc 3 and 2 the vertical one.
            ' Min/max ordering gives a valid rectangle whichever way round they are stored.
            Dim plotLeft As Single = MathHelper.MinValue(meta.AxisLoc(0), meta.AxisLoc(1))
            Dim plotRight As Single = MathHelper.Larger(meta.AxisLoc(0), meta.AxisLoc(1))
            Dim plotTop As Single = MathHelper.MinValue(meta.AxisLoc(3), meta.AxisLoc(2))
            Dim plotBottom As Single = MathHelper.Larger(meta.AxisLoc(3), meta.AxisLoc(2))
            ' Width and height are held to at least 1 so the clip rectangle is never empty or
            ' negative.
            plotHeight = MathHelper.Larger(plotBottom - plotTop, 1.0F)
            plotWidth = MathHelper.Larger(plotRight - plotLeft, 1.0F)
            plotArea = New RectangleF(plotLeft, plotTop, plotWidth, plotHeight)
            gr.SetClip(plotArea)

            Dim clipX1 As Integer, clipX2 As Integer, clipY1 As Integer, clipY2 As Integer
            Dim px1 As Integer, px2 As Integer
            Dim xValue1 As Double, xValue2 As Double
            Dim py1 As Integer, py2 As Integer
            Dim yValue1 As Double, yValue2 As Double
            ' The array is read from index 1 to lineCount, so element 0 is not used.
            For lineIndex As Integer = 1 To lineCount
                With lines(lineIndex)
                    If .Active = 0 Then Continue For
                    ' A segment with any non-numeric endpoint is skipped before it is transformed.
                    If IsNumeric(.Y1) = False Then Continue For
                    If IsNumeric(.Y2) = False Then Continue For
                    If IsNumeric(.X1) = False Then Continue For
                    If IsNumeric(.X2) = False Then Continue For
                    ' Each coordinate is put through its own axis scale, using the scale and log
                    ' base, so segments follow the axis scaling.
                    yValue1 = AxisRangeCalculator.TransformValue(.Y1, yAxis.Scale, yAxis.LogBaseId)
                    yValue2 = AxisRangeCalculator.TransformValue(.Y2, yAxis.Scale, yAxis.LogBaseId)
                    xValue1 = AxisRangeCalculator.TransformValue(.X1, xAxis.Scale, xAxis.LogBaseId)
                    xValue2 = AxisRangeCalculator.TransformValue(.X2, xAxis.Scale, xAxis.LogBaseId)

                    ' A segment is skipped if any transformed coordinate counts as missing.
                    If ProbPlotConverter.HasMissing(xValue1, xValue2, yValue1, yValue2) Then _
                        Continue For
                    ' When rotated, y values map through iY into the horizontal pixel and x values
                    ' through iX into the vertical pixel. This places the data axis on the
                    ' opposite screen axis.
                    If rotated Then
                        px1 = CInt(yValue1 * meta.Slope(meta.iY) + _
                            meta.Intercept(meta.iY))
                        px2 = CInt(yValue2 * meta.Slope(meta.iY) + _
                            meta.Intercept(meta.iY))
                        py1 = CInt(xValue1 * meta.Slope(meta.iX) + _
                            meta.Intercept(meta.iX))
                        py2 = CInt(xValue2 * meta.Slope(meta.iX) + _
                            meta.Intercept(meta.iX))
                    Else
                        py1 = CInt(yValue1 * meta.Slope(meta.iY) + _
                            meta.Intercept(meta.iY))
                        py2 = CInt(yValue2 * meta.Slope(meta.iY) + _
                            meta.Intercept(meta.iY))
                        px1 = CInt(xValue1 * meta.Slope(meta.iX) + _
                            meta.Intercept(meta.iX))
                        px2 = CInt(xValue2 * meta.Slope(meta.iX) + _
                            meta.Intercept(meta.iX))
                    End If
                    ' The segment is cut to the plot rectangle in pixels. clipResult reports the
                    ' outcome and the clip outputs hold the kept part.
                    ChartHelpers.ClipSegmentToBounds(px1, py1, px2, py2, _
                        CInt(plotLeft), CInt(plotTop), _
                        CInt(plotRight), CInt(plotBottom), _
                        clipResult, clipX1, clipY1, clipX2, clipY2)
                    ' Results 0, 1 and 2 all draw the clipped endpoints. Any other result draws
                    ' nothing for that segment.
                    Select Case clipResult
                        Case 0
                            DrawLine(2, clipX1, clipY1, clipX2, clipY2, .Line, gr)
                        Case 1
                            DrawLine(2, clipX1, clipY1, clipX2, clipY2, .Line, gr)
                        Case 2
                            DrawLine(2, clipX1, clipY1, clipX2, clipY2, .Line, gr)
                    End Select
                End With
            Next
            gr.SetClip(oldClip)
        End Sub

        ''' <summary>
        ''' Draws a polyline broken into pieces wherever two consecutive points both have X
        ''' (direction 0) or Y (direction 1) equal to breakValue. Only the edge joining those two
        ''' points is left out. Example: for p0..p5 with p2 and p3 on the break value, it draws
        ''' p0–p1–p2, then p3–p4–p5.
        ''' </summary>
        Friend Sub DrawPolylineSegments(ByVal direction As Integer, ByVal breakValue As Integer, ByVal pointCount As Integer, ByVal points() As Point, ByVal linePen As Pen, ByRef gr As Graphics)
            Dim startIndex As Integer, currentIndex As Integer
            ' The buffer holds indices 0..pointCount, enough for the whole input as one piece.
            ' points must have at least that many entries.
            Dim segment(pointCount) As Point
            startIndex = 0
            currentIndex = 0
            Select Case direction
                Case 0
                    Dim segmentCount As Integer = 0
                    segment(startIndex).X = points(startIndex).X
                    segment(startIndex).Y = points(startIndex).Y
                    For k As Integer = 1 To pointCount
                        currentIndex = currentIndex + 1
                        segment(currentIndex).X = points(k).X
                        segment(currentIndex).Y = points(k).Y

                        segmentCount = currentIndex - startIndex
                        ' The test uses the buffer's last two entries. A break is only seen
                        ' between points that are both in the current piece.
                        If (segment(currentIndex - 1).X = breakValue And segment(currentIndex).X = breakValue) Then
                            ' Dropping one from the count leaves the first break point as the last
                            ' vertex of the finished piece. The second break point starts the next
                            ' piece.
                            segmentCount = segmentCount - 1
                            ' A piece with no edge, such as a break on the very first pair, is not
                            ' drawn.
                            If segmentCount > 0 Then
                                ' Trimming to the last filled index before drawing keeps stale or
                                ' default points from being drawn.
                                ReDim Preserve segment(segmentCount)
                                DrawPolyline(segmentCount, segment, linePen, gr)
                            End If
                            ' The buffer is rebuilt at full size because the ReDim Preserve above
                            ' may have shrunk it.
                            startIndex = 0
                            currentIndex = 0
                            ReDim segment(pointCount)
                            segment(startIndex).X = points(k).X
                            segment(startIndex).Y = points(k).Y
                            segmentCount = 0
                        End If
                    Next
                    ' Whatever remains after the last break is drawn here. A single leftover point
                    ' has a count of 0 and is skipped.
                    If segmentCount > 0 Then
                        ReDim Preserve segment(segmentCount)
                        DrawPolyline(segmentCount, segment, linePen, gr)
                    End If
                ' Same as direction 0, but the break test compares Y coordinates.
                Case 1
                    Dim segmentCount As Integer = 0
                    segment(startIndex).X = points(startIndex).X
                    segment(startIndex).Y = points(startIndex).Y
                    For k As Integer = 1 To pointCount
                        currentIndex = currentIndex + 1
                        segment(currentIndex).X = points(k).X
                        segment(currentIndex).Y = points(k).Y

                        segmentCount = currentIndex - startIndex
                        If (segment(currentIndex - 1).Y = breakValue And segment(currentIndex).Y = breakValue) Then
                            segmentCount = segmentCount - 1
                            If segmentCount > 0 Then
                                ReDim Preserve segment(segmentCount)
                                DrawPolyline(segmentCount, segment, linePen, gr)
                            End If
                            startIndex = 0
                            currentIndex = 0
                            ReDim segment(pointCount)
                            segment(startIndex).X = points(k).X
                            segment(startIndex).Y = points(k).Y
                            segmentCount = 0
                        End If
                    Next
                    If segmentCount > 0 Then
                        ReDim Preserve segment(segmentCount)
                        DrawPolyline(segmentCount, segment, linePen, gr)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Draws the active extra lines whose LineDirection equals the requested direction. Type 3
        ''' is a vertical line at .Value on the x scale, and type 5 a horizontal line at .Value on
        ''' the y scale. Each spans the other axis's range with the same-index lineEnds extension.
        ''' </summary>
        Friend Sub DrawExtraLines(ByVal direction As Integer, ByVal meta As ChartStructures.MetaType, ByVal lineCount As Integer, ByVal lines() As ChartStructures.ExtraLineStructure, ByVal lineEnds() As ChartStructures.LineAddEndsType, ByVal yAxis As ChartStructures.AxisParmsType, ByVal xAxis As ChartStructures.AxisParmsType, ByRef gr As Graphics)
            Dim lineIndex As Integer
            Dim yMin As Double, yMax As Double, xValue As Double
            Dim yStart As Integer, yEnd As Integer, xPixel As Integer
            Dim xMin As Double, xMax As Double, yValue As Double
            Dim xStart As Integer, xEnd As Integer, yPixel As Integer
            For lineIndex = 1 To lineCount
                With lines(lineIndex)
                    ' A line is drawn only if it is active and its type matches. This lets the
                    ' caller draw each type in a separate pass.
                    If Not (.Active = 0) And .LineDirection = direction Then
                        Select Case .LineDirection
                            Case 3
                                yMin = yAxis.Ref.Minimum
                                yMax = yAxis.Ref.Maximum
                                ' The vertical line is skipped if either y range limit counts as
                                ' missing.
                                If ProbPlotConverter.HasMissing(yMin, yMax) Then Continue For
                                yStart = CInt(yMin * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                                yEnd = CInt(yMax * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                                ' This extends the ends the same way as the vertical mean
                                ' reference line, using iExtend 2 and 3 plus this line's own
                                ' extension.
                                yStart = yStart + (meta.iExtend(2) + lineEnds(lineIndex).AddToStart)
                                yEnd = yEnd - (meta.iExtend(3) + lineEnds(lineIndex).AddToEnd)

                                xValue = AxisRangeCalculator.TransformValue(.Value, xAxis.Scale, xAxis.LogBaseId)
                                ' A transformed value equal to -1.7E+308 is skipped before it is
                                ' mapped to a pixel.
                                If xValue <> -1.7E+308 Then
                                    xPixel = CInt(xValue * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                                    ' The line is drawn only if its x pixel falls between AxisLoc
                                    ' 0 and 1. Values outside the horizontal plot extent are
                                    ' dropped, not clipped.
                                    If AxisRangeCalculator.IsWithin(xPixel, meta.AxisLoc(0), meta.AxisLoc(1)) Then
                                        DrawSimpleLine(3, xPixel, yStart, xPixel, yEnd, .Line, gr)
                                    End If
                                End If
                            ' The horizontal line needs its value and both x range limits to be
                            ' present.
                            Case 5
                                yValue = AxisRangeCalculator.TransformValue(.Value, yAxis.Scale, yAxis.LogBaseId)
                                xMin = xAxis.Ref.Minimum
                                xMax = xAxis.Ref.Maximum
                                If Not ProbPlotConverter.HasMissing(yValue, xMin, xMax) Then
                                    yPixel = CInt(yValue * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
                                    xStart = CInt(xMin * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                                    xEnd = CInt(xMax * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
                                    ' This uses iExtend 0 and 1 plus the line's own extension, as
                                    ' in the horizontal mean line.
                                    xStart = xStart - (meta.iExtend(0) + lineEnds(lineIndex).AddToStart)
                                    xEnd = xEnd + (meta.iExtend(1) + lineEnds(lineIndex).AddToEnd)
                                    ' The line is drawn only if its y pixel lies between AxisLoc 3
                                    ' and 2, the vertical plot extent.
                                    If AxisRangeCalculator.IsWithin(yPixel, meta.AxisLoc(3), meta.AxisLoc(2)) Then
                                        DrawSimpleLine(5, xStart, yPixel, xEnd, yPixel, .Line, gr)
                                    End If
                                End If
                        End Select
                    End If
                End With
            Next
        End Sub

        ''' <summary>
        ''' Draws extra lines with the chart's rotation in mind. It first chooses which stored line
        ''' type the request maps to, then draws it with the axes swapped if meta.Rotated is set.
        ''' </summary>
        Friend Sub DrawRotatedExtraLines(ByVal direction As Integer, ByVal meta As ChartStructures.MetaType, ByVal lineCount As Integer, ByVal lines() As ChartStructures.ExtraLineStructure, ByVal lineEnds() As ChartStructures.LineAddEndsType, ByVal yAxis As ChartStructures.AxisParmsType, ByVal xAxis As ChartStructures.AxisParmsType, ByRef gr As Graphics)
            Dim xIndex As Integer = meta.iX
            Dim yIndex As Integer = meta.iY
            Dim targetDirection As Integer
            ' Direction 0 selects type 3 when upright and type 5 when rotated, and direction 1 the
            ' reverse. Any other direction leaves the target at 0, which matches neither case
            ' below, so nothing is drawn.
            Select Case direction
                Case 0
                    If meta.Rotated Then
                        targetDirection = 5
                    Else
                        targetDirection = 3
                    End If
                Case 1
                    If meta.Rotated Then
                        targetDirection = 3
                    Else
                        targetDirection = 5
                    End If
            End Select

            Dim missing As Boolean
            Dim xPixel1 As Integer, xPixel2 As Integer, bound1 As Integer, bound2 As Integer
            Dim xValue1 As Double, xValue2 As Double
            Dim yPixel1 As Integer, yPixel2 As Integer, bound3 As Integer, bound4 As Integer
            Dim yValue1 As Double, yValue2 As Double
            Dim rotatedIndex As Integer, lineIndex As Integer
            ' Rotated charts take the first loop and upright charts the second. The two loops
            ' differ in which axis supplies the scale, range and bounds.
            If meta.Rotated Then
                For rotatedIndex = 1 To lineCount
                    With lines(rotatedIndex)
                        If Not (.Active = 0) And .LineDirection = targetDirection Then
                            Select Case .LineDirection
                                Case 3
                                    ' For a rotated type-3 line, the span comes from the x axis
                                    ' range and the value uses the y axis scale. The value is then
                                    ' mapped through iX.
                                    yValue1 = xAxis.Ref.Minimum
                                    yValue2 = xAxis.Ref.Maximum
                                    xValue1 = AxisRangeCalculator.TransformValue(lines(rotatedIndex).Value, yAxis.Scale, yAxis.LogBaseId)
                                    xValue2 = xValue1
                                    missing = ProbPlotConverter.HasMissing(xValue1, xValue2, yValue1, yValue2)
                                    If missing Then Continue For

                                    yPixel1 = CInt(yValue1 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                    yPixel2 = CInt(yValue2 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                    ' The extension signs are the reverse of the upright case: the
                                    ' start is reduced and the end increased.
                                    yPixel1 = yPixel1 - (meta.iExtend(2) + lineEnds(rotatedIndex).AddToStart)
                                    yPixel2 = yPixel2 + (meta.iExtend(3) + lineEnds(rotatedIndex).AddToEnd)
                                    xPixel1 = CInt(xValue1 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                    xPixel2 = xPixel1
                                    bound1 = meta.AxisLoc(3)
                                    bound2 = meta.AxisLoc(2)
                                    bound3 = meta.AxisLoc(0)
                                    bound4 = meta.AxisLoc(1)
                                    ' The position is checked against AxisLoc 3 and 2, the
                                    ' vertical extent, because in rotated mode the value sets the
                                    ' vertical screen coordinate.
                                    If AxisRangeCalculator.IsWithin(xPixel1, bound1, bound2) Then
                                        If AxisRangeCalculator.IsWithin(xPixel2, bound1, bound2) Then
                                            ' The y pixels are passed as the horizontal
                                            ' coordinates. A type-3 line is therefore drawn as a
                                            ' horizontal screen line with draw type 5.
                                            DrawSimpleLine(5, yPixel1, xPixel1, yPixel2, xPixel2, .Line, gr)
                                        End If
                                    End If

                                Case 5
                                    ' For a rotated type-5 line, the span comes from the y axis
                                    ' range and the value uses the x axis scale. The value is
                                    ' mapped through iY.
                                    xValue1 = yAxis.Ref.Minimum
                                    xValue2 = yAxis.Ref.Maximum
                                    yValue1 = AxisRangeCalculator.TransformValue(lines(rotatedIndex).Value, xAxis.Scale, xAxis.LogBaseId)
                                    yValue2 = yValue1
                                    missing = ProbPlotConverter.HasMissing(xValue1, xValue2, yValue1, yValue2)
                                    If Not missing Then
                                        yPixel1 = CInt(yValue1 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                        yPixel2 = yPixel1
                                        xPixel1 = CInt(xValue1 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                        xPixel2 = CInt(xValue2 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                        ' The start is increased and the end reduced, again
                                        ' mirroring the upright extension signs.
                                        xPixel1 = xPixel1 + (meta.iExtend(0) + lineEnds(rotatedIndex).AddToStart)
                                        xPixel2 = xPixel2 - (meta.iExtend(1) + lineEnds(rotatedIndex).AddToEnd)
                                        bound1 = meta.AxisLoc(3)
                                        bound2 = meta.AxisLoc(2)
                                        bound3 = meta.AxisLoc(0)
                                        bound4 = meta.AxisLoc(1)
                                        ' The value's pixel is checked against AxisLoc 0 and 1.
                                        ' The line is then drawn as a vertical screen line with
                                        ' draw type 3, with the y pixel passed first.
                                        If AxisRangeCalculator.IsWithin(yPixel1, bound3, bound4) Then
                                            If AxisRangeCalculator.IsWithin(yPixel2, bound3, bound4) Then
                                                DrawSimpleLine(3, yPixel1, xPixel1, yPixel2, xPixel2, .Line, gr)
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End With
                Next
            Else
                ' The upright loop matches DrawExtraLines, but it treats missing values for all
                ' four coordinates alike.
                For lineIndex = 1 To lineCount
                    With lines(lineIndex)
                        If Not (.Active = 0) And .LineDirection = targetDirection Then
                            Select Case .LineDirection
                                Case 3
                                    yValue1 = yAxis.Ref.Minimum
                                    yValue2 = yAxis.Ref.Maximum
                                    xValue1 = AxisRangeCalculator.TransformValue(lines(lineIndex).Value, xAxis.Scale, xAxis.LogBaseId)
                                    xValue2 = xValue1
                                    missing = ProbPlotConverter.HasMissing(xValue1, xValue2, yValue1, yValue2)
                                    If missing Then Continue For

                                    yPixel1 = CInt(yValue1 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                    yPixel2 = CInt(yValue2 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                    ' This extends the ends as in DrawExtraLines, using iExtend 2
                                    ' and 3 plus this line's own extension.
                                    yPixel1 = yPixel1 + (meta.iExtend(2) + lineEnds(lineIndex).AddToStart)
                                    yPixel2 = yPixel2 - (meta.iExtend(3) + lineEnds(lineIndex).AddToEnd)
                                    xPixel1 = CInt(xValue1 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                    xPixel2 = xPixel1
                                    bound1 = meta.AxisLoc(0)
                                    bound2 = meta.AxisLoc(1)
                                    bound3 = meta.AxisLoc(3)
                                    bound4 = meta.AxisLoc(2)
                                    ' The line is drawn only when its x pixel falls within AxisLoc
                                    ' 0 and 1.
                                    If AxisRangeCalculator.IsWithin(xPixel1, bound1, bound2) Then
                                        If AxisRangeCalculator.IsWithin(xPixel2, bound1, bound2) Then
                                            DrawSimpleLine(3, xPixel1, yPixel1, xPixel2, yPixel2, .Line, gr)
                                        End If
                                    End If

                                Case 5
                                    ' The horizontal line spans the x axis range at the value
                                    ' transformed by the y axis scale.
                                    xValue1 = xAxis.Ref.Minimum
                                    xValue2 = xAxis.Ref.Maximum
                                    yValue1 = AxisRangeCalculator.TransformValue(lines(lineIndex).Value, yAxis.Scale, yAxis.LogBaseId)
                                    yValue2 = yValue1
                                    missing = ProbPlotConverter.HasMissing(xValue1, xValue2, yValue1, yValue2)
                                    If Not missing Then
                                        yPixel1 = CInt(yValue1 * meta.Slope(yIndex) + meta.Intercept(yIndex))
                                        yPixel2 = yPixel1
                                        xPixel1 = CInt(xValue1 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                        xPixel2 = CInt(xValue2 * meta.Slope(xIndex) + meta.Intercept(xIndex))
                                        ' This uses iExtend 0 and 1 plus this line's own
                                        ' extension, stretching outward at both ends.
                                        xPixel1 = xPixel1 - (meta.iExtend(0) + lineEnds(lineIndex).AddToStart)
                                        xPixel2 = xPixel2 + (meta.iExtend(1) + lineEnds(lineIndex).AddToEnd)
                                        bound1 = meta.AxisLoc(0)
                                        bound2 = meta.AxisLoc(1)
                                        bound3 = meta.AxisLoc(3)
                                        bound4 = meta.AxisLoc(2)
                                        ' The line is drawn only when its y pixel falls within
                                        ' AxisLoc 3 and 2.
                                        If AxisRangeCalculator.IsWithin(yPixel1, bound3, bound4) Then
                                            If AxisRangeCalculator.IsWithin(yPixel2, bound3, bound4) Then
                                                DrawSimpleLine(5, xPixel1, yPixel1, xPixel2, yPixel2, .Line, gr)
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End With
                Next
            End If
        End Sub
    End Module
End Namespace
