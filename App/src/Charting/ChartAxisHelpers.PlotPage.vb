Imports System.Drawing.Imaging

Namespace Charting
''' <summary>
''' Charts drawn through a page number: BeginPlot lays out a scatter-type plot's page from its data range
''' (PlotData XMin..XMax across, YMin..YMax up) and opens the page's metafile under a number, the steps
''' draw onto that page with the chart core (LineRenderer, AxisGeometry, ChartHelpers, LegendLayout),
''' DrawFrame closes the drawing as the output picture, SaveMetafile records it to its file and EndPlot
''' lets the page go. Fonts are numbered too (GetFontColor), for DrawText.
''' </summary>
Partial Module ChartAxisHelpers

    ''' <summary>A page being drawn: its metafile, recorded to a file of its own until saved, and the drawing on it.</summary>
    Private NotInheritable Class PlotPage
        Friend Picture As Metafile
        Friend Canvas As Graphics
        Friend Recording As String
    End Class

    Private ReadOnly PlotPages As New Dictionary(Of Integer, PlotPage)
    Private ReadOnly PlotFonts As New Dictionary(Of Integer, ChartStructures.FontType)
    Private LastPlotPage As Integer

    ''' <summary>The drawing of page number handle; Nothing when no such page is open (nothing is drawn then).</summary>
    Friend Function PlotCanvas(ByVal handle As Integer) As Graphics
        Dim page As PlotPage = Nothing
        If PlotPages.TryGetValue(handle, page) Then Return page.Canvas
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a page for the plot and lays it out: the axes take the data range exactly (horizontal axes 2
    ''' and 3 XMin to XMax, vertical axes 0 and 1 YMin to YMax) with their tick labels, and the data box
    ''' fills the page of ReportSettings.PlotBounds (RightEdge by Bottom) less the titles, labels and, when
    ''' Meta.ShowLegend is set, Meta.LegendLength on the right. handle gets the page's number; topFont the
    ''' plot font, labelFontName its name and symbolWidth the width of a symbol in that font.
    ''' </summary>
    Public Sub BeginPlot(ByRef handle As Integer, ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType, ByRef topFont As ChartStructures.FontType, ByRef symbolWidth As Integer, ByRef labelFontName As String)
        Dim page As New PlotPage
        Dim side As Integer
        page.Recording = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".emf")
        page.Picture = AxisRangeCalculator.CreateMetafile(page.Recording)
        handle = 0
        If page.Picture Is Nothing Then Exit Sub
        page.Canvas = Graphics.FromImage(page.Picture)
        page.Canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        LastPlotPage += 1
        handle = LastPlotPage
        PlotPages(handle) = page

        topFont = ReportSettings.PlotFontDefaults
        labelFontName = topFont.FontName
        symbolWidth = topFont.Size * 42

        With plot
            .Meta.SetOrientation(0)
            AxisRangeCalculator.LinkAxes(.Axis(2), .Axis(0))
            AxisRangeCalculator.LinkAxes(.Axis(3), .Axis(1))
            For side = 0 To 3
                InitAxis(side, .Axis(side))
                With .Axis(side).Ref
                    If side <= 1 Then
                        .DataMin = plot.PlotData.YMin : .DataMax = plot.PlotData.YMax
                    Else
                        .DataMin = plot.PlotData.XMin : .DataMax = plot.PlotData.XMax
                    End If
                    .DataMinNice = .DataMin
                    .DataMaxNice = .DataMax
                End With
                ChartHelpers.ComputeAxisScale(.Axis(side))
                LineRenderer.LayoutTickLabels(.Axis(side), page.Canvas, 0.0#)
            Next side
            .Meta.Min(.Meta.iX) = .Axis(3).Ref.Minimum
            .Meta.Max(.Meta.iX) = .Axis(3).Ref.Maximum
            .Meta.Min(.Meta.iY) = .Axis(0).Ref.Minimum
            .Meta.Max(.Meta.iY) = .Axis(0).Ref.Maximum

            ' The margins come from a layout around an empty box; the box then takes the rest of the page.
            .PlotData.DataWidth = 0
            .PlotData.DataHeight = 0
            AxisGeometry.AddPlotDiagram(plot, page.Canvas)
            .PlotData.DataWidth = Math.Max(1, ReportSettings.PlotBounds.RightEdge - .Meta.RightEdge - If(.Meta.ShowLegend <> 0, .Meta.LegendLength, 0))
            .PlotData.DataHeight = Math.Max(1, ReportSettings.PlotBounds.Bottom - .Meta.Bottom)
            AxisGeometry.AddPlotDiagram(plot, page.Canvas)
            If .Meta.ShowLegend <> 0 Then .Meta.RightEdge += .Meta.LegendLength

            AxisGeometry.ComputeSlopeIntercept(.Meta.Min(.Meta.iY), .Meta.Max(.Meta.iY), .Meta.AxisLoc(3), .Meta.AxisLoc(2), .Meta.Intercept(.Meta.iY), .Meta.Slope(.Meta.iY))
            AxisGeometry.ComputeSlopeIntercept(.Meta.Min(.Meta.iX), .Meta.Max(.Meta.iX), .Meta.AxisLoc(0), .Meta.AxisLoc(1), .Meta.Intercept(.Meta.iX), .Meta.Slope(.Meta.iX))
            For side = 0 To 3
                If side <= 1 Then
                    .Axis(side).Intercept = .Meta.Intercept(.Meta.iY) : .Axis(side).Slope = .Meta.Slope(.Meta.iY)
                Else
                    .Axis(side).Intercept = .Meta.Intercept(.Meta.iX) : .Axis(side).Slope = .Meta.Slope(.Meta.iX)
                End If
                LineRenderer.DrawAxisPart(-1, .Axis(side), .Meta, page.Canvas)
            Next side
        End With
    End Sub

    ''' <summary>The preset tick labels of the plot's axes (those of Ref.Type 1), in the number format spb.Fmt when it is set.</summary>
    Public Sub ApplySubsettings(ByRef plot As ChartStructures.ScatterPlotType, ByRef spb As ChartStructures.SPSubsType)
        Dim refUse As ChartStructures.AXSubsType
        refUse.Fmt = spb.Fmt
        For side As Integer = 0 To 3
            LayoutSubAxisLabels(plot.Axis(side), refUse)
        Next side
    End Sub

    ''' <summary>The plot's active axes on page handle: grid lines, axis line, tick marks and tick labels.</summary>
    Public Sub DrawAxes(ByVal handle As Integer, ByRef plot As ChartStructures.ScatterPlotType)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        For side As Integer = 0 To 3
            If plot.Axis(side).Active <> 0 Then
                LineRenderer.DrawAxisPart(2, plot.Axis(side), plot.Meta, g)
                If plot.Axis(side).Line.Active = 1 Then LineRenderer.DrawAxisPart(4, plot.Axis(side), plot.Meta, g)
                LineRenderer.DrawAxisPart(6, plot.Axis(side), plot.Meta, g)
                If plot.Axis(side).Ref.Active <> 0 Then AxisGeometry.DrawTickLabels(plot.Axis(side), g)
            End If
        Next side
    End Sub

    ''' <summary>The plot's titles (above, below and beside the box) and its axis labels on page handle, where the layout put them.</summary>
    Public Sub DrawAxisLabels(ByVal handle As Integer, ByRef plot As ChartStructures.ScatterPlotType)
        Dim g As Graphics = PlotCanvas(handle)
        If g Is Nothing Then Exit Sub
        With plot
            For side As Integer = 2 To 3
                ChartHelpers.PlaceTitle(.Meta.AxisLoc(0), .Meta.AxisLoc(1), .Meta.iPlot(0), .Meta.iPlot(1), .Meta.Title1(side), side, .Labs.Title1(side), g)
                ChartHelpers.PlaceTitle(.Meta.AxisLoc(0), .Meta.AxisLoc(1), .Meta.iPlot(0), .Meta.iPlot(1), .Meta.Title2(side), side, .Labs.Title2(side), g)
                If .Axis(side).Active <> 0 Then ChartHelpers.PlaceTitle(.Meta.AxisLoc(0), .Meta.AxisLoc(1), .Meta.AxisLoc(0), .Meta.AxisLoc(1), .Meta.AxisLabelLoc(side), side, .Axis(side).Label, g)
            Next side
            For side As Integer = 0 To 1
                ChartHelpers.DrawTitle(.Meta.Title1(side), .Meta.AxisLoc(2), .Meta.AxisLoc(3), side, .Labs.Title1(side), g)
                ChartHelpers.DrawTitle(.Meta.Title2(side), .Meta.AxisLoc(2), .Meta.AxisLoc(3), side, .Labs.Title2(side), g)
                If .Axis(side).Active <> 0 Then ChartHelpers.DrawTitle(.Meta.AxisLabelLoc(side), .Meta.AxisLoc(2), .Meta.AxisLoc(3), side, .Axis(side).Label, g)
            Next side
        End With
    End Sub

    ''' <summary>The plot's legend, when it shows one, on the page opened last.</summary>
    Public Sub DrawLegend(ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType, ByVal symbolWidth As Integer)
        Dim g As Graphics = PlotCanvas(LastPlotPage)
        If g Is Nothing Then Exit Sub
        If plot.Legend.ShowLegend <> 0 Then LegendLayout.DrawScatterLegend(plot, g)
    End Sub

    ''' <summary>The number under which DrawText writes in the font (its name, size and style).</summary>
    Public Sub GetFontColor(ByVal font As ChartStructures.FontType, ByRef fontColor As Integer)
        fontColor = PlotFonts.Count + 1
        PlotFonts(fontColor) = font
    End Sub

    ''' <summary>The font numbered by GetFontColor; the plot font when there is no such number.</summary>
    Friend Function PlotFont(ByVal number As Integer) As ChartStructures.FontType
        Dim font As ChartStructures.FontType = Nothing
        If PlotFonts.TryGetValue(number, font) Then Return font
        Return ReportSettings.PlotFontDefaults
    End Function

    ''' <summary>
    ''' Ends the drawing on page metaHandle (frameKind 2, the page as it stands, rightEdge by bottom): its
    ''' metafile is closed and becomes the output picture, outputHandle.
    ''' </summary>
    Public Sub DrawFrame(ByVal frameKind As Integer, ByVal metaHandle As Integer, ByRef outputHandle As Integer, ByVal rightEdge As Integer, ByVal bottom As Integer, ByVal labelFontName As String)
        Dim page As PlotPage = Nothing
        outputHandle = 0
        If Not PlotPages.TryGetValue(metaHandle, page) Then Exit Sub
        If page.Canvas IsNot Nothing Then page.Canvas.Dispose() : page.Canvas = Nothing
        page.Picture.Dispose()
        outputHandle = metaHandle
    End Sub

    ''' <summary>Writes the output picture to fileName (an earlier file of that name is replaced).</summary>
    Public Sub SaveMetafile(ByVal outputHandle As Integer, ByVal fileName As String, ByVal pictureSizeFlag As Integer)
        Dim page As PlotPage = Nothing
        If Not PlotPages.TryGetValue(outputHandle, page) Then Exit Sub
        IO.File.Copy(page.Recording, fileName, True)
    End Sub

    ''' <summary>Lets the picture go: its page and recording are removed.</summary>
    Public Sub EndPlot(ByVal outputHandle As Integer)
        Dim page As PlotPage = Nothing
        If Not PlotPages.TryGetValue(outputHandle, page) Then Exit Sub
        If page.Canvas IsNot Nothing Then page.Canvas.Dispose() : page.Picture.Dispose()
        PlotPages.Remove(outputHandle)
        If IO.File.Exists(page.Recording) Then IO.File.Delete(page.Recording)
    End Sub

End Module
End Namespace
