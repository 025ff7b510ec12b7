' Renders a rose (circular) chart into a metafile and supplies the geometry, binning and
' formatting helpers it needs. FillPlotData can seed input rows. RenderRosePlot then validates the
' rows, sets axis ranges and label text, and lays out legend and page. It then derives each axis's
' pixel slope and intercept and walks the configured layer order, handing each layer to a helper.
' Every row's Y is read as an angle in degrees and its group picks the format, and all shapes are
' drawn around the pixel image of data point (50, 50). A BackgroundWorker's cancellation flag is
' polled between stages, and label text built before drawing is cleared afterwards.
Namespace Charting
Partial Module RosePlotRenderer
    ''' <summary>
    ''' Builds demo input for a rose plot from limits: NumGroups times NumPointsPerGroup rows,
    ''' numbered from 1. Each row carries its group number, an X of 0 and a Y that the drawing code
    ''' reads as an angle. With Custom nonzero the Y values are random within YMin..YMax, whole
    ''' numbers when YIntsOnly is nonzero; otherwise they follow a fixed ramp. Each group also gets
    ''' a display name made of a string-table prefix followed by its number.
    ''' </summary>
    Public Sub FillPlotData(ByRef limits As ChartStructures.DataLimitsType, ByRef plotIn As ChartStructures.RosePlotInType)
        Dim pointCount As Integer
        Dim labels As ChartStructures.LabelSubstitutesType
        Dim row, xIntsOnly As Integer
        Dim xMax, xMin As Double
        Dim yIntsOnly As Integer
        Dim yMax, yMin As Double
        Dim firstRow, groupIndex, pointIndex As Integer
        labels.SetDefaults()
        plotIn.InputParams.Labels = labels.Clone
        plotIn.InputParams.NumGroups = limits.NumGroups
        ' NumRows is the full grid size; for 3 groups of 20 points it is 60, and RenderRosePlot
        ' later scans exactly that many rows.
        plotIn.InputParams.NumRows = limits.NumGroups * limits.NumPointsPerGroup
        ' ReDim with NumRows as the upper bound gives indices 0 to NumRows. Rows are written from
        ' 1, and RenderRosePlot also reads from 1, so slot 0 stays at its default.
        ReDim plotIn.XYData(plotIn.InputParams.NumRows)
        pointCount = 0
        xMin = limits.XMin
        xMax = limits.XMax
        yMin = limits.YMin
        yMax = limits.YMax
        xIntsOnly = limits.XIntsOnly
        yIntsOnly = limits.YIntsOnly
        ' GroupName is sized the same way, 0 to NumGroups, and names are stored from index 1;
        ' RenderRosePlot reads them from 1 when filling the legend text.
        ReDim plotIn.InputParams.GroupName(limits.NumGroups)
        row = 0
        ' row keeps counting across groups, so point p of group g lands at row (g - 1) *
        ' NumPointsPerGroup + p; with 20 points per group, point 1 of group 2 is row 21.
        For groupIndex = 1 To limits.NumGroups
            plotIn.InputParams.GroupName(groupIndex) = StringTable2.GetText(60663) & groupIndex.ToString
            For pointIndex = 1 To limits.NumPointsPerGroup
                row = row + 1
                If pointIndex = 1 Then
                    firstRow = row
                End If
                With plotIn.XYData(row)
                    .Group = groupIndex
                    If limits.Custom <> 0 Then
                        ' RandomValue receives the Y limits copied from limits and a Boolean that
                        ' is True when YIntsOnly is nonzero.
                        .Y = AxisRangeCalculator.RandomValue(yMin, yMax, yIntsOnly <> 0)
                    Else
                        ' Deterministic ramp that grows with both group and row. With 2 groups of
                        ' 3 points the divisor is 6: group 1 rows 1 to 3 give 94.5, 189 and 283.5,
                        ' and group 2 rows 4 to 6 give 756, 945 and 1134. Values past 360 are
                        ' brought back into 0..360 by the angle wrapping in DrawDataPoints and
                        ' DrawInteriorBins, so 756 is drawn at 36 degrees and 1134 at 54.
                        .Y = groupIndex * row * 567 / (limits.NumGroups * limits.NumPointsPerGroup)
                    End If
                    ' X stays 0 because the rose layers place points by Y alone around the centre.
                    ' RenderRosePlot still passes X through axis validation with the axis-3 plot
                    ' limits, so a row is kept only if that check accepts 0.
                    .X = 0
                End With
            Next pointIndex
        Next groupIndex
    End Sub
    ''' <summary>
    ''' Draws the complete rose plot into the metafile named by InputParams.MetaFileName. The order
    ''' matters: rows are validated and the data range fixed first, then axis ranges, label text and
    ''' axis scales, then legend and page layout, then each axis's pixel slope and intercept, and
    ''' only then the layers. Every layer helper converts positions through those slopes. Any
    ''' cancellation check, and a failed metafile creation, leaves the Sub at once. The metafile and
    ''' Graphics are still disposed by their Using blocks, but the label clearing at the end is
    ''' skipped.
    ''' </summary>
    Public Sub RenderRosePlot(ByRef plotIn As ChartStructures.RosePlotInType, ByRef plot As ChartStructures.RosePlotType, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim order() As Integer
        Dim orderCount As Integer
        Dim xValid As Boolean
        Dim xValue As Double
        Dim yValid As Boolean
        Dim yValue As Double
        ' SetOrientation reads PlotData.Orientation before PlotData.Initialize runs, so the
        ' orientation it receives is the one set by the caller.
        plot.Meta.SetOrientation(plot.PlotData.Orientation)
        plot.PlotData.Initialize()
        ' An existing file of the same name is removed first, so CreateMetafile is handed a path
        ' with no file on it.
        If FileHelpers.FileExists(plotIn.InputParams.MetaFileName) <> 0 Then
            FileHelpers.DeleteFile(plotIn.InputParams.MetaFileName)
        End If
        plot.MFName = plotIn.InputParams.MetaFileName
        Dim restoreIndex As Integer
        ' If CreateMetafile returns Nothing the Sub ends here without drawing anything and without
        ' building or clearing any label text.
        Using metafile As System.Drawing.Imaging.Metafile = AxisRangeCalculator.CreateMetafile(plot.MFName)
            If IsNothing(metafile) Then
                Exit Sub
            End If
            ' Everything drawn through canvas is recorded into the metafile. Antialiasing and the
            ' configured text hint are set once for all layers, though several helpers set
            ' AntiAlias again before each shape.
            Using canvas As Graphics = Graphics.FromImage(metafile)
                canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                canvas.TextRenderingHint = ReportSettings.TextRenderingHintValue
                ' Axis 2 is paired with axis 0 and axis 3 with axis 1 before each axis is
                ' initialised with its index. Throughout this module axes 2 and 3 carry the X role
                ' and axes 0 and 1 the Y role.
                AxisRangeCalculator.LinkAxes(plot.Axis(2), plot.Axis(0))
                AxisRangeCalculator.LinkAxes(plot.Axis(3), plot.Axis(1))
                ChartAxisHelpers.InitAxis(2, plot.Axis(2))
                ChartAxisHelpers.InitAxis(3, plot.Axis(3))
                ChartAxisHelpers.InitAxis(0, plot.Axis(0))
                ChartAxisHelpers.InitAxis(1, plot.Axis(1))
                ' The group count comes from the input; the drawing helpers read it back from
                ' PlotData.NumGroups rather than from plotIn.
                plot.PlotData.NumGroups = plotIn.InputParams.NumGroups
                Dim emptyText As String
                ' Only the first MaxGroups groups get legend text, so numLabeled is the smaller of
                ' the configured limit and the actual group count.
                Dim numLabeled As Integer = MathHelper.MinInt(ReportSettings.MaxGroups, plot.PlotData.NumGroups)
                Dim validData() As ChartStructures.PlotArrayType
                Dim numValid As Integer
                Dim xMax, xMin As Double
                Dim interiorLeft As Integer
                Dim xMaxPlot, xMinPlot As Double
                Dim interiorRight, xScale, interiorBottom As Integer
                Dim yMax, yMin, yMaxPlot, yMinPlot As Double
                Dim yScale, labelIndex, rowIndex, commentIndex, orderIndex, layer, drawCommentIndex, interiorTop As Integer
                For labelIndex = 1 To numLabeled
                    plot.Symbols.Group(labelIndex).Text = plotIn.InputParams.GroupName(labelIndex)
                    ' When groups are cut off, the last labelled group gets a string-table suffix
                    ' appended to its name. Example: MaxGroups 10 and 14 groups label groups 1 to
                    ' 10, and group 10 carries the suffix.
                    If plot.PlotData.NumGroups > ReportSettings.MaxGroups AndAlso labelIndex = ReportSettings.MaxGroups Then
                        plot.Symbols.Group(labelIndex).Text = plot.Symbols.Group(labelIndex).Text & StringTable2.GetText(181242)
                    End If
                Next labelIndex
                numValid = 0
                ' validData can hold every input row, indexed 0 to NumRows; it is trimmed to the
                ' valid count after the scan.
                ReDim validData(plotIn.InputParams.NumRows)
                ' Scale flags come from axes 2 and 0, while the X acceptance window comes from
                ' axis 3's plot limits and the Y plot limits are read from axis 0.
                xScale = plot.Axis(2).Scale
                yScale = plot.Axis(0).Scale
                xMinPlot = plot.Axis(3).Ref.MinPlot
                yMinPlot = plot.Axis(0).Ref.MinPlot
                xMaxPlot = plot.Axis(3).Ref.MaxPlot
                yMaxPlot = plot.Axis(0).Ref.MaxPlot
                ' The running minimum and maximum start at opposite extremes so the first valid
                ' row replaces both.
                xMin = 1.0E+308
                xMax = -1.0E+308
                yMin = 1.0E+308
                yMax = -1.0E+308
                For rowIndex = 1 To plotIn.InputParams.NumRows
                    With plotIn.XYData(rowIndex)
                        ' ValidateAxisValue hands back the converted value and an accept flag
                        ' through its last two arguments. X is checked against the axis-3 window
                        ' and Y against an unbounded window, so Y can be rejected only by the
                        ' scale check itself.
                        ChartHelpers.ValidateAxisValue(.X, xScale, xMinPlot, xMaxPlot, xValue, xValid)
                        ChartHelpers.ValidateAxisValue(.Y, yScale, -1.0E+308, 1.0E+308, yValue, yValid)
                    End With
                    ' A row is kept only when both coordinates pass; its converted values and its
                    ' unchanged group number go into the next free validData slot, starting at 1.
                    If yValid And xValid Then
                        numValid = numValid + 1
                        With validData(numValid)
                            .X = xValue
                            .Y = yValue
                            .Group = plotIn.XYData(rowIndex).Group
                        End With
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
                Next rowIndex
                ' With no valid row, each range falls back to a width of one starting at the last
                ' value ValidateAxisValue produced, or at 0 when there were no rows at all. This
                ' keeps the axes from receiving the inverted seed extremes.
                If numValid = 0 Then
                    xMin = xValue
                    xMax = xValue + 1.0
                    yMin = yValue
                    yMax = yValue + 1.0
                End If
                ' Both axes of each pair get the same data range: the X scan result on axes 2 and
                ' 3, the Y scan result on axes 0 and 1.
                plot.Axis(2).Ref.DataMax = xMax
                plot.Axis(2).Ref.DataMin = xMin
                plot.Axis(3).Ref.DataMax = xMax
                plot.Axis(3).Ref.DataMin = xMin
                plot.Axis(0).Ref.DataMax = yMax
                plot.Axis(0).Ref.DataMin = yMin
                plot.Axis(1).Ref.DataMax = yMax
                plot.Axis(1).Ref.DataMin = yMin
                ' First cancellation point: leaving here keeps the axis data ranges set, but no
                ' label text has been built and nothing has been drawn.
                If worker.CancellationPending Then
                    Exit Sub
                End If
                ' Trimming keeps entries 1 to numValid; N below tells every drawing helper how
                ' many of them to read.
                ReDim Preserve validData(numValid)
                ChartAxisHelpers.SetAxisVisibility(plot)
                plot.PlotData.N = numValid
                ' The scale setting of axes 2 and 0 is recorded in PlotData under its X and Y
                ' indices.
                plot.PlotData.LogScale(plot.PlotData.iX) = plot.Axis(2).Scale
                plot.PlotData.LogScale(plot.PlotData.iY) = plot.Axis(0).Scale
                ' SetAxisRange receives each axis pair together with the scanned data range, so
                ' both axes of a pair share one range.
                AxisRangeCalculator.SetAxisRange(plot.Axis(2), plot.Axis(3), xMin, xMax)
                AxisRangeCalculator.SetAxisRange(plot.Axis(0), plot.Axis(1), yMin, yMax)
                ' Label text is expanded from the input parameters for every axis label, both
                ' title rows on all four sides, each comment and both legend labels. The same set
                ' is cleared after drawing, so a new text item must be added to both lists.
                ChartHelpers.BuildLabelText(plot.Axis(2).Label, plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Axis(3).Label, plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Axis(0).Label, plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Axis(1).Label, plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title1(2), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title2(2), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title1(3), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title2(3), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title1(0), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title2(0), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title1(1), plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Labs.Title2(1), plotIn.InputParams)
                ' Comments are numbered from 1 to NumComments; the comment layer and the clearing
                ' loop use the same range.
                For commentIndex = 1 To plot.Labs.NumComments
                    ChartHelpers.BuildLabelText(plot.Labs.Comments(commentIndex), plotIn.InputParams)
                Next commentIndex
                ChartHelpers.BuildLabelText(plot.Legend.Label, plotIn.InputParams)
                ChartHelpers.BuildLabelText(plot.Legend.Label2, plotIn.InputParams)
                ' Second cancellation point, after label text has been built; leaving here skips
                ' the clearing at the end.
                If worker.CancellationPending Then
                    Exit Sub
                End If
                ' Axis scales are computed for all four axes. The Maximum and Minimum they leave
                ' in Ref feed the metadata below and every helper's conversion of axis limits.
                ChartHelpers.ComputeAxisScale(plot.Axis(0))
                ChartHelpers.ComputeAxisScale(plot.Axis(1))
                ChartHelpers.ComputeAxisScale(plot.Axis(2))
                ChartHelpers.ComputeAxisScale(plot.Axis(3))
                ' The metadata extents are taken from axis 2 for X and axis 0 for Y; axes 3 and 1
                ' are not consulted here.
                plot.Meta.Max(plot.Meta.iX) = plot.Axis(2).Ref.Maximum
                plot.Meta.Min(plot.Meta.iX) = plot.Axis(2).Ref.Minimum
                plot.Meta.Max(plot.Meta.iY) = plot.Axis(0).Ref.Maximum
                plot.Meta.Min(plot.Meta.iY) = plot.Axis(0).Ref.Minimum
                emptyText = ""
                ' Each axis lays out its labels with an empty string as the extra text argument,
                ' using canvas for text measurement.
                ChartAxisHelpers.LayoutAxisLabelsAtZero(plot.Axis(0), emptyText, canvas)
                ChartAxisHelpers.LayoutAxisLabelsAtZero(plot.Axis(1), emptyText, canvas)
                ChartAxisHelpers.LayoutAxisLabelsAtZero(plot.Axis(3), emptyText, canvas)
                ChartAxisHelpers.LayoutAxisLabelsAtZero(plot.Axis(2), emptyText, canvas)
                AxisRangeCalculator.InitExtraLines(plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.GridLine1(0), plot.GridLine2(0), plot.GridLine1(1), plot.GridLine2(1))
                ' Legend visibility is decided from the group count before its sections are laid
                ' out.
                LegendLayout.UpdateLegendVisibility(plot.PlotData.NumGroups, False, plot.Legend)
                LegendLayout.LayoutLegendSections(1, plot.Legend, canvas)
                ' BuildRoseLegendEntries runs twice. ReDim without Preserve discards whatever the
                ' first pass wrote to Entry and resizes the array to ten slots past the NumEntries
                ' value it left; the second pass then fills the fresh array.
                LegendLayout.BuildRoseLegendEntries(1, plot, canvas)
                ReDim plot.Legend.Entry(plot.Legend.NumEntries + 10)
                LegendLayout.BuildRoseLegendEntries(2, plot, canvas)
                ' ArrangeLegend places the legend within the plot's data width and height.
                LegendLayout.ArrangeLegend(plot.PlotData.DataWidth, plot.PlotData.DataHeight, plot.Legend)
                If worker.CancellationPending Then
                    Exit Sub
                End If
                ' ComputeRoseLayout must come first, because the code below reads the page edges,
                ' axis locations and extension amounts from Meta.
                AxisGeometry.ComputeRoseLayout(plot, canvas)
                ' Background fill and frame cover the whole page from 0 to RightEdge horizontally
                ' and 0 to Bottom vertically.
                If plot.PlotData.ShowBackgroundFill <> 0 Then
                    LineRenderer.FillLegendArea(plot.PlotData.BackgroundTransparency, plot.PlotData.BackgroundFill, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, canvas)
                End If
                If plot.PlotData.ShowBackgroundFrame <> 0 Then
                    LineRenderer.DrawLegendFrame(plot.PlotData.BackgroundFrame.Group(0).Transparency, plot.PlotData.BackgroundFrame, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, canvas)
                End If
                ' The interior rectangle is the axis box widened by the extension amounts: left
                ' and right from axis locations 0 and 1, top and bottom from locations 2 and 3.
                interiorLeft = plot.Meta.AxisLoc(0) - plot.Meta.iExtend(0)
                interiorRight = plot.Meta.AxisLoc(1) + plot.Meta.iExtend(1)
                interiorTop = plot.Meta.AxisLoc(2) - plot.Meta.iExtend(3)
                interiorBottom = plot.Meta.AxisLoc(3) + plot.Meta.iExtend(2)
                If plot.PlotData.ShowInteriorFill <> 0 Then
                    LineRenderer.FillLegendArea(plot.PlotData.InteriorTransparency, plot.PlotData.InteriorFill, interiorLeft, interiorRight, interiorTop, interiorBottom, canvas)
                End If
                ' Slope and intercept map data values to pixels. For Y the minimum goes to axis
                ' location 3 (the bottom) and the maximum to location 2 (the top), so Y grows
                ' upward on the page. For X the minimum goes to location 0 and the maximum to
                ' location 1.
                AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iY), plot.Meta.Max(plot.Meta.iY), plot.Meta.AxisLoc(3), plot.Meta.AxisLoc(2), plot.Meta.Intercept(plot.Meta.iY), plot.Meta.Slope(plot.Meta.iY))
                AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(plot.Meta.iX), plot.Meta.Max(plot.Meta.iX), plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.Intercept(plot.Meta.iX), plot.Meta.Slope(plot.Meta.iX))
                ' The X mapping is copied to axes 2 and 3 and the Y mapping to axes 0 and 1. Every
                ' helper that calls ToPixel reads these fields, so they must be set before any
                ' layer draws.
                plot.Axis(3).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(3).Slope = plot.Meta.Slope(plot.Meta.iX)
                plot.Axis(2).Intercept = plot.Meta.Intercept(plot.Meta.iX)
                plot.Axis(2).Slope = plot.Meta.Slope(plot.Meta.iX)
                plot.Axis(0).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(0).Slope = plot.Meta.Slope(plot.Meta.iY)
                plot.Axis(1).Intercept = plot.Meta.Intercept(plot.Meta.iY)
                plot.Axis(1).Slope = plot.Meta.Slope(plot.Meta.iY)
                ' Third cancellation point, before any axis part or layer is drawn.
                If worker.CancellationPending Then
                    Exit Sub
                End If
                ' Axis parts are drawn before the layer loop, so every layer lands on top of them
                ' in the metafile.
                LineRenderer.DrawAxisPart(-1, plot.Axis(0), plot.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, plot.Axis(1), plot.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, plot.Axis(2), plot.Meta, canvas)
                LineRenderer.DrawAxisPart(-1, plot.Axis(3), plot.Meta, canvas)
                ' BuildDrawOrder fills order, which maps each entry of plot.Order to a layer code.
                BuildDrawOrder(orderCount, order)
                ' Layers are drawn in the sequence 0 to NumOrder of plot.Order; cancellation is
                ' checked before each one, so an exit can leave some layers drawn and others not.
                For orderIndex = 0 To plot.NumOrder
                    If worker.CancellationPending Then
                        Exit Sub
                    End If
                    ' Two lookups: plot.Order gives a slot, and order turns that slot into the
                    ' layer code handled below.
                    layer = order(plot.Order(orderIndex))
                    ' Layer codes: 0 titles, 1 data points, 2 lines, 3 extra symbols, 4 comments,
                    ' 5 legend, 6 reference circle, 7 interior objects, 8 magnitude circles, 9
                    ' radial axes, 10 magnitude labels, 11 mean lines, 12 mean symbols, 13
                    ' reference circle labels, 14 and 15 major and minor tick marks. Any other
                    ' code draws nothing. Continue For moves straight to the next layer when a
                    ' layer is switched off.
                    Select Case layer
                        Case 5
                            If plot.Legend.ShowLegend = 0 Then
                                Continue For
                            End If
                            LegendLayout.DrawRoseLegend(plot, canvas)
                        Case 2
                            If plot.NumLines > 0 Then
                                LineRenderer.DrawActiveLines(False, plot.NumLines, plot.Line, plot.Meta, plot.Axis(0), plot.Axis(2), canvas)
                            End If
                        Case 3
                            If plot.ExtraSymbols.NumRefs > 0 Then
                                DrawExtraSymbols(plot, canvas)
                            End If
                        Case 1
                            If plot.Symbols.ShowSymbols <> 1 Then
                                Continue For
                            End If
                            ' The layer code is passed on because DrawDataPoints draws symbols
                            ' only for layer 1.
                            DrawDataPoints(layer, validData, plot, canvas, worker)
                        Case 12
                            If plot.ShowMeanSymbols <> 1 Then
                                Continue For
                            End If
                            ' Codes 12 and 11 share DrawMeanMarkers, which draws symbols for 12
                            ' and lines for 11 from the same mean directions.
                            DrawMeanMarkers(layer, validData, plot, canvas, worker)
                        Case 11
                            If plot.ShowMeanLines <> 1 Then
                                Continue For
                            End If
                            DrawMeanMarkers(layer, validData, plot, canvas, worker)
                        Case 7
                            If plot.InteriorObjects = 0 Then
                                Continue For
                            End If
                            ' Codes 7 and 10 share DrawInteriorBins. Layer 7 draws the petals or
                            ' histogram bars and layer 10 only the magnitude labels, both scaled
                            ' by the same computed maximum.
                            DrawInteriorBins(layer, validData, plot, canvas, worker)
                        Case 10
                            If plot.ShowMagnitudeLabels <> 1 Then
                                Continue For
                            End If
                            DrawInteriorBins(layer, validData, plot, canvas, worker)
                        Case 0
                            ' Titles on sides 2 and 3 are placed along the horizontal span from
                            ' axis location 0 to 1. Titles on sides 0 and 1 are drawn along the
                            ' vertical span from location 2 to 3.
                            ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(2), 2, plot.Labs.Title1(2), canvas)
                            ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(2), 2, plot.Labs.Title2(2), canvas)
                            ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title1(3), 3, plot.Labs.Title1(3), canvas)
                            ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(0), plot.Meta.AxisLoc(1), plot.Meta.iPlot(0), plot.Meta.iPlot(1), plot.Meta.Title2(3), 3, plot.Labs.Title2(3), canvas)
                            ChartHelpers.DrawTitle(plot.Meta.Title1(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title1(0), canvas)
                            ChartHelpers.DrawTitle(plot.Meta.Title2(0), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 0, plot.Labs.Title2(0), canvas)
                            ChartHelpers.DrawTitle(plot.Meta.Title1(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title1(1), canvas)
                            ChartHelpers.DrawTitle(plot.Meta.Title2(1), plot.Meta.AxisLoc(2), plot.Meta.AxisLoc(3), 1, plot.Labs.Title2(1), canvas)
                        Case 4
                            For drawCommentIndex = 1 To plot.Labs.NumComments
                                LineRenderer.DrawValueLabel(False, plot.Labs.Comments(drawCommentIndex), plot.Axis(0), plot.Axis(3), plot.Meta, canvas)
                            Next drawCommentIndex
                        Case 6
                            If plot.ShowReferenceCircle <> 1 Then
                                Continue For
                            End If
                            DrawReferenceCircleLayer(plot, canvas, worker)
                        Case 14
                            If plot.ShowReferenceCircleMajorTickmarks <> 1 Then
                                Continue For
                            End If
                            ' Tick layers need at least one tick. The label layer also tests the
                            ' major tick count, because labels are placed one per major tick.
                            If plot.ReferenceCircleNumMajorTicks > 0 Then
                                DrawMajorTickmarksLayer(plot, canvas, worker)
                            End If
                        Case 15
                            If plot.ShowReferenceCircleMinorTickmarks <> 1 Then
                                Continue For
                            End If
                            If plot.ReferenceCircleNumMinorTicks > 0 Then
                                DrawMinorTickmarksLayer(plot, canvas, worker)
                            End If
                        Case 13
                            If plot.ShowReferenceCircleLabels <> 1 Then
                                Continue For
                            End If
                            If plot.ReferenceCircleNumMajorTicks > 0 Then
                                DrawReferenceCircleLabelsLayer(plot, canvas, worker)
                            End If
                        Case 8
                            If plot.ShowMagnitudeCircles <> 1 Then
                                Continue For
                            End If
                            DrawMagnitudeCirclesLayer(plot, canvas, worker)
                        Case 9
                            If plot.NumRadialAxes > 0 Then
                                DrawRadialAxesLayer(plot, canvas, worker)
                            End If
                    End Select
                Next orderIndex
            End Using
        End Using
        ' Label text built before drawing is cleared here; this point is reached only when drawing
        ' finished without an early exit.
        ChartHelpers.ClearLabelText(plot.Axis(2).Label)
        ChartHelpers.ClearLabelText(plot.Axis(3).Label)
        ChartHelpers.ClearLabelText(plot.Axis(0).Label)
        ChartHelpers.ClearLabelText(plot.Axis(1).Label)
        ChartHelpers.ClearLabelText(plot.Labs.Title1(2))
        ChartHelpers.ClearLabelText(plot.Labs.Title2(2))
        ChartHelpers.ClearLabelText(plot.Labs.Title1(3))
        ChartHelpers.ClearLabelText(plot.Labs.Title2(3))
        ChartHelpers.ClearLabelText(plot.Labs.Title1(0))
        ChartHelpers.ClearLabelText(plot.Labs.Title2(0))
        ChartHelpers.ClearLabelText(plot.Labs.Title1(1))
        ChartHelpers.ClearLabelText(plot.Labs.Title2(1))
        For restoreIndex = 1 To plot.Labs.NumComments
            ChartHelpers.ClearLabelText(plot.Labs.Comments(restoreIndex))
        Next restoreIndex
        ChartHelpers.ClearLabelText(plot.Legend.Label)
        ChartHelpers.ClearLabelText(plot.Legend.Label2)
    End Sub
    ''' <summary>
    ''' Draws each extra reference symbol at its X and Y location. Both values are converted through
    ''' the axis scale, then through the pixel mapping of axes 2 and 0, so RenderRosePlot must have
    ''' set those slopes and intercepts first.
    ''' </summary>
    Public Sub DrawExtraSymbols(ByVal plot As ChartStructures.RosePlotType, ByRef canvas As System.Drawing.Graphics)
        Dim refIndex As Integer
        Dim xValue, yValue As Double
        Dim pixelX, pixelY As Integer
        For refIndex = 1 To plot.ExtraSymbols.NumRefs
            With plot.ExtraSymbols.Ref(refIndex)
                ' Valid is recomputed on every call: it becomes 1 only when both location values
                ' are numeric, so CDbl below is reached only for numeric text.
                .Valid = 0
                If IsNumeric(.LocationX) Then
                    If IsNumeric(.LocationY) Then
                        .Valid = 1
                    End If
                End If
                ' Valid is 0 or 1, so the product is nonzero exactly when the symbol is active and
                ' both locations are numeric.
                If .Active * .Valid <> 0 Then
                    xValue = AxisRangeCalculator.TransformValue(CDbl(.LocationX), plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                    yValue = AxisRangeCalculator.TransformValue(CDbl(.LocationY), plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                    ' ToPixel gets the same converted value for its first two arguments; the
                    ' result is rounded to whole pixels by CInt.
                    pixelX = CInt(AxisGeometry.ToPixel(xValue, xValue, plot.Axis(2).Intercept, plot.Axis(2).Slope))
                    pixelY = CInt(AxisGeometry.ToPixel(yValue, yValue, plot.Axis(0).Intercept, plot.Axis(0).Slope))
                    LineRenderer.DrawSymbol(plot.ExtraSymbols.Group(refIndex), pixelX, pixelY, canvas)
                End If
            End With
        Next refIndex
    End Sub
    ''' <summary>
    ''' Places one group symbol per valid angle around the plot centre. Angles are wrapped into
    ''' 0..360, then grouped either into RawDataBins equal sectors, each drawn at its sector centre,
    ''' or, when RawDataBins is 0, by exact angle. Points sharing a sector or an angle are stacked
    ''' outward from RawDataRadius, spaced so the fullest stack spans RawDataWidth. Symbols are
    ''' drawn only for layer 1 with ShowSymbols equal to 1.
    ''' </summary>
    Public Sub DrawDataPoints(ByVal layer As Integer, ByVal data() As ChartStructures.PlotArrayType, ByVal plot As ChartStructures.RosePlotType, ByRef canvas As System.Drawing.Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim offsetX, offsetY As Single
        Dim binGroups() As Integer
        Dim binAngles() As Single
        Dim lineFormat1 As ChartStructures.LineGroupsStructure
        Dim angleMax, angleMin As Single
        Dim fitLines, extraFlag As Boolean
        Dim xMaxScaled, xMinScaled, yMaxScaled, yMinScaled As Double
        Dim jitterValue As Single
        Dim jitter() As Single
        Dim uniqueGroups() As Integer
        Dim uniqueAngles() As Single
        Dim angleGroups() As Integer
        Dim groupIndex, maxGroup, fillCount, frameCount, xMaxPixel, xMinPixel, yMaxPixel, yMinPixel As Integer
        Dim lineFormat2 As ChartStructures.LineGroupsStructure
        Dim lineCount, numPoints As Integer
        Dim angles() As Double
        Dim numAngles As Integer
        ' At least one group slot is kept even when the plot reports no groups, so groupStats
        ' always has index 1.
        Dim numGroups As Integer = plot.PlotData.NumGroups
        numPoints = plot.PlotData.N
        If numGroups < 1 Then
            numGroups = 1
        End If
        Dim rawRadius As Integer
        Dim groupStats(numGroups) As ChartStructures.RegressionData
        lineCount = 0
        Dim lineFormat3 As ChartStructures.LineGroupsStructure
        Dim counter As ChartStructures.BinCounter
        Dim angle As Double
        Dim plotScale As Single
        Dim axis3Max As Double = plot.Axis(3).Ref.Maximum
        Dim axis3Min As Double = plot.Axis(3).Ref.Minimum
        Dim axis0Max As Double = plot.Axis(0).Ref.Maximum
        Dim axis0Min As Double = plot.Axis(0).Ref.Minimum
        Dim lineFormat4 As ChartStructures.LineGroupsStructure
        Dim useBins As Boolean
        Dim sortedX() As Double
        Dim sortX As Boolean
        Dim sortedXIndex() As Integer
        Dim interiorLeft, interiorRight As Integer
        Dim xRanks() As Integer
        Dim xValue As Double
        Dim interiorBottom As Integer
        Dim sortedY() As Double
        Dim sortY As Boolean
        Dim sortedYIndex(), yRanks() As Integer
        Dim interiorTop As Integer
        Dim yValue As Double
        Dim pointIndex, angleIndex, binCount As Integer
        Dim binEnd, binStart As Single
        Dim binCounts(,) As Integer
        Dim binWidth As Single
        Dim maxBinCount, stackIndex, itemIndex As Integer
        Dim binCenter As Single
        Dim binIndex, itemLoop, binLoop, groupLoop, stackLoop As Integer
        Dim groupCounts(,) As Integer
        Dim maxCount, uniqueStack, uniqueItem, numUnique As Integer
        Dim total As Double
        Dim uniqueCounts(), uniqueValues(), weights() As Double
        Dim weightIndex, groupMax, matchIndex As Integer
        Dim groupTotal As Double
        Dim groupSums(), groupValues(), groupAngles() As Double
        Dim groupUnique, groupN, groupTally, angleLoop, uniqueLoop, singleLoop, uniqueBin, uniqueGroup, uniqueStackLoop, drawIndex As Integer
        Dim pixelX, pixelY As Single
        Dim roundedX As Integer
        Dim centerX As Single
        Dim roundedY As Integer
        Dim centerY As Single
        For groupIndex = 0 To numGroups
            With groupStats(groupIndex)
                .Count = 0
                .Sx = 0.0
                .Sy = 0.0
                .SxY = 0.0
                .SXX = 0.0
                .SYY = 0.0
                .MeanX = 0.0
                .MeanY = 0.0
            End With
        Next groupIndex
        sortX = False
        sortY = False
        fitLines = False
        counter.N = 0
        If sortX Then
            ReDim sortedX(numPoints)
            ReDim sortedXIndex(numPoints)
        End If
        If sortY Then
            ReDim sortedY(numPoints)
            ReDim sortedYIndex(numPoints)
        End If
        If worker.CancellationPending Then
            Exit Sub
        End If
        ' Cancellation is polled only every 1000 points to keep the loop cheap on large data.
        For pointIndex = 1 To numPoints
            If pointIndex Mod 1000 = 0 Then
                If worker.CancellationPending Then
                    Exit Sub
                End If
            End If
            xValue = AxisRangeCalculator.TransformValue(data(pointIndex).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
            yValue = AxisRangeCalculator.TransformValue(data(pointIndex).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
            ' A negative group number counts as its absolute value and group 0 as group 1 for the
            ' per-group sums.
            groupIndex = Math.Abs(data(pointIndex).Group)
            If groupIndex = 0 Then
                groupIndex = 1
            End If
            ' -1.7E+308 marks a missing value; such points are left out of the group sums.
            If Not (xValue = -1.7E+308) And Not (yValue = -1.7E+308) Then
                counter.N = counter.N + 1
                If sortX Then
                    sortedX(counter.N) = xValue
                    sortedXIndex(counter.N) = pointIndex
                End If
                If sortY Then
                    sortedY(counter.N) = yValue
                    sortedYIndex(counter.N) = pointIndex
                End If
                With groupStats(groupIndex)
                    .Count = .Count + 1
                    .Sx = .Sx + xValue
                    .Sy = .Sy + yValue
                    .SxY = .SxY + xValue * yValue
                    .SXX = .SXX + xValue * xValue
                    .SYY = .SYY + yValue * yValue
                End With
            End If
        Next pointIndex
        If sortX Then
            ReDim xRanks(counter.N)
            RankUtilities.SortIndices2(counter.N, sortedX, xRanks)
        End If
        If sortY Then
            ReDim yRanks(counter.N)
            RankUtilities.SortIndices2(counter.N, sortedY, yRanks)
        End If
        If worker.CancellationPending Then
            Exit Sub
        End If
        If worker.CancellationPending Then
            Exit Sub
        End If
        extraFlag = False
        yMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMinPixel = CInt(AxisGeometry.ToPixel(yMinScaled, yMinScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        yMaxPixel = CInt(AxisGeometry.ToPixel(yMaxScaled, yMaxScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        xMinPixel = CInt(AxisGeometry.ToPixel(xMinScaled, xMinScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        xMaxPixel = CInt(AxisGeometry.ToPixel(xMaxScaled, xMaxScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        fillCount = 0
        If worker.CancellationPending Then
            Exit Sub
        End If
        lineFormat2 = Nothing
        lineFormat3 = Nothing
        lineFormat4 = Nothing
        lineFormat1 = Nothing
        frameCount = 0
        interiorLeft = xMinPixel - plot.Meta.iExtend(0)
        interiorRight = xMaxPixel + plot.Meta.iExtend(1)
        interiorBottom = yMaxPixel - plot.Meta.iExtend(3)
        interiorTop = yMinPixel + plot.Meta.iExtend(2)
        ' plotScale converts the plot's radius and width settings into drawing units; the raw
        ' radius is rounded to a whole number.
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        rawRadius = CInt(plotScale * plot.RawDataRadius)
        ' Passing 0 and 360 as the range makes ComputeWedgePosition treat each value as degrees
        ' unchanged.
        angleMin = 0.0F
        angleMax = 360.0F
        maxGroup = 0
        numAngles = 0
        ReDim angles(numPoints)
        ReDim angleGroups(numPoints)
        ' Collects wrapped angles from the untransformed Y values, together with their raw group
        ' numbers and the largest group number seen; missing values are skipped.
        For angleIndex = 1 To numPoints
            angle = CDbl(data(angleIndex).Y)
            If angle <> -1.7E+308 Then
                numAngles = numAngles + 1
                ' Wrapping leaves 360 itself as 360 and maps 756 to 36 and -30 to 330, so every
                ' stored angle lies in 0..360.
                If angle > 360.0 Then
                    Do
                        angle = angle - 360.0
                    Loop Until angle <= 360.0
                End If
                If angle < 0.0 Then
                    Do
                        angle = angle + 360.0
                    Loop Until angle >= 0.0
                End If
                angles(numAngles) = angle
                ' The raw group number is kept here and later used as the second index of the
                ' count arrays, which are sized 0 to maxGroup.
                angleGroups(numAngles) = data(angleIndex).Group
                If data(angleIndex).Group > maxGroup Then
                    maxGroup = data(angleIndex).Group
                End If
            End If
        Next angleIndex
        ' Trimming to numAngles keeps entries 1 to numAngles, one per non-missing value.
        ReDim Preserve angles(numAngles)
        ReDim Preserve angleGroups(numAngles)
        useBins = True
        ' RawDataBins 0 selects exact-angle stacking; any other value selects that many equal
        ' sectors.
        If plot.RawDataBins = 0 Then
            useBins = False
        End If
        If useBins Then
            ' Each sector is 360 / RawDataBins degrees wide, for example 45 degrees for 8 bins;
            ' the first sector starts at BinOffsetData.
            binWidth = 360.0 / plot.RawDataBins
            binCount = 0
            ReDim binCounts(plot.RawDataBins, maxGroup)
            maxBinCount = 0
            binStart = plot.BinOffsetData
            binEnd = binStart + binWidth
            ' NormalizeAngle may bring the end back past 0, which is why a sector's end can be
            ' smaller than its start.
            NormalizeAngle(binEnd)
            For binIndex = 1 To plot.RawDataBins
                binCount = 0
                ' Sector without wrap: the first sector includes both edges, the last excludes
                ' both, and the rest include only the upper edge. An angle on a shared edge is
                ' counted once, in the lower sector. With 8 bins and offset 10, 55 falls in sector
                ' 1 [10, 55] and 55.1 in sector 2 (55, 100].
                If binEnd > binStart Then
                    For itemLoop = 1 To numAngles
                        If binIndex = 1 Then
                            If angles(itemLoop) >= binStart Then
                                If angles(itemLoop) <= binEnd Then
                                    binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                    binCount = binCount + 1
                                End If
                            End If
                        ElseIf binIndex = plot.RawDataBins Then
                            If angles(itemLoop) > binStart Then
                                If angles(itemLoop) < binEnd Then
                                    binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                    binCount = binCount + 1
                                End If
                            End If
                        Else
                            If angles(itemLoop) > binStart Then
                                If angles(itemLoop) <= binEnd Then
                                    binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                    binCount = binCount + 1
                                End If
                            End If
                        End If
                    Next itemLoop
                Else
                    ' Sector crossing 0: an angle counts when it lies on either arc, after the
                    ' start or before the end, with the same edge rules as above. With start 350
                    ' and end 35, both 355 and 20 are counted.
                    For itemLoop = 1 To numAngles
                        If binIndex = 1 Then
                            If angles(itemLoop) >= binStart Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                            If angles(itemLoop) <= binEnd Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                        ElseIf binIndex = plot.RawDataBins Then
                            If angles(itemLoop) > binStart Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                            If angles(itemLoop) < binEnd Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                        Else
                            If angles(itemLoop) > binStart Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                            If angles(itemLoop) <= binEnd Then
                                binCounts(binIndex, angleGroups(itemLoop)) = binCounts(binIndex, angleGroups(itemLoop)) + 1
                                binCount = binCount + 1
                            End If
                        End If
                    Next itemLoop
                End If
                ' The next sector begins exactly where this one ended, and its end is wrapped the
                ' same way.
                binStart = binEnd
                binEnd = binEnd + binWidth
                NormalizeAngle(binEnd)
                ' maxBinCount is the largest sector total over all groups; it sets the spacing of
                ' every stack.
                If binCount > maxBinCount Then
                    maxBinCount = binCount
                End If
            Next binIndex
            ' Each counted angle gets one stack slot; slots are filled sector by sector and group
            ' by group.
            ReDim binAngles(numAngles)
            ReDim binGroups(numAngles)
            ReDim jitter(numAngles)
            itemIndex = 0
            For binLoop = 1 To plot.RawDataBins
                ' Within a sector the stack position keeps counting across groups, so group 1
                ' points sit nearest the radius and higher groups continue outward.
                stackIndex = 0
                For groupLoop = 1 To maxGroup
                    If binCounts(binLoop, groupLoop) >= 1 Then
                        For stackLoop = 1 To binCounts(binLoop, groupLoop)
                            stackIndex = stackIndex + 1
                            itemIndex = itemIndex + 1
                            ' Sector centre is half a sector, plus the sectors before it, plus the
                            ' offset. With 8 bins and offset 0, sector 3 centres at 22.5 + 90 =
                            ' 112.5 degrees.
                            binCenter = 360 / (2 * plot.RawDataBins) + (binLoop - 1) * 360 / plot.RawDataBins + plot.BinOffsetData
                            NormalizeAngle(binCenter)
                            binAngles(itemIndex) = binCenter
                            binGroups(itemIndex) = groupLoop
                            ' Stack positions run linearly from 0 to plotScale * RawDataWidth.
                            ' With maxBinCount 5, width 10 and scale 1 the five points sit at
                            ' jitter 0, 2.5, 5, 7.5 and 10. When no sector holds more than one
                            ' point, every jitter is 0.
                            If maxBinCount > 1 Then
                                jitter(itemIndex) = (stackIndex - 1) * plotScale * plot.RawDataWidth / (maxBinCount - 1)
                            Else
                                jitter(itemIndex) = 0.0F
                            End If
                        Next stackLoop
                    End If
                Next groupLoop
            Next binLoop
        Else
            ' Exact-angle mode: every angle gets weight 1, so the summed weight of a distinct
            ' angle equals its number of points.
            numUnique = 0
            ReDim uniqueValues(0)
            ReDim uniqueCounts(0)
            ReDim weights(numAngles)
            For weightIndex = 1 To numAngles
                weights(weightIndex) = 1.0
            Next weightIndex
            ' The outputs are read below as the number of distinct angles, their values and their
            ' counts, stored from index 1.
            AppHelpers.SumByUniqueValue(numAngles, angles, weights, numUnique, uniqueValues, uniqueCounts, total)
            ' maxCount, the tallest stack over all groups, scales the spacing in the same way
            ' maxBinCount does in sector mode.
            maxCount = CInt(uniqueCounts.Max())
            ReDim groupCounts(numUnique, maxGroup)
            ' With several groups, each group is tallied on its own and its counts are matched
            ' back to the overall distinct angles with Array.IndexOf. A match at index 0 is
            ' ignored because entries begin at 1.
            If maxGroup > 1 Then
                ReDim groupAngles(numAngles)
                groupUnique = 0
                ReDim groupValues(0)
                ReDim groupSums(0)
                For groupTally = 1 To maxGroup
                    ReDim groupAngles(numAngles)
                    ReDim weights(numAngles)
                    For angleLoop = 1 To numAngles
                        If angleGroups(angleLoop) = groupTally Then
                            groupN = groupN + 1
                            groupAngles(groupN) = angles(angleLoop)
                            weights(groupN) = 1.0
                        End If
                    Next angleLoop
                    ReDim Preserve groupAngles(groupN)
                    ReDim Preserve weights(groupN)
                    AppHelpers.SumByUniqueValue(groupN, groupAngles, weights, groupUnique, groupValues, groupSums, groupTotal)
                    groupMax = CInt(groupSums.Max())
                    For uniqueLoop = 1 To numUnique
                        matchIndex = Array.IndexOf(groupValues, uniqueValues(uniqueLoop))
                        If matchIndex > 0 Then
                            groupCounts(uniqueLoop, groupTally) = CInt(groupSums(matchIndex))
                        End If
                    Next uniqueLoop
                Next groupTally
            Else
                ' With one group the overall counts are already the group counts.
                For singleLoop = 1 To numUnique
                    groupCounts(singleLoop, 1) = CInt(uniqueCounts(singleLoop))
                Next singleLoop
            End If
            ReDim uniqueAngles(numAngles)
            ReDim uniqueGroups(numAngles)
            ReDim jitter(numAngles)
            uniqueItem = 0
            ' Stacks are built as in sector mode, except that each point sits at its exact angle
            ' instead of a sector centre.
            For uniqueBin = 1 To numUnique
                uniqueStack = 0
                For uniqueGroup = 1 To maxGroup
                    If groupCounts(uniqueBin, uniqueGroup) >= 1 Then
                        For uniqueStackLoop = 1 To groupCounts(uniqueBin, uniqueGroup)
                            uniqueStack = uniqueStack + 1
                            uniqueItem = uniqueItem + 1
                            uniqueAngles(uniqueItem) = CSng(uniqueValues(uniqueBin))
                            uniqueGroups(uniqueItem) = uniqueGroup
                            If maxCount > 1 Then
                                jitter(uniqueItem) = (uniqueStack - 1) * plotScale * plot.RawDataWidth / (maxCount - 1)
                            Else
                                jitter(uniqueItem) = 0.0F
                            End If
                        Next uniqueStackLoop
                    End If
                Next uniqueGroup
            Next uniqueBin
        End If
        ' Draw loop: stack slots are read in the order they were filled, with cancellation polled
        ' every 1000 points.
        For drawIndex = 1 To numAngles
            If drawIndex Mod 1000 = 0 Then
                If worker.CancellationPending Then
                    Exit Sub
                End If
            End If
            xValue = 0.0
            If useBins Then
                yValue = binAngles(drawIndex)
                groupIndex = binGroups(drawIndex)
            Else
                yValue = uniqueAngles(drawIndex)
                groupIndex = uniqueGroups(drawIndex)
            End If
            jitterValue = jitter(drawIndex)
            If groupIndex = 0 Then
                groupIndex = 1
            End If
            If Not (xValue = -1.7E+308) And Not (yValue = -1.7E+308) Then
                ' The plot centre is data point (50, 50), taken to pixels through the X and Y axis
                ' mappings set by RenderRosePlot.
                centerX = 50.0F
                centerY = 50.0F
                pixelX = AxisGeometry.ToPixel(centerX, centerX, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                pixelY = AxisGeometry.ToPixel(centerY, centerY, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                ' The offset from the centre lies at rawRadius plus the stack jitter along the
                ' point's angle, following Direction and ReferenceAngle.
                ComputeWedgePosition(offsetX, offsetY, CSng(yValue), rawRadius, jitterValue, angleMin, angleMax, plot.Direction, plot.ReferenceAngle)
                pixelX = pixelX + offsetX
                pixelY = pixelY + offsetY
                roundedX = CInt(pixelX)
                roundedY = CInt(pixelY)
                ' Symbols come from the group's entry in plot.Symbols and are drawn at the
                ' unrounded pixel position.
                If layer = 1 AndAlso plot.Symbols.ShowSymbols = 1 Then
                    LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(groupIndex, plot.Symbols), pixelX, pixelY, canvas)
                End If
            End If
        Next drawIndex
    End Sub
    ''' <summary>
    ''' Draws each group's mean direction as a symbol (layer 12) or a line (layer 11). The mean is
    ''' circular: the sines and cosines of a group's angles are averaged, and Atan2 of the two
    ''' averages gives the direction, so angles either side of 0 do not average to 180. Groups
    ''' without points are marked with -1.7E+308 and skipped.
    ''' </summary>
    Public Sub DrawMeanMarkers(ByVal layer As Integer, ByVal data() As ChartStructures.PlotArrayType, ByVal plot As ChartStructures.RosePlotType, ByRef canvas As System.Drawing.Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim offsetX, offsetY, angleMax, angleMin As Single
        Dim fitLines As Boolean
        Dim xMaxScaled, xMinScaled, yMaxScaled, yMinScaled As Double
        Dim jitterValue As Single
        Dim groupIndex As Integer
        Dim counts() As Integer
        Dim xMaxPixel, xMinPixel, yMaxPixel, yMinPixel As Integer
        Dim meanAngles() As Double
        Dim numPoints As Integer
        Dim numGroups As Integer = plot.PlotData.NumGroups
        numPoints = plot.PlotData.N
        If numGroups < 1 Then
            numGroups = 1
        End If
        Dim groupStats(numGroups) As ChartStructures.RegressionData
        Dim counter As ChartStructures.BinCounter
        Dim plotScale As Single
        Dim cosSums(), sinSums(), sortedX() As Double
        Dim sortX As Boolean
        Dim sortedXIndex() As Integer
        Dim interiorLeft, interiorRight As Integer
        Dim xValue As Double
        Dim interiorTop As Integer
        Dim sortedY() As Double
        Dim sortY As Boolean
        Dim sortedYIndex() As Integer
        Dim interiorBottom As Integer
        Dim yValue As Double
        Dim pointIndex, meanIndex As Integer
        Dim symbolRadius As Single
        Dim symbolIndex As Integer
        Dim symbolX, symbolY, symbolSourceX, symbolSourceY, baseOffsetX, baseOffsetY, lineStartX, lineStartY, lineEndX, lineEndY, lineRadius As Single
        Dim lineIndex As Integer
        Dim linePixelX, linePixelY, lineSourceX, lineSourceY As Single
        For groupIndex = 0 To numGroups
            With groupStats(groupIndex)
                .Count = 0
                .Sx = 0.0
                .Sy = 0.0
                .SxY = 0.0
                .SXX = 0.0
                .SYY = 0.0
                .MeanX = 0.0
                .MeanY = 0.0
            End With
        Next groupIndex
        ' Per-group sums and counts are sized 0 to numGroups, and the group index left after the
        ' Abs and zero rules is used directly as their index.
        ReDim sinSums(numGroups)
        ReDim cosSums(numGroups)
        ReDim counts(numGroups)
        ReDim meanAngles(numGroups)
        sortX = False
        sortY = False
        fitLines = False
        counter.N = 0
        If sortX Then
            ReDim sortedX(numPoints)
            ReDim sortedXIndex(numPoints)
        End If
        If sortY Then
            ReDim sortedY(numPoints)
            ReDim sortedYIndex(numPoints)
        End If
        If worker.CancellationPending Then
            Exit Sub
        End If
        For pointIndex = 1 To numPoints
            If pointIndex Mod 1000 = 0 Then
                If worker.CancellationPending Then
                    Exit Sub
                End If
            End If
            xValue = AxisRangeCalculator.TransformValue(data(pointIndex).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
            yValue = AxisRangeCalculator.TransformValue(data(pointIndex).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
            groupIndex = Math.Abs(data(pointIndex).Group)
            If groupIndex = 0 Then
                groupIndex = 1
            End If
            If Not (xValue = -1.7E+308) And Not (yValue = -1.7E+308) Then
                counter.N = counter.N + 1
                If sortX Then
                    sortedX(counter.N) = xValue
                    sortedXIndex(counter.N) = pointIndex
                End If
                If sortY Then
                    sortedY(counter.N) = yValue
                    sortedYIndex(counter.N) = pointIndex
                End If
                With groupStats(groupIndex)
                    .Count = .Count + 1
                    .Sx = .Sx + xValue
                    .Sy = .Sy + yValue
                    .SxY = .SxY + xValue * yValue
                    .SXX = .SXX + xValue * xValue
                    .SYY = .SYY + yValue * yValue
                End With
                ' 6.28318530717958 is 2π, so the angle in degrees becomes radians before Sin and
                ' Cos are taken.
                sinSums(groupIndex) = sinSums(groupIndex) + System.Math.Sin(6.28318530717958 * yValue / 360.0)
                cosSums(groupIndex) = cosSums(groupIndex) + System.Math.Cos(6.28318530717958 * yValue / 360.0)
                counts(groupIndex) = counts(groupIndex) + 1
            End If
        Next pointIndex
        ' Example: angles 350 and 10 give sine sums that cancel and a positive cosine sum, so the
        ' mean is 0 degrees, where a plain average would give 180.
        For meanIndex = 1 To numGroups
            If counts(meanIndex) > 0 Then
                ' The result is converted from radians to degrees on the next line; a negative
                ' angle is left as is, since ComputeWedgePosition wraps angles itself.
                meanAngles(meanIndex) = CDbl(MathHelper.Atan2(sinSums(meanIndex) / counts(meanIndex), cosSums(meanIndex) / counts(meanIndex)))
                meanAngles(meanIndex) = 360.0 * meanAngles(meanIndex) / 6.28318530717958
            Else
                meanAngles(meanIndex) = -1.7E+308
            End If
        Next meanIndex
        If worker.CancellationPending Then
            Exit Sub
        End If
        yMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMinPixel = CInt(AxisGeometry.ToPixel(yMinScaled, yMinScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        yMaxPixel = CInt(AxisGeometry.ToPixel(yMaxScaled, yMaxScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        xMinPixel = CInt(AxisGeometry.ToPixel(xMinScaled, xMinScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        xMaxPixel = CInt(AxisGeometry.ToPixel(xMaxScaled, xMaxScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        If worker.CancellationPending Then
            Exit Sub
        End If
        interiorLeft = xMinPixel - plot.Meta.iExtend(0)
        interiorRight = xMaxPixel + plot.Meta.iExtend(1)
        interiorTop = yMaxPixel - plot.Meta.iExtend(3)
        interiorBottom = yMinPixel + plot.Meta.iExtend(2)
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        jitterValue = 0.0F
        angleMin = 0.0F
        angleMax = 360.0F
        ' Symbols sit at MeanSymbolRadius times plotScale from the centre, with no stacking
        ' jitter.
        If layer = 12 Then
            symbolRadius = plotScale * plot.MeanSymbolRadius
            For symbolIndex = 1 To numGroups
                If symbolIndex Mod 1000 = 0 Then
                    If worker.CancellationPending Then
                        Exit Sub
                    End If
                End If
                groupIndex = symbolIndex
                If groupIndex = 0 Then
                    groupIndex = 1
                End If
                If meanAngles(symbolIndex) <> -1.7E+308 Then
                    symbolSourceX = 50.0F
                    symbolSourceY = 50.0F
                    symbolX = AxisGeometry.ToPixel(symbolSourceX, symbolSourceX, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                    symbolY = AxisGeometry.ToPixel(symbolSourceY, symbolSourceY, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                    ComputeWedgePosition(offsetX, offsetY, CSng(meanAngles(symbolIndex)), symbolRadius, jitterValue, angleMin, angleMax, plot.Direction, plot.ReferenceAngle)
                    symbolX = symbolX + offsetX
                    symbolY = symbolY + offsetY
                    If plot.ShowMeanSymbols = 1 Then
                        LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(groupIndex, plot.MeanSymbols), symbolX, symbolY, canvas)
                    End If
                End If
            Next symbolIndex
        End If
        ' Lines end at MeanLineRadius times plotScale from the centre along the group's mean
        ' direction.
        If layer = 11 Then
            lineRadius = plotScale * plot.MeanLineRadius
            For lineIndex = 1 To numGroups
                If lineIndex Mod 1000 = 0 Then
                    If worker.CancellationPending Then
                        Exit Sub
                    End If
                End If
                groupIndex = lineIndex
                If groupIndex = 0 Then
                    groupIndex = 1
                End If
                If meanAngles(lineIndex) <> -1.7E+308 Then
                    lineSourceX = 50.0F
                    lineSourceY = 50.0F
                    linePixelX = AxisGeometry.ToPixel(lineSourceX, lineSourceX, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                    linePixelY = AxisGeometry.ToPixel(lineSourceY, lineSourceY, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                    ' With histogram interior objects (value 2) the line starts on the histogram
                    ' base ring instead of the centre; the end point is the same offset from the
                    ' centre in both cases.
                    If plot.InteriorObjects = 2 Then
                        ComputeHistogramPosition(plot, offsetX, offsetY, baseOffsetX, baseOffsetY, CSng(meanAngles(lineIndex)), lineRadius, jitterValue, angleMin, angleMax, plot.Direction, plot.ReferenceAngle)
                        lineStartX = linePixelX + baseOffsetX
                        lineStartY = linePixelY + baseOffsetY
                    Else
                        ComputeWedgePosition(offsetX, offsetY, CSng(meanAngles(lineIndex)), lineRadius, jitterValue, angleMin, angleMax, plot.Direction, plot.ReferenceAngle)
                        lineStartX = linePixelX
                        lineStartY = linePixelY
                    End If
                    lineEndX = linePixelX + offsetX
                    lineEndY = linePixelY + offsetY
                    If plot.ShowMeanLines = 1 Then
                        ' DrawMeanLine uses the group's line format and draws nothing when the
                        ' scaled MeanLineRadius is not positive.
                        DrawMeanLine(plot, LineRenderer.GetLineFormat(groupIndex, plot.MeanLines.Line), lineStartX, lineStartY, lineEndX, lineEndY, canvas)
                    End If
                End If
            Next lineIndex
        End If
    End Sub
    ''' <summary>
    ''' Counts angles per sector and group into InteriorObjectsBins sectors starting at BinOffset,
    ''' optionally turns the counts into percentages, and derives scaleMax, the value mapped to the
    ''' full radius. Layer 7 draws optional alternating sector fills, then one wedge or histogram
    ''' bar per sector and group. Layer 10 draws only the magnitude labels with the same scaleMax.
    ''' GroupDisplay 0 places groups side by side within a sector, 1 stacks them cumulatively, and
    ''' any other value overlays them at full width.
    ''' </summary>
    Public Sub DrawInteriorBins(ByVal layer As Integer, ByVal data() As ChartStructures.PlotArrayType, ByVal plot As ChartStructures.RosePlotType, ByRef canvas As System.Drawing.Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        Dim counter As ChartStructures.BinCounter
        Dim petalAngle As Single
        Dim sortedX() As Double
        Dim sortedXIndex() As Integer
        Dim sortedY() As Double
        Dim sortedYIndex() As Integer
        Dim binAngle, groupAngle, altAngle, binEnd, binStart As Single
        Dim binCounts(,) As Single
        Dim binWidth As Single
        Dim lineFormat1 As ChartStructures.LineGroupsStructure
        Dim angleMax, angleMin As Single
        Dim fitLines As Boolean
        Dim xMaxScaled, xMinScaled, yMaxScaled, yMinScaled As Double
        Dim altStart, petalStart As Single
        Dim angleGroups() As Integer
        Dim groupIndex As Integer
        Dim maxCount As Single
        Dim maxGroup As Integer
        Dim baseRadius As Single
        Dim fillCount, frameCount As Integer
        Dim altOrigin, petalOrigin As Single
        Dim xMaxPixel, xMinPixel, yMaxPixel, yMinPixel As Integer
        Dim lineFormat2 As ChartStructures.LineGroupsStructure
        Dim lineCount, numPoints As Integer
        Dim angles() As Double
        Dim numAngles As Integer
        Dim numGroups As Integer = plot.PlotData.NumGroups
        numPoints = plot.PlotData.N
        If numGroups < 1 Then
            numGroups = 1
        End If
        Dim radius As Single
        Dim objectsRadius As Integer
        Dim groupStats(numGroups) As ChartStructures.RegressionData
        lineCount = 0
        Dim lineFormat3 As ChartStructures.LineGroupsStructure
        Dim scaleMax As Single
        Dim angle As Double
        Dim plotScale, currentAngle, petalDrawWidth, centerX, centerY As Single
        Dim lineFormat4 As ChartStructures.LineGroupsStructure
        Dim useBins As Boolean
        Dim altIndex As Integer
        Dim centerSourceX As Single
        Dim sortX As Boolean = False
        Dim interiorLeft, interiorRight As Integer
        Dim xValue As Double
        Dim interiorBottom As Integer
        Dim centerSourceY As Single
        Dim sortY As Boolean = False
        fitLines = False
        counter.N = 0
        If sortX Then
            ReDim sortedX(numPoints)
            ReDim sortedXIndex(numPoints)
        End If
        If sortY Then
            ReDim sortedY(numPoints)
            ReDim sortedYIndex(numPoints)
        End If
        If worker.CancellationPending Then
            Exit Sub
        End If
        Dim interiorTop As Integer
        Dim yValue As Double
        Dim pointIndex, angleIndex, binIndex, itemIndex As Integer
        Dim groupTotals() As Single
        Dim totalGroup, totalBin, normBin, normGroup, maxBin, maxGroupLoop, sumBin As Integer
        Dim binSum As Single
        Dim sumGroup, altBin, petalBin, petalGroup As Integer
        Dim stackedSum As Single
        Dim stackBin, stackGroup, stackItem, otherBin, otherGroup As Integer
        For pointIndex = 1 To numPoints
            If pointIndex Mod 1000 = 0 Then
                If worker.CancellationPending Then
                    Exit Sub
                End If
            End If
            xValue = AxisRangeCalculator.TransformValue(data(pointIndex).X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
            yValue = AxisRangeCalculator.TransformValue(data(pointIndex).Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
            groupIndex = Math.Abs(data(pointIndex).Group)
            If groupIndex = 0 Then
                groupIndex = 1
            End If
            If Not (xValue = -1.7E+308) And Not (yValue = -1.7E+308) Then
                counter.N = counter.N + 1
                If sortX Then
                    sortedX(counter.N) = xValue
                    sortedXIndex(counter.N) = pointIndex
                End If
                If sortY Then
                    sortedY(counter.N) = yValue
                    sortedYIndex(counter.N) = pointIndex
                End If
                With groupStats(groupIndex)
                    .Count = .Count + 1
                    .Sx = .Sx + xValue
                    .Sy = .Sy + yValue
                    .SxY = .SxY + xValue * yValue
                    .SXX = .SXX + xValue * xValue
                    .SYY = .SYY + yValue * yValue
                End With
            End If
        Next pointIndex
        If worker.CancellationPending Then
            Exit Sub
        End If
        yMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Minimum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMinScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Minimum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(0).Ref.Maximum, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
        xMaxScaled = AxisRangeCalculator.TransformValue(plot.Axis(2).Ref.Maximum, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
        yMinPixel = CInt(AxisGeometry.ToPixel(yMinScaled, yMinScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        yMaxPixel = CInt(AxisGeometry.ToPixel(yMaxScaled, yMaxScaled, plot.Axis(0).Intercept, plot.Axis(0).Slope))
        xMinPixel = CInt(AxisGeometry.ToPixel(xMinScaled, xMinScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        xMaxPixel = CInt(AxisGeometry.ToPixel(xMaxScaled, xMaxScaled, plot.Axis(2).Intercept, plot.Axis(2).Slope))
        fillCount = 0
        If worker.CancellationPending Then
            Exit Sub
        End If
        lineFormat2 = Nothing
        lineFormat3 = Nothing
        lineFormat4 = Nothing
        lineFormat1 = Nothing
        frameCount = 0
        interiorLeft = xMinPixel - plot.Meta.iExtend(0)
        interiorRight = xMaxPixel + plot.Meta.iExtend(1)
        interiorTop = yMaxPixel - plot.Meta.iExtend(3)
        interiorBottom = yMinPixel + plot.Meta.iExtend(2)
        objectsRadius = plot.InteriorObjectsRadius
        angleMin = 0.0F
        angleMax = 360.0F
        maxGroup = 0
        numAngles = 0
        ReDim angles(numPoints)
        ReDim angleGroups(numPoints)
        ' Angle collection and wrapping match DrawDataPoints: untransformed Y values wrapped into
        ' 0..360, with their raw group numbers kept as count indices.
        For angleIndex = 1 To numPoints
            angle = CDbl(data(angleIndex).Y)
            If angle <> -1.7E+308 Then
                numAngles = numAngles + 1
                If angle > 360.0 Then
                    Do
                        angle = angle - 360.0
                    Loop Until angle <= 360.0
                End If
                If angle < 0.0 Then
                    Do
                        angle = angle + 360.0
                    Loop Until angle >= 0.0
                End If
                angles(numAngles) = angle
                angleGroups(numAngles) = data(angleIndex).Group
                If data(angleIndex).Group > maxGroup Then
                    maxGroup = data(angleIndex).Group
                End If
            End If
        Next angleIndex
        ReDim Preserve angles(numAngles)
        ReDim Preserve angleGroups(numAngles)
        useBins = True
        ' Sector width, for example 30 degrees for 12 bins; counts are Single so they can become
        ' percentages below.
        binWidth = 360.0 / plot.InteriorObjectsBins
        ReDim binCounts(plot.InteriorObjectsBins, maxGroup)
        binStart = plot.BinOffset
        binEnd = binStart + binWidth
        NormalizeAngle(binEnd)
        ' Edge rules match DrawDataPoints. The first sector is closed at both ends, the last open
        ' at both, and the rest open below and closed above. A sector crossing 0 takes angles from
        ' either arc.
        For binIndex = 1 To plot.InteriorObjectsBins
            For itemIndex = 1 To numAngles
                If binEnd > binStart Then
                    If binIndex = 1 Then
                        If angles(itemIndex) >= binStart Then
                            If angles(itemIndex) <= binEnd Then
                                binCounts(binIndex, angleGroups(itemIndex)) += 1
                            End If
                        End If
                    ElseIf binIndex = plot.InteriorObjectsBins Then
                        If angles(itemIndex) > binStart Then
                            If angles(itemIndex) < binEnd Then
                                binCounts(binIndex, angleGroups(itemIndex)) += 1
                            End If
                        End If
                    Else
                        If angles(itemIndex) > binStart Then
                            If angles(itemIndex) <= binEnd Then
                                binCounts(binIndex, angleGroups(itemIndex)) += 1
                            End If
                        End If
                    End If
                Else
                    If binIndex = 1 Then
                        If angles(itemIndex) >= binStart Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                        If angles(itemIndex) <= binEnd Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                    ElseIf binIndex = plot.InteriorObjectsBins Then
                        If angles(itemIndex) > binStart Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                        If angles(itemIndex) < binEnd Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                    Else
                        If angles(itemIndex) > binStart Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                        If angles(itemIndex) <= binEnd Then
                            binCounts(binIndex, angleGroups(itemIndex)) += 1
                        End If
                    End If
                End If
            Next itemIndex
            binStart = binEnd
            binEnd = binEnd + binWidth
            NormalizeAngle(binEnd)
        Next binIndex
        maxCount = 0.0F
        ' MagnitudeType 1 rescales each group so that its sectors add up to 100: counts 2, 6, 0
        ' and 2 become 20, 60, 0 and 20. A group with no points keeps zeros instead of dividing by
        ' zero.
        If plot.MagnitudeType = 1 Then
            ReDim groupTotals(maxGroup)
            For totalGroup = 1 To maxGroup
                For totalBin = 1 To plot.InteriorObjectsBins
                    groupTotals(totalGroup) = groupTotals(totalGroup) + binCounts(totalBin, totalGroup)
                Next totalBin
            Next totalGroup
            For normBin = 1 To plot.InteriorObjectsBins
                For normGroup = 1 To maxGroup
                    If groupTotals(normGroup) > 0.0F Then
                        binCounts(normBin, normGroup) = 100.0F * binCounts(normBin, normGroup) / groupTotals(normGroup)
                    Else
                        binCounts(normBin, normGroup) = 0.0F
                    End If
                Next normGroup
            Next normBin
        End If
        ' GroupDisplay 0 and 2 scale to the largest single group count. Any other value, including
        ' stacked mode 1, scales to the largest sector total, matching the cumulative radii drawn
        ' for that mode.
        Select Case plot.GroupDisplay
            Case 0, 2
                For maxBin = 1 To plot.InteriorObjectsBins
                    For maxGroupLoop = 1 To maxGroup
                        If binCounts(maxBin, maxGroupLoop) > maxCount Then
                            maxCount = binCounts(maxBin, maxGroupLoop)
                        End If
                    Next maxGroupLoop
                Next maxBin
            Case Else
                For sumBin = 1 To plot.InteriorObjectsBins
                    binSum = 0.0F
                    For sumGroup = 1 To maxGroup
                        binSum = binSum + binCounts(sumBin, sumGroup)
                    Next sumGroup
                    If binSum > maxCount Then
                        maxCount = binSum
                    End If
                Next sumBin
        End Select
        ' An InteriorObjectsMax of 0 asks for a rounded automatic maximum, so 37 becomes 40; any
        ' other value is used as given, and counts above it draw past the full radius.
        If plot.InteriorObjectsMax = 0 Then
            scaleMax = RoundToNiceStep(maxCount)
        Else
            scaleMax = plot.InteriorObjectsMax
        End If
        ' Sectors are laid out from 360 minus ReferenceAngle; petalOrigin keeps that starting
        ' angle for mirroring when Direction is 0.
        currentAngle = 360 - plot.ReferenceAngle
        petalOrigin = currentAngle
        ' binAngle is the full sector width shared by the alternate fills and all three group
        ' layouts.
        binAngle = 360.0 / plot.InteriorObjectsBins
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        centerSourceX = 50.0F
        centerSourceY = 50.0F
        ' The centre is data point (50, 50) in pixels, as in the other helpers.
        centerX = AxisGeometry.ToPixel(centerSourceX, centerSourceX, plot.Axis(2).Intercept, plot.Axis(2).Slope)
        centerY = AxisGeometry.ToPixel(centerSourceY, centerSourceY, plot.Axis(0).Intercept, plot.Axis(0).Slope)
        If layer = 7 Then
            ' Alternating fills cover every sector at full radius, swapping between fill 1 and
            ' fill 2 from one sector to the next.
            If plot.ShowAlternateBinFill <> 0 Then
                altAngle = 360 - plot.ReferenceAngle
                altOrigin = altAngle
                altIndex = 1
                For altBin = 1 To plot.InteriorObjectsBins
                    petalAngle = binAngle
                    ' Direction 0 mirrors the sector about the origin. With ReferenceAngle 0, 8
                    ' bins and offset 0, the first sector starts at 2 * 360 - (360 + 45) = 315;
                    ' with any other Direction it starts at 360 plus the offset. The GDI+ pie
                    ' methods measure these degrees clockwise from the positive x axis.
                    If plot.Direction = 0 Then
                        altStart = 2.0F * altOrigin - (altAngle + petalAngle) - plot.BinOffset
                    Else
                        altStart = altAngle + plot.BinOffset
                    End If
                    ' Full radius before the size rule applied in DrawAlternateBinFill; with
                    ' InteriorObjectsRadius 160 and plotScale 1 it is 80.74.
                    radius = plotScale * (plot.InteriorObjectsRadius / 160.0) * 80.74
                    DrawAlternateBinFill(altIndex, plot, centerX, centerY, altStart, petalAngle, radius, canvas)
                    If altIndex = 1 Then
                        altIndex = 2
                    Else
                        altIndex = 1
                    End If
                    altAngle = altAngle + petalAngle
                Next altBin
            End If
            Select Case plot.GroupDisplay
                Case 0
                    ' Side-by-side mode splits each sector among the groups: 8 bins and 3 groups
                    ' give 15 degrees per group.
                    groupAngle = binAngle / maxGroup
                    For petalBin = 1 To plot.InteriorObjectsBins
                        For petalGroup = 1 To maxGroup
                            groupIndex = petalGroup
                            If groupIndex = 0 Then
                                groupIndex = 1
                            End If
                            petalAngle = groupAngle
                            ' RosePetalWidth is a percentage of the slot; 80 on a 15-degree slot
                            ' draws 12 degrees and leaves 1.5 degrees free on each side.
                            petalDrawWidth = petalAngle * plot.RosePetalWidth / 100.0F
                            ' The free space is split evenly on both sides. With Direction not 0,
                            ' current angle 360, slot 15 and width 12, the petal starts at 361.5.
                            ' Direction 0 mirrors that about petalOrigin and subtracts the offset
                            ' instead of adding it.
                            If plot.Direction = 0 Then
                                petalStart = 2.0F * petalOrigin - (currentAngle - (petalAngle - petalDrawWidth) / 2.0F + petalAngle) - plot.BinOffset
                            Else
                                petalStart = currentAngle + (petalAngle - petalDrawWidth) / 2.0F + plot.BinOffset
                            End If
                            Select Case plot.InteriorObjects
                                Case 1
                                    ' Wedge radius is the full radius times count over scaleMax,
                                    ' so a count of 20 against a scaleMax of 40 draws half the
                                    ' full radius. Cells with a zero count draw nothing.
                                    radius = plotScale * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (binCounts(petalBin, petalGroup) / scaleMax)
                                    If binCounts(petalBin, petalGroup) > 0.0F Then
                                        DrawInteriorBinWedge(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, canvas)
                                    End If
                                Case 2
                                    ' Histogram bars start on a base ring that takes
                                    ' HistogramBasePercent of the full length; the bar itself
                                    ' takes the remaining share times count over scaleMax. With
                                    ' base 20, InteriorObjectsRadius 160, plotScale 1 and a
                                    ' half-full cell, the base is about 32.05 and the bar about
                                    ' 64.11.
                                    baseRadius = plotScale * (plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * 1.985
                                    radius = plotScale * (1.0 - plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (binCounts(petalBin, petalGroup) / scaleMax) * 1.985
                                    If binCounts(petalBin, petalGroup) > 0.0F Then
                                        DrawHistogramBin(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, baseRadius, canvas)
                                    End If
                            End Select
                            ' In side-by-side mode the angle advances once per group, so the
                            ' groups of one sector together use exactly one sector width.
                            currentAngle = currentAngle + petalAngle
                        Next petalGroup
                    Next petalBin
                Case 1
                    groupAngle = binAngle
                    For stackBin = 1 To plot.InteriorObjectsBins
                        ' Stacked mode draws groups from the highest down, each at the sum of its
                        ' own and all lower groups. Counts 3, 2 and 5 for groups 1 to 3 give radii
                        ' for 10, 5 and 3 in that drawing order, so each shorter petal is painted
                        ' over a longer one and every group stays visible as a band.
                        For stackGroup = maxGroup To 1 Step -1
                            groupIndex = stackGroup
                            If groupIndex = 0 Then
                                groupIndex = 1
                            End If
                            petalAngle = groupAngle
                            petalDrawWidth = petalAngle * plot.RosePetalWidth / 100.0F
                            If plot.Direction = 0 Then
                                petalStart = 2.0F * petalOrigin - (currentAngle - (petalAngle - petalDrawWidth) / 2.0F + petalAngle) - plot.BinOffset
                            Else
                                petalStart = currentAngle + (petalAngle - petalDrawWidth) / 2.0F + plot.BinOffset
                            End If
                            stackedSum = 0.0F
                            For stackItem = 1 To stackGroup
                                stackedSum = stackedSum + binCounts(stackBin, stackItem)
                            Next stackItem
                            Select Case plot.InteriorObjects
                                Case 1
                                    radius = plotScale * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (stackedSum / scaleMax)
                                    If stackedSum > 0.0F Then
                                        DrawInteriorBinWedge(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, canvas)
                                    End If
                                Case 2
                                    baseRadius = plotScale * (plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * 1.985
                                    radius = plotScale * (1.0 - plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (stackedSum / scaleMax) * 1.985
                                    If stackedSum > 0.0F Then
                                        DrawHistogramBin(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, baseRadius, canvas)
                                    End If
                            End Select
                        Next stackGroup
                        ' Stacked petals share one slot, so the angle advances once per sector
                        ' rather than per group.
                        currentAngle = currentAngle + petalAngle
                    Next stackBin
                ' Overlay mode: each group uses the full sector width, and later groups paint over
                ' earlier ones where they overlap.
                Case Else
                    groupAngle = binAngle
                    For otherBin = 1 To plot.InteriorObjectsBins
                        For otherGroup = 1 To maxGroup
                            groupIndex = otherGroup
                            If groupIndex = 0 Then
                                groupIndex = 1
                            End If
                            petalAngle = groupAngle
                            petalDrawWidth = petalAngle * plot.RosePetalWidth / 100.0F
                            If plot.Direction = 0 Then
                                petalStart = 2.0F * petalOrigin - (currentAngle - (petalAngle - petalDrawWidth) / 2.0F + petalAngle) - plot.BinOffset
                            Else
                                petalStart = currentAngle + (petalAngle - petalDrawWidth) / 2.0F + plot.BinOffset
                            End If
                            Select Case plot.InteriorObjects
                                Case 1
                                    radius = plotScale * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (binCounts(otherBin, otherGroup) / scaleMax)
                                    If binCounts(otherBin, otherGroup) > 0.0F Then
                                        DrawInteriorBinWedge(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, canvas)
                                    End If
                                Case 2
                                    baseRadius = plotScale * (plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * 1.985
                                    radius = plotScale * (1.0 - plot.HistogramBasePercent / 100.0) * (plot.InteriorObjectsRadius / 160.0) * 80.74 * (binCounts(otherBin, otherGroup) / scaleMax) * 1.985
                                    If binCounts(otherBin, otherGroup) > 0.0F Then
                                        DrawHistogramBin(plot, groupIndex, centerX, centerY, petalStart, petalDrawWidth, radius, baseRadius, canvas)
                                    End If
                            End Select
                        Next otherGroup
                        currentAngle = currentAngle + petalAngle
                    Next otherBin
            End Select
        End If
        ' Layer 10 passes scaleMax so the labels read the same scale that the bars were drawn
        ' with.
        If layer = 10 Then
            DrawMagnitudeLabels(plot, centerX, centerY, scaleMax, canvas)
        End If
    End Sub
    ''' <summary>
    ''' Draws one rose petal as a pie slice from startAngle over sweepAngle, centred on the given
    ''' point and filled and outlined with the group's formats. The drawn size comes from radius by
    ''' a fixed rule, and the same bounding square positions fill gradients.
    ''' </summary>
    Public Sub DrawInteriorBinWedge(ByVal plot As ChartStructures.RosePlotType, ByVal groupIndex As Integer, ByVal centerX As Single, ByVal centerY As Single, ByVal startAngle As Single, ByVal sweepAngle As Single, ByVal radius As Single, ByRef canvas As System.Drawing.Graphics)
        Dim sizeFactor As Single
        Dim minSize, maxSize As Integer
        Dim border As ChartStructures.LineStructure
        Dim scaleFactor As Single
        Dim fillFormat As ChartStructures.FillFormatStructure
        Dim brushMode As Integer
        brushMode = 1
        ' The fill format comes from the group's entry in InteriorObjectsFills, with colour-bar
        ' mode switched off for this shape.
        If plot.ShowInteriorObjectsFills <> 0 Then
            fillFormat = LineRenderer.ResolveFormat(groupIndex, plot.InteriorObjectsFills)
            fillFormat.Fill.IsColorBar = False
        End If
        Dim markerSize, lineSize, doubleSize As Single
        Dim fillBrush As Brush
        Dim scale As Single
        Dim sides As Integer
        Dim diameter, innerLeft, gradientLeft, boundsLeft, gradientRight, gradientBottom, innerTop, boundsTop, gradientTop As Single
        Dim outlinePen As Pen
        If plot.ShowInteriorObjectsBorders <> 0 Then
            border = LineRenderer.GetLineFormat(groupIndex, plot.InteriorObjectsBorders.Line)
            ' When the border takes its format from the group, its colour fill is borrowed from
            ' the interior fills. That is entry 0 for a single base format, or the group's own
            ' entry if the group is within MaxGroups; past MaxGroups the border keeps its own
            ' fill.
            If plot.InteriorObjectsBorders.Line.FormatSource = BRAVATRO.Enums._ObjectFormatSource.Group Then
                If plot.InteriorObjectsFills.FormatSource = BRAVATRO.Enums._ObjectFormatSource.SingleBase Then
                    border.Fill = plot.InteriorObjectsFills.Group(0).Fill.Clone
                ElseIf groupIndex <= ReportSettings.MaxGroups Then
                    border.Fill = plot.InteriorObjectsFills.Group(groupIndex).Fill.Clone
                End If
            End If
            border.Fill.IsColorBar = False
        End If
        sizeFactor = 1.1F
        sides = 5
        minSize = 18
        maxSize = 54
        scaleFactor = 0.012F
        lineSize = 2.0F
        If fillFormat.Fill.BrushType = 2 AndAlso fillFormat.Fill.GradientType = 7 Then
            brushMode = 0
        End If
        ' Size rule: markerSize is DefaultRadius * 1.1 * radius * 0.012, at least 1, and the pie's
        ' diameter is 2 * markerSize * 30, that is 0.792 * DefaultRadius * radius. Example:
        ' DefaultRadius 10 and radius 80.74 give a diameter of about 639.5.
        markerSize = ReportSettings.DefaultRadius * sizeFactor
        scale = radius
        markerSize = markerSize * scale * scaleFactor
        lineSize = lineSize * scale * scaleFactor
        If markerSize <= 0.0F Then
            markerSize = 1.0F
        End If
        doubleSize = markerSize + markerSize
        innerLeft = centerX - markerSize
        innerTop = centerY - markerSize
        diameter = doubleSize * 30.0F
        ' The bounding square is centred on the given centre, so the slice radiates from it.
        boundsLeft = centerX - diameter / 2.0F
        boundsTop = centerY - diameter / 2.0F
        If plot.ShowInteriorObjectsFills <> 0 Then
            fillFormat.Fill.Bounds.Height = diameter
            fillFormat.Fill.Bounds.Width = diameter
            fillFormat.Fill.Bounds.X = boundsLeft
            fillFormat.Fill.Bounds.Y = boundsTop
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(fillFormat.Transparency), 1, fillFormat.Fill, fillBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' FillPie angles are in degrees measured clockwise from the positive x axis, so
            ' startAngle and sweepAngle are passed unchanged.
            canvas.FillPie(fillBrush, boundsLeft, boundsTop, diameter, diameter, startAngle, sweepAngle)
        End If
        If plot.ShowInteriorObjectsBorders <> 0 Then
            ' For gradient brushes (type 2) other than gradient type 7, the gradient bounds shrink
            ' to the box around the visible slice from the PieBounds helpers, so the gradient
            ' spans the petal rather than the whole circle. Every other brush uses the full
            ' square.
            If border.Fill.BrushType = 2 Then
                If border.Fill.GradientType = 7 Then
                    border.Fill.Bounds.Height = diameter
                    border.Fill.Bounds.Width = diameter
                    border.Fill.Bounds.X = boundsLeft
                    border.Fill.Bounds.Y = boundsTop
                Else
                    gradientLeft = ChartSymbolHelper.PieBoundsLeft(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientRight = ChartSymbolHelper.PieBoundsRight(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientBottom = ChartSymbolHelper.PieBoundsBottom(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientTop = ChartSymbolHelper.PieBoundsTop(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    border.Fill.Bounds.Height = gradientBottom - gradientTop
                    border.Fill.Bounds.Width = gradientRight - gradientLeft
                    border.Fill.Bounds.X = gradientLeft
                    border.Fill.Bounds.Y = gradientTop
                End If
            Else
                border.Fill.Bounds.Height = diameter
                border.Fill.Bounds.Width = diameter
                border.Fill.Bounds.X = boundsLeft
                border.Fill.Bounds.Y = boundsTop
            End If
            ' The fill brush is released before the same variable receives the border brush.
            If fillBrush IsNot Nothing Then
                fillBrush.Dispose()
            End If
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(border.Transparency), 1, border.Fill, fillBrush)
            outlinePen = New Pen(fillBrush, border.Style.Width)
            ChartHelpers.ApplyDashPattern(border.Style.Pattern.PatternChoice, outlinePen)
            Using outlinePen
                canvas.DrawPie(outlinePen, boundsLeft, boundsTop, diameter, diameter, startAngle, sweepAngle)
            End Using
        End If
        ' fillBrush now holds the border brush if a border was drawn, or the fill brush otherwise.
        If fillBrush IsNot Nothing Then
            fillBrush.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Draws one histogram bar: a polygon from BuildHistogramPolygon spanning startAngle to
    ''' startAngle plus sweepAngle, from baseRadius outward by radius, filled and outlined with the
    ''' group's formats. Unlike DrawInteriorBinWedge, the border's colour fill is taken from the
    ''' border format alone.
    ''' </summary>
    Public Sub DrawHistogramBin(ByVal plot As ChartStructures.RosePlotType, ByVal groupIndex As Integer, ByVal centerX As Single, ByVal centerY As Single, ByVal startAngle As Single, ByVal sweepAngle As Single, ByVal radius As Single, ByVal baseRadius As Single, ByRef canvas As System.Drawing.Graphics)
        Dim sizeFactor As Single
        Dim minSize, maxSize As Integer
        Dim border As ChartStructures.LineStructure
        Dim scaleFactor As Single
        Dim fillFormat As ChartStructures.FillFormatStructure
        Dim brushMode As Integer
        brushMode = 1
        If plot.ShowInteriorObjectsFills <> 0 Then
            fillFormat = LineRenderer.ResolveFormat(groupIndex, plot.InteriorObjectsFills)
            fillFormat.Fill.IsColorBar = False
        End If
        If plot.ShowInteriorObjectsBorders <> 0 Then
            border = LineRenderer.GetLineFormat(groupIndex, plot.InteriorObjectsBorders.Line)
            border.Fill.IsColorBar = False
        End If
        sizeFactor = 1.1F
        Dim markerSize, lineSize, doubleSize As Single
        Dim fillBrush As Brush
        Dim scale As Single
        minSize = 18
        maxSize = 54
        scaleFactor = 0.012F
        lineSize = 2.0F
        If fillFormat.Fill.BrushType = 2 AndAlso fillFormat.Fill.GradientType = 7 Then
            brushMode = 0
        End If
        markerSize = ReportSettings.DefaultRadius * sizeFactor
        ' The size rule of DrawInteriorBinWedge is applied to radius plus baseRadius; the
        ' resulting square only bounds the gradients, while the bar shape itself comes from
        ' BuildHistogramPolygon.
        scale = radius + baseRadius
        markerSize = markerSize * scale * scaleFactor
        lineSize = lineSize * scale * scaleFactor
        If markerSize <= 0.0F Then
            markerSize = 1.0F
        End If
        doubleSize = markerSize + markerSize
        Dim diameter As Single
        Dim gradientLeft, boundsLeft, gradientRight, gradientBottom As Single
        diameter = doubleSize * 30.0F
        boundsLeft = centerX - diameter / 2.0F
        Dim boundsTop As Single = centerY - diameter / 2.0F
        Dim gradientTop As Single
        Dim fillPoints() As PointF
        If plot.ShowInteriorObjectsFills <> 0 Then
            fillFormat.Fill.Bounds.Height = diameter
            fillFormat.Fill.Bounds.Width = diameter
            fillFormat.Fill.Bounds.X = boundsLeft
            fillFormat.Fill.Bounds.Y = boundsTop
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(fillFormat.Transparency), 1, fillFormat.Fill, fillBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The outline later rebuilds the same polygon from the same arguments, so fill and
            ' border line up.
            BuildHistogramPolygon(startAngle, sweepAngle, radius, baseRadius, centerX, centerY, fillPoints)
            canvas.FillPolygon(fillBrush, fillPoints)
        End If
        Dim outlinePen As Pen
        Dim borderPoints() As PointF
        If plot.ShowInteriorObjectsBorders <> 0 Then
            If border.Fill.BrushType = 2 Then
                If border.Fill.GradientType = 7 Then
                    border.Fill.Bounds.Height = diameter
                    border.Fill.Bounds.Width = diameter
                    border.Fill.Bounds.X = boundsLeft
                    border.Fill.Bounds.Y = boundsTop
                Else
                    gradientLeft = ChartSymbolHelper.PieBoundsLeft(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientRight = ChartSymbolHelper.PieBoundsRight(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientBottom = ChartSymbolHelper.PieBoundsBottom(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    gradientTop = ChartSymbolHelper.PieBoundsTop(boundsLeft, boundsTop, diameter, startAngle, sweepAngle)
                    border.Fill.Bounds.Height = gradientBottom - gradientTop
                    border.Fill.Bounds.Width = gradientRight - gradientLeft
                    border.Fill.Bounds.X = gradientLeft
                    border.Fill.Bounds.Y = gradientTop
                End If
            Else
                border.Fill.Bounds.Height = diameter
                border.Fill.Bounds.Width = diameter
                border.Fill.Bounds.X = boundsLeft
                border.Fill.Bounds.Y = boundsTop
            End If
            If fillBrush IsNot Nothing Then
                fillBrush.Dispose()
            End If
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(border.Transparency), 1, border.Fill, fillBrush)
            outlinePen = New Pen(fillBrush, border.Style.Width)
            ChartHelpers.ApplyDashPattern(border.Style.Pattern.PatternChoice, outlinePen)
            Using outlinePen
                BuildHistogramPolygon(startAngle, sweepAngle, radius, baseRadius, centerX, centerY, borderPoints)
                canvas.DrawPolygon(outlinePen, borderPoints)
            End Using
        End If
        If fillBrush IsNot Nothing Then
            fillBrush.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Moves a point by distance along an angle in degrees. Each quadrant reduces the angle to
    ''' 0..90 and restores the signs, so the result equals adding distance times the cosine and sine
    ''' of the angle; 120 degrees gives (-0.5, +0.866) times distance. Because Y is added, positive
    ''' angles turn downward on screen. Angles outside 0..360 need no wrapping, since the outer
    ''' branches hold by the same identity.
    ''' </summary>
    Public Sub OffsetPointByAngle(ByVal originX As Single, ByVal originY As Single, ByVal angle As Single, ByVal distance As Single, ByRef pointX As Single, ByRef pointY As Single)
        Dim deltaX, deltaY, angleRad, cosPart, sinPart As Single
        If angle < 90 Then
            angleRad = 6.28318530717958 * angle / 360.0
            cosPart = Math.Cos(angleRad) * distance
            deltaX = cosPart
            sinPart = Math.Sin(angleRad) * distance
            deltaY = sinPart
        ElseIf angle < 180 Then
            angleRad = 6.28318530717958 * (180 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * distance
            deltaX = -cosPart
            sinPart = Math.Sin(angleRad) * distance
            deltaY = sinPart
        ElseIf angle < 270 Then
            angleRad = 6.28318530717958 * (angle - 180) / 360.0
            cosPart = Math.Cos(angleRad) * distance
            deltaX = -cosPart
            sinPart = Math.Sin(angleRad) * distance
            deltaY = -sinPart
        Else
            angleRad = 6.28318530717958 * (360 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * distance
            deltaX = cosPart
            sinPart = Math.Sin(angleRad) * distance
            deltaY = -sinPart
        End If
        pointX = originX + deltaX
        pointY = originY + deltaY
    End Sub
    ''' <summary>
    ''' Fills one full-radius sector with alternate fill 1 or 2, chosen by altIndex, using the size
    ''' rule of DrawInteriorBinWedge. The closing Dispose expects a brush, which exists whenever
    ''' ShowAlternateBinFill is nonzero, the only case in which DrawInteriorBins calls this.
    ''' </summary>
    Public Sub DrawAlternateBinFill(ByVal altIndex As Integer, ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByVal startAngle As Single, ByVal sweepAngle As Single, ByVal radius As Single, ByRef canvas As System.Drawing.Graphics)
        Dim sizeFactor As Single
        Dim minSize, maxSize As Integer
        Dim scaleFactor As Single
        Dim binFill As ChartStructures.FillStructure
        Dim brushMode As Integer
        brushMode = 1
        Dim markerSize, lineSize, doubleSize As Single
        Dim fillBrush As Brush
        Dim scale As Single
        Dim sides As Integer
        Dim diameter, innerLeft, boundsLeft, innerTop, boundsTop As Single
        If plot.ShowAlternateBinFill <> 0 Then
            If altIndex = 1 Then
                binFill = plot.AlternateBinFill1.Clone
            Else
                binFill = plot.AlternateBinFill2.Clone
            End If
            binFill.IsColorBar = False
        End If
        sizeFactor = 1.1F
        sides = 5
        minSize = 18
        maxSize = 54
        scaleFactor = 0.012F
        lineSize = 2.0F
        If binFill.BrushType = 2 AndAlso binFill.GradientType = 7 Then
            brushMode = 0
        End If
        markerSize = ReportSettings.DefaultRadius * sizeFactor
        scale = radius
        markerSize = markerSize * scale * scaleFactor
        lineSize = lineSize * scale * scaleFactor
        If markerSize <= 0.0F Then
            markerSize = 1.0F
        End If
        doubleSize = markerSize + markerSize
        innerLeft = centerX - markerSize
        innerTop = centerY - markerSize
        diameter = doubleSize * 30.0F
        boundsLeft = centerX - diameter / 2.0F
        boundsTop = centerY - diameter / 2.0F
        If plot.ShowAlternateBinFill <> 0 Then
            binFill.Bounds.Height = diameter
            binFill.Bounds.Width = diameter
            binFill.Bounds.X = boundsLeft
            binFill.Bounds.Y = boundsTop
            ' Alpha 255 makes the sector fully opaque, whatever transparency the fill carries.
            ChartHelpers.CreateFillBrush(255, 1, binFill, fillBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            canvas.FillPie(fillBrush, boundsLeft, boundsTop, diameter, diameter, startAngle, sweepAngle)
        End If
        fillBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Outlines the reference circle, ReferenceCircleRadius times plotScale around the given
    ''' centre, with group 0 of the reference circle format. A zero radius falls back to 20.
    ''' </summary>
    Public Sub DrawReferenceCircle(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim circleFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim circleBrush As Brush
        Dim circlePen As Pen
        Dim circleRect As RectangleF
        Dim plotScale As Single
        Dim penWidth As Integer
        Dim boundsLeft, boundsTop As Single
        circleFill = plot.ReferenceCircle.Group(0).Fill.Clone
        penWidth = plot.ReferenceCircle.Group(0).Style.Width
        circleFill.IsColorBar = False
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        ' Abs makes a negative radius setting draw the same circle as its positive value.
        radius = plotScale * Math.Abs(plot.ReferenceCircleRadius)
        If radius <= 0 Then
            radius = 20.0F
        End If
        diameter = radius + radius
        boundsLeft = centerX - radius
        boundsTop = centerY - radius
        ' The gradient bounds are the circle's square grown by the pen width, half on each side,
        ' so a gradient also covers the stroke.
        circleFill.Bounds.Height = diameter + penWidth
        circleFill.Bounds.Width = diameter + penWidth
        circleFill.Bounds.X = boundsLeft - penWidth / 2.0
        circleFill.Bounds.Y = boundsTop - penWidth / 2.0
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.ReferenceCircle.Group(0).Transparency), 1, circleFill, circleBrush)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        circleRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
        circlePen = New Pen(circleBrush, penWidth)
        ChartHelpers.ApplyDashPattern(plot.ReferenceCircle.Group(0).Style.Pattern.PatternChoice, circlePen)
        canvas.DrawEllipse(circlePen, circleRect)
        circleBrush.Dispose()
        circlePen.Dispose()
    End Sub
    ''' <summary>
    ''' Outlines NumMagnitudeCircles + 1 evenly spaced circles indexed from 0, skipping any with
    ''' zero radius. With InteriorObjectsRadius 100, plotScale 1 and 4 circles, the radii are 25,
    ''' 50, 75 and 100, since index 0 is skipped. For histogram objects with base 20 they run 20,
    ''' 40, 60, 80 and 100 from the base ring outward.
    ''' </summary>
    Public Sub DrawMagnitudeCircles(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim circleFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim circleIndex As Integer
        Dim circleBrush As Brush
        Dim circlePen As Pen
        Dim plotScale As Single
        Dim penWidth As Integer
        Dim boundsLeft, boundsTop As Single
        Dim circleRect As RectangleF
        circleFill = plot.MagnitudeCircles.Group(0).Fill.Clone
        penWidth = plot.MagnitudeCircles.Group(0).Style.Width
        circleFill.IsColorBar = False
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        ' Division by NumMagnitudeCircles is floating point, so index 1 of 4 gives 0.25 of the
        ' span.
        For circleIndex = 0 To plot.NumMagnitudeCircles
            Select Case plot.InteriorObjects
                Case 2
                    radius = plotScale * Math.Abs(plot.HistogramBasePercent / 100.0 * plot.InteriorObjectsRadius + circleIndex / plot.NumMagnitudeCircles * (1.0 - plot.HistogramBasePercent / 100.0) * plot.InteriorObjectsRadius)
                Case Else
                    radius = plotScale * Math.Abs(circleIndex / plot.NumMagnitudeCircles * plot.InteriorObjectsRadius)
            End Select
            If radius > 0 Then
                diameter = radius + radius
                boundsLeft = centerX - radius
                boundsTop = centerY - radius
                ' Gradient bounds grow by the pen width as in DrawReferenceCircle.
                circleFill.Bounds.Height = diameter + penWidth
                circleFill.Bounds.Width = diameter + penWidth
                circleFill.Bounds.X = boundsLeft - penWidth / 2.0
                circleFill.Bounds.Y = boundsTop - penWidth / 2.0
                ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.MagnitudeCircles.Group(0).Transparency), 1, circleFill, circleBrush)
                canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                circleRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
                circlePen = New Pen(circleBrush, penWidth)
                ChartHelpers.ApplyDashPattern(plot.MagnitudeCircles.Group(0).Style.Pattern.PatternChoice, circlePen)
                canvas.DrawEllipse(circlePen, circleRect)
                circleBrush.Dispose()
                circlePen.Dispose()
            End If
        Next circleIndex
    End Sub
    ''' <summary>
    ''' Draws NumRadialAxes spokes from the centre out to InteriorObjectsRadius times plotScale,
    ''' with the radial line format's dash pattern and arrow caps. Spokes start at index 1, so with
    ''' 4 spokes, ReferenceAngle 0 and offset 0 they sit at 90, 180, 270 and 360. BinOffset is added
    ''' for Direction 0 and subtracted otherwise.
    ''' </summary>
    Public Sub DrawRadialAxes(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim angle As Single
        Dim axisFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim axisIndex As Integer
        Dim axisBrush As Brush
        Dim axisPen As Pen
        Dim plotScale As Single
        Dim penWidth As Integer
        Dim startX, endX, boundsLeft, startY, endY, boundsTop As Single
        Dim axisRect As RectangleF
        axisFill = plot.RadialAxesLine.Group(0).Fill.Clone
        penWidth = plot.RadialAxesLine.Group(0).Style.Width
        axisFill.IsColorBar = False
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        For axisIndex = 1 To plot.NumRadialAxes
            radius = plotScale * Math.Abs(plot.InteriorObjectsRadius)
            ' The spoke length is the same for every spoke, so a non-positive length stops all of
            ' them.
            If radius <= 0 Then
                Exit Sub
            End If
            diameter = radius + radius
            boundsLeft = centerX - radius
            boundsTop = centerY - radius
            axisFill.Bounds.Height = diameter + penWidth
            axisFill.Bounds.Width = diameter + penWidth
            axisFill.Bounds.X = boundsLeft - penWidth / 2.0
            axisFill.Bounds.Y = boundsTop - penWidth / 2.0
            startX = centerX
            startY = centerY
            If plot.Direction = 0 Then
                angle = axisIndex / plot.NumRadialAxes * 360.0 + plot.ReferenceAngle + plot.BinOffset
            Else
                angle = axisIndex / plot.NumRadialAxes * 360.0 + plot.ReferenceAngle - plot.BinOffset
            End If
            ' ComputeRadialOffset sets the end point and, for histogram objects, moves the start
            ' out to the base ring.
            ComputeRadialOffset(plot, angle, radius, startX, startY, endX, endY)
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.RadialAxesLine.Group(0).Transparency), 1, axisFill, axisBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            axisRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
            axisPen = New Pen(axisBrush, penWidth)
            ChartHelpers.ApplyDashPattern(plot.RadialAxesLine.Group(0).Style.Pattern.PatternChoice, axisPen)
            ChartHelpers.ApplyArrowCap(0, plot.RadialAxesLine.Group(0).Style.BeginArrow, axisPen)
            ChartHelpers.ApplyArrowCap(1, plot.RadialAxesLine.Group(0).Style.EndArrow, axisPen)
            canvas.DrawLine(axisPen, startX, startY, endX, endY)
            axisBrush.Dispose()
            axisPen.Dispose()
        Next axisIndex
    End Sub
    ''' <summary>
    ''' Draws ReferenceCircleNumMajorTicks tick marks evenly around the reference circle, each a
    ''' short radial line. The fill comes from the reference circle when FillSource is Axis, and
    ''' otherwise from the tick format's own fill.
    ''' </summary>
    Public Sub DrawMajorTickmarks(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim angle As Single
        Dim tickFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim tickIndex As Integer
        Dim tickBrush As Brush
        Dim tickPen As Pen
        Dim startOffset, endOffset, plotScale As Single
        Dim penWidth As Integer
        Dim startX, endX, boundsLeft, startY, endY, boundsTop As Single
        Dim tickRect As RectangleF
        If plot.ReferenceCircleMajorTickmarkFormat.FillSource = BRAVATRO.Enums._ObjectFormatSource.Axis Then
            tickFill = plot.ReferenceCircle.Group(0).Fill.Clone
        Else
            tickFill = plot.ReferenceCircleMajorTickmarkFormat.TickFill.Clone
        End If
        penWidth = plot.ReferenceCircleMajorTickmarkFormat.Width
        tickFill.IsColorBar = False
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        For tickIndex = 1 To plot.ReferenceCircleNumMajorTicks
            ' A non-positive circle radius ends the Sub, so no tick is drawn at all.
            radius = plotScale * Math.Abs(plot.ReferenceCircleRadius)
            If radius <= 0 Then
                Exit Sub
            End If
            diameter = radius + radius
            boundsLeft = centerX - radius
            boundsTop = centerY - radius
            tickFill.Bounds.Height = diameter + plot.ReferenceCircleMajorTickmarkFormat.Length
            tickFill.Bounds.Width = diameter + plot.ReferenceCircleMajorTickmarkFormat.Length
            tickFill.Bounds.X = boundsLeft - penWidth / 2.0
            tickFill.Bounds.Y = boundsTop - penWidth / 2.0
            ' Tick angles run i / N * 360 plus ReferenceAngle, so the last tick lands on 360, the
            ' same place as 0.
            angle = tickIndex / plot.ReferenceCircleNumMajorTicks * 360.0 + plot.ReferenceAngle
            ' For data types 5 and 6, ticks shift by half a sector of the seven-way and twelve-way
            ' splits that GetCompassLabel uses: 360 / 14 and 15 degrees.
            If plot.DataType = 5 Then
                angle = angle + 25.714285714285715
            End If
            If plot.DataType = 6 Then
                angle = angle + 15.0
            End If
            ' Position 2 draws the tick across the circle from Length inside to Length outside, 1
            ' only inside, and any other value only outside.
            Select Case plot.ReferenceCircleMajorTickmarkFormat.Position
                Case 2
                    startOffset = -plot.ReferenceCircleMajorTickmarkFormat.Length
                    endOffset = plot.ReferenceCircleMajorTickmarkFormat.Length
                Case 1
                    startOffset = -plot.ReferenceCircleMajorTickmarkFormat.Length
                    endOffset = 0
                Case Else
                    startOffset = 0.0F
                    endOffset = plot.ReferenceCircleMajorTickmarkFormat.Length
            End Select
            ' Both ends come from ComputeTickPoint at the circle radius plus the signed offsets.
            ComputeTickPoint(plot, angle, radius, centerX, centerY, startOffset, startX, startY)
            ComputeTickPoint(plot, angle, radius, centerX, centerY, endOffset, endX, endY)
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.ReferenceCircleMajorTickmarkFormat.Transparency), 1, tickFill, tickBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            tickRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
            tickPen = New Pen(tickBrush, penWidth)
            canvas.DrawLine(tickPen, startX, startY, endX, endY)
            tickBrush.Dispose()
            tickPen.Dispose()
        Next tickIndex
    End Sub
    ''' <summary>
    ''' Draws ReferenceCircleNumMinorTicks marks inside each major interval, splitting it into equal
    ''' parts. With 4 majors and 1 minor, the first minor tick sits at 90 + 45 = 135 degrees plus
    ''' ReferenceAngle.
    ''' </summary>
    Public Sub DrawMinorTickmarks(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim angle As Single
        Dim tickFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim majorIndex, minorIndex As Integer
        Dim tickBrush As Brush
        Dim tickPen As Pen
        Dim startOffset, endOffset, plotScale As Single
        Dim penWidth As Integer
        Dim startX, endX, boundsLeft, startY, endY, boundsTop As Single
        Dim tickRect As RectangleF
        If plot.ReferenceCircleMinorTickmarkFormat.FillSource = BRAVATRO.Enums._ObjectFormatSource.Axis Then
            tickFill = plot.ReferenceCircle.Group(0).Fill.Clone
        Else
            tickFill = plot.ReferenceCircleMinorTickmarkFormat.TickFill.Clone
        End If
        penWidth = plot.ReferenceCircleMinorTickmarkFormat.Width
        tickFill.IsColorBar = False
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        For majorIndex = 1 To plot.ReferenceCircleNumMajorTicks
            For minorIndex = 1 To plot.ReferenceCircleNumMinorTicks
                radius = plotScale * Math.Abs(plot.ReferenceCircleRadius)
                If radius <= 0 Then
                    Exit Sub
                End If
                diameter = radius + radius
                boundsLeft = centerX - radius
                boundsTop = centerY - radius
                tickFill.Bounds.Height = diameter + plot.ReferenceCircleMajorTickmarkFormat.Length
                tickFill.Bounds.Width = diameter + plot.ReferenceCircleMajorTickmarkFormat.Length
                tickFill.Bounds.X = boundsLeft - penWidth / 2.0
                tickFill.Bounds.Y = boundsTop - penWidth / 2.0
                ' Minor tick m of major i sits m / (M + 1) of an interval past major i, so M minor
                ' ticks cut each interval into M + 1 equal pieces.
                angle = majorIndex / plot.ReferenceCircleNumMajorTicks * 360.0 + minorIndex / (plot.ReferenceCircleNumMinorTicks + 1) * (360.0 / plot.ReferenceCircleNumMajorTicks) + plot.ReferenceAngle
                If plot.DataType = 5 Then
                    angle = angle + 25.714285714285715
                End If
                If plot.DataType = 6 Then
                    angle = angle + 15.0
                End If
                ' Position rules match the major ticks but use the minor tick length.
                Select Case plot.ReferenceCircleMinorTickmarkFormat.Position
                    Case 2
                        startOffset = -plot.ReferenceCircleMinorTickmarkFormat.Length
                        endOffset = plot.ReferenceCircleMinorTickmarkFormat.Length
                    Case 1
                        startOffset = -plot.ReferenceCircleMinorTickmarkFormat.Length
                        endOffset = 0
                    Case Else
                        startOffset = 0.0F
                        endOffset = plot.ReferenceCircleMinorTickmarkFormat.Length
                End Select
                ComputeTickPoint(plot, angle, radius, centerX, centerY, startOffset, startX, startY)
                ComputeTickPoint(plot, angle, radius, centerX, centerY, endOffset, endX, endY)
                ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.ReferenceCircleMinorTickmarkFormat.Transparency), 1, tickFill, tickBrush)
                canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                tickRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
                tickPen = New Pen(tickBrush, penWidth)
                canvas.DrawLine(tickPen, startX, startY, endX, endY)
                tickBrush.Dispose()
                tickPen.Dispose()
            Next minorIndex
        Next majorIndex
    End Sub
    ''' <summary>
    ''' Returns the point at radius plus offset from the centre along an angle in degrees, with Y
    ''' subtracted so angles turn counterclockwise on screen; 90 degrees points straight up.
    ''' ComputeWedgePosition adds its Y offset instead and so turns the other way.
    ''' </summary>
    Public Sub ComputeTickPoint(ByVal plot As ChartStructures.RosePlotType, ByVal angle As Single, ByVal radius As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal offset As Single, ByRef pointX As Single, ByRef pointY As Single)
        ' Wrapping brings the angle into 0..360 before the quadrant test.
        If angle > 360.0 Then
            Do
                angle = angle - 360.0
            Loop Until angle <= 360.0
        End If
        If angle < 0.0 Then
            Do
                angle = angle + 360.0
            Loop Until angle >= 0.0
        End If
        If angle < 90.0 Then
            angle = 6.28318530717958 * angle / 360.0
            pointX = centerX + Math.Cos(angle) * (radius + offset)
            pointY = centerY - Math.Sin(angle) * (radius + offset)
        ElseIf angle < 180 Then
            angle = 6.28318530717958 * (180 - angle) / 360.0
            pointX = centerX - Math.Cos(angle) * (radius + offset)
            pointY = centerY - Math.Sin(angle) * (radius + offset)
        ElseIf angle < 270 Then
            angle = 6.28318530717958 * (angle - 180) / 360.0
            pointX = centerX - Math.Cos(angle) * (radius + offset)
            pointY = centerY + Math.Sin(angle) * (radius + offset)
        Else
            angle = 6.28318530717958 * (360 - angle) / 360.0
            pointX = centerX + Math.Cos(angle) * (radius + offset)
            pointY = centerY + Math.Sin(angle) * (radius + offset)
        End If
    End Sub
    ''' <summary>
    ''' Sets the end point at radius from the start along the angle, turning counterclockwise on
    ''' screen like ComputeTickPoint. For histogram objects (InteriorObjects 2) the start then moves
    ''' outward by HistogramBasePercent of the radius, so a spoke of radius 100 with base 20 runs
    ''' from 20 to 100.
    ''' </summary>
    Public Sub ComputeRadialOffset(ByVal plot As ChartStructures.RosePlotType, ByVal angle As Single, ByVal radius As Single, ByRef startX As Single, ByRef startY As Single, ByRef endX As Single, ByRef endY As Single)
        If angle > 360.0 Then
            Do
                angle = angle - 360.0
            Loop Until angle <= 360.0
        End If
        If angle < 0.0 Then
            Do
                angle = angle + 360.0
            Loop Until angle >= 0.0
        End If
        If angle < 90.0 Then
            angle = 6.28318530717958 * angle / 360.0
            endX = startX + Math.Cos(angle) * radius
            endY = startY - Math.Sin(angle) * radius
            If plot.InteriorObjects = 2 Then
                startX = startX + Math.Cos(angle) * radius * plot.HistogramBasePercent / 100.0
                startY = startY - Math.Sin(angle) * radius * plot.HistogramBasePercent / 100.0
            End If
        ElseIf angle < 180 Then
            angle = 6.28318530717958 * (180 - angle) / 360.0
            endX = startX - Math.Cos(angle) * radius
            endY = startY - Math.Sin(angle) * radius
            If plot.InteriorObjects = 2 Then
                startX = startX - Math.Cos(angle) * radius * plot.HistogramBasePercent / 100.0
                startY = startY - Math.Sin(angle) * radius * plot.HistogramBasePercent / 100.0
            End If
        ElseIf angle < 270 Then
            angle = 6.28318530717958 * (angle - 180) / 360.0
            endX = startX - Math.Cos(angle) * radius
            endY = startY + Math.Sin(angle) * radius
            If plot.InteriorObjects = 2 Then
                startX = startX - Math.Cos(angle) * radius * plot.HistogramBasePercent / 100.0
                startY = startY + Math.Sin(angle) * radius * plot.HistogramBasePercent / 100.0
            End If
        Else
            angle = 6.28318530717958 * (360 - angle) / 360.0
            endX = startX + Math.Cos(angle) * radius
            endY = startY + Math.Sin(angle) * radius
            If plot.InteriorObjects = 2 Then
                startX = startX + Math.Cos(angle) * radius * plot.HistogramBasePercent / 100.0
                startY = startY + Math.Sin(angle) * radius * plot.HistogramBasePercent / 100.0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Optionally draws the magnitude line from the centre at MagnitudeLabelAngle, then writes one
    ''' value label per magnitude circle at that same angle. Values are scaleMax times i /
    ''' NumMagnitudeCircles. For percentage magnitudes (type 1) they are divided by 100, so scaleMax
    ''' 40 with 4 circles gives 0.1, 0.2, 0.3 and 0.4.
    ''' </summary>
    Public Sub DrawMagnitudeLabels(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByVal scaleMax As Single, ByRef canvas As System.Drawing.Graphics)
        Dim labelAngle, radius, diameter As Single
        Dim magnitudeIndex As Integer
        Dim lineStartX, lineEndX, lineStartY, lineEndY As Single
        Dim maxValue, minValue As Double
        Dim plotScale As Single
        Dim firstIndex As Integer
        Dim labelLine As ChartStructures.TextLineStructure
        Dim textHeight, textWidth As Single
        Dim labelValue As Double
        Dim labelX, boundsLeft, labelY, boundsTop As Single
        Dim lineFill As ChartStructures.FillStructure
        Dim lineBrush As Brush
        Dim linePen As Pen
        Dim lineRect As RectangleF
        Dim penWidth As Integer
        labelLine = plot.MagnitudeLabelFont.Clone
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        labelAngle = plot.MagnitudeLabelAngle
        If plot.ShowMagnitudeLine = 1 Then
            lineFill = plot.MagnitudeLine.Group(0).Fill.Clone
            penWidth = plot.MagnitudeLine.Group(0).Style.Width
            radius = plotScale * Math.Abs(plot.InteriorObjectsRadius)
            If radius <= 0 Then
                Exit Sub
            End If
            diameter = radius + radius
            boundsLeft = centerX - radius
            boundsTop = centerY - radius
            lineFill.Bounds.Height = diameter + penWidth
            lineFill.Bounds.Width = diameter + penWidth
            lineFill.Bounds.X = boundsLeft - penWidth / 2.0
            lineFill.Bounds.Y = boundsTop - penWidth / 2.0
            lineStartX = centerX
            lineStartY = centerY
            ComputeRadialOffset(plot, labelAngle, radius, lineStartX, lineStartY, lineEndX, lineEndY)
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(plot.MagnitudeLine.Group(0).Transparency), 1, lineFill, lineBrush)
            canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            lineRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
            linePen = New Pen(lineBrush, penWidth)
            ChartHelpers.ApplyDashPattern(plot.MagnitudeLine.Group(0).Style.Pattern.PatternChoice, linePen)
            ChartHelpers.ApplyArrowCap(0, plot.MagnitudeLine.Group(0).Style.BeginArrow, linePen)
            ChartHelpers.ApplyArrowCap(1, plot.MagnitudeLine.Group(0).Style.EndArrow, linePen)
            canvas.DrawLine(linePen, lineStartX, lineStartY, lineEndX, lineEndY)
            lineBrush.Dispose()
            linePen.Dispose()
        End If
        ' Index 0 is labelled only for histograms, where it marks the base ring.
        If plot.InteriorObjects = 2 Then
            firstIndex = 0
        Else
            firstIndex = 1
        End If
        ' A first pass finds the smallest and largest label values so automatic decimals fit their
        ' spread; when all values are equal, no decimals are used.
        minValue = 1.0E+308
        maxValue = -1.0E+308
        For magnitudeIndex = firstIndex To plot.NumMagnitudeCircles
            If plot.MagnitudeType = 1 Then
                labelValue = scaleMax * magnitudeIndex / plot.NumMagnitudeCircles / 100.0F
            Else
                labelValue = scaleMax * magnitudeIndex / plot.NumMagnitudeCircles
            End If
            If labelValue > maxValue Then
                maxValue = labelValue
            End If
            If labelValue < minValue Then
                minValue = labelValue
            End If
        Next magnitudeIndex
        If plot.MagnitudeLabelFormat.DecimalsAuto Then
            If maxValue > minValue Then
                LineRenderer.SetAutoDecimals(minValue, maxValue, plot.MagnitudeLabelFormat)
            Else
                plot.MagnitudeLabelFormat.NumDecimals = 0
            End If
        Else
            plot.MagnitudeLabelFormat.NumDecimals = plot.MagnitudeLabelFormat.NumCustomDecimals
        End If
        ' The number format strings are rebuilt after the decimals are settled and before any
        ' label is formatted.
        plot.MagnitudeLabelFormat.BuildFormatStrings()
        For magnitudeIndex = firstIndex To plot.NumMagnitudeCircles
            If plot.MagnitudeType = 1 Then
                labelLine.Text = Format(scaleMax * magnitudeIndex / plot.NumMagnitudeCircles / 100.0F, plot.MagnitudeLabelFormat.OutNumberFormatString)
            Else
                labelLine.Text = Format(scaleMax * magnitudeIndex / plot.NumMagnitudeCircles, plot.MagnitudeLabelFormat.OutNumberFormatString)
            End If
            ' Text is measured first because ComputeLabelPosition centres the label on its point.
            TextMeasurer.MeasureText(labelLine, textWidth, textHeight, canvas)
            Select Case plot.InteriorObjects
                Case 2
                    ' Same radius rule as DrawMagnitudeCircles, so each label sits on its circle.
                    ' A base circle of zero radius is skipped. Any other non-positive radius ends
                    ' labelling for all remaining circles.
                    radius = plotScale * Math.Abs(plot.HistogramBasePercent / 100.0 * plot.InteriorObjectsRadius + magnitudeIndex / plot.NumMagnitudeCircles * (1.0 - plot.HistogramBasePercent / 100.0) * plot.InteriorObjectsRadius)
                Case Else
                    radius = plotScale * Math.Abs(magnitudeIndex / plot.NumMagnitudeCircles * plot.InteriorObjectsRadius)
            End Select
            If radius <= 0 AndAlso magnitudeIndex = 0 Then
                Continue For
            End If
            If radius <= 0 Then
                Exit Sub
            End If
            diameter = radius + radius
            boundsLeft = centerX - radius
            boundsTop = centerY - radius
            ' Each label is centred on its circle along MagnitudeLabelAngle and then moved by the
            ' configured horizontal and vertical shifts.
            ComputeLabelPosition(labelAngle, radius, centerX, centerY, textWidth, textHeight, plot.MagnitudeLabelShiftHorizontal, plot.MagnitudeLabelShiftVertical, labelX, labelY)
            AxisRangeCalculator.DrawText(labelLine, textWidth, textHeight, CInt(labelX), CInt(labelY), 1, canvas)
        Next magnitudeIndex
    End Sub
    ''' <summary>
    ''' Writes one label per major tick just outside the reference circle. Two passes walk the same
    ''' angles: the first finds the numeric value range for automatic decimals, and the second
    ''' formats, measures and places each label. Data types 3, 5 and 6 use named sectors and skip
    ''' the numeric format.
    ''' </summary>
    Public Sub DrawReferenceCircleLabels(ByVal plot As ChartStructures.RosePlotType, ByVal centerX As Single, ByVal centerY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim tickAngle, labelValue, displayAngle, radius, diameter As Single
        Dim tickIndex As Integer
        Dim maxValue, minValue As Double
        Dim radiusOffset, plotScale As Single
        Dim labelLine As ChartStructures.TextLineStructure
        Dim textHeight, textWidth, labelX, boundsLeft, labelY, boundsTop As Single
        labelLine = plot.ReferenceCircleLabelFont.Clone
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        minValue = 1.0E+308
        maxValue = -1.0E+308
        For tickIndex = 1 To plot.ReferenceCircleNumMajorTicks
            ' Label angles start at 0 and step by 360 / N, the same set the major ticks use, since
            ' the last major tick at 360 coincides with 0.
            tickAngle = 360 * (tickIndex - 1) / plot.ReferenceCircleNumMajorTicks
            If plot.DataType = 5 Then
                tickAngle = tickAngle + 25.714285714285715
            End If
            If plot.DataType = 6 Then
                tickAngle = tickAngle + 15.0
            End If
            ' For a nonzero Direction the value shown is mirrored, 360 minus the angle, with 0
            ' kept as 0; the label's position still uses the unmirrored angle.
            Select Case plot.Direction
                Case 0
                    displayAngle = tickAngle
                Case Else
                    If tickAngle = 0.0F Then
                        displayAngle = tickAngle
                    Else
                        displayAngle = 360.0F - tickAngle
                    End If
            End Select
            ' Named data types contribute nothing to the numeric range.
            Select Case plot.DataType
                Case 3, 5, 6
                Case Else
                    labelValue = ConvertAngle(plot.DataType, displayAngle)
                    If labelValue > maxValue Then
                        maxValue = labelValue
                    End If
                    If labelValue < minValue Then
                        minValue = labelValue
                    End If
            End Select
        Next tickIndex
        Select Case plot.DataType
            Case 3, 5, 6
            Case Else
                If plot.ReferenceCircleLabelFormat.DecimalsAuto Then
                    If maxValue > minValue Then
                        LineRenderer.SetAutoDecimals(minValue, maxValue, plot.ReferenceCircleLabelFormat)
                    Else
                        plot.ReferenceCircleLabelFormat.NumDecimals = 0
                    End If
                Else
                    plot.ReferenceCircleLabelFormat.NumDecimals = plot.ReferenceCircleLabelFormat.NumCustomDecimals
                End If
                plot.ReferenceCircleLabelFormat.BuildFormatStrings()
        End Select
        For tickIndex = 1 To plot.ReferenceCircleNumMajorTicks
            tickAngle = 360 * (tickIndex - 1) / plot.ReferenceCircleNumMajorTicks
            If plot.DataType = 5 Then
                tickAngle = tickAngle + 25.714285714285715
            End If
            If plot.DataType = 6 Then
                tickAngle = tickAngle + 15.0
            End If
            Select Case plot.Direction
                Case 0
                    displayAngle = tickAngle
                Case Else
                    If tickAngle = 0.0F Then
                        displayAngle = tickAngle
                    Else
                        displayAngle = 360.0F - tickAngle
                    End If
            End Select
            Select Case plot.DataType
                Case 3, 5, 6
                    ' Named label for the shown angle; for type 3, 100 degrees picks the fifth of
                    ' its sixteen names.
                    labelLine.Text = GetCompassLabel(plot.DataType, displayAngle)
                Case Else
                    labelValue = ConvertAngle(plot.DataType, displayAngle)
                    labelLine.Text = Format(labelValue, plot.ReferenceCircleLabelFormat.OutNumberFormatString)
            End Select
            labelLine.HortAlign(0) = 0
            labelLine.VertAlign(0) = 0
            TextMeasurer.MeasureText(labelLine, textWidth, textHeight, canvas)
            ' The margin is looked up at tickAngle plus ReferenceAngle for Direction 0, and at 360
            ' minus tickAngle plus ReferenceAngle otherwise.
            Select Case plot.Direction
                Case 0
                    radiusOffset = GetLabelOffset(tickAngle + plot.ReferenceAngle, textWidth, textHeight)
                Case Else
                    radiusOffset = GetLabelOffset(360.0F - tickAngle + plot.ReferenceAngle, textWidth, textHeight)
            End Select
            ' The label radius is the circle radius plus the configured extra distance plus that
            ' margin, all scaled; a non-positive result ends labelling.
            radius = plotScale * Math.Abs(plot.ReferenceCircleRadius + plot.ReferenceCircleLabelRadiusAdd + radiusOffset)
            If radius <= 0 Then
                Exit Sub
            End If
            diameter = radius + radius
            boundsLeft = centerX - radius
            boundsTop = centerY - radius
            ' Labels are centred on their point with no extra shift.
            ComputeLabelPosition(tickAngle + plot.ReferenceAngle, radius, centerX, centerY, textWidth, textHeight, 0, 0, labelX, labelY)
            AxisRangeCalculator.DrawText(labelLine, textWidth, textHeight, CInt(labelX), CInt(labelY), 1, canvas)
        Next tickIndex
    End Sub
    ''' <summary>
    ''' Maps an angle in degrees to a sector name. Type 3 uses sixteen 22.5-degree sectors centred
    ''' on multiples of 22.5, so 0 to 11.25 and anything above 348.75 share the first name. Type 6
    ''' uses twelve 30-degree sectors from 0, and type 5 uses seven equal sectors from 0. Upper
    ''' bounds are inclusive, so 30 falls in type 6's first sector. Other types return the angle as
    ''' text.
    ''' </summary>
    Public Function GetCompassLabel(ByVal dataType As Integer, ByVal angle As Single) As String
        Select Case dataType
            Case 3
                If angle <= 11.25 Then
                    Return StringTable2.GetText(276859)
                ElseIf angle <= 33.75 Then
                    Return StringTable2.GetText(536447)
                ElseIf angle <= 56.25 Then
                    Return StringTable2.GetText(536454)
                ElseIf angle <= 78.75 Then
                    Return StringTable2.GetText(536459)
                ElseIf angle <= 101.25 Then
                    Return StringTable2.GetText(513502)
                ElseIf angle <= 123.75 Then
                    Return StringTable2.GetText(536466)
                ElseIf angle <= 146.25 Then
                    Return StringTable2.GetText(536473)
                ElseIf angle <= 168.75 Then
                    Return StringTable2.GetText(536478)
                ElseIf angle <= 191.25 Then
                    Return StringTable2.GetText(506202)
                ElseIf angle <= 213.75 Then
                    Return StringTable2.GetText(536485)
                ElseIf angle <= 236.25 Then
                    Return StringTable2.GetText(536492)
                ElseIf angle <= 258.75 Then
                    Return StringTable2.GetText(536497)
                ElseIf angle <= 281.25 Then
                    Return StringTable2.GetText(166492)
                ElseIf angle <= 303.75 Then
                    Return StringTable2.GetText(536504)
                ElseIf angle <= 326.25 Then
                    Return StringTable2.GetText(532155)
                ElseIf angle <= 348.75 Then
                    Return StringTable2.GetText(536511)
                Else
                    Return StringTable2.GetText(276859)
                End If
            Case 6
                If angle <= 30.0 Then
                    Return StringTable2.GetText(505711)
                ElseIf angle <= 60.0 Then
                    Return StringTable2.GetText(505726)
                ElseIf angle <= 90.0 Then
                    Return StringTable2.GetText(505743)
                ElseIf angle <= 120.0 Then
                    Return StringTable2.GetText(505754)
                ElseIf angle <= 150.0 Then
                    Return StringTable2.GetText(505765)
                ElseIf angle <= 180.0 Then
                    Return StringTable2.GetText(505772)
                ElseIf angle <= 210.0 Then
                    Return StringTable2.GetText(505781)
                ElseIf angle <= 240.0 Then
                    Return StringTable2.GetText(505790)
                ElseIf angle <= 270.0 Then
                    Return StringTable2.GetText(505803)
                ElseIf angle <= 300.0 Then
                    Return StringTable2.GetText(505822)
                ElseIf angle <= 330.0 Then
                    Return StringTable2.GetText(505837)
                Else
                    Return StringTable2.GetText(505854)
                End If
            Case 5
                If angle <= (360.0 / 7.0) Then
                    Return StringTable2.GetText(536518)
                ElseIf angle <= (360.0 * 2.0 / 7.0) Then
                    Return StringTable2.GetText(536531)
                ElseIf angle <= (360.0 * 3.0 / 7.0) Then
                    Return StringTable2.GetText(536546)
                ElseIf angle <= (360.0 * 4.0 / 7.0) Then
                    Return StringTable2.GetText(536565)
                ElseIf angle <= (360.0 * 5.0 / 7.0) Then
                    Return StringTable2.GetText(536582)
                ElseIf angle <= (360.0 * 6.0 / 7.0) Then
                    Return StringTable2.GetText(536595)
                Else
                    Return StringTable2.GetText(536612)
                End If
            Case Else
                Return CStr(angle)
        End Select
    End Function
    ''' <summary>
    ''' Returns an extra label distance chosen from the wrapped angle in 15-degree bands. Near 0 and
    ''' 180 it is mostly a fraction of the text width, near 90 and 270 mostly a fraction of the text
    ''' height, with smaller divisors giving larger margins. Example: text 60 wide and 18 high gives
    ''' 6 at 10 degrees and 1.8 at 80 degrees.
    ''' </summary>
    Public Function GetLabelOffset(ByVal angle As Single, ByVal textWidth As Single, ByVal textHeight As Single) As Single
        Dim normalized As Single
        normalized = angle
        If normalized > 360.0 Then
            Do
                normalized = normalized - 360.0
            Loop Until normalized <= 360.0
        End If
        If normalized < 0.0 Then
            Do
                normalized = normalized + 360.0
            Loop Until normalized >= 0.0
        End If
        Dim verticalDivisor As Single
        Dim lowerDivisorA As Single = 5.0F
        Dim lowerDivisorB As Single = 5.0F
        verticalDivisor = 9.0F
        Dim offset, diagonalDivisor As Single
        Dim horizontalDivisor As Single = 9.0F
        Dim wideDivisor As Single = 10.0F
        diagonalDivisor = 12.0F
        If normalized < 15.0 Then
            offset = textWidth / wideDivisor
        ElseIf normalized < 30.0 Then
            offset = textWidth / horizontalDivisor
        ElseIf normalized < 45.0 Then
            offset = textWidth / (diagonalDivisor - 1)
        ElseIf normalized < 60.0 Then
            offset = textHeight / (verticalDivisor - 1)
        ElseIf normalized < 75.0 Then
            offset = textHeight / verticalDivisor
        ElseIf normalized < 90.0 Then
            offset = textHeight / (verticalDivisor + 1)
        ElseIf normalized < 105.0 Then
            offset = textHeight / (verticalDivisor + 1)
        ElseIf normalized < 120.0 Then
            offset = textHeight / verticalDivisor
        ElseIf normalized < 135.0 Then
            offset = textHeight / (verticalDivisor - 1)
        ElseIf normalized < 150.0 Then
            offset = textWidth / (diagonalDivisor - 1)
        ElseIf normalized < 165.0 Then
            offset = textWidth / horizontalDivisor
        ElseIf normalized < 180.0 Then
            offset = textWidth / (wideDivisor - 1)
        ElseIf normalized < 195.0 Then
            offset = textWidth / (wideDivisor - 1)
        ElseIf normalized < 210.0 Then
            offset = textWidth / horizontalDivisor
        ElseIf normalized < 225.0 Then
            offset = textWidth / wideDivisor
        ElseIf normalized < 240.0 Then
            offset = textHeight / (lowerDivisorB + 1)
        ElseIf normalized < 255.0 Then
            offset = textWidth / (horizontalDivisor + 1)
        ElseIf normalized < 270.0 Then
            offset = textHeight / verticalDivisor
        ElseIf normalized < 285.0 Then
            offset = textHeight / verticalDivisor
        ElseIf normalized < 300.0 Then
            offset = textHeight / (lowerDivisorA + 1)
        ElseIf normalized < 315.0 Then
            offset = textHeight / (lowerDivisorB + 1)
        ElseIf normalized < 330.0 Then
            offset = textWidth / (wideDivisor - 1)
        ElseIf normalized < 345.0 Then
            offset = textWidth / horizontalDivisor
        Else
            offset = textWidth / wideDivisor
        End If
        Return offset
    End Function
    ''' <summary>
    ''' Draws a mean-direction line with the given format's dash pattern and arrow caps. The
    ''' gradient bounds are a square of MeanLineRadius times plotScale around the start point, grown
    ''' by the pen width; a non-positive radius draws nothing.
    ''' </summary>
    Public Sub DrawMeanLine(ByVal plot As ChartStructures.RosePlotType, ByVal lineFormat As ChartStructures.LineStructure, ByVal startX As Single, ByVal startY As Single, ByVal endX As Single, ByVal endY As Single, ByRef canvas As System.Drawing.Graphics)
        Dim lineFill As ChartStructures.FillStructure
        Dim radius, diameter As Single
        Dim lineBrush As Brush
        Dim linePen As Pen
        Dim lineRect As RectangleF
        Dim plotScale As Single
        Dim penWidth As Integer
        Dim boundsLeft, boundsTop As Single
        lineFill = lineFormat.Fill.Clone
        penWidth = lineFormat.Style.Width
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        radius = plotScale * Math.Abs(plot.MeanLineRadius)
        If radius <= 0 Then
            Exit Sub
        End If
        diameter = radius + radius
        boundsLeft = startX - radius
        boundsTop = startY - radius
        lineFill.Bounds.Height = diameter + penWidth
        lineFill.Bounds.Width = diameter + penWidth
        lineFill.Bounds.X = boundsLeft - penWidth / 2.0
        lineFill.Bounds.Y = boundsTop - penWidth / 2.0
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(lineFormat.Transparency), 1, lineFill, lineBrush)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        lineRect = New RectangleF(boundsLeft, boundsTop, diameter, diameter)
        linePen = New Pen(lineBrush, penWidth)
        ChartHelpers.ApplyDashPattern(lineFormat.Style.Pattern.PatternChoice, linePen)
        ChartHelpers.ApplyArrowCap(0, lineFormat.Style.BeginArrow, linePen)
        ChartHelpers.ApplyArrowCap(1, lineFormat.Style.EndArrow, linePen)
        canvas.DrawLine(linePen, startX, startY, endX, endY)
        lineBrush.Dispose()
        linePen.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the top-left corner for a label centred on the point at radius along an angle, turning
    ''' counterclockwise on screen like ComputeTickPoint, then applies the shifts. A positive
    ''' vertical shift moves the label up.
    ''' </summary>
    Public Sub ComputeLabelPosition(ByVal angle As Single, ByVal radius As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal textWidth As Single, ByVal textHeight As Single, ByVal shiftX As Single, ByVal shiftY As Single, ByRef labelX As Single, ByRef labelY As Single)
        If angle > 360.0 Then
            Do
                angle = angle - 360.0
            Loop Until angle <= 360.0
        End If
        If angle < 0.0 Then
            Do
                angle = angle + 360.0
            Loop Until angle >= 0.0
        End If
        If angle < 90.0 Then
            angle = 6.28318530717958 * angle / 360.0
            labelX = centerX + Math.Cos(angle) * radius
            labelY = centerY - Math.Sin(angle) * radius
        ElseIf angle < 180 Then
            angle = 6.28318530717958 * (180 - angle) / 360.0
            labelX = centerX - Math.Cos(angle) * radius
            labelY = centerY - Math.Sin(angle) * radius
        ElseIf angle < 270 Then
            angle = 6.28318530717958 * (angle - 180) / 360.0
            labelX = centerX - Math.Cos(angle) * radius
            labelY = centerY + Math.Sin(angle) * radius
        Else
            angle = 6.28318530717958 * (360 - angle) / 360.0
            labelX = centerX + Math.Cos(angle) * radius
            labelY = centerY + Math.Sin(angle) * radius
        End If
        ' Half the text size is subtracted so the computed point becomes the label's centre.
        ' Example: a point at (100, 50) and text 40 by 10 give (80, 45), and a vertical shift of 5
        ' then makes it (80, 40).
        labelX = labelX - textWidth / 2.0F
        labelY = labelY - textHeight / 2.0F
        labelX = labelX + shiftX
        labelY = labelY - shiftY
    End Sub
    ''' <summary>
    ''' Rounds a maximum up to the next value of a fixed ladder. It climbs in steps of 1 to 10; from
    ''' each power of ten P it climbs in steps of P / 2 up to 5P and then in steps of P up to 10P,
    ''' up to 1,000,000. So 37 gives 40, 101 gives 150, and 4200 gives 4500. Zero or negative input
    ''' gives 1.
    ''' </summary>
    Public Function RoundToNiceStep(ByVal value As Single) As Single
        Dim result As Single
        If value <= 1 Then
            result = 1
            Return result
        End If
        If value <= 2 Then
            result = 2
            Return result
        End If
        If value <= 3 Then
            result = 3
            Return result
        End If
        If value <= 4 Then
            result = 4
            Return result
        End If
        If value <= 5 Then
            result = 5
            Return result
        End If
        If value <= 6 Then
            result = 6
            Return result
        End If
        If value <= 7 Then
            result = 7
            Return result
        End If
        If value <= 8 Then
            result = 8
            Return result
        End If
        If value <= 9 Then
            result = 9
            Return result
        End If
        If value <= 10 Then
            result = 10
            Return result
        End If
        If value <= 15 Then
            result = 15
            Return result
        End If
        If value <= 20 Then
            result = 20
            Return result
        End If
        If value <= 25 Then
            result = 25
            Return result
        End If
        If value <= 30 Then
            result = 30
            Return result
        End If
        If value <= 35 Then
            result = 35
            Return result
        End If
        If value <= 40 Then
            result = 40
            Return result
        End If
        If value <= 45 Then
            result = 45
            Return result
        End If
        If value <= 50 Then
            result = 50
            Return result
        End If
        If value <= 60 Then
            result = 60
            Return result
        End If
        If value <= 70 Then
            result = 70
            Return result
        End If
        If value <= 80 Then
            result = 80
            Return result
        End If
        If value <= 90 Then
            result = 90
            Return result
        End If
        If value <= 100 Then
            result = 100
            Return result
        End If
        If value <= 150 Then
            result = 150
            Return result
        End If
        If value <= 200 Then
            result = 200
            Return result
        End If
        If value <= 250 Then
            result = 250
            Return result
        End If
        If value <= 300 Then
            result = 300
            Return result
        End If
        If value <= 350 Then
            result = 350
            Return result
        End If
        If value <= 400 Then
            result = 400
            Return result
        End If
        If value <= 450 Then
            result = 450
            Return result
        End If
        If value <= 500 Then
            result = 500
            Return result
        End If
        If value <= 600 Then
            result = 600
            Return result
        End If
        If value <= 700 Then
            result = 700
            Return result
        End If
        If value <= 800 Then
            result = 800
            Return result
        End If
        If value <= 900 Then
            result = 900
            Return result
        End If
        If value <= 1000 Then
            result = 1000
            Return result
        End If
        If value <= 1500 Then
            result = 1500
            Return result
        End If
        If value <= 2000 Then
            result = 2000
            Return result
        End If
        If value <= 2500 Then
            result = 2500
            Return result
        End If
        If value <= 3000 Then
            result = 3000
            Return result
        End If
        If value <= 3500 Then
            result = 3500
            Return result
        End If
        If value <= 4000 Then
            result = 4000
            Return result
        End If
        If value <= 4500 Then
            result = 4500
            Return result
        End If
        If value <= 5000 Then
            result = 5000
            Return result
        End If
        If value <= 6000 Then
            result = 6000
            Return result
        End If
        If value <= 7000 Then
            result = 7000
            Return result
        End If
        If value <= 8000 Then
            result = 8000
            Return result
        End If
        If value <= 9000 Then
            result = 9000
            Return result
        End If
        If value <= 10000 Then
            result = 10000
            Return result
        End If
        If value <= 15000 Then
            result = 15000
            Return result
        End If
        If value <= 20000 Then
            result = 20000
            Return result
        End If
        If value <= 25000 Then
            result = 25000
            Return result
        End If
        If value <= 30000 Then
            result = 30000
            Return result
        End If
        If value <= 35000 Then
            result = 35000
            Return result
        End If
        If value <= 40000 Then
            result = 40000
            Return result
        End If
        If value <= 45000 Then
            result = 45000
            Return result
        End If
        If value <= 50000 Then
            result = 50000
            Return result
        End If
        If value <= 60000 Then
            result = 60000
            Return result
        End If
        If value <= 70000 Then
            result = 70000
            Return result
        End If
        If value <= 80000 Then
            result = 80000
            Return result
        End If
        If value <= 90000 Then
            result = 90000
            Return result
        End If
        If value <= 100000 Then
            result = 100000
            Return result
        End If
        If value <= 150000 Then
            result = 150000
            Return result
        End If
        If value <= 200000 Then
            result = 200000
            Return result
        End If
        If value <= 250000 Then
            result = 250000
            Return result
        End If
        If value <= 300000 Then
            result = 300000
            Return result
        End If
        If value <= 350000 Then
            result = 350000
            Return result
        End If
        If value <= 400000 Then
            result = 400000
            Return result
        End If
        If value <= 450000 Then
            result = 450000
            Return result
        End If
        If value <= 500000 Then
            result = 500000
            Return result
        End If
        If value <= 600000 Then
            result = 600000
            Return result
        End If
        If value <= 700000 Then
            result = 700000
            Return result
        End If
        If value <= 800000 Then
            result = 800000
            Return result
        End If
        If value <= 900000 Then
            result = 900000
            Return result
        End If
        If value <= 1000000 Then
            result = 1000000
            Return result
        End If
        ' Anything above 1,000,000 is returned unchanged rather than rounded.
        result = value
        Return result
    End Function
    ''' <summary>
    ''' Returns the X and Y offset from the centre for a value on the rose, at radius plus jitter.
    ''' The value is scaled from the range size to degrees, negated when direction is 0, reduced by
    ''' referenceAngle and wrapped into 0..360. Since Y is added on screen, the angle turns
    ''' clockwise. With direction 0 and referenceAngle 0, a value of 90 lands straight up; any other
    ''' direction puts it straight down.
    ''' </summary>
    Public Sub ComputeWedgePosition(ByRef offsetX As Single, ByRef offsetY As Single, ByVal value As Single, ByVal radius As Single, ByVal jitter As Single, ByVal rangeMin As Single, ByVal rangeMax As Single, ByVal direction As Integer, ByVal referenceAngle As Integer)
        Dim angleRad As Single
        Dim rangeSize As Double
        Dim cosPart, sinPart As Single
        Dim angle As Double
        angle = value
        ' A range of 0 to 360 leaves the value unchanged, while a range of 0 to 180 would double
        ' it.
        rangeSize = Math.Abs(rangeMax - rangeMin)
        angle = 360.0 * angle / rangeSize
        Select Case direction
            Case 0
                angle = -angle
        End Select
        angle = angle - referenceAngle
        If angle > 360.0 Then
            Do
                angle = angle - 360.0
            Loop Until angle <= 360.0
        End If
        If angle < 0.0 Then
            Do
                angle = angle + 360.0
            Loop Until angle >= 0.0
        End If
        If angle < 90.0 Then
            angleRad = 6.28318530717958 * angle / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = cosPart
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = sinPart
        ElseIf angle < 180 Then
            angleRad = 6.28318530717958 * (180.0 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = -cosPart
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = sinPart
        ElseIf angle < 270 Then
            angleRad = 6.28318530717958 * (angle - 180.0) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = -cosPart
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = -sinPart
        Else
            angleRad = 6.28318530717958 * (360.0 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = cosPart
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = -sinPart
        End If
    End Sub
    ''' <summary>
    ''' Uses the same angle rule as ComputeWedgePosition and also returns the offset of the
    ''' histogram base ring along the same direction. DrawMeanMarkers starts its line at that base
    ''' point.
    ''' </summary>
    Public Sub ComputeHistogramPosition(ByVal plot As ChartStructures.RosePlotType, ByRef offsetX As Single, ByRef offsetY As Single, ByRef baseX As Single, ByRef baseY As Single, ByVal value As Single, ByVal radius As Single, ByVal jitter As Single, ByVal rangeMin As Single, ByVal rangeMax As Single, ByVal direction As Integer, ByVal referenceAngle As Integer)
        Dim angleRad, baseRadius As Single
        Dim rangeSize As Double
        Dim plotScale, cosPart, sinPart As Single
        Dim angle As Double
        angle = value
        plotScale = GetPlotScale(plot.PlotData.DataWidth, plot.PlotData.DataHeight)
        rangeSize = Math.Abs(rangeMax - rangeMin)
        angle = 360.0 * angle / rangeSize
        Select Case direction
            Case 0
                angle = -angle
        End Select
        angle = angle - referenceAngle
        If angle > 360.0 Then
            Do
                angle = angle - 360.0
            Loop Until angle <= 360.0
        End If
        If angle < 0.0 Then
            Do
                angle = angle + 360.0
            Loop Until angle >= 0.0
        End If
        ' The base ring's radius is InteriorObjectsRadius times plotScale times
        ' HistogramBasePercent over 100; base 20 with radius 100 and scale 1 gives 20.
        baseRadius = plotScale * Math.Abs(plot.InteriorObjectsRadius) * plot.HistogramBasePercent / 100.0F
        If angle < 90.0 Then
            angleRad = 6.28318530717958 * angle / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = cosPart
            baseX = Math.Cos(angleRad) * baseRadius
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = sinPart
            baseY = Math.Sin(angleRad) * baseRadius
        ElseIf angle < 180 Then
            angleRad = 6.28318530717958 * (180.0 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = -cosPart
            baseX = -Math.Cos(angleRad) * baseRadius
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = sinPart
            baseY = Math.Sin(angleRad) * baseRadius
        ElseIf angle < 270 Then
            angleRad = 6.28318530717958 * (angle - 180.0) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = -cosPart
            baseX = -Math.Cos(angleRad) * baseRadius
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = -sinPart
            baseY = -Math.Sin(angleRad) * baseRadius
        Else
            angleRad = 6.28318530717958 * (360.0 - angle) / 360.0
            cosPart = Math.Cos(angleRad) * (radius + jitter)
            offsetX = cosPart
            baseX = Math.Cos(angleRad) * baseRadius
            sinPart = Math.Sin(angleRad) * (radius + jitter)
            offsetY = -sinPart
            baseY = -Math.Sin(angleRad) * baseRadius
        End If
    End Sub
    ''' <summary>
    ''' Fills names with sixteen string-table entries at indices 0 to 15; ReDim replaces whatever
    ''' array was passed in.
    ''' </summary>
    Public Sub FillCompassNames(ByRef names() As String)
        ReDim names(15)
        names(0) = StringTable2.GetText(16169)
        names(1) = StringTable2.GetText(9044)
        names(2) = StringTable2.GetText(26454)
        names(3) = StringTable2.GetText(26477)
        names(4) = StringTable2.GetText(37794)
        names(5) = StringTable2.GetText(24170)
        names(6) = StringTable2.GetText(440617)
        names(7) = StringTable2.GetText(536625)
        names(8) = StringTable2.GetText(440933)
        names(9) = StringTable2.GetText(536658)
        names(10) = StringTable2.GetText(441480)
        names(11) = StringTable2.GetText(441940)
        names(12) = StringTable2.GetText(430704)
        names(13) = StringTable2.GetText(430052)
        names(14) = StringTable2.GetText(536681)
        names(15) = StringTable2.GetText(536734)
    End Sub
End Module
End Namespace
