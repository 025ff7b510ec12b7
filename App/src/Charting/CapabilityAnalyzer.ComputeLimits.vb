' Recomputes one segment's centers and sigmas by iterative trimming, then publishes them to the
' segment tables. ComputeLimits works on the segment chosen by _segmentIndex, using _observations,
' _chartParams and the initial mean and sigma tables held by CapabilityAnalyzer. A first loop runs
' _codeOffset passes. Each pass keeps only the subgroups whose xbar, and for subgroups larger than
' one also their range or standard deviation, fall inside limits built from the previous pass,
' then re-estimates centers and sigmas from them. When MaxCount is 1, a second loop trims the raw
' individual values in the same way, and the final step copies the results into the per-segment
' tables.
Namespace Charting
    Partial Friend NotInheritable Class CapabilityAnalyzer

        ''' <summary>
        ''' Row buffer that ExportHelpers.ApplyRowValues fills for each observation in the
        ''' individual-value pass; only the entry at _valueItems(1).VarNo is read from it, converted
        ''' with CDbl.
        ''' </summary>
        Private _rawValues As Object()

        ''' <summary>
        ''' Expects _segmentIndex to name the segment to process and _observations to be indexed
        ''' from 1 to _chartParams.obscount.
        ''' </summary>
        Private Sub ComputeLimits()

            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(134))
            ' Seeds columns 0 to 3 of the trimmed tables from the initial estimates, so the first
            ' pass builds its limits around them.
            For _colorIndex = 0 To 3
                _trimmedSigmas(_segmentIndex, _colorIndex) = _initialSigmas(_segmentIndex, _colorIndex)
                _trimmedCenters(_segmentIndex, _colorIndex) = _initialMeans(_segmentIndex, _colorIndex)
            Next
            _d3Constant = _chartParams.ThirdMeanConstant
            ' Each pass narrows the limits around the estimates left by the previous pass.
            For _histogramBins = 1 To _codeOffset
                ' Sets the upper cutoff for a subgroup's dispersion as the column-_chartType sigma
                ' times a constant. The _plotLeft plus FirstMeanConstant form is used only when
                ' subgroups are larger than one and RangeChart is nonzero; otherwise _cursorY plus
                ' ThirdMeanConstant is used. For example, sigma 2, _cursorY 2.5, _epsilonValue 3
                ' and ThirdMeanConstant 0.5 give 2 × 4 = 8.
                If _chartParams.MaxCount > 1 Then

                    If _chartParams.RangeChart = 0 Then
                        _thresholdHigh = _trimmedSigmas(_segmentIndex, _chartType) * (_cursorY + _epsilonValue * _chartParams.ThirdMeanConstant)
                    Else
                        _thresholdHigh = _trimmedSigmas(_segmentIndex, _chartType) * (_plotLeft + _epsilonValue * _chartParams.FirstMeanConstant)
                    End If
                Else
                    _thresholdHigh = _trimmedSigmas(_segmentIndex, _chartType) * (_cursorY + _epsilonValue * _chartParams.ThirdMeanConstant)
                End If
                _maxTickIndex = 0
                _rangeSum = 0.0#
                _pivotValue = 0.0#
                _ssCountSum = 0.0#
                _ssTotalSum = 0.0#
                ' The xbar band narrows by the square root of the subgroup size: sigma 4,
                ' _epsilonValue 3 and MaxCount 4 give center ± 6.
                _sqrtMaxCount = Math.Sqrt(_chartParams.MaxCount)
                ' _upperTrimLimit holds the upper limit for xbar here, _lowerLimit the lower one.
                _upperTrimLimit = _trimmedCenters(_segmentIndex, 1) + _epsilonValue * _trimmedSigmas(_segmentIndex, _chartType) / _sqrtMaxCount
                _lowerLimit = _trimmedCenters(_segmentIndex, 1) - _epsilonValue * _trimmedSigmas(_segmentIndex, _chartType) / _sqrtMaxCount

                _codeIndex = 0
                _meanXbar = 0.0#
                _countSum = 0.0#
                If _chartParams.MaxCount = 1 Then
                    ' With single-value subgroups the range is the moving range between
                    ' consecutive accepted xbar values, and -1.7E+308 marks that no value has yet
                    ' been accepted in this pass.
                    _previousXbar = -1.7E+308
                    For _obsIndex = 1 To _chartParams.obscount
                        ' Every 1000 observations the loop ticks and appends a progress note
                        ' ending with the observation index.
                        If _obsIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _obsIndex)
                        End If
                        If _segmentIndex = _observations(_obsIndex).Segment Then
                            _currentXbar = _observations(_obsIndex).xbar
                            If (_observations(_obsIndex).xbar >= _lowerLimit And _observations(_obsIndex).xbar <= _upperTrimLimit) Then
                                ' The first in-limit value of the segment only seeds _previousXbar;
                                ' it adds nothing to the counts or sums.
                                If Not (_previousXbar = -1.7E+308) And Not (_currentXbar = -1.7E+308) Then
                                    ' For xbar values 5, 9 (outside the band) and 7, the 5 only
                                    ' seeds the chain, the 9 is skipped, and the 7 adds |5 − 7| =
                                    ' 2 with a count of one.
                                    _maxTickIndex = _maxTickIndex + 1
                                    _rangeSum = _rangeSum + Math.Abs(_previousXbar - _currentXbar)
                                    _codeIndex = _codeIndex + 1
                                    _meanXbar = _meanXbar + _observations(_obsIndex).xbar * _observations(_obsIndex).Count
                                    _countSum = _countSum + _observations(_obsIndex).Count
                                    If _observations(_obsIndex).StandardDeviation > 0 Then
                                        _pivotValue = _pivotValue + _observations(_obsIndex).StandardDeviation
                                    End If
                                    _ssTotalSum = _ssTotalSum + _observations(_obsIndex).SSTotal
                                    _ssCountSum = _ssCountSum + _observations(_obsIndex).SsTotalCount

                                End If

                            Else

                                ' An out-of-limit value leaves _previousXbar unchanged, so the
                                ' chain resumes from the last accepted value.
                                _currentXbar = -1.7E+308
                            End If

                            ' Only accepted values move the chain forward, because rejected ones
                            ' were set to the sentinel above.
                            If _currentXbar <> -1.7E+308 Then
                                _previousXbar = _currentXbar

                            End If

                        End If

                    Next

                Else
                    For _obsIndex = 1 To _chartParams.obscount
                        If _obsIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _obsIndex)
                        End If
                        If _segmentIndex = _observations(_obsIndex).Segment Then
                            ' RangeChart selects which dispersion measure is tested against
                            ' _thresholdHigh: the range when it is 0, the standard deviation
                            ' otherwise.
                            If _chartParams.RangeChart = 0 Then
                                _interceptValue = _observations(_obsIndex).Range
                            Else
                                _interceptValue = _observations(_obsIndex).StandardDeviation
                            End If
                            ' A subgroup counts only if its dispersion is at or below
                            ' _thresholdHigh and its xbar lies inside the band; failing either
                            ' test drops all of its contributions.
                            If _interceptValue > -1.7E+308 AndAlso _interceptValue <= _thresholdHigh Then
                                If _observations(_obsIndex).xbar >= _lowerLimit And _observations(_obsIndex).xbar <= _upperTrimLimit Then
                                    _maxTickIndex = _maxTickIndex + 1
                                    _rangeSum = _rangeSum + _observations(_obsIndex).Range
                                    If _observations(_obsIndex).StandardDeviation > 0 Then
                                        _pivotValue = _pivotValue + _observations(_obsIndex).StandardDeviation
                                    End If
                                    _ssTotalSum = _ssTotalSum + _observations(_obsIndex).SSTotal
                                    _ssCountSum = _ssCountSum + _observations(_obsIndex).SsTotalCount
                                    _codeIndex = _codeIndex + 1
                                    _meanXbar = _meanXbar + _observations(_obsIndex).xbar * _observations(_obsIndex).Count
                                    _countSum = _countSum + _observations(_obsIndex).Count
                                End If
                            End If
                        End If
                    Next
                End If

                ' Takes the count-weighted mean of accepted xbar values. For example, xbar 10 with
                ' count 5 and xbar 12 with count 3 give (50 + 36) / 8 = 10.75. With no accepted
                ' counts the division is skipped.
                If _countSum > 0 Then
                    _meanXbar = _meanXbar / _countSum
                End If

                For _colorIndex = 1 To 3
                    _trimmedCenters(_segmentIndex, _colorIndex) = _meanXbar
                Next
                AppHelpers.Tick()
                ' Averages the ranges and standard deviations over the accepted count, although
                ' only positive standard deviations were summed. No accepted subgroups gives
                ' zeros.
                If _maxTickIndex > 0 Then
                    _pivotValue = _pivotValue / _maxTickIndex
                    _rangeSum = _rangeSum / _maxTickIndex
                Else
                    _pivotValue = 0.0#
                    _rangeSum = 0.0#
                End If

                ' Columns 1 to 3 of _matrixC receive the average range, and the same columns of
                ' _inverseMatrix receive the average standard deviation.
                For _colorIndex = 1 To 3
                    _matrixC(_segmentIndex, _colorIndex) = _rangeSum
                    _inverseMatrix(_segmentIndex, _colorIndex) = _pivotValue
                Next

                'Calculate sigma star from the sum of squares total of the centers and total degrees of freedom
                If _ssCountSum > 1 Then
                    ' Pooled variance is the summed SSTotal over the summed SsTotalCount of
                    ' accepted subgroups, so 90 over 10 gives variance 9 and sigma 3.
                    _pooledVariance = _ssTotalSum / _ssCountSum
                    _trimmedSigmas(_segmentIndex, 1) = Math.Sqrt(_pooledVariance)
                Else
                    _pooledVariance = 0.0#
                    _trimmedSigmas(_segmentIndex, 1) = 0.0#
                End If
                AppHelpers.Tick()

                ' Sigma column 3 is the average standard deviation divided by _plotLeft, and
                ' column 2 is the average range divided by _cursorY. The next pass reads whichever
                ' column _chartType selects.
                _trimmedSigmas(_segmentIndex, 3) = _pivotValue / _plotLeft
                _trimmedSigmas(_segmentIndex, 2) = _rangeSum / _cursorY

            Next
            AppHelpers.Tick()
            ' Columns 1 to 3 of the centers end up holding the weighted mean from the last pass.
            For _colorIndex = 1 To 3
                _trimmedCenters(_segmentIndex, _colorIndex) = _meanXbar
            Next
            AppHelpers.Tick()
            ' Runs only for single-value subgroups and trims the raw measurements instead of the
            ' subgroup summaries.
            If _chartParams.MaxCount = 1 Then
                _trimSigma = _initialSigmas(_segmentIndex, 1)
                _trimCenter = _initialMeans(_segmentIndex, 1)
                For _histogramBins = 1 To _codeOffset

                    ' This band has no square-root factor, and each pass rebuilds it from
                    ' _trimCenter and _trimSigma as left by the previous pass.
                    _upperTrimLimit = _trimCenter + _epsilonValue * _trimSigma
                    _lowerLimit = _trimCenter - _epsilonValue * _trimSigma

                    _segmentSumSquares(_segmentIndex) = 0.0#
                    _segmentMeans(_segmentIndex) = 0.0#
                    _segmentSizes(_segmentIndex) = 0.0#
                    For _obsIndex = 1 To _chartParams.obscount
                        If _obsIndex Mod 1000 = 0 Then
                            AppHelpers.Tick()
                            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _obsIndex)
                        End If
                        If (_observations(_obsIndex).Segment = _segmentIndex) Then
                            ' Fills _rawValues from the observation's row so that the selected
                            ' variable can be read.
                            Call ExportHelpers.ApplyRowValues(_observations(_obsIndex).Row, _chartParams.NumVars, _valueItems, _rawValues, _pageWidth)
                            _rawValue = CDbl(_rawValues(_valueItems(1).VarNo))
                            If _rawValue >= _lowerLimit And _rawValue <= _upperTrimLimit Then
                                _segmentSizes(_segmentIndex) = _segmentSizes(_segmentIndex) + 1.0#
                                _segmentMeans(_segmentIndex) = _segmentMeans(_segmentIndex) + _rawValue
                                _segmentSumSquares(_segmentIndex) = _segmentSumSquares(_segmentIndex) + _rawValue * _rawValue
                            End If

                        End If

                    Next

                    AppHelpers.Tick()
                    ' At least two values are needed for the n − 1 divisor. For example, values
                    ' 10, 12 and 14 give mean 12, sum of squares 440, variance (440 − 144 × 3) / 2
                    ' = 4 and standard deviation 2.
                    If _segmentSizes(_segmentIndex) > 1 Then
                        _segmentMeans(_segmentIndex) = _segmentMeans(_segmentIndex) / _segmentSizes(_segmentIndex)
                        _sampleSd = (_segmentSumSquares(_segmentIndex) - _segmentMeans(_segmentIndex) * _segmentMeans(_segmentIndex) * _segmentSizes(_segmentIndex)) / (_segmentSizes(_segmentIndex) - 1.0#)
                        _sampleSd = Math.Sqrt(_sampleSd)  'standard deviation
                        ' The sample standard deviation is divided by C4Factor for this count to
                        ' give sigma and the next band's width, while the uncorrected value is
                        ' kept in column 1 of _inverseMatrix.
                        _biasCorrection = MathHelper2.C4Factor(_segmentSizes(_segmentIndex)) 'Find c4(n)
                        _trimSigma = _sampleSd / _biasCorrection
                        _trimCenter = _segmentMeans(_segmentIndex)

                        _trimmedCenters(_segmentIndex, 1) = _trimCenter
                        _trimmedSigmas(_segmentIndex, 1) = _trimSigma
                        _inverseMatrix(_segmentIndex, 1) = _sampleSd
                    Else
                        ' With fewer than two values the column-1 outputs are zeroed, but
                        ' _trimCenter and _trimSigma keep their earlier values, so a later pass
                        ' still has a band.
                        _trimmedCenters(_segmentIndex, 1) = 0.0#
                        _trimmedSigmas(_segmentIndex, 1) = 0.0#
                        _inverseMatrix(_segmentIndex, 1) = 0.0#
                    End If

                Next

            End If

            ' Column 0 comes straight from the initial tables and is untouched by trimming:
            ' _covarianceMatrix takes it from _correlationMatrix and _centerFactorTable from
            ' _initialRangeLimits.
            _segmentSigmas(_segmentIndex, 0) = _initialSigmas(_segmentIndex, 0)
            _covarianceMatrix(_segmentIndex, 0) = _correlationMatrix(_segmentIndex, 0)
            _segmentCenters(_segmentIndex, 0) = _initialMeans(_segmentIndex, 0)
            _centerFactorTable(_segmentIndex, 0) = _initialRangeLimits(_segmentIndex, 0)
            ' Columns 1 to 3 of the segment tables take the trimmed sigmas, average standard
            ' deviations, trimmed centers and average ranges.
            For _colorIndex = 1 To 3
                _segmentSigmas(_segmentIndex, _colorIndex) = _trimmedSigmas(_segmentIndex, _colorIndex)
                _covarianceMatrix(_segmentIndex, _colorIndex) = _inverseMatrix(_segmentIndex, _colorIndex)
                _segmentCenters(_segmentIndex, _colorIndex) = _trimmedCenters(_segmentIndex, _colorIndex)
                _centerFactorTable(_segmentIndex, _colorIndex) = _matrixC(_segmentIndex, _colorIndex)
            Next
            AppHelpers.Tick()

        End Sub
    End Class
End Namespace
