' Turns the chosen data rows into subgroup points and per-segment sums, then derives each
' segment's center and spread estimates before handing off to the limit routines. The calculation
' and chart row ranges are merged into one span, and an empty span stops the build with an error
' message. Rows are read in one of two layouts: a grid prepared by ComputeSubgroupSizes and
' FillSubgroupTable, or rows First to Last filtered by ConditionChecker and RowInUse. Each kept
' row becomes a _points entry holding its present values, mean, range and standard deviation, and
' it adds to totals indexed by its segment. A second pass turns those totals into averages, pooled
' estimates and fixed-value columns. It then calls the limit, run-exception, Cpk and Cusum
' routines in a fixed order, switching _parameters.ChartType between them.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder



    ''' <summary>
    ''' Fills every array indexed by segment 1..EndColumn. In the two-column tables, column 0 holds
    ''' a fixed or standard value and columns 1 to 3 hold values estimated from the data. On failure
    ''' it sets _errorMessage and returns early, leaving the later routines uncalled.
    ''' </summary>
    Private Sub BuildChartData()
        ' Both ranges come from the same RowStop. Only CalcRows decides segment membership below;
        ' ChartRows only widens the span scanned.
        ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.CalcRows)
        ControlChartHelpers.ComputeRowRange(_parameters.RowStop, _parameters.ChartRows)

        ' First and Last become the union of both ranges. Example: calculation rows 10 to 50 and
        ' chart rows 1 to 40 give First = 1 and Last = 50.
        _parameters.First = _parameters.CalcRows.First
        _parameters.Last = _parameters.CalcRows.Last
        If _parameters.ChartRows.Last > _parameters.Last Then
            _parameters.Last = _parameters.ChartRows.Last
        End If
        If _parameters.ChartRows.First < _parameters.First Then
            _parameters.First = _parameters.ChartRows.First
        End If
        ' A span of one row or an inverted span is rejected before any array is allocated.
        ' Example: First = Last = 5 stops here with message 116.
        If _parameters.Last <= _parameters.First Then
            _errorMessage = _messages(116)
            Exit Sub
        End If
        ' In the grid layout the subgroup size becomes NumVars. This must happen before
        ' Percentiles is sized from NumVars below.
        If _parameters.InputType = 0 Then
            ComputeSubgroupSizes()
            FillSubgroupTable()
            _parameters.NumVars = _parameters.SubgroupSize
        End If



        ' There is one slot per calculation segment, and slot 0 is left for fixed values. ReDim
        ' without Preserve clears the arrays, so every sum below starts from zero on each build.
        EndColumn = _parameters.CalcRows.NumSegments
        ReDim ZValues(EndColumn)
        ReDim XValues(EndColumn)
        ReDim YValues(EndColumn)
        ReDim ParameterCodes(EndColumn)
        ReDim Samples(EndColumn)
        ReDim Matrix(EndColumn, 3)
        ReDim CovarianceMatrix(EndColumn, 3)
        ReDim ProjectionMatrix(EndColumn, 3)
        ReDim DataRanges(EndColumn)
        ReDim Heatmap(EndColumn, 3)
        ReDim DistanceMatrix(EndColumn, 3)
        ReDim SdStats(EndColumn, 3)
        ReDim CorrelationMatrix(EndColumn, 3)
        ReDim ChartStats(EndColumn, 3)
        ReDim PhasePooledVariance(EndColumn)
        ReDim PhaseSumOfSquares(EndColumn)
        ReDim PhaseDegreesOfFreedom(EndColumn)
        ' Only when Version is 1 are BaseValues and BaseMeans reallocated, and so cleared;
        ' otherwise they keep their earlier contents.
        If Version = 1 Then
            ReDim BaseValues(EndColumn, 3)
            ReDim BaseMeans(EndColumn, 3)
        End If
        ReDim SpreadDegreesOfFreedom(EndColumn)
        ReDim SpreadSumOfSquares(EndColumn)
        ReDim MeanTable(EndColumn, 3)
        ReDim ErrorMatrix(EndColumn, 3)
        ReDim SortedIndices(EndColumn)
        ReDim FilteredIndices(EndColumn)
        ' Percentiles holds the current subgroup's values by column position, so the deviation
        ' pass can reread them after the mean is known.
        ReDim Percentiles(_parameters.NumVars)
        ReDim _parameters.mincount(EndColumn)
        ReDim _parameters.XCenter(EndColumn)
        ReDim _parameters.XSigma(EndColumn)
        ReDim _parameters.arbar(EndColumn)
        ReDim _parameters.axbar(EndColumn)
        ReDim _parameters.brbar(EndColumn)
        ReDim _parameters.bxbar(EndColumn)
        ReDim _parameters.rcenter(EndColumn)
        ReDim _parameters.rsigma(EndColumn)
        ReDim _parameters.Mean(EndColumn)
        ReDim _parameters.Sigma(EndColumn)
        ReDim _parameters.capcount(EndColumn)
        ReDim _parameters.cl3Lower(EndColumn)
        ReDim _parameters.cl3upper(EndColumn)
        ReDim _parameters.cl4lower(EndColumn)
        ReDim _parameters.cl4upper(EndColumn)
        ReDim _parameters.PrcntUs(EndColumn)
        ReDim _parameters.PrcntLs(EndColumn)
        ReDim _parameters.bin(EndColumn, 7)
        ReDim _parameters.bincount(EndColumn, 7)
        ReDim _parameters.cpk1(EndColumn)
        ReDim _parameters.cpk2(EndColumn)
        ReDim _parameters.cpk(EndColumn)
        ReDim _parameters.CpValues(EndColumn)
        ReDim _parameters.ztarget(EndColumn)
        ReDim _parameters.zlower(EndColumn)
        ReDim _parameters.zupper(EndColumn)
        ReDim _parameters.cpLower(EndColumn)
        ReDim _parameters.cpUpper(EndColumn)
        ReDim _parameters.cpkLower(EndColumn)
        ReDim _parameters.cpkUpper(EndColumn)
        ReDim _parameters.Freq(EndColumn, 10)
        ReDim _parameters.xbarLow(EndColumn)
        ReDim _parameters.xbarUp(EndColumn)
        ReDim _parameters.sbarLow(EndColumn)
        ReDim _parameters.sbarUp(EndColumn)
        ReDim _parameters.rbarLow(EndColumn)
        ReDim _parameters.rbarUp(EndColumn)
        ReDim _parameters.Count(EndColumn)
        ReDim Bins(EndColumn)
        ReDim Histogram(EndColumn)
        ReDim Frequencies(EndColumn)
        '  Max number of Extreme Values to save for each side
        '   in Cpk computations.
        '  I decided to save all points assuming there won't be more than
        '   1 point per group per datum value
        '  This may be a big waste but i've allocated 1000
        '   why not make it the full number of datum points -- for now 1000.
        Capacity2 = 1000
        GridLines = 0
        ReDim CapturedValues(Capacity2)
        ' VL is close to the largest Double. Each minimum tracker starts at VL and each maximum
        ' tracker at VLMin, so the first UpdateMinMax call replaces both. VLMin also serves below
        ' as a "no value yet" marker for ranges and the moving-average fields.
        Const VL = 1.7E+308
        Const VLMin = -VL
        RangePlotMin = VL
        RangePlotMax = VLMin
        MeanPlotMin = RangePlotMin
        MeanPlotMax = RangePlotMax
        SdMin = VL
        SdMax = VLMin
        ' mincount starts at the largest possible subgroup size, so each subgroup can only lower
        ' it.
        For Phase = 1 To EndColumn
            _parameters.mincount(Phase) = _parameters.NumVars
        Next Phase
        ' MaxCount stays 0 when no kept row has a present value, and that triggers message 117
        ' further down.
        _parameters.MaxCount = 0
        ValueMax = VLMin
        ValueMin = VL
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(34))
        Dim c As Integer
        ' The grid layout walks grid rows 1 to Reserved. Rows outside every calculation segment
        ' still become points, but with segment -1 or a negative segment, so they add nothing to
        ' the segment sums.
        If _parameters.InputType = 0 Then
            ReDim RowValues(_parameters.SubgroupSize)
            _parameters.obscount = 0
            ReDim _points(Reserved)
            ReDim AxisLabels(Reserved)
            ReDim SeriesNames(Reserved)
            For c = 1 To Reserved
                ' EnabledFlags is reallocated for each row so no flag carries over from the
                ' previous row. An entry left False is read as a present value.
                ReDim EnabledFlags(_parameters.SubgroupSize)
                ' A progress tick and a note are written every 1000 rows.
                If c Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(874208) & CStr(c))
                End If
                ExportHelpers.CollectMissingFlags(c, _parameters.SubgroupSize, GridCells,
                                           EnabledFlags, RowValues, Flags)
                ' Flags holds the number of missing cells in the row. A missing label cell is not
                ' a missing measurement, so it is subtracted from that count.
                If Flags <> 0 Then
                    If _parameters.LabelVar > 0 AndAlso SampleValues(Gap).IsMissing = True Then Flags = Flags - 1
                End If
                ' A row is kept when the adjusted missing count is below the subgroup size.
                ' Example: with size 5, a row with 4 missing cells is kept and a row with 5
                ' missing cells is skipped.
                If Flags < _parameters.SubgroupSize Then
                    _parameters.obscount = _parameters.obscount + 1
                    _pointIndex = _parameters.obscount
                    _points(_parameters.obscount).Row = c
                    _points(_parameters.obscount).Segment = -1
                    ' Every segment is checked, and the last one whose start is at or before the
                    ' row wins. The result is positive when the row lies inside that segment,
                    ' negative when it lies past the segment's end, and -1 when the row comes
                    ' before every start. Example: with segments 1 to 10 and 21 to 30, row 5 gets
                    ' 1, row 15 gets -1, row 25 gets 2 and row 35 gets -2.
                    For LineIndex = 1 To _parameters.CalcRows.NumSegments
                        If _parameters.CalcRows.rFirst(LineIndex) <= c Then
                            If c <= _parameters.CalcRows.RLast(LineIndex) Then
                                _points(_parameters.obscount).Segment = LineIndex
                            Else
                                _points(_parameters.obscount).Segment = -LineIndex
                            End If
                        End If
                    Next LineIndex
                    Phase = _points(_parameters.obscount).Segment
                    _points(_parameters.obscount).Missing = Flags
                    ' The axis label comes from the grid column just after the measurements. When
                    ' that cell is empty or no label variable is set, the row number is used
                    ' instead.
                    If _parameters.LabelVar > 0 Then
                        TitleText = CStr(GridCells(c, _parameters.SubgroupSize + 1))
                        If TitleText > "" Then
                            AxisLabels(_parameters.obscount) = TitleText
                        Else
                            AxisLabels(_parameters.obscount) = Format(c, "")
                        End If
                    Else
                        AxisLabels(_parameters.obscount) = Format(c, "")
                    End If
                    ' The series name is built from two parts: the point label column
                    ' (SubgroupSize + 2) or a fallback text, followed by the upper label column
                    ' (SubgroupSize + 3) or another fallback text.
                    If _parameters.PointLabelVar > 0 Then
                        TitleText = CStr(GridCells(c, _parameters.SubgroupSize + 2))
                        If TitleText > "" Then
                            SeriesNames(_parameters.obscount) = TitleText
                        Else
                            SeriesNames(_parameters.obscount) = StringTable2.GetText(536148)
                        End If
                    Else
                        SeriesNames(_parameters.obscount) = StringTable2.GetText(536148)
                    End If
                    If _parameters.PointLabelUpperVar > 0 Then
                        TitleText = CStr(GridCells(c, _parameters.SubgroupSize + 3))
                        If TitleText > "" Then
                            SeriesNames(_parameters.obscount) = SeriesNames(_parameters.obscount) &
                               StringTable2.GetText(536137) + TitleText
                        Else
                            SeriesNames(_parameters.obscount) = SeriesNames(_parameters.obscount) & StringTable2.GetText(874229)
                        End If
                    Else
                        SeriesNames(_parameters.obscount) = SeriesNames(_parameters.obscount) & StringTable2.GetText(874229)
                    End If
                    ' These are the per-subgroup accumulators. SubgroupMean holds the running sum
                    ' until it is divided below.
                    LastIndex = 0
                    SubgroupMean = 0.0#
                    SubgroupMin = VL
                    SubgroupMax = VLMin
                    ' RawData is first sized for every column and then trimmed to LastIndex, so
                    ' RawData(1 to NumRawData) holds exactly the present values in column order.
                    ReDim Preserve _points(_pointIndex).RawData(_parameters.NumVars)
                    For LineIndex = 1 To _parameters.NumVars
                        ' Missing columns are skipped here and in the deviation pass, so a
                        ' Percentiles slot left over from an earlier row is never read.
                        If EnabledFlags(LineIndex) = False Then
                            CellValue = CDbl(RowValues(LineIndex))
                            Percentiles(LineIndex) = CellValue
                            MathHelper.UpdateMinMax(CellValue, ValueMin, ValueMax)
                            MathHelper.UpdateMinMax(CellValue, SubgroupMin, SubgroupMax)
                            SubgroupMean = SubgroupMean + Percentiles(LineIndex)
                            LastIndex = LastIndex + 1
                            _points(_pointIndex).RawData(LastIndex) = CellValue
                        End If
                    Next LineIndex
                    _points(_pointIndex).NumRawData = LastIndex
                    ReDim Preserve _points(_pointIndex).RawData(LastIndex)
                    ' Range is the largest present value minus the smallest. A single value gives
                    ' 0.
                    _points(_pointIndex).Range = SubgroupMax - SubgroupMin

                    ' These are the segment totals: the number of subgroups, the number of values,
                    ' the sum of all values (SubgroupMean is still a sum at this point) and the
                    ' sum of ranges. They must be added before the division below. Example:
                    ' subgroups {4, 6, 8} and {10} give a sum of 28 over 4 values, which later
                    ' becomes a grand mean of 7.
                    If Phase > 0 Then
                        _parameters.Count(Phase) += 1
                        ParameterCodes(Phase) += LastIndex
                        MeanTable(Phase, 1) += SubgroupMean
                        Samples(Phase) += _points(_pointIndex).Range
                    End If
                    _points(_pointIndex).Count = LastIndex
                    SubgroupMean = SubgroupMean / LastIndex
                    _points(_pointIndex).xbar = SubgroupMean
                    ' These moving-average fields are preset to VLMin as "not yet computed"
                    ' markers for the routines that fill them later. ShowMA and ShowEwmaXbar reset
                    ' the same fields.
                    If _parameters.ShowMA = 1 Then
                        _points(_pointIndex).Ewmaxbar = VLMin
                        _points(_pointIndex).ExLimits.Upper = VLMin
                        _points(_pointIndex).ExLimits.Lower = VLMin
                    End If
                    If _parameters.ShowEwmaXbar = 1 Then
                        _points(_pointIndex).Ewmaxbar = VLMin
                        _points(_pointIndex).ExLimits.Upper = VLMin
                        _points(_pointIndex).ExLimits.Lower = VLMin
                    End If
                    If _parameters.ShowEwmaR = 1 Then
                        _points(_pointIndex).EwmaRbar = VLMin
                        _points(_pointIndex).ErLimits.Upper = VLMin
                        _points(_pointIndex).ErLimits.Lower = VLMin
                    End If
                    ' These are extremes across all segments: RangePlotMin and RangePlotMax for ranges,
                    ' MeanPlotMin and MeanPlotMax for means. ValueMin and ValueMax track single
                    ' values, and SdMin and SdMax standard deviations.
                    MathHelper.UpdateMinMax(_points(_pointIndex).Range, RangePlotMin, RangePlotMax)
                    MathHelper.UpdateMinMax(_points(_pointIndex).xbar, MeanPlotMin, MeanPlotMax)
                    ' mincount tracks the smallest subgroup in each segment, MaxCount the largest
                    ' subgroup overall, and Bins the largest subgroup in each segment.
                    If LastIndex > 0 And Phase > 0 Then
                        If LastIndex < _parameters.mincount(Phase) Then _parameters.mincount(Phase) = LastIndex
                    End If
                    If LastIndex > _parameters.MaxCount Then _parameters.MaxCount = LastIndex
                    If Phase > 0 AndAlso LastIndex > Bins(Phase) Then Bins(Phase) = LastIndex
                    ' FilteredIndices counts every kept subgroup in the segment, while
                    ' SortedIndices counts only subgroups with two or more values.
                    If Phase > 0 Then FilteredIndices(Phase) = FilteredIndices(Phase) + 1
                    ' This is a second pass over the same present columns, so each deviation is
                    ' measured from the finished mean rather than a running one.
                    If LastIndex > 1 Then
                        If Phase > 0 Then SortedIndices(Phase) = SortedIndices(Phase) + 1
                        RowCount = 0
                        _points(_pointIndex).StandardDeviation = 0.0
                        For LineIndex = 1 To _parameters.NumVars
                            If EnabledFlags(LineIndex) = False Then
                                SquaredDeviation = Percentiles(LineIndex) - SubgroupMean
                                SquaredDeviation = SquaredDeviation * SquaredDeviation
                                _points(_pointIndex).SSTotal += SquaredDeviation
                                If Phase > 0 Then PhaseSumOfSquares(Phase) += SquaredDeviation
                                _points(_pointIndex).StandardDeviation += SquaredDeviation
                                ' RowCount skips the first present value, so SsTotalCount and
                                ' PhaseDegreesOfFreedom grow by LastIndex - 1 per subgroup, its degrees of
                                ' freedom. Example: values 4, 6 and 8 have mean 6, squared
                                ' deviations 4 + 0 + 4 = 8, two degrees of freedom and a standard
                                ' deviation of sqrt(8 / 2) = 2.
                                If RowCount = 1 Then
                                    _points(_pointIndex).SsTotalCount += 1
                                    If Phase > 0 Then PhaseDegreesOfFreedom(Phase) += 1.0#
                                End If
                                RowCount = 1
                            End If
                        Next LineIndex
                        ' A subgroup whose values are all equal keeps a standard deviation of 0.
                        ' It is left out of SdMin/SdMax, the spread pool and DataRanges, but it
                        ' still adds its degrees of freedom to PhaseDegreesOfFreedom.
                        If _points(_pointIndex).StandardDeviation > 0.0 Then
                            _points(_pointIndex).StandardDeviation = Math.Sqrt(_points(_pointIndex).StandardDeviation / (LastIndex - 1))
                            If Phase > 0 Then
                                ' SpreadSumOfSquares and SpreadDegreesOfFreedom pool the sum of squares and degrees of
                                ' freedom only over subgroups with nonzero spread. PhaseSumOfSquares and
                                ' PhaseDegreesOfFreedom above include every subgroup with two or more values.
                                ' BaseValues(Phase,1) at 500 is built from this pair, and PhasePooledVariance
                                ' at 499 from the other.
                                SpreadSumOfSquares(Phase) += _points(_pointIndex).StandardDeviation * _points(_pointIndex).StandardDeviation * (LastIndex - 1)
                                SpreadDegreesOfFreedom(Phase) += (LastIndex - 1)
                            End If
                            MathHelper.UpdateMinMax(_points(_pointIndex).StandardDeviation, SdMin, SdMax)
                            ' DataRanges sums the subgroup standard deviations so that their
                            ' average per subgroup can be formed later.
                            If Phase > 0 Then DataRanges(Phase) += _points(_pointIndex).StandardDeviation
                        End If
                    ElseIf EnabledFlags(1) = False Then
                        If Phase > 0 Then
                            XValues(Phase) += 1.0
                            ZValues(Phase) += Percentiles(1)
                            YValues(Phase) += Percentiles(1) * Percentiles(1)
                        End If
                    End If
                End If
            Next c
        Else
            ' The row layout scans rows First to Last. The point arrays are sized to Last because
            ' obscount can never exceed the number of rows scanned.
            ReDim RowValues(Degree)
            _parameters.obscount = 0
            ReDim _points(_parameters.Last)
            ReDim AxisLabels(_parameters.Last)
            ReDim SeriesNames(_parameters.Last)
            For Repeats = _parameters.First To _parameters.Last
                If Repeats Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Repeats))
                End If

                '  Create the Subgroup
                If ConditionChecker.TryAdvance(Repeats) = True Then
                    IsVisible = ControlChartHelpers.RowInUse(Repeats, _parameters)
                    If IsVisible = True Then
                        ' ApplyRowValues fills RowValues and SampleValues for this row. Each label
                        ' variable that is missing is then taken off the missing count, because
                        ' labels are not measurements.
                        ExportHelpers.ApplyRowValues(Repeats, Gap, SampleValues, RowValues, Flags)
                        'Flags currently equals the Total Number of Missing Values in This Row 
                        If Flags <> 0 Then
                            If _parameters.LabelVar > 0 AndAlso SampleValues(Build).IsMissing = True Then Flags -= 1
                            If _parameters.PointLabelVar > 0 AndAlso SampleValues(Selection).IsMissing = True Then Flags -= 1
                            If _parameters.PointLabelUpperVar > 0 AndAlso SampleValues(Checksum).IsMissing = True Then Flags -= 1
                        End If

                        ' As in the grid layout, a row is kept while at least one of its NumVars
                        ' measurements is present.
                        If Flags < _parameters.NumVars Then
                            _parameters.obscount += 1
                            _pointIndex = _parameters.obscount
                            _points(_parameters.obscount).Row = Repeats
                            _points(_parameters.obscount).Segment = -1
                            For LineIndex = 1 To _parameters.CalcRows.NumSegments
                                If _parameters.CalcRows.rFirst(LineIndex) <= Repeats Then
                                    If Repeats <= _parameters.CalcRows.RLast(LineIndex) Then
                                        _points(_parameters.obscount).Segment = LineIndex
                                    Else
                                        _points(_parameters.obscount).Segment = -LineIndex
                                    End If
                                End If
                            Next LineIndex
                            Phase = _points(_parameters.obscount).Segment
                            _points(_parameters.obscount).Missing = Flags
                            If _parameters.LabelVar > 0 Then
                                ' Here labels are read by variable number from RowValues, not by a
                                ' column offset past the measurements as in the grid layout.
                                TitleText = CStr(RowValues(_parameters.LabelVar))
                                If TitleText > "" Then
                                    AxisLabels(_parameters.obscount) = TitleText
                                Else
                                    AxisLabels(_parameters.obscount) = Format(Repeats, "")
                                End If
                            Else
                                AxisLabels(_parameters.obscount) = Format(Repeats, "")
                            End If
                            If _parameters.PointLabelVar > 0 Then
                                TitleText = CStr(RowValues(_parameters.PointLabelVar))
                                If TitleText > "" Then
                                    SeriesNames(_parameters.obscount) =
                                             TitleText
                                Else
                                    SeriesNames(_parameters.obscount) =
                                              StringTable2.GetText(536148)
                                End If
                            Else
                                SeriesNames(_parameters.obscount) =
                                           StringTable2.GetText(536148)
                            End If
                            If _parameters.PointLabelUpperVar > 0 Then
                                TitleText = CStr(RowValues(_parameters.PointLabelUpperVar))
                                If TitleText > "" Then
                                    SeriesNames(_parameters.obscount) =
                                             SeriesNames(_parameters.obscount) &
                                             StringTable2.GetText(536137) + TitleText
                                Else
                                    SeriesNames(_parameters.obscount) =
                                             SeriesNames(_parameters.obscount) &
                                                    StringTable2.GetText(874229)
                                End If
                            Else
                                SeriesNames(_parameters.obscount) =
                                                  SeriesNames(_parameters.obscount) &
                                                            StringTable2.GetText(874229)
                            End If
                            LastIndex = 0
                            SubgroupMean = 0.0#
                            SubgroupMin = VL
                            SubgroupMax = VLMin
                            ReDim Preserve _points(_pointIndex).RawData(_parameters.NumVars)
                            For LineIndex = 1 To _parameters.NumVars
                                If SampleValues(LineIndex).IsMissing = False Then
                                    ' VarNo maps the subgroup position to its column in RowValues,
                                    ' so the measurements need not be adjacent.
                                    CellValue = CDbl(RowValues(SampleValues(LineIndex).VarNo))
                                    Percentiles(LineIndex) = CellValue
                                    MathHelper.UpdateMinMax(CellValue, ValueMin, ValueMax)
                                    MathHelper.UpdateMinMax(CellValue, SubgroupMin, SubgroupMax)
                                    SubgroupMean = SubgroupMean + Percentiles(LineIndex)
                                    LastIndex += 1
                                    _points(_pointIndex).RawData(LastIndex) = CellValue
                                End If
                            Next LineIndex
                            _points(_pointIndex).NumRawData = LastIndex
                            ReDim Preserve _points(_pointIndex).RawData(LastIndex)
                            _points(_pointIndex).Range = SubgroupMax - SubgroupMin
                            'Update Group Counts and Ranges
                            If Phase > 0 Then
                                _parameters.Count(Phase) += 1
                                ParameterCodes(Phase) += LastIndex
                                MeanTable(Phase, 1) += SubgroupMean
                                Samples(Phase) += _points(_pointIndex).Range
                            End If
                            _points(_pointIndex).Count = LastIndex
                            SubgroupMean = SubgroupMean / LastIndex
                            _points(_pointIndex).xbar = SubgroupMean
                            If _parameters.ShowMA = 1 Then
                                _points(_pointIndex).Ewmaxbar = VLMin
                                _points(_pointIndex).ExLimits.Upper = VLMin
                                _points(_pointIndex).ExLimits.Lower = VLMin
                            End If
                            If _parameters.ShowEwmaXbar = 1 Then
                                _points(_pointIndex).Ewmaxbar = VLMin
                                _points(_pointIndex).ExLimits.Upper = VLMin
                                _points(_pointIndex).ExLimits.Lower = VLMin
                            End If
                            If _parameters.ShowEwmaR = 1 Then
                                _points(_pointIndex).EwmaRbar = VLMin
                                _points(_pointIndex).ErLimits.Upper = VLMin
                                _points(_pointIndex).ErLimits.Lower = VLMin
                            End If
                            MathHelper.UpdateMinMax(_points(_pointIndex).Range, RangePlotMin, RangePlotMax)
                            MathHelper.UpdateMinMax(_points(_pointIndex).xbar, MeanPlotMin, MeanPlotMax)
                            If LastIndex > 0 And Phase > 0 Then
                                If LastIndex < _parameters.mincount(Phase) Then _parameters.mincount(Phase) = LastIndex
                            End If

                            If LastIndex > _parameters.MaxCount Then _parameters.MaxCount = LastIndex
                            If Phase > 0 AndAlso LastIndex > Bins(Phase) Then Bins(Phase) = LastIndex
                            If Phase > 0 Then FilteredIndices(Phase) = FilteredIndices(Phase) + 1
                            ' This uses the same two-pass deviation and degrees-of-freedom
                            ' counting as the grid layout, with SampleValues deciding which values
                            ' are present.
                            If LastIndex > 1 Then
                                If Phase > 0 Then SortedIndices(Phase) = SortedIndices(Phase) + 1
                                RowCount = 0
                                _points(_pointIndex).StandardDeviation = 0.0#
                                For LineIndex = 1 To _parameters.NumVars
                                    If SampleValues(LineIndex).IsMissing = False Then
                                        SquaredDeviation = Percentiles(LineIndex) - SubgroupMean
                                        SquaredDeviation = SquaredDeviation * SquaredDeviation
                                        _points(_pointIndex).SSTotal += SquaredDeviation
                                        If Phase > 0 Then PhaseSumOfSquares(Phase) += SquaredDeviation
                                        _points(_pointIndex).StandardDeviation += SquaredDeviation
                                        If RowCount = 1 Then
                                            _points(_pointIndex).SsTotalCount += 1
                                            If Phase > 0 Then PhaseDegreesOfFreedom(Phase) += 1.0#
                                        End If
                                        RowCount = 1
                                    End If
                                Next LineIndex
                                If _points(_pointIndex).StandardDeviation > 0.0 Then
                                    _points(_pointIndex).StandardDeviation = Math.Sqrt(_points(_pointIndex).StandardDeviation / (LastIndex - 1))
                                    If Phase > 0 Then
                                        SpreadSumOfSquares(Phase) += _points(_pointIndex).StandardDeviation * _points(_pointIndex).StandardDeviation * (LastIndex - 1)
                                        SpreadDegreesOfFreedom(Phase) += (LastIndex - 1)
                                    End If
                                    MathHelper.UpdateMinMax(_points(_pointIndex).StandardDeviation, SdMin, SdMax)
                                    If Phase > 0 Then DataRanges(Phase) += _points(_pointIndex).StandardDeviation
                                End If
                            ElseIf SampleValues(1).IsMissing = False Then
                                If Phase > 0 Then
                                    XValues(Phase) += 1.0
                                    ZValues(Phase) += Percentiles(1)
                                    YValues(Phase) += Percentiles(1) * Percentiles(1)
                                End If
                            End If

                        End If
                    End If
                End If
            Next Repeats
        End If  'If InputType = 0 Then rowbyrow else sidebyside


        'populate median groups! (and ranges, again)
        If Slot <> 0 Then
            ReDim RowIndices(EndColumn)
            ' Each minimum starts at Last and each maximum at 0 (from ReDim), so the first point
            ' of a segment sets both.
            For Phase = 1 To EndColumn
                RowIndices(Phase) = _parameters.Last
            Next Phase
            ReDim ColumnIndices(EndColumn)
            For _pointIndex = 1 To _parameters.obscount
                Phase = Math.Abs(_points(_pointIndex).Segment)
                If Phase > 0 Then
                    Repeats = _points(_pointIndex).Row
                    'Find Min and Max values for Each median interval. Min can be smaller that first and
                    ' Max can be larger than last observation. Count first and last rows
                    ' to calculate each interval Min Max
                    If Repeats > ColumnIndices(Phase) Then ColumnIndices(Phase) = Repeats
                    If Repeats < RowIndices(Phase) Then RowIndices(Phase) = Repeats
                End If
            Next _pointIndex
        End If

        AppHelpers.Tick()
        'done populating group ranges!
        If _parameters.MaxCount <= 0 Or _parameters.obscount < 1 Then
            'No records to summarize
            _errorMessage = _messages(117)
            Exit Sub
        End If
        ' _points is trimmed to the points actually kept. Index 0 stays unused.
        ReDim Preserve _points(_parameters.obscount)

        For Phase = 1 To EndColumn
            'decide which subgroup to use. Pooled Estimate of Sigma (with no SSs) or maxcount-1
            If _parameters.MaxCount > 1 Then
                StdError = MathHelper2.GetD2(_parameters.MaxCount, SeriesValues)
                Weight = MathHelper2.GetD3(_parameters.MaxCount, ResidualValues)
                OriginX = MathHelper2.GetC4(_parameters.MaxCount)
                _parameters.FirstMeanConstant = MathHelper2.GetF1(_parameters.MaxCount, OriginX)
            Else
                StdError = MathHelper2.GetD2(2, SeriesValues)
                Weight = MathHelper2.GetD3(2, ResidualValues)
                OriginX = MathHelper2.GetC4(2)
                _parameters.FirstMeanConstant = MathHelper2.GetF1(2, OriginX)
            End If
            ' Pooling needs more than one degree of freedom; otherwise PhasePooledVariance is set to 0.
            If PhaseDegreesOfFreedom(Phase) > 1 Then
                ' Example: subgroups {4, 6, 8} and {1, 3} give squares 8 + 2 = 10 over 2 + 1 = 3
                ' degrees of freedom, so the pooled variance is 10 / 3.
                PhasePooledVariance(Phase) = PhaseSumOfSquares(Phase) / PhaseDegreesOfFreedom(Phase)
                If Version = 1 AndAlso SpreadDegreesOfFreedom(Phase) > 0 Then BaseValues(Phase, 1) = Math.Sqrt(SpreadSumOfSquares(Phase) / SpreadDegreesOfFreedom(Phase))
            Else
                PhasePooledVariance(Phase) = 0.0#
                BaseValues(Phase, 1) = 0.0#
            End If
            ' With at most one value per subgroup the range chart is switched off. Each point's
            ' Range becomes the moving range between its xbar and the previous one, taken across
            ' segment boundaries, and the first point keeps VLMin. Example: xbar values 10, 13 and
            ' 11 give ranges VLMin, 3 and 2, and AverageMovingRange = 2.5.
            If _parameters.MaxCount = 1 Then
                _parameters.RangeChart = 0
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(133))
                MovingRangeCount = 0
                RangeSum = 0.0#
                PreviousXbar = VLMin
                ' This pass runs over all points rather than only the current segment, so every
                ' pass of the Phase loop yields the same moving ranges and average.
                For _pointIndex = 1 To _parameters.obscount
                    If _pointIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_pointIndex))
                    End If
                    CurrentXbar = _points(_pointIndex).xbar
                    If ((PreviousXbar <> VLMin) = True) And ((CurrentXbar <> VLMin) = True) Then
                        MovingRangeCount = MovingRangeCount + 1
                        _points(_pointIndex).Range = Math.Abs(PreviousXbar - CurrentXbar)
                        MathHelper.UpdateMinMax(_points(_pointIndex).Range, RangePlotMin, RangePlotMax)
                        RangeSum = RangeSum + _points(_pointIndex).Range
                    Else
                        _points(_pointIndex).Range = VLMin
                    End If
                    If CurrentXbar <> VLMin Then PreviousXbar = CurrentXbar
                Next _pointIndex
                AppHelpers.Tick()
                If MovingRangeCount > 0 Then
                    AverageMovingRange = RangeSum / MovingRangeCount
                Else
                    AverageMovingRange = 0.0#
                End If
            End If
            ' The grand mean is the sum of values divided by the number of values, not the mean of
            ' the subgroup means. With {4, 6, 8} and {10} it is 28 / 4 = 7 rather than (6 + 10) /
            ' 2 = 8. Columns 1 to 3 share it.
            If ParameterCodes(Phase) > 0 Then
                BaseMeans(Phase, 1) = MeanTable(Phase, 1) / ParameterCodes(Phase)
                BaseMeans(Phase, 2) = BaseMeans(Phase, 1)
                BaseMeans(Phase, 3) = BaseMeans(Phase, 1)
            End If
            ' With real subgroups, columns 1 to 3 of CovarianceMatrix get the average range.
            ' DistanceMatrix gets the average standard deviation in columns 2 and 3 and the pooled
            ' spread estimate in column 1.
            If _parameters.Count(Phase) > 0 Then
                If _parameters.MaxCount > 1 Then
                    CovarianceMatrix(Phase, 2) = Samples(Phase) / _parameters.Count(Phase)
                    CovarianceMatrix(Phase, 3) = CovarianceMatrix(Phase, 2)
                    CovarianceMatrix(Phase, 1) = CovarianceMatrix(Phase, 2)
                    DistanceMatrix(Phase, 3) = DataRanges(Phase) / _parameters.Count(Phase)
                    DistanceMatrix(Phase, 2) = DistanceMatrix(Phase, 3)
                    DistanceMatrix(Phase, 1) = BaseValues(Phase, 1)
                Else
                    CovarianceMatrix(Phase, 2) = AverageMovingRange
                    CovarianceMatrix(Phase, 3) = AverageMovingRange
                    CovarianceMatrix(Phase, 1) = AverageMovingRange
                    DistanceMatrix(Phase, 3) = 0.0
                    DistanceMatrix(Phase, 2) = 0.0
                    If XValues(Phase) > 0.0# Then
                        ZValues(Phase) = ZValues(Phase) / XValues(Phase)
                        DistanceMatrix(Phase, 1) = (YValues(Phase) - ZValues(Phase) * ZValues(Phase) * XValues(Phase)) / (XValues(Phase) - 1.0#)
                        ' A small negative result from rounding is clamped to 0 so that the square
                        ' root stays defined.
                        If DistanceMatrix(Phase, 1) < 0.0# Then DistanceMatrix(Phase, 1) = 0.0#
                        DistanceMatrix(Phase, 1) = Math.Sqrt(DistanceMatrix(Phase, 1))
                        MinX = MathHelper2.GetC4(XValues(Phase))
                        BaseValues(Phase, 1) = DistanceMatrix(Phase, 1) / MinX
                    End If
                End If
            End If
            ' Mode picks which column of CorrelationMatrix becomes the sigma in slot 0 after the
            ' loop. Mode 0 keeps the fixed value.
            Select Case Ordinal
                Case 0 'Both
                    If _parameters.RangeChart = 0 Then
                        Mode = 2
                    Else
                        Mode = 3
                    End If
                Case 1 'xbar
                    Mode = 1
                Case 2, 3
                    Mode = 0
            End Select
            ' MinY, Mean and ThirdMeanConstant carry the size-dependent constants into the scaling
            ' steps below.
            MinY = OriginX
            _parameters.ThirdMeanConstant = Weight
            Mean = StdError
            ' Slot 0 holds a sigma given by the user. It is 0 when PageCount is 0, FixedSigma when
            ' StageType is 0, and otherwise a per-segment value taken from UpperBounds.
            If Version = 1 Then
                If PageCount = 0 Then
                    BaseValues(Phase, 0) = 0.0
                Else
                    If _parameters.StageType = 0 Then
                        BaseValues(Phase, 0) = _parameters.FixedSigma
                    Else
                        If Phase <= Seed Then
                            BaseValues(Phase, 0) = UpperBounds(Phase)
                        Else
                            BaseValues(Phase, 0) = UpperBounds(RunCount)
                        End If
                    End If
                End If
            End If
            ' The fixed sigma is scaled into a fixed range with StdError. Whether it is also
            ' scaled into a fixed standard deviation by OriginX depends on Timeout.
            CovarianceMatrix(Phase, 0) = BaseValues(Phase, 0) * Mean
            If Timeout = 1 Then
                DistanceMatrix(Phase, 0) = BaseValues(Phase, 0)
            Else
                DistanceMatrix(Phase, 0) = BaseValues(Phase, 0) * MinY
            End If
            ' Slot 0 of BaseMeans holds a mean given by the user. It is 0 when FixedMeanInt is 0,
            ' fixedxbar when StageType is 0, and otherwise a per-segment value taken from
            ' LowerBounds.
            If Version = 1 Then
                If _parameters.FixedMeanInt = 0 Then
                    BaseMeans(Phase, 0) = 0.0
                Else
                    If _parameters.StageType = 0 Then
                        BaseMeans(Phase, 0) = _parameters.fixedxbar
                    Else
                        If Phase <= RunCount Then
                            BaseMeans(Phase, 0) = LowerBounds(Phase)
                        Else
                            BaseMeans(Phase, 0) = LowerBounds(RunCount)
                        End If
                    End If
                End If
            End If
            AppHelpers.Tick()
            ' Slot 0 of each table is copied into the parallel tables that the limit routines
            ' read.
            CorrelationMatrix(Phase, 0) = BaseValues(Phase, 0)
            Matrix(Phase, 0) = CovarianceMatrix(Phase, 0)
            Heatmap(Phase, 0) = DistanceMatrix(Phase, 0)
            MeanTable(Phase, 0) = BaseMeans(Phase, 0)
            ' Each spread average is turned into a sigma estimate by dividing by its constant.
            ' Example: an average range of 6 with StdError 2 gives a sigma of 3.
            BaseValues(Phase, 2) = CovarianceMatrix(Phase, 2) / Mean
            BaseValues(Phase, 3) = DistanceMatrix(Phase, 3) / MinY
            If _parameters.MaxCount > 1 Then BaseValues(Phase, 1) = DistanceMatrix(Phase, 1)
            ' Columns 1 to 3 of the four parallel tables are copied from the estimates just
            ' finished.
            For LineIndex = 1 To 3
                CorrelationMatrix(Phase, LineIndex) = BaseValues(Phase, LineIndex)
                Heatmap(Phase, LineIndex) = DistanceMatrix(Phase, LineIndex)
                MeanTable(Phase, LineIndex) = BaseMeans(Phase, LineIndex)
                Matrix(Phase, LineIndex) = CovarianceMatrix(Phase, LineIndex)
            Next LineIndex
        Next Phase
        ' After all segments are done, slot 0 becomes the sigma in the Mode column. The mean in
        ' slot 0 becomes the grand mean unless a fixed mean was requested.
        If Version = 1 Then
            For Phase = 1 To EndColumn
                BaseValues(Phase, 0) = CorrelationMatrix(Phase, Mode)
                If _parameters.FixedMeanInt = 0 Then
                    BaseMeans(Phase, 0) = MeanTable(Phase, 1)
                Else
                    BaseMeans(Phase, 0) = MeanTable(Phase, 0)
                End If
            Next Phase
        End If

        Dim tSeg, k, segEnd As Integer
        ' For Version 2 with several segments, one Template entry is added for each change of
        ' segment along the points, naming the last point index before that change. Example:
        ' segments 1, 1, 2, 2 add one entry with 2. Points carrying -1 or a negative segment also
        ' count as changes.
        If Version = 2 Then
            If EndColumn > 1 Then
                tSeg = 1
                For k = 1 To _parameters.obscount
                    If _points(k).Segment <> tSeg Then
                        segEnd = k - 1
                        Template = Template & StringTable2.GetText(50052) & segEnd.ToString() & StringTable2.GetText(820160)
                        tSeg = _points(k).Segment
                    End If
                Next k
            Else
                Template = ""
            End If
        End If
        ' The moving-average extremes are reset to their sentinels so that the routines below can
        ' fill them.
        _parameters.MAmin = VL
        _parameters.MAmax = VLMin
        _parameters.xewmamin = VL
        _parameters.xewmamax = VLMin
        _parameters.REWMAmin = VL
        _parameters.REWMAmax = VLMin
        ThicknessPx = 1

        ' Each run-exception count runs right after its own limit routine, under the matching
        ' ChartType: 1 for ComputeXBarLimits, then 0 for ComputeControlLimits2. Keep this order
        ' when adding steps.
        _parameters.ChartType = 1
        ComputeXBarLimits()
        CountRunExceptions()
        _parameters.ChartType = 0
        ComputeControlLimits2()
        CountRunExceptions()
        ComputeControlLimits()
        ComputeCpkBins()
        UpdateCusum()
    End Sub




End Class
End Namespace
