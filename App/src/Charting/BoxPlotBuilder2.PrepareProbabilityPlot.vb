Namespace Charting
Partial Friend NotInheritable Class BoxPlotBuilder2

    ''' <summary>
    ''' The step before the two probability plots. What it did is not in the files and cannot be
    ''' told from its caller: by this point everything the plots read is already set (each group's
    ''' values sorted in slots 1 to N, the counts in _rankOrder, the titles in _outputLineOne and
    ''' _outputLineTwo, the metafile list in _minColumn/_seriesNames), so it does nothing.
    ''' </summary>
    Private Sub PrepareProbabilityPlot()
    End Sub

End Class
End Namespace
