' Lays out and draws the line groups of a QC plot. It can move line data from its data bounds onto
' the axis ranges, build and measure value labels for the last point of each group, and measure
' category tick labels taken from row labels. It also draws each group as a line, as an upper and
' lower band, or as a filled area. All routines read the same plot and line-data structures passed
' ByRef and write their results back into them. RescaleLineData rewrites XYData in place, so any
' labelling or drawing done after it sees the moved values. Every routine skips coordinates equal
' to -1.7E+308.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisLayoutModule

    Private Sub ComputeBoundaryPoints(ByRef plot As QCPlotType, ByVal value As Double, ByRef gr As System.Drawing.Graphics)

' Any exception raised while reading the plot's axes or mapping arrays is caught and ignored, so
' the method always returns normally.
try

Dim Y() As Double = New Double(2) {}, X() As Double = New Double(2) {}

' The minimum and maximum of axis 3 are mapped through the iX slope and intercept, then pushed
' outward by iExtend(0) below and iExtend(1) above. Both X values come from value through the iY
' mapping, so the two points share one X. Index 0 of each array is unused.
Y(1) = (plot.Axis(3).Ref.Minimum * plot.Meta.Slope(plot.Meta.iX)) + plot.Meta.Intercept(plot.Meta.iX) - plot.Meta.iExtend(0)
X(1) = (value * plot.Meta.Slope(plot.Meta.iY)) + plot.Meta.Intercept(plot.Meta.iY)
Y(2) = (plot.Axis(3).Ref.Maximum * plot.Meta.Slope(plot.Meta.iX)) + plot.Meta.Intercept(plot.Meta.iX) + plot.Meta.iExtend(1)
X(2) = (value * plot.Meta.Slope(plot.Meta.iY)) + plot.Meta.Intercept(plot.Meta.iY)

catch ex as exception


