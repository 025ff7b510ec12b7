Namespace Charting
Partial Module ScatterPlotModels

    ''' <summary>
    ''' Draws the 3-D scatter plot of the rows xyzData (X, Y, Z and Group of rows 1 to settings.NumRows) on the
    ''' chart control and writes its picture to settings.MetaFileName. Its settings come from inputText as the
    ''' 3-D scatter dialog holds them (a scatter plot's layout text, ScatterPlotType.ParseTextPrimary; too short
    ''' a text gives the defaults of settings.PlotSubType): the plot data, the groups' symbols, the lines and
    ''' bars to the planes and the residual and regression lines. No surface is fitted here, so each group's
    ''' mean plane has no terms. The picture has the size AxisBuilder.AutoSizeChart gives the data area and
    ''' legend, at the platform's resolution (four times both with ImageBits), as the 3-D bar chart's.
    ''' </summary>
    Public Sub SpInPlot3D(ByRef settings As ChartStructures.SpInParmsType, ByRef xyzData() As ChartStructures.PlotArrayType, ByRef inputText As String)
        Dim layout As ChartStructures.ScatterPlotType
        Dim data As ScatterPlot3DInType
        Dim plot As ScatterPlot3DType
        Dim meanPlanes(settings.NumGroups) As ChartStructures.MeanPlaneGroup
        Dim width, height As Integer

        layout.PlotSubType = settings.PlotSubType
        layout.ParseTextPrimary(inputText)
        data.SPL = settings
        data.XYZData = xyzData
        plot.PD = layout.PlotData
        plot.Symbols = layout.Symbols
        plot.DataLine = layout.DataLine
        plot.DataBar = layout.DataBar
        plot.ResidLine = layout.ResidLine
        plot.RegLine = layout.RegLine
        plot.RegFill = layout.RegFill

        Using image As New Nevron.Chart.WinForm.NChartControl
            image.Clear()
            AxisBuilder.PrepareChartControl(settings.NumRows, image)
            AxisBuilder.BuildScatterSeries(data, plot, meanPlanes, image.Charts(0))
            AxisBuilder.AutoSizeChart(plot.PD, layout.Legend, width, height, image, True)
            Dim dpiHorizontal As Integer = CInt(ReportSettings.PlatformFlags.MaxDPI_Horiz)
            Dim dpiVertical As Integer = CInt(ReportSettings.PlatformFlags.MaxDPI_Vert)
            If ReportSettings.ImageBits <> 0 Then
                dpiHorizontal *= 4 : dpiVertical *= 4 : width *= 4 : height *= 4
            End If
            image.ImageExporter.SaveToFile(settings.MetaFileName, New Nevron.GraphicsCore.NSize(width, height), New Nevron.GraphicsCore.NResolution(dpiVertical, dpiHorizontal), New Nevron.GraphicsCore.NPngImageFormat)
        End Using
    End Sub

End Module
End Namespace
