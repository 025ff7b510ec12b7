Namespace Charting
Partial Module AxisGeometry

    ''' <summary>
    ''' The lines of groups 1 to numGroups: each a copy of line (its settings, no end points yet) drawn in
    ''' its group's pen, symbols(group).PN, where symbols holds that group.
    ''' </summary>
    Public Sub InitLineTypes(ByVal line As ChartStructures.LineType, ByRef lines() As ChartStructures.LineType, ByVal numGroups As Integer, ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType)
        ReDim lines(Math.Max(1, numGroups))
        For grp As Integer = 1 To numGroups
            lines(grp) = CType(line.Clone, ChartStructures.LineType)
            lines(grp).ID = grp
            lines(grp).X0 = 0 : lines(grp).Y0 = 0 : lines(grp).X1 = 0 : lines(grp).Y1 = 0
            If symbols IsNot Nothing AndAlso grp <= symbols.GetUpperBound(0) Then lines(grp).PN = CType(symbols(grp).PN.Clone, ChartStructures.PenType)
        Next grp
    End Sub

End Module
End Namespace
