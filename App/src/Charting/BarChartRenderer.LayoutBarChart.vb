' Lays out a bar chart by walking each side from its outer margin toward the data area and then on
' outward past it. Along the way it adds up the space needed by titles, an outside legend, axis
' labels, reference labels, ticks and half the axis line width. The top and left sides are built
' inward from the margin, and the data area gets its fixed PD.DataHeight and PD.DataWidth. The
' bottom and right sides are then built outward in mirror order, so the chart's overall size
' follows from its content. Results go into chart.Meta (running edges, axis line positions, label
' positions, plot edges, overall extent) and into chart.Legend.Top and Left. Legend placement
' needs the finished data edges, and the exact axis crossings need both opposite axis lines, so
' those steps run last.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting
Partial Module BarChartRenderer

    ''' <summary>
    ''' Each side reads positions that earlier sides wrote into chart.Meta, so the blocks below must
    ''' keep this order. g is only passed on to the text extent helpers.
    ''' </summary>
    Friend Sub LayoutBarChart(ByRef chart As BarChartStructure, ByRef g As System.Drawing.Graphics)
        ' ************************************************************
        '
        ' This determines the space around the plot area for the
        ' axis titles, labels, ticks, extensions, lines, and the
        ' legend, and the locations where the axis lines cross.
        '
        ' ************************************************************
        Dim LayType As Integer
        Dim RotOffset As Integer
        ' LabelRotExtent returns two extents through its ByRef arguments. The second is used as
        ' the space a label with rotation code 3 takes across the left or right side. The third is
        ' used near the end as its size along that side.
        Dim jLabLen, jLabWidth, iLabLen, OPLabWidth As Integer
        Dim OPLabLen, OPLabHeight, LabLenO, LabHeightO As Integer
        Dim c, o, j, L, W, sIndex As Integer
        Dim TickMAx, TickMIx As Integer
        Dim iX, iY As Integer
        Dim AxLoc, RtLoc As Integer
        Dim TextSize1, TextSize2 As Integer

        '
        ' iY is the index of the top side of the plot area. iX is the
        ' index of the bottom side.
        '
        iY = 2
        ' These side indexes (left 0, right 1, top 2, bottom 3) select elements of the per-side
        ' arrays such as Meta.AxisLoc, Meta.iPlot, PD.Margin and Legend.Margin. They are not the
        ' Meta.iX and Meta.iY used at the end.
        iX = 3

        '
        ' o is the left side and c the right side. L and W are the
        ' axes along the top and bottom, sIndex and j the axes along
        ' the left and right.
        '
        o = 0
        c = 1
        ' Each axis index equals the side index of the side its axis sits on, so Axis and
        ' iAxisActive share numbering with the side arrays.
        L = 2
        W = 3
        j = 1
        sIndex = 0

        '
        ' Record whether the axis lines are active.
        '
        chart.Meta.iAxisActive(L) = chart.Axis(L).Line.Active
        chart.Meta.iAxisActive(W) = chart.Axis(W).Line.Active
        chart.Meta.iAxisActive(sIndex) = chart.Axis(sIndex).Line.Active
        chart.Meta.iAxisActive(j) = chart.Axis(j).Line.Active

        '
        ' This starts the top side from the inside margin. Titles,
        ' labels, ticks and the line width are added to it below.
        '
        chart.Meta.iPlot(iY) = chart.PD.Margin(iY)
        ' AxisLoc(iY) is the running cursor for the top side and moves down through each item.
        ' iPlot(iY) stays at the margin as the top edge of the laid-out content.
        chart.Meta.AxisLoc(iY) = chart.PD.Margin(iY)

        '
        ' The top titles are placed first, below the margin.
        '
        Call AxisRangeCalculator.ReserveLabelSpace(chart.Meta.AxisLoc(iY), chart.Meta.Title1(iY), g, chart.Labs.Title1(iY))
        ' The same call pattern is used for every title and axis label: the running cursor, then
        ' the Meta slot for that item's position, then the item. Title1 is reserved before Title2,
        ' so on the top side Title2 ends up nearer the plot.
        Call AxisRangeCalculator.ReserveLabelSpace(chart.Meta.AxisLoc(iY), chart.Meta.Title2(iY), g, chart.Labs.Title2(iY))
        With chart

            '
            ' If the legend is displayed outside the plot area along the
            ' top, place it below the titles and reserve its height plus
            ' the legend margins.
            '
            If .Legend.ShowLegend <> 0 And .Legend.Inside = 0 Then
                Select Case .Legend.Position
                ' Positions 13 and 14 also appear in the left and right lists, so a legend in one
                ' of those corners reserves space both above the plot and on that side.
                Case 0, 1, 2, 13, 14
                    ' Margin(iY) goes above the legend and Margin(iX) below it. For example, from
                    ' a cursor of 40 with margins of 5 and height 30, Legend.Top is 45 and the
                    ' cursor ends at 80.
                    .Meta.AxisLoc(iY) += .Legend.Margin(iY)
                    .Legend.Top = .Meta.AxisLoc(iY)
                    .Meta.AxisLoc(iY) += (.Legend.Height + .Legend.Margin(iX))
                End Select
            End If

            '
            ' The label of the top axis.
            '
            Call AxisRangeCalculator.ReserveLabelSpace( _
                .Meta.AxisLoc(iY), .Meta.AxisLabelLoc(iY), g, .Axis(L).Label)

            '
            ' Account for the reference labels of the top axis.
            '
            With .Axis(L)
                LayType = .Ref.Label.LayType
                If .Ref.Active Then
                    If .Ref.Label.Rotation(LayType) = 0 Then
                        chart.Meta.AxisLoc(iY) += .Ref.LabHeight
                    Else
                        ' For a rotated label, RotOffset is the angle remaining from upright. The
                        ' depth reserved is the label width times its cosine plus half the height
                        ' times its sine. At a rotation of 90 or -90, RotOffset is 0, so exactly
                        ' LabWidth is added, the full length of an upright label.
                        RotOffset = 90 - Abs(.Ref.Label.Rotation(LayType))
                        chart.Meta.AxisLoc(iY) += .Ref.LabWidth * GeometryUtil.CosDegrees(RotOffset) + _
                                .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(RotOffset)
                    End If
                    ' Both label margins are added for any active reference label, rotated or not.
                    chart.Meta.AxisLoc(iY) += .Ref.Label.MarginAbove(LayType) + _
                        .Ref.Label.MarginBelow(LayType)
                End If
            End With

            '
            ' Account for the tick length and width.
            '
            TickMAx = GeometryUtil.GetTic(.Axis(L).TickMajor)
            TickMIx = GeometryUtil.GetTic(.Axis(L).TickMinor)
            ' Only one tick space is reserved, the largest of the major, minor and data tick
            ' lengths.
            .Meta.AxisLoc(iY) += MathHelper.Larger(TickMAx, TickMIx, .Axis(L).DataTickLength)

            '
            ' After accounting for the label and tick, we add half the line
            ' width, if any, since the tick is centered on the line. Then we
            ' mark the location of the top axis line.
            '
            If .Axis(L).Line.Active Then
                .Meta.AxisLoc(iY) += .Axis(L).Line.Group(0).Style.Width / 2
            End If
            ' AxisLineLoc is recorded before the extension is added, so the top axis line sits
            ' iExtend(iX) above the data area's top edge. The top extension is read from
            ' iExtend(iX) and the bottom one from iExtend(iY). The legend shifts further down use
            ' the same pairing, so they must change together.
            .Meta.AxisLineLoc(iY) = .Meta.AxisLoc(iY)

            '
            ' Account for extensions.
            '
            .Meta.AxisLoc(iY) += .Meta.iExtend(iX)

            '
            ' The legend label starts below the top of the plot area.
            '
            LayType = .Legend.Label.LayType
            ' Meta.LegendTop is separate from Legend.Top. It starts inside the data area, below
            ' both legend label margins plus a spacing derived from the legend font size.
            .Meta.LegendTop = .Meta.AxisLoc(iY) + .Legend.Label.MarginAbove(LayType) + .Legend.Label.MarginBelow(LayType)
            .Meta.LegendTop = .Meta.LegendTop + ChartAxisHelpers.ComputeLabelSpacing(.Legend.Label.Font.Size)

            '
            ' The bottom side is found from the top of the plot area plus
            ' the data height.
            '
            .Meta.AxisLoc(iX) = .Meta.AxisLoc(iY) + .PD.DataHeight
            ' Because the data height is fixed, the bottom side grows outward from here. AxLoc
            ' carries the bottom cursor, while AxisLoc(iX) keeps the data edge for centring and
            ' for inside legends later.
            AxLoc = .Meta.AxisLoc(iX)

            ' Account for extensions and mark the bottom axis line.
            AxLoc += .Meta.iExtend(iY)
            .Meta.AxisLineLoc(iX) = AxLoc
            ' AxLoc is an Integer, so half a line width is rounded on assignment. For example,
            ' from 300 a width of 3 gives 301.5, which is stored as 302 under banker's rounding.
            If .Axis(W).Line.Active Then AxLoc += .Axis(W).Line.Group(0).Style.Width / 2

            TickMAx = GeometryUtil.GetTic(.Axis(W).TickMajor)
            TickMIx = GeometryUtil.GetTic(.Axis(W).TickMinor)

            ' Account for the tick length and width.
            AxLoc += MathHelper.Larger(TickMAx, TickMIx, .Axis(W).DataTickLength)

            ' Account for the Ref axis labels
            With .Axis(W)
                If .Ref.Active Then
                    LayType = .Ref.Label.LayType
                    If .Ref.Label.Rotation(LayType) = 0 Then
                        AxLoc += .Ref.LabHeight
                    Else
                        ' This mirrors the top-axis projection, so the top and bottom axes reserve
                        ' the same depth for the same reference label settings.
                        RotOffset = 90 - Abs(.Ref.Label.Rotation(LayType))
                        AxLoc += .Ref.LabWidth * GeometryUtil.CosDegrees(RotOffset) + _
                                .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(RotOffset)
                    End If
                    AxLoc += .Ref.Label.MarginAbove(LayType) + .Ref.Label.MarginBelow(LayType)
                End If
            End With

            ' Account for the bottom axis label, legend position and margin, if any
            Call AxisRangeCalculator.ReserveLabelSpace(AxLoc, .Meta.AxisLabelLoc(iX), g, .Axis(W).Label)
            If .Legend.ShowLegend <> 0 And .Legend.Inside = 0 Then
                Select Case .Legend.Position
                ' Positions 15 and 16 are the bottom corners and are also handled on the left or
                ' right side.
                Case 3, 4, 5, 15, 16
                    AxLoc += .Legend.Margin(iY)
                    .Legend.Top = AxLoc
                    AxLoc += (.Legend.Height + .Legend.Margin(iX))
                End Select
            End If

            Call AxisRangeCalculator.ReserveLabelSpace(AxLoc, .Meta.Title1(iX), g, .Labs.Title1(iX))
            Call AxisRangeCalculator.ReserveLabelSpace(AxLoc, .Meta.Title2(iX), g, .Labs.Title2(iX))
            ' iPlot(iX) is the outer edge of the bottom content. Meta.Bottom adds the bottom
            ' margin, giving the largest vertical coordinate the chart uses.
            .Meta.iPlot(iX) = AxLoc
            .Meta.Bottom = AxLoc + .PD.Margin(iX)

            ' Now start the left side from the inside margin.
            .Meta.AxisLoc(o) = .PD.Margin(o)
            .Meta.iPlot(o) = .Meta.AxisLoc(o)
            Call AxisRangeCalculator.ReserveLabelSpace( _
                .Meta.AxisLoc(o), .Meta.Title1(o), g, .Labs.Title1(o))
            Call AxisRangeCalculator.ReserveLabelSpace( _
                .Meta.AxisLoc(o), .Meta.Title2(o), g, .Labs.Title2(o))

            If .Legend.ShowLegend <> 0 And .Legend.Inside = 0 Then
                Select Case .Legend.Position
                ' Positions 13 and 15 are the left corners. Legend.Margin(o) lies before the
                ' legend and Margin(c) after it.
                Case 6, 7, 8, 13, 15
                    .Meta.AxisLoc(o) += .Legend.Margin(o)
                    .Legend.Left = .Meta.AxisLoc(o)
                    .Meta.AxisLoc(o) += .Legend.Width + .Legend.Margin(c)
                End Select
            End If

            ' Account for the left axis label.
            If Len(.Axis(sIndex).Label.Text) > 0 And .Axis(sIndex).Label.Active Then
                LayType = .Axis(sIndex).Label.LayType
                ' Rotation code 3 takes its own path. The space across the side comes from
                ' LabelRotExtent, and AxisLabelLoc(o) is set after the label's leading margin.
                ' Other rotations use the shared helper.
                If .Axis(sIndex).Label.Rotation(LayType) = 3 Then
                    Call AxisGeometry.LabelRotExtent(.Axis(sIndex).Label, jLabLen, jLabWidth, g)
                    .Meta.AxisLoc(o) += .Axis(sIndex).Label.MarginAbove(LayType)
                    .Meta.AxisLabelLoc(o) = .Meta.AxisLoc(o)
                    .Meta.AxisLoc(o) += jLabLen + .Axis(sIndex).Label.MarginBelow(LayType)
                Else
                    Call AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(o), .Meta.AxisLabelLoc(o), g, .Axis(sIndex).Label)
                End If
            End If

            ' Account for the Ref axis labels of the left axis.
            With .Axis(sIndex)
                If .Ref.Active Then
                    LayType = chart.Axis(sIndex).Ref.Label.LayType
                    ' On the left and right, a rotation of 90 or -90 puts the label's height
                    ' across the side and 0 puts its width across. For other angles both
                    ' dimensions are projected using the angle itself, not 90 minus it as on the
                    ' top and bottom.
                    If .Ref.Label.Rotation(LayType) = 90 Then
                        chart.Meta.AxisLoc(o) += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = -90 Then
                        chart.Meta.AxisLoc(o) += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = 0 Then
                        chart.Meta.AxisLoc(o) += .Ref.LabWidth
                    Else
                        RotOffset = Abs(.Ref.Label.Rotation(LayType))
                        chart.Meta.AxisLoc(o) += .Ref.LabWidth * GeometryUtil.CosDegrees(RotOffset) + _
                                .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(RotOffset)
                    End If
                    chart.Meta.AxisLoc(o) += .Ref.Label.MarginAbove(LayType) + _
                        .Ref.Label.MarginBelow(LayType)
                End If
            End With

            TickMAx = GeometryUtil.GetTic(.Axis(sIndex).TickMajor)
            TickMIx = GeometryUtil.GetTic(.Axis(sIndex).TickMinor)
            ' As on top, only the largest of the three tick lengths is reserved.
            .Meta.AxisLoc(o) += MathHelper.Larger(TickMAx, TickMIx, .Axis(sIndex).DataTickLength)

            ' After accounting for the label and tick, we add half the line
            ' width, if any, since the tick is centered on the line. Then we
            ' mark the location of the left axis line.
            If .Axis(sIndex).Line.Active Then
                .Meta.AxisLoc(o) += .Axis(sIndex).Line.Group(0).Style.Width / 2
            End If
            ' The left axis line sits iExtend(o) outside the data area's left edge, mirroring the
            ' top.
            .Meta.AxisLineLoc(o) = .Meta.AxisLoc(o)

            ' Account for extensions.
            .Meta.AxisLoc(o) += .Meta.iExtend(o)
            ' The data width is fixed, so the right data edge follows from the left one. RtLoc
            ' then carries the right cursor outward.
            .Meta.AxisLoc(c) = .Meta.AxisLoc(o) + .PD.DataWidth
            RtLoc = .Meta.AxisLoc(c)

            ' Account for extensions and mark the right axis line.
            RtLoc += .Meta.iExtend(c)
            ' The right line is recorded after the right extension, so it sits iExtend(c) beyond
            ' AxisLoc(c).
            .Meta.AxisLineLoc(c) = RtLoc
            TickMAx = GeometryUtil.GetTic(.Axis(j).TickMajor)
            TickMIx = GeometryUtil.GetTic(.Axis(j).TickMinor)

            ' Account for the tick length and width.
            RtLoc = RtLoc + MathHelper.Larger(TickMAx, TickMIx, .Axis(j).DataTickLength)

            ' Add half the line width of the right axis, if any.
            If .Axis(j).Line.Active Then
                ' Ticks and the half line width are added here in the opposite order to the left
                ' side. No position is recorded between the two steps, so the total is the same.
                ' RtLoc is an Integer, so the half width is rounded.
                RtLoc += .Axis(j).Line.Group(0).Style.Width / 2
            End If
            With .Axis(j)
                If .Ref.Active Then
                    LayType = .Ref.Label.LayType
                    ' These are the same angle cases as for the left axis.
                    If .Ref.Label.Rotation(LayType) = 90 Then
                        RtLoc += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = -90 Then
                        RtLoc += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = 0 Then
                        RtLoc += .Ref.LabWidth
                    Else
                        RotOffset = Abs(.Ref.Label.Rotation(LayType))
                        RtLoc += .Ref.LabWidth * GeometryUtil.CosDegrees(RotOffset) + _
                                .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(RotOffset)
                    End If
                    RtLoc += .Ref.Label.MarginAbove(LayType) + .Ref.Label.MarginBelow(LayType)
                End If
            End With

            If Len(.Axis(j).Label.Text) > 0 And .Axis(j).Label.Active Then
                LayType = .Axis(j).Label.LayType
                ' The right label mirrors the left, recording AxisLabelLoc(c) after its leading
                ' margin.
                If .Axis(j).Label.Rotation(LayType) = 3 Then
                    Call AxisGeometry.LabelRotExtent(.Axis(j).Label, iLabLen, _
                        OPLabWidth, g)
                    RtLoc += .Axis(j).Label.MarginAbove(LayType)
                    .Meta.AxisLabelLoc(c) = RtLoc
                    RtLoc += iLabLen + .Axis(j).Label.MarginBelow(LayType)
                Else
                    Call AxisRangeCalculator.ReserveLabelSpace(RtLoc, .Meta.AxisLabelLoc(c), g, .Axis(j).Label)
                End If
            End If

            ' Account for the legend if outside on the right
            If .Legend.ShowLegend <> 0 And .Legend.Inside = 0 Then
                Select Case .Legend.Position
                ' Positions 14 and 16 are the right corners.
                Case 9, 10, 11, 14, 16
                    RtLoc += .Legend.Margin(o)
                    .Legend.Left = RtLoc
                    RtLoc += (.Legend.Width + .Legend.Margin(c))
                End Select
            End If
            ' Titles are the outermost items on the right, placed after the legend.
            Call AxisRangeCalculator.ReserveLabelSpace(RtLoc, .Meta.Title1(c), g, .Labs.Title1(c))
            Call AxisRangeCalculator.ReserveLabelSpace(RtLoc, .Meta.Title2(c), g, .Labs.Title2(c))
            ' Position 12 centres the legend in the data area whether or not Inside is set. For
            ' example, with top 50, bottom 250 and height 80, TextSize2 is 200 and Top is 50 +
            ' (200 - 80) / 2 = 110. A legend larger than the span is pinned to the top or left
            ' edge.
            If .Legend.ShowLegend <> 0 And .Legend.Position = 12 Then
                TextSize2 = Abs(.Meta.AxisLoc(iX) - .Meta.AxisLoc(iY))
                If TextSize2 > .Legend.Height Then
                    .Legend.Top = .Meta.AxisLoc(iY) + (TextSize2 - .Legend.Height) / 2.0
                Else
                    .Legend.Top = .Meta.AxisLoc(iY)
                End If
                TextSize1 = Abs(.Meta.AxisLoc(o) - .Meta.AxisLoc(c))
                If TextSize1 > .Legend.Width Then
                    .Legend.Left = .Meta.AxisLoc(o) + (TextSize1 - .Legend.Width) / 2.0
                Else
                    .Legend.Left = .Meta.AxisLoc(o)
                End If
            End If

            ' Place the legend within the plot area when it is inside
            If .Legend.ShowLegend <> 0 Then
                ' For an inside legend, this first pass fixes only the coordinate facing the side
                ' it is placed on, one legend margin in from the data edge. For example, position
                ' 9 with right edge 500, width 100 and margin 10 gives Left 390.
                If .Legend.Inside = 1 Then
                    Select Case .Legend.Position
                    Case 9, 10, 11
                        .Legend.Left = .Meta.AxisLoc(c) - .Legend.Width - .Legend.Margin(c)
                    Case 0, 1, 2
                        .Legend.Top = .Meta.AxisLoc(iY) + .Legend.Margin(iY)
                    Case 6, 7, 8
                        .Legend.Left = .Meta.AxisLoc(o) + .Legend.Margin(o)
                    Case 3, 4, 5
                        .Legend.Top = .Meta.AxisLoc(iX) - .Legend.Height - .Legend.Margin(iX)
                    End Select
                End If

                ' This pass sets the coordinate along the side. Positions 6 and 9 align with the
                ' top, 7 and 10 centre vertically, 8 and 11 align with the bottom, 0 and 3 align
                ' left, 1 and 4 centre horizontally, and 2 and 5 align right. Inside legends add
                ' the legend margin, while outside ones sit flush with the data edge. Positions 12
                ' to 16 keep what earlier steps set.
                Select Case .Legend.Position
                Case 6, 9
                    If .Legend.Inside = 0 Then
                        .Legend.Top = .Meta.AxisLoc(iY)
                    Else
                        .Legend.Top = .Meta.AxisLoc(iY) + .Legend.Margin(iY)
                    End If
                Case 7
                    TextSize2 = Abs(.Meta.AxisLoc(iX) - .Meta.AxisLoc(iY))
                    If TextSize2 > .Legend.Height Then
                        .Legend.Top = .Meta.AxisLoc(iY) + (TextSize2 - .Legend.Height) / 2.0
                    Else
                        .Legend.Top = .Meta.AxisLoc(iY)
                    End If
                Case 10
                    TextSize2 = Abs(.Meta.AxisLoc(iX) - .Meta.AxisLoc(iY))
                    If TextSize2 > .Legend.Height Then
                        .Legend.Top = .Meta.AxisLoc(iY) + (TextSize2 - .Legend.Height) / 2.0
                    Else
                        .Legend.Top = .Meta.AxisLoc(iY)
                    End If
                Case 8, 11
                    If .Legend.Inside = 0 Then
                        TextSize2 = Abs(.Meta.AxisLoc(iX) - .Meta.AxisLoc(iY))
                        If TextSize2 > .Legend.Height Then
                            ' Outside, positions 8 and 11 put the legend's bottom on the data
                            ' area's bottom edge. With top 50, span 200 and height 80, Top is 170.
                            .Legend.Top = .Meta.AxisLoc(iY) + (TextSize2 - .Legend.Height)
                        Else
                            .Legend.Top = .Meta.AxisLoc(iY)
                        End If
                    Else
                        .Legend.Top = .Meta.AxisLoc(iX) - .Legend.Height - .Legend.Margin(iX)
                    End If
                Case 0, 3
                    If .Legend.Inside = 0 Then
                        .Legend.Left = .Meta.AxisLoc(o)
                    Else
                        .Legend.Left = .Meta.AxisLoc(o) + .Legend.Margin(o)
                    End If
                Case 1, 4
                    TextSize1 = Abs(.Meta.AxisLoc(o) - .Meta.AxisLoc(c))
                    If TextSize1 > .Legend.Width Then
                        .Legend.Left = .Meta.AxisLoc(o) + (TextSize1 - .Legend.Width) / 2.0
                    Else
                        .Legend.Left = .Meta.AxisLoc(o)
                    End If
                Case 2, 5
                    If .Legend.Inside = 0 Then
                        TextSize1 = Abs(.Meta.AxisLoc(o) - .Meta.AxisLoc(c))
                        If TextSize1 > .Legend.Width Then
                            ' This is right alignment. For example, with left 100, right 500 and
                            ' width 120, Left is 100 + (400 - 120) = 380, so the legend ends at
                            ' 500.
                            .Legend.Left = .Meta.AxisLoc(o) + (TextSize1 - .Legend.Width)
                        Else
                            .Legend.Left = .Meta.AxisLoc(o)
                        End If
                    Else
                        .Legend.Left = .Meta.AxisLoc(c) - .Legend.Margin(c) - .Legend.Width
                    End If
                End Select

                ' Shift the legend by the extensions
                Select Case .Legend.Inside
                ' Each edge-aligned inside legend is moved by the extension on that side, so it is
                ' measured from the axis line rather than the data edge. For example, at position
                ' 1, Top becomes AxisLineLoc(iY) plus the legend margin, because that line is
                ' AxisLoc(iY) minus iExtend(iX). Centred directions are not shifted.
                Case 1
                    Select Case .Legend.Position
                    Case 1
                        .Legend.Top = .Legend.Top - .Meta.iExtend(iX)
                    Case 4
                        .Legend.Top = .Legend.Top + .Meta.iExtend(iY)
                    Case 10
                        .Legend.Left = .Legend.Left + .Meta.iExtend(c)
                    Case 7
                        .Legend.Left = .Legend.Left - .Meta.iExtend(o)
                    Case 0
                        .Legend.Left = .Legend.Left - .Meta.iExtend(o)
                        .Legend.Top = .Legend.Top - .Meta.iExtend(iX)
                    Case 2
                        .Legend.Top = .Legend.Top - .Meta.iExtend(iX)
                        .Legend.Left = .Legend.Left + .Meta.iExtend(c)
                    Case 3
                        .Legend.Left = .Legend.Left - .Meta.iExtend(o)
                        .Legend.Top = .Legend.Top + .Meta.iExtend(iY)
                    Case 5
                        .Legend.Top = .Legend.Top + .Meta.iExtend(iY)
                        .Legend.Left = .Legend.Left + .Meta.iExtend(c)
                    End Select
                ' Outside legends are shifted only along their side, so an aligned edge meets the
                ' end of an axis line. For example, position 0 moves left to AxisLineLoc(o).
                Case 0
                    Select Case .Legend.Position
                    Case 0, 3
                        .Legend.Left = .Legend.Left - .Meta.iExtend(o)
                    Case 2, 5
                        .Legend.Left = .Legend.Left + .Meta.iExtend(c)
                    Case 6, 9
                        .Legend.Top = .Legend.Top - .Meta.iExtend(iX)
                    Case 8, 11
                        .Legend.Top = .Legend.Top + .Meta.iExtend(iY)
                    End Select
                End Select

            End If

            ' Now position the left and right axis labels vertically if
            ' they are rotated. Each is done independently, regardless
            ' of the legend position.
            LayType = .Axis(sIndex).Label.LayType
            If .Axis(sIndex).Label.Rotation(LayType) = 3 Then
                Call AxisGeometry.LabelRotExtent( _
                    .Axis(sIndex).Label, OPLabHeight, OPLabLen, g)
                ' HortAlign picks the anchor along the side: 0 centres the label on the data
                ' area's top edge, 1 on its middle and 2 on its bottom edge. For example, with top
                ' 50, bottom 250, length 60 and alignment 1, the result is CInt(150 - 30) = 120.
                Select Case .Axis(sIndex).Label.HortAlign(LayType)
                Case 0
                    .Axis(sIndex).Label.VertPosition(LayType) = _
                            CInt(.Meta.AxisLoc(iY) - OPLabLen / 2)
                Case 1
                    .Axis(sIndex).Label.VertPosition(LayType) = _
                            CInt((.Meta.AxisLoc(iY) + .Meta.AxisLoc(iX)) / _
                            2 - OPLabLen / 2)
                Case 2
                    .Axis(sIndex).Label.VertPosition(LayType) = _
                            CInt(.Meta.AxisLoc(iX) - OPLabLen / 2)
                End Select
            End If

            LayType = .Axis(j).Label.LayType
            If .Axis(j).Label.Rotation(LayType) = 3 Then
                Call AxisGeometry.LabelRotExtent( _
                    .Axis(j).Label, LabLenO, LabHeightO, g)
                ' The right label uses the same anchors, taking the third extent, LabHeightO, as
                ' its size along the side.
                Select Case .Axis(j).Label.HortAlign(LayType)
                Case 0
                    .Axis(j).Label.VertPosition(LayType) = _
                            CInt(.Meta.AxisLoc(iY) - LabHeightO / 2)
                Case 1
                    .Axis(j).Label.VertPosition(LayType) = _
                            CInt((.Meta.AxisLoc(iY) + .Meta.AxisLoc(iX)) / _
                            2 - LabHeightO / 2)
                Case 2
                    .Axis(j).Label.VertPosition(LayType) = _
                            CInt(.Meta.AxisLoc(iX) - LabHeightO / 2)
                End Select
            End If

            ' Set the right edge of the chart.
            .Meta.RightEdge = RtLoc + .PD.Margin(c)
            .Meta.iPlot(c) = RtLoc
            ' The manual shifts are applied after every placement rule, and even when no legend is
            ' shown. Coordinates grow downward, so a positive ShiftV moves the legend up and a
            ' positive ShiftH moves it right.
            .Legend.Top = .Legend.Top - .Legend.ShiftV
            .Legend.Left = .Legend.Left + .Legend.ShiftH

            ' These calls come last because each needs the final axis line of its own side and of
            ' the opposite side. The left and right axes pass the intercept and slope stored under
            ' Meta.iX, and the top and bottom axes pass those under Meta.iY. Each result is stored
            ' in AxisExactLoc for that side.
            .Meta.AxisExactLoc(o) = AxisGeometry.AxisLineLoc(.Axis(sIndex).CrossesAxis, _
                    .Axis(sIndex).ScaleOpposite, .Axis(sIndex).LogBaseIdOpposite, .Meta.AxisLineLoc(o), _
                    .Meta.AxisLineLoc(c), .Meta.Intercept(.Meta.iX), .Meta.Slope(.Meta.iX))

            .Meta.AxisExactLoc(c) = AxisGeometry.AxisLineLoc(.Axis(j).CrossesAxis, _
                    .Axis(j).ScaleOpposite, .Axis(j).LogBaseIdOpposite, .Meta.AxisLineLoc(c), _
                    .Meta.AxisLineLoc(o), .Meta.Intercept(.Meta.iX), .Meta.Slope(.Meta.iX))

            .Meta.AxisExactLoc(iY) = AxisGeometry.AxisLineLoc(.Axis(L).CrossesAxis, _
                    .Axis(L).ScaleOpposite, .Axis(L).LogBaseIdOpposite, .Meta.AxisLineLoc(iY), _
                    .Meta.AxisLineLoc(iX), .Meta.Intercept(.Meta.iY), .Meta.Slope(.Meta.iY))

            .Meta.AxisExactLoc(iX) = AxisGeometry.AxisLineLoc(.Axis(W).CrossesAxis, _
                    .Axis(W).ScaleOpposite, .Axis(W).LogBaseIdOpposite, .Meta.AxisLineLoc(iX), _
                    .Meta.AxisLineLoc(iY), .Meta.Intercept(.Meta.iY), .Meta.Slope(.Meta.iY))
        End With
    End Sub

End Module
End Namespace
