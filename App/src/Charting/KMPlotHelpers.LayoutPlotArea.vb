' Computes the pixel layout of a plot by stacking bands outward and inward around the data
' rectangle on each side, and writes the results into d.Meta, d.Legend and the axis labels.
' Indices 0 to 3 stand for the left, right, top and bottom sides. The top and left stacks run from
' the page margin inward to the data edge. The opposite edge is then found by adding DataHeight or
' DataWidth, and the bottom and right stacks run outward from it. Next the legend is placed from
' the finished edges and moved by the user shifts, and last each axis's exact position is derived
' from the axis-line positions, so every block depends on values written by earlier ones.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>
    ''' Coordinates are integer pixels with y growing downward, so the top edge is always less than
    ''' the bottom edge: AxisLoc(3) = AxisLoc(2) + DataHeight. Results are written into d, and e is
    ''' only handed on to the label helpers.
    ''' </summary>
    Private Sub LayoutPlotArea(ByRef d As KMPlotType, ByRef e As Graphics)

        ' TH and TW receive the extent that LabelRotExtent gives for a label with rotation code 3,
        ' and only TH is used, as the label's depth across its band.
        Dim TW As Integer
        Dim TH As Integer
        ' Filled by LabelRotExtent near the end, where only BkgHeight, the second value returned,
        ' is used to centre rotation-3 labels.
        Dim BkgWidth As Integer
        Dim BkgHeight As Integer
        Dim RotationAngle As Integer
        Dim AvailHeight As Integer
        Dim AvailWidth As Integer
        Dim i As Integer
        Dim j As Integer
        ' idr indexes a label's per-layout arrays through its LayType. ir and jr are the running
        ' cursors for the bottom and right stacks, and ar is an absolute rotation.
        Dim idr As Integer
        Dim ir As Integer
        Dim jr As Integer
        Dim ar As Integer

        ' Records which axis lines are active in Meta, next to the layout results.
        d.Meta.iAxisActive(2) = d.Axis(2).Line.Active
        d.Meta.iAxisActive(3) = d.Axis(3).Line.Active
        d.Meta.iAxisActive(0) = d.Axis(0).Line.Active
        d.Meta.iAxisActive(1) = d.Axis(1).Line.Active

        ' ****************************************************************************************************
        ' 2. Getting labels and their sizes.
        '    Position the labels immediately above the plot area
        ' ****************************************************************************************************

        ' X axis - top labels
        d.Meta.iPlot(2) = d.PD.Margin(2)

        ' AxisLoc(2) is the running y cursor for the top stack: each band advances it, and once
        ' the stack ends it holds the top edge of the data area, while iPlot(2) stays at the
        ' margin.
        d.Meta.AxisLoc(2) = d.PD.Margin(2)

        ' Title1 is reserved before Title2, so it sits outermost.
        AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(2), d.Meta.Title1(2), e, d.Labs.Title1(2))

        AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(2), d.Meta.Title2(2), e, d.Labs.Title2(2))

        ' Legend at top
        If d.Legend.ShowLegend <> 0 And d.Legend.Inside = 0 Then
            Select Case d.Legend.Position
                Case 0, 1, 2, 13, 14
                    ' Outside legends on the top row (0 to 2, plus corners 13 and 14, which also
                    ' reserve a side band) take a band here. Cursor 40, Margin(2) 5, Height 30 and
                    ' Margin(3) 5 give Legend.Top 45 and a cursor of 80.
                    d.Meta.AxisLoc(2) = d.Meta.AxisLoc(2) + d.Legend.Margin(2)
                    d.Legend.Top = d.Meta.AxisLoc(2)
                    d.Meta.AxisLoc(2) = d.Meta.AxisLoc(2) + d.Legend.Height + d.Legend.Margin(3)
            End Select
        End If

        ' X axis - top labels
        AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(2), d.Meta.AxisLabelLoc(2), e, d.Axis(2).Label)


        ' An unrotated Ref label adds its height. A rotated one uses 90 minus the absolute
        ' rotation: rotation 30 gives RotationAngle 60, and with LabWidth 40 and LabHeight 12 the
        ' depth is 40·sin 60° + 6·cos 60° = 34.64 + 3, which CInt turns into 38.
        With d.Axis(2).Ref
            If .Active <> 0 Then
                If .Label.Rotation(.Label.LayType) = 0 Then
                    d.Meta.AxisLoc(2) = CInt(d.Meta.AxisLoc(2) + .LabHeight)
                Else
                    RotationAngle = 90 - Math.Abs(.Label.Rotation(.Label.LayType))
                    d.Meta.AxisLoc(2) = CInt(d.Meta.AxisLoc(2) + (.LabWidth * GeometryUtil.SinDegrees(RotationAngle) + .LabHeight / 2 * GeometryUtil.CosDegrees(RotationAngle)))
                End If
                d.Meta.AxisLoc(2) = d.Meta.AxisLoc(2) + .Label.MarginAbove(.Label.LayType) + .Label.MarginBelow(.Label.LayType)
            End If
        End With

        ' The band grows by MathHelper.Larger of the GetTic lengths for the major and minor ticks.
        ' DataTickLength is zeroed first so that a value left from an earlier pass is not fed into
        ' that comparison.
        i = GeometryUtil.GetTic(d.Axis(2).TickMajor)
        j = GeometryUtil.GetTic(d.Axis(2).TickMinor)
        d.Axis(2).DataTickLength = 0
        d.Meta.AxisLoc(2) = d.Meta.AxisLoc(2) + MathHelper.Larger(i, j, d.Axis(2).DataTickLength)

        ' Only half the line width is added, because the line is centred on AxisLineLoc. CInt
        ' rounds halves to even: width 3 adds 2, width 1 adds 0 and width 5 adds 2.
        If d.Axis(2).Line.Active <> 0 Then d.Meta.AxisLoc(2) = CInt(d.Meta.AxisLoc(2) + d.Axis(2).Line.Group(0).Style.Width / 2)

        ' The line position is taken after the ticks and half the width. iExtend(3) then opens a
        ' gap between the line and the data area.
        d.Meta.AxisLineLoc(2) = d.Meta.AxisLoc(2)

        d.Meta.AxisLoc(2) = d.Meta.AxisLoc(2) + d.Meta.iExtend(3)

        idr = d.Legend.Label.LayType
        ' Meta.LegendTop is kept apart from Legend.Top and is measured from the data top edge,
        ' plus the legend label's margins and a spacing derived from its font size.
        d.Meta.LegendTop = d.Meta.AxisLoc(2) + d.Legend.Label.MarginAbove(idr) + d.Legend.Label.MarginBelow(idr)
        d.Meta.LegendTop = d.Meta.LegendTop + ChartAxisHelpers.ComputeLabelSpacing(d.Legend.Label.Font.Size)

        ' X axis - bottom labels
        d.Meta.AxisLoc(3) = d.Meta.AxisLoc(2) + d.PD.DataHeight
        ' The bottom stack mirrors the top one. ir starts at the data bottom edge and passes the
        ' gap, the line, the ticks, Ref, the axis label, the legend and then the titles, so Title2
        ' ends outermost.
        ir = d.Meta.AxisLoc(3)
        ir = ir + d.Meta.iExtend(2)
        d.Meta.AxisLineLoc(3) = ir

        ' The half width is added after AxisLineLoc here, which again leaves the line centred on
        ' the recorded position with its outer half facing away from the data.
        If d.Axis(3).Line.Active <> 0 Then ir = CInt(ir + d.Axis(3).Line.Group(0).Style.Width / 2)

        i = GeometryUtil.GetTic(d.Axis(3).TickMajor)
        j = GeometryUtil.GetTic(d.Axis(3).TickMinor)
        d.Axis(3).DataTickLength = 0
        ir = ir + MathHelper.Larger(i, j, d.Axis(3).DataTickLength)

        With d.Axis(3).Ref
            If .Active <> 0 Then
                If .Label.Rotation(.Label.LayType) = 0 Then
                    ir = CInt(ir + .LabHeight)
                Else
                    RotationAngle = 90 - Math.Abs(.Label.Rotation(.Label.LayType))
                    ir = CInt(ir + (.LabWidth * GeometryUtil.SinDegrees(RotationAngle) + .LabHeight / 2 * GeometryUtil.CosDegrees(RotationAngle)))
                End If
                ir = ir + .Label.MarginAbove(.Label.LayType) + .Label.MarginBelow(.Label.LayType)
            End If
        End With

        ' X axis - bottom label
        AxisRangeCalculator.ReserveLabelSpace(ir, d.Meta.AxisLabelLoc(3), e, d.Axis(3).Label)

        If d.Legend.ShowLegend <> 0 And d.Legend.Inside = 0 Then
            Select Case d.Legend.Position
                ' Bottom-row legends are positions 3 to 5, plus corners 15 and 16.
                Case 3, 4, 5, 15, 16
                    ir = ir + d.Legend.Margin(2)
                    d.Legend.Top = ir
                    ir = ir + d.Legend.Height + d.Legend.Margin(3)
            End Select
        End If


        ' X axis - bottom labels
        AxisRangeCalculator.ReserveLabelSpace(ir, d.Meta.Title1(3), e, d.Labs.Title1(3))

        AxisRangeCalculator.ReserveLabelSpace(ir, d.Meta.Title2(3), e, d.Labs.Title2(3))

        ' iPlot(3) is the outer end of the bottom stack, and Bottom adds the page margin to give
        ' the full height.
        d.Meta.iPlot(3) = ir

        d.Meta.Bottom = d.Meta.iPlot(3) + d.PD.Margin(3)

        ' Y axis - left
        d.Meta.AxisLoc(0) = d.PD.Margin(0)

        ' iPlot(0) holds the outer left edge, while AxisLoc(0) becomes the running x cursor for
        ' the left stack.
        d.Meta.iPlot(0) = d.Meta.AxisLoc(0)

        AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(0), d.Meta.Title1(0), e, d.Labs.Title1(0))

        AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(0), d.Meta.Title2(0), e, d.Labs.Title2(0))


        If d.Legend.ShowLegend <> 0 And d.Legend.Inside = 0 Then
            Select Case d.Legend.Position
                ' Left-column legends are positions 6 to 8, plus corners 13 and 15.
                Case 6, 7, 8, 13, 15
                    d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + d.Legend.Margin(0)
                    d.Legend.Left = d.Meta.AxisLoc(0)
                    d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + d.Legend.Width + d.Legend.Margin(1)
            End Select
        End If


        ' Y axis - left
        If Len(d.Axis(0).Label.Text) > 0 And d.Axis(0).Label.Active Then
            ' An inactive or empty axis label takes no space. Rotation code 3 is measured by
            ' LabelRotExtent: the margin above comes first, the label's position is recorded, then
            ' TH and the margin below are added. Any other code goes through ReserveLabelSpace.
            idr = d.Axis(0).Label.LayType
            If d.Axis(0).Label.Rotation(idr) = 3 Then
                AxisGeometry.LabelRotExtent(d.Axis(0).Label, TH, TW, e)
                d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + d.Axis(0).Label.MarginAbove(idr)
                d.Meta.AxisLabelLoc(0) = d.Meta.AxisLoc(0)
                d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + (TH + d.Axis(0).Label.MarginBelow(idr))
            Else
                AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(0), d.Meta.AxisLabelLoc(0), e, d.Axis(0).Label)
            End If
        End If

        ' Across a side band, an unrotated label's depth is its width and a ±90 label's depth is
        ' its height. Other angles use the absolute rotation directly: rotation −30 with LabWidth
        ' 40 and LabHeight 12 gives 40·sin 30° + 6·cos 30° = 25.2, rounded to 25.
        With d.Axis(0).Ref
            If .Active <> 0 Then
                idr = .Label.LayType
                If .Label.Rotation(idr) = 90 Then
                    d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + .LabHeight
                ElseIf .Label.Rotation(idr) = -90 Then
                    d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + .LabHeight
                ElseIf .Label.Rotation(idr) = 0 Then
                    d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + .LabWidth
                Else
                    ar = Math.Abs(.Label.Rotation(idr))
                    d.Meta.AxisLoc(0) = CInt(d.Meta.AxisLoc(0) + (.LabWidth * GeometryUtil.SinDegrees(ar) + .LabHeight / 2 * GeometryUtil.CosDegrees(ar)))
                End If
                d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + .Label.MarginAbove(idr) + .Label.MarginBelow(idr)
            End If
        End With

        i = GeometryUtil.GetTic(d.Axis(0).TickMajor)
        j = GeometryUtil.GetTic(d.Axis(0).TickMinor)

        d.Axis(0).DataTickLength = 0

        d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + MathHelper.Larger(i, j, d.Axis(0).DataTickLength)

        If d.Axis(0).Line.Active <> 0 Then d.Meta.AxisLoc(0) = CInt(d.Meta.AxisLoc(0) + d.Axis(0).Line.Group(0).Style.Width / 2)

        ' The left axis line sits after the Ref labels, the ticks and half the line width, and
        ' iExtend(0) is the gap from it to the data left edge.
        d.Meta.AxisLineLoc(0) = d.Meta.AxisLoc(0)

        d.Meta.AxisLoc(0) = d.Meta.AxisLoc(0) + d.Meta.iExtend(0)

        ' Y axis - right
        d.Meta.AxisLoc(1) = d.Meta.AxisLoc(0) + d.PD.DataWidth

        ' The right stack starts at the data right edge and runs outward in the reverse order of
        ' the left one.
        jr = d.Meta.AxisLoc(1)
        jr = jr + d.Meta.iExtend(1)
        d.Meta.AxisLineLoc(1) = jr

        i = GeometryUtil.GetTic(d.Axis(1).TickMajor)
        j = GeometryUtil.GetTic(d.Axis(1).TickMinor)
        d.Axis(1).DataTickLength = 0
        jr = jr + MathHelper.Larger(i, j, d.Axis(1).DataTickLength)

        If d.Axis(1).Line.Active <> 0 Then jr = CInt(jr + d.Axis(1).Line.Group(0).Style.Width / 2)

        ' Same depth rules as for the left Ref labels.
        With d.Axis(1).Ref
            If .Active <> 0 Then
                idr = .Label.LayType
                If .Label.Rotation(idr) = 90 Then
                    jr = CInt(jr + .LabHeight)
                ElseIf .Label.Rotation(idr) = -90 Then
                    jr = CInt(jr + .LabHeight)
                ElseIf .Label.Rotation(idr) = 0 Then
                    jr = CInt(jr + .LabWidth)
                Else
                    ar = Math.Abs(.Label.Rotation(idr))
                    jr = CInt(jr + (.LabWidth * GeometryUtil.SinDegrees(ar) + .LabHeight / 2 * GeometryUtil.CosDegrees(ar)))
                End If
                jr = jr + .Label.MarginAbove(idr) + .Label.MarginBelow(idr)
            End If
        End With

        ' The right axis label comes after the Ref labels, so it lies outside them, with the same
        ' handling of rotation code 3.
        If (Len(d.Axis(1).Label.Text) > 0) And d.Axis(1).Label.Active Then
            idr = d.Axis(1).Label.LayType
            If d.Axis(1).Label.Rotation(idr) = 3 Then
                AxisGeometry.LabelRotExtent(d.Axis(1).Label, TH, TW, e)
                jr = jr + d.Axis(1).Label.MarginAbove(idr)
                d.Meta.AxisLabelLoc(1) = jr
                jr = jr + TH + d.Axis(1).Label.MarginBelow(idr)
            Else
                AxisRangeCalculator.ReserveLabelSpace(jr, d.Meta.AxisLabelLoc(1), e, d.Axis(1).Label)
            End If
        End If

        If d.Legend.ShowLegend <> 0 And d.Legend.Inside = 0 Then
            Select Case d.Legend.Position
                ' Right-column legends are positions 9 to 11, plus corners 14 and 16.
                Case 9, 10, 11, 14, 16
                    jr = jr + d.Legend.Margin(0)
                    d.Legend.Left = jr
                    jr = jr + d.Legend.Width + d.Legend.Margin(1)
            End Select
        End If

        ' Y axis - right

        AxisRangeCalculator.ReserveLabelSpace(jr, d.Meta.Title1(1), e, d.Labs.Title1(1))

        AxisRangeCalculator.ReserveLabelSpace(jr, d.Meta.Title2(1), e, d.Labs.Title2(1))

        ' Position 12 centres the legend in the data rectangle whatever Inside holds. With edges
        ' 80 and 380 and Height 100, Top is 80 + 100 = 180. A legend taller than the space is
        ' pinned to the top edge.
        If d.Legend.ShowLegend <> 0 And d.Legend.Position = 12 Then
            AvailHeight = System.Math.Abs(d.Meta.AxisLoc(3) - d.Meta.AxisLoc(2))
            If AvailHeight > d.Legend.Height Then
                d.Legend.Top = CInt(d.Meta.AxisLoc(2) + (AvailHeight - d.Legend.Height) / 2)
            Else
                d.Legend.Top = d.Meta.AxisLoc(2)
            End If
            AvailWidth = System.Math.Abs(d.Meta.AxisLoc(0) - d.Meta.AxisLoc(1))
            If AvailWidth > d.Legend.Width Then
                d.Legend.Left = CInt(d.Meta.AxisLoc(0) + (AvailWidth - d.Legend.Width) / 2)
            Else
                d.Legend.Left = d.Meta.AxisLoc(0)
            End If
        End If

        If d.Legend.ShowLegend <> 0 Then
            ' Inside legends set the coordinate facing their side: they keep the margin away from
            ' the data edge, inward.
            If d.Legend.Inside = 1 Then
                Select Case d.Legend.Position
                    Case 9, 10, 11
                        d.Legend.Left = d.Meta.AxisLoc(1) - d.Legend.Width - d.Legend.Margin(1)
                    Case 0, 1, 2
                        d.Legend.Top = d.Meta.AxisLoc(2) + d.Legend.Margin(2)
                    Case 6, 7, 8
                        d.Legend.Left = d.Meta.AxisLoc(0) + d.Legend.Margin(0)
                    Case 3, 4, 5
                        d.Legend.Top = d.Meta.AxisLoc(3) - d.Legend.Height - d.Legend.Margin(3)
                End Select
            End If

            ' This sets the coordinate along the side. Positions 7, 10, 1 and 4 are centred
            ' whatever Inside holds. For outside 8 and 11, edges 80 and 380 with Height 100 give
            ' Top 280, so the legend's bottom meets AxisLoc(3).
            Select Case d.Legend.Position
                Case 6, 9
                    If d.Legend.Inside = 0 Then
                        d.Legend.Top = d.Meta.AxisLoc(2)
                    Else
                        d.Legend.Top = d.Meta.AxisLoc(2) + d.Legend.Margin(2)
                    End If
                Case 7
                    AvailHeight = System.Math.Abs(d.Meta.AxisLoc(3) - d.Meta.AxisLoc(2))
                    If AvailHeight > d.Legend.Height Then
                        d.Legend.Top = CInt(d.Meta.AxisLoc(2) + (AvailHeight - d.Legend.Height) / 2)
                    Else
                        d.Legend.Top = d.Meta.AxisLoc(2)
                    End If
                Case 10
                    AvailHeight = System.Math.Abs(d.Meta.AxisLoc(3) - d.Meta.AxisLoc(2))
                    If AvailHeight > d.Legend.Height Then
                        d.Legend.Top = CInt(d.Meta.AxisLoc(2) + (AvailHeight - d.Legend.Height) / 2)
                    Else
                        d.Legend.Top = d.Meta.AxisLoc(2)
                    End If
                Case 8, 11
                    If d.Legend.Inside = 0 Then
                        AvailHeight = System.Math.Abs(d.Meta.AxisLoc(3) - d.Meta.AxisLoc(2))
                        If AvailHeight > d.Legend.Height Then
                            d.Legend.Top = d.Meta.AxisLoc(2) + AvailHeight - d.Legend.Height
                        Else
                            d.Legend.Top = d.Meta.AxisLoc(2)
                        End If
                    Else
                        d.Legend.Top = d.Meta.AxisLoc(3) - d.Legend.Height - d.Legend.Margin(3)
                    End If
                Case 0, 3
                    If d.Legend.Inside = 0 Then
                        d.Legend.Left = d.Meta.AxisLoc(0)
                    Else
                        d.Legend.Left = d.Meta.AxisLoc(0) + d.Legend.Margin(0)
                    End If
                Case 1, 4
                    AvailWidth = System.Math.Abs(d.Meta.AxisLoc(0) - d.Meta.AxisLoc(1))
                    If AvailWidth > d.Legend.Width Then
                        d.Legend.Left = CInt(d.Meta.AxisLoc(0) + (AvailWidth - d.Legend.Width) / 2)
                    Else
                        d.Legend.Left = d.Meta.AxisLoc(0)
                    End If
                Case 2, 5
                    If d.Legend.Inside = 0 Then
                        AvailWidth = System.Math.Abs(d.Meta.AxisLoc(0) - d.Meta.AxisLoc(1))
                        If AvailWidth > d.Legend.Width Then
                            d.Legend.Left = d.Meta.AxisLoc(0) + AvailWidth - d.Legend.Width
                        Else
                            d.Legend.Left = d.Meta.AxisLoc(0)
                        End If
                    Else
                        d.Legend.Left = d.Meta.AxisLoc(1) - d.Legend.Margin(1) - d.Legend.Width
                    End If
            End Select
            ' Inside legends are moved outward by the gap. Because AxisLoc(2) = AxisLineLoc(2) +
            ' iExtend(3), an inside position-0 legend ends at AxisLineLoc(2) + Margin(2), measured
            ' from the line. Positions 6, 8 and 9 are listed but not moved, and 11 is not listed.
            Select Case d.Legend.Inside
                Case 1
                    Select Case d.Legend.Position
                        Case 1
                            d.Legend.Top = d.Legend.Top - d.Meta.iExtend(3)
                        Case 4
                            d.Legend.Top = d.Legend.Top + d.Meta.iExtend(2)
                        Case 10
                            d.Legend.Left = d.Legend.Left + d.Meta.iExtend(1)
                        Case 7
                            d.Legend.Left = d.Legend.Left - d.Meta.iExtend(0)
                        Case 0
                            d.Legend.Left = d.Legend.Left - d.Meta.iExtend(0)
                            d.Legend.Top = d.Legend.Top - d.Meta.iExtend(3)
                        Case 2
                            d.Legend.Top = d.Legend.Top - d.Meta.iExtend(3)
                            d.Legend.Left = d.Legend.Left + d.Meta.iExtend(1)
                        Case 3
                            d.Legend.Left = d.Legend.Left - d.Meta.iExtend(0)
                            d.Legend.Top = d.Legend.Top + d.Meta.iExtend(2)
                        Case 5
                            d.Legend.Top = d.Legend.Top + d.Meta.iExtend(2)
                            d.Legend.Left = d.Legend.Left + d.Meta.iExtend(1)
                        Case 6, 8, 9
                    End Select
                ' Outside legends aligned to an end are moved by the gap so that they line up with
                ' the axis line. For positions 2 and 5 the right edge ends at AxisLineLoc(1).
                Case 0
                    Select Case d.Legend.Position
                        Case 0, 3
                            d.Legend.Left = d.Legend.Left - d.Meta.iExtend(0)
                        Case 2, 5
                            d.Legend.Left = d.Legend.Left + d.Meta.iExtend(1)
                        Case 6, 9
                            d.Legend.Top = d.Legend.Top - d.Meta.iExtend(3)
                        Case 8, 11
                            d.Legend.Top = d.Legend.Top + d.Meta.iExtend(2)
                    End Select
            End Select
        End If


        ' DETERMINE VERTICAL POSITIONS
        ' LEFT AXIS (index=0)
        idr = d.Axis(0).Label.LayType
        ' Rotation-3 labels are centred along the axis through HortAlign: 0 centres them on the
        ' top edge, 1 on the midpoint and 2 on the bottom edge. With edges 80 and 380 and
        ' BkgHeight 60, case 1 gives 230 − 30 = 200.
        If (d.Axis(0).Label.Rotation(idr) = 3) Then
            AxisGeometry.LabelRotExtent(d.Axis(0).Label, BkgWidth, BkgHeight, e)
            Select Case d.Axis(0).Label.HortAlign(idr)
                Case 0
                    d.Axis(0).Label.VertPosition(idr) = CInt(d.Meta.AxisLoc(2) - (BkgHeight / 2))
                Case 1
                    d.Axis(0).Label.VertPosition(idr) = CInt((d.Meta.AxisLoc(2) + d.Meta.AxisLoc(3)) / 2 - (BkgHeight / 2))
                Case 2
                    d.Axis(0).Label.VertPosition(idr) = CInt((d.Meta.AxisLoc(3) - (BkgHeight / 2)))
            End Select
        End If

        'RIGHT AXIS (index=1)
        idr = d.Axis(1).Label.LayType
        If (d.Axis(1).Label.Rotation(idr) = 3) Then
            AxisGeometry.LabelRotExtent(d.Axis(1).Label, BkgWidth, BkgHeight, e)
            Select Case d.Axis(1).Label.HortAlign(idr)
                Case 0
                    d.Axis(1).Label.VertPosition(idr) = CInt((d.Meta.AxisLoc(2) - (BkgHeight / 2)))
                Case 1
                    d.Axis(1).Label.VertPosition(idr) = CInt((d.Meta.AxisLoc(2) + d.Meta.AxisLoc(3)) / 2 - (BkgHeight / 2))
                Case 2
                    d.Axis(1).Label.VertPosition(idr) = CInt((d.Meta.AxisLoc(3) - (BkgHeight / 2)))
            End Select
        End If

        ' RightEdge adds the right margin to the end of the right stack, giving the full width.
        d.Meta.RightEdge = jr + d.PD.Margin(1)

        d.Meta.iPlot(1) = jr

        ' The shifts are applied last, so they move every placement above, and they run even when
        ' ShowLegend is 0. In this y-down frame a positive ShiftV moves the legend up and a
        ' positive ShiftH moves it right.
        d.Legend.Top = d.Legend.Top - d.Legend.ShiftV
        d.Legend.Left = d.Legend.Left + d.Legend.ShiftH
        ' DETERMINE EXACT POSITIONS
        d.Meta.AxisExactLoc(0) = AxisGeometry.AxisLineLoc(d.Axis(0).CrossesAxis, d.Axis(0).ScaleOpposite,
                                 d.Axis(0).LogBaseIdOpposite, d.Meta.AxisLineLoc(0),
                                 d.Meta.AxisLineLoc(1), d.Meta.Intercept(d.Meta.iX), d.Meta.Slope(d.Meta.iX))
        ' Each exact position comes from AxisGeometry.AxisLineLoc, with the axis's own line
        ' location first and the opposite one second. Vertical axes use the Intercept and Slope at
        ' index iX, because they cross at an x value. These calls need all four AxisLineLoc
        ' values, so they come last.
        d.Meta.AxisExactLoc(1) = AxisGeometry.AxisLineLoc(d.Axis(1).CrossesAxis, d.Axis(1).ScaleOpposite,
                                 d.Axis(1).LogBaseIdOpposite, d.Meta.AxisLineLoc(1),
                                 d.Meta.AxisLineLoc(0), d.Meta.Intercept(d.Meta.iX), d.Meta.Slope(d.Meta.iX))
        ' Horizontal axes use the Intercept and Slope at index iY, because they cross at a y
        ' value.
        d.Meta.AxisExactLoc(2) = AxisGeometry.AxisLineLoc(d.Axis(2).CrossesAxis, d.Axis(2).ScaleOpposite,
                                 d.Axis(2).LogBaseIdOpposite, d.Meta.AxisLineLoc(2),
                                 d.Meta.AxisLineLoc(3), d.Meta.Intercept(d.Meta.iY), d.Meta.Slope(d.Meta.iY))
        d.Meta.AxisExactLoc(3) = AxisGeometry.AxisLineLoc(d.Axis(3).CrossesAxis, d.Axis(3).ScaleOpposite,
                                 d.Axis(3).LogBaseIdOpposite, d.Meta.AxisLineLoc(3),
                                 d.Meta.AxisLineLoc(2), d.Meta.Intercept(d.Meta.iY), d.Meta.Slope(d.Meta.iY))


    End Sub

End Module
End Namespace
