Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' Dot-plot legend entries for one pass of LegendLayout.LayoutEntry: each shown group in the
    ''' legend's group order, up to groupCount, with its dot symbol and the group name (or the custom label).
    ''' </summary>
    Friend Sub DrawDotPlotEntries(ByVal pass As Integer, ByVal groupCount As Integer, ByVal symbols As ChartStructures.SymbolGroupsStructure, ByVal labels As String(), ByRef legend As ChartStructures.LegendType, ByRef g As Drawing.Graphics)
        Dim column As Integer = 0
        Dim group As Integer
        Dim symbol As ChartStructures.SymbolStructure
        Dim entryText As String
        For i As Integer = 1 To legend.NumGLab
            group = legend.GroupOrder(i)
            If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup And group <= groupCount Then
                symbol = LineRenderer.GetCurrentSymbol(group, symbols)
                If legend.GLab(group).CustomLabel = 0 And labels IsNot Nothing AndAlso group <= labels.GetUpperBound(0) Then
                    entryText = labels(group)
                Else
                    entryText = legend.GLab(group).TxT.Text
                End If
                LegendLayout.LayoutEntry(0, pass, group, column, entryText, legend, symbol, g)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Error-bar legend entries: filled bars show as the group fills (as the box and density
    ''' entries do), otherwise the groups show with the error bar's centre symbol.
    ''' </summary>
    Friend Sub DrawErrorBarEntries(ByVal pass As Integer, ByVal formType As _FormType, ByVal groupCount As Integer, ByVal errBar As ErrorBarStructure, ByVal labels As String(), ByRef legend As ChartStructures.LegendType, ByRef g As Drawing.Graphics)
        If errBar.ShowFill = 1 Then
            DrawGroupEntries(pass, formType, groupCount, errBar.Fill, errBar.Fill, labels, legend, g)
        Else
            DrawDotPlotEntries(pass, groupCount, errBar.Sym, labels, legend, g)
        End If
    End Sub

    ''' <summary>
    ''' Percentile legend entries, in the legend's second label set: one per active band (segment
    ''' 1 to NumSegments), drawn as a square in the band's fill and labelled with the band's upper percentile.
    ''' </summary>
    Friend Sub DrawPercentileEntries(ByVal pass As Integer, ByRef plot As BoxPlotStructure, ByRef g As Drawing.Graphics)
        Dim column As Integer = 0
        Dim symbol As ChartStructures.SymbolStructure
        If plot.PTile.Segments Is Nothing Or plot.Legend.TLab Is Nothing Then Exit Sub
        For s As Integer = 1 To Math.Min(plot.PTile.NumSegments, plot.Legend.TLab.GetUpperBound(0))
            With plot.PTile.Segments(s)
                If .Active = 1 And plot.Legend.TLab(s).Show <> 0 Then
                    symbol = LineRenderer.GetCurrentSymbol(1, plot.DotPlot)
                    If .FillGroups.Group IsNot Nothing Then symbol.Fill = CType(.FillGroups.Group(If(.FillGroups.Group.Length > 1, 1, 0)).Fill.Clone, ChartStructures.FillStructure)
                    LegendLayout.LayoutEntry(1, pass, s, column, .UpperBoundary.ToString & "%", plot.Legend, symbol, g)
                End If
            End With
        Next s
    End Sub

End Module
End Namespace
