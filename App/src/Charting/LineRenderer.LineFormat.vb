Imports BRAVATRO.Enums
Imports System.Math


Namespace Charting
Partial Module LineRenderer

#Region "Lines"


#Region "Line Drawing Routines"

    Friend Sub DrawStyledLine(ByVal lineType As Integer, ByRef lineItem As ChartStructures.LineStructure, ByRef points As ChartStructures.LinePointsStructure, ByRef linePen As System.Drawing.Pen)
        '************************************************************
        '  This function gets the line pen object to draw the object.
        '************************************************************
        Dim alpha As Integer
        Dim capScale As Single
        Dim lineFill As ChartStructures.FillStructure
        Dim styleInfo As ChartStructures.LineStyleStructure
        Dim beginCap As GeometryUtil.PenCapAdjStructure
        Dim endCap As GeometryUtil.PenCapAdjStructure
        Dim penCap As GeometryUtil.PenCapAdjStructure

        Dim boxHeight As Single
        Dim boxWidth As Single
        Dim capWidth As Single
        Dim beginLength As Single
        Dim endLength As Single
        Dim diagLeft As Single
        Dim diagRight As Single
        Dim diagTop As Single
        Dim diagBottom As Single

        Dim halfWidth As Single
        Dim fillBrush As System.Drawing.Brush

        '* create fill structure to control up to line ends if arrows are defined
        '* so no gap appears between line ends and fill due to the miter limit of
        '* the pen.
        lineFill = lineItem.Fill.Clone
        styleInfo = lineItem.Style.Clone
        ' Transparency is a percentage: 0 gives alpha 255 (opaque) and 100 gives 0. For example,
        ' 40 gives 255 - 102 = 153. CInt rounds any fractional result.
        alpha = CInt(255 - (lineItem.Transparency * 2.55))
        '* if the width of the line and no arrows then make the line fill width 1
        If styleInfo.Width <= 1 AndAlso styleInfo.BeginArrow = 0 AndAlso styleInfo.EndArrow = 0 Then
            lineFill.LineWidth = 1
        End If
        '* set up the fill bounding rectangle to match the object.
        boxHeight = Abs(points.BY1 - points.BY2)
        boxWidth = Abs(points.BX1 - points.BX2)
        ' Only types 0, 1, 2, 3 and 5 set fill bounds. Any other value keeps the bounds cloned
        ' from the line's own fill.
        Select Case lineType
            Case 0
                '* draw horizontal line
                '* get begin and end pen cap attributes
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.BeginArrow, beginCap, styleInfo.Width)
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.EndArrow, endCap, styleInfo.Width)
                '* use the pen cap with the larger width
                If beginCap.CapWidth >= endCap.CapWidth Then
                    penCap = beginCap.Clone
                Else
                    penCap = endCap.Clone
                End If
                '* get pen cap scaling factor
                capScale = GeometryUtil.GetCapScale(penCap.LCType, styleInfo.Width)
                '* set up fill bounding rectangle
                lineFill.Bounds.X = CSng(MathHelper.MinValue(points.X1, points.X2) - (beginCap.CapLength * capScale) - 0.5)
                ' Bounds run past both ends by the scaled cap lengths, plus a half pixel each
                ' side. For example, X1=10, X2=110, cap lengths 2 and 3, capScale 2: X = 10 - 4 -
                ' 0.5 = 5.5 and Width = 100 + 10 + 1 = 111.
                lineFill.Bounds.Width = (Abs(points.X2 - points.X1)) + ((beginCap.CapLength + endCap.CapLength) * capScale) + 1
                '* and top of rect
                If penCap.CapWidth = 0 Then
                    lineFill.Bounds.Y = CSng(MathHelper.MinValue(points.Y1, points.Y2) - (capScale / 2) - 0.5)
                    lineFill.Bounds.Height = capScale + 1
                Else
                    ' With arrows the band height comes from Larger of both cap widths, split
                    ' evenly above and below the line.
                    lineFill.Bounds.Y = CSng(MathHelper.MinValue(points.Y1, points.Y2) - (MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2 * capScale) - 0.5)
                    '* and height
                    lineFill.Bounds.Height = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) * capScale + 1
                End If
            Case 5
                '* draw box
                '* get begin and end pen cap attributes
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.BeginArrow, beginCap, styleInfo.Width)
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.EndArrow, endCap, styleInfo.Width)
                '* use the pen cap with the larger width
                If beginCap.CapWidth >= endCap.CapWidth Then
                    penCap = beginCap.Clone
                Else
                    penCap = endCap.Clone
                End If
                '* get pen cap scaling factor
                capScale = GeometryUtil.GetCapScale(penCap.LCType, styleInfo.Width)
                Call GeometryUtil.GetCapOffsets(beginCap.CapLength, endCap.CapLength, beginLength, endLength)
                '* set up fill bounding rectangle
                halfWidth = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2
                ' Half width never drops below 1, so a box with no arrows still gets a band of at
                ' least capScale around its edges.
                If halfWidth <= 0 Then halfWidth = 1
                ' Box lines use the BX/BY corners rather than the X/Y end points.
                lineFill.Bounds.X = CSng(MathHelper.MinValue(points.BX1, points.BX2) - (beginLength * capScale) - 0.5)
                lineFill.Bounds.Width = CSng((Abs(points.BX2 - points.BX1)) + ((beginLength + endLength) * capScale) + 1.0)
                lineFill.Bounds.Y = CSng(MathHelper.MinValue(points.BY1, points.BY2) - (halfWidth * capScale) - 0.5)
                lineFill.Bounds.Height = CSng((Abs(points.BY2 - points.BY1)) + (halfWidth * 2.0 * capScale) + 1)
            ' Vertical lines turn the gradient by 90 degrees so it runs along the line. The Y axis
            ' then takes the cap lengths and the X axis takes the band width.
            Case 1
                '* draw vertical line then rotate left
                '* left line
                lineFill.Angle = lineFill.Angle + 90
                '* get begin and end pen cap attributes
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.BeginArrow, beginCap, styleInfo.Width)
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.EndArrow, endCap, styleInfo.Width)
                '* use the pen cap with the larger width
                If beginCap.CapWidth >= endCap.CapWidth Then
                    penCap = beginCap.Clone
                Else
                    penCap = endCap.Clone
                End If
                '* get pen cap scaling factor
                capScale = GeometryUtil.GetCapScale(penCap.LCType, styleInfo.Width)
                '* set up fill bounding rectangle
                '* and top of rect
                lineFill.Bounds.Y = CSng(MathHelper.MinValue(points.Y1, points.Y2) - (beginCap.CapLength * capScale) - 0.5)
                '* and height
                lineFill.Bounds.Height = (Abs(points.Y2 - points.Y1)) + ((beginCap.CapLength + endCap.CapLength) * capScale) + 1
                ' Same band rule as the horizontal case, applied across X instead of Y.
                If penCap.CapWidth = 0 Then
                    lineFill.Bounds.X = CSng(MathHelper.MinValue(points.X1, points.X2) - (capScale / 2) - 0.5)
                    lineFill.Bounds.Width = capScale + 1
                Else
                    lineFill.Bounds.X = CSng(MathHelper.MinValue(points.X1, points.X2) - (MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) / 2 * capScale) - 0.5)
                    lineFill.Bounds.Width = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth) * capScale + 1
                End If
            ' Also turned by 90 degrees, but sized from the BX/BY corners instead of the line's
            ' end points.
            Case 3
                '* draw up arrow (invisible)
                '* left line
                lineFill.Angle = lineFill.Angle + 90
                '* get begin and end pen cap attributes
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.BeginArrow, beginCap, styleInfo.Width)
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.EndArrow, endCap, styleInfo.Width)
                '* use the pen cap with the larger width
                If beginCap.CapWidth >= endCap.CapWidth Then
                    penCap = beginCap.Clone
                Else
                    penCap = endCap.Clone
                End If
                '* get pen cap scaling factor
                capScale = GeometryUtil.GetCapScale(penCap.LCType, styleInfo.Width)

                capWidth = MathHelper.Larger(beginCap.CapWidth, endCap.CapWidth)
                ' A cap width of zero or less counts as 1, so the fill is never narrower than
                ' capScale plus margin.
                If capWidth <= 0 Then capWidth = 1
                '* set up fill bounding rectangle
                '* and top of rect
                lineFill.Bounds.Y = CSng(MathHelper.MinValue(points.BY1, points.BY2) - (beginCap.CapLength * capScale) - 0.5)
                '* and height
                lineFill.Bounds.Height = (Abs(points.BY2 - points.BY1)) + ((beginCap.CapLength + endCap.CapLength) * capScale) + 1

                lineFill.Bounds.X = CSng(MathHelper.MinValue(points.BX1, points.BX2) - ((capWidth / 2) * capScale) - 0.5)
                lineFill.Bounds.Width = CSng((Abs(points.BX2 - points.BX1)) + (capWidth * capScale) + 1.0)
            ' Diagonal lines turn the gradient by 45 degrees.
            Case 2
                '* draw forward diagonal line
                '* left line
                lineFill.Angle = lineFill.Angle + 45
                '* get begin and end pen cap attributes
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.BeginArrow, beginCap, styleInfo.Width)
                Call GeometryUtil.GetPenCapAdjustment(styleInfo.EndArrow, endCap, styleInfo.Width)
                ' Diagonal bounds come from both end points, the pen width and both cap
                ' adjustments together, so no per-axis padding is worked out here.
                Call GeometryUtil.GetDiagonalBounds(points.X1, points.Y1, points.X2, points.Y2, styleInfo.Width, beginCap, endCap, diagLeft, diagRight, diagTop, diagBottom)
                '* left line
                '* set up fill bounding rectangle
                If lineFill.BrushType = 2 And lineFill.GradientType <> 0 Then
                    lineFill.Bounds.Y = diagTop
                    lineFill.Bounds.Height = Abs(diagTop - diagBottom)
                    lineFill.Bounds.X = diagLeft
                    lineFill.Bounds.Width = Abs(diagLeft - diagRight)
                Else
                    lineFill.Bounds.Y = CSng(diagTop - 0.5)
                    lineFill.Bounds.Height = (Abs(diagBottom - diagTop)) + 1
                    lineFill.Bounds.X = CSng(diagLeft - 0.5)
                    lineFill.Bounds.Width = (Abs(diagRight - diagLeft)) + 1
                End If
        End Select
        '* set up fill information
        Call ChartHelpers.CreateFillBrush(alpha, 1, lineFill, fillBrush)

        ' The pen takes its colour and gradient from the fill brush. The pen passed in is released
        ' here; the caller owns the pen placed in linePen and must dispose it.
        If linePen IsNot Nothing Then linePen.Dispose()
        linePen = New System.Drawing.Pen(fillBrush, CSng(styleInfo.Width))
        ' Set the corresponding arrow end cap on
        Call ChartHelpers.ApplyArrowCap(BeginEndCapStartEnd.Start, styleInfo.BeginArrow, linePen)
        Call ChartHelpers.ApplyArrowCap(BeginEndCapStartEnd.ende, styleInfo.EndArrow, linePen)
        Call ChartHelpers.ApplyDashPattern(styleInfo.Pattern.PatternChoice, linePen)
        ' The brush is released here once the pen has been built from it.
        fillBrush.Dispose()
    End Sub

    
