Imports System.Drawing

Namespace Charting
Partial Module LineRenderer

    ''' <summary>The symbol of group groupIndex with its fill from the fill groups (see the overload without a group).</summary>
    Friend Function GetSymbolWithFill(ByVal groupIndex As Integer, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, ByVal fillGroups As ChartStructures.FillGroupsStructure) As ChartStructures.SymbolStructure
        symbolGroups.Grp = groupIndex
        fillGroups.Grp = groupIndex
        Return GetSymbolWithFill(symbolGroups, fillGroups)
    End Function

    ''' <summary>The symbol of group groupIndex, filled from the fill groups, centred on the pixel (x, y).</summary>
    Friend Sub DrawSymbol(ByVal groupIndex As Integer, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal x As Single, ByVal y As Single, ByVal meta As ChartStructures.MetaType, ByRef g As Graphics)
        DrawSymbol(GetSymbolWithFill(groupIndex, symbolGroups, fillGroups), x, y, g)
    End Sub

End Module
End Namespace
