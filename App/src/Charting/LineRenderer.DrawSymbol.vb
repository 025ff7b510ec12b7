' Draws one chart marker symbol centred on a point onto a GDI+ Graphics. DrawSymbol branches on
' symbol.Shape.Value into filled circles, regular polygons, two-radius star outlines, font glyphs,
' free text and stroked line marks. Each branch sizes its shape from symbol.Radius, scaled by
' symbol.PcntSize, sets the bounds of a cloned fill, gets a brush from CreateFillBrush, draws, and
' outlines the shape with a solid border pen when BorderWidth is positive. CalculatePolygonPoints
' supplies the vertex rings for the polygon branches, DrawCenteredText places glyphs and text by
' their measured size, and GetSymbolCharCode maps a shape value to the character drawn. Brushes,
' pens and fonts are created on each call and disposed before returning, but the smoothing and
' text hints set on gfx stay in place for the caller.
Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Renders symbol at (centerX, centerY). A shape value that matches no Case draws nothing. Each
    ''' branch uses only its own group of the locals declared below.
    ''' </summary>
    Friend Sub DrawSymbol(ByVal symbol As ChartStructures.SymbolStructure, ByVal centerX As Single, ByVal centerY As Single, ByRef gfx As Graphics)

        Dim fill As ChartStructures.FillStructure

        Dim fillMode As Integer
        Dim radius As Single
        Dim diameter As Single
        Dim circleBrush As Brush
        Dim circleRect As RectangleF
        Dim circleLeft As Single
        Dim circleTop As Single
        Dim circlePen As Pen

        Dim radiusScale As Single
        Dim startAngle As Integer
        Dim sizeFactor As Single
        Dim starFillMode As Integer
        Dim starRadius As Single
        Dim starDiameter As Single
        Dim starBrush As Brush
        Dim starPoints() As PointF
        Dim pointCount As Integer
        Dim starLeft As Single
        Dim starTop As Single
        Dim starPen As Pen

        Dim outerScale As Single
        Dim outerAngle As Integer
        Dim innerAngle As Integer
        Dim diamondFactor As Single
        Dim diamondFillMode As Integer
        Dim outerRadius As Single
        Dim innerRadius As Single
        Dim diamondDiameter As Single
        Dim diamondBrush As Brush
        Dim outerPoints() As PointF
        Dim innerPoints() As PointF
        Dim diamondPoints() As PointF
        Dim diamondPointCount As Integer
        Dim diamondLeft As Single
        Dim diamondTop As Single
        Dim diamondPen As Pen

        Dim charFont As Font
        Dim charFontSize As Decimal
        Dim charBrush As Brush
        Dim charSize As Single

        Dim textFont As Font
        Dim textFontSize As Decimal
        Dim textBrush As Brush
        Dim textSize As Single

        Dim unicodeFont As Font
        Dim unicodeFontSize As Decimal
        Dim unicodeBrush As Brush
        Dim unicodeSize As Single

        Dim halfLength As Single
        Dim linePen As Pen
        Dim lineBrush As Brush
        Dim lineSize As Single
        Dim lineWidth As Single
        Dim savedSmoothing As Integer
        Dim ewStart, ewEnd As PointF
        Dim nsStart, nsEnd As PointF
        Dim rightDiagStart, rightDiagEnd As PointF
        Dim leftDiagStart, leftDiagEnd As PointF
        Dim arrowStemStart, arrowLeftStart, arrowRightStart, arrowStemEnd, arrowLeftEnd, arrowRightEnd As PointF
        Dim crossHStart, crossVStart, crossHEnd, crossVEnd As PointF
        Dim xMarkStart1, xMarkStart2, xMarkEnd1, xMarkEnd2 As PointF
        Dim starHStart, starVStart, starDiag1Start, starDiag2Start, starHEnd, starVEnd, starDiag1End, starDiag2End As PointF
        Dim smallEwStart, smallEwEnd As PointF
        Dim vsmallEwStart, vsmallEwEnd As PointF
        Dim smallNsStart, smallNsEnd As PointF
        Dim vsmallNsStart, vsmallNsEnd As PointF
        Dim smallRightDiagStart, smallRightDiagEnd As PointF
        Dim vsmallRightDiagStart, vsmallRightDiagEnd As PointF
        Dim smallLeftDiagStart, smallLeftDiagEnd As PointF
        Dim vsmallLeftDiagStart, vsmallLeftDiagEnd As PointF
        Dim vsmallEwLineStart, vsmallEwLineEnd As PointF

        ' The Case ... To ... ranges depend on the numeric order of SymbolShapeEnum, so every
        ' value between the named bounds takes that branch.
        Select Case symbol.Shape.Value

            Case SymbolShapeEnum.BALLOON 'A circle

                fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                fill.IsColorBar = False

                radius = symbol.Radius
                ' A positive PcntSize scales Radius as a percentage: Radius 8 at 150 gives 12,
                ' which makes a circle 24 across. A zero or negative PcntSize ignores Radius and
                ' uses ReportSettings.DefaultRadius.
                If symbol.PcntSize > 0 Then radius = CSng(radius * symbol.PcntSize * 0.01) Else radius = ReportSettings.DefaultRadius
                ' Keeps the ellipse and the fill bounds at least 2 units across when the scaled
                ' radius comes out zero or negative.
                If radius <= 0 Then radius = 1
                diameter = radius + radius

                circleLeft = centerX - radius
                circleTop = centerY - radius

                ' The fill's bounds become the circle's bounding square before fill is handed to
                ' CreateFillBrush.
                fill.Bounds.Height = diameter
                fill.Bounds.Width = diameter
                fill.Bounds.X = circleLeft
                fill.Bounds.Y = circleTop

                fillMode = 1
                ' Mode 0 is chosen only when the brush type is 2 and the gradient type is 7,
                ' because the two Ifs are nested. Every other fill uses mode 1.
                If fill.BrushType = 2 Then If fill.GradientType = 7 Then fillMode = 0

                ' CreateFillBrush returns the brush through its last argument. FillTransparency is
                ' converted to an alpha value first.
                CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), fillMode, fill, circleBrush)
                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                circleRect = New RectangleF(circleLeft, circleTop, diameter, diameter)
                gfx.FillEllipse(circleBrush, circleRect)
                ' When there is a border, the fill brush is disposed and the same variable is
                ' reused for a solid brush in the border colour and alpha. The Dispose after the
                ' If therefore releases whichever brush is current. The pen is released by the
                ' Using block.
                If symbol.BorderWidth > 0 Then
                    circleBrush.Dispose()
                    circleBrush = New SolidBrush(Color.FromArgb(TransparencyToAlpha(symbol.BorderColorTransparency), symbol.BorderColor))
                    circlePen = New Pen(circleBrush, symbol.BorderWidth)
                    Using circlePen
                        gfx.DrawEllipse(circlePen, circleRect)
                    End Using
                End If
                circleBrush.Dispose()


            ' Every shape value from ALT_STAR to STAR10 draws one regular polygon. The inner
            ' Select picks the corner count, the angle of the first corner and a size multiplier,
            ' and the single ring from CalculatePolygonPoints is filled and then optionally
            ' outlined.
            Case SymbolShapeEnum.ALT_STAR To SymbolShapeEnum.STAR10 'Stars


                starFillMode = 1
                fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                fill.CenterFlag = 1
                fill.IsColorBar = False

                radiusScale = 1
                Select Case symbol.Shape.Value
                    ' Four corners at 45, 135, 225 and 315 degrees make a square with level sides.
                    ' Mode 0 here needs only brush type 2 and gradient type 2, with no test on the
                    ' angle.
                    Case SymbolShapeEnum.STAR10
                        pointCount = 4
                        startAngle = 45
                        sizeFactor = 0.013
                        radiusScale = 1.3
                        If fill.BrushType = 2 Then If fill.GradientType = 2 Then starFillMode = 0
                    Case SymbolShapeEnum.STAR9
                        pointCount = 4
                        startAngle = 0
                        sizeFactor = 0.012
                        radiusScale = 1.2
                        ' Corners at 0, 90, 180 and 270 degrees make a diamond. In a single-line
                        ' If, the statements after a colon belong to the innermost Then. So only a
                        ' zero fill angle becomes 45 and switches to mode 0, and a nonzero angle
                        ' keeps mode 1.
                        If fill.BrushType = 2 Then If fill.GradientType = 2 Then If fill.Angle = 0 Then fill.Angle = 45 : starFillMode = 0
                    Case SymbolShapeEnum.STAR8
                        pointCount = 3
                        ' Three corners starting at 90 degrees make a triangle with its tip
                        ' straight up, because CalculatePolygonPoints subtracts the sine from y.
                        startAngle = 90
                        sizeFactor = 0.013
                        radiusScale = 1.3
                        If fill.BrushType = 2 Then If fill.GradientType = 1 Then If fill.Angle = 0 Then starFillMode = 0
                    ' STAR7, STAR6 and STAR5 are the same triangle turned so its tip points at
                    ' 180, 270 and 0 degrees. A zero fill angle becomes startAngle minus 90 (90,
                    ' 180 and -90), which is the tip's turn away from STAR8.
                    Case SymbolShapeEnum.STAR7
                        pointCount = 3
                        startAngle = 180
                        sizeFactor = 0.013
                        radiusScale = 1.3
                        If fill.BrushType = 2 Then If fill.GradientType = 1 Then If fill.Angle = 0 Then fill.Angle = 90 : starFillMode = 0
                    Case SymbolShapeEnum.STAR6
                        pointCount = 3
                        startAngle = 270
                        sizeFactor = 0.013
                        radiusScale = 1.3
                        If fill.BrushType = 2 Then If fill.GradientType = 1 Then If fill.Angle = 0 Then fill.Angle = 180 : starFillMode = 0
                    Case SymbolShapeEnum.STAR5
                        pointCount = 3
                        startAngle = 0
                        sizeFactor = 0.013
                        radiusScale = 1.3
                        If fill.BrushType = 2 Then If fill.GradientType = 1 Then If fill.Angle = 0 Then fill.Angle = -90 : starFillMode = 0
                    Case SymbolShapeEnum.STAR4
                        ' A pentagon starting at 18 degrees has corners at 18, 90, 162, 234 and
                        ' 306, so one corner points straight up.
                        pointCount = 5
                        startAngle = 18
                        sizeFactor = 0.01
                        radiusScale = 1.2
                        If fill.BrushType = 2 Then If fill.GradientType = 3 Then If fill.Angle = 0 Then starFillMode = 0
                    Case SymbolShapeEnum.STAR3
                        pointCount = 5
                        ' Starting at 54 degrees puts a corner at 270 (54 + 4 * 72), pointing
                        ' down. A zero fill angle is raised by 36 to give 36, which is 54 minus
                        ' STAR4's 18.
                        startAngle = 54
                        sizeFactor = 0.01
                        radiusScale = 1.2
                        If fill.BrushType = 2 Then If fill.GradientType = 3 Then If fill.Angle = 0 Then fill.Angle += 36 : starFillMode = 0
                    Case SymbolShapeEnum.STAR2
                        pointCount = 6
                        ' A hexagon with corners at 30, 90, 150 and so on has corners pointing up
                        ' and down. A zero fill angle becomes 30, the turn from STAR1's start of
                        ' 0.
                        startAngle = 30
                        sizeFactor = 0.011
                        radiusScale = 1.1
                        If fill.BrushType = 2 Then If fill.GradientType = 4 Then If fill.Angle = 0 Then fill.Angle += 30 : starFillMode = 0
                    Case SymbolShapeEnum.STAR1
                        pointCount = 6
                        ' Starting at 0 degrees puts the hexagon's corners at the left and the
                        ' right.
                        startAngle = 0
                        sizeFactor = 0.011
                        radiusScale = 1.1
                        fill.CenterFlag = 1
                        If fill.BrushType = 2 Then If fill.GradientType = 4 Then If fill.Angle = 0 Then starFillMode = 0
                    Case SymbolShapeEnum.STAR
                        ' An octagon with a corner every 45 degrees, starting from 0.
                        pointCount = 8
                        startAngle = 0
                        sizeFactor = 0.01
                        radiusScale = 1.05
                        fill.CenterFlag = 1
                        If fill.BrushType = 2 Then If fill.GradientType = 6 Then If fill.Angle = 0 Then starFillMode = 0
                    Case SymbolShapeEnum.ALT_STAR
                        pointCount = 8
                        ' Starting at 23 degrees turns the octagon by about half a step. A zero
                        ' fill angle becomes 23 to match.
                        startAngle = 23
                        sizeFactor = 0.01
                        radiusScale = 1.05
                        If fill.BrushType = 2 Then If fill.GradientType = 6 Then If fill.Angle = 0 Then fill.Angle += 23 : starFillMode = 0
                End Select

                ' The multiplier is applied before the percentage. STAR4 with Radius 5 and
                ' PcntSize 50 gives 5 * 1.2 * 50 * 0.01 = 3. A non-positive PcntSize falls back to
                ' DefaultRadius without the multiplier.
                starRadius = symbol.Radius * radiusScale
                If symbol.PcntSize > 0 Then starRadius = CSng(starRadius * symbol.PcntSize * 0.01) Else starRadius = ReportSettings.DefaultRadius
                If starRadius <= 0 Then starRadius = 1
                starDiameter = starRadius + starRadius

                starLeft = centerX - starRadius
                starTop = centerY - starRadius

                ' The bounds are the square around the circle on which every corner lies.
                fill.Bounds.Height = starDiameter
                fill.Bounds.Width = starDiameter
                fill.Bounds.X = starLeft
                fill.Bounds.Y = starTop

                CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), starFillMode, fill, starBrush)
                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                'Calculate the polygon points
                CalculatePolygonPoints(pointCount, startAngle, starRadius, centerX, centerY, starPoints)
                ' The ring lists its corners in angle order, so FillPolygon and DrawPolygon join
                ' neighbouring corners and close the shape.
                gfx.FillPolygon(starBrush, starPoints)
                ' The border is handled as in the circle branch. The last Dispose frees the border
                ' brush when one was created.
                If symbol.BorderWidth > 0 Then
                    starBrush.Dispose()
                    starBrush = New SolidBrush(Color.FromArgb(TransparencyToAlpha(symbol.BorderColorTransparency), symbol.BorderColor))
                    starPen = New Pen(starBrush, symbol.BorderWidth)
                    Using starPen
                        gfx.DrawPolygon(starPen, starPoints)
                    End Using
                End If
                starBrush.Dispose()

            ' Builds a star outline from two rings with the same corner count. The outer tips and
            ' the inner notches sit half a step apart and are interleaved into one polygon with
            ' twice as many corners.
            Case SymbolShapeEnum.ALT_DIAMOND, SymbolShapeEnum.DIAMOND

                diamondFillMode = 1
                fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                fill.IsColorBar = False

                outerScale = 1.1
                Select Case symbol.Shape.Value
                    Case SymbolShapeEnum.ALT_DIAMOND
                        ' Tips at 0, 90, 180 and 270 degrees with notches at 45, 135 and so on
                        ' give a four-pointed star. innerRadius starts as a raw 2.4.
                        diamondPointCount = 4
                        outerAngle = 0
                        innerAngle = 45
                        diamondFactor = 0.011
                        innerRadius = 2.4
                        If fill.BrushType = 2 Then If fill.GradientType = 7 Then diamondFillMode = 0
                    Case SymbolShapeEnum.DIAMOND
                        ' Tips at 18, 90, 162, 234 and 306 degrees with notches 36 degrees later
                        ' give a five-pointed star with one tip up.
                        diamondPointCount = 5
                        outerAngle = 18
                        innerAngle = 54
                        diamondFactor = 0.012
                        innerRadius = 2
                        If fill.BrushType = 2 Then If fill.GradientType = 7 Then diamondFillMode = 0
                End Select

                outerRadius = symbol.Radius * outerScale
                ' Both assignments before Else run only for a positive PcntSize, and both radii
                ' use diamondFactor rather than 0.01. DIAMOND with Radius 5 at PcntSize 100 gives
                ' an outer radius of 5 * 1.1 * 100 * 0.012 = 6.6 and an inner radius of 2 * 100 *
                ' 0.012 = 2.4. Otherwise the outer radius becomes DefaultRadius and the inner
                ' keeps its raw 2.4 or 2.
                If symbol.PcntSize > 0 Then outerRadius = outerRadius * symbol.PcntSize * diamondFactor : innerRadius = innerRadius * symbol.PcntSize * diamondFactor Else outerRadius = ReportSettings.DefaultRadius
                ' Only the outer radius has a lower limit.
                If outerRadius <= 0 Then outerRadius = 1
                diamondDiameter = outerRadius + outerRadius

                diamondLeft = centerX - outerRadius
                diamondTop = centerY - outerRadius

                fill.Bounds.Height = diamondDiameter
                fill.Bounds.Width = diamondDiameter
                fill.Bounds.X = diamondLeft
                fill.Bounds.Y = diamondTop


                ' As with the circle, mode 0 is chosen only for brush type 2 with gradient type 7.
                CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), diamondFillMode, fill, diamondBrush)
                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                'Calculate the polygon points
                CalculatePolygonPoints(diamondPointCount, outerAngle, outerRadius, centerX, centerY, outerPoints)

                CalculatePolygonPoints(diamondPointCount, innerAngle, innerRadius, centerX, centerY, innerPoints)

                ' Alternating outer and inner points walks tip, notch, tip, notch around the
                ' centre. The ReDim bounds 7 and 9 are the last indexes of 8 and 10 points, which
                ' is twice each ring's count, so every ring entry is used exactly once.
                Select Case symbol.Shape.Value
                    Case SymbolShapeEnum.ALT_DIAMOND
                        ReDim diamondPoints(7)
                        diamondPoints(0) = outerPoints(0)
                        diamondPoints(1) = innerPoints(0)
                        diamondPoints(2) = outerPoints(1)
                        diamondPoints(3) = innerPoints(1)
                        diamondPoints(4) = outerPoints(2)
                        diamondPoints(5) = innerPoints(2)
                        diamondPoints(6) = outerPoints(3)
                        diamondPoints(7) = innerPoints(3)
                    Case SymbolShapeEnum.DIAMOND
                        ReDim diamondPoints(9)
                        diamondPoints(0) = outerPoints(0)
                        diamondPoints(1) = innerPoints(0)
                        diamondPoints(2) = outerPoints(1)
                        diamondPoints(3) = innerPoints(1)
                        diamondPoints(4) = outerPoints(2)
                        diamondPoints(5) = innerPoints(2)
                        diamondPoints(6) = outerPoints(3)
                        diamondPoints(7) = innerPoints(3)
                        diamondPoints(8) = outerPoints(4)
                        diamondPoints(9) = innerPoints(4)
                End Select

                ' Fills the interleaved outline, then applies the same optional border swap as the
                ' other filled shapes.
                gfx.FillPolygon(diamondBrush, diamondPoints)
                If symbol.BorderWidth > 0 Then
                    diamondBrush.Dispose()
                    diamondBrush = New SolidBrush(Color.FromArgb(TransparencyToAlpha(symbol.BorderColorTransparency), symbol.BorderColor))
                    diamondPen = New Pen(diamondBrush, symbol.BorderWidth)
                    Using diamondPen
                        gfx.DrawPolygon(diamondPen, diamondPoints)
                    End Using
                End If
                diamondBrush.Dispose()


            ' Every value from CIRCLE_A to DEFAULT_CHAR draws one font glyph. Its character code
            ' comes from the shape value itself, through GetSymbolCharCode.
            Case SymbolShapeEnum.CIRCLE_A To SymbolShapeEnum.DEFAULT_CHAR 'Font characters

                ' The font size scales 9 points by Radius relative to DefaultRadius. A Radius
                ' equal to DefaultRadius gives 9, and twice that gives 18. A zero result, such as
                ' from Radius 0, falls back to 9.
                charFontSize = CDec((9 * symbol.Radius) / ReportSettings.DefaultRadius)
                If charFontSize = 0 Then charFontSize = CDec(9)
                ' PcntSize then scales the font as a percentage, so 9 at 200 becomes 18. It also
                ' sets charSize to Radius * PcntSize * 0.024, so Radius 5 at 100 gives 12. Without
                ' a percentage, charSize is twice Radius and the font size is left unchanged.
                If symbol.PcntSize > 0 Then
                    charSize = CSng(symbol.Radius * symbol.PcntSize * 0.024)
                    charFontSize = CDec(charFontSize * (symbol.PcntSize * 0.01))
                Else
                    charSize = symbol.Radius * 2
                End If

                fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                fill.IsColorBar = False

                If charSize <= 0 Then charSize = 1

                ' charSize only sizes the fill bounds given to CreateFillBrush. The square starts
                ' 0.6 of its side to the left of and above the centre, so it reaches 0.4 past the
                ' centre. The glyph itself is placed by DrawCenteredText from its measured size.
                fill.Bounds.Height = charSize
                fill.Bounds.Width = charSize
                fill.Bounds.X = CSng(centerX - (charSize * 0.6))
                fill.Bounds.Y = CSng(centerY - (charSize * 0.6))

                ' Glyphs always use fill mode 1, whatever the brush or gradient type.
                CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), 1, fill, charBrush)
                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                gfx.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

                ' Creating a Font throws when the family cannot be built in the requested style.
                ' So Regular is tried first, then Italic for families that lack a regular face,
                ' and last the family named by GetText(2164) in Regular.
                Try
                    charFont = New Font(symbol.Shape.FontName, Convert.ToSingle(charFontSize), FontStyle.Regular)
                Catch
                    Try
                        charFont = New Font(symbol.Shape.FontName, Convert.ToSingle(charFontSize), FontStyle.Italic)
                    Catch
                        charFont = New Font(GetText(2164), Convert.ToSingle(charFontSize), FontStyle.Regular)
                    End Try
                End Try

                ' The character code is turned into a character with ChrW. The font and the brush
                ' are released once the glyph is drawn.
                DrawCenteredText(charBrush, charFont, ChrW(GetSymbolCharCode(symbol.Shape.Value)), centerX, centerY, gfx)
                charFont.Dispose()

                charBrush.Dispose()

            Case SymbolShapeEnum.CHARACTER 'Custom text

                ' Draws symbol.Shape.Text. An empty string skips the branch, so no brush or font
                ' is created.
                If symbol.Shape.Text.Length > 0 Then
                    ' Uses the same sizing as the glyph branch: 9 points scaled by Radius over
                    ' DefaultRadius, then by PcntSize as a percentage.
                    textFontSize = CDec((9 * symbol.Radius) / ReportSettings.DefaultRadius)
                    If textFontSize = 0 Then textFontSize = CDec(9)
                    If symbol.PcntSize > 0 Then
                        textSize = CSng(symbol.Radius * symbol.PcntSize * 0.024)
                        textFontSize = CDec(textFontSize * symbol.PcntSize * 0.01)
                    Else
                        textSize = symbol.Radius * 2
                    End If
                    If textSize <= 0 Then textSize = 1

                    fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                    fill.IsColorBar = False

                    fill.Bounds.Height = textSize
                    fill.Bounds.Width = textSize
                    ' Offsets the fill square by 0.6 of its side, as in the glyph branch. The text
                    ' is centred separately by DrawCenteredText.
                    fill.Bounds.X = CSng(centerX - (textSize * 0.6))
                    fill.Bounds.Y = CSng(centerY - (textSize * 0.6))

                    CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), 1, fill, textBrush)
                    gfx.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                    gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    ' Uses the same three-step font fallback as the glyph branch.
                    Try
                        textFont = New Font(symbol.Shape.FontName, Convert.ToSingle(textFontSize), FontStyle.Regular)
                    Catch
                        Try
                            textFont = New Font(symbol.Shape.FontName, Convert.ToSingle(textFontSize), FontStyle.Italic)
                        Catch
                            textFont = New Font(GetText(2164), Convert.ToSingle(textFontSize), FontStyle.Regular)
                        End Try
                    End Try

                    DrawCenteredText(textBrush, textFont, symbol.Shape.Text, centerX, centerY, gfx)
                    textFont.Dispose()

                    textBrush.Dispose()
                End If

            Case SymbolShapeEnum.UNICODE 'Unicode characters from font

                ' Follows the CHARACTER steps line for line, drawing Shape.Text in Shape.FontName.
                ' Empty text draws nothing.
                If symbol.Shape.Text.Length > 0 Then
                    unicodeFontSize = CDec((9 * symbol.Radius) / ReportSettings.DefaultRadius)
                    If unicodeFontSize = 0 Then unicodeFontSize = CDec(9)
                    If symbol.PcntSize > 0 Then
                        unicodeSize = CSng(symbol.Radius * symbol.PcntSize * 0.024)
                        unicodeFontSize = CDec(unicodeFontSize * symbol.PcntSize * 0.01)
                    Else
                        unicodeSize = symbol.Radius * 2
                    End If
                    If unicodeSize <= 0 Then unicodeSize = 1

                    fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                    fill.IsColorBar = False

                    fill.Bounds.Height = unicodeSize
                    fill.Bounds.Width = unicodeSize
                    fill.Bounds.X = CSng(centerX - (unicodeSize * 0.6))
                    fill.Bounds.Y = CSng(centerY - (unicodeSize * 0.6))

                    CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), 1, fill, unicodeBrush)
                    gfx.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                    gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    Try
                        unicodeFont = New Font(symbol.Shape.FontName, Convert.ToSingle(unicodeFontSize), FontStyle.Regular)
                    Catch
                        Try
                            unicodeFont = New Font(symbol.Shape.FontName, Convert.ToSingle(unicodeFontSize), FontStyle.Italic)
                        Catch
                            unicodeFont = New Font(GetText(2164), Convert.ToSingle(unicodeFontSize), FontStyle.Regular)
                        End Try
                    End Try

                    ' Centres the whole string on the point, whatever its length.
                    DrawCenteredText(unicodeBrush, unicodeFont, symbol.Shape.Text, centerX, centerY, gfx)
                    unicodeFont.Dispose()


                    unicodeBrush.Dispose()
                End If

            ' The stroked marks from VSMALL_EW_LINE to EW_LINE, plus NULL_SYMBOL, share this
            ' sizing. One pen built over the fill brush draws all of them.
            Case SymbolShapeEnum.VSMALL_EW_LINE To SymbolShapeEnum.EW_LINE, SymbolShapeEnum.NULL_SYMBOL

                fill = CType(symbol.Fill.Clone(), ChartStructures.FillStructure)
                fill.IsColorBar = False

                ' Radius 5 at PcntSize 100 gives a lineSize of 15, a halfLength of 6 and a pen 2
                ' wide. Without a percentage, the pen is 2 wide, each arm reaches DefaultRadius
                ' from the centre, and lineSize is four times Radius.
                If symbol.PcntSize > 0 Then
                    lineSize = CSng(symbol.Radius * symbol.PcntSize * 0.03)
                    halfLength = CSng(lineSize * 0.4)
                    lineWidth = CSng(symbol.PcntSize * 0.02)
                Else
                    lineWidth = 2
                    halfLength = ReportSettings.DefaultRadius
                    lineSize = symbol.Radius * 4
                End If

                ' lineSize only sets the fill bounds, so the lower limit keeps that square
                ' non-empty.
                If lineSize <= 0 Then lineSize = 1

                fill.Bounds.Height = lineSize
                fill.Bounds.Width = lineSize
                fill.Bounds.X = centerX - (lineSize / 2)
                fill.Bounds.Y = centerY - (lineSize / 2)

                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                CreateFillBrush(TransparencyToAlpha(symbol.FillTransparency), 1, fill, lineBrush)
                ' The pen takes its colour or gradient from the fill brush and its width from
                ' lineWidth.
                linePen = New Pen(lineBrush, lineWidth)

                gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                Select Case symbol.Shape.Value
                    Case SymbolShapeEnum.NULL_SYMBOL
                        ' Saves the current mode, which is AntiAlias as set just above, and turns
                        ' smoothing off so the small square has no blended edges, then restores
                        ' the mode. With a positive PcntSize, the square's side is PcntSize * 0.01
                        ' (1 at 100), and it is centred by halfLength = side / 2.
                        savedSmoothing = gfx.SmoothingMode
                        gfx.SmoothingMode = Drawing2D.SmoothingMode.None
                        If symbol.PcntSize > 0 Then lineWidth = CSng(symbol.PcntSize * 0.01) : halfLength = lineWidth / 2
                        gfx.FillRectangle(lineBrush, centerX - halfLength, centerY - halfLength, lineWidth, lineWidth)
                        gfx.SmoothingMode = CType(savedSmoothing, Drawing2D.SmoothingMode)
                    Case SymbolShapeEnum.EW_LINE
                        ' A horizontal stroke 2 * halfLength long through the centre.
                        ewStart = New PointF(centerX - halfLength, centerY)
                        ewEnd = New PointF(centerX + halfLength, centerY)
                        gfx.DrawLine(linePen, ewStart, ewEnd)
                    Case SymbolShapeEnum.NS_LINE
                        ' A vertical stroke of the same length.
                        nsStart = New PointF(centerX, centerY - halfLength)
                        nsEnd = New PointF(centerX, centerY + halfLength)
                        gfx.DrawLine(linePen, nsStart, nsEnd)
                    Case SymbolShapeEnum.RIGHT_DIAG_LINE
                        ' Dividing by 1.4142, about the square root of 2, shortens each axis
                        ' offset so the diagonal keeps a length of 2 * halfLength. For example, 6
                        ' becomes 4.24 and the endpoints stay 6 from the centre. Because y grows
                        ' downward, this line runs from lower left to upper right.
                        halfLength = CSng(halfLength / 1.4142)
                        rightDiagStart = New PointF(centerX - halfLength, centerY + halfLength)
                        rightDiagEnd = New PointF(centerX + halfLength, centerY - halfLength)
                        gfx.DrawLine(linePen, rightDiagStart, rightDiagEnd)
                    Case SymbolShapeEnum.LEFT_DIAG_LINE
                        halfLength = CSng(halfLength / 1.4142)
                        ' This line runs from upper left to lower right, shortened the same way.
                        leftDiagStart = New PointF(centerX - halfLength, centerY - halfLength)
                        leftDiagEnd = New PointF(centerX + halfLength, centerY + halfLength)
                        gfx.DrawLine(linePen, leftDiagStart, leftDiagEnd)
                    Case SymbolShapeEnum.ARROWHEAD_LINE
                        ' Three strokes meet at the centre: a stem rising above it and two legs
                        ' going down to the lower corners at halfLength on both axes, which makes
                        ' an inverted Y.
                        arrowStemStart = New PointF(centerX, centerY - halfLength) : arrowStemEnd = New PointF(centerX, centerY)
                        gfx.DrawLine(linePen, arrowStemStart, arrowStemEnd)
                        arrowLeftStart = New PointF(centerX - halfLength, centerY + halfLength) : arrowLeftEnd = New PointF(centerX, centerY)
                        gfx.DrawLine(linePen, arrowLeftStart, arrowLeftEnd)
                        arrowRightStart = New PointF(centerX, centerY) : arrowRightEnd = New PointF(centerX + halfLength, centerY + halfLength)
                        gfx.DrawLine(linePen, arrowRightStart, arrowRightEnd)
                    Case SymbolShapeEnum.TRIANGLE_LINE
                        ' Draws a horizontal and a vertical stroke crossing at the centre.
                        crossHStart = New PointF(centerX - halfLength, centerY) : crossHEnd = New PointF(centerX + halfLength, centerY)
                        gfx.DrawLine(linePen, crossHStart, crossHEnd)
                        crossVStart = New PointF(centerX, centerY - halfLength) : crossVEnd = New PointF(centerX, centerY + halfLength)
                        gfx.DrawLine(linePen, crossVStart, crossVEnd)
                    Case SymbolShapeEnum.ASTERICK_LINE
                        ' Draws two diagonals shortened by the square root of 2, which cross as an
                        ' X.
                        halfLength = CSng(halfLength / 1.4142)
                        xMarkStart1 = New PointF(centerX - halfLength, centerY + halfLength) : xMarkEnd1 = New PointF(centerX + halfLength, centerY - halfLength)
                        gfx.DrawLine(linePen, xMarkStart1, xMarkEnd1)
                        xMarkStart2 = New PointF(centerX - halfLength, centerY - halfLength) : xMarkEnd2 = New PointF(centerX + halfLength, centerY + halfLength)
                        gfx.DrawLine(linePen, xMarkStart2, xMarkEnd2)
                    Case SymbolShapeEnum.PLUS_LINE
                        starHStart = New PointF(centerX - halfLength, centerY) : starHEnd = New PointF(centerX + halfLength, centerY)
                        gfx.DrawLine(linePen, starHStart, starHEnd)
                        starVStart = New PointF(centerX, centerY - halfLength) : starVEnd = New PointF(centerX, centerY + halfLength)
                        ' The division comes after the vertical endpoints are set but before the
                        ' diagonals, so the upright strokes keep the full halfLength and the
                        ' diagonals reach the same distance from the centre. Moving the division
                        ' up would shorten the vertical stroke.
                        halfLength = CSng(halfLength / 1.4142)
                        gfx.DrawLine(linePen, starVStart, starVEnd)
                        starDiag1Start = New PointF(centerX - halfLength, centerY + halfLength) : starDiag1End = New PointF(centerX + halfLength, centerY - halfLength)
                        gfx.DrawLine(linePen, starDiag1Start, starDiag1End)
                        starDiag2Start = New PointF(centerX - halfLength, centerY - halfLength) : starDiag2End = New PointF(centerX + halfLength, centerY + halfLength)
                        gfx.DrawLine(linePen, starDiag2Start, starDiag2End)
                    Case SymbolShapeEnum.SMALL_EW_LINE
                        smallEwStart = New PointF(centerX - halfLength, centerY) : smallEwEnd = New PointF(centerX + halfLength, centerY)
                        ' ApplyArrowCap changes linePen before the stroke, because a pen's caps
                        ' take effect when it draws. The SMALL cases pass 0 and the VSMALL cases
                        ' pass 1, all with 18.
                        ApplyArrowCap(0, 18, linePen)
                        gfx.DrawLine(linePen, smallEwStart, smallEwEnd)
                    Case SymbolShapeEnum.VSMALL_EW
                        vsmallEwStart = New PointF(centerX - halfLength, centerY) : vsmallEwEnd = New PointF(centerX + halfLength, centerY)
                        ApplyArrowCap(1, 18, linePen)
                        gfx.DrawLine(linePen, vsmallEwStart, vsmallEwEnd)
                    Case SymbolShapeEnum.SMALL_NS_LINE
                        smallNsStart = New PointF(centerX, centerY - halfLength) : smallNsEnd = New PointF(centerX, centerY + halfLength)
                        ApplyArrowCap(0, 18, linePen)
                        gfx.DrawLine(linePen, smallNsStart, smallNsEnd)
                    Case SymbolShapeEnum.VSMALL_NS
                        vsmallNsStart = New PointF(centerX, centerY - halfLength) : vsmallNsEnd = New PointF(centerX, centerY + halfLength)
                        ApplyArrowCap(1, 18, linePen)
                        gfx.DrawLine(linePen, vsmallNsStart, vsmallNsEnd)
                    Case SymbolShapeEnum.SMALL_RIGHT_DIAG
                        ' The diagonal variants are shortened the same way as the plain diagonals
                        ' before the caps are applied.
                        halfLength = CSng(halfLength / 1.4142)
                        smallRightDiagStart = New PointF(centerX - halfLength, centerY + halfLength) : smallRightDiagEnd = New PointF(centerX + halfLength, centerY - halfLength)
                        ApplyArrowCap(0, 18, linePen)
                        gfx.DrawLine(linePen, smallRightDiagStart, smallRightDiagEnd)
                    Case SymbolShapeEnum.VSMALL_RIGHT_DIAG
                        halfLength = CSng(halfLength / 1.4142)
                        vsmallRightDiagStart = New PointF(centerX - halfLength, centerY + halfLength) : vsmallRightDiagEnd = New PointF(centerX + halfLength, centerY - halfLength)
                        ApplyArrowCap(1, 18, linePen)
                        gfx.DrawLine(linePen, vsmallRightDiagStart, vsmallRightDiagEnd)
                    Case SymbolShapeEnum.SMALL_LEFT_DIAG
                        halfLength = CSng(halfLength / 1.4142)
                        smallLeftDiagStart = New PointF(centerX - halfLength, centerY - halfLength) : smallLeftDiagEnd = New PointF(centerX + halfLength, centerY + halfLength)
                        ApplyArrowCap(0, 18, linePen)
                        gfx.DrawLine(linePen, smallLeftDiagStart, smallLeftDiagEnd)
                    Case SymbolShapeEnum.VSMALL_LEFT_DIAG
                        halfLength = CSng(halfLength / 1.4142)
                        vsmallLeftDiagStart = New PointF(centerX - halfLength, centerY - halfLength) : vsmallLeftDiagEnd = New PointF(centerX + halfLength, centerY + halfLength)
                        ApplyArrowCap(1, 18, linePen)
                        gfx.DrawLine(linePen, vsmallLeftDiagStart, vsmallLeftDiagEnd)
                    Case SymbolShapeEnum.VSMALL_EW_LINE
                        vsmallEwLineStart = New PointF(centerX - halfLength, centerY) : vsmallEwLineEnd = New PointF(centerX + halfLength, centerY)
                        ' This case passes 0 with 38 instead of 18.
                        ApplyArrowCap(0, 38, linePen)
                        gfx.DrawLine(linePen, vsmallEwLineStart, vsmallEwLineEnd)
                End Select

                ' Releases the brush and the pen, including any cap changes made to the pen.
                lineBrush.Dispose()
                linePen.Dispose()

        End Select

    End Sub



    ''' <summary>
    ''' The corners of a regular polygon (or the tips of a star) around (centerX, centerY): count points at the
    ''' given radius, the first at startAngle degrees (counterclockwise from the right), then every 360 / count.
    ''' </summary>
    Friend Sub CalculatePolygonPoints(ByVal count As Integer, ByVal startAngle As Double, ByVal radius As Double, ByVal centerX As Double, ByVal centerY As Double, ByRef points() As PointF)
        ' ReDim up to count - 1 gives exactly count entries, and a count of 0 gives an empty
        ' array.
        ReDim points(count - 1)
        For index As Integer = 0 To count - 1
            ' Angles step by 360 / count from startAngle, computed in floating point. Count 5 from
            ' 18 gives 18, 90, 162, 234 and 306.
            Dim angle As Double = startAngle + index * 360.0 / count
            ' The sine is subtracted because screen y grows downward, so increasing angles turn
            ' counterclockwise on screen and 90 degrees points up. For example, radius 10 at 90
            ' degrees gives (centerX, centerY - 10).
            points(index) = New PointF(CSng(centerX + radius * GeometryUtil.CosDegrees(angle)), CSng(centerY - radius * GeometryUtil.SinDegrees(angle)))
        Next
    End Sub

    ''' <summary>Writes text centered on (centerX, centerY).</summary>
    Friend Sub DrawCenteredText(ByVal brush As Brush, ByVal font As Font, ByVal text As String, ByVal centerX As Single, ByVal centerY As Single, ByRef gfx As Graphics)
        ' Null or empty text returns before anything is measured.
        If String.IsNullOrEmpty(text) Then Exit Sub
        Dim size As SizeF = gfx.MeasureString(text, font)
        ' Shifting the top-left corner by half the measured width and height puts the middle of
        ' the text's layout box on the point.
        gfx.DrawString(text, font, brush, centerX - size.Width / 2, centerY - size.Height / 2)
    End Sub

    ''' <summary>The character code of a font character symbol (shape values above 65535 wrap around).</summary>
    Friend Function GetSymbolCharCode(ByVal shapeValue As Integer) As Integer
        ' Values above 65535 are reduced by 65536 so they fit ChrW: 65600 becomes 64.
        If shapeValue > 65535 Then Return shapeValue - 65536
        Return shapeValue
    End Function
End Module
End Namespace
