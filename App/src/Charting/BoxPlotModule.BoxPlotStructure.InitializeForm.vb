' Fills one chart form's structure with its complete set of defaults, driven by the form id and
' the data input type. InitializeForm stores the input type and form type and derives PlotType and
' NumFactors. Every later default branches on those two values: legend activity, group and
' subgroup counts, which plot is shown, gaps, symbol sizes, format sources and captions. Each
' sub-structure gets its Initialize call before its fields are overridden. Order is filled before
' BuildSubOrder runs, and the Axis(0) and Axis(3) reference settings are completed before they are
' cloned onto Axis(1) and Axis(2).
Imports System.Math

Imports BRAVATRO.Enums
Imports Nevron.Chart.WinForm
Imports Nevron.Chart
Imports System.Drawing.Printing


Namespace Charting
Partial Module BoxPlotModule
    Partial Public Structure BoxPlotStructure
        Implements ICloneable

        ''' <summary>
        ''' Sets every default for one chart form. formId is used both as the form type and as a raw id
        ''' for orientation, and inputType chooses raw or summary captions.
        ''' </summary>
        Friend Sub InitializeForm(ByVal formId As Integer, ByVal inputType As _ProcDataInputType)
            ' The raw id is kept apart from Formtype because the orientation choice further down
            ' tests the integer itself, not the enum value.
            Dim ID As Integer = formId
            ProcDataInputType = inputType
            Formtype = CType(formId, _FormType)
            ' PlotType and NumFactors are read straight after this call and in most branches
            ' below, so it has to come first, after Formtype and ProcDataInputType are set.
            SetPlotTypeAndFactors()

            ' A percentile plot always turns on both legends and shows groups only when there is
            ' more than one factor. Other plot types always show groups but activate Legend only
            ' with more than one factor, and keep LegendBP off. Any NumFactors other than 1 counts
            ' as multi-factor in these If expressions.
            If PlotType = BarChartRenderer.PlotKind.percentile Then
                Legend.ShowGroups = If(NumFactors = 1, 0, 1)
                Legend.Active = 1
                LegendBP.Active = 1
            Else
                Legend.ShowGroups = 1
                Legend.Active = If(NumFactors = 1, 0, 1)
                LegendBP.Active = 0
            End If


            ' Axis must hold indexes 0 to 3 after this call, because each of those four axes is
            ' configured by index below.
            ChartHelpers.InitializeAxes(3, Axis)
            ' ReDim to 1 gives two slots, 0 and 1. Both grid line arrays and both box sides are
            ' filled per index later.
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            ReDim Box.Side(1)

            ' These Initialize calls run before the matching fields are assigned below, so the
            ' explicit values here override whatever defaults they set.
            Legend.Initialize()
            Labs.Init()
            PD.Initialize()
            Meta.Initialize()

            Ex.Version = 0
            Ex.Custom = 0
            ' The counts depend on the factor count: one factor gives 4 groups of 1 subgroup, and
            ' two factors give 2 groups of 3 subgroups. The Y range is fixed at 0 to 100 either
            ' way.
            If NumFactors = 1 Then
                Ex.NumGroups = 4
                Ex.NumSubGroups = 1
            Else
                Ex.NumGroups = 2
                Ex.NumSubGroups = 3
            End If
            Ex.YMin = 0.0#
            Ex.YMax = 100.0#


            ' iFormat is 0 or 2 depending on NumFactors. The same helper chooses 4 or 8 TLab slots
            ' below, matching the one-factor and multi-factor branches that fill TLab(1..4) and
            ' TLab(1..8). iFormat is later cast to _ObjectFormatSource for percentiles, box fills,
            ' outlier symbols and the dot plot.
            Dim iFormat As Integer = StorageHelper.SelectByFactorCount(NumFactors, 0, 2)

            Dim i As Integer

            SetErrBarDefaults(NumFactors, ErrBar)
            SetDensityDefaults(NumFactors, Density)
            SetHpDefaults(NumFactors, HP)
            ' This high-density setup runs after SetHpDefaults, so it starts from the
            ' factor-dependent HP values.
            HullPlotting.InitializeHighDensity(HP)

            PTile.InitializeDefaults(CType(iFormat, _ObjectFormatSource))
            Box.Initialize()

            ' Every show flag is cleared first, and then only the flags for PlotType are set.
            ' dscross turns on both the box plot and density, and hidensity uses HP.Active
            ' instead. A PlotType not listed leaves every plot hidden.
            Box.ShowBoxPlot = 0
            Density.ShowDensity = 0
            Box.ShowDotPlot = 0
            ErrBar.ShowErrorBar = 0
            PTile.ShowPercentilePlot = 0
            Select Case PlotType
                Case BarChartRenderer.PlotKind.boxplot
                    Box.ShowBoxPlot = 1
                Case BarChartRenderer.PlotKind.density
                    Density.ShowDensity = 1
                Case BarChartRenderer.PlotKind.dotplot
                    Box.ShowDotPlot = 1
                Case BarChartRenderer.PlotKind.errorbar
                    ErrBar.ShowErrorBar = 1
                Case BarChartRenderer.PlotKind.hidensity
                    HP.Active = 1
                Case BarChartRenderer.PlotKind.percentile
                    PTile.ShowPercentilePlot = 1
                Case BarChartRenderer.PlotKind.dscross
                    Box.ShowBoxPlot = 1
                    Density.ShowDensity = 1
            End Select

            ' Gaps depend on the factor count. One factor gives no subgroup gap and a group gap of
            ' 40, except dot plots, which get 0. Two factors give 20 for both. Any other
            ' NumFactors leaves both gaps unchanged.
            Select Case NumFactors
                Case 1
                    GapSubgroup = 0
                    Select Case PlotType
                        Case BarChartRenderer.PlotKind.dotplot
                            GapGroup = 0
                        Case Else
                            GapGroup = 40
                    End Select
                Case 2
                    GapGroup = 20
                    GapSubgroup = 20
            End Select

            GapAddedPlots = 10
            OverlayAddedPlots = 0


            Box.Side(0).CrossbarTick = 0
            Box.Side(1).CrossbarTick = 0

            Box.Side(0).CrossbarPct = 50.0#
            Box.Side(1).CrossbarPct = 50.0#

            ' Order is sized 0 to NumOrder, so it has 22 entries holding the identity sequence
            ' 0..21. BuildSubOrder is called only once Order is filled.
            NumOrder = 21
            ReDim Order(NumOrder)
            Dim j As Integer
            For j = 0 To NumOrder
                Order(j) = j
            Next j

            BuildSubOrder()

            ' 1001 slots each, indexes 0 to 1000.
            ReDim ExtraLines(1000)
            ReDim ExtraLineAddEnds(1000)

            ' The raw id formId, not Formtype, decides orientation: ids 45, 46, 54 and 55 get
            ' orientation 1 and every other id gets 0.
            Select Case ID
                Case 45, 46, 54, 55
                    PD.Orientation = 1
                Case Else
                    PD.Orientation = 0
            End Select


            ' The plot area defaults to 500 by 500, with an opaque white background and interior.
            ' The background frame is styled but hidden.
            PD.DataWidth = 500
            PD.DataHeight = 500
            PD.BackgroundFrame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
            PD.BackgroundFrameAddEnds.Initialize(0)

            PD.BackgroundFill.Initialize(Color.White)
            PD.InteriorFill.Initialize(Color.White)

            PD.BackgroundTransparency = 0
            PD.InteriorTransparency = 0

            PD.ShowBackgroundFill = 1
            PD.ShowBackgroundFrame = 0
            PD.ShowInteriorFill = 1

            ' Side 0 defaults to yellow and side 1 to lime green, both using the factor-dependent
            ' format source.
            Box.Side(0).BoxFill.Initialize(_ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), Color.Yellow, 0)
            Box.Side(1).BoxFill.Initialize(_ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), Color.LimeGreen, 0)

            ' The border, crossbar, median, whisker and within-connector lines always use
            ' SingleBase. Only the between-connectors below switch format source with the factor
            ' count.
            LineRenderer.InitializeLine(_LineDirection.Diagonal, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(0).BorderLine)
            LineRenderer.InitializeLine(_LineDirection.Diagonal, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(1).BorderLine)

            LineRenderer.InitializeLine(_LineDirection.Horizontal, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(0).Crossbar)
            LineRenderer.InitializeLine(_LineDirection.Horizontal, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(1).Crossbar)

            LineRenderer.InitializeLine(_LineDirection.Horizontal, _ObjectFormatSource.SingleBase, Color.Black, MedianLine)

            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(0).Whisker)
            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(1).Whisker)

            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(0).ConnectWithin)
            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(1).ConnectWithin)

            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.ConnectWithin50)

            LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.ConnectWithinMeans)

            ' With one factor the between-group connectors use SingleBase; otherwise they use
            ' Group.
            If NumFactors = 1 Then
                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(0).ConnectBetween)
                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.Side(1).ConnectBetween)

                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.ConnectBetween50)

                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.SingleBase, Color.Black, Box.ConnectBetweenMeans)
            Else
                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.Group, Color.Black, Box.Side(0).ConnectBetween)
                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.Group, Color.Black, Box.Side(1).ConnectBetween)

                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.Group, Color.Black, Box.ConnectBetween50)

                LineRenderer.InitializeLine(_LineDirection.Vertical, _ObjectFormatSource.Group, Color.Black, Box.ConnectBetweenMeans)
            End If

            ' All connecting lines are styled above but start hidden.
            Box.Side(0).ShowConnectBetween = 0
            Box.Side(1).ShowConnectBetween = 0
            Box.Side(0).ShowConnectWithin = 0
            Box.Side(1).ShowConnectWithin = 0
            Box.ShowConnectBetween50 = 0
            Box.ShowConnectWithin50 = 0
            Box.ShowConnectBetweenMeans = 0
            Box.ShowConnectWithinMeans = 0


            ' NumSyms sizes Legend.GroupOrder and Legend.GLab further down, so it must be read
            ' before the legend group arrays are built.
            NumSyms = ReportSettings.NumSymbols
            MedianSymbols.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.SingleBase, 0, Color.LimeGreen, 100, 0, 140, 80)

            Dim iz2 As Integer

            ' iz2 is passed in the slot where the median symbols get 100: 70 for one factor and 50
            ' otherwise. Mild outliers are yellow, severe outliers red and dots black.
            If NumFactors = 1 Then
                iz2 = 70
            Else
                iz2 = 50
            End If
            Box.Side(0).OutlierMildSymbols.Initialize(0, _ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), 0, Color.Yellow, iz2, 0, 140, 80)
            Box.Side(1).OutlierMildSymbols.Initialize(0, _ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), 0, Color.Yellow, iz2, 0, 140, 80)
            Box.Side(0).OutlierSevereSymbols.Initialize(0, _ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), 0, Color.Red, iz2, 0, 140, 80)
            Box.Side(1).OutlierSevereSymbols.Initialize(0, _ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), 0, Color.Red, iz2, 0, 140, 80)

            DotPlot.Initialize(0, _ObjectNumType.Group, CType(iFormat, _ObjectFormatSource), 0, Color.Black, iz2, 0, 140, 80)

            LineRenderer.InitializeSymbolGroups(1, 1, ExtraSymbols)

            ' Margin index 1 gets 30 and the other three indexes get 12.
            PD.Margin(2) = 12
            PD.Margin(3) = 12
            PD.Margin(0) = 12
            PD.Margin(1) = 30

            DataLabelPosition = 4
            DataLabel.InitText(0, "")
            DataLabel.ResetLayout(14)


            ' The index-2 title captions are set before BuildDefaultTitles receives the whole Labs
            ' structure.
            Labs.Title1(2).SetCaption(1, StringTable2.GetText(531651))
            Labs.Title1(2).ResetLayout(2)

            Labs.Title2(2).SetCaption(1, StringTable2.GetText(355407))
            Labs.Title2(2).ResetLayout(2)


            ReportTitleLayout.BuildDefaultTitles(Labs)

            LegendBP.Version = 0
            LegendBP.DisplayAs = 0
            LegendBP.LabColorSource = 0

            ' NumLab 15 gives 16 entries, 0..15. Each text is a fixed prefix followed by the
            ' entry's index, so entry 3 ends in "3". Every entry is shown and all custom overrides
            ' are off.
            LegendBP.NumLab = 15
            ReDim LegendBP.Lab(LegendBP.NumLab)
            For i = 0 To LegendBP.NumLab
                With LegendBP.Lab(i)
                    .TxT.InitText(1, StringTable2.GetText(532428) & i.ToString)
                    .Title.SetText(1, StringTable2.GetText(95529))
                    .TxT.ResetLayout(2)
                    .Title.ResetLayout(2)
                    .SymbolSize = 100
                    .Width = 100
                    .Show = 1
                    .CustomFont = 0
                    .CustomSize = 0
                    .CustomLength = 0
                    .CustomLayout = 0
                    .CustomTitle = 0
                    .Length = 20
                    .ShowByGroups = 0
                    .LabelOrder = 0
                    .CombiningText = StringTable2.GetText(279486)
                    .ShowSymbols = 0
                    .NewColumn = 0
                    .ShowVertSpace = 0
                    .VerticalSpace = 10
                End With

            Next i

            ' Only PercentileFrm2 marks entry 1's title as custom, after the loop has cleared
            ' every CustomTitle.
            If Formtype = _FormType.PercentileFrm2 Then
                LegendBP.Lab(1).CustomTitle = 1
            End If

            Legend.ActiveOnlyIfMultiGroups = 1
            Legend.NumColumns = 0
            Legend.EntryDirection = 0

            ' EntryOrder holds the identity sequence 0..3.
            Legend.NumEntryOrder = 3
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)
            Dim jz As Integer
            For jz = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(jz) = jz
            Next jz
            Legend.Fill.Initialize(Color.White)
            Legend.Frame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)
            Legend.FrameAddEnds.Initialize(0)


            ' s depends on the form type, but the factor-count helper then chooses between s and a
            ' fixed caption. The form-type choice therefore only matters when s is the one kept.
            Dim s As String
            If Formtype = _FormType.PercentileFrm1 Then
                s = StringTable2.GetText(95529)
            Else
                s = StringTable2.GetText(531658)
            End If
            s = StorageHelper.SelectByFactorCount(NumFactors, s, StringTable2.GetText(531665))
            Legend.Label.SetText(1, s)
            Legend.Label.ResetLayout(5)

            Legend.Label2.SetText(0, StringTable2.GetText(28741))
            Legend.Label2.ResetLayout(5)

            ' Plain legend layout defaults: outer margins of 20 and inner margins of 10 on all
            ' four indexes, with fill and frame off.
            Legend.ShiftH = 0
            Legend.ShiftV = 0
            Legend.Width = 200
            Legend.Height = 200
            Legend.Inside = 0
            Legend.ShowFill = 0
            Legend.ShowFrame = 0
            Legend.MarginInsideBetweenColumns = 10
            Legend.MarginInsideBetweenSymText = 7
            Legend.MarginInside(3) = 10
            Legend.MarginInside(0) = 10
            Legend.MarginInside(1) = 10
            Legend.MarginInside(2) = 10
            Legend.Margin(3) = 20
            Legend.Margin(0) = 20
            Legend.Margin(1) = 20
            Legend.Margin(2) = 20
            Legend.SpacingAfter = 0
            Legend.SpacingBefore = 5
            Legend.Order = 0
            Legend.Position = 10
            Legend.Inside = 0
            Legend.Transparency = 0

            Legend.GLabColorSource = 0

            ' GroupOrder has slots 0..NumSyms, but the loop starts at 1, so slot 0 keeps its
            ' default value and slots 1..NumSyms hold their own index. With NumSyms 0 the loop
            ' does nothing.
            ReDim Legend.GroupOrder(NumSyms)
            Dim ix As Integer
            For ix = 1 To NumSyms
                Legend.GroupOrder(ix) = ix
            Next ix

            Legend.NumGLab = NumSyms
            ' GLab, TLab, VLab and SLab are each sized 0..count and styled per entry through
            ' ApplyLegendGroupStyle. The first argument is 1, 2, 3 or 4 respectively.
            ReDim Legend.GLab(Legend.NumGLab)
            Dim iy As Integer
            For iy = 0 To Legend.NumGLab
                ChartHelpers.ApplyLegendGroupStyle(1, iy, Legend.GLab(iy))
            Next iy
            Legend.GLabUseActualSymSize = 1

            Legend.VertSpacingType = 1
            Legend.GLabSymDisplayType = 0


            Legend.TLabColorSource = 0
            Legend.TLabWidthSource = 0
            Legend.NumTLab = StorageHelper.SelectByFactorCount(NumFactors, 4, 8)
            ReDim Legend.TLab(Legend.NumTLab)
            Dim iz As Integer
            For iz = 0 To Legend.NumTLab
                ChartHelpers.ApplyLegendGroupStyle(2, iz, Legend.TLab(iz))
            Next iz

            ' Entries 1 to 3 get raw-data or summary captions depending on inputType. The
            ' multi-factor branch repeats that trio for entries 4 to 6 and gives entries 7 and 8
            ' the closing caption. Entry 0 keeps whatever ApplyLegendGroupStyle set.
            If NumFactors = 1 Then
                Legend.TLab(1).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532445), StringTable2.GetText(117572))
                Legend.TLab(2).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(107024), StringTable2.GetText(82077))
                Legend.TLab(3).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532468), StringTable2.GetText(117597))
                Legend.TLab(4).TxT.Text = StringTable2.GetText(106846)
            Else
                Legend.TLab(1).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532445), StringTable2.GetText(117572))
                Legend.TLab(2).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(107024), StringTable2.GetText(82077))
                Legend.TLab(3).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532468), StringTable2.GetText(117597))
                Legend.TLab(4).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532445), StringTable2.GetText(117572))
                Legend.TLab(5).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(107024), StringTable2.GetText(82077))
                Legend.TLab(6).TxT.Text = If(inputType <> _ProcDataInputType.Summary, StringTable2.GetText(532468), StringTable2.GetText(117597))
                Legend.TLab(7).TxT.Text = StringTable2.GetText(106846)
                Legend.TLab(8).TxT.Text = StringTable2.GetText(106846)
            End If

            Legend.VLabColorSource = 0
            Legend.VLabWidthSource = 0
            Legend.NumVLab = 1
            ReDim Legend.VLab(Legend.NumVLab)
            Dim it As Integer
            For it = 0 To Legend.NumVLab
                ChartHelpers.ApplyLegendGroupStyle(3, it, Legend.VLab(it))
            Next it

            Legend.SLabColorSource = 0
            Legend.SLabUseActualSymSize = 1
            Legend.SLabDisplayAsSquares = 0

            Legend.NumSLab = 1
            ReDim Legend.SLab(Legend.NumSLab)
            Dim iu As Integer
            For iu = 0 To Legend.NumSLab
                ChartHelpers.ApplyLegendGroupStyle(4, iu, Legend.SLab(iu))
            Next iu

            ' Line is sized 0..1, but the loop starts at 1, so only Line(1) is initialized here.
            NumLines = 1
            ReDim Line(NumLines)
            Dim iv As Integer
            For iv = 1 To NumLines

                With Line(iv)
                    .Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
                End With
            Next iv

            ' Index 1 of each grid line pair is horizontal and dark blue, and index 0 is vertical
            ' and dark red. All four start inactive with no text.
            With GridLine1(1)
                .Active = 0
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine2(1)
                .Active = 0
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine1(0)
                .Active = 0
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine2(0)
                .Active = 0
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Initialize(1)
            End With

            ' All four extend values start at 0, with their active flags on.
            Meta.iExtend(0) = 0
            Meta.iExtend(1) = 0
            Meta.iExtendActive(0) = 1
            Meta.iExtendActive(1) = 1
            Meta.iExtend(2) = 0
            Meta.iExtend(3) = 0
            Meta.iExtendActive(2) = 1
            Meta.iExtendActive(3) = 1
            ' Axes 0 and 3 are active with major ticks and visible lines, while axes 1 and 2 start
            ' inactive. Scale is 1 on axes 0 and 1 and 0 on axes 2 and 3.
            With Axis(0)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 1
            End With
            With Axis(1)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Initialize(0, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 0
            End With
            With Axis(2)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Initialize(0, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 0
            End With
            With Axis(3)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 1
            End With

            ' The axis label layout is set up before the captions below are assigned to the
            ' labels.
            SetAxisLabelLayout()

            ' Only error bar plots change the axis caption. Summary input appends a suffix, and
            ' raw input adds both a prefix and that suffix. Every other plot type keeps the base
            ' caption.
            Dim t As String = StringTable2.GetText(339243)
            If PlotType = BarChartRenderer.PlotKind.errorbar Then
                If ProcDataInputType = _ProcDataInputType.Summary Then
                    t = t & StringTable2.GetText(532491)
                Else
                    t = StringTable2.GetText(532510) & t & StringTable2.GetText(532491)
                End If
            End If
            ' Axes 0 and 1 share caption t, and axes 2 and 3 share another caption. The first
            ' SetCaption argument is 1 for the active axes 0 and 3 and 0 for the inactive axes 1
            ' and 2.
            Axis(0).Label.SetCaption(1, t)
            Axis(0).Label.ResetLayout(8)
            Axis(0).Label.ResetLayout(6)

            Axis(1).Label.SetCaption(0, t)
            Axis(1).Label.ResetLayout(8)
            Axis(1).Label.ResetLayout(7)

            Axis(2).Label.SetCaption(0, StringTable2.GetText(531658))
            Axis(2).Label.ResetLayout(7)
            Axis(2).Label.ResetLayout(8)

            Axis(3).Label.SetCaption(1, StringTable2.GetText(531658))
            Axis(3).Label.ResetLayout(6)
            Axis(3).Label.ResetLayout(8)


            ' Major ticks default to a count of 5 and a unit of 10. NumRefs 0 still leaves one
            ' slot at index 0, which is set to zero and an empty label.
            With Axis(0).Ref
                .Active = 1
                .MajorType = 0
                .MajorList = ""
                .MajorCountIn = 5
                .MajorUnitIn = 10
                .MajorUnitType = 1
                .MajorList = ""

                .MinorType = 0
                .MinorCountIn = 1
                .MinorList = ""
                .ExtendMinorTicks = 1

                .MinHold = ""
                .MaxHold = ""
                .MaxLineStr = ""
                .MaxRefPtStr = ""
                .MinLineStr = ""
                .MinRefPtStr = ""

                .Label.InitRefLabel(1, "")
                .Label.ResetLayout(3)
                .Label.ResetLayout(4)
                .Format.ResetDefaults(0)

                .Characters = 8

                .NumRefs = 0
                ReDim .RefValue(.NumRefs)
                ReDim .RefLab(.NumRefs)
                .RefValue(0) = 0.0#
                .RefLab(0) = ""

            End With
            ' Axis(1)'s reference settings start from a clone of Axis(0)'s, so Axis(0).Ref must be
            ' fully set first. Only alignment and activity are then changed.
            Axis(1).Ref = CType(Axis(0).Ref.Clone, ChartStructures.RefStructure)

            Axis(1).Ref.Label.HortAlign(0) = 0
            Axis(1).Ref.Label.HortAlign(1) = 1
            Axis(1).Ref.Active = 0
            Axis(1).Ref.Label.Active = 0

            ' These settings match Axis(0).Ref except MinorType, which is 1 here and 0 there.
            With Axis(3).Ref
                .Active = 1
                .MajorType = 0
                .MajorList = ""
                .MajorCountIn = 5
                .MajorUnitIn = 10
                .MajorUnitType = 1

                .MinorType = 1
                .MinorCountIn = 1
                .MinorList = ""
                .ExtendMinorTicks = 1

                .MinHold = ""
                .MaxHold = ""
                .MaxLineStr = ""
                .MaxRefPtStr = ""
                .MinLineStr = ""
                .MinRefPtStr = ""

                .Label.InitRefLabel(1, "")
                .Label.ResetLayout(4)
                .Label.ResetLayout(3)
                .Format.ResetDefaults(0)

                .Characters = 8

                .NumRefs = 0
                ReDim .RefValue(.NumRefs)
                ReDim .RefLab(.NumRefs)
                .RefValue(0) = 0.0#
                .RefLab(0) = ""

            End With
            ' Axis(2) starts from a clone of Axis(3)'s reference settings and is then switched
            ' off, with its label alignment changed in the same way as Axis(1).
            Axis(2).Ref = CType(Axis(3).Ref.Clone, ChartStructures.RefStructure)

            With Axis(2).Ref
                .Active = 0
                .Label.Active = 0
                .Label.HortAlign(0) = 0
                .Label.HortAlign(1) = 1
            End With

            ' The three percentile grids get Initialize(2). Grids on axes 0 and 1 get 0, and grids
            ' on axes 2 and 3 get 1.
            Grid25.Initialize(2)
            Grid50.Initialize(2)
            Grid75.Initialize(2)

            Axis(0).GridMajor.Initialize(0)
            Axis(0).GridMinor.Initialize(0)

            Axis(1).GridMajor.Initialize(0)
            Axis(1).GridMinor.Initialize(0)

            Axis(2).GridMajor.Initialize(1)
            Axis(2).GridMinor.Initialize(1)

            Axis(3).GridMajor.Initialize(1)
            Axis(3).GridMinor.Initialize(1)


        End Sub
    End Structure
End Module
End Namespace
