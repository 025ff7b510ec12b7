Namespace Charting
Partial Module LegendLayout

    ''' <summary>
    ''' Adds to count the legend's symbol labels that will show: a shown label whose extra symbol is
    ''' active and placed at a numeric location (as DrawExtraSymbolEntries draws them).
    ''' </summary>
    Public Sub CountActiveSymbols(ByRef count As Integer, ByRef legend As ChartStructures.LegendType, ByRef extraSymbols As ChartStructures.SymbolGroupsStructure)
        For index As Integer = 1 To legend.NumSLab
            With extraSymbols.Ref(index)
                If legend.SLab(index).Show <> 0 And .Active = 1 AndAlso IsNumeric(.LocationX) AndAlso IsNumeric(.LocationY) Then
                    count = count + 1
                End If
            End With
        Next index
    End Sub

End Module
End Namespace
