Namespace Charting
Partial Module Tolerances
    ''' <summary>
    ''' Loads the defaults that every new chart copies: the groups' colors (GroupSizeTable, groups 0 to
    ''' GroupTypeCount), then the fill list, the symbol color and shape lists and the two line lists, each
    ''' read from the stored settings (built from the group colors and stored when none are there).
    ''' The data window calls it as it loads.
    ''' </summary>
    Public Sub LoadChartDefaults()
        ' The groups' colors are those of the default symbols (SymbolList.LoadDefaultColors), repeated
        ' past group 8; group 0 takes the color of group 1.
        Dim groupColors() As Integer = {-7602176, -15925108, -15692800, -11140980, -7583744, -4935168, -16743284, -7602057}
        GroupTypeCount = 101
        ReDim GroupSizeTable.Sizes(GroupTypeCount)
        For i As Integer = 0 To GroupTypeCount
            GroupSizeTable.Sizes(i) = Color.FromArgb(groupColors(Math.Max(i - 1, 0) Mod groupColors.Length))
        Next
        FillLists.LoadDefault()
        GroupTemplates.LoadSettings()
        AltGroupTemplates.LoadShapes()
        GroupChangeLines.LoadLines()
        GroupMarkers.LoadAltLines()
    End Sub
End Module
End Namespace
