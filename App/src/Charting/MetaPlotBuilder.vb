' Reads meta-analysis study rows, works out each study's effect estimates with confidence limits,
' pools them into subgroup and overall summary rows, and draws a chart with one point per row,
' saved as a metafile. ReadDataTable fills the 1-based records array and the group levels. One of
' ComputeRiskRatios, ComputeRatioStatistics, ComputeMeanDifferenceLimits or ComputeLogRatioLimits
' then fills tableCells and LogLimits for rows 1 to NumStudies. ExpandSubgroups must run after
' that, because it pools those LogLimits into appended RowType 2 and 3 rows and sets NumRows. The
' pooling routines share inverse-variance weights of 1/SE², with weight 1 when SE is zero, and
' several steps treat -1.7E+308 as a missing SE, limit or estimate.
Namespace Charting
Partial Module MetaPlotBuilder
    ''' <summary>
    ''' Returns the saved metafile name, or an empty string when plotMake.NumRows is 0, in which
    ''' case nothing is set up or drawn. points must hold rows 1 to NumRows, and groupNames must
    ''' have an entry for each group index used.
    ''' </summary>
    Function BuildScatterPlot(ByRef plotInput As PlotData.ScatPlotInType, ByRef plotMake As PlotData.ScatPlotMakeType, ByRef scatterPlot As ChartStructures.ScatterPlotType, ByRef variables() As PlotData.VariableInfo, ByRef points() As MetaStudy.StudyPoint, ByRef title As String, ByRef subtitle As String, ByRef footnote As String, ByRef groupNames() As String) As String
        Dim drawHandle As Integer = 0
        Dim mode, groupIndex, symbolCycle As Integer
        Dim symbols As ChartStructures.SymType()
        Dim rowIndex As Integer
        Dim result = ""
        Dim pictureId As Integer
        Dim pageText As String
        Dim plotFont As ChartStructures.FontType
        Dim plots() As ChartStructures.ScatterPlotType
        Dim subs As ChartStructures.SPSubsType
        Dim symbolWidth As Integer
        Dim rowInfo As PlotData.AnalysisRow
        If plotMake.NumRows <> 0 Then
            Dim fileName As String
            Dim maxValue As Double
            Dim numRows As Double
            Dim minValue As Double
            Dim offset As Double
            mode = 1
            ' InitializePlots with mode 1 sets up the plots array, and everything below works on
            ' plots(1) only.
            ArrayHelper.InitializePlots(mode, plots)
            ' These are shared ReportSettings values, so the 10-point font and the 12000 by 10000
            ' bounds stay in effect after this call returns.
            ReportSettings.PlotFontDefaults.Size = 10
            ReportSettings.PlotBounds.Bottom = 10000
            ReportSettings.PlotBounds.RightEdge = 12000
            ' rowInfo carries the caller's title, subtitle and footnote into ParsePlotSettings.
            rowInfo.Subtitle = subtitle
            rowInfo.Title = title
            rowInfo.Footnote = footnote
            mode = 1
            ListParser.ParsePlotSettings(mode, plots, plotInput, variables, rowInfo)
            ' The string comparison is true for any non-empty Title2, so an empty one keeps the
            ' parsed second title line.
            If plotMake.Title2 > "" Then plots(1).Labs.Title2(2).Text = plotMake.Title2
            If plotMake.VDecimalActive Then
                ' One decimal count is applied to both the axis 0 and axis 1 references.
                plots(1).Axis(0).Ref.DecimalsIn = plotMake.VdecimalValue
                plots(1).Axis(1).Ref.DecimalsIn = plots(1).Axis(0).Ref.DecimalsIn
            End If
            AppHelpers.Tick()
            mode = 1
            ' Runs ParsePlotSettings again, after the title and decimal overrides above.
            ListParser.ParsePlotSettings(mode, plots, plotInput, variables, rowInfo)
            ' Both axis references are forced to type 1 and minor grids are switched off after the
            ' second parse, so the parse cannot undo them. Axis 0 goes back to type 0 once the
            ' legend width is known.
            plots(1).Axis(0).Ref.Type = 1
            plots(1).Axis(1).Ref.Type = 1
            plots(1).Axis(0).GridMinor.Active = 0
            plots(1).Axis(1).GridMinor.Active = 0
            ' Min and max start at opposite extremes so the first qualifying row sets both. If no
            ' row qualifies, they reach ComputeAxisScale unchanged.
            minValue = 1.0E+308
            maxValue = -1.0E+308
            offset = 0#
            numRows = plotMake.NumRows
            ' ConnectPoints decides whether DrawDataPoints prepares per-group connecting lines.
            plots(1).ConnLine.Active = plotMake.ConnectPoints
            If plotMake.GroupsActive Then
                ' With groups on, one group count is copied to the group-variable count, the data
                ' group count and the legend, so all three agree.
                plots(1).PlotData.NumGroupVars = plotMake.NumGroups
                plots(1).PlotData.NumGroups = plotMake.NumGroups
                plots(1).Legend.NumGroups = plotMake.NumGroups
            End If

            ' Only rows with a positive Group and Symbol widen the X range, and they use whisker
            ' ends rather than centres. For Low values 0.2 and 0.5 and High values 1.8 and 3.0,
            ' the range becomes 0.2 to 3.0.
            For rowIndex = 1 To plotMake.NumRows
                With points(rowIndex)
                    If .Group > 0 And .Symbol > 0 Then
                        If .Low < minValue Then minValue = .Low
                        If .High > maxValue Then maxValue = .High
                    End If
                End With
            Next
            AppHelpers.Tick()
            ' N controls how many points DrawDataPoints walks.
            plots(1).PlotData.N = plotMake.NumRows

            ' At least one group is kept so that symbols(1) always exists for the loop below.
            If plots(1).PlotData.NumGroups = 0 Then plots(1).PlotData.NumGroups = 1
            ' ReDim gives indices 0 to NumGroups, and index 0 is not filled here.
            ReDim symbols(plots(1).PlotData.NumGroups)

            For groupIndex = 1 To plots(1).PlotData.NumGroups
                symbolCycle = groupIndex
                ' Wraps the group number into 1 to 15, so group 17 gives 2 and group 30 gives 15.
                Do While symbolCycle > 15
                    symbolCycle = symbolCycle - 15
                Loop
                ' Each legend symbol takes its text from groupNames at the same index.
                symbols(groupIndex).Text = groupNames(groupIndex)
                ChartAxisHelpers.SetAxisVisibility(plots(1))
            Next
            AppHelpers.Tick()
            ' Legend width is measured from the symbol texts set just above, so this call must
            ' follow that loop.
            ChartAxisHelpers.ComputeLegendWidth(plots(1), symbols)
            plots(1).Axis(0).Ref.Type = 0
            ' The X range comes from the data only when axis 3 is of type 0. The result lands in
            ' XMin and XMax by reference.
            If plots(1).Axis(3).Ref.Type = 0 Then PlotCalculations.ComputeAxisScale(minValue, maxValue, plots(1).PlotData.XMin, plots(1).PlotData.XMax, plots(1).PlotData.LogScale(plots(1).PlotData.iX))
            plots(1).PlotData.YMin = 0#
            ' Y spans 0 to the row count, giving each row one unit of height for its Position
            ' value.
            plots(1).PlotData.YMax = numRows
            ' BeginPlot yields the drawing handle, font, symbol width and page text that every
            ' later drawing call uses, so it must come first.
            ChartAxisHelpers.BeginPlot(drawHandle, plots(1), symbols, plotFont, symbolWidth, pageText)
            ChartAxisHelpers.ApplySubsettings(plots(1), subs)
            ChartAxisHelpers.DrawAxes(drawHandle, plots(1))
            ChartAxisHelpers.DrawAxisLabels(drawHandle, plots(1))
            ' Symbol sizes are worked out before DrawDataPoints reads the symbols.
            ChartAxisHelpers.ComputeSymbolSizes(plots(1), symbols, symbolWidth)
            DrawDataPoints(drawHandle, points, plots(1), symbols)
            If plots(1).Meta.ShowLegend Then LegendLayout.DrawLegend(drawHandle, plots(1), symbols)
            mode = 2
            ' Mode 2 of DrawFrame closes the drawing and returns pictureId, which the save and end
            ' calls below need.
            ChartAxisHelpers.DrawFrame(mode, drawHandle, pictureId, plots(1).Meta.RightEdge, plots(1).Meta.Bottom, pageText)
            Dim folderText = StringTable2.GetText(1018418)
            Dim nameText = StringTable2.GetText(533572)
            ' The file name is built from two string-table texts.
            fileName = FileHelpers.MakeMetaFileName(folderText, nameText)
            ' The save comes before EndPlot, since EndPlot is handed the same pictureId.
            ChartAxisHelpers.SaveMetafile(pictureId, fileName, plotInput.PictureSizeFlag)
            ChartAxisHelpers.EndPlot(pictureId)
            result = fileName
        End If
        Return result
    End Function
    ''' <summary>
    ''' Draws one whisker line and symbol for each in-range point with a positive group. It also
    ''' draws a text label left of the Y axis for every row with a positive Symbol. Axis 3 is the
    ''' horizontal axis and axis 0 the vertical one.
    ''' </summary>
    Sub DrawDataPoints(ByRef drawHandle As Integer, ByRef points() As MetaStudy.StudyPoint, ByRef plot As ChartStructures.ScatterPlotType, ByRef symbols() As ChartStructures.SymType)
        ' The data range is reset to the axis references' final limits, so points map onto the
        ' axes as drawn rather than onto the earlier data range.
        plot.PlotData.XMin = plot.Axis(3).Ref.Minimum
        plot.PlotData.XMax = plot.Axis(3).Ref.Maximum
        plot.PlotData.YMin = plot.Axis(0).Ref.Minimum
        plot.PlotData.YMax = plot.Axis(0).Ref.Maximum
        ' Xfactor is drawing units per data unit. With XMin 0, XMax 4 and axis positions 1000 to
        ' 9000 it is 2000, so a centre of 1.5 maps to 1000 + 1.5·2000 = 4000.
        plot.Xfactor = (1.0# / (plot.PlotData.XMax - plot.PlotData.XMin)) * (plot.Meta.AxisLoc(1) - plot.Meta.AxisLoc(0))
        ' Yfactor uses AxisLoc(3) as the vertical origin, and the same origin is added back when
        ' each point's Y is computed.
        plot.Yfactor = (1.0# / (plot.PlotData.YMax - plot.PlotData.YMin)) * (plot.Meta.AxisLoc(2) - plot.Meta.AxisLoc(3))

        Dim groupFlags() As Integer
        Dim connLines() As ChartStructures.LineType
        Dim groupCounts() As Integer
        Dim labelHeight, lineGroup As Integer
        Dim pointSymbols() As ChartStructures.SymType
        Dim dataLines() As ChartStructures.LineType
        Dim spareLines1() As ChartStructures.LineType
        Dim rowIndex, clipMode, numGroups As Integer
        ' Grouped or overlay plots use the legend's group count; otherwise all points share one
        ' group.
        If plot.PlotData.NumGroupVars > 0 Or plot.PlotData.Overlay > 0 Then numGroups = plot.Legend.NumGroups Else numGroups = 1
        If plot.PlotData.DataLabelVar Then
            ' Data labels take the Y axis label font size, and GetFontColor then returns
            ' labelHeight for the DrawText calls below.
            plot.Labs.DataPoint.Font.Size = plot.Axis(0).Ref.Label.Font.Size
            ChartAxisHelpers.GetFontColor(plot.Labs.DataPoint.Font, labelHeight)
        End If
        Dim groupStarts() As Integer
        Dim legendSymbols() As ChartStructures.SymType
        Dim extraLines() As ChartStructures.LineType
        Dim spareLines2() As ChartStructures.LineType
        ReDim connLines(1), spareLines1(1)
        ReDim spareLines2(1), dataLines(1), extraLines(1)
        ' SegmentIndex is shared state and is reset before the connecting-line and data-line
        ' setups.
        ReportSettings.SegmentIndex = 0
        AxisGeometry.InitLineTypes(plot.ConnLine, connLines, numGroups, plot, symbols)
        ReportSettings.SegmentIndex = 0
        AxisGeometry.InitLineTypes(plot.DataLine(0), dataLines, numGroups, plot, symbols)
        AxisGeometry.InitLineTypes(plot.DataLine(2), extraLines, numGroups, plot, symbols)
        Dim symbolSize, lowX, centerX, highX As Integer
        Dim high, low, center As Double
        Dim labelX, pointY As Integer
        Dim position As Double
        Dim labelY As Integer
        If plot.ConnLine.Active Then
            ' X0 and Y0 of -1 mark that no earlier point has been drawn in a group.
            For lineGroup = 1 To numGroups
                connLines(lineGroup).X0 = -1
                connLines(lineGroup).Y0 = -1
            Next
        End If
        ReDim legendSymbols(1)
        ReDim pointSymbols(1)

        clipMode = 0
        ' Per-group start, flag and count arrays are allocated only when either axis reference is
        ' of type 0.
        If plot.Axis(3).Ref.Type = 0 Or plot.Axis(0).Ref.Type = 0 Then
            ReDim groupStarts(numGroups), groupFlags(numGroups)
            ReDim groupCounts(numGroups)
            clipMode = -1
        End If
        ' This DrawFrame overload takes the handle and plot, and it runs before any point is
        ' drawn.
        ChartAxisHelpers.DrawFrame(drawHandle, plot)
        For rowIndex = 1 To plot.PlotData.N
            With points(rowIndex)
                If .Symbol > 0 Then
                    'Collect coords to plot
                    If plot.Axis(3).Scale = 1 Then
                        center = .Center   'Mid
                        low = .Low    'Low
                        high = .High   'High
                    Else
                        center = MathHelper.ToLogScale(Math.Abs(.Center))
                        low = MathHelper.ToLogScale(Math.Abs(.Low))
                        high = MathHelper.ToLogScale(Math.Abs(.High))
                    End If
                    position = .Position
                    ' A point is drawn only when its centre is inside the X range and its Position
                    ' is inside the Y range. Its whisker ends are then clipped rather than the
                    ' point being dropped.
                    If plot.PlotData.XMin <= center And center <= plot.PlotData.XMax Then
                        If plot.PlotData.YMin <= position And position <= plot.PlotData.YMax Then
                            centerX = ((center - plot.PlotData.XMin) * plot.Xfactor) + plot.Meta.AxisLoc(0)
                            pointY = ((position - plot.PlotData.YMin) * plot.Yfactor) + plot.Meta.AxisLoc(3)
                            'Semi sticky whisker
                            If low < plot.PlotData.XMin Then low = plot.PlotData.XMin
                            ' Clipping keeps whiskers inside the axes. With XMin 0, a Low of -0.3
                            ' becomes 0, so the line starts at AxisLoc(0).
                            If high > plot.PlotData.XMax Then high = plot.PlotData.XMax
                            highX = ((high - plot.PlotData.XMin) * plot.Xfactor) + plot.Meta.AxisLoc(0)
                            lowX = ((low - plot.PlotData.XMin) * plot.Xfactor) + plot.Meta.AxisLoc(0)
                            ' Symbol size follows the row's sample size.
                            symbolSize = .SampleSize
                            'Draw line
                            If .Group > 0 Then
                                ' Line and symbol use the pen, colour and symbol at the row's
                                ' Group index, so Group must not exceed the symbols array bound.
                                Call ChartAxisHelpers.DrawGroupedLine(drawHandle, (lowX), (pointY), (highX), (pointY), symbols(.Group).PN.Pen, symbols(.Group).PN.Color)
                                AxisGeometry.DrawSymbol(drawHandle, centerX, pointY, symbols(.Group), symbolSize)
                            End If
                        End If
                    End If
                    ' Y is recomputed here because the in-range branch may not have run, so a
                    ' label is drawn even for a point that was left out.
                    pointY = ((position - plot.PlotData.YMin) * plot.Yfactor) + plot.Meta.AxisLoc(3)
                    ' The label sits left of the Y axis by font size times 84 units, which at size
                    ' 10 is 840 units.
                    labelX = plot.Meta.AxisLoc(0) - (plot.Labs.DataPoint.Font.Size * (42 * 2))
                    ' Subtracting half the font size times 42 shifts the label so its middle lines
                    ' up with the point; at size 10 that is 210 units.
                    labelY = pointY - plot.Labs.DataPoint.Font.Size / 2 * 42
                    Call AxisRangeCalculator.DrawText(drawHandle, _
                    .Label, labelX, labelY, _
                    plot.Labs.DataPoint.Color, labelHeight, 0, 0)
                End If
            End With
        Next
        'Erase temp line arrays
        AppHelpers.Tick()
        ' Array.Clear resets the line entries to their defaults without changing the array
        ' lengths.
        Array.Clear(connLines, 0, connLines.Length)
        Array.Clear(extraLines, 0, extraLines.Length)
        Array.Clear(dataLines, 0, dataLines.Length)
    End Sub
    ''' <summary>
    ''' Sets the storage layout for analysisMode 0 (17 variables) or any other mode (5 variables),
    ''' with fixed offset and column numbers. It then hands the layout to ReadStorageLayout to fill
    ''' names and variables.
    ''' </summary>
    Sub ConfigureStorage(ByRef analysisMode As Integer, ByRef storage As StatTypes.StorageType, ByRef names() As String, ByRef variables() As PlotData.VariableInfo)
        Dim columnIndex As Integer
        'Set stor data counters
        If analysisMode = 0 Then
            storage.NumSV = 17 'Vars to try
            ' The ID string comes from the string table and differs by mode.
            storage.IDstr = StringTable2.GetText(1018427)
        Else
            storage.NumSV = 5 'Vars to try
            storage.IDstr = StringTable2.GetText(1018565)
        End If
        storage.RtOffset = 9
        storage.FirstCol = 89
        storage.DesCol = 88
        ' NCols gets one slot per variable, and each slot is given one column.
        ReDim storage.NCols(storage.NumSV)
        For columnIndex = 1 To storage.NumSV
            storage.NCols(columnIndex) = 1
        Next
        ' Must come last, since it reads the counts and columns set above.
        StorageHelper.ReadStorageLayout(storage, names, variables)
    End Sub
    ''' <summary>
    ''' Fills 2x2 table totals for every study, then calls ComputeRiskDifferenceLimits. Both rates
    ''' here are margins over the grand total; for example, cells 10, 5, 3, 12 give Rate1 15/30 =
    ''' 0.5 and Rate2 13/30 ≈ 0.433.
    ''' </summary>
    Sub ComputeRatioStatistics(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        Dim studyIndex As Integer
        For studyIndex = 1 To settings.NumStudies
            ' RowType 1 marks per-study rows. ExpandSubgroups marks subgroup rows as 2 and the
            ' overall row as 3.
            records(studyIndex).RowType = 1
            With records(studyIndex)
                .Counts.CriticalValue = settings.CriticalZ
                .Counts.Interval.Alpha = settings.Alpha
                .Counts.Row1Total = .Counts.CellA + .Counts.CellB 'GG
                .Counts.Row2Total = .Counts.CellC + .Counts.CellD 'Bb
                .Counts.Col1Total = .Counts.CellA + .Counts.CellC 'GB
                .Counts.Col2Total = .Counts.CellB + .Counts.CellD 'gb
                .Counts.Total = .Counts.CellA + .Counts.CellB + .Counts.CellC + .Counts.CellD 'Total sample size
                ' A margin of 0 or less gives a rate of 0 instead of a division.
                If .Counts.Row1Total > 0 Then .Counts.Rate1 = .Counts.Row1Total / .Counts.Total Else .Counts.Rate1 = 0#
                If .Counts.Col1Total > 0 Then .Counts.Rate2 = .Counts.Col1Total / .Counts.Total Else .Counts.Rate2 = 0#
                ComputeRiskDifferenceLimits(settings.CriticalZ, records(studyIndex))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Builds a pooled-variance two-sample interval for Group1 mean minus Group2 mean. The critical
    ''' value comes from InverseT at Alpha/2 with n1 + n2 − 2 degrees of freedom.
    ''' </summary>
    Sub ComputeMeanDifferenceLimits(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        Dim studyIndex As Integer
        For studyIndex = 1 To settings.NumStudies
            records(studyIndex).RowType = 1
            With records(studyIndex)
                .MeanData.DF = .MeanData.Group2.Total + .MeanData.Group1.Total - 2
                .MeanData.Difference = .MeanData.Group1.Mean - .MeanData.Group2.Mean

                ' Needs at least one subject per group and one degree of freedom. Otherwise DF is
                ' zeroed and the marker flags SE and limits as missing, while Value still holds
                ' the difference.
                If .MeanData.Group1.Total >= 1.0# And .MeanData.Group2.Total >= 1.0# And .MeanData.DF >= 1.0# Then
                    ' Abs makes the critical value positive whatever sign InverseT returns.
                    .MeanData.CriticalValue = Math.Abs(MathHelper2.InverseT(settings.Alpha / 2.0#, .MeanData.DF))
                    ' For example, n1 10 with SD 2 and n2 12 with SD 3 give (9·4 + 11·9)/20 =
                    ' 6.75. Multiplying by 1/10 + 1/12 gives 1.2375, so SE ≈ 1.112.
                    .MeanData.SE = ((.MeanData.Group1.Total - 1.0#) * (.MeanData.Group1.SD ^ 2.0#)) + ((.MeanData.Group2.Total - 1.0#) * (.MeanData.Group2.SD ^ 2.0#))
                    .MeanData.SE = .MeanData.SE / .MeanData.DF
                    .MeanData.SE = .MeanData.SE * ((1.0# / .MeanData.Group1.Total) + (1.0# / .MeanData.Group2.Total))
                    .MeanData.SE = Math.Sqrt(Math.Abs(.MeanData.SE))
                    records(studyIndex).tableCells(1).SE = .MeanData.SE
                    records(studyIndex).tableCells(1).Value = .MeanData.Difference
                    records(studyIndex).tableCells(1).Lower = .MeanData.Difference - .MeanData.CriticalValue * .MeanData.SE
                    records(studyIndex).tableCells(1).Upper = .MeanData.Difference + .MeanData.CriticalValue * .MeanData.SE
                Else
                    .MeanData.DF = 0#
                    .MeanData.SE = -1.7E+308
                    records(studyIndex).tableCells(1).SE = -1.7E+308
                    records(studyIndex).tableCells(1).Value = .MeanData.Difference
                    records(studyIndex).tableCells(1).Lower = -1.7E+308
                    records(studyIndex).tableCells(1).Upper = -1.7E+308
                End If
                ' LogLimits(1) takes the same raw-scale values, since ExpandSubgroups pools from
                ' LogLimits and mean differences are not log-transformed.
                records(studyIndex).LogLimits(1) = records(studyIndex).tableCells(1).Clone
            End With
        Next
    End Sub
    ''' <summary>
    ''' Fills row-based totals and rates per study, with Rate1 = A/(A+B) and Rate2 = C/(C+D).
    ''' ComputeSingleStudyLogLimits then adds the odds ratio, rate ratio and risk difference. Cells
    ''' 10, 5, 3, 12 give Rate1 ≈ 0.667, Rate2 0.2 and PooledRate 13/30.
    ''' </summary>
    Sub ComputeRiskRatios(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        Dim studyIndex As Integer
        For studyIndex = 1 To settings.NumStudies
            records(studyIndex).RowType = 1
            With records(studyIndex)
                .Counts.CriticalValue = settings.CriticalZ
                .Counts.Interval.Alpha = settings.Alpha
                .Counts.Row1Total = .Counts.CellA + .Counts.CellB 'GG
                .Counts.Row2Total = .Counts.CellC + .Counts.CellD 'Bb
                .Counts.Col1Total = .Counts.CellA + .Counts.CellC 'GB
                .Counts.Col2Total = .Counts.CellB + .Counts.CellD 'gb
                .Counts.Total = .Counts.Row1Total + .Counts.Row2Total 'Total sample size
                ' An empty row gives a rate of 0 instead of dividing by zero.
                If .Counts.Row1Total > 0 Then .Counts.Rate1 = .Counts.CellA / .Counts.Row1Total Else .Counts.Rate1 = 0
                If .Counts.Row2Total > 0 Then .Counts.Rate2 = .Counts.CellC / .Counts.Row2Total Else .Counts.Rate2 = 0
                If .Counts.Row1Total + .Counts.Row2Total > 0 Then .Counts.PooledRate = (.Counts.CellA + .Counts.CellC) / (.Counts.Row1Total + .Counts.Row2Total) Else .Counts.PooledRate = 0#
                ComputeSingleStudyLogLimits(settings.CriticalZ, records(studyIndex))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Loads accepted sheet rows into records 1 to rowCount, so a record's index can be lower than
    ''' its sheet row; obsIndex keeps the sheet row. Group levels are collected while reading, then
    ''' sorted and mapped to GroupIndex and Symbol afterwards.
    ''' </summary>
    Sub ReadDataTable(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        'Read raw data - 2 X 2 tables
        Dim rowNumber, matchIndex, levelIndex As Integer
        Dim groupValue As String
        Dim rowCount As Integer
        Dim readStatus As Integer
        Dim rowValues() As Object
        ' rowValues is indexed by VarNo, so every VarNo used must be at most SortColumnIndex.
        ReDim rowValues(ReportSettings.SortColumnIndex)
        settings.NumStudies = ExportHelpers.GetLastDataRow()
        ' With no data rows, an error message is set and records and group levels are left
        ' untouched.
        If settings.NumStudies < 1 Then
            settings.ErrorMessage = StringTable2.GetText(1018606)
            Exit Sub
        Else
            ReDim records(settings.NumStudies)
            ' records is allocated for the sheet row count, which is an upper bound on accepted
            ' rows.
            InitializeStudyRecords(0, settings.NumStudies, records)
            ' At most one new level is added per row, so NumStudies slots are enough.
            ReDim settings.GroupLevels(settings.NumStudies)
            settings.NumGroupLevels = 0
            rowCount = 0
            settings.MaxSampleSize = 0#
            For rowNumber = 1 To settings.NumStudies
                ' A row is read only when TryAdvance accepts it, and it is counted only when
                ' ReadRow reports status 0.
                If ConditionChecker.TryAdvance(rowNumber) Then
                    ExportHelpers.ReadRow(rowNumber, settings.DataSheet, settings.Variables, rowValues, readStatus)
                    If readStatus = 0 Then
                        rowCount = rowCount + 1
                        'Reading a row
                        If settings.GroupVarIndex > 0 Then
                            ' The group value is trimmed, and a blank value adds no level and
                            ' later matches no level.
                            groupValue = Trim(rowValues(settings.Variables(settings.GroupVarIndex).Var.VarNo))
                            If Len(groupValue) > 0 Then
                                ' A linear search keeps distinct levels in first-seen order.
                                ' Values B, A, B give levels B then A, with NumGroupLevels 2.
                                matchIndex = 0
                                For levelIndex = 1 To settings.NumGroupLevels
                                    If groupValue = settings.GroupLevels(levelIndex) Then
                                        matchIndex = levelIndex
                                        Exit For
                                    End If
                                Next
                                If matchIndex = 0 Then
                                    settings.NumGroupLevels = settings.NumGroupLevels + 1
                                    settings.GroupLevels(settings.NumGroupLevels) = groupValue
                                End If
                            End If
                        Else
                            groupValue = ""
                        End If
                        With records(rowCount)
                            .Group = groupValue
                            ' DataType 0 reads four 2x2 cells, 1 reads n, mean and SD for two
                            ' groups, and 2 reads an estimate and its SE. Variable slots from 1
                            ' onward hold those inputs in that order.
                            Select Case settings.DataType
                                Case 0
                                    .Counts.Correction = settings.Correction
                                    .Counts.CellA = rowValues(settings.Variables(1).Var.VarNo)
                                    .Counts.CellB = rowValues(settings.Variables(2).Var.VarNo)
                                    .Counts.CellC = rowValues(settings.Variables(3).Var.VarNo)
                                    .Counts.CellD = rowValues(settings.Variables(4).Var.VarNo)
                                    .SampleSize = .Counts.CellA + .Counts.CellB + .Counts.CellC + .Counts.CellD
                                Case 1
                                    .MeanData.Group1.Total = rowValues(settings.Variables(1).Var.VarNo)
                                    .MeanData.Group1.Mean = rowValues(settings.Variables(2).Var.VarNo)
                                    .MeanData.Group1.SD = rowValues(settings.Variables(3).Var.VarNo)
                                    .MeanData.Group2.Total = rowValues(settings.Variables(4).Var.VarNo)
                                    .MeanData.Group2.Mean = rowValues(settings.Variables(5).Var.VarNo)
                                    .MeanData.Group2.SD = rowValues(settings.Variables(6).Var.VarNo)
                                    .SampleSize = .MeanData.Group2.Total + .MeanData.Group1.Total
                                Case 2
                                    .EffectData.Estimate = rowValues(settings.Variables(1).Var.VarNo)
                                    .EffectData.StdErr = rowValues(settings.Variables(2).Var.VarNo)
                                    ' Sample size is 4/SE² only when SE is not the missing marker,
                                    ' so an SE of 0.2 gives 100.
                                    If .EffectData.StdErr <> -1.7E+308 Then
                                        .SampleSize = 4.0# / (.EffectData.StdErr * .EffectData.StdErr)
                                        .EffectData.Variance = .EffectData.StdErr ^ 2.0#
                                    End If
                            End Select
                            ' MaxSampleSize ends as the largest sample size over accepted rows.
                            If .SampleSize > settings.MaxSampleSize Then settings.MaxSampleSize = .SampleSize
                            If settings.LabelVarIndex > 0 Then
                                With records(rowCount)
                                    .Label = rowValues(settings.Variables(settings.LabelVarIndex).Var.VarNo)
                                    ' An empty label falls back to the sheet row number.
                                    If Len(.Label) = 0 Then .Label = rowNumber
                                End With
                            Else
                                With records(rowCount)
                                    .Label = rowNumber
                                End With
                            End If
                            records(rowCount).obsIndex = rowNumber
                        End With
                    End If
                End If
            Next
            ' From here on, NumStudies counts accepted rows, not sheet rows.
            settings.NumStudies = rowCount

            'If there is a grouping variable, see which entries it needs to grab.
            If settings.NumGroupLevels = 0 Then settings.NumGroupLevels = 1
            ' Levels are sorted before indices are assigned, so GroupIndex follows sorted order
            ' rather than first-seen order.
            If settings.GroupVarIndex > 0 Then StorageHelper.SortLevels(settings.Variables(settings.GroupVarIndex).Var.VarNo, settings.NumGroupLevels, settings.GroupLevels)
            For rowNumber = 1 To settings.NumStudies
                If settings.GroupVarIndex > 0 Then
                    With records(rowNumber)
                        For levelIndex = 1 To settings.NumGroupLevels
                            ' Symbol is the level plus one, so level 1 draws with symbol 2, while
                            ' summary rows from ExpandSubgroups use symbol 1. A record whose group
                            ' matches no level keeps the values InitializeStudyRecords gave it.
                            If settings.GroupLevels(levelIndex) = .Group Then
                                .GroupIndex = levelIndex
                                .Symbol = levelIndex + 1
                                Exit For
                            End If
                        Next
                    End With
                Else
                    ' Without a grouping variable, every study is in group 1 and Symbol is left as
                    ' initialised.
                    records(rowNumber).GroupIndex = 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Computes Q = Σw(value − weighted mean)² over strata 1 to kint, with w = 1/SE², DF = kint − 1
    ''' and PValue = 1 − Evaluate(Q, DF). Values 0.1 and 0.5 with SE 0.1 and 0.2 give w 100 and 25,
    ''' weighted mean 22.5/125 = 0.18, and Q = 0.64 + 2.56 = 3.2 on 1 DF.
    ''' </summary>
    Sub ComputeHeterogeneity(ByRef kint As Integer, ByRef strata() As EquivalenceTests.ConLimType, ByRef result As MetaStudy.HeterogeneityResult)
        Dim stratum As Integer
        Dim meanWeight, weightedSum, weightTotal, meanEffect As Double
        Dim weights(kint) As Double
        ' With one stratum or none, result is left exactly as the caller passed it.
        If kint <= 1 Then Exit Sub 'Something must have gone wrong!
        weightedSum = 0#
        weightTotal = 0#
        For stratum = 1 To kint
            With strata(stratum)
                weights(stratum) = .SE * .SE
                ' A zero SE would divide by zero, so that stratum gets weight 1 instead.
                If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                weightTotal = weightTotal + weights(stratum)
                weightedSum = weightedSum + weights(stratum) * .Value
            End With
        Next
        ' The marker Q and PValue 0.5 remain only if the weighted branch below does not run.
        result.Q = -1.7E+308
        result.K = kint
        result.DF = kint - 1
        result.PValue = 0.5
        If weightTotal > 0 Then
            meanWeight = weightTotal / kint
            meanEffect = weightedSum / weightTotal
            Dim weightVariance, deviation As Double
            weightVariance = 0#
            For stratum = 1 To kint
                deviation = weights(stratum) - meanWeight
                weightVariance = weightVariance + (deviation * deviation)
            Next
            weightVariance = weightVariance / (kint - 1)
            result.Q = 0#
            For stratum = 1 To kint
                result.Q = result.Q + (weights(stratum) * (strata(stratum).Value - meanEffect) ^ 2.0#)
            Next
            result.PValue = 1.0# - MathHelper2.Evaluate(result.Q, result.DF)
        End If
    End Sub
    ''' <summary>
    ''' Fills three contrasts for one 2x2 table: index 1 the odds ratio (A/B)/(C/D), index 2 the
    ''' rate ratio, and index 3 the risk difference. Ratios are built on the log scale in LogLimits
    ''' and exponentiated into tableCells. The difference stays raw and is copied to LogLimits(3),
    ''' so pooling handles all three the same way.
    ''' </summary>
    Sub ComputeSingleStudyLogLimits(ByRef criticalValue As Double, ByRef record As MetaStudy.StudyRecord)
        With record
            Dim cellA, cellB, cellC, cellD As Double
            ' A positive Correction is added to every cell. Otherwise 0.5 is added to every cell
            ' only if some cell is zero, which keeps the logs and reciprocals below finite; cells
            ' 0, 5, 3, 12 become 0.5, 5.5, 3.5, 12.5.
            If .Counts.Correction > 0 Then
                cellA = (.Counts.CellA + .Counts.Correction) 'GG
                cellB = (.Counts.CellB + .Counts.Correction) 'GB
                cellC = (.Counts.CellC + .Counts.Correction) 'Bb
                cellD = (.Counts.CellD + .Counts.Correction) 'bb
            Else
                cellA = .Counts.CellA
                cellB = .Counts.CellB
                cellC = .Counts.CellC
                cellD = .Counts.CellD
                If cellA = 0 Or cellB = 0 Or cellC = 0 Or cellD = 0 Then
                    cellA = cellA + 0.5
                    cellB = cellB + 0.5
                    cellC = cellC + 0.5
                    cellD = cellD + 0.5
                End If
            End If
            Dim row1Total As Double = cellA + cellB 'GG + GB
            Dim row2Total As Double = cellC + cellD 'Bb + bb
            Dim rate1 As Double = cellA / row1Total 'GG/(GG+GB)
            Dim rate2 As Double = cellC / row2Total 'Bb/(Bb+bb)
            .tableCells(1).Value = (cellA / cellB) / (cellC / cellD)
            .LogLimits(1).Value = Math.Log(.tableCells(1).Value)
            ' Cells 10, 5, 3, 12 give an OR of 2/0.25 = 8, a log of 2.079, and SE √(0.1 + 0.2 +
            ' 0.333 + 0.083) ≈ 0.847. With z 1.96 the limits are about 1.52 to 42.
            .LogLimits(1).SE = Math.Sqrt((1 / cellA) + (1 / cellB) + (1 / cellC) + (1 / cellD))
            .LogLimits(1).Lower = .LogLimits(1).Value - (criticalValue * .LogLimits(1).SE)
            .LogLimits(1).Upper = .LogLimits(1).Value + (criticalValue * .LogLimits(1).SE)
            .tableCells(1).Lower = Math.Exp(.LogLimits(1).Lower)
            .tableCells(1).Upper = Math.Exp(.LogLimits(1).Upper)

            .tableCells(2).Value = rate1 / rate2
            .LogLimits(2).Value = Math.Log(.tableCells(2).Value)
            ' For the same cells, RR = 0.667/0.2 ≈ 3.33 and SE = √(0.1 − 0.0667 + 0.333 − 0.0667)
            ' ≈ 0.548.
            .LogLimits(2).SE = Math.Sqrt(Math.Abs((1 / cellA) - (1 / row1Total) + (1 / cellC) - (1 / row2Total)))
            .LogLimits(2).Lower = .LogLimits(2).Value - (criticalValue * .LogLimits(2).SE)
            .LogLimits(2).Upper = .LogLimits(2).Value + (criticalValue * .LogLimits(2).SE)
            .tableCells(2).Lower = Math.Exp(.LogLimits(2).Lower)
            .tableCells(2).Upper = Math.Exp(.LogLimits(2).Upper)

            .tableCells(3).Value = rate1 - rate2
            ' The risk difference SE uses each row's own rate; the same cells give 0.467 with SE ≈
            ' 0.160.
            .tableCells(3).SE = Math.Sqrt(Math.Abs((rate1 * (1 - rate1) / row1Total) + (rate2 * (1 - rate2) / row2Total)))
            .tableCells(3).Lower = .tableCells(3).Value - (criticalValue * .tableCells(3).SE)
            ' Limits are clipped to −1 and 1, the range a difference of proportions can take.
            If .tableCells(3).Lower < -1.0# Then .tableCells(3).Lower = -1.0#
            .tableCells(3).Upper = .tableCells(3).Value + (criticalValue * .tableCells(3).SE)
            If .tableCells(3).Upper > 1.0# Then .tableCells(3).Upper = 1.0#
            .LogLimits(3) = .tableCells(3).Clone
        End With
    End Sub
    ''' <summary>
    ''' Pools strata 1 to kint into combined and returns the final per-stratum weights, which
    ''' ExpandSubgroups turns into weight percentages. Fixed mode uses w = 1/SE². Random mode
    ''' estimates a between-strata variance from Q and adds it to each stratum variance before
    ''' weighting.
    ''' </summary>
    Sub ComputePooledEstimate(ByRef modelType As Integer, ByRef criticalValue As Double, ByRef kint As Integer, ByRef strata() As EquivalenceTests.ConLimType, ByRef combined As EquivalenceTests.ConLimType, ByRef weights() As Double)
        'modelType = 0 = Fixed
        'modelType <> 0 = Random
        'combined = Combined summary and confidence limits
        'kint = number of strata
        Dim stratum As Integer
        Dim weightedSum, weightTotal As Double
        ' weights is reallocated on every call, so earlier weights are discarded.
        ReDim weights(kint)
        ' One stratum is copied through as it is; with none, combined keeps whatever it held.
        If kint <= 1 Then
            If kint = 1 Then
                combined.SE = strata(1).SE
                combined.Value = strata(1).Value
                combined.Lower = strata(1).Lower
                combined.Upper = strata(1).Upper
            End If
            Exit Sub
        End If
        If modelType = 0 Then
            weightedSum = 0#
            weightTotal = 0#
            For stratum = 1 To kint
                With strata(stratum)
                    weights(stratum) = .SE * .SE
                    If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                    weightedSum = weightedSum + (weights(stratum) * .Value)
                    weightTotal = weightTotal + weights(stratum)
                End With
            Next
            If weightTotal > 0 Then
                ' The SE of the weighted mean is √(1/Σw). For w 100 and 25 with values 0.1 and
                ' 0.5, this gives 0.18 with SE ≈ 0.089.
                combined.SE = Math.Sqrt(1.0# / weightTotal)
                combined.Value = weightedSum / weightTotal
                combined.Lower = combined.Value - (criticalValue * combined.SE)
                combined.Upper = combined.Value + (criticalValue * combined.SE)
            Else
                combined.Value = -1.7E+308
                combined.Lower = -1.7E+308
                combined.Upper = -1.7E+308
                combined.SE = -1.7E+308
            End If
        Else
            Dim weightVariance As Double
            Dim meanEffect, meanWeight As Double
            weightedSum = 0#
            weightTotal = 0#
            For stratum = 1 To kint
                With strata(stratum)
                    weights(stratum) = .SE * .SE
                    If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                    weightTotal = weightTotal + weights(stratum)
                    weightedSum = weightedSum + (weights(stratum) * .Value)
                End With
            Next
            'This one depends on the standard errors of ths strata.
            If weightTotal > 0 Then
                meanWeight = weightTotal / kint
                meanEffect = weightedSum / weightTotal
                weightVariance = 0#
                For stratum = 1 To kint
                    Dim deviation As Double
                    deviation = weights(stratum) - meanWeight
                    weightVariance = weightVariance + (deviation * deviation)
                Next
                weightVariance = weightVariance / (kint - 1)
                ' This equals Σw − Σw²/Σw, written with the mean and sample variance of the
                ' weights. For w 100 and 25 it is 125 − 10625/125 = 40.
                Dim scaleFactor As Double = (kint - 1) * (meanWeight - (weightVariance / (kint * meanWeight)))
                ' If the scale factor is zero, combined is not set and weights keep their
                ' fixed-mode values.
                If scaleFactor <> 0 Then
                    Dim qStat As Double = 0#
                    For stratum = 1 To kint
                        qStat = qStat + (weights(stratum) * (strata(stratum).Value - meanEffect) ^ 2.0#)
                    Next
                    Dim tauSquared As Double
                    ' Q at or below its DF gives zero between-strata variance, so the weights fall
                    ' back to fixed ones. Q 3.2 with DF 1 gives (3.2 − 1)/40 = 0.055.
                    If qStat <= kint - 1 Then
                        tauSquared = 0#
                    Else
                        tauSquared = (qStat - (kint - 1)) / scaleFactor
                    End If
                    weightTotal = 0#
                    weightedSum = 0#
                    For stratum = 1 To kint
                        ' Each weight is turned back into a variance, widened by tauSquared and
                        ' inverted again. SE² values 0.01 and 0.04 become weights of about 15.4
                        ' and 10.5.
                        If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) + tauSquared Else weights(stratum) = 1.0# + tauSquared
                        If weights(stratum) <> 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                        weightedSum = weightedSum + (weights(stratum) * strata(stratum).Value)
                        weightTotal = weightTotal + weights(stratum)
                    Next
                    If weightTotal > 0 Then
                        combined.SE = Math.Sqrt(1.0# / weightTotal)
                        ' Continuing the example, the random-mode value is about 0.263 with SE ≈
                        ' 0.196, wider than the fixed result.
                        combined.Value = weightedSum / weightTotal
                        combined.Lower = combined.Value - (criticalValue * combined.SE)
                        combined.Upper = combined.Value + (criticalValue * combined.SE)
                    Else
                        combined.Value = -1.7E+308
                        combined.Lower = -1.7E+308
                        combined.Upper = -1.7E+308
                        combined.SE = -1.7E+308
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' testType 0 fills a k-DF sum Σw·value² across strata, and any other testType fills a 1-DF
    ''' statistic (Σw·value)²/Σw for the pooled value. Both report PValue = 1 − Evaluate(Q, DF),
    ''' with w = 1/SE² and weight 1 for a zero SE.
    ''' </summary>
    Sub ComputeTauSquared(ByRef testType As Integer, ByRef kint As Integer, ByRef strata() As EquivalenceTests.ConLimType, ByRef result As MetaStudy.HeterogeneityResult)
        Dim stratum As Integer
        Dim weightedSum, weightTotal As Double
        Dim weights(kint) As Double
        result.Q = -1.7E+308
        result.K = kint
        result.PValue = 0.5
        If testType = 0 Then 'Standard test
            'Sum
            result.DF = kint
            ' With one stratum or none, this test returns with the marker Q and PValue 0.5, and DF
            ' is already set to kint.
            If kint <= 1 Then Exit Sub 'Something must have gone wrong!
            weightedSum = 0#
            For stratum = 1 To kint
                With strata(stratum)
                    weights(stratum) = .SE * .SE 'Var
                    If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                    weightedSum = weightedSum + (weights(stratum) * .Value * .Value)
                End With
            Next
            ' Values 0.1 and 0.5 with w 100 and 25 give 1 + 6.25 = 7.25 on 2 DF.
            result.Q = weightedSum
            'Done
            result.PValue = 1.0# - MathHelper2.Evaluate(result.Q, result.DF)
        Else
            'Combined Q
            result.DF = 1.0#
            ' Unlike the type 0 test, a single stratum is allowed here.
            If kint <= 0 Then Exit Sub 'Something must have gone wrong!
            Dim weightedValueSum As Double = 0#
            weightTotal = 0#
            For stratum = 1 To kint
                With strata(stratum)
                    weights(stratum) = .SE * .SE
                    If weights(stratum) > 0 Then weights(stratum) = 1.0# / weights(stratum) Else weights(stratum) = 1.0#
                    weightTotal = weightTotal + weights(stratum)
                    weightedValueSum = weightedValueSum + (weights(stratum) * .Value)
                End With
            Next
            ' For the same example, Σw·value = 22.5 and Σw = 125, so Q = 0.18 · 22.5 = 4.05 on 1
            ' DF.
            result.Q = (weightedValueSum / weightTotal) * weightedValueSum
            '1 df
            result.PValue = 1.0# - MathHelper2.Evaluate(result.Q, result.DF)
        End If
    End Sub
    ''' <summary>
    ''' Appends summary rows after the studies and sets NumRows to the last row filled. It adds one
    ''' RowType 2 row per group level when there are two or more levels, then one RowType 3 overall
    ''' row. For each contrast it gathers the matching studies' LogLimits and stores heterogeneity,
    ''' both ComputeTauSquared tests and the pooled estimate on the summary row. For example, 5
    ''' studies and 2 levels give level rows 6 and 7 and overall row 8.
    ''' </summary>
    Sub ExpandSubgroups(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        ' ReDim Preserve keeps the study rows and adds room for every level row and the overall
        ' row.
        ReDim Preserve records(settings.NumStudies + settings.NumGroupLevels + 1 + 1)
        Dim strata() As EquivalenceTests.ConLimType
        Dim pooled As EquivalenceTests.ConLimType
        Dim levelIndex, stratumCount, studyIndex, contrastIndex, testType As Integer : Dim levelName As String
        Dim weightSum As Double
        Dim weights() As Double
        ' Only the new summary rows are initialised.
        InitializeStudyRecords(settings.NumStudies + 1, settings.NumStudies + settings.NumGroupLevels + 1, records)
        Dim rowIndex As Integer
        rowIndex = settings.NumStudies
        If settings.NumGroupLevels > 1 Then
            For levelIndex = 1 To settings.NumGroupLevels  'Number of levels of conditional variable
                rowIndex = rowIndex + 1    'next row
                'Scan h, insert strata into the structure
                For contrastIndex = 1 To settings.NumContrasts 'Set of contrasts
                    stratumCount = 0
                    ' strata is reallocated for each contrast, so entries from a previous level or
                    ' contrast are not reused.
                    ReDim strata(settings.NumStudies)
                    For studyIndex = 1 To settings.NumStudies
                        If records(studyIndex).GroupIndex = levelIndex Then
                            ' levelName is taken from the matching studies, so the summary row
                            ' shows the level's group text.
                            levelName = records(studyIndex).Group
                            stratumCount = stratumCount + 1
                            strata(stratumCount) = records(studyIndex).LogLimits(contrastIndex).Clone
                        End If
                    Next
                    ComputeHeterogeneity(stratumCount, strata, records(rowIndex).Heterogeneity(contrastIndex))
                    testType = 0
                    ComputeTauSquared(testType, stratumCount, strata, records(rowIndex).FixedTest(contrastIndex))
                    testType = 1
                    ComputeTauSquared(testType, stratumCount, strata, records(rowIndex).CombinedTest(contrastIndex))
                    ComputePooledEstimate(settings.ModelType, settings.CriticalZ, stratumCount, strata, pooled, weights)
                    With records(rowIndex)
                        .RowType = 2
                        .Symbol = 1
                        .SampleSize = settings.SummarySize
                        .GroupIndex = levelIndex
                        .Group = levelName
                        .Label = levelName
                        ' For 2x2 data, contrasts 1 and 2 are pooled on the log scale and
                        ' exponentiated back into tableCells unless a value is the missing marker.
                        ' Contrast 3 and every other data type keep pooled values on their own
                        ' scale.
                        Select Case settings.DataType
                            Case 0
                                If contrastIndex <> 3 Then
                                    .LogLimits(contrastIndex) = pooled.Clone
                                    If .LogLimits(contrastIndex).Value <> -1.7E+308 Then .tableCells(contrastIndex).Value = Math.Exp(.LogLimits(contrastIndex).Value) Else .tableCells(contrastIndex).Value = -1.7E+308
                                    If .LogLimits(contrastIndex).Lower <> -1.7E+308 Then .tableCells(contrastIndex).Lower = Math.Exp(.LogLimits(contrastIndex).Lower) Else .tableCells(contrastIndex).Lower = -1.7E+308
                                    If .LogLimits(contrastIndex).Upper <> -1.7E+308 Then .tableCells(contrastIndex).Upper = Math.Exp(.LogLimits(contrastIndex).Upper) Else .tableCells(contrastIndex).Upper = -1.7E+308
                                Else
                                    .tableCells(contrastIndex) = pooled.Clone
                                End If
                            Case 1
                                .tableCells(contrastIndex) = pooled.Clone
                            Case 2
                                .tableCells(contrastIndex) = pooled.Clone
                            Case Else
                                .tableCells(contrastIndex) = pooled.Clone
                        End Select
                    End With
                Next
            Next
        End If
        ' The overall row follows the last level row, or directly follows the studies when no
        ' level rows were built.
        rowIndex = rowIndex + 1
        ReDim strata(settings.NumStudies)
        For contrastIndex = 1 To settings.NumContrasts
            For studyIndex = 1 To settings.NumStudies
                strata(studyIndex) = records(studyIndex).LogLimits(contrastIndex).Clone
            Next
            ComputeHeterogeneity(settings.NumStudies, strata, records(rowIndex).Heterogeneity(contrastIndex))
            testType = 0
            ComputeTauSquared(testType, settings.NumStudies, strata, records(rowIndex).FixedTest(contrastIndex))
            testType = 1
            ComputeTauSquared(testType, settings.NumStudies, strata, records(rowIndex).CombinedTest(contrastIndex))
            ComputePooledEstimate(settings.ModelType, settings.CriticalZ, settings.NumStudies, strata, pooled, weights)
            ' Weight percentages come from the overall pooling only, and only when the weights sum
            ' above zero. Weights 15.4 and 10.5 give about 59.4% and 40.6%.
            weightSum = 0#
            For studyIndex = 1 To settings.NumStudies
                weightSum = weightSum + weights(studyIndex)
            Next
            If weightSum > 0 Then
                For studyIndex = 1 To settings.NumStudies
                    records(studyIndex).WeightPercent(contrastIndex) = weights(studyIndex) / weightSum * 100.0#
                Next
            End If
            With records(rowIndex)
                .RowType = 3
                .Symbol = 1
                .SampleSize = settings.SummarySize
                ' After the level loop, levelIndex is NumGroupLevels + 1 when level rows were
                ' built and 0 otherwise. levelName holds the last level's text or is unset, and
                ' the overall row takes those values.
                .GroupIndex = levelIndex
                .Group = levelName
                ' The overall row's label comes from the string table.
                .Label = StringTable2.GetText(577603)
                Select Case settings.DataType
                    Case 0
                        If contrastIndex <> 3 Then
                            .LogLimits(contrastIndex) = pooled.Clone
                            If .LogLimits(contrastIndex).Value <> -1.7E+308 Then .tableCells(contrastIndex).Value = Math.Exp(.LogLimits(contrastIndex).Value) Else .tableCells(contrastIndex).Value = -1.7E+308
                            If .LogLimits(contrastIndex).Lower <> -1.7E+308 Then .tableCells(contrastIndex).Lower = Math.Exp(.LogLimits(contrastIndex).Lower) Else .tableCells(contrastIndex).Lower = -1.7E+308
                            If .LogLimits(contrastIndex).Upper <> -1.7E+308 Then .tableCells(contrastIndex).Upper = Math.Exp(.LogLimits(contrastIndex).Upper) Else .tableCells(contrastIndex).Upper = -1.7E+308
                        Else
                            .tableCells(contrastIndex) = pooled.Clone
                        End If
                    Case 1
                        .tableCells(contrastIndex) = pooled.Clone
                    Case 2
                        .tableCells(contrastIndex) = pooled.Clone
                    Case Else
                        .tableCells(contrastIndex) = pooled.Clone
                End Select
            End With
        Next
        ' NumRows now covers the studies plus all summary rows.
        settings.NumRows = rowIndex
    End Sub
    ''' <summary>
    ''' Builds three contrasts from a 2x2 table using the off-diagonal cells B and C. Index 1 is the
    ''' ratio B/C on the log scale, index 2 the ratio of the first row margin to the first column
    ''' margin, and index 3 the difference (B − C)/total. Zero-cell handling matches
    ''' ComputeSingleStudyLogLimits.
    ''' </summary>
    Sub ComputeRiskDifferenceLimits(ByRef criticalValue As Double, ByRef record As MetaStudy.StudyRecord)
        With record
            Dim cellA, cellB, cellC, cellD As Double
            If .Counts.Correction > 0 Then
                cellA = (.Counts.CellA + .Counts.Correction) 'GG
                cellB = (.Counts.CellB + .Counts.Correction) 'GB
                cellC = (.Counts.CellC + .Counts.Correction) 'Bb
                cellD = (.Counts.CellD + .Counts.Correction) 'bb
            Else
                cellA = .Counts.CellA
                cellB = .Counts.CellB
                cellC = .Counts.CellC
                cellD = .Counts.CellD
                If cellA = 0 Or cellB = 0 Or cellC = 0 Or cellD = 0 Then
                    cellA = cellA + 0.5
                    cellB = cellB + 0.5
                    cellC = cellC + 0.5
                    cellD = cellD + 0.5
                End If
            End If
            Dim total As Double = cellA + cellB + cellC + cellD 'Total
            Dim row1Total As Double = cellA + cellB 'GG + GB
            Dim col1Total As Double = cellA + cellC 'GG + Bb
            Dim rate1 As Double = row1Total / total
            Dim rate2 As Double = col1Total / total
            .tableCells(1).Value = cellB / cellC
            .LogLimits(1).Value = Math.Log(.tableCells(1).Value)

            ' Cells 10, 5, 3, 12 give B/C ≈ 1.667, a log of 0.511, and SE √(0.2 + 0.333) ≈ 0.730.
            .LogLimits(1).SE = Math.Sqrt((1 / cellB) + (1 / cellC))
            .LogLimits(1).Lower = .LogLimits(1).Value - (criticalValue * .LogLimits(1).SE)
            .LogLimits(1).Upper = .LogLimits(1).Value + (criticalValue * .LogLimits(1).SE)
            .tableCells(1).Lower = Math.Exp(.LogLimits(1).Lower)
            .tableCells(1).Upper = Math.Exp(.LogLimits(1).Upper)

            .tableCells(2).Value = rate1 / rate2
            .LogLimits(2).Value = Math.Log(.tableCells(2).Value)
            ' For the same cells, the margin ratio is 0.5/0.433 ≈ 1.154 with SE √((8/15)/13) ≈
            ' 0.203.
            .LogLimits(2).SE = Math.Sqrt(Math.Abs(((cellB + cellC) / row1Total) / col1Total))
            .LogLimits(2).Lower = .LogLimits(2).Value - (criticalValue * .LogLimits(2).SE)
            .LogLimits(2).Upper = .LogLimits(2).Value + (criticalValue * .LogLimits(2).SE)
            .tableCells(2).Lower = Math.Exp(.LogLimits(2).Lower)
            .tableCells(2).Upper = Math.Exp(.LogLimits(2).Upper)

            .tableCells(3).Value = (cellB - cellC) / total
            ' For the same cells, the difference is 2/30 ≈ 0.067 with SE √((30·8 − 4)/27000) ≈
            ' 0.094. The limits are then clipped to −1 and 1.
            .tableCells(3).SE = Math.Sqrt(Math.Abs((total * (cellB + cellC) - ((cellB - cellC) * (cellB - cellC))) / total / total / total))
            .tableCells(3).Lower = .tableCells(3).Value - (criticalValue * .tableCells(3).SE)
            If .tableCells(3).Lower < -1.0# Then .tableCells(3).Lower = -1.0#
            .tableCells(3).Upper = .tableCells(3).Value + (criticalValue * .tableCells(3).SE)
            If .tableCells(3).Upper > 1.0# Then .tableCells(3).Upper = 1.0#
            ' LogLimits(3) holds the raw-scale difference, so pooling sees it without a log.
            .LogLimits(3) = .tableCells(3).Clone
        End With
    End Sub
    ''' <summary>
    ''' For estimate-and-SE data, sets each study's value and symmetric limits Estimate ±
    ''' CriticalZ·SE without any transform; 0.4 with SE 0.1 and z 1.96 gives 0.204 to 0.596. If
    ''' either input is the missing marker, SE and limits are marked missing and Value keeps the
    ''' estimate.
    ''' </summary>
    Sub ComputeLogRatioLimits(ByRef settings As MetaStudy.AnalysisSettings, ByRef records() As MetaStudy.StudyRecord)
        Dim studyIndex As Integer
        For studyIndex = 1 To settings.NumStudies
            records(studyIndex).RowType = 1
            With records(studyIndex)
                If .EffectData.StdErr <> -1.7E+308 And _
                .EffectData.Estimate <> -1.7E+308 Then
                    records(studyIndex).tableCells(1).SE = .EffectData.StdErr
                    records(studyIndex).tableCells(1).Value = .EffectData.Estimate
                    records(studyIndex).tableCells(1).Lower = .EffectData.Estimate - (settings.CriticalZ * .EffectData.StdErr)
                    records(studyIndex).tableCells(1).Upper = .EffectData.Estimate + (settings.CriticalZ * .EffectData.StdErr)
                Else
                    records(studyIndex).tableCells(1).SE = -1.7E+308
                    records(studyIndex).tableCells(1).Value = .EffectData.Estimate
                    records(studyIndex).tableCells(1).Lower = -1.7E+308
                    records(studyIndex).tableCells(1).Upper = -1.7E+308
                End If
                ' LogLimits(1) mirrors tableCells(1), so ExpandSubgroups pools the estimates on
                ' the scale they were entered.
                records(studyIndex).LogLimits(1) = records(studyIndex).tableCells(1).Clone
            End With
        Next
    End Sub
End Module
End Namespace
