' Reads the rows to be charted, splits them into subgroups, and adds each subgroup's mean, range
' and standard deviation into per-segment sums. It then turns those sums into per-segment center
' and spread estimates and runs the limit and run-rule passes. BuildChartData takes its rows
' either from Grid, after CalculateSubgroupSizes and FillOutputTable have laid them out, or
' directly from the data rows between First and Last. Each kept row becomes one entry of
' _subgroups, holding its segment, raw values and statistics. The per-segment arrays collect
' running totals that become estimates in columns 1 to 3 of the segment tables. Column 0 holds a
' fixed value or, at Level 1, the estimate picked by Category.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator

    Private Sub BuildChartData()
        ' Both row sets are computed from RowStop first. First and Last then take the union of the
        ' calculation and charting spans, so rows 20-80 for calculation and 1-60 for charting give
        ' First 1 and Last 80.
        ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
        ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)
        _chartParams.First = _chartParams.CalcRows.First
        _chartParams.Last = _chartParams.CalcRows.Last
        If _chartParams.ChartRows.Last > _chartParams.Last Then _chartParams.Last = _chartParams.ChartRows.Last
        If _chartParams.ChartRows.First < _chartParams.First Then _chartParams.First = _chartParams.ChartRows.First
        ' A span with Last at or before First stops the build with a label caption and leaves
        ' every array below unallocated.
        If _chartParams.Last <= _chartParams.First Then
            Caption = _labels(116)
            Exit Sub
        End If
        ' Grid input is laid out before the arrays are sized, and its subgroup size becomes the
        ' number of value columns read per row.
        If _chartParams.InputType = 0 Then
            CalculateSubgroupSizes()
            FillOutputTable()
            _chartParams.NumVars = _chartParams.SubgroupSize
        End If
        ' Arrays are sized SegmentCount + 1 so segments index from 1. In the second dimension, column 0
        ' holds the fixed or chosen value and 1-3 the computed estimates.
        SegmentCount = _chartParams.CalcRows.NumSegments
        Zs = New Double(SegmentCount) {}
        Xs = New Double(SegmentCount) {}
        Ys = New Double(SegmentCount) {}
        Ids = New Integer(SegmentCount) {}
        Coefficients = New Double(SegmentCount) {}
        CoefficientTable = New Double(SegmentCount, 3) {}
        Covariance = New Double(SegmentCount, 3) {}
        Inverse = New Double(SegmentCount, 3) {}
        Vector = New Double(SegmentCount) {}
        SecondaryCoefficients = New Double(SegmentCount, 3) {}
        Jacobian = New Double(SegmentCount, 3) {}
        Hessian = New Double(SegmentCount, 3) {}
        SegmentSigmas = New Double(SegmentCount, 3) {}
        Volume = New Double(SegmentCount, 3) {}
        Samples = New Double(SegmentCount) {}
        Abscissa = New Double(SegmentCount) {}
        Ordinate = New Double(SegmentCount) {}
        If Level = 1 Then
            Surface = New Double(SegmentCount, 3) {}
            Transform = New Double(SegmentCount, 3) {}
        End If
        Errors = New Double(SegmentCount) {}
        Weights = New Double(SegmentCount) {}
        MeanTable = New Double(SegmentCount, 3) {}
        Reflection = New Double(SegmentCount, 3) {}
        Groups = New Integer(SegmentCount) {}
        Slots = New Integer(SegmentCount) {}
        ' Frequencies is indexed by value column, not by segment, so it holds the current row's
        ' values in their column positions.
        Frequencies = New Double(_chartParams.NumVars) {}
        _chartParams.mincount = New Integer(SegmentCount) {}
        _chartParams.XCenter = New Double(SegmentCount) {}
        _chartParams.XSigma = New Double(SegmentCount) {}
        _chartParams.arbar = New Double(SegmentCount) {}
        _chartParams.axbar = New Double(SegmentCount) {}
        _chartParams.brbar = New Double(SegmentCount) {}
        _chartParams.bxbar = New Double(SegmentCount) {}
        _chartParams.rcenter = New Double(SegmentCount) {}
        _chartParams.rsigma = New Double(SegmentCount) {}
        _chartParams.Mean = New Double(SegmentCount) {}
        _chartParams.Sigma = New Double(SegmentCount) {}
        _chartParams.capcount = New Double(SegmentCount) {}
        _chartParams.cl3Lower = New Double(SegmentCount) {}
        _chartParams.cl3upper = New Double(SegmentCount) {}
        _chartParams.cl4lower = New Double(SegmentCount) {}
        _chartParams.cl4upper = New Double(SegmentCount) {}
        _chartParams.PrcntUs = New Object(SegmentCount) {}
        _chartParams.PrcntLs = New Object(SegmentCount) {}
        _chartParams.bin = New ChartDataModule.LimitsType(SegmentCount, 7) {}
        _chartParams.bincount = New Double(SegmentCount, 7) {}
        _chartParams.cpk1 = New Object(SegmentCount) {}
        _chartParams.cpk2 = New Object(SegmentCount) {}
        _chartParams.cpk = New Object(SegmentCount) {}
        _chartParams.CpValues = New Object(SegmentCount) {}
        _chartParams.ztarget = New Object(SegmentCount) {}
        _chartParams.zlower = New Object(SegmentCount) {}
        _chartParams.zupper = New Object(SegmentCount) {}
        _chartParams.cpLower = New Object(SegmentCount) {}
        _chartParams.cpUpper = New Object(SegmentCount) {}
        _chartParams.cpkLower = New Object(SegmentCount) {}
        _chartParams.cpkUpper = New Object(SegmentCount) {}
        _chartParams.Freq = New Integer(SegmentCount, 10) {}
        _chartParams.xbarLow = New Double(SegmentCount) {}
        _chartParams.xbarUp = New Double(SegmentCount) {}
        _chartParams.sbarLow = New Double(SegmentCount) {}
        _chartParams.sbarUp = New Double(SegmentCount) {}
        _chartParams.rbarLow = New Double(SegmentCount) {}
        _chartParams.rbarUp = New Double(SegmentCount) {}
        _chartParams.Count = New Integer(SegmentCount) {}
        Tags = New Integer(SegmentCount) {}
        Permutation = New Integer(SegmentCount) {}
        Ranks = New Integer(SegmentCount) {}
        ' Residual gets Seed + 1 elements, indexes 0 to 1000.
        Seed = 1000
        Exposure = 0
        Residual = New Double(Seed) {}
        ' The plot ranges start at opposite extremes so the first value passed to
        ' MathHelper.UpdateRange sets both ends. The value -1.7E+308 also serves further down as
        ' the sentinel for values not yet computed.
        RangePlotMin = 1.7E+308
        RangePlotMax = -1.7E+308
        MeanPlotMin = RangePlotMin
        MeanPlotMax = RangePlotMax
        SdMin = 1.7E+308
        SdMax = -1.7E+308
        ' Each segment's smallest subgroup count starts at NumVars, the most values a row can
        ' supply, and can only fall. A segment with no rows keeps NumVars.
        For SegmentIndex = 1 To SegmentCount
            _chartParams.mincount(SegmentIndex) = _chartParams.NumVars
        Next
        ' MaxCount stays 0 when no row is kept, which ends the build at the later no-data check.
        _chartParams.MaxCount = 0
        ValueMax = -1.7E+308
        ValueMin = 1.7E+308
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(34))
        If _chartParams.InputType = 0 Then
            ' _subgroups, Names and Descriptions are sized for every grid row and trimmed to the
            ' kept count once reading is done. Index 0 is never filled.
            Arguments = New Object(_chartParams.SubgroupSize) {}
            _chartParams.obscount = 0
            _subgroups = New ChartDataModule.Xbartype(Sample) {}
            Names = New String(Sample) {}
            Descriptions = New String(Sample) {}
            For i As Integer = 1 To Sample
                ' Masks is reallocated for each row so no missing flag carries over from the
                ' previous row.
                Masks = New Boolean(_chartParams.SubgroupSize) {}
                ' Every thousandth row yields through AppHelpers.Tick and writes the row number to
                ' the notes box as progress.
                If i Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(874208) & i)
                End If
                ' CollectMissingFlags fills Arguments and Masks for row i and returns Sequence,
                ' which is stored as the row's Missing value. A Masks entry of False marks a value
                ' the loops below read.
                ExportHelpers.CollectMissingFlags(i, _chartParams.SubgroupSize, Grid, Masks, Arguments, Sequence)
                ' When a label column is in use and its input is flagged missing, Sequence is
                ' lowered by one so the empty label does not count toward the limit tested next.
                If Sequence <> 0 AndAlso _chartParams.LabelVar > 0 AndAlso Inputs(Maximum).IsMissing Then
                    Sequence -= 1
                End If
                ' A row is kept only while Sequence stays below the subgroup size. A row with
                ' Sequence equal to it is skipped and takes no observation number.
                If Sequence < _chartParams.SubgroupSize Then
                    _chartParams.obscount += 1
                    SubgroupIndex = _chartParams.obscount
                    _subgroups(_chartParams.obscount).Row = i
                    _subgroups(_chartParams.obscount).Segment = -1
                    ' Each row gets the last segment whose rFirst is at or before it: positive
                    ' when the row is inside that segment's RLast, negative when it lies past it,
                    ' and -1 when no segment starts at or before it. With segments 1 = rows 1-50
                    ' and 2 = rows 51-100, row 75 ends as 2 and row 120 as -2. Every segment total
                    ' below is guarded by SegmentIndex > 0, so rows with a negative segment are
                    ' charted but never enter a segment's estimates.
                    For PageNumber = 1 To _chartParams.CalcRows.NumSegments
                        If _chartParams.CalcRows.rFirst(PageNumber) <= i Then
                            If i <= _chartParams.CalcRows.RLast(PageNumber) Then
                                _subgroups(_chartParams.obscount).Segment = PageNumber
                            Else
                                _subgroups(_chartParams.obscount).Segment = -PageNumber
                            End If
                        End If
                    Next
                    SegmentIndex = _subgroups(_chartParams.obscount).Segment
                    _subgroups(_chartParams.obscount).Missing = Sequence
                    If _chartParams.LabelVar > 0 Then
                        ' The label sits in the grid column right after the values, and the point
                        ' label in the column after that. A blank label falls back to the row
                        ' number as text.
                        Title = CStr(Grid(i, _chartParams.SubgroupSize + 1))
                        If Title > "" Then
                            Names(_chartParams.obscount) = Title
                        Else
                            Names(_chartParams.obscount) = Format(i, "")
                        End If
                    Else
                        Names(_chartParams.obscount) = Format(i, "")
                    End If
                    If _chartParams.PointLabelVar > 0 Then
                        Title = CStr(Grid(i, _chartParams.SubgroupSize + 2))
                        If Title > "" Then
                            Descriptions(_chartParams.obscount) = Title
                        Else
                            Descriptions(_chartParams.obscount) = ""
                        End If
                    Else
                        Descriptions(_chartParams.obscount) = ""
                    End If
                    ' The per-row accumulators restart here. SubgroupMin and SubgroupMax start at
                    ' opposite extremes so the first present value sets both.
                    ValueCount = 0
                    SubgroupMean = 0.0R
                    SubgroupMin = 1.7E+308
                    SubgroupMax = -1.7E+308
                    ' RawData is first sized for every column, filled from index 1 with present
                    ' values only in column order, and then trimmed to ValueCount. With four
                    ' columns and the second missing, the three values land at 1 to 3.
                    ReDim Preserve _subgroups(SubgroupIndex).RawData(_chartParams.NumVars)
                    For PageNumber = 1 To _chartParams.NumVars
                        If Masks(PageNumber) = False Then
                            CellValue = CDbl(Arguments(PageNumber))
                            ' Frequencies keeps each value at its column position so the deviation
                            ' loop below can revisit it. A masked column keeps an older value, but
                            ' the same Masks test guards both loops, so that value is not read.
                            Frequencies(PageNumber) = CellValue
                            ' ValueMin and ValueMax track the overall minimum and maximum of every
                            ' value read. SubgroupMin and SubgroupMax track only this row.
                            MathHelper.UpdateRange(CellValue, ValueMin, ValueMax)
                            MathHelper.UpdateRange(CellValue, SubgroupMin, SubgroupMax)
                            SubgroupMean += Frequencies(PageNumber)
                            ValueCount += 1
                            _subgroups(SubgroupIndex).RawData(ValueCount) = CellValue
                        End If
                    Next
                    _subgroups(SubgroupIndex).NumRawData = ValueCount
                    ReDim Preserve _subgroups(SubgroupIndex).RawData(ValueCount)
                    _subgroups(SubgroupIndex).Range = SubgroupMax - SubgroupMin
                    ' These segment totals add up the subgroup count, the value count, the sum of
                    ' all values and the sum of ranges. They are later divided into the grand mean
                    ' and the average range.
                    If SegmentIndex > 0 Then
                        _chartParams.Count(SegmentIndex) += 1
                        Ids(SegmentIndex) += ValueCount
                        MeanTable(SegmentIndex, 1) += SubgroupMean
                        Coefficients(SegmentIndex) += _subgroups(SubgroupIndex).Range
                    End If
                    _subgroups(SubgroupIndex).Count = ValueCount
                    ' SubgroupMean holds the sum up to this point. It becomes the mean only after
                    ' that sum has been added to the segment total above.
                    SubgroupMean /= ValueCount
                    _subgroups(SubgroupIndex).xbar = SubgroupMean
                    ' The moving-average and EWMA fields start at the -1.7E+308 sentinel. ShowMA
                    ' and ShowEwmaXbar both preset the same Ewmaxbar and ExLimits fields.
                    If _chartParams.ShowMA = 1 Then
                        _subgroups(SubgroupIndex).Ewmaxbar = -1.7E+308
                        _subgroups(SubgroupIndex).ExLimits.Upper = -1.7E+308
                        _subgroups(SubgroupIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _chartParams.ShowEwmaXbar = 1 Then
                        _subgroups(SubgroupIndex).Ewmaxbar = -1.7E+308
                        _subgroups(SubgroupIndex).ExLimits.Upper = -1.7E+308
                        _subgroups(SubgroupIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _chartParams.ShowEwmaR = 1 Then
                        _subgroups(SubgroupIndex).EwmaRbar = -1.7E+308
                        _subgroups(SubgroupIndex).ErLimits.Upper = -1.7E+308
                        _subgroups(SubgroupIndex).ErLimits.Lower = -1.7E+308
                    End If
                    ' The plot ranges cover every kept row, including rows outside every segment.
                    MathHelper.UpdateRange(_subgroups(SubgroupIndex).Range, RangePlotMin, RangePlotMax)
                    MathHelper.UpdateRange(_subgroups(SubgroupIndex).xbar, MeanPlotMin, MeanPlotMax)
                    ' mincount records the smallest non-empty subgroup per segment and Tags the
                    ' largest, while MaxCount is the largest over all rows. A MaxCount of 1 later
                    ' switches the build to moving ranges.
                    If ValueCount > 0 And SegmentIndex > 0 AndAlso ValueCount < _chartParams.mincount(SegmentIndex) Then
                        _chartParams.mincount(SegmentIndex) = ValueCount
                    End If
                    If ValueCount > _chartParams.MaxCount Then _chartParams.MaxCount = ValueCount
                    If SegmentIndex > 0 AndAlso ValueCount > Tags(SegmentIndex) Then
                        Tags(SegmentIndex) = ValueCount
                    End If
                    ' Slots counts kept rows per segment under the same condition as Count above.
                    If SegmentIndex > 0 Then
                        Slots(SegmentIndex) += 1
                    End If
                    ' Spread needs at least two values, and Groups counts such rows per segment.
                    If ValueCount > 1 Then
                        If SegmentIndex > 0 Then Groups(SegmentIndex) += 1
                        ' RowCount is a flag, not a count: it skips the first present value, so
                        ' SsTotalCount and Ordinate each grow by ValueCount - 1. Values 2, 4, 6
                        ' give mean 4, squared deviations 4, 0, 4, SSTotal 8 and SsTotalCount 2.
                        ' SSTotal starts from zero because _subgroups was freshly allocated for
                        ' this build.
                        RowCount = 0
                        _subgroups(SubgroupIndex).StandardDeviation = 0.0R
                        For PageNumber = 1 To _chartParams.NumVars
                            If Masks(PageNumber) = False Then
                                Deviation = Frequencies(PageNumber) - SubgroupMean
                                Deviation *= Deviation
                                _subgroups(SubgroupIndex).SSTotal += Deviation
                                If SegmentIndex > 0 Then
                                    Abscissa(SegmentIndex) += Deviation
                                End If
                                _subgroups(SubgroupIndex).StandardDeviation += Deviation
                                If RowCount = 1 Then
                                    _subgroups(SubgroupIndex).SsTotalCount += 1
                                    If SegmentIndex > 0 Then
                                        Ordinate(SegmentIndex) += 1.0R
                                    End If
                                End If
                                RowCount = 1
                            End If
                        Next
                        ' A subgroup whose values are all equal has a squared sum of 0 and adds
                        ' nothing to Weights, Errors, Vector or the deviation plot range. It still
                        ' counts in Count, which later divides Vector. For 2, 4, 6 the deviation
                        ' is Sqrt(8 / 2) = 2, Weights gains 4 * 2 = 8 and Errors gains 2.
                        If _subgroups(SubgroupIndex).StandardDeviation > 0.0R Then
                            _subgroups(SubgroupIndex).StandardDeviation = Sqrt(_subgroups(SubgroupIndex).StandardDeviation / (ValueCount - 1))
                            If SegmentIndex > 0 Then
                                Weights(SegmentIndex) += _subgroups(SubgroupIndex).StandardDeviation * _subgroups(SubgroupIndex).StandardDeviation * (ValueCount - 1)
                                Errors(SegmentIndex) += ValueCount - 1
                            End If
                            MathHelper.UpdateRange(_subgroups(SubgroupIndex).StandardDeviation, SdMin, SdMax)
                            If SegmentIndex > 0 Then
                                Vector(SegmentIndex) += _subgroups(SubgroupIndex).StandardDeviation
                            End If
                        End If
                    Else
                        ' A subgroup of at most one value adds 1, the value and its square to Xs,
                        ' Zs and Ys, but only when the first column is present. A lone value in
                        ' any other column adds nothing.
                        If Masks(1) = False Then
                            If SegmentIndex > 0 Then
                                Xs(SegmentIndex) += 1
                                Zs(SegmentIndex) += Frequencies(1)
                                Ys(SegmentIndex) += Frequencies(1) * Frequencies(1)
                            End If
                        End If
                    End If
                End If
            Next
        Else
            ' For row-based input, Arguments is sized by Trials and the row arrays by Last, so an
            ' observation number counted over First to Last never exceeds their bounds.
            Arguments = New Object(Trials) {}
            _chartParams.obscount = 0
            _subgroups = New ChartDataModule.Xbartype(_chartParams.Last) {}
            Names = New String(_chartParams.Last) {}
            Descriptions = New String(_chartParams.Last) {}
            For Row = _chartParams.First To _chartParams.Last
                If Row Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & Row)
                End If
                ' A row is read only when ConditionChecker.TryAdvance and
                ' ControlChartHelpers.RowInUse both return True for it.
                If ConditionChecker.TryAdvance(Row) = True Then
                    IsVisible = ControlChartHelpers.RowInUse(Row, _chartParams)
                    If IsVisible = True Then
                        ' ApplyRowValues loads the row into Arguments and sets the IsMissing flags
                        ' of Inputs. Sequence comes back as in the grid branch, and a missing
                        ' label and a missing point label each lower it by one.
                        ExportHelpers.ApplyRowValues(Row, Maximum, Inputs, Arguments, Sequence)
                        If Sequence <> 0 Then
                            If _chartParams.LabelVar > 0 AndAlso Inputs(Version).IsMissing Then
                                Sequence -= 1
                            End If
                            If _chartParams.PointLabelVar > 0 AndAlso Inputs(Build).IsMissing Then
                                Sequence -= 1
                            End If
                        End If
                        ' The limit here is NumVars. Each kept row is numbered and placed in a
                        ' segment as in the grid branch, with Row as the data row number.
                        If Sequence < _chartParams.NumVars Then
                            _chartParams.obscount += 1
                            SubgroupIndex = _chartParams.obscount
                            _subgroups(_chartParams.obscount).Row = Row
                            _subgroups(_chartParams.obscount).Segment = -1
                            For PageNumber = 1 To _chartParams.CalcRows.NumSegments
                                If _chartParams.CalcRows.rFirst(PageNumber) <= Row Then
                                    If Row <= _chartParams.CalcRows.RLast(PageNumber) Then
                                        _subgroups(_chartParams.obscount).Segment = PageNumber
                                    Else
                                        _subgroups(_chartParams.obscount).Segment = -PageNumber
                                    End If
                                End If
                            Next
                            SegmentIndex = _subgroups(_chartParams.obscount).Segment
                            _subgroups(_chartParams.obscount).Missing = Sequence
                            ' Labels are read from the Arguments slots named by LabelVar and
                            ' PointLabelVar, with the row number as the fallback.
                            If _chartParams.LabelVar > 0 Then
                                Title = CStr(Arguments(_chartParams.LabelVar))
                                If Title > "" Then
                                    Names(_chartParams.obscount) = Title
                                Else
                                    Names(_chartParams.obscount) = Format(Row, "")
                                End If
                            Else
                                Names(_chartParams.obscount) = Format(Row, "")
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                Title = CStr(Arguments(_chartParams.PointLabelVar))
                                If Title > "" Then
                                    Descriptions(_chartParams.obscount) = Title
                                Else
                                    Descriptions(_chartParams.obscount) = ""
                                End If
                            Else
                                Descriptions(_chartParams.obscount) = ""
                            End If
                            ValueCount = 0
                            SubgroupMean = 0.0R
                            SubgroupMin = 1.7E+308
                            SubgroupMax = -1.7E+308
                            ReDim Preserve _subgroups(SubgroupIndex).RawData(_chartParams.NumVars)
                            For PageNumber = 1 To _chartParams.NumVars
                                ' Inputs(PageNumber) maps the value column to its slot in
                                ' Arguments through VarNo. Its IsMissing flag plays the part that
                                ' Masks plays in the grid branch.
                                If Inputs(PageNumber).IsMissing = False Then
                                    CellValue = CDbl(Arguments(Inputs(PageNumber).VarNo))
                                    Frequencies(PageNumber) = CellValue
                                    MathHelper.UpdateRange(CellValue, ValueMin, ValueMax)
                                    MathHelper.UpdateRange(CellValue, SubgroupMin, SubgroupMax)
                                    SubgroupMean += Frequencies(PageNumber)
                                    ValueCount += 1
                                    _subgroups(SubgroupIndex).RawData(ValueCount) = CellValue
                                End If
                            Next
                            _subgroups(SubgroupIndex).NumRawData = ValueCount
                            ReDim Preserve _subgroups(SubgroupIndex).RawData(ValueCount)
                            _subgroups(SubgroupIndex).Range = SubgroupMax - SubgroupMin
                            If SegmentIndex > 0 Then
                                _chartParams.Count(SegmentIndex) += 1
                                Ids(SegmentIndex) += ValueCount
                                MeanTable(SegmentIndex, 1) += SubgroupMean
                                Coefficients(SegmentIndex) += _subgroups(SubgroupIndex).Range
                            End If
                            _subgroups(SubgroupIndex).Count = ValueCount
                            SubgroupMean /= ValueCount
                            _subgroups(SubgroupIndex).xbar = SubgroupMean
                            If _chartParams.ShowMA = 1 Then
                                _subgroups(SubgroupIndex).Ewmaxbar = -1.7E+308
                                _subgroups(SubgroupIndex).ExLimits.Upper = -1.7E+308
                                _subgroups(SubgroupIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaXbar = 1 Then
                                _subgroups(SubgroupIndex).Ewmaxbar = -1.7E+308
                                _subgroups(SubgroupIndex).ExLimits.Upper = -1.7E+308
                                _subgroups(SubgroupIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaR = 1 Then
                                _subgroups(SubgroupIndex).EwmaRbar = -1.7E+308
                                _subgroups(SubgroupIndex).ErLimits.Upper = -1.7E+308
                                _subgroups(SubgroupIndex).ErLimits.Lower = -1.7E+308
                            End If
                            MathHelper.UpdateRange(_subgroups(SubgroupIndex).Range, RangePlotMin, RangePlotMax)
                            MathHelper.UpdateRange(_subgroups(SubgroupIndex).xbar, MeanPlotMin, MeanPlotMax)
                            If ValueCount > 0 And SegmentIndex > 0 AndAlso ValueCount < _chartParams.mincount(SegmentIndex) Then
                                _chartParams.mincount(SegmentIndex) = ValueCount
                            End If
                            If ValueCount > _chartParams.MaxCount Then _chartParams.MaxCount = ValueCount
                            If SegmentIndex > 0 AndAlso ValueCount > Tags(SegmentIndex) Then
                                Tags(SegmentIndex) = ValueCount
                            End If
                            If SegmentIndex > 0 Then
                                Slots(SegmentIndex) += 1
                            End If
                            ' From here the per-subgroup statistics and segment totals follow the
                            ' same steps as the grid branch.
                            If ValueCount > 1 Then
                                If SegmentIndex > 0 Then Groups(SegmentIndex) += 1
                                RowCount = 0
                                _subgroups(SubgroupIndex).StandardDeviation = 0.0R
                                For PageNumber = 1 To _chartParams.NumVars
                                    If Inputs(PageNumber).IsMissing = False Then
                                        Deviation = Frequencies(PageNumber) - SubgroupMean
                                        Deviation *= Deviation
                                        _subgroups(SubgroupIndex).SSTotal += Deviation
                                        If SegmentIndex > 0 Then Abscissa(SegmentIndex) += Deviation
                                        _subgroups(SubgroupIndex).StandardDeviation += Deviation
                                        If RowCount = 1 Then
                                            _subgroups(SubgroupIndex).SsTotalCount += 1
                                            If SegmentIndex > 0 Then Ordinate(SegmentIndex) += 1.0R
                                        End If
                                        RowCount = 1
                                    End If
                                Next
                                If _subgroups(SubgroupIndex).StandardDeviation > 0.0R Then
                                    _subgroups(SubgroupIndex).StandardDeviation = Sqrt(_subgroups(SubgroupIndex).StandardDeviation / (ValueCount - 1))
                                    If SegmentIndex > 0 Then
                                        Weights(SegmentIndex) += _subgroups(SubgroupIndex).StandardDeviation * _subgroups(SubgroupIndex).StandardDeviation * (ValueCount - 1)
                                        Errors(SegmentIndex) += ValueCount - 1
                                    End If
                                    MathHelper.UpdateRange(_subgroups(SubgroupIndex).StandardDeviation, SdMin, SdMax)
                                    If SegmentIndex > 0 Then
                                        Vector(SegmentIndex) += _subgroups(SubgroupIndex).StandardDeviation
                                    End If
                                End If
                            Else
                                If Inputs(1).IsMissing = False Then
                                    If SegmentIndex > 0 Then
                                        Xs(SegmentIndex) += 1
                                        Zs(SegmentIndex) += Frequencies(1)
                                        Ys(SegmentIndex) += Frequencies(1) * Frequencies(1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' For an individuals chart under method 1 or 3, the value in the row just before First
            ' is read into XbarBeforeFirst. The first moving range can then reach back across the start of
            ' the span. A missing value there leaves the -1.7E+308 sentinel.
            If _chartParams.MaxCount = 1 AndAlso (_chartParams.CalcRows.Method = 1 Or _chartParams.CalcRows.Method = 3) Then
                If _chartParams.First > 1 Then
                    Results = New Object(1) {}
                    ' Row First - 1 is read directly, without the TryAdvance and RowInUse checks
                    ' that the main loop applies.
                    ExportHelpers.ApplyRowValues(_chartParams.First - 1, Maximum, Inputs, Results, Sequence)
                    If Inputs(1).IsMissing = False Then
                        XbarBeforeFirst = CDbl(Results(Inputs(1).VarNo))
                    Else
                        XbarBeforeFirst = -1.7E+308
                    End If
                End If
            End If
        End If
        ' With a Palette set, GroupIds and RankOrder record each segment's earliest and latest
        ' data row. Abs folds rows past a segment's end into that segment, so segment 2 over rows
        ' 51-100 with observations at 55, 80 and 120 gets 55 and 120. GroupIds starts at Last and
        ' RankOrder at 0, so a segment with no rows keeps those values.
        If Palette <> 0 Then
            GroupIds = New Integer(SegmentCount) {}
            For SegmentIndex = 1 To SegmentCount
                GroupIds(SegmentIndex) = _chartParams.Last
            Next
            RankOrder = New Integer(SegmentCount) {}
            For SubgroupIndex = 1 To _chartParams.obscount
                SegmentIndex = Abs(_subgroups(SubgroupIndex).Segment)
                If SegmentIndex > 0 Then
                    Row = _subgroups(SubgroupIndex).Row
                    If Row > RankOrder(SegmentIndex) Then
                        RankOrder(SegmentIndex) = Row
                    End If
                    If Row < GroupIds(SegmentIndex) Then
                        GroupIds(SegmentIndex) = Row
                    End If
                End If
            Next
        End If
        AppHelpers.Tick()
        ' If no row was kept, or no kept row had any value, the caption is set to a label and the
        ' build stops before estimates are formed.
        If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
            Caption = _labels(117)
            Exit Sub
        End If
        ' _subgroups is trimmed to the kept observations, indexes 1 to obscount.
        ReDim Preserve _subgroups(_chartParams.obscount)
        ' The constants from MathHelper2 depend only on MaxCount, so every segment pass gets the
        ' same ones. A largest subgroup of one value uses size 2, the number of values each moving
        ' range spans.
        For SegmentIndex = 1 To SegmentCount
            If _chartParams.MaxCount > 1 Then
                CombinedError = MathHelper2.GetD2(_chartParams.MaxCount, SubgroupWeights)
                ChiSquare = MathHelper2.GetD3(_chartParams.MaxCount, Residuals)
                CombinedSpread = MathHelper2.GetC4(_chartParams.MaxCount)
                _chartParams.FirstMeanConstant = MathHelper2.GetF1(_chartParams.MaxCount, CombinedSpread)
            Else
                CombinedError = MathHelper2.GetD2(2, SubgroupWeights)
                ChiSquare = MathHelper2.GetD3(2, Residuals)
                CombinedSpread = MathHelper2.GetC4(2)
                _chartParams.FirstMeanConstant = MathHelper2.GetF1(2, CombinedSpread)
            End If
            ' Samples is the pooled variance, all squared deviations over all degrees of freedom.
            ' Surface(SegmentIndex, 1) instead divides Weights by Errors, which leave out
            ' subgroups with no spread. Squared sums 8 and 2 over 2 and 1 degrees give Samples 10
            ' / 3. The test needs at least two degrees of freedom in the segment.
            If Ordinate(SegmentIndex) > 1.0R Then
                Samples(SegmentIndex) = Abscissa(SegmentIndex) / Ordinate(SegmentIndex)
                If Level = 1 Then
                    Surface(SegmentIndex, 1) = If(Errors(SegmentIndex) > 0, Sqrt(Weights(SegmentIndex) / Errors(SegmentIndex)), 0.0R)
                End If
            Else
                Samples(SegmentIndex) = 0.0R
                Surface(SegmentIndex, 1) = 0.0R
            End If
            ' With a largest subgroup of one value, each point's Range becomes the moving range
            ' |previous - current|, and the range chart is switched off. Values 10, 13, 11 give
            ' ranges sentinel, 3, 2 and AverageMovingRange 2.5. The loop runs over every observation regardless
            ' of segment, so each segment gets the same AverageMovingRange.
            If _chartParams.MaxCount = 1 Then
                _chartParams.RangeChart = 0
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(133))
                MovingRangeCount = 0
                MovingRangeSum = 0.0R
                ' Under methods 1 and 3 the first observation pairs with the value read before
                ' First, so it gets a moving range. Otherwise the first observation's range is the
                ' sentinel.
                If _chartParams.CalcRows.Method = 1 Or _chartParams.CalcRows.Method = 3 Then
                    If _chartParams.First > 1 Then
                        PreviousXbar = XbarBeforeFirst
                    Else
                        PreviousXbar = -1.7E+308
                    End If
                Else
                    PreviousXbar = -1.7E+308
                End If
                For SubgroupIndex = 1 To _chartParams.obscount
                    If SubgroupIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & SubgroupIndex)
                    End If
                    CurrentXbar = _subgroups(SubgroupIndex).xbar
                    ' A sentinel on either side leaves the point's range at the sentinel. Because
                    ' PreviousXbar only advances on real values, the next real value pairs with
                    ' the last real one.
                    If PreviousXbar <> -1.7E+308 And CurrentXbar <> -1.7E+308 Then
                        MovingRangeCount += 1
                        _subgroups(SubgroupIndex).Range = Abs(PreviousXbar - CurrentXbar)
                        MathHelper.UpdateRange(_subgroups(SubgroupIndex).Range, RangePlotMin, RangePlotMax)
                        MovingRangeSum += _subgroups(SubgroupIndex).Range
                    Else
                        _subgroups(SubgroupIndex).Range = -1.7E+308
                    End If
                    If CurrentXbar <> -1.7E+308 Then
                        PreviousXbar = CurrentXbar
                    End If
                Next
                AppHelpers.Tick()
                If MovingRangeCount > 0 Then
                    AverageMovingRange = MovingRangeSum / MovingRangeCount
                Else
                    AverageMovingRange = 0.0R
                End If
            End If
            ' The grand mean divides the sum of all values by the count of values, so it weights
            ' each value equally rather than each subgroup. Subgroups {1, 3} and {8} give 12 / 3 =
            ' 4, not the mean of means 5. MeanTable(SegmentIndex, 1) must still hold the running
            ' sum here, because it is replaced by this mean at the end of the pass.
            If Ids(SegmentIndex) > 0 Then
                Transform(SegmentIndex, 1) = MeanTable(SegmentIndex, 1) / Ids(SegmentIndex)
                Transform(SegmentIndex, 2) = Transform(SegmentIndex, 1)
                Transform(SegmentIndex, 3) = Transform(SegmentIndex, 1)
            End If
            ' Count includes every kept row of the segment, so rows without spread pull the
            ' average deviation in Jacobian toward zero. Column 1 of Jacobian takes the pooled
            ' value.
            If _chartParams.Count(SegmentIndex) > 0 Then
                If _chartParams.MaxCount > 1 Then
                    Covariance(SegmentIndex, 2) = Coefficients(SegmentIndex) / _chartParams.Count(SegmentIndex)
                    Covariance(SegmentIndex, 3) = Covariance(SegmentIndex, 2)
                    Covariance(SegmentIndex, 1) = Covariance(SegmentIndex, 2)
                    Jacobian(SegmentIndex, 3) = Vector(SegmentIndex) / _chartParams.Count(SegmentIndex)
                    Jacobian(SegmentIndex, 2) = Jacobian(SegmentIndex, 3)
                    Jacobian(SegmentIndex, 1) = Surface(SegmentIndex, 1)
                Else
                    ' With single-value subgroups, all three range columns take
                    ' AverageMovingRange, which is the same for every segment.
                    Covariance(SegmentIndex, 2) = AverageMovingRange
                    Covariance(SegmentIndex, 3) = AverageMovingRange
                    Covariance(SegmentIndex, 1) = AverageMovingRange
                    Jacobian(SegmentIndex, 3) = 0.0R
                    Jacobian(SegmentIndex, 2) = 0.0R
                    ' The segment's deviation comes from its count, sum and sum of squares, and Zs
                    ' is overwritten with the mean. Values 10, 13, 11 give (390 - 1156 / 3) / 2 =
                    ' 7 / 3 and a deviation of about 1.53, which is then divided by GetC4 of the
                    ' count. A negative result from rounding is clamped to 0 before the square
                    ' root.
                    If Xs(SegmentIndex) > 1.0R Then
                        Zs(SegmentIndex) = Zs(SegmentIndex) / Xs(SegmentIndex)
                        Jacobian(SegmentIndex, 1) = (Ys(SegmentIndex) - Zs(SegmentIndex) * Zs(SegmentIndex) * Xs(SegmentIndex)) / (Xs(SegmentIndex) - 1.0R)
                        If Jacobian(SegmentIndex, 1) < 0.0R Then
                            Jacobian(SegmentIndex, 1) = 0.0R
                        End If
                        Jacobian(SegmentIndex, 1) = Sqrt(Jacobian(SegmentIndex, 1))
                        MinY = MathHelper2.GetC4(Xs(SegmentIndex))
                        Surface(SegmentIndex, 1) = Jacobian(SegmentIndex, 1) / MinY
                    End If
                End If
            End If
            ' ColumnIndex picks the sigma column that Level 1 uses after the loop. Category 0
            ' takes column 2 without a range chart and column 3 with one, Category 1 takes column
            ' 1, and Categories 2 and 3 take the fixed column 0. Any other value keeps the earlier
            ' ColumnIndex. A largest subgroup of one value has already set RangeChart to 0, so
            ' Category 0 then takes column 2.
            Select Case Category
                Case 0
                    If _chartParams.RangeChart = 0 Then
                        ColumnIndex = 2
                    Else
                        ColumnIndex = 3
                    End If
                Case 1
                    ColumnIndex = 1
                Case 2, 3
                    ColumnIndex = 0
            End Select
            ' PreviousCenter and InitialCenter keep the GetC4 and GetD2 results for the
            ' conversions between sigma and the range and deviation columns below.
            PreviousCenter = CombinedSpread
            _chartParams.ThirdMeanConstant = ChiSquare
            InitialCenter = CombinedError
            If Level = 1 Then
                ' The column 0 sigma at Level 1 is 0 when DecimalPlaces is 0 and FixedSigma when
                ' StageType is 0. Otherwise it is the per-segment Upper value, with segments past
                ' Columns reusing the last one, so Columns 2 gives segment 3 Upper(2).
                If DecimalPlaces = 0 Then
                    Surface(SegmentIndex, 0) = 0.0R
                Else
                    If _chartParams.StageType = 0 Then
                        Surface(SegmentIndex, 0) = _chartParams.FixedSigma
                    Else
                        If SegmentIndex <= Columns Then
                            Surface(SegmentIndex, 0) = Upper(SegmentIndex)
                        Else
                            Surface(SegmentIndex, 0) = Upper(Columns)
                        End If
                    End If
                End If
            End If
            ' Column 0 of the range and deviation tables is derived from the column 0 sigma. The
            ' range takes it times InitialCenter, and the deviation takes it times PreviousCenter,
            ' except under Layer 1, where the sigma is used as is.
            Covariance(SegmentIndex, 0) = Surface(SegmentIndex, 0) * InitialCenter
            If Layer = 1 Then
                Jacobian(SegmentIndex, 0) = Surface(SegmentIndex, 0)
            Else
                Jacobian(SegmentIndex, 0) = Surface(SegmentIndex, 0) * PreviousCenter
            End If
            If Level = 1 Then
                ' The column 0 mean is 0 when FixedMeanInt is 0 and fixedxbar when StageType is 0.
                ' Otherwise it is Lower per segment, with segments past Rows reusing Lower(Rows).
                If _chartParams.FixedMeanInt = 0 Then
                    Transform(SegmentIndex, 0) = 0.0R
                Else
                    If _chartParams.StageType = 0 Then
                        Transform(SegmentIndex, 0) = _chartParams.fixedxbar
                    Else
                        If SegmentIndex <= Rows Then
                            Transform(SegmentIndex, 0) = Lower(SegmentIndex)
                        Else
                            Transform(SegmentIndex, 0) = Lower(Rows)
                        End If
                    End If
                End If
            End If
            AppHelpers.Tick()
            ' Column 0 of the published tables copies the working arrays. Columns 1 to 3 follow
            ' once the sigma columns are filled.
            SegmentSigmas(SegmentIndex, 0) = Surface(SegmentIndex, 0)
            CoefficientTable(SegmentIndex, 0) = Covariance(SegmentIndex, 0)
            SecondaryCoefficients(SegmentIndex, 0) = Jacobian(SegmentIndex, 0)
            MeanTable(SegmentIndex, 0) = Transform(SegmentIndex, 0)
            ' Of the sigma estimates, column 2 is the average range over InitialCenter and column
            ' 3 the average deviation over PreviousCenter. For subgroups of more than one value,
            ' column 1 is the pooled deviation held in Jacobian.
            Surface(SegmentIndex, 2) = Covariance(SegmentIndex, 2) / InitialCenter
            Surface(SegmentIndex, 3) = Jacobian(SegmentIndex, 3) / PreviousCenter
            If _chartParams.MaxCount > 1 Then Surface(SegmentIndex, 1) = Jacobian(SegmentIndex, 1)
            ' This copy overwrites MeanTable columns 1 to 3, so the running sum in column 1
            ' becomes the grand mean, or 0 when the segment had no values.
            For PageNumber = 1 To 3
                SegmentSigmas(SegmentIndex, PageNumber) = Surface(SegmentIndex, PageNumber)
                SecondaryCoefficients(SegmentIndex, PageNumber) = Jacobian(SegmentIndex, PageNumber)
                MeanTable(SegmentIndex, PageNumber) = Transform(SegmentIndex, PageNumber)
                CoefficientTable(SegmentIndex, PageNumber) = Covariance(SegmentIndex, PageNumber)
            Next
        Next
        ' At Level 1, column 0 of Surface and Transform becomes the pair in use. The sigma comes
        ' from the ColumnIndex set in the last pass, and the mean is the computed grand mean
        ' unless a fixed mean is in force. SegmentSigmas and MeanTable keep every column.
        If Level = 1 Then
            For SegmentIndex = 1 To SegmentCount
                Surface(SegmentIndex, 0) = SegmentSigmas(SegmentIndex, ColumnIndex)
                If _chartParams.FixedMeanInt = 0 Then
                    Transform(SegmentIndex, 0) = MeanTable(SegmentIndex, 1)
                Else
                    Transform(SegmentIndex, 0) = MeanTable(SegmentIndex, 0)
                End If
            Next
        End If
        ' At Level 2 with several segments, Comment gains one note for each change of Segment
        ' between consecutive observations, carrying the last observation number before the
        ' change. Signs count, so a move from 2 to -2 is a change, and a first observation with
        ' Segment -1 gives a note with 0. The notes are added to the existing Comment.
        If Level = 2 Then
            If SegmentCount > 1 Then
                Dim currentSegment As Integer = 1
                For obsIndex As Integer = 1 To _chartParams.obscount
                    If _subgroups(obsIndex).Segment <> currentSegment Then
                        Dim lastObs As Integer = obsIndex - 1
                        Comment = Comment & StringTable2.GetText(50052) & lastObs.ToString() & StringTable2.GetText(820160)
                        currentSegment = _subgroups(obsIndex).Segment
                    End If
                Next
            Else
                Comment = ""
            End If
        End If
        ' The moving-average and EWMA ranges start at opposite extremes, as the plot ranges above
        ' did, before the limit passes run.
        _chartParams.MAmin = 1.7E+308
        _chartParams.MAmax = -1.7E+308
        _chartParams.xewmamin = 1.7E+308
        _chartParams.xewmamax = -1.7E+308
        _chartParams.REWMAmin = 1.7E+308
        _chartParams.REWMAmax = -1.7E+308
        ' ChartType is set before each limit computation. The first CountRunExceptions pass
        ' therefore runs with ChartType 1 after ComputeXbarLimits, and the second with ChartType 0
        ' after ComputeControlLimits2. ComputeControlLimits runs last, with ChartType left at 0.
        Tally = 1
        _chartParams.ChartType = 1
        ComputeXbarLimits()
        CountRunExceptions()
        _chartParams.ChartType = 0
        ComputeControlLimits2()
        CountRunExceptions()
        ComputeControlLimits()
    End Sub

End Class
End Namespace
