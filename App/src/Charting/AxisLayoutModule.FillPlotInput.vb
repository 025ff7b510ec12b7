' Fills a plot input structure with literal point sets picked by the plot's data kind, then, when
' the plot is marked custom, remaps every point onto the axis span configured on the plot.
' FillPlotInput first resets the header fields and every line of plotIn. One Select Case branch
' then appends points line by line through the AddDataPoint and AddCusumPoint overloads, resizing
' each group's XYData after its last point. The remapping pass reads the group ranges those calls
' leave in XMinMax and YMinMax, so it must follow the fill. Throughout, -1.7e+308 marks an absent
' coordinate, and ±1.7e+308 seed the running minimum and maximum searches.
Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Writes only into plotIn. plot supplies MaxDataIndex, DataType, the custom flag and axis
    ''' limits under Ex, and DataBounds. plotIn is passed ByRef, so the caller's variable receives
    ''' the new LineData array and every point added here. Whatever lines plotIn held before are
    ''' dropped by the ReDim below, so the routine rebuilds the data rather than appending to it.
    ''' </summary>
    Friend Sub FillPlotInput(ByVal plot As QCPlotType, ByRef plotIn As QCPlotInType)
        'Used to initialize data for custom charts
        With plotIn
            ' A single series group is used, so every line below writes to its Groups(1).
            .SPL.NumGroups = 1
            ' MaxDataIndex sets the upper bound of LineData. The branches below write up to
            ' LineData(9), so plot.MaxDataIndex must be at least 9 for every data kind except
            ' CusumData, which needs 4. A smaller value raises an index error partway through the
            ' fill.
            .MaxDataIndex = plot.MaxDataIndex
            ' ReDim without Preserve creates a fresh array with indexes 0 through MaxDataIndex and
            ' discards the caller's previous lines.
            ReDim .LineData(.MaxDataIndex)
            ' GroupName is sized to bound 1 to match the 1-based group numbering used as
            ' .Groups(1) below, and element 0 stays unused. The name comes from the string table,
            ' not from plot.
            ReDim .SPL.GroupName(1)
            .SPL.GroupName(1) = StringTable2.GetText(118774)
            ' Label settings are restored to their defaults on every call, so label changes made
            ' to plotIn before this call do not survive it.
            .SPL.Labels.SetDefaults()
            Dim lineIndex As Integer
            ' Every line from 0 to MaxDataIndex is reset with argument 1, including lines that no
            ' branch fills, such as LineData(0) for CusumData and CountData. Those lines therefore
            ' reach the scaling pass in their reset state rather than holding stale points.
            For lineIndex = 0 To .MaxDataIndex
                .LineData(lineIndex).Reset(1)
            Next
        End With
        ' Inside this block a leading dot refers to plot unless a nested With plotIn or With
        ' .LineData(n) is open. Each branch opens With plotIn, so .LineData there means
        ' plotIn.LineData. Later, .Ex and .DataBounds mean plot's members again.
        With plot
            ' These locals serve the custom scaling pass at the end. xMin and xMax first hold the
            ' data extremes and then the source span, axisXMin and axisXMax hold the target span,
            ' and xScale holds their ratio.
            Dim xMax, xMin As Double
            Dim axisXMin, axisXMax, xScale As Double
            ' Loop counters for lines, groups and points, reused by both loops of the scaling
            ' block.
            Dim lineIdx, groupIdx, pointIdx As Integer
            ' Exactly one branch runs, chosen by plot.DataType. For any other kind no points are
            ' added and every line stays as reset above, though the scaling block still runs when
            ' the custom flag is set.
            Select Case .DataType
                Case DataKind.SubgroupData
                    With plotIn
                        With .LineData(0)
                            ' This three-argument overload passes the x value, one y value and the
                            ' target group. Repeating an x value simply adds another point at that
                            ' x to the same group.
                            AddDataPoint(1, 3, .Groups(1))
                            AddDataPoint(1, 4, .Groups(1))
                            AddDataPoint(1, 6, .Groups(1))
                            AddDataPoint(2, 9, .Groups(1))
                            AddDataPoint(2, 9, .Groups(1))
                            AddDataPoint(2, 8, .Groups(1))
                            AddDataPoint(2, 8, .Groups(1))
                            AddDataPoint(2, 10, .Groups(1))
                            AddDataPoint(3, 7, .Groups(1))
                            AddDataPoint(3, 3, .Groups(1))
                            AddDataPoint(3, 3, .Groups(1))
                            AddDataPoint(3, 5, .Groups(1))
                            AddDataPoint(3, 4, .Groups(1))
                            AddDataPoint(4, 6, .Groups(1))
                            AddDataPoint(4, 7, .Groups(1))
                            AddDataPoint(4, 8, .Groups(1))
                            AddDataPoint(4, 7, .Groups(1))
                            AddDataPoint(4, 11, .Groups(1))
                            AddDataPoint(5, 14, .Groups(1))
                            AddDataPoint(5, 13, .Groups(1))
                            AddDataPoint(5, 11, .Groups(1))
                            AddDataPoint(5, 13, .Groups(1))
                            AddDataPoint(5, 12, .Groups(1))
                            AddDataPoint(6, 14, .Groups(1))
                            AddDataPoint(6, 3, .Groups(1))
                            AddDataPoint(6, 2, .Groups(1))
                            AddDataPoint(6, 6, .Groups(1))
                            AddDataPoint(6, 14, .Groups(1))
                            AddDataPoint(7, 8, .Groups(1))
                            AddDataPoint(7, 5, .Groups(1))
                            AddDataPoint(7, 6, .Groups(1))
                            AddDataPoint(7, 5, .Groups(1))
                            AddDataPoint(7, 9, .Groups(1))
                            AddDataPoint(8, 1, .Groups(1))
                            AddDataPoint(8, 6, .Groups(1))
                            AddDataPoint(8, 8, .Groups(1))
                            AddDataPoint(8, 4, .Groups(1))
                            AddDataPoint(9, 12, .Groups(1))
                            AddDataPoint(9, 14, .Groups(1))
                            AddDataPoint(9, 5, .Groups(1))
                            AddDataPoint(9, 10, .Groups(1))
                            AddDataPoint(9, 7, .Groups(1))
                            AddDataPoint(10, 2, .Groups(1))
                            AddDataPoint(10, 2, .Groups(1))
                            AddDataPoint(10, 3, .Groups(1))
                            AddDataPoint(10, 3, .Groups(1))
                            AddDataPoint(10, 11, .Groups(1))
                            AddDataPoint(11, 8, .Groups(1))
                            AddDataPoint(11, 8, .Groups(1))
                            AddDataPoint(11, 11, .Groups(1))
                            AddDataPoint(11, 10, .Groups(1))
                            AddDataPoint(11, 9, .Groups(1))
                            AddDataPoint(12, 10, .Groups(1))
                            AddDataPoint(12, 4, .Groups(1))
                            AddDataPoint(12, 7, .Groups(1))
                            AddDataPoint(12, 7, .Groups(1))
                            AddDataPoint(12, 13, .Groups(1))
                            AddDataPoint(13, 6, .Groups(1))
                            AddDataPoint(13, 8, .Groups(1))
                            AddDataPoint(13, 11, .Groups(1))
                            AddDataPoint(13, 8, .Groups(1))
                            AddDataPoint(13, 3, .Groups(1))
                            AddDataPoint(14, 5, .Groups(1))
                            AddDataPoint(14, 7, .Groups(1))
                            AddDataPoint(14, 8, .Groups(1))
                            AddDataPoint(14, 9, .Groups(1))
                            AddDataPoint(14, 11, .Groups(1))
                            AddDataPoint(15, 1, .Groups(1))
                            AddDataPoint(15, 6, .Groups(1))
                            AddDataPoint(15, 2, .Groups(1))
                            AddDataPoint(15, 2, .Groups(1))
                            AddDataPoint(15, 3, .Groups(1))
                            AddDataPoint(16, 6, .Groups(1))
                            AddDataPoint(16, 5, .Groups(1))
                            AddDataPoint(16, 6, .Groups(1))
                            AddDataPoint(16, 5, .Groups(1))
                            AddDataPoint(16, 11, .Groups(1))
                            AddDataPoint(17, 7, .Groups(1))
                            AddDataPoint(17, 3, .Groups(1))
                            AddDataPoint(17, 5, .Groups(1))
                            AddDataPoint(17, 3, .Groups(1))
                            AddDataPoint(17, 7, .Groups(1))
                            AddDataPoint(18, 2, .Groups(1))
                            AddDataPoint(18, 6, .Groups(1))
                            AddDataPoint(18, 8, .Groups(1))
                            AddDataPoint(18, 5, .Groups(1))
                            AddDataPoint(18, 2, .Groups(1))
                            AddDataPoint(19, 8, .Groups(1))
                            AddDataPoint(19, 8, .Groups(1))
                            AddDataPoint(19, 4, .Groups(1))
                            AddDataPoint(19, 4, .Groups(1))
                            AddDataPoint(19, 12, .Groups(1))
                            AddDataPoint(20, 11, .Groups(1))
                            AddDataPoint(20, 3, .Groups(1))
                            AddDataPoint(20, 8, .Groups(1))
                            AddDataPoint(20, 2, .Groups(1))
                            AddDataPoint(20, 1, .Groups(1))
                            AddDataPoint(21, 6, .Groups(1))
                            AddDataPoint(21, 4, .Groups(1))
                            AddDataPoint(21, 9, .Groups(1))
                            AddDataPoint(21, 5, .Groups(1))
                            AddDataPoint(21, 12, .Groups(1))
                            AddDataPoint(22, 8, .Groups(1))
                            AddDataPoint(22, 11, .Groups(1))
                            AddDataPoint(22, 2, .Groups(1))
                            AddDataPoint(22, 2, .Groups(1))
                            AddDataPoint(22, 5, .Groups(1))
                            AddDataPoint(23, 9, .Groups(1))
                            AddDataPoint(23, 11, .Groups(1))
                            AddDataPoint(23, 2, .Groups(1))
                            AddDataPoint(23, 10, .Groups(1))
                            AddDataPoint(23, 7, .Groups(1))
                            AddDataPoint(24, 5, .Groups(1))
                            AddDataPoint(24, 9, .Groups(1))
                            AddDataPoint(24, 7, .Groups(1))
                            AddDataPoint(24, 9, .Groups(1))
                            AddDataPoint(24, 5, .Groups(1))
                            AddDataPoint(25, 2, .Groups(1))
                            AddDataPoint(25, 9, .Groups(1))
                            AddDataPoint(25, 6, .Groups(1))
                            AddDataPoint(25, 5, .Groups(1))
                            AddDataPoint(25, 8, .Groups(1))
                            AddDataPoint(26, 7, .Groups(1))
                            AddDataPoint(26, 3, .Groups(1))
                            AddDataPoint(26, 10, .Groups(1))
                            AddDataPoint(26, 10, .Groups(1))
                            AddDataPoint(26, 4, .Groups(1))
                            AddDataPoint(27, 2, .Groups(1))
                            AddDataPoint(27, 3, .Groups(1))
                            AddDataPoint(27, 7, .Groups(1))
                            AddDataPoint(27, 4, .Groups(1))
                            AddDataPoint(27, 14, .Groups(1))
                            AddDataPoint(28, 7, .Groups(1))
                            AddDataPoint(28, 8, .Groups(1))
                            AddDataPoint(28, 6, .Groups(1))
                            AddDataPoint(28, 4, .Groups(1))
                            AddDataPoint(28, 9, .Groups(1))
                            AddDataPoint(29, 8, .Groups(1))
                            AddDataPoint(29, 2, .Groups(1))
                            AddDataPoint(29, 4, .Groups(1))
                            AddDataPoint(29, 6, .Groups(1))
                            AddDataPoint(29, 14, .Groups(1))
                            AddDataPoint(30, 8, .Groups(1))
                            AddDataPoint(30, 5, .Groups(1))
                            AddDataPoint(30, 10, .Groups(1))
                            AddDataPoint(30, 3, .Groups(1))
                            AddDataPoint(30, 14, .Groups(1))
                            AddDataPoint(31, 5, .Groups(1))
                            AddDataPoint(31, 6, .Groups(1))
                            AddDataPoint(31, 9, .Groups(1))
                            AddDataPoint(31, 5, .Groups(1))
                            AddDataPoint(31, 3, .Groups(1))
                            AddDataPoint(32, 2, .Groups(1))
                            AddDataPoint(32, 9, .Groups(1))
                            AddDataPoint(32, 11, .Groups(1))
                            AddDataPoint(32, 4, .Groups(1))
                            AddDataPoint(32, 13, .Groups(1))
                            AddDataPoint(33, 3, .Groups(1))
                            AddDataPoint(33, 3, .Groups(1))
                            AddDataPoint(33, 6, .Groups(1))
                            AddDataPoint(33, 10, .Groups(1))
                            AddDataPoint(33, 2, .Groups(1))
                            AddDataPoint(34, 7, .Groups(1))
                            AddDataPoint(34, 11, .Groups(1))
                            AddDataPoint(34, 4, .Groups(1))
                            AddDataPoint(34, 9, .Groups(1))
                            AddDataPoint(34, 11, .Groups(1))
                            AddDataPoint(35, 3, .Groups(1))
                            AddDataPoint(35, 3, .Groups(1))
                            AddDataPoint(35, 10, .Groups(1))
                            AddDataPoint(35, 6, .Groups(1))
                            AddDataPoint(35, 11, .Groups(1))
                            AddDataPoint(36, 6, .Groups(1))
                            AddDataPoint(36, 7, .Groups(1))
                            AddDataPoint(36, 10, .Groups(1))
                            AddDataPoint(36, 4, .Groups(1))
                            AddDataPoint(36, 11, .Groups(1))
                            AddDataPoint(37, 4, .Groups(1))
                            AddDataPoint(37, 3, .Groups(1))
                            AddDataPoint(37, 8, .Groups(1))
                            AddDataPoint(37, 7, .Groups(1))
                            AddDataPoint(37, 3, .Groups(1))
                            AddDataPoint(38, 5, .Groups(1))
                            AddDataPoint(38, 1, .Groups(1))
                            AddDataPoint(38, 4, .Groups(1))
                            AddDataPoint(38, 7, .Groups(1))
                            AddDataPoint(38, 3, .Groups(1))
                            AddDataPoint(39, 7, .Groups(1))
                            AddDataPoint(39, 10, .Groups(1))
                            AddDataPoint(39, 11, .Groups(1))
                            AddDataPoint(39, 11, .Groups(1))
                            AddDataPoint(39, 14, .Groups(1))
                            AddDataPoint(40, 4, .Groups(1))
                            AddDataPoint(40, 9, .Groups(1))
                            AddDataPoint(40, 8, .Groups(1))
                            AddDataPoint(40, 8, .Groups(1))
                            AddDataPoint(40, 14, .Groups(1))
                            AddDataPoint(41, 9, .Groups(1))
                            AddDataPoint(41, 2, .Groups(1))
                            AddDataPoint(41, 4, .Groups(1))
                            AddDataPoint(41, 11, .Groups(1))
                            AddDataPoint(41, 7, .Groups(1))
                            AddDataPoint(42, 6, .Groups(1))
                            AddDataPoint(42, 9, .Groups(1))
                            AddDataPoint(42, 9, .Groups(1))
                            AddDataPoint(42, 3, .Groups(1))
                            AddDataPoint(42, 13, .Groups(1))
                            AddDataPoint(43, 8, .Groups(1))
                            AddDataPoint(43, 9, .Groups(1))
                            AddDataPoint(43, 9, .Groups(1))
                            AddDataPoint(43, 7, .Groups(1))
                            AddDataPoint(43, 14, .Groups(1))
                            AddDataPoint(44, 9, .Groups(1))
                            AddDataPoint(44, 10, .Groups(1))
                            AddDataPoint(44, 3, .Groups(1))
                            AddDataPoint(44, 11, .Groups(1))
                            AddDataPoint(45, 8, .Groups(1))
                            AddDataPoint(45, 1, .Groups(1))
                            AddDataPoint(45, 7, .Groups(1))
                            AddDataPoint(45, 9, .Groups(1))
                            AddDataPoint(45, 3, .Groups(1))
                            AddDataPoint(46, 10, .Groups(1))
                            AddDataPoint(46, 6, .Groups(1))
                            AddDataPoint(46, 7, .Groups(1))
                            AddDataPoint(46, 4, .Groups(1))
                            AddDataPoint(46, 9, .Groups(1))
                            AddDataPoint(47, 5, .Groups(1))
                            AddDataPoint(47, 9, .Groups(1))
                            AddDataPoint(47, 5, .Groups(1))
                            AddDataPoint(47, 1, .Groups(1))
                            AddDataPoint(47, 14, .Groups(1))
                            AddDataPoint(48, 10, .Groups(1))
                            AddDataPoint(48, 3, .Groups(1))
                            AddDataPoint(48, 9, .Groups(1))
                            AddDataPoint(48, 6, .Groups(1))
                            AddDataPoint(48, 14, .Groups(1))
                            AddDataPoint(49, 1, .Groups(1))
                            AddDataPoint(49, 5, .Groups(1))
                            AddDataPoint(49, 4, .Groups(1))
                            AddDataPoint(49, 2, .Groups(1))
                            AddDataPoint(49, 7, .Groups(1))
                            AddDataPoint(50, 10, .Groups(1))
                            AddDataPoint(50, 7, .Groups(1))
                            AddDataPoint(50, 3, .Groups(1))
                            AddDataPoint(50, 10, .Groups(1))
                            AddDataPoint(50, 14, .Groups(1))
                            ' After the last point, XYData is resized to upper bound NumDataPoints
                            ' with Preserve, which keeps the existing entries. The array then ends
                            ' at the final point, lining up with the 1 To NumDataPoints loop in
                            ' the scaling pass. Every line below closes with the same step.
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(1)
                            AddDataPoint(1, 4.33, .Groups(1))
                            AddDataPoint(2, 8.8, .Groups(1))
                            AddDataPoint(3, 4.4, .Groups(1))
                            AddDataPoint(4, 7.8, .Groups(1))
                            AddDataPoint(5, 13.2, -1.7e+308, -1.7e+308, True, .Groups(1), 1, StringTable2.GetText(20303))
                            AddDataPoint(6, 10.8, -1.7e+308, -1.7e+308, False, .Groups(1), 2, "")
                            AddDataPoint(7, 6.6, -1.7e+308, -1.7e+308, False, .Groups(1), 2, "")
                            AddDataPoint(8, 4.75, .Groups(1))
                            AddDataPoint(9, 10.4, .Groups(1))
                            AddDataPoint(10, 4.2, .Groups(1))
                            AddDataPoint(11, 9.2, .Groups(1))
                            AddDataPoint(12, 8.2, .Groups(1))
                            AddDataPoint(13, 7.2, .Groups(1))
                            AddDataPoint(14, 8, .Groups(1))
                            AddDataPoint(15, 2.8, .Groups(1))
                            AddDataPoint(16, 6.6, .Groups(1))
                            AddDataPoint(17, 5, .Groups(1))
                            AddDataPoint(18, 4.6, .Groups(1))
                            AddDataPoint(19, 7.2, .Groups(1))
                            AddDataPoint(20, 5, .Groups(1))
                            AddDataPoint(21, 7.2, .Groups(1))
                            AddDataPoint(22, 5.6, .Groups(1))
                            AddDataPoint(23, 7.8, .Groups(1))
                            AddDataPoint(24, 7, .Groups(1))
                            AddDataPoint(25, 6, .Groups(1))
                            AddDataPoint(26, 6.8, .Groups(1))
                            AddDataPoint(27, 6, .Groups(1))
                            AddDataPoint(28, 6.8, .Groups(1))
                            AddDataPoint(29, 7.2, .Groups(1))
                            AddDataPoint(30, 8, .Groups(1))
                            AddDataPoint(31, 5.6, .Groups(1))
                            AddDataPoint(32, 7.8, .Groups(1))
                            AddDataPoint(33, 4.8, .Groups(1))
                            AddDataPoint(34, 8.4, .Groups(1))
                            AddDataPoint(35, 6.6, .Groups(1))
                            AddDataPoint(36, 7.6, .Groups(1))
                            AddDataPoint(37, 5, .Groups(1))
                            AddDataPoint(38, 4, .Groups(1))
                            AddDataPoint(39, 11, .Groups(1))
                            AddDataPoint(40, 8.6, .Groups(1))
                            AddDataPoint(41, 6.6, .Groups(1))
                            AddDataPoint(42, 8, .Groups(1))
                            AddDataPoint(43, 9.6, .Groups(1))
                            AddDataPoint(44, 8.25, .Groups(1))
                            AddDataPoint(45, 5.6, .Groups(1))
                            AddDataPoint(46, 7.2, .Groups(1))
                            AddDataPoint(47, 7.2, .Groups(1))
                            AddDataPoint(48, 8.6, .Groups(1))
                            AddDataPoint(49, 3.8, .Groups(1))
                            AddDataPoint(50, 8.8, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(2)
                            AddDataPoint(1, 7.03, .Groups(1))
                            AddDataPoint(50, 7.03, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(3)
                            AddDataPoint(1, 6.5, .Groups(1))
                            AddDataPoint(50, 7.5, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(4)
                            AddDataPoint(1, 0.439005763506173, 13.6341649682011, .Groups(1))
                            AddDataPoint(2, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(7, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(8, 1.3229138267307, 12.7502569049766, .Groups(1))
                            AddDataPoint(9, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(43, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(44, 1.3229138267307, 12.7502569049766, .Groups(1))
                            AddDataPoint(45, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(50, 1.92612218081975, 12.1470485508876, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(5)
                            AddDataPoint(1, 2.63819896428867, 11.4349717674186, .Groups(1))
                            AddDataPoint(2, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(7, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(8, 3.22747100643835, 10.845699725269, .Groups(1))
                            AddDataPoint(9, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(43, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(44, 3.22747100643835, 10.845699725269, .Groups(1))
                            AddDataPoint(45, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(50, 3.62960990916438, 10.4435608225429, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(9)
                            AddDataPoint(1, 9, 1, 14, False, .Groups(1), 0, "")
                            AddDataPoint(50, 9, 1, 14, False, .Groups(1), 0, "")
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(6)
                            AddDataPoint(1, 0.439005763506173, 13.6341649682011, .Groups(1))
                            AddDataPoint(2, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(7, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(8, 1.3229138267307, 12.7502569049766, .Groups(1))
                            AddDataPoint(9, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(43, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(44, 1.3229138267307, 12.7502569049766, .Groups(1))
                            AddDataPoint(45, 1.92612218081975, 12.1470485508876, .Groups(1))
                            AddDataPoint(50, 1.92612218081975, 12.1470485508876, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(7)
                            AddDataPoint(1, 2.63819896428867, 11.4349717674186, .Groups(1))
                            AddDataPoint(2, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(7, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(8, 3.22747100643835, 10.845699725269, .Groups(1))
                            AddDataPoint(9, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(43, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(44, 3.22747100643835, 10.845699725269, .Groups(1))
                            AddDataPoint(45, 3.62960990916438, 10.4435608225429, .Groups(1))
                            AddDataPoint(50, 3.62960990916438, 10.4435608225429, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(8)
                            AddDataPoint(1, 4.83739216507116, 9.23577856663615, .Groups(1))
                            AddDataPoint(2, 5.33309763750902, 8.7400730941983, .Groups(1))
                            AddDataPoint(7, 5.33309763750902, 8.7400730941983, .Groups(1))
                            AddDataPoint(8, 5.13202818614601, 8.94114254556131, .Groups(1))
                            AddDataPoint(9, 5.33309763750902, 8.7400730941983, .Groups(1))
                            AddDataPoint(43, 5.33309763750902, 8.7400730941983, .Groups(1))
                            AddDataPoint(44, 5.13202818614601, 8.94114254556131, .Groups(1))
                            AddDataPoint(45, 5.33309763750902, 8.7400730941983, .Groups(1))
                            AddDataPoint(50, 5.33309763750902, 8.7400730941983, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                    End With
                Case DataKind.CusumData
                    With plotIn
                        With .LineData(1)
                            ' AddCusumPoint takes x, two numeric values, two Booleans, the group
                            ' and a label. In every call at least one of the two values is 0: the
                            ' first is negative or zero, and the second is positive or zero.
                            AddCusumPoint(1, -1.08689257782162, 0, False, False, .Groups(1), "")
                            AddCusumPoint(2, 0, 0.535178947757926, False, False, .Groups(1), "")
                            AddCusumPoint(3, -1.04775718191745, 0, False, False, .Groups(1), "")
                            AddCusumPoint(4, -0.0996091727221119, 0, False, False, .Groups(1), "")
                            AddCusumPoint(5, 0, 3.1181150774333, False, True, .Groups(1), StringTable2.GetText(20303))
                            AddCusumPoint(6, 0, 1.7092408248831, False, False, .Groups(1), "")
                            AddCusumPoint(7, 0, 0.952951707803335, False, False, .Groups(1), "")
                            AddCusumPoint(8, -0.842296353420547, 0, False, False, .Groups(1), "")
                            AddCusumPoint(9, 0, 1.47442844945806, False, False, .Groups(1), "")
                            AddCusumPoint(10, -1.16516336962997, 0, False, False, .Groups(1), "")
                            AddCusumPoint(11, 0, 0.76999132318296, False, False, .Groups(1), "")
                            AddCusumPoint(12, 0, 0.952951707803335, False, False, .Groups(1), "")
                            AddCusumPoint(13, 0, 0.548881153861124, False, False, .Groups(1), "")
                            AddCusumPoint(14, 0, 0.614435350768981, False, False, .Groups(1), "")
                            AddCusumPoint(15, -1.98700668361759, 0, False, False, .Groups(1), "")
                            AddCusumPoint(16, -1.74329580069735, 0, False, False, .Groups(1), "")
                            AddCusumPoint(17, -2.43883441947725, 0, True, False, .Groups(1), StringTable2.GetText(94037))
                            AddCusumPoint(18, -0.930350994204935, 0, False, False, .Groups(1), "")
                            AddCusumPoint(19, -0.334421548147146, 0, False, False, .Groups(1), "")
                            AddCusumPoint(20, -1.02996016692705, 0, False, False, .Groups(1), "")
                            AddCusumPoint(21, -0.434030720869258, 0, False, False, .Groups(1), "")
                            AddCusumPoint(22, -0.777350776511607, 0, False, False, .Groups(1), "")
                            AddCusumPoint(23, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(24, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(25, -0.108507680217314, 0, False, False, .Groups(1), "")
                            AddCusumPoint(26, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(27, -0.108507680217314, 0, False, False, .Groups(1), "")
                            AddCusumPoint(28, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(29, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(30, 0, 0.0655541969078575, False, False, .Groups(1), "")
                            AddCusumPoint(31, -0.343320055642349, 0, False, False, .Groups(1), "")
                            AddCusumPoint(32, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(33, -0.812944806492418, 0, False, False, .Groups(1), "")
                            AddCusumPoint(34, 0, 0.300366572332892, False, False, .Groups(1), "")
                            AddCusumPoint(35, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(36, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(37, -0.6955386187799, 0, False, False, .Groups(1), "")
                            AddCusumPoint(38, -1.97810817612239, 0, False, False, .Groups(1), "")
                            AddCusumPoint(39, 0, 1.82664701259562, False, False, .Groups(1), "")
                            AddCusumPoint(40, 0, 2.24441977264102, False, True, .Groups(1), StringTable2.GetText(91450))
                            AddCusumPoint(41, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(42, 0, 0.0655541969078575, False, False, .Groups(1), "")
                            AddCusumPoint(43, 0, 1.07035789551585, False, False, .Groups(1), "")
                            AddCusumPoint(44, 0, 1.28266982706436, False, False, .Groups(1), "")
                            AddCusumPoint(45, -0.343320055642349, 0, False, False, .Groups(1), "")
                            AddCusumPoint(46, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(47, 0, 0, False, False, .Groups(1), "")
                            AddCusumPoint(48, 0, 0.417772760045409, False, False, .Groups(1), "")
                            AddCusumPoint(49, -1.399975745055, 0, False, False, .Groups(1), "")
                            AddCusumPoint(50, 0, 0.535178947757926, False, False, .Groups(1), "")
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(4)
                            AddDataPoint(1, -2, 2, .Groups(1))
                            AddDataPoint(50, -2, 2, .Groups(1))
                            ' The group's recorded Y range is then widened by 1 at each end; if
                            ' AddDataPoint recorded -2..2, it becomes -3..3. The custom pass reads
                            ' YMinMax, so it sees this extra room. Only the range fields change,
                            ' not the stored points.
                            .Groups(1).YMinMax.Min -= 1
                            .Groups(1).YMinMax.Max += 1
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                    End With
                Case DataKind.CountData
                    With plotIn
                        With .LineData(1)
                            AddDataPoint(1, 3, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(2, 2, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(3, 4, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(4, 5, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(5, 48, -1.7e+308, -1.7e+308, True, .Groups(1), 1, StringTable2.GetText(20303))
                            AddDataPoint(6, 27, -1.7e+308, -1.7e+308, True, .Groups(1), 1, StringTable2.GetText(28074))
                            AddDataPoint(7, 4, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(8, 7, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(9, 13, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(10, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(11, 3, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(12, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(13, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(14, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(15, 5, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(16, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(17, 4, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(18, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(19, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(20, 10, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(21, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(22, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(23, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(24, 4, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(25, 7, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(26, 7, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(27, 12, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(28, 5, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(29, 14, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(30, 11, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(31, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(32, 11, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(33, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(34, 7, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(35, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(36, 7, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(37, 5, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(38, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(39, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(40, 10, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(41, 9, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(42, 10, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(43, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(44, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(45, 8, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(46, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(47, 15, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(48, 12, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(49, 6, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            AddDataPoint(50, 11, -1.7e+308, -1.7e+308, False, .Groups(1), 0, "")
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(2)
                            AddDataPoint(1, 7.666666666666667, .Groups(1))
                            AddDataPoint(50, 7.666666666666667, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(3)
                            AddDataPoint(1, 9.632941176470588, .Groups(1))
                            AddDataPoint(50, 8.087058823529413, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(4)
                            AddDataPoint(1, 0, 16.4474061335626, .Groups(1))
                            AddDataPoint(2, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(7, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(8, 0, 16.3683003725996, .Groups(1))
                            AddDataPoint(9, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(43, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(44, 0, 16.3683003725996, .Groups(1))
                            AddDataPoint(45, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(50, 0, 16.2100888506735, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(5)
                            AddDataPoint(1, 1.81284035540269, 13.5204929779306, .Groups(1))
                            AddDataPoint(2, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(7, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(8, 1.86557752937805, 13.4677558039553, .Groups(1))
                            AddDataPoint(9, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(43, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(44, 1.86557752937805, 13.4677558039553, .Groups(1))
                            AddDataPoint(45, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(50, 1.97105187732875, 13.3622814560046, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(9)
                            AddDataPoint(1, 1, 14, .Groups(1))
                            AddDataPoint(50, 1, 14, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(6)
                            AddDataPoint(1, 0, 16.4474061335626, .Groups(1))
                            AddDataPoint(2, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(7, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(8, 0, 16.3683003725996, .Groups(1))
                            AddDataPoint(9, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(43, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(44, 0, 16.3683003725996, .Groups(1))
                            AddDataPoint(45, 0, 16.2100888506735, .Groups(1))
                            AddDataPoint(50, 0, 16.2100888506735, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(7)
                            AddDataPoint(1, 1.81284035540269, 13.5204929779306, .Groups(1))
                            AddDataPoint(2, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(7, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(8, 1.86557752937805, 13.4677558039553, .Groups(1))
                            AddDataPoint(9, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(43, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(44, 1.86557752937805, 13.4677558039553, .Groups(1))
                            AddDataPoint(45, 1.97105187732875, 13.3622814560046, .Groups(1))
                            AddDataPoint(50, 1.97105187732875, 13.3622814560046, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(8)
                            AddDataPoint(1, 4.73975351103468, 10.5935798222987, .Groups(1))
                            AddDataPoint(2, 4.81885927199771, 10.5144740613356, .Groups(1))
                            AddDataPoint(7, 4.81885927199771, 10.5144740613356, .Groups(1))
                            AddDataPoint(8, 4.76612209802236, 10.567211235311, .Groups(1))
                            AddDataPoint(9, 4.81885927199771, 10.5144740613356, .Groups(1))
                            AddDataPoint(43, 4.81885927199771, 10.5144740613356, .Groups(1))
                            AddDataPoint(44, 4.76612209802236, 10.567211235311, .Groups(1))
                            AddDataPoint(45, 4.81885927199771, 10.5144740613356, .Groups(1))
                            AddDataPoint(50, 4.81885927199771, 10.5144740613356, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                    End With
                Case DataKind.IndividualData
                    With plotIn
                        With .LineData(1)
                            AddDataPoint(1, 247, False, .Groups(1), 0, "", "")
                            AddDataPoint(2, 253, False, .Groups(1), 0, "", "")
                            AddDataPoint(3, 255, False, .Groups(1), 0, "", "")
                            AddDataPoint(4, 257, False, .Groups(1), 0, "", "")
                            AddDataPoint(5, 254, False, .Groups(1), 0, "", "")
                            AddDataPoint(6, 263, False, .Groups(1), 0, "", "")
                            AddDataPoint(7, 259, False, .Groups(1), 0, "", "")
                            AddDataPoint(8, 259, False, .Groups(1), 0, "", "")
                            AddDataPoint(9, 255, False, .Groups(1), 0, "", "")
                            AddDataPoint(10, 275, False, .Groups(1), 0, "", "")
                            AddDataPoint(11, 277, True, .Groups(1), 0, StringTable2.GetText(92724), StringTable2.GetText(536108))
                            AddDataPoint(12, 233, True, .Groups(1), 0, StringTable2.GetText(93576), StringTable2.GetText(536123))
                            AddDataPoint(13, 259, False, .Groups(1), 0, "", "")
                            AddDataPoint(14, 254, False, .Groups(1), 0, "", "")
                            AddDataPoint(15, 250, False, .Groups(1), 0, "", "")
                            AddDataPoint(16, 251, False, .Groups(1), 0, "", "")
                            AddDataPoint(17, 257, False, .Groups(1), 0, "", "")
                            AddDataPoint(18, 256, False, .Groups(1), 0, "", "")
                            AddDataPoint(19, 249, False, .Groups(1), 0, "", "")
                            AddDataPoint(20, 243, False, .Groups(1), 0, "", "")
                            AddDataPoint(21, 241, False, .Groups(1), 0, "", "")
                            AddDataPoint(22, 244, False, .Groups(1), 0, "", "")
                            AddDataPoint(23, 250, False, .Groups(1), 0, "", "")
                            AddDataPoint(24, 239, False, .Groups(1), 0, "", "")
                            AddDataPoint(25, 247, False, .Groups(1), 0, "", "")
                            AddDataPoint(26, 242, False, .Groups(1), 0, "", "")
                            AddDataPoint(27, 250, False, .Groups(1), 0, "", "")
                            AddDataPoint(28, 246, True, .Groups(1), 0, StringTable2.GetText(90734), StringTable2.GetText(536130))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(2)
                            AddDataPoint(1, 252.32142857142858, .Groups(1))
                            AddDataPoint(28, 252.32142857142858, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(3)
                            AddDataPoint(1, 259.6995073891626, .Groups(1))
                            AddDataPoint(28, 244.94334975369458, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(4)
                            AddDataPoint(1, 223.36106978649, 281.281787356367, .Groups(1))
                            AddDataPoint(28, 223.36106978649, 281.281787356367, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(5)
                            AddDataPoint(1, 233.014522714803, 271.628334428054, .Groups(1))
                            AddDataPoint(28, 233.014522714803, 271.628334428054, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(8)
                            AddDataPoint(1, 242.667975643116, 261.974881499742, .Groups(1))
                            AddDataPoint(28, 242.667975643116, 261.974881499742, .Groups(1))
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                        With .LineData(9)
                            AddDataPoint(1, 255, 227, 277, False, .Groups(1), 0, "")
                            AddDataPoint(28, 255, 227, 277, False, .Groups(1), 0, "")
                            With .Groups(1)
                                ReDim Preserve .XYData(.NumDataPoints)
                            End With
                        End With
                    End With
            End Select

            ' Runs only when plot.Ex.Custom is exactly 1. It maps every point from the span its
            ' lines cover onto the axis span stored in plot.Ex, then rebuilds each group's X and Y
            ' ranges from the moved points.
            If plot.Ex.Custom = 1 Then
                ' boundYMin and boundYMax keep the DataBounds Y limits for clamping Lower and
                ' Upper later. They are separate from yMin and yMax, which become the source span.
                Dim boundYMin, yMin, boundYMax, yMax As Double
                Dim axisYMax, axisYMin, yScale As Double
                xMin = 1.7e+308 'X min
                xMax = -1.7e+308 'X max
                yMin = 1.7e+308 'Y min
                yMax = -1.7e+308 'Y max
                For lineIdx = 1 To plotIn.MaxDataIndex
                    With plotIn.LineData(lineIdx)
                        For groupIdx = 1 To .NumGroups
                            With .Groups(groupIdx)
                                ' MinValue and Larger keep the running extreme, so the ±1.7e+308
                                ' seeds give way to any real range value.
                                yMin = MathHelper.MinValue(yMin, .YMinMax.Min)
                                yMax = MathHelper.Larger(yMax, .YMinMax.Max)
                                xMin = MathHelper.MinValue(xMin, .XMinMax.Min)
                                xMax = MathHelper.Larger(xMax, .XMinMax.Max)
                            End With
                        Next
                    End With
                Next
                ' The same variables are passed as both inputs and outputs, so whatever range
                ' ComputeAxisRange produces replaces the raw extremes and becomes the source span
                ' for the mapping.
                PlotCalculations.ComputeAxisRange(xMin, xMax, xMin, xMax)
                PlotCalculations.ComputeAxisRange(yMin, yMax, yMin, yMax)
                ' The target span starts from the axis limits stored on plot.Ex.
                axisXMin = .Ex.XMin
                axisXMax = .Ex.XMax
                axisYMin = .Ex.YMin
                axisYMax = .Ex.YMax
                ' Both target spans go through ExpandAxisRange twice, with 3 here and with 1 after
                ' the DataBounds step, so the bounds are applied between the two calls.
                PlotCalculations.ExpandAxisRange(axisXMin, axisXMax, 3)
                PlotCalculations.ExpandAxisRange(axisYMin, axisYMax, 3)
                ' A DataBounds limit of -1.7e+308 counts as unset and changes nothing. A set limit
                ' narrows the target span, using Larger for the minimum and MinValue for the
                ' maximum so the axis keeps the overlap, and also becomes the source limit. For
                ' example, if the expanded axis runs 0..100 and DataBounds.XMin is 10, the target
                ' starts at 10 and so does the source.
                If .DataBounds.XMin <> -1.7e+308 Then
                    axisXMin = MathHelper.Larger(.DataBounds.XMin, axisXMin)
                    xMin = .DataBounds.XMin
                End If
                If .DataBounds.XMax <> -1.7e+308 Then
                    axisXMax = MathHelper.MinValue(.DataBounds.XMax, axisXMax)
                    xMax = .DataBounds.XMax
                End If
                ' The Y limits follow the same rule as X: a set YMin raises the target minimum and
                ' replaces yMin, and a set YMax lowers the target maximum and replaces yMax.
                If .DataBounds.YMin <> -1.7e+308 Then
                    axisYMin = MathHelper.Larger(.DataBounds.YMin, axisYMin)
                    yMin = .DataBounds.YMin
                End If
                ' boundYMin is captured whether or not it is set, and the point loop tests it
                ' against -1.7e+308 again before clamping. boundYMax below works the same way.
                boundYMin = .DataBounds.YMin
                If .DataBounds.YMax <> -1.7e+308 Then
                    axisYMax = MathHelper.MinValue(.DataBounds.YMax, axisYMax)
                    yMax = .DataBounds.YMax
                End If
                boundYMax = .DataBounds.YMax
                PlotCalculations.ExpandAxisRange(axisXMin, axisXMax, 1)
                PlotCalculations.ExpandAxisRange(axisYMin, axisYMax, 1)
                ' Each scale stretches the source span onto the target span. The mapping below is
                ' v' = (v - min) × scale + axisMin, which sends the source minimum to axisMin and
                ' the source maximum to axisMax. For example, a source of 1..50 and a target of
                ' 0..98 give xScale = 98 / 49 = 2, so x = 25 maps to (25 - 1) × 2 + 0 = 48. If a
                ' source span is zero, the Double division yields infinity or NaN rather than
                ' raising an error.
                xScale = (axisXMax - axisXMin) / (xMax - xMin)
                yScale = (axisYMax - axisYMin) / (yMax - yMin)
                ' The rewrite is skipped only when both ratios are exactly 1. Any other ratio on
                ' either axis sends every point through the mapping.
                If (xScale <> 1) Or (yScale <> 1) Then
                    ' Every line from 0 up, every group and every point is rewritten in place.
                    For lineIdx = 0 To plotIn.MaxDataIndex
                        With plotIn.LineData(lineIdx)
                            For groupIdx = 1 To .NumGroups
                                With .Groups(groupIdx)
                                    ' Each group's ranges are reset to the seeds so that the
                                    ' UpdateRange calls below rebuild them from the moved points
                                    ' alone.
                                    .XMinMax.Min = 1.7e+308
                                    .XMinMax.Max = -1.7e+308
                                    .YMinMax.Min = 1.7e+308
                                    .YMinMax.Max = -1.7e+308
                                    For pointIdx = 1 To .NumDataPoints
                                        ' Each coordinate is mapped only if it is not -1.7e+308,
                                        ' so absent values are not moved to a real position. Lower
                                        ' and Upper use the Y source span and yScale, so they move
                                        ' together with Y.
                                        If .XYData(pointIdx).X <> -1.7e+308 Then
                                            .XYData(pointIdx).X = (.XYData(pointIdx).X - xMin) * xScale + axisXMin
                                        End If
                                        If .XYData(pointIdx).Y <> -1.7e+308 Then
                                            .XYData(pointIdx).Y = (.XYData(pointIdx).Y - yMin) * yScale + axisYMin
                                        End If
                                        If .XYData(pointIdx).Lower <> -1.7e+308 Then
                                            .XYData(pointIdx).Lower = (.XYData(pointIdx).Lower - yMin) * yScale + axisYMin
                                        End If
                                        If .XYData(pointIdx).Upper <> -1.7e+308 Then
                                            .XYData(pointIdx).Upper = (.XYData(pointIdx).Upper - yMin) * yScale + axisYMin
                                        End If
                                        ' X and Y are then clamped into the target span, so a
                                        ' point beyond a DataBounds limit is pinned to the axis
                                        ' edge. With a target of 10..100, for example, a mapped X
                                        ' of 5 becomes 10.
                                        .XYData(pointIdx).X = MathHelper.MinValue(.XYData(pointIdx).X, axisXMax)
                                        .XYData(pointIdx).X = MathHelper.Larger(.XYData(pointIdx).X, axisXMin)
                                        .XYData(pointIdx).Y = MathHelper.MinValue(.XYData(pointIdx).Y, axisYMax)
                                        .XYData(pointIdx).Y = MathHelper.Larger(.XYData(pointIdx).Y, axisYMin)
                                        ' Lower and Upper are clamped only to the DataBounds Y
                                        ' limits that are set, never to the axis span.
                                        If boundYMax <> -1.7e+308 Then
                                            .XYData(pointIdx).Lower = MathHelper.MinValue(.XYData(pointIdx).Lower, boundYMax)
                                            .XYData(pointIdx).Upper = MathHelper.MinValue(.XYData(pointIdx).Upper, boundYMax)
                                        End If
                                        If boundYMin <> -1.7e+308 Then
                                            .XYData(pointIdx).Lower = MathHelper.Larger(.XYData(pointIdx).Lower, boundYMin)
                                            .XYData(pointIdx).Upper = MathHelper.Larger(.XYData(pointIdx).Upper, boundYMin)
                                        End If
                                        ' UpdateRange receives each final X and Y together with
                                        ' the group's range fields, so the ranges are rebuilt from
                                        ' the moved positions. Lower and Upper do not feed
                                        ' YMinMax.
                                        MathHelper.UpdateRange(.XYData(pointIdx).X, .XMinMax.Min, .XMinMax.Max)
                                        MathHelper.UpdateRange(.XYData(pointIdx).Y, .YMinMax.Min, .YMinMax.Max)
                                    Next
                                End With
                            Next
                        End With
                    Next
                End If
            End If
        End With
    End Sub

End Module
End Namespace
