' Draws extra marker symbols on bar/area and dose-response plots, builds path-gradient brushes
' from fill shapes, fills a grid of buttons with symbol glyph images, checks or clamps an axis
' value against optional bounds, and paints solid color swatches onto buttons. The symbol routines
' convert each reference's data location to axis-transformed values, then to pixels, and draw only
' the symbols that fall inside the axis box. The two gradient builders share the same shape logic
' and differ only in how the color blend is filled. The axis-value routines treat -1.7E+308 as a
' marker for "no value" or "no bound", both for the value and for each limit.
Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' Walks the 1-based extra-symbol list and draws each active, valid symbol at its data
    ''' position, clipped to the rectangle spanned by the four axis locations.
    ''' </summary>
    Public Sub DrawBASymbols(ByVal D As BarAreaPlots.BAPlotType, ByRef g As Graphics)

        ' show extra symbols

        Dim n As Integer
        Dim xa As Single, xb As Single, ya As Single, yb As Single
        Dim ax0 As Double, ay0 As Double
        Dim ax As Integer, ay As Integer

        For n = 1 To D.ExtraSymbols.NumRefs
            With D.ExtraSymbols.Ref(n)
                ' Both flags are multiplied, so the product is nonzero, and the test passes, only
                ' when neither flag is False or zero.
                If .Active * .Valid Then
                    ' Taking the min and max of each pair gives a proper low-to-high range
                    ' whichever edge is numerically larger, which matters for the y pair where
                    ' pixel order may be reversed.
                    xa = MathHelper.MinValue(D.Meta.AxisLoc(0), D.Meta.AxisLoc(1))
                    xb = MathHelper.MaxValue(D.Meta.AxisLoc(0), D.Meta.AxisLoc(1))
                    ya = MathHelper.MinValue(D.Meta.AxisLoc(3), D.Meta.AxisLoc(2))
                    yb = MathHelper.MaxValue(D.Meta.AxisLoc(3), D.Meta.AxisLoc(2))
                    ' X positions use Axis(2)'s scale and log base and Y positions use Axis(0)'s,
                    ' so the value is first put into that axis's transformed space before the
                    ' linear pixel mapping.
                    ax0 = AxisRangeCalculator.TransformValue(CDbl(D.ExtraSymbols.Ref(n).LocationX), D.Axis(2).Scale, D.Axis(2).LogBaseId)
                    ay0 = AxisRangeCalculator.TransformValue(CDbl(D.ExtraSymbols.Ref(n).LocationY), D.Axis(0).Scale, D.Axis(0).LogBaseId)
                    ' The pixel position comes from the axis intercept and slope, and CInt rounds
                    ' to the nearest integer, with halves going to the even neighbour.
                    ax = CInt(AxisGeometry.ToPixel(ax0, ax0, D.Axis(2).Intercept, D.Axis(2).Slope))
                    ay = CInt(AxisGeometry.ToPixel(ay0, ay0, D.Axis(0).Intercept, D.Axis(0).Slope))
                    ' The bounds are inclusive, so a symbol exactly on an axis line is still
                    ' drawn; anything outside the box is skipped silently.
                    If (xa <= ax And ax <= xb) AndAlso (ya <= ay And ay <= yb) Then
                        LineRenderer.DrawSymbol(D.ExtraSymbols.Group(n), ax, ay, g)
                    End If
                End If
            End With
        Next n
    End Sub


    ' show extra symbols
    Public Sub DrawDRSymbols(ByVal D As DoseResponsePlots.DRPlotType, ByRef g As Graphics)

        ' Runs the same steps as DrawBASymbols on a dose-response plot: transform each active,
        ' valid reference through Axis(2) for x and Axis(0) for y, convert to pixels, and draw
        ' only inside the axis rectangle.
        Dim n As Integer
        Dim xa As Single, xb As Single, ya As Single, yb As Single
        Dim ax0 As Double, ay0 As Double
        Dim ax As Integer, ay As Integer

        For n = 1 To D.ExtraSymbols.NumRefs
            With D.ExtraSymbols.Ref(n)
                ' As in the bar/area version, the product of the two flags is nonzero only when
                ' both are set.
                If .Active * .Valid Then
                    xa = MathHelper.MinValue(D.Meta.AxisLoc(0), D.Meta.AxisLoc(1))
                    xb = MathHelper.MaxValue(D.Meta.AxisLoc(0), D.Meta.AxisLoc(1))
                    ya = MathHelper.MinValue(D.Meta.AxisLoc(3), D.Meta.AxisLoc(2))
                    yb = MathHelper.MaxValue(D.Meta.AxisLoc(3), D.Meta.AxisLoc(2))
                    ax0 = AxisRangeCalculator.TransformValue(CDbl(D.ExtraSymbols.Ref(n).LocationX), D.Axis(2).Scale, D.Axis(2).LogBaseId)
                    ay0 = AxisRangeCalculator.TransformValue(CDbl(D.ExtraSymbols.Ref(n).LocationY), D.Axis(0).Scale, D.Axis(0).LogBaseId)
                    ax = CInt(AxisGeometry.ToPixel(ax0, ax0, D.Axis(2).Intercept, D.Axis(2).Slope))
                    ay = CInt(AxisGeometry.ToPixel(ay0, ay0, D.Axis(0).Intercept, D.Axis(0).Slope))
                    If (xa <= ax And ax <= xb) AndAlso (ya <= ay And ay <= yb) Then
                        LineRenderer.DrawSymbol(D.ExtraSymbols.Group(n), ax, ay, g)
                    End If
                End If
            End With
        Next n
    End Sub


    ''' <summary>
    ''' Builds a GraphicsPath outlining the fill shape, wraps it in a PathGradientBrush centred on
    ''' F.AbsCenter, and loads colors computed by BuildColorBlendWithAlpha using brushTypeId. The
    ''' result comes back in fillBrush, which the caller then owns and must dispose.
    ''' </summary>
    Public Sub CreateGradientBrush(ByVal brushTypeId As Integer, ByVal LineWidth As Integer, ByRef F As ChartStructures.FillStructure, ByRef fillBrush As Brush)

        Dim xx As Single
        ' Indices 0 to 8 give room for the largest polygon, which has 8 nodes.
        ReDim F.X(8), F.Y(8)

        Select Case LineWidth
            Case 0
                xx = 1
            Case 1
                xx = 1.8
        End Select

        Dim GP As New Drawing2D.GraphicsPath
        ' Ellipse branches leave Nodes at 0. Polygon branches overwrite it with their vertex count
        ' before building the outline.
        F.Nodes = 0
        ' GradientType 1 to 6 picks a polygon with 3 to 8 nodes, unless the fill's own LineWidth
        ' field is 1, in which case an ellipse is used. Type 7 is always an ellipse. The LineWidth
        ' parameter, not the field, feeds FillRadius, and each polygon passes its own third
        ' factor.
        Select Case F.GradientType
            Case 1
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 3
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 3.3), GP)
                End If
            Case 2
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 4
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 2.5), GP)
                End If
            Case 3
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 5
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.95), GP)
                End If
            Case 4
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 6
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.95), GP)
                End If
            Case 5
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 7
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 2), GP)
                End If
            Case 6
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 8
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.9), GP)
                End If
            Case 7
                BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
        End Select

        ' The gradient runs from CenterPoint out to the path outline. Setting it to F.AbsCenter
        ' replaces the centroid the brush would otherwise compute from the path.
        Dim PG As New Drawing2D.PathGradientBrush(GP)
        Dim CP As PointF = New PointF
        CP = F.AbsCenter
        PG.CenterPoint = CP

        ' The blend holds two more entries than F.Gradient.N; for example, N = 3 gives 5 colors
        ' and 5 positions.
        Dim C As Drawing2D.ColorBlend = New Drawing2D.ColorBlend(F.Gradient.N + 2)
        ' Compute color steps
        BuildColorBlendWithAlpha(brushTypeId, C, F)

        PG.InterpolationColors = C
        ' Returning a clone lets the original brush and the path be disposed here while the caller
        ' keeps an independent brush.
        fillBrush = CType(PG.Clone, Brush)
        PG.Dispose()
        GP.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the same shape and path-gradient brush as CreateGradientBrush, but the color steps
    ''' come from BuildColorBlendFromFill using only the fill data, with no brush type id.
    ''' </summary>
    Public Sub CreateGradientBrushFromFill(ByVal LineWidth As Integer, ByRef F As ChartStructures.FillStructure, ByRef fillBrush As Brush)
        Dim xx As Single
        ReDim F.X(8), F.Y(8)
        Select Case LineWidth
            Case 0
                xx = 1
            Case 1
                xx = 1.8
        End Select

        Dim GP As New Drawing2D.GraphicsPath

        F.Nodes = 0
        ' Same shape choice as above: types 1 to 6 give polygons of 3 to 8 nodes unless
        ' F.LineWidth is 1, and type 7 gives an ellipse.
        Select Case F.GradientType
            Case 1
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 3
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 3.3), GP)
                End If
            Case 2
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 4
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 2.5), GP)
                End If
            Case 3
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 5
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.95), GP)
                End If
            Case 4
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 6
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.95), GP)
                End If
            Case 5
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 7
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 2), GP)
                End If
            Case 6
                If F.LineWidth = 1 Then
                    BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
                Else
                    F.Nodes = 8
                    BuildPolygonFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.9), GP)
                End If
            Case 7
                BuildEllipseFill(F, GeometryUtil.FillRadius(LineWidth, 1, 1.8), GP)
        End Select

        Dim PG As New Drawing2D.PathGradientBrush(GP)
        Dim CP As PointF = New PointF
        CP = F.AbsCenter
        PG.CenterPoint = CP

        Dim C As Drawing2D.ColorBlend = New Drawing2D.ColorBlend(F.Gradient.N + 2)
        ' Compute color steps
        BuildColorBlendFromFill(C, F)

        PG.InterpolationColors = C
        ' The clone belongs to the caller; the local brush and path are released right after.
        fillBrush = CType(PG.Clone, Brush)
        PG.Dispose()
        GP.Dispose()

    End Sub

    ''' <summary>
    ''' Picks one entry of the symbol table from the palette selector and column selector, then
    ''' draws each of that entry's glyph codes onto consecutive buttons and hides every button after
    ''' them.
    ''' </summary>
    Public Sub ShowSymbolGlyphButtons(ByVal NumColors As Integer, ByVal NumColumns As Integer, ByVal Note As String, ByVal FontShift As Integer, ByRef V() As Button)

        ' show/activate symbol picker with internal/simulated symbols
        Dim i As Integer, n As Integer
        Dim G As ChartStructures.SymbolStructure
        Dim L As Integer
        Dim pt As ChartStructures.TextSymbolDetailStructure()

        ' determine which palette and the number of choices
        Select Case NumColors
            ' Selector 1 maps column choices 0 to 10 onto table indices out of order; for example,
            ' NumColumns 4 gives L = 14 and NumColumns 10 gives L = 6. A column value not listed
            ' leaves L at its default of 0.
            Case 1
                ' arrow symbols
                Select Case NumColumns
                    Case 0
                        L = 9
                    Case 1
                        L = 10
                    Case 2
                        L = 11
                    Case 3
                        L = 12
                    Case 4
                        L = 14
                    Case 5
                        L = 15
                    Case 6
                        L = 16
                    Case 7
                        L = 7
                    Case 8
                        L = 8
                    Case 9
                        L = 13
                    Case 10
                        L = 6
                End Select
            ' Selector 2 maps columns 0 to 5 directly onto table indices 0 to 5.
            Case 2
                ' brushes
                Select Case NumColumns
                    Case 0
                        L = 0
                    Case 1
                        L = 1
                    Case 2
                        L = 2
                    Case 3
                        L = 3
                    Case 4
                        L = 4
                    Case 5
                        L = 5
                End Select
            ' Any other selector returns before any button is changed.
            Case Else
                ' none
                Exit Sub
        End Select

        pt = ReportSettings.SymbolTable.D

        ' The font shift only takes effect for table entry 6; every other entry draws its codes
        ' unshifted.
        If L <> 6 Then FontShift = 0

        ' A fixed font name stored in the table entry overrides the font passed in through Note.
        If pt(L).FixedFontName.Length > 0 Then
            Note = pt(L).FixedFontName
        End If
        G.Shape.FontName = Note
        ' N is an inclusive upper index, so N + 1 buttons are shown, starting at V(0).
        For i = 0 To pt(L).N
            V(i).Visible = True

            ' Example: with L = 6, code 65 and FontShift 100, the value is 165. Other entries keep
            ' 65.
            G.Shape.Value = pt(L).Code(i) + FontShift

            ' The shifted code is clamped to the range 0 to 98303 before it is drawn or stored.
            If G.Shape.Value > 98303 Then G.Shape.Value = 98303
            If G.Shape.Value < 0 Then G.Shape.Value = 0
            ' The template fill is cloned on every pass so each drawn glyph starts from an
            ' unmodified copy.
            G.Fill = CType(Tolerances.ButtonLayoutCounts.Row1(22).Clone, ChartStructures.FillStructure)

            G.BorderColor = Color.Black
            AxisRangeCalculator.DrawSymbolImage(2, G, V(i).Image)
            ' The clamped code is stored as text in the button's Tag, so the code travels with the
            ' button.
            V(i).Tag = CStr(G.Shape.Value)

        Next i
        ' Hides every remaining button through index 255, so V must have at least 256 elements. If
        ' N is 255 or more, the loop does not run.
        For n = pt(L).N + 1 To 255
            V(n).Visible = False
        Next n
    End Sub

    ''' <summary>
    ''' Sets OK when xVal, converted to a Double, is acceptable for the data type, and returns the
    ''' converted number in x. The value -1.7E+308 marks a missing value or an unset bound. A data
    ''' type other than 0, 1 or 2 leaves OK False and x unchanged.
    ''' </summary>
    Public Sub ValidateAxisValue(ByRef xVal As Object, ByVal DataType As Integer, ByVal Val_Lower As Double, ByVal Val_Upper As Double, ByRef x As Double, ByRef OK As Boolean)
        OK = False
        Select Case DataType
            ' Type 0 accepts any number except the missing-value marker.
            Case 0
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    OK = True
                End If

            ' Type 1 needs the value inside the inclusive bounds, and a bound set to the marker is
            ' not checked. Example: Lower 2, Upper 10, x 12 gives OK False; with Upper unset, x 12
            ' passes.
            Case 1
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    If Val_Upper = -1.7E+308 Then
                        If Val_Lower = -1.7E+308 Then
                            OK = True
                        Else
                            If Val_Lower <= x Then OK = True
                        End If
                    Else
                        If x <= Val_Upper Then
                            If Val_Lower = -1.7E+308 Then
                                OK = True
                            Else
                                If Val_Lower <= x Then OK = True
                            End If
                        End If
                    End If
                End If
            ' Type 2 needs a strictly positive value first, which also rejects the marker, and
            ' then applies the same inclusive bounds. Example: Lower 1, Upper unset, x 0.5 gives
            ' OK False.
            Case 2
                x = CDbl(xVal)
                If x > 0 Then
                    If Val_Upper = -1.7E+308 Then
                        If Val_Lower = -1.7E+308 Then
                            OK = True
                        Else
                            If Val_Lower <= x Then OK = True
                        End If
                    Else
                        If x <= Val_Upper Then
                            If Val_Lower = -1.7E+308 Then
                                OK = True
                            Else
                                If Val_Lower <= x Then OK = True
                            End If
                        End If
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Works like ValidateAxisValue, but for types 1 and 2 it moves an out-of-range x onto the
    ''' nearest bound instead of rejecting it, and then reports OK True.
    ''' </summary>
    Public Sub ClampAxisValue(ByRef xVal As Object, ByVal DataType As Integer, ByVal Val_Lower As Double, ByVal Val_Upper As Double, ByRef x As Double, ByRef OK As Boolean)
        OK = False
        Select Case DataType
            Case 0
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    OK = True
                End If

            ' The upper bound is checked first: x above it becomes Val_Upper; otherwise x below a
            ' set lower bound becomes Val_Lower. Example: Lower 2, Upper 10, x 12 ends as 10, and
            ' x 1 ends as 2.
            Case 1
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    If Val_Upper = -1.7E+308 Then
                        If Val_Lower = -1.7E+308 Then
                        Else
                            If Val_Lower <= x Then
                            Else
                                x = Val_Lower
                            End If
                        End If
                    Else
                        If x <= Val_Upper Then
                            If Val_Lower = -1.7E+308 Then
                            Else
                                If Val_Lower <= x Then
                                Else
                                    x = Val_Lower
                                End If
                            End If
                        Else
                            x = Val_Upper
                        End If
                    End If
                End If
                ' Type 1 reports OK True even when x is the missing-value marker, which it leaves
                ' as it is.
                OK = True
            ' Type 2 clamps positive values the same way. Zero or a negative value becomes 0.0005
            ' and is not then compared with the bounds. The marker is left as it is, and OK is
            ' still True.
            Case 2
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                    ' just do nothing
                Else
                    If (x > 0) Then
                        If Val_Upper = -1.7E+308 Then
                            If Val_Lower = -1.7E+308 Then
                            Else
                                If Val_Lower <= x Then
                                Else
                                    x = Val_Lower
                                End If
                            End If
                        Else
                            If x <= Val_Upper Then
                                If Val_Lower = -1.7E+308 Then
                                Else
                                    If Val_Lower <= x Then
                                    Else
                                        x = Val_Lower
                                    End If
                                End If
                            Else
                                x = Val_Upper
                            End If
                        End If
                    Else
                        x = 0.0005
                    End If
                End If
                OK = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs the same clamping as ClampAxisValue and also reports in IsshowMsg whether x was left
    ''' alone: it starts True and is set False at each place where x is replaced by a bound or by
    ''' 0.0005.
    ''' </summary>
    Public Sub ClampAxisValueWithFlag(ByRef xVal As Object, ByVal DataType As Integer, ByVal Val_Lower As Double, ByVal Val_Upper As Double, ByRef x As Double, ByRef OK As Boolean, ByRef IsshowMsg As Boolean)
        OK = False
        IsshowMsg = True
        Select Case DataType
            ' Type 0 never changes x, so IsshowMsg stays True here even when OK is False.
            Case 0
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    OK = True
                End If

            Case 1
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                Else
                    If Val_Upper = -1.7E+308 Then
                        If Val_Lower = -1.7E+308 Then
                        Else
                            If Val_Lower <= x Then
                            Else
                                x = Val_Lower
                                IsshowMsg = False
                            End If
                        End If
                    Else
                        If x <= Val_Upper Then
                            If Val_Lower = -1.7E+308 Then
                            Else
                                If Val_Lower <= x Then
                                Else
                                    x = Val_Lower
                                    IsshowMsg = False
                                End If
                            End If
                        Else
                            ' Example: Lower 2, Upper 10, x 12 ends with x 10, OK True and
                            ' IsshowMsg False.
                            x = Val_Upper
                            IsshowMsg = False
                        End If
                    End If
                End If
                OK = True
            Case 2
                x = CDbl(xVal)
                If x = -1.7E+308 Then
                    ' just do nothing
                Else
                    If (x > 0) Then
                        If Val_Upper = -1.7E+308 Then
                            If Val_Lower = -1.7E+308 Then
                            Else
                                If Val_Lower <= x Then
                                Else
                                    x = Val_Lower
                                    IsshowMsg = False
                                End If
                            End If
                        Else
                            If x <= Val_Upper Then
                                If Val_Lower = -1.7E+308 Then
                                Else
                                    If Val_Lower <= x Then
                                    Else
                                        x = Val_Lower
                                        IsshowMsg = False
                                    End If
                                End If
                            Else
                                x = Val_Upper
                                IsshowMsg = False
                            End If
                        End If
                    Else
                        ' A value of zero or less on a type 2 axis is replaced with 0.0005 and
                        ' counts as a change.
                        x = 0.0005
                        IsshowMsg = False
                    End If
                End If
                OK = True
        End Select
    End Sub

    ''' <summary>
    ''' Picks a color from one of three theme palettes by index, records it as recently used, and
    ''' paints a square swatch of it as the button's image. For index 0 or any index outside 1 to
    ''' 70, RetColor keeps the value passed in and that color is painted.
    ''' </summary>
    Public Sub RenderColorSwatch(ByVal i As Integer, ByRef V As Button, ByRef RetColor As Integer)


        ' color button with default (top right) color
        Dim F As ChartStructures.FillStructure = CType(Tolerances.ButtonLayoutCounts.Row1(1).Clone, ChartStructures.FillStructure)
        Dim A As Bitmap, D0 As Integer, D1 As Integer
        Dim BB As Brush, G As Graphics

        Select Case i
            ' V is converted with CType, which throws if the control is not a SplitButton. The
            ' swatch is still painted afterwards using the incoming RetColor.
            Case -1
                ' changed v from button control to splitbutton control
                Dim V1 As RENLEVO1.SplitButton = CType(V, RENLEVO1.SplitButton)
                PopulateButtonPalette(V1)
                V = V1
            Case Is = 0
            ' Indices map into three palettes: 1 to 30 read Col(i), 31 to 50 read Col2(i - 30),
            ' and 51 to 70 read Col3(i - 50). For example, i = 35 reads Col2(5).
            Case 1 To 30
                ' use decimal colors
                RetColor = ReportSettings.ThemeColors.Col(i)
                ColorConversion.PushRecentColorIndex(RetColor)
            Case 31 To 50
                ' custom choice
                RetColor = ReportSettings.ThemeColors.Col2(i - 30)
                ColorConversion.PushRecentColorIndex(RetColor)
            Case 51 To 70
                RetColor = ReportSettings.ThemeColors.Col3(i - 50)
                ColorConversion.PushRecentColorIndex(RetColor)
            Case Else

        End Select

        ' offset to allow for the border
        D0 = V.Height - 16
        ' The swatch is square, with sides 16 pixels less than the button height; a 40-pixel
        ' button gets a 24 by 24 bitmap. The Bitmap needs a positive size, so the button must be
        ' taller than 16 pixels.
        D1 = D0
        ' compute color swatch size
        F.Bounds.Height = D0
        F.Bounds.Width = D1
        A = New Bitmap(D1, D0)
        G = Graphics.FromImage(A)
        ' create a color swatch for this menu
        Try

            F.IsColorBar = False
            ' The integer is read as a packed ARGB value, so its high byte becomes the alpha.
            F.SolidColor = Color.FromArgb(RetColor)
            F.BrushType = 1
            CreateFillBrush(0, F, 0, BB)
            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            G.FillRectangle(BB, F.Bounds)
            ' The bitmap is handed to the button as its image and is not disposed here. Only the
            ' Graphics is released in the Finally block.
            V.Image = A

            ' release the brush and other resources if used
            BB.Dispose()
        Finally
            If Not G Is Nothing Then DirectCast(G, IDisposable).Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Does the same as RenderColorSwatch, but returns the selection as a Color and records it with
    ''' PushRecentColor instead of the integer index form.
    ''' </summary>
    Public Sub RenderColorSwatchFromColor(ByVal i As Integer, ByRef V As Button, ByRef RetColor As Color)
        ' color button with default (top right) color
        Dim F As ChartStructures.FillStructure = CType(Tolerances.ButtonLayoutCounts.Row1(1).Clone, ChartStructures.FillStructure)
        Dim A As Bitmap, D0 As Integer, D1 As Integer
        Dim BB As Brush, G As Graphics

        Select Case i
            Case -1
                ' changed v from button control to splitbutton control
                Dim V1 As RENLEVO1.SplitButton = CType(V, RENLEVO1.SplitButton)
                PopulateButtonPalette(V1)
                V = V1
            Case Is = 0
            Case 1 To 30
                ' use decimal colors
                RetColor = Color.FromArgb(ReportSettings.ThemeColors.Col(i))
                ColorConversion.PushRecentColor(RetColor)
            Case 31 To 50
                ' custom choice
                RetColor = Color.FromArgb(ReportSettings.ThemeColors.Col2(i - 30))
                ColorConversion.PushRecentColor(RetColor)
            Case 51 To 70
                RetColor = Color.FromArgb(ReportSettings.ThemeColors.Col3(i - 50))
                ColorConversion.PushRecentColor(RetColor)
            Case Else

        End Select

        ' offset to allow for the border
        D0 = V.Height - 16
        ' The same square sizing applies here: sides equal the button height minus 16.
        D1 = D0
        ' compute color swatch size
        F.Bounds.Height = D0
        F.Bounds.Width = D1
        A = New Bitmap(D1, D0)
        G = Graphics.FromImage(A)
        ' create a color swatch for this menu
        Try

            F.IsColorBar = False
            F.SolidColor = RetColor
            F.BrushType = 1
            CreateFillBrush(0, F, 0, BB)
            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            G.FillRectangle(BB, F.Bounds)
            ' The button keeps the bitmap as its image, and the Graphics drawing on it is disposed
            ' in the Finally block.
            V.Image = A

            ' release the brush and other resources if used
            BB.Dispose()
        Finally
            If Not G Is Nothing Then DirectCast(G, IDisposable).Dispose()
        End Try

    End Sub

End Module
End Namespace
