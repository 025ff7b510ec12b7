Namespace Charting
''' <summary>
''' The pie chart (procedure 89, PieChartLauncher.RunPieChart): its slices, legend, titles and slice labels
''' drawn with GDI+ into the chart's metafile on the chart core.
''' </summary>
Partial Module PieChartRenderer

    ''' <summary>
    ''' Draws the pie of slices 1 to settings.NumGroups (PieArrayType.Y the value, GroupName the slice's
    ''' name) into the metafile settings.MetaFileName, with the pie settings read from inString (a pie's
    ''' settings text, PieChartType.Load; too short a text gives the defaults).
    ''' </summary>
    Public Sub PutInSpreadsheetChartReport(ByVal settings As ChartStructures.SpInParmsType, ByVal slices() As ChartStructures.PieArrayType, ByVal inString As String)
        Dim pie As ChartStructures.PieChartType
        pie.Load(inString)
        RenderPieChart(settings, slices, pie)
    End Sub

    ''' <summary>
    ''' The angles of the slices 1 to pie.PD.N in GDI+ degrees (clockwise from the X axis), as
    ''' LegendLayout.LayoutPieLegendEntries places the slice labels: each slice sweeps its share of the sum
    ''' of the absolute values (values the axis scale cannot show are left out of the sum); the first starts
    ''' at 360 - PD.StartAngle and each next one where the last ended; with a SliceDirection other than 0
    ''' the slices are mirrored about that start (they run the other way round).
    ''' </summary>
    Friend Sub ComputeSliceAngles(ByVal pie As ChartStructures.PieChartType, ByVal slices() As ChartStructures.PieArrayType, ByRef startAngles() As Single, ByRef sweepAngles() As Single)
        Dim k As Integer
        Dim value As Double
        Dim sum As Double = 0
        Dim firstAngle As Single = 360 - pie.PD.StartAngle
        Dim running As Single = firstAngle
        ReDim startAngles(pie.PD.N)
        ReDim sweepAngles(pie.PD.N)
        For k = 1 To pie.PD.N
            value = AxisRangeCalculator.TransformValue(slices(k).Y, pie.Axis(0).Scale, pie.Axis(0).LogBaseId)
            If value <> -1.7E+308 Then sum += Math.Abs(value)
        Next k
        If sum = 0 Then sum = 1
        For k = 1 To pie.PD.N
            sweepAngles(k) = CSng(360 * Math.Abs(slices(k).Y) / sum)
            If pie.PD.SliceDirection = 0 Then
                startAngles(k) = running
            Else
                startAngles(k) = 2 * firstAngle - (running + sweepAngles(k))
            End If
            running += sweepAngles(k)
        Next k
    End Sub

    ''' <summary>
    ''' Draws the pie into a new metafile at settings.MetaFileName: the page laid out around the data area
    ''' PD.DataWidth by DataHeight (titles, legend), the background and interior, then the parts in the
    ''' order pie.Order lists them. The pie stands in the 0 to 100 square of its axes, centred on (50, 50),
    ''' its radius half the smaller side of that square (as ChartSymbolHelper.PlacePieLabel takes it).
    ''' </summary>
    Public Sub RenderPieChart(ByVal settings As ChartStructures.SpInParmsType, ByVal slices() As ChartStructures.PieArrayType, ByRef pie As ChartStructures.PieChartType)
        Dim k, j As Integer
        pie.PD.N = settings.NumGroups
        pie.PD.NumGroups = settings.NumGroups
        For k = 1 To Math.Min(settings.NumGroups, pie.SliceText.GetUpperBound(0))
            pie.SliceText(k) = settings.GroupName(k)
        Next k
        If FileHelpers.FileExists(settings.MetaFileName) Then FileHelpers.DeleteFile(settings.MetaFileName)
        Using metafile As System.Drawing.Imaging.Metafile = AxisRangeCalculator.CreateMetafile(settings.MetaFileName)
            If metafile Is Nothing Then Exit Sub
            Using canvas As Graphics = Graphics.FromImage(metafile)
                canvas.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                canvas.TextRenderingHint = ReportSettings.TextRenderingHintValue
                For j = 0 To 3
                    ChartAxisHelpers.InitAxis(j, pie.Axis(j))
                    pie.Axis(j).Ref.Minimum = 0
                    pie.Axis(j).Ref.Maximum = 100
                Next j
                ChartAxisHelpers.SetAxisVisibility(pie)
                For j = 0 To 3
                    ChartHelpers.BuildLabelText(pie.Labs.Title1(j), settings)
                    ChartHelpers.BuildLabelText(pie.Labs.Title2(j), settings)
                Next j
                ChartHelpers.BuildLabelText(pie.Legend.Label, settings)
                ChartHelpers.BuildLabelText(pie.Legend.Label2, settings)

                LegendLayout.UpdateLegendVisibility(pie.PD.N, False, pie.Legend)
                LegendLayout.LayoutLegendSections(1, pie.Legend, canvas)
                pie.Legend.EntryId = 0
                LegendLayout.BuildLegend(1, pie.PD.N, pie, pie.Legend, canvas)
                ReDim pie.Legend.Entry(pie.Legend.NumEntries + 10)
                pie.Legend.EntryId = 0
                LegendLayout.BuildLegend(2, pie.PD.N, pie, pie.Legend, canvas)
                LegendLayout.ArrangeLegend(pie.PD.DataWidth, pie.PD.DataHeight, pie.Legend)

                ' The page is laid out as a scatter plot's page of the same data area, margins, titles and legend.
                Dim page As ChartStructures.ScatterPlotType
                page.PlotData.DataWidth = pie.PD.DataWidth
                page.PlotData.DataHeight = pie.PD.DataHeight
                page.PlotData.Margin = pie.PD.Margin
                page.Labs = pie.Labs : page.Axis = pie.Axis : page.Meta = pie.Meta : page.Legend = pie.Legend
                AxisGeometry.AddPlotDiagram(page, canvas)
                pie.Meta = page.Meta : pie.Legend = page.Legend

                If pie.PD.ShowBackgroundFill <> 0 Then
                    LineRenderer.FillLegendArea(pie.PD.BackgroundTransparency, pie.PD.BackgroundFill, 0, pie.Meta.RightEdge, 0, pie.Meta.Bottom, canvas)
                End If
                If pie.PD.ShowBackgroundFrame <> 0 Then
                    LineRenderer.DrawLegendFrame(pie.PD.BackgroundFrame.Group(0).Transparency, pie.PD.BackgroundFrame, 0, pie.Meta.RightEdge, 0, pie.Meta.Bottom, canvas)
                End If
                If pie.PD.ShowInteriorFill <> 0 Then
                    LineRenderer.FillLegendArea(pie.PD.InteriorTransparency, pie.PD.InteriorFill, pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Meta.AxisLoc(2), pie.Meta.AxisLoc(3), canvas)
                End If
                ' X runs 0 to 100 from the left to the right of the data area, Y 0 to 100 from its bottom up.
                AxisGeometry.ComputeSlopeIntercept(0, 100, pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Axis(2).Intercept, pie.Axis(2).Slope)
                AxisGeometry.ComputeSlopeIntercept(0, 100, pie.Meta.AxisLoc(3), pie.Meta.AxisLoc(2), pie.Axis(0).Intercept, pie.Axis(0).Slope)
                pie.Axis(3).Intercept = pie.Axis(2).Intercept : pie.Axis(3).Slope = pie.Axis(2).Slope
                pie.Axis(1).Intercept = pie.Axis(0).Intercept : pie.Axis(1).Slope = pie.Axis(0).Slope

                ' The parts: 0 titles, 1 slices, 2 lines, 3 extra symbols, 4 comments, 5 legend, 6 the slices'
                ' name labels, 7 their value labels, 8 their percent labels.
                For k = 0 To pie.NumOrder
                    Select Case pie.Order(k)
                        Case 0
                            ChartHelpers.PlaceTitle(pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Meta.iPlot(0), pie.Meta.iPlot(1), pie.Meta.Title1(2), 2, pie.Labs.Title1(2), canvas)
                            ChartHelpers.PlaceTitle(pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Meta.iPlot(0), pie.Meta.iPlot(1), pie.Meta.Title2(2), 2, pie.Labs.Title2(2), canvas)
                            ChartHelpers.PlaceTitle(pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Meta.iPlot(0), pie.Meta.iPlot(1), pie.Meta.Title1(3), 3, pie.Labs.Title1(3), canvas)
                            ChartHelpers.PlaceTitle(pie.Meta.AxisLoc(0), pie.Meta.AxisLoc(1), pie.Meta.iPlot(0), pie.Meta.iPlot(1), pie.Meta.Title2(3), 3, pie.Labs.Title2(3), canvas)
                            ChartHelpers.DrawTitle(pie.Meta.Title1(0), pie.Meta.AxisLoc(2), pie.Meta.AxisLoc(3), 0, pie.Labs.Title1(0), canvas)
                            ChartHelpers.DrawTitle(pie.Meta.Title2(0), pie.Meta.AxisLoc(2), pie.Meta.AxisLoc(3), 0, pie.Labs.Title2(0), canvas)
                            ChartHelpers.DrawTitle(pie.Meta.Title1(1), pie.Meta.AxisLoc(2), pie.Meta.AxisLoc(3), 1, pie.Labs.Title1(1), canvas)
                            ChartHelpers.DrawTitle(pie.Meta.Title2(1), pie.Meta.AxisLoc(2), pie.Meta.AxisLoc(3), 1, pie.Labs.Title2(1), canvas)
                        Case 1
                            DrawSlices(pie, slices, canvas)
                        Case 2
                            If pie.NumLines > 0 Then LineRenderer.DrawActiveLines(False, pie.NumLines, pie.Line, pie.Meta, pie.Axis(0), pie.Axis(2), canvas)
                        Case 3
                            DrawExtraSymbols(pie, canvas)
                        Case 4
                            For j = 1 To pie.Labs.NumComments
                                LineRenderer.DrawValueLabel(False, pie.Labs.Comments(j), pie.Axis(0), pie.Axis(3), pie.Meta, canvas)
                            Next j
                        Case 5
                            If pie.Legend.ShowLegend <> 0 Then LegendLayout.DrawPieLegend(pie, canvas)
                        Case 6
                            DrawSliceLabels(slices, pie, pie.LegendLabelsOut, BRAVATRO.Enums._CustomLabelType.Label, canvas)
                        Case 7
                            DrawSliceLabels(slices, pie, pie.LegendLabelsValues, BRAVATRO.Enums._CustomLabelType.Value, canvas)
                        Case 8
                            DrawSliceLabels(slices, pie, pie.LegendLabelsPercents, BRAVATRO.Enums._CustomLabelType.Percent, canvas)
                    End Select
                Next k
            End Using
        End Using
        For j = 0 To 3
            ChartHelpers.ClearLabelText(pie.Labs.Title1(j))
            ChartHelpers.ClearLabelText(pie.Labs.Title2(j))
        Next j
        ChartHelpers.ClearLabelText(pie.Legend.Label)
        ChartHelpers.ClearLabelText(pie.Legend.Label2)
    End Sub

    ''' <summary>
    ''' Draws the slices: each filled with its group's slice fill (fill type 1: group 0's) and outlined with
    ''' its slice border (base type: group 0's) when PD.ShowSliceFill / ShowSliceBorder are on. SliceSize is
    ''' the slice's radius in percent of the pie's, SliceOffset how far (in percent of the radius) it is moved
    ''' out along its middle; a value type of 1 takes group 0's value.
    ''' </summary>
    Private Sub DrawSlices(ByVal pie As ChartStructures.PieChartType, ByVal slices() As ChartStructures.PieArrayType, ByRef canvas As Graphics)
        Dim startAngles() As Single = Nothing
        Dim sweepAngles() As Single = Nothing
        Dim k, group As Integer
        Dim centerX As Single = CSng(AxisGeometry.ToPixel(50, 50, pie.Axis(2).Intercept, pie.Axis(2).Slope))
        Dim centerY As Single = CSng(AxisGeometry.ToPixel(50, 50, pie.Axis(0).Intercept, pie.Axis(0).Slope))
        Dim width As Double = Math.Abs(AxisGeometry.ToPixel(100, 100, pie.Axis(2).Intercept, pie.Axis(2).Slope) - AxisGeometry.ToPixel(0, 0, pie.Axis(2).Intercept, pie.Axis(2).Slope))
        Dim height As Double = Math.Abs(AxisGeometry.ToPixel(100, 100, pie.Axis(0).Intercept, pie.Axis(0).Slope) - AxisGeometry.ToPixel(0, 0, pie.Axis(0).Intercept, pie.Axis(0).Slope))
        Dim radius, offset, middle, x, y As Single
        Dim fill As ChartStructures.FillFormatStructure
        Dim border As ChartStructures.LineStructure
        Dim brush As Brush = Nothing

        ComputeSliceAngles(pie, slices, startAngles, sweepAngles)
        For k = 1 To pie.PD.N
            group = Math.Min(k, 100)
            radius = CSng(Math.Min(width, height) / 2 * GroupValue(pie.SliceSize, group) / 100)
            offset = CSng(Math.Min(width, height) / 2 * GroupValue(pie.SliceOffset, group) / 100)
            middle = CSng((startAngles(k) + sweepAngles(k) / 2) * Math.PI / 180)
            x = CSng(centerX + offset * Math.Cos(middle)) - radius
            y = CSng(centerY + offset * Math.Sin(middle)) - radius
            If radius <= 0 Or sweepAngles(k) <= 0 Then Continue For
            If pie.PD.ShowSliceFill <> 0 Then
                fill = If(pie.SliceFill.Group(group).FillType = 1, pie.SliceFill.Group(0), pie.SliceFill.Group(group))
                fill.Fill.Bounds = New RectangleF(x, y, 2 * radius, 2 * radius)
                ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(fill.Transparency), 1, fill.Fill, brush)
                canvas.FillPie(brush, x, y, 2 * radius, 2 * radius, startAngles(k), sweepAngles(k))
                brush.Dispose()
            End If
            If pie.PD.ShowSliceBorder <> 0 Then
                If pie.SliceBorder.Line.Group(group).FillType = BRAVATRO.Enums._FillType.Base Then
                    border = pie.SliceBorder.Line.Group(0)
                Else
                    border = pie.SliceBorder.Line.Group(group)
                End If
                border.Fill.Bounds = New RectangleF(x, y, 2 * radius, 2 * radius)
                ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(border.Transparency), 1, border.Fill, brush)
                Using outline As New Pen(brush, border.Style.Width)
                    ChartHelpers.ApplyDashPattern(border.Style.Pattern.PatternChoice, outline)
                    canvas.DrawPie(outline, x, y, 2 * radius, 2 * radius, startAngles(k), sweepAngles(k))
                End Using
                brush.Dispose()
            End If
        Next k
    End Sub

    ''' <summary>Draws the extra symbols that are active and whose places are numbers, at those places.</summary>
    Private Sub DrawExtraSymbols(ByVal pie As ChartStructures.PieChartType, ByRef canvas As Graphics)
        Dim refIndex As Integer
        Dim xValue, yValue As Double
        For refIndex = 1 To pie.ExtraSymbols.NumRefs
            With pie.ExtraSymbols.Ref(refIndex)
                If .Active <> 0 AndAlso IsNumeric(.LocationX) AndAlso IsNumeric(.LocationY) Then
                    xValue = AxisRangeCalculator.TransformValue(CDbl(.LocationX), pie.Axis(2).Scale, pie.Axis(2).LogBaseId)
                    yValue = AxisRangeCalculator.TransformValue(CDbl(.LocationY), pie.Axis(0).Scale, pie.Axis(0).LogBaseId)
                    LineRenderer.DrawSymbol(pie.ExtraSymbols.Group(refIndex), CInt(AxisGeometry.ToPixel(xValue, xValue, pie.Axis(2).Intercept, pie.Axis(2).Slope)), CInt(AxisGeometry.ToPixel(yValue, yValue, pie.Axis(0).Intercept, pie.Axis(0).Slope)), canvas)
                End If
            End With
        Next refIndex
    End Sub

    ''' <summary>A slice group's value: group 0's when the group's value type is 1, else its own.</summary>
    Private Function GroupValue(ByVal values As ChartStructures.ValueGroupsStructure, ByVal group As Integer) As Integer
        If values.Group Is Nothing Then Return 0
        If group > values.Group.GetUpperBound(0) OrElse values.Group(group).ValueType = 1 Then Return values.Group(0).Value
        Return values.Group(group).Value
    End Function

    ''' <summary>
    ''' Draws one set of slice labels (names, values or percents) beside the slices, when the set is active:
    ''' LegendLayout.LayoutPieLegendEntries measures them (pass 1), records their sizes (pass 2) and draws
    ''' them with their connecting lines (pass 3).
    ''' </summary>
    Private Sub DrawSliceLabels(ByVal slices() As ChartStructures.PieArrayType, ByVal pie As ChartStructures.PieChartType, ByRef labels As ChartStructures.LegendPieLabelType, ByVal labelType As BRAVATRO.Enums._CustomLabelType, ByRef canvas As Graphics)
        Dim pass As Integer
        If labels.Active = 0 Then Exit Sub
        For pass = 1 To 3
            labels.EntryId = 0
            labels.VertPosition = 0
            LegendLayout.LayoutPieLegendEntries(slices, pass, pie.PD.N, pie, labels, canvas, labelType)
        Next pass
    End Sub

End Module
End Namespace
