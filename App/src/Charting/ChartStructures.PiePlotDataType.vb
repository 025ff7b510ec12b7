' Holds the layout, range and display settings of a pie plot, plus the helpers that prepare it and
' draw slice legend marks. Load fills the structure from one ReportSettings.ChDel2-delimited text
' field, or sets defaults when that text has ten or fewer fields. Load writes Margin, iGridLine1
' and iGridLine2 by index, so InitializePiePlotData or Erase_PiePlotDataType must allocate them
' first. Clone gives an independent copy whose integer arrays do not share storage with the
' original. GetSymbolWidth and DrawSymbol size and paint one slice's mark from its radius, fill
' and border.
Namespace Charting
Partial Module ChartStructures

    <Serializable()>
    Partial Structure PiePlotDataType
        Implements ICloneable

        Dim Version As Integer                'Revision number of data structure
        ''' <summary>
        ''' Allocated with four elements by InitializePiePlotData. Load fills it in the order 2, 3,
        ''' 0, 1.
        ''' </summary>
        Dim Margin() As Integer               '0=left, 1=right, 2=top, 3-bottom   Margins
        Dim DataHeight As Integer             'Height (pixels) of data area
        Dim DataWidth As Integer              'Width  (pixels) of data area
        Dim GraphSizeHeight As Integer
        Dim GraphSizeWidth As Integer
        Dim PlotType As Integer
        Dim Orientation As Integer
        Dim Overlay As Integer
        Dim Alpha As Double                   'Significance level
        Dim N As Integer
        Dim ShowBackgroundFill As Integer     'Show background fill?
        Dim ShowInteriorFill As Integer       'Show interior fill?
        Dim ShowBackgroundFrame As Integer    'Show background frame?
        Dim ShowSliceFill As Integer          'Show slice fill?
        Dim ShowSliceBorder As Integer        'Show slice border?
        Dim BackgroundFrame As LineGroupsStructure 'Line structure for frame
        Dim BackgroundFrameAddEnds As LineAddEndsType         'Line endpoint structure
        Dim BackgroundFill As FillStructure      'Fill structure for background
        Dim BackgroundTransparency As Integer
        Dim InteriorTransparency As Integer      'Interior transparency
        Dim InteriorFill As FillStructure        'Interior fill structure
        Dim NumPolys As Integer
        Dim NumConfLimits As Integer
        Dim NumSplines As Integer
        Dim SmoothSize As Integer
        ''' <summary>
        ''' Load neither reads nor sets this array, and InitializePiePlotData does not allocate it.
        ''' Clone copies it only when it exists.
        ''' </summary>
        Dim LogScale() As Integer
        Dim iX As Integer
        Dim iY As Integer
        Dim XMin As Double                    'Minimum value of X
        Dim XMax As Double                    'Maximum value of X
        Dim YMin As Double                    'Minimum value of Y
        Dim YMax As Double                    'Maximum value of Y
        Dim ZMin As Double
        Dim ZMax As Double
        Dim XAxisSet As Integer
        Dim YAxisSet As Integer
        Dim ZAxisSet As Integer
        ''' <summary>
        ''' Two elements each, allocated by InitializePiePlotData. Load reads element 1 of both
        ''' arrays before element 0 of both.
        ''' </summary>
        Dim iGridLine1() As Integer
        Dim iGridLine2() As Integer
        Dim NumGroups As Integer
        Dim NumGroupVars As Integer
        Dim MaxGroupVars As Integer
        ''' <summary>
        ''' Load leaves index 0 at zero and fills 1 to NumGroupVars.
        ''' </summary>
        Dim GroupVars() As Integer            '1 To NumGroupVars As Integer
        Dim DataLabelVar As Integer
        Dim RadiusVar As Integer
        Dim RadiusPctMin As Integer
        Dim RadiusPctMax As Integer
        Dim Xadd As Double
        Dim Yadd As Double
        Dim Xpower As Integer
        Dim Ypower As Integer
        Dim Xprobscale As Integer
        Dim Yprobscale As Integer
        Dim YProbshape As Double
        Dim XProbShape As Double
        Dim StartAngle As Integer             'Default = 90
        Dim SliceDirection As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone

            ' A structure variable starts with every field at its default, so d needs no New
            ' before the copies below.
            Dim d As PiePlotDataType

            d.Version = Version
            If Margin IsNot Nothing Then
                ' Array.Clone gives d its own integer array, so later edits to either copy's
                ' margins do not show in the other. A Nothing array stays Nothing in d.
                d.Margin = CType(Margin.Clone(), Integer())
            End If
            d.DataHeight = DataHeight
            d.DataWidth = DataWidth
            d.GraphSizeHeight = GraphSizeHeight
            d.GraphSizeWidth = GraphSizeWidth
            d.PlotType = PlotType
            d.Orientation = Orientation
            d.Overlay = Overlay
            d.Alpha = Alpha
            d.N = N
            d.ShowBackgroundFill = ShowBackgroundFill
            d.ShowInteriorFill = ShowInteriorFill
            d.ShowBackgroundFrame = ShowBackgroundFrame
            d.ShowSliceFill = ShowSliceFill
            d.ShowSliceBorder = ShowSliceBorder
            ' Nested fill and line settings are copied through their own Clone methods rather than
            ' by plain assignment.
            d.BackgroundFrame = CType(BackgroundFrame.Clone(), LineGroupsStructure)
            d.BackgroundFrameAddEnds = CType(BackgroundFrameAddEnds.Clone(), LineAddEndsType)
            d.BackgroundFill = CType(BackgroundFill.Clone(), FillStructure)
            d.BackgroundTransparency = BackgroundTransparency
            d.InteriorTransparency = InteriorTransparency
            d.InteriorFill = CType(InteriorFill.Clone(), FillStructure)
            d.NumPolys = NumPolys
            d.NumConfLimits = NumConfLimits
            d.NumSplines = NumSplines
            d.SmoothSize = SmoothSize
            If LogScale IsNot Nothing Then
                d.LogScale = CType(LogScale.Clone(), Integer())
            End If
            d.iX = iX
            d.iY = iY
            d.XMin = XMin
            d.XMax = XMax
            d.YMin = YMin
            d.YMax = YMax
            d.ZMin = ZMin
            d.ZMax = ZMax
            d.XAxisSet = XAxisSet
            d.YAxisSet = YAxisSet
            d.ZAxisSet = ZAxisSet
            If iGridLine1 IsNot Nothing Then
                d.iGridLine1 = CType(iGridLine1.Clone(), Integer())
            End If
            If iGridLine2 IsNot Nothing Then
                d.iGridLine2 = CType(iGridLine2.Clone(), Integer())
            End If
            d.NumGroups = NumGroups
            d.NumGroupVars = NumGroupVars
            d.MaxGroupVars = MaxGroupVars
            If GroupVars IsNot Nothing Then
                d.GroupVars = CType(GroupVars.Clone(), Integer())
            End If
            d.DataLabelVar = DataLabelVar
            d.RadiusVar = RadiusVar
            d.RadiusPctMin = RadiusPctMin
            d.RadiusPctMax = RadiusPctMax
            d.Xadd = Xadd
            d.Yadd = Yadd
            d.Xpower = Xpower
            d.Ypower = Ypower
            d.Xprobscale = Xprobscale
            d.Yprobscale = Yprobscale
            d.YProbshape = YProbshape
            d.XProbShape = XProbShape
            d.StartAngle = StartAngle
            d.SliceDirection = SliceDirection
            Return d

        End Function

        Friend Sub Load(ByVal text As String)

            ' c starts as a one-element array; ParseFields returns the field count, and the else
            ' branch reads fields from index 1.
            Dim c() As String = {StringTable2.GetText(2624)}
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer

            i = LineParser.ParseFields(text, ReportSettings.ChDel2, c)
            ' Ten or fewer fields counts as missing or short data, and every setting gets a
            ' built-in default instead.
            If i <= 10 Then
                j = 0
                Version = 0
                ' Writes into Margin by index, so this throws unless Margin was already allocated.
                Margin(2) = 12
                Margin(3) = 12
                Margin(0) = 12
                Margin(1) = 12
                ' Default layout: 12-pixel margins, a 500 by 500 data area and a 1200 by 1000
                ' graph.
                DataWidth = 500
                DataHeight = 500
                GraphSizeHeight = 1000
                GraphSizeWidth = 1200
                StartAngle = 90
                SliceDirection = 0
                PlotType = 0
                Orientation = 0
                Overlay = 0
                Alpha = 0.05
                N = 100
                ' The three fill and frame settings are parsed from the same string-table text.
                BackgroundFill.Parse(StringTable2.GetText(50052))
                BackgroundTransparency = 0
                InteriorTransparency = 0
                ShowBackgroundFill = 1
                ShowBackgroundFrame = 0
                ShowInteriorFill = 1
                BackgroundFrame.Parse(StringTable2.GetText(50052))
                InteriorFill.Parse(StringTable2.GetText(50052))
                NumPolys = 2
                NumConfLimits = 100
                NumSplines = 100
                SmoothSize = 1
                XMin = 0
                XMax = 0
                YMin = 0
                YMax = 0
                ZMin = 0
                XMin = 0
                ZMax = 0
                ZMax = 0
                XAxisSet = 0
                YAxisSet = 0
                ZAxisSet = 0
                iGridLine1(1) = 0
                iGridLine2(1) = 0
                iGridLine1(0) = 0
                iGridLine2(0) = 0
                NumGroups = 0
                NumGroupVars = 0
                MaxGroupVars = 0
                ' ReDim with NumGroupVars = 0 gives a single element, index 0, which the loop sets
                ' to zero.
                ReDim GroupVars(NumGroupVars)
                For k = 0 To NumGroupVars
                    GroupVars(k) = 0
                Next
                DataLabelVar = 0
                RadiusVar = 0
                RadiusPctMin = 0
                RadiusPctMax = 0
                Xadd = 0
                Yadd = 0
                Xpower = 0
                Ypower = 0
                Xprobscale = 0
                Yprobscale = 0
                YProbshape = 0
                XProbShape = 0
                ' Unlike the background frame, both slice fill and slice border are on by default.
                ShowSliceFill = 1
                ShowSliceBorder = 1
            Else
                ' Fields follow their stored order, not their declaration order. StartAngle and
                ' SliceDirection come right after the graph size, and the background frame comes
                ' before its fill.
                j = 0
                j = j + 1
                ' Each integer field is parsed as a double and then rounded by CInt, which rounds
                ' halves to the even neighbour: "2.5" gives 2 and "3.5" gives 4.
                Version = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ' The four margins are read as 2, 3, 0, 1, that is top, bottom, left, right by the
                ' Margin field's own comment.
                Margin(2) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Margin(3) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Margin(0) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Margin(1) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                DataHeight = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                DataWidth = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                GraphSizeHeight = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                GraphSizeWidth = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                StartAngle = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                SliceDirection = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                PlotType = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Orientation = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Overlay = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Alpha = ColorConversion.ToDouble2(c(j))
                j = j + 1
                N = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ShowBackgroundFill = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ShowBackgroundFrame = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ShowInteriorFill = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                BackgroundFrame.Parse(c(j))
                j = j + 1
                BackgroundFill.Parse(c(j))
                j = j + 1
                BackgroundTransparency = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                InteriorTransparency = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                InteriorFill.Parse(c(j))
                j = j + 1
                NumPolys = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                NumConfLimits = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                NumSplines = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                SmoothSize = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                XMin = ColorConversion.ToDouble2(c(j))
                j = j + 1
                XMax = ColorConversion.ToDouble2(c(j))
                j = j + 1
                YMin = ColorConversion.ToDouble2(c(j))
                j = j + 1
                YMax = ColorConversion.ToDouble2(c(j))
                j = j + 1
                ZMin = ColorConversion.ToDouble2(c(j))
                j = j + 1
                ZMax = ColorConversion.ToDouble2(c(j))
                j = j + 1
                XAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                YAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ZAxisSet = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                iGridLine1(1) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                iGridLine2(1) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                iGridLine1(0) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                iGridLine2(0) = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                NumGroups = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                NumGroupVars = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                MaxGroupVars = CInt(ColorConversion.ToDouble2(c(j)))
                ' ReDim without Preserve replaces GroupVars with a zeroed array of NumGroupVars +
                ' 1 elements. The loop then reads one field per group variable, so the fields
                ' after it shift by NumGroupVars.
                ReDim GroupVars(NumGroupVars)
                ' With NumGroupVars = 2 the record holds 58 + 2 = 60 fields: 44 before this loop,
                ' 2 inside it, and 14 after it.
                For k = 1 To NumGroupVars
                    j = j + 1
                    GroupVars(k) = CInt(ColorConversion.ToDouble2(c(j)))
                Next
                j = j + 1
                DataLabelVar = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                RadiusVar = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                RadiusPctMin = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                RadiusPctMax = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Xadd = ColorConversion.ToDouble2(c(j))
                j = j + 1
                Yadd = ColorConversion.ToDouble2(c(j))
                j = j + 1
                Xpower = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Ypower = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Xprobscale = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                Yprobscale = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                YProbshape = ColorConversion.ToDouble2(c(j))
                j = j + 1
                XProbShape = ColorConversion.ToDouble2(c(j))
                j = j + 1
                ' The slice fill and border switches are the last two fields of the record.
                ShowSliceFill = CInt(ColorConversion.ToDouble2(c(j)))
                j = j + 1
                ShowSliceBorder = CInt(ColorConversion.ToDouble2(c(j)))
            End If

        End Sub

    End Structure

End Module
End Namespace

Namespace Charting
Partial Module ChartSymbolHelper
    ''' <summary>
    ''' Allocates the arrays PiePlotDataType.Load writes into: Margin (0=left, 1=right, 2=top,
    ''' 3=bottom) and the two grid line pairs (0 and 1).
    ''' </summary>
    Friend Sub InitializePiePlotData(ByRef PD As ChartStructures.PiePlotDataType)
        PD.Version = 0
        ' Index ranges follow the field comments: Margin 0 to 3, and each grid-line array 0 to 1.
        ReDim PD.Margin(3)
        ReDim PD.iGridLine1(1)
        ReDim PD.iGridLine2(1)
    End Sub

    ''' <summary>Clears every field of PD, then allocates its arrays as InitializePiePlotData does.</summary>
    Friend Sub Erase_PiePlotDataType(ByRef PD As ChartStructures.PiePlotDataType)
        ' New clears every field and leaves every array Nothing, so the arrays must be allocated
        ' again before Load can write into them.
        PD = New ChartStructures.PiePlotDataType
        InitializePiePlotData(PD)
    End Sub
    ''' <summary>
    ''' The width of a pie slice's legend mark when it is a character (shape -999): the width of its
    ''' text as ChartHelpers.MeasureSymbolSize measures a character symbol of the same shape and size.
    ''' </summary>
    Friend Function GetSymbolWidth(ByVal slice As ChartStructures.SliceStructure, ByVal g As Graphics) As Single
        Dim symbol As ChartStructures.SymbolStructure
        ' Only shape, radius and percent size are copied; every other symbol field keeps its
        ' default for the measurement.
        symbol.Shape = slice.Shape
        symbol.Radius = slice.Radius
        symbol.PcntSize = slice.PcntSize
        Return ChartHelpers.MeasureSymbolSize(symbol, g)
    End Function

    ''' <summary>
    ''' Draws a pie slice's legend mark: a wedge of the slice's radius centred on (centerX, centerY),
    ''' from startAngle through sweepAngle degrees, filled with the slice's fill and outlined with its
    ''' border colour and width.
    ''' </summary>
    Friend Sub DrawSymbol(ByVal slice As ChartStructures.SliceStructure, ByVal centerX As Single, ByVal centerY As Single, ByVal startAngle As Single, ByVal sweepAngle As Single, ByRef g As Graphics)
        Dim diameter As Single = slice.Radius * 2
        ' The wedge is drawn inside the square around the centre. For radius 5 at (20, 30) that
        ' square is at (15, 25) and is 10 by 10.
        Dim left As Single = centerX - slice.Radius
        Dim top As Single = centerY - slice.Radius
        ' A zero or negative radius draws nothing, and returns before any brush is created.
        If diameter <= 0 Then Exit Sub
        Dim brush As System.Drawing.Brush = Nothing
        ' The fill's bounds are set to the wedge's square before the brush is built from it.
        slice.Fill.Bounds = New RectangleF(left, top, diameter, diameter)
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(slice.FillTransparency), 1, slice.Fill, brush)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' FillPie and DrawPie take angles in degrees, measured clockwise from the positive x-axis.
        g.FillPie(brush, left, top, diameter, diameter, startAngle, sweepAngle)
        brush.Dispose()
        ' The outline is drawn only for a positive width, and after the fill so that it lies on
        ' top.
        If slice.BorderWidth > 0 Then
            slice.BorderColor.Bounds = New RectangleF(left, top, diameter, diameter)
            ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(slice.BorderColorTransparency), 1, slice.BorderColor, brush)
            Using outline As New Pen(brush, slice.BorderWidth)
                g.DrawPie(outline, left, top, diameter, diameter, startAngle, sweepAngle)
            End Using
            brush.Dispose()
        End If
    End Sub

End Module
End Namespace
