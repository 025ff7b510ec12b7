' Fills every setting of a scatter-plot chart structure with its starting values for one plot
' subtype. The single Initialize routine takes the subtype code d and stores it in PlotSubType. It
' then branches on that code, sometimes as a raw integer and sometimes as named _PlotSubType
' values, to choose data limits, group counts, symbol styles, which fitted lines and fills start
' active, legend contents and axis scaling. Arrays are sized first, through ReDim and the
' AllocateArrays helpers, because nearly every later step writes into fixed indexes of them. The
' locals GT and i each carry a value between steps before being reused as loop counters, so the
' order of the steps matters.
Option Strict Off
Option Explicit On
Imports BRAVATRO

Namespace Charting
Partial Module ChartStructures
Partial Public Structure ScatterPlotType
	Implements System.ICloneable
	
	''' <summary>
	''' Resets the structure from scratch for subtype d. Because the type is a Structure, the
	''' changes land on whichever variable or array element the call is made on, so calling it on a
	''' temporary copy leaves the stored chart untouched. Every branch below compares against d or
	''' PlotSubType, which hold the same value after the first assignment.
	''' </summary>
	Friend Sub Initialize(ByVal d As Integer)
        PlotSubType = d
        ' Later steps index Axis(0) through Axis(3) directly, for DataBar, Ref and Grid settings,
        ' so this call must run before them and leave at least four entries.
        ChartHelpers.InitializeAxes(3, Axis)
        ' ReDim with upper bound 1 gives two entries each. Index 0 is set up later as a vertical
        ' line and index 1 as a horizontal one.
        ReDim GridLine1(1)
        ReDim GridLine2(1)
        ' The Legend, Labs, PlotData and Meta arrays must exist before the fixed-index writes
        ' further down, such as Legend.MarginInside(0..3), PlotData.Margin(0..3) and
        ' Meta.iExtend(0..3).
        Legend.AllocateArrays()
        Labs.AllocateArrays()
        PlotData.AllocateArrays()
        ' Upper bound 3 yields four entries, indexes 0 through 3, the same span used for Axis and
        ' for DataTick.
        ReDim DataBar(3)
        ReDim DataLine(3)
        ReDim DataTick(3)
        Meta.AllocateArrays()

        'Extra
        DataLimits.Version = 0
        ' These defaults apply to every subtype: 20 points per group and both ranges 0 to 100.
        ' They must come before the subtype switch below, which overrides only some of them. For
        ' ResidvsX, for example, the Y range becomes -10 to 10 while X stays 0 to 100.
        DataLimits.NumPointsPerGroup = 20
        DataLimits.XMin = 0
        DataLimits.XMax = 100
        DataLimits.XIntsOnly = 0
        DataLimits.YMin = 0
        DataLimits.YMax = 100
        DataLimits.YIntsOnly = 0

        'Line45
        Select Case d
            ' Only the d values 18 and 23 start with Line45 active; every other value leaves it
            ' off.
            Case 18
                Line45.Active = 1
            Case 23
                Line45.Active = 1
            Case Else
                Line45.Active = 0
        End Select
        Line45.Txt = ""

        ' Line45's line and end settings are initialized whether or not it starts active, so
        ' enabling it later shows a black line of width argument 1.
        Line45.Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, System.Drawing.Color.Black)
        Line45.LineAddEnds.Initialize(1)

        'Line45 Fill
        Dim Fill As FillStructure
        ' The Line45 fill starts active only for d = 18, a narrower set than the line itself,
        ' which is also active for 23.
        If d = 18 Then
            Line45FillActive = 1
        Else
            Line45FillActive = 0
        End If
        ' Direction 3, transparency 80 and the blue color are set regardless of the active flag,
        ' so a fill switched on later uses them.
        Line45FillDirection = 3
        Line45FillTransparency = 80
        Line45Fill.Initialize(System.Drawing.Color.Blue)

        'Groups used for symbols and colors
        Dim GT As Integer
        ' GT is the group value handed to Symbols.Initialize and ExtraSymbols.Initialize further
        ' down. It is 0 for the one-group subtypes and 2 for the others, while NumGroups sets how
        ' many groups the starting data has. Any subtype not listed falls to Case Else with GT 0
        ' and one group.
        Select Case PlotSubType
            Case Enums._PlotSubType.PCA, Enums._PlotSubType.OneGroupConnected, Enums._PlotSubType.OneGroupTrendLine
                GT = 0
                DataLimits.NumGroups = 1
            Case Enums._PlotSubType.NonDetects, Enums._PlotSubType.LagPlot
                GT = 2
                DataLimits.NumGroups = 3
            Case Enums._PlotSubType.BoxCoxLambda
                GT = 2
                DataLimits.NumGroups = 5
            Case Enums._PlotSubType.L_Abbe, Enums._PlotSubType.Radial, Enums._PlotSubType.DiagonalLine
                GT = 2
                DataLimits.NumGroups = 3
            Case Enums._PlotSubType.ManyGroups, Enums._PlotSubType.ManyGroupsConnected, Enums._PlotSubType.ManyGroupsTrendLine, Enums._PlotSubType.ManyGroupsTrendLineNoLegend
                GT = 2
                DataLimits.NumGroups = 3
            ' Residual subtypes keep a single group but center the Y range on zero, from -10 to
            ' 10, leaving X at the default 0 to 100.
            Case Enums._PlotSubType.ResidvsX, Enums._PlotSubType.RStudentvsX, Enums._PlotSubType.ResidvsRow, Enums._PlotSubType.ResidvsXwMdlwLoess, Enums._PlotSubType.ResidvsXwLoess
                GT = 2
                DataLimits.NumGroups = 1
                DataLimits.YMin = -10
                DataLimits.YMax = 10
            ' RidgeReg and VIF both narrow X to 0.00001 through 1 and use 10 points in each of 5
            ' groups. VIF also keeps Y strictly positive, from 0.01 to 800, matching the Scale 2
            ' setting that VIF gives to all four axes further down.
            Case Enums._PlotSubType.RidgeReg
                GT = 2
                DataLimits.NumGroups = 5
                DataLimits.YMin = -2
                DataLimits.YMax = 2
                DataLimits.XMin = 0.00001
                DataLimits.XMax = 1
                DataLimits.NumPointsPerGroup = 10
            Case Enums._PlotSubType.VIF
                GT = 2
                DataLimits.NumGroups = 5
                DataLimits.YMin = 0.01
                DataLimits.YMax = 800
                DataLimits.XMin = 0.00001
                DataLimits.XMax = 1
                DataLimits.NumPointsPerGroup = 10
            Case Else
                GT = 0
                DataLimits.NumGroups = 1
        End Select

        'PaintListBoxOrder
        NumPaintListBoxOrder = 48
        ' ReDim with upper bound 48 creates 49 slots, and the loop fills them with the identity
        ' order 0, 1, ..., 48.
        ReDim PaintListBoxOrder(NumPaintListBoxOrder)
        Dim j As Integer
        For j = 0 To NumPaintListBoxOrder
            PaintListBoxOrder(j) = j
        Next

        'ExtraLines
        ReDim ExtraLines(1000)
        ' Upper bound 1000 gives 1001 slots each for ExtraLines and ExtraLineAddEnds. They are
        ' sized here, but this routine fills none of them.
        ReDim ExtraLineAddEnds(1000)

        'PD
        PlotData.DataWidth = 500
        ' The plotting area starts at 500 by 500.
        PlotData.DataHeight = 500
        ' The frame is configured even though ShowBackgroundFrame is set to 0 below, so at first
        ' only the white background and interior fills are shown.
        PlotData.BackgroundFrame.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 4, System.Drawing.Color.Black)
        PlotData.BackgroundFrameAddEnds.Initialize(0)
        PlotData.BackgroundFill.Initialize(System.Drawing.Color.White)
        PlotData.InteriorFill.Initialize(System.Drawing.Color.White)
        PlotData.BackgroundTransparency = 0
        PlotData.InteriorTransparency = 0
        PlotData.ShowBackgroundFill = 1
        PlotData.ShowBackgroundFrame = 0
        PlotData.ShowInteriorFill = 1

        'Symbols
        Symbols.Initialize(1, Enums._ObjectNumType.Group, GT, 0, System.Drawing.Color.White, 100, 1, 140, 80)

        'Special Symbols for Function Objects
        Select Case d

            Case 22
                ' For d = 22 the first five symbol groups are restyled after Symbols.Initialize
                ' has applied its defaults, so these values replace them. This relies on
                ' Symbols.Group holding at least indexes 1 through 5.
                With Symbols.Group(1)
                    .Shape.Value = -3
                    .Fill.SolidColor = System.Drawing.Color.Blue
                    .PcntSize = 80
                    .BorderWidth = 0
                End With
                With Symbols.Group(2)
                    .Shape.Value = -1
                    .Fill.SolidColor = System.Drawing.Color.Red
                    .PcntSize = 60
                    .BorderWidth = 0
                End With
                With Symbols.Group(3)
                    .Shape.Value = -3
                    .Fill.SolidColor = System.Drawing.Color.Red
                    .PcntSize = 80
                    .BorderWidth = 2
                    .BorderColor = System.Drawing.Color.Blue
                End With
                With Symbols.Group(4)
                    .Shape.Value = -3
                    .Fill.SolidColor = System.Drawing.Color.Red
                    .PcntSize = 80
                    .BorderWidth = 0
                End With
                With Symbols.Group(5)
                    .Shape.Value = -25
                    .Fill.SolidColor = System.Drawing.Color.Red
                    .PcntSize = 120
                    .BorderWidth = 0
                End With
        End Select

        ' This is the last use of GT as the group value. From the legend code onward, GT is reused
        ' as a plain loop counter, so moving this call lower would pass the wrong number.
        ExtraSymbols.Initialize(1, Enums._ObjectNumType.One, GT, 1, System.Drawing.Color.Red, 100, 1, 140, 80)
        ' NumSyms comes from report settings rather than from the subtype, and it sizes
        ' Legend.GroupOrder and Legend.GLab below.
        NumSyms = ReportSettings.NumFunctionSymbols

        Select Case d
            ' For d = 19, symbols are hidden and data labels are shown at position 0, with 1 as
            ' the first SetLabelText argument. Every other d shows symbols, with labels off at
            ' position 4.
            Case 19
                Symbols.ShowSymbols = 0
                DataLabel.Active = 1
                DataLabelPosition = 0
                DataLabel.SetLabelText(1, "")
            Case Else
                Symbols.ShowSymbols = 1
                DataLabel.Active = 0
                DataLabelPosition = 4
                DataLabel.SetLabelText(0, "")
        End Select
        ' Margin indexes 0, 2 and 3 get 12, while index 1 gets 30.
        PlotData.Margin(2) = 12
        PlotData.Margin(3) = 12
        PlotData.Margin(0) = 12
        PlotData.Margin(1) = 30
        DataLabel.ResetLayout(14)
        DataLabelOverrideColor = 0
        DataLabelOverrideSize = 0

        ' These two titles are set before BuildDefaultTitles receives Labs, so that call sees them
        ' already in place.
        Labs.Title1(2).SetTitle(1, StringTable2.GetText(531651))
        Labs.Title1(2).ResetLayout(2)
        Labs.Title2(2).SetTitle(1, StringTable2.GetText(355407))
        Labs.Title2(2).ResetLayout(2)

        ReportTitleLayout.BuildDefaultTitles(Labs)

        Select Case PlotSubType
            ' Because this runs after BuildDefaultTitles, the Title1(3) text set here takes
            ' precedence over anything that call wrote to the same slot. It applies only to
            ' ResidvsXwMdlwLoess.
            Case Enums._PlotSubType.ResidvsXwMdlwLoess
                Labs.Title1(3).SetTitle(1, StringTable2.GetText(533978))
                Labs.Title1(3).ResetLayout(2)
        End Select

        Select Case PlotSubType
            ' The legend starts off for OneGroupConnected, OneGroupTrendLine and
            ' ManyGroupsTrendLineNoLegend. Every other subtype starts with both Active and
            ' ActiveOnlyIfMultiGroups set to 1.
            Case Enums._PlotSubType.OneGroupConnected, Enums._PlotSubType.OneGroupTrendLine, Enums._PlotSubType.ManyGroupsTrendLineNoLegend
                Legend.Active = 0
                Legend.ActiveOnlyIfMultiGroups = 0
            Case Else
                Legend.Active = 1
                Legend.ActiveOnlyIfMultiGroups = 1
        End Select
        Legend.NumColumns = 0
        Legend.EntryDirection = 0
        Legend.NumEntryOrder = 3
        ' NumEntryOrder 3 gives four entries holding 0, 1, 2 and 3 in order. GT is now only a loop
        ' counter.
        ReDim Legend.EntryOrder(Legend.NumEntryOrder)
        For GT = 0 To Legend.NumEntryOrder
            Legend.EntryOrder(GT) = GT
        Next
        Legend.Fill.Initialize(System.Drawing.Color.Fuchsia)
        Legend.Frame.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, System.Drawing.Color.Blue)
        Legend.FrameAddEnds.Initialize(0)
        Legend.Label.SetLabel(1, StringTable2.GetText(531665))
        Legend.Label.ResetLayout(5)
        Legend.Label2.SetLabel(0, StringTable2.GetText(24828))
        Legend.Label2.ResetLayout(5)
        Legend.ShiftH = 0
        Legend.ShiftV = 0
        ' The legend box starts at 200 by 200, with Inside, ShowFill and ShowFrame all 0. The
        ' fuchsia fill and blue frame configured above are therefore present but not shown.
        Legend.Width = 200
        Legend.Height = 200
        Legend.Inside = 0
        Legend.ShowFill = 0
        Legend.ShowFrame = 0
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
        Legend.SpacingAfter = 0
        Legend.SpacingBefore = 5
        Legend.Order = 0
        Legend.Position = 10
        Legend.Inside = 0
        Legend.Transparency = 0
        Legend.GLabColorSource = 0
        ' GroupOrder has slots 0 through NumSyms, but the loop fills only 1 through NumSyms with
        ' the identity order, leaving slot 0 untouched.
        ReDim Legend.GroupOrder(NumSyms)
        For GT = 1 To NumSyms
            Legend.GroupOrder(GT) = GT
        Next

        Select Case d
            ' For d = 22 the first five legend positions are reordered to show groups 5, 3, 4, 1,
            ' 2. This writes indexes 1 through 5, so NumSyms must be at least 5, or the assignment
            ' raises an index-out-of-range error.
            Case 22
                Legend.GroupOrder(1) = 5
                Legend.GroupOrder(2) = 3
                Legend.GroupOrder(3) = 4
                Legend.GroupOrder(4) = 1
                Legend.GroupOrder(5) = 2
        End Select
        Legend.NumGLab = NumSyms
        ReDim Legend.GLab(Legend.NumGLab)
        ' Unlike the GroupOrder loop, this loop styles index 0 as well, so all NumSyms + 1 entries
        ' get group-label styling.
        For GT = 0 To Legend.NumGLab
            ChartHelpers.ApplyLegendGroupStyle(1, GT, Legend.GLab(GT))
        Next

        Select Case d
            Case 22
                ' For d = 22 the second group label is hidden and GLabUseActualSymSize is 0. Every
                ' other d sets it to 1.
                Legend.GLab(2).Show = 0
                Legend.GLabUseActualSymSize = 0
            Case Else
                Legend.GLabUseActualSymSize = 1
        End Select
        Legend.VertSpacingType = 1
        Legend.GLabSymDisplayType = 0
        Legend.TLabColorSource = 0
        Legend.TLabWidthSource = 0
        ' TLab gets 18 slots, 0 through 17. The loop styles all of them, and the texts assigned
        ' after it fill only 1 through 17.
        Legend.NumTLab = 17
        ReDim Legend.TLab(Legend.NumTLab)
        For GT = 0 To Legend.NumTLab
            ChartHelpers.ApplyLegendGroupStyle(2, GT, Legend.TLab(GT))
        Next
        Legend.VLabColorSource = 0
        Legend.VLabWidthSource = 0
        ' VLab and SLab each get two slots, 0 and 1. Each label kind passes its own first
        ' argument, from 1 to 4, to ApplyLegendGroupStyle.
        Legend.NumVLab = 1
        ReDim Legend.VLab(Legend.NumVLab)
        For GT = 0 To Legend.NumVLab
            ChartHelpers.ApplyLegendGroupStyle(3, GT, Legend.VLab(GT))
        Next
        Legend.SLabColorSource = 0
        Legend.SLabUseActualSymSize = 1
        Legend.SLabDisplayAsSquares = 0
        Legend.NumSLab = 1
        ReDim Legend.SLab(Legend.NumSLab)
        For GT = 0 To Legend.NumSLab
            ChartHelpers.ApplyLegendGroupStyle(4, GT, Legend.SLab(GT))
        Next

        ' Texts are looked up in the string table by id. Slot 0 receives no text here.
        Legend.TLab(1).TxT.Text = StringTable2.GetText(534349)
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

        'Line

        NumLines = 1

        ' ReDim Line(1) creates slots 0 and 1, and the loop initializes only slot 1, in red.
        ReDim Line(NumLines)
        For GT = 1 To NumLines
            Line(GT).Initialize( _
             0, 1, 2, 0, 0, _
             1, 1, System.Drawing.Color.Red, "", "", "", "")
        Next

        'DataBar
        Axis(0).DataBar.Active = 0
        ' The DataBar flags inside all four axes start at 0. The separate DataBar array entries
        ' are styled further below.
        Axis(1).DataBar.Active = 0
        Axis(2).DataBar.Active = 0
        Axis(3).DataBar.Active = 0

        'DataLine

        With DataLine(0)
            ' All four DataLine entries start inactive. Entries 0 and 1 pass 0 as the third
            ' InitGroups argument and entries 2 and 3 pass 1, the same split used by MeanLineVert
            ' (0) and MeanLineHort (1).
            .Active = 0
            .Line.InitGroups( _
              Enums._ObjectNumType.Group, _
              Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(0)
        End With
        With DataLine(1)
            .Active = 0
            .Line.InitGroups( _
              Enums._ObjectNumType.Group, _
              Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(0)
        End With
        With DataLine(2)
            .Active = 0
            .Line.InitGroups( _
              Enums._ObjectNumType.Group, _
              Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(0)
        End With
        With DataLine(3)
            .Active = 0
            .Line.InitGroups( _
              Enums._ObjectNumType.Group, _
              Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(0)
        End With

        Dim i As Integer
        ' i holds black as a packed ARGB integer and is passed as the second argument to each
        ' DataBar.Initialize. It stays unchanged until it is reused as a loop counter at the end
        ' of the routine.
        i = System.Drawing.Color.Black.ToArgb()
        ' Fill is reinitialized before each call, so the four bars receive blue, red, green and
        ' yellow in turn, with every other argument identical.
        Fill.Initialize(System.Drawing.Color.Blue)
        DataBar(0).Initialize(0, i, 0, 2, 1, Fill, 0, 2, 10)
        Fill.Initialize(System.Drawing.Color.Red)
        DataBar(1).Initialize(0, i, 0, 2, 1, Fill, 0, 2, 10)
        Fill.Initialize(System.Drawing.Color.Green)
        DataBar(2).Initialize(0, i, 0, 2, 1, Fill, 0, 2, 10)
        Fill.Initialize(System.Drawing.Color.Yellow)
        DataBar(3).Initialize(0, i, 0, 2, 1, Fill, 0, 2, 10)

        'Grid

        With GridLine1(1)
            ' The horizontal GridLine1(1) starts active, with a string-table text, for the
            ' residual subtypes and RidgeReg. Other subtypes leave it off with empty text. The
            ' vertical lines at index 0 and GridLine2(1) always start off.
            Select Case PlotSubType
                Case Enums._PlotSubType.ResidvsX, Enums._PlotSubType.RStudentvsX, Enums._PlotSubType.ResidvsRow, Enums._PlotSubType.ResidvsXwMdlwLoess, Enums._PlotSubType.ResidvsXwLoess
                    .Active = 1
                    .Txt = StringTable2.GetText(5584)
                Case Enums._PlotSubType.RidgeReg
                    .Active = 1
                    .Txt = StringTable2.GetText(5584)
                Case Else
                    .Active = 0
                    .Txt = ""
            End Select
            .Line.Initialize( _
              Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, System.Drawing.Color.DarkBlue)
            .LineAddEnds.Initialize(1)
        End With

        With GridLine2(1)
            .Active = 0
            .Txt = ""
            .Line.Initialize( _
              Enums._ObjectNumType.One, Enums._LineDirection.Horizontal, 1, System.Drawing.Color.DarkBlue)
            .LineAddEnds.Initialize(1)
        End With
        With GridLine1(0)
            .Active = 0
            .Txt = ""
            .Line.Initialize( _
              Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.DarkRed)
            .LineAddEnds.Initialize(1)
        End With
        With GridLine2(0)
            .Active = 0
            .Txt = ""
            .Line.Initialize( _
              Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.DarkRed)
            .LineAddEnds.Initialize(1)
        End With


        ' d = 19 is the only value that sets NoIntercept. The same value also turns on RegLine,
        ' data labels in place of symbols, and CLIndFill.
        Select Case d
            Case 19
                NoIntercept = 1
            Case Else
                NoIntercept = 0
        End Select

        'RegLine
        Select Case d
            ' The regression line starts active for the d values 15, 16, 17 and 19 only.
            Case 15, 16, 17
                RegLine.Active = 1
            Case 19
                RegLine.Active = 1
            Case Else
                RegLine.Active = 0
        End Select
        ' The fitted-line objects from here through Poly share the same InitGroups arguments
        ' except for color. Each one other than RegLine starts inactive.
        RegLine.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        RegLine.LineAddEnds.Initialize(0)
        RegLine.Option1 = 0


        'RobRegM
        RobRegM.Active = 0
        RobRegM.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        RobRegM.LineAddEnds.Initialize(0)
        RobRegM.Option1 = 0

        'RobRegQ
        RobRegQ.Active = 0
        RobRegQ.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        RobRegQ.LineAddEnds.Initialize(0)
        RobRegQ.Option1 = 0

        'LinRegXY
        LinRegXY.Active = 0
        LinRegXY.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Blue)

        LinRegXY.LineAddEnds.Initialize(0)
        LinRegXY.Option1 = 0

        'OrthigonalRegression
        OrthReg.Active = 0
        OrthReg.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.DarkGreen)

        OrthReg.LineAddEnds.Initialize(0)
        OrthReg.Option1 = 0


        'ResidLine
        ResidLine.Active = 0
        ResidLine.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        ResidLine.LineAddEnds.Initialize(1)
        'Polynomial
        Poly.Active = 0
        Poly.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        Poly.LineAddEnds.Initialize(0)
        Poly.NumCalcs = 200
        Poly.Option1 = 2

        Select Case d
            Case 19
                ConfidenceIndividual.Active = 1
            Case Else
                ConfidenceIndividual.Active = 0
        End Select
        'CLInd
        ConfidenceIndividual.Active = 0
        ConfidenceIndividual.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        ConfidenceIndividual.LineAddEnds.Initialize(0)
        ConfidenceIndividual.NumCalcs = 200
        ConfidenceIndividual.Alpha = 0.05

        'CLMean
        CLMean.Active = 0
        CLMean.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)
        CLMean.LineAddEnds.Initialize(0)
        CLMean.NumCalcs = 200
        CLMean.Alpha = 0.05
        'ConfidenceBand
        ConBand.Active = 0
        ' ConBand and ProbEllipse differ from the two black interval objects only in color, gray
        ' and green. All four use 200 calculation points and Alpha 0.05.
        ConBand.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Gray)
        ConBand.LineAddEnds.Initialize(0)
        ConBand.NumCalcs = 200
        ConBand.Alpha = 0.05
        'ProbEllipse
        ProbEllipse.Active = 0
        ProbEllipse.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Green)
        ProbEllipse.LineAddEnds.Initialize(0)
        ProbEllipse.NumCalcs = 200
        ProbEllipse.Alpha = 0.05

        Select Case d
            Case 19
                CLIndFill.Active = Enums._YesNo.Yes
            Case Else
                CLIndFill.Active = Enums._YesNo.No
        End Select
        'CLIndFill
        CLIndFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)

        'CLMeanFill
        CLMeanFill.Active = Enums._YesNo.No
        ' Every fill in this run is initialized yellow with 80 as the last argument. Only
        ' CLIndFill, for d = 19, and ConnFill, for d = 22, can start active.
        CLMeanFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'ConBandFill
        ConBandFill.Active = Enums._YesNo.No
        ConBandFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'ProbEllipseFill
        ProbEllipseFill.Active = Enums._YesNo.No
        ProbEllipseFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'RegFill
        RegFill.Active = Enums._YesNo.No
        RegFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'PolyFill
        PolyFill.Active = Enums._YesNo.No
        PolyFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'LoessFill
        LoessFill.Active = Enums._YesNo.No
        LoessFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)

        'SplineFill
        SplineFill.Active = Enums._YesNo.No
        SplineFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'MedSmoothFill
        MedSmoothFill.Active = Enums._YesNo.No
        MedSmoothFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)
        'ConnFill

        Select Case d
            Case 22
                ConnFill.Active = Enums._YesNo.Yes
            Case Else
                ConnFill.Active = Enums._YesNo.No
        End Select
        ConnFill.Initialize(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, System.Drawing.Color.Yellow, 80)

        Select Case d
            Case 22
                ' For d = 22, ConnFill switches to the Multiple format source and its first two
                ' groups are recolored blue and red. This comes after ConnFill.Initialize so that
                ' call's yellow default does not replace them.
                ConnFill.FormatSource = Enums._ObjectFormatSource.Multiple
                ConnFill.Group(1).Fill.SolidColor = System.Drawing.Color.Blue
                ConnFill.Group(2).Fill.SolidColor = System.Drawing.Color.Red
        End Select

        'Loess
        Select Case PlotSubType
            ' Loess starts active only for the two loess residual subtypes. It uses 100
            ' calculation points, half the 200 given to MedSmooth and Spline, and Option1 40.
            Case Enums._PlotSubType.ResidvsXwMdlwLoess, Enums._PlotSubType.ResidvsXwLoess
                Loess.Active = 1
            Case Else
                Loess.Active = 0
        End Select
        Loess.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        Loess.LineAddEnds.Initialize(0)
        Loess.NumCalcs = 100
        Loess.Option1 = 40
        Loess.Option2 = 1
        Loess.Option3 = 0
        'MedSmooth
        MedSmooth.Active = 0
        MedSmooth.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        MedSmooth.LineAddEnds.Initialize(0)
        MedSmooth.NumCalcs = 200
        MedSmooth.Option1 = 5

        'Spline
        Spline.Active = 0
        Spline.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        Spline.LineAddEnds.Initialize(0)
        Spline.NumCalcs = 200
        Spline.Option1 = 0
        ' Connecting lines start active for RidgeReg, VIF, ManyGroupsConnected and
        ' OneGroupConnected. Every other subtype starts without them.
        Select Case PlotSubType
            Case Enums._PlotSubType.RidgeReg, Enums._PlotSubType.VIF, Enums._PlotSubType.ManyGroupsConnected, Enums._PlotSubType.OneGroupConnected
                ConnLine.Active = 1
            Case Enums._PlotSubType.BoxCoxLambda
                ConnLine.Active = 0
            Case Else
                ConnLine.Active = 0
        End Select
        ConnLine.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 2, 0, 0, 1, 1, System.Drawing.Color.Black)

        ConnLine.LineAddEnds.Initialize(0)
        ConnLine.Option1 = 1

        'MeanVert
        MeanLineVert.Active = 0
        MeanLineVert.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 0, 0, 0, 1, 1, System.Drawing.Color.Black)

        MeanLineVert.LineAddEnds.Initialize(0)
        'MeanHort
        MeanLineHort.Active = 0
        MeanLineHort.Line.InitGroups(Enums._ObjectNumType.Group, Enums._ObjectFormatSource.Group, 1, 0, 0, 1, 1, System.Drawing.Color.Black)

        MeanLineHort.LineAddEnds.Initialize(0)
        ' These writes rely on Meta.AllocateArrays at the top having created indexes 0 through 3.
        ' All four extents start at 0 with their active flags at 1.
        Meta.iExtend(0) = 0
        Meta.iExtend(1) = 0
        Meta.iExtendActive(0) = 1
        Meta.iExtendActive(1) = 1
        Meta.iExtend(2) = 0
        Meta.iExtend(3) = 0
        Meta.iExtendActive(2) = 1
        Meta.iExtendActive(3) = 1
        ' All four data ticks get identical starting settings, one for each index of the
        ' four-entry DataTick array.
        DataTick(0).Initialize(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        DataTick(1).Initialize(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        DataTick(2).Initialize(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)
        DataTick(3).Initialize(0, Enums._ObjectFormatSource.Group, 1, 4, 0, System.Drawing.Color.Black)

        'Axis
        With Axis(0)
            ' Of the four axes, only Axis(0) and Axis(3) start active, with visible lines and 1 as
            ' the first TickMajor argument. Axis(1) and Axis(2) start inactive, with 0 there.
            .Active = 1
            .CrossesAxis = ""
            .TickMajor.Initialize(1, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Initialize(0, 1, 3, 0, System.Drawing.Color.Black)

            ' VIF gets Scale 2 with LogFormat 1 on this axis and on Axis(1), while RidgeReg gets
            ' it only on Axis(2) and Axis(3). Every other subtype uses Scale 1 and LogFormat 0,
            ' and LogBaseId is 8 in all cases.
            Select Case PlotSubType
                Case Enums._PlotSubType.VIF
                    .Scale = 2
                    .LogBaseId = 8
                    .LogFormat = 1
                Case Else
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
            End Select

            .Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(1)
            .Line.Active = 1
        End With
        With Axis(1)
            .Active = 0
            .CrossesAxis = ""
            .TickMajor.Initialize(0, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Initialize(0, 1, 3, 0, System.Drawing.Color.Black)
            Select Case PlotSubType
                Case Enums._PlotSubType.VIF
                    .Scale = 2
                    .LogBaseId = 8
                    .LogFormat = 1
                Case Else
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
            End Select

            .Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(1)
            .Line.Active = 0
        End With
        With Axis(2)
            .Active = 0
            .CrossesAxis = ""
            .TickMajor.Initialize(0, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Initialize(0, 1, 3, 0, System.Drawing.Color.Black)

            Select Case PlotSubType
                Case Enums._PlotSubType.RidgeReg, Enums._PlotSubType.VIF
                    .Scale = 2
                    .LogBaseId = 8
                    .LogFormat = 1
                Case Else
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
            End Select

            .Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(1)
            .Line.Active = 0
        End With
        With Axis(3)
            .Active = 1
            .CrossesAxis = ""
            .TickMajor.Initialize(1, 1, 6, 0, System.Drawing.Color.Black)
            .TickMinor.Initialize(0, 1, 3, 0, System.Drawing.Color.Black)

            Select Case PlotSubType
                Case Enums._PlotSubType.RidgeReg, Enums._PlotSubType.VIF
                    .Scale = 2
                    .LogBaseId = 8
                    .LogFormat = 1
                Case Else
                    .Scale = 1
                    .LogBaseId = 8
                    .LogFormat = 0
            End Select

            .Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Vertical, 1, System.Drawing.Color.Black)
            .LineAddEnds.Initialize(1)
            .Line.Active = 1
        End With
        ' Axis(0) and Axis(1) share one title text and Axis(2) and Axis(3) share another. Only
        ' Axis(0) and Axis(3) pass 1 as the first SetTitle argument.
        Axis(0).Label.SetTitle(1, StringTable2.GetText(339243))
        Axis(0).Label.ResetLayout(6)
        Axis(1).Label.SetTitle(0, StringTable2.GetText(339243))
        Axis(1).Label.ResetLayout(7)
        Axis(2).Label.SetTitle(0, StringTable2.GetText(531658))
        Axis(2).Label.ResetLayout(9)
        Axis(3).Label.SetTitle(1, StringTable2.GetText(531658))
        Axis(3).Label.ResetLayout(9)

        'Reference Lines
        With Axis(0)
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
            .Ref.Label.SetLabel(1, "")
            .Ref.Label.ResetLayout(11)
            .Ref.Format.ResetDefaults(0)
            .Ref.Characters = 8
            .Ref.NumRefs = 0
            ' NumRefs 0 still sizes both arrays to one slot, index 0, which is then cleared.
            ReDim .Ref.RefValue(.Ref.NumRefs)
            ReDim .Ref.RefLab(.Ref.NumRefs)
            .Ref.RefValue(0) = 0
            .Ref.RefLab(0) = ""
        End With
        ' Axis(1) starts as a clone of the finished Axis(0) reference settings, so Axis(0).Ref
        ' must be filled in first. The copy then gets both horizontal alignments set to 0 and is
        ' turned off along with its label.
        Axis(1).Ref = CType(Axis(0).Ref.Clone(), RefStructure)
        Axis(1).Ref.Label.HortAlign(0) = 0
        Axis(1).Ref.Label.HortAlign(1) = 0
        Axis(1).Ref.Active = 0
        Axis(1).Ref.Label.Active = 0

        With Axis(3)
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
            .Ref.Label.SetLabel(1, "")
            .Ref.Label.ResetLayout(12)
            .Ref.Format.ResetDefaults(0)
            .Ref.Characters = 8
            .Ref.NumRefs = 0
            ReDim .Ref.RefValue(.Ref.NumRefs)
            ReDim .Ref.RefLab(.Ref.NumRefs)
            .Ref.RefValue(0) = 0
            .Ref.RefLab(0) = ""
        End With
        ' Same pattern as Axis(1): Axis(2) copies Axis(3) once it is complete, then is made
        ' inactive with its label hidden.
        Axis(2).Ref = CType(Axis(3).Ref.Clone(), RefStructure)
        Axis(2).Ref.Active = 0
        Axis(2).Ref.Label.Active = 0

        'Gridlines
        Axis(0).GridMajor.Initialize(0)
        ' Axes 0 and 1 pass 0 to both grid initializers, while axes 2 and 3 pass 1.
        Axis(0).GridMinor.Initialize(0)
        Axis(1).GridMajor.Initialize(0)
        Axis(1).GridMinor.Initialize(0)
        Axis(2).GridMajor.Initialize(1)
        Axis(2).GridMinor.Initialize(1)
        Axis(3).GridMajor.Initialize(1)
        Axis(3).GridMinor.Initialize(1)

        'Sun
        SunFlower.Active = 0
        ' SunFlower starts inactive with a 10 by 10 bin grid, 90 for NumZBins and at most 40
        ' petals.
        SunFlower.NumXBins = 10
        SunFlower.NumYBins = 10
        SunFlower.NumZBins = 90
        SunFlower.MaxPetals = 40
        SunFlower.Line.Initialize(Enums._ObjectNumType.One, Enums._LineDirection.Diagonal, 1, System.Drawing.Color.Gray)
        SunFlower.LineAddEnds.Initialize(1)

        ' Each horizontal border object receives 1 and each vertical one receives 0.
        BorderBoxHort.ApplyDefaults(1)
        BorderBoxVert.ApplyDefaults(0)
        BorderDotHort.SetDefaults(1)
        BorderDotVert.SetDefaults(0)
        BorderDTraceHort.SetDefaults(1)
        BorderDTraceVert.SetDefaults(0)

        BorderHistoHort.SetDefaults(1)
        BorderHistoVert.SetDefaults(0)

        ' Each border order array gets four slots holding 0 through 3 in order. i, last used for
        ' the black bar color, serves here only as the loop counter.
        ReDim BorderOrderHort(3)
        For i = 0 To 3
            BorderOrderHort(i) = i
        Next
        ReDim BorderOrderVert(3)
        For i = 0 To 3
            BorderOrderVert(i) = i
        Next

        RegLine.Option1 = 0

    End Sub
End Structure
End Module
End Namespace
