Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' The legend entry of one control chart line (its label TLab(lineIndex)), drawn in the line's
    ''' first group format when the label is shown and the line is active; lines past the legend's
    ''' labels have no entry.
    ''' </summary>
    Private Sub DrawPlotLineEntry(ByVal pass As Integer, ByVal lineIndex As Integer, ByRef plotLine As ChartStructures.LineType, ByRef legend As ChartStructures.LegendType, ByRef gr As System.Drawing.Graphics)
        Dim column As Integer = 0
        If lineIndex > legend.NumTLab Then Exit Sub
        If legend.TLab(lineIndex).Show <> 0 And plotLine.Active <> 0 Then
            Dim lineFormat As ChartStructures.LineStructure = LineRenderer.GetLineFormat(1, plotLine.Line)
            LegendLayout.DrawLegendEntry(1, pass, lineIndex, column, legend.TLab(lineIndex).TxT.Text, True, True, legend, lineFormat, gr)
        End If
    End Sub

End Module
End Namespace
