' Resets a QCPlotType to a fixed starting configuration by assigning every group of settings in
' turn: symbols, plot lines, data labels, plot extents, picture frame and margins, titles, legend
' entries, line types, grid lines, and the four axes with their ticks, reference scales and grids.
' The choice of active plot lines, the second title and several legend captions depends on
' DataType, so that field must be set before the call. Arrays are resized with ReDim, which
' discards their old contents, before their elements are filled. Some steps must stay in order:
' Labs.Clear before the titles, InitPlotData(PD) before the PD fields it would otherwise
' overwrite, and each axis Ref before it is cloned into its partner axis.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisLayoutModule


#Region " QCPlotType "

    Partial Friend Structure QCPlotType
        Implements ICloneable

#Region " Initialization Subs "

        ''' <summary>
        ''' Reads DataType, DataBounds and NumPlotLines but never assigns them, so the caller must
        ''' set them first; all other fields named here are overwritten, which makes a second call
        ''' return the structure to the same state.
        ''' </summary>
        Friend Sub ApplyDefaults()

            ' NumSyms is read again further down to size Legend.GroupOrder and to set
            ' Legend.NumGLab, so a change here changes the number of legend group entries as well.
            NumSyms = 3
            ResetSD3Symbols()
            ShowMeanSymbols = _YesNo.Yes
            ' In-control and out-of-control symbols share the up-triangle shape and differ only in
            ' color (green versus red).
            LineRenderer.InitializeSymbol(InControlSymbol, _SymbolShapes.UpTriangle, Color.Green)

            'Out of Control symbol

            LineRenderer.InitializeSymbol(OutofControlSymbol, _SymbolShapes.UpTriangle, Color.Red)

            ShowRawDataSymbols = _YesNo.No

            'Raw Data Symbols

            LineRenderer.InitializeSymbol(RawDataSymbol, _SymbolShapes.FilledSquare, 35, Color.Black)

            'Line Value Labels

            LineValLabs.Active = _YesNo.Yes

            ' RefType, the format argument and NumRefVals are all zero, leaving a single
            ' reference-value slot rather than none.
            LineValLabs.RefType = 0
            LineValLabs.Format.ResetDefaults(0)

            'Number of Custom Groups
            LineValLabs.NumRefVals = 0

            ' With NumRefVals at 0 this ReDim yields exactly one element, index 0, which is why
            ' RefVals(0) can be set on the next lines without a bounds error.
            ReDim LineValLabs.RefVals(LineValLabs.NumRefVals)

            'Number of RefVal Labels
            LineValLabs.RefVals(0).RefValTxt.SetCaption(1, "")
            LineValLabs.RefVals(0).RefValTxt.ResetLayout(16)

            '  Initializes variables related to the Plot Line
            '   PlotLines
            '     PlotLine
            '       .Line
            '       .LineAddEnds
            '     PlotLineShade

            'Initialize Size of Plot Lines
            ReDim PlotLines(NumPlotLines)

            ' LineColor is declared outside the loop, so a kind that matches no Case keeps the
            ' color from the previous iteration, or the default Color value on the first pass.
            Dim LineColor As Color
            Dim Pli As LineLabelKind
            ' Index 0 of PlotLines is allocated but skipped; only kinds 1 through NumPlotLines are
            ' configured.
            For Pli = 1 To NumPlotLines
                With PlotLines(Pli)
                    ' Each line starts inactive and only the Cases below switch it on: Mean, SDAvg
                    ' and SD2 always, SD3 and Extra only when DataType is Attribute.
                    .PlotLine.Active = _YesNo.No
                    Select Case Pli
                        Case LineLabelKind.MeanLine
                            .PlotLine.Active = _YesNo.Yes
                            'Mean
                            LineColor = Color.Blue
                        Case LineLabelKind.SDAvgLine
                            .PlotLine.Active = _YesNo.Yes
                            'Avg RBar
                            LineColor = Color.Black
                        Case LineLabelKind.SD1Line
                            'First Sd
                            LineColor = Color.Red
                        Case LineLabelKind.SD2Line
                            'Second Sd
                            .PlotLine.Active = _YesNo.Yes
                            LineColor = Color.Green
                        Case LineLabelKind.SD3Line
                            If Me.DataType = DataKind.Attribute Then
                                'Third Sd
                                .PlotLine.Active = _YesNo.Yes
                            End If
                            LineColor = Color.Orange
                        Case LineLabelKind.LCLLine
                            LineColor = Color.Red
                        Case LineLabelKind.First
                            LineColor = Color.Green
                        Case LineLabelKind.WarningLine
                            LineColor = Color.Blue
                        Case LineLabelKind.ExtraLine
                            If Me.DataType = DataKind.Attribute Then
                                .PlotLine.Active = _YesNo.Yes
                            End If
                            LineColor = Color.Purple
                    End Select
                    ' The line and its shade both take LineColor, so the shade always matches its
                    ' line, with 80 passed as the shade's last argument.
                    .PlotLine.Line.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, LineColor)
                    .PlotLine.LineAddEnds.Initialize(0)
                    'no shade
                    .PlotLineShade.Active = _YesNo.No
                    'shade color
                    .PlotLineShade.Initialize(_ObjectNumType.One, _ObjectFormatSource.SingleBase, LineColor, 80)
                End With
            Next Pli

            DataLabelPosition = LabelPosition.Top

            ' Data labels and data point labels get identical text, layout 14 and activity; only
            ' their positions differ (Top versus Right).
            DataLabel.SetLabelText(0, "")
            DataLabel.ResetLayout(14)
            DataLabel.Active = _YesNo.Yes

            ShowLabelOutsideLimits = _YesNo.Yes
            ShowLabelRuns = _YesNo.No

            'Data Point Label Variables
            DataPointLabelPosition = LabelPosition.Right

            DataPointLabel.SetLabelText(0, "")
            DataPointLabel.ResetLayout(14)
            DataPointLabel.Active = _YesNo.Yes

            'Axis Setup
            '
            '     AxisParms
            '       .Ref
            '       .Line
            '       .LineAddEnds
            '
            'Number of Axes
            ChartHelpers.InitializeAxes(3, Axis)

            ' Each grid array gets two slots: index 1 is styled as a horizontal dark blue line and
            ' index 0 as a vertical dark red line further down.
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            ReDim GridLineStage(1)

            Legend.Initialize()
            Labs.Clear()

            ' PD is prepared here first; the DataHeight, DataWidth, fill and margin assignments
            ' below then overwrite whatever InitPlotData left in those fields.
            InitPlotData(PD)

            Meta.Initialize()

            'Reference Values
            '   Custom Reference Type
            Ex.Custom = 0

            ' Each extent keeps the DataBounds value unless it still equals -1.7E+308; in that
            ' case the fixed fallback is used, so a YMax of -1.7E+308 becomes 50 and a YMin of
            ' -1.7E+308 becomes 0.
            Ex.YMax = If(DataBounds.YMax <> -1.7E+308, DataBounds.YMax, 50)
            Ex.YMin = If(DataBounds.YMin <> -1.7E+308, DataBounds.YMin, 0)
            Ex.XMax = If(DataBounds.XMax <> -1.7E+308, DataBounds.XMax, 50)
            Ex.XMin = If(DataBounds.XMin <> -1.7E+308, DataBounds.XMin, 0)

            'Initialize Order
            NumOrder = 19    'Number of Items Ordered
            ' NumOrder 19 gives 20 slots, and the loop fills them with the identity sequence 0, 1,
            ' …, 19.
            ReDim Order(NumOrder)

            Dim i As Integer
            For i = 0 To NumOrder
                Order(i) = i
            Next

            ' Called only after Order holds its identity sequence.
            SetSubOrder()

            'Extra Line Initialization
            ReDim ExtraLines(1000)
            ReDim ExtraLineAddEnds(1000)

            'Picture Initialization
            PD.DataHeight = 500
            ' Width is derived from height: CInt(1.5 * 500) = 750.
            PD.DataWidth = CInt(1.5 * PD.DataHeight)

            'Picture Background:
            PD.BackgroundFrame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)

            'no added ends
            PD.BackgroundFrameAddEnds.Initialize(0)

            'white background fill
            PD.BackgroundFill.Initialize(Color.White)

            'white interior fill 
            PD.InteriorFill.Initialize(Color.White)

            'no fill transparency 
            PD.BackgroundTransparency = 0
            PD.InteriorTransparency = 0

            'show background fill 
            PD.ShowBackgroundFill = _YesNo.Yes

            'don't show background frame 
            PD.ShowBackgroundFrame = _YesNo.No

            'show interior fill 
            PD.ShowInteriorFill = _YesNo.Yes

            'define margins 
            PD.Margin(2) = 12
            PD.Margin(3) = 12
            PD.Margin(0) = 12
            ' Margin 1 is the only one widened to 30; indices 0, 2 and 3 stay at 12.
            PD.Margin(1) = 30

            'Set defaults for Labels (Titles/Subtitles/Footnote)
            '  Titles
            With Labs.Title1(2)
                ' The main title text is fixed, while the second title below depends on DataType.
                .SetTitleText(1, "Quality Control Chart Overview")
            End With

            Labs.Title1(2).ResetLayout(2)

            ' Only Attribute data gets a second title caption; for every other type it is cleared
            ' with an empty string.
            Select Case Me.DataType
                Case DataKind.Attribute
                    With Labs.Title2(2)
                        .SetTitleText(1, StringTable2.GetText(355407))
                    End With
                Case Else
                    Labs.Title2(2).SetTitleText(0, "")
            End Select

            Labs.Title2(2).ResetLayout(2)

            ' Runs after both title slots have text and layout, so it works from the values just
            ' set.
            ReportTitleLayout.BuildDefaultTitles(Labs)

            'Legend Initialize
            '     .Legend
            '       .GLab
            '---------------------------------------------------------------------------

            Legend.Active = _YesNo.No
            Legend.ActiveOnlyIfMultiGroups = _YesNo.No
            Legend.NumColumns = 0
            Legend.EntryDirection = 0

            ' NumEntryOrder 3 sizes EntryOrder to indices 0 to 3, filled with 0, 1, 2, 3.
            Legend.NumEntryOrder = 3
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)
            Dim j As Integer
            For j = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(j) = j
            Next j

            'White legend background
            Legend.Fill.Initialize(Color.White)

            'Single thin black frame
            Legend.Frame.Initialize(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)

            Legend.FrameAddEnds.Initialize(0)

            Legend.Label.SetCaption(1, "QC Overview")
            Legend.Label.ResetLayout(5)

            Legend.Label2.SetCaption(0, "")
            Legend.Label2.ResetLayout(5)

            Legend.ShiftH = 0
            Legend.ShiftV = 0

            Legend.Width = 200
            Legend.Height = 200

            Legend.Inside = _YesNo.No
            Legend.ShowFill = _YesNo.No
            Legend.ShowFrame = _YesNo.No
            Legend.ShowGroups = _YesNo.Yes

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

            ' Repeats the earlier Inside assignment, so the legend ends up not inside either way.
            Legend.Inside = _YesNo.No

            'no fill transparency
            Legend.Transparency = 0

            Legend.GLabColorSource = 0

            ' GroupOrder gets NumSyms + 1 slots; the loop fills only 1 to NumSyms, so index 0
            ' keeps its default of 0.
            ReDim Legend.GroupOrder(NumSyms)

            Dim k As Integer
            For k = 1 To NumSyms
                Legend.GroupOrder(k) = k
            Next k

            ' GLab is sized from NumSyms, giving four entries (0 to 3); all four are styled as
            ' kind 1, but captions are set below only on 1 to 3.
            Legend.NumGLab = NumSyms

            ReDim Legend.GLab(Legend.NumGLab)

            Dim Num As Integer
            For Num = 0 To Legend.NumGLab
                ChartHelpers.ApplyLegendGroupStyle(1, Num, Legend.GLab(Num))
            Next Num

            Legend.GLabUseActualSymSize = _YesNo.No

            Legend.GLabWidthSource = 0

            Legend.VertSpacingType = 1

            Legend.GLabSymDisplayType = 0

            Legend.GLab(1).TxT.Text = StringTable2.GetText(435014)
            Legend.GLab(2).TxT.Text = StringTable2.GetText(435035)
            Legend.GLab(3).TxT.Text = StringTable2.GetText(99985)

            'set the color source
            Legend.TLabColorSource = 0

            'set the column width source
            Legend.TLabWidthSource = 0

            Dim Lnum2 As Integer

            ' NumTLab 9 gives ten entries, 0 to 9, each styled as kind 2.
            Legend.NumTLab = 0 + 9

            ReDim Legend.TLab(Legend.NumTLab)

            For Lnum2 = 0 To Legend.NumTLab
                ChartHelpers.ApplyLegendGroupStyle(2, Lnum2, Legend.TLab(Lnum2))

                ' Every TLab except index 1 is forced to show; TLab(1) keeps whatever visibility
                ' ApplyLegendGroupStyle gave it.
                If Lnum2 <> 1 Then
                    Legend.TLab(Lnum2).Show = _YesNo.Yes
                End If
            Next Lnum2

            Legend.TLab(2).TxT.Text = "Run Line"

            'individual data is special depending on QC chart being run

            Select Case Me.DataType
                ' TLab(4) is the chart-type caption: BarChart and Attribute each have their own
                ' text, and any other DataType falls through to the individuals caption.
                Case DataKind.BarChart
                    Legend.TLab(4).TxT.Text = "X-Bar - R Chart"
                Case DataKind.Attribute
                    Legend.TLab(4).TxT.Text = "P-Chart"
                Case Else
                    Legend.TLab(4).TxT.Text = "Individuals Chart"
            End Select

            ' Captions 1, 5 and 8 come from different string-table entries for Attribute data than
            ' for all other types; captions 3, 6, 7 and 9 below are the same for every type, and
            ' TLab(0) gets no caption here.
            Select Case Me.DataType
                Case DataKind.Attribute
                    Legend.TLab(1).TxT.Text = StringTable2.GetText(31657)
                    Legend.TLab(5).TxT.Text = StringTable2.GetText(434722)
                    Legend.TLab(8).TxT.Text = StringTable2.GetText(434751)
                Case Else
                    Legend.TLab(1).TxT.Text = StringTable2.GetText(429673)
                    Legend.TLab(5).TxT.Text = StringTable2.GetText(428494)
                    Legend.TLab(8).TxT.Text = StringTable2.GetText(427608)
            End Select

            Legend.TLab(9).TxT.Text = StringTable2.GetText(427350)
            Legend.TLab(3).TxT.Text = StringTable2.GetText(46943)
            Legend.TLab(6).TxT.Text = StringTable2.GetText(428132)
            Legend.TLab(7).TxT.Text = StringTable2.GetText(427870)

            Legend.VLabColorSource = 0

            Legend.VLabWidthSource = 0

            ' VLab and SLab are each sized to two entries (0 and 1), with style kinds 3 and 4
            ' respectively.
            Legend.NumVLab = 0 + 1

            ReDim Legend.VLab(Legend.NumVLab)

            Dim Lnum3 As Integer
            For Lnum3 = 0 To Legend.NumVLab
                ChartHelpers.ApplyLegendGroupStyle(3, Lnum3, Legend.VLab(Lnum3))
            Next Lnum3

            Legend.SLabColorSource = 0

            Legend.SLabUseActualSymSize = _YesNo.Yes

            Legend.SLabDisplayAsSquares = 0

            Legend.NumSLab = 0 + 1

            ReDim Legend.SLab(Legend.NumSLab)

            Dim Lnum4 As Integer
            For Lnum4 = 0 To Legend.NumSLab
                ChartHelpers.ApplyLegendGroupStyle(4, Lnum4, Legend.SLab(Lnum4))
            Next Lnum4

            'Sets up the linetype array-1 since conceptually numbering of line types starts at 1
            NumLines = 0 + 1
            ReDim Line(NumLines)

            Dim l As Integer
            For l = 1 To NumLines
                With Line(l)
                    ' Only Line(1) is initialized, all in red, because the loop runs from 1 to
                    ' NumLines and NumLines is 1.
                    .Initialize( _
                    0, 1, 2, 0, 0, 1, _
                    1, Color.Red, "", "", "", "")
                End With
            Next l

            ' Extra symbols use the Multiple format source, unlike the plot lines and shades
            ' above, which use One or SingleBase.
            ExtraSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.Multiple, 1, Color.Red, 100, 0, 140, 80)


            ' *** GRIDS ***

            With GridLine1(1)
                ' Both horizontal grid lines are inactive by default.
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

            With GridLineStage(0)
                ' The vertical stage grid line is the only grid line switched on; GridLineStage(1)
                ' is allocated but not configured here.
                .Active = 1
                .Txt = ""
                .Line.Initialize(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Initialize(1)
            End With

            'Axes
            Meta.iExtend(0) = 0    'bottom tick extension
            Meta.iExtend(1) = 0    'left tick extension
            ' All four tick extensions have a length of 0 but are marked active, so only the
            ' length needs changing to show one.
            Meta.iExtendActive(0) = 1    'bottom tick extension
            Meta.iExtendActive(1) = 1    'left tick extension

            'extension for top 
            Meta.iExtend(2) = 0

            'extension for right
            Meta.iExtend(3) = 0

            'activate top extension
            Meta.iExtendActive(2) = 1

            'activate right extension
            Meta.iExtendActive(3) = 1

            'Bottom (x) axis
            With Axis(0)
                ' Axes 0 and 3 get an active major tick and a visible axis line, while axes 1 and
                ' 2 get 0 for both.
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
            'Left (x=0) axis
            With Axis(1)
                .Active = 1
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
            'Top (y=y[2] max) axis
            With Axis(2)
                .Active = 1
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
            'Right (x=x[1] max) axis
            With Axis(3)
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

            ' The label text follows the same split: axes 0 and 3 are given 1 as the first
            ' SetTitleText argument, and axes 1 and 2 are given 0.
            Axis(0).Label.SetTitleText(1, "Individual Data")
            Axis(0).Label.ResetLayout(6)
            Axis(1).Label.SetTitleText(0, "Individual Data")
            Axis(1).Label.ResetLayout(7)

            Axis(2).Label.SetTitleText(0, StringTable2.GetText(531658))
            Axis(2).Label.ResetLayout(9)
            Axis(3).Label.SetTitleText(1, StringTable2.GetText(531658))
            Axis(3).Label.ResetLayout(9)

            'Bottom (x) axis
            With Axis(0)
                ' Axis(0).Ref must be fully built before the Clone below, because Axis(1) starts
                ' from whatever this block leaves in it.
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

                .Ref.MinHold = ""    'Minimum Value Holder
                .Ref.MaxHold = ""    'Maximum Value Holder
                .Ref.MaxLineStr = ""    'Maximum Line Holder
                .Ref.MaxRefPtStr = ""    'Maximum Reference Point Holder
                .Ref.MinLineStr = ""    'Minimum Line Holder
                .Ref.MinRefPtStr = ""    'Minimum Reference Point Holder
                With .Ref.Label
                    .SetCaption(1, "")
                    .ResetLayout(4)
                End With
                ' The bottom axis reference format comes from YNumFormat, while Axis(3) further
                ' down uses XNumFormat.
                .Ref.Format.ResetDefaults(YNumFormat)
                .Ref.Characters = 8
                .Ref.NumRefs = 0    'Zero indicates 'No Holding Button' in dialog

                ' NumRefs 0 makes RefValue and RefLab each a single element at index 0, which is
                ' then zeroed and blanked.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With
            '
            ''Left (x=0) axis
            Axis(1).Ref = CType(Axis(0).Ref.Clone(), ChartStructures.RefStructure)

            ' After the clone, Axis(1) overrides only the alignment and activity, so its reference
            ' is hidden while its scale settings match Axis(0).
            Axis(1).Ref.Label.HortAlign(0) = 0
            Axis(1).Ref.Label.HortAlign(1) = 0
            Axis(1).Ref.Active = 0
            Axis(1).Ref.Label.Active = 0

            With Axis(3)
                '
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
                With .Ref.Label
                    .SetCaption(1, "")
                    .ResetLayout(12)
                End With
                ' Axis(3) repeats the bottom axis settings except for label layout 12 and the
                ' XNumFormat format, and then serves as the clone source for Axis(2).
                .Ref.Format.ResetDefaults(XNumFormat)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                'Zero indicates 'No Holding Button' in dialog
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With

            'Top (y=y[2] max) axis
            Axis(2).Ref = CType(Axis(3).Ref.Clone(), ChartStructures.RefStructure)

            ' Axis(2) mirrors Axis(1): it copies its partner's reference settings and then hides
            ' both the reference and its label.
            Axis(2).Ref.Active = 0
            Axis(2).Ref.Label.Active = 0

            ' Axes 0 and 1 pass 0 to the major and minor grid initializers, and axes 2 and 3 pass
            ' 1.
            Axis(0).GridMajor.Initialize(0)
            Axis(0).GridMinor.Initialize(0)

            Axis(1).GridMajor.Initialize(0)
            Axis(1).GridMinor.Initialize(0)

            Axis(2).GridMajor.Initialize(1)
            Axis(2).GridMinor.Initialize(1)

            Axis(3).GridMajor.Initialize(1)
            Axis(3).GridMinor.Initialize(1)

            ' These assignments run after Initialize, so every axis ends with its major grid off
            ' no matter what Initialize chose; minor grids are left as Initialize set them.
            Axis(0).GridMajor.Active = _YesNo.No
            Axis(1).GridMajor.Active = _YesNo.No
            Axis(2).GridMajor.Active = _YesNo.No
            Axis(3).GridMajor.Active = _YesNo.No
        End Sub

#End Region


    End Structure

#End Region

End Module
End Namespace
