Namespace Charting
Partial Module LineRenderer

    ''' <summary>A symbol drawn at pcntSize percent of its own size (100 keeps it).</summary>
    Friend Sub DrawSymbol(ByVal symbol As ChartStructures.SymbolStructure, ByVal centerX As Single, ByVal centerY As Single, ByVal pcntSize As Integer, ByRef gfx As Graphics)
        symbol.PcntSize = CInt(symbol.PcntSize * pcntSize / 100)
        DrawSymbol(symbol, centerX, centerY, gfx)
    End Sub

    ''' <summary>The fill format of group groupIndex, as GetFillFormat gives it for the fill groups' current group.</summary>
    Friend Function GetFillFormat(ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure) As ChartStructures.FillFormatStructure
        fillGroups.Grp = groupIndex
        Return GetFillFormat(fillGroups, lineGroups, symbolGroups)
    End Function

    ''' <summary>ClipPolygonToAxis bounded by the plot's own range (the bounds left out).</summary>
    Friend Sub ClipPolygonToAxis(ByVal Axis As BRAVATRO.Enums._Ax, ByVal TotalPts As Integer, ByVal X() As Double, ByVal Y() As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
        ClipPolygonToAxis(Axis, TotalPts, X, Y, -1.7E+308, -1.7E+308, -1.7E+308, -1.7E+308, Shade, MetaVar, g)
    End Sub

    ''' <summary>
    ''' The band between two curves over the same X values 1 to count (lower Y1, upper Y2), bounded by
    ''' the plot's own range.
    ''' </summary>
    Friend Sub DrawBand(ByVal count As Integer, ByVal X() As Double, ByVal Y1() As Double, ByVal Y2() As Double, ByVal Shade As ChartStructures.FillFormatStructure, ByVal MetaVar As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
        DrawBand(count, count, X, Y1, X, Y2, -1.7E+308, -1.7E+308, -1.7E+308, -1.7E+308, Shade, MetaVar, g)
    End Sub

    ''' <summary>
    ''' A residual's segment from (x1, y1) to (x2, y2), values on the axis scales, drawn in its line
    ''' format and cut to the axis box.
    ''' </summary>
    Friend Sub DrawResidualSegment(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal lineFormat As ChartStructures.LineStructure, ByVal meta As ChartStructures.MetaType, ByRef g As System.Drawing.Graphics)
        Dim result, cx1, cy1, cx2, cy2 As Integer
        If ProbPlotConverter.HasMissing(x1, x2, y1, y2) Then Exit Sub
        ChartHelpers.ClipSegmentToBounds(CInt(x1 * meta.Slope(meta.iX) + meta.Intercept(meta.iX)), CInt(y1 * meta.Slope(meta.iY) + meta.Intercept(meta.iY)),
                                         CInt(x2 * meta.Slope(meta.iX) + meta.Intercept(meta.iX)), CInt(y2 * meta.Slope(meta.iY) + meta.Intercept(meta.iY)),
                                         meta.AxisLoc(0), meta.AxisLoc(2), meta.AxisLoc(1), meta.AxisLoc(3), result, cx1, cy1, cx2, cy2)
        If result >= 0 Then DrawSimpleLine(3, cx1, cy1, cx2, cy2, lineFormat, g)
    End Sub

End Module
End Namespace
