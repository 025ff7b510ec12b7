Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ContourRenderer

    ''' <summary>
    ''' Fills levels(1 to NumGroups) with contour boundaries and sets plot.PlotData.NumGroups to
    ''' their count; index 0 is not used.
    ''' </summary>
    Private Sub BuildZLevels(ByRef levels() As Double, ByRef plot As ContourPlotType)

        'This sub determines the group boundaries for the contour plot.

        Dim numGroups As Integer
        Dim maxValue, maxHold, minValue, minHold As Double ' max/min of data and held max/min if grouping number is specified
        Dim range As Double ' range if grouping number is specified
        Dim minHeldIdx As Integer, maxHeldIdx As Integer, bothHeldIdx As Integer, autoIdx As Integer ' loop indices
        Dim sortedValues() As Double, sortOrder() As Integer, valueCount As Integer, copyIdx As Integer, sortIdx As Integer, backIdx As Integer

        If plot.PlotData.ZSliceType = ZSliceKind.Automatic Then
            maxValue = plot.ZAxis.Ref.Maximum : minValue = plot.ZAxis.Ref.Minimum
            ' -1.7E+308 marks a bound with no held value, so a held value typed as exactly that
            ' number reads the same as none.
            minHold = -1.7E+308 : maxHold = -1.7E+308

            If Len(Trim(plot.ZAxis.Ref.MinHold)) > 0 Then
                minHold = MathHelper.ReadDouble(plot.ZAxis.Ref.MinHold) : minValue = MathHelper.Larger(minHold, plot.ZAxis.Ref.DataMinNice)
            End If
            If Len(Trim(plot.ZAxis.Ref.MaxHold)) > 0 Then
                maxHold = MathHelper.ReadDouble(plot.ZAxis.Ref.MaxHold) : maxValue = MathHelper.ScaleMaxValue(maxHold, plot.ZAxis.Ref.DataMaxNice)
            End If

            If Not (minHold = -1.7E+308) Or Not (maxHold = -1.7E+308) Then
                ' In this branch the levels run from minValue to maxValue inclusive in steps of
                ' range/(numGroups - 1). For min 0, max 10 and ZSlices 4 with only the min held,
                ' the five levels are 0, 2.5, 5, 7.5 and 10.
                range = maxValue - minValue
                If Not (minHold = -1.7E+308) And (maxHold = -1.7E+308) Then
                    plot.PlotData.NumGroups = plot.PlotData.ZSlices + 1
                    numGroups = plot.PlotData.NumGroups
                    ReDim levels(numGroups)
                    levels(1) = minValue
                    For minHeldIdx = 2 To numGroups
                        levels(minHeldIdx) = minValue + range / (numGroups - 1) * (minHeldIdx - 1)
                    Next minHeldIdx
                    levels(numGroups) = maxValue
                ElseIf (minHold = -1.7E+308) And Not (maxHold = -1.7E+308) Then
                    plot.PlotData.NumGroups = plot.PlotData.ZSlices + 1
                    numGroups = plot.PlotData.NumGroups
                    ReDim levels(numGroups)
                    levels(1) = minValue
                    ' The loop stops one short because levels(numGroups) is set to maxValue just
                    ' after it.
                    For maxHeldIdx = 2 To numGroups - 1
                        levels(maxHeldIdx) = minValue + range / (numGroups - 1) * (maxHeldIdx - 1)
                    Next maxHeldIdx
                    levels(numGroups) = maxValue
                Else
                    ' With both bounds held there is one level fewer than in the other branches:
                    ' ZSlices rather than ZSlices + 1.
                    plot.PlotData.NumGroups = plot.PlotData.ZSlices
                    numGroups = plot.PlotData.NumGroups
                    ReDim levels(numGroups)
                    levels(1) = minValue
                    For bothHeldIdx = 2 To numGroups
                        levels(bothHeldIdx) = minValue + range / (numGroups - 1) * (bothHeldIdx - 1)
                    Next bothHeldIdx
                End If
            Else
                ' Without held bounds the step is range/numGroups, so maxValue itself never
                ' becomes a level. For min 0, max 10 and ZSlices 4 the levels are 0, 2, 4, 6 and
                ' 8.
                plot.PlotData.NumGroups = plot.PlotData.ZSlices + 1
                range = maxValue - minValue
                numGroups = plot.PlotData.NumGroups
                ReDim levels(numGroups)
                For autoIdx = 1 To numGroups
                    levels(autoIdx) = minValue + (autoIdx - 1) / numGroups * range
                Next autoIdx
            End If

        Else ' user-specified contour values are being used
            Dim valueList As String
            Dim delimiters As String
            Dim parsedValues() As Double

            valueList = plot.CustomContourVals
            delimiters = StringTable2.GetText(509830)
            ParserHelpers.ParseDistribution(valueList, delimiters, Double.MinValue, Double.MaxValue, valueCount, parsedValues, "")

            ' Every parsed value becomes a level, duplicates included, taken from parsedValues(1)
            ' to parsedValues(valueCount).
            plot.PlotData.NumGroups = valueCount
            numGroups = plot.PlotData.NumGroups
            ReDim sortOrder(numGroups)
            ReDim levels(numGroups)
            ReDim sortedValues(numGroups)

            For copyIdx = 1 To numGroups
                levels(copyIdx) = parsedValues(copyIdx)
            Next copyIdx

            RankUtilities.SortIndices2(numGroups, levels, sortOrder)

            ' sortOrder(i) names the source index of the i-th value in order. The values go
            ' through sortedValues because writing them straight into levels would overwrite
            ' entries not yet read.
            For sortIdx = 1 To numGroups
                sortedValues(sortIdx) = levels(sortOrder(sortIdx))
            Next sortIdx

            For backIdx = 1 To numGroups
                levels(backIdx) = sortedValues(backIdx)
            Next backIdx

            ' The scratch arrays are cut back to one element, while levels keeps the ordered
            ' values.
            ReDim sortOrder(0)
            ReDim parsedValues(0)
            ReDim sortedValues(0)

        End If

        ' IDENTIFY ANY GROUP BOUNDARIES ABOVE OR BELOW THE ZAXIS MIN/MAX DESIRED
        If plot.PlotData.NumGroups > 0 Then
            ' Levels at or below the data minimum are removed from the front by shifting the rest
            ' down one place. Equal values are dropped as well, so with ascending levels only
            ' boundaries strictly inside the data range remain.
            Do While levels(1) <= plot.ZAxis.Ref.DataMin
                plot.PlotData.NumGroups = plot.PlotData.NumGroups - 1
                Dim shiftIdx As Integer
                For shiftIdx = 1 To plot.PlotData.NumGroups
                    levels(shiftIdx) = levels(shiftIdx + 1)
                Next shiftIdx
                ReDim Preserve levels(plot.PlotData.NumGroups)
                If plot.PlotData.NumGroups < 1 Then
                    ' Leaving here once no level is left keeps the loop test from reading
                    ' levels(1) after the array has shrunk to index 0 alone.
                    Exit Do
                End If
            Loop

            ' Levels at or above the data maximum are dropped from the top, which with ascending
            ' levels are the last entries.
            Do While levels(plot.PlotData.NumGroups) >= plot.ZAxis.Ref.DataMax
                plot.PlotData.NumGroups = plot.PlotData.NumGroups - 1
                ReDim Preserve levels(plot.PlotData.NumGroups)
                If plot.PlotData.NumGroups < 1 Then
                    Exit Do
                End If
            Loop

        End If

    End Sub

    ''' <summary>
    ''' zGrid is read from (col, row) to (col + 1, row + 1) for col below XSlices and row below
    ''' YSlices. It must therefore hold XSlices + 1 by YSlices + 1 nodes, with xValues and yValues
    ''' giving the node positions.
    ''' </summary>
    Private Sub TraceContourLines(ByVal xValues() As Double, ByVal yValues() As Double, ByVal zGrid(,) As Double, ByVal levels() As Double, ByRef plot As ContourPlotType)

        ' This sub calculates the linear interpolation contour line segments
        '   for every contour group boundary.  The interpolation is performed
        '   on the four triangular regions of each grid square, formed by the
        '   square's corners and its center.  'caseTable' contains the
        '   combination set of each triangle, which tells through which
        '   edges the contour line passes within that triangle.

        Dim caseNum As Integer
        Dim caseTable(,,) As Integer
        Dim charPos As Integer
        Dim contourValue As Double, zHigh As Double, zLow As Double
        Dim cornerDiff() As Double
        Dim valueA As Double, valueB As Double, denom As Double
        Dim nextCol As Integer, nextRow As Integer
        Dim colOffset() As Integer, rowOffset() As Integer
        Dim gridCol As Integer, gridRow As Integer
        Dim cornerState() As Integer
        Dim cornerIdx As Integer, centerIdx As Integer, nextIdx As Integer, numCols As Integer, numRows As Integer
        Dim segmentValue As Double, startX As Double, endX As Double
        Dim cornerX() As Double
        Dim startY As Double, endY As Double
        Dim cornerY() As Double
        Dim dim1 As Integer, dim2 As Integer, dim3 As Integer, row As Integer, col As Integer, groupIdx As Integer, corner As Integer, tri As Integer


        If plot.PlotData.NumGroups > 0 Then

            ReDim caseTable(2, 2, 2)
            numCols = plot.PlotData.XSlices : numRows = plot.PlotData.YSlices
            charPos = 0

            For dim1 = 0 To 2
                For dim2 = 0 To 2
                    For dim3 = 0 To 2
                        charPos = charPos + 1
                        ' Each of the 27 digits is a case number 0 to 9, read in loop nesting
                        ' order, so caseTable(a, b, c) is the digit at position a*9 + b*3 + c + 1.
                        ' For example, caseTable(2, 0, 1) is the 20th digit. The indices are the
                        ' states of the outer corner, the center and the next corner.
                        caseTable(dim1, dim2, dim3) = MathHelper.ReadDouble(Mid(StringTable2.GetText(533055), charPos, 1))
                    Next dim3
                Next dim2
            Next dim1

            ReDim cornerDiff(4), cornerX(4), cornerState(4), cornerY(4)
            ReDim colOffset(3), rowOffset(3)
            ' With these offsets, corners 1 to 4 are (col,row), (col+1,row), (col+1,row+1) and
            ' (col,row+1). Each corner therefore shares a square edge with the next one, and
            ' corner 4 pairs back with corner 1.
            colOffset(1) = 1 : colOffset(2) = 1
            rowOffset(2) = 1 : rowOffset(3) = 1

            For row = numRows - 1 To 0 Step -1
                '   Two loops hit all triangles in structured grids
                nextRow = row + 1
                For col = 0 To numCols - 1
                    nextCol = col + 1
                    ' Determine if contour line segment passes through grid square

                    If zGrid(col, row) < zGrid(col, nextRow) Then ' Find Low
                        zLow = zGrid(col, row)
                    Else
                        zLow = zGrid(col, nextRow)
                    End If
                    If zGrid(nextCol, row) < zLow Then zLow = zGrid(nextCol, row)
                    If zGrid(nextCol, nextRow) < zLow Then zLow = zGrid(nextCol, nextRow)

                    If zGrid(col, row) > zGrid(col, nextRow) Then ' Find High
                        zHigh = zGrid(col, row)
                    Else
                        zHigh = zGrid(col, nextRow)
                    End If
                    If zGrid(nextCol, row) > zHigh Then zHigh = zGrid(nextCol, row)
                    If zGrid(nextCol, nextRow) > zHigh Then zHigh = zGrid(nextCol, nextRow)

                    ' A square is skipped when its whole z range lies below the first level or
                    ' above the last, which relies on levels being in ascending order.
                    If zHigh >= levels(1) And zLow <= levels(plot.PlotData.NumGroups) Then
                        For groupIdx = 1 To plot.PlotData.NumGroups

                            ' Check to see if current contour group boundary
                            '   passes through grid square

                            contourValue = levels(groupIdx)

                            ' Both comparisons are inclusive, so a level that touches the square
                            ' only at a corner still goes through the triangle cases.
                            If contourValue >= zLow And contourValue <= zHigh Then
                                ' Corners run 4 down to 0 so that the center, corner 0, is built
                                ' last from the four corner differences already filled in this
                                ' pass. Counting upward would average values left over from the
                                ' previous square or level.
                                For corner = 4 To 0 Step -1
                                    If corner > 0 Then
                                        cornerIdx = corner - 1
                                        gridRow = row + rowOffset(cornerIdx) : gridCol = col + colOffset(cornerIdx)
                                        cornerDiff(corner) = zGrid(gridCol, gridRow) - contourValue
                                        cornerX(corner) = xValues(gridCol)
                                        cornerY(corner) = yValues(gridRow)
                                    End If

                                    If corner = 0 Then
                                        cornerDiff(0) = (cornerDiff(1) + cornerDiff(2) + cornerDiff(3) + cornerDiff(4)) / 4.0#
                                        cornerX(0) = (xValues(col) + xValues(nextCol)) / 2.0#
                                        cornerY(0) = (yValues(row) + yValues(nextRow)) / 2.0#
                                    End If

                                    ' Each corner's difference is its z minus the level. State 2
                                    ' means above, 0 below and 1 exactly on it. These states are
                                    ' the caseTable indices, which only run 0 to 2.
                                    If cornerDiff(corner) > 0 Then
                                        cornerState(corner) = 2
                                    ElseIf cornerDiff(corner) < 0 Then
                                        cornerState(corner) = 0
                                    Else
                                        cornerState(corner) = 1
                                    End If
                                Next corner

                                For tri = 1 To 4

                                    ' Loop for the 4 triangles of the grid square
                                    ' We look at lines for  0-1, 1-2, 2-0

                                    cornerIdx = tri
                                    centerIdx = 0
                                    nextIdx = tri + 1
                                    ' Triangle 4 closes the ring by pairing corner 4 with corner
                                    ' 1.
                                    If nextIdx = 5 Then nextIdx = 1

                                    ' caseTable() = matrix containing combinations and their edges
                                    '    if caseNum = 0 then there is no line in the triangle

                                    caseNum = caseTable(cornerState(cornerIdx), cornerState(centerIdx), cornerState(nextIdx))
                                    segmentValue = contourValue
                                    Select Case caseNum

                                        Case 0   ' Case 0 = No triangular lines

                                        ' Cases 1 to 3 draw a whole triangle edge between two
                                        ' vertices. Cases 4 to 6 run from one vertex to a point on
                                        ' the opposite edge. Cases 7 to 9 join points interpolated
                                        ' on two edges.
                                        Case 1

                                            startX = cornerX(cornerIdx) : startY = cornerY(cornerIdx) : endX = cornerX(centerIdx) : endY = cornerY(centerIdx)

                                        Case 2

                                            startX = cornerX(centerIdx) : startY = cornerY(centerIdx) : endX = cornerX(nextIdx) : endY = cornerY(nextIdx)

                                        Case 3

                                            startX = cornerX(nextIdx) : startY = cornerY(nextIdx) : endX = cornerX(cornerIdx) : endY = cornerY(cornerIdx)

                                        Case 4

                                            ' On the edge from the next corner (difference a) to
                                            ' the center (difference b), the crossing is (a*center
                                            ' - b*next)/(a - b). For a = 2 and b = -1 the point
                                            ' lies two thirds of the way from the next corner
                                            ' toward the center.
                                            valueA = cornerDiff(nextIdx) : valueB = cornerDiff(centerIdx)
                                            denom = valueA - valueB
                                            endX = (valueA * cornerX(centerIdx) - valueB * cornerX(nextIdx)) / denom
                                            endY = (valueA * cornerY(centerIdx) - valueB * cornerY(nextIdx)) / denom
                                            startX = cornerX(cornerIdx) : startY = cornerY(cornerIdx)

                                        Case 5

                                            valueA = cornerDiff(cornerIdx) : valueB = cornerDiff(nextIdx)
                                            denom = valueA - valueB
                                            endX = (valueA * cornerX(nextIdx) - valueB * cornerX(cornerIdx)) / denom
                                            endY = (valueA * cornerY(nextIdx) - valueB * cornerY(cornerIdx)) / denom
                                            startX = cornerX(centerIdx) : startY = cornerY(centerIdx)

                                        Case 6

                                            valueA = cornerDiff(centerIdx) : valueB = cornerDiff(cornerIdx)
                                            denom = valueA - valueB
                                            endX = (valueA * cornerX(cornerIdx) - valueB * cornerX(centerIdx)) / denom
                                            endY = (valueA * cornerY(cornerIdx) - valueB * cornerY(centerIdx)) / denom
                                            startX = cornerX(nextIdx) : startY = cornerY(nextIdx)

                                        Case 7

                                            ' valueA holds the center difference for both
                                            ' crossings. For the second crossing, on the center to
                                            ' next-corner edge, valueA and valueB swap roles,
                                            ' which is why denom becomes valueB - valueA.
                                            valueA = cornerDiff(centerIdx) : valueB = cornerDiff(cornerIdx)
                                            denom = valueA - valueB
                                            startX = (valueA * cornerX(cornerIdx) - valueB * cornerX(centerIdx)) / denom
                                            startY = (valueA * cornerY(cornerIdx) - valueB * cornerY(centerIdx)) / denom
                                            valueB = cornerDiff(nextIdx)
                                            denom = valueB - valueA
                                            endX = (valueB * cornerX(centerIdx) - valueA * cornerX(nextIdx)) / denom
                                            endY = (valueB * cornerY(centerIdx) - valueA * cornerY(nextIdx)) / denom

                                        Case 8

                                            valueA = cornerDiff(nextIdx) : valueB = cornerDiff(centerIdx)
                                            denom = valueA - valueB
                                            startX = (valueA * cornerX(centerIdx) - valueB * cornerX(nextIdx)) / denom
                                            startY = (valueA * cornerY(centerIdx) - valueB * cornerY(nextIdx)) / denom
                                            valueB = cornerDiff(cornerIdx)
                                            denom = valueB - valueA
                                            endX = (valueB * cornerX(nextIdx) - valueA * cornerX(cornerIdx)) / denom
                                            endY = (valueB * cornerY(nextIdx) - valueA * cornerY(cornerIdx)) / denom

                                        Case 9

                                            valueA = cornerDiff(cornerIdx) : valueB = cornerDiff(nextIdx)
                                            denom = valueA - valueB
                                            startX = (valueA * cornerX(nextIdx) - valueB * cornerX(cornerIdx)) / denom
                                            startY = (valueA * cornerY(nextIdx) - valueB * cornerY(cornerIdx)) / denom
                                            valueB = cornerDiff(centerIdx)
                                            denom = valueB - valueA
                                            endX = (valueB * cornerX(cornerIdx) - valueA * cornerX(centerIdx)) / denom
                                            endY = (valueB * cornerY(cornerIdx) - valueA * cornerY(centerIdx)) / denom

                                    End Select

                                    If caseNum = 0 Then
                                        ' No contour group boundary lines in current triangle
                                    Else
                                        AddContourSegment(startX, startY, endX, endY, segmentValue, levels, plot)
                                    End If
                                Next tri
                            End If
                        Next groupIdx
                    End If
                Next col
            Next row
        End If

    End Sub


    ''' <summary>
    ''' Fills labels(1 to labelCount); index 0 is not used. With LabelType 0 the labels span the
    ''' label min and max in equal steps, ends included. For example, 0 to 100 with five labels
    ''' gives 0, 25, 50, 75 and 100.
    ''' </summary>
    Private Sub BuildLabelLevels(ByRef labels() As Double, ByRef plot As ContourPlotType, ByVal dataMin As Double, ByVal dataMax As Double, ByRef labelCount As Integer)

        ' This sub determines the label values (at which contours are drawn) used in the contour plot.
        Dim maxLabel As Double, minLabel As Double ' max/min of data if # of contour labels is specified
        Dim range As Double ' range used if number of contour labels is specified
        Dim minHold As Double, maxHold As Double ' held min/max if number of contour labels is specified
        Dim idx As Integer ' loop index

        If plot.GradientLegend.LabelType = 0 Then

            ' Uses the label number and the label min/max to set spacing between labels
            labelCount = plot.GradientLegend.LabelNumber
            ReDim labels(labelCount)

            minHold = -1.7E+308 : maxHold = -1.7E+308
            minLabel = dataMin : maxLabel = dataMax

            If Len(Trim(plot.GradientLegend.LabelNumberMin)) > 0 Then
                minHold = MathHelper.ReadDouble(plot.GradientLegend.LabelNumberMin) : minLabel = MathHelper.Larger(minHold, dataMin)
            End If

            If Len(Trim(plot.GradientLegend.LabelNumberMax)) > 0 Then
                maxHold = MathHelper.ReadDouble(plot.GradientLegend.LabelNumberMax) : maxLabel = MathHelper.ScaleMaxValue(maxHold, dataMax)
            End If

            range = maxLabel - minLabel

            ' A single label would divide by labelCount - 1 = 0, so it is placed at the middle of
            ' the range instead.
            If labelCount = 1 Then
                labels(1) = minLabel + range / 2
            Else
                For idx = 1 To labelCount
                    labels(idx) = minLabel + range * (idx - 1) / (labelCount - 1)
                Next idx
            End If

        Else   'the contour labels are being set by a user-specified list
            Dim labelList As String
            Dim delimiters As String
            Dim parsedValues() As Double
            Dim valueCount As Integer
            Dim sortOrder() As Integer
            Dim sortedValues() As Double
            Dim copyIdx As Integer
            Dim sortIdx As Integer
            Dim parseText As String = ""

            labelList = plot.GradientLegend.LabelList
            delimiters = StringTable2.GetText(509830)
            ParserHelpers.ParseDistribution(labelList, delimiters, Double.MinValue, Double.MaxValue, valueCount, parsedValues, parseText)

            labelCount = valueCount
            ReDim sortOrder(labelCount)
            ReDim labels(labelCount)
            ReDim sortedValues(labelCount)


            For copyIdx = 1 To labelCount
                labels(copyIdx) = parsedValues(copyIdx)
            Next copyIdx

            RankUtilities.SortIndices2(labelCount, labels, sortOrder)

            ' As with the levels, copying through sortedValues keeps values not yet read from
            ' being overwritten.
            For sortIdx = 1 To labelCount
                sortedValues(sortIdx) = labels(sortOrder(sortIdx))
            Next sortIdx

            For sortIdx = 1 To labelCount
                labels(sortIdx) = sortedValues(sortIdx)
            Next sortIdx

            ReDim sortOrder(0)
            ReDim parsedValues(0)
            ReDim sortedValues(0)


        End If

    End Sub

    Private Sub AddContourSegment(ByVal startX As Double, ByVal startY As Double, ByVal endX As Double, ByVal endY As Double, ByVal contourValue As Double, ByVal levels() As Double, ByRef plot As ContourPlotType)

        ' This sub adds the contour line segment from the start point to
        '   the end point to the contour line records.  These records
        '   contain the lines that are used to draw the areas.

        Dim groupIdx As Integer = 0
        Dim pointsX() As Double, pointsY() As Double
        Dim idx As Integer, pointIdx As Integer

        ' Determine index of the contour value in the list of increasing levels
        For idx = 1 To plot.PlotData.NumGroups
            ' Segments from TraceContourLines carry a value taken straight from levels, so this
            ' exact comparison finds it. A value that matches no level goes to group 1 if below
            ' levels(1), and otherwise to the last group.
            If contourValue = levels(idx) Then
                groupIdx = idx
                Exit For
            End If
        Next idx

        If groupIdx = 0 Then
            If contourValue < levels(1) Then
                groupIdx = 1
            Else
                groupIdx = plot.PlotData.NumGroups
            End If
        End If


        ' Is each end point of the segment within the axis boundaries?
        '   If not, force it to be on the boundary.
        ReDim pointsX(2) : ReDim pointsY(2)
        pointsX(1) = startX : pointsX(2) = endX
        pointsY(1) = startY : pointsY(2) = endY

        For pointIdx = 1 To 2
            If pointsX(pointIdx) > plot.Axis(2).Ref.Maximum Then
                pointsX(pointIdx) = plot.Axis(2).Ref.Maximum
            ElseIf pointsX(pointIdx) < plot.Axis(2).Ref.Minimum Then
                pointsX(pointIdx) = plot.Axis(2).Ref.Minimum
            End If
            If pointsY(pointIdx) > plot.Axis(0).Ref.Maximum Then
                pointsY(pointIdx) = plot.Axis(0).Ref.Maximum
            ElseIf pointsY(pointIdx) < plot.Axis(0).Ref.Minimum Then
                pointsY(pointIdx) = plot.Axis(0).Ref.Minimum
            End If
        Next pointIdx

        ' Check to see if there is a record which already exists, and this new line belongs to.
        Call MergeSegmentIntoLines(pointsX(1), pointsY(1), pointsX(2), pointsY(2), groupIdx, levels(groupIdx), plot.ContourSettings)


    End Sub

    ''' <summary>
    ''' Records 1 to lines.Header are searched. Each endpoint attaches to the first non-empty record
    ''' whose head or tail it matches within NearlyEqual, and the search ends once both endpoints
    ''' have a record.
    ''' </summary>
    Private Sub MergeSegmentIntoLines(ByVal startX As Double, ByVal startY As Double, ByVal endX As Double, ByVal endY As Double, ByVal groupIdx As Integer, ByVal contourValue As Double, ByRef lines As ContourPlotList)

        ' This sub adds the new contour line to an existing record whose start or end
        '   it touches, joins two records that it connects, or else puts it into a
        '   new or empty record.

        Dim startRec, endRec As Integer ' startRec is the record the first vertex belongs to, endRec is the same for the 2nd one
        Dim recIdx As Integer
        Dim startSide As EdgeKind
        Dim endSide As EdgeKind

        ' Check to see if the first and/or second vertex is the start or end of an existing record.
        For recIdx = 1 To lines.Header

            If lines.Items(recIdx).IsEmpty = False Then

                If startRec = 0 Then  ' If the record is non-empty and a record hasn't been chosen yet.

                    If NearlyEqual(startX, lines.Items(recIdx).XCoordP(1)) = True And NearlyEqual(startY, lines.Items(recIdx).YCoordP(1)) = True Then

                        ' (startX,startY) = Beginning of the Record
                        ' (endX,endY) is to be added to the beginning of current record
                        startSide = EdgeKind.Head
                        startRec = recIdx

                    ElseIf NearlyEqual(startX, lines.Items(recIdx).XCoordP(lines.Items(recIdx).NumCoords)) = True And NearlyEqual(startY, lines.Items(recIdx).YCoordP(lines.Items(recIdx).NumCoords)) = True Then

                        ' (startX,startY) = End of the Record
                        ' (endX,endY) is to be added to the End of the current record
                        startSide = EdgeKind.Tail
                        startRec = recIdx

                    End If

                End If

                If endRec = 0 Then

                    If NearlyEqual(endX, lines.Items(recIdx).XCoordP(1)) = True And NearlyEqual(endY, lines.Items(recIdx).YCoordP(1)) = True Then

                        ' (endX,endY) = Beginning of the Record
                        ' (startX,startY) is to be added to the beginning of current record
                        endSide = EdgeKind.Head
                        endRec = recIdx

                    ElseIf NearlyEqual(endX, lines.Items(recIdx).XCoordP(lines.Items(recIdx).NumCoords)) = True And NearlyEqual(endY, lines.Items(recIdx).YCoordP(lines.Items(recIdx).NumCoords)) = True Then
                        ' (endX,endY) = End of the Record
                        ' (startX,startY) is to be added to the End of the current record

                        endSide = EdgeKind.Tail
                        endRec = recIdx

                    End If

                End If

                If startRec > 0 And endRec > 0 Then Exit For

            End If

        Next recIdx

        ' Both appends below write to lines.Items(lines.Header), so this relies on FindEmptyRecord
        ' leaving Header at the record it chose.
        If startRec = 0 And endRec = 0 Then

            ' Create a new record - FindEmptyRecord gives position of empty record in the database.
            '   If there currently isn't an empty record, it creates one.
            Call FindEmptyRecord(groupIdx, contourValue, lines)

            ' Record created - both vertices are added to its end, in order.

            Call AppendContourPoint(EdgeKind.Tail, startX, startY, lines.Items(lines.Header).NumCoords, lines.Items(lines.Header).XCoordP, lines.Items(lines.Header).YCoordP)
            Call AppendContourPoint(EdgeKind.Tail, endX, endY, lines.Items(lines.Header).NumCoords, lines.Items(lines.Header).XCoordP, lines.Items(lines.Header).YCoordP)

        ElseIf startRec > 0 And endRec = 0 Then  ' second vertex needs added only
            ' startSide tells whether the matched point is the record's head or tail, and the new
            ' point goes on that same side.
            Call AppendContourPoint(startSide, endX, endY, lines.Items(startRec).NumCoords, lines.Items(startRec).XCoordP, lines.Items(startRec).YCoordP)
        ElseIf startRec = 0 And endRec > 0 Then   ' first vertex needs added only
            Call AppendContourPoint(endSide, startX, startY, lines.Items(endRec).NumCoords, lines.Items(endRec).XCoordP, lines.Items(endRec).YCoordP)
        ElseIf startRec > 0 And endRec > 0 Then  ' both vertices belong to existing records
            If startRec = endRec Then    ' the vertices are the start and end of the same record
                lines.Items(startRec).IsClosed = True
            Else ' the vertices adjoin two separate records
                ' The matched sides are passed along so MergeLines knows which ends of the two
                ' records meet.
                Call MergeLines(startRec, startSide, endRec, endSide, lines)
            End If
        End If

    End Sub

    ''' <summary>
    ''' pointCount is ByRef so the record's count grows together with its arrays. Points occupy
    ''' indices 1 to pointCount and index 0 is unused. On an empty record, the first point lands at
    ''' index 1 whichever side is given.
    ''' </summary>
    Private Sub AppendContourPoint(ByVal side As EdgeKind, ByVal pointX As Double, ByVal pointY As Double, ByRef pointCount As Integer, ByRef xs() As Double, ByRef ys() As Double)

        ' Add a point to the beginning or end of the current contour record
        pointCount = pointCount + 1

        ReDim Preserve xs(pointCount) : ReDim Preserve ys(pointCount)

        If side = EdgeKind.Head Then

            ' Add the point at the beginning of the current record
            Dim k As Integer
            ' Copying from the top down moves each point before its slot is overwritten; counting
            ' upward would copy xs(1) into every position.
            For k = pointCount To 2 Step -1
                xs(k) = xs(k - 1)
                ys(k) = ys(k - 1)
            Next k

            xs(1) = pointX : ys(1) = pointY

        Else

            ' Add the point at the end of the current record
            xs(pointCount) = pointX : ys(pointCount) = pointY

        End If

    End Sub

End Module
End Namespace
