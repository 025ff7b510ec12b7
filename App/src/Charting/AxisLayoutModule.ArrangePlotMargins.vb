Namespace Charting
Partial Module AxisLayoutModule
    ''' <summary>
    ''' Coordinates grow from the page margins inward and upward. The bottom is stacked from
    ''' PD.Margin(2) up to the data area, the top outward from it, then the left and the right in
    ''' the same way. Index 0 is left, 1 right, 2 bottom and 3 top in the Meta arrays. Results are
    ''' written back into d's Meta, Legend and Axis fields, and e is passed on for text measurement.
    ''' </summary>
    Private Sub ArrangePlotMargins(ByRef plot As QCPlotType, ByRef gr As Graphics)
        ' ************************************************************************************
        ' *********    INITIALIZE LAYOUT PARAMETERS AND FORMAT NON-DATA LABELS   *************
        ' ************************************************************************************

        Dim LayType, TopLoc, RightLoc, MajorTick, MinorTick, Angle, Span As Integer
        Dim LeftLabWidth, LeftLabHeight, RightLabWidth, RightLabHeight As Integer
        Dim LeftCtrWidth, LeftCtrHeight, RightCtrWidth, RightCtrHeight As Integer

        With plot
            ' Copied first so the flags in Meta match this layout's axis lines.
            .Meta.iAxisActive(2) = .Axis(2).Line.Active
            .Meta.iAxisActive(3) = .Axis(3).Line.Active
            .Meta.iAxisActive(0) = .Axis(0).Line.Active
            .Meta.iAxisActive(1) = .Axis(1).Line.Active

            ' *********** BOTTOM

            ' The bottom is the top of the first title.
            .Meta.iPlot(2) = .PD.Margin(2)

            ' FINISH DRAWING THE TITLES SHARING THE BOTTOM
            .Meta.AxisLoc(2) = .PD.Margin(2)
            AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(2), .Meta.Title1(2), gr, .Labs.Title1(2))
            AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(2), .Meta.Title2(2), gr, .Labs.Title2(2))

            ' Finish drawing the legend when it is located at the bottom

            If .Legend.ShowLegend <> eLGON.Off And .Legend.Inside = eLGINS.Out Then
                ' An empty Case means "reserve space here". Only the bottom outside positions and
                ' the two bottom corners fall through; any other position jumps to XXX and
                ' reserves nothing. OBLC and OBRC also appear in the left and right lists, so a
                ' corner legend takes room on two sides.
                Select Case .Legend.Position
                    Case eLGLOC.BTML, eLGLOC.BTMC, eLGLOC.BTMR
                    Case eLGLOC.OBLC
                    Case eLGLOC.OBRC
                    Case Else
                        GoTo XXX
                End Select
                .Meta.AxisLoc(2) += .Legend.Margin(2)
                .Legend.Top = .Meta.AxisLoc(2)

                .Meta.AxisLoc(2) += .Legend.Height + .Legend.Margin(3)
            End If
