' Draws the shaded bands and reference-value labels of a QC chart and collects the points that
' feed them. AddDataPoint appends points to a growable, 1-based QCPlotPointArrayType and widens
' its running X and Y extents. It skips a row whose X is the missing marker -1.7E+308, or whose Y,
' Lower and Upper are all missing. DrawPlotLines and DrawFillBetween split each group's points
' into upper and lower edge arrays, dropping missing values, and pass each band to
' LineRenderer.DrawBand with a fill resolved from the group number. DrawRefValLabels places text
' at data values converted to device Y positions through the axis slope and intercept.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Drawing2D
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Each group of LineDataIN is drawn as one band, with its top edge following the Upper values
    ''' and its bottom edge following the Lower values. Any exception ends drawing of the remaining
    ''' groups, and the sub returns without reporting it.
    ''' </summary>
    Private Sub DrawPlotLines(ByRef LineDataIN As QCPlotLineDataType,
                              ByRef LineType As ChartStructures.LinePlotLineType,
                              ByRef AxisDefs As ChartStructures.MetaType,
                              ByRef GObj As System.Drawing.Graphics)

        Dim Group, i As Integer
        Dim nUpperPoints, nLowerPoints As Integer
        Dim XUpper(), YUpper(), XLower(), YLower() As Double
        Dim FillFormat As ChartStructures.FillFormatStructure

        Try

            For Group = 1 To LineDataIN.NumGroups

                ' The arrays are sized for every point and filled from index 1. The two edges are
                ' counted separately because a point can have Upper present and Lower missing, or
                ' the reverse.
                ReDim XUpper(LineDataIN.Groups(Group).NumDataPoints)
                ReDim YUpper(LineDataIN.Groups(Group).NumDataPoints)
                ReDim XLower(LineDataIN.Groups(Group).NumDataPoints)
                ReDim YLower(LineDataIN.Groups(Group).NumDataPoints)

                'Find but all those that do not have missings on the top or bottom, separate out the XY pairs
                nUpperPoints = 0 : nLowerPoints = 0
                For i = 1 To LineDataIN.Groups(Group).NumDataPoints
                    With LineDataIN.Groups(Group).XYData(i)
                        ' A missing X drops the point from both edges. Example: the points (X 1,
                        ' Upper 5, Lower 2), (X 2, Upper missing, Lower 3) and (X missing, Upper
                        ' 7, Lower 4) give an upper edge of X 1 at Y 5 and a lower edge of X 1, 2
                        ' at Y 2, 3.
                        If (.X <> -1.7E+308) Then
                            If (.Upper <> -1.7E+308) Then
                                nUpperPoints = nUpperPoints + 1
                                XUpper(nUpperPoints) = .X
                                YUpper(nUpperPoints) = .Upper
                            End If
                            If (.Lower <> -1.7E+308) Then
                                nLowerPoints = nLowerPoints + 1
                                XLower(nLowerPoints) = .X
                                YLower(nLowerPoints) = .Lower
                            End If
                        End If
                    End With
                Next i

                'Draw the lines if there are points
                If nUpperPoints > 0 Or nLowerPoints > 0 Then
                    ' Trimming leaves each array with an upper bound equal to its point count. An
                    ' edge with no points keeps only the unused slot 0, while the other edge is
                    ' still drawn.
                    ReDim Preserve XUpper(nUpperPoints)
                    ReDim Preserve YUpper(nUpperPoints)
                    ReDim Preserve XLower(nLowerPoints)
                    ReDim Preserve YLower(nLowerPoints)

                    ' The group number is passed along with the shade setting, so the fill depends
                    ' on both.
                    FillFormat = LineRenderer.ResolveFormat(Group, LineType.PlotLineShade)
                    LineRenderer.DrawBand(nUpperPoints, nLowerPoints,
                                          XUpper, YUpper, XLower, YLower,
                                          FillFormat, AxisDefs, GObj)
                End If
            Next Group

            'Dump the memory
            ReDim XUpper(0)
            ' Shrinking the arrays to one element releases the point storage before the sub
            ' returns.
            ReDim YUpper(0)
            ReDim XLower(0)
            ReDim YLower(0)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shades the gaps between two line sets in two passes over the groups of TopLineDataIN. The
    ''' first pass fills between the top set's Upper values and the bottom set's Upper values. The
    ''' second fills between the bottom set's Lower values, used as the top edge, and the top set's
    ''' Lower values, used as the bottom edge. Both sets are indexed by the same group number, so
    ''' BotLineDataIN must have at least as many groups as TopLineDataIN.
    ''' </summary>
    Private Sub DrawFillBetween(ByRef TopLineDataIN As QCPlotLineDataType,
                           ByRef BotLineDataIN As QCPlotLineDataType,
                           ByRef LineType As ChartStructures.LinePlotLineType,
                           ByRef AxisDefs As ChartStructures.MetaType,
                           ByRef GObj As System.Drawing.Graphics)

        Dim Group, i As Integer
        Dim nUpperPoints, nLowerPoints As Integer
        Dim XUpper(), YUpper(), XLower(), YLower() As Double
        Dim doTopGroup As Boolean
        Dim FillFormat As ChartStructures.FillFormatStructure

        Try

            ' doTopGroup is True for the first pass and False for the second, and the Do loop
            ' exits after the second pass, so it runs exactly twice.
            doTopGroup = True
            Do

                'Draw a line connecting the top group and bottom group data as a bar separtating the two. Handles missing (-1.7e308) values too
                For Group = 1 To TopLineDataIN.NumGroups
                    ' The counts restart for every group, so each band is built only from that
                    ' group's own points.
                    nUpperPoints = 0
                    nLowerPoints = 0

                    If doTopGroup Then
                        'Find but all those that do not have missings on the top or bottom, separate out the XY pairs
                        ReDim XUpper(TopLineDataIN.Groups(Group).NumDataPoints)
                        ReDim YUpper(TopLineDataIN.Groups(Group).NumDataPoints)
                        With TopLineDataIN.Groups(Group)
                            For i = 1 To .NumDataPoints
                                If (.XYData(i).X <> -1.7E+308) Then
                                    If (.XYData(i).Upper <> -1.7E+308) Then
                                        nUpperPoints = nUpperPoints + 1
                                        XUpper(nUpperPoints) = .XYData(i).X
                                        YUpper(nUpperPoints) = .XYData(i).Upper
                                    End If
                                End If
                            Next i
                        End With
                    Else
                        'Find but all those that do not have missings on the top or bottom, separate out the XY pairs
                        ReDim XLower(TopLineDataIN.Groups(Group).NumDataPoints)
                        ReDim YLower(TopLineDataIN.Groups(Group).NumDataPoints)
                        With TopLineDataIN.Groups(Group)
                            For i = 1 To .NumDataPoints
                                If (.XYData(i).X <> -1.7E+308) Then
                                    If (.XYData(i).Lower <> -1.7E+308) Then
                                        nLowerPoints = nLowerPoints + 1
                                        XLower(nLowerPoints) = .XYData(i).X
                                        YLower(nLowerPoints) = .XYData(i).Lower
                                    End If
                                End If
                            Next i
                        End With

                    End If

                    With BotLineDataIN.Groups(Group)
                        If doTopGroup Then
                            ' In the first pass the bottom set's Upper values become the lower
                            ' edge; in the second pass its Lower values become the upper edge.
                            ' Example at one X with top Upper 10, bottom Upper 8, top Lower 2 and
                            ' bottom Lower 4: pass one shades from 8 to 10, and pass two shades
                            ' from 2 to 4.
                            ReDim XLower(BotLineDataIN.Groups(Group).NumDataPoints)
                            ReDim YLower(BotLineDataIN.Groups(Group).NumDataPoints)
                            For i = 1 To .NumDataPoints
                                If (.XYData(i).X <> -1.7E+308) Then
                                    If (.XYData(i).Upper <> -1.7E+308) Then
                                        nLowerPoints = nLowerPoints + 1
                                        XLower(nLowerPoints) = .XYData(i).X
                                        YLower(nLowerPoints) = .XYData(i).Upper
                                    End If
                                End If
                            Next i
                        Else
                            ReDim XUpper(BotLineDataIN.Groups(Group).NumDataPoints)
                            ReDim YUpper(BotLineDataIN.Groups(Group).NumDataPoints)
                            For i = 1 To .NumDataPoints
                                If (.XYData(i).X <> -1.7E+308) Then
                                    If (.XYData(i).Lower <> -1.7E+308) Then
                                        nUpperPoints = nUpperPoints + 1
                                        XUpper(nUpperPoints) = .XYData(i).X
                                        YUpper(nUpperPoints) = .XYData(i).Lower
                                    End If
                                End If
                            Next i

                        End If
                    End With

                    'Draw the lines if there are points
                    If nUpperPoints > 0 Or nLowerPoints > 0 Then
                        ' Both edge arrays were refilled for this group in this pass, so trimming
                        ' to this group's counts leaves only its own points.
                        ReDim Preserve XUpper(nUpperPoints)
                        ReDim Preserve YUpper(nUpperPoints)
                        ReDim Preserve XLower(nLowerPoints)
                        ReDim Preserve YLower(nLowerPoints)

                        FillFormat = LineRenderer.ResolveFormat(Group, LineType.PlotLineShade)

                        LineRenderer.DrawBand(nUpperPoints, nLowerPoints,
                                             XUpper, YUpper, XLower, YLower,
                                             FillFormat, AxisDefs, GObj)

                    End If
                Next Group

                If doTopGroup Then
                    doTopGroup = False
                Else
                    Exit Do
                End If

            Loop

            'Dump the memory
            ReDim YUpper(0)
            ReDim XUpper(0)
            ReDim XLower(0)
            ReDim YLower(0)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This procedure handles showing reference values
    ''' </summary>
    Private Sub DrawRefValLabels(ByRef LineDataIN As QCPlotLineDataType,
                                 ByRef RefVals As ChartStructures.RefValsStructure,
                                 ByRef AxisDefs As ChartStructures.MetaType,
                                 ByRef GObj As System.Drawing.Graphics,
                                 Optional ByVal ShowLowerLabels As Boolean = True)

        Dim XLoc, YLoc As Double
        Dim Group As Integer

        'Reference lines and labels
        If RefVals.Active = _YesNo.Yes Then
            ' For each group, up to three labels are drawn at the same X position,
            ' RefVals.LabelsLoc: the centre value (LabelY), the lower value and the upper value.
            ' Each is drawn only when its IsInRange flag is set.
            For Group = 1 To LineDataIN.NumGroups
                With LineDataIN.Groups(Group)
                    XLoc = RefVals.LabelsLoc

                    If .LabelY.IsInRange Then
                        ' Data values map linearly to device Y positions; with slope -2 and
                        ' intercept 500, a value of 100 is drawn at Y 300.
                        YLoc = (.LabelY.Value * AxisDefs.Slope(AxisDefs.iY)) + AxisDefs.Intercept(AxisDefs.iY)
                        ' The single text item RefVals.RefVals(0).RefValTxt is reused for every
                        ' label, and its Text is overwritten before each draw. Because RefVals is
                        ' passed ByRef, the caller's structure keeps the text of the last label
                        ' drawn.
                        RefVals.RefVals(0).RefValTxt.Text = .LabelY.Text
                        AxisRangeCalculator.DrawText(RefVals.RefVals(0).RefValTxt, RefVals.MaxTextWidth, .LabelY.Height, XLoc, YLoc, 1, GObj)
                    End If
                    ' The caller can suppress lower labels through ShowLowerLabels; the centre and
                    ' upper labels have no such switch.
                    If .LabelLower.IsInRange And ShowLowerLabels Then
                        YLoc = (.LabelLower.Value * AxisDefs.Slope(AxisDefs.iY)) + AxisDefs.Intercept(AxisDefs.iY)
                        RefVals.RefVals(0).RefValTxt.Text = .LabelLower.Text
                        AxisRangeCalculator.DrawText(RefVals.RefVals(0).RefValTxt, RefVals.MaxTextWidth, .LabelLower.Height, XLoc, YLoc, 1, GObj)
                    End If
                    If .LabelUpper.IsInRange Then
                        YLoc = (.LabelUpper.Value * AxisDefs.Slope(AxisDefs.iY)) + AxisDefs.Intercept(AxisDefs.iY)
                        RefVals.RefVals(0).RefValTxt.Text = .LabelUpper.Text
                        AxisRangeCalculator.DrawText(RefVals.RefVals(0).RefValTxt, RefVals.MaxTextWidth, .LabelUpper.Height, XLoc, YLoc, 1, GObj)
                    End If
                End With
            Next Group
        End If
    End Sub

    ''' <summary>
    ''' Appends one point to PointArray, initializing it on first use. Values are stored as given,
    ''' so a kept point can still carry a missing Y, Lower or Upper value.
    ''' </summary>
    Friend Sub AddDataPoint(ByVal X As Double,
                            ByVal Y As Double,
                            ByVal Lower As Double,
                            ByVal Upper As Double,
                            ByVal XYOutofControl As Boolean,
                            ByVal LowerOutofControl As Boolean,
                            ByVal UpperOutofControl As Boolean,
                            ByRef PointArray As QCPlotPointArrayType,
                            Optional ByVal RunsValue As Integer = 0,
                            Optional ByVal RowLabel As String = "",
                            Optional ByVal DataLabel As String = "",
                            Optional ByVal DataPointLabel As String = "")

        If Not PointArray.IsInitialized Then
            PointArray.ResetToDefaults()
        End If

        ' A point is kept only when X is present and at least one of Y, Lower and Upper is
        ' present. Otherwise nothing changes, including the extents.
        If Not (X = -1.7E+308) And (Not (Y = -1.7E+308) Or Not (Lower = -1.7E+308) Or Not (Upper = -1.7E+308)) Then
            PointArray.NumDataPoints = PointArray.NumDataPoints + 1
            ' Storage grows in chunks. When the new count of 11 exceeds an upper bound of 10, the
            ' array is regrown to upper bound 41, so the next 30 points need no resize.
            If PointArray.NumDataPoints > PointArray.XYData.GetUpperBound(0) Then
                ReDim Preserve PointArray.XYData(PointArray.NumDataPoints + 30)
            End If

            PointArray.XYData(PointArray.NumDataPoints).X = X
            PointArray.XYData(PointArray.NumDataPoints).Y = Y
            PointArray.XYData(PointArray.NumDataPoints).Lower = Lower
            PointArray.XYData(PointArray.NumDataPoints).Upper = Upper
            PointArray.XYData(PointArray.NumDataPoints).XYOutofControl = XYOutofControl
            PointArray.XYData(PointArray.NumDataPoints).LowerOutofControl = LowerOutofControl
            PointArray.XYData(PointArray.NumDataPoints).UpperOutofControl = UpperOutofControl
            PointArray.XYData(PointArray.NumDataPoints).RunsValue = RunsValue

            ' Labels fall back in a chain: an empty RowLabel becomes the text of X, and an empty
            ' DataLabel becomes the row label. So X = 3 with no labels gives RowLabel and
            ' DataLabel both "3". DataPointLabel has no fallback.
            If RowLabel = "" Then
                RowLabel = CStr(X)
            End If
            PointArray.XYData(PointArray.NumDataPoints).RowLabel = RowLabel

            If DataLabel = "" Then
                DataLabel = RowLabel
            End If
            PointArray.XYData(PointArray.NumDataPoints).DataLabel = DataLabel
            PointArray.XYData(PointArray.NumDataPoints).DataPointLabel = DataPointLabel

            ' The X extent tracks X alone, while Y, Lower and Upper all widen one shared Y range,
            ' so that range covers all three series.
            MathHelper.UpdateMinMax(X, PointArray.XMinMax.Min, PointArray.XMinMax.Max)
            MathHelper.UpdateMinMax(Y, PointArray.YMinMax.Min, PointArray.YMinMax.Max)
            MathHelper.UpdateMinMax(Lower, PointArray.YMinMax.Min, PointArray.YMinMax.Max)
            MathHelper.UpdateMinMax(Upper, PointArray.YMinMax.Min, PointArray.YMinMax.Max)
        End If

    End Sub

End Module
End Namespace
