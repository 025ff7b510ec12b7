' Turns the selected rows into per-subgroup statistics and per-segment chart parameters for a
' means chart and a range or S.D. chart. BuildChartData first merges the calculation and chart row
' ranges. It then reads each subgroup, either from the formula grid built by GetSubgroupCounts and
' BuildSubgroupData or from data rows through ExportHelpers.ApplyRowValues, and stores one
' Xbartype record for each subgroup that has data. Running sums kept per segment in class-level
' arrays are reduced to grand means, average ranges, average and pooled standard deviations and
' known values, and one column is chosen as each segment's sigma. It ends by calling
' ComputeXbarChart and ComputeRangeChart, each followed by CountRunExceptions, and then
' ComputeControlLimits.
Option Strict Off
Option Explicit On

Namespace Charting

    Partial Friend NotInheritable Class ChartReportBuilder3

        '--------------------------------------------------------------------------------
        ' computes the subgroup statistics and chart parameters for each segment
        '--------------------------------------------------------------------------------
        Private Sub BuildChartData()
            Dim subgroupRow As Integer
            Dim lastSegment As Integer
            Dim obsIndex As Integer
            Dim boundary As Integer

            ' Both row sets are computed with the same RowStop. First and Last below become the
            ' span covering both the calculation rows and the chart rows, so the read loops visit
            ' every row either set needs.
            ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
            ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)

            _chartParams.First = _chartParams.CalcRows.First
            _chartParams.Last = _chartParams.CalcRows.Last

            If _chartParams.ChartRows.Last > _chartParams.Last Then _chartParams.Last = _chartParams.ChartRows.Last
            If _chartParams.ChartRows.First < _chartParams.First Then _chartParams.First = _chartParams.ChartRows.First

            ' When the merged span has no more than one row, FileName is set to an AxisLabels
            ' message and the method returns before any array is allocated.
            If _chartParams.Last <= _chartParams.First Then
                FileName = AxisLabels(116) 'no rows will be charted
                Exit Sub
            End If
            'if formula input, add variables to spreadsheet
            If _chartParams.InputType = 0 Then
                ' GetSubgroupCounts runs before BuildSubgroupData, and NumVars is set to
                ' SubgroupSize only after both. The formula-input loops below therefore walk one
                ' grid column per subgroup position.
                GetSubgroupCounts()
                BuildSubgroupData()
                _chartParams.NumVars = _chartParams.SubgroupSize
            End If

            ' Iterations is the number of calculation segments. Every per-segment array below is
            ' sized 0 to Iterations and indexed 1 to Iterations by segment number. In the
            ' four-column arrays, column 0 holds values built from known (fixed) sigma or mean,
            ' and columns 1 to 3 hold values estimated from the data.
            Iterations = _chartParams.CalcRows.NumSegments

            ' ErrorData, XData and YData collect the sum, the count and the sum of squares of
            ' single-value subgroups in each segment. The individuals standard deviation is later
            ' built from these three sums.
            ErrorData = New Double(Iterations) {}
            XData = New Double(Iterations) {}
            YData = New Double(Iterations) {}
            ' Clusters totals the individual values in each segment, and RowWeights totals the
            ' subgroup ranges. For individuals charts, RowWeights is later replaced by the average
            ' moving range.
            Clusters = New Integer(Iterations) {}
            RowWeights = New Double(Iterations) {}
            Matrix = New Double(Iterations, 3) {}
            ' CovarianceMatrix holds range-based figures, Distances holds S.D.-based figures,
            ' Lattice holds grand or known means and ScaleMatrix holds sigma estimates. At the end
            ' of each segment pass, OffsetMatrix, Matrix, Transform and Mesh receive copies of
            ' these four.
            CovarianceMatrix = New Double(Iterations, 3) {}
            ScoreMatrix = New Double(Iterations, 3) {}
            TickPositions = New Double(Iterations) {}
            Transform = New Double(Iterations, 3) {}
            Distances = New Double(Iterations, 3) {}
            Kernel = New Double(Iterations, 3) {}
            OffsetMatrix = New Double(Iterations, 3) {}
            RotationMatrix = New Double(Iterations, 3) {}
            ' Histogram sums the squared deviations of every multi-value subgroup in a segment,
            ' and Quartiles sums their degrees of freedom. Residual is later their ratio, the
            ' pooled variance.
            Residual = New Double(Iterations) {}
            Histogram = New Double(Iterations) {}
            Quartiles = New Double(Iterations) {}
            ' ScaleMatrix and Lattice are allocated only on the first iteration count; on other
            ' passes they are left as they were.
            If IterationCount = 1 Then
                ScaleMatrix = New Double(Iterations, 3) {}
                Lattice = New Double(Iterations, 3) {}
            End If
            ' Envelope and Percentiles sum the degrees of freedom and the sums of squares of
            ' subgroups with nonzero spread only. They feed the pooled S.D. in ScaleMatrix column
            ' 1.
            Envelope = New Double(Iterations) {}
            Percentiles = New Double(Iterations) {}
            Mesh = New Double(Iterations, 3) {}
            Covariance = New Double(Iterations, 3) {}
            ' SortOrder counts the subgroups in a segment that have more than one value, and Ranks
            ' counts every kept subgroup in the segment.
            SortOrder = New Integer(Iterations) {}
            Ranks = New Integer(Iterations) {}

            ' SubgroupValues is scratch space reused for every subgroup and indexed by variable
            ' position. Positions flagged missing keep stale values, but the loops read only
            ' positions that are present.
            SubgroupValues = New Double(_chartParams.NumVars) {}

            _chartParams.mincount = New Integer(Iterations) {}
            _chartParams.XCenter = New Double(Iterations) {}
            _chartParams.XSigma = New Double(Iterations) {}
            _chartParams.arbar = New Double(Iterations) {}
            _chartParams.axbar = New Double(Iterations) {}
            _chartParams.brbar = New Double(Iterations) {}
            _chartParams.bxbar = New Double(Iterations) {}
            _chartParams.rcenter = New Double(Iterations) {}
            _chartParams.rsigma = New Double(Iterations) {}
            _chartParams.Mean = New Double(Iterations) {}
            _chartParams.Sigma = New Double(Iterations) {}

            _chartParams.capcount = New Double(Iterations) {}


            _chartParams.cl3Lower = New Double(Iterations) {}
            _chartParams.cl3upper = New Double(Iterations) {}
            _chartParams.cl4lower = New Double(Iterations) {}
            _chartParams.cl4upper = New Double(Iterations) {}
            _chartParams.PrcntUs = New Object(Iterations) {}
            _chartParams.PrcntLs = New Object(Iterations) {}

            _chartParams.bin = New ChartDataModule.LimitsType(Iterations, 7) {}
            _chartParams.bincount = New Double(Iterations, 7) {}
            _chartParams.cpk1 = New Object(Iterations) {}
            _chartParams.cpk2 = New Object(Iterations) {}
            _chartParams.cpk = New Object(Iterations) {}
            _chartParams.CpValues = New Object(Iterations) {}
            _chartParams.ztarget = New Object(Iterations) {}
            _chartParams.zlower = New Object(Iterations) {}
            _chartParams.zupper = New Object(Iterations) {}
            _chartParams.cpLower = New Object(Iterations) {}
            _chartParams.cpUpper = New Object(Iterations) {}
            _chartParams.cpkLower = New Object(Iterations) {}
            _chartParams.cpkUpper = New Object(Iterations) {}

            _chartParams.Freq = New Integer(Iterations, 10) {}
            _chartParams.xbarLow = New Double(Iterations) {}
            _chartParams.xbarUp = New Double(Iterations) {}
            _chartParams.sbarLow = New Double(Iterations) {}
            _chartParams.sbarUp = New Double(Iterations) {}
            _chartParams.rbarLow = New Double(Iterations) {}
            _chartParams.rbarUp = New Double(Iterations) {}

            ' Count is the number of kept subgroups per segment and is the divisor for R-bar and
            ' S-bar. Counts is the largest subgroup size seen in each segment.
            _chartParams.Count = New Integer(Iterations) {}
            Counts = New Integer(Iterations) {}

            RowOrder = New Integer(Iterations) {}
            ColumnOrder = New Integer(Iterations) {}
            ' PageCount fixes Gradient at 1001 entries, indices 0 to 1000.
            PageCount = 1000
            HoverIndex = 0
            Gradient = New Double(PageCount) {}
            ' Each running minimum starts at +1.7E+308 and each maximum at -1.7E+308, so the first
            ' value passed to TrackMinMax replaces both.
            RangePlotMin = 1.7E+308

            RangePlotMax = -1.7E+308
            MeanPlotMin = RangePlotMin
            MeanPlotMax = RangePlotMax
            SdMin = 1.7E+308
            SdMax = -1.7E+308
            ' mincount starts at NumVars for every segment, so it can only shrink to the smallest
            ' subgroup size found in that segment.
            For _currentIndex = 1 To Iterations
                _chartParams.mincount(_currentIndex) = _chartParams.NumVars
            Next
            'Clear max count parameters
            _chartParams.MaxCount = 0
            ' ValueMax and ValueMin track the largest and smallest single value over all subgroups.
            ValueMax = -1.7E+308
            ValueMin = 1.7E+308
            ' The progress note is written once before the read pass. Further notes follow every
            ' 1000 rows.
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(34))

            If _chartParams.InputType = 0 Then
                ' In formula input, records are sized by Subgroups because there is at most one
                ' record per subgroup. Unused slots are trimmed once obscount is known.
                Attributes = New Object(_chartParams.SubgroupSize) {}
                _chartParams.obscount = 0

                _xbarRecords = New ChartDataModule.Xbartype(Subgroups) {}

                SeriesNames = New String(Subgroups) {}
                LegendNames = New String(Subgroups) {}
                For subgroupRow = 1 To Subgroups

                    ' VisibilityFlags is recreated for every subgroup. A True entry marks a
                    ' position that the loops below skip, since they read only positions flagged
                    ' False.
                    VisibilityFlags = New Boolean(_chartParams.SubgroupSize) {}

                    ' Every 1000th subgroup yields through AppHelpers.Tick and appends the row
                    ' number to the notes, so long runs show progress.
                    If subgroupRow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(971975) & subgroupRow)
                    End If
                    ' CollectMissingFlags fills the flags and the values in Attributes for this
                    ' grid row, and puts the number of missing positions in CopyCount.
                    ExportHelpers.CollectMissingFlags(subgroupRow, _chartParams.SubgroupSize, Grid, VisibilityFlags, Attributes, CopyCount)
                    'If there is a label variable, discard data in missing rows if they are missing
                    If CopyCount <> 0 Then
                        If _chartParams.LabelVar > 0 Then
                            If valueRecords(MaxCount).IsMissing Then CopyCount = CopyCount - 1
                        End If
                    End If

                    ' A subgroup is kept only when fewer than SubgroupSize positions are missing.
                    ' obscount numbers kept subgroups from 1, so once any row is skipped, the
                    ' record index no longer equals the row number.
                    If CopyCount < _chartParams.SubgroupSize Then
                        'if there is data present
                        _chartParams.obscount = _chartParams.obscount + 1
                        _pointIndex = _chartParams.obscount
                        _xbarRecords(_chartParams.obscount).Row = subgroupRow
                        _xbarRecords(_chartParams.obscount).Segment = -1
                        ' Each segment whose first row is at or before this row is checked, and
                        ' the last match wins. The row gets that segment's number when it lies
                        ' inside it, or the negated number when it lies past its end, and -1 stays
                        ' when no segment has started. For segments 1–10 and 21–30, row 5 gives 1,
                        ' row 15 gives -1 and row 35 gives -2.
                        For ItemIndex = 1 To _chartParams.CalcRows.NumSegments
                            If _chartParams.CalcRows.rFirst(ItemIndex) <= subgroupRow Then
                                If subgroupRow <= _chartParams.CalcRows.RLast(ItemIndex) Then
                                    _xbarRecords(_chartParams.obscount).Segment = ItemIndex
                                Else
                                    _xbarRecords(_chartParams.obscount).Segment = 0 - ItemIndex
                                End If
                            End If
                        Next
                        _currentIndex = _xbarRecords(_chartParams.obscount).Segment
                        _xbarRecords(_chartParams.obscount).Missing = CopyCount

                        ' SeriesNames takes the grid column just after the subgroup values when a
                        ' label variable exists and the cell is not blank; otherwise it takes the
                        ' row number as text. LegendNames uses the next column, or stays blank.
                        If _chartParams.LabelVar > 0 Then
                            Title = CStr(Grid(subgroupRow, _chartParams.SubgroupSize + 1))
                            'Leave label as is if it exists, else create a label
                            If Title > "" Then
                                SeriesNames(_chartParams.obscount) = Title
                            Else
                                SeriesNames(_chartParams.obscount) = Format(subgroupRow, "")
                            End If
                        Else
                            SeriesNames(_chartParams.obscount) = Format(subgroupRow, "")
                        End If

                        If _chartParams.PointLabelVar > 0 Then
                            Title = CStr(Grid(subgroupRow, _chartParams.SubgroupSize + 2))
                            'Leave label as is if it exists, else create a label
                            If Title > "" Then
                                LegendNames(_chartParams.obscount) = Title
                            Else
                                LegendNames(_chartParams.obscount) = ""
                            End If
                        Else
                            LegendNames(_chartParams.obscount) = ""
                        End If

                        ' The count, sum and extremes are reset for each subgroup before its
                        ' values are read.
                        SeriesIndex = 0
                        SubgroupMean = 0.0
                        SubgroupMin = 1.7E+308
                        SubgroupMax = -1.7E+308
                        With _xbarRecords(_pointIndex)

                            ' RawData is grown to NumVars so every position fits, then cut back to
                            ' SeriesIndex. It ends holding only the present values, at 1 to
                            ' SeriesIndex.
                            ReDim Preserve .RawData(_chartParams.NumVars)

                            For ItemIndex = 1 To _chartParams.NumVars
                                If VisibilityFlags(ItemIndex) = False Then
                                    CellValue = CDbl(Attributes(ItemIndex))
                                    SubgroupValues(ItemIndex) = CellValue
                                    'min/max of variable
                                    MathHelper.TrackMinMax(CellValue, ValueMin, ValueMax)
                                    'min/max of subgroup values
                                    MathHelper.TrackMinMax(CellValue, SubgroupMin, SubgroupMax)
                                    SubgroupMean = SubgroupMean + SubgroupValues(ItemIndex)
                                    SeriesIndex = SeriesIndex + 1
                                    .RawData(SeriesIndex) = CellValue
                                End If
                            Next

                            .NumRawData = SeriesIndex
                            ReDim Preserve .RawData(SeriesIndex)

                            ' The range is the largest minus the smallest present value, so a
                            ' subgroup with a single value has a range of 0.
                            .Range = SubgroupMax - SubgroupMin

                            ' Only subgroups inside a segment (positive index) add to its counts,
                            ' value totals and range sum. Rows past a segment's end, or before
                            ' every segment, still get their own statistics but do not affect any
                            ' segment's estimates.
                            If _currentIndex > 0 Then
                                _chartParams.Count(_currentIndex) += 1
                                Clusters(_currentIndex) += SeriesIndex
                                ' SubgroupMean still holds the subgroup sum here, not yet divided
                                ' into the mean, so Mesh over Clusters later gives the mean of all
                                ' individual values weighted by subgroup size; moving this below
                                ' the division would average subgroup means instead.
                                Mesh(_currentIndex, 1) += SubgroupMean
                                RowWeights(_currentIndex) += .Range
                            End If
                            ' Count records how many values were present, so each record can be
                            ' divided and weighted by its own size.
                            .Count = SeriesIndex
                            SubgroupMean = SubgroupMean / SeriesIndex
                            .xbar = SubgroupMean

                            ' With ShowMA, ShowEwmaXbar or ShowEwmaR set to 1, the smoothed values
                            ' and their limits start at the -1.7E+308 sentinel. This method uses
                            ' the same sentinel for "no value" in the moving-range pass further
                            ' down.
                            If _chartParams.ShowMA = 1 Then
                                .Ewmaxbar = -1.7E+308
                                .ExLimits.Upper = -1.7E+308
                                .ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaXbar = 1 Then
                                .Ewmaxbar = -1.7E+308
                                .ExLimits.Upper = -1.7E+308
                                .ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaR = 1 Then
                                .EwmaRbar = -1.7E+308
                                .ErLimits.Upper = -1.7E+308
                                .ErLimits.Lower = -1.7E+308
                            End If

                            ' The plot extremes for ranges and means cover every kept subgroup,
                            ' whether or not it lies inside a segment.
                            MathHelper.TrackMinMax(.Range, RangePlotMin, RangePlotMax)
                            MathHelper.TrackMinMax(.xbar, MeanPlotMin, MeanPlotMax)

                            If (SeriesIndex > 0) And (_currentIndex > 0) Then
                                If SeriesIndex < _chartParams.mincount(_currentIndex) Then
                                    _chartParams.mincount(_currentIndex) = SeriesIndex
                                End If
                            End If

                            ' MaxCount is the largest subgroup size over all kept subgroups.
                            ' Further down it chooses between subgroup charts (above 1) and
                            ' individuals charts (exactly 1), and it stays 0 when nothing was
                            ' kept, which triggers the no-rows exit.
                            If SeriesIndex > _chartParams.MaxCount Then
                                _chartParams.MaxCount = SeriesIndex
                            End If
                            ' Counts keeps the largest subgroup size per segment, and Ranks counts
                            ' the segment's subgroups again independently of Count.
                            If _currentIndex > 0 Then
                                If SeriesIndex > Counts(_currentIndex) Then
                                    Counts(_currentIndex) = SeriesIndex
                                End If
                                Ranks(_currentIndex) = Ranks(_currentIndex) + 1
                            End If
                            ' A standard deviation needs at least two values. Single-value
                            ' subgroups go to the individuals sums in the Else branch instead.
                            If SeriesIndex > 1 Then
                                If _currentIndex > 0 Then
                                    SortOrder(_currentIndex) = SortOrder(_currentIndex) + 1
                                End If

                                ' RowCount is 0 only for the first present value, so SsTotalCount
                                ' and Quartiles grow once for each later value and end at n − 1. A
                                ' subgroup of 5 values adds 4.
                                RowCount = 0
                                .StandardDeviation = 0.0
                                For ItemIndex = 1 To _chartParams.NumVars
                                    If VisibilityFlags(ItemIndex) = False Then
                                        SquaredDeviation = SubgroupValues(ItemIndex) - SubgroupMean
                                        SquaredDeviation = SquaredDeviation * SquaredDeviation
                                        ' SSTotal starts from the fresh record's zero and ends as
                                        ' this subgroup's sum of squares. Histogram pools the same
                                        ' sums across the segment.
                                        .SSTotal += SquaredDeviation
                                        If _currentIndex > 0 Then
                                            Histogram(_currentIndex) += SquaredDeviation
                                        End If

                                        .StandardDeviation += SquaredDeviation
                                        If RowCount = 1 Then
                                            .SsTotalCount += 1
                                            If _currentIndex > 0 Then
                                                Quartiles(_currentIndex) += 1
                                            End If
                                        End If
                                        RowCount = 1
                                    End If
                                Next

                                ' When every value equals the mean, the sum stays 0 and the S.D.
                                ' is left at 0. Such a subgroup adds nothing to Percentiles,
                                ' Envelope or TickPositions, although Histogram and Quartiles have
                                ' already counted it.
                                If .StandardDeviation > 0 Then
                                    ' This is the sample S.D. with n − 1. Values 2, 4 and 6 give
                                    ' squared deviations 4, 0 and 4, a sum of 8, and sqrt(8 / 2) =
                                    ' 2. Percentiles gets the sum of squares back (2² × 2 = 8) and
                                    ' Envelope gets the 2 degrees of freedom.
                                    .StandardDeviation = Math.Sqrt(.StandardDeviation / (SeriesIndex - 1))
                                    If _currentIndex > 0 Then
                                        Percentiles(_currentIndex) += .StandardDeviation * .StandardDeviation * (SeriesIndex - 1)
                                        Envelope(_currentIndex) += (SeriesIndex - 1)
                                        ' TickPositions sums the subgroup S.D.s; dividing by Count
                                        ' later gives S-bar.
                                        TickPositions(_currentIndex) += .StandardDeviation
                                    End If

                                    'min/max of subgroup S.D.
                                    MathHelper.TrackMinMax(.StandardDeviation, SdMin, SdMax)
                                End If
                            Else
                                ' A subgroup with only one present value feeds the individuals
                                ' sums only when that value is in the first position.
                                If VisibilityFlags(1) = False Then
                                    If _currentIndex > 0 Then
                                        XData(_currentIndex) += 1

                                        ErrorData(_currentIndex) += SubgroupValues(1)

                                        YData(_currentIndex) += SubgroupValues(1) * SubgroupValues(1)
                                    End If

                                End If
                            End If

                        End With

                    End If
                Next
            Else
                ' In data-row input, records and label arrays are sized to Last, because the kept
                ' rows are numbered no higher than Last.
                Attributes = New Object(PageNumber) {}
                _chartParams.obscount = 0
                _xbarRecords = New ChartDataModule.Xbartype(_chartParams.Last) {}

                SeriesNames = New String(_chartParams.Last) {}
                LegendNames = New String(_chartParams.Last) {}
                ' DegreesOfFreedom holds the current row number in this loop, and again in the
                ' Spacer block below.
                For DegreesOfFreedom = _chartParams.First To _chartParams.Last
                    If DegreesOfFreedom Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & DegreesOfFreedom)
                    End If
                    ' A row is read only when ConditionChecker.TryAdvance accepts it and
                    ' ControlChartHelpers.RowInUse reports it as in use.
                    If ConditionChecker.TryAdvance(DegreesOfFreedom) Then
                        IsVisible = ControlChartHelpers.RowInUse(DegreesOfFreedom, _chartParams)
                        If IsVisible Then
                            ' ApplyRowValues loads the row into Attributes and fills valueRecords
                            ' with each variable's position and missing flag, and puts the missing
                            ' count in CopyCount.
                            ExportHelpers.ApplyRowValues(DegreesOfFreedom, MaxCount, valueRecords, Attributes, CopyCount)
                            'If there is a label variable, discard data in missing rows if they are missing
                            If CopyCount <> 0 Then
                                If _chartParams.LabelVar > 0 Then
                                    If valueRecords([Step]).IsMissing Then CopyCount = CopyCount - 1
                                End If
                                If _chartParams.PointLabelVar > 0 Then
                                    If valueRecords(Lag).IsMissing Then CopyCount = CopyCount - 1
                                End If
                            End If

                            ' Here the kept test compares against NumVars, the number of data
                            ' variables read per row.
                            If CopyCount < _chartParams.NumVars Then
                                _chartParams.obscount = _chartParams.obscount + 1
                                _pointIndex = _chartParams.obscount
                                _xbarRecords(_chartParams.obscount).Row = DegreesOfFreedom
                                _xbarRecords(_chartParams.obscount).Segment = -1
                                For ItemIndex = 1 To _chartParams.CalcRows.NumSegments
                                    If _chartParams.CalcRows.rFirst(ItemIndex) <= DegreesOfFreedom Then
                                        If DegreesOfFreedom <= _chartParams.CalcRows.RLast(ItemIndex) Then
                                            _xbarRecords(_chartParams.obscount).Segment = ItemIndex
                                        Else
                                            _xbarRecords(_chartParams.obscount).Segment = 0 - ItemIndex
                                        End If
                                    End If
                                Next
                                _currentIndex = _xbarRecords(_chartParams.obscount).Segment
                                _xbarRecords(_chartParams.obscount).Missing = CopyCount

                                ' Labels come from the row's own label variables and fall back to
                                ' the row number, or to blank for LegendNames.
                                If _chartParams.LabelVar > 0 Then
                                    'Leave label to be variable label
                                    Title = CStr(Attributes(_chartParams.LabelVar))
                                    If Title > "" Then
                                        SeriesNames(_chartParams.obscount) = Title
                                    Else
                                        SeriesNames(_chartParams.obscount) = Format(DegreesOfFreedom, "")
                                    End If
                                Else
                                    SeriesNames(_chartParams.obscount) = Format(DegreesOfFreedom, "")
                                End If
                                If _chartParams.PointLabelVar > 0 Then
                                    Title = CStr(Attributes(_chartParams.PointLabelVar))
                                    If Title > "" Then
                                        LegendNames(_chartParams.obscount) = Title
                                    Else
                                        LegendNames(_chartParams.obscount) = ""
                                    End If
                                Else
                                    LegendNames(_chartParams.obscount) = ""
                                End If

                                SeriesIndex = 0
                                SubgroupMean = 0.0
                                SubgroupMin = 1.7E+308
                                SubgroupMax = -1.7E+308
                                With _xbarRecords(_pointIndex)

                                    ReDim Preserve .RawData(_chartParams.NumVars)

                                    ' Each value is fetched from Attributes at the variable number
                                    ' stored in valueRecords, not at the loop position.
                                    For ItemIndex = 1 To _chartParams.NumVars
                                        If valueRecords(ItemIndex).IsMissing = False Then
                                            CellValue = CDbl(Attributes(valueRecords(ItemIndex).VarNo))
                                            SubgroupValues(ItemIndex) = CellValue
                                            'min/max of variable
                                            MathHelper.TrackMinMax(CellValue, ValueMin, ValueMax)
                                            'min/max of subgroup values
                                            MathHelper.TrackMinMax(CellValue, SubgroupMin, SubgroupMax)
                                            SubgroupMean = SubgroupMean + SubgroupValues(ItemIndex)
                                            SeriesIndex = SeriesIndex + 1
                                            .RawData(SeriesIndex) = CellValue
                                        End If
                                    Next

                                    .NumRawData = SeriesIndex
                                    ReDim Preserve .RawData(SeriesIndex)

                                    .Range = SubgroupMax - SubgroupMin

                                    If _currentIndex > 0 Then
                                        _chartParams.Count(_currentIndex) += 1
                                        Clusters(_currentIndex) += SeriesIndex
                                        Mesh(_currentIndex, 1) += SubgroupMean
                                        RowWeights(_currentIndex) += .Range
                                    End If
                                    .Count = SeriesIndex
                                    SubgroupMean = SubgroupMean / SeriesIndex
                                    .xbar = SubgroupMean

                                    If _chartParams.ShowMA = 1 Then
                                        .Ewmaxbar = -1.7E+308
                                        .ExLimits.Upper = -1.7E+308
                                        .ExLimits.Lower = -1.7E+308
                                    End If
                                    If _chartParams.ShowEwmaXbar = 1 Then
                                        .Ewmaxbar = -1.7E+308
                                        .ExLimits.Upper = -1.7E+308
                                        .ExLimits.Lower = -1.7E+308
                                    End If
                                    If _chartParams.ShowEwmaR = 1 Then
                                        .EwmaRbar = -1.7E+308
                                        .ErLimits.Upper = -1.7E+308
                                        .ErLimits.Lower = -1.7E+308
                                    End If

                                    MathHelper.TrackMinMax(.Range, RangePlotMin, RangePlotMax)
                                    MathHelper.TrackMinMax(.xbar, MeanPlotMin, MeanPlotMax)

                                    If (SeriesIndex > 0) And (_currentIndex > 0) Then
                                        If SeriesIndex < _chartParams.mincount(_currentIndex) Then
                                            _chartParams.mincount(_currentIndex) = SeriesIndex
                                        End If
                                    End If

                                    If SeriesIndex > _chartParams.MaxCount Then
                                        _chartParams.MaxCount = SeriesIndex
                                    End If
                                    If _currentIndex > 0 Then
                                        If SeriesIndex > Counts(_currentIndex) Then
                                            Counts(_currentIndex) = SeriesIndex
                                        End If
                                        Ranks(_currentIndex) = Ranks(_currentIndex) + 1
                                    End If
                                    If SeriesIndex > 1 Then
                                        If _currentIndex > 0 Then
                                            SortOrder(_currentIndex) = SortOrder(_currentIndex) + 1
                                        End If

                                        RowCount = 0
                                        .StandardDeviation = 0.0
                                        For ItemIndex = 1 To _chartParams.NumVars
                                            If valueRecords(ItemIndex).IsMissing = False Then
                                                SquaredDeviation = SubgroupValues(ItemIndex) - SubgroupMean
                                                SquaredDeviation = SquaredDeviation * SquaredDeviation
                                                .SSTotal += SquaredDeviation
                                                If _currentIndex > 0 Then
                                                    Histogram(_currentIndex) += SquaredDeviation
                                                End If
                                                .StandardDeviation += SquaredDeviation
                                                If RowCount = 1 Then
                                                    .SsTotalCount += 1
                                                    If _currentIndex > 0 Then
                                                        Quartiles(_currentIndex) += 1
                                                    End If
                                                End If
                                                RowCount = 1
                                            End If
                                        Next

                                        If .StandardDeviation > 0 Then

                                            .StandardDeviation = Math.Sqrt(.StandardDeviation / (SeriesIndex - 1))
                                            If _currentIndex > 0 Then
                                                Percentiles(_currentIndex) += .StandardDeviation * .StandardDeviation * (SeriesIndex - 1)
                                                Envelope(_currentIndex) += (SeriesIndex - 1)
                                                TickPositions(_currentIndex) += .StandardDeviation
                                            End If

                                            'min/max of subgroup S.D.
                                            MathHelper.TrackMinMax(.StandardDeviation, SdMin, SdMax)
                                        End If
                                    Else
                                        If valueRecords(1).IsMissing = False Then
                                            If _currentIndex > 0 Then
                                                XData(_currentIndex) += 1

                                                ErrorData(_currentIndex) += SubgroupValues(1)

                                                YData(_currentIndex) += SubgroupValues(1) * SubgroupValues(1)
                                            End If

                                        End If
                                    End If


                                End With

                            End If
                        End If
                    End If
                Next
                ' For individuals data with Method 1 or 3, the first variable of the row just
                ' before First is read into XbarBeforeFirst. This lets the first charted point get
                ' a moving range. A missing value there leaves the sentinel, and when First is 1
                ' nothing is read.
                If _chartParams.MaxCount = 1 AndAlso (_chartParams.CalcRows.Method = 1 Or _chartParams.CalcRows.Method = 3) Then
                    If _chartParams.First > 1 Then
                        Metadata = New Object(1) {}
                        ExportHelpers.ApplyRowValues(_chartParams.First - 1, MaxCount, valueRecords, Metadata, CopyCount)
                        If valueRecords(1).IsMissing = False Then
                            XbarBeforeFirst = CDbl(Metadata(valueRecords(1).VarNo))
                        Else
                            XbarBeforeFirst = -1.7E+308
                        End If
                    End If
                End If
            End If

            ' With Spacer set, SubgroupIds ends as the highest row and SampleSizes as the lowest
            ' row of each segment, starting from 0 and from Last. Abs folds rows past a segment's
            ' end into that segment, and rows before every segment (-1) into segment 1.
            If Spacer <> 0 Then
                SampleSizes = New Integer(Iterations) {}
                For _currentIndex = 1 To Iterations
                    SampleSizes(_currentIndex) = _chartParams.Last
                Next
                SubgroupIds = New Integer(Iterations) {}
                For _pointIndex = 1 To _chartParams.obscount
                    _currentIndex = Math.Abs(_xbarRecords(_pointIndex).Segment)
                    If _currentIndex > 0 Then
                        DegreesOfFreedom = _xbarRecords(_pointIndex).Row
                        If DegreesOfFreedom > SubgroupIds(_currentIndex) Then SubgroupIds(_currentIndex) = DegreesOfFreedom
                        If DegreesOfFreedom < SampleSizes(_currentIndex) Then SampleSizes(_currentIndex) = DegreesOfFreedom
                    End If
                Next
            End If
            AppHelpers.Tick()

            ' When no subgroup was kept, FileName gets the no-rows message and nothing is charted.
            If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
                FileName = AxisLabels(117) 'no rows to be charted
                Exit Sub
            End If

            ' The records array is cut to the kept subgroups, so later loops can run from 1 to
            ' obscount.
            ReDim Preserve _xbarRecords(_chartParams.obscount)

            For _currentIndex = 1 To Iterations
                ' The constants use MaxCount, or 2 for individuals because each moving range spans
                ' two points. They do not depend on the segment, so every pass computes the same
                ' values.
                If _chartParams.MaxCount > 1 Then
                    Precision = MathHelper2.D2Factor(_chartParams.MaxCount, Values)
                    Gamma = MathHelper2.D3Factor(_chartParams.MaxCount, Samples)
                    StepX = MathHelper2.C4Factor(_chartParams.MaxCount)
                    _chartParams.FirstMeanConstant = MathHelper2.MeanFactor(_chartParams.MaxCount, StepX)
                Else
                    Precision = MathHelper2.D2Factor(2, Values)
                    Gamma = MathHelper2.D3Factor(2, Samples)
                    StepX = MathHelper2.C4Factor(2)
                    _chartParams.FirstMeanConstant = MathHelper2.MeanFactor(2, StepX)
                End If
                ' Residual is the pooled sum of squares over the pooled degrees of freedom,
                ' computed only when the segment has more than one degree of freedom. ScaleMatrix
                ' column 1 gets the pooled S.D. from subgroups with nonzero spread. Two subgroups
                ' of 5 with sums of squares 8 and 12 give sqrt(20 / 8) ≈ 1.58.
                If Quartiles(_currentIndex) > 1 Then
                    Residual(_currentIndex) = Histogram(_currentIndex) / Quartiles(_currentIndex)
                    If IterationCount = 1 AndAlso Envelope(_currentIndex) > 0 Then
                        ScaleMatrix(_currentIndex, 1) = Math.Sqrt(Percentiles(_currentIndex) / Envelope(_currentIndex))
                    End If
                Else
                    Residual(_currentIndex) = 0.0
                    ScaleMatrix(_currentIndex, 1) = 0.0
                End If

                ' With only single-value subgroups, there is no subgroup range to chart. Each
                ' record's Range is rebuilt as a moving range, and RangeChart is set to 0.
                If _chartParams.MaxCount = 1 Then
                    _chartParams.RangeChart = 0
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(133))
                    MovingRangeCount = 0
                    MovingRangeSum = 0.0
                    ' The seed from the row before First is used only for Methods 1 and 3, and it
                    ' is applied again at the start of each segment's pass.
                    If _chartParams.CalcRows.Method = 1 Or _chartParams.CalcRows.Method = 3 Then
                        If _chartParams.First > 1 Then
                            PreviousXbar = XbarBeforeFirst
                        Else
                            PreviousXbar = -1.7E+308
                        End If
                    Else
                        PreviousXbar = -1.7E+308
                    End If
                    ' Only records whose Segment equals this segment exactly are chained, so rows
                    ' past a segment are skipped. Each Range becomes the absolute change from the
                    ' previous available mean, and a point with no predecessor gets the sentinel.
                    ' Means 5, 7 and 4 give ranges of sentinel, 2 and 3, with an average of 2.5.
                    For _pointIndex = 1 To _chartParams.obscount
                        If _pointIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                        End If

                        If _xbarRecords(_pointIndex).Segment = _currentIndex Then
                            CurrentXbar = _xbarRecords(_pointIndex).xbar
                            If (PreviousXbar <> -1.7E+308) And (CurrentXbar <> -1.7E+308) Then
                                MovingRangeCount = MovingRangeCount + 1
                                _xbarRecords(_pointIndex).Range = Math.Abs(PreviousXbar - CurrentXbar)
                                MathHelper.TrackMinMax(_xbarRecords(_pointIndex).Range, RangePlotMin, RangePlotMax)
                                MovingRangeSum = MovingRangeSum + _xbarRecords(_pointIndex).Range
                            Else
                                _xbarRecords(_pointIndex).Range = -1.7E+308
                            End If
                            ' PreviousXbar moves only past points that have a value, so a sentinel
                            ' mean does not break the chain.
                            If CurrentXbar <> -1.7E+308 Then PreviousXbar = CurrentXbar
                        End If
                    Next

                    AppHelpers.Tick()

                    ' The average moving range replaces the sum of subgroup ranges, which is 0 for
                    ' single-value subgroups.
                    If MovingRangeCount > 0 Then
                        RowWeights(_currentIndex) = MovingRangeSum / MovingRangeCount
                    Else
                        RowWeights(_currentIndex) = 0.0
                    End If

                End If

                ' The grand mean divides the summed values by the value count. Subgroups with sums
                ' of 10 (2 values) and 30 (4 values) give 40 / 6 ≈ 6.67, not the 6.25 average of
                ' their means.
                If Clusters(_currentIndex) > 0 Then

                    Lattice(_currentIndex, 1) = Mesh(_currentIndex, 1) / Clusters(_currentIndex)

                    Lattice(_currentIndex, 2) = Lattice(_currentIndex, 1)

                    Lattice(_currentIndex, 3) = Lattice(_currentIndex, 1)

                End If

                If _chartParams.Count(_currentIndex) > 0 Then

                    ' R-bar and S-bar both divide by the number of kept subgroups in the segment.
                    ' That divisor includes subgroups whose S.D. added nothing to TickPositions.
                    If _chartParams.MaxCount > 1 Then
                        CovarianceMatrix(_currentIndex, 2) = RowWeights(_currentIndex) / _chartParams.Count(_currentIndex)

                        CovarianceMatrix(_currentIndex, 3) = CovarianceMatrix(_currentIndex, 2)

                        CovarianceMatrix(_currentIndex, 1) = CovarianceMatrix(_currentIndex, 2)

                        Distances(_currentIndex, 3) = TickPositions(_currentIndex) / _chartParams.Count(_currentIndex)

                        Distances(_currentIndex, 2) = Distances(_currentIndex, 3)

                        Distances(_currentIndex, 1) = ScaleMatrix(_currentIndex, 1)
                    Else

                        ' For individuals, every range column holds the average moving range and
                        ' the S-bar columns are 0.
                        CovarianceMatrix(_currentIndex, 2) = RowWeights(_currentIndex)

                        CovarianceMatrix(_currentIndex, 3) = RowWeights(_currentIndex)

                        CovarianceMatrix(_currentIndex, 1) = RowWeights(_currentIndex)

                        Distances(_currentIndex, 3) = 0.0

                        Distances(_currentIndex, 2) = 0.0

                        ' This is the individuals S.D. from the sums: values 2, 4 and 6 give a sum
                        ' of 12, a sum of squares of 56 and a mean of 4, so (56 − 4 × 4 × 3) / 2 =
                        ' 4 and S = 2. A negative variance from rounding is clamped to 0 before
                        ' the square root, and S is then divided by C4 for n.
                        If XData(_currentIndex) > 1.0 Then
                            ErrorData(_currentIndex) = ErrorData(_currentIndex) / XData(_currentIndex)
                            Distances(_currentIndex, 1) = (YData(_currentIndex) - ErrorData(_currentIndex) * ErrorData(_currentIndex) * XData(_currentIndex)) / (XData(_currentIndex) - 1.0)
                            If Distances(_currentIndex, 1) < 0.0 Then Distances(_currentIndex, 1) = 0.0
                            Distances(_currentIndex, 1) = Math.Sqrt(Distances(_currentIndex, 1))

                            MinY = MathHelper2.C4Factor(XData(_currentIndex))
                            ScaleMatrix(_currentIndex, 1) = Distances(_currentIndex, 1) / MinY
                        End If
                    End If
                End If

                ' SigmaColumn selects which sigma column every segment takes after this loop: 0 the
                ' known sigma, 1 the pooled or individuals S.D., 2 R-bar over the D2 factor, 3
                ' S-bar over the C4 factor.
                Select Case Segment
                    Case 0
                        ' Case 0 follows RangeChart, which the individuals branch above sets to 0.
                        ' Individuals charts therefore take column 2, the average moving range
                        ' over the D2 factor for n = 2.
                        If _chartParams.RangeChart = 0 Then
                            SigmaColumn = 2
                        Else
                            SigmaColumn = 3
                        End If
                    Case 1
                        SigmaColumn = 1
                    Case 2, 3
                        SigmaColumn = 0
                End Select
                ' The constants from this pass are stored for later use. They are the same for
                ' every segment.
                C4Constant = StepX
                _chartParams.ThirdMeanConstant = Gamma
                D2Constant = Precision

                ' The known sigma is set only on the first iteration count. It comes from
                ' FixedSigma, from FittedValues by segment up to Bins, from FittedValues at Seed
                ' beyond that, or is 0 when PanelHeight is 0.
                If IterationCount = 1 Then
                    If PanelHeight = 0 Then
                        ScaleMatrix(_currentIndex, 0) = 0.0
                    ElseIf _chartParams.StageType = 0 Then
                        ScaleMatrix(_currentIndex, 0) = _chartParams.FixedSigma
                    ElseIf _currentIndex <= Bins Then
                        ScaleMatrix(_currentIndex, 0) = FittedValues(_currentIndex)
                    Else
                        ScaleMatrix(_currentIndex, 0) = FittedValues(Seed)
                    End If
                End If

                ' Column 0 turns the known sigma into the expected range (sigma × D2) and, unless
                ' TickCount is 1, the expected S.D. (sigma × C4). It then sits alongside the
                ' data-based R-bar and S-bar columns.
                CovarianceMatrix(_currentIndex, 0) = ScaleMatrix(_currentIndex, 0) * D2Constant
                If TickCount = 1 Then
                    Distances(_currentIndex, 0) = ScaleMatrix(_currentIndex, 0)
                Else
                    Distances(_currentIndex, 0) = ScaleMatrix(_currentIndex, 0) * C4Constant
                End If

                'Known mean
                If IterationCount = 1 Then
                    ' The known mean comes from fixedxbar, from Residuals by segment up to Seed,
                    ' from Residuals at Seed beyond that, or is 0 when no mean is fixed.
                    If _chartParams.FixedMeanInt = 0 Then
                        'If no mean is fit.
                        Lattice(_currentIndex, 0) = 0.0
                    ElseIf _chartParams.StageType = 0 Then
                        Lattice(_currentIndex, 0) = _chartParams.fixedxbar
                    ElseIf _currentIndex <= Seed Then
                        Lattice(_currentIndex, 0) = Residuals(_currentIndex)
                    Else
                        Lattice(_currentIndex, 0) = Residuals(Seed)
                    End If
                End If

                '-----------------------
                AppHelpers.Tick()

                ' Columns 0 to 3 of the four working arrays are copied into OffsetMatrix, Matrix,
                ' Transform and Mesh. Mesh column 1 held the sum of values until now; from here it
                ' holds the grand mean.
                OffsetMatrix(_currentIndex, 0) = ScaleMatrix(_currentIndex, 0)
                Matrix(_currentIndex, 0) = CovarianceMatrix(_currentIndex, 0)
                Transform(_currentIndex, 0) = Distances(_currentIndex, 0)
                Mesh(_currentIndex, 0) = Lattice(_currentIndex, 0)
                ' ScaleMatrix columns 2 and 3 turn R-bar and S-bar into sigma estimates. For
                ' individuals, column 1 keeps the S over C4 value set earlier in this pass,
                ' because the pooled S.D. is copied into it only when MaxCount is above 1.
                ScaleMatrix(_currentIndex, 2) = CovarianceMatrix(_currentIndex, 2) / D2Constant
                ScaleMatrix(_currentIndex, 3) = Distances(_currentIndex, 3) / C4Constant
                If _chartParams.MaxCount > 1 Then ScaleMatrix(_currentIndex, 1) = Distances(_currentIndex, 1)
                For ItemIndex = 1 To 3

                    OffsetMatrix(_currentIndex, ItemIndex) = ScaleMatrix(_currentIndex, ItemIndex)
                    Transform(_currentIndex, ItemIndex) = Distances(_currentIndex, ItemIndex)
                    Mesh(_currentIndex, ItemIndex) = Lattice(_currentIndex, ItemIndex)
                    Matrix(_currentIndex, ItemIndex) = CovarianceMatrix(_currentIndex, ItemIndex)

                Next

            Next
            '-----------------------
            If IterationCount = 1 Then
                ' This runs after every segment's columns are filled. It reads from OffsetMatrix,
                ' the copy, so overwriting ScaleMatrix column 0 cannot change the column being
                ' read.
                For _currentIndex = 1 To Iterations

                    ' Each segment's sigma comes from the column chosen by SigmaColumn; its centre is
                    ' the grand mean unless a known mean is in use.
                    ScaleMatrix(_currentIndex, 0) = OffsetMatrix(_currentIndex, SigmaColumn)

                    If _chartParams.FixedMeanInt = 0 Then
                        Lattice(_currentIndex, 0) = Mesh(_currentIndex, 1)
                    Else
                        Lattice(_currentIndex, 0) = Mesh(_currentIndex, 0)
                    End If
                Next
            End If
            ' On the second iteration count, Label lists the last point before each change of
            ' Segment. Segments 1, 1, 1, 2, 2 add one entry with boundary 3, and a negative
            ' segment value also counts as a change.
            If IterationCount = 2 Then
                If Iterations > 1 Then
                    lastSegment = 1
                    For obsIndex = 1 To _chartParams.obscount
                        If _xbarRecords(obsIndex).Segment <> lastSegment Then
                            boundary = obsIndex - 1
                            Label = Label & StringTable2.GetText(50052) & boundary.ToString & StringTable2.GetText(820160)
                            lastSegment = _xbarRecords(obsIndex).Segment
                        End If
                    Next
                Else
                    Label = ""
                End If
            End If

            'Plot on means chart
            '-----------------------
            _chartParams.MAmin = 1.7E+308
            ' The moving-average and EWMA extremes are reset here, after the per-subgroup pass.
            _chartParams.MAmax = -1.7E+308
            _chartParams.xewmamin = 1.7E+308
            _chartParams.xewmamax = -1.7E+308
            _chartParams.REWMAmin = 1.7E+308
            _chartParams.REWMAmax = -1.7E+308

            ' ChartType is set before each chart is computed, and each Compute call is followed by
            ' CountRunExceptions while ChartType still holds that chart's value. The means chart
            ' comes first, then the range chart, and the control limits are computed last.
            RulerCount = 1
            _chartParams.ChartType = 1
            ComputeXbarChart()
            CountRunExceptions()
            '-----------------------
            _chartParams.ChartType = 0
            ComputeRangeChart()
            CountRunExceptions()
            '-----------------------
            ComputeControlLimits()
        End Sub
    End Class
End Namespace
