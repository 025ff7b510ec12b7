Namespace Charting
Partial Module AxisGeometry

    ''' <summary>
    ''' Prepares the data bars of one side of a scatter plot for groups 0 to numGroups: each group's bar is the
    ''' side's bar, filled like the group's symbol when its fill type is not 0, and its border as a line group
    ''' running along the bar (direction 0: horizontal bars of the left and right sides, 1: vertical bars).
    ''' </summary>
    Public Sub SetupBarLines(ByVal direction As Integer, ByVal numGroups As Integer, ByVal dataBar As ChartStructures.BarType, ByRef bars() As ChartStructures.BarType, ByRef barLines() As ChartStructures.LineGroupsStructure, ByVal symbols As ChartStructures.SymbolGroupsStructure)
        ReDim bars(numGroups)
        ReDim barLines(numGroups)
        For grp As Integer = 0 To numGroups
            bars(grp) = CType(dataBar.Clone, ChartStructures.BarType)
            If dataBar.FillType <> 0 And grp > 0 Then
                bars(grp).Fill = CType(LineRenderer.GetCurrentSymbol(grp, symbols).Fill.Clone, ChartStructures.FillStructure)
            End If
            barLines(grp).Initialize(BRAVATRO.Enums._ObjectNumType.One, CType(direction, BRAVATRO.Enums._LineDirection), dataBar.BorderWidth, Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(dataBar.BorderColorTransparency), Color.FromArgb(dataBar.BorderColor)))
        Next grp
    End Sub

    ''' <summary>
    ''' Draws the data bar of one point from the side of the plot to the point: side 0 from the left edge
    ''' (xLeft), 1 to the right edge (xRight), 2 to the bottom edge (yBottom), 3 from the top edge (yTop). The bar
    ''' starts beyond half the axis line when that is shown, is as thick as the bar's width and centered on the
    ''' point, filled with the bar's fill and framed in its border line.
    ''' </summary>
    Public Sub DrawBar(ByVal side As Integer, ByVal grp As Integer, ByVal x As Integer, ByVal xLeft As Integer, ByVal xRight As Integer, ByVal y As Integer, ByVal yTop As Integer, ByVal yBottom As Integer, ByVal axisWidth As Integer, ByVal axisActive As Integer, ByVal dataBar As ChartStructures.BarType, ByVal bar As ChartStructures.BarType, ByVal barLine As ChartStructures.LineGroupsStructure, ByRef g As Graphics)
        Dim offset As Single = If(axisActive <> 0, axisWidth / 2.0F, 0)
        Dim half As Single = Math.Max(1, bar.Width) / 2.0F
        Dim box As RectangleF
        Select Case side
            Case 0
                box = RectangleF.FromLTRB(xLeft + offset, y - half, x, y + half)
            Case 1
                box = RectangleF.FromLTRB(x, y - half, xRight - offset, y + half)
            Case 2
                box = RectangleF.FromLTRB(x - half, y, x + half, yBottom - offset)
            Case Else
                box = RectangleF.FromLTRB(x - half, yTop + offset, x + half, y)
        End Select
        If box.Width <= 0 Or box.Height <= 0 Then Exit Sub
        Dim fill As ChartStructures.FillStructure = CType(bar.Fill.Clone, ChartStructures.FillStructure)
        fill.Bounds = box
        Dim brush As Brush = Nothing
        ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(bar.FillTransparency), 0, fill, brush)
        g.FillRectangle(brush, box)
        brush.Dispose()
        Dim border As ChartStructures.LineStructure = LineRenderer.GetLineFormat(barLine)
        If bar.BorderWidth > 0 Then
            Using pen As New Pen(Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(border.Transparency), border.Fill.SolidColor), bar.BorderWidth)
                g.DrawRectangle(pen, box.X, box.Y, box.Width, box.Height)
            End Using
        End If
    End Sub

End Module
End Namespace
