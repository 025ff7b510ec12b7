Imports System.ComponentModel
Imports BRAVATRO.Enums
Imports Charting.ChartStructures

Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Draws one data layer of the chart. plotType 22 with an active sunflower draws binned density
    ''' petals; 24 draws data bars, 25 data lines and 26 ticks, each for edges 0 to 3 (left, right,
    ''' bottom, top). points is read from index 1 to N, so index 0 is never used and the array needs
    ''' at least N + 1 elements. The run stops early, leaving a partly drawn canvas, when
    ''' cancellation is pending at one of its checks.
    ''' </summary>
    Public Sub DrawPlot(ByVal plotType As Integer, ByVal points() As PlotArrayType, ByRef plot As ScatterPlotType, ByRef canvas As System.Drawing.Graphics, ByRef worker As BackgroundWorker)

        '****************************************************************************************
        'program   : DrawPlot
        '
        'purpose:   Create bar/line data, tick, and frames.
        '           This is the
        '           guts of the plot routine -- everything is plotted here.
        '****************************************************************************************
        Dim grp As Integer
        Dim xPos As Integer
        Dim yPos As Integer
        Dim xValue As Double
        Dim yValue As Double
        Dim xLeft As Double
        Dim xRight As Double
        Dim pixXRight As Integer
        Dim pixXLeft As Integer
        Dim yPix As Integer
        Dim pixYMax As Integer
        Dim xPix As Integer
        Dim pixYMin As Integer
        Dim xPixF As Single, yPixF As Single
        Dim halfWidth As Integer
        Dim px1 As Integer, py1 As Integer
        Dim barActive As Integer, tickActive As Integer
        Dim yMax As Double, yMin As Double
        Dim iXB As Double, iYB As Double
        Dim pX As Integer, pY As Integer
        Dim pLftNew As Integer, pRgtNew As Integer, pTopNew As Integer, pBotNew As Integer
        Dim leftBars() As BarType, leftBarLines() As LineGroupsStructure
        Dim rightBars() As BarType, rightBarLines() As LineGroupsStructure
        Dim bottomBars() As BarType, bottomBarLines() As LineGroupsStructure
        Dim topBars() As BarType, topBarLines() As LineGroupsStructure
        Dim numGroups As Integer = plot.PlotData.NumGroups
        Dim N As Integer = plot.PlotData.N
        ' A zero or negative group count is raised to 1, so the bar setup and the tick group loop
        ' always cover at least one group.
        If numGroups < 1 Then numGroups = 1

        'define local variables
        If (plot.SunFlower.Active <> _ActivateType.Inactive) And (plotType = 22) Then
            'Added Mar 05--draw the Sunflower!
            'I'm abusing this a little bit.. ignoring all other conditions
            'so e.g. you can't have a flower and a grouping variable active
            'at the same time.
            Dim axMax, axMin, ayMax, ayMin As Double
            Dim sunMax = 0
            ' The bin grid spans the reference range of Axis(3) across and of Axis(0) up. The x
            ' values below are scaled with the Axis(2) settings.
            axMax = plot.Axis(3).Ref.Maximum
            axMin = plot.Axis(3).Ref.Minimum
            ayMax = plot.Axis(0).Ref.Maximum
            ayMin = plot.Axis(0).Ref.Minimum
            'Allocate memory for an array to hold the count at each point in the grid.
            Dim Matrix(plot.SunFlower.NumXBins, plot.SunFlower.NumYBins) As Integer
            ' Bin widths in axis units: a range of 0 to 10 over 5 bins gives 2 per bin.
            iYB = (ayMax - ayMin) / plot.SunFlower.NumYBins
            iXB = (axMax - axMin) / plot.SunFlower.NumXBins
            If (worker.CancellationPending = True) Then Exit Sub

            For row = 1 To N
                'Check for user abort if over 1000 rows.. 
                If (row Mod 1000 = 0) Then ' Abort sloppily...
                    If (worker.CancellationPending = True) Then Exit Sub
                End If
                xValue = AxisRangeCalculator.TransformValue(points(row).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                yValue = AxisRangeCalculator.TransformValue(points(row).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                'initialize the group pointer position
                grp = Math.Abs(points(row).Group)
                If (grp = 0) Then grp = 1

                ' Rows where either scaled coordinate equals -1.7E+308 are skipped and add nothing
                ' to the bins.
                If ((xValue <> -1.7E+308) And (yValue <> -1.7E+308)) Then
                    If (plot.SunFlower.Active <> _ActivateType.Inactive) And (plotType = 22) Then
                        Dim iBinx, iBiny As Double
                        ' Bin numbers are the scaled position rounded up, so a value exactly on a
                        ' bin edge falls into the lower bin. With axMin 0 and iXB 2, x = 5 goes to
                        ' bin 3 and x = 4 to bin 2.
                        iBinx = (xValue - axMin) / iXB
                        iBiny = (yValue - ayMin) / iYB
                        xPos = Int(iBinx)
                        yPos = Int(iBiny)
                        If (iBinx - xPos <> 0) Then
                            xPos = xPos + 1
                        End If
                        If (iBiny - yPos <> 0) Then
                            yPos = yPos + 1
                        End If
                        ' A result of 0, as for a value exactly at the minimum, is moved into bin
                        ' 1, so index 0 of each Matrix dimension is never filled. Bin indices stay
                        ' inside Matrix only while values lie within the axis range.
                        If (xPos = 0) Then
                            xPos = 1
                        End If
                        If (yPos = 0) Then
                            yPos = 1
                        End If
                        If (xPos >= 1) And (xPos <= plot.SunFlower.NumXBins) And (yPos >= 1) And (yPos <= plot.SunFlower.NumYBins) Then
                            Matrix(xPos, yPos) += 1
                            ' sunMax tracks the densest bin, which decides how many points one petal
                            ' stands for.
                            If Matrix(xPos, yPos) > sunMax Then sunMax = Matrix(xPos, yPos)
                        End If
                    End If
                End If
            Next
            Dim count As Integer
            Dim MaxCount As Double
            ' When the densest bin holds more points than MaxPetals, each petal stands for
            ' MaxCount points. MaxCount is the smallest factor with factor * MaxPetals > sunMax.
            ' The test is strict, so with MaxPetals 10 both a sunMax of 25 and a sunMax of 20 give
            ' 3. CLng keeps the product from overflowing Integer.
            If sunMax > plot.SunFlower.MaxPetals Then 'adjust
                For factor = 1 To sunMax + 1
                    If (CLng(factor) * plot.SunFlower.MaxPetals > sunMax) Then
                        MaxCount = factor
                        Exit For
                    End If
                Next
            Else
                MaxCount = 1
            End If
            'now define the big loop
            Dim ratio, pi, theta As Double
            ' pi here holds a full turn (2π), so dividing it by the petal count spreads the petals
            ' evenly around the whole circle. theta (π/2) starts the first petal straight up.
            pi = 6.28318530717958
            theta = 1.570796326794895
            Dim xp, yp As Double
            Dim dx, dy, r0, radialWidth, numLines As Integer

            ' Half a bin in pixels for each direction. \ is integer division, so the result is
            ' whole pixels. Math.Abs keeps the y half-bin positive whatever the sign of the y
            ' slope.
            dx = ((axMax - axMin) * plot.Meta.Slope(plot.Meta.iX) / plot.SunFlower.NumXBins) \ 2
            dy = Math.Abs(((ayMax - ayMin) * plot.Meta.Slope(plot.Meta.iY) / plot.SunFlower.NumYBins) \ 2)
            ' Taking the smaller half keeps a petal inside its bin in both directions.
            If (dx < dy) Then
                r0 = dx
            Else
                r0 = dy
            End If
            'Radial length
            r0 = r0 * (plot.SunFlower.NumZBins / 100.0)
            'width
            radialWidth = r0 / 2
            For xBin = 1 To plot.SunFlower.NumXBins
                ' Bin centre in axis units: axMin 0, iXB 2 and xBin 3 give 5.
                xp = axMin + (xBin - 0.5) * iXB
                ' Bin centres go to pixels through the Meta slope and intercept rather than
                ' through CalcPixel.
                xPos = xp * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
                For yBin = 1 To plot.SunFlower.NumYBins
                    yp = ayMin + (yBin - 0.5) * iYB
                    yPos = yp * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
                    ' Petals per bin are the count divided by MaxCount, rounded up. With MaxCount
                    ' 3, a bin of 7 points gives 2.33 and so 3 petals. An empty bin gives 0 petals
                    ' and draws nothing.
                    ratio = Matrix(xBin, yBin) / MaxCount
                    numLines = Int(ratio)
                    If numLines <> ratio Then numLines += 1

                    Dim slice As Double
                    If (numLines > 0) Then
                        ' slice is the angle between neighbouring petals, so 4 petals lie a
                        ' quarter turn apart.
                        slice = pi / numLines
                        'count = 1 loops over somethingI guess degenerate for 0: loop not entered
                        Dim angle As Double
                        angle = theta

                        For count = 1 To numLines
                            'end point of the petal, measured from the center of the bin
                            pX = xPos + Math.Cos(angle) * r0
                            ' Subtracting the sine makes positive angles point up, since screen y
                            ' grows downward.
                            pY = yPos - Math.Sin(angle) * r0
                            'plotting line from center outward
                            ChartAxisHelpers.DrawGroupedLine(16, xPos, yPos, pX, pY, plot.SunFlower.Line, plot.Symbols, canvas)
                            angle += slice
                        Next


                    End If
                Next
            Next
            ' The sunflower replaces every other layer, so no bars, lines or ticks are drawn in
            ' this mode.
            Exit Sub
        Else
            If (worker.CancellationPending = True) Then Exit Sub
            'define extreme values (converted to scale and orientation)
            yMin = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)   'Ymin
            xLeft = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)   'Xleft
            yMax = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)  'Ymax
            xRight = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)   'Xright

            'calculate maximum and minimum pixel values for data frames
            pixYMin = AxisGeometry.ToPixel(yMin, yMin, plot.Axis(0).Intercept, plot.Axis(0).Slope)
            pixYMax = AxisGeometry.ToPixel(yMax, yMax, plot.Axis(0).Intercept, plot.Axis(0).Slope)
            pixXLeft = AxisGeometry.ToPixel(xLeft, xLeft, plot.Axis(2).Intercept, plot.Axis(2).Slope)
            pixXRight = AxisGeometry.ToPixel(xRight, xRight, plot.Axis(2).Intercept, plot.Axis(2).Slope)

            barActive = 0
            'if the user chooses bars or lines, then set up barlines
            If (plot.DataBar(0).Active <> _ActivateType.Inactive) And (plotType = 24) Then
                barActive = 1
                'send: bar number, number of groups, bar group structure 
                'return: plotarray bar structure, plotarray bar line segments
                AxisGeometry.SetupBarLines(0, numGroups, plot.DataBar(0), leftBars, leftBarLines, plot.Symbols)
            End If

            If (plot.DataBar(1).Active <> _ActivateType.Inactive) And (plotType = 24) Then
                barActive = 1
                ' The first argument is 0 for the left and right bars and 1 for the bottom and top
                ' bars.
                AxisGeometry.SetupBarLines(0, numGroups, plot.DataBar(1), rightBars, rightBarLines, plot.Symbols)
            End If

            If (plot.DataBar(2).Active <> _ActivateType.Inactive) And (plotType = 24) Then
                barActive = 1
                AxisGeometry.SetupBarLines(1, numGroups, plot.DataBar(2), bottomBars, bottomBarLines, plot.Symbols)
            End If

            If (plot.DataBar(3).Active <> _ActivateType.Inactive) And (plotType = 24) Then
                barActive = 1
                AxisGeometry.SetupBarLines(1, numGroups, plot.DataBar(3), topBars, topBarLines, plot.Symbols)
            End If

            'add breakout for canceled run with large amounts of data
            If (worker.CancellationPending = True) Then Exit Sub

            'perform following code only if tick data being plotted
            Dim leftTicks As New LineGroupsStructure
            Dim rightTicks As New LineGroupsStructure
            Dim bottomTicks As New LineGroupsStructure
            Dim topTicks As New LineGroupsStructure

            tickActive = 0
            'define tick structures for each symbol, based on number of groups
            If (plot.DataTick(0).Active <> _ActivateType.Inactive) And (plotType = 26) Then
                tickActive = 1
                leftTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
            End If

            If (plot.DataTick(1).Active <> _ActivateType.Inactive) And (plotType = 26) Then
                tickActive = 1
                rightTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
            End If

            If (plot.DataTick(2).Active <> _ActivateType.Inactive) And (plotType = 26) Then
                tickActive = 1
                bottomTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
            End If

            If (plot.DataTick(3).Active <> _ActivateType.Inactive) And (plotType = 26) Then
                tickActive = 1
                topTicks.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
            End If

            'set up grouping structure on first tick axis to specify color, symbol, and
            'direction of ticks
            If (tickActive = 1) Then
                'send: grp, global tick array, global axis array, object color, symbollist
                'return: grouping structure
                'A modified or simplified version of the ticks for lines routine.
                '(grouypdrwthse.vb)
                For grp = 1 To numGroups

                    'you can have all 4 tick sets different so these all must be run
                    If (plot.DataTick(0).Active <> _ActivateType.Inactive) Then
                        ' tickActive is set only when plotType is 26, so every tick set filled
                        ' here was initialised above. The four Active tests are each repeated
                        ' because any mix of tick sets can be on.
                        LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(0), leftTicks, plot.Axis(0).Line.Group(0), plot.Symbols, 180.0)
                    End If
                    If (plot.DataTick(1).Active <> _ActivateType.Inactive) Then
                        LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(1), rightTicks, plot.Axis(1).Line.Group(0), plot.Symbols, 180.0)
                    End If
                    If (plot.DataTick(2).Active <> _ActivateType.Inactive) Then
                        LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(2), bottomTicks, plot.Axis(2).Line.Group(0), plot.Symbols, 90.0)
                    End If
                    If (plot.DataTick(3).Active <> _ActivateType.Inactive) Then
                        LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(3), topTicks, plot.Axis(3).Line.Group(0), plot.Symbols, 90.0)
                    End If
                Next
            End If

            'subtract scale for extended scales
            pLftNew = pixXLeft - plot.Meta.iExtend(0)
            pRgtNew = pixXRight + plot.Meta.iExtend(1)
            pBotNew = pixYMax - plot.Meta.iExtend(3)
            pTopNew = pixYMin + plot.Meta.iExtend(2)

            'plot data based on type (bar, line, tick, frame)
            'cycle through each data value
            For row = 1 To N
                If (row Mod 1000 = 0) Then ' Abort sloppily...
                    If (worker.CancellationPending = True) Then Exit Sub
                End If
                ' Define the x and y axes & convert them to the scale if different...
                xValue = AxisRangeCalculator.TransformValue(points(row).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                yValue = AxisRangeCalculator.TransformValue(points(row).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)

                grp = Math.Abs(points(row).Group)
                If (grp = 0) Then grp = 1

                If ((xValue <> -1.7E+308) And (yValue <> -1.7E+308)) Then

                    'capture x and y pixel positions
                    xPixF = AxisGeometry.ToPixel(xValue, xValue, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                    yPixF = AxisGeometry.ToPixel(yValue, yValue, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                    ' The Single pixel positions are rounded to whole pixels here.
                    xPix = xPixF
                    yPix = yPixF

                    'start with bars
                    If plotType = 24 Then

                        'calculate bar/tick height based on line direction
                        'puts a small data line thru each point if no line direction
                        'plots a horizontal data line thru 2nd axis if line direction

                        'code for the left data bar
                        If (plot.DataBar(0).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges

                            If (((((yValue >= plot.Axis(0).Ref.Minimum)) And ((yValue <= plot.Axis(0).Ref.Maximum))) And ((xValue >= plot.Axis(3).Ref.Minimum)))) Then
                                'prevent error in DrawBar
                                If (plot.Axis(0).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(0).Line.Group(0).Style.Width / 2.0
                                End If
                                ' Left bars need y within range and x at least the minimum. A
                                ' point past the x maximum is not dropped; its bar runs to the
                                ' extended right edge pRgtNew instead of xPix.
                                If (xValue <= plot.Axis(3).Ref.Maximum) Then
                                    Call AxisGeometry.DrawBar(0, grp, xPix, pLftNew, pixXRight, yPix, pixYMin, pixYMax, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), leftBars(grp), leftBarLines(grp), canvas)
                                Else
                                    Call AxisGeometry.DrawBar(0, grp, pRgtNew, pLftNew, pRgtNew, yPix, pixYMin, pixYMax, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), leftBars(grp), leftBarLines(grp), canvas)
                                End If

                            End If
                        End If

                        'code for the right data bar
                        If (plot.DataBar(1).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges
                            If (((((yValue >= plot.Axis(0).Ref.Minimum)) And ((yValue <= plot.Axis(0).Ref.Maximum))) And ((xValue <= plot.Axis(3).Ref.Maximum)))) Then
                                If (plot.Axis(1).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(1).Line.Group(0).Style.Width / 2.0
                                End If
                                ' A point left of the x range gets a bar drawn from the extended
                                ' left edge pLftNew.
                                If (xValue >= plot.Axis(3).Ref.Minimum) Then
                                    Call AxisGeometry.DrawBar(1, grp, xPix, pixXLeft, pRgtNew, yPix, pixYMin, pixYMax, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), rightBars(grp), rightBarLines(grp), canvas)
                                Else
                                    Call AxisGeometry.DrawBar(1, grp, pLftNew, pLftNew, pRgtNew, yPix, pixYMin, pixYMax, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), rightBars(grp), rightBarLines(grp), canvas)

                                End If
                            End If
                        End If

                        'code for the bottom data bar
                        If (plot.DataBar(2).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges
                            If (((((xValue <= plot.Axis(3).Ref.Maximum)) And ((xValue >= plot.Axis(3).Ref.Minimum))) And ((yValue <= plot.Axis(0).Ref.Maximum)))) Then

                                If (plot.Axis(2).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(2).Line.Group(0).Style.Width / 2.0
                                End If
                                ' A point below the y range is pinned to pTopNew instead of its
                                ' own y pixel.
                                If (yValue >= plot.Axis(0).Ref.Minimum) Then
                                    Call AxisGeometry.DrawBar(2, grp, xPix, pixXLeft, pixXRight, yPix, pixYMin, pBotNew, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), bottomBars(grp), bottomBarLines(grp), canvas)
                                Else
                                    Call AxisGeometry.DrawBar(2, grp, xPix, pixXLeft, pixXRight, pTopNew, pTopNew, pBotNew, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), bottomBars(grp), bottomBarLines(grp), canvas)

                                End If
                            End If
                        End If

                        'code for the top data bar
                        If (plot.DataBar(3).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges
                            If (((((xValue <= plot.Axis(3).Ref.Maximum)) And ((xValue >= plot.Axis(3).Ref.Minimum))) And ((yValue >= plot.Axis(0).Ref.Minimum)))) Then
                                If (plot.Axis(3).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(3).Line.Group(0).Style.Width / 2.0
                                End If
                                ' A point above the y range is pinned to pBotNew instead of its
                                ' own y pixel.
                                If (yValue <= plot.Axis(0).Ref.Maximum) Then
                                    Call AxisGeometry.DrawBar(3, grp, xPix, pixXLeft, pixXRight, yPix, pTopNew, pixYMax, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), topBars(grp), topBarLines(grp), canvas)
                                Else
                                    Call AxisGeometry.DrawBar(3, grp, xPix, pixXLeft, pixXRight, pBotNew, pTopNew, pBotNew, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), topBars(grp), topBarLines(grp), canvas)
                                End If
                            End If
                        End If
                    End If

                    'if user chooses line, then set up line
                    If (plotType = 25) Then
                        'make sure data value within data ranges

                        'code for the left line
                        If (plot.DataLine(0).Active <> _ActivateType.Inactive) Then
                            If (((((yValue >= plot.Axis(0).Ref.Minimum)) And ((yValue <= plot.Axis(0).Ref.Maximum))) And ((xValue >= plot.Axis(3).Ref.Minimum)))) Then

                                ' Half the axis line width, rounded to whole pixels (width 3 gives
                                ' 2), pulls the line end in from the frame edge so the data line
                                ' stops short of the axis line. An inactive axis line gives 0.
                                If (plot.Axis(0).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(0).Line.Group(0).Style.Width / 2.0
                                End If
                                ' Past the right end of the range, the line is clipped at the
                                ' extended right edge.
                                If (xValue <= plot.Axis(3).Ref.Maximum) Then
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, pLftNew + halfWidth, yPix, xPix, yPix, grp, plot.DataLine(0).Line, plot.Symbols, canvas)
                                Else
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, pLftNew + halfWidth, yPix, pRgtNew - halfWidth, yPix, grp, plot.DataLine(0).Line, plot.Symbols, canvas)
                                End If
                            End If
                        End If

                        'code for the right data line
                        If (plot.DataLine(1).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges

                            If (((((yValue >= plot.Axis(0).Ref.Minimum)) And ((yValue <= plot.Axis(0).Ref.Maximum))) And ((xValue <= plot.Axis(3).Ref.Maximum)))) Then
                                If (plot.Axis(1).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(1).Line.Group(0).Style.Width / 2.0
                                End If
                                ' Left of the range, the line spans the whole extended frame
                                ' width.
                                If (xValue >= plot.Axis(3).Ref.Minimum) Then
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, xPix, yPix, pRgtNew - halfWidth, yPix, grp, plot.DataLine(1).Line, plot.Symbols, canvas)
                                Else
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, pLftNew + halfWidth, yPix, pRgtNew - halfWidth, yPix, grp, plot.DataLine(1).Line, plot.Symbols, canvas)
                                End If
                            End If
                        End If

                        'code for the bottom data line
                        If (plot.DataLine(2).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges
                            If (((((xValue <= plot.Axis(3).Ref.Maximum)) And ((xValue >= plot.Axis(3).Ref.Minimum))) And ((yValue <= plot.Axis(0).Ref.Maximum)))) Then

                                If (plot.Axis(2).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(2).Line.Group(0).Style.Width / 2.0
                                End If
                                ' Below the range, the vertical line spans the whole extended
                                ' frame height.
                                If (yValue >= plot.Axis(0).Ref.Minimum) Then
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPix, yPix, xPix, pBotNew + halfWidth, grp, plot.DataLine(2).Line, plot.Symbols, canvas)
                                Else
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPix, pTopNew - halfWidth, xPix, pBotNew + halfWidth, grp, plot.DataLine(2).Line, plot.Symbols, canvas)

                                End If
                            End If
                        End If

                        'code for the top data line
                        If (plot.DataLine(3).Active <> _ActivateType.Inactive) Then
                            'make sure data value within data ranges
                            If (((((xValue <= plot.Axis(3).Ref.Maximum)) And ((xValue >= plot.Axis(3).Ref.Minimum))) And ((yValue >= plot.Axis(0).Ref.Minimum)))) Then
                                If (plot.Axis(3).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(3).Line.Group(0).Style.Width / 2.0
                                End If
                                ' Above the range, the vertical line spans the whole extended
                                ' frame height.
                                If (yValue <= plot.Axis(0).Ref.Maximum) Then
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPix, yPix, xPix, pTopNew - halfWidth, grp, plot.DataLine(3).Line, plot.Symbols, canvas)
                                Else
                                    Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, xPix, pTopNew - halfWidth, xPix, pBotNew + halfWidth, grp, plot.DataLine(3).Line, plot.Symbols, canvas)
                                End If
                            End If
                        End If
                    End If 'dtaline

                    'if user chooses tick marks
                    If (plotType = 26) Then
                        'make sure data value within data ranges

                        'code for the left tick
                        If (plot.DataTick(0).Active <> _ActivateType.Inactive) Then
                            ' Left and right ticks test only y, and bottom and top ticks only x,
                            ' so a tick is drawn even when the point's other coordinate lies
                            ' outside the frame.
                            If (AxisRangeCalculator.IsWithin(yValue, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) = True) Then
                                'send: group structure
                                'return: group number, point structure
                                leftTicks.Grp = grp

                                If (plot.Axis(0).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(0).Line.Group(0).Style.Width / 2.0
                                End If

                                'send: tick # (1st=0, 2nd=1, 3rd=2, etc.), tick structure, left or right pixel of the line, line width
                                'return: left/tick, top, right/bottom
                                GetLabelOffsets(1, plot.DataTick(0).Position, halfWidth, plot.DataTick(0).Length, pLftNew, px1, py1)
                                'send: direction, pix1, pix mid, pix2, loc mid, tick structure, object number, linedata structure
                                Call LineRenderer.DrawSimpleLine(0, px1, yPix, py1, yPix, leftTicks.Group(grp), canvas)
                            End If
                        End If

                        'code for the right tick
                        If (plot.DataTick(1).Active <> _ActivateType.Inactive) Then
                            If (AxisRangeCalculator.IsWithin(yValue, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) = True) Then
                                rightTicks.Grp = grp
                                If (plot.Axis(1).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(1).Line.Group(0).Style.Width / 2.0
                                End If

                                'send: tick # (1st=0, 2nd=1, 3rd=2, etc.), tick structure, left or right pixel of the line, line width
                                'return: left/tick, top, right/bottom
                                GetLabelOffsets(0, plot.DataTick(1).Position, halfWidth, plot.DataTick(1).Length, pRgtNew, px1, py1)
                                'send: direction, pix1, pix mid, pix2, loc mid, tick structure, object number, linedata structure
                                Call LineRenderer.DrawSimpleLine(0, px1, yPix, py1, yPix, rightTicks.Group(grp), canvas)
                            End If
                        End If

                        'code for the bottom tick
                        If (plot.DataTick(2).Active <> _ActivateType.Inactive) Then
                            If (AxisRangeCalculator.IsWithin(xValue, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) = True) Then
                                bottomTicks.Grp = grp
                                If (plot.Axis(2).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(2).Line.Group(0).Style.Width / 2.0
                                End If

                                'send: tick # (1st=0, 2nd=1, 3rd=2, etc.), tick structure, left or right pixel of the line, line width
                                'return: left/tick, top, right/bottom
                                GetLabelOffsets(1, plot.DataTick(2).Position, halfWidth, plot.DataTick(2).Length, pBotNew, px1, py1)
                                'send: direction, pix1, pix mid, pix2, loc mid, tick structure, object number, linedata structure
                                Call LineRenderer.DrawSimpleLine(1, xPix, px1, xPix, py1, bottomTicks.Group(grp), canvas)
                            End If
                        End If

                        'code for the top tick
                        If (plot.DataTick(3).Active <> _ActivateType.Inactive) Then
                            If (AxisRangeCalculator.IsWithin(xValue, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) = True) Then
                                topTicks.Grp = grp
                                If (plot.Axis(3).Line.Active = _ActivateType.Inactive) Then
                                    halfWidth = 0
                                Else
                                    halfWidth = plot.Axis(3).Line.Group(0).Style.Width / 2.0
                                End If

                                'send: tick # (1st=0, 2nd=1, 3rd=2, etc.), tick structure, left or right pixel of the line, line width
                                'return: left/tick, top, right/bottom
                                GetLabelOffsets(0, plot.DataTick(3).Position, halfWidth, plot.DataTick(3).Length, pTopNew, px1, py1)
                                'send: direction, pix1, pix mid, pix2, loc mid, tick structure, object number, linedata structure
                                Call LineRenderer.DrawSimpleLine(1, xPix, px1, xPix, py1, topTicks.Group(grp), canvas)
                            End If
                        End If
                    End If
                End If
            Next

        End If

    End Sub

End Module
End Namespace
