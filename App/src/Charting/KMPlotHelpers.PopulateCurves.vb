' Fills a KMPlotInType with fixed sample curves chosen by KMPlot.DataType, so a chart can be drawn
' without real input. PopulateCurves first copies the group count, sizes LineData and the
' group-name array, and resets the labels. The Select Case then writes group 1 of LineData(1) and,
' when MaxDataIndex is above 1, group 1 of LineData(2), point by point through AddDataPoint. A
' second pass builds groups 2 and up from those first groups by cloning and shifting, and labels
' the groups. When the example is custom and rescaling is requested, every point is mapped
' linearly from the combined data range into the example's axis range, and the range fields are
' rebuilt from the mapped points.
Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>
    ''' KMPlotIn is passed ByRef so the caller sees the arrays this routine reallocates; KMPlot is
    ''' only read. KMPlot.MaxDataIndex must be at least 1, because every data-kind branch writes
    ''' LineData(1) and index 1 is out of range when the upper bound is 0. KMPlot.Ex.NumGroups must
    ''' be at least 1 for the kinds that size Groups from it, since they then write Groups(1).
    ''' </summary>
    Friend Sub PopulateCurves(ByVal KMPlot As KMPlotType, ByRef KMPlotIn As KMPlotInType)

        ' This module generates simulated data based on the input in the KMPlot

        ' object.

        ' Variables

        Dim NumGroups As Integer
        Dim Group As Integer
        ' Lower and Upper are scratch values here. The mirror steps use them to hold 1 minus a
        ' bound, or 1 minus a range end, before writing them back crosswise.
        Dim Lower, Upper As Double
        Dim DataIndex As Integer
        ' Rate is the vertical offset added in the DataCentered/DataReference branch. AtRisk holds
        ' 1 minus Y while a point is being mirrored.
        Dim Rate, AtRisk As Double
        Dim r As Integer
        Dim K As Integer
        Dim n As Integer
        ' X and Y are not point coordinates. They are reused near the end as the horizontal and
        ' vertical scale factors of the rescale mapping.
        Dim X, Y As Double
        ' These hold the combined source range of all curves, widened by ComputeAxisRange and then
        ' overridden by any DataBounds value that is set.
        Dim XMin, XMax, YMin, YMax As Double
        ' These hold the target range copied from KMPlot.Ex. They are widened, clipped by
        ' DataBounds and widened again before the mapping uses them.
        Dim ExXMin, ExXMax, ExYMin, ExYMax As Double
        ' These keep the raw DataBounds Y limits, which clamp each point's Upper and Lower values.
        ' -1.7E+308 in either one means that side is not clamped.
        Dim YMinRef, YMaxRef As Double

        ' The group count comes from the example settings even when Has1Group is set. The name
        ' array and the cloned groups below are sized from this value, not from the count given to
        ' SpInParms.
        NumGroups = KMPlot.Ex.NumGroups

        ' Has1Group changes only the group count in the input parameters; the curve data built
        ' below is not reduced to one group.
        If KMPlot.Has1Group Then
            KMPlotIn.SpInParms.NumGroups = 1
        Else
            KMPlotIn.SpInParms.NumGroups = NumGroups
        End If

        ' The data-index count is copied from KMPlot. Both the Select Case and the later passes
        ' loop up to this value.
        KMPlotIn.MaxDataIndex = KMPlot.MaxDataIndex
        ' LineData gets indices 0 to MaxDataIndex; the code uses 1 to MaxDataIndex and leaves slot
        ' 0 unused. ReDim without Preserve drops any curves held before, so the routine always
        ' rebuilds from scratch.
        ReDim KMPlotIn.LineData(KMPlotIn.MaxDataIndex)
        ' GroupName gets indices 0 to NumGroups; only 1 to NumGroups are filled below.
        ReDim KMPlotIn.SpInParms.GroupName(NumGroups)

        ' Every name is the same StringTable2 entry 60663 followed by the group number, so group 3
        ' reads as that text plus "3".
        For Group = 1 To NumGroups
            KMPlotIn.SpInParms.GroupName(Group) = StringTable2.GetText(60663) & Group.ToString
        Next Group
        ' The labels are reset through SetDefaults before any curve is built. The routine sets no
        ' further label fields on SpInParms afterwards.
        KMPlotIn.SpInParms.Labels.SetDefaults()


        ' Each branch writes group 1 of LineData(1) and, when a second data index exists, group 1
        ' of LineData(2). Groups 2 and up are left for the cloning pass after the Select. A
        ' DataType that matches no branch leaves LineData with the freshly reallocated default
        ' entries.
        Select Case KMPlot.DataType
            ' The three percent kinds share one table. PercentPlain keeps Y as written.
            ' PercentBand and DataPercentSymbols mirror every point afterwards, and
            ' DataPercentSymbols also drops the two leading points.
            Case DataKind.PercentPlain, DataKind.PercentBand, DataKind.DataPercentSymbols
                ' Groups is sized from NumGroups here, unlike the single-group kinds further down,
                ' so the cloning pass later copies this curve into each extra group.
                With KMPlotIn.LineData(1)
                    .NumGroups = NumGroups
                    ReDim .Groups(.NumGroups)
                    ' XYData starts with only element 0. The points land at 1 to NumDataPoints,
                    ' which is the range the mirror loop walks, and the ReDim Preserve after the
                    ' table trims the array to that count.
                    ReDim .Groups(1).XYData(0)
                    ' DataPercentSymbols skips both (0, 1) and (12.5, 1). Its first stored point
                    ' is (12.5, 0.94118), so the series begins at the first drop rather than at
                    ' the full level.
                    If KMPlot.DataType <> DataKind.DataPercentSymbols Then
                        AddDataPoint(0.0, 1, 1, 1, 0, .Groups(1))
                    End If
                    If KMPlot.DataType <> DataKind.DataPercentSymbols Then
                        AddDataPoint(12.5, 1, 1, 1, 0, .Groups(1))
                    End If
                    ' The table is a step curve. Each drop is written as two points at the same X,
                    ' the old level and then the new one, and the third and fourth arguments
                    ' bracket Y in most rows. Rows whose last argument is 1, such as X 36.0, carry
                    ' 0 for both bounds and keep the current level between steps.
                    AddDataPoint(12.5, 0.94118, 0.82933, 1, 0, .Groups(1))
                    AddDataPoint(24.4, 0.94118, 0.82933, 1, 0, .Groups(1))
                    AddDataPoint(24.4, 0.88235, 0.7292, 1, 0, .Groups(1))
                    AddDataPoint(36.0, 0.88235, 0, 0, 1, .Groups(1))
                    AddDataPoint(58.2, 0.88235, 0.7292, 1, 0, .Groups(1))
                    AddDataPoint(58.2, 0.81933, 0.63387, 1, 0, .Groups(1))
                    AddDataPoint(68.0, 0.81933, 0.63387, 1, 0, .Groups(1))
                    AddDataPoint(68.0, 0.7563, 0.548, 0.96461, 0, .Groups(1))
                    AddDataPoint(69.1, 0.7563, 0.548, 0.96461, 0, .Groups(1))
                    AddDataPoint(69.1, 0.69328, 0.46867, 0.91788, 0, .Groups(1))
                    AddDataPoint(80.0, 0.69328, 0, 0, 1, .Groups(1))
                    AddDataPoint(95.5, 0.69328, 0.46867, 0.91788, 0, .Groups(1))
                    AddDataPoint(95.5, 0.62395, 0.3842, 0.8637, 0, .Groups(1))
                    AddDataPoint(96.6, 0.62395, 0.3842, 0.8637, 0, .Groups(1))
                    AddDataPoint(96.6, 0.55462, 0.30597, 0.80328, 0, .Groups(1))
                    AddDataPoint(97.0, 0.55462, 0.30597, 0.80328, 0, .Groups(1))
                    AddDataPoint(97.0, 0.48529, 0.23332, 0.73727, 0, .Groups(1))
                    AddDataPoint(105.0, 0.48529, 0, 0, 1, .Groups(1))
                    AddDataPoint(114.2, 0.48529, 0.23332, 0.73727, 0, .Groups(1))
                    AddDataPoint(114.2, 0.40441, 0.14939, 0.65943, 0, .Groups(1))
                    AddDataPoint(118.0, 0.40441, 0, 0, 1, .Groups(1))
                    AddDataPoint(123.2, 0.40441, 0.14939, 0.65943, 0, .Groups(1))
                    AddDataPoint(123.2, 0.30331, 0.04634, 0.56028, 0, .Groups(1))
                    AddDataPoint(125.6, 0.30331, 0.04634, 0.56028, 0, .Groups(1))
                    AddDataPoint(125.6, 0.20221, 0, 0.43784, 0, .Groups(1))
                    AddDataPoint(134.0, 0.20221, 0, 0, 1, .Groups(1))
                    AddDataPoint(152.7, 0.20221, 0, 0, 1, .Groups(1))
                    AddDataPoint(152.7, 0.20221, 0, 0.43784, 0, .Groups(1))
                    ' ReDim Preserve sets the upper bound to NumDataPoints and keeps the stored
                    ' points. The mirror loop and the later passes run to NumDataPoints, so they
                    ' touch exactly the filled entries.
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    ' Mirroring turns each Y into 1 - Y and swaps the bounds so the smaller value
                    ' stays in Lower. Traced on (12.5, 0.94118, 0.82933, 1): Y becomes 0.05882,
                    ' Upper becomes 1 - 0.82933 = 0.17067, and Lower becomes 1 - 1 = 0. A row
                    ' written with both bounds 0, such as X 36.0, ends with both bounds at 1.
                    If KMPlot.DataType = DataKind.PercentBand Or KMPlot.DataType = DataKind.DataPercentSymbols Then
                        For r = 1 To .Groups(1).NumDataPoints
                            AtRisk = 1 - .Groups(1).XYData(r).Y
                            Lower = 1 - .Groups(1).XYData(r).Lower
                            Upper = 1 - .Groups(1).XYData(r).Upper
                            .Groups(1).XYData(r).Y = AtRisk
                            .Groups(1).XYData(r).Upper = Lower
                            .Groups(1).XYData(r).Lower = Upper
                        Next r
                        ' The stored Y range is mirrored the same way without rescanning the
                        ' points. The new Min is 1 minus the old Max and the new Max is 1 minus
                        ' the old Min, so a range of 0.2 to 1 becomes 0 to 0.8.
                        Lower = 1 - .Groups(1).YMinMax.Max
                        Upper = 1 - .Groups(1).YMinMax.Min
                        .Groups(1).YMinMax.Min = Lower
                        .Groups(1).YMinMax.Max = Upper
                        ' CLMinMax gets the same mirror, so it follows the swapped Lower and Upper
                        ' values without a rescan.
                        Lower = 1 - .Groups(1).CLMinMax.Max
                        Upper = 1 - .Groups(1).CLMinMax.Min
                        .Groups(1).CLMinMax.Min = Lower
                        .Groups(1).CLMinMax.Max = Upper
                    End If
                    ' The second data index is filled only when more than one is requested.
                    ' Indexes above 2, if MaxDataIndex allows them, get no points from this
                    ' branch.
                    If KMPlotIn.MaxDataIndex > 1 Then
                        With KMPlotIn.LineData(2)
                            .NumGroups = NumGroups
                            ReDim .Groups(.NumGroups)
                            ReDim .Groups(1).XYData(0)
                            ' This smooth companion curve opens with (0, 1) written twice, then
                            ' has 38 evenly spaced points out to X 158.33. Unlike LineData(1), it
                            ' keeps its leading points for DataPercentSymbols.
                            AddDataPoint(0.0, 1, 1, 1, 0, .Groups(1))
                            AddDataPoint(0.0, 1, 1, 1, 0, .Groups(1))
                            AddDataPoint(4.16666666666667, 0.99886, 0.9641, 0.99996, 0, .Groups(1))
                            AddDataPoint(8.33333333333333, 0.99541, 0.92982, 0.99971, 0, .Groups(1))
                            AddDataPoint(12.5, 0.98964, 0.89652, 0.99901, 0, .Groups(1))
                            AddDataPoint(16.6666666666667, 0.98157, 0.86403, 0.99764, 0, .Groups(1))
                            AddDataPoint(20.8333333333333, 0.97125, 0.83226, 0.99538, 0, .Groups(1))
                            AddDataPoint(25.0, 0.95875, 0.80112, 0.99203, 0, .Groups(1))
                            AddDataPoint(29.1666666666667, 0.94414, 0.77054, 0.9874, 0, .Groups(1))
                            AddDataPoint(33.3333333333333, 0.92752, 0.74047, 0.98134, 0, .Groups(1))
                            AddDataPoint(37.5, 0.909, 0.71082, 0.97368, 0, .Groups(1))
                            AddDataPoint(41.6666666666667, 0.8887, 0.68154, 0.96434, 0, .Groups(1))
                            AddDataPoint(45.8333333333333, 0.86676, 0.65257, 0.95323, 0, .Groups(1))
                            AddDataPoint(50.0, 0.84332, 0.62384, 0.94031, 0, .Groups(1))
                            AddDataPoint(54.1666666666667, 0.81852, 0.59529, 0.9256, 0, .Groups(1))
                            AddDataPoint(58.3333333333333, 0.79253, 0.56687, 0.90914, 0, .Groups(1))
                            AddDataPoint(62.5, 0.7655, 0.53851, 0.89103, 0, .Groups(1))
                            AddDataPoint(66.6666666666667, 0.73759, 0.51017, 0.8714, 0, .Groups(1))
                            AddDataPoint(70.8333333333333, 0.70897, 0.48183, 0.85043, 0, .Groups(1))
                            AddDataPoint(75.0, 0.67981, 0.45345, 0.82833, 0, .Groups(1))
                            AddDataPoint(79.1666666666667, 0.65025, 0.42505, 0.80532, 0, .Groups(1))
                            AddDataPoint(83.3333333333333, 0.62046, 0.39664, 0.78165, 0, .Groups(1))
                            AddDataPoint(87.5, 0.59059, 0.36829, 0.75756, 0, .Groups(1))
                            AddDataPoint(91.6666666666667, 0.56079, 0.34008, 0.73331, 0, .Groups(1))
                            AddDataPoint(95.8333333333334, 0.53118, 0.31213, 0.70911, 0, .Groups(1))
                            AddDataPoint(100.0, 0.50191, 0.28458, 0.68516, 0, .Groups(1))
                            AddDataPoint(104.166666666667, 0.47309, 0.25762, 0.66163, 0, .Groups(1))
                            AddDataPoint(108.333333333333, 0.44483, 0.23144, 0.63865, 0, .Groups(1))
                            AddDataPoint(112.5, 0.41724, 0.20624, 0.61634, 0, .Groups(1))
                            AddDataPoint(116.666666666667, 0.39039, 0.1822, 0.59475, 0, .Groups(1))
                            AddDataPoint(120.833333333333, 0.36438, 0.15952, 0.57393, 0, .Groups(1))
                            AddDataPoint(125.0, 0.33926, 0.13835, 0.55391, 0, .Groups(1))
                            AddDataPoint(129.166666666667, 0.3151, 0.11881, 0.53468, 0, .Groups(1))
                            AddDataPoint(133.333333333333, 0.29194, 0.101, 0.51624, 0, .Groups(1))
                            AddDataPoint(137.5, 0.26982, 0.08496, 0.49857, 0, .Groups(1))
                            AddDataPoint(141.666666666667, 0.24876, 0.07069, 0.48164, 0, .Groups(1))
                            AddDataPoint(145.833333333333, 0.22878, 0.05816, 0.46541, 0, .Groups(1))
                            AddDataPoint(150.0, 0.20988, 0.0473, 0.44987, 0, .Groups(1))
                            AddDataPoint(154.166666666667, 0.19207, 0.03801, 0.43496, 0, .Groups(1))
                            AddDataPoint(158.333333333333, 0.17534, 0.03018, 0.42067, 0, .Groups(1))
                            ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                            ' The block above touched only LineData(1), so this curve is mirrored
                            ' separately, each with its own points, Y range and CL range.
                            If KMPlot.DataType = DataKind.PercentBand Or KMPlot.DataType = DataKind.DataPercentSymbols Then
                                For r = 1 To .Groups(1).NumDataPoints
                                    AtRisk = 1 - .Groups(1).XYData(r).Y
                                    Lower = 1 - .Groups(1).XYData(r).Lower
                                    Upper = 1 - .Groups(1).XYData(r).Upper
                                    .Groups(1).XYData(r).Y = AtRisk
                                    .Groups(1).XYData(r).Upper = Lower
                                    .Groups(1).XYData(r).Lower = Upper
                                Next r
                                Lower = 1 - .Groups(1).YMinMax.Max
                                Upper = 1 - .Groups(1).YMinMax.Min
                                .Groups(1).YMinMax.Min = Lower
                                .Groups(1).YMinMax.Max = Upper
                                Lower = 1 - .Groups(1).CLMinMax.Max
                                Upper = 1 - .Groups(1).CLMinMax.Min
                                .Groups(1).CLMinMax.Min = Lower
                                .Groups(1).CLMinMax.Max = Upper
                            End If
                        End With
                    End If
                End With

            ' NumberPlain holds a rising step curve on the same X steps as the percent table. It
            ' starts from 0 instead of 1, and its upper bounds pass 1 toward the end, reaching
            ' 4.08874 at X 125.6. No mirroring applies to the number kinds.
            Case DataKind.NumberPlain
                With KMPlotIn.LineData(1)
                    .NumGroups = NumGroups
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                    AddDataPoint(12.5, 0, 0, 0, 0, .Groups(1))
                    AddDataPoint(12.5, 0.06062, 0, 0.18714, 0, .Groups(1))
                    AddDataPoint(24.4, 0.06062, 0, 0.18714, 0, .Groups(1))
                    AddDataPoint(24.4, 0.12516, 0, 0.31581, 0, .Groups(1))
                    AddDataPoint(36.0, 0.12516, 0, 0, 1, .Groups(1))
                    AddDataPoint(58.2, 0.12516, 0, 0.31581, 0, .Groups(1))
                    AddDataPoint(58.2, 0.19927, 0, 0.45591, 0, .Groups(1))
                    AddDataPoint(68.0, 0.19927, 0, 0.45591, 0, .Groups(1))
                    AddDataPoint(68.0, 0.27931, 0.03603, 0.60149, 0, .Groups(1))
                    AddDataPoint(69.1, 0.27931, 0.03603, 0.60149, 0, .Groups(1))
                    AddDataPoint(69.1, 0.36633, 0.08568, 0.75786, 0, .Groups(1))
                    AddDataPoint(80.0, 0.36633, 0, 0, 1, .Groups(1))
                    AddDataPoint(95.5, 0.36633, 0.08568, 0.75786, 0, .Groups(1))
                    AddDataPoint(95.5, 0.47169, 0.14653, 0.95659, 0, .Groups(1))
                    AddDataPoint(96.6, 0.47169, 0.14653, 0.95659, 0, .Groups(1))
                    AddDataPoint(96.6, 0.58947, 0.21906, 1.18427, 0, .Groups(1))
                    AddDataPoint(97.0, 0.58947, 0.21906, 1.18427, 0, .Groups(1))
                    AddDataPoint(97.0, 0.723, 0.3048, 1.45536, 0, .Groups(1))
                    AddDataPoint(105.0, 0.723, 0, 0, 1, .Groups(1))
                    AddDataPoint(114.2, 0.723, 0.3048, 1.45536, 0, .Groups(1))
                    AddDataPoint(114.2, 0.90532, 0.41638, 1.90117, 0, .Groups(1))
                    AddDataPoint(118.0, 0.90532, 0, 0, 1, .Groups(1))
                    AddDataPoint(123.2, 0.90532, 0.41638, 1.90117, 0, .Groups(1))
                    AddDataPoint(123.2, 1.193, 0.57933, 3.0717, 0, .Groups(1))
                    AddDataPoint(125.6, 1.193, 0.57933, 3.0717, 0, .Groups(1))
                    AddDataPoint(125.6, 1.59847, 0.82589, 4.08874, 0, .Groups(1))
                    AddDataPoint(134.0, 1.59847, 0, 0, 1, .Groups(1))
                    AddDataPoint(152.7, 1.59847, 0, 0, 1, .Groups(1))
                    AddDataPoint(152.7, 1.59847, 0.82589, 4.08874, 0, .Groups(1))
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                        ' The companion rises smoothly from 0 on the same 40-point X grid as the
                        ' percent companion, with (0, 0) written twice at the start.
                        AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                        AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                        AddDataPoint(4.16666666666667, 0.00114, 0.00004, 0.03656, 0, .Groups(1))
                        AddDataPoint(8.33333333333333, 0.0046, 0.00029, 0.07276, 0, .Groups(1))
                        AddDataPoint(12.5, 0.01041, 0.00099, 0.10923, 0, .Groups(1))
                        AddDataPoint(16.6666666666667, 0.0186, 0.00237, 0.14614, 0, .Groups(1))
                        AddDataPoint(20.8333333333333, 0.02917, 0.00463, 0.18361, 0, .Groups(1))
                        AddDataPoint(25.0, 0.04213, 0.008, 0.22174, 0, .Groups(1))
                        AddDataPoint(29.1666666666667, 0.05748, 0.01268, 0.26066, 0, .Groups(1))
                        AddDataPoint(33.3333333333333, 0.07524, 0.01884, 0.30047, 0, .Groups(1))
                        AddDataPoint(37.5, 0.09541, 0.02667, 0.34133, 0, .Groups(1))
                        AddDataPoint(41.6666666666667, 0.11799, 0.03631, 0.38339, 0, .Groups(1))
                        AddDataPoint(45.8333333333333, 0.14299, 0.0479, 0.42683, 0, .Groups(1))
                        AddDataPoint(50.0, 0.17041, 0.06154, 0.47186, 0, .Groups(1))
                        AddDataPoint(54.1666666666667, 0.20025, 0.07731, 0.5187, 0, .Groups(1))
                        AddDataPoint(58.3333333333333, 0.23253, 0.09525, 0.56763, 0, .Groups(1))
                        AddDataPoint(62.5, 0.26723, 0.11537, 0.61895, 0, .Groups(1))
                        AddDataPoint(66.6666666666667, 0.30436, 0.13765, 0.673, 0, .Groups(1))
                        AddDataPoint(70.8333333333333, 0.34394, 0.16201, 0.73016, 0, .Groups(1))
                        AddDataPoint(75.0, 0.38595, 0.18835, 0.79086, 0, .Groups(1))
                        AddDataPoint(79.1666666666667, 0.4304, 0.21652, 0.85555, 0, .Groups(1))
                        AddDataPoint(83.3333333333333, 0.47729, 0.24635, 0.92472, 0, .Groups(1))
                        AddDataPoint(87.5, 0.52663, 0.27765, 0.99888, 0, .Groups(1))
                        AddDataPoint(91.6666666666667, 0.57841, 0.31019, 1.07858, 0, .Groups(1))
                        AddDataPoint(95.8333333333334, 0.63265, 0.34375, 1.16435, 0, .Groups(1))
                        AddDataPoint(100.0, 0.68933, 0.37811, 1.25673, 0, .Groups(1))
                        AddDataPoint(104.166666666667, 0.74847, 0.41305, 1.35625, 0, .Groups(1))
                        AddDataPoint(108.333333333333, 0.81006, 0.44839, 1.46342, 0, .Groups(1))
                        AddDataPoint(112.5, 0.8741, 0.48396, 1.57873, 0, .Groups(1))
                        AddDataPoint(116.666666666667, 0.9406, 0.51962, 1.70265, 0, .Groups(1))
                        AddDataPoint(120.833333333333, 1.00956, 0.55525, 1.83559, 0, .Groups(1))
                        AddDataPoint(125.0, 1.08098, 0.59076, 1.97798, 0, .Groups(1))
                        AddDataPoint(129.166666666667, 1.15486, 0.62609, 2.13021, 0, .Groups(1))
                        AddDataPoint(133.333333333333, 1.2312, 0.66118, 2.29264, 0, .Groups(1))
                        AddDataPoint(137.5, 1.31, 0.69601, 2.46562, 0, .Groups(1))
                        AddDataPoint(141.666666666667, 1.39127, 0.73057, 2.64951, 0, .Groups(1))
                        AddDataPoint(145.833333333333, 1.47501, 0.76483, 2.84462, 0, .Groups(1))
                        AddDataPoint(150.0, 1.56121, 0.79881, 3.05128, 0, .Groups(1))
                        AddDataPoint(154.166666666667, 1.64988, 0.8325, 3.26981, 0, .Groups(1))
                        AddDataPoint(158.333333333333, 1.74102, 0.86591, 3.50053, 0, .Groups(1))
                        ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    End With
                End If

            ' NumberRef's first curve has 52 points. Four sit at X 0 while Y and its bounds climb
            ' from 0, and then there is one point every 2.6167 units up to X 125.6.
            Case DataKind.NumberRef
                With KMPlotIn.LineData(1)
                    .NumGroups = NumGroups
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                    AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                    AddDataPoint(0.0, 0.00074, 0, 0, 0, .Groups(1))
                    AddDataPoint(0.0, 0.00074, 0.0001, 0.00522, 0, .Groups(1))
                    AddDataPoint(2.61666666666667, 0.00197, 0.00028, 0.01398, 0, .Groups(1))
                    AddDataPoint(5.23333333333333, 0.00237, 0.00033, 0.01682, 0, .Groups(1))
                    AddDataPoint(7.85, 0.00243, 0.00035, 0.01678, 0, .Groups(1))
                    AddDataPoint(10.4666666666667, 0.00315, 0.0007, 0.01426, 0, .Groups(1))
                    AddDataPoint(13.0833333333333, 0.00338, 0.00082, 0.01393, 0, .Groups(1))
                    AddDataPoint(15.7, 0.00334, 0.00083, 0.01345, 0, .Groups(1))
                    AddDataPoint(18.3166666666667, 0.00318, 0.00079, 0.01271, 0, .Groups(1))
                    AddDataPoint(20.9333333333333, 0.00303, 0.00076, 0.01214, 0, .Groups(1))
                    AddDataPoint(23.55, 0.00303, 0.00076, 0.01214, 0, .Groups(1))
                    AddDataPoint(26.1666666666667, 0.00303, 0.00076, 0.01214, 0, .Groups(1))
                    AddDataPoint(28.7833333333333, 0.00303, 0.00076, 0.01214, 0, .Groups(1))
                    AddDataPoint(31.4, 0.00303, 0.00076, 0.01214, 0, .Groups(1))
                    AddDataPoint(34.0166666666667, 0.00156, 0.00022, 0.01109, 0, .Groups(1))
                    AddDataPoint(36.6333333333333, 0.00156, 0.00022, 0.01109, 0, .Groups(1))
                    AddDataPoint(39.25, 0.00335, 0.00083, 0.01343, 0, .Groups(1))
                    AddDataPoint(41.8666666666667, 0.00335, 0.00083, 0.01343, 0, .Groups(1))
                    AddDataPoint(44.4833333333333, 0.00179, 0.00025, 0.01268, 0, .Groups(1))
                    AddDataPoint(47.1, 0.00179, 0.00025, 0.01268, 0, .Groups(1))
                    AddDataPoint(49.7166666666667, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(52.3333333333333, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(54.95, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(57.5666666666667, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(60.1833333333333, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(62.8, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(65.4166666666667, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(68.0333333333333, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(70.65, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(73.2666666666667, 0.00579, 0.00186, 0.018, 0, .Groups(1))
                    AddDataPoint(75.8833333333333, 0.00829, 0.00309, 0.02227, 0, .Groups(1))
                    AddDataPoint(78.5, 0.01241, 0.00509, 0.03023, 0, .Groups(1))
                    AddDataPoint(81.1166666666666, 0.01241, 0.00509, 0.03023, 0, .Groups(1))
                    AddDataPoint(83.7333333333333, 0.01241, 0.00509, 0.03023, 0, .Groups(1))
                    AddDataPoint(86.35, 0.01241, 0.00509, 0.03023, 0, .Groups(1))
                    AddDataPoint(88.9666666666666, 0.01049, 0.0039, 0.02823, 0, .Groups(1))
                    AddDataPoint(91.5833333333333, 0.0084, 0.0027, 0.02618, 0, .Groups(1))
                    AddDataPoint(94.1999999999999, 0.0084, 0.0027, 0.02618, 0, .Groups(1))
                    AddDataPoint(96.8166666666666, 0.01257, 0.00463, 0.03415, 0, .Groups(1))
                    AddDataPoint(99.4333333333333, 0.01257, 0.00463, 0.03415, 0, .Groups(1))
                    AddDataPoint(102.05, 0.01257, 0.00463, 0.03415, 0, .Groups(1))
                    AddDataPoint(104.666666666667, 0.01882, 0.00741, 0.04781, 0, .Groups(1))
                    AddDataPoint(107.283333333333, 0.02987, 0.012, 0.07438, 0, .Groups(1))
                    AddDataPoint(109.9, 0.03444, 0.01303, 0.09103, 0, .Groups(1))
                    AddDataPoint(112.516666666667, 0.03932, 0.01367, 0.11311, 0, .Groups(1))
                    AddDataPoint(115.133333333333, 0.04422, 0.01355, 0.14436, 0, .Groups(1))
                    AddDataPoint(117.75, 0.05374, 0.01545, 0.18692, 0, .Groups(1))
                    AddDataPoint(120.366666666667, 0.06812, 0.01905, 0.24352, 0, .Groups(1))
                    AddDataPoint(122.983333333333, 0.08709, 0.02346, 0.32322, 0, .Groups(1))
                    AddDataPoint(125.6, 0.1125, 0.0287, 0.44102, 0, .Groups(1))
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                        ' The second NumberRef curve grows almost linearly, by about 0.00056 to
                        ' 0.00059 per step, on the same X grid as the other companion curves.
                        AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                        AddDataPoint(0.0, 0, 0, 0, 0, .Groups(1))
                        AddDataPoint(4.16666666666667, 0.00055, 0.0003, 0.001, 0, .Groups(1))
                        AddDataPoint(8.33333333333333, 0.00111, 0.00061, 0.00202, 0, .Groups(1))
                        AddDataPoint(12.5, 0.00168, 0.00092, 0.00305, 0, .Groups(1))
                        AddDataPoint(16.6666666666667, 0.00225, 0.00124, 0.00409, 0, .Groups(1))
                        AddDataPoint(20.8333333333333, 0.00282, 0.00155, 0.00513, 0, .Groups(1))
                        AddDataPoint(25.0, 0.0034, 0.00187, 0.00617, 0, .Groups(1))
                        AddDataPoint(29.1666666666667, 0.00397, 0.00219, 0.00722, 0, .Groups(1))
                        AddDataPoint(33.3333333333333, 0.00455, 0.0025, 0.00827, 0, .Groups(1))
                        AddDataPoint(37.5, 0.00513, 0.00282, 0.00932, 0, .Groups(1))
                        AddDataPoint(41.6666666666667, 0.00571, 0.00314, 0.01037, 0, .Groups(1))
                        AddDataPoint(45.8333333333333, 0.00629, 0.00346, 0.01143, 0, .Groups(1))
                        AddDataPoint(50.0, 0.00687, 0.00378, 0.01248, 0, .Groups(1))
                        AddDataPoint(54.1666666666667, 0.00745, 0.0041, 0.01354, 0, .Groups(1))
                        AddDataPoint(58.3333333333333, 0.00804, 0.00442, 0.0146, 0, .Groups(1))
                        AddDataPoint(62.5, 0.00862, 0.00474, 0.01566, 0, .Groups(1))
                        AddDataPoint(66.6666666666667, 0.0092, 0.00507, 0.01672, 0, .Groups(1))
                        AddDataPoint(70.8333333333333, 0.00979, 0.00539, 0.01779, 0, .Groups(1))
                        AddDataPoint(75.0, 0.01038, 0.00571, 0.01885, 0, .Groups(1))
                        AddDataPoint(79.1666666666667, 0.01096, 0.00603, 0.01992, 0, .Groups(1))
                        AddDataPoint(83.3333333333333, 0.01155, 0.00636, 0.02098, 0, .Groups(1))
                        AddDataPoint(87.5, 0.01213, 0.00668, 0.02205, 0, .Groups(1))
                        AddDataPoint(91.6666666666667, 0.01272, 0.007, 0.02311, 0, .Groups(1))
                        AddDataPoint(95.8333333333334, 0.01331, 0.00733, 0.02418, 0, .Groups(1))
                        AddDataPoint(100.0, 0.0139, 0.00765, 0.02525, 0, .Groups(1))
                        AddDataPoint(104.166666666667, 0.01449, 0.00797, 0.02632, 0, .Groups(1))
                        AddDataPoint(108.333333333333, 0.01508, 0.0083, 0.02739, 0, .Groups(1))
                        AddDataPoint(112.5, 0.01567, 0.00862, 0.02846, 0, .Groups(1))
                        AddDataPoint(116.666666666667, 0.01626, 0.00895, 0.02953, 0, .Groups(1))
                        AddDataPoint(120.833333333333, 0.01685, 0.00927, 0.03061, 0, .Groups(1))
                        AddDataPoint(125.0, 0.01744, 0.0096, 0.03168, 0, .Groups(1))
                        AddDataPoint(129.166666666667, 0.01803, 0.00992, 0.03275, 0, .Groups(1))
                        AddDataPoint(133.333333333333, 0.01862, 0.01025, 0.03383, 0, .Groups(1))
                        AddDataPoint(137.5, 0.01921, 0.01057, 0.0349, 0, .Groups(1))
                        AddDataPoint(141.666666666667, 0.0198, 0.0109, 0.03598, 0, .Groups(1))
                        AddDataPoint(145.833333333333, 0.02039, 0.01122, 0.03705, 0, .Groups(1))
                        AddDataPoint(150.0, 0.02098, 0.01155, 0.03813, 0, .Groups(1))
                        AddDataPoint(154.166666666667, 0.02158, 0.01188, 0.0392, 0, .Groups(1))
                        AddDataPoint(158.333333333333, 0.02217, 0.0122, 0.04028, 0, .Groups(1))
                        ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    End With
                End If

            ' DataPercentRefLine uses the three-argument AddDataPoint form, so these points carry
            ' only X and Y. Both curves run from (0, 0) to (1, 1) and never fall. Groups 2 and up
            ' are produced later by raising the inner points of the previous group.
            Case DataKind.DataPercentRefLine
                With KMPlotIn.LineData(1)
                    .NumGroups = NumGroups
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(0.0, 0.0, .Groups(1))
                    AddDataPoint(0.0, 0.0476190476190476, .Groups(1))
                    AddDataPoint(0.0416666666666666, 0.0952380952380952, .Groups(1))
                    AddDataPoint(0.0416666666666666, 0.19047619047619, .Groups(1))
                    AddDataPoint(0.0416666666666666, 0.285714285714286, .Groups(1))
                    AddDataPoint(0.0416666666666666, 0.333333333333333, .Groups(1))
                    AddDataPoint(0.0833333333333334, 0.476190476190476, .Groups(1))
                    AddDataPoint(0.125, 0.571428571428571, .Groups(1))
                    AddDataPoint(0.25, 0.666666666666667, .Groups(1))
                    AddDataPoint(0.416666666666667, 0.857142857142857, .Groups(1))
                    AddDataPoint(0.5, 0.904761904761905, .Groups(1))
                    AddDataPoint(0.541666666666667, 0.904761904761905, .Groups(1))
                    AddDataPoint(0.625, 0.952380952380952, .Groups(1))
                    AddDataPoint(0.708333333333333, 1.0, .Groups(1))
                    AddDataPoint(0.791666666666667, 1.0, .Groups(1))
                    AddDataPoint(0.958333333333333, 1.0, .Groups(1))
                    AddDataPoint(1.0, 1.0, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                        ' The reference curve has Y at 0 and 0.025, then every 0.05 from 0.1 to
                        ' 0.95, then 0.975 and 1, with X rising from 0 to 1.
                        AddDataPoint(0, 0, .Groups(1))
                        AddDataPoint(0.000771127130373972, 0.025, .Groups(1))
                        AddDataPoint(0.00617195078155031, 0.1, .Groups(1))
                        AddDataPoint(0.0118461670512174, 0.15, .Groups(1))
                        AddDataPoint(0.019166423952679, 0.2, .Groups(1))
                        AddDataPoint(0.0282224613078816, 0.25, .Groups(1))
                        AddDataPoint(0.0391544901648315, 0.3, .Groups(1))
                        AddDataPoint(0.0521490308701261, 0.35, .Groups(1))
                        AddDataPoint(0.0674433770184735, 0.4, .Groups(1))
                        AddDataPoint(0.0853360830781023, 0.45, .Groups(1))
                        AddDataPoint(0.106204051984128, 0.5, .Groups(1))
                        AddDataPoint(0.130528798714311, 0.55, .Groups(1))
                        AddDataPoint(0.158937060173395, 0.6, .Groups(1))
                        AddDataPoint(0.192265599280469, 0.65, .Groups(1))
                        AddDataPoint(0.231669754035301, 0.7, .Groups(1))
                        AddDataPoint(0.278817644549691, 0.75, .Groups(1))
                        AddDataPoint(0.336270064881115, 0.8, .Groups(1))
                        AddDataPoint(0.408323340364979, 0.85, .Groups(1))
                        AddDataPoint(0.503277392996268, 0.9, .Groups(1))
                        AddDataPoint(0.64208712246938, 0.95, .Groups(1))
                        AddDataPoint(0.749421634507083, 0.975, .Groups(1))
                        AddDataPoint(1.0, 1.0, .Groups(1))
                        ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    End With
                End If

            ' DataSingleGroup writes 50 X values evenly from -3 to 3. The Y values are
            ' odd-symmetric, so the point at -x has the negated Y of the point at x. Groups is
            ' sized to 1 regardless of NumGroups, so the cloning pass finds nothing to copy for
            ' this curve.
            Case DataKind.DataSingleGroup
                With KMPlotIn.LineData(1)
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(-3.0, -0.000370229412260039, .Groups(1))
                    AddDataPoint(-2.87755102040816, -0.000729347482760422, .Groups(1))
                    AddDataPoint(-2.75510204081633, -0.00139183428125096, .Groups(1))
                    AddDataPoint(-2.63265306122449, -0.00257251815093574, .Groups(1))
                    AddDataPoint(-2.51020408163265, -0.00460431913243548, .Groups(1))
                    AddDataPoint(-2.38775510204082, -0.00797837285945853, .Groups(1))
                    AddDataPoint(-2.26530612244898, -0.0133812350186708, .Groups(1))
                    AddDataPoint(-2.14285714285714, -0.0217162015317552, .Groups(1))
                    AddDataPoint(-2.02040816326531, -0.0340900544986086, .Groups(1))
                    AddDataPoint(-1.89795918367347, -0.0517428061627307, .Groups(1))
                    AddDataPoint(-1.77551020408163, -0.0758992357156303, .Groups(1))
                    AddDataPoint(-1.6530612244898, -0.107530305947997, .Groups(1))
                    AddDataPoint(-1.53061224489796, -0.147031852969997, .Groups(1))
                    AddDataPoint(-1.40816326530612, -0.193856404831148, .Groups(1))
                    AddDataPoint(-1.28571428571429, -0.246166585301193, .Groups(1))
                    AddDataPoint(-1.16326530612245, -0.300605891504819, .Groups(1))
                    AddDataPoint(-1.04081632653061, -0.352292567491146, .Groups(1))
                    AddDataPoint(-0.918367346938775, -0.395123702483813, .Groups(1))
                    AddDataPoint(-0.795918367346938, -0.422424435333993, .Groups(1))
                    AddDataPoint(-0.673469387755102, -0.427896577957027, .Groups(1))
                    AddDataPoint(-0.551020408163265, -0.406729504613401, .Groups(1))
                    AddDataPoint(-0.428571428571428, -0.3566603574387, .Groups(1))
                    AddDataPoint(-0.306122448979591, -0.278738545124016, .Groups(1))
                    AddDataPoint(-0.183673469387755, -0.177580426769046, .Groups(1))
                    AddDataPoint(-0.0612244897959178, -0.0609954231718555, .Groups(1))
                    AddDataPoint(0.0612244897959189, 0.0609954231718566, .Groups(1))
                    AddDataPoint(0.183673469387756, 0.177580426769047, .Groups(1))
                    AddDataPoint(0.306122448979592, 0.278738545124017, .Groups(1))
                    AddDataPoint(0.428571428571429, 0.356660357438701, .Groups(1))
                    AddDataPoint(0.551020408163266, 0.406729504613401, .Groups(1))
                    AddDataPoint(0.673469387755103, 0.427896577957027, .Groups(1))
                    AddDataPoint(0.795918367346939, 0.422424435333993, .Groups(1))
                    AddDataPoint(0.918367346938776, 0.395123702483813, .Groups(1))
                    AddDataPoint(1.04081632653061, 0.352292567491146, .Groups(1))
                    AddDataPoint(1.16326530612245, 0.300605891504818, .Groups(1))
                    AddDataPoint(1.28571428571429, 0.246166585301192, .Groups(1))
                    AddDataPoint(1.40816326530612, 0.193856404831147, .Groups(1))
                    AddDataPoint(1.53061224489796, 0.147031852969996, .Groups(1))
                    AddDataPoint(1.6530612244898, 0.107530305947997, .Groups(1))
                    AddDataPoint(1.77551020408163, 0.0758992357156301, .Groups(1))
                    AddDataPoint(1.89795918367347, 0.0517428061627306, .Groups(1))
                    AddDataPoint(2.02040816326531, 0.0340900544986084, .Groups(1))
                    AddDataPoint(2.14285714285714, 0.0217162015317551, .Groups(1))
                    AddDataPoint(2.26530612244898, 0.0133812350186707, .Groups(1))
                    AddDataPoint(2.38775510204082, 0.00797837285945849, .Groups(1))
                    AddDataPoint(2.51020408163265, 0.00460431913243545, .Groups(1))
                    AddDataPoint(2.63265306122449, 0.00257251815093572, .Groups(1))
                    AddDataPoint(2.75510204081633, 0.00139183428125095, .Groups(1))
                    AddDataPoint(2.87755102040816, 0.000729347482760416, .Groups(1))
                    AddDataPoint(3.0, 0.000370229412260036, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                ' The second index is given NumGroups slots but no points, so its group 1 keeps an
                ' XYData with only element 0. The cloning pass has no branch for this kind, so
                ' extra slots stay at their defaults.
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                    End With
                End If

            ' DataCentered and DataReference share one 38-point curve at X 1 to 38. DataReference
            ' lifts every Y by 1 through Rate, so X 1 gives 0.81 for DataCentered and 1.81 for
            ' DataReference.
            Case DataKind.DataCentered, DataKind.DataReference
                With KMPlotIn.LineData(1)
                    Rate = 0
                    If KMPlot.DataType = DataKind.DataReference Then
                        Rate = 1
                    End If
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(1, Rate + 0.81, .Groups(1))
                    AddDataPoint(2, Rate + 0.439588905242174, .Groups(1))
                    AddDataPoint(3, Rate + 0.0319269812419617, .Groups(1))
                    AddDataPoint(4, Rate + -0.266326752242108, .Groups(1))
                    AddDataPoint(5, Rate + -0.395920035779532, .Groups(1))
                    AddDataPoint(6, Rate + -0.335935347004307, .Groups(1))
                    AddDataPoint(7, Rate + -0.124786715975718, .Groups(1))
                    AddDataPoint(8, Rate + 0.166522474001559, .Groups(1))
                    AddDataPoint(9, Rate + 0.426074380300637, .Groups(1))
                    AddDataPoint(10, Rate + 0.558425952686972, .Groups(1))
                    AddDataPoint(11, Rate + 0.525614748872211, .Groups(1))
                    AddDataPoint(12, Rate + 0.344870557970757, .Groups(1))
                    AddDataPoint(13, Rate + 0.097503163295328, .Groups(1))
                    AddDataPoint(14, Rate + -0.123974099598114, .Groups(1))
                    AddDataPoint(15, Rate + -0.2561567371241, .Groups(1))
                    AddDataPoint(16, Rate + -0.283001446530533, .Groups(1))
                    AddDataPoint(17, Rate + -0.211754200351811, .Groups(1))
                    AddDataPoint(18, Rate + -0.0871928911483048, .Groups(1))
                    AddDataPoint(19, Rate + 0.0566205792476087, .Groups(1))
                    AddDataPoint(20, Rate + 0.173492288303568, .Groups(1))
                    AddDataPoint(21, Rate + 0.230318715224644, .Groups(1))
                    AddDataPoint(22, Rate + 0.216009598541378, .Groups(1))
                    AddDataPoint(23, Rate + 0.126930475462645, .Groups(1))
                    AddDataPoint(24, Rate + -0.00690661219251957, .Groups(1))
                    AddDataPoint(25, Rate + -0.143508790143131, .Groups(1))
                    AddDataPoint(26, Rate + -0.243137092524441, .Groups(1))
                    AddDataPoint(27, Rate + -0.26828407306236, .Groups(1))
                    AddDataPoint(28, Rate + -0.221328724016427, .Groups(1))
                    AddDataPoint(29, Rate + -0.149027978760906, .Groups(1))
                    AddDataPoint(30, Rate + -0.0673924918483204, .Groups(1))
                    AddDataPoint(31, Rate + 0.00890759115135316, .Groups(1))
                    AddDataPoint(32, Rate + 0.0669938772167034, .Groups(1))
                    AddDataPoint(33, Rate + 0.0770555294849476, .Groups(1))
                    AddDataPoint(34, Rate + 0.0375706181168613, .Groups(1))
                    AddDataPoint(35, Rate + -0.0481844351011054, .Groups(1))
                    AddDataPoint(36, Rate + -0.141013121195352, .Groups(1))
                    AddDataPoint(37, Rate + -0.204329883620298, .Groups(1))
                    AddDataPoint(38, Rate + -0.227475177901681, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                ' As with DataSingleGroup, the second index is allocated with NumGroups slots and
                ' left without points.
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                    End With
                End If

            ' DataBounded writes 46 points at even X from 2 to 92 and then sets a RefValue of 40
            ' on the group.
            Case DataKind.DataBounded
                With KMPlotIn.LineData(1)
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(2, 83.4, .Groups(1))
                    AddDataPoint(4, 47.8, .Groups(1))
                    AddDataPoint(6, 12.2, .Groups(1))
                    AddDataPoint(8, 10.2, .Groups(1))
                    AddDataPoint(10, 47.6, .Groups(1))
                    AddDataPoint(12, 62.9, .Groups(1))
                    AddDataPoint(14, 61.2, .Groups(1))
                    AddDataPoint(16, 36.4, .Groups(1))
                    AddDataPoint(18, 11.4, .Groups(1))
                    AddDataPoint(20, 69.8, .Groups(1))
                    AddDataPoint(22, 100.8, .Groups(1))
                    AddDataPoint(24, 66.5, .Groups(1))
                    AddDataPoint(26, 30.6, .Groups(1))
                    AddDataPoint(28, 19.8, .Groups(1))
                    AddDataPoint(30, 154.4, .Groups(1))
                    AddDataPoint(32, 84.8, .Groups(1))
                    AddDataPoint(34, 38.5, .Groups(1))
                    AddDataPoint(36, 10.2, .Groups(1))
                    AddDataPoint(38, 82.9, .Groups(1))
                    AddDataPoint(40, 130.9, .Groups(1))
                    AddDataPoint(42, 89.9, .Groups(1))
                    AddDataPoint(44, 60.0, .Groups(1))
                    AddDataPoint(46, 41.0, .Groups(1))
                    AddDataPoint(48, 16.0, .Groups(1))
                    AddDataPoint(50, 4.1, .Groups(1))
                    AddDataPoint(52, 14.5, .Groups(1))
                    AddDataPoint(54, 45.0, .Groups(1))
                    AddDataPoint(56, 47.5, .Groups(1))
                    AddDataPoint(58, 28.1, .Groups(1))
                    AddDataPoint(60, 8.1, .Groups(1))
                    AddDataPoint(62, 4.0, .Groups(1))
                    AddDataPoint(64, 5.0, .Groups(1))
                    AddDataPoint(66, 13.9, .Groups(1))
                    AddDataPoint(68, 45.8, .Groups(1))
                    AddDataPoint(70, 30.4, .Groups(1))
                    AddDataPoint(72, 15.7, .Groups(1))
                    AddDataPoint(74, 4.0, .Groups(1))
                    AddDataPoint(76, 8.5, .Groups(1))
                    AddDataPoint(78, 36.3, .Groups(1))
                    AddDataPoint(80, 62.5, .Groups(1))
                    AddDataPoint(82, 71.0, .Groups(1))
                    AddDataPoint(84, 27.5, .Groups(1))
                    AddDataPoint(86, 13.2, .Groups(1))
                    AddDataPoint(88, 121.5, .Groups(1))
                    AddDataPoint(90, 103.2, .Groups(1))
                    AddDataPoint(92, 63.2, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    ' RefValue is set only in this branch. The rescale block maps it with the same
                    ' Y formula as the points, skipping it when it equals -1.7E+308.
                    .Groups(1).RefValue = 40.0
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                    End With
                End If

            ' LineData(1) has 20 plain points at X 1 to 20, followed by 24 points at X 21 to 44
            ' that carry two bounds and a final argument of -1. LineData(2) repeats the 20 plain
            ' points exactly, so the two curves coincide up to X 20.
            Case DataKind.DataDualGroup
                With KMPlotIn.LineData(1)
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(1.0, 65.0, .Groups(1))
                    AddDataPoint(2.0, 65.0, .Groups(1))
                    AddDataPoint(3.0, 62.75, .Groups(1))
                    AddDataPoint(4.0, 63.0, .Groups(1))
                    AddDataPoint(5.0, 63.875, .Groups(1))
                    AddDataPoint(6.0, 65.25, .Groups(1))
                    AddDataPoint(7.0, 66.75, .Groups(1))
                    AddDataPoint(8.0, 66.25, .Groups(1))
                    AddDataPoint(9.0, 66.5, .Groups(1))
                    AddDataPoint(10.0, 67.0, .Groups(1))
                    AddDataPoint(11.0, 67.25, .Groups(1))
                    AddDataPoint(12.0, 67.125, .Groups(1))
                    AddDataPoint(13.0, 67.125, .Groups(1))
                    AddDataPoint(14.0, 66.25, .Groups(1))
                    AddDataPoint(15.0, 65.0, .Groups(1))
                    AddDataPoint(16.0, 62.375, .Groups(1))
                    AddDataPoint(17.0, 61.125, .Groups(1))
                    AddDataPoint(18.0, 60.875, .Groups(1))
                    AddDataPoint(19.0, 59.75, .Groups(1))
                    AddDataPoint(20.0, 60.875, .Groups(1))
                    AddDataPoint(21.0, 62.2034946916612, 58.8641990726597, 65.5427903106627, -1, .Groups(1))
                    AddDataPoint(22.0, 63.4056134835476, 59.1249665232526, 67.6862604438427, -1, .Groups(1))
                    AddDataPoint(23.0, 64.3100981989381, 59.5169469112102, 69.1032494866661, -1, .Groups(1))
                    AddDataPoint(24.0, 64.8710867395786, 59.8638827076482, 69.8782907715089, -1, .Groups(1))
                    AddDataPoint(25.0, 65.1252412101647, 60.0604343748645, 70.1900480454649, -1, .Groups(1))
                    AddDataPoint(26.0, 65.1511313018447, 60.0817608634997, 70.2205017401897, -1, .Groups(1))
                    AddDataPoint(27.0, 65.0374848363973, 59.9659690019709, 70.1090006708237, -1, .Groups(1))
                    AddDataPoint(28.0, 64.8625629317516, 59.7800521485817, 69.9450737149215, -1, .Groups(1))
                    AddDataPoint(29.0, 64.6839281946479, 59.5870600638125, 69.7807963254834, -1, .Groups(1))
                    AddDataPoint(30.0, 64.5362457981208, 59.4280637809782, 69.6444278152634, -1, .Groups(1))
                    AddDataPoint(31.0, 64.4342339520289, 59.3198565175247, 69.5486113865332, -1, .Groups(1))
                    AddDataPoint(32.0, 64.3781063703853, 59.2614424597512, 69.4947702810194, -1, .Groups(1))
                    AddDataPoint(33.0, 64.3594758445248, 59.2423823433924, 69.4765693456571, -1, .Groups(1))
                    AddDataPoint(34.0, 64.3664346364562, 59.2493403351726, 69.4835289377398, -1, .Groups(1))
                    AddDataPoint(35.0, 64.3872063760845, 59.2699915804623, 69.5044211717066, -1, .Groups(1))
                    AddDataPoint(36.0, 64.4122772174612, 59.2948081094115, 69.5297463255109, -1, .Groups(1))
                    AddDataPoint(37.0, 64.435233964443, 59.3175113554153, 69.5529565734707, -1, .Groups(1))
                    AddDataPoint(38.0, 64.4526834802008, 59.3347931028353, 69.5705738575662, -1, .Groups(1))
                    AddDataPoint(39.0, 64.4636447777917, 59.3456770155625, 69.581612540021, -1, .Groups(1))
                    AddDataPoint(40.0, 64.468742652377, 59.3507526883116, 69.5867326164424, -1, .Groups(1))
                    AddDataPoint(41.0, 64.4694337867564, 59.3514417877742, 69.5874257857386, -1, .Groups(1))
                    AddDataPoint(42.0, 64.4673956124167, 59.3494030091507, 69.5853882156827, -1, .Groups(1))
                    AddDataPoint(43.0, 64.4641246274734, 59.346128284029, 69.5821209709177, -1, .Groups(1))
                    AddDataPoint(44.0, 64.460732874394, 59.3427314332493, 69.5787343155387, -1, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        ' NumGroups is fixed at 1 for this second index, unlike most other kinds,
                        ' so this curve gets no clones either.
                        .NumGroups = 1
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                        AddDataPoint(1.0, 65.0, .Groups(1))
                        AddDataPoint(2.0, 65.0, .Groups(1))
                        AddDataPoint(3.0, 62.75, .Groups(1))
                        AddDataPoint(4.0, 63.0, .Groups(1))
                        AddDataPoint(5.0, 63.875, .Groups(1))
                        AddDataPoint(6.0, 65.25, .Groups(1))
                        AddDataPoint(7.0, 66.75, .Groups(1))
                        AddDataPoint(8.0, 66.25, .Groups(1))
                        AddDataPoint(9.0, 66.5, .Groups(1))
                        AddDataPoint(10.0, 67.0, .Groups(1))
                        AddDataPoint(11.0, 67.25, .Groups(1))
                        AddDataPoint(12.0, 67.125, .Groups(1))
                        AddDataPoint(13.0, 67.125, .Groups(1))
                        AddDataPoint(14.0, 66.25, .Groups(1))
                        AddDataPoint(15.0, 65.0, .Groups(1))
                        AddDataPoint(16.0, 62.375, .Groups(1))
                        AddDataPoint(17.0, 61.125, .Groups(1))
                        AddDataPoint(18.0, 60.875, .Groups(1))
                        AddDataPoint(19.0, 59.75, .Groups(1))
                        AddDataPoint(20.0, 60.875, .Groups(1))
                        ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    End With
                End If

            ' DataDualFilled builds two independent plain curves, of 29 and 20 points, on X 1, 2,
            ' 3 and so on. From X 21 to 29 the first curve rises by exactly 2.1 per step.
            Case DataKind.DataDualFilled
                With KMPlotIn.LineData(1)
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(1.0, 130.0, .Groups(1))
                    AddDataPoint(2.0, 113.3, .Groups(1))
                    AddDataPoint(3.0, 132.1, .Groups(1))
                    AddDataPoint(4.0, 135.1, .Groups(1))
                    AddDataPoint(5.0, 106.7, .Groups(1))
                    AddDataPoint(6.0, 81.5, .Groups(1))
                    AddDataPoint(7.0, 71.7, .Groups(1))
                    AddDataPoint(8.0, 69.2, .Groups(1))
                    AddDataPoint(9.0, 66.9, .Groups(1))
                    AddDataPoint(10.0, 69.8, .Groups(1))
                    AddDataPoint(11.0, 60.8, .Groups(1))
                    AddDataPoint(12.0, 67.9, .Groups(1))
                    AddDataPoint(13.0, 72.7, .Groups(1))
                    AddDataPoint(14.0, 75.7, .Groups(1))
                    AddDataPoint(15.0, 82.2, .Groups(1))
                    AddDataPoint(16.0, 140.5, .Groups(1))
                    AddDataPoint(17.0, 154.0, .Groups(1))
                    AddDataPoint(18.0, 142.8, .Groups(1))
                    AddDataPoint(19.0, 122.6, .Groups(1))
                    AddDataPoint(20.0, 149.1, .Groups(1))
                    AddDataPoint(21.0, 137.1, .Groups(1))
                    AddDataPoint(22.0, 139.2, .Groups(1))
                    AddDataPoint(23.0, 141.3, .Groups(1))
                    AddDataPoint(24.0, 143.4, .Groups(1))
                    AddDataPoint(25.0, 145.5, .Groups(1))
                    AddDataPoint(26.0, 147.6, .Groups(1))
                    AddDataPoint(27.0, 149.7, .Groups(1))
                    AddDataPoint(28.0, 151.8, .Groups(1))
                    AddDataPoint(29.0, 153.9, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = 1
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                        AddDataPoint(1.0, 112.4, .Groups(1))
                        AddDataPoint(2.0, 166.9, .Groups(1))
                        AddDataPoint(3.0, 146.1, .Groups(1))
                        AddDataPoint(4.0, 80.1, .Groups(1))
                        AddDataPoint(5.0, 64.4, .Groups(1))
                        AddDataPoint(6.0, 76.6, .Groups(1))
                        AddDataPoint(7.0, 83.3, .Groups(1))
                        AddDataPoint(8.0, 79.8, .Groups(1))
                        AddDataPoint(9.0, 87.7, .Groups(1))
                        AddDataPoint(10.0, 62.7, .Groups(1))
                        AddDataPoint(11.0, 89.2, .Groups(1))
                        AddDataPoint(12.0, 88.3, .Groups(1))
                        AddDataPoint(13.0, 87.1, .Groups(1))
                        AddDataPoint(14.0, 96.0, .Groups(1))
                        AddDataPoint(15.0, 211.9, .Groups(1))
                        AddDataPoint(16.0, 160.1, .Groups(1))
                        AddDataPoint(17.0, 118.3, .Groups(1))
                        AddDataPoint(18.0, 91.7, .Groups(1))
                        AddDataPoint(19.0, 177.3, .Groups(1))
                        AddDataPoint(20.0, 115.0, .Groups(1))
                        ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                    End With
                End If

            ' DataFilled is a single 40-point curve. X is evenly spaced from 0 to 0.5, and Y falls
            ' from about 34.7 through a series of smaller rises and dips.
            Case DataKind.DataFilled
                With KMPlotIn.LineData(1)
                    .NumGroups = 1
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(0.0, 34.7222221451998, .Groups(1))
                    AddDataPoint(0.0128205128205128, 26.028287977782, .Groups(1))
                    AddDataPoint(0.0256410256410256, 15.6504152614048, .Groups(1))
                    AddDataPoint(0.0384615384615385, 10.714533477095, .Groups(1))
                    AddDataPoint(0.0512820512820513, 9.21450481126114, .Groups(1))
                    AddDataPoint(0.0641025641025641, 9.98157506062574, .Groups(1))
                    AddDataPoint(0.0769230769230769, 11.6480632284777, .Groups(1))
                    AddDataPoint(0.0897435897435897, 9.50735317115825, .Groups(1))
                    AddDataPoint(0.102564102564103, 5.43870949909198, .Groups(1))
                    AddDataPoint(0.115384615384615, 3.37763389160682, .Groups(1))
                    AddDataPoint(0.128205128205128, 2.69171236359231, .Groups(1))
                    AddDataPoint(0.141025641025641, 2.7991060210038, .Groups(1))
                    AddDataPoint(0.153846153846154, 3.54206879181792, .Groups(1))
                    AddDataPoint(0.166666666666667, 3.9556961949038, .Groups(1))
                    AddDataPoint(0.179487179487179, 2.76536774184607, .Groups(1))
                    AddDataPoint(0.192307692307692, 1.70325425792805, .Groups(1))
                    AddDataPoint(0.205128205128205, 1.27232757046372, .Groups(1))
                    AddDataPoint(0.217948717948718, 1.23408719692414, .Groups(1))
                    AddDataPoint(0.230769230769231, 1.5262573195238, .Groups(1))
                    AddDataPoint(0.243589743589744, 2.03415946803665, .Groups(1))
                    AddDataPoint(0.256410256410256, 1.88585070836746, .Groups(1))
                    AddDataPoint(0.269230769230769, 1.21571290272507, .Groups(1))
                    AddDataPoint(0.282051282051282, 0.843599307050055, .Groups(1))
                    AddDataPoint(0.294871794871795, 0.744978727162595, .Groups(1))
                    AddDataPoint(0.307692307692308, 0.85190985939345, .Groups(1))
                    AddDataPoint(0.32051282051282, 1.17727687843715, .Groups(1))
                    AddDataPoint(0.333333333333333, 1.42694063734522, .Groups(1))
                    AddDataPoint(0.346153846153846, 1.0767594611893, .Groups(1))
                    AddDataPoint(0.358974358974359, 0.712409231204898, .Groups(1))
                    AddDataPoint(0.371794871794872, 0.569226281520679, .Groups(1))
                    AddDataPoint(0.384615384615385, 0.588357407066844, .Groups(1))
                    AddDataPoint(0.397435897435897, 0.772861437691186, .Groups(1))
                    AddDataPoint(0.41025641025641, 1.09088552913136, .Groups(1))
                    AddDataPoint(0.423076923076923, 1.06835663204904, .Groups(1))
                    AddDataPoint(0.435897435897436, 0.725912998933254, .Groups(1))
                    AddDataPoint(0.448717948717949, 0.529888954021255, .Groups(1))
                    AddDataPoint(0.461538461538462, 0.491412528943745, .Groups(1))
                    AddDataPoint(0.474358974358974, 0.589258369107626, .Groups(1))
                    AddDataPoint(0.487179487179487, 0.852795785816051, .Groups(1))
                    AddDataPoint(0.5, 1.0813148777481, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With
                If KMPlotIn.MaxDataIndex > 1 Then
                    With KMPlotIn.LineData(2)
                        .NumGroups = NumGroups
                        ReDim .Groups(.NumGroups)
                        ReDim .Groups(1).XYData(0)
                    End With
                End If

            ' DataPercentLines builds 21 points at X 0 to 1 in steps of 0.05, with Y nearly
            ' mirror-symmetric about X 0.5. Groups is sized from NumGroups so the cloning pass
            ' stacks raised copies. No LineData(2) points are written for this kind.
            Case DataKind.DataPercentLines
                With KMPlotIn.LineData(1)
                    .NumGroups = NumGroups
                    ReDim .Groups(.NumGroups)
                    ReDim .Groups(1).XYData(0)
                    AddDataPoint(0, 0.03, .Groups(1))
                    AddDataPoint(0.05, 0.29, .Groups(1))
                    AddDataPoint(0.1, 0.29, .Groups(1))
                    AddDataPoint(0.15, 0.33, .Groups(1))
                    AddDataPoint(0.2, 0.37, .Groups(1))
                    AddDataPoint(0.25, 0.37, .Groups(1))
                    AddDataPoint(0.3, 0.44, .Groups(1))
                    AddDataPoint(0.35, 0.44, .Groups(1))
                    AddDataPoint(0.4, 0.48, .Groups(1))
                    AddDataPoint(0.45, 0.55, .Groups(1))
                    AddDataPoint(0.5, 0.51, .Groups(1))
                    AddDataPoint(0.55, 0.55, .Groups(1))
                    AddDataPoint(0.6, 0.48, .Groups(1))
                    AddDataPoint(0.65, 0.44, .Groups(1))
                    AddDataPoint(0.7, 0.44, .Groups(1))
                    AddDataPoint(0.75, 0.37, .Groups(1))
                    AddDataPoint(0.8, 0.37, .Groups(1))
                    AddDataPoint(0.85, 0.33, .Groups(1))
                    AddDataPoint(0.9, 0.29, .Groups(1))
                    AddDataPoint(0.95, 0.29, .Groups(1))
                    AddDataPoint(1.0, 0.03, .Groups(1))
                    ReDim Preserve .Groups(1).XYData(.Groups(1).NumDataPoints)
                End With

        End Select

        ' The second pass visits each data index up to MaxDataIndex. For each one, groups 2 to
        ' NumGroups are derived from earlier groups according to DataType. Kinds with no branch
        ' here leave those groups as allocated.
        For K = 1 To KMPlotIn.MaxDataIndex
            With KMPlotIn.LineData(K)
                For Group = 2 To .NumGroups
                    Select Case KMPlot.DataType

                        ' For the step and number kinds, each extra group is a clone of group 1
                        ' with the X of point 2 onward moved right by 100 per group step. Group 3
                        ' moves the point at X 12.5 to 212.5. Point 1 keeps its X, so group 2 of
                        ' DataPercentSymbols keeps 12.5 first while its second point moves from
                        ' 24.4 to 124.4.
                        Case DataKind.PercentPlain, DataKind.NumberPlain, DataKind.NumberRef, DataKind.PercentBand, DataKind.DataPercentSymbols

                            .Groups(Group) = CType(.Groups(1).Clone(), ChartStructures.LinePlotDataType)
                            For n = 2 To .Groups(Group).NumDataPoints
                                With .Groups(Group).XYData(n)
                                    .X = .X + 100 * (Group - 1)
                                End With
                                ' Only the X range is fed the shifted values. Y, Upper and Lower
                                ' are not moved, so the Y and CL ranges stay as cloned.
                                MathHelper.FindXYMinMax(.Groups(Group).XYData(n).X, .Groups(Group).XMinMax.Min, .Groups(Group).XMinMax.Max)
                            Next n

                        ' DataPercentRefLine clones the previous group, not group 1, so the 0.07
                        ' lift accumulates: Y 0.0952 becomes 0.1652 in group 2 and 0.2352 in group
                        ' 3. The first and last points are skipped, which keeps every group pinned
                        ' at (0, 0) and (1, 1).
                        Case DataKind.DataPercentRefLine

                            .Groups(Group) = CType(.Groups(Group - 1).Clone(), ChartStructures.LinePlotDataType)
                            For n = 2 To .Groups(Group).NumDataPoints - 1
                                With .Groups(Group).XYData(n)
                                    .Y = .Y + 0.07
                                End With
                                ' fmin caps the lifted Y at 1.0, so 0.952 plus 0.07 stores 1.0
                                ' instead of 1.022. The Y range is the one updated, since X does
                                ' not move.
                                .Groups(Group).XYData(n).Y = MathHelper.fmin(.Groups(Group).XYData(n).Y, 1.0)
                                MathHelper.FindXYMinMax(.Groups(Group).XYData(n).Y, .Groups(Group).YMinMax.Min, .Groups(Group).YMinMax.Max)
                            Next n

                        ' DataPercentLines lifts every point, ends included, by 0.04 over the
                        ' previous group, again capped at 1.0. A Y of 0.55 reads 0.59 in group 2
                        ' and 0.63 in group 3, and the first point goes 0.03, 0.07, 0.11.
                        Case DataKind.DataPercentLines

                            .Groups(Group) = CType(.Groups(Group - 1).Clone(), ChartStructures.LinePlotDataType)
                            For n = 1 To .Groups(Group).NumDataPoints
                                With .Groups(Group).XYData(n)
                                    .Y = .Y + 0.04
                                End With
                                .Groups(Group).XYData(n).Y = MathHelper.fmin(.Groups(Group).XYData(n).Y, 1.0)
                                MathHelper.FindXYMinMax(.Groups(Group).XYData(n).Y, .Groups(Group).YMinMax.Min, .Groups(Group).YMinMax.Max)
                            Next n

                    End Select
                Next Group
                ' Each group's Label gets the same StringTable2 text as its SpInParms name,
                ' followed by the group number. This runs for each data index, including groups
                ' that received no points.
                For Group = 1 To .NumGroups
                    With .Groups(Group)
                        .Label = StringTable2.GetText(60663) & Group
                    End With
                Next Group
            End With
        Next K

        ' Rescaling runs only when Ex.Custom is 1 and RescaleExData is set. Both operands of And
        ' are evaluated. Without it, the sample values stay exactly as written above.
        If KMPlot.Ex.Custom = 1 And KMPlot.RescaleExData Then
            ' The source range starts inverted at plus and minus 1.7E+308 so that the first
            ' group's range replaces it. -1.7E+308 is also the value this block treats as unset in
            ' DataBounds, RefValue and point fields.
            XMin = 1.7E+308
            XMax = -1.7E+308
            YMin = 1.7E+308
            YMax = -1.7E+308
            ' The combined range spans every group of every data index. All curves are therefore
            ' mapped with one shared scale and keep their positions relative to each other.
            For DataIndex = 1 To KMPlotIn.MaxDataIndex
                For Group = 1 To KMPlotIn.LineData(DataIndex).NumGroups
                    With KMPlotIn.LineData(DataIndex).Groups(Group)
                        YMin = MathHelper.fmin(YMin, .YMinMax.Min)
                        YMax = MathHelper.Larger(YMax, .YMinMax.Max)
                        XMin = MathHelper.fmin(XMin, .XMinMax.Min)
                        XMax = MathHelper.Larger(XMax, .XMinMax.Max)
                    End With
                Next Group
            Next DataIndex

            ' ComputeAxisRange receives XMin and XMax both as the data extremes and as the place
            ' for its result. The same holds for Y on the next line.
            PlotCalculations.ComputeAxisRange(XMin, XMax, XMin, XMax)
            PlotCalculations.ComputeAxisRange(YMin, YMax, YMin, YMax)

            ' The target range is copied from KMPlot.Ex into local Doubles, so the widening and
            ' clipping below never alter the example object.
            ExXMin = KMPlot.Ex.XMin
            ExXMax = KMPlot.Ex.XMax
            ExYMin = KMPlot.Ex.YMin
            ExYMax = KMPlot.Ex.YMax

            ' The target range is widened with argument 3 before DataBounds clip it, and widened
            ' again with argument 1 once the bounds are applied.
            PlotCalculations.ExpandAxisRange(ExXMin, ExXMax, 3)
            PlotCalculations.ExpandAxisRange(ExYMin, ExYMax, 3)

            ' A set DataBounds.XMin does two things. It raises the target minimum to at least the
            ' bound, and it replaces the source minimum with the bound, so the mapping sends the
            ' bound's value to ExXMin. With bound 10, source minimum 0 and target minimum 5, both
            ' minimums become 10.
            If KMPlot.DataBounds.XMin <> -1.7E+308 Then
                ExXMin = MathHelper.Larger(KMPlot.DataBounds.XMin, ExXMin)
                XMin = KMPlot.DataBounds.XMin
            End If
            ' The maximum works the same way in the other direction: the target maximum is lowered
            ' to at most the bound, and the source maximum becomes the bound. The unset test for
            ' maxima also compares with -1.7E+308.
            If KMPlot.DataBounds.XMax <> -1.7E+308 Then
                ExXMax = MathHelper.fmin(KMPlot.DataBounds.XMax, ExXMax)
                XMax = KMPlot.DataBounds.XMax
            End If

            ' The Y minimum follows the X rule: the target floor rises to the bound and the source
            ' minimum takes the bound's value.
            If KMPlot.DataBounds.YMin <> -1.7E+308 Then
                ExYMin = MathHelper.Larger(KMPlot.DataBounds.YMin, ExYMin)
                YMin = KMPlot.DataBounds.YMin
            End If

            ' YMinRef is captured whether or not the bound is set. When it is unset it holds
            ' -1.7E+308, and the floor on Upper and Lower below is skipped.
            YMinRef = KMPlot.DataBounds.YMin
            If KMPlot.DataBounds.YMax <> -1.7E+308 Then
                ExYMax = MathHelper.fmin(KMPlot.DataBounds.YMax, ExYMax)
                YMax = KMPlot.DataBounds.YMax
            End If

            ' YMaxRef is likewise captured unconditionally. At -1.7E+308 it disables the ceiling
            ' on Upper and Lower.
            YMaxRef = KMPlot.DataBounds.YMax

            PlotCalculations.ExpandAxisRange(ExXMin, ExXMax, 1)
            PlotCalculations.ExpandAxisRange(ExYMin, ExYMax, 1)

            ' X and Y are the target span divided by the source span. With source X 0 to 160 and
            ' target 0 to 80, X is 0.5, and a point at X 100 maps to (100 - 0) * 0.5 + 0 = 50. An
            ' empty source span makes this Double division give infinity or NaN rather than throw.
            X = (ExXMax - ExXMin) / (XMax - XMin)
            Y = (ExYMax - ExYMin) / (YMax - YMin)

            ' The data is left untouched only when both spans and both minimums match exactly. Any
            ' other case, including NaN, runs the per-point mapping below.
            If X <> 1 Or Y <> 1 Or ExXMin <> XMin Or ExYMin <> YMin Then
                ' Every range field is reset to the inverted start so the point loop can rebuild
                ' it from the mapped values. After this, the ranges describe the mapped data only.
                For DataIndex = 1 To KMPlotIn.MaxDataIndex
                    For Group = 1 To KMPlotIn.LineData(DataIndex).NumGroups
                        With KMPlotIn.LineData(DataIndex).Groups(Group)
                            .XMinMax.Min = 1.7E+308
                            .XMinMax.Max = -1.7E+308
                            .YMinMax.Min = 1.7E+308
                            .YMinMax.Max = -1.7E+308
                            .CLMinMax.Min = 1.7E+308
                            .CLMinMax.Max = -1.7E+308
                            ' RefValue uses the Y mapping. With source Y 0 to 160, target 0 to 80
                            ' and RefValue 40, it becomes 20.
                            If .RefValue <> -1.7E+308 Then .RefValue = (.RefValue - YMin) * Y + ExYMin
                            For n = 1 To .NumDataPoints
                                ' A field equal to -1.7E+308 is left unmapped. Each other field
                                ' becomes its value minus the source minimum, times the scale,
                                ' plus the target minimum.
                                If .XYData(n).X <> -1.7E+308 Then .XYData(n).X = (.XYData(n).X - XMin) * X + ExXMin
                                If .XYData(n).Y <> -1.7E+308 Then .XYData(n).Y = (.XYData(n).Y - YMin) * Y + ExYMin
                                If .XYData(n).Upper <> -1.7E+308 Then .XYData(n).Upper = (.XYData(n).Upper - YMin) * Y + ExYMin
                                If .XYData(n).Lower <> -1.7E+308 Then .XYData(n).Lower = (.XYData(n).Lower - YMin) * Y + ExYMin
                                ' X and Y are then clamped into the target range with fmin and
                                ' Larger. A field left at -1.7E+308 by the test above is raised to
                                ' ExXMin or ExYMin here.
                                .XYData(n).X = MathHelper.fmin(.XYData(n).X, ExXMax)
                                .XYData(n).X = MathHelper.Larger(.XYData(n).X, ExXMin)
                                .XYData(n).Y = MathHelper.fmin(.XYData(n).Y, ExYMax)
                                .XYData(n).Y = MathHelper.Larger(.XYData(n).Y, ExYMin)
                                ' Upper and Lower are clamped to the raw DataBounds Y limits, not
                                ' to the target range, and only when those limits are set. With
                                ' both unset, bound values can lie outside ExYMin to ExYMax.
                                If YMaxRef <> -1.7E+308 Then
                                    .XYData(n).Upper = MathHelper.fmin(.XYData(n).Upper, YMaxRef)
                                    .XYData(n).Lower = MathHelper.fmin(.XYData(n).Lower, YMaxRef)
                                End If
                                If YMinRef <> -1.7E+308 Then
                                    .XYData(n).Upper = MathHelper.Larger(.XYData(n).Upper, YMinRef)
                                    .XYData(n).Lower = MathHelper.Larger(.XYData(n).Lower, YMinRef)
                                End If
                                ' The rebuilt ranges come from the clamped values. Upper and Lower
                                ' both feed CLMinMax, so it spans every Upper and Lower value of
                                ' the group.
                                MathHelper.FindXYMinMax(.XYData(n).X, .XMinMax.Min, .XMinMax.Max)
                                MathHelper.FindXYMinMax(.XYData(n).Y, .YMinMax.Min, .YMinMax.Max)
                                MathHelper.FindXYMinMax(.XYData(n).Upper, .CLMinMax.Min, .CLMinMax.Max)
                                MathHelper.FindXYMinMax(.XYData(n).Lower, .CLMinMax.Min, .CLMinMax.Max)
                            Next n
                        End With
                    Next Group
                Next DataIndex
            End If
        End If
    End Sub

End Module
End Namespace
