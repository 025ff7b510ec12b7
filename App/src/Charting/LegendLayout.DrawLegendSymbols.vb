Namespace Charting
Partial Module LegendLayout

    ''' <summary>
    ''' The group entries of a legend drawn with one symbol for one pass of LayoutEntry: each shown
    ''' group in the legend's group order, with that symbol and the group's label text.
    ''' </summary>
    Friend Sub DrawLegendSymbols(ByVal pass As Integer, ByRef legend As ChartStructures.LegendType, ByRef symbol As ChartStructures.SymbolStructure, ByRef canvas As System.Drawing.Graphics)
        Dim column As Integer
        Dim group As Integer
        column = 0
        For g As Integer = 1 To legend.NumGLab
            group = legend.GroupOrder(g)
            If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup And legend.ShowGroups = 1 Then
                LayoutEntry(0, pass, group, column, legend.GLab(group).TxT.Text, legend, symbol, canvas)
            End If
        Next g
    End Sub

End Module
End Namespace
