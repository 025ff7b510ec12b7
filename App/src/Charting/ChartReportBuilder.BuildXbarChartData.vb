' Builds per-point and per-segment statistics for a control chart, then hands them to the limit
' and exception routines. It first merges the calculation rows and chart rows into one span,
' First..Last. It then sizes every per-segment table by the number of calculation segments. Next
' it walks the data, treating either each grid row as a subgroup or each source row as an
' observation, and creates one Bars entry per usable point while accumulating sums per segment. A
' second pass turns those sums into grand means, average ranges, average and pooled standard
' deviations, or moving ranges, and fills columns 0..3 of SigmaTable, RangeFactors, AltMeanTable
' and _centerTable. The method ends by calling CalculateSpecBands, CountRunExceptions,
' CalculateLimits, CountRunExceptions and ComputeControlLimits in that order, switching ChartType
' from 1 to 0 between the pairs.
Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder

        ''' <summary>
        ''' Failure is reported only through ErrorMessage followed by an early Return, with
        ''' Messages(116) for an empty row span and Messages(117) for no usable points, so callers
        ''' must check ErrorMessage before using Bars or the tables.
        ''' </summary>
        Private Sub BuildXbarChartData()

            ' idum holds the segment of the previous bar while the chart title is built, and ngf
            ' the number of bars before a segment change.
            Dim irow As Integer, idum As Integer, ngf As Integer

            ' Both row sets are prepared against RowStop here, and their First, Last, NumSegments,
            ' rFirst and RLast are what the rest of the method reads.
            ControlChartHelpers.ComputeRowRange(Parameters.RowStop, Parameters.CalcRows)
            ControlChartHelpers.ComputeRowRange(Parameters.RowStop, Parameters.ChartRows)

            ' First..Last is the union span of the two row sets: calculation rows 5..40 and chart
            ' rows 1..30 give First 1 and Last 40.
            Parameters.First = Parameters.CalcRows.First
            Parameters.Last = Parameters.CalcRows.Last
            If Parameters.ChartRows.Last > Parameters.Last Then
                Parameters.Last = Parameters.ChartRows.Last
            End If
            If Parameters.ChartRows.First < Parameters.First Then
                Parameters.First = Parameters.ChartRows.First
            End If
            ' A span of one row or less ends the method before any array is resized, so earlier
            ' contents stay in place.
            If Parameters.Last <= Parameters.First Then
                ErrorMessage = Messages(116) : Return
            End If

            ' For grid input the subgroup sizes and OutputGrid are built first and NumVars becomes
            ' SubgroupSize, so every later loop over NumVars reads one grid row's subgroup
            ' columns; for row input NumVars keeps the value it already had.
            If Parameters.InputType = 0 Then
                ComputeSubgroupSizes()
                BuildOutputGrid()
                Parameters.NumVars = Parameters.SubgroupSize
            End If

            ' Every per-segment array is indexed 1..GroupCount2 by segment number, and the
            ' two-dimensional tables use column 0 for fixed or staged values and columns 1..3 for
            ' estimates computed from the data.
            GroupCount2 = Parameters.CalcRows.NumSegments
            ReDim _pointsZ(GroupCount2)
            ReDim _pointsX(GroupCount2)
            ReDim _pointsY(GroupCount2)
            ReDim _binCounts(GroupCount2)
            ReDim _weightVector(GroupCount2)
            ReDim RangeFactors(GroupCount2, 3)
            ReDim _matrixB(GroupCount2, 3)
            ReDim _matrixC(GroupCount2, 3)
            ReDim _referenceVector(GroupCount2)
            ReDim AltMeanTable(GroupCount2, 3)
            ReDim _rotationMatrix(GroupCount2, 3)
            ReDim _projectionMatrix(GroupCount2, 3)
            ReDim SigmaTable(GroupCount2, 3)
            ReDim _eigenMatrix(GroupCount2, 3)
            ReDim _gridValues(GroupCount2)
            ReDim _xCoordinates(GroupCount2)
            ReDim _yCoordinates(GroupCount2)
            ' These two tables are reallocated only in batch 1, so in any other batch they keep
            ' the contents they had before this call, including their column 0 values.
            If _batchNumber = 1 Then
                ReDim _correlationMatrix(GroupCount2, 3)
                ReDim _matrixD(GroupCount2, 3)
            End If
            ReDim _wCoordinates(GroupCount2)
            ReDim _zCoordinates(GroupCount2)
            ReDim _centerTable(GroupCount2, 3)
            ReDim _matrixF(GroupCount2, 3)
            ReDim _signalIndexes(GroupCount2)
            ReDim _noiseIndexes(GroupCount2)
            ' _bufferWeights holds the current point's values by variable position and is reused,
            ' not cleared, from one point to the next.
            ReDim _bufferWeights(Parameters.NumVars)
            ReDim Parameters.mincount(GroupCount2)

            ReDim Parameters.XCenter(GroupCount2)
            ReDim Parameters.XSigma(GroupCount2)
            ReDim Parameters.arbar(GroupCount2)
            ReDim Parameters.axbar(GroupCount2)
            ReDim Parameters.brbar(GroupCount2)
            ReDim Parameters.bxbar(GroupCount2)
            ReDim Parameters.rcenter(GroupCount2)
            ReDim Parameters.rsigma(GroupCount2)
            ReDim Parameters.Mean(GroupCount2)
            ReDim Parameters.Sigma(GroupCount2)
            ReDim Parameters.capcount(GroupCount2)
            ReDim Parameters.cl3Lower(GroupCount2)
            ReDim Parameters.cl3upper(GroupCount2)
            ReDim Parameters.cl4lower(GroupCount2)
            ReDim Parameters.cl4upper(GroupCount2)
            ReDim Parameters.PrcntUs(GroupCount2)
            ReDim Parameters.PrcntLs(GroupCount2)
            ReDim Parameters.bin(GroupCount2, 7)
            ReDim Parameters.bincount(GroupCount2, 7)
            ReDim Parameters.cpk1(GroupCount2)
            ReDim Parameters.cpk2(GroupCount2)
            ReDim Parameters.cpk(GroupCount2)
            ReDim Parameters.CpValues(GroupCount2)
            ReDim Parameters.ztarget(GroupCount2)
            ReDim Parameters.zlower(GroupCount2)
            ReDim Parameters.zupper(GroupCount2)
            ReDim Parameters.cpLower(GroupCount2)
            ReDim Parameters.cpUpper(GroupCount2)
            ReDim Parameters.cpkLower(GroupCount2)
            ReDim Parameters.cpkUpper(GroupCount2)

            ReDim Parameters.Freq(GroupCount2, 10)
            ReDim Parameters.xbarLow(GroupCount2)
            ReDim Parameters.xbarUp(GroupCount2)
            ReDim Parameters.sbarLow(GroupCount2)
            ReDim Parameters.sbarUp(GroupCount2)
            ReDim Parameters.rbarLow(GroupCount2)
            ReDim Parameters.rbarUp(GroupCount2)
            ReDim Parameters.Count(GroupCount2)
            ReDim _groupIds(GroupCount2)
            ReDim _alarmFlags(GroupCount2)
            ReDim _outlierFlags(GroupCount2)

            ' _tableValues gets slots 0..1000.
            _zoneCount = 1000
            _legendColumns = 0
            ReDim _tableValues(_zoneCount)
            ' Each minimum starts at +1.7E+308 and each maximum at -1.7E+308, so the first
            ' TrackMinMax call replaces both; the pairs track ranges, means, standard deviations
            ' and raw values respectively.
            _minLowerBound = 1.7E+308
            _maxUpperBound = -1.7E+308
            _meanPlotMin = _minLowerBound : _meanPlotMax = _maxUpperBound
            _sdMin = 1.7E+308 : _sdMax = -1.7E+308
            ' mincount starts at the full subgroup width so any smaller subgroup lowers it; a
            ' segment that receives no points keeps NumVars.
            For GroupIndex = 1 To GroupCount2
                Parameters.mincount(GroupIndex) = Parameters.NumVars
            Next
            Parameters.MaxCount = 0
            _valueMax = -1.7E+308
            _valueMin = 1.7E+308

            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(34))

            ' In grid mode each row 1..GroupCount of OutputGrid is one subgroup, and Bars,
            ' PointNotes and PointComments are sized for every row before empty ones are skipped.
            If Parameters.InputType = 0 Then
                ReDim _objectSlots(Parameters.SubgroupSize)
                Parameters.obscount = 0
                ReDim Bars(GroupCount)
                ReDim PointNotes(GroupCount)
                ReDim PointComments(GroupCount)
                For irow = 1 To GroupCount

                    ' The flags are reallocated for each row so a missing cell from the previous
                    ' row cannot carry over.
                    ReDim _flagStates(Parameters.SubgroupSize)
                    ' Every 1000 rows a progress tick and a note with the row number are emitted.
                    If irow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(874208) & irow)

                    End If

                    ' After this call _flagStates marks missing cells, _objectSlots holds the
                    ' row's values, and _subgroupCount is used below as the number of missing
                    ' cells.
                    ExportHelpers.CollectMissingFlags(irow, Parameters.SubgroupSize, OutputGrid, _flagStates, _objectSlots, _subgroupCount)
                    ' A missing label is taken off the missing count so that only data cells
                    ' decide whether the row is kept.
                    If _subgroupCount <> 0 Then
                        If 0 < Parameters.LabelVar AndAlso _valueTypesPrimary(LabelVarIndex).IsMissing Then
                            _subgroupCount -= 1
                        End If
                    End If

                    ' A row is kept when at least one subgroup cell is present; fully missing rows
                    ' create no bar, so bar numbers are compact and Row maps each bar back to its
                    ' grid row.
                    If _subgroupCount < Parameters.SubgroupSize Then
                        Parameters.obscount += 1
                        CurrentIndex = Parameters.obscount
                        Bars(Parameters.obscount).Row = irow
                        ' The segment search leaves -1 when no segment has started and otherwise
                        ' keeps the last segment whose start is at or before the row: +k inside
                        ' it, -k past its end. With segments 1..10 and 21..30, row 5 gives 1, row
                        ' 15 gives -1, row 25 gives 2 and row 35 gives -2.
                        Bars(Parameters.obscount).Segment = -1
                        For RunIndex = 1 To Parameters.CalcRows.NumSegments
                            If Parameters.CalcRows.rFirst(RunIndex) <= irow Then
                                If irow <= Parameters.CalcRows.RLast(RunIndex) Then
                                    Bars(Parameters.obscount).Segment = RunIndex
                                Else
                                    Bars(Parameters.obscount).Segment = -RunIndex
                                End If
                            End If
                        Next
                        ' Only a positive GroupIndex feeds the per-segment sums below; bars with a
                        ' negative segment are still created and still counted in the global
                        ' extremes.
                        GroupIndex = Bars(Parameters.obscount).Segment ' 4/7/03
                        Bars(Parameters.obscount).Missing = _subgroupCount

                        ' The point note is the label text from the column after the subgroup, or
                        ' the row number when there is no label variable or the label is empty.
                        If Parameters.LabelVar > 0 Then
                            _chartLabelSuffix = OutputGrid(irow, Parameters.SubgroupSize + 1)
                            If _chartLabelSuffix > "" Then
                                PointNotes(Parameters.obscount) = _chartLabelSuffix
                            Else
                                PointNotes(Parameters.obscount) = Format(irow, "")
                            End If
                        Else
                            PointNotes(Parameters.obscount) = Format(irow, "")
                        End If
                        ' The point comment comes from the second column after the subgroup and
                        ' stays empty when absent.
                        If Parameters.PointLabelVar > 0 Then
                            _chartLabelSuffix = OutputGrid(irow, Parameters.SubgroupSize + 2)
                            If _chartLabelSuffix > "" Then
                                PointComments(Parameters.obscount) = _chartLabelSuffix
                            Else
                                PointComments(Parameters.obscount) = ""
                            End If
                        Else
                            PointComments(Parameters.obscount) = ""
                        End If
                        ' _endIndex counts present values, _productValue first sums them and later
                        ' holds their mean, and the subgroup minimum and maximum are reset for
                        ' this point.
                        _endIndex = 0
                        _productValue = 0.0R
                        _subgroupMin = 1.7E+308
                        _subgroupMax = -1.7E+308
                        ' RawData is sized for the full width, filled with only the present values
                        ' packed from index 1, then cut to their count: values 4, missing, 6 give
                        ' RawData(1)=4, RawData(2)=6 and NumRawData 2.
                        ReDim Preserve Bars(CurrentIndex).RawData(Parameters.NumVars)
                        For RunIndex = 1 To Parameters.NumVars
                            ' Each present value updates both the global value extremes and this
                            ' subgroup's extremes, and is added to the running sum.
                            If CBool(_flagStates(RunIndex)) = False Then
                                _cellValue = _objectSlots(RunIndex)
                                _bufferWeights(RunIndex) = _cellValue
                                MathHelper.TrackMinMax(_cellValue, _valueMin, _valueMax)
                                MathHelper.TrackMinMax(_cellValue, _subgroupMin, _subgroupMax)
                                _productValue = _productValue + _bufferWeights(RunIndex)
                                _endIndex = _endIndex + 1
                                Bars(CurrentIndex).RawData(_endIndex) = _cellValue
                            End If
                        Next

                        Bars(CurrentIndex).NumRawData = _endIndex
                        ReDim Preserve Bars(CurrentIndex).RawData(_endIndex)

                        'compute range
                        Bars(CurrentIndex).Range = _subgroupMax - _subgroupMin
                        ' For points inside a segment these add one subgroup, its number of
                        ' values, its value sum and its range; later the value sum over the value
                        ' count gives the grand mean, and the range sum over the subgroup count
                        ' gives the average range.
                        If GroupIndex > 0 Then
                            Parameters.Count(GroupIndex) += 1
                            _binCounts(GroupIndex) += _endIndex
                            _centerTable(GroupIndex, 1) += _productValue
                            _weightVector(GroupIndex) += Bars(CurrentIndex).Range
                        End If
                        Bars(CurrentIndex).Count = _endIndex
                        ' The sum becomes the subgroup mean and is used as the centre for the
                        ' deviations below: values 4 and 6 give 5.
                        _productValue = _productValue / _endIndex
                        Bars(CurrentIndex).xbar = _productValue
                        ' When moving-average or EWMA displays are on, their fields for this bar
                        ' start at -1.7E+308, the same value this method uses elsewhere to mean no
                        ' value.
                        If Parameters.ShowMA = 1 Then
                            Bars(CurrentIndex).Ewmaxbar = -1.7E+308
                            Bars(CurrentIndex).ExLimits.Upper = -1.7E+308
                            Bars(CurrentIndex).ExLimits.Lower = -1.7E+308
                        End If
                        If Parameters.ShowEwmaXbar = 1 Then
                            Bars(CurrentIndex).Ewmaxbar = -1.7E+308
                            Bars(CurrentIndex).ExLimits.Upper = -1.7E+308
                            Bars(CurrentIndex).ExLimits.Lower = -1.7E+308
                        End If
                        If Parameters.ShowEwmaR = 1 Then
                            Bars(CurrentIndex).EwmaRbar = -1.7E+308
                            Bars(CurrentIndex).ErLimits.Upper = -1.7E+308
                            Bars(CurrentIndex).ErLimits.Lower = -1.7E+308
                        End If

                        ' Range and mean extremes cover every bar, including bars outside any
                        ' segment.
                        MathHelper.TrackMinMax(Bars(CurrentIndex).Range, _minLowerBound, _maxUpperBound)
                        MathHelper.TrackMinMax(Bars(CurrentIndex).xbar, _meanPlotMin, _meanPlotMax)

                        ' Per segment this keeps the smallest subgroup size, the largest subgroup
                        ' size in _groupIds and a subgroup count in _noiseIndexes; MaxCount is the
                        ' largest size over all bars and decides later whether the chart is
                        ' treated as individuals.
                        If _endIndex > 0 And GroupIndex > 0 Then
                            If _endIndex < Parameters.mincount(GroupIndex) Then Parameters.mincount(GroupIndex) = _endIndex
                        End If
                        If _endIndex > Parameters.MaxCount Then Parameters.MaxCount = _endIndex
                        If GroupIndex > 0 Then
                            If _endIndex > _groupIds(GroupIndex) Then _groupIds(GroupIndex) = _endIndex
                            _noiseIndexes(GroupIndex) += 1
                        End If
                        ' Only subgroups with two or more values get a standard deviation;
                        ' _signalIndexes counts them per segment.
                        If _endIndex > 1 Then
                            If GroupIndex > 0 Then _signalIndexes(GroupIndex) += 1
                            ' _pointCount skips the first present value, so SsTotalCount and
                            ' _yCoordinates grow by n-1 per subgroup. For values 4 and 6 the mean
                            ' is 5, SSTotal is 1+1=2, one degree of freedom is added and the
                            ' standard deviation is sqrt(2/1)≈1.414.
                            _pointCount = 0 : Bars(CurrentIndex).StandardDeviation = 0.0R
                            For RunIndex = 1 To Parameters.NumVars
                                If CBool(_flagStates(RunIndex)) = False Then
                                    _referenceValue = (_bufferWeights(RunIndex) - _productValue)
                                    _referenceValue = _referenceValue * _referenceValue
                                    Bars(CurrentIndex).SSTotal += _referenceValue
                                    If GroupIndex > 0 Then _xCoordinates(GroupIndex) += _referenceValue
                                    Bars(CurrentIndex).StandardDeviation += _referenceValue
                                    If _pointCount = 1 Then
                                        Bars(CurrentIndex).SsTotalCount += 1
                                        If GroupIndex > 0 Then _yCoordinates(GroupIndex) += 1.0R
                                    End If
                                    _pointCount = 1
                                End If
                            Next
                            ' When all values are equal the sum of squares is 0, the standard
                            ' deviation stays 0, and the subgroup adds nothing to the pooled sums,
                            ' the average-SD sum or the SD extremes.
                            If Bars(CurrentIndex).StandardDeviation > 0.0R Then
                                Bars(CurrentIndex).StandardDeviation = Math.Sqrt(Bars(CurrentIndex).StandardDeviation / (_endIndex - 1)) ' compute standard deviation
                                If GroupIndex > 0 Then
                                    ' s²(n-1) equals the subgroup's sum of squares, so with
                                    ' _wCoordinates holding the summed n-1 the later
                                    ' sqrt(_zCoordinates/_wCoordinates) is a pooled standard
                                    ' deviation, while _referenceVector sums s for the average
                                    ' standard deviation.
                                    _zCoordinates(GroupIndex) += Bars(CurrentIndex).StandardDeviation * Bars(CurrentIndex).StandardDeviation * (_endIndex - 1)
                                    _wCoordinates(GroupIndex) += _endIndex - 1
                                    _referenceVector(GroupIndex) += Bars(CurrentIndex).StandardDeviation
                                End If

                                'Computation variables
                                MathHelper.TrackMinMax(Bars(CurrentIndex).StandardDeviation, _sdMin, _sdMax)
                            End If
                        ElseIf CBool(_flagStates(1)) = False Then
                            ' A point with one value whose first cell is present adds to the
                            ' per-segment count, sum and sum of squares that are used later for
                            ' the individuals standard deviation; a single value in any other
                            ' column adds nothing here.
                            If GroupIndex > 0 Then
                                _pointsX(GroupIndex) += 1.0R
                                _pointsZ(GroupIndex) += _bufferWeights(1)
                                _pointsY(GroupIndex) += _bufferWeights(1) * _bufferWeights(1)
                            End If
                        End If
                    End If

                Next


            Else     'Indiv

                ' In row mode each source row from First to Last is one point that may carry
                ' several variables, and the arrays are sized by Last so that bar numbers can
                ' never outrun the row count.
                ReDim _objectSlots(_zoneIndex)
                Parameters.obscount = 0
                ReDim Bars(Parameters.Last)
                ReDim PointNotes(Parameters.Last)
                ReDim PointComments(Parameters.Last)

                For CurrentRow = Parameters.First To Parameters.Last

                    ' Every 1000 rows a progress tick and a note with the row number are emitted.
                    If CurrentRow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentRow)

                    End If

                    ' A row is used only when ConditionChecker.TryAdvance accepts it and RowInUse
                    ' reports it in use for these Parameters.
                    If ConditionChecker.TryAdvance(CurrentRow) Then
                        RowIncluded = ControlChartHelpers.RowInUse(CurrentRow, Parameters)
                        If RowIncluded Then
                            ' Afterwards _objectSlots is read by variable number, and
                            ' _valueTypesPrimary(k).IsMissing decides which of the NumVars chart
                            ' variables count for this row.
                            ExportHelpers.ApplyRowValues(CurrentRow, LabelVarIndex, _valueTypesPrimary, _objectSlots, _subgroupCount)
                            ' Missing label and point-label variables are taken off the missing
                            ' count so that only the data variables decide whether the row is
                            ' kept.
                            If _subgroupCount <> 0 Then
                                If 0 < Parameters.LabelVar AndAlso _valueTypesPrimary(_sourceIndex).IsMissing Then
                                    _subgroupCount -= 1
                                End If
                                If 0 < Parameters.PointLabelVar AndAlso _valueTypesPrimary(_sourceCount).IsMissing Then
                                    _subgroupCount -= 1
                                End If
                            End If

                            ' The row is kept when at least one of the NumVars data variables is
                            ' present.
                            If _subgroupCount < Parameters.NumVars Then
                                Parameters.obscount += 1
                                CurrentIndex = Parameters.obscount
                                Bars(Parameters.obscount).Row = CurrentRow
                                Bars(Parameters.obscount).Segment = -1
                                ' Segment search as in grid mode: the last segment started at or
                                ' before this row, with a negative number once the row is past
                                ' that segment's end.
                                For RunIndex = 1 To Parameters.CalcRows.NumSegments
                                    If Parameters.CalcRows.rFirst(RunIndex) <= CurrentRow Then
                                        If CurrentRow <= Parameters.CalcRows.RLast(RunIndex) Then
                                            Bars(Parameters.obscount).Segment = RunIndex
                                        Else
                                            Bars(Parameters.obscount).Segment = -RunIndex
                                        End If
                                    End If
                                Next
                                GroupIndex = Bars(Parameters.obscount).Segment ' 4/7/03
                                Bars(Parameters.obscount).Missing = _subgroupCount

                                If Parameters.LabelVar > 0 Then
                                    ' Labels are read directly from the row's slots at the
                                    ' LabelVar and PointLabelVar positions, and fall back to the
                                    ' row number or an empty comment.
                                    _chartLabelSuffix = _objectSlots(Parameters.LabelVar)
                                    If _chartLabelSuffix > "" Then
                                        PointNotes(Parameters.obscount) = _chartLabelSuffix
                                    Else
                                        PointNotes(Parameters.obscount) = Format(CurrentRow, "")
                                    End If
                                Else
                                    PointNotes(Parameters.obscount) = Format(CurrentRow, "")
                                End If
                                If Parameters.PointLabelVar > 0 Then
                                    _chartLabelSuffix = _objectSlots(Parameters.PointLabelVar)
                                    If _chartLabelSuffix > "" Then
                                        PointComments(Parameters.obscount) = _chartLabelSuffix
                                    Else
                                        PointComments(Parameters.obscount) = ""
                                    End If
                                Else
                                    PointComments(Parameters.obscount) = ""
                                End If
                                _endIndex = 0
                                _productValue = 0.0R
                                _subgroupMin = 1.7E+308
                                _subgroupMax = -1.7E+308
                                ReDim Preserve Bars(CurrentIndex).RawData(Parameters.NumVars)
                                ' Chart variable k is read from the slot named by its VarNo, so
                                ' the order of _valueTypesPrimary sets the order of RawData.
                                For RunIndex = 1 To Parameters.NumVars
                                    If CBool(_valueTypesPrimary(RunIndex).IsMissing) = False Then
                                        _cellValue = _objectSlots(_valueTypesPrimary(RunIndex).VarNo)
                                        _bufferWeights(RunIndex) = _cellValue
                                        MathHelper.TrackMinMax(_cellValue, _valueMin, _valueMax)
                                        MathHelper.TrackMinMax(_cellValue, _subgroupMin, _subgroupMax)
                                        _productValue = _productValue + _bufferWeights(RunIndex)
                                        _endIndex = _endIndex + 1
                                        Bars(CurrentIndex).RawData(_endIndex) = _cellValue
                                    End If
                                Next
                                Bars(CurrentIndex).NumRawData = _endIndex
                                ReDim Preserve Bars(CurrentIndex).RawData(_endIndex)

                                'compute range
                                Bars(CurrentIndex).Range = _subgroupMax - _subgroupMin

                                ' The per-segment sums, mean, range and extreme tracking match the
                                ' grid branch step for step, so both input types fill the same
                                ' tables.
                                If GroupIndex > 0 Then
                                    Parameters.Count(GroupIndex) += 1
                                    _binCounts(GroupIndex) += _endIndex
                                    _centerTable(GroupIndex, 1) += _productValue
                                    _weightVector(GroupIndex) += Bars(CurrentIndex).Range
                                End If
                                Bars(CurrentIndex).Count = _endIndex
                                _productValue = _productValue / _endIndex
                                Bars(CurrentIndex).xbar = _productValue
                                If Parameters.ShowMA = 1 Then
                                    Bars(CurrentIndex).Ewmaxbar = -1.7E+308
                                    Bars(CurrentIndex).ExLimits.Upper = -1.7E+308
                                    Bars(CurrentIndex).ExLimits.Lower = -1.7E+308
                                End If
                                If Parameters.ShowEwmaXbar = 1 Then
                                    Bars(CurrentIndex).Ewmaxbar = -1.7E+308
                                    Bars(CurrentIndex).ExLimits.Upper = -1.7E+308
                                    Bars(CurrentIndex).ExLimits.Lower = -1.7E+308
                                End If
                                If Parameters.ShowEwmaR = 1 Then
                                    Bars(CurrentIndex).EwmaRbar = -1.7E+308
                                    Bars(CurrentIndex).ErLimits.Upper = -1.7E+308
                                    Bars(CurrentIndex).ErLimits.Lower = -1.7E+308
                                End If

                                MathHelper.TrackMinMax(Bars(CurrentIndex).Range, _minLowerBound, _maxUpperBound)
                                MathHelper.TrackMinMax(Bars(CurrentIndex).xbar, _meanPlotMin, _meanPlotMax)
                                If _endIndex > 0 And GroupIndex > 0 Then
                                    If _endIndex < Parameters.mincount(GroupIndex) Then Parameters.mincount(GroupIndex) = _endIndex
                                End If
                                If _endIndex > Parameters.MaxCount Then Parameters.MaxCount = _endIndex
                                If GroupIndex > 0 Then
                                    If _endIndex > _groupIds(GroupIndex) Then _groupIds(GroupIndex) = _endIndex
                                    _noiseIndexes(GroupIndex) += 1
                                End If
                                ' Deviation sums and n-1 counts work as in the grid branch, but
                                ' presence is checked through IsMissing rather than _flagStates.
                                If _endIndex > 1 Then
                                    If GroupIndex > 0 Then _signalIndexes(GroupIndex) += 1
                                    _pointCount = 0 : Bars(CurrentIndex).StandardDeviation = 0.0R
                                    For RunIndex = 1 To Parameters.NumVars
                                        If CBool(_valueTypesPrimary(RunIndex).IsMissing) = False Then
                                            _referenceValue = (_bufferWeights(RunIndex) - _productValue)
                                            _referenceValue = _referenceValue * _referenceValue
                                            Bars(CurrentIndex).SSTotal += _referenceValue
                                            If GroupIndex > 0 Then _xCoordinates(GroupIndex) += _referenceValue
                                            Bars(CurrentIndex).StandardDeviation += _referenceValue
                                            If _pointCount = 1 Then
                                                Bars(CurrentIndex).SsTotalCount += 1
                                                If GroupIndex > 0 Then _yCoordinates(GroupIndex) += 1.0R
                                            End If
                                            _pointCount = 1
                                        End If
                                    Next
                                    If Bars(CurrentIndex).StandardDeviation > 0.0R Then
                                        Bars(CurrentIndex).StandardDeviation = Math.Sqrt(Bars(CurrentIndex).StandardDeviation / (_endIndex - 1))


                                        If GroupIndex > 0 Then
                                            _zCoordinates(GroupIndex) += Bars(CurrentIndex).StandardDeviation * Bars(CurrentIndex).StandardDeviation * (_endIndex - 1) 'ss from subgroups
                                            _wCoordinates(GroupIndex) += _endIndex - 1 'number of degrees of freedom from subgroups (n-1)
                                            _referenceVector(GroupIndex) += Bars(CurrentIndex).StandardDeviation
                                        End If

                                        'Computation variables
                                        MathHelper.TrackMinMax(Bars(CurrentIndex).StandardDeviation, _sdMin, _sdMax)
                                    End If
                                ElseIf CBool(_valueTypesPrimary(1).IsMissing) = False Then
                                    If GroupIndex > 0 Then
                                        _pointsX(GroupIndex) += 1.0R
                                        _pointsZ(GroupIndex) += _bufferWeights(1)
                                        _pointsY(GroupIndex) += _bufferWeights(1) * _bufferWeights(1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                'compute average moving range
                If Parameters.MaxCount = 1 AndAlso (Parameters.CalcRows.Method = 1 Or Parameters.CalcRows.Method = 3) Then
                    ' When every point has one value and the method is 1 or 3, the row just before
                    ' First is read so that the first point can still have a moving range; a
                    ' missing value there is stored as -1.7E+308, meaning no predecessor.
                    If Parameters.First > 1 Then
                        ReDim _objectBuffer(1)
                        ExportHelpers.ApplyRowValues(Parameters.First - 1, LabelVarIndex, _valueTypesPrimary, _objectBuffer, _subgroupCount)
                        If CBool(_valueTypesPrimary(1).IsMissing) = False Then
                            _xbarBeforeFirst = _objectBuffer(_valueTypesPrimary(1).VarNo)
                        Else
                            _xbarBeforeFirst = -1.7E+308
                        End If
                    End If

                End If

            End If 'Input Type = Table

            ' When _sectionStep is set this finds, for each segment, the lowest and highest row
            ' among its bars, using the absolute segment so rows past a segment's end still count:
            ' bars at rows 3, 8 and 12 with segments 1, 1 and -1 give 3 and 12.
            If _sectionStep Then
                ReDim _rowIndexes(GroupCount2)
                For GroupIndex = 1 To GroupCount2
                    _rowIndexes(GroupIndex) = Parameters.Last
                Next
                ReDim _columnIndexes(GroupCount2)
                For CurrentIndex = 1 To Parameters.obscount
                    GroupIndex = Math.Abs(Bars(CurrentIndex).Segment)
                    If GroupIndex > 0 Then
                        CurrentRow = Bars(CurrentIndex).Row
                        If CurrentRow > _columnIndexes(GroupIndex) Then _columnIndexes(GroupIndex) = CurrentRow
                        If CurrentRow < _rowIndexes(GroupIndex) Then _rowIndexes(GroupIndex) = CurrentRow
                    End If
                Next
            End If

            AppHelpers.Tick()

            ' Without any kept point the method stops with Messages(117), leaving the tables sized
            ' but unfilled.
            If Parameters.MaxCount <= 0 Or Parameters.obscount < 1 Then
                ErrorMessage = Messages(117) : Return
            End If
            ' Bars is trimmed to the kept points, while PointNotes and PointComments keep their
            ' larger size.
            ReDim Preserve Bars(Parameters.obscount)

            ' The factors depend only on MaxCount, so every segment gets the same ones; when every
            ' point has one value, 2 is used so that the factors match moving ranges taken over
            ' two consecutive points.
            For GroupIndex = 1 To GroupCount2
                If Parameters.MaxCount > 1 Then
                    _combinedSigma = MathHelper2.GetUpperFactor(Parameters.MaxCount, _dataSeries)
                    D3Factor = MathHelper2.GetLowerFactor(Parameters.MaxCount, CountTable)
                    CountSigma = MathHelper2.GetBiasFactor(Parameters.MaxCount)
                    Parameters.FirstMeanConstant = MathHelper2.GetSigmaFactor(Parameters.MaxCount, CountSigma)
                Else
                    _combinedSigma = MathHelper2.GetUpperFactor(2, _dataSeries)
                    D3Factor = MathHelper2.GetLowerFactor(2, CountTable)
                    CountSigma = MathHelper2.GetBiasFactor(2.0R)
                    Parameters.FirstMeanConstant = MathHelper2.GetSigmaFactor(2, CountSigma)

                End If
                'rev 1/10/05
                If _yCoordinates(GroupIndex) > 1 Then
                    ' The pooled variance is the total sum of squares over the total degrees of
                    ' freedom and needs more than one degree of freedom: subgroups (4,6) and (1,3)
                    ' give 4/2 = 2, and a pooled sigma of sqrt(4/2)≈1.414 in batch 1.
                    _gridValues(GroupIndex) = _xCoordinates(GroupIndex) / _yCoordinates(GroupIndex)
                    If _batchNumber = 1 Then
                        _correlationMatrix(GroupIndex, 1) = If(_wCoordinates(GroupIndex) > 0, Math.Sqrt(_zCoordinates(GroupIndex) / _wCoordinates(GroupIndex)), 0.0R)
                    End If
                Else
                    _gridValues(GroupIndex) = 0.0R
                    _correlationMatrix(GroupIndex, 1) = 0.0R
                End If

                'use this variable for the R Chart
                If Parameters.MaxCount = 1 Then
                    'Individuals chart, set up defaults
                    Parameters.RangeChart = 0

                    ' In the individuals case moving ranges replace subgroup ranges, and Range is
                    ' overwritten on every bar.
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(133))
                    _movingRangeCount = 0
                    _movingRangeSum = 0.0R
                    ' The first moving range pairs with the value before First only for methods 1
                    ' and 3 when such a row exists; otherwise the first bar has no predecessor.
                    If Parameters.CalcRows.Method = 1 Or Parameters.CalcRows.Method = 3 Then
                        If Parameters.First > 1 Then
                            _previousXbar = _xbarBeforeFirst
                        Else
                            _previousXbar = -1.7E+308
                        End If
                    Else
                        _previousXbar = -1.7E+308
                    End If
                    For CurrentIndex = 1 To Parameters.obscount
                        If CurrentIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CurrentIndex)
                        End If

                        _currentXbar = Bars(CurrentIndex).xbar
                        ' A moving range needs both neighbours present, and a bar without one gets
                        ' Range -1.7E+308 and is left out of the sum and the extremes.
                        If _previousXbar <> -1.7E+308 And _currentXbar <> -1.7E+308 Then
                            _movingRangeCount += 1
                            ' Example: values 10, 12, 9 give moving ranges 2 and 3, so
                            ' _averageMovingRange = 5 / 2 = 2.5.
                            Bars(CurrentIndex).Range = Math.Abs(_previousXbar - _currentXbar)
                            MathHelper.TrackMinMax(Bars(CurrentIndex).Range, _minLowerBound, _maxUpperBound)
                            _movingRangeSum = _movingRangeSum + Bars(CurrentIndex).Range
                        Else
                            Bars(CurrentIndex).Range = -1.7E+308
                        End If

                        ' The previous value advances only on present values, so a missing value
                        ' is bridged by pairing the values on either side of it.
                        If _currentXbar <> -1.7E+308 Then _previousXbar = _currentXbar
                    Next

                    AppHelpers.Tick()

                    ' With no pairs the average moving range is 0.
                    If _movingRangeCount > 0 Then
                        _averageMovingRange = _movingRangeSum / (_movingRangeCount)
                    Else
                        _averageMovingRange = 0.0R
                    End If
                End If
                ' The grand mean is the total value sum over the total value count, copied into
                ' columns 1..3: subgroups (4,6) and (1,3) give 14/4 = 3.5. A segment with no
                ' values leaves these columns as they were.
                If _binCounts(GroupIndex) > 0 Then
                    _matrixD(GroupIndex, 1) = _centerTable(GroupIndex, 1) / _binCounts(GroupIndex)
                    _matrixD(GroupIndex, 2) = _matrixD(GroupIndex, 1) : _matrixD(GroupIndex, 3) = _matrixD(GroupIndex, 1)
                End If
                If Parameters.Count(GroupIndex) > 0 Then
                    If Parameters.MaxCount > 1 Then
                        ' Columns 1..3 of _matrixB get the average range, columns 2 and 3 of
                        ' _rotationMatrix get the average standard deviation, and column 1 gets
                        ' the pooled sigma computed above.
                        _matrixB(GroupIndex, 2) = _weightVector(GroupIndex) / Parameters.Count(GroupIndex)
                        _matrixB(GroupIndex, 3) = _matrixB(GroupIndex, 2) : _matrixB(GroupIndex, 1) = _matrixB(GroupIndex, 2)
                        _rotationMatrix(GroupIndex, 3) = _referenceVector(GroupIndex) / Parameters.Count(GroupIndex)
                        _rotationMatrix(GroupIndex, 2) = _rotationMatrix(GroupIndex, 3)
                        _rotationMatrix(GroupIndex, 1) = _correlationMatrix(GroupIndex, 1)
                    Else 'Individuals chart
                        ' For individuals all three range columns take the average moving range
                        ' and the subgroup-SD columns are zero.
                        _matrixB(GroupIndex, 2) = _averageMovingRange : _matrixB(GroupIndex, 3) = _averageMovingRange : _matrixB(GroupIndex, 1) = _averageMovingRange
                        _rotationMatrix(GroupIndex, 3) = 0.0R
                        _rotationMatrix(GroupIndex, 2) = 0.0R
                        ' The sample standard deviation comes from count, sum and sum of squares,
                        ' as (Σx² − mean²·n)/(n−1), with negative results from rounding clamped to
                        ' 0: values 10, 12 and 9 give (325 − 320.33)/2 ≈ 2.33 and sqrt ≈ 1.53,
                        ' which is then divided by GetBiasFactor(n) into column 1 of
                        ' _correlationMatrix.
                        If _pointsX(GroupIndex) > 1.0R Then
                            _pointsZ(GroupIndex) = _pointsZ(GroupIndex) / _pointsX(GroupIndex)
                            _rotationMatrix(GroupIndex, 1) = (_pointsY(GroupIndex) - _pointsZ(GroupIndex) * _pointsZ(GroupIndex) * _pointsX(GroupIndex)) / (_pointsX(GroupIndex) - 1)
                            If _rotationMatrix(GroupIndex, 1) < 0.0R Then _rotationMatrix(GroupIndex, 1) = 0
                            _rotationMatrix(GroupIndex, 1) = Math.Sqrt(_rotationMatrix(GroupIndex, 1))
                            _upperControlLimit = MathHelper2.GetBiasFactor(_pointsX(GroupIndex))
                            _correlationMatrix(GroupIndex, 1) = _rotationMatrix(GroupIndex, 1) / _upperControlLimit
                        End If
                    End If
                End If

                ' ColumnIndex picks which sigma column becomes the working sigma after this loop:
                ' kind 0 uses column 2 or 3 depending on RangeChart, kind 1 uses column 1, and
                ' kinds 2 and 3 use column 0; any other kind leaves ColumnIndex unchanged.
                Select Case _chartKind
                    Case 0
                        If Parameters.RangeChart = 0 Then
                            ColumnIndex = 2
                        Else
                            ColumnIndex = 3
                        End If
                    Case 1 : ColumnIndex = 1
                    Case 2, 3 : ColumnIndex = 0
                End Select
                ' The looked-up factors are kept in fields so the column 0 derivations and the
                ' divisions below all use the same values.
                _centerLine = CountSigma
                Parameters.ThirdMeanConstant = D3Factor
                _baseCenter = _combinedSigma
                ' Column 0 of sigma is filled in batch 1 only: 0 when _fontSize is 0, otherwise
                ' FixedSigma for StageType 0, or else the segment's _deltaValues entry, with
                ' segments past _rowOffset reusing _deltaValues(_rowOffset). With _rowOffset 2 and
                ' four segments, segments 3 and 4 both use entry 2.
                If _batchNumber = 1 Then
                    Select Case _fontSize
                        Case 0
                            _correlationMatrix(GroupIndex, 0) = 0.0R

                        Case Else

                            If Parameters.StageType = 0 Then
                                _correlationMatrix(GroupIndex, 0) = Parameters.FixedSigma
                            Else
                                If GroupIndex <= _rowOffset Then
                                    _correlationMatrix(GroupIndex, 0) = _deltaValues(GroupIndex)
                                Else
                                    _correlationMatrix(GroupIndex, 0) = _deltaValues(_rowOffset)
                                End If
                            End If
                    End Select
                End If
                ' The column 0 range is the column 0 sigma times _baseCenter, and the column 0
                ' standard deviation is that sigma times _centerLine, or the sigma itself when
                ' _resultCount is 1.
                _matrixB(GroupIndex, 0) = _correlationMatrix(GroupIndex, 0) * _baseCenter
                If _resultCount = 1 Then
                    _rotationMatrix(GroupIndex, 0) = _correlationMatrix(GroupIndex, 0)
                Else
                    _rotationMatrix(GroupIndex, 0) = _correlationMatrix(GroupIndex, 0) * _centerLine
                End If

                ' Column 0 of the mean is filled in batch 1 only: 0 when FixedMeanInt is 0,
                ' otherwise fixedxbar for StageType 0, or the segment's _cumulativeValues entry,
                ' with segments past _columnOffset reusing the last one.
                If _batchNumber = 1 Then
                    Select Case Parameters.FixedMeanInt
                        Case 0
                            _matrixD(GroupIndex, 0) = 0.0R

                        Case Else

                            If Parameters.StageType = 0 Then
                                _matrixD(GroupIndex, 0) = Parameters.fixedxbar
                            Else
                                If GroupIndex <= _columnOffset Then
                                    _matrixD(GroupIndex, 0) = _cumulativeValues(GroupIndex)
                                Else
                                    _matrixD(GroupIndex, 0) = _cumulativeValues(_columnOffset)
                                End If
                            End If
                    End Select
                End If

                AppHelpers.Tick()

                ' Column 0 is published first, then sigma estimates are derived: column 2 is
                ' average range over _baseCenter, column 3 is average SD over _centerLine, and
                ' column 1 is the pooled sigma for subgroup data, while for individuals it keeps
                ' the value set at the bias-factor step.
                SigmaTable(GroupIndex, 0) = _correlationMatrix(GroupIndex, 0)
                RangeFactors(GroupIndex, 0) = _matrixB(GroupIndex, 0)
                AltMeanTable(GroupIndex, 0) = _rotationMatrix(GroupIndex, 0)
                _centerTable(GroupIndex, 0) = _matrixD(GroupIndex, 0)
                _correlationMatrix(GroupIndex, 2) = _matrixB(GroupIndex, 2) / _baseCenter
                _correlationMatrix(GroupIndex, 3) = _rotationMatrix(GroupIndex, 3) / _centerLine
                If Parameters.MaxCount > 1 Then _correlationMatrix(GroupIndex, 1) = _rotationMatrix(GroupIndex, 1)
                For RunIndex = 1 To 3
                    SigmaTable(GroupIndex, RunIndex) = _correlationMatrix(GroupIndex, RunIndex)
                    AltMeanTable(GroupIndex, RunIndex) = _rotationMatrix(GroupIndex, RunIndex)
                    _centerTable(GroupIndex, RunIndex) = _matrixD(GroupIndex, RunIndex)
                    RangeFactors(GroupIndex, RunIndex) = _matrixB(GroupIndex, RunIndex)
                Next
            Next

            ' In batch 1 the working sigma in column 0 becomes the column chosen by ColumnIndex,
            ' and the working mean becomes the grand mean unless a fixed mean is set; SigmaTable
            ' and _centerTable still hold the original column 0 values.
            If _batchNumber = 1 Then
                For GroupIndex = 1 To GroupCount2
                    _correlationMatrix(GroupIndex, 0) = SigmaTable(GroupIndex, ColumnIndex)
                    If Parameters.FixedMeanInt = 0 Then
                        _matrixD(GroupIndex, 0) = _centerTable(GroupIndex, 1)
                    Else
                        _matrixD(GroupIndex, 0) = _centerTable(GroupIndex, 0)
                    End If
                Next
            End If


            ' In batch 2 with several segments the title gains one piece each time the segment
            ' changes between consecutive bars, carrying the number of bars before the change:
            ' segments 1,1,1,2,2 give one piece with 3. A change into or out of a negative segment
            ' also adds a piece.
            If _batchNumber = 2 Then
                If GroupCount2 > 1 Then

                    idum = 1
                    ' put same starting row info for each segment label
                    Dim lobs As Integer
                    For lobs = 1 To Parameters.obscount
                        If Bars(lobs).Segment <> idum Then
                            ngf = lobs - 1
                            ChartTitle = ChartTitle & StringTable2.GetText(50052) & ngf.ToString & StringTable2.GetText(820160)
                            idum = Bars(lobs).Segment
                        End If
                    Next
                Else
                    ' With a single segment the title is cleared.
                    ChartTitle = ""
                End If
            End If

            'Initial scaling
            Parameters.MAmin = 1.7E+308 : Parameters.MAmax = -1.7E+308
            ' The EWMA extremes are reset here together with the moving-average extremes, before
            ' any limit routine runs.
            Parameters.xewmamin = 1.7E+308 : Parameters.xewmamax = -1.7E+308
            Parameters.REWMAmin = 1.7E+308 : Parameters.REWMAmax = -1.7E+308
            _majorRulerIndex = 1
            ' CountRunExceptions runs once with ChartType 1 after the spec bands and once with
            ' ChartType 0 after the limits, and ChartType is left at 0 for ComputeControlLimits
            ' and for any code after this method.
            Parameters.ChartType = 1
            CalculateSpecBands()
            CountRunExceptions()
            Parameters.ChartType = 0
            CalculateLimits()
            CountRunExceptions()
            ComputeControlLimits()

        End Sub

    End Class
End Namespace
