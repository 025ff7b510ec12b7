Namespace Charting
Partial Module ListParser

    ''' <summary>
    ''' Gives plot number plotNumber the texts of its analysis row: the title above the plot (Title1 of the top),
    ''' the subtitle under it (Title2 of the top), the footnote below the plot (Title2 of the bottom) and the
    ''' axis labels (X on the bottom axis, Y on the left one). Texts the row leaves empty keep the plot's own.
    ''' </summary>
    Public Sub ParsePlotSettings(ByVal plotNumber As Integer, ByRef plots() As ChartStructures.ScatterPlotType, ByRef plotIn As PlotData.ScatPlotInType, ByRef variables() As PlotData.VariableInfo, ByRef row As PlotData.AnalysisRow)
        With plots(plotNumber)
            If Not String.IsNullOrEmpty(row.Title) Then .Labs.Title1(2).Text = row.Title
            If Not String.IsNullOrEmpty(row.SubTitle) Then .Labs.Title2(2).Text = row.SubTitle
            If Not String.IsNullOrEmpty(row.Footnote) Then .Labs.Title2(3).Text = row.Footnote
            If Not String.IsNullOrEmpty(row.XLabel) Then .Axis(3).Label.Text = row.XLabel
            If Not String.IsNullOrEmpty(row.YLabel) Then .Axis(0).Label.Text = row.YLabel
        End With
    End Sub

End Module
End Namespace
