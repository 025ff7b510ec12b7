' Builds a standard control chart into a metafile: it prepares four linked axes, filters the input
' lines into a local copy, sizes the axes to the data, lays out labels, legend and margins, and
' draws each chart element. The four axes work as pairs. Axes 2 and 3 share the X range and
' mapping, and axes 0 and 1 share the Y range and mapping. Data flows from plotIn.LineData through
' axis validation into plotData, whose kept points set the extents, the legend visibility and what
' DrawPlotLines receives. The worker is checked between stages, and a pending cancellation ends
' the build early.
Imports System.ComponentModel
Imports BRAVATRO

Namespace Charting
Partial Module AxisLayoutModule
    'STANDARD CONTROL CHART
    Friend Sub BuildPlot(ByRef plotIn As QCPlotInType, ByRef plot As QCPlotType, ByRef worker As BackgroundWorker, Optional ByRef labelIndex As Integer = 0)
        'PURPOSE: To display data for a Standard control chart.
        'VARIABLES:
        Dim lineIndex As LineLabelKind, groupIndex As Integer, pointIndex As Integer
        ' pointCount totals the kept points over every line and becomes plot.PD.N. anyInBounds
        ' records whether any in-bounds value widened the extents; if none did, the mean-line
        ' extents are used instead.
        Dim pointCount As Integer, anyInBounds As Boolean, showLegendLines As Boolean
        Dim showLine As Boolean, showSymbols As Boolean, separateAxes As Boolean
        Dim xScale As Integer, yScale As Integer, limit As Double
        Dim xMinPlot As Double, xMaxPlot As Double, yMinPlot As Double, yMaxPlot As Double
        ' These extents collect values from visible lines that pass bounds checks. The mean
        ' extents on the next line collect every non-sentinel mean-line value, whether or not it
        ' is in bounds.
        Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double
        Dim meanXMax As Double, meanXMin As Double, meanYMax As Double, meanYMin As Double
        Dim xValue As Double, yValue As Double, upperValue As Double, lowerValue As Double
        ' Each flag is set by ValidateAxisValue along with its matching value. Together with
        ' separateAxes, the flags decide the InBounds flags stored on each kept point.
        Dim xOk As Boolean, yOk As Boolean, upperOk As Boolean, lowerOk As Boolean
        Dim fillX1 As Integer, fillX2 As Integer, fillY1 As Integer, fillY2 As Integer
        Dim xTicks As Boolean, yTicks As Boolean, xGrid As Boolean, yGrid As Boolean
        Dim lineNo As Integer, groupNo As Integer, orderIndex As Integer, orderItem As Integer
        Dim rawLine As LineLabelKind, bandLine As LineLabelKind
        Dim commentIndex As Integer, commentNo As Integer, restoreIndex As Integer
        ' plotData is a local copy of the input lines that holds only the points whose X value
        ' survives validation. It has one group per active line and is indexed by line kind.
        Dim plotData() As QCPlotLineDataType
        ' SetDefaults runs first so that nothing from an earlier build carries into this one. The
        ' orientation must be set before any layout uses Meta.
        Call plot.SetDefaults()
        Call plot.Meta.SetOrientation(plot.PD.Orientation)
        ' This value is overwritten with 1 for each active line inside the collection loop, so it
        ' only matters when no line is active.
        plot.PD.NumGroups = plotIn.SPL.NumGroups
        ' A non-zero text length deletes any old file of that name, so the metafile created below
        ' starts empty.
        If FileHelpers.TextLength(plotIn.SPL.MetaFileName) Then
            Call FileHelpers.DeleteFile(plotIn.SPL.MetaFileName)
        End If
        plot.MFName = plotIn.SPL.MetaFileName
        Using bmp As System.Drawing.Imaging.Metafile = AxisRangeCalculator.CreateMetafile(plot.MFName)
            ' If the metafile cannot be created, the build stops before any label text is built,
            ' so there is nothing to restore.
            If IsNothing(bmp) Then Exit Sub
            Using Grf As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                Grf.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The report setting holds a number that is cast directly to a GDI+
                ' TextRenderingHint value.
                Grf.TextRenderingHint = CType(ReportSettings.TextRenderingMode, System.Drawing.Text.TextRenderingHint)
                ' Both X axes take the plot's XDisplayIndexes flag, which later decides whether
                ' MeasureRefLabels runs for them.
                plot.Axis(2).DisplayIndexes = plot.XDisplayIndexes
                plot.Axis(3).DisplayIndexes = plot.XDisplayIndexes
                ' Each X axis is linked to a Y axis, 2 with 0 and 3 with 1, before InitAxis runs
                ' on all four axes.
                Call AxisRangeCalculator.LinkAxes(plot.Axis(2), plot.Axis(0))
                Call AxisRangeCalculator.LinkAxes(plot.Axis(3), plot.Axis(1))
                Call ChartAxisHelpers.InitAxis(2, plot.Axis(2))
                Call ChartAxisHelpers.InitAxis(3, plot.Axis(3))
                Call ChartAxisHelpers.InitAxis(0, plot.Axis(0))
                Call ChartAxisHelpers.InitAxis(1, plot.Axis(1))
                ' plotData has one slot per line kind, from 0 to MaxDataIndex. Slots for inactive
                ' lines keep zero groups and no points.
                ReDim plotData(plot.MaxDataIndex)
                pointCount = 0
                ' X values are validated with axis 2's scale, but with axis 3's MinPlot and
                ' MaxPlot bounds. Y, Upper and Lower values all use axis 0.
                xScale = plot.Axis(2).Scale : yScale = plot.Axis(0).Scale
                xMinPlot = plot.Axis(3).Ref.MinPlot : yMinPlot = plot.Axis(0).Ref.MinPlot
                xMaxPlot = plot.Axis(3).Ref.MaxPlot : yMaxPlot = plot.Axis(0).Ref.MaxPlot
                ' ±1.7E+308 acts both as the "no data" marker and as the starting value, so the
                ' first real value always replaces it.
                meanXMax = -1.7E+308 : meanYMax = -1.7E+308
                meanXMin = 1.7E+308 : meanYMin = 1.7E+308
                xMin = 1.7E+308
                xMax = -1.7E+308
                yMin = 1.7E+308
                yMax = -1.7E+308
                anyInBounds = False
                ' When the axes are separate, every non-sentinel value counts as in bounds
                ' regardless of its ok flag. Later, RescaleLineData remaps the kept data.
                separateAxes = (plotIn.SPL.GraphicsInitType <> Enums._GraphicsInitType.SameAxis)
                '1.COMPUTE MIN/MAX FOR X,Y AND UPPER/LOWER.
                For lineIndex = 0 To plot.MaxDataIndex
                    If plot.ActiveLines.Contains(lineIndex) Then
                        Select Case lineIndex
                            ' Raw data never draws a line. The mean line draws a line if either
                            ' its line or its shade is active. Other lines never show symbols.
                            ' Only visible lines contribute to the extents below.
                            Case LineLabelKind.RawData : showLine = False : showSymbols = (plot.ShowRawDataSymbols = Enums._YesNo.Yes)
                            Case LineLabelKind.Mean
                                showLine = (plot.PlotLines(lineIndex).PlotLine.Active <> 0) Or (plot.PlotLines(lineIndex).PlotLineShade.Active <> Enums._YesNo.No)
                                showSymbols = (plot.ShowMeanSymbols = Enums._YesNo.Yes)
                            Case Else
                                showLine = (plot.PlotLines(lineIndex).PlotLine.Active <> 0) Or (plot.PlotLines(lineIndex).PlotLineShade.Active <> Enums._YesNo.No)
                                showSymbols = False
                        End Select
                        ' Each active line is collapsed to one group. Groups is sized 0..1, and
                        ' only group 1 is filled.
                        plot.PD.NumGroups = 1
                        plotData(lineIndex).NumGroups = plot.PD.NumGroups
                        ReDim Preserve plotData(lineIndex).Groups(plot.PD.NumGroups)
                        For groupIndex = 1 To plot.PD.NumGroups
                            If showLine Or showSymbols Then
                                limit = plotIn.LineData(lineIndex).Groups(groupIndex).XMinMax.Max
                                ' The input's precomputed group maximum X, maximum Y and minimum Y
                                ' feed the extents whether or not their points pass validation.
                                ' The minimum X comes only from kept points.
                                If limit <> -1.7E+308 Then
                                    xMax = MathHelper.Larger(xMax, limit)
                                End If
                                limit = plotIn.LineData(lineIndex).Groups(groupIndex).YMinMax.Max
                                If limit <> -1.7E+308 Then
                                    yMax = MathHelper.Larger(yMax, limit)
                                End If
                                limit = plotIn.LineData(lineIndex).Groups(groupIndex).YMinMax.Min
                                If limit <> -1.7E+308 Then
                                    yMin = MathHelper.MinValue(yMin, limit)
                                End If
                            End If
                            ' XYData is sized to the input count first and trimmed to the kept
                            ' count after the loop.
                            ReDim Preserve plotData(lineIndex).Groups(groupIndex).XYData(plotIn.LineData(lineIndex).Groups(groupIndex).NumDataPoints)
                            For pointIndex = 1 To plotIn.LineData(lineIndex).Groups(groupIndex).NumDataPoints
                                With plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex)
                                    ' Each coordinate is checked against its axis's scale and plot
                                    ' bounds. The result is a usable value plus a flag saying
                                    ' whether it lies inside those bounds.
                                    Call ChartHelpers.ValidateAxisValue(.X, xScale, xMinPlot, xMaxPlot, xValue, xOk)
                                    Call ChartHelpers.ValidateAxisValue(.Y, yScale, yMinPlot, yMaxPlot, yValue, yOk)
                                    Call ChartHelpers.ValidateAxisValue(.Upper, yScale, yMinPlot, yMaxPlot, upperValue, upperOk)
                                    Call ChartHelpers.ValidateAxisValue(.Lower, yScale, yMinPlot, yMaxPlot, lowerValue, lowerOk)
                                End With
                                ' A point whose X validates to the sentinel is dropped entirely.
                                ' The kept points are packed together. For example, if inputs 1, 2
                                ' and 3 arrive and input 2 is dropped, outputs 1 and 2 hold inputs
                                ' 1 and 3.
                                If xValue <> -1.7E+308 Then
                                    pointCount = pointCount + 1
                                    With plotData(lineIndex).Groups(groupIndex)
                                        .NumDataPoints = .NumDataPoints + 1
                                    End With
                                    With plotData(lineIndex).Groups(groupIndex).XYData(plotData(lineIndex).Groups(groupIndex).NumDataPoints)
                                        .X = xValue
                                        .Y = yValue
                                        .Lower = lowerValue
                                        .Upper = upperValue
                                        .RowLabel = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).RowLabel
                                        .DataLabel = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).DataLabel
                                        .DataPointLabel = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).DataPointLabel
                                        .XYOutofControl = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).XYOutofControl
                                        .LowerOutofControl = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).LowerOutofControl
                                        .UpperOutofControl = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).UpperOutofControl
                                        .RunsValue = plotIn.LineData(lineIndex).Groups(groupIndex).XYData(pointIndex).RunsValue
                                        ' Each InBounds flag is set only when its value is real.
                                        ' Otherwise it keeps False from the freshly sized array,
                                        ' so that component never widens the extents.
                                        If yValue <> -1.7E+308 Then
                                            .XYInBounds = (xOk And yOk) Or separateAxes
                                        End If
                                        If lowerValue <> -1.7E+308 Then
                                            .LowerInBounds = (xOk And lowerOk) Or separateAxes
                                        End If
                                        If upperValue <> -1.7E+308 Then
                                            .UpperInBounds = (xOk And upperOk) Or separateAxes
                                        End If
                                        If showLine Or showSymbols Then
                                            ' Each in-bounds component widens the extents with the
                                            ' shared X value and its own Y value. For example,
                                            ' with shared axes, take a point with xOk and lowerOk
                                            ' true but yOk and upperOk false. Only Lower is in
                                            ' bounds, so the extents grow by X and Lower only.
                                            If .XYInBounds Then
                                                anyInBounds = True
                                                If xValue > xMax Then
                                                    xMax = xValue
                                                End If
                                                If xValue < xMin Then
                                                    xMin = xValue
                                                End If
                                                If yValue > yMax Then
                                                    yMax = yValue
                                                End If
                                                If yValue < yMin Then
                                                    yMin = yValue
                                                End If
                                            End If
                                            If .UpperInBounds Then
                                                anyInBounds = True
                                                If xValue > xMax Then
                                                    xMax = xValue
                                                End If
                                                If xValue < xMin Then
                                                    xMin = xValue
                                                End If
                                                If upperValue > yMax Then
                                                    yMax = upperValue
                                                End If
                                                If upperValue < yMin Then
                                                    yMin = upperValue
                                                End If
                                            End If
                                            If .LowerInBounds Then
                                                anyInBounds = True
                                                If xValue > xMax Then
                                                    xMax = xValue
                                                End If
                                                If xValue < xMin Then
                                                    xMin = xValue
                                                End If
                                                If lowerValue > yMax Then
                                                    yMax = lowerValue
                                                End If
                                                If lowerValue < yMin Then
                                                    yMin = lowerValue
                                                End If
                                            End If
                                        End If
                                        ' The mean line's extents ignore bounds and visibility and
                                        ' skip only sentinel values. They become the fallback
                                        ' range when no visible value was in bounds.
                                        If lineIndex = LineLabelKind.Mean Then
                                            If (xValue <> -1.7E+308) And xValue > meanXMax Then
                                                meanXMax = xValue
                                            End If
                                            If (xValue <> -1.7E+308) And xValue < meanXMin Then
                                                meanXMin = xValue
                                            End If
                                            If (yValue <> -1.7E+308) And yValue > meanYMax Then
                                                meanYMax = yValue
                                            End If
                                            If (yValue <> -1.7E+308) And yValue < meanYMin Then
                                                meanYMin = yValue
                                            End If
                                            If (lowerValue <> -1.7E+308) And lowerValue > meanYMax Then
                                                meanYMax = lowerValue
                                            End If
                                            If (lowerValue <> -1.7E+308) And lowerValue < meanYMin Then
                                                meanYMin = lowerValue
                                            End If
                                            If (upperValue <> -1.7E+308) And upperValue > meanYMax Then
                                                meanYMax = upperValue
                                            End If
                                            If (upperValue <> -1.7E+308) And upperValue < meanYMin Then
                                                meanYMin = upperValue
                                            End If
                                        End If
                                    End With
                                End If
                            Next pointIndex
                            ' The XYData array is trimmed to the kept count so that later loops
                            ' over NumDataPoints see no empty slots.
                            ReDim Preserve plotData(lineIndex).Groups(groupIndex).XYData(plotData(lineIndex).Groups(groupIndex).NumDataPoints)
                        Next groupIndex
                    End If
                Next lineIndex
                ' If no visible value was in bounds, the mean-line extents are used. If the mean
                ' line had no values either, the extents stay at ±1.7E+308 when they are passed to
                ' SetAxisRange.
                If anyInBounds = False Then
                    xMin = meanXMin : xMax = meanXMax
                    yMin = meanYMin : yMax = meanYMax
                End If
                ' Both axes of each pair get identical data limits, so paired axes always span the
                ' same range.
                plot.Axis(2).Ref.DataMax = xMax
                plot.Axis(2).Ref.DataMin = xMin
                plot.Axis(3).Ref.DataMax = xMax
                plot.Axis(3).Ref.DataMin = xMin
                plot.Axis(0).Ref.DataMax = yMax
                plot.Axis(0).Ref.DataMin = yMin
                plot.Axis(1).Ref.DataMax = yMax
                plot.Axis(1).Ref.DataMin = yMin
                ' An exit here, or at any later cancellation check, leaves the Using blocks, which
                ' disposes the Graphics object and the metafile.
                If worker.CancellationPending Then Exit Sub
                Call SyncAxisVisibility(plot)
                ' PD.N counts kept points over all lines, including lines that are hidden.
                plot.PD.N = pointCount
                plot.PD.LogScale(plot.PD.iX) = plot.Axis(2).Scale
                plot.PD.LogScale(plot.PD.iY) = plot.Axis(0).Scale
                ' SetAxisRange is called with a pair of axes and the shared extents, and it works
                ' out the axis range for both.
                Call AxisRangeCalculator.SetAxisRange(plot.Axis(2), plot.Axis(3), xMin, xMax)
                Call AxisRangeCalculator.SetAxisRange(plot.Axis(0), plot.Axis(1), yMin, yMax)
                '8.FILL AXIS TEXT PARAMETERS FROM SPLASH TEXT PARAMETERS.
                Call ChartHelpers.BuildLabelText(plot.Axis(2).Label, plotIn.SPL)
                ' Every axis label, title, comment and legend label takes its text from the SPL
                ' settings. The same set is cleared again after drawing.
                Call ChartHelpers.BuildLabelText(plot.Axis(3).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Axis(0).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Axis(1).Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(2), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(2), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(3), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(3), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(0), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(0), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title1(1), plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Labs.Title2(1), plotIn.SPL)
                For commentIndex = 1 To plot.Labs.NumComments
                    Call ChartHelpers.BuildLabelText(plot.Labs.Comments(commentIndex), plotIn.SPL)
                Next commentIndex
                Call ChartHelpers.BuildLabelText(plot.Legend.Label, plotIn.SPL)
                Call ChartHelpers.BuildLabelText(plot.Legend.Label2, plotIn.SPL)
                If worker.CancellationPending Then Exit Sub
                '9.FILL TICK POSITION AND AXIS LINE POSITION ARRAYS.
                Call ChartHelpers.ComputeAxisScale(plot.Axis(0))
                Call ChartHelpers.ComputeAxisScale(plot.Axis(1))
                Call ChartHelpers.ComputeAxisScale(plot.Axis(2))
                Call ChartHelpers.ComputeAxisScale(plot.Axis(3))
                ' Meta's X and Y limits come from axes 2 and 0 after ComputeAxisScale. They feed
                ' the slope and intercept calculation further down.
                plot.Meta.Max(plot.Meta.iX) = plot.Axis(2).Ref.Maximum
                plot.Meta.Min(plot.Meta.iX) = plot.Axis(2).Ref.Minimum
                plot.Meta.Max(plot.Meta.iY) = plot.Axis(0).Ref.Maximum
                plot.Meta.Min(plot.Meta.iY) = plot.Axis(0).Ref.Minimum
                ' On separate axes, the kept line data is rescaled after the axis limits are final
                ' and before any labels are measured against them.
                If separateAxes Then Call RescaleLineData(plot, plotData)
                Call LineRenderer.InitAxisLabels(plot.Axis, plotIn.SPL.Labels)
                ' Line value labels are formatted with the Y variable's data type from SPL.
                plot.LineValLabs.Format.VarDataType = plotIn.SPL.Labels.YVarDataType
                '11.WRITE AXIS LABELS AND TICK LABELS.
                Call LineRenderer.LayoutTickLabels(plot.Axis(0), Grf, 0)
                Call LineRenderer.LayoutTickLabels(plot.Axis(1), Grf, 0)
                Call LineRenderer.LayoutTickLabels(plot.Axis(3), Grf, 0)
                Call LineRenderer.LayoutTickLabels(plot.Axis(2), Grf, 0)
                If plot.XDisplayIndexes Then
                    Call MeasureRefLabels(plot.Axis(3), plotData(1), Grf, labelIndex)
                    Call MeasureRefLabels(plot.Axis(2), plotData(1), Grf, labelIndex)
                End If
                ' The stage text is attached to the first stage grid line before the extra lines
                ' are set up.
                plot.GridLineStage(0).Txt = plotIn.StageString
                '14.SHOW EXTRA LINES AND BACKGROUND FILL.
                Call AxisRangeCalculator.InitExtraLines(plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.GridLine1(0), plot.GridLine2(0), plot.GridLineStage(0), plot.GridLine1(1), plot.GridLine2(1))
                'SHOW LEGEND IF THE LINE TYPES ARE PRESENT.
                If plot.ActiveLines.Contains(1) Then
                    If plot.ShowMeanSymbols Then
                        plot.Legend.GLab(1).ShowGroup = (plotData(1).Groups(1).NumDataPoints > 0)
                    Else
                        plot.Legend.GLab(1).ShowGroup = False
                    End If
                    plot.Legend.GLab(2).ShowGroup = plot.Legend.GLab(1).ShowGroup
                End If
                If plot.ActiveLines.Contains(0) Then
                    If plot.ShowRawDataSymbols Then
                        plot.Legend.GLab(3).ShowGroup = (plotData(0).Groups(1).NumDataPoints > 0)
                    Else
                        plot.Legend.GLab(3).ShowGroup = False
                    End If
                End If
                ' showLegendLines becomes True only if some line with an active line style kept
                ' points and its legend entry is set to show.
                showLegendLines = False
                For lineNo = 1 To plot.MaxDataIndex
                    If plot.ActiveLines.Contains(lineNo) And plot.PlotLines(lineNo).PlotLine.Active Then
                        For groupNo = 1 To plotData(lineNo).NumGroups
                            ' A non-zero point count in any group makes the entry visible. Active
                            ' lines have exactly one group, so only that group decides.
                            If plotData(lineNo).Groups(groupNo).NumDataPoints Then
                                plot.Legend.TLab(lineNo).ShowGroup = True
                                If plot.Legend.TLab(lineNo).Show Then showLegendLines = True
                                Exit For
                            Else
                                plot.Legend.TLab(lineNo).ShowGroup = False
                            End If
                        Next groupNo
                    Else
                        plot.Legend.TLab(lineNo).ShowGroup = False
                    End If
                Next lineNo
                ' Legend visibility must be final before the two layout passes below measure the
                ' legend entries.
                Call LegendLayout.UpdateLegendVisibility(plot.PD.NumGroups, showLegendLines, plot.Legend)
                '15.WRITE LEGEND, LABELS, MEANING OF LABELS, AND FOOTNOTE.
                Call LegendLayout.LayoutLegendSections(1, plot.Legend, Grf)
                Call DrawLegendEntries(1, plot, Grf)
                ' The ReDim has no Preserve, so entries from pass 1 are discarded and pass 2
                ' starts with NumEntries plus 10 empty slots.
                ReDim plot.Legend.Entry(plot.Legend.NumEntries + 10)
                Call DrawLegendEntries(2, plot, Grf)
                ' The legend is arranged within the data width and height after both entry passes
                ' have run.
                Call LegendLayout.ArrangeLegend(plot.PD.DataWidth, plot.PD.DataHeight, plot.Legend)                   '16.FIND TICK FLAGS AND 1ST TICKS.
                If worker.CancellationPending Then Exit Sub
                ' Value labels and margins are placed before any fill, because the fill rectangles
                ' read Meta.RightEdge, Meta.Bottom and AxisLoc as set here.
                Call LabelLineValues(plot, plotData, Grf)
                Call ArrangePlotMargins(plot, Grf)
                ' The background fill and frame cover the whole area from 0 to RightEdge and from
                ' 0 to Bottom.
                If plot.PD.ShowBackgroundFill Then
                    Call LineRenderer.FillLegendArea(plot.PD.BackgroundTransparency, plot.PD.BackgroundFill, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, Grf)
                End If
                If plot.PD.ShowBackgroundFrame Then
                    Call LineRenderer.DrawLegendFrame(plot.PD.BackgroundFrame, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, Grf)
                End If
                ' The interior fill extends each axis location outward by iExtend. On the Y edges,
                ' AxisLoc(2) pairs with iExtend(3) and AxisLoc(3) pairs with iExtend(2).
                fillX1 = plot.Meta.AxisLoc(0) - plot.Meta.iExtend(0)
                fillX2 = plot.Meta.AxisLoc(1) + plot.Meta.iExtend(1)
                fillY1 = plot.Meta.AxisLoc(2) - plot.Meta.iExtend(3)
                fillY2 = plot.Meta.AxisLoc(3) + plot.Meta.iExtend(2)
                If plot.PD.ShowInteriorFill Then
                    Call LineRenderer.FillLegendArea(plot.PD.InteriorTransparency, plot.PD.InteriorFill, fillX1, fillX2, fillY1, fillY2, Grf)
                End If
                '17.READ MIN AND MAX AXIS VARIABLES AND THEN COMPUTE THE MIN AND MAX
                'AXIS VALUES IN PLOTTING UNITS. FILL THE PARAMETER ARRAYS WITH AXIS
                'POSITION AND MIN AND MAX VARIABLE VALUES.
                Call AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iY), plot.Meta.Max(plot.Meta.iY), plot.Meta.AxisLoc(3), plot.Meta.AxisLoc(2), plot.Meta.Intercept(plot.Meta.iY), plot.Meta.Slope(plot.Meta.iY))
                ' Each axis maps data limits to device positions. The Y axis passes AxisLoc(3)
                ' before AxisLoc(2), while the X axis passes AxisLoc(0) before AxisLoc(1), so Y
                ' min is tied to AxisLoc(3).
                Call AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iX), plot.Meta.Max(plot.Meta.iX), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.Intercept(plot.Meta.iX), plot.Meta.Slope(plot.Meta.iX))
                ' Paired axes copy the same slope and intercept, so anything drawn against either
                ' axis of a pair lands in the same place.
                plot.Axis(3).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(3).Slope = plot.Meta.Slope(plot.Meta.iX)
                plot.Axis(2).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(2).Slope = plot.Meta.Slope(plot.Meta.iX)
                plot.Axis(0).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(0).Slope = plot.Meta.Slope(plot.Meta.iY)
                plot.Axis(1).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(1).Slope = plot.Meta.Slope(plot.Meta.iY)
                If worker.CancellationPending Then Exit Sub
                '18.START CHART IF NO SHARED AXES ARE USED.
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(0), plot.Meta, Grf)
                ' Together with the call above, each of the four axes gets a DrawAxisPart call
                ' with code -1 before the ordered elements are drawn.
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(1), plot.Meta, Grf)
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(2), plot.Meta, Grf)
                Call LineRenderer.DrawAxisPart(-1, plot.Axis(3), plot.Meta, Grf)
                '19.DRAW NECESSARY CHART ELEMENT.
                For orderIndex = 0 To plot.NumOrderDisplayed
                    If worker.CancellationPending Then Exit Sub
                    orderItem = plot.SubOrder(orderIndex)
                    Select Case orderItem
                        ' The legend is drawn only when ShowLegend is set. Its layout was fixed
                        ' earlier.
                        Case 19 'LEGEND
                            If plot.Legend.ShowLegend Then
                                Call DrawLegend(plot, Grf)
                            End If
                        ' Tick labels for an X axis are drawn only when that axis's Ref is active.
                        Case 5 'AXIS LABELS AND TICK LABELS.
                            If plot.Axis(2).Ref.Active Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(2), Grf)
                            End If
                            If plot.Axis(3).Ref.Active Then
                                Call AxisGeometry.DrawTickLabels(plot.Axis(3), Grf)
                            End If
                        ' An axis line is drawn only when its Active value is exactly 1.
                        Case 4 'AXIS LINES.
                            If plot.Axis(2).Line.Active = 1 Then
                                Call LineRenderer.DrawAxisPart(4, plot.Axis(2), plot.Meta, Grf)
                            End If
                            If plot.Axis(3).Line.Active = 1 Then
                                Call LineRenderer.DrawAxisPart(4, plot.Axis(3), plot.Meta, Grf)
                            End If
                        Case 6 'TICKS.
                            'TRANSFER MAJOR AND MINOR TICK LINES TO METAFILE.
                            xTicks = False
                            ' Axis 2's ticks are drawn only when its major or minor ticks are
                            ' active.
                            If plot.Axis(2).TickMajor.Active Then xTicks = True
                            If plot.Axis(2).TickMinor.Active Then xTicks = True
                            If xTicks Then Call LineRenderer.DrawAxisPart(6, plot.Axis(2), plot.Meta, Grf)
                            xTicks = False
                            If plot.Axis(3).TickMajor.Active Then xTicks = True
                            If plot.Axis(3).TickMinor.Active Then xTicks = True
                            Call LineRenderer.DrawAxisPart(6, plot.Axis(3), plot.Meta, Grf)
                        ' Axis 3's grid is checked only when axis 2 has no active grid, so at most
                        ' one X axis draws grid lines.
                        Case 2 'GRID LINES.
                            xGrid = False
                            If plot.Axis(2).GridMajor.Active Then xGrid = True
                            If plot.Axis(2).GridMinor.Active Then xGrid = True
                            If xGrid Then Call LineRenderer.DrawAxisPart(2, plot.Axis(2), plot.Meta, Grf)
                            If Not xGrid Then
                                If plot.Axis(3).GridMajor.Active Then xGrid = True
                                If plot.Axis(3).GridMinor.Active Then xGrid = True
                                If xGrid Then Call LineRenderer.DrawAxisPart(2, plot.Axis(3), plot.Meta, Grf)
                            End If
                            ' Extra lines of kind 0 are drawn with the grid lines, using axes 0
                            ' and 2 for positioning.
                            Call LineRenderer.DrawRotatedExtraLines(0, plot.Meta, plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.Axis(0), plot.Axis(2), Grf)
                        ' For axes 0 and 1, tick labels are drawn when their Ref is active.
                        Case 8 'VERTICAL TICKS.
                            If plot.Axis(0).Ref.Active Then Call AxisGeometry.DrawTickLabels(plot.Axis(0), Grf)
                            If plot.Axis(1).Ref.Active Then Call AxisGeometry.DrawTickLabels(plot.Axis(1), Grf)
                        Case 7 'VERTICAL AXIS LINES.
                            If plot.Axis(0).Line.Active = 1 Then Call LineRenderer.DrawAxisPart(7, plot.Axis(0), plot.Meta, Grf)
                            If plot.Axis(1).Line.Active = 1 Then Call LineRenderer.DrawAxisPart(7, plot.Axis(1), plot.Meta, Grf)
                        ' Each Y axis draws its ticks only when its major or minor ticks are
                        ' active.
                        Case 9 'RIGHT/LEFT AXIS TICKS.
                            'TRANSFER MAJOR AND MINOR TICK LINES TO METAFILE.
                            yTicks = False
                            If plot.Axis(0).TickMajor.Active Then yTicks = True
                            If plot.Axis(0).TickMinor.Active Then yTicks = True
                            If yTicks Then Call LineRenderer.DrawAxisPart(9, plot.Axis(0), plot.Meta, Grf)
                            yTicks = False
                            If plot.Axis(1).TickMajor.Active Then yTicks = True
                            If plot.Axis(1).TickMinor.Active Then yTicks = True
                            If yTicks Then Call LineRenderer.DrawAxisPart(9, plot.Axis(1), plot.Meta, Grf)
                        ' As with the X grid, axis 1's grid is checked only when axis 0 has no
                        ' active grid.
                        Case 3 'VERTICAL GRID LINES.
                            yGrid = False
                            If plot.Axis(0).GridMajor.Active Then yGrid = True
                            If plot.Axis(0).GridMinor.Active Then yGrid = True
                            If yGrid Then Call LineRenderer.DrawAxisPart(3, plot.Axis(0), plot.Meta, Grf)
                            If Not yGrid Then
                                If plot.Axis(1).GridMajor.Active Then yGrid = True
                                If plot.Axis(1).GridMinor.Active Then yGrid = True
                                If yGrid Then Call LineRenderer.DrawAxisPart(3, plot.Axis(1), plot.Meta, Grf)
                            End If
                            ' Extra lines of kind 1 are drawn with the Y grid lines.
                            Call LineRenderer.DrawRotatedExtraLines(1, plot.Meta, plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.Axis(0), plot.Axis(2), Grf)
                        ' Plot lines are drawn against axes 0 and 2.
                        Case 16 'PLOT LINES.
                            If plot.NumLines > 0 Then Call LineRenderer.DrawActiveLines(False, plot.NumLines, plot.Line, plot.Meta, plot.Axis(0), plot.Axis(2), Grf)
                        Case 17 'SYMBOL.
                            If plot.ExtraSymbols.NumRefs > 0 Then Call DrawExtraSymbols(plot, Grf)
                        Case 11 'RAW DATA SYMBOL(S).
                            ' DrawPlotLines receives the whole plotData together with the element
                            ' code and chooses what to draw from that code.
                            If plot.PlotLines(1).PlotLine.Active Then Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                        Case 13 'RAW DATA LINE(S).
                            ' DrawPlotLines covers every line for this code, so the Exit For
                            ' limits it to one call once any line from 2 upward is active.
                            For rawLine = 2 To plot.MaxDataIndex
                                If plot.PlotLines(rawLine).PlotLine.Active Then
                                    Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                                    Exit For
                                End If
                            Next rawLine
                        Case 10 'MEAN SYMBOL.
                            If plot.PlotLines(1).PlotLineShade.Active <> Enums._YesNo.No Then
                                Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                            End If
                        Case 12 'MEAN CONFIDENCE BAND(S).
                            ' One call draws the shading for all lines. It runs only if some line
                            ' from 2 upward has an active shade.
                            For bandLine = 2 To plot.MaxDataIndex
                                If plot.PlotLines(bandLine).PlotLineShade.Active <> Enums._YesNo.No Then
                                    Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                                    Exit For
                                End If
                            Next bandLine
                        ' Codes 15 and 14 follow the mean and raw data symbol flags that were also
                        ' used to decide visibility in the collection loop.
                        Case 15
                            If plot.ShowMeanSymbols = Enums._YesNo.Yes Then Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                        Case 14
                            If plot.ShowRawDataSymbols = Enums._YesNo.Yes Then Call DrawPlotLines(orderItem, plotData, plot, Grf, worker)
                        ' The titles for sides 2 and 3 are placed across AxisLoc(0) to AxisLoc(1)
                        ' and bounded by iPlot. The titles for sides 0 and 1 are drawn along
                        ' AxisLoc(2) to AxisLoc(3).
                        Case 0 'TITLES.
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(2), 2, plot.Labs.Title1(2), Grf)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(2), 2, plot.Labs.Title2(2), Grf)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(3), 3, plot.Labs.Title1(3), Grf)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(3), 3, plot.Labs.Title2(3), Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title1(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title1(0), Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title2(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title2(0), Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title1(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title1(1), Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.Title2(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title2(1), Grf)
                        ' Axis labels use the same side layout as the titles, but the horizontal
                        ' ones are bounded by the axis locations instead of iPlot.
                        Case 1 'AXIS LABELS.
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLabelLoc(2), 2, plot.Axis(2).Label, Grf)
                            Call ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.AxisLabelLoc(3), 3, plot.Axis(3).Label, Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Axis(0).Label, Grf)
                            Call ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Axis(1).Label, Grf)
                        Case 18 'COMMENTS.
                            ' Each comment is positioned using axes 0 and 3.
                            For commentNo = 1 To plot.Labs.NumComments
                                Call LineRenderer.DrawValueLabel(False, plot.Labs.Comments(commentNo), plot.Axis(0), plot.Axis(3), plot.Meta, Grf)
                            Next commentNo
                    End Select
                Next orderIndex
            End Using
        End Using
        'RESTORE LABEL VALUES.
        Call ChartHelpers.ClearLabelText(plot.Axis(2).Label)
        ' The text built from SPL is cleared from every label that was filled before drawing. This
        ' runs only after the Graphics object and metafile are disposed, and the Exit Sub paths
        ' above return before reaching it.
        Call ChartHelpers.ClearLabelText(plot.Axis(3).Label)
        Call ChartHelpers.ClearLabelText(plot.Axis(0).Label)
        Call ChartHelpers.ClearLabelText(plot.Axis(1).Label)
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(2))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(2))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(3))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(3))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(0))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(0))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title1(1))
        Call ChartHelpers.ClearLabelText(plot.Labs.Title2(1))
        For restoreIndex = 1 To plot.Labs.NumComments
            Call ChartHelpers.ClearLabelText(plot.Labs.Comments(restoreIndex))
        Next restoreIndex
        Call ChartHelpers.ClearLabelText(plot.Legend.Label)
        Call ChartHelpers.ClearLabelText(plot.Legend.Label2)
    End Sub
End Module
End Namespace
