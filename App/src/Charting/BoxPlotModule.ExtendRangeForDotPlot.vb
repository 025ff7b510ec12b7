Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ' Each part of a box-plot chart that draws raw values widens the numeric range to the lowest
    ' and highest of them. iUse lists the PY indices in ascending order of value, so iUse(1) and
    ' iUse(B.PD.N) are the smallest and largest points (as in ExtendRangeForErrorBars).

    ''' <summary>The dot plot draws every raw point.</summary>
    Private Sub ExtendRangeForDotPlot(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PY As Double(), ByRef iUse As Integer())
        If B.Box.ShowDotPlot <> 1 Or B.PD.N < 1 Then Exit Sub
        If PY(iUse(B.PD.N)) > Max Then Max = PY(iUse(B.PD.N))
        If PY(iUse(1)) < Min Then Min = PY(iUse(1))
    End Sub

    ''' <summary>The high-density plot draws a horizontal bar at each raw value.</summary>
    Private Sub ExtendRangeForHorizontal(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PY As Double(), ByRef iUse As Integer())
        If B.HP.Active <> 1 Or B.PD.N < 1 Then Exit Sub
        If PY(iUse(B.PD.N)) > Max Then Max = PY(iUse(B.PD.N))
        If PY(iUse(1)) < Min Then Min = PY(iUse(1))
    End Sub

    ''' <summary>The median line or symbol of a box or percentile plot; the median of each group lies within the raw values.</summary>
    Private Sub ExtendRangeForMedian(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PY As Double(), ByRef iUse As Integer())
        If B.Box.ShowMedianLine <> 1 And B.Box.ShowMedianSymbol <> 1 Then Exit Sub
        If B.Box.ShowBoxPlot <> 1 And B.PTile.ShowPercentilePlot <> 1 Then Exit Sub
        If B.PD.N < 1 Then Exit Sub
        If Math.Abs(Max) = 1.7E+308 Then If PY(iUse(B.PD.N)) > Max Then Max = PY(iUse(B.PD.N))
        If Math.Abs(Min) = 1.7E+308 Then If PY(iUse(1)) < Min Then Min = PY(iUse(1))
    End Sub

    ''' <summary>The lines that connect the group means, when shown: the means lie within the raw values.</summary>
    Private Sub ExtendRangeForMeanLine(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PY As Double(), ByRef iUse As Integer())
        If B.Box.ShowConnectBetweenMeans <> 1 And B.Box.ShowConnectWithinMeans <> 1 Then Exit Sub
        If B.PD.N < 1 Then Exit Sub
        If Math.Abs(Max) = 1.7E+308 Then If PY(iUse(B.PD.N)) > Max Then Max = PY(iUse(B.PD.N))
        If Math.Abs(Min) = 1.7E+308 Then If PY(iUse(1)) < Min Then Min = PY(iUse(1))
    End Sub

End Module
End Namespace