XXX:
            ' FORMAT THE LABEL
            AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(2), .Meta.AxisLabelLoc(2), gr, .Axis(2).Label)

            ' SPACE FOR THE REFERENCE LINE AXIS LABEL IF VALID
            With .Axis(2)
                If .Ref.Active Then
                    If .Ref.Label.Rotation(.Ref.Label.LayType) = eRT.Norm Then
                        plot.Meta.AxisLoc(2) += .Ref.LabHeight
                    Else
                        Angle = 90 - Math.Abs(.Ref.Label.Rotation(.Ref.Label.LayType))
                        ' Vertical room for a tilted label is the width times cos(90 - |rotation|)
                        ' plus half the height times sin(90 - |rotation|). For rotation 30, width
                        ' 40 and height 10: Angle is 60, so 40 × 0.5 + 5 × 0.866 ≈ 24.3.
                        plot.Meta.AxisLoc(2) += .Ref.LabWidth * GeometryUtil.CosDegrees(Angle) + .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(Angle)
                    End If
                    plot.Meta.AxisLoc(2) += .Ref.Label.MarginAbove(.Ref.Label.LayType) + .Ref.Label.MarginBelow(.Ref.Label.LayType)
                End If
            End With

            ' SPACE FOR THE BOTTOM AXIS
            MajorTick = GeometryUtil.GetTic(.Axis(2).TickMajor)
            MinorTick = GeometryUtil.GetTic(.Axis(2).TickMinor)
            ' Set to zero on every pass before Larger is given it.
            .Axis(2).DataTickLength = 0
            .Meta.AxisLoc(2) += MathHelper.Larger(MajorTick, MinorTick, .Axis(2).DataTickLength)

            ' ALLOW FOR AXIS LINE THICKNESS
            If .Axis(2).Line.Active Then
                ' Only half the line width is reserved here, since the position marks the line's
                ' centre.
                .Meta.AxisLoc(2) += .Axis(2).Line.Group(eLDL.Def).Style.Width / 2
            End If
            ' The axis line's centre. Everything outside it, plus half its width, lies below this
            ' point, and the extension added next lies between the line and the data area.
            .Meta.AxisLineLoc(2) = .Meta.AxisLoc(2)

            ' SPACE FOR EXTENSION
            .Meta.AxisLoc(2) += .Meta.iExtend(3)

            ' SPACE FOR THE LEGEND LABELS AND THE TITLES FROM BOTTOM
            LayType = .Legend.Label.LayType
            ' LegendTop sits past the extended bottom axis by the legend label margins plus a
            ' spacing taken from the legend font size.
            .Meta.LegendTop = .Meta.AxisLoc(2) + .Legend.Label.MarginAbove(LayType) + .Legend.Label.MarginBelow(LayType)
            .Meta.LegendTop += ChartAxisHelpers.ComputeLabelSpacing(.Legend.Label.Font.Size)

            ' *********** TOP

            ' The top is the same place as the top of the title above the top axis
            .Meta.AxisLoc(3) = .Meta.AxisLoc(2) + .PD.DataHeight

            ' Put a margin on the top of the top axis allowing for the outside tics.
            TopLoc = .Meta.AxisLoc(3)
            ' From here the top is stacked outward from the data area, so the order mirrors the
            ' bottom: extension, axis line, ticks, reference label, axis label, legend, titles.
            ' Reordering changes which pieces fall between the data area and AxisLineLoc(3).
            TopLoc += .Meta.iExtend(2)
            ' Recorded before the half line width is added, so the outer half of the line lies
            ' beyond this point. This matches the bottom, where AxisLineLoc(2) is taken after the
            ' half width is added from outside.
            .Meta.AxisLineLoc(3) = TopLoc

            ' ALLOW FOR AXIS LINE THICKNESS
            If .Axis(3).Line.Active Then
                ' TopLoc and RightLoc are Integer, so fractional half widths and tilted extents
                ' are rounded when added.
                TopLoc += .Axis(3).Line.Group(eLDL.Def).Style.Width / 2
            End If

            ' SPACE FOR MAJOR AND MINOR TICS
            MajorTick = GeometryUtil.GetTic(.Axis(3).TickMajor)
            MinorTick = GeometryUtil.GetTic(.Axis(3).TickMinor)
            .Axis(3).DataTickLength = 0
            TopLoc += MathHelper.Larger(MajorTick, MinorTick, .Axis(3).DataTickLength)

            ' SPACE FOR THE REFERENCE LINE AXIS LABEL IF VALID
            With .Axis(3)
                If .Ref.Active Then
                    If .Ref.Label.Rotation(.Ref.Label.LayType) = eRT.Norm Then
                        TopLoc += .Ref.LabHeight
                    Else
                        Angle = 90 - Math.Abs(.Ref.Label.Rotation(.Ref.Label.LayType))
                        TopLoc += .Ref.LabWidth * GeometryUtil.CosDegrees(Angle) + .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(Angle)
                    End If
                    TopLoc += .Ref.Label.MarginAbove(.Ref.Label.LayType) + .Ref.Label.MarginBelow(.Ref.Label.LayType)
                End If
            End With

            ' FORMAT THE AXIS LABEL
            AxisRangeCalculator.ReserveLabelSpace(TopLoc, .Meta.AxisLabelLoc(3), gr, .Axis(3).Label)

            ' Finish drawing the legend when it is located at the top

            If .Legend.ShowLegend <> eLGON.Off And .Legend.Inside = eLGINS.Out Then
                Select Case .Legend.Position
                    Case eLGLOC.TPL, eLGLOC.TPC, eLGLOC.TPR
                    Case eLGLOC.OTLC
                    Case eLGLOC.OTRC
                    Case Else
                        GoTo XX
                End Select
                TopLoc += .Legend.Margin(2)
                .Legend.Top = TopLoc
                TopLoc += .Legend.Height + .Legend.Margin(3)
            End If
