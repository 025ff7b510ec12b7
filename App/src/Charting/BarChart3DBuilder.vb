' Builds 3D bar and dot charts from grouped row data. A settings structure holds every chart
' option, creates defaults for each form type, and round-trips through a delimited string.
' OpenChartEditor numbers the graph, lets the user edit the settings string in a dialog, then
' calls ExportChartImage, which loads the settings, runs ApplyChartSettings and saves a PNG.
' ApplyChartSettings derives axis ranges, the bar fill direction and the bar reference value from
' the rows, then hands off to BuildChartElements to create axes, walls, strips, series and legend.
' RedrawChart runs the same pipeline on clones for an on-screen control, retrying after failures.
Option Strict Off
Option Explicit On

Imports BRAVATRO.Enums
Imports Charting.ChartStructures
Imports Charting.BoxPlotModule

Namespace Charting

    Friend Module BarChart3DBuilder

        ''' <summary>
        ''' Value type holding all options for one 3D bar or dot chart. Its array fields are
        ''' references, so a plain assignment of the structure shares Axis, Wall, FillStrip and the
        ''' extension-line arrays with the source; Clone gives independent arrays.
        ''' </summary>
        <Serializable()> _
        Public Structure BarChart3DStructure
            Implements ICloneable
            ''' <summary>
            ''' Written first by ToSerializedString and read back first by LoadFromString.
            ''' </summary>
            Dim Version As Integer
            ''' <summary>
            ''' Five axes, indices 0 to 4. They are serialized in the order 0, 1, 3, 2, 4.
            ''' BuildChartElements maps 0 to the primary Y axis, 1 to primary X, 2 to secondary Y, 3
            ''' to secondary X and 4 to depth.
            ''' </summary>
            Dim Axis() As AxisParmsType
            Dim ReferenceValueFrame As Line1Type
            Dim UseCustomReferenceValue As _YesNo
            Dim ReferenceValueFill As FillStructure
            Dim ShowReferenceValueFill As _YesNo
            Dim ReferenceValueFillTransparency As Integer
            Dim BarS As BarStructure
            Dim DataLabel As TextLineStructure
            Dim DataLabelPosition As Integer
            Dim DataLabelOverrideColor As Integer
            Dim FrameDataLabels As Integer
            ''' <summary>
            ''' ApplyFormType gives it group and subgroup counts and a Y range of 0 to 100; a
            ''' nonzero Custom flag stops ApplyChartSettings from rescaling Y values.
            ''' </summary>
            Dim Ex As DataLimitsType
            Dim Formtype As _FormType
            Dim WidthPercent As Integer
            Dim DepthPercent As Integer
            Dim Labs As TitlesStructure
            Dim Legend As LegendType
            ''' <summary>
            ''' ApplyFormType sets it to 1 or 2. It chooses between grouping by Grp1 alone or by
            ''' Grp1 and Grp2, and it decides whether the depth axis is used, which series builder
            ''' runs and which group names feed the legend.
            ''' </summary>
            Dim NumFactors As Integer
            Dim NumSyms As Integer
            Dim PD As PlotDataType
            ''' <summary>
            ''' Built through SetupExtensionLines from ReferenceValueFrame during ApplyChartSettings
            ''' and not part of the serialized string; ApplyChartSettings and ExtendToReferenceLine
            ''' read entry 1's Value.
            ''' </summary>
            Dim NumExtensionLines As Integer
            Dim ExtensionLines() As ExtraLineStructure
            Dim ExtensionLineAddEnds() As LineAddEndsType
            ''' <summary>
            ''' Derived in ApplyChartSettings from the Y bounds and Stack; not serialized.
            ''' </summary>
            Dim BarFillDirection As _BarFillDirection
            ''' <summary>
            ''' Not serialized. Callers set it before LoadFromString, because the fallback to
            ''' ApplyFormType uses it to shape the bars and the reference defaults.
            ''' </summary>
            Dim PlotType As BarChartRenderer.PlotKind
            ''' <summary>
            ''' Passed to AutoSizeChart and then used by ExportChartImage as the saved image size;
            ''' not serialized.
            ''' </summary>
            Dim PlotWidth As Integer
            Dim PlotHeight As Integer
            ''' <summary>
            ''' Recomputed by ApplyChartSettings each time settings are applied; not serialized.
            ''' </summary>
            Dim BarReferenceValue As Double
            ''' <summary>
            ''' Six wall entries, indices 0 to 5, serialized in the order 0, 1, 3, 2, 4, 5.
            ''' </summary>
            Dim Wall() As AxisBuilder.WallSettings
            Dim AutoHideWalls As _YesNo
            Dim LightingScheme As AxisBuilder.LightModelKind
            Dim UseCustomLightColor As _YesNo
            Dim CustomLightColor As FillStructure
            ''' <summary>
            ''' Three strip entries, applied to chart axes 2, 0 and 4 in BuildChartElements.
            ''' </summary>
            Dim FillStrip() As AxisBuilder.WallSettings
            Dim Layout3D As AxisBuilder.ProjectionSettings
            Dim BarShape As Nevron.Chart.BarShape
            Dim LineShape As Nevron.Chart.LineSegmentShape

            ''' <summary>
            ''' Returns a deep copy. Each non-Nothing array is reallocated with the source's upper
            ''' bound and filled element by element through the element's own Clone, and arrays that
            ''' are Nothing stay Nothing. Nested structures go through their Clone methods, while
            ''' numbers and enums are copied directly.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone

                Dim Result As BarChart3DStructure
                Dim UB1, I1, UB2, I2, UB3, I3 As Integer

                With Result
                    .Version = Version

                    If Not Axis Is Nothing Then
                        UB1 = Axis.GetUpperBound(0)
                        ReDim .Axis(UB1)
                        For I1 = 0 To UB1
                            .Axis(I1) = Axis(I1).Clone
                        Next
                    End If

                    .UseCustomReferenceValue = UseCustomReferenceValue

                    .ReferenceValueFrame = ReferenceValueFrame.Clone

                    .ReferenceValueFill = ReferenceValueFill.Clone

                    .ShowReferenceValueFill = ShowReferenceValueFill
                    .ReferenceValueFillTransparency = ReferenceValueFillTransparency

                    .BarS = BarS.Clone

                    .DataLabel = DataLabel.Clone
                    .DataLabelPosition = DataLabelPosition

                    .DataLabelOverrideColor = DataLabelOverrideColor

                    .FrameDataLabels = FrameDataLabels

                    .Ex = Ex.Clone
                    .Formtype = Formtype

                    .WidthPercent = WidthPercent
                    .DepthPercent = DepthPercent

                    .Labs = Labs.Clone
                    .Legend = Legend.Clone
                    .NumFactors = NumFactors
                    .NumSyms = NumSyms

                    .PD = PD.Clone

                    .NumExtensionLines = NumExtensionLines

                    If Not ExtensionLines Is Nothing Then
                        UB2 = ExtensionLines.GetUpperBound(0)
                        ReDim .ExtensionLines(UB2)
                        For I2 = 0 To UB2
                            .ExtensionLines(I2) = ExtensionLines(I2).Clone
                        Next
                    End If

                    If Not ExtensionLineAddEnds Is Nothing Then
                        UB3 = ExtensionLineAddEnds.GetUpperBound(0)
                        ReDim .ExtensionLineAddEnds(UB3)
                        For I3 = 0 To UB3
                            .ExtensionLineAddEnds(I3) = ExtensionLineAddEnds(I3).Clone
                        Next
                    End If

                    .BarFillDirection = BarFillDirection
                    .PlotType = PlotType

                    .PlotHeight = PlotHeight
                    .PlotWidth = PlotWidth

                    .BarReferenceValue = BarReferenceValue

                    If Not Wall Is Nothing Then
                        UB1 = Wall.GetUpperBound(0)
                        ReDim .Wall(UB1)
                        For I1 = 0 To UB1
                            .Wall(I1) = Wall(I1).Clone
                        Next I1
                    End If

                    .AutoHideWalls = AutoHideWalls
                    .LightingScheme = LightingScheme
                    .UseCustomLightColor = UseCustomLightColor
                    .CustomLightColor = CustomLightColor.Clone
                    If Not FillStrip Is Nothing Then
                        UB1 = FillStrip.GetUpperBound(0)
                        ReDim .FillStrip(UB1)
                        For I1 = 0 To UB1
                            .FillStrip(I1) = FillStrip(I1).Clone
                        Next I1
                    End If
                    .Layout3D = Layout3D.Clone
                    .BarShape = BarShape
                    .LineShape = LineShape
                End With
                Return Result
            End Function


            ''' <summary>
            ''' Resets every setting to the defaults for the given form type. BarChart3DFrm1 gives
            ''' one factor with the legend inactive; BarChart3DFrm2 gives two factors with an active
            ''' legend. Other form types leave NumFactors and those legend flags as they were. Many
            ''' later defaults depend on NumFactors and PlotType, so PlotType must be set before the
            ''' call.
            ''' </summary>
            Friend Sub ApplyFormType(ByVal Formtype As _FormType)

                Dim TempNumSyms As Integer
                Dim TempWidthPercent As Integer

                Me.Formtype = Formtype
                Select Case Formtype
                    Case _FormType.BarChart3DFrm1
                        Me.NumFactors = 1
                        Me.Legend.ShowGroups = 1
                        Me.Legend.Active = 0
                    Case _FormType.BarChart3DFrm2
                        Me.NumFactors = 2
                        Me.Legend.ShowGroups = 1
                        Me.Legend.Active = 1
                End Select
                ' The reset must come first, because the code below writes Axis(0) to Axis(4),
                ' Wall(0) to Wall(5) and FillStrip(0) to FillStrip(2). LoadFromString uses the
                ' same reset sequence.
                ChartHelpers.InitializeAxes(4, Axis)
                Legend.Reset()
                Labs.Clear()
                PD.Initialize()
                ReDim Wall(5)
                ReDim FillStrip(2)
                Ex.Version = 0
                ' Default data layout: one factor gives 4 groups of 1 subgroup, and two factors
                ' give 3 groups of 4 subgroups.
                If NumFactors = 1 Then
                    Ex.NumGroups = 4
                    Ex.NumSubGroups = 1
                Else
                    Ex.NumGroups = 3
                    Ex.NumSubGroups = 4
                End If
                Ex.Custom = 0
                Ex.NumPointsPerGroup = 1
                Ex.YMin = 0
                Ex.YMax = 100
                TempNumSyms = StorageHelper.SelectByFactorCount(NumFactors, 0, 2)
                With BarS
                    ' MakeBar must run before BarS.BarOrDot is read for the legend symbol type and
                    ' for the 3D layout defaults further down.
                    MakeBar(PlotType, NumFactors, BarS)
                    BarS.ShowBarChart = 0

                    If NumFactors = 1 Then
                        WidthPercent = 70
                        DepthPercent = 50
                    Else
                        WidthPercent = 70
                        DepthPercent = 70
                    End If
                End With

                PD.Orientation = 0

                PD.DataWidth = 500
                PD.DataHeight = 500
                PD.BackgroundFrame.Make(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
                PD.BackgroundFrameAddEnds.Make(0)
                PD.BackgroundFill.Make(Color.White)
                PD.InteriorFill.Make(Color.White)
                PD.BackgroundTransparency = 0
                PD.InteriorTransparency = 0
                PD.ShowBackgroundFill = 1
                PD.ShowBackgroundFrame = 0
                PD.ShowInteriorFill = 1
                ' Set after MakeBar, so it overrides the 0 that MakeBar gives ExtendedBar plots.
                BarS.ShowConnectBetweenMeans = 1

                LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectBetweenMeans)
                LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, BarS.ConnectWithinMeans)
                ' With two factors, the line between means takes its format from the group.
                If NumFactors = 2 Then
                    BarS.ConnectBetweenMeans.Line.FormatSource = _ObjectFormatSource.Group
                End If
                NumSyms = ReportSettings.NumPlotSyms
                If NumFactors = 1 Then
                    TempWidthPercent = 70
                Else
                    TempWidthPercent = 50
                End If
                PD.Margin(3) = 10
                PD.Margin(2) = 10
                PD.Margin(0) = 10
                PD.Margin(1) = 10

                DataLabel.Active = 0
                DataLabelPosition = 0
                DataLabel.SetText(0, "")
                DataLabel.ResetLayout(14)
                DataLabelOverrideColor = 0
                FrameDataLabels = 0
                Labs.Title1(3).SetTitle(1, StringTable2.GetText(531651))
                Labs.Title1(3).SetJustifiedLayout(AxisBuilder.LabelPosition.XTitle, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                Labs.Title2(3).SetTitle(0, StringTable2.GetText(355407))
                Labs.Title2(3).SetJustifiedLayout(AxisBuilder.LabelPosition.XTitle, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                ReportTitleLayout.BuildAlternateTitles(Labs)
                Legend.ActiveOnlyIfMultiGroups = 1
                Legend.NumColumns = 0
                Legend.EntryDirection = 0
                ' Entry order becomes the identity 0, 1, 2 across slots 0 to NumEntryOrder.
                Legend.NumEntryOrder = 2
                ReDim Legend.EntryOrder(Legend.NumEntryOrder)
                Dim I As Integer
                For I = 0 To Legend.NumEntryOrder
                    Legend.EntryOrder(I) = I
                Next I
                Legend.Fill.Make(Color.White)
                Legend.Frame.Make(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)
                Legend.FrameAddEnds.Make(0)
                Dim TempStr As String = _
                StorageHelper.SelectByFactorCount(NumFactors, StringTable2.GetText(531658), StringTable2.GetText(531665))
                Legend.Label.SetLabel(1, TempStr)


                Legend.Label.SetJustifiedLayout(AxisBuilder.LabelPosition.Legend, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                Legend.Label2.SetLabel(0, "")
                Legend.Label2.SetJustifiedLayout(AxisBuilder.LabelPosition.Legend, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)

                Legend.ShiftH = 0
                Legend.ShiftV = 0
                Legend.Width = 200
                Legend.Height = 200
                Legend.Inside = 0
                Legend.ShowFill = 0
                Legend.ShowFrame = 0
                Legend.MarginInsideBetweenColumns = 0
                Legend.MarginInsideBetweenSymText = 5
                Legend.MarginInside(0) = 5
                Legend.MarginInside(1) = 5
                Legend.MarginInside(2) = 5
                Legend.MarginInside(3) = 5
                Legend.Margin(0) = 10
                Legend.Margin(1) = 10
                Legend.Margin(2) = 10
                Legend.Margin(3) = 10
                Legend.SpacingAfter = 0
                Legend.SpacingBefore = 5
                Legend.Order = 0
                Legend.Position = 10
                Legend.Inside = 0
                Legend.Transparency = 0
                Legend.GLabColorSource = 0
                ' GroupOrder maps slots 1 to NumSyms onto themselves. GLab gets NumSyms + 1
                ' entries, 0 to NumSyms, each given the default group style. NumSyms came from
                ' ReportSettings.NumPlotSyms above.
                ReDim Legend.GroupOrder(NumSyms)
                For I = 1 To NumSyms
                    Legend.GroupOrder(I) = I
                Next
                Legend.NumGLab = NumSyms
                ReDim Legend.GLab(Legend.NumGLab)
                For I = 0 To Legend.NumGLab
                    ChartHelpers.ApplyLegendGroupStyle(1, I, Legend.GLab(I))
                Next
                Legend.GLabUseActualSymSize = 1
                Legend.VertSpacingType = 1
                ' 1 for bar plots and 0 for dot plots, taken from the BarOrDot value that MakeBar
                ' chose.
                Legend.GLabSymDisplayType = If(BarS.BarOrDot = _BarOrDot.Bar, 1, 0)
                ' NumTLab 0 still allocates one entry, index 0, because ReDim takes an upper
                ' bound. VLab and SLab below get entries 0 and 1.
                Legend.NumTLab = 0
                ReDim Legend.TLab(Legend.NumTLab)
                For I = 0 To Legend.NumTLab
                    ChartHelpers.ApplyLegendGroupStyle(2, I, Legend.TLab(I))
                Next
                Legend.VLabColorSource = 0
                Legend.VLabWidthSource = 0
                Legend.NumVLab = 1
                ReDim Legend.VLab(Legend.NumVLab)
                For I = 0 To Legend.NumVLab
                    ChartHelpers.ApplyLegendGroupStyle(3, I, Legend.VLab(I))
                Next
                Legend.SLabColorSource = 0
                Legend.SLabUseActualSymSize = 1
                Legend.SLabDisplayAsSquares = 0
                Legend.NumSLab = 1
                ReDim Legend.SLab(Legend.NumSLab)
                For I = 0 To Legend.NumSLab
                    ChartHelpers.ApplyLegendGroupStyle(4, I, Legend.SLab(I))
                Next
                ' Only ExtendedBar plots start with a custom reference value. The reference frame
                ' starts inactive for every plot kind and carries the default reference text from
                ' the string table.
                If PlotType = BarChartRenderer.PlotKind.ExtendedBar Then
                    UseCustomReferenceValue = _YesNo.Yes
                Else
                    UseCustomReferenceValue = _YesNo.No
                End If
                If PlotType = BarChartRenderer.PlotKind.ExtendedBar Then
                    ReferenceValueFrame.Active = 0
                Else
                    ReferenceValueFrame.Active = 0
                End If
                ReferenceValueFrame.Txt = StringTable2.GetText(5584)
                ReferenceValueFrame.Line.Make(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.Black)
                ReferenceValueFrame.LineAddEnds.Make(1)
                ReferenceValueFill.Make(Color.Black)
                ShowReferenceValueFill = _YesNo.No
                ReferenceValueFillTransparency = 50

                ' Axes 0, 2 and 4 start active, with major ticks and visible lines; axes 1 and 3
                ' start inactive. Axes 0 and 1 get Scale 1, and axes 2, 3 and 4 get Scale 0.
                With Axis(0)
                    .Active = 1
                    .CrossesAxis = StringTable2.GetText(531672)
                    .TickMajor.Make(1, 1, 3, 2, Color.Black)
                    .TickMinor.Make(0, 1, 2, 2, Color.Black)
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
                    .Line.MakeLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                    .LineAddEnds.Make(1)

                    .Line.Active = 1
                End With
                With Axis(1)
                    .Active = 0
                    .CrossesAxis = StringTable2.GetText(531703)
                    .TickMajor.Make(0, 1, 3, 2, Color.Black)
                    .TickMinor.Make(0, 1, 2, 2, Color.Black)
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
                    .Line.MakeLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                    .LineAddEnds.Make(1)
                    .Line.Active = 0
                End With
                With Axis(3)
                    .Active = 0
                    .CrossesAxis = StringTable2.GetText(531703)
                    .TickMajor.Make(0, 1, 3, 2, Color.Black)
                    .TickMinor.Make(0, 1, 2, 2, Color.Black)
                    .Scale = 0
                    .LogBaseId = 8
                    .LogFormat = 0
                    .Line.MakeLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                    .LineAddEnds.Make(1)
                    .Line.Active = 0

                End With
                With Axis(2)
                    .Active = 1
                    .CrossesAxis = StringTable2.GetText(531672)
                    .TickMajor.Make(1, 1, 3, 2, Color.Black)
                    .TickMinor.Make(0, 1, 2, 2, Color.Black)
                    .Scale = 0
                    .LogBaseId = 8
                    .LogFormat = 0
                    .Line.MakeLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                    .LineAddEnds.Make(1)
                    .Line.Active = 1
                End With

                With Axis(4)
                    .Active = 1
                    .CrossesAxis = StringTable2.GetText(531734)
                    .TickMajor.Make(1, 1, 3, 2, Color.Black)
                    .TickMinor.Make(0, 1, 2, 2, Color.Black)
                    .Scale = 0
                    .LogBaseId = 8
                    .LogFormat = 0
                    .Line.MakeLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                    .LineAddEnds.Make(1)
                    .Line.Active = 1
                End With

                Axis(0).Label.SetLabel(1, StringTable2.GetText(339243))
                Axis(0).Label.SetJustifiedLayout(AxisBuilder.LabelPosition.YAxisLabel, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                Axis(1).Label.SetLabel(0, StringTable2.GetText(339243))
                Axis(1).Label.SetJustifiedLayout(AxisBuilder.LabelPosition.YAxisLabel, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                Axis(3).Label.SetLabel(0, StringTable2.GetText(531658))
                Axis(3).Label.SetJustifiedLayout(AxisBuilder.LabelPosition.XAxisLabel, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)
                Axis(2).Label.SetLabel(1, StringTable2.GetText(531658))
                Axis(2).Label.SetJustifiedLayout(AxisBuilder.LabelPosition.XAxisLabel, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)

                Axis(4).Label.SetLabel(1, StringTable2.GetText(531765))
                Axis(4).Label.SetJustifiedLayout(AxisBuilder.LabelPosition.ZAxisLabel, AxisBuilder.LabelRotation.Medium, _Justification.Center, _Justification.Center)


                ' Axis 0 reference settings: a major count of 5 and a unit of 10, empty hold and
                ' line strings, and one empty reference entry at index 0, since NumRefs 0 still
                ' allocates index 0.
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
                    .Label.SetRefLabel(1, "")
                    .Label.SetJustifiedLayout(AxisBuilder.LabelPosition.YAxisNumbers, AxisBuilder.LabelRotation.Small, _Justification.Right, _Justification.Center)
                    .Format.ResetDefaults(0)
                    .Characters = 8
                    .NumRefs = 0
                    ReDim .RefValue(.NumRefs)
                    ReDim .RefLab(.NumRefs)
                    .RefValue(0) = 0
                    .RefLab(0) = ""
                End With
                ' Axis 1 takes a Clone of axis 0's reference settings, so their arrays are not
                ' shared, and then hides them.
                Axis(1).Ref = Axis(0).Ref.Clone
                Axis(1).Ref.Active = 0
                Axis(1).Ref.Label.Active = 0
                With Axis(2).Ref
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
                    .Label.SetRefLabel(1, "")
                    .Label.SetJustifiedLayout(AxisBuilder.LabelPosition.XAxisNumbers, AxisBuilder.LabelRotation.Small, _Justification.Right, _Justification.Center)
                    .Format.ResetDefaults(0)
                    .Characters = 8
                    .NumRefs = 0
                    ReDim .RefValue(.NumRefs)
                    ReDim .RefLab(.NumRefs)
                    .RefValue(0) = 0
                    .RefLab(0) = ""

                End With

                ' Axis 3 takes a clone of axis 2's reference settings, hidden, with its two
                ' horizontal alignment slots set to 0 and 1.
                Axis(3).Ref = Axis(2).Ref.Clone
                Axis(3).Ref.Active = 0
                Axis(3).Ref.Label.Active = 0
                Axis(3).Ref = Axis(2).Ref.Clone
                With Axis(3)
                    .Ref.Active = 0
                    .Ref.Label.Active = 0
                    .Ref.Label.HortAlign(0) = 0
                    .Ref.Label.HortAlign(1) = 1

                End With

                With Axis(4).Ref
                    .Active = 1
                    .MajorType = 0
                    .MajorCountIn = 5
                    .MajorUnitIn = 10
                    .MajorUnitType = 1
                    .MinorType = 0
                    .MinorCountIn = 5
                    .MinorList = ""
                    .ExtendMinorTicks = 1
                    .MinHold = ""
                    .MaxHold = ""
                    .MaxLineStr = ""
                    .MaxRefPtStr = ""
                    .MinLineStr = ""
                    .MinRefPtStr = ""
                    .Label.SetRefLabel(1, "")
                    .Label.SetJustifiedLayout(AxisBuilder.LabelPosition.ZAxisNumbers, AxisBuilder.LabelRotation.Small, _Justification.Right, _Justification.Center)
                    .Format.ResetDefaults(0)
                    .Characters = 8
                    .NumRefs = 0
                    ReDim .RefValue(.NumRefs)
                    ReDim .RefLab(.NumRefs)
                    .RefValue(0) = 0
                    .RefLab(0) = ""

                End With

                Axis(4).Ref.Active = 1
                Axis(4).Ref.Label.Active = 1
                ' Axes 0 and 1 make their grids with 0, and axes 2, 3 and 4 with 1. Major grids
                ' are then switched on for axes 0, 2 and 4.
                Axis(0).GridMajor.Make(0)
                Axis(0).GridMinor.Make(0)
                Axis(1).GridMajor.Make(0)
                Axis(1).GridMinor.Make(0)

                Axis(3).GridMajor.Make(1)
                Axis(3).GridMinor.Make(1)
                Axis(2).GridMajor.Make(1)
                Axis(2).GridMinor.Make(1)
                Axis(4).GridMajor.Make(1)
                Axis(4).GridMinor.Make(1)
                Axis(0).GridMajor.Active = 1

                Axis(2).GridMajor.Active = 1
                Axis(4).GridMajor.Active = 1

                ' Walls 0, 2 and 5 are shown and walls 1, 3 and 4 hidden, all white. Only fill
                ' strip 1 is shown.
                Wall(0).Make(_YesNo.Yes, Color.White)
                Wall(1).Make(_YesNo.No, Color.White)
                Wall(2).Make(_YesNo.Yes, Color.White)
                Wall(3).Make(_YesNo.No, Color.White)
                Wall(4).Make(_YesNo.No, Color.White)
                Wall(5).Make(_YesNo.Yes, Color.White)
                AutoHideWalls = _YesNo.No
                LightingScheme = AxisBuilder.LightModelKind.Bright
                UseCustomLightColor = _YesNo.No
                CustomLightColor.Make(Color.Gray)
                FillStrip(0).Make(_YesNo.No, Color.Beige)
                FillStrip(1).Make(_YesNo.Yes, Color.Beige)
                FillStrip(2).Make(_YesNo.No, Color.Beige)

                ' The layout defaults depend on the BarOrDot value from MakeBar and on NumFactors.
                Layout3D.DefaultBar3DandDotsSettings(BarS.BarOrDot, NumFactors, True)
                BarShape = 0
                LineShape = 0
            End Sub


            ''' <summary>
            ''' Fills Bar with defaults for the plot kind. ExtendedBar draws bars with Stack 1 and
            ''' no line between means. Triplicate draws dots with Stack 1 and a connecting line.
            ''' DotOnly draws dots with Stack 0 for one factor and Stack 1 for two. Any other kind
            ''' leaves BarOrDot, ShowLine, Stack and ShowConnectBetweenMeans unchanged.
            ''' </summary>
            Private Sub MakeBar(ByVal PlotType As BarChartRenderer.PlotKind, ByVal NumFactors As Integer, ByRef Bar As BarStructure)
                With Bar
                    .Active = 0

                    .PercentWidth = 100
                    .ShowBorder = 1
                    .ShowFill = 1
                    .ShowSymbol = 1
                    .ShowConnectWithinMeans = 0
                    If PlotType = BarChartRenderer.PlotKind.ExtendedBar Then
                        .BarOrDot = _BarOrDot.Bar
                        .ShowLine = 0

                        .ShowConnectBetweenMeans = 0
                        .Stack = 1
                    ElseIf PlotType = BarChartRenderer.PlotKind.Triplicate Then
                        .BarOrDot = _BarOrDot.Dot
                        .ShowLine = 0
                        .ShowConnectBetweenMeans = 1
                        .Stack = 1
                    ElseIf PlotType = BarChartRenderer.PlotKind.DotOnly Then
                        .BarOrDot = _BarOrDot.Dot
                        .ShowLine = 0
                        .ShowConnectBetweenMeans = 1
                        If NumFactors = 1 Then
                            .Stack = 0
                        Else
                            .Stack = 1
                        End If
                    End If

                    ' Both the border and the per-bar line take their format from the group.
                    LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .Border)
                    LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .Line)
                    .Border.Line.FormatSource = _ObjectFormatSource.Group
                    .Line.Line.FormatSource = _ObjectFormatSource.Group
                    ' One-factor dot plots use a single yellow base for fills and symbols. Bar
                    ' plots and all two-factor plots use per-group fills with red symbols.
                    If NumFactors = 1 Then
                        If PlotType = BarChartRenderer.PlotKind.DotOnly Or PlotType = BarChartRenderer.PlotKind.Triplicate Then

                            .FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.SingleBase, Color.Yellow, 0)
                            .SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.SingleBase, 0, Color.Yellow, 100, 0, 140, 80)

                        Else
                            .FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
                            .SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Multiple, 0, Color.Red, 100, 0, 140, 80)

                        End If
                    Else

                        .FillGroups.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.Yellow, 0)
                        .SymGroups.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Multiple, 0, Color.Red, 100, 0, 140, 80)
                    End If
                End With

            End Sub

            ''' <summary>
            ''' Splits E on ReportSettings.DelimChar and reads fields by position, in exactly the
            ''' order ToSerializedString writes them, starting at index 1. If ParseFields reports 10
            ''' or fewer fields, the defaults for form type D replace everything instead. Fields
            ''' that are not stored in the string keep their current values: PlotType, the extension
            ''' lines, PlotWidth, PlotHeight, BarReferenceValue and BarFillDirection.
            ''' </summary>
            Friend Sub LoadFromString(ByVal D As Integer, ByVal E As String)
                Dim TempNumericInString() As String
                Dim TempSPLInNumber As Integer
                Dim Cnt, Cnt2 As Integer
                ReDim TempNumericInString(0)
                ' Index 0 is preset before parsing; the reads below start at index 1.
                TempNumericInString(0) = StringTable2.GetText(2624)
                TempSPLInNumber = LineParser.ParseFields(E, ReportSettings.DelimChar, TempNumericInString)
                If TempSPLInNumber <= 10 Then
                    ApplyFormType(CType(D, _FormType))
                    Exit Sub
                End If
                Cnt = 0
                ChartHelpers.InitializeAxes(4, Axis)
                Legend.Reset()
                Labs.Clear()
                PD.Initialize()
                ReDim Wall(5)
                ReDim FillStrip(2)

                Cnt = Cnt + 1
                Version = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                NumFactors = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                Formtype = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _FormType)
                Cnt = Cnt + 1
                NumSyms = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                ' Axes are read in the order 0, 1, 3, 2, 4 to match ToSerializedString. Changing
                ' the order on one side without the other shifts every later field.
                Axis(0).ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                Axis(1).ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                Axis(3).ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                Axis(2).ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                Axis(4).ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                DataLabel.ParseFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                DataLabelPosition = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1

                DataLabelOverrideColor = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                FrameDataLabels = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1

                WidthPercent = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                DepthPercent = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))

                Cnt = Cnt + 1
                ReferenceValueFrame.Parse(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                UseCustomReferenceValue = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _YesNo)
                Cnt = Cnt + 1
                ReferenceValueFill.LoadFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                ShowReferenceValueFill = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _YesNo)
                Cnt = Cnt + 1
                ReferenceValueFillTransparency = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                Labs.ParseFiveTitles(TempNumericInString(Cnt))


                ' The legend is initialized with a value that SelectByFactorCount picks from
                ' NumFactors, so NumFactors, read earlier, must already be in place.
                Cnt2 = StorageHelper.SelectByFactorCount(NumFactors, 3, 2)
                Cnt = Cnt + 1
                Legend.Initialize(Cnt2, TempNumericInString(Cnt), 17)

                Cnt = Cnt + 1
                PD.ParseText(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                Ex.Parse(TempNumericInString(Cnt))

                Cnt = Cnt + 1

                ' BarS fields are read one by one, in the same order ToSerializedString writes
                ' them.
                BarS.Version = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1

                BarS.Active = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))

                Cnt = Cnt + 1
                BarS.ConnectBetweenMeans.Parse(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                BarS.ConnectWithinMeans.Parse(TempNumericInString(Cnt))
                Cnt = Cnt + 1

                BarS.PercentWidth = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1

                BarS.ShowBorder = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1

                BarS.ShowConnectBetweenMeans = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))

                Cnt = Cnt + 1
                BarS.ShowConnectWithinMeans = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))

                Cnt = Cnt + 1
                BarS.BarOrDot = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _BarOrDot)
                Cnt = Cnt + 1
                BarS.ShowFill = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                BarS.ShowLine = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                BarS.ShowSymbol = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))
                Cnt = Cnt + 1
                BarS.Stack = CInt(ColorConversion.ToDouble2(TempNumericInString(Cnt)))

                Cnt = Cnt + 1
                BarS.Border.Parse(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                BarS.FillGroups.ParseText(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                BarS.Line.Parse(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                BarS.SymGroups.Deserialize(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                ' Walls follow the 0, 1, 3, 2, 4, 5 order of ToSerializedString.
                Wall(0).LoadFromString(TempNumericInString(Cnt))


                Cnt = Cnt + 1
                Wall(1).LoadFromString(TempNumericInString(Cnt))


                Cnt = Cnt + 1
                Wall(3).LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                Wall(2).LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                Wall(4).LoadFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                Wall(5).LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1

                AutoHideWalls = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _YesNo)

                Cnt = Cnt + 1

                LightingScheme = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), AxisBuilder.LightModelKind)

                Cnt = Cnt + 1

                UseCustomLightColor = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), _YesNo)
                Cnt = Cnt + 1
                CustomLightColor.LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                FillStrip(0).LoadFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                FillStrip(1).LoadFromString(TempNumericInString(Cnt))
                Cnt = Cnt + 1
                FillStrip(2).LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1
                Layout3D.LoadFromString(TempNumericInString(Cnt))

                Cnt = Cnt + 1

                ' The last two fields are converted to the chart library's bar shape and
                ' line-segment shape enums.
                BarShape = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), Nevron.Chart.BarShape)

                Cnt = Cnt + 1

                LineShape = CType(ColorConversion.ToDouble2(TempNumericInString(Cnt)), Nevron.Chart.LineSegmentShape)
            End Sub

            ''' <summary>
            ''' Joins 57 values with ReportSettings.DelimChar, with no leading or trailing
            ''' delimiter, Version first and LineShape last. Enums are written as integers, and
            ''' nested structures go through their own serializers. LoadFromString reads the values
            ''' back by position, so any field added, removed or moved here must change there at the
            ''' same place.
            ''' </summary>
            Friend Function ToSerializedString() As String
                Dim Cnt As Integer = 0
                Dim Delimeter As String = ReportSettings.DelimChar
                Dim TempStr As String = Version.ToString
                TempStr = TempStr & Delimeter & NumFactors.ToString
                TempStr = TempStr & Delimeter & CInt(Formtype).ToString
                TempStr = TempStr & Delimeter & NumSyms.ToString
                TempStr = TempStr & Delimeter & Axis(0).Serialize
                TempStr = TempStr & Delimeter & Axis(1).Serialize
                TempStr = TempStr & Delimeter & Axis(3).Serialize
                TempStr = TempStr & Delimeter & Axis(2).Serialize
                TempStr = TempStr & Delimeter & Axis(4).Serialize
                TempStr = TempStr & Delimeter & DataLabel.SerializeToString
                TempStr = TempStr & Delimeter & DataLabelPosition.ToString
                TempStr = TempStr & Delimeter & DataLabelOverrideColor.ToString
                TempStr = TempStr & Delimeter & FrameDataLabels.ToString
                TempStr = TempStr & Delimeter & WidthPercent.ToString
                TempStr = TempStr & Delimeter & DepthPercent.ToString
                TempStr = TempStr & Delimeter & ReferenceValueFrame.ToSerializedString
                TempStr = TempStr & Delimeter & CInt(UseCustomReferenceValue).ToString
                TempStr = TempStr & Delimeter & ReferenceValueFill.Serialize
                TempStr = TempStr & Delimeter & CInt(ShowReferenceValueFill).ToString
                TempStr = TempStr & Delimeter & ReferenceValueFillTransparency.ToString

                TempStr = TempStr & Delimeter & Labs.Serialize2

                TempStr = TempStr & Delimeter & Legend.ToSerializedString
                TempStr = TempStr & Delimeter & PD.Serialize
                TempStr = TempStr & Delimeter & Ex.Serialize
                TempStr = TempStr & Delimeter & BarS.Version.ToString
                TempStr = TempStr & Delimeter & BarS.Active.ToString
                TempStr = TempStr & Delimeter & BarS.ConnectBetweenMeans.Serialize
                TempStr = TempStr & Delimeter & BarS.ConnectWithinMeans.Serialize
                TempStr = TempStr & Delimeter & BarS.PercentWidth.ToString
                TempStr = TempStr & Delimeter & BarS.ShowBorder.ToString
                TempStr = TempStr & Delimeter & BarS.ShowConnectBetweenMeans.ToString

                TempStr = TempStr & Delimeter & BarS.ShowConnectWithinMeans.ToString

                TempStr = TempStr & Delimeter & CInt(BarS.BarOrDot).ToString
                TempStr = TempStr & Delimeter & BarS.ShowFill.ToString
                TempStr = TempStr & Delimeter & BarS.ShowLine.ToString
                TempStr = TempStr & Delimeter & BarS.ShowSymbol.ToString
                TempStr = TempStr & Delimeter & BarS.Stack.ToString

                TempStr = TempStr & Delimeter & BarS.Border.Serialize
                TempStr = TempStr & Delimeter & BarS.FillGroups.Serialize
                TempStr = TempStr & Delimeter & BarS.Line.Serialize

                TempStr = TempStr & Delimeter & BarS.SymGroups.Serialize

                TempStr = TempStr & Delimeter & Wall(0).ToSerializedString
                TempStr = TempStr & Delimeter & Wall(1).ToSerializedString

                TempStr = TempStr & Delimeter & Wall(3).ToSerializedString

                TempStr = TempStr & Delimeter & Wall(2).ToSerializedString

                TempStr = TempStr & Delimeter & Wall(4).ToSerializedString

                TempStr = TempStr & Delimeter & Wall(5).ToSerializedString

                TempStr = TempStr & Delimeter & CInt(AutoHideWalls).ToString
                TempStr = TempStr & Delimeter & CInt(LightingScheme).ToString
                TempStr = TempStr & Delimeter & CInt(UseCustomLightColor).ToString
                TempStr = TempStr & Delimeter & CustomLightColor.Serialize

                TempStr = TempStr & Delimeter & FillStrip(0).ToSerializedString
                TempStr = TempStr & Delimeter & FillStrip(1).ToSerializedString
                TempStr = TempStr & Delimeter & FillStrip(2).ToSerializedString
                TempStr = TempStr & Delimeter & Layout3D.ToDelimitedString

                TempStr = TempStr & Delimeter & CInt(BarShape).ToString
                TempStr = TempStr & Delimeter & CInt(LineShape).ToString

                Return TempStr
            End Function


        End Structure

        ''' <summary>
        ''' Renders the chart for BoxPlot1 off screen and saves it as a PNG at
        ''' BoxPlot1.SPL.MetaFileName. PlotType is set before LoadFromString because the fallback to
        ''' ApplyFormType reads it. ApplyChartSettings changes BoxPlot1 directly here, including its
        ''' Y values.
        ''' </summary>
        Private Sub ExportChartImage(ByVal Formtype As _FormType, _
                                     ByVal PlotType As BarChartRenderer.PlotKind, _
                                     ByRef BoxPlot1 As BoxPlotInStructure)

            Dim CM As New BarChart3DStructure
            CM.PlotType = PlotType
            CM.LoadFromString(Formtype, BoxPlot1.InString)
            ' A fresh chart control is used only for this export and is disposed after saving.
            Dim Image As New Nevron.Chart.WinForm.NChartControl
            ApplyChartSettings(BoxPlot1, CM, Image)

            ' AutoSizeChart receives PlotWidth and PlotHeight, and those fields then give the
            ' saved image size.
            AxisBuilder.AutoSizeChart(CM.PD, CM.Legend, CM.PlotWidth, CM.PlotHeight, Image, True)

            Dim TempHeight, TempWidth, TempDPI_Horiz, TempDPI_Vert As Integer
            TempDPI_Horiz = CInt(ReportSettings.PlatformFlags.MaxDPI_Horiz)
            TempDPI_Vert = CInt(ReportSettings.PlatformFlags.MaxDPI_Vert)

            TempHeight = CM.PlotHeight
            TempWidth = CM.PlotWidth
            ' A nonzero ImageBits multiplies both size and resolution by 4, so the physical size
            ' stays the same at higher detail. For example, 600 by 400 at 96 DPI becomes 2400 by
            ' 1600 at 384 DPI, which is still 6.25 by about 4.17 inches.
            If ReportSettings.ImageBits <> 0 Then
                TempDPI_Horiz = TempDPI_Horiz * 4
                TempDPI_Vert = TempDPI_Vert * 4
                TempHeight = TempHeight * 4
                TempWidth = TempWidth * 4
            End If

            Image.ImageExporter.SaveToFile(BoxPlot1.SPL.MetaFileName, New Nevron.GraphicsCore.NSize(TempWidth, TempHeight), New Nevron.GraphicsCore.NResolution(TempDPI_Vert, TempDPI_Horiz), New Nevron.GraphicsCore.NPngImageFormat)
            Image.Dispose()

        End Sub

        ''' <summary>
        ''' Rebuilds the on-screen chart from D and E in up to MaxNumIter attempts. Each attempt
        ''' clears the control, prepares it for E's row count, adds the selector and trackball tools
        ''' and applies clones of D and E, so D keeps the settings it was given. An exception resets
        ''' the control to an empty prepared chart with the same tools, and the loop tries again;
        ''' after the fifth failure it stops and leaves that empty chart. Layout is suspended for
        ''' the whole loop and resumed and refreshed once at the end.
        ''' </summary>
        Public Sub RedrawChart( _
          ByRef D As BarChart3DStructure, ByRef E As BoxPlotInStructure, ByRef Image As Nevron.Chart.WinForm.NChartControl, ByVal CreateLegend As Boolean)
            Const MaxNumIter As Integer = 5
            Dim Cnt As Integer = 0

            Image.SuspendLayout()
            Do
                Try
                    Cnt = Cnt + 1
                    Image.Clear()
                    AxisBuilder.PrepareChartControl(E.SPL.NumRows, Image)

                    Dim TempSelectorToolIndex, TempTrackballToolIndex As Integer

                    TempSelectorToolIndex = Image.Controller.Tools.Add(New Nevron.Chart.Windows.NSelectorTool())
                    TempTrackballToolIndex = Image.Controller.Tools.Add(New Nevron.Chart.Windows.NTrackballTool())

                    ' ApplyChartSettings rewrites PD, BarFillDirection, BarReferenceValue, axis
                    ' ranges and E's Y values, so it works on these copies.
                    Dim Temp3D As BarChart3DStructure = D.Clone
                    Dim TempBox As BoxPlotInStructure = E.Clone

                    ApplyChartSettings(TempBox, Temp3D, Image)

                    ' AutoSizeChart is given D's own fields, not the clone's.
                    If CreateLegend Then
                        AxisBuilder.AutoSizeChart(D.PD, D.Legend, D.PlotWidth, D.PlotHeight, Image, True)
                    End If
                    Exit Do
                Catch
                    Image.Clear()
                    AxisBuilder.PrepareChartControl(E.SPL.NumRows, Image)

                    Dim TempSelectorToolIndex, TempTrackballToolIndex As Integer

                    TempSelectorToolIndex = Image.Controller.Tools.Add(New Nevron.Chart.Windows.NSelectorTool())
                    TempTrackballToolIndex = Image.Controller.Tools.Add(New Nevron.Chart.Windows.NTrackballTool())

                    ' Cnt includes the failed attempt, so at most five builds are tried.
                    If Cnt >= MaxNumIter Then
                        Exit Do
                    End If
                End Try
            Loop

            Image.ResumeLayout()
            Image.Refresh()

        End Sub

        ''' <summary>
        ''' Turns the stored settings D and the rows in E into axis ranges, label text, bar fill
        ''' direction, bar reference value and legend flags, then calls BuildChartElements to fill
        ''' Image. It changes both arguments: rejected Y values in E.XYData become NaN, and when
        ''' rescaling runs every other Y is replaced by its mapped value. Callers that need the
        ''' originals pass clones, as RedrawChart does. Any existing file at E.SPL.MetaFileName is
        ''' deleted first.
        ''' </summary>
        Friend _
        Sub ApplyChartSettings( _
        ByRef E As BoxPlotInStructure, ByRef D As BarChart3DStructure, ByRef Image As Nevron.Chart.WinForm.NChartControl)

            Dim TempID2 As Integer
            If FileHelpers.FileExists(E.SPL.MetaFileName) Then
                FileHelpers.DeleteFile(E.SPL.MetaFileName)
            End If
            D.PD.Reset()

            ' Axes 3 and 0, and axes 2 and 1, are linked in pairs before each axis is initialized;
            ' SetAxisRange later works on the same pairs.
            LineRenderer.InitAxisLabels(D.Axis, E.SPL.Labels)
            AxisRangeCalculator.LinkAxes(D.Axis(3), D.Axis(0))
            AxisRangeCalculator.LinkAxes(D.Axis(2), D.Axis(1))
            ChartAxisHelpers.InitAxis(3, D.Axis(3))
            ChartAxisHelpers.InitAxis(2, D.Axis(2))
            ChartAxisHelpers.InitAxis(0, D.Axis(0))
            ChartAxisHelpers.InitAxis(1, D.Axis(1))
            ChartAxisHelpers.InitAxis(4, D.Axis(4))

            Dim TempGraphics As Graphics = Image.CreateGraphics() ' measures the axis labels
            Dim I, NumShown As Integer
            Dim NumObs As Integer = 0
            Dim TTPct(,), TTPctOrig(,) As Double
            Dim ZeroValues As Boolean
            Dim ScaleMin, ScaleMax, BasicMin, BasicMax As Double
            Dim XScaleType As Integer = D.Axis(3).Scale
            Dim Y As Double = 0
            Dim boxMinY, boxMaxY As Double
            Dim IsPct As Boolean = False
            Dim MaxDValOrig, MinVaulOrig As Double
            Dim YScaleType As Integer = D.Axis(0).Scale
            Dim frmMultiplierNum As Double = 0
            Dim MinDVal, MaxDVal, MinZPlot, MaxZPlot As Double
            Dim ZScaleType As Integer = D.Axis(4).Scale
            Dim Grp1Cnt, Grp2Cnt, RowCnt As Integer

            ' MinVaulOrig and MaxDValOrig, axis 0's plot limits, go to ValidateAxisValue for every
            ' row.
            BasicMin = D.Axis(2).Ref.MinPlot
            MinVaulOrig = D.Axis(0).Ref.MinPlot
            MinZPlot = D.Axis(4).Ref.MinPlot
            BasicMax = D.Axis(2).Ref.MaxPlot
            MaxDValOrig = D.Axis(0).Ref.MaxPlot
            MaxZPlot = D.Axis(4).Ref.MaxPlot

            ' Extremes start at opposite ends of the Double range so the first value replaces
            ' them.
            ScaleMin = 1.0E+308
            ScaleMax = -1.0E+308
            boxMinY = 1.0E+308
            boxMaxY = -1.0E+308
            MinDVal = 1.0E+308
            MaxDVal = -1.0E+308

            ZeroValues = False

            ' For stacked bars (Stack 2), TTPct and TTPctOrig hold, in column 0 for each Grp1
            ' group, the running sums of positive values and of non-positive values. The bounds
            ' run from 0 to NumGrp1s, so each row's Grp1 must lie in that range.
            ReDim TTPct(E.SPL.NumGrp1s, E.SPL.NumGrp2s)
            ReDim TTPctOrig(E.SPL.NumGrp1s, E.SPL.NumGrp2s)

            For Grp1Cnt = 0 To E.SPL.NumGrp1s

                For Grp2Cnt = 0 To E.SPL.NumGrp2s
                    TTPct(Grp1Cnt, Grp2Cnt) = 0
                    TTPctOrig(Grp1Cnt, Grp2Cnt) = 0
                Next
            Next
            ' OpenChartEditor sets GraphicsInitType to 2, which turns the rescale off on that
            ' path; custom data limits also turn it off.
            If E.SPL.GraphicsInitType <> 2 AndAlso D.Ex.Custom = 0 Then
                ZeroValues = True
            End If
            ' A preset range in E.YMinMax seeds the bounds, so the data can only widen it.
            If E.YMinMax.Init = 1 Then
                boxMinY = E.YMinMax.Min
                boxMaxY = E.YMinMax.Max
            End If

            ' Rows run from 1 to NumRows; XYData(0) is not read.
            For RowCnt = 1 To E.SPL.NumRows

                ' The code treats the value written to frmMultiplierNum as the row's Y to plot,
                ' and -1.7E+308 as a rejected value.
                ChartHelpers.ValidateAxisValue(E.XYData(RowCnt).Y, YScaleType, MinVaulOrig, MaxDValOrig, frmMultiplierNum, IsPct)

                NumObs = NumObs + 1

                ' Rejected rows get NaN, which RescaleToPlotRange skips.
                If frmMultiplierNum = -1.7E+308 Then
                    E.XYData(RowCnt).Y = Double.NaN
                Else
                    If frmMultiplierNum > 0 Then
                        TTPct(E.XYData(RowCnt).Grp1, 0) = TTPct(E.XYData(RowCnt).Grp1, 0) + frmMultiplierNum
                    Else
                        TTPctOrig(E.XYData(RowCnt).Grp1, 0) = TTPctOrig(E.XYData(RowCnt).Grp1, 0) + frmMultiplierNum
                    End If
                End If

                If Y > ScaleMax Then
                    ScaleMax = Y
                End If


                If Y < ScaleMin Then
                    ScaleMin = Y
                End If

                If frmMultiplierNum <> -1.7E+308 Then
                    ' Unstacked charts take their Y bounds from single values, and stacked charts
                    ' from the running group totals. Example for one group with values 3, 4 and -2
                    ' and no preset range: after 3 the totals are 3 and 0, giving bounds 0 to 3;
                    ' after 4 the top reaches 7; after -2 the bottom reaches -2. The bounds end at
                    ' -2 and 7.
                    If D.BarS.Stack <> 2 Then
                        If frmMultiplierNum > boxMaxY Then
                            boxMaxY = frmMultiplierNum
                        End If


                        If frmMultiplierNum < boxMinY Then
                            boxMinY = frmMultiplierNum
                        End If
                    Else
                        If TTPct(E.XYData(RowCnt).Grp1, 0) > boxMaxY Then
                            boxMaxY = TTPct(E.XYData(RowCnt).Grp1, 0)
                        End If

                        If TTPct(E.XYData(RowCnt).Grp1, 0) < boxMinY Then
                            boxMinY = TTPct(E.XYData(RowCnt).Grp1, 0)
                        End If

                        If TTPctOrig(E.XYData(RowCnt).Grp1, 0) > boxMaxY Then
                            boxMaxY = TTPctOrig(E.XYData(RowCnt).Grp1, 0)
                        End If

                        If TTPctOrig(E.XYData(RowCnt).Grp1, 0) < boxMinY Then
                            boxMinY = TTPctOrig(E.XYData(RowCnt).Grp1, 0)
                        End If

                    End If
                End If

            Next

            ' NumObs counts every row, rejected rows included.
            D.PD.N = NumObs
            ' With no rows, the Y bounds become 0 to 1, because frmMultiplierNum is still 0.
            If NumObs = 0 Then
                ScaleMin = Y
                ScaleMax = Y + 1
                boxMinY = frmMultiplierNum
                boxMaxY = frmMultiplierNum + 1
            End If

            ' Category axes get padding around the data: 1 on each side for one factor, 0.5 for
            ' two.
            Select Case D.NumFactors
                Case 1
                    ScaleMin = ScaleMin - 1
                    ScaleMax = ScaleMax + 1
                Case 2
                    ScaleMin = ScaleMin - 0.5
                    ScaleMax = ScaleMax + 0.5
            End Select


            ' The depth axis range is fixed at 0 to 1 here.
            MinDVal = 0
            MaxDVal = 1

            ' Stack 2 gives Zero. Otherwise, a positive top with no negatives gives Down, a
            ' negative bottom with nothing above zero gives Up, and anything else gives Zero.
            ' Bounds 0 and 5 give Down, -8 and 0 give Up, and -2 and 7 or 0 and 0 give Zero.
            If D.BarS.Stack = 2 Then
                D.BarFillDirection = _BarFillDirection.Zero
            Else
                If boxMaxY > 0 And boxMinY >= 0 Then
                    D.BarFillDirection = _BarFillDirection.Down
                ElseIf boxMaxY <= 0 And boxMinY < 0 Then
                    D.BarFillDirection = _BarFillDirection.Up
                Else
                    D.BarFillDirection = _BarFillDirection.Zero
                End If
            End If

            ' The reference text keeps a user value only for unstacked charts with a custom
            ' reference whose text is numeric. Every other case restores the default reference
            ' text.
            If D.BarS.Stack <> 2 Then
                If D.UseCustomReferenceValue Then
                    If IsNumeric(D.ReferenceValueFrame.Txt) = False Then
                        D.ReferenceValueFrame.Txt = StringTable2.GetText(5584)
                    End If

                Else
                    D.ReferenceValueFrame.Txt = StringTable2.GetText(5584)
                End If
            Else
                D.ReferenceValueFrame.Txt = StringTable2.GetText(5584)
            End If


            ' The extension lines are set up from the reference frame before entry 1's value is
            ' read below.
            AxisRangeCalculator.SetupExtensionLines(D.NumExtensionLines, D.ExtensionLines, D.ExtensionLineAddEnds, D.ReferenceValueFrame)


            ' A custom reference value is pulled into the Y bounds so the reference line falls
            ' inside the axis.
            If D.NumExtensionLines > 0 Then
                If D.UseCustomReferenceValue Then
                    If boxMaxY < D.ExtensionLines(1).Value Then
                        boxMaxY = D.ExtensionLines(1).Value
                    End If
                    If boxMinY > D.ExtensionLines(1).Value Then
                        boxMinY = D.ExtensionLines(1).Value
                    End If
                End If
            End If

            ' May widen the bounds once more by a tenth of their span, depending on the fill
            ' direction just chosen.
            ExtendToReferenceLine(boxMinY, boxMaxY, D)

            ' After rescaling, the bounds come from the remapped values, so the reference value is
            ' merged in again and the extension is reapplied.
            If ZeroValues Then
                RescaleToPlotRange(D.PD.N, E.SPL.NumGrp1s, boxMinY, boxMaxY, TTPct, TTPctOrig, D.Axis(0), E.XYData, D.BarS.Stack)
                If D.NumExtensionLines > 0 Then
                    If D.UseCustomReferenceValue Then
                        If boxMaxY < D.ExtensionLines(1).Value Then
                            boxMaxY = D.ExtensionLines(1).Value
                        End If
                        If boxMinY > D.ExtensionLines(1).Value Then
                            boxMinY = D.ExtensionLines(1).Value
                        End If
                    End If
                End If
                ExtendToReferenceLine(boxMinY, boxMaxY, D)
            End If

            ' Axes 3 and 2 carry the category range, axes 0 and 1 the Y range, and axis 4 the
            ' fixed depth range.
            D.Axis(3).Ref.DataMax = ScaleMax
            D.Axis(3).Ref.DataMin = ScaleMin

            D.Axis(2).Ref.DataMax = ScaleMax
            D.Axis(2).Ref.DataMin = ScaleMin
            D.Axis(0).Ref.DataMax = boxMaxY
            D.Axis(0).Ref.DataMin = boxMinY
            D.Axis(1).Ref.DataMax = boxMaxY
            D.Axis(1).Ref.DataMin = boxMinY
            D.Axis(4).Ref.DataMax = MaxDVal
            D.Axis(4).Ref.DataMin = MinDVal


            ' Log-scale flags come from axis 3 for X and from axis 0 for Y.
            D.PD.LogScale(D.PD.iX) = D.Axis(3).Scale
            D.PD.LogScale(D.PD.iY) = D.Axis(0).Scale


            AxisRangeCalculator.SetAxisRange(D.Axis(3), D.Axis(2), ScaleMin, ScaleMax)
            AxisRangeCalculator.SetAxisRange(D.Axis(0), D.Axis(1), boxMinY, boxMaxY)
            AxisRangeCalculator.SetAxisRange(D.Axis(4), D.Axis(4), MinDVal, MaxDVal)
            ' Label text for all five axes, title slots 0 to 4 of both title sets, comments 1 to
            ' NumComments and both legend labels is built from E.SPL.
            ChartHelpers.BuildLabelText(D.Axis(3).Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Axis(2).Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Axis(0).Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Axis(1).Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Axis(4).Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Labs.Title1(2), E.SPL)
            ChartHelpers.BuildLabelText(D.Labs.Title2(2), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title1(3), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title2(3), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title1(0), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title2(0), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title1(1), E.SPL)
            ChartHelpers.BuildLabelText(D.Labs.Title2(1), E.SPL)

            ChartHelpers.BuildLabelText(D.Labs.Title1(4), E.SPL)
            ChartHelpers.BuildLabelText(D.Labs.Title2(4), E.SPL)

            For TempID2 = 1 To D.Labs.NumComments
                ChartHelpers.BuildLabelText(D.Labs.Comments(TempID2), E.SPL)
            Next TempID2

            ChartHelpers.BuildLabelText(D.Legend.Label, E.SPL)
            ChartHelpers.BuildLabelText(D.Legend.Label2, E.SPL)

            ' Numeric scales are computed before the category axes, whose scale also depends on
            ' E.SPL and the measuring graphics. Tick labels are laid out only after both.
            ChartHelpers.ComputeAxisScale(D.Axis(0))
            ChartHelpers.ComputeAxisScale(D.Axis(1))
            ChartHelpers.ComputeAxisScale(D.Axis(3))
            ChartHelpers.ComputeAxisScale(D.Axis(2))
            ChartHelpers.ComputeAxisScale(D.Axis(0))
            ChartHelpers.ComputeAxisScale(D.Axis(1))
            BoxPlotModule.ComputeAxisScale(D.NumFactors, D.Axis(2), E.SPL, TempGraphics, False)
            BoxPlotModule.ComputeAxisScale(D.NumFactors, D.Axis(3), E.SPL, TempGraphics, False)


            LineRenderer.LayoutTickLabels(D.Axis(2), TempGraphics, 0)
            LineRenderer.LayoutTickLabels(D.Axis(3), TempGraphics, 0)
            LineRenderer.LayoutTickLabels(D.Axis(0), TempGraphics, 0)
            LineRenderer.LayoutTickLabels(D.Axis(1), TempGraphics, 0)

            ' The depth axis is scaled and laid out only for two-factor charts.
            If D.NumFactors = 2 Then
                ChartHelpers.ComputeAxisScale(D.Axis(4))
                BoxPlotModule.ComputeAxisScale(D.NumFactors, D.Axis(4), E.SPL, TempGraphics, True)
                LineRenderer.LayoutTickLabels(D.Axis(4), TempGraphics, 0)
            End If

            ' With no custom value, the reference is the axis end nearest zero, or zero itself
            ' when the axis crosses it. An axis from -30 to -5 gives -5, from -10 to 20 gives 0,
            ' and from 5 to 50 gives 5. Any other combination, such as 0 to 0, gives 0.
            If D.UseCustomReferenceValue <> _YesNo.No Then
                D.BarReferenceValue = MathHelper.ReadDouble(D.ReferenceValueFrame.Txt)
            ElseIf D.Axis(0).Ref.Minimum < 0 And D.Axis(0).Ref.Maximum <= 0 Then
                D.BarReferenceValue = D.Axis(0).Ref.Maximum
            ElseIf D.Axis(0).Ref.Minimum < 0 And D.Axis(0).Ref.Maximum > 0 Then
                D.BarReferenceValue = 0
            ElseIf D.Axis(0).Ref.Minimum >= 0 And D.Axis(0).Ref.Maximum > 0 Then
                D.BarReferenceValue = D.Axis(0).Ref.Minimum
            Else
                D.BarReferenceValue = 0
            End If

            ' Legend group labels from 1 up to the smaller of the group count and NumPlotSyms are
            ' shown. The count uses Grp1 groups for one factor and Grp2 groups for two, and GLab
            ' must reach index NumShown.
            If D.NumFactors = 1 Then
                NumShown = MathHelper.MinInt(E.SPL.NumGrp1s, ReportSettings.NumPlotSyms)
                For I = 1 To NumShown
                    D.Legend.GLab(I).ShowGroup = True
                Next
            Else
                NumShown = MathHelper.MinInt(E.SPL.NumGrp2s, ReportSettings.NumPlotSyms)
                For I = 1 To NumShown
                    D.Legend.GLab(I).ShowGroup = True
                Next
            End If

            LegendLayout.ConfigureLegend(CType(D.BarS.Stack, _BarStyle), D.NumFactors, D.Legend)
            ' Entry is sized after ConfigureLegend has run, with 10 spare slots beyond NumEntries.
            ReDim D.Legend.Entry(D.Legend.NumEntries + 10)
            BuildChartElements(E, D, Image)

        End Sub

        ''' <summary>
        ''' Fills the first chart in Image in this order: plot style, four title labels, axis
        ''' mapping and anchors, the reference line, walls, fill strips, series, legend, lighting
        ''' and projection. It relies on the ranges, bar fill direction and BarReferenceValue that
        ''' ApplyChartSettings has just set in D.
        ''' </summary>
        Public Sub BuildChartElements(ByRef E As BoxPlotInStructure, ByRef D As BarChart3DStructure, ByRef Image As Nevron.Chart.WinForm.NChartControl)

            Dim MainChart As Nevron.Chart.NChart = Image.Charts(0)
            AxisBuilder.ApplyPlotStyle(D.PD, MainChart, Image)

            Dim Titles(4) As Nevron.Chart.NLabel
            ' Titles 1 and 2 are horizontal and come from slot 3 of Title1 and Title2. Titles 3
            ' and 4 are vertical and come from slot 2. Titles(0) is not filled here.
            AxisBuilder.AddTitleLabel(AxisBuilder.LabelPosition2.Horizontal, D.Labs.Title1(3), Titles(1), Image)
            AxisBuilder.AddTitleLabel(AxisBuilder.LabelPosition2.Horizontal, D.Labs.Title2(3), Titles(2), Image)
            AxisBuilder.AddTitleLabel(AxisBuilder.LabelPosition2.Vertical, D.Labs.Title2(2), Titles(4), Image)
            AxisBuilder.AddTitleLabel(AxisBuilder.LabelPosition2.Vertical, D.Labs.Title1(2), Titles(3), Image)

            ' Axes 0 and 1 are numeric and drive the primary Y and X axes. Axes 2 and 3 are
            ' ordinal and drive the secondary Y and X axes.
            AxisBuilder.ConfigureNumericAxis(0, D.Axis(0), MainChart.Axes(Nevron.Chart.StandardAxis.PrimaryY), CType(0, Nevron.Chart.AxisClipMode))
            AxisBuilder.ConfigureNumericAxis(1, D.Axis(1), MainChart.Axes(Nevron.Chart.StandardAxis.PrimaryX), CType(0, Nevron.Chart.AxisClipMode))
            AxisBuilder.ConfigureOrdinalAxis(2, D.Axis(2), MainChart.Axes(Nevron.Chart.StandardAxis.SecondaryY))
            AxisBuilder.ConfigureOrdinalAxis(3, D.Axis(3), MainChart.Axes(Nevron.Chart.StandardAxis.SecondaryX))

            ' The depth axis is hidden for one factor, and for two factors when Stack is 0 or 2
            ' even though it was configured.
            If D.NumFactors = 1 Then
                MainChart.Axis(Nevron.Chart.StandardAxis.Depth).Visible = False
            Else
                AxisBuilder.ConfigureOrdinalAxis(4, D.Axis(4), MainChart.Axes(Nevron.Chart.StandardAxis.Depth))
                Select Case D.BarS.Stack
                    Case 0, 2
                        MainChart.Axis(Nevron.Chart.StandardAxis.Depth).Visible = False
                End Select
            End If

            ' Anchors are applied after all five axes are configured, since each call receives the
            ' whole axis collection.
            AxisBuilder.ApplyAxisAnchor(0, D.Axis(0), MainChart.Axes(Nevron.Chart.StandardAxis.PrimaryY), MainChart.Axes)
            AxisBuilder.ApplyAxisAnchor(1, D.Axis(1), MainChart.Axes(Nevron.Chart.StandardAxis.PrimaryX), MainChart.Axes)
            AxisBuilder.ApplyAxisAnchor(2, D.Axis(2), MainChart.Axes(Nevron.Chart.StandardAxis.SecondaryY), MainChart.Axes)
            AxisBuilder.ApplyAxisAnchor(3, D.Axis(3), MainChart.Axes(Nevron.Chart.StandardAxis.SecondaryX), MainChart.Axes)
            AxisBuilder.ApplyAxisAnchor(4, D.Axis(4), MainChart.Axes(Nevron.Chart.StandardAxis.Depth), MainChart.Axes)

            ' Draws at the BarReferenceValue computed in ApplyChartSettings.
            AxisBuilder.AddBarReferenceLine(D, MainChart.Axes(Nevron.Chart.StandardAxis.PrimaryY))
            AxisBuilder.ApplyWallSettings(D.AutoHideWalls, D.Wall, MainChart)

            Dim StripAxis As Object
            Dim StripStyles As Nevron.Chart.NScaleStripStyleCollection

            StripAxis = MainChart.Axes(2)
            ' Each strip collection is read through a two-step late-bound property chain whose
            ' names come from the string table. ApplyFillStrip changes it, and it is then assigned
            ' back through the same chain. Chart axes 2, 0 and 4 receive FillStrip 0, 1 and 2.
            StripStyles = CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Get)
            AxisBuilder.ApplyFillStrip(0, D.FillStrip(0), StripStyles)
            CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Let, StripStyles)

            StripAxis = MainChart.Axes(0)
            StripStyles = CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Get)
            AxisBuilder.ApplyFillStrip(1, D.FillStrip(1), StripStyles)
            CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Let, StripStyles)

            StripAxis = MainChart.Axes(4)
            StripStyles = CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Get)
            AxisBuilder.ApplyFillStrip(2, D.FillStrip(2), StripStyles)
            CallByName(CallByName(StripAxis, StringTable2.GetText(531352), CallType.Get), StringTable2.GetText(531387), CallType.Let, StripStyles)

            ' One factor uses the box-plot series builder with Grp1 names and counts in the
            ' legend; two factors use the grouped bar builder with Grp2 names and counts.
            If D.NumFactors = 1 Then
                AxisBuilder.AddBoxPlotSeries(E, D, MainChart)
            Else
                AxisBuilder.AddGroupedBarSeries(E, D, MainChart)
            End If

            If D.NumFactors = 1 Then
                AxisBuilder.ApplyBarLegendStyle(E.SPL, E.SPL.NumGrp1s, E.SPL.Grp1Name, D.BarS, D.BarShape, D.Legend, MainChart.Series, Image.Legends(0))
            Else
                AxisBuilder.ApplyBarLegendStyle(E.SPL, E.SPL.NumGrp2s, E.SPL.Grp2Name, D.BarS, D.BarShape, D.Legend, MainChart.Series, Image.Legends(0))
            End If

            AxisBuilder.AddLegend3D(D.Legend, MainChart, Titles, Image.Legends(0), Image)
            AxisBuilder.ApplyLightModel(D.LightingScheme, D.UseCustomLightColor, D.CustomLightColor.SolidColor, MainChart.LightModel)
            AxisBuilder.ApplyProjection(D.Layout3D, False, MainChart)

        End Sub

        ''' <summary>
        ''' With SAIndex above 0, registers one more graph: it increments GraphSoFar, grows Notes
        ''' while keeping earlier entries, appends a numbered note to the panel and picks an output
        ''' file name by plot kind. Outside batch mode, on the first call and with interactive
        ''' editing on, a modal editor works on clones of the plot data, and NotesString takes its
        ''' settings string unless the editor is cancelled. The image is then exported from
        ''' NotesString. With SAIndex 0 or less, nothing happens.
        ''' </summary>
        Friend Sub OpenChartEditor(ByVal Plot3DType As _FormType, ByVal PlotType As BarChartRenderer.PlotKind, ByVal SAIndex As Integer, ByRef BoxPlot1 As BoxPlotInStructure, ByRef GraphSoFar As Integer, ByRef Notes() As String, ByRef NotesString As String, ByVal EditOpt As Integer, ByRef PnlFrm As BRAVATRO.PanelFrm, Optional ByVal FirstTime As Boolean = True)

            If SAIndex > 0 Then
                GraphSoFar = GraphSoFar + 1
                ReDim Preserve Notes(GraphSoFar)

                ' Plot kinds other than these three add no note and leave the new Notes entry
                ' unset.
                Select Case PlotType
                    Case BarChartRenderer.PlotKind.ExtendedBar
                        RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(531410) & GraphSoFar)
                        Notes(GraphSoFar) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531455), StringTable2.GetText(531476))
                    Case BarChartRenderer.PlotKind.Triplicate
                        RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(531483) & GraphSoFar)
                        Notes(GraphSoFar) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531558), StringTable2.GetText(531476))
                    Case BarChartRenderer.PlotKind.DotOnly
                        RichTextHelper.AppendNote(PnlFrm.RichTextBox_Notes, StringTable2.GetText(531585) & GraphSoFar)
                        Notes(GraphSoFar) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531630), StringTable2.GetText(531476))
                End Select

                BoxPlot1.SPL.EditInteractive = EditOpt
                BoxPlot1.SPL.MetaFileName = Notes(GraphSoFar)
                BoxPlot1.SPL.Formtype = Plot3DType
                ' GraphicsInitType 2 stops ApplyChartSettings from rescaling Y values to the
                ' axis's nice range.
                BoxPlot1.SPL.GraphicsInitType = 2
                If FirstTime And Not ReportSettings.Batch Then
                    If BoxPlot1.SPL.EditInteractive <> 0 Then

                        With AppContext.ChartFormFactory.ChartEditorDialog
                            .Formtype = Plot3DType
                            .Plot.PlotType = PlotType

                            ' The dialog receives clones of SPL, XYData and YMinMax; only the
                            ' settings string is taken back.
                            .Frm.SPL = BoxPlot1.SPL.Clone
                            .Frm.InString = NotesString
                            .Frm.XYData = CType(BoxPlot1.XYData.Clone, PlotArrayType())
                            .Frm.YMinMax = BoxPlot1.YMinMax.Clone
                            .ShowDialog()

                            If Not .Cancelled Then
                                NotesString = .Frm.InString
                            End If
                            .Dispose()

                        End With
                    End If
                End If
                ' A cancelled or skipped edit leaves NotesString as it was passed in, and that
                ' string drives the export.
                BoxPlot1.InString = NotesString
                ExportChartImage(Plot3DType, PlotType, BoxPlot1)
            End If
        End Sub

        ''' <summary>
        ''' Maps each non-NaN Y value linearly from the nice data range of a clone of AxisIn onto
        ''' that axis's plotted range, then recomputes boxMinY and boxMaxY from the mapped values.
        ''' The map is Y' = (Y - DataMinNice) * (Maximum - Minimum) / (DataMaxNice - DataMinNice) +
        ''' Minimum. For a nice range of 0 to 50 on an axis plotted from 0 to 100, Y = 10 becomes
        ''' 20. AxisIn itself is not changed.
        ''' </summary>
        Private Sub RescaleToPlotRange( _
          ByVal ReportedRows As Integer, _
          ByVal NumGrp1s As Integer, _
          ByRef boxMinY As Double, _
          ByRef boxMaxY As Double, _
          ByRef TTpct As Double(,), _
          ByRef TTPctOrig As Double(,), _
          ByRef AxisIn As AxisParmsType, _
          ByRef XYData() As PlotArrayType, _
          ByVal Stack As Integer)

            Dim TempAxis As AxisParmsType
            TempAxis = AxisIn.Clone
            With TempAxis.Ref
                .DataMax = boxMaxY
                .DataMin = boxMinY
            End With

            AxisRangeCalculator.SetAxisRange(TempAxis, TempAxis, boxMinY, boxMaxY)

            ChartHelpers.ComputeAxisScale(TempAxis)


            Dim y_max, scaleMultiplier, y_plotMin, amin As Double
            y_max = TempAxis.Ref.Maximum

            scaleMultiplier = TempAxis.Ref.DataMaxNice
            y_plotMin = TempAxis.Ref.Minimum
            amin = TempAxis.Ref.DataMinNice
            ' Stacked bars (Stack 2) anchor the map at 0, so Y' = Y * Maximum / DataMaxNice, and
            ' start the bounds at 0 so group totals extend from zero. Other charts restart the
            ' bounds at the extremes of Double.
            If Stack = 2 Then
                amin = 0
                y_plotMin = 0
                boxMinY = 0
                boxMaxY = 0
            Else
                boxMinY = 1.0E+308

                boxMaxY = -1.0E+308
            End If

            Dim YData As Double
            ' The scale factor uses the nice range and plotted range, possibly forced to 0 just
            ' above.
            YData = (y_max - y_plotMin) / (scaleMultiplier - amin)

            ' Per-group totals, indices 0 to NumGrp1s in column 0, rebuilt from the mapped values.
            ' For stacked charts they replace TTpct and TTPctOrig at the end.
            Dim PosTotals(NumGrp1s, 0) As Double
            Dim NegTotals(NumGrp1s, 0) As Double

            Dim I As Integer
            For I = 1 To ReportedRows
                ' Every value is remapped and counted toward the new range. Rows already set to
                ' NaN keep their value and are skipped.
                If Not Double.IsNaN(XYData(I).Y) Then
                    XYData(I).Y = (XYData(I).Y - amin) * YData + y_plotMin
                    If Stack <> 2 Then
                        If XYData(I).Y > boxMaxY Then
                            boxMaxY = XYData(I).Y
                        End If

                        If XYData(I).Y < boxMinY Then
                            boxMinY = XYData(I).Y
                        End If
                    Else
                        ' Mapped values of 0 or below go to the negative total, where a 0 adds
                        ' nothing.
                        If XYData(I).Y > 0 Then
                            PosTotals(XYData(I).Grp1, 0) = PosTotals(XYData(I).Grp1, 0) + XYData(I).Y
                        Else
                            NegTotals(XYData(I).Grp1, 0) = NegTotals(XYData(I).Grp1, 0) + XYData(I).Y
                        End If

                        ' The bounds follow both running totals, as in ApplyChartSettings.
                        If PosTotals(XYData(I).Grp1, 0) > boxMaxY Then
                            boxMaxY = PosTotals(XYData(I).Grp1, 0)
                        End If

                        If PosTotals(XYData(I).Grp1, 0) < boxMinY Then
                            boxMinY = PosTotals(XYData(I).Grp1, 0)
                        End If
                        If NegTotals(XYData(I).Grp1, 0) > boxMaxY Then
                            boxMaxY = NegTotals(XYData(I).Grp1, 0)
                        End If

                        If NegTotals(XYData(I).Grp1, 0) < boxMinY Then
                            boxMinY = NegTotals(XYData(I).Grp1, 0)
                        End If
                    End If
                End If
            Next
            If Stack = 2 Then
                TTpct = PosTotals
                TTPctOrig = NegTotals
            End If

        End Sub

        ''' <summary>
        ''' For ExtendedBar plots or bar mode, widens one side of the Y bounds once, by a tenth of
        ''' their span. Up raises GraphMax when the reference value in ExtensionLines(1) lies above
        ''' it; Down lowers GraphMin when the reference value lies below it. Bounds 2 to 12 with
        ''' Down and a reference of 0 give an interval of 1, so GraphMin becomes 1. The Zero
        ''' direction and other dot plots leave the bounds unchanged.
        ''' </summary>
        Private Sub ExtendToReferenceLine(ByRef GraphMin As Double, ByRef GraphMax As Double, ByRef D As BarChart3DStructure)

            ' The interval is taken from the span before any change.
            Dim GridInterval As Double = (GraphMax - GraphMin) / 10
            With D
                If .PlotType = BarChartRenderer.PlotKind.ExtendedBar Or .BarS.BarOrDot = _BarOrDot.Bar Then

                    Select Case .BarFillDirection
                        Case _BarFillDirection.Up
                            If GraphMax < .ExtensionLines(1).Value Then
                                GraphMax = GraphMax + GridInterval
                            End If
                        Case _BarFillDirection.Down
                            If GraphMin > .ExtensionLines(1).Value Then
                                GraphMin = GraphMin - GridInterval
                            End If
                    End Select
                End If
            End With
        End Sub

    End Module
End Namespace
