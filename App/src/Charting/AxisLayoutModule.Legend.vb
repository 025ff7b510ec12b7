' Draws the plot-area layers and the legend of a chart from line data that has already been
' computed. DrawPlotLines is called once per layer number (10 to 15) and runs exactly one branch:
' main line shades, reference line shades, main lines, reference lines with value labels, raw data
' symbols, or mean symbols with their labels. Each point is placed by transforming a value with
' the scale of Axis(2) for X or Axis(0) for Y, then converting it to pixels with that axis's
' intercept and slope. DrawLegend fills and frames the legend box, lays out its sections, and then
' follows the legend's entry order to draw each kind of entry. A BackgroundWorker is polled so
' that long layers can stop early.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisLayoutModule
    ''' <summary>
    ''' The layer number selects a single branch of the ElseIf chain. Any other layer number draws
    ''' nothing, and so do layers 14 and 15 when their symbol switch is off. lineData is indexed by
    ''' line kind: 0 holds raw data, 1 the main line, and 2 to MaxDataIndex the further lines.
    ''' </summary>
    Private Sub DrawPlotLines(ByVal layer As Integer, ByVal lineData() As QCPlotLineDataType, ByVal plot As QCPlotType, ByRef gr As System.Drawing.Graphics, ByRef worker As System.ComponentModel.BackgroundWorker)
        ' Layer 11 draws the main line, index 1. If ActiveLines lacks 1 the sub returns at once.
        ' AverageStdDev charts draw it as band lines with the band on; other data types draw plain
        ' line groups.
        If layer = 11 Then '---------------------------- 11 LINES --------------------------------------
            If plot.ActiveLines.Contains(1) Then
                If plot.PlotLines(1).PlotLine.Active Then
                    Select Case plot.DataType
                        Case DataKind.AverageStdDev
                            DrawBandLines(lineData(1), plot.PlotLines(1), plot.Meta, gr, True)
                        Case Else
                            DrawLineGroups(lineData(1), plot.PlotLines(1), plot.Meta, gr)
                    End Select
                End If
            Else
                Exit Sub
            End If
        ElseIf worker.CancellationPending Then
            Exit Sub
        ElseIf layer = 13 Then '---------------------------- 13 LINE STRENGTH --------------------------------------
            ' Covers kinds 2 to MaxDataIndex. A kind is drawn only when its line is active and its
            ' number is in ActiveLines; `And` evaluates both sides.
            For lineKind As LineLabelKind = CType(2, LineLabelKind) To CType(plot.MaxDataIndex, LineLabelKind)
                If plot.PlotLines(lineKind).PlotLine.Active <> 0 And plot.ActiveLines.Contains(CInt(lineKind)) Then
                    Dim showBand As Boolean = True
                    Select Case lineKind
                        Case LineLabelKind.Center, LineLabelKind.CenterUnlabeled
                            DrawLineGroups(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr)
                        Case LineLabelKind.Lower
                            ' On a StdDev chart whose Y reference minimum is 0, the band is hidden
                            ' unless some lower value in group 1 is nonzero. For example, lowers
                            ' 0, 0, 0.4 stop the scan at the third point and keep the band. Only
                            ' group 1 is scanned.
                            If plot.DataType = DataKind.StdDev AndAlso plot.Axis(0).Ref.Minimum = 0 Then
                                showBand = False
                                For pointIndex = 1 To lineData(lineKind).Groups(1).NumDataPoints
                                    If lineData(lineKind).Groups(1).XYData(pointIndex).Lower <> 0 Then
                                        showBand = True
                                        Exit For
                                    End If
                                Next
                            End If
                            DrawBandLines(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr, showBand)
                        ' Spread is drawn both as line groups and as band lines.
                        Case LineLabelKind.Spread
                            DrawLineGroups(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr)
                            DrawBandLines(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr, True)
                        Case LineLabelKind.First
                            DrawBandLines(lineData(6), plot.PlotLines(lineKind), plot.Meta, gr, True)
                            If plot.PlotLines(7).PlotLine.Active = False Then
                                DrawBandLines(lineData(7), plot.PlotLines(lineKind), plot.Meta, gr, True)
                            End If
                        Case LineLabelKind.Second
                            DrawBandLines(lineData(7), plot.PlotLines(lineKind), plot.Meta, gr, True)
                            If plot.PlotLines(8).PlotLine.Active = False Then
                                DrawBandLines(lineData(8), plot.PlotLines(lineKind), plot.Meta, gr, True)
                            End If
                        Case Else
                            DrawBandLines(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr, True)
                    End Select
                    ' Every kind drawn here gets value labels except CenterUnlabeled. showBand is
                    ' passed through, and it can only be False after the Lower case.
                    Select Case lineKind
                        Case LineLabelKind.CenterUnlabeled
                        Case Else
                            DrawRefValLabels(lineData(lineKind), plot.LineValLabs, plot.Meta, gr, showBand)
                    End Select
                End If
            Next
        ElseIf worker.CancellationPending Then
            Exit Sub
        ElseIf layer = 10 Then '---------------------------- 10 LINES SHADES --------------------------------------
            If plot.ActiveLines.Contains(1) Then
                If plot.PlotLines(1).PlotLineShade.Active <> _YesNo.No Then
                    Select Case plot.DataType
                        Case DataKind.AverageStdDev
                            DrawPlotLines(lineData(1), plot.PlotLines(1), plot.Meta, gr)
                        Case Else
                            DrawFillGroups(lineData(1), plot.PlotLines(1), plot.Meta, gr)
                    End Select
                End If
            Else
                Exit Sub
            End If
        ElseIf worker.CancellationPending Then
            Exit Sub
        ElseIf layer = 12 Then '---------------------------- 12 LINE STRENGTH SHADES --------------------------------------
            ' Layer 12 applies the same filter as layer 13, but tests the shade flag instead of
            ' the line flag. First fills between lineData(6) and lineData(7), and Second between 7
            ' and 8, whatever the active state of those lines.
            For lineKind As LineLabelKind = CType(2, LineLabelKind) To CType(plot.MaxDataIndex, LineLabelKind)
                If plot.PlotLines(lineKind).PlotLineShade.Active <> _YesNo.No And plot.ActiveLines.Contains(CInt(lineKind)) Then
                    Select Case lineKind
                        Case LineLabelKind.Center, LineLabelKind.CenterUnlabeled
                            DrawFillGroups(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr)
                        Case LineLabelKind.First
                            DrawFillBetween(lineData(6), lineData(7), plot.PlotLines(lineKind), plot.Meta, gr)
                        Case LineLabelKind.Second
                            DrawFillBetween(lineData(7), lineData(8), plot.PlotLines(lineKind), plot.Meta, gr)
                        Case Else
                            DrawPlotLines(lineData(lineKind), plot.PlotLines(lineKind), plot.Meta, gr)
                    End Select
                End If
            Next
        ElseIf worker.CancellationPending Then
            Exit Sub
        ElseIf layer = 14 And plot.ShowRawDataSymbols = _YesNo.Yes Then '---------------------------- Raw Data SYMBOLS --------------------------------------
            If plot.ActiveLines.Contains(0) Then 'Raw Data always first - add raw data symbol to plot area
                For grp = 1 To plot.PD.NumGroups
                    For idx = 1 To lineData(0).Groups(grp).NumDataPoints
                        ' Cancellation is polled only at every 1000th point (1000, 2000, ...),
                        ' which keeps the check cheap on large groups.
                        If idx Mod 1000 = 0 Then If worker.CancellationPending Then Exit Sub
                        With lineData(0).Groups(grp).XYData(idx)
                            If .XYInBounds Then
                                Dim x0 As Double = AxisRangeCalculator.TransformValue(.X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                                Dim y0 As Double = AxisRangeCalculator.TransformValue(.Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                                ' A point is skipped when either transformed coordinate equals
                                ' -1.7E+308.
                                If x0 <> -1.7E+308 And y0 <> -1.7E+308 Then
                                    ' ToPixel receives the transformed value twice along with the
                                    ' axis intercept and slope. X always comes from Axis(2) and Y
                                    ' from Axis(0).
                                    Dim x As Single = AxisGeometry.ToPixel(x0, x0, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                                    Dim y As Single = AxisGeometry.ToPixel(y0, y0, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                                    LineRenderer.DrawSymbol(plot.RawDataSymbol, x, y, gr)
                                End If
                            End If
                        End With
                    Next
                Next
            End If
        ElseIf layer = 15 And plot.ShowMeanSymbols = _YesNo.Yes Then '---------------------------- Mean SYMBOLS --------------------------------------
            ' Layer 15 draws symbols for the main line's points (lineData(1)) and needs kind 1 in
            ' ActiveLines.
            Dim numRecords As Integer, addMean As Boolean
            If plot.ActiveLines.Contains(1) Then 'Means always 2nd
                ' AverageStdDev draws two symbols per point: record 1 from Lower and record 2 from
                ' Upper, with out-of-control labels always allowed. Other types draw one symbol
                ' from Y and add those labels only when ShowLabelOutsideLimits is set.
                If plot.DataType = DataKind.AverageStdDev Then 'Assume two symbols
                    numRecords = 2
                    addMean = True
                Else
                    numRecords = 1
                    addMean = plot.ShowLabelOutsideLimits
                End If
                For grp = 1 To plot.PD.NumGroups
                    For idx = 1 To lineData(1).Groups(grp).NumDataPoints
                        If idx Mod 1000 = 0 Then If worker.CancellationPending Then Exit Sub
                        With lineData(1).Groups(grp).XYData(idx)
                            ' X is transformed once per point and shared by both records.
                            Dim x0 As Double = AxisRangeCalculator.TransformValue(.X, plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                            For rec = 1 To numRecords
                                Dim oOC As Boolean, oINB As Boolean, y0 As Double
                                Select Case plot.DataType
                                    Case DataKind.AverageStdDev
                                        If rec = 1 Then
                                            oOC = .LowerOutofControl
                                            oINB = .LowerInBounds
                                            y0 = AxisRangeCalculator.TransformValue(.Lower, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                                        Else
                                            oOC = .UpperOutofControl
                                            oINB = .UpperInBounds
                                            y0 = AxisRangeCalculator.TransformValue(.Upper, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                                        End If
                                    Case Else
                                        oOC = .XYOutofControl
                                        oINB = .XYInBounds
                                        y0 = AxisRangeCalculator.TransformValue(.Y, plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                                End Select
                                If x0 <> -1.7E+308 And y0 <> -1.7E+308 Then
                                    ' Only in-bounds values get a symbol or labels. The
                                    ' out-of-control flag chooses which symbol is drawn.
                                    If oINB Then
                                        Dim x As Single = AxisGeometry.ToPixel(x0, x0, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                                        Dim y As Single = AxisGeometry.ToPixel(y0, y0, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                                        If oOC Then
                                            LineRenderer.DrawSymbol(plot.OutofControlSymbol, x, y, gr)
                                        Else
                                            LineRenderer.DrawSymbol(plot.InControlSymbol, x, y, gr)
                                        End If
                                        If plot.DataLabel.Active = 1 Then
                                            ' The label object on plot is shared by all points, so
                                            ' its text is rebuilt from empty for every record
                                            ' before use.
                                            plot.DataLabel.Text = ""
                                            If addMean Then
                                                If oOC Then plot.DataLabel.Text = .DataLabel
                                            End If
                                            If plot.ShowLabelRuns Then
                                                ' A positive runs count is placed in front of any
                                                ' existing text. RunsValue 4 with label "X" gives
                                                ' "4", then separator text 50052, then "X"; with no
                                                ' label it gives just "4".
                                                If .RunsValue > 0 Then plot.DataLabel.Text = .RunsValue & If(plot.DataLabel.Text <> "", StringTable2.GetText(50052) & plot.DataLabel.Text, "")
                                            End If
                                            If plot.DataLabel.Text <> "" Then
                                                If oOC Then
                                                    ' The label offset uses the size of the symbol that
                                                    ' was actually drawn.
                                                    LineRenderer.DrawTickLabel(x, y, plot.DataLabel, plot.DataLabelPosition, plot.OutofControlSymbol.PcntSize, gr)
                                                Else
                                                    LineRenderer.DrawTickLabel(x, y, plot.DataLabel, plot.DataLabelPosition, plot.InControlSymbol.PcntSize, gr)
                                                End If
                                            End If
                                        End If
                                        If plot.DataPointLabel.Active = 1 Then
                                            ' On AverageStdDev charts the point label is formatted
                                            ' as a lower or upper label to match the record. Its
                                            ' offset always uses InControlSymbol's size.
                                            If plot.DataType = DataKind.AverageStdDev Then
                                                If rec = 1 Then
                                                    plot.DataPointLabel.Text = CStr(LineParser.FormatLowerLabel(.DataPointLabel, StringTable2.GetText(536137), StringTable2.GetText(536148)))
                                                Else
                                                    plot.DataPointLabel.Text = CStr(LineParser.FormatUpperLabel(.DataPointLabel, StringTable2.GetText(536137), StringTable2.GetText(536161)))
                                                End If
                                            Else
                                                plot.DataPointLabel.Text = .DataPointLabel
                                            End If
                                            LineRenderer.DrawTickLabel(x, y, plot.DataPointLabel, plot.DataPointLabelPosition, plot.InControlSymbol.PcntSize, gr)
                                        End If
                                    End If
                                End If
                            Next
                        End With
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws nothing when ShowLegend is off. The right and bottom edges are Left+Width and
    ''' Top+Height. Fill comes before the frame so the frame stays visible, and sections are laid
    ''' out before entries are drawn.
    ''' </summary>
    Private Sub DrawLegend(ByVal plot As QCPlotType, ByRef gr As System.Drawing.Graphics)
        Dim legendLeft As Integer = plot.Legend.Left
        If plot.Legend.ShowLegend Then
            Dim legendBottom As Integer, legendRight As Integer = plot.Legend.Left + plot.Legend.Width
            legendBottom = plot.Legend.Top + plot.Legend.Height
            If plot.Legend.ShowFill Then LineRenderer.FillLegendArea(plot.Legend.Transparency, plot.Legend.Fill, legendLeft, legendRight, plot.Legend.Top, legendBottom, gr)
            If plot.Legend.ShowFrame Then LineRenderer.DrawLegendFrame(plot.Legend.Frame, legendLeft, legendRight, plot.Legend.Top, legendBottom, gr)
            LegendLayout.LayoutLegendSections(3, plot.Legend, gr)
            DrawLegendEntries(3, plot, gr)
        End If
    End Sub
    Private Sub DrawLegendEntries(ByVal entryKind As Integer, ByRef plot As QCPlotType, ByRef gr As System.Drawing.Graphics)
        ' EntryId is reset before the entries are drawn. The loop includes NumEntryOrder, so slots
        ' 0 to NumEntryOrder of EntryOrder are read. Any code other than 0 to 3 is skipped.
        plot.Legend.EntryId = 0
        For i As Integer = 0 To plot.Legend.NumEntryOrder
            Select Case plot.Legend.EntryOrder(i)
                Case 0 'LINES
                    ' Symbol entries are limited to three groups and get a fresh, empty tickmark.
                    DrawLegendSymbols(entryKind, 3, plot.PlotLines(1).PlotLine.Line, plot.InControlSymbol, plot.OutofControlSymbol, plot.RawDataSymbol, plot.ShowMeanSymbols, plot.ShowRawDataSymbols, New ChartStructures.TickmarkStructure, plot.Legend, gr)
                Case 1 'PLOT LINES
                    For lineIndex As Integer = 1 To plot.MaxDataIndex
                        DrawPlotLineEntry(entryKind, lineIndex, plot.PlotLines(lineIndex).PlotLine, plot.Legend, gr)
                    Next
                Case 2 'EXTRA LINES
                    LegendLayout.DrawVerticalLabels(entryKind, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line, gr)
                Case 3 'SYMBOLS
                    LegendLayout.DrawExtraSymbolEntries(entryKind, plot.Legend, plot.ExtraSymbols, gr)
            End Select
        Next
    End Sub
    Private Sub DrawLegendSymbols(ByVal entryKind As Integer, ByVal groupCount As Integer, ByRef lineGroups As ChartStructures.LineGroupsStructure, ByRef inControlSymbol As ChartStructures.SymbolStructure, ByRef outOfControlSymbol As ChartStructures.SymbolStructure, ByRef rawSymbol As ChartStructures.SymbolStructure, ByRef showMeanSymbols As Integer, ByRef showRawSymbols As Integer, ByRef tickmark As ChartStructures.TickmarkStructure, ByRef legend As ChartStructures.LegendType, ByRef gr As System.Drawing.Graphics)
        Dim label As String = Nothing, symbol As ChartStructures.SymbolStructure
        Dim entryCount As Integer
        ' Groups are visited in GroupOrder sequence, and entryCount restarts at 0 for each group
        ' before LayoutEntry.
        For orderIndex = 1 To legend.NumGLab
            Dim groupId As Integer = legend.GroupOrder(orderIndex)
            With legend.GLab(groupId)
                entryCount = 0
                ' A group appears only if it is shown, group display is on in the legend, and its
                ' id is within groupCount.
                If .Show <> 0 And .ShowGroup And legend.ShowGroups = 1 And groupId <= groupCount Then
                    Dim showEntry As Boolean = False
                    ' Groups 1 and 2 depend on showMeanSymbols being 1, and group 3 on
                    ' showRawSymbols being 1. Any higher id stays hidden.
                    Select Case groupId
                        Case 1
                            If showMeanSymbols = 1 Then showEntry = True
                        Case 2
                            If showMeanSymbols = 1 Then showEntry = True
                        Case 3
                            If showRawSymbols = 1 Then showEntry = True
                    End Select
                    If showEntry Then
                        Select Case groupId
                            Case 1
                                symbol = inControlSymbol
                            Case 2
                                symbol = outOfControlSymbol
                            Case Else
                                symbol = rawSymbol
                        End Select
                        ' A CustomLabel of 0 takes the group's default text from the string table;
                        ' otherwise the group's own text is used.
                        If .CustomLabel = 0 Then
                            Select Case groupId
                                Case 1
                                    label = StringTable2.GetText(435014)
                                Case 2
                                    label = StringTable2.GetText(435035)
                                Case 3
                                    label = StringTable2.GetText(99985)
                            End Select
                        Else
                            label = legend.GLab(groupId).TxT.Text
                        End If
                        LegendLayout.LayoutEntry(0, entryKind, groupId, entryCount, label, legend, symbol, gr)
                    End If
                End If
            End With
        Next
    End Sub
    Private Sub DrawExtraSymbols(ByVal plot As QCPlotType, ByRef gr As System.Drawing.Graphics)
        For symbolIndex As Integer = 1 To plot.ExtraSymbols.NumRefs
            With plot.ExtraSymbols.Ref(symbolIndex)
                ' The product is nonzero only when both Active and Valid are nonzero.
                If .Active * .Valid Then
                    ' The plot-area test uses the raw location before the axis transform.
                    If LineRenderer.IsInPlotArea(CDbl(.LocationX), CDbl(.LocationY), plot.Meta) Then
                        Dim x0 As Double = AxisRangeCalculator.TransformValue(CDbl(plot.ExtraSymbols.Ref(symbolIndex).LocationX), plot.Axis(2).Scale, plot.Axis(2).LogBaseId)
                        Dim y0 As Double = AxisRangeCalculator.TransformValue(CDbl(plot.ExtraSymbols.Ref(symbolIndex).LocationY), plot.Axis(0).Scale, plot.Axis(0).LogBaseId)
                        ' Pixel positions are held as Integer here, unlike the Single positions
                        ' used for data symbols. No -1.7E+308 check is made.
                        Dim x As Integer = AxisGeometry.ToPixel(x0, x0, plot.Axis(2).Intercept, plot.Axis(2).Slope)
                        Dim y As Integer = AxisGeometry.ToPixel(y0, y0, plot.Axis(0).Intercept, plot.Axis(0).Slope)
                        LineRenderer.DrawSymbol(plot.ExtraSymbols.Group(symbolIndex), x, y, gr)
                    End If
                End If
            End With
        Next symbolIndex
    End Sub
    ''' <summary>
    ''' Axis 3's line and reference flags are passed with ShowAxis slots 0 and 1, and axis 0's with
    ''' slots 3 and 2. The slot order differs between the two calls and must be kept as written.
    ''' </summary>
    Private Sub SyncAxisVisibility(ByRef plot As QCPlotType)
        ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(3).Line.Active, plot.Axis(3).Ref.Active, plot.Meta.ShowAxis(0), plot.Meta.ShowAxis(1))
        ChartAxisHelpers.DoubleLineAxisAdj(plot.Axis(0).Line.Active, plot.Axis(0).Ref.Active, plot.Meta.ShowAxis(3), plot.Meta.ShowAxis(2))
    End Sub
End Module
End Namespace