XX:
            AxisRangeCalculator.ReserveLabelSpace(TopLoc, .Meta.Title1(3), gr, .Labs.Title1(3))
            AxisRangeCalculator.ReserveLabelSpace(TopLoc, .Meta.Title2(3), gr, .Labs.Title2(3))

            ' SAVE THE TOP OF THE PLOT AND THE TOTAL HEIGHT
            .Meta.iPlot(3) = TopLoc
            ' Bottom holds the full height: the final top position plus the top page margin.
            .Meta.Bottom = TopLoc + .PD.Margin(3)

            ' *********** LEFT

            ' The left is the right of the Y labels.
            .Meta.AxisLoc(0) = .PD.Margin(0)
            .Meta.iPlot(0) = .Meta.AxisLoc(0)

            ' Finish drawing the titles sharing the left
            AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(0), .Meta.Title1(0), gr, .Labs.Title1(0))
            AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(0), .Meta.Title2(0), gr, .Labs.Title2(0))

            ' Finish drawing the legend when it is located at the left

            If .Legend.ShowLegend <> eLGON.Off And .Legend.Inside = eLGINS.Out Then
                Select Case .Legend.Position
                    Case eLGLOC.ITLL, eLGLOC.ILC, eLGLOC.IBLL
                    Case eLGLOC.OBLC
                    Case eLGLOC.OTLC
                    Case Else
                        GoTo YY
                End Select
                ' Margin(0) precedes the legend and Margin(1) follows it before the axis label.
                .Meta.AxisLoc(0) += .Legend.Margin(0)
                .Legend.Left = .Meta.AxisLoc(0)
                .Meta.AxisLoc(0) += .Legend.Width + .Legend.Margin(1)
            End If
