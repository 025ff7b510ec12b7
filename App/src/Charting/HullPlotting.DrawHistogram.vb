Namespace Charting
Partial Module HullPlotting

    ''' <summary>
    ''' Draws the histogram of the X values of plotData (rows 1 to settings.NumRows; missing values left out)
    ''' into the metafile settings.MetaFileName names: the layout is read from inputText as the histogram
    ''' dialog holds it (a scatter plot's layout text, ScatterPlotType.ParseTextPrimary; too short a text gives
    ''' the defaults of settings.PlotSubType), the classes are those of CountClasses, one bar per class from 0
    ''' up to its count in the plot's first data bar, and a vertical line stands at each value listed in
    ''' settings.XGridValues. The title is settings.Labels.T, the horizontal axis label Labels.X.
    ''' </summary>
    Public Sub DrawHistogram(ByRef settings As ChartStructures.SpInParmsType, ByRef plotData() As ChartStructures.PlotArrayType, ByRef inputText As String)
        Dim plot As ChartStructures.ScatterPlotType
        Dim values As New List(Of Double)
        Dim lower, width As Double
        Dim counts() As Integer = Nothing
        Dim symbols(1) As ChartStructures.SymType
        Dim topFont As ChartStructures.FontType
        Dim symbolWidth As Integer
        Dim fontName As String = ""
        Dim subs As ChartStructures.SPSubsType
        Dim page, picture As Integer
        Dim j As Integer

        For i As Integer = 1 To Math.Min(settings.NumRows, plotData.GetUpperBound(0))
            If plotData(i).X <> -1.7E+308 Then values.Add(plotData(i).X)
        Next i
        If values.Count = 0 Then Exit Sub
        CountClasses(values.ToArray(), lower, width, counts)

        plot.PlotSubType = settings.PlotSubType
        plot.ParseTextPrimary(inputText)
        plot.Meta.ShowLegend = 0
        plot.Legend.ShowLegend = 0
        If Not String.IsNullOrEmpty(settings.Labels.T) Then plot.Labs.Title1(2).Text = settings.Labels.T
        If Not String.IsNullOrEmpty(settings.Labels.X) Then plot.Axis(3).Label.Text = settings.Labels.X
        plot.PlotData.XMin = lower
        plot.PlotData.XMax = lower + width * counts.GetUpperBound(0)
        plot.PlotData.YMin = 0
        plot.PlotData.YMax = 0
        For j = 1 To counts.GetUpperBound(0)
            If counts(j) > plot.PlotData.YMax Then plot.PlotData.YMax = counts(j)
        Next j

        If FileHelpers.FileExists(settings.MetaFileName) <> 0 Then FileHelpers.DeleteFile(settings.MetaFileName)
        ChartAxisHelpers.BeginPlot(page, plot, symbols, topFont, symbolWidth, fontName)
        Dim g As Graphics = ChartAxisHelpers.PlotCanvas(page)
        If g Is Nothing Then Exit Sub
        ChartAxisHelpers.ApplySubsettings(plot, subs)
        ChartAxisHelpers.DrawAxes(page, plot)
        ChartAxisHelpers.DrawAxisLabels(page, plot)

        ' Bars: class j spans lower + (j - 1) * width to lower + j * width.
        Dim zero As Integer = CInt(plot.Axis(0).Intercept)
        For j = 1 To counts.GetUpperBound(0)
            If counts(j) = 0 Then Continue For
            Dim left As Integer = CInt((lower + (j - 1) * width) * plot.Axis(3).Slope + plot.Axis(3).Intercept)
            Dim right As Integer = CInt((lower + j * width) * plot.Axis(3).Slope + plot.Axis(3).Intercept)
            Dim top As Integer = CInt(counts(j) * plot.Axis(0).Slope + plot.Axis(0).Intercept)
            LineRenderer.FillLegendArea(plot.DataBar(0).FillTransparency, plot.DataBar(0).Fill, left, right, top, zero, g)
            LineRenderer.DrawLegendFrame(plot.Axis(3).Line, left, right, top, zero, g)
        Next j

        ' The listed values (specification limits, targets) as vertical lines across the box.
        Dim gridCount As Integer
        Dim gridValues() As Double = Nothing
        If Not String.IsNullOrEmpty(settings.XGridValues) Then ListParser.ParseSortedNumbers(settings.XGridValues, gridCount, gridValues)
        For j = 1 To gridCount
            If AxisRangeCalculator.IsWithin(gridValues(j), plot.Axis(3).Ref.Minimum, plot.Axis(3).Ref.Maximum) Then
                Dim x As Integer = CInt(gridValues(j) * plot.Axis(3).Slope + plot.Axis(3).Intercept)
                LineRenderer.DrawLine(3, x, plot.Meta.AxisLoc(2), x, plot.Meta.AxisLoc(3), plot.Axis(3).Line, g)
            End If
        Next j

        ChartAxisHelpers.DrawFrame(2, page, picture, plot.Meta.RightEdge, plot.Meta.Bottom, fontName)
        ChartAxisHelpers.SaveMetafile(picture, settings.MetaFileName, 0)
        ChartAxisHelpers.EndPlot(picture)
    End Sub

    ''' <summary>
    ''' The classes of a histogram of values: Sturges' number of classes, 1 + log2(n) rounded up, of equal width
    ''' spanning the smallest to the largest value (one class of width 1 when all values are equal); counts(j)
    ''' is the number of values in class j (1-based), lower + (j - 1) * width up to lower + j * width, the last
    ''' class holding its upper end too.
    ''' </summary>
    Friend Sub CountClasses(ByVal values() As Double, ByRef lower As Double, ByRef width As Double, ByRef counts() As Integer)
        Dim low As Double = values(0)
        Dim high As Double = values(0)
        For Each v As Double In values
            If v < low Then low = v
            If v > high Then high = v
        Next v
        Dim k As Integer = CInt(Math.Ceiling(Math.Log(values.Length, 2))) + 1
        If high = low Then k = 1
        lower = low
        width = If(high = low, 1.0#, (high - low) / k)
        ReDim counts(k)
        For Each v As Double In values
            counts(Math.Min(k, CInt(Math.Floor((v - low) / width)) + 1)) += 1
        Next v
    End Sub

End Module
End Namespace
