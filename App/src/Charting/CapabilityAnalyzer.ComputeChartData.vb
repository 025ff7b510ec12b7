' Gathers subgroup or individual observations from the data grid or from wide-format variables,
' computes each row's mean, range and standard deviation, and sums them by segment to set the
' starting center lines and sigma estimates for the mean, range, s and individuals charts. Row
' limits come first, then every per-segment array is sized, then one of two nearly identical
' reading loops fills _observations and the segment totals. Observations count toward segment
' totals only when their row lies inside a calculation segment. A second loop turns the totals
' into means, average ranges and pooled sigmas in columns 0 to 3 of the estimate tables. The
' limit, run-rule, capability and CUSUM steps then run in a fixed order on the shared fields.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer
    Private Sub ComputeChartData()
#Region "Xbar-R"
        Dim row, currentSegment, obsNum, prevObs As Integer

        ' Both row sets are prepared first so the merged First and Last below take the lower start
        ' and the higher end of the calculation and chart rows, for example calculation rows 5 to
        ' 50 and chart rows 1 to 40 give First 1 and Last 50.
        ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.CalcRows)
        ControlChartHelpers.ComputeRowRange(_chartParams.RowStop, _chartParams.ChartRows)
        _chartParams.First = _chartParams.CalcRows.First
        _chartParams.Last = _chartParams.CalcRows.Last
        If _chartParams.ChartRows.Last > _chartParams.Last Then _chartParams.Last = _chartParams.ChartRows.Last
        If _chartParams.ChartRows.First < _chartParams.First Then _chartParams.First = _chartParams.ChartRows.First
        ' An empty or reversed span stops here with caption 116 in _errorMessage, before any array
        ' is sized.
        If _chartParams.Last <= _chartParams.First Then
            _errorMessage = _captions(116) : Exit Sub
        End If
        ' InputType 0 is the grid layout with one subgroup per row, so the subgroup size fixes the
        ' number of values read per row.
        If _chartParams.InputType = 0 Then
            CalculateSubgroupSizes()
            BuildChartGrid()
            _chartParams.NumVars = _chartParams.SubgroupSize
        End If

        _segmentCount2 = _chartParams.CalcRows.NumSegments
        ' Segment arrays are indexed from 1 to the segment count, and the tables with a second
        ' dimension hold four estimate columns, 0 to 3, filled in the segment loop further down.
        ReDim _segmentMeans(_segmentCount2), _segmentSizes(_segmentCount2), _segmentSumSquares(_segmentCount2), _columnOrder(_segmentCount2), _offsetArray(_segmentCount2), _centerFactorTable(_segmentCount2, 3), _initialRangeLimits(_segmentCount2, 3), _matrixC(_segmentCount2, 3), _toleranceArray(_segmentCount2), _covarianceMatrix(_segmentCount2, 3), _correlationMatrix(_segmentCount2, 3), _inverseMatrix(_segmentCount2, 3), _segmentSigmas(_segmentCount2, 3), _trimmedSigmas(_segmentCount2, 3), _angleArray(_segmentCount2), _upperArray(_segmentCount2), _lowerArray(_segmentCount2)
        ' These two tables are reallocated only on the first level, so on other levels their
        ' earlier contents survive, and every later write to them checks _levelCount the same way.
        If _levelCount = 1 Then
            ReDim _initialSigmas(_segmentCount2, 3), _initialMeans(_segmentCount2, 3)
        End If

        ReDim _rawArray(_segmentCount2), _midArray(_segmentCount2)
        ReDim _segmentCenters(_segmentCount2, 3), _trimmedCenters(_segmentCount2, 3), _pairIndices(_segmentCount2), _pairCounts(_segmentCount2)
        ' _residualSeries holds the current row's values by variable position so the squared
        ' deviations can be taken after the subgroup mean is known.
        ReDim _residualSeries(_chartParams.NumVars), _chartParams.mincount(_segmentCount2)
        ReDim _chartParams.XCenter(_segmentCount2), _chartParams.XSigma(_segmentCount2), _chartParams.arbar(_segmentCount2), _chartParams.axbar(_segmentCount2), _chartParams.brbar(_segmentCount2), _chartParams.bxbar(_segmentCount2), _chartParams.rcenter(_segmentCount2), _chartParams.rsigma(_segmentCount2), _chartParams.Mean(_segmentCount2), _chartParams.Sigma(_segmentCount2), _chartParams.capcount(_segmentCount2), _chartParams.cl3Lower(_segmentCount2), _chartParams.cl3upper(_segmentCount2), _chartParams.cl4lower(_segmentCount2), _chartParams.cl4upper(_segmentCount2), _chartParams.PrcntUs(_segmentCount2), _chartParams.PrcntLs(_segmentCount2)
        ReDim _chartParams.bin(_segmentCount2, 7), _chartParams.bincount(_segmentCount2, 7)
        ReDim _chartParams.cpk1(_segmentCount2), _chartParams.cpk2(_segmentCount2), _chartParams.cpk(_segmentCount2), _chartParams.CpValues(_segmentCount2), _chartParams.ztarget(_segmentCount2), _chartParams.zlower(_segmentCount2), _chartParams.zupper(_segmentCount2), _chartParams.cpLower(_segmentCount2), _chartParams.cpUpper(_segmentCount2), _chartParams.cpkLower(_segmentCount2), _chartParams.cpkUpper(_segmentCount2)
        ReDim _chartParams.Freq(_segmentCount2, 10), _chartParams.xbarLow(_segmentCount2), _chartParams.xbarUp(_segmentCount2), _chartParams.sbarLow(_segmentCount2), _chartParams.sbarUp(_segmentCount2), _chartParams.rbarLow(_segmentCount2), _chartParams.rbarUp(_segmentCount2), _chartParams.Count(_segmentCount2), _binIndices(_segmentCount2), _selectedIndices(_segmentCount2), _excludedIndices(_segmentCount2)
        _capacity = 1000
        _cycleCount = 0
        ReDim _baselineValues(_capacity)
        ' Running extremes for the range, mean and standard deviation plots start at the far ends
        ' of the Double range.
        _rangePlotMin = 1.7E+308
        _rangePlotMax = -1.7E+308
        _meanPlotMin = _rangePlotMin
        _meanPlotMax = _rangePlotMax
        _traceValue = 1.7E+308
        _determinant = -1.7E+308

        ' mincount starts at the full number of variables and can only be lowered to the smallest
        ' non-empty subgroup of each segment.
        For _segmentIndex = 1 To _segmentCount2
            _chartParams.mincount(_segmentIndex) = _chartParams.NumVars
        Next

        _chartParams.MaxCount = 0
        _valueMax = -1.7E+308
        _valueMin = 1.7E+308

        With _panelForm
            RichTextHelper.AppendNote(.RichTextBox_Notes, _captions(34))
        End With

        ' Grid branch: each of the _controlLimitCount rows is one candidate subgroup, and
        ' _observations gets at most one entry per row.
        If _chartParams.InputType = 0 Then
            ReDim _rawValues(_chartParams.SubgroupSize)
            _chartParams.obscount = 0
            ReDim _observations(_controlLimitCount)
            ReDim _headerNames(_controlLimitCount), _footerNames(_controlLimitCount)
            For row = 1 To _controlLimitCount
                ' A fresh flag array is made for each row before CollectMissingFlags fills it, so
                ' no flag carries over from the row before.
                ReDim _flagArray(_chartParams.SubgroupSize)
                ' Every 1000 rows the application is ticked and the row number is written to the
                ' notes box as progress.
                If row Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(874208) & row)
                End If
                ExportHelpers.CollectMissingFlags(row, _chartParams.SubgroupSize, _cells, _flagArray, _rawValues, _pageWidth)
                If _pageWidth <> 0 Then
                    ' A missing label variable lowers the count in _pageWidth by one, so a missing
                    ' label alone does not count against the row in the test that follows.
                    If _chartParams.LabelVar > 0 AndAlso _valueItems(_labelIndex).IsMissing Then
                        _pageWidth = _pageWidth - 1
                    End If
                End If
                ' A row becomes an observation only when _pageWidth is below the subgroup size,
                ' and the same value is kept in Missing.
                If _pageWidth < _chartParams.SubgroupSize Then
                    _chartParams.obscount = _chartParams.obscount + 1
                    _obsIndex = _chartParams.obscount
                    _observations(_chartParams.obscount).Row = row
                    _observations(_chartParams.obscount).Segment = -1
                    ' Segment search: later segments overwrite earlier ones, so with segments of
                    ' rows 1 to 10 and 11 to 20, row 15 ends as 2 and row 25 as -2; a negative
                    ' number marks a row past the end of that segment, and only positive numbers
                    ' feed the segment totals.
                    For _colorIndex = 1 To _chartParams.CalcRows.NumSegments
                        If _chartParams.CalcRows.rFirst(_colorIndex) <= row Then
                            If row <= _chartParams.CalcRows.RLast(_colorIndex) Then
                                _observations(_chartParams.obscount).Segment = _colorIndex
                            Else
                                _observations(_chartParams.obscount).Segment = -_colorIndex
                            End If
                        End If
                    Next
                    _segmentIndex = _observations(_chartParams.obscount).Segment
                    _observations(_chartParams.obscount).Missing = _pageWidth
                    ' The header label comes from the column after the subgroup values and falls
                    ' back to the row number when empty; the point label comes from the next
                    ' column and falls back to an empty string.
                    If _chartParams.LabelVar > 0 Then
                        _dataTitle = CStr(_cells(row, _chartParams.SubgroupSize + 1))
                        If _dataTitle > "" Then _headerNames(_chartParams.obscount) = _dataTitle Else _headerNames(_chartParams.obscount) = Format(row, "")
                    Else
                        _headerNames(_chartParams.obscount) = Format(row, "")
                    End If
                    If _chartParams.PointLabelVar > 0 Then
                        _dataTitle = CStr(_cells(row, _chartParams.SubgroupSize + 2))
                        If _dataTitle > "" Then _footerNames(_chartParams.obscount) = _dataTitle Else _footerNames(_chartParams.obscount) = ""
                    Else
                        _footerNames(_chartParams.obscount) = ""
                    End If
                    ' _medianValue collects the sum of the row's present values and is divided
                    ' into the mean after the loop, while _rowCount counts those values.
                    _rowCount = 0
                    _medianValue = 0.0#
                    _subgroupMin = 1.7E+308
                    _subgroupMax = -1.7E+308
                    ' RawData is first sized for every variable and then trimmed to the number of
                    ' present values, so it holds only real readings from index 1 up.
                    ReDim Preserve _observations(_obsIndex).RawData(_chartParams.NumVars)
                    For _colorIndex = 1 To _chartParams.NumVars
                        If Not _flagArray(_colorIndex) Then
                            _rawValue = CDbl(_rawValues(_colorIndex))
                            _residualSeries(_colorIndex) = _rawValue
                            MathHelper.UpdateMinMax(_rawValue, _valueMin, _valueMax)
                            MathHelper.UpdateMinMax(_rawValue, _subgroupMin, _subgroupMax)
                            _medianValue += _residualSeries(_colorIndex)
                            _rowCount = _rowCount + 1
                            _observations(_obsIndex).RawData(_rowCount) = _rawValue
                        End If
                    Next
                    _observations(_obsIndex).NumRawData = _rowCount
                    ReDim Preserve _observations(_obsIndex).RawData(_rowCount)
                    ' _subgroupMin and _subgroupMax are the subgroup minimum and maximum, reset high and low
                    ' for each row. Range is maximum minus minimum.
                    _observations(_obsIndex).Range = _subgroupMax - _subgroupMin
                    ' Segment totals: observation count, value count, value sum and range sum,
                    ' later divided into the grand mean and the average range.
                    If _segmentIndex > 0 Then
                        _chartParams.Count(_segmentIndex) += 1
                        _columnOrder(_segmentIndex) += _rowCount
                        _segmentCenters(_segmentIndex, 1) += _medianValue
                        _offsetArray(_segmentIndex) += _observations(_obsIndex).Range
                    End If

                    _observations(_obsIndex).Count = _rowCount
                    _medianValue /= _rowCount   'gives mean of subgroup
                    _observations(_obsIndex).xbar = _medianValue
                    ' Fields for the moving-average and EWMA charts are set to the -1.7E+308
                    ' marker this method uses for a missing value.
                    If _chartParams.ShowMA = 1 Then
                        _observations(_obsIndex).Ewmaxbar = -1.7E+308
                        _observations(_obsIndex).ExLimits.Upper = -1.7E+308
                        _observations(_obsIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _chartParams.ShowEwmaXbar = 1 Then
                        _observations(_obsIndex).Ewmaxbar = -1.7E+308
                        _observations(_obsIndex).ExLimits.Upper = -1.7E+308
                        _observations(_obsIndex).ExLimits.Lower = -1.7E+308
                    End If
                    If _chartParams.ShowEwmaR = 1 Then
                        _observations(_obsIndex).EwmaRbar = -1.7E+308
                        _observations(_obsIndex).ErLimits.Upper = -1.7E+308
                        _observations(_obsIndex).ErLimits.Lower = -1.7E+308
                    End If
                    MathHelper.UpdateMinMax(_observations(_obsIndex).Range, _rangePlotMin, _rangePlotMax)
                    MathHelper.UpdateMinMax(_observations(_obsIndex).xbar, _meanPlotMin, _meanPlotMax)

                    ' Only non-empty observations inside a segment can lower that segment's
                    ' mincount, while MaxCount and _binIndices track the largest subgroup size
                    ' overall and per segment.
                    If _rowCount > 0 And _segmentIndex > 0 Then
                        If _rowCount < _chartParams.mincount(_segmentIndex) Then _chartParams.mincount(_segmentIndex) = _rowCount
                    End If
                    If _rowCount > _chartParams.MaxCount Then _chartParams.MaxCount = _rowCount
                    If _segmentIndex > 0 AndAlso _rowCount > _binIndices(_segmentIndex) Then _binIndices(_segmentIndex) = _rowCount
                    ' _pairCounts counts every observation in the segment, and _pairIndices only
                    ' those with two or more values.
                    If _segmentIndex > 0 Then _pairCounts(_segmentIndex) = _pairCounts(_segmentIndex) + 1
                    ' For subgroups of two or more, a second pass over the same present values
                    ' adds each squared deviation from the mean to SSTotal, to the per-observation
                    ' sum and to the segment's _upperArray.
                    If _rowCount > 1 Then
                        If _segmentIndex > 0 Then _pairIndices(_segmentIndex) = _pairIndices(_segmentIndex) + 1
                        _labelCount = 0 : _observations(_obsIndex).StandardDeviation = 0.0#
                        For _colorIndex = 1 To _chartParams.NumVars
                            If Not _flagArray(_colorIndex) Then
                                _tolerance = (_residualSeries(_colorIndex) - _medianValue) : _tolerance *= _tolerance : _observations(_obsIndex).SSTotal += _tolerance
                                If _segmentIndex > 0 Then _upperArray(_segmentIndex) += _tolerance
                                _observations(_obsIndex).StandardDeviation += _tolerance
                                ' _labelCount is 0 only for the first present value, so
                                ' SsTotalCount and _lowerArray grow once per value after the
                                ' first, adding n minus 1 for a subgroup of n.
                                If _labelCount = 1 Then
                                    _observations(_obsIndex).SsTotalCount += 1
                                    If _segmentIndex > 0 Then _lowerArray(_segmentIndex) += 1
                                End If
                                _labelCount = 1   'Set to valid observation!
                            End If
                        Next
                        ' Subgroups whose values are all equal have a zero sum and are left out of
                        ' the pooled sums, degrees of freedom and sum of standard deviations,
                        ' though they still count in the segment's Count.
                        If _observations(_obsIndex).StandardDeviation > 0.0# Then
                            _observations(_obsIndex).StandardDeviation = Math.Sqrt(_observations(_obsIndex).StandardDeviation / (_rowCount - 1))    'subgroup standard deviation
                            ' s squared times (n minus 1) puts the sum of squares back, so the
                            ' segment pooled sigma is the square root of total squares over total
                            ' degrees of freedom; subgroups {1,3} and {2,4,6} give squares 2 and 8
                            ' over degrees 1 and 2, sqrt(10/3), about 1.83.
                            If _segmentIndex > 0 Then _midArray(_segmentIndex) = _midArray(_segmentIndex) + _observations(_obsIndex).StandardDeviation * _observations(_obsIndex).StandardDeviation * (_rowCount - 1)
                            If _segmentIndex > 0 Then _rawArray(_segmentIndex) = _rawArray(_segmentIndex) + (_rowCount - 1)   'degrees of freedom
                            MathHelper.UpdateMinMax(_observations(_obsIndex).StandardDeviation, _traceValue, _determinant)
                            If _segmentIndex > 0 Then _toleranceArray(_segmentIndex) += _observations(_obsIndex).StandardDeviation    'sums the standard deviations
                        End If
                    Else
                        ' Rows with at most one value feed the individuals totals only when the
                        ' first variable is present: count, sum and sum of squares of that value.
                        If Not _flagArray(1) Then
                            If _segmentIndex > 0 Then
                                _segmentSizes(_segmentIndex) = _segmentSizes(_segmentIndex) + 1
                                _segmentMeans(_segmentIndex) = _segmentMeans(_segmentIndex) + _residualSeries(1)
                                _segmentSumSquares(_segmentIndex) = _segmentSumSquares(_segmentIndex) + _residualSeries(1) * _residualSeries(1)
                            End If
                        End If
                    End If
                End If
            Next
        Else 'wideformat
            ' Wide-format branch: observations come straight from rows First to Last, so
            ' _observations is sized to Last as one row gives at most one observation.
            ReDim _rawValues(_decimalPlaces)
            _chartParams.obscount = 0
            ReDim _observations(_chartParams.Last)
            ReDim _headerNames(_chartParams.Last), _footerNames(_chartParams.Last)
            For _currentRow = _chartParams.First To _chartParams.Last
                If _currentRow Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
                End If
                ' A row is read only when TryAdvance accepts it and RowInUse reports it in use for
                ' these chart settings.
                If ConditionChecker.TryAdvance(_currentRow) Then
                    _isReady = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
                    If _isReady Then
                        ExportHelpers.ApplyRowValues(_currentRow, _labelIndex, _valueItems, _rawValues, _pageWidth)
                        If _pageWidth <> 0 Then
                            If _chartParams.LabelVar > 0 AndAlso _valueItems(_labelIndex).IsMissing Then
                                _pageWidth = _pageWidth - 1
                            End If
                        End If
                        ' The test is against NumVars here, since each variable is one member of
                        ' the subgroup.
                        If _pageWidth < _chartParams.NumVars Then
                            _chartParams.obscount = _chartParams.obscount + 1
                            _obsIndex = _chartParams.obscount
                            _observations(_chartParams.obscount).Row = _currentRow
                            _observations(_chartParams.obscount).Segment = -1
                            ' Same segment search as in the grid branch: a positive number for a
                            ' row inside a segment, a negative one past its end.
                            For _colorIndex = 1 To _chartParams.CalcRows.NumSegments
                                If _chartParams.CalcRows.rFirst(_colorIndex) <= _currentRow Then
                                    If _currentRow <= _chartParams.CalcRows.RLast(_colorIndex) Then
                                        _observations(_chartParams.obscount).Segment = _colorIndex
                                    Else
                                        _observations(_chartParams.obscount).Segment = -_colorIndex
                                    End If
                                End If
                            Next
                            _segmentIndex = _observations(_chartParams.obscount).Segment
                            _observations(_chartParams.obscount).Missing = _pageWidth
                            ' In this layout both labels are read from the row's values at the
                            ' label variable positions.
                            If _chartParams.LabelVar > 0 Then
                                _dataTitle = CStr(_rawValues(_chartParams.LabelVar))
                                If _dataTitle > "" Then _headerNames(_chartParams.obscount) = _dataTitle Else _headerNames(_chartParams.obscount) = Format(_currentRow, "")
                            Else
                                _headerNames(_chartParams.obscount) = Format(_currentRow, "")
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                _dataTitle = CStr(_rawValues(_chartParams.PointLabelVar))
                                If _dataTitle > "" Then _footerNames(_chartParams.obscount) = _dataTitle Else _footerNames(_chartParams.obscount) = ""
                            Else
                                _footerNames(_chartParams.obscount) = ""
                            End If
                            _rowCount = 0
                            _medianValue = 0.0#
                            _subgroupMin = 1.7E+308
                            _subgroupMax = -1.7E+308
                            ReDim Preserve _observations(_obsIndex).RawData(_chartParams.NumVars)
                            ' Each variable's value is looked up through its VarNo in the row's
                            ' values but stored by its position in _residualSeries, which the
                            ' deviation pass below relies on.
                            For _colorIndex = 1 To _chartParams.NumVars
                                If Not _valueItems(_colorIndex).IsMissing Then
                                    _rawValue = CDbl(_rawValues(_valueItems(_colorIndex).VarNo))
                                    _residualSeries(_colorIndex) = _rawValue
                                    MathHelper.UpdateMinMax(_rawValue, _valueMin, _valueMax)
                                    MathHelper.UpdateMinMax(_rawValue, _subgroupMin, _subgroupMax)
                                    _medianValue += _residualSeries(_colorIndex)
                                    _rowCount = _rowCount + 1
                                    _observations(_obsIndex).RawData(_rowCount) = _rawValue
                                End If
                            Next
                            _observations(_obsIndex).NumRawData = _rowCount
                            ReDim Preserve _observations(_obsIndex).RawData(_rowCount)
                            _observations(_obsIndex).Range = _subgroupMax - _subgroupMin
                            ' Totals and per-observation statistics below repeat the grid branch
                            ' step for step, so a change to one branch must also go into the
                            ' other.
                            If _segmentIndex > 0 Then
                                _chartParams.Count(_segmentIndex) += 1
                                _columnOrder(_segmentIndex) += _rowCount
                                _segmentCenters(_segmentIndex, 1) += _medianValue
                                _offsetArray(_segmentIndex) += _observations(_obsIndex).Range
                            End If
                            _observations(_obsIndex).Count = _rowCount
                            _medianValue /= _rowCount   'gives mean of subgroup
                            _observations(_obsIndex).xbar = _medianValue
                            If _chartParams.ShowMA = 1 Then
                                _observations(_obsIndex).Ewmaxbar = -1.7E+308
                                _observations(_obsIndex).ExLimits.Upper = -1.7E+308
                                _observations(_obsIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaXbar = 1 Then
                                _observations(_obsIndex).Ewmaxbar = -1.7E+308
                                _observations(_obsIndex).ExLimits.Upper = -1.7E+308
                                _observations(_obsIndex).ExLimits.Lower = -1.7E+308
                            End If
                            If _chartParams.ShowEwmaR = 1 Then
                                _observations(_obsIndex).EwmaRbar = -1.7E+308
                                _observations(_obsIndex).ErLimits.Upper = -1.7E+308
                                _observations(_obsIndex).ErLimits.Lower = -1.7E+308
                            End If
                            MathHelper.UpdateMinMax(_observations(_obsIndex).Range, _rangePlotMin, _rangePlotMax)
                            MathHelper.UpdateMinMax(_observations(_obsIndex).xbar, _meanPlotMin, _meanPlotMax)
                            If _rowCount > 0 And _segmentIndex > 0 Then
                                If _rowCount < _chartParams.mincount(_segmentIndex) Then _chartParams.mincount(_segmentIndex) = _rowCount
                            End If
                            If _rowCount > _chartParams.MaxCount Then _chartParams.MaxCount = _rowCount
                            If _segmentIndex > 0 AndAlso _rowCount > _binIndices(_segmentIndex) Then _binIndices(_segmentIndex) = _rowCount
                            If _segmentIndex > 0 Then _pairCounts(_segmentIndex) += 1
                            ' Squared deviations, n minus 1 counts and the pooled sums are built
                            ' exactly as in the grid branch.
                            If _rowCount > 1 Then
                                If _segmentIndex > 0 Then _pairIndices(_segmentIndex) = _pairIndices(_segmentIndex) + 1
                                _labelCount = 0 : _observations(_obsIndex).StandardDeviation = 0.0#
                                For _colorIndex = 1 To _chartParams.NumVars
                                    If Not _valueItems(_colorIndex).IsMissing Then
                                        _tolerance = (_residualSeries(_colorIndex) - _medianValue) : _tolerance *= _tolerance : _observations(_obsIndex).SSTotal += _tolerance
                                        If _segmentIndex > 0 Then _upperArray(_segmentIndex) += _tolerance
                                        _observations(_obsIndex).StandardDeviation += _tolerance
                                        If _labelCount = 1 Then
                                            _observations(_obsIndex).SsTotalCount += 1
                                            If _segmentIndex > 0 Then _lowerArray(_segmentIndex) += 1
                                        End If
                                        _labelCount = 1   'Set to valid observation!
                                    End If
                                Next
                                If _observations(_obsIndex).StandardDeviation > 0.0# Then
                                    _observations(_obsIndex).StandardDeviation = Math.Sqrt(_observations(_obsIndex).StandardDeviation / (_rowCount - 1))    'subgroup standard deviation
                                    If _segmentIndex > 0 Then _midArray(_segmentIndex) = _midArray(_segmentIndex) + _observations(_obsIndex).StandardDeviation * _observations(_obsIndex).StandardDeviation * (_rowCount - 1)
                                    If _segmentIndex > 0 Then _rawArray(_segmentIndex) = _rawArray(_segmentIndex) + (_rowCount - 1)   'degrees of freedom
                                    MathHelper.UpdateMinMax(_observations(_obsIndex).StandardDeviation, _traceValue, _determinant)
                                    If _segmentIndex > 0 Then _toleranceArray(_segmentIndex) += _observations(_obsIndex).StandardDeviation    'sums the standard deviations
                                End If
                            Else
                                ' One-value rows feed the individuals totals only when the first
                                ' variable is present.
                                If Not _valueItems(1).IsMissing Then
                                    If _segmentIndex > 0 Then
                                        _segmentSizes(_segmentIndex) = _segmentSizes(_segmentIndex) + 1
                                        _segmentMeans(_segmentIndex) = _segmentMeans(_segmentIndex) + _residualSeries(1)
                                        _segmentSumSquares(_segmentIndex) = _segmentSumSquares(_segmentIndex) + _residualSeries(1) * _residualSeries(1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' For each segment the lowest and highest row of its observations are found, counting rows
        ' past the segment's end through the absolute value; for example rows 4, 9 and 12 tagged 1
        ' or -1 give 4 in _groupIds and 12 in _sortOrder.
        If _sectionTotal <> 0 Then
            ReDim _groupIds(_segmentCount2)
            For _segmentIndex = 1 To _segmentCount2
                _groupIds(_segmentIndex) = _chartParams.Last
            Next
            ReDim _sortOrder(_segmentCount2)
            For _obsIndex = 1 To _chartParams.obscount
                _segmentIndex = Math.Abs(_observations(_obsIndex).Segment)
                If _segmentIndex > 0 Then
                    _currentRow = _observations(_obsIndex).Row
                    If _currentRow > _sortOrder(_segmentIndex) Then _sortOrder(_segmentIndex) = _currentRow 'highest
                    If _currentRow < _groupIds(_segmentIndex) Then _groupIds(_segmentIndex) = _currentRow 'lowest
                End If
            Next
        End If
        AppHelpers.Tick()
        ' With no observation, or none holding a value, caption 117 is set and the method stops
        ' before any limit is computed.
        If _chartParams.MaxCount <= 0 Or _chartParams.obscount < 1 Then
            _errorMessage = _captions(117) : Exit Sub
        End If
        ' _observations is trimmed to the observations actually kept, so later loops can run to
        ' its upper bound.
        ReDim Preserve _observations(_chartParams.obscount)
        For _segmentIndex = 1 To _segmentCount2    'computes x-bar limits and control limits.
            ' Individual values use the factors for n = 2, since a moving range spans two points;
            ' these factors do not depend on the segment, so each pass gets the same values.
            If _chartParams.MaxCount > 1 Then
                _labelOffset = MathHelper2.GetRangeFactor(_chartParams.MaxCount, _valuesArray)
                _d3Factor = MathHelper2.GetD3Factor(_chartParams.MaxCount, _sigmaFactors)
                _countCorrection = MathHelper2.GetBiasFactor(_chartParams.MaxCount)
                _chartParams.FirstMeanConstant = MathHelper2.GetF1Factor(_chartParams.MaxCount, _countCorrection)
            Else
                _labelOffset = MathHelper2.GetRangeFactor(2, _valuesArray)
                _d3Factor = MathHelper2.GetD3Factor(2, _sigmaFactors)
                _countCorrection = MathHelper2.GetBiasFactor(2.0#)
                _chartParams.FirstMeanConstant = MathHelper2.GetF1Factor(2, _countCorrection)
            End If
            ' _angleArray gets total squared deviations over total n minus 1 of the segment; with
            ' one degree of freedom or fewer both it and the pooled sigma in column 1 are set to
            ' zero.
            If _lowerArray(_segmentIndex) > 1.0# Then
                _angleArray(_segmentIndex) = _upperArray(_segmentIndex) / _lowerArray(_segmentIndex)
                If _levelCount = 1 Then
                    _initialSigmas(_segmentIndex, 1) = If(_rawArray(_segmentIndex) > 0, Math.Sqrt(_midArray(_segmentIndex) / _rawArray(_segmentIndex)), 0.0#)    'sigma-hat
                End If
            Else
                _angleArray(_segmentIndex) = 0.0#
                _initialSigmas(_segmentIndex, 1) = 0.0#
            End If
            ' Individuals case: the moving range runs over all observations in order, across
            ' segment boundaries, and is rebuilt the same way on each pass of the segment loop.
            ' The first observation gets the −1.7E+308 marker. Example: means 5, 7 and 4 give
            ' ranges 2 and 3, so _averageMovingRange is 2.5.
            If _chartParams.MaxCount = 1 Then
                _chartParams.RangeChart = 0
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(133))
                _movingRangeCount = 0 : _movingRangeSum = 0.0#
                _previousXbar = -1.7E+308
                For _obsIndex = 1 To _chartParams.obscount
                    If _obsIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _obsIndex)
                    End If
                    _currentXbar = _observations(_obsIndex).xbar
                    If _previousXbar <> -1.7E+308 And _currentXbar <> -1.7E+308 Then
                        _movingRangeCount += 1
                        _observations(_obsIndex).Range = Math.Abs(_previousXbar - _currentXbar)
                        MathHelper.UpdateMinMax(_observations(_obsIndex).Range, _rangePlotMin, _rangePlotMax)
                        _movingRangeSum = _movingRangeSum + _observations(_obsIndex).Range
                    Else
                        _observations(_obsIndex).Range = -1.7E+308
                    End If
                    If _currentXbar <> -1.7E+308 Then _previousXbar = _currentXbar
                Next
                AppHelpers.Tick()
                ' With fewer than two usable observations no moving range exists and the average
                ' falls back to zero.
                If _movingRangeCount > 0 Then _averageMovingRange = _movingRangeSum / _movingRangeCount Else _averageMovingRange = 0.0#
            End If
            ' Grand mean weighted by values rather than by subgroups: subgroups {1,3} and {2,4,6}
            ' give 16 over 5 values, 3.2; all three mean columns start from it.
            If _columnOrder(_segmentIndex) > 0 Then
                _initialMeans(_segmentIndex, 1) = _segmentCenters(_segmentIndex, 1) / _columnOrder(_segmentIndex)
                _initialMeans(_segmentIndex, 2) = _initialMeans(_segmentIndex, 1)
                _initialMeans(_segmentIndex, 3) = _initialMeans(_segmentIndex, 1)
            End If
            ' Subgroup data: range columns take the average range, for example ranges 2 and 4 give
            ' 3, column 3 takes the average subgroup standard deviation over Count, and column 1
            ' the pooled sigma.
            If _chartParams.Count(_segmentIndex) > 0 Then
                If _chartParams.MaxCount > 1 Then
                    _initialRangeLimits(_segmentIndex, 2) = _offsetArray(_segmentIndex) / _chartParams.Count(_segmentIndex)
                    _initialRangeLimits(_segmentIndex, 3) = _initialRangeLimits(_segmentIndex, 2)
                    _initialRangeLimits(_segmentIndex, 1) = _initialRangeLimits(_segmentIndex, 2)
                    _correlationMatrix(_segmentIndex, 3) = _toleranceArray(_segmentIndex) / _chartParams.Count(_segmentIndex)
                    _correlationMatrix(_segmentIndex, 2) = _correlationMatrix(_segmentIndex, 3)
                    _correlationMatrix(_segmentIndex, 1) = _initialSigmas(_segmentIndex, 1)
                Else
                    _initialRangeLimits(_segmentIndex, 2) = _averageMovingRange
                    _initialRangeLimits(_segmentIndex, 3) = _averageMovingRange
                    _initialRangeLimits(_segmentIndex, 1) = _averageMovingRange
                    _correlationMatrix(_segmentIndex, 3) = 0.0#
                    _correlationMatrix(_segmentIndex, 2) = 0.0#
                    If _segmentSizes(_segmentIndex) > 1 Then
                        _segmentMeans(_segmentIndex) = _segmentMeans(_segmentIndex) / _segmentSizes(_segmentIndex)
                        _correlationMatrix(_segmentIndex, 1) = (_segmentSumSquares(_segmentIndex) - _segmentMeans(_segmentIndex) * _segmentMeans(_segmentIndex) * _segmentSizes(_segmentIndex)) / (_segmentSizes(_segmentIndex) - 1)
                        ' A small negative result from rounding is set to zero before the square
                        ' root.
                        If _correlationMatrix(_segmentIndex, 1) < 0.0# Then _correlationMatrix(_segmentIndex, 1) = 0.0#
                        _correlationMatrix(_segmentIndex, 1) = Math.Sqrt(_correlationMatrix(_segmentIndex, 1))
                        _biasCorrection = MathHelper2.GetBiasFactor(_segmentSizes(_segmentIndex))
                        ' The pooled sigma in column 1 becomes that standard deviation divided by
                        ' the GetBiasFactor value for the segment's count.
                        _initialSigmas(_segmentIndex, 1) = _correlationMatrix(_segmentIndex, 1) / _biasCorrection
                    End If
                End If
            End If
            ' _chartType picks which sigma column is copied into column 0 after this loop: 2 from
            ' the average range when RangeChart is 0, which includes individuals, 3 from the
            ' average s, 1 from the pooled sigma, and 0 keeps the fixed or staged sigma.
            Select Case _iterationLimit
                Case 0
                    If _chartParams.RangeChart = 0 Then _chartType = 2 Else _chartType = 3
                Case 1
                    _chartType = 1
                Case 2, 3
                    _chartType = 0
            End Select
            _plotLeft = _countCorrection
            _chartParams.ThirdMeanConstant = _d3Factor
            _cursorY = _labelOffset
            ' Column 0 of the sigma table holds the given sigma: zero when _sampleSize is 0,
            ' FixedSigma for a single stage, otherwise the per-segment fitted entry, with segments
            ' past _footerRow taking the entry at _headerRow.
            If _levelCount = 1 Then
                If _sampleSize = 0 Then
                    _initialSigmas(_segmentIndex, 0) = 0.0#
                ElseIf _chartParams.StageType = 0 Then
                    _initialSigmas(_segmentIndex, 0) = _chartParams.FixedSigma
                Else
                    If _segmentIndex <= _footerRow Then
                        _initialSigmas(_segmentIndex, 0) = _fittedArray(_segmentIndex)
                    Else
                        _initialSigmas(_segmentIndex, 0) = _fittedArray(_headerRow)
                    End If
                End If
            End If
            ' Column 0 of the range and s tables is scaled from that given sigma by the range
            ' factor and, unless _topMargin is 1, by the GetBiasFactor value.
            _initialRangeLimits(_segmentIndex, 0) = _initialSigmas(_segmentIndex, 0) * _cursorY
            If _topMargin = 1 Then
                _correlationMatrix(_segmentIndex, 0) = _initialSigmas(_segmentIndex, 0)
            Else
                _correlationMatrix(_segmentIndex, 0) = _initialSigmas(_segmentIndex, 0) * _plotLeft
            End If
            ' The given center in column 0 is zero without a fixed mean, fixedxbar for a single
            ' stage, otherwise the per-segment entry, with segments past _headerRow taking the
            ' entry at _headerRow.
            If _levelCount = 1 Then
                If _chartParams.FixedMeanInt = 0 Then
                    _initialMeans(_segmentIndex, 0) = 0.0#
                ElseIf _chartParams.StageType = 0 Then
                    _initialMeans(_segmentIndex, 0) = _chartParams.fixedxbar
                Else
                    If _segmentIndex <= _headerRow Then
                        _initialMeans(_segmentIndex, 0) = _residualArray(_segmentIndex)
                    Else
                        _initialMeans(_segmentIndex, 0) = _residualArray(_headerRow)
                    End If
                End If
            End If
            AppHelpers.Tick()
            ' The working tables take a copy of all four columns; column 1 of _segmentCenters,
            ' which so far held the running sum of values, is overwritten here by the mean.
            _segmentSigmas(_segmentIndex, 0) = _initialSigmas(_segmentIndex, 0)
            _centerFactorTable(_segmentIndex, 0) = _initialRangeLimits(_segmentIndex, 0)
            _covarianceMatrix(_segmentIndex, 0) = _correlationMatrix(_segmentIndex, 0)
            _segmentCenters(_segmentIndex, 0) = _initialMeans(_segmentIndex, 0)
            ' Sigma estimates from the averages: average range over the range factor in column 2
            ' and average s over the GetBiasFactor value in column 3.
            _initialSigmas(_segmentIndex, 2) = _initialRangeLimits(_segmentIndex, 2) / _cursorY
            _initialSigmas(_segmentIndex, 3) = _correlationMatrix(_segmentIndex, 3) / _plotLeft
            ' For subgroup data column 1 is reset to the pooled sigma, while for individuals it
            ' keeps the bias-corrected value set above.
            If _chartParams.MaxCount > 1 Then _initialSigmas(_segmentIndex, 1) = _correlationMatrix(_segmentIndex, 1)
            For _colorIndex = 1 To 3
                _segmentSigmas(_segmentIndex, _colorIndex) = _initialSigmas(_segmentIndex, _colorIndex)
                _covarianceMatrix(_segmentIndex, _colorIndex) = _correlationMatrix(_segmentIndex, _colorIndex)
                _segmentCenters(_segmentIndex, _colorIndex) = _initialMeans(_segmentIndex, _colorIndex)
                _centerFactorTable(_segmentIndex, _colorIndex) = _initialRangeLimits(_segmentIndex, _colorIndex)
            Next
        Next
        ' On the first level the chosen sigma column becomes column 0, and column 0 of the means
        ' takes the grand mean unless a fixed mean was given.
        If _levelCount = 1 Then
            For _segmentIndex = 1 To _segmentCount2
                _initialSigmas(_segmentIndex, 0) = _segmentSigmas(_segmentIndex, _chartType)
                If _chartParams.FixedMeanInt = 0 Then
                    _initialMeans(_segmentIndex, 0) = _segmentCenters(_segmentIndex, 1)
                Else
                    _initialMeans(_segmentIndex, 0) = _segmentCenters(_segmentIndex, 0)
                End If
            Next
        End If
        ' On level 2 with several segments, each change of Segment between consecutive
        ' observations appends a text piece holding the number of the last observation before the
        ' change; segments 1, 1, 2 append 2.
        If _levelCount = 2 Then
            If _segmentCount2 > 1 Then
                currentSegment = 1
                For obsNum = 1 To _chartParams.obscount
                    If _observations(obsNum).Segment <> currentSegment Then
                        prevObs = obsNum - 1
                        _outputName = _outputName & StringTable2.GetText(50052) & prevObs.ToString() & StringTable2.GetText(820160)
                        currentSegment = _observations(obsNum).Segment
                    End If
                Next
            Else
                _outputName = ""
            End If
        End If
        ' Moving-average and EWMA extremes are reset to the far ends of the Double range before
        ' the later steps.
        _chartParams.MAmin = 1.7E+308
        _chartParams.MAmax = -1.7E+308
        _chartParams.xewmamin = 1.7E+308
        _chartParams.xewmamax = -1.7E+308
        _chartParams.REWMAmin = 1.7E+308
        _chartParams.REWMAmax = -1.7E+308
        _rulerCount2 = 1
        ' Limits and run rules are evaluated first with ChartType 1 and then again with ChartType
        ' 0, and this order of calls, with capability and CUSUM last, runs on the fields filled
        ' above.
        _chartParams.ChartType = 1
        ComputeSpecLimits()
        EvaluateRunExceptions()
        _chartParams.ChartType = 0
        ComputeChartLimits()
        EvaluateRunExceptions()
        ComputeControlLimits()
        RunCapabilityAnalysis()
        ComputeCusumStatistics()
#End Region
    End Sub
End Class
End Namespace