YY:
            ' SPACE FOR THE LEFT LABEL
            If Len(.Axis(0).Label.Text) > 0 And .Axis(0).Label.Active Then
                LayType = .Axis(0).Label.LayType

                ' ROTATED LABEL IS INDEPENDENT OF UNIT SIZE
                If .Axis(0).Label.Rotation(LayType) = eRT.CCW270 Then
                    AxisGeometry.LabelRotExtent(.Axis(0).Label, LeftLabWidth, LeftLabHeight, gr)

                    ' SET LOCATION OF BOTTOM OF LABEL
                    .Meta.AxisLoc(0) += .Axis(0).Label.MarginAbove(LayType)
                    .Meta.AxisLabelLoc(0) = .Meta.AxisLoc(0)

                    ' SPACE FOR MARGIN BELOW
                    .Meta.AxisLoc(0) += LeftLabWidth + .Axis(0).Label.MarginBelow(LayType)
                Else
                    AxisRangeCalculator.ReserveLabelSpace(.Meta.AxisLoc(0), .Meta.AxisLabelLoc(0), gr, .Axis(0).Label)
                End If
            End If

            ' SPACE FOR THE LEFT AXIS REFERENCE LINE LABEL IF VALID
            With .Axis(0)
                If .Ref.Active Then
                    LayType = .Ref.Label.LayType
                    ' A label turned a full ±90 needs its height, not its width, as horizontal
                    ' room.
                    If .Ref.Label.Rotation(LayType) = 90 Then
                        plot.Meta.AxisLoc(0) += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = -90 Then
                        plot.Meta.AxisLoc(0) += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = eRT.Norm Then
                        plot.Meta.AxisLoc(0) += .Ref.LabWidth
                    Else
                        Angle = Math.Abs(.Ref.Label.Rotation(LayType))
                        ' On the left, |rotation| is used directly. For rotation 45, width 40 and
                        ' height 10: 40 × 0.707 + 5 × 0.707 ≈ 31.8.
                        plot.Meta.AxisLoc(0) += .Ref.LabWidth * GeometryUtil.CosDegrees(Angle) + .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(Angle)
                    End If
                    plot.Meta.AxisLoc(0) += .Ref.Label.MarginAbove(LayType) + .Ref.Label.MarginBelow(LayType)
                End If
            End With

            ' SPACE FOR THE LEFT AXIS
            MajorTick = GeometryUtil.GetTic(.Axis(0).TickMajor)
            MinorTick = GeometryUtil.GetTic(.Axis(0).TickMinor)
            .Axis(0).DataTickLength = 0
            .Meta.AxisLoc(0) += MathHelper.Larger(MajorTick, MinorTick, .Axis(0).DataTickLength)

            ' ALLOW FOR AXIS LINE THICKNESS
            If .Axis(0).Line.Active Then
                .Meta.AxisLoc(0) += .Axis(0).Line.Group(eLDL.Def).Style.Width / 2
            End If
            .Meta.AxisLineLoc(0) = .Meta.AxisLoc(0)

            ' SPACE FOR EXTENSION
            .Meta.AxisLoc(0) += .Meta.iExtend(0)

            ' ****************************************************************************
            ' *********** RIGHT

            ' The right is the same place as the right of the left axis.
            .Meta.AxisLoc(1) = .Meta.AxisLoc(0) + .PD.DataWidth

            ' Put a margin on the left of the right axis allowing for
            ' the outside tics.
            RightLoc = .Meta.AxisLoc(1)
            RightLoc += .Meta.iExtend(1)
            ' As on the top, the line position is recorded after the extension and before ticks
            ' and line width.
            .Meta.AxisLineLoc(1) = RightLoc

            ' SPACE FOR MAJOR AND MINOR TICS FOR THE RIGHT AXIS
            MajorTick = GeometryUtil.GetTic(.Axis(1).TickMajor)
            MinorTick = GeometryUtil.GetTic(.Axis(1).TickMinor)
            .Axis(1).DataTickLength = 0
            RightLoc += MathHelper.Larger(MajorTick, MinorTick, .Axis(1).DataTickLength)

            ' ALLOW FOR AXIS LINE THICKNESS
            If .Axis(1).Line.Active Then
                RightLoc += .Axis(1).Line.Group(eLDL.Def).Style.Width / 2
            End If

            ' SPACE FOR THE REFERENCE LINE AXIS LABEL IF VALID
            With .Axis(1)
                If .Ref.Active Then
                    LayType = .Ref.Label.LayType
                    If .Ref.Label.Rotation(LayType) = 90 Then
                        RightLoc += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = -90 Then
                        RightLoc += .Ref.LabHeight
                    ElseIf .Ref.Label.Rotation(LayType) = eRT.Norm Then
                        RightLoc += .Ref.LabWidth
                    Else
                        Angle = Math.Abs(.Ref.Label.Rotation(LayType))
                        RightLoc += .Ref.LabWidth * GeometryUtil.CosDegrees(Angle) + .Ref.LabHeight / 2 * GeometryUtil.SinDegrees(Angle)
                    End If
                    RightLoc += .Ref.Label.MarginAbove(LayType) + .Ref.Label.MarginBelow(LayType)
                End If
            End With

            ' SPACE FOR LABEL IF IT'S USED AND IF IT'S VERTICAL
            If Len(.Axis(1).Label.Text) > 0 And .Axis(1).Label.Active Then
                LayType = .Axis(1).Label.LayType

                ' ROTATED LABEL IS INDEPENDENT OF UNIT SIZE
                If .Axis(1).Label.Rotation(LayType) = eRT.CCW270 Then
                    AxisGeometry.LabelRotExtent(.Axis(1).Label, RightLabWidth, RightLabHeight, gr)

                    ' SET LOCATION OF BOTTOM OF LABEL
                    RightLoc += .Axis(1).Label.MarginAbove(LayType)
                    .Meta.AxisLabelLoc(1) = RightLoc
                    RightLoc += RightLabWidth + .Axis(1).Label.MarginBelow(LayType)
                Else
                    AxisRangeCalculator.ReserveLabelSpace(RightLoc, .Meta.AxisLabelLoc(1), gr, .Axis(1).Label)
                End If
            End If

            ' SPACE FOR LINE VALUE LABELS ON THE RIGHT
            If .LineValLabs.Active And (.LineValLabs.MaxTextWidth > 0) Then
                RightLoc += .LineValLabs.RefVals(0).RefValTxt.MarginAbove(.LineValLabs.RefVals(0).RefValTxt.LayType)
                .LineValLabs.LabelsLoc = RightLoc
                RightLoc += .LineValLabs.MaxTextWidth
                RightLoc += .LineValLabs.RefVals(0).RefValTxt.MarginBelow(.LineValLabs.RefVals(0).RefValTxt.LayType)
            End If

            ' Finish drawing the legend when it is located at the right

            If .Legend.ShowLegend <> eLGON.Off And .Legend.Inside = eLGINS.Out Then
                Select Case .Legend.Position
                    Case eLGLOC.ITRR, eLGLOC.IRC, eLGLOC.IBRR
                    Case eLGLOC.OBRC
                    Case eLGLOC.OTRC
                    Case Else
                        GoTo ZZ
                End Select
                RightLoc += .Legend.Margin(0)
                .Legend.Left = RightLoc
                RightLoc += .Legend.Width + .Legend.Margin(1)
            End If
