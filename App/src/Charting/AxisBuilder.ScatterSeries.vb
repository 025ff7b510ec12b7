' Builds the point and line series of a 3D scatter chart from grouped X/Y/Z rows.
' BuildScatterSeries first empties the chart and makes one point series per group, styled through
' ApplySymbolStyle and ConfigureSeries. It then reads each axis's current range and adds only rows
' inside all three ranges. For each added row it may also add separate two-point line series: a
' residual line to the group's fitted surface and drop lines or bars toward the range limits.
' ApplySymbolStyle maps a symbol structure onto a point series' shape, fill, size and border.
Imports BRAVATRO.Enums
Imports Nevron.Chart
Imports Nevron.GraphicsCore

Namespace Charting
Partial Module AxisBuilder

    ''' <summary>
    ''' Chart is cleared and rebuilt on every call. MeanPlanes is indexed by group number and must
    ''' cover every group that appears in Data.XYZData.
    ''' </summary>
    Public Sub BuildScatterSeries(ByVal Data As ScatterPlotModels.ScatterPlot3DInType, ByVal Plot As ScatterPlotModels.ScatterPlot3DType, ByVal MeanPlanes() As ChartStructures.MeanPlaneGroup, ByRef Chart As NChart)

        ' Clear our chart
        Chart.Series.Clear()

        ' The array is sized NumGroups + 1, so slots 1 to NumGroups are used and slot 0 stays
        ' Nothing; group numbers in the data must use the same 1-based range.
        Dim Bars(Data.SPL.NumGroups) As NPointSeries
        ' Add a series for each group, that way we can have different symbols for each
        For GroupIndex As Integer = 1 To Data.SPL.NumGroups
            ' Because each group has its own series, each group gets its own name, symbol and
            ' legend entry.
            Bars(GroupIndex) = CType(Chart.Series.Add(SeriesType.Point), NPointSeries)
            With Bars(GroupIndex)
                .Name = Data.SPL.GroupName(GroupIndex)

                ' Determine the Symbol information to use
                Dim Symbol As ChartStructures.SymbolStructure = LineRenderer.GetCurrentSymbol(GroupIndex, Plot.Symbols)
                ' When symbols are hidden, the series is still created with full transparency, so
                ' its points and labels are still added below.
                If Plot.Symbols.ShowSymbols = 0 Then
                    ' symbols are turned off
                    Symbol.BorderColorTransparency = 100
                    Symbol.FillTransparency = 100
                End If
                ApplySymbolStyle(Symbol, Bars(GroupIndex))
                ConfigureSeries(Symbol, Plot, Bars(GroupIndex), Chart)
                ' The same method, named by a string table entry, is invoked on the series once
                ' for each of axes 0 to 4. Each call passes a property of that axis, also read by
                ' name, together with True.
                CallByName(Bars(GroupIndex), StringTable2.GetText(535891), CallType.Method, CallByName(Chart.Axes(0), StringTable2.GetText(535918), CallType.Get), True)
                CallByName(Bars(GroupIndex), StringTable2.GetText(535891), CallType.Method, CallByName(Chart.Axes(1), StringTable2.GetText(535918), CallType.Get), True)
                CallByName(Bars(GroupIndex), StringTable2.GetText(535891), CallType.Method, CallByName(Chart.Axes(2), StringTable2.GetText(535918), CallType.Get), True)
                CallByName(Bars(GroupIndex), StringTable2.GetText(535891), CallType.Method, CallByName(Chart.Axes(3), StringTable2.GetText(535918), CallType.Get), True)
                CallByName(Bars(GroupIndex), StringTable2.GetText(535891), CallType.Method, CallByName(Chart.Axes(4), StringTable2.GetText(535918), CallType.Get), True)
                ' The point series is cast to its scatter base types to switch on explicit X and Z
                ' values; without this, points would be placed by index instead of by their
                ' coordinates.
                CType(Bars(GroupIndex), NXYScatterSeries).UseXValues = True
                CType(Bars(GroupIndex), NXYZScatterSeries).UseZValues = True
                .InflateMargins = True
            End With
        Next GroupIndex

        Dim InArea As Boolean = True
        Dim Li, Group, Row As Integer

        ' Get old min and max
        Dim Xmin As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(2), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535931), CallType.Get))
        Dim Xmax As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(2), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535942), CallType.Get))
        Dim Ymin As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(0), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535931), CallType.Get))
        Dim Ymax As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(0), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535942), CallType.Get))
        Dim Zmin As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(4), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535931), CallType.Get))
        Dim Zmax As Double = CDbl(CallByName(CallByName(CallByName(Chart.Axes(4), StringTable2.GetText(379338), CallType.Get), StringTable2.GetText(179036), CallType.Get), StringTable2.GetText(535942), CallType.Get))

        For Row = 1 To Data.SPL.NumRows
            ' Group indexes Bars, MeanPlanes and the symbol groups directly, so a value outside 1
            ' to NumGroups raises an index error.
            Group = Data.XYZData(Row).Group
            InArea = True

            Dim XVal As Double = CDbl(Data.XYZData(Row).X)
            Dim Val As Double = CDbl(Data.XYZData(Row).Y)
            Dim ZVal As Double = CDbl(Data.XYZData(Row).Z)

            ' Check to see if data point is in the area selected
            If AxisRangeCalculator.IsWithin(XVal, Xmin, Xmax) = False Then InArea = False
            If AxisRangeCalculator.IsWithin(Val, Ymin, Ymax) = False Then InArea = False
            If AxisRangeCalculator.IsWithin(ZVal, Zmin, Zmax) = False Then InArea = False

            If InArea = True Then
                ' Y goes into Values, while X and Z go into the separate XValues and ZValues
                ' lists. All three lists must grow together so the indexes keep matching.
                Bars(Group).Values.Add(Val)
                CType(Bars(Group), NXYScatterSeries).XValues.Add(XVal)
                CType(Bars(Group), NXYZScatterSeries).ZValues.Add(ZVal)

                ' The label is added at the same index as the point, so each row's text stays
                ' paired with its coordinates.
                Li = Bars(Group).Labels.Add(Data.XYZData(Row).Text)

                ' Add Residual Line
                If MeanPlanes(Group).NumTerms > 0 Then
                    If Plot.ResidLine.Active <> 0 Then
                        ' Each residual is its own two-point line series, from the actual point to
                        ' the predicted point at the same X and Z.
                        Dim ResidualSeries As New NLineSeries
                        With ResidualSeries
                            ' Set actual point
                            .Values.Add(Val)
                            DirectCast(ResidualSeries, NXYScatterSeries).XValues.Add(XVal)
                            DirectCast(ResidualSeries, NXYZScatterSeries).ZValues.Add(ZVal)

                            ' Predicted Y is c1 + c2·X + c3·Z + c4·X·Z + c5·X² + c6·Z². For
                            ' example, with coefficients 1, 2, 3, 0, 0, 0 and X = 2, Z = 4, the
                            ' result is 1 + 4 + 12 = 17.
                            Dim Predicted As Double = MeanPlanes(Group).Coefficients(1) + XVal * MeanPlanes(Group).Coefficients(2) + ZVal * MeanPlanes(Group).Coefficients(3) _
                                                      + (XVal * ZVal * MeanPlanes(Group).Coefficients(4)) + (XVal * XVal * MeanPlanes(Group).Coefficients(5)) _
                                                      + (ZVal * ZVal * MeanPlanes(Group).Coefficients(6))

                            ' See if the line moves away from the area selected
                            If AxisRangeCalculator.IsWithin(Predicted, Ymin, Ymax) = False Then
                                ' If the predicted end leaves the Y range, a clip mode property is
                                ' set by name to value 1 on axes 0 and 1. The line is still added
                                ' with its unclipped predicted value.
                                CallByName(Chart.Axes(0), StringTable2.GetText(535949), CallType.Let, CType(1, AxisClipMode))
                                CallByName(Chart.Axes(1), StringTable2.GetText(535949), CallType.Let, CType(1, AxisClipMode))
                            End If
                            .Values.Add(Predicted)
                            DirectCast(ResidualSeries, NXYScatterSeries).XValues.Add(XVal)
                            DirectCast(ResidualSeries, NXYZScatterSeries).ZValues.Add(ZVal)

                            ' The residual line format is resolved per group through LineRenderer,
                            ' using the residual line settings together with the symbol settings.
                            Dim Style As ChartStructures.LineStructure = LineRenderer.GetLineFormat(Group, Plot.ResidLine.Line, Plot.Symbols)
                            SetStrokeStyle(Style, .BorderStyle)
                            .LineSegmentShape = LineSegmentShape.Line
                            .DataLabelStyle.Visible = False
                            CType(ResidualSeries, NXYScatterSeries).UseXValues = True
                            CType(ResidualSeries, NXYZScatterSeries).UseZValues = True
                            .InflateMargins = True
                            ' Legend mode 0 is assigned to helper lines.
                            .Legend.Mode = CType(0, SeriesLegendMode)
                        End With
                        ' The returned series index is not used afterward.
                        Dim Ri As Integer = Chart.Series.Add(ResidualSeries)
                    End If
                End If
                ' The loop covers every enum value from MinX through MaxZ, so it relies on those
                ' six values being contiguous in the enum's declaration.
                For Plane As ProjectionPlane = ProjectionPlane.MinX To ProjectionPlane.MaxZ
                    If (Plot.DataLine(Plane).Active <> 0) Or (Plot.DataBar(Plane).Active <> 0) Then
                        Dim BarLineSeries As New NLineSeries
                        With BarLineSeries
                            ' Always add Actual Point
                            .Values.Add(Val)
                            DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(XVal)
                            DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(ZVal)

                            ' The second point keeps two of the actual coordinates and replaces
                            ' the third with the matching axis bound. For example, MinZ with a
                            ' point at (2, 5, 4) and Zmin 0 gives a line to (2, 5, 0).
                            Select Case Plane
                                Case ProjectionPlane.MinX
                                    .Values.Add(Val)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(Xmin)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(ZVal)
                                Case ProjectionPlane.MaxX
                                    .Values.Add(Val)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(Xmax)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(ZVal)
                                Case ProjectionPlane.MinY
                                    .Values.Add(Ymin)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(XVal)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(ZVal)
                                Case ProjectionPlane.MaxY
                                    .Values.Add(Ymax)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(XVal)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(ZVal)
                                Case ProjectionPlane.MinZ
                                    .Values.Add(Val)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(XVal)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(Zmin)
                                Case ProjectionPlane.MaxZ
                                    .Values.Add(Val)
                                    DirectCast(BarLineSeries, NXYScatterSeries).XValues.Add(XVal)
                                    DirectCast(BarLineSeries, NXYZScatterSeries).ZValues.Add(Zmax)
                            End Select

                            ' When both the bar and the line are active for a plane, only the bar
                            ' style is used.
                            If Plot.DataBar(Plane).Active <> 0 Then
                                ' The bar settings are cloned so that the group colours copied in
                                ' below do not change the shared plot settings.
                                Dim BarStyle As ChartStructures.BarType = CType(Plot.DataBar(Plane).Clone, ChartStructures.BarType)
                                ' Fill type 2 takes the fill from the symbol settings: the row's
                                ' own group when the format source is Multiple, otherwise group 0.
                                If BarStyle.FillType = 2 Then
                                    If Plot.Symbols.FormatSource = _ObjectFormatSource.Multiple Then
                                        BarStyle.Fill.SolidColor = Plot.Symbols.Group(Group).Fill.SolidColor
                                        BarStyle.FillTransparency = Plot.Symbols.Group(Group).FillTransparency
                                    Else
                                        BarStyle.Fill.SolidColor = Plot.Symbols.Group(0).Fill.SolidColor
                                        BarStyle.FillTransparency = Plot.Symbols.Group(0).FillTransparency
                                    End If
                                End If

                                Dim BorderStyle As New ChartStructures.LineStructure
                                ' Border type 2 follows the same group rule as the fill. Any other
                                ' border type uses the bar's own border colour and transparency.
                                If BarStyle.BorderType = 2 Then
                                    If Plot.Symbols.FormatSource = _ObjectFormatSource.Multiple Then
                                        BorderStyle.Fill.SolidColor = Plot.Symbols.Group(Group).BorderColor
                                        BorderStyle.Transparency = Plot.Symbols.Group(Group).BorderColorTransparency

                                    Else
                                        BorderStyle.Fill.SolidColor = Plot.Symbols.Group(0).BorderColor
                                        BorderStyle.Transparency = Plot.Symbols.Group(0).BorderColorTransparency
                                    End If
                                Else
                                    BorderStyle.Fill.SolidColor = Drawing.Color.FromArgb(BarStyle.BorderColor)
                                    BorderStyle.Transparency = BarStyle.BorderColorTransparency
                                End If

                                SetStrokeStyle(BorderStyle, .BorderStyle)
                                SetFillStyle(BarStyle.Fill.SolidColor, BarStyle.FillTransparency, .FillStyle)
                                .BorderStyle.Width = ToLength(BarStyle.BorderWidth)
                                ' A bar is drawn as a tube segment whose thickness comes from the
                                ' bar width, while its border width is set separately.
                                .LineSegmentShape = LineSegmentShape.Tube
                                .LineSize = ToLength(BarStyle.Width)

                            Else
                                ' A plain projection line resolves its format per group, in the
                                ' same way as the residual line.
                                Dim Style As ChartStructures.LineStructure = LineRenderer.GetLineFormat(Group, Plot.DataLine(Plane).Line, Plot.Symbols)
                                SetStrokeStyle(Style, .BorderStyle)
                                .LineSegmentShape = LineSegmentShape.Line
                            End If

                            .DataLabelStyle.Visible = False

                            DirectCast(BarLineSeries, NXYScatterSeries).UseXValues = True
                            DirectCast(BarLineSeries, NXYZScatterSeries).UseZValues = True
                            .InflateMargins = True
                            .Legend.Mode = CType(0, SeriesLegendMode)
                        End With
                        ' Each projection becomes its own series, so a row can add up to six of
                        ' these series in addition to its residual.
                        Dim lr As Integer = Chart.Series.Add(BarLineSeries)
                    End If
                Next Plane
            End If
        Next Row
    End Sub
    ''' <summary>
    ''' Copies shape, fill, size and border from the symbol structure onto the series. Series is
    ''' ByRef, but only its properties are changed here.
    ''' </summary>
    Public Sub ApplySymbolStyle(ByVal Symbol As ChartStructures.SymbolStructure, ByRef Series As Nevron.Chart.NPointSeries)
        With Symbol
            Series.PointShape = GetPointShape(DirectCast(.Shape.Value, _SymbolShapes))
            SetFillStyle(.Fill.SolidColor, .FillTransparency, Series.FillStyle)
            ' Size is relative to the parent, at 2.4 percent times PcntSize / 100. For example,
            ' PcntSize 100 gives 2.4 percent and PcntSize 50 gives 1.2 percent.
            Series.Size = New NLength(2.4F * (.PcntSize / 100.0F), NRelativeUnit.ParentPercentage)
            ' BorderWidth is converted to Integer with CInt, which rounds to the nearest whole
            ' number before the stroke is set.
            SetStrokeStyle(.BorderColor, .BorderColorTransparency, CInt(.BorderWidth), 1, Series.BorderStyle)
        End With
    End Sub
End Module
End Namespace
