Imports System.Drawing

Namespace Charting
Partial Module LineRenderer

    ''' <summary>
    ''' A round point mark size pixels across, in the line format's fill and transparency, centred
    ''' on the data point (x to xEnd, y) through the meta's slopes and intercepts; a point outside
    ''' the plot's range is not drawn.
    ''' </summary>
    Friend Sub DrawPointSymbol(ByVal x As Double, ByVal xEnd As Double, ByVal size As Double, ByVal y As Double, ByVal lineFormat As ChartStructures.LineStructure, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        If Not IsInPlotArea(x, y, meta) Then Exit Sub
        Dim cx As Single = CSng((x + xEnd) / 2 * meta.Slope(meta.iX) + meta.Intercept(meta.iX))
        Dim cy As Single = CSng(y * meta.Slope(meta.iY) + meta.Intercept(meta.iY))
        Dim color As Color = Color.FromArgb(ChartAxisHelpers.GetFillArgb(lineFormat.Fill))
        Using brush As New SolidBrush(Color.FromArgb(AxisRangeCalculator.TransparencyToAlpha(lineFormat.Transparency), color))
            g.FillEllipse(brush, CSng(cx - size / 2), CSng(cy - size / 2), CSng(size), CSng(size))
        End Using
    End Sub

    ''' <summary>The symbol of group groupIndex (see the overload without a group).</summary>
    Friend Function GetSymbolFromLineGroups(ByVal groupIndex As Integer, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, ByVal lineGroups As ChartStructures.LineGroupsStructure) As ChartStructures.SymbolStructure
        symbolGroups.Grp = groupIndex
        Return GetSymbolFromLineGroups(symbolGroups, lineGroups)
    End Function

End Module
End Namespace
