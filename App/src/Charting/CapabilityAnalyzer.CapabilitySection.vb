' Writes the capability part of a chart report for the segment picked by _segmentIndex, as two
' tables sent through ReportPrinter into _heType. The first table takes limits, spec values, z
' values, out-of-spec percentages and capability indices from _chartParams, followed by a line
' with the count, sigma and _alpha. The second compares each of seven classes' observed frequency
' with an expected count from MathHelper2.NormalCdf, pools classes into a running statistic, and
' derives degrees of freedom and a p-value. It ends with three result lines that each compare a
' probability to _alpha. Each table is started by PrintReport, sets ColumnCount, is positioned
' with SetPosition, gets a label, is registered with AddSection and takes tabs from _rulers before
' its rows, and is followed by Commit.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer

        Private Sub WriteCapabilitySection()
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(139))
            _heType.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
            ' The first table is laid out on 12 columns; the second switches to 15 before its
            ' label is written.
            Tolerances.PageLayout.ColumnCount = 12
            AppHelpers.Tick()
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ' The same caption-plus-_currentLabel text is passed for both label arguments.
            ReportPrinter.WriteLabel(_captions(139) + _currentLabel, _captions(139) + _currentLabel, 0, _heType)
            ReportPrinter.AddSection(126, 139, _rulerCount, _sectionList)
            ReportPrinter.ApplyTabsToSelection(_rulers(3), _heType)
            ReportPrinter.WriteCell(_captions(100), 0, _captions(7), 0, _captions(101), 0, _captions(8), 0, _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ReportPrinter.ApplyTabsToSelection(_rulers(3), _heType)
            ' Each row holds a caption, then lower limit, mean and upper limit from the cl3 and
            ' cl4 arrays at _segmentIndex, under the four headings just written.
            ReportPrinter.WriteCell(_captions(50), 0, _chartParams.cl3Lower(_segmentIndex), _decimalDigits, _chartParams.Mean(_segmentIndex), _decimalDigits, _chartParams.cl3upper(_segmentIndex), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_captions(75), 0, _chartParams.cl4lower(_segmentIndex), _decimalDigits, _chartParams.Mean(_segmentIndex), _decimalDigits, _chartParams.cl4upper(_segmentIndex), _decimalDigits, _heType)
            ' A fresh array leaves its elements as Nothing, so a spec value whose flag is not -1
            ' (True) is passed as Nothing and its cell stays empty; only elements 1 to 3 are used.
            _cellValues = New Object(6) {}
            If _chartParams.LowerSpecFlag = -1 Then _cellValues(1) = _chartParams.LowerSpec
            If _chartParams.TargetFlag = -1 Then _cellValues(2) = _chartParams.Target
            If _chartParams.UpperSpecFlag = -1 Then _cellValues(3) = _chartParams.UpperSpec
            ReportPrinter.WriteCell(_captions(40), 0, _cellValues(1), _decimalDigits, _cellValues(2), _decimalDigits, _cellValues(3), _decimalDigits, _heType)
            ' The z, percent and index rows turn their numbers into text with one shared format
            ' string before writing; the percent and Cpk1/Cpk2 rows pass an empty string for the
            ' middle column because they have only lower and upper values.
            ReportPrinter.WriteCell(_captions(41), 0, FormatHelpers.FormatNumber(_chartParams.zlower(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.ztarget(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.zupper(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_captions(42), 0, FormatHelpers.FormatNumber(_chartParams.PrcntLs(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, "", 0, FormatHelpers.FormatNumber(_chartParams.PrcntUs(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_captions(43), 0, FormatHelpers.FormatNumber(_chartParams.Cpk1(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, "", 0, FormatHelpers.FormatNumber(_chartParams.Cpk2(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_captions(44), 0, FormatHelpers.FormatNumber(_chartParams.cpLower(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.CpValues(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.cpUpper(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, _heType)
            ReportPrinter.WriteCell(_captions(45), 0, FormatHelpers.FormatNumber(_chartParams.cpkLower(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.Cpk(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, FormatHelpers.FormatNumber(_chartParams.cpkUpper(_segmentIndex), ResourceStrings.GetString(802553)), _decimalDigits, _heType)
            ' The summary joins the count, sigma and _alpha with resource-string separators into
            ' _dataTitle, which is reused as a scratch string for every later result line.
            _dataTitle = _captions(38) & ResourceStrings.GetString(519221) & Format(_chartParams.capcount(_segmentIndex), ResourceStrings.GetString(1))
            ' A nonzero _decimalDigits narrows Sigma to Single before formatting; zero formats the
            ' value as stored.
            If _decimalDigits Then
                _dataTitle = _dataTitle & ResourceStrings.GetString(875207) & Format(CType(_chartParams.Sigma(_segmentIndex), Single), ResourceStrings.GetString(1))
            Else
                _dataTitle = _dataTitle & ResourceStrings.GetString(875207) & Format(_chartParams.Sigma(_segmentIndex), ResourceStrings.GetString(1))
            End If

            _dataTitle = _dataTitle & ResourceStrings.GetString(271949) & _captions(102) & ResourceStrings.GetString(519221) & FormatHelpers.FormatNumber(_alpha, ResourceStrings.GetString(802553))
            ReportPrinter.WriteCell(_dataTitle, 0, _heType)

            ' Commit ends the first table before PrintReport starts the second.
            ReportPrinter.Commit(_heType)
            ReportPrinter.PrintReport(_heType)
            Tolerances.PageLayout.ColumnCount = 15


            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(ResourceStrings.GetString(875230), ResourceStrings.GetString(875230), 0, _heType)

            ReportPrinter.AddSection(127, 103, _rulerCount, _sectionList)
            ReportPrinter.ApplyTabsToSelection(_rulers(5), _heType)

            ' The first header row is written with Underline 0 and the second with -1, so only the
            ' second row carries the underline setting.
            _heType.Underline = 0

            ReportPrinter.WriteRecord(_captions(7), 0, _captions(8), 0, _captions(105), 0, _captions(107), 0, _captions(106), 0, _captions(105), 0, _captions(107), 0, _captions(106), 0, _captions(109), 0, _heType)
            _heType.Underline = -1
            ReportPrinter.WriteRecord(_captions(104), 0, _captions(104), 0, _captions(38), 0, _captions(38), 0, _captions(38), 0, _captions(108), 0, _captions(108), 0, _captions(108), 0, _captions(115), 0, _heType)

            ReportPrinter.SetPosition(_heType, 0, 0)
            ReportPrinter.ApplyTabsToSelection(_rulers(8), _heType)

            ' These totals are reset because the class loop accumulates into them: _originX is the
            ' summed statistic, _pointIndex counts closed pools, _rangeValue and _centerValue are
            ' cumulative expected and observed counts, and _breakCount tracks the remainder merge
            ' (0 none, 1 merged, 2 closed).
            _originX = 0
            _pointIndex = 0
            _pooledExpected = 0 'count real tail observations
            _pooledObserved = 0 'store unchi square counts
            _rangeValue = 0 'keep track of cumultive number of obs
            _centerValue = 0
            _breakCount = 0

            ' With a zero count no class rows are written and the statistic stays 0, which also
            ' keeps the divisions by capcount below from running.
            If _chartParams.capcount(_segmentIndex) > 0 Then
                For _bucket = 2 To 8 '' 7 classes starting with second

                    ' A new array for each class keeps boundary cells of the previous class out of
                    ' this row; the lower tail fills only the upper boundary cell and the upper
                    ' tail only the lower one.
                    _cellValues = New Object(9) {}

                    If _bucket = 2 Then
                        ' _meanShift holds the expected fraction of the class: the tails use the
                        ' area beyond -2.5 and 2.5, the middle classes the difference of NormalCdf
                        ' at two adjacent z values. Boundaries are z times Sigma plus Mean, so
                        ' Mean 10 and Sigma 2 give 5 here.
                        _binBoundary = -2.5 * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
                        _meanShift = MathHelper2.NormalCdf(-2.5)
                        _cellValues(2) = _binBoundary
                    ElseIf _bucket = 8 Then
                        _binBoundary = 2.5 * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
                        _meanShift = 1.0# - MathHelper2.NormalCdf(2.5)
                        _cellValues(1) = _binBoundary
                    Else
                        ' Classes 3 to 7 read _deviationArray at indices bucket-1 and bucket, so
                        ' the array needs entries 2 through 7.
                        _lowerZ = _deviationArray(_bucket - 1)
                        _upperZ = _deviationArray(_bucket)
                        _varianceValue = MathHelper2.NormalCdf(_lowerZ)
                        _skewValue = MathHelper2.NormalCdf(_upperZ)


                        _meanShift = _skewValue - _varianceValue
                        _binBoundary = _lowerZ * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
                        _binUpperBoundary = _upperZ * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
                        _cellValues(1) = _binBoundary
                        _cellValues(2) = _binUpperBoundary

                    End If
                    ' _minPosition is this class's expected count, its fraction times capcount;
                    ' _upperLimit is the cumulative expected fraction so far.
                    _minPosition = _meanShift * _chartParams.capcount(_segmentIndex)
                    _rangeValue = _rangeValue + _minPosition
                    _centerValue = _centerValue + _chartParams.Freq(_segmentIndex, _bucket)
                    _upperLimit = _rangeValue / _chartParams.capcount(_segmentIndex)

                    _pooledExpected = _pooledExpected + _minPosition
                    _pooledObserved = _pooledObserved + _chartParams.Freq(_segmentIndex, _bucket)

                    ' The first time the cumulative expected fraction passes 0.95, the open pool
                    ' takes everything left: capcount minus the cumulative expected count, and
                    ' capcount minus the cumulative observed count. For example, capcount 200 with
                    ' cumulative expected 192 gives 0.96 and adds 8 expected to the pool.
                    If (_upperLimit > 0.95) And (_breakCount = 0) Then
                        _pooledExpected = _pooledExpected + _chartParams.capcount(_segmentIndex) - _rangeValue
                        _pooledObserved = _pooledObserved + _chartParams.capcount(_segmentIndex) - _centerValue
                        _breakCount = 1
                    End If

                    ' The open pool is closed only when its expected count is above 5, at the
                    ' last class, or once it has taken the remainder, which already holds the
                    ' later classes. For example, with capcount 100 the lower tail expects about
                    ' 0.62, so it is merged with the next class. After the pool that took the
                    ' remainder is closed, _breakCount is 2 and later classes add nothing.
                    If ((_pooledExpected > 5) Or (_bucket = 8) Or (_breakCount = 1)) And (_breakCount < 2) Then
                        _pointIndex = _pointIndex + 1
                        ' Each closed pool adds observed minus expected, squared, over expected;
                        ' observed 12 and expected 10 give 4 / 10 = 0.4. Classes that only feed a
                        ' still-open pool show 0 in their row.
                        _gridStep = (_pooledObserved - _pooledExpected) * (_pooledObserved - _pooledExpected) / _pooledExpected
                        _pooledExpected = 0 'count real tail observations
                        _pooledObserved = 0 'store unchi square counts
                        If _breakCount = 1 Then _breakCount = 2
                    Else
                        _gridStep = 0
                    End If
                    ' _originX accumulates the contributions, so its final value is the sum shown
                    ' in the totals row and tested below.
                    _originX = _originX + _gridStep

                    ' Cells 3 to 8 show observed count, expected count, their difference, observed
                    ' percent, expected percent and percent difference for this class alone, not
                    ' for its pool; cell 9 is the pool contribution.
                    _cellValues(3) = FormatHelpers.FormatNumber(CDbl(_chartParams.Freq(_segmentIndex, _bucket)), ResourceStrings.GetString(806837))
                    _cellValues(4) = FormatHelpers.FormatNumber(_meanShift * _chartParams.capcount(_segmentIndex), ResourceStrings.GetString(806837))
                    _stdDeviation = _chartParams.Freq(_segmentIndex, _bucket) - (_meanShift * _chartParams.capcount(_segmentIndex))
                    _cellValues(5) = FormatHelpers.FormatNumber(_stdDeviation, ResourceStrings.GetString(806837))
                    _cellValues(6) = FormatHelpers.FormatNumber(100 * _chartParams.Freq(_segmentIndex, _bucket) / _chartParams.capcount(_segmentIndex), ResourceStrings.GetString(806837))
                    _cellValues(7) = FormatHelpers.FormatNumber(100 * _meanShift, ResourceStrings.GetString(806837))
                    _stdDeviation = (100 * _chartParams.Freq(_segmentIndex, _bucket) / _chartParams.capcount(_segmentIndex)) - (100 * _meanShift)
                    _cellValues(8) = FormatHelpers.FormatNumber(_stdDeviation, ResourceStrings.GetString(806837))
                    _cellValues(9) = FormatHelpers.FormatNumber(_gridStep, ResourceStrings.GetString(804256))

                    ReportPrinter.WriteRecord(_cellValues(1), _decimalDigits, _cellValues(2), _decimalDigits, _cellValues(3), _decimalDigits, _cellValues(4), _decimalDigits, _cellValues(5), _decimalDigits, _cellValues(6), _decimalDigits, _cellValues(7), _decimalDigits, _cellValues(8), _decimalDigits, _cellValues(9), _decimalDigits, _heType)
                Next _bucket
            Else
                ' With no observations the sum and last contribution are 0, and since no pool was
                ' closed the degrees of freedom below fall under 1.
                _originX = 0
                _gridStep = 0
            End If
            AppHelpers.Tick()
            ' The totals row reuses the class layout: observed and expected totals both equal
            ' capcount, differences are 0 and percentages 100, while the two boundary columns get
            ' a caption and a resource string instead.
            _cellValues = New Object(9) {}
            _cellValues(3) = FormatHelpers.FormatNumber(_chartParams.capcount(_segmentIndex), ResourceStrings.GetString(806837))
            _cellValues(4) = FormatHelpers.FormatNumber(_chartParams.capcount(_segmentIndex), ResourceStrings.GetString(806837))
            _cellValues(5) = FormatHelpers.FormatNumber(0, ResourceStrings.GetString(806837))
            _cellValues(6) = FormatHelpers.FormatNumber(100, ResourceStrings.GetString(806837))
            _cellValues(7) = FormatHelpers.FormatNumber(100, ResourceStrings.GetString(806837))
            _cellValues(8) = FormatHelpers.FormatNumber(0, ResourceStrings.GetString(806837))
            _cellValues(9) = FormatHelpers.FormatNumber(_originX, ResourceStrings.GetString(804256))

            ReportPrinter.WriteRecord(_captions(48), 0, ResourceStrings.GetString(50052), 0, _cellValues(3), _decimalDigits, _cellValues(4), _decimalDigits, _cellValues(5), _decimalDigits, _cellValues(6), _decimalDigits, _cellValues(7), _decimalDigits, _cellValues(8), _decimalDigits, _cellValues(9), _decimalDigits, _heType)
            ReportPrinter.Commit(_heType)
            ' Degrees of freedom start at the number of closed pools minus 1, then lose one more
            ' when FixedMeanInt is 0 and one more when _sampleSize is 0. For example, 6 pools with
            ' both zero give 6 - 1 - 1 - 1 = 3.
            _lastIndex = _pointIndex - 1
            If _chartParams.FixedMeanInt = 0 Then _lastIndex = _lastIndex - 1
            If _sampleSize = 0 Then _lastIndex = _lastIndex - 1
            If _lastIndex >= 1 Then
                ' The p-value is 1 minus MathHelper2.Evaluate of the summed statistic and the
                ' degrees of freedom.
                _maxValue = 1 - MathHelper2.Evaluate(_originX, _lastIndex)
            Else
                ' With fewer than one degree of freedom no probability is computed and the p-value
                ' is reported as 0, which is below any positive _alpha.
                _maxValue = 0
            End If


            ' A p-value below _alpha picks one of two result strings, otherwise the other; the
            ' same choice is made for the next two tests.
            If _maxValue < _alpha Then
                _dataTitle = ResourceStrings.GetString(871826)
            Else
                _dataTitle = ResourceStrings.GetString(875315)
            End If
            _dataTitle = ResourceStrings.GetString(875340) & Format(_originX, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(_maxValue, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & _dataTitle & ResourceStrings.GetString(172067)
            ReportPrinter.WriteCell(_dataTitle, 0, _heType)


            ' _shapiroW, _shapiroProb, _tailTestZ and _tailTestProb are only read in this method,
            ' so whatever they hold when it runs is what gets reported.
            If _shapiroProb < _alpha Then
                _dataTitle = ResourceStrings.GetString(871826)
            Else
                _dataTitle = ResourceStrings.GetString(875315)
            End If
            _dataTitle = ResourceStrings.GetString(875489) & Format(_shapiroW, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(_shapiroProb, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & _dataTitle & ResourceStrings.GetString(172067)
            ReportPrinter.WriteCell(_dataTitle, 0, _heType)


            If _tailTestProb < _alpha Then
                _dataTitle = ResourceStrings.GetString(871826)
            Else
                _dataTitle = ResourceStrings.GetString(875315)
            End If
            _dataTitle = ResourceStrings.GetString(875552) & Format(_tailTestZ, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(_tailTestProb, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & _dataTitle & ResourceStrings.GetString(172067)
            ReportPrinter.WriteCell(_dataTitle, 0, _heType)

            ' _dataTitle is cleared so no result text is left in the shared field after the
            ' method.
            _dataTitle = ""

            ' A second Commit follows the three result lines, which were written after the table
            ' rows were committed.
            ReportPrinter.Commit(_heType)
        End Sub

End Class
End Namespace
