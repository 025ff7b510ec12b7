' Puts a scatter plot structure back to fixed defaults in a single routine that re-dimensions
' arrays, calls reset and initialize helpers on nested members, and assigns literal values.
' Display text comes from StringTable2 by numeric id. Some steps depend on order. Each array is
' ReDim'd before its elements are touched, and Labs is reset before titles are set and passed to
' ReportTitleLayout.BuildDefaultTitles. NumSyms is read from ReportSettings.MaxSymbolIndex before
' it sizes the legend group arrays. Axis(0).Ref and Axis(3).Ref are filled in full before Axis(1)
' and Axis(2) copy them.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures

    Partial Structure ScatterPlotType
        Implements ICloneable

        ''' <summary>
        ''' Resets Scatterplot
        ''' </summary>
        Friend Sub ApplyPlotSubType2(ByVal subType As Integer)
            ' Rebuilds every scatter plot setting for subType. Arrays are re-created with ReDim
            ' without Preserve, so earlier contents are dropped. subType is stored here and later picks
            ' the axis title text only: 31 uses one pair of strings, every other value uses
            ' another.
            PlotSubType = subType
            ' Axis is handed to ChartHelpers.InitializeAxes with 3 before any element is touched,
            ' because every later block indexes Axis(0) through Axis(3).
            ChartHelpers.InitializeAxes(3, Axis)
            ' VB upper bounds are inclusive, so each grid line array gets two slots, 0 and 1.
            ' Further down, slot 0 becomes a vertical dark red line and slot 1 a horizontal dark
            ' blue line.
            ReDim GridLine1(1), GridLine2(1)
            Legend.Initialize()
            ' Labs is cleared here, well before Title1(2) and Title2(2) are filled, so the titles
            ' set further down start from reset label state.
            Labs.Reset()
            PlotData.Initialize()
            ' Each of these arrays gets four slots (0 to 3), one for each of the four DataBar,
            ' DataLine and DataTick blocks that follow.
            ReDim DataBar(3), DataLine(3), DataTick(3)
            Meta.Initialize()
            ' Both axes default to a 0 to 100 range with integers-only off. NumGroups is not set
            ' here; it is set to 3 just after the Line45 setup.
            With DataLimits
                .Version = 0
                .NumPointsPerGroup = 5
                .XMin = 0
                .XMax = 100
                .XIntsOnly = 0
                .YMin = 0
                .YMax = 100
                .YIntsOnly = 0
            End With
            ' Line45 starts inactive with empty text and a width-1 black diagonal line, so nothing
            ' is drawn until Active is turned on.
            With Line45
                .Active = 0
                .Txt = ""
                .Line.Reset(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)
                .LineAddEnds.Reset(1)
            End With
            ' The fill tied to Line45 starts off. Its direction 3, transparency 80 and blue colour
            ' are only the values kept for when it is switched on.
            Line45FillActive = 0
            Line45FillDirection = 3
            Line45FillTransparency = 80
            Line45Fill.Reset(Color.Blue)
            Dim f As FillStructure
            DataLimits.NumGroups = 3
            ' The value i = 2 is the third argument to both Symbols.Initialize and
            ' ExtraSymbols.Initialize. RawDataSymbols passes _ObjectFormatSource.Group in that
            ' position instead.
            Dim i As Integer = 2
            Dim g As Integer
            Dim j, k As Integer
            'define paint list box values
            NumPaintListBoxOrder = 51
            ' NumPaintListBoxOrder = 51 gives 52 slots (0 to 51), and the next three steps fill
            ' them as a permutation of 0 to 51. Slots 0 to 35 map to themselves. Slots 36, 37 and
            ' 38 take 51, 49 and 50. Slots 39 to 51 take k - 3, so 39 gives 36 and 51 gives 48.
            ' Each value appears exactly once.
            ReDim PaintListBoxOrder(NumPaintListBoxOrder)
            For j = 0 To 35
                PaintListBoxOrder(j) = j
            Next
            PaintListBoxOrder(36) = 51
            PaintListBoxOrder(37) = 49
            PaintListBoxOrder(38) = 50

            For k = 39 To NumPaintListBoxOrder
                PaintListBoxOrder(k) = k - 3
            Next

            ' ExtraLines and ExtraLineAddEnds each get 1001 empty slots (0 to 1000), wiping any
            ' extra lines from earlier use.
            ReDim ExtraLines(1000)
            ReDim ExtraLineAddEnds(1000)
            ' The plot area defaults to 500 by 500. Background and interior fills are white and
            ' shown, and the background frame is set up but hidden.
            With PlotData
                .DataWidth = 500
                .DataHeight = 500
                .BackgroundFrame.Reset(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
                .BackgroundFrameAddEnds.Reset(0)
                .BackgroundFill.Reset(Color.White)
                .InteriorFill.Reset(Color.White)
                .BackgroundTransparency = 0
                .InteriorTransparency = 0
                .ShowBackgroundFill = 1
                .ShowBackgroundFrame = 0
                .ShowInteriorFill = 1
            End With
            Symbols.Initialize(1, _ObjectNumType.Group, i, 0, Color.White, 100, 1, 140, 80)
            RawDataSymbols.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Group, 0, Color.White, 100, 1, 140, 80)
            ' Only group 0 of the raw data symbols gets a black fill. The loop below then gives
            ' every group the same shape value, half size and zero border.
            RawDataSymbols.Group(0).Fill.SolidColor = Color.Black
            ' The loop bound is inclusive, so it touches NumGroups + 1 entries. It needs the Group
            ' array left by Initialize to reach index NumGroups.
            For k = 0 To RawDataSymbols.NumGroups
                With RawDataSymbols.Group(k)
                    .Shape.Value = -4
                    .PcntSize = 50
                    .BorderWidth = 0
                End With
            Next
            ' Y and X error bars get the same ChartHelpers defaults, each with first argument 1.
            ChartHelpers.ResetErrorBarDefaults(1, YErrBar)
            ChartHelpers.ResetErrorBarDefaults(1, XErrBar)
            ExtraSymbols.Initialize(1, _ObjectNumType.One, i, 1, Color.Red, 100, 1, 140, 80)
            ' NumSyms must be set here, before the legend block, where it sizes GroupOrder and
            ' GLab.
            NumSyms = ReportSettings.MaxSymbolIndex
            Symbols.ShowSymbols = 1
            With DataLabel
                .Active = 0
                ' DataLabelPosition is unqualified inside the With, so it refers to a member in
                ' scope, not a member of DataLabel.
                DataLabelPosition = 4
                .ResetLabels(0, "")
            End With
            ' The four plot margins are indices 0 to 3. Index 1 gets 30 and the other three get
            ' 12.
            PlotData.Margin(2) = 12
            PlotData.Margin(3) = 12
            PlotData.Margin(0) = 12
            PlotData.Margin(1) = 30

            DataLabel.ResetLayout(14)
            DataLabelOverrideColor = 0
            DataLabelOverrideSize = 0
            With Labs
                ' Title1(2) receives its text through SetText and Title2(2) through AssignText.
                ' Both take strings from StringTable2 and then reset their layout with 2.
                .Title1(2).SetText(1, StringTable2.GetText(531651))
                .Title1(2).ResetLayout(2)
                .Title2(2).AssignText(1, StringTable2.GetText(355407))
                .Title2(2).ResetLayout(2)
            End With
            ' This runs after Labs is reset and both titles are set, so BuildDefaultTitles works
            ' on the fresh label set.
            ReportTitleLayout.BuildDefaultTitles(Labs)
            ' The legend is on but flagged to show only when there are multiple groups. Frame and
            ' fill are styled yet hidden by ShowFrame and ShowFill = 0.
            With Legend
                .Active = 1
                .ActiveOnlyIfMultiGroups = 1
                .NumColumns = 0
                .EntryDirection = 0
                .NumEntryOrder = 3
                ' NumEntryOrder = 3 gives four entries, filled as the identity order 0 to 3.
                ReDim .EntryOrder(.NumEntryOrder)
                For k = 0 To .NumEntryOrder
                    .EntryOrder(k) = k
                Next
                .Fill.Reset(Color.Fuchsia)
                .Frame.Reset(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Blue)
                .FrameAddEnds.Reset(0)
                .Label.SetLabelText(1, StringTable2.GetText(531665))
                .Label.ResetLayout(5)
                .Label2.SetLabelText(0, StringTable2.GetText(24828))
                .Label2.ResetLayout(5)
                .ShiftH = 0
                .ShiftV = 0
                .Width = 200
                .Height = 200
                .Inside = 0
                .ShowFill = 0
                .ShowFrame = 0
                .ShowGroups = 1
                .MarginInsideBetweenColumns = 10
                .MarginInsideBetweenSymText = 7
                .MarginInside(3) = 10
                .MarginInside(0) = 10
                .MarginInside(1) = 10
                .MarginInside(2) = 10
                .Margin(3) = 20
                .Margin(0) = 20
                .Margin(1) = 20
                .Margin(2) = 20
                .SpacingAfter = 0
                .SpacingBefore = 5
                .Order = 0
                .Position = 10
                .Inside = 0
                .Transparency = 0
                .GLabColorSource = 0
                ' GroupOrder has NumSyms + 1 slots, but the loop fills only 1 to NumSyms, so
                ' GroupOrder(0) keeps the array default of 0. For example, NumSyms = 5 gives slots
                ' 0 to 5 with values 0,1,2,3,4,5.
                ReDim .GroupOrder(NumSyms)
                For k = 1 To NumSyms
                    .GroupOrder(k) = k
                Next
                .NumGLab = NumSyms
                ReDim .GLab(.NumGLab)
                For k = 0 To .NumGLab
                    ' The first argument to ApplyLegendGroupStyle differs per label family: 1 for
                    ' GLab, 2 for TLab, 3 for VLab and 4 for SLab. Each family has its own count
                    ' and array.
                    ChartHelpers.ApplyLegendGroupStyle(1, k, .GLab(k))
                Next
                .GLabUseActualSymSize = 1
                .VertSpacingType = 1
                .GLabSymDisplayType = 0
                .TLabColorSource = 0
                .TLabWidthSource = 0

                .NumTLab = 17
                ' NumTLab = 17 gives 18 slots. After all of them are styled, the lines below
                ' overwrite the text of TLab(1) to TLab(17), and TLab(0) gets no text assignment
                ' there.
                ReDim .TLab(.NumTLab)
                For k = 0 To .NumTLab
                    ChartHelpers.ApplyLegendGroupStyle(2, k, .TLab(k))
                Next
                .VLabColorSource = 0
                .VLabWidthSource = 0
                .NumVLab = 1
                ReDim .VLab(.NumVLab)
                For k = 0 To .NumVLab
                    ChartHelpers.ApplyLegendGroupStyle(3, k, .VLab(k))
                Next

                .SLabColorSource = 0
                .SLabUseActualSymSize = 1
                .SLabDisplayAsSquares = 0
                .NumSLab = 1
                ReDim .SLab(.NumSLab)
                For k = 0 To .NumSLab
                    ChartHelpers.ApplyLegendGroupStyle(4, k, .SLab(k))
                Next
            End With

            'reassign labels' text
            Legend.TLab(1).TxT.Text = StringTable2.GetText(534349)
            ' These assignments come after the TLab styling loop, so the StringTable2 texts are
            ' the values left in place. TLab(1) is set just above in the same way.
            Legend.TLab(2).TxT.Text = StringTable2.GetText(13672)
            Legend.TLab(3).TxT.Text = StringTable2.GetText(534370)
            Legend.TLab(4).TxT.Text = StringTable2.GetText(534389)
            Legend.TLab(5).TxT.Text = StringTable2.GetText(12456)
            Legend.TLab(6).TxT.Text = StringTable2.GetText(11474)
            Legend.TLab(7).TxT.Text = StringTable2.GetText(143109)
            Legend.TLab(8).TxT.Text = StringTable2.GetText(10447)
            Legend.TLab(9).TxT.Text = StringTable2.GetText(106658)
            Legend.TLab(10).TxT.Text = StringTable2.GetText(143130)
            Legend.TLab(11).TxT.Text = StringTable2.GetText(143149)
            Legend.TLab(12).TxT.Text = StringTable2.GetText(143063)
            Legend.TLab(13).TxT.Text = StringTable2.GetText(534408)
            Legend.TLab(14).TxT.Text = StringTable2.GetText(57172)
            Legend.TLab(15).TxT.Text = StringTable2.GetText(57191)
            Legend.TLab(16).TxT.Text = StringTable2.GetText(57216)
            Legend.TLab(17).TxT.Text = StringTable2.GetText(57235)

            ' Line gets two slots, but the loop starts at 1, so only Line(1) is initialized and
            ' Line(0) stays at its default value.
            NumLines = 1
            ReDim Line(NumLines)
            For j = 1 To NumLines
                With Line(j)
                    .Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
                End With
            Next
            ' The data bar on all four axes starts inactive.
            Axis(0).DataBar.Active = 0
            Axis(1).DataBar.Active = 0
            Axis(2).DataBar.Active = 0
            Axis(3).DataBar.Active = 0
            ' The four DataLine entries are inactive black lines. Entries 0 and 1 pass 0 as the
            ' third InitGroups argument, and entries 2 and 3 pass 1, the same split as
            ' MeanLineVert (0) and MeanLineHort (1) further down.
            With DataLine(0)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With
            With DataLine(1)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With
            With DataLine(2)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With
            With DataLine(3)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With
            ' g holds the ARGB integer of Color.Black and is the second argument to every
            ' DataBar.Reset call.
            Dim ClrNone As Color
            ClrNone = Color.Black
            g = ClrNone.ToArgb()
            ' The single FillStructure f is reset to a new colour just before each DataBar.Reset
            ' call. The result is bar 0 blue, 1 red, 2 green and 3 yellow.
            f.Reset(Color.Blue)

            DataBar(0).Reset(0, g, 0, 2, 1, f, 0, 2, 10)

            f.Reset(Color.Red)
            DataBar(1).Reset(0, g, 0, 2, 1, f, 0, 2, 10)
            f.Reset(Color.Green)
            DataBar(2).Reset(0, g, 0, 2, 1, f, 0, 2, 10)
            f.Reset(Color.Yellow)
            DataBar(3).Reset(0, g, 0, 2, 1, f, 0, 2, 10)
            ' All four grid line entries start inactive with empty text. Index 1 entries use a
            ' horizontal dark blue line and index 0 entries a vertical dark red line.
            With GridLine1(1)
                .Active = 0
                .Txt = ""
                .Line.Reset(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Reset(1)
            End With

            With GridLine2(1)
                .Active = 0
                .Txt = ""
                .Line.Reset(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Reset(1)
            End With

            With GridLine1(0)
                .Active = 0
                .Txt = ""
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Reset(1)
            End With

            With GridLine2(0)
                .Active = 0
                .Txt = ""
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Reset(1)
            End With

            ' Every regression and smoothing line below starts inactive, passes 2 as the third
            ' InitGroups argument and differs mainly in colour and option fields. LinRegXY is
            ' blue, OrthReg dark green, ConBand gray and ProbEllipse green.
            NoIntercept = 0
            With RegLine
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .Option1 = 0
            End With

            With RobRegM
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .Option1 = 0
            End With

            With RobRegQ
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .Option1 = 0
            End With
            With LinRegXY
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Blue)
                .LineAddEnds.Reset(0)
                .Option1 = 0
            End With
            With OrthReg
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.DarkGreen)
                .LineAddEnds.Reset(0)
                .Option1 = 0
            End With

            With ResidLine
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(1)
            End With
            With Poly
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                ' Poly, ConfidenceIndividual, CLMean, ConBand, ProbEllipse, MedSmooth and Spline
                ' all compute with 200 points. Loess below uses 100.
                .NumCalcs = 200L
                .Option1 = 2
            End With
            With ConfidenceIndividual
                .Active = 0
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                ' ConfidenceIndividual, CLMean, ConBand and ProbEllipse share an Alpha of 0.05.
                .Alpha = 0.05
            End With
            With CLMean
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                .Alpha = 0.05
            End With
            With ConBand
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Gray)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                .Alpha = 0.05
            End With
            With ProbEllipse
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Green)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                .Alpha = 0.05
            End With

            ' Each of the ten fills from here on has Active set to _YesNo.No and is then
            ' initialized with group-based format, yellow and 80.
            CLIndFill.Active = BRAVATRO.Enums._YesNo.No
            CLIndFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)


            CLMeanFill.Active = BRAVATRO.Enums._YesNo.No
            CLMeanFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            ConBandFill.Active = BRAVATRO.Enums._YesNo.No
            ConBandFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            ProbEllipseFill.Active = BRAVATRO.Enums._YesNo.No
            ProbEllipseFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            RegFill.Active = BRAVATRO.Enums._YesNo.No
            RegFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            PolyFill.Active = BRAVATRO.Enums._YesNo.No
            PolyFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            LoessFill.Active = BRAVATRO.Enums._YesNo.No
            LoessFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            SplineFill.Active = BRAVATRO.Enums._YesNo.No
            SplineFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)


            MedSmoothFill.Active = BRAVATRO.Enums._YesNo.No
            MedSmoothFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)


            ConnFill.Active = BRAVATRO.Enums._YesNo.No
            ConnFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)
            ' Loess uses 100 for NumCalcs and 40 for Option1, with Option2 = 1 and Option3 = 0.
            With Loess
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .NumCalcs = 100.0#
                .Option1 = 40.0#
                .Option2 = 1
                .Option3 = 0
            End With

            With MedSmooth
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                .Option1 = 5
            End With
            With Spline
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .NumCalcs = 200L
                .Option1 = 0
            End With
            With ConnLine
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
                .Option1 = 1
            End With
            With MeanLineVert
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With
            With MeanLineHort
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Reset(0)
            End With

            ' Meta.Initialize ran near the start, so these lines set the four iExtend entries (0
            ' to 3) to 0 and their iExtendActive flags to 1 on top of that fresh state.
            Meta.iExtend(0) = 0
            Meta.iExtend(1) = 0
            Meta.iExtendActive(0) = 1
            Meta.iExtendActive(1) = 1
            Meta.iExtend(2) = 0
            Meta.iExtend(3) = 0
            Meta.iExtendActive(2) = 1
            Meta.iExtendActive(3) = 1

            ' All four data tick entries get identical Reset arguments.
            With DataTick(0)
                .Reset(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With DataTick(1)
                .Reset(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With DataTick(2)
                .Reset(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With DataTick(3)
                .Reset(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            ' Axis(0) and Axis(3) are active, with major ticks and a visible line. Axis(1) and
            ' Axis(2) are inactive with their lines off. All four pass _LineDirection.Vertical to
            ' Line.Reset.
            With Axis(0)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Reset(1, 1, 6, 0, Color.Black)
                .TickMinor.Reset(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Reset(1)
                .Line.Active = 1
            End With

            With Axis(1)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Reset(0, 1, 6, 0, Color.Black)
                .TickMinor.Reset(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Reset(1)
                .Line.Active = 0
            End With

            With Axis(2)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Reset(0, 1, 6, 0, Color.Black)
                .TickMinor.Reset(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Reset(1)
                .Line.Active = 0
            End With

            With Axis(3)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Reset(1, 1, 6, 0, Color.Black)
                .TickMinor.Reset(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Reset(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Reset(1)
                .Line.Active = 1
            End With
            ' In either branch the axes share text in pairs: Axis(0) and Axis(1) use one id,
            ' Axis(2) and Axis(3) another. The first SetText argument is 1 on the active axes 0
            ' and 3 and 0 on axes 1 and 2. Layouts are 6, 7, 9 and 9.
            Select Case subType

                Case 31
                    Axis(0).Label.SetText(1, StringTable2.GetText(534467))
                    Axis(0).Label.ResetLayout(6)
                    Axis(1).Label.SetText(0, StringTable2.GetText(534467))
                    Axis(1).Label.ResetLayout(7)
                    Axis(2).Label.SetText(0, StringTable2.GetText(534504))
                    Axis(2).Label.ResetLayout(9)
                    Axis(3).Label.SetText(1, StringTable2.GetText(534504))
                    Axis(3).Label.ResetLayout(9)
                Case Else

                    Axis(0).Label.SetText(1, StringTable2.GetText(534541))
                    Axis(0).Label.ResetLayout(6)
                    Axis(1).Label.SetText(0, StringTable2.GetText(534541))
                    Axis(1).Label.ResetLayout(7)
                    Axis(2).Label.SetText(0, StringTable2.GetText(534566))
                    Axis(2).Label.ResetLayout(9)
                    Axis(3).Label.SetText(1, StringTable2.GetText(534566))
                    Axis(3).Label.ResetLayout(9)
            End Select
            ' Axis(0).Ref is filled in full here because Axis(1) copies it next. Any field added
            ' here reaches Axis(1) unless it is overwritten after the copy.
            With Axis(0)
                .Ref.Active = 1
                .Ref.MajorType = 0
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10.0#
                .Ref.MajorUnitType = 1
                .Ref.MajorList = ""
                .Ref.MinorType = 0
                .Ref.MinorCountIn = 5
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = ""
                .Ref.MaxHold = ""
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""
                .Ref.Label.SetLabelText(1, "")
                .Ref.Label.ResetLayout(11)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ' NumRefs = 0 leaves exactly one slot in RefValue and RefLab, index 0, which is
                ' then set to 0 and an empty string.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0.0#
                .Ref.RefLab(0) = ""

            End With
            With Axis(1)
                ' Axis(1) starts from a copy of Axis(0)'s reference settings. It then zeroes
                ' HortAlign(0) and HortAlign(1) and turns off both the reference block and its
                ' label.
                .Ref = Axis(0).Ref.Clone
                .Ref.Label.HortAlign(0) = 0
                .Ref.Label.HortAlign(1) = 0
                .Ref.Active = 0
                .Ref.Label.Active = 0
            End With

            ' Axis(3).Ref is filled like Axis(0).Ref with two differences: MajorList is not
            ' assigned here, and the label layout is 12 instead of 11.
            With Axis(3)
                .Ref.Active = 1
                .Ref.MajorType = 0
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10.0#
                .Ref.MajorUnitType = 1
                .Ref.MinorType = 0
                .Ref.MinorCountIn = 5
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = ""
                .Ref.MaxHold = ""
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""

                .Ref.Label.SetLabelText(1, "")
                .Ref.Label.ResetLayout(12)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0.0#
                .Ref.RefLab(0) = ""

            End With

            With Axis(2)

                ' Axis(2) copies Axis(3)'s reference settings and then turns off both the
                ' reference block and its label. For that reason Axis(3) must be finished first.
                .Ref = Axis(3).Ref.Clone
                .Ref.Active = 0
                .Ref.Label.Active = 0
            End With

            ' Grid settings for axes 0 and 1 reset with 0, and those for axes 2 and 3 with 1.
            Axis(0).GridMajor.Reset(0)
            Axis(0).GridMinor.Reset(0)
            Axis(1).GridMajor.Reset(0)
            Axis(1).GridMinor.Reset(0)
            Axis(2).GridMajor.Reset(1)
            Axis(2).GridMinor.Reset(1)
            Axis(3).GridMajor.Reset(1)
            Axis(3).GridMinor.Reset(1)

            ' SunFlower starts inactive with 10 by 10 bins, 90 Z bins, a 40-petal cap and a gray
            ' diagonal line.
            With SunFlower
                .Active = 0
                .NumXBins = 10
                .NumYBins = 10
                .NumZBins = 90
                .MaxPetals = 40
                .Line.Reset(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Gray)
                .LineAddEnds.Reset(1)
            End With
            ' The box border uses ApplyDefaults, while the dot, trace and histogram borders use
            ' SetDefaults. In every pair the horizontal variant passes 1 and the vertical variant
            ' passes 0.
            BorderBoxHort.ApplyDefaults(1)
            BorderBoxVert.ApplyDefaults(0)
            BorderDotHort.SetDefaults(1)
            BorderDotVert.SetDefaults(0)
            BorderDTraceHort.SetDefaults(1)
            BorderDTraceVert.SetDefaults(0)
            BorderHistoHort.SetDefaults(1)
            BorderHistoVert.SetDefaults(0)
            ' Both border order arrays get four slots in identity order 0 to 3.
            ReDim BorderOrderHort(3)
            For k = 0 To 3
                BorderOrderHort(k) = k
            Next
            ReDim BorderOrderVert(3)
            For k = 0 To 3
                BorderOrderVert(k) = k
            Next
            RegLine.Option1 = 0
        End Sub


    End Structure

End Module
End Namespace
