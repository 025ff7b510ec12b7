Namespace Charting
Partial Module LineRenderer

    ''' <summary>The fill format of group groupIndex of the fill groups (see the overload without a group).</summary>
    Friend Function ResolveFormat(ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure) As ChartStructures.FillFormatStructure
        fillGroups.Grp = groupIndex
        Return ResolveFormat(fillGroups)
    End Function

    ''' <summary>The fill format of group groupIndex, as GetFillFormat gives it with the symbol groups.</summary>
    Friend Function GetFillFormat(ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure) As ChartStructures.FillFormatStructure
        fillGroups.Grp = groupIndex
        Return GetFillFormat(fillGroups, symbolGroups)
    End Function

    ''' <summary>The fill format of group groupIndex, as GetFillFormat gives it with two line groups.</summary>
    Friend Function GetFillFormat(ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal firstLines As ChartStructures.LineGroupsStructure, ByVal secondLines As ChartStructures.LineGroupsStructure) As ChartStructures.FillFormatStructure
        fillGroups.Grp = groupIndex
        Return GetFillFormat(fillGroups, firstLines, secondLines)
    End Function

    ''' <summary>The fill format of group groupIndex, as GetFillFormat gives it with three line groups.</summary>
    Friend Function GetFillFormat(ByVal groupIndex As Integer, ByVal fillGroups As ChartStructures.FillGroupsStructure, ByVal firstLines As ChartStructures.LineGroupsStructure, ByVal secondLines As ChartStructures.LineGroupsStructure, ByVal thirdLines As ChartStructures.LineGroupsStructure) As ChartStructures.FillFormatStructure
        fillGroups.Grp = groupIndex
        Return GetFillFormat(fillGroups, firstLines, secondLines, thirdLines)
    End Function

    ''' <summary>The line format of group groupIndex, its fill from the fill groups (see the overload without a group).</summary>
    Friend Function GetLineFormat(ByVal groupIndex As Integer, ByVal lineGroups As ChartStructures.LineGroupsStructure, ByVal fillSource As ChartStructures.FillGroupsStructure) As ChartStructures.LineStructure
        lineGroups.Grp = groupIndex
        Return GetLineFormat(lineGroups, fillSource)
    End Function

End Module
End Namespace
