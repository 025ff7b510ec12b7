' Draws per-point markers for a scatter plot onto a Graphics surface, and evaluates one point of a
' fitted rational-polynomial curve with its prediction limits. RenderScatterPlot maps the axis
' range and each data row to transformed values with AxisRangeCalculator.TransformValue and then
' to pixels with AxisGeometry.ToPixel. It then sends each point to AxisGeometry.DrawBar,
' LineRenderer.DrawPlotLine or LineRenderer.DrawSimpleLine, according to objectType.
' ComputeFitPoint builds powers of x, calls EvaluatePolynomial for the fitted value and then
' ComputePredictionStdError, which briefly changes fit.FPT.Beta and leaves new values in
' fit.FPT.Gradient. The value -1.7E+308 marks a missing value in every method here.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BootstrapModule
    ''' <summary>
    ''' Draws one kind of marker for every row: objectType 24 draws bars, 25 draws lines and 26
    ''' draws ticks, and any other value draws nothing. Left and right markers follow y and top and
    ''' bottom markers follow x. plotArray is read from index 1 through plot.PlotData.N. Each row's
    ''' group number must not exceed the group count, because styles are prepared only for groups 1
    ''' to groupCount. The background worker's cancellation flag is polled so a long redraw can stop
    ''' early.
    ''' </summary>
    Public Sub RenderScatterPlot(ByVal objectType As Integer, _
                                 ByVal plotArray() As ChartStructures.PlotArrayType, _
                                 ByRef plot As ChartStructures.ScatterPlotType, _
                                 ByRef gr As System.Drawing.Graphics, _
                                 ByRef worker As System.ComponentModel.BackgroundWorker)

        Dim halfWidth As Integer
        Dim leftBars() As ChartStructures.BarType
        Dim leftBarLines() As ChartStructures.LineGroupsStructure
        Dim rightBars() As ChartStructures.BarType
        Dim rightBarLines() As ChartStructures.LineGroupsStructure
        Dim topBars() As ChartStructures.BarType
        Dim topBarLines() As ChartStructures.LineGroupsStructure
        Dim bottomBars() As ChartStructures.BarType
        Dim bottomBarLines() As ChartStructures.LineGroupsStructure
        Dim leftTicks As ChartStructures.LineGroupsStructure
        Dim rightTicks As ChartStructures.LineGroupsStructure
        Dim topTicks As ChartStructures.LineGroupsStructure
        Dim bottomTicks As ChartStructures.LineGroupsStructure
        Dim xMin As Double
        Dim xMax As Double
        Dim yMin As Double
        Dim yMax As Double
        Dim xMinPixel As Integer
        Dim xMaxPixel As Integer
        Dim yMinPixel As Integer
        Dim yMaxPixel As Integer
        Dim ticksActive As Integer
        Dim groupIndex As Integer
        Dim groupCount As Integer
        Dim rowCount As Integer
        Dim row As Integer
        Dim leftEdge As Integer
        Dim rightEdge As Integer
        Dim topEdge As Integer
        Dim bottomEdge As Integer
        Dim xValue As Double
        Dim yValue As Double
        Dim xPixelF As Single
        Dim yPixelF As Single
        Dim xPixel As Integer
        Dim yPixel As Integer
        Dim tickStart As Integer
        Dim tickEnd As Integer

        ' groupCount sizes the per-group bar and tick styles; ungrouped data reports fewer than
        ' one group and is treated as a single group.
        groupCount = plot.PlotData.NumGroups
        rowCount = plot.PlotData.N

        If groupCount < 1 Then groupCount = 1

        If worker.CancellationPending = True Then Exit Sub

        ' Axis(0) supplies the y scale and Axis(2) the x scale for range and pixel mapping. The
        ' range ends are transformed with the same scale and log base as the data, so they land on
        ' the same pixel line.
        yMin = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMin = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMax = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMax = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        ' Passing the same value as both ToPixel arguments mirrors how every data point below is
        ' converted.
        yMinPixel = CInt(AxisGeometry.ToPixel(yMin, yMin, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        yMaxPixel = CInt(AxisGeometry.ToPixel(yMax, yMax, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        xMinPixel = CInt(AxisGeometry.ToPixel(xMin, xMin, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        xMaxPixel = CInt(AxisGeometry.ToPixel(xMax, xMax, plot.Axis(2).Intercept, plot.Axis(2).Slope))

        'Setup bars, ticks and lines
        If plot.DataBar(0).Active <> 0 And objectType = 24 Then
            ' Bars are prepared only for objectType 24. Left and right bars use orientation 0 and
            ' top and bottom bars use 1. SetupBarLines fills the bar arrays, which are indexed by
            ' group later. An inactive side keeps empty arrays, which is harmless because the
            ' drawing code checks the same Active flag before indexing them.
            AxisGeometry.SetupBarLines(0, groupCount, plot.DataBar(0), leftBars, leftBarLines, plot.Symbols)
        End If

        If plot.DataBar(1).Active <> 0 And objectType = 24 Then
            AxisGeometry.SetupBarLines(0, groupCount, plot.DataBar(1), rightBars, rightBarLines, plot.Symbols)
        End If

        If plot.DataBar(2).Active <> 0 And objectType = 24 Then
            AxisGeometry.SetupBarLines(1, groupCount, plot.DataBar(2), topBars, topBarLines, plot.Symbols)
        End If

        If plot.DataBar(3).Active <> 0 And objectType = 24 Then
            AxisGeometry.SetupBarLines(1, groupCount, plot.DataBar(3), bottomBars, bottomBarLines, plot.Symbols)
        End If

        ' Cancellation is checked again before the tick styling, which loops over every group.
        If worker.CancellationPending = True Then Exit Sub

        ' All four tick structures are created even when no ticks are drawn, because the tick
        ' styling loop below refers to each of them.
        leftTicks = New ChartStructures.LineGroupsStructure
        rightTicks = New ChartStructures.LineGroupsStructure
        topTicks = New ChartStructures.LineGroupsStructure
        bottomTicks = New ChartStructures.LineGroupsStructure

        ticksActive = 0

        ' Ticks exist only for objectType 26. Left and right ticks run horizontally and top and
        ' bottom ticks vertically, and ticksActive records whether any side needs per-group
        ' styling.
        If plot.DataTick(0).Active <> 0 And objectType = 26 Then
            ticksActive = 1
            leftTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
        End If

        If plot.DataTick(1).Active <> 0 And objectType = 26 Then
            ticksActive = 1
            rightTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
        End If

        If plot.DataTick(2).Active <> 0 And objectType = 26 Then
            ticksActive = 1
            topTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
        End If

        If plot.DataTick(3).Active <> 0 And objectType = 26 Then
            ticksActive = 1
            bottomTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
        End If

        If ticksActive = 1 Then
            ' Each active tick side gets a style for every group, based on its own axis line (Axis
            ' 0 to 3 in left, right, top, bottom order). The last argument is 180 for horizontal
            ' ticks and 90 for vertical ones. Testing only Active here matches the setup above,
            ' because ticksActive can be 1 only when objectType is 26.
            For groupIndex = 1 To groupCount
                If plot.DataTick(0).Active <> 0 Then _
                    LineRenderer.ApplySymbolGroupFill(groupIndex, plot.DataTick(0), leftTicks, plot.Axis(0).Line.Group(0), plot.Symbols, 180)
                If plot.DataTick(1).Active <> 0 Then _
                    LineRenderer.ApplySymbolGroupFill(groupIndex, plot.DataTick(1), rightTicks, plot.Axis(1).Line.Group(0), plot.Symbols, 180)
                If plot.DataTick(2).Active <> 0 Then _
                    LineRenderer.ApplySymbolGroupFill(groupIndex, plot.DataTick(2), topTicks, plot.Axis(2).Line.Group(0), plot.Symbols, 90)
                If plot.DataTick(3).Active <> 0 Then _
                    LineRenderer.ApplySymbolGroupFill(groupIndex, plot.DataTick(3), bottomTicks, plot.Axis(3).Line.Group(0), plot.Symbols, 90)
            Next
        End If

        ' Each edge moves outward from the axis-range pixel by its own iExtend entry. The entries
        ' are taken in the order 0 left, 1 right, 3 top and 2 bottom, so the bars, lines and ticks
        ' below reach the extended plot frame.
        leftEdge = xMinPixel - plot.Meta.iExtend(0)
        rightEdge = xMaxPixel + plot.Meta.iExtend(1)
        topEdge = yMaxPixel - plot.Meta.iExtend(3)
        bottomEdge = yMinPixel + plot.Meta.iExtend(2)

        ' Cost grows with rowCount: each row is transformed, checked against the ranges and drawn
        ' at most once per active side.
        For row = 1 To rowCount

            ' Polling every 1000 rows (1000, 2000, ...) keeps cancellation responsive without
            ' reading the flag for every point.
            If row Mod 1000 = 0 Then
                If worker.CancellationPending = True Then
                    Exit Sub
                End If
            End If

            With plotArray(row)
                ' The same axis transforms as the range ends are applied, so the ToPixel mapping
                ' below is linear in transformed units.
                xValue = AxisRangeCalculator.TransformValue(.X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                yValue = AxisRangeCalculator.TransformValue(.Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                ' The sign of the group number is ignored, so group -3 is drawn as group 3, and
                ' group 0 falls back to group 1.
                groupIndex = Math.Abs(.Group)
            End With
            If groupIndex = 0 Then groupIndex = 1

            ' A row is skipped if either coordinate carries the missing marker after
            ' transformation.
            If xValue <> -1.7E+308 And yValue <> -1.7E+308 Then

                ' Pixels pass through Single before CInt, which rounds to the nearest integer with
                ' ties to even.
                xPixelF = CSng(AxisGeometry.ToPixel(xValue, xValue, plot.Axis(2).Intercept, plot.Axis(2).Slope))
                yPixelF = CSng(AxisGeometry.ToPixel(yValue, yValue, plot.Axis(0).Intercept, plot.Axis(0).Slope))
                xPixel = CInt(xPixelF)
                yPixel = CInt(yPixelF)

                ' Each bar side draws only when the cross coordinate is inside the Axis(0) range
                ' (y) or the Axis(3) range (x). Bar sides then differ in how they treat a point
                ' beyond the range along their own direction: past one end the bar is stretched to
                ' the far edge, and past the other end nothing is drawn.
                If objectType = 24 Then

                    If plot.DataBar(0).Active <> 0 Then
                        'Left Bar
                        If yValue >= plot.Axis(0).Ref.Minimum Then
                            If yValue <= plot.Axis(0).Ref.Maximum Then
                                If xValue >= plot.Axis(3).Ref.Minimum Then
                                    If xValue <= plot.Axis(3).Ref.Maximum Then
                                        ' Left bar with x inside the Axis(3) range: the bar
                                        ' reaches from leftEdge to the point's x pixel.
                                        AxisGeometry.DrawBar(0, groupIndex, xPixel, leftEdge, xMaxPixel, yPixel, yMinPixel, yMaxPixel, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), _
                                        leftBars(groupIndex), leftBarLines(groupIndex), gr)
                                    Else
                                        ' x is above the Axis(3) maximum, so the left bar is
                                        ' clamped to run the whole way to rightEdge. An x below
                                        ' the minimum draws no bar at all.
                                        AxisGeometry.DrawBar(0, groupIndex, rightEdge, leftEdge, rightEdge, yPixel, yMinPixel, yMaxPixel, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), _
                                        leftBars(groupIndex), leftBarLines(groupIndex), gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If plot.DataBar(1).Active <> 0 Then
                        'Right Bar
                        If yValue >= plot.Axis(0).Ref.Minimum Then
                            If yValue <= plot.Axis(0).Ref.Maximum Then
                                If xValue <= plot.Axis(3).Ref.Maximum Then
                                    If xValue >= plot.Axis(3).Ref.Minimum Then
                                        ' Right bar with x inside the range: the bar runs from the
                                        ' point's x pixel out to rightEdge.
                                        AxisGeometry.DrawBar(1, groupIndex, xPixel, xMinPixel, rightEdge, yPixel, yMinPixel, yMaxPixel, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), _
                                        rightBars(groupIndex), rightBarLines(groupIndex), gr)
                                    Else
                                        ' x is below the Axis(3) minimum, so the right bar spans
                                        ' from leftEdge to rightEdge. An x above the maximum draws
                                        ' nothing.
                                        AxisGeometry.DrawBar(1, groupIndex, leftEdge, leftEdge, rightEdge, yPixel, yMinPixel, yMaxPixel, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), _
                                        rightBars(groupIndex), rightBarLines(groupIndex), gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If plot.DataBar(2).Active <> 0 Then
                        'Top Bar
                        If xValue <= plot.Axis(3).Ref.Maximum Then
                            If xValue >= plot.Axis(3).Ref.Minimum Then
                                If yValue <= plot.Axis(0).Ref.Maximum Then
                                    If yValue >= plot.Axis(0).Ref.Minimum Then
                                        ' Top bar with y inside the Axis(0) range: the bar rises
                                        ' from the point's y pixel to topEdge.
                                        AxisGeometry.DrawBar(2, groupIndex, xPixel, xMinPixel, xMaxPixel, yPixel, yMinPixel, topEdge, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), _
                                        topBars(groupIndex), topBarLines(groupIndex), gr)
                                    Else
                                        ' y is below the Axis(0) minimum, so bottomEdge takes the
                                        ' place of the point's y pixel and the bar spans the full
                                        ' height. A y above the maximum draws nothing.
                                        AxisGeometry.DrawBar(2, groupIndex, xPixel, xMinPixel, xMaxPixel, bottomEdge, bottomEdge, topEdge, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), _
                                        topBars(groupIndex), topBarLines(groupIndex), gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If plot.DataBar(3).Active <> 0 Then
                        'Bottom Bar
                        If xValue <= plot.Axis(3).Ref.Maximum Then
                            If xValue >= plot.Axis(3).Ref.Minimum Then
                                If yValue >= plot.Axis(0).Ref.Minimum Then
                                    If yValue <= plot.Axis(0).Ref.Maximum Then
                                        ' Bottom bar with y inside the range: the bar runs from
                                        ' the point's y pixel down to bottomEdge.
                                        AxisGeometry.DrawBar(3, groupIndex, xPixel, xMinPixel, xMaxPixel, yPixel, bottomEdge, yMaxPixel, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), _
                                        bottomBars(groupIndex), bottomBarLines(groupIndex), gr)
                                    Else
                                        ' y is above the Axis(0) maximum, so topEdge takes the
                                        ' place of the point's y pixel and the bar spans the full
                                        ' height.
                                        AxisGeometry.DrawBar(3, groupIndex, xPixel, xMinPixel, xMaxPixel, topEdge, bottomEdge, topEdge, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), _
                                        bottomBars(groupIndex), bottomBarLines(groupIndex), gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If

                ' Lines follow the same clamping as bars. In addition, each end that touches an
                ' edge is pulled in by half the axis line width, so the data line stops at the
                ' inner side of a drawn axis line.
                If objectType = 25 Then

                    If plot.DataLine(0).Active <> 0 Then
                        'Left Line
                        If yValue >= plot.Axis(0).Ref.Minimum Then
                            If yValue <= plot.Axis(0).Ref.Maximum Then
                                If xValue >= plot.Axis(3).Ref.Minimum Then
                                    If plot.Axis(0).Line.Active = 0 Then
                                        halfWidth = 0
                                    Else
                                        ' halfWidth rounds with ties to even: width 3 gives 1.5,
                                        ' which becomes 2, and width 5 gives 2.5, which also
                                        ' becomes 2. A hidden axis line gives 0.
                                        halfWidth = CInt(plot.Axis(0).Line.Group(0).Style.Width / 2)
                                    End If
                                    If xValue <= plot.Axis(3).Ref.Maximum Then
                                        ' The left line runs from just inside the left edge to the
                                        ' point. When x is over the Axis(3) maximum it spans the
                                        ' full width instead.
                                        LineRenderer.DrawPlotLine(_LineDirection.Horizontal, leftEdge + halfWidth, _
                                        yPixel, xPixel, yPixel, groupIndex, plot.DataLine(0).Line, plot.Symbols, gr)
                                    Else
                                        LineRenderer.DrawPlotLine(_LineDirection.Horizontal, leftEdge + halfWidth, _
                                        yPixel, rightEdge - halfWidth, yPixel, groupIndex, plot.DataLine(0).Line, plot.Symbols, gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If plot.DataLine(1).Active <> 0 Then
                        'Right Line
                        If yValue >= plot.Axis(0).Ref.Minimum Then
                            If yValue <= plot.Axis(0).Ref.Maximum Then
                                If xValue <= plot.Axis(3).Ref.Maximum Then
                                    If plot.Axis(1).Line.Active = 0 Then
                                        halfWidth = 0
                                    Else
                                        halfWidth = CInt(plot.Axis(1).Line.Group(0).Style.Width / 2)
                                    End If
                                    If xValue >= plot.Axis(3).Ref.Minimum Then
                                        ' The right line runs from the point to just inside the
                                        ' right edge. When x is under the minimum it spans the
                                        ' full width.
                                        LineRenderer.DrawPlotLine(_LineDirection.Horizontal, xPixel, _
                                        yPixel, rightEdge - halfWidth, yPixel, groupIndex, plot.DataLine(1).Line, plot.Symbols, gr)
                                    Else
                                        LineRenderer.DrawPlotLine(_LineDirection.Horizontal, leftEdge + halfWidth, _
                                        yPixel, rightEdge - halfWidth, yPixel, groupIndex, plot.DataLine(1).Line, plot.Symbols, gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If plot.DataLine(2).Active <> 0 Then
                        'Top Line
                        If xValue <= plot.Axis(3).Ref.Maximum Then
                            If xValue >= plot.Axis(3).Ref.Minimum Then
                                If yValue <= plot.Axis(0).Ref.Maximum Then
                                    If plot.Axis(2).Line.Active = 0 Then
                                        halfWidth = 0
                                    Else
                                        halfWidth = CInt(plot.Axis(2).Line.Group(0).Style.Width / 2)
                                    End If
                                    If yValue >= plot.Axis(0).Ref.Minimum Then
                                        ' The top line runs from the point up to just inside
                                        ' topEdge. When y is below the minimum it starts just
                                        ' inside bottomEdge instead.
                                        LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPixel, _
                                        yPixel, xPixel, topEdge + halfWidth, groupIndex, plot.DataLine(2).Line, plot.Symbols, gr)
                                    Else
                                        LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPixel, _
                                        bottomEdge - halfWidth, xPixel, topEdge + halfWidth, groupIndex, plot.DataLine(2).Line, plot.Symbols, gr)
                                    End If
                                End If
                            End If
                        End If
                    End If


                    If plot.DataLine(3).Active <> 0 Then
                        'Bottom Line
                        If xValue <= plot.Axis(3).Ref.Maximum Then
                            If xValue >= plot.Axis(3).Ref.Minimum Then
                                If yValue >= plot.Axis(0).Ref.Minimum Then
                                    If plot.Axis(3).Line.Active = 0 Then
                                        halfWidth = 0
                                    Else
                                        halfWidth = CInt(plot.Axis(3).Line.Group(0).Style.Width / 2)
                                    End If
                                    If yValue <= plot.Axis(0).Ref.Maximum Then
                                        ' The bottom line runs from the point down to just inside
                                        ' bottomEdge. When y is above the maximum it spans the
                                        ' full height.
                                        LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPixel, _
                                        yPixel, xPixel, bottomEdge - halfWidth, groupIndex, plot.DataLine(3).Line, plot.Symbols, gr)
                                    Else
                                        LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPixel, _
                                        bottomEdge - halfWidth, xPixel, topEdge + halfWidth, groupIndex, plot.DataLine(3).Line, plot.Symbols, gr)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If

                ' A tick is drawn only when the point lies within its side's axis range, checked
                ' with IsWithin. Setting Grp before drawing selects the current group on the tick
                ' structure. GetLabelOffsets turns the edge, half line width, tick position and
                ' tick length into the tickStart and tickEnd pixels.
                If objectType = 26 Then

                    If plot.DataTick(0).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(yValue, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) Then
                            leftTicks.Grp = groupIndex
                            If plot.Axis(0).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(0).Line.Group(0).Style.Width / 2)
                            End If
                            ' The first argument is 1 for the left and top edges and 0 for the
                            ' right and bottom edges, the opposite sides of the frame.
                            ChartHelpers.GetLabelOffsets(1, _
                                                        plot.DataTick(0).Position, _
                                                        halfWidth, _
                                                        plot.DataTick(0).Length, _
                                                        leftEdge, _
                                                        tickStart, _
                                                        tickEnd)
                            ' Orientation 0 draws a horizontal tick at the point's y pixel, in the
                            ' style prepared for this group.
                            LineRenderer.DrawSimpleLine(0, tickStart, yPixel, tickEnd, yPixel, leftTicks.Group(groupIndex), gr)
                        End If
                    End If

                    If plot.DataTick(1).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(yValue, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) Then
                            rightTicks.Grp = groupIndex
                            If plot.Axis(1).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(1).Line.Group(0).Style.Width / 2)
                            End If
                            ChartHelpers.GetLabelOffsets(0, _
                                                        plot.DataTick(1).Position, _
                                                        halfWidth, _
                                                        plot.DataTick(1).Length, _
                                                        rightEdge, _
                                                        tickStart, _
                                                        tickEnd)
                            LineRenderer.DrawSimpleLine(0, tickStart, yPixel, tickEnd, yPixel, rightTicks.Group(groupIndex), gr)
                        End If
                    End If

                    If plot.DataTick(2).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(xValue, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) Then
                            topTicks.Grp = groupIndex
                            If plot.Axis(2).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(2).Line.Group(0).Style.Width / 2)
                            End If
                            ChartHelpers.GetLabelOffsets(1, _
                                                        plot.DataTick(2).Position, _
                                                        halfWidth, _
                                                        plot.DataTick(2).Length, _
                                                        topEdge, _
                                                        tickStart, _
                                                        tickEnd)
                            ' Orientation 1 draws a vertical tick at the point's x pixel.
                            LineRenderer.DrawSimpleLine(1, xPixel, tickStart, xPixel, tickEnd, topTicks.Group(groupIndex), gr)
                        End If
                    End If

                    If plot.DataTick(3).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(xValue, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) Then
                            bottomTicks.Grp = groupIndex
                            If plot.Axis(3).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(3).Line.Group(0).Style.Width / 2)
                            End If
                            ChartHelpers.GetLabelOffsets(0, _
                                                        plot.DataTick(3).Position, _
                                                        halfWidth, _
                                                        plot.DataTick(3).Length, _
                                                        bottomEdge, _
                                                        tickStart, _
                                                        tickEnd)
                            LineRenderer.DrawSimpleLine(1, xPixel, tickStart, xPixel, tickEnd, bottomTicks.Group(groupIndex), gr)
                        End If
                    End If

                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Computes a rational model: numerator = parms(1) + sum of xx(k)*parms(i) for codes 1 to 5,
    ''' and denominator = 1 + sum of xx(code-5)*parms(i) for codes 6 to 10. parms(i) is paired with
    ''' model1(i-1), one position lower, and other codes are ignored. For example, with parms(1..3)
    ''' = 2, 3, 4, model1(1) = 1, model1(2) = 6 and xx(1) = 2, the result is (2+2*3)/(1+2*4) = 8/9.
    ''' </summary>
    Public Function EvaluatePolynomial(ByVal xx() As Double, _
                                       ByVal nparms As Integer, _
                                       ByVal maxPower As Integer, _
                                       ByVal model1() As Integer, _
                                       ByVal parms() As Double) As Double
        'Evaluates the model as a ratio of numerator and denominator terms
        'xx(k)=value of term k
        'nparms=number of parameters in model
        'model1(i)=term code of each parameter
        'parms(i)=array of parameters

        Dim term As Integer
        Dim denominator As Double
        Dim numerator As Double
        Dim result As Double

        ' The result starts as the missing marker, so a missing input or a zero denominator
        ' returns it.
        result = -1.7E+308

        ' Only xx(1) is tested for missing; ComputeFitPoint fills the higher entries as powers of
        ' the same x.
        If xx(1) = -1.7E+308 Then
            Return result
        End If

        numerator = parms(1) 'constant term
        denominator = 1.0!

        For term = 2 To nparms
            Select Case model1(term - 1)
                Case 1
                    numerator = numerator + xx(1) * parms(term)
                Case 2
                    numerator = numerator + xx(2) * parms(term)
                Case 3
                    numerator = numerator + xx(3) * parms(term)
                Case 4
                    numerator = numerator + xx(4) * parms(term)
                Case 5
                    numerator = numerator + xx(5) * parms(term)
                Case 6
                    denominator = denominator + xx(1) * parms(term)
                Case 7
                    denominator = denominator + xx(2) * parms(term)
                Case 8
                    denominator = denominator + xx(3) * parms(term)
                Case 9
                    denominator = denominator + xx(4) * parms(term)
                Case 10
                    denominator = denominator + xx(5) * parms(term)
            End Select
        Next

        ' The denominator is tested for exact zero; any nonzero value, however small, is divided
        ' by.
        If Math.Abs(denominator) > 0.0 Then result = numerator / denominator

        EvaluatePolynomial = result

    End Function


    ''' <summary>
    ''' Estimates the standard error of a prediction on the transformed scale as SdErr*sqrt(|1 +
    ''' g'Cg|). Here g is the gradient of the model in each parameter and C is fit.FPT.CorrInv.
    ''' yPred must be the model value at xx with the current Beta, so that the forward differences
    ''' below measure only the step.
    ''' </summary>
    Public Function ComputePredictionStdError(ByVal xx() As Double, _
                                              ByVal yPred As Double, _
                                              ByRef fit As CurveFit.CFitType) As Double

        Dim parm As Integer
        Dim savedBeta As Double
        Dim result As Double
        Dim stepSize As Double
        Dim shifted As Double
        Dim total As Double
        Dim col As Integer
        Dim rowIdx As Integer

        result = -1.7E+308

        If xx(1) = -1.7E+308 Or yPred = -1.7E+308 Then
            Return result
        End If

        ' With no parameters there is no gradient term, and the result is SdErr alone.
        If fit.FPT.NumParms > 0 Then

            For parm = 1 To fit.FPT.NumParms
                ' The gradient stays 0 for parameters whose FixedBound is 0, and for steps whose
                ' model value comes back missing, so those parameters add nothing to total.
                fit.FPT.Gradient(parm) = 0
                If fit.FPT.FixedBound(parm) <> 0.0! Then
                    If yPred <> -1.7E+308 Then
                        'adjust the parameter
                        savedBeta = fit.FPT.Beta(parm)
                        ' The step scales with the parameter's size: with DerivStep 0.001 and Beta
                        ' 2 it is 0.001*(2+0.001) = 0.002001. The added DerivStep keeps the step
                        ' above zero when Beta is 0.
                        stepSize = fit.FPT.DerivStep * (Math.Abs(savedBeta) + fit.FPT.DerivStep)
                        fit.FPT.Beta(parm) = fit.FPT.Beta(parm) + stepSize
                        shifted = EvaluatePolynomial(xx, fit.FPT.NumParms, fit.FPT.MaxPower, fit.FPT.Model1, fit.FPT.Beta)
                        If shifted <> -1.7E+308 Then
                            fit.FPT.Gradient(parm) = (shifted - yPred) / stepSize
                        End If
                        'remove parameter adjustment
                        fit.FPT.Beta(parm) = savedBeta
                    End If
                End If
            Next

            ' The sum starts at 1, which adds the residual variance of a single new observation to
            ' the parameter term. Abs guards the square root against a slightly negative total.
            total = 1.0!
            For rowIdx = 1 To fit.FPT.NumParms
                For col = 1 To fit.FPT.NumParms
                    total = total + fit.FPT.Gradient(col) * fit.FPT.Gradient(rowIdx) * fit.FPT.CorrInv(rowIdx, col)
                Next
            Next

            result = fit.FPT.SdErr * Math.Sqrt(Math.Abs(total))

        Else
            result = fit.FPT.SdErr
        End If

        ComputePredictionStdError = result

    End Function

    ''' <summary>
    ''' Fills func with the fitted value FVal and the prediction limits LPL and UPL at one x, using
    ''' the coefficients in fit.FPT. When FuncType is 1, the model works on transformed values
    ''' (XTran and YTran) and results are mapped back to the raw scale. When FuncType is 2, the raw
    ''' x is used and the fitted values are returned as they are.
    ''' </summary>
    Public Sub ComputeFitPoint(ByRef func As CurveFit.FuncDataType, _
                               ByRef fit As CurveFit.CFitType)

        Dim lower As Double
        Dim upper As Double
        Dim stdErr As Double
        Dim powers() As Double
        Dim product As Double
        Dim xValue As Double
        Dim idx As Integer

        ' powers(k) will hold x^k for k from 1 to MaxPower, so MaxPower must not exceed 5. Entry 0
        ' is unused by EvaluatePolynomial.
        ReDim powers(5)
        powers(0) = 0
        powers(1) = 0
        powers(2) = 0
        powers(3) = 0
        powers(4) = 0
        powers(5) = 0

        ' Outputs start as missing so that any early exit leaves them marked missing. LCL and UCL
        ' are not computed further in this method.
        func.FVal = -1.7E+308
        func.LCL = -1.7E+308
        func.UCL = -1.7E+308

        ' A missing XTran ends the call for both function types, including FuncType 2, which
        ' otherwise reads XVal.
        If func.XTran = -1.7E+308 Then Exit Sub

        product = 1.0!
        Select Case fit.FPT.FuncType
            Case 1
                xValue = func.XTran
            Case 2
                xValue = func.XVal
        End Select
        ' Running products give the powers: for x = 3 and MaxPower 3, powers becomes 3, 9, 27.
        For idx = 1 To fit.FPT.MaxPower
            product = product * xValue
            powers(idx) = product
        Next

        func.YTran = EvaluatePolynomial(powers, fit.FPT.NumParms, fit.FPT.MaxPower, fit.FPT.Model1, fit.FPT.Beta)
        Select Case fit.FPT.FuncType
            Case 1
                ' The transformed prediction is mapped back through the transform numbered
                ' YTransNo, and a bias correction from Sgm2 and LogSgm2 is applied only when
                ' fit.Bias is set.
                func.YRaw = CurveFitMath.InverseTransform(fit.FPT.YTransNo, func.YTran)
                If fit.Bias Then
                    func.YRaw = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, func.YRaw, fit.FPT.Sgm2, fit.FPT.LogSgm2)
                End If
                func.FVal = func.YRaw
            Case 2
                func.FVal = func.YTran
        End Select

        ' If FuncType is neither 1 nor 2, FVal is never set and is still missing, so the method
        ' exits here with missing limits.
        If func.FVal = -1.7E+308 Then
            func.LPL = -1.7E+308
            func.UPL = -1.7E+308
            Exit Sub
        End If

        ' The limits are computed on the transformed scale as YTran plus or minus TV times the
        ' error: YTran 2, TV 2 and stdErr 0.5 give 1 and 3.
        stdErr = ComputePredictionStdError(powers, func.YTran, fit)
        If func.YTran = -1.7E+308 Then
            func.LPL = -1.7E+308
            func.UPL = -1.7E+308
        Else
            upper = func.YTran + fit.FPT.TV * stdErr
            lower = func.YTran - fit.FPT.TV * stdErr
            If fit.FPT.FuncType = 1 Then
                ' Each limit is mapped back and bias-corrected in the same way as the prediction
                ' itself.
                lower = CurveFitMath.InverseTransform(fit.FPT.YTransNo, lower)
                If fit.Bias Then
                    lower = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, lower, fit.FPT.Sgm2, fit.FPT.LogSgm2)
                End If
                upper = CurveFitMath.InverseTransform(fit.FPT.YTransNo, upper)
                If fit.Bias Then
                    upper = CurveFitMath.ApplyBiasTransform(fit.FPT.YTransNo, upper, fit.FPT.Sgm2, fit.FPT.LogSgm2)
                End If
                ' A decreasing back-transform can reverse the order of the two limits, so they are
                ' swapped to keep LPL at or below UPL.
                If upper < lower Then
                    MathHelper.Swap(upper, lower)
                End If
            End If
            func.LPL = lower
            func.UPL = upper
        End If

    End Sub

End Module
End Namespace
