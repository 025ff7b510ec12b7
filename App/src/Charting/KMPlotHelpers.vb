' Renders a survival-curve chart into a metafile named by the input parameters. It folds optional
' data bounds into the axis plot limits, then copies each line's groups into a working GroupData
' array, keeping only points whose validated X is usable, and gathers data extents from the parts
' that will be shown. Those extents set the axis ranges. Labels are then expanded and axis scales
' computed, and when extra-data rescaling applies, every kept coordinate is remapped linearly. The
' legend and plot area are laid out before each axis pair gets its slope and intercept, and
' drawing then follows L.SubOrder, one layer per entry code. L is changed throughout and passed to
' the helpers, and the BackgroundWorker is polled between stages.
Imports System.Drawing.Imaging
Imports BRAVATRO.Enums

Namespace Charting
Partial Friend Module KMPlotHelpers


    'This routine plots kaplan-meier survival plots
    Friend Sub RenderPlot(ByRef p As KMPlotInType, ByRef L As KMPlotType, ByRef BW As System.ComponentModel.BackgroundWorker)
        Dim i, j, k, ng, N As Integer
        Dim iLine, iGroup, Order As Integer
        ' XT, Y, U and Z receive the validated X, Y, upper and lower values of the current point;
        ' X is reused as scratch for the precomputed group extents.
        Dim X, Y, Z, U, XT As Double
        Dim GroupData() As ChartStructures.LinePlotLineDataType
        Dim zMin, zMax As Double
        Dim cMaxY, cMinY As Double
        Dim cMaxX, cMinX As Double
        Dim YMax, YMin As Double
        Dim XMax, XMin As Double
        Dim dMax, dMin As Double
        Dim OrigMin, OrigMax, OrigYMin, OrigYMax As Double
        Dim XFactor, YFactor As Double
        Dim XScale, YScale As Integer
        Dim XMinPlot, XMaxPlot, YMinPlot, YMaxPlot As Double
        Dim XL, XR, YL, YH As Integer
        Dim OneBound, CalcExtraDataPnts As Boolean
        Dim ShowLine, ShowCL, ShowData, ShowLegendGroups, ShowLoc As Boolean
        Dim XOk, YOk, UpperOk, LowerOk As Boolean

        ' Plot-type settings are applied before PD.Orientation is read, so any orientation they
        ' set is the one the metafile receives.
        L.ApplyPlotTypeSettings()
        L.Meta.SetOrientation(L.PD.Orientation)

        'init to blank plot
        If FileHelpers.TextLength(p.SpInParms.MetaFileName) <> 0 Then
            ' A file left by an earlier render is removed before a new metafile is created under
            ' the same name; a zero-length name skips deletion, yet is still stored in MFName.
            FileHelpers.DeleteFile(p.SpInParms.MetaFileName)
        End If
        L.MFName = p.SpInParms.MetaFileName

        ' When no metafile can be created the routine returns before any label text is built, so
        ' the clearing at the end is not needed on that path; the Using blocks dispose MF and Gr
        ' on every exit.
        Using MF As Metafile = AxisRangeCalculator.CreateMetafile(L.MFName)
            If IsNothing(MF) Then Exit Sub

            Using Gr As Graphics = Graphics.FromImage(MF)
                Gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                Gr.TextRenderingHint = CType(ReportSettings.TextHint, System.Drawing.Text.TextRenderingHint)

                ' Both X axes (2 and 3) share one display-index setting, so their tick positions
                ' come from the same source.
                L.Axis(2).DisplayIndexes = L.XDisplayIndexes
                L.Axis(3).DisplayIndexes = L.XDisplayIndexes

                'determine graph scale size
                AxisRangeCalculator.LinkAxes(L.Axis(2), L.Axis(0))
                AxisRangeCalculator.LinkAxes(L.Axis(3), L.Axis(1))

                'get pretty axes
                ChartAxisHelpers.InitAxis(2, L.Axis(2))
                ChartAxisHelpers.InitAxis(3, L.Axis(3))
                ChartAxisHelpers.InitAxis(0, L.Axis(0))
                ChartAxisHelpers.InitAxis(1, L.Axis(1))

                'determine withing plot axes
                N = 0
                ' Throughout this routine -1.7E+308 marks a value as not set. A data bound fills
                ' the plot limit of both Y axes only when axis 0 has no limit of its own;
                ' otherwise N records that the limit was preset, adding 1 for the minimum and 2
                ' for the maximum, so N is 3 when both were preset. ExpandAxisRange receives that
                ' N and is reached only when a YMax bound is given.
                If (L.DataBounds.YMin <> -1.7E+308) Or (L.DataBounds.YMax <> -1.7E+308) Then
                    If L.DataBounds.YMin <> -1.7E+308 Then
                        If L.Axis(0).Ref.MinPlot = -1.7E+308 Then
                            L.Axis(0).Ref.MinPlot = L.DataBounds.YMin
                            L.Axis(1).Ref.MinPlot = L.DataBounds.YMin
                        Else
                            N = 1
                        End If
                    End If
                    If L.DataBounds.YMax <> -1.7E+308 Then
                        If L.Axis(0).Ref.MaxPlot = -1.7E+308 Then
                            L.Axis(0).Ref.MaxPlot = L.DataBounds.YMax
                            L.Axis(1).Ref.MaxPlot = L.DataBounds.YMax
                        Else
                            N = N + 2
                        End If
                        PlotCalculations.ExpandAxisRange(L.Axis(0).Ref.MinPlot, L.Axis(0).Ref.MaxPlot, N)
                        PlotCalculations.ExpandAxisRange(L.Axis(1).Ref.MinPlot, L.Axis(1).Ref.MaxPlot, N)
                    End If
                End If

                N = 0
                ' Same scheme as the Y block, but axis 3 decides whether the limit was preset, and
                ' the value is then written to both axis 3 and axis 2.
                If (L.DataBounds.XMin <> -1.7E+308) Or (L.DataBounds.XMax <> -1.7E+308) Then
                    If L.DataBounds.XMin <> -1.7E+308 Then
                        If L.Axis(3).Ref.MinPlot = -1.7E+308 Then
                            L.Axis(3).Ref.MinPlot = L.DataBounds.XMin
                            L.Axis(2).Ref.MinPlot = L.DataBounds.XMin
                        Else
                            N = 1
                        End If
                    End If

                    If L.DataBounds.XMax <> -1.7E+308 Then
                        If L.Axis(3).Ref.MaxPlot = -1.7E+308 Then
                            L.Axis(3).Ref.MaxPlot = L.DataBounds.XMax
                            L.Axis(2).Ref.MaxPlot = L.DataBounds.XMax
                        Else
                            N = N + 2
                        End If

                        PlotCalculations.ExpandAxisRange(L.Axis(3).Ref.MinPlot, L.Axis(3).Ref.MaxPlot, N)
                        PlotCalculations.ExpandAxisRange(L.Axis(2).Ref.MinPlot, L.Axis(2).Ref.MaxPlot, N)
                    End If
                End If

                'alloc mem for transformed data
                ReDim GroupData(0 To L.MaxDataIndex)
                ' GroupData is indexed 1 to MaxDataIndex, and index 0 is unused. j counts every
                ' kept point across all lines and groups and becomes PD.SampleCount.
                j = 0
                XScale = L.Axis(2).Scale
                YScale = L.Axis(0).Scale
                XMinPlot = L.Axis(3).Ref.MinPlot
                YMinPlot = L.Axis(0).Ref.MinPlot
                XMaxPlot = L.Axis(3).Ref.MaxPlot
                YMaxPlot = L.Axis(0).Ref.MaxPlot
                XMax = -1.7E+308
                YMax = -1.7E+308
                XMin = 1.7E+308
                YMin = 1.7E+308
                dMin = 1.7E+308
                dMax = -1.7E+308
                zMin = 1.7E+308
                zMax = -1.7E+308
                cMaxY = -1.7E+308
                cMinY = 1.7E+308
                cMaxX = -1.7E+308
                cMinX = 1.7E+308
                OneBound = False
                CalcExtraDataPnts = False
                ' Extra-point rescaling is enabled only when GraphicsInitType is not 2,
                ' RescaleExData is set and Ex.Custom is 0. It forces every in-bounds flag True and
                ' triggers the remapping after the axes are scaled.
                If p.SpInParms.GraphicsInitType <> 2 Then
                    If L.RescaleExData Then
                        If L.Ex.Custom = 0 Then CalcExtraDataPnts = True
                    End If
                End If
                ' ng starts at MaxGroups and is lowered by each line's group count through MinInt.
                ' It is never reset between lines, so it ends as the smallest count seen, and the
                ' legend loop later uses that value.
                ng = ReportSettings.MaxGroups
                For iLine = 1 To L.MaxDataIndex
                    ' A line counts as shown when either its curve or its shading is active;
                    ' confidence limits follow the same rule with their line and shade.
                    ShowLine = (L.PlotLines(iLine).PlotLine.Active <> 0) Or (L.PlotLines(iLine).PlotLineShade.Active <> _YesNo.No)
                    ShowCL = (L.PlotLines(iLine).CLLine.Active <> 0) Or (L.PlotLines(iLine).CLShade.Active <> _YesNo.No)

                    If iLine = L.DataSymIndex Then
                        ' Data symbols, censor symbols and censor ticks only affect the line at
                        ' DataSymIndex. Their values are combined with Or and then tested against
                        ' zero, so any nonzero flag enables them.
                        ShowData = (L.DataSymbols.ShowSymbols Or L.CensorSymbols.ShowSymbols Or L.CensorTick.Active) <> 0
                    Else
                        ShowData = False
                    End If

                    'assume input is correct
                    L.PD.NumGroups = p.LineData(iLine).NumGroups
                    ' PD.NumGroups is overwritten for each line, so after the loop it holds the
                    ' last line's count. The rescaling loop and the legend visibility call use
                    ' that count for every line.
                    ng = MathHelper.MinInt(L.PD.NumGroups, ng)

                    For iGroup = 1 To ng
                        L.PlotLines(iLine).PlotLine.Line.Group(iGroup).Text = p.LineData(iLine).Groups(iGroup).Label
                        ' When a line has more groups than MaxGroups, the label of the last
                        ' displayed group gets a string-table text appended. For example, with 12
                        ' groups and MaxGroups 10, group 10 receives it.
                        If L.PD.NumGroups > ReportSettings.MaxGroups Then
                            If iGroup = ReportSettings.MaxGroups Then L.PlotLines(iLine).PlotLine.Line.Group(iGroup).Text &= StringTable2.GetText(181242)
                        End If
                    Next iGroup

                    ' GroupData is sized to the full group count rather than ng, so points in
                    ' groups beyond the legend limit are still copied and still contribute to the
                    ' extents.
                    GroupData(iLine).NumGroups = L.PD.NumGroups
                    ReDim Preserve GroupData(iLine).Groups(0 To L.PD.NumGroups)
                    For iGroup = 1 To L.PD.NumGroups
                        If ShowLine Or ShowData Then
                            ' The input's precomputed group extents are folded in before any point
                            ' is read, and marker values are skipped. Only the maximum X is taken
                            ' here; the minimum X comes from the points.
                            X = p.LineData(iLine).Groups(iGroup).XMinMax.Max
                            If X <> -1.7E+308 Then dMax = MathHelper.Larger(dMax, X)

                            X = p.LineData(iLine).Groups(iGroup).YMinMax.Max
                            If X <> -1.7E+308 Then zMax = MathHelper.Larger(zMax, X)

                            X = p.LineData(iLine).Groups(iGroup).YMinMax.Min
                            If X <> -1.7E+308 Then zMin = MathHelper.MinPlot(zMin, X)

                        End If

                        ' Confidence-limit extents from the input feed cMaxY and cMinY; these are
                        ' merged into the Y range after the line's groups are finished.
                        If ShowCL Then
                            X = p.LineData(iLine).Groups(iGroup).CLMinMax.Max
                            If X <> -1.7E+308 Then cMaxY = MathHelper.Larger(cMaxY, X)
                            X = p.LineData(iLine).Groups(iGroup).CLMinMax.Min
                            If X <> -1.7E+308 Then cMinY = MathHelper.MinPlot(cMinY, X)
                        End If

                        ' The reference value is copied unchanged here and is remapped later only
                        ' when extra-point rescaling is on.
                        GroupData(iLine).Groups(iGroup).RefValue = p.LineData(iLine).Groups(iGroup).RefValue

                        ' XYData is first sized to the input point count and is trimmed to the
                        ' kept count once the points have been scanned.
                        ReDim Preserve GroupData(iLine).Groups(iGroup).XYData(0 To p.LineData(iLine).Groups(iGroup).NumDataPoints)
                        For k = 1 To p.LineData(iLine).Groups(iGroup).NumDataPoints
                            ' Each coordinate is checked against its axis scale and the plot
                            ' limits, giving a converted value and an in-range flag. Upper and
                            ' lower limits use the Y axis scale and limits.
                            ChartHelpers.ValidateAxisValue(p.LineData(iLine).Groups(iGroup).XYData(k).X, XScale, XMinPlot, XMaxPlot, XT, XOk)
                            ChartHelpers.ValidateAxisValue(p.LineData(iLine).Groups(iGroup).XYData(k).Y, YScale, YMinPlot, YMaxPlot, Y, YOk)
                            ChartHelpers.ValidateAxisValue(p.LineData(iLine).Groups(iGroup).XYData(k).Upper, YScale, YMinPlot, YMaxPlot, U, UpperOk)
                            ChartHelpers.ValidateAxisValue(p.LineData(iLine).Groups(iGroup).XYData(k).Lower, YScale, YMinPlot, YMaxPlot, Z, LowerOk)
                            ' A point is dropped only when its validated X is the marker. A point
                            ' with a marker Y is still kept and counted in j.
                            If XT <> -1.7E+308 Then
                                j = j + 1
                                GroupData(iLine).Groups(iGroup).NumDataPoints = GroupData(iLine).Groups(iGroup).NumDataPoints + 1
                                With GroupData(iLine).Groups(iGroup).XYData(GroupData(iLine).Groups(iGroup).NumDataPoints)
                                    .X = XT
                                    .Y = Y
                                    .Text = p.LineData(iLine).Groups(iGroup).XYData(k).Text
                                    .Censor = p.LineData(iLine).Groups(iGroup).XYData(k).Censor
                                    .Lower = Z
                                    .Upper = U

                                    ' And binds tighter than Or, so each flag is (XOk And YOk) Or
                                    ' CalcExtraDataPnts. For example, XOk True and YOk False gives
                                    ' False, unless rescaling is on, which gives True. When the
                                    ' value is the marker the flag is not assigned and keeps its
                                    ' default.
                                    If Y <> -1.7E+308 Then .XYInBounds = XOk And YOk Or CalcExtraDataPnts
                                    If Z <> -1.7E+308 Then .LowerInBounds = XOk And LowerOk Or CalcExtraDataPnts
                                    If U <> -1.7E+308 Then .UpperInBounds = XOk And UpperOk Or CalcExtraDataPnts

                                    ' An in-bounds upper or lower limit widens the confidence
                                    ' extents. It also sets OneBound, which records that at least
                                    ' one point anywhere was inside the plot.
                                    If ShowCL Then
                                        If .UpperInBounds = True Then
                                            OneBound = True
                                            If XT > cMaxX Then cMaxX = XT
                                            If XT < cMinX Then cMinX = XT
                                            If U > cMaxY Then cMaxY = U
                                        End If
                                        If .LowerInBounds = True Then
                                            OneBound = True
                                            If XT > cMaxX Then cMaxX = XT
                                            If XT < cMinX Then cMinX = XT
                                            If Z < cMinY Then cMinY = Z
                                        End If
                                    End If

                                    ' Only in-bounds points of a shown curve or symbol layer widen
                                    ' the d and z extents, so points outside the plot limits do
                                    ' not stretch the axes.
                                    If (ShowLine Or ShowData) Then
                                        If .XYInBounds = True Then
                                            OneBound = True
                                            If XT > dMax Then dMax = XT
                                            If XT < dMin Then dMin = XT
                                            If Y > zMax Then zMax = Y
                                            If Y < zMin Then zMin = Y
                                        End If
                                    End If

                                    If iLine = 1 Then
                                        If XT > XMax Then XMax = XT
                                        If Y > YMax Then YMax = Y
                                        If XT < XMin Then XMin = XT
                                        If Y < YMin Then YMin = Y
                                    End If
                                End With
                            End If
                        Next k

                        ' Trimming to the kept count keeps the first NumDataPoints entries; when
                        ' nothing was kept, only index 0 remains.
                        ReDim Preserve GroupData(iLine).Groups(iGroup).XYData(0 To GroupData(iLine).Groups(iGroup).NumDataPoints)
                    Next iGroup
                    ' The c values are not reset per line, so confidence extents gathered from
                    ' earlier lines are merged again on each later line where confidence limits
                    ' are shown.
                    If ShowCL Then
                        dMax = MathHelper.Larger(dMax, cMaxX)
                        dMin = MathHelper.MinPlot(dMin, cMinX)
                        zMax = MathHelper.Larger(zMax, cMaxY)
                        zMin = MathHelper.MinPlot(zMin, cMinY)
                    End If
                Next iLine

                If OneBound = False Then
                    dMin = XMin
                    dMax = XMax
                    zMin = YMin
                    zMax = YMax
                End If
                ' Both axes of a pair receive the same data extents: axes 2 and 3 take the X
                ' range, and axes 0 and 1 take the Y range.
                L.Axis(2).Ref.DataMax = dMax
                L.Axis(2).Ref.DataMin = dMin
                L.Axis(3).Ref.DataMax = dMax
                L.Axis(3).Ref.DataMin = dMin

                L.Axis(0).Ref.DataMax = zMax
                L.Axis(0).Ref.DataMin = zMin
                L.Axis(1).Ref.DataMax = zMax
                L.Axis(1).Ref.DataMin = zMin

                ' Cancelling here disposes the metafile and graphics through the Using blocks. The
                ' label clearing at the end of the routine is not reached on this path.
                If BW.CancellationPending Then Exit Sub

                SyncAxisVisibility(L)

                ' The sample count is the number of points kept over all lines, including points
                ' outside the plot limits.
                L.PD.SampleCount = j
                L.PD.LogScale(L.PD.XIndex) = L.Axis(2).Scale
                L.PD.LogScale(L.PD.YIndex) = L.Axis(0).Scale
                ' Each axis pair gets its range from the gathered extents, before the labels are
                ' built and the scales computed.
                AxisRangeCalculator.SetAxisRange(L.Axis(2), L.Axis(3), dMin, dMax)
                AxisRangeCalculator.SetAxisRange(L.Axis(0), L.Axis(1), zMin, zMax)

                ' Label and title text is expanded from the input parameters here and cleared
                ' after drawing, so each label built here has a matching clear at the end.
                ChartHelpers.BuildLabelText(L.Axis(2).Label, p.SpInParms)
                ChartHelpers.BuildLabelText(L.Axis(3).Label, p.SpInParms)
                ChartHelpers.BuildLabelText(L.Axis(0).Label, p.SpInParms)
                ChartHelpers.BuildLabelText(L.Axis(1).Label, p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title1(2), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title2(2), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title1(3), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title2(3), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title1(0), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title2(0), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title1(1), p.SpInParms)
                ChartHelpers.BuildLabelText(L.Labs.Title2(1), p.SpInParms)
                For iLine = 1 To L.Labs.NumComments
                    ChartHelpers.BuildLabelText(L.Labs.Comments(iLine), p.SpInParms)
                Next iLine

                ChartHelpers.BuildLabelText(L.Legend.Label, p.SpInParms)
                ChartHelpers.BuildLabelText(L.Legend.Label2, p.SpInParms)

                If BW.CancellationPending Then Exit Sub

                ' Scales must be computed before Meta copies Maximum and Minimum, and before the
                ' rescaling that reads those values and DataMinNice.
                ChartHelpers.ComputeAxisScale(L.Axis(0))
                ChartHelpers.ComputeAxisScale(L.Axis(1))
                ChartHelpers.ComputeAxisScale(L.Axis(2))
                ChartHelpers.ComputeAxisScale(L.Axis(3))

                L.Meta.Max(L.Meta.iX) = L.Axis(2).Ref.Maximum
                L.Meta.Min(L.Meta.iX) = L.Axis(2).Ref.Minimum
                L.Meta.Max(L.Meta.iY) = L.Axis(0).Ref.Maximum
                L.Meta.Min(L.Meta.iY) = L.Axis(0).Ref.Minimum

                ' The target range is the data bound clipped to the axis range, or the full axis
                ' range when no bound is set. The source range is the data bound itself, or the
                ' nice data extent.
                If CalcExtraDataPnts Then
                    'reset the extra datapoints to a larger range
                    If L.DataBounds.XMin <> -1.7E+308 Then
                        XMin = MathHelper.Larger(L.DataBounds.XMin, L.Axis(3).Ref.Minimum)
                        OrigMin = L.DataBounds.XMin
                    Else
                        XMin = L.Axis(3).Ref.Minimum
                        OrigMin = L.Axis(3).Ref.DataMinNice
                    End If

                    If L.DataBounds.XMax <> -1.7E+308 Then
                        XMax = MathHelper.MinPlot(L.DataBounds.XMax, L.Axis(3).Ref.Maximum)
                        OrigMax = L.DataBounds.XMax
                    Else
                        XMax = L.Axis(3).Ref.Maximum
                        OrigMax = L.Axis(3).Ref.DataMaxNice
                    End If

                    If L.DataBounds.YMin <> -1.7E+308 Then
                        YMin = MathHelper.Larger(L.DataBounds.YMin, L.Axis(0).Ref.Minimum)
                        OrigYMin = L.DataBounds.YMin
                    Else
                        YMin = L.Axis(0).Ref.Minimum
                        OrigYMin = L.Axis(0).Ref.DataMinNice
                    End If

                    If L.DataBounds.YMax <> -1.7E+308 Then
                        YMax = MathHelper.MinPlot(L.DataBounds.YMax, L.Axis(0).Ref.Maximum)
                        OrigYMax = L.DataBounds.YMax
                    Else
                        YMax = L.Axis(0).Ref.Maximum
                        OrigYMax = L.Axis(0).Ref.DataMaxNice
                    End If

                    ' Each kept value maps as (v - OrigMin) * Factor + Min. For example, OrigMin
                    ' 0, OrigMax 10, XMin 2 and XMax 8 give XFactor 0.6, so X = 10 becomes 8 and X
                    ' = 5 becomes 5. Equal source limits make the Double division return infinity
                    ' or NaN and raise no exception.
                    XFactor = (XMax - XMin) / (OrigMax - OrigMin)
                    YFactor = (YMax - YMin) / (OrigYMax - OrigYMin)
                    ' The inner loop bound is L.PD.NumGroups as left by the last line, and it is
                    ' applied to every line's GroupData.
                    For iLine = 1 To L.MaxDataIndex
                        For iGroup = 1 To L.PD.NumGroups
                            With GroupData(iLine).Groups(iGroup)
                                If .RefValue <> -1.7E+308 Then
                                    .RefValue = ((.RefValue - OrigYMin) * YFactor) + YMin
                                End If

                                For k = 1 To .NumDataPoints
                                    If .XYData(k).X <> -1.7E+308 Then .XYData(k).X = ((.XYData(k).X - OrigMin) * XFactor) + XMin
                                    If .XYData(k).Y <> -1.7E+308 Then .XYData(k).Y = ((.XYData(k).Y - OrigYMin) * YFactor) + YMin
                                    If .XYData(k).Upper <> -1.7E+308 Then .XYData(k).Upper = ((.XYData(k).Upper - OrigYMin) * YFactor) + YMin
                                    If .XYData(k).Lower <> -1.7E+308 Then .XYData(k).Lower = ((.XYData(k).Lower - OrigYMin) * YFactor) + YMin
                                Next k
                            End With
                        Next iGroup
                    Next iLine
                End If

                ' Tick labels are measured with the live Graphics after the final axis ranges are
                ' known and before the legend and plot area take their space.
                LineRenderer.LayoutTickLabels(L.Axis(0), Gr, 0.0#)
                LineRenderer.LayoutTickLabels(L.Axis(1), Gr, 0.0#)
                LineRenderer.LayoutTickLabels(L.Axis(3), Gr, 0.0#)
                LineRenderer.LayoutTickLabels(L.Axis(2), Gr, 0.0#)

                AxisRangeCalculator.InitExtraLines(L.NumExtraLines, L.ExtraLines, L.ExtraLineAddEnds, L.GridLine1(0), L.GridLine2(0), L.GridLine1(1), L.GridLine2(1))

                For iGroup = 1 To ng
                    L.Legend.GLab(iGroup).ShowGroup = (GroupData(1).Groups(iGroup).NumDataPoints > 0)
                Next iGroup

                ShowLegendGroups = False
                If L.PlotLines(1).PlotLine.Active <> 0 Then
                    If L.Legend.TLab(0).Show <> 0 Then ShowLegendGroups = True
                End If
                If (L.PlotLines(1).CLLine.Active <> 0) Then
                    If (L.Legend.TLab(1).Show <> 0) Then
                        ShowLegendGroups = True
                    End If
                End If

                If L.NumPlotLinesDisplayed >= 2 Then
                    If L.PlotLines(2).PlotLine.Active <> 0 Then
                        If L.Legend.TLab(2).Show <> 0 Then ShowLegendGroups = True
                    End If

                    If L.PlotLines(2).CLLine.Active <> 0 Then
                        If L.Legend.TLab(3).Show <> 0 Then ShowLegendGroups = True
                    End If
                End If

                ' With individual plots requested, the legend visibility is computed as if there
                ' were one group.
                If p.SpInParms.IndPlots = 0 Then
                    LegendLayout.UpdateLegendVisibility(L.PD.NumGroups, ShowLegendGroups, L.Legend)
                Else
                    LegendLayout.UpdateLegendVisibility(1, ShowLegendGroups, L.Legend)
                End If

                LegendLayout.LayoutLegendSections(1, L.Legend, Gr)

                ' The legend entries are built in two passes. The Entry array is re-created
                ' between them from the NumEntries left by pass 1, with ten spare slots; ReDim
                ' without Preserve discards the existing entries.
                RenderLegendEntries(1, L, Gr)

                ReDim L.Legend.Entry(0 To L.Legend.NumEntries + 10)

                RenderLegendEntries(2, L, Gr)
                LegendLayout.ArrangeLegend(L.PD.DataWidth, L.PD.DataHeight, L.Legend)

                If BW.CancellationPending Then Exit Sub

                ' LayoutPlotArea fills the Meta positions (RightEdge, Bottom, AxisLoc, iExtend)
                ' that every drawing step below reads.
                LayoutPlotArea(L, Gr)

                If L.PD.ShowBackgroundFill <> 0 Then LineRenderer.FillLegendArea(L.PD.BackgroundTransparency, L.PD.BackgroundFill, 0, L.Meta.RightEdge, 0, L.Meta.Bottom, Gr)
                If L.PD.ShowBackgroundFrame <> 0 Then LineRenderer.DrawLegendFrame(L.PD.BackgroundFrame, 0, L.Meta.RightEdge, 0, L.Meta.Bottom, Gr)
                ' The interior rectangle is the axis box widened by iExtend. The low Y edge uses
                ' iExtend(3) and the high Y edge uses iExtend(2).
                XL = L.Meta.AxisLoc(0) - L.Meta.iExtend(0)
                XR = L.Meta.AxisLoc(1) + L.Meta.iExtend(1)
                YL = L.Meta.AxisLoc(2) - L.Meta.iExtend(3)
                YH = L.Meta.AxisLoc(3) + L.Meta.iExtend(2)

                If L.PD.ShowInteriorFill <> 0 Then LineRenderer.FillLegendArea(L.PD.InteriorTransparency, L.PD.InteriorFill, XL, XR, YL, YH, Gr)
                ' The slope and intercept map axis values to device positions. The Y call passes
                ' AxisLoc(3) then AxisLoc(2), the reverse of the X pairing, and each axis in a
                ' pair then gets a copy of the shared result.
                AxisGeometry.ComputeSlopeIntercept(L.Meta.Min(L.Meta.iY), L.Meta.Max(L.Meta.iY), L.Meta.AxisLoc(3), L.Meta.AxisLoc(2), L.Meta.Intercept(L.Meta.iY), L.Meta.Slope(L.Meta.iY))
                AxisGeometry.ComputeSlopeIntercept(L.Meta.Min(L.Meta.iX), L.Meta.Max(L.Meta.iX), L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.Intercept(L.Meta.iX), L.Meta.Slope(L.Meta.iX))
                L.Axis(3).Intercept = L.Meta.Intercept(L.Meta.iX)
                L.Axis(3).Slope = L.Meta.Slope(L.Meta.iX)
                L.Axis(2).Intercept = L.Meta.Intercept(L.Meta.iX)
                L.Axis(2).Slope = L.Meta.Slope(L.Meta.iX)

                L.Axis(0).Intercept = L.Meta.Intercept(L.Meta.iY)
                L.Axis(0).Slope = L.Meta.Slope(L.Meta.iY)
                L.Axis(1).Intercept = L.Meta.Intercept(L.Meta.iY)
                L.Axis(1).Slope = L.Meta.Slope(L.Meta.iY)

                If BW.CancellationPending Then Exit Sub

                ' Every axis first gets DrawAxisPart with code -1, before any ordered layer is
                ' drawn.
                LineRenderer.DrawAxisPart(-1, L.Axis(0), L.Meta, Gr)
                LineRenderer.DrawAxisPart(-1, L.Axis(1), L.Meta, Gr)
                LineRenderer.DrawAxisPart(-1, L.Axis(2), L.Meta, Gr)
                LineRenderer.DrawAxisPart(-1, L.Axis(3), L.Meta, Gr)

                ' SubOrder sets the drawing sequence from index 0 to NumOrderDisplayed, so later
                ' entries paint over earlier ones. Each code draws one kind of element, and
                ' cancellation is checked before each entry.
                For k = 0 To L.NumOrderDisplayed
                    If BW.CancellationPending Then Exit Sub
                    Order = L.SubOrder(k)
                    Select Case Order
                        Case 26

                            If L.Legend.ShowLegend <> 0 Then
                                RenderLegend(L, Gr)
                            End If
                        Case 5

                            If L.Axis(2).Ref.Active <> 0 Then
                                AxisGeometry.DrawTickLabels(L.Axis(2), Gr)
                            End If

                            If L.Axis(3).Ref.Active <> 0 Then
                                AxisGeometry.DrawTickLabels(L.Axis(3), Gr)
                            End If
                        Case 4

                            If L.Axis(2).Line.Active = 1 Then
                                LineRenderer.DrawAxisPart(4, L.Axis(2), L.Meta, Gr)
                            End If

                            If L.Axis(3).Line.Active = 1 Then
                                LineRenderer.DrawAxisPart(4, L.Axis(3), L.Meta, Gr)
                            End If
                        Case 6

                            ShowLoc = False
                            If L.Axis(2).TickMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(2).TickMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc Then
                                LineRenderer.DrawAxisPart(6, L.Axis(2), L.Meta, Gr)
                            End If


                            ShowLoc = False
                            If L.Axis(3).TickMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(3).TickMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc Then
                                LineRenderer.DrawAxisPart(6, L.Axis(3), L.Meta, Gr)
                            End If
                        ' Axis 3 grid lines are drawn only when axis 2 has no grid active, so at
                        ' most one X grid is drawn.
                        Case 2

                            ShowLoc = False
                            If L.Axis(2).GridMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(2).GridMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc = True Then
                                LineRenderer.DrawAxisPart(2, L.Axis(2), L.Meta, Gr)
                            End If

                            If ShowLoc = False Then
                                'draw grid for right axis
                                If L.Axis(3).GridMajor.Active <> 0 Then ShowLoc = True
                                If L.Axis(3).GridMinor.Active <> 0 Then ShowLoc = True
                                If ShowLoc = True Then
                                    LineRenderer.DrawAxisPart(2, L.Axis(3), L.Meta, Gr)
                                End If
                            End If

                            ' Extra lines are drawn with index 0 in the X grid step and with index
                            ' 1 in the Y grid step, always against axes 0 and 2.
                            LineRenderer.DrawRotatedExtraLines(0, L.Meta, L.NumExtraLines, L.ExtraLines, L.ExtraLineAddEnds, L.Axis(0), L.Axis(2), Gr)
                        Case 8

                            If L.Axis(0).Ref.Active <> 0 Then
                                AxisGeometry.DrawTickLabels(L.Axis(0), Gr)
                            End If

                            If L.Axis(1).Ref.Active <> 0 Then
                                AxisGeometry.DrawTickLabels(L.Axis(1), Gr)
                            End If
                        Case 7

                            If L.Axis(0).Line.Active = 1 Then
                                LineRenderer.DrawAxisPart(7, L.Axis(0), L.Meta, Gr)
                            End If

                            If L.Axis(1).Line.Active = 1 Then
                                LineRenderer.DrawAxisPart(7, L.Axis(1), L.Meta, Gr)
                            End If
                        Case 9

                            ShowLoc = False
                            If L.Axis(0).TickMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(0).TickMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc Then
                                LineRenderer.DrawAxisPart(9, L.Axis(0), L.Meta, Gr)
                            End If

                            ShowLoc = False
                            If L.Axis(1).TickMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(1).TickMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc Then
                                LineRenderer.DrawAxisPart(9, L.Axis(1), L.Meta, Gr)
                            End If
                        ' Same rule as the X grid: the axis 1 grid is used only when axis 0 has
                        ' none.
                        Case 3
                            'Draw gridlines
                            ShowLoc = False
                            If L.Axis(0).GridMajor.Active <> 0 Then ShowLoc = True
                            If L.Axis(0).GridMinor.Active <> 0 Then ShowLoc = True
                            If ShowLoc = True Then
                                LineRenderer.DrawAxisPart(3, L.Axis(0), L.Meta, Gr)
                            End If
                            If ShowLoc = False Then
                                'draw grid for right axis
                                If L.Axis(1).GridMajor.Active <> 0 Then ShowLoc = True
                                If L.Axis(1).GridMinor.Active <> 0 Then ShowLoc = True
                                If ShowLoc = True Then
                                    LineRenderer.DrawAxisPart(3, L.Axis(1), L.Meta, Gr)
                                End If
                            End If
                            LineRenderer.DrawRotatedExtraLines(1, L.Meta, L.NumExtraLines, L.ExtraLines, L.ExtraLineAddEnds, L.Axis(0), L.Axis(2), Gr)
                        Case 23
                            If L.NumLines > 0 Then
                                LineRenderer.DrawActiveLines(False, L.NumLines, L.Line, L.Meta, L.Axis(0), L.Axis(2), Gr)
                            End If
                        Case 24
                            If L.ExtraSymbols.NumRefs > 0 Then
                                RenderExtraSymbols(L, Gr)
                            End If
                        Case 18
                            If L.PlotLines(1).PlotLine.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 17
                            If L.PlotLines(1).CLLine.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 13
                            If L.PlotLines(1).PlotLineShade.Active <> _YesNo.No Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 12
                            If L.PlotLines(1).CLShade.Active <> _YesNo.No Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 16
                            If L.PlotLines(2).PlotLine.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 15
                            If L.PlotLines(2).CLLine.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 11
                            If L.PlotLines(2).PlotLineShade.Active <> _YesNo.No Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 10
                            If L.PlotLines(2).CLShade.Active <> _YesNo.No Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        ' Symbol layers require ShowSymbols to equal exactly 1, while the censor
                        ' tick needs only a nonzero Active value.
                        Case 21
                            If L.DataSymbols.ShowSymbols = 1 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 20
                            If L.CensorSymbols.ShowSymbols = 1 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 19
                            If L.CensorTick.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 22
                            ' A Dim without an initializer inside the loop keeps its value between
                            ' passes of the k loop. Once set, refLinesActive stays True for any later 22
                            ' entry in SubOrder.
                            Dim refLinesActive As Boolean
                            If L.XRefValsLine.Active <> 0 Then refLinesActive = True
                            If L.YRefValsLine.Active <> 0 Then refLinesActive = True
                            If refLinesActive Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        Case 14

                            If L.RefLineSingle.Active <> 0 Then
                                RenderPlotLayers(Order, GroupData, L, Gr, BW)
                            End If
                        ' The horizontal-axis titles are placed between AxisLoc(0) and AxisLoc(1)
                        ' within the iPlot span; the vertical titles are drawn along AxisLoc(2) to
                        ' AxisLoc(3).
                        Case 0
                            'titles
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.iPlot(0), L.Meta.iPlot(1), L.Meta.Title1(2), 2, L.Labs.Title1(2), Gr)
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.iPlot(0), L.Meta.iPlot(1), L.Meta.Title2(2), 2, L.Labs.Title2(2), Gr)
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.iPlot(0), L.Meta.iPlot(1), L.Meta.Title1(3), 3, L.Labs.Title1(3), Gr)
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.iPlot(0), L.Meta.iPlot(1), L.Meta.Title2(3), 3, L.Labs.Title2(3), Gr)

                            ChartHelpers.DrawTitle(L.Meta.Title1(0), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 0, L.Labs.Title1(0), Gr)
                            ChartHelpers.DrawTitle(L.Meta.Title2(0), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 0, L.Labs.Title2(0), Gr)

                            ChartHelpers.DrawTitle(L.Meta.Title1(1), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 1, L.Labs.Title1(1), Gr)
                            ChartHelpers.DrawTitle(L.Meta.Title2(1), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 1, L.Labs.Title2(1), Gr)
                        Case 1
                            ' The axis labels use the same placement routines as the titles, but
                            ' both the horizontal span and its limits come from the axis
                            ' locations.
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.AxisLabelLoc(2), 2, L.Axis(2).Label, Gr)
                            ChartHelpers.PlaceTitle(L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.AxisLoc(0), L.Meta.AxisLoc(1), L.Meta.AxisLabelLoc(3), 3, L.Axis(3).Label, Gr)
                            ChartHelpers.DrawTitle(L.Meta.AxisLabelLoc(0), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 0, L.Axis(0).Label, Gr)
                            ChartHelpers.DrawTitle(L.Meta.AxisLabelLoc(1), L.Meta.AxisLoc(2), L.Meta.AxisLoc(3), 1, L.Axis(1).Label, Gr)
                        Case 25
                            ' Comments are drawn as value labels against axes 0 and 3, so their
                            ' positions follow those axes' mappings.
                            For i = 1 To L.Labs.NumComments
                                LineRenderer.DrawValueLabel(False, L.Labs.Comments(i), L.Axis(0), L.Axis(3), L.Meta, Gr)
                            Next i
                    End Select
                Next k

            End Using
        End Using

        ' The clearing is reached only when drawing finishes or the metafile could not be created.
        ' It undoes the text built after the axis ranges were set, for the same axis labels,
        ' titles, comments and legend labels.
        ChartHelpers.ClearLabelText(L.Axis(2).Label)
        ChartHelpers.ClearLabelText(L.Axis(3).Label)
        ChartHelpers.ClearLabelText(L.Axis(0).Label)
        ChartHelpers.ClearLabelText(L.Axis(1).Label)
        ChartHelpers.ClearLabelText(L.Labs.Title1(2))
        ChartHelpers.ClearLabelText(L.Labs.Title2(2))
        ChartHelpers.ClearLabelText(L.Labs.Title1(3))
        ChartHelpers.ClearLabelText(L.Labs.Title2(3))
        ChartHelpers.ClearLabelText(L.Labs.Title1(0))
        ChartHelpers.ClearLabelText(L.Labs.Title2(0))
        ChartHelpers.ClearLabelText(L.Labs.Title1(1))
        ChartHelpers.ClearLabelText(L.Labs.Title2(1))
        For iLine = 1 To L.Labs.NumComments
            ChartHelpers.ClearLabelText(L.Labs.Comments(iLine))
        Next iLine
        ChartHelpers.ClearLabelText(L.Legend.Label)
        ChartHelpers.ClearLabelText(L.Legend.Label2)
    End Sub
End Module
End Namespace
