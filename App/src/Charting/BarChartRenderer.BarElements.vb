' Lays out and draws the bars, dots, borders, value labels and connecting lines of a grouped bar
' chart onto a Graphics surface. LoadBarData copies counts, axis ranges and axis-transformed
' values into BarS.BarS, and DrawBarElements and DrawBarSymbols read those fields to map values to
' pixels. DrawBarElements picks one element kind through DrawWhat and rebuilds the whole layout on
' each call. That layout has group slots along one axis, subgroup positions inside each slot, and
' side-by-side, overlapping or positive/negative stacked bars along the other. Bar end positions
' are kept in a local array that only the connect-line pass of the same call reads. DrawBarSymbols
' places one symbol per data point at the centre of its group.
Namespace Charting

    Partial Module BarChartRenderer

        ''' <summary>
        ''' Draws one kind of bar element per call, chosen by DrawWhat: 12 fills bars or draws dot
        ''' symbols, 13 draws bar borders or dot stems, 14 writes value labels, and 10 draws lines
        ''' joining bar ends. Every call recomputes the full layout, so each pass can run alone.
        ''' Connect0Array is filled in the same call before the pass-10 lines read it. Bars whose
        ''' value is the -1.7E+308 marker get no geometry and draw nothing.
        ''' </summary>
        Private Sub DrawBarElements(ByVal DrawWhat As Integer, ByVal BarS As BarChartStructure, ByRef g As Graphics)

            Dim i As Integer, j As Integer, k As Integer, m As Integer
            Dim TotalBarRange As Integer, IndBarWidth As Integer
            Dim IndBarGap As Integer
            Dim BarBase As Integer
            Dim NN As Double, YV As Double, XRange As Double, YRange As Double
            Dim LoSubTotalY As Double, PrevSubTotalY As Double, LoSubTotalNY As Double, PrevSubTotalNY As Double
            Dim BaseAdd As Double, XScaleFact As Double, YScaleFact As Double
            Dim BarLoc As Integer, XDistLoc As Integer, BarSt As Integer, BarEd As Integer
            Dim MidBarLoc As Integer, BarLabelLoc As Integer
            Dim GrpNum As Integer, SubGrpNum As Integer
            Dim UseSubG1 As Integer, UseSubG2 As Integer, UseSubG11 As Integer
            Dim PlotY As Integer, PrevPlotY As Integer, PlotYN As Integer, PrevPlotYN As Integer, PlotYBase As Integer
            Dim XMaxLoc As Integer, XEndLoc As Integer
            Dim LineY1 As Double, LineY2 As Integer, LineY3 As Double
            Dim UseColor As Integer
            Dim XPtr As Single, YPtr As Single
            Dim YmaxValue As Double, YMinValue As Double
            Dim Block1 As Boolean, Block2 As Boolean
            Dim BarLoc1Array() As Double
            Dim Connect0Array(,) As ChartStructures.Connect0Structure
            Dim SortList() As Integer
            Dim SortArray2() As Double
            Dim tmpArray() As Integer
            Dim PlotArray() As Point
            Dim CoordinatesType As ChartStructures.XYMinMaxType
            Dim CoordinatesType2 As ChartStructures.XYMinMaxType

            ' Nothing is drawn without data points; further down NumGrp1s and NumGrp2s serve as
            ' loop bounds and divisors.
            If (BarS.PD.N < 1) Then
                Exit Sub
            End If

            'Set constants used for determining how many bars each label encompasses.
            XRange = Math.Abs(BarS.BarS.XMax - BarS.BarS.XMin)
            ' A zero-width group axis range counts as one unit, so the scale factors below stay
            ' finite.
            If (XRange = 0) Then XRange = 1
            NN = BarS.BD.NumGrp1s
            If (NN = 0) Then NN = 1
            ' XScaleFact is groups per group-axis unit. With 4 groups over a range of 4 it is 1,
            ' so each group gets an equal share of the pixel span between AxisLoc(LoNum) and
            ' AxisLoc(HiNum).
            XScaleFact = NN / XRange
            If ((BarS.BD.NumGrp1s > 0)) Then
                ' TotalBarRange is the pixel width of one group's slot after GapGroup percent is
                ' removed: a 400-pixel span, GapGroup 20, 4 groups and XScaleFact 1 give 400*0.8/4
                ' = 80.
                TotalBarRange = CInt(Math.Abs((BarS.Meta.AxisLoc(BarS.Meta.LoNum) - BarS.Meta.AxisLoc(BarS.Meta.HiNum))) * (1 - BarS.GapGroup / 100) / BarS.BD.NumGrp1s * XScaleFact)
            Else
                ' With no groups, the whole reduced span forms a single slot.
                TotalBarRange = CInt(Math.Abs((BarS.Meta.AxisLoc(BarS.Meta.LoNum) - BarS.Meta.AxisLoc(BarS.Meta.HiNum))) * (1 - BarS.GapGroup / 100) * XScaleFact)
            End If
            ' The slot is kept at least one pixel wide.
            If (TotalBarRange < 1) Then
                TotalBarRange = 1
            End If

            ''Draw Subgroup bars
            YRange = Math.Abs(BarS.BarS.YMax - BarS.BarS.YMin)
            If (YRange <= 0) Then
                YRange = 1
            End If
            ' YScaleFact converts one value unit into pixels along the bar length; a 400-pixel
            ' span over a YRange of 100 gives 4.
            YScaleFact = Math.Abs(BarS.Meta.AxisLoc(BarS.Meta.HiGrp) - BarS.Meta.AxisLoc(BarS.Meta.LoGrp)) / YRange

            ' BaseAdd is pixels per group-axis unit and moves each group's centre away from the
            ' axis start.
            BaseAdd = Math.Abs(BarS.Meta.AxisLoc(BarS.Meta.HiNum) - BarS.Meta.AxisLoc(BarS.Meta.LoNum)) / XRange

            'Draw bars
            'Store midpoint of group on axis
            ReDim BarLoc1Array(BarS.BD.NumGrp1s)
            ' BarLoc1Array is 1-based like the group numbers. Each entry is the group's reference
            ' value measured from the axis minimum, so a group at RefValue 1 with Minimum 0.5 sits
            ' 0.5 units in.
            For GrpNum = 1 To BarS.BD.NumGrp1s
                BarLoc1Array(GrpNum) = BarS.Axis(BarS.Meta.LoGrp).Ref.RefValue(GrpNum) - BarS.Axis(BarS.Meta.HiGrp).Ref.Minimum
            Next
            ' Connect0Array is 0-based with one cell per group and subgroup. Cells stay unloaded
            ' for missing values, and only the connect-line pass at the end reads them.
            ReDim Connect0Array(BarS.BD.NumGrp1s - 1, BarS.BD.NumGrp2s - 1)

            ' BarBase flips every pixel offset along the value direction, and the stepping
            ' direction of subgroups, when the chart is rotated, so one set of formulas serves
            ' both orientations.
            If (BarS.Meta.Rotated) Then
                BarBase = -1
            Else
                BarBase = 1
            End If

            ' Each group is laid out on its own: its slot, its subgroup order and its running
            ' stack totals are all set up inside this loop.
            For GrpNum = 1 To BarS.BD.NumGrp1s
                'Set Group coordinate using variable GrpNum
                If (BarS.Meta.Rotated) Then
                    ' XDistLoc is the lower-pixel edge of the group's slot, the group centre minus
                    ' half the slot width. In rotated charts the group offset runs the other way
                    ' along the axis.
                    XDistLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoNum) - BarLoc1Array(GrpNum) * BaseAdd - TotalBarRange / 2)
                Else
                    XDistLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoNum) + BarLoc1Array(GrpNum) * BaseAdd - TotalBarRange / 2)
                End If
                ' MidBarLoc starts as the slot centre and is replaced by each bar's own centre
                ' once its edges are known.
                MidBarLoc = CInt(XDistLoc + TotalBarRange / 2)
                'Set Subgroup coordinate using variable SubGrpNum
                If (BarS.BarS.Stack = 0) Then
                    IndBarWidth = CInt(TotalBarRange / BarS.BD.NumGrp2s)
                Else
                    IndBarWidth = TotalBarRange
                End If
                ' IndBarGap is the space on each side of a bar, half of GapSubgroup percent of the
                ' slot. With 96 px and 4 subgroups the slot is 24; GapSubgroup 25 gives a gap of
                ' 3, and 24 - 2*3 = 18 is passed to Larger.
                IndBarGap = CInt(IndBarWidth * BarS.GapSubgroup / 100 / 2)
                ' Larger keeps at least one pixel of width even when the gaps take up the whole
                ' slot.
                IndBarWidth = MathHelper.Larger(IndBarWidth - IndBarGap * 2, 1)
                ' Positive and negative stack totals, and the totals before the current bar,
                ' restart at zero for each group.
                LoSubTotalY = 0
                PrevSubTotalY = 0
                LoSubTotalNY = 0
                PrevSubTotalNY = 0


                ReDim SortList(BarS.BD.NumGrp2s)

                ' Stack 1 draws every subgroup from the same start on top of one another, so
                ' drawing order decides which bar stays visible. Subgroups are ordered by absolute
                ' value, with missing values counted as 0.
                If BarS.BarS.Stack = 1 Then
                    ReDim SortArray2(BarS.BD.NumGrp2s)
                    For SubGrpNum = 1 To BarS.BD.NumGrp2s
                        i = BarS.BD.iGroup(GrpNum, SubGrpNum)
                        If BarS.BarS.Y(i) <> -1.7E+308 Then
                            SortArray2(SubGrpNum) = System.Math.Abs(BarS.BarS.Y(i))
                        Else
                            SortArray2(SubGrpNum) = 0
                        End If
                    Next

                    ' SortIndices2 fills tmpArray with subgroup numbers ordered by SortArray2; the
                    ' loop below copies them into SortList in reverse.
                    Call RankUtilities.SortIndices2(BarS.BD.NumGrp2s, SortArray2, tmpArray)

                    j = 0
                    For k = BarS.BD.NumGrp2s To 1 Step -1
                        j = j + 1
                        SortList(j) = tmpArray(k)
                    Next
                Else
                    ' The other layouts draw subgroups in their natural order, which the Stack 0
                    ' position stepping and the Stack 2 first-subgroup test rely on.
                    ReDim SortList(BarS.BD.NumGrp2s)
                    For SubGrpNum = 1 To BarS.BD.NumGrp2s
                        SortList(SubGrpNum) = SubGrpNum
                    Next
                End If

                ' SortList maps drawing position m to a subgroup number.
                For m = 1 To BarS.BD.NumGrp2s
                    SubGrpNum = SortList(m)

                    ' The previous totals are taken before this bar updates them. A missing-value
                    ' marker that Stack 0 or 1 copied into LoSubTotalY is never carried into
                    ' PrevSubTotalY.
                    If (LoSubTotalY <> -1.7E+308) Then
                        PrevSubTotalY = LoSubTotalY
                    End If
                    If (LoSubTotalNY <> -1.7E+308) Then
                        PrevSubTotalNY = LoSubTotalNY
                    End If
                    ' iGroup maps the group and subgroup pair to the index into BarS.BarS.Y.
                    i = BarS.BD.iGroup(GrpNum, SubGrpNum)
                    'Draw each bar, each subgroup
                    UseSubG2 = MathHelper.WrapIndex(i, 100)
                    UseSubG11 = MathHelper.WrapIndex(GrpNum, 100)
                    UseSubG1 = MathHelper.WrapIndex(SubGrpNum, 100)
                    If (BarS.NumFactors = 1) Then UseSubG1 = UseSubG11


                    Select Case BarS.BarS.Stack
                        Case 2 ' Stacked Bar Positive and Negative
                            ' A missing value leaves XMaxLoc and the totals unchanged, and the bar
                            ' is skipped further down.
                            If (BarS.BarS.Y(i) <> -1.7E+308) Then
                                If (BarS.Meta.Rotated) Then
                                    ' Stacked segments share one position: the slot's lower edge
                                    ' plus the gap, or in rotated charts the upper edge less the
                                    ' gap, because bar widths then run in the negative direction.
                                    XMaxLoc = XDistLoc - IndBarGap + TotalBarRange
                                Else
                                    XMaxLoc = XDistLoc + IndBarGap
                                End If
                                If (BarS.BarS.Y(i) >= 0) Then
                                    ' Stacked totals are summed as data values. The running total
                                    ' and this value go back through AxisValue, are added, and
                                    ' TransformValue maps the sum into plot space again, so a log axis
                                    ' stacks the real amounts. Positive and negative values keep
                                    ' separate totals. For example, with values mapped unchanged,
                                    ' 3, -2, 5 give segments 0 to 3, 0 to -2 and 3 to 8.
                                    LoSubTotalY = AxisRangeCalculator.AxisValue(LoSubTotalY, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                    LoSubTotalY = LoSubTotalY + (AxisRangeCalculator.AxisValue(BarS.BarS.Y(i), BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId))
                                    LoSubTotalY = AxisRangeCalculator.TransformValue(LoSubTotalY, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                Else
                                    LoSubTotalNY = AxisRangeCalculator.AxisValue(LoSubTotalNY, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                    LoSubTotalNY = LoSubTotalNY + AxisRangeCalculator.AxisValue(BarS.BarS.Y(i), BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                    LoSubTotalNY = AxisRangeCalculator.TransformValue(LoSubTotalNY, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                End If
                            End If
                        ' Side-by-side bars step across the slot. With a slot starting at 100,
                        ' width 18 and gap 3, the bars begin at 103, 127 and 151. The step happens
                        ' even for missing values, so a missing subgroup leaves an empty place.
                        Case 0 'Unstacked Negative and Positive
                            If (SubGrpNum = (1)) Then
                                If (BarS.Meta.Rotated) Then
                                    XMaxLoc = XDistLoc - IndBarGap + TotalBarRange
                                Else
                                    XMaxLoc = XDistLoc + IndBarGap
                                End If
                            Else
                                XMaxLoc = XMaxLoc + (IndBarWidth + IndBarGap * 2) * BarBase
                            End If
                            LoSubTotalY = BarS.BarS.Y(i)
                        ' Stack 1 bars all start at the same place and take the raw value, not a
                        ' running total.
                        Case 1 'Stacked Bar Negative and Positive
                            If (BarS.Meta.Rotated) Then
                                XMaxLoc = XDistLoc - IndBarGap + TotalBarRange
                            Else
                                XMaxLoc = XDistLoc + IndBarGap
                            End If
                            LoSubTotalY = BarS.BarS.Y(i)
                    End Select
                    ' Bars carrying the missing-value marker draw nothing in any pass and record
                    ' no connect point.
                    If (BarS.BarS.Y(i) <> -1.7E+308) Then
                        ' Block1 selects the positive running total; only negative values in Stack
                        ' 2 use the separate negative totals.
                        If (BarS.BarS.Y(i) >= 0) Or (BarS.BarS.Stack <> 2) Then
                            Block1 = True
                        Else
                            Block1 = False
                        End If
                        'Create second set of X coordinates for plot
                        XEndLoc = XMaxLoc + IndBarWidth * BarBase
                        'Double check point is in bounds
                        If (Block1) Then
                            ' Block2 tells whether the bar end lies inside the value axis
                            ' reference range. It gates dot symbols and any label not placed
                            ' outside the bar.
                            Block2 = (LoSubTotalY >= BarS.Axis(BarS.Meta.LoNum).Ref.Minimum) And (LoSubTotalY <= BarS.Axis(BarS.Meta.LoNum).Ref.Maximum)
                        Else
                            Block2 = (LoSubTotalNY >= BarS.Axis(BarS.Meta.LoNum).Ref.Minimum) And (LoSubTotalNY <= BarS.Axis(BarS.Meta.LoNum).Ref.Maximum)
                        End If
                        PlotYBase = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((BarS.BarS.YMax - BarS.BarS.YMin) * YScaleFact) * BarBase)
                        If (Block1) Then
                            ' Value-to-pixel mapping used throughout: pixel = AxisLoc(LoGrp) -
                            ' (value - YMin) * YScaleFact * BarBase. With AxisLoc 500, YMin 0 and
                            ' YScaleFact 4, a total of 25 maps to 400, or to 600 when rotated.
                            PlotY = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            ' PrevPlotY is where this segment begins within a stack.
                            PrevPlotY = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((PrevSubTotalY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                        Else
                            PlotYN = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalNY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            PrevPlotYN = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((PrevSubTotalNY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                        End If
                        ' The bar centre is the midpoint of its two edges, so 103 and 121 give
                        ' 112. It becomes the connect-line point and the label position.
                        MidBarLoc = CInt((XMaxLoc + XEndLoc) / 2)
                        ' PlotYBase is the pixel the bars grow from. Up uses the HiGrp axis
                        ' position and Down the LoGrp axis position; otherwise it is the position
                        ' of value 0 after the axis transform.
                        Select Case BarS.BarFillDirection
                            Case BRAVATRO.Enums._BarFillDirection.Up
                                PlotYBase = CInt(BarS.Meta.AxisLoc(BarS.Meta.HiGrp) - ((BarS.BarS.YMin - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            Case BRAVATRO.Enums._BarFillDirection.Down
                                PlotYBase = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((BarS.BarS.YMin - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            Case Else
                                ' Value 0 is transformed and rounded to an integer before mapping.
                                ' With YMin -10, YScaleFact 4 and AxisLoc 500, the base lands at
                                ' 460.
                                PlotYBase = CInt(AxisRangeCalculator.TransformValue(0, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId))
                                PlotYBase = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((PlotYBase - BarS.BarS.YMin) * YScaleFact) * BarBase)
                        End Select

                        If BarS.BarS.Y(i) <> -1.7E+308 Then
                            ' The cell keeps the bar centre and end pixel so the pass-10 lines
                            ' join bar ends. FillGrp holds the data, group and subgroup style
                            ' indices in that order.
                            With Connect0Array(GrpNum - 1, SubGrpNum - 1)
                                .Loaded = True
                                ReDim .FillGrp(2)
                                .FillGrp(0) = UseSubG2
                                .FillGrp(1) = UseSubG11
                                .FillGrp(2) = UseSubG1
                                ReDim .Y(3)
                                .X = MidBarLoc
                                If Block1 Then
                                    .Y(3) = PlotY
                                Else
                                    .Y(3) = PlotYN
                                End If
                            End With
                        End If


                        ' LineY2 is the pixel where the bar starts, and LineY1 is the matching
                        ' value handed to DrawBarLabel.
                        Select Case BarS.BarS.Stack
                            Case 2
                                ' In Stack 2 the first subgroup starts at the first extension line
                                ' if there is one, or else at the base. Later segments start where
                                ' the previous total of the same sign ended.
                                If (SubGrpNum = (1)) Then
                                    If (BarS.NumExtensionLines > 0) Then
                                        LineY3 = AxisRangeCalculator.TransformValue(BarS.ExtensionLines(1).Value, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                        LineY2 = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LineY3 - BarS.BarS.YMin) * YScaleFact) * BarBase)
                                        LineY1 = BarS.ExtensionLines(1).Value
                                    Else
                                        LineY2 = PlotYBase
                                        LineY1 = BarS.BarS.YMin
                                    End If
                                Else
                                    If Block1 Then
                                        LineY2 = PrevPlotY
                                        LineY1 = PrevSubTotalY
                                    Else
                                        LineY2 = PrevPlotYN
                                        LineY1 = PrevSubTotalNY
                                    End If
                                End If
                            Case Else
                                ' The other layouts start at the first extension line only when
                                ' CustomExtendLine is not No; otherwise they start at PlotYBase.
                                If (BarS.NumExtensionLines > 0) Then
                                    If (BarS.CustomExtendLine <> BRAVATRO.Enums._YesNo.No) Then
                                        LineY3 = AxisRangeCalculator.TransformValue(BarS.ExtensionLines(1).Value, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
                                        LineY2 = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LineY3 - BarS.BarS.YMin) * YScaleFact) * BarBase)
                                        LineY1 = BarS.ExtensionLines(1).Value
                                    Else
                                        LineY2 = PlotYBase
                                        LineY1 = BarS.BarS.YMin
                                    End If
                                Else
                                    LineY2 = PlotYBase
                                    LineY1 = BarS.BarS.YMin
                                End If
                        End Select

                        'Draw filled bars
                        If (DrawWhat = 12) Then
                            ' BarLoc is the pixel of the bar end, taken from the positive or
                            ' negative total that Block1 selects.
                            If Block1 Then
                                BarLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            Else
                                BarLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalNY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            End If
                            ' ComputeClusterPositions narrows the bar's edges into BarSt and BarEd
                            ' and returns BarLabelLoc, using the object count, this pass's
                            ' ObjOrder entry and PercentWidth.
                            Call BoxPlotModule.ComputeClusterPositions(XMaxLoc, XEndLoc, 0, BarS.NumObjects, BarS.ObjOrder(DrawWhat), BarS.BarS.PercentWidth, 0, BarSt, BarEd, BarLabelLoc)
                            Select Case BarS.BarS.BarOrDot
                                Case BRAVATRO.Enums._BarOrDot.Bar
                                    If BarS.BarS.ShowFill <> 0 Then
                                        ' The fill spans BarSt to BarEd across the bar and LineY2
                                        ' to BarLoc along it, styled by the subgroup style index.
                                        LineRenderer.FillBar(BarS.Meta.Rotated, UseSubG1, BarS.BarS.FillGroups, BarSt, BarEd, LineY2, BarLoc, BarS.Meta, g)
                                    End If
                                Case BRAVATRO.Enums._BarOrDot.Dot
                                    If (BarS.BarS.ShowSymbol <> 0) Then
                                        ' Dots outside the reference range are not drawn.
                                        If (Block2) Then
                                            XPtr = BarLabelLoc
                                            YPtr = BarLoc
                                            Call LineRenderer.DrawSymbol(UseSubG1, BarS.BarS.SymGroups, BarS.BarS.FillGroups, XPtr, YPtr, BarS.Meta, g)
                                        End If
                                    End If
                            End Select
                        End If

                        ' Draw the values of the data points as labels, if option is chosen
                        If (DrawWhat = 14) Then
                            If (BarS.DataLabel.Active = 1) Then
                                ' Labels need Block2 unless they are placed outside the bar.
                                If (Block2) Or (BarS.DataLabelPosition = BRAVATRO.Enums._LabelPosition.Outside) Then

                                    With BarS.Axis(BarS.Meta.LoNum)
                                        ' The axis limits and the value are mapped back through
                                        ' AxisValue, so the label shows the data amount rather
                                        ' than its transformed position.
                                        YmaxValue = AxisRangeCalculator.AxisValue(BarS.BarS.YMax, .Scale, .LogBaseId)
                                        YMinValue = AxisRangeCalculator.AxisValue(BarS.BarS.YMin, .Scale, .LogBaseId)
                                        YV = AxisRangeCalculator.AxisValue(BarS.BarS.Y(i), .Scale, .LogBaseId)
                                    End With
                                    ' Decimals are either worked out from the axis range or taken
                                    ' from the custom count, and the format strings are rebuilt
                                    ' before each label.
                                    If (BarS.DataLabelFormat.DecimalsAuto) Then
                                        LineRenderer.SetAutoDecimals(YMinValue, YmaxValue, BarS.DataLabelFormat)
                                    Else
                                        BarS.DataLabelFormat.NumDecimals = BarS.DataLabelFormat.NumCustomDecimals
                                    End If
                                    BarS.DataLabelFormat.BuildFormatStrings()
                                    ' The text is the bar's own value even in stacks, while the
                                    ' label position below uses the running total.
                                    BarS.DataLabel.Text = Format(YV, BarS.DataLabelFormat.OutNumberFormatString)

                                    If (Block1) Then
                                        ' DrawBarLabel receives the bar end total, the axis
                                        ' minimum, the start value LineY1 and the bar centre to
                                        ' place the label.
                                        Call LineRenderer.DrawBarLabel(BarS.Formtype, LoSubTotalY, BarS.BarS.YMin, LineY1, BarS.Meta.Rotated, BarS.DataLabel, CType(BarS.DataLabelPosition, BRAVATRO.Enums._LabelPosition), MidBarLoc, BarS.Axis(BarS.Meta.LoVert), BarS.Axis(BarS.Meta.LoHort), g)
                                    Else
                                        Call LineRenderer.DrawBarLabel(BarS.Formtype, LoSubTotalNY, BarS.BarS.YMin, LineY1, BarS.Meta.Rotated, BarS.DataLabel, CType(BarS.DataLabelPosition, BRAVATRO.Enums._LabelPosition), MidBarLoc, BarS.Axis(BarS.Meta.LoVert), BarS.Axis(BarS.Meta.LoHort), g)
                                    End If
                                End If
                            End If
                        End If

                        'Draw border lines for bars
                        If (DrawWhat = 13) Then
                            If (Block1) Then
                                BarLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            Else
                                BarLoc = CInt(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - ((LoSubTotalNY - BarS.BarS.YMin) * YScaleFact) * BarBase)
                            End If
                            Call BoxPlotModule.ComputeClusterPositions(XMaxLoc, XEndLoc, 0, BarS.NumObjects, BarS.ObjOrder(DrawWhat), BarS.BarS.PercentWidth, 0, BarSt, BarEd, BarLabelLoc)
                            Select Case BarS.BarS.BarOrDot
                                Case BRAVATRO.Enums._BarOrDot.Bar
                                    If (BarS.BarS.ShowBorder = 0) Then
                                        ' Continue For moves on to the next subgroup and skips
                                        ' only this bar's border.
                                        Continue For
                                    End If
                                    ' UseColor is 2 when the bar end lies above its start in value
                                    ' terms and 3 when it lies below. Pixels run against values in
                                    ' unrotated charts and with them when rotated, so the
                                    ' comparison is swapped.
                                    If (BarS.Meta.Rotated) Then
                                        If (BarLoc > LineY2) Then
                                            UseColor = 2
                                        Else
                                            UseColor = 3
                                        End If
                                    Else
                                        If (BarLoc > LineY2) Then
                                            UseColor = 3
                                        Else
                                            UseColor = 2
                                        End If
                                    End If
                                    Call LineRenderer.DrawBarBorder(BarS.Meta.Rotated, UseSubG1, BarSt, BarEd, LineY2, BarLoc, UseColor, BarS.BarS.Border.Line, BarS.BarS.FillGroups, BarS.Meta, g)
                                Case BRAVATRO.Enums._BarOrDot.Dot
                                    ' Dots get a stem line at BarLabelLoc, from the start pixel
                                    ' LineY2 to the dot at BarLoc.
                                    If (BarS.BarS.ShowLine <> 0) Then
                                        Call LineRenderer.DrawPlotLine(BarS.Meta.Rotated, BarS.Meta.VertDirection, UseSubG1, BarLabelLoc, LineY2, BarLabelLoc, BarLoc, BarS.BarS.Line.Line, LineRenderer.ToFillGroups(BarS.BarS.SymGroups), BarS.Meta, g)
                                    End If
                            End Select

                        End If

                    End If
                Next
            Next
            ' Pass 10 runs after the whole layout so that every bar end is known, and it reads
            ' only Connect0Array.
            If (DrawWhat = 10) Then

                ' Within-means lines join the subgroups of one group, in subgroup order.
                If (BarS.BarS.ShowConnectWithinMeans <> 0) Then
                    For GrpNum = 1 To BarS.BD.NumGrp1s
                        ReDim PlotArray(BarS.BD.NumGrp2s - 1)
                        ' m counts loaded points starting from -1, so it ends as the last index. A
                        ' line needs at least two points, which means m > 0.
                        m = -1
                        For SubGrpNum = 1 To BarS.BD.NumGrp2s
                            If (Connect0Array(GrpNum - 1, SubGrpNum - 1).Loaded) Then
                                ' The line style comes from FillGrp(1), the group style, which
                                ' every point of one group shares.
                                UseSubG1 = Connect0Array(GrpNum - 1, SubGrpNum - 1).FillGrp(1)
                                m = m + 1
                                ' SetPoint builds the screen point from the bar centre and end
                                ' using the rotation flag. It also fills CoordinatesType, which is
                                ' passed on to DrawConnectLine.
                                Call AxisGeometry.SetPoint(PlotArray(m), BarS.Meta.Rotated, Connect0Array(GrpNum - 1, SubGrpNum - 1).X, Connect0Array(GrpNum - 1, SubGrpNum - 1).Y(3), CoordinatesType)
                            End If
                        Next
                        If (m > 0) Then
                            ' PlotArray is trimmed to the loaded points before drawing.
                            ReDim Preserve PlotArray(m)
                            ' Bars take line colours from FillGroups, and dots take them from
                            ' SymGroups.
                            If (BarS.BarS.BarOrDot = BRAVATRO.Enums._BarOrDot.Bar) Then
                                Call LineRenderer.DrawConnectLine(0, UseSubG1, BarS.BarS.ConnectWithinMeans.Line, BarS.BarS.FillGroups, m, PlotArray, CoordinatesType, BarS.Meta, g)
                            Else
                                Call LineRenderer.DrawConnectLine(0, UseSubG1, BarS.BarS.ConnectWithinMeans.Line, BarS.BarS.SymGroups, m, PlotArray, CoordinatesType, BarS.Meta, g)
                            End If
                        End If
                    Next
                End If
                ' Between-means lines join the same subgroup across groups, in group order.
                If (BarS.BarS.ShowConnectBetweenMeans <> 0) Then
                    For SubGrpNum = 1 To BarS.BD.NumGrp2s
                        ReDim PlotArray(BarS.BD.NumGrp1s - 1)
                        m = -1
                        For GrpNum = 1 To BarS.BD.NumGrp1s
                            If (Connect0Array(GrpNum - 1, SubGrpNum - 1).Loaded) Then
                                ' With one factor every such line uses style 1; otherwise each
                                ' uses the subgroup style from FillGrp(2).
                                If BarS.NumFactors = 1 Then UseSubG11 = 1 Else UseSubG11 = Connect0Array(GrpNum - 1, SubGrpNum - 1).FillGrp(2)
                                m = m + 1
                                Call AxisGeometry.SetPoint(PlotArray(m), BarS.Meta.Rotated, Connect0Array(GrpNum - 1, SubGrpNum - 1).X, Connect0Array(GrpNum - 1, SubGrpNum - 1).Y(3), CoordinatesType2)
                            End If
                        Next
                        If (m > 0) Then
                            ReDim Preserve PlotArray(m)
                            If (BarS.BarS.BarOrDot = BRAVATRO.Enums._BarOrDot.Bar) Then
                                Call LineRenderer.DrawConnectLine(0, UseSubG11, BarS.BarS.ConnectBetweenMeans.Line, BarS.BarS.FillGroups, m, PlotArray, CoordinatesType2, BarS.Meta, g)
                            Else
                                Call LineRenderer.DrawConnectLine(0, UseSubG11, BarS.BarS.ConnectBetweenMeans.Line, BarS.BarS.SymGroups, m, PlotArray, CoordinatesType2, BarS.Meta, g)
                            End If
                        End If
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Draws one symbol per data point, in pass 12 only, at the centre of the point's group.
        ''' Unlike DrawBarElements there is no subgroup offset, so all subgroups of a group share
        ''' one position across the axis. Values are read by data index i, matching xPlotArray entry
        ''' i.
        ''' </summary>
        Private Sub DrawBarSymbols(ByVal DrawWhat As Integer, ByVal BarS As BarChartStructure, ByVal xPlotArray() As ChartStructures.PlotArrayType, ByRef g As Graphics)

            Dim i As Integer, j As Integer
            Dim GrpNum As Integer, SubGrpNum As Integer, UseSubG1 As Integer, BarBase As Integer
            Dim XRange As Double, YRange As Double, YV As Double
            Dim YScaleFact As Double, XScaleFact As Double
            Dim PlotY As Single, PlotX As Single, Block1 As Boolean
            Dim BarLoc1Array() As Double

            If (BarS.PD.N < 1) Then
                Exit Sub
            End If
            'Set constants used for determining how many bars each label encompasses.
            XRange = Math.Abs(BarS.BarS.XMax - BarS.BarS.XMin)
            If (XRange <= 0) Then XRange = 1
            ' XScaleFact here is pixels per group-axis unit, the same quantity as BaseAdd in
            ' DrawBarElements.
            XScaleFact = Math.Abs(BarS.Meta.AxisLoc(BarS.Meta.HiNum) - BarS.Meta.AxisLoc(BarS.Meta.LoNum)) / XRange
            ''Draw Subgroup bars
            YRange = Math.Abs(BarS.BarS.YMax - BarS.BarS.YMin)
            If (YRange <= 0) Then
                YRange = 1
            End If
            YScaleFact = Math.Abs(BarS.Meta.AxisLoc(BarS.Meta.HiGrp) - BarS.Meta.AxisLoc(BarS.Meta.LoGrp)) / YRange

            ReDim BarLoc1Array(BarS.BD.NumGrp1s)
            For j = 1 To BarS.BD.NumGrp1s
                BarLoc1Array(j) = BarS.Axis(BarS.Meta.LoGrp).Ref.RefValue(j) - BarS.Axis(BarS.Meta.HiGrp).Ref.Minimum
            Next
            If (BarS.Meta.Rotated) Then
                BarBase = -1
            Else
                BarBase = 1
            End If

            ' xPlotArray supplies each point's group and subgroup; both it and Y are 1-based.
            For i = 1 To BarS.PD.N
                GrpNum = xPlotArray(i).Grp1
                SubGrpNum = xPlotArray(i).Grp2
                YV = BarS.BarS.Y(i)
                If (BarS.Meta.Rotated) Then
                    PlotX = CSng(BarS.Meta.AxisLoc(BarS.Meta.LoNum) - (BarLoc1Array(GrpNum) * XScaleFact))
                Else
                    PlotX = CSng(BarS.Meta.AxisLoc(BarS.Meta.LoNum) + (BarLoc1Array(GrpNum) * XScaleFact))
                End If
                ' Same value-to-pixel mapping as the bars, with BarBase flipping it for rotated
                ' charts.
                PlotY = CSng(BarS.Meta.AxisLoc(BarS.Meta.LoGrp) - (((YV - BarS.BarS.YMin) * YScaleFact) * BarBase))
                ' Points outside the value axis reference range are skipped.
                Block1 = (YV >= BarS.Axis(BarS.Meta.LoNum).Ref.Minimum) And (YV <= BarS.Axis(BarS.Meta.LoNum).Ref.Maximum)

                If (DrawWhat = 12) Then
                    If (BarS.BarS.ShowSymbol <> 0) Then
                        If (Block1) Then
                            ' With a single factor the symbol style follows the group; otherwise
                            ' it follows the subgroup.
                            If BarS.NumFactors = 1 Then
                                UseSubG1 = MathHelper.WrapIndex(GrpNum, 100)
                            Else
                                UseSubG1 = MathHelper.WrapIndex(SubGrpNum, 100)
                            End If
                            Call LineRenderer.DrawSymbol(UseSubG1, BarS.BarS.SymGroups, BarS.BarS.FillGroups, PlotX, PlotY, BarS.Meta, g)
                        End If

                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Fills BarS.BarS with the fields the two draw routines read. The value range comes from
        ''' the LoNum axis and the group range from the LoGrp axis. BarS is passed ByRef, so the
        ''' filled fields reach the caller.
        ''' </summary>
        Private Sub LoadBarData(ByRef BarS As BarChartStructure, ByVal PlotArray() As ChartStructures.PlotArrayType)

            Dim i As Integer

            BarS.BarS.N = BarS.PD.N
            BarS.BarS.NumGroups = BarS.PD.NumGroups
            BarS.BarS.YMin = BarS.Axis(BarS.Meta.LoNum).Ref.Minimum
            BarS.BarS.YMax = BarS.Axis(BarS.Meta.LoNum).Ref.Maximum
            BarS.BarS.XMin = BarS.Axis(BarS.Meta.LoGrp).Ref.Minimum
            BarS.BarS.XMax = BarS.Axis(BarS.Meta.LoGrp).Ref.Maximum
            ' Every group is counted as active.
            BarS.BarS.NumGroupsActive = BarS.BarS.NumGroups
            ' Y is 1-based and index 0 is unused. Values are mapped by TransformValue into plot space, and
            ' AxisValue maps them back when labels are written.
            ReDim BarS.BarS.Y(BarS.BarS.N)
            For i = 1 To BarS.BarS.N
                BarS.BarS.Y(i) = AxisRangeCalculator.TransformValue(PlotArray(i).Y, BarS.Axis(BarS.Meta.LoNum).Scale, BarS.Axis(BarS.Meta.LoNum).LogBaseId)
            Next

        End Sub

    End Module

End Namespace
