' Draws small bitmaps and pens for chart lines with arrowheads. CreateArrowIcon and
' CreateSizedArrowIcon draw a horizontal sample line with an end arrow cap into a new bitmap. The
' line is shortened per arrow type so the cap stays inside the image. PopulateSplitButton lays out
' a split button's drop-down grid and fills its slots, row after row, with RenderFillPreview
' images. BuildArrowPen works out a fill rectangle wide enough to take in the arrow caps, turns it
' into a brush through CreateFillBrush, and then builds a pen from that brush with caps and a dash
' pattern.
Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Returns a new 26x24 bitmap through icon, with a one-pixel black line along y = 11 starting
    ''' at x = 1. The caller owns the bitmap; the pen and Graphics are disposed here.
    ''' </summary>
    Sub CreateArrowIcon(ByVal arrowType As Integer, ByRef icon As Image)
        Dim linePen As New Pen(Color.Black)
        Dim bmp As Bitmap = New Bitmap(26, 24)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        linePen.Width = 1.0!
        ' Passes 1 with the arrow type, the same first argument BuildArrowPen uses for EndArrow,
        ' so the cap follows the line's end point.
        ApplyArrowCap(1, arrowType, linePen)

        gr.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim lineEnd As Integer
        ' Sets where the line stops so that the arrow cap drawn past that point still fits in the
        ' 26-pixel width. For example, type 33 or 38 stops at x = 14, while any unlisted type
        ' stops at 16.
        Select Case arrowType
            Case 33, 38
                lineEnd = 14
            Case 34, 39
                lineEnd = 13
            Case 35, 40
                lineEnd = 12
            Case 20, 25
                lineEnd = 19
            Case 18, 19, 23, 24
                lineEnd = 20
            Case 16, 17, 21, 22
                lineEnd = 20
            Case Else
                lineEnd = 16
        End Select
        ' The pen already carries its cap, so this single call draws both the shaft and the
        ' arrowhead.
        gr.DrawLine(linePen, 1, 11, lineEnd, 11)
        gr.Dispose()
        linePen.Dispose()
        icon = bmp
    End Sub
    ''' <summary>
    ''' Same idea as CreateArrowIcon, but the bitmap is width - 2 by height - 2, and isSplit moves
    ''' and shortens the line. For width 40 and height 30, not split, the bitmap is 38x28. The line
    ''' runs at y = CInt(15 - 3) = 12 from x = 5 to endX = 34, less the trim.
    ''' </summary>
    Sub CreateSizedArrowIcon(ByVal arrowType As Integer, ByVal isSplit As Boolean, ByVal width As Integer, ByVal height As Integer, ByRef icon As Image)
        Dim linePen As New Pen(Color.Black)
        Dim bmp As Bitmap = New Bitmap(width - 2, height - 2)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        linePen.Width = 1.0!
        ApplyArrowCap(1, arrowType, linePen)

        gr.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim startX As Integer, endX As Integer, lineY As Integer
        If isSplit = False Then
            ' CInt rounds halves to even, so height 31 gives CInt(12.5) = 12, not 13.
            lineY = CInt(height / 2 - 3)
            startX = 5
            endX = width - 6
        Else
            ' In split layout the line sits 2 pixels lower and has 11 pixels cut from its right
            ' side. With width 40 and height 30 it runs from x = 11 toward endX = 24 at y = 14.
            lineY = CInt(height / 2 - 1)
            startX = 11
            endX = width - 16
        End If

        ' Pulls the end point back so the cap does not overrun the right edge. Types 33/38 pull it
        ' back by 6, types 16–19 and 21–24 not at all, and any unlisted type by 4. For example,
        ' width 40, not split, type 33 draws from 5 to 34 - 6 = 28.
        Dim trim As Integer
        Select Case arrowType
            Case 33, 38
                trim = 6
            Case 34, 39
                trim = 7
            Case 35, 40
                trim = 8
            Case 20, 25
                trim = 1
            Case 18, 19, 23, 24
                trim = 0
            Case 16, 17, 21, 22
                trim = 0
            Case Else
                trim = 4
        End Select
        gr.DrawLine(linePen, startX, lineY, endX - trim, lineY)
        gr.Dispose()
        linePen.Dispose()
        icon = bmp
    End Sub
    ''' <summary>
    ''' Fills image slots in button.DDWT.B with 36x36 LightGray fill previews, using the layouts
    ''' listed in Tolerances.ButtonLayoutCounts. The slots are numbered from 1, and rows 1, 2 and 3
    ''' follow one another with no gaps.
    ''' </summary>
    Sub PopulateSplitButton(ByVal mode As Integer, ByRef button As RENLEVO1.SplitButton)
        Dim index1, index2, index3 As Integer
        Dim imageWidth As Integer = 36
        Dim imageHeight As Integer = imageWidth
        ' Only mode 0 sets up the drop-down style, grid size and label strings. Any other mode
        ' writes into B slots that an earlier mode-0 call is expected to have set up.
        If mode = 0 Then
            ApplyDropDownStyle(button)
            With button
                .DDWT.ButtonHeightInc = 7
                .DDWT.ButtonWidthInc = 7
                ' 110 buttons in 10 columns gives 11 rows in the grid. Row1Count + Row2Count +
                ' Row3Count must stay within 110, or the B indexes below run past the grid.
                .DDWT.ButtonCount = 110
                .DDWT.ColumnCount = 10
                .DDWT.ButtonHeight = 0
                .DDWT.ButtonWidth = 0
                .DDWT.CustomButtonText = StringTable2.GetText(536938)
                .DDWT.LabelLayoutString = StringTable2.GetText(536967)
                .DDWT.LabelTextString = StringTable2.GetText(536984)
                ' Matches the 36-pixel preview images drawn below.
                .DDWT.CustomButtonHeight = 36
                .DDWT.CustomButtonImageAlign = ContentAlignment.MiddleLeft
                .DDWT.CustomButtonPadding.All = 0
                For index1 = 1 To Tolerances.ButtonLayoutCounts.Row1Count
                    RenderFillPreview(1, imageWidth, imageHeight, Color.LightGray, _
                        Tolerances.ButtonLayoutCounts.Row1(index1), .DDWT.B(index1).Image)
                Next
            End With
        End If

        ' Row 2 images go after row 1. With Row1Count = 10, row-2 entry 1 goes into B(11).
        If AxisRangeCalculator.IsWithin(mode, 0, 2) Then
            For index2 = 1 To Tolerances.ButtonLayoutCounts.Row2Count
                RenderFillPreview(1, imageWidth, imageHeight, Color.LightGray, _
                    Tolerances.ButtonLayoutCounts.Row2(index2), button.DDWT.B(Tolerances.ButtonLayoutCounts.Row1Count + index2).Image)
            Next
        End If

        ' Row 3 images go after rows 1 and 2. With Row1Count = 10 and Row2Count = 20, row-3 entry
        ' 1 goes into B(31).
        If AxisRangeCalculator.IsWithin(mode, 0, 1) Then
            For index3 = 1 To Tolerances.ButtonLayoutCounts.Row3Count
                RenderFillPreview(1, imageWidth, imageHeight, Color.LightGray, _
                    Tolerances.ButtonLayoutCounts.Row3(index3), button.DDWT.B(Tolerances.ButtonLayoutCounts.Row1Count + Tolerances.ButtonLayoutCounts.Row2Count + index3).Image)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Builds pen for line, with a brush whose fill rectangle covers the line plus its arrow caps,
    ''' so a gradient spans the whole drawn shape. mode selects the geometry: 0 horizontal from X/Y,
    ''' 5 horizontal from BX/BY, 1 vertical from X/Y, 3 vertical from BX/BY, 2 diagonal. For any
    ''' other mode the bounds and angle of the fill keep the values they came with.
    ''' </summary>
    Sub BuildArrowPen(ByVal mode As Integer, ByRef line As ChartStructures.LineStructure, ByRef points As ChartStructures.LinePointsStructure, ByRef pen As Pen)
        Dim fill As ChartStructures.FillStructure

        Dim fillClone As Object = line.Fill.Clone
        ' The bounds, angle and line width below are set on fill, and fill is what CreateFillBrush
        ' receives.
        fill = fillClone

        Dim heightSpan As Single
        Dim widthSpan As Single
        Dim capScale As Single
        Dim beginCap As GeometryUtil.PenCapAdjStructure
        Dim endCap, widerCap As GeometryUtil.PenCapAdjStructure
        Dim left As Single
        Dim brush As Brush
        Dim leadLength, trailLength, halfWidth, capWidth, bottom, right, top As Single

        heightSpan = Math.Abs(points.BY1 - points.BY2)
        widthSpan = Math.Abs(points.BX1 - points.BX2)

        'If line width is 1, and with no arrow head
        If (line.Style.Width = 1) AndAlso _
           (line.Style.BeginArrow = 0) AndAlso _
           (line.Style.EndArrow = 0) Then fill.LineWidth = 1

        Select Case mode
            Case 0
                'Must consider arrows, which are beyond the border
                GeometryUtil.GetPenCapAdjustment(line.Style.BeginArrow, beginCap, line.Style.Width)
                GeometryUtil.GetPenCapAdjustment(line.Style.EndArrow, endCap, line.Style.Width)
                ' widerCap only decides which cap type sets capScale; on a tie the begin cap is
                ' taken.
                If beginCap.CapWidth >= endCap.CapWidth Then
                    Dim capClone As Object = beginCap.Clone
                    widerCap = capClone
                Else
                    Dim capClone As Object = endCap.Clone
                    widerCap = capClone
                End If

                capScale = GeometryUtil.GetCapScale(widerCap.LCType, line.Style.Width)
                ' The box starts one scaled begin-cap length before the leftmost X and is padded
                ' by 0.5. For example, X1 = 10, X2 = 50, begin length 2, end length 3, capScale 2
                ' gives X = 10 - 4 - 0.5 = 5.5 and Width = 40 + 10 + 1 = 51.
                fill.Bounds.X = MathHelper.MinValue(points.X1, points.X2) - beginCap.CapLength * capScale - 0.5
                fill.Bounds.Width = Math.Abs(points.X2 - points.X1) + (beginCap.CapLength + endCap.CapLength) * capScale + 1
                ' The height depends only on cap width, not on Y2 - Y1. With no cap width it is
                ' one scaled unit plus 1, centred on the smaller Y.
                If widerCap.CapWidth = 0 Then
                    fill.Bounds.Y = MathHelper.MinValue(points.Y1, points.Y2) - capScale / 2 - 0.5
                    fill.Bounds.Height = capScale + 1
                Else
                    ' With begin width 4, end width 3, capScale 2 and smaller Y 20, this gives Y =
                    ' 20 - 4 - 0.5 = 15.5 and Height = 9.
                    fill.Bounds.Y = MathHelper.MinValue(points.Y1, points.Y2) - MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2 * capScale - 0.5
                    fill.Bounds.Height = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) * capScale + 1
                End If

            Case 5
                'Must consider arrows, which are beyond the border
                GeometryUtil.GetPenCapAdjustment(line.Style.BeginArrow, beginCap, line.Style.Width)
                GeometryUtil.GetPenCapAdjustment(line.Style.EndArrow, endCap, line.Style.Width)
                If beginCap.CapWidth >= endCap.CapWidth Then
                    Dim capClone As Object = beginCap.Clone
                    widerCap = capClone
                Else
                    Dim capClone As Object = endCap.Clone
                    widerCap = capClone
                End If
                capScale = GeometryUtil.GetCapScale(widerCap.LCType, line.Style.Width)

                ' Unlike mode 0, this mode measures from the BX/BY points, and its cap lengths
                ' come from GetCapOffsets.
                GeometryUtil.GetCapOffsets(beginCap.CapLength, endCap.CapLength, leadLength, trailLength)
                ' Unlike mode 0, the height also takes in the BY span. halfWidth is at least 1, so
                ' a capless line still gets a box two scaled units tall.
                halfWidth = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2
                If halfWidth <= 0 Then halfWidth = 1.0!
                fill.Bounds.X = MathHelper.MinValue(points.BX1, points.BX2) - leadLength * capScale - 0.5
                ' leadLength only shifts X; the width grows by trailLength alone.
                fill.Bounds.Width = Math.Abs(points.BX2 - points.BX1) + trailLength * capScale + 1
                fill.Bounds.Y = MathHelper.MinValue(points.BY1, points.BY2) - halfWidth * capScale - 0.5
                fill.Bounds.Height = Math.Abs(points.BY2 - points.BY1) + halfWidth * 2 * capScale + 1

            ' The vertical counterpart of mode 0. X and Y swap roles, and the fill angle turns by
            ' 90 degrees to follow the line.
            Case 1
                fill.Angle = fill.Angle + 90
                GeometryUtil.GetPenCapAdjustment(line.Style.BeginArrow, beginCap, line.Style.Width)
                GeometryUtil.GetPenCapAdjustment(line.Style.EndArrow, endCap, line.Style.Width)
                If beginCap.CapWidth >= endCap.CapWidth Then
                    Dim capClone As Object = beginCap.Clone
                    widerCap = capClone
                Else
                    Dim capClone As Object = endCap.Clone
                    widerCap = capClone
                End If

                capScale = GeometryUtil.GetCapScale(widerCap.LCType, line.Style.Width)
                fill.Bounds.Y = MathHelper.MinValue(points.Y1, points.Y2) - beginCap.CapLength * capScale - 0.5
                fill.Bounds.Height = Math.Abs(points.Y2 - points.Y1) + (beginCap.CapLength + endCap.CapLength) * capScale + 1
                If widerCap.CapWidth = 0 Then
                    fill.Bounds.X = MathHelper.MinValue(points.X1, points.X2) - capScale / 2 - 0.5
                    fill.Bounds.Width = capScale + 1
                Else
                    fill.Bounds.X = MathHelper.MinValue(points.X1, points.X2) - MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2 * capScale - 0.5
                    fill.Bounds.Width = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) * capScale + 1
                End If

            ' The vertical counterpart of mode 5, working from BX/BY. Here the height adds both
            ' raw cap lengths instead of GetCapOffsets values.
            Case 3
                fill.Angle = fill.Angle + 90
                GeometryUtil.GetPenCapAdjustment(line.Style.BeginArrow, beginCap, line.Style.Width)
                GeometryUtil.GetPenCapAdjustment(line.Style.EndArrow, endCap, line.Style.Width)
                If beginCap.CapWidth >= endCap.CapWidth Then
                    Dim capClone As Object = beginCap.Clone
                    widerCap = capClone
                Else
                    Dim capClone As Object = endCap.Clone
                    widerCap = capClone
                End If
                capScale = GeometryUtil.GetCapScale(widerCap.LCType, line.Style.Width)

                capWidth = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth)
                ' A floor of 1 keeps the box width above just the BX span plus 1 when neither end
                ' has a cap.
                If capWidth <= 0 Then capWidth = 1.0!
                fill.Bounds.Y = MathHelper.MinValue(points.BY1, points.BY2) - beginCap.CapLength * capScale - 0.5
                fill.Bounds.Height = Math.Abs(points.BY2 - points.BY1) + (beginCap.CapLength + endCap.CapLength) * capScale + 1
                fill.Bounds.X = MathHelper.MinValue(points.BX1, points.BX2) - capWidth / 2 * capScale - 0.5
                fill.Bounds.Width = Math.Abs(points.BX2 - points.BX1) + capWidth * capScale + 1

            Case 2 'Angle
                ' Diagonal lines take their box from GetDiagonalBounds, and the fill turns 45
                ' degrees.
                fill.Angle = fill.Angle + 45
                GeometryUtil.GetPenCapAdjustment(line.Style.BeginArrow, beginCap, line.Style.Width)
                GeometryUtil.GetPenCapAdjustment(line.Style.EndArrow, endCap, line.Style.Width)

                '[Linear Calculation]
                GeometryUtil.GetDiagonalBounds(points.X1, points.Y1, points.X2, points.Y2, line.Style.Width, beginCap, endCap, left, right, top, bottom)
                ' Gradient brushes use the exact diagonal box. Every other brush gets the same 0.5
                ' padding and +1 size as the other modes.
                If fill.BrushType = 2 And Not fill.GradientType = 0 Then
                    fill.Bounds.Y = top
                    fill.Bounds.Height = Math.Abs(top - bottom)
                    fill.Bounds.X = left
                    fill.Bounds.Width = Math.Abs(left - right)
                Else 'Solid color
                    fill.Bounds.Y = top - 0.5
                    fill.Bounds.Height = Math.Abs(bottom - top) + 1
                    fill.Bounds.X = left - 0.5
                    fill.Bounds.Width = Math.Abs(right - left) + 1
                End If
        End Select

        'Create the brush
        CreateFillBrush(1, fill, line.Transparency, brush)

        'Assign to the pen
        pen = New Pen(brush, line.Style.Width)
        ' 0 goes with the begin arrow and 1 with the end arrow, so each end gets its own cap.
        ApplyArrowCap(0, line.Style.BeginArrow, pen)
        ApplyArrowCap(1, line.Style.EndArrow, pen)
        ' The dash pattern is applied after the caps, once the pen's brush and width are set.
        ApplyDashPattern(line.Style.Pattern.PatternChoice, pen)
        brush.Dispose()
    End Sub
End Module
End Namespace
