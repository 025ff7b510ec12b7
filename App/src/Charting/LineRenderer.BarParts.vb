Imports System.Drawing

Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' Fills one bar: from x1 to x2 across the group axis and from the base y1 to the value y2
    ''' along the value axis (x and y swap on a rotated chart), in group groupIndex's fill.
    ''' </summary>
    Friend Sub FillBar(ByVal rotated As Boolean, ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        Dim format As ChartStructures.FillFormatStructure = ResolveFormat(groupIndex, fillGroups)
        Dim left, right, top, bottom As Integer
        If rotated Then
            left = Math.Min(y1, y2) : right = Math.Max(y1, y2) : top = Math.Min(x1, x2) : bottom = Math.Max(x1, x2)
        Else
            left = Math.Min(x1, x2) : right = Math.Max(x1, x2) : top = Math.Min(y1, y2) : bottom = Math.Max(y1, y2)
        End If
        FillLegendArea(format.Transparency, format.Fill, left, right, top, bottom, g)
    End Sub

    ''' <summary>
    ''' The border of one bar: its two sides and its end at the value y2, open at the base y1
    ''' (side 2 a bar above its base, 3 one below, as the caller finds it), in group groupIndex's
    ''' line format with the fill groups' colours.
    ''' </summary>
    Friend Sub DrawBarBorder(ByVal rotated As Boolean, ByVal groupIndex As Integer, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal side As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        Dim points(3) As Point
        Dim bounds As ChartStructures.XYMinMaxType
        lineGroups.Grp = groupIndex
        fillGroups.Grp = groupIndex
        Dim lineFormat As ChartStructures.LineStructure = GetLineFormat(lineGroups, fillGroups)
        AxisGeometry.SetPoint(points(0), rotated, x1, y1, bounds)
        AxisGeometry.SetPoint(points(1), rotated, x1, y2, bounds)
        AxisGeometry.SetPoint(points(2), rotated, x2, y2, bounds)
        AxisGeometry.SetPoint(points(3), rotated, x2, y1, bounds)
        DrawPolyline(0, lineFormat, 3, points, bounds, meta, g)
    End Sub

    ''' <summary>The line through the bar means firstIndex to lastIndex, in group groupIndex's line format with the fill groups' colours.</summary>
    Friend Sub DrawConnectLine(ByVal firstIndex As Integer, ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal lastIndex As Integer, ByVal points() As Point, ByVal bounds As ChartStructures.XYMinMaxType, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        lineGroups.Grp = groupIndex
        fillGroups.Grp = groupIndex
        DrawPolyline(firstIndex, GetLineFormat(lineGroups, fillGroups), lastIndex, points, bounds, meta, g)
    End Sub

    ''' <summary>DrawConnectLine with the colours of the symbol groups (a dot chart).</summary>
    Friend Sub DrawConnectLine(ByVal firstIndex As Integer, ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, ByVal lastIndex As Integer, ByVal points() As Point, ByVal bounds As ChartStructures.XYMinMaxType, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        lineGroups.Grp = groupIndex
        symbolGroups.Grp = groupIndex
        DrawPolyline(firstIndex, GetLineFormat(lineGroups, symbolGroups), lastIndex, points, bounds, meta, g)
    End Sub

End Module
End Namespace