ZZ:
            AxisRangeCalculator.ReserveLabelSpace(RightLoc, .Meta.Title1(1), gr, .Labs.Title1(1))
            AxisRangeCalculator.ReserveLabelSpace(RightLoc, .Meta.Title2(1), gr, .Labs.Title2(1))

            ' OTRL is absent from every outside list above, so it reserves no margin and is
            ' centred over the data area in both directions. When the legend is larger than the
            ' span, it is pinned to AxisLoc(2) or AxisLoc(0). For example, a span of 300 and a
            ' height of 100 give Top = AxisLoc(2) + 100.
            If .Legend.ShowLegend <> eLGON.Off Then
                If .Legend.Position = eLGLOC.OTRL Then
                    Span = Math.Abs(.Meta.AxisLoc(3) - .Meta.AxisLoc(2))
                    If Span > .Legend.Height Then
                        .Legend.Top = .Meta.AxisLoc(2) + (Span - .Legend.Height) / 2
                    Else
                        .Legend.Top = .Meta.AxisLoc(2)
                    End If

                    Span = Math.Abs(.Meta.AxisLoc(0) - .Meta.AxisLoc(1))
                    If Span > .Legend.Width Then
                        .Legend.Left = .Meta.AxisLoc(0) + (Span - .Legend.Width) / 2
                    Else
                        .Legend.Left = .Meta.AxisLoc(0)
                    End If
                End If
            End If

            ' PLACE THE LEGEND INSIDE THE AXES WHEN IT'S AN INSIDE LEGEND.
            If .Legend.ShowLegend <> eLGON.Off Then
                ' Inside legends get only the coordinate facing their axis here. The coordinate
                ' along the axis is set by the alignment step below.
                If .Legend.Inside = eLGINS.Inside Then
                    Select Case .Legend.Position
                        Case eLGLOC.ITRR, eLGLOC.IRC, eLGLOC.IBRR
                            ' INSIDE RIGHT
                            .Legend.Left = .Meta.AxisLoc(1) - .Legend.Width - .Legend.Margin(1)
                        Case eLGLOC.BTML, eLGLOC.BTMC, eLGLOC.BTMR
                            ' INSIDE BOTTOM
                            .Legend.Top = .Meta.AxisLoc(2) + .Legend.Margin(2)
                        Case eLGLOC.ITLL, eLGLOC.ILC, eLGLOC.IBLL
                            ' INSIDE LEFT
                            .Legend.Left = .Meta.AxisLoc(0) + .Legend.Margin(0)
                        Case eLGLOC.TPL, eLGLOC.TPC, eLGLOC.TPR
                            ' INSIDE TOP
                            .Legend.Top = .Meta.AxisLoc(3) - .Legend.Height - .Legend.Margin(3)
                    End Select
                End If

                ' ALIGN THE LEGEND ALONG ITS SIDE
                Select Case .Legend.Position
                    Case eLGLOC.ITLL, eLGLOC.ITRR
                        ' Aligned with the start of the vertical axis lines
                        If .Legend.Inside = eLGINS.Out Then
                            .Legend.Top = .Meta.AxisLoc(2)
                        Else
                            ' INSIDE LEFT OR RIGHT
                            .Legend.Top = .Meta.AxisLoc(2) + .Legend.Margin(2)
                        End If
                    Case eLGLOC.ILC
                        ' When it is centered along the left.
                        Span = Math.Abs(.Meta.AxisLoc(3) - .Meta.AxisLoc(2))
                        If Span > .Legend.Height Then
                            .Legend.Top = .Meta.AxisLoc(2) + (Span - .Legend.Height) / 2
                        Else
                            .Legend.Top = .Meta.AxisLoc(2)
                        End If
                    Case eLGLOC.IRC
                        ' When it is centered along the right.
                        Span = Math.Abs(.Meta.AxisLoc(3) - .Meta.AxisLoc(2))
                        If Span > .Legend.Height Then
                            .Legend.Top = .Meta.AxisLoc(2) + (Span - .Legend.Height) / 2
                        Else
                            .Legend.Top = .Meta.AxisLoc(2)
                        End If
                    Case eLGLOC.IBLL, eLGLOC.IBRR
                        ' Aligned with the end of the vertical axis lines
                        If .Legend.Inside = eLGINS.Out Then
                            Span = Math.Abs(.Meta.AxisLoc(3) - .Meta.AxisLoc(2))
                            If Span > .Legend.Height Then
                                ' AxisLoc(2) + Span - Height equals AxisLoc(3) - Height, so the
                                ' legend ends flush with AxisLoc(3).
                                .Legend.Top = .Meta.AxisLoc(2) + (Span - .Legend.Height)
                            Else
                                .Legend.Top = .Meta.AxisLoc(2)
                            End If
                        Else
                            ' INSIDE LEFT OR RIGHT
                            .Legend.Top = .Meta.AxisLoc(3) - .Legend.Height - .Legend.Margin(3)
                        End If
                    Case eLGLOC.BTML, eLGLOC.TPL
                        ' Aligned with the start of the horizontal axis lines
                        If .Legend.Inside = eLGINS.Out Then
                            .Legend.Left = .Meta.AxisLoc(0)
                        Else
                            ' INSIDE BOTTOM OR TOP
                            .Legend.Left = .Meta.AxisLoc(0) + .Legend.Margin(0)
                        End If
                    Case eLGLOC.BTMC, eLGLOC.TPC
                        ' When it is centered along the bottom or top
                        Span = Math.Abs(.Meta.AxisLoc(0) - .Meta.AxisLoc(1))
                        If Span > .Legend.Width Then
                            .Legend.Left = .Meta.AxisLoc(0) + (Span - .Legend.Width) / 2
                        Else
                            .Legend.Left = .Meta.AxisLoc(0)
                        End If
                    Case eLGLOC.BTMR, eLGLOC.TPR
                        ' Aligned with the end of the horizontal axis lines
                        If .Legend.Inside = eLGINS.Out Then
                            Span = Math.Abs(.Meta.AxisLoc(0) - .Meta.AxisLoc(1))
                            If Span > .Legend.Width Then
                                .Legend.Left = .Meta.AxisLoc(0) + (Span - .Legend.Width)
                            Else
                                .Legend.Left = .Meta.AxisLoc(0)
                            End If
                        Else
                            ' INSIDE BOTTOM OR TOP
                            .Legend.Left = .Meta.AxisLoc(1) - .Legend.Margin(1) - .Legend.Width
                        End If
                End Select

                ' Shift the location for extents on the axes.
                If .Legend.Inside = eLGINS.Inside Then
                    ' Inside legends were placed from AxisLoc, which lies past the axis line by
                    ' the extension. Each shift here takes the extension back off, so the legend
                    ' is measured from AxisLineLoc instead. For example, BTMC ends at AxisLoc(2) -
                    ' iExtend(3), which equals AxisLineLoc(2).
                    Select Case .Legend.Position
                        Case eLGLOC.BTMC
                            .Legend.Top -= .Meta.iExtend(3)
                        Case eLGLOC.TPC
                            .Legend.Top += .Meta.iExtend(2)
                        Case eLGLOC.IRC
                            .Legend.Left += .Meta.iExtend(1)
                        Case eLGLOC.ILC
                            .Legend.Left -= .Meta.iExtend(0)
                        Case eLGLOC.BTML
                            .Legend.Left -= .Meta.iExtend(0)
                            .Legend.Top -= .Meta.iExtend(3)
                        Case eLGLOC.BTMR
                            .Legend.Top -= .Meta.iExtend(3)
                            .Legend.Left += .Meta.iExtend(1)
                        Case eLGLOC.TPL
                            .Legend.Left -= .Meta.iExtend(0)
                            .Legend.Top += .Meta.iExtend(2)
                        Case eLGLOC.TPR
                            .Legend.Top += .Meta.iExtend(2)
                            .Legend.Left += .Meta.iExtend(1)
                        ' ITLL, IBLL and ITRR are listed only so they stay where the alignment
                        ' step put them.
                        Case eLGLOC.ITLL, eLGLOC.IBLL, eLGLOC.ITRR
                    End Select
                End If

                ' Don't neglect to shift the legend extents.
                If .Legend.Inside = eLGINS.Out Then
                    ' Outside legends aligned to an axis end are moved by the extension, so their
                    ' edges meet the axis line rather than the extended data edge. Centred outside
                    ' legends are not moved.
                    Select Case .Legend.Position
                        Case eLGLOC.BTML, eLGLOC.TPL
                            .Legend.Left -= .Meta.iExtend(0)
                        Case eLGLOC.BTMR, eLGLOC.TPR
                            .Legend.Left += .Meta.iExtend(1)
                        Case eLGLOC.ITLL, eLGLOC.ITRR
                            ' Top moves from AxisLoc(2) back to AxisLineLoc(2).
                            .Legend.Top -= .Meta.iExtend(3)
                        Case eLGLOC.IBLL, eLGLOC.IBRR
                            ' The far end moves from AxisLoc(3) out to AxisLineLoc(3).
                            .Legend.Top += .Meta.iExtend(2)
                    End Select
                End If
            End If

            ' CENTER LABEL ON THE LEFT AXIS
            LayType = .Axis(0).Label.LayType
            ' Recomputed here because AxisLoc(3) is only final now. HortAlign picks where along
            ' the axis the rotated label sits: TopL at AxisLoc(2), Mid at the midpoint, Far at
            ' AxisLoc(3), each less half the rotated height. With AxisLoc(2) = 50, AxisLoc(3) =
            ' 350 and height 80, Mid gives 200 - 40 = 160.
            If .Axis(0).Label.Rotation(LayType) = eRT.CCW270 Then
                AxisGeometry.LabelRotExtent(.Axis(0).Label, LeftCtrWidth, LeftCtrHeight, gr)

                ' The unit size was computed during the DrawLabels routine.
                ' So, we need to calculate a new location.
                Select Case .Axis(0).Label.HortAlign(LayType)
                    Case eALN.TopL
                        .Axis(0).Label.VertPosition(LayType) = .Meta.AxisLoc(2) - LeftCtrHeight / 2
                    Case eALN.Mid
                        .Axis(0).Label.VertPosition(LayType) = (.Meta.AxisLoc(2) + .Meta.AxisLoc(3)) / 2 - LeftCtrHeight / 2
                    Case eALN.Far
                        .Axis(0).Label.VertPosition(LayType) = .Meta.AxisLoc(3) - LeftCtrHeight / 2
                End Select
            End If

            ' CENTER LABEL ON THE RIGHT AXIS
            LayType = .Axis(1).Label.LayType
            If .Axis(1).Label.Rotation(LayType) = eRT.CCW270 Then
                AxisGeometry.LabelRotExtent(.Axis(1).Label, RightCtrWidth, RightCtrHeight, gr)

                ' Just like for the left label, except the unit size was computed
                ' during the DrawLabels routine. So, we need to calculate a new location.
                Select Case .Axis(1).Label.HortAlign(LayType)
                    Case eALN.TopL
                        .Axis(1).Label.VertPosition(LayType) = .Meta.AxisLoc(2) - RightCtrHeight / 2
                    Case eALN.Mid
                        .Axis(1).Label.VertPosition(LayType) = (.Meta.AxisLoc(2) + .Meta.AxisLoc(3)) / 2 - RightCtrHeight / 2
                    Case eALN.Far
                        .Axis(1).Label.VertPosition(LayType) = .Meta.AxisLoc(3) - RightCtrHeight / 2
                End Select
            End If

            ' GET THE TOTALS.
            .Meta.RightEdge = RightLoc + .PD.Margin(1)
            ' iPlot(1) is the right limit without the page margin, while RightEdge includes it.
            .Meta.iPlot(1) = RightLoc

            ' Applied after every placement branch, inside and outside alike, so the shifts always
            ' act on the final position. ShiftV is subtracted and ShiftH is added.
            .Legend.Top -= .Legend.ShiftV
            .Legend.Left += .Legend.ShiftH

            ' Computed last because each call needs the line positions of both opposing axes. The
            ' left and right axes use the X scale's intercept and slope, and the bottom and top
            ' axes use the Y scale's.
            .Meta.AxisExactLoc(0) = AxisGeometry.AxisLineLoc(.Axis(0).CrossesAxis, .Axis(0).ScaleOpposite, .Axis(0).LogBaseIdOpposite, .Meta.AxisLineLoc(0), .Meta.AxisLineLoc(1), .Meta.Intercept(.Meta.iX), .Meta.Slope(.Meta.iX))
            .Meta.AxisExactLoc(1) = AxisGeometry.AxisLineLoc(.Axis(1).CrossesAxis, .Axis(1).ScaleOpposite, .Axis(1).LogBaseIdOpposite, .Meta.AxisLineLoc(1), .Meta.AxisLineLoc(0), .Meta.Intercept(.Meta.iX), .Meta.Slope(.Meta.iX))
            .Meta.AxisExactLoc(2) = AxisGeometry.AxisLineLoc(.Axis(2).CrossesAxis, .Axis(2).ScaleOpposite, .Axis(2).LogBaseIdOpposite, .Meta.AxisLineLoc(2), .Meta.AxisLineLoc(3), .Meta.Intercept(.Meta.iY), .Meta.Slope(.Meta.iY))
            .Meta.AxisExactLoc(3) = AxisGeometry.AxisLineLoc(.Axis(3).CrossesAxis, .Axis(3).ScaleOpposite, .Axis(3).LogBaseIdOpposite, .Meta.AxisLineLoc(3), .Meta.AxisLineLoc(2), .Meta.Intercept(.Meta.iY), .Meta.Slope(.Meta.iY))

        End With
    End Sub

End Module

End Namespace