end try
End Sub

    ''' <summary>
    ''' Builds the formatted text for the Y, Lower and Upper values at the last point of every group
    ''' of every active line, stores each text and its measured size in the group's label fields,
    ''' and records the largest width and height over all of them in plot.LineValLabs.
    ''' </summary>
    Private Sub LabelLineValues(ByRef plot As QCPlotType, ByRef lineData() As QCPlotLineDataType, ByRef gr As System.Drawing.Graphics)

Dim textHeight As Single, textWidth As Single

' Auto decimals are derived from the range of axis 0, but a result of 0 is raised to 1, so
' auto-formatted labels show at least one decimal place. Otherwise the custom count is used, and
' the format strings are rebuilt either way before any value is formatted.
If plot.LineValLabs.Format.DecimalsAuto Then
    LineRenderer.SetAutoDecimals(plot.Axis(0).Ref.Minimum, plot.Axis(0).Ref.Maximum, plot.LineValLabs.Format)
    If plot.LineValLabs.Format.NumDecimals = 0 Then
        plot.LineValLabs.Format.NumDecimals = 1
    End If
Else
    plot.LineValLabs.Format.NumDecimals = plot.LineValLabs.Format.NumCustomDecimals
End If
plot.LineValLabs.Format.BuildFormatStrings()

' Reset before the loop so the maxima describe only the labels measured in this call.
plot.LineValLabs.MaxTextWidth = 0
plot.LineValLabs.MaxTextHeight = 0


' Line indexes start at 1 here, and a line is labelled only when it is both in ActiveLines and its
' PlotLine is marked Active.
For L As Integer = 1 To plot.MaxDataIndex
            If plot.ActiveLines.Contains(L) And plot.PlotLines(L).PlotLine.Active Then

                Select Case L
                    ' These three line kinds get no value labels at all.
                    Case LineLabelKind.Unlabeled1, LineLabelKind.Unlabeled2, LineLabelKind.Unlabeled3

                    Case Else
                        ' d0, d1 and d2 are the prefixes for the Y, Lower and Upper label texts.
                        ' They stay empty unless RefType is 1, so with any other RefType the
                        ' labels are plain formatted numbers.
                        Dim d0 As String = "", d1 As String = "", d2 As String = ""
                        If plot.LineValLabs.RefType = 1 Then
                            Select Case L
                                Case LineLabelKind.Mean
                                    d0 = StringTable2.GetText(536174)
                                    d1 = "" : d2 = ""
                                Case LineLabelKind.LowerLimit
                                    ' For these kinds the prefixes also depend on plot.DataType.
                                    ' Only Lower and Upper get a prefix, and d0 stays empty.
                                    Select Case plot.DataType
                                        Case DataKind.Standard
                                                d0 = "" : d1 = StringTable2.GetText(536185)
                                                d2 = StringTable2.GetText(536194)
                                        Case DataKind.OneSided
                                                d0 = "" : d1 = StringTable2.GetText(536203)
                                                d2 = StringTable2.GetText(536216)
                                        Case Else
                                             d0 = "" : d1 = StringTable2.GetText(536229)
                                             d2 = StringTable2.GetText(536238)
                                    End Select

                                Case LineLabelKind.UpperLimit
                                    Select Case plot.DataType
                                        Case DataKind.OneSided
                                             d0 = "" : d1 = StringTable2.GetText(536247)
                                             d2 = StringTable2.GetText(536260)
                                        Case Else
                                             d0 = "" : d1 = StringTable2.GetText(536273)
                                             d2 = StringTable2.GetText(536288)
                                    End Select

                                Case LineLabelKind.Alpha
                                     d0 = StringTable2.GetText(536303)
                                     d1 = StringTable2.GetText(536316)
                                     d2 = StringTable2.GetText(536329)

                                Case LineLabelKind.First
                                     d0 = "" : d1 = StringTable2.GetText(536342)
                                     d2 = StringTable2.GetText(536353)
                                Case LineLabelKind.SampleSizes
                                    d0 = "" : d1 = StringTable2.GetText(536364)
                                     d2 = StringTable2.GetText(536375)
                                Case LineLabelKind.LimitCount
                                    Select Case plot.DataType
                                        Case DataKind.OneSided
                                            d0 = "" : d1 = StringTable2.GetText(536386)
                                             d2 = StringTable2.GetText(536399)
                                        Case Else
                                            d0 = "" : d1 = StringTable2.GetText(536412)
                                             d2 = StringTable2.GetText(536423)
                                    End Select
                            End Select
                        End If

                               ' Every group of the line is labelled, using its own NumGroups.
                               For N As Integer = 1 To lineData(L).NumGroups

                        With lineData(L).Groups(N)
                            ' The integer count is used as a Boolean, so groups with zero points
                            ' are skipped and any nonzero count proceeds.
                            If .NumDataPoints Then

                                 ' Only the last point of the group is labelled.
                                 .LabelY.Value = .XYData(.NumDataPoints).Y

                                ' This method only ever sets IsInRange to True, when the value
                                ' lies inside the axis 0 limits inclusive. It never sets it to
                                ' False, so a True from earlier is kept.
                                If .LabelY.Value <> -1.7E+308 Then
                                    If .LabelY.Value >= plot.Axis(0).Ref.Minimum And .LabelY.Value <= plot.Axis(0).Ref.Maximum Then .LabelY.IsInRange = True
                                End If

                                .LabelY.Text = FormatHelpers.FormatByStructure(.LabelY.Value, plot.LineValLabs.Format)

                                ' The prefix is added only to non-empty text, so a value that
                                ' formats to an empty string stays empty and is measured as such.
                                If .LabelY.Text <> "" Then
                                    .LabelY.Text = d0 + .LabelY.Text
                                End If

                                ' RefVals(0).RefValTxt is used as a scratch text object for
                                ' measuring. After the loop it holds the last label measured.
                                plot.LineValLabs.RefVals(0).RefValTxt.Text = .LabelY.Text


                                TextMeasurer.MeasureText(plot.LineValLabs.RefVals(0).RefValTxt, textWidth, textHeight, gr)
                                .LabelY.Height = textHeight
                                .LabelY.Width = textWidth

                                ' Running maxima across every label of every group and line. For
                                ' example, widths 30, 42 and 35 leave MaxTextWidth at 42.
                                If textWidth > plot.LineValLabs.MaxTextWidth Then plot.LineValLabs.MaxTextWidth = textWidth
                                If textHeight > plot.LineValLabs.MaxTextHeight Then plot.LineValLabs.MaxTextHeight = textHeight

                                ' Same steps as for Y, but for the lower bound with prefix d1.
                                .LabelLower.Value = .XYData(.NumDataPoints).Lower

                                If .LabelLower.Value <> -1.7E+308 Then
                                    If .LabelLower.Value >= plot.Axis(0).Ref.Minimum And .LabelLower.Value <= plot.Axis(0).Ref.Maximum Then .LabelLower.IsInRange = True
                                End If

                                .LabelLower.Text = FormatHelpers.FormatByStructure(.LabelLower.Value, plot.LineValLabs.Format)

                                If .LabelLower.Text <> "" Then
                                    .LabelLower.Text = d1 + .LabelLower.Text
                                End If

                                plot.LineValLabs.RefVals(0).RefValTxt.Text = .LabelLower.Text

                                TextMeasurer.MeasureText(plot.LineValLabs.RefVals(0).RefValTxt, textWidth, textHeight, gr)
                                .LabelLower.Height = textHeight
                                .LabelLower.Width = textWidth

                                If textWidth > plot.LineValLabs.MaxTextWidth Then plot.LineValLabs.MaxTextWidth = textWidth
                                If textHeight > plot.LineValLabs.MaxTextHeight Then plot.LineValLabs.MaxTextHeight = textHeight

                                ' Same steps again for the upper bound with prefix d2.
                                .LabelUpper.Value = .XYData(.NumDataPoints).Upper

                                If .LabelUpper.Value <> -1.7E+308 Then
                                    If .LabelUpper.Value >= plot.Axis(0).Ref.Minimum And .LabelUpper.Value <= plot.Axis(0).Ref.Maximum Then .LabelUpper.IsInRange = True
                                End If

                                .LabelUpper.Text = FormatHelpers.FormatByStructure(.LabelUpper.Value, plot.LineValLabs.Format)

                                If .LabelUpper.Text <> "" Then
                                    .LabelUpper.Text = d2 + .LabelUpper.Text
                                End If

                                plot.LineValLabs.RefVals(0).RefValTxt.Text = .LabelUpper.Text

                                TextMeasurer.MeasureText(plot.LineValLabs.RefVals(0).RefValTxt, textWidth, textHeight, gr)
                                .LabelUpper.Height = textHeight
                                .LabelUpper.Width = textWidth

                                If textWidth > plot.LineValLabs.MaxTextWidth Then plot.LineValLabs.MaxTextWidth = textWidth
                                If textHeight > plot.LineValLabs.MaxTextHeight Then plot.LineValLabs.MaxTextHeight = textHeight

                            End If
                        End With
                    Next
                End Select
            End If
        Next

End Sub

    ''' <summary>
    ''' Moves X values from the data X range onto the axis 3 range, and moves Y, Lower and Upper
    ''' values from the data Y range onto the axis 0 range. It changes lineData in place.
    ''' </summary>
    Private Sub RescaleLineData(ByRef plot As QCPlotType, ByRef lineData() As QCPlotLineDataType)
        Dim dataXMax As Double, dataXMin As Double, axisXMax As Double, axisXMin As Double
        Dim dataYMax As Double, dataYMin As Double

        ' When a data bound is set, the axis end combines that bound with the axis limit through
        ' MathHelper.Larger, and the data end is the bound itself. When it is not set, the axis
        ' limit and the axis nice data limit are used, DataMinNice here.
        If plot.DataBounds.XMin <> -1.7E+308 Then
            axisXMin = MathHelper.Larger(plot.DataBounds.XMin, plot.Axis(3).Ref.Minimum)
            dataXMin = plot.DataBounds.XMin
        Else
            axisXMin = plot.Axis(3).Ref.Minimum
            dataXMin = plot.Axis(3).Ref.DataMinNice
        End If

        If plot.DataBounds.XMax <> -1.7E+308 Then
            axisXMax = MathHelper.Larger(plot.DataBounds.XMax, plot.Axis(3).Ref.Maximum)
            dataXMax = plot.DataBounds.XMax
        Else
            axisXMax = plot.Axis(3).Ref.Maximum
            dataXMax = plot.Axis(3).Ref.DataMaxNice
        End If

        Dim axisYMin As Double
        Dim axisYMax As Double
        ' Y, Lower and Upper all share this Y range. For example, dataYMin=0, dataYMax=50,
        ' axisYMin=0, axisYMax=100 gives yScale=2, so Lower=10 becomes 20.
        If plot.DataBounds.YMin <> -1.7E+308 Then
            axisYMin = MathHelper.Larger(plot.DataBounds.YMin, plot.Axis(0).Ref.Minimum)
            dataYMin = plot.DataBounds.YMin
        Else
            axisYMin = plot.Axis(0).Ref.Minimum
            dataYMin = plot.Axis(0).Ref.DataMinNice
        End If

        If plot.DataBounds.YMax <> -1.7E+308 Then
            axisYMax = MathHelper.Larger(plot.DataBounds.YMax, plot.Axis(0).Ref.Maximum)
            dataYMax = plot.DataBounds.YMax
        Else
            axisYMax = plot.Axis(0).Ref.Maximum
            dataYMax = plot.Axis(0).Ref.DataMaxNice
        End If

        ' Linear map from the data range [dataXMin, dataXMax] onto [axisXMin, axisXMax]. For example, dataXMin=2, dataXMax=12, axisXMin=0, axisXMax=20
        ' gives xScale=2, and X=7 becomes (7-2)*2+0=10. If dataXMax equals dataXMin, the Double division gives
        ' infinity or NaN rather than an exception.
        Dim xScale As Double = (axisXMax - axisXMin) / (dataXMax - dataXMin)
        Dim yScale As Double = (axisYMax - axisYMin) / (dataYMax - dataYMin)
        ' Returns only when the map is the identity: both scale factors 1 and both offsets equal. A range that is
        ' only shifted is still moved onto the axis.
        If xScale = 1 And yScale = 1 And axisXMin = dataXMin And axisYMin = dataYMin Then Return
        ' Line indexes start at 0 here, and only membership in ActiveLines is checked. The group
        ' count comes from plot.PD.NumGroups rather than from each line's own NumGroups.
        For L = 0 To plot.MaxDataIndex
            If plot.ActiveLines.Contains(L) Then
                For P = 1 To plot.PD.NumGroups
                    With lineData(L).Groups(P)
                        For K = 1 To .NumDataPoints
                            ' Each coordinate is moved on its own, so a point whose Y is -1.7E+308
                            ' still has its X, Lower and Upper moved.
                            If .XYData(K).X <> -1.7E+308 Then .XYData(K).X = (.XYData(K).X - dataXMin) * xScale + axisXMin
                            If .XYData(K).Y <> -1.7E+308 Then .XYData(K).Y = (.XYData(K).Y - dataYMin) * yScale + axisYMin
                            If .XYData(K).Lower <> -1.7E+308 Then .XYData(K).Lower = (.XYData(K).Lower - dataYMin) * yScale + axisYMin
                            If .XYData(K).Upper <> -1.7E+308 Then .XYData(K).Upper = (.XYData(K).Upper - dataYMin) * yScale + axisYMin
                        Next
                    End With
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the tick labels of an axis from the RowLabel of points in group 1 of the given line,
    ''' and records the widest and tallest label in LabWidth and LabHeight.
    ''' </summary>
    Private Sub MeasureRefLabels(ByRef axis As ChartStructures.AxisParmsType, ByRef lineData As QCPlotLineDataType, ByRef gr As System.Drawing.Graphics, Optional ByRef labelIndex As Integer = 0)
        Dim j As Integer

        ' With labelIndex=1 the valid tick range grows to NumDataPoints+1, and tick v is labelled from
        ' point v-1, shifting labels by one position.
        If labelIndex = 0 Then
            j = lineData.Groups(1).NumDataPoints
        Else
            j = lineData.Groups(1).NumDataPoints + 1
        End If

        ' Reset so the maxima reflect only this call's labels. Ticks outside the valid range keep
        ' whatever RefLab text they already had and are not measured.
        axis.Ref.LabWidth = 0
        axis.Ref.LabHeight = 0

        Dim v As Integer
        Dim r As Single
        Dim s As Single
        For V1 As Integer = 1 To axis.Ref.MajorCount

            ' CInt rounds to the nearest integer, with halves going to the even neighbour, so a
            ' tick at 2.5 maps to point 2 and a tick at 3.5 maps to point 4.
            v = CInt(axis.Ref.RefValue(V1))

            ' With NumDataPoints=10 and labelIndex=0, ticks 1 to 10 are labelled from points 1 to
            ' 10. With labelIndex=1, ticks 1 to 11 are labelled from points 0 to 10.
            If v >= 1 And v <= j Then
                If labelIndex = 1 Then
                    axis.Ref.RefLab(V1) = FormatHelpers.FormatByStructure(lineData.Groups(1).XYData(v - 1).RowLabel, axis.Ref.Format)
                Else
                    axis.Ref.RefLab(V1) = FormatHelpers.FormatByStructure(lineData.Groups(1).XYData(v).RowLabel, axis.Ref.Format)
                End If

                ' Axis.Ref.Label is used as a scratch text object to measure each label in turn.
                axis.Ref.Label.Text = axis.Ref.RefLab(V1)
                TextMeasurer.MeasureText(axis.Ref.Label, s, r, gr)
                If axis.Ref.LabWidth < s Then axis.Ref.LabWidth = s
                If axis.Ref.LabHeight < r Then axis.Ref.LabHeight = r
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws each group of the line as a curve through its points. The line format is chosen by
    ''' group index from plotLine.PlotLine.Line.
    ''' </summary>
    Private Sub DrawLineGroups(ByRef lineData As QCPlotLineDataType, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As System.Drawing.Graphics)
        Dim pointX() As Double, pointY() As Double
        Try

            For group = 1 To lineData.NumGroups

                ' The arrays are sized to the group's point count and then filled from index 1
                ' with only the points whose X and Y are both set. This closes up the gaps, so a
                ' group with points 1, 3 and 4 valid becomes a three-point curve.
                ReDim pointX(lineData.Groups(group).NumDataPoints)
                ReDim pointY(lineData.Groups(group).NumDataPoints)
                Dim pointCount As Integer = 0

                For K = 1 To lineData.Groups(group).NumDataPoints
                    With lineData.Groups(group).XYData(K)
                        If .X <> -1.7E+308 And .Y <> -1.7E+308 Then

                            pointCount = pointCount + 1

                            pointX(pointCount) = .X
                            pointY(pointCount) = .Y
                        End If
                    End With

                Next

                ' A group with no usable points is not drawn. Otherwise the arrays are trimmed to
                ' the valid count and passed with a start index of 1.
                If pointCount > 0 Then
                    ReDim Preserve pointX(pointCount)
                    ReDim Preserve pointY(pointCount)

                    Dim lineFormat As ChartStructures.LineStructure = LineRenderer.GetLineFormat(group, plotLine.PlotLine.Line)

                    LineRenderer.DrawCurveWithArrows(1, pointCount, pointX, pointY, lineFormat, meta, gr)

                End If


            Next

            ' Shrinks the work arrays after the last group.
            ReDim pointX(0), pointY(0)

        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Draws each group's upper and lower bound values as two separate curves that share the
    ''' point's X.
    ''' </summary>
    Private Sub DrawBandLines(ByRef lineData As QCPlotLineDataType, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As System.Drawing.Graphics, Optional ByVal showBand As Boolean = true)
        Dim upperX() As Double, lowerX() As Double, upperY() As Double, lowerY() As Double
        Try

            For group = 1 To lineData.NumGroups

                ' Each bound is gathered separately, so a point missing only its Lower value still
                ' adds to the upper curve, and the two curves can end up with different point
                ' counts.
                ReDim upperX(lineData.Groups(group).NumDataPoints)
                ReDim lowerX(lineData.Groups(group).NumDataPoints)
                ReDim upperY(lineData.Groups(group).NumDataPoints)
                ReDim lowerY(lineData.Groups(group).NumDataPoints)
                Dim upperCount As Integer = 0, lowerCount As Integer = 0

                For L = 1 To lineData.Groups(group).NumDataPoints
                    With lineData.Groups(group).XYData(L)
                        ' A point whose X is -1.7E+308 adds to neither curve.
                        If .X <> -1.7E+308 Then

                            If .Upper <> -1.7E+308 Then
                                upperCount = upperCount + 1

                                upperX(upperCount) = .X
                                upperY(upperCount) = .Upper
                                End If

                            If .Lower <> -1.7E+308 Then
                                lowerCount = lowerCount + 1

                                lowerX(lowerCount) = .X
                                lowerY(lowerCount) = .Lower
                            End If

                        End If
                    End With

                Next

                ' This parses as upperCount Or (lowerCount > 0), and the Boolean becomes -1, so it is true when
                ' either the upper or the lower series has points.
                If upperCount Or lowerCount > 0 Then
                    ' Each array is trimmed to its own count. If only one bound has points, the
                    ' other is drawn with a count of zero.
                    ReDim Preserve upperX(upperCount), upperY(upperCount), lowerX(lowerCount), lowerY(lowerCount)

                    Dim lineFormat As ChartStructures.LineStructure = LineRenderer.GetLineFormat(group, plotLine.PlotLine.Line)

                    LineRenderer.DrawCurveWithArrows(1, upperCount, upperX, upperY, lineFormat, meta, gr)
                    ' With showBand False only the upper bound is drawn. Both bounds use the same
                    ' per-group line format.
                    If showBand Then LineRenderer.DrawCurveWithArrows(1, lowerCount, lowerX, lowerY, lineFormat, meta, gr)
                End If

            Next

            ' Shrinks the four work arrays after the last group. As in the other drawing routines,
            ' any exception ends the loop silently.
            ReDim upperX(0), upperY(0), lowerX(0), lowerY(0)

        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Fills an area for each group from its points that have both X and Y set. The fill format is
    ''' resolved per group index from plotLine.PlotLineShade.
    ''' </summary>
    Private Sub DrawFillGroups(ByRef lineData As QCPlotLineDataType, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As System.Drawing.Graphics)
        Dim pointX() As Double, pointY() As Double
        Try
            For group = 1 To lineData.NumGroups

                ' Points are gathered and closed up exactly as in DrawLineGroups, so both routines
                ' shape the same outline from the same data.
                ReDim pointX(lineData.Groups(group).NumDataPoints)
                ReDim pointY(lineData.Groups(group).NumDataPoints)
                Dim pointCount As Integer = 0

                For L = 1 To lineData.Groups(group).NumDataPoints
                    With lineData.Groups(group).XYData(L)
                        If .X <> -1.7E+308 And .Y <> -1.7E+308 Then

                            pointCount = pointCount + 1
                            pointX(pointCount) = .X
                            pointY(pointCount) = .Y
                        End If
                    End With

                Next

                If pointCount > 0 Then
                    ReDim Preserve pointX(pointCount)
                    ReDim Preserve pointY(pointCount)

                    Dim fillFormat As ChartStructures.FillFormatStructure = LineRenderer.ResolveFormat(group, plotLine.PlotLineShade)

                    ' The fill is shaped by PlotLineShade.FillDirection and clipped to the axis
                    ' area by ClipPolygonToAxis.
                    LineRenderer.ClipPolygonToAxis(plotLine.PlotLineShade.FillDirection, pointCount, pointX, pointY, fillFormat, meta, gr)

                End If

            Next

            ' Shrinks the work arrays after the last group. Any exception ends the remaining fills
            ' without notice.
            ReDim pointX(0), pointY(0)

        Catch ex As Exception


        End Try
    End Sub


End Module
End Namespace
