' Renders one box-plot page into a Windows metafile in a fixed sequence. It maps axis roles to
' page sides by orientation and collects frequency-weighted data rows into parallel arrays. It
' derives group and numeric ranges, then scales the axes and lays out tick labels, the legend and
' the page. Last, it draws each element in the order held by plot.SubOrder. Every step reads or
' writes the shared plot structure, so the order matters: ranges come before scaling, scaling
' before layout, and layout before slopes and drawing. A pending cancellation on the worker ends
' the run at fixed checkpoints.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports BRAVATRO.Enums

Namespace Charting
    Partial Friend Module BoxPlotModule
        ''' <summary>
        ''' Builds one box-plot page into the metafile named by plotIn.SPL.MetaFileName. The axes in plot
        ''' are swapped in place for landscape, and label texts are built here and reset at the end.
        ''' Any early Exit Sub (no metafile, or a cancellation request from worker) also skips that final
        ''' text reset.
        ''' </summary>
        Public Sub DrawBoxPlot(ByRef plotIn As BoxPlotInStructure, ByRef plot As BoxPlotStructure, ByRef worker As BackgroundWorker)
            ' Density and five-number results are filled by the preparation helpers, then passed
            ' unchanged to ComputeDensities and to every DrawCurvePartsBP call. Locals start at
            ' their Visual Basic defaults, so grpValue and yValue are 0 when no row is validated.
            Dim densityPoints(,) As RangeDefinitions.DensityPoint
            Dim densityTrace As ChartStructures.DensityTraceType
            Dim fiveNumSummaries() As ChartStructures.FiveNumberSummaryType
            Dim xyArray() As Integer
            Dim xyCount As Integer
            Dim sortIndex() As Integer
            Dim grpInvalid As Boolean
            Dim grpValue As Double
            Dim groupIndex() As Integer
            Dim valueInvalid As Boolean
            Dim groupLabels() As String
            Dim errValue As Double
            Dim yValue As Double
            Dim plotValues() As Double
            Dim lowerValues() As Double
            Dim upperValues() As Double
            Dim uniqueValues() As Double
            Dim leftSide As Integer
            Dim rightSide As Integer
            Dim topSide As Integer
            Dim bottomSide As Integer
            Dim xIndex As Integer
            Dim yIndex As Integer
            Dim savedAxes() As ChartStructures.AxisParmsType
            Dim axisNum As Integer
            Dim groupNum As Integer
            Dim showLines As Boolean
            Dim capacity As Integer
            Dim numLegendGroups As Integer
            ' Holds one entry per accepted replicate, indexed from 1. Element 0 is never written,
            ' so its length is always count + 1.
            Dim plotData() As ChartStructures.PlotArrayType
            Dim count As Integer
            Dim findDataRange As Boolean
            Dim sortOrder() As Integer
            Dim yData() As Double
            Dim grpMax As Double
            Dim grpMin As Double
            Dim sortedGroups() As Integer
            Dim groups() As Integer
            Dim interiorX1 As Integer
            Dim interiorX2 As Integer
            Dim interiorY1 As Integer
            Dim interiorY2 As Integer
            Dim grpMaxPlot As Double
            Dim grpMinPlot As Double
            Dim grpScale As Integer
            Dim numScale As Integer
            Dim numMax As Double
            Dim numMin As Double
            Dim numMaxPlot As Double
            Dim numMinPlot As Double
            Dim dataMax As Double
            Dim dataMin As Double
            Dim row As Integer
            Dim rep As Integer
            Dim uniqueNum As Integer
            Dim pointNum As Integer
            Dim commentNum As Integer
            Dim orderNum As Integer
            Dim plotOrder As Integer
            Dim drawHoriz As Boolean
            Dim drawVert As Boolean
            Dim drawHTicks As Boolean
            Dim drawVTicks As Boolean
            Dim drawLines As Integer
            Dim drawCommentNum As Integer
            Dim resetCommentNum As Integer

            '******************************************************************************
            'Global variables
            plot.SetPlotTypeAndFactors()
            ' Any file already at the target path is removed before the metafile is created. An
            ' empty name skips the delete.
            If FileHelpers.TextLength(plotIn.SPL.MetaFileName) <> 0 Then
                FileHelpers.DeleteFile(plotIn.SPL.MetaFileName)
            End If
            plot.MFName = plotIn.SPL.MetaFileName
            plot.Meta.SetOrientation(plot.PD.Orientation)
            plot.PD.Reset()

            ' Side numbers index Labs.Title1/Title2, Meta.AxisLoc, Meta.iExtend,
            ' Meta.Title1/Title2 and Meta.AxisLabelLoc: 0 left, 1 right, 2 top, 3 bottom.
            topSide = 2
            bottomSide = 3
            leftSide = 0
            rightSide = 1

            ' Portrait puts the group axes on the top and bottom sides (2, 3) and the numeric axes
            ' on the left and right (0, 1). Landscape puts the group axes on the right and left
            ' (1, 0) and the numeric axes on the top and bottom (2, 3). The Hort and Vert roles
            ' then name whichever pair sits on the horizontal or vertical sides. Orientations
            ' other than these two leave plot.Meta's role fields as they were.
            Select Case plot.PD.Orientation
                Case ReportPrinter.Orientation2.Portrait
                    plot.Meta.HiGrp = 2
                    plot.Meta.LoGrp = 3
                    plot.Meta.LoNum = 0
                    plot.Meta.HiNum = 1
                    plot.Meta.HiHort = plot.Meta.HiGrp
                    plot.Meta.LoHort = plot.Meta.LoGrp
                    plot.Meta.HiVert = plot.Meta.HiNum
                    plot.Meta.LoVert = plot.Meta.LoNum
                    plot.Meta.HortDirection = 3
                    plot.Meta.VertDirection = 5
                    plot.Meta.Rotated = False
                Case ReportPrinter.Orientation2.Landscape
                    plot.Meta.HiGrp = 1
                    plot.Meta.LoGrp = 0
                    plot.Meta.LoNum = 3
                    plot.Meta.HiNum = 2
                    plot.Meta.HiHort = plot.Meta.HiNum

                    plot.Meta.LoHort = plot.Meta.LoNum
                    plot.Meta.HiVert = plot.Meta.HiGrp
                    plot.Meta.LoVert = plot.Meta.LoGrp
                    plot.Meta.HortDirection = 5
                    plot.Meta.VertDirection = 3

                    'These axes must exchange so that the axes of a rotated graph keep their type and scale
                    plot.Meta.Rotated = True
                    ' Every axis is snapshotted before any slot is overwritten, because the swap
                    ' pairs 0 with 3 and 1 with 2. Assigning in place would lose axes 0 and 1
                    ' before they were copied. Since plot is ByRef, each landscape call swaps the
                    ' caller's axes again.
                    ReDim savedAxes(3)
                    For axisNum = 0 To 3
                        savedAxes(axisNum) = CType(plot.Axis(axisNum).Clone, ChartStructures.AxisParmsType)
                    Next axisNum
                    plot.Axis(0) = CType(savedAxes(3).Clone, ChartStructures.AxisParmsType)
                    plot.Axis(1) = CType(savedAxes(2).Clone, ChartStructures.AxisParmsType)
                    plot.Axis(2) = CType(savedAxes(1).Clone, ChartStructures.AxisParmsType)
                    plot.Axis(3) = CType(savedAxes(0).Clone, ChartStructures.AxisParmsType)
            End Select
            ' xIndex and yIndex select the x and y entries of PD.LogScale, Meta.Max, Meta.Min,
            ' Meta.Intercept and Meta.Slope. Group axes always feed the x entries and numeric axes
            ' the y entries.
            xIndex = plot.Meta.iX
            yIndex = plot.Meta.iY
            '*****************************************************************************
            'Getting the metafile stream

            Using metafile As Metafile = AxisRangeCalculator.CreateMetafile(plot.MFName)
                ' When no metafile can be created the method returns here. By then plot already
                ' holds MFName, the orientation roles and, for landscape, the swapped axes.
                If IsNothing(metafile) = True Then Exit Sub
                Using ghPlot As Graphics = Graphics.FromImage(metafile)
                    ' Anti-aliasing and the report's text hint apply to everything drawn through
                    ' ghPlot, including the text measurement done by the layout helpers below.
                    ghPlot.SmoothingMode = SmoothingMode.AntiAlias
                    ghPlot.TextRenderingHint = ReportSettings.TextHint

                    HullPlotting.SetHPParams(plot.HP)

                    '*****************************************************************************

                    AxisRangeCalculator.LinkAxes(plot.Axis(plot.Meta.HiGrp), plot.Axis(plot.Meta.LoNum))
                    AxisRangeCalculator.LinkAxes(plot.Axis(plot.Meta.LoGrp), plot.Axis(plot.Meta.HiNum))

                    ChartAxisHelpers.InitAxis(plot.Meta.HiGrp, plot.Axis(plot.Meta.HiGrp))
                    ChartAxisHelpers.InitAxis(plot.Meta.LoGrp, plot.Axis(plot.Meta.LoGrp))
                    ChartAxisHelpers.InitAxis(plot.Meta.LoNum, plot.Axis(plot.Meta.LoNum))
                    ChartAxisHelpers.InitAxis(plot.Meta.HiNum, plot.Axis(plot.Meta.HiNum))

                    'Get all data table information dimensions and arrays
                    plot.BD.NumGroups = MathHelper.Larger(plotIn.SPL.NumGroups, 1)
                    plot.BD.NumGrp1s = MathHelper.Larger(plotIn.SPL.NumGrp1s, 1)
                    plot.BD.NumGrp2s = MathHelper.Larger(plotIn.SPL.NumGrp2s, 1)
                    ReDim plot.BD.GroupName(plot.BD.NumGroups)
                    ReDim plot.BD.Grp1Name(plot.BD.NumGrp1s)
                    ReDim plot.BD.Grp2Name(plot.BD.NumGrp2s)
                    For groupNum = 1 To plot.BD.NumGroups
                        plot.BD.GroupName(groupNum) = plotIn.SPL.GroupName(groupNum)
                    Next groupNum
                    For groupNum = 1 To plot.BD.NumGrp1s
                        plot.BD.Grp1Name(groupNum) = plotIn.SPL.Grp1Name(groupNum)
                    Next groupNum
                    For groupNum = 1 To plot.BD.NumGrp2s
                        plot.BD.Grp2Name(groupNum) = plotIn.SPL.Grp2Name(groupNum)
                    Next groupNum

                    ' The unfloored input count is kept here, so PD.NumGroups can be 0 while
                    ' BD.NumGroups is 1.
                    plot.PD.NumGroups = plotIn.SPL.NumGroups

                    ' Capacity starts at the raw row count. Rows whose frequency exceeds 1 add
                    ' several entries each, so the arrays grow on demand in the loop.
                    capacity = plotIn.SPL.NumRows
                    count = 0
                    ReDim plotData(capacity)

                    ' Group values use the high group axis's scale type but the low group axis's
                    ' plot limits. Numeric values use only the low numeric axis.
                    grpScale = plot.Axis(plot.Meta.HiGrp).Scale
                    numScale = plot.Axis(plot.Meta.LoNum).Scale
                    grpMinPlot = plot.Axis(plot.Meta.LoGrp).Ref.MinPlot
                    grpMaxPlot = plot.Axis(plot.Meta.LoGrp).Ref.MaxPlot
                    numMinPlot = plot.Axis(plot.Meta.LoNum).Ref.MinPlot
                    numMaxPlot = plot.Axis(plot.Meta.LoNum).Ref.MaxPlot

                    ' ±1.7E+308 marks a bound not yet found. Later tests compare against exactly
                    ' this value, so it must not change here alone.
                    grpMin = 1.7E+308
                    grpMax = -1.7E+308
                    numMin = 1.7E+308
                    numMax = -1.7E+308
                    dataMin = 1.7E+308
                    dataMax = -1.7E+308

                    ReDim yData(capacity)
                    ReDim sortOrder(capacity)
                    ReDim sortedGroups(capacity)
                    ReDim groups(capacity)
                    findDataRange = False

                    ReDim plot.BD.iGroup(plot.BD.NumGrp1s, plot.BD.NumGrp2s)
                    ReDim plot.BD.iGrp1(plot.BD.NumGroups)
                    ReDim plot.BD.iGrp2(plot.BD.NumGroups)

                    ' The raw data range feeds RescalePlotData. It is gathered only when the page
                    ' is not a ResetPage initialisation and the plot has no custom extent setting.
                    If plotIn.SPL.GraphicsInitType <> _GraphicsInitType.ResetPage AndAlso plot.Ex.Custom = False Then
                        findDataRange = True
                    End If
                    ' Rows with frequency 0 or less are skipped. Each remaining row has its group
                    ' and y values checked against their axis scale and plot limits, and a y
                    ' returned as -1.7E+308 drops the whole row.
                    For row = 1 To plotIn.SPL.NumRows
                        If plotIn.XYData(row).F > 0.0 Then
                            With plotIn.XYData(row)
                                ChartHelpers.ValidateAxisValue(.Grp1, grpScale, grpMinPlot, grpMaxPlot, grpValue, grpInvalid)
                                ChartHelpers.ValidateAxisValue(.Y, numScale, numMinPlot, numMaxPlot, yValue, valueInvalid)
                            End With
                            If yValue <> -1.7E+308 Then
                                ' One identical entry is appended per unit of frequency. A row
                                ' with F = 3 raises count by 3. The loop bound converts F to
                                ' Integer, so a fractional F is rounded first.
                                For rep = 1 To plotIn.XYData(row).F
                                    count = count + 1
                                    ' All five parallel arrays grow together in steps of 1000.
                                    ' With 10 rows and capacity 10, the 11th entry raises capacity
                                    ' to 1010. The indices stay aligned across plotData, yData,
                                    ' sortOrder, sortedGroups and groups.
                                    If count > capacity Then
                                        capacity = capacity + 1000
                                        ReDim Preserve plotData(capacity)
                                        ReDim Preserve yData(capacity)
                                        ReDim Preserve sortOrder(capacity)
                                        ReDim Preserve sortedGroups(capacity)
                                        ReDim Preserve groups(capacity)
                                    End If
                                    yData(count) = yValue
                                    groups(count) = plotIn.XYData(row).Group
                                    With plotData(count)
                                        .X = grpValue
                                        .Y = yValue
                                        .Group = plotIn.XYData(row).Group
                                        .Grp1 = plotIn.XYData(row).Grp1
                                        .Grp2 = plotIn.XYData(row).Grp2
                                        .F = plotIn.XYData(row).F
                                        .Text = plotIn.XYData(row).Text

                                        ' User-supplied error values pass through the same
                                        ' numeric-axis validation as Y, so they share its scale
                                        ' and limits.
                                        If plotIn.SPL.ProcDataInputType = _ProcDataInputType.XYUserEr Then
                                            Select Case plotIn.SPL.YErrorInputType
                                                Case _UserErrorInputType.ConstantDelta
                                                    ChartHelpers.ValidateAxisValue(plotIn.XYData(row).ErrY.UserDelta, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserDelta = errValue

                                                ' Each bound is validated and stored separately. Any
                                                ' other error input type leaves ErrY as it came from
                                                ' the default structure.
                                                Case _UserErrorInputType.UpperAndLowerBounds
                                                    ChartHelpers.ValidateAxisValue(plotIn.XYData(row).ErrY.UserUpperBound, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserUpperBound = errValue

                                                    ChartHelpers.ValidateAxisValue(plotIn.XYData(row).ErrY.UserLowerBound, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserLowerBound = errValue

                                            End Select
                                        End If

                                        'Set Group Linkages
                                        plot.BD.iGroup(.Grp1, .Grp2) = .Group
                                        plot.BD.iGrp1(.Group) = .Grp1
                                        plot.BD.iGrp2(.Group) = .Grp2
                                    End With
                                Next rep
                                'Set global minimum and maximums
                                If grpValue > grpMax Then grpMax = grpValue
                                If grpValue < grpMin Then grpMin = grpValue
                                If findDataRange = True Then
                                    If yValue > dataMax Then dataMax = yValue
                                    If yValue < dataMin Then dataMin = yValue
                                End If
                            End If
                        End If
                    Next row

                    ' The arrays are trimmed to the entries actually used. With count = 0 each
                    ' keeps only the unused element 0.
                    plot.PD.N = count

                    ReDim Preserve plotData(count)
                    ReDim Preserve yData(count)
                    ReDim Preserve sortOrder(count)
                    ReDim Preserve sortedGroups(count)
                    ReDim Preserve groups(count)

                    If findDataRange = True Then
                        Call RescalePlotData(plot.PD.N, dataMin, dataMax, plot.Axis(plot.Meta.LoNum), plotData, CType(plotIn.SPL.ProcDataInputType, _ProcDataInputType))
                    End If

                    ' User error-bar input only widens the numeric range for means and bounds.
                    ' Other input builds the box data and lets each helper in turn widen numMax
                    ' and numMin from the sentinel.
                    If plotIn.SPL.ProcDataInputType = _ProcDataInputType.XYUserEr Then
                        Call PrepareUserErrorBars(CType(plotIn.SPL.YErrorInputType, _UserErrorInputType), plot, plotData, plotValues, upperValues, lowerValues, sortIndex, groupIndex, groupLabels, fiveNumSummaries)
                        Call ExtendRangeForMeans(numMax, numMin, plot, plotValues, upperValues, lowerValues, sortIndex)
                    Else
                        Call PrepareBoxPlotData(plot, plotData, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries)
                        Call ExtendRangeForOutliers(numMax, numMin, plot, fiveNumSummaries, groupIndex, plotValues, sortIndex)
                        Call ExtendRangeForErrorBars(numMax, numMin, plot, plotValues, sortIndex)
                        Call ExtendRangeForDotPlot(numMax, numMin, plot, plotValues, sortIndex)
                        Call ExtendRangeForHorizontal(numMax, numMin, plot, plotValues, sortIndex)
                        Call ExtendRangeForMedian(numMax, numMin, plot, plotValues, sortIndex)
                        Call ExtendRangeForMeanLine(numMax, numMin, plot, plotValues, sortIndex)
                        ' Math.Abs catches both sentinels. Any bound no helper set falls back to
                        ' the entry at position N or 1 of sortIndex. This fallback exists only on
                        ' the box-data branch.
                        If Math.Abs(numMax) = 1.7E+308 Then numMax = plotValues(sortIndex(plot.PD.N))
                        If Math.Abs(numMin) = 1.7E+308 Then numMin = plotValues(sortIndex(1))
                    End If

                    ' With no data the ranges become one unit wide from the last validated values,
                    ' or from 0. With yValue = 5 the numeric range is 5 to 6, and with no
                    ' validated row it is 0 to 1.
                    If count = 0 Then
                        grpMin = grpValue
                        grpMax = grpValue + 1.0
                        numMin = yValue
                        numMax = yValue + 1.0
                    End If

                    ' Unique y values are ranked over the expanded data, so repeated replicates
                    ' collapse to one value.
                    If plot.HP.Active Then
                        plot.HP.NumUniques = 0
                        AppHelpers.RankUniqueValues(count, yData, plot.HP.NumUniques, uniqueValues)
                        ' Unique values are copied only when they fit within MaxUniques. Otherwise
                        ' plot.HP.U keeps whatever it held before.
                        If plot.HP.NumUniques <= plot.HP.MaxUniques Then
                            ReDim plot.HP.U(plot.HP.NumUniques)
                            For uniqueNum = 1 To plot.HP.NumUniques
                                plot.HP.U(uniqueNum) = uniqueValues(uniqueNum)
                            Next uniqueNum
                        End If
                        ' sortedGroups(p) takes the group of the point at sortOrder(p). If
                        ' sortOrder(1) = 2, sortedGroups(1) = groups(2), so groups follow the
                        ' sorted y order.
                        RankUtilities.SortIndices2(count, yData, sortOrder)

                        For pointNum = 1 To count
                            sortedGroups(pointNum) = groups(sortOrder(pointNum))
                        Next pointNum

                        plot.HP.N = count
                        plot.HP.NumGroups = plotIn.SPL.NumGroups
                        ' Bound1 and Bound2 are read from plot.Meta.AxisLoc(0) and (1) as they
                        ' stand at this point. LayoutAxes runs later in this method.
                        plot.HP.Bound1 = plot.Meta.AxisLoc(0)
                        plot.HP.Bound2 = plot.Meta.AxisLoc(1)
                    End If

                    'Set Groups
                    Select Case plot.NumFactors
                        Case 1
                            grpMin = grpMin - 1.0
                            grpMax = grpMax + 1.0
                        Case 2
                            grpMin = grpMin - 0.5
                            grpMax = grpMax + 0.5
                    End Select

                    ' Both axes in each pair receive identical data ranges, so opposite sides of
                    ' the frame show the same span.
                    plot.Axis(plot.Meta.HiGrp).Ref.DataMax = grpMax
                    plot.Axis(plot.Meta.HiGrp).Ref.DataMin = grpMin
                    plot.Axis(plot.Meta.LoGrp).Ref.DataMax = grpMax
                    plot.Axis(plot.Meta.LoGrp).Ref.DataMin = grpMin

                    plot.Axis(plot.Meta.LoNum).Ref.DataMax = numMax
                    plot.Axis(plot.Meta.LoNum).Ref.DataMin = numMin

                    plot.Axis(plot.Meta.HiNum).Ref.DataMax = numMax
                    plot.Axis(plot.Meta.HiNum).Ref.DataMin = numMin

                    ' Leaving here disposes the graphics and the metafile through the Using
                    ' blocks. Label texts have not been built yet at this point.
                    If worker.CancellationPending = True Then
                        Exit Sub
                    End If

                    ReDim Preserve plotData(count)
                    'If Slide show is being used ALL grid settings that are striped in plot will be exluded EXCEPT for GridMinor.
                    'Grid Minor is used to draw the 0 and the 100 percent lines
                    ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(plot.Meta.LoGrp).Line.Active, plot.Axis(plot.Meta.LoGrp).Ref.Active, plot.Meta.ShowAxis(plot.Meta.LoNum), plot.Meta.ShowAxis(plot.Meta.HiNum))
                    ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(plot.Meta.LoNum).Line.Active, plot.Axis(plot.Meta.LoNum).Ref.Active, plot.Meta.ShowAxis(plot.Meta.LoGrp), plot.Meta.ShowAxis(plot.Meta.HiGrp))

                    ' Log-scale flags follow the high group axis for x and the low numeric axis
                    ' for y, matching the axes used for validation above.
                    plot.PD.LogScale(xIndex) = plot.Axis(plot.Meta.HiGrp).Scale
                    plot.PD.LogScale(yIndex) = plot.Axis(plot.Meta.LoNum).Scale

                    'Set Groups
                    AxisRangeCalculator.SetAxisRange(plot.Axis(plot.Meta.HiGrp), plot.Axis(plot.Meta.LoGrp), grpMin, grpMax)

                    'Set Data
                    AxisRangeCalculator.SetAxisRange(plot.Axis(plot.Meta.LoNum), plot.Axis(plot.Meta.HiNum), numMin, numMax)

                    ' Runs after SetAxisRange because it takes the two numeric axes with their
                    ' final ranges. It also uses yData, sortOrder and sortedGroups exactly as
                    ' built above.
                    If plot.HP.Active Then
                        HullPlotting.SetHPGroups(count, plot.HP, plot.Axis(plot.Meta.HiNum), plot.Axis(plot.Meta.LoNum))
                        HullPlotting.SetHPArrays(plot.HP, yData, sortOrder, sortedGroups)
                    End If

                    'If the graph is an error bar graph set up as group 3 variable
                    If plot.PlotType = BarChartRenderer.PlotKind.ContGroupOther Then
                        ' Enum casts turn the stored integers back into the enum types the label
                        ' builder takes.
                        BuildErrorBarLabel(CType(plotIn.SPL.ProcDataInputType, _ProcDataInputType), CType(plotIn.SPL.YErrorInputType, _UserErrorInputType), plot.ErrBar, CType(plotIn.SPL.GraphicsInitType, _GraphicsInitType), plotIn.SPL.Labels)
                    End If

                    'Labels and comments
                    ChartHelpers.BuildLabelText(plot.Axis(plot.Meta.HiGrp).Label, plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Axis(plot.Meta.LoGrp).Label, plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Axis(plot.Meta.LoNum).Label, plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Axis(plot.Meta.HiNum).Label, plotIn.SPL)

                    ChartHelpers.BuildLabelText(plot.Labs.Title1(topSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title2(topSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title1(bottomSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title2(bottomSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title1(leftSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title2(leftSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title1(rightSide), plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Labs.Title2(rightSide), plotIn.SPL)

                    For commentNum = 1 To plot.Labs.NumComments
                        ChartHelpers.BuildLabelText(plot.Labs.Comments(commentNum), plotIn.SPL)
                    Next commentNum

                    ChartHelpers.BuildLabelText(plot.Legend.Label, plotIn.SPL)
                    ChartHelpers.BuildLabelText(plot.Legend.Label2, plotIn.SPL)

                    If worker.CancellationPending = True Then Exit Sub

                    'Inserts axis bounds to proper boundaries
                    ChartHelpers.ComputeAxisScale(plot.Axis(plot.Meta.LoNum))
                    ChartHelpers.ComputeAxisScale(plot.Axis(plot.Meta.HiNum))

                    'Finds the maximum text width for the Legend File
                    ComputeAxisScale(plot.NumFactors, plot.Axis(plot.Meta.HiGrp), plotIn.SPL, ghPlot, False)
                    ComputeAxisScale(plot.NumFactors, plot.Axis(plot.Meta.LoGrp), plotIn.SPL, ghPlot, False)
                    ' These copies must follow the scale computation because they read the final
                    ' Ref limits. The box x limits come from the low group axis, while Meta's x
                    ' limits come from the high one.
                    plot.Meta.Max(xIndex) = plot.Axis(plot.Meta.HiGrp).Ref.Maximum
                    plot.Meta.Min(xIndex) = plot.Axis(plot.Meta.HiGrp).Ref.Minimum
                    plot.Meta.Max(yIndex) = plot.Axis(plot.Meta.LoNum).Ref.Maximum
                    plot.Meta.Min(yIndex) = plot.Axis(plot.Meta.LoNum).Ref.Minimum
                    plot.Box.YMin = plot.Axis(plot.Meta.LoNum).Ref.Minimum
                    plot.Box.YMax = plot.Axis(plot.Meta.LoNum).Ref.Maximum
                    plot.Box.XMin = plot.Axis(plot.Meta.LoGrp).Ref.Minimum
                    plot.Box.XMax = plot.Axis(plot.Meta.LoGrp).Ref.Maximum

                    ' Tick labels are laid out with the same graphics before the legend and page
                    ' layout, so their measured sizes are known to the later steps.
                    LineRenderer.LayoutTickLabels(plot.Axis(plot.Meta.LoNum), ghPlot, 0.0)
                    LineRenderer.LayoutTickLabels(plot.Axis(plot.Meta.HiNum), ghPlot, 0.0)
                    LineRenderer.LayoutTickLabels(plot.Axis(plot.Meta.LoGrp), ghPlot, 0.0)
                    LineRenderer.LayoutTickLabels(plot.Axis(plot.Meta.HiGrp), ghPlot, 0.0)

                    AxisRangeCalculator.InitExtraLines(plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.GridLine1(0), plot.GridLine2(0), plot.GridLine1(1), plot.GridLine2(1))

                    showLines = False

                    ' One factor shows a legend entry per Grp1 and two factors one per Grp2,
                    ' capped at ncLegendByNum. With 12 groups and a cap of 10, entries 1 to 10 are
                    ' shown. Entries past the cap keep their previous ShowGroup values.
                    If plot.NumFactors = 1 Then
                        numLegendGroups = MathHelper.MinNum(plot.BD.NumGrp1s, ReportSettings.ncLegendByNum)
                        For groupNum = 1 To numLegendGroups
                            plot.Legend.GLab(groupNum).ShowGroup = True
                        Next groupNum
                        ' A line sample is needed when a connect option is on and its legend text
                        ' slot is shown. Slots 1 to 4 serve one factor, and slots 1 to 8 add the
                        ' within-group options for two factors.
                        If plot.Box.Side(0).ShowConnectBetween And plot.Legend.TLab(1).Show Then showLines = True
                        If plot.Box.ShowConnectBetween50 And plot.Legend.TLab(2).Show Then showLines = True
                        If plot.Box.Side(1).ShowConnectBetween And plot.Legend.TLab(3).Show Then showLines = True
                        If plot.Box.ShowConnectBetweenMeans And plot.Legend.TLab(4).Show Then showLines = True

                        ' A percentile form with an active box-plot legend always asks for line
                        ' samples.
                        If plot.Formtype = _FormType.PercentileFrm1 AndAlso plot.LegendBP.Active = _ActiveType.Active Then showLines = True
                        LegendLayout.UpdateLegendVisibility(plot.BD.NumGrp1s, showLines, plot.Legend)

                    Else
                        numLegendGroups = MathHelper.MinNum(plot.BD.NumGrp2s, ReportSettings.ncLegendByNum)
                        For groupNum = 1 To numLegendGroups
                            plot.Legend.GLab(groupNum).ShowGroup = True
                        Next groupNum
                        If plot.Box.Side(0).ShowConnectBetween And plot.Legend.TLab(1).Show Then showLines = True
                        If plot.Box.ShowConnectBetween50 And plot.Legend.TLab(2).Show Then showLines = True
                        If plot.Box.Side(1).ShowConnectBetween And plot.Legend.TLab(3).Show Then showLines = True

                        If plot.Box.Side(0).ShowConnectWithin And plot.Legend.TLab(4).Show Then showLines = True
                        If plot.Box.ShowConnectWithin50 And plot.Legend.TLab(5).Show Then showLines = True
                        If plot.Box.Side(1).ShowConnectWithin And plot.Legend.TLab(6).Show Then showLines = True

                        If plot.Box.ShowConnectBetweenMeans And plot.Legend.TLab(7).Show Then showLines = True
                        If plot.Box.ShowConnectWithinMeans And plot.Legend.TLab(8).Show Then showLines = True

                        LegendLayout.UpdateLegendVisibility(plot.BD.NumGrp2s, showLines, plot.Legend)
                    End If

                    'Sets the legend size for setting the data width and data height
                    LegendLayout.LayoutLegendSections(1, plot.Legend, ghPlot)
                    RenderLegend(1, plot, ghPlot)
                    ReDim plot.Legend.Entry(plot.Legend.NumEntries + 10)
                    RenderLegend(2, plot, ghPlot)

                    'Set the width of the data portion of the page
                    LegendLayout.ArrangeLegend(plot.PD.DataWidth, plot.PD.DataHeight, plot.Legend)

                    If worker.CancellationPending = True Then Exit Sub

                    'Computes the page layout
                    LayoutAxes(plot, ghPlot)

                    'Draw the background fill
                    If plot.PD.ShowBackgroundFill Then
                        ' The background covers the whole page, from 0 to Meta.RightEdge across
                        ' and 0 to Meta.Bottom down.
                        LineRenderer.FillLegendArea(plot.PD.BackgroundTransparency, plot.PD.BackgroundFill, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, ghPlot)
                    End If
                    'Draw the background frame
                    If plot.PD.ShowBackgroundFrame Then
                        LineRenderer.DrawLegendFrame(plot.PD.BackgroundFrame, 0, plot.Meta.RightEdge, 0, plot.Meta.Bottom, ghPlot)
                    End If

                    'Compute the interior frame
                    interiorX1 = plot.Meta.AxisLoc(leftSide) - plot.Meta.iExtend(leftSide)
                    interiorX2 = plot.Meta.AxisLoc(rightSide) + plot.Meta.iExtend(rightSide)
                    interiorY1 = plot.Meta.AxisLoc(topSide) - plot.Meta.iExtend(topSide)
                    interiorY2 = plot.Meta.AxisLoc(bottomSide) + plot.Meta.iExtend(bottomSide)

                    'Draw the interior fill
                    If plot.PD.ShowInteriorFill Then
                        LineRenderer.FillLegendArea(plot.PD.InteriorTransparency, plot.PD.InteriorFill, interiorX1, interiorX2, interiorY1, interiorY2, ghPlot)
                    End If

                    'Set the intercepts and slopes of both scales
                    AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(yIndex), plot.Meta.Max(yIndex), MathHelper.QCShowNum(plot.Meta.AxisLoc(plot.Meta.LoGrp), 0.0), MathHelper.QCShowNum(plot.Meta.AxisLoc(plot.Meta.HiGrp), 0.0), plot.Meta.Intercept(yIndex), plot.Meta.Slope(yIndex))
                    AxisGeometry.ComputeSlopeIntercept(plot.Meta.Min(xIndex), plot.Meta.Max(xIndex), MathHelper.QCShowNum(plot.Meta.AxisLoc(plot.Meta.LoNum), 0.0), MathHelper.QCShowNum(plot.Meta.AxisLoc(plot.Meta.HiNum), 0.0), plot.Meta.Intercept(xIndex), plot.Meta.Slope(xIndex))

                    ' Both axes of a pair share one mapping. Group axes take the x mapping and
                    ' numeric axes the y mapping, so ticks on opposite sides line up.
                    plot.Axis(plot.Meta.LoGrp).Intercept = plot.Meta.Intercept(xIndex)
                    plot.Axis(plot.Meta.LoGrp).Slope = plot.Meta.Slope(xIndex)

                    plot.Axis(plot.Meta.HiGrp).Intercept = plot.Meta.Intercept(xIndex)
                    plot.Axis(plot.Meta.HiGrp).Slope = plot.Meta.Slope(xIndex)

                    plot.Axis(plot.Meta.LoNum).Intercept = plot.Meta.Intercept(yIndex)
                    plot.Axis(plot.Meta.LoNum).Slope = plot.Meta.Slope(yIndex)

                    plot.Axis(plot.Meta.HiNum).Intercept = plot.Meta.Intercept(yIndex)
                    plot.Axis(plot.Meta.HiNum).Slope = plot.Meta.Slope(yIndex)

                    If worker.CancellationPending = True Then Exit Sub

                    ' Part -1 is drawn for all four axes by their page roles before any plot
                    ' content.
                    LineRenderer.DrawAxisPart(-1, plot.Axis(plot.Meta.LoVert), plot.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, plot.Axis(plot.Meta.HiVert), plot.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, plot.Axis(plot.Meta.HiHort), plot.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, plot.Axis(plot.Meta.LoHort), plot.Meta, ghPlot)

                    'Set the curve points boxplot curves if there are any.  Final points for plotting
                    Call ComputeDensities(plot, plotData, plotValues, sortIndex, groupIndex, densityTrace, densityPoints, fiveNumSummaries)

                    'Select which plots to draw
                    Call AssignObjectOrder(plot)

                    'Draws all plots in proper order
                    Call AxisRangeCalculator.SetXY(0, xyCount, xyArray)

                    For orderNum = 0 To plot.NumOrderDisplayed

                        ' Cancelling mid-loop leaves a metafile holding only the items already
                        ' drawn.
                        If worker.CancellationPending = True Then Exit Sub
                        plotOrder = plot.SubOrder(orderNum)
                        Select Case plotOrder
                            ' Top and bottom titles are centred between the left and right axes.
                            ' Left and right titles are placed between the top and bottom axes.
                            Case _POrder.Titles
                                'Draw the graphs titles.
                                'Draw Title1 for the first factor category class
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.iPlot(leftSide), plot.Meta.iPlot(rightSide), plot.Meta.Title1(topSide), topSide, plot.Labs.Title1(topSide), ghPlot)
                                'Draw Title2 for the first factor category class
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.iPlot(leftSide), plot.Meta.iPlot(rightSide), plot.Meta.Title2(topSide), topSide, plot.Labs.Title2(topSide), ghPlot)
                                'Draw Title1 for the second factor category class
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.iPlot(leftSide), plot.Meta.iPlot(rightSide), plot.Meta.Title1(bottomSide), bottomSide, plot.Labs.Title1(bottomSide), ghPlot)
                                'Draw Title2 for the second factor category class
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.iPlot(leftSide), plot.Meta.iPlot(rightSide), plot.Meta.Title2(bottomSide), bottomSide, plot.Labs.Title2(bottomSide), ghPlot)
                                'Draw Title1 for the Vertical Categorical
                                ChartHelpers.DrawTitle(plot.Meta.Title1(leftSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), leftSide, plot.Labs.Title1(leftSide), ghPlot)
                                'Draw Title2 for the Vertical Categorical
                                ChartHelpers.DrawTitle(plot.Meta.Title2(leftSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), leftSide, plot.Labs.Title2(leftSide), ghPlot)
                                'Draw Title1 for the Horizontal Categorical
                                ChartHelpers.DrawTitle(plot.Meta.Title1(rightSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), rightSide, plot.Labs.Title1(rightSide), ghPlot)
                                'Draw Title2 for the Horizontal Categorical
                                ChartHelpers.DrawTitle(plot.Meta.Title2(rightSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), rightSide, plot.Labs.Title2(rightSide), ghPlot)
                            ' Labels go to fixed sides, but the axis is chosen by role. In
                            ' landscape the numeric axis labels therefore appear on the top and
                            ' bottom.
                            Case _POrder.Labels
                                'Draw Vertical and Horizontal Numerical and Categorical labels
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.AxisLabelLoc(topSide), plot.Meta.HiHort, plot.Axis(plot.Meta.HiHort).Label, ghPlot)
                                ChartHelpers.PlaceTitle(plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.AxisLoc(leftSide), plot.Meta.AxisLoc(rightSide), plot.Meta.AxisLabelLoc(bottomSide), plot.Meta.LoHort, plot.Axis(plot.Meta.LoHort).Label, ghPlot)
                                ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(leftSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), plot.Meta.LoVert, plot.Axis(plot.Meta.LoVert).Label, ghPlot)
                                ChartHelpers.DrawTitle(plot.Meta.AxisLabelLoc(rightSide), plot.Meta.AxisLoc(topSide), plot.Meta.AxisLoc(bottomSide), plot.Meta.HiVert, plot.Axis(plot.Meta.HiVert).Label, ghPlot)
                            ' Horizontal grid lines come from at most one axis. The high
                            ' horizontal axis wins whenever it has a major or minor grid active,
                            ' and the low one is used only otherwise.
                            Case _POrder.GridLinesHMajor
                                'Draws the Horizontal line from the Horizontal categorical axis if needed
                                drawHoriz = False
                                If plot.Axis(plot.Meta.HiHort).GridMajor.Active Then drawHoriz = True
                                If plot.Axis(plot.Meta.HiHort).GridMinor.Active Then drawHoriz = True
                                If drawHoriz Then Call LineRenderer.DrawAxisPart(2, plot.Axis(plot.Meta.HiHort), plot.Meta, ghPlot)

                                If drawHoriz = False Then
                                    If plot.Axis(plot.Meta.LoHort).GridMajor.Active Then drawHoriz = True
                                    If plot.Axis(plot.Meta.LoHort).GridMinor.Active Then drawHoriz = True
                                    If drawHoriz Then Call LineRenderer.DrawAxisPart(2, plot.Axis(plot.Meta.LoHort), plot.Meta, ghPlot)
                                End If
                                'Draws Extra lines that are on the X data
                                Call LineRenderer.DrawRotatedExtraLines(0, plot.Meta, plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.Axis(plot.Meta.LoVert), plot.Axis(plot.Meta.HiHort), ghPlot)
                            ' The same rule applies vertically with the low vertical axis
                            ' preferred, so when both have grids only the low one's are drawn.
                            Case _POrder.GridLinesNMajor
                                'Set up grid lines for the Numerical Axes
                                'Sets the vertical axis on the left is used as a default

                                drawVert = False
                                If plot.Axis(plot.Meta.LoVert).GridMajor.Active Then drawVert = True
                                If plot.Axis(plot.Meta.LoVert).GridMinor.Active Then drawVert = True
                                If drawVert Then Call LineRenderer.DrawAxisPart(3, plot.Axis(plot.Meta.LoVert), plot.Meta, ghPlot)

                                If drawVert = False Then
                                    If plot.Axis(plot.Meta.HiVert).GridMajor.Active Then drawVert = True
                                    If plot.Axis(plot.Meta.HiVert).GridMinor.Active Then drawVert = True
                                    If drawVert Then Call LineRenderer.DrawAxisPart(3, plot.Axis(plot.Meta.HiVert), plot.Meta, ghPlot)
                                End If
                                'Draws Extra lines that are on the Y data
                                Call LineRenderer.DrawRotatedExtraLines(1, plot.Meta, plot.NumExtraLines, plot.ExtraLines, plot.ExtraLineAddEnds, plot.Axis(plot.Meta.LoVert), plot.Axis(plot.Meta.HiHort), ghPlot)
                            ' Axis lines on the horizontal sides are drawn only for axes whose
                            ' line is set active.
                            Case _POrder.NumAxisHMajor
                                'Draws the 0% and 100% on the Horizontal Categorical axis
                                If plot.Axis(plot.Meta.HiHort).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(4, plot.Axis(plot.Meta.HiHort), plot.Meta, ghPlot)
                                If plot.Axis(plot.Meta.LoHort).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(4, plot.Axis(plot.Meta.LoHort), plot.Meta, ghPlot)
                            Case _POrder.NumAxisNMajor
                                'Draws the 0% and 100% on the Vertical Numerical Axis
                                If plot.Axis(plot.Meta.HiHort).Ref.Active Then AxisGeometry.DrawTickLabels(plot.Axis(plot.Meta.HiHort), ghPlot)
                                If plot.Axis(plot.Meta.LoHort).Ref.Active Then AxisGeometry.DrawTickLabels(plot.Axis(plot.Meta.LoHort), ghPlot)
                            ' On the high horizontal axis, ticks are drawn only when a major or
                            ' minor tick setting is active.
                            Case _POrder.AxisTickMajorH
                                'Draws the vertical tics on top and bottom or the horizontal axes.
                                drawHTicks = False
                                'Top
                                If plot.Axis(plot.Meta.HiHort).TickMajor.Active Then drawHTicks = True
                                If plot.Axis(plot.Meta.HiHort).TickMinor.Active Then drawHTicks = True
                                If drawHTicks Then
                                    Call LineRenderer.DrawAxisPart(6, plot.Axis(plot.Meta.HiHort), plot.Meta, ghPlot)
                                End If

                                drawHTicks = False

                                'Bottom
                                If plot.Axis(plot.Meta.LoHort).TickMajor.Active Then drawHTicks = True
                                If plot.Axis(plot.Meta.LoHort).TickMinor.Active Then drawHTicks = True

                                Call LineRenderer.DrawAxisPart(6, plot.Axis(plot.Meta.LoHort), plot.Meta, ghPlot)
                            Case _POrder.NumAxisHNumAxisN
                                'Draws the vertical axis lines
                                If plot.Axis(plot.Meta.LoVert).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(7, plot.Axis(plot.Meta.LoVert), plot.Meta, ghPlot)
                                If plot.Axis(plot.Meta.HiVert).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(7, plot.Axis(plot.Meta.HiVert), plot.Meta, ghPlot)
                            Case _POrder.AxisHRef
                                If plot.Axis(plot.Meta.LoVert).Ref.Active Then AxisGeometry.DrawTickLabels(plot.Axis(plot.Meta.LoVert), ghPlot)
                                If plot.Axis(plot.Meta.HiVert).Ref.Active Then AxisGeometry.DrawTickLabels(plot.Axis(plot.Meta.HiVert), ghPlot)
                            ' Unlike the grid lines, each vertical axis is tested on its own, so
                            ' both sides may draw ticks.
                            Case _POrder.AxisTickMajorN
                                'Draws the tics on the left and right or the vertical axes.
                                drawVTicks = False
                                'Right
                                If plot.Axis(plot.Meta.LoVert).TickMajor.Active Then drawVTicks = True
                                If plot.Axis(plot.Meta.LoVert).TickMinor.Active Then drawVTicks = True
                                If drawVTicks Then
                                    Call LineRenderer.DrawAxisPart(9, plot.Axis(plot.Meta.LoVert), plot.Meta, ghPlot)
                                End If
                                drawVTicks = False
                                'Left
                                If plot.Axis(plot.Meta.HiVert).TickMajor.Active Then drawVTicks = True
                                If plot.Axis(plot.Meta.HiVert).TickMinor.Active Then drawVTicks = True
                                If drawVTicks Then
                                    Call LineRenderer.DrawAxisPart(9, plot.Axis(plot.Meta.HiVert), plot.Meta, ghPlot)
                                End If
                            ' Every curve kind receives the same prepared arrays. Only the order
                            ' kind passed selects which part is drawn.
                            Case _POrder.Curve
                                Call DrawCurvePartsBP(_POrder.Curve, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Bands
                                Call DrawCurvePartsBP(_POrder.Bands, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Histo
                                Call DrawCurvePartsBP(_POrder.Histo, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Median
                                Call DrawCurvePartsBP(_POrder.Median, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Means
                                Call DrawCurvePartsBP(_POrder.Means, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Lines
                                ' drawLines is an Integer used as a flag: any connect option,
                                ' within or between, on either side or for the 50% or mean lines
                                ' sets it to 1.
                                drawLines = 0
                                If plot.Box.Side(0).ShowConnectWithin Then drawLines = 1
                                If plot.Box.Side(1).ShowConnectWithin Then drawLines = 1
                                If plot.Box.Side(0).ShowConnectBetween Then drawLines = 1
                                If plot.Box.Side(1).ShowConnectBetween Then drawLines = 1
                                If plot.Box.ShowConnectBetween50 Then drawLines = 1
                                If plot.Box.ShowConnectWithin50 Then drawLines = 1
                                If plot.Box.ShowConnectBetweenMeans Then drawLines = 1
                                If plot.Box.ShowConnectWithinMeans Then drawLines = 1

                                If drawLines Then Call DrawCurvePartsBP(_POrder.Lines, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Ext
                                ' Extensions are drawn when either side's box extensions or the
                                ' median extension is enabled.
                                If plot.Box.Side(0).ShowBoxExtensions Or plot.Box.Side(1).ShowBoxExtensions Or plot.Box.ShowMedianExtension Then
                                    Call DrawCurvePartsBP(_POrder.Ext, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                                End If
                            Case _POrder.DotPlot
                                If plot.Box.ShowDotPlot Then
                                    Call DrawCurvePartsBP(_POrder.DotPlot, plot, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                                End If
                            Case _POrder.Extra
                                'Draws the permanant lines on top of the plot
                                If plot.NumLines > 0 Then
                                    ' Permanent lines are drawn in data coordinates through the
                                    ' low vertical and high horizontal axes, with the rotation
                                    ' flag applied.
                                    LineRenderer.DrawActiveLines(plot.Meta.Rotated, plot.NumLines, plot.Line, plot.Meta, plot.Axis(plot.Meta.LoVert), plot.Axis(plot.Meta.HiHort), ghPlot)
                                End If
                            Case _POrder.ExtraSym
                                'Draws permanant symbols on the plot
                                If plot.ExtraSymbols.NumRefs > 0 Then DrawExtraSymbols(plot, ghPlot)
                            Case _POrder.Text
                                'Draw the comments on top of the plot
                                For drawCommentNum = 1 To plot.Labs.NumComments
                                    LineRenderer.DrawValueLabel(plot.Meta.Rotated, plot.Labs.Comments(drawCommentNum), plot.Axis(plot.Meta.LoVert), plot.Axis(plot.Meta.LoHort), plot.Meta, ghPlot)
                                Next drawCommentNum
                            Case _POrder.Legend
                                If plot.Legend.ShowLegend Then Call DrawLegend(plot, ghPlot)
                        End Select
                    Next orderNum

                End Using
            End Using
            'Resets everything after all the homework is done

            ChartHelpers.ClearLabelText(plot.Axis(plot.Meta.HiGrp).Label)
            ChartHelpers.ClearLabelText(plot.Axis(plot.Meta.LoGrp).Label)
            ChartHelpers.ClearLabelText(plot.Axis(plot.Meta.LoNum).Label)
            ChartHelpers.ClearLabelText(plot.Axis(plot.Meta.HiNum).Label)

            ChartHelpers.ClearLabelText(plot.Labs.Title1(topSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title2(topSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title1(bottomSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title2(bottomSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title1(leftSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title2(leftSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title1(rightSide))
            ChartHelpers.ClearLabelText(plot.Labs.Title2(rightSide))

            For resetCommentNum = 1 To plot.Labs.NumComments
                ChartHelpers.ClearLabelText(plot.Labs.Comments(resetCommentNum))
            Next resetCommentNum

            ChartHelpers.ClearLabelText(plot.Legend.Label)
            ChartHelpers.ClearLabelText(plot.Legend.Label2)
        End Sub
    End Module
End Namespace
