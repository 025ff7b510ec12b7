' Builds Nevron chart series for a bar or dot chart, and adds mean-plane markers to the axes of a
' 3D scatter plot. The bar and dot chart comes in two forms: one series with a point per row, or
' one series per second-level group. Both series builders first clear the chart's series and then
' branch on BarOrDot. They turn the format structures into Nevron styles through cfNOVColor,
' cfLineStructureToNevron, ApplySymbolStyle and ApplyDataLabelStyle before adding points. Rows and
' groups count from 1, while the per-point style collections count from 0, so every style index is
' shifted down by one. Every series built here is bound to horizontal axes 2 and 3.
Namespace Charting
Partial Module AxisBuilder

    ''' <summary>
    ''' Bar mode adds one bar series with a point per row, each point taking that row's fill, border
    ''' and label style. Dot mode adds one line series of the row values. When ShowLine is set, it
    ''' also adds a separate two-point line series for every row.
    ''' </summary>
    Public Sub AddBoxPlotSeries(ByVal plotIn As BoxPlotModule.BoxPlotInStructure,
                              ByVal plotSet As BarChart3DBuilder.BarChart3DStructure,
                              ByRef chart As Nevron.Chart.NChart)

        'Initializes the chart, then loops through the rows adding the groups one at a time.
        chart.Series.Clear()
        Dim BarS As Nevron.Chart.NBarSeries
        Dim DataLabelStyle As Nevron.Chart.NDataLabelStyle
        Dim DataPoint As Nevron.Chart.NDataPoint
        Dim FillFormat As ChartStructures.FillFormatStructure
        Dim LineFmt As ChartStructures.LineStructure
        Dim StrokeStyle As Nevron.GraphicsCore.NStrokeStyle
        Dim FillStyle As Nevron.GraphicsCore.NFillStyle

        Dim DotS As Nevron.Chart.NLineSeries
        Dim ConnectFmt As ChartStructures.LineStructure
        Dim Fmt As ChartStructures.LineStructure
        Dim HiLowLine As Nevron.Chart.NLineSeries
        Dim I As Integer
        Dim LineSegStyle As Nevron.Chart.NMarkerStyle
        Dim ThisSymbolFmt As ChartStructures.SymbolStructure

        Select Case plotSet.BarS.BarOrDot
            Case BRAVATRO.Enums._BarOrDot.Bar ' ------------ Bar Chart ------------
                ' The collection was cleared just above, so this series becomes index 0, which the
                ' Series(0) lookup after the loop depends on.
                BarS = chart.Series.Add(Nevron.Chart.SeriesType.Bar)
                BarS.Name = StringTable2.GetText(65518)
                BarS.DataLabelStyle.Visible = False
                BarS.HasBottomEdge = False
                BarS.HorizontalAxes = {2, 3}
                BarS.BarShape = plotSet.BarShape
                BarS.WidthPercent = plotSet.WidthPercent
                BarS.DepthPercent = plotSet.DepthPercent
                ' With a custom origin, each bar starts at BarReferenceValue rather than at zero,
                ' so values below the reference drop below it.
                BarS.OriginMode = Nevron.Chart.SeriesOriginMode.CustomOrigin
                BarS.Origin = plotSet.BarReferenceValue

                For i = 1 To plotIn.SPL.NumRows
                    ' The fill is resolved by row index, so each row's bar can take its own entry
                    ' from FillGroups.
                    FillFormat = LineRenderer.ResolveFormat(i, plotSet.BarS.FillGroups)
                    ' A hidden fill is made fully transparent rather than skipped, so FillStyle is
                    ' still built and handed to the data point.
                    If plotSet.BarS.ShowFill = 0 Then FillFormat.Transparency = 100
                    With FillFormat
                        Call cfNOVColor(.Fill.SolidColor, .Transparency, FillStyle)
                    End With

                    LineFmt = LineRenderer.GetLineFormat(i, plotSet.BarS.Border.Line, plotSet.BarS.FillGroups)
                    If plotSet.BarS.ShowBorder = 0 Then LineFmt.Transparency = 100
                    Call cfLineStructureToNevron(LineFmt, StrokeStyle)
                    ' The row's group name becomes the point's label, and its Y value is converted
                    ' to Double for Nevron.
                    DataPoint = New Nevron.Chart.NDataPoint(CDbl(plotIn.XYData(i).Y), plotIn.SPL.GroupName(i), FillStyle, StrokeStyle)
                    BarS.AddDataPoint(DataPoint)
                    DataLabelStyle = New Nevron.Chart.NDataLabelStyle()
                    ' The label colour is passed the bar's own fill colour, together with the
                    ' override colour, position and frame setting from plotSet.
                    Call ApplyDataLabelStyle(FillFormat.Fill.SolidColor, plotSet.DataLabelOverrideColor, plotSet.DataLabelPosition, plotSet.FrameDataLabels, plotSet.DataLabel, DataLabelDefaults.Value2, DataLabelStyle, chart)
                    ' Rows count from 1 but label styles count from 0, so row 1's style goes to
                    ' index 0.
                    BarS.DataLabelStyles(i - 1) = DataLabelStyle
                Next
                ' Index 0 is the bar series added above, because the series collection was emptied
                ' at the start.
                Dim Ch3 As Nevron.Chart.NSeries = chart.Series(0)
                Ch3.Values.EmptyDataPoints.ValueMode = Nevron.Chart.EmptyDataPointsValueMode.Skip

            Case BRAVATRO.Enums._BarOrDot.Dot ' ------------ Dot Chart ------------
                DotS = chart.Series.Add(Nevron.Chart.SeriesType.Line)
                DotS.Name = StringTable2.GetText(404486)
                DotS.DataLabelStyle.Visible = False
                DotS.HorizontalAxes = {2, 3}
                DotS.MultiLineMode = Nevron.Chart.MultiLineMode.Overlapped
                DotS.LineSegmentShape = plotSet.LineShape
                DotS.DepthPercent = plotSet.DepthPercent
                ' The connecting-line format is resolved once, without a row index, so the stroke
                ' and fill built here are shared by every dot point.
                ConnectFmt = LineRenderer.GetLineFormat(plotSet.BarS.ConnectBetweenMeans.Line)
                If plotSet.BarS.ShowConnectBetweenMeans = 0 Then ConnectFmt.Transparency = 100
                Call cfLineStructureToNevron(ConnectFmt, StrokeStyle)
                With ConnectFmt
                    Call cfNOVColor(.Fill.SolidColor, .Transparency, FillStyle)
                End With
                For i = 1 To plotIn.SPL.NumRows
                    DataPoint = New Nevron.Chart.NDataPoint(CDbl(plotIn.XYData(i).Y), plotIn.SPL.GroupName(i), FillStyle, StrokeStyle)
                    DotS.AddDataPoint(DataPoint)

                    ' The symbol is chosen per row from SymGroups. It drives both the marker and
                    ' the label colour below.
                    ThisSymbolFmt = LineRenderer.GetCurrentSymbol(i, plotSet.BarS.SymGroups)

                    ' When symbols are off, no marker style is assigned for this index.
                    If plotSet.BarS.ShowSymbol <> 0 Then
                        LineSegStyle = New Nevron.Chart.NMarkerStyle With {.Visible = True}
                        Call ApplySymbolStyle(ThisSymbolFmt, LineSegStyle)
                        DotS.MarkerStyles(i - 1) = LineSegStyle
                    End If

                    DataLabelStyle = New Nevron.Chart.NDataLabelStyle()
                    Call ApplyDataLabelStyle(ThisSymbolFmt.Fill.SolidColor, plotSet.DataLabelOverrideColor, plotSet.DataLabelPosition, plotSet.FrameDataLabels, plotSet.DataLabel, DataLabelDefaults.Value2, DataLabelStyle, chart)
                    DotS.DataLabelStyles(i - 1) = DataLabelStyle

                    ' Each row gets its own drop-line series, placed at the same X position as the
                    ' row's dot.
                    If plotSet.BarS.ShowLine <> 0 Then
                        HiLowLine = New Nevron.Chart.NLineSeries With {.MultiLineMode = Nevron.Chart.MultiLineMode.Overlapped}
                        HiLowLine.Name = StringTable2.GetText(55542) & i
                        HiLowLine.DataLabelStyle.Visible = False
                        HiLowLine.HorizontalAxes = {2, 3}
                        HiLowLine.UseXValues = True

                        ' For row 3 with Y = 12 and a reference value of 0, the two points are (2,
                        ' 12) and (2, 0), which gives a vertical segment at X = 2.
                        HiLowLine.Values.Add(plotIn.XYData(i).Y)
                        HiLowLine.XValues.Add(i - 1)
                        HiLowLine.Values.Add(plotSet.BarReferenceValue)
                        HiLowLine.XValues.Add(i - 1)
                        ' The drop line's stroke is resolved per row with SymGroups and applied to
                        ' the series border style.
                        Fmt = LineRenderer.GetLineFormat(i, plotSet.BarS.Line.Line, plotSet.BarS.SymGroups)
                        With HiLowLine
                            Call cfLineStructureToNevron(Fmt, .BorderStyle)
                        End With
                        Dim SeriesIndex As Integer

                        ' Drop lines are appended after the dot series, so the dot series stays at
                        ' index 0 and the drop lines follow in row order.
                        SeriesIndex = chart.Series.Add(HiLowLine)
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Builds one series per second-level group, numbered 1 to NumGrp2s. Each series receives, in
    ''' row order, only the rows whose Grp2 equals that group's number. The Stack setting decides
    ''' whether the series are clustered, placed in separate rows, or stacked.
    ''' </summary>
    Public Sub AddGroupedBarSeries(ByVal plotIn As BoxPlotModule.BoxPlotInStructure,
                                            ByVal plotSet As BarChart3DBuilder.BarChart3DStructure,
                                            ByRef chart As Nevron.Chart.NChart)

        chart.Series.Clear()
        Dim BarS As Nevron.Chart.NBarSeries
        Dim DataLabelStyle As Nevron.Chart.NDataLabelStyle
        Dim DataPoint As Nevron.Chart.NDataPoint
        Dim FillFormat As ChartStructures.FillFormatStructure
        Dim LineFmt As ChartStructures.LineStructure
        Dim StrokeStyle As Nevron.GraphicsCore.NStrokeStyle
        Dim FillStyle As Nevron.GraphicsCore.NFillStyle

        Dim DotS As Nevron.Chart.NLineSeries
        Dim ConnectFmt As ChartStructures.LineStructure
        Dim i As Integer
        Dim j As Integer
        Dim LineSegStyle As Nevron.Chart.NMarkerStyle
        Dim ThisSymbolFmt As ChartStructures.SymbolStructure

        Select Case plotSet.BarS.BarOrDot
            Case BRAVATRO.Enums._BarOrDot.Bar ' ------------ Bar Chart ------------

                ' Each pass of this loop scans all rows, so the cost grows with NumGrp2s times
                ' NumRows.
                For i = 1 To plotIn.SPL.NumGrp2s
                    BarS = New Nevron.Chart.NBarSeries()
                    With BarS
                        .Name = StringTable2.GetText(65518)
                        .DataLabelStyle.Visible = False
                        .HasBottomEdge = False
                        .HorizontalAxes = {2, 3}
                        .BarShape = plotSet.BarShape
                        .WidthPercent = plotSet.WidthPercent
                        .DepthPercent = plotSet.DepthPercent
                        .OriginMode = Nevron.Chart.SeriesOriginMode.CustomOrigin
                        .Origin = plotSet.BarReferenceValue
                    End With
                    With BarS.Values
                        .EmptyDataPoints.ValueMode = Nevron.Chart.EmptyDataPointsValueMode.Skip
                    End With


                    ' Stack 0, 1 and 2 map to clustered, series and stacked. Any other value
                    ' leaves the series' default mode unchanged.
                    Select Case plotSet.BarS.Stack
                        Case 0
                            BarS.MultiBarMode = Nevron.Chart.MultiBarMode.Clustered
                        Case 1
                            BarS.MultiBarMode = Nevron.Chart.MultiBarMode.Series
                        Case 2
                            BarS.MultiBarMode = Nevron.Chart.MultiBarMode.Stacked
                    End Select

                    ' Set color
                    With BarS
                        ' Fill and border are resolved by group index i, not by row, so every bar
                        ' in one group shares the same colours.
                        FillFormat = LineRenderer.ResolveFormat(i, plotSet.BarS.FillGroups)
                        If plotSet.BarS.ShowFill = 0 Then FillFormat.Transparency = 100
                        With FillFormat
                            Call cfNOVColor(.Fill.SolidColor, .Transparency, FillStyle)
                        End With

                        LineFmt = LineRenderer.GetLineFormat(i, plotSet.BarS.Border.Line, plotSet.BarS.FillGroups)
                        If plotSet.BarS.ShowBorder = 0 Then LineFmt.Transparency = 100
                        Call cfLineStructureToNevron(LineFmt, StrokeStyle)
                    End With

                    ' One label style object is built per group and assigned to every point of
                    ' that group.
                    DataLabelStyle = New Nevron.Chart.NDataLabelStyle()
                    Call ApplyDataLabelStyle(FillFormat.Fill.SolidColor, plotSet.DataLabelOverrideColor, plotSet.DataLabelPosition, plotSet.FrameDataLabels, plotSet.DataLabel, DataLabelDefaults.Value2, DataLabelStyle, chart)

                    ' Initialize SeriesIndx for data labels
                    Dim SeriesIndx As Integer = 0

                    For j = 1 To plotIn.SPL.NumRows
                        ' For example, with rows whose Grp2 values are 1, 2, 1, series 1 receives
                        ' rows 1 and 3 at indices 0 and 1, and series 2 receives row 2 at index 0.
                        If i = plotIn.XYData(j).Grp2 Then

                            SeriesIndx = SeriesIndx + 1

                            ' Points are added with an empty label, so no per-point category text
                            ' is set here.
                            DataPoint = New Nevron.Chart.NDataPoint(CDbl(plotIn.XYData(j).Y), "", FillStyle, StrokeStyle)

                            BarS.AddDataPoint(DataPoint)

                            BarS.DataLabelStyles(SeriesIndx - 1) = DataLabelStyle
                        End If
                    Next

                    ' Series are added in group order, so group i ends up at index i - 1.
                    Dim InsertIndx As Integer = chart.Series.Add(BarS)
                Next
                ' Index 0 is the first group's series, whose empty-point mode was already set to
                ' Skip inside the loop.
                Dim Ch3 As Nevron.Chart.NSeries = chart.Series(0)
                Ch3.Values.EmptyDataPoints.ValueMode = Nevron.Chart.EmptyDataPointsValueMode.Skip

            Case BRAVATRO.Enums._BarOrDot.Dot ' ------------ Dot Chart ------------
                For i = 1 To plotIn.SPL.NumGrp2s
                    DotS = New Nevron.Chart.NLineSeries()
                    With DotS
                        .Name = StringTable2.GetText(404486)
                        .DataLabelStyle.Visible = False
                        .HorizontalAxes = {2, 3}
                        ' This uses the same Stack mapping as the bar branch, applied to the line
                        ' series mode.
                        Select Case plotSet.BarS.Stack
                            Case 0
                                .MultiLineMode = Nevron.Chart.MultiLineMode.Overlapped
                            Case 1
                                .MultiLineMode = Nevron.Chart.MultiLineMode.Series
                            Case 2
                                .MultiLineMode = Nevron.Chart.MultiLineMode.Stacked
                        End Select
                        .LineSegmentShape = plotSet.LineShape
                        .DepthPercent = plotSet.DepthPercent
                    End With

                    ' The connecting line is resolved per group from SymGroups. Its stroke and
                    ' fill are shared by all points of the group.
                    ConnectFmt = LineRenderer.GetLineFormat(i, plotSet.BarS.ConnectBetweenMeans.Line, plotSet.BarS.SymGroups)
                    If plotSet.BarS.ShowConnectBetweenMeans = 0 Then ConnectFmt.Transparency = 100
                    Call cfLineStructureToNevron(ConnectFmt, StrokeStyle)

                    With ConnectFmt
                        Call cfNOVColor(.Fill.SolidColor, .Transparency, FillStyle)
                    End With

                    Dim SubGroupNum As Integer = 0
                    For j = 1 To plotIn.SPL.NumRows
                        If i = plotIn.XYData(j).Grp2 Then
                            ' SubGroupNum is the point's position within this group's series and
                            ' indexes all of the per-point style collections below.
                            SubGroupNum = SubGroupNum + 1
                            DataPoint = New Nevron.Chart.NDataPoint(CDbl(plotIn.XYData(j).Y), "", FillStyle, StrokeStyle)

                            DotS.AddDataPoint(DataPoint)

                            ' The symbol is looked up by group i, not by row j, so every marker in
                            ' one group uses the same symbol.
                            ThisSymbolFmt = LineRenderer.GetCurrentSymbol(i, plotSet.BarS.SymGroups)

                            If plotSet.BarS.ShowSymbol <> 0 Then
                                LineSegStyle = New Nevron.Chart.NMarkerStyle With {.Visible = True}
                                Call ApplySymbolStyle(ThisSymbolFmt, LineSegStyle)
                                DotS.MarkerStyles(SubGroupNum - 1) = LineSegStyle
                            End If

                            DataLabelStyle = New Nevron.Chart.NDataLabelStyle()
                            Call ApplyDataLabelStyle(ThisSymbolFmt.Fill.SolidColor, plotSet.DataLabelOverrideColor, plotSet.DataLabelPosition, plotSet.FrameDataLabels, plotSet.DataLabel, DataLabelDefaults.Value2, DataLabelStyle, chart)

                            DotS.DataLabelStyles(SubGroupNum - 1) = DataLabelStyle
                            ' Fill and border are also set per point, repeating the group-wide
                            ' styles at each index.
                            DotS.FillStyles(SubGroupNum - 1) = FillStyle
                            DotS.BorderStyles(SubGroupNum - 1) = StrokeStyle
                        End If
                    Next

                    Dim DSIndx As Integer = chart.Series.Add(DotS)
                    ' This clears only the local variable; the series remains in the chart's
                    ' collection.
                    DotS = Nothing
                Next
        End Select

    End Sub

    ''' <summary>
    ''' For each of the X, Y and Z directions, adds one mean-plane marker per group to the matching
    ''' axis. It does so only when that direction's line or fill is switched on.
    ''' </summary>
    Public Sub ConfigureMeanPlaneAxes(ByVal plot As ScatterPlotModels.ScatterPlot3DType,
                                                 ByVal meanPlanes() As ChartStructures.MeanPlaneGroup,
                                                 ByRef chart As Nevron.Chart.NChart)

        With plot

            ' A direction is processed if either its line or its fill is active. Or evaluates both
            ' conditions.
            If .MeanPlaneXLine.Active <> 0 Or .MeanPlaneXFill.Active <> BRAVATRO.Enums._YesNo.No Then
                ' Criss-cross plane lines
                Dim i As Integer
                ' The meanPlanes array is read from index 1 up to NumGroups, so it must hold an
                ' element for each group at those indices.
                For i = 1 To plot.PD.NumGroups
                    Call AddMeanPlaneMarker(i, 2, plot, meanPlanes(i), chart.Axes(Nevron.Chart.StandardAxis.PrimaryX))
                Next i
            End If
            If .MeanPlaneYLine.Active <> 0 Or .MeanPlaneYFill.Active <> BRAVATRO.Enums._YesNo.No Then
                Dim j As Integer
                For j = 1 To plot.PD.NumGroups
                    ' The Y direction follows the same per-group pattern, targeting the primary Y
                    ' axis.
                    Call AddMeanPlaneMarker(j, 0, plot, meanPlanes(j), chart.Axes(Nevron.Chart.StandardAxis.PrimaryY))
                Next j
            End If
            If .MeanPlaneZLine.Active <> 0 Or .MeanPlaneZFill.Active <> BRAVATRO.Enums._YesNo.No Then
                Dim m As Integer
                For m = 1 To plot.PD.NumGroups
                    ' The Z direction targets the depth axis.
                    Call AddMeanPlaneMarker(m, 4, plot, meanPlanes(m), chart.Axes(Nevron.Chart.StandardAxis.Depth))
                Next m
            End If
        End With

    End Sub

End Module
End Namespace
