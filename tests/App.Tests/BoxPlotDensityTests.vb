Imports Charting

Public Class BoxPlotDensityTests
    <Fact>
    Public Sub DensityTraceOfEachGroupPeaksAtOneOverItsOwnValues()
        ' Group 1 holds 1 and 2, group 2 holds 8 and 9, on an axis from 0 to 10 traced at 0, 1, ..., 10.
        Dim bpd As New BoxPlotModule.BoxPlotStructure
        ChartHelpers.InitializeAxes(3, bpd.Axis)
        bpd.Meta.LoNum = 0
        bpd.Axis(0).Ref.Minimum = 0
        bpd.Axis(0).Ref.Maximum = 10
        bpd.PD.N = 4
        bpd.PD.NumGroups = 2
        bpd.Density.ShowDensity = 1
        bpd.Density.IntWidthMethod = 0
        bpd.Density.NumCalcPoints = 11
        Dim values() As Double = {0, 1, 2, 8, 9}
        Dim order() As Integer = {0, 1, 2, 3, 4}
        Dim groups() As Integer = {0, 1, 1, 2, 2}
        Dim trace As ChartStructures.DensityTraceType
        Dim points(,) As RangeDefinitions.DensityPoint = Nothing
        Dim box() As ChartStructures.FiveNumberSummaryType = Nothing
        BoxPlotModule.ComputeDensities(bpd, Nothing, values, order, groups, trace, points, box)

        ' Point j sits at j - 1; each group's trace is scaled to a peak of 1, reached between its
        ' two values (at 1 and 2, or 8 and 9), and is far lower over the other group.
        Assert.Equal(1.0, points(1, 2).U, 9)
        Assert.Equal(1.0, points(1, 3).U, 9)
        Assert.Equal(1.0, points(2, 9).U, 9)
        Assert.True(points(1, 10).U < 0.01)
        Assert.True(points(2, 2).U < 0.01)
    End Sub
End Class
