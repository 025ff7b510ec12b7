' Builds a Pareto chart as a metafile. Each non-negative data row becomes a bar, rows at or below
' a cutoff can be merged into one Other bar, and the bars are ranked and given running totals for
' the cumulative line and the percentage labels. RenderParetoChart does the data pass, axis setup,
' legend layout and then the ordered paint loop, which calls DrawParetoBars for fills, borders,
' symbols, connecting lines and the cumulative line. The chart structure carries the state between
' them: BD.Sum holds the running totals, BarS holds the values and ranges set by SetBarValues, and
' Meta holds axis pixel positions and the value-to-pixel slopes. SetBarValues must run before
' painting, because DrawParetoBars reads BarS.Y, YMin, YMax, XMin and XMax.
Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports BRAVATRO.Enums

Namespace Charting
Friend Module ParetoChartRenderer
    ''' <summary>
    ''' Renders the chart described by chart from the rows of input into the metafile named by
    ''' input.SPL.MetaFileName. The work runs in stages: data pass and ranking, running totals, axis
    ''' ranges and scales, legend passes, layout, and then painting in the order given by the
    ''' chart's paint list. A pending cancellation on worker ends the sub at several checkpoints
    ''' before painting finishes.
    ''' </summary>
    Public Sub RenderParetoChart(ByRef input As BoxPlotModule.BoxPlotInStructure, ByVal chart As BarChartRenderer.BarChartStructure, ByRef worker As BackgroundWorker)
        Dim secondaryMax, parsedOther As Double
        Dim orderCount As Integer
        Dim grpValid As Boolean
        Dim grpValue As Double
        Dim numValid As Boolean
        Dim numValue As Double
        Dim source As BoxPlotModule.BoxPlotInStructure
        Dim hiHortIdx, loHortIdx, loVertIdx, hiVertIdx As Integer
        Dim xIndex, yIndex As Integer
        Dim axisNo As Integer
        Dim maxValue As Double
        Dim labelText As String
        Dim savedLabels() As String
        Dim k As Integer
        Dim origGroups() As Integer
        Dim drawOrder() As Integer
        Dim otherRow, otherBar, legendGroups As Integer
        Dim bars() As ChartStructures.PlotArrayType
        Dim barCount As Integer
        Dim rowOf() As Integer
        Dim otherCount As Integer
        Dim spareRows1(), spareRows2() As Integer
        Dim otherSum As Double
        Dim rescale As Boolean
        Dim sortIndex() As Integer
        Dim grpMax, grpMin As Double
        Dim interiorLeft As Integer
        Dim grpMaxPlot, grpMinPlot As Double
        Dim interiorRight As Integer
        Dim grpScale As Integer
        Dim barValues() As Double
        Dim interiorBottom As Integer
        Dim numMax, numMin As Double
        Dim newRank() As Integer
        Dim numMaxPlot, numMinPlot As Double
        Dim numScale As Integer
        Dim interiorTop As Integer
        Dim row, dataRow, bar, sumRow, sumCol, comment, extIndex, orderNo, part As Integer
        Dim showGrid, showGridH, showTicks, showTicksV As Boolean
        Dim showConnect As Integer

        ' Every later write to rows and labels goes to this clone, so the caller's input keeps its
        ' original groups and names. These writes include the Other label, the rank numbers and
        ' the moved group names.
        source = CType(input.Clone, BoxPlotModule.BoxPlotInStructure)

        ' An existing file of that name is deleted so the new drawing starts from an empty file.
        ' An empty name skips the delete.
        If FileHelpers.TextLength(source.SPL.MetaFileName) <> 0 Then
            FileHelpers.DeleteFile(source.SPL.MetaFileName)
        End If

        ' The metafile name travels with chart, and CreateMetafile below opens it by that name.
        chart.MFName = source.SPL.MetaFileName
        chart.Meta.SetOrientation(chart.PD.Orientation)
        chart.PD.Reset()

        ' These four slot indexes address titles, axis locations and extensions by screen
        ' position. They stay the same for both orientations, while Meta.HiGrp, LoGrp, LoNum and
        ' HiNum below change with the orientation.
        hiHortIdx = 2
        loHortIdx = 3
        loVertIdx = 0
        hiVertIdx = 1
        ' Orientation 0 puts the group axes horizontally in slots 2 and 3 and the numeric axes
        ' vertically in slots 0 and 1. Orientation 1 swaps the two pairs and marks the chart
        ' rotated. Any other value leaves the role assignments in Meta as they are.
        Select Case chart.PD.Orientation
            Case 0
                chart.Meta.HiGrp = 2
                chart.Meta.LoGrp = 3
                chart.Meta.LoNum = 0
                chart.Meta.HiNum = 1
                chart.Meta.HiHort = chart.Meta.HiGrp
                chart.Meta.LoHort = chart.Meta.LoGrp
                chart.Meta.HiVert = chart.Meta.HiNum
                chart.Meta.LoVert = chart.Meta.LoNum
                chart.Meta.HortDirection = 3
                chart.Meta.VertDirection = 5
                chart.Meta.Rotated = False
            Case 1
                chart.Meta.HiGrp = 1
                chart.Meta.LoGrp = 0
                chart.Meta.LoNum = 3
                chart.Meta.HiNum = 2
                chart.Meta.HiHort = chart.Meta.HiNum
                chart.Meta.LoHort = chart.Meta.LoNum
                chart.Meta.HiVert = chart.Meta.HiGrp
                chart.Meta.LoVert = chart.Meta.LoGrp
                chart.Meta.HortDirection = 5
                chart.Meta.VertDirection = 3
                chart.Meta.Rotated = True
                ' When rotated, the axis settings are reversed (slot 0 takes 3, slot 1 takes 2,
                ' and so on), so each role keeps its settings after moving. For example, HiGrp
                ' moves from slot 2 to slot 1 and slot 1 receives the old slot 2. The copies go
                ' through savedAxes because direct assignment would overwrite a slot before it is
                ' read.
                Dim savedAxes(3) As ChartStructures.AxisParmsType
                For axisNo = 0 To 3
                    savedAxes(axisNo) = CType(chart.Axis(axisNo).Clone, ChartStructures.AxisParmsType)
                Next axisNo
                chart.Axis(0) = CType(savedAxes(3).Clone, ChartStructures.AxisParmsType)
                chart.Axis(1) = CType(savedAxes(2).Clone, ChartStructures.AxisParmsType)
                chart.Axis(2) = CType(savedAxes(1).Clone, ChartStructures.AxisParmsType)
                chart.Axis(3) = CType(savedAxes(0).Clone, ChartStructures.AxisParmsType)
        End Select
        ' xIndex and yIndex are the indexes under which the group-axis and numeric-axis limits,
        ' log flags, slopes and intercepts are stored in Meta and PD further down.
        xIndex = chart.Meta.iX
        yIndex = chart.Meta.iY

        ' If the metafile cannot be created, the sub returns with nothing drawn. The Using blocks
        ' dispose the canvas and the metafile on every exit, early returns included.
        Using metaFile As Metafile = AxisRangeCalculator.CreateMetafile(chart.MFName)
            If IsNothing(metaFile) Then Exit Sub
            Using canvas As Graphics = Graphics.FromImage(metaFile)
                canvas.SmoothingMode = SmoothingMode.AntiAlias
                canvas.TextRenderingHint = CType(ReportSettings.TextRenderingMode, TextRenderingHint)

                ' Each group axis is linked to the numeric axis at the opposite end (HiGrp with
                ' LoNum, LoGrp with HiNum) before all four are initialized by role number.
                AxisRangeCalculator.LinkAxes(chart.Axis(chart.Meta.HiGrp), chart.Axis(chart.Meta.LoNum))
                AxisRangeCalculator.LinkAxes(chart.Axis(chart.Meta.LoGrp), chart.Axis(chart.Meta.HiNum))
                ChartAxisHelpers.InitAxis(chart.Meta.HiGrp, chart.Axis(chart.Meta.HiGrp))
                ChartAxisHelpers.InitAxis(chart.Meta.LoGrp, chart.Axis(chart.Meta.LoGrp))
                ChartAxisHelpers.InitAxis(chart.Meta.LoNum, chart.Axis(chart.Meta.LoNum))
                ChartAxisHelpers.InitAxis(chart.Meta.HiNum, chart.Axis(chart.Meta.HiNum))
                ' When the lower plot limit of the numeric axis is still -1.7E+308, both numeric
                ' axes get a plot floor of zero.
                If chart.Axis(chart.Meta.LoNum).Ref.MinPlot = -1.7E+308 Then
                    chart.Axis(chart.Meta.LoNum).Ref.MinPlot = 0.0#
                    chart.Axis(chart.Meta.HiNum).Ref.MinPlot = 0.0#
                End If

                ' The group-name arrays are sized to at least one entry, so a sheet reporting zero
                ' groups still gets index 1. Names are copied from index 1, matching the 1-based
                ' use throughout.
                chart.BD.NumGroups = MathHelper.Larger(source.SPL.NumGroups, 1)
                chart.BD.NumGrp1s = MathHelper.Larger(source.SPL.NumGrp1s, 1)
                chart.BD.NumGrp2s = 1
                ReDim chart.BD.GroupName(chart.BD.NumGroups)
                ReDim chart.BD.Grp1Name(chart.BD.NumGrp1s)
                ReDim chart.BD.Grp2Name(chart.BD.NumGrp2s)
                For k = 1 To chart.BD.NumGroups
                    chart.BD.GroupName(k) = source.SPL.GroupName(k)
                Next
                For k = 1 To chart.BD.NumGrp1s
                    chart.BD.Grp1Name(k) = source.SPL.Grp1Name(k)
                Next

                chart.PD.NumGroups = source.SPL.NumGroups

                ' Only the first legendGroups groups are flagged to show in the legend further
                ' down. legendGroups is the smaller of the report limit and the group count.
                legendGroups = MathHelper.MinOf(ReportSettings.MaxLegendGroups, chart.PD.NumGroups)
                ReDim bars(source.SPL.NumRows)
                grpScale = chart.Axis(chart.Meta.HiGrp).Scale
                numScale = chart.Axis(chart.Meta.LoNum).Scale
                grpMinPlot = chart.Axis(chart.Meta.LoGrp).Ref.MinPlot
                grpMaxPlot = chart.Axis(chart.Meta.LoGrp).Ref.MaxPlot
                numMinPlot = chart.Axis(chart.Meta.LoNum).Ref.MinPlot
                numMaxPlot = chart.Axis(chart.Meta.LoNum).Ref.MaxPlot
                ' grpMin and grpMax start at opposite extremes so the first accepted bar sets
                ' both. The numeric range instead starts at zero.
                grpMin = 1.0E+308
                grpMax = -1.0E+308
                numMin = 0.0#
                numMax = 0.0#
                rescale = False
                barCount = 0
                ' These arrays are indexed by bar number 1..barCount, and barCount can reach
                ' NumRows at most. rowOf maps a bar back to its data row, and origGroups keeps the
                ' row's group before ranking.
                ReDim barValues(source.SPL.NumRows)
                ReDim rowOf(source.SPL.NumRows)
                ReDim spareRows1(source.SPL.NumRows)
                ReDim spareRows2(source.SPL.NumRows)
                ReDim origGroups(source.SPL.NumRows)
                maxValue = 0.0#
                CodeParser.NumberTest(chart.OtherValue, parsedOther)
                otherSum = 0.0#
                otherCount = 0
                otherBar = 0
                otherRow = 0
                ' Values are rescaled further down only when GraphicsInitType is not 2 and
                ' Ex.Custom is 0.
                If source.SPL.GraphicsInitType <> 2 Then
                    If chart.Ex.Custom = 0 Then rescale = True
                End If
                ' First pass: each row whose validated value is non-negative becomes a bar or is
                ' merged into the Other bar. Rows with negative values get no bar at all, so
                ' barCount can be smaller than NumRows.
                For row = 1 To source.SPL.NumRows
                    ' ValidateAxisValue sets grpValue, numValue and their flags from the row's
                    ' group and Y against each axis scale and plot limits. Only the sign of
                    ' numValue decides what happens next.
                    With source.XYData(row)
                        'The Grp1 axis corresponds to the grouping field on the spreadsheet
                        ChartHelpers.ValidateAxisValue(.Grp1, grpScale, grpMinPlot, grpMaxPlot, grpValue, grpValid)
                        ChartHelpers.ValidateAxisValue(.Y, numScale, numMinPlot, numMaxPlot, numValue, numValid)
                    End With
                    If numValue >= 0.0# Then
                        ' With the Other option on, each value not above chart.OtherValue is
                        ' merged. Example with cutoff 5 and values 10, 3, 2, 8: bar 1 is 10, bar 2
                        ' is Other (3, then 5 after adding 2, tied to row 2), and bar 3 is 8.
                        If chart.OtherActive <> 0 Then
                            If numValue <= CDbl(chart.OtherValue) Then
                                ' The first merged row creates the Other bar and gives its group
                                ' the name chart.OtherLabel. Later merged rows only add to the
                                ' running sum.
                                If otherBar = 0 Then
                                    barCount += 1
                                    rowOf(barCount) = row
                                    otherBar = barCount
                                    otherRow = row
                                    source.SPL.Grp1Name(source.XYData(row).Grp1) = chart.OtherLabel
                                    barValues(otherBar) = 0.0#
                                    origGroups(barCount) = source.XYData(row).Grp1
                                End If
                                ' Each merged row whose index lies within the group-name list gets
                                ' StringTable2 text and the Other label appended to the
                                ' BD.Grp1Name entry at the same index. The legend group entries
                                ' read those names.
                                If row <= chart.BD.NumGrp1s Then
                                    chart.BD.Grp1Name(row) &= StringTable2.GetText(49368) & chart.OtherLabel & StringTable2.GetText(36886)
                                End If
                                otherCount += 1
                                otherSum += numValue
                                If otherSum > maxValue Then
                                    maxValue = otherSum
                                End If
                                ' The Other bar holds the negative of its running sum until
                                ' ranking is done. The sum is also written back to the Other row's
                                ' Y, so the second pass reads the merged total. In the example it
                                ' holds -3, then -5, and row 2's Y becomes 5.
                                barValues(otherBar) = -otherSum
                                source.XYData(otherRow).Y = otherSum
                            Else
                                barCount += 1
                                rowOf(barCount) = row
                                barValues(barCount) = numValue
                                origGroups(barCount) = source.XYData(row).Grp1
                            End If
                        Else
                            barCount += 1
                            rowOf(barCount) = row
                            barValues(barCount) = numValue
                            origGroups(barCount) = source.XYData(row).Grp1
                        End If
                        ' maxValue ends as the largest bar magnitude, Other included. It becomes
                        ' the numeric maximum in Individual scale mode.
                        If Math.Abs(barValues(barCount)) > maxValue Then
                            maxValue = Math.Abs(barValues(barCount))
                        End If
                    End If
                Next row
                ' From here on the group counts are bar counts, because each bar is its own group.
                chart.PD.NumGroups = barCount
                source.SPL.NumGroups = barCount
                source.SPL.NumGrp1s = barCount
                chart.PD.N = barCount
                ' The labels are copied first because the relabeling loop writes Grp1Name in place
                ' by rank. Without the copy, a write could overwrite a label another bar still
                ' needs.
                ReDim savedLabels(source.SPL.NumRows)
                For row = 1 To source.SPL.NumRows    'make a copy of the original spreadsheet labels
                    savedLabels(row) = source.SPL.Grp1Name(row)
                Next
                ' BuildRankPermutation fills newRank(bar) with each bar's rank from barValues and
                ' the sort order, and fills sortIndex alongside it. The Other bar's value turns
                ' positive again right after ranking.
                ReDim newRank(barCount)
                ReDim sortIndex(barCount)
                'Sort Pareto bars
                RankUtilities.BuildRankPermutation(CInt(chart.SortOrder), barCount, barValues, sortIndex, newRank)

                ' When no Other bar was made, otherBar is 0 and this line touches slot 0, which no
                ' bar uses.
                barValues(otherBar) = Math.Abs(barValues(otherBar))
                ' Each bar's data row is renumbered. Grp2 keeps the original group, Grp1 and Group
                ' become the rank, and the label saved at the original index moves to the rank
                ' index. Example: a row of group 4 ranked first gets Grp1 1, Grp2 4 and
                ' Grp1Name(1) = savedLabels(4).
                For bar = 1 To barCount
                    dataRow = rowOf(bar)
                    With source.XYData(dataRow)
                        .Grp2 = .Grp1
                        .Grp1 = newRank(bar)
                        .Group = .Grp1
                        source.SPL.Grp1Name(.Grp1) = savedLabels(.Grp2)
                    End With
                Next bar

                ' NumParetoBars keeps the group count from before regrouping, and the legend group
                ' entries use it with Grp1Name. NumGrp1s now becomes the bar count.
                chart.BD.NumParetoBars = chart.BD.NumGrp1s
                chart.BD.NumGrp1s = barCount
                ' Sum keeps one total per rank in column 0, zeroed before accumulation. iGroup,
                ' iGrp1 and iGrp2 are sized alongside it.
                ReDim chart.BD.Sum(chart.BD.NumGrp1s, chart.BD.NumGrp2s)

                For sumRow = 0 To chart.BD.NumGrp1s
                    For sumCol = 0 To chart.BD.NumGrp2s
                        chart.BD.Sum(sumRow, sumCol) = 0.0#
                    Next
                Next
                ReDim chart.BD.iGroup(chart.BD.NumGrp1s, chart.BD.NumGrp2s)

                ReDim chart.BD.iGrp1(chart.BD.NumGroups)
                ReDim chart.BD.iGrp2(chart.BD.NumGroups)

                'Set Sums for each bar (used to compute percentages)
                For bar = 1 To barCount
                    ' Second pass in bar order. Values are revalidated with the rank as group
                    ' value, bars(bar) gets its plot point, and the value is added to the total
                    ' for its rank. grpMin and grpMax end up spanning the ranks in use.
                    dataRow = rowOf(bar)
                    With source.XYData(dataRow)
                        ChartHelpers.ValidateAxisValue(.Grp1, grpScale, grpMinPlot, grpMaxPlot, grpValue, grpValid)
                        ChartHelpers.ValidateAxisValue(.Y, numScale, numMinPlot, numMaxPlot, numValue, numValid)
                    End With
                    If numValue >= 0.0# Then
                        With bars(bar)
                            .X = grpValue
                            .Y = numValue
                            .Group = source.XYData(dataRow).Grp1
                            .Grp1 = .Group
                            .Grp2 = source.XYData(dataRow).Grp2
                            ' iGroup and iGrp2 map a rank to its group and to its original group.
                            ' DrawParetoBars reads both to pick colors.
                            chart.BD.iGroup(.Grp1, 1) = .Group
                            ' The Other row adds otherSum. This equals its Y, which was set to the
                            ' merged total in the first pass.
                            If dataRow = otherRow Then
                                chart.BD.Sum(.Grp1, 0) += otherSum
                            Else
                                chart.BD.Sum(.Grp1, 0) += numValue
                            End If
                            chart.BD.iGrp1(.Group) = .Grp1
                            chart.BD.iGrp2(.Group) = .Grp2
                            If grpValue > grpMax Then
                                grpMax = grpValue
                            End If
                            If grpValue < grpMin Then
                                grpMin = grpValue
                            End If
                        End With
                    End If
                Next bar

                ' The totals become running totals. Descending adds each rank to the one before
                ' it, and ascending adds from the last rank back to the first. Example, descending
                ' 10, 8, 5: Sum becomes 10, 18, 23, so the grand total sits at the last rank,
                ' while ascending leaves it at rank 1.
                Select Case chart.SortOrder
                    Case _SortOrder.Ascending
                        For k = chart.BD.NumGrp1s - 1 To 1 Step -1
                            chart.BD.Sum(k, 0) += chart.BD.Sum(k + 1, 0)
                        Next
                    Case _SortOrder.Descending
                        For k = 2 To chart.BD.NumGrp1s
                            chart.BD.Sum(k, 0) += chart.BD.Sum(k - 1, 0)
                        Next
                End Select

                ' Individual scale sizes the numeric axis to the tallest bar. Cumulative scale
                ' sizes it to the grand total, taking the larger end of Sum, which is 23 in the
                ' example. Any other AxisScale leaves numMax at zero.
                Select Case chart.AxisScale
                    Case _ParetoScale.Individual
                        numMax = maxValue
                    Case _ParetoScale.Cumulative
                        numMax = MathHelper.Larger(chart.BD.Sum(chart.BD.NumGrp1s, 0), chart.BD.Sum(1, 0))
                End Select

                numMin = 0.0#
                ' RescaleYValues multiplies the bar values, the running totals and maxValue by one
                ' factor and returns a new numMax. chart.BD.Sum is replaced by the scaled array.
                If rescale Then
                    RescaleYValues(chart.PD.N, source.SPL.NumGrp1s, numMin, numMax, maxValue, chart.BD.Sum, chart.Axis(chart.Meta.LoNum), bars, chart.BarS.Stack, chart.AxisScale)
                End If

                ' With no bars, the ranges fall back to the last values read by ValidateAxisValue
                ' (zero if no row was read) plus one unit, so each axis still has a nonzero span.
                If barCount = 0 Then
                    grpMin = grpValue
                    grpMax = grpValue + 1
                    numMin = numValue
                    numMax = numValue + 1
                End If
                ' Both axes of each pair get the same data limits, so the two group axes and the
                ' two numeric axes show matching ranges.
                chart.Axis(chart.Meta.HiGrp).Ref.DataMax = grpMax
                chart.Axis(chart.Meta.HiGrp).Ref.DataMin = grpMin
                chart.Axis(chart.Meta.LoGrp).Ref.DataMax = grpMax
                chart.Axis(chart.Meta.LoGrp).Ref.DataMin = grpMin
                chart.Axis(chart.Meta.LoNum).Ref.DataMax = numMax
                chart.Axis(chart.Meta.LoNum).Ref.DataMin = numMin
                chart.Axis(chart.Meta.HiNum).Ref.DataMax = numMax
                chart.Axis(chart.Meta.HiNum).Ref.DataMin = numMin
                ' Cancellation is checked between stages. An early return leaves the metafile with
                ' whatever was drawn so far.
                If worker.CancellationPending Then Exit Sub

                ' bars shrinks to barCount, since dropped and merged rows left unused slots at the
                ' end.
                ReDim Preserve bars(barCount)
                ChartAxisHelpers.DoubleLineAxisAdj(chart.Axis(chart.Meta.LoGrp).Line.Active, chart.Axis(chart.Meta.LoGrp).Ref.Active, chart.Meta.ShowAxis(chart.Meta.LoNum), chart.Meta.ShowAxis(chart.Meta.HiNum))
                ChartAxisHelpers.DoubleLineAxisAdj(chart.Axis(chart.Meta.LoNum).Line.Active, chart.Axis(chart.Meta.LoNum).Ref.Active, chart.Meta.ShowAxis(chart.Meta.LoGrp), chart.Meta.ShowAxis(chart.Meta.HiGrp))

                chart.PD.LogScale(xIndex) = chart.Axis(chart.Meta.HiGrp).Scale
                chart.PD.LogScale(yIndex) = chart.Axis(chart.Meta.LoNum).Scale
                ' The axis ranges are set pair by pair from the limits gathered above.
                AxisRangeCalculator.SetAxisRange(chart.Axis(chart.Meta.HiGrp), chart.Axis(chart.Meta.LoGrp), grpMin, grpMax)
                AxisRangeCalculator.SetAxisRange(chart.Axis(chart.Meta.LoNum), chart.Axis(chart.Meta.HiNum), numMin, numMax)

                ' Label, title, comment and legend texts are built from the source sheet here.
                ' They are cleared again only when the sub runs to its end.
                ChartHelpers.BuildLabelText(chart.Axis(chart.Meta.HiGrp).Label, source.SPL)
                ChartHelpers.BuildLabelText(chart.Axis(chart.Meta.LoGrp).Label, source.SPL)
                ChartHelpers.BuildLabelText(chart.Axis(chart.Meta.LoNum).Label, source.SPL)
                ChartHelpers.BuildLabelText(chart.Axis(chart.Meta.HiNum).Label, source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title1(hiHortIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title2(hiHortIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title1(loHortIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title2(loHortIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title1(loVertIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title2(loVertIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title1(hiVertIdx), source.SPL)
                ChartHelpers.BuildLabelText(chart.Labs.Title2(hiVertIdx), source.SPL)
                For comment = 1 To chart.Labs.NumComments
                    ChartHelpers.BuildLabelText(chart.Labs.Comments(comment), source.SPL)
                Next comment
                ChartHelpers.BuildLabelText(chart.Legend.Label, source.SPL)
                ChartHelpers.BuildLabelText(chart.Legend.Label2, source.SPL)
                If worker.CancellationPending Then Exit Sub
                ' The numeric axes get their scale from ChartHelpers. The group axes use the
                ' BoxPlotModule version, which also takes the factor count and the canvas.
                ChartHelpers.ComputeAxisScale(chart.Axis(chart.Meta.LoNum))
                ChartHelpers.ComputeAxisScale(chart.Axis(chart.Meta.HiNum))

                BoxPlotModule.ComputeAxisScale(chart.NumFactors, chart.Axis(chart.Meta.HiGrp), source.SPL, canvas, False)
                BoxPlotModule.ComputeAxisScale(chart.NumFactors, chart.Axis(chart.Meta.LoGrp), source.SPL, canvas, False)

                ' The final axis limits are stored in Meta under xIndex and yIndex. The slope and
                ' intercept and the extension-line check below read them there.
                chart.Meta.Max(xIndex) = chart.Axis(chart.Meta.HiGrp).Ref.Maximum
                chart.Meta.Min(xIndex) = chart.Axis(chart.Meta.HiGrp).Ref.Minimum
                chart.Meta.Max(yIndex) = chart.Axis(chart.Meta.LoNum).Ref.Maximum
                chart.Meta.Min(yIndex) = chart.Axis(chart.Meta.LoNum).Ref.Minimum

                labelText = ""
                LineRenderer.LayoutTickLabels(chart.Axis(chart.Meta.LoNum), canvas, 0.0#)
                ' The tick layout of the secondary numeric axis receives numMax in Cumulative mode
                ' and its own axis maximum in Individual mode.
                Select Case chart.AxisScale
                    Case _ParetoScale.Individual
                        secondaryMax = chart.Axis(chart.Meta.HiNum).Ref.Maximum
                    Case _ParetoScale.Cumulative
                        secondaryMax = numMax
                End Select
                LineRenderer.LayoutTickLabels(chart.Axis(chart.Meta.HiNum), canvas, secondaryMax)
                LineRenderer.LayoutTickLabels(chart.Axis(chart.Meta.LoGrp), canvas, 0.0#)
                LineRenderer.LayoutTickLabels(chart.Axis(chart.Meta.HiGrp), canvas, 0.0#)
                AxisRangeCalculator.InitExtraLines(chart.NumExtraLines, chart.ExtraLines, chart.ExtraLineAddEnds, chart.GridLine1(0), chart.GridLine2(0), chart.GridLine1(1), chart.GridLine2(1))
                For k = 1 To legendGroups
                    chart.Legend.GLab(k).ShowGroup = True
                Next

                ' The legend is built in passes. Pass 1 runs through DrawLegendEntries, the entry
                ' array is then reallocated with 10 spare slots beyond NumEntries (dropping
                ' earlier contents), and pass 2 follows before ArrangeLegend places it in the data
                ' area. Pass 3 in DrawLegend does the drawing.
                LegendLayout.UpdateLegendVisibility(chart.BD.NumGrp1s, False, chart.Legend)
                LegendLayout.LayoutLegendSections(1, chart.Legend, canvas)

                DrawLegendEntries(1, chart, canvas)
                ReDim chart.Legend.Entry(chart.Legend.NumEntries + 10)
                DrawLegendEntries(2, chart, canvas)
                LegendLayout.ArrangeLegend(chart.PD.DataWidth, chart.PD.DataHeight, chart.Legend)

                If worker.CancellationPending Then Exit Sub
                ' LayoutBarChart fixes the axis locations and extensions in Meta, and every pixel
                ' position below depends on them.
                BarChartRenderer.LayoutBarChart(chart, canvas)

                If chart.PD.ShowBackgroundFill <> 0 Then
                    LineRenderer.FillLegendArea(chart.PD.BackgroundTransparency, chart.PD.BackgroundFill, 0, chart.Meta.RightEdge, 0, chart.Meta.Bottom, canvas)
                End If
                If chart.PD.ShowBackgroundFrame <> 0 Then
                    LineRenderer.DrawLegendFrame(chart.PD.BackgroundFrame, 0, chart.Meta.RightEdge, 0, chart.Meta.Bottom, canvas)
                End If
                ' The interior rectangle is the space between the axes, widened by each side's
                ' extension. Example: AxisLoc(0) 100 and AxisLoc(1) 700, each with extension 5,
                ' give left 95 and right 705.
                interiorLeft = chart.Meta.AxisLoc(loVertIdx) - chart.Meta.iExtend(loVertIdx)
                interiorRight = chart.Meta.AxisLoc(hiVertIdx) + chart.Meta.iExtend(hiVertIdx)
                interiorTop = chart.Meta.AxisLoc(hiHortIdx) - chart.Meta.iExtend(hiHortIdx)
                interiorBottom = chart.Meta.AxisLoc(loHortIdx) + chart.Meta.iExtend(loHortIdx)
                If chart.PD.ShowInteriorFill <> 0 Then
                    LineRenderer.FillLegendArea(chart.PD.InteriorTransparency, chart.PD.InteriorFill, interiorLeft, interiorRight, interiorTop, interiorBottom, canvas)
                End If

                ' Numeric values map linearly between the pixel positions of the two group axes,
                ' and group values map between the positions of the two numeric axes. Both axes of
                ' a pair share one slope and intercept.
                Dim numLow As Double = chart.Meta.Min(yIndex)
                Dim numHigh As Double = chart.Meta.Max(yIndex)
                AxisGeometry.ComputeSlopeIntercept(numLow, numHigh, MathHelper.ToDoubleValue(chart.Meta.AxisLoc(chart.Meta.LoGrp), 0.0#), MathHelper.ToDoubleValue(chart.Meta.AxisLoc(chart.Meta.HiGrp), 0.0#), chart.Meta.Intercept(yIndex), chart.Meta.Slope(yIndex))
                Dim grpLow As Double = chart.Meta.Min(xIndex)
                Dim grpHigh As Double = chart.Meta.Max(xIndex)
                AxisGeometry.ComputeSlopeIntercept(grpLow, grpHigh, MathHelper.ToDoubleValue(chart.Meta.AxisLoc(chart.Meta.LoNum), 0.0#), MathHelper.ToDoubleValue(chart.Meta.AxisLoc(chart.Meta.HiNum), 0.0#), chart.Meta.Intercept(xIndex), chart.Meta.Slope(xIndex))
                chart.Axis(chart.Meta.LoGrp).Intercept = chart.Meta.Intercept(xIndex)
                chart.Axis(chart.Meta.LoGrp).Slope = chart.Meta.Slope(xIndex)
                chart.Axis(chart.Meta.HiGrp).Intercept = chart.Meta.Intercept(xIndex)
                chart.Axis(chart.Meta.HiGrp).Slope = chart.Meta.Slope(xIndex)
                chart.Axis(chart.Meta.LoNum).Intercept = chart.Meta.Intercept(yIndex)
                chart.Axis(chart.Meta.LoNum).Slope = chart.Meta.Slope(yIndex)
                chart.Axis(chart.Meta.HiNum).Intercept = chart.Meta.Intercept(yIndex)
                chart.Axis(chart.Meta.HiNum).Slope = chart.Meta.Slope(yIndex)
                If worker.CancellationPending Then Exit Sub

                LineRenderer.DrawAxisPart(-1, chart.Axis(chart.Meta.LoVert), chart.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, chart.Axis(chart.Meta.HiVert), chart.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, chart.Axis(chart.Meta.HiHort), chart.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, chart.Axis(chart.Meta.LoHort), chart.Meta, canvas)
                ' BuildBarChartOrder and SetBarValues prepare chart.BarS. They come after layout
                ' and scaling because SetBarValues copies the final axis limits.
                BarChartRenderer.BuildBarChartOrder(chart)
                SetBarValues(chart, bars)

                ReDim drawOrder(0)
                ' GetPaintOrder fills drawOrder, which turns each entry of chart.Order into a part
                ' code handled in the loop below.
                AxisRangeCalculator.GetPaintOrder(0, orderCount, drawOrder)
                'Skip extension line check if there are no extension lines
                If chart.NumExtensionLines > 0 Then
                    ' extIndex is 0 when rotated and 1 otherwise. All extension lines are dropped
                    ' when that line's value lies outside Meta's range at that index.
                    If chart.Meta.Rotated Then
                        extIndex = 0
                    Else
                        extIndex = 1
                    End If
                    If Not (chart.ExtensionLines(extIndex).Value <= chart.Meta.Max(extIndex) And chart.ExtensionLines(extIndex).Value >= chart.Meta.Min(extIndex)) Then chart.NumExtensionLines = 0
                End If

                '***** Plot components in a given order
                For orderNo = 0 To chart.NumOrder
                    ' Cancellation is checked before each part is painted.
                    If worker.CancellationPending Then
                        Exit Sub
                    End If
                    ' Part codes: 0 titles, 1 axis labels, 2 to 9 grids, border, reference lines,
                    ' ticks and axis lines, 10 to 14 bar elements, then 16 to 19 for lines, extra
                    ' symbols, comments and legend. A code with no case draws nothing.
                    part = drawOrder(chart.Order(orderNo))

                    Select Case part
                        Case 0 'Axis Titles
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.iPlot(loVertIdx), chart.Meta.iPlot(hiVertIdx), chart.Meta.Title1(hiHortIdx), hiHortIdx, chart.Labs.Title1(hiHortIdx), canvas)
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.iPlot(loVertIdx), chart.Meta.iPlot(hiVertIdx), chart.Meta.Title2(hiHortIdx), hiHortIdx, chart.Labs.Title2(hiHortIdx), canvas)
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.iPlot(loVertIdx), chart.Meta.iPlot(hiVertIdx), chart.Meta.Title1(loHortIdx), loHortIdx, chart.Labs.Title1(loHortIdx), canvas)
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.iPlot(loVertIdx), chart.Meta.iPlot(hiVertIdx), chart.Meta.Title2(loHortIdx), loHortIdx, chart.Labs.Title2(loHortIdx), canvas)
                            ChartHelpers.DrawTitle(chart.Meta.Title1(loVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), loVertIdx, chart.Labs.Title1(loVertIdx), canvas)
                            ChartHelpers.DrawTitle(chart.Meta.Title2(loVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), loVertIdx, chart.Labs.Title2(loVertIdx), canvas)
                            ChartHelpers.DrawTitle(chart.Meta.Title1(hiVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), hiVertIdx, chart.Labs.Title1(hiVertIdx), canvas)
                            ChartHelpers.DrawTitle(chart.Meta.Title2(hiVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), hiVertIdx, chart.Labs.Title2(hiVertIdx), canvas)
                        Case 1 'Axis Label
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.AxisLabelLoc(hiHortIdx), chart.Meta.HiHort, chart.Axis(chart.Meta.HiHort).Label, canvas)
                            ChartHelpers.PlaceTitle(chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.AxisLoc(loVertIdx), chart.Meta.AxisLoc(hiVertIdx), chart.Meta.AxisLabelLoc(loHortIdx), chart.Meta.LoHort, chart.Axis(chart.Meta.LoHort).Label, canvas)
                            ChartHelpers.DrawTitle(chart.Meta.AxisLabelLoc(loVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), chart.Meta.LoVert, chart.Axis(chart.Meta.LoVert).Label, canvas)
                            ChartHelpers.DrawTitle(chart.Meta.AxisLabelLoc(hiVertIdx), chart.Meta.AxisLoc(hiHortIdx), chart.Meta.AxisLoc(loHortIdx), chart.Meta.HiVert, chart.Axis(chart.Meta.HiVert).Label, canvas)

                        Case 2 'Vertical Grid Lines
                            ' Only one vertical grid is drawn. The high horizontal axis's grid is
                            ' used when it has a major or minor grid active, otherwise the low
                            ' horizontal axis's grid. Extra lines in this direction are drawn
                            ' either way.
                            showGrid = False
                            If chart.Axis(chart.Meta.HiHort).GridMajor.Active <> 0 Then showGrid = True
                            If chart.Axis(chart.Meta.HiHort).GridMinor.Active <> 0 Then showGrid = True
                            If showGrid Then LineRenderer.DrawAxisPart(2, chart.Axis(chart.Meta.HiHort), chart.Meta, canvas)
                            If Not showGrid Then
                                If chart.Axis(chart.Meta.LoHort).GridMajor.Active <> 0 Then showGrid = True
                                If chart.Axis(chart.Meta.LoHort).GridMinor.Active <> 0 Then showGrid = True
                                If showGrid Then LineRenderer.DrawAxisPart(2, chart.Axis(chart.Meta.LoHort), chart.Meta, canvas)
                            End If
                            LineRenderer.DrawRotatedExtraLines(0, chart.Meta, chart.NumExtraLines, chart.ExtraLines, chart.ExtraLineAddEnds, chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.HiHort), canvas)

                        Case 3 'Horizontal Grid Lines
                            ' Horizontal grids follow the same rule, with the low vertical axis
                            ' taking precedence over the high one.
                            showGridH = False
                            If chart.Axis(chart.Meta.LoVert).GridMajor.Active <> 0 Then showGridH = True
                            If chart.Axis(chart.Meta.LoVert).GridMinor.Active <> 0 Then showGridH = True
                            If showGridH Then LineRenderer.DrawAxisPart(3, chart.Axis(chart.Meta.LoVert), chart.Meta, canvas)
                            If Not showGridH Then
                                If chart.Axis(chart.Meta.HiVert).GridMajor.Active <> 0 Then showGridH = True
                                If chart.Axis(chart.Meta.HiVert).GridMinor.Active <> 0 Then showGridH = True
                                If showGridH Then LineRenderer.DrawAxisPart(3, chart.Axis(chart.Meta.HiVert), chart.Meta, canvas)
                            End If
                            LineRenderer.DrawRotatedExtraLines(1, chart.Meta, chart.NumExtraLines, chart.ExtraLines, chart.ExtraLineAddEnds, chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.HiHort), canvas)

                        Case 4 'Graph Border
                            If chart.Axis(chart.Meta.HiHort).Line.Active = 1 Then LineRenderer.DrawAxisPart(4, chart.Axis(chart.Meta.HiHort), chart.Meta, canvas)
                            If chart.Axis(chart.Meta.LoHort).Line.Active = 1 Then LineRenderer.DrawAxisPart(4, chart.Axis(chart.Meta.LoHort), chart.Meta, canvas)

                        Case 5 'Reference Lines
                            If chart.Axis(chart.Meta.HiHort).Ref.Active <> 0 Then AxisGeometry.DrawTickLabels(chart.Axis(chart.Meta.HiHort), canvas)
                            If chart.Axis(chart.Meta.LoHort).Ref.Active <> 0 Then AxisGeometry.DrawTickLabels(chart.Axis(chart.Meta.LoHort), canvas)

                        Case 6 'Ticks
                            showTicks = False
                            If chart.Axis(chart.Meta.HiHort).TickMajor.Active <> 0 Then showTicks = True
                            If chart.Axis(chart.Meta.HiHort).TickMinor.Active <> 0 Then showTicks = True
                            If showTicks Then LineRenderer.DrawAxisPart(6, chart.Axis(chart.Meta.HiHort), chart.Meta, canvas)
                            showTicks = False
                            If chart.Axis(chart.Meta.LoHort).TickMajor.Active <> 0 Then showTicks = True
                            If chart.Axis(chart.Meta.LoHort).TickMinor.Active <> 0 Then showTicks = True
                            LineRenderer.DrawAxisPart(6, chart.Axis(chart.Meta.LoHort), chart.Meta, canvas)

                        Case 7 'Vertical Axis Lines
                            If chart.Axis(chart.Meta.LoVert).Line.Active = 1 Then LineRenderer.DrawAxisPart(7, chart.Axis(chart.Meta.LoVert), chart.Meta, canvas)
                            If chart.Axis(chart.Meta.HiVert).Line.Active = 1 Then LineRenderer.DrawAxisPart(7, chart.Axis(chart.Meta.HiVert), chart.Meta, canvas)

                        Case 8 'Vertical Axis Ref Lines
                            If chart.Axis(chart.Meta.LoVert).Ref.Active <> 0 Then AxisGeometry.DrawTickLabels(chart.Axis(chart.Meta.LoVert), canvas)
                            If chart.Axis(chart.Meta.HiVert).Ref.Active <> 0 Then AxisGeometry.DrawTickLabels(chart.Axis(chart.Meta.HiVert), canvas)

                        Case 9 'Vertical Axis ticks
                            ' Each vertical axis draws ticks only when it has major or minor ticks
                            ' active.
                            showTicksV = False
                            If chart.Axis(chart.Meta.LoVert).TickMajor.Active <> 0 Then showTicksV = True
                            If chart.Axis(chart.Meta.LoVert).TickMinor.Active <> 0 Then showTicksV = True
                            If showTicksV Then LineRenderer.DrawAxisPart(9, chart.Axis(chart.Meta.LoVert), chart.Meta, canvas)
                            showTicksV = False
                            If chart.Axis(chart.Meta.HiVert).TickMajor.Active <> 0 Then showTicksV = True
                            If chart.Axis(chart.Meta.HiVert).TickMinor.Active <> 0 Then showTicksV = True
                            If showTicksV Then LineRenderer.DrawAxisPart(9, chart.Axis(chart.Meta.HiVert), chart.Meta, canvas)

                        ' The four bar parts share one routine. The part code decides whether it
                        ' fills, outlines, draws symbols or draws the cumulative line, and each
                        ' call goes through every bar.
                        Case 11, 12, 13, 14 'Bars (11), bar borders (12), cumulative line (13), symbols (14)
                            DrawParetoBars(part, chart, canvas)

                        Case 10 'Connecting lines
                            ' Part 10 calls DrawParetoBars when either connect flag is set.
                            ' Inside, the line itself is drawn only when ShowConnectBetweenMeans
                            ' is set.
                            showConnect = 0
                            If chart.BarS.ShowConnectBetweenMeans <> 0 Then showConnect = 1
                            If chart.BarS.ShowConnectWithinMeans <> 0 Then showConnect = 1
                            If showConnect <> 0 Then DrawParetoBars(part, chart, canvas)

                        Case 16 'Lines
                            If chart.NumLines > 0 Then LineRenderer.DrawActiveLines(chart.Meta.Rotated, chart.NumLines, chart.Line, chart.Meta, chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.HiHort), canvas)

                        Case 17 'Extra Symbols
                            If chart.ExtraSymbols.NumRefs > 0 Then BarChartRenderer.DrawExtraSymbols(chart, canvas)

                        Case 18 'Comments
                            For comment = 1 To chart.Labs.NumComments
                                LineRenderer.DrawValueLabel(chart.Meta.Rotated, chart.Labs.Comments(comment), chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.LoHort), chart.Meta, canvas)
                            Next

                        Case 19 'Legend
                            If chart.Legend.ShowLegend <> 0 Then DrawLegend(chart, canvas)
                    End Select
                Next orderNo

            End Using
        End Using

        ' Clears the texts built before painting, in the same order.
        ChartHelpers.ClearLabelText(chart.Axis(chart.Meta.HiGrp).Label)
        ChartHelpers.ClearLabelText(chart.Axis(chart.Meta.LoGrp).Label)
        ChartHelpers.ClearLabelText(chart.Axis(chart.Meta.LoNum).Label)
        ChartHelpers.ClearLabelText(chart.Axis(chart.Meta.HiNum).Label)
        ChartHelpers.ClearLabelText(chart.Labs.Title1(hiHortIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title2(hiHortIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title1(loHortIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title2(loHortIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title1(loVertIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title2(loVertIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title1(hiVertIdx))
        ChartHelpers.ClearLabelText(chart.Labs.Title2(hiVertIdx))
        For comment = 1 To chart.Labs.NumComments
            ChartHelpers.ClearLabelText(chart.Labs.Comments(comment))
        Next

        ChartHelpers.ClearLabelText(chart.Legend.Label)
        ChartHelpers.ClearLabelText(chart.Legend.Label2)
    End Sub

    ''' <summary>
    ''' Draws the legend box when ShowLegend is nonzero. An optional fill and frame cover
    ''' Left..Left+Width by Top..Top+Height, then the sections are laid out and entries drawn as
    ''' pass 3.
    ''' </summary>
    Public Sub DrawLegend(ByVal chart As BarChartRenderer.BarChartStructure, ByRef canvas As Graphics)

        Dim offset As Integer
        Dim legendLeft As Integer
        Dim legendRight As Integer
        Dim legendBottom As Integer

        offset = 0

        legendLeft = chart.Legend.Left
        If chart.Legend.ShowLegend = 0 Then Exit Sub
        legendRight = chart.Legend.Left + chart.Legend.Width
        legendBottom = chart.Legend.Top + chart.Legend.Height
        If chart.Legend.ShowFill <> 0 Then LineRenderer.FillLegendArea(chart.Legend.Transparency, chart.Legend.Fill, legendLeft, legendRight, chart.Legend.Top, legendBottom, canvas)
        If chart.Legend.ShowFrame <> 0 Then LineRenderer.DrawLegendFrame(chart.Legend.Frame, legendLeft, legendRight, chart.Legend.Top, legendBottom, canvas)
        LegendLayout.LayoutLegendSections(3, chart.Legend, canvas)
        DrawLegendEntries(3, chart, canvas)

    End Sub

    ''' <summary>
    ''' Runs one legend pass over the sections in EntryOrder: 0 group entries, 1 line labels, 2
    ''' extra symbols. RenderParetoChart calls passes 1 and 2 and DrawLegend calls pass 3. EntryId
    ''' restarts at zero on each pass, and group entries use NumParetoBars with BD.Grp1Name.
    ''' </summary>
    Public Sub DrawLegendEntries(ByVal pass As Integer, ByRef chart As BarChartRenderer.BarChartStructure, ByRef canvas As Graphics)
        Dim entry As Integer

        chart.Legend.EntryId = 0
        For entry = 0 To chart.Legend.NumEntryOrder
            Select Case chart.Legend.EntryOrder(entry)
                Case 0
                    BarChartRenderer.DrawLegendGroupEntries(pass, chart.Formtype, chart.BD.NumParetoBars, chart.BarS.FillGroups, chart.BarS.Border.Line, chart.BarS.SymGroups, chart.BD.Grp1Name, chart.Legend, chart.BarS.BarOrDot, canvas)
                Case 1
                    LegendLayout.DrawVerticalLabels(pass, chart.NumLines, chart.Legend, chart.ExtraLines, chart.Line, canvas)
                Case 2
                    LegendLayout.DrawExtraSymbolEntries(pass, chart.Legend, chart.ExtraSymbols, canvas)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Draws one part for every bar: 11 fills, 12 borders, 14 symbols at the cumulative point, 10
    ''' the line through the bar tops, and 13 the cumulative line. Data and percentage labels are
    ''' drawn inside the bar loop whenever their settings are active. Bars are visited in order of
    ''' growing running total, so each stacked segment starts where the previous one ended.
    ''' </summary>
    Private Sub DrawParetoBars(ByVal scatterType As Integer, ByVal chart As BarChartRenderer.BarChartStructure, ByRef canvas As Graphics)
        Dim total As Double
        Dim firstBar, stepBar, lastBar As Integer
        Dim barLeft, barRight, barCenter As Integer
        Dim labelBase, labelTop, pctValue, pctBase, pctTop As Double
        Dim connectMinMax As ChartStructures.XYMinMaxType
        Dim lineGroup As Integer
        Dim cumMinMax As ChartStructures.XYMinMaxType

        ' With no bars, nothing is drawn.
        If chart.PD.N < 1 Then Exit Sub

        Dim barWidth As Integer
        Dim connect(,) As ChartStructures.Connect0Structure
        Dim lastCenter As Integer
        Dim groupCount As Double
        Dim positions() As Double
        Dim prevCumPixel As Integer
        Dim groupScale As Double
        Dim firstGroup, firstItem, firstSub, direction As Integer
        Dim numPerUnit As Double
        Dim cumValue, cumRaw As Double
        Dim cumInRange As Boolean
        Dim prevCum, prevCumRaw, grpPerUnit As Double
        Dim inRange As Boolean
        Dim barValue, prevValue As Double
        Dim k, barStart, barMid, gap, subWidth, grp, barEnd, barPos, center As Integer
        Dim groupNo, groupColor, subgroup, fillColor, cumPixel, valuePixel, subGroupNo, subColor As Integer
        Dim basePixel, topPixel, barBase, cumTopPixel, prevCumTopPixel, valueTopPixel, prevValuePixel As Integer
        Dim labelValue, scaleMax, scaleMin, pctMax, pctMin As Double
        Dim symX, symY As Single
        Dim borderSide As Integer
        Dim pointCount, grp2 As Integer
        Dim meanPoints() As Point
        Dim meanItem, cumCount As Integer
        Dim cumPoints() As Point
        Dim cumItem As Integer

        ' Bar width is the pixel span between the numeric axes, shrunk by GapGroup percent,
        ' divided by the bar count and multiplied by bars per group-axis unit. Example: 600 px
        ' span, GapGroup 20, 5 bars and a group axis from 0.5 to 5.5 give groupScale 1 and width
        ' 600 × 0.8 / 5 = 96. The width is never below 1.
        Dim grpRange As Double = Math.Abs(chart.BarS.XMax - chart.BarS.XMin)
        If grpRange = 0.0# Then
            grpRange = 1.0#
        End If
        groupCount = chart.BD.NumGrp1s
        If groupCount = 0.0# Then
            groupCount = 1.0#
        End If
        groupScale = groupCount / grpRange
        If chart.BD.NumGrp1s > 0 Then
            barWidth = CInt(Math.Abs(chart.Meta.AxisLoc(chart.Meta.LoNum) - chart.Meta.AxisLoc(chart.Meta.HiNum)) * (1.0# - chart.GapGroup / 100.0#) / chart.BD.NumGrp1s * groupScale)
        Else
            barWidth = CInt(Math.Abs(chart.Meta.AxisLoc(chart.Meta.LoNum) - chart.Meta.AxisLoc(chart.Meta.HiNum)) * (1.0# - chart.GapGroup / 100.0#) * groupScale)
        End If
        If barWidth < 1 Then
            barWidth = 1
        End If

        ' grpPerUnit is the pixel distance between the group axes per numeric unit. numPerUnit is
        ' the pixel distance between the numeric axes per group-axis unit. Example: group axes 400
        ' px apart and Y from 0 to 20 give 20 px per unit. A zero range counts as 1.
        Dim numRange As Double = Math.Abs(chart.BarS.YMax - chart.BarS.YMin)
        If numRange <= 0.0# Then
            numRange = 1.0#
        End If
        grpPerUnit = Math.Abs(chart.Meta.AxisLoc(chart.Meta.HiGrp) - chart.Meta.AxisLoc(chart.Meta.LoGrp)) / numRange
        numPerUnit = Math.Abs(chart.Meta.AxisLoc(chart.Meta.HiNum) - chart.Meta.AxisLoc(chart.Meta.LoNum)) / grpRange
        ' positions(k) is the k-th reference value of the group axis measured from the axis
        ' minimum. Example: RefValue 3, minimum 0.5, 120 px per unit and LoNum at 80 give a center
        ' at 380, so a 96 px bar starts at 332.
        ReDim positions(chart.BD.NumGrp1s)
        For k = 1 To chart.BD.NumGrp1s
            positions(k) = chart.Axis(chart.Meta.LoGrp).Ref.RefValue(k) - chart.Axis(chart.Meta.HiGrp).Ref.Minimum
        Next
        ' connect keeps one record per rank (0-based) for the two line parts. Only bars visited in
        ' the loop are marked Loaded.
        ReDim connect(chart.BD.NumGrp1s - 1, chart.BD.NumGrp2s - 1)
        ' direction -1 flips the pixel arithmetic for rotated charts, so bar offsets and values
        ' run the other way.
        If chart.Meta.Rotated Then
            direction = -1
        Else
            direction = 1
        End If
        firstGroup = 1
        firstSub = 1
        firstItem = 1
        barValue = 0.0#
        prevValue = 0.0#
        cumValue = 0.0#
        prevCum = 0.0#
        cumRaw = 0.0#
        prevCumRaw = 0.0#
        lastCenter = 0
        prevCumPixel = 0
        ' Ascending order finds the grand total at Sum(1) and walks the bars from last to first.
        ' Descending finds it at the last Sum and walks forward. total is the denominator for
        ' percentages, and a zero total becomes 1.
        Select Case chart.SortOrder
            Case _SortOrder.Ascending
                total = chart.BD.Sum(1, 0)
                firstBar = chart.BD.NumGrp1s
                lastBar = 1
                stepBar = -1
            Case _SortOrder.Descending
                total = chart.BD.Sum(chart.BD.NumGrp1s, 0)
                firstBar = 1
                lastBar = chart.BD.NumGrp1s
                stepBar = 1
        End Select
        If total = 0.0# Then
            total = 1.0#
        End If

        For grp = firstBar To lastBar Step stepBar
            If chart.Meta.Rotated Then
                barStart = CInt(chart.Meta.AxisLoc(chart.Meta.LoNum) - positions(grp) * numPerUnit - barWidth / 2)
            Else
                barStart = CInt(chart.Meta.AxisLoc(chart.Meta.LoNum) + positions(grp) * numPerUnit - barWidth / 2)
            End If
            barMid = CInt(barStart + barWidth / 2)
            ' NumGrp2s is 1, so subWidth starts equal to barWidth. Example: barWidth 80 with
            ' GapSubgroup 10 gives gap 4 on each side and 80 - 8 = 72 passed to Larger.
            subWidth = CInt(barWidth / chart.BD.NumGrp2s)
            gap = CInt(subWidth * chart.GapSubgroup / 100 / 2)
            subWidth = MathHelper.Larger(subWidth - gap * 2, 1)
            For subgroup = 1 To 1
                ' The previous bar's value and running total are saved before being overwritten.
                ' Stacked segments and their labels use prevCum as their base.
                prevValue = barValue
                prevCum = cumValue
                prevCumRaw = cumRaw
                subGroupNo = chart.BD.iGrp2(grp)
                groupNo = chart.BD.iGroup(grp, 1)
                ' fillColor follows the group, groupColor the rank, and subColor the original
                ' group, each passed through WrapIndex with 100. subColor colors the fills,
                ' borders and symbols.
                fillColor = MathHelper.WrapIndex(groupNo, 100)
                groupColor = MathHelper.WrapIndex(grp, 100)
                subColor = MathHelper.WrapIndex(subGroupNo, 100)
                ' Bars start gap pixels inside their slot. In a rotated chart they start at the
                ' far end of the slot and run back, matching direction -1.
                If chart.Meta.Rotated Then
                    barPos = barStart - gap + barWidth
                Else
                    barPos = barStart + gap
                End If
                ' BarS.Y holds values by position, set by SetBarValues and already transformed by
                ' the numeric axis scale.
                barValue = chart.BarS.Y(grp)
                inRange = barValue >= chart.Axis(chart.Meta.LoNum).Ref.Minimum And barValue <= chart.Axis(chart.Meta.LoNum).Ref.Maximum
                ' In Individual mode the running total is squeezed onto the numeric axis so the
                ' cumulative line ends at its maximum. With Sum 18, total 23 and axis 0..12 it
                ' plots at 18/23 × 12 ≈ 9.39, while cumRaw keeps 18 for percentages. In Cumulative
                ' mode both hold the raw total, and a stacked chart tests its range with it.
                Select Case chart.AxisScale
                    Case _ParetoScale.Individual
                        cumValue = chart.BD.Sum(grp, 0) / total * (chart.Axis(chart.Meta.LoNum).Ref.Maximum - chart.Axis(chart.Meta.LoNum).Ref.Minimum) + chart.Axis(chart.Meta.LoNum).Ref.Minimum
                        cumRaw = chart.BD.Sum(grp, 0)
                    Case _ParetoScale.Cumulative
                        cumValue = chart.BD.Sum(grp, 0)
                        cumRaw = chart.BD.Sum(grp, 0)
                        If chart.BarS.Stack <> 0 Then
                            inRange = cumRaw >= chart.Axis(chart.Meta.LoNum).Ref.Minimum And cumRaw <= chart.Axis(chart.Meta.LoNum).Ref.Maximum
                        End If
                End Select
                ' cumInRange gates the percentage label, so a running total outside the axis gets
                ' no percentage.
                cumInRange = cumValue >= chart.Axis(chart.Meta.LoNum).Ref.Minimum And cumValue <= chart.Axis(chart.Meta.LoNum).Ref.Maximum
                barEnd = barPos + subWidth * direction
                ' A value v maps to AxisLoc(LoGrp) − (v − YMin) × grpPerUnit × direction. Example:
                ' LoGrp at 400, YMin 0, 20 px per unit and v 10 give 200 unrotated, and 600
                ' rotated.
                topPixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (chart.BarS.YMax - chart.BarS.YMin) * grpPerUnit * direction)
                basePixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (chart.BarS.YMin - chart.BarS.YMin) * grpPerUnit * direction)
                valueTopPixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (barValue - chart.BarS.YMin) * grpPerUnit * direction)
                prevValuePixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (prevValue - chart.BarS.YMin) * grpPerUnit * direction)
                cumTopPixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (cumValue - chart.BarS.YMin) * grpPerUnit * direction)
                prevCumTopPixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (prevCum - chart.BarS.YMin) * grpPerUnit * direction)
                center = CInt((barPos + barEnd) / 2)
                valuePixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (barValue - chart.BarS.YMin) * grpPerUnit * direction)
                cumPixel = CInt(chart.Meta.AxisLoc(chart.Meta.LoGrp) - (cumValue - chart.BarS.YMin) * grpPerUnit * direction)
                ' Each record keeps the bar center, Y(3) for the line through the bars and Y(2)
                ' for the cumulative line.
                With connect(grp - 1, subgroup - 1)
                    .Loaded = True
                    ReDim .FillGrp(2)
                    .FillGrp(0) = fillColor
                    .FillGrp(1) = groupColor
                    .FillGrp(2) = subColor
                    ReDim .Y(3)
                    .X = center
                    ' Y(3) is the bar top, except in stacked Cumulative mode, where it is the
                    ' running-total top, so the connecting line follows the stacked segments.
                    If chart.BarS.Stack = 0 Or chart.AxisScale = _ParetoScale.Individual Then
                        .Y(3) = valuePixel
                    Else
                        .Y(3) = cumPixel
                    End If
                    .Y(2) = cumPixel
                End With
                barBase = basePixel
                ' ComputeClusterPositions derives barLeft, barRight and barCenter from the slot
                ' barPos..barEnd, PercentWidth and this part's object order.
                BoxPlotModule.ComputeClusterPositions(barPos, barEnd, 0, chart.NumObjects, chart.ObjOrder(scatterType), chart.BarS.PercentWidth, 0, barLeft, barRight, barCenter)

                ' Stacked Cumulative bars form a staircase. The first bar visited fills from the
                ' base to its value, and each later bar fills from the previous running-total
                ' pixel to its own. Example, descending 10, 8, 5: bar 2 spans 10 to 18 and bar 3
                ' spans 18 to 23.
                If scatterType = 11 AndAlso chart.BarS.ShowFill <> 0 Then
                    Select Case chart.AxisScale
                        Case _ParetoScale.Individual
                            LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, barBase, valuePixel, chart.Meta, canvas)
                        Case _ParetoScale.Cumulative
                            If chart.BarS.Stack = 0 Then
                                LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, barBase, valuePixel, chart.Meta, canvas)
                            Else
                                Select Case chart.SortOrder
                                    Case _SortOrder.Ascending
                                        If grp = chart.BD.NumGrp1s Then
                                            LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, barBase, valuePixel, chart.Meta, canvas)
                                        Else
                                            LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, prevCumPixel, cumPixel, chart.Meta, canvas)
                                        End If
                                    Case _SortOrder.Descending
                                        If grp = 1 Then
                                            LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, barBase, valuePixel, chart.Meta, canvas)
                                        Else
                                            LineRenderer.FillBar(chart.Meta.Rotated, subColor, chart.BarS.FillGroups, barLeft, barRight, prevCumPixel, cumPixel, chart.Meta, canvas)
                                        End If
                                End Select
                            End If
                    End Select
                End If

                ' Value labels show when active and the bar is in range, or always at label
                ' position 2. The number is BarS.Y(groupNo) after the axis transform, and the
                ' decimals come either from the axis range or from the custom count.
                If chart.DataLabel.Active = 1 AndAlso (inRange Or chart.DataLabelPosition = 2) Then
                    With chart.Axis(chart.Meta.LoVert)
                        scaleMax = AxisRangeCalculator.TransformValue(chart.BarS.YMax, .Scale, .LogBaseId)
                        scaleMin = AxisRangeCalculator.TransformValue(chart.BarS.YMin, .Scale, .LogBaseId)
                        labelValue = AxisRangeCalculator.TransformValue(chart.BarS.Y(groupNo), .Scale, .LogBaseId)
                    End With
                    If chart.DataLabelFormat.DecimalsAuto Then
                        LineRenderer.SetAutoDecimals(scaleMin, scaleMax, chart.DataLabelFormat)
                    Else
                        chart.DataLabelFormat.NumDecimals = chart.DataLabelFormat.NumCustomDecimals
                    End If
                    chart.DataLabelFormat.BuildFormatStrings()
                    chart.DataLabel.Text = Format(labelValue, chart.DataLabelFormat.OutNumberFormatString)
                    ' Label anchors follow the drawn shape. A plain bar uses its top over the axis
                    ' minimum. A stacked segment uses its running total over the previous running
                    ' total, with the axis minimum for the first bar.
                    Select Case chart.AxisScale
                        Case _ParetoScale.Individual
                            labelTop = barValue
                            labelBase = chart.BarS.YMin
                        Case _ParetoScale.Cumulative
                            If chart.BarS.Stack = 0 Then
                                labelTop = barValue
                                labelBase = chart.BarS.YMin
                            Else
                                labelTop = cumValue
                                Select Case chart.SortOrder
                                    Case _SortOrder.Ascending
                                        If grp = chart.BD.NumGrp1s Then
                                            labelBase = chart.BarS.YMin
                                        Else
                                            labelBase = prevCum
                                        End If
                                    Case _SortOrder.Descending
                                        If grp = 1 Then
                                            labelBase = chart.BarS.YMin
                                        Else
                                            labelBase = prevCum
                                        End If
                                End Select
                            End If
                    End Select
                    LineRenderer.DrawBarLabel(chart.Formtype, labelTop, chart.BarS.YMin, labelBase, chart.Meta.Rotated, chart.DataLabel, CType(chart.DataLabelPosition, _LabelPosition), center, chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.LoHort), canvas)
                End If

                ' Percentage labels show the running total as a fraction of the grand total: 18 of
                ' 23 gives 0.7826 before formatting. The axis limits are divided by total too, so
                ' automatic decimals suit the fraction range, and the label is always placed
                ' outside.
                If chart.DataLabelPct.Active = 1 Then
                    If cumInRange Then
                        With chart.Axis(chart.Meta.LoVert)
                            pctMax = AxisRangeCalculator.TransformValue(chart.BarS.YMax, .Scale, .LogBaseId)
                            pctMin = AxisRangeCalculator.TransformValue(chart.BarS.YMin, .Scale, .LogBaseId)
                        End With
                        Select Case chart.AxisScale
                            Case _ParetoScale.Individual
                                pctValue = cumRaw / total
                                pctTop = cumValue
                                pctBase = chart.BarS.YMin
                            Case _ParetoScale.Cumulative
                                pctValue = cumValue / total
                                If chart.BarS.Stack = 0 Then
                                    pctTop = cumValue
                                    pctBase = chart.BarS.YMin
                                Else
                                    pctTop = cumValue
                                    pctBase = prevCum
                                End If
                        End Select
                        pctMax /= total
                        pctMin /= total
                        If chart.DataLabelFormatPct.DecimalsAuto Then
                            LineRenderer.SetAutoDecimals(pctMin, pctMax, chart.DataLabelFormatPct)
                        Else
                            chart.DataLabelFormatPct.NumDecimals = chart.DataLabelFormatPct.NumCustomDecimals
                        End If
                        chart.DataLabelFormatPct.BuildFormatStrings()
                        chart.DataLabelPct.Text = Format(pctValue, chart.DataLabelFormatPct.OutNumberFormatString)
                        LineRenderer.DrawBarLabel(chart.Formtype, pctTop, chart.BarS.YMin, pctBase, chart.Meta.Rotated, chart.DataLabelPct, _LabelPosition.Outside, center, chart.Axis(chart.Meta.LoVert), chart.Axis(chart.Meta.LoHort), canvas)
                    End If
                End If

                ' Symbols mark the running-total point at the bar center, which is the same point
                ' the cumulative line passes through.
                If scatterType = 14 AndAlso chart.BarS.ShowSymbol <> 0 Then
                    symX = barCenter
                    symY = cumPixel
                    LineRenderer.DrawSymbol(subColor, chart.BarS.SymGroups, chart.BarS.FillGroups, symX, symY, chart.Meta, canvas)
                End If

                If scatterType = 12 AndAlso chart.BarS.ShowBorder <> 0 Then
                    ' borderSide is 2 or 3, depending on whether the value pixel lies past the
                    ' base pixel and on rotation, so bars pointing either way get a consistent
                    ' border.
                    If chart.Meta.Rotated Then
                        If valuePixel > barBase Then
                            borderSide = 2
                        Else
                            borderSide = 3
                        End If
                    ElseIf valuePixel > barBase Then
                        borderSide = 3
                    Else
                        borderSide = 2
                    End If
                    Select Case chart.AxisScale
                        Case _ParetoScale.Individual
                            LineRenderer.DrawBarBorder(chart.Meta.Rotated, subColor, barLeft, barRight, barBase, valuePixel, borderSide, chart.BarS.Border.Line, chart.BarS.FillGroups, chart.Meta, canvas)
                        Case _ParetoScale.Cumulative
                            If chart.BarS.Stack = 0 Then
                                LineRenderer.DrawBarBorder(chart.Meta.Rotated, subColor, barLeft, barRight, barBase, valuePixel, borderSide, chart.BarS.Border.Line, chart.BarS.FillGroups, chart.Meta, canvas)
                            Else
                                Select Case chart.SortOrder
                                    Case _SortOrder.Ascending
                                        If grp = chart.BD.NumGrp1s Then
                                            LineRenderer.DrawBarBorder(chart.Meta.Rotated, subColor, barLeft, barRight, barBase, valuePixel, borderSide, chart.BarS.Border.Line, chart.BarS.FillGroups, chart.Meta, canvas)
                                        Else
                                            LineRenderer.DrawRectangleOutline(chart.Meta.Rotated, subColor, chart.BarS.Border.Line, barLeft, barRight, prevCumPixel, cumPixel, chart.Meta, canvas)
                                        End If
                                    Case _SortOrder.Descending
                                        If grp = 1 Then
                                            LineRenderer.DrawBarBorder(chart.Meta.Rotated, subColor, barLeft, barRight, barBase, valuePixel, borderSide, chart.BarS.Border.Line, chart.BarS.FillGroups, chart.Meta, canvas)
                                        Else
                                            LineRenderer.DrawRectangleOutline(chart.Meta.Rotated, subColor, chart.BarS.Border.Line, barLeft, barRight, prevCumPixel, cumPixel, chart.Meta, canvas)
                                        End If
                                End Select
                            End If
                    End Select
                End If
                ' prevCumPixel carries this bar's running-total pixel to the next bar, where it
                ' serves as the base of the stacked segment.
                lastCenter = barCenter
                prevCumPixel = cumPixel
            Next subgroup
        Next grp

        ' The connecting line joins the Y(3) points of loaded records in rank order. lineGroup is
        ' 1 for a single factor, otherwise the original-group color of the last loaded record.
        ' pointCount is the last used index, so at least two points are needed to draw.
        If scatterType = 10 AndAlso chart.BarS.ShowConnectBetweenMeans <> 0 Then
            For grp2 = 1 To chart.BD.NumGrp2s
                ReDim meanPoints(chart.BD.NumGrp1s - 1)
                pointCount = -1
                For meanItem = 1 To chart.BD.NumGrp1s
                    With connect(meanItem - 1, grp2 - 1)
                        If .Loaded Then
                            If chart.NumFactors = 1 Then
                                lineGroup = 1
                            Else
                                lineGroup = .FillGrp(2)
                            End If
                            pointCount += 1
                            AxisGeometry.SetPoint(meanPoints(pointCount), chart.Meta.Rotated, .X, .Y(3), connectMinMax)
                        End If
                    End With
                Next meanItem
                If pointCount > 0 Then
                    ReDim Preserve meanPoints(pointCount)
                    LineRenderer.DrawConnectLine(0, lineGroup, chart.BarS.ConnectBetweenMeans.Line, chart.BarS.FillGroups, pointCount, meanPoints, connectMinMax, chart.Meta, canvas)
                End If
            Next grp2
        End If

        ' The cumulative line joins the Y(2) points in the same way, using the CumLine format. A
        ' single bar draws no line.
        If scatterType = 13 AndAlso chart.BarS.ShowLine <> 0 Then
            ReDim cumPoints(chart.BD.NumGrp1s - 1)
            cumCount = -1
            For cumItem = 1 To chart.BD.NumGrp1s
                With connect(cumItem - 1, 0)
                    If .Loaded Then
                        cumCount += 1
                        AxisGeometry.SetPoint(cumPoints(cumCount), chart.Meta.Rotated, .X, .Y(2), cumMinMax)
                    End If
                End With
            Next cumItem
            If cumCount > 0 Then
                ReDim Preserve cumPoints(cumCount)
                LineRenderer.DrawPolyline(0, LineRenderer.GetLineFormat(chart.CumLine.Line), cumCount, cumPoints, cumMinMax, chart.Meta, canvas)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts a bar style back to defaults: inactive, full width, drawn as bars, border, fill, symbol
    ''' and line shown, and unstacked. The border is black, the line blue, fills are yellow by group
    ''' and symbols red by group.
    ''' </summary>
    Public Sub ResetBarDefaults(ByVal item As Integer, ByRef bar As BoxPlotModule.BarStructure)

        bar.Active = 0
        bar.PercentWidth = 100
        bar.BarOrDot = _BarOrDot.Bar
        bar.ShowBorder = 1
        bar.ShowFill = 1
        bar.ShowBorder = 1
        bar.ShowSymbol = 1
        bar.ShowLine = 1
        bar.Stack = 0
        LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, bar.Border)
        LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Blue, bar.Line)
        If item = 1 Then
            bar.FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
        Else
            bar.FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
        End If
        bar.SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Group, 0, Color.Red, 100.0F, 0, 140, 80)

    End Sub

    ''' <summary>
    ''' Rescales the bar values, running totals and maxima by one factor. The ranges are worked out
    ''' on a clone of the numeric axis, so the axis passed in keeps its settings.
    ''' </summary>
    Private Sub RescaleYValues(ByVal count As Integer, ByVal numGroups As Integer, ByRef minValue As Double, ByRef maxValue As Double, ByRef peakValue As Double, ByRef sums As Double(,), ByRef axis As ChartStructures.AxisParmsType, ByRef points As ChartStructures.PlotArrayType(), ByVal stack As Integer, ByVal scale As _ParetoScale)
        Dim scaledSums As Double(,)
        Dim work As ChartStructures.AxisParmsType
        Dim niceMax, axisMax, factor As Double
        Dim point As Integer

        work = CType(axis.Clone, ChartStructures.AxisParmsType)
        work.Ref.DataMax = maxValue
        work.Ref.DataMin = minValue
        AxisRangeCalculator.SetAxisRange(work, work, minValue, maxValue)
        ChartHelpers.ComputeAxisScale(work)
        axisMax = work.Ref.Maximum
        niceMax = work.Ref.DataMaxNice
        ' factor is the axis maximum over DataMaxNice, both as set by ComputeAxisScale on the
        ' clone. Example: 25 over 20 gives 1.25, so a bar of 8 becomes 10 and a running total of
        ' 23 becomes 28.75.
        factor = axisMax / niceMax
        ReDim scaledSums(numGroups, 0)
        ' Only points with non-negative Y are scaled. The new sums array gets entries only for
        ' their ranks, and every other entry stays zero.
        For point = 1 To count
            With points(point)
                If .Y >= 0 Then
                    .Y *= factor
                    scaledSums(.Grp1, 0) = sums(.Grp1, 0) * factor
                End If
            End With
        Next point
        ' The caller's sums array is replaced by the scaled one, and peakValue is scaled with it.
        sums = scaledSums
        peakValue *= factor
        ' maxValue becomes the scaled peak in Individual mode, or the larger end of the scaled
        ' running totals in Cumulative mode.
        Select Case scale
            Case _ParetoScale.Individual
                maxValue = peakValue
            Case _ParetoScale.Cumulative
                maxValue = MathHelper.Larger(sums(numGroups, 0), sums(1, 0))
        End Select

    End Sub

    ''' <summary>
    ''' Copies the counts and the final numeric and group axis limits into BarS. It then fills
    ''' BarS.Y with the bars' values after the numeric axis transform, in the order from
    ''' SortIndices2.
    ''' </summary>
    Private Sub SetBarValues(ByRef chart As BarChartRenderer.BarChartStructure, ByVal points As ChartStructures.PlotArrayType())
        Dim k As Integer
        Dim order As Integer()

        chart.BarS.N = chart.PD.N
        chart.BarS.NumGroups = chart.PD.NumGroups
        chart.BarS.YMin = chart.Axis(chart.Meta.LoNum).Ref.Minimum
        chart.BarS.YMax = chart.Axis(chart.Meta.LoNum).Ref.Maximum
        chart.BarS.XMin = chart.Axis(chart.Meta.LoGrp).Ref.Minimum
        chart.BarS.XMax = chart.Axis(chart.Meta.LoGrp).Ref.Maximum
        chart.BarS.NumGroupsActive = chart.BarS.NumGroups
        ' frq and order are indexed 1..N like the bars, and slot 0 is not used.
        Dim frq(chart.PD.N) As Double
        ReDim order(chart.PD.N)
        For k = 1 To chart.PD.N
            frq(k) = AxisRangeCalculator.TransformValue(points(k).Y, chart.Axis(chart.Meta.LoNum).Scale, chart.Axis(chart.Meta.LoNum).LogBaseId)
        Next
        RankUtilities.SortIndices2(chart.PD.N, frq, order)
        chart.BarS.Y = New Double(chart.BarS.N) {}

        ' For ascending order the sorted sequence is read forward. For any other order it is read
        ' backward, so position 1 gets the last entry of order.
        If chart.SortOrder = _SortOrder.Ascending Then
            For k = 1 To chart.PD.N
                chart.BarS.Y(k) = frq(order(k))
            Next k
        Else
            Dim position As Integer
            position = 0
            For k = chart.PD.N To 1 Step -1
                position += 1
                chart.BarS.Y(position) = frq(order(k))
            Next k
        End If

    End Sub
End Module
End Namespace
