' Fills a scatter-plot style with a complete set of starting values, changing a few of them
' according to the plot subtype passed in. It works in a fixed order: it resets the nested
' sub-structures and resizes the arrays, then picks the group format source and group count for
' the subtype, and then sets each visual part in turn: data area, symbols, margins, titles,
' legend, fitted lines and fills, ticks, axes, axis reference scales, grids, sunflowers and border
' plots. The shared setting ReportSettings.MSV_NumSyms sets the size of the legend's group arrays.
' Version 11 differs from the rest: it hides the regression line and its individual-confidence
' fill, and it relabels the first three legend group entries.
Imports BRAVATRO

Namespace Charting
Partial Module BootstrapModule
    ''' <summary>
    ''' Version is stored as the plot subtype and is also compared directly with 11 further down.
    ''' Style is ByRef, so the caller sees every change, whether ScatterPlotType is a structure or a
    ''' class. Each member is set outright rather than merged with earlier values, so calling this
    ''' again resets the style.
    ''' </summary>
    Public Sub ApplyScatterPlotDefaults(ByVal Version As Integer, ByRef Style As ChartStructures.ScatterPlotType)
        '
        Style.PlotSubType = Version
        ' ====================================================================================
        ' Change things for all plots
        ' ====================================================================================
        ChartHelpers.InitializeAxes(3, Style.Axis)
        ' Each grid-line array gets two slots, 0 and 1. The vertical line (slot 0) and the
        ' horizontal line (slot 1) are filled near the end; without this ReDim those With blocks
        ' would index past the array.
        ReDim Style.GridLine1(1)
        ReDim Style.GridLine2(1)
        ' Legend, Labs, PlotData and Meta are reset before any of their members are assigned. A
        ' reset that ran later could wipe the titles, legend settings and Meta.iExtend values
        ' written below.
        Style.Legend.Initialize()
        Style.Labs.Init()
        Style.PlotData.Initialize()
        '
        ReDim Style.DataBar(3) : ReDim Style.DataLine(3) : ReDim Style.DataTick(3)
        ' Meta.Initialize must give iExtend and iExtendActive at least four slots, because indexes
        ' 0 to 3 are written near the end.
        Style.Meta.Initialize()
        '
        Style.NoIntercept = 0
        'Set up the Example
        '
        Style.DataLimits.Version = 0 : Style.DataLimits.Custom = 0 : Style.DataLimits.NumPointsPerGroup = 20
        ' Example data limits: 20 points per group, with X and Y each from 0 to 100 and both
        ' integer-only flags cleared.
        Style.DataLimits.XMin = 0.0# : Style.DataLimits.XMax = 100.0# : Style.DataLimits.XIntsOnly = 0
        Style.DataLimits.YMin = 0.0# : Style.DataLimits.YMax = 100.0# : Style.DataLimits.YIntsOnly = 0
        '
        ' ====================================================================================
        ' Change things for specific plots
        ' ====================================================================================
        Dim Color As System.Drawing.Color
        ' PLSO carries the format source chosen by subtype into both the regular and extra symbol
        ' setups. Ent is reused as the loop index for every legend and line array below.
        Dim PLSO As Integer, Ent As Integer
        '
        Select Case Style.PlotSubType
            Case Enums._PlotSubType.NonDetects
                PLSO = Enums._ObjectFormatSource.Group
                Style.DataLimits.NumGroups = 3
            Case Enums._PlotSubType.ManyGroups
                PLSO = Enums._ObjectFormatSource.Group
                Style.DataLimits.NumGroups = 3

            Case Enums._PlotSubType.CurveFitManyGroups
                PLSO = Enums._ObjectFormatSource.Group
                Style.DataLimits.NumGroups = 2

            Case Else
                PLSO = Enums._ObjectFormatSource.One
                Style.DataLimits.NumGroups = 1
        End Select
        '
        Style.NumPaintListBoxOrder = 30
        ' The count of 30 is the highest index of this 31-entry identity list (0 to 30). This
        ' matches the upper-bound convention the legend arrays use below, where each Num value is
        ' passed straight to ReDim.
        Style.PaintListBoxOrder = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30} ' These must be the new v7 and later codes.
        '    
        ReDim Style.ExtraLines(1000)
        ' Both extra-line arrays get 1001 slots (0 to 1000), so any index valid for a line is also
        ' valid for its line-end settings.
        ReDim Style.ExtraLineAddEnds(1000)

        '
        '   Neon Graph Objects
        '
        Style.PlotData.DataWidth = 500
        ' The data area is 500 by 500. The background frame gets a width-4 black diagonal line,
        ' but ShowBackgroundFrame is set to 0 below, so it stays hidden until that flag is turned
        ' on.
        Style.PlotData.DataHeight = 500
        Style.PlotData.BackgroundFrame.Init(Enums._ObjectNumType.One, _
                                   Enums._LineDirection.Diagonal, _
                                   4, _
                                   System.Drawing.Color.Black)
        Style.PlotData.BackgroundFrameAddEnds.Init(0)
        Style.PlotData.BackgroundFill.Init(System.Drawing.Color.White)
        Style.PlotData.InteriorFill.Init(System.Drawing.Color.White)

        ' Background and interior are both white with transparency 0. Both fills are shown and the
        ' frame is not.
        Style.PlotData.BackgroundTransparency = 0
        Style.PlotData.InteriorTransparency = 0
        Style.PlotData.ShowBackgroundFill = 1
        Style.PlotData.ShowBackgroundFrame = 0
        Style.PlotData.ShowInteriorFill = 1

        '
        '   Symbols
        '
        '   Symbols -> Regular Symbols
        '
        Style.Symbols.Initialize(1, Enums._ObjectNumType.Group, PLSO, 0, _
                  System.Drawing.Color.White, 100.0#, 1, 140, 80)

        '
        '   Symbols -> Extra Symbols
        '
        Style.ExtraSymbols.Initialize(1, Enums._ObjectNumType.One, PLSO, 1, _
                   System.Drawing.Color.Red, 100.0#, 1, 140, 80)

        ' NumSyms must be set before the legend section, because it sizes GroupOrder and GLab. For
        ' example, with a value of 5 each array gets slots 0 to 5.
        Style.NumSyms = ReportSettings.MSV_NumSyms
        '
        '   Margins
        '
        Style.PlotData.Margin(2) = 12
        ' Margin(2), (3) and (0) are all 12. Margin(1) gets an extra 18, giving 30.
        Style.PlotData.Margin(3) = 12
        Style.PlotData.Margin(0) = 12
        Style.PlotData.Margin(1) = 12 + 18
        '
        '   Labels
        '
        '   Labels -> Titles
        '
        Style.Labs.Title1(2).setText(1, StringTable2.GetText(531651))
        ' The text is set first and the layout reset after it, for title slot 2 of both title
        ' arrays.
        Style.Labs.Title1(2).ResetLayout(2)
        Style.Labs.Title2(2).setText(1, StringTable2.GetText(355407))
        Style.Labs.Title2(2).ResetLayout(2)
        '
        Call ReportTitleLayout.BuildDefaultTitles(Style.Labs)
        '
        Style.Labs.Title1(3).setText(1, StringTable2.GetText(533978))
        ' Title1(3) is written after BuildDefaultTitles returns, so this text is laid over
        ' whatever defaults that call left in Labs.
        Style.Labs.Title1(3).ResetLayout(2)
        '
        '       Legend -> Regular Legend
        '
        Style.Legend.Active = 1
        ' The legend is active only for multi-group plots. Only the subtypes that set NumGroups to
        ' 2 or 3 above produce more than one group.
        Style.Legend.ActiveOnlyIfMultiGroups = 1
        Style.Legend.NumColumns = 0
        Style.Legend.EntryDirection = 0
        Style.Legend.NumEntryOrder = 3 ' MaxEntType1
        ' EntryOrder gets slots 0 to 3 and is filled as the identity order 0, 1, 2, 3.
        ReDim Style.Legend.EntryOrder(Style.Legend.NumEntryOrder)
        For Ent = 0 To Style.Legend.NumEntryOrder
            Style.Legend.EntryOrder(Ent) = Ent
        Next
        ' The fill and frame colours are set here, but ShowFill and ShowFrame are both 0 below, so
        ' neither is drawn by default.
        Style.Legend.Fill.Init(System.Drawing.Color.Fuchsia)
        Style.Legend.Frame.Init(Enums._ObjectNumType.One, _
                  Enums._LineDirection.Diagonal, _
                  1, _
                  System.Drawing.Color.Blue)
        Style.Legend.FrameAddEnds.Init(0)
        Style.Legend.Label.setText(1, StringTable2.GetText(531665))
        Style.Legend.Label.ResetLayout(5)
        Style.Legend.Label2.setText(0, StringTable2.GetText(24828))
        Style.Legend.Label2.ResetLayout(5)

        Style.Legend.ShiftH = 0
        Style.Legend.ShiftV = 0
        ' The legend box is 200 by 200 and has no horizontal or vertical shift.
        Style.Legend.Width = 200
        Style.Legend.Height = 200
        Style.Legend.Inside = 0
        Style.Legend.ShowFill = 0
        Style.Legend.ShowFrame = 0
        Style.Legend.ShowGroups = 1

        Style.Legend.MarginInsideBetweenColumns = 10
        Style.Legend.MarginInsideBetweenSymText = 7
        ' Inner padding is 10 on all four sides and outer margin is 20 on all four. Spacing is 5
        ' before the legend and 0 after it.
        Style.Legend.MarginInside(3) = 10
        Style.Legend.MarginInside(0) = 10
        Style.Legend.MarginInside(1) = 10
        Style.Legend.MarginInside(2) = 10
        Style.Legend.Margin(3) = 20
        Style.Legend.Margin(0) = 20
        Style.Legend.Margin(1) = 20
        Style.Legend.Margin(2) = 20
        Style.Legend.SpacingAfter = 0
        Style.Legend.SpacingBefore = 5
        Style.Legend.Order = 0
        Style.Legend.Position = 10
        Style.Legend.Inside = 0
        Style.Legend.Transparency = 0

        Style.Legend.GLabColorSource = 0
        '
        ReDim Style.Legend.GroupOrder(Style.NumSyms)
        For Ent = 1 To Style.NumSyms
            Style.Legend.GroupOrder(Ent) = Ent
        Next
        Style.Legend.NumGLab = Style.NumSyms
        ' GLab includes slot 0 in the styling loop, unlike GroupOrder. ApplyLegendGroupStyle
        ' receives 1 here, 2 for TLab, 3 for VLab and 4 for SLab, plus the slot index and the
        ' entry to fill.
        ReDim Style.Legend.GLab(Style.Legend.NumGLab)
        For Ent = 0 To Style.Legend.NumGLab
            ChartHelpers.ApplyLegendGroupStyle(1, Ent, Style.Legend.GLab(Ent))
        Next

        ' For version 11 the first three group labels get their own texts. NumSyms must be at
        ' least 3 here, or GLab(3) is out of range and the assignment throws.
        If Version = 11 Then
            Style.Legend.GLab(1).TxT.Text = StringTable2.GetText(534425)
            Style.Legend.GLab(2).TxT.Text = StringTable2.GetText(534442)
            Style.Legend.GLab(3).TxT.Text = StringTable2.GetText(529163)

        End If
        Style.Legend.GLabUseActualSymSize = 1
        Style.Legend.VertSpacingType = 1
        Style.Legend.GLabSymDisplayType = 0
        Style.Legend.TLabColorSource = 0
        Style.Legend.TLabWidthSource = 0
        Style.Legend.NumTLab = 17
        ' TLab gets 18 slots (0 to 17), all styled in the loop. Only slots 1 to 8 get text at the
        ' end of the legend section; the rest keep what the styling call gave them.
        ReDim Style.Legend.TLab(Style.Legend.NumTLab)
        '
        For Ent = 0 To Style.Legend.NumTLab
            ChartHelpers.ApplyLegendGroupStyle(2, Ent, Style.Legend.TLab(Ent))
        Next
        '
        '       Legend -> Legend labels
        '       
        Style.Legend.VLabColorSource = 0
        Style.Legend.VLabWidthSource = 0
        ' VLab and SLab each get two slots, 0 and 1, both styled.
        Style.Legend.NumVLab = 1
        ReDim Style.Legend.VLab(Style.Legend.NumVLab)


        For Ent = 0 To Style.Legend.NumVLab
            ChartHelpers.ApplyLegendGroupStyle(3, Ent, Style.Legend.VLab(Ent))
        Next
        '
        '    Legend -> Symbol Label
        '
        Style.Legend.SLabColorSource = 0
        Style.Legend.SLabUseActualSymSize = 1
        Style.Legend.SLabDisplayAsSquares = 0
        Style.Legend.NumSLab = 1
        ReDim Style.Legend.SLab(Style.Legend.NumSLab)
        For Ent = 0 To Style.Legend.NumSLab
            ChartHelpers.ApplyLegendGroupStyle(4, Ent, Style.Legend.SLab(Ent))
        Next
        '
        Style.Legend.TLab(1).TxT.Text = StringTable2.GetText(119638)
        Style.Legend.TLab(2).TxT.Text = StringTable2.GetText(13672)
        Style.Legend.TLab(3).TxT.Text = StringTable2.GetText(534370)
        Style.Legend.TLab(4).TxT.Text = StringTable2.GetText(11474)
        Style.Legend.TLab(5).TxT.Text = StringTable2.GetText(10447)
        Style.Legend.TLab(6).TxT.Text = StringTable2.GetText(106658)
        Style.Legend.TLab(7).TxT.Text = StringTable2.GetText(534327)
        Style.Legend.TLab(8).TxT.Text = StringTable2.GetText(534338)
        '
        '   Lines
        '
        '   Lines -> Specific Lines
        '
        Style.NumLines = 1
        ' Line gets slots 0 and 1, but the loop starts at 1, so only Line(1) is initialized here.
        ReDim Style.Line(Style.NumLines)
        '   
        For Ent = 1 To Style.NumLines
            ' Color.Red is the shared System.Drawing.Color.Red property reached through the local
            ' variable. It yields red even though Color itself is not assigned until later.
            Style.Line(Ent).Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
        Next
        '
        '   Lines -> General Lines
        '
        '       "Axis" scope
        Style.Axis(0).DataBar.Active = 0
        ' Data bars are turned off on all four axes. The four DataBar entries are still given
        ' their styles further down.
        Style.Axis(1).DataBar.Active = 0
        Style.Axis(2).DataBar.Active = 0
        Style.Axis(3).DataBar.Active = 0

        '       "Plot" scope
        With Style.DataLine(0)
            .Active = 0
            ' All four data lines are inactive and black. The third Init argument is 0 for entries
            ' 0 and 1 and 1 for entries 2 and 3, the same values MeanLineVert and MeanLineHort use
            ' further down.
            .Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(0)
        End With
        With Style.DataLine(1)
            .Active = 0
            .Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(0)
        End With
        With Style.DataLine(2)
            .Active = 0
            .Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(0)
        End With
        With Style.DataLine(3)
            .Active = 0
            .Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(0)
        End With
        '
        Color = System.Drawing.Color.Black
        ' IColor is black as an ARGB integer and is the second argument for all four bars. Fill2
        ' is re-initialized with blue, red, green and yellow before the calls for bars 0 to 3 in
        ' turn.
        Dim IColor As Integer = Color.ToArgb
        Dim Fill2 As ChartStructures.FillStructure
        '
        Call Fill2.Init(System.Drawing.Color.Blue)
        Style.DataBar(0).Init(0, IColor, 0, 2, 1, Fill2, 0, 2, 10)
        Call Fill2.Init(System.Drawing.Color.Red)
        Style.DataBar(1).Init(0, IColor, 0, 2, 1, Fill2, 0, 2, 10)
        Call Fill2.Init(System.Drawing.Color.Green)
        Style.DataBar(2).Init(0, IColor, 0, 2, 1, Fill2, 0, 2, 10)
        Call Fill2.Init(System.Drawing.Color.Yellow)
        Style.DataBar(3).Init(0, IColor, 0, 2, 1, Fill2, 0, 2, 10)

        Dim RLNum As Integer
        '
        RLNum = 1
        ' Slot 1 of both grid-line arrays is horizontal and dark blue. Slot 0, set next, is
        ' vertical and dark red. All four start inactive with empty text.
        With Style.GridLine1(RLNum)
            .Active = 0
            .Txt = ""
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, System.Drawing.Color.DarkBlue)
            .LineAddEnds.Init(1)
        End With
        With Style.GridLine2(RLNum)
            .Active = 0
            .Txt = ""
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, System.Drawing.Color.DarkBlue)
            .LineAddEnds.Init(1)
        End With

        RLNum = 0
        With Style.GridLine1(RLNum)
            .Active = 0
            .Txt = ""
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.DarkRed)
            .LineAddEnds.Init(1)
        End With
        With Style.GridLine2(RLNum)
            .Active = 0
            .Txt = ""
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.DarkRed)
            .LineAddEnds.Init(1)
        End With
        '
        '               ==========================================
        '               Change Specific Lines
        '               ==========================================
        '
        Select Case Version
            ' Version 11 is the only subtype that starts with the regression line hidden; every
            ' other version shows it.
            Case 11
                Style.RegLine.Active = 0
            Case Else
                Style.RegLine.Active = 1
        End Select
        ' The fitted-line objects below share one set of Init arguments and differ only in colour.
        ' LinRegXY is blue, OrthReg dark green, ConBand gray and ProbEllipse green; the rest are
        ' black. Apart from RegLine they all start inactive.
        Style.RegLine.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.RegLine.LineAddEnds.Init(0)
        Style.RegLine.Option1 = 0

        Style.RobRegM.Active = 0
        Style.RobRegM.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.RobRegM.LineAddEnds.Init(0)
        Style.RobRegM.Option1 = 0

        Style.RobRegQ.Active = 0
        Style.RobRegQ.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.RobRegQ.LineAddEnds.Init(0)
        Style.RobRegQ.Option1 = 0

        Style.LinRegXY.Active = 0
        Style.LinRegXY.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Blue)
        Style.LinRegXY.LineAddEnds.Init(0)
        Style.LinRegXY.Option1 = 0

        Style.OrthReg.Active = 0
        Style.OrthReg.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.DarkGreen)
        Style.OrthReg.LineAddEnds.Init(0)
        Style.OrthReg.Option1 = 0

        Style.ResidLine.Active = 0
        Style.ResidLine.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        ' The residual line is the only fitted line here whose line ends are initialized with 1
        ' instead of 0.
        Style.ResidLine.LineAddEnds.Init(1)

        Style.Poly.Active = 0
        Style.Poly.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.Poly.LineAddEnds.Init(0)
        ' NumCalcs is 200 for Poly, the three interval lines, ProbEllipse, MedSmooth and Spline.
        ' Loess alone uses 100.
        Style.Poly.NumCalcs = 200
        Style.Poly.Option1 = 2

        Style.ConfidenceIndividual.Active = 0
        Style.ConfidenceIndividual.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.ConfidenceIndividual.LineAddEnds.Init(0)
        Style.ConfidenceIndividual.NumCalcs = 200
        ' The confidence, mean, band and ellipse lines all take alpha 0.05.
        Style.ConfidenceIndividual.Alpha = 0.05

        Style.CLMean.Active = 0
        Style.CLMean.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.CLMean.LineAddEnds.Init(0)
        Style.CLMean.NumCalcs = 200
        Style.CLMean.Alpha = 0.05

        Style.ConBand.Active = 0
        Style.ConBand.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Gray)
        Style.ConBand.LineAddEnds.Init(0)
        Style.ConBand.NumCalcs = 200
        Style.ConBand.Alpha = 0.05

        Style.ProbEllipse.Active = 0
        Style.ProbEllipse.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Green)
        Style.ProbEllipse.LineAddEnds.Init(0)
        Style.ProbEllipse.NumCalcs = 200
        Style.ProbEllipse.Alpha = 0.05

        Select Case Version
            ' The individual-confidence fill follows the same version rule as RegLine: off for 11,
            ' on otherwise.
            Case 11

                Style.CLIndFill.Active = Enums._YesNo.No
            Case Else
                Style.CLIndFill.Active = Enums._YesNo.Yes
        End Select
        ' Every fill is yellow with 80 as its last argument. CLIndFill is the only one that can
        ' start active.
        Style.CLIndFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.CLMeanFill.Active = Enums._YesNo.No
        Style.CLMeanFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.ConBandFill.Active = Enums._YesNo.No
        Style.ConBandFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.ProbEllipseFill.Active = Enums._YesNo.No
        Style.ProbEllipseFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.RegFill.Active = Enums._YesNo.No
        Style.RegFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.PolyFill.Active = Enums._YesNo.No
        Style.PolyFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.LoessFill.Active = Enums._YesNo.No
        Style.LoessFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.SplineFill.Active = Enums._YesNo.No
        Style.SplineFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.MedSmoothFill.Active = Enums._YesNo.No
        Style.MedSmoothFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        Style.ConnFill.Active = Enums._YesNo.No
        Style.ConnFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)

        '
        Style.Loess.Active = 0
        Style.Loess.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.Loess.LineAddEnds.Init(0)
        Style.Loess.NumCalcs = 100
        ' Loess takes three option values, 40, 1 and 0. The other smoothers set at most one
        ' option.
        Style.Loess.Option1 = 40
        Style.Loess.Option2 = 1
        Style.Loess.Option3 = 0

        Style.MedSmooth.Active = 0
        Style.MedSmooth.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.MedSmooth.LineAddEnds.Init(0)
        Style.MedSmooth.NumCalcs = 200
        Style.MedSmooth.Option1 = 5

        Style.Spline.Active = 0
        Style.Spline.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.Spline.LineAddEnds.Init(0)
        Style.Spline.NumCalcs = 200
        Style.Spline.Option1 = 0
        '
        Style.ConnLine.Active = 0
        Style.ConnLine.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.ConnLine.LineAddEnds.Init(0)
        Style.ConnLine.Option1 = 1
        '
        Style.MeanLineVert.Active = 0
        Style.MeanLineVert.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.MeanLineVert.LineAddEnds.Init(0)

        Style.MeanLineHort.Active = 0
        Style.MeanLineHort.Line.Init(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)
        Style.MeanLineHort.LineAddEnds.Init(0)
        '
        Style.Meta.iExtend(0) = 0
        ' All four Meta extend values are 0 and their active flags are 1. This relies on the slots
        ' Meta.Initialize allocated at the start.
        Style.Meta.iExtend(1) = 0
        Style.Meta.iExtendActive(0) = 1
        Style.Meta.iExtendActive(1) = 1

        Style.Meta.iExtend(2) = 0
        Style.Meta.iExtend(3) = 0
        Style.Meta.iExtendActive(2) = 1
        Style.Meta.iExtendActive(3) = 1

        With Style.DataTick(0)
            ' The four data ticks use identical settings and draw their format from the group.
            .Init(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        End With
        With Style.DataTick(1)
            .Init(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        End With
        With Style.DataTick(2)
            .Init(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        End With
        With Style.DataTick(3)
            .Init(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        End With
        With Style.Axis(0)
            ' Axes 0 and 3 are active, with major ticks flagged on and visible axis lines. Axes 1
            ' and 2 are inactive with ticks and lines off. All four share scale 1, LogBaseId 8 and
            ' a black width-1 line.
            .Active = 1
            .CrossesAxis = ""
            .TickMajor.Init(1, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Init(0, 1, 3, 0, System.Drawing.Color.Black)
            .Scale = 1
            .LogBaseId = 8
            .LogFormat = 0
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(1)
            .Line.Active = 1
        End With
        With Style.Axis(1)
            .Active = 0
            .CrossesAxis = ""
            .TickMajor.Init(0, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Init(0, 1, 3, 0, System.Drawing.Color.Black)
            .Scale = 1
            .LogBaseId = 8
            .LogFormat = 0
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(1)
            .Line.Active = 0
        End With
        With Style.Axis(2)
            .Active = 0
            .CrossesAxis = ""
            .TickMajor.Init(0, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Init(0, 1, 3, 0, System.Drawing.Color.Black)
            .Scale = 1
            .LogBaseId = 8
            .LogFormat = 0
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(1)
            .Line.Active = 0
        End With
        With Style.Axis(3)
            .Active = 1
            .CrossesAxis = ""
            .TickMajor.Init(1, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Init(0, 1, 3, 0, System.Drawing.Color.Black)
            .Scale = 1
            .LogBaseId = 8
            .LogFormat = 0
            .Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Init(1)
            .Line.Active = 1
        End With
        ' Axes 0 and 1 share one label text, and axes 2 and 3 share another. The first setText
        ' argument is 1 for the active axes and 0 for the inactive ones.
        Style.Axis(0).Label.setText(1, StringTable2.GetText(339243))
        Style.Axis(0).Label.ResetLayout(6)

        Style.Axis(1).Label.setText(0, StringTable2.GetText(339243))
        Style.Axis(1).Label.ResetLayout(7)

        Style.Axis(2).Label.setText(0, StringTable2.GetText(531658))
        Style.Axis(2).Label.ResetLayout(9)

        Style.Axis(3).Label.setText(1, StringTable2.GetText(531658))
        Style.Axis(3).Label.ResetLayout(9)

        With Style.Axis(0)
            ' Axis(0).Ref must be fully set before it is cloned into Axis(1) just below. Major
            ' ticks use count 5 and unit 10, and minor ticks use count 5.
            Style.Axis(0).Ref.Active = 1
            Style.Axis(0).Ref.MajorType = 0
            Style.Axis(0).Ref.MajorCountIn = 5
            Style.Axis(0).Ref.MajorUnitIn = 10.0#
            Style.Axis(0).Ref.MajorUnitType = 1
            Style.Axis(0).Ref.MajorList = ""
            Style.Axis(0).Ref.MinorType = 0
            Style.Axis(0).Ref.MinorCountIn = 5
            Style.Axis(0).Ref.MinorList = ""
            Style.Axis(0).Ref.ExtendMinorTicks = 1
            Style.Axis(0).Ref.MinHold = ""
            Style.Axis(0).Ref.MaxHold = ""
            Style.Axis(0).Ref.MaxLineStr = ""
            Style.Axis(0).Ref.MaxRefPtStr = ""
            Style.Axis(0).Ref.MinLineStr = ""
            Style.Axis(0).Ref.MinRefPtStr = ""

            Style.Axis(0).Ref.Label.setText(1, "")
            Style.Axis(0).Ref.Label.ResetLayout(4)
            Style.Axis(0).Ref.Format.ResetDefaults(0)
            Style.Axis(0).Ref.Characters = 8
            Style.Axis(0).Ref.NumRefs = 0
            ' With NumRefs at 0, each reference array gets a single slot 0, set to 0 and an empty
            ' label.
            ReDim Style.Axis(0).Ref.RefValue(Style.Axis(0).Ref.NumRefs)
            ReDim Style.Axis(0).Ref.RefLab(Style.Axis(0).Ref.NumRefs)
            Style.Axis(0).Ref.RefValue(0) = 0.0#
            Style.Axis(0).Ref.RefLab(0) = ""
        End With
        ' After the clone, Axis(1) changes the horizontal alignment of its label and turns off
        ' both the scale and its label, so the copy stays hidden.
        Style.Axis(1).Ref = Style.Axis(0).Ref.Clone

        Style.Axis(1).Ref.Label.HortAlign(0) = 0
        Style.Axis(1).Ref.Label.HortAlign(1) = 0
        Style.Axis(1).Ref.Active = 0
        Style.Axis(1).Ref.Label.Active = 0

        With Style.Axis(3)
            ' This mirrors the Axis(0) reference setup, but the label layout is reset with 12
            ' instead of 4.
            Style.Axis(3).Ref.Active = 1
            Style.Axis(3).Ref.MajorType = 0
            Style.Axis(3).Ref.MajorCountIn = 5
            Style.Axis(3).Ref.MajorUnitIn = 10.0#
            Style.Axis(3).Ref.MajorUnitType = 1
            Style.Axis(3).Ref.MinorType = 0
            Style.Axis(3).Ref.MinorCountIn = 5
            Style.Axis(3).Ref.MinorList = ""
            Style.Axis(3).Ref.ExtendMinorTicks = 1
            Style.Axis(3).Ref.MinHold = ""
            Style.Axis(3).Ref.MaxHold = ""
            Style.Axis(3).Ref.MaxLineStr = ""
            Style.Axis(3).Ref.MaxRefPtStr = ""
            Style.Axis(3).Ref.MinLineStr = ""
            Style.Axis(3).Ref.MinRefPtStr = ""
            Style.Axis(3).Ref.Label.setText(1, "")
            Style.Axis(3).Ref.Label.ResetLayout(12)
            Style.Axis(3).Ref.Format.ResetDefaults(0)
            Style.Axis(3).Ref.Characters = 8
            Style.Axis(3).Ref.NumRefs = 0
            ReDim Style.Axis(3).Ref.RefValue(Style.Axis(3).Ref.NumRefs)
            ReDim Style.Axis(3).Ref.RefLab(Style.Axis(3).Ref.NumRefs)
            Style.Axis(3).Ref.RefValue(0) = 0.0#
            Style.Axis(3).Ref.RefLab(0) = ""
        End With
        ' Axis(2) is cloned from the finished Axis(3) settings and then disabled in the same way
        ' as Axis(1).
        Style.Axis(2).Ref = Style.Axis(3).Ref.Clone

        Style.Axis(2).Ref.Active = 0
        Style.Axis(2).Ref.Label.Active = 0

        ' Grids are initialized with 0 for axes 0 and 1 and with 1 for axes 2 and 3. Every major
        ' grid is then set inactive, while the minor grids keep whatever their Init left.
        Style.Axis(0).GridMajor.Init(0)
        Style.Axis(0).GridMinor.Init(0)
        Style.Axis(1).GridMajor.Init(0)
        Style.Axis(1).GridMinor.Init(0)
        Style.Axis(2).GridMajor.Init(1)
        Style.Axis(2).GridMinor.Init(1)
        Style.Axis(3).GridMajor.Init(1)
        Style.Axis(3).GridMinor.Init(1)

        '''''' Turn off all of the major grid lines
        Style.Axis(0).GridMajor.Active = 0
        Style.Axis(1).GridMajor.Active = 0
        Style.Axis(2).GridMajor.Active = 0
        Style.Axis(3).GridMajor.Active = 0

        ' ====================================================================================
        ' Sunflowers
        ' ====================================================================================
        Style.SunFlower.Active = 0
        ' Sunflowers are off, with a 10 by 10 bin grid, 90 Z bins, at most 40 petals and a gray
        ' line.
        Style.SunFlower.NumXBins = 10
        Style.SunFlower.NumYBins = 10
        Style.SunFlower.NumZBins = 90
        Style.SunFlower.MaxPetals = 40
        Style.SunFlower.Line.Init(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, System.Drawing.Color.Gray)
        Style.SunFlower.LineAddEnds.Init(1)

        '
        ' DATA BORDERS
        '
        Call Style.BorderBoxHort.ApplyDefaults(1)
        ' Every border plot takes 1 for its horizontal variant and 0 for its vertical one. The box
        ' borders use ApplyDefaults and the rest use SetDefaults.
        Call Style.BorderBoxVert.ApplyDefaults(0)

        Call Style.BorderDotHort.SetDefaults(1)
        Call Style.BorderDotVert.SetDefaults(0)
        Call Style.BorderDTraceHort.SetDefaults(1)
        Call Style.BorderDTraceVert.SetDefaults(0)

        Call Style.BorderHistoHort.SetDefaults(1)
        Call Style.BorderHistoVert.SetDefaults(0)

        ReDim Style.BorderOrderHort(3)
        Dim HB As Integer
        ' Both border order arrays get slots 0 to 3, filled as the identity order 0 to 3.
        For HB = 0 To 3
            Style.BorderOrderHort(HB) = HB
        Next

        ReDim Style.BorderOrderVert(3)
        Dim VB As Integer
        For VB = 0 To 3
            Style.BorderOrderVert(VB) = VB
        Next

        Style.RegLine.Option1 = 0
        '

    End Sub

End Module
End Namespace
