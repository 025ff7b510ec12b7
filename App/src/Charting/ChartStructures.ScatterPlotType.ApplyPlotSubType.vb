' Resets a scatter-plot definition to the default settings for one plot subtype, rebuilding every
' part of it: axes, grid lines, legend, titles, data bars, lines and ticks, regression and
' smoothing overlays, fills and border styles. The method first records the subtype and re-creates
' the arrays and sub-structures, then assigns page, symbol, label, legend and overlay defaults in
' a fixed sequence. Only a few choices depend on the subtype: the symbol and group counts, three
' legend group texts, whether the regression line is active, and whether the individual-confidence
' fill is active. Later steps rely on earlier ones: legend group arrays are sized from NumSyms,
' and the reference settings of axes 1 and 2 are cloned from axes 0 and 3 after those are filled.
' Because ScatterPlotType is a structure, every assignment lands on the instance the call is made
' on.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures

    Partial Public Structure ScatterPlotType
        Implements ICloneable

        ''' <summary>
        ''' Overwrites nearly every setting of the plot with defaults, so it should be called before
        ''' any user customisation is applied. Per-subtype differences are limited to nSym,
        ''' DataLimits.NumGroups, three legend texts, RegLine.Active and CLIndFill.Active.
        ''' </summary>
        Friend Sub ApplyPlotSubType(ByVal subType As Integer)

            ' The subtype is stored first because the Select below reads Me.PlotSubType. The later
            ' Select blocks read subType, which holds the same value.
            Me.PlotSubType = subType

            ' Later steps index Axis(0) through Axis(3) directly, so this call must leave the Axis
            ' array with at least four entries.
            ChartHelpers.InitializeAxes(3, Me.Axis)
            ' ReDim without Preserve throws away earlier contents. GridLine1 and GridLine2 each
            ' get slots 0 and 1, which the grid-line section fills as vertical (0) and horizontal
            ' (1).
            ReDim Me.GridLine1(1)
            ReDim Me.GridLine2(1)
            Call Me.Legend.Initialize()
            Call Me.Labs.InitArrays()
            Call Me.PlotData.Initialize()
            ' DataBar, DataLine and DataTick each get four slots (0 to 3), matching the four
            ' explicit slots initialised further down.
            ReDim Me.DataBar(3)
            ReDim Me.DataLine(3)
            ReDim Me.DataTick(3)
            Call Me.Meta.Initialize()

            ' Data limits default to a 0 to 100 range on both axes with 20 points per group.
            ' NumGroups is not set here; the subtype Select below assigns it.
            Me.NoIntercept = 0
            Me.DataLimits.Version = 0
            Me.DataLimits.Custom = 0
            Me.DataLimits.NumPointsPerGroup = 20
            Me.DataLimits.XMin = 0
            Me.DataLimits.XMax = 100
            Me.DataLimits.XIntsOnly = 0
            Me.DataLimits.YMin = 0
            Me.DataLimits.YMax = 100
            Me.DataLimits.YIntsOnly = 0
            ' fs is re-initialised with a new colour before each DataBar.Init call below, giving
            ' the four bars blue, red, green and yellow fills.
            Dim fs As FillStructure


            'Default Settings
            Dim nSym As Integer
            ' NonDetects, LagPlot and ManyGroups give nSym = 2 and 3 groups. CurveFitManyGroups
            ' and MichaelisMenten give nSym = 2 and 2 groups. Any other value, including one
            ' outside the enum, gives nSym = 0 and a single group. For example, a LagPlot subtype
            ' yields nSym 2 and NumGroups 3. nSym is passed to both Symbols.Initialize and
            ' ExtraSymbols.Initialize.
            Select Case Me.PlotSubType
                Case _PlotSubType.NonDetects
                    nSym = 2
                    Me.DataLimits.NumGroups = 3

                Case _PlotSubType.LagPlot
                    nSym = 2
                    Me.DataLimits.NumGroups = 3

                Case _PlotSubType.ManyGroups
                    nSym = 2
                    Me.DataLimits.NumGroups = 3

                Case _PlotSubType.CurveFitManyGroups
                    nSym = 2
                    Me.DataLimits.NumGroups = 2

                Case _PlotSubType.MichaelisMenten
                    nSym = 2
                    Me.DataLimits.NumGroups = 2

                Case Else
                    nSym = 0
                    Me.DataLimits.NumGroups = 1

            End Select

            'NUMBER PAINT LISTBOXES
            Me.NumPaintListBoxOrder = 30
            ' The array holds 31 entries (indices 0 to 30) while NumPaintListBoxOrder is 30, so
            ' the count field is the highest index. Other arrays in this method follow the same
            ' convention by being ReDim'd to their count. Each entry starts in identity order.
            Me.PaintListBoxOrder = New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30}

            'EXTRA LINES
            ReDim Me.ExtraLines(1000)
            ' ExtraLines and ExtraLineAddEnds are sized together to 1001 slots (0 to 1000), so an
            ' index that is valid for one is valid for the other.
            ReDim Me.ExtraLineAddEnds(1000)

            'PAGE SETTINGS
            Me.PlotData.DataWidth = 500
            ' The page defaults to a 500 by 500 data area with white background and interior
            ' fills, both shown and fully opaque. The width-4 black background frame is set up but
            ' hidden, because ShowBackgroundFrame is 0.
            Me.PlotData.DataHeight = 500
            Me.PlotData.BackgroundFrame.Init(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
            Me.PlotData.BackgroundFrameAddEnds.Init(0)
            Me.PlotData.BackgroundFill.Init(Color.White)
            Me.PlotData.InteriorFill.Init(Color.White)
            Me.PlotData.BackgroundTransparency = 0
            Me.PlotData.InteriorTransparency = 0
            Me.PlotData.ShowBackgroundFill = 1
            Me.PlotData.ShowBackgroundFrame = 0
            Me.PlotData.ShowInteriorFill = 1

            ' The two symbol sets differ in three ways: object-number type (Group vs One), the
            ' fourth argument (0 vs 1) and colour (white vs red). Both take their third argument
            ' from the subtype-dependent nSym.
            Me.Symbols.Initialize(1, _ObjectNumType.Group, nSym, 0, Color.White, 100, 1, 140, 80)
            Me.ExtraSymbols.Initialize(1, _ObjectNumType.One, nSym, 1, Color.Red, 100, 1, 140, 80)

            ' NumSyms later sizes Legend.GroupOrder and Legend.GLab, so those legend arrays follow
            ' ReportSettings.MaxSymbols.
            Me.NumSyms = ReportSettings.MaxSymbols
            ' Margin index 1 gets 30 and the other three sides 12.
            Me.PlotData.Margin(2) = 12
            Me.PlotData.Margin(3) = 12
            Me.PlotData.Margin(0) = 12
            Me.PlotData.Margin(1) = 30

            'LABELS
            Me.Labs.Title1(2).Init(1, StringTable2.GetText(531651))
            ' Title1(2) and Title2(2) are set before BuildDefaultTitles runs, so that helper sees
            ' them already filled.
            Me.Labs.Title1(2).ResetLayout( _
                2)
            Me.Labs.Title2(2).Init(1, StringTable2.GetText(355407))
            Me.Labs.Title2(2).ResetLayout( _
                2)
            ' Title1(3) is assigned after this call. Whatever the helper writes into Title1(3) is
            ' therefore replaced by the value set on the next lines.
            ReportTitleLayout.BuildDefaultTitles(Me.Labs)
            Me.Labs.Title1(3).Init(1, StringTable2.GetText(533978))
            Me.Labs.Title1(3).ResetLayout( _
                2)

            'LEGEND
            Me.Legend.Active = 1
            ' The legend is switched on but flagged to depend on there being several groups.
            ' ShowGroups and the group labels below supply its entries.
            Me.Legend.ActiveOnlyIfMultiGroups = 1
            Me.Legend.NumColumns = 0
            Me.Legend.EntryDirection = 0
            ' With NumEntryOrder = 3, EntryOrder gets slots 0 to 3, filled 0, 1, 2, 3 by the loop.
            Me.Legend.NumEntryOrder = 3
            ReDim Me.Legend.EntryOrder(Me.Legend.NumEntryOrder)
            Dim i As Integer
            For i = 0 To Me.Legend.NumEntryOrder
                Me.Legend.EntryOrder(i) = i
            Next
            ' The fuchsia fill and blue frame have no visible effect by default, because ShowFill
            ' and ShowFrame are both set to 0 further down.
            Me.Legend.Fill.Init(Color.Fuchsia)
            Me.Legend.Frame.Init(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Blue)
            Me.Legend.FrameAddEnds.Init(0)
            Me.Legend.Label.SetValue(1, StringTable2.GetText(531665))
            Me.Legend.Label.ResetLayout( _
                5)
            Me.Legend.Label2.SetValue(0, StringTable2.GetText(24828))
            Me.Legend.Label2.ResetLayout( _
                5)
            Me.Legend.ShiftH = 0
            Me.Legend.ShiftV = 0
            Me.Legend.Width = 200
            Me.Legend.Height = 200
            Me.Legend.Inside = 0
            Me.Legend.ShowFill = 0
            Me.Legend.ShowFrame = 0
            Me.Legend.ShowGroups = 1
            Me.Legend.MarginInsideBetweenColumns = 10
            Me.Legend.MarginInsideBetweenSymText = 7
            ' Inner margins are 10 on all four sides and outer margins 20 on all four sides.
            Me.Legend.MarginInside(3) = 10
            Me.Legend.MarginInside(0) = 10
            Me.Legend.MarginInside(1) = 10
            Me.Legend.MarginInside(2) = 10
            Me.Legend.Margin(3) = 20
            Me.Legend.Margin(0) = 20
            Me.Legend.Margin(1) = 20
            Me.Legend.Margin(2) = 20
            Me.Legend.SpacingAfter = 0
            Me.Legend.SpacingBefore = 5
            Me.Legend.Order = 0
            Me.Legend.Position = 10
            Me.Legend.Inside = 0
            Me.Legend.Transparency = 0
            Me.Legend.GLabColorSource = 0
            ' GroupOrder gets NumSyms + 1 slots. The loop starts at 1 and leaves slot 0 at ReDim's
            ' 0. For example, a MaxSymbols of 10 gives GroupOrder(0..10) = 0, 1, ..., 10.
            ReDim Me.Legend.GroupOrder(Me.NumSyms)
            Dim g1 As Integer
            For g1 = 1 To Me.NumSyms
                Me.Legend.GroupOrder(g1) = g1
            Next
            ' NumGLab equals NumSyms, and the styling loop runs from 0 through NumGLab inclusive,
            ' so slot 0 is styled too. Category 1 is passed for group labels; the later loops pass
            ' 2, 3 and 4 for the TLab, VLab and SLab arrays.
            Me.Legend.NumGLab = Me.NumSyms
            ReDim Me.Legend.GLab(Me.Legend.NumGLab)
            Dim iLevel As Integer
            For iLevel = 0 To Me.Legend.NumGLab
                Call ChartHelpers.ApplyLegendGroupStyle(1, iLevel, Me.Legend.GLab(iLevel))
            Next
            ' Only subtype 11 replaces the texts of group labels 1 to 3. These indices need
            ' NumSyms, and so ReportSettings.MaxSymbols, to be at least 3, or the GLab bound is
            ' exceeded.
            If subType = 11 Then
                Me.Legend.GLab(1).TxT.Text = StringTable2.GetText(534425)
                Me.Legend.GLab(2).TxT.Text = StringTable2.GetText(534442)
                Me.Legend.GLab(3).TxT.Text = StringTable2.GetText(529163)
            End If
            Me.Legend.GLabUseActualSymSize = 1
            Me.Legend.VertSpacingType = 1
            Me.Legend.GLabSymDisplayType = 0
            Me.Legend.TLabColorSource = 0
            Me.Legend.TLabWidthSource = 0
            ' NumTLab = 17 gives 18 TLab slots (0 to 17), all styled by the loop. Only slots 1 to
            ' 8 receive text further down.
            Me.Legend.NumTLab = 17
            ReDim Me.Legend.TLab(Me.Legend.NumTLab)
            For iLevel = 0 To Me.Legend.NumTLab
                Call ChartHelpers.ApplyLegendGroupStyle(2, iLevel, Me.Legend.TLab(iLevel))
            Next
            Me.Legend.VLabColorSource = 0
            Me.Legend.VLabWidthSource = 0
            Me.Legend.NumVLab = 1
            ' VLab and SLab each hold two slots (0 and 1), since their counts are 1 and ReDim
            ' takes the upper bound.
            ReDim Me.Legend.VLab(Me.Legend.NumVLab)
            For iLevel = 0 To Me.Legend.NumVLab
                Call ChartHelpers.ApplyLegendGroupStyle(3, iLevel, Me.Legend.VLab(iLevel))
            Next
            Me.Legend.SLabColorSource = 0
            Me.Legend.SLabUseActualSymSize = 1
            Me.Legend.SLabDisplayAsSquares = 0
            Me.Legend.NumSLab = 1
            ReDim Me.Legend.SLab(Me.Legend.NumSLab)
            For iLevel = 0 To Me.Legend.NumSLab
                Call ChartHelpers.ApplyLegendGroupStyle(4, iLevel, Me.Legend.SLab(iLevel))
            Next

            ' These texts are written after all the ApplyLegendGroupStyle loops, so no styling
            ' call can overwrite them.
            Me.Legend.TLab(1).TxT.Text = StringTable2.GetText(119638)
            Me.Legend.TLab(2).TxT.Text = StringTable2.GetText(13672)
            Me.Legend.TLab(3).TxT.Text = StringTable2.GetText(534370)
            Me.Legend.TLab(4).TxT.Text = StringTable2.GetText(11474)
            Me.Legend.TLab(5).TxT.Text = StringTable2.GetText(10447)
            Me.Legend.TLab(6).TxT.Text = StringTable2.GetText(106658)
            Me.Legend.TLab(7).TxT.Text = StringTable2.GetText(534327)
            Me.Legend.TLab(8).TxT.Text = StringTable2.GetText(534338)

            'EXTRA LINE DEFINITION UPDATE
            Me.NumLines = 1
            ' Line gets slots 0 and 1, but the loop starts at 1. Line(0) keeps whatever ReDim gave
            ' it, and only Line(1) is initialised as a red line.
            ReDim Me.Line(Me.NumLines)
            Dim i1 As Integer
            For i1 = 1 To Me.NumLines
                Me.Line(i1).Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
            Next

            'Bar and Line
            Axis(0).DataBar.Active = 0
            ' The per-axis DataBar flags are switched off on all four axes. Axis here refers to
            ' the same field as Me.Axis.
            Axis(1).DataBar.Active = 0
            Axis(2).DataBar.Active = 0
            Axis(3).DataBar.Active = 0
            ' All four data lines start inactive and black. The third InitGroups argument is 0 for
            ' slots 0 and 1 and 1 for slots 2 and 3, the same 0/1 split used later for
            ' MeanLineVert and MeanLineHort.
            With Me.DataLine(0)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Init(0)
            End With
            With Me.DataLine(1)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Init(0)
            End With
            With Me.DataLine(2)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Init(0)
            End With
            With Me.DataLine(3)
                .Active = 0
                .Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
                .LineAddEnds.Init(0)
            End With
            Dim gc As Color = Color.Black
            ' ToArgb packs the colour into one signed Integer; Color.Black gives -16777216. That
            ' value is passed as the second argument of every DataBar.Init call.
            Dim iColorId As Integer = gc.ToArgb
            fs.Init(Color.Blue)
            Me.DataBar(0).Init(0, iColorId, 0, 2, 1, fs, 0, 2, 10)
            fs.Init(Color.Red)
            Me.DataBar(1).Init(0, iColorId, 0, 2, 1, fs, 0, 2, 10)
            fs.Init(Color.Green)
            Me.DataBar(2).Init(0, iColorId, 0, 2, 1, fs, 0, 2, 10)
            fs.Init(Color.Yellow)
            Me.DataBar(3).Init(0, iColorId, 0, 2, 1, fs, 0, 2, 10)

            'GRID LINES
            With Me.GridLine1(1)
                ' In both grid-line arrays, slot 1 is a horizontal dark-blue line and slot 0 a
                ' vertical dark-red line. All four start inactive with empty text.
                .Active = 0
                .Txt = ""
                .Line.Init(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Init(1)
            End With
            With Me.GridLine2(1)
                .Active = 0
                .Txt = ""
                .Line.Init(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Init(1)
            End With
            With Me.GridLine1(0)
                .Active = 0
                .Txt = ""
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Init(1)
            End With
            With Me.GridLine2(0)
                .Active = 0
                .Txt = ""
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Init(1)
            End With


            'REGRESSION LINE
            Select Case subType
                Case 11
                    ' Subtype 11 is the one that gets custom legend group texts above, and it is
                    ' also the only value that starts with the regression line off. Every other
                    ' subtype turns it on.
                    Me.RegLine.Active = 0
                Case Else
                    Me.RegLine.Active = 1
            End Select
            ' The overlay lines (regression, robust, Deming, residual, polynomial, confidence,
            ' loess, median, spline, connecting) all pass 2 as the third InitGroups argument,
            ' where the data and mean lines pass 0 or 1.
            Me.RegLine.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.RegLine.LineAddEnds.Init(0)
            Me.RegLine.Option1 = 0

            'ROBUST REGRESSION LINES
            Me.RobRegM.Active = 0
            ' The two robust regression lines, RobRegM and RobRegQ, get identical inactive black
            ' defaults with Option1 = 0.
            Me.RobRegM.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.RobRegM.LineAddEnds.Init(0)
            Me.RobRegM.Option1 = 0
            Me.RobRegQ.Active = 0
            Me.RobRegQ.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.RobRegQ.LineAddEnds.Init(0)
            Me.RobRegQ.Option1 = 0

            'LINEAR REGRESSION LINE Y on X
            Me.LinRegXY.Active = 0
            ' Y-on-X regression defaults to blue and the Deming line to dark green, so the two
            ' stay distinguishable from the black regression line when switched on.
            Me.LinRegXY.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Blue)
            Me.LinRegXY.LineAddEnds.Init(0)
            Me.LinRegXY.Option1 = 0

            'DEMING REGRESSION LINE
            Me.OrthReg.Active = 0
            Me.OrthReg.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.DarkGreen)
            Me.OrthReg.LineAddEnds.Init(0)
            Me.OrthReg.Option1 = 0

            'RESIDUAL LINES
            Me.ResidLine.Active = 0
            Me.ResidLine.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            ' The residual lines pass 1 to LineAddEnds.Init, while the other regression overlays
            ' pass 0.
            Me.ResidLine.LineAddEnds.Init(1)

            'NONLINEAR OR POLYNOMIAL REGRESSION
            Me.Poly.Active = 0
            Me.Poly.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.Poly.LineAddEnds.Init(0)
            ' Polynomial, confidence, band, ellipse, median-smooth and spline overlays use 200 for
            ' NumCalcs. Loess uses 100.
            Me.Poly.NumCalcs = 200
            Me.Poly.Option1 = 2

            'CONFIDENCE LIMITS OF INDIVIDUALS
            Me.ConfidenceIndividual.Active = 0
            Me.ConfidenceIndividual.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                         2, _
                                                         0, _
                                                         0, _
                                                         1, _
                                                         1, _
                                                         Color.Black)
            Me.ConfidenceIndividual.LineAddEnds.Init(0)
            Me.ConfidenceIndividual.NumCalcs = 200
            ' ConfidenceIndividual, CLMean, ConBand and ProbEllipse all default to Alpha = 0.05
            ' and 200 calculations, and all start inactive.
            Me.ConfidenceIndividual.Alpha = 0.05
            Me.CLMean.Active = 0
            Me.CLMean.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                          2, _
                                                          0, _
                                                          0, _
                                                          1, _
                                                          1, _
                                                          Color.Black)
            Me.CLMean.LineAddEnds.Init(0)
            Me.CLMean.NumCalcs = 200
            Me.CLMean.Alpha = 0.05

            'CONFIDENCE BANDS
            Me.ConBand.Active = 0
            Me.ConBand.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                          2, _
                                                          0, _
                                                          0, _
                                                          1, _
                                                          1, _
                                                          Color.Gray)
            Me.ConBand.LineAddEnds.Init(0)
            Me.ConBand.NumCalcs = 200
            Me.ConBand.Alpha = 0.05

            'PROBABILITY ELLIPSES
            Me.ProbEllipse.Active = 0
            Me.ProbEllipse.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                          2, _
                                                          0, _
                                                          0, _
                                                          1, _
                                                          1, _
                                                          Color.Green)
            Me.ProbEllipse.LineAddEnds.Init(0)
            Me.ProbEllipse.NumCalcs = 200
            Me.ProbEllipse.Alpha = 0.05

            'FILLS
            Select Case subType
                Case 11
                    ' The individual-confidence fill starts off for subtypes 11, 20 and 28 and on
                    ' for every other value, even though the ConfidenceIndividual line itself
                    ' starts inactive.
                    Me.CLIndFill.Active = _YesNo.No
                Case 20
                    Me.CLIndFill.Active = _YesNo.No
                Case 28
                    Me.CLIndFill.Active = _YesNo.No
                Case Else
                    Me.CLIndFill.Active = _YesNo.Yes
            End Select
            ' Every fill shares the same group-based yellow setup with 80 as the last argument.
            ' Apart from CLIndFill, whose flag depends on the subtype above, all fills start
            ' inactive.
            Me.CLIndFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.CLMeanFill.Active = _YesNo.No
            Me.CLMeanFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.ConBandFill.Active = _YesNo.No
            Me.ConBandFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.ProbEllipseFill.Active = _YesNo.No
            Me.ProbEllipseFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.RegFill.Active = _YesNo.No
            Me.RegFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.PolyFill.Active = _YesNo.No
            Me.PolyFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.LoessFill.Active = _YesNo.No
            Me.LoessFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.SplineFill.Active = _YesNo.No
            Me.SplineFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.MedSmoothFill.Active = _YesNo.No
            Me.MedSmoothFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            Me.ConnFill.Active = _YesNo.No
            Me.ConnFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Yellow, 80)

            'LOESS
            Me.Loess.Active = 0
            Me.Loess.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.Loess.LineAddEnds.Init(0)
            ' Loess defaults differ from the other smoothers: 100 calculations, Option1 = 40,
            ' Option2 = 1 and Option3 = 0.
            Me.Loess.NumCalcs = 100
            Me.Loess.Option1 = 40
            Me.Loess.Option2 = 1
            Me.Loess.Option3 = 0

            'MEDIAN SMOOTH
            Me.MedSmooth.Active = 0
            Me.MedSmooth.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.MedSmooth.LineAddEnds.Init(0)
            Me.MedSmooth.NumCalcs = 200
            ' The median smooth keeps 200 calculations with Option1 = 5. The spline uses Option1 =
            ' 0 and the connecting line Option1 = 1.
            Me.MedSmooth.Option1 = 5

            'SPLINE
            Me.Spline.Active = 0
            Me.Spline.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.Spline.LineAddEnds.Init(0)
            Me.Spline.NumCalcs = 200
            Me.Spline.Option1 = 0

            'CONN LINES
            Me.ConnLine.Active = 0
            Me.ConnLine.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, _
                                                      2, _
                                                      0, _
                                                      0, _
                                                      1, _
                                                      1, _
                                                      Color.Black)
            Me.ConnLine.LineAddEnds.Init(0)
            Me.ConnLine.Option1 = 1

            'MEAN LINE VERT
            Me.MeanLineVert.Active = 0
            ' The vertical mean line passes 0 and the horizontal one 1 as the third InitGroups
            ' argument. Both start inactive and black.
            Me.MeanLineVert.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 0, 0, 0, 1, 1, Color.Black)
            Me.MeanLineVert.LineAddEnds.Init(0)

            'MEAN LINE HORT
            Me.MeanLineHort.Active = 0
            Me.MeanLineHort.Line.InitGroups(_ObjectNumType.Group, _ObjectFormatSource.Group, 1, 0, 0, 1, 1, Color.Black)
            Me.MeanLineHort.LineAddEnds.Init(0)

            'METABOLIC ZONE
            Me.Meta.iExtend(0) = 0
            ' Four iExtend and iExtendActive slots (0 to 3) are written, so Meta.Initialize must
            ' size both arrays to at least four entries. Each slot gets extend 0 with its active
            ' flag 1.
            Me.Meta.iExtend(1) = 0
            Me.Meta.iExtendActive(0) = 1
            Me.Meta.iExtendActive(1) = 1
            Me.Meta.iExtend(2) = 0
            Me.Meta.iExtend(3) = 0
            Me.Meta.iExtendActive(2) = 1
            Me.Meta.iExtendActive(3) = 1
            With Me.DataTick(0)
                ' All four data ticks share the same black group-based setup.
                Call .Init(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With Me.DataTick(1)
                Call .Init(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With Me.DataTick(2)
                Call .Init(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With
            With Me.DataTick(3)
                Call .Init(0, _ObjectFormatSource.Group, 1, 4, 0, Color.Black)
            End With

            'AXIS SETTINGS
            With Me.Axis(0)
                ' Axes 0 and 3 are active, with major ticks and axis lines shown. Axes 1 and 2 are
                ' inactive, with major ticks and lines hidden. All four use a linear scale (Scale
                ' 1) and the same LogBaseId and LogFormat.
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Init(1, 1, 6, 0, Color.Black)
                .TickMinor.Init(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Init(1)
                .Line.Active = 1
            End With
            With Me.Axis(1)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Init(0, 1, 6, 0, Color.Black)
                .TickMinor.Init(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Init(1)
                .Line.Active = 0
            End With
            With Me.Axis(2)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Init(0, 1, 6, 0, Color.Black)
                .TickMinor.Init(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Init(1)
                .Line.Active = 0
            End With
            With Me.Axis(3)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Init(1, 1, 6, 0, Color.Black)
                .TickMinor.Init(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Init(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Init(1)
                .Line.Active = 1
            End With

            'Axis Labels
            Me.Axis(0).Label.Init(1, StringTable2.GetText(339243))
            ' Axes 0 and 1 share one label text, and axes 2 and 3 share another. Only the labels
            ' of the active axes 0 and 3 are switched on, and each axis gets its own layout code.
            Me.Axis(0).Label.ResetLayout( _
                6)
            Me.Axis(1).Label.Init(0, StringTable2.GetText(339243))
            Me.Axis(1).Label.ResetLayout( _
                7)
            Me.Axis(2).Label.Init(0, StringTable2.GetText(531658))
            Me.Axis(2).Label.ResetLayout( _
                9)
            Me.Axis(3).Label.Init(1, StringTable2.GetText(531658))
            Me.Axis(3).Label.ResetLayout( _
                9)

            'DEFAULT REFERENCE LINES
            With Me.Axis(0)
                ' Reference settings for axis 0 default to 5 major and 5 minor divisions with a
                ' major unit of 10, extended minor ticks, a blank label and 8 characters.
                .Ref.Active = 1
                .Ref.MajorType = 0
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10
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
                .Ref.Label.SetValue(1, "")
                .Ref.Label.ResetLayout( _
                    4)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ' With NumRefs = 0, RefValue and RefLab each hold one slot, which is set to 0 and
                ' an empty string.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With
            ' Axis 1 is copied through Clone rather than plain assignment, because a plain copy
            ' would leave both axes sharing the RefValue and RefLab arrays. Alignment and the
            ' active flags are then changed only on the copy.
            Me.Axis(1).Ref = CType(Me.Axis(0).Ref.Clone, RefStructure)
            Me.Axis(1).Ref.Label.HortAlign(0) = 0
            Me.Axis(1).Ref.Label.HortAlign(1) = 0
            Me.Axis(1).Ref.Active = 0
            Me.Axis(1).Ref.Label.Active = 0
            ' Axis 3 repeats the axis-0 reference defaults, except that its label layout code is
            ' 12 instead of 4.
            With Me.Axis(3)
                .Ref.Active = 1
                .Ref.MajorType = 0
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10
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
                .Ref.Label.SetValue(1, "")
                .Ref.Label.ResetLayout( _
                    12)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With
            ' Axis 2 mirrors axis 3 through the same Clone step and is then deactivated along with
            ' its label.
            Me.Axis(2).Ref = CType(Me.Axis(3).Ref.Clone, RefStructure)
            Me.Axis(2).Ref.Active = 0
            Me.Axis(2).Ref.Label.Active = 0


            'MAJOR AND MINOR GRID LINES
            Me.Axis(0).GridMajor.Init(0)
            ' Grid Init receives 0 for axes 0 and 1 and 1 for axes 2 and 3.
            Me.Axis(0).GridMinor.Init(0)
            Me.Axis(1).GridMajor.Init(0)
            Me.Axis(1).GridMinor.Init(0)
            Me.Axis(2).GridMajor.Init(1)
            Me.Axis(2).GridMinor.Init(1)
            Me.Axis(3).GridMajor.Init(1)
            Me.Axis(3).GridMinor.Init(1)

            ' These assignments come after the Init calls, so every major grid starts inactive
            ' whatever Init set.
            Me.Axis(0).GridMajor.Active = 0
            Me.Axis(1).GridMajor.Active = 0
            Me.Axis(2).GridMajor.Active = 0
            Me.Axis(3).GridMajor.Active = 0

            'SUNFLOWER
            Me.SunFlower.Active = 0
            ' The sunflower display starts inactive with a 10 by 10 bin grid, 90 Z bins, at most
            ' 40 petals and a grey outline.
            Me.SunFlower.NumXBins = 10
            Me.SunFlower.NumYBins = 10
            Me.SunFlower.NumZBins = 90
            Me.SunFlower.MaxPetals = 40
            Me.SunFlower.Line.Init(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Gray)
            Me.SunFlower.LineAddEnds.Init(1)

            'BORDER STYLES
            Me.BorderBoxHort.ApplyDefaults(1)
            ' The box borders go through ApplyDefaults while the dot, trace and histogram borders
            ' use SetDefaults. Each passes 1 for the horizontal variant and 0 for the vertical.
            Me.BorderBoxVert.ApplyDefaults(0)
            Me.BorderDotHort.SetDefaults(1)
            Me.BorderDotVert.SetDefaults(0)
            Me.BorderDTraceHort.SetDefaults(1)
            Me.BorderDTraceVert.SetDefaults(0)
            Me.BorderHistoHort.SetDefaults(1)
            Me.BorderHistoVert.SetDefaults(0)
            Dim j As Integer
            ' Both border-order arrays get four slots (0 to 3) filled in identity order 0, 1, 2,
            ' 3.
            ReDim Me.BorderOrderHort(3)
            For j = 0 To 3
                Me.BorderOrderHort(j) = j
            Next
            ReDim Me.BorderOrderVert(3)
            For j = 0 To 3
                Me.BorderOrderVert(j) = j
            Next

            ' This final write fixes RegLine.Option1 at 0 when the method returns, whatever any
            ' earlier step assigned to it.
            Me.RegLine.Option1 = 0

        End Sub


    End Structure

End Module
End Namespace
