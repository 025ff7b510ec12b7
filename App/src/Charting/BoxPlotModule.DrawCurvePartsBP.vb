Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' Draws one part of the box-plot chart for every group (Box.GroupStart to Box.NumGroupsActive),
    ''' as DrawBoxPlot's paint order asks: Curve (boxes with whiskers and outliers, density traces,
    ''' error bars), Bands (percentile bands), Histo (high-density bars), Median, Means, Lines
    ''' (lines joining the medians or means of the groups), Ext (median extension across the
    ''' group's slot) and DotPlot (every point). Group i sits at i on the group axis (Meta.LoGrp);
    ''' values are on the numeric axis (Meta.LoNum), already on its scale. PY(iUse(k)) is the k-th
    ''' smallest value and Gp(k) its group. A rotated chart swaps the two pixel directions.
    ''' </summary>
    Friend Sub DrawCurvePartsBP(ByVal part As _POrder, ByRef B As BoxPlotStructure, ByRef PY() As Double, ByRef iUse() As Integer, ByRef Gp() As Integer, ByRef TextLabel() As String, ByRef Density As ChartStructures.DensityTraceType, ByRef Density1(,) As RangeDefinitions.DensityPoint, ByRef Box() As ChartStructures.FiveNumberSummaryType, ByRef g As Graphics)
        Dim numAxis As ChartStructures.AxisParmsType = B.Axis(B.Meta.LoNum)
        Dim grpAxis As ChartStructures.AxisParmsType = B.Axis(B.Meta.LoGrp)
        Dim rotated As Boolean = B.Meta.Rotated
        Dim canvas As Graphics = g
        Dim i, k, j As Integer
        Dim center, half, prevCenter As Integer
        Dim prevValue As Integer = Integer.MinValue
        Dim firstGroup As Integer = Math.Max(B.Box.GroupStart, 1)
        Dim lastGroup As Integer = B.Box.NumGroupsActive
        If Box IsNot Nothing Then lastGroup = Math.Min(lastGroup, Box.GetUpperBound(0))

        Dim VPix = Function(v As Double) CInt(AxisGeometry.ToPixel(v, v, numAxis.Intercept, numAxis.Slope))
        Dim GPix = Function(v As Double) CInt(AxisGeometry.ToPixel(v, v, grpAxis.Intercept, grpAxis.Slope))
        Dim Pt = Function(gpos As Integer, vp As Integer) If(rotated, New Point(vp, gpos), New Point(gpos, vp))
        ' A line across the group axis (at one value) or along it (at one group position).
        Dim Across = Sub(g1 As Integer, g2 As Integer, v As Integer, l As ChartStructures.LineGroupsStructure)
                         Dim p1 As Point = Pt(g1, v), p2 As Point = Pt(g2, v)
                         LineRenderer.DrawLine(If(rotated, 1, 0), p1.X, p1.Y, p2.X, p2.Y, l, canvas)
                     End Sub
        Dim Along = Sub(gpos As Integer, v1 As Integer, v2 As Integer, l As ChartStructures.LineGroupsStructure)
                        Dim p1 As Point = Pt(gpos, v1), p2 As Point = Pt(gpos, v2)
                        LineRenderer.DrawLine(If(rotated, 0, 1), p1.X, p1.Y, p2.X, p2.Y, l, canvas)
                    End Sub
        Dim FillOf = Function(f As ChartStructures.FillGroupsStructure, grp As Integer) As ChartStructures.FillStructure
                         If f.Group Is Nothing OrElse f.Group.Length = 0 Then Return New ChartStructures.FillStructure
                         If f.Group.Length = 1 Then Return f.Group(0).Fill
                         Return f.Group(1 + (grp - 1) Mod (f.Group.Length - 1)).Fill
                     End Function
        Dim FillShape = Sub(pts() As Point, fill As ChartStructures.FillStructure)
                            Dim bounds As ChartStructures.XYMinMaxType
                            bounds.XMin = pts.Min(Function(p) p.X) : bounds.XMax = pts.Max(Function(p) p.X)
                            bounds.YMin = pts.Min(Function(p) p.Y) : bounds.YMax = pts.Max(Function(p) p.Y)
                            LineRenderer.FillPolygon(0, 0, fill, pts.Length - 1, pts, bounds, canvas)
                        End Sub
        Dim Outline = Sub(pts() As Point, l As ChartStructures.LineGroupsStructure)
                          For n As Integer = 0 To pts.Length - 1
                              Dim q As Point = pts((n + 1) Mod pts.Length)
                              LineRenderer.DrawLine(2, pts(n).X, pts(n).Y, q.X, q.Y, l, canvas)
                          Next n
                      End Sub
        Dim Rect = Function(g1 As Integer, g2 As Integer, v1 As Integer, v2 As Integer) New Point() {Pt(g1, v1), Pt(g2, v1), Pt(g2, v2), Pt(g1, v2)}

        For i = firstGroup To lastGroup
            center = GPix(i)
            half = CInt(Math.Abs(GPix(i + 0.5) - center) * B.Box.PercentWidth / 100)
            With Box(i)
                Select Case part
                    Case _POrder.Curve
                        If B.Box.ShowBoxPlot = 1 And B.Box.Side IsNot Nothing Then
                            Dim side As BoxPlotParmsHalfStructure = B.Box.Side(0)
                            Dim r() As Point = Rect(center - half, center + half, VPix(.Q25), VPix(.Q75))
                            If side.ShowBoxFill = 1 Then FillShape(r, FillOf(side.BoxFill, i))
                            If side.ShowBoxBorder = 1 Then Outline(r, side.BorderLine.Line)
                            If side.ShowWhisker = 1 Then
                                Along(center, VPix(.LowerAdjacent), VPix(.Q25), side.Whisker.Line)
                                Along(center, VPix(.Q75), VPix(.UpperAdjacent), side.Whisker.Line)
                            End If
                            If side.ShowCrossbar = 1 Then
                                Dim cb As Integer = CInt(half * side.CrossbarPct / 100)
                                Across(center - cb, center + cb, VPix(.LowerAdjacent), side.Crossbar.Line)
                                Across(center - cb, center + cb, VPix(.UpperAdjacent), side.Crossbar.Line)
                            End If
                            ' Points beyond the adjacent values are outliers; beyond the severe limits, severe ones.
                            For k = 1 To B.PD.N
                                If Gp(k) <> i Then Continue For
                                Dim v As Double = PY(iUse(k))
                                Dim p As Point = Pt(center, VPix(v))
                                If v > .UpperSevere Or v < .LowerSevere Then
                                    If side.ShowSevereOutliers = 1 Then LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(1, side.OutlierSevereSymbols), p.X, p.Y, g)
                                ElseIf v > .UpperAdjacent Or v < .LowerAdjacent Then
                                    If side.ShowMildOutliers = 1 Then LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(1, side.OutlierMildSymbols), p.X, p.Y, g)
                                End If
                            Next k
                        End If
                        If B.Density.ShowDensity = 1 And Density1 IsNot Nothing AndAlso i <= Density1.GetUpperBound(0) AndAlso Density.NumDensities > 1 Then
                            ' The trace is mirrored about the group centre; a density of 1 reaches the edge of the slot.
                            Dim dHalf As Integer = CInt(Math.Abs(GPix(i + 0.5) - center) * B.Density.PercentWidth / 100)
                            Dim n As Integer = Math.Min(Density.NumDensities, Density1.GetUpperBound(1))
                            Dim trace(2 * n - 1) As Point
                            For j = 1 To n
                                Dim vp As Integer = VPix(Density.XMin + (Density.XMax - Density.XMin) * (j - 1) / (n - 1))
                                trace(j - 1) = Pt(center + CInt(dHalf * Density1(i, j).U), vp)
                                trace(2 * n - j) = Pt(center - CInt(dHalf * Density1(i, j).U), vp)
                            Next j
                            If B.Density.ShowFill = 1 Then FillShape(trace, FillOf(B.Density.Fill, i))
                            If B.Density.ShowBorder = 1 Then Outline(trace, B.Density.Border.Line)
                        End If
                        If B.ErrBar.ShowErrorBar = 1 AndAlso B.ErrBar.ErrLow IsNot Nothing AndAlso i <= B.ErrBar.ErrLow.GetUpperBound(0) Then
                            If B.ErrBar.ShowLine = 1 Then Along(center, VPix(B.ErrBar.ErrLow(i)), VPix(B.ErrBar.ErrHigh(i)), B.ErrBar.Line.Line)
                            If B.ErrBar.ShowCrossBar = 1 Then
                                Dim cb As Integer = CInt(half * B.ErrBar.CrossbarPercentWidth / 100)
                                Across(center - cb, center + cb, VPix(B.ErrBar.ErrLow(i)), B.ErrBar.Line.Line)
                                Across(center - cb, center + cb, VPix(B.ErrBar.ErrHigh(i)), B.ErrBar.Line.Line)
                            End If
                            If B.ErrBar.ShowSymbol = 1 Then
                                Dim p As Point = Pt(center, VPix(B.ErrBar.Mean(i)))
                                LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(i, B.ErrBar.Sym), p.X, p.Y, g)
                            End If
                        End If
                    Case _POrder.Bands
                        If B.PTile.ShowPercentilePlot = 1 And B.PTile.Segments IsNot Nothing Then
                            For j = 1 To B.PTile.NumSegments
                                With B.PTile.Segments(j)
                                    If .Active <> 1 OrElse .LowerQ Is Nothing OrElse i > .LowerQ.GetUpperBound(0) Then Continue For
                                    Dim w As Integer = CInt(half * .PercentWidth / 100)
                                    Dim r() As Point = Rect(center - w, center + w, VPix(.LowerQ(i)), VPix(.UpperQ(i)))
                                    FillShape(r, FillOf(.FillGroups, i))
                                    Outline(r, B.PTile.OutLine.Line)
                                End With
                            Next j
                        End If
                    Case _POrder.Histo
                        ' One bar per distinct value, as long (from the group centre) as the share of the group's points at that value.
                        If B.HP.Active = 1 And B.HP.U IsNot Nothing Then
                            Dim total As Integer = 0
                            For k = 1 To B.PD.N
                                If Gp(k) = i Then total += 1
                            Next k
                            If total = 0 Then Continue For
                            ' Each point counts toward the bar nearest its value.
                            Dim counts(B.HP.NumUniques) As Integer
                            For k = 1 To B.PD.N
                                If Gp(k) <> i Then Continue For
                                Dim nearest As Integer = 1
                                For j = 2 To B.HP.NumUniques
                                    If Math.Abs(PY(iUse(k)) - B.HP.U(j)) < Math.Abs(PY(iUse(k)) - B.HP.U(nearest)) Then nearest = j
                                Next j
                                If B.HP.NumUniques > 0 Then counts(nearest) += 1
                            Next k
                            For j = 1 To B.HP.NumUniques
                                If counts(j) = 0 Then Continue For
                                Dim vp As Integer = VPix(B.HP.U(j))
                                Dim r() As Point = Rect(center, center + CInt(2 * half * counts(j) / total), vp - 1, vp + 1)
                                FillShape(r, FillOf(B.HP.Histo.FillG, i))
                            Next j
                        End If
                    Case _POrder.Median
                        If B.Box.ShowMedianLine = 1 Then Across(center - half, center + half, VPix(.Q50), B.MedianLine.Line)
                        If B.Box.ShowMedianSymbol = 1 Then
                            Dim p As Point = Pt(center, VPix(.Q50))
                            LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(i, B.MedianSymbols), p.X, p.Y, g)
                        End If
                    Case _POrder.Means
                        Dim pm As Point = Pt(center, VPix(.Mean))
                        LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(i, B.ErrBar.Sym), pm.X, pm.Y, g)
                    Case _POrder.Lines
                        ' Each group is joined to the one before it: medians with ConnectBetween50, means with ConnectBetweenMeans.
                        If i > firstGroup Then
                            Dim p1, p2 As Point
                            If B.Box.ShowConnectBetween50 = 1 Then
                                p1 = Pt(prevCenter, VPix(Box(i - 1).Q50)) : p2 = Pt(center, VPix(.Q50))
                                LineRenderer.DrawLine(2, p1.X, p1.Y, p2.X, p2.Y, B.Box.ConnectBetween50.Line, g)
                            End If
                            If B.Box.ShowConnectBetweenMeans = 1 Then
                                p1 = Pt(prevCenter, VPix(Box(i - 1).Mean)) : p2 = Pt(center, VPix(.Mean))
                                LineRenderer.DrawLine(2, p1.X, p1.Y, p2.X, p2.Y, B.Box.ConnectBetweenMeans.Line, g)
                            End If
                        End If
                    Case _POrder.Ext
                        Dim slot As Integer = CInt(Math.Abs(GPix(i + 0.5) - center))
                        If B.Box.ShowMedianExtension = 1 Then Across(center - slot, center + slot, VPix(.Q50), B.MedianLine.Line)
                    Case _POrder.DotPlot
                        ' With jitter on, the points of a group spread across PercentJitterWidth percent of the slot.
                        Dim spread As Integer = If(B.Box.Jitter = 1, CInt(half * B.Box.PercentJitterWidth / 100), 0)
                        Dim m As Integer = 0
                        For k = 1 To B.PD.N
                            If Gp(k) <> i Then Continue For
                            m += 1
                            Dim offset As Integer = If(spread = 0, 0, ((m * 37) Mod (2 * spread + 1)) - spread)
                            Dim p As Point = Pt(center + offset, VPix(PY(iUse(k))))
                            LineRenderer.DrawSymbol(LineRenderer.GetCurrentSymbol(i, B.DotPlot), p.X, p.Y, g)
                        Next k
                End Select
            End With
            prevCenter = center
        Next i
    End Sub

End Module
End Namespace
