Imports System.ComponentModel
Imports Charting.ChartStructures
Imports BRAVATRO.Enums

Namespace Charting
    Partial Module ContourRenderer

        Friend Sub DrawContourPlot(ByVal gridZ(,) As Double, ByVal minZ As Double, ByVal maxZ As Double, ByVal stage As Integer, ByVal data() As PlotArrayType, ByVal _
            plot As ContourPlotType, ByRef gr As Graphics, ByRef worker As BackgroundWorker)

            Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double
            Dim col As Integer, row As Integer, index As Integer, labelIndex As Integer
            Dim dataX As Double, dataY As Double, normValue As Double
            Dim scaledXMin As Double, scaledXMax As Double, scaledYMin As Double, scaledYMax As Double
            Dim px As Single, py As Single, cellX As Single, cellY As Single
            Dim plotLeft As Single, plotRight As Single, plotBottom As Single, plotTop As Single
            Dim cellWidth As Single, cellHeight As Single
            Dim cellFill As FillStructure, legendFill As FillStructure
            Dim transparency As Integer, gradTop As Integer, gradBottom As Integer, labelY As Integer
            Dim labelFraction As Double
            'CONTOURS

            If plot.ContourLines.Active <> 0 And stage = 12 Then
                ' Stage 12 draws only the contour lines and stage 13 only their labels. Each
                ' returns before the data loop, and any exception they raise is discarded.
                Try
                    Call DrawContourLines(plot, gr)
                Catch ex As Exception
                End Try
                Exit Sub
            End If

            If worker.CancellationPending Then Exit Sub
            If plot.ContourValLabs.Active <> _YesNo.No And stage = 13 Then
                Try
                    Call DrawContourLabels(plot, gr)
                Catch ex As Exception
                End Try
                Exit Sub
            End If

            If worker.CancellationPending Then Exit Sub
            ' Cancellation is checked every 1000 points. The loop runs in every stage that reaches
            ' it, but symbols are drawn only in stage 11 when ShowDataSymbol is 1.
            For index = 1 To plot.PlotData.N
                If index Mod 1000 = 0 Then
                    If worker.CancellationPending Then Exit Sub
                End If
                dataX = AxisRangeCalculator.TransformValue(data(index).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                dataY = AxisRangeCalculator.TransformValue(data(index).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                ' A scaled value of -1.7E+308 on either axis leaves the point undrawn.
                If dataX <> -1.7E+308 And dataY <> -1.7E+308 Then
                    px = AxisGeometry.ToPixel(dataX, dataX, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                    py = AxisGeometry.ToPixel(dataY, dataY, plot.Axis(0).Intercept, plot.Axis(0).Slope)

                    If stage = 11 AndAlso plot.ShowDataSymbol = 1 Then
                        Call LineRenderer.DrawSymbol(plot.DataSymbol, px, py, gr)
                    End If
                End If
            Next index

            xMin = plot.Axis(2).Ref.Minimum
            xMax = plot.Axis(2).Ref.Maximum
            yMin = plot.Axis(0).Ref.Minimum
            yMax = plot.Axis(0).Ref.Maximum

            cellFill.BrushType = 1

            ' The gradient cells, the colour bar, its labels and its title are drawn only in stage
            ' 2.
            If stage = 2 AndAlso plot.ShowGradientFill <> 0 Then
                scaledXMin = AxisRangeCalculator.TransformValue(xMin, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                scaledYMin = AxisRangeCalculator.TransformValue(yMin, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                scaledXMax = AxisRangeCalculator.TransformValue(xMax, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                scaledYMax = AxisRangeCalculator.TransformValue(yMax, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)

                plotLeft = AxisGeometry.ToPixel(scaledXMin, scaledXMin, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                plotBottom = AxisGeometry.ToPixel(scaledYMin, scaledYMin, plot.Axis(0).Intercept, plot.Axis(0).Slope)

                plotRight = AxisGeometry.ToPixel(scaledXMax, scaledXMax, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                plotTop = AxisGeometry.ToPixel(scaledYMax, scaledYMax, plot.Axis(0).Intercept, plot.Axis(0).Slope)

                'cell size ----- horizontal ------- vertical
                cellWidth = (plotRight - plotLeft) / plot.GradientResolution
                ' Each span is split into GradientResolution equal cells; a span of 100 to 500
                ' pixels at resolution 40 gives cells 10 wide. cellHeight keeps the sign of
                ' plotTop - plotBottom.
                cellHeight = (plotTop - plotBottom) / plot.GradientResolution

                'GRADIENT  fill
                With plot
                    ' Only indices 0 to GradientResolution - 1 are drawn, so the extra column and
                    ' row past the unit square in gridZ are never shown. Cell col is coloured from
                    ' the grid point at its centre.
                    For col = 0 To .GradientResolution - 1

                        For row = 0 To .GradientResolution - 1

                            cellX = plotLeft + cellWidth * col
                            cellY = plotBottom + cellHeight * row

                            normValue = NormalizeValue(gridZ(col, row), minZ, maxZ)

                            ' NormalizeValue returning -1.0E+308 marks a cell with no colour
                            ' value; it is painted white at transparency 100 instead of a gradient
                            ' colour.
                            If normValue = -1.0E+308 Then
                                cellFill.SolidColor = Color.White
                                transparency = 100
                            Else
                                cellFill.SolidColor = GetGradientColor(.GradientFill, normValue)
                                transparency = .GradientTransparency
                            End If

                            Call LineRenderer.FillCell(cellFill, cellX, cellY, cellWidth, cellHeight, transparency, gr)
                        Next row
                    Next col

                    If plot.GradientLegend.ShowGradientLegend Then

                        gradTop = plot.Meta.AxisLoc(2) - plot.Meta.iExtend(3)
                        gradBottom = plot.Meta.AxisLoc(3) + plot.Meta.iExtend(2)

                        legendFill.Gradient = plot.GradientFill.Clone()

                        legendFill.Angle = 90
                        legendFill.IsColorBar = False

                        legendFill.BrushType = 2

                        Call LineRenderer.FillLegendArea(plot.GradientTransparency, legendFill, plot.GradientLegend.Left, plot.GradientLegend.Left + plot.GradientLegend.Width, gradTop, gradBottom, gr)
                        If plot.GradientLegend.ShowFrame Then Call LineRenderer.DrawLegendFrame(plot.GradientLegend.Line, plot.GradientLegend.Left, plot.GradientLegend.Left + plot.GradientLegend.Width, gradTop, gradBottom, gr)

                        If plot.GradientLegend.ShowLabels Then
                            For labelIndex = 1 To plot.GradientLegend.NumGradientLabels
                                plot.GradientLegend.Label.Text = plot.GradientLegend.GradientLabels(labelIndex)
                                ' LabelLocation 1 sets horizontal alignment 2; any other value
                                ' sets 0.
                                If plot.GradientLegend.LabelLocation = 1 Then
                                    plot.GradientLegend.Label.HortAlign(0) = 2
                                Else
                                    plot.GradientLegend.Label.HortAlign(0) = 0
                                End If
                                ' Label values outside [minZ, maxZ] are skipped, but the alignment
                                ' set above has already been written to the shared Label.
                                If plot.GradientLegend.GradientLabelValues(labelIndex) < minZ Then Continue For
                                If plot.GradientLegend.GradientLabelValues(labelIndex) > maxZ Then Continue For
                                ' Example: minZ 0, maxZ 50 and a label value of 10 give a fraction
                                ' of 0.2, placing the label a fifth of the way from gradBottom to
                                ' gradTop.
                                labelFraction = 0
                                If maxZ <> minZ Then labelFraction = (plot.GradientLegend.GradientLabelValues(labelIndex) - minZ) / (maxZ - minZ)
                                labelY = gradBottom + labelFraction * (gradTop - gradBottom)
                                Call AxisRangeCalculator.DrawText(plot.GradientLegend.Label, plot.GradientLegend.LabelMaxLength, plot.GradientLegend.LabelMaxHeight, plot.GradientLegend.LabelLeft, labelY, 1, gr)
                            Next labelIndex
                        End If

                        If plot.GradientLegend.ShowTitle Then
                            If plot.GradientLegend.TitleOrientation = 1 Then
                                plot.GradientLegend.Title.Rotation(0) = 2
                            Else
                                plot.GradientLegend.Title.Rotation(0) = 0
                            End If
                            Call ChartHelpers.DrawTitle(plot.GradientLegend.TitleLeft, plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.GradientLegend.Title, gr)
                        End If
                    End If
                End With
            End If
        End Sub

        ' Interpolates the data onto a regular grid by inverse distance weighting.
        ' returns grid arrays gridX, gridY, gridZ and the smallest and largest grid values.
        ' gridX(NI), gridY(NJ) are the X and Y coordinates of the grid values.
        ' gridZ(NI, NJ) are the interpolated values.
        ' ObsPerGridPt is the number of observations to use in the fit for
        ' each grid point.
        Private Sub ComputeGridValues(ByVal count As Integer, ByVal data() As PlotArrayType, ByRef gridX() As Double, _
            ByRef gridY() As Double, ByRef gridZ(,) As Double, ByRef plot As ContourPlotType, ByRef minZ As Double, ByRef maxZ As Double)

            Dim distance() As Double
            Dim stepX As Double, stepY As Double
            Dim order() As Integer, numObs As Integer
            Dim gx As Double, gy As Double
            Dim dx As Double, dy As Double, weight As Double, power As Double
            Dim sumZ As Double, sumW As Double
            Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double, xRange As Double, yRange As Double
            ' Arrays are sized count + 1 because data is 1-based; element 0 is unused.
            Dim scaledX(count) As Double
            Dim k As Integer, col As Integer, row As Integer, obs As Integer
            Dim scaledY(count) As Double

            ReDim distance(count), order(count)

            ' gridZ, gridX and gridY are indexed 0 to GradientResolution, one more than the number
            ' of cells drawn.
            ReDim gridZ(plot.GradientResolution, plot.GradientResolution)
            ReDim gridX(plot.GradientResolution), gridY(plot.GradientResolution)

            ' Starting from the opposite extremes lets the first grid value set both minZ and
            ' maxZ.
            minZ = 1.0E+308
            maxZ = -1.0E+308

            'data bounds
            xMax = plot.Axis(2).Ref.Maximum 'MaxX
            yMax = plot.Axis(1).Ref.Maximum 'MaxY
            xMin = plot.Axis(2).Ref.Minimum 'MinX
            yMin = plot.Axis(1).Ref.Minimum 'MinY

            yRange = yMax - yMin
            xRange = xMax - xMin

            ' Scale the data values to (0,1).
            If count > 0 Then
                For k = 1 To count
                    ' The host is ticked every 1000 points while scaling and once per grid point
                    ' below.
                    If k Mod 1000 = 0 Then Call AppHelpers.Tick()
                    ' Scaling by the axis reference range puts both coordinates in unit-square
                    ' terms, so X and Y distances weigh alike whatever their units. For example,
                    ' with xMin 10 and xMax 30, an X of 15 becomes 0.25.
                    scaledX(k) = (data(k).X - xMin) / xRange 'scaling x to 0,1
                    scaledY(k) = (data(k).Y - yMin) / yRange 'scaling y to 0,1
                Next k
            End If

            ReDim distance(count) 'distance between data point and grid point
            ReDim order(count) 'sorted order of x,y points

            '<--------------- Interpolate the values.

            If count > plot.ObsPerGridPt Then
                ' numObs is the smaller of count and ObsPerGridPt. Only the nearest numObs points
                ' contribute to each grid value.
                numObs = plot.ObsPerGridPt
            Else
                numObs = count
            End If

            stepX = 1 / plot.GradientResolution
            stepY = 1 / plot.GradientResolution

            ' Grid points sit at cell centres. With GradientResolution 4 they fall at 0.125,
            ' 0.375, 0.625 and 0.875, and the loop's last index 4 lands at 1.125, outside the unit
            ' square.
            gy = stepY / 2

            ' Evaluate the grid points.
            For row = 0 To plot.GradientResolution
                'vert

                gx = stepX / 2

                For col = 0 To plot.GradientResolution
                    'horz
                    Call AppHelpers.Tick()

                    ' Save the distances.
                    For k = 1 To count
                        'DX and DY distance between grid and data points
                        dx = scaledX(k) - gx
                        dy = scaledY(k) - gy
                        'square them and add them
                        distance(k) = (dx * dx + dy * dy)
                    Next k

                    ' Sort the distances, finding the smallest ones first.
                    Call RankUtilities.SortIndices2(count, distance, order)

                    ' Use the smallest ones to interpolate.
                    sumZ = 0
                    sumW = 0
                    ' Relies on SortIndices2 leaving order(1..count) as data indices by ascending
                    ' distance, so order(1) is the nearest point.
                    For obs = 1 To numObs

                        ' distance holds the squared distance, so the weight is
                        ' 1/d^(2*SmoothFactor). With SmoothFactor 1, a point twice as far away
                        ' counts a quarter as much.
                        power = Math.Abs(distance(order(obs))) ^ plot.SmoothFactor
                        ' A data point lying exactly on the grid point would give a zero power and
                        ' a division by zero. The floor of 1.0E-20 gives it a weight of 1.0E+20
                        ' instead, so its Z dominates the result.
                        If power < 1.0E-20 Then power = 1.0E-20
                        weight = 1 / power
                        'sumz
                        sumZ += data(order(obs)).Z * weight
                        'sumw
                        sumW = sumW + weight
                    Next obs

                    ' Calculate the interpolated value.
                    gridZ(col, row) = sumZ / sumW

                    ' With no data, numObs is 0 and sumZ/sumW is 0/0, so gridZ holds NaN. NaN
                    ' fails both comparisons, so minZ and maxZ then keep their starting extremes.
                    If gridZ(col, row) > maxZ Then maxZ = gridZ(col, row)
                    If gridZ(col, row) < minZ Then minZ = gridZ(col, row)
                    ' Save the grid coordinates.
                    gridX(col) = gx * xRange + xMin
                    gridY(row) = gy * yRange + yMin

                    '<--- end of interpolate

                    gx += stepX
                Next col
                gy = gy + stepY
            Next row
        End Sub

        ''' <summary>
        ''' position is ByRef, so clamping it to [0, 1] also changes the caller's variable. The
        ''' blend holds gradient.N + 2 stops, indices 0 to gradient.N + 1.
        ''' </summary>
        Public Function GetGradientColor(ByVal gradient As GradientStructure, ByRef position As Double) As Color

            'get the color at the position [0,1]
            'from the gradient structure (gradient.N colors)
            Dim blend As New System.Drawing.Drawing2D.ColorBlend(gradient.N + 2)
            Call ChartHelpers.BuildColorBlendFromGradient(blend, gradient)

            Dim k, lower, upper, last As Integer
            Dim result As Color
            Dim fraction As Double

            'if position<0 or position>1 set it to 0 or 1
            If position < 0 Then position = 0
            If position > 1 Then position = 1
            ' Find the colors that surround this value.
            last = gradient.N + 1

            ' Make sure the value is within range.
            If position = 0.0 Then Return (blend.Colors(0))
            If position = 1.0 Then Return (blend.Colors(last))

            ' Find the values at the beginning and end of
            ' this section of the color array.
            For k = 1 To last
                ' See if position is between values k-1 and k
                If position <= blend.Positions(k) Then
                    ' upper is the first stop whose position is at or above the value; this
                    ' assumes the stop positions ascend.
                    upper = k
                    Exit For
                End If
            Next k

            ' Set lower equal to the position of the first value.
            lower = upper - 1

            ' When two stops share a position, the colour of the upper one is used, which avoids a
            ' 0/0 fraction.
            If blend.Positions(lower) = blend.Positions(upper) Then Return blend.Colors(upper)

            ' Get the fraction of the distance between the
            ' two values satisfied by position.
            fraction = (position - blend.Positions(lower)) / (blend.Positions(upper) - blend.Positions(lower))
            ' Example: with stop positions 0, 0.5 and 1 and a position of 0.75, upper is 2, lower
            ' is 1 and fraction is 0.5, so the colour lies halfway between stops 1 and 2.
            result = InterpolateColor(blend.Colors(lower), blend.Colors(upper), fraction)
            Return result

        End Function

        'gets the color at the fraction position between the begin and end colors
        Public Function InterpolateColor(ByVal startColor As System.Drawing.Color, ByVal endColor As Drawing.Color, ByVal fraction As Double) As Drawing.Color
            Dim red, green, blue As Double
            Dim r, g, b As Integer

            ' Interpolate RGB.
            Try

                ' For a fraction in [0, 1] each channel lies between the two inputs; the cap at
                ' 255 only bounds values above that. Example: red from 0 to 200 at fraction 0.25
                ' gives 50.
                red = startColor.R + (CDbl(endColor.R) - CDbl(startColor.R)) * fraction
                'remove overflow
                r = CInt(Math.Min(red, 255))
                green = startColor.G + (CDbl(endColor.G) - CDbl(startColor.G)) * fraction
                g = CInt(Math.Min(green, 255))
                blue = startColor.B + (CDbl(endColor.B) - CDbl(startColor.B)) * fraction
                b = CInt(Math.Min(blue, 255))

                ' Color.FromArgb with three components gives full opacity, so the alpha of both
                ' input colours is dropped.
                Return Color.FromArgb(CByte(r), CByte(g), CByte(b))

            Catch er As Exception

                ' Any conversion error returns startColor unchanged rather than throwing.
                Return startColor

            End Try
        End Function

        Friend Sub DrawLegend(ByVal plot As ContourPlotType, ByRef gr As Graphics)
            ' draw the legend box and the entries inside
            Dim legendBottom, legendLeft, legendRight As Integer

            legendLeft = plot.Legend.Left
            If plot.Legend.ShowLegend Then

                legendRight = plot.Legend.Left + plot.Legend.Width
                legendBottom = plot.Legend.Top + plot.Legend.Height

                If plot.Legend.ShowFill Then Call LineRenderer.FillLegendArea(plot.Legend.Transparency, plot.Legend.Fill, legendLeft, legendRight, plot.Legend.Top, legendBottom, gr)
                If plot.Legend.ShowFrame Then Call LineRenderer.DrawLegendFrame(plot.Legend.Frame, legendLeft, legendRight, plot.Legend.Top, legendBottom, gr)
                ' Sections are laid out before the entries are drawn, and both use stage 3.
                Call LegendLayout.LayoutLegendSections(3, plot.Legend, gr)
                ' draw data in legend
                Call DrawLegendEntries(3, plot, gr)
            End If

        End Sub

        Friend Sub DrawLegendEntries(ByVal stage As Integer, ByRef plot As ContourPlotType, ByRef gr As Graphics)
            'this function draws entries in the legend
            Dim k As Integer
            ' EntryId restarts at 0 on every call.
            plot.Legend.EntryId = 0

            ' print items in legend EntryOrder
            For k = 0 To plot.Legend.NumEntryOrder
                ' EntryOrder is read from index 0 to NumEntryOrder inclusive. Entry type 3 draws
                ' the extra symbols.
                Select Case plot.Legend.EntryOrder(k)
                    '0 = group title, 1 = symbol, 2 = line, 3 = Text List
                    Case 0 'plot
                        Call DrawLegendLineGroups(stage, plot.PlotData.NumGroups, plot.ContourLines.Line, plot.Legend, gr)
                    Case 1 'Symbol
                        Call LegendLayout.DrawLegendSymbols(stage, plot.Legend, plot.DataSymbol, gr)
                    Case 2 'line
                        Call LegendLayout.DrawVerticalLabels(stage, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line, gr)
                    Case 3 'text list
                        Call LegendLayout.DrawExtraSymbolEntries(stage, plot.Legend, plot.ExtraSymbols, gr)
                End Select
            Next k
        End Sub

        ' draws the legend labels and lines of the line groups
        Friend Sub DrawLegendLineGroups(ByVal stage As Integer, ByVal numGroups As Integer, ByRef lineGroups As LineGroupsStructure, ByRef legend As LegendType, ByRef gr As Graphics)
            Dim lineFormat As LineStructure
            Dim labelText As String, firstShown As Integer, lastShown As Integer
            Dim groupIndex, k, entryId As Integer

            lastShown = 0

            For k = 1 To numGroups 'num_groups
                ' find last group with valid data
                If legend.GLab(k).Show <> 0 Then lastShown = k
            Next k

            ' firstShown and lastShown stay 0 when none of groups 1 to numGroups is shown, so no
            ' entry among them is flagged first or last.
            firstShown = 0
            For k = 1 To numGroups 'num_groups
                If legend.GLab(k).Show <> 0 Then
                    firstShown = k 'index of first group with valid data
                    Exit For
                End If
            Next k

            entryId = 0
            For k = 1 To legend.NumGLab
                ' draw group labels and lines for each group
                groupIndex = legend.GroupOrder(k)
                entryId = 0
                ' And evaluates every operand, so GLab(groupIndex) is read even when groupIndex
                ' exceeds numGroups. GLab must therefore cover every index in GroupOrder.
                If legend.GLab(groupIndex).Show <> 0 And legend.ShowGroups = 1 And groupIndex <= numGroups Then
                    lineFormat = LineRenderer.GetLineFormat(groupIndex, lineGroups)
                    If legend.GLab(groupIndex).CustomLabel = 0 Then
                        'use the standard legend label
                        labelText = lineFormat.Text
                    Else
                        ' use the custom label for legend
                        labelText = legend.GLab(groupIndex).TxT.Text
                    End If
                    Call LegendLayout.DrawLegendEntry(0, stage, groupIndex, entryId, labelText, groupIndex = firstShown, groupIndex = lastShown, legend, lineFormat, gr)
                End If 'end of show
            Next k ' end of group
        End Sub

        'draws the extra symbols at their locations in the plot
        Friend Sub DrawExtraSymbols(ByVal plot As ContourPlotType, ByRef gr As Graphics)
            Dim k As Integer, scaledX As Double, scaledY As Double, py, px As Integer
            ' the locations are true scale values
            ' these values can be greater or smaller than the axis ref or scale values
            For k = 1 To plot.ExtraSymbols.NumRefs
                With plot.ExtraSymbols.Ref(k)
                    ' The product is nonzero only when both Active and Valid are nonzero, so both
                    ' flags are required.
                    If .Active * .Valid Then
                        ' get true scale values for symbol plotting location
                        scaledX = AxisRangeCalculator.TransformValue(CDbl(.LocationX), plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                        scaledY = AxisRangeCalculator.TransformValue(CDbl(.LocationY), plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                        'transform to draw coordinates
                        px = CInt(AxisGeometry.ToPixel(scaledX, scaledX, plot.Axis(2).Intercept, plot.Axis(2).Slope))
                        py = CInt(AxisGeometry.ToPixel(scaledY, scaledY, plot.Axis(0).Intercept, plot.Axis(0).Slope))
                        Call LineRenderer.DrawSymbol(plot.ExtraSymbols.Group(k), px, py, gr)
                    End If
                End With
            Next k

        End Sub

        ' sets which pair of axis will show
        Friend Sub UpdateAxisVisibility(ByRef plot As ContourPlotType)
            ' Axis(3) decides ShowAxis(0) and ShowAxis(1); Axis(0) decides ShowAxis(3) and
            ' ShowAxis(2), in that argument order.
            Call ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(3).Line.Active, plot.Axis(3).Ref.Active, plot.Meta.ShowAxis(0), plot.Meta.ShowAxis(1))
            Call ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(0).Line.Active, plot.Axis(0).Ref.Active, plot.Meta.ShowAxis(3), plot.Meta.ShowAxis(2))
        End Sub

        ' Interpolates the data onto a grid of XSlices x YSlices cells by inverse distance weighting.
        ' returns grid arrays gridX, gridY, gridZ
        ' gridX(NI), gridY(NJ) are the X and Y coordinates of the grid values.
        ' gridZ(NI, NJ) are the interpolated values.
        ' ObsPerGridPt is the number of observations to use in the fit for
        ' each grid point.
        Private Sub ComputeGridSlices(ByVal count As Integer, ByVal data() As PlotArrayType, ByRef gridX() As Double, _
            ByRef gridY() As Double, ByRef gridZ(,) As Double, ByRef plot As ContourPlotType)

            Dim distance() As Double
            Dim stepX As Double, stepY As Double
            Dim order() As Integer, numObs As Integer
            Dim gx As Double, gy As Double
            Dim dx As Double, dy As Double, weight As Double, power As Double
            Dim sumZ As Double, sumW As Double
            Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double, xRange As Double, yRange As Double
            Dim scaledX(count) As Double
            Dim k As Integer, col As Integer, row As Integer, obs As Integer
            Dim scaledY(count) As Double

            ReDim distance(count), order(count)

            ' Indices run 0 to XSlices and 0 to YSlices, so the grid has one more point than
            ' slices on each axis.
            ReDim gridZ(plot.PlotData.XSlices, plot.PlotData.YSlices)
            ReDim gridX(plot.PlotData.XSlices), gridY(plot.PlotData.YSlices)

            'data bounds
            xMax = plot.Axis(2).Ref.Maximum 'MaxX
            yMax = plot.Axis(1).Ref.Maximum 'MaxY
            xMin = plot.Axis(2).Ref.Minimum 'MinX
            yMin = plot.Axis(1).Ref.Minimum 'MinY

            yRange = yMax - yMin
            xRange = xMax - xMin

            ' Scale the data values to (0,1).
            If count > 0 Then
                For k = 1 To count
                    If k Mod 1000 = 0 Then Call AppHelpers.Tick()
                    scaledX(k) = (data(k).X - xMin) / xRange 'scaling x to 0,1
                    scaledY(k) = (data(k).Y - yMin) / yRange 'scaling y to 0,1
                Next k
            End If

            ReDim distance(count) 'distance between data point and grid point
            ReDim order(count) 'sorted order of x,y points

            '<--------------- Interpolate the values.

            If count > plot.ObsPerGridPt Then
                numObs = plot.ObsPerGridPt
            Else
                numObs = count
            End If

            stepX = 1 / plot.PlotData.XSlices
            stepY = 1 / plot.PlotData.YSlices

            ' Unlike ComputeGridValues, grid points here sit on cell edges. With 4 slices they
            ' fall at 0, 0.25, 0.5, 0.75 and 1, so the last index is on the far edge. Repeated
            ' addition of stepX can leave that last value slightly off 1.
            gy = 0

            ' Evaluate the grid points.
            For row = 0 To plot.PlotData.YSlices
                'vert

                gx = 0

                For col = 0 To plot.PlotData.XSlices
                    'horz
                    Call AppHelpers.Tick()

                    ' Save the distances.
                    For k = 1 To count
                        'DX and DY distance between grid and data points
                        dx = scaledX(k) - gx
                        dy = scaledY(k) - gy
                        'square them and add them
                        distance(k) = (dx * dx + dy * dy)
                    Next k

                    ' Sort the distances, finding the smallest ones first.
                    Call RankUtilities.SortIndices2(count, distance, order)

                    ' Use the smallest ones to interpolate.
                    sumZ = 0
                    sumW = 0
                    For obs = 1 To numObs

                        ' Same weighting as in ComputeGridValues, but no minZ or maxZ is kept
                        ' here.
                        power = Math.Abs(distance(order(obs))) ^ plot.SmoothFactor
                        If power < 1.0E-20 Then power = 1.0E-20
                        weight = 1 / power
                        'sumz
                        sumZ += data(order(obs)).Z * weight
                        'sumw
                        sumW = sumW + weight
                    Next obs

                    ' Calculate the interpolated value.
                    gridZ(col, row) = sumZ / sumW

                    ' Save the grid coordinates.
                    gridX(col) = gx * xRange + xMin
                    gridY(row) = gy * yRange + yMin

                    '<--- end of interpolate

                    gx += stepX
                Next col
                gy = gy + stepY
            Next row
        End Sub

    End Module
End Namespace
