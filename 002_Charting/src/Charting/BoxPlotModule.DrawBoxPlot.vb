Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports BRAVATRO.Enums

Namespace Charting
    Partial Friend Module BoxPlotModule
        ''' <summary>
        ''' Builds one box-plot page into the metafile named by d.SPL.MetaFileName. The axes in e
        ''' are swapped in place for landscape, and label texts are built here and reset at the end.
        ''' Any early Exit Sub (no metafile, or a cancellation request from g) also skips that final
        ''' text reset.
        ''' </summary>
        Public Sub DrawBoxPlot(ByRef d As BoxPlotInStructure, ByRef e As BoxPlotStructure, ByRef g As BackgroundWorker)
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
            e.SetPlotTypeAndFactors()
            If FileHelpers.TextLength(d.SPL.MetaFileName) <> 0 Then
                FileHelpers.DeleteFile(d.SPL.MetaFileName)
            End If
            e.MFName = d.SPL.MetaFileName
            e.Meta.SetOrientation(e.PD.Orientation)
            e.PD.Reset()

            topSide = 2
            bottomSide = 3
            leftSide = 0
            rightSide = 1

            ' Side indices are 0 left, 1 right, 2 top and 3 bottom. Portrait puts the group axes
            ' at the top (Hi) and bottom (Lo), and the numeric axes at the left (Lo) and right
            ' (Hi). Landscape moves the group axes to the right (Hi) and left (Lo), and the
            ' numeric axes to the top (Hi) and bottom (Lo).
            Select Case e.PD.Orientation
                Case ReportPrinter.Orientation2.Portrait
                    e.Meta.HiGrp = 2
                    e.Meta.LoGrp = 3
                    e.Meta.LoNum = 0
                    e.Meta.HiNum = 1
                    e.Meta.HiHort = e.Meta.HiGrp
                    e.Meta.LoHort = e.Meta.LoGrp
                    e.Meta.HiVert = e.Meta.HiNum
                    e.Meta.LoVert = e.Meta.LoNum
                    e.Meta.HortDirection = 3
                    e.Meta.VertDirection = 5
                    e.Meta.Rotated = False
                Case ReportPrinter.Orientation2.Landscape
                    e.Meta.HiGrp = 1
                    e.Meta.LoGrp = 0
                    e.Meta.LoNum = 3
                    e.Meta.HiNum = 2
                    e.Meta.HiHort = e.Meta.HiNum

                    e.Meta.LoHort = e.Meta.LoNum
                    e.Meta.HiVert = e.Meta.HiGrp
                    e.Meta.LoVert = e.Meta.LoGrp
                    e.Meta.HortDirection = 5
                    e.Meta.VertDirection = 3

                    'These axes must exchange so that the axes of a rotated graph keep their type and scale
                    e.Meta.Rotated = True
                    ' All four axes are cloned before any slot is overwritten, so each swap reads
                    ' an original axis rather than one already replaced. The mapping is 0<->3 and
                    ' 1<->2. Assigning clones keeps the new slots independent of the saved copies.
                    ReDim savedAxes(3)
                    For axisNum = 0 To 3
                        savedAxes(axisNum) = CType(e.Axis(axisNum).Clone, ChartStructures.AxisParmsType)
                    Next axisNum
                    e.Axis(0) = CType(savedAxes(3).Clone, ChartStructures.AxisParmsType)
                    e.Axis(1) = CType(savedAxes(2).Clone, ChartStructures.AxisParmsType)
                    e.Axis(2) = CType(savedAxes(1).Clone, ChartStructures.AxisParmsType)
                    e.Axis(3) = CType(savedAxes(0).Clone, ChartStructures.AxisParmsType)
            End Select
            xIndex = e.Meta.iX
            yIndex = e.Meta.iY
            '*****************************************************************************
            'Getting the metafile stream

            Using metafile As Metafile = AxisRangeCalculator.CreateMetafile(e.MFName)
                If IsNothing(metafile) = True Then Exit Sub
                Using ghPlot As Graphics = Graphics.FromImage(metafile)
                    ghPlot.SmoothingMode = SmoothingMode.AntiAlias
                    ghPlot.TextRenderingHint = ReportSettings.TextHint

                    HullPlotting.SetHPParams(e.HP)

                    '*****************************************************************************

                    AxisRangeCalculator.LinkAxes(e.Axis(e.Meta.HiGrp), e.Axis(e.Meta.LoNum))
                    AxisRangeCalculator.LinkAxes(e.Axis(e.Meta.LoGrp), e.Axis(e.Meta.HiNum))

                    ChartAxisHelpers.InitAxis(e.Meta.HiGrp, e.Axis(e.Meta.HiGrp))
                    ChartAxisHelpers.InitAxis(e.Meta.LoGrp, e.Axis(e.Meta.LoGrp))
                    ChartAxisHelpers.InitAxis(e.Meta.LoNum, e.Axis(e.Meta.LoNum))
                    ChartAxisHelpers.InitAxis(e.Meta.HiNum, e.Axis(e.Meta.HiNum))

                    'Get all data table information dimensions and arrays
                    e.BD.NumGroups = MathHelper.ScaleValue(d.SPL.NumGroups, 1)
                    e.BD.NumGrp1s = MathHelper.ScaleValue(d.SPL.NumGrp1s, 1)
                    e.BD.NumGrp2s = MathHelper.ScaleValue(d.SPL.NumGrp2s, 1)
                    ReDim e.BD.GroupName(e.BD.NumGroups)
                    ReDim e.BD.Grp1Name(e.BD.NumGrp1s)
                    ReDim e.BD.Grp2Name(e.BD.NumGrp2s)
                    For groupNum = 1 To e.BD.NumGroups
                        e.BD.GroupName(groupNum) = d.SPL.GroupName(groupNum)
                    Next groupNum
                    For groupNum = 1 To e.BD.NumGrp1s
                        e.BD.Grp1Name(groupNum) = d.SPL.Grp1Name(groupNum)
                    Next groupNum
                    For groupNum = 1 To e.BD.NumGrp2s
                        e.BD.Grp2Name(groupNum) = d.SPL.Grp2Name(groupNum)
                    Next groupNum

                    e.PD.NumGroups = d.SPL.NumGroups

                    ' Capacity starts at the row count, but a row with F greater than 1 becomes F
                    ' points, so count can pass it. The arrays then grow 1000 slots at a time and
                    ' are trimmed back to count after the loop.
                    capacity = d.SPL.NumRows
                    count = 0
                    ReDim plotData(capacity)

                    grpScale = e.Axis(e.Meta.HiGrp).Scale
                    numScale = e.Axis(e.Meta.LoNum).Scale
                    grpMinPlot = e.Axis(e.Meta.LoGrp).Ref.MinPlot
                    grpMaxPlot = e.Axis(e.Meta.LoGrp).Ref.MaxPlot
                    numMinPlot = e.Axis(e.Meta.LoNum).Ref.MinPlot
                    numMaxPlot = e.Axis(e.Meta.LoNum).Ref.MaxPlot

                    ' The values +/-1.7E+308 act as "not set yet" markers. The fallback checks
                    ' after the range extension and the skip test on yValue compare against these
                    ' exact values.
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

                    ReDim e.BD.iGroup(e.BD.NumGrp1s, e.BD.NumGrp2s)
                    ReDim e.BD.iGrp1(e.BD.NumGroups)
                    ReDim e.BD.iGrp2(e.BD.NumGroups)

                    ' The data range is collected and the points rescaled only on a non-reset page
                    ' that is not custom. Otherwise dataMin and dataMax keep their markers and
                    ' RescalePlotData is not called.
                    If d.SPL.GraphicsInitType <> _GraphicsInitType.ResetPage AndAlso e.Ex.Custom = False Then
                        findDataRange = True
                    End If
                    For row = 1 To d.SPL.NumRows
                        ' Rows with a frequency of zero or less contribute no points at all.
                        If d.XYData(row).F > 0.0 Then
                            With d.XYData(row)
                                ChartHelpers.ValidateAxisValue(.Grp1, grpScale, grpMinPlot, grpMaxPlot, grpValue, grpInvalid)
                                ChartHelpers.ValidateAxisValue(.Y, numScale, numMinPlot, numMaxPlot, yValue, valueInvalid)
                            End With
                            ' A y value left at -1.7E+308 after validation is dropped, together
                            ' with all its repeats. The group and data ranges then ignore that row
                            ' too.
                            If yValue <> -1.7E+308 Then
                                ' The row is repeated F times. For example, F = 3 adds three
                                ' identical points, and each one still stores F = 3 in its .F
                                ' field.
                                For rep = 1 To d.XYData(row).F
                                    count = count + 1
                                    If count > capacity Then
                                        capacity = capacity + 1000
                                        ReDim Preserve plotData(capacity)
                                        ReDim Preserve yData(capacity)
                                        ReDim Preserve sortOrder(capacity)
                                        ReDim Preserve sortedGroups(capacity)
                                        ReDim Preserve groups(capacity)
                                    End If
                                    yData(count) = yValue
                                    groups(count) = d.XYData(row).Group
                                    With plotData(count)
                                        .X = grpValue
                                        .Y = yValue
                                        .Group = d.XYData(row).Group
                                        .Grp1 = d.XYData(row).Grp1
                                        .Grp2 = d.XYData(row).Grp2
                                        .F = d.XYData(row).F
                                        .Text = d.XYData(row).Text

                                        ' Error deltas and bounds go through the same numeric-axis
                                        ' validation as Y, so they share its scale and plot
                                        ' limits. For other error input types, ErrY is left unset.
                                        If d.SPL.ProcDataInputType = _ProcDataInputType.XYUserEr Then
                                            Select Case d.SPL.YErrorInputType
                                                Case _UserErrorInputType.ConstantDelta
                                                    ChartHelpers.ValidateAxisValue(d.XYData(row).ErrY.UserDelta, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserDelta = errValue

                                                Case _UserErrorInputType.UpperAndLowerBounds
                                                    ChartHelpers.ValidateAxisValue(d.XYData(row).ErrY.UserUpperBound, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserUpperBound = errValue

                                                    ChartHelpers.ValidateAxisValue(d.XYData(row).ErrY.UserLowerBound, numScale, numMinPlot, numMaxPlot, errValue, valueInvalid)
                                                    .ErrY.UserLowerBound = errValue

                                            End Select
                                        End If

                                        'Set Group Linkages
                                        e.BD.iGroup(.Grp1, .Grp2) = .Group
                                        e.BD.iGrp1(.Group) = .Grp1
                                        e.BD.iGrp2(.Group) = .Grp2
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

                    e.PD.N = count

                    ' Arrays are trimmed to the number of points actually stored. Index 0 stays
                    ' unused, as in every array here.
                    ReDim Preserve plotData(count)
                    ReDim Preserve yData(count)
                    ReDim Preserve sortOrder(count)
                    ReDim Preserve sortedGroups(count)
                    ReDim Preserve groups(count)

                    If findDataRange = True Then
                        Call RescalePlotData(e.PD.N, dataMin, dataMax, e.Axis(e.Meta.LoNum), plotData, CType(d.SPL.ProcDataInputType, _ProcDataInputType))
                    End If

                    If d.SPL.ProcDataInputType = _ProcDataInputType.XYUserEr Then
                        Call PrepareUserErrorBars(CType(d.SPL.YErrorInputType, _UserErrorInputType), e, plotData, plotValues, upperValues, lowerValues, sortIndex, groupIndex, groupLabels, fiveNumSummaries)
                        Call ExtendRangeForMeans(numMax, numMin, e, plotValues, upperValues, lowerValues, sortIndex)
                    Else
                        Call PrepareBoxPlotData(e, plotData, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries)
                        Call ExtendRangeForOutliers(numMax, numMin, e, fiveNumSummaries, groupIndex, plotValues, sortIndex)
                        Call ExtendRangeForErrorBars(numMax, numMin, e, plotValues, sortIndex)
                        Call ExtendRangeForDotPlot(numMax, numMin, e, plotValues, sortIndex)
                        Call ExtendRangeForHorizontal(numMax, numMin, e, plotValues, sortIndex)
                        Call ExtendRangeForMedian(numMax, numMin, e, plotValues, sortIndex)
                        Call ExtendRangeForMeanLine(numMax, numMin, e, plotValues, sortIndex)
                        ' If no range extension moved a limit off its marker, it falls back to the
                        ' largest or smallest sorted plot value.
                        If Math.Abs(numMax) = 1.7E+308 Then numMax = plotValues(sortIndex(e.PD.N))
                        If Math.Abs(numMin) = 1.7E+308 Then numMin = plotValues(sortIndex(1))
                    End If

                    ' With no points, both ranges get a span of one unit starting from the last
                    ' validated group and y values. If there were no rows at all, those are 0,
                    ' giving 0 to 1, so the axes never have zero width.
                    If count = 0 Then
                        grpMin = grpValue
                        grpMax = grpValue + 1.0
                        numMin = yValue
                        numMax = yValue + 1.0
                    End If

                    If e.HP.Active Then
                        e.HP.NumUniques = 0
                        AppHelpers.RankUniqueValues(count, yData, e.HP.NumUniques, uniqueValues)
                        ' Unique values are copied only when they fit within MaxUniques. Otherwise
                        ' e.HP.U keeps whatever it held before.
                        If e.HP.NumUniques <= e.HP.MaxUniques Then
                            ReDim e.HP.U(e.HP.NumUniques)
                            For uniqueNum = 1 To e.HP.NumUniques
                                e.HP.U(uniqueNum) = uniqueValues(uniqueNum)
                            Next uniqueNum
                        End If
                        ' sortedGroups lists each point's group in ascending y order, using the
                        ' sort permutation in sortOrder.
                        RankUtilities.SortIndices2(count, yData, sortOrder)

                        For pointNum = 1 To count
                            sortedGroups(pointNum) = groups(sortOrder(pointNum))
                        Next pointNum

                        e.HP.N = count
                        e.HP.NumGroups = d.SPL.NumGroups
                        ' AxisLoc is read here, before LayoutAxes runs further down, so these
                        ' bounds take the positions held at this point.
                        e.HP.Bound1 = e.Meta.AxisLoc(0)
                        e.HP.Bound2 = e.Meta.AxisLoc(1)
                    End If

                    'Set Groups
                    Select Case e.NumFactors
                        Case 1
                            grpMin = grpMin - 1.0
                            grpMax = grpMax + 1.0
                        Case 2
                            grpMin = grpMin - 0.5
                            grpMax = grpMax + 0.5
                    End Select

                    ' Both group axes share one data range, and both numeric axes share another,
                    ' so the paired axes always scale alike.
                    e.Axis(e.Meta.HiGrp).Ref.DataMax = grpMax
                    e.Axis(e.Meta.HiGrp).Ref.DataMin = grpMin
                    e.Axis(e.Meta.LoGrp).Ref.DataMax = grpMax
                    e.Axis(e.Meta.LoGrp).Ref.DataMin = grpMin

                    e.Axis(e.Meta.LoNum).Ref.DataMax = numMax
                    e.Axis(e.Meta.LoNum).Ref.DataMin = numMin

                    e.Axis(e.Meta.HiNum).Ref.DataMax = numMax
                    e.Axis(e.Meta.HiNum).Ref.DataMin = numMin

                    ' A cancellation here leaves the metafile without any drawing and the label
                    ' texts built below never reset.
                    If g.CancellationPending = True Then
                        Exit Sub
                    End If

                    ReDim Preserve plotData(count)
                    'If Slide show is being used ALL grid settings that are striped in plot will be exluded EXCEPT for GridMinor.
                    'Grid Minor is used to draw the 0 and the 100 percent lines
                    ChartAxisHelpers.DoubleLineAxisAdj(e.Axis(e.Meta.LoGrp).Line.Active, e.Axis(e.Meta.LoGrp).Ref.Active, e.Meta.ShowAxis(e.Meta.LoNum), e.Meta.ShowAxis(e.Meta.HiNum))
                    ChartAxisHelpers.DoubleLineAxisAdj(e.Axis(e.Meta.LoNum).Line.Active, e.Axis(e.Meta.LoNum).Ref.Active, e.Meta.ShowAxis(e.Meta.LoGrp), e.Meta.ShowAxis(e.Meta.HiGrp))

                    e.PD.LogScale(xIndex) = e.Axis(e.Meta.HiGrp).Scale
                    e.PD.LogScale(yIndex) = e.Axis(e.Meta.LoNum).Scale

                    'Set Groups
                    AxisRangeCalculator.SetAxisRange(e.Axis(e.Meta.HiGrp), e.Axis(e.Meta.LoGrp), grpMin, grpMax)

                    'Set Data
                    AxisRangeCalculator.SetAxisRange(e.Axis(e.Meta.LoNum), e.Axis(e.Meta.HiNum), numMin, numMax)

                    ' The hull groups are set from the numeric axes after their range has been
                    ' fixed above.
                    If e.HP.Active Then
                        HullPlotting.SetHPGroups(count, e.HP, e.Axis(e.Meta.HiNum), e.Axis(e.Meta.LoNum))
                        HullPlotting.SetHPArrays(e.HP, yData, sortOrder, sortedGroups)
                    End If

                    'If the graph is an error bar graph set up as group 3 variable
                    If e.PlotType = BarChartRenderer.PlotKind.ContGroupOther Then
                        BuildErrorBarLabel(CType(d.SPL.ProcDataInputType, _ProcDataInputType), CType(d.SPL.YErrorInputType, _UserErrorInputType), e.ErrBar, CType(d.SPL.GraphicsInitType, _GraphicsInitType), d.SPL.Labels)
                    End If

                    'Labels and comments
                    ChartHelpers.BuildLabelText(e.Axis(e.Meta.HiGrp).Label, d.SPL)
                    ChartHelpers.BuildLabelText(e.Axis(e.Meta.LoGrp).Label, d.SPL)
                    ChartHelpers.BuildLabelText(e.Axis(e.Meta.LoNum).Label, d.SPL)
                    ChartHelpers.BuildLabelText(e.Axis(e.Meta.HiNum).Label, d.SPL)

                    ChartHelpers.BuildLabelText(e.Labs.Title1(topSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title2(topSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title1(bottomSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title2(bottomSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title1(leftSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title2(leftSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title1(rightSide), d.SPL)
                    ChartHelpers.BuildLabelText(e.Labs.Title2(rightSide), d.SPL)

                    For commentNum = 1 To e.Labs.NumComments
                        ChartHelpers.BuildLabelText(e.Labs.Comments(commentNum), d.SPL)
                    Next commentNum

                    ChartHelpers.BuildLabelText(e.Legend.Label, d.SPL)
                    ChartHelpers.BuildLabelText(e.Legend.Label2, d.SPL)

                    If g.CancellationPending = True Then Exit Sub

                    'Inserts axis bounds to proper boundaries
                    ChartHelpers.ComputeAxisScale(e.Axis(e.Meta.LoNum))
                    ChartHelpers.ComputeAxisScale(e.Axis(e.Meta.HiNum))

                    'Finds the maximum text width for the Legend File
                    ComputeAxisScale(e.NumFactors, e.Axis(e.Meta.HiGrp), d.SPL, ghPlot, False)
                    ComputeAxisScale(e.NumFactors, e.Axis(e.Meta.LoGrp), d.SPL, ghPlot, False)
                    ' Limits are read only after the scaling calls above have set Minimum and
                    ' Maximum. x follows the high group axis, y follows the low numeric axis, and
                    ' the box x limits follow the low group axis.
                    e.Meta.Max(xIndex) = e.Axis(e.Meta.HiGrp).Ref.Maximum
                    e.Meta.Min(xIndex) = e.Axis(e.Meta.HiGrp).Ref.Minimum
                    e.Meta.Max(yIndex) = e.Axis(e.Meta.LoNum).Ref.Maximum
                    e.Meta.Min(yIndex) = e.Axis(e.Meta.LoNum).Ref.Minimum
                    e.Box.YMin = e.Axis(e.Meta.LoNum).Ref.Minimum
                    e.Box.YMax = e.Axis(e.Meta.LoNum).Ref.Maximum
                    e.Box.XMin = e.Axis(e.Meta.LoGrp).Ref.Minimum
                    e.Box.XMax = e.Axis(e.Meta.LoGrp).Ref.Maximum

                    LineRenderer.FindAxisOrigin(e.Axis(e.Meta.LoNum), ghPlot, 0.0)
                    LineRenderer.FindAxisOrigin(e.Axis(e.Meta.HiNum), ghPlot, 0.0)
                    LineRenderer.FindAxisOrigin(e.Axis(e.Meta.LoGrp), ghPlot, 0.0)
                    LineRenderer.FindAxisOrigin(e.Axis(e.Meta.HiGrp), ghPlot, 0.0)

                    AxisRangeCalculator.InitExtraLines(e.NumExtraLines, e.ExtraLines, e.ExtraLineAddEnds, e.GridLine1(0), e.GridLine2(0), e.GridLine1(1), e.GridLine2(1))

                    showLines = False

                    ' Legend group rows are capped at ReportSettings.ncLegendByNum. One factor
                    ' counts first-factor groups; two factors count second-factor groups.
                    If e.NumFactors = 1 Then
                        numLegendGroups = MathHelper.MinNum(e.BD.NumGrp1s, ReportSettings.ncLegendByNum)
                        For groupNum = 1 To numLegendGroups
                            e.Legend.GLab(groupNum).ShowGroup = True
                        Next groupNum
                        ' A line section appears in the legend only when a connecting-line option
                        ' is on and its TLab entry is shown. One factor uses entries 1 to 4
                        ' (between lines and means). Two factors use 1 to 3 for between, 4 to 6
                        ' for within, and 7 to 8 for means.
                        If e.Box.Side(0).ShowConnectBetween And e.Legend.TLab(1).Show Then showLines = True
                        If e.Box.ShowConnectBetween50 And e.Legend.TLab(2).Show Then showLines = True
                        If e.Box.Side(1).ShowConnectBetween And e.Legend.TLab(3).Show Then showLines = True
                        If e.Box.ShowConnectBetweenMeans And e.Legend.TLab(4).Show Then showLines = True

                        ' With one factor, the percentile form with an active box-plot legend
                        ' always gets a line section.
                        If e.Formtype = _FormType.PercentileFrm1 AndAlso e.LegendBP.Active = _ActiveType.Active Then showLines = True
                        LegendLayout.UpdateLegendVisibility(e.BD.NumGrp1s, showLines, e.Legend)

                    Else
                        numLegendGroups = MathHelper.MinNum(e.BD.NumGrp2s, ReportSettings.ncLegendByNum)
                        For groupNum = 1 To numLegendGroups
                            e.Legend.GLab(groupNum).ShowGroup = True
                        Next groupNum
                        If e.Box.Side(0).ShowConnectBetween And e.Legend.TLab(1).Show Then showLines = True
                        If e.Box.ShowConnectBetween50 And e.Legend.TLab(2).Show Then showLines = True
                        If e.Box.Side(1).ShowConnectBetween And e.Legend.TLab(3).Show Then showLines = True

                        If e.Box.Side(0).ShowConnectWithin And e.Legend.TLab(4).Show Then showLines = True
                        If e.Box.ShowConnectWithin50 And e.Legend.TLab(5).Show Then showLines = True
                        If e.Box.Side(1).ShowConnectWithin And e.Legend.TLab(6).Show Then showLines = True

                        If e.Box.ShowConnectBetweenMeans And e.Legend.TLab(7).Show Then showLines = True
                        If e.Box.ShowConnectWithinMeans And e.Legend.TLab(8).Show Then showLines = True

                        LegendLayout.UpdateLegendVisibility(e.BD.NumGrp2s, showLines, e.Legend)
                    End If

                    'Sets the legend size for setting the data width and data height
                    LegendLayout.LayoutLegendSections(1, e.Legend, ghPlot)
                    ' The Entry array is resized from the NumEntries left by the first pass, with
                    ' ten spare slots, before the second pass. ReDim without Preserve discards any
                    ' entries from the first pass.
                    RenderLegend(1, e, ghPlot)
                    ReDim e.Legend.Entry(e.Legend.NumEntries + 10)
                    RenderLegend(2, e, ghPlot)

                    'Set the width of the data portion of the page
                    LegendLayout.ArrangeLegend(e.PD.DataWidth, e.PD.DataHeight, e.Legend)

                    If g.CancellationPending = True Then Exit Sub

                    'Computes the page layout
                    LayoutAxes(e, ghPlot)

                    'Draw the background fill
                    If e.PD.ShowBackgroundFill Then
                        LineRenderer.FillLegendArea(e.PD.BackgroundTransparency, e.PD.BackgroundFill, 0, e.Meta.RightEdge, 0, e.Meta.Bottom, ghPlot)
                    End If
                    'Draw the background frame
                    If e.PD.ShowBackgroundFrame Then
                        LineRenderer.DrawLegendFrame(e.PD.BackgroundFrame, 0, e.Meta.RightEdge, 0, e.Meta.Bottom, ghPlot)
                    End If

                    'Compute the interior frame
                    interiorX1 = e.Meta.AxisLoc(leftSide) - e.Meta.iExtend(leftSide)
                    interiorX2 = e.Meta.AxisLoc(rightSide) + e.Meta.iExtend(rightSide)
                    interiorY1 = e.Meta.AxisLoc(topSide) - e.Meta.iExtend(topSide)
                    interiorY2 = e.Meta.AxisLoc(bottomSide) + e.Meta.iExtend(bottomSide)

                    'Draw the interior fill
                    If e.PD.ShowInteriorFill Then
                        LineRenderer.FillLegendArea(e.PD.InteriorTransparency, e.PD.InteriorFill, interiorX1, interiorX2, interiorY1, interiorY2, ghPlot)
                    End If

                    'Set the intercepts and slopes of both scales
                    AxisGeometry.ComputeSlopeIntercept(e.Meta.Min(yIndex), e.Meta.Max(yIndex), MathHelper.QCShowNum(e.Meta.AxisLoc(e.Meta.LoGrp), 0.0), MathHelper.QCShowNum(e.Meta.AxisLoc(e.Meta.HiGrp), 0.0), e.Meta.Intercept(yIndex), e.Meta.Slope(yIndex))
                    AxisGeometry.ComputeSlopeIntercept(e.Meta.Min(xIndex), e.Meta.Max(xIndex), MathHelper.QCShowNum(e.Meta.AxisLoc(e.Meta.LoNum), 0.0), MathHelper.QCShowNum(e.Meta.AxisLoc(e.Meta.HiNum), 0.0), e.Meta.Intercept(xIndex), e.Meta.Slope(xIndex))

                    ' The group axes take the xIndex slope and intercept, and the numeric axes
                    ' take the yIndex ones, matching the Min/Max pairs copied from those axes
                    ' above.
                    e.Axis(e.Meta.LoGrp).Intercept = e.Meta.Intercept(xIndex)
                    e.Axis(e.Meta.LoGrp).Slope = e.Meta.Slope(xIndex)

                    e.Axis(e.Meta.HiGrp).Intercept = e.Meta.Intercept(xIndex)
                    e.Axis(e.Meta.HiGrp).Slope = e.Meta.Slope(xIndex)

                    e.Axis(e.Meta.LoNum).Intercept = e.Meta.Intercept(yIndex)
                    e.Axis(e.Meta.LoNum).Slope = e.Meta.Slope(yIndex)

                    e.Axis(e.Meta.HiNum).Intercept = e.Meta.Intercept(yIndex)
                    e.Axis(e.Meta.HiNum).Slope = e.Meta.Slope(yIndex)

                    If g.CancellationPending = True Then Exit Sub

                    ' Axis lines are drawn once with order -1 before the ordered drawing loop.
                    LineRenderer.DrawAxisPart(-1, e.Axis(e.Meta.LoVert), e.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, e.Axis(e.Meta.HiVert), e.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, e.Axis(e.Meta.HiHort), e.Meta, ghPlot)
                    LineRenderer.DrawAxisPart(-1, e.Axis(e.Meta.LoHort), e.Meta, ghPlot)

                    'Set the curve points boxplot curves if there are any.  Final points for plotting
                    Call ComputeDensities(e, plotData, plotValues, sortIndex, groupIndex, densityTrace, densityPoints, fiveNumSummaries)

                    'Select which plots to draw
                    Call AssignObjectOrder(e)

                    'Draws all plots in proper order
                    Call AxisRangeCalculator.SetXY(0, xyCount, xyArray)

                    ' Items are painted in SubOrder sequence, from 0 to NumOrderDisplayed
                    ' inclusive, so later items cover earlier ones. Cancellation is checked before
                    ' each item.
                    For orderNum = 0 To e.NumOrderDisplayed

                        If g.CancellationPending = True Then Exit Sub
                        plotOrder = e.SubOrder(orderNum)
                        Select Case plotOrder
                            Case _POrder.Titles
                                'Draw the graphs titles.
                                'Draw Title1 for the first factor category class
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.iPlot(leftSide), e.Meta.iPlot(rightSide), e.Meta.Title1(topSide), topSide, e.Labs.Title1(topSide), ghPlot)
                                'Draw Title2 for the first factor category class
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.iPlot(leftSide), e.Meta.iPlot(rightSide), e.Meta.Title2(topSide), topSide, e.Labs.Title2(topSide), ghPlot)
                                'Draw Title1 for the second factor category class
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.iPlot(leftSide), e.Meta.iPlot(rightSide), e.Meta.Title1(bottomSide), bottomSide, e.Labs.Title1(bottomSide), ghPlot)
                                'Draw Title2 for the second factor category class
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.iPlot(leftSide), e.Meta.iPlot(rightSide), e.Meta.Title2(bottomSide), bottomSide, e.Labs.Title2(bottomSide), ghPlot)
                                'Draw Title1 for the Vertical Categorical
                                ChartHelpers.DrawTitle(e.Meta.Title1(leftSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), leftSide, e.Labs.Title1(leftSide), ghPlot)
                                'Draw Title2 for the Vertical Categorical
                                ChartHelpers.DrawTitle(e.Meta.Title2(leftSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), leftSide, e.Labs.Title2(leftSide), ghPlot)
                                'Draw Title1 for the Horizontal Categorical
                                ChartHelpers.DrawTitle(e.Meta.Title1(rightSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), rightSide, e.Labs.Title1(rightSide), ghPlot)
                                'Draw Title2 for the Horizontal Categorical
                                ChartHelpers.DrawTitle(e.Meta.Title2(rightSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), rightSide, e.Labs.Title2(rightSide), ghPlot)
                            Case _POrder.Labels
                                'Draw Vertical and Horizontal Numerical and Categorical labels
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.AxisLabelLoc(topSide), e.Meta.HiHort, e.Axis(e.Meta.HiHort).Label, ghPlot)
                                ChartHelpers.PlaceTitle(e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.AxisLoc(leftSide), e.Meta.AxisLoc(rightSide), e.Meta.AxisLabelLoc(bottomSide), e.Meta.LoHort, e.Axis(e.Meta.LoHort).Label, ghPlot)
                                ChartHelpers.DrawTitle(e.Meta.AxisLabelLoc(leftSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), e.Meta.LoVert, e.Axis(e.Meta.LoVert).Label, ghPlot)
                                ChartHelpers.DrawTitle(e.Meta.AxisLabelLoc(rightSide), e.Meta.AxisLoc(topSide), e.Meta.AxisLoc(bottomSide), e.Meta.HiVert, e.Axis(e.Meta.HiVert).Label, ghPlot)
                            Case _POrder.GridLinesHMajor
                                'Draws the Horizontal line from the Horizontal categorical axis if needed
                                drawHoriz = False
                                ' Only one horizontal grid is drawn. The high axis wins, and the
                                ' low axis is used only when the high one has neither major nor
                                ' minor grid active.
                                If e.Axis(e.Meta.HiHort).GridMajor.Active Then drawHoriz = True
                                If e.Axis(e.Meta.HiHort).GridMinor.Active Then drawHoriz = True
                                If drawHoriz Then Call LineRenderer.DrawAxisPart(_POrder.GridLinesHMajor, e.Axis(e.Meta.HiHort), e.Meta, ghPlot)

                                If drawHoriz = False Then
                                    If e.Axis(e.Meta.LoHort).GridMajor.Active Then drawHoriz = True
                                    If e.Axis(e.Meta.LoHort).GridMinor.Active Then drawHoriz = True
                                    If drawHoriz Then Call LineRenderer.DrawAxisPart(_POrder.GridLinesHMajor, e.Axis(e.Meta.LoHort), e.Meta, ghPlot)
                                End If
                                'Draws Extra lines that are on the X data
                                Call LineRenderer.DrawRotatedExtraLines(0, e.Meta, e.NumExtraLines, e.ExtraLines, e.ExtraLineAddEnds, e.Axis(e.Meta.LoVert), e.Axis(e.Meta.HiHort), ghPlot)
                            Case _POrder.GridLinesNMajor
                                'Set up grid lines for the Numerical Axes
                                'Sets the vertical axis on the left is used as a default

                                drawVert = False
                                ' Likewise only one vertical grid is drawn, with the low vertical
                                ' axis taking priority over the high one.
                                If e.Axis(e.Meta.LoVert).GridMajor.Active Then drawVert = True
                                If e.Axis(e.Meta.LoVert).GridMinor.Active Then drawVert = True
                                If drawVert Then Call LineRenderer.DrawAxisPart(_POrder.GridLinesNMajor, e.Axis(e.Meta.LoVert), e.Meta, ghPlot)

                                If drawVert = False Then
                                    If e.Axis(e.Meta.HiVert).GridMajor.Active Then drawVert = True
                                    If e.Axis(e.Meta.HiVert).GridMinor.Active Then drawVert = True
                                    If drawVert Then Call LineRenderer.DrawAxisPart(_POrder.GridLinesNMajor, e.Axis(e.Meta.HiVert), e.Meta, ghPlot)
                                End If
                                'Draws Extra lines that are on the Y data
                                Call LineRenderer.DrawRotatedExtraLines(1, e.Meta, e.NumExtraLines, e.ExtraLines, e.ExtraLineAddEnds, e.Axis(e.Meta.LoVert), e.Axis(e.Meta.HiHort), ghPlot)
                            Case _POrder.NumAxisHMajor
                                'Draws the 0% and 100% on the Horizontal Categorical axis
                                If e.Axis(e.Meta.HiHort).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(_POrder.NumAxisHMajor, e.Axis(e.Meta.HiHort), e.Meta, ghPlot)
                                If e.Axis(e.Meta.LoHort).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(_POrder.NumAxisHMajor, e.Axis(e.Meta.LoHort), e.Meta, ghPlot)
                            Case _POrder.NumAxisNMajor
                                'Draws the 0% and 100% on the Vertical Numerical Axis
                                If e.Axis(e.Meta.HiHort).Ref.Active Then AxisGeometry.DrawTickLabels(e.Axis(e.Meta.HiHort), ghPlot)
                                If e.Axis(e.Meta.LoHort).Ref.Active Then AxisGeometry.DrawTickLabels(e.Axis(e.Meta.LoHort), ghPlot)
                            Case _POrder.AxisTickMajorH
                                'Draws the vertical tics on top and bottom or the horizontal axes.
                                drawHTicks = False
                                'Top
                                If e.Axis(e.Meta.HiHort).TickMajor.Active Then drawHTicks = True
                                If e.Axis(e.Meta.HiHort).TickMinor.Active Then drawHTicks = True
                                If drawHTicks Then
                                    Call LineRenderer.DrawAxisPart(_POrder.AxisTickMajorH, e.Axis(e.Meta.HiHort), e.Meta, ghPlot)
                                End If

                                drawHTicks = False

                                'Bottom
                                If e.Axis(e.Meta.LoHort).TickMajor.Active Then drawHTicks = True
                                If e.Axis(e.Meta.LoHort).TickMinor.Active Then drawHTicks = True

                                Call LineRenderer.DrawAxisPart(_POrder.AxisTickMajorH, e.Axis(e.Meta.LoHort), e.Meta, ghPlot)
                            Case _POrder.NumAxisHNumAxisN
                                'Draws the vertical axis lines
                                If e.Axis(e.Meta.LoVert).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(_POrder.NumAxisHNumAxisN, e.Axis(e.Meta.LoVert), e.Meta, ghPlot)
                                If e.Axis(e.Meta.HiVert).Line.Active = _ActiveType.Active Then Call LineRenderer.DrawAxisPart(_POrder.NumAxisHNumAxisN, e.Axis(e.Meta.HiVert), e.Meta, ghPlot)
                            Case _POrder.AxisHRef
                                If e.Axis(e.Meta.LoVert).Ref.Active Then AxisGeometry.DrawTickLabels(e.Axis(e.Meta.LoVert), ghPlot)
                                If e.Axis(e.Meta.HiVert).Ref.Active Then AxisGeometry.DrawTickLabels(e.Axis(e.Meta.HiVert), ghPlot)
                            Case _POrder.AxisTickMajorN
                                'Draws the tics on the left and right or the vertical axes.
                                drawVTicks = False
                                'Right
                                If e.Axis(e.Meta.LoVert).TickMajor.Active Then drawVTicks = True
                                If e.Axis(e.Meta.LoVert).TickMinor.Active Then drawVTicks = True
                                If drawVTicks Then
                                    Call LineRenderer.DrawAxisPart(_POrder.AxisTickMajorN, e.Axis(e.Meta.LoVert), e.Meta, ghPlot)
                                End If
                                drawVTicks = False
                                'Left
                                If e.Axis(e.Meta.HiVert).TickMajor.Active Then drawVTicks = True
                                If e.Axis(e.Meta.HiVert).TickMinor.Active Then drawVTicks = True
                                If drawVTicks Then
                                    Call LineRenderer.DrawAxisPart(_POrder.AxisTickMajorN, e.Axis(e.Meta.HiVert), e.Meta, ghPlot)
                                End If
                            Case _POrder.Curve
                                Call DrawCurvePartsBP(_POrder.Curve, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Bands
                                Call DrawCurvePartsBP(_POrder.Bands, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Histo
                                Call DrawCurvePartsBP(_POrder.Histo, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Median
                                Call DrawCurvePartsBP(_POrder.Median, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Means
                                Call DrawCurvePartsBP(_POrder.Means, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Lines
                                ' Connecting lines are drawn if any one of the eight between,
                                ' within, 50% or mean options is on.
                                drawLines = 0
                                If e.Box.Side(0).ShowConnectWithin Then drawLines = 1
                                If e.Box.Side(1).ShowConnectWithin Then drawLines = 1
                                If e.Box.Side(0).ShowConnectBetween Then drawLines = 1
                                If e.Box.Side(1).ShowConnectBetween Then drawLines = 1
                                If e.Box.ShowConnectBetween50 Then drawLines = 1
                                If e.Box.ShowConnectWithin50 Then drawLines = 1
                                If e.Box.ShowConnectBetweenMeans Then drawLines = 1
                                If e.Box.ShowConnectWithinMeans Then drawLines = 1

                                If drawLines Then Call DrawCurvePartsBP(_POrder.Lines, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                            Case _POrder.Ext
                                ' Extensions are drawn when either side's box extension or the
                                ' median extension is on.
                                If e.Box.Side(0).ShowBoxExtensions Or e.Box.Side(1).ShowBoxExtensions Or e.Box.ShowMedianExtension Then
                                    Call DrawCurvePartsBP(_POrder.Ext, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                                End If
                            Case _POrder.DotPlot
                                If e.Box.ShowDotPlot Then
                                    Call DrawCurvePartsBP(_POrder.DotPlot, e, plotValues, sortIndex, groupIndex, groupLabels, densityTrace, densityPoints, fiveNumSummaries, ghPlot)
                                End If
                            Case _POrder.Extra
                                'Draws the permanant lines on top of the plot
                                If e.NumLines > 0 Then
                                    LineRenderer.DrawActiveLines(e.Meta.Rotated, e.NumLines, e.Line, e.Meta, e.Axis(e.Meta.LoVert), e.Axis(e.Meta.HiHort), ghPlot)
                                End If
                            Case _POrder.ExtraSym
                                'Draws permanant symbols on the plot
                                If e.ExtraSymbols.NumRefs > 0 Then DrawExtraSymbols(e, ghPlot)
                            Case _POrder.Text
                                'Draw the comments on top of the plot
                                For drawCommentNum = 1 To e.Labs.NumComments
                                    ' Comments are placed with the low vertical and low horizontal
                                    ' axes, whereas the extra lines and symbols above use the high
                                    ' horizontal axis.
                                    LineRenderer.DrawValueLabel(e.Meta.Rotated, e.Labs.Comments(drawCommentNum), e.Axis(e.Meta.LoVert), e.Axis(e.Meta.LoHort), e.Meta, ghPlot)
                                Next drawCommentNum
                            Case _POrder.Legend
                                If e.Legend.ShowLegend Then Call DrawLegend(e, ghPlot)
                        End Select
                    Next orderNum

                End Using
            End Using
            'Resets everything after all the homework is done

            ChartHelpers.ClearLabelText(e.Axis(e.Meta.HiGrp).Label)
            ChartHelpers.ClearLabelText(e.Axis(e.Meta.LoGrp).Label)
            ChartHelpers.ClearLabelText(e.Axis(e.Meta.LoNum).Label)
            ChartHelpers.ClearLabelText(e.Axis(e.Meta.HiNum).Label)

            ChartHelpers.ClearLabelText(e.Labs.Title1(topSide))
            ChartHelpers.ClearLabelText(e.Labs.Title2(topSide))
            ChartHelpers.ClearLabelText(e.Labs.Title1(bottomSide))
            ChartHelpers.ClearLabelText(e.Labs.Title2(bottomSide))
            ChartHelpers.ClearLabelText(e.Labs.Title1(leftSide))
            ChartHelpers.ClearLabelText(e.Labs.Title2(leftSide))
            ChartHelpers.ClearLabelText(e.Labs.Title1(rightSide))
            ChartHelpers.ClearLabelText(e.Labs.Title2(rightSide))

            For resetCommentNum = 1 To e.Labs.NumComments
                ChartHelpers.ClearLabelText(e.Labs.Comments(resetCommentNum))
            Next resetCommentNum

            ChartHelpers.ClearLabelText(e.Legend.Label)
            ChartHelpers.ClearLabelText(e.Legend.Label2)
        End Sub
    End Module
End Namespace
