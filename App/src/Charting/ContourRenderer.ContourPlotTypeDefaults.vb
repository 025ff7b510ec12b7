' Fills a contour plot settings structure with its starting values: the gradient fill and its
' legend, four axes with reference ticks and grid lines, the plot area, symbols, the group legend,
' contour lines and slice counts. InitializeDefaults writes each field of the instance in place.
' It calls the helper initializers for sub-objects first and then overwrites chosen fields. It
' sizes every array with ReDim before filling its elements. Order matters in a few places: Axis(1)
' and Axis(2) copy their reference settings from Axis(0) and Axis(3) through Clone, and ZAxis is
' cloned from Axis(3) only after that axis is fully configured. Legend group arrays are sized from
' the report's symbol count as read during this call.
Imports BRAVATRO

Namespace Charting
    Partial Module ContourRenderer

        Partial Public Structure ContourPlotType

            ''' <summary>
            ''' Works through With Me, so it changes the structure instance it is called on. Calling
            ''' it on a structure value returned by a property or function would change only a
            ''' temporary copy and leave the stored settings untouched.
            ''' </summary>
            Friend Sub InitializeDefaults()
                ' Loop counters for the array-filling loops below; each loop runs inclusively up
                ' to the array's upper bound.
                Dim G, I, J, j1, k, k1, l, m As Integer

                With Me

                    ' Data Gradient
                    ShowGradientFill = Enums._YesNo.Yes
                    GradientTransparency = 0
                    ' The default gradient runs through five colours, from blue to red.
                    GradientFill.SetColors(Color.Blue, Color.Green, Color.Yellow, Color.Orange, Color.Red)
                    GradientResolution = 100
                    GradientRangeType = 0
                    ' The custom range bounds default to 0 and 100 and are stored even though
                    ' GradientRangeType starts at 0.
                    GradientRangeCustomMin = 0
                    GradientRangeCustomMax = 100

                    ' Gradient Legend
                    GradientLegend.Version = Nothing
                    GradientLegend.ShowGradientLegend = Enums._YesNo.Yes
                    GradientLegend.Location = 0
                    GradientLegend.Width = 50
                    GradientLegend.ShowFrame = Enums._YesNo.Yes
                    GradientLegend.Line.SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, Color.Black)
                    GradientLegend.LineAddEnds.Active = Enums._YesNo.No
                    GradientLegend.LineAddEnds.AddToStart = Enums._YesNo.No
                    GradientLegend.LineAddEnds.AddToEnd = Enums._YesNo.No

                    GradientLegend.ShowTitle = Enums._YesNo.Yes
                    GradientLegend.Title.SetText(1, StringTable2.GetText(531765))
                    GradientLegend.Title.HortAlign(0) = 1
                    GradientLegend.TitleLocation = 0
                    GradientLegend.TitleOrientation = 0

                    GradientLegend.ShowLabels = Enums._YesNo.Yes
                    GradientLegend.Label.SetText(1, "")
                    GradientLegend.LabelFormat.ResetDefaults(0)
                    GradientLegend.LabelLocation = 0
                    GradientLegend.LabelType = 0
                    ' Eleven legend labels by default; the min, max and list strings start empty,
                    ' so they hold no value until something fills them.
                    GradientLegend.LabelNumber = 11

                    GradientLegend.LabelNumberMin = ""
                    GradientLegend.LabelNumberMax = ""
                    GradientLegend.LabelList = ""

                    GradientLegend.LeftMargin = 10
                    GradientLegend.RightMargin = 10
                    GradientLegend.TitleLeftMargin = 5
                    GradientLegend.TitleRightMargin = 5
                    GradientLegend.LabelLeftMargin = 5
                    GradientLegend.LabelRightMargin = 5

                    ' Axes
                    ChartHelpers.InitializeAxes(3, Axis)
                    ' Upper bound 1 gives two entries in each array. Index 1 is set below as a
                    ' horizontal dark blue line and index 0 as a vertical dark red one. The code
                    ' below also addresses Axis(0) through Axis(3), which the InitializeAxes call
                    ' just above prepares.
                    ReDim GridLine1(1), GridLine2(1)

                    ' Legends
                    Legend.Initialize()

                    ' Titles
                    Labs.Initialize()

                    ' Plot 
                    PlotData.Initialize()

                    ' Meta is initialized here, before iExtend and iExtendActive are assigned
                    ' further down, so those later assignments are the values that remain.
                    Meta.Initialize()

                    ' Extremes
                    DataLimits.SetDefaults()


                    ' NumOrder is an upper bound rather than a count, so Order gets 18 entries,
                    ' indices 0 through 17.
                    NumOrder = 17


                    ReDim Order(NumOrder)

                    ' Fills Order with the identity sequence, so Order(5) = 5 and Order(17) = 17.
                    For I = 0 To NumOrder
                        Order(I) = I
                    Next I

                    ' Extra Lines
                    ReDim ExtraLines(1000)
                    ' ExtraLines and ExtraLineAddEnds share the upper bound 1000, giving 1001
                    ' slots each, so index i in one lines up with index i in the other.
                    ReDim ExtraLineAddEnds(1000)


                    ' Data Plot
                    PlotData.DataWidth = 500
                    PlotData.DataHeight = 500
                    ' The frame is given width 4 and black here, but ShowBackgroundFrame is set to
                    ' No a few lines below, so the frame settings are stored while the frame is
                    ' not shown.
                    PlotData.BackgroundFrame.SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 4, Color.Black)
                    PlotData.BackgroundFrameAddEnds.SetValues(Enums._YesNo.No)
                    PlotData.BackgroundFill.SetValues(Color.White)
                    PlotData.InteriorFill.SetValues(Color.White)
                    PlotData.BackgroundTransparency = 0
                    PlotData.InteriorTransparency = 0
                    PlotData.ShowBackgroundFill = Enums._YesNo.Yes
                    PlotData.ShowBackgroundFrame = Enums._YesNo.No
                    PlotData.ShowInteriorFill = Enums._YesNo.Yes

                    ' Symbol Block
                    ShowDataSymbol = Enums._YesNo.No
                    ' The data symbol is fully configured even though ShowDataSymbol is No, so
                    ' switching it on later finds yellow symbol settings already in place.
                    LineRenderer.InitializeSymbol(DataSymbol, CType(-3, Enums._SymbolShapes), Color.Yellow)

                    ExtraSymbols.ShowSymbols = Enums._YesNo.Yes


                    ExtraSymbols.Initialize(1, Enums._ObjectNumType.One, Enums._ObjectFormatSource.Multiple, 1, Color.Red,
                                                                                   100.0!, 0, 140, 80)


                    ' The symbol count is read once here. GroupOrder and GLab below are sized from
                    ' this value, so a later change to ReportSettings.NumSymbols does not resize
                    ' them.
                    NumSyms = ReportSettings.NumSymbols


                    ' Three sides of the plot get a margin of 12; Margin(1) gets 30.
                    PlotData.Margin(2) = 12
                    PlotData.Margin(3) = 12
                    PlotData.Margin(0) = 12
                    PlotData.Margin(1) = 30

                    ' Title1(2) and Title2(2) are set before BuildDefaultTitles receives Labs, so
                    ' it works on titles that already hold this text.
                    Labs.Title1(2).SetText(1, StringTable2.GetText(533172))
                    Labs.Title1(2).ResetLayout(2)
                    Labs.Title2(2).SetText(0, "")
                    Labs.Title2(2).ResetLayout(2)
                    ReportTitleLayout.BuildDefaultTitles(Labs)

                    ' Contour Value Labels
                    ReDim ContourValLabs.RefVals(0)
                    ' The ReDim just above leaves ContourValLabs with a single RefVals entry at
                    ' index 0, which the following lines configure. Value labels start inactive.
                    ContourValLabs.Active = Enums._YesNo.No
                    ContourValLabs.RefVals(0).CustomFont = Enums._YesNo.Yes
                    ContourValLabs.RefVals(0).CustomLabel = Enums._YesNo.No
                    ContourValLabs.Format.ResetDefaults(0)
                    ContourValLabs.RefVals(0).RefValTxt.SetLabelText(1, "")
                    ContourValLabs.RefVals(0).RefValTxt.ResetLayout(1)

                    ' Legend
                    Legend.Active = 1
                    Legend.ActiveOnlyIfMultiGroups = Enums._YesNo.No
                    Legend.NumColumns = 0
                    Legend.EntryDirection = 0
                    Legend.NumEntryOrder = 3
                    ' NumEntryOrder 3 is an upper bound, so EntryOrder has four entries, filled 0,
                    ' 1, 2, 3 by the loop.
                    ReDim Legend.EntryOrder(Legend.NumEntryOrder)

                    For j1 = 0 To Legend.NumEntryOrder
                        Legend.EntryOrder(j1) = j1
                    Next j1

                    ' Legend
                    Legend.Fill.SetValues(Color.White)
                    ' A legend frame and fill are configured even though ShowFill and ShowFrame
                    ' are set to No below.
                    Legend.Frame.SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, Color.Black)
                    Legend.FrameAddEnds.SetValues(Enums._YesNo.No)
                    Legend.Label.SetLabel(1, StringTable2.GetText(531765))
                    Legend.Label.ResetLayout(5)
                    Legend.Label2.SetLabel(0, StringTable2.GetText(24828))
                    Legend.Label2.ResetLayout(5)
                    Legend.ShiftH = 0
                    Legend.ShiftV = 0
                    Legend.Width = 200
                    Legend.Height = 200
                    Legend.Inside = 0
                    Legend.ShowFill = Enums._YesNo.No
                    Legend.ShowFrame = Enums._YesNo.No
                    Legend.ShowGroups = Enums._YesNo.Yes
                    Legend.MarginInsideBetweenColumns = 10
                    Legend.MarginInsideBetweenSymText = 7
                    ' All four inside margins are 10 and all four outer margins are 20.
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
                    Legend.Inside = Enums._YesNo.No
                    Legend.Transparency = 0

                    '  LegendValueFormat
                    LegendValueFormat.ResetDefaults(0)
                    Legend.GLabColorSource = 0
                    ' GroupOrder gets upper bound NumSyms. The loop starts at 1, so index 0 keeps
                    ' its default of 0. For example, NumSyms = 4 gives {0, 1, 2, 3, 4}. With
                    ' NumSyms = 0 the loop body never runs and the single entry stays 0.
                    ReDim Legend.GroupOrder(NumSyms)

                    For G = 1 To NumSyms
                        Legend.GroupOrder(G) = G
                    Next G

                    Legend.NumGLab = NumSyms
                    ReDim Legend.GLab(Legend.NumGLab)
                    ' Unlike GroupOrder, every GLab entry from index 0 to NumGLab is styled. Each
                    ' label array is styled with its own first argument: 1 for GLab, 2 for TLab, 3
                    ' for VLab and 4 for SLab.
                    For I = 0 To Legend.NumGLab
                        ChartHelpers.ApplyLegendGroupStyle(1, I, Legend.GLab(I))
                    Next I

                    Legend.GLabUseActualSymSize = Enums._YesNo.Yes
                    Legend.GLabLineDisplayType = 0
                    Legend.GLabWidthSource = 0
                    Legend.VertSpacingType = 1
                    Legend.NumTLab = 0
                    ' NumTLab 0 gives exactly one TLab entry, index 0.
                    ReDim Legend.TLab(Legend.NumTLab)
                    For J = 0 To Legend.NumTLab
                        ChartHelpers.ApplyLegendGroupStyle(2, J, Legend.TLab(J))
                    Next J

                    ' The text is assigned after the styling loop, so ApplyLegendGroupStyle cannot
                    ' overwrite it.
                    Legend.TLab(0).TxT.Text = StringTable2.GetText(533203)
                    Legend.TLabColorSource = 0
                    Legend.TLabDisplayAsSquares = Enums._YesNo.No
                    Legend.TLabUseActualSymSize = Enums._YesNo.Yes
                    Legend.TLabWidthSource = 0
                    Legend.VLabColorSource = 0
                    Legend.VLabWidthSource = 0
                    Legend.NumVLab = 1
                    ' NumVLab 1 gives two entries, indices 0 and 1, and both are styled by the
                    ' loop.
                    ReDim Legend.VLab(Legend.NumVLab)
                    For k = 0 To Legend.NumVLab
                        ChartHelpers.ApplyLegendGroupStyle(3, k, Legend.VLab(k))
                    Next k

                    Legend.SLabColorSource = 0
                    Legend.SLabUseActualSymSize = Enums._YesNo.Yes
                    Legend.SLabDisplayAsSquares = Enums._YesNo.No
                    Legend.NumSLab = 1
                    ' NumSLab 1 likewise gives two SLab entries, both styled.
                    ReDim Legend.SLab(Legend.NumSLab)
                    For l = 0 To Legend.NumSLab
                        ChartHelpers.ApplyLegendGroupStyle(4, l, Legend.SLab(l))
                    Next l

                    NumLines = 1
                    ' Line is sized to upper bound 1. The loop starts at 1, so only Line(1)
                    ' receives the red line settings from Initialize.
                    ReDim Line(NumLines)


                    For k1 = 1 To NumLines
                        With Line(k1)
                            .Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
                        End With
                    Next k1

                    ' Both grid line entries start inactive with empty text and line end additions
                    ' turned on; only their direction and colour differ between index 1 and index
                    ' 0.
                    With GridLine1(1)
                        .Active = Enums._YesNo.No
                        .Txt = ""
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, Color.DarkBlue)
                        End With
                        With .LineAddEnds
                            .SetValues(Enums._YesNo.Yes)
                        End With
                    End With

                    With GridLine2(1)
                        .Active = Enums._YesNo.No
                        .Txt = ""
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, Color.DarkBlue)
                        End With
                        With .LineAddEnds
                            .SetValues(Enums._YesNo.Yes)
                        End With
                    End With

                    ' Reference Lines - Y-Axis
                    With GridLine1(0)
                        .Active = Enums._YesNo.No
                        .Txt = ""
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.DarkRed)
                        End With
                        With .LineAddEnds
                            .SetValues(Enums._YesNo.Yes)
                        End With
                    End With

                    With GridLine2(0)
                        .Active = Enums._YesNo.No
                        .Txt = ""
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.DarkRed)
                        End With
                        With .LineAddEnds
                            .SetValues(Enums._YesNo.Yes)
                        End With
                    End With

                    ContourLines.Active = Enums._YesNo.Yes
                    ' Contour lines are on by default, black, with the Group number type and
                    ' Multiple format source.
                    ContourLines.Line.SetValues(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Multiple, 2, 0, 0, 1, 1,
                                                Color.Black)
                    ContourLines.LineAddEnds.SetValues(Enums._YesNo.No)


                    ' All four Meta extend values are 0 with each extend flag active; indices 0
                    ' and 1 are set first, then 2 and 3.
                    Meta.iExtend(0) = 0
                    Meta.iExtend(1) = 0
                    Meta.iExtendActive(0) = Enums._YesNo.Yes
                    Meta.iExtendActive(1) = Enums._YesNo.Yes


                    Meta.iExtend(2) = 0
                    Meta.iExtend(3) = 0
                    Meta.iExtendActive(2) = Enums._YesNo.Yes
                    Meta.iExtendActive(3) = Enums._YesNo.Yes

                    ' Axis(0) and Axis(3) pass 1 as the first TickMajor argument, while Axis(1)
                    ' and Axis(2) pass 0; every other tick, scale and log setting is the same on
                    ' all four axes.
                    With Axis(0)
                        .Active = Enums._YesNo.Yes
                        .CrossesAxis = ""
                        .TickMajor.SetValues(1, 1, 6, 0, Color.Black)
                        .TickMinor.SetValues(0, 1, 3, 0, Color.Black)
                        .Scale = 1
                        .LogBaseId = 8
                        .LogFormat = 0
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.Black)
                        End With
                        .LineAddEnds.SetValues(Enums._YesNo.Yes)
                        .Line.Active = Enums._YesNo.Yes
                    End With

                    With Axis(1)
                        .Active = Enums._YesNo.Yes
                        .CrossesAxis = ""
                        .TickMajor.SetValues(0, 1, 6, 0, Color.Black)
                        .TickMinor.SetValues(0, 1, 3, 0, Color.Black)
                        .Scale = 1
                        .LogBaseId = 8
                        .LogFormat = 0
                        .Line.SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.Black)
                        .LineAddEnds.SetValues(Enums._YesNo.Yes)
                        .Line.Active = Enums._YesNo.Yes
                    End With

                    With Axis(2)
                        .Active = Enums._YesNo.Yes
                        .CrossesAxis = ""
                        .TickMajor.SetValues(0, 1, 6, 0, Color.Black)
                        .TickMinor.SetValues(0, 1, 3, 0, Color.Black)
                        .Scale = 1
                        .LogBaseId = 8
                        .LogFormat = 0
                        .Line.SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.Black)
                        .LineAddEnds.SetValues(Enums._YesNo.Yes)
                        .Line.Active = Enums._YesNo.Yes
                    End With
                    With Axis(3)
                        .Active = Enums._YesNo.Yes
                        .CrossesAxis = ""

                        .TickMajor.SetValues(1, 1, 6, 0, Color.Black)
                        .TickMinor.SetValues(0, 1, 3, 0, Color.Black)
                        .Scale = 1
                        .LogBaseId = 8
                        .LogFormat = 0
                        With .Line
                            .SetValues(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, Color.Black)
                        End With
                        .LineAddEnds.SetValues(Enums._YesNo.Yes)
                        .Line.Active = Enums._YesNo.Yes
                    End With


                    ' Axes 0 and 1 share one label text and axes 2 and 3 share another. The first
                    ' SetText argument is 1 on Axis(0) and Axis(3) and 0 on Axis(1) and Axis(2),
                    ' the same pairing used for the reference settings below.
                    Axis(0).Label.SetText(1, StringTable2.GetText(339243))
                    Axis(0).Label.ResetLayout(6)
                    Axis(1).Label.SetText(0, StringTable2.GetText(339243))
                    Axis(1).Label.ResetLayout(7)

                    Axis(2).Label.SetText(0, StringTable2.GetText(531658))
                    Axis(2).Label.ResetLayout(9)

                    Axis(3).Label.SetText(1, StringTable2.GetText(531658))
                    Axis(3).Label.ResetLayout(9)


                    With Axis(0).Ref
                        .Active = Enums._YesNo.Yes
                        .MajorType = 0
                        .MajorCountIn = 5
                        .MajorUnitIn = 10
                        .MajorUnitType = 1
                        .MajorList = ""
                        .MinorType = 0
                        .MinorCountIn = 5
                        .MinorList = ""
                        .ExtendMinorTicks = Enums._YesNo.Yes
                        .MinHold = ""
                        .MaxHold = ""
                        .MaxLineStr = ""
                        .MaxRefPtStr = ""
                        .MinLineStr = ""
                        .MinRefPtStr = ""
                        .Label.SetLabel(1, "")
                        .Label.ResetLayout(4)
                        .Format.ResetDefaults(0)
                        .Characters = 8
                        .NumRefs = 0
                        ' With NumRefs 0, both reference arrays hold one entry, and index 0 is
                        ' filled explicitly so neither array is left with an unset value.
                        ReDim .RefValue(.NumRefs)
                        ReDim .RefLab(.NumRefs)
                        .RefValue(0) = 0.0#
                        .RefLab(0) = ""
                    End With

                    ' The clone is taken only after the With block has finished setting
                    ' Axis(0).Ref, so Axis(1).Ref starts from all of those values. The next lines
                    ' then change its alignment and turn it and its label off.
                    Axis(1).Ref = Axis(0).Ref.Clone
                    Axis(1).Ref.Label.HortAlign(0) = 0
                    Axis(1).Ref.Label.HortAlign(1) = 0

                    Axis(1).Ref.Active = Enums._YesNo.No
                    ' Label.Active is an Integer field here, so the enum value is converted
                    ' explicitly.
                    Axis(1).Ref.Label.Active = CType(Enums._YesNo.No, Integer)

                    With Axis(3).Ref
                        .Active = Enums._YesNo.Yes
                        .MajorType = 0
                        .MajorCountIn = 5
                        .MajorUnitIn = 10
                        .MajorUnitType = 1
                        .MinorType = 0
                        .MinorCountIn = 5
                        .MinorList = ""
                        .ExtendMinorTicks = Enums._YesNo.Yes
                        .MinHold = ""
                        .MaxHold = ""
                        .MaxLineStr = ""
                        .MaxRefPtStr = ""
                        .MinLineStr = ""
                        .MinRefPtStr = ""
                        .Label.SetLabel(1, "")
                        .Label.ResetLayout(11 + 1)
                        .Format.ResetDefaults(0)
                        .Characters = 8
                        .NumRefs = 0
                        ReDim .RefValue(.NumRefs)
                        ReDim .RefLab(.NumRefs)
                        .RefValue(0) = 0.0#
                        .RefLab(0) = ""
                    End With

                    ' The same pattern applies to the other pair: Axis(2).Ref starts from the
                    ' finished Axis(3).Ref and is then turned off along with its label.
                    Axis(2).Ref = Axis(3).Ref.Clone
                    Axis(2).Ref.Active = Enums._YesNo.No
                    Axis(2).Ref.Label.Active = CType(Enums._YesNo.No, Integer)


                    ' Grid Line
                    Axis(0).GridMajor.SetValues(0)
                    ' Axes 0 and 1 pass 0 to the grid SetValues calls, and axes 2 and 3 pass 1.
                    Axis(0).GridMinor.SetValues(0)
                    Axis(1).GridMajor.SetValues(0)
                    Axis(1).GridMinor.SetValues(0)

                    ' Grid Line
                    Axis(2).GridMajor.SetValues(1)
                    Axis(2).GridMinor.SetValues(1)

                    ' Grid Line
                    Axis(3).GridMajor.SetValues(1)
                    Axis(3).GridMinor.SetValues(1)

                    ' Grid Line
                    Axis(0).GridMajor.Active = Enums._YesNo.No
                    ' Every major grid is turned off after SetValues, so it ends inactive whatever
                    ' SetValues set; the minor grids' Active flags are not changed here.
                    Axis(1).GridMajor.Active = Enums._YesNo.No
                    Axis(2).GridMajor.Active = Enums._YesNo.No
                    Axis(3).GridMajor.Active = Enums._YesNo.No

                    ContourLines.Option1 = 0

                    ' ZAxis is cloned last, so it inherits Axis(3)'s finished ticks, label,
                    ' reference settings and grid settings.
                    ZAxis = Axis(3).Clone

                    ' Six observations per grid point and a smoothing factor of 2.0 are the
                    ' starting values for these two fields.
                    ObsPerGridPt = 6
                    SmoothFactor = 2.0

                    ' The plot starts with 100 slices along X and along Y. It has 9 Z slices with
                    ' ZSliceType set to Percent.
                    PlotData.XSlices = 100
                    PlotData.YSlices = 100
                    PlotData.ZSlices = 9
                    PlotData.ZSliceType = ZSliceKind.Percent

                End With
            End Sub

        End Structure

    End Module
End Namespace