#End Region


#Region "grouping routines"

    ''' <summary>
    ''' The line's style comes from the slot picked by FormatSource: Group uses the slot at
    ''' Tolerances.GroupTypeCount, SingleBase uses slot 0, and Multiple uses the series' own slot.
    ''' Text always comes from the series' own slot.
    ''' </summary>
    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formating and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
                ' Under group formatting the fill comes from fillSource instead. Its Multiple
                ' source gives a per-series fill, and any other source gives slot 0's fill.
                If fillSource.FormatSource = _ObjectFormatSource.Multiple Then
                    result.Fill = fillSource.Group(groupIndex).Fill
                Else
                    result.Fill = fillSource.Group(0).Fill
                End If
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex).Clone
        End Select
        ' Each series keeps its own text even when its style is shared from slot 0 or the group
        ' slot.
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    ''' <summary>
    ''' With group formatting the fill is resolved in up to two steps. When fillSource is itself
    ''' grouped, groupFillSource decides between a per-series fill and slot 0.
    ''' </summary>
    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.LineGroupsStructure, ByVal groupFillSource As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formating and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
                ' An unmatched fill source leaves the fill from the cloned group slot in place.
                Select Case fillSource.FormatSource
                    Case _ObjectFormatSource.Group
                        If groupFillSource.FormatSource = _ObjectFormatSource.Multiple Then
                            result.Fill = groupFillSource.Group(groupIndex).Fill
                        Else
                            result.Fill = groupFillSource.Group(0).Fill
                        End If
                    Case _ObjectFormatSource.SingleBase
                        result.Fill = fillSource.Group(0).Fill
                    Case _ObjectFormatSource.Multiple
                        result.Fill = fillSource.Group(groupIndex).Fill
                End Select
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex)
        End Select
        '* set text
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    ''' <summary>
    ''' Same as the other overloads, but under group formatting the fill is taken from the symbol
    ''' groups, so lines can match their symbols.
    ''' </summary>
    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal symbolSource As ChartStructures.SymbolGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formating and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
                If symbolSource.FormatSource = _ObjectFormatSource.Multiple Then
                    result.Fill = symbolSource.Group(groupIndex).Fill
                Else
                    result.Fill = symbolSource.Group(0).Fill
                End If
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex)
        End Select
        '* set line text
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    ''' <summary>
    ''' Same two-step fill resolution as the overload taking line groups, but reading from fill
    ''' group arrays.
    ''' </summary>
    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.FillGroupsStructure, ByVal groupFillSource As ChartStructures.FillGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formatting and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
                '* get fill format source
                Select Case fillSource.FormatSource
                    Case _ObjectFormatSource.Group
                        '* grouped fill (ordered long way round)
                        If groupFillSource.FormatSource = _ObjectFormatSource.Multiple Then
                            result.Fill = groupFillSource.Group(groupIndex).Fill
                        Else
                            result.Fill = groupFillSource.Group(0).Fill
                        End If
                    Case _ObjectFormatSource.SingleBase
                        '* single fill
                        result.Fill = fillSource.Group(0).Fill
                    Case _ObjectFormatSource.Multiple
                        '* multiple fill
                        result.Fill = fillSource.Group(groupIndex).Fill
                End Select
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex)
        End Select
        '* set text
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.FillGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formatting and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
                If fillSource.FormatSource = _ObjectFormatSource.Multiple Then
                    result.Fill = fillSource.Group(groupIndex).Fill
                Else
                    result.Fill = fillSource.Group(0).Fill
                End If
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex)
        End Select
        '* set text
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    ''' <summary>
    ''' Style and text only. The fill stays whatever the chosen slot holds.
    ''' </summary>
    Friend Function GetLineFormat(ByVal lineGroups As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        '******************************************************************
        ' This function takes line groups formatting and applies it to the
        ' specified object
        '******************************************************************
        Dim groupIndex As Integer
        Dim result As ChartStructures.LineStructure

        groupIndex = GetGroupIndex(lineGroups.Grp, lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            Case _ObjectFormatSource.Group
                '* apply group formatting
                result = lineGroups.Group(Tolerances.GroupTypeCount).Clone
            Case _ObjectFormatSource.SingleBase
                '* apply group formatting
                result = lineGroups.Group(0).Clone
            Case _ObjectFormatSource.Multiple
                '* apply group formatting
                result = lineGroups.Group(groupIndex).Clone
        End Select
        '* set text
        result.Text = lineGroups.Group(groupIndex).Text
        '* return text array number to copy texts to object
        GetLineFormat = result
    End Function

    ''' <summary>The line format of group groupIndex of the line groups (see the overload without a group).</summary>
    Friend Function GetLineFormat(ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        lineGroups.Grp = groupIndex
        Return GetLineFormat(lineGroups)
    End Function

    ''' <summary>The line format of group groupIndex, its fill from fillSource (see the overload without a group).</summary>
    Friend Function GetLineFormat(ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        lineGroups.Grp = groupIndex
        Return GetLineFormat(lineGroups, fillSource)
    End Function

    ''' <summary>The line format of group groupIndex, its fill from fillSource and groupFillSource (see the overload without a group).</summary>
    Friend Function GetLineFormat(ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.LineGroupsStructure, ByVal groupFillSource As ChartStructures.LineGroupsStructure) As ChartStructures.LineStructure
        lineGroups.Grp = groupIndex
        Return GetLineFormat(lineGroups, fillSource, groupFillSource)
    End Function

    ''' <summary>
    ''' copy or insert original object to grouping array and fill array
    ''' </summary>
    Friend Function ToFillGroups2(ByVal lineGroups As ChartStructures.LineGroupsStructure) As ChartStructures.FillGroupsStructure
        '******************************************************************
        ' This function copies original line groups to a temp array
        '******************************************************************
        Dim index As Integer

        '* size fill groups array
        ToFillGroups2.NumGroups = lineGroups.NumGroups
        '* set up group source
        ToFillGroups2.FormatSource = lineGroups.FormatSource
        ' ReDim with NumGroups gives NumGroups + 1 entries (0 to NumGroups). lineGroups.Group must
        ' hold at least that many.
        ReDim ToFillGroups2.Group(lineGroups.NumGroups)
        '* copy group fill settings and transparency
        For index = 0 To lineGroups.NumGroups
            With ToFillGroups2.Group(index)
                ' The fill is cloned so later edits to the fill array do not reach the line
                ' groups. Transparency is copied on its own on the next line.
                .Fill = lineGroups.Group(index).Fill.Clone
            End With
            ToFillGroups2.Group(index).Transparency = lineGroups.Group(index).Transparency
        Next index
    End Function

    ''' <summary>
    ''' copy or insert original object to grouping array and fill array
    ''' </summary>
    Friend Function ToFillGroups(ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.LineGroupsStructure) As ChartStructures.FillGroupsStructure
        '******************************************************************
        ' This function copies original line groups to a temp array
        '******************************************************************
        Dim index As Integer
        Dim multiIndex As Integer

        '* size fill groups array
        ToFillGroups.NumGroups = lineGroups.NumGroups
        '* set up group source
        ToFillGroups.FormatSource = lineGroups.FormatSource
        ' Sized and sourced exactly like lineGroups. If FormatSource matches none of the three
        ' cases, the entries keep their default values.
        ReDim ToFillGroups.Group(lineGroups.NumGroups)
        Select Case lineGroups.FormatSource
            ' Grouped: fills come from fillSource slot by slot, while transparency stays with the
            ' line groups.
            Case _ObjectFormatSource.Group
                '* copy group fill settings and transparency
                For index = 0 To lineGroups.NumGroups
                    With ToFillGroups.Group(index)
                        .Fill = fillSource.Group(index).Fill.Clone
                    End With
                    ToFillGroups.Group(index).Transparency = lineGroups.Group(index).Transparency
                Next index
            ' Single: every entry gets slot 0's fill, but each keeps its own transparency.
            Case _ObjectFormatSource.SingleBase
                '* copy group fill settings and transparency
                For index = 0 To lineGroups.NumGroups
                    With ToFillGroups.Group(index)
                        .Fill = lineGroups.Group(0).Fill.Clone
                    End With
                    ToFillGroups.Group(index).Transparency = lineGroups.Group(index).Transparency
                Next index
            ' Multiple: each entry copies its own slot's fill and transparency.
            Case _ObjectFormatSource.Multiple
                '* copy group fill settings and transparency
                For multiIndex = 0 To lineGroups.NumGroups
                    With ToFillGroups.Group(multiIndex)
                        .Fill = lineGroups.Group(multiIndex).Fill.Clone
                    End With
                    ToFillGroups.Group(multiIndex).Transparency = lineGroups.Group(multiIndex).Transparency
                Next multiIndex
        End Select
    End Function

    ''' <summary>
    ''' Builds the preview bitmap and sets it as the button image. Any error leaves the button's
    ''' previous image in place.
    ''' </summary>
    Friend Sub PaintPreview(ByVal lineGroups As ChartStructures.LineGroupsStructure, _
                            ByRef button As RENLEVO1.SplitButton)
        '****************************************************
        ' This function puts a line on the dropdown control
        '****************************************************
        Dim points As ChartStructures.LinePointsStructure
        Dim linePen As System.Drawing.Pen = Nothing
        Dim preview As Bitmap

        ' Set before the Try, so the alignment changes even if drawing fails.
        button.ImageAlign = ContentAlignment.MiddleLeft
        Try
            '* size picture to
            points.X1 = 5
            ' The line sits one pixel above the vertical centre. A 24-pixel-high button gives Y =
            ' 11.
            points.Y1 = CSng((button.Height / 2) - 1)
            ' The line starts 5 pixels in and stops 26 pixels short of the right margin. A
            ' 120-pixel-wide button gives X2 = 120 - 5 - 26 = 89.
            points.X2 = button.Width - points.X1 - 26
            points.Y2 = points.Y1
            ' The box corners span the whole button. Type 0 sizes the fill from X/Y only, so these
            ' just keep the structure complete.
            points.BX1 = 0
            points.BY1 = 0
            points.BX2 = button.Width
            points.BY2 = button.Height
            '* get pen
            Call DrawStyledLine(0, GetLineFormat(lineGroups), points, linePen)
            '* create temp picture
            preview = New Bitmap(button.Width - 2, button.Height - 2)
            '* create graphics from picture
            Using canvas As System.Drawing.Graphics = Graphics.FromImage(preview)
                ' Anti-aliasing smooths the edges of arrowheads and sloped dash ends.
                canvas.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                '* draw line on temp picture
                canvas.DrawLine(linePen, points.X1, points.Y1, points.X2, points.Y1)
            End Using
            '* stick image on dropdown control
            button.Image = preview
            linePen.Dispose()
        Catch

        End Try
    End Sub


#End Region

#End Region


End Module
End Namespace
