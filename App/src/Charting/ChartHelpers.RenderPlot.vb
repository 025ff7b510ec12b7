' Draws one overlay layer of a scatter plot onto a Graphics surface, picked by plotType: 22 draws
' a sunflower density plot when Sun is active, 24 draws data bars, 25 draws data lines and 26
' draws data ticks, each on up to four sides. Each point's X and Y go through the scale transform
' of Axis(2) and Axis(0), and a result of -1.7E+308 makes the point be skipped. The sunflower path
' counts points into a grid, draws petals per cell and returns; the other paths first prepare
' per-group line styles and widened frame bounds, then loop over the points once. The
' BackgroundWorker is polled before each phase and every 1000 points, and a cancel exits at once,
' leaving whatever was drawn so far on the surface.
Imports RENLEVO1
Imports System.Drawing.Imaging
Imports System.Math
Imports TXTextControl
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports BRAVATRO.Enums


Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' points is read from index 1 to plot.PD.N, so element 0 is never used and the array must hold
    ''' at least N+1 entries. Only the side settings whose Active flag is set and whose plotType
    ''' matches are drawn, and the actual bar, line and tick drawing is done by AxisGeometry,
    ''' LineRenderer and ChartAxisHelpers; this routine picks the calls and their pixel coordinates.
    ''' </summary>
    Public Sub RenderPlot(ByVal plotType As Integer, ByVal points As ChartStructures.PlotArrayType(), ByVal plot As BarAreaPlots.BAPlotType, ByRef gr As System.Drawing.Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim halfWidth As Integer
        'Bottom side bars
        Dim bars3 As ChartStructures.BarType() = Nothing
        Dim barGroups3 As ChartStructures.LineGroupsStructure() = Nothing
        Dim tick3 As ChartStructures.LineGroupsStructure
        Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double
        Dim grp As Integer, hasTicks As Integer
        Dim pxMax As Integer, pxMin As Integer, pyMax As Integer, pyMin As Integer
        'Top side bars
        Dim bars0 As ChartStructures.BarType() = Nothing
        Dim barGroups0 As ChartStructures.LineGroupsStructure() = Nothing
        Dim tick0 As ChartStructures.LineGroupsStructure
        Dim pointCount As Integer
        Dim numGroups As Integer = plot.PD.NumGroups
        pointCount = plot.PD.N
        ' numGroups is raised to at least 1 so the per-group setup for bars and ticks still
        ' prepares one group when none are defined.
        If numGroups < 1 Then numGroups = 1

        'Right side bars
        Dim bars1 As ChartStructures.BarType() = Nothing
        Dim barGroups1 As ChartStructures.LineGroupsStructure() = Nothing
        Dim tick1 As ChartStructures.LineGroupsStructure
        Dim tickStart As Integer = 0, tickEnd As Integer = 0
        'Left side bars
        Dim bars2 As ChartStructures.BarType() = Nothing
        Dim barGroups2 As ChartStructures.LineGroupsStructure() = Nothing
        Dim tick2 As ChartStructures.LineGroupsStructure
        Dim boundX1 As Integer, boundX2 As Integer
        Dim xVal As Double
        Dim boundY1 As Integer, boundY2 As Integer
        Dim yVal As Double, startAngle As Double
        Dim halfCellX As Integer, halfCellY As Integer, maxCount As Integer, petals As Integer
        Dim petalUnit As Double = 0
        Dim endX As Integer, endY As Integer, radius As Integer
        Dim bins As Integer(,)
        Dim binXPos As Double
        Dim cellX As Integer
        Dim xAxisMax As Double, xAxisMin As Double, binYPos As Double
        Dim cellY As Integer
        Dim yAxisMax As Double, yAxisMin As Double, petalRatio As Double, angleStep As Double, angle As Double, fullCircle As Double, binWidthX As Double, centerX As Double, binWidthY As Double, centerY As Double
        Dim idx As Integer, k As Integer, ix As Integer, iy As Integer, p As Integer, pt As Integer
        Dim pixelX As Single, pixelY As Single
        Dim ptX As Integer, ptY As Integer

        ' For plotType 22 with Sun active, this branch ends in Exit Sub, so the bar, line and tick
        ' settings are not read at all.
        If plot.Sun.Active <> 0 And plotType = 22 Then
            maxCount = 0
            ' Bin edges come from the reference range of Axis(3) for X and Axis(0) for Y, while
            ' the point values below are transformed with the scale of Axis(2) and Axis(0).
            xAxisMax = plot.Axis(3).Ref.Maximum
            xAxisMin = plot.Axis(3).Ref.Minimum
            yAxisMax = plot.Axis(0).Ref.Maximum
            yAxisMin = plot.Axis(0).Ref.Minimum
            ' VB array bounds are inclusive, so the grid is (NumXBins+1) by (NumYBins+1); index 0
            ' is never counted into, because the cell numbers worked out below start at 1.
            bins = New Integer(plot.Sun.NumXBins, plot.Sun.NumYBins) {}
            binWidthY = (yAxisMax - yAxisMin) / plot.Sun.NumYBins
            binWidthX = (xAxisMax - xAxisMin) / plot.Sun.NumXBins
            If worker.CancellationPending = True Then Exit Sub
            For idx = 1 To pointCount
                ' Cancellation is only checked every 1000 points to keep the polling cost low on
                ' large data sets.
                If idx Mod 1000 = 0 Then
                    If worker.CancellationPending = True Then Exit Sub
                End If
                xVal = AxisRangeCalculator.TransformValue(points(idx).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                yVal = AxisRangeCalculator.TransformValue(points(idx).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                grp = Abs(points(idx).Group)
                If grp = 0 Then grp = 1
                ' Points whose transformed X or Y equals -1.7E+308 are left out of the counts.
                If (xVal <> -1.7E+308 And yVal <> -1.7E+308) AndAlso (plot.Sun.Active <> 0 And plotType = 22) Then
                    binXPos = (xVal - xAxisMin) / binWidthX
                    binYPos = (yVal - yAxisMin) / binWidthY
                    ' Both range ends are inclusive, so a value exactly at the axis maximum is
                    ' counted into the last bin rather than dropped.
                    If binXPos >= 0 AndAlso binXPos <= plot.Sun.NumXBins AndAlso binYPos >= 0 AndAlso binYPos <= plot.Sun.NumYBins Then
                    cellX = CInt(Int(binXPos))
                    cellY = CInt(Int(binYPos))
                    ' This rounds the bin position up: with 10 bins over 0 to 100, x = 25 gives
                    ' 2.5 and cell 3, while x = 20 gives exactly 2.0 and stays in cell 2, so a
                    ' value on a shared edge belongs to the lower bin.
                    If binXPos - cellX <> 0 Then cellX = cellX + 1
                    If binYPos - cellY <> 0 Then cellY = cellY + 1
                    ' A value at the axis minimum gives position 0, which is moved into cell 1 so
                    ' it is still counted.
                    If cellX = 0 Then cellX = 1
                    If cellY = 0 Then cellY = 1
                    bins(cellX, cellY) = bins(cellX, cellY) + 1
                    ' maxCount holds the count of the fullest cell and drives the petal scaling
                    ' below.
                    If bins(cellX, cellY) > maxCount Then maxCount = bins(cellX, cellY)
                    End If
                End If
            Next idx
            'Calculate Max Petals
            If maxCount > plot.Sun.MaxPetals Then
                ' Finds the smallest points-per-petal k with k * MaxPetals > maxCount; for
                ' maxCount 25 and MaxPetals 10, k = 2 gives 20 and fails, k = 3 gives 30, so each
                ' petal stands for 3 points. The bound maxCount + 1 ensures the loop always finds
                ' a value.
                For k = 1 To maxCount + 1
                    ' CLng makes the product be computed as a Long.
                    If CLng(k) * plot.Sun.MaxPetals > maxCount Then
                        petalUnit = k
                        Exit For
                    End If
                Next k
            Else
                ' When no cell exceeds MaxPetals, each petal stands for one point.
                petalUnit = 1
            End If
            ' The angles are 2π and π/2, so the first petal of every cell points straight up and
            ' the rest are spread evenly round the full circle.
            fullCircle = 6.28318530717958
            startAngle = 1.570796326794895
            ' Half the pixel size of one cell, from data range times axis slope divided by bin
            ' count; \ is integer division, and the Y value is made positive because its slope can
            ' be negative.
            halfCellX = CInt(((xAxisMax - xAxisMin) * plot.Meta.Slope(plot.Meta.iX) / plot.Sun.NumXBins) \ 2)
            halfCellY = CInt(Abs(((yAxisMax - yAxisMin) * plot.Meta.Slope(plot.Meta.iY) / plot.Sun.NumYBins) \ 2))
            ' The smaller half-size is used so petals stay inside the cell in both directions; it
            ' is then scaled by NumZBins as a percentage, so halves of 20 and 15 with NumZBins 80
            ' give a radius of 12 pixels.
            If halfCellX < halfCellY Then
                radius = halfCellX
            Else
                radius = halfCellY
            End If
            'Circumference modifier
            radius = CInt(radius * (plot.Sun.NumZBins / 100))
            'Draw Petals
            For ix = 1 To plot.Sun.NumXBins
                ' Each bin is drawn at its centre, e.g. bin 3 of width 10 from 0 sits at 25,
                ' mapped to pixels with the Meta slope and intercept for iX.
                centerX = xAxisMin + (ix - 0.5) * binWidthX
                cellX = CInt(centerX * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX))
                For iy = 1 To plot.Sun.NumYBins
                    centerY = yAxisMin + (iy - 0.5) * binWidthY
                    cellY = CInt(centerY * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY))
                    ' Petal count is the cell count divided by the petal unit, rounded up, so with
                    ' a unit of 3 a cell of 25 points gets 9 petals and a cell of 1 point still
                    ' gets 1.
                    petalRatio = bins(ix, iy) / petalUnit
                    petals = CInt(Int(petalRatio))
                    If petals <> petalRatio Then petals = petals + 1
                    If petals > 0 Then
                        ' Petals are spaced by 2π divided by their count, so 4 petals point up,
                        ' left, down and right.
                        angleStep = fullCircle / petals
                        angle = startAngle
                        For p = 1 To petals
                            endX = CInt(cellX + Cos(angle) * radius)
                            ' Sine is subtracted because screen Y grows downward, which makes an
                            ' angle of π/2 point up on screen.
                            endY = CInt(cellY - Sin(angle) * radius)
                            Call ChartAxisHelpers.DrawGroupedLine(16, cellX, cellY, endX, endY, plot.Sun.Line, plot.Symbols, gr)
                            angle = angle + angleStep
                        Next p
                    End If
                Next iy
            Next ix
            ' The sunflower plot replaces the per-point drawing, so nothing else is drawn in this
            ' call.
            Exit Sub
        End If

        'Data Bar Pre-Processing
        If worker.CancellationPending = True Then Exit Sub
        ' The axis reference limits are passed through the same scale transform as the points and
        ' then turned into pixel edges of the plot frame.
        yMin = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMin = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMax = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMax = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        pyMin = CInt(AxisGeometry.ToPixel(yMin, yMin, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        pyMax = CInt(AxisGeometry.ToPixel(yMax, yMax, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        pxMin = CInt(AxisGeometry.ToPixel(xMin, xMin, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        pxMax = CInt(AxisGeometry.ToPixel(xMax, xMax, plot.Axis(2).Intercept, plot.Axis(2).Slope))

        'Prepare DataBar
        If plot.DataBar(0).Active <> 0 And plotType = 24 Then
            ' SetupBarLines fills bars0 and barGroups0 for each group; the first argument is 0 for
            ' bars 0 and 1 and 1 for bars 2 and 3. Arrays of inactive bars stay Nothing, and they
            ' are only indexed later under the same Active test with plotType 24.
            Call AxisGeometry.SetupBarLines(0, numGroups, plot.DataBar(0), bars0, barGroups0, plot.Symbols)
        End If
        If plot.DataBar(1).Active <> 0 And plotType = 24 Then
            Call AxisGeometry.SetupBarLines(0, numGroups, plot.DataBar(1), bars1, barGroups1, plot.Symbols)
        End If
        If plot.DataBar(2).Active <> 0 And plotType = 24 Then
            Call AxisGeometry.SetupBarLines(1, numGroups, plot.DataBar(2), bars2, barGroups2, plot.Symbols)
        End If
        If plot.DataBar(3).Active <> 0 And plotType = 24 Then
            Call AxisGeometry.SetupBarLines(1, numGroups, plot.DataBar(3), bars3, barGroups3, plot.Symbols)
        End If

        'Prepare Data Tick
        If worker.CancellationPending = True Then Exit Sub
        ' Each tick style is reset and then set up only if its side is active: ticks 0 and 1 are
        ' horizontal, ticks 2 and 3 vertical, all with width 1 and black.
        tick0 = Nothing
        tick1 = Nothing
        tick2 = Nothing
        tick3 = Nothing
        hasTicks = 0
        If plot.DataTick(0).Active <> 0 And plotType = 26 Then
            hasTicks = 1
            tick0.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
        End If
        If plot.DataTick(1).Active <> 0 And plotType = 26 Then
            hasTicks = 1
            tick1.InitGroups(_ObjectNumType.Group, _LineDirection.Horizontal, 1, Color.Black)
        End If
        If plot.DataTick(2).Active <> 0 And plotType = 26 Then
            hasTicks = 1
            tick2.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
        End If
        If plot.DataTick(3).Active <> 0 And plotType = 26 Then
            hasTicks = 1
            tick3.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
        End If
        If hasTicks = 1 Then
            'Establish Group Numbers
            For grp = 1 To numGroups
                ' Group styles are filled for each group from the matching axis line's first
                ' group; the last argument is 180 for the horizontal ticks 0 and 1 and 90 for the
                ' vertical ticks 2 and 3. hasTicks is only set when plotType is 26, so this loop
                ' runs only then.
                If plot.DataTick(0).Active <> 0 Then Call LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(0), tick0, plot.Axis(0).Line.Group(0), plot.Symbols, 180)
                If plot.DataTick(1).Active <> 0 Then Call LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(1), tick1, plot.Axis(1).Line.Group(0), plot.Symbols, 180)
                If plot.DataTick(2).Active <> 0 Then Call LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(2), tick2, plot.Axis(2).Line.Group(0), plot.Symbols, 90)
                If plot.DataTick(3).Active <> 0 Then Call LineRenderer.ApplySymbolGroupFill(grp, plot.DataTick(3), tick3, plot.Axis(3).Line.Group(0), plot.Symbols, 90)
            Next grp
        End If

        'Label Extend Setting
        boundX1 = pxMin - plot.Meta.iExtend(0)
        ' The frame edges are widened by the iExtend margins, e.g. pxMin 50 with iExtend(0) of 10
        ' gives boundX1 = 40; these bounds are where bars, lines and ticks start when they run to
        ' the plot edge.
        boundX2 = pxMax + plot.Meta.iExtend(1)
        boundY2 = pyMax - plot.Meta.iExtend(3)
        boundY1 = pyMin + plot.Meta.iExtend(2)

        'Draw each point
        For pt = 1 To pointCount
            If pt Mod 1000 = 0 Then
                If worker.CancellationPending = True Then Exit Sub
            End If

            xVal = AxisRangeCalculator.TransformValue(points(pt).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
            yVal = AxisRangeCalculator.TransformValue(points(pt).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
            ' The sign of the group number is dropped and 0 becomes group 1, so -3 draws in group
            ' 3; grp indexes the per-group bar and tick styles prepared above.
            grp = Abs(points(pt).Group)
            If grp = 0 Then grp = 1
            ' Points whose X or Y transform gives -1.7E+308 draw nothing in any mode.
            If xVal <> -1.7E+308 And yVal <> -1.7E+308 Then
                ' Pixel positions are worked out in Single and then rounded to whole pixels for
                ' the drawing calls.
                pixelX = CSng(AxisGeometry.ToPixel(xVal, xVal, plot.Axis(2).Intercept, plot.Axis(2).Slope))
                pixelY = CSng(AxisGeometry.ToPixel(yVal, yVal, plot.Axis(0).Intercept, plot.Axis(0).Slope))
                ptX = CInt(pixelX)
                ptY = CInt(pixelY)

                'Draw DataBar
                If plotType = 24 Then
                    If plot.DataBar(0).Active <> 0 Then
                        ' Bar 0 is drawn for points whose Y is inside the Axis(0) range and whose
                        ' X is not below the Axis(3) minimum.
                        If yVal >= plot.Axis(0).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum Then
                            If plot.Axis(0).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(0).Line.Group(0).Style.Width / 2)
                            End If
                            ' A point past the Axis(3) maximum draws its bar to boundX2 instead of
                            ' to its own X, so the bar stops at the widened frame edge.
                            If xVal <= plot.Axis(3).Ref.Maximum Then
                                Call AxisGeometry.DrawBar(0, grp, ptX, boundX1, pxMax, ptY, pyMin, pyMax, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), bars0(grp), barGroups0(grp), gr)
                            Else
                                Call AxisGeometry.DrawBar(0, grp, boundX2, boundX1, boundX2, ptY, pyMin, pyMax, plot.Axis(0).Line.Group(0).Style.Width, plot.Axis(0).Line.Active, plot.DataBar(0), bars0(grp), barGroups0(grp), gr)
                            End If
                        End If
                    End If

                    If plot.DataBar(1).Active <> 0 Then
                        ' Bar 1 mirrors bar 0: it needs X not above the Axis(3) maximum, and a
                        ' point below the minimum has its X replaced by boundX1.
                        If yVal >= plot.Axis(0).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum AndAlso xVal <= plot.Axis(3).Ref.Maximum Then
                            If plot.Axis(1).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(1).Line.Group(0).Style.Width / 2)
                            End If
                            If xVal >= plot.Axis(3).Ref.Minimum Then
                                Call AxisGeometry.DrawBar(1, grp, ptX, pxMin, boundX2, ptY, pyMin, pyMax, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), bars1(grp), barGroups1(grp), gr)
                            Else
                                Call AxisGeometry.DrawBar(1, grp, boundX1, boundX1, boundX2, ptY, pyMin, pyMax, plot.Axis(1).Line.Group(0).Style.Width, plot.Axis(1).Line.Active, plot.DataBar(1), bars1(grp), barGroups1(grp), gr)
                            End If
                        End If
                    End If

                    If plot.DataBar(2).Active <> 0 Then
                        ' Bar 2 needs X inside the Axis(3) range and Y not above the Axis(0)
                        ' maximum; a point below the minimum has its Y replaced by boundY1.
                        If xVal <= plot.Axis(3).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum Then
                            If plot.Axis(2).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(2).Line.Group(0).Style.Width / 2)
                            End If
                            If yVal >= plot.Axis(0).Ref.Minimum Then
                                Call AxisGeometry.DrawBar(2, grp, ptX, pxMin, pxMax, ptY, pyMin, boundY2, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), bars2(grp), barGroups2(grp), gr)
                            Else
                                Call AxisGeometry.DrawBar(2, grp, ptX, pxMin, pxMax, boundY1, boundY1, boundY2, plot.Axis(2).Line.Group(0).Style.Width, plot.Axis(2).Line.Active, plot.DataBar(2), bars2(grp), barGroups2(grp), gr)
                            End If
                        End If
                    End If
                    If plot.DataBar(3).Active <> 0 Then
                        ' Bar 3 needs X inside the Axis(3) range and Y not below the Axis(0)
                        ' minimum; a point above the maximum has its Y replaced by boundY2.
                        If xVal <= plot.Axis(3).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum AndAlso yVal >= plot.Axis(0).Ref.Minimum Then
                            If plot.Axis(3).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(3).Line.Group(0).Style.Width / 2)
                            End If
                            If yVal <= plot.Axis(0).Ref.Maximum Then
                                Call AxisGeometry.DrawBar(3, grp, ptX, pxMin, pxMax, ptY, boundY1, pyMax, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), bars3(grp), barGroups3(grp), gr)
                            Else
                                Call AxisGeometry.DrawBar(3, grp, ptX, pxMin, pxMax, boundY2, boundY1, boundY2, plot.Axis(3).Line.Group(0).Style.Width, plot.Axis(3).Line.Active, plot.DataBar(3), bars3(grp), barGroups3(grp), gr)
                            End If
                        End If
                    End If
                End If

                'Draw DataLine
                If plotType = 25 Then
                    If plot.DataLine(0).Active <> 0 Then
                        If yVal >= plot.Axis(0).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum Then
                            If plot.Axis(0).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                ' Half the axis line width keeps the data line from overlapping
                                ' the axis line; CInt rounds half to even, so width 3 gives 2 and
                                ' width 5 also gives 2.
                                halfWidth = CInt(plot.Axis(0).Line.Group(0).Style.Width / 2)
                            End If
                            If xVal <= plot.Axis(3).Ref.Maximum Then
                                Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, boundX1 + halfWidth, ptY, ptX, ptY, grp, plot.DataLine(0).Line, plot.Symbols, gr)
                            Else
                                Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, boundX1 + halfWidth, ptY, boundX2 - halfWidth, ptY, grp, plot.DataLine(0).Line, plot.Symbols, gr)
                            End If
                        End If
                    End If
                    If plot.DataLine(1).Active <> 0 Then
                        If yVal >= plot.Axis(0).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum AndAlso xVal <= plot.Axis(3).Ref.Maximum Then
                            If plot.Axis(1).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(1).Line.Group(0).Style.Width / 2)
                            End If
                            If xVal >= plot.Axis(3).Ref.Minimum Then
                                Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, ptX, ptY, boundX2 - halfWidth, ptY, grp, plot.DataLine(1).Line, plot.Symbols, gr)
                            Else
                                Call LineRenderer.DrawPlotLine(_LineDirection.Horizontal, boundX1 + halfWidth, ptY, boundX2 - halfWidth, ptY, grp, plot.DataLine(1).Line, plot.Symbols, gr)
                            End If
                        End If
                    End If
                    If plot.DataLine(2).Active <> 0 Then
                        If xVal <= plot.Axis(3).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum AndAlso yVal <= plot.Axis(0).Ref.Maximum Then
                            If plot.Axis(2).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(2).Line.Group(0).Style.Width / 2)
                            End If
                            If yVal >= plot.Axis(0).Ref.Minimum Then
                                Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, ptX, ptY, ptX, boundY2 + halfWidth, grp, plot.DataLine(2).Line, plot.Symbols, gr)
                            Else
                                Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, ptX, boundY1 - halfWidth, ptX, boundY2 + halfWidth, grp, plot.DataLine(2).Line, plot.Symbols, gr)
                            End If
                        End If
                    End If
                    If plot.DataLine(3).Active <> 0 Then
                        If xVal <= plot.Axis(3).Ref.Maximum AndAlso xVal >= plot.Axis(3).Ref.Minimum AndAlso yVal >= plot.Axis(0).Ref.Minimum Then
                            If plot.Axis(3).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(3).Line.Group(0).Style.Width / 2)
                            End If
                            If yVal <= plot.Axis(0).Ref.Maximum Then
                                Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, ptX, ptY, ptX, boundY1 - halfWidth, grp, plot.DataLine(3).Line, plot.Symbols, gr)
                            Else
                                Call LineRenderer.DrawPlotLine(_LineDirection.Vertical, ptX, boundY1 - halfWidth, ptX, boundY2 + halfWidth, grp, plot.DataLine(3).Line, plot.Symbols, gr)
                            End If
                        End If
                    End If
                End If

                'Draw DataTick
                If plotType = 26 Then
                    If plot.DataTick(0).Active <> 0 Then
                        ' Ticks 0 and 1 only test Y against the Axis(0) range; X is not checked
                        ' for these sides.
                        If AxisRangeCalculator.IsWithin(yVal, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) Then
                            ' Setting Grp before drawing selects this point's group in the tick
                            ' structure.
                            tick0.Grp = grp
                            If plot.Axis(0).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(0).Line.Group(0).Style.Width / 2)
                            End If
                            ' GetLabelOffsets writes tickStart and tickEnd for a tick of the given
                            ' length and position next to boundX1; the first argument is 1 for the
                            ' sides at boundX1 and boundY2 and 0 for those at boundX2 and boundY1.
                            Call GetLabelOffsets(1, plot.DataTick(0).Position, halfWidth, plot.DataTick(0).Length, boundX1, tickStart, tickEnd)
                            ' Horizontal ticks are drawn at the point's Y with the style of the
                            ' point's group; tickStart and tickEnd are shared and rewritten before
                            ' each tick.
                            Call LineRenderer.DrawSimpleLine(0, tickStart, ptY, tickEnd, ptY, tick0.Group(grp), gr)
                        End If
                    End If
                    If plot.DataTick(1).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(yVal, plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum) Then
                            tick1.Grp = grp
                            If plot.Axis(1).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(1).Line.Group(0).Style.Width / 2)
                            End If
                            Call GetLabelOffsets(0, plot.DataTick(1).Position, halfWidth, plot.DataTick(1).Length, boundX2, tickStart, tickEnd)
                            Call LineRenderer.DrawSimpleLine(0, tickStart, ptY, tickEnd, ptY, tick1.Group(grp), gr)
                        End If
                    End If
                    If plot.DataTick(2).Active <> 0 Then
                        ' Ticks 2 and 3 only test X against the Axis(3) range, not Y.
                        If AxisRangeCalculator.IsWithin(xVal, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) Then
                            tick2.Grp = grp
                            If plot.Axis(2).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(2).Line.Group(0).Style.Width / 2)
                            End If
                            Call GetLabelOffsets(1, plot.DataTick(2).Position, halfWidth, plot.DataTick(2).Length, boundY2, tickStart, tickEnd)
                            ' Vertical ticks are drawn at the point's X between the offsets worked
                            ' out from boundY2.
                            Call LineRenderer.DrawSimpleLine(1, ptX, tickStart, ptX, tickEnd, tick2.Group(grp), gr)
                        End If
                    End If
                    If plot.DataTick(3).Active <> 0 Then
                        If AxisRangeCalculator.IsWithin(xVal, plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) Then
                            tick3.Grp = grp
                            If plot.Axis(3).Line.Active = 0 Then
                                halfWidth = 0
                            Else
                                halfWidth = CInt(plot.Axis(3).Line.Group(0).Style.Width / 2)
                            End If
                            Call GetLabelOffsets(0, plot.DataTick(3).Position, halfWidth, plot.DataTick(3).Length, boundY1, tickStart, tickEnd)
                            ' Tick 3 uses boundY1 with the first GetLabelOffsets argument 0, the
                            ' same pairing as tick 1 uses with boundX2.
                            Call LineRenderer.DrawSimpleLine(1, ptX, tickStart, ptX, tickEnd, tick3.Group(grp), gr)
                        End If
                    End If
                End If
            End If
        Next pt
    End Sub
End Module
End Namespace
