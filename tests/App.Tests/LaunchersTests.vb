Imports Charting

<Collection("Chart defaults")>
Public Class LaunchersTests
    ' The late-bound report window RunPieChart writes its note into.
    Public Class NotesHolder
        Public Property RichTextBox1 As New System.Windows.Forms.RichTextBox
    End Class

    <Fact>
    Public Sub PieChartSlicesSweepTheirShareFromTwelveOClock_Layout89NotInFiles()
        ChartMetafileTests.LoadChartDefaults()
        Dim values() As Double = {0, 25, 25, 50}
        Dim names() As String = {"", "A", "B", "C"}
        Dim labels As ChartStructures.LabelSubstitutesType
        labels.SetDefaults()
        Dim files() As String = Nothing
        Dim count As Integer = 0
        Dim variables(1) As PlotData.VariableInfo
        variables(0).Values = {0}
        variables(1).Values = {""}
        ' The slices as the step before the chart leaves them; records 0 and 1 hold the edit flag and settings.
        Dim launcher As New PieChartLauncher
        SetField(launcher, "sliceCount", 3)
        SetField(launcher, "predictedSums", values)
        SetField(launcher, "pieStrings", names)
        SetField(launcher, "labelSubstitutes", labels)
        SetField(launcher, "rowIndex", 0)
        SetField(launcher, "columnIndex", 1)
        SetField(launcher, "reportObject", New NotesHolder)
        Using panel As New BRAVATRO.PanelFrm()
            launcher.Run(89, variables, panel)
        End Using
        count = CInt(GetField(launcher, "sheetCount"))
        files = CType(GetField(launcher, "labelsExtra"), String())
        Try
            Assert.Equal(1, count)
            Assert.True(IO.File.Exists(files(1)))
        Finally
            FileHelpers.DeleteFile(files(1))
        End Try

        ' Shares 1/4, 1/4, 1/2 of 100: sweeps 90, 90 and 180 degrees; the default start angle 90 puts the
        ' first slice at 360 - 90 = 270 (straight up, clockwise), the next ones where the last ended.
        Dim pie As ChartStructures.PieChartType
        pie.Load("")
        pie.PD.N = 3
        Dim slices(3) As ChartStructures.PieArrayType
        For k As Integer = 1 To 3
            slices(k).Y = values(k)
        Next
        Dim starts() As Single = Nothing, sweeps() As Single = Nothing
        PieChartRenderer.ComputeSliceAngles(pie, slices, starts, sweeps)
        Assert.Equal({90.0F, 90.0F, 180.0F}, sweeps.Skip(1).ToArray())
        Assert.Equal({270.0F, 360.0F, 450.0F}, starts.Skip(1).ToArray())
        ' The other direction mirrors them about the start: 270 - 90 = 180, then 90, then -90.
        pie.PD.SliceDirection = 1
        PieChartRenderer.ComputeSliceAngles(pie, slices, starts, sweeps)
        Assert.Equal({180.0F, 90.0F, -90.0F}, starts.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub SurfacePlotHandsItsGridToTheChart_Layout92NotInFiles()
        ChartMetafileTests.LoadChartDefaults()
        ' A 2 by 2 grid given in shuffled rows: Z = X + 10 Y.
        Dim xyz(4) As ChartStructures.PlotArrayType
        Dim points(,) As Double = {{2, 1, 12}, {1, 1, 11}, {2, 3, 32}, {1, 3, 31}}
        For r As Integer = 1 To 4
            xyz(r).X = points(r - 1, 0) : xyz(r).Y = points(r - 1, 1) : xyz(r).Z = points(r - 1, 2)
        Next
        Dim labels As ChartStructures.LabelSubstitutesType
        labels.SetDefaults()
        Dim files() As String = Nothing
        Dim count As Integer = 0
        ' The rows as the step before the chart leaves them; records 0 and 1 hold the edit flag and settings.
        Dim records(1) As PlotData.VariableInfo
        records(0).Values = {0}
        records(1).Values = {""}
        Dim launcher As New SurfacePlotLauncher
        SetField(launcher, "validRowsCount", 4)
        SetField(launcher, "plotArray", xyz)
        SetField(launcher, "labelSubstitutes", labels)
        SetField(launcher, "rowIndex", 0)
        SetField(launcher, "columnIndex", 1)
        Using panel As New BRAVATRO.PanelFrm()
            launcher.Run(92, records, panel)
        End Using
        count = CInt(GetField(launcher, "graphNumber"))
        files = CType(GetField(launcher, "outputLines"), String())
        Try
            Assert.Equal(1, count)
            Assert.True(New IO.FileInfo(files(1)).Length > 0)
        Finally
            FileHelpers.DeleteFile(files(1))
        End Try

        ' The surface's grid: X across (1, 2), Y in depth (1, 3), each point at its Z.
        Dim chart As New Nevron.Chart.NChart
        SurfacePlot3DInputs.AddSurfaceSeries(4, xyz, chart)
        Dim surface As Nevron.Chart.NMeshSurfaceSeries = CType(chart.Series(0), Nevron.Chart.NMeshSurfaceSeries)
        Assert.Equal(11.0, surface.Data.GetValue(0, 0))
        Assert.Equal(12.0, surface.Data.GetValue(1, 0))
        Assert.Equal(31.0, surface.Data.GetValue(0, 1))
        Assert.Equal(32.0, surface.Data.GetValue(1, 1))
    End Sub
End Class
