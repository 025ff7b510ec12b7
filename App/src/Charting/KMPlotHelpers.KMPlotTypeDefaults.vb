' Fills a KMPlotType structure with its complete default chart configuration in one pass. The
' configuration covers plot and confidence lines, reference-value lines and labels, censor and
' data symbols, axes, grids, margins, titles and legend. Group count and plot-kind settings are
' loaded first, and every later step branches on them. Shared defaults are written next.
' Per-plot-type and single-group overrides come last, so they win over the earlier values. Several
' steps depend on order: Axis(1).Ref and Axis(2).Ref are built from the finished Axis(0).Ref and
' Axis(3).Ref, and ComputeSubOrder only runs once Order has been filled.
Imports BRAVATRO.Enums

Namespace Charting
Partial Friend Module KMPlotHelpers
    Partial Friend Structure KMPlotType
        Implements ICloneable

        ''' <summary>
        ''' Call this before rendering or editing a plot type; it redimensions the arrays it uses,
        ''' so earlier contents of those arrays are discarded.
        ''' </summary>
        Friend Sub InitializeDefaults()

            ' NumGroupLines later sizes Legend.GroupOrder and Legend.GLab, so it must be set
            ' before the legend section below.
            NumGroupLines = ReportSettings.NumGroups
            ' The rest of the method branches on Has1Group, NumPlotLinesDisplayed, SmallDataSyms,
            ' HasRefLineSingle, DataType, PlotType, HasLegend, HasDataSyms and HasMainCI, so this
            ' call is placed ahead of all of those reads.
            ApplyPlotTypeSettings()

            'Set Plot Lines
            ReDim PlotLines(2)

            If Has1Group = False Then
                With PlotLines(1)
                    .PlotLine.Active = 1
                    .PlotLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, 2, 0, 0, 1, 1, Color.Red)
                    .PlotLine.LineAddEnds.Initialize(0)
                    .PlotLineShade.Active = _YesNo.No
                    .PlotLineShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Red, 80)
                    .CLLine.Active = 0
                    .CLLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 2, 1, Color.Red)
                    .CLLine.LineAddEnds.Initialize(0)
                    .CLShade.Active = _YesNo.No
                    .CLShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Red, 80)
                End With
            Else
                With PlotLines(1)
                    .PlotLine.Active = 1
                    .PlotLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, 2, 0, 0, 1, 1, Color.Blue)
                    .PlotLine.LineAddEnds.Initialize(0)
                    .PlotLineShade.Active = _YesNo.No
                    .PlotLineShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, Color.Blue, 80)
                    .CLLine.Active = 0
                    .CLLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, 2, 0, 0, 2, 1, Color.Blue)
                    .CLLine.LineAddEnds.Initialize(0)
                    .CLShade.Active = _YesNo.No
                    .CLShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, Color.Blue, 80)
                End With
            End If

            With PlotLines(2)
                ' The second line is shown only when exactly two lines are displayed. The percent
                ' plot types switch it off again further down, whatever this sets.
                If NumPlotLinesDisplayed = 2 Then .PlotLine.Active = 1 Else .PlotLine.Active = 0
                .PlotLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 1, 1, Color.Red)
                .PlotLine.LineAddEnds.Initialize(0)
                .PlotLineShade.Active = _YesNo.No
                .PlotLineShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Red, 80)
                .CLLine.Active = 0
                .CLLine.Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, 2, 0, 0, 2, 1, Color.Red)
                .CLLine.LineAddEnds.Initialize(0)
                .CLShade.Active = _YesNo.No
                .CLShade.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.Red, 80)
            End With

            ' The Y and X reference-value lines start inactive with black lines. Their labels
            ' start active with 101 empty text slots each.
            With YRefValsLine
                .Active = 0
                .Txt = 0.5
                .Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, 2, 0, 0, 2, 1, Color.Black)
                .LineAddEnds.Initialize(0)
            End With
            With YRefValsLabs
                .Active = _YesNo.Yes
                .Format.ResetDefaults(XNumFormat)
                ' ReDim with an upper bound of 100 gives 101 elements (0 to 100), and the loop
                ' clears and lays out every one of them.
                .NumRefVals = 100
                ReDim .RefVals(.NumRefVals)
                For G As Integer = 0 To .NumRefVals
                    .RefVals(G).RefValTxt.SetText(1, "")
                    .RefVals(G).RefValTxt.ResetLayout(1)
                Next G
            End With
            With XRefValsLine
                .Active = 0
                .Txt = ""
                .Line.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, 2, 0, 0, 2, 1, Color.Black)
                .LineAddEnds.Initialize(0)
            End With
            With XRefValsLabs
                .Active = _YesNo.Yes
                .Format.ResetDefaults(YNumFormat)
                .NumRefVals = 100
                ReDim .RefVals(.NumRefVals)
                For G As Integer = 0 To .NumRefVals
                    .RefVals(G).RefValTxt.SetText(1, "")
                    .RefVals(G).RefValTxt.ResetLayout(1)
                Next G
            End With
            ' Censor ticks and censor symbols take their format from the group source, and neither
            ' symbol set is shifted.
            CensorTick.Initialize(0, _ObjectFormatSource.Group, 1, 8, 2, Color.Black)
            CensorTick.FillSource = _ObjectFormatSource.Group
            CensorSymShift = 0
            CensorSymbols.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Group, 0, Color.Red, 100.0F, 0, 140, 80)

            DataSymShift = 0
            ' Data symbols are per group when there are several groups. A single group uses one
            ' multiple-sourced symbol, sized 50 when SmallDataSyms is set and 100 otherwise.
            If Has1Group = False Then
                DataSymbols.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Group, 0, Color.White, 100.0F, 0, 140, 80)
            Else
                If SmallDataSyms Then
                    DataSymbols.Initialize(0, _ObjectNumType.One, _ObjectFormatSource.Multiple, 0, Color.White, 50.0F, 0, 140, 80)
                Else
                    DataSymbols.Initialize(0, _ObjectNumType.One, _ObjectFormatSource.Multiple, 0, Color.White, 100.0F, 0, 140, 80)
                End If
            End If
            ' The single reference line is active only when HasRefLineSingle is set. Its style
            ' follows DataType: a diagonal line of width 3 for percent-reference-line data,
            ' otherwise a horizontal line of width 1 with a different LineAddEnds setting.
            If Me.HasRefLineSingle = True Then RefLineSingle.Active = 1 Else RefLineSingle.Active = 0
            RefLineSingle.Txt = ""
            If Me.DataType = DataKind.DataPercentRefLine Then
                RefLineSingle.Line.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 3, Color.Black)
                RefLineSingle.LineAddEnds.Initialize(0)
            Else
                RefLineSingle.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.Black)
                RefLineSingle.LineAddEnds.Initialize(1)
            End If

            ' Every later step addresses Axis(0) through Axis(3), so the array must reach index 3
            ' after this call.
            ChartHelpers.InitializeAxes(3, Axis)

            ' Both grid-line arrays get indices 0 and 1, which are styled further down.
            ReDim GridLine1(1), GridLine2(1)

            'Text
            Legend.Initialize()
            Labs.Reset()

            'Non-data vectors
            KMPlotHelpers.ResetPlotDimensions(PD)
            Meta.Initialize()

            ' Ex.NumGroups is 1 for a single group and 2 otherwise. It does not follow
            ' NumGroupLines.
            If Has1Group = True Then Ex.NumGroups = 1 Else Ex.NumGroups = 2

            Ex.Custom = 0
            ' -1.7E+308 in a data bound is treated as "not set" and replaced with a fixed
            ' fallback. For example, if all four bounds are unset the extent becomes X 0 to 50 and
            ' Y 0 to 10; a real YMax of 1 is kept as 1.
            Ex.YMax = If(Me.DataBounds.YMax = -1.7E+308, 10, Me.DataBounds.YMax)
            Ex.YMin = If(Me.DataBounds.YMin = -1.7E+308, 0, Me.DataBounds.YMin)
            Ex.XMax = If(Me.DataBounds.XMax = -1.7E+308, 50, Me.DataBounds.XMax)
            Ex.XMin = If(Me.DataBounds.XMin = -1.7E+308, 0, Me.DataBounds.XMin)

            ' Order becomes the identity sequence 0 to 26 (27 entries). ComputeSubOrder runs only
            ' after this fill.
            NumOrder = 26
            ReDim Order(NumOrder)
            For G As Integer = 0 To NumOrder : Order(G) = G : Next

            ComputeSubOrder()

            ' The extra-line arrays get 1001 slots each. Nothing in this method fills them.
            ReDim ExtraLines(1000)
            ReDim ExtraLineAddEnds(1000)
            ' The data height is fixed at 500. The percent plot types get a square area of 500 by
            ' 500, and every other type gets 1.5 × 500 = 750 wide.
            PD.DataHeight = 500

            Select Case PlotType
                Case PlotKind.PercentRefLine, PlotKind.PercentSymbols, PlotKind.PercentLines
                    'Make data square, with PD data dimension the larger of the two dimensions.
                    PD.DataWidth = PD.DataHeight
                Case Else
                    PD.DataWidth = 1.5 * PD.DataHeight
            End Select

            ' The background frame is styled but hidden (ShowBackgroundFrame = 0). Background and
            ' interior fills are shown in opaque white.
            With PD
                .BackgroundFrame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
                .BackgroundFrameAddEnds.Initialize(0)
                .BackgroundFill.Initialize(Color.White)
                .InteriorFill.Initialize(Color.White)
                .BackgroundTransparency = 0
                .InteriorTransparency = 0
                .ShowBackgroundFill = 1
                .ShowBackgroundFrame = 0
                .ShowInteriorFill = 1

                ' The four margins are 12 on indices 0, 2 and 3, and 30 on index 1.
                .Margin(2) = 12
                .Margin(3) = 12
                .Margin(0) = 12
                .Margin(1) = 30
            End With

            ' Title1(2) and Title2(2) are set here before the default titles are built. Title2(2)
            ' can be replaced again by the percent-reference-line and single-group branches at the
            ' end.
            Labs.Title1(2).SetTitle(1, StringTable2.GetText(531651))
            Labs.Title1(2).ResetLayout(2)
            Labs.Title2(2).SetTitle(1, StringTable2.GetText(355407))
            Labs.Title2(2).ResetLayout(2)
            ReportTitleLayout.BuildDefaultTitles(Labs)

            ' The legend is enabled only when HasLegend is set, and ActiveOnlyIfMultiGroups is
            ' also switched on. EntryOrder is the identity 0 to 3.
            If Me.HasLegend = True Then Legend.Active = 1 Else Legend.Active = 0
            Legend.ActiveOnlyIfMultiGroups = 1
            Legend.NumColumns = 0 : Legend.EntryDirection = 0
            Legend.NumEntryOrder = 3
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)
            For L As Integer = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(L) = L
            Next
            Legend.Fill.Initialize(Color.White)
            Legend.Frame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)
            Legend.FrameAddEnds.Initialize(0)
            Legend.Label.SetLabel(1, StringTable2.GetText(531665))
            Legend.Label.ResetLayout(5)
            Legend.Label2.SetLabel(0, StringTable2.GetText(24828))
            Legend.Label2.ResetLayout(5)

            ' The legend starts outside the plot at position 10, 200 by 200, with no fill or frame
            ' shown. Inside margins are 10 on every side and outer margins are 20.
            Legend.ShiftH = 0 : Legend.ShiftV = 0
            Legend.Width = 200 : Legend.Height = 200
            Legend.Inside = 0 : Legend.ShowFill = 0 : Legend.ShowFrame = 0
            Legend.ShowGroups = 1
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

            Legend.SpacingAfter = 0 : Legend.SpacingBefore = 5
            Legend.Order = 0 : Legend.Position = 10 : Legend.Inside = 0 : Legend.Transparency = 0

            'Group label stuff
            Legend.GLabColorSource = 0
            ' GroupOrder is filled from index 1, so for two groups it reads {0, 1, 2} and index 0
            ' stays 0. GLab, by contrast, has one entry per index from 0 to NumGroupLines, and
            ' every entry gets group-label styling.
            ReDim Legend.GroupOrder(Me.NumGroupLines)
            For G As Integer = 1 To Me.NumGroupLines : Legend.GroupOrder(G) = G : Next
            Legend.NumGLab = Me.NumGroupLines
            ReDim Legend.GLab(Legend.NumGLab)
            For G As Integer = 0 To Legend.NumGLab : ChartHelpers.ApplyLegendGroupStyle(1, G, Legend.GLab(G)) : Next
            Legend.GLabUseActualSymSize = 1
            Legend.GLabWidthSource = 0
            Legend.VertSpacingType = 1

            Legend.GLabLineDisplayType = 0
            LegendLineSymSource = LegendSymbolSource.Line

            'T labs.
            Legend.TLabColorSource = 0
            Legend.TLabWidthSource = 0
            Legend.NumTLab = 3
            ReDim Legend.TLab(Legend.NumTLab)
            For G As Integer = 0 To Legend.NumTLab : ChartHelpers.ApplyLegendGroupStyle(2, G, Legend.TLab(G)) : Next

            Legend.VLabColorSource = 0
            Legend.VLabWidthSource = 0
            Legend.NumVLab = 1
            ReDim Legend.VLab(Legend.NumVLab)
            For G As Integer = 0 To Legend.NumVLab : ChartHelpers.ApplyLegendGroupStyle(3, G, Legend.VLab(G)) : Next

            Legend.SLabColorSource = 0
            Legend.SLabUseActualSymSize = 1
            Legend.SLabDisplayAsSquares = 0
            Legend.NumSLab = 1
            ReDim Legend.SLab(Legend.NumSLab)
            For G As Integer = 0 To Legend.NumSLab : ChartHelpers.ApplyLegendGroupStyle(4, G, Legend.SLab(G)) : Next

            ' T labels 1 and 3 share one text and label 2 gets another. The percent-reference-line
            ' branch overwrites labels 1 and 2.
            Legend.TLab(1).TxT.Text = StringTable2.GetText(13252)
            Legend.TLab(2).TxT.Text = StringTable2.GetText(535151)
            Legend.TLab(3).TxT.Text = StringTable2.GetText(13252)

            ' Line is sized 0 to 1, but only Line(1) is initialized because the loop starts at 1.
            NumLines = 1
            ReDim Line(NumLines)
            For C As Integer = 1 To NumLines
                Line(C).Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
            Next
            ExtraSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.Multiple, 1, Color.Red, 100.0F, 0, 140, 80)

            ' Both grid-line sets start inactive. Index 1 is a dark-blue horizontal line and index
            ' 0 a dark-red vertical one.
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

            ' All four Meta extend values start at 0, and each one is marked active.
            Meta.iExtend(0) = 0 : Meta.iExtend(1) = 0
            Meta.iExtendActive(0) = 1 : Meta.iExtendActive(1) = 1
            Meta.iExtend(2) = 0 : Meta.iExtend(3) = 0
            Meta.iExtendActive(2) = 1 : Meta.iExtendActive(3) = 1

            ' Axes 0 and 3 start with a visible axis line and a first TickMajor argument of 1.
            ' Axes 1 and 2 start with the line hidden and that argument at 0. All four use scale 1
            ' and the same log settings.
            With Axis(0)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1 : .LogBaseId = 8 : .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 1

            End With
            With Axis(1)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(0, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1 : .LogBaseId = 8 : .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 0

            End With
            With Axis(2)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(0, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1 : .LogBaseId = 8 : .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 0

            End With
            With Axis(3)
                .Active = 1
                .CrossesAxis = ""
                .TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(0, 1, 3, 0, Color.Black)
                .Scale = 1 : .LogBaseId = 8 : .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = 1

            End With

            ' Axes 0 and 1 share one label text, and axes 2 and 3 share another. Axes 0 and 3 get
            ' 1 as the first SetTitle argument, and axes 1 and 2 get 0.
            Axis(0).Label.SetTitle(1, StringTable2.GetText(339243))
            Axis(0).Label.ResetLayout(6)
            Axis(1).Label.SetTitle(0, StringTable2.GetText(339243))
            Axis(1).Label.ResetLayout(7)
            Axis(2).Label.SetTitle(0, StringTable2.GetText(531658))
            Axis(2).Label.ResetLayout(9)
            Axis(3).Label.SetTitle(1, StringTable2.GetText(531658))
            Axis(3).Label.ResetLayout(9)

            ' Axis(0).Ref gets five major and five minor divisions, a major unit of 10 and
            ' YNumFormat. NumRefs = 0 still leaves one-element RefValue and RefLab arrays, and
            ' slot 0 of each is set explicitly.
            With Axis(0).Ref
                .Active = 1
                .MajorType = 0
                .MajorCountIn = 5
                .MajorUnitIn = 10
                .MajorUnitType = 1
                .MajorList = ""
                .MinorType = 0
                .MinorCountIn = 5
                .MinorList = ""
                .ExtendMinorTicks = 1
                .MinHold = "" : .MaxHold = "" : .MaxLineStr = "" : .MaxRefPtStr = "" : .MinLineStr = "" : .MinRefPtStr = ""
                .Label.SetLabel(1, "")
                .Label.ResetLayout(4)
                .Format.ResetDefaults(YNumFormat)
                .Characters = 8
                .NumRefs = 0
                ReDim .RefValue(.NumRefs)
                ReDim .RefLab(.NumRefs)
                .RefValue(0) = 0.0
                .RefLab(0) = ""
            End With
            With Axis(1)
                ' Axis(1).Ref is taken from Axis(0).Ref, so Axis(0).Ref must be complete before
                ' this point. The copy then gets its label alignment reset and is switched off
                ' together with its label.
                .Ref = Axis(0).Ref.Clone
                .Ref.Label.HortAlign(0) = 0
                .Ref.Label.HortAlign(1) = 0
                .Ref.Active = 0 : .Ref.Label.Active = 0
            End With

            ' Axis(3).Ref mirrors Axis(0).Ref but uses XNumFormat and label layout 12. Axis(2).Ref
            ' is taken from it next and then deactivated.
            With Axis(3).Ref
                .Active = 1
                .MajorType = 0
                .MajorCountIn = 5
                .MajorUnitIn = 10
                .MajorUnitType = 1
                .MinorType = 0
                .MinorCountIn = 5
                .MinorList = ""
                .ExtendMinorTicks = 1
                .MinHold = "" : .MaxHold = "" : .MaxLineStr = "" : .MaxRefPtStr = "" : .MinLineStr = "" : .MinRefPtStr = ""
                .Label.SetLabel(1, "")
                .Label.ResetLayout(12)
                .Format.ResetDefaults(XNumFormat)
                .Characters = 8
                .NumRefs = 0
                ReDim .RefValue(.NumRefs)
                ReDim .RefLab(.NumRefs)
                .RefValue(0) = 0.0
                .RefLab(0) = ""
            End With
            With Axis(2)
                .Ref = Axis(3).Ref.Clone
                .Ref.Active = 0 : .Ref.Label.Active = 0
            End With

            ' Grids on axes 0 and 1 are initialized with 0 and those on axes 2 and 3 with 1. Every
            ' major grid starts inactive, and only the percent-lines branch turns some back on.
            Axis(0).GridMajor.Initialize(0)
            Axis(0).GridMinor.Initialize(0)
            Axis(1).GridMajor.Initialize(0)
            Axis(1).GridMinor.Initialize(0)
            Axis(2).GridMajor.Initialize(1)
            Axis(2).GridMinor.Initialize(1)
            Axis(3).GridMajor.Initialize(1)
            Axis(3).GridMinor.Initialize(1)
            Axis(0).GridMajor.Active = 0
            Axis(1).GridMajor.Active = 0
            Axis(2).GridMajor.Active = 0
            Axis(3).GridMajor.Active = 0

            ' For the percent types, the second plot line is always turned off and the legend
            ' symbol source becomes Sym. Percent reference line and percent symbols show all four
            ' axis lines with the first tick argument set to 1. Percent lines shows all four axis
            ' lines, sets MajorType 2 on every Ref, and enables the major grid on axes 0 and 3.
            Select Case PlotType
                Case PlotKind.PercentRefLine, PlotKind.PercentSymbols
                    PlotLines(2).PlotLine.Active = 0

                    Axis(0).TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                    Axis(0).TickMinor.Initialize(1, 1, 3, 0, Color.Black)
                    Axis(0).Line.Active = 1

                    Axis(3).TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                    Axis(3).TickMinor.Initialize(1, 1, 3, 0, Color.Black)
                    Axis(3).Line.Active = 1

                    Axis(2).TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                    Axis(2).TickMinor.Initialize(1, 1, 3, 0, Color.Black)
                    Axis(2).Line.Active = 1

                    Axis(1).TickMajor.Initialize(1, 1, 6, 0, Color.Black)
                    Axis(1).TickMinor.Initialize(1, 1, 3, 0, Color.Black)
                    Axis(1).Line.Active = 1

                    ' Percent reference line also hides Title2(2) and replaces the texts of T
                    ' labels 1 and 2 with a single shared string.
                    If PlotType = PlotKind.PercentRefLine Then
                        With Labs.Title2(2)
                            .Text = ""
                            .Active = 0
                        End With
                        Legend.TLab(1).TxT.Text = StringTable2.GetText(535182)
                        Legend.TLab(2).TxT.Text = StringTable2.GetText(535182)
                    End If
                    LegendLineSymSource = LegendSymbolSource.Sym

                Case PlotKind.PercentLines
                    PlotLines(2).PlotLine.Active = 0
                    ' These changes run after Axis(1).Ref and Axis(2).Ref were copied, so each
                    ' Ref's MajorType has to be set one by one here.
                    Axis(0).Line.Active = 1 : Axis(0).GridMajor.Active = 1
                    Axis(0).Ref.MajorType = 2
                    Axis(3).Line.Active = 1 : Axis(3).GridMajor.Active = 1
                    Axis(3).Ref.MajorType = 2
                    Axis(2).Line.Active = 1
                    Axis(2).Ref.MajorType = 2
                    Axis(1).Line.Active = 1
                    Axis(1).Ref.MajorType = 2
                    LegendLineSymSource = LegendSymbolSource.Sym
            End Select

            ' Single-group overrides run last, so they replace any title values set above. The
            ' quarter-line type shows Title2(2) and Title1(3), and every other single-group type
            ' hides Title2(2).
            If Me.Has1Group Then

                If PlotType = PlotKind.SingleGroupQuarterLine Then
                    With Labs.Title2(2)
                        .Text = StringTable2.GetText(355407) : .Active = 1
                    End With
                    With Labs.Title1(3)
                        .Text = StringTable2.GetText(517446) : .Active = 1
                    End With
                Else
                    With Labs.Title2(2)
                        .Text = "" : .Active = 0
                    End With
                End If

                ' When HasDataSyms is false, ShowSymbols keeps whatever DataSymbols.Initialize
                ' set. Otherwise reference data hides the symbols and every other data kind shows
                ' them.
                If HasDataSyms = True Then
                    Select Case DataType
                        Case DataKind.DataReference
                            DataSymbols.ShowSymbols = 0
                        Case Else
                            DataSymbols.ShowSymbols = 1
                    End Select
                End If

                If HasMainCI Then PlotLines(1).CLLine.Active = 1

            End If
        End Sub

    End Structure
End Module
End Namespace
