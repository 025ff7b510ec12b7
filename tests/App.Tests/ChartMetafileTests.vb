Imports Charting

<Collection("Chart defaults")>
Public Class ChartMetafileTests
    ' The chart defaults as the data window loads them. Its first start builds the lists and stores them, knowing
    ' "nothing stored" by hidden string 5584, which must be a number; without the table the loader stops there, so
    ' the lists are stored here as that start would (from the group colors the loader set) and read back by it.
    Friend Shared Sub LoadChartDefaults()
        Try
            Tolerances.LoadChartDefaults()
        Catch ex As InvalidCastException
        End Try
        Tolerances.FillLists.SetDefaultFills() : Tolerances.FillLists.SaveFills()
        Tolerances.GroupTemplates.LoadDefaultColors() : Tolerances.GroupTemplates.SaveSymbols()
        Tolerances.AltGroupTemplates.LoadDefaultShapes() : Tolerances.AltGroupTemplates.SaveAltSymbols()
        Tolerances.GroupChangeLines.LoadDefaultLines() : Tolerances.GroupChangeLines.SaveLines()
        Tolerances.GroupMarkers.LoadDefaultAltLines() : Tolerances.GroupMarkers.SaveAltLines()
        Tolerances.LoadChartDefaults()
    End Sub

    ' Two groups: group 1 the first half of the values, group 2 the others.
    Private Shared Function TwoGroups(ByVal values() As Double, ByVal file As String) As BoxPlotModule.BoxPlotInStructure
        Dim d As New BoxPlotModule.BoxPlotInStructure
        d.SPL.NumRows = values.Length
        d.SPL.NumGroups = 2
        d.SPL.NumGrp1s = 2
        d.SPL.NumGrp2s = 1
        d.SPL.GroupName = {"", "A", "B"}
        d.SPL.Grp1Name = {"", "A", "B"}
        d.SPL.Grp2Name = {"", ""}
        d.SPL.MetaFileName = file
        ReDim d.XYData(values.Length)
        For i As Integer = 1 To values.Length
            d.XYData(i).Y = values(i - 1)
            d.XYData(i).F = 1
            d.XYData(i).Group = If(i <= values.Length \ 2, 1, 2)
            d.XYData(i).Grp1 = d.XYData(i).Group
            d.XYData(i).Grp2 = 1
            d.XYData(i).X = d.XYData(i).Group
        Next
        Return d
    End Function

    ' The top of the numeric axis of the box plot drawn (its metafile made) from the values, through the
    ' entry of the box-plot procedure (PlotReportBuilder, case 74): its input as the step before leaves it,
    ' record 0 holding the chart's settings (none: the defaults).
    Private Shared Function BoxPlotTop(ByVal values() As Double, ByVal file As String) As Double
        Dim d As BoxPlotModule.BoxPlotInStructure = TwoGroups(values, file)
        d.SPL.Formtype = BRAVATRO.Enums._FormType.BoxPlotFrm1
        Dim builder As New PlotReportBuilder
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        builder.GetType().GetField("boxPlotIn", flags).SetValue(builder, d)
        Dim records(0) As PlotData.VariableInfo
        records(0).Values = {""}
        Using panel As New BRAVATRO.PanelFrm()
            builder.Run(36, 74, records, panel)
        End Using
        Dim made As String = CType(builder.GetType().GetField("labelsExtra", flags).GetValue(builder), String())(1)
        Assert.True(IO.File.Exists(made))
        FileHelpers.DeleteFile(made)
        Dim e = CType(builder.GetType().GetField("boxPlot", flags).GetValue(builder), BoxPlotModule.BoxPlotStructure)
        Return e.Axis(e.Meta.LoNum).Ref.DataMax
    End Function

    ' The same for a bar chart, drawn as BarChartRenderer.FinishGraphics draws it (stack 2: stacked bars), with the
    ' bottom of its value axis.
    Private Shared Function BarChartTop(ByVal values() As Double, ByVal file As String, Optional ByVal stack As Integer = 0, Optional ByRef bottom As Double = 0) As Double
        Dim d As BoxPlotModule.BoxPlotInStructure = TwoGroups(values, file)
        d.SPL.Formtype = BRAVATRO.Enums._FormType.BarChartFrm1
        Dim chart As BarChartRenderer.BarChartStructure
        chart.PlotType = BarChartRenderer.PlotKind.Standard
        chart.ParseFields(d.SPL.Formtype, "")
        chart.PlotType = BarChartRenderer.PlotKind.Standard
        ' The bars' base line at 0, given as the chart's own line (the default one is hidden string 5584).
        chart.CustomExtendLine = True
        chart.BarExtendLine.Txt = "0"
        chart.BarS.Stack = stack
        BarChartRenderer.RenderBarChart(d, chart, New System.ComponentModel.BackgroundWorker)
        Assert.True(IO.File.Exists(file))
        bottom = chart.Axis(0).Ref.DataMin
        Return chart.Axis(0).Ref.DataMax
    End Function

    ' The largest angle of the rose plot drawn from the angles (one group), as its angle axis holds it.
    Private Shared Function RoseTop(ByVal angles() As Double, ByVal file As String, Optional ByVal bare As Boolean = False) As Double
        Dim d As New ChartStructures.RosePlotInType
        d.InputParams.NumRows = angles.Length
        d.InputParams.NumGroups = 1
        d.InputParams.GroupName = {"", "A"}
        d.InputParams.MetaFileName = file
        ReDim d.XYData(angles.Length)
        For i As Integer = 1 To angles.Length
            d.XYData(i).X = 0.0
            d.XYData(i).Y = angles(i - 1)
            d.XYData(i).Group = 1
        Next
        Dim plot As New ChartStructures.RosePlotType
        plot.Initialize()
        If bare Then
            ' Petals with neither fill nor border.
            plot.ShowInteriorObjectsFills = 0
            plot.ShowInteriorObjectsBorders = 0
        End If
        RosePlotRenderer.RenderRosePlot(d, plot, New System.ComponentModel.BackgroundWorker)
        Assert.True(IO.File.Exists(file))
        Return plot.Axis(0).Ref.DataMax
    End Function

    <Fact>
    Public Sub RosePlotIsDrawnFromItsAngles()
        LoadChartDefaults()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Try
            Assert.Equal(200.0, RoseTop({10, 20, 200}, IO.Path.Combine(folder, "a.emf")))
            Assert.Equal(300.0, RoseTop({10, 20, 300}, IO.Path.Combine(folder, "b.emf")))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub RosePlotWithBarePetalsIsDrawn()
        LoadChartDefaults()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Try
            Assert.Equal(200.0, RoseTop({10, 20, 200}, IO.Path.Combine(folder, "a.emf"), True))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub BoxPlotAndBarChartAreDrawnFromTheirData()
        LoadChartDefaults()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Try
            ' Each chart's value axis reaches the largest value drawn (for the box plot 16, or the outlier 90; for
            ' the two bars the taller one). The metafile is made at its name; this platform's drawing library
            ' (libgdiplus) records nothing into it, so what was drawn is read from the chart's axes.
            Assert.Equal(16.0, BoxPlotTop({1, 2, 3, 4, 10, 12, 14, 16}, IO.Path.Combine(folder, "a.emf")))
            Assert.Equal(90.0, BoxPlotTop({1, 2, 3, 4, 20, 30, 40, 90}, IO.Path.Combine(folder, "b.emf")))
            Assert.Equal(7.0, BarChartTop({3, 7}, IO.Path.Combine(folder, "c.emf")))
            Assert.Equal(12.0, BarChartTop({3, 12}, IO.Path.Combine(folder, "d.emf")))
            ' Negative values reach the value axis, one by one and as a stack's negative sum.
            Dim bottom As Double
            BarChartTop({-5, 3}, IO.Path.Combine(folder, "e.emf"), 0, bottom)
            Assert.Equal(-5.0, bottom)
            BarChartTop({-5, -4, 3, 2}, IO.Path.Combine(folder, "f.emf"), 2, bottom)
            Assert.Equal(-9.0, bottom)
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class
