' Renders a bar chart into a metafile on disk from the row data and group names held in a box-plot
' input structure. RenderBarChart first maps the four axis slots to group and value roles by
' orientation. It then scans every row once to build the plot array, the group index maps, the
' per-group positive and negative totals and the X and Y data range. That range is padded, widened
' for extension lines and written into all four axes before labels, tick layout, legend and chart
' layout are computed on the metafile's Graphics. Drawing then follows a paint order of layer
' codes, so later layers cover earlier ones, and the background worker's cancellation flag is
' polled between the major stages.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports BRAVATRO.Enums
Imports System.ComponentModel
Namespace Charting
Partial Module BarChartRenderer

    ''' <summary>
    ''' BoxP_in supplies the rows, the group names and the metafile name. BarC carries the chart
    ''' settings and receives every value derived here. The worker is only polled for cancellation
    ''' and never reported to.
    ''' </summary>
    Friend Sub RenderBarChart(ByRef BoxP_in As BoxPlotModule.BoxPlotInStructure, ByVal BarC As BarChartStructure, ByRef BackgrndWorker As BackgroundWorker)
        'Bar chart.  Main subroutine.
        If FileHelpers.FileExists(BoxP_in.SPL.MetaFileName) Then
            ' Any file already at the target name is removed, so the metafile below is created
            ' under that name from scratch.
            FileHelpers.DeleteFile(BoxP_in.SPL.MetaFileName)
        End If
        BarC.MFName = BoxP_in.SPL.MetaFileName
        BarC.Meta.SetOrientation(BarC.PD.Orientation)

        BarC.PD.Reset()

        'Define index variables for Axis()
        Dim LeftIndex As Integer = 2
        Dim RightIndex As Integer = 3

        ' Side slots shared by Axis, the title arrays and Meta.AxisLoc. TopIndex and BottomIndex
        ' bound the titles placed with PlaceTitle, and LeftIndex and RightIndex bound those drawn
        ' with DrawTitle.
        Dim TopIndex As Integer = 0
        Dim BottomIndex As Integer = 1

        ' Assigns the group role (HiGrp/LoGrp) and the value role (LoNum/HiNum) to axis slots,
        ' plus the Hort/Vert aliases used by the drawing cases. Only orientations 0 and 1 set
        ' these; any other value leaves Meta's roles as they were.
        Select Case BarC.PD.Orientation 'Set meta axes
            Case 0
                BarC.Meta.HiGrp = 2
                BarC.Meta.LoGrp = 3
                BarC.Meta.LoNum = 0
                BarC.Meta.HiNum = 1

                ' In orientation 0 the horizontal aliases point at the group slots and the
                ' vertical ones at the value slots; orientation 1 pairs them the other way round.
                BarC.Meta.HiHort = BarC.Meta.HiGrp
                BarC.Meta.LoHort = BarC.Meta.LoGrp
                BarC.Meta.HiVert = BarC.Meta.HiNum
                BarC.Meta.LoVert = BarC.Meta.LoNum

                BarC.Meta.HortDirection = 3
                BarC.Meta.VertDirection = 5
                BarC.Meta.Rotated = False
            Case 1
                BarC.Meta.HiGrp = 1
                BarC.Meta.LoGrp = 0
                BarC.Meta.LoNum = 3
                BarC.Meta.HiNum = 2
                BarC.Meta.HiHort = BarC.Meta.HiNum
                BarC.Meta.LoHort = BarC.Meta.LoNum
                BarC.Meta.HiVert = BarC.Meta.HiGrp
                BarC.Meta.LoVert = BarC.Meta.LoGrp

                BarC.Meta.HortDirection = 5
                BarC.Meta.VertDirection = 3
                BarC.Meta.Rotated = True


                'Change axis order
                Dim OldAxis(3) As ChartStructures.AxisParmsType
                Dim k As Integer
                ' Every slot is cloned into OldAxis before any is overwritten, so the reversal
                ' never reads a slot it has already replaced. Reversing 0..3 into 3..0 keeps each
                ' role on the same settings it had in orientation 0. For example, HiGrp moves from
                ' slot 2 to slot 1, and Axis(1) now holds the old Axis(2); LoNum moves from 0 to
                ' 3, and Axis(3) holds the old Axis(0).
                For k = 0 To 3
                    OldAxis(k) = CType(BarC.Axis(k).Clone, ChartStructures.AxisParmsType)
                Next
                BarC.Axis(0) = CType(OldAxis(3).Clone, ChartStructures.AxisParmsType)
                BarC.Axis(1) = CType(OldAxis(2).Clone, ChartStructures.AxisParmsType)
                BarC.Axis(2) = CType(OldAxis(1).Clone, ChartStructures.AxisParmsType)
                BarC.Axis(3) = CType(OldAxis(0).Clone, ChartStructures.AxisParmsType)
        End Select
        ' iX and iY are read only after the orientation setup. They index
        ' Meta.Min/Max/Slope/Intercept and PD.LogScale by data dimension rather than by axis slot.
        Dim iXaxis = BarC.Meta.iX
        Dim iYaxis = BarC.Meta.iY


        Dim i As Integer
        Dim j As Integer


        Dim jhi As Integer

        Dim bAddExtraBorder As Boolean
        Dim AxisMin As Double
        Dim AllowEmpty As Boolean
        Dim TempMinx1 As Double
        Dim AllowEmpty1 As Boolean
        Dim XScale As Integer
        Dim YScale As Integer
        Dim XMinPlot As Double
        Dim XMaxPlot As Double
        Dim YMinPlot As Double
        Dim YMaxPlot As Double

        ' If CreateMetafile yields Nothing, the render stops before anything is drawn. Both Using
        ' blocks dispose their objects on every exit path, including the cancellation exits.
        Using MF As Metafile = AxisRangeCalculator.CreateMetafile(BarC.MFName)
            If IsNothing(MF) Then
                Exit Sub
            End If
            Using g As Graphics = Graphics.FromImage(MF)


                g.SmoothingMode = SmoothingMode.AntiAlias
                g.TextRenderingHint = ReportSettings.TextRendering

                ' HiGrp is linked with LoNum and LoGrp with HiNum, crossing the group and value
                ' roles. This happens before any axis is initialised or given a range.
                AxisRangeCalculator.LinkAxes(BarC.Axis(BarC.Meta.HiGrp), BarC.Axis(BarC.Meta.LoNum))
                AxisRangeCalculator.LinkAxes(BarC.Axis(BarC.Meta.LoGrp), BarC.Axis(BarC.Meta.HiNum))


                ChartAxisHelpers.InitAxis(BarC.Meta.HiGrp, BarC.Axis(BarC.Meta.HiGrp))
                ChartAxisHelpers.InitAxis(BarC.Meta.LoGrp, BarC.Axis(BarC.Meta.LoGrp))
                ChartAxisHelpers.InitAxis(BarC.Meta.LoNum, BarC.Axis(BarC.Meta.LoNum))
                ChartAxisHelpers.InitAxis(BarC.Meta.HiNum, BarC.Axis(BarC.Meta.HiNum))

                ' Counts are raised to at least 1, so the name arrays and total tables always have
                ' a slot 1 even when the input reports no groups. Names fill slots 1..N and slot 0
                ' is left unused. PD.NumGroups, by contrast, keeps the raw count, which may be 0.
                BarC.BD.NumGroups = MathHelper.Larger(BoxP_in.SPL.NumGroups, 1)
                BarC.BD.NumGrp1s = MathHelper.Larger(BoxP_in.SPL.NumGrp1s, 1)
                BarC.BD.NumGrp2s = MathHelper.Larger(BoxP_in.SPL.NumGrp2s, 1)
                ReDim BarC.BD.GroupName(BarC.BD.NumGroups)
                ReDim BarC.BD.Grp1Name(BarC.BD.NumGrp1s)
                ReDim BarC.BD.Grp2Name(BarC.BD.NumGrp2s)

                For j = 1 To BarC.BD.NumGroups
                    BarC.BD.GroupName(j) = BoxP_in.SPL.GroupName(j)
                Next j
                For j = 1 To BarC.BD.NumGrp1s
                    BarC.BD.Grp1Name(j) = BoxP_in.SPL.Grp1Name(j)
                Next
                For j = 1 To BarC.BD.NumGrp2s
                    BarC.BD.Grp2Name(j) = BoxP_in.SPL.Grp2Name(j)
                Next
                BarC.PD.NumGroups = BoxP_in.SPL.NumGroups

                '**make array of plot data in the order in which stuff is to plotted
                Dim iDataRange As Integer
                ' NewPlotData is 1-based and slot 0 is never filled. Every row increments
                ' iDataRange, so after the loop it equals NumRows, and the ReDim Preserve further
                ' down keeps the same length.
                Dim NewPlotData(BoxP_in.SPL.NumRows) As ChartStructures.PlotArrayType
                iDataRange = 0
                ' Each row's group position is validated against the HiGrp scale but the LoGrp
                ' plot limits. Its value is validated against the LoNum scale and limits.
                XScale = BarC.Axis(BarC.Meta.HiGrp).Scale
                YScale = BarC.Axis(BarC.Meta.LoNum).Scale
                XMinPlot = BarC.Axis(BarC.Meta.LoGrp).Ref.MinPlot
                XMaxPlot = BarC.Axis(BarC.Meta.LoGrp).Ref.MaxPlot
                YMinPlot = BarC.Axis(BarC.Meta.LoNum).Ref.MinPlot
                YMaxPlot = BarC.Axis(BarC.Meta.LoNum).Ref.MaxPlot
                ' The extremes start at plus or minus 1E+308, so the first accepted value replaces
                ' them.
                Dim MinX = 1.0E+308
                Dim MaxX = -1.0E+308
                Dim MinY = 1.0E+308
                Dim MaxY = -1.0E+308
                Dim DoSum = False


                ' Sum and NegSum hold running positive and non-positive totals per Grp1. The loop
                ' below only updates column 0, so the Grp2 columns stay at zero.
                ReDim BarC.BD.Sum(BarC.BD.NumGrp1s, BarC.BD.NumGrp2s)
                ReDim BarC.BD.NegSum(BarC.BD.NumGrp1s, BarC.BD.NumGrp2s)
                For i = 0 To BarC.BD.NumGrp1s
                    For j = 0 To BarC.BD.NumGrp2s
                        BarC.BD.Sum(i, j) = 0.0
                        BarC.BD.NegSum(i, j) = 0.0
                    Next
                Next
                ' iGroup maps a (Grp1, Grp2) pair to its group number, and iGrp1/iGrp2 map a group
                ' back to that pair. When rows repeat a pair or a group, the later row overwrites
                ' the earlier one.
                ReDim BarC.BD.iGroup(BarC.BD.NumGrp1s, BarC.BD.NumGrp2s)
                ReDim BarC.BD.iGrp1(BarC.BD.NumGroups)
                ReDim BarC.BD.iGrp2(BarC.BD.NumGroups)

                ' Values are passed to ScalePlotValues only when GraphicsInitType is not 2 and
                ' Ex.Custom is 0.
                If BoxP_in.SPL.GraphicsInitType <> 2 Then
                    If BarC.Ex.Custom = 0 Then DoSum = True
                End If
                ' A preset Y range seeds the extremes, so the data can widen that range but never
                ' narrow it.
                If BoxP_in.YMinMax.Init = 1 Then
                    MinY = BoxP_in.YMinMax.Min
                    MaxY = BoxP_in.YMinMax.Max
                End If

                ' ValidateAxisValue returns the usable X and Y for the row through TempMinx1 and
                ' AxisMin. Those outputs, not the raw row fields, are what gets stored and
                ' totalled.
                For iobs = 1 To BoxP_in.SPL.NumRows
                    ChartHelpers.ValidateAxisValue(BoxP_in.XYData(iobs).Grp1, XScale, XMinPlot, XMaxPlot, TempMinx1, AllowEmpty1)
                    ChartHelpers.ValidateAxisValue(BoxP_in.XYData(iobs).Y, YScale, YMinPlot, YMaxPlot, AxisMin, AllowEmpty)

                    iDataRange = iDataRange + 1

                    With NewPlotData(iDataRange)
                        .Group = BoxP_in.XYData(iobs).Group
                        .Grp1 = BoxP_in.XYData(iobs).Grp1
                        .Grp2 = BoxP_in.XYData(iobs).Grp2
                        'Save group index
                        BarC.BD.iGroup(.Grp1, .Grp2) = .Group
                        BarC.BD.iGrp1(.Group) = .Grp1
                        BarC.BD.iGrp2(.Group) = .Grp2

                        ' A value of -1.7E+308 is kept out of the totals and, further down, out of
                        ' the Y range, although the row is still stored. Positive values add to
                        ' Sum, while zero and negative ones add to NegSum. With Grp1 = 2 and
                        ' values 3, 4, -2, the loop ends at Sum(2,0) = 7 and NegSum(2,0) = -2.
                        If AxisMin = -1.7E+308 Then
                        ElseIf AxisMin > 0 Then
                            BarC.BD.Sum(.Grp1, 0) = BarC.BD.Sum(.Grp1, 0) + AxisMin
                        Else
                            BarC.BD.NegSum(.Grp1, 0) = BarC.BD.NegSum(.Grp1, 0) + AxisMin
                        End If
                        .X = TempMinx1
                        .Y = AxisMin
                        If TempMinx1 > MaxX Then MaxX = TempMinx1
                        If TempMinx1 < MinX Then MinX = TempMinx1
                        If AxisMin <> -1.7E+308 Then
                            ' Charts with Stack other than 2 take the Y range from single values;
                            ' Stack 2 takes it from the running totals, so the range covers the
                            ' whole stack. Take values 3, 4, -2 in one Grp1 with no preset range.
                            ' After 3, MaxY = 3, and the zero NegSum pulls MinY down to 0. After
                            ' 4, MaxY = 7. After -2, MinY = -2.
                            If BarC.BarS.Stack <> 2 Then
                                If AxisMin > MaxY Then MaxY = AxisMin
                                If AxisMin < MinY Then MinY = AxisMin
                            Else
                                If BarC.BD.Sum(.Grp1, 0) > MaxY Then MaxY = BarC.BD.Sum(.Grp1, 0)
                                If BarC.BD.Sum(.Grp1, 0) < MinY Then MinY = BarC.BD.Sum(.Grp1, 0)
                                If BarC.BD.NegSum(.Grp1, 0) > MaxY Then MaxY = BarC.BD.NegSum(.Grp1, 0)
                                If BarC.BD.NegSum(.Grp1, 0) < MinY Then MinY = BarC.BD.NegSum(.Grp1, 0)
                            End If
                        End If
                    End With
                Next iobs
                BarC.PD.N = iDataRange
                ' With no rows the loop never ran, so TempMinx1 and AxisMin still hold their
                ' default 0 and both ranges become 0..1.
                If iDataRange = 0 Then
                    MinX = TempMinx1
                    MaxX = TempMinx1 + 1.0
                    MinY = AxisMin
                    MaxY = AxisMin + 1.0
                End If
                ' Pads the group range beyond the outermost positions. One factor adds a full unit
                ' on each side and two factors add half a unit. For example, positions 1..4 become
                ' 0..5 with one factor and 0.5..4.5 with two; any other factor count gets no
                ' padding.
                Select Case BarC.NumFactors
                    Case 1
                        MinX = MinX - 1
                        MaxX = MaxX + 1
                    Case 2
                        MinX = MinX - 0.5
                        MaxX = MaxX + 0.5
                End Select

                ' Stack 2 always fills from zero. Otherwise MinY 2 and MaxY 10 gives Down, MinY -5
                ' and MaxY 0 gives Up, and a range crossing zero such as -3..4 gives Zero. MinY =
                ' MaxY = 0 also falls through to Zero.
                If BarC.BarS.Stack = 2 Then
                    BarC.BarFillDirection = _BarFillDirection.Zero
                Else
                    If MaxY > 0.0 And MinY >= 0.0 Then
                        BarC.BarFillDirection = _BarFillDirection.Down
                    ElseIf MaxY <= 0.0 And MinY < 0.0 Then
                        BarC.BarFillDirection = _BarFillDirection.Up
                    Else
                        BarC.BarFillDirection = _BarFillDirection.Zero
                    End If
                End If

                'Add extension lines
                If BarC.BarS.Stack <> 2 Then
                    ' The extension-line text is kept only when a custom line is set on a chart
                    ' whose Stack is not 2 and the text is numeric. Every other case resets it to
                    ' string-table entry 5584 before SetupExtensionLines reads it.
                    If BarC.CustomExtendLine Then
                        If Not IsNumeric(BarC.BarExtendLine.Txt) Then BarC.BarExtendLine.Txt = StringTable2.GetText(5584)
                    Else
                        BarC.BarExtendLine.Txt = StringTable2.GetText(5584)
                    End If
                Else
                    BarC.BarExtendLine.Txt = StringTable2.GetText(5584)
                End If
                AxisRangeCalculator.SetupExtensionLines(BarC.NumExtensionLines, BarC.ExtensionLines, BarC.ExtensionLineAddEnds, BarC.BarExtendLine)


                ' A custom extension line's first value is pulled into the Y range: with data 0..8
                ' and a line at 10, MaxY becomes 10. AdjustBarFillBounds then works on the widened
                ' range.
                If BarC.NumExtensionLines > 0 Then
                    If BarC.CustomExtendLine Then
                        If MaxY < BarC.ExtensionLines(1).Value Then MaxY = BarC.ExtensionLines(1).Value
                        If MinY > BarC.ExtensionLines(1).Value Then MinY = BarC.ExtensionLines(1).Value
                    End If
                End If
                AdjustBarFillBounds(MinY, MaxY, BarC)

                If DoSum = True Then
                    ' ScalePlotValues receives the totals, the value axis, the plot array and the
                    ' stack mode. The same extension-line widening and AdjustBarFillBounds are
                    ' then applied again to the range as it stands afterwards.
                    ScalePlotValues(BarC.PD.N, BoxP_in.SPL.NumGrp1s, MinY, MaxY, BarC.BD.Sum, BarC.BD.NegSum, BarC.Axis(BarC.Meta.LoNum), NewPlotData, BarC.BarS.Stack)
                    If BarC.NumExtensionLines > 0 Then
                        If BarC.CustomExtendLine Then
                            If MaxY < BarC.ExtensionLines(1).Value Then MaxY = BarC.ExtensionLines(1).Value
                            If MinY > BarC.ExtensionLines(1).Value Then MinY = BarC.ExtensionLines(1).Value
                        End If
                    End If
                    AdjustBarFillBounds(MinY, MaxY, BarC)
                End If
                ' Both axes of each pair get the same data range: the group axes take X and the
                ' value axes take Y.
                BarC.Axis(BarC.Meta.HiGrp).Ref.DataMax = MaxX
                BarC.Axis(BarC.Meta.HiGrp).Ref.DataMin = MinX
                BarC.Axis(BarC.Meta.LoGrp).Ref.DataMax = MaxX
                BarC.Axis(BarC.Meta.LoGrp).Ref.DataMin = MinX
                BarC.Axis(BarC.Meta.LoNum).Ref.DataMax = MaxY
                BarC.Axis(BarC.Meta.LoNum).Ref.DataMin = MinY
                BarC.Axis(BarC.Meta.HiNum).Ref.DataMax = MaxY
                BarC.Axis(BarC.Meta.HiNum).Ref.DataMin = MinY

                ' First cancellation check, after the data pass and before any text or layout
                ' work.
                If BackgrndWorker.CancellationPending Then
                    Exit Sub
                End If

                ReDim Preserve NewPlotData(iDataRange)

                ' Each DoubleLineAxisAdj call takes one axis's line and reference flags together
                ' with the ShowAxis flags of the opposite role's two slots.
                ChartAxisHelpers.DoubleLineAxisAdj(BarC.Axis(BarC.Meta.LoGrp).Line.Active, BarC.Axis(BarC.Meta.LoGrp).Ref.Active, BarC.Meta.ShowAxis(BarC.Meta.LoNum), BarC.Meta.ShowAxis(BarC.Meta.HiNum))
                ChartAxisHelpers.DoubleLineAxisAdj(BarC.Axis(BarC.Meta.LoNum).Line.Active, BarC.Axis(BarC.Meta.LoNum).Ref.Active, BarC.Meta.ShowAxis(BarC.Meta.LoGrp), BarC.Meta.ShowAxis(BarC.Meta.HiGrp))
                ' LogScale is indexed by iX/iY, while the scale itself comes from the first axis
                ' of each pair, HiGrp and LoNum.
                BarC.PD.LogScale(iXaxis) = BarC.Axis(BarC.Meta.HiGrp).Scale
                BarC.PD.LogScale(iYaxis) = BarC.Axis(BarC.Meta.LoNum).Scale
                ' Each axis pair receives the padded and widened extremes computed above.
                AxisRangeCalculator.SetAxisRange(BarC.Axis(BarC.Meta.HiGrp), BarC.Axis(BarC.Meta.LoGrp), MinX, MaxX)
                AxisRangeCalculator.SetAxisRange(BarC.Axis(BarC.Meta.LoNum), BarC.Axis(BarC.Meta.HiNum), MinY, MaxY)

                'Set Axis and other label text
                ChartHelpers.BuildLabelText(BarC.Axis(BarC.Meta.HiGrp).Label, BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Axis(BarC.Meta.LoGrp).Label, BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Axis(BarC.Meta.LoNum).Label, BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Axis(BarC.Meta.HiNum).Label, BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title1(LeftIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title2(LeftIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title1(RightIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title2(RightIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title1(TopIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title2(TopIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title1(BottomIndex), BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Labs.Title2(BottomIndex), BoxP_in.SPL)

                ' Comments are 1-based up to NumComments, so a count of zero skips the loop.
                For j = 1 To BarC.Labs.NumComments
                    ChartHelpers.BuildLabelText(BarC.Labs.Comments(j), BoxP_in.SPL)
                Next
                ChartHelpers.BuildLabelText(BarC.Legend.Label, BoxP_in.SPL)
                ChartHelpers.BuildLabelText(BarC.Legend.Label2, BoxP_in.SPL)
                If BackgrndWorker.CancellationPending Then Exit Sub
                ' The value axes get their scale from ChartHelpers. The group axes below use
                ' BoxPlotModule.ComputeAxisScale, which also takes the factor count, the input
                ' structure and the Graphics.
                ChartHelpers.ComputeAxisScale(BarC.Axis(BarC.Meta.LoNum))
                ChartHelpers.ComputeAxisScale(BarC.Axis(BarC.Meta.HiNum))


                'Set text to full width for x & y axes
                BoxPlotModule.ComputeAxisScale(BarC.NumFactors, BarC.Axis(BarC.Meta.HiGrp), BoxP_in.SPL, g, False)
                BoxPlotModule.ComputeAxisScale(BarC.NumFactors, BarC.Axis(BarC.Meta.LoGrp), BoxP_in.SPL, g, False)

                ' Meta.Min/Max are taken after the scale computation, so they hold the axis
                ' Minimum and Maximum rather than the data extremes. The slope and intercept
                ' mapping further down reads them.
                BarC.Meta.Max(iXaxis) = BarC.Axis(BarC.Meta.HiGrp).Ref.Maximum
                BarC.Meta.Min(iXaxis) = BarC.Axis(BarC.Meta.HiGrp).Ref.Minimum
                BarC.Meta.Max(iYaxis) = BarC.Axis(BarC.Meta.LoNum).Ref.Maximum
                BarC.Meta.Min(iYaxis) = BarC.Axis(BarC.Meta.LoNum).Ref.Minimum
                LineRenderer.LayoutTickLabels(BarC.Axis(BarC.Meta.LoNum), g, 0.0)

                LineRenderer.LayoutTickLabels(BarC.Axis(BarC.Meta.HiNum), g, 0.0)

                LineRenderer.LayoutTickLabels(BarC.Axis(BarC.Meta.LoGrp), g, 0.0)

                LineRenderer.LayoutTickLabels(BarC.Axis(BarC.Meta.HiGrp), g, 0.0)

                ' Extra lines are set up with the gridline 1 and 2 settings for both dimension 0
                ' and dimension 1.
                AxisRangeCalculator.InitExtraLines(BarC.NumExtraLines, BarC.ExtraLines, BarC.ExtraLineAddEnds, BarC.GridLine1(0), BarC.GridLine2(0), BarC.GridLine1(1), BarC.GridLine2(1))

                'Set up legend
                If BarC.NumFactors = 1 Then
                    ' The legend lists Grp1 groups for one factor and Grp2 groups otherwise.
                    ' Entries from 1 up to the limited count are marked visible before
                    ' UpdateLegendVisibility receives the full group count.
                    jhi = MathHelper.LimitValue(BarC.BD.NumGrp1s, ReportSettings.MaxLegendGroups)
                    For j = 1 To jhi
                        BarC.Legend.GLab(j).ShowGroup = True
                    Next
                    LegendLayout.UpdateLegendVisibility(BarC.BD.NumGrp1s, False, BarC.Legend)
                Else
                    jhi = MathHelper.LimitValue(BarC.BD.NumGrp2s, ReportSettings.MaxLegendGroups)
                    For j = 1 To jhi
                        BarC.Legend.GLab(j).ShowGroup = True
                    Next
                    LegendLayout.UpdateLegendVisibility(BarC.BD.NumGrp2s, False, BarC.Legend)
                End If

                LegendLayout.LayoutLegendSections(1, BarC.Legend, g)
                ' Legend entries are built in two passes. After pass 1, Entry is re-dimensioned to
                ' NumEntries + 10 as counted at that point, which discards its contents. Pass 2
                ' then fills it before ArrangeLegend places the legend within the data width and
                ' height.
                DrawLegendEntries(1, BarC, g)
                ReDim BarC.Legend.Entry(BarC.Legend.NumEntries + 10)

                DrawLegendEntries(2, BarC, g)
                LegendLayout.ArrangeLegend(BarC.PD.DataWidth, BarC.PD.DataHeight, BarC.Legend)

                If BackgrndWorker.CancellationPending Then Exit Sub


                ' LayoutBarChart runs before anything is painted. The fills, the slope and
                ' intercept mapping and the drawing loop all read Meta positions such as
                ' RightEdge, Bottom and AxisLoc afterwards.
                LayoutBarChart(BarC, g)
                'Draw Background Fill
                If BarC.PD.ShowBackgroundFill Then
                    LineRenderer.FillLegendArea(BarC.PD.BackgroundTransparency, BarC.PD.BackgroundFill, 0, BarC.Meta.RightEdge, 0, BarC.Meta.Bottom, g)
                End If
                'Draw Background Border
                If BarC.PD.ShowBackgroundFrame Then
                    LineRenderer.DrawLegendFrame(BarC.PD.BackgroundFrame, 0, BarC.Meta.RightEdge, 0, BarC.Meta.Bottom, g)
                End If


                ' The interior box spans the four axis locations pushed outward by each side's
                ' iExtend: subtracted on the top and left sides, added on the bottom and right.
                Dim TopEdge = BarC.Meta.AxisLoc(TopIndex) - BarC.Meta.iExtend(TopIndex)
                Dim BottomEdge = BarC.Meta.AxisLoc(BottomIndex) + BarC.Meta.iExtend(BottomIndex)
                Dim LeftEdge = BarC.Meta.AxisLoc(LeftIndex) - BarC.Meta.iExtend(LeftIndex)
                Dim RightEdge = BarC.Meta.AxisLoc(RightIndex) + BarC.Meta.iExtend(RightIndex)
                If BarC.PD.ShowInteriorFill Then
                    LineRenderer.FillLegendArea(BarC.PD.InteriorTransparency, BarC.PD.InteriorFill, TopEdge, BottomEdge, LeftEdge, RightEdge, g)
                End If

                ' Maps values to drawing positions. The Y dimension's Min..Max spans the LoGrp to
                ' HiGrp axis locations, and the X dimension's spans the LoNum to HiNum locations.
                AxisGeometry.ComputeSlopeIntercept(BarC.Meta.Min(iYaxis), BarC.Meta.Max(iYaxis), MathHelper.ToDouble(BarC.Meta.AxisLoc(BarC.Meta.LoGrp), 0.0), MathHelper.ToDouble(BarC.Meta.AxisLoc(BarC.Meta.HiGrp), 0.0), BarC.Meta.Intercept(iYaxis), BarC.Meta.Slope(iYaxis))

                AxisGeometry.ComputeSlopeIntercept(BarC.Meta.Min(iXaxis), BarC.Meta.Max(iXaxis), MathHelper.ToDouble(BarC.Meta.AxisLoc(BarC.Meta.LoNum), 0.0), MathHelper.ToDouble(BarC.Meta.AxisLoc(BarC.Meta.HiNum), 0.0), BarC.Meta.Intercept(iXaxis), BarC.Meta.Slope(iXaxis))
                ' The mappings are copied to both axes of the matching pair: the X mapping to the
                ' group axes and the Y mapping to the value axes.
                BarC.Axis(BarC.Meta.LoGrp).Intercept = BarC.Meta.Intercept(iXaxis) : BarC.Axis(BarC.Meta.LoGrp).Slope = BarC.Meta.Slope(iXaxis)
                BarC.Axis(BarC.Meta.HiGrp).Intercept = BarC.Meta.Intercept(iXaxis) : BarC.Axis(BarC.Meta.HiGrp).Slope = BarC.Meta.Slope(iXaxis)
                BarC.Axis(BarC.Meta.LoNum).Intercept = BarC.Meta.Intercept(iYaxis) : BarC.Axis(BarC.Meta.LoNum).Slope = BarC.Meta.Slope(iYaxis)
                BarC.Axis(BarC.Meta.HiNum).Intercept = BarC.Meta.Intercept(iYaxis) : BarC.Axis(BarC.Meta.HiNum).Slope = BarC.Meta.Slope(iYaxis)
                If BackgrndWorker.CancellationPending Then Exit Sub
                ' Each axis gets a DrawAxisPart pass with code -1 before the ordered layers, in
                ' the order LoVert, HiVert, HiHort, LoHort.
                LineRenderer.DrawAxisPart(-1, BarC.Axis(BarC.Meta.LoVert), BarC.Meta, g)

                LineRenderer.DrawAxisPart(-1, BarC.Axis(BarC.Meta.HiVert), BarC.Meta, g)

                LineRenderer.DrawAxisPart(-1, BarC.Axis(BarC.Meta.HiHort), BarC.Meta, g)

                LineRenderer.DrawAxisPart(-1, BarC.Axis(BarC.Meta.LoHort), BarC.Meta, g)

                BuildBarChartOrder(BarC)

                LoadBarData(BarC, NewPlotData)
                'Add bars
                Dim AxisOrderIdx As Integer
                Dim iOrder() As Integer

                ' GetPaintOrder fills iOrder for order set 0. Each BarC.Order entry from 0 to
                ' NumOrder selects an iOrder slot, and that slot's value is the layer code handled
                ' by the Select. Layers drawn later paint over earlier ones.
                AxisRangeCalculator.GetPaintOrder(0, AxisOrderIdx, iOrder)

                Dim ip As Integer, icode As Integer
                For ip = 0 To BarC.NumOrder
                    If BackgrndWorker.CancellationPending Then Exit Sub
                    icode = iOrder(BarC.Order(ip))
                    Select Case icode
                        Case 0 'draw labels for each axis
                            ' Titles at TopIndex and BottomIndex are bounded by the left and right
                            ' axis locations through DrawTitle. Titles at LeftIndex and RightIndex
                            ' use PlaceTitle, bounded by the top and bottom axis locations and
                            ' plot extents.
                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.iPlot(TopIndex), BarC.Meta.iPlot(BottomIndex), BarC.Meta.Title1(LeftIndex), LeftIndex, BarC.Labs.Title1(LeftIndex), g)
                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.iPlot(TopIndex), BarC.Meta.iPlot(BottomIndex), BarC.Meta.Title2(LeftIndex), LeftIndex, BarC.Labs.Title2(LeftIndex), g)

                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.iPlot(TopIndex), BarC.Meta.iPlot(BottomIndex), BarC.Meta.Title1(RightIndex), RightIndex, BarC.Labs.Title1(RightIndex), g)

                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.iPlot(TopIndex), BarC.Meta.iPlot(BottomIndex), BarC.Meta.Title2(RightIndex), RightIndex, BarC.Labs.Title2(RightIndex), g)

                            ChartHelpers.DrawTitle(BarC.Meta.Title1(TopIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), TopIndex, BarC.Labs.Title1(TopIndex), g)

                            ChartHelpers.DrawTitle(BarC.Meta.Title2(TopIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), TopIndex, BarC.Labs.Title2(TopIndex), g)

                            ChartHelpers.DrawTitle(BarC.Meta.Title1(BottomIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), BottomIndex, BarC.Labs.Title1(BottomIndex), g)

                            ChartHelpers.DrawTitle(BarC.Meta.Title2(BottomIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), BottomIndex, BarC.Labs.Title2(BottomIndex), g)

                        Case 1
                            ' The Hort axes' labels go to the left and right label locations,
                            ' HiHort on the left. The Vert axes' labels go to the top and bottom
                            ' ones.
                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.AxisLabelLoc(LeftIndex), BarC.Meta.HiHort, BarC.Axis(BarC.Meta.HiHort).Label, g)

                            ChartHelpers.PlaceTitle(BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.AxisLoc(TopIndex), BarC.Meta.AxisLoc(BottomIndex), BarC.Meta.AxisLabelLoc(RightIndex), BarC.Meta.LoHort, BarC.Axis(BarC.Meta.LoHort).Label, g)

                            ChartHelpers.DrawTitle(BarC.Meta.AxisLabelLoc(TopIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), BarC.Meta.LoVert, BarC.Axis(BarC.Meta.LoVert).Label, g)

                            ChartHelpers.DrawTitle(BarC.Meta.AxisLabelLoc(BottomIndex), BarC.Meta.AxisLoc(LeftIndex), BarC.Meta.AxisLoc(RightIndex), BarC.Meta.HiVert, BarC.Axis(BarC.Meta.HiVert).Label, g)

                        Case 2
                            ' Grid lines for this direction come from a single axis. HiHort draws
                            ' them if it has major or minor grid active, and LoHort is consulted
                            ' only when HiHort has neither. Extra lines for dimension 0 follow.
                            bAddExtraBorder = False
                            If BarC.Axis(BarC.Meta.HiHort).GridMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.HiHort).GridMinor.Active Then bAddExtraBorder = True
                            If bAddExtraBorder Then LineRenderer.DrawAxisPart(2, BarC.Axis(BarC.Meta.HiHort), BarC.Meta, g)

                            If Not bAddExtraBorder Then
                                If BarC.Axis(BarC.Meta.LoHort).GridMajor.Active Then bAddExtraBorder = True
                                If BarC.Axis(BarC.Meta.LoHort).GridMinor.Active Then bAddExtraBorder = True
                                If bAddExtraBorder Then LineRenderer.DrawAxisPart(2, BarC.Axis(BarC.Meta.LoHort), BarC.Meta, g)

                            End If
                            LineRenderer.DrawRotatedExtraLines(0, BarC.Meta, BarC.NumExtraLines, BarC.ExtraLines, BarC.ExtraLineAddEnds, BarC.Axis(BarC.Meta.LoVert), BarC.Axis(BarC.Meta.HiHort), g)

                        Case 3
                            ' The same rule applies to the other direction: LoVert first, HiVert
                            ' only as a fallback, then extra lines for dimension 1.
                            bAddExtraBorder = False
                            If BarC.Axis(BarC.Meta.LoVert).GridMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.LoVert).GridMinor.Active Then bAddExtraBorder = True
                            If bAddExtraBorder Then LineRenderer.DrawAxisPart(3, BarC.Axis(BarC.Meta.LoVert), BarC.Meta, g)

                            If Not bAddExtraBorder Then
                                If BarC.Axis(BarC.Meta.HiVert).GridMajor.Active Then bAddExtraBorder = True
                                If BarC.Axis(BarC.Meta.HiVert).GridMinor.Active Then bAddExtraBorder = True
                                If bAddExtraBorder Then LineRenderer.DrawAxisPart(3, BarC.Axis(BarC.Meta.HiVert), BarC.Meta, g)

                            End If
                            LineRenderer.DrawRotatedExtraLines(1, BarC.Meta, BarC.NumExtraLines, BarC.ExtraLines, BarC.ExtraLineAddEnds, BarC.Axis(BarC.Meta.LoVert), BarC.Axis(BarC.Meta.HiHort), g)

                        Case 11
                            ' Extension lines need BarExtendLine.Active = 1 and at least one line.
                            ' They run along X when the chart is rotated and along Y otherwise,
                            ' and ShouldDrawExtensionLines decides last.
                            If BarC.BarExtendLine.Active = 1 And BarC.NumExtensionLines > 0 Then
                                Dim eVert As _Axis
                                If BarC.Meta.Rotated Then
                                    eVert = _Axis.X
                                Else
                                    eVert = _Axis.Y
                                End If
                                If ShouldDrawExtensionLines(BarC) Then LineRenderer.DrawRotatedExtraLines(eVert, BarC.Meta, BarC.NumExtensionLines, BarC.ExtensionLines, BarC.ExtensionLineAddEnds, BarC.Axis(BarC.Meta.LoVert), BarC.Axis(BarC.Meta.HiHort), g)
                            End If

                        Case 4 'Draw the top and bottom line
                            ' An axis line is drawn only when Line.Active is exactly 1.
                            If BarC.Axis(BarC.Meta.HiHort).Line.Active = 1 Then LineRenderer.DrawAxisPart(4, BarC.Axis(BarC.Meta.HiHort), BarC.Meta, g)

                            If BarC.Axis(BarC.Meta.LoHort).Line.Active = 1 Then LineRenderer.DrawAxisPart(4, BarC.Axis(BarC.Meta.LoHort), BarC.Meta, g)

                        Case 5
                            If BarC.Axis(BarC.Meta.HiHort).Ref.Active Then AxisGeometry.DrawTickLabels(BarC.Axis(BarC.Meta.HiHort), g)

                            If BarC.Axis(BarC.Meta.LoHort).Ref.Active Then AxisGeometry.DrawTickLabels(BarC.Axis(BarC.Meta.LoHort), g)

                        Case 6
                            bAddExtraBorder = False
                            ' HiHort ticks are drawn only when major or minor ticks are active on
                            ' it.
                            If BarC.Axis(BarC.Meta.HiHort).TickMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.HiHort).TickMinor.Active Then bAddExtraBorder = True
                            If bAddExtraBorder Then LineRenderer.DrawAxisPart(6, BarC.Axis(BarC.Meta.HiHort), BarC.Meta, g)

                            bAddExtraBorder = False
                            If BarC.Axis(BarC.Meta.LoHort).TickMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.LoHort).TickMinor.Active Then bAddExtraBorder = True
                            LineRenderer.DrawAxisPart(6, BarC.Axis(BarC.Meta.LoHort), BarC.Meta, g)

                        Case 7 'Draw the left and right line
                            If BarC.Axis(BarC.Meta.LoVert).Line.Active = 1 Then LineRenderer.DrawAxisPart(7, BarC.Axis(BarC.Meta.LoVert), BarC.Meta, g)

                            If BarC.Axis(BarC.Meta.HiVert).Line.Active = 1 Then LineRenderer.DrawAxisPart(7, BarC.Axis(BarC.Meta.HiVert), BarC.Meta, g)

                        Case 8
                            If BarC.Axis(BarC.Meta.LoVert).Ref.Active Then AxisGeometry.DrawTickLabels(BarC.Axis(BarC.Meta.LoVert), g)

                            If BarC.Axis(BarC.Meta.HiVert).Ref.Active Then AxisGeometry.DrawTickLabels(BarC.Axis(BarC.Meta.HiVert), g)

                        Case 9
                            ' Each vertical axis draws ticks only when it has major or minor ticks
                            ' active. Unlike grid lines, both LoVert and HiVert may draw.
                            bAddExtraBorder = False
                            If BarC.Axis(BarC.Meta.LoVert).TickMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.LoVert).TickMinor.Active Then bAddExtraBorder = True
                            If bAddExtraBorder Then LineRenderer.DrawAxisPart(9, BarC.Axis(BarC.Meta.LoVert), BarC.Meta, g)
                            bAddExtraBorder = False
                            If BarC.Axis(BarC.Meta.HiVert).TickMajor.Active Then bAddExtraBorder = True
                            If BarC.Axis(BarC.Meta.HiVert).TickMinor.Active Then bAddExtraBorder = True
                            If bAddExtraBorder Then LineRenderer.DrawAxisPart(9, BarC.Axis(BarC.Meta.HiVert), BarC.Meta, g)

                        Case 12
                            ' Codes 12 to 14, and 10, pass the code on. Triplicate plots draw
                            ' symbols from NewPlotData, and other plot kinds draw the bar elements
                            ' from BarC alone.
                            If BarC.PlotType = PlotKind.Triplicate Then
                                DrawBarSymbols(icode, BarC, NewPlotData, g)
                            Else
                                DrawBarElements(icode, BarC, g)
                            End If
                        Case 13
                            If BarC.PlotType = PlotKind.Triplicate Then
                                DrawBarSymbols(icode, BarC, NewPlotData, g)
                            Else
                                DrawBarElements(icode, BarC, g)
                            End If
                        Case 14
                            If BarC.PlotType = PlotKind.Triplicate Then
                                DrawBarSymbols(icode, BarC, NewPlotData, g)
                            Else
                                DrawBarElements(icode, BarC, g)
                            End If
                        Case 10
                            ' Code 10 draws only when connecting lines between or within means are
                            ' requested.
                            Dim DoLine As Integer = 0
                            If BarC.BarS.ShowConnectBetweenMeans Then DoLine = 1
                            If BarC.BarS.ShowConnectWithinMeans Then DoLine = 1
                            If DoLine Then
                                If BarC.PlotType = PlotKind.Triplicate Then
                                    DrawBarSymbols(icode, BarC, NewPlotData, g)
                                Else
                                    DrawBarElements(icode, BarC, g)
                                End If
                            End If
                        Case 15
                            ' Free lines, extra symbols and the legend are each skipped when their
                            ' count is zero or their flag is off.
                            If BarC.NumLines > 0 Then LineRenderer.DrawActiveLines(BarC.Meta.Rotated, BarC.NumLines, BarC.Line, BarC.Meta, BarC.Axis(BarC.Meta.LoVert), BarC.Axis(BarC.Meta.HiHort), g)

                        Case 16
                            If BarC.ExtraSymbols.NumRefs > 0 Then DrawExtraSymbols(BarC, g)

                        Case 17 'Add comments
                            For j = 1 To BarC.Labs.NumComments
                                ' Each comment is positioned against LoVert and LoHort, and the
                                ' rotated flag is passed so its position follows the orientation.
                                LineRenderer.DrawValueLabel(BarC.Meta.Rotated, BarC.Labs.Comments(j), BarC.Axis(BarC.Meta.LoVert), BarC.Axis(BarC.Meta.LoHort), BarC.Meta, g)

                            Next j
                        Case 18
                            If BarC.Legend.ShowLegend Then
                                DrawLegend(BarC, g)
                            End If

                    End Select
                Next ip
            End Using
        End Using
    End Sub

End Module
End Namespace
