Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>
    ''' Draws one line plot of the given kind from lineData (numPlots points), through the edit
    ''' dialog when the record at editIndex asks for it; the plot settings string is the record at
    ''' inStringIndex, the metafile name is added to metaFileNames. The default title note is used.
    ''' </summary>
    Friend Sub Render(ByVal plotKind As PlotKind, ByVal numPlots As Integer, ByRef lineData() As ChartStructures.LinePlotLineDataType, ByRef labels As ChartStructures.LabelSubstitutesType, _
        ByVal inStringIndex As Integer, ByVal editIndex As Integer, ByRef numMetaFiles As Integer, ByRef metaFileNames() As String, ByRef variables() As PlotData.VariableInfo, ByVal panel As BRAVATRO.PanelFrm)
        ShowKMPlotDialog(plotKind, 0, numPlots, lineData, labels, numMetaFiles, metaFileNames, editIndex, inStringIndex, variables, panel, "")
    End Sub

End Module
End Namespace
