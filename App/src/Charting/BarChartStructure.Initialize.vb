' Initialize resets a bar chart structure to the defaults for a one-factor or two-factor form,
' chosen from the form kind passed in. NumFactors is set first because most later branches read
' it: gaps, data-table size, legend label and connect-line format all depend on it. Sub-objects
' are first reset through their own Initialize or FormDefaults calls, and then selected fields are
' overwritten, so the later assignments win. The order matters in several places: the axes are
' built before Axis(0..3) are written, ConfigureBarGroup runs before BarS.BarOrDot is read, and
' two axis reference blocks are cloned from axes that are already filled.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BarChartRenderer
    Partial Public Structure BarChartStructure
        Implements ICloneable
''Code Start

        Friend Sub Initialize(ByVal formKind As _FormType)
            Dim i As Integer

            ' Formtype is stored whatever the kind, but only the two bar chart kinds set
            ' NumFactors and the legend flags.
            Formtype = formKind
            ' Any other form kind leaves NumFactors at its previous value, and every later "If
            ' NumFactors = 1 … Else" sends any value other than 1 down the two-factor path.
            Select Case formKind
                Case _FormType.BarChartFrm1
                    NumFactors = 1
                    Legend.ShowGroups = _YesNo.Yes
                    Legend.Active = _YesNo.No

                Case _FormType.BarChartFrm2
                    NumFactors = 2
                    Legend.ShowGroups = _YesNo.Yes
                    Legend.Active = _YesNo.Yes

            End Select

            ''Axes
            ChartHelpers.InitializeAxes(3, Axis)
            ' Both grid line arrays hold indices 0 and 1; index 1 is set up below as a horizontal
            ' line and index 0 as a vertical one.
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            ' These sub-objects are reset before their individual fields are assigned further
            ' down, so those assignments override whatever the resets put in place.
            Legend.Initialize()
            Labs.FormDefaults()
            PD.Initialize()
            Meta.Initialize()

            ''Data table
            Ex.Version = 0
            ' One factor gives a 4 × 1 table of groups by subgroups; two factors give 2 × 3, each
            ' with one point per group and a Y range of 0 to 100.
            If NumFactors = 1 Then
                'One factor bar chart defaults
                Ex.NumGroups = 4
                Ex.NumSubGroups = 1
            Else
                Ex.NumGroups = 2
                Ex.NumSubGroups = 3
            End If

            Ex.Custom = _YesNo.No
            Ex.NumPointsPerGroup = 1
            Ex.YMin = 0
            Ex.YMax = 100
            Dim NumPrices As Integer = StorageHelper.SelectByFactorCount(NumFactors, 0, 2)

            ''Bar Structure
            ConfigureBarGroup(PlotType, NumFactors, BarS)
            ' ShowBarChart is forced to No after ConfigureBarGroup, so it holds regardless of what
            ' that call set.
            BarS.ShowBarChart = _YesNo.No
            ' One factor separates groups by 40 with no subgroup gap; two factors use 20 for both
            ' gaps.
            If NumFactors = 1 Then
                GapGroup = 40
                GapSubgroup = 0
            Else
                GapGroup = 20
                GapSubgroup = 20
            End If

            ' NumOrder is the upper index, not the count, so Order holds 19 entries, 0 to 18, each
            ' set to its own index as an identity ordering.
            NumOrder = 18
            ReDim Order(NumOrder)
            Order(0) = 0
            Order(1) = 1
            Order(2) = 2
            Order(3) = 3
            Order(4) = 4
            Order(5) = 5
            Order(6) = 6
            Order(7) = 7
            Order(8) = 8
            Order(9) = 9
            Order(10) = 10
            Order(11) = 11
            Order(12) = 12
            Order(13) = 13
            Order(14) = 14
            Order(15) = 15
            Order(16) = 16
            Order(17) = 17
            Order(18) = 18
            ''Extra lines
            ReDim ExtraLines(1000)
            ' ExtraLineAddEnds is sized to match ExtraLines, giving 1001 slots each (indices 0 to
            ' 1000).
            ReDim ExtraLineAddEnds(1000)
            ''Plot Frame
            PD.Orientation = 0
            PD.DataWidth = 500
            PD.DataHeight = 500
            PD.BackgroundFrame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 4, System.Drawing.Color.Black)
            PD.BackgroundFrameAddEnds.Initialize(0)
            PD.BackgroundFill.Initialize(System.Drawing.Color.White)
            PD.InteriorFill.Initialize(System.Drawing.Color.White)
            PD.BackgroundTransparency = 0
            PD.InteriorTransparency = 0
            PD.ShowBackgroundFill = _YesNo.Yes
            PD.ShowBackgroundFrame = _YesNo.No
            PD.ShowInteriorFill = _YesNo.Yes
            ''Defaults for connect lines
            LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectBetweenMeans)
            LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectWithinMeans)
            ' With two factors, the between-means connector takes its format from the group
            ' instead of keeping the default set just above.
            If NumFactors = 2 Then
                BarS.ConnectBetweenMeans.Line.FormatSource = _ObjectFormatSource.Group
            End If
            ' NumSyms must be read here, before the legend's GroupOrder and GLab arrays are sized
            ' from it further down.
            NumSyms = ReportSettings.NumSymbolGroups
            Dim iInit As Integer
            If NumFactors = 1 Then
                iInit = 70
            Else
                iInit = 50
            End If
            ExtraSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.Multiple, 1, Color.Red, 100, 0, 140, 80)
            ' All four plot margins are 12 except index 1, which is 30.
            PD.Margin(2) = 12
            PD.Margin(3) = 12
            PD.Margin(0) = 12
            PD.Margin(1) = 30
            DataLabelFormat.ResetDefaults(0)
            DataLabelFormatPct.ResetDefaults(2)
            DataLabelPosition = 0
            DataLabel.FormDefaults(0, "")
            DataLabel.ResetLayout(14)
            DataLabelPct.FormDefaults(0, "")
            DataLabelPct.ResetLayout(14)

            ' The axis titles name factor 2 in Title1 and factor 1 in Title2; BuildDefaultTitles
            ' runs after them so it sees these texts in Labs.
            Labs.Title1(2).InitText(1, "Group Factor 2")
            Labs.Title1(2).ResetLayout(13)
            Labs.Title2(2).InitText(1, "Group Factor 1")
            Labs.Title2(2).ResetLayout(2)
            ReportTitleLayout.BuildDefaultTitles(Labs)
            ''Legend
            Legend.ActiveOnlyIfMultiGroups = _YesNo.Yes
            Legend.NumColumns = 0
            Legend.EntryDirection = 0
            ' With NumEntryOrder 2, EntryOrder holds indices 0 to 2, each filled with its own
            ' index.
            Legend.NumEntryOrder = 2
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)
            For i = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(i) = i
            Next i
            Legend.Fill.Initialize(Color.White)
            Legend.Frame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, System.Drawing.Color.Black)
            Legend.FrameAddEnds.Initialize(0)
            ' The legend label text is picked between the two strings according to the factor
            ' count, using the same helper that chose NumPrices above.
            Dim tStr As String = StorageHelper.SelectByFactorCount(NumFactors, "Group Factor 1", "Group Factor 2")
            Legend.Label.InitLabel(1, tStr)
            Legend.Label.ResetLayout(5)
            Legend.Label2.InitLabel(0, "Symbol Factor1")
            Legend.Label2.ResetLayout(5)
            Legend.ShiftH = 0
            Legend.ShiftV = 0
            Legend.Width = 200
            Legend.Height = 200
            Legend.Inside = _YesNo.No
            Legend.ShowFill = _YesNo.No
            Legend.ShowFrame = _YesNo.No
            Legend.MarginInsideBetweenColumns = 10
            Legend.MarginInsideBetweenSymText = 7
            ' All four inner legend margins are 10 and all four outer margins are 20.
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
            Legend.Position = _BarLegendPosition.TopRight
            Legend.Inside = _YesNo.No
            Legend.Transparency = 0
            Legend.GLabColorSource = _LegendLabsColorSource.SameAsData
            ' GroupOrder spans 0 to NumSyms but the loop starts at 1, so index 0 keeps its default
            ' of 0; with NumSyms = 3 the result is {0, 1, 2, 3}.
            ReDim Legend.GroupOrder(NumSyms)
            For i = 1 To NumSyms
                Legend.GroupOrder(i) = i
            Next i
            ' GLab has NumSyms + 1 entries, each styled by ApplyLegendGroupStyle with kind 1;
            ' kinds 2, 3 and 4 style the TLab, VLab and SLab arrays below.
            Legend.NumGLab = NumSyms
            ReDim Legend.GLab(Legend.NumGLab)
            For i = 0 To Legend.NumGLab
                ChartHelpers.ApplyLegendGroupStyle(1, i, Legend.GLab(i))
            Next i
            Legend.GLabUseActualSymSize = _YesNo.Yes
            Legend.VertSpacingType = _LegendSpacingType.User
            ' BarS.BarOrDot was set by ConfigureBarGroup earlier, so this choice depends on that
            ' call running first; bars use display type 1 and dots use 0.
            If BarS.BarOrDot = _BarOrDot.Bar Then
                Legend.GLabSymDisplayType = 1
            Else
                Legend.GLabSymDisplayType = 0
            End If
            ''Titles
            Legend.NumTLab = 0
            ' A count of 0 still allocates one title entry at index 0, and that entry is styled.
            ReDim Legend.TLab(Legend.NumTLab)
            For i = 0 To Legend.NumTLab
                ChartHelpers.ApplyLegendGroupStyle(2, i, Legend.TLab(i))
            Next i
            Legend.VLabColorSource = _LegendLabsColorSource.SameAsData
            Legend.VLabWidthSource = _LegendLabsWidthSource.SameAsData
            ' A count of 1 gives two value-label entries, indices 0 and 1, and the same holds for
            ' SLab below.
            Legend.NumVLab = 1
            ReDim Legend.VLab(Legend.NumVLab)
            For i = 0 To Legend.NumVLab
                ChartHelpers.ApplyLegendGroupStyle(3, i, Legend.VLab(i))
            Next i
            Legend.SLabColorSource = _LegendLabsColorSource.SameAsData
            Legend.SLabUseActualSymSize = _YesNo.Yes
            Legend.SLabDisplayAsSquares = _YesNo.No
            Legend.NumSLab = 1
            ReDim Legend.SLab(Legend.NumSLab)
            For i = 0 To Legend.NumSLab
                ChartHelpers.ApplyLegendGroupStyle(4, i, Legend.SLab(i))
            Next i
            ''Active Lines
            NumLines = 1
            ' The loop starts at 1, so only Line(1) is initialised here and Line(0) keeps the
            ' element type's default value.
            ReDim Line(NumLines)
            For i = 1 To NumLines
                Line(i).Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
            Next i
            ' PlotType is read here, not set, so it must already hold the plot kind before
            ' Initialize is called; ExtendedBar turns on both the extend line and
            ' CustomExtendLine.
            If (PlotType = PlotKind.ExtendedBar) Then
                BarExtendLine.Active = _YesNo.Yes
            Else
                BarExtendLine.Active = _YesNo.No
            End If
            BarExtendLine.Txt = "Custom Extend line name"
            BarExtendLine.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.Black)
            BarExtendLine.LineAddEnds.Initialize(1)
            If (PlotType = PlotKind.ExtendedBar) Then
                CustomExtendLine = _YesNo.Yes
            Else
                CustomExtendLine = _YesNo.No
            End If
            ' The cumulative line is configured but left inactive.
            CumLine.Active = _YesNo.No
            CumLine.Txt = "Cumulate Percent Label"
            CumLine.Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
            CumLine.LineAddEnds.Initialize(1)
            ' Both horizontal grid lines (index 1) are dark blue and both vertical ones (index 0)
            ' are dark red; all four start inactive.
            With GridLine1(1)
                .Active = _YesNo.No
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine2(1)
                .Active = _YesNo.No
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine1(0)
                .Active = _YesNo.No
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Initialize(1)
            End With

            With GridLine2(0)
                .Active = _YesNo.No
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Initialize(1)
            End With


            ' All four IExtend slots, indices 0 to 3, start at 0 with their active flag set to
            ' Yes.
            Meta.IExtend(0) = 0
            Meta.IExtend(1) = 0
            Meta.IExtendActive(0) = _YesNo.Yes
            Meta.IExtendActive(1) = _YesNo.Yes
            Meta.IExtend(2) = 0
            Meta.IExtend(3) = 0
            Meta.IExtendActive(2) = _YesNo.Yes
            Meta.IExtendActive(3) = _YesNo.Yes
            ' Axes 0 and 3 are active with major ticks and visible lines, while axes 1 and 2 are
            ' switched off; Scale is 1 on axes 0 and 1 and 0 on axes 2 and 3.
            With Axis(0)
                .Active = _YesNo.Yes
                .CrossesAxis = ""
                .TickMajor.Initialize(_YesNo.Yes, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(_YesNo.No, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = _YesNo.Yes
            End With
            With Axis(1)
                .Active = _YesNo.No
                .CrossesAxis = ""
                .TickMajor.Initialize(_YesNo.No, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(_YesNo.No, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = _YesNo.No
            End With
            With Axis(2)
                .Active = _YesNo.No
                .CrossesAxis = ""
                .TickMajor.Initialize(_YesNo.No, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(_YesNo.No, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = _YesNo.No
            End With
            With Axis(3)
                .Active = _YesNo.Yes
                .CrossesAxis = ""
                .TickMajor.Initialize(_YesNo.Yes, 1, 6, 0, Color.Black)
                .TickMinor.Initialize(_YesNo.No, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Initialize(1)
                .Line.Active = _YesNo.Yes
            End With
            ' The orientation layout is applied after the plot orientation and the axis lines are
            ' set, and before the axis label texts and layouts are written.
            ApplyLayoutByOrientation()
            Axis(0).Label.InitText(1, "Dependent Variable")
            Axis(0).Label.ResetLayout(8)
            ' Each axis label receives two ResetLayout codes, and their order differs from axis to
            ' axis, so keep the sequence shown when editing.
            Axis(0).Label.ResetLayout(6)
            Axis(1).Label.InitText(0, "Dependent Variable")
            Axis(1).Label.ResetLayout(8)
            Axis(1).Label.ResetLayout(7)
            Axis(2).Label.InitText(0, "Group Factor 1")
            Axis(2).Label.ResetLayout(7)
            Axis(2).Label.ResetLayout(8)
            Axis(3).Label.InitText(1, "Group Factor 1")
            Axis(3).Label.ResetLayout(6)
            Axis(3).Label.ResetLayout(8)
            ' Axis 0's reference grid is automatic, with a major count of 5 and a unit of 10 per
            ' vertical; NumRefs 0 still leaves one reference slot, set to 0 with an empty label.
            With Axis(0)
                With .Ref
                    .Active = _YesNo.Yes
                    .MajorType = _GridType.Auto
                    .MajorList = ""
                    .MajorCountIn = 5
                    .MajorUnitIn = 10
                    .MajorUnitType = _AxisRefUnitType.PerVert
                    .MajorList = ""
                    .MinorType = _GridType.Auto
                    .MinorCountIn = 1
                    .MinorList = ""
                    .ExtendMinorTicks = _YesNo.Yes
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
                    .RefValue(0) = 0
                    .RefLab(0) = ""
                End With
            End With

            ' Axis(1).Ref is derived from the finished Axis(0).Ref, so this must follow the block
            ' above; the clone is then given its own alignment and switched off together with its
            ' label.
            Axis(1).Ref = Axis(0).Ref.Clone
            Axis(1).Ref.Label.HortAlign(0) = 0
            Axis(1).Ref.Label.HortAlign(1) = 1

            Axis(1).Ref.Active = _YesNo.No
            Axis(1).Ref.Label.Active = _YesNo.No
            ' This block matches Axis(0)'s reference settings except that minor grid marks are
            ' None and the label layout codes are applied in the order 4 then 3.
            With Axis(3)
                With .Ref
                    .Active = _YesNo.Yes
                    .MajorType = _GridType.Auto
                    .MajorList = ""
                    .MajorCountIn = 5
                    .MajorUnitIn = 10
                    .MajorUnitType = _AxisRefUnitType.PerVert
                    .MinorType = _GridType.None
                    .MinorCountIn = 1
                    .MinorList = ""
                    .ExtendMinorTicks = _YesNo.Yes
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
                    .RefValue(0) = 0
                    .RefLab(0) = ""
                End With
            End With


            ' Axis(2).Ref is cloned from the completed Axis(3).Ref and then made inactive, with
            ' its label hidden and its alignment set.
            Axis(2).Ref = Axis(3).Ref.Clone
            With Axis(2)
                With .Ref
                    .Active = _YesNo.No
                    .Label.Active = _YesNo.No
                    .Label.HortAlign(0) = 0
                    .Label.HortAlign(1) = 1
                End With
            End With
            ' Major and minor grids start off on axes 0 and 1 and on for axes 2 and 3.
            With Axis(0)
                .GridMajor.Initialize(_YesNo.No)
                .GridMinor.Initialize(_YesNo.No)
            End With
            With Axis(1)
                .GridMajor.Initialize(_YesNo.No)
                .GridMinor.Initialize(_YesNo.No)
            End With
            With Axis(2)
                .GridMajor.Initialize(_YesNo.Yes)
                .GridMinor.Initialize(_YesNo.Yes)
            End With
            With Axis(3)
                .GridMajor.Initialize(_YesNo.Yes)
                .GridMinor.Initialize(_YesNo.Yes)
            End With

        End Sub
''Code End
    End Structure

End Module
End Namespace
