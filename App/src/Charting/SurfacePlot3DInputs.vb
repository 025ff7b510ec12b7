Imports Nevron.Chart

Namespace Charting
''' <summary>
''' The 3-D surface plot (procedure 92, SurfacePlotLauncher.ShowSurfacePlot) drawn on the 3-D chart control.
''' </summary>
Partial Module SurfacePlot3DInputs

    ''' <summary>
    ''' Draws the surface of the rows xyzData (1 to settings.NumRows) on the chart control and writes its
    ''' picture to settings.MetaFileName. The settings come from inputText as the surface dialog holds them
    ''' (a scatter plot's layout text, ScatterPlotType.ParseTextPrimary; too short a text gives the defaults of
    ''' subType). The picture has the size AxisBuilder.AutoSizeChart gives, at the platform's resolution (four
    ''' times both with ImageBits), as the 3-D scatter plot's.
    ''' </summary>
    Public Sub RenderSurfacePlot(ByVal subType As Integer, ByRef settings As ChartStructures.SpInParmsType, ByRef xyzData() As ChartStructures.PlotArrayType, ByRef inputText As String)
        Dim layout As ChartStructures.ScatterPlotType
        Dim width, height As Integer

        layout.PlotSubType = subType
        layout.ParseTextPrimary(inputText)
        Using image As New Nevron.Chart.WinForm.NChartControl
            image.Clear()
            AxisBuilder.PrepareChartControl(settings.NumRows, image)
            AddSurfaceSeries(settings.NumRows, xyzData, image.Charts(0))
            AxisBuilder.AutoSizeChart(layout.PlotData, layout.Legend, width, height, image, True)
            Dim dpiHorizontal As Integer = CInt(ReportSettings.PlatformFlags.MaxDPI_Horiz)
            Dim dpiVertical As Integer = CInt(ReportSettings.PlatformFlags.MaxDPI_Vert)
            If ReportSettings.ImageBits <> 0 Then
                dpiHorizontal *= 4 : dpiVertical *= 4 : width *= 4 : height *= 4
            End If
            image.ImageExporter.SaveToFile(settings.MetaFileName, New Nevron.GraphicsCore.NSize(width, height), New Nevron.GraphicsCore.NResolution(dpiVertical, dpiHorizontal), New Nevron.GraphicsCore.NPngImageFormat)
        End Using
    End Sub

    ''' <summary>
    ''' Adds the surface to the chart as a mesh over the grid of the rows' distinct X and Y values (each
    ''' sorted): the point (X, Y) of each row stands at the height Z (X across, Y in depth); a grid point
    ''' that no row gives stays empty (NaN). Rows whose X, Y or Z is not a number are left out.
    ''' </summary>
    Friend Sub AddSurfaceSeries(ByVal numRows As Integer, ByVal xyzData() As ChartStructures.PlotArrayType, ByRef chart As NChart)
        Dim xs As New List(Of Double)
        Dim ys As New List(Of Double)
        Dim row, i, j As Integer
        For row = 1 To numRows
            With xyzData(row)
                If IsNumeric(.X) AndAlso IsNumeric(.Y) AndAlso IsNumeric(.Z) Then
                    If Not xs.Contains(CDbl(.X)) Then xs.Add(CDbl(.X))
                    If Not ys.Contains(CDbl(.Y)) Then ys.Add(CDbl(.Y))
                End If
            End With
        Next row
        xs.Sort()
        ys.Sort()
        Dim surface As NMeshSurfaceSeries = DirectCast(chart.Series.Add(SeriesType.MeshSurface), NMeshSurfaceSeries)
        surface.FillMode = SurfaceFillMode.Zone
        surface.FrameMode = SurfaceFrameMode.Mesh
        surface.Data.SetGridSize(xs.Count, ys.Count)
        For i = 0 To xs.Count - 1
            For j = 0 To ys.Count - 1
                surface.Data.SetValue(i, j, Double.NaN, xs(i), ys(j))
            Next j
        Next i
        For row = 1 To numRows
            With xyzData(row)
                If IsNumeric(.X) AndAlso IsNumeric(.Y) AndAlso IsNumeric(.Z) Then
                    surface.Data.SetValue(xs.IndexOf(CDbl(.X)), ys.IndexOf(CDbl(.Y)), CDbl(.Z), CDbl(.X), CDbl(.Y))
                End If
            End With
        Next row
    End Sub

End Module
End Namespace
