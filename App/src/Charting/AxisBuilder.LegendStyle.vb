' Applies the application's chart settings to Nevron data labels and legends. ApplyDataLabelStyle
' styles one data label: its visibility, text, backplane, arrow, vertical alignment and format
' string. It also replaces the chart-wide label layout settings. ApplyLegendStyle and
' ApplyBarLegendStyle follow the same steps: hide the legend and return if it is switched off,
' otherwise set layout, padding, header, footer, frame and fill, switch to manual mode and add one
' item per shown group in GroupOrder sequence. The first takes its marks from symbol groups. The
' bar variant takes colors from fill groups or symbol groups depending on BarOrDot and maps bar
' shapes to legend marks.
Imports Nevron.Chart
Imports Nevron.GraphicsCore
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisBuilder

    ''' <summary>
    ''' Integer flags are tested against zero. ShowBackplane 0 hides the backplane, and
    ''' ApplyTransparency 0 leaves the text fill as SetTextStyle set it. Position picks the vertical
    ''' alignment through the Select below.
    ''' </summary>
    Public Sub ApplyDataLabelStyle(ByVal LabelColor As System.Drawing.Color, ByVal ApplyTransparency As Integer, ByVal Position As Integer, ByVal ShowBackplane As Integer, ByVal TextLine As ChartStructures.TextLineStructure, ByVal LabelFormat As DataLabelDefaults, ByRef OneLabelStyle As Nevron.Chart.NDataLabelStyle, ByRef GraphObject As Nevron.Chart.NChart)
        Dim NewLayoutSettings As Nevron.Chart.NChartLabelLayoutSettings
        Dim VTransparency As Integer
        Dim VWidth As Integer
        Dim VAlign As Nevron.VertAlign

        '*****************************************************************
        ' Main : Set parameters for labels.

        OneLabelStyle.Visible = IIf(TextLine.Active = 0, False, True)
        ' The text style is set first, so the backplane, frame and fill calls below override the
        ' parts of it they touch.
        SetTextStyle(TextLine, OneLabelStyle.TextStyle)

        ' One transparency and width pair drives the arrow stroke, the backplane fill and the
        ' frame. With the backplane off, transparency 100 and width 0 make all three invisible;
        ' with it on, they are opaque with a 1-wide line.
        If (ShowBackplane = 0) Then
            VTransparency = 100
            VWidth = 0
        Else
            VTransparency = 0
            VWidth = 1
        End If

        ' The arrow and the frame below take the label color, while the backplane is always filled
        ' white.
        SetStrokeStyle(LabelColor, VTransparency, VWidth, _3DPatternChoice.PatternType1, OneLabelStyle.ArrowStrokeStyle)

        SetColorFill(System.Drawing.Color.White, VTransparency, OneLabelStyle.TextStyle.BackplaneStyle.FillStyle)

        'frame same as fill color
        SetFrameStyle(LabelColor, 0, VWidth, OneLabelStyle.TextStyle.BackplaneStyle.StandardFrameStyle)

        ' Only when this flag is nonzero is the text fill recolored to LabelColor with
        ' TextLine.Transparency; otherwise the text keeps the fill from SetTextStyle.
        If (ApplyTransparency <> 0) Then 'transparency
            SetColorFill(LabelColor, TextLine.Transparency, OneLabelStyle.TextStyle.FillStyle)
        End If

        ' A fresh settings object is built on every call and assigned to GraphObject below. Each
        ' call therefore replaces the layout for the whole chart, and the last labelled series
        ' styled decides it.
        NewLayoutSettings = New Nevron.Chart.NChartLabelLayoutSettings()
        NewLayoutSettings.MaxLayoutItems = 1000

        ' Adjustment is off unless Position is 0, which turns it back on.
        NewLayoutSettings.EnableLabelAdjustment = False

        ' 1 is center, 2 top, 3 bottom, and 0 is center with automatic label adjustment. Any other
        ' value leaves VAlign at its default zero member with adjustment off.
        Select Case Position  'position
            Case 1
                VAlign = Nevron.VertAlign.Center
            Case 2
                VAlign = Nevron.VertAlign.Top
            Case 3
                VAlign = Nevron.VertAlign.Bottom
            Case 0
                VAlign = Nevron.VertAlign.Center
                NewLayoutSettings.EnableLabelAdjustment = True
        End Select

        OneLabelStyle.VertAlign = VAlign

        GraphObject.LabelLayout = NewLayoutSettings

        ' Format strings are looked up by ID in StringTable2. Any other LabelFormat leaves the
        ' existing Format untouched.
        Select Case LabelFormat
            Case DataLabelDefaults.Value2
                OneLabelStyle.Format = StringTable2.GetText(535966)
            Case DataLabelDefaults.Percentage2
                OneLabelStyle.Format = StringTable2.GetText(535981)
            Case DataLabelDefaults.Category
                OneLabelStyle.Format = StringTable2.GetText(535996)
        End Select

        '*****************************************************************

    End Sub

    ''' <summary>
    ''' Builds the legend for point or line charts. Each item's mark is styled from the group's
    ''' symbol via a temporary NPointSeries, and its text comes from the group names in BG unless a
    ''' custom label is set.
    ''' </summary>
    Public Sub ApplyLegendStyle(ByVal BG As ChartStructures.SpInParmsType, ByVal MaxGNum As Integer, ByVal SG As ChartStructures.SymbolGroupsStructure, ByVal Lg As ChartStructures.LegendType, ByRef SeriesCollection As NSeriesCollection, ByRef Legend As NLegend)
        Dim VGroup As Integer
        Dim VRank As Integer
        Dim I1 As Integer
        Dim LI As NLegendItemCellData
        Dim ISym As ChartStructures.SymbolStructure
        Dim TX As ChartStructures.TextLineStructure
        Dim Ser As NPointSeries

        '*****************************************************************
        'Main: Set Legend Properties

        If (Lg.ShowLegend <> 0) Then
            Legend.VisibilityMode = VisibilityMode.Auto
        Else
            ' Returning here skips all styling and item creation, so a hidden legend keeps
            ' whatever items and styles it already had.
            Legend.VisibilityMode = VisibilityMode.Hidden
            Exit Sub
        End If

        ConfigureLegend(MaxGNum, Lg, Legend)

        ' The margins are passed in the order 0, 3, 1, 2. This permutation must stay in step with
        ' MakeMargins' parameter order if either one changes.
        Legend.Padding = MakeMargins(Lg.Margin(0), Lg.Margin(3), Lg.Margin(1), Lg.Margin(2))

        'TITLES**************************************************************************************
        'Legend Label TextLine
        ApplyTextLineStyle(Lg.Label, Legend.Header.Text, Legend.Header.Inflate, Legend.Header.TextStyle)

        'Secondary Legend Label Main Subtitle
        ApplyTextLineStyle(Lg.Label2, Legend.Footer.Text, Legend.Footer.Inflate, Legend.Footer.TextStyle)

        'FRAME**************************************************************************************
        If (Lg.ShowFrame <> 0) Then
            ' VGroup is borrowed here for the frame width and is reused as the loop counter
            ' further down. With the frame off, the width is 0, so the four outer borders below
            ' are drawn with zero width but still take the group's style.
            VGroup = Lg.Frame.Group(Lg.Frame.Grp).Style.Width
        Else
            VGroup = 0
        End If

        'set frame
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterLeftBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterTopBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterRightBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterBottomBorderStyle)
        ' Zero-width inner borders remove the grid lines between legend cells, so only the outer
        ' frame shows.
        Legend.HorizontalBorderStyle.Width = New NLength(0)
        Legend.VerticalBorderStyle.Width = New NLength(0)

        '**************************************************************************************
        'FILL
        If (Lg.ShowFill <> 0) Then
            ' VRank is borrowed as the fill transparency. With the fill off, 100 is used, the same
            ' value that hides the data-label backplane above.
            VRank = Lg.Transparency
        Else
            VRank = 100
        End If

        SetColorFill(Lg.Fill.SolidColor, VRank, Legend.FillStyle)

        ' In manual mode the legend shows only the items added to Legend.Data.Items below, not
        ' items derived from SeriesCollection.
        Legend.Mode = LegendMode.Manual

        '*****************************************************************
        'Main: Insert groups into legend

        If (Lg.ShowGroupsInLegend) Then 'legend

            ' The loop runs over display positions 1 to NumGLab, and GroupOrder maps each position
            ' to a group rank; for example, GroupOrder(1) = 3 lists group 3 first. GLab(0) is
            ' never listed itself and serves as the template for default fonts and mark size.
            For VGroup = 1 To Lg.NumGLab
                VRank = Lg.GroupOrder(VGroup)
                ' Plain And evaluates every condition, so GLab must have an entry for every rank
                ' in GroupOrder, including ranks above MaxGNum, which are then skipped.
                If (Lg.GLab(VRank).Show <> 0) And (CBool(Lg.GLab(VRank).ShowGroup)) And (VRank <= MaxGNum) Then

                    LI = New NLegendItemCellData

                    ' This one symbol per rank supplies both the optional text color and the
                    ' legend mark's shape and fill.
                    ISym = LineRenderer.GetCurrentSymbol(VRank, SG)

                    TX = New ChartStructures.TextLineStructure

                    TX.Initialize()

                    ' With CustomLabel 0 the text is the group's name from BG, indexed by the same
                    ' rank.
                    If (Lg.GLab(VRank).CustomLabel = 0) Then
                        LI.Text = BG.GroupName(VRank)
                    Else
                        LI.Text = Lg.GLab(VRank).TxT.Text
                    End If

                    ' With CustomFont 0 the item uses the Clone of the template GLab(0) text
                    ' rather than GLab(0).TxT itself. GLabColorSource then picks the color: 0
                    ' keeps the template color, 1 takes the symbol fill and its transparency, 2
                    ' takes the symbol border and its transparency, and other values keep the
                    ' template color.
                    If (Lg.GLab(VRank).CustomFont = 0) Then

                        TX = CType(Lg.GLab(0).TxT.Clone(), ChartStructures.TextLineStructure)

                        Select Case Lg.GLabColorSource
                            Case 0  'Legend Label
                                TX.Color = Lg.GLab(0).TxT.Color
                            Case 1  'Symbol Fill
                                TX.Color = ChartAxisHelpers.GetFillArgb(ISym.Fill)
                                TX.Transparency = ISym.FillTransparency
                            Case 2 'Symbol Border
                                TX.Color = ISym.BorderColor.ToArgb()
                                TX.Transparency = ISym.BorderColorTransparency
                        End Select

                    Else
                        TX = CType(Lg.GLab(VRank).TxT.Clone(), ChartStructures.TextLineStructure)
                    End If

                    'Set Text Properties
                    SetTextStyle(TX, LI.TextStyle)

                    ' The NPointSeries is never added to SeriesCollection. It only carries the
                    ' fill, border, shape and size that ApplySymbolStyle derives from the symbol.
                    If (Lg.GLabSymDisplayType <> LegendSymbolDisplayType.NoSymbol) Then

                        'legend marks
                        Ser = New NPointSeries

                        ApplySymbolStyle(ISym, Ser)

                        ' The symbol size is scaled by the template's SymbolSize percentage in
                        ' parent-percentage units; for example, a size of 10 with SymbolSize 150
                        ' becomes 15. Because / is floating-point division, 150 / 100 gives 1.5
                        ' rather than 1.
                        Ser.Size = New NLength(CSng(Ser.Size.Value * (Lg.GLab(0).SymbolSize / 100)), NRelativeUnit.ParentPercentage)

                        ' Only the Symbol display type copies the symbol's shape and border. Other
                        ' non-NoSymbol types draw a borderless rectangle that carries only the
                        ' symbol's fill.
                        If (Lg.GLabSymDisplayType = LegendSymbolDisplayType.Symbol) Then

                            Select Case Ser.PointShape
                                Case PointShape.Sphere
                                    LI.MarkShape = LegendMarkShape.Ellipse
                                Case PointShape.Bar
                                    LI.MarkShape = LegendMarkShape.Rectangle
                                Case PointShape.Pyramid
                                    LI.MarkShape = LegendMarkShape.Triangle
                                Case PointShape.InvertedPyramid
                                    LI.MarkShape = LegendMarkShape.InvertedTriangle
                                ' Point shapes with no legend equivalent fall back to an ellipse
                                ' here, whereas the bar legend's dot branch falls back to a
                                ' rectangle.
                                Case Else
                                    LI.MarkShape = LegendMarkShape.Ellipse
                            End Select

                            LI.MarkBorderStyle = Ser.BorderStyle

                        Else
                            LI.MarkShape = LegendMarkShape.Rectangle
                            LI.MarkBorderStyle.Width = New NLength(0)
                        End If

                        LI.MarkFillStyle = Ser.FillStyle

                    Else
                        LI.MarkShape = LegendMarkShape.None
                    End If

                    'no line - just dummy
                    LI.MarkLineStyle.Width = New NLength(0)

                    I1 = Legend.Data.Items.Add(LI)
                End If
            Next

            ' The mark size applies to every item and uses only the template's SymbolSize. With 0,
            ' the base is 8 pt, so SymbolSize 150 gives 12 pt squares. With 1, the base is the
            ' template font size, so a 10 pt font with SymbolSize 50 gives 5 pt. Any other value
            ' leaves MarkSize as it was.
            Select Case Lg.GLabUseActualSymSize
                Case 0
                    Legend.Data.MarkSize = New NSizeL(New NLength(CSng((8 * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point), New NLength(CSng((8 * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point))
                Case 1
                    Legend.Data.MarkSize = New NSizeL(New NLength(CSng((Lg.GLab(0).TxT.Font.Size * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point), New NLength(CSng((Lg.GLab(0).TxT.Font.Size * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point))
            End Select

        End If

        '*****************************************************************
    End Sub

    ''' <summary>
    ''' Does the same legend setup as ApplyLegendStyle for bar or dot charts. Item text comes from
    ''' GL by rank, and mark colors come from B's fill groups or symbol groups according to
    ''' B.BarOrDot.
    ''' </summary>
    Public Sub ApplyBarLegendStyle(ByVal BG As ChartStructures.SpInParmsType, ByVal MaxGNum As Integer, ByVal GL As String(), ByVal B As BoxPlotModule.BarStructure, ByVal shape As Nevron.Chart.BarShape, ByVal Lg As ChartStructures.LegendType, ByRef SeriesCollection As NSeriesCollection, ByRef Legend As NLegend)
        Dim VGroup As Integer
        Dim VRank As Integer
        Dim I1 As Integer
        Dim BVColor As System.Drawing.Color
        Dim BVTransparency As Integer
        Dim LI As NLegendItemCellData
        Dim IBar As ChartStructures.FillFormatStructure
        Dim ISym As ChartStructures.SymbolStructure
        Dim TX As ChartStructures.TextLineStructure
        Dim Ser As NPointSeries


        '*****************************************************************
        'Main: Set Legend Properties

        If (Lg.ShowLegend <> 0) Then
            Legend.VisibilityMode = VisibilityMode.Auto
        Else
            Legend.VisibilityMode = VisibilityMode.Hidden
            Exit Sub
        End If

        ConfigureLegend(MaxGNum, Lg, Legend)

        Legend.Padding = MakeMargins(Lg.Margin(0), Lg.Margin(3), Lg.Margin(1), Lg.Margin(2))

        'TITLES**************************************************************************************
        'Legend Label TextLine
        ApplyTextLineStyle(Lg.Label, Legend.Header.Text, Legend.Header.Inflate, Legend.Header.TextStyle)

        'Secondary Legend Label Main Subtitle
        ApplyTextLineStyle(Lg.Label2, Legend.Footer.Text, Legend.Footer.Inflate, Legend.Footer.TextStyle)

        'FRAME**************************************************************************************
        If (Lg.ShowFrame <> 0) Then
            VGroup = Lg.Frame.Group(Lg.Frame.Grp).Style.Width
        Else
            VGroup = 0
        End If

        'set frame
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterLeftBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterTopBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterRightBorderStyle)
        SetStrokeStyle(Lg.Frame.Group(Lg.Frame.Grp), VGroup, Legend.OuterBottomBorderStyle)
        Legend.HorizontalBorderStyle.Width = New NLength(0)
        Legend.VerticalBorderStyle.Width = New NLength(0)

        '**************************************************************************************
        'FILL
        If (Lg.ShowFill <> 0) Then
            VRank = Lg.Transparency
        Else
            VRank = 100
        End If

        SetColorFill(Lg.Fill.SolidColor, VRank, Legend.FillStyle)

        Legend.Mode = LegendMode.Manual

        '*****************************************************************
        'Main: Insert groups into legend

        If (Lg.ShowGroupsInLegend) Then 'legend

            For VGroup = 1 To Lg.NumGLab
                VRank = Lg.GroupOrder(VGroup)
                If (Lg.GLab(VRank).Show <> 0) And (CBool(Lg.GLab(VRank).ShowGroup)) And (VRank <= MaxGNum) Then

                    LI = New NLegendItemCellData

                    ' Bar charts resolve the group's fill format and dot charts resolve its
                    ' symbol. For any other BarOrDot value, BVColor and BVTransparency keep the
                    ' previous item's values, or the empty color and 0 on the first item.
                    Select Case B.BarOrDot
                        Case _BarOrDot.Bar
                            IBar = LineRenderer.ResolveFormat(VRank, B.FillGroups)
                            BVColor = IBar.Fill.SolidColor
                            BVTransparency = IBar.Transparency
                        Case _BarOrDot.Dot
                            ISym = LineRenderer.GetCurrentSymbol(VRank, B.SymGroups)
                            BVColor = ISym.Fill.SolidColor
                            BVTransparency = ISym.FillTransparency
                    End Select

                    TX = New ChartStructures.TextLineStructure

                    TX.Initialize()

                    If (Lg.GLab(VRank).CustomLabel = 0) Then
                        ' GL is indexed by group rank, so it must hold an entry for every rank
                        ' that passes the filter above.
                        LI.Text = GL(VRank)
                    Else
                        LI.Text = Lg.GLab(VRank).TxT.Text
                    End If

                    If (Lg.GLab(VRank).CustomFont = 0) Then

                        TX = CType(Lg.GLab(0).TxT.Clone(), ChartStructures.TextLineStructure)

                        ' Only label color (0) and bar or dot fill (1) are handled here. Any other
                        ' value keeps the template color, with no border-color option as in
                        ' ApplyLegendStyle.
                        Select Case Lg.GLabColorSource
                            Case 0  'Legend Label
                                TX.Color = Lg.GLab(0).TxT.Color
                            Case 1  'Symbol Fill
                                TX.Color = BVColor.ToArgb()
                                TX.Transparency = BVTransparency
                        End Select

                    Else
                        TX = CType(Lg.GLab(VRank).TxT.Clone(), ChartStructures.TextLineStructure)
                    End If

                    'Set Text Properties
                    SetTextStyle(TX, LI.TextStyle)

                    If (Lg.GLabSymDisplayType <> LegendSymbolDisplayType.NoSymbol) Then

                        'legend marks

                        Ser = New NPointSeries

                        ' The group's resolved fill color is applied first. For bars this is the
                        ' mark's only styling; for dots ApplySymbolStyle runs afterwards on the
                        ' same series.
                        SetColorFill(BVColor, BVTransparency, Ser.FillStyle)

                        If (Lg.GLabSymDisplayType = LegendSymbolDisplayType.Symbol) Then
                            Select Case B.BarOrDot
                                Case _BarOrDot.Bar
                                    ' Round bar shapes map to an ellipse, cones and pyramids to
                                    ' upright or inverted triangles, and the box variants plus any
                                    ' unknown shape to a rectangle.
                                    Select Case shape
                                        Case Nevron.Chart.BarShape.Bar
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                        Case Nevron.Chart.BarShape.Cylinder
                                            LI.MarkShape = LegendMarkShape.Ellipse
                                        Case Nevron.Chart.BarShape.Cone
                                            LI.MarkShape = LegendMarkShape.Triangle
                                        Case Nevron.Chart.BarShape.InvertedCone
                                            LI.MarkShape = LegendMarkShape.InvertedTriangle
                                        Case Nevron.Chart.BarShape.Pyramid
                                            LI.MarkShape = LegendMarkShape.Triangle
                                        Case Nevron.Chart.BarShape.InvertedPyramid
                                            LI.MarkShape = LegendMarkShape.InvertedTriangle
                                        Case Nevron.Chart.BarShape.Ellipsoid
                                            LI.MarkShape = LegendMarkShape.Ellipse
                                        Case Nevron.Chart.BarShape.SmoothEdgeBar
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                        Case Nevron.Chart.BarShape.CutEdgeBar
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                        Case Else
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                    End Select

                                    'No line
                                    LI.MarkBorderStyle.Width = New NLength(0)

                                ' ISym was set in the Dot case of the color Select above for this
                                ' same item.
                                Case _BarOrDot.Dot
                                    ApplySymbolStyle(ISym, Ser)

                                    Ser.Size = New NLength(CSng((Ser.Size.Value * (Lg.GLab(0).SymbolSize / 100))), NRelativeUnit.ParentPercentage)

                                    Select Case Ser.PointShape
                                        Case PointShape.Sphere
                                            LI.MarkShape = LegendMarkShape.Ellipse
                                        Case PointShape.Bar
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                        Case PointShape.Pyramid
                                            LI.MarkShape = LegendMarkShape.Triangle
                                        Case PointShape.InvertedPyramid
                                            LI.MarkShape = LegendMarkShape.InvertedTriangle
                                        Case Else
                                            LI.MarkShape = LegendMarkShape.Rectangle
                                    End Select

                                    LI.MarkBorderStyle = Ser.BorderStyle

                            End Select

                        Else
                            ' Non-Symbol display types draw every group as a borderless rectangle
                            ' filled with the group's resolved color.
                            LI.MarkShape = LegendMarkShape.Rectangle
                            LI.MarkBorderStyle.Width = New NLength(0)
                        End If

                        LI.MarkFillStyle = Ser.FillStyle

                    Else
                        LI.MarkShape = LegendMarkShape.None
                    End If

                    'no line - just dummy
                    LI.MarkLineStyle.Width = New NLength(0)

                    I1 = Legend.Data.Items.Add(LI)

                End If
            Next

            ' The mark size is computed exactly as in ApplyLegendStyle, using the template's
            ' SymbolSize and, for option 1, the template's font size.
            Select Case Lg.GLabUseActualSymSize
                Case 0
                    Legend.Data.MarkSize = New NSizeL(New NLength(CSng((8 * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point), New NLength(CSng((8 * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point))
                Case 1
                    Legend.Data.MarkSize = New NSizeL(New NLength(CSng((Lg.GLab(0).TxT.Font.Size * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point), New NLength(CSng((Lg.GLab(0).TxT.Font.Size * (Lg.GLab(0).SymbolSize / 100))), NGraphicsUnit.Point))
            End Select

        End If

        '*****************************************************************
    End Sub


End Module
End Namespace
